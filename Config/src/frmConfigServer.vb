' Configures the shared folders and tracking database for the server: the form starts the mail
' client through the IFOutlook wrapper, lets the user pick a parent folder and a contacts folder,
' and on OK finds or creates an InFocus folder with mail, calendar and task subfolders. It then
' creates or reuses track2000.mdb, stores each folder's store and entry IDs in its setupdata
' table, and writes the same IDs to server and local registry settings. The Load handler must
' succeed before any browse button works, and both browse buttons must be used before OK, since OK
' reads the folders they set.
Imports System.Runtime.InteropServices
Imports InFocus3
Imports InFocus3.IFOutlook
Imports Config.Startup

Public Class frmConfigServer

    ''' <summary>
    ''' Started in Load; Quit is called on it only at the end of a successful OK.
    ''' </summary>
    Private mOlApp As Application
    Private mOlNamespace As MAPINameSpace

    ''' <summary>
    ''' Parent folder chosen with the Outlook browse button; OK searches it for an existing InFocus
    ''' folder or creates one inside it.
    ''' </summary>
    Private mMapiFolder As IFOutlook.MAPIFolder

    ''' <summary>
    ''' Set only by the contacts browse button, and only to a folder whose default item type is
    ''' contact.
    ''' </summary>
    Private mContactsFolder As MAPIFolder

    ''' <summary>
    ''' Display names used when the subfolders are created, and as fallback lookups when an existing
    ''' InFocus folder is reused.
    ''' </summary>
    Private Const mcMailFolderName As String = "InFocus Mail"
    Private Const mcCalendarFolderName As String = "InFocus Calendar"
    Private Const mcTaskFolderName As String = "InFocus Tasks"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. ab'c
    ''' becomes ab''c; Nothing is passed back unchanged.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

