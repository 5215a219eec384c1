' Stand-in for the Krypton Toolkit, which no package registry here serves. Each control is the
' matching Windows Forms control with only the members that SymeMex calls.

Public Class KryptonForm
    Inherits Form
End Class

Public Class KryptonPanel
    Inherits Panel
    Implements ComponentModel.ISupportInitialize

    Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
    End Sub
End Class

Public Class KryptonCheckBox
    Inherits CheckBox

    Public ReadOnly Property Values As New ValoresControl(Me)
End Class

Public Class KryptonButton
    Inherits Button

    Public ReadOnly Property Values As New ValoresControl(Me)
End Class

Public Class KryptonLabel
    Inherits Label

    Public ReadOnly Property Values As New ValoresControl(Me)
    Public ReadOnly Property StateCommon As New EstadoEtiqueta(Me)
End Class

''' <summary>The texts of a control: Text is the control's own Text.</summary>
Public Class ValoresControl
    Private ReadOnly Control As Control

    Friend Sub New(ByVal Control As Control)
        Me.Control = Control
    End Sub

    Public Property Text As String
        Get
            Return Control.Text
        End Get
        Set(ByVal value As String)
            Control.Text = value
        End Set
    End Property
End Class

Public Class EstadoEtiqueta
    Public ReadOnly Property ShortText As TextoEtiqueta

    Friend Sub New(ByVal Etiqueta As Label)
        ShortText = New TextoEtiqueta(Etiqueta)
    End Sub
End Class

''' <summary>The look of a label's text: its Font and its text colour (ForeColor).</summary>
Public Class TextoEtiqueta
    Private ReadOnly Etiqueta As Label

    Friend Sub New(ByVal Etiqueta As Label)
        Me.Etiqueta = Etiqueta
    End Sub

    Public Property Font As Font
        Get
            Return Etiqueta.Font
        End Get
        Set(ByVal value As Font)
            Etiqueta.Font = value
        End Set
    End Property

    Public Property Color1 As Color
        Get
            Return Etiqueta.ForeColor
        End Get
        Set(ByVal value As Color)
            Etiqueta.ForeColor = value
        End Set
    End Property
End Class
