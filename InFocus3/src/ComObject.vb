Imports Microsoft.Office.Interop
Public Class ComObject

#Region "Member Variables"
  Protected mObject As Object
  Private mId As Integer
#End Region

#Region "Constructors"
  Public Sub New(ByVal obj As Object, Optional ByVal outlookItem As Boolean = False)
    mObject = obj
    If outlookItem Then
      mClassName = IFOutlook.Item.ClassName(obj)
    Else
      mClassName = obj.ToString
    End If
    ' The table is keyed by the underlying object, so wrapping the same object again reuses its id
    ' and adds one to its count. A table dropped once empty is started again.
    If mObjects Is Nothing Then mObjects = New Hashtable
    If mObjects.Contains(obj) Then
      mId = CInt(mObjects(obj))
      mReferenceCounts.SetByIndex(mReferenceCounts.IndexOfKey(mId), CInt(mReferenceCounts(mId)) + 1)
    Else
      mId = mObjectCount
      mReferenceCounts.Add(mId, 1)
      mObjects.Add(obj, mId)
      mObjectCount = mObjectCount + 1
    End If
  End Sub
#End Region

#Region "Public Methods"
  Public Function IsNothing() As Boolean
    IsNothing = (mObject Is Nothing)
  End Function

#End Region

#Region "Shared Methods"
  Public Shared Sub ComRelease(ByVal obj As Object)
    Try
      If obj Is Nothing Then Exit Sub
      ' ReleaseComObject returns the runtime wrapper's remaining count, so looping until it
      ' reaches zero drops every reference this process holds on the object at once.
      Do While System.Runtime.InteropServices.Marshal.ReleaseComObject(obj) > 0
      Loop
    Catch ex As System.Exception
    Finally
      obj = Nothing
    End Try
  End Sub

  Public Shared Sub ComRelease(ByVal obj As ComObject, Optional ByVal force As Boolean = False)
    If obj Is Nothing Then Exit Sub
    If obj.mObject Is Nothing Then Exit Sub
    If mObjects Is Nothing Then Exit Sub
    If mObjects.Contains(obj.mObject) Then
      mReferenceCounts.SetByIndex(mReferenceCounts.IndexOfKey(obj.mId), CInt(mReferenceCounts(obj.mId)) - 1)
      ' Force frees the object even while other wrappers of the same object still count it; a
      ' plain ComRelease frees it with the last of them.
      If (force = True) Or (CInt(mReferenceCounts(obj.mId)) = 0) Then
        ComRelease(obj.mObject)
        mObjects.Remove(obj.mObject)
        ' Once the table is Nothing, later ComRelease and ReleaseRemaining calls return at once.
        If mObjects.Count = 0 Then mObjects = Nothing
        obj = Nothing
      End If
    End If
  End Sub

  Protected Overloads Shared Function GetObject(ByVal item As ComObject) As Object
    GetObject = item.mObject
  End Function


  ''' <summary>
  ''' Releases all com objects that were not released by calling ComRelease
  ''' </summary>
  Public Shared Sub ReleaseRemaining()
    Dim key As Object
    If mObjects Is Nothing Then Exit Sub
    ' Keys are typed Object, so this calls the raw overload: each object is freed, then the table
    ' is dropped so that none is freed again.
    For Each key In mObjects.Keys
      ComRelease(key)
    Next
    mObjects = Nothing
  End Sub

#End Region

#Region "Member Variables"
  Private Shared mObjects As New Hashtable
  Private Shared mReferenceCounts As New SortedList
  Private Shared mObjectCount As Integer = 0
  Private mClassName As String
#End Region
End Class
