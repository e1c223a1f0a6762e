' Models shutoff valves placed on a tubing-system drawing page, plus a small wrapper that exposes
' an image shape's position for hit testing. ThumbnailImage reads and moves its shape's pin, and
' remembers the X it last wrote. ShutoffValve ties a master record, an image shape, a room and two
' option lists together, and copies that state between instances (Import) and to and from XML
' (AppendXml/LoadXml). ShutoffValves owns the items, creates them by key and holds the
' TubingSystem that the items reach through _ownerCollection for rooms, floors, the drawing page
' and R32 default settings. The default-option logic in the Master setter only runs when the owner
' collection and its TubingSystem are already attached.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports Belnedex.DrawingObjects

Imports VALVIRIO.CommonModule
Imports VALVIRIO.GlobalModule

#Region "雲形定規"
Public Class ThumbnailImage
    ''' <summary>
    ''' Set from the pin at construction and again each time the X setter writes. Moving the shape
    ''' directly does not update it, so BeforeX then differs from X.
    ''' </summary>
    Private _beforeX As Double
    ''' <summary>
    ''' Every coordinate property reads through this shape, so a Nothing target makes them throw.
    ''' Only SystemKey checks for Nothing.
    ''' </summary>
    Private _tagetObject As Belnedex.DrawingObjects.SdoImageShape
    Private _group As ThumbnailImageGroup = Nothing
