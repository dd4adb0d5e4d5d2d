Partial Friend Class frmOptions
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmOptions))
        Me.fraOlConfig = New System.Windows.Forms.GroupBox
        Me.cmdSelectSent = New System.Windows.Forms.Button
        Me.cmdSelectInbox = New System.Windows.Forms.Button
        Me.cmdSelectContacts = New System.Windows.Forms.Button
        Me.cmdSelectTask = New System.Windows.Forms.Button
        Me.cmdSelectCalendar = New System.Windows.Forms.Button
        Me.lblSent = New System.Windows.Forms.Label
        Me.lblSentItems = New System.Windows.Forms.Label
        Me.lblInbox = New System.Windows.Forms.Label
        Me.lblInboxItems = New System.Windows.Forms.Label
        Me.lblContactsItems = New System.Windows.Forms.Label
        Me.lblContacts = New System.Windows.Forms.Label
        Me.lblTaskItems = New System.Windows.Forms.Label
        Me.lblTask = New System.Windows.Forms.Label
        Me.lblCalendarItems = New System.Windows.Forms.Label
        Me.lblCalendar = New System.Windows.Forms.Label
        Me.fraIfConfig = New System.Windows.Forms.GroupBox
        Me.cmdDbBrowse = New System.Windows.Forms.Button
        Me.txtDatabase = New System.Windows.Forms.TextBox
        Me.txtTemplates = New System.Windows.Forms.TextBox
        Me.cmdTemplateBrowse = New System.Windows.Forms.Button
        Me.lblDbLoc = New System.Windows.Forms.Label
        Me.lblTempate = New System.Windows.Forms.Label
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdApply = New System.Windows.Forms.Button
        Me.fraLicenses = New System.Windows.Forms.GroupBox
        Me.lblUsers = New System.Windows.Forms.Label
        Me.cmdUpgrade = New System.Windows.Forms.Button
        Me.lblCurrent = New System.Windows.Forms.Label
        Me.fraOlConfig.SuspendLayout()
        Me.fraIfConfig.SuspendLayout()
        Me.fraLicenses.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraOlConfig
        '
        Me.fraOlConfig.BackColor = System.Drawing.SystemColors.Control
        Me.fraOlConfig.Controls.Add(Me.cmdSelectSent)
        Me.fraOlConfig.Controls.Add(Me.cmdSelectInbox)
        Me.fraOlConfig.Controls.Add(Me.cmdSelectContacts)
        Me.fraOlConfig.Controls.Add(Me.cmdSelectTask)
        Me.fraOlConfig.Controls.Add(Me.cmdSelectCalendar)
        Me.fraOlConfig.Controls.Add(Me.lblSent)
        Me.fraOlConfig.Controls.Add(Me.lblSentItems)
        Me.fraOlConfig.Controls.Add(Me.lblInbox)
        Me.fraOlConfig.Controls.Add(Me.lblInboxItems)
        Me.fraOlConfig.Controls.Add(Me.lblContactsItems)
        Me.fraOlConfig.Controls.Add(Me.lblContacts)
        Me.fraOlConfig.Controls.Add(Me.lblTaskItems)
        Me.fraOlConfig.Controls.Add(Me.lblTask)
        Me.fraOlConfig.Controls.Add(Me.lblCalendarItems)
        Me.fraOlConfig.Controls.Add(Me.lblCalendar)
        Me.fraOlConfig.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fraOlConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraOlConfig.Location = New System.Drawing.Point(5, 80)
        Me.fraOlConfig.Name = "fraOlConfig"
        Me.fraOlConfig.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraOlConfig.Size = New System.Drawing.Size(401, 184)
        Me.fraOlConfig.TabIndex = 10
        Me.fraOlConfig.TabStop = False
        Me.fraOlConfig.Text = "Outlook"
        '
        'cmdSelectSent
        '
        Me.cmdSelectSent.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectSent.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectSent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSelectSent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectSent.Location = New System.Drawing.Point(320, 88)
        Me.cmdSelectSent.Name = "cmdSelectSent"
        Me.cmdSelectSent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectSent.Size = New System.Drawing.Size(73, 25)
        Me.cmdSelectSent.TabIndex = 7
        Me.cmdSelectSent.Text = "Select..."
        '
        'cmdSelectInbox
        '
        Me.cmdSelectInbox.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectInbox.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectInbox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSelectInbox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectInbox.Location = New System.Drawing.Point(320, 56)
        Me.cmdSelectInbox.Name = "cmdSelectInbox"
        Me.cmdSelectInbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectInbox.Size = New System.Drawing.Size(73, 25)
        Me.cmdSelectInbox.TabIndex = 6
        Me.cmdSelectInbox.Text = "Select..."
        '
        'cmdSelectContacts
        '
        Me.cmdSelectContacts.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectContacts.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectContacts.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSelectContacts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectContacts.Location = New System.Drawing.Point(320, 24)
        Me.cmdSelectContacts.Name = "cmdSelectContacts"
        Me.cmdSelectContacts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectContacts.Size = New System.Drawing.Size(73, 25)
        Me.cmdSelectContacts.TabIndex = 5
        Me.cmdSelectContacts.Text = "Select..."
        '
        'cmdSelectTask
        '
        Me.cmdSelectTask.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectTask.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectTask.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSelectTask.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectTask.Location = New System.Drawing.Point(320, 120)
        Me.cmdSelectTask.Name = "cmdSelectTask"
        Me.cmdSelectTask.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectTask.Size = New System.Drawing.Size(73, 25)
        Me.cmdSelectTask.TabIndex = 8
        Me.cmdSelectTask.Text = "Select..."
        '
        'cmdSelectCalendar
        '
        Me.cmdSelectCalendar.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectCalendar.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectCalendar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSelectCalendar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectCalendar.Location = New System.Drawing.Point(320, 152)
        Me.cmdSelectCalendar.Name = "cmdSelectCalendar"
        Me.cmdSelectCalendar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectCalendar.Size = New System.Drawing.Size(73, 25)
        Me.cmdSelectCalendar.TabIndex = 9
        Me.cmdSelectCalendar.Text = "Select..."
        '
        'lblSent
        '
        Me.lblSent.BackColor = System.Drawing.SystemColors.Control
        Me.lblSent.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSent.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSent.Location = New System.Drawing.Point(96, 88)
        Me.lblSent.Name = "lblSent"
        Me.lblSent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSent.Size = New System.Drawing.Size(217, 21)
        Me.lblSent.TabIndex = 25
        '
        'lblSentItems
        '
        Me.lblSentItems.BackColor = System.Drawing.SystemColors.Control
        Me.lblSentItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSentItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSentItems.Location = New System.Drawing.Point(8, 88)
        Me.lblSentItems.Name = "lblSentItems"
        Me.lblSentItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSentItems.Size = New System.Drawing.Size(64, 16)
        Me.lblSentItems.TabIndex = 24
        Me.lblSentItems.Text = "Sent items:"
        '
        'lblInbox
        '
        Me.lblInbox.BackColor = System.Drawing.SystemColors.Control
        Me.lblInbox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblInbox.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInbox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInbox.Location = New System.Drawing.Point(96, 56)
        Me.lblInbox.Name = "lblInbox"
        Me.lblInbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInbox.Size = New System.Drawing.Size(217, 21)
        Me.lblInbox.TabIndex = 23
        '
        'lblInboxItems
        '
        Me.lblInboxItems.BackColor = System.Drawing.SystemColors.Control
        Me.lblInboxItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInboxItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInboxItems.Location = New System.Drawing.Point(8, 56)
        Me.lblInboxItems.Name = "lblInboxItems"
        Me.lblInboxItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInboxItems.Size = New System.Drawing.Size(48, 17)
        Me.lblInboxItems.TabIndex = 22
        Me.lblInboxItems.Text = "Inbox:"
        '
        'lblContactsItems
        '
        Me.lblContactsItems.BackColor = System.Drawing.SystemColors.Control
        Me.lblContactsItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContactsItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContactsItems.Location = New System.Drawing.Point(8, 24)
        Me.lblContactsItems.Name = "lblContactsItems"
        Me.lblContactsItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContactsItems.Size = New System.Drawing.Size(64, 17)
        Me.lblContactsItems.TabIndex = 21
        Me.lblContactsItems.Text = "Contacts:"
        '
        'lblContacts
        '
        Me.lblContacts.BackColor = System.Drawing.SystemColors.Control
        Me.lblContacts.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblContacts.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContacts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContacts.Location = New System.Drawing.Point(96, 24)
        Me.lblContacts.Name = "lblContacts"
        Me.lblContacts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContacts.Size = New System.Drawing.Size(217, 21)
        Me.lblContacts.TabIndex = 20
        '
        'lblTaskItems
        '
        Me.lblTaskItems.BackColor = System.Drawing.SystemColors.Control
        Me.lblTaskItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTaskItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTaskItems.Location = New System.Drawing.Point(8, 120)
        Me.lblTaskItems.Name = "lblTaskItems"
        Me.lblTaskItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTaskItems.Size = New System.Drawing.Size(64, 15)
        Me.lblTaskItems.TabIndex = 19
        Me.lblTaskItems.Text = "Task Items:"
        '
        'lblTask
        '
        Me.lblTask.BackColor = System.Drawing.SystemColors.Control
        Me.lblTask.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTask.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTask.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTask.Location = New System.Drawing.Point(96, 120)
        Me.lblTask.Name = "lblTask"
        Me.lblTask.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTask.Size = New System.Drawing.Size(217, 21)
        Me.lblTask.TabIndex = 18
        '
        'lblCalendarItems
        '
        Me.lblCalendarItems.BackColor = System.Drawing.SystemColors.Control
        Me.lblCalendarItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCalendarItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCalendarItems.Location = New System.Drawing.Point(8, 152)
        Me.lblCalendarItems.Name = "lblCalendarItems"
        Me.lblCalendarItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCalendarItems.Size = New System.Drawing.Size(88, 15)
        Me.lblCalendarItems.TabIndex = 17
        Me.lblCalendarItems.Text = "Calendar Items:"
        '
        'lblCalendar
        '
        Me.lblCalendar.BackColor = System.Drawing.SystemColors.Control
        Me.lblCalendar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCalendar.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCalendar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCalendar.Location = New System.Drawing.Point(96, 152)
        Me.lblCalendar.Name = "lblCalendar"
        Me.lblCalendar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCalendar.Size = New System.Drawing.Size(217, 21)
        Me.lblCalendar.TabIndex = 16
        '
        'fraIfConfig
        '
        Me.fraIfConfig.BackColor = System.Drawing.SystemColors.Control
        Me.fraIfConfig.Controls.Add(Me.cmdDbBrowse)
        Me.fraIfConfig.Controls.Add(Me.txtDatabase)
        Me.fraIfConfig.Controls.Add(Me.txtTemplates)
        Me.fraIfConfig.Controls.Add(Me.cmdTemplateBrowse)
        Me.fraIfConfig.Controls.Add(Me.lblDbLoc)
        Me.fraIfConfig.Controls.Add(Me.lblTempate)
        Me.fraIfConfig.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fraIfConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraIfConfig.Location = New System.Drawing.Point(5, 0)
        Me.fraIfConfig.Name = "fraIfConfig"
        Me.fraIfConfig.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraIfConfig.Size = New System.Drawing.Size(401, 80)
        Me.fraIfConfig.TabIndex = 3
        Me.fraIfConfig.TabStop = False
        Me.fraIfConfig.Text = "Files"
        '
        'cmdDbBrowse
        '
        Me.cmdDbBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDbBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDbBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDbBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDbBrowse.Location = New System.Drawing.Point(320, 16)
        Me.cmdDbBrowse.Name = "cmdDbBrowse"
        Me.cmdDbBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDbBrowse.Size = New System.Drawing.Size(73, 25)
        Me.cmdDbBrowse.TabIndex = 2
        Me.cmdDbBrowse.Text = "Browse..."
        '
        'txtDatabase
        '
        Me.txtDatabase.AcceptsReturn = True
        Me.txtDatabase.AutoSize = False
        Me.txtDatabase.BackColor = System.Drawing.SystemColors.Window
        Me.txtDatabase.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDatabase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDatabase.Location = New System.Drawing.Point(96, 16)
        Me.txtDatabase.MaxLength = 0
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDatabase.Size = New System.Drawing.Size(216, 21)
        Me.txtDatabase.TabIndex = 1
        Me.txtDatabase.Text = ""
        '
        'txtTemplates
        '
        Me.txtTemplates.AcceptsReturn = True
        Me.txtTemplates.AutoSize = False
        Me.txtTemplates.BackColor = System.Drawing.SystemColors.Window
        Me.txtTemplates.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTemplates.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTemplates.Location = New System.Drawing.Point(96, 48)
        Me.txtTemplates.MaxLength = 0
        Me.txtTemplates.Name = "txtTemplates"
        Me.txtTemplates.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTemplates.Size = New System.Drawing.Size(216, 21)
        Me.txtTemplates.TabIndex = 3
        Me.txtTemplates.Text = ""
        '
        'cmdTemplateBrowse
        '
        Me.cmdTemplateBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTemplateBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTemplateBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdTemplateBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTemplateBrowse.Location = New System.Drawing.Point(320, 48)
        Me.cmdTemplateBrowse.Name = "cmdTemplateBrowse"
        Me.cmdTemplateBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTemplateBrowse.Size = New System.Drawing.Size(73, 25)
        Me.cmdTemplateBrowse.TabIndex = 4
        Me.cmdTemplateBrowse.Text = "Browse..."
        '
        'lblDbLoc
        '
        Me.lblDbLoc.BackColor = System.Drawing.SystemColors.Control
        Me.lblDbLoc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDbLoc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDbLoc.Location = New System.Drawing.Point(8, 16)
        Me.lblDbLoc.Name = "lblDbLoc"
        Me.lblDbLoc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDbLoc.Size = New System.Drawing.Size(57, 17)
        Me.lblDbLoc.TabIndex = 9
        Me.lblDbLoc.Text = "Database:"
        '
        'lblTempate
        '
        Me.lblTempate.BackColor = System.Drawing.SystemColors.Control
        Me.lblTempate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTempate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTempate.Location = New System.Drawing.Point(8, 48)
        Me.lblTempate.Name = "lblTempate"
        Me.lblTempate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTempate.Size = New System.Drawing.Size(64, 17)
        Me.lblTempate.TabIndex = 8
        Me.lblTempate.Text = "Templates:"
        '
        'cmdOk
        '
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOk.Location = New System.Drawing.Point(168, 320)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(248, 320)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdApply
        '
        Me.cmdApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdApply.Location = New System.Drawing.Point(328, 320)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.TabIndex = 12
        Me.cmdApply.Text = "Apply"
        '
        'fraLicenses
        '
        Me.fraLicenses.Controls.Add(Me.lblUsers)
        Me.fraLicenses.Controls.Add(Me.cmdUpgrade)
        Me.fraLicenses.Controls.Add(Me.lblCurrent)
        Me.fraLicenses.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fraLicenses.Location = New System.Drawing.Point(5, 264)
        Me.fraLicenses.Name = "fraLicenses"
        Me.fraLicenses.Size = New System.Drawing.Size(401, 48)
        Me.fraLicenses.TabIndex = 13
        Me.fraLicenses.TabStop = False
        Me.fraLicenses.Text = "Licenses"
        '
        'lblUsers
        '
        Me.lblUsers.Location = New System.Drawing.Point(96, 24)
        Me.lblUsers.Name = "lblUsers"
        Me.lblUsers.Size = New System.Drawing.Size(100, 16)
        Me.lblUsers.TabIndex = 2
        '
        'cmdUpgrade
        '
        Me.cmdUpgrade.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdUpgrade.Location = New System.Drawing.Point(320, 16)
        Me.cmdUpgrade.Name = "cmdUpgrade"
        Me.cmdUpgrade.Size = New System.Drawing.Size(73, 25)
        Me.cmdUpgrade.TabIndex = 1
        Me.cmdUpgrade.Text = "Upgrade..."
        '
        'lblCurrent
        '
        Me.lblCurrent.Location = New System.Drawing.Point(8, 24)
        Me.lblCurrent.Name = "lblCurrent"
        Me.lblCurrent.Size = New System.Drawing.Size(88, 16)
        Me.lblCurrent.TabIndex = 0
        Me.lblCurrent.Text = "Current license:"
        '
        'frmOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(410, 351)
        Me.Controls.Add(Me.fraLicenses)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraOlConfig)
        Me.Controls.Add(Me.fraIfConfig)
        Me.Controls.Add(Me.cmdOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmOptions"
        Me.Text = "InFocus Options"
        Me.fraOlConfig.ResumeLayout(False)
        Me.fraIfConfig.ResumeLayout(False)
        Me.fraLicenses.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents cmdSelectSent As System.Windows.Forms.Button
    Public WithEvents cmdSelectInbox As System.Windows.Forms.Button
    Public WithEvents cmdSelectContacts As System.Windows.Forms.Button
    Public WithEvents cmdSelectTask As System.Windows.Forms.Button
    Public WithEvents cmdSelectCalendar As System.Windows.Forms.Button
    Public WithEvents lblSent As System.Windows.Forms.Label
    Public WithEvents lblDbLoc As System.Windows.Forms.Label
    Public WithEvents fraIfConfig As System.Windows.Forms.GroupBox
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents lblTempate As System.Windows.Forms.Label
    Public WithEvents cmdTemplateBrowse As System.Windows.Forms.Button
    Public WithEvents cmdApply As System.Windows.Forms.Button
    Public WithEvents txtTemplates As System.Windows.Forms.TextBox
    Public WithEvents lblInboxItems As System.Windows.Forms.Label
    Public WithEvents lblContactsItems As System.Windows.Forms.Label
    Public WithEvents lblTaskItems As System.Windows.Forms.Label
    Public WithEvents lblTask As System.Windows.Forms.Label
    Public WithEvents lblContacts As System.Windows.Forms.Label
    Public WithEvents lblSentItems As System.Windows.Forms.Label
    Public WithEvents txtDatabase As System.Windows.Forms.TextBox
    Public WithEvents cmdDbBrowse As System.Windows.Forms.Button
    Public WithEvents fraOlConfig As System.Windows.Forms.GroupBox
    Public WithEvents lblInbox As System.Windows.Forms.Label
    Public WithEvents fraLicenses As System.Windows.Forms.GroupBox
    Public WithEvents lblCalendarItems As System.Windows.Forms.Label
    Public WithEvents cmdUpgrade As System.Windows.Forms.Button
    Public WithEvents lblUsers As System.Windows.Forms.Label
    Public WithEvents lblCurrent As System.Windows.Forms.Label
    Public WithEvents lblCalendar As System.Windows.Forms.Label
#End Region
End Class
