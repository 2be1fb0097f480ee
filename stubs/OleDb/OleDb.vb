' Stand-in for the Jet OLE DB provider, a Windows host that is not on this machine: only the
' System.Data.OleDb members that DoLib's Latina and LaDing call. The SQL and its parameters are
' handed on unchanged to SQLite, and the "data source" of the connection string names the SQLite
' file.
Namespace System.Data.OleDb
    Public Class OleDbConnection
        Friend Conn As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Dim file As String = ""
            For Each part As String In connectionString.Split(";"c)
                Dim kv() As String = part.Split(New Char() {"="c}, 2)
                If kv.Length = 2 AndAlso kv(0).Trim().ToLower() = "data source" Then file = kv(1).Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
            Next
            ' Like Jet, a missing database file fails at Open instead of being created.
            Conn = New SqliteConnection("Data Source=" & file & ";FailIfMissing=True")
        End Sub

        Public Sub Open()
            Conn.Open()
        End Sub

        Public Sub Close()
            Conn.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private Cmd As SqliteCommand
        Public ReadOnly Parameters As OleDbParameterCollection

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            Cmd = New SqliteCommand(sql, connection.Conn)
            Parameters = New OleDbParameterCollection(Cmd)
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Cmd.ExecuteReader())
        End Function
    End Class

    Public Class OleDbParameterCollection
        Private Cmd As SqliteCommand

        Friend Sub New(ByVal c As SqliteCommand)
            Cmd = c
        End Sub

        ''' <summary>
        ''' OLE DB binds parameters by position, so the name is not handed on: each value fills the
        ''' next "?" of the SQL.
        ''' </summary>
        Public Sub AddWithValue(ByVal name As String, ByVal value As Object)
            Dim p As New SqliteParameter()
            p.Value = value
            Cmd.Parameters.Add(p)
        End Sub
    End Class

    Public Class OleDbDataReader
        Private Reader As SqliteDataReader

        Friend Sub New(ByVal r As SqliteDataReader)
            Reader = r
        End Sub

        Public Function Read() As Boolean
            Return Reader.Read()
        End Function

        Public Sub Close()
            Reader.Close()
        End Sub

        Default Public ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                Return Reader.GetValue(i)
            End Get
        End Property
    End Class
End Namespace
