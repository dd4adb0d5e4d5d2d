' Stand-in for Microsoft Excel's object model (Microsoft.Office.Interop.Excel): the application with its workbooks,
' events and command bars. A workbook is a plain text file on disk (CSV text for a new one).
Namespace Microsoft.Office.Interop.Excel
    Public Class Application
        Private ReadOnly mWorkbooks As Workbooks
        Private ReadOnly mCommandBars As New Global.Office.CommandBars()
        Private ReadOnly mAddIns As New List(Of Global.Office.COMAddIn)
        Private mActive As Workbook
        Private mNewCount As Integer

        Public Event NewWorkbook(ByVal Wb As Workbook)
        Public Event WorkbookOpen(ByVal Wb As Workbook)
        Public Event WorkbookBeforeClose(ByVal Wb As Workbook, ByRef Cancel As Boolean)
        ''' <summary>For the window: the active workbook, the list or a workbook's content changed.</summary>
        Friend Event StateChanged()

        Public Sub New()
            mWorkbooks = New Workbooks(Me)
            StandIn.RunningObjects.Register("Excel.Application", Me)
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return "Microsoft Excel"
            End Get
        End Property
        Public ReadOnly Property Version() As String
            Get
                ' Always this fixed string, whatever the machine has installed, unlike Excel,
                ' which reports its own version.
                Return "11.0"
            End Get
        End Property
        ''' <summary>
        ''' Read-only and taken from the Windows login name here. Excel's UserName can be set and
        ''' holds the name entered in its options.
        ''' </summary>
        Public ReadOnly Property UserName() As String
            Get
                Return Environment.UserName
            End Get
        End Property
        ''' <summary>The loaded COM add-ins; the host adds them.</summary>
        Public ReadOnly Property COMAddIns() As List(Of Global.Office.COMAddIn)
            Get
                Return mAddIns
            End Get
        End Property
        Public ReadOnly Property CommandBars() As Global.Office.CommandBars
            Get
                Return mCommandBars
            End Get
        End Property
        Public ReadOnly Property Workbooks() As Workbooks
            Get
                Return mWorkbooks
            End Get
        End Property
        ''' <summary>Nothing when no workbook is open.</summary>
        Public ReadOnly Property ActiveWorkbook() As Workbook
            Get
                Return mActive
            End Get
        End Property

        ''' <summary>Closes every workbook (each raises WorkbookBeforeClose) and leaves the running object table.</summary>
        Public Sub Quit()
            For Each book As Workbook In mWorkbooks.ToArray()
                book.Close()
                If mWorkbooks.Contains(book) Then Return ' the close was cancelled
            Next
            StandIn.RunningObjects.Revoke("Excel.Application", Me)
        End Sub

        Friend Function NextNewName() As String
            mNewCount += 1
            Return "Book" & mNewCount
        End Function
        ''' <summary>
        ''' Only the window's StateChanged is raised here. Unlike Excel, activating a workbook
        ''' raises no WorkbookActivate or WindowActivate event for add-ins.
        ''' </summary>
        Friend Sub Activate(ByVal book As Workbook)
            mActive = book
            RaiseEvent StateChanged()
        End Sub
        Friend Sub OnNew(ByVal book As Workbook)
            mActive = book
            RaiseEvent NewWorkbook(book)
            Activate(book)
        End Sub
        Friend Sub OnOpen(ByVal book As Workbook)
            mActive = book
            RaiseEvent WorkbookOpen(book)
            Activate(book)
        End Sub
        Friend Function OnBeforeClose(ByVal book As Workbook) As Boolean
            Dim cancel As Boolean = False
            RaiseEvent WorkbookBeforeClose(book, cancel)
            Return cancel
        End Function
        Friend Sub OnClosed(ByVal book As Workbook)
            If mActive Is book Then mActive = mWorkbooks.Last()
            RaiseEvent StateChanged()
        End Sub
        Friend Sub OnContentChanged()
            RaiseEvent StateChanged()
        End Sub

        ''' <summary>For the host: the Excel window (StandIn.ExcelWindow).</summary>
        Public Function CreateMainWindow() As Form
            Return New StandIn.ExcelWindow(Me)
        End Function
    End Class

    Public Class Workbooks
        Implements IEnumerable
        Private ReadOnly mApp As Application
        Private ReadOnly mList As New List(Of Workbook)
        Friend Sub New(ByVal app As Application)
            mApp = app
        End Sub
        Public ReadOnly Property Count() As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Object) As Workbook
            Get
                ' A name no open workbook has gives Nothing here, where Excel raises a
                ' subscript-out-of-range error.
                If TypeOf Index Is String Then Return mList.Find(Function(b) String.Equals(b.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return mList(CInt(Index) - 1)
            End Get
        End Property
        ''' <summary>A new empty workbook; raises NewWorkbook.</summary>
        Public Function Add() As Workbook
            Dim book As New Workbook(mApp, mApp.NextNewName(), "", "")
            mList.Add(book)
            mApp.OnNew(book)
            Return book
        End Function
        ''' <summary>Opens a file (one already open is only activated); raises WorkbookOpen.</summary>
        Public Function Open(ByVal Filename As String) As Workbook
            Dim full As String = IO.Path.GetFullPath(Filename)
            Dim book As Workbook = mList.Find(Function(b) b.FullName = full)
            If book IsNot Nothing Then
                mApp.Activate(book)
                Return book
            End If
            book = New Workbook(mApp, IO.Path.GetFileName(full), IO.Path.GetDirectoryName(full), IO.File.ReadAllText(full))
            mList.Add(book)
            mApp.OnOpen(book)
            Return book
        End Function
        Friend Sub Remove(ByVal book As Workbook)
            mList.Remove(book)
        End Sub
        Friend Function Contains(ByVal book As Workbook) As Boolean
            Return mList.Contains(book)
        End Function
        Friend Function Last() As Workbook
            Return If(mList.Count = 0, Nothing, mList(mList.Count - 1))
        End Function
        Friend Function ToArray() As Workbook()
            Return mList.ToArray()
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly mApp As Application
        Private mName As String
        Private mPath As String
        Private mContent As String
        Private mSaved As Boolean = True
        ''' <summary>
        ''' Only these five built-in properties exist here, so asking for any other built-in name
        ''' Excel holds, such as Last Author, throws.
        ''' </summary>
        Private ReadOnly mBuiltIn As New Global.Office.DocumentProperties("Title", "Subject", "Author", "Keywords", "Comments")

        Friend Sub New(ByVal app As Application, ByVal name As String, ByVal path As String, ByVal content As String)
            mApp = app
            mName = name
            mPath = path
            mContent = content
            mBuiltIn("Author").Value = app.UserName
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return mName
            End Get
        End Property
        ''' <summary>The folder; empty for a workbook never saved.</summary>
        Public ReadOnly Property Path() As String
            Get
                Return mPath
            End Get
        End Property
        Public ReadOnly Property FullName() As String
            Get
                Return If(mPath = "", mName, IO.Path.Combine(mPath, mName))
            End Get
        End Property
        Public Property Saved() As Boolean
            Get
                Return mSaved
            End Get
            Set(ByVal value As Boolean)
                mSaved = value
            End Set
        End Property
        Public ReadOnly Property BuiltinDocumentProperties() As Object
            Get
                Return mBuiltIn
            End Get
        End Property

        ''' <summary>The file's text, as the window shows and edits it.</summary>
        Friend Property Content() As String
            Get
                Return mContent
            End Get
            Set(ByVal value As String)
                If value = mContent Then Return
                mContent = value
                mSaved = False
                mApp.OnContentChanged()
            End Set
        End Property

        ''' <summary>Writes the file; a workbook never saved gets a new CSV file in the documents folder.</summary>
        Public Sub Save()
            If mPath = "" Then
                Dim file As String = StandIn.OfficeFiles.FreePath(StandIn.OfficeFiles.DocumentsFolder("EXCEL_STANDIN_DOCS"), mName, ".csv")
                mPath = IO.Path.GetDirectoryName(file)
                mName = IO.Path.GetFileName(file)
            End If
            IO.File.WriteAllText(FullName, mContent)
            mSaved = True
            mApp.OnContentChanged()
        End Sub

        ''' <summary>Raises WorkbookBeforeClose (which may cancel), saves as asked (a person is asked when SaveChanges is
        ''' not given and the content changed), and closes.</summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            If mApp.OnBeforeClose(Me) Then Return
            Dim save As Boolean = False
            If Not mSaved Then
                If SaveChanges IsNot Nothing Then
                    save = CBool(SaveChanges)
                Else
                    Select Case MessageBox.Show("Do you want to save the changes you made to '" & mName & "'?", "Microsoft Excel", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                        Case DialogResult.Cancel : Return
                        Case DialogResult.Yes : save = True
                    End Select
                End If
            End If
            If save Then Me.Save()
            mApp.Workbooks.Remove(Me)
            mApp.OnClosed(Me)
        End Sub

        Public Sub Activate()
            mApp.Activate(Me)
        End Sub
    End Class
End Namespace
