' Lets the user raise the add-in's license count with an upgrade key bound to a company name.
' Loading shows the current count and fills the company box, locking the box once a company is
' stored in the database. Upgrading checks the key, stores the company once, and saves the key
' under a row named for the old count. It then raises Addin.IfLicenseCount and closes with OK.
Partial Class frmUpgrade

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmUpgrade_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Addin.IfLicenseCount > 0 Then
            lblCurrent.Text = "You currently have a " & Addin.IfLicenseCount & "-user license."
        Else
            lblCurrent.Text = "InFocus is currently unlicensed."
        End If

        ' A stored company cannot be changed here; the registered name is offered for editing only
        ' when no company is stored yet.
        If Addin.IfDbCompany = "" Then
            txtCompany.Text = Addin.IfRegCompany
        Else
            txtCompany.Text = Addin.IfDbCompany
            txtCompany.Enabled = False
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub cmdUpgrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpgrade.Click
        Dim i As Integer
        Dim Key As Integer

        If txtCompany.Text = "" Then
            MessageBox.Show("You must enter a company name.")
            Exit Sub
        ElseIf txtKey.Text = "" Then
            MessageBox.Show("You must enter a key.")
            Exit Sub
        End If

        ' The result of CheckKey is added to the current count. A zero result leaves the sum equal
        ' to the count and is rejected; for example, 5 plus 10 gives a 15-user license.
        Key = Addin.IfLicenseCount + Encryption.CheckKey(Addin.IfLicenseCount, txtKey.Text, txtCompany.Text)
        If Key = Addin.IfLicenseCount Then
            MessageBox.Show("This combination of company name and upgrade key is invalid. Please check for typos.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        Else
            If Addin.IfDbCompany = "" Then
                Addin.IfDb.Execute("INSERT INTO setupdata (folder, storeid) VALUES ('company', '" & txtCompany.Text.Replace("'", "''") & "')")
                Addin.IfDbCompany = txtCompany.Text
            End If

            ' The key row is named for the count before the upgrade, such as folder key5 at 5
            ' users. It is updated if present and inserted otherwise.
            i = Addin.IfDb.Scalar("SELECT COUNT(*) FROM setupdata WHERE folder = 'key" & Addin.IfLicenseCount & "'")
            If i > 0 Then
                Addin.IfDb.Execute("UPDATE setupdata SET entryid='" & txtKey.Text.Replace("'", "''") & "' WHERE folder = 'key" & Addin.IfLicenseCount & "'")
            Else
                Addin.IfDb.Execute("INSERT INTO setupdata (folder, storeid, entryid) VALUES ('key" & Addin.IfLicenseCount & "', " & Addin.IfLicenseCount & ", '" & txtKey.Text.Replace("'", "''") & "')")
            End If

            ' The count is raised only after the key row is written, because that row's name uses
            ' the old count.
            Addin.IfLicenseCount = Key
            MessageBox.Show("Thank you for upgrading your license. You now have a " & Addin.IfLicenseCount & "-user license.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
