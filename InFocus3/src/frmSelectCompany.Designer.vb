Partial Public Class frmSelectCompany
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents txtQuery As System.Windows.Forms.TextBox
    Friend WithEvents lstCompanies As System.Windows.Forms.ListBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents ttpQuery As System.Windows.Forms.ToolTip
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.txtQuery = New System.Windows.Forms.TextBox
        Me.lstCompanies = New System.Windows.Forms.ListBox
        Me.cmdOk = New System.Windows.Forms.Button
        Me.ttpQuery = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'txtQuery
        '
        Me.txtQuery.Location = New System.Drawing.Point(8, 8)
        Me.txtQuery.Name = "txtQuery"
        Me.txtQuery.Size = New System.Drawing.Size(216, 20)
        Me.txtQuery.TabIndex = 2
        Me.txtQuery.Text = ""
        Me.ttpQuery.SetToolTip(Me.txtQuery, "Type the start of the company name here to quickly find it")
        '
        'lstCompanies
        '
        Me.lstCompanies.Location = New System.Drawing.Point(8, 40)
        Me.lstCompanies.Name = "lstCompanies"
        Me.lstCompanies.Size = New System.Drawing.Size(216, 160)
        Me.lstCompanies.TabIndex = 3
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(160, 208)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(64, 24)
        Me.cmdOk.TabIndex = 4
        Me.cmdOk.Text = "OK"
        '
        'frmSelectCompany
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(232, 237)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lstCompanies)
        Me.Controls.Add(Me.txtQuery)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSelectCompany"
        Me.Text = "Select Company"
        Me.ResumeLayout(False)

    End Sub
End Class
