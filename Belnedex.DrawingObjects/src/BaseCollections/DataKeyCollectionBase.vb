' Generic base classes for keyed collections and their items. CountKeyCollectionBase hands out
' Integer keys from a counter. The Data* pairs give each item a Text and a Note, with counter keys
' or fixed Structure keys, and add lookup by text, unique-text generation, XML attributes and
' import. Each collection/item pair constrains itself, so inherited Add, Import and lookups return
' the concrete types. Every Add overload raises the counter above the key it adds, Clear rewinds
' it to _startKey, Import copies it from the source, and the NewKey setter may set it to any
' value. The Text and Note setters clear Saved only when the value changes, while Import and
' LoadXml write the fields directly.
Imports System.Xml

Namespace BaseCollections
    ''' <summary>
    ''' 数値をキーとするコレクションの基本クラス。
    ''' _startKey is the value Clear returns the counter to. _newKey is the key the parameterless Add
    ''' hands out next.
    ''' </summary>
    <Serializable> _
    Public MustInherit Class CountKeyCollectionBase(Of TCollection As {CountKeyCollectionBase(Of TCollection, TItem)}, TItem As {CountKeyObjectItemBase(Of TCollection, TItem)})
        Inherits FixedKeyCollectionBase(Of TCollection, Integer, TItem)

        Protected _startKey As Integer = 0
        Protected _newKey As Integer = 0

        ''' <summary>
        ''' The parameterless constructor starts the keys at 1.
        ''' </summary>
        Public Sub New()
            Me.New(1)
        End Sub
        Public Sub New(startKey As Integer)
            MyBase.New()
            _startKey = startKey
            _newKey = startKey
        End Sub

        ''' <summary>
        ''' The setter is not checked against existing keys, so it can make the parameterless Add
        ''' propose a key already in use.
        ''' </summary>
        Public Property NewKey() As Integer
            Get
                Return _newKey
            End Get
            Set(value As Integer)
                _newKey = value
            End Set
        End Property

        ''' <summary>
        ''' Example: starting at 1 and adding keys 1 to 5 leaves the counter at 6, and Clear returns
        ''' it to 1.
        ''' </summary>
        Public Overrides Sub Clear()
            MyBase.Clear()
            _newKey = _startKey
        End Sub
        ''' <summary>
        ''' The counter only moves up: items added through LoadXml and Import also pass through here.
        ''' </summary>
        Protected Overrides Sub Add(item As TItem)
            MyBase.Add(item)
            If item.Key >= _newKey Then
                _newKey = item.Key + 1
            End If
        End Sub
        ''' <summary>
        ''' Takes the current counter as the key, and the Add it calls then advances the counter:
        ''' counter 4 gives an item with key 4 and leaves the counter at 5.
        ''' </summary>
        Public Overloads Function Add() As TItem
            Return Add(_newKey)
        End Function
        Public Overrides Function Add(key As Integer) As TItem
            ' The typed Nothing picks the (key, image) overload.
            Return Add(key, CType(Nothing, Image))
        End Function
        Public Overrides Function Add(key As Integer, image As Image) As TItem
            Add = MyBase.Add(key, image)
            ' Example: with the counter at 3, adding key 7 makes it 8, and adding key 2 afterwards
            ' leaves it at 8.
            If key >= _newKey Then
                _newKey = key + 1
            End If
        End Function
        ''' <summary>
        ''' After the base import, the start key and counter are taken from the source, so numbering
        ''' carries on where the source's did.
        ''' </summary>
        Public Overrides Sub Import(sourceCollection As TCollection)
            MyBase.Import(sourceCollection)
            _startKey = sourceCollection._startKey
            _newKey = sourceCollection._newKey
        End Sub
    End Class 'CountKeyCollectionBase

    <Serializable> _
    Public MustInherit Class CountKeyObjectItemBase(Of TCollection As {CountKeyCollectionBase(Of TCollection, TItem)}, TItem As {CountKeyObjectItemBase(Of TCollection, TItem)})
        Inherits FixedKeyObjectItemBase(Of TCollection, Integer, TItem)

        Public Sub New(ownerCollection As TCollection, key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub
    End Class 'CountKeyObjectItemBase

    ''' <summary>
    ''' テキストとメモを持つ、数値キーのコレクションの基本クラス。
    ''' </summary>
    <Serializable> _
    Public MustInherit Class DataCountKeyCollectionBase(Of TCollection As {DataCountKeyCollectionBase(Of TCollection, TItem)}, TItem As {DataCountKeyObjectItemBase(Of TCollection, TItem)})
        Inherits CountKeyCollectionBase(Of TCollection, TItem)

        Protected Sub New()
            MyBase.New()
        End Sub
        Protected Sub New(startKey As Integer)
            MyBase.New(startKey)
        End Sub

        ''' <summary>An item added by its key alone is named by its key: a paste finds the layer of that key on another page by its name.</summary>
        Public Overrides Function Add(key As Integer) As TItem
            Add = MyBase.Add(key)
            Add.Text = key.ToString()
        End Function
        ''' <summary>
        ''' Uses the counter as the key; the base Add it reaches advances the counter.
        ''' </summary>
        Public Overridable Overloads Function Add(text As String) As TItem
            Return Add(_newKey, text)
        End Function
        Public Overridable Overloads Function Add(key As Integer, text As String) As TItem
            Return Add(key, text, Nothing)
        End Function
        ''' <summary>
        ''' Text is set after the base Add, so the item is marked unsaved only when the text is not empty.
        ''' </summary>
        Public Overridable Overloads Function Add(key As Integer, text As String, image As Image) As TItem
            Add = MyBase.Add(key, image)
            Add.Text = text
        End Function
        ''' <summary>
        ''' The first match in list order wins.
        ''' </summary>
        Public Overridable Function ItemOfText(text As String) As TItem
            ItemOfText = Nothing
            For Each item As TItem In Me
                ' VB string "=" treats Nothing and "" as equal, so Nothing finds an item whose
                ' text is empty.
                If item.Text = text Then
                    ItemOfText = item
                    Exit For
                End If
            Next
        End Function
        ''' <summary>
        ''' Returns the prefix itself when no item has it. Otherwise it applies NumberIncrement
        ''' until ItemOfText finds no match, and each try scans all items.
        ''' </summary>
        Public Overridable Function GetUniqueText(prefixText As String) As String
            Dim result As String = prefixText
            While ItemOfText(result) IsNot Nothing
                result = Utilities.TextTools.NumberIncrement(result)
            End While
            Return result
        End Function
    End Class 'DataCountKeyCollectionBase

    <Serializable> _
    Public MustInherit Class DataCountKeyObjectItemBase(Of TCollection As {DataCountKeyCollectionBase(Of TCollection, TItem)}, TItem As {DataCountKeyObjectItemBase(Of TCollection, TItem)})
        Inherits CountKeyObjectItemBase(Of TCollection, TItem)

        ''' <summary>
        ''' Both start as "", so a new item's ToString and XML attributes are empty strings.
        ''' </summary>
        Protected _text As String = ""
        Protected _note As String = ""

        Public Sub New(ownerCollection As TCollection, key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

        Public Overrides Function ToString() As String
            Return _text
        End Function
        ''' <summary>
        ''' Saved is cleared only on a real change.
        ''' </summary>
        Public Overridable Property Text() As String
            Get
                Return _text
            End Get
            Set(value As String)
                ' Because of VB string "=", setting Nothing on an empty text counts as no change
                ' and leaves Saved as it is.
                If _text = value Then Exit Property
                _text = value
                Saved = False
            End Set
        End Property
        Public Overridable Property Note() As String
            Get
                Return _note
            End Get
            Set(value As String)
                If _note = value Then Exit Property
                _note = value
                Saved = False
            End Set
        End Property
        Public Overridable Function GetUniqueText(prefixText As String) As String
            GetUniqueText = prefixText
            ' An item with no owner gets the prefix back unchanged.
            If OwnerCollection IsNot Nothing Then
                GetUniqueText = OwnerCollection.GetUniqueText(prefixText)
            End If
        End Function
        ''' <summary>
        ''' Import and LoadXml write the fields directly, so they leave the item's Saved flag as it is.
        ''' </summary>
        Public Overrides Sub Import(item As TItem)
            MyBase.Import(item)
            _text = item.Text
            _note = item.Note
        End Sub
        Public Overrides Sub LoadXml(parent As XmlElement, args As SdoReadXmlIOArgs)
            MyBase.LoadXml(parent, args)
            ' The attribute names must match the ones WriteXmlAttribute writes.
            _text = Utilities.XmlTools.GetAttributeValueString(parent, "Text")
            _note = Utilities.XmlTools.GetAttributeValueString(parent, "Note")
        End Sub
        Public Overrides Sub WriteXmlAttribute(writer As XmlWriter, args As SdoWriteXmlIOArgs)
            MyBase.WriteXmlAttribute(writer, args)
            ' These are written after the base attributes, under the names LoadXml reads.
            Utilities.XmlTools.WriteAttribute(writer, "Text", _text)
            Utilities.XmlTools.WriteAttribute(writer, "Note", _note)
        End Sub
    End Class 'DataCountKeyObjectItemBase

    ''' <summary>
    ''' テキストとメモを持つ、固定キーのコレクションの基本クラス。
    ''' </summary>
    <Serializable> _
    Public MustInherit Class DataFixedKeyCollectionBase(Of TCollection As {DataFixedKeyCollectionBase(Of TCollection, TKey, TItem)}, TKey As Structure, TItem As {DataFixedKeyObjectItemBase(Of TCollection, TKey, TItem)})
        Inherits FixedKeyCollectionBase(Of TCollection, TKey, TItem)

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Overridable Overloads Function Add(key As TKey, text As String) As TItem
            Return Add(key, text, Nothing)
        End Function
        ''' <summary>
        ''' Text is set after the base Add, so Saved is cleared only when text is not empty.
        ''' </summary>
        Public Overridable Overloads Function Add(key As TKey, text As String, image As Image) As TItem
            Add = MyBase.Add(key, image)
            Add.Text = text
        End Function
        Public Overridable Function ItemOfText(text As String) As TItem
            ItemOfText = Nothing
            ' Returns the first match in enumeration order. A Nothing argument matches an item
            ' with empty text.
            For Each item As TItem In Me
                If item.Text = text Then
                    ItemOfText = item
                    Exit For
                End If
            Next
        End Function
        ''' <summary>
        ''' Same search as the counter-key variant: the prefix is returned when unused, otherwise
        ''' NumberIncrement is applied until ItemOfText finds no match.
        ''' </summary>
        Public Overridable Function GetUniqueText(prefixText As String) As String
            Dim result As String = prefixText
            While ItemOfText(result) IsNot Nothing
                result = Utilities.TextTools.NumberIncrement(result)
            End While
            Return result
        End Function
    End Class 'DataFixedKeyCollectionBase

    <Serializable> _
    Public MustInherit Class DataFixedKeyObjectItemBase(Of TCollection As {DataFixedKeyCollectionBase(Of TCollection, TKey, TItem)}, TKey As Structure, TItem As {DataFixedKeyObjectItemBase(Of TCollection, TKey, TItem)})
        Inherits FixedKeyObjectItemBase(Of TCollection, TKey, TItem)

        Protected _text As String = ""
        Protected _note As String = ""

        Public Sub New(ownerCollection As TCollection, key As TKey)
            MyBase.New(ownerCollection, key)
        End Sub

        Public Overrides Function ToString() As String
            Return _text
        End Function
        Public Overridable Property Text() As String
            Get
                Return _text
            End Get
            Set(value As String)
                ' As above, a real change is needed to clear Saved, and Nothing compared with ""
                ' counts as no change.
                If _text = value Then Exit Property
                _text = value
                Saved = False
            End Set
        End Property
        Public Overridable Property Note() As String
            Get
                Return _note
            End Get
            Set(value As String)
                If _note = value Then Exit Property
                _note = value
                Saved = False
            End Set
        End Property
        Public Overridable Function GetUniqueText(prefixText As String) As String
            GetUniqueText = prefixText
            ' An item with no owner gets the prefix back unchanged.
            If OwnerCollection IsNot Nothing Then
                GetUniqueText = OwnerCollection.GetUniqueText(prefixText)
            End If
        End Function
        ''' <summary>
        ''' Copies the fields directly, so Saved is left as it is.
        ''' </summary>
        Public Overrides Sub Import(item As TItem)
            MyBase.Import(item)
            _text = item.Text
            _note = item.Note
        End Sub
        Public Overrides Sub LoadXml(parent As XmlElement, args As SdoReadXmlIOArgs)
            MyBase.LoadXml(parent, args)
            ' The attribute names must match WriteXmlAttribute.
            _text = Utilities.XmlTools.GetAttributeValueString(parent, "Text")
            _note = Utilities.XmlTools.GetAttributeValueString(parent, "Note")
        End Sub
        Public Overrides Sub WriteXmlAttribute(writer As XmlWriter, args As SdoWriteXmlIOArgs)
            MyBase.WriteXmlAttribute(writer, args)
            Utilities.XmlTools.WriteAttribute(writer, "Text", _text)
            Utilities.XmlTools.WriteAttribute(writer, "Note", _note)
        End Sub
    End Class 'DataFixedKeyObjectItemBase
End Namespace
