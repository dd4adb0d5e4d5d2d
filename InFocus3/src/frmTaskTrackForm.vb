Partial Friend Class frmTaskTrackForm
    Inherits InFocus3.frmItemTrackForm
    ' member variables

    Private mTaskType As OutlookAddin.enmTaskType
    ''' <summary>
    ''' The task being tracked; Cleanup releases it and sets it to Nothing, so Init and Track must
    ''' use it before Cleanup runs.
    ''' </summary>
    Private mTask As IFOutlook.Task
    ''' <summary>
    ''' Optional linked contact; when it is Nothing the contact box is blank and the company query
    ''' box is left unchanged.
    ''' </summary>
    Private mLinkItem As IFOutlook.Contact

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Only stores the task and task type; Init must be called afterwards to fill in and show the
    ''' form.
    ''' </summary>
    Public Sub New(ByRef t As IFOutlook.Task, ByVal tt As OutlookAddin.enmTaskType)
        MyBase.New()
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        mTask = t
        mTaskType = tt

    End Sub

#End Region
#Region "  properties  "
    Public Property LinkItem() As IFOutlook.Contact
        Get
            LinkItem = mLinkItem
        End Get
        Set(ByVal Value As IFOutlook.Contact)
            mLinkItem = Value
        End Set
    End Property

#End Region

#Region "  public methods  "
    ' initialise form
    Overrides Public Sub Init()
        'this next line is necessary, even though it does the exact same thing as the 
        '.icon property, because if it's changed anythere else, ie no provided in this class, 
        'this is the only place to actually set it back
        If Not mFormOpen Then

            If OutlookAddin.OlApp.Version = IFOffice.enmVersion.Office2003 Then
                Me.Icon = New Icon(GetType(frmMailTrackForm).Assembly.GetManifestResourceStream("InFocus3.task2003.ico"))
            End If


            txtOwner.Text = mTask.Owner
            If Not mLinkItem Is Nothing Then
                txtContact.Text = mLinkItem.FullName
            Else
                txtContact.Text = ""
            End If

            txtSubject.Text = mTask.Subject
            ' A Mileage value of the form "projId-compId", such as "12-34", gives mProjId 12 and
            ' mCompId 34, and the task is tracked at once without the form being shown; any other
            ' number of parts falls through to normal display.
            If mTask.Mileage <> "" Then

                Dim vItems As String() = Split(mTask.Mileage, "-")

                If vItems.Length = 2 Then
                    ' Clears the field before tracking; a part that is not numeric makes
                    ' Convert.ToInt32 throw after this point.
                    mTask.Mileage = ""
                    mProjId = Convert.ToInt32(vItems(0))
                    mCompId = Convert.ToInt32(vItems(1))
                    Me.Track()
                    Exit Sub
                End If
            End If

            If Not mLinkItem Is Nothing Then
                txtCompQuery.Text = mLinkItem.CompanyName
            End If

            ' Set before Show so that a repeated Init call does nothing while the form is open.
            mFormOpen = True
            Me.MakeTopWindow()
            Me.Show()
        End If
    End Sub

#End Region

#Region "  protected methods  "
    'Track form
    Overrides Protected Sub Track()
        Dim tskCopy, tskMove As IFOutlook.Task
        Dim sql As String
        Dim due, start As Date
        start = mTask.StartDate
        due = mTask.DueDate
        ' A copy, marked with "(copy)", is moved to the public task folder, and the original stays
        ' where it is; both EntryIDs are stored in the row.
        tskCopy = mTask.Copy()
        tskCopy.Subject = tskCopy.Subject & "(copy)"
        tskMove = tskCopy.Move(OutlookAddin.OlPublicTaskFolder)

        ' Both the column list and the value list add proj_id only when mProjId is not zero, so
        ' the two lists stay in step.
        sql = "INSERT INTO task (comp_id, "
        If mProjId <> 0 Then
            sql = sql & "proj_id, "
        End If
        sql = sql & "subject, owner, contact, start_date, due_date, entryid, orig_entryid) VALUES (" & mCompId
        If Not mProjId = 0 Then
            sql = sql & ", " & mProjId
        End If
        sql = sql & ", '" & _
            Database.ConvertString(txtSubject.Text, "") & "', '" & _
            Database.ConvertString(txtOwner.Text, "") & "', '" & _
            Database.ConvertString(txtContact.Text, "") & "', '" & _
            start & "', '" & due & "', '" & _
            tskMove.EntryID & "', '" & _
            mTask.EntryID & "')"

        ' The COM objects are released only after their EntryID has been read into the SQL.
        ComObject.ComRelease(tskCopy, True)
        tskCopy = Nothing
        ComObject.ComRelease(tskMove, True)
        tskMove = Nothing

        Addin.IfDb.Execute(sql)

        ' Cleanup releases mTask, so it must come after the SQL that reads mTask.EntryID.
        Cleanup()
        OutlookAddin.Refresh()

    End Sub
#End Region

    Overrides Public Sub Cleanup()

        'cleanup
        ComObject.ComRelease(mTask, True)
        mTask = Nothing

        MyBase.Cleanup()

    End Sub
End Class
