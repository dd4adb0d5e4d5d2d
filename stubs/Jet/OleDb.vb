' Stand-in for System.Data.OleDb with the Microsoft Jet 4.0 OLE DB provider (Mono has no OleDb and
' there is no Jet here). A .mdb is a SQLite file; the work goes to SQLite through Mono.Data.Sqlite,
' and the Jet SQL the code sends is turned into SQLite's by a few replacements (Translate).
Imports System.Data.Common
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Class OleDbException
        Inherits DbException
        Public Sub New(ByVal message As String, Optional ByVal inner As Exception = Nothing)
            MyBase.New(message, inner)
        End Sub
    End Class

    Friend Class OleDbConnection
        Private mConnectionString As String
        Friend Inner As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            mConnectionString = connectionString
        End Sub

        Public Property ConnectionString() As String
            Get
                Return mConnectionString
            End Get
            Set(ByVal value As String)
                mConnectionString = value
            End Set
        End Property

        ' Jet opens an existing file only; it creates none.
        Public Sub Open()
            ' Only Data Source is read here and the Provider part of the string is ignored, so
            ' this stub opens the file whatever provider is named. The real OleDbConnection fails
            ' when the named provider is not installed.
            Dim m As Match = Regex.Match(mConnectionString, "Data Source\s*=\s*(""([^""]*)""|([^;]*))", RegexOptions.IgnoreCase)
            Dim path As String = m.Groups(2).Value & m.Groups(3).Value
            ' Paths the code builds Windows-style ("dir\track2000.mdb") reach SQLite unmapped.
            If IO.Path.DirectorySeparatorChar = "/"c Then path = path.Replace("\"c, "/"c)
            If Not IO.File.Exists(path) Then Throw New OleDbException("Could not find file '" & path & "'.")
            Try
                Inner = New SqliteConnection("Data Source=" & path)
                Inner.Open()
                Using c As New SqliteCommand("SELECT COUNT(*) FROM sqlite_master", Inner)
                    c.ExecuteScalar()
                End Using
            Catch ex As Exception
                If Inner IsNot Nothing Then Inner.Close()
                Inner = Nothing
                Throw New OleDbException("Unrecognized database format '" & path & "'.", ex)
            End Try
        End Sub

        Public Sub Close()
            If Inner IsNot Nothing Then Inner.Close()
            Inner = Nothing
        End Sub

        Public ReadOnly Property State() As ConnectionState
            Get
                If Inner Is Nothing Then Return ConnectionState.Closed
                Return ConnectionState.Open
            End Get
        End Property
    End Class

    Friend Class OleDbCommand
        Public CommandText As String
        Public Connection As OleDbConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal sql As String, ByVal conn As OleDbConnection)
            CommandText = sql
            Connection = conn
        End Sub

        ' Jet SQL to SQLite SQL. Literals ('...') and the text between them are treated apart:
        ' keywords change only outside literals, dates only inside them.
        Friend Shared Function Translate(ByVal sql As String) As String
            Dim parts() As String = Regex.Split(sql, "('(?:[^']|'')*')")
            Dim sb As New Text.StringBuilder
            For Each p As String In parts
                If p.StartsWith("'") Then
                    sb.Append(DateLiteral(p))
                Else
                    p = Regex.Replace(p, "@@Identity", "last_insert_rowid()", RegexOptions.IgnoreCase)
                    p = Regex.Replace(p, "\bDELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
                    p = Regex.Replace(p, "FORMAT\s*\(\s*(\w+)\s*,\s*""0+""\s*\)", "CAST($1 AS INTEGER)", RegexOptions.IgnoreCase)
                    p = Regex.Replace(p, "\bTrue\b", "1", RegexOptions.IgnoreCase)
                    p = Regex.Replace(p, "\bFalse\b", "0", RegexOptions.IgnoreCase)
                    sb.Append(p)
                End If
            Next
            Return sb.ToString()
        End Function

        ' A literal that is a date the way VB writes one into a string (CStr of a Date: the
        ' culture's "G" pattern, or "d" when there is no time) is stored as an ISO date, which
        ' the reader turns back into a DateTime.
        Private Shared Function DateLiteral(ByVal lit As String) As String
            Dim s As String = lit.Substring(1, lit.Length - 2)
            Dim d As DateTime
            If DateTime.TryParseExact(s, New String() {"G", "d"}, CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then
                Return "'" & d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
            End If
            Return lit
        End Function

        Private Function Prepare() As SqliteCommand
            If Connection Is Nothing OrElse Connection.Inner Is Nothing Then
                Throw New InvalidOperationException("The connection is not open.")
            End If
            Return New SqliteCommand(Translate(CommandText), Connection.Inner)
        End Function

        Public Function ExecuteNonQuery() As Integer
            Try
                Using c As SqliteCommand = Prepare()
                    Return c.ExecuteNonQuery()
                End Using
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Try
                Dim c As SqliteCommand = Prepare()
                Return New OleDbDataReader(c, c.ExecuteReader())
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        ' Nothing when there is no row, as OleDb gives.
        Public Function ExecuteScalar() As Object
            Dim r As OleDbDataReader = ExecuteReader()
            Try
                If r.Read() Then Return r.GetValue(0)
                Return Nothing
            Finally
                r.Close()
            End Try
        End Function
    End Class

    Friend Class OleDbDataReader
        Private mCommand As SqliteCommand
        Private mReader As SqliteDataReader

        Friend Sub New(ByVal c As SqliteCommand, ByVal r As SqliteDataReader)
            mCommand = c
            mReader = r
        End Sub

        Public Function Read() As Boolean
            Try
                Return mReader.Read()
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public ReadOnly Property HasRows() As Boolean
            Get
                Return mReader.HasRows
            End Get
        End Property

        Public ReadOnly Property FieldCount() As Integer
            Get
                Return mReader.FieldCount
            End Get
        End Property

        Public Function GetName(ByVal i As Integer) As String
            Return mReader.GetName(i)
        End Function

        ' Jet's autonumbers, longs and counts are Int32; SQLite gives Int64.
        Public Function GetFieldType(ByVal i As Integer) As Type
            Dim t As Type = mReader.GetFieldType(i)
            If t Is GetType(Long) Then Return GetType(Integer)
            Return t
        End Function

        Public Function GetValue(ByVal i As Integer) As Object
            Dim v As Object = mReader.GetValue(i)
            If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then
                Return CInt(v)
            End If
            Return v
        End Function

        Public Function IsDBNull(ByVal i As Integer) As Boolean
            Return mReader.IsDBNull(i)
        End Function

        ''' <summary>
        ''' In this stub GetString, GetInt32 and GetDateTime convert the value with CStr, CInt and
        ''' CDate, so a text column holding "12" gives 12 from GetInt32. The real OleDbDataReader
        ''' does no conversion and throws InvalidCastException when the column is not of the asked
        ''' type.
        ''' </summary>
        Public Function GetString(ByVal i As Integer) As String
            Return CStr(GetValue(i))
        End Function

        Public Function GetInt32(ByVal i As Integer) As Integer
            Return CInt(GetValue(i))
        End Function

        Public Function GetDateTime(ByVal i As Integer) As DateTime
            Return CDate(GetValue(i))
        End Function

        Public Sub Close()
            mReader.Close()
            mCommand.Dispose()
        End Sub
    End Class

    Friend Class OleDbDataAdapter
        Public SelectCommand As OleDbCommand
        Public ReadOnly TableMappings As New DataTableMappingCollection()

        ' Adds the rows of SelectCommand to the table, and the columns it lacks.
        Public Function Fill(ByVal table As DataTable) As Integer
            ' Unlike the real DbDataAdapter.Fill, which opens a closed connection for the fill and
            ' closes it again afterwards, this stub needs the connection already open (Prepare
            ' throws otherwise), and it ignores TableMappings, naming the columns straight from
            ' the reader.
            Dim r As OleDbDataReader = SelectCommand.ExecuteReader()
            Dim n As Integer
            Try
                For i As Integer = 0 To r.FieldCount - 1
                    If Not table.Columns.Contains(r.GetName(i)) Then table.Columns.Add(r.GetName(i), r.GetFieldType(i))
                Next
                Dim values(r.FieldCount - 1) As Object
                While r.Read()
                    For i As Integer = 0 To r.FieldCount - 1
                        values(i) = r.GetValue(i)
                    Next
                    table.Rows.Add(values)
                    n += 1
                End While
            Finally
                r.Close()
            End Try
            Return n
        End Function
    End Class

End Namespace
