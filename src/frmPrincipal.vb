' Keeps a tray window that shows whether Num Lock (virtual key &H90, as the label texts name it)
' is on, and can flip it by simulating a key press. Load translates the interface and starts a
' two-second timer. Each tick can force the key back on when the checkbox is ticked, then
' refreshes the label and button. Minimizing hides the window behind the tray icon, whose menu or
' double-click restores it.
Imports System.Threading
Imports SymeMex.Sytaza.Traductor

Public Class frmPrincipal
    Private Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As IntPtr)
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Public Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Short

    Const KEYEVENTF_KEYUP = &H2
    Const VK_SYMEMEX = &H90
    Const KEYEVENTF_EXTENDEDKEY = &H1

    ''' <summary>
    ''' Sends a press and then a release, so each call flips the state rather than only turning it
    ''' on.
    ''' </summary>
    Private Sub symemexON()
        keybd_event(VK_SYMEMEX, 0, 0, 0)
        keybd_event(VK_SYMEMEX, 0, KEYEVENTF_KEYUP, 0)
    End Sub

    Private Sub Inicio(sender As Object, e As EventArgs) Handles MyBase.Load
        GestorTraducciones.EstablecerIdiomaAppOSistema()
        GestorTraducciones.Instancia.__TraducirFormulario(Me)
        GestorTraducciones.Instancia.__TraducirObjetos(icono, Me.Name)

        Me.tmrEstado.Interval = 2000
        Me.tmrEstado.Start()

        lblEstado.Text = GestorTraducciones.Instancia.__Traducir("Estado Bloq Num")
        VerificarEstado(Nothing, Nothing)
    End Sub

    Private Sub EscribirEstado()
        ' The low bit of GetKeyState is the toggle state, so the value equals exactly 1 only when
        ' the key is toggled on and not being held down.
        If GetKeyState(VK_SYMEMEX) = &H1 Then
            lblEstado.Text = GestorTraducciones.Instancia.__Traducir("Bloq Num está activado")
            lblEstado.StateCommon.ShortText.Color1 = Color.ForestGreen

            Me.btnActivar.Text = GestorTraducciones.Instancia.__Traducir("Desactivar")
        Else
            lblEstado.Text = GestorTraducciones.Instancia.__Traducir("Bloq Num está desactivado")
            lblEstado.StateCommon.ShortText.Color1 = Color.Crimson

            Me.btnActivar.Text = GestorTraducciones.Instancia.__Traducir("Activar")
        End If
    End Sub

    Private Sub VerificarEstado(sender As Object, e As EventArgs) Handles tmrEstado.Tick
        ' Zero means off, so the key is turned back on within one tick, about 2000 ms.
        If GetKeyState(VK_SYMEMEX) = &H0 AndAlso chkEvitarCambios.Checked Then
            symemexON()
        End If

        EscribirEstado()
    End Sub

    Private Sub ActivarDesactivar(sender As Object, e As EventArgs) Handles btnActivar.Click
        symemexON()
        ' Waits 300 ms for the simulated key events, then takes them from the window's queue so
        ' that the state read back is the new one.
        Thread.Sleep(300)
        Application.DoEvents()
        EscribirEstado()
    End Sub

    Private Sub MinimizarIcono() Handles MyBase.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            mnuMinimizar.Visible = False
            mnuRestaurar.Visible = True
            ' Hiding the window leaves only the tray icon, so only the restore item stays in the
            ' menu.
            Me.Hide()
        Else
            mnuRestaurar.Visible = False
            mnuMinimizar.Visible = True
        End If
    End Sub

    Private Sub Salir(sender As Object, e As EventArgs) Handles mnuSalir.Click
        ' Takes the icon out of the tray, then closes the form, which ends the program and disposes
        ' its components.
        icono.Dispose()
        Me.Close()
    End Sub

    Private Sub Minimizar(sender As Object, e As EventArgs) Handles mnuMinimizar.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub Restaurar(sender As Object, e As EventArgs) Handles mnuRestaurar.Click, icono.DoubleClick
        ' Show comes first so that the Normal state is applied to a visible window.
        Me.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub chkEvitarCambios_CheckedChanged(sender As Object, e As EventArgs) Handles chkEvitarCambios.CheckedChanged
        ' The manual toggle is disabled while changes are blocked, because the next tick would
        ' undo it.
        Me.btnActivar.Enabled = Not Me.chkEvitarCambios.Checked
    End Sub

End Class
