' Gathers the limits, tolerances, defaults and sample lists used for drawing, and the shared
' objects created lazily on first use: the standard paper list and eight cursors loaded from
' embedded resources. Pixel-based sizes are scaled by _envPixelRate, the primary screen width
' divided by 1600, and are fixed once when the class is initialized. Shared fields initialize in
' declaration order, so _envPixelRate must stay above every field that uses it. In the point and
' angle tolerances, each Range equals ten to the minus Count (0.0001 with 4, 0.000001 with 6).
' TextMaxLength works out to 16384.
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' 図形操作のための定数を定義するクラス
''' </summary>
<Serializable()> _
Public NotInheritable Class SdoConstants
    ' 円周率
    Public Const Pai As Double = Math.PI

    ' スケーリング定数
    Private Shared ReadOnly _envPixelRate As Double = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 1600

    ' 物体定数
    Public Const MinValueLineWidth As Double = 0
    ''' <summary>
    ''' Point coordinates share one symmetric range of plus or minus 9999999.9999. The minimum
    ''' radius is positive, while the minimum line width and text margin are zero.
    ''' </summary>
    Public Const MaxValueLineWidth As Double = 999999.9
    Public Const MinValueTextMargin As Double = 0
    Public Const MaxValueTextMargin As Double = 9999
    Public Const MinValueRadius As Double = 0.0001
    Public Const MaxValueRadius As Double = 9999999.9999
    Public Const MinValuePoint As Double = -9999999.9999
    Public Const MaxValuePoint As Double = 9999999.9999

    ''' <summary>
    ''' The floor size limits are Decimal, unlike the Double limits above.
    ''' </summary>
    Public Const MinValueFloorSize As Decimal = 0D
    Public Const MaxValueFloorSize As Decimal = 99.999D

    ' 紙定数
    Public Const MinPaperSize As Integer = 10
    ''' <summary>
    ''' Paper scale runs from 1 to 1000, and PaperScaleSamples below spans exactly that range.
    ''' </summary>
    Public Const MaxPaperSize As Integer = 2000
    Public Const MinPaperScale As Integer = 1
    Public Const MaxPaperScale As Integer = 1000
    ' 紙の余白（画面に対するピクセル単位）
    Public Shared ReadOnly PaperMarginPixel As Point = New Point(CInt(16 * _envPixelRate), CInt(16 * _envPixelRate))

    ' 表示倍率定数
    Public Const MinZoom As Double = 0.01
    ''' <summary>
    ''' The zoom range spans 0.01 to 2000, a ratio of 200000 between its ends.
    ''' </summary>
    Public Const MaxZoom As Double = 2000
    Public Const MouseWheelZoomRate As Double = 1.6

    ''' <summary>
    ''' A public, mutable shared field, so assigning it changes the value for every user in the
    ''' process.
    ''' </summary>
    <NonSerialized()> _
    Public Shared DefaultCursor As Cursor = Cursors.Default

    ''' <summary>
    ''' 定型の紙一覧を返します。
    ''' </summary>
    Public Shared ReadOnly Property Papers() As SdoPaperCollection
        Get
            ' Built on first access; every later call returns that same instance.
            If _papers Is Nothing Then
                _papers = New SdoPaperCollection
            End If
            Return _papers
        End Get
    End Property


#Region "カーソル"

    Public Shared ReadOnly Property HandCloseCursor() As Cursor
        Get
            ' Each cursor property follows the same pattern. The resource bytes are wrapped in a
            ' MemoryStream only while the Cursor is constructed, and the result is cached in a
            ' shared field, so the resource is read once per process.
            If _handCloseCursor Is Nothing Then
                Using st As New IO.MemoryStream(My.Resources.HandClose)
                    _handCloseCursor = New Cursor(st)
                End Using
            End If
            Return _handCloseCursor
        End Get
    End Property
    ''' <summary>
    ''' Loaded from the HandOpen resource, and likewise cached after the first read.
    ''' </summary>
    Public Shared ReadOnly Property HandOpenCursor() As Cursor
        Get
            If _handOpenCursor Is Nothing Then
                Using st As New IO.MemoryStream(My.Resources.HandOpen)
                    _handOpenCursor = New Cursor(st)
                End Using
            End If
            Return _handOpenCursor
        End Get
    End Property
    ''' <summary>
    ''' Cross here is a resource cursor, separate from the built-in Cursors set.
    ''' </summary>
    Public Shared ReadOnly Property CrossCursor() As Cursor
        Get
            If _crossCursor Is Nothing Then
                Using st As New IO.MemoryStream(My.Resources.Cross)
                    _crossCursor = New Cursor(st)
                End Using
            End If
            Return _crossCursor
        End Get
    End Property
    Public Shared ReadOnly Property ObjectHandleEnterCursor() As Cursor
        Get
            If _objectHandleEnterCursor Is Nothing Then
                Using st As New IO.MemoryStream(My.Resources.ObjectHandleEnter)
                    _objectHandleEnterCursor = New Cursor(st)
                End Using
            End If
            Return _objectHandleEnterCursor
        End Get
    End Property
    ''' <summary>
    ''' The moving cursor and the moving-copy cursor come from separate resources and are cached
    ''' independently.
    ''' </summary>
    Public Shared ReadOnly Property ObjectMovingCursor() As Cursor
        Get
            If _objectMovingCursor Is Nothing Then
                Using st As New IO.MemoryStream(My.Resources.ObjectMoving)
                    _objectMovingCursor = New Cursor(st)
                End Using
            End If
            Return _objectMovingCursor
        End Get
    End Property
    Public Shared ReadOnly Property ObjectMovingCopyCursor() As Cursor
        Get
            If _objectMovingCopyCursor Is Nothing Then
                Using st As New IO.MemoryStream(My.Resources.ObjectMovingCopy)
                    _objectMovingCopyCursor = New Cursor(st)
                End Using
            End If
            Return _objectMovingCopyCursor
        End Get
    End Property
    ''' <summary>
    ''' The region and area-zoom cursors use the same load-once pattern.
    ''' </summary>
    Public Shared ReadOnly Property CreateRegionCursor() As Cursor
        Get
            If _createRegionCursor Is Nothing Then
                Using st As New IO.MemoryStream(My.Resources.CreateRegion)
                    _createRegionCursor = New Cursor(st)
                End Using
            End If
            Return _createRegionCursor
        End Get
    End Property
    Public Shared ReadOnly Property AreaZoomCursor() As Cursor
        Get
            If _areaZoomCursor Is Nothing Then
                Using st As New IO.MemoryStream(My.Resources.AreaZoom)
                    _areaZoomCursor = New Cursor(st)
                End Using
            End If
            Return _areaZoomCursor
        End Get
    End Property

    ''' <summary>
    ''' Every backing field starts as Nothing; that null state is what triggers creation in the
    ''' matching property.
    ''' </summary>
    <NonSerialized()> _
    Private Shared _papers As SdoPaperCollection = Nothing
    <NonSerialized()> _
    Private Shared _handCloseCursor As Cursor = Nothing
    <NonSerialized()> _
    Private Shared _handOpenCursor As Cursor = Nothing
    <NonSerialized()> _
    Private Shared _crossCursor As Cursor = Nothing
    <NonSerialized()> _
    Private Shared _objectHandleEnterCursor As Cursor = Nothing
    <NonSerialized()> _
    Private Shared _objectMovingCursor As Cursor = Nothing
    <NonSerialized()> _
    Private Shared _objectMovingCopyCursor As Cursor = Nothing
    <NonSerialized()> _
    Private Shared _createRegionCursor As Cursor = Nothing
    <NonSerialized()> _
    Private Shared _areaZoomCursor As Cursor = Nothing

