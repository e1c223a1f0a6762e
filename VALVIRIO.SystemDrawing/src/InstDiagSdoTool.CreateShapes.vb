' Builds the drawing-library shapes that the instrument diagram tool drops onto a page: a
' controller image with connection points, a framed and grouped legend table, a free image, and a
' styled text box. Each builder fills a new detached SdoShapeCollection, returns it, and switches
' the active page to the layer the new shapes belong to. RefreshInformationLayer deletes
' decoration polylines that no longer sit inside any of their host shapes, both from the diagram's
' lists and from the page. The nested undo/redo manager keeps the owning tool, the diagram data
' and two toolbar buttons. It reaches the page's undo buffers and the active diagram's shape lists
' through chained properties that return Nothing as soon as any link is missing.
Option Explicit On
Option Infer On

Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class InstDiagSdoTool


    ''' <summary>
    ''' Builds the controller image shape centred on the origin and tags it with the source object.
    ''' DirectCast throws InvalidCastException unless baseObject is a Model.FixedCentralController.
    ''' When ImageName is empty, the method returns an empty collection and leaves the page's active
    ''' layer unchanged.
    ''' </summary>
    Public Function GetUserShapesAndSetInputModeAndLayer(ByVal baseObject As Object) As SdoShapeCollection
        Dim shapes As New SdoShapeCollection(Nothing)
        Dim baseObjectName As String = String.Empty
        Dim layer As InstDiagramConst.LayerKeys = InstDiagramConst.LayerKeys.Controller
        Dim tccLinkUnits As Integer = 0

        layer = InstDiagramConst.LayerKeys.Controller
        baseObjectName = DirectCast(baseObject, Model.FixedCentralController).ImageName
        tccLinkUnits = DirectCast(baseObject, Model.FixedCentralController).TccLinkUnits
        If baseObjectName.Length > 0 Then

            Dim shape As SdoShape = Nothing
            shape = SpgAddSdoImageShape(shapes, New SdoPoint(0, 0), baseObjectName)
            shape.Tag = baseObject

            ' The first connect point sits on the pin, which is the image centre because
            ' SpgAddSdoImageShape sets the pin type to CenterMiddle.
            Dim pt = New SdoPoint(shape.Pin.X, shape.Pin.Y)
            Dim ctrlSubPtFnPt = New SdoFunctionPoint(SdoFunctionPointTypes.ConnectPoint, pt)
            shape.FunctionPoints.Add(ctrlSubPtFnPt)

            '　ローカル参照伝送ユニット追加
            If tccLinkUnits = 2 Then
                ' Only a value of exactly 2 adds two extra connect points. Each is inset 14 units
                ' from the left or right edge and lies 7 units in from the edge at Pin.Y minus
                ' half the height. Example: a 130×80 shape pinned at (0,0) gives w=65 and
                ' latchY=-40+7=-33, so the points are (-51,-33) and (51,-33).
                Dim w As Double = Math.Floor(shape.Width / 2)
                Dim latchY = shape.Pin.Y - Math.Floor(shape.Height / 2) + 7
                Dim latchCw As New SdoPoint(shape.Pin.X - w + 14, latchY)
                Dim latchCcw As New SdoPoint(shape.Pin.X + w - 14, latchY)
                Dim latchCwFnPt = New SdoFunctionPoint(SdoFunctionPointTypes.ConnectPoint, latchCw)
                Dim latchCcwFnPt = New SdoFunctionPoint(SdoFunctionPointTypes.ConnectPoint, latchCcw)
                shape.FunctionPoints.Add(latchCwFnPt)
                shape.FunctionPoints.Add(latchCcwFnPt)
            End If

            ' The active layer switches to Controller only when the collection actually received a
            ' shape.
            If shapes.Count > 0 Then
                _sdoActivePage.ActiveLayerKey = layer
            End If
        End If

        Return shapes

    End Function

    ''' <summary>
    ''' SDOインスタンスを生成する(SdoShape_Project周辺機器.bas)
    ''' </summary>
    ''' <param name="shapes">SdoShapeCollectionインスタンス</param>
    ''' <param name="pt">座標位置</param>
    ''' <param name="imageName">イメージ名</param>
    ''' <param name="layerKey">レイヤー名</param>
    ''' <param name="isFlexAirStand"></param>
    ''' <returns>SDOインスタンス</returns>
    ''' <remarks></remarks>
    Public Function SpgAddSdoImageShape(ByVal shapes As SdoShapeCollection, ByVal pt As SdoPoint, ByVal imageName As String, _
                                       Optional ByVal layerKey As ReservedLayerKeys = ReservedLayerKeys.Layer0, _
                                       Optional isFlexAirStand As Boolean = False) As SdoImageShape

        ' The width grows with the zoom factor, and the height keeps the image's aspect ratio.
        ' Example: zoom 3 gives w=100+30=130, so a 200×100 image becomes 130×65. layerKey is
        ' passed through to the overload that builds the shape.
        Dim image As Image = _doc.ImageManager.GetImage(imageName)
        Dim size As SdoSize
        Dim w As Double = CDbl(100 + 10 * _outdoorUnitZoom)
        size = New SdoSize(w, w * image.Height / image.Width)
        Return SpgAddSdoImageShape(shapes, pt, size, image, layerKey, imageName)
    End Function

    ''' <summary>
    ''' Imageからシェイプを生成する
    ''' </summary>
    ''' <param name="shapes"></param>
    ''' <param name="pt"></param>
    ''' <param name="size"></param>
    ''' <param name="image"></param>
    ''' <param name="layerKey"></param>
    ''' <param name="imageKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SpgAddSdoImageShape(ByVal shapes As SdoShapeCollection, ByVal pt As SdoPoint, ByVal size As SdoSize, ByVal image As Image, _
                                        Optional ByVal layerKey As ReservedLayerKeys = ReservedLayerKeys.Layer0, _
                                        Optional imageKey As String = "") As SdoImageShape

        ' The pin becomes CenterMiddle, so pt is the image centre rather than a corner. The size
        ' is locked after creation, so the computed size is what stays on the page.
        Dim shape As SdoImageShape = shapes.AddImage(pt, size, image, -1)
        shape.PinType = SdoShapePinTypes.CenterMiddle
        shape.LayerKey = layerKey
        shape.SizeLocked = True
        shape.Refresh()
        Return shape

    End Function

    ''' <summary>
    ''' SDOインスタンスを生成する
    ''' </summary>
    ''' <param name="legends">LegendsData</param>
    ''' <returns>SdoShapeCollection</returns>
    ''' <remarks></remarks>
    Public Function GetLegendShapes(ByVal legends As InstDiaglam.LegendDatas) As SdoShapeCollection
        ' Lays the legend out as columns of text cells, with y falling by RowHeight per row. It
        ' then wraps every cell in a rectangle frame, groups everything and shifts the group. Each
        ' text shape's Tag records its cell as LegendCell(row, column): the title is row 0, detail
        ' row i is row i+1, and footer i is row rowNum+i+1 in column 0.
        Dim shapes As New SdoShapeCollection(Nothing)

        Dim groupShape As SdoShapeList = New SdoShapeList

        Dim layer As InstDiagramConst.LayerKeys = InstDiagramConst.LayerKeys.Legend

        ' Details is indexed (column, row), so dimension 1 is the row count. Example: Details
        ' sized (3,5) gives rowNum 5.
        Dim rowNum As Integer = legends.Details.GetLength(1)
        Dim y As Double
        Dim txtInfo As InstDiaglam.LegendTextInfo
        ' Every LegendCol value becomes one column, so ColLeft, Title and Details must cover every
        ' value of that enum.
        For Each col As InstDiagramConst.LegendCol In [Enum].GetValues(GetType(InstDiagramConst.LegendCol))
            'タイトル
            y = -legends.FrameOffset
            txtInfo = legends.Title(col)
            If Not String.IsNullOrWhiteSpace(txtInfo.Value) Then
                Dim pt As New SdoPoint(legends.ColLeft(col) + legends.FrameOffset, y)
                Dim textShape As SdoTextShape = addLegendTextSgape(shapes, pt, txtInfo, legends.FontHeight)
                textShape.Tag = New Model.LegendCell(0, col)
                groupShape.Add(textShape)
            End If

            '本体部分
            For i As Integer = 0 To rowNum - 1
                ' y moves down before the blank check, so an empty cell still uses its row and the
                ' columns stay aligned.
                y -= legends.RowHeight
                txtInfo = legends.Details(col, i)

                If Not String.IsNullOrWhiteSpace(txtInfo.Value) Then
                    Dim pt As New SdoPoint(legends.ColLeft(col) + legends.FrameOffset, y)
                    Dim textShape As SdoTextShape = addLegendTextSgape(shapes, pt, txtInfo, legends.FontHeight)
                    textShape.Tag = New Model.LegendCell(i + 1, col)
                    groupShape.Add(textShape)
                End If

            Next
        Next

        'フッター部
        If Not legends.Footers Is Nothing Then
            ' Footers start below the last detail row and span the whole legend from x=FrameOffset
            ' instead of a column's left edge. Example: rowNum 5, FrameOffset 5 and RowHeight 20
            ' start at -105, so the first footer sits at y=-125.
            y = -legends.FrameOffset - legends.RowHeight * rowNum
            For i As Integer = 0 To legends.Footers.Length - 1
                y -= legends.RowHeight
                txtInfo = legends.Footers(i)
                If Not String.IsNullOrWhiteSpace(txtInfo.Value) Then
                    Dim pt As New SdoPoint(legends.FrameOffset, y)
                    Dim textShape As SdoTextShape = addLegendTextSgape(shapes, pt, txtInfo, legends.FontHeight)
                    textShape.Tag = New Model.LegendCell(rowNum + i + 1, 0)
                    groupShape.Add(textShape)
                End If
            Next
        End If

        ' The frame must be created after every text cell, because its bounds come from the range
        ' of all shapes already in the collection.
        Dim rectShape As SdoRectangleShape = Me.addLegendRactAngleShape(shapes, legends.FrameOffset)
        groupShape.Add(rectShape)
        ' The group's Tag keeps the legend's base font height. The group is shifted left by half
        ' the frame width and by half the frame height in +y. Example: a 190×135 frame moves by
        ' (-95, 67.5).
        Dim groupShapeBySdo As SdoGroupShape = shapes.AddGroup(groupShape, -1)
        groupShapeBySdo.Tag = legends.FontHeight
        groupShapeBySdo.MoveOffset(-(rectShape.Width / 2), rectShape.Height / 2)
        _sdoActivePage.ActiveLayerKey = layer

        Return shapes

    End Function

    ''' <summary>
    ''' The pin is LeftTop, so pt is the text's top-left corner. A FontHeight of 0 falls back to the
    ''' legend-wide height, and Color.Empty falls back to black, so unset cell styles still render.
    ''' </summary>
    Private Function addLegendTextSgape(shapes As SdoShapeCollection, pt As SdoPoint, text As InstDiaglam.LegendTextInfo, fontHeight As Single) As SdoTextShape
        Dim textShape As SdoTextShape = shapes.AddText(pt, text.Value, 80)
        textShape.PinType = SdoShapePinTypes.LeftTop
        textShape.TextHAligin = SdoTextHAlignTypes.左揃え
        textShape.TextFontName = "Arial"
        textShape.TextFontHeight = If(text.FontHeight = 0, fontHeight, text.FontHeight)
        textShape.TextColor = If(text.Color = Color.Empty, Color.Black, text.Color)
        textShape.TextFontStyle = If(text.IsBold, FontStyle.Bold, FontStyle.Regular)
        textShape.Refresh()
        Return textShape
    End Function


    ''' <summary>
    ''' The frame is derived from the current range of all shapes. x and y step outward by offset,
    ''' width is X2 plus offset on both sides, and height is Y2 plus one offset. Example: offset 5
    ''' with X1=5, Y1=-125, X2=180 and Y2=130 gives x=0, y=-130, width 190 and height 135.
    ''' </summary>
    Public Function addLegendRactAngleShape(shapes As SdoShapeCollection, offset As Double) As SdoRectangleShape
        Dim rgn As SdoRectRegion = shapes.GetAllRangeRect()

        Dim x As Double = rgn.X1 - offset
        Dim y As Double = rgn.Y1 - offset
        Dim width As Double = rgn.X2 + offset * 2.0
        Dim height As Double = rgn.Y2 + offset

        Dim rectShape As SdoRectangleShape = shapes.AddRectangle(x, y, width, height, 80)
        rectShape.LineDraw = True
        rectShape.LineColor = Color.Black
        ' Per-print width entries are cleared before the 0.5 line width is set. Fill is turned off
        ' so the texts underneath stay visible.
        rectShape.LinePrintWidth.Items.Clear()
        rectShape.LineWidth = 0.5
        rectShape.FillDraw = False
        rectShape.Refresh()
        Return rectShape
    End Function

    ''' <summary>
    ''' SDOインスタンスを生成する
    ''' </summary>
    ''' <param name="img">ImageName</param>
    ''' <returns>SdoShapeCollection</returns>
    ''' <remarks></remarks>
    Public Function GetImageShapes(ByVal img As Image) As SdoShapeCollection
        ' Places the image at its native pixel size, centred on the origin. It stays resizable but
        ' with a locked aspect ratio. The shape's Tag is copied from the image's Tag.
        Dim shapes As New SdoShapeCollection(Nothing)

        Dim imageShape As SdoShape = shapes.AddImage(New SdoPoint(0, 0), New SdoSize(img.Size), img, -1)
        imageShape.PinType = SdoShapePinTypes.CenterMiddle
        imageShape.LayerKey = InstDiagramConst.LayerKeys.Image
        imageShape.AspectLocked = True
        imageShape.SizeLocked = False
        imageShape.Tag = img.Tag
        imageShape.Refresh()
        _sdoActivePage.ActiveLayerKey = InstDiagramConst.LayerKeys.Image

        Return shapes

    End Function

    ''' <summary>
    ''' SDOインスタンスを生成する
    ''' </summary>
    ''' <param name="textTemp">TextTempData</param>
    ''' <returns>SdoShapeCollection</returns>
    ''' <remarks></remarks>
    Public Function GetTextTempShapes(ByVal textTemp As Model.TextTempInfo) As SdoShapeCollection

        ' Builds one text shape centred on the origin from the template's caption, font, alignment
        ' and colours. The back colour is always filled, and a black frame line is drawn only when
        ' ViewFrame is set.
        Dim shapes As New SdoShapeCollection(Nothing)

        Dim layer As InstDiagramConst.LayerKeys = InstDiagramConst.LayerKeys.TextTemp

        Dim text As SdoTextShape = shapes.AddText(New SdoPoint(0, 0), textTemp.Caption, layer)
        text.PinType = SdoShapePinTypes.CenterMiddle
        text.TextHAligin = textTemp.TextAlign
        text.TextFontName = textTemp.UseFont.Name
        text.TextFontBold = textTemp.UseFont.Bold
        text.TextFontItalic = textTemp.UseFont.Italic
        text.TextFontUnderLine = textTemp.UseFont.Underline
        text.TextFontStrikethrough = textTemp.UseFont.Strikeout
        text.TextFontHeight = textTemp.FontHeight

        ' Both checks are needed because Color equality compares the known-colour name as well as
        ' ARGB, so FromArgb(255,255,255) is not equal to Color.White. Either form of pure white is
        ' drawn as (254,254,254) instead.
        If textTemp.ForeColor = Color.FromArgb(&HFF, &HFF, &HFF) OrElse _
            textTemp.ForeColor = Color.White Then
            text.TextColor = Color.FromArgb(254, 254, 254)
        Else
            text.TextColor = textTemp.ForeColor
        End If
        text.FillColor = textTemp.BackColor
        text.FillDraw = True
        If textTemp.ViewFrame Then
            text.LineColor = Color.Black
            text.LineDraw = True
        End If
        text.AspectLocked = True
        text.Refresh()

        _sdoActivePage.ActiveLayerKey = layer

        Return shapes

    End Function

    ''' <summary>
    ''' Whatever allInputMode is, editing is finished off by refreshing the information layer.
    ''' </summary>
    Public Sub AfterEditProcedure(Optional ByVal allInputMode As Boolean = False)
        RefreshInformationLayer()
    End Sub

    ''' <summary>
    ''' 系統影せん入再作成処理(インフォメーションレイヤー)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshInformationLayer(Optional ByVal isPrintOut As Boolean = False)

        ' Runs four passes, each pairing a decoration list with its hosts: UV with UV shapes, AB
        ' with AB shapes, UH with UH shapes, and user decorations with lines. A decoration
        ' survives when at least one host's RectInRegion accepts its rectangle. An empty host list
        ' therefore removes every decoration of that kind. isSelected is shared across all passes.
        Dim activeDia As Model.InstrumentDiagram = _instDiaglam.ActiveInstrumentDiagram
        Dim targetShapes As New List(Of SdoPolylineShape)
        Dim isSelected As Boolean

        'UV,indorDeco
        isSelected = False
        For Each deco As SdoPolylineShape In activeDia.UVDecoShapes
            Dim isInside As Boolean = False
            For Each uv As SdoShape In activeDia.UVShapes
                If uv.RectInRegion(deco.RectRegion) Then
                    isInside = True
                    Exit For
                End If
            Next
            If Not isInside Then
                ' Decorations are collected first and removed afterwards, because removing from
                ' the list inside its own For Each would throw InvalidOperationException.
                targetShapes.Add(deco)
                If Not isSelected AndAlso _sdoActivePage.Selection.Contains(deco) Then
                    isSelected = True
                End If
            End If
        Next
        For Each target In targetShapes
            activeDia.UVDecoShapes.Remove(target)
            If Not _sdoActivePage Is Nothing AndAlso _sdoActivePage.Shapes.Contains(target) Then
                ' The shape is removed from the page only when the page actually holds it, so a
                ' decoration already gone from the page is just dropped from the diagram list.
                _sdoActivePage.Shapes.Remove(target, True)
            End If
        Next
        ' The list is cleared between passes so the next pass does not try to remove the previous
        ' pass's shapes from the wrong list.
        targetShapes.Clear()

        'UV,AB
        For Each deco As SdoPolylineShape In activeDia.ABDecoShapes
            Dim isInside As Boolean = False
            For Each uv As SdoShape In activeDia.ABShapes
                If uv.RectInRegion(deco.RectRegion) Then
                    isInside = True
                    Exit For
                End If
            Next
            If Not isInside Then
                targetShapes.Add(deco)
                If Not isSelected AndAlso _sdoActivePage.Selection.Contains(deco) Then
                    isSelected = True
                End If
            End If
        Next
        For Each target In targetShapes
            activeDia.ABDecoShapes.Remove(target)
            If Not _sdoActivePage Is Nothing AndAlso _sdoActivePage.Shapes.Contains(target) Then
                _sdoActivePage.Shapes.Remove(target, True)
            End If
        Next
        targetShapes.Clear()

        'UV,UH
        For Each deco As SdoPolylineShape In activeDia.UHDecoShapes
            Dim isInside As Boolean = False
            For Each uv As SdoShape In activeDia.UhShapes
                If uv.RectInRegion(deco.RectRegion) Then
                    isInside = True
                    Exit For
                End If
            Next
            If Not isInside Then
                targetShapes.Add(deco)
                If Not isSelected AndAlso _sdoActivePage.Selection.Contains(deco) Then
                    isSelected = True
                End If
            End If
        Next
        For Each target In targetShapes
            activeDia.UHDecoShapes.Remove(target)
            If Not _sdoActivePage Is Nothing AndAlso _sdoActivePage.Shapes.Contains(target) Then
                _sdoActivePage.Shapes.Remove(target, True)
            End If
        Next
        targetShapes.Clear()

        'UV,User
        For Each deco As SdoPolylineShape In activeDia.UserDecoShapes
            Dim isInside As Boolean = False
            For Each uv As SdoLineShape In activeDia.Lines
                If uv.RectInRegion(deco.RectRegion) Then
                    isInside = True
                    Exit For
                End If
            Next
            If Not isInside Then
                targetShapes.Add(deco)
                If Not isSelected AndAlso _sdoActivePage.Selection.Contains(deco) Then
                    isSelected = True
                End If
            End If
        Next
        For Each target In targetShapes
            activeDia.UserDecoShapes.Remove(target)
            If Not _sdoActivePage Is Nothing AndAlso _sdoActivePage.Shapes.Contains(target) Then
                _sdoActivePage.Shapes.Remove(target, True)
            End If
        Next

        ' The selection is cleared once, after all passes, and only if some removed decoration was
        ' selected, so it never refers to a deleted shape.
        If isSelected Then
            _sdoActivePage.Selection.Clear()
        End If

    End Sub
    Partial Public Class UndoRedoManage

        ''' <summary>
        ''' Owner tool and diagram data from which the page, its undo buffers and the active
        ''' diagram's shape lists are reached.
        ''' </summary>
        Private _owner As InstDiagSdoTool = Nothing
        Private _myInstDiaglam As InstDiaglam = Nothing

        ''' <summary>
        ''' Flags exposed through IsUndoProcessing and IsRedoProcessing.
        ''' </summary>
        Private _isUndoProcessing As Boolean = False
        Private _isRedoProcessing As Boolean = False

        ''' <summary>
        ''' History buffer size exposed through PossibleCount; it starts at 5.
        ''' </summary>
        Private _possibleCount As Integer = 5

        Private _undoBtn As System.Windows.Forms.ToolStripButton = Nothing
        Private _redoBtn As System.Windows.Forms.ToolStripButton = Nothing

        ''' <summary>
        ''' 履歴バッファサイズを表す
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PossibleCount() As Integer
            Get
                Return _possibleCount
            End Get
        End Property

        Private ReadOnly Property MyInstDiagSdoTool() As InstDiagSdoTool
            Get
                Return _owner
            End Get
        End Property

        ''' <summary>
        ''' Nothing when no owner tool was supplied, otherwise the owner's current active page.
        ''' </summary>
        Private ReadOnly Property MySdoPage() As Belnedex.DrawingObjects.SdoPage
            Get
                If MyInstDiagSdoTool Is Nothing Then
                    Return Nothing
                End If
                Return MyInstDiagSdoTool.ActivePage
            End Get
        End Property

        ''' <summary>
        ''' Undo buffers belong to the page, so they follow whichever page is active when read.
        ''' </summary>
        Private ReadOnly Property MyUndoBuffers() As Belnedex.DrawingObjects.SdoUndoBufferCollection
            Get
                If MySdoPage Is Nothing Then
                    Return Nothing
                End If
                Return MySdoPage.UndoBuffers
            End Get
        End Property

        Private ReadOnly Property MyInstDiaglam() As InstDiaglam
            Get
                Return _myInstDiaglam
            End Get
        End Property

        ''' <summary>
        ''' アンドゥ処理中フラグを取得する
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsUndoProcessing() As Boolean
            Get
                Return _isUndoProcessing
            End Get
        End Property

        ''' <summary>
        ''' リドゥ処理中フラグを取得する
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsRedoProcessing() As Boolean
            Get
                Return _isRedoProcessing
            End Get
        End Property

        ''' <summary>
        ''' アンドゥ用ボタンを取得する
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property UndoButton() As System.Windows.Forms.ToolStripButton
            Get
                Return _undoBtn
            End Get
        End Property

        ''' <summary>
        ''' リドゥ用ボタンを取得する
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property RedoButton() As System.Windows.Forms.ToolStripButton
            Get
                Return _redoBtn
            End Get
        End Property

        ''' <summary>
        ''' Stores the references as given. A Nothing owner or diagram makes every derived property
        ''' return Nothing instead of throwing.
        ''' </summary>
        Public Sub New(ByVal owner As InstDiagSdoTool, ByVal instDiaglam As InstDiaglam, ByVal undoBtn As System.Windows.Forms.ToolStripButton, ByVal redoBtn As System.Windows.Forms.ToolStripButton)
            _owner = owner
            _myInstDiaglam = instDiaglam

            _undoBtn = undoBtn
            _redoBtn = redoBtn

        End Sub

        Private ReadOnly Property MyInstrumentDiagram() As Model.InstrumentDiagram
            Get
                If MyInstDiaglam Is Nothing Then
                    Return Nothing
                End If
                Return MyInstDiaglam.ActiveInstrumentDiagram
            End Get
        End Property

        ''' <summary>
        ''' This property and the following list properties all read the active instrument diagram
        ''' at call time. Each returns Nothing when there is no diagram, so callers must check for
        ''' Nothing before iterating.
        ''' </summary>
        Private ReadOnly Property MySysItems() As List(Of Model.SysItem)
            Get
                If MyInstrumentDiagram Is Nothing Then
                    Return Nothing
                End If
                Return MyInstrumentDiagram.SysItems
            End Get
        End Property

        Private ReadOnly Property MyControllers() As List(Of Model.CtrlItem)
            Get
                If MyInstrumentDiagram Is Nothing Then
                    Return Nothing
                End If
                Return MyInstrumentDiagram.Controllers
            End Get
        End Property

        Private ReadOnly Property MyLegends() As List(Of Model.LegendItem)
            Get
                If MyInstrumentDiagram Is Nothing Then
                    Return Nothing
                End If
                Return MyInstrumentDiagram.Legends
            End Get
        End Property

        Private ReadOnly Property MyCtrlComments() As List(Of Model.InstDiagComment)
            Get
                If MyInstrumentDiagram Is Nothing Then
                    Return Nothing
                End If
                Return MyInstrumentDiagram.CtrlComments
            End Get
        End Property

        Private ReadOnly Property MyTexts() As List(Of Belnedex.DrawingObjects.SdoTextShape)
            Get
                If MyInstrumentDiagram Is Nothing Then
                    Return Nothing
                End If
                Return MyInstrumentDiagram.Texts
            End Get
        End Property

        Private ReadOnly Property MyLineShapes() As List(Of Belnedex.DrawingObjects.SdoLineShape)
            Get
                If MyInstrumentDiagram Is Nothing Then
                    Return Nothing
                End If
                Return MyInstrumentDiagram.Lines
            End Get
        End Property

        Private ReadOnly Property MyRs485Shapes() As List(Of Belnedex.DrawingObjects.SdoPolylineShape)
            Get
                If MyInstrumentDiagram Is Nothing Then
                    Return Nothing
                End If
                Return MyInstrumentDiagram.Rs485Shapes
            End Get
        End Property

        'ヘッダ
        Private ReadOnly Property MyUhShapes() As List(Of Belnedex.DrawingObjects.SdoPolylineShape)
            Get
                If MyInstrumentDiagram Is Nothing Then
                    Return Nothing
                End If
                Return MyInstrumentDiagram.UhShapes
            End Get
        End Property

        'アウターフレーム
        Private ReadOnly Property MyUVShapes() As List(Of Belnedex.DrawingObjects.SdoPolylineShape)
            Get
                If MyInstrumentDiagram Is Nothing Then
                    Return Nothing
                End If
                Return MyInstrumentDiagram.UVShapes
            End Get
        End Property

        Private ReadOnly Property MyABShapes() As List(Of Belnedex.DrawingObjects.SdoPolylineShape)
            Get
                If MyInstrumentDiagram Is Nothing Then
                    Return Nothing
                End If
                Return MyInstrumentDiagram.ABShapes
            End Get
        End Property

        Private ReadOnly Property MyUhDecoShapes() As List(Of Belnedex.DrawingObjects.SdoPolylineShape)
            Get
                If MyInstrumentDiagram Is Nothing Then
                    Return Nothing
                End If
                Return MyInstrumentDiagram.UHDecoShapes
            End Get
        End Property

        Private ReadOnly Property MyUvDecoShapes() As List(Of Belnedex.DrawingObjects.SdoPolylineShape)
            Get
                If MyInstrumentDiagram Is Nothing Then
                    Return Nothing
                End If
                Return MyInstrumentDiagram.UVDecoShapes
            End Get
        End Property

        Private ReadOnly Property MyABDecoShapes() As List(Of Belnedex.DrawingObjects.SdoPolylineShape)
            Get
                If MyInstrumentDiagram Is Nothing Then
                    Return Nothing
                End If
                Return MyInstrumentDiagram.ABDecoShapes
            End Get
        End Property

        Private ReadOnly Property MyPipeShapes() As List(Of Belnedex.DrawingObjects.SdoPolylineShape)
            Get
                If MyInstrumentDiagram Is Nothing Then
                    Return Nothing
                End If
                Return MyInstrumentDiagram.PipeShapes
            End Get
        End Property

        ''' <summary>
        ''' Returns True for Nothing and for any object whose type is neither chkType nor derived
        ''' from it. IsSubclassOf does not match interfaces, so an interface type is only matched by
        ''' exact equality. Example: an SdoImageShape checked against SdoShape returns False.
        ''' </summary>
        Private Function IsDifferentType(ByVal chkObj As Object, ByVal chkType As System.Type) As Boolean
            If chkObj Is Nothing Then
                Return True
            End If
            If chkObj.GetType().IsSubclassOf(chkType) = True OrElse chkObj.GetType().Equals(chkType) = True Then
                Return False
            Else
                Return True
            End If
        End Function
    End Class

End Class
