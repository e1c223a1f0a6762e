' These nested data classes of TubingSystem link power-wiring drawing elements to shapes on an
' SdoPage: a two-point decoration line, a rectangular branch circuit breaker box and a power
' supply text label. Each constructor builds or adopts its shape and stores itself in the shape's
' Tag, so code holding only the page shape can reach the data object. Each places the shape on a
' layer whose key carries the floor number in the thousands. PowerBaseData holds the fields that
' the breaker and text classes share, and it maps ColorType values to drawing colors and back.
' After a shape changes on the page, TakeInShapeParam pulls its position and color back into the
' object; Import copies another instance and can clone its shape onto a page, and AppendXml and
' LoadXml save and restore the breaker and text objects and must agree on value names.
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Environment
Imports System.IO.Compression
Imports System.Collections
Imports System.ComponentModel
Imports System.Xml
Imports System.Windows.Forms

Imports C1.C1Excel
Imports C1.Win.C1FlexGrid

Imports ST.GridViewRender
Imports ST.Common
Imports ST.Common.Math
Imports ST.Seal
Imports ST.Seal.Document

Imports Belnedex.CadDrawing
Imports Belnedex.CadDrawing.Commands
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SealDefine
Imports VALVIRIO.SealDefine.Commands
Imports System.Drawing
Imports C1.Util

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)


    ''' <summary>冷媒管装飾線情報</summary>
    Partial Public Class DecorationLineData

        ''' <summary>ページに装飾線を登録する</summary>
        ''' <param name="page">登録先のページ(SdoPage)</param>
        ''' <param name="x1">装飾線の開始座標X</param>
        ''' <param name="y1">装飾線の開始座標y</param>
        ''' <param name="x2">装飾線の終端座標X</param>
        ''' <param name="y2">装飾線の終端座標Y</param>
        ''' <param name="isBrownColor">線の色フラグ(true=BGT冷媒配管色,false=RM冷媒配管色)</param>
        ''' <param name="floorKey">対象階数</param>
        Public Sub New(ByVal page As SdoPage, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal isBrownColor As Boolean, Optional ByVal floorKey As Integer = 0)

            ' The line is DarkGreen unless isBrownColor is set. TakeInShapeParam later recovers
            ' the flag only by testing the shape's color for Brown, so these two colors must stay
            ' distinct.
            Dim lineColor As Color = Color.DarkGreen
            If (isBrownColor) Then
                lineColor = Color.Brown
            End If

            Dim duplicate As SdoPolylineShape = Nothing
            Dim pa1 As Point = New Point(x1, y1)
            Dim pa2 As Point = New Point(x2, y2)

            ' Exactly two vertexes are added, start first and end second. TakeInShapeParam reads
            ' them back by index 0 and 1, and that order is what keeps Pin1 matched to x1,y1 and
            ' Pin2 matched to x2,y2.
            duplicate = page.Shapes.AddPolyline(2)
            ' The Tag is how code that holds only the page shape finds this data object. Import
            ' sets it again after copying a shape, for the same reason.
            duplicate.Tag = Me
            duplicate.Vertexes.Add(pa1.X, pa1.Y)
            duplicate.Vertexes.Add(pa2.X, pa2.Y)
            duplicate.LineColor = lineColor
            duplicate.LineWidth = 1
            duplicate.LinePrintWidth.Items.Clear()
            duplicate.LineStyle = Drawing2D.DashStyle.Solid

            '階情報をレイヤー番号に含めるため、変換処理を加える
            duplicate.LayerKey = ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.WiredLine, floorKey)


            'リサイズ/移動禁止
            duplicate.SizeLocked = True
            duplicate.AspectLocked = True
            duplicate.Refresh()

            ' Pin1 and Pin2 are new SdoPoint objects built from the same numbers that were passed
            ' to Vertexes.Add. They are separate from the vertexes until TakeInShapeParam assigns
            ' the vertexes to them.
            Shape = duplicate


            ''ピン１にポイントオブジェクト設定
            Pin1 = New SdoPoint(pa1.X, pa1.Y)

            ''ピン2にポイントオブジェクト設定
            Pin2 = New SdoPoint(pa2.X, pa2.Y)

            ''線の色フラグセット
            Me.IsBrownColor = isBrownColor

            ''階キーセット
            Me.FloorKey = floorKey

        End Sub

        ''' <summary>
        ''' Shapeの情報をもとにプロパティを設定
        ''' </summary>
        Public Sub TakeInShapeParam()
            ' Nothing happens when no shape is attached, so the pins and the flag keep their
            ' values. Otherwise the first two vertexes are read and any further vertexes are
            ' ignored.
            If (Me.Shape Is Nothing = False) Then

                Pin1 = Me.Shape.Vertexes.Item(0)
                Pin2 = Me.Shape.Vertexes.Item(1)

                ' Any line color other than Brown, including the constructor's DarkGreen, makes
                ' IsBrownColor False. FloorKey is not read back from the shape.
                IsBrownColor = If(Me.Shape.LineColor = Color.Brown, True, False)
            End If

        End Sub

        ''' <summary>インポート</summary>
        ''' <param name="item">インポート元</param>
        ''' <param name="shapeImport">図形のインポートを行う場合:true=インポートが行われる/false=インポートが行われない</param>
        ''' <param name="page">shape がインポートされる対象ページ(shapeImport=trueの場合インポートの為必須となる)</param>
        Public Sub Import(ByVal item As DecorationLineData, ByVal shapeImport As Boolean, Optional ByRef page As SdoPage = Nothing)

            ' These data fields are copied even when shapeImport is False, so an object can mirror
            ' another one without touching any page.
            Me.Pin1 = item.Pin1
            Me.Pin2 = item.Pin2
            Me.IsBrownColor = item.IsBrownColor
            Me.FloorKey = item.FloorKey


            ' All three conditions must hold before the shape is touched. If any one fails, the
            ' current Shape, which may be Nothing, is kept unchanged.
            If (shapeImport AndAlso page Is Nothing = False AndAlso item.Shape Is Nothing = False) Then

                ' An existing Shape is reused and item.Shape is imported into it. Only when there
                ' is no shape is a right-angle polyline added to the page with layer -1 first.
                If (Shape Is Nothing) Then
                    Shape = page.Shapes.AddRightAnglePolylineShape(-1)
                End If

                Shape.Import(item.Shape)
                Shape.Refresh()
                ' The Tag is set last, so that whatever Shape.Import copies, the shape ends up
                ' pointing at this object rather than at item.
                Shape.Tag = Me
            End If

        End Sub

        ''' <summary>
        ''' 関数　引数の階層キーの値によって、レイヤーキーを変換する
        ''' </summary>
        ''' <param name="baseLayerKey">レイヤーキー</param>
        ''' <param name="floorKey">階層キー</param>
        Private Function ConvertToFloorLayerKey(ByVal baseLayerKey As Integer, ByVal floorKey As Integer) As Integer
            ' Only the last three digits of the base key are kept, and the floor goes into the
            ' thousands. Base 1003 on floor 2 becomes 3 and then 2003; base 5 on floor 0 stays 5.
            ' Because of this, converting an already converted key with the same floor gives the
            ' same key again.
            If 1000 <= baseLayerKey Then
                baseLayerKey = baseLayerKey Mod 1000
            End If
            Return floorKey * 1000 + baseLayerKey
        End Function
    End Class

    ''' <summary>電源配線データの基底クラス</summary>
    Public Class PowerBaseData

        ''' <summary>
        ''' Pin is the anchor point of the element. For a breaker, CreateShape centers the rectangle
        ''' on it, and Left, Top, Right and Bottoom are measured from it.
        ''' </summary>
        Public Property Pin As SdoPoint

        ''' <summary>所属階</summary>
        Public Property FloorKey As Integer = 0

        ''' <summary>描画色タイプ</summary>
        Public Enum ColorType
            ''' <summary>通常室内機</summary>
            通常室内機 = 0
            ''' <summary>通常室内機(単相)</summary>
            単相 = 0
            ''' <summary>通常室内機(三相)</summary>
            三相 = 1
            ''' <summary>総数</summary>
            総数
            ''' <summary>特殊</summary>
            特殊 = 10
            ''' <summary>室外機</summary>
            室外機 = 10
            ''' <summary>アクティブフィルタ</summary>
            アクティブフィルタ = 11
            ''' <summary>未接続</summary>
            未接続 = 12
            ''' <summary>混在</summary>
            混在 = 13
            ''' <summary>個別電源混在</summary>
            個別電源混在 = 14
            ''' <summary>室外機混在</summary>
            室外機混在 = 15

            '''<summary>未処理</summary>
            未処理
        End Enum
        ''' <summary>
        ''' A new instance counts as 未接続, which draws black, until a constructor, LoadXml or Import
        ''' sets a type.
        ''' </summary>
        Public Property DrawColorType As ColorType = ColorType.未接続

        ''' <summary>色</summary>
        Public Property DrawColor As Color

        ''' <summary>
        ''' This returns the color for the current DrawColorType. It does not read or update the
        ''' separately stored DrawColor property.
        ''' </summary>
        Public Function GetDrawColor() As Color
            Return GetDrawColor(Me.DrawColorType)
        End Function

        Public Shared Function GetDrawColor(ByVal drawColorType As ColorType) As Color
            ' The table is indexed by the numeric ColorType value, so its order must follow the
            ' enum. Index 0 (通常室内機 and its alias 単相) is brown (161, 71, 6) and 1 (三相) is
            ' DarkSlateGray. Indexes 10 (特殊, also 室外機) and 11 (アクティブフィルタ) are purple, and every
            ' other index up to 16 (未処理) is black. A value outside 0 to 16 raises
            ' IndexOutOfRangeException.
            Dim typeColor As Color() = New Color() {Color.FromArgb(161, 71, 6),
                                                 Color.DarkSlateGray,
                                                 Color.Black,
                                                 Color.Black,
                                                 Color.Black,
                                                 Color.Black,
                                                 Color.Black,
                                                 Color.Black,
                                                 Color.Black,
                                                 Color.Black,
                                                 Color.Purple,
                                                 Color.Purple,
                                                 Color.Black,
                                                 Color.Black,
                                                 Color.Black,
                                                 Color.Black,
                                                 Color.Black
                                                 }

            Return typeColor(drawColorType)
        End Function

        ''' <summary>
        ''' This reverses GetDrawColor, but only the two normal indoor types, 0 and 1, are tried.
        ''' Any other color, including the purple of the special types, maps to 未接続. System.Drawing
        ''' color equality also compares whether a color is named, so an ARGB-equal FromArgb value
        ''' does not match Color.DarkSlateGray.
        ''' </summary>
        Public Function GetDrawColorType(ByVal drawColor As Color) As ColorType
            Dim type As ColorType = ColorType.通常室内機
            Do
                If drawColor = GetDrawColor(type) Then
                    Return type
                End If
                ' The type is incremented before the test, so the loop checks value 0 and then
                ' value 1 and stops.
                type = type + 1
            Loop While type <= ColorType.三相
            Return ColorType.未接続
        End Function

        ''' <summary>
        ''' 特殊 and 室外機 share the value 10, so both pass this check, as does アクティブフィルタ (11). Every
        ''' other type returns False.
        ''' </summary>
        Public Shared Function CheckNotMoveColorType(type As ColorType) As Boolean

            If type = ColorType.特殊 OrElse type = ColorType.アクティブフィルタ Then
                Return True
            End If


            Return False
        End Function

        ''' <summary>接続対象</summary>
        Public Enum ConnectUnit
            ''' <summary>接続しない</summary>
            Non = 0
            ''' <summary>プルボックス</summary>
            PullBox = 1
            ''' <summary>室内機</summary>
            IndoorUnit = 2
            ''' <summary>室外機</summary>
            OutdoorUnit = 3
            ''' <summary>回路ブレーカー表示器</summary>
            CircuitBreaker = 4
        End Enum

        ''' <summary>接続している室外機のユニークキー</summary>
        Dim _ConnectOUKey As Integer = 0
        Public Property ConnectOUKey() As Integer
            Get
                Return (_ConnectOUKey)
            End Get
            Set(ByVal Value As Integer)
                _ConnectOUKey = Value
            End Set
        End Property

        ''' <summary>接続している室内機のユニークキー</summary>
        Dim _ConnectIUKey As Integer = 0
        Public Property ConnectIUKey() As Integer
            Get
                Return (_ConnectIUKey)
            End Get
            Set(ByVal Value As Integer)
                _ConnectIUKey = Value
            End Set
        End Property

        ''' <summary>
        ''' UniqueKey is written and read by the XML methods of the derived classes. ConnectOUKey
        ''' and ConnectIUKey are carried over only by Import.
        ''' </summary>
        Dim _UniqueKey As Integer = 0
        Public Property UniqueKey() As Integer
            Get
                Return (_UniqueKey)
            End Get
            Set(ByVal Value As Integer)
                _UniqueKey = Value
            End Set
        End Property

        ''' <summary>インポート</summary>
        ''' <param name="item">インポート元</param>
        Public Sub Import(ByVal item As PowerBaseData)
            ' Every base field is copied by plain assignment. The derived Import overloads call
            ' this first and then copy their own fields.
            Pin = item.Pin
            FloorKey = item.FloorKey
            DrawColorType = item.DrawColorType
            DrawColor = item.DrawColor
            ConnectOUKey = item.ConnectOUKey
            ConnectIUKey = item.ConnectIUKey
            UniqueKey = item.UniqueKey
        End Sub

        ''' <summary>
        ''' This uses the same folding rule as DecorationLineData's private version. Derived
        ''' constructors and LoadXml use it to put breaker boxes and text on the breaker layer of a
        ''' floor.
        ''' </summary>
        Protected Function ConvertToFloorLayerKey(ByVal baseLayerKey As Integer, ByVal floorKey As Integer) As Integer
            If 1000 <= baseLayerKey Then
                baseLayerKey = baseLayerKey Mod 1000
            End If
            Return floorKey * 1000 + baseLayerKey
        End Function

        ''' <summary>室内機に接続可能な描画タイプかチェック</summary>
        Public Function IsEnableConnectIUDrawColorType() As Boolean
            ' The three Select blocks together return True for 三相 (1) and for value 0 (通常室内機, also
            ' 単相). Every other type, including 未接続, returns False.
            Select Case Me.DrawColorType
                Case ColorType.三相
                    Return True
            End Select

            Select Case Me.DrawColorType
                Case ColorType.通常室内機
                    Return True
            End Select

            Select Case Me.DrawColorType
                Case ColorType.単相, ColorType.通常室内機
                    Return True
            End Select

            Return False
        End Function
    End Class

    ''' <summary>電源配線データ(分岐ブレーカー)</summary>
    Public Class CircuitBreakerData
        Inherits PowerBaseData

        ''' <summary>描画外枠幅</summary>
        Public Const DrawWidth As Integer = 40

        ''' <summary>描画外枠高さ</summary>
        Public Const DrawHeight As Integer = 10

        ''' <summary>描画外枠幅(1/2)</summary>
        Public Const DrawHalfWidth As Integer = 20

        ''' <summary>描画外枠高さ(1/2)</summary>
        Public Const DrawHalfHeight As Integer = 5

        ''' <summary>sdoオブジェクト</summary>
        Public Property Shape As SdoRectangleShape = Nothing

        ''' <summary>角度</summary>
        Public Property Angle As Integer = 0

        ''' <summary>サイズ</summary>
        Public Property Size As New SdoSize()

        Public Property ConnectItems As ArrayList = New ArrayList()

        ''' <summary>コンストラクタ(xmlインポート用)</summary>
        Public Sub New()
        End Sub

        ''' <summary>コンストラクタ(分岐ブレーカー)</summary>
        Public Sub New(ByVal page As SdoPage, ByVal ts As TubingSystem, point As SdoPoint)

            ' A breaker placed this way uses the TubingSystem's active floor, type 0 (so a brown
            ' line) and angle 0.
            Dim activeFloorKey As Integer = ts.ActiveFloorKey
            Dim defaultColorType As PowerBaseData.ColorType = PowerBaseData.ColorType.通常室内機
            Dim lineColor As System.Drawing.Color = PowerBaseData.GetDrawColor(defaultColorType)
            Dim defaultAngle As Integer = 0

            ' The floor-folded key passes through CreateShape's enum-typed parameter and becomes
            ' the shape's LayerKey unchanged.
            Dim layerKey = ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.CircuitBreaker, activeFloorKey)
            Dim shp As SdoRectangleShape = CreateShape(page, layerKey, point.ToPoint(), lineColor, defaultAngle)

            Me.Pin = point
            Me.DrawColor = lineColor
            Me.DrawColorType = defaultColorType
            Me.FloorKey = activeFloorKey
            Me.Angle = defaultAngle
            ' Size is read back from the created shape rather than from the constants, so the edge
            ' properties follow whatever dimensions the page reports.
            Me.Size = New SdoSize(shp.Width, shp.Height)
            Me.Shape = shp
        End Sub

        ''' <summary>コンストラクタ(住宅布設)</summary>
        Public Sub New(ByVal page As SdoPage, ByVal x As Integer, ByVal y As Integer, ByVal drawColorType As PowerBaseData.ColorType, ByVal angle As Integer, Optional ByVal floorKey As Integer = 0)

            ' The caller chooses position, type, angle and floor. The color is always looked up
            ' from the type, so DrawColor and DrawColorType agree.
            Dim lineColor As System.Drawing.Color = PowerBaseData.GetDrawColor(drawColorType)

            Dim layerKey = ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.CircuitBreaker, floorKey)
            Dim shp As SdoRectangleShape = CreateShape(page, layerKey, New Point(x, y), lineColor, angle)

            Me.Pin = New SdoPoint(x, y)
            Me.DrawColor = lineColor
            Me.DrawColorType = drawColorType
            Me.FloorKey = floorKey
            Me.Angle = angle
            Me.Size = New SdoSize(shp.Width, shp.Height)
            Me.Shape = shp
        End Sub

        ''' <summary>
        ''' This wraps a rectangle that is already on a page and creates no new shape. The color
        ''' type is recovered from the line color, so anything other than the two indoor colors
        ''' becomes 未接続. Angle is set to 0 whatever the shape's own angle, and FloorKey comes from
        ''' the argument, not from the shape's layer.
        ''' </summary>
        Public Sub New(ByVal boxShape As SdoRectangleShape, Optional ByVal floorKey As Integer = 0)

            Dim layerKey = ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.CircuitBreaker, floorKey)

            boxShape.Tag = Me

            Me.Pin = boxShape.Pin
            Me.DrawColor = boxShape.LineColor
            Me.DrawColorType = GetDrawColorType(boxShape.LineColor)
            Me.FloorKey = floorKey
            Me.Angle = 0
            Me.Size = New SdoSize(boxShape.Width, boxShape.Height)
            Me.Shape = boxShape
        End Sub


        Public Overloads Sub Import(ByVal item As CircuitBreakerData, ByVal shapeImport As Boolean, Optional ByRef page As SdoPage = Nothing)

            ' Base fields are copied first. Size is rebuilt from item's width and height, so the
            ' two objects do not share one SdoSize.
            MyBase.Import(item)

            Me.Angle = item.Angle
            Me.Size = New SdoSize(item.Size.Width, item.Size.Height)

            If (shapeImport AndAlso page Is Nothing = False AndAlso item.Shape Is Nothing = False) Then

                ' When no shape exists, a new rectangle is centered on item.Pin using the fixed
                ' half sizes, on the breaker layer of item's floor. item.Shape is then imported
                ' into it.
                If (Shape Is Nothing) Then
                    Dim layerKey = ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.CircuitBreaker, item.FloorKey)
                    Shape = page.Shapes.AddRectangle(item.Pin.X - DrawHalfWidth, item.Pin.Y + DrawHalfHeight,
                                                     item.Pin.X + DrawHalfWidth, item.Pin.Y - DrawHalfHeight,
                                                     layerKey)
                End If
                Shape.Import(item.Shape)
                Shape.Refresh()
                ' The Tag is set after the import, so the shape refers to this object and not to
                ' item.
                Shape.Tag = Me
            End If
        End Sub


        ''' <summary>SDO図形オブジェクトの作成</summary>
        Public Function CreateShape(ByVal page As SdoPage, layer As GlobalModule.ReservedLayerKeys, targetPos As Point, drawColor As System.Drawing.Color, Optional angle As Integer = 0) As SdoRectangleShape
            ' The corners come from the center and the half sizes. Target (100, 50) gives corners
            ' (80, 55) and (120, 45); the first corner has the larger Y, just as Top adds half the
            ' height to Pin.Y.
            Dim linewidth As Integer = 1

            Dim result = page.Shapes.AddRectangle(targetPos.X - DrawHalfWidth, targetPos.Y + DrawHalfHeight,
                                targetPos.X + DrawHalfWidth, targetPos.Y - DrawHalfHeight, layer)

            result.Tag = Me
            ' The box is filled white, edged in the type's color and drawn with line width 1.
            result.FillDraw = True
            result.LineColor = drawColor
            result.FillColor = System.Drawing.Color.White
            result.LineWidth = linewidth
            result.LinePrintWidth.Items.Clear()

            result.LayerKey = layer
            result.Angle = angle

            'リサイズ/移動禁止
            result.SizeLocked = True
            result.AspectLocked = True
            result.Refresh()

            Return result
        End Function

        ''' <summary>
        ''' Shapeの情報をもとにプロパティを設定
        ''' </summary>
        Public Sub TakeInShapeParam()
            ' Only Pin and the colors are read back; Angle and Size keep their earlier values even
            ' if the shape changed. The type is derived as in GetDrawColorType, so a purple line
            ' reads back as 未接続.
            If (Me.Shape Is Nothing = False) Then

                Me.Pin = Me.Shape.Pin
                Me.DrawColor = Me.Shape.LineColor
                Me.DrawColorType = GetDrawColorType(Me.Shape.LineColor)
            End If

        End Sub

        ''' <summary>
        ''' This decides whether a wire shape can carry a breaker box. The shape must be a polyline
        ''' with at least two vertexes, be tagged with a PowerWire that is not 未接続, and have a first
        ''' segment at least 60 long.
        ''' </summary>
        Public Shared Function IsAbleDrawShape(ByVal checkShape As SdoShape) As Boolean
            If checkShape.ShapeType <> Belnedex.DrawingObjects.SdoShapeTypes.ポリライン Then
                Return False
            End If

            If checkShape.Vertexes Is Nothing OrElse checkShape.Vertexes.Item.Count() < 2 Then
                Return False
            End If

            ' The Tag is how a page shape is tied back to its wire data. A shape with any other
            ' Tag, or none, is refused.
            Dim pwrWire As PowerWire = TryCast(checkShape.Tag, PowerWire)
            If pwrWire Is Nothing Then
                Return False
            End If

            '未接続は分岐ブレーカ描画対象では無い。
            If pwrWire.DrawColorType = PowerBaseData.ColorType.未接続 Then
                Return False
            End If

            '描画可能な長さを指定
            Dim dx = checkShape.Vertexes.Item(1).X - checkShape.Vertexes.Item(0).X
            Dim dy = checkShape.Vertexes.Item(1).Y - checkShape.Vertexes.Item(0).Y
            ' The squared length is compared with 60*60 = 3600, which avoids a square root. dx 30
            ' and dy 40 give 2500 and are refused; dx 36 and dy 48 give exactly 3600 and pass.
            Dim dd = dx * dx + dy * dy
            Dim descriptionLength = 60 * 60
            If (dd < descriptionLength) Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>生成できる筐体の座標をリストとして返す</summary>
        ''' <param name="centerPin">中心座標</param>
        ''' <param name="pin1">配線始点</param>
        ''' <param name="pin2">配線終点</param>
        ''' <returns>筐体物体ぶんのポイントが生成される</returns>
        Public Shared Function GetBoxConnectPins(ByVal centerPin As SdoPoint, ByVal pin1 As SdoPoint, ByVal pin2 As SdoPoint) As SdoPoint()
            ' Each result point lies DrawHalfWidth (20) from the center, in the direction of pin1
            ' or pin2. How far away the pins are does not matter, only their direction.
            Dim result(2) As SdoPoint

            '中心座標と始点座標間に対しベクトル
            Dim baseVector As New SdoPoint(pin1.X - centerPin.X, pin1.Y - centerPin.Y)
            '中心座標と始点座標間の距離
            Dim distance As Double = Math.Sqrt(baseVector.X * baseVector.X + baseVector.Y * baseVector.Y)
            '中心座標と始点座標間の方向を表す単位ベクトル
            Dim unitX1 As Double = baseVector.X / distance
            Dim unitY1 As Double = baseVector.Y / distance

            ' Example: center (100, 100) and pin1 (0, 100) give vector (-100, 0), distance 100,
            ' unit (-1, 0) and point (80, 100). If a pin coincides with the center, the distance
            ' is 0 and the Double division makes both unit components NaN.
            Dim boxConnectPoint1 As New SdoPoint(unitX1 * DrawHalfWidth, unitY1 * DrawHalfWidth)
            Dim connectPin1 As New SdoPoint(centerPin.X + boxConnectPoint1.X, centerPin.Y + boxConnectPoint1.Y)

            result(0) = connectPin1

            '中心座標と終点座標間に対しベクトル
            Dim baseVector2 As New SdoPoint(pin2.X - centerPin.X, pin2.Y - centerPin.Y)
            '中心座標と終点座標間の距離
            Dim distance2 As Double = Math.Sqrt(baseVector2.X * baseVector2.X + baseVector2.Y * baseVector2.Y)
            '中心座標と終点座標間の方向を表す単位ベクトル
            Dim unitX2 As Double = baseVector2.X / distance2
            Dim unitY2 As Double = baseVector2.Y / distance2

            ' Example: with center (100, 100), pin2 (100, 200) gives unit (0, 1) and point (100,
            ' 120).
            Dim boxConnectPoint2 As New SdoPoint(unitX2 * DrawHalfWidth, unitY2 * DrawHalfWidth)
            Dim connectPin2 As New SdoPoint(centerPin.X + boxConnectPoint2.X, centerPin.Y + boxConnectPoint2.Y)

            result(1) = connectPin2

            Return result
        End Function

        ''' <summary>
        ''' The edges are computed from Pin and Size. Pin (100, 50) with Size 40 by 10 gives Left
        ''' 80, Top 55, Right 120 and Bottoom 45. CInt rounds halves to even, so width 41 at X 100
        ''' gives Left 79.5, rounded to 80, and Right 120.5, rounded to 120.
        ''' </summary>
        Public ReadOnly Property Left As Integer
            Get
                Return CInt(Me.Pin.X - Me.Size.Width * 0.5)
            End Get
        End Property

        Public ReadOnly Property Top As Integer
            Get
                Return CInt(Me.Pin.Y + Me.Size.Height * 0.5)
            End Get
        End Property

        Public ReadOnly Property Right As Integer
            Get
                Return CInt(Me.Pin.X + Me.Size.Width * 0.5)
            End Get
        End Property

        Public ReadOnly Property Bottoom As Integer
            Get
                Return CInt(Me.Pin.Y - Me.Size.Height * 0.5)
            End Get
        End Property


