' A project list window: on load an OleDb adapter fills a DataTable behind dvwProjects, and
' FillProjects copies the view's filtered rows into lvwProjects, storing each project id in the
' item's Tag. Typing in the query box resets the row filter and refills the list, while each
' selection change enables or disables the edit and delete buttons and menu items. Add and edit
' open frmAddProject modally with this form as owner, and delete goes through Addin.IfDb and then
' UpdateAdapter reloads the table. UpdateAdapter needs the adapter that Load creates only when a
' database is present.
Option Strict On

Friend Class frmProjects

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Created in Load with the ordered project query and reused by UpdateAdapter to refill the
    ''' same table.
    ''' </summary>
    Private mProjDataAdapter As System.Data.OleDb.OleDbDataAdapter

    ''' <summary>
    ''' Reads row columns by position: 1 is the item text, 0 the Tag id, 2 to 6 become subitems with
    ''' null shown as empty, 7 and 8 short dates, 9 yes or no. EditProject reads the subitems back
    ''' in this exact order.
    ''' </summary>
    Public Sub FillProjects()
        Cursor.Current = Cursors.WaitCursor
        Dim vLvi As ListViewItem
        ' With zero rows the upper bound is -1, giving an empty array, and the AddRange below is
        ' skipped.
        Dim arrLvi(dvwProjects.Count - 1) As ListViewItem
        Dim vIntProjId, vIntI As Integer
        Dim vDtrDate As Date

        Dim vDrvProject As DataRowView
        lvwProjects.Items.Clear()
        For vIntI = 0 To dvwProjects.Count - 1
            vDrvProject = dvwProjects.Item(vIntI)
            vLvi = New ListViewItem
            vLvi.Text = CStr(vDrvProject.Item(1))
            vIntProjId = CInt(vDrvProject.Item(0))
            If IsDBNull(vDrvProject.Item(2)) = True Then
                vLvi.SubItems.Add("")
            Else
                vLvi.SubItems.Add(CStr(vDrvProject.Item(2)))
            End If
            If IsDBNull(vDrvProject.Item(3)) = True Then
                vLvi.SubItems.Add("")
            Else
                vLvi.SubItems.Add(CStr(vDrvProject.Item(3)))
            End If
            If IsDBNull(vDrvProject.Item(4)) Then
                vLvi.SubItems.Add("")
            Else
                vLvi.SubItems.Add(CStr(vDrvProject.Item(4)))
            End If
            If IsDBNull(vDrvProject.Item(5)) Then
                vLvi.SubItems.Add("")
            Else
                ' Column 5 gets a percent sign, for example 40 shows as 40%, which EditProject
                ' trims off again.
                vLvi.SubItems.Add(CStr(vDrvProject.Item(5)) & "%")
            End If
            If IsDBNull(vDrvProject.Item(6)) Then
                vLvi.SubItems.Add("")
            Else
                vLvi.SubItems.Add(CStr(vDrvProject.Item(6)))
            End If
            If IsDBNull(vDrvProject.Item(7)) Then
                vLvi.SubItems.Add("")
            Else
                vDtrDate = CDate(vDrvProject.Item(7))
                vLvi.SubItems.Add(vDtrDate.ToShortDateString)
            End If
            If IsDBNull(vDrvProject.Item(8)) Then
                vLvi.SubItems.Add("")
            Else
                vDtrDate = CDate(vDrvProject.Item(8))
                vLvi.SubItems.Add(vDtrDate.ToShortDateString)
            End If
            ' Written as the literal yes or no because EditProject compares against "yes" to
            ' restore the checkbox.
            If CBool(vDrvProject.Item(9)) = True Then
                vLvi.SubItems.Add("yes")
            Else
                vLvi.SubItems.Add("no")
            End If
            vLvi.Tag = vIntProjId
            arrLvi.SetValue(vLvi, vIntI)
        Next vIntI
        If dvwProjects.Count > 0 Then
            ' Batches the additions so the list repaints once instead of per item.
            lvwProjects.BeginUpdate()
            lvwProjects.Items.AddRange(arrLvi)
            lvwProjects.EndUpdate()
        End If
        ' Clearing the items drops any selection, so the handler is run directly to bring the
        ' buttons and menus in line, for example disabling delete after a refill.
        lvwProjects_SelectedIndexChanged(lvwProjects, EventArgs.Empty)
        Cursor.Current = Cursors.Default
    End Sub


    Private Sub lvwProjects_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwProjects.DoubleClick
        EditProject()
    End Sub

    Private Sub frmProjects_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Office 2003 gets a different icon loaded from an embedded resource.
        If OutlookAddin.OlApp.Version = IFOffice.enmVersion.Office2003 Then
            Me.Icon = New Icon(GetType(frmProjects).Assembly.GetManifestResourceStream( _
                    "InFocus3.projects2003.ico"))
        End If
        ' Without a database nothing is loaded and the list stays empty.
        If Not Addin.IfDb Is Nothing Then
            mProjDataAdapter = Addin.IfDb.GetAdapter("SELECT * FROM project ORDER BY name")
            ' Prefix match: typing ab gives name LIKE 'ab*'. Apostrophes are doubled so a typed
            ' quote stays inside the literal, brackets and wildcards are bracketed so they match
            ' themselves, and an empty box matches every name.
            dvwProjects.RowFilter = "name LIKE '" & System.Text.RegularExpressions.Regex.Replace(txtProjQuery.Text.Replace("'", "''"), "[\[\]*%]", "[$0]") & "*'"
            dvwProjects.Table = New DataTable("projects")
            mProjDataAdapter.Fill(dvwProjects.Table)
            FillProjects()
        End If
    End Sub

    Private Sub cmdNewProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewProject.Click
        Dim vFrmAddProject As New frmAddProject
        vFrmAddProject.txtOriginator.Text = System.Environment.UserName
        vFrmAddProject.Text = "Add Project"
        vFrmAddProject.Owner = Me
        ' Passes -1 where EditProject passes the selected row's id.
        vFrmAddProject.ProjectId = -1
        vFrmAddProject.dtpStart.Value = Now.Date
        vFrmAddProject.dtpEnd.Value = Now.Date
        vFrmAddProject.ShowDialog()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub lvwProjects_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwProjects.SelectedIndexChanged
        cmdDeleteProject.Enabled = (lvwProjects.SelectedItems.Count > 0)
        cmdEditProject.Enabled = (lvwProjects.SelectedItems.Count > 0)
        mnuEditProject.Enabled = (lvwProjects.SelectedItems.Count > 0)
        mnuDeleteProject.Enabled = (lvwProjects.SelectedItems.Count > 0)

    End Sub

    Private Sub cmdDeleteProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteProject.Click
        DeleteProject()
    End Sub

    Private Sub cmdEditProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditProject.Click
        EditProject()
    End Sub


    Private Sub EditProject()
        Dim vFrmAddProject As New frmAddProject
        Dim vLvi As ListViewItem
        ' Needs a selection; the edit button and menu item are enabled only when one exists.
        vLvi = lvwProjects.SelectedItems.Item(0)
        ' SubItems(0) is the item text, so each index here is one below the row column it came
        ' from, for example SubItems(4) holds column 5.
        vFrmAddProject.txtName.Text = vLvi.SubItems(0).Text
        vFrmAddProject.txtOriginator.Text = vLvi.SubItems(1).Text
        vFrmAddProject.txtStatus.Text = vLvi.SubItems(2).Text
        vFrmAddProject.nudTurnOver.Text = vLvi.SubItems(3).Text
        vFrmAddProject.nudOpportunity.Text = vLvi.SubItems(4).Text.TrimEnd("%"c)
        vFrmAddProject.txtDescription.Text = vLvi.SubItems(5).Text
        ' An empty string stands for a null date, leaving the picker at its default.
        If vLvi.SubItems(6).Text <> "" Then
            ' Parses the short date string FillProjects wrote, so both conversions use the current
            ' culture's format.
            vFrmAddProject.dtpStart.Value = CDate(vLvi.SubItems(6).Text)
        End If
        If vLvi.SubItems(7).Text <> "" Then
            vFrmAddProject.dtpEnd.Value = CDate(vLvi.SubItems(7).Text)
        End If
        vFrmAddProject.chkCompleted.Checked = (vLvi.SubItems(8).Text = "yes")
        vFrmAddProject.Text = "Edit Project"
        vFrmAddProject.Owner = Me
        ' Tag holds the project id stored by FillProjects.
        vFrmAddProject.ProjectId = CInt(vLvi.Tag)
        vFrmAddProject.ShowDialog()
    End Sub

    Private Sub DeleteProject()
        If MessageBox.Show( _
                "Are you sure you want to delete this project and all tracked items associated with it?", _
                "Delete Project", _
                MessageBoxButtons.YesNo, _
                MessageBoxIcon.Question) = DialogResult.Yes Then
            ' Only the first selected item is deleted.
            Addin.IfDb.DeleteProject(CInt(lvwProjects.SelectedItems.Item(0).Tag))
            ' Reloads from the database so the deleted row leaves the list.
            UpdateAdapter()
        End If
    End Sub

    Private Sub mnuEditProject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditProject.Click
        EditProject()
    End Sub

    Private Sub mnuDeleteProject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeleteProject.Click
        DeleteProject()
    End Sub

    Private Sub txtProjQuery_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProjQuery.TextChanged
        ' Same filter as in Load; typing O'B gives name LIKE 'O''B*'.
        dvwProjects.RowFilter = "name LIKE '" & System.Text.RegularExpressions.Regex.Replace(txtProjQuery.Text.Replace("'", "''"), "[\[\]*%]", "[$0]") & "*'"
        FillProjects()
    End Sub

    Public Sub UpdateAdapter()
        ' Clearing first means rows deleted in the database do not linger after the refill.
        dvwProjects.Table.Clear()
        mProjDataAdapter.Fill(dvwProjects.Table)
        FillProjects()
    End Sub

End Class
