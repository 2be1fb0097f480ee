Namespace Ctrls
    ''' <summary>
    ''' The suffix chooser: a check box for each suffix of _CmList ("COM,NET,INFO,ORG"). _selDo gives
    ''' the checked ones as ".COM,.NET", the form Latina's two-argument constructor takes.
    ''' </summary>
    Public Class MyComo
        Inherits UserControl
        Private List As New FlowLayoutPanel

        Public Sub New()
            List.Dock = DockStyle.Fill
            List.AutoScroll = True
            Controls.Add(List)
        End Sub
        ''' <summary>
        ''' A new list keeps the choices that it still holds.
        ''' </summary>
        Public Property _CmList() As String
            Get
                Return String.Join(",", From c As CheckBox In List.Controls Select c.Text)
            End Get
            Set(ByVal value As String)
                Dim sel As String = _selDo
                List.Controls.Clear()
                For Each s As String In Split(value, ",")
                    Dim c As New CheckBox
                    c.Text = s
                    c.AutoSize = True
                    List.Controls.Add(c)
                Next
                _selDo = sel
            End Set
        End Property
        Public Property _selDo() As String
            Get
                Return String.Join(",", From c As CheckBox In List.Controls Where c.Checked Select "." & c.Text)
            End Get
            Set(ByVal value As String)
                For Each c As CheckBox In List.Controls
                    c.Checked = InStr("," & UCase(value) & ",", ",." & UCase(c.Text) & ",") > 0
                Next
            End Set
        End Property
        ''' <summary>
        ''' The height the list may take when its suffixes need more rows; past it the list scrolls.
        ''' </summary>
        Public Property _MaxHi() As Integer
            Get
                Return MaximumSize.Height
            End Get
            Set(ByVal value As Integer)
                MaximumSize = New Size(0, value)
            End Set
        End Property
    End Class
End Namespace
