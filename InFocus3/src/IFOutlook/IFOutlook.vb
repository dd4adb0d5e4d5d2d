' Wraps the Outlook object model: Application finds or starts Outlook and hands out Explorer,
' Inspectors, Inspector and MAPIFolder wrappers, which forward chosen COM events as .NET events.
' Inspector listens to its current item's Close event as well as its own, closes itself with
' Discard when the item closes first, and reports every close through a shared event on
' Inspectors. MAPIFolder adds identity checks by store and entry id, including a walk up the
' parent chain. Most object-returning properties read the COM property, return Nothing when it is
' Nothing, and otherwise wrap it in a new instance.
Option Strict On
Option Explicit On 
Imports System.Runtime.InteropServices.Marshal

Namespace IFOutlook
    Public Class CurrentUser
        Inherits ComObject
        Private mCurrentUser As Redemption.SafeCurrentUser
        Sub New()
            ' A new SafeCurrentUser is handed to the base constructor and mCurrentUser is then
            ' cast back from the base's mObject, so the base must have stored it there before this
            ' line runs.
            MyBase.New(New Redemption.SafeCurrentUserClass)
            mCurrentUser = CType(mObject, Redemption.SafeCurrentUser)
        End Sub
        Public Sub Cleanup()
            mCurrentUser.Cleanup()
        End Sub
        Public ReadOnly Property Name() As String
            Get
                Return mCurrentUser.Name
            End Get
        End Property
    End Class
    Public Class Application
        Inherits IFOffice.Application
        Private mApp As Outlook.Application
        Sub New(ByVal app As Object)
            MyBase.New(app)
            mApp = CType(app, Outlook.Application)
        End Sub
        ''' <summary>
        ''' Attaches to an Outlook that is already running; GetActiveObject throws when none is
        ''' registered, and that failure, like a Nothing result, yields Nothing instead of an
        ''' exception.
        ''' </summary>
        Shared Function GetRunning() As Application
            Dim o As Object
            Try
                o = GetActiveObject("Outlook.Application")
            Catch
                Return Nothing
            End Try
            If o Is Nothing Then Return Nothing
            Return New Application(o)
        End Function
        ''' <summary>
        ''' Creating the COM class starts Outlook if it is not running; any exception during
        ''' creation or wrapping returns Nothing, so callers must test the result.
        ''' </summary>
        Shared Function Start() As Application
            Dim o As Outlook.Application
            Try
                o = New Outlook.Application
                If o Is Nothing Then Return Nothing
                Return New Application(o)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        Sub Quit()
            mApp.Quit()
        End Sub
        ReadOnly Property ActiveExplorer() As Explorer
            Get
                ' The COM property is read twice, once for the test and once for the wrapper, and
                ' each read builds a new Explorer wrapper.
                If mApp.ActiveExplorer Is Nothing Then Return Nothing Else Return New Explorer(mApp.ActiveExplorer)
            End Get
        End Property
        ReadOnly Property Inspectors() As Inspectors
            Get
                If mApp.Inspectors Is Nothing Then Return Nothing Else Return New Inspectors(mApp.Inspectors)
            End Get
        End Property
        ReadOnly Property ActiveInspector() As Inspector
            Get
                If mApp.ActiveInspector Is Nothing Then Return Nothing Else Return New Inspector(mApp.ActiveInspector)
            End Get
        End Property
        ''' <summary>
        ''' GetNamespace("MAPI") is called twice, once to test for Nothing and once to build the
        ''' wrapper.
        ''' </summary>
        Function GetMapiNamespace() As MAPINameSpace
            If mApp.GetNamespace("MAPI") Is Nothing Then Return Nothing Else Return New MAPINameSpace(mApp.GetNamespace("MAPI"))
        End Function
        Function CreateItem(ByVal ItemType As Item.wrpType) As Item
            ' The new item goes through Item.Convert, the same path Inspector.CurrentItem uses.
            Return Item.Convert(mApp.CreateItem(CType(ItemType, Outlook.OlItemType)))
        End Function

    End Class
    Public Class Inspectors
        Inherits ComObject
        ''' <summary>
        ''' Held WithEvents so Outlook's NewInspector event reaches the handler below while this
        ''' wrapper lives.
        ''' </summary>
        Private WithEvents mInspectors As Outlook.Inspectors
        Sub New(ByVal insps As Outlook.Inspectors)
            MyBase.New(insps, True)
            mInspectors = insps
        End Sub
        ReadOnly Property Count() As Integer
            Get
                Return mInspectors.Count
            End Get
        End Property
        Default ReadOnly Property Item(ByVal index As Integer) As Inspector
            Get
                ' Item(index) is called twice on the COM collection; Outlook collection indexes
                ' start at 1.
                If mInspectors.Item(index) Is Nothing Then Return Nothing Else Return New Inspector(mInspectors.Item(index))
            End Get
        End Property

        Public Event NewInspector(ByVal Inspector As IFOutlook.Inspector)
        ''' <summary>
        ''' Shared, so one subscription receives closes from every Inspector wrapper, whichever
        ''' Inspectors instance the subscriber holds.
        ''' </summary>
        Public Shared Event ClosingInspector(ByVal inspector As Inspector)
        Public Sub mInspectors_NewInspector(ByVal Inspector As Outlook.Inspector) Handles mInspectors.NewInspector
            ' Wraps each new Outlook inspector before raising the event; that constructor also
            ' hooks the inspector's current item.
            RaiseEvent NewInspector(New Inspector(Inspector))
        End Sub
        ''' <summary>
        ''' Called from Inspector.mInspector_Close; Friend limits raising the shared event to this
        ''' assembly.
        ''' </summary>
        Friend Shared Sub InspectorClosed(ByVal inspector As Inspector)
            RaiseEvent ClosingInspector(inspector)
        End Sub
    End Class
    Public Class Inspector
        Inherits ComObject
        ''' <summary>
        ''' The four item fields hold at most the one item matching the current item's class, so
        ''' that item's Close event can be caught.
        ''' </summary>
        Private WithEvents mInspector As Outlook.InspectorClass
        Private WithEvents mMailItem As Outlook.MailItem
        Private WithEvents mAppointmentItem As Outlook.AppointmentItem
        Private WithEvents mTaskItem As Outlook.TaskItem
        Private WithEvents mContactItem As Outlook.ContactItem
        ''' <summary>
        ''' True from construction until the inspector's Close event; ItemClosed checks it so an
        ''' inspector that has already reported closing is not closed again.
        ''' </summary>
        Private mOpened As Boolean
        ''' <summary>
        ''' Compares the wrapped COM references, because each property read creates a separate
        ''' wrapper for the same window; both arguments must be non-Nothing.
        ''' </summary>
        Shared Function Equal(ByVal l As Inspector, ByVal r As Inspector) As Boolean
            Return l.mInspector Is r.mInspector
        End Function
        Sub New(ByVal insp As Outlook.Inspector)
            MyBase.New(insp, True)
            mInspector = CType(insp, Outlook.InspectorClass)
            mOpened = True
            ' Reads the current item once through Item.Convert to pick its class, then again from
            ' the inspector to fill the matching typed field; items of other classes leave all
            ' four fields Nothing, so no item Close is handled for them.
            Select Case CurrentItem.ObjectClass
                Case wrpObjectClass.Mail
                    mMailItem = CType(mInspector.CurrentItem, Outlook.MailItem)
                Case wrpObjectClass.Appointment
                    mAppointmentItem = CType(mInspector.CurrentItem, Outlook.AppointmentItem)
                Case wrpObjectClass.Task
                    mTaskItem = CType(mInspector.CurrentItem, Outlook.TaskItem)
                Case wrpObjectClass.Contact
                    mContactItem = CType(mInspector.CurrentItem, Outlook.ContactItem)
            End Select
        End Sub
        ReadOnly Property CommandBars() As IFOffice.CommandBars
            Get
                If mInspector.CommandBars Is Nothing Then Return Nothing Else Return New IFOffice.CommandBars(mInspector.CommandBars)
            End Get
        End Property
        ReadOnly Property CurrentItem() As Item
            Get
                Return Item.Convert(mInspector.CurrentItem)
            End Get
        End Property
        ReadOnly Property IsWordMail() As Boolean
            Get
                Return mInspector.IsWordMail()
            End Get
        End Property
        Enum wrpClose
            Save = Outlook.OlInspectorClose.olSave
            Discard = Outlook.OlInspectorClose.olDiscard
        End Enum
        Sub _Close(ByVal SaveMode As wrpClose)
            ' Close is called through the Outlook.Inspector interface rather than on the
            ' class-typed field.
            CType(mInspector, Outlook.Inspector).Close(CType(SaveMode, Outlook.OlInspectorClose))
        End Sub
        Event Close()
        ''' <summary>
        ''' Order matters: mOpened is cleared first so item Close handlers arriving later do not
        ''' close this inspector again, subscribers get Close while the item fields are still set,
        ''' and only then are the items released and the shared ClosingInspector raised.
        ''' </summary>
        Public Sub mInspector_Close() Handles mInspector.Close
            mOpened = False
            RaiseEvent Close()
            ComRelease(mMailItem)
            ComRelease(mAppointmentItem)
            ComRelease(mTaskItem)
            ComRelease(mContactItem)
            Inspectors.InspectorClosed(Me)
        End Sub
        Event Activate()
        Public Sub mInspector_Activate() Handles mInspector.Activate
            RaiseEvent Activate()
        End Sub
        ''' <summary>
        ''' When the item closes while the inspector is still open, the inspector is closed without
        ''' saving.
        ''' </summary>
        Private Sub ItemClosed()
            If mOpened = False Then Exit Sub
            _Close(wrpClose.Discard)
        End Sub
        ''' <summary>
        ''' Each item Close handler closes the inspector first and releases its own item afterwards;
        ''' Cancel is never set, so the item still closes.
        ''' </summary>
        Private Sub mMailItem_Close(ByRef Cancel As Boolean) Handles mMailItem.Close
            ItemClosed()
            ComRelease(mMailItem)
        End Sub
        Private Sub mAppointmentItem_Close(ByRef Cancel As Boolean) Handles mAppointmentItem.Close
            ItemClosed()
            ComRelease(mAppointmentItem)
        End Sub
        Private Sub mTaskItem_Close(ByRef Cancel As Boolean) Handles mTaskItem.Close
            ItemClosed()
            ComRelease(mTaskItem)
        End Sub
        Private Sub mContactItem_Close(ByRef Cancel As Boolean) Handles mContactItem.Close
            ItemClosed()
            ComRelease(mContactItem)
        End Sub
    End Class
    Public Class Explorer
        Inherits ComObject
        Private WithEvents mExpl As Outlook.Explorer
        Sub New(ByVal expl As Outlook.Explorer)
            MyBase.New(expl, True)
            mExpl = expl
        End Sub
        ReadOnly Property CommandBars() As IFOffice.CommandBars
            Get
                If mExpl.CommandBars Is Nothing Then Return Nothing Else Return New IFOffice.CommandBars(mExpl.CommandBars)
            End Get
        End Property
        ReadOnly Property CurrentFolder() As MAPIFolder
            Get
                If mExpl.CurrentFolder Is Nothing Then Return Nothing Else Return New MAPIFolder(mExpl.CurrentFolder)
            End Get
        End Property
        ReadOnly Property Selection() As Selection
            Get
                If mExpl.Selection Is Nothing Then Return Nothing Else Return New Selection(mExpl.Selection)
            End Get
        End Property
        ''' <summary>
        ''' These handlers forward Outlook's explorer events without arguments; subscribers read
        ''' CurrentFolder or Selection from this wrapper to see what changed.
        ''' </summary>
        Public Event FolderSwitch()
        Public Sub mExpl_FolderSwitch() Handles mExpl.FolderSwitch
            RaiseEvent FolderSwitch()
        End Sub
        Public Event Close()
        Public Sub mExpl_Close() Handles mExpl.Close
            RaiseEvent Close()
        End Sub
        Public Event SelectionChange()
        Public Sub mExpl_SelectionChange() Handles mExpl.SelectionChange
            RaiseEvent SelectionChange()
        End Sub
    End Class

    Public Class MAPIFolder
        Inherits ComObject
        Private mFolder As Outlook.MAPIFolder
        Sub New(ByVal folder As Outlook.MAPIFolder)
            MyBase.New(folder, True)
            mFolder = folder
        End Sub
        Sub Delete()
            mFolder.Delete()
        End Sub
        ReadOnly Property EntryId() As String
            Get
                Return mFolder.EntryID
            End Get
        End Property
        ReadOnly Property StoreId() As String
            Get
                Return mFolder.StoreID
            End Get
        End Property
        ReadOnly Property Items() As Items
            Get
                If mFolder.Items Is Nothing Then Return Nothing Else Return New Items(mFolder.Items)
            End Get
        End Property
        ReadOnly Property Parent() As MAPIFolder
            Get
                If mFolder.Parent Is Nothing Then Return Nothing Else Return New MAPIFolder(CType(mFolder.Parent, Outlook.MAPIFolder))
            End Get
        End Property
        ReadOnly Property DefaultItemType() As Item.wrpType
            Get
                Return CType(mFolder.DefaultItemType, Item.wrpType)
            End Get
        End Property
        ReadOnly Property Name() As String
            Get
                Return mFolder.Name
            End Get
        End Property
        Function ToOLMAPIFolder() As Outlook.MAPIFolder
            ' Exposes the raw Outlook folder for callers needing members not wrapped here.
            Return mFolder
        End Function
        ''' <summary>
        ''' Two folders match when both store id and entry id are equal; And evaluates both
        ''' comparisons, so both ids are read from both folders every time.
        ''' </summary>
        Public Shared Function EqualFolders(ByVal L As MAPIFolder, ByVal R As MAPIFolder) As Boolean
            Return L.StoreId = R.StoreId And L.EntryId = R.EntryId
        End Function
        ''' <summary>
        ''' True when R is L itself or any ancestor of L. With L a folder under Inbox and R the
        ''' Inbox, the first comparison fails, Tmp moves up to Inbox and matches; with R elsewhere,
        ''' the walk climbs to the top folder and returns False.
        ''' </summary>
        Public Shared Function EqualOrParent(ByVal L As MAPIFolder, ByVal R As MAPIFolder) As Boolean
            If EqualFolders(L, R) Then Return True
            Dim Tmp As MAPIFolder = L
            Dim Found As Boolean = False
            Do Until Found = True
                ' The walk stops when the parent is missing or is not a folder, which marks the
                ' top of the tree; Found then only ends the loop and does not mean a match.
                If Tmp.mFolder.Parent IsNot Nothing AndAlso TypeOf Tmp.mFolder.Parent Is Outlook.MAPIFolder Then
                    Tmp = Tmp.Parent
                    Found = EqualFolders(Tmp, R)
                    If Found = True Then Return True
                Else
                    Found = True ' flag to exit loop
                End If
            Loop
            Return False
        End Function
        ReadOnly Property Folders() As Folders
            Get
                ' Unlike the other object-returning properties here, no Nothing check is made
                ' before wrapping.
                Return New Folders(mFolder.Folders)
            End Get
        End Property
    End Class
End Namespace
