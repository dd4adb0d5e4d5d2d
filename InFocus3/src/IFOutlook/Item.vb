' Wraps an Outlook item through late binding and registers it with ComObject, asking the base
' constructor to name it by its Outlook class. Convert reads the item's Class and picks a more
' specific wrapper where one exists, else a plain Item. Properties and methods forward straight to
' the underlying object, so a member the item lacks fails only when it is called. Getters for
' Links and Parent return new wrappers that the caller must release.
Imports Microsoft.Office.Interop
Namespace IFOutlook
  ''' <summary>
  ''' Base wrapper for any Outlook item; because calls are late-bound, members such as Mileage work
  ''' only on items that actually have them.
  ''' </summary>
  Public Class Item
    Inherits ComObject
#Region "Constructors"
    Public Sub New(ByVal obj As Object)
      ' True makes the base constructor take its name from ClassName rather than from ToString.
      MyBase.New(obj, True)
    End Sub
#End Region

#Region "Shared Methods"
    ''' <summary>
    ''' Turns the item's Class value into a readable name; Nothing gives the text "Nothing", and an
    ''' object without a Class member gives its ToString.
    ''' </summary>
    Public Shared Function ClassName(ByVal obj As Object) As String
      Dim objectClass As Outlook.OlObjectClass
      If obj Is Nothing Then
        ClassName = "Nothing"
      Else
        Try
          ' Reading Class late-bound throws MissingMemberException when the object has no such
          ' member, which sends control to the ToString fallback.
          objectClass = CType(obj.Class, Outlook.OlObjectClass)
        Catch ex As System.MissingMemberException
          ClassName = obj.ToString 'if object model is not loaded
          Exit Function
        End Try
        Select Case objectClass
          Case Outlook.OlObjectClass.olAction : ClassName = "Action"
          Case Outlook.OlObjectClass.olActions : ClassName = "Actions"
          Case Outlook.OlObjectClass.olAddressEntries : ClassName = "AddressEntries"
          Case Outlook.OlObjectClass.olAddressEntry : ClassName = "AddressEntry"
          Case Outlook.OlObjectClass.olAddressList : ClassName = "AddressList"
          Case Outlook.OlObjectClass.olAddressLists : ClassName = "AddressLists"
          Case Outlook.OlObjectClass.olApplication : ClassName = "Application"
          Case Outlook.OlObjectClass.olAppointment : ClassName = "Appointment"
          Case Outlook.OlObjectClass.olAttachment : ClassName = "Attachment"
          Case Outlook.OlObjectClass.olAttachments : ClassName = "Attachments"
          Case Outlook.OlObjectClass.olContact : ClassName = "Contact"
          Case Outlook.OlObjectClass.olDistributionList : ClassName = "DistributionList"
          Case Outlook.OlObjectClass.olDocument : ClassName = "Document"
          Case Outlook.OlObjectClass.olException : ClassName = "Exception"
          Case Outlook.OlObjectClass.olExceptions : ClassName = "Exceptions"
          Case Outlook.OlObjectClass.olExplorer : ClassName = "Explorer"
          Case Outlook.OlObjectClass.olExplorers : ClassName = "Explorers"
          Case Outlook.OlObjectClass.olFolder : ClassName = "Folder"
          Case Outlook.OlObjectClass.olFolders : ClassName = "Folders"
          Case Outlook.OlObjectClass.olFormDescription : ClassName = "FormDescription"
          Case Outlook.OlObjectClass.olInspector : ClassName = "Inspector"
          Case Outlook.OlObjectClass.olInspectors : ClassName = "Inspectors"
          Case Outlook.OlObjectClass.olItems : ClassName = "Items"
          Case Outlook.OlObjectClass.olJournal : ClassName = "Journal"
          Case Outlook.OlObjectClass.olLink : ClassName = "Link"
          Case Outlook.OlObjectClass.olLinks : ClassName = "Links"
          Case Outlook.OlObjectClass.olMail : ClassName = "Mail"
          Case Outlook.OlObjectClass.olMeetingCancellation : ClassName = "MeetingCancellation"
          Case Outlook.OlObjectClass.olMeetingRequest : ClassName = "MeetingRequest"
          Case Outlook.OlObjectClass.olMeetingResponseNegative : ClassName = "MeetingResponseNegative"
          Case Outlook.OlObjectClass.olMeetingResponsePositive : ClassName = "MeetingResponsePositive"
          Case Outlook.OlObjectClass.olMeetingResponseTentative : ClassName = "MeetingResponseTentative"
          Case Outlook.OlObjectClass.olNamespace : ClassName = "Namespace"
          Case Outlook.OlObjectClass.olNote : ClassName = "Note"
          Case Outlook.OlObjectClass.olOutlookBarGroup : ClassName = "OutlookBarGroup"
          Case Outlook.OlObjectClass.olOutlookBarGroups : ClassName = "OutlookBarGroups"
          Case Outlook.OlObjectClass.olOutlookBarPane : ClassName = "OutlookBarPane"
          Case Outlook.OlObjectClass.olOutlookBarShortcut : ClassName = "OutlookBarShortcut"
          Case Outlook.OlObjectClass.olOutlookBarShortcuts : ClassName = "OutlookBarShortcuts"
          Case Outlook.OlObjectClass.olOutlookBarStorage : ClassName = "OutlookBarStorage"
          Case Outlook.OlObjectClass.olPages : ClassName = "Pages"
          Case Outlook.OlObjectClass.olPanes : ClassName = "Panes"
          Case Outlook.OlObjectClass.olPost : ClassName = "Post"
          Case Outlook.OlObjectClass.olPropertyPages : ClassName = "PropertyPages"
          Case Outlook.OlObjectClass.olPropertyPageSite : ClassName = "PropertyPageSite"
          Case Outlook.OlObjectClass.olRecipient : ClassName = "Recipient"
          Case Outlook.OlObjectClass.olRecipients : ClassName = "Recipients"
          Case Outlook.OlObjectClass.olRecurrencePattern : ClassName = "RecurrencePattern"
          Case Outlook.OlObjectClass.olRemote : ClassName = "Remote"
          Case Outlook.OlObjectClass.olReport : ClassName = "Report"
          Case Outlook.OlObjectClass.olSelection : ClassName = "Selection"
          Case Outlook.OlObjectClass.olSyncObject : ClassName = "SyncObject"
          Case Outlook.OlObjectClass.olTask : ClassName = "Task"
          Case Outlook.OlObjectClass.olTaskRequest : ClassName = "TaskRequest"
          Case Outlook.OlObjectClass.olTaskRequestAccept : ClassName = "TaskRequestAccept"
          Case Outlook.OlObjectClass.olTaskRequestDecline : ClassName = "TaskRequestDecline"
          Case Outlook.OlObjectClass.olTaskRequestUpdate : ClassName = "TaskRequestUpdate"
          Case Outlook.OlObjectClass.olUserProperties : ClassName = "UserProperties"
          Case Outlook.OlObjectClass.olUserProperty : ClassName = "UserProperty"
        End Select
      End If
    End Function

    ''' <summary>
    ''' Chooses the wrapper by the item's class so callers get type-specific members; Nothing in
    ''' gives Nothing out.
    ''' </summary>
    Public Shared Function Convert(ByVal obj As Object) As Item
      If obj Is Nothing Then
        Convert = Nothing
      Else
        ' Class is read late-bound and compared with wrpObjectClass members; a class with no
        ' matching case gets the plain Item wrapper.
        Select Case obj.Class
          Case wrpObjectClass.Mail : Convert = New Mail(obj)
          Case wrpObjectClass.Appointment : Convert = New Appointment(obj)
          Case wrpObjectClass.Task : Convert = New Task(obj)
          Case wrpObjectClass.Contact : Convert = New Contact(obj)
          Case Else : Convert = New Item(obj)
        End Select
      End If
    End Function