#Region "xml"

        ''' <summary>
        ''' Every value defaults to 0 when missing, so an element without Width or Height loads with
        ''' a zero size. The color is rebuilt as opaque RGB. DrawColorType is taken as stored and is
        ''' not derived from that color, so the two are restored independently.
        ''' </summary>
        Public Sub LoadXml(ByVal page As SdoPage, ByVal element As XmlElement)

            Dim x As Integer = XmlTools.GetAttributeValue(element, "x", 0)
            Dim y As Integer = XmlTools.GetAttributeValue(element, "y", 0)
            Dim red As Integer = XmlTools.GetAttributeValue(element, "R", 0)
            Dim green As Integer = XmlTools.GetAttributeValue(element, "G", 0)
            Dim blue As Integer = XmlTools.GetAttributeValue(element, "B", 0)
            Dim loadColorType As PowerBaseData.ColorType = XmlTools.GetAttributeValue(element, "DrawColorType", 0)
            Dim loadAngle As String = CInt(XmlTools.GetAttributeValue(element, "Angle", 0))
            Dim loadFloorKey As Integer = XmlTools.GetAttributeValue(element, "FloorKey", 0)
            Dim width As Integer = XmlTools.GetAttributeValue(element, "Width", 0)
            Dim height As Integer = XmlTools.GetAttributeValue(element, "Height", 0)
            Dim loadUniqueKey As Integer = XmlTools.GetAttributeValue(element, "UniqueKey", 0)

            Dim loadColor As System.Drawing.Color = System.Drawing.Color.FromArgb(red, green, blue)

            Dim layerKey = ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.CircuitBreaker, loadFloorKey)

            Me.Pin = New SdoPoint(x, y)
            Me.DrawColor = loadColor
            Me.DrawColorType = loadColorType
            Me.FloorKey = loadFloorKey
            Me.Angle = CInt(loadAngle)
            Me.Size = New SdoSize(width, height)
            Me.UniqueKey = loadUniqueKey

            ' Shape is cleared first, so the object never keeps a shape from before the load. When
            ' a Shape child exists, the page builds it and CType requires it to be a rectangle;
            ' any other shape type throws InvalidCastException.
            Me.Shape = Nothing
            If (element.Item("Shape") IsNot Nothing) Then
                Me.Shape = CType(page.Shapes.Add(element.Item("Shape"), Nothing), SdoRectangleShape)
                Me.Shape.Tag = Me
            End If

        End Sub

        ''' <summary>
        ''' The value names here must match the ones LoadXml reads. Alpha, ConnectOUKey,
        ''' ConnectIUKey and ConnectItems are not written.
        ''' </summary>
        Public Function AppendXml(ByVal parent As XmlElement) As XmlElement
            Dim element As XmlElement = XmlTools.AppendElement(parent, "Item")

            XmlTools.AppendValue(element, "x", CStr(Me.Pin.X))
            XmlTools.AppendValue(element, "y", CStr(Me.Pin.Y))
            XmlTools.AppendValue(element, "R", Me.DrawColor.R.ToString())
            XmlTools.AppendValue(element, "G", Me.DrawColor.G.ToString())
            XmlTools.AppendValue(element, "B", Me.DrawColor.B.ToString())
            XmlTools.AppendValue(element, "DrawColorType", CInt(Me.DrawColorType).ToString())
            XmlTools.AppendValue(element, "Angle", CStr(Me.Angle))
            XmlTools.AppendValue(element, "FloorKey", CStr(Me.FloorKey))
            XmlTools.AppendValue(element, "Width", CStr(Me.Size.Width))
            XmlTools.AppendValue(element, "Height", CStr(Me.Size.Height))
            XmlTools.AppendValue(element, "UniqueKey", CStr(Me.UniqueKey))

            ' The shape is nested under a "Shape" child, which is where LoadXml looks for it with
            ' element.Item("Shape").
            If (Me.Shape Is Nothing = False) Then
                Dim shapeElem As XmlElement = XmlTools.AppendElement(element, "Shape")
                Me.Shape.AppendXml(shapeElem)
            End If

            Return (element)
        End Function



#End Region
    End Class

    ''' <summary>電源文字情報</summary>
    Partial Public Class PowerSupplyTextData
        Inherits PowerBaseData

        ''' <summary>SDO図形オブジェクト</summary>
        Public Property Shape As SdoTextShape

        ''' <summary>文字列設定</summary>
        Public Property Text As String

        ''' <summary>ピンタイプ設定</summary>
        Public Property PinType As SdoShapePinTypes

        ''' <summary>ブレーカTagKey</summary>
        Public Property CircuitBreakerKey As Integer = 0

        ''' <summary>コンストラクタ(xmlインポート用)</summary>
        Public Sub New()
        End Sub

        ''' <summary>コンストラクタ(分岐ブレーカー)</summary>
        Public Sub New(ByVal page As SdoPage, ByVal ts As TubingSystem, point As SdoPoint)

            ' A label placed this way reads "1AC", uses type 0 and sits on the breaker layer of
            ' the TubingSystem's active floor.
            Dim activeFloorKey As Integer = ts.ActiveFloorKey

            Dim layerKey = ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.CircuitBreaker, activeFloorKey)
            Dim defaultColorType As PowerBaseData.ColorType = PowerBaseData.ColorType.通常室内機
            Dim textColor As System.Drawing.Color = PowerBaseData.GetDrawColor(defaultColorType)
            Dim powerText As String = "1AC"

            Dim shp As SdoTextShape = CreateShape(page, layerKey, point.ToPoint(), textColor, powerText)


            Me.Pin = point
            Me.DrawColor = textColor
            Me.DrawColorType = defaultColorType
            Me.FloorKey = activeFloorKey
            Me.Text = powerText
            ' PinType is read from the created shape rather than chosen here.
            Me.PinType = shp.PinType
            Me.Shape = shp
        End Sub


        ''' <summary>コンストラクタ(住宅布設)</summary>
        Public Sub New(ByVal page As SdoPage, ByVal x As Integer, ByVal y As Integer, ByVal drawColorType As PowerBaseData.ColorType, ByVal text As String, Optional ByVal floorKey As Integer = 0)

            ' The color is looked up from the caller's type, so DrawColor and DrawColorType agree.
            Dim textColor As System.Drawing.Color = PowerBaseData.GetDrawColor(drawColorType)
            Dim text2 As String = text

            Dim layerKey As Integer = ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.CircuitBreaker, floorKey)
            Dim shp As SdoTextShape = CreateShape(page, layerKey, New Point(x, y), textColor, text2)

            Me.Pin = New SdoPoint(x, y)
            Me.DrawColor = textColor
            Me.DrawColorType = drawColorType
            Me.FloorKey = floorKey
            Me.Text = text2
            Me.PinType = shp.PinType
            Me.Shape = shp
        End Sub

        ''' <summary>
        ''' This wraps a text shape that is already on a page. The type is recovered from the text
        ''' color, so only the two indoor colors survive and anything else becomes 未接続. FloorKey
        ''' comes from the argument, and CircuitBreakerKey stays 0.
        ''' </summary>
        Public Sub New(ByVal textShape As SdoTextShape, Optional ByVal floorKey As Integer = 0)

            Dim layerKey As Integer = ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.CircuitBreaker, floorKey)

            textShape.Tag = Me
            Me.Pin = textShape.Pin
            Me.DrawColor = textShape.TextColor
            Me.DrawColorType = GetDrawColorType(textShape.TextColor)
            Me.FloorKey = floorKey
            Me.Text = textShape.Text
            Me.PinType = textShape.PinType
            Me.Shape = textShape
        End Sub

        ''' <summary>インポート</summary>
        ''' <param name="item">インポート元</param>
        ''' <param name="shapeImport">図形のインポートを行う場合:true=インポートが行われる/false=インポートが行われない</param>
        ''' <param name="page">shape がインポートされる対象ページ(shapeImport=trueの場合インポートの為必須となる)</param>
        Public Overloads Sub Import(ByVal item As PowerSupplyTextData, ByVal shapeImport As Boolean, Optional ByRef page As SdoPage = Nothing)

            ' Base fields are copied first, then the text fields. When a new shape is needed, it
            ' starts as empty text at item.Pin on layer -1, and item.Shape is then imported into
            ' it.
            MyBase.Import(item)

            Me.Text = item.Text
            Me.PinType = item.PinType
            Me.CircuitBreakerKey = item.CircuitBreakerKey

            If (shapeImport AndAlso page IsNot Nothing AndAlso item.Shape IsNot Nothing) Then

                If (Shape Is Nothing) Then
                    Shape = page.Shapes.AddText(item.Pin, "", -1)
                End If

                Shape.Import(item.Shape)
                Shape.Refresh()
                ' The Tag is set last, so the shape ends up referring to this object rather than
                ' to item.
                Shape.Tag = Me
            End If
        End Sub

        ''' <summary>SDO図形オブジェクトの作成</summary>
        Public Function CreateShape(ByVal page As SdoPage, ByVal layer As Integer, ByVal targetPos As Point, ByVal drawColor As System.Drawing.Color, ByVal text As String) As SdoTextShape
            ' The caller supplies the layer key already folded with the floor. The shape is tagged
            ' with this object and colored with the type's color.
            Dim result As SdoTextShape = page.Shapes.AddText(targetPos.X, targetPos.Y, text, layer)
            result.Tag = Me
            result.TextColor = drawColor
            result.Refresh()
            Return result
        End Function

        ''' <summary>Shapeの情報をもとにプロパティを設定</summary>
        Public Sub TakeInShapeParam()
            ' Position, color, type, text and pin type are read back from the shape. FloorKey and
            ' CircuitBreakerKey are left unchanged.
            If Me.Shape IsNot Nothing Then
                Me.Pin = Me.Shape.Pin
                Me.DrawColor = Me.Shape.TextColor
                Me.DrawColorType = GetDrawColorType(Me.Shape.TextColor)
                Me.Text = Me.Shape.Text
                Me.PinType = Me.Shape.PinType
            End If
        End Sub

