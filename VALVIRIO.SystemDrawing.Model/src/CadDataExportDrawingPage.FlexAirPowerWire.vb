' Lays out the power wiring of a FlexAir stand on a CAD export page, and holds helper data types
' for the page's drawing code. DrawFlexAirStandPowerWire first looks up the unit's DrawDetailData
' in _drawDetailData and refreshes the CAD pins of the tubing system's power wires from
' _sysShapeDic. It then asks that detail data for the wire pin list and direction. From these it
' builds a trunk-and-branch layout of polylines, pull boxes and slanted marks, running from the
' wire start to each unit pin. PipeConnectData derives pipe routing flags from an indoor unit,
' DrawTargetData holds on/off switches per drawing type, and DrawDetailData holds one indoor
' unit's wires and pins and derives a control wire direction from a pin list.
Imports VALVIRIO.Common
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Partial Public Class CadDataExportDrawingPage

#Region "《フレックスエア延長部分追加》"

#Region "電源配線の追加"
    ''' <summary>
    ''' unitShapeList must hold at least one shape, because its first item is read without a check.
    ''' The method returns without drawing when the unit has no detail data or the detail data
    ''' yields no power wires.
    ''' </summary>
    Private Sub DrawFlexAirStandPowerWire(ByRef newPage As SdoPage, ByVal ts As TubingSystem, ByVal iuFA As IndoorUnit, _
                                          ByVal iuFAPin As SdoPoint, ByVal unitShapeList As List(Of SdoShape))
        Dim drawDetailData As DrawDetailData = Nothing

        If (_drawDetailData.ContainsKey(iuFA)) Then
            drawDetailData = _drawDetailData(iuFA)
        End If

        If (drawDetailData Is Nothing) Then
            Return
        End If

        ' Each wire's CadPin1 and CadPin2 come from the first two vertexes of its registered shape
        ' when one exists, and otherwise from its model pins Pin1 and Pin2.
        For Each wire As PowerWire In ts.PowerWires
            If (_sysShapeDic.ContainsKey(wire)) Then
                Dim shape As SdoShape = _sysShapeDic(wire)
                wire.CadPin1 = shape.Vertexes.Item(0)
                wire.CadPin2 = shape.Vertexes.Item(1)
            Else
                wire.CadPin1 = wire.Pin1
                wire.CadPin2 = wire.Pin2
            End If
        Next

        Dim iuFAShape As SdoShape = iuFA.Shape
        Dim iuFAPinShape As SdoShape = Nothing
        If _sysShapeDic.ContainsKey(iuFA) Then
            iuFAPinShape = _sysShapeDic(iuFA)
        End If

        Dim wirePinList As New List(Of SdoPoint)
        Dim powerWireList As New List(Of PowerWire)
        Dim wireDir As WireDirection
        ' The detail data fills wirePinList and powerWireList in place, and the returned direction
        ' is used below only to decide whether the unit pins get sorted. Item(1) of wirePinList
        ' becomes the trunk start, so the list needs at least two points.
        wireDir = drawDetailData.GetDrawFlexAirDetailPowerWirePinList(iuFAPin, wirePinList, powerWireList)

        If wirePinList Is Nothing OrElse powerWireList.Count <= 0 Then
            Return
        End If

        '['---------------------------------------------------------------------------
        ' 各ユニットの電源ポイントリスト取得.
        Dim unitPinList As New List(Of SdoPoint)
        For Each unitShape As SdoShape In unitShapeList
            unitPinList.Add(unitShape.Pin)
        Next

        ' A two-point line ends at the first unit pin and starts 100 units to its left. After
        ' ProcessPointList has handled it against the first unit shape, the X of its second point
        ' becomes the column where every branch line ends. This X is taken from list order, before
        ' any sorting.
        Dim expandPoints As New SdoPointCollection
        expandPoints.Add(New SdoPoint(unitPinList.Item(0).X - 100, unitPinList.Item(0).Y))
        expandPoints.Add(unitPinList.Item(0))
        ProcessPointList(Nothing, unitShapeList.First, expandPoints)
        Dim expandPowerPointX As Double = expandPoints.Item(1).X


        '['---------------------------------------------------------------------------
        ' 電源配線の拡張線のポイントリストを生成.
        Dim expandPowerLineList As New List(Of List(Of SdoPoint))
        Dim expandCenterPinList As New List(Of SdoPoint)
        Dim expandCenterPointList As New List(Of SdoPoint)
        Dim expandCenterPointX As Double = 0
        Dim expandSubCenterPinsList As New List(Of SdoPoint)
        Dim expandOutlinePoint As SdoPoint
        Dim expandOutlinePointX As Double
        Dim powerWireShapeList As List(Of SdoShape)

        Dim wirePin As SdoPoint

        ' For a downward wire the unit pins are put in the default order of SdoPoint, which fixes
        ' the order in which trunk segments and pull boxes are chained.
        If (wireDir = WireDirection.Down) Then
            unitPinList.Sort()
        End If
        ' '一番目の電源配線座標(拡張中心座標リストの中継点)追加.
        expandCenterPointList.Add(wirePinList.Item(1))
        expandOutlinePoint = expandCenterPointList.Item(0)
        expandOutlinePointX = expandOutlinePoint.X + 50
        expandCenterPointList.Add(New SdoPoint(expandOutlinePointX, wirePinList.Item(1).Y))

        '電源配線シェープ生成中継点座標追加.
        expandSubCenterPinsList.Add(wirePinList.Item(1))
        ' Midway between the trunk column and the branch end column, where the marks on each
        ' branch are drawn; with X values of 50 and 200 it is 125.
        expandCenterPointX = (expandOutlinePointX + expandPowerPointX) / 2
        ' Each unit closes the current trunk list at (trunk X, unit Y) and adds a horizontal
        ' branch from there to (end X, unit Y). Unless it is the last unit, it also opens the next
        ' trunk list at the same point and records that point as a pull box position. With start
        ' (0,0), trunk X 50, end X 200 and units at Y 10, 30 and 50, the trunks are
        ' [(0,0),(50,0),(50,10)], [(50,10),(50,30)] and [(50,30),(50,50)]. The branches end at
        ' (200,10), (200,30) and (200,50), and the pull boxes sit at (50,10) and (50,30).
        For Each wPin As SdoPoint In unitPinList
            ' '中継点座標生成.
            wirePin = New SdoPoint(expandOutlinePointX, wPin.Y)
            ' '電源配線拡張中継座標追加.
            expandCenterPointList.Add(wirePin)
            ' '電源配線拡張座標リスト追加.
            expandPowerLineList.Add(expandCenterPointList)
            ' '中心座標グリッドポイント追加.
            expandSubCenterPinsList.Add(wirePin)
            ' '中継点からユニットへの電源配線座標リスト生成.
            expandCenterPointList = New List(Of SdoPoint)
            expandCenterPointList.Add(wirePin)
            expandCenterPointList.Add(New SdoPoint(expandPowerPointX, wPin.Y))
            expandPowerLineList.Add(expandCenterPointList)
            ' 最後のユニットなら終了.
            If (unitPinList.Last.Equals(wPin)) Then
                Exit For
            End If

            '分岐電源ボックス位置登録.
            expandCenterPinList.Add(wirePin)
            ' '次の電源配線座標リスト生成.
            expandCenterPointList = New List(Of SdoPoint)
            expandCenterPointList.Add(wirePin)
        Next

        ' '分岐電源ボックスの生成.
        powerWireShapeList = New List(Of SdoShape)
        ' Pull boxes go on the power source layer, one at each trunk joint; none is placed at the
        ' last unit's row.
        For Each Pin As SdoPoint In expandCenterPinList
            Dim pulBoxShape As SdoShape = AddPulBox(newPage, Pin, PowerSourceLayerName)
            powerWireShapeList.Add(pulBoxShape)
        Next

        ' '分岐電源配線シェープ生成.
        For Each pointList As List(Of SdoPoint) In expandPowerLineList
            Dim firstShape As SdoShape = Nothing
            Dim firstPin As SdoPoint
            For Each shape As SdoShape In powerWireShapeList
                firstPin = shape.Pin
                If (firstPin.Identical(pointList.Item(0))) Then
                    firstShape = shape
                    Exit For
                End If
            Next

            Dim endShape As SdoShape = Nothing
            For Each shape As SdoShape In powerWireShapeList
                firstPin = shape.Pin
                If (firstPin.Identical(pointList.Item(1))) Then
                    endShape = shape
                    Exit For
                End If
            Next

            ' '分岐電源配線シェープ生成.
            DrawPowerWire(newPage, firstShape, endShape, pointList)

        Next

        ' '分岐電源配線生成処理終わり.
        ']---------------------------------------------------------------------------

        For i As Integer = 1 To expandSubCenterPinsList.Count - 1

            '-----------------------------------------------------------------------------------------------------------
            For j As Integer = 0 To 1
                ' Two parallel strokes, 4 wide, 8 tall and 3 apart, cross each branch at
                ' expandCenterPointX without connected shapes. For X 125 and Y 10 they run from
                ' (123,6) to (127,14) and from (126,6) to (130,14).
                Dim tmpPinList As New List(Of SdoPoint)
                Dim tmppin1 As New SdoPoint(expandCenterPointX - 2 + (j * 3), expandSubCenterPinsList.Item(i).Y - 4)
                Dim tmppin2 As New SdoPoint(expandCenterPointX + 2 + (j * 3), expandSubCenterPinsList.Item(i).Y + 4)
                tmpPinList.Add(tmppin1)
                tmpPinList.Add(tmppin2)
                DrawPowerWire(newPage, Nothing, Nothing, tmpPinList)
            Next
            '-----------------------------------------------------------------------------------------------------------

            '-----------------------------------------------------------------------------------------------------------
            If (i >= 2) AndAlso (i < expandSubCenterPinsList.Count - 1) Then
                For j As Integer = 0 To 1
                    Dim tmpPinList As New List(Of SdoPoint)
                    Dim centerY As Double = (expandSubCenterPinsList.Item(i).Y + expandSubCenterPinsList.Item(i - 1).Y) / 2
                    Dim tmppin1 As New SdoPoint(expandSubCenterPinsList.Item(i).X - 4, centerY + 2 + (j * 3))
                    Dim tmppin2 As New SdoPoint(expandSubCenterPinsList.Item(i).X + 4, centerY - 2 + (j * 3))
                    tmpPinList.Add(tmppin1)
                    tmpPinList.Add(tmppin2)
                    DrawPowerWire(newPage, Nothing, Nothing, tmpPinList)
                Next
            End If
            '-----------------------------------------------------------------------------------------------------------
        Next

    End Sub
#End Region

#End Region
    '#Region "   用途別分類内部情報"
    Public Class PipeConnectData

        Private _baseIndoorUnit As IndoorUnit
        ''' <summary>繋がる基準INDOOR_UNIT.</summary>
        Public Property baseIndoorUnit() As IndoorUnit
            Get
                Return _baseIndoorUnit
            End Get
            Set(ByVal value As IndoorUnit)
                _baseIndoorUnit = value
            End Set
        End Property

        Private _outIUPipeDir As PipeDirection
        ''' <summary>IndoorUnit出力向き.</summary>
        Public Property outIUPipeDir() As PipeDirection
            Get
                Return _outIUPipeDir
            End Get
            Set(ByVal value As PipeDirection)
                _outIUPipeDir = value
            End Set
        End Property

        Private _upDownPipeDir As PipeDirection
        ''' <summary>INDOOR_UNIT上下向き.</summary>
        Public Property upDownPipeDir() As PipeDirection
            Get
                Return _upDownPipeDir
            End Get
            Set(ByVal value As PipeDirection)
                _upDownPipeDir = value
            End Set
        End Property

        Private _sideAroundPipe As Boolean
        ''' <summary>パイプを左右から回す.</summary>
        Public Property sideAroundPipe() As Boolean
            Get
                Return _sideAroundPipe
            End Get
            Set(ByVal value As Boolean)
                _sideAroundPipe = value
            End Set
        End Property

        Private _sideInLeft As Boolean
        ''' <summary>パイプを左に入れる.</summary>
        Public Property sideInLeft() As Boolean
            Get
                Return _sideInLeft
            End Get
            Set(ByVal value As Boolean)
                _sideInLeft = value
            End Set
        End Property

        ''' <summary>
        ''' When iu is Nothing, both directions stay Disconnected and both flags stay False.
        ''' Otherwise the out direction comes from GetIndoorUnitOutPipeDir and is copied into the
        ''' up-down direction before the checks below.
        ''' </summary>
        Public Sub New(ByVal iu As IndoorUnit)
            Me.baseIndoorUnit = Nothing
            Me.outIUPipeDir = PipeDirection.Disconnected
            Me.upDownPipeDir = PipeDirection.Disconnected
            Me.sideAroundPipe = False
            Me.sideInLeft = False

            If Not iu Is Nothing Then
                ' IndoorUnit出力向き取得.
                Me.baseIndoorUnit = iu
                Me.outIUPipeDir = CadDataExportDrawingPage.GetIndoorUnitOutPipeDir(iu)

                ' INDOOR_UNIT上下向き.
                Me.upDownPipeDir = outIUPipeDir

                ' パイプの回し方.
                Me.sideAroundPipe = False
                Me.sideInLeft = False


                ' パイプの入り方.
                If (Me.outIUPipeDir <> PipeDirection.Up _
                            AndAlso Me.outIUPipeDir <> PipeDirection.Down) Then

                    ' パイプを左右から回す.
                    Me.sideAroundPipe = True
                    Me.sideInLeft = (Me.outIUPipeDir = PipeDirection.Left)

                    ' INDOOR_UNIT上下向きは上向き.
                    Me.upDownPipeDir = PipeDirection.Up
                Else

                    ' INDOOR_UNITの出力向きは上下の場合.
                    Me.sideInLeft = True

                End If
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Only Type is set, through the constructor. Key, ObjectType, InItems and OutItems are never
    ''' assigned in this class, so through ISystemObject it reports key 0, ObjectTypeKeys.None and
    ''' Nothing for both lists.
    ''' </summary>
    Public Class GeneralRegistTypeData
        Implements ISystemObject

        ''' <summary>
        ''' Members take consecutive values from 0 in declaration order, so inserting one shifts the
        ''' value of every member after it.
        ''' </summary>
        Enum Types
            指定無し = 0
            室外機
            室内機
            冷媒配管
            操作配線
            電源配線
            分岐管
            ヘッダー
            リモコン
            AB線
            U1U2線
            U3U4線
            U5U6線
            装飾線
            ワイヤレス電波線
            グループライン
            漏電ブレーカー
            プルボックス
            名称
            能力
            端子説明
            その他
            付属部品アイコン
        End Enum

        Private _Type As Types = Types.指定無し
        Public Property Type() As Types
            Get
                Return _Type
            End Get
            Set(ByVal value As Types)
                _Type = value
            End Set
        End Property

        Private _key As Integer = 0

        Public ReadOnly Property Key() As Integer Implements ISystemObject.Key
            Get
                Return _key
            End Get
        End Property

        Private _objectType As ObjectTypeKeys = ObjectTypeKeys.None

        Public ReadOnly Property ObjectType() As ObjectTypeKeys Implements ISystemObject.ObjectType
            Get
                Return _objectType
            End Get
        End Property

        Private _inItems As ArrayList = Nothing
        Public ReadOnly Property InItems() As ArrayList Implements ISystemObject.InItems
            Get
                Return _inItems
            End Get
        End Property

        Private _outItems As ArrayList = Nothing
        Public ReadOnly Property OutItems() As ArrayList Implements ISystemObject.OutItems
            Get
                Return _outItems
            End Get
        End Property

        Public Sub New(ByVal registType As Types)
            Me.Type = registType
        End Sub

    End Class

    ' 描画要素設定情報
    Public Class DrawTargetData

        ' 室外機描画有
        Public Property DrawOutdoorUnit() As Boolean = True
        ' 室内機描画有
        Public Property DrawIndoorUnit() As Boolean = True
        ' ベンチレーター描画有
        Public Property DrawVentilator() As Boolean = True
        ' ライザー描画有
        Public Property DrawRiser() As Boolean = True
        ' ブランチ描画有
        Public Property DrawBranch() As Boolean = True
        ' ヘッダー描画有
        Public Property DrawHeader() As Boolean = True
        ' フローセレクター描画有
        Public Property DrawFlowSelector() As Boolean = True
        ' パイプ描画有
        Public Property DrawPipe() As Boolean = True
        ' 操作配線描画有
        Public Property DrawControlWire() As Boolean = True
        ' 電源配線描画有
        Public Property DrawPowerWire() As Boolean = True
        ' PMVKIT描画有
        Public Property DrawPMVKit() As Boolean = True
        ' コメント描画有
        Public Property DrawComment() As Boolean = True
        ' DxKit詳細描画有
        Public Property DrawDxKitDetail() As Boolean = True
        ' FlexAir詳細描画有
        Public Property DrawFlexAirDetail() As Boolean = True
        '元止弁描画有
        Public Property DrawShutoffValve() As Boolean = True
        ' 付属部品アイコン描画有
        Public Property DrawAccessoryIcon() As Boolean = True
        ' BTKitアイコン描画有
        Public Property DrawBTKitIcon() As Boolean = True
        '【リモコン配線追加】
        ' リモコン配線描画有
        Public Property DrawRemoteController() As Boolean = True
        ' グループ管理線描画有
        Public Property DrawGroupLine() As Boolean = True
        '【リモコン配線追加】ここまで.

        ' コンストラクタ
        Public Sub New()
            ' プロパティ初期化
            Me.Initialize()
        End Sub

        ' 初期化処理
        Public Sub Initialize()
            ' Initialize sets each switch True except DrawAccessoryIcon and DrawBTKitIcon, which
            ' keep their current values; on a fresh instance those two are already True from their
            ' initializers.
            DrawOutdoorUnit = True
            DrawIndoorUnit = True
            DrawVentilator = True
            DrawRiser = True
            DrawBranch = True
            DrawHeader = True
            DrawFlowSelector = True
            DrawPipe = True
            DrawControlWire = True
            DrawPowerWire = True
            DrawPMVKit = True
            DrawComment = True
            DrawDxKitDetail = True
            DrawFlexAirDetail = True
            DrawShutoffValve = True
            DrawRemoteController = True
            DrawGroupLine = True
        End Sub

        ' クリア処理
        Public Sub Clear()
            ' Clear also leaves DrawAccessoryIcon and DrawBTKitIcon unchanged, so both can still
            ' be True after it.
            Me.DrawOutdoorUnit = False
            Me.DrawIndoorUnit = False
            Me.DrawVentilator = False
            Me.DrawRiser = False
            Me.DrawBranch = False
            Me.DrawHeader = False
            Me.DrawFlowSelector = False
            Me.DrawPipe = False
            Me.DrawControlWire = False
            Me.DrawPowerWire = False
            Me.DrawPMVKit = False
            Me.DrawComment = False
            Me.DrawDxKitDetail = False
            Me.DrawFlexAirDetail = False
            Me.DrawShutoffValve = False
            '【リモコン配線追加】
            Me.DrawRemoteController = False
            Me.DrawGroupLine = False
            '【リモコン配線追加】ここまで.
        End Sub

        ' 配管図設定
        Public Sub SetPiping(ByVal enableDKDetail As Boolean, ByVal enableFADetail As Boolean)
            ' The piping preset turns off control wiring, power wiring, remote controllers and
            ' group lines. The two arguments set only the DxKit and FlexAir detail switches.
            Me.DrawOutdoorUnit = True
            Me.DrawIndoorUnit = True
            Me.DrawVentilator = True
            Me.DrawRiser = True
            Me.DrawBranch = True
            Me.DrawHeader = True
            Me.DrawFlowSelector = True
            Me.DrawPipe = True
            Me.DrawControlWire = False
            Me.DrawPowerWire = False
            Me.DrawPMVKit = True
            Me.DrawComment = True
            Me.DrawShutoffValve = True

            Me.DrawAccessoryIcon = True
            Me.DrawBTKitIcon = True

            ' DXKit/FlexAir展開
            Me.DrawDxKitDetail = enableDKDetail
            Me.DrawFlexAirDetail = enableFADetail
            '【リモコン配線追加】
            ' リモコン配線展開なし
            Me.DrawRemoteController = False
            Me.DrawGroupLine = False
            '【リモコン配線追加】ここまで.
        End Sub

        ' 制御配線図設定
        Public Sub SetControlWire(ByVal enableDKDetail As Boolean, ByVal enableFADetail As Boolean)
            ' Compared with piping, this hides branches, headers, pipes and accessory icons, and
            ' shows control wires, remote controllers and group lines.
            Me.DrawOutdoorUnit = True
            Me.DrawIndoorUnit = True
            Me.DrawVentilator = True
            Me.DrawRiser = True
            Me.DrawBranch = False
            Me.DrawHeader = False
            Me.DrawFlowSelector = True
            Me.DrawPipe = False
            Me.DrawControlWire = True
            Me.DrawPowerWire = False
            Me.DrawPMVKit = True
            Me.DrawComment = True
            Me.DrawShutoffValve = True

            Me.DrawAccessoryIcon = False
            Me.DrawBTKitIcon = True

            ' DxKit/FlexAir詳細は常に展開しない
            Me.DrawDxKitDetail = False
            Me.DrawFlexAirDetail = False
            ' 制御配線図はRC描画
            Me.DrawRemoteController = True
            Me.DrawGroupLine = True
        End Sub

        ' 電源配線図設定
        Public Sub SetPowerWire(ByVal enableDKDetail As Boolean, ByVal enableFADetail As Boolean)
            ' This shows power wires instead, and also hides PMV kits, accessory icons and BTKit
            ' icons. Each of the three presets sets every switch, so the result does not depend on
            ' earlier calls.
            Me.DrawOutdoorUnit = True
            Me.DrawIndoorUnit = True
            Me.DrawVentilator = True
            Me.DrawRiser = True
            Me.DrawBranch = False
            Me.DrawHeader = False
            Me.DrawFlowSelector = True
            Me.DrawPipe = False
            Me.DrawControlWire = False
            Me.DrawPowerWire = True
            Me.DrawPMVKit = False
            Me.DrawComment = True
            Me.DrawShutoffValve = True

            Me.DrawAccessoryIcon = False
            Me.DrawBTKitIcon = False

            ' DxKit/FlexAir詳細は常に展開しない
            Me.DrawDxKitDetail = False
            Me.DrawFlexAirDetail = False

            ' RC詳細描画なし
            Me.DrawRemoteController = False
            Me.DrawGroupLine = False
        End Sub

    End Class

    Partial Public Class DrawDetailData

        Private _ControlWireList As List(Of ControlWire)
        '<summary>室内機所属の制御配線リスト.</summary>
        Public Property ControlWireList() As List(Of ControlWire)
            Get
                Return _ControlWireList
            End Get
            Set(ByVal value As List(Of ControlWire))
                _ControlWireList = value
            End Set
        End Property

        Private _PowerWireList As List(Of PowerWire)
        '<summary>室内機所属の電源配線リスト.</summary>
        Public Property PowerWireList() As List(Of PowerWire)
            Get
                Return _PowerWireList
            End Get
            Set(ByVal value As List(Of PowerWire))
                _PowerWireList = value
            End Set
        End Property

        Private _TargetIndoorUnit As IndoorUnit
        '<summary>対象室内機.</summary>
        Public Property TargetIndoorUnit() As IndoorUnit
            Get
                Return _TargetIndoorUnit
            End Get
            Set(ByVal value As IndoorUnit)
                _TargetIndoorUnit = value
            End Set
        End Property

        Private _CenterPin As SdoPoint
        '<summary>中継点.</summary>
        Public Property CenterPin() As SdoPoint
            Get
                Return _CenterPin
            End Get
            Set(ByVal value As SdoPoint)
                _CenterPin = value
            End Set
        End Property

        Private _AfterPin As SdoPoint
        '<summary>接続先中継点.</summary>
        Public Property AfterPin() As SdoPoint
            Get
                Return _AfterPin
            End Get
            Set(ByVal value As SdoPoint)
                _AfterPin = value
            End Set
        End Property

        ''' <summary>
        ''' Starts with empty wire lists and both pins at (0,0), so callers can add wires at once.
        ''' </summary>
        Public Sub New()
            Me.ControlWireList = New List(Of ControlWire)
            Me.PowerWireList = New List(Of PowerWire)
            Me.TargetIndoorUnit = Nothing
            Me.CenterPin = New SdoPoint(0, 0)
            Me.AfterPin = New SdoPoint(0, 0)
        End Sub

        ''' <summary>
        ''' Empties the existing list instances in place, so any other holder of the same lists sees
        ''' them emptied. It throws if either list property was set to Nothing.
        ''' </summary>
        Public Sub Clear()
            Me.ControlWireList.Clear()
            Me.PowerWireList.Clear()
            Me.TargetIndoorUnit = Nothing
            Me.CenterPin = New SdoPoint(0, 0)
            Me.AfterPin = New SdoPoint(0, 0)
        End Sub

        ''' <summary>
        ''' Fills pinList in place, so the caller must pass a list, and fills wireList when one is
        ''' given; when it is omitted, a local list is used and only the direction comes back.
        ''' Returns Disconnected when there are no control wires or GetHighPositionControlWire
        ''' returns Nothing.
        ''' </summary>
        Public Function GetDrawFlexAirDetailControlWirePinList(ByVal iuShapePin As SdoPoint, ByVal pinList As List(Of SdoPoint), Optional ByVal wireList As List(Of ControlWire) = Nothing) As WireDirection

            '制御配線のポイントを取得.
            If (Me.ControlWireList Is Nothing OrElse Me.ControlWireList.Count <= 0) Then
                Return WireDirection.Disconnected
            End If

            Dim renketuWire As ControlWire = Me.GetHighPositionControlWire()
            If (renketuWire Is Nothing) Then
                Return WireDirection.Disconnected
            End If

            Dim pairWire As ControlWire = Me.GetPairControlWire(renketuWire)
            If (wireList Is Nothing) Then
                wireList = New List(Of ControlWire)
            End If
            Me.GetDrawFlexAirDetailControlWirePinList(iuShapePin, renketuWire, pairWire, pinList, wireList)

            Dim connectDir As WireDirection = WireDirection.Disconnected

            ' With one wire, points 1 and 2 decide the direction. Same X gives Up when Y grows and
            ' Down when it shrinks, same Y gives Right or Left by X, and a slanted segment is
            ' judged by Y. For example, (10,5) to (10,20) is Up, and equal points give
            ' Disconnected. At least three points are needed.
            If (wireList.Count = 1) Then
                If (pinList.Item(1).X = pinList.Item(2).X) Then
                    If (pinList.Item(1).Y < pinList.Item(2).Y) Then
                        connectDir = WireDirection.Up
                    ElseIf (pinList.Item(1).Y > pinList.Item(2).Y) Then
                        connectDir = WireDirection.Down
                    End If
                ElseIf (pinList.Item(1).Y = pinList.Item(2).Y) Then
                    If (pinList.Item(1).X < pinList.Item(2).X) Then
                        connectDir = WireDirection.Right
                    ElseIf (pinList.Item(1).X > pinList.Item(2).X) Then
                        connectDir = WireDirection.Left
                    End If
                Else
                    If (pinList.Item(1).Y < pinList.Item(2).Y) Then
                        connectDir = WireDirection.Up
                    ElseIf (pinList.Item(1).Y > pinList.Item(2).Y) Then
                        connectDir = WireDirection.Down
                    End If
                End If
            ElseIf (wireList.Count = 2) Then
                If (pinList.Item(2).Y = pinList.Item(3).Y) Then
                    If (pinList.Item(1).Y < pinList.Item(2).Y) Then
                        connectDir = WireDirection.Up
                    ElseIf (pinList.Item(1).Y > pinList.Item(2).Y) Then
                        connectDir = WireDirection.Down
                    End If
                ElseIf (pinList.Item(2).X = pinList.Item(3).X) Then
                    If (pinList.Item(1).X < pinList.Item(2).X) Then
                        connectDir = WireDirection.Right
                    ElseIf (pinList.Item(1).X > pinList.Item(2).X) Then
                        connectDir = WireDirection.Left
                    End If
                Else
                    If (pinList.Item(1).Y < pinList.Item(2).Y) Then
                        connectDir = WireDirection.Up
                    ElseIf (pinList.Item(1).Y > pinList.Item(2).Y) Then
                        connectDir = WireDirection.Down
                    End If
                End If
            End If

            Return connectDir
        End Function

    End Class
    '#End Region

End Class
