Imports System.Reflection
Imports OL = Microsoft.Office.Interop.Outlook

' The wrappers the Outlook jobs rest on: folder comparison and the reference counts of wrapped objects.
Public Class WrapperTests
    <Fact>
    Public Sub AFolderEqualsItselfAndIsInsideItsParentsOnly()
        ' The wrapper is built over the MAPI namespace of a new Outlook application.
        Dim ns As New InFocus3.IFOutlook.MAPINameSpace(New OL.Application().GetNamespace("MAPI"))
        Dim inbox As InFocus3.IFOutlook.MAPIFolder = ns.GetDefaultFolder(InFocus3.IFOutlook.wrpDefaultFolders.Inbox)
        ' The GUID makes the folder name unique for each run.
        Dim projects As InFocus3.IFOutlook.MAPIFolder = inbox.Folders.Add("Projects " & Guid.NewGuid().ToString("N"))
        ' Fetching by entry and store id yields a second wrapper for the same folder, which
        ' EqualFolders must match.
        Dim again As InFocus3.IFOutlook.MAPIFolder = ns.GetFolderFromID(projects.EntryId, projects.StoreId)
        Assert.True(InFocus3.IFOutlook.MAPIFolder.EqualFolders(projects, again))
        Assert.False(InFocus3.IFOutlook.MAPIFolder.EqualFolders(projects, inbox))
        ' EqualOrParent is true when the second folder is the first one or an ancestor of it. It
        ' is false for the reverse order and for an unrelated folder.
        Assert.True(InFocus3.IFOutlook.MAPIFolder.EqualOrParent(projects, inbox))
        Assert.False(InFocus3.IFOutlook.MAPIFolder.EqualOrParent(inbox, projects))
        Assert.False(InFocus3.IFOutlook.MAPIFolder.EqualOrParent(projects, ns.GetDefaultFolder(InFocus3.IFOutlook.wrpDefaultFolders.Contacts)))
    End Sub

    Private Shared Function Counted(ByVal wrapper As InFocus3.ComObject) As Integer
        ' The shared tables mObjects and mReferenceCounts and the wrapper's mId are private, so
        ' they are read by reflection.
        Dim objects As Hashtable = CType(GetType(InFocus3.ComObject).GetField("mObjects", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Hashtable)
        Dim counts As SortedList = CType(GetType(InFocus3.ComObject).GetField("mReferenceCounts", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), SortedList)
        Dim id As Integer = CInt(GetType(InFocus3.ComObject).GetField("mId", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(wrapper))
        ' After ReleaseRemaining the table can be Nothing. A missing table or an id that is not
        ' held both count as 0.
        If objects Is Nothing OrElse Not objects.ContainsValue(id) Then Return 0
        Return CInt(counts(id))
    End Function

    <Fact>
    Public Sub WrappingAnObjectAgainCountsItAndReleasesTakeItOut()
        InFocus3.ComObject.ReleaseRemaining() ' as the add-in's cleanup does; the table is dropped
        Dim target As New Object()
        Dim first As New InFocus3.ComObject(target)
        Dim second As New InFocus3.ComObject(target)
        ' Two wrappers of one target share one id, so the count is 2.
        Assert.Equal(2, Counted(first))
        InFocus3.ComObject.ComRelease(first)
        Assert.Equal(1, Counted(second))
        ' The unforced release takes the last count to zero and removes the entry.
        InFocus3.ComObject.ComRelease(second, False)
        Assert.Equal(0, Counted(second)) ' the table is dropped once empty, and wrapping starts it again
        Dim third As New InFocus3.ComObject(target)
        Dim fourth As New InFocus3.ComObject(target)
        InFocus3.ComObject.ComRelease(third, True) ' forced: gone though another wrapper still counts it
        Assert.Equal(0, Counted(fourth))
    End Sub
End Class