#Region "xml"
        Public Sub LoadXml(ByVal page As SdoPage, ByVal element As XmlElement)
            ' Unlike the breaker's LoadXml, the defaults here are strings converted with CDbl and
            ' CInt. A value that is present but not numeric throws InvalidCastException, and the
            ' pin coordinates are read as Double.
            Me.Pin = New SdoPoint(CDbl(XmlTools.GetAttributeValue(element, "x", "0")), CDbl(XmlTools.GetAttributeValue(element, "y", "0")))
            Me.DrawColor = System.Drawing.Color.FromArgb(CInt(XmlTools.GetAttributeValue(element, "R", "0")), CInt(XmlTools.GetAttributeValue(element, "G", "0")), CInt(XmlTools.GetAttributeValue(element, "B", "0")))
            Me.DrawColorType = CType(CInt(XmlTools.GetAttributeValue(element, "DrawColorType", "0")), PowerBaseData.ColorType)
            Me.FloorKey = CInt(XmlTools.GetAttributeValue(element, "FloorKey", "0"))
            Me.UniqueKey = CInt(XmlTools.GetAttributeValue(element, "UniqueKey", "0"))
            Me.Text = XmlTools.GetAttributeValue(element, "Text", "")
            Me.PinType = CType(CInt(XmlTools.GetAttributeValue(element, "PinType", "0")), SdoShapePinTypes)
            Me.CircuitBreakerKey = CInt(XmlTools.GetAttributeValue(element, "CircuitBreakerKey", "0"))

            ' Shape is cleared first; a Shape child that does not build a text shape makes the
            ' CType throw InvalidCastException.
            Me.Shape = Nothing
            If element.Item("Shape") IsNot Nothing Then
                Me.Shape = CType(page.Shapes.Add(element.Item("Shape"), Nothing), SdoTextShape)
                Me.Shape.Tag = Me
            End If
        End Sub

        ''' <summary>
        ''' This uses the same value names as the breaker's AppendXml, adds Text, PinType and
        ''' CircuitBreakerKey, and has no Angle, Width or Height. The names must match this class's
        ''' LoadXml.
        ''' </summary>
        Public Function AppendXml(ByVal parent As XmlElement) As XmlElement
            Dim element As XmlElement = XmlTools.AppendElement(parent, "Item")

            XmlTools.AppendValue(element, "x", CStr(Me.Pin.X))
            XmlTools.AppendValue(element, "y", CStr(Me.Pin.Y))
            XmlTools.AppendValue(element, "R", Me.DrawColor.R.ToString())
            XmlTools.AppendValue(element, "G", Me.DrawColor.G.ToString())
            XmlTools.AppendValue(element, "B", Me.DrawColor.B.ToString())
            XmlTools.AppendValue(element, "DrawColorType", CInt(Me.DrawColorType).ToString())
            XmlTools.AppendValue(element, "FloorKey", CStr(Me.FloorKey))
            XmlTools.AppendValue(element, "UniqueKey", CStr(Me.UniqueKey))
            XmlTools.AppendValue(element, "Text", Me.Text)
            XmlTools.AppendValue(element, "PinType", CInt(Me.PinType).ToString())
            XmlTools.AppendValue(element, "CircuitBreakerKey", CStr(Me.CircuitBreakerKey))

            If Me.Shape IsNot Nothing Then
                Dim shapeElem As XmlElement = XmlTools.AppendElement(element, "Shape")
                Me.Shape.AppendXml(shapeElem)
            End If

            Return element
        End Function
#End Region
    End Class


End Class
