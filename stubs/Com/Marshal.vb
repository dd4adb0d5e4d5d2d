' Stand-in for the COM parts of System.Runtime.InteropServices.Marshal that InFocus3 calls, compiled into it on a
' non-Windows build: GetActiveObject asks the stand-in running object table; the Office stand-ins are plain .NET
' objects, so ReleaseComObject refuses them as the runtime does for any object that is not a COM object.
Namespace Global.System.Runtime.InteropServices
    Friend NotInheritable Class Marshal
        Public Shared Function GetActiveObject(ByVal progID As String) As Object
            Return StandIn.RunningObjects.GetActiveObject(progID)
        End Function
        Public Shared Function ReleaseComObject(ByVal o As Object) As Integer
            Throw New ArgumentException("The object's type must be __ComObject or derived from __ComObject.", "o")
        End Function
    End Class
End Namespace
