''' <summary>
''' 連絡配管クラス
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class LinkSystem
    Inherits SpgDocumentCountKeyObjectItemBase(Of LinkSystems, LinkSystem)


#Region "メンバー変数"
    ''' <summary>
    ''' Holds one of the codes listed on the Direction property; it is saved and loaded under the
    ''' "Direction" element.
    ''' </summary>
    Private _direction As Integer
    ''' <summary>連絡配管先のテナント(店舗)と系統キー</summary>
    Private _tubingSystemKey As Integer
    ''' <summary>連絡配管先の系統</summary>
    <NonSerialized()> _
    Private _ts As TubingSystem
    ''' <summary>連絡配管先図形情報</summary>
    Private _shape As Belnedex.DrawingObjects.SdoPolylineShape
#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="ownerCollection">このオブジェクトを所有するコレクション</param>
    ''' <param name="key">キー</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ownerCollection As LinkSystems, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

#End Region

#Region "Public Overloads メソッド"

    ''' <summary>
    ''' インポート
    ''' </summary>
    ''' <param name="item">複製元 </param>
    ''' <remarks></remarks>
    Public Overloads Sub Import(ByVal item As LinkSystem)
        ' The single-argument form always copies the shape too.
        Import(item, True)
    End Sub

    ''' <summary>
    ''' インポート
    ''' </summary>
    ''' <param name="item">複製元 </param>
    ''' <remarks></remarks>
    Public Overloads Sub Import(ByVal item As LinkSystem, ByVal shapeImport As Boolean)
        ' Base data is imported before the shape, direction and target system.
        MyBase.Import(item)

        If shapeImport = True Then
            ' A shape is created on the owner system's page only when none exists; an existing
            ' shape is reused and overwritten from the source.
            If _shape Is Nothing Then
                _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddRightAnglePolylineShape(-1)
            End If
            _shape.Import(item.Shape)
            _shape.Refresh()
            ' The tag is pointed at this object, not at the source, so the shape refers back to
            ' its new owner.
            _shape.Tag = Me
        End If

        Me.Direction = item.Direction

        ' The source's live target system is preferred. Otherwise its key is looked up in the
        ' owner system's collection. A key of 0 or less leaves this object's target unchanged.
        If item.TubingSystem IsNot Nothing Then
            Me.TubingSystem = item.TubingSystem
        Else
            If item.TubingSystemKey > 0 Then
                Me.TubingSystem = _ownerCollection.TubingSystem.OwnerCollection(item.TubingSystemKey)
            End If
        End If
    End Sub

#End Region

#Region "Public プロパティ"
    ''' <summary>
    ''' 連絡配管先の系統
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
        Set(ByVal value As TubingSystem)
            _ts = value
            ' The key is cached together with the reference, so value must not be Nothing, because
            ' its Key is read.
            _tubingSystemKey = _ts.Key
        End Set
    End Property

    ''' <summary>
    ''' 連絡配管先系統キー
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property TubingSystemKey() As Integer
        Get
            ' After LoadXml this key can be set while TubingSystem is still Nothing, because
            ' loading reads only the key.
            Return _tubingSystemKey
        End Get
    End Property
    ''' <summary>
    ''' 方向(0なし1上2下3左4右)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Direction() As Integer
        Get
            Return _direction
        End Get
        Set(ByVal value As Integer)
            _direction = value
        End Set
    End Property

    ''' <summary>
    ''' 連絡配管の配管先図形情報
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Shape() As Belnedex.DrawingObjects.SdoPolylineShape
        Get
            Return _shape
        End Get
        Set(ByVal value As Belnedex.DrawingObjects.SdoPolylineShape)
            _shape = value
        End Set
    End Property

#End Region

#Region "Public Overrides メソッド"

    ''' <summary>
    ''' ロード
    ''' </summary>
    ''' <param name="parent">親XMLエレメント</param>
    ''' <remarks></remarks>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)

        ' Only the key is read here; the TubingSystem reference is not resolved from it.
        _tubingSystemKey = ConvertValue.ToInt(XmlTools.GetValue(parent, "TubingSystemKey"))
        _direction = ConvertValue.ToInt(XmlTools.GetValue(parent, "Direction"))

        ' Any earlier shape reference is dropped. The shape is rebuilt only when a "Shape" element
        ' exists, and stays Nothing otherwise.
        _shape = Nothing
        If parent.Item("Shape") IsNot Nothing Then
            _shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing), Belnedex.DrawingObjects.SdoPolylineShape)
            _shape.Tag = Me
            If _ownerCollection.TubingSystem IsNot Nothing Then
                ' The loaded polyline is set up in control-wiring input mode with the basic color
                ' unit.
                _ownerCollection.TubingSystem.InitializeSpgSdoPolylineShape(_shape, InputModeTypes.操作配線, ColorUnitTypeKeys.基本単位)
            End If
        End If
    End Sub

    ''' <summary>
    ''' インクリメンタルセーブ
    ''' </summary>
    ''' <param name="parent">親XMLエレメント</param>
    ''' <remarks></remarks>
    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)

        ' The key is written from _ts when set; otherwise the loaded _tubingSystemKey is kept.
        If _ts IsNot Nothing Then
            XmlTools.AppendValue(parent, "TubingSystemKey", _ts.Key.ToString)
        ElseIf _tubingSystemKey > 0 Then
            XmlTools.AppendValue(parent, "TubingSystemKey", _tubingSystemKey.ToString)
        End If
        ' Direction is always written, while TubingSystemKey and Shape are written only when
        ' present, matching what LoadXml reads back.
        XmlTools.AppendValue(parent, "Direction", _direction.ToString)
        If _shape IsNot Nothing Then
            Dim child As Xml.XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(child)
        End If
    End Sub

#End Region

End Class

''' <summary>
''' 連絡系統コレクションクラス
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class LinkSystems
    Inherits SpgDocumentCountKeyCollectionBase(Of LinkSystems, LinkSystem)


#Region "メンバー変数"
    ''' <summary>このコレクションを持つ系統</summary>
    <NonSerialized()> _
    Private _ts As TubingSystem = Nothing
#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="document">このコレクションを所有するドキュメント</param>
    ''' <param name="ts">このコレクションを持つ配管系統</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.new(document)
        ' _ts is NonSerialized, so it is not restored by binary serialization and must be supplied
        ' through this constructor.
        _ts = ts
    End Sub

#End Region

#Region "Public プロパティ"

    ''' <summary>
    ''' このコレクションを持つ配管系統
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property

#End Region

#Region "Protected Override メソッド"

    ''' <summary>
    ''' 連絡配管の作成
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <returns>作成された連絡配管オブジェクト</returns>
    ''' <remarks>継承した下位クラスで実装する</remarks>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        ' Each created link takes this collection as owner; Import and LoadXml reach the drawing
        ' page through its TubingSystem.
        Return New LinkSystem(Me, key)
    End Function

#End Region

#Region "Public Method"

    ''' <summary>
    ''' アイテムの破棄
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DisposeItems()
        If Me.disposed = False Then
            For Each item As LinkSystem In items
                ' Runs only while the collection is not disposed, and disposes every link in
                ' items.
                item.Shape = Nothing '先にnothing設定 linkSystem.Disposeより
                item.Dispose()
            Next
        End If

    End Sub
#End Region

End Class