#End Region

#Region "Properties"
    'ComObject "Class" method
    Public ReadOnly Property ObjectClass() As wrpObjectClass
      Get
        ' The raw Class value is cast without a check, so a value outside the enum still comes
        ' through as its number.
        ObjectClass = CType(mObject.Class, wrpObjectClass)
      End Get
    End Property
    Public Property Mileage() As String
      Get
        Mileage = mObject.Mileage
      End Get
      Set(ByVal Value As String)
        mObject.Mileage = Value
      End Set
    End Property
    Public Property Body() As String
      Get
        Body = mObject.Body
      End Get
      Set(ByVal Value As String)
        mObject.Body = Value
      End Set
    End Property
    Public ReadOnly Property Links() As Links
      Get
        ' Each read gives a new Links wrapper; the cast to the typed interop collection throws if
        ' the item's Links is not one.
        Return New Links(CType(mObject.Links, Outlook.Links))
      End Get
    End Property
    Public Property Subject() As String
      Get
        Subject = mObject.Subject
      End Get
      Set(ByVal Value As String)
        mObject.Subject = Value
      End Set
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Members carry Outlook's item-type numbers, so a value can be used wherever an OlItemType
    ''' number is expected.
    ''' </summary>
    Public Enum wrpType
      Contact = Outlook.OlItemType.olContactItem
      Appointment = Outlook.OlItemType.olAppointmentItem
      Mail = Outlook.OlItemType.olMailItem
      Task = Outlook.OlItemType.olTaskItem
    End Enum
    Public Sub Display()
      mObject.Display()
    End Sub

    Public Sub Save()
      mObject.Save()
    End Sub

    Public Sub Delete()
      ' Delete removes the item in Outlook, but this wrapper still holds its reference until it
      ' goes through ComRelease.
      mObject.Delete()
    End Sub

    Public Sub _Close(ByVal SaveMode As Inspector.wrpClose)
      ' SaveMode is passed through unchanged as the late-bound Close argument that decides whether
      ' changes are saved.
      mObject.Close(SaveMode)
    End Sub

    Public Overloads ReadOnly Property EntryID() As String
      Get
        EntryID = mObject.EntryID
      End Get
    End Property

    Public ReadOnly Property Saved() As Boolean
      Get
        Saved = mObject.Saved
      End Get
    End Property

    Public ReadOnly Property Parent() As MAPIFolder
      Get
        ' The parent is cast to the typed folder interface, so an item whose parent is not a
        ' folder throws here.
        Parent = New MAPIFolder(CType(mObject.Parent, Outlook.MAPIFolder))
      End Get
    End Property

    Public ReadOnly Property CreationTime() As Date
      Get
        ' The late-bound value is converted to Date, so an item without a creation time fails at
        ' this point.
        CreationTime = mObject.CreationTime
      End Get
    End Property
#End Region

  End Class
End Namespace
