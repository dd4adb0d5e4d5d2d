' Tracks one mail item. The constructor picks a mail type and enables the Track button only if the
' database has not tracked this mail's EntryID. The type starts as sent, becomes received when the
' mail came from an inbox, and becomes new when the item is new and from the default inbox. For
' example, newItem=True, fromInbox=False, fromDefaultInbox=True gives mtNew, while newItem=False,
' fromInbox=True gives mtReceived.
Option Strict On
Option Explicit On

Friend Class MailTrack
    Inherits ItemTrack
    Private WithEvents mMail As IFOutlook.Mail
    Private mFromDefaultInbox As Boolean
    Private mFromInbox As Boolean
    Private mMailType As OutlookAddin.enmMailType

    Public Sub New(ByRef inspector As IFOutlook.Inspector, ByVal index As Integer, ByVal newItem As Boolean, ByVal fromInbox As Boolean, ByVal fromDefaultInbox As Boolean)
        MyBase.New(inspector, index, newItem)

        ' The inspector's current item must be a Mail; DirectCast throws otherwise.
        mMail = DirectCast(mInspector.CurrentItem, IFOutlook.Mail)
        mFromInbox = fromInbox
        mFromDefaultInbox = fromDefaultInbox


        mMailType = OutlookAddin.enmMailType.mtSent
        mTrackControl.ToolTipText = "Add this email to the salestrack."
        If mFromInbox Then mMailType = OutlookAddin.enmMailType.mtReceived

        If mNewItem And mFromDefaultInbox Then mMailType = OutlookAddin.enmMailType.mtNew
        mTrackControl.Enabled = Not Addin.IfDb.TrackedMail(mMail.EntryID)
    End Sub

    Public Overrides ReadOnly Property EntryId() As String
        Get
            Return mMail.EntryID
        End Get
    End Property

    Protected Overrides Sub mTrackControl_Click()
        Dim cancel As Boolean = False

        MyBase.mTrackControl_Click()

        If mMailType = OutlookAddin.enmMailType.mtNew Then
            mMail.Save()
            Dim objRecipients As IFOutlook.Recipients = mMail.Recipients
            ' With no recipients the form is not opened, but the Save above has already happened
            ' either way.
            If objRecipients.Count = 0 Then
                MessageBox.Show("Email must have a recipient.", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cancel = True
            End If
            ComObject.ComRelease(objRecipients, True)
        End If

        If Not cancel Then
            mFormOpening = True
            mTrackForm = New frmMailTrackForm(mMail, mMailType)
            mTrackForm.Init()
            mTrackControl.Enabled = Not Addin.IfDb.TrackedMail(mMail.EntryID)
        End If

    End Sub

    Protected Overrides Sub mInspector_Activate()
        ' Need to override so that forms aren't opened whenever close or activate method
        ' executes.

        ' Suppressing method here breaks functionality.  
        ' So, I've overridden it with a method that does nothing!!!
    End Sub

    ''' <summary>
    ''' Sending runs the close logic at once, then tells OutlookAddin the inspector is closing.
    ''' </summary>
    Private Sub mMail_Send(ByRef Cancel As Boolean) Handles mMail.Send
        mInspector_Close()
        OutlookAddin.OlInspectors_ClosingInspector(mInspector)
    End Sub
End Class
