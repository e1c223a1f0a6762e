' Builds the title-block frame and caption texts of an exported CAD drawing page, and places a
' fixed cautionary note on each page in the page list. AddDrawingFrameDxf copies the shapes of a
' named frame file onto the page. It scales the frame to fit the requested rectangle, then lays
' out the subject name, drawing name, date, paper scale and page number at offsets derived from
' one frame scale factor. The parameterless-list AddPrecautionaryStatement first shifts each
' page's shapes into a margin box that grows with the drawing, then hands that box to the overload
' that writes the note. InitializeShape sets line style and layer by layer name, and
' GetOutDoorUnits groups outdoor-unit shapes by page in left-to-right order.
Imports System.Text

Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports Belnedex.ExBook.EC
Imports Belnedex.Win.Drawing
Imports System.Drawing.Imaging

Partial Public Class CadDataExportPage
    '系統データ

#Region "Member"
    '一枠に出図するブランチ数
    Private Const _branchCount As Integer = 60
    '枠のサイズ
    'ユニットdxfの管理クラス
    'ダイアグラム登録用システム要素
    'シート（枠）一覧
    'ユニット構成ツリー(検索用)
#End Region

#Region "Shared Member"

#End Region

#Region "Method"
    ''' <summary>
    ''' 一部自社図面用枠を作成
    ''' </summary>
    ''' <param name="page">枠を作成するページ</param>
    ''' <param name="layerKey">レイヤキー</param>
    ''' <param name="layer2Key">レイヤキー</param>
    ''' <param name="insertPoint">挿入座標</param>
    ''' <param name="width">幅</param>
    ''' <param name="height">高さ</param>
    ''' <param name="sysDoc">システムドキュメント</param>
    ''' <param name="cadDrawingNo">図面番号</param>
    ''' <param name="paperScale">図面用紙縮尺</param>
    ''' <param name="pageCount"></param>
    ''' <param name="title"></param>
    ''' <param name="floor"></param>
    ''' <remarks></remarks>
    Public Sub AddDrawingFrameDxf(ByVal page As SdoPage, ByVal layerKey As Integer, ByVal layer2Key As Integer, ByVal insertPoint As SdoPoint, ByVal width As Double, ByVal height As Double, ByVal sysDoc As Document, ByVal cadDrawingNo As String, ByVal paperScale As Double, ByVal pageCount As Integer, ByVal title As String, ByVal floor As Floor)

        '基準点
        Dim basePoint As New SdoPoint(insertPoint)
        '頂点(右下)
        Dim gPoint As New SdoPoint(insertPoint.X + width, insertPoint.Y + height)

        '記載できる最大文字数の想定(3850mmでの)
        Dim memoWidthBase As Integer = 140 '備考
        ' With ReductionWidth these three column widths sum back to _pageWidth, so frameScale
        ' reduces to width / _pageWidth. If width equals _pageWidth the scale is 1 and every
        ' column and row keeps its base size. At half that width the scale is 0.5, so
        ' MiRegistarWidth becomes 695 and the date column becomes 235.
        Dim MiRegistarWidthBase As Integer = 1390 '承認
        Dim DiRegistarWidthBase As Integer = 1390 '作成
        Dim cadDrawingUpDateDateBase As Integer = 470 '作成年月日
        '基準枠幅から右枠部の幅を差し引いたもの
        Dim ReductionWidth As Integer = _pageWidth - MiRegistarWidthBase - DiRegistarWidthBase - cadDrawingUpDateDateBase
        '枠のスケール
        Dim frameScale As Decimal = CType(width / (MiRegistarWidthBase + ReductionWidth + DiRegistarWidthBase + cadDrawingUpDateDateBase), Decimal)

        '備考
        Dim memoWidth As Integer = CType(memoWidthBase * frameScale, Integer)
        '承認
        Dim MiRegistarWidth As Integer = CType(MiRegistarWidthBase * frameScale, Integer)
        '作成
        Dim DiRegistarWidth As Integer = CType(DiRegistarWidthBase * frameScale, Integer)
        '作成年月日
        Dim cadDrawingUpDateDate As Integer = CType(cadDrawingUpDateDateBase * frameScale, Integer)
        '図面名称
        Dim drawingNameWidth As Integer = CType(width - MiRegistarWidth - DiRegistarWidth - cadDrawingUpDateDate, Integer)

        '高さ
        Dim subjectNameRowHeight As Integer = CType(110 * frameScale, Integer)
        ' Row heights are vertical offsets from the insert point. The text pins below land on
        ' them: 110, 150 and 210 units at scale 1. Each product is rounded to an Integer when
        ' converted.
        Dim drawingNameRowHeight As Integer = CType(150 * frameScale, Integer)
        Dim executoinNameRowHeight As Integer = CType(210 * frameScale, Integer) '作図年月日
        Dim executionTypeRowHeight As Integer = CType(200 * frameScale, Integer)

        ' Every caption uses this single font height, 60 units times the frame scale. The date and
        ' scale boxes are also this tall.
        Dim titleAreaTextHeight As Double = CType(60 * frameScale, Double) '文字設定が一律のため変更不可

        '外部枠ユニットオブジェクト
        Dim chidtfloorUnit As SdoShape = Nothing
        ' Reused for each caption below as the horizontal offset of the text inside its column.
        ' The value is reassigned before each shape is placed.
        Dim chidFloorSystemText As Double
        '基準点
        Dim basePinPoint As SdoPoint
        ' Together with basePinPoint this bounds the smallest and largest pin coordinates of the
        ' copied frame shapes.
        Dim rightBottomPinPoint As SdoPoint
        '外部枠基準ユニット倍率
        Dim startRateX As Double
        Dim startRateY As Double
        ' Uniform factor applied to the outer frame, so it keeps its proportions while fitting the
        ' target rectangle.
        Dim shareRate As Double
        Dim unitShapeList As SdoShapeList

        ' Starts empty so that, if the frame file cannot be copied, the bounding loop is skipped
        ' and both corners fall back to the origin.
        unitShapeList = New SdoShapeList
        'p2_連続フレーム2020向上（内枠ベース）
        Dim frameFileName As String = "cad_frame_japan_2020"

        '外部枠
        If frameFileName.Length > 0 Then
            'ファイル名の指定がない場合は，フレームオブジェクト作成をスキップする
            Try
                ' Creates the frame unit from the named file and copies it onto the frame layer.
                ' Any exception is swallowed, and then the list stays empty.
                unitShapeList = page.Shapes.AddShapeCopy(Me._unitDxfManager.CreateUnitShapeFromFileName(frameFileName, CadDataExportPage.FrameLayerName), page.Layers.ItemOfText(CadDataExportPage.FrameLayerName), Nothing, True)
            Catch ex As Exception
            End Try
        End If
        'SHAPEの群に対応する座標
        basePinPoint = If(unitShapeList.Count > 0, unitShapeList(0).Pin, New SdoPoint(0, 0))
        ' The pin bounds are seeded from the first copied shape, or from the origin when none was
        ' copied.
        rightBottomPinPoint = If(unitShapeList.Count > 0, unitShapeList(0).Pin, New SdoPoint(0, 0))
        'SHAPE群に対応するサイズの最大,最小
        For Each unit As SdoShape In unitShapeList
            '枠のサイズ,座標の取得
            '基準座標の設定
            If unit.Pin.X < basePinPoint.X Then
                ' Only the minimum is tested first. Both corners start from the same pin, so a
                ' value below the current minimum can never also exceed the maximum. That makes
                ' the ElseIf sufficient.
                basePinPoint.X = unit.Pin.X
            ElseIf unit.Pin.X > rightBottomPinPoint.X Then
                rightBottomPinPoint.X = unit.Pin.X
            End If
            If unit.Pin.Y < basePinPoint.Y Then
                ' Same min/max tracking for the vertical axis.
                basePinPoint.Y = unit.Pin.Y
            ElseIf unit.Pin.Y > rightBottomPinPoint.Y Then
                rightBottomPinPoint.Y = unit.Pin.Y
            End If
        Next
        ' Spans of the pin positions, used as the frame's current extent for the fit ratio.
        startRateX = rightBottomPinPoint.X - basePinPoint.X
        startRateY = rightBottomPinPoint.Y - basePinPoint.Y
        ' A zero span occurs with a single shape or none. Clamping it to 1 avoids dividing by
        ' zero, and the ratio then equals the target size itself.
        If startRateX <= 0 Then startRateX = 1
        If startRateY <= 0 Then startRateY = 1
        '枠との比率
        Dim rateWidth As Double = (gPoint.X - basePoint.X) / startRateX

        ' For pin spans of 100 by 50 and a 400 by 300 target, the ratios are 4 and 6. The larger
        ' value, 6, is chosen below.
        Dim rateHeight As Double = (gPoint.Y - basePoint.Y) / startRateY
        '大きいほうに合わせる
        shareRate = Math.Max(rateWidth, rateHeight)

        '外部枠
        For Each unit In unitShapeList
            ' Every copied shape is restyled with the unit layer's line settings and moved to that
            ' layer, even though it was copied onto the frame layer.
            Me.InitializeShape(unit, CadDataExportPage.UnitLayerName)
            ' Only the outermost shape is scaled and moved. Its children are expected to follow
            ' it.
            If unit Is unit.TopMost() Then

                chidtfloorUnit = unit
                InitializeShape(chidtfloorUnit, CadDataExportPage.UnitLayerName)
                ' Scales about the shape's own pin, so the pin stays fixed until it is reassigned
                ' on the next line.
                chidtfloorUnit.ChangeScale(chidtfloorUnit.Pin, shareRate, shareRate)
                ' The centre is half the width and height measured from the insert point.
                chidtfloorUnit.Pin = New SdoPoint(basePoint.X + (gPoint.X - basePoint.X) * 0.5, basePoint.Y + (gPoint.Y - basePoint.Y) * 0.5)
                ' For insert point (0,0), width 400 and height 300, the frame is centred at
                ' (200,150) before this refresh.
                chidtfloorUnit.Refresh()
            End If
        Next
        chidFloorSystemText = CType(73 * frameScale, Double)
        ' The second assignment is the one in effect, so the label sits 500 scaled units right of
        ' the memo column.
        chidFloorSystemText = CType(500 * frameScale, Double)

        ' Caption label taken from the multi-language resources, anchored at its left-bottom
        ' corner.
        Dim tittleText3 As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0080"), -1)
        Me.InitializeFrameWorkShape(tittleText3, layerKey, False)
        tittleText3.PinType = SdoShapePinTypes.LeftBottom
        tittleText3.Height = titleAreaTextHeight * 2
        tittleText3.TextFontName = _textFontName
        tittleText3.TextFontHeight = CType(titleAreaTextHeight, Single)
        tittleText3.Refresh()
        ' The pin is set only after font and size have been applied and refreshed. The label's
        ' bottom edge sits on the drawing-name row height.
        tittleText3.Pin = New SdoPoint(basePoint.X + memoWidth + chidFloorSystemText, basePoint.Y + drawingNameRowHeight)
        tittleText3.Refresh()

        chidFloorSystemText = CType(192.0 * frameScale, Double)
        ' The subject name is width-limited to the drawing-name column minus its left offset and a
        ' 20-unit margin. It is shrunk to fit instead of overflowing.
        Dim drawingTitleShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), sysDoc.Properties.SubjectName, -1)
        Me.InitializeFrameWorkShape(drawingTitleShape, layerKey, False)
        drawingTitleShape.PinType = SdoShapePinTypes.LeftTop
        drawingTitleShape.TextFontName = _textFontName
        drawingTitleShape.Width = drawingNameWidth - chidFloorSystemText - (20 * frameScale)
        drawingTitleShape.Height = titleAreaTextHeight
        drawingTitleShape.TextFontHeight = CType(titleAreaTextHeight, Single)
        drawingTitleShape.TextShrinkToFit = True
        drawingTitleShape.TextNonAutoSize = True
        drawingTitleShape.TextVAligin = SdoTextVAlignTypes.中央揃え
        ' Placed on the execution row (210 scaled units down), left of the date column, with its
        ' top-left corner at the pin.
        drawingTitleShape.Pin = New SdoPoint(basePoint.X + memoWidth + MiRegistarWidth + chidFloorSystemText, basePoint.Y + executoinNameRowHeight)
        drawingTitleShape.Refresh()

        chidFloorSystemText = CType(192.0 * frameScale, Double)
        Dim drawingTitleShape2 As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), sysDoc.Properties.DrawingName, -1)
        Me.InitializeFrameWorkShape(drawingTitleShape2, layerKey, False)
        drawingTitleShape2.PinType = SdoShapePinTypes.LeftTop
        drawingTitleShape2.TextFontName = _textFontName
        drawingTitleShape2.Width = drawingNameWidth - chidFloorSystemText - (20 * frameScale)
        drawingTitleShape2.Height = titleAreaTextHeight
        drawingTitleShape2.TextFontHeight = CType(titleAreaTextHeight, Single)
        drawingTitleShape2.TextShrinkToFit = True
        drawingTitleShape2.TextNonAutoSize = True
        drawingTitleShape2.TextVAligin = SdoTextVAlignTypes.中央揃え
        ' Same column and size rules as the subject name, but on the 110-unit row.
        drawingTitleShape2.Pin = New SdoPoint(basePoint.X + memoWidth + MiRegistarWidth + chidFloorSystemText, basePoint.Y + subjectNameRowHeight)
        drawingTitleShape2.Refresh()

        '作図年月日
        chidFloorSystemText = CType(150 * frameScale, Double)
        ' The current date is formatted with the running culture's short date pattern. The value
        ' is produced at export time, not taken from the document.
        Dim executionDate As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), DateTime.Now.ToShortDateString, -1)
        Me.InitializeFrameWorkShape(executionDate, layerKey, False)
        executionDate.PinType = SdoShapePinTypes.LeftTop
        executionDate.TextFontName = _textFontName
        executionDate.Width = DiRegistarWidth - chidFloorSystemText - (20 * frameScale)
        executionDate.Height = titleAreaTextHeight
        executionDate.TextVAligin = SdoTextVAlignTypes.中央揃え
        executionDate.TextFontHeight = CType(titleAreaTextHeight, Single)
        executionDate.TextShrinkToFit = True
        executionDate.TextNonAutoSize = True
        executionDate.Refresh()
        ' The x offset skips the memo and two registrar columns, so the date sits in the
        ' right-hand block on the execution row.
        executionDate.Pin = New SdoPoint(basePoint.X + memoWidth + MiRegistarWidth + DiRegistarWidth + chidFloorSystemText, basePoint.Y + executoinNameRowHeight)
        executionDate.Refresh()


        '縮尺
        chidFloorSystemText = CType(150 * frameScale, Double)

        Dim strPaperScale As String = ""
        ' A zero scale shows "None". Otherwise the value is shown as a ratio, for example 50
        ' becomes "1 / 50", using the culture's number format.
        If paperScale = 0 Then
            strPaperScale = "None"
        Else
            strPaperScale = "1 / " & paperScale.ToString()
        End If
        Dim executionType As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), strPaperScale, -1)
        Me.InitializeFrameWorkShape(executionType, layerKey, False)
        executionType.PinType = SdoShapePinTypes.LeftTop
        executionType.TextFontName = _textFontName
        executionType.TextFontHeight = CType(titleAreaTextHeight, Single)
        executionType.Width = DiRegistarWidth - chidFloorSystemText - (20 * frameScale)
        executionType.Height = titleAreaTextHeight
        executionType.TextVAligin = SdoTextVAlignTypes.中央揃え
        executionType.TextShrinkToFit = True
        executionType.TextNonAutoSize = True
        executionType.Refresh()
        executionType.Pin = New SdoPoint(basePoint.X + memoWidth + MiRegistarWidth + DiRegistarWidth + chidFloorSystemText, basePoint.Y + subjectNameRowHeight)
        executionType.Refresh()

        chidFloorSystemText = CType(120 * frameScale, Double)
        ' A page count of 0 leaves the page number text empty.
        Dim pageNoShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), If(pageCount = 0, "", pageCount.ToString), -1)
        Me.InitializeFrameWorkShape(pageNoShape, layerKey, False)
        pageNoShape.PinType = SdoShapePinTypes.LeftBottom
        pageNoShape.TextFontName = _textFontName
        pageNoShape.TextFontHeight = CType(titleAreaTextHeight, Single)
        pageNoShape.Width = DiRegistarWidth - chidFloorSystemText - (20 * frameScale)
        pageNoShape.Height = titleAreaTextHeight * 1.2
        pageNoShape.TextVAligin = SdoTextVAlignTypes.中央揃え
        pageNoShape.TextShrinkToFit = True
        pageNoShape.TextNonAutoSize = True
        pageNoShape.Refresh()
        ' Sits in the last column, 20 scaled units above the drawing-name row, anchored at its
        ' bottom-left corner.
        pageNoShape.Pin = New SdoPoint(basePoint.X + memoWidth + MiRegistarWidth + DiRegistarWidth + cadDrawingUpDateDate + chidFloorSystemText, basePoint.Y + drawingNameRowHeight - (20 * frameScale))
        pageNoShape.Refresh()

        Dim pageNoName As Integer = pageNoShape.Text.Length
        ' The label moves right by _branchCount units per character of the page number. For page
        ' 12, two characters give (140 + 120) × frameScale = 260 at scale 1.
        chidFloorSystemText = CType((140 + pageNoName * _branchCount) * frameScale, Double)
        Dim pageNoTitile As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0079"), -1)
        Me.InitializeFrameWorkShape(pageNoTitile, layerKey, False)
        pageNoTitile.PinType = SdoShapePinTypes.LeftBottom
        pageNoTitile.Height = titleAreaTextHeight
        pageNoTitile.TextFontName = _textFontName
        pageNoTitile.TextFontHeight = CType(titleAreaTextHeight, Single)
        pageNoTitile.Refresh()
        ' Same baseline as the page number, so the label lines up with it on one row.
        pageNoTitile.Pin = New SdoPoint(basePoint.X + memoWidth + MiRegistarWidth + DiRegistarWidth + cadDrawingUpDateDate + chidFloorSystemText, basePoint.Y + drawingNameRowHeight - (20 * frameScale))
        pageNoTitile.Refresh()

    End Sub

    Private Sub AddPrecautionaryStatement(isWithOutOu As Boolean)

        Dim pageIndex As Integer

        ' Installation diagrams get no cautionary note. Their pages are left unmoved.
        If ConstructionParam.DiagramTypes = DiagramTypes.Installation Then
            Return
        End If


        pageIndex = 1
        For Each page As SdoPage In Me._sdoPageList
            ' Refreshes all shapes so the extent measured next reflects their current geometry.
            page.Shapes.RefreshAll()

            Dim startPoint As New SdoPoint(0, 0)
            ' Default note area is 1925 units wide and one row high, measured from the origin.
            Dim defaultEndPoint As New SdoPoint(1925, ConstructionParam.OneRowHeight)

            Dim range As SdoRectRegion = page.Shapes.GetAllRangeRect()
            ' A drawing wider than the default, less a 598 margin, widens the area and keeps its
            ' aspect ratio. For a 2402-wide drawing the width becomes 3000 and the height grows by
            ' 3000/1925.
            If defaultEndPoint.X - startPoint.X < range.Width + 598 Then
                defaultEndPoint = New SdoPoint(range.Width + 598, (range.Width + 598) / defaultEndPoint.X * defaultEndPoint.Y)
            End If
            ' Drawings taller than one row get a 600 vertical margin and others get 400. The
            ' height then grows and the width scales in proportion, using the possibly widened
            ' width.
            If range.Height > ConstructionParam.OneRowHeight Then
                If defaultEndPoint.Y - startPoint.Y < range.Height + 600 Then
                    defaultEndPoint = New SdoPoint((range.Height + 600) / defaultEndPoint.Y * defaultEndPoint.X, range.Height + 600)
                End If
            Else
                If defaultEndPoint.Y - startPoint.Y < range.Height + 400 Then
                    defaultEndPoint = New SdoPoint((range.Height + 400) / defaultEndPoint.Y * defaultEndPoint.X, range.Height + 400)
                End If
            End If

            ' Shapes above the origin are moved down so their top edge sits at 0. The extent is
            ' then measured again.
            If range.Y1 < startPoint.Y Then
                'オブジェクトが配置幅より上側に配置された場合
                page.Shapes.MoveOffset(0, (-1.0 * range.Y1))
                range = page.Shapes.GetAllRangeRect()
            End If

            ' When the flag is set, everything is pushed down another 400 units, leaving that band
            ' free.
            If isWithOutOu = True Then

                page.Shapes.MoveOffset(0, 400)
                range = page.Shapes.GetAllRangeRect()
            End If

            ' If the bottom plus a 200 margin passes the area's lower edge, shapes move up by
            ' exactly the overflow.
            If range.Y2 + 200 > defaultEndPoint.Y Then
                'オブジェクトが配置幅より下側に配置された場合
                page.Shapes.MoveOffset(0, -1 * (range.Y2 + 200 - defaultEndPoint.Y))
            End If

            ' Keeps a 200-unit left margin. With a left edge at 50, the shapes move 150 to the
            ' right.
            If range.X1 - 200 < startPoint.X Then
                'オブジェクトが配置幅より前側に配置された場合
                page.Shapes.MoveOffset(startPoint.X - (range.X1 - 200), 0)
            End If

            '文字を作成
            Dim layerKey2 As String = _systemItem.Text

            Dim title As String = If(Me.ViewPiping AndAlso Me.ViewWiring, MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0044"), _
                                    If(Me.ViewPiping, MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0042"), If(Me.ViewWiring, MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0043"), "")))

            ' Writes the note on the frame layer inside the box from the origin to the computed
            ' end point.
            Me.AddPrecautionaryStatement(page, page.Layers.ItemOfText(CadDataExportPage.FrameLayerName).Key, startPoint, defaultEndPoint.X - startPoint.X, defaultEndPoint.Y - startPoint.Y)

            pageIndex = pageIndex + 1
        Next

    End Sub

    ''' <summary>
    ''' Places one cautionary note in a box. Its offsets scale from the box width relative to
    ''' _pageWidth, as in the frame layout.
    ''' </summary>
    Private Sub AddPrecautionaryStatement(ByVal page As SdoPage, ByVal layerKey As Integer, ByVal insertPoint As SdoPoint, ByVal width As Double, ByVal height As Double)

        Dim basePoint As New SdoPoint(insertPoint)
        Dim gPoint As New SdoPoint(insertPoint.X + width, insertPoint.Y + height)

        '記載できる最大文字数の想定(3850mmでの)
        Dim memoWidthBase As Integer = 963
        Dim MiRegistarWidthBase As Integer = 481
        Dim DiRegistarWidthBase As Integer = 481
        '基準枠幅から右枠部の幅を差し引いたもの
        Dim ReductionWidth As Integer = _pageWidth - (memoWidthBase + MiRegistarWidthBase + DiRegistarWidthBase)
        '枠のスケール
        Dim frameScale As Decimal = CType(width / (memoWidthBase + ReductionWidth + MiRegistarWidthBase + DiRegistarWidthBase), Decimal)

        '備考
        Dim memoWidth As Integer = CType(963 * frameScale, Integer)
        '作成
        Dim MiRegistarWidth As Integer = CType(481 * frameScale, Integer)
        '承認
        Dim DiRegistarWidth As Integer = CType(481 * frameScale, Integer)
        '図面名称
        Dim drawingNameWidth As Integer = CType(width - memoWidth - MiRegistarWidth - DiRegistarWidth, Integer)
        '高さ
        Dim rowHeightBase1 As Integer = CType(200 * frameScale, Integer)
        ' Font height of the note, 40 units times the scale.
        Dim rowHeightBase2 As Double = CType(40 * frameScale, Double)

        ' The note sits 20 scaled units from the left edge and 210 scaled units below the top (200
        ' + 10). At scale 1 that is (20, 210) from the insert point.
        Dim textPoint As New SdoPoint(basePoint.X + 20 * frameScale, basePoint.Y + rowHeightBase1 + 10 * frameScale)
        ' A fixed sentence that is written directly rather than fetched from the multi-language
        ' resources.
        Dim statement As String = "操作配線と電源配線は系統図とは違う接続をしている可能性があります"
        Dim statementShape As SdoTextShape = page.Shapes.AddText(New SdoPoint(0, 0), statement, -1)
        Me.InitializeFrameWorkShape(statementShape, layerKey, False)
        ' The left-middle pin puts the text's vertical centre on the computed point.
        statementShape.PinType = SdoShapePinTypes.LeftMiddle
        statementShape.TextFontName = _textFontName
        ' The box is 2000 by 100 scaled units. Shrink-to-fit keeps longer text inside it instead
        ' of growing the shape.
        statementShape.Width = CType(2000 * frameScale, Double)
        statementShape.Height = CType(100 * frameScale, Double)
        statementShape.TextFontHeight = CType(rowHeightBase2, Single)
        statementShape.TextShrinkToFit = True
        statementShape.TextNonAutoSize = True
        statementShape.TextHAligin = SdoTextHAlignTypes.左揃え
        statementShape.TextVAligin = SdoTextVAlignTypes.下詰め
        statementShape.Pin = New SdoPoint(textPoint.X, textPoint.Y)
        statementShape.Refresh()

    End Sub

