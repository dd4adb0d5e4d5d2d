' Form that records a note for a company, and optionally a project, in the notitie table. Init
' fills the creator with the Outlook user's name; Track then saves the text as a new row or an
' update, depending on NoteId, and refreshes a visible track view.
Imports iFSql = InFocus3.Database
Imports iFOffice = InFocus3.IFOffice

Friend Class frmNoteTrackForm
  Inherits InFocus3.frmItemTrackForm

  ''' <summary>
  ''' Track inserts a new row when this is -1, and otherwise updates the row with this note_id.
  ''' </summary>
  Private m_noteId As Integer

  Public Sub New()
    MyBase.New()
    InitializeComponent()
  End Sub

  Public Property NoteId() As Integer
    Get
      NoteId = m_noteId
    End Get
    Set(ByVal Value As Integer)
      m_noteId = Value
    End Set
  End Property

  Public Overrides Sub Init()
    'Part of a fix to make InFocus look good in Office 2003
    If OutlookAddin.OlApp.Version = iFOffice.enmVersion.Office2003 Then
      Me.Icon = New System.Drawing.Icon(GetType(frmMailTrackForm).Assembly.GetManifestResourceStream("InFocus3.note2003.ico"))
    End If
    txtCreator.Text = OutlookAddin.OlUser.Name
    MakeTopWindow()
  End Sub

  Protected Overrides Sub Track()
    Dim sSql As String
    Dim dteToday As Date

    dteToday = Today

    If m_noteId = -1 Then
      sSql = "INSERT INTO notitie (comp_id, "
      ' Matching checks add both the proj_id column and its value, so when mProjId is 0 both lists
      ' leave it out together.
      If mProjId <> 0 Then
        sSql = sSql & "proj_id, "
      End If
      sSql = sSql & "creator, note_text, note_date) VALUES (" & mCompId
      If mProjId <> 0 Then
        sSql = sSql & ", " & mProjId
      End If
      sSql = sSql & ", '" & iFSql.ConvertString(txtCreator.Text, "") & "', '" & iFSql.ConvertString(txtText.Text, "") & "', '" & dteToday & "')"
    Else
      sSql = "UPDATE notitie SET "
      ' When mProjId is 0, the update leaves the stored proj_id unchanged.
      If mProjId <> 0 Then
        sSql = sSql & "proj_id = " & mProjId & ","
      End If
      sSql = sSql & "creator = '" & iFSql.ConvertString(txtCreator.Text, "") & "', note_text = '" & iFSql.ConvertString(txtText.Text, "") & "', note_date = '" & dteToday & "' WHERE note_id = " & m_noteId
    End If

    Call Addin.IfDb.Execute(sSql)

    Call Cleanup()

    If OutlookAddin.trackView.Visible Then
      OutlookAddin.trackView.RefreshView()
    End If
  End Sub

End Class
