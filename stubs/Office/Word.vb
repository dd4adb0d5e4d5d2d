' Stand-in for Microsoft Word's object model (Microsoft.Office.Interop.Word): the application with its documents,
' events and command bars, a document's text, properties and Find/Replace. A document is a plain text file on disk;
' its text is held as Word holds it, paragraphs ending in CR, and written with the system's line ends.
Namespace Microsoft.Office.Interop.Word
    Public Enum WdReplace
        wdReplaceNone = 0
        wdReplaceOne = 1
        wdReplaceAll = 2
    End Enum

    Public Enum WdSaveOptions
        wdPromptToSaveChanges = -2
        wdSaveChanges = -1
        wdDoNotSaveChanges = 0
    End Enum

    ''' <summary>The application's methods and properties (the class also carries the events).</summary>
    Public Interface _Application
        ReadOnly Property ActiveDocument() As Document
        ReadOnly Property CommandBars() As Global.Office.CommandBars
        ReadOnly Property Selection() As Selection
        ReadOnly Property UserName() As String
        ReadOnly Property Documents() As Documents
        Sub Quit()
    End Interface

    Public Class Application
        Implements _Application
        Private ReadOnly mDocuments As Documents
        Private ReadOnly mCommandBars As New Global.Office.CommandBars()
        Private ReadOnly mAddIns As New List(Of Global.Office.COMAddIn)
        Private mActive As Document
        Private mNewCount As Integer

        Public Event DocumentChange()
        Public Event Quit()
        Public Event DocumentBeforeClose(ByVal Doc As Document, ByRef Cancel As Boolean)
        Public Event DocumentOpen(ByVal Doc As Document)
        Public Event NewDocument(ByVal Doc As Document)
        ''' <summary>For the window: the active document, the document list or a text changed.</summary>
        Friend Event StateChanged()

        Public Sub New()
            mDocuments = New Documents(Me)
            StandIn.RunningObjects.Register("Word.Application", Me)
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return "Microsoft Word"
            End Get
        End Property
        Public ReadOnly Property Version() As String
            Get
                ' This stub always reports 11.0; Word reports the version that is actually
                ' installed.
                Return "11.0"
            End Get
        End Property
        ''' <summary>The loaded COM add-ins; the host adds them.</summary>
        Public ReadOnly Property COMAddIns() As List(Of Global.Office.COMAddIn)
            Get
                Return mAddIns
            End Get
        End Property
        Public ReadOnly Property CommandBars() As Global.Office.CommandBars Implements _Application.CommandBars
            Get
                Return mCommandBars
            End Get
        End Property
        Public ReadOnly Property Documents() As Documents Implements _Application.Documents
            Get
                Return mDocuments
            End Get
        End Property
        ''' <summary>Throws, as Word does, when no document is open.</summary>
        Public ReadOnly Property ActiveDocument() As Document Implements _Application.ActiveDocument
            Get
                If mActive Is Nothing Then Throw New System.Runtime.InteropServices.COMException("This command is not available because no document is open.", &H800A1098)
                Return mActive
            End Get
        End Property
        Public ReadOnly Property Selection() As Selection Implements _Application.Selection
            Get
                Return New Selection(ActiveDocument)
            End Get
        End Property
        Public ReadOnly Property UserName() As String Implements _Application.UserName
            Get
                ' This stub returns the operating system's login name; Word returns the user name
                ' set in its own options, which can differ.
                Return Environment.UserName
            End Get
        End Property

        ''' <summary>Closes every document (each raises DocumentBeforeClose), then raises Quit.</summary>
        Private Sub QuitWord() Implements _Application.Quit
            For Each doc As Document In mDocuments.ToArray()
                doc.Close()
                If mDocuments.Contains(doc) Then Return ' the close was cancelled
            Next
            RaiseEvent Quit()
            StandIn.RunningObjects.Revoke("Word.Application", Me)
        End Sub

        Friend Function NextNewName() As String
            mNewCount += 1
            Return "Document" & mNewCount
        End Function

        Friend Sub Activate(ByVal doc As Document)
            mActive = doc
            RaiseEvent DocumentChange()
            RaiseEvent StateChanged()
        End Sub
        Friend Sub OnNew(ByVal doc As Document)
            mActive = doc
            RaiseEvent NewDocument(doc)
            Activate(doc)
        End Sub
        Friend Sub OnOpen(ByVal doc As Document)
            mActive = doc
            RaiseEvent DocumentOpen(doc)
            Activate(doc)
        End Sub
        Friend Function OnBeforeClose(ByVal doc As Document) As Boolean
            Dim cancel As Boolean = False
            RaiseEvent DocumentBeforeClose(doc, cancel)
            Return cancel
        End Function
        Friend Sub OnClosed(ByVal doc As Document)
            If mActive Is doc Then mActive = mDocuments.Last()
            RaiseEvent DocumentChange()
            RaiseEvent StateChanged()
        End Sub
        Friend Sub OnTextChanged()
            RaiseEvent StateChanged()
        End Sub

        ''' <summary>For the host: the Word window (StandIn.WordWindow).</summary>
        Public Function CreateMainWindow() As Form
            Return New StandIn.WordWindow(Me)
        End Function
    End Class

    Public Class Documents
        Implements IEnumerable
        Private ReadOnly mApp As Application
        Private ReadOnly mList As New List(Of Document)
        Friend Sub New(ByVal app As Application)
            mApp = app
        End Sub
        Public ReadOnly Property Count() As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Object) As Document
            Get
                ' An unknown name gives Nothing in this stub, unlike Word, which raises an error
                ' when the requested member of the collection does not exist.
                If TypeOf Index Is String Then Return mList.Find(Function(d) String.Equals(d.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) OrElse String.Equals(d.FullName, CStr(Index)))
                ' An index below 1 or above Count raises ArgumentOutOfRangeException from the list
                ' in this stub, where Word raises a COMException.
                Return mList(CInt(Index) - 1)
            End Get
        End Property
        ''' <summary>A new empty document; raises NewDocument and DocumentChange.</summary>
        Public Function Add() As Document
            Dim doc As New Document(mApp, mApp.NextNewName(), "", "")
            mList.Add(doc)
            mApp.OnNew(doc)
            Return doc
        End Function
        ''' <summary>Opens a text file (a document already open is only activated); raises DocumentOpen and DocumentChange.</summary>
        Public Function Open(ByVal FileName As String) As Document
            Dim full As String = IO.Path.GetFullPath(FileName)
            Dim doc As Document = mList.Find(Function(d) d.FullName = full)
            If doc IsNot Nothing Then
                mApp.Activate(doc)
                Return doc
            End If
            Dim text As String = IO.File.ReadAllText(full).Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
            doc = New Document(mApp, IO.Path.GetFileName(full), IO.Path.GetDirectoryName(full), text)
            mList.Add(doc)
            mApp.OnOpen(doc)
            Return doc
        End Function
        Friend Sub Remove(ByVal doc As Document)
            mList.Remove(doc)
        End Sub
        Friend Function Contains(ByVal doc As Document) As Boolean
            Return mList.Contains(doc)
        End Function
        Friend Function Last() As Document
            Return If(mList.Count = 0, Nothing, mList(mList.Count - 1))
        End Function
        Friend Function ToArray() As Document()
            Return mList.ToArray()
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>The document's methods and properties.</summary>
    Public Interface _Document
        Sub Save()
        Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        ReadOnly Property Content() As Range
        ReadOnly Property Path() As String
        Property Saved() As Boolean
        ReadOnly Property Name() As String
        ReadOnly Property CustomDocumentProperties() As Object
        ReadOnly Property BuiltInDocumentProperties() As Object
    End Interface

    Public Class Document
        Implements _Document
        Private ReadOnly mApp As Application
        Private mName As String
        Private mPath As String
        Private mText As String
        Private mSaved As Boolean = True
        ''' <summary>
        ''' This stub holds only these five built-in properties; Word's built-in collection also has
        ''' others, such as Last Author and Creation Date.
        ''' </summary>
        Private ReadOnly mBuiltIn As New Global.Office.DocumentProperties("Title", "Subject", "Author", "Keywords", "Comments")
        Private ReadOnly mCustom As New Global.Office.DocumentProperties()

        Friend Sub New(ByVal app As Application, ByVal name As String, ByVal path As String, ByVal text As String)
            mApp = app
            mName = name
            mPath = path
            mText = text
            mBuiltIn("Author").Value = app.UserName
        End Sub

        Public ReadOnly Property Name() As String Implements _Document.Name
            Get
                Return mName
            End Get
        End Property
        ''' <summary>The folder; empty for a document never saved.</summary>
        Public ReadOnly Property Path() As String Implements _Document.Path
            Get
                Return mPath
            End Get
        End Property
        Public ReadOnly Property FullName() As String
            Get
                Return If(mPath = "", mName, IO.Path.Combine(mPath, mName))
            End Get
        End Property
        Public Property Saved() As Boolean Implements _Document.Saved
            Get
                Return mSaved
            End Get
            Set(ByVal value As Boolean)
                mSaved = value
            End Set
        End Property
        Public ReadOnly Property Content() As Range Implements _Document.Content
            Get
                Return New Range(Me)
            End Get
        End Property
        Public ReadOnly Property BuiltInDocumentProperties() As Object Implements _Document.BuiltInDocumentProperties
            Get
                Return mBuiltIn
            End Get
        End Property
        Public ReadOnly Property CustomDocumentProperties() As Object Implements _Document.CustomDocumentProperties
            Get
                Return mCustom
            End Get
        End Property

        ''' <summary>The whole text, paragraphs ending in CR.</summary>
        Friend Property Text() As String
            Get
                Return mText
            End Get
            Set(ByVal value As String)
                If value = mText Then Return
                mText = value
                mSaved = False
                mApp.OnTextChanged()
            End Set
        End Property

        ''' <summary>Writes the text to the file; a document never saved gets a new file in the documents folder.</summary>
        Public Sub Save() Implements _Document.Save
            ' Word shows the Save As dialog for a document that was never saved; this stub asks
            ' nothing and picks a free file name in the documents folder.
            If mPath = "" Then
                Dim file As String = StandIn.OfficeFiles.FreePath(StandIn.OfficeFiles.DocumentsFolder("WORD_STANDIN_DOCS"), mName, ".txt")
                mPath = IO.Path.GetDirectoryName(file)
                mName = IO.Path.GetFileName(file)
            End If
            IO.File.WriteAllText(FullName, mText.Replace(vbCr, Environment.NewLine))
            mSaved = True
            mApp.OnTextChanged()
        End Sub

        ''' <summary>Raises DocumentBeforeClose (which may cancel), saves as asked (a person is asked when SaveChanges
        ''' is not given and the text changed), and closes.</summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing) Implements _Document.Close
            If mApp.OnBeforeClose(Me) Then Return
            Dim choice As WdSaveOptions = If(SaveChanges Is Nothing, WdSaveOptions.wdPromptToSaveChanges, CType(SaveChanges, WdSaveOptions))
            If Not mSaved AndAlso choice = WdSaveOptions.wdPromptToSaveChanges Then
                Select Case MessageBox.Show("Do you want to save the changes to " & mName & "?", "Microsoft Word", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    Case DialogResult.Cancel : Return
                    Case DialogResult.Yes : choice = WdSaveOptions.wdSaveChanges
                End Select
            End If
            If Not mSaved AndAlso choice = WdSaveOptions.wdSaveChanges Then Save()
            mApp.Documents.Remove(Me)
            mApp.OnClosed(Me)
        End Sub

        ''' <summary>Makes this the active document (DocumentChange).</summary>
        Public Sub Activate()
            mApp.Activate(Me)
        End Sub
    End Class

    ''' <summary>A part of a document; here always its whole text (what Document.Content gives).</summary>
    Public Class Range
        Private ReadOnly mDocument As Document
        Friend Sub New(ByVal document As Document)
            mDocument = document
        End Sub
        Public Property Text() As String
            Get
                Return mDocument.Text
            End Get
            Set(ByVal value As String)
                ' This stub stores the text exactly as given; Word always keeps a final paragraph
                ' mark at the end of a document's content.
                mDocument.Text = value
            End Set
        End Property
        Public ReadOnly Property Find() As Find
            Get
                Return New Find(mDocument)
            End Get
        End Property
    End Class

    Public Class Find
        Private ReadOnly mDocument As Document
        Private ReadOnly mReplacement As New Replacement()
        Friend Sub New(ByVal document As Document)
            mDocument = document
        End Sub
        Public Property Text() As String = ""
        Public ReadOnly Property Replacement() As Replacement
            Get
                Return mReplacement
            End Get
        End Property
        ''' <summary>A plain-text document carries no formatting to clear.</summary>
        Public Sub ClearFormatting()
        End Sub
        ''' <summary>Searches the text for Text, ignoring case as Word does by default; with wdReplaceOne or
        ''' wdReplaceAll puts Replacement.Text in place of the first or of every occurrence. True when found.</summary>
        Public Function Execute(Optional ByVal Replace As Object = Nothing) As Boolean
            Dim mode As WdReplace = If(Replace Is Nothing, WdReplace.wdReplaceNone, CType(Replace, WdReplace))
            If Text = "" Then Return False
            Dim source As String = mDocument.Text
            Dim at As Integer = source.IndexOf(Text, StringComparison.OrdinalIgnoreCase)
            If at < 0 Then Return False
            ' A successful search without replacing changes nothing in this stub; in Word, a
            ' successful Find moves the range or selection onto the found text.
            If mode = WdReplace.wdReplaceNone Then Return True
            Dim result As New System.Text.StringBuilder()
            Dim from As Integer = 0
            Do While at >= 0
                result.Append(source, from, at - from).Append(mReplacement.Text)
                from = at + Text.Length
                If mode = WdReplace.wdReplaceOne Then Exit Do
                at = source.IndexOf(Text, from, StringComparison.OrdinalIgnoreCase)
            Loop
            result.Append(source, from, source.Length - from)
            mDocument.Text = result.ToString()
            Return True
        End Function
    End Class

    Public Class Replacement
        Public Property Text() As String = ""
        Public Sub ClearFormatting()
        End Sub
    End Class

    ''' <summary>The selection in the active document.</summary>
    Public Class Selection
        Private ReadOnly mDocument As Document
        Private mStart As Integer
        Private mEnd As Integer
        Friend Sub New(ByVal document As Document)
            mDocument = document
        End Sub
        ''' <summary>Selects the whole text.</summary>
        Public Sub WholeStory()
            mStart = 0
            mEnd = mDocument.Text.Length
        End Sub
        Public ReadOnly Property Fields() As Fields
            Get
                Return New Fields()
            End Get
        End Property
    End Class

    ''' <summary>The fields in a selection. A plain-text document holds no fields.</summary>
    Public Class Fields
        Public ReadOnly Property Count() As Integer
            Get
                Return 0
            End Get
        End Property
        ''' <summary>0 when every field updated (there is none to fail).</summary>
        Public Function Update() As Integer
            Return 0
        End Function
    End Class
End Namespace
