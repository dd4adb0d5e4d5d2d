Imports System.Runtime.InteropServices
Imports InFocus3.IFOutlook
Imports System.Data.OleDb

Partial Friend Class frmTrackView
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Company id used as the comp_id filter in every Refresh query and in the insert in TrackDoc;
    ''' Init looks it up by company name, or gets it from AddCompany when no row matches.
    ''' </summary>
    Private mCompId As Integer
    ''' <summary>
    ''' Contact loaded in Init from an entry id. NewMail addresses it, and NewApp and NewTask link
    ''' it. Init and the Closing handler release it, because the form instance is reused.
    ''' </summary>
    Private mThisContact As IFOutlook.Contact
    ''' <summary>
    ''' Company name taken from the company combo bar in Init. TrackDoc compares the open contact's
    ''' CompanyName against it, and the note forms are prefilled with it.
    ''' </summary>
    Private mThisCompany As String

    ''' <summary>
    ''' Comparer that becomes the list's ListViewItemSorter at the end of Init; its column, date and
    ''' icon flags are reset on every column click.
    ''' </summary>
    Private mComparer As New ListviewComparer
    ''' <summary>
    ''' Project filter: -1 means every project is shown; any other value is appended as "AND
    ''' x.proj_id = value" to each Refresh query. ToggleFilter sets it, and so does a project change
    ''' while the filter is checked.
    ''' </summary>
    Private mFilter As Integer
    ''' <summary>
    ''' Adapter that fills the table behind dvwProjects; Init replaces it on each call.
    ''' </summary>
    Private mProjDataAdapter As System.Data.OleDb.OleDbDataAdapter

    ' Drag/drop support for Windows 2003 API
    Public Const WM_DROPFILES As Integer = &H233
    ''' <summary>
    ''' Registers the window so the shell posts WM_DROPFILES to it; WndProc handles that message.
    ''' </summary>
    Private Declare Function DragAcceptFiles Lib "Shell32.dll" (ByVal hwnd As IntPtr, ByVal accept As Boolean) As Long
    ''' <summary>
    ''' Called twice per drop in WndProc: once with index -1 to get the file count, then once per
    ''' index to copy each name into a StringBuilder.
    ''' </summary>
    Private Declare Function DragQueryFile Lib "Shell32.dll" (ByVal hDrop As IntPtr, ByVal iFile As Int32, ByVal fName As System.Text.StringBuilder, ByVal fnSize As Int32) As Int32
    ''' <summary>
    ''' Frees the drop handle; WndProc calls it after all names have been read.
    ''' </summary>
    Private Declare Sub DragFinish Lib "Shell32.dll" (ByVal hDrop As IntPtr)

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' On Office 2003 the toolbar and the list switch to the 2003 image list; Init swaps the
        ' window icon on the same condition.
        If OutlookAddin.OlApp.Version = IFOffice.enmVersion.Office2003 Then
            tlbTrackView.ImageList = imlIcons2003
            lvwTracks.SmallImageList = imlIcons2003
        End If

        ' Windows API requires that you invoke DragAcceptFiles to
        ' tell the OS that it's OK to RaiseEvent for drag/drops.
        DragAcceptFiles(Me.Handle, True)
        '=======================================================

    End Sub

