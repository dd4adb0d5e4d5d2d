' Declares DestroyIcon, which Shell32 uses to release shell icon handles.
Namespace FileInfo

Friend Class User32

    'User32.dll functions

    Declare Auto Function DestroyIcon Lib "User32.dll" (ByVal hIcon As IntPtr) As Integer
End Class
End Namespace