#Region "Event handlers"
    Private Sub frmConfigServer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On failure the form closes at once, so no other handler runs with a missing application
        ' object.
        mOlApp = InFocus3.IFOutlook.Application.Start()
        If mOlApp Is Nothing Then
            MessageBox.Show("Could not start Outlook. Make sure Outlook is properly installed and not running.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.Close()
            Exit Sub
        End If
        mOlNamespace = mOlApp.GetMapiNamespace
        If mOlNamespace Is Nothing Then
            MessageBox.Show("Could not get MAPI namespace object.")
            Me.Close()
        End If
    End Sub

    Private Sub cmdBrowseDatabase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowseDatabase.Click
        Dim oBrowse As New BrowseForFolder
        oBrowse.Description = "Please select your database directory"
        oBrowse.Style = BrowseForFolder.Styles.RestrictToFilesystem

        If (oBrowse.ShowDialog() = DialogResult.OK) Then
            Me.txtDatabaseLoc.Text = oBrowse.Path
        End If
    End Sub

    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' Settings validation
        If txtDatabaseLoc.Text.Length = 0 Then
            MessageBox.Show("Please specify a database directory.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If txtIfFolder.Text.Length = 0 Then
            MessageBox.Show("Please specify an Outlook folder.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If txtContactsFolder.Text.Length = 0 Then
            MessageBox.Show("Please specify a contacts folder.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' Declarations
        Dim oPublicFolder As MAPIFolder
        Dim oPublicMail As MAPIFolder
        Dim oPublicCal As MAPIFolder
        Dim oPublicTasks As MAPIFolder
        Dim bFolderExists As Boolean = False
        Dim i As Integer
        Dim db As Database
        Dim strDBPath As String, strDirectory As String
        Dim bNewDB As Boolean

        ' Look for an existing InFocus folder
        For i = 1 To mMapiFolder.Folders.Count
            ' Names shorter than seven characters are skipped so the Substring call has enough
            ' characters to read.
            If mMapiFolder.Folders(i).Name.Length >= 7 Then
                ' The match is a case-insensitive prefix test, so any folder name beginning with
                ' infocus counts; the loop does not stop, so with several matches the last one is
                ' used.
                If (mMapiFolder.Folders(i).Name.ToLower.Substring(0, 7) = "infocus") Then
                    oPublicFolder = mMapiFolder.Folders(i)
                    bFolderExists = True
                End If
            End If
        Next

        If bFolderExists Then
            Select Case MessageBox.Show("There is already a folder named " & oPublicFolder.Name & " here. Would you like to use this folder? If you select no, the folder will be deleted.", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.Cancel
                    Exit Sub
                Case DialogResult.No
                    ' The existing folder is deleted and the flag cleared so the creation block
                    ' below makes a fresh one.
                    oPublicFolder.Delete()
                    bFolderExists = False
                Case DialogResult.Yes
                    With oPublicFolder
                        ' Each subfolder is looked up by its short name first (ifmail, ifcalendar,
                        ' iftasks) and otherwise by its display-name constant.
                        If .Folders.Item("ifmail") Is Nothing Then
                            oPublicMail = .Folders.Item(mcMailFolderName)
                        Else
                            oPublicMail = .Folders.Item("ifmail")
                        End If
                        If .Folders.Item("ifcalendar") Is Nothing Then
                            oPublicCal = .Folders.Item(mcCalendarFolderName)
                        Else
                            oPublicCal = .Folders.Item("ifcalendar")
                        End If
                        If .Folders.Item("iftasks") Is Nothing Then
                            oPublicTasks = .Folders.Item(mcTaskFolderName)
                        Else
                            oPublicTasks = .Folders.Item("iftasks")
                        End If
                    End With
            End Select
        End If

        'Create infocus public folders if they don't exist yet
        If Not bFolderExists Then
            Try
                ' Creating the parent folder is the step that needs folder creation rights, so its
                ' COM error is caught and reported before any subfolders are attempted.
                oPublicFolder = mMapiFolder.Folders.Add("InFocus")
            Catch comEx As COMException
                MessageBox.Show("Could not create InFocus folder. Error: " & comEx.Message & " Note: this configuration can only be done by someone with suitable Outlook folder creation proviliges.", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            ' The second argument sets the default item type, so the three subfolders hold mail,
            ' appointments and tasks respectively.
            oPublicMail = oPublicFolder.Folders.Add(mcMailFolderName, wrpDefaultFolders.Inbox)
            oPublicCal = oPublicFolder.Folders.Add(mcCalendarFolderName, wrpDefaultFolders.Calendar)
            oPublicTasks = oPublicFolder.Folders.Add(mcTaskFolderName, wrpDefaultFolders.Tasks)
        End If

        ' Check to see if the database exists or not as well
        strDBPath = txtDatabaseLoc.Text
        ' Validation above guarantees at least one character, so Length - 1 is never negative;
        ' both C:\Data and C:\Data\ give C:\Data\track2000.mdb.
        If strDBPath.Substring(strDBPath.Length - 1, 1) = "\" Then
            strDBPath += "track2000.mdb"
        Else
            strDBPath += "\track2000.mdb"
        End If
        ' Any folder changes made above remain in place if the user cancels here.
        If System.IO.File.Exists(strDBPath) Then
            Select Case MessageBox.Show("There is already an InFocus database at this location, would you like to use it? (If not, it will be overwritten and all tracking information will be lost.)", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.No
                    Try
                        ' Deleting the old file makes it a new database; if the delete fails the
                        ' handler stops before any registry values are written.
                        System.IO.File.Delete(strDBPath)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End Try
                    bNewDB = True
                Case DialogResult.Yes
                    bNewDB = False
                Case DialogResult.Cancel
                    Exit Sub
            End Select
        Else
            bNewDB = True
        End If

        If System.IO.File.Exists(strDBPath) And (bNewDB = False) Then
            Dim strSQL As String
            Dim dberror As Exception

            ' A reused database already has setupdata rows, so its four folder rows are updated in
            ' place rather than inserted.
            db = Database.Open(strDBPath)

            strSQL = "UPDATE setupdata SET storeid = '" & SqlText(mContactsFolder.StoreId) & "', entryid = '" & SqlText(mContactsFolder.EntryId) & "' WHERE folder = 'contacts'"
            ' Only the contacts update is wrapped; its error is shown and the remaining updates
            ' still run.
            Try
                db.Execute(strSQL)
            Catch dberror
                MessageBox.Show(dberror.Message)
            End Try

            strSQL = "UPDATE setupdata SET storeid = '" & SqlText(oPublicMail.StoreId) & "', entryid = '" & SqlText(oPublicMail.EntryId) & "' WHERE folder = 'ifmail'"
            db.Execute(strSQL)
            strSQL = "UPDATE setupdata SET storeid = '" & SqlText(oPublicCal.StoreId) & "', entryid = '" & SqlText(oPublicCal.EntryId) & "' WHERE folder = 'ifcalendar'"
            db.Execute(strSQL)
            strSQL = "UPDATE setupdata SET storeid = '" & SqlText(oPublicTasks.StoreId) & "', entryid = '" & SqlText(oPublicTasks.EntryId) & "' WHERE folder = 'iftasks'"
            db.Execute(strSQL)

            db.Close()
        End If

        If bNewDB Then
            ' Open the default database
            strDirectory = RegKey.GetString("Directory") & "track2000.mdb"
            db = Database.Open(strDirectory)
            ' Store various things in the database
            Dim strSQL As String
            ' A new database gets one row per folder keyed by the folder column, matching the
            ' names the update branch uses.
            strSQL = "INSERT INTO setupdata (folder, storeid, entryid) VALUES ('contacts', '" & SqlText(mContactsFolder.StoreId) & "', '" & SqlText(mContactsFolder.EntryId) & "')"
            db.Execute(strSQL)
            strSQL = "INSERT INTO setupdata (folder, storeid, entryid) VALUES ('ifmail', '" & SqlText(oPublicMail.StoreId) & "', '" & SqlText(oPublicMail.EntryId) & "')"
            db.Execute(strSQL)
            strSQL = "INSERT INTO setupdata (folder, storeid, entryid) VALUES ('ifcalendar', '" & SqlText(oPublicCal.StoreId) & "', '" & SqlText(oPublicCal.EntryId) & "')"
            db.Execute(strSQL)
            strSQL = "INSERT INTO setupdata (folder, storeid, entryid) VALUES ('iftasks', '" & SqlText(oPublicTasks.StoreId) & "', '" & SqlText(oPublicTasks.EntryId) & "')"
            db.Execute(strSQL)
            ' The notes row keeps today's date, passed through Encryption.EncodeDate, in its
            ' storeid column and has no entryid.
            strSQL = "INSERT INTO setupdata (folder, storeid) VALUES ('notes', '" & SqlText(Encryption.EncodeDate(Now.Date)) & "')"
            db.Execute(strSQL)

            db.Close()

            ' Move the database
            Try
                ' The filled-in default database is moved, not copied, to the chosen location, so
                ' afterwards it no longer sits in the default directory.
                System.IO.File.Move(strDirectory, strDBPath)
            Catch ex As Exception
                MessageBox.Show(ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        End If

        ' Server settings
        RegKey.SetServerValue("Contacts", mContactsFolder.EntryId)
        ' Each folder is stored as an entry ID plus its store ID, under paired names such as
        ' PublicMail and PublicMailStore.
        RegKey.SetServerValue("ContactsStore", mContactsFolder.StoreId)
        RegKey.SetServerValue("PublicMail", oPublicMail.EntryId)
        RegKey.SetServerValue("PublicMailStore", oPublicMail.StoreId)
        RegKey.SetServerValue("PublicCalendar", oPublicCal.EntryId)
        RegKey.SetServerValue("PublicCalendarStore", oPublicCal.StoreId)
        RegKey.SetServerValue("PublicTask", oPublicTasks.EntryId)
        RegKey.SetServerValue("PublicTaskStore", oPublicTasks.StoreId)
        ' Local settings
        RegKey.SaveString("Contacts", mContactsFolder.EntryId)
        ' The same eight values are saved to the local settings with the same names.
        RegKey.SaveString("ContactsStore", mContactsFolder.StoreId)
        RegKey.SaveString("PublicMail", oPublicMail.EntryId)
        RegKey.SaveString("PublicMailStore", oPublicMail.StoreId)
        RegKey.SaveString("PublicCalendar", oPublicCal.EntryId)
        RegKey.SaveString("PublicCalendarStore", oPublicCal.StoreId)
        RegKey.SaveString("PublicTask", oPublicTasks.EntryId)
        RegKey.SaveString("PublicTaskStore", oPublicTasks.StoreId)

        ' Store the database
        RegKey.SetServerValue("Database", strDBPath)

        ' Cleanup
        mOlApp.Quit()
        ' The database path is written only to the server settings, not to the local ones.
        Me.Close()
    End Sub

    Private Sub cmdBrowseOutlook_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowseOutlook.Click
        ' PickFolder gives Nothing when the dialog is cancelled, which leaves the earlier choice
        ' and text in place.
        Dim picked As IFOutlook.MAPIFolder = mOlNamespace.PickFolder()
        If Not (picked Is Nothing) Then
            mMapiFolder = picked
            txtIfFolder.Text = mMapiFolder.Name
        End If
    End Sub

    Private Sub cmdBrowseContacts_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowseContacts.Click
        Dim picked As MAPIFolder = mOlNamespace.PickFolder()
        If Not (picked Is Nothing) Then
            ' Only a folder whose default item type is contact is kept and shown as the chosen
            ' contacts folder.
            If picked.DefaultItemType = Item.wrpType.Contact Then
                mContactsFolder = picked
                txtContactsFolder.Text = mContactsFolder.Name
            Else
                ' A rejected folder leaves any previously chosen contacts folder unchanged.
                MessageBox.Show("The folder you have selected is not a contacts folder. Please select a valid contacts folder.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If
    End Sub
#End Region
End Class
