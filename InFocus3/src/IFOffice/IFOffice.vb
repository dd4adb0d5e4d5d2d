' Late-bound wrappers over Office document properties, each one counted by ComObject.
' DocumentProperties looks entries up by name or by index and returns a fresh DocumentProperty
' wrapper, which reads and writes Name and Value on the underlying object through late binding.
Imports Microsoft.Office.Interop
Imports System.ComponentModel
Namespace IFOffice
#Region "DocumentProperties"
'===============================================================================
'Name: DocumentProperty
'Purpose: Wrap the DocumentProperty object as well as maintain reference counts
'Made: 2.2.3
'===============================================================================
  Public Class DocumentProperty
  Inherits ComObject

#Region "Constructors"
    Public Sub New(ByVal docProperty As Object)
      MyBase.New(docProperty)
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property Name() As String
      Get
        Name = mObject.Name
      End Get
    End Property

    Public Property Value() As String
      Get
        ' The late-bound value goes through VB's conversion to String, so non-text values come
        ' back as their text form.
        Value = mObject.Value
      End Get
      Set(ByVal Value As String)
        mObject.Value = Value
      End Set
    End Property
#End Region

  End Class

  '===============================================================================
  'Name: DocumentProperties
  'Purpose: Wrap the DocumentProperties collection as well as maintain reference counts
  'Made: 2.2.3
  '===============================================================================
  Public Class DocumentProperties
  Inherits ComObject

#Region "Constructors"
    Public Sub New(ByVal docProperties As Object)
      MyBase.New(docProperties)
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property Count() As Integer
      Get
        Count = mObject.Count
      End Get
    End Property
    Default Public ReadOnly Property Item(ByVal key As String) As DocumentProperty
      Get
        Dim doc As Object
        Try
          ' Any failure in the lookup, such as an unknown name, is swallowed; doc stays Nothing
          ' and the caller gets Nothing instead of an exception.
          doc = mObject.Item(key)
        Catch
        End Try
        If doc Is Nothing Then Return Nothing Else Return New DocumentProperty(doc)
      End Get
    End Property
    Default Public ReadOnly Property Item(ByVal key As Integer) As DocumentProperty
      Get
        Dim doc As Object
        Try
          ' Office collections count from 1, so an index of 0 or past Count fails the lookup and
          ' returns Nothing.
          doc = mObject.Item(key)
        Catch
        End Try
        If doc Is Nothing Then Return Nothing Else Return New DocumentProperty(doc)
      End Get
    End Property
#End Region
  End Class
#End Region
End Namespace
