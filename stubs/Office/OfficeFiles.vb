' Part of the Word and Excel hosts' stand-in: where they keep documents and workbooks that are saved for the first
' time (Office would ask with a Save As dialog; the stand-ins save them in a documents folder).
Namespace StandIn
    Friend NotInheritable Class OfficeFiles
        ''' <summary>The folder named by the environment variable, else ~/Documents; made when missing.</summary>
        Public Shared Function DocumentsFolder(ByVal variable As String) As String
            Dim folder As String = Environment.GetEnvironmentVariable(variable)
            If String.IsNullOrEmpty(folder) Then folder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Documents")
            IO.Directory.CreateDirectory(folder)
            Return folder
        End Function

        ''' <summary>A file name in the folder that does not exist yet: Document1.txt, else Document1 (2).txt, ...</summary>
        Public Shared Function FreePath(ByVal folder As String, ByVal name As String, ByVal extension As String) As String
            Dim path As String = IO.Path.Combine(folder, name & extension)
            Dim n As Integer = 2
            Do While IO.File.Exists(path)
                path = IO.Path.Combine(folder, name & " (" & n & ")" & extension)
                n += 1
            Loop
            Return path
        End Function
    End Class
End Namespace
