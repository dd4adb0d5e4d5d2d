' Shows an about dialog with the add-in version, either an evaluation countdown or the license
' size, and two link labels that open web pages. The constructor attaches one link spanning each
' label's full text and storing its target address, and each click handler passes that stored
' address to the system shell.
Option Strict Off
Option Explicit On
Friend Class frmAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Covering the whole text means a click anywhere on the label raises LinkClicked with this
        ' address as LinkData.
        lnkInFocus.Links.Add(0, lnkInFocus.Text.Length, "http://www.infocus.example")
        lnkMelraTra.Links.Add(0, lnkMelraTra.Text.Length, "http://www.vendor.example")

    End Sub

#Region "Windows Form Designer generated code "
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        lblVersion.Text = "Version " & Addin.IfVersion

        ' Only 0 to 15 days inclusive shows the countdown, so 16 or -1 both fall through to the
        ' license message.
        If Addin.IfDaysLeft >= 0 And Addin.IfDaysLeft <= 15 Then
            lblInfo.Text = "You have " & Addin.IfDaysLeft & " days left for evaluation."
        Else
            lblInfo.Text = "You have a " & Addin.IfLicenseCount & "-user license."
        End If

    End Sub

    Private Sub lnkInFocus_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkInFocus.LinkClicked
        ' Starting a process from an address string opens it with the system's default handler.
        Process.Start(e.Link.LinkData.ToString())
    End Sub

    Private Sub lnkMelraTra_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkMelraTra.LinkClicked
        Process.Start(e.Link.LinkData.ToString())
    End Sub
#End Region
End Class
