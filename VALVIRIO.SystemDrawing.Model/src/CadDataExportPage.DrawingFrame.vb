' Draws a scaled title block and frame on an export page, and also builds a shut-off valve
' rectangle and converts numbers to column letters. Three public frame overloads chain into the
' fullest one, supplying an empty title and no floor by default. That routine derives every column
' width, band height and font size from one factor: the requested width divided by a fixed
' reference width. It then adds an outer rectangle, a thicker rectangle just outside it, the band
' lines, an optional logo and title, and label/value text pairs. Each shape is styled by the
' shared framework helper before it is positioned and refreshed.
Imports MELRERO.DBFramework
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects.ObjectExtensions
Imports VALVIRIO.GlobalModule

Partial Public Class CadDataExportPage

    ''' <summary>
    ''' Reference width of the title block layout. The four fixed column widths in AddDrawingFrame
    ''' add up to exactly this value, so dividing the requested width by it gives the factor that
    ''' scales every dimension.
    ''' </summary>
    Private Const _pageWidth As Integer = 3850


    Private Function CreateShutoffValve(ByVal page As SdoPage, ByVal lineAngle As Double) As SdoShape
        Dim s As SdoRectangleShape
        Dim ss As SdoShape

        ' The rectangle is centred on the origin, spanning ±W/2 and ±H/2 of _shutoffValveSize, so
        ' any later rotation turns it about its own centre.
        s = page.Shapes.AddRectangle(New SdoPoint(-_shutoffValveSize.Width / 2, _shutoffValveSize.Height / 2), New SdoPoint(_shutoffValveSize.Width / 2, -_shutoffValveSize.Height / 2))
        InitializeShape(s, UnitLayerName)
        ss = CType(s, SdoShape)
        ' Connect points sit at the midpoints of the left and right edges, (-W/2, 0) and (W/2, 0),
        ' so a line can join the valve from either side.
        ss.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, -_shutoffValveSize.Width / 2, 0, 0, False)
        ss.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, _shutoffValveSize.Width / 2, 0, 0, False)
        ss.Closed = True
        ' The angle is assigned only when non-zero, and Refresh runs last so it sees the closed
        ' flag, the points and the rotation together.
        If lineAngle <> 0 Then
            ss.Angle = lineAngle
        End If
        ss.Refresh()

        Return s
    End Function

    ''' <summary>
    ''' Two looks are applied: a 0.5 line by default, or an 8-wide line with ConstantWidth 5 when
    ''' isRed is True. Both paths clear the print-width items, move the shape to layerKey and
    ''' refresh it. ConstantWidth is not touched on the thin path.
    ''' </summary>
    Private Shared Sub InitializeFrameWorkShape(ByVal shape As SdoShape, ByVal layerKey As Integer, Optional ByVal isRed As Boolean = False)
        If Not isRed Then
            shape.LineWidth = 0.5
        Else
            shape.LineWidth = 8
            shape.ConstantWidth = 5
        End If
        shape.LineStyle = Drawing2D.DashStyle.Solid
        shape.LinePrintWidth.Items.Clear()
        shape.LayerKey = layerKey
        shape.Refresh()
    End Sub

    ''' <summary>
    ''' 描画枠を作成する
    ''' </summary>
    ''' <param name="page">SdoPage</param>
    ''' <param name="insertPoint">挿入基準点</param>
    ''' <param name="width">幅</param>
    ''' <param name="height">高さ</param>
    ''' <param name="sysDoc">システムで利用するモデル</param>
    ''' <param name="cadDrawingNo">CAD図面番号</param>
    ''' <param name="paperScale">用紙スケール</param>
    Public Shared Sub AddDrawingFrame(ByVal page As SdoPage, ByVal layerKey As Integer, ByVal layer2Key As Integer, ByVal insertPoint As SdoPoint, ByVal width As Double, ByVal height As Double, ByVal sysDoc As Document, ByVal cadDrawingNo As String, ByVal paperScale As Double, ByVal pageCount As Integer)
        ' Forwards with an empty title, so no title text is drawn. An empty string rather than
        ' Nothing is passed because the full overload reads title.Length.
        AddDrawingFrame(page, layerKey, layer2Key, insertPoint, width, height, sysDoc, cadDrawingNo, paperScale, pageCount, "")
    End Sub

    ''' <summary>
    ''' 描画枠を作成する
    ''' </summary>
    ''' <param name="page">SdoPage</param>
    ''' <param name="insertPoint">挿入基準点</param>
    ''' <param name="width">幅</param>
    ''' <param name="height">高さ</param>
    ''' <param name="sysDoc">システムで利用するモデル</param>
    ''' <param name="cadDrawingNo">CAD図面番号</param>
    ''' <param name="paperScale">用紙スケール</param>
    Public Shared Sub AddDrawingFrame(ByVal page As SdoPage, ByVal layerKey As Integer, ByVal layer2Key As Integer, ByVal insertPoint As SdoPoint, ByVal width As Double, ByVal height As Double, ByVal sysDoc As Document, ByVal cadDrawingNo As String, ByVal paperScale As Double, ByVal pageCount As Integer, ByVal title As String)
        ' Forwards with Nothing for the floor, which makes the full overload skip the room row
        ' entirely.
        AddDrawingFrame(page, layerKey, layer2Key, insertPoint, width, height, sysDoc, cadDrawingNo, paperScale, pageCount, title, Nothing)
    End Sub

    ''' <summary>
    ''' 描画枠を作成する
    ''' </summary>
    ''' <param name="page">SdoPage</param>
    ''' <param name="insertPoint">挿入基準点</param>
    ''' <param name="width">幅</param>
    ''' <param name="height">高さ</param>
    ''' <param name="sysDoc">システムで利用するモデル</param>
    ''' <param name="cadDrawingNo">CAD図面番号</param>
    ''' <param name="paperScale">用紙スケール</param>
    Public Shared Sub AddDrawingFrame(ByVal page As SdoPage, ByVal layerKey As Integer, ByVal layer2Key As Integer, ByVal insertPoint As SdoPoint, ByVal width As Double, ByVal height As Double, ByVal sysDoc As Document, ByVal cadDrawingNo As String, ByVal paperScale As Double, ByVal pageCount As Integer, ByVal title As String, ByVal floor As Floor)
        ' leftTop is a copy of insertPoint, and rightBottom lies width and height away from it.
        ' Every band line and text pin below is measured from leftTop, so the title block sits
        ' along the insertPoint edge of the frame.
        Dim leftTop As SdoPoint = New SdoPoint(insertPoint)
        Dim rightBottom As SdoPoint = New SdoPoint(insertPoint.X + width, insertPoint.Y + height)

        Dim logoWidth As Integer = 963    '21cm
        Dim unitWidth As Integer = 481    '10.5cm
        Dim titleWidth As Integer = 481   '10.5cm
        ' The middle column takes the rest of the reference width: 3850 - 963 - 481 - 481 = 1925.
        Dim commentWidth As Integer = _pageWidth - logoWidth - unitWidth - titleWidth

        ' scale is width / 3850. For example, width 7700 gives scale 2: logo 1926, unit and title
        ' 962 each, cellHeight 400 and fontSize 80.
        Dim scale As Decimal = CType(width / (logoWidth + commentWidth + unitWidth + titleWidth), Decimal)

        Dim logoColumnWidth As Integer = Convert.ToInt32(963 * scale)
        Dim unitColumnWidth As Integer = Convert.ToInt32(481 * scale)
        Dim titleColumnWidth As Integer = Convert.ToInt32(481 * scale)
        ' The middle column takes whatever the three rounded columns leave. In the example that is
        ' 7700 - 1926 - 962 - 962 = 3850, so the columns fill the width with no rounding gap.
        Dim commentColumnWidth As Integer = CType(width - logoColumnWidth - unitColumnWidth - titleColumnWidth, Integer)

        ' cellHeight is the height of the whole header band, and each text row inside it is
        ' cellHeight / 4 tall. fontSize starts as one fifth of cellHeight.
        Dim cellHeight As Integer = Convert.ToInt32(200 * scale)
        Dim fontSize As Double = Convert.ToDouble(40 * scale)

        Dim drawFrameL As SdoRectangleShape
        Dim drawFrameRed As SdoRectangleShape
        Dim drawShape As SdoShape = Nothing

        '描画枠の描画
        drawFrameL = page.Shapes.AddRectangle(leftTop, rightBottom)
        ' The outer frame gets the thin style on layerKey.
        InitializeFrameWorkShape(drawFrameL, layerKey)

        '赤い枠の作成
        drawFrameRed = page.Shapes.AddRectangle(leftTop.ToOffset(-10, -10), rightBottom.ToOffset(10, 10))
        ' The second rectangle reaches 10 units beyond the outer frame on every side. It is drawn
        ' with the thick style on the separate layer2Key.
        InitializeFrameWorkShape(drawFrameRed, layer2Key, True)

        '横方向ライン
        InitializeFrameWorkShape(page.Shapes.AddLine(New SdoPoint(leftTop.X, leftTop.Y + cellHeight), New SdoPoint(rightBottom.X, leftTop.Y + cellHeight)), layerKey, False)

        '縦方向ライン
        InitializeFrameWorkShape(page.Shapes.AddLine(New SdoPoint(leftTop.X + logoColumnWidth, leftTop.Y + cellHeight), New SdoPoint(leftTop.X + logoColumnWidth, leftTop.Y)), layerKey, False)
        ' The band line runs across the full width at leftTop.Y + cellHeight. The two vertical
        ' lines run from it back to leftTop.Y at the logo/middle and middle/right boundaries. No
        ' line divides the right area's label and value sub-columns.
        InitializeFrameWorkShape(page.Shapes.AddLine(New SdoPoint(leftTop.X + logoColumnWidth + commentColumnWidth, leftTop.Y + cellHeight), New SdoPoint(leftTop.X + logoColumnWidth + commentColumnWidth, leftTop.Y)), layerKey, False)

        'ロゴの位置 左からの左詰め
        Dim firstlabelLeft As Double = Convert.ToDouble(73 * scale)

        ' The logo is optional. It is read from TC_LOGO.dxf in the DxfData2 folder under the
        ' application directory, and its shapes are copied into this page's layerKey layer.
        If sysDoc.Properties.CadLogoVisible = True Then
            Dim unitM As UnitDxfManager = New UnitDxfManager(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "DxfData2"))
            Dim newShapes As SdoShapeList = page.Shapes.AddShapeCopy(unitM.CreateUnitShapeFromFileName("TC_LOGO.dxf", "DETAIL"), page.Layers(layerKey))
            For Each shape As SdoShape In newShapes
                InitializeFrameWorkShape(shape, layerKey, False)
                ' Only the top-most copied shape is pinned and scaled; the other copied shapes
                ' receive only the framework styling. Its left-bottom corner goes 73*scale in from
                ' the left edge at three quarters of the band height.
                If shape Is shape.TopMost Then
                    drawShape = shape
                    drawShape.PinType = SdoShapePinTypes.LeftBottom
                    drawShape.Pin = New SdoPoint(leftTop.X + firstlabelLeft, leftTop.Y + cellHeight / 4 * 3)
                    drawShape.Refresh()
                    ' The logo is scaled so its height becomes a quarter of cellHeight,
                    ' whatever size the DXF was drawn at, so it ends at the horizontal line.
                    ' Scaling about the pin keeps the left-bottom corner where it was just placed.
                    Dim fixedScale As Double = (cellHeight / 4) / drawShape.Height
                    drawShape.ChangeScale(drawShape.Pin, fixedScale, fixedScale)
                    drawShape.Refresh()
                End If
            Next
        End If

        '図面タイトル
        If title.Length > 0 Then
            firstlabelLeft = Convert.ToDouble(73 * scale)

            ' The title lives in the logo column below the logo. It is pinned left-bottom at
            ' cellHeight / 4 with a height of cellHeight / 2, so it spans from a quarter to three
            ' quarters of the band. Its text is twice the label font size, shrinking to fit the
            ' column width.
            Dim titleShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), title)
            InitializeFrameWorkShape(titleShape, layerKey, False)
            titleShape.PinType = SdoShapePinTypes.LeftBottom
            titleShape.TextFontName = _textFontName
            titleShape.TextFontHeight = fontSize * 2
            titleShape.Width = logoColumnWidth
            titleShape.Height = cellHeight / 2
            titleShape.TextShrinkToFit = True
            titleShape.TextNonAutoSize = True
            titleShape.TextVAligin = SdoTextVAlignTypes.上詰め
            titleShape.TextHAligin = SdoTextHAlignTypes.左揃え
            titleShape.Pin = New SdoPoint(leftTop.X + Convert.ToDouble(10 * scale), leftTop.Y + cellHeight / 4)
            titleShape.Refresh()
        End If

        '社名ラベル
        firstlabelLeft = Convert.ToDouble(20 * scale)

        ' First middle row, customer name. Labels start 20*scale inside the middle column and
        ' values start 256*scale inside it. Both are pinned by their left-top corner on the band
        ' line at leftTop.Y + cellHeight.
        Dim companyNameLabelShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0022"))
        InitializeFrameWorkShape(companyNameLabelShape, layerKey, False)
        companyNameLabelShape.PinType = SdoShapePinTypes.LeftTop
        companyNameLabelShape.TextFontName = _textFontName
        companyNameLabelShape.TextFontHeight = fontSize
        companyNameLabelShape.Pin = New SdoPoint(leftTop.X + logoColumnWidth + firstlabelLeft, leftTop.Y + cellHeight)
        companyNameLabelShape.Refresh()

        '社名値
        firstlabelLeft = Convert.ToDouble(256 * scale)

        Dim companyNameValueShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), sysDoc.Properties.CustomerName)
        InitializeFrameWorkShape(companyNameValueShape, layerKey, False)
        companyNameValueShape.PinType = SdoShapePinTypes.LeftTop
        companyNameValueShape.TextFontName = _textFontName
        companyNameValueShape.TextFontHeight = fontSize
        companyNameValueShape.TextShrinkToFit = True
        companyNameValueShape.TextNonAutoSize = True
        companyNameValueShape.TextVAligin = Belnedex.DrawingObjects.SdoTextVAlignTypes.中央揃え
        ' Value boxes end 20*scale before the middle column's right edge, so at scale 1 they are
        ' 1925 - 256 - 20 = 1649 wide. The box is sized explicitly with shrink-to-fit on, rather
        ' than taking the text's natural size.
        companyNameValueShape.Width = commentColumnWidth - firstlabelLeft - Convert.ToDouble(20 * scale)
        companyNameValueShape.Height = cellHeight / 4
        companyNameValueShape.Pin = New SdoPoint(leftTop.X + logoColumnWidth + firstlabelLeft, leftTop.Y + cellHeight)
        companyNameValueShape.Refresh()

        '承認ラベル
        firstlabelLeft = Convert.ToDouble(20 * scale)

        Dim approveLabelShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0023"))
        InitializeFrameWorkShape(approveLabelShape, layerKey, False)
        approveLabelShape.PinType = SdoShapePinTypes.LeftTop
        approveLabelShape.TextFontName = _textFontName
        approveLabelShape.TextFontHeight = fontSize
        approveLabelShape.Refresh()
        ' Each later row's top moves a quarter cell toward leftTop.Y: row 2 at cellHeight * 3/4,
        ' row 3 at 1/2 and row 4 at 1/4.
        approveLabelShape.Pin = New SdoPoint(leftTop.X + logoColumnWidth + firstlabelLeft, leftTop.Y + (cellHeight - cellHeight / 4))
        approveLabelShape.Refresh()

        '承認値
        firstlabelLeft = Convert.ToDouble(256 * scale)

        ' The second-row value is the document's subject name, laid out like the customer value
        ' above it.
        Dim approveValueShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), sysDoc.Properties.SubjectName)
        InitializeFrameWorkShape(approveValueShape, layerKey, False)
        approveValueShape.PinType = SdoShapePinTypes.LeftTop
        approveValueShape.TextFontName = _textFontName
        approveValueShape.Width = commentColumnWidth - firstlabelLeft - Convert.ToDouble(20 * scale)
        approveValueShape.Height = cellHeight / 4
        approveValueShape.TextFontHeight = fontSize
        approveValueShape.TextShrinkToFit = True
        approveValueShape.TextNonAutoSize = True
        approveValueShape.TextVAligin = Belnedex.DrawingObjects.SdoTextVAlignTypes.中央揃え
        approveValueShape.Pin = New SdoPoint(leftTop.X + logoColumnWidth + firstlabelLeft, leftTop.Y + (cellHeight - cellHeight / 4))
        approveValueShape.Refresh()

        '図面番号ラベル
        firstlabelLeft = Convert.ToDouble(20 * scale)

        Dim cadDrawingNoLabelShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0039"))
        InitializeFrameWorkShape(cadDrawingNoLabelShape, layerKey, False)
        cadDrawingNoLabelShape.PinType = SdoShapePinTypes.LeftTop
        cadDrawingNoLabelShape.TextFontName = _textFontName
        cadDrawingNoLabelShape.TextFontHeight = fontSize
        cadDrawingNoLabelShape.Refresh()
        ' Third middle row: the drawing number passed in by the caller.
        cadDrawingNoLabelShape.Pin = New SdoPoint(leftTop.X + logoColumnWidth + firstlabelLeft, leftTop.Y + (cellHeight - cellHeight / 4 * 2))
        cadDrawingNoLabelShape.Refresh()

        '図面番号値
        firstlabelLeft = Convert.ToDouble(256 * scale)

        Dim cadDrawingNoValueShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), cadDrawingNo)
        InitializeFrameWorkShape(cadDrawingNoValueShape, layerKey, False)
        cadDrawingNoValueShape.PinType = SdoShapePinTypes.LeftTop
        cadDrawingNoValueShape.TextFontName = _textFontName
        cadDrawingNoValueShape.Width = commentColumnWidth - firstlabelLeft - Convert.ToDouble(20 * scale)
        cadDrawingNoValueShape.Height = cellHeight / 4
        cadDrawingNoValueShape.TextFontHeight = fontSize
        cadDrawingNoValueShape.TextShrinkToFit = True
        cadDrawingNoValueShape.TextNonAutoSize = True
        cadDrawingNoValueShape.TextVAligin = Belnedex.DrawingObjects.SdoTextVAlignTypes.中央揃え
        cadDrawingNoValueShape.Pin = New SdoPoint(leftTop.X + logoColumnWidth + firstlabelLeft, leftTop.Y + (cellHeight - cellHeight / 4 * 2))
        cadDrawingNoValueShape.Refresh()

        '部屋名：
        If Not floor Is Nothing Then
            ' The fourth middle row, at cellHeight / 4, is drawn only when a floor is given.
            ' Without one, that row stays blank.
            firstlabelLeft = Convert.ToDouble(20 * scale)

            Dim keChoRoomCodeLabel As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0040"))
            InitializeFrameWorkShape(keChoRoomCodeLabel, layerKey, False)
            keChoRoomCodeLabel.PinType = SdoShapePinTypes.LeftTop
            keChoRoomCodeLabel.TextFontName = _textFontName
            keChoRoomCodeLabel.TextFontHeight = fontSize
            keChoRoomCodeLabel.Refresh()
            keChoRoomCodeLabel.Pin = New SdoPoint(leftTop.X + logoColumnWidth + firstlabelLeft, leftTop.Y + (cellHeight - cellHeight / 4 * 3))
            keChoRoomCodeLabel.Refresh()

            firstlabelLeft = Convert.ToDouble(256 * scale)

            ' The room value is the floor's Text, in a box the same size as the other middle
            ' values.
            Dim keChoRoomCodeValue As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), floor.Text)
            InitializeFrameWorkShape(keChoRoomCodeValue, layerKey, False)
            keChoRoomCodeValue.PinType = SdoShapePinTypes.LeftTop
            keChoRoomCodeValue.TextFontName = _textFontName
            keChoRoomCodeValue.Width = commentColumnWidth - firstlabelLeft - Convert.ToDouble(20 * scale)
            keChoRoomCodeValue.Height = cellHeight / 4
            keChoRoomCodeValue.TextFontHeight = fontSize
            keChoRoomCodeValue.TextShrinkToFit = True
            keChoRoomCodeValue.TextNonAutoSize = True
            keChoRoomCodeValue.TextVAligin = Belnedex.DrawingObjects.SdoTextVAlignTypes.中央揃え
            keChoRoomCodeValue.Pin = New SdoPoint(leftTop.X + logoColumnWidth + firstlabelLeft, leftTop.Y + (cellHeight - cellHeight / 4 * 3))
            keChoRoomCodeValue.Refresh()
        End If


        '作図日付ラベル
        firstlabelLeft = Convert.ToDouble(20 * scale)

        Dim dateLabelShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0024"))
        InitializeFrameWorkShape(dateLabelShape, layerKey, False)
        dateLabelShape.PinType = SdoShapePinTypes.LeftTop
        dateLabelShape.TextFontName = _textFontName
        dateLabelShape.TextFontHeight = fontSize
        dateLabelShape.Refresh()
        ' In the right area, labels start 20*scale past the middle/right boundary. Values start
        ' 20*scale past one further unitColumnWidth, and the same four row offsets are used.
        dateLabelShape.Pin = New SdoPoint(leftTop.X + logoColumnWidth + commentColumnWidth + firstlabelLeft, leftTop.Y + cellHeight)
        dateLabelShape.Refresh()

        '作図日付値
        firstlabelLeft = Convert.ToDouble(20 * scale)

        ' The date is taken when the frame is drawn and formatted with the current culture's short
        ' date pattern.
        Dim dateValueShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), Date.Now.ToShortDateString())
        InitializeFrameWorkShape(dateValueShape, layerKey, False)
        dateValueShape.PinType = SdoShapePinTypes.LeftTop
        dateValueShape.TextFontName = _textFontName
        ' Right-hand value boxes are unitColumnWidth minus 40*scale wide, which is 481 - 40 = 441
        ' at scale 1.
        dateValueShape.Width = unitColumnWidth - firstlabelLeft - Convert.ToDouble(20 * scale)
        dateValueShape.Height = cellHeight / 4
        dateValueShape.TextVAligin = Belnedex.DrawingObjects.SdoTextVAlignTypes.中央揃え
        dateValueShape.TextFontHeight = fontSize
        dateValueShape.TextShrinkToFit = True
        dateValueShape.TextNonAutoSize = True
        dateValueShape.Refresh()
        dateValueShape.Pin = New SdoPoint(leftTop.X + logoColumnWidth + commentColumnWidth + unitColumnWidth + firstlabelLeft, leftTop.Y + cellHeight)
        dateValueShape.Refresh()

        '縮尺ラベル
        firstlabelLeft = Convert.ToDouble(20 * scale)

        Dim scaleLabelShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0025"))
        InitializeFrameWorkShape(scaleLabelShape, layerKey, False)
        scaleLabelShape.PinType = SdoShapePinTypes.LeftTop
        scaleLabelShape.TextFontName = _textFontName
        scaleLabelShape.TextFontHeight = fontSize
        scaleLabelShape.Refresh()
        scaleLabelShape.Pin = New SdoPoint(leftTop.X + logoColumnWidth + commentColumnWidth + firstlabelLeft, leftTop.Y + (cellHeight - cellHeight / 4))
        scaleLabelShape.Refresh()

        '縮尺値
        firstlabelLeft = Convert.ToDouble(20 * scale)

        Dim scaleValue As String = ""
        ' A paper scale of 0 prints None. Any other value prints as a ratio, so 50 gives "1 / 50",
        ' using the default current-culture formatting of the Double.
        If paperScale = 0 Then
            scaleValue = "None"
        Else
            scaleValue = "1 / " + paperScale.ToString()
        End If

        Dim scaleValueShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), scaleValue)
        InitializeFrameWorkShape(scaleValueShape, layerKey, False)
        scaleValueShape.PinType = SdoShapePinTypes.LeftTop
        scaleValueShape.TextFontName = _textFontName
        scaleValueShape.TextFontHeight = fontSize
        scaleValueShape.Width = unitColumnWidth - firstlabelLeft - Convert.ToDouble(20 * scale)
        scaleValueShape.Height = cellHeight / 4
        scaleValueShape.TextVAligin = Belnedex.DrawingObjects.SdoTextVAlignTypes.中央揃え
        scaleValueShape.TextShrinkToFit = True
        scaleValueShape.TextNonAutoSize = True
        scaleValueShape.Refresh()
        scaleValueShape.Pin = New SdoPoint(leftTop.X + logoColumnWidth + commentColumnWidth + unitColumnWidth + firstlabelLeft, leftTop.Y + (cellHeight - cellHeight / 4))
        scaleValueShape.Refresh()

        '単位ラベル
        firstlabelLeft = Convert.ToDouble(20 * scale)

        Dim unitLabelShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0026"))
        InitializeFrameWorkShape(unitLabelShape, layerKey, False)
        unitLabelShape.PinType = SdoShapePinTypes.LeftTop
        unitLabelShape.TextFontName = _textFontName
        unitLabelShape.TextFontHeight = fontSize
        unitLabelShape.Refresh()
        unitLabelShape.Pin = New SdoPoint(leftTop.X + logoColumnWidth + commentColumnWidth + firstlabelLeft, leftTop.Y + (cellHeight - cellHeight / 4 * 2))
        unitLabelShape.Refresh()

        '単位値
        firstlabelLeft = Convert.ToDouble(20 * scale)

        ' The unit value is the document's unit text for diameters.
        Dim unitValueShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), sysDoc.UnitSetting.GetUnitText(PhysicalUnitType.Diameter, False))
        InitializeFrameWorkShape(unitValueShape, layerKey, False)
        unitValueShape.PinType = SdoShapePinTypes.LeftTop
        unitValueShape.TextFontName = _textFontName
        unitValueShape.TextFontHeight = fontSize
        unitValueShape.Width = unitColumnWidth - firstlabelLeft - Convert.ToDouble(20 * scale)
        unitValueShape.Height = cellHeight / 4
        unitValueShape.TextVAligin = Belnedex.DrawingObjects.SdoTextVAlignTypes.中央揃え
        unitValueShape.TextShrinkToFit = True
        unitValueShape.TextNonAutoSize = True
        unitValueShape.Refresh()
        unitValueShape.Pin = New SdoPoint(leftTop.X + logoColumnWidth + commentColumnWidth + unitColumnWidth + firstlabelLeft, leftTop.Y + (cellHeight - cellHeight / 4 * 2))
        unitValueShape.Refresh()

        'ページ番号ラベル
        firstlabelLeft = Convert.ToDouble(20 * scale)

        ' Fourth right-hand row, sheet number: its label lines up with the room row in the middle
        ' column.
        Dim SheetnumberLabelShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0041"))
        InitializeFrameWorkShape(SheetnumberLabelShape, layerKey, False)
        SheetnumberLabelShape.PinType = SdoShapePinTypes.LeftTop
        SheetnumberLabelShape.TextFontName = _textFontName
        SheetnumberLabelShape.TextFontHeight = fontSize
        SheetnumberLabelShape.Refresh()
        SheetnumberLabelShape.Pin = New SdoPoint(leftTop.X + logoColumnWidth + commentColumnWidth + firstlabelLeft, leftTop.Y + (cellHeight - cellHeight / 4 * 3))
        SheetnumberLabelShape.Refresh()

        'ページ番号値
        firstlabelLeft = Convert.ToDouble(20 * scale)

        ' A pageCount of 0 leaves the sheet number blank; any other count prints as is.
        Dim sheetNumberValueShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), If(pageCount = 0, "", pageCount.ToString()))
        InitializeFrameWorkShape(sheetNumberValueShape, layerKey, False)
        sheetNumberValueShape.PinType = SdoShapePinTypes.LeftTop
        sheetNumberValueShape.TextFontName = _textFontName
        sheetNumberValueShape.TextFontHeight = fontSize
        sheetNumberValueShape.Width = unitColumnWidth - firstlabelLeft - Convert.ToDouble(20 * scale)
        sheetNumberValueShape.Height = cellHeight / 4
        sheetNumberValueShape.TextVAligin = Belnedex.DrawingObjects.SdoTextVAlignTypes.中央揃え
        sheetNumberValueShape.TextShrinkToFit = True
        sheetNumberValueShape.TextNonAutoSize = True
        sheetNumberValueShape.Refresh()
        sheetNumberValueShape.Pin = New SdoPoint(leftTop.X + logoColumnWidth + commentColumnWidth + unitColumnWidth + firstlabelLeft, leftTop.Y + (cellHeight - cellHeight / 4 * 3))
        sheetNumberValueShape.Refresh()

    End Sub

    ''' <summary>
    ''' Converts a 1-based number to spreadsheet-style letters, where q chooses the first letter and
    ''' r (1 to 26) the last. For example, 1 gives A, 26 gives Z, 27 gives AA, 52 gives AZ and 53
    ''' gives BA. Only 1 to 702 (ZZ) yields letters; other inputs produce characters outside A–Z.
    ''' </summary>
    Private Shared Function GetAlphabet(ByVal num As Integer) As String
        Dim q As Integer = 0
        Dim r As Integer
        Dim str As String = ""

        ' Subtracting 1 before dividing keeps multiples of 26 from carrying. For 26, q = 25 \ 26 =
        ' 0 and r = 25 Mod 26 + 1 = 26, giving Z rather than A followed by @.
        q = (num - 1) \ 26
        r = (num - 1) Mod 26 + 1
        ' A zero quotient means one letter; otherwise q gives the leading letter, since &H40 + 1
        ' is A.
        If q <> 0 Then
            str = String.Format("{0:c}{1:c}", Chr(&H40 + q), Chr(&H40 + r))
        Else
            str = String.Format("{0:c}", Chr(&H40 + r))
        End If

        Return str
    End Function

End Class
