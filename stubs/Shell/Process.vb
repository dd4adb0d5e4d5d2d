' Stand-in for Windows' shell opening a document, folder or web address through Process.Start (frmTrackView opens
' tracked files and folders with it, frmAbout its links). Mono 6.8 here finds xdg-open for this but never starts it,
' so a path or address is handed to xdg-open directly; anything else starts as the program it names. Compiled into
' InFocus3, this InFocus3.Process is what the project's code binds before System.Diagnostics.Process.
Friend NotInheritable Class Process
    Public Shared Function Start(ByVal fileName As String) As System.Diagnostics.Process
        If IO.File.Exists(fileName) OrElse IO.Directory.Exists(fileName) OrElse fileName.Contains("://") Then
            Return System.Diagnostics.Process.Start(New ProcessStartInfo("xdg-open", """" & fileName & """") With {.UseShellExecute = False})
        End If
        Return System.Diagnostics.Process.Start(fileName)
    End Function

    Public Shared Function Start(ByVal fileName As String, ByVal arguments As String) As System.Diagnostics.Process
        Return System.Diagnostics.Process.Start(fileName, arguments)
    End Function
End Class
