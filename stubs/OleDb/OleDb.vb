' STAND-IN, not the real OLE DB. Mono's System.Data.OleDb throws "OleDb is not implemented" and
' there is no Jet engine for Linux, so these classes take the program's Jet SQL and run it on a
' SQLite file through Mono.Data.Sqlite. Only the members that the program calls are here.
' Placeholders (@name) are bound by position, as Jet binds them; dates and times are kept as text
' 'yyyy-MM-dd HH:mm:ss', in literals and parameters alike. A database file that does not exist is
' created on Open from the schema file beside it (same name, extension .sql).

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Private ReadOnly fileName As String
        Friend Sqlite As SqliteConnection

        Shared Sub New()
            JetFunctions.Register()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Dim m As Match = Regex.Match(connectionString, "Data Source=([^;]*)", RegexOptions.IgnoreCase)
            fileName = m.Groups(1).Value.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Sub

        Public Sub Open()
            If Sqlite IsNot Nothing Then
                Throw New InvalidOperationException("The connection is already open.")
            End If
            Dim isNew As Boolean = Not IO.File.Exists(fileName)
            Sqlite = New SqliteConnection("Data Source=" & fileName)
            Sqlite.Open()
            If isNew Then
                Using cmd As New SqliteCommand(IO.File.ReadAllText(IO.Path.ChangeExtension(fileName, ".sql")), Sqlite)
                    cmd.ExecuteNonQuery()
                End Using
            End If
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then
                Sqlite.Dispose()
                Sqlite = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits Collections.ObjectModel.Collection(Of OleDbParameter)

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Dim p As New OleDbParameter With {.ParameterName = parameterName, .Value = value}
            Add(p)
            Return p
        End Function
    End Class

    Public Class OleDbCommand
        Private ReadOnly sql As String
        Private ReadOnly conn As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            sql = cmdText
            conn = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = ToSqlite()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using cmd As SqliteCommand = ToSqlite()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>
        ''' The rows are read at once, so the reader holds no lock on the file while it is open.
        ''' </summary>
        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Dim table As DataTable = Fill(New DataTable)
            If (behavior And CommandBehavior.CloseConnection) <> 0 Then
                conn.Close()
            End If
            Return New OleDbDataReader(table)
        End Function

        ''' <summary>
        ''' A column given by CSng(...) as name holds Single values, as Jet gives them; the schema's
        ''' REAL columns are read as Single already.
        ''' </summary>
        Friend Function Fill(ByVal table As DataTable) As DataTable
            Dim read As New DataTable
            Using cmd As SqliteCommand = ToSqlite(), da As New SqliteDataAdapter(cmd)
                da.Fill(read)
            End Using
            Dim singles As List(Of String) = (From m As Match In Regex.Matches(sql, "\bCSng\s*\([^()@']*\)\s*as\s+(\w+)", RegexOptions.IgnoreCase) Select m.Groups(1).Value).ToList()
            For Each c As DataColumn In read.Columns
                table.Columns.Add(c.ColumnName, If(singles.Contains(c.ColumnName, StringComparer.OrdinalIgnoreCase), GetType(Single), c.DataType))
            Next
            For Each r As DataRow In read.Rows
                table.Rows.Add(r.ItemArray)
            Next
            table.AcceptChanges()
            Return table
        End Function

        ''' <summary>
        ''' Jet's SQL as SQLite takes it: date literals #y/m/d# become text, IsNull( becomes
        ''' JetIsNull( (SQLite reads IsNull as an operator), and the i-th @placeholder takes the
        ''' i-th parameter. Quoted text is left as it is.
        ''' </summary>
        Private Function ToSqlite() As SqliteCommand
            Dim cmd As SqliteCommand = conn.Sqlite.CreateCommand()
            Dim index As Integer = 0
            cmd.CommandText = Regex.Replace(sql, "'(?:[^']|'')*'|#\s*(\d+)/(\d+)/(\d+)\s*#|\bIsNull\s*\(|@\w+",
                Function(m As Match) As String
                    If m.Value.StartsWith("'") Then Return m.Value
                    If m.Value.StartsWith("#") Then
                        Return "'" & New Date(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), CInt(m.Groups(3).Value)).ToString("yyyy-MM-dd HH:mm:ss") & "'"
                    End If
                    If m.Value.StartsWith("@") Then
                        cmd.Parameters.Add(New SqliteParameter("@p" & index, ToSqliteValue(Parameters(index).Value)))
                        index += 1
                        Return "@p" & (index - 1)
                    End If
                    Return "JetIsNull("
                End Function, RegexOptions.IgnoreCase)
            Return cmd
        End Function

        ''' <summary>
        ''' A Single is kept as the Double of its own text, so that cstr of 113.4 gives "113.4", as in Jet.
        ''' </summary>
        Private Shared Function ToSqliteValue(ByVal value As Object) As Object
            If TypeOf value Is Single Then Return CDbl(CDec(value))
            If TypeOf value Is Date Then
                Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
            End If
            Return value
        End Function
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly cmd As OleDbCommand
        Private ReadOnly conn As OleDbConnection

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            conn = selectConnection
            cmd = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        ''' <summary>
        ''' A closed connection is opened for the fill and closed again, as a data adapter does.
        ''' </summary>
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim opened As Boolean = conn.Sqlite Is Nothing
            If opened Then conn.Open()
            Try
                Return cmd.Fill(dataTable).Rows.Count
            Finally
                If opened Then conn.Close()
            End Try
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly rows As DataTableReader

        Friend Sub New(ByVal table As DataTable)
            rows = table.CreateDataReader()
        End Sub

        Public Function Read() As Boolean
            Return rows.Read()
        End Function

        Public Function GetValue(ByVal ordinal As Integer) As Object
            Return rows.GetValue(ordinal)
        End Function

        Public Function GetString(ByVal ordinal As Integer) As String
            Return Convert.ToString(GetValue(ordinal))
        End Function

        Public Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal))
        End Function

        Public Sub Close()
            rows.Close()
        End Sub
    End Class
End Namespace
