' Stand-in for the Outlook type library's items (Microsoft.Office.Interop.Outlook MailItem, AppointmentItem, TaskItem,
' ContactItem, Recipients, Links): plain objects kept in the stand-in mailbox (OutlookMailbox.vb). Save, Copy, Move,
' Delete and Send change the mailbox file and raise the folder's ItemAdd/ItemChange/ItemRemove; Display opens an
' Inspector window.
Imports System.ComponentModel
Imports System.Xml
Imports OL = Microsoft.Office.Interop.Outlook

Namespace StandIn
    ''' <summary>What all Outlook items share. The item's events live in OutlookItem below: VB cannot give one class
    ''' both the Close method and the Close event that Outlook items have.</summary>
    Public MustInherit Class ItemCore
        Friend Shared ReadOnly NoDate As New Date(4501, 1, 1)
        Friend mFolder As OL.MAPIFolder
        Friend mToDrafts As Boolean
        Private mEntryID As String = ""
        Private mSavedState As String
        Private mCloseMode As OL.OlInspectorClose ' the save mode of the close under way

        <Browsable(False)> Public MustOverride ReadOnly Property [Class]() As OL.OlObjectClass
        <Browsable(False)> Public ReadOnly Property EntryID() As String
            Get
                Return mEntryID
            End Get
        End Property
        <Browsable(False)> Public ReadOnly Property Parent() As Object
            Get
                Return mFolder
            End Get
        End Property
        <Browsable(False)> Public ReadOnly Property Saved() As Boolean
            Get
                Return mSavedState IsNot Nothing AndAlso mSavedState = State()
            End Get
        End Property
        Public Property Subject() As String = ""
        Public Property Body() As String = ""
        Public Property Mileage() As String = ""
        <[ReadOnly](True)> Public Property CreationTime() As Date = NoDate
        <[ReadOnly](True)> Public Property LastModificationTime() As Date = NoDate
        Friend ReadOnly LinkIds As New List(Of String)
        <Browsable(False)> Public ReadOnly Property Links() As OL.Links
            Get
                Return New OL.Links(Me)
            End Get
        End Property

        Public Sub Save()
            Dim isNew As Boolean = (mEntryID = "")
            If isNew Then
                mEntryID = OutlookMailbox.NewId()
                If CreationTime = NoDate Then CreationTime = Now
                If mToDrafts Then mFolder = OutlookMailbox.Instance.DefaultFolder(OL.OlDefaultFolders.olFolderDrafts)
                mToDrafts = False
                mFolder.Contents.Add(Me)
            End If
            LastModificationTime = Now
            mSavedState = State()
            OutlookMailbox.Instance.Save()
            If isNew Then mFolder.RaiseItemAdd(Me) Else mFolder.RaiseItemChange(Me)
        End Sub

        ''' <summary>A duplicate in the same folder, saved.</summary>
        Public Function Copy() As Object
            Dim c As ItemCore = Duplicate()
            c.CreationTime = NoDate
            c.Save()
            Return c
        End Function

        ''' <summary>The item as it is in the destination folder (a new object with a new EntryID); this object is
        ''' no longer in the mailbox.</summary>
        Public Function Move(ByVal DestFldr As OL.MAPIFolder) As Object
            Dim c As ItemCore = Duplicate()
            c.mFolder = DestFldr
            Detach()
            c.Save()
            Return c
        End Function

        ''' <summary>Moves the item to Deleted Items, or removes it for good when it is there already.</summary>
        Public Sub Delete()
            Dim deleted As OL.MAPIFolder = OutlookMailbox.Instance.DefaultFolder(OL.OlDefaultFolders.olFolderDeletedItems)
            If mEntryID = "" Then Return
            If mFolder Is deleted Then
                Detach()
                OutlookMailbox.Instance.Save()
            Else
                Move(deleted)
            End If
        End Sub

        Public Sub Display(Optional ByVal Modal As Object = Nothing)
            ' The Modal argument is ignored, so the inspector window always opens modeless, where
            ' Outlook shows it modally when Modal is True.
            OutlookMailbox.Instance.OpenInspector(Me)
        End Sub

        ''' <summary>Raises Send (a handler may cancel), then sends; only mail goes anywhere, other items are saved.</summary>
        Public Sub Send()
            If Not RaiseItemEvent("Send") Then Deliver()
        End Sub
        Friend Overridable Sub Deliver()
            Save()
        End Sub

        ''' <summary>Closes the item's inspector, or the item itself when none is open; called from the item's Close
        ''' handler, it sets the save mode of the close under way.</summary>
        Public Sub Close(ByVal SaveMode As OL.OlInspectorClose)
            mCloseMode = SaveMode
            Dim insp As OL.Inspector = OutlookMailbox.Instance.InspectorOf(Me)
            If insp IsNot Nothing Then insp.Close(SaveMode) Else CloseItem(SaveMode)
        End Sub

        ''' <summary>Raises the item's Close event and then saves or drops its changes; False when cancelled.</summary>
        Friend Function CloseItem(ByVal mode As OL.OlInspectorClose) As Boolean
            mCloseMode = mode
            If RaiseItemEvent("Close") Then Return False
            mode = mCloseMode
            If mode = OL.OlInspectorClose.olPromptForSave AndAlso Not Saved Then
                Select Case MessageBox.Show("Do you want to save changes?", "Outlook", MessageBoxButtons.YesNoCancel)
                    Case DialogResult.Yes : mode = OL.OlInspectorClose.olSave
                    Case DialogResult.No : mode = OL.OlInspectorClose.olDiscard
                    Case Else : Return False
                End Select
            End If
            If mode = OL.OlInspectorClose.olSave AndAlso Not Saved Then Save()
            If mode = OL.OlInspectorClose.olDiscard AndAlso mSavedState IsNot Nothing Then ReadState(mSavedState)
            Return True
        End Function

        ''' <summary>Raises the item event of that name (Close, Open, Send); True when a handler cancelled.</summary>
        Friend MustOverride Function RaiseItemEvent(ByVal name As String) As Boolean

        ''' <summary>Text for the explorer's item list.</summary>
        Friend Overridable ReadOnly Property Caption() As String
            Get
                Return Subject
            End Get
        End Property

        Friend Sub Detach()
            If mFolder.Contents.Remove(Me) Then mFolder.RaiseItemRemove()
        End Sub

        Private Function Duplicate() As ItemCore
            Dim c As ItemCore = CType(Activator.CreateInstance(Me.GetType(), True), ItemCore)
            c.mFolder = mFolder
            c.ReadState(State())
            Return c
        End Function

        ' The item as XML: its simple properties, recipients and links. The mailbox file holds these.
        Private Shared Function Persisted(ByVal t As Type) As IEnumerable(Of Reflection.PropertyInfo)
            Return t.GetProperties().Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.Name <> "To" AndAlso
                (p.PropertyType Is GetType(String) OrElse p.PropertyType Is GetType(Date) OrElse p.PropertyType Is GetType(Boolean) OrElse p.PropertyType.IsEnum))
        End Function

        Friend Sub WriteXml(ByVal w As XmlWriter, ByVal withId As Boolean)
            w.WriteStartElement("item")
            w.WriteAttributeString("class", CInt([Class]).ToString())
            If withId Then w.WriteAttributeString("id", mEntryID)
            For Each p As Reflection.PropertyInfo In Persisted(Me.GetType())
                Dim v As Object = p.GetValue(Me, Nothing)
                w.WriteStartElement("p")
                w.WriteAttributeString("n", p.Name)
                If TypeOf v Is Date Then w.WriteString(CDate(v).ToString("o")) Else w.WriteString(Convert.ToString(If(p.PropertyType.IsEnum, CInt(v), v), Globalization.CultureInfo.InvariantCulture))
                w.WriteEndElement()
            Next
            If TypeOf Me Is OL.MailItem Then
                For Each r As OL.Recipient In CType(Me, OL.MailItem).RecipientList
                    w.WriteStartElement("recipient")
                    w.WriteAttributeString("name", r.Name)
                    w.WriteAttributeString("address", r.Address)
                    w.WriteAttributeString("resolved", r.Resolved.ToString())
                    w.WriteEndElement()
                Next
            End If
            For Each id As String In LinkIds
                w.WriteStartElement("link")
                w.WriteAttributeString("id", id)
                w.WriteEndElement()
            Next
            w.WriteEndElement()
        End Sub

        Friend Sub ReadXml(ByVal e As XmlElement)
            If e.HasAttribute("id") Then
                mEntryID = e.GetAttribute("id")
                mSavedState = Nothing
            End If
            Dim props As List(Of Reflection.PropertyInfo) = Persisted(Me.GetType()).ToList()
            LinkIds.Clear()
            If TypeOf Me Is OL.MailItem Then CType(Me, OL.MailItem).RecipientList.Clear()
            For Each c As XmlElement In e.ChildNodes
                Select Case c.Name
                    Case "p"
                        Dim p As Reflection.PropertyInfo = props.Find(Function(x) x.Name = c.GetAttribute("n"))
                        If p Is Nothing Then Continue For
                        Dim t As Type = p.PropertyType
                        If t Is GetType(Date) Then
                            p.SetValue(Me, Date.Parse(c.InnerText, Nothing, Globalization.DateTimeStyles.RoundtripKind), Nothing)
                        ElseIf t.IsEnum Then
                            p.SetValue(Me, [Enum].ToObject(t, CInt(c.InnerText)), Nothing)
                        Else
                            p.SetValue(Me, Convert.ChangeType(c.InnerText, t, Globalization.CultureInfo.InvariantCulture), Nothing)
                        End If
                    Case "recipient"
                        CType(Me, OL.MailItem).RecipientList.Add(New OL.Recipient(c.GetAttribute("name"), c.GetAttribute("address"), CBool(c.GetAttribute("resolved"))))
                    Case "link"
                        LinkIds.Add(c.GetAttribute("id"))
                End Select
            Next
            If e.HasAttribute("id") Then mSavedState = State()
        End Sub

        Private Function State() As String
            Dim sb As New Text.StringBuilder()
            Using w As XmlWriter = XmlWriter.Create(sb)
                WriteXml(w, False)
            End Using
            Return sb.ToString()
        End Function

        Private Sub ReadState(ByVal s As String)
            Dim doc As New XmlDocument()
            doc.LoadXml(s)
            ReadXml(doc.DocumentElement)
        End Sub

        Friend Shared Function Create(ByVal type As OL.OlItemType) As ItemCore
            Select Case type
                Case OL.OlItemType.olAppointmentItem : Return New OL.AppointmentItem()
                Case OL.OlItemType.olContactItem : Return New OL.ContactItem()
                Case OL.OlItemType.olTaskItem : Return New OL.TaskItem()
                ' Any other item type, such as olNoteItem, olJournalItem or
                ' olDistributionListItem, gives a MailItem here, where Outlook's CreateItem makes
                ' an item of the type asked for.
                Case Else : Return New OL.MailItem()
            End Select
        End Function

        Friend Shared Function FromXml(ByVal e As XmlElement, ByVal folder As OL.MAPIFolder) As ItemCore
            Dim item As ItemCore
            Select Case CType(CInt(e.GetAttribute("class")), OL.OlObjectClass)
                Case OL.OlObjectClass.olAppointment : item = New OL.AppointmentItem()
                Case OL.OlObjectClass.olContact : item = New OL.ContactItem()
                Case OL.OlObjectClass.olTask : item = New OL.TaskItem()
                Case Else : item = New OL.MailItem()
            End Select
            item.mFolder = folder
            item.ReadXml(e)
            Return item
        End Function
    End Class

    ''' <summary>The events of Outlook items (declared after the Close and Send methods of the same names). They are Friend (the add-in sees them through InternalsVisibleTo) so that
    ''' late-bound calls of the Close method, which see only public members, find the method.</summary>
    Public MustInherit Class OutlookItem
        Inherits ItemCore
        Friend Shadows Event Close(ByRef Cancel As Boolean)
        Friend Event Open(ByRef Cancel As Boolean)
        Friend Shadows Event Send(ByRef Cancel As Boolean)
        Friend Overrides Function RaiseItemEvent(ByVal name As String) As Boolean
            Dim cancel As Boolean = False
            Select Case name
                Case "Close" : RaiseEvent Close(cancel)
                Case "Open" : RaiseEvent Open(cancel)
                Case "Send" : RaiseEvent Send(cancel)
            End Select
            Return cancel
        End Function
    End Class
