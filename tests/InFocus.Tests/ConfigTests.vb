Imports Microsoft.Win32
Imports OL = Microsoft.Office.Interop.Outlook

' Config.exe: server setup (C1), client setup (C2) and the add-in's registration (C3), through its own forms and start.
Public Class ConfigTests
    ''' <summary>
    ''' Machine and User read this same subkey path, one under HKLM and one under HKCU. If the key
    ''' is missing, OpenSubKey gives Nothing and the GetValue call throws, so an absent setup fails
    ''' the test instead of comparing against an empty value.
    ''' </summary>
    Private Shared ReadOnly MachineKey As String = "Software\Dynamic Solutions\InFocus"

    Private Shared Function Machine(ByVal name As String) As String
        Return CStr(Registry.LocalMachine.OpenSubKey(MachineKey).GetValue(name))
    End Function

    Private Shared Function User(ByVal name As String) As String
        Return CStr(Registry.CurrentUser.OpenSubKey(MachineKey).GetValue(name))
    End Function

    ''' <summary>
    ''' Reads every setupdata row as "folder|storeid|entryid", with a null entryid written as an
    ''' empty string. The rows are ordered by folder, so two reads of an unchanged table give equal
    ''' lists; the second server run relies on this.
    ''' </summary>
    Private Shared Function SetupRows(ByVal path As String) As List(Of String)
        Dim db As InFocus3.Database = InFocus3.Database.Open(path)
        Dim rows As New List(Of String)
        Dim r = db.Query("SELECT folder, storeid, entryid FROM setupdata ORDER BY folder")
        While r.Read()
            rows.Add(r.GetString(0) & "|" & r.GetString(1) & "|" & If(r.IsDBNull(2), "", r.GetString(2)))
        End While
        r.Close()
        db.Close()
        Return rows
    End Function

    ''' <summary>
    ''' The GUID in "N" format (32 hex digits, no hyphens) gives each call its own empty folder, so
    ''' runs and tests never share a database location.
    ''' </summary>
    Private Shared Function NewDir() As String
        Return IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
    End Function

    <Fact>
    Public Sub ServerSetupCreatesTheFoldersAndTheDatabaseThenReusesThem()
        Dim installDir As String = Install()
        Dim dbDir As String = NewDir()
        ' A freshly named folder under the Inbox starts with no subfolders, so the later count of
        ' its subfolders counts only what setup created there.
        Dim parent As OL.MAPIFolder = New OL.Application().GetNamespace("MAPI").GetDefaultFolder(OL.OlDefaultFolders.olFolderInbox).Folders.Add("Setup " & Guid.NewGuid().ToString("N"))
        ' A first run into an empty folder and an empty directory must raise no message at all.
        Assert.Empty(ServerSetup(parent.Name, "Contacts", dbDir))

        Dim tracking As OL.MAPIFolder = parent.Folders.Item("InFocus")
        Dim mail As OL.MAPIFolder = tracking.Folders.Item("InFocus Mail")
        Assert.Equal(OL.OlItemType.olAppointmentItem, tracking.Folders.Item("InFocus Calendar").DefaultItemType)
        Assert.Equal(OL.OlItemType.olTaskItem, tracking.Folders.Item("InFocus Tasks").DefaultItemType)
        Assert.Equal(mail.EntryID, Machine("PublicMail"))
        Assert.Equal(mail.EntryID, User("PublicMail"))
        ' The stored path is compared after turning backslashes into slashes, so it matches the
        ' Path.Combine result on a system that separates with "/".
        Assert.Equal(IO.Path.Combine(dbDir, "track2000.mdb"), Machine("Database").Replace("\", "/"))
        ' Install's result is joined to file names with plain concatenation, so it ends in a
        ' separator.
        Assert.False(IO.File.Exists(installDir & "track2000.mdb")) ' moved, not copied
        Dim rows As List(Of String) = SetupRows(IO.Path.Combine(dbDir, "track2000.mdb"))
        ' Among the five rows is one for the mail folder, holding that folder's store ID and entry
        ' ID.
        Assert.Equal(5, rows.Count)
        Assert.Contains("ifmail|" & mail.StoreID & "|" & mail.EntryID, rows)
        ' The notes row keeps an encoded date in its storeid column, and it must decode to the day
        ' setup ran.
        Dim notes As String = rows.Single(Function(r) r.StartsWith("notes|")).Split("|"c)(1)
        Assert.Equal(Today, InFocus3.Encryption.DecodeDate(notes))

        ' A second run finds both and is told to use them: the same folders, the rows updated in place.
        Install()
        ' The two Yes replies answer the prompts in the order they appear: first the existing
        ' InFocus folder, then the existing database.
        Dim seen As List(Of String) = ServerSetup(parent.Name, "Contacts", dbDir, Reply(DialogResult.Yes), Reply(DialogResult.Yes))
        Assert.Equal(2, seen.Count)
        Assert.StartsWith("There is already a folder named InFocus here.", seen(0))
        Assert.StartsWith("There is already an InFocus database at this location", seen(1))
        Assert.Equal(1, parent.Folders.Count)
        ' The rows match the first run exactly, entry IDs included, so the rows were updated in
        ' place, not added again.
        Assert.Equal(rows, SetupRows(IO.Path.Combine(dbDir, "track2000.mdb")))
    End Sub

    <Fact>
    Public Sub ServerSetupChecksItsFields()
        Install()
        ' With no database directory, that is the only message, raised before anything else is
        ' checked.
        Assert.Equal({"Please specify a database directory."}, ServerSetup("Personal Folders", "Contacts", ""))
        OpenConfigSettings()
        Dim form As New Global.Config.frmConfigServer()
        form.Show()
        ' The folder picker opens first, so the refusal message is the second thing seen, and the
        ' contacts box stays empty afterwards.
        Dim seen As List(Of String) = Answering(Sub() form.cmdBrowseContacts.PerformClick(), PickFolder("Inbox"), Reply(DialogResult.OK))
        Assert.Equal("The folder you have selected is not a contacts folder. Please select a valid contacts folder.", seen(1))
        Assert.Equal("", form.txtContactsFolder.Text)
        form.txtDatabaseLoc.Text = NewDir()
        ' A database directory alone is not enough: OK without an Outlook folder gives this one
        ' message.
        Assert.Equal({"Please specify an Outlook folder."}, Answering(Sub() form.cmdOk.PerformClick(), Reply(DialogResult.OK)))

        ' A cancelled picker and a refused folder keep the folders picked before.
        Dim parent As OL.MAPIFolder = New OL.Application().GetNamespace("MAPI").GetDefaultFolder(OL.OlDefaultFolders.olFolderInbox).Folders.Add("Setup " & Guid.NewGuid().ToString("N"))
        ' These steps run in order: pick the new folder, cancel a second picker with no reply,
        ' pick Contacts, then offer Inbox for contacts, which is refused. The earlier picks must
        ' survive both the cancel and the refusal.
        Answering(Sub() form.cmdBrowseOutlook.PerformClick(), PickFolder(parent.Name))
        Answering(Sub() form.cmdBrowseOutlook.PerformClick())
        Answering(Sub() form.cmdBrowseContacts.PerformClick(), PickFolder("Contacts"))
        Answering(Sub() form.cmdBrowseContacts.PerformClick(), PickFolder("Inbox"), Reply(DialogResult.OK))
        ' Once both folders and the directory are set, OK shows nothing. The new folder then holds
        ' a single subfolder, the one setup made, and the machine key stores the default Contacts
        ' folder.
        Assert.Empty(Answering(Sub() form.cmdOk.PerformClick()))
        Assert.Equal(1, parent.Folders.Count)
        Assert.Equal(New OL.Application().GetNamespace("MAPI").GetDefaultFolder(OL.OlDefaultFolders.olFolderContacts).EntryID, Machine("Contacts"))
    End Sub

    ''' <summary>
    ''' Fills in the database path and presses OK, with one OK reply for the message that follows.
    ''' It closes the form if OK did not, so no window is left open for the next test, and it
    ''' returns what was seen.
    ''' </summary>
    Private Shared Function ClientSetup(ByVal path As String) As List(Of String)
        OpenConfigSettings()
        Dim form As New Global.Config.frmConfigClient()
        form.Show()
        form.txtDatabaseLoc.Text = path
        Dim seen As List(Of String) = Answering(Sub() form.cmdOk.PerformClick(), Reply(DialogResult.OK))
        If Not form.IsDisposed Then form.Close()
        Return seen
    End Function

    <Fact>
    Public Sub ClientSetupStoresTheDatabaseAndTheFoldersOfItsSetupRows()
        Install()
        Dim dbDir As String = NewDir()
        ' The single No answers the first prompt this server run shows.
        ServerSetup("Personal Folders", "Contacts", dbDir, Reply(DialogResult.No))
        Dim path As String = IO.Path.Combine(dbDir, "track2000.mdb")
        ' Removing the whole user key makes the client setup write every user value itself. The
        ' False argument stops the call from throwing when the key is already gone.
        Registry.CurrentUser.DeleteSubKeyTree(MachineKey, False)
        Assert.Equal({"InFocus has been configured and is now ready for use!"}, ClientSetup(path))
        Assert.Equal(path, User("Database"))
        ' Each folder's entry ID and its store ID must reach the user key with the same values the
        ' server setup put in the machine key.
        For Each name As String In {"Contacts", "ContactsStore", "PublicMail", "PublicMailStore", "PublicCalendar", "PublicCalendarStore", "PublicTask", "PublicTaskStore"}
            Assert.Equal(Machine(name), User(name))
        Next
    End Sub

    <Fact>
    Public Sub ClientSetupChecksTheDatabase()
        Dim installDir As String = Install()
        OpenConfigSettings()
        Dim form As New Global.Config.frmConfigClient()
        form.Show()
        ' OK stays disabled while no database file is named.
        form.txtDatabaseLoc.Text = ""
        ' OK stays disabled for an empty path, and also for a path to a file that does not exist.
        Assert.False(form.cmdOk.Enabled)
        form.txtDatabaseLoc.Text = installDir & "missing.mdb"
        Assert.False(form.cmdOk.Enabled)
        form.Close()
        ' The install folder still holds its own track2000.mdb, and the expected message shows
        ' that this file has no setupdata table.
        Assert.Equal({"Invalid database. Could not find setupdata table."}, ClientSetup(installDir & "track2000.mdb"))
    End Sub

    <Fact>
    Public Sub InstallRegistersTheAddinAndEveryRunUnregistersIt()
        Dim installDir As String = Install()
        Dim config As String = installDir & "Config.exe"
        ' Config.exe runs under mono with "install client". The test polls every 200 ms, up to 60
        ' seconds, for the add-in's CLSID to appear, then kills the process instead of waiting for
        ' it to exit.
        Using run As Process = Process.Start(New ProcessStartInfo("mono", """" & config & """ install client") With {.UseShellExecute = False})
            Dim waited As Integer = 0
            ' The ?. operator gives Nothing while the key is missing, so the loop keeps waiting
            ' instead of throwing.
            Do While Registry.ClassesRoot.OpenSubKey("InFocus3.Addin\CLSID")?.GetValue("") Is Nothing AndAlso waited < 60000
                Threading.Thread.Sleep(200)
                waited += 200
            Loop
            run.Kill()
        End Using
        Dim clsid As String = CStr(Registry.ClassesRoot.OpenSubKey("InFocus3.Addin\CLSID").GetValue(""))
        Dim server As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & clsid & "\InprocServer32")
        Assert.Equal("InFocus3.Addin", server.GetValue("Class"))
        ' The CodeBase must point at InFocus3.dll in the install folder. Slashes are normalised
        ' first, as for the database path.
        Assert.Equal(installDir & "InFocus3.dll", CStr(server.GetValue("CodeBase")).Replace("\", "/"))
        ' A run with no arguments must exit by itself with code 0 within 60 seconds. Afterwards
        ' the InFocus3.Addin key must be gone, so this run unregisters the add-in.
        Using run As Process = Process.Start(New ProcessStartInfo("mono", """" & config & """") With {.UseShellExecute = False}) ' no arguments
            Assert.True(run.WaitForExit(60000))
            Assert.Equal(0, run.ExitCode)
        End Using
        Assert.Null(Registry.ClassesRoot.OpenSubKey("InFocus3.Addin"))
    End Sub
End Class
