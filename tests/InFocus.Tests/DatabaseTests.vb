Imports OL = Microsoft.Office.Interop.Outlook

' The add-in's database code (AddinDatabase and the licence count) on a database made by the setup, with Outlook running.
Public Class DatabaseTests
    Private Shared Function Count(ByVal path As String, ByVal table As String, ByVal column As String, ByVal value As Object) As Long
        Return CLng(Sql(path, "SELECT COUNT(*) FROM " & table & " WHERE " & column & " = @p0", value))
    End Function

    ''' <summary>
    ''' Each of these tables has comp_id and proj_id columns, which the tests use to check that
    ''' company and project changes reach the tracked items.
    ''' </summary>
    Private Shared ReadOnly ItemTables As String() = {"email", "appointment", "task", "notitie", "document"}

    <Fact>
    Public Sub CompaniesAreAddedRenamedMergedAndDeletedWithTheirItems()
        Dim path As String = Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Dim db As InFocus3.AddinDatabase = InFocus3.Addin.IfDb
            Dim acme As Integer = db.AddCompany("Acme")
            Dim beta As Integer = db.AddCompany("Beta")
            ' New companies get positive IDs that increase by one, so Beta comes straight after
            ' Acme.
            Assert.True(acme > 0 AndAlso beta = acme + 1)
            For Each table As String In ItemTables
                ' One item per table under Acme, with project 0, lets each later step be checked
                ' as an exact count of one or zero.
                Sql(path, "INSERT INTO " & table & " (comp_id, proj_id) VALUES (@p0, @p1)", acme, 0)
            Next

            db.RenameCompany("Acme", "Acme's")
            Assert.Equal(1L, Count(path, "company", "name", "Acme's"))
            ' After the merge the old name is gone, and each table's single item now carries
            ' Beta's ID.
            db.MergeCompanies("Acme's", "Beta", beta)
            Assert.Equal(0L, Count(path, "company", "name", "Acme's"))
            For Each table As String In ItemTables
                Assert.Equal(1L, Count(path, table, "comp_id", beta))
            Next
            ' Deleting Beta removes the company and every item in all five tables. The InFocus
            ' bar's company combo box must then be empty too.
            db.DeleteCompany("Beta")
            Assert.Equal(0L, CLng(Sql(path, "SELECT COUNT(*) FROM company")))
            For Each table As String In ItemTables
                Assert.Equal(0L, CLng(Sql(path, "SELECT COUNT(*) FROM " & table)))
            Next
            Assert.Equal(0, InFocusBar(app).Controls.OfType(Of Office.CommandBarComboBox)().Single().ListCount)
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub DeletingAProjectDeletesItsItemsAndTrackedItemsAreFoundByTheirOriginal()
        Dim path As String = Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            Dim db As InFocus3.AddinDatabase = InFocus3.Addin.IfDb
            ' Each table gets one item under the real project and one under project + 1, which has
            ' no project row. Deleting the project must then remove only the first item.
            Sql(path, "INSERT INTO project (name) VALUES (@p0)", "Bridge")
            Dim project As Integer = CInt(CLng(Sql(path, "SELECT proj_id FROM project")))
            For Each table As String In ItemTables
                Sql(path, "INSERT INTO " & table & " (comp_id, proj_id) VALUES (@p0, @p1)", 1, project)
                Sql(path, "INSERT INTO " & table & " (comp_id, proj_id) VALUES (@p0, @p1)", 1, project + 1)
            Next
            ' The apostrophe checks that TrackedMail handles a quote character in the value it
            ' looks up.
            Sql(path, "UPDATE email SET orig_entryid = @p0", "O'Neil")
            Sql(path, "UPDATE appointment SET orig_entryid = @p0", "app1")
            Assert.True(db.TrackedMail("O'Neil"))
            Assert.True(db.TrackedApp("app1"))
            ' "app1" is stored only in the appointment table, so the task lookup must not find it.
            Assert.False(db.TrackedTask("app1"))
            Assert.Equal(1, db.GetProjectCount())

            db.DeleteProject(project)
            Assert.Equal(0, db.GetProjectCount())
            For Each table As String In ItemTables
                Assert.Equal(0L, Count(path, table, "proj_id", project))
                Assert.Equal(1L, Count(path, table, "proj_id", project + 1))
            Next
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub KeysWithoutACompanyTakeTheRegisteredCompanyAndAWrongKeyCountsNothing()
        Dim path As String = Configured()
        ' Two key rows share the entryid "wrong" through @p2: folder key10 with storeid 10, and
        ' key2 with storeid 2.
        Sql(path, "INSERT INTO setupdata (folder, storeid, entryid) VALUES (@p0, @p1, @p2), (@p3, @p4, @p2)", "key10", "10", "wrong", "key2", "2")
        ' With a Company value in the user key, starting Outlook must write it to a setupdata row
        ' named company. The keys above must then count as no licences.
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Dynamic Solutions\InFocus").SetValue("Company", "Acme")
        Try
            Dim app As OL.Application = StartOutlook()
            QuitOutlook(app)
            Assert.Equal("Acme", CStr(Sql(path, "SELECT storeid FROM setupdata WHERE folder = @p0", "company")))
            Assert.Equal(0, InFocus3.Addin.IfLicenseCount)
        Finally
            ' The Company value is removed again whatever the outcome, so later tests start
            ' without it.
            Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Dynamic Solutions\InFocus", True).DeleteValue("Company")
        End Try
    End Sub
End Class
