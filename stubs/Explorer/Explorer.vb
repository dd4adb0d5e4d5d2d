' Stand-in for Windows' explorer.exe as the add-in starts it: Shell("explorer.exe ""folder""") from
' ContactEdit and Trackview, to show a folder. Here the folder is opened with xdg-open; the trailing "\" that Options
' gives the templates folder is dropped, as explorer.exe does (in "...\" it would escape xdg-open's closing quote).
Module Explorer
    Sub Main(ByVal args As String())
        If args.Length = 0 Then Return
        Dim path As String = String.Join(" ", args).TrimEnd("\"c)
        Dim psi As New Diagnostics.ProcessStartInfo("xdg-open", """" & path & """")
        psi.UseShellExecute = False
        Diagnostics.Process.Start(psi)
    End Sub
End Module
