Option Strict Off
Option Explicit On
Imports System.Data.OleDb

''' <summary>
''' Wraps one Jet OLE DB connection and one shared command. Execute, Query and Scalar each overwrite
''' that command's text.
''' </summary>
Friend Class Database
    Inherits Object

    '////////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////////
    '// Database.cls         V 1.0.0
    '// Created:             19/03/2003
    '//
    '// Connect with database file via OLE DB, in order to use Jet 4.0
    '// WARNING! Avoid using it, only for deployment reasons.
    '//
    '////////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////////

    '////////////////////////////////////////////////////////////////////////////////
    '// OLE DB database connection object to access Access-2000 databases (*.mdb)
    Protected mConnection As OleDbConnection
    Protected mCommand As OleDbCommand

    Public Shared Function Open(ByVal path As String) As Database

        Dim db As New Database()
        db.mConnection = New OleDbConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Data Source=""" & path & """")
        db.mCommand = New OleDbCommand()
        db.mCommand.Connection = db.mConnection
        ' The connection opens here; if that throws, no Database is returned. Callers must call
        ' Close.
        db.mCommand.Connection.Open()
        Return db
    End Function

    Public ReadOnly Property Connection() As OleDbConnection
        Get
            Return mConnection
        End Get
    End Property

    Public Sub Close()
        Try
            ' Errors are shown in a message box and not rethrown.
            mConnection.Close()
        Catch ex As Exception
            MessageBox.Show(ex)
        End Try
    End Sub


	'////////////////////////////////////////////////////////////////////////////////
	' Returns an OleDbDataAdapter object with the specified select query
    Public Function GetAdapter(ByVal selectquery As String) As OleDbDataAdapter
        Dim a As New OleDbDataAdapter()
        a.SelectCommand = New OleDbCommand(selectquery, mConnection)
        Return a
    End Function

    '////////////////////////////////////////////////////////////////////////////////
    ' Execute a command and return the number of records affected
    Public Function Execute(ByVal command As String) As Integer
        ' On failure this stays 0, the same as when no rows are affected.
        Dim recs As Integer

        Try
            mCommand.CommandText = command
            recs = mCommand.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex, "Query: """ & command & """")
        End Try

        Return recs
    End Function

    '////////////////////////////////////////////////////////////////////////////////
    ' Execute a query and return a data reader
    Public Function Query(ByVal sql As String) As OleDbDataReader
        Dim r As OleDbDataReader
        Try
            mCommand.CommandText = sql
            r = mCommand.ExecuteReader()
        Catch ex As Exception
            MessageBox.Show(ex, "Query: """ & sql & """")
        End Try
        ' Nothing on failure. The caller must close the reader.
        Return r
    End Function

    Public Function Scalar(ByVal sql As String) As Object
        Dim o As Object
        Try
            mCommand.CommandText = sql
            o = mCommand.ExecuteScalar()
        Catch ex As Exception
            MessageBox.Show(ex, "Query: """ & sql & """")
        End Try
        ' Nothing on failure or when the query returns no rows.
        Return o
    End Function

    '////////////////////////////////////////////////////////////////////////////////
    ' Returns the last identity value in this connection
    Public Function GetLastIdentity() As Integer
        'Quick an dirty method with Access-2000 (only one connection!)
        Dim r As OleDbDataReader = Query("SELECT @@Identity")
        If r Is Nothing Then Return 0 ' Query has shown the error; 0 is no id
        r.Read()
        Dim retorn As Integer = r.GetInt32(0)
        r.Close()
        Return retorn
    End Function
    ''' <summary>
    ''' Doubles single quotes for a SQL literal, e.g. O'Brien becomes O''Brien. Because s is ByRef,
    ''' a Nothing argument becomes "" in the caller.
    ''' </summary>
    Public Shared Function ConvertString(ByRef s As String, Optional ByRef nullSubstitute As String = "") As String
        If s Is Nothing Then s = ""
        If nullSubstitute <> "" And s = "" Then
            Return nullSubstitute.Replace("'", "''")
        Else
            Return s.Replace("'", "''")
        End If
    End Function
    ''' <summary>
    ''' s is returned unchanged, without escaping. An empty s gives the substitute, e.g. ("", 0)
    ''' gives "0".
    ''' </summary>
    Public Shared Function ConvertNumber(ByRef s As String, ByRef nullSubstitute As Integer) As String
        If s = "" Then
            Return nullSubstitute.ToString
        Else
            Return s
        End If
    End Function
End Class
