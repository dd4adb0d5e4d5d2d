' Lets the user choose the central Access database file, the Word templates directory and five
' Outlook folders, and stores each choice with IfKey.SaveString. Every picker or text edit sets
' mDirty plus a flag for that one setting. Apply checks and saves only the flagged settings,
' clearing each flag once that setting is saved, so a setting that fails its check stays pending
' for the next Apply. The folder pickers write straight into the shared folder variables, so a new
' folder is in use before Apply runs; Load fills the controls from those shared values.
Imports System.IO
Friend Class frmOptions
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by any change; Apply's save steps are skipped while it is False, though a successful
    ''' Apply still refreshes settings.
    ''' </summary>
    Private mDirty As Boolean
    Private mSBuffer As String
    Private mSWBuffer As String
    ''' <summary>
    ''' Per-setting flags, each cleared by Apply only after its own value is saved.
    ''' </summary>
    Private mDBChanged As Boolean
    Private mTempChanged As Boolean
    Private mWordChanged As Boolean
    Private mContactsChanged As Boolean
    Private mInboxChanged As Boolean
    Private mSentChanged As Boolean
    Private mTaskChanged As Boolean
    Private mCalendarChanged As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' All five folder pickers follow the same steps: keep the current folder, let the user pick,
    ''' accept the pick only if its default item type matches, and otherwise put the old folder
    ''' back.
    ''' </summary>
    Private Sub cmdSelectCalendar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectCalendar.Click
        Dim olRestoreCont As IFOutlook.MAPIFolder
        ' Kept so that a cancelled picker, which leaves the folder Nothing, or a pick of the wrong
        ' type can be undone.
        olRestoreCont = OlCalendarFolder
        OlCalendarFolder = OlNS.PickFolder
        If Not OlCalendarFolder Is Nothing Then
            ' Only an appointment folder is accepted here; the label and flags change only on a
            ' valid pick.
            If OlCalendarFolder.DefaultItemType = IFOutlook.Item.wrpType.Appointment Then
                lblCalendar.Text = OlCalendarFolder.Name
                mDirty = True
                mCalendarChanged = True

            Else
                MessageBox.Show("The folder you have selected is not a calendar folder. Please select a valid calendar folder.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                OlCalendarFolder = olRestoreCont
            End If
        Else
            OlCalendarFolder = olRestoreCont
        End If
    End Sub
    ''' <summary>
    ''' Same pick, check and restore steps as the calendar picker, but for a contact folder.
    ''' </summary>
    Private Sub cmdSelectContacts_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectContacts.Click
        Dim olRestoreCont As IFOutlook.MAPIFolder
        olRestoreCont = OlContactsFolder
        OlContactsFolder = OlNS.PickFolder
        If Not OlContactsFolder Is Nothing Then
            If OlContactsFolder.DefaultItemType = IFOutlook.Item.wrpType.Contact Then
                lblContacts.Text = OlContactsFolder.Name
                mDirty = True
                mContactsChanged = True
            Else
                MessageBox.Show("The folder you have selected is not a contacts folder. Please select a valid contacts folder.", _
                 Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                OlContactsFolder = olRestoreCont
            End If
        Else
            OlContactsFolder = olRestoreCont
        End If
    End Sub

    ''' <summary>
    ''' Same pick, check and restore steps, but for a task folder.
    ''' </summary>
    Private Sub cmdSelectTask_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectTask.Click
        Dim olRestoreCont As IFOutlook.MAPIFolder
        olRestoreCont = OlTaskFolder
        OlTaskFolder = OlNS.PickFolder
        If Not OlTaskFolder Is Nothing Then
            If OlTaskFolder.DefaultItemType = IFOutlook.Item.wrpType.Task Then
                lblTask.Text = OlTaskFolder.Name
                mDirty = True
                mTaskChanged = True
            Else
                MessageBox.Show("The folder you have selected is not a task folder. Please select a valid task folder.", _
                                Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                OlTaskFolder = olRestoreCont
            End If
        Else
            OlTaskFolder = olRestoreCont
        End If
    End Sub
    ''' <summary>
    ''' CheckFileExists means the dialog returns only a file that exists when picked; Apply checks
    ''' again before saving.
    ''' </summary>
    Private Sub cmdDbBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDbBrowse.Click
        Dim oBrowse As New OpenFileDialog
        oBrowse.Filter = "Access databases (*.mdb)|*.mdb"
        oBrowse.Title = "Please select the directory on the server where your central database is located."
        oBrowse.CheckFileExists = True
        If oBrowse.ShowDialog(Me) = DialogResult.OK Then
            ' Setting Text also fires txtDatabase_TextChanged, which sets the same two flags.
            txtDatabase.Text = oBrowse.FileName
            mDBChanged = True
            mDirty = True
        End If
        oBrowse.Dispose()
    End Sub
    Private Sub cmdTemplateBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTemplateBrowse.Click
        ' RestrictToFilesystem limits the choice to real directories, whose path goes into the
        ' templates box.
        Dim oBrowse As New BrowseForFolder
        oBrowse.Description = "Please select your Word templates directory"
        oBrowse.Style = BrowseForFolder.Styles.RestrictToFilesystem
        If oBrowse.ShowDialog = DialogResult.OK Then
            txtTemplates.Text = oBrowse.Path
            mTempChanged = True
            mDirty = True
        End If
    End Sub
    ''' <summary>
    ''' Any edit counts as a change, even one that puts the old text back.
    ''' </summary>
    Private Sub txtDatabase_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDatabase.TextChanged
        mDBChanged = True
        mDirty = True
    End Sub
    ''' <summary>
    ''' Returns False if the database file or templates folder fails its check; other flagged
    ''' settings are still saved in the same pass.
    ''' </summary>
    Private Function Apply() As Boolean
        Apply = True
        If mDirty Then

            If mDBChanged Then
                ' Trailing backslashes are removed, e.g. "C:\data\db.mdb\" becomes
                ' "C:\data\db.mdb". This fires TextChanged again, setting mDBChanged, so the flag
                ' must be cleared after this line, as it is below.
                txtDatabase.Text = txtDatabase.Text.TrimEnd("\"c)
                If File.Exists(txtDatabase.Text) Then
                    IfKey.SaveString("Database", txtDatabase.Text)
                    IfDbLoc = txtDatabase.Text
                    ' IfDbLoc is updated first, then the open database is closed before
                    ' AddinDatabase.Open is called.
                    IfDb.Close()
                    IfDb = AddinDatabase.Open
                    ' Licences are checked against the database just opened.
                    CheckLicenses()
                    mDBChanged = False
                Else
                    MessageBox.Show("File not found" & vbNewLine & vbNewLine & _
                    txtDatabase.Text, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' Apply is marked failed but not left; mDBChanged stays True so the next Apply
                    ' tries again.
                    Apply = False
                End If
            End If
            If mTempChanged Then
                If Directory.Exists(txtTemplates.Text) Then
                    ' An empty box never gets here, because Directory.Exists returns False for it,
                    ' so Substring cannot be called on a zero-length string.
                    If txtTemplates.Text.Substring(txtTemplates.Text.Length - 1, 1) <> "\" Then
                        ' A trailing backslash is added, e.g. "C:\Templates" becomes
                        ' "C:\Templates\". This also fires TextChanged, which is why mTempChanged
                        ' is cleared only after the save.
                        txtTemplates.Text = txtTemplates.Text & "\"
                    End If
                    IfKey.SaveString("Templates", txtTemplates.Text)
                    mTempChanged = False
                Else
                    MessageBox.Show("Folder not found" & vbNewLine & vbNewLine & _
                    txtTemplates.Text, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Apply = False
                End If
            End If

            ' Each folder is stored as two keys, its entry ID and its store ID, under names that
            ' share a prefix.
            If mInboxChanged Then
                IfKey.SaveString("Inbox", OlInboxFolder.EntryId)
                IfKey.SaveString("InboxStore", OlInboxFolder.StoreId)
                mInboxChanged = False
            End If
            If mSentChanged Then
                IfKey.SaveString("Sent", OlSentFolder.EntryId)
                IfKey.SaveString("SentStore", OlSentFolder.StoreId)
                mSentChanged = False
            End If
            If mContactsChanged Then
                IfKey.SaveString("Contacts", OlContactsFolder.EntryId)
                IfKey.SaveString("ContactsStore", OlContactsFolder.StoreId)
                mContactsChanged = False
            End If
            If mTaskChanged Then
                IfKey.SaveString("Tasks", OlTaskFolder.EntryId)
                IfKey.SaveString("TasksStore", OlTaskFolder.StoreId)
                mTaskChanged = False
            End If
            If mCalendarChanged Then
                IfKey.SaveString("Calendar", OlCalendarFolder.EntryId)
                IfKey.SaveString("CalendarStore", OlCalendarFolder.StoreId)
                mCalendarChanged = False
            End If

        End If
        ' mDirty is cleared only when every check passed. After a partial failure the settings
        ' that passed are already saved, and only the failed ones keep their flags.
        If Apply Then
            mDirty = False
            OutlookAddin.SettingsRefresh()
        End If
    End Function
    Private Sub txtTemplates_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTemplates.TextChanged
        mTempChanged = True
        mDirty = True
    End Sub

    Private Sub cmdSelectInbox_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectInbox.Click
        Dim olRestoreCont As IFOutlook.MAPIFolder
        olRestoreCont = OlInboxFolder
        OlInboxFolder = OlNS.PickFolder
        If Not OlInboxFolder Is Nothing Then

            If OlInboxFolder.DefaultItemType = IFOutlook.Item.wrpType.Mail Then
                lblInbox.Text = OlInboxFolder.Name
                mDirty = True
                mInboxChanged = True
            Else
                MessageBox.Show("The folder you have selected is not a mail folder. " & _
                "Please select a valid mail folder.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                OlInboxFolder = olRestoreCont
            End If
        Else
            OlInboxFolder = olRestoreCont
        End If

    End Sub

    Private Sub cmdSelectSent_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectSent.Click
        Dim olRestoreCont As IFOutlook.MAPIFolder
        olRestoreCont = OlSentFolder
        OlSentFolder = OlNS.PickFolder
        If Not OlSentFolder Is Nothing Then

            If OlSentFolder.DefaultItemType = IFOutlook.Item.wrpType.Mail Then
                lblSent.Text = OlSentFolder.Name
                mDirty = True
                mSentChanged = True
            Else
                MessageBox.Show("The folder you have selected is not a mail folder. " & _
                "Please select a valid mail folder.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                OlSentFolder = olRestoreCont
            End If
        Else
            OlSentFolder = olRestoreCont
        End If

    End Sub
    ''' <summary>
    ''' Setting the two text boxes fires their TextChanged handlers, which set change flags; those
    ''' flags and mDirty are reset after the boxes are filled, so opening the form alone counts as
    ''' no change.
    ''' </summary>
    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtDatabase.Text = IfDbLoc
        txtTemplates.Text = IfTemplatesLoc

        mDBChanged = False
        mTempChanged = False
        mWordChanged = False
        mInboxChanged = False
        mSentChanged = False

        ' The contacts folder is checked for Nothing; the other four folders are read directly.
        If Not OlContactsFolder Is Nothing Then
            lblContacts.Text = OlContactsFolder.Name
        End If
        lblInbox.Text = OlInboxFolder.Name
        lblSent.Text = OlSentFolder.Name
        lblTask.Text = OlTaskFolder.Name
        lblCalendar.Text = OlCalendarFolder.Name

        ' Shows the licence count, e.g. 5 gives "5 users".
        lblUsers.Text = CStr(IfLicenseCount) & " users"
        mDirty = False
    End Sub
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' If Apply fails the dialog stays open, with the warning already shown, so the user can
        ' correct the entry.
        If Apply() Then
            Me.Close()
        End If

    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Nothing is saved here, but folder picks already made remain in the shared folder
        ' variables.
        OutlookAddin.SettingsRefresh()
        Me.Close()
    End Sub
    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        ' Applies without closing; the result is ignored because Apply has already shown any
        ' warning.
        Call Apply()
    End Sub
    Private Sub cmdUpgrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpgrade.Click
        ' The user label is refreshed from IfLicenseCount only when the upgrade dialog returns OK.
        Dim oForm As New frmUpgrade
        If oForm.ShowDialog() = DialogResult.OK Then
            Me.lblUsers.Text = CStr(IfLicenseCount) & " users"
        End If
    End Sub
End Class
