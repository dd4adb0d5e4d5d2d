Friend Class frmProgress

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmProgress_Load(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    Private Sub frmProgress_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        pgbProgress.Maximum = 100
        pgbProgress.Value = 0
    End Sub
    Public Sub DoStep()
        pgbProgress.PerformStep()

    End Sub
    ''' <summary>
    ''' Covers half the remaining gap, rounding down: 0 of 100 gains 50, 90 gains 5, 99 gains
    ''' nothing.
    ''' </summary>
    Public Sub DoBinaryStep()
        pgbProgress.Value += (pgbProgress.Maximum - pgbProgress.Value) \ 2

    End Sub
End Class
