' Adds task-specific tracking to the Outlook inspector button handling inherited from ItemTrack.
' The constructor takes the task from the inspector and marks it new or saved. The button stays
' enabled only while Addin.IfDb does not report the task as already tracked. A click saves the
' task, looks for a contact among its links, and opens a task tracking form with that contact
' attached; reactivating the inspector checks the tracked state again.
Option Strict On
Option Explicit On 

Friend Class TaskTrack
    Inherits ItemTrack
    Private mTaskType As OutlookAddin.enmTaskType
    Private mTask As IFOutlook.Task


    ' *******************************************************************
    '  Sub:         Class_Initialize
    '
    '  Purpose:     Initialize the class and its objects.
    '  *******************************************************************
    Public Sub New(ByRef inspector As IFOutlook.Inspector, ByVal index As Integer, ByVal newItem As Boolean)
        MyBase.New(inspector, index, newItem)

        mTask = CType(inspector.CurrentItem, IFOutlook.Task)
        ' Defaults to saved and is switched to new only when mNewItem is set.
        mTaskType = OutlookAddin.enmTaskType.ttSaved
        mTrackControl.ToolTipText = "Add this task to the salestrack."

        If mNewItem Then
            mTaskType = OutlookAddin.enmTaskType.ttNew
        End If

        mTrackControl.Enabled = Not Addin.IfDb.TrackedTask(mTask.EntryID)


    End Sub

    Public Overrides ReadOnly Property EntryId() As String
        Get
            EntryId = mTask.EntryID
        End Get
    End Property

    Protected Overrides Sub mTrackControl_Click()

        MyBase.mTrackControl_Click()

        ' An Outlook item gets its EntryID only once it is saved, so this comes before the task is
        ' handed to the tracking form.
        mTask.Save()


        Dim wrpContact As IFOutlook.Contact = Nothing
        Dim wrpLink As IFOutlook.Link
        Dim wrpFolder As IFOutlook.MAPIFolder
        Dim wrpLinks As IFOutlook.Links = mTask.Links
        ' Only the first link is examined, and it becomes the form's contact only when its parent
        ' folder is the contacts folder or lies beneath it. The folder and link wrappers are
        ' released here, while the contact wrapper is kept for the form.
        If wrpLinks.Count > 0 Then

            wrpLink = wrpLinks.Item(1)
            wrpFolder = wrpLink.Parent

            If IFOutlook.MAPIFolder.EqualOrParent(wrpFolder, OutlookAddin.OlContactsFolder) Then
                wrpContact = wrpLink.ToContact()
            End If

            ComObject.ComRelease(wrpFolder, True)
            ComObject.ComRelease(wrpLink, True)

        End If
        ComObject.ComRelease(wrpLinks, True)

        mFormOpening = True
        mTrackForm = New frmTaskTrackForm(mTask, mTaskType)

        If Not wrpContact Is Nothing Then
            CType(mTrackForm, frmTaskTrackForm).LinkItem = wrpContact
        End If

        mTrackForm.Init()

        If Not mTrackControl Is Nothing Then
            ' Disabled once the form is open; the next inspector activation sets it again from the
            ' database.
            mTrackControl.Enabled = False
        End If

    End Sub

    Protected Overrides Sub mInspector_Activate()

        MyBase.mInspector_Activate()
        ' Runs on every activation, so tracking recorded while this window was in the background
        ' shows up in the button.
        mTrackControl.Enabled = Not Addin.IfDb.TrackedTask(mTask.EntryID)
    End Sub

#Region "Non Microsoft Automatig Generated Code"

#End Region

End Class