#End Region

    ''' <summary>
    ''' Kind of row, stored under the "type" key of each row's tag Collection; OpenItem, DeleteItem
    ''' and AssignToProject all branch on it. itFile and itFolder both come from the document table.
    ''' </summary>
    Private Enum enmItemType
        itMail
        itApp
        itTask
        itNote
        itFile
        itFolder
    End Enum

    ''' <summary>
    ''' Positions in the list's small image list, assigned as ImageIndex for Outlook-based rows
    ''' (values 0 to 6), so their order has to match that image list. Document rows use a shell icon
    ''' index instead.
    ''' </summary>
    Private Enum IconIndex
        IncomingMail
        OutgoingMail
        Appointment
        Task
        Note
        Document
        Project
    End Enum

    Private mProjId As Integer = 0

#Region " TRACKING FUNCTIONS "

    ''' <summary>
    ''' Inserts one document row for a file or folder path. The contact column is filled only when
    ''' the active Outlook inspector shows a contact whose company equals this form's company.
    ''' </summary>
    Private Sub TrackDoc(ByVal path As String)
        Dim contactName As String = ""
        Dim objWork As IFOutlook.Inspector = OutlookAddin.OlApp.ActiveInspector
        If objWork IsNot Nothing Then
            Dim objItem As IFOutlook.Item = objWork.CurrentItem
            If objItem IsNot Nothing Then
                ' When the inspector shows something other than a contact, the cast fails and the
                ' empty Catch leaves contactName as "".
                Try
                    If (CType(objItem, IFOutlook.Contact).CompanyName = mThisCompany) Then
                        contactName = Database.ConvertString(CType(objItem, IFOutlook.Contact).FullName, "")
                    End If
                Catch
                End Try
                ' Released whether or not it was a contact, so the inspector's item is not held
                ' after this call.
                ComObject.ComRelease(objItem, True)
            End If
        End If
        ' Left as Nothing when the path is neither an existing file nor an existing directory; VB
        ' then concatenates it as an empty string, so '' is stored in the type column.
        Dim type As String
        If IO.File.Exists(path) Then
            type = "file"
        ElseIf IO.Directory.Exists(path) Then
            type = "folder"
        End If

        ' The path is stored as both title and location, and the author is the Windows user name,
        ' which RefreshDocs later accepts as a match for createditem. Now() is turned into text by
        ' VB's culture-dependent conversion.
        Dim sSql As String = "INSERT INTO document (comp_id, proj_id, author, contact, title, location, doc_date, type) VALUES (" & mCompId & ", " & mProjId & ", '" & Database.ConvertString(Environment.UserName, "") & "', '" & contactName & "', '" & Database.ConvertString(path, "") & "', '" & Database.ConvertString(path, "") & "', '" & Now() & "', '" & type & "')"

        InFocus3.Addin.IfDb.Execute(sSql)
    End Sub

    ''' <summary>
    ''' Fills the list with incoming mail in two passes: a COUNT(*) sizes an array, then a reader
    ''' fills it row by row, and all rows are added in one AddRange. Each tag Collection holds
    ''' mail_id, type, entryid, projid, sortdate and createditem.
    ''' </summary>
    Private Sub RefreshIncomingMail()
        Dim cnt As Integer = 0

        ' The FROM/WHERE tail is shared by the count and the select so both cover the same rows.
        ' LEFT JOIN keeps mail with no project, whose p.name is then null.
        Dim sSql As String = " FROM email AS e LEFT JOIN project AS p ON e.proj_id = p.proj_id " & "WHERE e.incoming AND e.comp_id = " & mCompId
        If mFilter <> -1 Then
            sSql &= " AND e.proj_id = " & mFilter
        End If
        Dim itms() As ListViewItem
        ' Slots 0 to count-1 are filled by the loop below using cnt as the index.
        itms = Array.CreateInstance(GetType(ListViewItem), CType(InFocus3.Addin.IfDb.Scalar("SELECT COUNT(*)" & sSql), Integer))
        ' Reader ordinals: 0 subject, 1 project name, 2 date, 3 entryid, 4 proj_id, 5 sender, 6
        ' recipient, 7 mail_id.
        Dim rs As OleDb.OleDbDataReader = InFocus3.Addin.IfDb.Query("SELECT e.subject, p.name, e.mail_date, e.entryid, p.proj_id, e.sender, e.recipient, e.mail_id, e.orig_entryid" & sSql)

        Dim itm As ListViewItem

        While rs.Read()
            Dim tag As New Collection
            tag.Add(rs.GetValue(7), "mail_id")
            tag.Add(enmItemType.itMail, "type")
            tag.Add(rs.GetValue(3), "entryid")

            itm = New ListViewItem
            lvwTracks.SetToolTipText(itm, "Incoming E-Mail")

            itm.ImageIndex = IconIndex.IncomingMail

            ' The item text stays empty, so column 0 shows only the icon. Subitems then give
            ' column 1 subject, 2 project, 3 date, 4 recipient and 5 sender, which is why the
            ' comparer treats column 3 as a date.
            Dim sub1 As ListViewItem.ListViewSubItem = itm.SubItems.Add(rs.GetString(0))
            If rs.IsDBNull(1) Then
                sub1 = itm.SubItems.Add("<none>")
                tag.Add(0, "projid")
            Else
                sub1 = itm.SubItems.Add(rs.GetString(1))
                tag.Add(rs.GetInt32(4), "projid")
            End If
            sub1 = itm.SubItems.Add(FormatDateTime(rs.GetDateTime(2), DateFormat.ShortDate))
            lvwTracks.SetToolTipText(sub1, FormatDateTime(rs.GetDateTime(2), DateFormat.LongDate) & ", " & FormatDateTime(rs.GetDateTime(2), DateFormat.LongTime))
            ' Fixed-width digits, so plain string order equals time order. For example, 9:05:03
            ' becomes "090503", not "9:5:3", and therefore sorts before 10:00:00's "100000".
            tag.Add(Format(rs.GetValue(2), "yyyyMMddHHmmss"), "sortdate")
            sub1 = itm.SubItems.Add(rs.GetString(6))
            ' For incoming mail, the row counts as created by the user when the recipient column
            ' equals the current Outlook user's name.
            tag.Add(OutlookAddin.OlUser.Name = sub1.Text, "createditem")
            sub1 = itm.SubItems.Add(rs.GetString(5))
            itm.Tag = tag

            itms.SetValue(itm, cnt)
            cnt += 1
        End While
        ' One AddRange instead of an Add per row, so the whole batch enters the list together.
        lvwTracks.Items.AddRange(itms)
        rs.Close()
    End Sub

    ''' <summary>
    ''' Same two-pass fill as RefreshIncomingMail, with two differences: it selects NOT e.incoming,
    ''' and columns 4 and 5 are swapped to sender then recipient. createditem here compares the
    ''' sender.
    ''' </summary>
    Private Sub RefreshOutgoingMail()
        Dim cnt As Integer = 0

        Dim sSql As String = " FROM email AS e LEFT JOIN project AS p ON e.proj_id = p.proj_id " & "WHERE NOT e.incoming AND e.comp_id = " & mCompId
        If mFilter <> -1 Then
            sSql &= " AND e.proj_id = " & mFilter
        End If
        Dim itms() As ListViewItem
        itms = Array.CreateInstance(GetType(ListViewItem), CType(InFocus3.Addin.IfDb.Scalar("SELECT COUNT(*)" & sSql), Integer))
        Dim rs As OleDb.OleDbDataReader = InFocus3.Addin.IfDb.Query("SELECT e.subject, p.name, e.mail_date, e.entryid, p.proj_id, e.sender, e.recipient, e.mail_id, e.orig_entryid" & sSql)

        Dim itm As ListViewItem

        While rs.Read()
            Dim tag As New Collection
            tag.Add(rs.GetValue(7), "mail_id")
            tag.Add(enmItemType.itMail, "type")
            tag.Add(rs.GetValue(3), "entryid")

            itm = New ListViewItem
            lvwTracks.SetToolTipText(itm, "Outgoing E-Mail")

            itm.ImageIndex = IconIndex.OutgoingMail

            Dim sub1 As ListViewItem.ListViewSubItem
            sub1 = itm.SubItems.Add(rs.GetString(0))
            If rs.IsDBNull(1) Then
                sub1 = itm.SubItems.Add("<none>")
                tag.Add(0, "projid")
            Else
                sub1 = itm.SubItems.Add(rs.GetString(1))
                tag.Add(rs.GetInt32(4), "projid")
            End If
            sub1 = itm.SubItems.Add(FormatDateTime(rs.GetDateTime(2), DateFormat.ShortDate))
            lvwTracks.SetToolTipText(sub1, FormatDateTime(rs.GetDateTime(2), DateFormat.LongDate) & ", " & FormatDateTime(rs.GetDateTime(2), DateFormat.LongTime))
            tag.Add(Format(rs.GetValue(2), "yyyyMMddHHmmss"), "sortdate")
            sub1 = itm.SubItems.Add(rs.GetString(5))
            tag.Add(OutlookAddin.OlUser.Name = sub1.Text, "createditem")
            sub1 = itm.SubItems.Add(rs.GetString(6))
            itm.Tag = tag
            itms.SetValue(itm, cnt)
            cnt += 1
        End While
        lvwTracks.Items.AddRange(itms)
        rs.Close()
    End Sub

    ''' <summary>
    ''' Lists appointments. The tag keeps both copy_entryid (the entryid column) and orig_entryid,
    ''' because OpenItem tries the user's own calendar item first and falls back to the copy in the
    ''' public calendar.
    ''' </summary>
    Private Sub RefreshApps()
        Dim cnt As Integer = 0

        Dim sSql As String = " FROM appointment AS a LEFT JOIN project AS p ON a.proj_id = p.proj_id WHERE a.comp_id = " & mCompId
        If mFilter <> -1 Then
            sSql &= " AND a.proj_id = " & mFilter
        End If
        Dim itms() As ListViewItem
        itms = Array.CreateInstance(GetType(ListViewItem), CType(InFocus3.Addin.IfDb.Scalar("SELECT COUNT(*)" & sSql), Integer))
        ' Reader ordinals: 0 subject, 1 project name, 2 end date, 3 entryid, 4 proj_id, 5
        ' orig_entryid, 6 creator, 7 app_id, 8 contact.
        Dim rs As OleDb.OleDbDataReader = InFocus3.Addin.IfDb.Query("SELECT a.subject, p.name, a.end_date, a.entryid, p.proj_id, a.orig_entryid, a.creator, a.app_id, a.contact" & sSql)

        Dim itm As ListViewItem
        Dim sSub As ListViewItem.ListViewSubItem

        While rs.Read()
            Dim tag As New Collection
            tag.Add(rs.GetValue(7), "app_id")
            tag.Add(enmItemType.itApp, "type")

            itm = New ListViewItem
            lvwTracks.SetToolTipText(itm, "Appointment")

            itm.ImageIndex = IconIndex.Appointment

            sSub = itm.SubItems.Add(rs.GetString(0))
            tag.Add(rs.GetValue(3), "copy_entryid")

            ' Computed before the project branch and only stored in the tag after the contact
            ' column is added; true when the creator equals the Outlook user's name.
            Dim createditem As Boolean = OutlookAddin.OlUser.Name = rs.GetString(6)

            tag.Add(rs.GetValue(5), "orig_entryid")

            If rs.IsDBNull(1) Then
                sSub = itm.SubItems.Add("<none>")
                tag.Add(0, "projid")
            Else
                sSub = itm.SubItems.Add(rs.GetString(1))
                tag.Add(rs.GetInt32(4), "projid")
            End If
            ' The date column shows end_date, so appointments sort by when they end.
            sSub = itm.SubItems.Add(FormatDateTime(rs.GetDateTime(2), DateFormat.ShortDate))
            lvwTracks.SetToolTipText(sSub, FormatDateTime(rs.GetDateTime(2), DateFormat.LongDate) & ", " & FormatDateTime(rs.GetDateTime(2), DateFormat.LongTime))
            tag.Add(Format(rs.GetValue(2), "yyyyMMddHHmmss"), "sortdate")
            ' Column 4 is the creator and column 5 the contact.
            sSub = itm.SubItems.Add(rs.GetString(6))

            sSub = itm.SubItems.Add(rs.GetString(8))
            tag.Add(createditem, "createditem")
            itm.Tag = tag

            itms.SetValue(itm, cnt)
            cnt += 1
        End While
        lvwTracks.Items.AddRange(itms)
        rs.Close()
    End Sub

    ''' <summary>
    ''' Lists tasks the same way as RefreshApps, using due_date for the date column and owner in
    ''' place of creator.
    ''' </summary>
    Private Sub RefreshTasks()
        Dim cnt As Integer = 0

        Dim itms() As ListViewItem
        Dim itm As ListViewItem
        Dim sub1 As ListViewItem.ListViewSubItem
        Dim rs As OleDb.OleDbDataReader
        Dim sSql As String = " FROM task AS t LEFT JOIN project AS p ON t.proj_id = p.proj_id WHERE t.comp_id = " & mCompId
        If mFilter <> -1 Then sSql &= " AND t.proj_id = " & mFilter
        itms = Array.CreateInstance(GetType(ListViewItem), CType(InFocus3.Addin.IfDb.Scalar("SELECT COUNT(*)" & sSql), Integer))
        rs = InFocus3.Addin.IfDb.Query("SELECT t.subject, p.name, t.due_date, t.entryid, p.proj_id, t.orig_entryid, t.owner, t.task_id, t.contact" & sSql)

        Dim owned As Boolean

        While rs.Read()
            Dim tag As New Collection
            tag.Add(rs.GetValue(7), "task_id")
            tag.Add(enmItemType.itTask, "type")

            itm = New ListViewItem
            lvwTracks.SetToolTipText(itm, "Task")
            itm.ImageIndex = IconIndex.Task

            sub1 = itm.SubItems.Add(rs.GetString(0))
            tag.Add(rs.GetValue(3), "copy_entryid")
            owned = OutlookAddin.OlUser.Name = rs.GetString(6)
            tag.Add(rs.GetValue(5), "orig_entryid")
            If rs.IsDBNull(1) Then
                sub1 = itm.SubItems.Add("<none>")
                tag.Add(0, "projid")
            Else
                sub1 = itm.SubItems.Add(rs.GetString(1))
                tag.Add(rs.GetInt32(4), "projid")
            End If
            ' A due date in year 4501 is shown as "<?>" with no tooltip. Its sort key
            ' "99991231000000" is greater than the key of any date before year 9999, so such tasks
            ' come last in ascending order and first in descending order.
            If rs.GetDateTime(2).Year = 4501 Then
                sub1 = itm.SubItems.Add("<?>")
                tag.Add("99991231000000", "sortdate")
            Else
                sub1 = itm.SubItems.Add(FormatDateTime(rs.GetDateTime(2), DateFormat.ShortDate))
                lvwTracks.SetToolTipText(sub1, FormatDateTime(rs.GetDateTime(2), DateFormat.LongDate) & ", " & FormatDateTime(rs.GetDateTime(2), DateFormat.LongTime))
                tag.Add(Format(rs.GetValue(2), "yyyyMMddHHmmss"), "sortdate")
            End If
            sub1 = itm.SubItems.Add(rs.GetString(6))
            sub1 = itm.SubItems.Add(rs.GetString(8))
            tag.Add(owned, "createditem")
            itm.Tag = tag

            itms.SetValue(itm, cnt)
            cnt += 1
        End While
        lvwTracks.Items.AddRange(itms)
        rs.Close()
    End Sub

    ''' <summary>
    ''' Lists notes from the notitie table. Line breaks in the text are replaced by spaces so each
    ''' note fits one list line; OpenItem copies this flattened text into the note forms.
    ''' </summary>
    Private Sub RefreshNotes()
        Dim cnt As Integer = 0

        Dim sSql As String = " FROM notitie AS n LEFT JOIN project AS p ON n.proj_id = p.proj_id WHERE n.comp_id = " & mCompId

        If mFilter <> -1 Then
            sSql &= " AND n.proj_id = " & mFilter
        End If
        Dim itms() As ListViewItem
        itms = Array.CreateInstance(GetType(ListViewItem), CType(InFocus3.Addin.IfDb.Scalar("SELECT COUNT(*)" & sSql), Integer))
        ' Reader ordinals: 0 text, 1 project name, 2 date, 3 proj_id, 4 creator, 5 note_id.
        Dim rs As OleDb.OleDbDataReader = InFocus3.Addin.IfDb.Query("SELECT n.note_text, p.name, n.note_date, p.proj_id, n.creator, n.note_id" & sSql)

        Dim itm As ListViewItem

        While rs.Read()
            Dim tag As New Collection
            tag.Add(rs.GetValue(5), "note_id")
            tag.Add(enmItemType.itNote, "type")

            itm = New ListViewItem
            lvwTracks.SetToolTipText(itm, "Note")

            itm.ImageIndex = IconIndex.Note

            Dim sub1 As ListViewItem.ListViewSubItem = itm.SubItems.Add(Replace(rs.GetString(0), vbNewLine, " "))
            tag.Add(rs.GetInt32(5), "noteid")
            If rs.IsDBNull(1) Then
                sub1 = itm.SubItems.Add("<none>")
                tag.Add(0, "projid")
            Else
                sub1 = itm.SubItems.Add(rs.GetString(1))
                tag.Add(rs.GetInt32(3), "projid")
            End If
            sub1 = itm.SubItems.Add(FormatDateTime(rs.GetDateTime(2), DateFormat.ShortDate))
            lvwTracks.SetToolTipText(sub1, FormatDateTime(rs.GetDateTime(2), DateFormat.LongDate) & ", " & FormatDateTime(rs.GetDateTime(2), DateFormat.LongTime))
            tag.Add(Format(rs.GetValue(2), "yyyyMMddHHmmss"), "sortdate")
            ' Column 4 is the creator; OpenItem reads it back through SubItems(4).
            sub1 = itm.SubItems.Add(rs.GetString(4))
            tag.Add(OutlookAddin.OlUser.Name = sub1.Text, "createditem")
            itm.Tag = tag

            itms.SetValue(itm, cnt)
            cnt += 1
        End While
        lvwTracks.Items.AddRange(itms)
        rs.Close()
    End Sub

    ''' <summary>
    ''' Lists tracked files and folders. The type column decides itFile (null or "file") or itFolder
    ''' ("folder"), and the shell supplies the icon for the path. createditem accepts either the
    ''' Outlook user name or the Windows user name as author.
    ''' </summary>
    Private Sub RefreshDocs()
        Dim cnt As Integer = 0

        Dim sSql As String = " FROM document AS d LEFT JOIN project AS p ON d.proj_id = p.proj_id WHERE d.comp_id = " & mCompId
        If mFilter <> -1 Then sSql &= " AND d.proj_id = " & mFilter
        Dim itms() As ListViewItem
        itms = Array.CreateInstance(GetType(ListViewItem), CType(InFocus3.Addin.IfDb.Scalar("SELECT COUNT(*)" & sSql), Integer))

        ' Reader ordinals: 0 title, 1 project name, 2 date, 3 proj_id, 4 author, 5 location, 6
        ' doc_id, 7 contact, 8 type.
        Dim rs As OleDb.OleDbDataReader = InFocus3.Addin.IfDb.Query("SELECT d.title, p.name, d.doc_date, p.proj_id, d.author, d.location, d.doc_id, d.contact, d.type" & sSql)

        Dim itm As ListViewItem

        Dim sub1 As ListViewItem.ListViewSubItem
        Dim path As String
        Dim title As String
        Dim tag As Collection

        While rs.Read()
            tag = New Collection
            path = rs.GetString(5)
            title = rs.GetString(0)
            tag.Add(rs.GetValue(6), "doc_id")

            itm = New ListViewItem

            If rs.IsDBNull(8) Then
                tag.Add(enmItemType.itFile, "type")
            ElseIf rs.GetString(8) = "file" Then
                tag.Add(enmItemType.itFile, "type")
            ElseIf rs.GetString(8) = "folder" Then
                tag.Add(enmItemType.itFolder, "type")
            End If

            ' Init points FileInfo.Shell32.SmallImageList at this list's image list before the
            ' first refresh, so the index returned here refers to the list that draws the row.
            itm.ImageIndex = FileInfo.Shell32.GetIconIndex(path, FileInfo.Shell32.IconSize.Small)

            ' The tooltip depends on what exists on disk now; a path that has since vanished gets
            ' no tooltip.
            If IO.File.Exists(path) Then
                lvwTracks.SetToolTipText(itm, FileInfo.Shell32.GetTypeName(path))
            ElseIf IO.Directory.Exists(path) Then
                lvwTracks.SetToolTipText(itm, "Folder")
            End If

            ' Column 1 shows the stored location rather than the title. "loc" is what OpenItem
            ' opens.
            sub1 = itm.SubItems.Add(path)
            tag.Add(path, "loc")
            If rs.IsDBNull(1) Then
                sub1 = itm.SubItems.Add("<none>")
                tag.Add(0, "projid")
            Else
                sub1 = itm.SubItems.Add(rs.GetString(1))
                tag.Add(rs.GetInt32(3), "projid")
            End If
            sub1 = itm.SubItems.Add(FormatDateTime(rs.GetDateTime(2), DateFormat.ShortDate))
            lvwTracks.SetToolTipText(sub1, FormatDateTime(rs.GetDateTime(2), DateFormat.LongDate) & ", " & FormatDateTime(rs.GetDateTime(2), DateFormat.LongTime))
            tag.Add(Format(rs.GetValue(2), "yyyyMMddHHmmss"), "sortdate")
            itm.SubItems.Add(rs.GetString(4))
            ' VB's Or evaluates both comparisons; the author written by TrackDoc is the Windows
            ' user name, so either name counts.
            tag.Add(rs.GetString(4) = OutlookAddin.OlUser.Name Or rs.GetString(4) = Environment.UserName, "createditem")
            ' The contact is empty for documents tracked without a matching open contact, so the
            ' column falls back to "".
            If Not rs.IsDBNull(7) Then
                itm.SubItems.Add(rs.GetString(7))
            Else
                itm.SubItems.Add("")
            End If
            itm.Tag = tag

            itms.SetValue(itm, cnt)
            cnt += 1
        End While
        lvwTracks.Items.AddRange(itms)
        rs.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole list. With none of the first six toolbar buttons pushed, all six kinds
    ''' are loaded. Otherwise only the pushed kinds are loaded, and tlbTrackView_ButtonClick keeps
    ''' at most one of them pushed.
    ''' </summary>
    Public Sub RefreshView()

        lvwTracks.Items.Clear()
        Dim defaultView As Boolean = True

        For i As Integer = 0 To 5
            If tlbTrackView.Buttons(i).Pushed Then defaultView = False
        Next

        If defaultView Then
            RefreshIncomingMail()
            RefreshOutgoingMail()
            RefreshApps()
            RefreshTasks()
            RefreshNotes()
            RefreshDocs()
        Else
            If tbbIncMail.Pushed Then RefreshIncomingMail()
            If tbbSentMail.Pushed Then RefreshOutgoingMail()
            If tbbApps.Pushed Then RefreshApps()
            If tbbTasks.Pushed Then RefreshTasks()
            If tbbNotes.Pushed Then RefreshNotes()
            If tbbDocs.Pushed Then RefreshDocs()
        End If

        ' Sorts with the current ListViewItemSorter, which is mComparer once Init has assigned it.
        lvwTracks.Sort()
        ' Items.Clear above dropped every row, so nothing is selected here and these commands end
        ' up disabled until the user selects again.
        Dim itemSelected As Boolean = lvwTracks.SelectedItems.Count > 0
        mniDelete.Enabled = itemSelected
        mmiDelete.Enabled = itemSelected
        mmiAssign.Enabled = itemSelected
        mniAssign.Enabled = itemSelected
        mniOpen.Enabled = itemSelected
        mmiOpen.Enabled = itemSelected
    End Sub

    ''' <summary>
    ''' Opens a new mail addressed to the loaded contact's Email1Address. Mileage is set to
    ''' "project-company", for example "12-3" for project 12 of company 3, or "0-3" when no project
    ''' is selected.
    ''' </summary>
    Private Sub NewMail()
        Dim itm As IFOutlook.Mail = OutlookAddin.OlApp.CreateItem(IFOutlook.Item.wrpType.Mail)
        If Not mThisContact Is Nothing Then
            Dim rcps As IFOutlook.Recipients = itm.Recipients
            Dim rcp As IFOutlook.Recipient = rcps.Add(mThisContact.Email1Address)
            If Not rcp.Resolved Then rcp.Resolve()
            ' The recipient and the recipients collection are both released here, so no wrapper
            ' stays referenced after the mail is shown.
            ComObject.ComRelease(rcp, True)
            rcp = Nothing
            ComObject.ComRelease(rcps, True)
            rcps = Nothing
        End If
        If lstProjects.SelectedIndex = -1 Then
            itm.Mileage = "0"
        Else
            ' The integer project id is converted to text by VB on assignment, before "-" and the
            ' company id are appended.
            itm.Mileage = mProjId
        End If
        itm.Mileage &= "-" & mCompId
        itm.Display()
    End Sub

    ''' <summary>
    ''' Opens a new appointment linked to the loaded contact, with the same "project-company"
    ''' Mileage tag as NewMail.
    ''' </summary>
    Private Sub NewApp()
        Dim itm As IFOutlook.Appointment = CType(OutlookAddin.OlApp.CreateItem(IFOutlook.Item.wrpType.Appointment), IFOutlook.Appointment)
        If Not mThisContact Is Nothing Then
            Dim lnks As IFOutlook.Links = itm.Links
            Dim lnk As IFOutlook.Link = lnks.Add(mThisContact)
            ComObject.ComRelease(lnk, True)
            lnk = Nothing
            ComObject.ComRelease(lnks, True)
            lnks = Nothing
        End If
        If lstProjects.SelectedIndex = -1 Then
            itm.Mileage = "0"
        Else
            itm.Mileage = mProjId
        End If
        itm.Mileage &= "-" & mCompId
        itm.Display()
    End Sub

    ''' <summary>
    ''' Opens a new task linked to the loaded contact, with the same "project-company" Mileage tag
    ''' as NewMail.
    ''' </summary>
    Private Sub NewTask()
        Dim itm As IFOutlook.Task = OutlookAddin.OlApp.CreateItem(IFOutlook.Item.wrpType.Task)
        If Not mThisContact Is Nothing Then
            Dim lnks As IFOutlook.Links = itm.Links
            Dim lnk As IFOutlook.Link = lnks.Add(mThisContact)
            ComObject.ComRelease(lnks, True)
            lnks = Nothing
            ComObject.ComRelease(lnk, True)
            lnk = Nothing
        End If
        If lstProjects.SelectedIndex = -1 Then
            itm.Mileage = "0"
        Else
            itm.Mileage = mProjId
        End If
        itm.Mileage &= "-" & mCompId
        itm.Display()
    End Sub

    ''' <summary>
    ''' NoteId -1 opens the note form for a new note, prefilled with this company and the project
    ''' name currently selected here.
    ''' </summary>
    Private Sub NewNote()
        Dim frm As New frmNoteTrackForm
        frm.NoteId = -1
        frm.Init()
        frm.txtCompQuery.Text = mThisCompany
        frm.lstProjects.SelectedItem = CStr(lstProjects.SelectedItem)
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens Explorer on the template folder; Chr(34) quotes the path so folders with spaces stay
    ''' one argument. With no folder set, it shows a warning instead.
    ''' </summary>
    Private Sub NewDoc()
        If Not Addin.IfTemplatesLoc = "" Then
            Shell("explorer.exe " & Chr(34) & Addin.IfTemplatesLoc & Chr(34), AppWinStyle.NormalFocus)
        Else
            MessageBox.Show("InFocus detected that you haven't yet specified a directory for your templates. Go to the InFocus properties (Tools menu -> Options in the main Outlook explorer) to change the template directory.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Switches between showing all projects (-1) and only mProjId, then syncs the filter menu
    ''' items and toolbar button. For example, with mProjId 7 and the filter off, mFilter becomes 7
    ''' and only rows with proj_id 7 remain.
    ''' </summary>
    Private Sub ToggleFilter()
        If mFilter = -1 Then
            mFilter = mProjId
            mniFilter.Checked = True
        Else
            mFilter = -1
            mniFilter.Checked = False
        End If
        mmiFilter.Checked = mniFilter.Checked
        tbbProjects.Pushed = mniFilter.Checked
        RefreshView()
    End Sub

    ''' <summary>
    ''' Looks up the mail's entry id. If one exists, it deletes the Outlook item in the public mail
    ''' store and then every email row with that entry id. A failed lookup is swallowed, so the rows
    ''' are still removed.
    ''' </summary>
    Private Sub DeleteMail(ByVal id As Integer)
        Dim entryId As String = InFocus3.Addin.IfDb.Scalar("SELECT entryid FROM email WHERE mail_id = " & id)
        If Not entryId = "" Then
            Dim item As IFOutlook.Mail
            Try
                item = OutlookAddin.OlNS.GetItemFromID(entryId, OutlookAddin.OlPublicMailFolder.StoreId)
            Catch
            End Try
            If Not item Is Nothing Then item.Delete()
            ' Deletes by entryid rather than by mail_id, so every tracked row that shares the
            ' Outlook item goes with it.
            InFocus3.Addin.IfDb.Execute("DELETE * FROM email WHERE entryid = '" & entryId & "'")
            ComObject.ComRelease(item, True)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as DeleteMail, against the public calendar store and the appointment table.
    ''' </summary>
    Private Sub DeleteApp(ByVal id As Integer)
        Dim entryId As String = InFocus3.Addin.IfDb.Scalar("SELECT entryid FROM appointment WHERE app_id = " & id)
        If Not entryId = "" Then
            Dim item As IFOutlook.Appointment
            Try
                item = OutlookAddin.OlNS.GetItemFromID(entryId, OutlookAddin.OlPublicCalendarFolder.StoreId)
            Catch
            End Try
            If Not item Is Nothing Then item.Delete()
            InFocus3.Addin.IfDb.Execute("DELETE * FROM appointment WHERE entryid = '" & entryId & "'")
            ComObject.ComRelease(item, True)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as DeleteMail, against the public task store and the task table.
    ''' </summary>
    Private Sub DeleteTask(ByVal id As Integer)
        Dim entryId As String = InFocus3.Addin.IfDb.Scalar("SELECT entryid FROM task WHERE task_id = " & id)
        If Not entryId = "" Then
            Dim item As IFOutlook.Task
            Try
                item = OutlookAddin.OlNS.GetItemFromID(entryId, OutlookAddin.OlPublicTaskFolder.StoreId)
            Catch
            End Try
            If Not item Is Nothing Then item.Delete()
            InFocus3.Addin.IfDb.Execute("DELETE * FROM task WHERE entryid = '" & entryId & "'")
            ComObject.ComRelease(item, True)
        End If
    End Sub

    ''' <summary>
    ''' Notes exist only as rows, so no Outlook item is touched.
    ''' </summary>
    Private Sub DeleteNote(ByVal id As Integer)
        InFocus3.Addin.IfDb.Execute("DELETE * FROM notitie WHERE note_id = " & id)
    End Sub

    ''' <summary>
    ''' Removes only the tracking row; the file or folder on disk is left as is.
    ''' </summary>
    Private Sub DeleteDoc(ByVal id As Integer)
        InFocus3.Addin.IfDb.Execute("DELETE * FROM document WHERE doc_id = " & id)
    End Sub

    ''' <summary>
    ''' Prepares the reused form for a company, optionally with a contact entry id. It resets the
    ''' filter, reloads the contact and company id, fills the list, sets the default date-descending
    ''' sort, loads projects and resets the toolbar. The first RefreshView runs before mComparer is
    ''' attached on the first call.
    ''' </summary>
    Public Sub Init(Optional ByVal entryId As String = "")
        If OutlookAddin.OlApp.Version = IFOffice.enmVersion.Office2003 Then
            Icon = New System.Drawing.Icon(GetType(frmMailTrackForm).Assembly.GetManifestResourceStream("InFocus3.trackview2003.ico"))
        End If

        ' Every Init starts unfiltered; the toolbar loop at the end clears the filter button to
        ' match.
        mFilter = -1

        InFocus3.FileInfo.Shell32.SmallImageList = lvwTracks.SmallImageList

        ' Drops the contact from the previous Init so only the new one stays held.
        If Not mThisContact Is Nothing Then
            ComObject.ComRelease(mThisContact, True)
            mThisContact = Nothing
        End If
        If Not entryId = "" Then
            mThisContact = OutlookAddin.OlNS.GetItemFromID(entryId, OutlookAddin.OlContactsFolder.StoreId)
        End If
        Dim comp As String = OutlookAddin.IfCmbBarCompany.Text
        mThisCompany = comp
        ' A missing company row creates the company through AddCompany, and the id it returns is
        ' used; otherwise the scalar is converted to Integer.
        Dim val As Object = InFocus3.Addin.IfDb.Scalar("SELECT comp_id FROM company WHERE name = '" & Database.ConvertString(comp, "") & "'")
        If val Is Nothing Then
            mCompId = Addin.IfDb.AddCompany(comp)
        Else
            mCompId = val
        End If
        Me.Text = "Trackview - " & comp

        lstProjects.Enabled = True

        RefreshView()

        ' Default order is column 3 (date), newest first, matching a user's first view.
        lvwTracks.Sorting = SortOrder.Descending
        mComparer.Column = 3
        mComparer.IsDate = True
        mComparer.IsIcon = False
        mComparer.Sorting = System.Windows.Forms.SortOrder.Descending

        lvwTracks.Sort()

        ' Load Projects
        mProjDataAdapter = InFocus3.Addin.IfDb.GetAdapter("SELECT proj_id, name FROM project ORDER BY name")
        ' A fresh table on each Init, so projects added elsewhere since the last call appear.
        dvwProjects.Table = New DataTable("projects")

        mProjDataAdapter.Fill(dvwProjects.Table)

        ' Quotes are doubled, and each [, ], * or % is wrapped in brackets so it matches literally
        ' in a DataView LIKE; the trailing * makes it a prefix match. For example, "a*b" becomes
        ' name LIKE 'a[*]b*'.
        dvwProjects.RowFilter = "name LIKE '" & System.Text.RegularExpressions.Regex.Replace(Me.txtProjQuery.Text.Replace("'", "''"), "[\[\]*%]", "[$0]") & "*'"

        If (lvwTracks.Items.Count > 0) Then
            lstProjects.SelectedIndex = 0
        End If

        lvwTracks.ListViewItemSorter = mComparer
        mmiAssign.Enabled = False
        mniAssign.Enabled = False
        mmiDelete.Enabled = False
        ' Unpushes every toolbar button, so the next refresh loads all kinds.
        Dim btn As ToolBarButton
        For Each btn In tlbTrackView.Buttons
            btn.Pushed = False
        Next
    End Sub

    Private Sub mniFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniFilter.Click
        ToggleFilter()
    End Sub

    Private Sub lstProjects_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstProjects.SelectedIndexChanged
        If (lstProjects.SelectedItems.Count > 0) Then
            tbbProjects.Enabled = True
            If lstProjects.SelectedIndex = 0 Then
                mProjId = 0
            Else
                mProjId = dvwProjects(lstProjects.SelectedIndex - 1)(0)
            End If
        Else
            tbbProjects.Enabled = False
        End If

        ' While the filter is checked, the view follows the newly chosen project at once.
        If (mniFilter.Checked = True) Then
            mFilter = mProjId
            RefreshView()
        End If
    End Sub

    ''' <summary>
    ''' Any column click flips the direction (None becomes Ascending) and then resorts by that
    ''' column. The flags mark column 3 as the date column and column 0 as the icon column.
    ''' </summary>
    Private Sub lvwTracks_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwTracks.ColumnClick
        Select Case lvwTracks.Sorting
            Case SortOrder.Descending
                lvwTracks.Sorting = SortOrder.Ascending
            Case SortOrder.Ascending
                lvwTracks.Sorting = SortOrder.Descending
            Case SortOrder.None
                lvwTracks.Sorting = SortOrder.Ascending
        End Select
        mComparer.Column = e.Column
        mComparer.IsDate = (e.Column = 3)
        mComparer.IsIcon = (e.Column = 0)
        mComparer.Sorting = lvwTracks.Sorting
        lvwTracks.Sort()
    End Sub

    ''' <summary>
    ''' Keeps the open, delete and assign commands on both menus in step with whether anything is
    ''' selected.
    ''' </summary>
    Private Sub lvwTracks_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwTracks.SelectedIndexChanged
        Dim itemSelected As Boolean = lvwTracks.SelectedItems.Count > 0
        mniDelete.Enabled = itemSelected
        mmiDelete.Enabled = itemSelected
        mmiAssign.Enabled = itemSelected
        mniAssign.Enabled = itemSelected
        mniOpen.Enabled = itemSelected
        mmiOpen.Enabled = itemSelected
    End Sub

    Private Sub lvwTracks_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwTracks.DoubleClick
        OpenItem()
    End Sub

    ''' <summary>
    ''' Opens only the first selected row, by kind. Mail is opened from the public store.
    ''' Appointments and tasks try the user's own item, then the public copy. Notes open an edit
    ''' form for their creator and a view form for others. Files and folders are started from disk.
    ''' </summary>
    Private Sub OpenItem()
        If lvwTracks.SelectedItems.Count = 0 Then Exit Sub
        Dim tag As Collection = lvwTracks.SelectedItems(0).Tag
        Dim mailItem As IFOutlook.Item
        Select Case CInt(tag("type"))
            Case enmItemType.itMail
                Try
                    mailItem = OutlookAddin.OlNS.GetItemFromID(tag("entryid"), OutlookAddin.OlPublicMailFolder.StoreId)
                    mailItem.Display()
                    ComObject.ComRelease(mailItem, True)
                    mailItem = Nothing
                Catch ex As System.Exception
                    MessageBox.Show("Item has been deleted", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            Case enmItemType.itApp
                Try
                    ' Tries the original item in the user's calendar first; only when that throws
                    ' is the public copy tried, and only when both throw does the message appear.
                    mailItem = OutlookAddin.OlNS.GetItemFromID(tag("orig_entryid"), OutlookAddin.OlCalendarFolder.StoreId)
                Catch ex As System.Exception
                    Try
                        mailItem = OutlookAddin.OlNS.GetItemFromID(tag("copy_entryid"), OutlookAddin.OlPublicCalendarFolder.StoreId)
                    Catch ex2 As System.Exception
                        MessageBox.Show("Item has been deleted", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                End Try
                ' Stays Nothing when both lookups threw, so only a found item is displayed and
                ' released.
                If Not mailItem Is Nothing Then
                    mailItem.Display()
                    ComObject.ComRelease(mailItem, True)
                    mailItem = Nothing
                End If
            Case enmItemType.itNote
                ' createditem was set in RefreshNotes from the creator column, so only the note's
                ' creator gets the editable form with NoteId set.
                If tag("createditem") Then
                    Dim frm As New frmNoteTrackForm
                    frm.Init()
                    frm.txtText.Text = lvwTracks.SelectedItems(0).SubItems(1).Text
                    frm.txtCompQuery.Text = mThisCompany
                    frm.txtCreator.Text = lvwTracks.SelectedItems(0).SubItems(4).Text
                    frm.lstProjects.SelectedItem = CStr(lstProjects.SelectedItem)
                    frm.NoteId = tag("note_id")
                    frm.ShowDialog()
                Else
                    Dim frm As New frmNoteViewForm
                    frm.txtText.Text = lvwTracks.SelectedItems(0).SubItems(1).Text
                    frm.txtCompany.Text = mThisCompany
                    frm.txtCreator.Text = lvwTracks.SelectedItems(0).SubItems(4).Text
                    ' Shows the project currently selected in this form's list.
                    frm.txtProject.Text = lstProjects.SelectedItem
                    frm.ShowDialog()
                End If
            Case enmItemType.itTask
                Try
                    ' Same fallback as appointments: the user's task folder by orig_entryid, then
                    ' the public task folder by copy_entryid.
                    mailItem = OutlookAddin.OlNS.GetItemFromID(tag("orig_entryid"), OutlookAddin.OlTaskFolder.StoreId)
                Catch ex As System.Exception
                    Try
                        mailItem = OutlookAddin.OlNS.GetItemFromID(tag("copy_entryid"), OutlookAddin.OlPublicTaskFolder.StoreId)
                    Catch ex2 As System.Exception
                        MessageBox.Show("Item has been deleted", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                End Try
                If Not mailItem Is Nothing Then
                    mailItem.Display()
                    ComObject.ComRelease(mailItem, True)
                    mailItem = Nothing
                End If
            Case enmItemType.itFile
                Dim path As String = tag("loc")
                If IO.File.Exists(path) Then
                    Try
                        Process.Start(path)
                    Catch ex As ComponentModel.Win32Exception
                        ' A Win32Exception from Process.Start is caught here and answered with the
                        ' shell's Open With dialog for the path.
                        Process.Start("rundll32.exe", "shell32.dll, OpenAs_RunDLL " & path)
                    End Try
                Else
                    MessageBox.Show("File not found" & vbNewLine & vbNewLine & path, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Case enmItemType.itFolder
                Dim path As String = tag("loc")
                If IO.Directory.Exists(path) Then
                    Process.Start(path)
                Else
                    MessageBox.Show("Folder not found" & vbNewLine & vbNewLine & path, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
        End Select
    End Sub

    Private Sub mniRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniRefresh.Click
        RefreshView()
    End Sub

    Private Sub mniNewMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniNewMail.Click
        NewMail()
    End Sub

    Private Sub mniNewApp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniNewApp.Click
        NewApp()
    End Sub

    Private Sub mniNewTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniNewTask.Click
        NewTask()
    End Sub

    Private Sub mniNewNote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniNewNote.Click
        NewNote()
    End Sub

    Private Sub mniNewDoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniNewDoc.Click
        NewDoc()
    End Sub

    Private Sub mniDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDelete.Click
        DeleteItem()
    End Sub

    ''' <summary>
    ''' Asks once for confirmation, wording it by selection count. Each selected row is then deleted
    ''' through the method for its kind, with files and folders both going to DeleteDoc, and the
    ''' list is refreshed once at the end.
    ''' </summary>
    Private Sub DeleteItem()
        Dim lvwitem As ListViewItem
        Dim sString As String
        If lvwTracks.SelectedItems.Count > 1 Then
            sString = "Are you sure you want to delete the tracking data for these items?"
        ElseIf lvwTracks.SelectedItems.Count = 1 Then
            sString = "Are you sure you want to delete the tracking data for this item?"
        End If
        If (MessageBox.Show(sString, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes) Then
            For Each lvwitem In lvwTracks.SelectedItems
                Select Case CInt(CType(lvwitem.Tag, Collection)("type"))
                    Case enmItemType.itMail
                        DeleteMail(CType(lvwitem.Tag, Collection)("mail_id"))
                    Case enmItemType.itApp
                        DeleteApp(CType(lvwitem.Tag, Collection)("app_id"))
                    Case enmItemType.itTask
                        DeleteTask(CType(lvwitem.Tag, Collection)("task_id"))
                    Case enmItemType.itNote
                        DeleteNote(CType(lvwitem.Tag, Collection)("note_id"))
                    Case enmItemType.itFile
                        DeleteDoc(CType(lvwitem.Tag, Collection)("doc_id"))
                    Case enmItemType.itFolder
                        DeleteDoc(CType(lvwitem.Tag, Collection)("doc_id"))
                End Select
            Next lvwitem
            RefreshView()
        End If
    End Sub

    ''' <summary>
    ''' Cancels the close and hides the form so the instance is kept for the next Init; the contact
    ''' is released now because Init loads a new one.
    ''' </summary>
    Private Sub frmTrackView_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not mThisContact Is Nothing Then
            ComObject.ComRelease(mThisContact, True)
            mThisContact = Nothing
        End If

        e.Cancel = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Button 7 toggles the project filter. For any other button, pushing it unpushes the rest of
    ''' the first six, so one kind is shown, for example only tasks. Unpushing it leaves none
    ''' pushed, and RefreshView falls back to all kinds.
    ''' </summary>
    Private Sub tlbTrackView_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbTrackView.ButtonClick
        If e.Button Is tlbTrackView.Buttons(7) Then
            ToggleFilter()
        Else

            If e.Button.Pushed Then
                For i As Integer = 0 To 5
                    If tlbTrackView.Buttons(i) IsNot e.Button Then
                        tlbTrackView.Buttons(i).Pushed = False
                    End If
                Next
            End If
            RefreshView()
        End If
    End Sub

    ' Windows 2003 drag/drop support
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The message's WParam carries the drop handle used by DragQueryFile and DragFinish.
        If m.Msg = WM_DROPFILES Then

            ' Determine how many files are being dragged.
            Dim numFiles As Integer = DragQueryFile(m.WParam, &HFFFFFFFF, Nothing, 0),
                stringBuilder As System.Text.StringBuilder

            ' The count came from passing &HFFFFFFFF, which as a VB Integer literal is -1, the
            ' index for which DragQueryFile returns the number of dropped names instead of copying
            ' one.
            If numFiles > 0 Then
                For i As Integer = 0 To numFiles - 1
                    ' Assign room for filename.
                    stringBuilder = New System.Text.StringBuilder(256)

                    ' This time really get the filenames
                    DragQueryFile(m.WParam, i, stringBuilder, stringBuilder.Capacity)

                    ' Each dropped path becomes its own document row, so dropping three files
                    ' inserts three rows before the single refresh.
                    TrackDoc(stringBuilder.ToString())
                Next i

                RefreshView()
            End If

            ' Runs even when the count is 0, so the drop handle is always freed before the base
            ' WndProc sees the message.
            DragFinish(m.WParam)
        End If
        ' Do not forget to call the base object's WndProc

        MyBase.WndProc(m)
    End Sub

    Private Sub mniNewFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniNewFile.Click
        NewFile()
    End Sub

    ''' <summary>
    ''' Tracks every file picked in the open dialog and then refreshes once; a cancelled dialog or
    ''' an empty file name changes nothing.
    ''' </summary>
    Private Sub NewFile()
        If ofdTrackFile.ShowDialog() <> DialogResult.OK Then Exit Sub
        If (ofdTrackFile.FileName.Length > 0) Then
            For Each path As String In ofdTrackFile.FileNames
                TrackDoc(path)
            Next
            RefreshView()
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a file-system folder and tracks it; TrackDoc stores it as "folder"
    ''' because Directory.Exists is true.
    ''' </summary>
    Private Sub NewFolder()
        Dim browse As New BrowseForFolder
        With browse
            .Description = "Please select a folder to track"
            .Style = BrowseForFolder.Styles.RestrictToFilesystem

            If (.ShowDialog() = DialogResult.OK) Then
                TrackDoc(.Path)
                RefreshView()
            End If
        End With
    End Sub

    Private Sub AssignToProject()
        Dim id As Integer
        For Each itm As ListViewItem In lvwTracks.SelectedItems
            Select Case CInt(CType(itm.Tag, Collection)("type"))
                Case enmItemType.itMail
                    id = CType(itm.Tag, Collection)("mail_id")
                    InFocus3.Addin.IfDb.Execute("UPDATE email SET proj_id = " & mProjId & " WHERE mail_id = " & id)
                Case enmItemType.itApp
                    id = CType(itm.Tag, Collection)("app_id")
                    InFocus3.Addin.IfDb.Execute("UPDATE appointment SET proj_id = " & mProjId & " WHERE app_id = " & id)
                Case enmItemType.itTask
                    id = CType(itm.Tag, Collection)("task_id")
                    InFocus3.Addin.IfDb.Execute("UPDATE task SET proj_id = " & mProjId & " WHERE task_id = " & id)
                Case enmItemType.itNote
                    id = CType(itm.Tag, Collection)("note_id")
                    InFocus3.Addin.IfDb.Execute("UPDATE notitie SET proj_id = " & mProjId & " WHERE note_id = " & id)
                Case enmItemType.itFile
                    id = CType(itm.Tag, Collection)("doc_id")
                    InFocus3.Addin.IfDb.Execute("UPDATE document SET proj_id = " & mProjId & " WHERE doc_id = " & id)
                Case enmItemType.itFolder
                    id = CType(itm.Tag, Collection)("doc_id")
                    InFocus3.Addin.IfDb.Execute("UPDATE document SET proj_id = " & mProjId & " WHERE doc_id = " & id)
            End Select
        Next
        RefreshView()
    End Sub

    ''' <summary>
    ''' One about form is created on first use and kept in Addin.aboutForm for later calls.
    ''' </summary>
    Private Sub mniAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniAbout.Click
        If Addin.aboutForm Is Nothing Then
            Addin.aboutForm = New frmAbout()
        End If
        Addin.aboutForm.ShowDialog()
    End Sub

    Private Sub mniExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniExit.Click
        ' Closing goes through frmTrackView_Closing, which hides the form instead of disposing it.
        Me.Close()
    End Sub

    Private Sub mmiNewMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmiNewMail.Click
        NewMail()
    End Sub

    Private Sub mmiNewApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmiNewApp.Click
        NewApp()
    End Sub

    Private Sub mmiTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmiTask.Click
        NewTask()
    End Sub

    Private Sub mmiNewNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmiNewNote.Click
        NewNote()
    End Sub

    Private Sub mmiNewDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmiNewDoc.Click
        NewDoc()
    End Sub

    Private Sub mmiNewFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmiNewFile.Click
        NewFile()
    End Sub

    Private Sub mmiNewFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmiNewFolder.Click
        NewFolder()
    End Sub
    Private Sub mniNewFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniNewFolder.Click
        NewFolder()
    End Sub

    Private Sub mmiRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmiRefresh.Click
        RefreshView()
    End Sub

    Private Sub mmiOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmiOpen.Click
        OpenItem()
    End Sub

    Private Sub mmiDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmiDelete.Click
        DeleteItem()
    End Sub

    Private Sub mmiFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmiFilter.Click
        ToggleFilter()
    End Sub

    Private Sub mniOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniOpen.Click
        OpenItem()
    End Sub

    Private Sub dvwProjects_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles dvwProjects.ListChanged

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        With lstProjects.Items
            .Clear()
            .Add("<none>")
            Dim cnt As Integer
            For cnt = 0 To dvwProjects.Count - 1
                .Add(dvwProjects(cnt)(1))
            Next
        End With
        If lstProjects.Items.Count > 1 And Not Me.txtProjQuery.Text = "" Then
            lstProjects.SelectedIndex = 1
        Else
            lstProjects.SelectedIndex = 0
        End If
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same LIKE pattern as in Init; setting RowFilter raises ListChanged, which rebuilds the
    ''' project list.
    ''' </summary>
    Private Sub txtProjQuery_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProjQuery.TextChanged
        dvwProjects.RowFilter = "name LIKE '" & System.Text.RegularExpressions.Regex.Replace(Me.txtProjQuery.Text.Replace("'", "''"), "[\[\]*%]", "[$0]") & "*'"
    End Sub

    Private Sub mniHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniHelp.Click
        InFocus3.Addin.HelpClicked()
    End Sub

    Private Sub mniAssign_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniAssign.Click
        AssignToProject()
    End Sub

    Private Sub mmiAssign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmiAssign.Click
        AssignToProject()
    End Sub

End Class
