''' <summary>
''' Application error that can show itself in an error box with its message, the throwing method's
''' name and its stack trace; NothingException supplies a fixed message.
''' </summary>
Friend Class Exception
  Inherits System.ApplicationException

#Region "Constructors"
  Public Sub New(ByVal message As String)
    MyBase.New(message)
  End Sub
#End Region

#Region "Public Methods"
  Public Sub ShowError()
    MessageBox.Show(Message & vbCrLf & TargetSite.Name & vbCrLf & StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
  End Sub

#End Region


End Class
Friend Class NothingException
    Inherits Exception
#Region "Constructors"
  Public Sub New()
    MyBase.New("Requested value is Nothing")
  End Sub
#End Region

End Class
