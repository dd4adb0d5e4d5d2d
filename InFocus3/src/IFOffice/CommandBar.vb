' Wraps the Office command bar object model in thin classes: CommandBars hands out CommandBar
' wrappers by name or index, each CommandBar finds and adds controls, and the nested Control,
' Button, ComboBox and Popup types expose control properties and forward COM events as plain .NET
' events. Each wrapper passes its COM object to the ComObject base and keeps a typed copy for its
' own calls. Every property or function that returns an object builds a fresh wrapper around
' whatever the Office call returned. A MessageBox helper at the end shows dialogs titled InFocus
' and formats exceptions for display.
Option Strict On
Option Explicit On 
Namespace IFOffice
    Public Class CommandBars
        Inherits ComObject
        ''' <summary>
        ''' Typed reference to the same collection given to the base class; all calls below go
        ''' through it.
        ''' </summary>
        Private mBars As Office.CommandBars
        Sub New(ByVal bars As Office.CommandBars)
            MyBase.New(bars)
            mBars = bars
        End Sub
        ''' <summary>
        ''' Forwards to the Office Add and wraps the new bar; with no arguments it adds an unnamed
        ''' bar docked at the top that is not a menu bar and is temporary, since temporary defaults
        ''' to True.
        ''' </summary>
        Function Add(Optional ByVal name As String = "", Optional ByVal pos As CommandBar.wrpPosition = CommandBar.wrpPosition.Top, Optional ByVal menubar As Boolean = False, Optional ByVal temporary As Boolean = True) As CommandBar
            Return New CommandBar(mBars.Add(name, pos, menubar, temporary))
        End Function
        ''' <summary>
        ''' Searches all bars for a control matching the type, id, tag and visibility filter; the
        ''' result is wrapped without a Nothing check, unlike the Outlook wrappers that test before
        ''' wrapping.
        ''' </summary>
        Function FindControl(Optional ByVal type As Object = Nothing, Optional ByVal id As Integer = 0, Optional ByVal tag As Object = Nothing, Optional ByVal visible As Boolean = False) As CommandBar.Control
            Return New CommandBar.Control(mBars.FindControl(type, id, tag, visible))
        End Function
        ''' <summary>
        ''' Two default overloads let callers write bars(name) or bars(index); Office command bar
        ''' indexes start at 1.
        ''' </summary>
        Default ReadOnly Property Item(ByVal name As String) As CommandBar
            Get
                Return New CommandBar(mBars(name))
            End Get
        End Property
        Default ReadOnly Property Item(ByVal index As Integer) As CommandBar
            Get
                Return New CommandBar(mBars(index))
            End Get
        End Property
        ReadOnly Property Count() As Integer
            Get
                Return mBars.Count
            End Get
        End Property
    End Class
    Public Class CommandBar
        Inherits ComObject
        Private mBar As Office.CommandBar
        ''' <summary>
        ''' Leaves mBar Nothing, so the members below that read mBar need an instance built with the
        ''' other constructor.
        ''' </summary>
        Sub New()
            MyBase.New(Nothing)
        End Sub
        Sub New(ByVal bar As Office.CommandBar)
            MyBase.New(bar)
            mBar = bar
        End Sub
        ''' <summary>
        ''' Values equal the Office MsoBarPosition members, so a wrpPosition reaches Office by a
        ''' plain cast, as CommandBars.Add relies on when passing pos.
        ''' </summary>
        Enum wrpPosition
            Top = Office.MsoBarPosition.msoBarTop
            Bottom = Office.MsoBarPosition.msoBarBottom
            Left = Office.MsoBarPosition.msoBarLeft
            Right = Office.MsoBarPosition.msoBarRight
            Popup = Office.MsoBarPosition.msoBarPopup
            MenuBar = Office.MsoBarPosition.msoBarMenuBar
            Floating = Office.MsoBarPosition.msoBarFloating
        End Enum
        ''' <summary>
        ''' Same search as CommandBars.FindControl but limited to this bar; recursive extends it
        ''' into the bar's popups.
        ''' </summary>
        Function FindControl(Optional ByVal type As Object = Nothing, Optional ByVal id As Integer = 0, Optional ByVal tag As Object = Nothing, Optional ByVal visible As Boolean = False, Optional ByVal recursive As Boolean = False) As CommandBar.Control
            Return New CommandBar.Control(mBar.FindControl(type, id, tag, visible, recursive))
        End Function
        ReadOnly Property _Controls() As Controls
            Get
                Return New Controls(mBar.Controls)
            End Get
        End Property
        ''' <summary>
        ''' The control at index must be a popup or CType throws InvalidCastException; building the
        ''' Popup also deletes some of its existing items, see the Popup constructor.
        ''' </summary>
        Function GetPopup(ByVal index As Integer) As Popup
            Return New Popup(CType(mBar.Controls.Item(index), Office.CommandBarPopup))
        End Function
        ''' <summary>
        ''' The omitted arguments leave Id, Parameter and Before at their defaults, so the button is
        ''' appended at the end; the final True makes it temporary.
        ''' </summary>
        Function AddButton() As Button
            Return New Button(CType(mBar.Controls.Add(Office.MsoControlType.msoControlButton, , , , True), Office.CommandBarButton))
        End Function
        ''' <summary>
        ''' Same pattern as AddButton, adding a temporary combo box at the end of the bar.
        ''' </summary>
        Function AddComboBox() As ComboBox
            Return New ComboBox(CType(mBar.Controls.Add(Office.MsoControlType.msoControlComboBox, , , , True), Office.CommandBarComboBox))
        End Function
        Property Visible() As Boolean
            Get
                Return mBar.Visible
            End Get
            Set(ByVal Value As Boolean)
                mBar.Visible = Value
            End Set
        End Property
        Property Name() As String
            Get
                Return mBar.Name
            End Get
            Set(ByVal Value As String)
                mBar.Name = Value
            End Set
        End Property
        Sub Delete()
            mBar.Delete()
        End Sub
        ''' <summary>
        ''' Indexed view over a bar's controls; each read is wrapped as a base Control, whatever the
        ''' real control type is.
        ''' </summary>
        Class Controls
            Inherits ComObject
            Private mControls As Office.CommandBarControls
            Sub New(ByVal controls As Office.CommandBarControls)
                MyBase.New(controls)
                mControls = controls
            End Sub

            Default ReadOnly Property Item(ByVal index As Integer) As Control
                Get
                    Return New Control(mControls.Item(index))
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Base wrapper for any command bar control; Button, ComboBox and Popup inherit these
        ''' shared properties while each keeps its own typed reference for its extra members.
        ''' </summary>
        Class Control
            Inherits ComObject
            Private mControl As Office.CommandBarControl
            Sub New(ByVal control As Office.CommandBarControl)
                MyBase.New(control)
                mControl = control
            End Sub
            Property Caption() As String
                Get
                    Return mControl.Caption
                End Get
                Set(ByVal Value As String)
                    mControl.Caption = Value
                End Set
            End Property
            Property ToolTipText() As String
                Get
                    Return mControl.TooltipText
                End Get
                Set(ByVal Value As String)
                    mControl.TooltipText = Value
                End Set
            End Property
            Property BeginGroup() As Boolean
                Get
                    Return mControl.BeginGroup
                End Get
                Set(ByVal Value As Boolean)
                    mControl.BeginGroup = Value
                End Set
            End Property
            Property Enabled() As Boolean
                Get
                    Return mControl.Enabled
                End Get
                Set(ByVal Value As Boolean)
                    mControl.Enabled = Value
                End Set
            End Property
            Property Visible() As Boolean
                Get
                    Return mControl.Visible
                End Get
                Set(ByVal Value As Boolean)
                    mControl.Visible = Value
                End Set
            End Property
            Property Width() As Integer
                Get
                    Return mControl.Width
                End Get
                Set(ByVal Value As Integer)
                    mControl.Width = Value
                End Set
            End Property
            Sub Execute()
                mControl.Execute()
            End Sub
            Sub Delete()
                mControl.Delete()
            End Sub
        End Class
        ''' <summary>
        ''' mButton is held WithEvents so Office clicks reach mButton_Click on this instance; the
        ''' Button must stay referenced for its Click to keep firing.
        ''' </summary>
        Class Button
            Inherits CommandBar.Control
            Private WithEvents mButton As Office.CommandBarButton
            Private mTempCb As System.Windows.Forms.IDataObject
            Private mTempData As Object
            ''' <summary>
            ''' Values mirror MsoButtonStyle so Style converts by cast in both directions.
            ''' </summary>
            Enum wrpStyle
                Automatic = Office.MsoButtonStyle.msoButtonAutomatic
                Caption = Office.MsoButtonStyle.msoButtonCaption
                Icon = Office.MsoButtonStyle.msoButtonIcon
                IconAndCaption = Office.MsoButtonStyle.msoButtonIconAndCaption
                IconAndCaptionBelow = Office.MsoButtonStyle.msoButtonIconAndCaptionBelow
                IconAndWrapCaption = Office.MsoButtonStyle.msoButtonIconAndWrapCaption
            End Enum
            ''' <summary>
            ''' Numbers pass straight to Office; the FaceId getter casts back, so any face id Office
            ''' reports, listed here or not, comes back as a wrpFaceId value.
            ''' </summary>
            Enum wrpFaceId
                Access = 264
                Excel = 263
                PowerPoint = 267
                Word = 42
                Help = 984
                Smiley = 59
                Options = 548
                Project = 587
                Projects = 591
                Track = 1921
                TrackView = 1105
            End Enum
            Enum wrpState
                Down = Office.MsoButtonState.msoButtonDown
                Up = Office.MsoButtonState.msoButtonUp
                Mixed = Office.MsoButtonState.msoButtonMixed
            End Enum
            ''' <summary>
            ''' Raised with no arguments, so handlers cannot see the clicked control or cancel the
            ''' default action.
            ''' </summary>
            Event Click()
            Sub New(ByVal button As Office.CommandBarButton)
                MyBase.New(button)
                mButton = button
            End Sub
            Property FaceId() As wrpFaceId
                Get
                    Return CType(mButton.FaceId, wrpFaceId)
                End Get
                Set(ByVal Value As wrpFaceId)
                    mButton.FaceId = Value
                End Set
            End Property
            Property Tag() As String
                Get
                    Return mButton.Tag
                End Get
                Set(ByVal Value As String)
                    mButton.Tag = Value
                End Set
            End Property
            Property OnAction() As String
                Get
                    Return mButton.OnAction
                End Get
                Set(ByVal Value As String)
                    mButton.OnAction = Value
                End Set
            End Property
            Property State() As wrpState
                Get
                    Return CType(mButton.State, wrpState)
                End Get
                Set(ByVal Value As wrpState)
                    mButton.State = CType(Value, Office.MsoButtonState)
                    ' After State is set, the caption is overwritten with a single quote and then
                    ' restored from Cap, so Caption ends unchanged but is written twice; Cap must
                    ' be read before the first write or the text is lost.
                    Dim Cap As String = Me.Caption
                    Me.Caption = "'"
                    Me.Caption = Cap
                End Set
            End Property
            Property Style() As wrpStyle
                Get
                    Return CType(mButton.Style, wrpStyle)
                End Get
                Set(ByVal Value As wrpStyle)
                    mButton.Style = CType(Value, Office.MsoButtonStyle)
                End Set
            End Property
            ''' <summary>
            ''' Raises Click and leaves CancelDefault untouched, so Office still carries out its
            ''' default action.
            ''' </summary>
            Private Sub mButton_Click(ByVal Ctrl As Office.CommandBarButton, ByRef CancelDefault As Boolean) Handles mButton.Click
                RaiseEvent Click()
            End Sub
        End Class
        ''' <summary>
        ''' Like Button, holds the combo WithEvents so Office Change events are forwarded from this
        ''' instance, which must stay referenced.
        ''' </summary>
        Class ComboBox
            Inherits CommandBar.Control
            Private WithEvents mCombo As Office.CommandBarComboBox
            Enum wrpStyle
                Label = Office.MsoComboStyle.msoComboLabel
                Normal = Office.MsoComboStyle.msoComboNormal
            End Enum
            Event Change()
            Sub New(ByVal combo As Office.CommandBarComboBox)
                MyBase.New(combo)
                mCombo = combo
            End Sub
            ''' <summary>
            ''' Follows Office: a 1-based position in the list, 0 when no item is selected.
            ''' </summary>
            Property ListIndex() As Integer
                Get
                    Return mCombo.ListIndex
                End Get
                Set(ByVal Value As Integer)
                    mCombo.ListIndex = Value
                End Set
            End Property
            ReadOnly Property ListCount() As Integer
                Get
                    Return mCombo.ListCount
                End Get
            End Property
            ''' <summary>
            ''' Default property, so combo(i) gives the i-th item's text; valid indexes run from 1
            ''' to ListCount.
            ''' </summary>
            Default ReadOnly Property List(ByVal index As Integer) As String
                Get
                    Return mCombo.List(index)
                End Get
            End Property
            Property Text() As String
                Get
                    Return mCombo.Text
                End Get
                Set(ByVal Value As String)
                    mCombo.Text = Value
                End Set
            End Property
            Property Style() As wrpStyle
                Get
                    Return CType(mCombo.Style, wrpStyle)
                End Get
                Set(ByVal Value As wrpStyle)
                    mCombo.Style = CType(Value, Office.MsoComboStyle)
                End Set
            End Property
            Sub Clear()
                mCombo.Clear()
            End Sub
            ''' <summary>
            ''' With no index given, Office appends the text at the end of the list.
            ''' </summary>
            Sub AddItem(ByVal text As String)
                mCombo.AddItem(text)
            End Sub
            ''' <summary>
            ''' The Office Ctrl argument is dropped, so handlers read Text or ListIndex from this
            ''' wrapper instead.
            ''' </summary>
            Private Sub mCombo_Change(ByVal Ctrl As Office.CommandBarComboBox) Handles mCombo.Change
                RaiseEvent Change()
            End Sub
        End Class
        ''' <summary>
        ''' Wraps a popup menu control; constructing one strips some of its items before new buttons
        ''' are added through AddButton.
        ''' </summary>
        Class Popup
            Inherits CommandBar.Control
            Private mPopup As Office.CommandBarPopup
            Sub New(ByVal popup As Office.CommandBarPopup)
                MyBase.New(popup)
                'clean this popup of InFocus stuff as we will add our own
                mPopup = popup
                ' Deletes each item whose caption is empty or equals one of the three listed
                ' captions and keeps all others; every enumerated control is passed to ComRelease,
                ' deleted or not.
                Dim ctrl As Office.CommandBarControl
                For Each ctrl In mPopup.Controls
                    If ctrl.Caption = "" Or ctrl.Caption = "&InFocus Options..." Or ctrl.Caption = "&InFocus Help..." Or ctrl.Caption = "&About InFocus..." Then
                        ctrl.Delete()
                    End If
                    ComRelease(ctrl)
                    ctrl = Nothing
                Next
            End Sub
            Function AddButton() As Button
                ' Same as CommandBar.AddButton but appends the temporary button to this popup's
                ' own item list.
                Return New Button(CType(mPopup.Controls.Add(Office.MsoControlType.msoControlButton, , , , True), Office.CommandBarButton))
            End Function
        End Class

    End Class
