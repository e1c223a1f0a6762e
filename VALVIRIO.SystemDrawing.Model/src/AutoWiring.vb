' Generates a control-wiring drawing for one tubing system on its drawing page. The constructor
' derives the control-line labels from the system's control-line state. Create then clears the old
' wiring objects and the shapes on the main and decoration layers. Unless the system is named
' Ventilators or ERV, it collects routing shapes, turns them into polylines and draws them in a
' colour chosen by system type. It always finishes by drawing the wiring decoration, and the layer
' fields it rewrites for a floor are shared with the drawing helpers.
Imports System.Drawing
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Partial Public Class AutoWiring

    Protected Const MAX_DEEP_COUNT As Integer = 10
    Protected Const PowerSupplyY As Integer = 10
    Protected Const GRID_SIZE As Integer = 200


    ''' <summary>
    ''' These defaults stay in force only until the constructor replaces them; ABStr is never
    ''' reassigned here, and U5U6 keeps its default when the state holds fewer than three entries.
    ''' </summary>
    Private _ABStr As String = "A,B"
    Private _U1U2Str As String = "U1,U2"
    Private _U3U4Str As String = "U3,U4"
    Private _U5U6Str As String = "U5,U6"

    Private _callByInstDiag As Boolean = False

    ''' <summary>
    ''' An alpha of 160 out of 255 makes the paper colour about 63% opaque.
    ''' </summary>
    Dim TranslucentColor As Color = Color.FromArgb(160, GlobalModule.SpgDrawingConfig.PaperColor)

    '◆描画定数
    Private ldiSize As Double = AutoWiring._remoteControlSize 'LDI幅
    Private ldSize As Double = 20.0# 'LD幅

    Protected rootingType As AutoWiring.RootingTypes
    Protected signalColor As Color = Color.DarkGoldenrod
    Protected _groupSlashPoint As Point = New Point(30, -20)

    Protected ReadOnly Property _groupOffsetPoint As Point
        Get
            ' VRF systems draw group offsets 10 units in x, others 20; y is -20 in both cases.
            If Me.IsVRF Then
                Return New Point(10, -20)
            Else
                Return New Point(20, -20)
            End If
        End Get
    End Property

    Protected ReadOnly Property IsVRF As Boolean
        Get
            ' With no tubing system attached the class treats the drawing as VRF; only LC or RAC
            ' systems count as non-VRF.
            If _ts Is Nothing Then
                Return True
            ElseIf Me._ts.IsLC Then
                Return False
            ElseIf Me._ts.IsRAC Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property


    Protected _ts As TubingSystem = Nothing
    Protected mainLayer As Integer = 2
    Protected decorationLayer As Integer = 3
    Protected lineWidth As Integer = 1
    ''' <summary>
    ''' Create sets this when the building has floors, after rewriting the layer keys for that
    ''' floor.
    ''' </summary>
    Protected isIndividualFloors As Boolean = False '個別床で描画しているか

    Protected riserJoinPoint As New Point
    Protected riserOneSidePoint As New SdoPoint
    ''' <summary>
    ''' Create draws riserOneSideLinePos only when this is True and the system is neither LC, RAC
    ''' nor IMS.
    ''' </summary>
    Protected riserOneSideAble As Boolean = False

    Protected riserOneSideLinePos As New List(Of List(Of Point))

    Protected autoWiringRootGoToIn As Boolean = False       ' 入ループ方向を取得するため
    Protected autoWiringFirstRootRight As Boolean = False
    Protected autoWiringFirstMinX As Integer = 0
    Protected autoWiringFirstMaxX As Integer = 0
    Protected u1u2TextShapeTempList As New List(Of SdoTextShape) ' U1U2配線のGroup1にテキスト表示するため

    Public ReadOnly Property ABStr As String
        Get
            Return _ABStr
        End Get
    End Property
    Public ReadOnly Property U1U2Str As String
        Get
            Return _U1U2Str
        End Get
    End Property
    Public ReadOnly Property U3U4Str As String
        Get
            Return _U3U4Str
        End Get
    End Property
    Public ReadOnly Property U5U6Str As String
        Get
            Return _U5U6Str
        End Get
    End Property

    Public Sub New(ByVal ts As TubingSystem)
        Me._ts = ts
        Dim lastNums() As AgeNumber

        ' Index 0 feeds the U1U2 label and index 1 the U3U4 label, so the returned array needs at
        ' least two entries.
        lastNums = ts.GetControlLineState

        Me._U1U2Str = CtrlLineName(GlobalModule.LineType.U1U2_Uv, lastNums(0))
        Me._U3U4Str = CtrlLineName(GlobalModule.LineType.U3U4_Uh, lastNums(1))
        If lastNums.Count >= 3 Then
            Me._U5U6Str = CtrlLineName(GlobalModule.LineType.U5U6_Uc, lastNums(2))
        End If

    End Sub

    Private _DrawReport As Boolean = False
    Public Property DrawReport As Boolean
        Get
            Return _DrawReport
        End Get
        Set(value As Boolean)
            _DrawReport = value
        End Set
    End Property

    Public Function Create(Optional isReport As Boolean = False, Optional floorkey As Integer = -1) As Boolean
        Dim ret As Boolean
        Dim flagSepara = _ts.SeparateFloorManualWiringFlag
        ' A negative floor key, the default -1, means the system's active floor.
        If floorkey < 0 Then
            floorkey = _ts.ActiveFloorKey
        End If

        ret = False
        ' For Ventilators and ERV, ret stays True so that route building is skipped and only the
        ' decoration step runs.
        If _ts.SystemName = "Ventilators" OrElse _ts.SystemName = "ERV" Then
            ret = True
        End If

        'まず結線図オブジェクトをクリア
        _ts.ClearControlWiringObjects(floorkey, True)

        Dim AHUSystem() As String
        AHUSystem = {"Central Controls", "Ventilators", "ERV"}
        Dim ahu_layer = _ts.ConvertToActiveFloorLayerKey(2)
        Dim ahu1_layer = _ts.ConvertToActiveFloorLayerKey(108)
        ' The layer derived from key 108 is hidden only when the layer from key 2 is visible and
        ' the system text is not one of the three AHU names.
        If _ts.SdoPage.Layers(ahu_layer).Visible AndAlso Not AHUSystem.Contains(_ts.Text) Then
            _ts.SdoPage.Layers(ahu1_layer).Visible = False
        End If

        '設置床は（「■」）取得し判断する。
        If _ts.FloorStructure = FloorStructureKey.Building AndAlso _ts.Floors.Any() Then
            ' mainLayer and decorationLayer are fields, so the floor-specific keys written here
            ' are the ones the removal and drawing calls below use.
            mainLayer = _ts.ConvertToFloorLayerKey(mainLayer, floorkey)                         '個別床のレイヤーキーに変換
            decorationLayer = _ts.ConvertToFloorLayerKey(decorationLayer, floorkey)             '個別床のレイヤーキーに変換
            isIndividualFloors = True
        End If

        ''既存図面を削除
        _ts.SdoPage.Shapes.RemoveAll(mainLayer)
        _ts.SdoPage.Shapes.RemoveAll(decorationLayer)

        '配線経路情報をセット
        If ret = False Then
            Dim controlWireLinePos As New List(Of List(Of System.Drawing.Point))
            Dim rootingShapeList As List(Of SdoShape) = Me.getRootingList(floorkey, False, False, 0, False)
            ' An empty route list leaves the page without wires and adds no U1U2 text entries.
            If rootingShapeList.Any() Then
                Dim decolines As New List(Of List(Of System.Drawing.Point))
                controlWireLinePos = Me.createLines(rootingShapeList, decolines, False)

                ' LC, RAC and IMS systems are drawn in brown and all other systems in dark green.
                If _ts.IsLC OrElse _ts.IsRAC Then
                    drawingWiringAddControlWire(mainLayer, controlWireLinePos, Color.Brown, floorkey)   '配線線を追加
                    drawingWiringAddDecorationLine(mainLayer, decolines, Color.Brown, floorkey)   '配線線を追加
                ElseIf _ts.IsIMS Then
                    drawingWiringAddControlWire(mainLayer, controlWireLinePos, Color.Brown, floorkey)   '配線線を追加
                    drawingWiringAddDecorationLine(mainLayer, decolines, Color.Brown, floorkey)   '配線線を追加
                Else
                    drawingWiringAddControlWire(mainLayer, controlWireLinePos, Color.DarkGreen, floorkey)   '配線線を追加
                    drawingWiringAddDecorationLine(mainLayer, decolines, Color.DarkGreen, floorkey)   '配線線を追加

                    If riserOneSideAble Then
                        drawingWiringAddControlWire(mainLayer, riserOneSideLinePos, Color.DarkGreen, floorkey)   '配線線を追加
                    End If


                End If

                ' Each held text shape is paired with the floor key and appended to the system's
                ' U1U2 text list.
                For Each u1u2TextShape In u1u2TextShapeTempList
                    Dim u1u2TextData = New TubingSystem.U1U2TextData(u1u2TextShape, floorkey)
                    Me._ts.U1U2TextDataList.Add(u1u2TextData)
                Next


            End If

        End If

        'OC関係
        DrawWiringDecoration(isReport, floorkey)

        ' Every path returns True, including the Ventilators/ERV path that draws no wires.
        Return True

    End Function

    Private Function AutoWiringForBranchPattern(floorKey As Integer) As Boolean
        Dim test As New SortedList(Of Double, SortedList(Of Double, SdoImageShape))
        Return True
    End Function

End Class
