Option Strict On

Partial Friend Class frmProjects
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents cmdNewProject As System.Windows.Forms.Button
    Public WithEvents gbxProjects As System.Windows.Forms.GroupBox
    Public WithEvents lvwProjects As System.Windows.Forms.ListView
    Public WithEvents cmhName As System.Windows.Forms.ColumnHeader
    Public WithEvents cmhOriginator As System.Windows.Forms.ColumnHeader
    Public WithEvents cmhStatus As System.Windows.Forms.ColumnHeader
    Public WithEvents cmhTurnover As System.Windows.Forms.ColumnHeader
    Public WithEvents cmhOpportunity As System.Windows.Forms.ColumnHeader
    Public WithEvents cmhDescription As System.Windows.Forms.ColumnHeader
    Public WithEvents cmhStartDate As System.Windows.Forms.ColumnHeader
    Public WithEvents cmhEndDate As System.Windows.Forms.ColumnHeader
    Public WithEvents cmhCompleted As System.Windows.Forms.ColumnHeader
    Public WithEvents cmdDeleteProject As System.Windows.Forms.Button
    Public WithEvents cmdEditProject As System.Windows.Forms.Button
    Public WithEvents mnuProjects As System.Windows.Forms.ContextMenu
    Public WithEvents mnuEditProject As System.Windows.Forms.MenuItem
    Public WithEvents mnuDeleteProject As System.Windows.Forms.MenuItem
    Friend WithEvents txtProjQuery As System.Windows.Forms.TextBox
    Friend WithEvents lblProjQeury As System.Windows.Forms.Label
    Friend WithEvents ttpQuery As System.Windows.Forms.ToolTip
    Friend WithEvents pnlProjects As System.Windows.Forms.Panel
    Friend WithEvents pnlSearch As System.Windows.Forms.Panel
    Friend WithEvents dvwProjects As System.Data.DataView

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmProjects))
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdNewProject = New System.Windows.Forms.Button()
        Me.gbxProjects = New System.Windows.Forms.GroupBox()
        Me.pnlProjects = New System.Windows.Forms.Panel()
        Me.lvwProjects = New System.Windows.Forms.ListView()
        Me.cmhName = New System.Windows.Forms.ColumnHeader()
        Me.cmhOriginator = New System.Windows.Forms.ColumnHeader()
        Me.cmhStatus = New System.Windows.Forms.ColumnHeader()
        Me.cmhTurnover = New System.Windows.Forms.ColumnHeader()
        Me.cmhOpportunity = New System.Windows.Forms.ColumnHeader()
        Me.cmhDescription = New System.Windows.Forms.ColumnHeader()
        Me.cmhStartDate = New System.Windows.Forms.ColumnHeader()
        Me.cmhEndDate = New System.Windows.Forms.ColumnHeader()
        Me.cmhCompleted = New System.Windows.Forms.ColumnHeader()
        Me.mnuProjects = New System.Windows.Forms.ContextMenu()
        Me.mnuEditProject = New System.Windows.Forms.MenuItem()
        Me.mnuDeleteProject = New System.Windows.Forms.MenuItem()
        Me.pnlSearch = New System.Windows.Forms.Panel()
        Me.txtProjQuery = New System.Windows.Forms.TextBox()
        Me.lblProjQeury = New System.Windows.Forms.Label()
        Me.cmdDeleteProject = New System.Windows.Forms.Button()
        Me.cmdEditProject = New System.Windows.Forms.Button()
        Me.ttpQuery = New System.Windows.Forms.ToolTip(Me.components)
        Me.dvwProjects = New System.Data.DataView()
        Me.gbxProjects.SuspendLayout()
        Me.pnlProjects.SuspendLayout()
        Me.pnlSearch.SuspendLayout()
        CType(Me.dvwProjects, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Location = New System.Drawing.Point(536, 240)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(56, 23)
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Text = "Close"
        '
        'cmdNewProject
        '
        Me.cmdNewProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdNewProject.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdNewProject.Location = New System.Drawing.Point(8, 238)
        Me.cmdNewProject.Name = "cmdNewProject"
        Me.cmdNewProject.Size = New System.Drawing.Size(88, 23)
        Me.cmdNewProject.TabIndex = 4
        Me.cmdNewProject.Text = "New Project..."
        '
        'gbxProjects
        '
        Me.gbxProjects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxProjects.Controls.Add(Me.pnlProjects)
        Me.gbxProjects.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbxProjects.Location = New System.Drawing.Point(8, 0)
        Me.gbxProjects.Name = "gbxProjects"
        Me.gbxProjects.Size = New System.Drawing.Size(584, 232)
        Me.gbxProjects.TabIndex = 3
        Me.gbxProjects.TabStop = False
        Me.gbxProjects.Text = "Projects"
        '
        'pnlProjects
        '
        Me.pnlProjects.Controls.Add(Me.lvwProjects)
        Me.pnlProjects.Controls.Add(Me.pnlSearch)
        Me.pnlProjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProjects.DockPadding.Left = 5
        Me.pnlProjects.DockPadding.Right = 5
        Me.pnlProjects.Location = New System.Drawing.Point(3, 16)
        Me.pnlProjects.Name = "pnlProjects"
        Me.pnlProjects.Size = New System.Drawing.Size(578, 213)
        Me.pnlProjects.TabIndex = 3
        '
        'lvwProjects
        '
        Me.lvwProjects.AllowColumnReorder = True
        Me.lvwProjects.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cmhName, Me.cmhOriginator, Me.cmhStatus, Me.cmhTurnover, Me.cmhOpportunity, Me.cmhDescription, Me.cmhStartDate, Me.cmhEndDate, Me.cmhCompleted})
        Me.lvwProjects.ContextMenu = Me.mnuProjects
        Me.lvwProjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwProjects.FullRowSelect = True
        Me.lvwProjects.Location = New System.Drawing.Point(5, 0)
        Me.lvwProjects.MultiSelect = False
        Me.lvwProjects.Name = "lvwProjects"
        Me.lvwProjects.Size = New System.Drawing.Size(568, 181)
        Me.lvwProjects.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwProjects.TabIndex = 0
        Me.lvwProjects.View = System.Windows.Forms.View.Details
        '
        'cmhName
        '
        Me.cmhName.Text = "Name"
        Me.cmhName.Width = 85
        '
        'cmhOriginator
        '
        Me.cmhOriginator.Text = "Originator"
        '
        'cmhStatus
        '
        Me.cmhStatus.Text = "Status"
        Me.cmhStatus.Width = 50
        '
        'cmhTurnover
        '
        Me.cmhTurnover.Text = "Turnover"
        '
        'cmhOpportunity
        '
        Me.cmhOpportunity.Text = "Opportunity"
        Me.cmhOpportunity.Width = 68
        '
        'cmhDescription
        '
        Me.cmhDescription.Text = "Description"
        Me.cmhDescription.Width = 85
        '
        'cmhStartDate
        '
        Me.cmhStartDate.Text = "Start Date"
        '
        'cmhEndDate
        '
        Me.cmhEndDate.Text = "End Date"
        '
        'cmhCompleted
        '
        Me.cmhCompleted.Text = "Completed"
        Me.cmhCompleted.Width = 65
        '
        'mnuProjects
        '
        Me.mnuProjects.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEditProject, Me.mnuDeleteProject})
        '
        'mnuEditProject
        '
        Me.mnuEditProject.Enabled = False
        Me.mnuEditProject.Index = 0
        Me.mnuEditProject.Text = "Edit"
        '
        'mnuDeleteProject
        '
        Me.mnuDeleteProject.Enabled = False
        Me.mnuDeleteProject.Index = 1
        Me.mnuDeleteProject.Text = "Delete"
        '
        'pnlSearch
        '
        Me.pnlSearch.Controls.Add(Me.txtProjQuery)
        Me.pnlSearch.Controls.Add(Me.lblProjQeury)
        Me.pnlSearch.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSearch.DockPadding.Bottom = 5
        Me.pnlSearch.DockPadding.Top = 5
        Me.pnlSearch.Location = New System.Drawing.Point(5, 181)
        Me.pnlSearch.Name = "pnlSearch"
        Me.pnlSearch.Size = New System.Drawing.Size(568, 32)
        Me.pnlSearch.TabIndex = 4
        '
        'txtProjQuery
        '
        Me.txtProjQuery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtProjQuery.Location = New System.Drawing.Point(48, 5)
        Me.txtProjQuery.Name = "txtProjQuery"
        Me.txtProjQuery.Size = New System.Drawing.Size(520, 20)
        Me.txtProjQuery.TabIndex = 2
        Me.txtProjQuery.Text = ""
        Me.ttpQuery.SetToolTip(Me.txtProjQuery, "Type the first letters of a project name to search.")
        '
        'lblProjQeury
        '
        Me.lblProjQeury.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblProjQeury.Location = New System.Drawing.Point(0, 5)
        Me.lblProjQeury.Name = "lblProjQeury"
        Me.lblProjQeury.Size = New System.Drawing.Size(48, 22)
        Me.lblProjQeury.TabIndex = 1
        Me.lblProjQeury.Text = "Search:"
        Me.lblProjQeury.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdDeleteProject
        '
        Me.cmdDeleteProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteProject.Enabled = False
        Me.cmdDeleteProject.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDeleteProject.Location = New System.Drawing.Point(200, 238)
        Me.cmdDeleteProject.Name = "cmdDeleteProject"
        Me.cmdDeleteProject.Size = New System.Drawing.Size(88, 24)
        Me.cmdDeleteProject.TabIndex = 6
        Me.cmdDeleteProject.Text = "Delete Project"
        '
        'cmdEditProject
        '
        Me.cmdEditProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEditProject.Enabled = False
        Me.cmdEditProject.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdEditProject.Location = New System.Drawing.Point(104, 238)
        Me.cmdEditProject.Name = "cmdEditProject"
        Me.cmdEditProject.Size = New System.Drawing.Size(88, 24)
        Me.cmdEditProject.TabIndex = 7
        Me.cmdEditProject.Text = "Edit Project"
        '
        'dvwProjects
        '
        Me.dvwProjects.AllowDelete = False
        Me.dvwProjects.AllowEdit = False
        Me.dvwProjects.AllowNew = False
        '
        'frmProjects
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(600, 269)
        Me.Controls.Add(Me.cmdEditProject)
        Me.Controls.Add(Me.cmdDeleteProject)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdNewProject)
        Me.Controls.Add(Me.gbxProjects)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmProjects"
        Me.Text = "Edit Projects"
        Me.gbxProjects.ResumeLayout(False)
        Me.pnlProjects.ResumeLayout(False)
        Me.pnlSearch.ResumeLayout(False)
        CType(Me.dvwProjects, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
