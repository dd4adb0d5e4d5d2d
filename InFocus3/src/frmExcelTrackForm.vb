Option Strict Off
Option Explicit On

''' <summary>
''' Collects tracking details for an open Excel workbook and stores them as a document row. Init
''' prefills the author and title and shows the form. Track inserts the row with the full file path,
''' the current time and type 'file', then calls Cleanup, which releases the workbook.
''' </summary>
Friend Class frmExcelTrackForm
	Inherits frmItemTrackForm
	
	Private mWorkbook As IFExcel.Workbook
	
	Sub New(ByRef wb As IFExcel.Workbook)
		MyBase.New()
		InitializeComponent()
		mWorkbook = wb
	End Sub
	
	Public Overrides Sub Init()
		Dim p As IFOffice.DocumentProperty
		Dim pIfo As IFOffice.DocumentProperties
		
		If mFormOpen Then Exit Sub
		If ExcelAddin.ExApp.Version = IFOffice.enmVersion.Office2003 Then Me.Icon = New Icon(GetType(frmExcelTrackForm).Assembly.GetManifestResourceStream("InFocus3.excel2003.ico"))
		
		txtAuthor.Text = Environment.UserName
		
		pIfo = mWorkbook.BuiltInDocumentProperties
		p = pIfo("Title")
		' An empty Title property falls back to the workbook name.
		If p.Value = "" Then
			txtTitle.Text = mWorkbook.Name
		Else
			txtTitle.Text = p.Value
		End If
        ComObject.ComRelease(p, True)
        p = Nothing
        ComObject.ComRelease(pIfo, True)
        pIfo = Nothing
		
		mFormOpen = True
		Call MakeTopWindow()
		Me.Show()
	End Sub
	
	Protected Overrides Sub Track()
        Dim strTemp As String

        strTemp = "INSERT INTO document (comp_id, "
        ' A nonzero mProjId adds the proj_id column; otherwise the row carries only the company
        ' id.
        If mProjId Then strTemp = strTemp & "proj_id, "
        strTemp = strTemp & _
       "author, contact, title, location, doc_date, type) VALUES (" & _
       mCompId
        If mProjId Then strTemp = strTemp & ", " & mProjId
        strTemp = strTemp & _
           ", '" & Database.ConvertString(txtAuthor.Text, "") & _
           "', '" & Database.ConvertString(txtContact.Text, "") & _
           "', '" & Database.ConvertString(txtTitle.Text, "") & _
           "', '" & Database.ConvertString(mWorkbook.Path & "\" & mWorkbook.Name, "") & _
        "', '" & Now & "', 'file')"

        Call Addin.IfDb.Execute(strTemp)

        Me.Cleanup() 'call last cleanup
    End Sub
	
	Public Overrides Sub Cleanup()
        ' The workbook is released here, so Track must read its path and name before calling
        ' Cleanup.
        ComObject.ComRelease(mWorkbook, True)
        mWorkbook = Nothing

        MyBase.Cleanup()
    End Sub
End Class