End Namespace
Friend Class MessageBox
    ''' <summary>
    ''' Each overload without a caption argument uses "InFocus" as the dialog title.
    ''' </summary>
    Public Overloads Shared Function Show(ByVal text As String) As DialogResult
        Return System.Windows.Forms.MessageBox.Show(text, "InFocus")
    End Function
    Public Overloads Shared Function Show(ByVal text As String, ByVal buttons As System.Windows.Forms.MessageBoxButtons) As DialogResult
        Return System.Windows.Forms.MessageBox.Show(text, "InFocus", buttons)
    End Function
    Public Overloads Shared Function Show(ByVal text As String, ByVal buttons As System.Windows.Forms.MessageBoxButtons, ByVal icon As System.Windows.Forms.MessageBoxIcon) As DialogResult
        Return System.Windows.Forms.MessageBox.Show(text, "InFocus", buttons, icon)
    End Function
    ''' <summary>
    ''' The only overload where the caller chooses the title.
    ''' </summary>
    Public Overloads Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As System.Windows.Forms.MessageBoxButtons, ByVal icon As System.Windows.Forms.MessageBoxIcon) As DialogResult
        Return System.Windows.Forms.MessageBox.Show(text, caption, buttons, icon)
    End Function
    Public Overloads Shared Function Show(ByVal ex As System.Exception) As DialogResult
        ' Puts the exception message, the failing method's name and the stack trace on separate
        ' lines.
        Dim t As String = ex.Message & ControlChars.CrLf _
         & ex.TargetSite.Name & ControlChars.CrLf _
         & ex.StackTrace
        ' Resolves to this class's own three-argument overload, so the dialog is titled InFocus
        ' with an OK button and an error icon.
        Return Show(t, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Function
    Public Overloads Shared Function Show(ByVal ex As System.Exception, ByVal text As String) As DialogResult
        ' Same layout as the single-argument form, with the caller's text appended as the last
        ' line.
        Dim t As String = ex.Message & ControlChars.CrLf _
         & ex.TargetSite.Name & ControlChars.CrLf _
         & ex.StackTrace & ControlChars.CrLf _
          & text
        Return Show(t, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Function
End Class
