''' <summary>
''' Orders ListView items for sorting. It compares by the date string stored under "sortdate" in
''' each item's Tag collection, else by icon index, else by the text of the chosen column, tested in
''' that order. The sign is then flipped for Descending, and None makes every pair equal. Arguments
''' that are not ListViewItems compare as equal.
''' </summary>
Friend Class ListviewComparer
  Implements IComparer

#Region "Member Variables"
  Private mColumn As Integer = 0
  Private mDate As Boolean = False
  Private mIcon As Boolean = False
  Private mSorting As System.Windows.Forms.SortOrder
#End Region

#Region "Properties"
  Public Property Column() As Integer
    Get
      Column = mColumn
    End Get
    Set(ByVal Value As Integer)
      mColumn = Value
    End Set
  End Property
  Public Property IsDate() As Boolean
    Get
      IsDate = mDate
    End Get
    Set(ByVal Value As Boolean)
      mDate = Value
    End Set
  End Property
  Public Property IsIcon() As Boolean
    Get
      IsIcon = mIcon
    End Get
    Set(ByVal Value As Boolean)
      mIcon = Value
    End Set
  End Property
  Public Property Sorting() As System.Windows.Forms.SortOrder
    Get
      Sorting = mSorting
    End Get
    Set(ByVal Value As System.Windows.Forms.SortOrder)
      mSorting = Value
    End Set
  End Property
#End Region

#Region "Public Methods"
  Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
      Dim item1 As ListViewItem, item2 As ListViewItem
      Try
        item1 = CType(x, ListViewItem)
        item2 = CType(y, ListViewItem)
      Catch ex As System.Exception
        Compare = 0
        Exit Function
      End Try
      If mDate Then
        ' The stored strings are compared as text, so their text order must match date order; an
        ' item whose Tag is not such a collection throws.
        Compare = CStr(CType(item1.Tag, Collection)("sortdate")).CompareTo(CStr(CType(item2.Tag, Collection)("sortdate")))
      Else
        If mIcon Then
          Compare = item1.ImageIndex.CompareTo(item2.ImageIndex)
        Else
          ' Column 0 is the item's own text; a column past an item's subitems throws.
          Compare = item1.SubItems(mColumn).Text.CompareTo(item2.SubItems(mColumn).Text)
        End If
      End If
      Select Case mSorting
        Case System.Windows.Forms.SortOrder.Descending
          Compare = -Compare
        Case System.Windows.Forms.SortOrder.None
          Compare = 0
      End Select
  End Function
#End Region

End Class
