' Gives each collection item a fixed key, a reference to the collection that owns it, an image and
' a saved flag. Position members forward to the owner's methods of the same name and do nothing
' when there is no owner. XML output writes the key as a Key attribute before any child elements,
' and LoadXml reads it back; the key passes through Int32 conversion unless a derived class
' overrides the two converters. Serialize and Deserialize go through SerializeTools, and the owner
' is left out of the serialized data.
Imports System.Xml

Namespace BaseCollections
    <Serializable>
    Public MustInherit Class FixedKeyObjectItemBase(Of TCollection As {FixedKeyCollectionBase(Of TCollection, TKey, TItem)}, TKey As Structure, TItem As {FixedKeyObjectItemBase(Of TCollection, TKey, TItem)})
        Implements IDisposable

#Region  " PROPERTIES "
        ''' <summary>
        ''' Not serialized, so a deserialized item has no owner, and its position members then do
        ''' nothing.
        ''' </summary>
        <NonSerialized()>
        Protected _ownerCollection As TCollection = Nothing
        Protected _disposed As Boolean = False
        ''' <summary>
        ''' Starts at the default value of the key type until the constructor or LoadXml sets it.
        ''' </summary>
        Protected _key As TKey = Nothing
        Protected _image As Image = Nothing
        Protected _saved As Boolean = True
#End Region 'PROPERTIES 

#Region  " CONSTRUCTORS "
        Public Sub New(ownerCollection As TCollection, key As TKey)
            Me._ownerCollection = ownerCollection
            Me._key = key
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
        ''' <summary>
        ''' Clears the image reference without disposing the image, and detaches the owner so that
        ''' later position calls become no-ops.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me._disposed Then
                '====================================================================
                ' Free your own state (unmanaged objects).
                ' Set large fields to null.
                '====================================================================
                Me._image = Nothing
                Me._ownerCollection = Nothing

                '====================================================================
                Me._disposed = True
            End If
        End Sub
#End Region 'CONSTRUCTORS 

#Region  " PUBLIC PROPERTIES "
        Public Overridable ReadOnly Property OwnerCollection() As TCollection
            Get
                Return Me._ownerCollection
            End Get
        End Property
        Public Overridable ReadOnly Property Key() As TKey
            Get
                Return Me._key
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Me._key.ToString
        End Function

#End Region 'PUBLIC PROPERITES 

#Region  " PUBLIC FUNCTION : POSITION CONTROL "
        ''' <summary>
        ''' Returns 0 when there is no owner, the same value as the first slot, and -1 when the
        ''' owner does not hold this item.
        ''' </summary>
        Public Overridable ReadOnly Property IndexOf() As Integer
            Get
                Dim indexNum As Integer = 0
                If Me._ownerCollection IsNot Nothing Then
                    indexNum = Me._ownerCollection.IndexOf(Me)
                End If
                Return indexNum
            End Get
        End Property
        ''' <summary>
        ''' Positions follow the collection's SetIndex rules: an index at or past Count sends the
        ''' item to the end, and a negative index leaves it in place.
        ''' </summary>
        Public Overridable Sub SetIndex(index As Integer)
            If Me._ownerCollection IsNot Nothing Then
                Me._ownerCollection.SetIndex(Me, index)
            End If
        End Sub
        Public Overridable Sub MovePositionBefore(afterKey As TKey)
            If Me._ownerCollection IsNot Nothing Then
                Me._ownerCollection.MovePositionBefore(Me, afterKey)
            End If
        End Sub
        Public Overridable Sub MovePositionBefore(afterItem As TItem)
            If Me._ownerCollection IsNot Nothing Then
                Me._ownerCollection.MovePositionBefore(Me, afterItem)
            End If
        End Sub
        Public Overridable Sub MovePositionAfter(beforeKey As TKey)
            If Me._ownerCollection IsNot Nothing Then
                Me._ownerCollection.MovePositionAfter(Me, beforeKey)
            End If
        End Sub
        Public Overridable Sub MovePositionAfter(beforeItem As TItem)
            If Me._ownerCollection IsNot Nothing Then
                Me._ownerCollection.MovePositionAfter(Me, beforeItem)
            End If
        End Sub
#End Region 'PUBLIC FUNCTION : POSITION CONTROL 

#Region  " PUBLIC FUNCTION : ITEM CONTROL "
        Public Overridable Property Saved() As Boolean
            Get
                Return Me._saved
            End Get
            Set(value As Boolean)
                Me._saved = value
            End Set
        End Property

        Public Overridable Property Image() As Image
            Get
                Return Me._image
            End Get
            Set(value As Image)
                Me._image = value
            End Set
        End Property

        ''' <summary>
        ''' Copies the image reference, so both items then share one Image object, and the saved
        ''' flag; key and owner stay as they are, which is why the collection's Import pairs items
        ''' by key.
        ''' </summary>
        Public Overridable Sub Import(item As TItem)
            Me._image = item._image
            Me._saved = item._saved
        End Sub
        ''' <summary>
        ''' Reads only the key; a derived class that writes more in WriteXmlElement must override
        ''' this to read it back.
        ''' </summary>
        Public Overridable Sub LoadXml(parent As XmlElement, args As SdoReadXmlIOArgs)
            Me._key = ConvertStringToTKey(Utilities.XmlTools.GetAttributeValueString(parent, "Key"))
        End Sub
        ''' <summary>
        ''' Attributes must come before child content, because XmlWriter cannot add an attribute to
        ''' an element once content has been written inside it.
        ''' </summary>
        Public Sub WriteXml(writer As XmlWriter, args As SdoWriteXmlIOArgs)
            WriteXmlAttribute(writer, args)
            WriteXmlElement(writer, args)
        End Sub
        Public Overridable Sub WriteXmlAttribute(writer As XmlWriter, args As SdoWriteXmlIOArgs)
            Utilities.XmlTools.WriteAttribute(writer, "Key", ConvertTKeyToString(Me._key))
        End Sub
        Public Overridable Sub WriteXmlElement(writer As XmlWriter, args As SdoWriteXmlIOArgs)
        End Sub
        ''' <summary>
        ''' Unboxing the boxed Integer into TKey works only when TKey is Integer or an Integer-based
        ''' enum; other key types need an override. Example: "42" gives 42, while a non-numeric
        ''' string makes Convert.ToInt32 throw FormatException.
        ''' </summary>
        Protected Overridable Function ConvertStringToTKey(keyString As String) As TKey
            Return CType(CObj(Convert.ToInt32(keyString)), TKey) 'return hard code.
        End Function
        Protected Overridable Function ConvertTKeyToString(key As TKey) As String
            ' The key is boxed and converted through IConvertible, so enum keys are written as
            ' their numbers, not their names; "42" read back gives the same key.
            Return Convert.ToInt32(key).ToString 'return hard code.
        End Function

#End Region 'PUBLIC FUNCTION : ITEM CONTROL 

#Region  " Serialize / Deserialize "
        Public Overridable Function Serialize() As Byte()
            Return Utilities.SerializeTools.Serialize(Me)
        End Function
        ''' <summary>
        ''' The cast throws InvalidCastException when the bytes hold an object of another type.
        ''' </summary>
        Public Shared Function Deserialize(objBytes As Byte()) As TItem
            Return CType(Utilities.SerializeTools.Deserialize(objBytes), TItem)
        End Function
#End Region '  Serialize / Deserialize 
    End Class 'FixedKeyObjectItemBase(Of TCollection, TKey, TItem)
End Namespace
