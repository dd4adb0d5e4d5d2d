Option Strict On
Imports InFocus3.IFOutlook
Imports InFocus3.IFOffice

Friend Class ContactEdit : Inherits ItemBase
#Region "Declarations and Accessors"

    ''' <summary>
    ''' Typed contact wrapper held WithEvents; the constructor sets it from the inspector's current
    ''' item, and every method here reads or writes the company name through it.
    ''' </summary>
    Private WithEvents mContact As IFOutlook.Contact

    ''' <summary>
    ''' Both buttons are kept in WithEvents fields so that the Click handlers below stay attached
    ''' for as long as this editor lives.
    ''' </summary>
    Private WithEvents mIfWordControl, mIfTrackViewControl As IFOffice.CommandBar.Button
    ''' <summary>
    ''' Company name as last synced with the InFocus database; the close handler compares against
    ''' it, and UpdateContacts uses it to find which contacts to rewrite.
    ''' </summary>
    Private mOldCompany As String

#End Region

#Region "Public Properties and Methods"

    Sub New(ByRef inspector As IFOutlook.Inspector, ByVal index As Integer, ByVal newItem As Boolean)
        MyBase.New(inspector, index, newItem)

        ' DirectCast assumes the inspector is showing a contact item and throws if it holds
        ' anything else.
        mContact = DirectCast(mInspector.CurrentItem, IFOutlook.Contact)

        MakeControl()
        ' Captured at open, so any later difference means the user changed the company during this
        ' edit session.
        mOldCompany = mContact.CompanyName
    End Sub

#End Region

