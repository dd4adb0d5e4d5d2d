Public Class frmSplash

    ''' <summary>
    ''' Status messages are shown through the label txtStatus.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

End Class
