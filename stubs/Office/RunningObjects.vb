' Stand-in for COM's running object table: the Office applications running in this process register here, and
' GetActiveObject (stubs/Com/Marshal.vb) finds them by ProgId.
Namespace StandIn
    Public NotInheritable Class RunningObjects
        Private Shared ReadOnly mTable As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Shared Sub Register(ByVal progId As String, ByVal obj As Object)
            mTable(progId) = obj
        End Sub
        Public Shared Sub Revoke(ByVal progId As String, ByVal obj As Object)
            If mTable.ContainsKey(progId) AndAlso mTable(progId) Is obj Then mTable.Remove(progId)
        End Sub
        ''' <summary>Throws as COM does (MK_E_UNAVAILABLE) when nothing runs under the ProgId.</summary>
        Public Shared Function GetActiveObject(ByVal progId As String) As Object
            If Not mTable.ContainsKey(progId) Then Throw New System.Runtime.InteropServices.COMException("Operation unavailable", &H800401E3)
            Return mTable(progId)
        End Function
    End Class
End Namespace
