Partial Class frmTaskTrackForm
    Inherits InFocus3.frmItemTrackForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Public WithEvents lblSubject As System.Windows.Forms.Label
    Public WithEvents txtSubject As System.Windows.Forms.TextBox
    Public WithEvents lblContact As System.Windows.Forms.Label
    Public WithEvents txtContact As System.Windows.Forms.TextBox
    Public WithEvents fraTaskData As System.Windows.Forms.GroupBox
    Public WithEvents txtOwner As System.Windows.Forms.TextBox
    Public WithEvents lblOwner As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTaskTrackForm))
        Me.fraTaskData = New System.Windows.Forms.GroupBox
        Me.txtSubject = New System.Windows.Forms.TextBox
        Me.txtContact = New System.Windows.Forms.TextBox
        Me.txtOwner = New System.Windows.Forms.TextBox
        Me.lblSubject = New System.Windows.Forms.Label
        Me.lblContact = New System.Windows.Forms.Label
        Me.lblOwner = New System.Windows.Forms.Label
        Me.fraTaskData.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblProject
        '
        Me.lblProject.Name = "lblProject"
        '
        'cmdCancel
        '
        Me.cmdCancel.Name = "cmdCancel"
        '
        'fraTrackData
        '
        Me.fraTrackData.Name = "fraTrackData"
        '
        'lblCompany
        '
        Me.lblCompany.Name = "lblCompany"
        '
        'cmdOk
        '
        Me.cmdOk.Name = "cmdOk"
        '
        'fraTaskData
        '
        Me.fraTaskData.Controls.Add(Me.txtSubject)
        Me.fraTaskData.Controls.Add(Me.txtContact)
        Me.fraTaskData.Controls.Add(Me.txtOwner)
        Me.fraTaskData.Controls.Add(Me.lblSubject)
        Me.fraTaskData.Controls.Add(Me.lblContact)
        Me.fraTaskData.Controls.Add(Me.lblOwner)
        Me.fraTaskData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fraTaskData.Location = New System.Drawing.Point(8, 0)
        Me.fraTaskData.Name = "fraTaskData"
        Me.fraTaskData.Size = New System.Drawing.Size(344, 120)
        Me.fraTaskData.TabIndex = 13
        Me.fraTaskData.TabStop = False
        Me.fraTaskData.Text = "Task Data"
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(56, 88)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(280, 20)
        Me.txtSubject.TabIndex = 5
        Me.txtSubject.Text = ""
        '
        'txtContact
        '
        Me.txtContact.Location = New System.Drawing.Point(56, 56)
        Me.txtContact.Name = "txtContact"
        Me.txtContact.Size = New System.Drawing.Size(280, 20)
        Me.txtContact.TabIndex = 4
        Me.txtContact.Text = ""
        '
        'txtOwner
        '
        Me.txtOwner.Location = New System.Drawing.Point(56, 24)
        Me.txtOwner.Name = "txtOwner"
        Me.txtOwner.Size = New System.Drawing.Size(280, 20)
        Me.txtOwner.TabIndex = 3
        Me.txtOwner.Text = ""
        '
        'lblSubject
        '
        Me.lblSubject.Location = New System.Drawing.Point(8, 88)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(48, 16)
        Me.lblSubject.TabIndex = 2
        Me.lblSubject.Text = "Subject:"
        '
        'lblContact
        '
        Me.lblContact.Location = New System.Drawing.Point(8, 56)
        Me.lblContact.Name = "lblContact"
        Me.lblContact.Size = New System.Drawing.Size(48, 16)
        Me.lblContact.TabIndex = 1
        Me.lblContact.Text = "Contact:"
        '
        'lblOwner
        '
        Me.lblOwner.Location = New System.Drawing.Point(8, 24)
        Me.lblOwner.Name = "lblOwner"
        Me.lblOwner.Size = New System.Drawing.Size(48, 24)
        Me.lblOwner.TabIndex = 0
        Me.lblOwner.Text = "Owner:"
        '
        'frmTaskTrackForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.Controls.Add(Me.fraTaskData)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTaskTrackForm"
        Me.Text = "Track Task"
        Me.Controls.SetChildIndex(Me.fraTaskData, 0)
        Me.Controls.SetChildIndex(Me.cmdOk, 0)
        Me.Controls.SetChildIndex(Me.cmdCancel, 0)
        Me.Controls.SetChildIndex(Me.fraTrackData, 0)
        Me.fraTaskData.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
