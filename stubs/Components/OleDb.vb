' Stand-in for the Jet OLE DB provider (System.Data.OleDb with Microsoft.Jet.OLEDB.4.0), which
' neither Mono nor this machine has. It keeps the members the pages call and hands the work on to
' SQLite (Mono.Data.Sqlite) over the file that the connection string's Data Source names.
Imports Mono.Data.Sqlite

Namespace OleDb

    Public Enum OleDbType
        [Integer]
        [Char]
        VarChar
    End Enum

    Public Class OleDbConnection
        Public ConnectionString As String
        Friend Connection As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Sub Open()
            ' Only the Data Source part means anything to SQLite; the Jet provider name is dropped.
            Dim part As String
            For Each part In ConnectionString.Split(";"c)
                If part.Trim().StartsWith("Data Source=", StringComparison.OrdinalIgnoreCase) Then
                    Connection = New SqliteConnection(part.Trim())
                End If
            Next
            Connection.Open()
        End Sub

        Public Sub Close()
            Connection.Close()
        End Sub
    End Class

    Public Class OleDbParameter
        Public ParameterName As String
        Public Value As Object

        ' The type is not kept: SQLite takes each value as it comes.
        Public Sub New(ByVal name As String, ByVal dataType As OleDbType)
            ParameterName = name
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly items As New System.Collections.Generic.List(Of OleDbParameter)

        Public Function Add(ByVal parameter As OleDbParameter) As OleDbParameter
            items.Add(parameter)
            Return parameter
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As OleDbParameter
            Get
                Return items.Find(Function(p) p.ParameterName = name)
            End Get
        End Property
    End Class

    Public Class OleDbCommand
        Private ReadOnly sql As String
        Private ReadOnly connection As OleDbConnection
        Public ReadOnly Parameters As New OleDbParameterCollection

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            Me.sql = sql
            Me.connection = connection
        End Sub

        ' OLE DB binds by position: the n-th marker, "?" or "@name", takes the n-th parameter added.
        Public Function ExecuteNonQuery() As Integer
            Dim index As Integer = -1
            Dim positional As String = System.Text.RegularExpressions.Regex.Replace(sql, "\?|@[^\s,()=]+",
                Function(m)
                    index += 1
                    Return "@p" & index
                End Function)
            Using command As New SqliteCommand(positional, connection.Connection)
                For i As Integer = 0 To Parameters.items.Count - 1
                    command.Parameters.AddWithValue("@p" & i, Parameters.items(i).Value)
                Next
                Return command.ExecuteNonQuery()
            End Using
        End Function
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly adapter As SqliteDataAdapter

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            adapter = New SqliteDataAdapter(sql, connection.Connection)
        End Sub

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Return adapter.Fill(dataSet, srcTable)
        End Function
    End Class

End Namespace
