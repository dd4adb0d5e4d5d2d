' Part of the Word and Excel hosts' stand-in: their main windows. Each shows the application's command bars (the
' add-ins' bars), New/Open/Save/Close buttons that drive the object model (so its events reach the add-ins), a list
' of the open documents or workbooks, and the active one's text in an editable box.
Namespace StandIn
    Public MustInherit Class OfficeWindow
        Inherits Form
        Private ReadOnly mFiles As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 250}
        ''' <summary>
        ''' The active document or workbook is shown as plain text in a monospaced box, unlike Word
        ''' and Excel, which show formatted pages or a grid of cells.
        ''' </summary>
        Private ReadOnly mText As New TextBox With {.Multiline = True, .AcceptsReturn = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 10)}
        Private ReadOnly mFolderVariable As String
        Private mShowing As Boolean
        Private mClosing As Boolean

        Protected Sub New(ByVal bars As Global.Office.CommandBars, ByVal folderVariable As String)
            mFolderVariable = folderVariable
            Size = New Size(800, 560)
            Dim strip As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden}
            strip.Items.Add("New", Nothing, Sub() NewFile())
            strip.Items.Add("Open...", Nothing, Sub() OpenClicked())
            strip.Items.Add("Save", Nothing, Sub() If Count() > 0 Then SaveActive())
            strip.Items.Add("Close", Nothing, Sub() If Count() > 0 Then CloseActive())
            strip.Items.Add(New ToolStripSeparator())
            strip.Items.Add(mFiles)
            AddHandler mFiles.SelectedIndexChanged, Sub() If Not mShowing AndAlso mFiles.SelectedIndex >= 0 Then Activate(mFiles.SelectedIndex + 1)
            AddHandler mText.TextChanged, Sub() If Not mShowing AndAlso Count() > 0 Then ActiveText = mText.Text.Replace(vbCrLf, vbLf)
            Controls.Add(mText)
            Controls.Add(New CommandBarsView(bars))
            Controls.Add(strip)
        End Sub

        Protected MustOverride ReadOnly Property AppName() As String
        Protected MustOverride Function Count() As Integer
        Protected MustOverride Function FileName(ByVal index As Integer) As String
        Protected MustOverride Function ActiveIndex() As Integer
        Protected MustOverride Overloads Sub Activate(ByVal index As Integer)
        ''' <summary>The active file's text with LF line ends.</summary>
        Protected MustOverride Property ActiveText() As String
        Protected MustOverride Sub NewFile()
        Protected MustOverride Sub OpenFile(ByVal path As String)
        Protected MustOverride Sub SaveActive()
        Protected MustOverride Sub CloseActive()
        ''' <summary>Quits the application; False when a close was cancelled.</summary>
        Protected MustOverride Function QuitApp() As Boolean

        Private Sub OpenClicked()
            Using dialog As New OpenFileDialog With {.InitialDirectory = OfficeFiles.DocumentsFolder(mFolderVariable)}
                If dialog.ShowDialog(Me) = DialogResult.OK Then OpenFile(dialog.FileName)
            End Using
        End Sub

        ''' <summary>Shows the open files and the active one's text again.</summary>
        Protected Sub ShowState()
            If mClosing Then Return
            mShowing = True
            mFiles.Items.Clear()
            For i As Integer = 1 To Count()
                mFiles.Items.Add(FileName(i))
            Next
            mFiles.SelectedIndex = ActiveIndex() - 1
            Dim shown As String = If(Count() > 0, ActiveText.Replace(vbLf, vbCrLf), "")
            If mText.Text.Replace(vbCrLf, vbLf) <> shown.Replace(vbCrLf, vbLf) Then mText.Text = shown ' Mono's text box ends a typed line with LF
            mText.Enabled = Count() > 0
            Text = AppName & If(Count() > 0, " - " & FileName(ActiveIndex()), "")
            mShowing = False
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            mClosing = True
            If Not QuitApp() Then e.Cancel = True
            mClosing = Not e.Cancel
            If e.Cancel Then ShowState()
            MyBase.OnFormClosing(e)
        End Sub
    End Class

    Public Class WordWindow
        Inherits OfficeWindow
        Private WithEvents mApp As Global.Microsoft.Office.Interop.Word.Application
        Public Sub New(ByVal app As Global.Microsoft.Office.Interop.Word.Application)
            MyBase.New(app.CommandBars, "WORD_STANDIN_DOCS")
            mApp = app
            ShowState()
        End Sub
        Private Sub mApp_StateChanged() Handles mApp.StateChanged
            ShowState()
        End Sub
        Protected Overrides ReadOnly Property AppName() As String
            Get
                Return "Microsoft Word"
            End Get
        End Property
        Protected Overrides Function Count() As Integer
            Return mApp.Documents.Count
        End Function
        Protected Overrides Function FileName(ByVal index As Integer) As String
            Return mApp.Documents(index).Name
        End Function
        Protected Overrides Function ActiveIndex() As Integer
            If Count() = 0 Then Return 0
            Return Array.IndexOf(mApp.Documents.ToArray(), mApp.ActiveDocument) + 1
        End Function
        Protected Overrides Sub Activate(ByVal index As Integer)
            mApp.Documents(index).Activate()
        End Sub
        Protected Overrides Property ActiveText() As String
            Get
                Return mApp.ActiveDocument.Content.Text.Replace(vbCr, vbLf)
            End Get
            Set(ByVal value As String)
                mApp.ActiveDocument.Content.Text = value.Replace(vbLf, vbCr)
            End Set
        End Property
        Protected Overrides Sub NewFile()
            mApp.Documents.Add()
        End Sub
        Protected Overrides Sub OpenFile(ByVal path As String)
            mApp.Documents.Open(path)
        End Sub
        Protected Overrides Sub SaveActive()
            mApp.ActiveDocument.Save()
        End Sub
        Protected Overrides Sub CloseActive()
            mApp.ActiveDocument.Close()
        End Sub
        Protected Overrides Function QuitApp() As Boolean
            CType(mApp, Global.Microsoft.Office.Interop.Word._Application).Quit()
            Return mApp.Documents.Count = 0
        End Function
    End Class

    Public Class ExcelWindow
        Inherits OfficeWindow
        Private WithEvents mApp As Global.Microsoft.Office.Interop.Excel.Application
        Public Sub New(ByVal app As Global.Microsoft.Office.Interop.Excel.Application)
            MyBase.New(app.CommandBars, "EXCEL_STANDIN_DOCS")
            mApp = app
            ShowState()
        End Sub
        Private Sub mApp_StateChanged() Handles mApp.StateChanged
            ShowState()
        End Sub
        Protected Overrides ReadOnly Property AppName() As String
            Get
                Return "Microsoft Excel"
            End Get
        End Property
        Protected Overrides Function Count() As Integer
            Return mApp.Workbooks.Count
        End Function
        Protected Overrides Function FileName(ByVal index As Integer) As String
            Return mApp.Workbooks(index).Name
        End Function
        Protected Overrides Function ActiveIndex() As Integer
            Return Array.IndexOf(mApp.Workbooks.ToArray(), mApp.ActiveWorkbook) + 1
        End Function
        Protected Overrides Sub Activate(ByVal index As Integer)
            mApp.Workbooks(index).Activate()
        End Sub
        Protected Overrides Property ActiveText() As String
            Get
                Return mApp.ActiveWorkbook.Content.Replace(vbCrLf, vbLf)
            End Get
            Set(ByVal value As String)
                mApp.ActiveWorkbook.Content = value
            End Set
        End Property
        Protected Overrides Sub NewFile()
            mApp.Workbooks.Add()
        End Sub
        Protected Overrides Sub OpenFile(ByVal path As String)
            mApp.Workbooks.Open(path)
        End Sub
        Protected Overrides Sub SaveActive()
            mApp.ActiveWorkbook.Save()
        End Sub
        Protected Overrides Sub CloseActive()
            mApp.ActiveWorkbook.Close()
        End Sub
        Protected Overrides Function QuitApp() As Boolean
            mApp.Quit()
            Return mApp.Workbooks.Count = 0
        End Function
    End Class
End Namespace
