Imports Microsoft.Win32
Class RegSettings

	Private mCurrentUserKey As RegistryKey
	Private mLocalMachineKey As RegistryKey
	Private mSubKey As String

	''' <summary>
	''' The machine key is opened read-only and may stay Nothing. The user key is opened writable,
	''' or created when missing, so every later read and save can rely on it.
	''' </summary>
	Public Sub New(ByRef subKey As String)
		mSubKey = subKey
		mLocalMachineKey = Registry.LocalMachine.OpenSubKey(mSubKey, False)
		mCurrentUserKey = Registry.CurrentUser.OpenSubKey(mSubKey, True)
		If mCurrentUserKey Is Nothing Then
			Try
				mCurrentUserKey = Registry.CurrentUser.CreateSubKey(mSubKey)
			Catch ex As Exception
				Throw New Exception("Could not create InFocus registry key.")
			End Try
		End If
	End Sub

	Private Sub SetValue(ByVal name As String, ByVal value As Object)
		mCurrentUserKey.SetValue(name, value)
	End Sub

	''' <summary>
	''' Reopens the machine key writable on each call. Without permission, or with the key missing,
	''' it returns without writing or reporting.
	''' </summary>
	Public Sub SetServerValue(ByVal name As String, ByVal value As Object)
		Dim hklm As RegistryKey
		Try
			hklm = Registry.LocalMachine.OpenSubKey(mSubKey, True)
		Catch e As Security.SecurityException
            Exit Sub
        End Try
        If hklm Is Nothing Then Exit Sub
		hklm.SetValue(name, value)
		hklm.Close()
	End Sub

	''' <summary>
	''' The user value wins, and the machine key is read only when the user key lacks the name. With
	''' neither, CType turns Nothing into 0.
	''' </summary>
	Public Function GetLong(ByRef name As String) As Long
		Dim value As Object = mCurrentUserKey.GetValue(name)
		If value Is Nothing AndAlso Not mLocalMachineKey Is Nothing Then
			value = mLocalMachineKey.GetValue(name)
		End If
		Return CType(value, Long)
	End Function

	Public Function GetString(ByRef name As String) As String
		Dim value As String = CStr(mCurrentUserKey.GetValue(name))
		' An empty user string also falls back, so an empty user value never hides a machine
		' value.
		If value = "" Then
			If Not mLocalMachineKey Is Nothing Then
				value = CStr(mLocalMachineKey.GetValue(name))
			End If
		End If
		Return value
	End Function

	Public Sub SaveString(ByRef name As String, ByRef value As String)
		Me.SetValue(name, value)
	End Sub

	Public Sub SaveLong(ByRef name As String, ByVal value As Long)
		Me.SetValue(name, value)
	End Sub

End Class
