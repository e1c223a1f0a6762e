''' <summary>
''' Holds the keyed HeaderJoint items of one tubing system. CreateItem makes each joint with this
''' collection as its owner, and the joints reach their page and tubes through TubingSystem. The
''' system reference is not serialized and is set only by the constructor.
''' </summary>
<Serializable()> _
Public Class HeaderJoints
    Inherits SpgDocumentCountKeyCollectionBase(Of HeaderJoints, HeaderJoint)

#Region "フィールド"
    <NonSerialized()> Private _ts As TubingSystem = Nothing
#End Region

#Region "コンストラクタ"
    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        Me._objectType = ObjectTypeKeys.ヘッダー
        Me._ts = ts

    End Sub
#End Region

#Region "メソッド"
    ''' <summary>コレクションアイテムを取得する</summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object

        Return New HeaderJoint(Me, key)

    End Function
#End Region

#Region "プロパティ"
    Public ReadOnly Property TubingSystem() As TubingSystem

        Get
            Return Me._ts
        End Get

    End Property
#End Region

#Region "追加"
    ''' <summary>配下のアイテムからシェイプオブジェクトへの参照を解除</summary>
    Public Sub DisposeItems()
        ' Each joint's shape reference is dropped before the joint is disposed. Once the
        ' collection is disposed, this does nothing.
        If Me.disposed = True Then Exit Sub
        For Each item As HeaderJoint In Me.items
            item.Shape = Nothing
            item.Dispose()
        Next

    End Sub
#End Region

End Class
