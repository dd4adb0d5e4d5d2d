' Adds a command bar to Word with Track, Merge and Help buttons and connects them to contact data
' in a running Outlook. All state is shared: the Word application and the buttons are held
' WithEvents so their events reach the handlers here. The Outlook objects and the remembered
' contact are refreshed by UpdateOutlookStatus before each Track or Merge. Merge replaces
' bracketed placeholders in the active document with the contact's fields, and Track saves the
' document and opens a tracking form prefilled from the contact. Document open, new and close
' events toggle the buttons, and Word's Quit releases the COM wrappers through Cleanup.
Option Strict On
Option Explicit On 

Imports Core = Microsoft.Office.Core


Public Class WordAddin

    Friend Shared WithEvents WdButBarHelp As IFOffice.CommandBar.Button
    Friend Shared WithEvents WdButBarTrack As IFOffice.CommandBar.Button
    Friend Shared WithEvents WdButBarMerge As IFOffice.CommandBar.Button
    Friend Shared WithEvents WdApp As IFWord.Application

    Friend Shared WdBar As IFOffice.CommandBar

    Friend Shared OlApp As IFOutlook.Application
    Friend Shared OlExpl As IFOutlook.Explorer
    Friend Shared OlNS As IFOutlook.MAPINameSpace
    Friend Shared OlContactsFolder As IFOutlook.MAPIFolder
    ''' <summary>
    ''' The contact last seen selected in the Outlook contacts folder; UpdateOutlookStatus keeps it
    ''' while another folder is active or nothing is selected.
    ''' </summary>
    Friend Shared OlContact As IFOutlook.Contact

    Friend Shared mTrackForm As frmWordTrackForm
    ' *******************************************************************
    '  Sub:         Class_Initialize
    '
    '  Purpose:     Initialize the class and its objects.
    '  *******************************************************************
    Public Sub New(ByVal app As IFWord.Application)

        ' Assigning the WithEvents field is what connects the Quit and document handlers below to
        ' this Word instance.
        WdApp = app


        CreateButtons()
    End Sub

    Friend Shared Sub UpdateOutlookStatus()
        Dim activeFolder As IFOutlook.MAPIFolder
        Dim wrpItem As IFOutlook.Item
        Dim selection As IFOutlook.Selection

        ' The Outlook objects are released and fetched again on every call, so a restarted Outlook
        ' is picked up. If no running instance is returned, the other Outlook fields keep their
        ' earlier values, and Merge then refuses to run because it checks OlApp.
        ComObject.ComRelease(OlApp, True)
        OlApp = IFOutlook.Application.GetRunning()

        If Not OlApp Is Nothing Then

            ComObject.ComRelease(OlNS, True)
            OlNS = OlApp.GetMapiNamespace()

            ComObject.ComRelease(OlContactsFolder, True)

            ' The contacts folder is located by the entry and store IDs held in Addin, not by
            ' Outlook's default contacts folder.
            OlContactsFolder = OlNS.GetFolderFromID(Addin.IfContactsEntry, Addin.IfContactsStore)

            ComObject.ComRelease(OlExpl, True)
            OlExpl = OlApp.ActiveExplorer

            If Not OlExpl Is Nothing Then activeFolder = OlExpl.CurrentFolder
            If Not activeFolder Is Nothing Then
                ' The remembered contact changes only when the active folder is the contacts
                ' folder or beneath it and something is selected; the first selected item decides.
                If IFOutlook.MAPIFolder.EqualOrParent(activeFolder, OlContactsFolder) Then
                    selection = OlExpl.Selection
                    If selection.Count > 0 Then
                        wrpItem = selection.Item(1)
                        ' A contact replaces the remembered one, and the old wrapper is released
                        ' only when its EntryID differs. Any other kind of item clears the
                        ' remembered contact, so Merge then asks for a contact.
                        If wrpItem.ObjectClass = IFOutlook.wrpObjectClass.Contact Then
                            If Not OlContact Is Nothing AndAlso wrpItem.EntryID <> OlContact.EntryID Then
                                ComObject.ComRelease(OlContact, True)
                            End If
                            OlContact = CType(wrpItem, IFOutlook.Contact)
                        Else
                            ComObject.ComRelease(wrpItem, True)
                            wrpItem = Nothing
                            ComObject.ComRelease(OlContact, True)
                            OlContact = Nothing
                        End If
                    End If
                    ' The selection and active folder wrappers are released on each call, while
                    ' the item wrapper lives on as OlContact when it is a contact.
                    ComObject.ComRelease(selection, True)
                    selection = Nothing
                End If
            End If
            ComObject.ComRelease(activeFolder, True)
            activeFolder = Nothing
        End If

    End Sub

    Friend Shared Sub Cleanup()
        Try

            ' Add-in references are released first, while the application wrapper is still live.
            WdApp.ReleaseComAddins()

            ' Each release is followed by clearing the field; clearing WdApp and the button fields
            ' also detaches their WithEvents handlers.
            ComObject.ComRelease(WdBar, True)
            WdBar = Nothing
            ComObject.ComRelease(WdApp, True)
            WdApp = Nothing
            ComObject.ComRelease(WdButBarTrack, True)
            WdButBarTrack = Nothing
            ComObject.ComRelease(WdButBarMerge, True)
            WdButBarMerge = Nothing
            ComObject.ComRelease(WdButBarHelp, True)
            WdButBarHelp = Nothing
            ComObject.ComRelease(OlNS, True)
            OlNS = Nothing
            ComObject.ComRelease(OlContactsFolder, True)
            OlContactsFolder = Nothing
            ComObject.ComRelease(OlExpl, True)
            OlExpl = Nothing
            ComObject.ComRelease(OlApp, True)
            OlApp = Nothing
            ComObject.ComRelease(OlContact, True)
            OlContact = Nothing

        Catch ex As Exception
            ' Any exception is shown to the user, and Finally runs Addin.Cleanup whether or not
            ' every release succeeded.
            MessageBox.Show(ex)
        Finally
            Addin.Cleanup()
        End Try
    End Sub

    Private Shared Sub CreateButtons()
        Dim wrpCommandBars As IFOffice.CommandBars

        wrpCommandBars = WdApp.CommandBars
        ' One bar is added per constructor call, and it is made visible at the end of this method.
        WdBar = wrpCommandBars.Add("InFocus", IFOffice.CommandBar.wrpPosition.Top, False, True)
        ComObject.ComRelease(wrpCommandBars, True)
        wrpCommandBars = Nothing

        WdButBarTrack = WdBar.AddButton()
        WdButBarTrack.ToolTipText = "Track This Document"
        WdButBarTrack.Caption = "&Track..."
        WdButBarTrack.Style = IFOffice.CommandBar.Button.wrpStyle.IconAndCaption
        WdButBarTrack.FaceId = IFOffice.CommandBar.Button.wrpFaceId.Track
        ' Track and Merge get their own Tags. The Help button has no Tag or OnAction, and
        ' BeginGroup starts a separate group for it.
        WdButBarTrack.Tag = "InFocusTrack"
        WdButBarTrack.OnAction = "!<InFocus3.Addin>"

        WdButBarMerge = WdBar.AddButton()
        WdButBarMerge.ToolTipText = "Merge Contact Data"
        WdButBarMerge.Caption = "&Merge"
        WdButBarMerge.Style = IFOffice.CommandBar.Button.wrpStyle.Caption
        WdButBarMerge.Tag = "InFocusMerge"
        WdButBarMerge.OnAction = "!<InFocus3.Addin>"

        WdButBarHelp = WdBar.AddButton()
        WdButBarHelp.BeginGroup = True
        WdButBarHelp.ToolTipText = "InFocus Help"
        WdButBarHelp.Style = IFOffice.CommandBar.Button.wrpStyle.Icon
        WdButBarHelp.FaceId = IFOffice.CommandBar.Button.wrpFaceId.Help

        WdBar.Visible = True

    End Sub

    Private Shared Sub WdButBarHelp_Click() Handles WdButBarHelp.Click


        Addin.HelpClicked()


    End Sub

    Private Shared Sub WdButBarMerge_Click() Handles WdButBarMerge.Click
        ' The wait cursor stays for the whole merge and is reset at the end on both branches.
        Cursor.Current = Cursors.WaitCursor
        UpdateOutlookStatus()

        If ((OlApp Is Nothing) Or (OlContact Is Nothing)) Then
            MessageBox.Show("Please select a contact in Outlook first.")
        Else
            Dim wrpDocument As IFWord.Document
            Dim wrpRange As IFWord.Range
            Dim wrpFind As IFWord.Find
            Dim wrpReplace As IFWord.Replacement

            ' A single Find over the whole document content is reused. Each placeholder sets
            ' Find.Text and Replacement.Text, then one Execute replaces every occurrence.
            wrpDocument = WdApp.ActiveDocument
            wrpRange = wrpDocument.Content
            wrpFind = wrpRange.Find
            wrpFind.ClearFormatting()
            wrpReplace = wrpFind.Replacement
            wrpReplace.ClearFormatting()

            'Find and replace "[infocusfullname]" with the full name of "OlContact"
            wrpFind.Text = "[infocusfullname]"
            wrpReplace.Text = OlContact.FullName
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocustitle]"
            wrpReplace.Text = OlContact.Title
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusfirstname]"
            wrpReplace.Text = OlContact.FirstName
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocuslastname]"
            wrpReplace.Text = OlContact.LastName
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusmiddlename]"
            wrpReplace.Text = OlContact.MiddleName
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusaddress]"
            ' Word ends a paragraph with a lone carriage return, so the contact's CRLF breaks
            ' become Cr and each address line lands in its own paragraph. The empty test also
            ' catches a Nothing address, since VB compares Nothing equal to an empty string, so
            ' Replace is never called on it.
            If OlContact.MailingAddress = "" Then
                wrpReplace.Text = ""
            Else
                wrpReplace.Text = OlContact.MailingAddress.Replace(ControlChars.CrLf, ControlChars.Cr)
            End If
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusaddresspostalcode]"
            wrpReplace.Text = OlContact.MailingAddressPostalCode
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusaddresspostofficebox]"
            wrpReplace.Text = OlContact.MailingAddressPostOfficeBox
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusaddressstreet]"
            wrpReplace.Text = OlContact.MailingAddressStreet
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusaddresscity]"
            wrpReplace.Text = OlContact.MailingAddressCity
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusaddressstate]"
            wrpReplace.Text = OlContact.MailingAddressState
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusaddresscountry]"
            wrpReplace.Text = OlContact.MailingAddressCountry
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusotheraddress]"
            If OlContact.OtherAddress = "" Then
                wrpReplace.Text = ""
            Else
                wrpReplace.Text = OlContact.OtherAddress.Replace(ControlChars.CrLf, ControlChars.Cr)
            End If
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusotheraddressstreet]"
            wrpReplace.Text = OlContact.OtherAddressStreet
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusotheraddresscity]"
            wrpReplace.Text = OlContact.OtherAddressCity
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusotheraddressstate]"
            wrpReplace.Text = OlContact.OtherAddressState
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusotheraddresscountry]"
            wrpReplace.Text = OlContact.OtherAddressCountry
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusotheraddresspostalcode]"
            wrpReplace.Text = OlContact.OtherAddressPostalCode
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusotheraddresspostofficebox]"
            wrpReplace.Text = OlContact.OtherAddressPostOfficeBox
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocuscompany]"
            wrpReplace.Text = OlContact.CompanyName
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocustelephone]"
            wrpReplace.Text = OlContact.BusinessTelephoneNumber
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusfax]"
            wrpReplace.Text = OlContact.BusinessFaxNumber
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            wrpFind.Text = "[infocusemail]"
            wrpReplace.Text = OlContact.Email1Address
            wrpFind.Execute(Word.WdReplace.wdReplaceAll)

            ' Word wrappers are released in the reverse order they were obtained, and OlContact is
            ' kept for the next merge.
            ComObject.ComRelease(wrpReplace, True)
            wrpReplace = Nothing
            ComObject.ComRelease(wrpFind, True)
            wrpFind = Nothing
            ComObject.ComRelease(wrpRange, True)
            wrpRange = Nothing
            ComObject.ComRelease(wrpDocument, True)
            wrpDocument = Nothing
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Shared Sub WdButBarTrack_Click() Handles WdButBarTrack.Click
        Dim activeDocument As IFWord.Document

        ' Refreshing first means the form is prefilled from the contact selected in Outlook now,
        ' or else from the remembered one.
        UpdateOutlookStatus()

        activeDocument = WdApp.ActiveDocument
        activeDocument.Save()
        ' Saving a document that has never been saved asks Word for a file name; if the user
        ' cancels, Saved stays False and no form opens.
        If activeDocument.Saved Then
            mTrackForm = New frmWordTrackForm(activeDocument)
            If Not OlContact Is Nothing Then
                mTrackForm.txtContact.Text = OlContact.FullName
                mTrackForm.txtCompQuery.Text = OlContact.CompanyName
            End If
            mTrackForm.Init()
        End If
    End Sub

    Private Shared Sub WdApp_Quit() Handles WdApp.Quit
        Cleanup()
    End Sub


    Private Shared Sub WdApp_DocumentBeforeClose(ByVal doc As IFWord.Document, ByRef Cancel As Boolean) Handles WdApp.DocumentBeforeClose
        Dim wrpDocuments As IFWord.Documents

        wrpDocuments = WdApp.Documents
        With WdButBarTrack
            ' Documents still counts the closing document here. A count of 1 means the last one is
            ' closing, so both buttons are disabled; with 2 open they stay enabled.
            .Enabled = wrpDocuments.Count > 1
        End With
        With WdButBarMerge
            .Enabled = wrpDocuments.Count > 1
        End With
        ComObject.ComRelease(wrpDocuments, True)
        wrpDocuments = Nothing
    End Sub

    Private Shared Sub WdApp_DocumentOpen(ByVal doc As IFWord.Document) Handles WdApp.DocumentOpen
        With WdButBarTrack
            ' Opening any document turns back on the buttons that closing the last one turned off.
            .Enabled = True
        End With

        With WdButBarMerge
            .Enabled = True
        End With
    End Sub

    Private Shared Sub WdApp_NewDocument(ByVal doc As IFWord.Document) Handles WdApp.NewDocument
        ' Creating a new document re-enables the buttons in the same way.
        With WdButBarTrack
            .Enabled = True
        End With

        With WdButBarMerge
            .Enabled = True
        End With
    End Sub

#Region "Non Microsoft Automatig Generated Code"

#End Region

End Class
