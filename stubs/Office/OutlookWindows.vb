' Part of the Outlook stand-in: its windows. The Explorer window (folder tree, the folder's items, the explorer's
' command bars), the Inspector window (an item's fields, its command bars, Save/Send/Close) and the folder picker.
Imports OL = Microsoft.Office.Interop.Outlook

Namespace StandIn
    Public Class ExplorerWindow
        Inherits Form
        Private WithEvents mExplorer As OL.Explorer
        Private WithEvents mMailbox As OutlookMailbox
        Private WithEvents mItems As OL.Items
        Private WithEvents mTree As New TreeView With {.Dock = DockStyle.Left, .Width = 220, .HideSelection = False}
        Private WithEvents mList As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
        Private mFilling As Boolean

        ''' <summary>Makes the application's explorer (showing the Inbox) and its window, not yet shown.</summary>
        Public Shared Function Open(ByVal app As OL.Application) As Form
            Dim expl As New OL.Explorer(OutlookMailbox.Instance.DefaultFolder(OL.OlDefaultFolders.olFolderInbox))
            OutlookMailbox.Instance.ActiveExplorer = expl
            expl.Window = New ExplorerWindow(expl)
            Return expl.Window
        End Function

        Private Sub New(ByVal expl As OL.Explorer)
            mExplorer = expl
            mMailbox = OutlookMailbox.Instance
            Text = "Outlook"
            Size = New Size(900, 600)
            ' The list shows only each item's caption and modification time, unlike Outlook, whose
            ' folder views show columns suited to the kind of item the folder holds.
            mList.Columns.Add("Item", 450)
            mList.Columns.Add("Modified", 160)
            Dim tools As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
            tools.Items.Add("New Mail", Nothing, Sub() NewItem(OL.OlDefaultFolders.olFolderInbox))
            tools.Items.Add("New Appointment", Nothing, Sub() NewItem(OL.OlDefaultFolders.olFolderCalendar))
            tools.Items.Add("New Task", Nothing, Sub() NewItem(OL.OlDefaultFolders.olFolderTasks))
            tools.Items.Add("New Contact", Nothing, Sub() NewItem(OL.OlDefaultFolders.olFolderContacts))
            tools.Items.Add("Delete", Nothing, Sub()
                                                   For Each i As ListViewItem In mList.SelectedItems
                                                       CType(i.Tag, ItemCore).Delete()
                                                   Next
                                               End Sub)
            Controls.Add(mList)
            Controls.Add(New Splitter With {.Dock = DockStyle.Left})
            Controls.Add(mTree)
            Controls.Add(tools)
            FillTree()
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            ' The bars the add-in added at startup are there by now.
            Controls.Add(New CommandBarsView(mExplorer.CommandBars))
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            MyBase.OnFormClosed(e)
            mExplorer.Closed()
        End Sub

        Private Sub NewItem(ByVal kind As OL.OlDefaultFolders)
            CType(mMailbox.DefaultFolder(kind).Items.Add(), ItemCore).Display()
        End Sub

        Private Sub FillTree() Handles mMailbox.FoldersChanged
            mFilling = True
            mTree.Nodes.Clear()
            Dim add As Action(Of TreeNodeCollection, OL.MAPIFolder) = Sub(nodes, f)
                                                                         Dim n As TreeNode = nodes.Add(f.Name)
                                                                         n.Tag = f
                                                                         If f Is mExplorer.CurrentFolder Then mTree.SelectedNode = n
                                                                         For Each s As OL.MAPIFolder In f.SubFolders
                                                                             add(n.Nodes, s)
                                                                         Next
                                                                     End Sub
            add(mTree.Nodes, mMailbox.Root)
            mTree.ExpandAll()
            mFilling = False
            FillList()
        End Sub

        Private Sub mTree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles mTree.AfterSelect
            If mFilling OrElse e.Node.Tag Is mExplorer.CurrentFolder Then Return
            mExplorer.CurrentFolder = CType(e.Node.Tag, OL.MAPIFolder)
        End Sub

        Private Sub mExplorer_FolderSwitch() Handles mExplorer.FolderSwitch
            FillTree()
        End Sub

        Private Sub FillList() Handles mItems.ItemAdd, mItems.ItemChange, mItems.ItemRemove
            mItems = mExplorer.CurrentFolder.Items
            mList.BeginUpdate()
            mList.Items.Clear()
            For Each item As ItemCore In mExplorer.CurrentFolder.Contents
                mList.Items.Add(New ListViewItem({item.Caption, item.LastModificationTime.ToString()}) With {.Tag = item})
            Next
            mList.EndUpdate()
        End Sub

        Private Sub mList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mList.SelectedIndexChanged
            mExplorer.SetSelection(mList.SelectedItems.Cast(Of ListViewItem)().Select(Function(i) i.Tag))
        End Sub

        Private Sub mList_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles mList.DoubleClick
            If mList.SelectedItems.Count > 0 Then CType(mList.SelectedItems(0).Tag, ItemCore).Display()
        End Sub
    End Class

    Friend Class InspectorWindow
        Inherits Form
        Private ReadOnly mInspector As OL.Inspector

        Friend Sub New(ByVal insp As OL.Inspector)
            mInspector = insp
            Dim item As ItemCore = CType(insp.CurrentItem, ItemCore)
            Text = item.GetType().Name & " - " & item.Caption
            Size = New Size(520, 560)
            ' The item's fields are shown as a property grid of its public properties in
            ' alphabetical order, unlike Outlook's inspector, which shows a form laid out for the
            ' kind of item.
            Dim grid As New PropertyGrid With {.Dock = DockStyle.Fill, .SelectedObject = item, .ToolbarVisible = False, .PropertySort = PropertySort.Alphabetical, .HelpVisible = False}
            ' Lines typed in a field (Mono's text box ends them with LF) are kept with CR LF, as Outlook keeps them.
            AddHandler grid.PropertyValueChanged, Sub(s, e) If TypeOf e.ChangedItem.Value Is String Then e.ChangedItem.PropertyDescriptor.SetValue(item, CStr(e.ChangedItem.Value).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf))
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
            Dim save As New Button With {.Text = "Save"}
            AddHandler save.Click, Sub() item.Save()
            buttons.Controls.Add(save)
            If TypeOf item Is OL.MailItem Then
                Dim send As New Button With {.Text = "Send"}
                AddHandler send.Click, Sub() item.Send()
                buttons.Controls.Add(send)
            End If
            Dim close As New Button With {.Text = "Close"}
            AddHandler close.Click, Sub() mInspector.Close(OL.OlInspectorClose.olPromptForSave)
            buttons.Controls.Add(close)
            Controls.Add(grid)
            Controls.Add(buttons)
            Controls.Add(New CommandBarsView(insp.CommandBars))
        End Sub

        Protected Overrides Sub OnActivated(ByVal e As EventArgs)
            MyBase.OnActivated(e)
            If Not mInspector.Closing Then mInspector.Activated()
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            ' Closing the window is the inspector's Close (which may be cancelled); it disposes the window itself.
            If Not mInspector.Closing Then
                e.Cancel = True
                BeginInvoke(New MethodInvoker(Sub() mInspector.Close(OL.OlInspectorClose.olPromptForSave)))
            End If
            MyBase.OnFormClosing(e)
        End Sub
    End Class

    ''' <summary>Outlook's folder picker: the folder tree, OK and Cancel.</summary>
    Friend Class PickFolderDialog
        Inherits Form
        Private ReadOnly mTree As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}
        ' The folder chosen, kept as the selection changes: the tree forgets it once the dialog closes.
        Friend Folder As OL.MAPIFolder
        Friend Sub New()
            Text = "Select Folder"
            Size = New Size(360, 420)
            StartPosition = FormStartPosition.CenterScreen
            Dim add As Action(Of TreeNodeCollection, OL.MAPIFolder) = Sub(nodes, f)
                                                                         Dim n As TreeNode = nodes.Add(f.Name)
                                                                         n.Tag = f
                                                                         For Each s As OL.MAPIFolder In f.SubFolders
                                                                             add(n.Nodes, s)
                                                                         Next
                                                                     End Sub
            add(mTree.Nodes, OutlookMailbox.Instance.Root)
            mTree.ExpandAll()
            AddHandler mTree.AfterSelect, Sub(sender, e) Folder = CType(e.Node.Tag, OL.MAPIFolder)
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
            Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            buttons.Controls.Add(cancel)
            buttons.Controls.Add(ok)
            AcceptButton = ok
            CancelButton = cancel
            Controls.Add(mTree)
            Controls.Add(buttons)
        End Sub
    End Class
End Namespace