#Region "Constractor"
    ''' <summary>
    ''' インスタンスを生成する
    ''' </summary>
    ''' <param name="target">対象オブジェクト</param>
    Public Sub New(ByVal target As Belnedex.DrawingObjects.SdoImageShape)
        _tagetObject = target
        ' Reads the target's pin at once, so the target passed in must not be Nothing.
        _beforeX = tagetObject.Pin.X
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' 対象オブジェクトを取得する
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property tagetObject() As Belnedex.DrawingObjects.SdoImageShape
        Get
            Return _tagetObject
        End Get
    End Property

    ''' <summary>
    ''' 所属しているグループを取得する
    ''' </summary>
    Public Property group() As ThumbnailImageGroup
        Get
            Return _group
        End Get
        Set(ByVal Value As ThumbnailImageGroup)
            _group = Value
        End Set
    End Property


    ''' <summary>
    ''' システムキーを取得する
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property SystemKey() As String
        Get
            If tagetObject Is Nothing Then
                Return String.Empty
            Else
                ' DirectCast requires the Tag to hold a String or Nothing. Any other object in Tag
                ' throws InvalidCastException.
                Return DirectCast(tagetObject.Tag, String)
            End If
        End Get
    End Property

    ''' <summary>
    ''' The system key: CentralControl's look-ups compare a thumbnail's ToString with it.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return SystemKey
    End Function

    ''' <summary>
    ''' X座標を取得する
    ''' </summary>
    ''' <returns></returns>
    Public Property X() As Double
        Get
            Return tagetObject.Pin.X
        End Get
        Set(ByVal value As Double)
            ' The pin is replaced with a new point that keeps the old Y, and then the remembered X
            ' is resynced. For example, setting 40 on a shape at (10, 5) leaves Pin = (40, 5), X =
            ' 40 and BeforeX = 40.
            tagetObject.Pin = New SdoPoint(value, tagetObject.Pin.Y)
            _beforeX = tagetObject.Pin.X
        End Set
    End Property


    ''' <summary>
    ''' Y座標を取得する
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property Y() As Double
        Get
            Return tagetObject.Pin.Y
        End Get
    End Property


    ''' <summary>
    ''' 高さを取得する
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property Height() As Double
        Get
            Return tagetObject.Height
        End Get
    End Property


    ''' <summary>
    ''' Holds the X from construction or from the last X assignment. Compare it with X to detect a
    ''' move made directly on the shape.
    ''' </summary>
    Public ReadOnly Property BeforeX() As Double
        Get
            Return _beforeX
        End Get
    End Property

#End Region
    ''' <summary>
    ''' 指定座標と衝突しているかを判断する
    ''' </summary>
    ''' <param name="pos">判断対象の座標</param>
    ''' <returns>4辺のいずれかと衝突している場合、true</returns>
    Public Overloads Function isHit(ByVal pos As SdoPoint) As Boolean

        ' Passes a new point built from pos to SdoTools.PointInRect together with the shape's
        ' rectangle region, so the caller's point is never handed over itself.
        Return SdoTools.PointInRect(tagetObject.RectRegion, New SdoPoint(pos))
    End Function
    ''' <summary>
    ''' 包含しているXかを判断する
    ''' </summary>
    ''' <param name="chkX">対象座標</param>
    ''' <returns>この図形のXと衝突している場合、true</returns>
    Public Function ContaintsX(ByVal chkX As Double) As Boolean
        ' Both bounds are inclusive. With X1 = 10 and X2 = 20, the values 10 and 20 return True
        ' and 20.5 returns False. If X1 exceeds X2, no value passes.
        If tagetObject.RectRegion.X1 <= chkX AndAlso chkX <= tagetObject.RectRegion.X2 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
#End Region

''' <summary>
''' シャットオフバルブクラス
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class ShutoffValve
    Inherits SpgDocumentCountKeyObjectItemBase(Of ShutoffValves, ShutoffValve)

#Region "Fields"
    ''' <summary>
    ''' 元データ
    ''' </summary>
    ''' <remarks></remarks>
    Private _master As FixedShutoffValve = Nothing
    ''' <summary>
    ''' シェイプ
    ''' </summary>
    ''' <remarks></remarks>
    Private _shape As SdoImageShape = Nothing
    ''' <summary>
    ''' オプション品の辞書
    ''' </summary>
    ''' <remarks></remarks>
    Private _options As New List(Of FixedIndoorUnit_Option)
    ''' <summary>
    ''' 名称文字
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized()> _
    Private _nameText As Comment = Nothing
    ''' <summary>
    ''' 中継管の系統に属する室
    ''' </summary>
    ''' <remarks></remarks>
    Private _room As Room = Nothing
    ''' <summary>
    ''' 7.2 未追加
    ''' 部屋名称
    ''' コンテンツ：Rooms チェックマークを外す
    ''' デフォルト：チェックマークが付いている
    ''' </summary>
    ''' <remarks></remarks>
    Private _roomNameText As Comment = Nothing
    ''' <summary>
    ''' 7.2 未追加
    ''' 部屋名称に紐づくテキストシェイプのKey
    ''' コンテンツ：Rooms
    ''' </summary>
    ''' <remarks></remarks>
    Private _roomNameShapeKey As Integer = 0
    ''' <summary>
    ''' 7.2 未追加
    ''' 計算に使用するシャットオフバルブから710mm以下の距離に天井置き型室内機が設置されているか
    ''' コンテンツ：Outdoors
    ''' デフォルト：チェックマークが外れている
    ''' </summary>
    ''' <remarks></remarks>
    Private _roomWithin710mofLD As Boolean = False
    ''' <summary>
    ''' 7.2 未追加
    ''' ユニオッカプレートの外周から、450mm以下には障害物がある（真空上が人が立てない）
    ''' コンテンツ：Rooms
    ''' デフォルト：日本の場合センサがONになっている、日本以外の場合OFFになっている
    ''' </summary>
    ''' <remarks></remarks>
    Private _roomUnoccupied As Boolean = False
    ''' <summary>
    ''' Mirrors the key of the linked room, with 0 meaning no room. The Room setter, Import and
    ''' LoadXml keep it in step, and LoadXml uses it to resolve _room.
    ''' </summary>
    Public RoomKey As Integer = 0
#End Region

