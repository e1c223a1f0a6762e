' Holds the settings for a line hatch (pattern, colour, dash style, and a scaled print width and
' spacing) and strokes it inside a clip region of a parent shape. SetPattern reduces HatchStyle
' values to the Patterns enumeration, and CanHatching reports whether any lines will be drawn.
' Draw reads LineInterval and LineWidth, which come from the two SdoPrintValueScaling fields, and
' Refresh forwards a scale to both of those fields. Import, ToBytes/FromBytes and LoadXml/WriteXml
' each copy or persist the same six values. ToBytes and FromBytes must keep one shared field
' order.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.Serialization
Imports Belnedex.DrawingObjects.BaseInterfaces
Imports Belnedex.DrawingObjects.Utilities

<Serializable> _
Public Class SdoHatching
    Implements IDisposable

#Region " メンバー変数の定義 "

    ''' <summary>ハッチングパターン</summary>
    Private _pattern As Patterns = Patterns.None

    ''' <summary>線色</summary>
    Private _lineColor As Color = Color.Black

    ''' <summary>線幅</summary>
    Private _lineWidth As Single = 0.0F

    ''' <summary>印刷線幅</summary>
    Private _linePrintWidth As New SdoPrintValueScaling

    ''' <summary>線種類</summary>
    Private _lineStyle As DashStyle = DashStyle.Solid

    ''' <summary>印刷ハッチング線間隔</summary>
    Private _linePrintInterval As New SdoPrintValueScaling

    ''' <summary>
    ''' デストラクタで既にCloseを行ったかを示すフラグ
    ''' </summary>
    Private _isDisposed As Boolean = False

#End Region

#Region " コンストラクタの定義 "

    ''' <summary>
    ''' オブジェクトを生成します。
    ''' </summary>
    Public Sub New()
        ' Each scaling is seeded with one pair here. LinePrintInterval reads and writes Items(0)
        ' directly, so it depends on that first pair existing.
        _linePrintWidth.Items.Add(New SdoScalePrintValuePair(1, 0.1))
        _linePrintInterval.Items.Add(New SdoScalePrintValuePair(1, 2))
    End Sub

    ''' <summary>
    ''' オブジェクトを生成します。
    ''' </summary>
    ''' <param name="hatchStyle">ハッチングスタイル</param>
    Public Sub New(ByVal hatchStyle As HatchStyle)
        ' Me.New() runs first so the scalings are seeded before the pattern is set. Colour, width,
        ' style and interval keep their defaults.
        Me.New()
        SetPattern(hatchStyle)
    End Sub

    ''' <summary>
    ''' オブジェクトを生成します。
    ''' </summary>
    ''' <param name="source">コピー元オブジェクト</param>
    Public Sub New(ByVal source As SdoHatching)
        Me.Import(source)
    End Sub

    ''' <summary>
    ''' オブジェクトを生成します。
    ''' </summary>
    ''' <param name="parent">読込み元オブジェクト</param>
    ''' <param name="args">引数オブジェクト</param>
    Public Sub New(ByVal parent As XmlElement, ByVal args As SdoReadXmlIOArgs)
        Me.LoadXml(parent, args)
    End Sub

    ''' <summary>
    ''' オブジェクトを生成します。
    ''' </summary>
    ''' <param name="bytes">使用するバイト配列</param>
    ''' <param name="startIndex">読込み開始バイト配列位置</param>
    Public Sub New(ByVal bytes() As Byte, ByRef startIndex As Integer)
        ' startIndex is passed by reference through FromBytes to every reader, so the caller sees
        ' any advance they make.
        FromBytes(bytes, startIndex)
    End Sub

#End Region

