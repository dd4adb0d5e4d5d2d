' Stand-in for the COM parts of System.Runtime.InteropServices.Marshal that InFocus3 calls, compiled into it on a
' non-Windows build: GetActiveObject asks the stand-in running object table; the other members InFocus3 calls are
' handed on to the runtime's own Marshal.
Namespace Global.System.Runtime.InteropServices
    Friend NotInheritable Class Marshal
        Private Shared ReadOnly Runtime As Type = GetType(Object).Assembly.GetType("System.Runtime.InteropServices.Marshal")

        Public Shared Function GetActiveObject(ByVal progID As String) As Object
            Return StandIn.RunningObjects.GetActiveObject(progID)
        End Function
        Public Shared Function ReleaseComObject(ByVal o As Object) As Integer
            Return CInt(Forward("ReleaseComObject", o))
        End Function
        Public Shared Function SizeOf(ByVal [structure] As Object) As Integer
            Return CInt(Forward("SizeOf", [structure]))
        End Function

        Private Shared Function Forward(ByVal name As String, ByVal argument As Object) As Object
            Try
                Return Runtime.GetMethod(name, New Type() {GetType(Object)}).Invoke(Nothing, New Object() {argument})
            Catch ex As Reflection.TargetInvocationException
                Throw ex.InnerException
            End Try
        End Function
    End Class
End Namespace
