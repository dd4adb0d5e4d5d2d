' Warning dialog whose OK button, when the box is ticked, turns off the Word warning in memory and
' stores "0" under ShowWordWarning.
Option Strict Off
Option Explicit On

Friend Class frmWordWarning
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
        If chkNoWarning.Checked Then
            OutlookAddin.showWordWarning = False
            'store in register
            Addin.IfKey.SaveString("ShowWordWarning", "0")
        End If

        Me.Close()
    End Sub
End Class
