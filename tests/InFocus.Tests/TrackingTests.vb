Imports OL = Microsoft.Office.Interop.Outlook

' Tracking mail, appointments and tasks from their windows (O7, O8, O9), contact edit (O10), the warnings (O11) and
' the cleanup (O13), with the rules they rest on.
Public Class TrackingTests
    Implements IDisposable
    Private ReadOnly mContacts As New List(Of OL.ContactItem)
    ''' <summary>
    ''' This stays Nothing until Start runs, so Dispose quits Outlook only in tests that started it.
    ''' </summary>
    Private app As OL.Application

    ' Outlook goes, and so do the contacts, so that other tests see the contacts folder as they left it.
    Public Sub Dispose() Implements IDisposable.Dispose
        If app IsNot Nothing Then QuitOutlook(app)
        mContacts.ForEach(Sub(c) c.Delete())
    End Sub

    ''' <summary>
    ''' Every test calls this first: Company and Rows go through InFocus3.Addin.IfDb, which the
    ''' running add-in holds.
    ''' </summary>
    Private Sub Start()
        Configured()
        app = StartOutlook()
    End Sub

    ''' <summary>
    ''' The returned id is what the tests expect to see in the comp_id columns.
    ''' </summary>
    Private Function Company(name As String) As Integer
        Return InFocus3.Addin.IfDb.AddCompany(name)
    End Function

    Private Function AddContact(name As String, email As String, company As String) As OL.ContactItem
        Dim c As OL.ContactItem = CType(app.CreateItem(OL.OlItemType.olContactItem), OL.ContactItem)
        c.FullName = name
        c.Email1Address = email
        c.CompanyName = company
        c.Save()
        mContacts.Add(c)
        Return c
    End Function

    Private Function Inbox() As OL.Items
        Return app.Session.GetDefaultFolder(OL.OlDefaultFolders.olFolderInbox).Items
    End Function

    ''' <summary>The InFocus bar's first button in the open item's window.</summary>
    Private Function TrackButton() As Office.CommandBarButton
        ' The window of the item most recently displayed; tests for windows that get no InFocus
        ' bar expect Nothing from here.
        Dim bar = app.ActiveInspector().CommandBars.Cast(Of Office.CommandBar)().FirstOrDefault(Function(b) b.Name = "InFocus")
        Return If(bar Is Nothing, Nothing, CType(bar.Controls(1), Office.CommandBarButton))
    End Function

    Private Sub CloseItem()
        ' Closing the window is when the add-in handles contact changes; ChangeCompany wraps this
        ' call in Answering to catch the questions asked then.
        app.ActiveInspector().Close(OL.OlInspectorClose.olSave)
    End Sub

    Private Shared Function OpenForm(Of T As Form)() As T
        ' This gives Nothing when no form of that type is open, and it throws if two are open.
        Return Application.OpenForms.OfType(Of T)().SingleOrDefault()
    End Function

    Private Shared Function Rows(sql As String) As List(Of String)
        Dim list As New List(Of String)
        Dim r = InFocus3.Addin.IfDb.Query(sql)
        While r.Read()
            ' Each row becomes its columns joined by "|", with NULL written as "", so an expected
            ' row reads like "3|Ann Lee|1|…".
            list.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) If(r.IsDBNull(i), "", CStr(r.GetValue(i))))))
        End While
        r.Close()
        Return list
    End Function

    ''' <summary>The one item of that public folder whose subject starts so (the folders outlive each test's database).</summary>
    Private Function Copy(folder As String, subject As String) As Object
        ' StartsWith matches the copy's "(copy)" suffix, and Single throws unless exactly one copy
        ' exists, so it also proves an older copy was removed.
        Return PublicFolder(folder).Items.Cast(Of Object)().Single(Function(i) CStr(i.Subject).StartsWith(subject))
    End Function

    Private Function PublicFolder(name As String) As OL.MAPIFolder
        ' The path is the first store's InFocus folder, then its subfolder with that name.
        Return app.Session.Folders.Item(1).Folders.Item("InFocus").Folders.Item(name)
    End Function

    <Fact>
    Public Sub TrackingAReceivedMailFilesACopyForTheSendersCompany()
        Start()
        Dim acme As Integer = Company("Acme")
        AddContact("Ann Lee", "ann@acme.example", "Acme")
        Dim mail As OL.MailItem = CType(Inbox().Add(), OL.MailItem)
        mail.Subject = "Invoice"
        ' The address differs in case from the contact's, so the contact must be found without
        ' regard to case.
        mail.SenderEmailAddress = "Ann@Acme.example"
        mail.Save()
        mail.Display()
        TrackButton().Execute()
        Dim form As InFocus3.frmMailTrackForm = OpenForm(Of InFocus3.frmMailTrackForm)()
        Assert.Equal("Ann Lee", form.txtFrom.Text)
        form.cmdOk.PerformClick()
        Dim c As OL.MailItem = CType(Copy("InFocus Mail", "Invoice"), OL.MailItem)
        Assert.Equal("Invoice(copy)", c.Subject)
        ' The expected row is the company id, the sender's contact name, incoming 1, the copy's
        ' EntryID and the original's EntryID.
        Assert.Equal({acme & "|Ann Lee|1|" & c.EntryID & "|" & mail.EntryID}, Rows("SELECT comp_id, sender, incoming, entryid, orig_entryid FROM email"))
        CloseItem()
        mail.Display()
        ' Once a mail is tracked, reopening it shows the Track button disabled.
        Assert.False(TrackButton().Enabled)
    End Sub

    <Fact>
    Public Sub ABarOfTheSameNameAlreadyInTheWindowIsReplaced()
        Dim earlier As OL.Inspectors.NewInspectorEventHandler =
            Sub(i)
                i.CommandBars.Add("InFocus") ' left there before the add-in sees the window, followed by another
                i.CommandBars.Add("Standard")
            End Sub
        ' The handler is attached before Start, so it acts on each new window before the add-in
        ' does.
        Dim inspectors As OL.Inspectors = New OL.Application().Inspectors
        AddHandler inspectors.NewInspector, earlier
        Try
            Start()
            Dim mail As Object = Inbox().Add()
            mail.Save()
            mail.Display()
            ' TrackButton takes the first bar named InFocus, so this caption shows that the empty
            ' bar left earlier was replaced by the add-in's own.
            Assert.Equal("&Track", TrackButton().Caption)
            CloseItem()
            AddContact("Ann Lee", "", "").Display()
            ' A contact window gets the Trackview button in first place, not Track.
            Assert.Equal("&Trackview", TrackButton().Caption)
        Finally
            ' The handler is removed so later tests get windows without the extra bars.
            RemoveHandler inspectors.NewInspector, earlier
        End Try
    End Sub

    <Fact>
    Public Sub ANewMailNeedsARecipientAndItsCopyIsReplacedWhenSent()
        Start()
        Company("Acme")
        AddContact("Ann Lee", "ann@acme.example", "Acme")
        Dim mail As OL.MailItem = CType(app.CreateItem(OL.OlItemType.olMailItem), OL.MailItem)
        mail.Subject = "Quote"
        mail.Display()
        Assert.Equal({"Email must have a recipient."}, Answering(Sub() TrackButton().Execute()))
        Assert.Null(OpenForm(Of InFocus3.frmMailTrackForm)())
        mail.To = "ann@acme.example"
        TrackButton().Execute()
        Assert.Equal("Ann Lee", OpenForm(Of InFocus3.frmMailTrackForm)().txtTo.Text)
        OpenForm(Of InFocus3.frmMailTrackForm)().cmdOk.PerformClick()
        ' After tracking, the mail's Mileage holds the mail_id of its row.
        Assert.Equal(Rows("SELECT mail_id FROM email"), {mail.Mileage})
        mail.Send()
        Dim sent As OL.MailItem = CType(app.Session.GetDefaultFolder(OL.OlDefaultFolders.olFolderSentMail).Items(1), OL.MailItem)
        ' Sending leaves the sent item with an empty Mileage.
        Assert.Equal("", sent.Mileage)
        Dim c As OL.MailItem = CType(Copy("InFocus Mail", "Quote"), OL.MailItem)
        ' An outgoing copy's subject has a space before "(copy)", unlike the received copy
        ' "Invoice(copy)".
        Assert.Equal("Quote (copy)", c.Subject)
        ' The one row now points at the sent item, with incoming 0 and the new copy's EntryID.
        Assert.Equal({c.EntryID & "|" & sent.EntryID & "|0"}, Rows("SELECT entryid, orig_entryid, incoming FROM email"))
    End Sub

    <Fact>
    Public Sub TheMailFormFindsTheContactByAddressAmongManyOrNone()
        Start()
        ' The two empty addresses are contacts with no email, which the lookup must skip.
        Dim addresses() As String = {"", "a@x.example", "b@x.example", "", "c@x.example", "d@x.example", "e@x.example"}
        For i As Integer = 0 To addresses.Length - 1
            AddContact("P" & i, addresses(i), "C" & i)
        Next
        For Each sender As String In {"a@x.example", "C@X.example", "e@x.example", "d@x.example", "zz@x.example", "0@x.example"}
            Dim mail As OL.MailItem = CType(Inbox().Add(), OL.MailItem)
            mail.SenderEmailAddress = sender
            mail.SenderName = sender
            ' The form is built and initialised directly, with no window or button involved.
            Dim form As New InFocus3.frmMailTrackForm(New InFocus3.IFOutlook.Mail(mail), InFocus3.OutlookAddin.enmMailType.mtReceived)
            form.Init()
            Dim found As Integer = Array.IndexOf(addresses, sender.ToLower())
            Assert.Equal(If(found < 0, "", "C" & found), form.txtCompQuery.Text)
            Assert.Equal(If(found < 0, sender, "P" & found), form.txtFrom.Text)
            form.Close()
        Next
    End Sub

    <Fact>
    Public Sub AMileageOfProjectAndCompanyTracksAtOnceAndOtherwiseTheFormOpens()
        Start()
        Dim acme As Integer = Company("Acme")
        ' A Mileage with two parts separated by "-" reads as project then company, so "7-" & acme
        ' tracks project 7 for Acme at once; "7" and "1-2-3" do not split into two parts, so the
        ' form opens.
        For Each mileage As String In {"0-" & acme, "7-" & acme, "7", "1-2-3"}
            Dim task As OL.TaskItem = CType(app.CreateItem(OL.OlItemType.olTaskItem), OL.TaskItem)
            task.Subject = mileage
            task.Mileage = mileage
            task.Display()
            TrackButton().Execute()
            Dim form As InFocus3.frmTaskTrackForm = OpenForm(Of InFocus3.frmTaskTrackForm)()
            Assert.Equal(mileage.Split("-"c).Length <> 2, form IsNot Nothing)
            form?.Close()
            CloseItem()
        Next
        ' Only the two direct tracks wrote rows, in the order they were tracked.
        Assert.Equal({"0-" & acme & "|" & acme & "|0", "7-" & acme & "|" & acme & "|7"}, Rows("SELECT subject, comp_id, proj_id FROM task ORDER BY task_id"))
    End Sub

    <Fact>
    Public Sub TrackingAnAppointmentPrefillsItsContactAndAChangeReplacesThePublicCopy()
        Start()
        Company("Acme")
        Company("Zenith")
        Dim appt As OL.AppointmentItem = CType(app.CreateItem(OL.OlItemType.olAppointmentItem), OL.AppointmentItem)
        appt.Subject = "Visit"
        appt.Links.Add(AddContact("Zoe Kim", "zoe@zenith.example", "Zenith"))
        appt.Display()
        TrackButton().Execute()
        ' The button is disabled as soon as tracking starts, while the form is still open.
        Assert.False(TrackButton().Enabled)
        Dim form As InFocus3.frmAppTrackForm = OpenForm(Of InFocus3.frmAppTrackForm)()
        Assert.Equal("Zoe Kim", form.txtContact.Text)
        ' The company query is prefilled from the linked contact's company.
        Assert.Equal("Zenith", form.txtCompQuery.Text)
        form.cmdOk.PerformClick()
        Assert.Equal("Visit(copy)", Copy("InFocus Calendar", "Visit").Subject)
        ' Saving a tracked appointment replaces its public copy (Copy's Single finds exactly one)
        ' and updates the row's subject.
        appt.Subject = "Visit moved"
        appt.Save()
        Dim c As OL.AppointmentItem = CType(Copy("InFocus Calendar", "Visit"), OL.AppointmentItem)
        Assert.Equal("Visit moved (copy)", c.Subject)
        Assert.Equal({c.EntryID & "|Visit moved|Zoe Kim"}, Rows("SELECT entryid, subject, contact FROM appointment"))
    End Sub

    <Fact>
    Public Sub TrackingAnOwnTaskAndItsChangesNoteTheDelegationState()
        Start()
        Company("Acme")
        Dim others As OL.TaskItem = CType(app.CreateItem(OL.OlItemType.olTaskItem), OL.TaskItem)
        ' A task owned by someone else gets no InFocus bar in its window.
        others.Owner = "Someone Else"
        others.Display()
        Assert.Null(TrackButton())
        Dim task As OL.TaskItem = CType(app.CreateItem(OL.OlItemType.olTaskItem), OL.TaskItem)
        task.Subject = "Call"
        task.Body = "Ring. "
        task.Links.Add(AddContact("Zoe Kim", "zoe@acme.example", "Acme"))
        task.Display()
        TrackButton().Execute()
        Assert.Equal("Zoe Kim", OpenForm(Of InFocus3.frmTaskTrackForm)().txtContact.Text) ' its first linked contact
        OpenForm(Of InFocus3.frmTaskTrackForm)().cmdOk.PerformClick()
        Assert.False(TrackButton().Enabled)
        ' Each delegation state adds its note to the body of the public copy; the not-delegated
        ' state adds nothing.
        Dim states As New Dictionary(Of OL.OlTaskDelegationState, String) From {
            {OL.OlTaskDelegationState.olTaskNotDelegated, ""},
            {OL.OlTaskDelegationState.olTaskDelegationAccepted, "This task was delegated to Bob and accepted."},
            {OL.OlTaskDelegationState.olTaskDelegationDeclined, "This task was delegated by Bob, but declined."},
            {OL.OlTaskDelegationState.olTaskDelegationUnknown, "This task was delegated by Bob and not yet accepted or declined."}}
        For Each state In states
            task.DelegationState = state.Key
            task.Owner = "Bob"
            task.Save()
            Dim c As OL.TaskItem = CType(Copy("InFocus Tasks", "Call"), OL.TaskItem)
            Assert.Equal("Ring. " & state.Value, c.Body)
            ' Each save keeps a single row, pointing at the latest copy.
            Assert.Equal({c.EntryID}, Rows("SELECT entryid FROM task"))
        Next
    End Sub

    ''' <summary>Opens the contact, gives it the company, saves and closes it; returns the questions asked.</summary>
    Private Function ChangeCompany(contact As OL.ContactItem, company As String, answer As DialogResult) As List(Of String)
        contact.Display()
        contact.CompanyName = company
        contact.Save()
        ' Any question asked on close gets the given answer.
        Return Answering(AddressOf CloseItem, Reply(answer))
    End Function

    Private Function Companies() As String
        ' Company names are sorted and comma-joined, so one comparison checks the whole table.
        Return String.Join(",", Rows("SELECT name FROM company ORDER BY name"))
    End Function

    <Fact>
    Public Sub RenamingTheCompanyOfAContactRenamesItForTheOtherContactsToo()
        Start()
        Company("Acme")
        Dim ann As OL.ContactItem = AddContact("Ann Lee", "", "Acme")
        Dim bob As OL.ContactItem = AddContact("Bob Ray", "", "Acme")
        ann.Display()
        ' A contact window's InFocus bar holds exactly these two buttons, in this order.
        Assert.Equal({"&Trackview", "&Word"}, app.ActiveInspector().CommandBars.Item("InFocus").Controls.Cast(Of Office.CommandBarControl)().Select(Function(b) b.Caption))
        CloseItem()
        ' Answering Yes renames the company row instead of adding a new one, and the other contact
        ' with the old name is changed and saved too.
        Assert.StartsWith("The company name you have entered is new", ChangeCompany(ann, "Acme Ltd", DialogResult.Yes).Single())
        Assert.Equal("Acme Ltd", Companies())
        Assert.Equal("Acme Ltd", bob.CompanyName)
        Assert.True(bob.Saved)
    End Sub

    <Fact>
    Public Sub ChangingTheCompanyAddsMergesOrDeletesAsAnswered()
        Start()
        Company("Acme")
        Company("Beta")
        Dim ann As OL.ContactItem = AddContact("Ann Lee", "", "")
        Dim bob As OL.ContactItem = AddContact("Bob Ray", "", "Acme")
        Assert.Empty(ChangeCompany(ann, "Gamma", DialogResult.Yes)) ' a first company is added unasked
        Assert.Equal("Acme,Beta,Gamma", Companies())
        ChangeCompany(ann, "Delta", DialogResult.No) ' not renamed: added beside
        Assert.Equal("Acme,Beta,Delta,Gamma", Companies())
        ' Moving a contact from one listed company to another asks to merge them; No keeps both
        ' companies.
        Assert.StartsWith("Would you like to merge 'Acme' and 'Beta'", ChangeCompany(bob, "Beta", DialogResult.No).Single())
        Assert.Equal("Acme,Beta,Delta,Gamma", Companies())
        ChangeCompany(bob, "Acme", DialogResult.Yes) ' Beta merged into Acme
        Assert.Equal("Acme,Delta,Gamma", Companies())
        ' Clearing the company asks to delete the old one; Yes removes it.
        Assert.StartsWith("Would you like to delete 'Acme'", ChangeCompany(bob, "", DialogResult.Yes).Single())
        Assert.Equal("Delta,Gamma", Companies())
    End Sub

    <Fact>
    Public Sub PublicItemsAndWordMailWarnAfterAPlainInstallUntilTurnedOff()
        Start()
        Dim seen As New List(Of String)
        For Each name As String In {"InFocus Calendar", "InFocus Tasks"}
            ' The first public item shows the warning, titled InFocus; ticking "no warning" there
            ' means the second item opens without it.
            Dim item As Object = PublicFolder(name).Items.Add()
            item.Save()
            seen.Add(String.Join("", Answering(Sub() item.Display(),
                Sub(f)
                    CType(f, InFocus3.frmPublicWarning).chkNoWarning.Checked = True
                    CType(f, InFocus3.frmPublicWarning).OKButton.PerformClick()
                End Sub)))
            app.ActiveInspector().Close(OL.OlInspectorClose.olDiscard)
        Next
        Assert.Equal({"InFocus", ""}, seen) ' the installer's setting warns until "don't warn me again"
        ' With this variable set, a new mail window shows one dialog titled InFocus and gets no
        ' InFocus bar.
        Environment.SetEnvironmentVariable("OUTLOOK_STANDIN_WORDMAIL", "1")
        Try
            Assert.Equal({"InFocus"}, Answering(Sub() app.CreateItem(OL.OlItemType.olMailItem).Display()))
            Assert.Null(TrackButton())
        Finally
            ' The variable is cleared in Finally so that later tests get plain mail windows.
            Environment.SetEnvironmentVariable("OUTLOOK_STANDIN_WORDMAIL", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub EditsToAPublicAppointmentOrTaskAreDroppedOnClose()
        Start()
        For Each name As String In {"InFocus Calendar", "InFocus Tasks"}
            Dim item As Object = PublicFolder(name).Items.Add()
            item.Subject = "Copy"
            item.Save()
            ' Answering here deals with any warning the public item shows, closing it with Cancel.
            Answering(Sub() item.Display())
            item.Subject = "Changed"
            ' Closing with a save prompt asks nothing, and the subject stays as saved, so the edit
            ' is thrown away.
            Assert.Empty(Answering(Sub() app.ActiveInspector().Close(OL.OlInspectorClose.olPromptForSave), Reply(DialogResult.Yes)))
            Assert.Equal("Copy", item.Subject)
        Next
    End Sub

    <Fact>
    Public Sub ClosingTheLastExplorerAndInspectorCleansUp()
        Start()
        Dim mail As Object = Inbox().Add()
        mail.Save()
        mail.Display()
        ' With an item window still open, closing the only explorer leaves the database open; it
        ' goes only when the last window closes.
        Application.OpenForms.OfType(Of StandIn.ExplorerWindow)().Single().Close()
        Assert.NotNull(InFocus3.Addin.IfDb)
        CloseItem()
        Assert.Null(InFocus3.Addin.IfDb)
    End Sub
End Class
