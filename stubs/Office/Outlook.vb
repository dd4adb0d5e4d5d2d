' Stand-in for the Outlook type library (Microsoft.Office.Interop.Outlook): Application, NameSpace, folders, Items,
' Explorer, Inspectors and Inspector, over the stand-in mailbox (OutlookMailbox.vb). Items are in OutlookItems.vb,
' the windows in OutlookWindows.vb.
Imports System.Runtime.InteropServices
Imports StandIn

' The item events are Friend (see StandIn.OutlookItem); the add-in handles them.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("InFocus3")>

Namespace Microsoft.Office.Interop.Outlook
    Public Class Application
        ''' <summary>Every Outlook started in this process uses the one mailbox; it is what GetActiveObject finds.</summary>
        Public Sub New()
            RunningObjects.Register("Outlook.Application", Me)
        End Sub
        Public ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olApplication
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return "Outlook"
            End Get
        End Property
        Public ReadOnly Property Version() As String
            Get
                ' The version string is fixed here, whereas Outlook returns the version of the
                ' installed application.
                Return "11.0.0.0"
            End Get
        End Property
        ''' <summary>The add-ins the host has loaded.</summary>
        Public ReadOnly Property COMAddIns() As New List(Of Global.Office.COMAddIn)
        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            ' Type is ignored in this stub and the one session is always returned, whereas Outlook
            ' accepts only "MAPI" as the namespace type.
            Return OutlookMailbox.Instance.Session
        End Function
        Public ReadOnly Property Session() As [NameSpace]
            Get
                Return OutlookMailbox.Instance.Session
            End Get
        End Property
        Public ReadOnly Property Inspectors() As Inspectors
            Get
                Return OutlookMailbox.Instance.Inspectors
            End Get
        End Property
        Public Function ActiveExplorer() As Explorer
            Return OutlookMailbox.Instance.ActiveExplorer
        End Function
        Public Function ActiveInspector() As Inspector
            Return OutlookMailbox.Instance.ActiveInspector
        End Function
        ''' <summary>A new, unsaved item; it belongs to the default folder of its type (a new mail to the Inbox, and
        ''' it is filed in Drafts when first saved).</summary>
        Public Function CreateItem(ByVal ItemType As OlItemType) As Object
            Dim item As ItemCore = ItemCore.Create(ItemType)
            Select Case ItemType
                Case OlItemType.olAppointmentItem : item.mFolder = OutlookMailbox.Instance.DefaultFolder(OlDefaultFolders.olFolderCalendar)
                Case OlItemType.olContactItem : item.mFolder = OutlookMailbox.Instance.DefaultFolder(OlDefaultFolders.olFolderContacts)
                Case OlItemType.olTaskItem : item.mFolder = OutlookMailbox.Instance.DefaultFolder(OlDefaultFolders.olFolderTasks)
                Case Else
                    item.mFolder = OutlookMailbox.Instance.DefaultFolder(OlDefaultFolders.olFolderInbox)
                    item.mToDrafts = True
            End Select
            Return item
        End Function
        ''' <summary>Closes the windows; the host then shuts down.</summary>
        Public Sub Quit()
            For Each insp As Inspector In OutlookMailbox.Instance.Inspectors
                insp.Finish()
            Next
            If OutlookMailbox.Instance.ActiveExplorer IsNot Nothing Then OutlookMailbox.Instance.ActiveExplorer.Window?.Close()
            RunningObjects.Revoke("Outlook.Application", Me)
        End Sub
    End Class

    Public Class [NameSpace]
        Friend Sub New()
        End Sub
        Public ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olNamespace
            End Get
        End Property
        Public ReadOnly Property Folders() As Folders
            Get
                Return New Folders(New List(Of MAPIFolder) From {OutlookMailbox.Instance.Root}, Nothing)
            End Get
        End Property
        Private Shared Sub CheckStore(ByVal storeId As Object)
            If storeId IsNot Nothing AndAlso CStr(storeId) <> "" AndAlso CStr(storeId) <> OutlookMailbox.Instance.StoreID Then NotFound()
        End Sub
        Private Shared Sub NotFound()
            Throw New COMException("The operation failed. An object could not be found.", &H8004010F)
        End Sub
        Public Function GetFolderFromID(ByVal EntryIDFolder As String, Optional ByVal EntryIDStore As Object = Nothing) As MAPIFolder
            CheckStore(EntryIDStore)
            Dim f As MAPIFolder = OutlookMailbox.Instance.FindFolder(EntryIDFolder)
            If f Is Nothing Then NotFound()
            Return f
        End Function
        Public Function GetItemFromID(ByVal EntryIDItem As String, Optional ByVal EntryIDStore As Object = Nothing) As Object
            CheckStore(EntryIDStore)
            Dim item As ItemCore = OutlookMailbox.Instance.FindItem(EntryIDItem)
            If item Is Nothing Then NotFound()
            Return item
        End Function
        Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
            Dim f As MAPIFolder = OutlookMailbox.Instance.DefaultFolder(FolderType)
            If f Is Nothing Then NotFound()
            Return f
        End Function
        ''' <summary>The folder picker: the chosen folder, or Nothing when cancelled.</summary>
        Public Function PickFolder() As MAPIFolder
            Using dlg As New PickFolderDialog()
                If dlg.ShowDialog() = DialogResult.OK Then Return dlg.Folder
            End Using
            Return Nothing
        End Function
    End Class

    Public Class MAPIFolder
        Private mName As String
        Friend ReadOnly SubFolders As New List(Of MAPIFolder)
        Friend ReadOnly Contents As New List(Of ItemCore)
        Friend DefaultKind As OlDefaultFolders
        Private mParent As Object
        Private ReadOnly mViews As New List(Of WeakReference)

        Friend Sub New(ByVal name As String, ByVal type As OlItemType, ByVal parent As Object, Optional ByVal id As String = Nothing)
            mName = name
            DefaultItemType = type
            mParent = parent
            EntryID = If(id, OutlookMailbox.NewId())
        End Sub
        Public ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olFolder
            End Get
        End Property
        Public ReadOnly Property EntryID() As String
        Public ReadOnly Property StoreID() As String
            Get
                Return OutlookMailbox.Instance.StoreID
            End Get
        End Property
        Public ReadOnly Property DefaultItemType() As OlItemType
        ''' <summary>The parent folder; the NameSpace for the top folder.</summary>
        Public ReadOnly Property Parent() As Object
            Get
                Return mParent
            End Get
        End Property
        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal value As String)
                mName = value
                OutlookMailbox.Instance.OnFoldersChanged()
            End Set
        End Property
        Public ReadOnly Property Folders() As Folders
            Get
                Return New Folders(SubFolders, Me)
            End Get
        End Property
        ''' <summary>A new Items object each time; each one raises the folder's item events while it is alive.</summary>
        Public ReadOnly Property Items() As Items
            Get
                Dim view As New Items(Me)
                mViews.RemoveAll(Function(w) Not w.IsAlive)
                mViews.Add(New WeakReference(view))
                Return view
            End Get
        End Property
        ''' <summary>Moves the folder to Deleted Items, or removes it for good when it is there already.</summary>
        Public Sub Delete()
            Dim deleted As MAPIFolder = OutlookMailbox.Instance.DefaultFolder(OlDefaultFolders.olFolderDeletedItems)
            If DefaultKind <> 0 OrElse Not TypeOf mParent Is MAPIFolder Then Throw New COMException("Cannot delete this folder.", &H80004005)
            CType(mParent, MAPIFolder).SubFolders.Remove(Me)
            If mParent IsNot deleted Then
                mParent = deleted
                deleted.SubFolders.Add(Me)
            End If
            OutlookMailbox.Instance.OnFoldersChanged()
        End Sub

        Private Function LiveViews() As List(Of Items)
            Return mViews.Select(Function(w) CType(w.Target, Items)).Where(Function(v) v IsNot Nothing).ToList()
        End Function
        Friend Sub RaiseItemAdd(ByVal item As Object)
            For Each v As Items In LiveViews()
                v.OnItemAdd(item)
            Next
        End Sub
        Friend Sub RaiseItemChange(ByVal item As Object)
            For Each v As Items In LiveViews()
                v.OnItemChange(item)
            Next
        End Sub
        Friend Sub RaiseItemRemove()
            For Each v As Items In LiveViews()
                v.OnItemRemove()
            Next
        End Sub
    End Class

    Public Class Folders
        Implements IEnumerable
        Private ReadOnly mList As List(Of MAPIFolder)
        Private ReadOnly mOwner As MAPIFolder
        Friend Sub New(ByVal list As List(Of MAPIFolder), ByVal owner As MAPIFolder)
            mList = list
            mOwner = owner
        End Sub
        Public ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olFolders
            End Get
        End Property
        Public ReadOnly Property Count() As Integer
            Get
                Return mList.Count
            End Get
        End Property
        ''' <summary>By position (from 1) or by name; an unknown name is an error, as in Outlook.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As MAPIFolder
            Get
                If TypeOf Index Is String Then
                    Dim f As MAPIFolder = mList.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If f Is Nothing Then Throw New COMException("The operation failed. An object could not be found.", &H8004010F)
                    Return f
                End If
                Return mList(CInt(Index) - 1)
            End Get
        End Property
        ''' <summary>A new subfolder; its item type follows Type (a default-folder kind) or else the parent's.</summary>
        Public Function Add(ByVal Name As String, Optional ByVal Type As Object = Nothing) As MAPIFolder
            If mList.Exists(Function(x) String.Equals(x.Name, Name, StringComparison.OrdinalIgnoreCase)) Then Throw New COMException("Cannot create the folder.", &H80004005)
            Dim kind As OlItemType = mOwner.DefaultItemType
            If Type IsNot Nothing Then
                Select Case CType(CInt(Type), OlDefaultFolders)
                    Case OlDefaultFolders.olFolderCalendar : kind = OlItemType.olAppointmentItem
                    Case OlDefaultFolders.olFolderContacts : kind = OlItemType.olContactItem
                    Case OlDefaultFolders.olFolderTasks : kind = OlItemType.olTaskItem
                    Case OlDefaultFolders.olFolderNotes : kind = OlItemType.olNoteItem
                    Case OlDefaultFolders.olFolderJournal : kind = OlItemType.olJournalItem
                    Case OlDefaultFolders.olFolderInbox, OlDefaultFolders.olFolderDrafts, OlDefaultFolders.olFolderSentMail, OlDefaultFolders.olFolderOutbox, OlDefaultFolders.olFolderDeletedItems : kind = OlItemType.olMailItem
                End Select
            End If
            Dim f As New MAPIFolder(Name, kind, mOwner)
            mList.Add(f)
            OutlookMailbox.Instance.OnFoldersChanged()
            Return f
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class Items
        Implements IEnumerable
        Private ReadOnly mFolder As MAPIFolder
        Private mSortBy As String
        Private mDescending As Boolean
        Public Event ItemAdd(ByVal Item As Object)
        Public Event ItemChange(ByVal Item As Object)
        Public Event ItemRemove()
        Friend Sub New(ByVal folder As MAPIFolder)
            mFolder = folder
        End Sub
        Public ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olItems
            End Get
        End Property
        Public ReadOnly Property Parent() As Object
            Get
                Return mFolder
            End Get
        End Property
        ''' <summary>The folder's items, in the order of the last Sort.</summary>
        Private Function List() As List(Of ItemCore)
            If mSortBy Is Nothing Then Return mFolder.Contents.ToList()
            Dim key As Func(Of ItemCore, Object) = Function(i) CallByName(i, mSortBy, CallType.Get)
            Dim sorted As IEnumerable(Of ItemCore) = If(mDescending, mFolder.Contents.OrderByDescending(key, Comparer(Of Object).Default), mFolder.Contents.OrderBy(key, Comparer(Of Object).Default))
            Return sorted.ToList()
        End Function
        Public ReadOnly Property Count() As Integer
            Get
                Return mFolder.Contents.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                ' Only a numeric position works here, and a text index fails in the conversion to
                ' Integer, whereas Outlook also accepts a value that it matches against the items'
                ' default property (the subject).
                Return List()(CInt(Index) - 1)
            End Get
        End Property
        ''' <summary>A new, unsaved item of the folder's type, filed in this folder when saved.</summary>
        Public Function Add(Optional ByVal Type As Object = Nothing) As Object
            Dim item As ItemCore = ItemCore.Create(If(Type Is Nothing, mFolder.DefaultItemType, CType(CInt(Type), OlItemType)))
            item.mFolder = mFolder
            Return item
        End Function
        ''' <summary>Property is a name such as "[ReceivedTime]".</summary>
        Public Sub Sort(ByVal [Property] As String, Optional ByVal Descending As Object = Nothing)
            mSortBy = [Property].Trim("["c, "]"c)
            mDescending = Descending IsNot Nothing AndAlso CBool(Descending)
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
        Friend Sub OnItemAdd(ByVal item As Object)
            RaiseEvent ItemAdd(item)
        End Sub
        Friend Sub OnItemChange(ByVal item As Object)
            RaiseEvent ItemChange(item)
        End Sub
        Friend Sub OnItemRemove()
            RaiseEvent ItemRemove()
        End Sub
    End Class

    Public Class Selection
        Implements IEnumerable
        Private ReadOnly mList As List(Of Object)
        Friend Sub New(ByVal list As IEnumerable(Of Object))
            mList = list.ToList()
        End Sub
        Public ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olSelection
            End Get
        End Property
        Public ReadOnly Property Count() As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Return mList(CInt(Index) - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.GetEnumerator()
        End Function
    End Class

    Public Class Explorer
        Private mFolder As MAPIFolder
        Private mSelected As New List(Of Object)
        Friend Window As Form
        Public Event FolderSwitch()
        Public Event SelectionChange()
        Public Event Close()
        Friend Sub New(ByVal folder As MAPIFolder)
            mFolder = folder
        End Sub
        Public ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olExplorer
            End Get
        End Property
        Public ReadOnly Property CommandBars() As New Global.Office.CommandBars()
        Public Property CurrentFolder() As MAPIFolder
            Get
                Return mFolder
            End Get
            Set(ByVal value As MAPIFolder)
                mFolder = value
                mSelected.Clear()
                RaiseEvent FolderSwitch()
            End Set
        End Property
        Public ReadOnly Property Selection() As Selection
            Get
                Return New Selection(mSelected)
            End Get
        End Property
        Friend Sub SetSelection(ByVal items As IEnumerable(Of Object))
            mSelected = items.ToList()
            RaiseEvent SelectionChange()
        End Sub
        ''' <summary>The window has closed: no explorer is active any more, then Close is raised.</summary>
        Friend Sub Closed()
            If OutlookMailbox.Instance.ActiveExplorer Is Me Then OutlookMailbox.Instance.ActiveExplorer = Nothing
            RaiseEvent Close()
        End Sub
    End Class

    Public Class Inspectors
        Implements IEnumerable
        Private ReadOnly mList As New List(Of Inspector)
        Public Event NewInspector(ByVal Inspector As Inspector)
        Friend Sub New()
        End Sub
        Public ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olInspectors
            End Get
        End Property
        Public ReadOnly Property Count() As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Object) As Inspector
            Get
                Return mList(CInt(Index) - 1)
            End Get
        End Property
        Friend Sub Add(ByVal insp As Inspector)
            mList.Add(insp)
            RaiseEvent NewInspector(insp)
        End Sub
        Friend Sub Remove(ByVal insp As Inspector)
            mList.Remove(insp)
            If OutlookMailbox.Instance.ActiveInspector Is insp Then OutlookMailbox.Instance.ActiveInspector = mList.LastOrDefault()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>An item's window. Its Close event is in InspectorClass (VB cannot give one class both the Close
    ''' method and the Close event).</summary>
    Public Class Inspector
        Private ReadOnly mItem As ItemCore
        Private mClosing As Boolean
        Friend Window As Form
        Friend Sub New(ByVal item As ItemCore)
            mItem = item
        End Sub
        Public ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olInspector
            End Get
        End Property
        Public ReadOnly Property CommandBars() As New Global.Office.CommandBars()
        Public ReadOnly Property CurrentItem() As Object
            Get
                Return mItem
            End Get
        End Property
        ''' <summary>True for a mail when OUTLOOK_STANDIN_WORDMAIL=1 (Word as the e-mail editor).</summary>
        Public Function IsWordMail() As Boolean
            Return TypeOf mItem Is MailItem AndAlso Environment.GetEnvironmentVariable("OUTLOOK_STANDIN_WORDMAIL") = "1"
        End Function
        ''' <summary>Raises the item's Close, saves or drops its changes, closes the window and raises Close.</summary>
        Public Sub Close(ByVal SaveMode As OlInspectorClose)
            If mClosing Then Return
            mClosing = True
            If mItem.CloseItem(SaveMode) Then Finish() Else mClosing = False
        End Sub
        Public Sub Display(Optional ByVal Modal As Object = Nothing)
            ' Modal is ignored in this stub and the window is always shown modeless, whereas
            ' Outlook shows the inspector modally when Modal is True.
            Window.Show()
            Window.Activate()
        End Sub
        ''' <summary>The window goes and Close is raised, without the item's Close (as after Send).</summary>
        Friend Sub Finish()
            mClosing = True
            OutlookMailbox.Instance.Inspectors.Remove(Me)
            If Window IsNot Nothing Then Window.Dispose()
            OnClosed()
        End Sub
        Friend ReadOnly Property Closing() As Boolean
            Get
                Return mClosing
            End Get
        End Property
        Friend Sub Activated()
            OutlookMailbox.Instance.ActiveInspector = Me
            OnActivated()
        End Sub
        Friend Overridable Sub OnClosed()
        End Sub
        Friend Overridable Sub OnActivated()
        End Sub
    End Class

    Public Class InspectorClass
        Inherits Inspector
        Public Shadows Event Close()
        Public Event Activate()
        Friend Sub New(ByVal item As ItemCore)
            MyBase.New(item)
        End Sub
        Friend Overrides Sub OnClosed()
            RaiseEvent Close()
        End Sub
        Friend Overrides Sub OnActivated()
            RaiseEvent Activate()
        End Sub
    End Class
End Namespace
