<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrincipal
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrincipal))
        Me.tmrEstado = New System.Windows.Forms.Timer(Me.components)
        Me.icono = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.rtnIcono = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuMinimizar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRestaurar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeparador = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.pFondo = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.chkEvitarCambios = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.btnActivar = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblEstado = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.rtnIcono.SuspendLayout()
        CType(Me.pFondo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pFondo.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrEstado
        '
        '
        'icono
        '
        Me.icono.ContextMenuStrip = Me.rtnIcono
        Me.icono.Icon = CType(resources.GetObject("icono.Icon"), System.Drawing.Icon)
        Me.icono.Text = "qSymeMex"
        Me.icono.Visible = True
        '
        'rtnIcono
        '
        Me.rtnIcono.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.rtnIcono.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMinimizar, Me.mnuRestaurar, Me.mnuSeparador, Me.mnuSalir})
        Me.rtnIcono.Name = "rtnIcono"
        Me.rtnIcono.Size = New System.Drawing.Size(128, 76)
        '
        'mnuMinimizar
        '
        Me.mnuMinimizar.Name = "mnuMinimizar"
        Me.mnuMinimizar.Size = New System.Drawing.Size(127, 22)
        Me.mnuMinimizar.Text = "&Minimizar"
        '
        'mnuRestaurar
        '
        Me.mnuRestaurar.Name = "mnuRestaurar"
        Me.mnuRestaurar.Size = New System.Drawing.Size(127, 22)
        Me.mnuRestaurar.Text = "&Restaurar"
        '
        'mnuSeparador
        '
        Me.mnuSeparador.Name = "mnuSeparador"
        Me.mnuSeparador.Size = New System.Drawing.Size(124, 6)
        '
        'mnuSalir
        '
        Me.mnuSalir.Name = "mnuSalir"
        Me.mnuSalir.Size = New System.Drawing.Size(127, 22)
        Me.mnuSalir.Text = "&Salir"
        '
        'pFondo
        '
        Me.pFondo.Controls.Add(Me.chkEvitarCambios)
        Me.pFondo.Controls.Add(Me.btnActivar)
        Me.pFondo.Controls.Add(Me.lblEstado)
        Me.pFondo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pFondo.Location = New System.Drawing.Point(0, 0)
        Me.pFondo.Name = "pFondo"
        Me.pFondo.Size = New System.Drawing.Size(249, 66)
        Me.pFondo.TabIndex = 3
        '
        'chkEvitarCambios
        '
        Me.chkEvitarCambios.Checked = True
        Me.chkEvitarCambios.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEvitarCambios.Location = New System.Drawing.Point(125, 36)
        Me.chkEvitarCambios.Name = "chkEvitarCambios"
        Me.chkEvitarCambios.Size = New System.Drawing.Size(112, 20)
        Me.chkEvitarCambios.TabIndex = 6
        Me.chkEvitarCambios.Values.Text = "Mantener activo"
        '
        'btnActivar
        '
        Me.btnActivar.Enabled = False
        Me.btnActivar.Location = New System.Drawing.Point(12, 34)
        Me.btnActivar.Name = "btnActivar"
        Me.btnActivar.Size = New System.Drawing.Size(90, 25)
        Me.btnActivar.TabIndex = 5
        Me.btnActivar.Values.Text = "Activar"
        '
        'lblEstado
        '
        Me.lblEstado.AutoSize = False
        Me.lblEstado.Location = New System.Drawing.Point(12, 8)
        Me.lblEstado.Name = "lblEstado"
        Me.lblEstado.Size = New System.Drawing.Size(225, 20)
        Me.lblEstado.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEstado.TabIndex = 3
        Me.lblEstado.Values.Text = "KryptonLabel1"
        '
        'frmPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(249, 66)
        Me.Controls.Add(Me.pFondo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmPrincipal"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "qSymeMex"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.rtnIcono.ResumeLayout(False)
        CType(Me.pFondo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pFondo.ResumeLayout(False)
        Me.pFondo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmrEstado As System.Windows.Forms.Timer
    Friend WithEvents icono As System.Windows.Forms.NotifyIcon
    Friend WithEvents rtnIcono As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuMinimizar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRestaurar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSeparador As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pFondo As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents chkEvitarCambios As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents btnActivar As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents lblEstado As ComponentFactory.Krypton.Toolkit.KryptonLabel

End Class
