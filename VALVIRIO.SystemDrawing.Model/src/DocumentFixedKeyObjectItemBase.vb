''' <summary>
''' Generic serializable base for keyed items whose owning collection belongs to a document. The
''' constructor passes the owner collection and value-type key to the base class, and Document is
''' read through OwnerCollection rather than stored on the item.
''' </summary>
<Serializable()> _
Public MustInherit Class DocumentFixedKeyObjectItemBase(Of TCollection As DocumentFixedKeyCollectionBase(Of TCollection, TKey, TItem), TKey As Structure, TItem As DocumentFixedKeyObjectItemBase(Of TCollection, TKey, TItem))
    Inherits FixedKeyObjectItemBase(Of TCollection, TKey, TItem)
#Region " Constructors "

    Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
        MyBase.New(ownerCollection, key)
    End Sub

#End Region ' Constructors

#Region " Properties "

    Public ReadOnly Property Document() As Document
        Get
            Return OwnerCollection.Document
        End Get
    End Property

#End Region ' Properties
End Class
