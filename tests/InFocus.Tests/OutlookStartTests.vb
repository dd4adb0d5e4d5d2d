Imports OL = Microsoft.Office.Interop.Outlook

' The add-in's start in Outlook (O1), its trial rules, and the company list following the selected contact (O2).
Public Class OutlookStartTests
    <Fact>
    Public Sub StartPutsTheInFocusBarWithTheCompaniesInTheExplorer()
        Sql(Configured(), "INSERT INTO company (name) VALUES (@p0), (@p1)", "Beta", "Acme")
        Dim app As OL.Application = StartOutlook()
        Try
            Dim bar As Office.CommandBar = InFocusBar(app)
            Assert.True(bar.Visible)
            Dim companies As Office.CommandBarComboBox = bar.Controls.OfType(Of Office.CommandBarComboBox)().Single()
            ' ListCount counts the entries and List is indexed from 1, so the range 1..ListCount
            ' reads every entry; they were inserted as Beta then Acme, and the test expects them
            ' back sorted by name.
            Assert.Equal({"Acme", "Beta"}, Enumerable.Range(1, companies.ListCount).Select(Function(i) companies.List(i)))
            ' The box starts on the first name in sorted order, here Acme.
            Assert.Equal("Acme", companies.Text)
            ' Controls is indexed from 1, so this is the bar's first control.
            Assert.True(CType(bar.Controls(1), Office.CommandBarButton).Enabled) ' Trackview
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub AnExpiredOrFutureTrialAsksForAKeyAndOtherwiseStaysShut()
        Dim path As String = Configured()
        ' A start 20 days back is past the trial, since 14 days back still leaves one day (checked
        ' below); a start 10 days ahead is one the clock has not reached yet.
        For Each start As Date In {Today.AddDays(-20), Today.AddDays(10)}
            SetTrialStart(path, start)
            Dim seen As New List(Of String)
            ' The reply records that a dialog opened and answers No to it, so no key is given and
            ' the add-in must not build its bar.
            Dim app As OL.Application = StartOutlook(
                Sub(f)
                    seen.Add("asked")
                    f.DialogResult = DialogResult.No
                End Sub)
            Assert.Equal({"asked"}, seen)
            Assert.Null(InFocusBar(app))
            QuitOutlook(app)
        Next
        SetTrialStart(path, Today.AddDays(-14)) ' the last day of the trial
        Dim running As OL.Application = StartOutlook()
        Assert.NotNull(InFocusBar(running))
        Assert.Equal(1, InFocus3.Addin.IfDaysLeft)
        QuitOutlook(running)
    End Sub

    <Fact>
    Public Sub TheUpgradeFormRefusesAWrongKey()
        Dim path As String = Configured()
        ' Thirty days back is past the trial, so the start opens the key question.
        SetTrialStart(path, Today.AddDays(-30))
        Dim messages As New List(Of String)
        ' Yes to the key question opens the upgrade form, which the second reply fills in.
        Dim app As OL.Application = StartOutlook(
            Reply(DialogResult.Yes),
            Sub(f)
                Dim upgrade As InFocus3.frmUpgrade = CType(f, InFocus3.frmUpgrade)
                upgrade.txtCompany.Text = "Acme"
                upgrade.txtKey.Text = "1234567890"
                ' This inner Answering takes over while the upgrade form is open: it answers the
                ' refusal message with OK and returns its text, which must be the only message
                ' seen.
                messages.AddRange(Answering(Sub() upgrade.cmdUpgrade.PerformClick(), Reply(DialogResult.OK)))
                ' Cancelling the upgrade form with no valid key leaves the add-in without its bar.
                upgrade.cmdCancel.PerformClick()
            End Sub)
        Assert.Equal({"This combination of company name and upgrade key is invalid. Please check for typos."}, messages)
        Assert.Null(InFocusBar(app))
        QuitOutlook(app)
    End Sub

    <Fact>
    Public Sub SelectingAContactPutsItsCompanyInTheList()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            ' Acme sorts before Zenith, so the box showing Zenith below can only come from the
            ' selected contact.
            InFocus3.Addin.IfDb.AddCompany("Acme")
            InFocus3.Addin.IfDb.AddCompany("Zenith")
            Dim contact As OL.ContactItem = CType(app.CreateItem(OL.OlItemType.olContactItem), OL.ContactItem)
            contact.FullName = "Ann Lee"
            contact.CompanyName = "Zenith"
            contact.Save()
            ' Last takes the explorer window opened most recently, which is the one StartOutlook
            ' just showed.
            Dim window As Form = Application.OpenForms.OfType(Of StandIn.ExplorerWindow)().Last()
            Dim tree As TreeView = window.Controls.OfType(Of TreeView)().Single()
            ' The first root node holds the store's folders; picking its Contacts child fills the
            ' list with contacts.
            tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Contacts")
            Dim list As ListView = window.Controls.OfType(Of ListView)().Single()
            ' Selecting the first listed contact should switch the company box to that contact's
            ' company.
            list.Items(0).Selected = True
            Dim companies As Office.CommandBarComboBox = InFocusBar(app).Controls.OfType(Of Office.CommandBarComboBox)().Single()
            Assert.Equal("Zenith", companies.Text)
        Finally
            QuitOutlook(app)
        End Try
    End Sub
End Class
