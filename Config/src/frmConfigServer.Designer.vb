Partial Class frmConfigServer
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    Friend WithEvents gpbDatabase As System.Windows.Forms.GroupBox
    Friend WithEvents lblContacts As System.Windows.Forms.Label
    Friend WithEvents gpbOutlook As System.Windows.Forms.GroupBox
    Friend WithEvents txtIfFolder As System.Windows.Forms.TextBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseContacts As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseOutlook As System.Windows.Forms.Button
    Friend WithEvents lblDatabaseLoc As System.Windows.Forms.Label
    Friend WithEvents txtContactsFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseDatabase As System.Windows.Forms.Button
    Friend WithEvents txtDatabaseLoc As System.Windows.Forms.TextBox
    Private components As System.ComponentModel.IContainer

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
    'Do not modify using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmConfigServer))
    Me.gpbDatabase = New System.Windows.Forms.GroupBox
    Me.cmdBrowseDatabase = New System.Windows.Forms.Button
    Me.txtDatabaseLoc = New System.Windows.Forms.TextBox
    Me.lblDatabaseLoc = New System.Windows.Forms.Label
    Me.gpbOutlook = New System.Windows.Forms.GroupBox
    Me.cmdBrowseContacts = New System.Windows.Forms.Button
    Me.txtContactsFolder = New System.Windows.Forms.TextBox
    Me.lblContacts = New System.Windows.Forms.Label
    Me.cmdBrowseOutlook = New System.Windows.Forms.Button
    Me.txtIfFolder = New System.Windows.Forms.TextBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.cmdOk = New System.Windows.Forms.Button
    Me.gpbDatabase.SuspendLayout()
    Me.gpbOutlook.SuspendLayout()
    Me.SuspendLayout()
    '
    'gpbDatabase
    '
    Me.gpbDatabase.Controls.Add(Me.cmdBrowseDatabase)
    Me.gpbDatabase.Controls.Add(Me.txtDatabaseLoc)
    Me.gpbDatabase.Controls.Add(Me.lblDatabaseLoc)
    Me.gpbDatabase.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.gpbDatabase.Location = New System.Drawing.Point(8, 216)
    Me.gpbDatabase.Name = "gpbDatabase"
    Me.gpbDatabase.Size = New System.Drawing.Size(312, 112)
    Me.gpbDatabase.TabIndex = 0
    Me.gpbDatabase.TabStop = False
    Me.gpbDatabase.Text = "Database"
    '
    'cmdBrowseDatabase
    '
    Me.cmdBrowseDatabase.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdBrowseDatabase.Location = New System.Drawing.Point(240, 80)
    Me.cmdBrowseDatabase.Name = "cmdBrowseDatabase"
    Me.cmdBrowseDatabase.Size = New System.Drawing.Size(64, 24)
    Me.cmdBrowseDatabase.TabIndex = 5
    Me.cmdBrowseDatabase.Text = "Browse..."
    '
    'txtDatabaseLoc
    '
    Me.txtDatabaseLoc.Location = New System.Drawing.Point(8, 80)
    Me.txtDatabaseLoc.Name = "txtDatabaseLoc"
    Me.txtDatabaseLoc.Size = New System.Drawing.Size(224, 20)
    Me.txtDatabaseLoc.TabIndex = 4
    Me.txtDatabaseLoc.Text = ""
    '
    'lblDatabaseLoc
    '
    Me.lblDatabaseLoc.Location = New System.Drawing.Point(8, 16)
    Me.lblDatabaseLoc.Name = "lblDatabaseLoc"
    Me.lblDatabaseLoc.Size = New System.Drawing.Size(296, 56)
    Me.lblDatabaseLoc.TabIndex = 0
    Me.lblDatabaseLoc.Text = "Please specify the directory where you would like to store the InFocus database. " & _
        "This location should be on a network drive, unless you wish to use InFocus on a " & _
        "single computer (standalone)."
    '
    'gpbOutlook
    '
    Me.gpbOutlook.Controls.Add(Me.cmdBrowseContacts)
    Me.gpbOutlook.Controls.Add(Me.txtContactsFolder)
    Me.gpbOutlook.Controls.Add(Me.lblContacts)
    Me.gpbOutlook.Controls.Add(Me.cmdBrowseOutlook)
    Me.gpbOutlook.Controls.Add(Me.txtIfFolder)
    Me.gpbOutlook.Controls.Add(Me.Label1)
    Me.gpbOutlook.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.gpbOutlook.Location = New System.Drawing.Point(8, 8)
    Me.gpbOutlook.Name = "gpbOutlook"
    Me.gpbOutlook.Size = New System.Drawing.Size(312, 200)
    Me.gpbOutlook.TabIndex = 1
    Me.gpbOutlook.TabStop = False
    Me.gpbOutlook.Text = "Outlook"
    '
    'cmdBrowseContacts
    '
    Me.cmdBrowseContacts.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdBrowseContacts.Location = New System.Drawing.Point(240, 168)
    Me.cmdBrowseContacts.Name = "cmdBrowseContacts"
    Me.cmdBrowseContacts.Size = New System.Drawing.Size(64, 24)
    Me.cmdBrowseContacts.TabIndex = 3
    Me.cmdBrowseContacts.Text = "Browse..."
    '
    'txtContactsFolder
    '
    Me.txtContactsFolder.BackColor = System.Drawing.Color.White
    Me.txtContactsFolder.Enabled = False
    Me.txtContactsFolder.Location = New System.Drawing.Point(8, 168)
    Me.txtContactsFolder.Name = "txtContactsFolder"
    Me.txtContactsFolder.Size = New System.Drawing.Size(224, 20)
    Me.txtContactsFolder.TabIndex = 2
    Me.txtContactsFolder.Text = ""
    '
    'lblContacts
    '
    Me.lblContacts.Location = New System.Drawing.Point(8, 120)
    Me.lblContacts.Name = "lblContacts"
    Me.lblContacts.Size = New System.Drawing.Size(296, 40)
    Me.lblContacts.TabIndex = 3
    Me.lblContacts.Text = "Please select the folder that contains the contacts you would like to track. Unle" & _
        "ss you are using InFocus on a standalone computer, you should specify a public fo" & _
        "lder."
    '
    'cmdBrowseOutlook
    '
    Me.cmdBrowseOutlook.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdBrowseOutlook.Location = New System.Drawing.Point(240, 88)
    Me.cmdBrowseOutlook.Name = "cmdBrowseOutlook"
    Me.cmdBrowseOutlook.Size = New System.Drawing.Size(64, 23)
    Me.cmdBrowseOutlook.TabIndex = 1
    Me.cmdBrowseOutlook.Text = "Browse..."
    '
    'txtIfFolder
    '
    Me.txtIfFolder.BackColor = System.Drawing.Color.White
    Me.txtIfFolder.Enabled = False
    Me.txtIfFolder.Location = New System.Drawing.Point(8, 88)
    Me.txtIfFolder.Name = "txtIfFolder"
    Me.txtIfFolder.Size = New System.Drawing.Size(224, 20)
    Me.txtIfFolder.TabIndex = 0
    Me.txtIfFolder.Text = ""
    '
    'Label1
    '
    Me.Label1.Location = New System.Drawing.Point(8, 16)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(296, 64)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "Please specify the Outlook folder that InFocus will install its tracking folders " & _
        "under. Copies of tracked mails, appointments and tasks will be stored here. Unle" & _
        "ss you are using InFocus on a standalone computer, you should specify a public f" & _
        "older. "
    '
    'cmdOk
    '
    Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdOk.Location = New System.Drawing.Point(128, 336)
    Me.cmdOk.Name = "cmdOk"
    Me.cmdOk.TabIndex = 6
    Me.cmdOk.Text = "OK"
    '
    'frmConfigServer
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(322, 367)
    Me.ControlBox = False
    Me.Controls.Add(Me.cmdOk)
    Me.Controls.Add(Me.gpbOutlook)
    Me.Controls.Add(Me.gpbDatabase)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "frmConfigServer"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "InFocus Configuration"
    Me.gpbDatabase.ResumeLayout(False)
    Me.gpbOutlook.ResumeLayout(False)
    Me.ResumeLayout(False)

End Sub

#End Region

End Class