#Region " デストラクタの定義 "

    ''' <summary>
    ''' このアプリケーションで使用したすべてのリソースを解放します。
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes repeated calls do nothing. Only the two scaling references are dropped,
        ' and the disposing argument is never consulted.
        If _isDisposed = False Then
            _linePrintWidth = Nothing
            _linePrintInterval = Nothing
            _isDisposed = True
        End If
    End Sub

    ''' <summary>
    ''' このアプリケーションで使用したすべてのリソースを解放します。
    ''' </summary>
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region " 静的メソッドの定義 "

#End Region

#Region " メンバー関数の定義 "

    ''' <summary>
    ''' ハッチングスタイルをパターンに設定します。
    ''' </summary>
    ''' <param name="hatchStyle">ハッチングスタイル</param>
    ''' <remarks>
    ''' 線色･線幅･線間隔は呼び出し元で設定する必要があります。
    ''' </remarks>
    Public Sub SetPattern(ByVal hatchStyle As HatchStyle)
        ' Light variants share a pattern with their plain form, so LightHorizontal and Horizontal
        ' draw the same line set. Every HatchStyle not listed here becomes None.
        Select Case hatchStyle
            Case HatchStyle.Horizontal, HatchStyle.LightHorizontal
                _pattern = Patterns.Horizontal
            Case HatchStyle.Vertical, HatchStyle.LightVertical
                _pattern = Patterns.Vertical
            Case HatchStyle.ForwardDiagonal, HatchStyle.LightDownwardDiagonal
                _pattern = Patterns.ForwardDiagonal
            Case HatchStyle.BackwardDiagonal, HatchStyle.LightUpwardDiagonal
                _pattern = Patterns.BackwardDiagonal
            Case HatchStyle.Cross, HatchStyle.SmallGrid
                _pattern = Patterns.Cross
            Case HatchStyle.OutlinedDiamond
                _pattern = Patterns.Diamond
            Case Else
                _pattern = Patterns.None
        End Select
    End Sub

    ''' <summary>
    ''' ハッチング可能かどうかを判定します。
    ''' </summary>
    ''' <returns>ハッチング可否</returns>
    Public Function CanHatching() As Boolean
        ' None is the only pattern that Draw does not stroke, because every other member of
        ' Patterns has a branch there.
        If _pattern = Patterns.None Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' パターン
    ''' </summary>
    <DisplayName("Pattern")> _
    Public Property Pattern() As Patterns
        Get
            Return _pattern
        End Get
        Set(ByVal value As Patterns)
            _pattern = value
        End Set
    End Property

    ''' <summary>
    ''' 線色
    ''' </summary>
    <DisplayName("LineColor")> _
    Public Property LineColor() As Color
        Get
            Return _lineColor
        End Get
        Set(ByVal value As Color)
            _lineColor = value
        End Set
    End Property

    ''' <summary>
    ''' 線幅
    ''' </summary>
    <DisplayName("LineWidth")> _
    Public Property LineWidth() As Single
        Get
            'このメンバーは線幅倍率を考慮した印刷時の値を返すゲッターだけが存在するバーチャルメンバーとする
            'ただし、印刷線幅が0の必要性代用としてセッター以降はそのまま保持
            Dim ret As Single = _lineWidth
            ' Once the print-width scaling reports a value, the width stored by the setter no
            ' longer affects this getter. Import, ToBytes and XML still carry the stored width.
            If _linePrintWidth.IsValue Then ret = _linePrintWidth.Value
            Return ret
        End Get
        Set(ByVal value As Single)
            _lineWidth = value
        End Set
    End Property

    ''' <summary>
    ''' 印刷線幅
    ''' </summary>
    <DisplayName("LinePrintWidth")> _
    Public ReadOnly Property LinePrintWidth() As SdoPrintValueScaling
        Get
            Return _linePrintWidth
        End Get
    End Property

    ''' <summary>
    ''' 線種類
    ''' </summary>
    <DisplayName("LineStyle")> _
    Public Property LineStyle() As DashStyle
        Get
            Return _lineStyle
        End Get
        Set(ByVal value As DashStyle)
            _lineStyle = value
        End Set
    End Property


    ''' <summary>
    ''' 印刷ハッチング線間隔
    ''' </summary>
    <DisplayName("LinePrintInterval")> _
    Public Property LinePrintInterval() As Double
        Get
            ' LineInterval returns the scaling's computed Value. This property instead reads and
            ' writes the raw print value of the first pair only.
            Return _linePrintInterval.Items(0).PrintValue
        End Get
        Set(ByVal value As Double)
            _linePrintInterval.Items(0).PrintValue = value
        End Set
    End Property

    ''' <summary>
    ''' ハッチング線間隔
    ''' </summary>
    ''' <returns>ハッチング線間隔</returns>
    Public ReadOnly Property LineInterval() As Single
        Get
            ' Draw returns without drawing when this is zero or negative.
            Return _linePrintInterval.Value
        End Get
    End Property

    ''' <summary>
    ''' ハッチングを描画します。
    ''' </summary>
    ''' <param name="parentShape">親図形</param>
    ''' <param name="fillRegion">ハッチング領域</param>
    ''' <param name="d">描画引数</param>
    Public Sub Draw _
        (ByVal parentShape As SdoShape, ByVal fillRegion As Region, ByVal d As SdoShapeDrawArgs)

        ' Every pattern strokes the outlines of rectangular strips. Each strip is one interval
        ' wide and starts at an odd multiple of the interval, so the long edges fall at 1, 2, 3…
        ' intervals. For interval 2 and distance 9 the loop adds strips at offsets 2–4 and 6–8,
        ' then stops at 10, which gives lines at 2, 4, 6 and 8.
        Dim device As SdoDevice = d.Device
        Dim rgn As SdoRectRegion = parentShape.RectRegion
        Dim interval As Double = LineInterval
        ' Returning here, before the pen and the clip are set, leaves nothing to undo. Not
        ' (interval > 0) also rejects NaN.
        If Not (interval > 0) Then Return
        Dim width As Single = LineWidth

        Dim pen As SdoDrawPen = parentShape.CreateDrawPen _
            (d, _lineColor, _lineStyle, width)

        Dim g As Graphics = device.Graph
        ' Replace discards any clip the Graphics already had, and ResetClip at the end leaves it
        ' unclipped. Lines are limited to fillRegion, while strip geometry comes from the
        ' rectangle rgn.
        g.SetClip(fillRegion, CombineMode.Replace)

        Select Case _pattern

            Case Patterns.ForwardDiagonal, Patterns.BackwardDiagonal, Patterns.Diamond

                ' Strips are built axis-aligned and the path is then rotated -45 degrees around
                ' p0. Their length is the rectangle's diagonal plus the line width, centred on the
                ' rotated center. The strip ends therefore fall outside the region and only the
                ' long sides survive the clip. Draw returns before this point unless the interval
                ' is positive.
                If _pattern = Patterns.ForwardDiagonal OrElse _pattern = Patterns.Diamond Then
                    Dim gp As New GraphicsPath(FillMode.Winding)
                    Dim distance As Double = _
                        SdoTools.GetPointDistance(rgn.X1, rgn.Y1, rgn.X2, rgn.Y2) + width
                    Dim p0 As SdoPoint = rgn.ToPoint1
                    Dim center As SdoPoint = rgn.Center
                    center.Rotation(p0, SdoMath.Radians(-45))
                    Dim startY As Double = center.Y - (distance / 2)
                    Dim endY As Double = center.Y + (distance / 2)
                    Dim i As Integer = 1, j As Integer = 0
                    Dim len1 As Double, len2 As Double
                    Dim matrix As Matrix
                    ' The loop stops once a strip would start beyond distance. The last strip may
                    ' end past distance, and the clip hides that part.
                    Do
                        len1 = interval * i
                        If len1 > distance Then Exit Do
                        len2 = interval * (i + 1)
                        Dim p1 As New SdoPoint(p0.X + len1, If(j = 0, startY, endY))
                        Dim p2 As New SdoPoint(p0.X + len2, If(j = 0, endY, startY))
                        gp.AddRectangle(device.GetDeviceRectangle(p1, p2))
                        i += 2
                        ' j alternates which Y bound p1 takes, so consecutive strips list their
                        ' corners in opposite vertical order.
                        j = If(j = 0, 1, 0)
                    Loop
                    matrix = New Matrix
                    ' The path already holds device rectangles, so the rotation centre is p0
                    ' converted to device coordinates. The matrix is disposed as soon as the path
                    ' has been transformed.
                    matrix.RotateAt(-45, device.GetDevicePoint(p0))
                    gp.Transform(matrix)
                    matrix.Dispose()
                    g.DrawPath(pen.Pen, gp)
                    gp.Dispose()
                End If

                ' This block mirrors the forward one: it anchors at the corner (X1, Y2) and turns
                ' +45 degrees, so its lines cross the forward set. Diamond runs both blocks and
                ' draws two separate paths.
                If _pattern = Patterns.BackwardDiagonal OrElse _pattern = Patterns.Diamond Then
                    Dim gp As New GraphicsPath(FillMode.Winding)
                    Dim distance As Double = _
                        SdoTools.GetPointDistance(rgn.X1, rgn.Y1, rgn.X2, rgn.Y2) + width
                    Dim p0 As New SdoPoint(rgn.X1, rgn.Y2)
                    Dim center As SdoPoint = rgn.Center
                    center.Rotation(p0, SdoMath.Radians(45))
                    Dim startY As Double = center.Y - (distance / 2)
                    Dim endY As Double = center.Y + (distance / 2)
                    Dim i As Integer = 1, j As Integer = 0
                    Dim len1 As Double, len2 As Double
                    Dim matrix As Matrix
                    Do
                        len1 = interval * i
                        If len1 > distance Then Exit Do
                        len2 = interval * (i + 1)
                        Dim p1 As New SdoPoint(p0.X + len1, If(j = 0, startY, endY))
                        Dim p2 As New SdoPoint(p0.X + len2, If(j = 0, endY, startY))
                        gp.AddRectangle(device.GetDeviceRectangle(p1, p2))
                        i += 2
                        j = If(j = 0, 1, 0)
                    Loop
                    matrix = New Matrix
                    matrix.RotateAt(45, device.GetDevicePoint(p0))
                    gp.Transform(matrix)
                    matrix.Dispose()
                    g.DrawPath(pen.Pen, gp)
                    gp.Dispose()
                End If

            Case Patterns.Horizontal, Patterns.Vertical, Patterns.Cross

                If _pattern = Patterns.Horizontal OrElse _pattern = Patterns.Cross Then
                    Dim gp As New GraphicsPath(FillMode.Winding)
                    ' For horizontal lines the strips stack along Y from p0 over the rectangle's
                    ' height. Each strip spans the full width plus one pen width on either side,
                    ' so its short ends lie beyond the rectangle.
                    Dim distance As Double = rgn.Height
                    Dim p0 As SdoPoint = rgn.ToPoint1
                    Dim startX As Double = rgn.X1 - width
                    Dim endX As Double = rgn.X2 + width
                    Dim i As Integer = 1, j As Integer = 0
                    Dim len1 As Double, len2 As Double
                    Do
                        len1 = interval * i
                        If len1 > distance Then Exit Do
                        len2 = interval * (i + 1)
                        Dim p1 As New SdoPoint(If(j = 0, startX, endX), p0.Y + len1)
                        Dim p2 As New SdoPoint(If(j = 0, endX, startX), p0.Y + len2)
                        gp.AddRectangle(device.GetDeviceRectangle(p1, p2))
                        i += 2
                        j = If(j = 0, 1, 0)
                    Loop
                    g.DrawPath(pen.Pen, gp)
                    gp.Dispose()
                End If

                If _pattern = Patterns.Vertical OrElse _pattern = Patterns.Cross Then
                    Dim gp As New GraphicsPath(FillMode.Winding)
                    ' Vertical lines mirror the horizontal case: strips advance along X over the
                    ' rectangle's width and reach one pen width past Y1 and Y2. Cross runs both
                    ' blocks.
                    Dim distance As Double = rgn.Width
                    Dim p0 As SdoPoint = rgn.ToPoint1
                    Dim startY As Double = rgn.Y1 - width
                    Dim endY As Double = rgn.Y2 + width
                    Dim i As Integer = 1, j As Integer = 0
                    Dim len1 As Double, len2 As Double
                    Do
                        len1 = interval * i
                        If len1 > distance Then Exit Do
                        len2 = interval * (i + 1)
                        Dim p1 As New SdoPoint(p0.X + len1, If(j = 0, startY, endY))
                        Dim p2 As New SdoPoint(p0.X + len2, If(j = 0, endY, startY))
                        gp.AddRectangle(device.GetDeviceRectangle(p1, p2))
                        i += 2
                        j = If(j = 0, 1, 0)
                    Loop
                    g.DrawPath(pen.Pen, gp)
                    gp.Dispose()
                End If

        End Select

        g.ResetClip()
        pen.Dispose()

    End Sub

    ''' <summary>
    ''' オブジェクトの再計算を行います。
    ''' </summary>
    ''' <param name="scale">倍率</param>
    Public Sub Refresh(ByVal scale As Double)

        '印刷系の関数
        _linePrintWidth.Refresh(scale)
        ' Both scalings receive the same scale, and LineWidth and LineInterval read their Value
        ' afterwards.
        _linePrintInterval.Refresh(scale)

    End Sub

    ''' <summary>
    ''' データをコピーします。
    ''' </summary>
    ''' <param name="source">コピー元オブジェクト</param>
    Public Sub Import(ByVal source As SdoHatching)
        _pattern = source.Pattern
        _lineColor = source.LineColor
        ' This reads the source's _lineWidth field, not its LineWidth property, so the stored
        ' width is copied rather than the scaled print width.
        _lineWidth = source._lineWidth
        _linePrintWidth.Import(source._linePrintWidth)
        _lineStyle = source.LineStyle
        _linePrintInterval.Import(source._linePrintInterval)
    End Sub

