' Stand-in for the Windows installer of InFocus: puts InFocus3.dll, Config.exe and the files beside
' them into the install directory, creates the empty default database track2000.mdb there from
' track2000.sql, and writes Directory, Version, Templates and the warnings (ShowPublicWarning,
' ShowWordWarning: on) in HKLM\Software\Dynamic Solutions\InFocus (Mono's registry here).
' Run: mono Installer.exe <installDir>
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Win32

Module Installer

    Function Main(ByVal args() As String) As Integer
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: mono Installer.exe <installDir>")
            Return 1
        End If
        Dim here As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & Path.DirectorySeparatorChar
        Dim dir As String = Path.GetFullPath(args(0))
        If Not dir.EndsWith(Path.DirectorySeparatorChar) Then dir &= Path.DirectorySeparatorChar
        Directory.CreateDirectory(dir)

        ' The program files: InFocus3.dll, Config.exe and the dll, config, .so and .chm files beside them.
        For Each f As String In Directory.GetFiles(here)
            Dim name As String = Path.GetFileName(f)
            Dim ext As String = Path.GetExtension(f).ToLowerInvariant()
            If name.StartsWith("Installer.") Then Continue For
            If name = "Config.exe" OrElse ext = ".dll" OrElse ext = ".config" OrElse ext = ".so" OrElse ext = ".chm" Then
                File.Copy(f, dir & name, True)
            End If
        Next

        ' The empty default database: a new file, then the tables through the Jet stand-in.
        Dim db As String = dir & "track2000.mdb"
        If File.Exists(db) Then File.Delete(db)
        File.Create(db).Close()
        Dim conn As New OleDbConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Data Source=""" & db & """")
        conn.Open()
        Dim cmd As New OleDbCommand(File.ReadAllText(here & "track2000.sql"), conn)
        cmd.ExecuteNonQuery()
        conn.Close()

        Dim templates As String = dir & "templates"
        Directory.CreateDirectory(templates)

        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Dynamic Solutions\InFocus")
        key.SetValue("Directory", dir)
        key.SetValue("Version", "3.0")
        key.SetValue("Templates", templates)
        key.SetValue("ShowPublicWarning", "1")
        key.SetValue("ShowWordWarning", "1")
        key.Close()

        Console.WriteLine("InFocus installed in " & dir)
        Return 0
    End Function

End Module
