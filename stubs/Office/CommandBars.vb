' Stand-in for the Office command bar library (the "Office" type library: CommandBars, CommandBar, its
' controls and COM add-in list). The hosts show these bars in their windows through CommandBarsView.
Namespace Office
    Public Enum MsoBarPosition
        msoBarLeft = 0
        msoBarTop = 1
        msoBarRight = 2
        msoBarBottom = 3
        msoBarFloating = 4
        msoBarPopup = 5
        msoBarMenuBar = 6
    End Enum
    Public Enum MsoControlType
        msoControlButton = 1
        msoControlComboBox = 4
        msoControlPopup = 10
    End Enum
    Public Enum MsoButtonStyle
        msoButtonAutomatic = 0
        msoButtonIcon = 1
        msoButtonCaption = 2
        msoButtonIconAndCaption = 3
        msoButtonIconAndWrapCaption = 7
        msoButtonIconAndCaptionBelow = 11
    End Enum
    Public Enum MsoButtonState
        msoButtonUp = 0
        msoButtonDown = -1
        msoButtonMixed = 2
    End Enum
    Public Enum MsoComboStyle
        msoComboNormal = 0
        msoComboLabel = 1
    End Enum

    Public Class CommandBars
        Implements IEnumerable
        Private ReadOnly mBars As New List(Of CommandBar)
        ''' <summary>Raised after any bar or control changes, so a window can show the bars again.</summary>
        Public Event Changed()
        Friend Sub OnChanged()
            RaiseEvent Changed()
        End Sub
        ''' <summary>
        ''' Name, MenuBar and Temporary go unchecked in this stub. A bar added without a name keeps
        ''' Nothing as its name, and a name already in use gives a second bar that Item never
        ''' reaches. Office instead gives an unnamed bar a default name and raises an error for a
        ''' duplicate. Bars are never saved here, so every bar ends with the host, as only a
        ''' temporary bar does in Office.
        ''' </summary>
        Public Function Add(Optional ByVal Name As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal MenuBar As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBar
            Dim bar As New CommandBar(Me, CStr(Name), If(Position Is Nothing, MsoBarPosition.msoBarTop, CType(Position, MsoBarPosition)))
            mBars.Add(bar)
            OnChanged()
            Return bar
        End Function
        Friend Sub Remove(ByVal bar As CommandBar)
            mBars.Remove(bar)
            OnChanged()
        End Sub
        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBar
            Get
                If TypeOf Index Is String Then
                    Dim found As CommandBar = mBars.Find(Function(b) String.Equals(b.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New ArgumentException("No command bar named " & CStr(Index))
                    Return found
                End If
                Return mBars(CInt(Index) - 1)
            End Get
        End Property
        Public ReadOnly Property Count() As Integer
            Get
                Return mBars.Count
            End Get
        End Property
        Public Function FindControl(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Tag As Object = Nothing, Optional ByVal Visible As Object = Nothing) As CommandBarControl
            For Each bar As CommandBar In mBars
                Dim found As CommandBarControl = bar.FindControl(Type, Id, Tag, Visible, True)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mBars.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class CommandBar
        Private ReadOnly mOwner As CommandBars
        Private mName As String
        Private mVisible As Boolean
        Private ReadOnly mControls As CommandBarControls
        Friend Sub New(ByVal owner As CommandBars, ByVal name As String, ByVal position As MsoBarPosition)
            mOwner = owner
            mName = name
            Me.Position = position
            mControls = New CommandBarControls(owner)
        End Sub
        ''' <summary>
        ''' Read-only and fixed when the bar is added in this stub, whereas Office lets Position be
        ''' set later to move the bar.
        ''' </summary>
        Public ReadOnly Property Position() As MsoBarPosition
        Public ReadOnly Property Controls() As CommandBarControls
            Get
                Return mControls
            End Get
        End Property
        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal value As String)
                mName = value
                mOwner.OnChanged()
            End Set
        End Property
        Public Property Visible() As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value
                mOwner.OnChanged()
            End Set
        End Property
        Public Sub Delete()
            mOwner.Remove(Me)
        End Sub
        Public Function FindControl(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Tag As Object = Nothing, Optional ByVal Visible As Object = Nothing, Optional ByVal Recursive As Object = Nothing) As CommandBarControl
            Return mControls.Find(Type, Id, Tag, Visible, Recursive IsNot Nothing AndAlso CBool(Recursive))
        End Function
    End Class

    Public Class CommandBarControls
        Implements IEnumerable
        Private ReadOnly mOwner As CommandBars
        Private ReadOnly mControls As New List(Of CommandBarControl)
        Friend Sub New(ByVal owner As CommandBars)
            mOwner = owner
        End Sub
        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
            Dim kind As MsoControlType = If(Type Is Nothing, MsoControlType.msoControlButton, CType(Type, MsoControlType))
            Dim control As CommandBarControl
            Select Case kind
                Case MsoControlType.msoControlComboBox : control = New CommandBarComboBox(mOwner, Me)
                Case MsoControlType.msoControlPopup : control = New CommandBarPopup(mOwner, Me)
                Case Else : control = New CommandBarButton(mOwner, Me)
            End Select
            ' The Id is only stored, and Parameter and Temporary are ignored. A built-in control's
            ' Id gives a plain custom control here, while Office adds a copy of that built-in
            ' control.
            control.Id = If(Id Is Nothing, 1, CInt(Id))
            If Before Is Nothing Then mControls.Add(control) Else mControls.Insert(CInt(Before) - 1, control)
            mOwner.OnChanged()
            Return control
        End Function
        Friend Sub Remove(ByVal control As CommandBarControl)
            mControls.Remove(control)
            mOwner.OnChanged()
        End Sub
        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBarControl
            Get
                Return mControls(CInt(Index) - 1)
            End Get
        End Property
        Public ReadOnly Property Count() As Integer
            Get
                Return mControls.Count
            End Get
        End Property
        Friend Function Find(ByVal type As Object, ByVal id As Object, ByVal tag As Object, ByVal visible As Object, ByVal recursive As Boolean) As CommandBarControl
            For Each c As CommandBarControl In mControls
                If (type Is Nothing OrElse c.Type = CType(type, MsoControlType)) AndAlso (id Is Nothing OrElse CInt(id) = 0 OrElse c.Id = CInt(id)) _
                   AndAlso (tag Is Nothing OrElse c.Tag = CStr(tag)) AndAlso (visible Is Nothing OrElse Not CBool(visible) OrElse c.Visible) Then Return c
                If recursive AndAlso TypeOf c Is CommandBarPopup Then
                    Dim found As CommandBarControl = CType(c, CommandBarPopup).Controls.Find(type, id, tag, visible, True)
                    If found IsNot Nothing Then Return found
                End If
            Next
            Return Nothing
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ' A copy, so that a loop may delete the controls it visits.
            Return mControls.ToArray().GetEnumerator()
        End Function
    End Class

    Public MustInherit Class CommandBarControl
        Protected ReadOnly mOwner As CommandBars
        Private ReadOnly mParent As CommandBarControls
        Private mCaption As String = ""
        Private mTooltipText As String = ""
        Private mEnabled As Boolean = True
        Private mVisible As Boolean = True
        Private mTag As String = ""
        Friend Sub New(ByVal owner As CommandBars, ByVal parent As CommandBarControls)
            mOwner = owner
            mParent = parent
        End Sub
        Public MustOverride ReadOnly Property Type() As MsoControlType
        Public Property Id() As Integer
        Public Property BeginGroup() As Boolean
        Public Property Width() As Integer
        Public Property Caption() As String
            Get
                Return mCaption
            End Get
            Set(ByVal value As String)
                mCaption = value
                mOwner.OnChanged()
            End Set
        End Property
        Public Property TooltipText() As String
            Get
                Return mTooltipText
            End Get
            Set(ByVal value As String)
                mTooltipText = value
                mOwner.OnChanged()
            End Set
        End Property
        Public Property Enabled() As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal value As Boolean)
                mEnabled = value
                mOwner.OnChanged()
            End Set
        End Property
        Public Property Visible() As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value
                mOwner.OnChanged()
            End Set
        End Property
        Public Property Tag() As String
            Get
                Return mTag
            End Get
            Set(ByVal value As String)
                mTag = value
            End Set
        End Property
        ''' <summary>Runs the control's action, as a person using it does: a button raises Click, a combo box Change.</summary>
        Public Overridable Sub Execute()
        End Sub
        Public Sub Delete()
            mParent.Remove(Me)
        End Sub
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl
        Private mState As MsoButtonState = MsoButtonState.msoButtonUp
        Private mStyle As MsoButtonStyle = MsoButtonStyle.msoButtonAutomatic
        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Friend Sub New(ByVal owner As CommandBars, ByVal parent As CommandBarControls)
            MyBase.New(owner, parent)
        End Sub
        Public Overrides ReadOnly Property Type() As MsoControlType
            Get
                Return MsoControlType.msoControlButton
            End Get
        End Property
        ''' <summary>
        ''' FaceId is only stored: no image is ever drawn for it, unlike Office, which shows that
        ''' icon on the button.
        ''' </summary>
        Public Property FaceId() As Integer
        ''' <summary>
        ''' OnAction is stored but never run. Execute and a click only raise Click, whereas Office
        ''' also runs the macro named here.
        ''' </summary>
        Public Property OnAction() As String = ""
        Public Property State() As MsoButtonState
            Get
                Return mState
            End Get
            Set(ByVal value As MsoButtonState)
                mState = value
                mOwner.OnChanged()
            End Set
        End Property
        Public Property Style() As MsoButtonStyle
            Get
                Return mStyle
            End Get
            Set(ByVal value As MsoButtonStyle)
                mStyle = value
                mOwner.OnChanged()
            End Set
        End Property
        Public Overrides Sub Execute()
            Dim cancel As Boolean = False
            RaiseEvent Click(Me, cancel)
        End Sub
    End Class

    Public Class CommandBarComboBox
        Inherits CommandBarControl
        Private ReadOnly mList As New List(Of String)
        Private mText As String = ""
        Public Event Change(ByVal Ctrl As CommandBarComboBox)
        Friend Sub New(ByVal owner As CommandBars, ByVal parent As CommandBarControls)
            MyBase.New(owner, parent)
        End Sub
        Public Overrides ReadOnly Property Type() As MsoControlType
            Get
                Return MsoControlType.msoControlComboBox
            End Get
        End Property
        ''' <summary>
        ''' Only stored: msoComboLabel shows no label beside the box here, unlike Office.
        ''' </summary>
        Public Property Style() As MsoComboStyle
        Public Sub AddItem(ByVal Text As String, Optional ByVal Index As Object = Nothing)
            If Index Is Nothing Then mList.Add(Text) Else mList.Insert(CInt(Index) - 1, Text)
            mOwner.OnChanged()
        End Sub
        Public Sub Clear()
            mList.Clear()
            mText = ""
            mOwner.OnChanged()
        End Sub
        Public ReadOnly Property ListCount() As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Public ReadOnly Property List(ByVal Index As Integer) As String
            Get
                Return mList(Index - 1)
            End Get
        End Property
        ''' <summary>1 for the first list entry, 0 when the text is not in the list.</summary>
        Public Property ListIndex() As Integer
            Get
                Return mList.IndexOf(mText) + 1
            End Get
            Set(ByVal value As Integer)
                mText = If(value > 0, mList(value - 1), "")
                mOwner.OnChanged()
            End Set
        End Property
        Public Property Text() As String
            Get
                Return mText
            End Get
            Set(ByVal value As String)
                mText = value
                mOwner.OnChanged()
            End Set
        End Property
        Public Overrides Sub Execute()
            RaiseEvent Change(Me)
        End Sub
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl
        Private ReadOnly mControls As CommandBarControls
        Friend Sub New(ByVal owner As CommandBars, ByVal parent As CommandBarControls)
            MyBase.New(owner, parent)
            mControls = New CommandBarControls(owner)
        End Sub
        Public Overrides ReadOnly Property Type() As MsoControlType
            Get
                Return MsoControlType.msoControlPopup
            End Get
        End Property
        Public ReadOnly Property Controls() As CommandBarControls
            Get
                Return mControls
            End Get
        End Property
    End Class

    ''' <summary>An add-in the host has loaded.</summary>
    Public Class COMAddIn
        Public Sub New(ByVal progId As String, ByVal addin As Object)
            Me.ProgId = progId
            Me.Object = addin
        End Sub
        Public ReadOnly Property ProgId() As String
        ''' <summary>
        ''' Read-only here, with the object given to the constructor. In Office the add-in sets
        ''' Object itself so that other code can reach it.
        ''' </summary>
        Public ReadOnly Property [Object]() As Object
    End Class
End Namespace
