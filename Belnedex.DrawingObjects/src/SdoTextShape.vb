' Implements a drawing shape that shows a text string inside a rectangle and can attach a leader
' line, held in TextDrawerLinePoints, to it. RefreshBefore either measures the text or keeps the
' fixed box size, expands the width and height macros, computes the text anchor and StringFormat,
' and rebuilds the four WorkDatas corners. RefreshAfter then fits the leader to those corners, and
' StandardDrawShape renders from that prepared state. The editing methods (move, rotate, mirror,
' scale, handle drags) transform the pin, the leader points and the function points together so
' they stay aligned. Attributes round-trip through a keyed byte serializer and through XML
' attributes plus child elements, storing the raw font height and leader width rather than their
' print-scaled values.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Belnedex.DrawingObjects.Utilities

''' <summary>
''' テキスト情報を持つ図形の基本実装を提供するクラス
''' </summary>
<Serializable()> _
Public Class SdoTextShape
    Inherits SdoShape


#Region "Member Fields"

    ''' <summary>
    ''' Shared default copied into TextFontName by the constructor; changing it affects only shapes
    ''' created afterwards, not existing ones.
    ''' </summary>
    Public Shared DefaultTextFontName As String = "ＭＳ Ｐゴシック"

#End Region 'Member Fields


#Region "Member Fields 【Text】"

    ''' <summary>
    ''' Backing field for Text; it starts empty rather than Nothing, so IsMultiLineText and the
    ''' measuring in RefreshBefore can call string members on a new shape.
    ''' </summary>
    Private _text As String = ""
    Public TextColor As Color = Color.Black
    Public TextFontName As String = ""
    ''' <summary>
    ''' Base font height in millimetres as set through TextFontHeight. Serialize, the XML writer and
    ''' ImportAttr persist this field, while the getter may return the print-scaled value from
    ''' _textFontPrintHeight instead.
    ''' </summary>
    Protected _textFontHeight As Single = 0
    ''' <summary>
    ''' Print scaling table for the font height. RefreshBefore refreshes it with the page's
    ''' PaperScale, and when it then reports IsValue, its Value overrides _textFontHeight in the
    ''' TextFontHeight getter.
    ''' </summary>
    Protected _textFontPrintHeight As New SdoPrintValueScaling
    Public TextFontStyle As FontStyle = FontStyle.Regular
    ''' <summary>
    ''' Horizontal alignment; in RefreshBefore it drives StringFormat.Alignment for horizontal text
    ''' but LineAlignment for vertical text.
    ''' </summary>
    Public TextHAligin As SdoTextHAlignTypes = SdoTextHAlignTypes.左揃え
    Public TextVAligin As SdoTextVAlignTypes = SdoTextVAlignTypes.上詰め
    ''' <summary>
    ''' Vertical adds DirectionVertical to both the measuring format and the drawing format, and
    ''' swaps which alignment setting feeds Alignment and which feeds LineAlignment.
    ''' </summary>
    Public TextOrientation As SdoTextOrientationTypes = SdoTextOrientationTypes.Horizontal
    ''' <summary>
    ''' Margins use the same units as Width and Height; auto-size boxes add them to the measured
    ''' text size, and fixed-size boxes lose them from the usable area.
    ''' </summary>
    Public TextMarginLeft As Double = 0
    Public TextMarginTop As Double = 0
    Public TextMarginRight As Double = 0
    Public TextMarginBottom As Double = 0
    ''' <summary>
    ''' When False, RefreshBefore resizes Width and Height to the measured text plus margins; when
    ''' True the box keeps its size, and drawing clips or shrinks the text inside it.
    ''' </summary>
    Public TextNonAutoSize As Boolean = False
    ''' <summary>
    ''' Read only when TextNonAutoSize is True: StandardDrawShape then steps the font down by 0.75
    ''' pixel until the text fits the box minus margins, instead of clipping it.
    ''' </summary>
    Public TextShrinkToFit As Boolean = False
    ''' <summary>
    ''' Switches the leader on for drawing, hit testing, bounds, edit handles and re-fitting in
    ''' RefreshAfter; the points are kept while it is False.
    ''' </summary>
    Public TextDrawerLineDraw As Boolean = False
    Public TextDrawerLineColor As Color = Color.Black
    Public TextDrawerLineStyle As DashStyle = DashStyle.Solid
    ''' <summary>
    ''' Base leader width, handled the same way as _textFontHeight: it is stored raw and overridden
    ''' in the getter by _textDrawerLinePrintWidth when that has a value.
    ''' </summary>
    Protected _textDrawerLineWidth As Single = 0
    Protected _textDrawerLinePrintWidth As New SdoPrintValueScaling
    ''' <summary>
    ''' Selects the fitting rule in GetTextDrawerLinePoints: UnderLine runs along the edge between
    ''' corners 0 and 1, and Center points toward the box centre.
    ''' </summary>
    Public TextDrawerLineType As SdoTextDrawerLineTypes = SdoTextDrawerLineTypes.UnderLine
    ''' <summary>
    ''' The arrow tip types add an arrow head at the base point in DrawTextDrawerLine; any other
    ''' value draws the plain polyline.
    ''' </summary>
    Public TextDrawerLineTipType As SdoTextDrawerLineTipTypes = SdoTextDrawerLineTipTypes.None
    ''' <summary>
    ''' Leader polyline in world coordinates. Item 0 is the free base point used by the edit handle,
    ''' the hit test and the arrow tip, and GetTextDrawerLinePoints fits the remaining points to the
    ''' text box.
    ''' </summary>
    Public TextDrawerLinePoints As New SdoPointCollection(0)
    ''' <summary>
    ''' When True, MoveOffset leaves item 0 of TextDrawerLinePoints in place and DrawMovingMe does
    ''' not offset it. RefreshAfter resets it to False, so it lasts for one move-and-refresh cycle.
    ''' </summary>
    Public TextDrawerLineBasePointMoveLock As Boolean = False
    ''' <summary>
    ''' Length of the arrow head sides for the arrow tip types, in the same world units as the
    ''' leader points.
    ''' </summary>
    Public TextDrawerLineSize As Single = 150
    ''' <summary>
    ''' Full opening angle of the arrow head in degrees. GetTextDrawerLineArrowPoints turns each
    ''' side by half of it, so 60 puts the sides 30 degrees either side of the line.
    ''' </summary>
    Public TextDrawerLineAngle As Double = 60
    ''' <summary>
    ''' Enables replacement of the $(Width) and $(Height) placeholders in TextDraw during
    ''' RefreshBefore.
    ''' </summary>
    Public IsTextMacro As Boolean = False
    ''' <summary>
    ''' Display string derived from Text by RefreshBefore, with macros expanded when IsTextMacro is
    ''' set. It is not serialized, and drawing and shrink measuring use it instead of Text.
    ''' </summary>
    <NonSerialized()> _
    Public TextDraw As String = Nothing
    ''' <summary>
    ''' Anchor for DrawString in world coordinates, set by RefreshBefore from the left-bottom point,
    ''' the margins and the alignment; not serialized.
    ''' </summary>
    <NonSerialized()> _
    Private _textLeftTopPoint As New SdoPoint
    ''' <summary>
    ''' Format shared by every draw of this shape. RefreshBefore creates it when it is Nothing and
    ''' resets its flags each time.
    ''' </summary>
    <NonSerialized()> _
    Private _textStringFormat As StringFormat = Nothing
    ''' <summary>
    ''' Guard that makes repeated Dispose calls do nothing after the first.
    ''' </summary>
    Private _isDisposed As Boolean = False

#End Region 'Member Fields 【Text】


#Region "Constructors and Framework Methods"

    ''' <summary>
    ''' Sets text-shape defaults over the base shape: the pin is the left-bottom corner and the
    ''' outline is closed, with neither border nor fill drawn, so only the text shows by default.
    ''' The font height comes from Root.DefaultTextFontHeight when Root is available, otherwise 200.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As SdoShapeCollection, ByVal key As Integer, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
        MyBase.PinType = SdoShapePinTypes.LeftBottom
        MyBase.Closed = True
        MyBase.LineDraw = False
        MyBase.LineColor = Color.Empty
        MyBase.FillDraw = False
        MyBase.FillColor = Color.Empty
        Me.TextFontName = DefaultTextFontName
        Me.TextFontHeight = If(Root IsNot Nothing, Root.DefaultTextFontHeight, 200)
        ' Seeds the leader width print table with a single SdoScalePrintValuePair(1, 0.1), so a
        ' new shape starts with one scaling entry for its leader width.
        _textDrawerLinePrintWidth.Items.Add(New SdoScalePrintValuePair(1, 0.1))
    End Sub

    'ディスポーザブル・パターン(Overrides可)
    'Overridesする場合はMyBase.Dispose(disposing)の前に状態をDispose可にする処理を書きます。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not _isDisposed Then
            _textFontPrintHeight = Nothing
            _textDrawerLinePrintWidth = Nothing
            TextDrawerLinePoints = Nothing
            _isDisposed = True
            ' Base disposal runs after this class drops its own references, following the ordering
            ' rule in the comment above, and at most once because of the guard.
            MyBase.Dispose(disposing)
        End If
    End Sub

#End Region 'Constructors and Framework Methods


#Region "Properties 【Shape】"

    ''' <summary>
    ''' 図形のタイプを取得します。
    ''' </summary>
    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.テキスト
        End Get
    End Property

    ''' <summary>
    ''' 図形の次元を取得します。
    ''' </summary>
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元2
        End Get
    End Property

#End Region


#Region "Properties 【Text】"

    ''' <summary>
    ''' フォントの高さをmm単位で取得、設定します。
    ''' </summary>
    Public Property TextFontHeight() As Single
        Get
            ' Effective height: the print-scaled value wins when _textFontPrintHeight has one
            ' (after RefreshBefore refreshed it for the page scale); otherwise the stored base
            ' height is used.
            Dim h As Single = _textFontHeight
            If _textFontPrintHeight.IsValue Then
                h = _textFontPrintHeight.Value
            End If
            Return h
        End Get
        Set(ByVal value As Single)
            ' Writes only the base height, and an active print value keeps overriding it in the
            ' getter, so a get that follows a set can return a different number.
            _textFontHeight = value
        End Set
    End Property

    ''' <summary>
    ''' フォントの高さの現在値つき印刷用拡張プロパティを取得します。
    ''' </summary>
    Public ReadOnly Property TextFontPrintHeight() As SdoPrintValueScaling
        Get
            ' Exposed so callers can edit the scaling entries; RefreshBefore refreshes it for the
            ' current paper scale before the getter relies on IsValue.
            Return _textFontPrintHeight
        End Get
    End Property

    ''' <summary>
    ''' テキストの指示線の幅をmm単位で取得、設定します。
    ''' </summary>
    Public Property TextDrawerLineWidth() As Single
        Get
            ' Same precedence as TextFontHeight: the print-scaled width when available, otherwise
            ' the stored base width.
            Dim h As Single = _textDrawerLineWidth
            If _textDrawerLinePrintWidth.IsValue Then
                h = _textDrawerLinePrintWidth.Value
            End If
            Return h
        End Get
        Set(ByVal value As Single)
            _textDrawerLineWidth = value
        End Set
    End Property

    ''' <summary>
    ''' テキストの指示線の幅の現在値つき印刷用拡張プロパティを取得します。
    ''' </summary>
    Public ReadOnly Property TextDrawerLinePrintWidth() As SdoPrintValueScaling
        Get
            Return _textDrawerLinePrintWidth
        End Get
    End Property

    ''' <summary>
    ''' テキスト配置左上ピン位置を取得します。
    ''' </summary>
    Public ReadOnly Property TextLeftTopPoint() As SdoPoint
        Get
            Return _textLeftTopPoint
        End Get
    End Property

    ''' <summary>
    ''' テキストのListPen設定を取得します。
    ''' </summary>
    Public ReadOnly Property TextStringFormat() As StringFormat
        Get
            ' Stays Nothing until the first RefreshBefore creates it.
            Return _textStringFormat
        End Get
    End Property

#End Region 'Properties 【Text】


#Region "Properties"

    ''' <summary>
    ''' テキストを取得、設定します。
    ''' </summary>
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            ' Overlong text is cut to SdoConstants.TextMaxLength characters; Nothing is stored
            ' unchanged because the length test is skipped for it.
            If value IsNot Nothing AndAlso value.Length > SdoConstants.TextMaxLength Then
                value = value.Substring(0, SdoConstants.TextMaxLength)
            End If
            _text = value
        End Set
    End Property

