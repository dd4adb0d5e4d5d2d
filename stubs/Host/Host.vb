' Stand-in for the Office host programs (Outlook, Word, Excel) as far as COM add-ins see them:
' `OfficeHost.exe outlook` starts the application, finds the add-in registered under its ProgId
' (HKEY_CLASSES_ROOT\<ProgId>\CLSID, then CLSID\{guid}\InprocServer32 CodeBase and Class), loads it, creates it as
' COM does for a .NET class, calls OnConnection and OnStartupComplete, shows the main window and runs; when that window closes it
' calls OnBeginShutdown and OnDisconnection. `OfficeHost.exe word|excel [--with-outlook] [files]` does the same for
' Word or Excel; --with-outlook also starts Outlook in the same process, beside it.
Imports Microsoft.Win32
Imports Extensibility

Namespace StandIn
    Module Host
        Private Const AddinProgId As String = "InFocus3.Addin"

        ''' <summary>An application running in this process, its main window and the add-in connected to it.</summary>
        Private Class Hosted
            Public App As Object
            Public Window As Form
            Public Addin As IDTExtensibility2
        End Class

        <STAThread()>
        Function Main(ByVal args() As String) As Integer
            Application.EnableVisualStyles()
            Dim mode As String = If(args.Length > 0, args(0).ToLowerInvariant(), "")
            Dim apps As New List(Of Hosted)
            If mode = "outlook" OrElse args.Contains("--with-outlook") Then
                Dim outlook As New Global.Microsoft.Office.Interop.Outlook.Application()
                apps.Add(New Hosted With {.App = outlook, .Window = ExplorerWindow.Open(outlook)})
            End If
            Select Case mode
                Case "outlook"
                Case "word", "excel"
                    Dim app As Object = CreateApplication(mode)
                    apps.Add(New Hosted With {.App = app, .Window = CreateMainWindow(app)})
                Case Else
                    Console.Error.WriteLine("usage: OfficeHost.exe outlook|word|excel [--with-outlook] [files]")
                    Return 2
            End Select
            ' The add-in runs in the application started; an Outlook started beside it stands for the Outlook that
            ' runs as a program of its own.
            Dim front As Hosted = apps.Last()
            front.Addin = Connect(front.App)
            If mode <> "outlook" Then OpenFiles(front.App, args.Skip(1).Where(Function(a) Not a.StartsWith("--")))
            For Each h As Hosted In apps
                If h IsNot front Then h.Window.Show()
            Next
            Application.Run(front.Window)
            For Each h As Hosted In apps
                If h IsNot front AndAlso Not h.Window.IsDisposed Then h.Window.Close()
            Next
            For Each h As Hosted In apps
                Disconnect(h.Addin)
            Next
            Return 0
        End Function

        ''' <summary>Loads the registered add-in into the application as Office does at startup; Nothing when it is
        ''' not registered or fails (Office then runs without it).</summary>
        Private Function Connect(ByVal app As Object) As IDTExtensibility2
            Try
                Dim clsid As String = CStr(Registry.ClassesRoot.OpenSubKey(AddinProgId & "\CLSID").GetValue(""))
                Dim server As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & clsid & "\InprocServer32")
                ' COM's activation of a .NET class (mscoree): the assembly from CodeBase, an instance of Class. (Mono's
                ' CreateObject cannot do it: Type.GetTypeFromProgID throws "Unmanaged activation is not supported".)
                Dim codeBase As String = CStr(server.GetValue("CodeBase"))
                ' The add-in's own dependencies are taken from beside it, whatever version it asks for.
                AddHandler AppDomain.CurrentDomain.AssemblyResolve,
                    Function(sender, e)
                        Dim dependency As String = IO.Path.Combine(IO.Path.GetDirectoryName(codeBase), New Reflection.AssemblyName(e.Name).Name & ".dll")
                        Return If(IO.File.Exists(dependency), Reflection.Assembly.LoadFrom(dependency), Nothing)
                    End Function
                Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(codeBase)
                Dim addin As Object = Activator.CreateInstance(asm.GetType(CStr(server.GetValue("Class")), True))
                Dim entry As New Office.COMAddIn(AddinProgId, addin)
                app.COMAddIns.Add(entry)
                Dim ext As IDTExtensibility2 = CType(addin, IDTExtensibility2)
                Dim custom As Array = New Object() {}
                ext.OnConnection(app, ext_ConnectMode.ext_cm_Startup, entry, custom)
                ext.OnStartupComplete(custom)
                Return ext
            Catch ex As Exception
                Console.Error.WriteLine("The add-in " & AddinProgId & " could not be loaded: " & ex.ToString())
                Return Nothing
            End Try
        End Function

        Private Sub Disconnect(ByVal ext As IDTExtensibility2)
            If ext Is Nothing Then Return
            Dim custom As Array = New Object() {}
            ext.OnBeginShutdown(custom)
            ext.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
        End Sub
    End Module
End Namespace
