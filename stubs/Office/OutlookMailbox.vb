' Part of the Outlook stand-in: the one mailbox of this machine (a store of folders and items), kept in an XML file
' at $OUTLOOK_STANDIN_MAILBOX (default ~/.outlook-standin/mailbox.xml), read on first use and written on every
' change, so Config and a later Outlook run see the same folders and IDs. It also holds what is open in this
' process: the explorer and the inspectors.
Imports System.Xml
Imports OL = Microsoft.Office.Interop.Outlook

Namespace StandIn
    Public NotInheritable Class OutlookMailbox
        Private Shared mInstance As OutlookMailbox
        Private ReadOnly mPath As String
        Friend StoreID As String
        Friend Root As OL.MAPIFolder
        Friend ReadOnly Session As New OL.[NameSpace]()
        Friend ReadOnly Inspectors As New OL.Inspectors()
        Friend ActiveExplorer As OL.Explorer
        Friend ActiveInspector As OL.Inspector
        ''' <summary>Raised when folders are added or removed, so the explorer window shows the tree again.</summary>
        Public Event FoldersChanged()

        Friend Shared ReadOnly Property Instance() As OutlookMailbox
            Get
                If mInstance Is Nothing Then mInstance = New OutlookMailbox()
                Return mInstance
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentUserName() As String
            Get
                Return Environment.UserName
            End Get
        End Property

        Friend Shared Function NewId() As String
            Return "00000000" & Guid.NewGuid().ToString("N").ToUpperInvariant()
        End Function

        Private Sub New()
            mPath = Environment.GetEnvironmentVariable("OUTLOOK_STANDIN_MAILBOX")
            If String.IsNullOrEmpty(mPath) Then mPath = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".outlook-standin", "mailbox.xml")
            If IO.File.Exists(mPath) Then
                Dim doc As New XmlDocument()
                doc.Load(mPath)
                StoreID = doc.DocumentElement.GetAttribute("store")
                Root = ReadFolder(CType(doc.DocumentElement.SelectSingleNode("folder"), XmlElement), Session)
            Else
                StoreID = NewId()
                Root = New OL.MAPIFolder("Personal Folders", OL.OlItemType.olMailItem, Session)
                Dim defaults() As Object = {"Deleted Items", OL.OlDefaultFolders.olFolderDeletedItems, OL.OlItemType.olMailItem,
                    "Inbox", OL.OlDefaultFolders.olFolderInbox, OL.OlItemType.olMailItem,
                    "Outbox", OL.OlDefaultFolders.olFolderOutbox, OL.OlItemType.olMailItem,
                    "Sent Items", OL.OlDefaultFolders.olFolderSentMail, OL.OlItemType.olMailItem,
                    "Drafts", OL.OlDefaultFolders.olFolderDrafts, OL.OlItemType.olMailItem,
                    "Calendar", OL.OlDefaultFolders.olFolderCalendar, OL.OlItemType.olAppointmentItem,
                    "Contacts", OL.OlDefaultFolders.olFolderContacts, OL.OlItemType.olContactItem,
                    "Tasks", OL.OlDefaultFolders.olFolderTasks, OL.OlItemType.olTaskItem,
                    "Notes", OL.OlDefaultFolders.olFolderNotes, OL.OlItemType.olNoteItem}
                ' A new mailbox gets only these nine default folders. For any other kind, such as
                ' Journal or Junk E-mail, DefaultFolder gives Nothing, where Outlook's
                ' GetDefaultFolder returns a folder for those kinds.
                For i As Integer = 0 To defaults.Length - 1 Step 3
                    Dim f As New OL.MAPIFolder(CStr(defaults(i)), CType(defaults(i + 2), OL.OlItemType), Root)
                    f.DefaultKind = CType(defaults(i + 1), OL.OlDefaultFolders)
                    Root.SubFolders.Add(f)
                Next
                Save()
            End If
        End Sub

        Private Function ReadFolder(ByVal e As XmlElement, ByVal parent As Object) As OL.MAPIFolder
            Dim f As New OL.MAPIFolder(e.GetAttribute("name"), CType(CInt(e.GetAttribute("type")), OL.OlItemType), parent, e.GetAttribute("id"))
            If e.HasAttribute("default") Then f.DefaultKind = CType(CInt(e.GetAttribute("default")), OL.OlDefaultFolders)
            For Each c As XmlElement In e.ChildNodes
                If c.Name = "folder" Then f.SubFolders.Add(ReadFolder(c, f)) Else f.Contents.Add(ItemCore.FromXml(c, f))
            Next
            Return f
        End Function

        Private Sub WriteFolder(ByVal w As XmlWriter, ByVal f As OL.MAPIFolder)
            w.WriteStartElement("folder")
            w.WriteAttributeString("id", f.EntryID)
            w.WriteAttributeString("name", f.Name)
            w.WriteAttributeString("type", CInt(f.DefaultItemType).ToString())
            If f.DefaultKind <> 0 Then w.WriteAttributeString("default", CInt(f.DefaultKind).ToString())
            For Each item As ItemCore In f.Contents
                item.WriteXml(w, True)
            Next
            For Each s As OL.MAPIFolder In f.SubFolders
                WriteFolder(w, s)
            Next
            w.WriteEndElement()
        End Sub

        ''' <summary>Writes the whole mailbox to its file.</summary>
        Friend Sub Save()
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(mPath)))
            Using w As XmlWriter = XmlWriter.Create(mPath, New XmlWriterSettings With {.Indent = True, .NewLineHandling = NewLineHandling.Entitize})
                w.WriteStartElement("mailbox")
                w.WriteAttributeString("store", StoreID)
                WriteFolder(w, Root)
                w.WriteEndElement()
            End Using
        End Sub

        Friend Sub OnFoldersChanged()
            Save()
            RaiseEvent FoldersChanged()
        End Sub

        Friend Function AllFolders() As List(Of OL.MAPIFolder)
            Dim list As New List(Of OL.MAPIFolder)
            Dim walk As Action(Of OL.MAPIFolder) = Sub(f)
                                                     list.Add(f)
                                                     For Each s As OL.MAPIFolder In f.SubFolders
                                                         walk(s)
                                                     Next
                                                 End Sub
            walk(Root)
            Return list
        End Function

        Friend Function DefaultFolder(ByVal kind As OL.OlDefaultFolders) As OL.MAPIFolder
            Return AllFolders().Find(Function(f) f.DefaultKind = kind)
        End Function

        Friend Function FindFolder(ByVal entryId As String) As OL.MAPIFolder
            Return AllFolders().Find(Function(f) f.EntryID = entryId)
        End Function

        Friend Function FindItem(ByVal entryId As String) As ItemCore
            For Each f As OL.MAPIFolder In AllFolders()
                Dim found As ItemCore = f.Contents.Find(Function(i) i.EntryID = entryId)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        ''' <summary>The contact whose full name or e-mail address is the given text.</summary>
        Friend Function FindContact(ByVal name As String) As OL.ContactItem
            ' Only whole-text matches on FullName or Email1Address count, ignoring case, and the
            ' first match in tree order wins. Outlook's name resolution can also match partial or
            ' other names.
            For Each f As OL.MAPIFolder In AllFolders()
                For Each c As OL.ContactItem In f.Contents.OfType(Of OL.ContactItem)()
                    If String.Equals(c.Email1Address, name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(c.FullName, name, StringComparison.OrdinalIgnoreCase) Then Return c
                Next
            Next
            Return Nothing
        End Function

        Friend Function InspectorOf(ByVal item As ItemCore) As OL.Inspector
            For Each insp As OL.Inspector In Inspectors
                If insp.CurrentItem Is item Then Return insp
            Next
            Return Nothing
        End Function

        ''' <summary>Display: the item's open window comes to the front, or a new inspector opens (Open, then
        ''' Inspectors.NewInspector, then the window).</summary>
        Friend Sub OpenInspector(ByVal item As ItemCore)
            Dim insp As OL.Inspector = InspectorOf(item)
            If insp Is Nothing Then
                If item.RaiseItemEvent("Open") Then Return
                insp = New OL.InspectorClass(item)
                Inspectors.Add(insp)
                insp.Window = New InspectorWindow(insp)
            End If
            ActiveInspector = insp
            insp.Window.Show()
            insp.Window.Activate()
        End Sub
    End Class
End Namespace