#End Region


#Region "Methods 【SdoObject】"

    ''' <summary>
    ''' Copies content rather than styling: the base shape data, the text, the leader visibility
    ''' flag and the leader points. ImportAttr copies the styling.
    ''' </summary>
    Public Overrides Sub Import(ByVal sourceItem As SdoShape)
        MyBase.Import(sourceItem)
        Dim s As SdoTextShape = TryCast(sourceItem, SdoTextShape)
        If s IsNot Nothing Then
            Me.Text = s.Text
            Me.TextDrawerLineDraw = s.TextDrawerLineDraw
            ' The leader points are imported into this shape's own collection object instead of
            ' replacing it with the source's collection.
            Me.TextDrawerLinePoints.Import(s.TextDrawerLinePoints)
        End If
    End Sub

#End Region 'Methods 【SdoObject】


#Region "Methods 【SdoShape】"

    ''' <summary>
    ''' Copies the visual attributes of another text shape and leaves Text, the leader points, their
    ''' draw flag and BasePointMoveLock untouched. A source that is not a SdoTextShape contributes
    ''' only the base attributes.
    ''' </summary>
    Public Overrides Sub ImportAttr(ByVal sourceItem As SdoShape)
        MyBase.ImportAttr(sourceItem)
        Dim s As SdoTextShape = TryCast(sourceItem, SdoTextShape)
        If s IsNot Nothing Then
            With s
                TextColor = .TextColor
                TextFontName = .TextFontName
                ' Raw fields are copied here instead of the effective properties, so the target
                ' receives the source's base height and its print scaling table as two separate
                ' pieces.
                _textFontHeight = ._textFontHeight
                _textFontPrintHeight.Import(._textFontPrintHeight)
                TextFontStyle = .TextFontStyle
                TextHAligin = .TextHAligin
                TextVAligin = .TextVAligin
                TextOrientation = .TextOrientation
                TextMarginLeft = .TextMarginLeft
                TextMarginTop = .TextMarginTop
                TextMarginRight = .TextMarginRight
                TextMarginBottom = .TextMarginBottom
                TextNonAutoSize = .TextNonAutoSize
                TextShrinkToFit = .TextShrinkToFit
                TextDrawerLineColor = .TextDrawerLineColor
                TextDrawerLineStyle = .TextDrawerLineStyle
                _textDrawerLineWidth = ._textDrawerLineWidth
                _textDrawerLinePrintWidth.Import(._textDrawerLinePrintWidth)
                TextDrawerLineType = .TextDrawerLineType
                TextDrawerLineTipType = .TextDrawerLineTipType
                TextDrawerLineSize = .TextDrawerLineSize
                TextDrawerLineAngle = .TextDrawerLineAngle
                IsTextMacro = .IsTextMacro
            End With
        End If
    End Sub

#End Region 'Methods 【SdoShape】


#Region "Methods 【Text】"

    ''' <summary>
    ''' Appends one entry per text attribute to the base data under a fixed key. Byte-sized
    ''' enumerations are stored as a single byte, FontStyle and DashStyle as integers, and the font
    ''' height and leader width as their raw base values. The keys must match those read back in
    ''' Deserialize.
    ''' </summary>
    Public Overrides Function Serialize(ByVal isClipboardCopy As Boolean) As SdoSerializeData
        Dim datas As SdoSerializeData = MyBase.Serialize(isClipboardCopy)
        datas.Add("Text", SerializeTools.ToBytes(Me.Text))
        datas.Add("TextColor", SerializeTools.ToBytes(Me.TextColor))
        datas.Add("TextFontName", SerializeTools.ToBytes(Me.TextFontName))
        datas.Add("TextFontHeight", SerializeTools.ToBytes(_textFontHeight))
        datas.Add("TextFontPrintHeight", _textFontPrintHeight.ToBytes)
        datas.Add("TextFontStyle", SerializeTools.ToBytes(CInt(Me.TextFontStyle)))
        datas.Add("TextHAligin", CByte(Me.TextHAligin))
        datas.Add("TextVAligin", CByte(Me.TextVAligin))
        datas.Add("TextOrientation", CByte(Me.TextOrientation))
        datas.Add("TextMarginLeft", SerializeTools.ToBytes(Me.TextMarginLeft))
        datas.Add("TextMarginTop", SerializeTools.ToBytes(Me.TextMarginTop))
        datas.Add("TextMarginRight", SerializeTools.ToBytes(Me.TextMarginRight))
        datas.Add("TextMarginBottom", SerializeTools.ToBytes(Me.TextMarginBottom))
        datas.Add("TextNonAutoSize", SerializeTools.ToBytes(Me.TextNonAutoSize))
        datas.Add("TextShrinkToFit", SerializeTools.ToBytes(Me.TextShrinkToFit))
        datas.Add("TextDrawerLineDraw", SerializeTools.ToBytes(Me.TextDrawerLineDraw))
        datas.Add("TextDrawerLineColor", SerializeTools.ToBytes(Me.TextDrawerLineColor))
        datas.Add("TextDrawerLineStyle", SerializeTools.ToBytes(CInt(Me.TextDrawerLineStyle)))
        datas.Add("TextDrawerLineWidth", SerializeTools.ToBytes(_textDrawerLineWidth))
        datas.Add("TextDrawerLinePrintWidth", _textDrawerLinePrintWidth.ToBytes)
        datas.Add("TextDrawerLineType", CByte(Me.TextDrawerLineType))
        datas.Add("TextDrawerLineTipType", CByte(Me.TextDrawerLineTipType))
        datas.Add("TextDrawerLinePoints", Me.TextDrawerLinePoints.ToBytes)
        datas.Add("TextDrawerLineBasePointMoveLock", SerializeTools.ToBytes(Me.TextDrawerLineBasePointMoveLock))
        datas.Add("TextDrawerLineSize", SerializeTools.ToBytes(Me.TextDrawerLineSize))
        datas.Add("TextDrawerLineAngle", SerializeTools.ToBytes(Me.TextDrawerLineAngle))
        datas.Add("IsTextMacro", SerializeTools.ToBytes(IsTextMacro))
        Return datas
    End Function

    ''' <summary>
    ''' Each key is optional: a missing entry, or one that is not a byte array, leaves the current
    ''' value (the constructor default or an earlier assignment) in place. Each entry is its own
    ''' byte array, so idx is reset to 0 before every read.
    ''' </summary>
    Protected Overrides Sub Deserialize(ByVal datas As SdoSerializeData)
        MyBase.Deserialize(datas)
        Dim d As Byte() = Nothing
        Dim idx As Integer = 0
        d = TryCast(datas.Item("Text"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.Text = SerializeTools.ToString(d, idx)
        d = TryCast(datas.Item("TextColor"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextColor = SerializeTools.ToColor(d, idx)
        d = TryCast(datas.Item("TextFontName"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextFontName = SerializeTools.ToString(d, idx)
        d = TryCast(datas.Item("TextFontHeight"), Byte())
        idx = 0
        ' Goes through the property setter, which writes only the base height; the print table is
        ' restored separately from its own key just below.
        If d IsNot Nothing Then Me.TextFontHeight = SerializeTools.ToSingle(d, idx)
        d = TryCast(datas.Item("TextFontPrintHeight"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextFontPrintHeight.FromBytes(d, idx)
        d = TryCast(datas.Item("TextFontStyle"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextFontStyle = CType(SerializeTools.ToInteger(d, idx), FontStyle)
        d = TryCast(datas.Item("TextHAligin"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextHAligin = CType(SerializeTools.ToByte(d, idx), SdoTextHAlignTypes)
        d = TryCast(datas.Item("TextVAligin"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextVAligin = CType(SerializeTools.ToByte(d, idx), SdoTextVAlignTypes)
        d = TryCast(datas.Item("TextOrientation"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextOrientation = CType(SerializeTools.ToByte(d, idx), SdoTextOrientationTypes)
        d = TryCast(datas.Item("TextMarginLeft"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextMarginLeft = SerializeTools.ToDouble(d, idx)
        d = TryCast(datas.Item("TextMarginTop"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextMarginTop = SerializeTools.ToDouble(d, idx)
        d = TryCast(datas.Item("TextMarginRight"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextMarginRight = SerializeTools.ToDouble(d, idx)
        d = TryCast(datas.Item("TextMarginBottom"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextMarginBottom = SerializeTools.ToDouble(d, idx)
        d = TryCast(datas.Item("TextNonAutoSize"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextNonAutoSize = SerializeTools.ToBoolean(d, idx)
        d = TryCast(datas.Item("TextShrinkToFit"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextShrinkToFit = SerializeTools.ToBoolean(d, idx)
        d = TryCast(datas.Item("TextDrawerLineDraw"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextDrawerLineDraw = SerializeTools.ToBoolean(d, idx)
        d = TryCast(datas.Item("TextDrawerLineColor"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextDrawerLineColor = SerializeTools.ToColor(d, idx)
        d = TryCast(datas.Item("TextDrawerLineStyle"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextDrawerLineStyle = CType(SerializeTools.ToInteger(d, idx), DashStyle)
        d = TryCast(datas.Item("TextDrawerLineWidth"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextDrawerLineWidth = SerializeTools.ToSingle(d, idx)
        d = TryCast(datas.Item("TextDrawerLinePrintWidth"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextDrawerLinePrintWidth.FromBytes(d, idx)
        d = TryCast(datas.Item("TextDrawerLineType"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextDrawerLineType = CType(SerializeTools.ToByte(d, idx), SdoTextDrawerLineTypes)
        d = TryCast(datas.Item("TextDrawerLineTipType"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextDrawerLineTipType = CType(SerializeTools.ToByte(d, idx), SdoTextDrawerLineTipTypes)
        d = TryCast(datas.Item("TextDrawerLinePoints"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextDrawerLinePoints.FromBytes(d, idx)
        d = TryCast(datas.Item("TextDrawerLineBasePointMoveLock"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextDrawerLineBasePointMoveLock = SerializeTools.ToBoolean(d, idx)
        d = TryCast(datas.Item("TextDrawerLineSize"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextDrawerLineSize = SerializeTools.ToSingle(d, idx)
        d = TryCast(datas.Item("TextDrawerLineAngle"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.TextDrawerLineAngle = SerializeTools.ToDouble(d, idx)
        d = TryCast(datas.Item("IsTextMacro"), Byte())
        idx = 0
        If d IsNot Nothing Then Me.IsTextMacro = SerializeTools.ToBoolean(d, idx)
    End Sub

    ''' <summary>
    ''' 文字のインチ単位での高さを取得します。(指定されたDPIにおけるインチ換算)
    ''' </summary>
    Public Overridable Function GetTextFontSizeInch(ByVal dpi As Single) As Single
        ' Converts the millimetre height to inches by dividing by 25.4; for example, a height of
        ' 5.08 mm gives 0.2 inch.
        Return Me.TextFontHeight / 25.4!
    End Function

    ''' <summary>
    ''' Converts a device pixel height to points at the given dpi (72 points per inch) and snaps the
    ''' result to a 0.75 step. For example, 40 px at 96 dpi is 30 pt, which stays 30.
    ''' </summary>
    Public Shared Function GetTextFontSize(ByVal deviceHeight As Single, ByVal dpi As Single) As Single
        Return AdjustFontSize((deviceHeight * 72.0! / dpi))
    End Function

    Public Shared Function AdjustFontSize(ByVal size As Single) As Single
        ' Rounds to the nearest multiple of 0.75 using Math.Round's default half-to-even rule. For
        ' example, 1.0 becomes 0.75, and 1.125 (exactly 1.5 steps) becomes 1.5.
        size = CSng(Math.Round(size / 0.75) * 0.75)
        ' Sizes that round to zero, such as 0.2, are raised to 0.75, so the result is never below
        ' 0.75.
        If size < 0.75 Then
            size = 0.75
        End If
        Return size
    End Function

    Public Overridable Property TextFontBold() As Boolean
        Get
            ' True only when the Bold bit is set; the other style bits are ignored.
            Return (CInt(Me.TextFontStyle And FontStyle.Bold) = CInt(FontStyle.Bold))
        End Get
        Set(ByVal value As Boolean)
            ' Sets or clears only the Bold bit and keeps the rest; for example, Bold Or Italic set
            ' to False becomes Italic.
            Me.TextFontStyle = CType((If(value, Me.TextFontStyle Or FontStyle.Bold, Me.TextFontStyle And Not FontStyle.Bold)), FontStyle)
        End Set
    End Property
    Public Overridable Property TextFontItalic() As Boolean
        Get
            ' Same bit test and single-bit update as TextFontBold, applied to Italic.
            Return (CInt(Me.TextFontStyle And FontStyle.Italic) = CInt(FontStyle.Italic))
        End Get
        Set(ByVal value As Boolean)
            Me.TextFontStyle = CType((If(value, Me.TextFontStyle Or FontStyle.Italic, Me.TextFontStyle And Not FontStyle.Italic)), FontStyle)
        End Set
    End Property
    Public Overridable Property TextFontStrikethrough() As Boolean
        Get
            ' Same bit test and single-bit update as TextFontBold, applied to Strikeout.
            Return (CInt(Me.TextFontStyle And FontStyle.Strikeout) = CInt(FontStyle.Strikeout))
        End Get
        Set(ByVal value As Boolean)
            Me.TextFontStyle = CType((If(value, Me.TextFontStyle Or FontStyle.Strikeout, Me.TextFontStyle And Not FontStyle.Strikeout)), FontStyle)
        End Set
    End Property
    Public Overridable Property TextFontUnderLine() As Boolean
        Get
            ' Same bit test and single-bit update as TextFontBold, applied to Underline.
            Return (CInt(Me.TextFontStyle And FontStyle.Underline) = CInt(FontStyle.Underline))
        End Get
        Set(ByVal value As Boolean)
            Me.TextFontStyle = CType((If(value, Me.TextFontStyle Or FontStyle.Underline, Me.TextFontStyle And Not FontStyle.Underline)), FontStyle)
        End Set
    End Property

#End Region 'Methods 【Text】


#Region "Methods 【Draw】"

    ''' <summary>
    ''' Renders the text using the state prepared by RefreshBefore. It converts the effective font
    ''' height to device pixels, takes a font from the page cache when the shape has a page, draws
    ''' TextDraw at TextLeftTopPoint rotated about the pin, and finally draws the leader. There are
    ''' three layouts: auto-size text drawn directly, fixed-size text clipped to the box, and
    ''' fixed-size text shrunk until it fits.
    ''' </summary>
    Public Overrides Sub StandardDrawShape(ByVal shape As SdoShape, ByVal d As SdoShapeDrawArgs)
        MyBase.StandardDrawShape(shape, d)
        Dim dev As SdoDevice = d.Device
        Dim s As SdoTextShape = CType(shape, SdoTextShape)

        ' Device pixel height of the effective font. When it is zero or less, the text would be
        ' unreadable, so the Else branch draws only the box outline.
        Dim h As Single = dev.GetDeviceHeight(s.TextFontHeight)
        If h > 0 Then
            Dim font As Font = Nothing
            Dim page As SdoPage = s.OwnerCollection.Page
            If page IsNot Nothing Then
                ' The cache key joins the font name, the pixel height and the style value with
                ' line feeds, so a difference in any of the three gives a separate cached Font.
                Dim key As String = s.TextFontName & vbLf & h.ToString() & vbLf & CInt(s.TextFontStyle).ToString()
                If page.TextFontCacheDic.ContainsKey(key) Then
                    font = page.TextFontCacheDic.Item(key)
                Else
                    font = New Font(s.TextFontName, h, s.TextFontStyle, GraphicsUnit.Pixel)
                    ' A font added to the page cache is shared with other shapes that use the same
                    ' key and must not be disposed here; pageFont below records which instance
                    ' that is.
                    page.TextFontCacheDic.Add(key, font)
                End If
            Else
                ' Without a page there is no cache, so this font belongs to this call alone and is
                ' disposed at the end.
                font = New Font(s.TextFontName, h, s.TextFontStyle, GraphicsUnit.Pixel)
            End If
            ' Nothing when there is no page, so the final IsNot test then disposes the locally
            ' created font.
            Dim pageFont As Font = If(page IsNot Nothing, font, Nothing)
            Dim textBrush As Brush = s.CreateTextBrush(d)
            Dim leftBottom As SdoPoint = s.GetLeftBottomPoint
            If s.TextNonAutoSize Then
                Dim leftTop As Point = dev.GetDevicePoint(s.TextLeftTopPoint)
                If s.TextShrinkToFit Then
                    ' The available device size is the box minus all four margins. When either
                    ' dimension is zero or negative, drawFontHeight stays 0 and nothing is drawn.
                    Dim sz As Size = dev.GetDeviceSize(s.Width - s.TextMarginLeft - s.TextMarginRight, s.Height - s.TextMarginTop - s.TextMarginBottom)
                    Dim drawFontHeight As Single = 0
                    If sz.Width > 0 AndAlso sz.Height > 0 Then
                        drawFontHeight = h
                        Dim defFont As Font = font
                        Do
                            ' Measured without a width limit, so the check below compares the
                            ' unwrapped text extent against the box.
                            Dim drawSize As SizeF = dev.Graph.MeasureString(s.TextDraw, font, Integer.MaxValue, s.TextStringFormat)
                            If drawSize.Width <= sz.Width AndAlso drawSize.Height <= sz.Height Then Exit Do
                            ' Each step lowers the pixel height by 0.75, for example from 12 to
                            ' 11.25 to 10.5, until the text fits. Reaching 0.75 or less ends the
                            ' loop, and that height is not drawn.
                            drawFontHeight = drawFontHeight - 0.75!
                            If drawFontHeight <= 0.75 Then Exit Do
                            ' The starting font may belong to the page cache, which other shapes
                            ' reuse. Only fonts not taken from the page cache may be disposed.
                            If font IsNot pageFont Then font.Dispose()
                            font = New Font(s.TextFontName, drawFontHeight, s.TextFontStyle, GraphicsUnit.Pixel)
                        Loop
                    End If
                    ' Draws only when drawFontHeight is above 0.75. A fit at the starting size
                    ' keeps drawFontHeight equal to h, so a starting height of 0.75 pixel or less
                    ' is not drawn either.
                    If drawFontHeight > 0.75 Then
                        If s.Angle = 0 Then
                            dev.Graph.DrawString(s.TextDraw, font, textBrush, leftTop, s.TextStringFormat)
                        Else
                            ' Rotates around the pin's device point: the three Prepend calls move
                            ' the pin to the origin, rotate by the negated Angle and move back.
                            ' The saved matrix is put back afterwards, so later drawing on the
                            ' same Graphics is not rotated.
                            Dim matrix As Matrix = dev.Graph.Transform
                            Dim p As Point = dev.GetDevicePoint(s.Pin)
                            dev.Graph.TranslateTransform(p.X, p.Y, MatrixOrder.Prepend)
                            dev.Graph.RotateTransform(-s.Angle, MatrixOrder.Prepend)
                            dev.Graph.TranslateTransform(-p.X, -p.Y, MatrixOrder.Prepend)
                            dev.Graph.DrawString(s.TextDraw, font, textBrush, leftTop, s.TextStringFormat)
                            dev.Graph.Transform = matrix
                        End If
                    End If
                Else
                    ' Without shrinking, overflowing text is hidden by clipping to the polygon
                    ' through the four WorkDatas corners that RefreshBefore adds, closed by
                    ' repeating the first corner.
                    Dim clipPoints As New List(Of Point)
                    clipPoints.Add(dev.GetDevicePoint(s.WorkDatas.Item(0)))
                    clipPoints.Add(dev.GetDevicePoint(s.WorkDatas.Item(1)))
                    clipPoints.Add(dev.GetDevicePoint(s.WorkDatas.Item(2)))
                    clipPoints.Add(dev.GetDevicePoint(s.WorkDatas.Item(3)))
                    clipPoints.Add(clipPoints(0))
                    Dim path As New GraphicsPath
                    path.AddPolygon(clipPoints.ToArray)
                    dev.Graph.SetClip(path)
                    If s.Angle = 0 Then
                        dev.Graph.DrawString(s.TextDraw, font, textBrush, leftTop, s.TextStringFormat)
                    Else
                        ' Same pin-centred rotation and matrix restore as in the shrink branch.
                        Dim matrix As Matrix = dev.Graph.Transform
                        Dim p As Point = dev.GetDevicePoint(s.Pin)
                        dev.Graph.TranslateTransform(p.X, p.Y, MatrixOrder.Prepend)
                        dev.Graph.RotateTransform(-s.Angle, MatrixOrder.Prepend)
                        dev.Graph.TranslateTransform(-p.X, -p.Y, MatrixOrder.Prepend)
                        dev.Graph.DrawString(s.TextDraw, font, textBrush, leftTop, s.TextStringFormat)
                        dev.Graph.Transform = matrix
                    End If
                    ' The clip is reset and the path disposed after drawing, so the clip does not
                    ' carry over to whatever is drawn next.
                    dev.Graph.ResetClip()
                    path.Dispose()
                End If
            Else
                ' Auto-size text was measured to fit its box in RefreshBefore, so it is drawn
                ' without clipping or shrinking.
                Dim leftTop As Point = dev.GetDevicePoint(s.TextLeftTopPoint)
                If s.Angle = 0 Then
                    dev.Graph.DrawString(s.TextDraw, font, textBrush, leftTop, s.TextStringFormat)
                Else
                    ' Same pin-centred rotation and matrix restore as in the other branches.
                    Dim matrix As Matrix = dev.Graph.Transform
                    Dim p As Point = dev.GetDevicePoint(s.Pin)
                    dev.Graph.TranslateTransform(p.X, p.Y, MatrixOrder.Prepend)
                    dev.Graph.RotateTransform(-s.Angle, MatrixOrder.Prepend)
                    dev.Graph.TranslateTransform(-p.X, -p.Y, MatrixOrder.Prepend)
                    dev.Graph.DrawString(s.TextDraw, font, textBrush, leftTop, s.TextStringFormat)
                    dev.Graph.Transform = matrix
                End If
            End If
            ' The brush is created for each draw and disposed here. The font is disposed unless it
            ' is the cached page instance, which covers both a font created by shrinking and a
            ' font made without a page.
            textBrush.Dispose()
            If font IsNot pageFont Then font.Dispose()
        Else
            ' Fallback for text too small to render: the box outline is traced in the text colour
            ' with a solid pen of width 0, unless the base shape already draws a border. The first
            ' corner is appended again to close the loop.
            If Not s.LineDraw AndAlso s.WorkDatas.Count >= 2 Then
                Dim pen As SdoDrawPen = s.CreateDrawPen(d, s.TextColor, DashStyle.Solid, 0)
                Dim points As SdoPointCollection = New SdoPointCollection(s.WorkDatas)
                points.Add(s.WorkDatas.Item(0))
                dev.DrawLines(pen.Pen, points)
                pen.Dispose()
            End If
        End If
        ' The leader is drawn in both branches, so it still shows when the text itself is too
        ' small to draw.
        If s.TextDrawerLineDraw Then
            s.DrawTextDrawerLine(d)
        End If
    End Sub

    ''' <summary>
    ''' Chooses the text colour in order of priority: the draw arguments' ShapeColor, then the
    ''' layer's DrawColor, then TextColor. After gray-scale conversion for monochrome output, pure
    ''' black becomes white on dark paper and pure white becomes black on light paper, so the text
    ''' keeps its contrast; other colours are left unchanged.
    ''' </summary>
    Public Function CreateTextBrush(ByVal d As SdoShapeDrawArgs) As Brush
        Dim c As Color = Me.TextColor
        If Not SdoTools.IsColorEmpty(d.ShapeColor) Then
            c = d.ShapeColor
        ElseIf Not SdoTools.IsColorEmpty(Me.Layer.DrawColor) Then
            c = Me.Layer.DrawColor
        End If
        If d.Monochrome Then c = SdoTools.ConvGrayScaleColor(c)
        If Not SdoTools.IsColorEmpty(c) Then
            ' The comparison uses the ARGB value, so only fully opaque black or white is swapped;
            ' an empty colour skips this step.
            Select Case c.ToArgb
                Case Color.Black.ToArgb
                    If d.PaperColorRightDarkMode = SdoColorRightDarkModes.Dark Then
                        c = Color.White
                    End If
                Case Color.White.ToArgb
                    If d.PaperColorRightDarkMode = SdoColorRightDarkModes.Light Then
                        c = Color.Black
                    End If
            End Select
        End If
        Return New SolidBrush(c)
    End Function

    Public Overridable Sub DrawTextDrawerLine(ByVal d As SdoShapeDrawArgs)
        ' Nothing is drawn when the leader is off or has fewer than two points, which is also the
        ' case after GetTextDrawerLinePoints collapsed it to a base point inside the text box.
        If Not Me.TextDrawerLineDraw OrElse Me.TextDrawerLinePoints.Count < 2 Then Exit Sub
        Dim pen As SdoDrawPen = Me.CreateDrawPen(d, Me.TextDrawerLineColor, Me.TextDrawerLineStyle, Me.TextDrawerLineWidth)
        d.Device.DrawLines(pen.Pen, Me.TextDrawerLinePoints)
        Select Case Me.TextDrawerLineTipType
            Case SdoTextDrawerLineTipTypes.OpenArrow, SdoTextDrawerLineTipTypes.FillArrow
                ' The arrow points come back as the tip followed by the two side ends. Both arrow
                ' types draw the two sides, and FillArrow also fills the triangle and draws its
                ' base from point 1 to point 2.
                Dim linePoints As SdoPointCollection = Me.GetTextDrawerLineArrowPoints(Me.TextDrawerLinePoints, Me.TextDrawerLineSize, Me.TextDrawerLineAngle)
                If Me.TextDrawerLineTipType = SdoTextDrawerLineTipTypes.FillArrow Then
                    Dim b As New SolidBrush(pen.Pen.Color)
                    d.Device.FillPolygon(b, linePoints)
                    b.Dispose()
                    d.Device.DrawLine(pen.Pen, linePoints.Item(1), linePoints.Item(2))
                End If
                d.Device.DrawLine(pen.Pen, linePoints.Item(0), linePoints.Item(1))
                d.Device.DrawLine(pen.Pen, linePoints.Item(0), linePoints.Item(2))
        End Select
        pen.Dispose()
    End Sub

    ''' <summary>
    ''' Rubber-band preview while the shape is dragged: the rectangle outline is drawn offset, and
    ''' the leader is re-fitted on new collections built from the work corners and leader points,
    ''' then drawn with the preview pen.
    ''' </summary>
    Protected Overrides Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
        DrawMovingRectType(d, offsetX, offsetY)
        If Me.TextDrawerLineDraw Then
            Dim wp As New SdoPointCollection(Me.WorkDatas)
            wp.Offset(offsetX, offsetY)
            Dim lp As New SdoPointCollection(Me.TextDrawerLinePoints)
            ' With the lock off, the base point moves with the shape, as in MoveOffset; with it
            ' on, the base point stays put and only the attached end is re-fitted.
            If Me.TextDrawerLineBasePointMoveLock = False Then
                lp.Item(0).Offset(offsetX, offsetY)
            End If
            Me.GetTextDrawerLinePoints(wp, Me.TextDrawerLineType, lp)
            If lp.Count >= 2 Then
                d.Device.DrawLines(d.DrawPen, lp)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fixed-size text uses the rectangle-type handle preview. Auto-size text previews only the
    ''' move handle and the 調整点 handle; other handle types draw nothing here.
    ''' </summary>
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
        If Me.TextNonAutoSize Then
            MyBase.DrawEditHandleMovingOfRectType(d, editHandle, offsetX, offsetY)
        Else
            If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
                Me.DrawMoving(d, offsetX, offsetY)
            Else
                Dim wd As SdoDevice = d.Device
                If editHandle.HandleType = SdoShapeEditHandleTypes.調整点 Then
                    ' Previews the leader with its base point shifted by the offset and the rest
                    ' re-fitted to the unchanged text corners, drawing each segment between
                    ' consecutive points.
                    Dim lp As SdoPointCollection = New SdoPointCollection(Me.TextDrawerLinePoints)
                    lp.Item(0).Offset(offsetX, offsetY)
                    Me.GetTextDrawerLinePoints(Me.WorkDatas, Me.TextDrawerLineType, lp)
                    With lp
                        Dim i As Integer = 0
                        Do While i <= .Count - 2
                            wd.DrawLine(d.DrawPen, .Item(i), .Item(i + 1))
                            i = i + 1
                        Loop
                    End With
                End If
            End If
        End If
    End Sub

#End Region 'Methods 【Draw】


#Region "Methods 【Editing】"

    ''' <summary>
    ''' Applies a finished handle drag. Fixed-size text takes its width, height and pin from the
    ''' base rectangle calculation. Auto-size text handles moving the whole shape or moving the
    ''' leader base point, after which the attached part of the leader is re-fitted to the current
    ''' corners.
    ''' </summary>
    Public Overrides Sub MoveHandleOffset(ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
        If Me.TextNonAutoSize Then
            Dim v As SdoRectangleShape.EditHandleMovedValues = MyBase.GetEditHandleMovedValuesOfRectType(editHandle, offsetX, offsetY)
            Me.Width = v.Width
            Me.Height = v.Height
            _pin = New SdoPoint(v.Pin)
        Else
            If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
                Me.MoveOffset(offsetX, offsetY)
            ElseIf editHandle.HandleType = SdoShapeEditHandleTypes.調整点 Then
                With Me.TextDrawerLinePoints.Item(0)
                    .X += offsetX
                    .Y += offsetY
                End With
                Me.GetTextDrawerLinePoints(Me.WorkDatas, Me.TextDrawerLineType, Me.TextDrawerLinePoints)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the arrow head at item 0 of the given points. A point targetSize away from the tip
    ''' along the X axis is rotated about the tip to the angle of the line from the tip to item 1,
    ''' plus and minus half of targetAngle in radians. For example, targetAngle 60 on a line at
    ''' angle 0 gives sides at +30 and -30 degrees. At least two points are needed.
    ''' </summary>
    Public Function GetTextDrawerLineArrowPoints(ByVal targetPoints As SdoPointCollection, ByVal targetSize As Single, ByVal targetAngle As Double) As SdoPointCollection
        Dim pts As New SdoPointCollection
        pts.Add(targetPoints.Item(0))
        Dim r As Double = SdoMath.Radians(targetAngle / 2)
        Dim p As SdoPoint = targetPoints.Item(1)
        Dim ang As Double = SdoTools.GetLineAngle(pts.Item(0), p)
        p.X = pts.Item(0).X + targetSize
        p.Y = pts.Item(0).Y
        pts.Add(SdoTools.GetRotationPoint(p, pts.Item(0), ang + r))
        pts.Add(SdoTools.GetRotationPoint(p, pts.Item(0), ang - r))
        Return pts
    End Function

    ''' <summary>
    ''' 指定された中心座標と、相対角度によって図形を回転し、子図形も含めて連動的に移動します。
    ''' </summary>
    ''' <param name="center">回転の中心座標の指定</param>
    ''' <param name="relativeAngleRadians">回転角度の指定</param>
    Friend Overrides Sub RotationRelative(ByVal center As SdoPoint, ByVal relativeAngleRadians As Double)
        ' Children not marked ParentAsync are rotated first about the same centre and refreshed,
        ' so they follow this shape.
        For Each key As Integer In Me.ChildShapeKeys
            Dim childShape As SdoShape = _ownerCollection.Item(key)
            If childShape.ParentAsync = False Then
                childShape.RotationRelative(center, relativeAngleRadians)
                childShape.Refresh()
            End If
        Next
        ' The pin and the leader points are rotated only when the shape has some width or height,
        ' and the angle also needs this shape to be non-ParentAsync. A zero-by-zero shape keeps
        ' its pin, angle and leader unchanged, while the function points below rotate in either
        ' case.
        If Me.Width <> 0 OrElse Me.Height <> 0 Then
            _pin = SdoTools.GetRotationPoint(_pin, center, relativeAngleRadians)
            If Me.ParentAsync = False Then
                ' The summed radians go through SdoMath.RepairRadians, and the degree value is
                ' derived from that result so the two stay consistent.
                _angleRadians = SdoMath.RepairRadians(_angleRadians + relativeAngleRadians)
                _angle = SdoMath.Degrees(_angleRadians)
            End If
            With Me.TextDrawerLinePoints
                Dim i As Integer = 0
                Do While i <= .Count - 1
                    .Item(i) = SdoTools.GetRotationPoint(.Item(i), center, relativeAngleRadians)
                    i = i + 1
                Loop
            End With
        End If
        Dim h As Integer = 0
        Do While h <= Me.FunctionPoints.Count - 1
            Me.FunctionPoints(h).Location = SdoTools.GetRotationPoint(Me.FunctionPoints(h).Location, center, relativeAngleRadians)
            h = h + 1
        Loop
    End Sub

    ''' <summary>
    ''' Mirrors the shape across the vertical line x = pinX: each X becomes 2 * pinX - X, rounded
    ''' with SdoPoint.GetRoundPointValue. For example, pinX 10 and X 13 give 7.
    ''' </summary>
    Public Overrides Sub ReverseHorizon(ByVal pinX As Double, Optional ByVal ignoreSync As Boolean = False)
        For Each key As Integer In Me.ChildShapeKeys
            Dim childShape As SdoShape = _ownerCollection.Item(key)
            If childShape.ParentAsync = False Then
                childShape.ReverseHorizon(pinX, False)
                childShape.Refresh()
            End If
        Next
        _pin.X = SdoPoint.GetRoundPointValue(pinX * 2 - _pin.X)
        ' The angle and pin side flip for a top-level shape, for a child not marked ParentAsync,
        ' or when ignoreSync is set. The angle is negated and left pins become right pins and
        ' back; pin types not listed, such as CenterTop, stay unchanged.
        If Me.ParentShapeKey = -1 OrElse Me.ParentAsync = False OrElse ignoreSync Then
            _angle = SdoTools.RoundAngleDegrees(SdoMath.RepairDegrees(-_angle))
            _angleRadians = SdoMath.Radians(_angle)
            Select Case _pinType
                Case SdoShapePinTypes.LeftTop
                    _pinType = SdoShapePinTypes.RightTop
                Case SdoShapePinTypes.LeftMiddle
                    _pinType = SdoShapePinTypes.RightMiddle
                Case SdoShapePinTypes.LeftBottom
                    _pinType = SdoShapePinTypes.RightBottom
                Case SdoShapePinTypes.RightTop
                    _pinType = SdoShapePinTypes.LeftTop
                Case SdoShapePinTypes.RightMiddle
                    _pinType = SdoShapePinTypes.LeftMiddle
                Case SdoShapePinTypes.RightBottom
                    _pinType = SdoShapePinTypes.LeftBottom
            End Select
        End If
        ' The leader and function points are mirrored whether or not the angle changed, so the
        ' leader stays attached in the mirrored position.
        With Me.TextDrawerLinePoints
            Dim i As Integer = 0
            Do While i <= .Count - 1
                .Item(i).X = SdoPoint.GetRoundPointValue(pinX * 2 - .Item(i).X)
                i = i + 1
            Loop
        End With
        Dim h As Integer = 0
        Do While h <= Me.FunctionPoints.Count - 1
            Me.FunctionPoints(h).Location.X = SdoPoint.GetRoundPointValue(pinX * 2 - Me.FunctionPoints(h).Location.X)
            h = h + 1
        Loop
    End Sub

    ''' <summary>
    ''' Same as ReverseHorizon but across the horizontal line y = pinY: top and bottom pin types
    ''' swap, and types not listed, such as the Middle ones, stay unchanged.
    ''' </summary>
    Public Overrides Sub ReverseVertical(ByVal pinY As Double, Optional ByVal ignoreSync As Boolean = False)
        For Each key As Integer In Me.ChildShapeKeys
            Dim childShape As SdoShape = _ownerCollection.Item(key)
            If childShape.ParentAsync = False Then
                childShape.ReverseVertical(pinY, False)
                childShape.Refresh()
            End If
        Next
        _pin.Y = SdoPoint.GetRoundPointValue(pinY * 2 - _pin.Y)
        If Me.ParentShapeKey = -1 OrElse Me.ParentAsync = False OrElse ignoreSync Then
            _angle = SdoTools.RoundAngleDegrees(SdoMath.RepairDegrees(-_angle))
            _angleRadians = SdoMath.Radians(_angle)
            Select Case _pinType
                Case SdoShapePinTypes.LeftTop
                    _pinType = SdoShapePinTypes.LeftBottom
                Case SdoShapePinTypes.LeftBottom
                    _pinType = SdoShapePinTypes.LeftTop
                Case SdoShapePinTypes.CenterTop
                    _pinType = SdoShapePinTypes.CenterBottom
                Case SdoShapePinTypes.CenterBottom
                    _pinType = SdoShapePinTypes.CenterTop
                Case SdoShapePinTypes.RightTop
                    _pinType = SdoShapePinTypes.RightBottom
                Case SdoShapePinTypes.RightBottom
                    _pinType = SdoShapePinTypes.RightTop
            End Select
        End If
        With Me.TextDrawerLinePoints
            Dim i As Integer = 0
            Do While i <= .Count - 1
                .Item(i).Y = SdoPoint.GetRoundPointValue(pinY * 2 - .Item(i).Y)
                i = i + 1
            Loop
        End With
        Dim h As Integer = 0
        Do While h <= Me.FunctionPoints.Count - 1
            Me.FunctionPoints(h).Location.Y = SdoPoint.GetRoundPointValue(pinY * 2 - Me.FunctionPoints(h).Location.Y)
            h = h + 1
        Loop
    End Sub

    ''' <summary>
    ''' オブジェクトを移動します。
    ''' </summary>
    ''' <param name="offsetX">移動するx方向の差分</param>
    ''' <param name="offsetY">移動するy方向の差分</param>
    ''' <param name="isChildMove">子図形も移動するか否かのフラグ</param>
    Public Overrides Sub MoveOffset(ByVal offsetX As Double, ByVal offsetY As Double, ByVal isChildMove As Boolean)
        ' Children are shifted only when isChildMove is True, and each is refreshed straight
        ' after, so its derived data follows.
        If isChildMove Then
            For Each key As Integer In Me.ChildShapeKeys
                Dim cs As SdoShape = Me._ownerCollection(key)
                cs.MoveOffset(offsetX, offsetY)
                cs.Refresh()
            Next
        End If
        _pin.X += offsetX
        _pin.Y += offsetY
        ' Starting at index 1 skips the base point while BasePointMoveLock is set. For example,
        ' with three leader points only items 1 and 2 move, and the leader stretches back to the
        ' fixed base.
        Dim p As Integer = If(Me.TextDrawerLineBasePointMoveLock, 1, 0)
        With Me.TextDrawerLinePoints
            Dim i As Integer = p
            Do While i <= .Count - 1
                .Item(i).X += offsetX
                .Item(i).Y += offsetY
                i = i + 1
            Loop
        End With
        Dim h As Integer = 0
        Do While h <= Me.FunctionPoints.Count - 1
            With Me.FunctionPoints(h).Location
                .X += offsetX
                .Y += offsetY
            End With
            h = h + 1
        Loop
    End Sub

#End Region 'Methods 【Editing】


#Region "Methods 【Search】"

    ''' <summary>
    ''' Region hit test for visible layers: the shape is hit when its bounds pass the base region
    ''' check and either RectInRegion succeeds or, with the leader shown, the first leader segment
    ''' crosses the search rectangle. Later segments are not tested.
    ''' </summary>
    Public Overrides Function SearchOfVisible(ByRef searchRectOptimize As SdoRectRegion) As Boolean
        Dim result As Boolean = False
        If Me.Layer.Visible AndAlso Me.ContainsRectRegion(searchRectOptimize) Then
            If Me.RectInRegion(searchRectOptimize) Then
                result = True
            Else
                If Me.TextDrawerLineDraw Then
                    With Me.TextDrawerLinePoints
                        If .Count >= 2 Then
                            If SdoTools.LineInRect(searchRectOptimize, .Item(0), .Item(1)) Then
                                result = True
                            End If
                        End If
                    End With
                End If
            End If
        End If
        Return result
    End Function

    Public Overrides Function SearchPointTip(ByRef searchPoint As SdoPoint, ByRef returnp As SdoPoint) As Boolean
        Dim result As Boolean = False
        returnp = searchPoint
        If Me.Layer.CanPointSearch = False Then
            Return result
        End If
        ' Converts the pixel hit margin into world units separately for X and Y, so the snap
        ' square keeps the same size on screen at any zoom.
        Dim pw As Double = Me.Page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestTipPointMarginPixel)
        Dim ph As Double = Me.Page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestTipPointMarginPixel)
        Dim rr As New SdoRectRegion(searchPoint.X - pw, searchPoint.Y - ph, searchPoint.X + pw, searchPoint.Y + ph)
        ' Returns the first work corner that falls inside the square around the search point;
        ' failing that, with the leader shown, its base point. returnp stays equal to searchPoint
        ' when nothing is hit.
        With Me.WorkDatas
            Dim i As Integer = 0
            Do While i <= .Count - 1
                If SdoTools.PointInRect(rr, .Item(i).X, .Item(i).Y) Then
                    returnp = .Item(i)
                    result = True
                    Exit Do
                End If
                i = i + 1
            Loop
        End With
        If result = False AndAlso Me.TextDrawerLineDraw AndAlso Me.TextDrawerLinePoints.Count > 0 Then
            If SdoTools.PointInRect(rr, Me.TextDrawerLinePoints.Item(0).X, Me.TextDrawerLinePoints.Item(0).Y) Then
                returnp = Me.TextDrawerLinePoints.Item(0)
                result = True
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Fits the leader to a text box given as four corners in the order RefreshBefore adds them: 0
    ''' is the left-bottom point, 1 adds Width, 2 adds Width and Height, and 3 adds Height. The base
    ''' point is item 0 of linePoints, or the pin when the list is empty. A base point inside the
    ''' box collapses the leader to that single point, which draws nothing.
    ''' </summary>
    Public Sub GetTextDrawerLinePoints(ByVal textWorkPoints As SdoPointCollection, ByVal lineType As SdoTextDrawerLineTypes, ByRef linePoints As SdoPointCollection)
        Select Case lineType
            Case SdoTextDrawerLineTypes.UnderLine
                Dim tp As SdoPoint = If(linePoints.Count = 0, MyBase.Pin, linePoints.Item(0))
                If SdoTools.PointInPolygon(textWorkPoints, tp.X, tp.Y) Then
                    linePoints.Clear()
                    linePoints.Add(tp)
                    Exit Sub
                End If
                linePoints.Clear(0)
                linePoints.Add(tp)
                Dim min As Double = 0, mini As Integer = 0, r As Double
                ' Finds the corner closest to the base point. The i = 0 test seeds min, so a tie
                ' keeps the lower index.
                For i As Integer = 0 To textWorkPoints.Count - 1
                    r = SdoTools.GetPointDistance(textWorkPoints.Item(i).X, textWorkPoints.Item(i).Y, tp.X, tp.Y)
                    If r < min OrElse i = 0 Then mini = i : min = r
                Next i
                ' Nearest corner 0 or 1 gives the base, that corner, then the other corner of edge
                ' 0-1, so the line underlines that edge.
                Select Case mini
                    Case 0
                        linePoints.Add(textWorkPoints.Item(0))
                        linePoints.Add(textWorkPoints.Item(1))
                    Case 1
                        linePoints.Add(textWorkPoints.Item(1))
                        linePoints.Add(textWorkPoints.Item(0))
                    ' Nearest corner 2 still goes via corner 1 to corner 0. When the line from the
                    ' base to corner 1 meets edge 2-3, the middle point is replaced by one lying
                    ' min away from corner 1 in the direction from corner 0 to corner 1.
                    Case 2
                        linePoints.Add(textWorkPoints.Item(1))
                        linePoints.Add(textWorkPoints.Item(0))
                        Dim cp As New SdoPoint
                        If SdoTools.GetLineIntersectPoint(tp, textWorkPoints.Item(1), textWorkPoints.Item(2), textWorkPoints.Item(3), cp) Then
                            Dim a As Double = SdoTools.GetLineAngle(tp, textWorkPoints.Item(2)) - SdoTools.GetLineAngle(textWorkPoints.Item(2), textWorkPoints.Item(1))
                            If a < 0 Then a += Math.PI * 2
                            ' min is the tangent of the angle difference times the length of edge
                            ' 2-1, capped at the length of edge 0-1; for example, a computed 30
                            ' with a 20 long edge 0-1 is cut to 20.
                            min = Math.Abs(Math.Tan(a) * SdoTools.GetPointDistance(textWorkPoints.Item(2), textWorkPoints.Item(1)))
                            Dim mr As Double = SdoTools.GetPointDistance(textWorkPoints.Item(0), textWorkPoints.Item(1))
                            If min > mr Then min = mr
                            linePoints.Item(1) = SdoTools.GetRotationPoint(New SdoPoint(textWorkPoints.Item(1).X + min, textWorkPoints.Item(1).Y), textWorkPoints.Item(1), SdoTools.GetLineAngle(textWorkPoints.Item(0), textWorkPoints.Item(1)))
                        End If
                    ' Nearest corner 3 mirrors case 2 on the other side: base, corner 0, then
                    ' corner 1. When the line from the base to corner 0 meets edge 2-3, the middle
                    ' point moves to min away from corner 0 in the direction from corner 1 to
                    ' corner 0.
                    Case Else
                        linePoints.Add(textWorkPoints.Item(0))
                        linePoints.Add(textWorkPoints.Item(1))
                        Dim cp As New SdoPoint
                        If SdoTools.GetLineIntersectPoint(tp, textWorkPoints.Item(0), textWorkPoints.Item(2), textWorkPoints.Item(3), cp) Then
                            Dim a As Double = SdoTools.GetLineAngle(textWorkPoints.Item(3), textWorkPoints.Item(0)) - SdoTools.GetLineAngle(tp, textWorkPoints.Item(3))
                            If a < 0 Then a += Math.PI * 2
                            min = Math.Abs(Math.Tan(a) * SdoTools.GetPointDistance(textWorkPoints.Item(3), textWorkPoints.Item(0)))
                            Dim mr As Double = SdoTools.GetPointDistance(textWorkPoints.Item(0), textWorkPoints.Item(1))
                            If min > mr Then min = mr
                            linePoints.Item(1) = SdoTools.GetRotationPoint(New SdoPoint(textWorkPoints.Item(0).X + min, textWorkPoints.Item(0).Y), textWorkPoints.Item(0), SdoTools.GetLineAngle(textWorkPoints.Item(1), textWorkPoints.Item(0)))
                        End If
                End Select
            ' Center: the leader points from the base toward the box centre, found where diagonals
            ' 0-2 and 1-3 cross, and ends where it first meets a box edge.
            Case SdoTextDrawerLineTypes.Center
                Dim cen As New SdoPoint
                SdoTools.GetLineIntersectPoint(textWorkPoints.Item(0), textWorkPoints.Item(2), textWorkPoints.Item(1), textWorkPoints.Item(3), cen)
                Dim tp As New SdoPoint
                tp = If(linePoints.Count = 0, MyBase.Pin, linePoints.Item(0))
                If SdoTools.PointInPolygon(textWorkPoints, tp.X, tp.Y) Then
                    linePoints.Clear()
                    linePoints.Add(tp)
                Else
                    linePoints.Clear()
                    linePoints.Add(tp)
                    ' Both points start at the base. The loop walks edges 3-0, 0-1, 1-2 and 2-3 by
                    ' keeping idx one step behind i, and the first edge that crosses the
                    ' centre-to-base line gives the end point. If no edge crosses, the leader
                    ' stays as two copies of the base point.
                    linePoints.Add(tp)
                    Dim idx As Integer = textWorkPoints.Count - 1
                    For i As Integer = 0 To textWorkPoints.Count - 1
                        Dim ip As New SdoPoint
                        If SdoTools.GetLineIntersectPoint(textWorkPoints.Item(idx), textWorkPoints.Item(i), cen, tp, ip) Then
                            linePoints.Item(1) = ip
                            Exit For
                        End If
                        idx = i
                    Next
                End If
        End Select
    End Sub

#End Region 'Methods 【Search】


#Region "Methods 【Refresh】"

    ''' <summary>
    ''' Scales about pin in this order: children first, then the rectangle through
    ''' ChangeScaleSubForRectType, then the font height and the leader and function points.
    ''' </summary>
    Public Overrides Sub ChangeScale(ByVal pin As SdoPoint, ByVal scaleXValue As Double, ByVal scaleYValue As Double)
        For Each key As Integer In Me.ChildShapeKeys
            Dim childShape As SdoShape = _ownerCollection.Item(key)
            childShape.ChangeScale(pin, scaleXValue, scaleYValue)
            childShape.Refresh()
        Next
        MyBase.ChangeScaleSubForRectType(pin, scaleXValue, scaleYValue)
        ' The font height follows only the vertical factor and is written back as the base height;
        ' for example, 5 mm with scaleYValue 2 becomes 10 mm.
        Me.TextFontHeight = CSng(Me.TextFontHeight * scaleYValue)
        With Me.TextDrawerLinePoints
            Dim i As Integer = 0
            Do While i <= .Count - 1
                ' Each point moves relative to pin as x' = pin.X + (x - pin.X) * scaleXValue; for
                ' example, pin.X 10, x 15 and factor 2 give 20.
                .Item(i).X = pin.X + (.Item(i).X - pin.X) * scaleXValue
                .Item(i).Y = pin.Y + (.Item(i).Y - pin.Y) * scaleYValue
                i = i + 1
            Loop
        End With
        Dim h As Integer = 0
        Do While h <= Me.FunctionPoints.Count - 1
            Me.FunctionPoints(h).Location.X = pin.X + (Me.FunctionPoints(h).Location.X - pin.X) * scaleXValue
            Me.FunctionPoints(h).Location.Y = pin.Y + (Me.FunctionPoints(h).Location.Y - pin.Y) * scaleYValue
            h = h + 1
        Loop
    End Sub

    Protected Overrides Function GetRectRegion(Optional ByVal isLineWidth As Boolean = False) As SdoRectRegion
        ' Starts from the bounds of the work corners, widened by LineWidth only when isLineWidth
        ' is requested.
        Dim r As SdoRectRegion = Me.WorkDatas.GetRectRegion(If(isLineWidth, Me.LineWidth, 0))
        ' With the leader shown, the bounds grow to include every leader point, plus half the
        ' leader width on each side when widths are requested; for example, width 0.5 adds 0.25.
        If Me.TextDrawerLineDraw Then
            With Me.TextDrawerLinePoints
                Dim i As Integer = 0
                Do While i <= .Count - 1
                    If .Item(i).X < r.X1 Then r.X1 = .Item(i).X
                    If .Item(i).Y < r.Y1 Then r.Y1 = .Item(i).Y
                    If .Item(i).X > r.X2 Then r.X2 = .Item(i).X
                    If .Item(i).Y > r.Y2 Then r.Y2 = .Item(i).Y
                    i = i + 1
                Loop
            End With
            If isLineWidth AndAlso Me.TextDrawerLineWidth <> 0 Then
                Dim m As Double = Me.TextDrawerLineWidth / 2
                r.X1 -= m
                r.Y1 -= m
                r.X2 += m
                r.Y2 += m
            End If
        End If
        r.Optimize()
        Return r
    End Function

    ''' <summary>
    ''' 編集用コントロールポイントを作成します。
    ''' </summary>
    Public Overrides Sub CreateEditHandles()
        ' The handle collection is created once and reused. The rectangle handles are added first,
        ' then the leader base handle, then the connection handles.
        If _editHandles Is Nothing Then _editHandles = New SdoShapeEditHandleCollection
        MyBase.CreateEditHandlesOfRectType(Not Me.TextNonAutoSize)
        If Me.TextDrawerLineDraw AndAlso Me.TextDrawerLinePoints.Count > 0 Then
            ' The leader base point becomes a 調整点 handle, which MoveHandleOffset and
            ' DrawEditHandleMoving treat as a drag of the leader base.
            Me._editHandles.Add(SdoShapeEditHandleTypes.調整点, Me.TextDrawerLinePoints.Item(0), Me.MoveLocked, Me.SizeLocked)
        End If
        ' Connection point handles are added for top-level shapes and for children marked
        ' ParentAsync.
        If Me.ParentShapeKey = -1 OrElse Me.ParentAsync Then
            MyBase.AddConnectPointEditHandle(Me._editHandles)
        End If
        For Each key As Integer In Me.ChildShapeKeys
            ' Child keys missing from the owner collection are skipped.
            If Me._ownerCollection.Contains(key) Then
                Me._ownerCollection.Item(key).CreateEditHandles()
            End If
        Next
    End Sub

    Public ReadOnly Property IsMultiLineText() As Boolean
        Get
            ' Multi-line means Text contains a line feed; a carriage return on its own does not
            ' count.
            If Me.Text.IndexOf(vbLf) < 0 Then Return False
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Prepares everything that StandardDrawShape and RefreshAfter read. The print values are
    ''' refreshed for the page scale, the box is sized to the text when needed, TextDraw is built,
    ''' the anchor and string format are set from the alignment and margins, and the four work
    ''' corners are rebuilt.
    ''' </summary>
    Protected Overrides Sub RefreshBefore()
        If MyBase.Page IsNot Nothing Then
            _textFontPrintHeight.Refresh(Page.PaperScale)
            _textDrawerLinePrintWidth.Refresh(Page.PaperScale)
        Else
            ' Without a page, the print tables are refreshed with a scale of 1.
            _textFontPrintHeight.Refresh(1)
            _textDrawerLinePrintWidth.Refresh(1)
        End If
        ' Auto-size text is always re-measured. Fixed-size text is measured too while its width or
        ' height is still zero, so a new fixed-size box gets a starting size.
        If Me.Width = 0 OrElse Me.Height = 0 OrElse Me.TextNonAutoSize = False Then
            ' A 1 by 1 bitmap supplies a Graphics used only for measuring; the bitmap, the
            ' Graphics and the font are disposed after use.
            Dim b As New Bitmap(1, 1)
            Dim g As Graphics = Graphics.FromImage(b)
            Dim sf As New StringFormat
            sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap
            If Me.TextOrientation = SdoTextOrientationTypes.Vertical Then
                sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.DirectionVertical
            End If
            ' Heights below 1 are raised to 1 for measuring, and the font is sized in millimetres
            ' to match the shape's units.
            Dim font As New Font(Me.TextFontName, Math.Max(Me.TextFontHeight, 1), Me.TextFontStyle, GraphicsUnit.Millimeter)
            ' Empty text is measured as a single space, so the box keeps a nonzero height.
            Dim sz As SizeF = g.MeasureString(If(Me.Text.Length = 0, " ", Me.Text), font, New PointF(0, 0), sf)
            ' Measured in pixels (Mono's MeasureString ignores PageUnit) and turned into millimetres.
            sz = New SizeF(sz.Width * 25.4! / g.DpiX, sz.Height * 25.4! / g.DpiY)
            ' The margins are added around the measured text; for example, text 30 mm wide with
            ' left and right margins of 2 gives a Width of 34.
            Me.Width = sz.Width + Me.TextMarginLeft + Me.TextMarginRight
            Me.Height = sz.Height + Me.TextMarginTop + Me.TextMarginBottom
            font.Dispose()
            g.Dispose()
            b.Dispose()
        End If
        Me.TextDraw = Me.Text
        If Me.IsTextMacro Then
            ' The placeholders are replaced with the rounded size in the #,##0.0000 pattern using
            ' the current culture; for example, 1234.5 becomes 1,234.5000.
            Me.TextDraw = Me.TextDraw.Replace("$(Width)", SdoPoint.GetRoundPointValue(Me.Width).ToString("#,##0.0000"))
            Me.TextDraw = Me.TextDraw.Replace("$(Height)", SdoPoint.GetRoundPointValue(Me.Height).ToString("#,##0.0000"))
        End If

        Dim lb As SdoPoint = Me.GetLeftBottomPoint
        If Me._textStringFormat Is Nothing Then
            Me._textStringFormat = New StringFormat
        End If
        ' The flags are reset to NoWrap on every refresh, which clears any DirectionVertical flag
        ' left from an earlier vertical setting before it may be added again below.
        Me._textStringFormat.FormatFlags = StringFormatFlags.NoWrap
        If Me.TextNonAutoSize Then
            ' For horizontal text, the horizontal alignment sets X and Alignment and the vertical
            ' alignment sets Y and LineAlignment. For vertical text, X and Y are set the same way
            ' but the two StringFormat properties are swapped.
            If Me.TextOrientation = SdoTextOrientationTypes.Horizontal Then
                Select Case Me.TextHAligin
                    Case SdoTextHAlignTypes.中央揃え
                        Dim s As Double = Me.Width - (Me.TextMarginLeft + Me.TextMarginRight)
                        ' Centre X is the middle of the area between the margins; for example,
                        ' Width 40 with margins of 2 and 2 gives lb.X + 2 + 18 = lb.X + 20.
                        Me._textLeftTopPoint.X = lb.X + Me.TextMarginLeft + s / 2
                        Me._textStringFormat.Alignment = System.Drawing.StringAlignment.Center
                    Case SdoTextHAlignTypes.右揃え
                        Me._textLeftTopPoint.X = lb.X + Me.Width - Me.TextMarginRight
                        Me._textStringFormat.Alignment = System.Drawing.StringAlignment.Far
                    Case Else
                        Me._textLeftTopPoint.X = lb.X + TextMarginLeft
                        Me._textStringFormat.Alignment = System.Drawing.StringAlignment.Near
                End Select
                Select Case Me.TextVAligin
                    Case SdoTextVAlignTypes.中央揃え
                        Dim s As Double = Me.Height - (Me.TextMarginTop + Me.TextMarginBottom)
                        ' Y grows upward here, with the top at lb.Y + Height. For example, Height
                        ' 20 with top margin 2 and bottom margin 4 gives s = 14 and Y = lb.Y + 11,
                        ' the middle of the span from 4 to 18.
                        Me._textLeftTopPoint.Y = lb.Y + Me.Height - Me.TextMarginTop - s / 2
                        Me._textStringFormat.LineAlignment = System.Drawing.StringAlignment.Center
                    Case SdoTextVAlignTypes.下詰め
                        Me._textLeftTopPoint.Y = lb.Y + Me.TextMarginBottom
                        Me._textStringFormat.LineAlignment = System.Drawing.StringAlignment.Far
                    Case Else
                        Me._textLeftTopPoint.Y = lb.Y + Me.Height - Me.TextMarginTop
                        Me._textStringFormat.LineAlignment = System.Drawing.StringAlignment.Near
                End Select
            Else
                Select Case Me.TextHAligin
                    Case SdoTextHAlignTypes.中央揃え
                        Dim s As Double = Me.Width - (Me.TextMarginLeft + Me.TextMarginRight)
                        Me._textLeftTopPoint.X = lb.X + Me.TextMarginLeft + s / 2
                        Me._textStringFormat.LineAlignment = System.Drawing.StringAlignment.Center
                    Case SdoTextHAlignTypes.右揃え
                        Me._textLeftTopPoint.X = lb.X + Me.Width - Me.TextMarginRight
                        Me._textStringFormat.LineAlignment = System.Drawing.StringAlignment.Far
                    Case Else
                        Me._textLeftTopPoint.X = lb.X + Me.TextMarginLeft
                        Me._textStringFormat.LineAlignment = System.Drawing.StringAlignment.Near
                End Select
                Select Case Me.TextVAligin
                    Case SdoTextVAlignTypes.中央揃え
                        Dim s As Double = Me.Height - (Me.TextMarginTop + Me.TextMarginBottom)
                        Me._textLeftTopPoint.Y = lb.Y + Me.Height - Me.TextMarginTop - s / 2
                        Me._textStringFormat.Alignment = System.Drawing.StringAlignment.Center
                    Case SdoTextVAlignTypes.下詰め
                        Me._textLeftTopPoint.Y = lb.Y + Me.TextMarginBottom
                        Me._textStringFormat.Alignment = System.Drawing.StringAlignment.Far
                    Case Else
                        Me._textLeftTopPoint.Y = lb.Y + Me.Height - Me.TextMarginTop
                        Me._textStringFormat.Alignment = System.Drawing.StringAlignment.Near
                End Select
                Me._textStringFormat.FormatFlags = Me._textStringFormat.FormatFlags Or StringFormatFlags.DirectionVertical
            End If
        Else
            ' Auto-size text starts at the top-left inside the margins with LineAlignment Near.
            ' Only the alignment along the text direction is applied afterwards, because the box
            ' already fits the text.
            Me._textLeftTopPoint.X = lb.X + Me.TextMarginLeft
            Me._textLeftTopPoint.Y = lb.Y + Me.Height - Me.TextMarginTop
            Me._textStringFormat.LineAlignment = System.Drawing.StringAlignment.Near
            If Me.TextOrientation = SdoTextOrientationTypes.Horizontal Then
                Select Case Me.TextHAligin
                    Case SdoTextHAlignTypes.中央揃え
                        Dim s As Double = Me.Width - (Me.TextMarginLeft + Me.TextMarginRight)
                        Me._textLeftTopPoint.X = lb.X + Me.TextMarginLeft + s / 2
                        Me._textStringFormat.Alignment = System.Drawing.StringAlignment.Center
                    Case SdoTextHAlignTypes.右揃え
                        Me._textLeftTopPoint.X = lb.X + Me.Width - Me.TextMarginRight
                        Me._textStringFormat.Alignment = System.Drawing.StringAlignment.Far
                    Case Else
                        Me._textLeftTopPoint.X = lb.X + Me.TextMarginLeft
                        Me._textStringFormat.Alignment = System.Drawing.StringAlignment.Near
                End Select
            Else
                Select Case Me.TextVAligin
                    Case SdoTextVAlignTypes.中央揃え
                        Dim s As Double = Me.Height - (Me.TextMarginTop + Me.TextMarginBottom)
                        Me._textLeftTopPoint.Y = lb.Y + Me.Height - Me.TextMarginTop - s / 2
                        Me._textStringFormat.Alignment = System.Drawing.StringAlignment.Center
                    Case SdoTextVAlignTypes.下詰め
                        Me._textLeftTopPoint.Y = lb.Y + Me.TextMarginBottom
                        Me._textStringFormat.Alignment = System.Drawing.StringAlignment.Far
                    Case Else
                        Me._textLeftTopPoint.Y = lb.Y + Me.Height - Me.TextMarginTop
                        Me._textStringFormat.Alignment = System.Drawing.StringAlignment.Near
                End Select
                Me._textStringFormat.FormatFlags = Me._textStringFormat.FormatFlags Or StringFormatFlags.DirectionVertical
            End If
        End If
        ' The work corners are rebuilt from the left-bottom point and the final size, in the order
        ' GetTextDrawerLinePoints relies on; StandardDrawShape clips to them and the hit tests use
        ' them.
        Dim p As SdoPoint = Me.GetLeftBottomPoint
        Me.WorkDatas.Clear()
        Me.WorkDatas.Add(p.X, p.Y)
        Me.WorkDatas.Add(p.X + Me.Width, p.Y)
        Me.WorkDatas.Add(p.X + Me.Width, p.Y + Me.Height)
        Me.WorkDatas.Add(p.X, p.Y + Me.Height)
    End Sub

    ''' <summary>
    ''' Runs once the corners exist: it re-fits the leader to them, then drops BasePointMoveLock so
    ''' that the next move carries the base point again.
    ''' </summary>
    Protected Overrides Sub RefreshAfter()
        If Me.TextDrawerLineDraw Then
            Me.GetTextDrawerLinePoints(Me.WorkDatas, Me.TextDrawerLineType, Me.TextDrawerLinePoints)
        End If
        Me.TextDrawerLineBasePointMoveLock = False
        MyBase.RefreshAfter()
    End Sub

#End Region 'Methods 【Refresh】


#Region "Methods 【XML】"

    ''' <summary>
    ''' Reads every text attribute before the base element data. The leader points are cleared
    ''' first, so a missing TextDrawerLinePoints element leaves an empty leader.
    ''' </summary>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement, ByVal args As SdoReadXmlIOArgs)
        Me.Text = XmlTools.GetAttributeValueString(parent, "Text")
        Me.TextColor = XmlTools.GetAttributeValueColor(parent, "TextColor")
        Me.TextFontName = XmlTools.GetAttributeValueString(parent, "TextFontName")
        Me.TextFontHeight = XmlTools.GetAttributeValueSingle(parent, "TextFontHeight")
        ' A print table is read only when its child element exists; otherwise it keeps its current
        ' contents.
        If XmlTools.ContainsChildElement(parent, "TextFontPrintHeight") Then
            _textFontPrintHeight.LoadXml(parent.Item("TextFontPrintHeight"), args)
        End If
        Me.TextFontStyle = CType(XmlTools.GetAttributeValueInteger(parent, "TextFontStyle"), FontStyle)
        Me.TextHAligin = CType(XmlTools.GetAttributeValueByte(parent, "TextHAligin"), SdoTextHAlignTypes)
        Me.TextVAligin = CType(XmlTools.GetAttributeValueByte(parent, "TextVAligin"), SdoTextVAlignTypes)
        Me.TextOrientation = CType(XmlTools.GetAttributeValueByte(parent, "TextOrientation"), SdoTextOrientationTypes)
        Me.TextMarginLeft = XmlTools.GetAttributeValueDouble(parent, "TextMarginLeft")
        Me.TextMarginTop = XmlTools.GetAttributeValueDouble(parent, "TextMarginTop")
        Me.TextMarginRight = XmlTools.GetAttributeValueDouble(parent, "TextMarginRight")
        Me.TextMarginBottom = XmlTools.GetAttributeValueDouble(parent, "TextMarginBottom")
        Me.TextNonAutoSize = XmlTools.GetAttributeValueBoolean(parent, "TextNonAutoSize")
        Me.TextShrinkToFit = XmlTools.GetAttributeValueBoolean(parent, "TextShrinkToFit")
        Me.TextDrawerLineColor = XmlTools.GetAttributeValueColor(parent, "TextDrawerLineColor")
        If XmlTools.ContainsAttribute(parent, "TextDrawerLineDraw") Then
            Me.TextDrawerLineDraw = XmlTools.GetAttributeValueBoolean(parent, "TextDrawerLineDraw")
        Else
            ' When the attribute is absent, the leader is shown exactly when its colour is not
            ' empty.
            Me.TextDrawerLineDraw = If(SdoTools.IsColorEmpty(Me.TextDrawerLineColor), False, True)
        End If
        Me.TextDrawerLineStyle = CType(XmlTools.GetAttributeValueInteger(parent, "TextDrawerLineStyle"), DashStyle)
        Me.TextDrawerLineWidth = XmlTools.GetAttributeValueSingle(parent, "TextDrawerLineWidth")
        If XmlTools.ContainsChildElement(parent, "TextDrawerLinePrintWidth") Then
            _textDrawerLinePrintWidth.LoadXml(parent.Item("TextDrawerLinePrintWidth"), args)
        End If
        Me.TextDrawerLineType = CType(XmlTools.GetAttributeValueByte(parent, "TextDrawerLineType"), SdoTextDrawerLineTypes)
        Me.TextDrawerLineTipType = CType(XmlTools.GetAttributeValueByte(parent, "TextDrawerLineTipType"), SdoTextDrawerLineTipTypes)
        Me.TextDrawerLineSize = XmlTools.GetAttributeValueSingle(parent, "TextDrawerLineSize")
        Me.TextDrawerLineAngle = XmlTools.GetAttributeValueDouble(parent, "TextDrawerLineAngle")
        Me.TextDrawerLinePoints.Clear()
        If XmlTools.ContainsChildElement(parent, "TextDrawerLinePoints") Then
            Me.TextDrawerLinePoints.LoadXml(parent.Item("TextDrawerLinePoints"))
        End If
        Me.IsTextMacro = XmlTools.GetAttributeValueBoolean(parent, "IsTextMacro")
        MyBase.LoadXml(parent, args)
    End Sub

    ''' <summary>
    ''' Writes the raw base height and width rather than the print-scaled values, matching what
    ''' LoadXml feeds back through the setters.
    ''' </summary>
    Public Overrides Sub WriteXmlAttribute(ByVal writer As System.Xml.XmlWriter, ByVal args As SdoWriteXmlIOArgs)
        MyBase.WriteXmlAttribute(writer, args)
        XmlTools.WriteAttribute(writer, "Text", Me.Text)
        XmlTools.WriteAttribute(writer, "TextColor", Me.TextColor, True)
        XmlTools.WriteAttribute(writer, "TextFontName", Me.TextFontName)
        XmlTools.WriteAttribute(writer, "TextFontHeight", _textFontHeight)
        XmlTools.WriteAttribute(writer, "TextFontStyle", CInt(Me.TextFontStyle))
        XmlTools.WriteAttribute(writer, "TextHAligin", CByte(Me.TextHAligin))
        XmlTools.WriteAttribute(writer, "TextVAligin", CByte(Me.TextVAligin))
        XmlTools.WriteAttribute(writer, "TextOrientation", CByte(Me.TextOrientation))
        XmlTools.WriteAttribute(writer, "TextMarginLeft", Me.TextMarginLeft)
        XmlTools.WriteAttribute(writer, "TextMarginTop", Me.TextMarginTop)
        XmlTools.WriteAttribute(writer, "TextMarginRight", Me.TextMarginRight)
        XmlTools.WriteAttribute(writer, "TextMarginBottom", Me.TextMarginBottom)
        XmlTools.WriteAttribute(writer, "TextNonAutoSize", Me.TextNonAutoSize)
        XmlTools.WriteAttribute(writer, "TextShrinkToFit", Me.TextShrinkToFit)
        XmlTools.WriteAttribute(writer, "TextDrawerLineDraw", Me.TextDrawerLineDraw, True)
        XmlTools.WriteAttribute(writer, "TextDrawerLineColor", Me.TextDrawerLineColor, True)
        XmlTools.WriteAttribute(writer, "TextDrawerLineStyle", CInt(Me.TextDrawerLineStyle))
        XmlTools.WriteAttribute(writer, "TextDrawerLineWidth", _textDrawerLineWidth)
        XmlTools.WriteAttribute(writer, "TextDrawerLineType", CByte(Me.TextDrawerLineType))
        XmlTools.WriteAttribute(writer, "TextDrawerLineTipType", CByte(Me.TextDrawerLineTipType))
        XmlTools.WriteAttribute(writer, "TextDrawerLineSize", Me.TextDrawerLineSize, True)
        XmlTools.WriteAttribute(writer, "TextDrawerLineAngle", Me.TextDrawerLineAngle, True)
        XmlTools.WriteAttribute(writer, "IsTextMacro", Me.IsTextMacro)
    End Sub

    ''' <summary>
    ''' The two print tables are always written as child elements, while the leader points element
    ''' is left out when there are no points; LoadXml checks for each element, so it accepts both
    ''' cases.
    ''' </summary>
    Public Overrides Sub WriteXmlElement(ByVal writer As System.Xml.XmlWriter, ByVal args As SdoWriteXmlIOArgs)
        MyBase.WriteXmlElement(writer, args)
        writer.WriteStartElement("TextFontPrintHeight")
        Me.TextFontPrintHeight.WriteXml(writer, args)
        writer.WriteEndElement()
        writer.WriteStartElement("TextDrawerLinePrintWidth")
        Me.TextDrawerLinePrintWidth.WriteXml(writer, args)
        writer.WriteEndElement()
        If Me.TextDrawerLinePoints.Count <> 0 Then
            writer.WriteStartElement("TextDrawerLinePoints")
            Me.TextDrawerLinePoints.WriteXml(writer, args)
            writer.WriteEndElement()
        End If
    End Sub

#End Region 'Methods 【XML】

End Class
