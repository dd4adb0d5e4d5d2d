' Stand-in for System.Runtime.InteropServices.RegistrationServices (COM registration of a .NET assembly), compiled
' into Config on a non-Windows build. It records each ProgId of the assembly as COM does, under
' HKEY_CLASSES_ROOT\<ProgId>\CLSID and HKEY_CLASSES_ROOT\CLSID\{guid}\InprocServer32 (Class, Assembly, CodeBase),
' which is where the Office host stand-in (stubs/Host) looks for the add-in; unregistering removes it.
Imports Microsoft.Win32

Namespace Global.System.Runtime.InteropServices
    Friend Class RegistrationServices
        Public Function RegisterAssembly(ByVal assembly As Reflection.Assembly, ByVal flags As AssemblyRegistrationFlags) As Boolean
            Dim registered As Boolean = False
            For Each t As Type In ProgIdTypes(assembly)
                Dim clsid As String = t.GUID.ToString("B").ToUpper()
                Using progId As RegistryKey = Registry.ClassesRoot.CreateSubKey(ProgIdOf(t) & "\CLSID")
                    progId.SetValue("", clsid)
                End Using
                Using server As RegistryKey = Registry.ClassesRoot.CreateSubKey("CLSID\" & clsid & "\InprocServer32")
                    server.SetValue("Class", t.FullName)
                    server.SetValue("Assembly", assembly.FullName)
                    If (flags And AssemblyRegistrationFlags.SetCodeBase) <> 0 Then server.SetValue("CodeBase", assembly.Location)
                End Using
                registered = True
            Next
            Return registered
        End Function

        Public Function UnregisterAssembly(ByVal assembly As Reflection.Assembly) As Boolean
            Dim removed As Boolean = False
            For Each t As Type In ProgIdTypes(assembly)
                Registry.ClassesRoot.DeleteSubKeyTree(ProgIdOf(t), False)
                Registry.ClassesRoot.DeleteSubKeyTree("CLSID\" & t.GUID.ToString("B").ToUpper(), False)
                removed = True
            Next
            Return removed
        End Function

        Private Shared Function ProgIdTypes(ByVal assembly As Reflection.Assembly) As IEnumerable(Of Type)
            Return assembly.GetExportedTypes().Where(Function(t) t.IsClass AndAlso ProgIdOf(t) IsNot Nothing)
        End Function

        Private Shared Function ProgIdOf(ByVal t As Type) As String
            Dim attr As ProgIdAttribute = CType(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
            Return If(attr Is Nothing, Nothing, attr.Value)
        End Function
    End Class
End Namespace