#Region "Properties"
    ''' <summary>
    ''' 元データを取得・設定する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Master() As FixedShutoffValve
        Get
            Return _master
        End Get
        Set(ByVal value As FixedShutoffValve)
            ' Defaults are applied only when the previous master was Nothing. Replacing one master
            ' with another keeps the existing options, while setting Nothing first and then a
            ' master applies the defaults again.
            Dim first As Boolean = (_master Is Nothing)
            _master = value
            If first Then
                ' Options are cleared on that first assignment even when no owner collection is
                ' attached, so a valve created without an owner ends up with an empty list.
                _options.Clear()
                If Not _ownerCollection Is Nothing AndAlso Not _ownerCollection.TubingSystem Is Nothing Then
                    '局所フラグをTubingSystemのプロパティに申請（N700-0232）20150716
                    If _ownerCollection.TubingSystem.isR32VRF AndAlso _ownerCollection.TubingSystem.DefaultSet_BattryKit Then
                        ' When the system is R32 VRF and the battery-kit default is on, the first
                        ' visible option flagged IsBatteryKit is added to Options.
                        Dim findlist = From op In FixedDatas.IndoorUnit_Options Where op.HideFlag = False AndAlso op.IsBatteryKit
                        If findlist.Any Then _options.Add(findlist.First)
                    End If
                    ' The leak-detector defaults go into LeakDetectors, not Options. They need a
                    ' master, an owner, a TubingSystem, R32 VRF and the leak-detector default flag
                    ' all at once.
                    If Not Me._master Is Nothing AndAlso
                        Not Me._ownerCollection Is Nothing AndAlso
                        Not Me._ownerCollection.TubingSystem Is Nothing AndAlso
                        Me._ownerCollection.TubingSystem.isR32VRF AndAlso Me._ownerCollection.TubingSystem.DefaultSet_LeakDetector Then

                        'セカンドリージョン、機種、能力でフィルタリング、漏洩検知器もしくはリークセンサーインターフェースであること
                        Dim findlist = From op In FixedDatas.IndoorUnit_Options Where op.HideFlag = False AndAlso op.IsLeakDetector
                        If findlist.Any Then
                            ' These start as None/0 and stay that way when the owner has no
                            ' Document, so CheckCombined then runs with empty region and product
                            ' values.
                            Dim psec As ProductEnum = GlobalModule.ProductEnum.None
                            Dim scc As SecondRegionKeys = GlobalModule.SecondRegionKeys.None
                            Dim psdc As Integer = 0
                            Dim systemcategorykey As GlobalModule.SystemTypeKeys = GlobalModule.SystemTypeKeys.None
                            If Not _ownerCollection.Document Is Nothing Then
                                scc = _ownerCollection.Document.Properties.SecondRegion
                                psec = Me._ownerCollection.TubingSystem.Product

                                psdc = Me._ownerCollection.TubingSystem.SystemDivisionKey

                                systemcategorykey = Me._ownerCollection.TubingSystem.SystemDivision.SystemCategoryKey
                            End If
                            Dim defSetsei As FixedIndoorUnit_Option = Nothing
                            ' A candidate qualifies only if it passes CheckCombined, is a key in
                            ' the master's LDs, the system category is not MiNi_SMMS_R32, and it
                            ' passes CheckLeakDetectorOption. The first qualifying LeakDetector
                            ' option is kept only tentatively, and the first qualifying
                            ' LeakDetectorViaIF option replaces it and ends the loop. Example:
                            ' with qualifying A (LeakDetector), B (LeakDetector) and C (ViaIF), C
                            ' is chosen; with only A and B, A is chosen.
                            For Each ld As FixedIndoorUnit_Option In findlist
                                '_masterの能力をLD条件に適応する
                                If ld.CheckCombined(psec, scc, psdc, False) AndAlso Me._master.LDs.ContainsKey(ld.Key) AndAlso systemcategorykey <> SystemTypeKeys.MiNi_SMMS_R32 AndAlso ld.CheckLeakDetectorOption(Me._ownerCollection.TubingSystem.LegislCompEN378, True) Then
                                    'すでに選択されている場合選択を変えない
                                    If ld.SpecificUse = GlobalModule.IuOp_Specifics.LeakDetector Then
                                        If defSetsei Is Nothing Then
                                            'リークディテクタオプションの場合、仮決定
                                            defSetsei = ld

                                        End If

                                    ElseIf ld.SpecificUse = GlobalModule.IuOp_Specifics.LeakDetectorViaIF Then
                                        'リークディテクタインターフェースナラ決定
                                        defSetsei = ld
                                        Exit For
                                    End If
                                End If
                            Next
                            ' The chosen option is added first. Then each of its UseWithOptions
                            ' entries is appended in enumeration order, if its key is in the
                            ' master's LDs and it passes the same combination and option checks.
                            If Not defSetsei Is Nothing Then
                                'もし該当品があった場合とりあえず一つ格納
                                Me._leakDetectors.Add(defSetsei)
                                'あったうちの1つ目を追記
                                For Each uwo In defSetsei.UseWithOptions
                                    If Me._master.LDs.ContainsKey(uwo.Key) Then

                                        '_masterの能力をLD条件に適応する
                                        If Not uwo.Value Is Nothing AndAlso uwo.Value.CheckCombined(psec, scc, psdc, False) AndAlso uwo.Value.CheckLeakDetectorOption(Me._ownerCollection.TubingSystem.LegislCompEN378, True) Then
                                            Me._leakDetectors.Add(uwo.Value)
                                        End If
                                    End If
                                Next
                            End If

                        End If
                    End If

                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' シェイプを取得する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Shape() As SdoImageShape
        Get
            Return _shape
        End Get
        Set(ByVal value As SdoImageShape)
            _shape = value
        End Set
    End Property

    ''' <summary>
    ''' 名称文字を取得または設定する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NameText() As Comment
        Get
            Return _nameText
        End Get
        Set(ByVal value As Comment)
            _nameText = value
        End Set
    End Property

    ''' <summary>
    ''' このレイアウト図が配置されているフロアキーを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FloorKey() As Integer
        Get
            ' The floor is the layer key divided by 1000 with integer division. For example,
            ' LayerKey 3012 gives floor 3, and no shape gives 0.
            Return If(_shape Is Nothing, 0, _shape.LayerKey \ 1000)
        End Get
    End Property

    ''' <summary>所属階(FloorKey の階、無ければ Nothing)</summary>
    Public ReadOnly Property MasterFloor() As Floor
        Get
            ' Returns Nothing when any link is missing or the computed floor key is not in the
            ' tubing system's Floors.
            If _ownerCollection Is Nothing OrElse _ownerCollection.TubingSystem Is Nothing OrElse _ownerCollection.TubingSystem.Floors Is Nothing OrElse
                Not _ownerCollection.TubingSystem.Floors.Contains(Me.FloorKey) Then Return Nothing
            Return _ownerCollection.TubingSystem.Floors.Item(Me.FloorKey)
        End Get
    End Property

    ''' <summary>
    ''' オプション品群を取得する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Options() As List(Of FixedIndoorUnit_Option)
        Get
            Return _options
        End Get
        Set(value As List(Of FixedIndoorUnit_Option))
            _options = value
        End Set
    End Property

    ''' <summary>
    ''' 中継管の系統に属する室を取得または設定する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Room() As Room
        Get
            '中継管と同様
            If Not _ownerCollection Is Nothing AndAlso _
                Not _ownerCollection.TubingSystem Is Nothing AndAlso _
                Not _room Is Nothing Then
                ' The getter revalidates the cached room against the tubing system. A room whose
                ' key is gone is dropped, and a different instance stored under the same key
                ' replaces the cached one, so reading Room can change _room.
                If Not _ownerCollection.TubingSystem.Rooms.Contains(_room.Key) Then
                    _room = Nothing
                Else
                    If Not _ownerCollection.TubingSystem.Rooms.Item(_room.Key) Is _room Then
                        _room = _ownerCollection.TubingSystem.Rooms.Item(_room.Key)
                    End If
                End If
            End If

            Return _room
        End Get
        Set(value As Room)
            ' Keeps RoomKey matched to the assigned room, writing 0 when the room is cleared.
            _room = value

            If _room IsNot Nothing Then
                RoomKey = _room.Key
            Else
                RoomKey = 0
            End If
        End Set
    End Property
    Public ReadOnly Property RoomName() As String
        Get
            ' Goes through the Room getter, so the name comes from the revalidated room. It gives
            ' an empty string when there is no room.
            If Room IsNot Nothing Then
                RoomName = Room.RoomName
            Else
                RoomName = String.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' 7.2 未追加
    ''' 部屋名称
    ''' コンテンツ：Rooms チェックマークを外す
    ''' デフォルト：チェックマークが付いている
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RoomNameText() As Comment
        Get
            Return _roomNameText
        End Get
        Set(ByVal value As Comment)
            _roomNameText = value
        End Set
    End Property

    ''' <summary>
    ''' 7.2 未追加
    ''' 部屋名称に紐づくテキストシェイプのKey
    ''' コンテンツ：Rooms
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RoomNameShapeKey() As Integer
        Get
            Return _roomNameShapeKey
        End Get
        Set(ByVal value As Integer)
            _roomNameShapeKey = value
        End Set
    End Property

    ''' <summary>
    ''' 7.2 未追加
    ''' 計算に使用するシャットオフバルブから710mm以下の距離に天井置き型室内機が設置されているか
    ''' コンテンツ：Outdoors
    ''' デフォルト：チェックマークが外れている
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RoomWithin710mofLD() As Boolean
        Get
            Return _roomWithin710mofLD
        End Get
        Set(ByVal value As Boolean)
            _roomWithin710mofLD = value
        End Set
    End Property

    ''' <summary>
    ''' 7.2 未追加
    ''' ユニオッカプレートの外周から、450mm以下には障害物がある（真空上が人が立てない）
    ''' コンテンツ：Rooms
    ''' デフォルト：日本の場合センサがONになっている、日本以外の場合OFFになっている
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RoomUnoccupied() As Boolean
        Get
            Return _roomUnoccupied
        End Get
        Set(ByVal value As Boolean)
            _roomUnoccupied = value
        End Set
    End Property

    ''' <summary>
    ''' リークディテクタオプション品群を取得または設定する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _leakDetectors As New List(Of FixedIndoorUnit_Option)
    ''' <summary>
    ''' The list object is exposed and replaceable as is, so callers adding to it change this
    ''' valve's state directly.
    ''' </summary>
    Public Property LeakDetectors() As List(Of FixedIndoorUnit_Option)
        Get
            Return _leakDetectors
        End Get
        Set(value As List(Of FixedIndoorUnit_Option))
            _leakDetectors = value
        End Set
    End Property

    ''' <summary>
    ''' リークディテクタオプションが含まれているか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasLeakDetector() As Boolean
        Get
            ' True when any entry is flagged IsLeakDetector. An empty list gives False, and the
            ' two properties below follow the same pattern with their own flags.
            Return Me._leakDetectors.Where(Function(ac As FixedIndoorUnit_Option) ac.IsLeakDetector).Any
        End Get
    End Property

    ''' <summary>
    ''' リークディテクタインターフェースオプションが含まれているか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasLeakDetectorInterface() As Boolean
        Get
            Return Me._leakDetectors.Where(Function(ac As FixedIndoorUnit_Option) ac.IsLeakDetectorInterface).Any
        End Get
    End Property

    ''' <summary>
    ''' リークディテクタインターフェースに付加されたバッテリキットが選択されているか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property HasLDIFBatteryKit() As Boolean
        Get
            Return Me._leakDetectors.Where(Function(ac As FixedIndoorUnit_Option) ac.IsBatteryKit).Any
        End Get
    End Property

