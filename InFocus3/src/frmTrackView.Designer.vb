Partial Class frmTrackView
    Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents mnuTrack As System.Windows.Forms.ContextMenu
	Public WithEvents mnuProj As System.Windows.Forms.ContextMenu
	Public WithEvents mniFilter As System.Windows.Forms.MenuItem
	Public WithEvents mniRefresh As System.Windows.Forms.MenuItem
	Public WithEvents mniNewMail As System.Windows.Forms.MenuItem
	Public WithEvents mniNewApp As System.Windows.Forms.MenuItem
	Public WithEvents mniNewTask As System.Windows.Forms.MenuItem
	Public WithEvents mniNewNote As System.Windows.Forms.MenuItem
	Public WithEvents mniNewDoc As System.Windows.Forms.MenuItem
	Public WithEvents mniNew As System.Windows.Forms.MenuItem
	Public WithEvents mniDelete As System.Windows.Forms.MenuItem
	Public WithEvents tlbTrackView As System.Windows.Forms.ToolBar
	Public WithEvents tbbIncMail As System.Windows.Forms.ToolBarButton
	Public WithEvents tbbSentMail As System.Windows.Forms.ToolBarButton
	Public WithEvents tbbApps As System.Windows.Forms.ToolBarButton
	Public WithEvents tbbTasks As System.Windows.Forms.ToolBarButton
	Public WithEvents tbbNotes As System.Windows.Forms.ToolBarButton
	Public WithEvents tbbDocs As System.Windows.Forms.ToolBarButton
	Public WithEvents tbbProjects As System.Windows.Forms.ToolBarButton
	Public WithEvents fraTrack As System.Windows.Forms.GroupBox
	Public WithEvents lvwTracks As InFocus3.ToolTipListView
	Public WithEvents chdIcon As System.Windows.Forms.ColumnHeader
	Public WithEvents chdName As System.Windows.Forms.ColumnHeader
	Public WithEvents chdProject As System.Windows.Forms.ColumnHeader
	Public WithEvents chdDate As System.Windows.Forms.ColumnHeader
	Public WithEvents chdOwner As System.Windows.Forms.ColumnHeader
	Public WithEvents chdContact As System.Windows.Forms.ColumnHeader
	Public WithEvents tltMain As System.Windows.Forms.ToolTip
	Public WithEvents tbbSep As System.Windows.Forms.ToolBarButton
	Public WithEvents imlIcons As System.Windows.Forms.ImageList
	Public WithEvents mniNewFile As System.Windows.Forms.MenuItem
	Public WithEvents mniNewFolder As System.Windows.Forms.MenuItem
	Public WithEvents ofdTrackFile As System.Windows.Forms.OpenFileDialog
	Public WithEvents mniHelp As System.Windows.Forms.MenuItem
	Public WithEvents mniAbout As System.Windows.Forms.MenuItem
	Public WithEvents mniExit As System.Windows.Forms.MenuItem
	Public WithEvents mmiNewMail As System.Windows.Forms.MenuItem
	Public WithEvents mmiNewApp As System.Windows.Forms.MenuItem
	Public WithEvents mmiTask As System.Windows.Forms.MenuItem
	Public WithEvents mmiNewNote As System.Windows.Forms.MenuItem
	Public WithEvents mmiNewFile As System.Windows.Forms.MenuItem
	Public WithEvents mmiNewFolder As System.Windows.Forms.MenuItem
	Public WithEvents mmiNewDoc As System.Windows.Forms.MenuItem
	Public WithEvents mmiDelete As System.Windows.Forms.MenuItem
	Public WithEvents mmiOpen As System.Windows.Forms.MenuItem
	Public WithEvents mniOpen As System.Windows.Forms.MenuItem
	Public WithEvents mmiRefresh As System.Windows.Forms.MenuItem
	Public WithEvents mmiFile As System.Windows.Forms.MenuItem
	Public WithEvents mmiEdit As System.Windows.Forms.MenuItem
	Public WithEvents mmiHelp As System.Windows.Forms.MenuItem
	Public WithEvents mmiFilter As System.Windows.Forms.MenuItem
	Public WithEvents mamTrackView As System.Windows.Forms.MainMenu
	Public WithEvents mniSep2 As System.Windows.Forms.MenuItem
	Public WithEvents mniSep1 As System.Windows.Forms.MenuItem
	Public WithEvents mmiNew As System.Windows.Forms.MenuItem
	Public WithEvents mniSep4 As System.Windows.Forms.MenuItem
	Public WithEvents mniSep5 As System.Windows.Forms.MenuItem
	Public WithEvents fraProjects As System.Windows.Forms.GroupBox
	Public WithEvents lstProjects As System.Windows.Forms.ListBox
	Public WithEvents imlIcons2003 As System.Windows.Forms.ImageList
	Public WithEvents pnlTop As System.Windows.Forms.Panel
	Friend WithEvents pnlMain As System.Windows.Forms.Panel
	Friend WithEvents pnlTrackview As System.Windows.Forms.Panel
	Friend WithEvents pnlProjects As System.Windows.Forms.Panel
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents dvwProjects As System.Data.DataView
	Friend WithEvents txtProjQuery As System.Windows.Forms.TextBox
	Friend WithEvents mmiAssign As System.Windows.Forms.MenuItem
	Friend WithEvents mniAssign As System.Windows.Forms.MenuItem
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTrackView))
        Me.mnuTrack = New System.Windows.Forms.ContextMenu
        Me.mniRefresh = New System.Windows.Forms.MenuItem
        Me.mniSep2 = New System.Windows.Forms.MenuItem
        Me.mniOpen = New System.Windows.Forms.MenuItem
        Me.mniDelete = New System.Windows.Forms.MenuItem
        Me.mniAssign = New System.Windows.Forms.MenuItem
        Me.mnuProj = New System.Windows.Forms.ContextMenu
        Me.mniFilter = New System.Windows.Forms.MenuItem
        Me.mniSep1 = New System.Windows.Forms.MenuItem
        Me.mniNew = New System.Windows.Forms.MenuItem
        Me.mniNewMail = New System.Windows.Forms.MenuItem
        Me.mniNewApp = New System.Windows.Forms.MenuItem
        Me.mniNewTask = New System.Windows.Forms.MenuItem
        Me.mniNewNote = New System.Windows.Forms.MenuItem
        Me.mniNewDoc = New System.Windows.Forms.MenuItem
        Me.mniNewFile = New System.Windows.Forms.MenuItem
        Me.mniNewFolder = New System.Windows.Forms.MenuItem
        Me.tltMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtProjQuery = New System.Windows.Forms.TextBox
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.fraTrack = New System.Windows.Forms.GroupBox
        Me.pnlTrackview = New System.Windows.Forms.Panel
        Me.lvwTracks = New InFocus3.ToolTipListView
        Me.chdIcon = New System.Windows.Forms.ColumnHeader
        Me.chdName = New System.Windows.Forms.ColumnHeader
        Me.chdProject = New System.Windows.Forms.ColumnHeader
        Me.chdDate = New System.Windows.Forms.ColumnHeader
        Me.chdOwner = New System.Windows.Forms.ColumnHeader
        Me.chdContact = New System.Windows.Forms.ColumnHeader
        Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.fraProjects = New System.Windows.Forms.GroupBox
        Me.pnlProjects = New System.Windows.Forms.Panel
        Me.lstProjects = New System.Windows.Forms.ListBox
        Me.tlbTrackView = New System.Windows.Forms.ToolBar
        Me.tbbIncMail = New System.Windows.Forms.ToolBarButton
        Me.tbbSentMail = New System.Windows.Forms.ToolBarButton
        Me.tbbApps = New System.Windows.Forms.ToolBarButton
        Me.tbbTasks = New System.Windows.Forms.ToolBarButton
        Me.tbbNotes = New System.Windows.Forms.ToolBarButton
        Me.tbbDocs = New System.Windows.Forms.ToolBarButton
        Me.tbbSep = New System.Windows.Forms.ToolBarButton
        Me.tbbProjects = New System.Windows.Forms.ToolBarButton
        Me.ofdTrackFile = New System.Windows.Forms.OpenFileDialog
        Me.mamTrackView = New System.Windows.Forms.MainMenu
        Me.mmiFile = New System.Windows.Forms.MenuItem
        Me.mmiNew = New System.Windows.Forms.MenuItem
        Me.mmiNewMail = New System.Windows.Forms.MenuItem
        Me.mmiNewApp = New System.Windows.Forms.MenuItem
        Me.mmiTask = New System.Windows.Forms.MenuItem
        Me.mmiNewNote = New System.Windows.Forms.MenuItem
        Me.mmiNewDoc = New System.Windows.Forms.MenuItem
        Me.mmiNewFile = New System.Windows.Forms.MenuItem
        Me.mmiNewFolder = New System.Windows.Forms.MenuItem
        Me.mniSep4 = New System.Windows.Forms.MenuItem
        Me.mniExit = New System.Windows.Forms.MenuItem
        Me.mmiEdit = New System.Windows.Forms.MenuItem
        Me.mmiRefresh = New System.Windows.Forms.MenuItem
        Me.mmiFilter = New System.Windows.Forms.MenuItem
        Me.mmiAssign = New System.Windows.Forms.MenuItem
        Me.mniSep5 = New System.Windows.Forms.MenuItem
        Me.mmiOpen = New System.Windows.Forms.MenuItem
        Me.mmiDelete = New System.Windows.Forms.MenuItem
        Me.mmiHelp = New System.Windows.Forms.MenuItem
        Me.mniHelp = New System.Windows.Forms.MenuItem
        Me.mniAbout = New System.Windows.Forms.MenuItem
        Me.imlIcons2003 = New System.Windows.Forms.ImageList(Me.components)
        Me.dvwProjects = New System.Data.DataView
        Me.pnlTop.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.fraTrack.SuspendLayout()
        Me.pnlTrackview.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.fraProjects.SuspendLayout()
        Me.pnlProjects.SuspendLayout()
        CType(Me.dvwProjects, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnuTrack
        '
        Me.mnuTrack.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniRefresh, Me.mniSep2, Me.mniOpen, Me.mniDelete, Me.mniAssign})
        '
        'mniRefresh
        '
        Me.mniRefresh.Index = 0
        Me.mniRefresh.Text = "&Refresh View"
        '
        'mniSep2
        '
        Me.mniSep2.Index = 1
        Me.mniSep2.Text = "-"
        '
        'mniOpen
        '
        Me.mniOpen.Index = 2
        Me.mniOpen.Text = "&Open"
        '
        'mniDelete
        '
        Me.mniDelete.Index = 3
        Me.mniDelete.Text = "&Delete"
        '
        'mniAssign
        '
        Me.mniAssign.Index = 4
        Me.mniAssign.Text = "Assign To Project"
        '
        'mnuProj
        '
        Me.mnuProj.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniFilter, Me.mniSep1, Me.mniNew})
        '
        'mniFilter
        '
        Me.mniFilter.Index = 0
        Me.mniFilter.Text = "&Filter By Project"
        '
        'mniSep1
        '
        Me.mniSep1.Index = 1
        Me.mniSep1.Text = "-"
        '
        'mniNew
        '
        Me.mniNew.Index = 2
        Me.mniNew.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniNewMail, Me.mniNewApp, Me.mniNewTask, Me.mniNewNote, Me.mniNewDoc, Me.mniNewFile, Me.mniNewFolder})
        Me.mniNew.Text = "&New"
        '
        'mniNewMail
        '
        Me.mniNewMail.Index = 0
        Me.mniNewMail.Text = "&Mail..."
        '
        'mniNewApp
        '
        Me.mniNewApp.Index = 1
        Me.mniNewApp.Text = "&Appointment..."
        '
        'mniNewTask
        '
        Me.mniNewTask.Index = 2
        Me.mniNewTask.Text = "&Task..."
        '
        'mniNewNote
        '
        Me.mniNewNote.Index = 3
        Me.mniNewNote.Text = "&Note..."
        '
        'mniNewDoc
        '
        Me.mniNewDoc.Index = 4
        Me.mniNewDoc.Text = "&Word Document..."
        '
        'mniNewFile
        '
        Me.mniNewFile.Index = 5
        Me.mniNewFile.Text = "&File..."
        '
        'mniNewFolder
        '
        Me.mniNewFolder.Index = 6
        Me.mniNewFolder.Text = "F&older..."
        '
        'txtProjQuery
        '
        Me.txtProjQuery.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtProjQuery.Location = New System.Drawing.Point(5, 190)
        Me.txtProjQuery.Name = "txtProjQuery"
        Me.txtProjQuery.Size = New System.Drawing.Size(123, 20)
        Me.txtProjQuery.TabIndex = 5
        Me.txtProjQuery.Text = ""
        Me.tltMain.SetToolTip(Me.txtProjQuery, "Type the first letters of a project name to search.")
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.pnlMain)
        Me.pnlTop.Controls.Add(Me.tlbTrackView)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(544, 265)
        Me.pnlTop.TabIndex = 6
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.Panel2)
        Me.pnlMain.Controls.Add(Me.Panel1)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.DockPadding.Bottom = 5
        Me.pnlMain.DockPadding.Left = 5
        Me.pnlMain.DockPadding.Right = 5
        Me.pnlMain.Location = New System.Drawing.Point(0, 26)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(544, 239)
        Me.pnlMain.TabIndex = 10
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.fraTrack)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(5, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(390, 234)
        Me.Panel2.TabIndex = 9
        '
        'fraTrack
        '
        Me.fraTrack.Controls.Add(Me.pnlTrackview)
        Me.fraTrack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraTrack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fraTrack.Location = New System.Drawing.Point(0, 0)
        Me.fraTrack.Name = "fraTrack"
        Me.fraTrack.Size = New System.Drawing.Size(390, 234)
        Me.fraTrack.TabIndex = 7
        Me.fraTrack.TabStop = False
        Me.fraTrack.Text = "Tracked Items"
        '
        'pnlTrackview
        '
        Me.pnlTrackview.Controls.Add(Me.lvwTracks)
        Me.pnlTrackview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTrackview.DockPadding.Bottom = 5
        Me.pnlTrackview.DockPadding.Left = 5
        Me.pnlTrackview.DockPadding.Right = 5
        Me.pnlTrackview.Location = New System.Drawing.Point(3, 16)
        Me.pnlTrackview.Name = "pnlTrackview"
        Me.pnlTrackview.Size = New System.Drawing.Size(384, 215)
        Me.pnlTrackview.TabIndex = 10
        '
        'lvwTracks
        '
        Me.lvwTracks.AutoArrange = False
        Me.lvwTracks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdIcon, Me.chdName, Me.chdProject, Me.chdDate, Me.chdOwner, Me.chdContact})
        Me.lvwTracks.ContextMenu = Me.mnuTrack
        Me.lvwTracks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwTracks.FullRowSelect = True
        Me.lvwTracks.Location = New System.Drawing.Point(5, 0)
        Me.lvwTracks.Name = "lvwTracks"
        Me.lvwTracks.Size = New System.Drawing.Size(374, 210)
        Me.lvwTracks.SmallImageList = Me.imlIcons
        Me.lvwTracks.TabIndex = 9
        Me.lvwTracks.View = System.Windows.Forms.View.Details
        '
        'chdIcon
        '
        Me.chdIcon.Text = ""
        Me.chdIcon.Width = 20
        '
        'chdName
        '
        Me.chdName.Text = "Name"
        Me.chdName.Width = 201
        '
        'chdProject
        '
        Me.chdProject.Text = "Project"
        Me.chdProject.Width = 90
        '
        'chdDate
        '
        Me.chdDate.Text = "Date"
        Me.chdDate.Width = 90
        '
        'chdOwner
        '
        Me.chdOwner.Text = "Owner"
        Me.chdOwner.Width = 90
        '
        'chdContact
        '
        Me.chdContact.Text = "Contact"
        Me.chdContact.Width = 90
        '
        'imlIcons
        '
        Me.imlIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlIcons.ImageStream = CType(resources.GetObject("imlIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.fraProjects)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.DockPadding.Left = 5
        Me.Panel1.Location = New System.Drawing.Point(395, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(144, 234)
        Me.Panel1.TabIndex = 8
        '
        'fraProjects
        '
        Me.fraProjects.Controls.Add(Me.pnlProjects)
        Me.fraProjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraProjects.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fraProjects.Location = New System.Drawing.Point(5, 0)
        Me.fraProjects.Name = "fraProjects"
        Me.fraProjects.Size = New System.Drawing.Size(139, 234)
        Me.fraProjects.TabIndex = 2
        Me.fraProjects.TabStop = False
        Me.fraProjects.Text = "Projects"
        '
        'pnlProjects
        '
        Me.pnlProjects.Controls.Add(Me.lstProjects)
        Me.pnlProjects.Controls.Add(Me.txtProjQuery)
        Me.pnlProjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProjects.DockPadding.Bottom = 5
        Me.pnlProjects.DockPadding.Left = 5
        Me.pnlProjects.DockPadding.Right = 5
        Me.pnlProjects.Location = New System.Drawing.Point(3, 16)
        Me.pnlProjects.Name = "pnlProjects"
        Me.pnlProjects.Size = New System.Drawing.Size(133, 215)
        Me.pnlProjects.TabIndex = 4
        '
        'lstProjects
        '
        Me.lstProjects.ContextMenu = Me.mnuProj
        Me.lstProjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstProjects.Location = New System.Drawing.Point(5, 0)
        Me.lstProjects.Name = "lstProjects"
        Me.lstProjects.Size = New System.Drawing.Size(123, 186)
        Me.lstProjects.TabIndex = 3
        '
        'tlbTrackView
        '
        Me.tlbTrackView.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbTrackView.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbIncMail, Me.tbbSentMail, Me.tbbApps, Me.tbbTasks, Me.tbbNotes, Me.tbbDocs, Me.tbbSep, Me.tbbProjects})
        Me.tlbTrackView.ButtonSize = New System.Drawing.Size(23, 22)
        Me.tlbTrackView.Divider = False
        Me.tlbTrackView.DropDownArrows = True
        Me.tlbTrackView.ImageList = Me.imlIcons
        Me.tlbTrackView.Location = New System.Drawing.Point(0, 0)
        Me.tlbTrackView.Name = "tlbTrackView"
        Me.tlbTrackView.ShowToolTips = True
        Me.tlbTrackView.Size = New System.Drawing.Size(544, 26)
        Me.tlbTrackView.TabIndex = 9
        '
        'tbbIncMail
        '
        Me.tbbIncMail.ImageIndex = 0
        Me.tbbIncMail.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbIncMail.ToolTipText = "Toggle Incoming E-Mail Items"
        '
        'tbbSentMail
        '
        Me.tbbSentMail.ImageIndex = 1
        Me.tbbSentMail.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbSentMail.ToolTipText = "Toggle Outgoing E-Mail Items"
        '
        'tbbApps
        '
        Me.tbbApps.ImageIndex = 2
        Me.tbbApps.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbApps.ToolTipText = "Toggle Appointment Items"
        '
        'tbbTasks
        '
        Me.tbbTasks.ImageIndex = 3
        Me.tbbTasks.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbTasks.ToolTipText = "Toggle Task Items"
        '
        'tbbNotes
        '
        Me.tbbNotes.ImageIndex = 4
        Me.tbbNotes.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbNotes.ToolTipText = "Toggle Notes"
        '
        'tbbDocs
        '
        Me.tbbDocs.ImageIndex = 5
        Me.tbbDocs.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbDocs.ToolTipText = "Toggle Files / Folders"
        '
        'tbbSep
        '
        Me.tbbSep.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbProjects
        '
        Me.tbbProjects.ImageIndex = 6
        Me.tbbProjects.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbProjects.ToolTipText = "Toggle Filter By Project"
        '
        'ofdTrackFile
        '
        Me.ofdTrackFile.CheckFileExists = False
        Me.ofdTrackFile.CheckPathExists = False
        Me.ofdTrackFile.Multiselect = True
        Me.ofdTrackFile.Title = "Please select one or multiple files to track"
        '
        'mamTrackView
        '
        Me.mamTrackView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mmiFile, Me.mmiEdit, Me.mmiHelp})
        '
        'mmiFile
        '
        Me.mmiFile.Index = 0
        Me.mmiFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mmiNew, Me.mniSep4, Me.mniExit})
        Me.mmiFile.Text = "&File"
        '
        'mmiNew
        '
        Me.mmiNew.Index = 0
        Me.mmiNew.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mmiNewMail, Me.mmiNewApp, Me.mmiTask, Me.mmiNewNote, Me.mmiNewDoc, Me.mmiNewFile, Me.mmiNewFolder})
        Me.mmiNew.Text = "&New"
        '
        'mmiNewMail
        '
        Me.mmiNewMail.Index = 0
        Me.mmiNewMail.Text = "&E-Mail..."
        '
        'mmiNewApp
        '
        Me.mmiNewApp.Index = 1
        Me.mmiNewApp.Text = "&Appointment..."
        '
        'mmiTask
        '
        Me.mmiTask.Index = 2
        Me.mmiTask.Text = "&Task..."
        '
        'mmiNewNote
        '
        Me.mmiNewNote.Index = 3
        Me.mmiNewNote.Text = "&Note..."
        '
        'mmiNewDoc
        '
        Me.mmiNewDoc.Index = 4
        Me.mmiNewDoc.Text = "&Word Document..."
        '
        'mmiNewFile
        '
        Me.mmiNewFile.Index = 5
        Me.mmiNewFile.Text = "&File..."
        '
        'mmiNewFolder
        '
        Me.mmiNewFolder.Index = 6
        Me.mmiNewFolder.Text = "F&older..."
        '
        'mniSep4
        '
        Me.mniSep4.Index = 1
        Me.mniSep4.Text = "-"
        '
        'mniExit
        '
        Me.mniExit.Index = 2
        Me.mniExit.Text = "E&xit"
        '
        'mmiEdit
        '
        Me.mmiEdit.Index = 1
        Me.mmiEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mmiRefresh, Me.mmiFilter, Me.mmiAssign, Me.mniSep5, Me.mmiOpen, Me.mmiDelete})
        Me.mmiEdit.Text = "&Edit"
        '
        'mmiRefresh
        '
        Me.mmiRefresh.Index = 0
        Me.mmiRefresh.Text = "&Refresh View"
        '
        'mmiFilter
        '
        Me.mmiFilter.Index = 1
        Me.mmiFilter.Text = "&Filter By Project"
        '
        'mmiAssign
        '
        Me.mmiAssign.Index = 2
        Me.mmiAssign.Text = "&Assign To Project"
        '
        'mniSep5
        '
        Me.mniSep5.Index = 3
        Me.mniSep5.Text = "-"
        '
        'mmiOpen
        '
        Me.mmiOpen.Index = 4
        Me.mmiOpen.Text = "&Open Item"
        '
        'mmiDelete
        '
        Me.mmiDelete.Index = 5
        Me.mmiDelete.Text = "&Delete Item"
        '
        'mmiHelp
        '
        Me.mmiHelp.Index = 2
        Me.mmiHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniHelp, Me.mniAbout})
        Me.mmiHelp.Text = "&Help"
        '
        'mniHelp
        '
        Me.mniHelp.Index = 0
        Me.mniHelp.Text = "InFocus &Help..."
        '
        'mniAbout
        '
        Me.mniAbout.Index = 1
        Me.mniAbout.Text = "&About InFocus..."
        '
        'imlIcons2003
        '
        Me.imlIcons2003.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imlIcons2003.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlIcons2003.ImageStream = CType(resources.GetObject("imlIcons2003.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIcons2003.TransparentColor = System.Drawing.Color.Transparent
        '
        'dvwProjects
        '
        Me.dvwProjects.AllowDelete = False
        Me.dvwProjects.AllowEdit = False
        Me.dvwProjects.AllowNew = False
        '
        'frmTrackView
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 265)
        Me.Controls.Add(Me.pnlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mamTrackView
        Me.Name = "frmTrackView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trackview"
        Me.pnlTop.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.fraTrack.ResumeLayout(False)
        Me.pnlTrackview.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.fraProjects.ResumeLayout(False)
        Me.pnlProjects.ResumeLayout(False)
        CType(Me.dvwProjects, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
