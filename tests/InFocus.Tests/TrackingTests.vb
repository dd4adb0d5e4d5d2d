Imports OL = Microsoft.Office.Interop.Outlook

' Tracking mail, appointments and tasks from their windows (O7, O8, O9), the warnings (O11) and the cleanup (O13).
Public Class TrackingTests
    Implements IDisposable
    Private ReadOnly mContacts As New List(Of OL.ContactItem)

    ' The contacts go, so that other tests see the contacts folder as they left it.
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each c As OL.ContactItem In mContacts
            c.Delete()
        Next
    End Sub

    Private Shared Function Folder(ByVal app As OL.Application, ByVal kind As OL.OlDefaultFolders) As OL.MAPIFolder
        Return app.GetNamespace("MAPI").GetDefaultFolder(kind)
    End Function

    ''' <summary>The InFocus bar's first button in the item's open window.</summary>
    Private Shared Function TrackButton(ByVal app As OL.Application) As Office.CommandBarButton
        For Each bar As Office.CommandBar In app.ActiveInspector().CommandBars
            If bar.Name = "InFocus" Then Return CType(bar.Controls(1), Office.CommandBarButton)
        Next
        Return Nothing
    End Function

    Private Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().SingleOrDefault()
    End Function

    Private Shared Function Rows(ByVal sql As String) As List(Of String)
        Dim list As New List(Of String)
        Dim r = InFocus3.Addin.IfDb.Query(sql)
        While r.Read()
            list.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) If(r.IsDBNull(i), "", CStr(r.GetValue(i))))))
        End While
        r.Close()
        Return list
    End Function

''' <summary>The items of that public folder whose subject starts so (the folders outlive each test's database).</summary>
    Private Shared Function Copies(ByVal app As OL.Application, ByVal name As String, ByVal subject As String) As List(Of Object)
        Return PublicFolder(app, name).Items.Cast(Of Object)().Where(Function(i) CStr(i.Subject).StartsWith(subject)).ToList()
    End Function

    Private Shared Function PublicFolder(ByVal app As OL.Application, ByVal name As String) As OL.MAPIFolder
        Return app.GetNamespace("MAPI").Folders.Item(1).Folders.Item("InFocus").Folders.Item(name)
    End Function

    Private Function AddContact(ByVal app As OL.Application, ByVal name As String, ByVal email As String, ByVal company As String) As OL.ContactItem
        Dim contact As OL.ContactItem = CType(app.CreateItem(OL.OlItemType.olContactItem), OL.ContactItem)
        contact.FullName = name
        contact.Email1Address = email
        contact.CompanyName = company
        contact.Save()
        mContacts.Add(contact)
        Return contact
    End Function

    <Fact>
    Public Sub TrackingAReceivedMailFilesACopyForTheSendersCompany()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Dim acme As Integer = InFocus3.Addin.IfDb.AddCompany("Acme")
            AddContact(app, "Ann Lee", "ann@acme.example", "Acme")
            Dim mail As OL.MailItem = CType(Folder(app, OL.OlDefaultFolders.olFolderInbox).Items.Add(), OL.MailItem)
            mail.Subject = "Offer"
            mail.SenderName = "ann"
            mail.SenderEmailAddress = "Ann@Acme.example"
            mail.ReceivedTime = New Date(2026, 3, 2, 9, 30, 0)
            mail.Save()
            mail.Display()
            TrackButton(app).Execute()
            Dim form As InFocus3.frmMailTrackForm = OpenForm(Of InFocus3.frmMailTrackForm)()
            Assert.Equal("Ann Lee", form.txtFrom.Text)
            Assert.Equal("Acme", form.txtCompQuery.Text)
            form.cmdOk.PerformClick()
            Dim copy As OL.MailItem = CType(Copies(app, "InFocus Mail", "Offer").Single(), OL.MailItem)
            Assert.Equal("Offer(copy)", copy.Subject)
            Assert.Equal({acme & "|Offer|Ann Lee|1|" & copy.EntryID & "|" & mail.EntryID},
                         Rows("SELECT comp_id, subject, sender, incoming, entryid, orig_entryid FROM email"))
            app.ActiveInspector().Close(OL.OlInspectorClose.olSave)
            mail.Display()
            Assert.False(TrackButton(app).Enabled)
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub ANewMailNeedsARecipientAndItsCopyIsReplacedWhenSent()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            InFocus3.Addin.IfDb.AddCompany("Acme")
            AddContact(app, "Ann Lee", "ann@acme.example", "Acme")
            Dim mail As OL.MailItem = CType(app.CreateItem(OL.OlItemType.olMailItem), OL.MailItem)
            mail.Subject = "Quote"
            mail.Display()
            Assert.Equal({"Email must have a recipient."}, Answering(Sub() TrackButton(app).Execute()))
            Assert.Empty(Application.OpenForms.OfType(Of InFocus3.frmMailTrackForm)())
            mail.To = "ann@acme.example"
            TrackButton(app).Execute()
            Dim form As InFocus3.frmMailTrackForm = OpenForm(Of InFocus3.frmMailTrackForm)()
            Assert.Equal("Ann Lee", form.txtTo.Text)
            form.cmdOk.PerformClick()
            Assert.Equal(Rows("SELECT mail_id FROM email"), {mail.Mileage})
            mail.Send()
            Dim sent As OL.MailItem = CType(Folder(app, OL.OlDefaultFolders.olFolderSentMail).Items(1), OL.MailItem)
            Assert.Equal("", sent.Mileage)
            Dim copy As OL.MailItem = CType(Copies(app, "InFocus Mail", "Quote").Single(), OL.MailItem)
            Assert.Equal("Quote (copy)", copy.Subject)
            Assert.Equal({copy.EntryID & "|" & sent.EntryID & "|0"}, Rows("SELECT entryid, orig_entryid, incoming FROM email"))
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub TheMailFormFindsTheContactByAddressAmongManyOrNone()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Dim addresses() As String = {"", "a@x.example", "b@x.example", "", "c@x.example", "d@x.example", "e@x.example"}
            For i As Integer = 0 To addresses.Length - 1
                AddContact(app, "P" & i, addresses(i), "C" & i)
            Next
            For Each sender As String In {"a@x.example", "C@X.example", "e@x.example", "d@x.example", "zz@x.example", "0@x.example"}
                Dim olMail As OL.MailItem = CType(Folder(app, OL.OlDefaultFolders.olFolderInbox).Items.Add(), OL.MailItem)
                olMail.SenderEmailAddress = sender
                olMail.SenderName = sender
                Dim form As New InFocus3.frmMailTrackForm(New InFocus3.IFOutlook.Mail(olMail), InFocus3.OutlookAddin.enmMailType.mtReceived)
                form.Init()
                Dim found As Integer = Array.IndexOf(addresses, sender.ToLower())
                Assert.Equal(If(found < 0, "", "C" & found), form.txtCompQuery.Text)
                Assert.Equal(If(found < 0, sender, "P" & found), form.txtFrom.Text)
                form.Close()
            Next
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub AMileageOfProjectAndCompanyTracksAtOnceAndOtherwiseTheFormOpens()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Dim acme As Integer = InFocus3.Addin.IfDb.AddCompany("Acme")
            For Each mileage As String In {"0-" & acme, "7-" & acme, "7", "1-2-3"}
                Dim task As OL.TaskItem = CType(app.CreateItem(OL.OlItemType.olTaskItem), OL.TaskItem)
                task.Subject = mileage
                task.Mileage = mileage
                task.Display()
                TrackButton(app).Execute()
                Dim form As InFocus3.frmTaskTrackForm = OpenForm(Of InFocus3.frmTaskTrackForm)()
                Assert.Equal(mileage.Split("-"c).Length <> 2, form IsNot Nothing)
                If form IsNot Nothing Then form.Close()
                app.ActiveInspector().Close(OL.OlInspectorClose.olSave)
            Next
            Assert.Equal({"0-" & acme & "|" & acme & "|", "7-" & acme & "|" & acme & "|7"}, Rows("SELECT subject, comp_id, proj_id FROM task ORDER BY task_id"))
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub TrackingAnAppointmentPrefillsItsContactAndAChangeReplacesThePublicCopy()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            InFocus3.Addin.IfDb.AddCompany("Acme")
            InFocus3.Addin.IfDb.AddCompany("Zenith")
            Dim contact As OL.ContactItem = AddContact(app, "Zoe Kim", "zoe@zenith.example", "Zenith")
            Dim appt As OL.AppointmentItem = CType(app.CreateItem(OL.OlItemType.olAppointmentItem), OL.AppointmentItem)
            appt.Subject = "Visit"
            appt.Links.Add(contact)
            appt.Display()
            TrackButton(app).Execute()
            Assert.False(TrackButton(app).Enabled)
            Dim form As InFocus3.frmAppTrackForm = OpenForm(Of InFocus3.frmAppTrackForm)()
            Assert.Equal("Zoe Kim", form.txtContact.Text)
            Assert.Equal("Zenith", form.txtCompQuery.Text)
            form.cmdOk.PerformClick()
            Assert.Equal("Visit(copy)", Copies(app, "InFocus Calendar", "Visit").Single().Subject)
            appt.Subject = "Visit moved"
            appt.Save()
            Dim copy As OL.AppointmentItem = CType(Copies(app, "InFocus Calendar", "Visit").Single(), OL.AppointmentItem)
            Assert.Equal("Visit moved (copy)", copy.Subject)
            Assert.Equal({copy.EntryID & "|Visit moved|Zoe Kim"}, Rows("SELECT entryid, subject, contact FROM appointment"))
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub TrackingAnOwnTaskAndItsChangesNoteTheDelegationState()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            InFocus3.Addin.IfDb.AddCompany("Acme")
            Dim others As OL.TaskItem = CType(app.CreateItem(OL.OlItemType.olTaskItem), OL.TaskItem)
            others.Owner = "Someone Else"
            others.Save()
            others.Display()
            Assert.Null(TrackButton(app))
            Dim task As OL.TaskItem = CType(app.CreateItem(OL.OlItemType.olTaskItem), OL.TaskItem)
            task.Subject = "Call"
            task.Body = "Ring them. "
            task.Display()
            TrackButton(app).Execute()
            OpenForm(Of InFocus3.frmTaskTrackForm)().cmdOk.PerformClick()
            Assert.False(TrackButton(app).Enabled)
            Dim states As New Dictionary(Of OL.OlTaskDelegationState, String) From {
                {OL.OlTaskDelegationState.olTaskNotDelegated, ""},
                {OL.OlTaskDelegationState.olTaskDelegationAccepted, "This task was delegated to Bob and accepted."},
                {OL.OlTaskDelegationState.olTaskDelegationDeclined, "This task was delegated by Bob, but declined."},
                {OL.OlTaskDelegationState.olTaskDelegationUnknown, "This task was delegated by Bob and not yet accepted or declined."}}
            For Each state In states
                task.DelegationState = state.Key
                task.Owner = "Bob"
                task.Save()
                Dim copy As OL.TaskItem = CType(Copies(app, "InFocus Tasks", "Call").Single(), OL.TaskItem)
                Assert.Equal("Ring them. " & state.Value, copy.Body)
                Assert.Equal({copy.EntryID}, Rows("SELECT entryid FROM task"))
            Next
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub PublicItemsAndWordMailWarnWhenTheSettingIsOn()
        Configured()
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Dynamic Solutions\InFocus")
        Dim app As OL.Application = StartOutlook()
        Try
            For Each name As String In {"InFocus Calendar", "InFocus Tasks"}
                Dim item As Object = PublicFolder(app, name).Items.Add()
                item.Save()
                key.SetValue("ShowPublicWarning", "1")
                Assert.Equal(1, Answering(Sub() item.Display()).Count)
                app.ActiveInspector().Close(OL.OlInspectorClose.olDiscard)
                key.SetValue("ShowPublicWarning", "0")
                Assert.Empty(Answering(Sub() item.Display()))
                app.ActiveInspector().Close(OL.OlInspectorClose.olDiscard)
            Next
            Environment.SetEnvironmentVariable("OUTLOOK_STANDIN_WORDMAIL", "1")
            key.SetValue("ShowWordWarning", "1")
            Dim mail As OL.MailItem = CType(app.CreateItem(OL.OlItemType.olMailItem), OL.MailItem)
            Dim seen As List(Of String) = Answering(Sub() mail.Display())
            Assert.Equal(1, seen.Count)
            Assert.Null(TrackButton(app))
        Finally
            Environment.SetEnvironmentVariable("OUTLOOK_STANDIN_WORDMAIL", Nothing)
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub ClosingTheLastExplorerAndInspectorCleansUp()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Dim mail As OL.MailItem = CType(Folder(app, OL.OlDefaultFolders.olFolderInbox).Items.Add(), OL.MailItem)
        mail.Save()
        mail.Display()
        Application.OpenForms.OfType(Of StandIn.ExplorerWindow)().Single().Close()
        Assert.NotNull(InFocus3.Addin.IfDb)
        app.ActiveInspector().Close(OL.OlInspectorClose.olSave)
        Assert.Null(InFocus3.Addin.IfDb)
        QuitOutlook(app)
    End Sub
End Class
