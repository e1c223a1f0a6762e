''' <summary>
''' Microsoft Accessから取得するデータ群
''' </summary>
Public MustInherit Class MasterDataFixedKeyCollectionBase( _
    Of TCollection As MasterDataFixedKeyCollectionBase(Of TCollection, TKey, TItem), _
    TKey As Structure, TItem As FixedKeyObjectItemBase(Of TCollection, TKey, TItem))
    Inherits FixedKeyCollectionBase(Of TCollection, TKey, TItem)

#Region " Public Constructors "
    ''' <summary>
    ''' Loads no items and sets no state of its own, so construction does only what the
    ''' FixedKeyCollectionBase constructor does.
    ''' </summary>
    Public Sub New()
        MyBase.New()

    End Sub
#End Region

End Class
