Option Strict On
'
' ExcelAddin.vb: Excel addin class
'
Imports System.Runtime.InteropServices
Imports InFocus3.IFExcel

''' <summary>
''' State is shared, so every instance uses one Excel application, one toolbar and one set of cached
''' Outlook objects.
''' </summary>
Public Class ExcelAddin

#Region "Declarations and Accessors"


    ''' <summary>
    ''' Held WithEvents so that Quit and the workbook events below are handled.
    ''' </summary>
    Friend Shared WithEvents ExApp As InFocus3.IFExcel.Application
    Friend Shared ExBar As InFocus3.IFOffice.CommandBar
    Friend Shared WithEvents ExButBarHelp As IFOffice.CommandBar.Button
    Friend Shared WithEvents ExButBarTrack As IFOffice.CommandBar.Button


    'Outlook
    Friend Shared OlApp As InFocus3.IFOutlook.Application
    Friend Shared OlExpl As InFocus3.IFOutlook.Explorer
    Friend Shared OlNS As InFocus3.IFOutlook.MAPINameSpace
    Friend Shared OlContactsFolder As InFocus3.IFOutlook.MAPIFolder
    ''' <summary>
    ''' Last contact found selected in Outlook; ExButBarTrack_Click uses it to prefill the track
    ''' form.
    ''' </summary>
    Friend Shared OlContact As InFocus3.IFOutlook.Contact

    Friend Shared mTrackForm As InFocus3.frmExcelTrackForm

#End Region

#Region "Public Properties and Methods "

    ''' <summary>
    ''' Stores the Excel application before CreateButtons, which reads its CommandBars.
    ''' </summary>
    Sub New(ByVal app As InFocus3.IFExcel.Application)

        ExApp = app
        CreateButtons()
    End Sub

    ''' <summary>
    ''' Refreshes the cached Outlook objects. Each old reference is released before it is replaced.
    ''' If Outlook is not running, it returns early and the remaining fields keep their previous
    ''' values.
    ''' </summary>
    Friend Shared Sub UpdateOutlookStatus()
        Dim objSel As InFocus3.IFOutlook.Selection
        Dim objItem As InFocus3.IFOutlook.Item
        Dim objFolder As InFocus3.IFOutlook.MAPIFolder

        'If we need to get Outlook
        ComObject.ComRelease(OlApp, True)
        ' OlApp is released and then re-fetched on every call, so a restarted Outlook is picked
        ' up.
        OlApp = InFocus3.IFOutlook.Application.GetRunning()
        If OlApp Is Nothing Then Exit Sub

        'Get all the outlook objects we might want
        ComObject.ComRelease(OlNS, True)
        OlNS = OlApp.GetMapiNamespace
        ComObject.ComRelease(OlContactsFolder, True)
        ' The contacts folder is found by the entry and store IDs held on Addin.
        OlContactsFolder = OlNS.GetFolderFromID(Addin.IfContactsEntry, Addin.IfContactsStore)
        ComObject.ComRelease(OlExpl, True)
        OlExpl = OlApp.ActiveExplorer

        'If we're in Outlook and we have a contacts folder, try to get selected contact
        If Not OlExpl Is Nothing Then objFolder = OlExpl.CurrentFolder
        If Not objFolder Is Nothing Then
            ' A selection is only considered when EqualOrParent accepts the current folder against
            ' the contacts folder.
            If IFOutlook.MAPIFolder.EqualOrParent(objFolder, OlContactsFolder) Then
                objSel = OlExpl.Selection
                ' An empty selection leaves OlContact as it was.
                If objSel.Count > 0 Then
                    objItem = objSel.Item(1)
                    If objItem.ObjectClass = IFOutlook.wrpObjectClass.Contact Then
                        ' The old contact is released only when the selection holds a different
                        ' item.
                        If (Not OlContact Is Nothing) AndAlso objItem.EntryID <> OlContact.EntryID Then
                            ComObject.ComRelease(OlContact, True)
                        End If
                        OlContact = DirectCast(objItem, InFocus3.IFOutlook.Contact)
                    Else
                        ' Non-contact selection: the item and any cached contact are released and
                        ' cleared, so the form gets no prefill.
                        ComObject.ComRelease(objItem, True)
                        objItem = Nothing
                        ComObject.ComRelease(OlContact, True)
                        OlContact = Nothing
                    End If
                End If
                ComObject.ComRelease(objSel, True)
                objSel = Nothing
            End If
        End If

        ' Release runs even when objFolder was never set, such as when no explorer is active.
        ComObject.ComRelease(objFolder, True)
        objFolder = Nothing

    End Sub

    ''' <summary>
    ''' Releases every cached Outlook object. Errors are shown rather than thrown.
    ''' </summary>
    Friend Shared Sub Cleanup()
        Try
            ComObject.ComRelease(OlNS, True)
            OlNS = Nothing

            ComObject.ComRelease(OlContactsFolder, True)
            OlContactsFolder = Nothing

            ComObject.ComRelease(OlExpl, True)
            OlExpl = Nothing

            ComObject.ComRelease(OlApp, True)
            OlApp = Nothing

            ComObject.ComRelease(OlContact, True)
            OlContact = Nothing

            ' Collecting, waiting for finalizers and collecting again lets released COM wrappers
            ' actually let go of Outlook.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
        Catch ex As Exception
            MessageBox.Show(ex)
        Finally
        End Try
    End Sub

