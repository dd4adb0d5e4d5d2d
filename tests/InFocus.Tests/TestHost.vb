Imports System.Reflection
Imports Extensibility
Imports OL = Microsoft.Office.Interop.Outlook

' Drives the programs as a person would: answers the dialogs they open, installs them, runs Config's setup forms and
' starts the add-in in the Outlook stand-in.
Friend Module TestHost
    ''' <summary>A reply that closes a dialog (a message box's button) with the given result.</summary>
    Function Reply(ByVal result As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = result
    End Function

    ''' <summary>Runs the action; each modal window that opens meanwhile gets the next reply (Cancel when none is
    ''' left). Returns the text of each window: a message box's message, another window's title.</summary>
    Function Answering(ByVal action As Action, ParamArray replies() As Action(Of Form)) As List(Of String)
        Dim seen As New List(Of String)
        Dim pending As New Queue(Of Action(Of Form))(replies)
        ' Windows already open belong to an outer call.
        Dim open As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        mDepth += 1
        Dim depth As Integer = mDepth
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    If depth <> mDepth Then Return ' an inner call answers meanwhile
                    open.RemoveWhere(Function(f) f.IsDisposed OrElse Not f.Visible AndAlso Not f.Modal)
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If f.Modal AndAlso f.Visible AndAlso open.Add(f) Then
                            Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                            seen.Add(If(field Is Nothing, f.Text, CStr(field.GetValue(f))))
                            Dim answer As Action(Of Form) = If(pending.Count > 0, pending.Dequeue(), Reply(DialogResult.Cancel))
                            f.BeginInvoke(New MethodInvoker(Sub() answer(f)))
                        End If
                    Next
                End Sub
            timer.Start()
            Try
                action()
            Finally
                mDepth -= 1
            End Try
        End Using
        Return seen
    End Function
    Private mDepth As Integer

    ''' <summary>Picks the named folder in Outlook's folder picker and presses OK.</summary>
    Function PickFolder(ByVal name As String) As Action(Of Form)
        Return Sub(f)
                   Dim tree As TreeView = f.Controls.OfType(Of TreeView)().First()
                   tree.SelectedNode = FindNode(tree.Nodes, name)
                   f.DialogResult = DialogResult.OK
               End Sub
    End Function

    Private Function FindNode(ByVal nodes As TreeNodeCollection, ByVal name As String) As TreeNode
        For Each n As TreeNode In nodes
            If n.Text = name Then Return n
            Dim found As TreeNode = FindNode(n.Nodes, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Runs the installer stand-in into a new directory, as the README does; returns the directory.</summary>
    Function Install() As String
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "infocus-" & Guid.NewGuid().ToString("N"))
        Assembly.LoadFrom(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(TestHost).Assembly.Location), "Installer.exe")).EntryPoint.Invoke(Nothing, New Object() {New String() {dir}})
        Return dir & IO.Path.DirectorySeparatorChar
    End Function

    ''' <summary>Config's settings, as its Sub Main opens them.</summary>
    Sub OpenConfigSettings()
        GetType(Global.Config.Startup).GetField("mIfKey", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, New Global.Config.RegSettings("Software\Dynamic Solutions\InFocus"))
    End Sub

    ''' <summary>Config's server setup (C1): picks the folders and the database directory and presses OK.</summary>
    Function ServerSetup(ByVal outlookFolder As String, ByVal contactsFolder As String, ByVal databaseDir As String, ParamArray replies() As Action(Of Form)) As List(Of String)
        OpenConfigSettings()
        Dim form As New Global.Config.frmConfigServer()
        form.Show()
        Answering(Sub() form.cmdBrowseOutlook.PerformClick(), PickFolder(outlookFolder))
        Answering(Sub() form.cmdBrowseContacts.PerformClick(), PickFolder(contactsFolder))
        form.txtDatabaseLoc.Text = databaseDir
        Dim seen As List(Of String) = Answering(Sub() form.cmdOk.PerformClick(), replies)
        If Not form.IsDisposed Then form.Close()
        Return seen
    End Function

    ''' <summary>Starts Outlook with the add-in as the Office host does: application, explorer, OnConnection and
    ''' OnStartupComplete. The replies answer the dialogs the start opens.</summary>
    Function StartOutlook(ParamArray replies() As Action(Of Form)) As OL.Application
        Dim app As New OL.Application()
        StandIn.ExplorerWindow.Open(app).Show()
        Dim addin As IDTExtensibility2 = New InFocus3.Addin()
        Dim custom As Array = New Object() {}
        addin.OnConnection(app, ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        Answering(Sub() addin.OnStartupComplete(custom), replies)
        Return app
    End Function
End Module

' What the tests set up: an installation configured by C1 and C2, and Outlook running with the add-in.
Friend Module Setup
    ''' <summary>Installs, runs the server setup on the mailbox and a new database directory, and the client setup
    ''' is then not needed (the server setup stores the user's settings too). Returns the database path.</summary>
    Function Configured() As String
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Dynamic Solutions\InFocus", False) ' a new user
        Install()
        Dim dbDir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        ServerSetup("Personal Folders", "Contacts", dbDir, Reply(DialogResult.Yes))
        Return IO.Path.Combine(dbDir, "track2000.mdb")
    End Function

    ''' <summary>Runs SQL of the test's own on the database with its values as parameters (@p0, @p1, ...).</summary>
    Function Sql(ByVal path As String, ByVal text As String, ParamArray values() As Object) As Object
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & path)
            conn.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(text, conn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>Moves the trial's start, as if the setup had run on that day.</summary>
    Sub SetTrialStart(ByVal path As String, ByVal day As Date)
        Sql(path, "UPDATE setupdata SET storeid = @p0 WHERE folder = @p1", InFocus3.Encryption.EncodeDate(day), "notes")
    End Sub

    ''' <summary>Ends a running Outlook as its user does, closing its windows.</summary>
    Sub QuitOutlook(ByVal app As Microsoft.Office.Interop.Outlook.Application)
        app.Quit()
        Application.DoEvents()
    End Sub

    ''' <summary>The InFocus bar the add-in put in the explorer, or Nothing.</summary>
    Function InFocusBar(ByVal app As Microsoft.Office.Interop.Outlook.Application) As Office.CommandBar
        For Each bar As Office.CommandBar In app.ActiveExplorer().CommandBars
            If bar.Name = "InFocus" Then Return bar
        Next
        Return Nothing
    End Function
End Module
