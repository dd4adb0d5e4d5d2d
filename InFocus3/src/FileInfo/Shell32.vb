' Looks up shell icons and type names for paths through SHGetFileInfo, and caches the icons in two
' shared image lists. SmallImageList and LargeImageList must be assigned before GetIcon or
' GetIconIndex is called, because both add to those lists and index into them. GetIconIndex gets
' an icon handle from the shell. It copies the icon into the list for that size only the first
' time that system icon index appears, records the list position in a shared map, and then
' destroys the handle. GetIcon turns that position into the image.
Imports System.Runtime.InteropServices

Namespace FileInfo

Friend Class Shell32

    ' Property Fields
    Private Shared mSmallImageList As ImageList
    Private Shared mLargeImageList As ImageList

    ''' <summary>
    ''' Length of the fixed display-name buffer in SHFILEINFO, which feeds into the struct size
    ''' passed to the shell call.
    ''' </summary>
    Private Const MAX_PATH As Integer = 260

    ' Icon size
    Friend Enum IconSize
        Small
        Large
    End Enum

    ' The signature of SHGetFileInfo (located in Shell32.dll)
    Private Declare Auto Function SHGetFileInfo Lib "Shell32.dll" ( _
    ByVal pszPath As String, _
    ByVal dwFileAttributes As Int32, _
    ByRef psfi As SHFILEINFO, _
    ByVal cbFileInfo As Int32, _
    ByVal uFlags As Int32) As Int32

    ' The structure SHFileInfo
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Private Structure SHFILEINFO
        ''' <summary>
        ''' Icon handle created by the shell when SHGFI_ICON is set; the caller owns it and must
        ''' release it with DestroyIcon.
        ''' </summary>
        Public hIcon As IntPtr
        ''' <summary>
        ''' Index of the icon in the system image list, used as the cache key so that each shell
        ''' icon is added once per size.
        ''' </summary>
        Public iIcon As Integer
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> _
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String
    End Structure

    ' Flags controlling how the SHGetFileInfo function returns file information.
    ' http://msdn.microsoft.com/library/default.asp?url=/library/en-us/shellcc/platform/Shell/reference/enums/shgfi.asp
    Private Shared SHGFI_ICON As UInt32 = Convert.ToUInt32(&H100)
    Private Shared SHGFI_DISPLAYNAME As UInt32 = Convert.ToUInt32(&H200)
    Private Shared SHGFI_TYPENAME As UInt32 = Convert.ToUInt32(&H400)
    Private Shared SHGFI_ATTRIBUTES As UInt32 = Convert.ToUInt32(&H800)
    Private Shared SHGFI_ICONLOCATION As UInt32 = Convert.ToUInt32(&H1000)
    Private Shared SHGFI_EXETYPE As UInt32 = Convert.ToUInt32(&H2000)
    Private Shared SHGFI_SYSICONINDEX As UInt32 = Convert.ToUInt32(&H4000)
    Private Shared SHGFI_LINKOVERLAY As UInt32 = Convert.ToUInt32(&H8000)
    Private Shared SHGFI_SELECTED As UInt32 = Convert.ToUInt32(&H10000)
    Private Shared SHGFI_LARGEICON As UInt32 = Convert.ToUInt32(&H0)
    Private Shared SHGFI_SMALLICON As UInt32 = Convert.ToUInt32(&H1)
    Private Shared SHGFI_OPENICON As UInt32 = Convert.ToUInt32(&H2)
    Private Shared SHGFI_SHELLICONSIZE As UInt32 = Convert.ToUInt32(&H4)
    Private Shared SHGFI_PIDL As UInt32 = Convert.ToUInt32(&H8)
    ''' <summary>
    ''' With this flag the shell works from the passed attributes and the path's extension instead
    ''' of reading the file, so paths that do not exist still get an answer.
    ''' </summary>
    Private Shared SHGFI_USEFILEATTRIBUTES As UInt32 = Convert.ToUInt32(&H10)

    ' File attribute constants
    ' http://msdn.microsoft.com/library/default.asp?url=/library/en-us/fileio/base/file_attribute_constants.asp
    Private Shared FILE_ATTRIBUTE_DIRECTORY As UInt32 = Convert.ToUInt32(&H10)
    Private Shared FILE_ATTRIBUTE_NORMAL As UInt32 = Convert.ToUInt32(&H80)
    Private Shared FILE_ATTRIBUTE_DEVICE As UInt32 = Convert.ToUInt32(&H40)

    ' Locally maintained mapping
    Private Shared mMapping As New SortedList()

    ' Control the "small" image list that should be assigned to
    ' to a ListView.SmallImageList, ComboBox.ImageList, etc.
    Friend Shared Property SmallImageList() As ImageList
        Get
            Return mSmallImageList
        End Get
        Set(ByVal Value As ImageList)
            mSmallImageList = Value
            ' Fixing the size makes every icon added later scale to 16x16.
            mSmallImageList.ImageSize = New Size(16, 16)
        End Set
    End Property

    ' Control the "large" image list that should be assigned to
    ' to a ListView.LargeImageList, ToolBar.ImageList, etc.
    Friend Shared Property LargeImageList() As ImageList
        Get
            Return mLargeImageList
        End Get
        Set(ByVal Value As ImageList)
            mLargeImageList = Value
            ' Icons added later scale to 32x32.
            mLargeImageList.ImageSize = New Size(32, 32)
        End Set
    End Property

    Friend Shared Function GetIcon(ByVal path As String, ByVal size As IconSize) As Image
        ' Reads from the same list that GetIconIndex filled for this size, so the index refers to
        ' the right list.
        If size = IconSize.Small Then
            Return mSmallImageList.Images(GetIconIndex(path, size))
        Else
            Return mLargeImageList.Images(GetIconIndex(path, size))
        End If
    End Function

    ''' <summary>
    ''' Returns the position of the path's icon in the small or large list, adding it on first
    ''' sight, or -1 when the shell call fails.
    ''' </summary>
    Friend Shared Function GetIconIndex(ByVal path As String, ByVal size As IconSize) As Integer
        Dim shfi As New SHFILEINFO()
        Dim uFlags As Integer = Convert.ToInt32(SHGFI_ICON) Or _
        Convert.ToInt32(SHGFI_USEFILEATTRIBUTES)

        If size = IconSize.Small Then
            ' Small gives 0x100 Or 0x10 Or 0x1 = 0x111; SHGFI_LARGEICON is 0, so large leaves
            ' 0x110 unchanged and is the shell's default.
            uFlags = uFlags Or Convert.ToInt32(SHGFI_SMALLICON)
        Else
            uFlags = uFlags Or Convert.ToInt32(SHGFI_LARGEICON)
        End If

        Dim retVal As Integer
        ' With USEFILEATTRIBUTES the shell trusts the attribute given, so an existing directory
        ' needs the directory attribute to get a folder icon.
        If System.IO.Directory.Exists(path) Then
            ' This is a "known" bug with SHGetFileInfo
            ' You must add FileAttributes.Directory, otherwise the call may fail
            ' for certain directories
            retVal = SHGetFileInfo(path, _
            Convert.ToInt32(FILE_ATTRIBUTE_DIRECTORY), _
            shfi, _
            Marshal.SizeOf(shfi), _
            uFlags)
        Else
            ' Any other path, including one that does not exist, is treated as an ordinary file
            ' and matched by its extension.
            retVal = SHGetFileInfo(path, _
            Convert.ToInt32(FILE_ATTRIBUTE_NORMAL), _
            shfi, _
            Marshal.SizeOf(shfi), _
            uFlags)
        End If

        If retVal = 0 Then
            Return -1
        ElseIf size = IconSize.Small Then
            Dim ch As Char = "s"c
            ' The key joins a size prefix and the system index, so iIcon 3 gives "s3"; one map
            ' serves both lists, and the prefix keeps their positions apart.
            If mMapping.ContainsKey(CType(ch, String) & shfi.iIcon.ToString()) Then
                User32.DestroyIcon(shfi.hIcon) ' the list holds this icon already
                Return CInt(mMapping(CType(ch, String) & shfi.iIcon.ToString()))
            Else
                ' The icon is added to the list before its handle is destroyed below.
                Dim ico As Icon = Icon.FromHandle(shfi.hIcon)
                mSmallImageList.Images.Add(ico)
                ' The new image is last, so its position is Count - 1; for example, a third icon
                ' added gets 2.
                mMapping.Add("s" & shfi.iIcon.ToString(), mSmallImageList.Images.Count - 1)
                User32.DestroyIcon(shfi.hIcon)
                Return mSmallImageList.Images.Count - 1
            End If
        Else
            ' Mirrors the small branch with the prefix "l" and the large list.
            Dim ch As Char = "l"c
            If mMapping.ContainsKey(CType(ch, String) & shfi.iIcon.ToString()) Then
                User32.DestroyIcon(shfi.hIcon) ' the list holds this icon already
                Return CInt(mMapping(CType(ch, String) & shfi.iIcon.ToString()))
            Else
                Dim ico As Icon = Icon.FromHandle(shfi.hIcon)
                mLargeImageList.Images.Add(ico)
                mMapping.Add("l" & shfi.iIcon.ToString(), mLargeImageList.Images.Count - 1)
                User32.DestroyIcon(shfi.hIcon)
                Return mLargeImageList.Images.Count - 1
            End If
        End If
    End Function

    ''' <summary>
    ''' Gets the shell's type description for the path's extension; the file need not exist, and a
    ''' directory is looked up as a plain file.
    ''' </summary>
    Friend Shared Function GetTypeName(ByVal path As String) As String
        Dim shfi As New SHFILEINFO()
        shfi.szTypeName = ""
        shfi.szTypeName.PadLeft(80)

        Dim uFlags As Integer = Convert.ToInt32(SHGFI_TYPENAME) Or _
        Convert.ToInt32(SHGFI_USEFILEATTRIBUTES)

        Dim retVal As Integer = SHGetFileInfo(path, Convert.ToInt32(FILE_ATTRIBUTE_NORMAL), _
            shfi, Marshal.SizeOf(shfi), uFlags)
        ' A zero return raises an exception instead of giving back an empty name.
        If retVal = 0 Then
            Throw New ApplicationException("Could not get display name")
        End If

        Return shfi.szTypeName
    End Function

End Class
End Namespace
