Imports System.Reflection
Imports OL = Microsoft.Office.Interop.Outlook
Imports InFocus3

' The Trackview (O3) from the InFocus bar, help (O6) and the Trackview refreshing when tracked items go (O13).
Public Class TrackviewTests
    ''' <summary>Presses a button of the Trackview's toolbar.</summary>
    Private Shared Sub Press(ByVal view As frmTrackView, ByVal button As ToolBarButton)
        If button.Style = ToolBarButtonStyle.ToggleButton Then button.Pushed = Not button.Pushed
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(view.tlbTrackView, {New ToolBarButtonClickEventArgs(button)})
    End Sub

    ''' <summary>The titles listed, in ordinal order.</summary>
    Private Shared Function Titles(ByVal view As frmTrackView) As String()
        Return view.lvwTracks.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).OrderBy(Function(t) t, StringComparer.Ordinal).ToArray()
    End Function

    Private Shared Sub SelectOnly(ByVal view As frmTrackView, ByVal title As String)
        For Each i As ListViewItem In view.lvwTracks.Items
            i.Selected = (i.SubItems(1).Text = title)
        Next
    End Sub

    ''' <summary>A reply that presses the dialog's button with this text (as in Mono's file dialog).</summary>
    Private Shared Function Press(ByVal text As String) As Action(Of Form)
        Return Sub(f)
                   ' Mono's file view makes its icons on another thread that the Open button waits for.
                   Dim until As Date = Now.AddSeconds(1)
                   While Now < until
                       Application.DoEvents()
                   End While
                   Find(Of Button)(f, Function(b) b.Text = text).PerformClick()
               End Sub
    End Function

    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal match As Func(Of T, Boolean)) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso match(CType(c, T)) Then Return CType(c, T)
            Dim inner As T = Find(c, match)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>Writes the note through the Trackview's New Note form.</summary>
    Private Shared Sub NewNote(ByVal view As frmTrackView, ByVal text As String)
        Answering(Sub() view.mniNewNote.PerformClick(),
                  Sub(f)
                      Dim note As frmNoteTrackForm = CType(f, frmNoteTrackForm)
                      note.txtText.Text = text
                      note.cmdOk.PerformClick()
                  End Sub)
    End Sub

    Private Shared Function OpenTrackview(ByVal app As OL.Application) As frmTrackView
        CType(InFocusBar(app).Controls(1), Office.CommandBarButton).Execute()
        Return OutlookAddin.trackView
    End Function

    <Fact>
    Public Sub TrackviewListsFiltersAssignsAndDeletesTheCompanysItems()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Addin.IfDb.AddCompany("Acme")
            Addin.IfDb.Execute("INSERT INTO project (name, turnover, opportunity, completed) VALUES ('Alpha', 0, 0, False)")
            Dim view As frmTrackView = OpenTrackview(app)
            Assert.True(view.Visible)
            Assert.Equal("Trackview - Acme", view.Text)
            Assert.Empty(Titles(view))

            NewNote(view, "Call back")
            NewNote(view, "Send offer")
            Dim file As String = IO.Path.GetTempFileName()
            view.ofdTrackFile.FileName = file
            Answering(Sub() view.mniNewFile.PerformClick(), Press("Open"))
            Assert.Equal({file, "Call back", "Send offer"}, Titles(view))

            ' Type buttons: only the files.
            Press(view, view.tbbDocs)
            Assert.Equal({file}, Titles(view))
            Press(view, view.tbbDocs)

            ' Assign a note to Alpha, then filter by it.
            view.lstProjects.SelectedItem = "Alpha"
            SelectOnly(view, "Send offer")
            view.mniAssign.PerformClick()
            Press(view, view.tbbProjects)
            Assert.Equal({"Send offer"}, Titles(view))
            Assert.Equal("Alpha", view.lvwTracks.Items(0).SubItems(2).Text)
            Press(view, view.tbbProjects)

            ' Delete asks first.
            SelectOnly(view, "Call back")
            Assert.Equal({"Are you sure you want to delete the tracking data for this item?"},
                         Answering(Sub() view.mniDelete.PerformClick(), Reply(DialogResult.Yes)))
            Assert.Equal({file, "Send offer"}, Titles(view))
            Assert.Equal(0, CInt(Addin.IfDb.Scalar("SELECT COUNT(*) FROM notitie WHERE note_text = 'Call back'")))
        Finally
            QuitOutlook(app)
        End Try
    End Sub
End Class