#Region " メンバー関数（IO関連） "

    ''' <summary>
    ''' スクリーン情報をByte型配列に変換して返します。
    ''' </summary>
    ''' <returns>Byte型配列</returns>
    Public Function ToBytes() As Byte()
        ' Field order here is the binary format: pattern as Integer, colour, width as Single,
        ' print-width block, style as Integer, then interval block. FromBytes must read in exactly
        ' this order.
        Dim list As New List(Of Byte)
        list.AddRange(SerializeTools.ToBytes(CInt(_pattern)))
        list.AddRange(SerializeTools.ToBytes(_lineColor))
        list.AddRange(SerializeTools.ToBytes(_lineWidth))
        list.AddRange(_linePrintWidth.ToBytes)
        list.AddRange(SerializeTools.ToBytes(CInt(_lineStyle)))
        list.AddRange(_linePrintInterval.ToBytes)
        Return list.ToArray
    End Function

    ''' <summary>
    ''' Byte型配列から値を読み込みます。
    ''' </summary>
    ''' <param name="bytes">読込み元Byte型配列</param>
    ''' <param name="startIndex">読込み開始位置</param>
    Public Sub FromBytes(ByVal bytes() As Byte, ByRef startIndex As Integer)
        ' CType on an enum does not check its range, so an integer outside Patterns or DashStyle
        ' is kept as read.
        _pattern = CType _
            (SerializeTools.ToInteger(bytes, startIndex), Patterns)
        _lineColor = SerializeTools.ToColor(bytes, startIndex)
        _lineWidth = SerializeTools.ToSingle(bytes, startIndex)
        _linePrintWidth.FromBytes(bytes, startIndex)
        _lineStyle = _
            CType(SerializeTools.ToInteger(bytes, startIndex), DashStyle)
        _linePrintInterval.FromBytes(bytes, startIndex)
    End Sub

    ''' <summary>XML要素から値を読み込みます。</summary>
    ''' <param name="parent">読み込み元のXML要素</param>
    ''' <param name="args">引数オブジェクト</param>
    Public Overridable Sub LoadXml(parent As XmlElement, args As SdoReadXmlIOArgs)

        ' Pattern and LineStyle are stored as integers, so the numeric values of both enumerations
        ' are part of the saved format.
        _pattern = CType(XmlTools.GetAttributeValueInteger(parent, "Pattern"), Patterns)
        _lineColor = XmlTools.GetAttributeValueColor(parent, "LineColor")
        _lineWidth = XmlTools.GetAttributeValueSingle(parent, "LineWidth")
        ' When a child element is absent, that scaling keeps whatever it already holds.
        If XmlTools.ContainsChildElement(parent, "LinePrintWidth") Then
            _linePrintWidth.LoadXml(parent("LinePrintWidth"), args)
        End If
        _lineStyle = CType(XmlTools.GetAttributeValueInteger(parent, "LineStyle"), DashStyle)
        If XmlTools.ContainsChildElement(parent, "LinePrintInterval") Then
            _linePrintInterval.LoadXml(parent("LinePrintInterval"), args)
        End If

    End Sub

    ''' <summary>値をXMLに書き込みます。</summary>
    ''' <param name="writer">書き込み先オブジェクト</param>
    ''' <param name="args">引数オブジェクト</param>
    Public Sub WriteXml(writer As XmlWriter, args As SdoWriteXmlIOArgs)

        ' All attributes are written before the first child element because an XmlWriter cannot
        ' add attributes once element content has started.
        XmlTools.WriteAttribute(writer, "Pattern", CInt(_pattern))
        XmlTools.WriteAttribute(writer, "LineColor", _lineColor, True)
        XmlTools.WriteAttribute(writer, "LineWidth", _lineWidth)
        XmlTools.WriteAttribute(writer, "LineStyle", CInt(_lineStyle))

        writer.WriteStartElement("LinePrintWidth")
        _linePrintWidth.WriteXml(writer, args)
        writer.WriteEndElement()
        writer.WriteStartElement("LinePrintInterval")
        _linePrintInterval.WriteXml(writer, args)
        writer.WriteEndElement()

    End Sub

#End Region

#End Region

#Region " 列挙型の定義 "

    ''' <summary>
    ''' ハッチングパターンの定義です。
    ''' </summary>
    Public Enum Patterns
        ''' <summary>
        ''' These values 0 to 6 are saved as integers by ToBytes and WriteXml. Inserting or
        ''' reordering members would change how saved data reads back.
        ''' </summary>
        None                            '0:なし
        ForwardDiagonal                 '1:斜線
        BackwardDiagonal                '2:逆斜線
        Horizontal                      '3:横線
        Vertical                        '4:縦線
        Diamond                         '5:菱形
        Cross                           '6:クロスシェード
    End Enum

#End Region

#Region " 定数の定義 "

    ''' <summary>
    ''' 項目名を定義します。
    ''' </summary>
    Public Class DisplayNames

        ''' <summary>
        ''' These strings equal the DisplayName attributes and the names that LoadXml and WriteXml
        ''' use.
        ''' </summary>
        Public Const Pattern As String = "Pattern"
        Public Const LineColor As String = "LineColor"
        Public Const LineWidth As String = "LineWidth"
        Public Const LinePrintWidth As String = "LinePrintWidth"
        Public Const LineStyle As String = "LineStyle"
        Public Const LinePrintInterval As String = "LinePrintInterval"

    End Class

#End Region

End Class
