' Shows a warning dialog whose OK button closes it and, when the opt-out box is ticked, turns the
' warning off in memory and in saved settings.
Option Strict On
Option Explicit On 
Friend Class frmPublicWarning
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	
	Private Sub OKButton_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
		' Unticked, OK only closes the dialog, and no setting changes.
		If chkNoWarning.Checked Then
			OutlookAddin.showPublicWarning = False
            With Addin.IfKey
                .SaveString("ShowPublicWarning", "0")
            End With
		End If
		Me.Close()
	End Sub
End Class
