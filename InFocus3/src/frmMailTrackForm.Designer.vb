Option Strict Off
Option Explicit On 

Partial Friend Class frmMailTrackForm
    Inherits InFocus3.frmItemTrackForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose( )
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents fraMailData As System.Windows.Forms.GroupBox
    Public WithEvents lblFrom As System.Windows.Forms.Label
    Public WithEvents lblTo As System.Windows.Forms.Label
    Public WithEvents lblSubject As System.Windows.Forms.Label
    Public WithEvents txtFrom As System.Windows.Forms.TextBox
    Public WithEvents txtTo As System.Windows.Forms.TextBox
    Public WithEvents txtSubject As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough( )> _
    Private Sub InitializeComponent( )
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMailTrackForm))
        Me.fraMailData = New System.Windows.Forms.GroupBox
        Me.txtSubject = New System.Windows.Forms.TextBox
        Me.txtTo = New System.Windows.Forms.TextBox
        Me.txtFrom = New System.Windows.Forms.TextBox
        Me.lblSubject = New System.Windows.Forms.Label
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.fraMailData.SuspendLayout( )
        Me.SuspendLayout( )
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
        'fraMailData
        '
        Me.fraMailData.Controls.Add(Me.txtSubject)
        Me.fraMailData.Controls.Add(Me.txtTo)
        Me.fraMailData.Controls.Add(Me.txtFrom)
        Me.fraMailData.Controls.Add(Me.lblSubject)
        Me.fraMailData.Controls.Add(Me.lblTo)
        Me.fraMailData.Controls.Add(Me.lblFrom)
        Me.fraMailData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fraMailData.Location = New System.Drawing.Point(8, 0)
        Me.fraMailData.Name = "fraMailData"
        Me.fraMailData.Size = New System.Drawing.Size(344, 120)
        Me.fraMailData.TabIndex = 13
        Me.fraMailData.TabStop = False
        Me.fraMailData.Text = "E-Mail Data"
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(56, 88)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(280, 20)
        Me.txtSubject.TabIndex = 5
        Me.txtSubject.Text = ""
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(56, 56)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(280, 20)
        Me.txtTo.TabIndex = 4
        Me.txtTo.Text = ""
        '
        'txtFrom
        '
        Me.txtFrom.Location = New System.Drawing.Point(56, 24)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(280, 20)
        Me.txtFrom.TabIndex = 3
        Me.txtFrom.Text = ""
        '
        'lblSubject
        '
        Me.lblSubject.Location = New System.Drawing.Point(8, 88)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(48, 16)
        Me.lblSubject.TabIndex = 2
        Me.lblSubject.Text = "Subject:"
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(8, 56)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(32, 16)
        Me.lblTo.TabIndex = 1
        Me.lblTo.Text = "To:"
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(8, 24)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(48, 24)
        Me.lblFrom.TabIndex = 0
        Me.lblFrom.Text = "From:"
        '
        'frmMailTrackForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.Controls.Add(Me.fraMailData)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMailTrackForm"
        Me.Text = "Track E-Mail"
        Me.Controls.SetChildIndex(Me.fraMailData, 0)
        Me.Controls.SetChildIndex(Me.cmdOk, 0)
        Me.Controls.SetChildIndex(Me.cmdCancel, 0)
        Me.Controls.SetChildIndex(Me.fraTrackData, 0)
        Me.fraMailData.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
