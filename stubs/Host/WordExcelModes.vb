' Part of the Office host stand-in (OfficeHost.exe): its "word" and "excel" modes. Office starts Word with an empty
' Document1 and Excel with an empty Book1 before the add-ins connect (so no add-in sees their NewDocument or
' NewWorkbook); files named on the command line open once the add-ins have started.
Namespace StandIn
    Friend Module WordExcelModes
        ''' <summary>A running Word or Excel ("word" or "excel"), registered in the running object table.</summary>
        Function CreateApplication(ByVal kind As String) As Object
            Select Case kind.ToLowerInvariant()
                Case "word"
                    Dim word As New Global.Microsoft.Office.Interop.Word.Application()
                    word.Documents.Add()
                    Return word
                Case "excel"
                    Dim excel As New Global.Microsoft.Office.Interop.Excel.Application()
                    excel.Workbooks.Add()
                    Return excel
            End Select
            Throw New ArgumentException("Unknown Office application: " & kind)
        End Function

        ''' <summary>Opens the files as a person's File Open does (DocumentOpen or WorkbookOpen reach the add-ins).</summary>
        Sub OpenFiles(ByVal app As Object, ByVal files As IEnumerable(Of String))
            For Each f As String In files
                If TypeOf app Is Global.Microsoft.Office.Interop.Word.Application Then
                    CType(app, Global.Microsoft.Office.Interop.Word.Application).Documents.Open(f)
                Else
                    CType(app, Global.Microsoft.Office.Interop.Excel.Application).Workbooks.Open(f)
                End If
            Next
        End Sub

        ''' <summary>The application's main window; closing it quits the application (the add-in sees DocumentBeforeClose
        ''' or WorkbookBeforeClose for each open file, and Word's Quit).</summary>
        Function CreateMainWindow(ByVal app As Object) As Form
            If TypeOf app Is Global.Microsoft.Office.Interop.Word.Application Then Return CType(app, Global.Microsoft.Office.Interop.Word.Application).CreateMainWindow()
            Return CType(app, Global.Microsoft.Office.Interop.Excel.Application).CreateMainWindow()
        End Function
    End Module
End Namespace
