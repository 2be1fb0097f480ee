Namespace Ctrls
    ''' <summary>
    ''' A button that shows an icon and a label; a click anywhere on it raises Click.
    ''' </summary>
    Public Class newBtn
        Inherits UserControl
        Private bIco As Image
        Private MyLabelT As String = ""

        ''' <summary>
        ''' Both setters call Invalidate, so the next paint shows the new icon or label without the
        ''' caller asking for a repaint.
        ''' </summary>
        Public Property _bIco() As Image
            Get
                Return bIco
            End Get
            Set(ByVal value As Image)
                bIco = value
                Invalidate()
            End Set
        End Property
        Public Property _MyLabelT() As String
            Get
                Return MyLabelT
            End Get
            Set(ByVal value As String)
                MyLabelT = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            ' The icon is drawn 16×16 at x 6 and centred vertically, e.g. at y 7 when Height is
            ' 30; the text then starts at x 26, or at x 6 when there is no icon.
            Dim x As Integer = 6
            If Not bIco Is Nothing Then
                e.Graphics.DrawImage(bIco, x, (Height - 16) \ 2, 16, 16)
                x += 20
            End If
            TextRenderer.DrawText(e.Graphics, MyLabelT, Font, New Point(x, (Height - Font.Height) \ 2), ForeColor)
        End Sub
    End Class
End Namespace