#Region "InitializeMethod"

    ''' <summary>
    ''' 図枠シェイプ初期処理
    ''' </summary>
    ''' <param name="shape">対象のシェイプ</param>
    ''' <param name="layerKey">レイヤキー</param>
    ''' <remarks></remarks>
    Private Sub InitializeShape(ByVal shape As SdoShape, ByVal layerKey As String)

        Select layerKey
            ' Line weights depend on the layer name: 0.1 by default, 0.2 for wiring-type layers
            ' and 0.5 for the frame. An unmatched name leaves the existing line settings
            ' untouched.
            Case CadDataExportPage.UnitLayerName
                shape.LineWidth = 0.1
                shape.LineStyle = Drawing2D.DashStyle.Solid
            Case CadDataExportPage.PipeSizeLayerName
                shape.LineWidth = 0.1
                shape.LineStyle = Drawing2D.DashStyle.Solid
            Case CadDataExportPage.BranchLayerName
                shape.LineWidth = 0.1
                shape.LineStyle = Drawing2D.DashStyle.Solid
            Case CadDataExportPage.ControlWiringLayerName
                shape.LineWidth = 0.2
                shape.LineStyle = Drawing2D.DashStyle.Solid
            Case CadDataExportPage.PowerSourceLayerName
                shape.LineWidth = 0.1
                shape.LineStyle = Drawing2D.DashStyle.Solid
            Case CadDataExportPage.BalancePipeLayerName
                shape.LineWidth = 0.1
                shape.LineStyle = Drawing2D.DashStyle.Solid
            Case CadDataExportPage.AbLineLayerName
                shape.LineWidth = 0.2
                shape.LineStyle = Drawing2D.DashStyle.Solid
            Case CadDataExportPage.RefrigerantPipeLayerName
                ' Refrigerant pipes are the only layer that also gets a constant width, 3, on top
                ' of line width 5.
                shape.LineWidth = 5
                shape.ConstantWidth = 3
                shape.LineStyle = Drawing2D.DashStyle.Solid
            Case CadDataExportPage.FrameLayerName
                shape.LineWidth = 0.5
                shape.LineStyle = Drawing2D.DashStyle.Solid
            Case CadDataExportPage.SingleFS3WireLayerName
                shape.LineWidth = 0.2
                shape.LineStyle = Drawing2D.DashStyle.Solid
        End Select

        ' Clears any per-print line widths so the width set above is the one used.
        shape.LinePrintWidth.Items.Clear()
        ' Resolves the layer by its text on the shape's own page, so the name must exist among
        ' that page's layers.
        shape.LayerKey = shape.OwnerCollection.Page.Layers.ItemOfText(layerKey).Key

    End Sub

    ''' <summary>
    ''' Returns the outdoor-unit shapes grouped by page, each list ordered by pin X from left to
    ''' right.
    ''' </summary>
    Private Function GetOutDoorUnits(items As IEnumerable(Of OutdoorUnit), sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape)) As Dictionary(Of SdoPage, List(Of SdoShape))

        Dim returnDic As New Dictionary(Of SdoPage, List(Of SdoShape))
        ' The sorted list per page orders shapes by their X coordinate as it is filled.
        Dim posDic As New Dictionary(Of SdoPage, SortedList(Of Decimal, SdoShape))

        For Each unit As ISystemObject In items
            ' Units missing from the link tree, or whose node has no shape, are silently skipped.
            If Me._cadUnitLinkTree.NodeDic.ContainsKey(unit) = True Then
                Dim node As CadUnitLinkTree.CadNode = Me._cadUnitLinkTree.NodeDic(unit)
                If sysShapeDic.ContainsKey(node) = True Then

                    If posDic.ContainsKey(sysShapeDic(node).OwnerCollection.Page) = False Then
                        posDic.Add(sysShapeDic(node).OwnerCollection.Page, New SortedList(Of Decimal, SdoShape))

                    End If
                    ' Two units at the same X on one page keep only the first shape. For X values
                    ' 300, 100 and 300 the result holds the 100 shape, then the first 300 shape.
                    If posDic(sysShapeDic(node).OwnerCollection.Page).ContainsKey(sysShapeDic(node).Pin.X) = False Then
                        posDic(sysShapeDic(node).OwnerCollection.Page).Add(sysShapeDic(node).Pin.X, sysShapeDic(node))

                    End If
                End If
            End If
        Next

        ' Copies each page's sorted shapes into a plain list, keeping the ascending X order.
        For Each page As SdoPage In posDic.Keys
            If returnDic.ContainsKey(page) = False Then
                returnDic.Add(page, New List(Of SdoShape))
            End If
            For Each xKey As Double In posDic(page).Keys
                returnDic(page).Add(posDic(page)(xKey))
            Next
        Next
        Return returnDic
    End Function


#End Region

#End Region

End Class
