' Collections and items keyed by any value type that carry a Text and a Note string, so items can
' be found by text and given unique names. DataFixedKeyCollectionBase adds text-aware Add
' overloads and a search by text on top of FixedKeyCollectionBase. DataFixedKeyObjectItemBase
' stores the two strings, marks itself unsaved when they change, and extends the key-only XML form
' with Text and Note values. DataFixedKeyCollection and DataFixedKeyObjectItem close the generic
' loop so the pair can be used without writing a subclass; the collection's CreateItem is the
' factory that the base Add and LoadXml rely on.
Imports System.Drawing
Imports System.Xml

<Serializable()> _
Public Class DataFixedKeyCollection(Of TCollection As DataFixedKeyCollection(Of TCollection, TKey), TKey As Structure)
  Inherits DataFixedKeyCollectionBase(Of TCollection, TKey, DataFixedKeyObjectItem(Of TCollection, TKey))

  Public Sub New()
    MyBase.New()
  End Sub

  Protected Overrides Function CreateItem(ByVal key As TKey) As Object
    ' Each item built here is owned by this collection, which is how the item's position methods
    ' and GetUniqueText reach it.
    Return New DataFixedKeyObjectItem(Of TCollection, TKey)(CType(Me, TCollection), key)
  End Function

End Class

<Serializable()> _
Public MustInherit Class DataFixedKeyCollectionBase(Of TCollection As DataFixedKeyCollectionBase(Of TCollection, TKey, TItem), _
                                                      TKey As Structure, _
                                                      TItem As DataFixedKeyObjectItemBase(Of TCollection, TKey, TItem))
  Inherits FixedKeyCollectionBase(Of TCollection, TKey, TItem)

  Protected Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' 建立新增集合項目
  ''' </summary>
  ''' <param name="key">新項目鍵值</param>
  ''' <param name="text">新項目文字</param>
  Public Overridable Overloads Function Add(ByVal key As TKey, ByVal text As String) As TItem
    Return Add(key, text, Nothing)
  End Function

  ''' <summary>
  ''' 建立新增集合項目
  ''' </summary>
  ''' <param name="key">新項目鍵值</param>
  ''' <param name="text">新項目文字</param>
  ''' <param name="image">新項目影像</param>
  Public Overridable Overloads Function Add(ByVal key As TKey, ByVal text As String, ByVal image As Image) As TItem
    ' Creates and stores the item first. Text is then set through its setter, so any text other
    ' than empty leaves the item unsaved.
    Add = MyBase.Add(key, image)
    Add.Text = text
  End Function

  ''' <summary>
  ''' 以文字取得項目
  ''' </summary>
  ''' <param name="text">欲比對之文字</param>
  Public Overridable Function ItemOfText(ByVal text As String) As TItem
    ItemOfText = Nothing
    ' Scans in collection order and stops at the first match; returns Nothing when no item has the
    ' text.
    For Each item As TItem In Me
      If item.Text = text Then
        ItemOfText = item
        Exit For
      End If
    Next
  End Function

  ''' <summary>
  ''' 以首文字取得唯一的文字
  ''' </summary>
  ''' <param name="prefixText">首文字</param>
  Public Overridable Function GetUniqueText(ByVal prefixText As String) As String
    Dim result As String = prefixText
    ' Loops while the candidate is taken, passing it through TextTools.NumberIncrement each time;
    ' a prefix that no item uses comes back unchanged.
    While ItemOfText(result) IsNot Nothing
      result = TextTools.NumberIncrement(result)
    End While
    Return result
  End Function

End Class

<Serializable()> _
Public Class DataFixedKeyObjectItem(Of TCollection As DataFixedKeyCollectionBase(Of TCollection, TKey, DataFixedKeyObjectItem(Of TCollection, TKey)), TKey As Structure)
  Inherits DataFixedKeyObjectItemBase(Of TCollection, TKey, DataFixedKeyObjectItem(Of TCollection, TKey))

  Public Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
    MyBase.New(ownerCollection, key)
  End Sub

End Class

<Serializable()> _
Public MustInherit Class DataFixedKeyObjectItemBase(Of TCollection As DataFixedKeyCollectionBase(Of TCollection, TKey, TItem), TKey As Structure, TItem As DataFixedKeyObjectItemBase(Of TCollection, TKey, TItem))
  Inherits FixedKeyObjectItemBase(Of TCollection, TKey, TItem)

  Protected _text As String = ""
  Protected _note As String = ""

  Public Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
    MyBase.New(ownerCollection, key)
  End Sub

  Public Overrides Function ToString() As String
    Return _text
  End Function

  Public Overridable Property Text As String
    Get
      Return _text
    End Get
    Set(ByVal value As String)
      ' Equal text exits early and leaves Saved untouched.
      If _text = value Then Exit Property
      _text = value
      Saved = False
    End Set
  End Property

  Public Overridable Property Note As String
    Get
      Return _note
    End Get
    Set(ByVal value As String)
      If _note = value Then Exit Property
      _note = value
      Saved = False
    End Set
  End Property

  Public Overridable Function GetUniqueText(ByVal prefixText As String) As String
    GetUniqueText = prefixText
    ' Without an owner there is nothing to compare against, so the prefix is returned as is.
    If OwnerCollection IsNot Nothing Then
      GetUniqueText = OwnerCollection.GetUniqueText(prefixText)
    End If
  End Function

  Public Overrides Sub Import(ByVal item As TItem)
    MyBase.Import(item)
    ' Field copies skip the setters, so Saved stays as the base Import set it from the source.
    _text = item.Text
    _note = item.Note
  End Sub

  Public Overrides Sub LoadXml(ByVal parent As XmlElement)
    MyBase.LoadXml(parent)
    _text = XmlTools.GetValue(parent, "Text")
    _note = XmlTools.GetValue(parent, "Note")
  End Sub

  Public Overrides Sub AppendXml(ByVal parent As XmlElement)
    MyBase.AppendXml(parent)
    ' Text and Note follow the Key value written by the base, and LoadXml reads them back under
    ' the same names.
    XmlTools.AppendValue(parent, "Text", _text)
    XmlTools.AppendValue(parent, "Note", _note)
  End Sub

End Class
