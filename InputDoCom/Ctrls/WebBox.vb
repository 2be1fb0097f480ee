' Stand-in for the maker's ad box, which wraps a web browser: no browser engine runs under Mono
' here, so the box shows only the address it is given.
Namespace Ctrls
    Public Class WebBox
        Inherits UserControl
        Private Lab As New Label
        Public _NewWindow As Boolean
        Public _ShowBar As Boolean
        Public _BoderColor As Color

        Public Sub New()
            Lab.Dock = DockStyle.Fill
            Controls.Add(Lab)
        End Sub
        Public Property _Url() As String
            Get
                Return Lab.Text
            End Get
            Set(ByVal value As String)
                Lab.Text = value
            End Set
        End Property
    End Class
End Namespace
