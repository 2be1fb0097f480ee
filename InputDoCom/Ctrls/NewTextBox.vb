Namespace Ctrls
    ''' <summary>
    ''' A multi-line text box; GetFous(True) when it takes the focus, GetFous(False) when it loses it.
    ''' It takes the focus when clicked, not by the Tab key, so the form does not open with it grown.
    ''' </summary>
    Public Class NewTextBox
        Inherits UserControl
        Private WithEvents Box As New TextBox
        Public Event GetFous(ByVal got As Boolean)

        Public Sub New()
            Box.Multiline = True
            Box.ScrollBars = ScrollBars.Vertical
            Box.BorderStyle = BorderStyle.None
            Box.Dock = DockStyle.Fill
            Box.TabStop = False
            Controls.Add(Box)
        End Sub
        Public Property _text() As String
            Get
                Return Box.Text
            End Get
            Set(ByVal value As String)
                Box.Text = value
            End Set
        End Property

        Private Sub Box_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Box.Enter
            RaiseEvent GetFous(True)
        End Sub
        Private Sub Box_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles Box.Leave
            RaiseEvent GetFous(False)
        End Sub
    End Class
End Namespace
