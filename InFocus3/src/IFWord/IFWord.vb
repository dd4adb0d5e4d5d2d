' Wraps the Word automation objects the add-in uses in thin classes, each holding one typed Word
' reference and passing the same object to its ComObject base. Application is the entry point, and
' its properties build a new wrapper on every read. From there the chain runs Document to Content
' Range to Find to Replacement, or Selection to Fields. Word's own events are caught through the
' WithEvents field and raised again with the Word document wrapped in a Document. IsRunning is
' shared and needs no instance, because it asks the running object table for a Word instance.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices

Namespace IFWord
Public Class Application
    Inherits InFocus3.IFOffice.Application
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach to whatever Word instance the
    ''' constructor assigns; no events arrive before that assignment.
    ''' </summary>
    Private WithEvents mApp As Word.Application

    ''' <summary>
    ''' Shadows hides any same-named base member, so code typed as this class sees these events,
    ''' with Document wrappers in place of raw Word objects.
    ''' </summary>
    Public Shadows Event Quit()
    Public Shadows Event DocumentChange()
    Public Shadows Event NewDocument(ByVal doc As Document)
    Public Shadows Event DocumentOpen(ByVal doc As Document)
    ''' <summary>
    ''' Cancel is ByRef from Word through mApp_DocumentBeforeClose to here, so a handler that sets
    ''' it to True stops Word from closing the document.
    ''' </summary>
    Public Shadows Event DocumentBeforeClose(ByVal doc As Document, ByRef Cancel As Boolean)

    Public Sub New(ByVal app As Object)
        MyBase.New(app)
        mApp = DirectCast(app, Word.Application)
    End Sub

    Public Shared Function IsRunning() As Boolean
        Dim app As Object
        Try
            ' GetActiveObject throws when no Word instance is registered, and the empty Catch
            ' swallows that. In that case app stays Nothing and the function returns False.
            app = Marshal.GetActiveObject("Word.Application")
            ' Only the reference this check took is given back; Word itself stays.
            Marshal.ReleaseComObject(app)
        Catch
        End Try
        Return Not (app Is Nothing)
    End Function


    ''' <summary>
    ''' Each property here wraps whatever Word returns at the moment of the call, so two reads give
    ''' two separate wrapper objects.
    ''' </summary>
    Public ReadOnly Property ActiveDocument() As Document
        Get
            Return New Document(DirectCast(mApp, Word._Application).ActiveDocument)
        End Get
    End Property

    Public ReadOnly Property CommandBars() As InFocus3.IFOffice.CommandBars
        Get
            Return New InFocus3.IFOffice.CommandBars(DirectCast(mApp, Word._Application).CommandBars)
        End Get
    End Property

    Public ReadOnly Property Selection() As Selection
        Get
            Return New Selection(DirectCast(mApp, Word._Application).Selection)
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return DirectCast(mApp, Word._Application).UserName
        End Get
    End Property

    Public ReadOnly Property Documents() As Documents
        Get
            Return New Documents(DirectCast(mApp, Word._Application).Documents)
        End Get
    End Property

    Private Sub mApp_DocumentChange() Handles mApp.DocumentChange
        RaiseEvent DocumentChange()
    End Sub

    Private Sub mApp_Quit() Handles mApp.Quit
        RaiseEvent Quit()
    End Sub

    Private Sub mApp_DocumentBeforeClose(ByVal Doc As Word.Document, ByRef Cancel As Boolean) Handles mApp.DocumentBeforeClose
        ' The wrapper lives only while the event is raised. Handlers run synchronously inside
        ' RaiseEvent, and ComObject.ComRelease is called on the wrapper as soon as they all
        ' return, so handlers should use it only during the event.
        Dim doc2 As New Document(Doc)
        RaiseEvent DocumentBeforeClose(doc2, Cancel)
        ComObject.ComRelease(doc2, True)
    End Sub

    Private Sub mApp_DocumentOpen(ByVal Doc As Word.Document) Handles mApp.DocumentOpen
        Dim doc2 As New Document(Doc)
        RaiseEvent DocumentOpen(doc2)
        ComObject.ComRelease(doc2, True)
    End Sub

    Private Sub mApp_NewDocument(ByVal Doc As Word.Document) Handles mApp.NewDocument
        Dim doc2 As New Document(Doc)
        RaiseEvent NewDocument(doc2)
        ComObject.ComRelease(doc2, True)
    End Sub
End Class

