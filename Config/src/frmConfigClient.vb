''' <summary>
''' Lets the user point at the central Access database and copies its setup values into the registry
''' through Startup.RegKey. On load the stored path is filled in, and the OK button is enabled only
''' while that text names an existing file. OK checks the file and queries the setupdata table. It
''' then saves the path and two columns from each of four folder rows.
''' </summary>
Public Class frmConfigClient
    Inherits System.Windows.Forms.Form

    Private mIfKey As RegSettings

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

	Private Sub cmdBrowseDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseDatabase.Click
		Dim dlgOpen As New OpenFileDialog

		dlgOpen.Filter = "Access databases (*.mdb)|*.mdb"
		dlgOpen.Title = "Please select the directory on the server where your central database is located."
		dlgOpen.CheckFileExists = True
		If dlgOpen.ShowDialog(Me) = DialogResult.OK Then
			txtDatabaseLoc.Text = dlgOpen.FileName
		End If
	End Sub

	Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
		Dim msgInvalidDatabase As String = "Invalid database. Could not find setupdata table."
		If txtDatabaseLoc.Text.Length = 0 Then
			MessageBox.Show("Please specify a database location.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Exit Sub
		End If
		Dim filename As String = txtDatabaseLoc.Text
		Dim db As Database
		Dim odbcqry As String

		If IO.File.Exists(filename) = False Then
			MessageBox.Show("Invalid database location.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Exit Sub
		End If

		' collect database info from database, read setupdata table
		db = Database.Open(filename)
		' ORDER BY folder makes the rows arrive as contacts, ifcalendar, ifmail, iftasks, which is
		' the fixed order the reads below assume.
		odbcqry = "SELECT * FROM (setupdata) WHERE folder IN ('contacts', 'ifcalendar', 'ifmail', 'iftasks' ) ORDER BY folder"
		Dim setuprd As OleDb.OleDbDataReader
		' Only COM errors are caught here; any other exception from the query propagates.
		Try
			setuprd = db.Query(odbcqry)
		Catch ex As System.Runtime.InteropServices.COMException
			MessageBox.Show("An error has occurred while querying the database. Make sure you have selected the correct database. Additional information: " & ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
			db.Close()
			Exit Sub
		End Try
		' No reader or no first row means the table lacks the expected data.
		If setuprd Is Nothing OrElse setuprd.Read = False Then
			MessageBox.Show(msgInvalidDatabase, MessageBoxButtons.OK, MessageBoxIcon.Error)
			db.Close()
			Exit Sub
		End If

		' Values are saved as each row is read, so a later exit leaves the earlier registry
		' entries already written. Column 2 goes to the folder key and column 1 to its Store key.
		Startup.RegKey.SaveString("Database", filename)
		Startup.RegKey.SaveString("Contacts", setuprd.GetString(2))
		Startup.RegKey.SaveString("ContactsStore", setuprd.GetString(1))

		If setuprd.Read = False Then
			MessageBox.Show(msgInvalidDatabase, MessageBoxButtons.OK, MessageBoxIcon.Error)
			db.Close()
			Exit Sub
		End If

		Startup.RegKey.SaveString("PublicCalendar", setuprd.GetString(2))
		Startup.RegKey.SaveString("PublicCalendarStore", setuprd.GetString(1))

		If setuprd.Read = False Then
			MessageBox.Show(msgInvalidDatabase, MessageBoxButtons.OK, MessageBoxIcon.Error)
			db.Close()
			Exit Sub
		End If

		Startup.RegKey.SaveString("PublicMail", setuprd.GetString(2))
		Startup.RegKey.SaveString("PublicMailStore", setuprd.GetString(1))

		If setuprd.Read = False Then
			MessageBox.Show(msgInvalidDatabase, MessageBoxButtons.OK, MessageBoxIcon.Error)
			db.Close()
			Exit Sub
		End If

		Startup.RegKey.SaveString("PublicTask", setuprd.GetString(2))
		Startup.RegKey.SaveString("PublicTaskStore", setuprd.GetString(1))

		setuprd.Close()
		db.Close()
		' read setupdata table ok
		' database config complete

		Me.Close()

		MessageBox.Show("InFocus has been configured and is now ready for use!", MessageBoxButtons.OK, MessageBoxIcon.Information)
	End Sub

	Private Sub frmConfigClient_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		txtDatabaseLoc.Text = Startup.RegKey.GetString("Database")
	End Sub

	Private Sub txtDatabaseLoc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDatabaseLoc.TextChanged
		' Re-evaluated on every edit, including the text set on load.
		cmdOk.Enabled = IO.File.Exists(txtDatabaseLoc.Text)
	End Sub
End Class
