<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmAppTrackForm
    Inherits InFocus3.frmItemTrackForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Public WithEvents lblSubject As System.Windows.Forms.Label
    Public WithEvents txtSubject As System.Windows.Forms.TextBox
    Public WithEvents fraAppData As System.Windows.Forms.GroupBox
    Public WithEvents lblContact As System.Windows.Forms.Label
    Public WithEvents lblCreator As System.Windows.Forms.Label
    Public WithEvents txtContact As System.Windows.Forms.TextBox
    Public WithEvents txtCreator As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAppTrackForm))
        Me.fraAppData = New System.Windows.Forms.GroupBox
        Me.txtSubject = New System.Windows.Forms.TextBox
        Me.txtContact = New System.Windows.Forms.TextBox
        Me.txtCreator = New System.Windows.Forms.TextBox
        Me.lblSubject = New System.Windows.Forms.Label
        Me.lblContact = New System.Windows.Forms.Label
        Me.lblCreator = New System.Windows.Forms.Label
        Me.fraAppData.SuspendLayout()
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
        'fraAppData
        '
        Me.fraAppData.Controls.Add(Me.txtSubject)
        Me.fraAppData.Controls.Add(Me.txtContact)
        Me.fraAppData.Controls.Add(Me.txtCreator)
        Me.fraAppData.Controls.Add(Me.lblSubject)
        Me.fraAppData.Controls.Add(Me.lblContact)
        Me.fraAppData.Controls.Add(Me.lblCreator)
        Me.fraAppData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fraAppData.Location = New System.Drawing.Point(8, 0)
        Me.fraAppData.Name = "fraAppData"
        Me.fraAppData.Size = New System.Drawing.Size(344, 120)
        Me.fraAppData.TabIndex = 13
        Me.fraAppData.TabStop = False
        Me.fraAppData.Text = "Appointment Data"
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
        'txtCreator
        '
        Me.txtCreator.Location = New System.Drawing.Point(56, 24)
        Me.txtCreator.Name = "txtCreator"
        Me.txtCreator.Size = New System.Drawing.Size(280, 20)
        Me.txtCreator.TabIndex = 3
        Me.txtCreator.Text = ""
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
        'lblCreator
        '
        Me.lblCreator.Location = New System.Drawing.Point(8, 24)
        Me.lblCreator.Name = "lblCreator"
        Me.lblCreator.Size = New System.Drawing.Size(48, 24)
        Me.lblCreator.TabIndex = 0
        Me.lblCreator.Text = "Creator:"
        '
        'frmAppTrackForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.Controls.Add(Me.fraAppData)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAppTrackForm"
        Me.Text = "Track Appointment"
        Me.Controls.SetChildIndex(Me.fraAppData, 0)
        Me.Controls.SetChildIndex(Me.cmdOk, 0)
        Me.Controls.SetChildIndex(Me.cmdCancel, 0)
        Me.Controls.SetChildIndex(Me.fraTrackData, 0)
        Me.fraAppData.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
End Class
