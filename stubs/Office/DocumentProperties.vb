' Stand-in for the Office library's DocumentProperties and DocumentProperty: a document's or workbook's built-in
' (Title, Subject, Author, ...) and custom properties, which the add-in reads late-bound (Item, Count, Name, Value).
' A plain-text document or workbook stores no properties, so they live as long as it is open.
Namespace Office
    Public Class DocumentProperties
        Implements IEnumerable
        Private ReadOnly mList As New List(Of DocumentProperty)
        Friend Sub New(ByVal ParamArray names() As String)
            For Each n As String In names
                mList.Add(New DocumentProperty(n, ""))
            Next
        End Sub
        ''' <summary>By name (any case) or from 1; throws, as Office does, for a name or number it does not hold.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As DocumentProperty
            Get
                If TypeOf Index Is String Then
                    Dim found As DocumentProperty = mList.Find(Function(p) String.Equals(p.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New ArgumentException("Invalid procedure call or argument", "Index")
                    Return found
                End If
                Return mList(CInt(Index) - 1)
            End Get
        End Property
        Public ReadOnly Property Count() As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.GetEnumerator()
        End Function
    End Class

    Public Class DocumentProperty
        Friend Sub New(ByVal name As String, ByVal value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
        Public ReadOnly Property Name() As String
        Public Property Value() As Object
    End Class
End Namespace
