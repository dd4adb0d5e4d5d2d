Option Strict On
Option Explicit On 

Imports InFocus3.IFOutlook
Imports InFocus3.IFOffice.CommandBar
Imports InFocus3.IFOffice

''' <summary>
''' Shared state and event handlers that connect the add-in to Outlook. The constructor builds a
''' toolbar and hooks the sent mail, calendar and task folders. Tracked mail, appointments and tasks
''' are mirrored into public folders, and their database rows are kept pointing at the current
''' public copy. Every field is Shared, so all instances see one set of Outlook objects, and Cleanup
''' tears down that single set.
''' </summary>
Public Class OutlookAddin

#Region " Properties "

#Region " Global "




    Friend Enum enmTaskType As Integer
        ttNew = 1
        ttSaved = 2
    End Enum

    ''' <summary>
    ''' Unlike the task and appointment enums, which start at 1, mtReceived starts at 0.
    ''' </summary>
    Friend Enum enmMailType As Integer
        mtReceived = 0
        mtNew = 1
        mtSent = 2
    End Enum

    Friend Enum enmAppType As Integer
        atNew = 1
        atSaved = 2
    End Enum

#End Region ' Properties - Global

#Region " Outlook Objects "

    ''' <summary>
    ''' SettingsRefresh assigns these folders, releasing each old reference first, and Cleanup
    ''' releases them and sets them to Nothing. The handlers test items against them with
    ''' EqualOrParent or EqualFolders.
    ''' </summary>
    Friend Shared OlInboxFolder As MAPIFolder
    Friend Shared OlSentFolder As MAPIFolder
    Friend Shared OlTaskFolder As MAPIFolder
    Friend Shared OlCalendarFolder As MAPIFolder
    Friend Shared OlPublicMailFolder As MAPIFolder
    Friend Shared OlPublicTaskFolder As MAPIFolder
    Friend Shared OlPublicCalendarFolder As MAPIFolder
    Friend Shared OlContactsFolder As MAPIFolder

    ''' <summary>
    ''' When True, the next contact inspector opened in OlInspectors_NewInspector resets it to False
    ''' and gets no ContactEdit. The constructor starts it at False.
    ''' </summary>
    Friend Shared copiedItem As Boolean
    ''' <summary>
    ''' Both flags are reloaded by SettingsRefresh and are True only when the stored setting is
    ''' exactly "1".
    ''' </summary>
    Friend Shared showPublicWarning As Boolean
    Friend Shared showWordWarning As Boolean

    Friend Shared OlUser As CurrentUser
    Friend Shared OlApp As IFOutlook.Application
    Friend Shared OlNS As MAPINameSpace
    Friend Shared OlBar As IFOffice.CommandBar

    ''' <summary>
    ''' OlInspectors_NewInspector assigns these when an item is opened straight from a public
    ''' tracking folder. Their Close handlers then close the item with Discard. Each field holds one
    ''' item, so opening another public item of the same kind replaces the hooked one.
    ''' </summary>
    Friend Shared WithEvents OlPublicTaskItem As Task
    Friend Shared WithEvents OlPublicAppItem As Appointment
    ''' <summary>
    ''' WithEvents wires NewInspector, ClosingInspector, FolderSwitch, SelectionChange and Close to
    ''' the handlers below as soon as these fields are assigned.
    ''' </summary>
    Friend Shared WithEvents OlInspectors As Inspectors
    Friend Shared WithEvents OlExplorer As Explorer

    ''' <summary>
    ''' The constructor assigns these from the personal sent, calendar and task folders after
    ''' SettingsRefresh has opened those folders. The assignment is what attaches the ItemAdd,
    ''' ItemChange and ItemRemove handlers.
    ''' </summary>
    Friend Shared WithEvents OlSentItems As Items
    Friend Shared WithEvents OlAppItems As Items
    Friend Shared WithEvents OlTaskItems As Items

    Friend Shared openTrackItems As New Collection

#End Region ' Properties - Outlook Objects

#Region " Forms "

    ''' <summary>
    ''' The constructor creates warningForm, wordForm and trackView once, and they are reused for
    ''' the add-in's lifetime. OptionsClicked creates and disposes optionsForm on each click, so it
    ''' is non-Nothing only while that dialog is open.
    ''' </summary>
    Friend Shared warningForm As frmPublicWarning
    Friend Shared wordForm As frmWordWarning
    Friend Shared optionsForm As frmOptions
    Friend Shared trackView As frmTrackView

#End Region ' Properties - Forms

#Region " CommandBar/Menu Objects "

    ''' <summary>
    ''' CreateButtons creates these controls on the InFocus toolbar, and WithEvents routes their
    ''' Click events to the handlers below.
    ''' </summary>
    Friend Shared WithEvents IfButBarHelp As IFOffice.CommandBar.Button
    Friend Shared WithEvents IfCmbBarCompany As IFOffice.CommandBar.ComboBox
    Friend Shared WithEvents IfButBarOptions As IFOffice.CommandBar.Button
    Friend Shared WithEvents IfButBarTrackView As IFOffice.CommandBar.Button
    Friend Shared WithEvents IfButBarProjects As IFOffice.CommandBar.Button
    Friend Shared WithEvents IfButBarExcel As IFOffice.CommandBar.Button

