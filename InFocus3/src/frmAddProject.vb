''' <summary>
''' Dialog that either inserts a new project row or updates an existing one, depending on ProjectId,
''' which the caller must set before the user presses OK. A value of -1 selects insert; any other
''' value is used as the proj_id in the update's WHERE clause. On OK the name is required, new names
''' are checked for duplicates, and one SQL statement is built from the controls and run through
''' Addin.IfDb. The owning form is then told to refresh its data before this dialog closes. The two
''' Validating handlers keep focus on a numeric box whose value is outside its Minimum and Maximum.
''' </summary>
Friend Class frmAddProject
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Contains project id
    Private mProjId As Integer
    Public Property ProjectId() As Integer
        Get
            ProjectId = mProjId
        End Get
        Set(ByVal Value As Integer)
            mProjId = Value
        End Set
    End Property

    'Add or change project
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Dim sql As String
        If txtName.Text = "" Then
            MessageBox.Show("Project must have a name", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' -1 means add; the field starts at 0, so a caller that never sets ProjectId sends an
        ' update for proj_id 0.
        If mProjId = -1 Then
            ' Only the insert path checks for a duplicate name; renaming through the update path
            ' is not checked here.
            If CInt(Addin.IfDb.Scalar("SELECT COUNT(*) FROM project WHERE name = '" _
            & Database.ConvertString(txtName.Text, "") & "'")) > 0 Then
                MessageBox.Show("A project with this name already exists, please select a different name", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' For an insert, empty text fields get "<?>" as the ConvertString fallback, while the
            ' update passes an empty string. Dates and the checkbox state are joined as their
            ' default string forms.
            sql = "INSERT INTO project (name, originator, status, turnover, opportunity, description, startdate, enddate, completed) VALUES ('" _
            & Database.ConvertString(txtName.Text, "<?>") _
            & "', '" & Database.ConvertString(txtOriginator.Text, "<?>") _
            & "', '" & Database.ConvertString(txtStatus.Text, "<?>") _
            & "', " & Database.ConvertNumber(nudTurnOver.Text, 0) _
            & ", " & Database.ConvertNumber(nudOpportunity.Text, 0) _
            & ", '" & Database.ConvertString(txtDescription.Text, "<?>") _
            & "', '" & dtpStart.Value _
            & "', '" & dtpEnd.Value _
            & "', " & chkCompleted.Checked _
            & ")"
        Else
            sql = "UPDATE project SET name = '" & Database.ConvertString(txtName.Text, "") _
            & "', originator = '" & Database.ConvertString(txtOriginator.Text, "") _
            & "', status = '" & Database.ConvertString(txtStatus.Text, "") _
            & "', turnover = " & Database.ConvertNumber(nudTurnOver.Text, 0) _
            & ", opportunity = " & Database.ConvertNumber(nudOpportunity.Text, 0) _
            & ", description = '" & Database.ConvertString(txtDescription.Text, "") _
            & "', startdate = '" & dtpStart.Value _
            & "', enddate = '" & dtpEnd.Value _
            & "', completed = " & chkCompleted.Checked _
            & " WHERE proj_id = " & mProjId
        End If
        Addin.IfDb.Execute(sql)
        Dim frm As frmProjects
        ' Owner must be a frmProjects, and UpdateAdapter runs only after the statement has
        ' executed, so its list reloads with the change.
        frm = Owner
        frm.UpdateAdapter()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    'Validate user input, turnover should be within range
    Private Sub nudTurnOver_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudTurnOver.Validating
        ' Setting e.Cancel keeps focus in the box until the value is back within range.
        If nudTurnOver.Value < nudTurnOver.Minimum Or nudTurnOver.Value > nudTurnOver.Maximum Then
            MessageBox.Show("Not a valid percentage", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            e.Cancel = True
        End If
    End Sub

    'Validate user input, opportunity should be a percentage
    Private Sub nudOpportunity_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudOpportunity.Validating
        If nudOpportunity.Value < nudOpportunity.Minimum Or nudOpportunity.Value > nudOpportunity.Maximum Then
            MessageBox.Show("Not a valid percentage", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            e.Cancel = True
        End If
    End Sub

End Class
