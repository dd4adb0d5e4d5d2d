Imports OL = Microsoft.Office.Interop.Outlook
Imports InFocus3

' The Options (O4) and Projects (O5) windows from the InFocus bar.
Public Class OptionsProjectsTests
    <Fact>
    Public Sub OptionsTakeOnlyFoldersOfTheirItemTypeAndSaveThemOnOk()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Dim ok As Action(Of Form) = Reply(DialogResult.OK)
            ' The folder pickers, messages and the upgrade window answered in the order they open.
            Dim seen As List(Of String) = Answering(
                Sub() CType(InFocusBar(app).Controls(3), Office.CommandBarButton).Execute(),
                Sub(f)
                    ' The pickers are pressed in order: Inbox, Calendar, Task, Contacts, Sent,
                    ' Inbox again, then Upgrade, then OK. The first five are offered a folder of
                    ' the wrong type, and each refusal is dismissed with OK. The sixth picker, for
                    ' Inbox, gets Drafts, which is accepted.
                    Dim options As frmOptions = CType(f, frmOptions)
                    For Each button As Button In {options.cmdSelectInbox, options.cmdSelectCalendar, options.cmdSelectTask, options.cmdSelectContacts, options.cmdSelectSent, options.cmdSelectInbox, options.cmdUpgrade}
                        button.PerformClick()
                    Next
                    options.cmdOk.PerformClick()
                End Sub,
                PickFolder("Calendar"), ok, PickFolder("Tasks"), ok, PickFolder("Inbox"), ok, PickFolder("Inbox"), ok,
                PickFolder("Calendar"), ok, PickFolder("Drafts"))
            ' "Select Folder" titles are filtered out. What remains is the options window, the
            ' five refusals in the order the pickers opened, and the upgrade window.
            Assert.Equal({"InFocus Options",
                          "The folder you have selected is not a mail folder. Please select a valid mail folder.",
                          "The folder you have selected is not a calendar folder. Please select a valid calendar folder.",
                          "The folder you have selected is not a task folder. Please select a valid task folder.",
                          "The folder you have selected is not a contacts folder. Please select a valid contacts folder.",
                          "The folder you have selected is not a mail folder. Please select a valid mail folder.",
                          "Upgrade License"}, seen.Where(Function(t) t <> "Select Folder"))
            ' Only the Inbox choice is stored, as the Drafts entry ID. Calendar has no stored
            ' value, yet the add-in still resolves its default Calendar folder.
            Assert.Equal(app.Session.GetDefaultFolder(OL.OlDefaultFolders.olFolderDrafts).EntryID, Addin.IfKey.GetString("Inbox"))
            Assert.Equal("Drafts", OutlookAddin.OlInboxFolder.Name)
            Assert.Equal("Calendar", OutlookAddin.OlCalendarFolder.Name)
            Assert.Null(Addin.IfKey.GetString("Calendar"))
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub ApplySavesWhatIsFoundAndKeepsTryingWhatIsNot()
        Dim db As String = Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Dim templates As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
            Dim stillOpen As Boolean
            Dim seen As List(Of String) = Answering(
                Sub() CType(InFocusBar(app).Controls(3), Office.CommandBarButton).Execute(),
                Sub(f)
                    Dim options As frmOptions = CType(f, frmOptions)
                    ' Apply with a missing database and a missing templates folder shows both
                    ' messages. OK with only the templates folder fixed shows the database message
                    ' again and leaves the window open. OK with both fixed closes it.
                    options.txtDatabase.Text = "/no/track2000.mdb"
                    options.txtTemplates.Text = "/no/templates"
                    options.cmdApply.PerformClick()
                    options.txtTemplates.Text = templates
                    options.cmdOk.PerformClick()
                    stillOpen = options.Visible
                    options.txtDatabase.Text = db
                    options.cmdOk.PerformClick()
                End Sub)
            Dim missingDb As String = "File not found" & vbNewLine & vbNewLine & "/no/track2000.mdb"
            Assert.Equal({"InFocus Options", missingDb, "Folder not found" & vbNewLine & vbNewLine & "/no/templates", missingDb}, seen)
            Assert.True(stillOpen)
            ' The templates folder is saved with a trailing backslash, even though the database
            ' check failed on the same Apply.
            Assert.Equal(templates & "\", Addin.IfKey.GetString("Templates"))
            Assert.Equal(db, Addin.IfKey.GetString("Database"))
            Assert.Equal(templates & "\", Addin.IfTemplatesLoc)
            ' The database named on OK answers queries through IfDb, and its project table starts
            ' empty.
            Assert.Equal(0, CInt(Addin.IfDb.Scalar("SELECT COUNT(*) FROM project")))
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    ''' <summary>A reply that fills the project window and presses OK.</summary>
    Private Shared Function ProjectForm(ByVal name As String, Optional ByVal status As String = "Open") As Action(Of Form)
        Return Sub(f)
                   Dim form As frmAddProject = CType(f, frmAddProject)
                   form.txtName.Text = name
                   form.txtStatus.Text = status
                   If form.ProjectId = -1 Then form.nudOpportunity.Value = 40
                   form.cmdOk.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub ProjectsAreAddedCheckedEditedFilteredAndDeleted()
        Dim path As String = Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Dim compId As Integer = Addin.IfDb.AddCompany("Acme")
            CType(InFocusBar(app).Controls(4), Office.CommandBarButton).Execute()
            Dim projects As frmProjects = Application.OpenForms.OfType(Of frmProjects)().Single()
            Dim names As Func(Of String()) = Function() projects.lvwProjects.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
            Dim ok As Action(Of Form) = Reply(DialogResult.OK)
            ' The first OK has an empty name and is refused with a message. The same window is
            ' then filled as Alpha and accepted.
            Dim seen As List(Of String) = Answering(Sub() projects.cmdNewProject.PerformClick(),
                Sub(f)
                    CType(f, frmAddProject).cmdOk.PerformClick()
                    ProjectForm("Alpha")(f)
                End Sub, ok)
            Assert.Equal({"Add Project", "Project must have a name"}, seen)
            Answering(Sub() projects.cmdNewProject.PerformClick(), ProjectForm("Beta"))
            ' Adding Alpha a second time is refused as a duplicate, and Cancel then closes the
            ' window without a second project.
            seen = Answering(Sub() projects.cmdNewProject.PerformClick(),
                Sub(f)
                    ProjectForm("Alpha")(f)
                    CType(f, frmAddProject).cmdCancel.PerformClick()
                End Sub, ok)
            Assert.Equal({"Add Project", "A project with this name already exists, please select a different name"}, seen)
            Assert.Equal({"Alpha", "Beta"}, names())
            ' Sub-item 4 shows the opportunity of 40 as "40%", and sub-item 2 shows the status.
            Assert.Equal("40%", projects.lvwProjects.Items(0).SubItems(4).Text)

            projects.lvwProjects.Items(0).Selected = True
            Answering(Sub() projects.cmdEditProject.PerformClick(), ProjectForm("Alpha", "Won"))
            Assert.Equal("Won", projects.lvwProjects.Items(0).SubItems(2).Text)
            Assert.Equal(40L, Sql(path, "SELECT opportunity FROM project WHERE name = @p0", "Alpha"))

            ' The filter matches names by the typed text. "B[" must match nothing, because the
            ' bracket is taken literally, not as a pattern range.
            projects.txtProjQuery.Text = "B"
            Assert.Equal({"Beta"}, names())
            projects.txtProjQuery.Text = "B[" ' a bracket is a plain character
            Assert.Empty(names())
            projects.txtProjQuery.Text = ""

            ' Deleting a project deletes what was tracked under it.
            Dim alpha As Integer = CInt(projects.lvwProjects.Items(0).Tag)
            Sql(path, "INSERT INTO notitie (comp_id, proj_id, creator, note_text, note_date) VALUES (@p0, @p1, @p2, @p3, @p4)", compId, alpha, "Me", "x", Today)
            projects.lvwProjects.Items(0).Selected = True
            ' Yes confirms the deletion. This removes Alpha from the list and its note from the
            ' database.
            Answering(Sub() projects.cmdDeleteProject.PerformClick(), Reply(DialogResult.Yes))
            Assert.Equal({"Beta"}, names())
            Assert.Equal(0, CInt(Addin.IfDb.Scalar("SELECT COUNT(*) FROM notitie")))
            projects.cmdClose.PerformClick()
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub CancelLeavesTheAddinOnTheStoredFolders()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Answering(Sub() CType(InFocusBar(app).Controls(3), Office.CommandBarButton).Execute(),
                Sub(f)
                    ' Inbox is a mail folder, so the Sent picker accepts it. Cancel must still
                    ' leave the add-in on the stored Sent Items folder.
                    CType(f, frmOptions).cmdSelectSent.PerformClick()
                    CType(f, frmOptions).cmdCancel.PerformClick()
                End Sub, PickFolder("Inbox"))
            Assert.Equal("Sent Items", OutlookAddin.OlSentFolder.Name)
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub EditAndDeleteFollowTheSelectionAfterTheListIsRefilled()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            CType(InFocusBar(app).Controls(4), Office.CommandBarButton).Execute()
            Dim projects As frmProjects = Application.OpenForms.OfType(Of frmProjects)().Single()
            Answering(Sub() projects.cmdNewProject.PerformClick(), ProjectForm("Alpha"))
            projects.lvwProjects.Items(0).Selected = True
            Answering(Sub() projects.cmdEditProject.PerformClick(), ProjectForm("Alpha", "Won"))
            ' Saving the edit refills the list with nothing selected, so Edit and Delete are
            ' disabled until a new selection is made.
            Assert.False(projects.cmdEditProject.Enabled)
            Assert.False(projects.cmdDeleteProject.Enabled)
            projects.cmdClose.PerformClick()
        Finally
            QuitOutlook(app)
        End Try
    End Sub
End Class