#End Region

#Region "Constructor"
    ''' <summary>
    ''' インスタンスを生成する
    ''' </summary>
    ''' <param name="ownerCollection">所属するコレクション</param>
    ''' <remarks></remarks>
    Public Sub New(ownerCollection As ShutoffValves, key As Integer)
        MyBase.New(ownerCollection, key)
        ' A Japanese build region starts RoomUnoccupied as True, and every other region keeps the
        ' False initializer. Import and LoadXml later overwrite it.
        If GlobalModule.GetBuildRegionKey = GlobalModule.FirstRegionKeys.Japanese Then
            Me._roomUnoccupied = True
        End If

    End Sub
#End Region

#Region "Functions"
    ''' <summary>
    ''' 指定されたシャットオフバルブをインポートする
    ''' </summary>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Public Sub Import(item As ShutoffValve, Optional shapeImport As Boolean = True)
        ' Copies the base state first, then this valve's links, flags and lists from the given
        ' item.
        MyBase.Import(item)
        ' Assigned to the field, not through Master, so importing never triggers the default
        ' battery-kit or leak-detector selection.
        _master = item.Master   'クローン元の機種箇所を引き継ぐ

        'シャットオフバルブの場合、Master=是なので、まったく実態なし。とりあえず引き継いでおく
        _room = item.Room

        ' RoomKey follows the item's room, with 0 meaning no room.
        If Not item.Room Is Nothing Then
            RoomKey = item.Room.Key
        Else
            RoomKey = 0
        End If

        _roomWithin710mofLD = item.RoomWithin710mofLD
        _roomUnoccupied = item.RoomUnoccupied

        '機種マスタに存在するものだけを追加する
        _options.Clear()
        ' Options are rebuilt by key from the FixedDatas table, so the table's instances are
        ' stored and keys missing from the table are dropped. For example, source keys 5 and 9
        ' with only 5 in the table yield one option.
        For Each op In item.Options
            If FixedDatas.IndoorUnit_Options.Contains(op.Key) Then
                _options.Add(FixedDatas.IndoorUnit_Options.Item(op.Key))
            End If
        Next

        '機種マスタに存在するものだけを追加する
        _leakDetectors.Clear()
        ' Leak detectors are rebuilt the same way: entries are looked up by key in the table, and
        ' keys not found are skipped.
        For Each ld In item.LeakDetectors
            If FixedDatas.IndoorUnit_Options.Contains(ld.Key) Then
                _leakDetectors.Add(FixedDatas.IndoorUnit_Options.Item(ld.Key))
            End If
        Next

        If shapeImport Then


            ' A new image shape is created on this tubing system's page, at the source's pin,
            ' image and layer. This happens only when this valve has no shape yet and a
            ' TubingSystem exists. Any shape present is then brought in line with the source
            ' through Import and redrawn with Refresh.
            If _shape Is Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing Then
                _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage( _
                    item.Shape.Pin, _
                    item.Shape.Image, item.Shape.LayerKey)
            End If
            If _shape IsNot Nothing Then
                _shape.Import(item.Shape)
                _shape.Refresh()
            End If
        End If

        'Shape.Tagを参照してL/Dを示す為、必須処理
        If _shape IsNot Nothing Then
            ' This runs even when shapeImport is False, so an existing shape still points back to
            ' this valve.
            _shape.Tag = Me
        End If

    End Sub

    ''' <summary>
    ''' XMLからロードする
    ''' </summary>
    ''' <param name="parent">親要素</param>
    ''' <remarks></remarks>
    Public Overrides Sub LoadXml(parent As System.Xml.XmlElement)
        ' Base state is loaded first, then the master, room, flags, options, leak detectors and
        ' shape, in that order.
        MyBase.LoadXml(parent)

        Dim str As String = XmlTools.GetValue(parent, "OwnerTubeKey")
        Dim k As Integer = 0
        str = ""
        k = 0
        str = XmlTools.GetValue(parent, "MasterKey")
        ' The master is set only when MasterKey parses as an integer and exists in
        ' FixedDatas.ShutoffValves; otherwise the previous value stays. It is assigned to the
        ' field, so no default options are added on load.
        If Not String.IsNullOrEmpty(str) AndAlso Integer.TryParse(str, k) AndAlso FixedDatas.ShutoffValves.Contains(k) Then
            _master = FixedDatas.ShutoffValves.Item(k)
        End If

        'RoomKey の読み出し
        RoomKey = XmlTools.GetAttributeValue(parent, "RoomKey", 0)
        ' The room is resolved only when RoomKey is positive and present in the tubing system's
        ' Rooms. Otherwise _room keeps whatever it held before.
        If RoomKey > 0 AndAlso Not _ownerCollection Is Nothing AndAlso Not _ownerCollection.Document Is Nothing AndAlso Me._ownerCollection.TubingSystem.Rooms.Contains(RoomKey) Then
            'RoomKeyが有効であればRoomとして読み込む
            _room = Me._ownerCollection.TubingSystem.Rooms.Item(RoomKey)
        End If
        '名称をSDO上に残すように変更のため、室名表示シェイプ情報も読み込みいたします
        If _room Is Nothing Then
        Else
            ' The room-name shape key is read only when a room was resolved.
            _roomNameShapeKey = XmlTools.GetAttributeValue(parent, "RoomShapeKey", 0)
        End If

        ' Each flag is True only when its stored value is "1", which matches the "1"/"0" that
        ' AppendXml writes.
        _roomWithin710mofLD = XmlTools.GetAttributeValue(parent, "RoomWithin710mofLD", 0) = "1"
        _roomUnoccupied = XmlTools.GetAttributeValue(parent, "RoomUnoccupied", 0) = "1"

        ' Only Options1 to Options3 are read, so with the one-based numbering that AppendXml uses,
        ' a fourth or later option is written but not read back. Keys that fail to parse or are
        ' missing from the table are skipped.
        For k = 1 To 3
            Dim attrName As String = "Options" & k.ToString
            str = XmlTools.GetValue(parent, attrName)
            Dim op As Integer = 0
            If Integer.TryParse(str, op) AndAlso FixedDatas.IndoorUnit_Options.Contains(op) Then
                _options.Add(FixedDatas.IndoorUnit_Options.Item(op))
            End If
        Next
        _leakDetectors.Clear()
        ' Each child element's Key is looked up in the option table, and unknown keys are skipped.
        ' A missing LeakDetectors element leaves the list empty.
        Dim eLDsi As XmlElement = parent("LeakDetectors")
        If Not eLDsi Is Nothing Then
            For Each eLD As XmlElement In eLDsi.ChildNodes
                Dim key As Int32 = ConvertValue.ToInt(XmlTools.GetValue(eLD, "Key"))
                If FixedDatas.IndoorUnit_Options.Contains(key) Then
                    Me._leakDetectors.Add(FixedDatas.IndoorUnit_Options.Item(key))
                End If
            Next
        End If
        ' The shape is always rebuilt from the Shape element on this tubing system's page. The
        ' image, the 12 by 12 size and the Tag are then set here regardless of what was stored.
        _shape = Nothing
        If Not parent.Item("Shape") Is Nothing Then
            _shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing), SdoImageShape)
            '画像
            _shape.Image = _ownerCollection.Document.ImageManager.GetImage("shutoffvalve")
            '寸法
            _shape.Width = 12
            _shape.Height = 12
            _shape.Tag = Me
            '接続点(接続点があればロードされている⇒ない場合、旧データ⇒生成する)
            If _shape.FunctionPoints.Count = 0 Then
                ' Adds one connect point at the pin when the loaded shape has none, so every
                ' loaded valve shape has at least one connect point.
                _shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, _shape.Pin.X, _shape.Pin.Y, 0, False, False, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' XMLに追加する
    ''' </summary>
    ''' <param name="parent">親要素</param>
    ''' <remarks></remarks>
    Public Overrides Sub AppendXml(parent As System.Xml.XmlElement)
        ' Writes the base state, then child values that LoadXml reads back by the same names.
        MyBase.AppendXml(parent)

        If Not _master Is Nothing Then
            XmlTools.AppendValue(parent, "MasterKey", _master.Key.ToString)
        End If

        ' Goes through the Room getter, so a room that is no longer in the tubing system is
        ' dropped, or swapped for the current instance, before its key is written.
        If Not Me.Room Is Nothing Then
            XmlTools.AppendValue(parent, "RoomKey", Me.Room.Key.ToString)
        End If

        ' The key written comes from RoomNameText's own Key, not from the RoomNameShapeKey field.
        If Not RoomNameText Is Nothing Then
            XmlTools.AppendValue(parent, "RoomShapeKey", RoomNameText.Key.ToString)
        End If

        XmlTools.AppendValue(parent, "RoomWithin710mofLD", If(RoomWithin710mofLD, "1", "0"))
        XmlTools.AppendValue(parent, "RoomUnoccupied", If(RoomUnoccupied, "1", "0"))

        Dim i As Integer = 0
        ' Options are numbered from 1 in list order, producing Options1, Options2 and so on.
        For Each op In _options
            i += 1
            XmlTools.AppendValue(parent, "Options" & i.ToString, op.Key.ToString)
        Next
        ' The LeakDetectors element is written even when the list is empty. It holds one Item
        ' element per option, each with a Key.
        Dim eLDsi As XmlElement = XmlTools.AppendElement(parent, "LeakDetectors")
        For Each ldi As FixedIndoorUnit_Option In _leakDetectors
            Dim eLDi As XmlElement = XmlTools.AppendElement(eLDsi, "Item")
            XmlTools.AppendValue(eLDi, "Key", ldi.Key.ToString)
        Next

        ' No Shape element is written when there is no shape, and LoadXml then leaves the shape as
        ' Nothing.
        If Not _shape Is Nothing Then
            Dim e As XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(e)
        End If

    End Sub
