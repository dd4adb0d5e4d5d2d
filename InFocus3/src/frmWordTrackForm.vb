' Records an open Word document as a row in the document table. The constructor keeps the document
' reference. Init takes the author from the Windows user name and the title from the document's
' properties, then shows the form modally. Track inserts the row and calls Cleanup, which releases
' the document's COM reference before the inherited cleanup runs.
Partial Class frmWordTrackForm

    Public Sub New(ByRef d As InFocus3.IFWord.Document)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mDocument = d

    End Sub

    Private mDocument As InFocus3.IFWord.Document

    Public Overloads Overrides Sub Init()
        Dim p As InFocus3.IFOffice.DocumentProperties
        Dim pText As InFocus3.IFOffice.DocumentProperty

        ' The inherited mFormOpen flag stops a second call to Init from showing the form again.
        If mFormOpen Then
            Exit Sub
        End If

        If WordAddin.WdApp.Version = InFocus3.IFOffice.enmVersion.Office2003 Then
            Me.Icon = New System.Drawing.Icon(GetType(frmWordTrackForm).Assembly.GetManifestResourceStream("InFocus3.word2003.ico"))
        End If
        txtAuthor.Text = System.Environment.UserName
        p = mDocument.BuiltInDocumentProperties
        pText = p("Title")
        ' An empty built-in Title falls back to the document's file name.
        If pText.Value = "" Then
            txtTitle.Text = mDocument.Name
        Else
            txtTitle.Text = pText.Value
        End If
        ComObject.ComRelease(pText, True)
        pText = Nothing
        ComObject.ComRelease(p, True)
        p = Nothing

        mFormOpen = True
        MakeTopWindow()

        Me.ShowDialog()

    End Sub

    Protected Overrides Sub Track()
        Dim strSQL As String

        ' Build the SQL needed to record this document.
        strSQL = "INSERT INTO document (comp_id, "
        ' The proj_id column and its value are added only for a nonzero project, so the column
        ' list and the value list stay aligned.
        If mProjId <> 0 Then
            strSQL = strSQL & "proj_id, "
        End If
        strSQL = strSQL & "author, contact, title, location, doc_date, type) VALUES (" & mCompId
        If mProjId <> 0 Then
            strSQL = strSQL & ", " & mProjId
        End If
        ' Location joins Path and Name with a backslash, so C:\Docs and a.doc give C:\Docs\a.doc.
        ' The doc_date is the current time and type is always 'file'.
        strSQL = strSQL & ", '" & Database.ConvertString(txtAuthor.Text, "") & "', '" & Database.ConvertString(txtContact.Text, "") & "', '" & _
            Database.ConvertString(txtTitle.Text, "") & "', '" & _
            Database.ConvertString(mDocument.Path & "\" & mDocument.Name, "") & "', '" & Now & "', 'file')"

        ' Execute the query.
        Call Addin.IfDb.Execute(strSQL)

        Cleanup()
    End Sub

    Public Overrides Sub Cleanup()
        ComObject.ComRelease(mDocument, True)
        mDocument = Nothing

        MyBase.Cleanup()
    End Sub

End Class
