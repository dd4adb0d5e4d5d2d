' Stand-in for the Redemption library (namespace Redemption): the "safe" wrappers the add-in reads protected Outlook
' fields through. Each Safe*Item reads the Outlook item set as its Item.
Imports OL = Microsoft.Office.Interop.Outlook

Namespace Redemption
    ''' <summary>
    ''' Only the recipients, To and the sender are read through this stub's SafeMailItem;
    ''' Redemption's SafeMailItem also exposes other protected fields, such as Body and HTMLBody.
    ''' </summary>
    Public Class SafeMailItem
        Public Property Item() As Object
        Private ReadOnly Property Mail() As OL.MailItem
            Get
                Return CType(Item, OL.MailItem)
            End Get
        End Property
        Public ReadOnly Property Recipients() As SafeRecipients
            Get
                Return New SafeRecipients(Mail.Recipients)
            End Get
        End Property
        Public ReadOnly Property [To]() As String
            Get
                Return Mail.To
            End Get
        End Property
        Public ReadOnly Property SenderName() As String
            Get
                Return Mail.SenderName
            End Get
        End Property
        Public ReadOnly Property Sender() As AddressEntry
            Get
                Return New AddressEntry(Mail.SenderName, Mail.SenderEmailAddress)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Only Item is exposed in this stub; Redemption's SafeAppointmentItem also reads the
    ''' appointment's protected fields, such as its recipients and organizer.
    ''' </summary>
    Public Class SafeAppointmentItem
        Public Property Item() As Object
    End Class

    Public Class SafeTaskItem
        Public Property Item() As Object
        Public ReadOnly Property Owner() As String
            Get
                Return CType(Item, OL.TaskItem).Owner
            End Get
        End Property
        Public ReadOnly Property Delegator() As String
            Get
                Return CType(Item, OL.TaskItem).Delegator
            End Get
        End Property
    End Class

    Public Class SafeContactItem
        Public Property Item() As Object
        Public ReadOnly Property Email1Address() As String
            Get
                Return CType(Item, OL.ContactItem).Email1Address
            End Get
        End Property
        Public ReadOnly Property Email1AddressType() As String
            Get
                Return CType(Item, OL.ContactItem).Email1AddressType
            End Get
        End Property
    End Class

    Public Class SafeRecipients
        Private ReadOnly mRecipients As OL.Recipients
        Friend Sub New(ByVal recipients As OL.Recipients)
            mRecipients = recipients
        End Sub
        Public ReadOnly Property Count() As Integer
            Get
                Return mRecipients.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Object) As SafeRecipient
            Get
                Return New SafeRecipient(mRecipients.Item(Index))
            End Get
        End Property
        Public Function Add(ByVal Name As String) As SafeRecipient
            Return New SafeRecipient(mRecipients.Add(Name))
        End Function
    End Class

    Public Class SafeRecipient
        Private ReadOnly mRecipient As OL.Recipient
        Friend Sub New(ByVal recipient As OL.Recipient)
            mRecipient = recipient
        End Sub
        Public ReadOnly Property Name() As String
            Get
                Return mRecipient.Name
            End Get
        End Property
        Public ReadOnly Property Address() As String
            Get
                Return mRecipient.Address
            End Get
        End Property
        Public ReadOnly Property Resolved() As Boolean
            Get
                Return mRecipient.Resolved
            End Get
        End Property
        ''' <summary>Resolves against the contacts' names and e-mail addresses (no dialog here, whatever ShowDialog).</summary>
        Public Function Resolve(Optional ByVal ShowDialog As Object = Nothing) As Boolean
            Return mRecipient.Resolve()
        End Function
    End Class

    Public Class AddressEntry
        Friend Sub New(ByVal name As String, ByVal address As String)
            Me.Name = name
            Me.Address = address
        End Sub
        Public ReadOnly Property Name() As String
        Public ReadOnly Property Address() As String
    End Class

    ''' <summary>The user whose mailbox this is.</summary>
    Public Class SafeCurrentUser
        Public ReadOnly Property Name() As String
            Get
                Return StandIn.OutlookMailbox.CurrentUserName
            End Get
        End Property
        Public Sub Cleanup()
        End Sub
    End Class

    Public Class SafeCurrentUserClass
        Inherits SafeCurrentUser
    End Class
End Namespace