#End Region

End Class

''' <summary>
''' シャットオフバルブコレクションクラス
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class ShutoffValves
    Inherits SpgDocumentCountKeyCollectionBase(Of ShutoffValves, ShutoffValve)

#Region "Constructors"
    ''' <summary>
    ''' インスタンスを生成する
    ''' </summary>
    ''' <param name="document">所属する伝熱管図書</param>
    ''' <remarks></remarks>
    Public Sub New(document As Document, ts As TubingSystem)
        ' Marks the collection as holding shutoff valves and keeps the tubing system that the
        ' items reach for rooms, floors and the drawing page.
        MyBase.New(document)
        _objectType = ObjectTypeKeys.シャットオフバルブ
        ' The field is NonSerialized, so serialization does not restore it and TubingSystem is
        ' Nothing after deserialization.
        _ts = ts
    End Sub
#End Region

#Region "Fields"
    ''' <summary>
    ''' 伝熱管系統
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized()> _
    Private _ts As TubingSystem = Nothing

#End Region

#Region "Properties"
    ''' <summary>
    ''' 所属する伝熱管系統を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property

#End Region

#Region "Functions"

    ''' <summary>
    ''' アイテムを生成して返す
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function CreateItem(key As Integer) As Object
        ' The base collection calls this factory, which ties each new valve to this collection and
        ' the given key.
        Return New ShutoffValve(Me, key)
    End Function

    ''' <summary>
    ''' 所有するアイテムを破棄する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DisposeItems()
        ' Runs only while the collection is not yet disposed. Each item's shape reference is
        ' cleared before the item's own Dispose is called.
        If Not disposed Then
            For Each item As ShutoffValve In items
                item.Shape = Nothing
                item.Dispose()
            Next
        End If
    End Sub
#End Region


End Class