''' <summary>
''' WholeStory extends the selection to the whole story it lies in. After that, Fields covers every
''' field in that story, so WholeStory followed by Fields.Update refreshes them all.
''' </summary>
Public Class Selection
    Inherits ComObject
    Private mSelection As Word.Selection

    Public Sub New(ByVal selection As Word.Selection)
        MyBase.New(selection)
        mSelection = selection
    End Sub

    Public Sub WholeStory()
        mSelection.WholeStory()
    End Sub

    Public ReadOnly Property Fields() As Fields
        Get
            Return New Fields(mSelection.Fields)
        End Get
    End Property
End Class

Public Class Fields
    Inherits ComObject
    Private mFields As Word.Fields

    Public Sub New(ByVal fields As Word.Fields)
        MyBase.New(fields)
        mFields = fields
    End Sub

    ''' <summary>
    ''' Word returns 0 when all fields update without error, otherwise the index of the first field
    ''' that failed; the value is passed straight back.
    ''' </summary>
    Public Function Update() As Integer
        Return mFields.Update()
    End Function
End Class

Public Class Range
    Inherits ComObject
    Private mRange As Word.Range

    Public Sub New(ByVal range As Word.Range)
        MyBase.New(range)
        mRange = range
    End Sub

    Public ReadOnly Property Find() As Find
        Get
            Return New Find(mRange.Find)
        End Get
    End Property
End Class

''' <summary>
''' Text and the Replacement settings stay on the Word Find object. A caller therefore clears
''' formatting and sets them first, then calls Execute, which uses them.
''' </summary>
Public Class Find
    Inherits ComObject
    Private mFind As Word.Find

    Public Sub New(ByVal find As Word.Find)
        MyBase.New(find)
        mFind = find
    End Sub

    Public Sub ClearFormatting()
        mFind.ClearFormatting()
    End Sub

    Public Property Text() As String
        Get
            Return mFind.Text
        End Get
        Set(ByVal Value As String)
            mFind.Text = Value
        End Set
    End Property

    Public ReadOnly Property Replacement() As Replacement
        Get
            Return New Replacement(mFind.Replacement)
        End Get
    End Property

    ''' <summary>
    ''' Only Replace is passed, by name. CObj boxes the enum because the interop method takes its
    ''' optional arguments as Object, and the omitted ones are left to Word. Execute's found result
    ''' is dropped.
    ''' </summary>
    Public Sub Execute(ByVal Replace As Word.WdReplace)
        mFind.Execute(Replace:=CObj(Replace))
    End Sub
End Class

Public Class Replacement
    Inherits ComObject
    Private mReplacement As Word.Replacement

    Public Sub New(ByVal replacement As Word.Replacement)
        MyBase.New(replacement)
        mReplacement = replacement
    End Sub

    Public Property Text() As String
        Get
            Return mReplacement.Text
        End Get
        Set(ByVal Value As String)
            mReplacement.Text = Value
        End Set
    End Property

    Public Sub ClearFormatting()
        mReplacement.ClearFormatting()
    End Sub
End Class

Public Class Documents
    Inherits ComObject
    Private mDocuments As Word.Documents

    Public Sub New(ByVal documents As Word.Documents)
        MyBase.New(documents)
        mDocuments = documents
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mDocuments.Count
        End Get
    End Property
End Class

Public Class Document
    Inherits ComObject
    Private mDocument As Word.Document

    Public Sub New(ByVal document As Word.Document)
        MyBase.New(document)
        mDocument = document
    End Sub

    Public Sub Save()
        ' On a document that has never been saved, Word's Save asks the user for a file name.
        DirectCast(mDocument, Word._Document).Save()
    End Sub

    Public ReadOnly Property Content() As Range
        Get
            Return New Range(DirectCast(mDocument, Word._Document).Content)
        End Get
    End Property

    Public ReadOnly Property Path() As String
        Get
            Return DirectCast(mDocument, Word._Document).Path
        End Get
    End Property

    Public ReadOnly Property Saved() As Boolean
        Get
            Return DirectCast(mDocument, Word._Document).Saved
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return DirectCast(mDocument, Word._Document).Name
        End Get
    End Property

    Public ReadOnly Property CustomDocumentProperties() As InFocus3.IFOffice.DocumentProperties
        Get
            Return New InFocus3.IFOffice.DocumentProperties(DirectCast(mDocument, Word._Document).CustomDocumentProperties)
        End Get
    End Property

    Public ReadOnly Property BuiltInDocumentProperties() As InFocus3.IFOffice.DocumentProperties
        Get
            Return New InFocus3.IFOffice.DocumentProperties(DirectCast(mDocument, Word._Document).BuiltInDocumentProperties)
        End Get
    End Property
End Class
End Namespace
