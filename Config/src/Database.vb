Imports System.Data.OleDb
Class Database
	Protected mConnection As OleDbConnection
	Protected mCommand As OleDbCommand

	Shared Function Open(ByVal path As String) As Database
		Dim db As New Database()
		db.mConnection = New OleDbConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Data Source=""" & path & """")
		db.mCommand = New OleDbCommand()
		db.mCommand.Connection = db.mConnection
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
			mConnection.Close()
		Catch e As Exception
			MessageBox.Show(e)
		End Try
	End Sub

	Public Function GetAdapter(ByVal selectquery As String) As OleDbDataAdapter
		Dim rv As New OleDbDataAdapter
		rv.SelectCommand = New OleDbCommand(selectquery, mConnection)
		Return rv
	End Function

	Public Function [Execute](ByVal command As String) As Integer
		Dim rv As Integer
		Try
			mCommand.CommandText = command
			rv = mCommand.ExecuteNonQuery()
		Catch e As Exception
			MessageBox.Show(e, "Query: """ & command & """")
		End Try
		Return rv
	End Function

	Public Function Query(ByVal sql As String) As OleDbDataReader
		Dim rv As OleDb.OleDbDataReader
		Try
			mCommand.CommandText = sql
			rv = mCommand.ExecuteReader
		Catch e As Exception
			MessageBox.Show(e, "Query: """ & sql & """")
		End Try
		Return rv
	End Function

	Public Function Scalar(ByVal sql As String) As Object
		Dim rv As Object
		Try
			mCommand.CommandText = sql
			rv = mCommand.ExecuteScalar
		Catch e As Exception
			MessageBox.Show(e, "Query: """ & sql & """")
		End Try
		Return rv
	End Function

	Public Function GetLastIdentity() As Integer
		Dim rd As OleDbDataReader = Query("SELECT @@Identity")
		If rd Is Nothing Then Return 0 ' Query has shown the error; 0 is no id
		rd.Read()
		Dim id As Integer = rd.GetInt32(0)
		rd.Close()
		Return id
	End Function

	' converts a string to a form safely usable in a sql query.
	' a nullSubstitute can be given to be substituted in case the string is
	' null or "" and should not be empty.
	Public Shared Function ConvertString(ByRef s As String, Optional ByRef nullSubstitute As String = "") As String
		If s Is Nothing Then s = ""
		If nullSubstitute <> "" And s = "" Then Return nullSubstitute.Replace("'", "''")
		Return s.Replace("'", "''")
	End Function

	' converts a number for use in the sql string
	Public Shared Function ConvertNumber(ByRef s As String, ByRef nullSubstitute As Integer) As String
		If s = "" Then Return nullSubstitute.ToString
		Return s
	End Function
End Class
