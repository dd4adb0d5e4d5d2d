' Part of the Office hosts' stand-in: shows a window's CommandBars (the add-ins' bars) as tool strips, and turns a
' person's click or choice into the control's Click or Change, as Office does.
Namespace StandIn
    Public Class CommandBarsView
        Inherits FlowLayoutPanel
        Private WithEvents mBars As Office.CommandBars
        Private mPending As Boolean

        Public Sub New(ByVal bars As Office.CommandBars)
            mBars = bars
            Dock = DockStyle.Top
            AutoSize = True
            FlowDirection = FlowDirection.TopDown
            Rebuild()
        End Sub

        Private Sub mBars_Changed() Handles mBars.Changed
            ' Shown again once the add-in's handler has returned.
            If mPending OrElse Not IsHandleCreated Then Return
            mPending = True
            BeginInvoke(New MethodInvoker(AddressOf Rebuild))
        End Sub

        ''' <summary>Bars added before the window first shows (an add-in connecting at startup) appear then.</summary>
        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            Rebuild()
        End Sub

        Private Sub Rebuild()
            mPending = False
            If IsDisposed Then Return
            SuspendLayout()
            Do While Controls.Count > 0
                Controls(0).Dispose()
            Loop
            For Each bar As Office.CommandBar In mBars
                If Not bar.Visible Then Continue For
                Dim strip As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.None, .AutoSize = True, .Name = bar.Name}
                strip.Items.Add(New ToolStripLabel(bar.Name) With {.Font = New Font(strip.Font, FontStyle.Bold)})
                AddControls(strip.Items, bar.Controls)
                Controls.Add(strip)
            Next
            ResumeLayout()
        End Sub

        Private Sub AddControls(ByVal items As ToolStripItemCollection, ByVal controls As Office.CommandBarControls)
            For Each c As Office.CommandBarControl In controls
                If Not c.Visible Then Continue For
                If c.BeginGroup Then items.Add(New ToolStripSeparator())
                Dim item As ToolStripItem
                If TypeOf c Is Office.CommandBarComboBox Then
                    Dim combo As Office.CommandBarComboBox = CType(c, Office.CommandBarComboBox)
                    ' Only picking a list entry reaches the control: typed text is neither written
                    ' to Text nor reported through Change, as Office does when a person enters
                    ' text.
                    Dim box As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDown}
                    For i As Integer = 1 To combo.ListCount
                        box.Items.Add(combo.List(i))
                    Next
                    box.Text = combo.Text
                    AddHandler box.SelectedIndexChanged, Sub()
                                                             If box.SelectedIndex + 1 = combo.ListIndex Then Return
                                                             combo.ListIndex = box.SelectedIndex + 1
                                                             combo.Execute()
                                                         End Sub
                    item = box
                ElseIf TypeOf c Is Office.CommandBarPopup Then
                    Dim menu As New ToolStripDropDownButton(c.Caption)
                    AddControls(menu.DropDownItems, CType(c, Office.CommandBarPopup).Controls)
                    item = menu
                Else
                    Dim button As Office.CommandBarButton = CType(c, Office.CommandBarButton)
                    ' Office draws the FaceId image for an icon-style button, but this view draws
                    ' no images, so the caption (or the tooltip when there is none) appears in
                    ' square brackets instead.
                    Dim text As String = If(button.Style = Office.MsoButtonStyle.msoButtonIcon OrElse button.Caption = "", "[" & If(button.Caption = "", button.TooltipText, button.Caption) & "]", button.Caption)
                    item = New ToolStripButton(text) With {.Checked = (button.State = Office.MsoButtonState.msoButtonDown)}
                    AddHandler item.Click, Sub() button.Execute()
                End If
                item.Enabled = c.Enabled
                item.ToolTipText = c.TooltipText
                items.Add(item)
            Next
        End Sub
    End Class
End Namespace