#End Region

#Region "Private Properties and Methods "

    ''' <summary>
    ''' Builds the "InFocus" toolbar with a Track button and a Help button. The bar and buttons are
    ''' kept in shared fields so their events stay wired.
    ''' </summary>
    Private Shared Sub CreateButtons()

        Dim objCmdBars As InFocus3.IFOffice.CommandBars
        objCmdBars = ExApp.CommandBars

        ExBar = objCmdBars.Add("InFocus", InFocus3.IFOffice.CommandBar.wrpPosition.Top, False, True)
        ComObject.ComRelease(objCmdBars, True)
        objCmdBars = Nothing

        ExButBarTrack = ExBar.AddButton()
        ExButBarTrack.ToolTipText = "Track This Workbook"
        ExButBarTrack.Caption = "&Track..."
        ExButBarTrack.Style = InFocus3.IFOffice.CommandBar.Button.wrpStyle.IconAndCaption
        ExButBarTrack.FaceId = InFocus3.IFOffice.CommandBar.Button.wrpFaceId.Track
        ' Tag and OnAction are set on the Track button only.
        ExButBarTrack.Tag = "InFocusTrack"
        ExButBarTrack.OnAction = "!<InFocus3.Addin>"

        ExButBarHelp = ExBar.AddButton()
        ' BeginGroup draws a separator between Track and Help.
        ExButBarHelp.BeginGroup = True
        ExButBarHelp.ToolTipText = "InFocus Help"
        ExButBarHelp.Style = InFocus3.IFOffice.CommandBar.Button.wrpStyle.Icon
        ExButBarHelp.FaceId = InFocus3.IFOffice.CommandBar.Button.wrpFaceId.Help

        ExBar.Visible = True

    End Sub


    Private Shared Sub ExButBarHelp_Click() Handles ExButBarHelp.Click
        Addin.HelpClicked()
    End Sub

    Private Shared Sub ExButBarTrack_Click() Handles ExButBarTrack.Click
        Dim exWorkbook As InFocus3.IFExcel.Workbook

        ' Refreshes Outlook first, so the prefill reflects the contact selected right now.
        UpdateOutlookStatus()

        Try
            ' Reading ActiveWorkbook can fail, for example with no workbook open; the error is
            ' shown and nothing more is done.
            exWorkbook = ExApp.ActiveWorkbook
        Catch ex As System.Exception
            MessageBox.Show(ex)
            Exit Sub
        End Try
        exWorkbook.Save()

        ' The form opens only when the workbook is saved after the Save call.
        If exWorkbook.Saved Then
            mTrackForm = New frmExcelTrackForm(exWorkbook)
            ' With no selected contact, the contact and company boxes are left blank.
            If Not OlContact Is Nothing Then
                mTrackForm.txtContact.Text = OlContact.FullName
                mTrackForm.txtCompQuery.Text = OlContact.CompanyName
            End If
            mTrackForm.Init()
        End If

    End Sub

#Region "Event Handlers"

    ''' <summary>
    ''' Releases the Outlook objects when Excel quits.
    ''' </summary>
    Private Shared Sub ExApp_Quit() Handles ExApp.Quit
        Cleanup()
    End Sub
    Private Shared Sub ExApp_WorkbookBeforeClose(ByVal workbook As InFocus3.IFExcel.Workbook, ByRef cancel As Boolean) Handles ExApp.WorkbookBeforeClose
        Dim objWorkbooks As IFExcel.Workbooks

        objWorkbooks = ExApp.Workbooks
        ' The closing workbook is still counted, so more than one means another remains to track.
        ExButBarTrack.Enabled = (objWorkbooks.Count > 1)
        ComObject.ComRelease(objWorkbooks, True)
        objWorkbooks = Nothing
    End Sub
    ''' <summary>
    ''' Opening or creating any workbook re-enables tracking.
    ''' </summary>
    Private Shared Sub ExApp_WorkbookOpen(ByVal Workbook As InFocus3.IFExcel.Workbook) Handles ExApp.WorkbookOpen
        ExButBarTrack.Enabled = True
    End Sub
    Private Shared Sub ExApp_NewWorkbook(ByVal workbook As InFocus3.IFExcel.Workbook) Handles ExApp.NewWorkbook
        ExButBarTrack.Enabled = True
    End Sub

#End Region

#End Region

End Class