#End Region ' Properties - CommandBar/Menu Objects

#End Region ' Properties

#Region " Constructor "

    ''' <summary>
    ''' Setup is skipped when Outlook has no active explorer. The order of steps matters. OlNS must
    ''' exist before SettingsRefresh, which opens folders through it. The folders must exist before
    ''' their Items are hooked. CreateButtons must run before FillCompanies, which fills the combo
    ''' and enables the Trackview button.
    ''' </summary>
    Public Sub New(ByVal app As IFOutlook.Application)

        OlApp = app
        OlExplorer = OlApp.ActiveExplorer

        ' With no explorer there is no window to put a toolbar on, so the add-in tears down
        ' straight away.
        If OlExplorer Is Nothing Then
            Cleanup()
        Else
            'load forms
            warningForm = New frmPublicWarning
            wordForm = New frmWordWarning
            trackView = New frmTrackView

            'get current user
            OlUser = New IFOutlook.CurrentUser

            OlNS = OlApp.GetMapiNamespace
            OlInspectors = OlApp.Inspectors

            ' A False result means the public tracking folders could not be opened, and the add-in
            ' shuts down rather than run without them.
            If Not SettingsRefresh() Then
                Cleanup()
            Else
                CreateButtons()
                FillCompanies()
                OlSentItems = OlSentFolder.Items
                OlAppItems = OlCalendarFolder.Items
                OlTaskItems = OlTaskFolder.Items
                copiedItem = False
                ' The Excel report button is created but hidden.
                IfButBarExcel.Visible = False
            End If
        End If


    End Sub

#End Region ' Constructor

#Region " Functions/Subs "

