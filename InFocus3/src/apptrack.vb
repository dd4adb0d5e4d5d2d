' Links an open Outlook appointment window to the addin database. The constructor marks the item
' as new or saved and enables the track button only if the appointment is not yet tracked. A click
' saves the appointment, checks its first linked contact, opens the tracking form and disables the
' button. Each activation checks the database again.
#Region "Appointment handling"
Friend Class AppTrack
    Inherits ItemTrack

    Private mAppType As OutlookAddin.enmAppType
    Private mAppointment As IFOutlook.Appointment

    Public Sub New(ByRef inspector As IFOutlook.Inspector, ByVal index As Integer, ByVal newItem As Boolean)
        MyBase.New(inspector, index, newItem)
        mAppointment = CType(mInspector.CurrentItem, IFOutlook.Appointment)
        mAppType = OutlookAddin.enmAppType.atSaved
        mTrackControl.ToolTipText = "Add this appointment to the salestrack."
        If mNewItem Then mAppType = OutlookAddin.enmAppType.atNew
        ' The button stays enabled only while no appointment row has an orig_entryid equal to this
        ' EntryID.
        mTrackControl.Enabled = Not Addin.IfDb.TrackedApp(mAppointment.EntryID)
    End Sub

    Public Overrides ReadOnly Property EntryId() As String
        Get
            Return mAppointment.EntryID
        End Get
    End Property

    Protected Overrides Sub mTrackControl_Click()
        Dim contact As IFOutlook.Contact
        Dim ol_link As IFOutlook.Link
        Dim ol_links As IFOutlook.Links
        Dim ol_folder As IFOutlook.MAPIFolder
        Dim inContactsFolder As Boolean

        MyBase.mTrackControl_Click()
        mAppointment.Save()
        ol_links = mAppointment.Links
        If ol_links.Count > 0 Then
            ol_link = ol_links(1)
            contact = ol_link.ToContact
            ol_folder = contact.Parent
            ' Only the first link is examined. Its contact goes to the form only when that
            ' contact's folder is the contacts folder or lies under it.
            inContactsFolder = IFOutlook.MAPIFolder.EqualOrParent(ol_folder, OutlookAddin.OlContactsFolder)
            ComObject.ComRelease(ol_folder, True)
            ComObject.ComRelease(ol_link, True)
        End If
        ComObject.ComRelease(ol_links, True)

        mFormOpening = True
        mTrackForm = New frmAppTrackForm(mAppointment, mAppType)
        If inContactsFolder Then
            CType(mTrackForm, frmAppTrackForm).LinkItem = contact
        End If
        mTrackForm.Init()

        If Not mTrackControl Is Nothing Then mTrackControl.Enabled = False
    End Sub

    Protected Overrides Sub mInspector_Activate()
        MyBase.mInspector_Activate()
        ' Checking again on every activation disables the button once the appointment has been
        ' tracked while the window was inactive.
        mTrackControl.Enabled = Not Addin.IfDb.TrackedApp(mAppointment.EntryID)
    End Sub

End Class

#End Region
