Imports Microsoft.VisualBasic

' Rules the jobs rest on that need no host: the trial date's checksum, the key check, SQL value conversion and Trackview's sort order.
Public Class RulesTests
    <Fact>
    Public Sub DecodeDateRefusesABrokenChecksum()
        Dim code As String = InFocus3.Encryption.EncodeDate(New Date(2026, 12, 15))
        ' This keeps the first nine characters and flips the lowest bit of the tenth, so the
        ' result differs from a valid code in exactly one character.
        Dim broken As String = code.Substring(0, 9) & ChrW(AscW(code(9)) Xor 1)
        Assert.ThrowsAny(Of System.Exception)(Function() InFocus3.Encryption.DecodeDate(broken))
    End Sub

    <Fact>
    Public Sub CheckKeyRefusesAWrongKeyAndAnEmptyCompany()
        ' This key is not valid for Acme, and an empty key must also fail; CheckKey returns 0 for
        ' a refused key.
        Assert.Equal(0, InFocus3.Encryption.CheckKey(0, "1234567890", "Acme"))
        Assert.Equal(0, InFocus3.Encryption.CheckKey(0, "", "Acme"))
        ' A company name must be given even when the first argument is not 0.
        Assert.Equal(0, InFocus3.Encryption.CheckKey(5, "1234567890", ""))
    End Sub

    <Fact>
    Public Sub ConvertStringDoublesQuotesAndUsesTheSubstituteForEmpty()
        Dim name As String = "O'Brien"
        Assert.Equal("O''Brien", InFocus3.Database.ConvertString(name))
        Dim nothingText As String = Nothing
        ' A null input takes the substitute, and its quote is doubled like any other.
        Assert.Equal("n''a", InFocus3.Database.ConvertString(nothingText, "n'a"))
        ' ConvertString writes back to its argument, so the null variable comes out as an empty
        ' string.
        Assert.Equal("", nothingText)
        Dim empty As String = ""
        ' An empty number becomes the substitute, returned as text.
        Assert.Equal("7", InFocus3.Database.ConvertNumber(empty, 7))
        Dim number As String = "42"
        Assert.Equal("42", InFocus3.Database.ConvertNumber(number, 7))
    End Sub

    <Fact>
    Public Sub ListviewComparerOrdersByColumnTextDateOrNotAtAll()
        ' When IsDate is set, the comparer reads the Tag's "sortdate" entry; the column text is
        ' used otherwise.
        Dim a As New ListViewItem(New String() {"x", "10"}) With {.Tag = SortDate("20260301000000")}
        Dim b As New ListViewItem(New String() {"y", "9"}) With {.Tag = SortDate("20260201000000")}
        Dim cmp As New InFocus3.ListviewComparer With {.Column = 1, .Sorting = SortOrder.Ascending}
        Assert.True(cmp.Compare(a, b) < 0) ' text order: "10" before "9"
        cmp.Sorting = SortOrder.Descending
        Assert.True(cmp.Compare(a, b) > 0)
        cmp.IsDate = True
        Assert.True(cmp.Compare(a, b) < 0) ' descending by sortdate: March before February
        cmp.Sorting = SortOrder.None
        Assert.Equal(0, cmp.Compare(a, b))
        ' An argument that is not a ListViewItem compares as equal.
        Assert.Equal(0, cmp.Compare("not an item", b))
    End Sub

    ''' <summary>
    ''' This builds the Tag shape the comparer reads for dates: a Collection holding the value under
    ''' the key "sortdate".
    ''' </summary>
    Private Shared Function SortDate(ByVal value As String) As Collection
        Dim tag As New Collection()
        tag.Add(value, "sortdate")
        Return tag
    End Function
End Class
