''' <summary>
''' Base for keyed document collections that carry an ObjectTypeKeys value.
''' SpgDocumentCountKeyObjectItemBase copies this value into each item it constructs. Key numbering
''' starts at 1 unless a start key is given.
''' </summary>
<Serializable()>
Public MustInherit Class SpgDocumentCountKeyCollectionBase(Of TCollection As SpgDocumentCountKeyCollectionBase(Of TCollection, TItem), TItem As SpgDocumentCountKeyObjectItemBase(Of TCollection, TItem))
    Inherits DocumentCountKeyCollectionBase(Of TCollection, TItem)

    Protected _objectType As ObjectTypeKeys = ObjectTypeKeys.None

#Region "Constructors and Destructors"
    Public Sub New(ByVal document As Document)
        Me.New(document, 1)
    End Sub

    Public Sub New(ByVal document As Document, ByVal startKey As Integer)
        MyBase.New(document, startKey)
    End Sub
#End Region

#Region "protected"
    ''' <summary>
    ''' The disposed check makes repeated Dispose calls skip the base cleanup.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            MyBase.Dispose(disposing)
        End If
    End Sub

#End Region

#Region "Properties"
    Public ReadOnly Property ObjectType As ObjectTypeKeys
        Get
            Return _objectType
        End Get
    End Property
#End Region
End Class