End Namespace

Namespace Microsoft.Office.Interop.Outlook
    Public Class MailItem
        Inherits StandIn.OutlookItem
        Friend ReadOnly RecipientList As New List(Of Recipient)
        Public Overrides ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olMail
            End Get
        End Property
        ''' <summary>The recipients' names, separated by "; ".</summary>
        Public Property [To]() As String
            Get
                Return String.Join("; ", RecipientList.Select(Function(r) r.Name))
            End Get
            Set(ByVal value As String)
                RecipientList.Clear()
                For Each n As String In value.Split(";"c)
                    If n.Trim() <> "" Then RecipientList.Add(New Recipient(n.Trim(), "", False))
                Next
            End Set
        End Property
        Public Property SenderName() As String = ""
        Public Property SenderEmailAddress() As String = ""
        Public Property ReceivedTime() As Date = NoDate
        <[ReadOnly](True)> Public Property SentOn() As Date = NoDate
        <[ReadOnly](True)> Public Property Sent() As Boolean
        <Browsable(False)> Public ReadOnly Property Recipients() As Recipients
            Get
                Return New Recipients(RecipientList)
            End Get
        End Property
        ''' <summary>Sent: marked sent, its window closed, filed in Sent Items.</summary>
        Friend Overrides Sub Deliver()
            ' Nothing is checked or transmitted. Missing or unresolved recipients don't stop the
            ' send, and the mail goes straight to Sent Items. Outlook raises an error when it
            ' can't resolve a name, and it passes the mail through the Outbox.
            Sent = True
            SentOn = Now
            If SenderName = "" Then SenderName = StandIn.OutlookMailbox.CurrentUserName
            Dim insp As Inspector = StandIn.OutlookMailbox.Instance.InspectorOf(Me)
            If insp IsNot Nothing Then insp.Finish()
            Move(StandIn.OutlookMailbox.Instance.DefaultFolder(OlDefaultFolders.olFolderSentMail))
        End Sub
    End Class

    Public Class AppointmentItem
        Inherits StandIn.OutlookItem
        Public Overrides ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olAppointment
            End Get
        End Property
        Public Property Start() As Date = Date.Today.AddHours(Math.Min(Now.Hour + 1, 23))
        Public Property [End]() As Date = Date.Today.AddHours(Math.Min(Now.Hour + 1, 23)).AddMinutes(30)
        Public Property Location() As String = ""
    End Class

    Public Class TaskItem
        Inherits StandIn.OutlookItem
        Public Overrides ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olTask
            End Get
        End Property
        Public Property StartDate() As Date = NoDate
        Public Property DueDate() As Date = NoDate
        Public Property Owner() As String = StandIn.OutlookMailbox.CurrentUserName
        Public Property Delegator() As String = ""
        Public Property DelegationState() As OlTaskDelegationState = OlTaskDelegationState.olTaskNotDelegated
    End Class

    Public Class ContactItem
        Inherits StandIn.OutlookItem
        Public Overrides ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olContact
            End Get
        End Property
        Friend Overrides ReadOnly Property Caption() As String
            Get
                Return FullName & If(CompanyName = "", "", " (" & CompanyName & ")")
            End Get
        End Property
        Public Property FullName() As String = ""
        Public Property FirstName() As String = ""
        Public Property MiddleName() As String = ""
        Public Property LastName() As String = ""
        Public Property Title() As String = ""
        Public Property CompanyName() As String = ""
        Public Property Email1Address() As String = ""
        Public Property Email1AddressType() As String = ""
        Public Property BusinessTelephoneNumber() As String = ""
        Public Property Business2TelephoneNumber() As String = ""
        Public Property BusinessFaxNumber() As String = ""
        Public Property BusinessHomePage() As String = ""
        Public Property BusinessAddress() As String = ""
        Public Property BusinessAddressStreet() As String = ""
        Public Property BusinessAddressCity() As String = ""
        Public Property BusinessAddressState() As String = ""
        Public Property BusinessAddressPostalCode() As String = ""
        Public Property BusinessAddressPostOfficeBox() As String = ""
        Public Property BusinessAddressCountry() As String = ""
        <Editor(GetType(Design.MultilineStringEditor), GetType(Drawing.Design.UITypeEditor))> Public Property MailingAddress() As String = ""
        Public Property MailingAddressStreet() As String = ""
        Public Property MailingAddressCity() As String = ""
        Public Property MailingAddressState() As String = ""
        Public Property MailingAddressPostalCode() As String = ""
        Public Property MailingAddressPostOfficeBox() As String = ""
        Public Property MailingAddressCountry() As String = ""
        <Editor(GetType(Design.MultilineStringEditor), GetType(Drawing.Design.UITypeEditor))> Public Property OtherAddress() As String = ""
        Public Property OtherAddressStreet() As String = ""
        Public Property OtherAddressCity() As String = ""
        Public Property OtherAddressState() As String = ""
        Public Property OtherAddressPostalCode() As String = ""
        Public Property OtherAddressPostOfficeBox() As String = ""
        Public Property OtherAddressCountry() As String = ""
    End Class

    Public Class Recipient
        Friend Sub New(ByVal name As String, ByVal address As String, ByVal resolved As Boolean)
            Me.Name = name
            Me.Address = address
            Me.Resolved = resolved
        End Sub
        Public ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olRecipient
            End Get
        End Property
        ''' <summary>
        ''' Name, Address and Resolved can be set from outside here, where Outlook makes these
        ''' Recipient properties read-only.
        ''' </summary>
        Public Property Name() As String
        Public Property Address() As String
        Public Property Resolved() As Boolean
        ''' <summary>Finds the name among the contacts (full name or e-mail address); an e-mail address resolves to itself.</summary>
        Public Function Resolve() As Boolean
            ' Only the contact folders of this mailbox and the "@" test are used. Outlook's
            ' Resolve also searches its configured address books.
            Dim contact As ContactItem = StandIn.OutlookMailbox.Instance.FindContact(Name)
            If contact IsNot Nothing Then
                Address = contact.Email1Address
                Name = If(contact.FullName = "", Name, contact.FullName)
                Resolved = True
            ElseIf Name.Contains("@") Then
                Address = Name
                Resolved = True
            End If
            Return Resolved
        End Function
    End Class

    Public Class Recipients
        Implements IEnumerable
        Private ReadOnly mList As List(Of Recipient)
        Friend Sub New(ByVal list As List(Of Recipient))
            mList = list
        End Sub
        Public ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olRecipients
            End Get
        End Property
        Public ReadOnly Property Count() As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Object) As Recipient
            Get
                ' The index must be a number, counted from 1. A name string fails in CInt, where
                ' Outlook's Recipients.Item also accepts a name to match.
                Return mList(CInt(Index) - 1)
            End Get
        End Property
        Public Function Add(ByVal Name As String) As Recipient
            Dim r As New Recipient(Name, "", False)
            mList.Add(r)
            Return r
        End Function
        Public Sub Remove(ByVal Index As Integer)
            mList.RemoveAt(Index - 1)
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>The contacts linked to an item, kept as their EntryIDs.</summary>
    Public Class Links
        Private ReadOnly mItem As StandIn.ItemCore
        Friend Sub New(ByVal item As StandIn.ItemCore)
            mItem = item
        End Sub
        Public ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olLinks
            End Get
        End Property
        Public ReadOnly Property Count() As Integer
            Get
                Return mItem.LinkIds.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Object) As Link
            Get
                Return New Link(mItem.LinkIds(CInt(Index) - 1))
            End Get
        End Property
        Public Function Add(ByVal Item As Object) As Link
            Dim contact As StandIn.ItemCore = CType(Item, StandIn.ItemCore)
            If contact.EntryID = "" Then contact.Save()
            mItem.LinkIds.Add(contact.EntryID)
            Return New Link(contact.EntryID)
        End Function
        Public Sub Remove(ByVal Index As Object)
            mItem.LinkIds.RemoveAt(CInt(Index) - 1)
        End Sub
    End Class

    Public Class Link
        Private ReadOnly mId As String
        Friend Sub New(ByVal id As String)
            mId = id
        End Sub
        Public ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olLink
            End Get
        End Property
        ''' <summary>The linked contact, or Nothing when it is no longer in the mailbox.</summary>
        Public ReadOnly Property Item() As Object
            Get
                Return StandIn.OutlookMailbox.Instance.FindItem(mId)
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Dim c As ContactItem = TryCast(Item, ContactItem)
                Return If(c Is Nothing, "", c.FullName)
            End Get
        End Property
        ''' <summary>The folder of the linked contact.</summary>
        Public ReadOnly Property Parent() As Object
            Get
                Return CType(Item, StandIn.ItemCore)?.Parent
            End Get
        End Property
    End Class
End Namespace
