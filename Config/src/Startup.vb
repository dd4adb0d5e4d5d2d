Imports System.Runtime.InteropServices

Class Startup
	Private Shared mConfigClientForm As frmConfigClient
	Private Shared mConfigServerForm As frmConfigServer
	''' <summary>
	''' Shared so the forms can reach it through RegKey; Main sets it before creating any form.
	''' </summary>
	Private Shared mIfKey As RegSettings
	Public Shared ReadOnly Property RegKey() As RegSettings
		Get
			Return mIfKey
		End Get
	End Property

	<STAThread()> _
	Public Shared Sub Main()
		' Splits on spaces. The last token "server" picks the server form, and a second-to-last
		' token "install" turns on registration, so "... install server" sets both.
		Dim cmdl() As String = Environment.CommandLine().Split(" "c)
        Dim launchServer As Boolean = False
        If cmdl(cmdl.Length - 1) = "server" Then
            launchServer = True
        End If

        Dim RegAddin As Boolean = False
        If cmdl.Length > 1 AndAlso cmdl(cmdl.Length - 2) = "install" Then
            RegAddin = True
        End If

        Try
            mIfKey = New RegSettings("Software\Dynamic Solutions\InFocus")
            ' The install directory comes from the registry, and the library is loaded from that
            ' directory.
            Dim ifpath As String = mIfKey.GetString("Directory")
            Dim [lib] As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(ifpath & "\InFocus3.dll")

            Dim ra As New RegistrationServices
            ' Unregistering always happens, and registration with SetCodeBase follows only on
            ' install, so a run without "install" leaves the library unregistered.
            ra.UnregisterAssembly([lib])
            If (RegAddin) Then
                ra.RegisterAssembly([lib], AssemblyRegistrationFlags.SetCodeBase)
            End If

        Catch ex As Exception
            ' Failures are only shown; execution continues to the form logic below.
            MessageBox.Show(ex.ToString)
        End Try

        ' A configuration form appears only on an install run.
        If RegAddin Then
            If launchServer Then
                mConfigServerForm = New frmConfigServer
                mConfigServerForm.ShowDialog()
            Else
                mConfigClientForm = New frmConfigClient()
                mConfigClientForm.ShowDialog()
            End If
        End If
    End Sub
End Class
