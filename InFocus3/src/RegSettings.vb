' Reads and writes named settings under one registry subkey path, kept both per user and
' machine-wide. The constructor opens the machine key read-only and opens or creates the user key
' for writing. The getters look in the user key first and fall back to the machine key. The save
' methods write only to the user key, while SetServerValue writes to the machine key through its
' own short-lived handle.
Option Strict On
Option Explicit On 

Imports Microsoft.Win32

Class RegSettings
    Private mCurrentUserKey As RegistryKey
    Private mLocalMachineKey As RegistryKey
    Private mSubKey As String

    Public Sub New(ByRef subKey As String)
        mSubKey = subKey
        ' Nothing when the machine-wide key is absent; both getters check for that before falling
        ' back to it.
        mLocalMachineKey = Registry.LocalMachine.OpenSubKey(mSubKey, False)
        mCurrentUserKey = Registry.CurrentUser.OpenSubKey(mSubKey, True)
        ' Any failure to create the user key is replaced by a generic exception, so an instance
        ' never exists without a writable user key.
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

    Public Sub SetServerValue(ByVal name As String, ByVal value As Object)

        Dim key As RegistryKey

        Try
            key = Registry.LocalMachine.OpenSubKey(mSubKey, True)
        Catch ex As System.Security.SecurityException
            Exit Sub
        End Try
        If Not key Is Nothing Then
            key.SetValue(name, value)
            key.Close()
        End If

    End Sub

    Public Function GetLong(ByRef name As String) As Long

        Dim v As Object

        v = mCurrentUserKey.GetValue(name)

        If v Is Nothing AndAlso Not mLocalMachineKey Is Nothing Then
            v = mLocalMachineKey.GetValue(name)
        End If

        ' When neither key holds the value, v stays Nothing and CLng gives 0.
        GetLong = CLng(v)

    End Function

    Public Function GetString(ByRef name As String) As String
        Dim v As String

        v = CStr(mCurrentUserKey.GetValue(name))

        ' CStr of a missing value gives Nothing, which VB compares equal to an empty string, so
        ' both a missing and an empty user value fall through to the machine key.
        If v = "" AndAlso Not mLocalMachineKey Is Nothing Then
            v = CStr(mLocalMachineKey.GetValue(name))
        End If


        GetString = v


    End Function

    Public Sub SaveString(ByRef name As String, ByRef value As String)
        SetValue(name, value)
    End Sub

    Public Sub SaveLong(ByRef name As String, ByVal value As Long)
        SetValue(name, value)
    End Sub

End Class
