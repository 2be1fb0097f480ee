Namespace Ctrls
    ''' <summary>
    ''' A list in details view. AddTit("a|b") makes the columns and each set of _WiList adds a row.
    ''' A click on a cell raises ItemSelect with the row's domain (its second column) and the text
    ''' of the cell; a click on a column header sorts the rows by it.
    ''' </summary>
    Public Class NewListView
        Inherits UserControl
        Private WithEvents List As New ListView
        Private Sorter As New DoLib.ListViewColumnSorter
        Private WiList As String() = {}
        Public Event ItemSelect(ByVal d As DoLib.DoInfo, ByVal NowAct As String)

        Public Sub New()
            List.View = View.Details
            List.FullRowSelect = True
            List.GridLines = True
            List.Dock = DockStyle.Fill
            Padding = New Padding(1)
            Controls.Add(List)
        End Sub
        Public Sub AddTit(ByVal tit As String)
            For Each t As String In Split(tit, "|")
                List.Columns.Add(t, 90)
            Next
        End Sub
        Public Property _WiList() As String()
            Get
                Return WiList
            End Get
            Set(ByVal value As String())
                WiList = value
                If value.Length > 0 Then List.Items.Add(New ListViewItem(value))
            End Set
        End Property
        Public Property _IsSel() As Boolean
            Get
                Return List.CheckBoxes
            End Get
            Set(ByVal value As Boolean)
                List.CheckBoxes = value
            End Set
        End Property
        Public Property _BoderColor() As Color
            Get
                Return BackColor
            End Get
            Set(ByVal value As Color)
                BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' Asks for the file with SaveAs and writes the column titles and then each row as CSV.
        ''' </summary>
        Public Sub SaveCsv(ByVal tit As String)
            Dim file As String = PublicFn.SaveAs(tit)
            If file = "" Then Exit Sub
            Dim sw As New IO.StreamWriter(file, False, System.Text.Encoding.UTF8)
            sw.WriteLine(String.Join(",", From c As ColumnHeader In List.Columns Select Csv(c.Text)))
            For Each it As ListViewItem In List.Items
                sw.WriteLine(String.Join(",", From s As ListViewItem.ListViewSubItem In it.SubItems Select Csv(s.Text)))
            Next
            sw.Close()
        End Sub
        Private Function Csv(ByVal s As String) As String
            If InStr(s, ",") > 0 Or InStr(s, """") > 0 Then Return """" & Replace(s, """", """""") & """"
            Return s
        End Function

        Private Sub List_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles List.MouseClick
            Dim hit As ListViewHitTestInfo = List.HitTest(e.Location)
            If hit.Item Is Nothing OrElse hit.SubItem Is Nothing Then Exit Sub
            RaiseEvent ItemSelect(New DoLib.DoInfo(hit.Item.SubItems(1).Text), hit.SubItem.Text)
        End Sub
        Private Sub List_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles List.ColumnClick
            If Sorter.SortColumn = e.Column And Sorter.Order = SortOrder.Ascending Then
                Sorter.Order = SortOrder.Descending
            Else
                Sorter.Order = SortOrder.Ascending
            End If
            Sorter.SortColumn = e.Column
            List.ListViewItemSorter = Sorter
            List.Sort()
        End Sub
    End Class
End Namespace
