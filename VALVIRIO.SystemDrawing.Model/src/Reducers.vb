''' <summary>
''' Keyed collection of Reducer items for one tubing system. CreateItem builds each item, and every
''' item reads the collection's object type when it is constructed.
''' </summary>
<Serializable()>
Public Class Reducers
    Inherits SpgDocumentCountKeyCollectionBase(Of Reducers, Reducer)

#Region "Constructors and Destructors"
    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        ' Set before any item exists, because each item copies ObjectType in its constructor.
        _objectType = ObjectTypeKeys.レデューサー
        _ts = ts
    End Sub
#End Region

#Region "Public Methods"
    Public Sub DisposeItems()
        If Not disposed Then
            For Each item As Reducer In items
                ' The shape reference is dropped before each item is disposed.
                item.Shape = Nothing
                item.Dispose()
            Next
        End If
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Not serialized, so a deserialized collection has no tubing system.
    ''' </summary>
    <NonSerialized()>
    Private _ts As TubingSystem = Nothing
    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property
#End Region

#Region "protected"

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New Reducer(Me, key)
    End Function

#End Region
End Class