#Region "Private Properties and Methods"

    ''' <summary>
    ''' Keeps the company table in step with an edited company name. A Nothing lookup result means
    ''' no row exists. The user's answer picks delete, add, rename or merge. In every path that ends
    ''' with mOldCompany reassigned, it is reassigned only after UpdateContacts, because
    ''' UpdateContacts matches contacts on the old value.
    ''' </summary>
    Private Sub CompNameChanged()
        Dim newCompany As String
        Dim bFound As Object 'Not sure what this will return if contact does not exist

        newCompany = mContact.CompanyName
        Dim lCompId As Long 'Not sure what this will return if contact does not exist
        bFound = Addin.IfDb.Scalar("SELECT comp_id FROM company WHERE name = '" & Database.ConvertString(newCompany, "") & "'")
        ' CType of Nothing to Long yields 0; lCompId is only used in the merge branch, where the
        ' row was found.
        lCompId = CType(bFound, Long)

        ' Blank name: offer to drop the old company; whichever button is chosen, the remembered
        ' name becomes blank.
        If newCompany = "" Then
            Select Case MessageBox.Show("Would you like to delete '" & mOldCompany & "' and its trackview from the InFocus database?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                Case DialogResult.Yes
                    Addin.IfDb.DeleteCompany(mOldCompany)
                    ' Blanks the company on every other contact that still carried the deleted
                    ' name.
                    UpdateContacts(newCompany)
                Case Else
                    'Rely on event in edit mode instead of immediate save
            End Select
            mOldCompany = newCompany
        Else
            If bFound Is Nothing Then 'Company does not exist
                ' No previous company, so nothing to rename or merge; just insert the new one.
                If mOldCompany = "" Then 'Add new one
                    Addin.IfDb.AddCompany(newCompany)
                    mOldCompany = newCompany
                Else 'Rename old, maybe.  Ask whether we should rename
                    ' Only Yes and No are possible from a YesNo box, so one of the two cases below
                    ' always runs.
                    Select Case MessageBox.Show("The company name you have entered is new, would you like to move the old trackview to this renamed company? Select 'No' to create a new trackview for " & newCompany & ".", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        Case DialogResult.Yes
                            Addin.IfDb.RenameCompany(mOldCompany, newCompany)

                            ' Called before mOldCompany is reassigned, so it still finds contacts
                            ' under the old name.
                            UpdateContacts(newCompany)

                            mOldCompany = newCompany
                        ' Keeps the old company and its trackview untouched and starts a separate
                        ' company row.
                        Case DialogResult.No
                            Addin.IfDb.AddCompany(newCompany)
                            mOldCompany = newCompany
                    End Select
                End If
            Else 'Company does exist
                ' With a blank old name there is nothing to merge; the existing company is simply
                ' adopted.
                If mOldCompany <> "" Then
                    If MessageBox.Show("Would you like to merge '" & mOldCompany & "' and '" & newCompany & "' and their trackview? The unified company will be called '" & newCompany & "'.", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ' lCompId is the id of the existing target company that the old one is
                        ' merged into.
                        Addin.IfDb.MergeCompanies(mOldCompany, newCompany, lCompId)
                        UpdateContacts(newCompany)
                    Else
                        'Do nothing
                    End If
                End If
                ' Reached whether or not the merge was accepted, so declining still ties this
                ' contact to the existing company.
                mOldCompany = newCompany
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rewrites the company name on every item in the contacts folder whose company equals
    ''' mOldCompany, saving each one it changes.
    ''' </summary>
    Private Sub UpdateContacts(ByRef newCompany As String)
        Dim contacts As IFOutlook.Items = OutlookAddin.OlContactsFolder.Items
        ' Outlook collections are 1-based, so the loop runs 1 to Count.
        For i As Integer = 1 To contacts.Count
            Dim item As IFOutlook.Item = contacts(i)
            ' ObjectClass is checked first so that non-contact items in the folder are never cast
            ' to Contact.
            If item.ObjectClass = wrpObjectClass.Contact AndAlso CType(item, Contact).CompanyName = mOldCompany Then
                CType(item, Contact).CompanyName = newCompany
                item.Save()
            End If
            ' Each item is released inside the loop so COM references do not build up over a large
            ' folder.
            ComObject.ComRelease(item, False)
        Next
        ComObject.ComRelease(contacts, True)
    End Sub

    ''' <summary>
    ''' Puts a fresh "InFocus" toolbar with Trackview and Word buttons on this inspector, removing
    ''' any earlier copy first.
    ''' </summary>
    Private Sub MakeControl()
        Dim objNewBar As IFOffice.CommandBar
        Dim objCmdBars As IFOffice.CommandBars
        Dim i As Integer

        'Don't create when Outlook is loading... it causes crash if we're not in Explorer mode
        If OutlookAddin.OlApp.ActiveExplorer Is Nothing Then Exit Sub

        objCmdBars = mInspector.CommandBars

        ' Walks backwards so deleting a bar does not shift the indexes still to be visited.
        For i = objCmdBars.Count To 1 Step -1
            objNewBar = objCmdBars.Item(i)
            If objNewBar.Name = "InFocus" Then
                objNewBar.Delete()
            End If

            ComObject.ComRelease(objNewBar, True)
            objNewBar = Nothing
        Next

        ' The bar reference is kept only long enough to add buttons and show it; the buttons live
        ' on in their fields.
        objNewBar = objCmdBars.Add("InFocus", IFOffice.CommandBar.wrpPosition.Top, False, True)
        ComObject.ComRelease(objCmdBars, True)
        objCmdBars = Nothing

        'Where do you want your buttons to be
        mIfTrackViewControl = objNewBar.AddButton()
        ' Buttons appear in the order added, so Trackview sits to the left of Word.
        mIfWordControl = objNewBar.AddButton()

        mIfTrackViewControl.Caption = "&Trackview"
        mIfTrackViewControl.ToolTipText = "Click to see the trackview for this contact"
        mIfTrackViewControl.Style = IFOffice.CommandBar.Button.wrpStyle.IconAndCaption
        mIfTrackViewControl.FaceId = IFOffice.CommandBar.Button.wrpFaceId.TrackView

        mIfWordControl.Caption = "&Word"
        mIfWordControl.ToolTipText = "Click to see your Template directory"
        mIfWordControl.Style = IFOffice.CommandBar.Button.wrpStyle.Icon
        mIfWordControl.FaceId = IFOffice.CommandBar.Button.wrpFaceId.Word

        objNewBar.Visible = True

        ComObject.ComRelease(objNewBar, True)
        objNewBar = Nothing
    End Sub

#Region "Addin and Form Events"

    ''' <summary>
    ''' On close, syncs the company only when the item ends up saved: it is either already saved, or
    ''' the user agrees to save now. Declining the save leaves the database as it was.
    ''' </summary>
    Protected Overrides Sub mInspector_Close()
        If mContact.Saved Then
            If mContact.CompanyName <> mOldCompany Then
                CompNameChanged()
            End If
        Else
            Select Case MessageBox.Show("Do you want to save changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                Case DialogResult.Yes
                    mContact.Save()
                    If mContact.CompanyName <> mOldCompany Then
                        CompNameChanged()
                    End If
                Case Else
                    'Do nothing
            End Select
        End If
        ' The base close handler runs in every path, after any company sync.
        MyBase.mInspector_Close()
    End Sub

    ''' <summary>
    ''' Before opening the template folder, inserts the contact's company when no row for it exists
    ''' yet.
    ''' </summary>
    Private Sub mIfWordControl_Click() Handles mIfWordControl.Click
        If Addin.IfTemplatesLoc <> "" Then
            If Addin.IfDb.Scalar("SELECT comp_id FROM company WHERE name = '" & Database.ConvertString(mContact.CompanyName, "") & "'") Is Nothing Then
                'Didn't previously exist
                Addin.IfDb.AddCompany(mContact.CompanyName)
            End If
            ' The path is wrapped in quotes so folders with spaces reach Explorer as one argument.
            Shell("explorer.exe """ & Addin.IfTemplatesLoc & """", AppWinStyle.NormalFocus)
        Else
            MessageBox.Show("InFocus detected that you haven't yet specified a directory for your templates. Go to the InFocus Options (Tools menu -> InFocus Options in the main Outlook explorer) to change the template directory.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub mIfTrackViewControl_Click() Handles mIfTrackViewControl.Click
        ' Reuses one shared trackview form, reinitialised for this contact's EntryID, then shows
        ' it in front.
        OutlookAddin.trackView.Init(mContact.EntryID)
        OutlookAddin.trackView.Show()
        OutlookAddin.trackView.BringToFront()
    End Sub

#End Region

#End Region

End Class
