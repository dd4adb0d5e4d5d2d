Imports Extensibility
Imports OL = Microsoft.Office.Interop.Outlook
Imports WD = Microsoft.Office.Interop.Word
Imports XL = Microsoft.Office.Interop.Excel

' The add-in in Word (W1 Track, W2 Merge, W3 buttons follow the documents) and Excel (E1 Track, E2).
Public Class WordExcelTests
    ''' <summary>Starts the application with the add-in as the host does (OnConnection, OnStartupComplete).</summary>
    Private Shared Function Connect(ByVal app As Object) As IDTExtensibility2
        ' Drives the add-in through IDTExtensibility2 in host order: OnConnection with the
        ' application in startup mode, then OnStartupComplete. The same empty custom array is
        ' passed to both, and AddInInst is Nothing.
        Dim addin As IDTExtensibility2 = New InFocus3.Addin()
        Dim custom As Array = New Object() {}
        addin.OnConnection(app, ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        addin.OnStartupComplete(custom)
        Return addin
    End Function

    Private Shared Function StartWord() As WD.Application
        Dim word As New WD.Application()
        ' The document is added before connecting, so Track and Merge have a document to act on.
        word.Documents.Add()
        Connect(word)
        Return word
    End Function

    ''' <summary>Quits Word as its user does: the documents close unsaved, then Word's Quit reaches the add-in.</summary>
    Private Shared Sub QuitWord(ByVal word As WD.Application)
        ' Closing every document without saving first keeps Quit from raising save prompts.
        For Each doc As WD.Document In word.Documents
            doc.Close(WD.WdSaveOptions.wdDoNotSaveChanges)
        Next
        ' The Application class exposes both a Quit method and a Quit event, so the method is
        ' called through the _Application interface.
        CType(word, WD._Application).Quit()
    End Sub

    Private Shared Function StartExcel() As XL.Application
        Dim excel As New XL.Application()
        excel.Workbooks.Add()
        Connect(excel)
        Return excel
    End Function

    Private Shared Sub QuitExcel(ByVal excel As XL.Application)
        For Each book As XL.Workbook In excel.Workbooks
            ' Close(False) discards changes without a prompt.
            book.Close(False)
        Next
        excel.Quit()
    End Sub

    ''' <summary>A running Outlook whose explorer shows the contacts folder with the one contact selected.</summary>
    Private Shared Function OutlookWithContact(ByVal name As String, ByVal company As String, ByVal address As String) As OL.Application
        Dim app As New OL.Application()
        ' The window holds a TreeView of folders and a ListView of items. Showing it gives the
        ' add-in an explorer to read the selection from.
        Dim window As Form = StandIn.ExplorerWindow.Open(app)
        window.Show()
        Dim contact As OL.ContactItem = CType(app.CreateItem(OL.OlItemType.olContactItem), OL.ContactItem)
        contact.FullName = name
        contact.CompanyName = company
        contact.MailingAddress = address
        contact.Save()
        Dim tree As TreeView = window.Controls.OfType(Of TreeView)().Single()
        ' The Contacts node is looked up under the first root node. Single throws if it is missing
        ' or duplicated.
        tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Contacts")
        ' The row whose Tag is the saved contact is selected, making it the contact Track and
        ' Merge read.
        window.Controls.OfType(Of ListView)().Single().Items.Cast(Of ListViewItem)().Single(Function(i) i.Tag Is contact).Selected = True
        Return app
    End Function

    Private Shared Function Button(ByVal bars As Office.CommandBars, ByVal caption As String) As Office.CommandBarButton
        ' The "&" marking the access key is part of the caption text. Single requires exactly one
        ' button with that caption on the bar.
        Return bars("InFocus").Controls.OfType(Of Office.CommandBarButton)().Single(Function(b) b.Caption = caption)
    End Function

    ''' <summary>A company the database already holds.</summary>
    Private Shared Sub AddCompany(ByVal path As String, ByVal name As String)
        ' Inserting straight into the database, without the add-in, so Track finds an existing
        ' company instead of adding one.
        Sql(path, "INSERT INTO company (name) VALUES (@p0)", name)
    End Sub

    ''' <summary>The document rows: title, contact, company name, location.</summary>
    Private Shared Function DocumentRows(ByVal path As String) As List(Of String)
        Dim rows As New List(Of String)
        ' Reads the same SQLite file the add-in writes. The JOIN leaves out any document whose
        ' company row does not exist.
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & path)
            conn.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand("SELECT d.title, d.contact, c.name, d.location FROM document d JOIN company c ON c.comp_id = d.comp_id", conn)
                Using r As Mono.Data.Sqlite.SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        rows.Add(r.GetString(0) & "|" & r.GetString(1) & "|" & r.GetString(2) & "|" & r.GetString(3))
                    End While
                End Using
            End Using
        End Using
        Return rows
    End Function

    <Fact>
    Public Sub WordTrackSavesTheDocumentAndFilesItForTheSelectedContact()
        Dim db As String = Configured()
        AddCompany(db, "Zenith")
        Dim outlook As OL.Application = OutlookWithContact("Ann Lee", "Zenith", "")
        Dim word As WD.Application = StartWord()
        Try
            word.ActiveDocument.Content.Text = "Offer" & vbCr
            Dim prefilled As String = ""
            Answering(Sub() Button(word.CommandBars, "&Track...").Execute(),
                Sub(f)
                    Dim form As InFocus3.frmWordTrackForm = CType(f, InFocus3.frmWordTrackForm)
                    ' The prefilled contact, company query and title are captured before OK,
                    ' because the form may be disposed after OK.
                    prefilled = form.txtContact.Text & "/" & form.txtCompQuery.Text & "/" & form.txtTitle.Text
                    form.cmdOk.PerformClick()
                    ' If OK left the form open, Cancel closes it so the modal form does not keep
                    ' the test waiting.
                    If Not form.IsDisposed AndAlso form.Visible Then form.cmdCancel.PerformClick()
                End Sub)
            Dim doc As WD.Document = word.ActiveDocument
            Assert.True(doc.Saved)
            ' Track saved the new document first. Word's trailing paragraph mark reads back from
            ' the file as a line break.
            Assert.Equal("Offer" & Environment.NewLine, IO.File.ReadAllText(doc.FullName))
            Assert.Equal("Ann Lee/Zenith/" & doc.Name, prefilled)
            ' The stored location joins Path and Name with a backslash.
            Assert.Equal({doc.Name & "|Ann Lee|Zenith|" & doc.Path & "\" & doc.Name}, DocumentRows(db))
        Finally
            QuitWord(word)
            QuitOutlook(outlook)
        End Try
    End Sub

    <Fact>
    Public Sub MergeAsksForAContactWithoutOutlookAndThenFillsTheFields()
        Configured()
        Dim word As WD.Application = StartWord()
        Dim outlook As OL.Application = Nothing
        Try
            ' The markers differ in letter case. The expected text below shows all of them filled.
            Dim text As String = "Dear [InFocusFullName] of [infocuscompany]," & vbCr & "[infocusaddress]" & vbCr
            word.ActiveDocument.Content.Text = text
            Dim merge As Office.CommandBarButton = Button(word.CommandBars, "&Merge")
            ' With no Outlook running, the message is acknowledged with OK and the text must stay
            ' untouched.
            Assert.Equal({"Please select a contact in Outlook first."}, Answering(Sub() merge.Execute(), Reply(DialogResult.OK)))
            Assert.Equal(text, word.ActiveDocument.Content.Text)
            ' A running Outlook without an explorer window gives the same message.
            outlook = New OL.Application() ' running, with no explorer window
            Assert.Equal({"Please select a contact in Outlook first."}, Answering(Sub() merge.Execute(), Reply(DialogResult.OK)))
            outlook = OutlookWithContact("Ann Lee", "Zenith", "1 Main St" & vbCrLf & "Springfield")
            ' No dialog appears. The address's CrLf becomes Word paragraph marks, so "1 Main St"
            ' and "Springfield" end up on separate paragraphs.
            Assert.Empty(Answering(Sub() merge.Execute()))
            Assert.Equal("Dear Ann Lee of Zenith," & vbCr & "1 Main St" & vbCr & "Springfield" & vbCr, word.ActiveDocument.Content.Text)
        Finally
            QuitWord(word)
            If outlook IsNot Nothing Then QuitOutlook(outlook)
        End Try
    End Sub

    <Fact>
    Public Sub WordButtonsAreDisabledWhenTheLastDocumentClosesAndEnabledOnNewOrOpen()
        Configured()
        Dim word As WD.Application = StartWord()
        Try
            Dim track As Office.CommandBarButton = Button(word.CommandBars, "&Track...")
            Dim merge As Office.CommandBarButton = Button(word.CommandBars, "&Merge")
            ' A second document is saved and closed, leaving a file to reopen later while the
            ' first document stays open.
            Dim second As WD.Document = word.Documents.Add()
            second.Save()
            second.Close()
            ' Closing a document other than the last keeps both buttons enabled.
            Assert.True(track.Enabled AndAlso merge.Enabled)
            word.ActiveDocument.Close()
            ' Closing the last open document disables both buttons.
            Assert.False(track.Enabled OrElse merge.Enabled)
            word.Documents.Add()
            Assert.True(track.Enabled AndAlso merge.Enabled)
            word.ActiveDocument.Close()
            ' Opening an existing file enables them again, just as a new document does.
            word.Documents.Open(second.FullName)
            Assert.True(track.Enabled AndAlso merge.Enabled)
        Finally
            QuitWord(word)
        End Try
    End Sub

    <Fact>
    Public Sub ExcelTrackSavesTheWorkbookAndFilesItForTheSelectedContact()
        Dim db As String = Configured()
        AddCompany(db, "Zenith")
        Dim outlook As OL.Application = OutlookWithContact("Ann Lee", "Zenith", "")
        Dim excel As XL.Application = StartExcel()
        Try
            Button(excel.CommandBars, "&Track...").Execute()
            ' Execute returns while the form is open, so the form is taken from OpenForms instead
            ' of through Answering.
            Dim form As InFocus3.frmExcelTrackForm = Application.OpenForms.OfType(Of InFocus3.frmExcelTrackForm)().Single()
            Dim book As XL.Workbook = excel.ActiveWorkbook
            ' Track saved the workbook before showing the form.
            Assert.True(book.Saved)
            Assert.True(IO.File.Exists(book.FullName))
            Assert.Equal("Ann Lee/Zenith/" & book.Name, form.txtContact.Text & "/" & form.txtCompQuery.Text & "/" & form.txtTitle.Text)
            form.cmdOk.PerformClick()
            ' OK closes and disposes the form.
            Assert.True(form.IsDisposed)
            Assert.Equal({book.Name & "|Ann Lee|Zenith|" & book.Path & "\" & book.Name}, DocumentRows(db))
        Finally
            QuitExcel(excel)
            QuitOutlook(outlook)
        End Try
    End Sub

    <Fact>
    Public Sub ExcelTrackAddsTheContactsNewCompanyAndFilesTheWorkbookUnderIt()
        Dim db As String = Configured()
        ' The contact's company is not in the database, so Track must add it before filing the
        ' workbook.
        Dim outlook As OL.Application = OutlookWithContact("Bo Chen", "Nova", "")
        Dim excel As XL.Application = StartExcel()
        Try
            Button(excel.CommandBars, "&Track...").Execute()
            Application.OpenForms.OfType(Of InFocus3.frmExcelTrackForm)().Single().cmdOk.PerformClick()
            Dim book As XL.Workbook = excel.ActiveWorkbook
            Assert.Equal({book.Name & "|Bo Chen|Nova|" & book.Path & "\" & book.Name}, DocumentRows(db))
        Finally
            QuitExcel(excel)
            QuitOutlook(outlook)
        End Try
    End Sub

    <Fact>
    Public Sub ExcelTrackIsDisabledWhenTheLastWorkbookClosesAndEnabledOnNewOrOpen()
        Configured()
        Dim outlook As New OL.Application() ' running, with no explorer window
        ' Excel starts with no workbook, unlike StartExcel.
        Dim excel As New XL.Application() ' started with no workbook
        Connect(excel)
        Try
            Dim track As Office.CommandBarButton = Button(excel.CommandBars, "&Track...")
            ' Track with no workbook shows exactly one message, acknowledged with OK.
            Assert.Single(Answering(Sub() track.Execute(), Reply(DialogResult.OK))) ' no workbook to save, said once
            ' The first workbook stays open while the second is saved and closed, as in the Word
            ' test.
            excel.Workbooks.Add()
            Dim second As XL.Workbook = excel.Workbooks.Add()
            second.Save()
            second.Close()
            Assert.True(track.Enabled)
            excel.ActiveWorkbook.Close()
            Assert.False(track.Enabled)
            excel.Workbooks.Add()
            Assert.True(track.Enabled)
            excel.ActiveWorkbook.Close()
            excel.Workbooks.Open(second.FullName)
            Assert.True(track.Enabled)
        Finally
            QuitExcel(excel)
            QuitOutlook(outlook)
        End Try
    End Sub
End Class