#Region " Utility Functions/Subs "

    ''' <summary>
    ''' Re-reads the add-in settings and reopens every folder the tracking relies on. The
    ''' constructor calls it, and so does every new inspector, so changed options apply to the next
    ''' item opened. It returns False only when a public folder fails to open. A failure while
    ''' opening a personal folder is not caught here and passes to the caller.
    ''' </summary>
    Friend Shared Function SettingsRefresh() As Boolean
        Dim rINBOXENTRYID As String
        Dim rINBOXSTOREID As String
        Dim rSENTENTRYID As String
        Dim rSENTSTOREID As String
        Dim rTASKENTRYID As String
        Dim rTASKSTOREID As String
        Dim rCALENDARENTRYID As String
        Dim rCALENDARSTOREID As String
        Dim rPUBLICMAILENTRYID As String
        Dim rPUBLICMAILSTOREID As String
        Dim rPUBLICTASKENTRYID As String
        Dim rPUBLICTASKSTOREID As String
        Dim rPUBLICCALENDARENTRYID As String
        Dim rPUBLICCALENDARSTOREID As String

        Dim temp As String

        ' Addin.SettingsRefresh runs first so that the IfKey values read below are current.
        Addin.SettingsRefresh()

        rPUBLICMAILENTRYID = Addin.IfKey.GetString("PublicMail")
        rPUBLICMAILSTOREID = Addin.IfKey.GetString("PublicMailStore")
        rPUBLICTASKENTRYID = Addin.IfKey.GetString("PublicTask")
        rPUBLICTASKSTOREID = Addin.IfKey.GetString("PublicTaskStore")
        rPUBLICCALENDARENTRYID = Addin.IfKey.GetString("PublicCalendar")
        rPUBLICCALENDARSTOREID = Addin.IfKey.GetString("PublicCalendarStore")
        rINBOXENTRYID = Addin.IfKey.GetString("Inbox")
        rINBOXSTOREID = Addin.IfKey.GetString("InboxStore")
        rSENTENTRYID = Addin.IfKey.GetString("Sent")
        rSENTSTOREID = Addin.IfKey.GetString("SentStore")
        rTASKENTRYID = Addin.IfKey.GetString("Tasks")
        rTASKSTOREID = Addin.IfKey.GetString("TasksStore")
        rCALENDARENTRYID = Addin.IfKey.GetString("Calendar")
        rCALENDARSTOREID = Addin.IfKey.GetString("CalendarStore")
        showPublicWarning = (Addin.IfKey.GetString("ShowPublicWarning") = "1")
        showWordWarning = (Addin.IfKey.GetString("ShowWordWarning") = "1")

        ' Keeps the folder of the running executable, including the trailing backslash. For
        ' example, "X\Y\OUTLOOK.EXE" becomes "X\Y\".
        temp = System.Windows.Forms.Application.ExecutablePath
        temp = temp.Substring(0, temp.LastIndexOf("\") + 1)

        ' Copies the manifest from the add-in's bin folder only when Outlook's folder lacks one
        ' and the source exists. Copy errors are swallowed so they never stop the refresh.
        If Not System.IO.File.Exists(temp & "OUTLOOK.EXE.manifest") Then

            If System.IO.File.Exists(Addin.IfDir & "bin\OUTLOOK.EXE.manifest") Then
                Try
                    System.IO.File.Copy(Addin.IfDir & "bin\OUTLOOK.EXE.manifest", temp & "OUTLOOK.EXE.manifest")
                Catch e As Exception
                End Try
            End If

        End If

        ' The public folders have no default to fall back to, so any failure here returns False.
        ' Folders reopened before the failing one keep their new values, and the personal folders
        ' below are left as they were.
        Try

            ' Each old reference is released before it is replaced, so repeated refreshes do not
            ' pile up COM references.
            ComObject.ComRelease(OlPublicMailFolder, True)
            OlPublicMailFolder = OlNS.GetFolderFromID(rPUBLICMAILENTRYID, rPUBLICMAILSTOREID)

            ComObject.ComRelease(OlPublicCalendarFolder, True)
            OlPublicCalendarFolder = OlNS.GetFolderFromID(rPUBLICCALENDARENTRYID, rPUBLICCALENDARSTOREID)

            ComObject.ComRelease(OlPublicTaskFolder, True)
            OlPublicTaskFolder = OlNS.GetFolderFromID(rPUBLICTASKENTRYID, rPUBLICTASKSTOREID)

        Catch ex As System.Exception
            MessageBox.Show("Could not open all of your public tracking folders.", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        ComObject.ComRelease(OlInboxFolder, True)
        ' A configured folder is used only when both its entry ID and store ID are non-empty. For
        ' example, an entry ID with an empty store ID falls back to the default Inbox.
        If (rINBOXENTRYID <> "") And (rINBOXSTOREID <> "") Then
            OlInboxFolder = OlNS.GetFolderFromID(rINBOXENTRYID, rINBOXSTOREID)
        Else
            OlInboxFolder = OlNS.GetDefaultFolder(wrpDefaultFolders.Inbox)
        End If

        ComObject.ComRelease(OlSentFolder, True)
        If (rSENTENTRYID <> "") And (rSENTSTOREID <> "") Then
            OlSentFolder = OlNS.GetFolderFromID(rSENTENTRYID, rSENTSTOREID)
        Else
            OlSentFolder = OlNS.GetDefaultFolder(wrpDefaultFolders.SentMail)
        End If

        ComObject.ComRelease(OlTaskFolder, True)
        If (rTASKENTRYID <> "") And (rTASKSTOREID <> "") Then
            OlTaskFolder = OlNS.GetFolderFromID(rTASKENTRYID, rTASKSTOREID)
        Else
            OlTaskFolder = OlNS.GetDefaultFolder(wrpDefaultFolders.Tasks)
        End If

        ComObject.ComRelease(OlCalendarFolder, True)
        If (rCALENDARENTRYID <> "") And (rCALENDARSTOREID <> "") Then
            OlCalendarFolder = OlNS.GetFolderFromID(rCALENDARENTRYID, rCALENDARSTOREID)
        Else
            OlCalendarFolder = OlNS.GetDefaultFolder(wrpDefaultFolders.Calendar)
        End If

        ComObject.ComRelease(OlContactsFolder, True)
        ' The contacts folder IDs come from Addin properties rather than from IfKey, but the same
        ' fallback to the default folder applies.
        If (Addin.IfContactsEntry <> "") And (Addin.IfContactsStore <> "") Then
            OlContactsFolder = OlNS.GetFolderFromID(Addin.IfContactsEntry, Addin.IfContactsStore)
        Else
            OlContactsFolder = OlNS.GetDefaultFolder(wrpDefaultFolders.Contacts)
        End If

        Return True
    End Function

#Region " CommandBars Functions/Subs "

    ''' <summary>
    ''' Builds the InFocus toolbar on the explorer. The controls appear in the order they are added:
    ''' Trackview, company combo, Options, Projects, Excel, Help. BeginGroup puts a separator before
    ''' Options and before Help.
    ''' </summary>
    Private Shared Sub CreateButtons()
        Dim cbars As CommandBars

        cbars = OlExplorer.CommandBars
        OlBar = cbars.Add("InFocus", wrpPosition.Top, False, True)
        ' Only the new bar is kept, so the CommandBars collection is released as soon as the bar
        ' exists.
        ComObject.ComRelease(cbars, True)
        cbars = Nothing

        'trackview button
        IfButBarTrackView = OlBar.AddButton
        IfButBarTrackView.Caption = "Track&view"
        IfButBarTrackView.ToolTipText = "Open the Trackview for the currently selected company"
        IfButBarTrackView.BeginGroup = False
        IfButBarTrackView.Enabled = True
        IfButBarTrackView.Style = Button.wrpStyle.IconAndCaption
        IfButBarTrackView.FaceId = Button.wrpFaceId.TrackView

        IfCmbBarCompany = OlBar.AddComboBox
        IfCmbBarCompany.ToolTipText = "Lists all companies in the database. Click the Trackview button for the current company's Trackview."
        IfCmbBarCompany.Width = 140
        IfCmbBarCompany.Enabled = True
        IfCmbBarCompany.Style = ComboBox.wrpStyle.Normal

        'options
        IfButBarOptions = OlBar.AddButton
        IfButBarOptions.BeginGroup = True
        IfButBarOptions.ToolTipText = "InFocus Options"
        IfButBarOptions.Style = Button.wrpStyle.Icon

        'projects
        IfButBarProjects = OlBar.AddButton
        IfButBarProjects.ToolTipText = "Edit Projects"
        IfButBarProjects.Style = Button.wrpStyle.Icon

        'excel report button
        IfButBarExcel = OlBar.AddButton
        IfButBarExcel.ToolTipText = "Create Excel Report"
        IfButBarExcel.Style = Button.wrpStyle.Icon

        'help
        IfButBarHelp = OlBar.AddButton
        IfButBarHelp.BeginGroup = True
        IfButBarHelp.ToolTipText = "InFocus Help"
        IfButBarHelp.Style = Button.wrpStyle.Icon
        IfButBarHelp.FaceId = Button.wrpFaceId.Help

        OlBar.Visible = True

        IfButBarOptions.FaceId = Button.wrpFaceId.Options
        IfButBarProjects.FaceId = Button.wrpFaceId.Projects
        IfButBarExcel.FaceId = Button.wrpFaceId.Excel

        ' Pre-fills the company combo from the current contact selection, if there is one.
        SetButtonState()

    End Sub

    ''' <summary>
    ''' When the current folder is the contacts folder or one of its subfolders, the combo text is
    ''' set from each selected contact that has a company name. The last such contact wins. For
    ''' example, contacts with companies "A", "" and "B" leave the combo showing "B". The early exit
    ''' covers calls made before CreateButtons or after Cleanup.
    ''' </summary>
    Private Shared Sub SetButtonState()
        If OlBar Is Nothing Then Exit Sub

        Dim temp As String
        Dim tempf As MAPIFolder
        Dim tempsel As Selection
        Dim tempo As Item
        Dim i As Integer

        tempf = OlExplorer.CurrentFolder
        If tempf IsNot Nothing Then
            If MAPIFolder.EqualOrParent(tempf, OlContactsFolder) Then
                tempsel = OlExplorer.Selection
                ' Selection is indexed from 1 to Count.
                For i = 1 To tempsel.Count
                    tempo = tempsel(i)
                    If tempo.ObjectClass = wrpObjectClass.Contact Then
                        temp = CType(tempo, Contact).CompanyName
                        If temp <> "" Then
                            IfCmbBarCompany.Text = temp
                        End If
                    End If
                    ' Each selected item is released inside the loop, before the next one is
                    ' fetched.
                    ComObject.ComRelease(tempo, False)
                    tempo = Nothing
                Next
                ComObject.ComRelease(tempsel, True)
                tempsel = Nothing
            End If
        End If
        ' The current folder is released on every path, including when it is not a contacts
        ' folder.
        ComObject.ComRelease(tempf, True)
        tempf = Nothing
    End Sub

    Private Shared Sub OlExplorer_FolderSwitch() Handles OlExplorer.FolderSwitch
        SetButtonState()
    End Sub

#End Region ' CommandBars Functions/Subs

#End Region ' Utility Functions/Subs

#Region " Event Functions/Subs "

    ''' <summary>
    ''' Releases the COM add-ins, disposes the forms, releases every Outlook and toolbar object and
    ''' sets each field to Nothing, then runs OlUser.Cleanup and Addin.Cleanup. It is called when
    ''' startup fails and when the last explorer or inspector closes. Any exception is shown in a
    ''' message box, and the steps after it are skipped.
    ''' </summary>
    Friend Shared Sub Cleanup()
        Try

            OlApp.ReleaseComAddins()

            'close all windows
            Addin.DisposeForm(CType(warningForm, Form))
            Addin.DisposeForm(CType(wordForm, Form))
            Addin.DisposeForm(CType(optionsForm, Form))
            Addin.DisposeForm(CType(trackView, Form))


            'release/destroy all outlook objects
            ComObject.ComRelease(OlNS, True)
            OlNS = Nothing

            ComObject.ComRelease(OlInboxFolder, True)
            OlInboxFolder = Nothing
            ComObject.ComRelease(OlSentFolder, True)
            OlSentFolder = Nothing
            ComObject.ComRelease(OlTaskFolder, True)
            OlTaskFolder = Nothing
            ComObject.ComRelease(OlCalendarFolder, True)
            OlCalendarFolder = Nothing
            ComObject.ComRelease(OlContactsFolder, True)
            OlContactsFolder = Nothing
            ComObject.ComRelease(OlPublicMailFolder, True)
            OlPublicMailFolder = Nothing
            ComObject.ComRelease(OlPublicTaskFolder, True)
            OlPublicTaskFolder = Nothing
            ComObject.ComRelease(OlPublicCalendarFolder, True)
            OlPublicCalendarFolder = Nothing

            ComObject.ComRelease(OlApp, True)
            OlApp = Nothing

            ComObject.ComRelease(OlInspectors, True)
            OlInspectors = Nothing
            ComObject.ComRelease(OlExplorer, True)
            OlExplorer = Nothing

            ComObject.ComRelease(OlSentItems, True)
            OlSentItems = Nothing
            ComObject.ComRelease(OlAppItems, True)
            OlAppItems = Nothing
            ComObject.ComRelease(OlTaskItems, True)
            OlTaskItems = Nothing
            ComObject.ComRelease(OlPublicAppItem, True)
            OlPublicAppItem = Nothing
            ComObject.ComRelease(OlPublicTaskItem, True)
            OlPublicTaskItem = Nothing


            ComObject.ComRelease(OlBar, True)
            ' Setting OlBar to Nothing makes later SetButtonState calls exit immediately.
            OlBar = Nothing

            ComObject.ComRelease(IfCmbBarCompany, True)
            IfCmbBarCompany = Nothing

            ComObject.ComRelease(IfButBarHelp, True)
            IfButBarHelp = Nothing
            ComObject.ComRelease(IfButBarOptions, True)
            IfButBarOptions = Nothing
            ComObject.ComRelease(IfButBarProjects, True)
            IfButBarProjects = Nothing
            ComObject.ComRelease(IfButBarTrackView, True)
            IfButBarTrackView = Nothing
            ComObject.ComRelease(IfButBarExcel, True)
            IfButBarExcel = Nothing

            ' OlUser is the only object checked for Nothing before release, because its own
            ' Cleanup must run first.
            If Not OlUser Is Nothing Then
                OlUser.Cleanup()
                ComObject.ComRelease(OlUser, True)
                OlUser = Nothing
            End If

            Addin.Cleanup()

        Catch ex As System.Exception
            MessageBox.Show(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' A sent item carries a tracking mail_id in its Mileage field. The marker is cleared and
    ''' saved. Then a fresh copy of the sent mail replaces the old public copy named by the email
    ''' row, and the row gets the sent date, the new public entry ID and the sent item's own entry
    ''' ID. For example, Mileage "42" updates the row where mail_id = 42.
    ''' </summary>
    Private Shared Sub OlSentItems_ItemAdd(ByVal Item As IFOutlook.Item) Handles OlSentItems.ItemAdd
        Dim tempM As Mail
        Dim tempmail As Mail
        Dim str As String
        Dim entrystr As String
        Dim tempitem As Mail
        Dim tempitem2 As Mail

        Try
            'upon creation of tracked mail, move a copy to the public folder
            If Item.ObjectClass <> wrpObjectClass.Mail Then Exit Sub

            tempM = DirectCast(Item, Mail)
            If tempM Is Nothing Then Exit Sub

            ' Mileage is cleared and saved before it is validated, so any value in it, numeric or
            ' not, is removed from the sent item.
            str = tempM.Mileage
            tempM.Mileage = ""
            tempM.Save()

            If str = "" Then Exit Sub
            If Not IsNumeric(str) Then Exit Sub

            entrystr = CType(Addin.IfDb.Scalar("SELECT entryid FROM email WHERE mail_id = " & str), String)

            ' VB string equality treats Nothing as "", so a missing row and an empty entry ID both
            ' stop here.
            If entrystr = "" Then Exit Sub

            ' The new public copy is made and moved before the old one is deleted. The old copy is
            ' looked up in the public mail folder's store by the ID read above.
            tempitem = tempM.Copy
            tempitem.Subject = tempitem.Subject & " (copy)"
            tempmail = tempitem.Move(OlPublicMailFolder)

            tempitem2 = CType(OlNS.GetItemFromID(entrystr, OlPublicMailFolder.StoreId), Mail)
            tempitem2.Delete()

            Addin.IfDb.Execute("UPDATE email SET mail_date = '" & tempM.SentOn & "', entryid = '" & tempmail.EntryID & "', orig_entryid = '" & tempM.EntryID & "' WHERE mail_id = " & str)
        Finally
            ComObject.ComRelease(tempitem, True)
            ComObject.ComRelease(tempitem2, True)
            ComObject.ComRelease(tempmail, True)
            ComObject.ComRelease(tempM, True)
        End Try

    End Sub

    ''' <summary>
    ''' When a tracked appointment changes, its public copy is rebuilt. The old public copy is
    ''' deleted, then a copy of the changed appointment, with " (copy)" added to its subject, is
    ''' saved and moved into the public calendar. The appointment row is matched by the original
    ''' entry ID and updated with the new public entry ID and subject.
    ''' </summary>
    Private Shared Sub OlAppItems_ItemChange(ByVal Item As Item) Handles OlAppItems.ItemChange
        Dim tempA As Appointment
        Dim publicCopy As Appointment
        Dim entrystr As String
        Dim tempitem2 As Appointment
        Dim tempitem As Appointment

        Try
            'upon change of appointment, update copy in public folder
            If Item.ObjectClass <> wrpObjectClass.Appointment Then Exit Sub
            tempA = DirectCast(Item, Appointment)

            entrystr = CType(Addin.IfDb.Scalar("SELECT entryid FROM appointment WHERE orig_entryid = '" & tempA.EntryID & "'"), String)

            ' Only a Nothing result stops here, and it means no appointment row refers to this
            ' item.
            If entrystr Is Nothing Then Exit Sub

            tempitem2 = CType(OlNS.GetItemFromID(entrystr, OlPublicCalendarFolder.StoreId), Appointment)
            tempitem2.Delete()


            tempitem = tempA.Copy
            tempitem.Subject = tempitem.Subject & " (copy)"
            tempitem.Save()
            publicCopy = tempitem.Move(OlPublicCalendarFolder)

            ' Replace doubles single quotes so the subject stays inside its SQL literal. For
            ' example, "O'Neil review" becomes "O''Neil review".
            Addin.IfDb.Execute("UPDATE appointment SET entryid = '" & publicCopy.EntryID & "', subject = '" & Replace(tempA.Subject, "'", "''") & "' WHERE orig_entryid = '" & tempA.EntryID & "'")
        Finally
            ComObject.ComRelease(tempitem2, True)
            ComObject.ComRelease(tempitem, True)
            ComObject.ComRelease(tempA, True)
            ComObject.ComRelease(publicCopy, True)
        End Try

    End Sub

    ''' <summary>
    ''' Does the same as the appointment handler, for tasks in the public task folder. Before the
    ''' move, the public copy's body also gets a sentence describing the task's delegation state.
    ''' </summary>
    Private Shared Sub OlTaskItems_ItemChange(ByVal Item As Item) Handles OlTaskItems.ItemChange
        Dim tempT As Task
        Dim publicCopy As Task
        Dim str As String

        Dim tempitem2 As Task
        Dim tempitem As Task

        Try
            'upon change of task, update copy in public folder
            If Item.ObjectClass <> wrpObjectClass.Task Then Exit Sub
            tempT = DirectCast(Item, Task)

            str = CType(Addin.IfDb.Scalar("SELECT entryid FROM task WHERE orig_entryid = '" & tempT.EntryID & "'"), String)

            If str Is Nothing Then Exit Sub

            tempitem2 = CType(OlNS.GetItemFromID(str, OlPublicTaskFolder.StoreId), Task)
            tempitem2.Delete()

            tempitem = tempT.Copy
            tempitem.Subject = tempitem.Subject & " (copy)"

            'Do a check for delegate state:
            tempitem.Save()
            ' The sentence is appended with no separator after the existing body. For example, an
            ' Accepted task gets "This task was delegated to " plus the owner plus " and
            ' accepted." NotDelegated adds nothing.
            Select Case tempT.DelegationState
                Case Task.wrpDelegationState.Accepted
                    tempitem.Body = tempitem.Body & "This task was delegated to " & tempT.Owner & " and accepted."
                Case Task.wrpDelegationState.Declined
                    tempitem.Body = tempitem.Body & "This task was delegated by " & tempT.Owner & ", but declined."
                Case Task.wrpDelegationState.Unknown
                    tempitem.Body = tempitem.Body & "This task was delegated by " & tempT.Owner & " and not yet accepted or declined."
                Case Task.wrpDelegationState.NotDelegated
                    'Nothing to do
            End Select

            publicCopy = tempitem.Move(OlPublicTaskFolder)
            ' The task row is found by the original task's entry ID and gets the new public copy's
            ' entry ID and the quote-escaped subject.
            Addin.IfDb.Execute("UPDATE task SET entryid = '" & publicCopy.EntryID & "', subject = '" & Replace(tempT.Subject, "'", "''") & "' WHERE orig_entryid = '" & tempT.EntryID & "'")
        Finally
            ComObject.ComRelease(tempitem2, True)
            ComObject.ComRelease(tempitem, True)
            ComObject.ComRelease(tempT, True)
            ComObject.ComRelease(publicCopy, True)
        End Try

    End Sub

    Private Shared Sub HelpClicked()
        Addin.HelpClicked()
    End Sub

    ''' <summary>
    ''' Edits to an appointment opened from the public calendar are discarded when its inspector
    ''' closes.
    ''' </summary>
    Private Shared Sub OlPublicAppItem_Close(ByRef Cancel As Boolean) Handles OlPublicAppItem.Close
        OlPublicAppItem._Close(Inspector.wrpClose.Discard)
    End Sub

    ''' <summary>
    ''' Edits to a task opened from the public task folder are discarded in the same way.
    ''' </summary>
    Private Shared Sub OlPublicTaskItem_Close(ByRef Cancel As Boolean) Handles OlPublicTaskItem.Close
        OlPublicTaskItem._Close(Inspector.wrpClose.Discard)
    End Sub

    Private Shared Sub TrackClicked()

    End Sub

    ''' <summary>
    ''' Each click builds a new modal options dialog and disposes it after it closes.
    ''' </summary>
    Private Shared Sub OptionsClicked()
        optionsForm = New frmOptions
        optionsForm.ShowDialog()
        optionsForm.Dispose()
        optionsForm = Nothing
    End Sub

    Private Shared Sub IfButBarOptions_Click() Handles IfButBarOptions.Click
        OptionsClicked()
    End Sub

    Private Shared Sub IfButBarHelp_Click() Handles IfButBarHelp.Click
        HelpClicked()
    End Sub

    ''' <summary>
    ''' Deleting a calendar item refreshes the track view only if it is showing.
    ''' </summary>
    Private Shared Sub OlAppItems_ItemRemove() Handles OlAppItems.ItemRemove
        If trackView.Visible Then
            trackView.RefreshView()
        End If
    End Sub

    ''' <summary>
    ''' Deleting a task refreshes the track view only if it is showing.
    ''' </summary>
    Private Shared Sub OlTaskItems_ItemRemove() Handles OlTaskItems.ItemRemove
        If trackView.Visible Then
            trackView.RefreshView()
        End If
    End Sub

    ''' <summary>
    ''' Deleting a sent item refreshes the track view only if it is showing.
    ''' </summary>
    Private Shared Sub OlSentItems_ItemRemove() Handles OlSentItems.ItemRemove
        If trackView.Visible Then
            trackView.RefreshView()
        End If
    End Sub

    ''' <summary>
    ''' A selection change re-runs SetButtonState, so picking another contact updates the company
    ''' combo.
    ''' </summary>
    Private Shared Sub OlExplorer_SelectionChange() Handles OlExplorer.SelectionChange
        SetButtonState()
    End Sub

    ''' <summary>
    ''' Reloads the combo with every company name in name order, using column 1 of each row (column
    ''' 0 is comp_id). ListIndex is set only when at least one name was added. The Trackview button
    ''' is enabled only when the combo ends up with text. For example, an empty company table leaves
    ''' the text "" and the button disabled.
    ''' </summary>
    Friend Shared Sub FillCompanies()
        IfCmbBarCompany.Clear()
        With Addin.IfDb.Query("SELECT comp_id, name FROM company ORDER BY name")

            While .Read
                IfCmbBarCompany.AddItem(.GetString(1))
            End While

            If IfCmbBarCompany.ListCount > 0 Then IfCmbBarCompany.ListIndex = 1

            .Close()
        End With

        IfButBarTrackView.Enabled = (IfCmbBarCompany.Text <> "")
        IfButBarTrackView.State = Button.wrpState.Up
    End Sub

    ''' <summary>
    ''' Decides, for each newly opened item, whether to attach a tracker. Only inspectors that
    ''' expose command bars are handled. The bars are released at once because they serve only as
    ''' that test. Settings are refreshed so the folder tests below use current options. barIndex is
    ''' never assigned, so each tracker receives 0. newTrack is true when the item's CreationTime
    ''' equals the fixed date literal used throughout.
    ''' </summary>
    Private Shared Sub OlInspectors_NewInspector(ByVal Inspector As Inspector) Handles OlInspectors.NewInspector
        Dim barIndex As Integer
        Dim cbars As CommandBars
        Dim newTrack As Boolean
        Dim tempitem As Item = Inspector.CurrentItem
        cbars = Inspector.CommandBars
        If cbars IsNot Nothing Then
            ComObject.ComRelease(cbars, True)

            SettingsRefresh()

            Select Case tempitem.ObjectClass

                Case wrpObjectClass.Contact
                    newTrack = (tempitem.CreationTime = #1/1/4501 12:00:00 AM#)

                    ' A pending copiedItem flag consumes this contact inspector: the flag is reset
                    ' and no ContactEdit is created.
                    If copiedItem Then
                        copiedItem = False
                        ComObject.ComRelease(tempitem, False)
                        Exit Sub
                    Else
                        Dim tempf As MAPIFolder = tempitem.Parent
                        Dim temp As Boolean = MAPIFolder.EqualOrParent(tempf, OlContactsFolder)
                        ComObject.ComRelease(tempf, True)
                        tempf = Nothing
                        If temp Then
                            ' The ContactEdit instance is not stored here, and only its
                            ' constructor runs with the inspector and the newTrack flag.
                            Dim cont As New ContactEdit(Inspector, barIndex, newTrack)
                        End If
                    End If

                Case wrpObjectClass.Mail

                    ' Mail open in the Word editor only shows the warning dialog, if that option
                    ' is enabled, and is never tracked.
                    If Inspector.IsWordMail Then
                        If showWordWarning Then wordForm.ShowDialog()
                    Else
                        Dim parentFolder As MAPIFolder = tempitem.Parent
                        Dim inbox As Boolean = MAPIFolder.EqualOrParent(parentFolder, OlInboxFolder)
                        Dim sent As Boolean = MAPIFolder.EqualOrParent(parentFolder, OlSentFolder)
                        ' The configured inbox can differ from the default one, so both are
                        ' tested. newTrack for mail requires the item to sit under the default
                        ' inbox and to have the fixed creation date.
                        Dim realinbox As MAPIFolder = OlNS.GetDefaultFolder(wrpDefaultFolders.Inbox)
                        Dim otherinbox As Boolean = MAPIFolder.EqualOrParent(parentFolder, realinbox)
                        newTrack = (otherinbox And tempitem.CreationTime = #1/1/4501 12:00:00 AM#)
                        ComObject.ComRelease(parentFolder, True)
                        ComObject.ComRelease(realinbox, True)

                        ' Mail is tracked when it is in the configured inbox or sent folder, or
                        ' when it is new under the default inbox. For example, an opened item in
                        ' the configured sent folder gets a MailTrack with newTrack False. Unsaved
                        ' tracked items are saved straight away.
                        If inbox Or sent Or newTrack Then
                            Dim temp As New MailTrack(Inspector, barIndex, newTrack, inbox, otherinbox)
                            If Not tempitem.Saved Then tempitem.Save()
                        End If
                    End If


                Case wrpObjectClass.Appointment
                    newTrack = (tempitem.CreationTime = #1/1/4501 12:00:00 AM#)

                    Dim tempf1 As MAPIFolder = tempitem.Parent
                    Dim temp1 As Boolean = MAPIFolder.EqualOrParent(tempf1, OlCalendarFolder)

                    ' Appointments anywhere under the personal calendar get an AppTrack. Otherwise
                    ' only an item directly in the public calendar, matched by EqualFolders rather
                    ' than EqualOrParent, gets the warning and has its Close hooked.
                    If temp1 Then
                        Dim temp As New AppTrack(Inspector, barIndex, newTrack)
                        If Not tempitem.Saved Then tempitem.Save()
                    Else
                        If MAPIFolder.EqualFolders(tempf1, OlPublicCalendarFolder) Then
                            If showPublicWarning Then
                                warningForm.ShowDialog()
                            End If
                            OlPublicAppItem = DirectCast(tempitem, Appointment)
                        End If
                    End If
                    ComObject.ComRelease(tempf1, True)
                    tempf1 = Nothing

                Case wrpObjectClass.Task
                    Dim tempt As Task = DirectCast(tempitem, Task)
                    newTrack = (tempitem.CreationTime = #1/1/4501 12:00:00 AM#)

                    Dim tempf As MAPIFolder = tempitem.Parent
                    Dim temp1 As Boolean = MAPIFolder.EqualOrParent(tempf, OlTaskFolder)

                    If temp1 Then
                        ' A task under the personal task folder is tracked only when its Owner
                        ' equals the current user's name. Tasks owned by others are released
                        ' untracked.
                        If (tempt.Owner IsNot Nothing) AndAlso (tempt.Owner = OlUser.Name) Then
                            Dim temp As New TaskTrack(Inspector, barIndex, newTrack)
                            If Not tempitem.Saved Then tempitem.Save()
                        Else
                            ComObject.ComRelease(tempt, True)
                            tempt = Nothing
                        End If
                    Else
                        ' Tasks directly in the public task folder get the warning and have Close
                        ' hooked through OlPublicTaskItem. Tasks anywhere else are released.
                        If MAPIFolder.EqualFolders(tempf, OlPublicTaskFolder) Then
                            If showPublicWarning Then
                                warningForm.ShowDialog()
                            End If
                            OlPublicTaskItem = DirectCast(tempitem, Task)
                        Else
                            ComObject.ComRelease(tempt, True)
                            tempt = Nothing
                        End If
                    End If

                    ComObject.ComRelease(tempf, True)
                    tempf = Nothing
            End Select
        End If

        ' Releases the item reference taken at the start. The copiedItem exit has already released
        ' it itself.
        ComObject.ComRelease(tempitem, False)

    End Sub

    ''' <summary>
    ''' Reuses the single track view form: it is initialised with an empty string, shown modeless
    ''' and brought to the front.
    ''' </summary>
    Private Shared Sub IfButBarTrackView_Click() Handles IfButBarTrackView.Click
        trackView.Init("")
        trackView.Show()
        trackView.BringToFront()
    End Sub

    ''' <summary>
    ''' Each click opens a new modeless projects form.
    ''' </summary>
    Private Shared Sub IfButBarProjects_Click() Handles IfButBarProjects.Click
        Dim projForm As New frmProjects
        projForm.Show()
    End Sub

    Private Shared Sub IfButBarExcel_Click() Handles IfButBarExcel.Click


    End Sub

#End Region ' Event Functions/Subs

#Region " IFEvents "

    ''' <summary>
    ''' Refreshes the track view when the form exists, whether or not it is visible.
    ''' </summary>
    Friend Shared Sub Refresh()
        If Not trackView Is Nothing Then
            trackView.RefreshView()
        End If
    End Sub

#End Region


#Region " Windows Event Sinks "

    ''' <summary>
    ''' When an explorer closes, everything is torn down only if no explorer and no inspector
    ''' remains open. Errors are shown rather than rethrown.
    ''' </summary>
    Private Shared Sub OlExplorer_Close() Handles OlExplorer.Close
        Try

            If OlApp.ActiveExplorer Is Nothing And OlInspectors.Count = 0 Then
                Cleanup()
            End If
        Catch ex As System.Exception
            MessageBox.Show(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The closing inspector is released first. Cleanup then runs only when Outlook has no active
    ''' explorer and the inspectors collection is empty, so closing the last item window with no
    ''' explorer open shuts the add-in down.
    ''' </summary>
    Friend Shared Sub OlInspectors_ClosingInspector(ByVal inspector As IFOutlook.Inspector) Handles OlInspectors.ClosingInspector
        'If no items are open and no explorers are open, clean up
        Try
            ComObject.ComRelease(inspector, True)
            inspector = Nothing
            Dim activeExplorer As IFOutlook.Explorer = OlApp.ActiveExplorer
            If OlApp IsNot Nothing Then
                If activeExplorer Is Nothing Then
                    If OlInspectors IsNot Nothing Then
                        If OlInspectors.Count = 0 Then
                            Cleanup()
                        End If
                    End If
                End If
            End If
        Catch ex As System.Exception
            MessageBox.Show(ex)
        End Try
    End Sub

#End Region 'Explorer Event Sinks

#End Region ' Functions/Subs

End Class
