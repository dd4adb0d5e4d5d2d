' Wraps Outlook object-model objects (the namespace, item and folder collections, selections,
' links, recipients, address entries and the mail, appointment, task and contact items) in classes
' based on ComObject or Item, so callers work with these wrappers instead of raw interop types.
' Lookups fetch a raw object, return Nothing when Outlook gives Nothing, and otherwise wrap it;
' items whose kind is not known in advance go through Item.Convert. Each item wrapper holds the
' Outlook item in a WithEvents field, so its events are re-raised as the wrapper's own, and also a
' Redemption Safe item around the same object, from which recipients, sender and some text
' properties are read. Copy and Move return new wrappers around the object Outlook hands back
' rather than changing the current wrapper.
Imports RDO = Redemption
Imports OL = Microsoft.Office.Interop.Outlook

Namespace IFOutlook
    ''' <summary>
    ''' Entry point for lookups by ID, default folder or user pick; mNs keeps a typed reference to
    ''' the namespace that the base ComObject is also given.
    ''' </summary>
    Public Class MAPINameSpace
        Inherits ComObject

        Private mNs As OL.NameSpace


        Public Sub New(ByVal ns As OL.NameSpace)
            MyBase.New(ns, True)
            Me.mNs = ns
        End Sub


        ''' <summary>
        ''' Looks up a folder by entry ID and store ID. A Nothing result from Outlook is returned as
        ''' Nothing rather than as a wrapper around Nothing, so callers can test the result with Is
        ''' Nothing.
        ''' </summary>
        Public Function GetFolderFromID(ByVal entryid As String, ByVal storeid As String) As MAPIFolder

            Dim mapifolder As OL.MAPIFolder

            mapifolder = mNs.GetFolderFromID(entryid, storeid)

            If mapifolder Is Nothing Then

                Return Nothing

            Else

                Return New MAPIFolder(mapifolder)

            End If

        End Function


        ''' <summary>
        ''' Outlook returns an item of unknown kind here, so Item.Convert is used to build the
        ''' wrapper instead of a fixed class; a Nothing result is returned as Nothing.
        ''' </summary>
        Public Function GetItemFromID(ByVal entryid As String, ByVal storeid As String) As Item

            Dim olObject As Object


            olObject = mNs.GetItemFromID(entryid, storeid)

            If olObject Is Nothing Then

                Return Nothing

            Else

                Return Item.Convert(olObject)

            End If


        End Function

        ''' <summary>
        ''' folderType is handed to Outlook without any mapping, so each wrpDefaultFolders value
        ''' must have the same number as the matching Outlook default-folder constant.
        ''' </summary>
        Public Function GetDefaultFolder(ByVal folderType As wrpDefaultFolders) As MAPIFolder


            Dim olFolder As OL.MAPIFolder

            olFolder = mNs.GetDefaultFolder(folderType)

            If olFolder Is Nothing Then

            End If


            ' The wrapper is built from its own GetDefaultFolder call and has no Nothing check, so
            ' callers get a MAPIFolder instance rather than Nothing.
            Return New MAPIFolder(mNs.GetDefaultFolder(folderType))

        End Function

        ''' <summary>
        ''' Shows Outlook's folder picker. When the user cancels, Outlook returns Nothing, and this
        ''' method returns Nothing.
        ''' </summary>
        Public Function PickFolder() As MAPIFolder
            Dim olFolder As OL.MAPIFolder

            olFolder = mNs.PickFolder

            If Not olFolder Is Nothing Then
                Return New MAPIFolder(olFolder)
            Else
                Return Nothing
            End If
        End Function
    End Class


    ''' <summary>
    ''' Wraps an Outlook Items collection and re-raises its add, change and remove events as events
    ''' carrying wrapped items.
    ''' </summary>
    Public Class Items
        Inherits ComObject

        Public Event ItemRemove()
        Public Event ItemChange(ByVal Item As Item)
        Public Event ItemAdd(ByVal Item As Item)

        ''' <summary>
        ''' Declared WithEvents so the Handles clauses below attach to this collection; assigning
        ''' another collection to the field moves the handlers to it.
        ''' </summary>
        Private WithEvents mItems As OL.Items

        Public Sub New(ByVal items As OL.Items)

            MyBase.New(items, True)

            Me.mItems = items

        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return mItems.Count
            End Get

        End Property

        ''' <summary>
        ''' Outlook collections count from 1, so valid indexes run from 1 to Count. A Nothing entry
        ''' gives Nothing; any other entry is wrapped by Item.Convert according to its kind.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As Item
            Get

                Dim olItem As Object

                olItem = mItems.Item(index)

                If olItem Is Nothing Then

                    Item = Nothing
                    Exit Property

                Else

                    Item = InFocus3.IFOutlook.Item.Convert(olItem)

                End If


            End Get

        End Property

        ''' <summary>
        ''' Outlook creates the new item with the folder's default item type, and Item.Convert wraps
        ''' it. Nothing in this method saves the item.
        ''' </summary>
        Public Function Add() As Item

            Add = InFocus3.IFOutlook.Item.Convert(mItems.Add)

        End Function

        ''' <summary>
        ''' Sorts this collection object in place by the named property, for example
        ''' "[ReceivedTime]". Later index lookups on the same object follow that order.
        ''' </summary>
        Public Sub Sort(ByVal SortProperty As String)
            mItems.Sort(SortProperty)
        End Sub

        ''' <summary>
        ''' The added item is wrapped and passed on, and it is not released here, so subscribers may
        ''' keep the wrapper.
        ''' </summary>
        Private Sub mItems_ItemAdd(ByVal Item As Object) Handles mItems.ItemAdd
            RaiseEvent ItemAdd(InFocus3.IFOutlook.Item.Convert(Item))
        End Sub

        ''' <summary>
        ''' Unlike ItemAdd, the wrapper is released as soon as the event returns, so ItemChange
        ''' handlers must copy whatever they need during the call and must not keep the item.
        ''' </summary>
        Private Sub mItems_ItemChange(ByVal Item As Object) Handles mItems.ItemChange

            Dim wrpItem As InFocus3.IFOutlook.Item
            wrpItem = InFocus3.IFOutlook.Item.Convert(Item)

            RaiseEvent ItemChange(wrpItem)

            ComRelease(wrpItem, True)

        End Sub

        ''' <summary>
        ''' Outlook's remove event gives no item, so subscribers learn only that an item was
        ''' removed.
        ''' </summary>
        Private Sub mItems_ItemRemove() Handles mItems.ItemRemove
            RaiseEvent ItemRemove()
        End Sub

    End Class

    ''' <summary>
    ''' Mail item wrapper. Recipients, To, Sender and SenderName are read through the Redemption
    ''' SafeMailItem, while dates, Sent, Copy and Move cast the Safe item's Item back to an Outlook
    ''' MailItem.
    ''' </summary>
    Public Class Mail
        Inherits Item

        ''' <summary>
        ''' Cancel is passed ByRef through RaiseEvent, so a subscriber that sets it to True changes
        ''' the value Outlook receives and can stop the send or close.
        ''' </summary>
        Public Event Send(ByRef Cancel As Boolean)
        Public Event Close(ByRef Cancel As Boolean)

        Private WithEvents mMail As OL.MailItem
        Private mSafeMail As RDO.SafeMailItem


        ''' <summary>
        ''' The base is built first, then the Safe item is pointed at the same object, and finally
        ''' mMail is assigned, which hooks Send and Close. The assignment casts at run time, so an
        ''' object that is not a mail item makes this constructor throw; Appointment and Task catch
        ''' this case, but Mail does not.
        ''' </summary>
        Public Sub New(ByVal mail As Object)

            MyBase.New(mail)

            mSafeMail = New RDO.SafeMailItem
            mSafeMail.Item = mail
            Me.mMail = mail

        End Sub

        ''' <summary>
        ''' Each call wraps the Safe item's recipient collection in a new Recipients object.
        ''' </summary>
        Public ReadOnly Property Recipients() As Recipients
            Get

                Return New Recipients(mSafeMail.Recipients)

            End Get
        End Property

        ''' <summary>
        ''' Outlook makes the duplicate, and it is wrapped in a new Mail that has its own Safe item
        ''' and its own event hookup.
        ''' </summary>
        Public Function Copy() As Mail

            Dim olmail As Object

            olmail = (CType(mSafeMail.Item, OL.MailItem)).Copy
            Copy = New Mail(olmail)

        End Function

        ''' <summary>
        ''' DestinationFolder.ToOLMAPIFolder gives the Outlook folder to move into. Outlook returns
        ''' the moved item, which is wrapped; this wrapper still refers to the object it held before
        ''' the move, so callers should continue with the returned Mail.
        ''' </summary>
        Public Function Move(ByVal DestinationFolder As MAPIFolder) As Mail

            Dim olmail As Object

            olmail = (CType(mSafeMail.Item, OL.MailItem)).Move(DestinationFolder.ToOLMAPIFolder)
            Move = New Mail(olmail)

        End Function

        Public ReadOnly Property SentOn() As Date
            Get
                SentOn = (CType(mSafeMail.Item, OL.MailItem)).SentOn
            End Get
        End Property

        ''' <summary>
        ''' Named with a leading underscore because To is a reserved word in Visual Basic; the value
        ''' is read through the Safe item.
        ''' </summary>
        Public ReadOnly Property _To() As String
            Get
                _To = mSafeMail.To
            End Get
        End Property

        ''' <summary>
        ''' Builds a new AddressEntry around the Safe item's sender on each call.
        ''' </summary>
        Public ReadOnly Property Sender() As AddressEntry
            Get
                Sender = New AddressEntry(mSafeMail.Sender)
            End Get
        End Property

        Public ReadOnly Property SenderName() As String
            Get
                SenderName = mSafeMail.SenderName
            End Get
        End Property

        Public ReadOnly Property ReceivedTime() As Date
            Get
                ReceivedTime = (CType(mSafeMail.Item, OL.MailItem)).ReceivedTime
            End Get
        End Property

        Public ReadOnly Property Sent() As Boolean
            Get
                Sent = (CType(mSafeMail.Item, OL.MailItem)).Sent
            End Get
        End Property

        ''' <summary>
        ''' Forwards Outlook's event; because Cancel is ByRef, a handler's change reaches Outlook.
        ''' </summary>
        Private Sub mMail_Send(ByRef Cancel As Boolean) Handles mMail.Send
            RaiseEvent Send(Cancel)
        End Sub

        Private Sub mMail_Close(ByRef Cancel As Boolean) Handles mMail.Close
            RaiseEvent Close(Cancel)
        End Sub

    End Class

    ''' <summary>
    ''' Appointment item wrapper. Copy, Move, Start and _End go through mAppointment, and Close is
    ''' re-raised from it.
    ''' </summary>
    Public Class Appointment
        Inherits Item

        Public Event Close(ByRef Cancel As Boolean)

        Private WithEvents mAppointment As OL.AppointmentItem
        Private mSafeAppointment As RDO.SafeAppointmentItem

        ''' <summary>
        ''' The Safe item is set before the cast. If the object cannot be cast to an
        ''' AppointmentItem, the Try leaves mAppointment as Nothing and the constructor still
        ''' succeeds, but Close is not hooked and every member that reads mAppointment needs it to
        ''' be set.
        ''' </summary>
        Public Sub New(ByVal appointment As Object)

            MyBase.New(appointment)

            mSafeAppointment = New RDO.SafeAppointmentItem
            mSafeAppointment.Item = appointment

            Try
                Me.mAppointment = appointment
            Catch ex As Exception
                Me.mAppointment = Nothing
            End Try


        End Sub

        ''' <summary>
        ''' Unlike Mail, this uses the WithEvents field directly rather than casting the Safe item's
        ''' Item.
        ''' </summary>
        Public Function Copy() As Appointment

            Dim olappointment As Object

            olappointment = mAppointment.Copy
            Copy = New Appointment(olappointment)

        End Function

        ''' <summary>
        ''' Returns a wrapper around the item Outlook gives back after the move; this wrapper keeps
        ''' its old reference.
        ''' </summary>
        Public Function Move(ByVal DestinationFolder As MAPIFolder) As Appointment

            Dim olappointment As Object

            olappointment = (mAppointment).Move(DestinationFolder.ToOLMAPIFolder)
            Move = New Appointment(olappointment)

        End Function

        Private Sub mAppointment_Close(ByRef Cancel As Boolean) Handles mAppointment.Close
            RaiseEvent Close(Cancel)
        End Sub

        Public ReadOnly Property Start() As Date
            Get
                Start = mAppointment.Start
            End Get
        End Property

        ''' <summary>
        ''' Underscore prefix because End is a reserved word in Visual Basic.
        ''' </summary>
        Public ReadOnly Property _End() As Date
            Get
                _End = mAppointment.End
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Task item wrapper. Owner and Delegator are read through the Redemption SafeTaskItem; dates,
    ''' delegation state, Copy, Move and Close go through mTask.
    ''' </summary>
    Public Class Task
        Inherits Item

        ''' <summary>
        ''' Numbered like Outlook's task delegation constants, so the value read in DelegationState
        ''' converts by number; for example, Outlook's value 2 becomes Accepted.
        ''' </summary>
        Public Enum wrpDelegationState As Integer
            Accepted = 2
            Declined = 3
            Unknown = 1
            NotDelegated = 0
        End Enum

        Public Event Close(ByRef Cancel As Boolean)

        Private WithEvents mTask As OL.TaskItem
        Private mSafeTask As RDO.SafeTaskItem

        ''' <summary>
        ''' As in Appointment, a failed cast leaves mTask as Nothing while the Safe item is still
        ''' set, so Owner and Delegator can still be read but members that use mTask need it to be
        ''' set.
        ''' </summary>
        Public Sub New(ByVal task As Object)

            MyBase.New(task)

            mSafeTask = New RDO.SafeTaskItem
            mSafeTask.Item = task

            Try
                Me.mTask = task
            Catch ex As Exception
                Me.mTask = Nothing
            End Try


        End Sub

        Public Function Copy() As Task

            Dim oltask As Object

            oltask = mTask.Copy
            Copy = New Task(oltask)

        End Function

        Public Function Move(ByVal DestinationFolder As MAPIFolder) As Task

            Dim oltask As Object

            oltask = mTask.Move(DestinationFolder.ToOLMAPIFolder)
            Move = New Task(oltask)

        End Function

        Public ReadOnly Property Owner() As String
            Get
                Owner = mSafeTask.Owner
            End Get
        End Property

        Private Sub mTask_Close(ByRef Cancel As Boolean) Handles mTask.Close
            RaiseEvent Close(Cancel)
        End Sub

        Public ReadOnly Property StartDate() As Date
            Get
                StartDate = mTask.StartDate
            End Get
        End Property

        Public ReadOnly Property DueDate() As Date
            Get
                DueDate = mTask.DueDate
            End Get
        End Property

        ''' <summary>
        ''' The Outlook enum value is converted to wrpDelegationState by its number, with no table
        ''' in between.
        ''' </summary>
        Public ReadOnly Property DelegationState() As wrpDelegationState
            Get
                DelegationState = mTask.DelegationState
            End Get
        End Property

        Public ReadOnly Property Delegator() As String
            Get
                Delegator = mSafeTask.Delegator
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Contact item wrapper. Most properties read and write mContact directly, and Open and Close
    ''' are re-raised with a ByRef Cancel. The setters change the item in memory only; nothing here
    ''' saves it.
    ''' </summary>
    Public Class Contact
        Inherits Item

        Public Event Close(ByRef Cancel As Boolean)
        Public Event Open(ByRef Cancel As Boolean)

        Private WithEvents mContact As OL.ContactItem
        Private mSafeContact As RDO.SafeContactItem


        ''' <summary>
        ''' mContact is assigned without a Try, so an object that is not a contact item makes this
        ''' constructor throw; Link.ToContact depends on this constructor.
        ''' </summary>
        Public Sub New(ByVal contact As Object)

            MyBase.New(contact)

            mSafeContact = New RDO.SafeContactItem
            mSafeContact.Item = contact
            Me.mContact = contact

        End Sub

        Public Property CompanyName() As String
            Get
                CompanyName = mContact.CompanyName
            End Get
            Set(ByVal Value As String)
                mContact.CompanyName = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads go through the Safe item but writes go to the Outlook item, and the same is true
        ''' for Email1AddressType below.
        ''' </summary>
        Public Property Email1Address() As String
            Get
                Email1Address = mSafeContact.Email1Address
            End Get
            Set(ByVal Value As String)
                mContact.Email1Address = Value
            End Set
        End Property

        Public Property Email1AddressType() As String
            Get
                Email1AddressType = mSafeContact.Email1AddressType
            End Get
            Set(ByVal Value As String)
                mContact.Email1AddressType = Value
            End Set
        End Property

        Public Property BusinessAddress() As String
            Get
                BusinessAddress = mContact.BusinessAddress
            End Get
            Set(ByVal Value As String)
                mContact.BusinessAddress = Value
            End Set
        End Property

        Public Property OtherAddress() As String
            Get
                OtherAddress = mContact.OtherAddress
            End Get
            Set(ByVal Value As String)
                mContact.OtherAddress = Value
            End Set
        End Property

        Public Property OtherAddressStreet() As String
            Get
                OtherAddressStreet = mContact.OtherAddressStreet
            End Get
            Set(ByVal Value As String)
                mContact.OtherAddressStreet = Value
            End Set
        End Property

        Public Property OtherAddressCity() As String
            Get
                OtherAddressCity = mContact.OtherAddressCity
            End Get
            Set(ByVal Value As String)
                mContact.OtherAddressCity = Value
            End Set
        End Property

        Public Property OtherAddressState() As String
            Get
                OtherAddressState = mContact.OtherAddressState
            End Get
            Set(ByVal Value As String)
                mContact.OtherAddressState = Value
            End Set
        End Property

        Public Property OtherAddressCountry() As String
            Get
                OtherAddressCountry = mContact.OtherAddressCountry
            End Get
            Set(ByVal Value As String)
                mContact.OtherAddressCountry = Value
            End Set
        End Property
        Public Property OtherAddressPostalCode() As String
            Get
                OtherAddressPostalCode = mContact.OtherAddressPostalCode
            End Get
            Set(ByVal Value As String)
                mContact.OtherAddressPostalCode = Value
            End Set
        End Property

        Public Property OtherAddressPostOfficeBox() As String
            Get
                OtherAddressPostOfficeBox = mContact.OtherAddressPostOfficeBox
            End Get
            Set(ByVal Value As String)
                mContact.OtherAddressPostOfficeBox = Value
            End Set
        End Property

        Public Property MailingAddress() As String
            Get
                MailingAddress = mContact.MailingAddress
            End Get
            Set(ByVal Value As String)
                mContact.MailingAddress = Value
            End Set
        End Property

        Public Property MailingAddressCity() As String
            Get
                MailingAddressCity = mContact.MailingAddressCity
            End Get
            Set(ByVal Value As String)
                mContact.MailingAddressCity = Value
            End Set
        End Property

        Public Property MailingAddressState() As String
            Get
                MailingAddressState = mContact.MailingAddressState
            End Get
            Set(ByVal Value As String)
                mContact.MailingAddressState = Value
            End Set
        End Property

        Public Property MailingAddressPostOfficeBox() As String
            Get
                MailingAddressPostOfficeBox = mContact.MailingAddressPostOfficeBox
            End Get
            Set(ByVal Value As String)
                mContact.MailingAddressPostOfficeBox = Value
            End Set
        End Property

        Public Property MailingAddressStreet() As String
            Get
                MailingAddressStreet = mContact.MailingAddressStreet
            End Get
            Set(ByVal Value As String)
                mContact.MailingAddressStreet = Value
            End Set
        End Property

        Public Property MailingAddressCountry() As String
            Get
                MailingAddressCountry = mContact.MailingAddressCountry
            End Get
            Set(ByVal Value As String)
                mContact.MailingAddressCountry = Value
            End Set
        End Property

        Public Property MailingAddressPostalCode() As String
            Get
                MailingAddressPostalCode = mContact.MailingAddressPostalCode
            End Get
            Set(ByVal Value As String)
                mContact.MailingAddressPostalCode = Value
            End Set
        End Property

        Public Property BusinessAddressCity() As String
            Get
                BusinessAddressCity = mContact.BusinessAddressCity
            End Get
            Set(ByVal Value As String)
                mContact.BusinessAddressCity = Value
            End Set
        End Property

        Public Property BusinessAddressCountry() As String
            Get
                BusinessAddressCountry = mContact.BusinessAddressCountry
            End Get
            Set(ByVal Value As String)
                mContact.BusinessAddressCountry = Value
            End Set
        End Property

        Public Property BusinessAddressPostalCode() As String
            Get
                BusinessAddressPostalCode = mContact.BusinessAddressPostalCode
            End Get
            Set(ByVal Value As String)
                mContact.BusinessAddressPostalCode = Value
            End Set
        End Property

        Public Property BusinessAddressPostOfficeBox() As String
            Get
                BusinessAddressPostOfficeBox = mContact.BusinessAddressPostOfficeBox
            End Get
            Set(ByVal Value As String)
                mContact.BusinessAddressPostOfficeBox = Value
            End Set
        End Property

        Public Property BusinessAddressState() As String
            Get
                BusinessAddressState = mContact.BusinessAddressState
            End Get
            Set(ByVal Value As String)
                mContact.BusinessAddressState = Value
            End Set
        End Property

        Public Property BusinessAddressStreet() As String
            Get
                BusinessAddressStreet = mContact.BusinessAddressStreet
            End Get
            Set(ByVal Value As String)
                mContact.BusinessAddressStreet = Value
            End Set
        End Property

        Public Property BusinessFaxNumber() As String
            Get
                BusinessFaxNumber = mContact.BusinessFaxNumber
            End Get
            Set(ByVal Value As String)
                mContact.BusinessFaxNumber = Value
            End Set
        End Property

        Public Property BusinessHomepage() As String
            Get
                BusinessHomepage = mContact.BusinessHomePage
            End Get
            Set(ByVal Value As String)
                mContact.BusinessHomePage = Value
            End Set
        End Property

        Public Property BusinessTelephoneNumber() As String
            Get
                BusinessTelephoneNumber = mContact.BusinessTelephoneNumber
            End Get
            Set(ByVal Value As String)
                mContact.BusinessTelephoneNumber = Value
            End Set
        End Property

        Public Property Business2TelephoneNumber() As String
            Get
                Business2TelephoneNumber = mContact.Business2TelephoneNumber
            End Get
            Set(ByVal Value As String)
                mContact.Business2TelephoneNumber = Value
            End Set
        End Property

        Public Property Title() As String
            Get
                Title = mContact.Title
            End Get
            Set(ByVal Value As String)
                mContact.Title = Value
            End Set
        End Property

        Public Property FirstName() As String
            Get
                FirstName = mContact.FirstName
            End Get
            Set(ByVal Value As String)
                mContact.FirstName = Value
            End Set
        End Property

        Public Property LastName() As String
            Get
                LastName = mContact.LastName
            End Get
            Set(ByVal Value As String)
                mContact.LastName = Value
            End Set
        End Property

        Public Property MiddleName() As String
            Get
                MiddleName = mContact.MiddleName
            End Get
            Set(ByVal Value As String)
                mContact.MiddleName = Value
            End Set
        End Property

        Public Property FullName() As String
            Get
                FullName = mContact.FullName
            End Get
            Set(ByVal Value As String)
                mContact.FullName = Value
            End Set
        End Property


        ''' <summary>
        ''' Both handlers forward Cancel ByRef, so subscribers can cancel Outlook's open or close.
        ''' </summary>
        Private Sub mContact_Close(ByRef Cancel As Boolean) Handles mContact.Close
            RaiseEvent Close(Cancel)
        End Sub

        Private Sub mContact_Open(ByRef Cancel As Boolean) Handles mContact.Open
            RaiseEvent Open(Cancel)
        End Sub


    End Class


    ''' <summary>
    ''' Wraps an Outlook Folders collection, so folders can be listed by 1-based index, looked up by
    ''' name and created.
    ''' </summary>
    Public Class Folders
        Inherits ComObject

        Private mFolders As OL.Folders

        Public Sub New(ByVal folders As OL.Folders)

            MyBase.New(folders, True)
            Me.mFolders = folders

        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return mFolders.Count
            End Get

        End Property

        ''' <summary>
        ''' When type keeps its default value of zero, the one-argument Add is used and Outlook
        ''' picks the folder type from the parent. Any other value is passed through, so a folder
        ''' type whose value is zero cannot be requested through this parameter.
        ''' </summary>
        Public Function Add(ByVal name As String, Optional ByVal type As wrpDefaultFolders = Nothing) As MAPIFolder

            Return New MAPIFolder(If(type = Nothing, mFolders.Add(name), mFolders.Add(name, type)))

        End Function

        ''' <summary>
        ''' Indexes run from 1 to Count. Unlike the name lookup below, an invalid index is not
        ''' caught here and the exception reaches the caller.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As MAPIFolder
            Get
                Dim mapiFolder As OL.MAPIFolder

                mapiFolder = mFolders.Item(index)

                If mapiFolder Is Nothing Then

                    Return Nothing

                Else

                    Return New MAPIFolder(mapiFolder)

                End If

            End Get

        End Property

        ''' <summary>
        ''' Outlook raises an error for a name that is not in the collection, so any exception from
        ''' the lookup is turned into Nothing. This lets callers test whether a folder exists
        ''' without a Try.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As MAPIFolder
            Get

                Dim mapiFolder As OL.MAPIFolder

                Try
                    mapiFolder = mFolders.Item(name)
                Catch ex As System.Exception
                    mapiFolder = Nothing
                End Try

                If Not mapiFolder Is Nothing Then
                    Return New MAPIFolder(mapiFolder)
                Else
                    Return Nothing
                End If
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps an Outlook Selection, the items currently selected, and turns each 1-based entry into
    ''' a typed wrapper through Item.Convert.
    ''' </summary>
    Public Class Selection
        Inherits ComObject

        Private mSelection As OL.Selection

        Public Sub New(ByVal selection As OL.Selection)

            MyBase.New(selection, True)
            Me.mSelection = selection

        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return mSelection.Count
            End Get

        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Item
            Get

                Dim olItem As Object

                olItem = mSelection.Item(index)

                If olItem Is Nothing Then

                    Item = Nothing
                    Exit Property

                Else

                    Item = InFocus3.IFOutlook.Item.Convert(olItem)

                End If


            End Get

        End Property

    End Class


    ''' <summary>
    ''' Wraps an item's Outlook Links collection, which holds the contacts linked to that item.
    ''' </summary>
    Public Class Links
        Inherits ComObject

        Private mLinks As OL.Links

        Public Sub New(ByVal links As OL.Links)

            MyBase.New(links, True)
            Me.mLinks = links

        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return mLinks.Count
            End Get

        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Link
            Get

                Dim olLink As Object

                olLink = mLinks.Item(index)

                If olLink Is Nothing Then

                    Item = Nothing
                    Exit Property

                Else

                    Item = New Link(olLink)

                End If


            End Get
        End Property

        ''' <summary>
        ''' ComObject.GetObject(contact) supplies the raw object that Outlook's Links.Add receives;
        ''' the link Outlook returns is wrapped in a new Link.
        ''' </summary>
        Public Function Add(ByVal contact As Contact) As Link
            Add = New Link(mLinks.Add(ComObject.GetObject(contact)))
        End Function
    End Class


    ''' <summary>
    ''' Link is built on the Item base with the raw link object, and mLink keeps a typed reference
    ''' to it for ToContact.
    ''' </summary>
    Public Class Link
        Inherits Item

        Private mLink As OL.Link

        Public Sub New(ByVal link As Object)
            MyBase.New(link)

            Me.mLink = link

        End Sub

        ''' <summary>
        ''' Wraps the linked item as a Contact. The Contact constructor casts without a guard, so
        ''' the linked item must be a contact item; each call builds a separate Contact with its own
        ''' Safe item and event hookup.
        ''' </summary>
        Public Function ToContact() As Contact
            Return New Contact(mLink.Item)

        End Function

    End Class

    ''' <summary>
    ''' Wraps the Redemption SafeRecipients collection that Mail.Recipients supplies.
    ''' </summary>
    Public Class Recipients
        Inherits ComObject


        Private mRecipients As RDO.SafeRecipients

        Public Sub New(ByVal recipients As RDO.SafeRecipients)

            MyBase.New(recipients, True)
            Me.mRecipients = recipients

        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Count = Me.mRecipients.Count
            End Get
        End Property

        ''' <summary>
        ''' Builds a new Recipient around each entry and has no Nothing check, unlike the
        ''' Outlook-backed indexers in this file.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As Recipient
            Get
                Item = New Recipient(mRecipients.Item(index))
            End Get
        End Property

        ''' <summary>
        ''' Adds a recipient by display name or address text and wraps the result; check Resolved,
        ''' or call Resolve, before relying on Address.
        ''' </summary>
        Public Function Add(ByVal name As String) As Recipient
            Return New Recipient(mRecipients.Add(name))
        End Function


    End Class

    Public Class Recipient
        Inherits ComObject


        Private mRecipient As RDO.SafeRecipient

        Public Sub New(ByVal recipient As RDO.SafeRecipient)

            MyBase.New(recipient, True)
            Me.mRecipient = recipient

        End Sub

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

        ''' <summary>
        ''' Returns Redemption's Boolean result for the resolve attempt; Resolved shows the state
        ''' afterwards.
        ''' </summary>
        Public Function Resolve() As Boolean
            Return mRecipient.Resolve(False)
        End Function

    End Class

    ''' <summary>
    ''' Wraps the Redemption address entry that Mail.Sender returns, and exposes only its Address.
    ''' </summary>
    Public Class AddressEntry
        Inherits ComObject

        Private mAddressEntry As RDO.AddressEntry

        Public Sub New(ByVal addressEntry As RDO.AddressEntry)

            MyBase.New(addressEntry, True)
            Me.mAddressEntry = addressEntry

        End Sub

        Public ReadOnly Property Address() As String
            Get
                Return mAddressEntry.Address
            End Get
        End Property
    End Class

End Namespace
