Imports System.Diagnostics

Public Class frmPrincipalTests

    Const VK_NUMLOCK = &H90

    Private Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As IntPtr)

    ' The form starts minimized and hides itself; a hidden button ignores PerformClick. Under
    ' Mono, Restaurar's Show applies the minimized state again and the form hides itself once
    ' more while the window manager restores the window, so it is shown once it is Normal.
    Private Shared Function AbrirRestaurado() As frmPrincipal
        Dim Formulario As New frmPrincipal()
        Formulario.Show()
        Esperar()
        Formulario.mnuRestaurar.PerformClick()
        Esperar()
        Formulario.Show()
        Return Formulario
    End Function

    ' Runs the form's messages until Hasta holds or Milisegundos have passed.
    Friend Shared Sub Esperar(Optional ByVal Hasta As Func(Of Boolean) = Nothing, Optional ByVal Milisegundos As Integer = 500)
        Dim Reloj As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop Until (Hasta IsNot Nothing AndAlso Hasta()) OrElse Reloj.ElapsedMilliseconds >= Milisegundos
    End Sub

    <Fact>
    Public Sub StartTurnsNumLockOn()
        If frmPrincipal.GetKeyState(VK_NUMLOCK) = 1 Then keybd_event(VK_NUMLOCK, 0, 0, 0)
        Using Formulario As frmPrincipal = AbrirRestaurado()
            Assert.Equal(1S, frmPrincipal.GetKeyState(VK_NUMLOCK))
            Assert.Equal("Bloq Num está activado", Formulario.lblEstado.Text)
            Assert.Equal(Color.ForestGreen, Formulario.lblEstado.ForeColor)
            Assert.Equal("Desactivar", Formulario.btnActivar.Text)
            Assert.False(Formulario.btnActivar.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ManualSwitchTurnsNumLockOffUntilKeptOnAgain()
        Using Formulario As frmPrincipal = AbrirRestaurado()
            Formulario.chkEvitarCambios.Checked = False
            Assert.True(Formulario.btnActivar.Enabled)

            Formulario.btnActivar.PerformClick()
            Assert.Equal(0S, frmPrincipal.GetKeyState(VK_NUMLOCK))
            Assert.Equal("Bloq Num está desactivado", Formulario.lblEstado.Text)
            Assert.Equal(Color.Crimson, Formulario.lblEstado.ForeColor)
            Assert.Equal("Activar", Formulario.btnActivar.Text)

            ' The timer ticks every 2 s and turns it back on while it is kept on.
            Formulario.chkEvitarCambios.Checked = True
            Esperar(Function() frmPrincipal.GetKeyState(VK_NUMLOCK) = 1, 5000)
            Assert.Equal(1S, frmPrincipal.GetKeyState(VK_NUMLOCK))
            Assert.Equal("Bloq Num está activado", Formulario.lblEstado.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TrayMenuMinimizesRestoresAndExits()
        Using Formulario As frmPrincipal = AbrirRestaurado()
            Formulario.mnuMinimizar.PerformClick()
            Esperar()
            Assert.False(Formulario.Visible)
            Assert.False(Formulario.mnuMinimizar.Available)
            Assert.True(Formulario.mnuRestaurar.Available)

            ' See AbrirRestaurado: Visible stays False under Mono while the window is back.
            Formulario.mnuRestaurar.PerformClick()
            Esperar()
            Assert.Equal(FormWindowState.Normal, Formulario.WindowState)
            Assert.True(Formulario.mnuMinimizar.Available)
            Assert.False(Formulario.mnuRestaurar.Available)

            ' Salir takes the icon out of the tray and closes the form.
            Dim IconoLiberado As Boolean = False
            AddHandler Formulario.icono.Disposed, Sub() IconoLiberado = True
            Formulario.mnuSalir.PerformClick()
            Assert.True(IconoLiberado)
            Assert.True(Formulario.IsDisposed)
        End Using
    End Sub

End Class
