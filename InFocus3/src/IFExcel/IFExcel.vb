' Wraps a running Excel application and its workbooks in ComObject wrappers and re-raises Excel's
' workbook events with wrapped arguments. Each handler wraps the incoming workbook, raises its own
' event, then force-releases that wrapper, so a listener must not keep the Workbook it receives
' past the event. Property getters build a new wrapper on every read, and the caller frees it with
' ComObject.ComRelease.
Namespace IFExcel

  Public Class Application
    Inherits IFOffice.Application

#Region "Events"
    Public Event NewWorkbook(ByVal book As Workbook)
    Public Event WorkbookBeforeClose(ByVal book As Workbook, ByRef Cancel As Boolean)
    Public Event Quit()
    Public Event WorkbookOpen(ByVal book As Workbook)
#End Region

#Region "Member Variables"
    Private WithEvents mApp As Excel.Application
#End Region

#Region "Constructors"
    Public Sub New(ByVal app As Object)
      MyBase.New(app)
      ' The typed interop reference is what hooks the WithEvents handlers below; an object that is
      ' not an Excel Application throws here.
      mApp = CType(app, Excel.Application)
    End Sub
#End Region

#Region "Shared Methods"
    Public Shared Function IsRunning() As Boolean
      Dim app As Object
      Try
        ' GetActiveObject throws when no Excel instance is registered, which leaves app as Nothing
        ' and makes the result False.
        app = System.Runtime.InteropServices.Marshal.GetActiveObject("Excel.Application")
        ' Only the reference this check took is given back; Excel itself stays.
        System.Runtime.InteropServices.Marshal.ReleaseComObject(app)
      Catch
      End Try
      IsRunning = Not (app Is Nothing)
    End Function
#End Region

#Region "Properties"
    Public ReadOnly Property UserName() As String
      Get
        UserName = mApp.UserName
      End Get
    End Property

    Public ReadOnly Property ActiveWorkbook() As Workbook
      Get
        ' A new wrapper is made on each read; the base constructor keys on the object, so a repeat
        ' read that yields the same object only raises its count.
        ActiveWorkbook = New Workbook(mApp.ActiveWorkbook)
      End Get
    End Property

    Public ReadOnly Property Workbooks() As Workbooks
      Get
        Workbooks = New Workbooks(mApp.Workbooks)
      End Get
    End Property

    Public ReadOnly Property CommandBars() As IFOffice.CommandBars
      Get
        CommandBars = New IFOffice.CommandBars(mApp.CommandBars)
      End Get
    End Property
#End Region

#Region "Event Handlers"
    Private Sub mApp_WorkbookBeforeClose(ByVal Wb As Excel.Workbook, ByRef Cancel As Boolean) Handles mApp.WorkbookBeforeClose
      Dim book As New Workbook(Wb)
      RaiseEvent WorkbookBeforeClose(book, Cancel)
      ' Force frees the COM reference even if a listener wrapped the same workbook again, so
      ' nothing taken for this event outlives it.
      ComObject.ComRelease(book, True)
      ' Cancel comes back ByRef from the listeners. Count is read before the book closes, so 1
      ' means the last workbook is closing and Quit is raised.
      If Not Cancel And mApp.Workbooks.Count = 1 Then RaiseEvent Quit()
    End Sub

    Private Sub mApp_WorkbookOpen(ByVal Wb As Excel.Workbook) Handles mApp.WorkbookOpen
      Dim book As New Workbook(Wb)
      RaiseEvent WorkbookOpen(book)
      ComObject.ComRelease(book, True)
    End Sub

    Private Sub mApp_NewWorkbook(ByVal Wb As Excel.Workbook) Handles mApp.NewWorkbook
      Dim book As New Workbook(Wb)
      RaiseEvent NewWorkbook(book)
      ComObject.ComRelease(book, True)
    End Sub
#End Region

  End Class

  Public Class Workbooks
    Inherits ComObject

    Private mWorkbooks As Excel.Workbooks

    Public Sub New(ByVal books As Excel.Workbooks)
      MyBase.New(books)
      ' Keeps a typed copy of the collection for Count alongside the untyped reference held by
      ' ComObject.
      mWorkbooks = books
    End Sub

    Public ReadOnly Property Count() As Integer
      Get
        Count = mWorkbooks.Count
      End Get
    End Property
  End Class

  Public Class Workbook
    Inherits ComObject

    Private WithEvents mWorkbook As Excel.Workbook

    Public Sub New(ByVal book As Excel.Workbook)
      MyBase.New(book)
      mWorkbook = book
    End Sub

    Public Sub Save()
      mWorkbook.Save()
    End Sub

    Public ReadOnly Property Saved() As Boolean
      Get
        Saved = mWorkbook.Saved
      End Get
    End Property

    Public ReadOnly Property Name() As String
      Get
        Name = mWorkbook.Name
      End Get
    End Property

    Public ReadOnly Property Path() As String
      Get
        Path = mWorkbook.Path
      End Get
    End Property

    Public ReadOnly Property BuiltInDocumentProperties() As IFOffice.DocumentProperties
      Get
        ' The property collection is handed back in a new wrapper that the caller must release.
        BuiltInDocumentProperties = New IFOffice.DocumentProperties(mWorkbook.BuiltinDocumentProperties)
      End Get
    End Property
  End Class

End Namespace
