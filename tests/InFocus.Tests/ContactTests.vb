Imports OL = Microsoft.Office.Interop.Outlook

' Editing a contact from the contacts folder (O10): its buttons, and the company questions when it closes.
Public Class ContactTests
    Implements IDisposable
    Private ReadOnly mContacts As New List(Of OL.ContactItem)

    ' The contacts go, so that other tests see the contacts folder as they left it.
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each c As OL.ContactItem In mContacts
            c.Delete()
        Next
    End Sub

    Private Shared Function Companies() As List(Of String)
        Dim list As New List(Of String)
        Dim r = InFocus3.Addin.IfDb.Query("SELECT name FROM company ORDER BY name")
        While r.Read()
            list.Add(r.GetString(0))
        End While
        r.Close()
        Return list
    End Function

    Private Function AddContact(ByVal app As OL.Application, ByVal name As String, ByVal company As String) As OL.ContactItem
        Dim contact As OL.ContactItem = CType(app.CreateItem(OL.OlItemType.olContactItem), OL.ContactItem)
        contact.FullName = name
        contact.CompanyName = company
        contact.Save()
        mContacts.Add(contact)
        Return contact
    End Function

    ''' <summary>Opens the contact, gives it the company, saves and closes it; returns the questions asked.</summary>
    Private Shared Function ChangeCompany(ByVal app As OL.Application, ByVal contact As OL.ContactItem, ByVal company As String, ByVal answer As DialogResult) As List(Of String)
        contact.Display()
        contact.CompanyName = company
        contact.Save()
        Return Answering(Sub() app.ActiveInspector().Close(OL.OlInspectorClose.olSave), Reply(answer))
    End Function

    <Fact>
    Public Sub RenamingTheCompanyOfAContactRenamesItForTheOtherContactsToo()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            InFocus3.Addin.IfDb.AddCompany("Acme")
            Dim ann As OL.ContactItem = AddContact(app, "Ann Lee", "Acme")
            Dim bob As OL.ContactItem = AddContact(app, "Bob Ray", "Acme")
            ann.Display()
            Dim buttons = app.ActiveInspector().CommandBars.Item("InFocus").Controls.Cast(Of Office.CommandBarControl)().Select(Function(c) c.Caption)
            Assert.Equal({"&Trackview", "&Word"}, buttons)
            app.ActiveInspector().Close(OL.OlInspectorClose.olSave)
            Dim asked As List(Of String) = ChangeCompany(app, ann, "Acme Ltd", DialogResult.Yes)
            Assert.StartsWith("The company name you have entered is new", asked.Single())
            Assert.Equal({"Acme Ltd"}, Companies())
            Assert.Equal("Acme Ltd", bob.CompanyName)
            Assert.True(bob.Saved)
        Finally
            QuitOutlook(app)
        End Try
    End Sub

    <Fact>
    Public Sub ChangingTheCompanyAddsMergesOrDeletesAsAnswered()
        Configured()
        Dim app As OL.Application = StartOutlook()
        Try
            InFocus3.Addin.IfDb.AddCompany("Acme")
            InFocus3.Addin.IfDb.AddCompany("Beta")
            Dim ann As OL.ContactItem = AddContact(app, "Ann Lee", "")
            Dim bob As OL.ContactItem = AddContact(app, "Bob Ray", "Acme")
            Assert.Empty(ChangeCompany(app, ann, "Gamma", DialogResult.Yes)) ' a first company is added unasked
            Assert.Equal({"Acme", "Beta", "Gamma"}, Companies())
            ChangeCompany(app, ann, "Delta", DialogResult.No) ' not renamed: added beside
            Assert.Equal({"Acme", "Beta", "Delta", "Gamma"}, Companies())
            Assert.StartsWith("Would you like to merge 'Acme' and 'Beta'", ChangeCompany(app, bob, "Beta", DialogResult.No).Single())
            Assert.Equal(4, Companies().Count)
            ChangeCompany(app, bob, "Acme", DialogResult.Yes) ' merged Beta into Acme
            Assert.Equal({"Acme", "Delta", "Gamma"}, Companies())
            Assert.StartsWith("Would you like to delete 'Acme'", ChangeCompany(app, bob, "", DialogResult.Yes).Single())
            Assert.Equal({"Delta", "Gamma"}, Companies())
        Finally
            QuitOutlook(app)
        End Try
    End Sub
End Class
