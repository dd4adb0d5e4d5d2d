<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmExcelTrackForm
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
    Public WithEvents fraDocData As System.Windows.Forms.GroupBox
    Public WithEvents lblContact As System.Windows.Forms.Label
    Public WithEvents txtContact As System.Windows.Forms.TextBox
    Public WithEvents lblTitle As System.Windows.Forms.Label
    Public WithEvents lblAuthor As System.Windows.Forms.Label
    Public WithEvents txtTitle As System.Windows.Forms.TextBox
    Public WithEvents txtAuthor As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmExcelTrackForm))
        Me.fraDocData = New System.Windows.Forms.GroupBox()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.txtContact = New System.Windows.Forms.TextBox()
        Me.txtAuthor = New System.Windows.Forms.TextBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblContact = New System.Windows.Forms.Label()
        Me.lblAuthor = New System.Windows.Forms.Label()
        Me.fraDocData.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.Name = "cmdOk"
        '
        'lblProject
        '
        Me.lblProject.Name = "lblProject"
        '
        'lblCompany
        '
        Me.lblCompany.Name = "lblCompany"
        '
        'fraTrackData
        '
        Me.fraTrackData.Name = "fraTrackData"
        '
        'cmdCancel
        '
        Me.cmdCancel.Name = "cmdCancel"
        '
        'fraDocData
        '
        Me.fraDocData.Controls.Add(Me.txtTitle)
        Me.fraDocData.Controls.Add(Me.txtContact)
        Me.fraDocData.Controls.Add(Me.txtAuthor)
        Me.fraDocData.Controls.Add(Me.lblTitle)
        Me.fraDocData.Controls.Add(Me.lblContact)
        Me.fraDocData.Controls.Add(Me.lblAuthor)
        Me.fraDocData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fraDocData.Location = New System.Drawing.Point(8, 0)
        Me.fraDocData.Name = "fraDocData"
        Me.fraDocData.Size = New System.Drawing.Size(344, 120)
        Me.fraDocData.TabIndex = 13
        Me.fraDocData.TabStop = False
        Me.fraDocData.Text = "Document Data"
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(56, 88)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(280, 20)
        Me.txtTitle.TabIndex = 5
        Me.txtTitle.Text = ""
        '
        'txtContact
        '
        Me.txtContact.Location = New System.Drawing.Point(56, 56)
        Me.txtContact.Name = "txtContact"
        Me.txtContact.Size = New System.Drawing.Size(280, 20)
        Me.txtContact.TabIndex = 4
        Me.txtContact.Text = ""
        '
        'txtAuthor
        '
        Me.txtAuthor.Location = New System.Drawing.Point(56, 24)
        Me.txtAuthor.Name = "txtAuthor"
        Me.txtAuthor.Size = New System.Drawing.Size(280, 20)
        Me.txtAuthor.TabIndex = 3
        Me.txtAuthor.Text = ""
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(8, 88)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(48, 16)
        Me.lblTitle.TabIndex = 2
        Me.lblTitle.Text = "Title:"
        '
        'lblContact
        '
        Me.lblContact.Location = New System.Drawing.Point(8, 56)
        Me.lblContact.Name = "lblContact"
        Me.lblContact.Size = New System.Drawing.Size(48, 16)
        Me.lblContact.TabIndex = 1
        Me.lblContact.Text = "Contact:"
        '
        'lblAuthor
        '
        Me.lblAuthor.Location = New System.Drawing.Point(8, 24)
        Me.lblAuthor.Name = "lblAuthor"
        Me.lblAuthor.Size = New System.Drawing.Size(48, 24)
        Me.lblAuthor.TabIndex = 0
        Me.lblAuthor.Text = "Author:"
        '
        'frmExcelTrackForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(354, 343)
        Me.Controls.Add(Me.fraDocData)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmExcelTrackForm"
        Me.Text = "Track Workbook"
        Me.Controls.SetChildIndex(Me.fraDocData, 0)
        Me.Controls.SetChildIndex(Me.cmdOk, 0)
        Me.Controls.SetChildIndex(Me.cmdCancel, 0)
        Me.Controls.SetChildIndex(Me.fraTrackData, 0)
        Me.fraDocData.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
End Class
