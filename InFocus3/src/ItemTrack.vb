' Extends ItemBase with a Track button. The constructor rebuilds an "InFocus" command bar on the
' inspector and keeps the button in a WithEvents field so its Click reaches the overridable
' handler. Subclasses supply EntryId and the Click behaviour that creates mTrackForm. Activate
' then brings an open form back to the front, or re-enables the button once that form has closed.
Option Strict On
Option Explicit On

Friend Class ItemTrack
    Inherits ItemBase
    Protected WithEvents mTrackControl As IFOffice.CommandBar.Button
    Protected mClosing As Boolean = False
    Protected mActivating As Boolean = False
    Protected mFormOpening As Boolean
    Protected mTrackForm As frmItemTrackForm

    Public Sub New(ByRef inspector As IFOutlook.Inspector, ByVal index As Integer, ByVal newItem As Boolean)
        MyBase.New(inspector, index, newItem)

        ' Runs after the base constructor, so mInspector is already set when MakeControl reads its
        ' CommandBars.
        MakeControl()
    End Sub

    Private Sub MakeControl()
        Dim objCommandBar As IFOffice.CommandBar
        Dim objCommandBars As IFOffice.CommandBars = mInspector.CommandBars
        ' Deletes any "InFocus" bar already on the inspector so the Track button is not added
        ' twice. The loop runs from the end, so a delete shifts no bar still to be read.
        For i As Integer = objCommandBars.Count To 1 Step -1
            objCommandBar = objCommandBars.Item(i)
            If objCommandBar.Name = "InFocus" Then objCommandBar.Delete()
            ComObject.ComRelease(objCommandBar, True)
        Next
        objCommandBar = objCommandBars.Add("InFocus", IFOffice.CommandBar.wrpPosition.Top, False, True)
        ' The collection is released as soon as the new bar exists; the bar itself is released
        ' only after the button has been set up on it.
        ComObject.ComRelease(objCommandBars, True)
        objCommandBars = Nothing

        ' Add "Track" button to the command bar
        mTrackControl = objCommandBar.AddButton()
        mTrackControl.Caption = "&Track"
        mTrackControl.Style = IFOffice.CommandBar.Button.wrpStyle.IconAndCaption
        mTrackControl.FaceId = IFOffice.CommandBar.Button.wrpFaceId.Track
        objCommandBar.Visible = True
        ComObject.ComRelease(objCommandBar, True)
        objCommandBar = Nothing
    End Sub

    Public Overridable ReadOnly Property EntryId() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Assumes a Click has already created mTrackForm.
    ''' </summary>
    Public Sub hideForm()
        mTrackForm.Hide()
    End Sub

    Protected Overridable Sub mTrackControl_Click() Handles mTrackControl.Click


    End Sub

    Protected Overrides Sub mInspector_Activate()
        If Not mTrackForm Is Nothing Then
            If mTrackForm.FormOpen Then
                mTrackForm.MakeTopWindow()
                If Not mTrackForm.Visible Then
                    mTrackForm.Show()
                End If
            Else
                mTrackControl.Enabled = True
            End If
        End If
        MyBase.mInspector_Activate()
    End Sub
End Class
