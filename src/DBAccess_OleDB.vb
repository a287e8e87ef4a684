''' <summary>
''' Data access to the Jet database file through OLE DB. Every call opens the connection, runs its
''' command and closes the connection again, but for ExecuteCmdPar, whose reader closes it.
''' </summary>
Public Class DBAccess_OleDB
    Private conn As OleDb.OleDbConnection

    ''' <summary>
    ''' DBPath is relative to the program's folder.
    ''' </summary>
    Public Sub New(ByVal DBPath As String)
        conn = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(DBAccess_OleDB).Assembly.Location), DBPath))
    End Sub

    Public Function GetDataTable(ByVal sql As String) As DataTable
        Dim dt As New DataTable
        Dim da As New OleDb.OleDbDataAdapter(sql, conn)
        da.Fill(dt)
        Return dt
    End Function

    Public Function ExecuteCmd(ByVal sql As String) As Integer
        Return ExecuteCmd(sql, Nothing)
    End Function

    ''' <summary>
    ''' The parameters are bound by position, in the order their placeholders stand in sql.
    ''' </summary>
    Public Function ExecuteCmd(ByVal sql As String, ByVal Para As OleDb.OleDbParameterCollection) As Integer
        Try
            conn.Open()
            Return CreateCommand(sql, Para).ExecuteNonQuery()
        Finally
            conn.Close()
        End Try
    End Function

    Public Function ExecuteCmdPar(ByVal sql As String) As OleDb.OleDbDataReader
        Return ExecuteCmdPar(sql, Nothing)
    End Function

    Public Function ExecuteCmdPar(ByVal sql As String, ByVal Para As OleDb.OleDbParameterCollection) As OleDb.OleDbDataReader
        conn.Open()
        Return CreateCommand(sql, Para).ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    Public Function ExecuteScalar(ByVal sql As String) As Object
        Try
            conn.Open()
            Return CreateCommand(sql, Nothing).ExecuteScalar()
        Finally
            conn.Close()
        End Try
    End Function

    Public Sub ClearConnect()
        conn.Close()
        conn.Dispose()
    End Sub

    Private Function CreateCommand(ByVal sql As String, ByVal Para As OleDb.OleDbParameterCollection) As OleDb.OleDbCommand
        Dim cmd As New OleDb.OleDbCommand(sql, conn)
        If Para IsNot Nothing Then
            For Each p As OleDb.OleDbParameter In Para
                cmd.Parameters.AddWithValue(p.ParameterName, p.Value)
            Next
        End If
        Return cmd
    End Function
End Class
