Partial Class frmAddProject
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
    Public WithEvents lblName As System.Windows.Forms.Label
    Public WithEvents lblStatus As System.Windows.Forms.Label
    Public WithEvents lblTurnover As System.Windows.Forms.Label
    Public WithEvents lblOpportunity As System.Windows.Forms.Label
    Public WithEvents lblDescription As System.Windows.Forms.Label
    Public WithEvents lblStartDate As System.Windows.Forms.Label
    Public WithEvents lblEndDate As System.Windows.Forms.Label
    Public WithEvents chkCompleted As System.Windows.Forms.CheckBox
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents txtOriginator As System.Windows.Forms.TextBox
    Public WithEvents txtStatus As System.Windows.Forms.TextBox
    Public WithEvents txtDescription As System.Windows.Forms.TextBox
    Public WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Public WithEvents dtpEnd As System.Windows.Forms.DateTimePicker
    Public WithEvents nudOpportunity As System.Windows.Forms.NumericUpDown
    Public WithEvents nudTurnOver As System.Windows.Forms.NumericUpDown
    Public WithEvents lblOriginator As System.Windows.Forms.Label
    Friend WithEvents txtToegewezen As System.Windows.Forms.TextBox
    Friend WithEvents txtWerknummer As System.Windows.Forms.TextBox
    Friend WithEvents lblToegewezen As System.Windows.Forms.Label
    Friend WithEvents lblWerknummer As System.Windows.Forms.Label
    Friend WithEvents cmbStatusId As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label
        Me.lblOriginator = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblTurnover = New System.Windows.Forms.Label
        Me.lblOpportunity = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblStartDate = New System.Windows.Forms.Label
        Me.lblEndDate = New System.Windows.Forms.Label
        Me.chkCompleted = New System.Windows.Forms.CheckBox
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtOriginator = New System.Windows.Forms.TextBox
        Me.txtStatus = New System.Windows.Forms.TextBox
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.dtpStart = New System.Windows.Forms.DateTimePicker
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker
        Me.nudOpportunity = New System.Windows.Forms.NumericUpDown
        Me.nudTurnOver = New System.Windows.Forms.NumericUpDown
        Me.txtToegewezen = New System.Windows.Forms.TextBox
        Me.txtWerknummer = New System.Windows.Forms.TextBox
        Me.lblToegewezen = New System.Windows.Forms.Label
        Me.lblWerknummer = New System.Windows.Forms.Label
        Me.cmbStatusId = New System.Windows.Forms.ComboBox
        CType(Me.nudOpportunity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTurnOver, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblName.Location = New System.Drawing.Point(8, 8)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(48, 16)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Name:"
        '
        'lblOriginator
        '
        Me.lblOriginator.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblOriginator.Location = New System.Drawing.Point(8, 32)
        Me.lblOriginator.Name = "lblOriginator"
        Me.lblOriginator.Size = New System.Drawing.Size(64, 16)
        Me.lblOriginator.TabIndex = 1
        Me.lblOriginator.Text = "Originator:"
        '
        'lblStatus
        '
        Me.lblStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStatus.Location = New System.Drawing.Point(8, 56)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(56, 16)
        Me.lblStatus.TabIndex = 2
        Me.lblStatus.Text = "Status:"
        '
        'lblTurnover
        '
        Me.lblTurnover.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblTurnover.Location = New System.Drawing.Point(8, 80)
        Me.lblTurnover.Name = "lblTurnover"
        Me.lblTurnover.Size = New System.Drawing.Size(56, 16)
        Me.lblTurnover.TabIndex = 3
        Me.lblTurnover.Text = "Turnover:"
        '
        'lblOpportunity
        '
        Me.lblOpportunity.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblOpportunity.Location = New System.Drawing.Point(8, 104)
        Me.lblOpportunity.Name = "lblOpportunity"
        Me.lblOpportunity.Size = New System.Drawing.Size(72, 16)
        Me.lblOpportunity.TabIndex = 4
        Me.lblOpportunity.Text = "Opportunity:"
        '
        'lblDescription
        '
        Me.lblDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDescription.Location = New System.Drawing.Point(8, 128)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(72, 16)
        Me.lblDescription.TabIndex = 5
        Me.lblDescription.Text = "Description:"
        '
        'lblStartDate
        '
        Me.lblStartDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStartDate.Location = New System.Drawing.Point(8, 152)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.Size = New System.Drawing.Size(64, 16)
        Me.lblStartDate.TabIndex = 6
        Me.lblStartDate.Text = "Start Date:"
        '
        'lblEndDate
        '
        Me.lblEndDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEndDate.Location = New System.Drawing.Point(8, 176)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.Size = New System.Drawing.Size(56, 16)
        Me.lblEndDate.TabIndex = 7
        Me.lblEndDate.Text = "End Date:"
        '
        'chkCompleted
        '
        Me.chkCompleted.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkCompleted.Location = New System.Drawing.Point(144, 200)
        Me.chkCompleted.Name = "chkCompleted"
        Me.chkCompleted.Size = New System.Drawing.Size(80, 16)
        Me.chkCompleted.TabIndex = 9
        Me.chkCompleted.Text = "Completed"
        '
        'cmdOk
        '
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOk.Location = New System.Drawing.Point(104, 224)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(56, 23)
        Me.cmdOk.TabIndex = 10
        Me.cmdOk.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(168, 224)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(56, 23)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(80, 8)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(144, 20)
        Me.txtName.TabIndex = 1
        Me.txtName.Text = ""
        '
        'txtOriginator
        '
        Me.txtOriginator.Location = New System.Drawing.Point(80, 32)
        Me.txtOriginator.Name = "txtOriginator"
        Me.txtOriginator.Size = New System.Drawing.Size(144, 20)
        Me.txtOriginator.TabIndex = 2
        Me.txtOriginator.Text = ""
        '
        'txtStatus
        '
        Me.txtStatus.Location = New System.Drawing.Point(80, 56)
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.Size = New System.Drawing.Size(144, 20)
        Me.txtStatus.TabIndex = 3
        Me.txtStatus.Text = ""
        Me.txtStatus.Visible = False
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(80, 128)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(144, 20)
        Me.txtDescription.TabIndex = 6
        Me.txtDescription.Text = ""
        '
        'dtpStart
        '
        Me.dtpStart.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpStart.Location = New System.Drawing.Point(80, 152)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.Size = New System.Drawing.Size(144, 20)
        Me.dtpStart.TabIndex = 7
        '
        'dtpEnd
        '
        Me.dtpEnd.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpEnd.Location = New System.Drawing.Point(80, 176)
        Me.dtpEnd.Name = "dtpEnd"
        Me.dtpEnd.Size = New System.Drawing.Size(144, 20)
        Me.dtpEnd.TabIndex = 8
        '
        'nudOpportunity
        '
        Me.nudOpportunity.Location = New System.Drawing.Point(80, 104)
        Me.nudOpportunity.Name = "nudOpportunity"
        Me.nudOpportunity.Size = New System.Drawing.Size(144, 20)
        Me.nudOpportunity.TabIndex = 5
        '
        'nudTurnOver
        '
        Me.nudTurnOver.Location = New System.Drawing.Point(80, 80)
        Me.nudTurnOver.Maximum = New Decimal(New Integer() {1410065408, 2, 0, 0})
        Me.nudTurnOver.Name = "nudTurnOver"
        Me.nudTurnOver.Size = New System.Drawing.Size(144, 20)
        Me.nudTurnOver.TabIndex = 4
        '
        'txtToegewezen
        '
        Me.txtToegewezen.Location = New System.Drawing.Point(96, 200)
        Me.txtToegewezen.Name = "txtToegewezen"
        Me.txtToegewezen.Size = New System.Drawing.Size(16, 20)
        Me.txtToegewezen.TabIndex = 20
        Me.txtToegewezen.Text = ""
        Me.txtToegewezen.Visible = False
        '
        'txtWerknummer
        '
        Me.txtWerknummer.Location = New System.Drawing.Point(64, 200)
        Me.txtWerknummer.Name = "txtWerknummer"
        Me.txtWerknummer.Size = New System.Drawing.Size(24, 20)
        Me.txtWerknummer.TabIndex = 18
        Me.txtWerknummer.Text = ""
        Me.txtWerknummer.Visible = False
        '
        'lblToegewezen
        '
        Me.lblToegewezen.Location = New System.Drawing.Point(8, 248)
        Me.lblToegewezen.Name = "lblToegewezen"
        Me.lblToegewezen.Size = New System.Drawing.Size(96, 16)
        Me.lblToegewezen.TabIndex = 19
        Me.lblToegewezen.Text = "Toegewezen aan:"
        Me.lblToegewezen.Visible = False
        '
        'lblWerknummer
        '
        Me.lblWerknummer.Location = New System.Drawing.Point(8, 224)
        Me.lblWerknummer.Name = "lblWerknummer"
        Me.lblWerknummer.Size = New System.Drawing.Size(80, 16)
        Me.lblWerknummer.TabIndex = 17
        Me.lblWerknummer.Text = "Werknummer:"
        Me.lblWerknummer.Visible = False
        '
        'cmbStatusId
        '
        Me.cmbStatusId.Items.AddRange(New Object() {"Aanvraag", "Offerte", "Opdracht", "Vervallen"})
        Me.cmbStatusId.Location = New System.Drawing.Point(8, 200)
        Me.cmbStatusId.Name = "cmbStatusId"
        Me.cmbStatusId.Size = New System.Drawing.Size(48, 21)
        Me.cmbStatusId.TabIndex = 21
        Me.cmbStatusId.Visible = False
        '
        'frmAddProject
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(232, 255)
        Me.Controls.Add(Me.cmbStatusId)
        Me.Controls.Add(Me.txtToegewezen)
        Me.Controls.Add(Me.txtWerknummer)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.txtStatus)
        Me.Controls.Add(Me.txtOriginator)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblToegewezen)
        Me.Controls.Add(Me.lblWerknummer)
        Me.Controls.Add(Me.nudTurnOver)
        Me.Controls.Add(Me.nudOpportunity)
        Me.Controls.Add(Me.dtpEnd)
        Me.Controls.Add(Me.dtpStart)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.chkCompleted)
        Me.Controls.Add(Me.lblEndDate)
        Me.Controls.Add(Me.lblStartDate)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.lblOpportunity)
        Me.Controls.Add(Me.lblTurnover)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblOriginator)
        Me.Controls.Add(Me.lblName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmAddProject"
        Me.Text = "Project"
        CType(Me.nudOpportunity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTurnOver, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
