Partial Friend Class frmItemTrackForm
	Inherits System.Windows.Forms.Form

    Protected mFormOpen As Boolean
    Protected mCompId As Integer
    Protected mProjId As Integer

	Private mCompDataAdapter As System.Data.OleDb.OleDbDataAdapter
	Private mProjDataAdapter As System.Data.OleDb.OleDbDataAdapter

	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
		'Add any initialization after the InitializeComponent() call
		
	End Sub

	Public Overridable Sub Init()
		' Zero means no project.
		mProjId = 0
	End Sub

	Public ReadOnly Property FormOpen() As Boolean
		Get
			FormOpen = mFormOpen
		End Get
	End Property

	Public Sub MakeTopWindow()
		Me.TopMost = True
    End Sub

	Public Overridable Sub Cleanup()
		Me.Close()
		mFormOpen = False
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		
		' Text that selects no company is added as a new company, and its returned ID replaces
		' mCompId.
		If txtCompQuery.Text <> "" And lstCompanies.SelectedItems.Count = 0 Then
			mCompId = Addin.IfDb.AddCompany(txtCompQuery.Text)
		End If
		
		Track()
	End Sub
	
	Private Sub frmItemTrackForm_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		mFormOpen = False
	End Sub
	
    ''' <summary>
    ''' Derived dialogs do the filing here, using mCompId and mProjId.
    ''' </summary>
    Protected Overridable Sub Track()
	
	End Sub
	
    Private Sub dvwCompanies_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles dvwCompanies.ListChanged
        Dim i As Integer

        Cursor.Current = Cursors.WaitCursor

        With lstCompanies.Items
            .Clear()
            For i = 0 To dvwCompanies.Count - 1
                .Add(dvwCompanies.Item(i).Item(1))
            Next

            ' Selecting the first match sets mCompId and enables the Track button. With no match,
            ' typed text enables it too, and OK adds that text as a new company.
            If lstCompanies.Items.Count > 0 Then
                lstCompanies.SelectedIndex = 0
            Else
                cmdOk.Enabled = (txtCompQuery.Text <> "")
            End If
        End With

        Cursor.Current = Cursors.Default
	End Sub
	
    Private Sub dvwProjects_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles dvwProjects.ListChanged
        Dim i As Integer

        Cursor.Current = Cursors.WaitCursor

        With lstProjects.Items
            .Clear()

            .Add("<none>")
            For i = 0 To dvwProjects.Count - 1
                .Add(dvwProjects.Item(i).Item(1))
            Next

            If lstProjects.Items.Count > 1 And txtProjQuery.Text <> "" Then
                lstProjects.SelectedIndex = 1
            Else
                lstProjects.SelectedIndex = 0
            End If
        End With

        Cursor.Current = Cursors.Default
	End Sub
	
    Private Sub txtCompQuery_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCompQuery.TextChanged
        ' Doubling quotes keeps the typed text inside the filter literal, a typed bracket or
        ' wildcard is bracketed so it matches itself, and the trailing * makes it a prefix match:
        ' O'Br becomes name LIKE 'O''Br*'. Empty text gives LIKE '*', which shows every named row.
        dvwCompanies.RowFilter = "name LIKE '" & System.Text.RegularExpressions.Regex.Replace(txtCompQuery.Text.Replace("'", "''"), "[\[\]*%]", "[$0]") & "*'"
	End Sub
	
	Private Sub txtProjQuery_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtProjQuery.TextChanged
		dvwProjects.RowFilter = "name LIKE '" & System.Text.RegularExpressions.Regex.Replace(txtProjQuery.Text.Replace("'", "''"), "[\[\]*%]", "[$0]") & "*'"
	End Sub
	
	Private Sub frmItemTrackForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Without a database, the tables and lists stay empty.
        If (Addin.IfDb Is Nothing) Then Exit Sub

        '   Define query string
        mCompDataAdapter = Addin.IfDb.GetAdapter("SELECT comp_id, name FROM company ORDER BY name")
        mProjDataAdapter = Addin.IfDb.GetAdapter("SELECT proj_id, name FROM project ORDER BY name")

        dvwCompanies.Table = New DataTable("companies")
        dvwProjects.Table = New DataTable("projects")

        mCompDataAdapter.Fill(dvwCompanies.Table)
        mProjDataAdapter.Fill(dvwProjects.Table)

        'Preset the company search with the company selected in the command bar
        If txtCompQuery.Text = "" Then
            If OutlookAddin.IfCmbBarCompany IsNot Nothing Then
                txtCompQuery.Text = OutlookAddin.IfCmbBarCompany.Text
            End If
        End If

        ' The filters are applied after both tables are filled, so the lists show the loaded rows.
        dvwCompanies.RowFilter = "name LIKE '" & System.Text.RegularExpressions.Regex.Replace(txtCompQuery.Text.Replace("'", "''"), "[\[\]*%]", "[$0]") & "*'"
        dvwProjects.RowFilter = "name LIKE '" & System.Text.RegularExpressions.Regex.Replace(txtProjQuery.Text.Replace("'", "''"), "[\[\]*%]", "[$0]") & "*'"
    End Sub
	
    Private Sub lstCompanies_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCompanies.SelectedIndexChanged
        If lstCompanies.SelectedItems.Count > 0 Then
            ' The company list is rebuilt from the view in view order, so list index and view row
            ' index match.
            mCompId = dvwCompanies.Item(lstCompanies.SelectedIndex).Item(0)
            cmdOk.Enabled = True
        Else
            cmdOk.Enabled = False
        End If
	End Sub
	
	Private Sub lstProjects_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstProjects.SelectedIndexChanged
		
		If lstProjects.SelectedItems.Count > 0 Then
			'== if "<none>" is selected, the project ID should be 0
            If lstProjects.SelectedIndex = 0 Then
                mProjId = 0
            Else
                mProjId = dvwProjects.Item(lstProjects.SelectedIndex - 1).Item(0)
            End If
        End If
	End Sub
End Class
