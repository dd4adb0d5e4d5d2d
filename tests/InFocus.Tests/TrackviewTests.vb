Imports System.Reflection
Imports OL = Microsoft.Office.Interop.Outlook
Imports InFocus3

' The Trackview (O3) from the InFocus bar, help (O6) and the Trackview refreshing when tracked items go (O13).
Public Class TrackviewTests
    ''' <summary>Presses a button of the Trackview's toolbar.</summary>
    Private Shared Sub Press(ByVal view As frmTrackView, ByVal button As ToolBarButton)
        ' Toggle buttons flip Pushed before the click is raised, as a real click would, so the
        ' handler sees the new state. Pressing the same toggle twice, as the tests do, brings the
        ' list back to unfiltered.
        If button.Style = ToolBarButtonStyle.ToggleButton Then button.Pushed = Not button.Pushed
        ' OnButtonClick is protected on ToolBar, so it is called by reflection on the toolbar
        ' instance. This raises ButtonClick for the given button the same way a mouse click
        ' reaches the form's handler.
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(view.tlbTrackView, {New ToolBarButtonClickEventArgs(button)})
    End Sub

    ''' <summary>The titles listed, in ordinal order.</summary>
    Private Shared Function Titles(ByVal view As frmTrackView) As String()
        ' Column 1 of each row holds the title. Sorting ordinally makes the result independent of
        ' the list view's own sort, so assertions can compare against a fixed array. For example,
        ' a temp file path beginning with "/" sorts before "Call back" because "/" comes before
        ' letters ordinally.
        Return view.lvwTracks.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).OrderBy(Function(t) t, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>
    ''' Selects every row whose title equals the text and deselects all others, so commands acting
    ''' on the selection touch only those rows. A title that matches nothing leaves no row selected.
    ''' </summary>
    Private Shared Sub SelectOnly(ByVal view As frmTrackView, ByVal title As String)
        For Each i As ListViewItem In view.lvwTracks.Items
            i.Selected = (i.SubItems(1).Text = title)
        Next
    End Sub

    ''' <summary>A reply that presses the dialog's button with this text (as in Mono's file dialog).</summary>
    Private Shared Function Press(ByVal text As String) As Action(Of Form)
        ' The reply pumps messages with DoEvents for a full second before clicking, which gives
        ' the other thread time to finish so the Open button responds.
        Return Sub(f)
                   ' Mono's file view makes its icons on another thread that the Open button waits for.
                   Dim until As Date = Now.AddSeconds(1)
                   While Now < until
                       Application.DoEvents()
                   End While
                   ' Find returns Nothing when no button carries the text, and PerformClick on
                   ' Nothing then throws inside the reply.
                   Find(Of Button)(f, Function(b) b.Text = text).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Depth-first search: each control is tested before its children are searched, and the first
    ''' match in Controls order wins. Nothing means no control in the whole subtree matches.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal match As Func(Of T, Boolean)) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso match(CType(c, T)) Then Return CType(c, T)
            ' Recursion also descends into a control that matched the type but not the predicate.
            Dim inner As T = Find(c, match)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>Writes the note through the Trackview's New Note form.</summary>
    Private Shared Sub NewNote(ByVal view As frmTrackView, ByVal text As String)
        ' Answering clicks the menu item and hands the form that opens to the reply. The reply
        ' fills in the text and presses OK, after which the tests expect the note in the list.
        Answering(Sub() view.mniNewNote.PerformClick(),
                  Sub(f)
                      Dim note As frmNoteTrackForm = CType(f, frmNoteTrackForm)
                      note.txtText.Text = text
                      note.cmdOk.PerformClick()
                  End Sub)
    End Sub

    ''' <summary>Puts a program of this name first on PATH (or names it in the variable) that writes its arguments
    ''' to the file returned.</summary>
    Private Shared Function FakeProgram(ByVal name As String, Optional ByVal variable As String = Nothing) As String
        ' A fresh directory named by a GUID keeps each fake program apart from other tests and
        ' earlier runs.
        Dim dir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim script As String = IO.Path.Combine(dir, name)
        ' The script writes all its arguments, joined by spaces and with no trailing newline, into
        ' a file next to itself ending in ".args".
        IO.File.WriteAllText(script, "#!/bin/sh" & vbLf & "printf '%s' ""$*"" > """ & script & ".args""" & vbLf)
        ' The script must be executable before anything can start it. Shell's third argument,
        ' True, waits until chmod has finished.
        Shell("chmod +x " & script, AppWinStyle.Hide, True)
        If variable Is Nothing Then
            ' Prepending puts this directory ahead of any real program of the same name. The
            ' change holds for the rest of the process.
            Environment.SetEnvironmentVariable("PATH", dir & ":" & Environment.GetEnvironmentVariable("PATH"))
        Else
            ' With a variable named, that variable holds the full script path and PATH is left as
            ' it is. The help test clears the variable in its Finally.
            Environment.SetEnvironmentVariable(variable, script)
        End If
        ' Callers delete this record file before a second run so that ArgsOf waits for fresh
        ' output.
        Return script & ".args"
    End Function

    ''' <summary>What the program started by the add-in was given (waits for it a while).</summary>
    Private Shared Function ArgsOf(ByVal record As String) As String
        ' Polls up to 100 times, 100 ms apart, which is about ten seconds. The program runs as its
        ' own process and may write the file after the click returns. Nothing means it never ran
        ' in that time, and the following Equal then fails.
        For i As Integer = 1 To 100
            If IO.File.Exists(record) Then Return IO.File.ReadAllText(record)
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    Private Shared Function OpenTrackview(ByVal app As OL.Application) As frmTrackView
        ' Office command bar collections count from 1, so this executes the bar's first control.
        ' The add-in keeps the form it opens in OutlookAddin.trackView, which is returned
        ' directly.
        CType(InFocusBar(app).Controls(1), Office.CommandBarButton).Execute()
        Return OutlookAddin.trackView
    End Function

    <Fact>
    Public Sub TrackviewListsFiltersAssignsAndDeletesTheCompanysItems()
        ' Configured's result is the database path that Sql is given below.
        Dim path As String = Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Addin.IfDb.AddCompany("Acme")
            ' @p1 fills both turnover and opportunity, so three values cover four columns.
            Sql(path, "INSERT INTO project (name, turnover, opportunity, completed) VALUES (@p0, @p1, @p1, @p2)", "Alpha", 0, False)
            Dim view As frmTrackView = OpenTrackview(app)
            Assert.True(view.Visible)
            ' The caption names the current company, here the only one added.
            Assert.Equal("Trackview - Acme", view.Text)
            Assert.Empty(Titles(view))

            NewNote(view, "Call back")
            NewNote(view, "Send offer")
            ' GetTempFileName creates an empty file, so the dialog has an existing file to accept.
            ' Its path becomes the tracked item's title.
            Dim file As String = IO.Path.GetTempFileName()
            view.ofdTrackFile.FileName = file
            ' Presetting ofdTrackFile.FileName opens the dialog on that file, so the reply only
            ' has to press Open.
            Answering(Sub() view.mniNewFile.PerformClick(), Press("Open"))
            Assert.Equal({file, "Call back", "Send offer"}, Titles(view))

            ' Type buttons: only the files.
            Press(view, view.tbbDocs)
            Assert.Equal({file}, Titles(view))
            ' Pressing the toggle again clears the type filter before the next step.
            Press(view, view.tbbDocs)

            ' Assign a note to Alpha, then filter by it.
            view.lstProjects.SelectedItem = "Alpha"
            SelectOnly(view, "Send offer")
            ' mniAssign gives the selected row the project chosen in lstProjects.
            view.mniAssign.PerformClick()
            ' With the projects toggle pushed, only rows of the selected project are listed.
            ' Column 2 holds the project name.
            Press(view, view.tbbProjects)
            Assert.Equal({"Send offer"}, Titles(view))
            Assert.Equal("Alpha", view.lvwTracks.Items(0).SubItems(2).Text)
            ' Releasing the toggle lists every item again for the delete step.
            Press(view, view.tbbProjects)

            ' Delete asks first.
            SelectOnly(view, "Call back")
            ' Answering yields the texts of the dialogs shown. Reply(DialogResult.Yes) confirms
            ' the deletion, so the row leaves both the list and the notitie table.
            Assert.Equal({"Are you sure you want to delete the tracking data for this item?"},
                         Answering(Sub() view.mniDelete.PerformClick(), Reply(DialogResult.Yes)))
            Assert.Equal({file, "Send offer"}, Titles(view))
            ' COUNT(*) comes back as a Long, hence 0L.
            Assert.Equal(0L, Sql(path, "SELECT COUNT(*) FROM notitie WHERE note_text = @p0", "Call back"))
        Finally
            ' Quitting in Finally closes Outlook even when an assertion fails, so later tests
            ' start from a fresh instance.
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub TrackviewOpensItemsAndStartsNewOnesTrackedForTheCompany()
        Dim path As String = Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Dim compId As Integer = Addin.IfDb.AddCompany("Acme")
            Sql(path, "INSERT INTO project (name, turnover, opportunity, completed) VALUES (@p0, @p1, @p1, @p2)", "Alpha", 0, False)
            Dim mail As OL.MailItem = CType(app.CreateItem(OL.OlItemType.olMailItem), OL.MailItem)
            mail.Subject = "Offer"
            mail.Save()
            ' Moving the saved mail into the public mail folder produces the copy whose EntryID
            ' the email row stores. mniOpen must find the mail by that id.
            Dim copy As OL.MailItem = CType(mail.Move(app.Session.GetFolderFromID(OutlookAddin.OlPublicMailFolder.EntryId, OutlookAddin.OlPublicMailFolder.StoreId)), OL.MailItem)
            Sql(path, "INSERT INTO email (comp_id, proj_id, subject, mail_date, entryid, orig_entryid, sender, recipient, incoming) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)", compId, 0, "Offer", Now, copy.EntryID, "", "Bob", "Me", True)
            ' A note by another creator. Opening it gives a form titled "View Note", whereas the
            ' note made in this test gives "Track Note".
            Sql(path, "INSERT INTO notitie (comp_id, creator, note_text, note_date) VALUES (@p0, @p1, @p2, @p3)", compId, "Someone Else", "Their note", Today)
            ' The trailing "/" is trimmed so the stored location matches exactly what xdg-open is
            ' later handed.
            Dim folder As String = IO.Path.GetTempPath().TrimEnd("/"c)
            ' @p4 fills both title and location, so each document's path is also its listed title.
            ' SelectOnly finds these rows by path.
            Dim document As String = "INSERT INTO document (comp_id, proj_id, author, contact, title, location, doc_date, type) VALUES (@p0, @p1, @p2, @p3, @p4, @p4, @p5, @p6)"
            Sql(path, document, compId, 0, "Me", "", folder, Now, "folder")
            ' A location that does not exist, which leads to the "File not found" message.
            Sql(path, document, compId, 0, "Me", "", "/no/such.doc", Now, "file")
            Dim view As frmTrackView = OpenTrackview(app)
            NewNote(view, "My note")
            ' The fake xdg-open, first on PATH, records what the add-in passes when it opens a
            ' folder or a templates location.
            Dim opener As String = FakeProgram("xdg-open")

            SelectOnly(view, "Offer")
            view.mniOpen.PerformClick()
            ' Opening the mail shows it in an inspector. Closing with olDiscard leaves the item
            ' unchanged.
            Assert.Equal("Offer", CType(app.ActiveInspector().CurrentItem, OL.MailItem).Subject)
            app.ActiveInspector().Close(OL.OlInspectorClose.olDiscard)
            SelectOnly(view, "My note")
            ' Without a reply, Answering returns one text here: the caption of the note form that
            ' opened.
            Assert.Equal({"Track Note"}, Answering(Sub() view.mniOpen.PerformClick()))
            SelectOnly(view, "Their note")
            Assert.Equal({"View Note"}, Answering(Sub() view.mniOpen.PerformClick()))
            SelectOnly(view, "/no/such.doc")
            ' The message puts the path after two line breaks.
            Assert.Equal({"File not found" & vbNewLine & vbNewLine & "/no/such.doc"}, Answering(Sub() view.mniOpen.PerformClick()))
            SelectOnly(view, folder)
            view.mniOpen.PerformClick()
            ' The folder row is handed to xdg-open with its path as the only argument.
            Assert.Equal(folder, ArgsOf(opener))

            ' New items carry "project-company" in Mileage, which tracks them when saved or sent.
            view.lstProjects.SelectedItem = "Alpha"
            ' proj_id is read back because the Mileage value is built from it.
            Dim alpha As Integer = CInt(Sql(path, "SELECT proj_id FROM project WHERE name = @p0", "Alpha"))
            ' Each command opens an inspector for a new item whose Mileage is "project id-company
            ' id". For example, project 1 and company 1 give "1-1".
            For Each item As MenuItem In {view.mniNewMail, view.mniNewApp, view.mniNewTask}
                item.PerformClick()
                Dim insp As OL.Inspector = app.ActiveInspector()
                ' CType to Object makes the Mileage access late-bound, so the same line works for
                ' a mail, an appointment or a task.
                Assert.Equal(alpha & "-" & compId, CType(insp.CurrentItem, Object).Mileage)
                insp.Close(OL.OlInspectorClose.olDiscard)
            Next

            ' Templates folder: asks for one first, then shows it.
            Addin.IfTemplatesLoc = ""
            ' With no templates location set, the command shows exactly one dialog first. Only the
            ' dialog count is checked.
            Assert.Equal(1, Answering(Sub() view.mniNewDoc.PerformClick()).Count)
            Addin.IfTemplatesLoc = folder
            ' Deleting the old record makes ArgsOf wait for this run instead of returning the
            ' earlier folder argument.
            IO.File.Delete(opener)
            view.mniNewDoc.PerformClick()
            ' With the location set, the templates folder itself is handed to xdg-open.
            Assert.Equal(folder, ArgsOf(opener))

            ' The About command shows a single form with this caption.
            Assert.Equal({"About InFocus"}, Answering(Sub() view.mniAbout.PerformClick()))
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub ClickingAColumnSortsByItBothWays()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Addin.IfDb.AddCompany("Acme")
            Dim view As frmTrackView = OpenTrackview(app)
            For Each text As String In {"b", "c", "a"}
                NewNote(view, text)
            Next
            ' OnColumnClick is protected, so it is invoked by reflection with column 1, the title
            ' column, as a header click would raise it.
            Dim click As Action = Sub() GetType(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(view.lvwTracks, {New ColumnClickEventArgs(1)})
            ' Unlike Titles, this reads rows in their displayed order, so the result shows the
            ' sort. Notes b, c and a give "abc" after the first click.
            Dim order As Func(Of String) = Function() String.Concat(view.lvwTracks.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text))
            click()
            Assert.Equal("abc", order())
            ' A second click on the same column reverses the order.
            click()
            Assert.Equal("cba", order())
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub RemovingASentMailAppointmentOrTaskRefreshesAnOpenTrackview()
        Dim path As String = Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Dim compId As Integer = Addin.IfDb.AddCompany("Acme")
            Dim view As frmTrackView = OpenTrackview(app)
            ' One item type for each default folder the add-in watches in this test.
            Dim kinds As New Dictionary(Of OL.OlDefaultFolders, OL.OlItemType) From {
                {OL.OlDefaultFolders.olFolderSentMail, OL.OlItemType.olMailItem},
                {OL.OlDefaultFolders.olFolderCalendar, OL.OlItemType.olAppointmentItem},
                {OL.OlDefaultFolders.olFolderTasks, OL.OlItemType.olTaskItem}}
            For Each kind In kinds
                ' Items.Add creates an item of the given type in that folder. Holding it as Object
                ' lets Save and Delete work late-bound on all three types.
                Dim item As Object = app.Session.GetDefaultFolder(kind.Key).Items.Add(kind.Value)
                item.Save()
                ' The note goes straight into the database without touching the view, so its title
                ' stays absent until something refreshes the list. The folder's enum name serves
                ' as a unique title.
                Sql(path, "INSERT INTO notitie (comp_id, creator, note_text, note_date) VALUES (@p0, @p1, @p2, @p3)", compId, "Me", kind.Key.ToString(), Today)
                Assert.DoesNotContain(kind.Key.ToString(), Titles(view))
                ' Deleting the item from its Outlook folder must refresh the open Trackview, which
                ' then picks up the note inserted above.
                item.Delete()
                Assert.Contains(kind.Key.ToString(), Titles(view))
            Next
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub HelpOpensTheHelpFileInTheViewerMonoNames()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            ' MONO_HELP_VIEWER is set to the fake viewer's full path.
            Dim viewer As String = FakeProgram("viewer", "MONO_HELP_VIEWER")
            ' The path is built by plain concatenation, so IfDir must end with a separator. The
            ' File.Exists check confirms the file is really there.
            Dim chm As String = Addin.IfDir & "InFocus3.chm"
            Assert.True(IO.File.Exists(chm))
            ' The sixth control of the InFocus bar is the help button.
            CType(InFocusBar(app).Controls(6), Office.CommandBarButton).Execute()
            Assert.Equal(chm, ArgsOf(viewer))
            ' Removing the record makes the second ArgsOf wait for the Trackview's own help call.
            IO.File.Delete(viewer)
            Addin.IfDb.AddCompany("Acme")
            OpenTrackview(app).mniHelp.PerformClick()
            Assert.Equal(chm, ArgsOf(viewer))
        Finally
            ' The variable is cleared even on failure, so later tests do not start the fake
            ' viewer.
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Nothing)
            QuitOutlook(app)
        End Try
    End Sub

    ''' <summary>Presses Track on the InFocus bar of the open item's window and closes the window.</summary>
    Private Shared Sub TrackAndClose(ByVal app As OL.Application)
        ' The item window has its own InFocus bar, whose first control is Track.
        CType(app.ActiveInspector().CommandBars.Item("InFocus").Controls(1), Office.CommandBarButton).Execute()
        ' olSave writes the item as the window closes. Together with the Mileage tag, this is when
        ' the add-in tracks it.
        app.ActiveInspector().Close(OL.OlInspectorClose.olSave)
    End Sub

    <Fact>
    Public Sub TheRowOfAnAppointmentDeletedInOutlookOpensThePublicCopyOrSaysItIsGone()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Addin.IfDb.AddCompany("Acme")
            Dim view As frmTrackView = OpenTrackview(app)
            view.mniNewApp.PerformClick()
            Dim appt As OL.AppointmentItem = CType(app.ActiveInspector().CurrentItem, OL.AppointmentItem)
            appt.Subject = "Visit"
            TrackAndClose(app)
            ' Removing the appointment from the calendar leaves only the copy the add-in made when
            ' tracking.
            appt.Delete()
            SelectOnly(view, "Visit")
            ' Opening the row first shows a message with the caption InFocus, then the copy's
            ' inspector.
            Assert.Equal({"InFocus"}, Answering(Sub() view.mniOpen.PerformClick())) ' the public copy warns that it is one
            Dim copy As OL.AppointmentItem = CType(app.ActiveInspector().CurrentItem, OL.AppointmentItem)
            Assert.Equal("Visit (copy)", copy.Subject) ' the public copy
            app.ActiveInspector().Close(OL.OlInspectorClose.olDiscard)
            copy.Delete()
            ' With the copy deleted as well, opening the row only reports that the item is gone.
            Assert.Equal({"Item has been deleted"}, Answering(Sub() view.mniOpen.PerformClick()))
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub ANoteMadeInACompanysTrackviewIsThatCompanysWhateverTheToolbarListShows()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Addin.IfDb.AddCompany("Acme")
            ' Text typed into the bar's company combo, not a company that has been stored.
            OutlookAddin.IfCmbBarCompany.Text = "Bolt" ' a contact's company not yet in the database
            Dim view As frmTrackView = OpenTrackview(app)
            Assert.Equal("Acme", OutlookAddin.IfCmbBarCompany.Text) ' adding Bolt filled the list anew
            ' The note must appear in this Trackview's list whatever name the bar's combo now
            ' shows.
            NewNote(view, "Call Bolt")
            Assert.Equal({"Call Bolt"}, Titles(view))
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub AMailTrackedWithoutAProjectIsListedUnderNone()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Addin.IfDb.AddCompany("Acme")
            Dim view As frmTrackView = OpenTrackview(app)
            view.mniNewMail.PerformClick()
            Dim mail As OL.MailItem = CType(app.ActiveInspector().CurrentItem, OL.MailItem)
            mail.Subject = "Hello"
            mail.To = "ann@acme.example"
            TrackAndClose(app)
            view.lstProjects.SelectedItem = "<none>"
            Press(view, view.tbbProjects)
            Assert.Equal({"Hello"}, Titles(view))
        Finally
            QuitOutlook(app)
        End Try
    End Sub
End Class
