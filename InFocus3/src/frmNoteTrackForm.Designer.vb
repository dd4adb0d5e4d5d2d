Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Partial Class frmNoteTrackForm
    Inherits frmItemTrackForm

#Region "Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As IContainer

    Public WithEvents fraNoteData As GroupBox
    Public WithEvents txtText As TextBox
    Public WithEvents txtCreator As TextBox
    Public WithEvents lblText As Label
    Public WithEvents lblFrom As Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmNoteTrackForm))
        Me.fraNoteData = New System.Windows.Forms.GroupBox
        Me.txtText = New System.Windows.Forms.TextBox
        Me.txtCreator = New System.Windows.Forms.TextBox
        Me.lblText = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.fraNoteData.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCompany
        '
        Me.lblCompany.Name = "lblCompany"
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(8, 336)
        Me.cmdOk.Name = "cmdOk"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(64, 336)
        Me.cmdCancel.Name = "cmdCancel"
        '
        'fraTrackData
        '
        Me.fraTrackData.Location = New System.Drawing.Point(8, 152)
        Me.fraTrackData.Name = "fraTrackData"
        '
        'lblProject
        '
        Me.lblProject.Name = "lblProject"
        '
        'fraNoteData
        '
        Me.fraNoteData.BackColor = System.Drawing.SystemColors.Control
        Me.fraNoteData.Controls.Add(Me.txtText)
        Me.fraNoteData.Controls.Add(Me.txtCreator)
        Me.fraNoteData.Controls.Add(Me.lblText)
        Me.fraNoteData.Controls.Add(Me.lblFrom)
        Me.fraNoteData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fraNoteData.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraNoteData.Location = New System.Drawing.Point(8, 8)
        Me.fraNoteData.Name = "fraNoteData"
        Me.fraNoteData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraNoteData.Size = New System.Drawing.Size(344, 144)
        Me.fraNoteData.TabIndex = 13
        Me.fraNoteData.TabStop = False
        Me.fraNoteData.Text = "Note Data"
        '
        'txtText
        '
        Me.txtText.AcceptsReturn = True
        Me.txtText.AutoSize = False
        Me.txtText.BackColor = System.Drawing.SystemColors.Window
        Me.txtText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtText.Location = New System.Drawing.Point(56, 48)
        Me.txtText.MaxLength = 0
        Me.txtText.Multiline = True
        Me.txtText.Name = "txtText"
        Me.txtText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtText.Size = New System.Drawing.Size(280, 88)
        Me.txtText.TabIndex = 1
        Me.txtText.Text = ""
        '
        'txtCreator
        '
        Me.txtCreator.AcceptsReturn = True
        Me.txtCreator.AutoSize = False
        Me.txtCreator.BackColor = System.Drawing.SystemColors.Window
        Me.txtCreator.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCreator.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCreator.Location = New System.Drawing.Point(56, 24)
        Me.txtCreator.MaxLength = 0
        Me.txtCreator.Name = "txtCreator"
        Me.txtCreator.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCreator.Size = New System.Drawing.Size(280, 19)
        Me.txtCreator.TabIndex = 0
        Me.txtCreator.Text = ""
        '
        'lblText
        '
        Me.lblText.BackColor = System.Drawing.SystemColors.Control
        Me.lblText.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblText.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblText.Location = New System.Drawing.Point(8, 48)
        Me.lblText.Name = "lblText"
        Me.lblText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblText.Size = New System.Drawing.Size(32, 17)
        Me.lblText.TabIndex = 11
        Me.lblText.Text = "Text:"
        '
        'lblFrom
        '
        Me.lblFrom.BackColor = System.Drawing.SystemColors.Control
        Me.lblFrom.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFrom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFrom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFrom.Location = New System.Drawing.Point(8, 24)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFrom.Size = New System.Drawing.Size(48, 17)
        Me.lblFrom.TabIndex = 7
        Me.lblFrom.Text = "Creator:"
        '
        'frmNoteTrackForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(359, 367)
        Me.Controls.Add(Me.fraNoteData)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmNoteTrackForm"
        Me.Text = "Track Note"
        Me.Controls.SetChildIndex(Me.cmdOk, 0)
        Me.Controls.SetChildIndex(Me.cmdCancel, 0)
        Me.Controls.SetChildIndex(Me.fraTrackData, 0)
        Me.Controls.SetChildIndex(Me.fraNoteData, 0)
        Me.fraNoteData.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
