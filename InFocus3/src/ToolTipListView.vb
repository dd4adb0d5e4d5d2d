' Shows per-item and per-cell tooltips in a list view in Details view, using its own timers rather
' than the ToolTip's built-in hover handling. Texts are registered per item or subitem in a
' hashtable, either directly or by the overflow helpers when the text is wider than its space.
' Each mouse move restarts the delay timer. When that timer fires, the cell under the mouse is
' found from row heights and column widths and its text is shown, and the auto-pop timer later
' clears it and restarts the delay. mCurRect remembers the cell of the shown tip, so leaving that
' cell clears the tip.
Partial Class ToolTipListView

    Private WithEvents mDelayTimer As System.Windows.Forms.Timer
    Private WithEvents mAutoPopTimer As System.Windows.Forms.Timer

    Private mToolTip As System.Windows.Forms.ToolTip
    Private mCurRect As System.Drawing.Rectangle
    ''' <summary>
    ''' Keys are ListViewItem or ListViewSubItem objects, and values are their tooltip strings.
    ''' </summary>
    Private mToolTipTexts As System.Collections.Hashtable

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

        mToolTip = New System.Windows.Forms.ToolTip
        mDelayTimer = New System.Windows.Forms.Timer
        mAutoPopTimer = New System.Windows.Forms.Timer
        ' Both timers take their intervals from the ToolTip's default delays, read once here.
        mDelayTimer.Interval = mToolTip.InitialDelay
        mAutoPopTimer.Interval = mToolTip.AutoPopDelay

        mToolTipTexts = New System.Collections.Hashtable
    End Sub

    Public Sub SetToolTipText(ByVal item As System.Windows.Forms.ListViewItem, ByVal text As String)
        ' Hashtable.Add throws on a key already present, so each item or subitem can be given a
        ' text only once.
        mToolTipTexts.Add(item, text)
    End Sub

    Public Sub SetToolTipText(ByVal item As System.Windows.Forms.ListViewItem.ListViewSubItem, ByVal text As String)
        mToolTipTexts.Add(item, text)
    End Sub

    Private Sub ToolTipListView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If Not mCurRect.Contains(e.X, e.Y) Then
            mToolTip.SetToolTip(Me, "")
        End If

        ' Stopping and starting again restarts the countdown, so the tip appears only after the
        ' mouse has rested for the delay interval.
        mDelayTimer.Enabled = False
        mDelayTimer.Stop()
        mDelayTimer.Start()
    End Sub


    Private Sub ToolTipListView_StyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.StyleChanged
        ' The hit test in mDelayTimer_Tick works only in Details view, so other views drop the
        ' tip.
        If View <> View.Details Then
            mToolTip.SetToolTip(Me, "")
        End If
    End Sub

    Private Sub ShowToolTip(ByVal text As String)
        mToolTip.SetToolTip(Me, text)

        ' The delay timer is stopped so it does not fire again while the tip is up, and the
        ' auto-pop timer is restarted to time how long the tip stays.
        mDelayTimer.Enabled = False
        mDelayTimer.Stop()

        mAutoPopTimer.Enabled = False
        mAutoPopTimer.Stop()
        mAutoPopTimer.Start()
    End Sub

    Private Sub ShowToolTip(ByVal item As System.Windows.Forms.ListViewItem)
        If mToolTipTexts.Contains(item) Then
            ShowToolTip(CStr(mToolTipTexts(item)))
        End If
    End Sub

    Private Sub ShowToolTip(ByVal subItem As System.Windows.Forms.ListViewItem.ListViewSubItem)
        If mToolTipTexts.Contains(subItem) Then
            ShowToolTip(CStr(mToolTipTexts(subItem)))
        End If
    End Sub

    Private Sub mDelayTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mDelayTimer.Tick
        Dim pos As Point
        Dim ctr As Integer
        Dim item As System.Windows.Forms.ListViewItem
        Dim rect As Rectangle
        Dim subItem As System.Windows.Forms.ListViewItem.ListViewSubItem
        Dim pos1, pos2 As Integer

        pos = Me.PointToClient(Control.MousePosition)


        If View = View.Details And Items.Count > 0 Then
            pos1 = Items(0).Bounds.Top
            Dim itemCtr As Integer = 0


            ' Rows are taken as stacked from the first item's top, and heights are added until the
            ' running bottom edge reaches the mouse. Example: with a top of 20, rows 17 high and
            ' mouse Y 50, the bottoms go 37 then 54, so itemCtr is 2 and row index 1 spans Y 37 to
            ' 54.
            Do Until pos1 >= pos.Y Or itemCtr >= Items.Count
                pos1 += Items(itemCtr).Bounds.Height
                itemCtr += 1
            Loop

            If pos1 > pos.Y And itemCtr > 0 Then
                'we found the item
                rect.Y = pos1 - Items(itemCtr - 1).Bounds.Height
                rect.Height = Items(itemCtr - 1).Bounds.Height


                pos2 = Items(itemCtr - 1).Bounds.Left
                ctr = 0


                ' Columns are walked the same way from the row's left edge, in Columns order. With
                ' widths 100 and 80, left 0 and mouse X 130, pos2 goes 100 then 180, so ctr is 2
                ' and the cell spans X 100 to 180.
                Do Until pos2 >= pos.X Or ctr >= Columns.Count
                    pos2 += Columns(ctr).Width
                    ctr += 1
                Loop

                If pos2 > pos.X And ctr > 0 Then
                    'right column found
                    rect.X = pos2 - Columns(ctr - 1).Width
                    rect.Width = Columns(ctr - 1).Width

                    ' The first column belongs to the item itself, and later columns map to the
                    ' subitem at the same index when the row has that many.
                    If ctr > 1 Then
                        If ctr - 1 < Items(itemCtr - 1).SubItems.Count Then
                            subItem = Items(itemCtr - 1).SubItems(ctr - 1)
                        End If
                    Else
                        item = Items(itemCtr - 1)
                    End If
                End If
            End If

            ' At most one of item and subItem is set above; with neither, the tip is cleared and
            ' mCurRect keeps its old value.
            If item Is Nothing Then
                If subItem Is Nothing Then
                    mToolTip.SetToolTip(Me, "")
                Else
                    ShowToolTip(subItem)
                    mCurRect = rect
                End If
            ElseIf subItem Is Nothing Then
                ShowToolTip(item)
                mCurRect = rect
            Else
                ShowToolTip(subItem)
                mCurRect = rect
            End If
        End If
    End Sub

    Private Sub mAutoPopTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mAutoPopTimer.Tick
        ' The delay timer is restarted after clearing, so if the mouse stays on the cell the tip
        ' comes back after another delay interval.
        mToolTip.SetToolTip(Me, "")
        mDelayTimer.Start()
    End Sub

    Public Sub SetOverFlowToolTip(ByVal item As System.Windows.Forms.ListViewItem)
        Dim dc As Graphics
        Dim width As Single

        dc = CreateGraphics()

        ' Measured with the control's own Graphics, which is disposed right after. A tip holding
        ' the full text is registered only when the text is wider than the item's bounds.
        width = dc.MeasureString(item.Text, item.Font).Width
        dc.Dispose()
        Dim rect As Rectangle
        rect = item.Bounds
        If width > rect.Width Then
            SetToolTipText(item, item.Text)
        End If


    End Sub

    Public Sub SetOverFlowToolTip(ByVal subItem As System.Windows.Forms.ListViewItem.ListViewSubItem, ByVal column As Integer)
        Dim dc As Graphics
        Dim width As Single

        dc = CreateGraphics()
        width = dc.MeasureString(subItem.Text, subItem.Font).Width
        dc.Dispose()
        ' The caller gives the column index, and that column's width is the space the subitem text
        ' must fit in.
        If width > Columns(column).Width Then
            SetToolTipText(subItem, subItem.Text)
        End If

    End Sub

End Class
