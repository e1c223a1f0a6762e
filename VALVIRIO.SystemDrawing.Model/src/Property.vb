' Keyed property item whose value is stored as a string, with typed views for integers, bit flags,
' booleans and decimals that convert through ConvertValue. Changes made through Value or the typed
' setters mark the item unsaved and raise ValueChanged, while Import and LoadXml assign the field
' directly and raise nothing.
Imports System.Xml

<Serializable()> _
Public Class [Property](Of TCollection As FixedKeyCollectionBase(Of TCollection, TKey, [Property](Of TCollection, TKey)), TKey As Structure)
  Inherits FixedKeyObjectItemBase(Of TCollection, TKey, [Property](Of TCollection, TKey))

  Public Event ValueChanged As EventHandler

  Public Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
    MyBase.New(ownerCollection, key)
  End Sub

  Public Overrides Sub Import(ByVal item As [Property](Of TCollection, TKey))
    MyBase.Import(item)
    _value = item.Value
  End Sub

  Public Overrides Sub LoadXml(ByVal parent As XmlElement)
    MyBase.LoadXml(parent)
    _value = XmlTools.GetValue(parent, "Value")
  End Sub

  Public Overrides Sub AppendXml(ByVal parent As XmlElement)
    MyBase.AppendXml(parent)
    ' An empty value writes no Value element, so only the key is stored.
    If _value.Length = 0 Then Exit Sub
    XmlTools.AppendValue(parent, "Value", _value)
  End Sub

  Protected Sub OnValueChanged(ByVal e As EventArgs)
    RaiseEvent ValueChanged(Me, e)
  End Sub

  Protected _value As String = ""
  Public Property Value As String
    Get
      Return _value
    End Get
    Set(ByVal value As String)
      ' An equal value exits early, so no event fires and Saved is untouched.
      If _value = value Then Exit Property
      _value = value
      Saved = False
      OnValueChanged(New EventArgs)
    End Set
  End Property

  Public Property ValueInt As Integer
    Get
      Return ConvertValue.ToInt(_value)
    End Get
    Set(ByVal value As Integer)
      Me.Value = value.ToString
    End Set
  End Property

  Public Sub SetFlagsValue(ByVal flags As Integer, ByVal status As Boolean)
    Dim result As Integer = ValueInt
    If status Then
      ' Example: with value 1, setting flags 4 gives 5, and clearing 4 from 5 gives 1. The result
      ' is written through Value, so ValueChanged fires only if it differs from the current value.
      result = result Or flags
    Else
      result = result And Not flags
    End If
    ValueInt = result
  End Sub

  Public Property ValueBool As Boolean
    Get
      Return ConvertValue.ToBool(_value)
    End Get
    Set(ByVal value As Boolean)
      Me.Value = value.ToString
    End Set
  End Property

  Public Property ValueDecimal As Decimal
    Get
      Return ConvertValue.ToDecimal(_value)
    End Get
    Set(ByVal value As Decimal)
      Me.Value = value.ToString
    End Set
  End Property

End Class