#End Region

#Region "基本"

    ' ヒットテスト判定の範囲を表すマージン（画面に対するピクセル単位）
    Public Shared ReadOnly HitTestShapeMarginPixel As Integer = 5 * _envPixelRate
    ''' <summary>
    ''' Conversion from Double to Integer rounds here. At a screen width of 1920 the rate is 1.2, so
    ''' 12 times 1.2 gives 14.4, which becomes 14, and 5 times 1.2 gives exactly 6. At a width of
    ''' 1600 the values are unscaled.
    ''' </summary>
    Public Shared ReadOnly HitTestTipPointMarginPixel As Integer = 12 * _envPixelRate
    Public Shared ReadOnly HitTestIntersectPointMarginPixel As Integer = 12 * _envPixelRate
    Public Shared ReadOnly HitTestMiddlePointMarginPixel As Integer = 10 * _envPixelRate
    Public Shared ReadOnly HitTestPointMarginPixel As Integer = 10 * _envPixelRate
    Public Shared ReadOnly HitTestFunctionPointMarginPixel As Integer = 12 * _envPixelRate
    Public Shared ReadOnly HitTestGridLineMarginPixel As Integer = 12 * _envPixelRate
    Public Shared ReadOnly HitTestPoleMarginPixel As Integer = 12 * _envPixelRate
    ' ヒットテスト判定の範囲を表すマージン（実寸単位）
    Public Shared ReadOnly HitTestShapeMarginMM As Double = 1
    ' 描画スナップを表す十字線の範囲を表すマージン（画面に対するピクセル単位）
    Public Shared ReadOnly SelectHandleMarkHarfPixel As Integer = 4 * _envPixelRate
    ''' <summary>
    ''' These are half sizes, so a mark spans twice the value. At rate 1 the snap mark is 14 pixels
    ''' across and the selection handle is 8.
    ''' </summary>
    Public Shared ReadOnly DrawSnapMarkHarfPixel As Integer = 7 * _envPixelRate
    ' オブジェクト操作の検討のためのマージン（画面に対するピクセル単位）
    Public Shared ReadOnly ActionShapeMoveMinPixel As Integer = 6 * _envPixelRate
    ''' <summary>
    ''' Both movement thresholds are 6 scaled pixels, so at rate 1.2 they come to 7.
    ''' </summary>
    Public Shared ReadOnly ActionShapeHandleMoveMinPixel As Integer = 6 * _envPixelRate
    ' オブジェクト開始点のマークの大きさ（実寸単位）
    Public Shared ReadOnly ShapeStartingPointHarfMM As Integer = 1000
    ''' <summary>
    ''' ShapeStartingPointHarfMM above is in real units and is not scaled, while these point marks
    ''' are scaled pixels.
    ''' </summary>
    Public Shared ReadOnly ShapePointHarfPixel As Integer = 4 * _envPixelRate
    Public Shared ReadOnly ShapeConnectPointHarfPixel As Integer = 3 * _envPixelRate
    Public Shared ReadOnly ShapeLocationPointHarfPixel As Integer = 5 * _envPixelRate

    ' 円の分割時最小ポイント数
    Public Shared ReadOnly CircleDivMinCount As Integer = 32
    ''' <summary>
    ''' Also an Integer in real units and unscaled, paired with the 32-point minimum above.
    ''' </summary>
    Public Shared ReadOnly CircleDivMaxLineLength As Integer = 1000

#End Region

#Region "座標値の除外"

    ' 座標値の除外閾値
    Public Const EqualPointPermitRange As Double = 0.0001
    ' 座標値の除外閾値
    Public Const EqualPointPermitCount As Integer = 4

    '  座標値の除外閾値
    Public Const EqualAnglePermitRange As Double = 0.000001
    ' 座標値の除外閾値
    Public Const EqualAnglePermitCount As Integer = 6
    ' 座標値の除外閾値
    Public Const EqualAngleDegreesPermitCount As Integer = 1

#End Region

#Region "設定"
    ' 図面表示の自動スクロールInterval
    Public Const AutoScrollInterval As Integer = 50
    ' デフォルトのレイヤー名
    Public Const DefaultLayerName As String = "#General"
    ' デフォルトの操作復元数
    Public Const DefaultMaxUndoCount As Integer = 50

    ' 定型の紙に関する選択部分のサンプル設定
    Public Shared ReadOnly PaperScaleSamples() As String = {"1", _
                                                            "10", _
                                                            "20", _
                                                            "30", _
                                                            "40", _
                                                            "50", _
                                                            "100", _
                                                            "200", _
                                                            "300", _
                                                            "400", _
                                                            "500", _
                                                            "600", _
                                                            "700", _
                                                            "800", _
                                                            "900", _
                                                            "1000"}

    ' テキスト オブジェクトの文字の高さの既定値
    Public Const DefaultTextFontHeight As Single = 200
    ' テキスト オブジェクトの文字の高さに関する選択部分のサンプル設定
    Public Shared ReadOnly TextFontHeightSamples() As String = {"50", _
                                                                "75", _
                                                                "100", _
                                                                "125", _
                                                                "150", _
                                                                "200", _
                                                                "250", _
                                                                "300", _
                                                                "350", _
                                                                "400", _
                                                                "450", _
                                                                "500", _
                                                                "600", _
                                                                "700", _
                                                                "800", _
                                                                "900", _
                                                                "1000"}

#End Region

#Region "スプライン"

    ' スプラインの分割数
    Public Const SplineSeparateCount As Integer = 50

#End Region

#Region "テキスト"

    ' テキスト オブジェクトの最大長
    Public Const TextMaxLength As Integer = 1024 * 16

#End Region

End Class
