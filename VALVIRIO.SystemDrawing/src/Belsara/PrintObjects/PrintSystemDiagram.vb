' Prints one system diagram page through the PrintDocumentBase print loop. Its content comes from
' a tubing system (optionally per floor and page index), a SystemDiaglamPrintItem, or a named
' diagram, depending on which constructor was used. Every constructor stores its source and calls
' Inital for fonts and orientation, and InitPrintItemPdf then picks the paper size and PDF output.
' On each page, PrintPageEventHandler sizes the graph area, asks the shared ReportSheet for the
' page and legend areas, draws them with DrawPage on the first page only, and then adds the title
' block and the sheet's overlay.
Option Explicit On 

Imports VALVIRIO.SystemDrawing
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports C1.C1Report
Imports ST.Common
Imports System.Drawing
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model

Imports VALVIRIO.SystemDrawing.Model.GlobalModule


Namespace Global.Belsara.PrintObjects
    Friend Class PrintSystemDiagram
        Inherits PrintDocumentBase

        ''' <summary>
        ''' Each column enum ends with max as an alias of its last member, so max is the highest
        ''' column index rather than an extra column.
        ''' </summary>
        Private Enum PowerWireWidthColumns
            系統
            記号
            最小太さ
            太さ1
            太さ2
            太さ3
            太さ4
            太さ5
            太さ6
            max = 太さ6
        End Enum

        Private Enum ControlWireColumns
            図面線種
            操作線の名称
            max = 操作線の名称
        End Enum

        Private Enum LimitDensityColumns
            記号
            冷媒量_室容量
            max = 冷媒量_室容量
        End Enum

        Private Enum PowerMarkColumns
            記号
            名称
            max = 名称
        End Enum

        Private Enum PowerWireColumns
            線種
            名称
            max = 名称
        End Enum

        Private Enum TubingSizeColumnsHeader
            記号
            配管サイズ
            _1
            _2
            _3
            _4
            max = _4
        End Enum

        Private Enum RenewalTubeColumnsHeader
            液管サイズ
            追加冷媒量
            _1
            _2
            _3
            _4
            max = _4
        End Enum

        Private Enum NameColumns
            物件名称_タイトル
            物件名称
            周波数_タイトル
            周波数
            max = 周波数
        End Enum

        ''' <summary>
        ''' None is the starting state; Inital and Reset both put _lastPrintedBlockKey back to it.
        ''' </summary>
        Private Enum PrintBlockKeys
            None
            タイトル
            限界濃度
            備考
            配管サイズ
            配管長チェック
            継手リスト
            機器リスト
            操作配線線種
            コントローラ一覧
            配線部材等の名称
            電源配線線種
            電源線こう長
        End Enum

        Private Enum JointTypeColumns
            記号
            継手類種類
            品番
            _1
            _2
            _3
            _4
            max = _4
        End Enum

        Private Enum UnitListColumns
            タイプ
            品番
            _1
            _2
            _3
            _4
            max = _4
        End Enum

        Private Enum TubingLengthColumns
            許容範囲
            _1
            _2
            _3
            _4
            max = _4
        End Enum

        Private Enum ControllerColumns
            記号 = 0
            コントローラ等の名称 = 1
            品番 = 2
            max = 品番
        End Enum

        Private Const _rowSystemCount As Integer = 4

        Private Const _noCountString As String = "-"
        Private Const _pageHeader As String = "S - "

        ''' <summary>
        ''' Recomputed at the start of every page from the printable area; SetTitle places the frame
        ''' lines and the title relative to it, so it must be set before SetTitle runs.
        ''' </summary>
        Private _graphArea As New RectangleF

        Private _textSize As SizeF
        Private _currentY As Single
        Private _currentX As Single
        Private _normalFontWidth As Single
        Private _normalFontHeight As Single
        Private _normalFontMarginTop As Single
        Private _currentTableUnderLine As Single
        Private _currentTableTopLine As Single

        Private _sheet As ReportSheet = Nothing
        Private _sdoWrapper As PrintingSdoWrapper = Nothing

        Private _dummyContainer As Panel = Nothing

        Private _usedTubingSystems As SortedList(Of Integer, TubingSystem) = Nothing
        Private _usedDiagrams As List(Of InputModeTypes) = Nothing
        Private _systemIndex As Integer = 0
        Private _lastPrintedBlockKey As PrintBlockKeys = PrintBlockKeys.None

        Private _ts As TubingSystem = Nothing
        Private _floor As Floor = Nothing           '通常は、_ts.Floors(index)である
        Private _pageIndex As Integer = 0
        Private _pi As SystemDiaglamPrintItem = Nothing
        Private _instDiagName As String = ""
        Private _paperKind As System.Drawing.Printing.PaperKind = System.Drawing.Printing.PaperKind.A4
        ''' <summary>
        ''' Set only by the constructor that takes IsNewPageLegend; it is copied onto the sheet's
        ''' IsNewPageLegendPDF flag just for the layout calls of one page.
        ''' </summary>
        Private _isNewpageLegend As Boolean = False
        ''' <summary>
        ''' Chosen per page: True for print-item and named-diagram pages, False for tubing-system
        ''' pages; DrawPage centres the image only when it is True.
        ''' </summary>
        Private _centerImage As Boolean = False
        Private _titleTop As Single = 0F

        '1つのTubingSystemのみを出力する
        Public Sub New(ByVal root As Root, ByVal sheet As ReportSheet, ByVal ts As TubingSystem, ByVal floor As Floor, pageIndex As Integer,
                       ByVal paperKind As System.Drawing.Printing.PaperKind)
            ' The base title comes from the sheet's TubingSystem text, not from ts; floor and
            ' pageIndex later choose which sheet page is fetched when IsPageBreak is set.
            MyBase.New(root, sheet.TubingSystem.Text)
            _sheet = sheet

            _ts = ts
            _floor = floor
            _pageIndex = pageIndex
            _paperKind = paperKind
            Inital()
        End Sub

        '1つのTubingSystemのみを出力する
        Public Sub New(ByVal root As Root, ByVal sheet As ReportSheet, ByVal ts As TubingSystem, pageIndex As Integer,
                       ByVal paperKind As System.Drawing.Printing.PaperKind, ByVal IsNewPageLegend As Boolean)
            ' With _floor left as Nothing, DrawPage bounds shapes with floor key 0 and SetTitle
            ' writes no floor or elevation line.
            MyBase.New(root, sheet.TubingSystem.Text)
            _sheet = sheet

            _ts = ts
            _floor = Nothing
            _pageIndex = pageIndex
            _paperKind = paperKind
            _isNewpageLegend = IsNewPageLegend
            Inital()
        End Sub

        'SystemDIagramを出力する
        Public Sub New(ByVal root As Root, ByVal sheet As ReportSheet, ByVal pi As SystemDiaglamPrintItem,
                       ByVal paperKind As System.Drawing.Printing.PaperKind)
            ' The item's own Text becomes the base title, and _ts stays Nothing so the page
            ' handler falls through to the _pi branch.
            MyBase.New(root, pi.Text)
            _sheet = sheet

            _pi = pi
            _paperKind = paperKind
            Inital()
        End Sub

        '1つの計算しない図を出力する
        Public Sub New(ByVal root As Root, ByVal sheet As ReportSheet, ByVal instDiagName As String,
                       ByVal paperKind As System.Drawing.Printing.PaperKind)
            ' The base title is empty; the diagram name is still shown as the subtitle by
            ' SetTitle.
            MyBase.New(root, "")
            _sheet = sheet

            _instDiagName = instDiagName
            _paperKind = paperKind
            Inital()
        End Sub

        ''' <summary>
        ''' Font sizes are fixed point values scaled by GetFontRate, e.g. a rate of 1.25 gives a
        ''' 20pt title and a 10pt normal font. Any font already held is disposed before being
        ''' replaced, so calling this again leaves no old font open. The sheet's orientation is
        ''' copied to the default page settings here, before InitPrintItemPdf chooses the paper
        ''' size.
        ''' </summary>
        Private Sub Inital()
            ' 初期化

            _pageNumber = 0
            _systemIndex = 0
            Dim fontSize1 As String = "16"
            Dim fontSize2 As String = "8"
            Dim tilteFontsize As Single = CSng(fontSize1) * GetFontRate()
            Dim normalFontSize As Single = CSng(fontSize2) * GetFontRate()

            If _titleFont IsNot Nothing Then
                _titleFont.Dispose()
            End If
            _titleFont = New Font(GlobalModule.SpgConstants.ReportFont, tilteFontsize)

            If _normalFont IsNot Nothing Then
                _normalFont.Dispose()
            End If
            _normalFont = New Font(GlobalModule.SpgConstants.ReportFont, normalFontSize)
            If _sheet.Orientation = ReportSheet.OrientationMode.Landscape Then
                _pd.DefaultPageSettings.Landscape = True
            Else
                _pd.DefaultPageSettings.Landscape = False
            End If
            _dummyContainer = New Panel()
            _dummyContainer.Size = New Size()
            _lastPrintedBlockKey = PrintBlockKeys.None

        End Sub

        ''' <summary>
        ''' Shadows the base Reset. Without resetting _pageNumber, a second print run would start
        ''' above 1 and PrintPageEventHandler would skip drawing the diagram.
        ''' </summary>
        Public Shadows Sub Reset()
            '初期化
            _pageNumber = 0
            _systemIndex = 0
            _lastPrintedBlockKey = PrintBlockKeys.None
        End Sub

        Public Sub InitPrintItemPdf(pdfDocument As C1.C1Pdf.C1PdfDocument)

            PrintDocument.PrinterSettings.DefaultPageSettings.Color = False
            ' The preview controller renders pages without sending them to a physical printer,
            ' which suits PDF output.
            PrintDocument.PrintController = New System.Drawing.Printing.PreviewPrintController()

            'papersize
            Dim printDoc As New System.Drawing.Printing.PrintDocument()
            Dim cSize As System.Drawing.Printing.PaperSize = Nothing
            ' Scans the default printer's paper sizes; if several share _paperKind the last one
            ' wins, and if none matches, cSize stays Nothing and that is what gets assigned.
            For Each page As System.Drawing.Printing.PaperSize In printDoc.PrinterSettings.PaperSizes
                If page.Kind = _paperKind Then
                    cSize = page
                End If
            Next

            PrintDocument.DefaultPageSettings.PaperSize = cSize

            PrintDocument.DefaultPageSettings.Color = True
            Margins = New Printing.Margins(10, 10, 10, 10)
            OutputMode = OutputModes.PDF

            Me.PdfDocument = pdfDocument

        End Sub

        Protected Overrides Sub PrintPageEventHandler(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            Dim printSpace As RectangleF = GetDrawArea(e)

            ' Incremented first, so the first call sees 1 and is the only one that draws the
            ' diagram below.
            _pageNumber += 1
            _textSize = e.Graphics.MeasureString("M", _normalFont)

            ' Metrics come from a measured "M"; rows are 1.2 times its height with a 0.15 top
            ' margin, e.g. a height of 10 gives 12 per row and 1.5 above the text.
            _normalFontWidth = _textSize.Width
            _normalFontHeight = _textSize.Height * 1.2F
            _normalFontMarginTop = _textSize.Height * 0.15F
            _titleTop = printSpace.Top

            ' Fixed offsets leave a band above for the title lines SetTitle draws 48 and 63 units
            ' above the area, plus a strip below; Letter and other paper, portrait and landscape
            ' each get their own values. For example, non-Letter portrait with printSpace top 20
            ' and height 1100 gives a graph area starting at 140 that is 950 high, shifted 9 left
            ' and 18 wider.
            If e.PageSettings.PaperSize.Kind = Printing.PaperKind.Letter Then
                If printSpace.Width < printSpace.Height Then
                    _graphArea = New RectangleF(printSpace.Left - 3, printSpace.Top + 107, printSpace.Width + 5, printSpace.Height - 141)
                Else
                    _graphArea = New RectangleF(printSpace.Left - 11, printSpace.Top + 110, printSpace.Width + 24, printSpace.Height - 153)
                End If
            Else
                If printSpace.Width < printSpace.Height Then
                    _graphArea = New RectangleF(printSpace.Left - 9, printSpace.Top + 120, printSpace.Width + 18, printSpace.Height - 150)
                Else
                    _graphArea = New RectangleF(printSpace.Left - 11, printSpace.Top + 120, printSpace.Width + 21, printSpace.Height - 157)
                End If
            End If

            Dim legendDrawAreas As List(Of RectangleF) = New List(Of RectangleF)()
            ' The legend flag is pushed onto the shared sheet only around GetLegendAreas and
            ' GetPage, and it is cleared afterwards on both the normal and the early-return path.
            _sheet.IsNewPageLegendPDF = _isNewpageLegend

            ' outAreaDraw starts as a copy of _graphArea and is handed to GetLegendAreas with the
            ' legend list. Its value afterwards is the diagram area when legends are output and
            ' the reference area for the title and overlay.
            Dim outAreaDraw As New RectangleF(_graphArea.Location, New SizeF(_graphArea.Size))
            Dim IsLegendAreaOutput As Boolean = False
            ' With page breaks, the overload that also takes _pageIndex is used, matching the
            ' GetPage call below.
            If _sheet.IsPageBreak = True Then
                IsLegendAreaOutput = _sheet.GetLegendAreas(_floor, _pageIndex, _graphArea, outAreaDraw, legendDrawAreas)
            Else
                IsLegendAreaOutput = _sheet.GetLegendAreas(_floor, _graphArea, outAreaDraw, legendDrawAreas)
            End If
            _centerImage = False
            Dim page As SdoPage
            ' The source is picked in the fixed order tubing system, print item, named diagram;
            ' with none of them set, the page ends without drawing anything.
            If _ts IsNot Nothing Then
                If _sheet.IsPageBreak = True Then
                    page = _sheet.GetPage(_ts, _floor, _pageIndex)
                Else
                    page = _sheet.GetPage(_ts, _floor)
                End If
            ElseIf _pi IsNot Nothing Then

                page = _sheet.GetPage(_pi)
                _centerImage = True
            ElseIf Not String.IsNullOrEmpty(_instDiagName) Then

                page = _sheet.GetPage()
                _centerImage = True
            Else
                _sheet.IsNewPageLegendPDF = False
                Return
            End If

            _sheet.IsNewPageLegendPDF = False

            ' Only the first page draws the diagram and legends; each SdoPage is disposed right
            ' after drawing, and legend i is drawn into legendDrawAreas(i).
            If _pageNumber = 1 Then

                ' 図を描く
                If IsLegendAreaOutput Then
                    If page IsNot Nothing Then
                        DrawPage(e, outAreaDraw, page)
                        page.Dispose()
                    End If
                    For i = 0 To legendDrawAreas.Count - 1
                        Dim legendPage As SdoPage = _sheet.LegendPage(i)
                        DrawPage(e, legendDrawAreas(i), legendPage, True)
                        legendPage.Dispose()
                    Next
                Else
                    If page IsNot Nothing Then
                        ' 図を描く
                        DrawPage(e, _graphArea, page)
                        page.Dispose()
                    End If

                End If

            End If

            ' 文字列を描く
            SetTitle(e, printSpace, outAreaDraw)

            ' 既存の矩形、直線などを追加
            _sheet.SetOverlapDraw(e, printSpace, outAreaDraw)

            ' Always False, so one call prints the whole job; the title and overlay above run
            ' after DrawPage has restored the page unit and transform they rely on.
            e.HasMorePages = False


        End Sub

        ''' <summary>
        ''' Draws an SdoPage scaled to fit graphArea. Legend pages are bounded by every shape off
        ''' layers 255 and 105 with positive width and height. Other pages use the sheet's
        ''' GetShapesRect, filtered by tubing system and floor key (0 when there is no floor).
        ''' </summary>
        Private Sub DrawPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal graphArea As RectangleF, ByVal page As SdoPage,
                             Optional ByVal isLegend As Boolean = False)

            ' 描画処理

            Dim pageUnit As GraphicsUnit = e.Graphics.PageUnit
            With page
                ' Layer 255 is hidden before drawing and is also left out of the legend bounds
                ' below.
                If .Layers.Contains(255) Then
                    .Layers(255).Visible = False
                End If
            End With

            Dim rectRegion = New SdoRectRegion()
            rectRegion.InitMaxMin()
            If isLegend Then
                For Each shape As SdoShape In page.Shapes
                    If shape.LayerKey <> 255 AndAlso shape.LayerKey <> 105 AndAlso shape.RectRegion.Width > 0 AndAlso shape.RectRegion.Height > 0 Then
                        rectRegion.AddMaxMin(shape.RectRegion)
                    End If
                Next
            ElseIf _ts IsNot Nothing Then
                Dim floorKey As Integer = If(_floor Is Nothing, 0, _floor.Key)
                rectRegion = _sheet.GetShapesRect(page.Shapes, _ts, floorKey)
            Else
                rectRegion = _sheet.GetShapesRect(page.Shapes, Nothing, 0)
            End If

            Dim g As Graphics = e.Graphics

            ' Clip first so nothing spills outside the area, then switch to pixels; the area's
            ' sizes are converted with Dpi/100, e.g. a width of 600 at 600 DPI becomes a
            ' 3600-pixel surface.
            g.SetClip(graphArea)
            g.PageUnit = GraphicsUnit.Pixel

            Dim ds As New SdoDeviceSurface( _
                g, _
                    New SizeF(graphArea.Width * g.DpiX / 100, _
                    graphArea.Height * g.DpiY / 100))
            Dim dv As New SdoDevice(ds, False)

            ' The world view is widened along one axis so its ratio matches the area and the whole
            ' region fits. Example: with area ratio 2.0, a 400 by 100 region (4.0) gives a 400 by
            ' 200 world, while a 100 by 100 region (1.0) takes the other branch and gives 200 by
            ' 100.
            Dim pageAspect As Double = graphArea.Width / graphArea.Height    ' 印刷領域の縦横比
            Dim rectAspect As Double = rectRegion.Width / rectRegion.Height    ' 計画物画像全体の縦横比

            If rectAspect >= pageAspect Then
                dv.ViewWorldSize = New SdoSize(rectRegion.Width, (rectRegion.Height / pageAspect) * rectAspect)
            Else
                dv.ViewWorldSize = New SdoSize((rectRegion.Width * pageAspect) / rectAspect, rectRegion.Height)
            End If
            ' The view's top-left is taken from X1 and Y2 of the region.
            dv.ViewWorldLeftTop = New SdoPoint(rectRegion.X1, rectRegion.Y2)

            Dim offX As Single = graphArea.Left
            Dim offY As Single = graphArea.Top
            ' Only centred pages are offset: s is the fitted size of the region inside the area.
            ' For example, a 600 by 300 area with a square region gives s = 300 by 300 and a shift
            ' of 150 to the right. Tubing-system pages stay anchored top-left.
            If _centerImage Then
                Dim s As SizeF
                If rectAspect >= pageAspect Then
                    s = New SizeF(graphArea.Width, (graphArea.Width / CSng(rectAspect)))
                Else
                    s = New SizeF(graphArea.Height * CSng(rectAspect), graphArea.Height)
                End If
                offX += (graphArea.Width - s.Width) / 2
                offY += (graphArea.Height - s.Height) / 2
            End If

            ' Offsets are converted with the same Dpi/100 factor because the page unit is now
            ' pixels.
            g.TranslateTransform(offX * g.DpiX / 100, offY * g.DpiY / 100)


            ' 画像全体の表示
            Dim args As New SdoShapeDrawArgs(dv)

            ' Print-mode settings: no shape colour override, line widths honoured, light paper
            ' colours, and no grid, paper or function points.
            args.ShapeColor = Color.Empty
            args.LineWidthDraw = True
            args.PaperColorRightDarkMode = SdoColorRightDarkModes.Light
            args.GridDraw = False
            args.PrintMode = True

            args.PaperDraw = False
            args.FunctionPointsDraw = False

            ReportManeger.PutLog("graphArea=" + graphArea.ToString())

            page.Draw(args)

            ' Clip, page unit and transform are all restored so that SetTitle and SetOverlapDraw,
            ' which run next, draw in the caller's original coordinates.
            g.ResetClip()


            page = Nothing

            e.Graphics.PageUnit = pageUnit

            e.Graphics.ResetTransform()
        End Sub


        ''' <summary>
        ''' Draws the frame lines, the sheet title, the subtitle and, for floor pages, the floor and
        ''' elevation line, positioned from _graphArea and the drawingArea passed in. One font
        ''' variable is reused: the previous font is disposed before each replacement, and the last
        ''' one at the end.
        ''' </summary>
        Private Sub SetTitle(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal printSpace As RectangleF, ByVal drawingArea As RectangleF)
            Dim g As Graphics = e.Graphics
            ' Pens.Black is a shared system pen whose width cannot be changed, so a clone is taken
            ' and disposed at the end.
            Dim pen As Pen = DirectCast(System.Drawing.Pens.Black.Clone(), Pen)
            Dim font As Font = Nothing
            Dim singleSize As SizeF = New SizeF()
            Dim sizeString As String
            pen.Width = 1.3F

            '枠の左上と右上
            e.Graphics.DrawLine(pen, _graphArea.Left, _graphArea.Top - 48, _graphArea.Right, _graphArea.Top - 48)
            e.Graphics.DrawLine(pen, _graphArea.Left, _graphArea.Bottom + 5, _graphArea.Right, _graphArea.Bottom + 5)

            'タイトル種類
            Dim titleFontSize As Single = 16F
            font = New Font(GlobalModule.SpgConstants.ReportFont, titleFontSize, FontStyle.Bold)
            sizeString = _sheet.TitleName
            singleSize = g.MeasureString(sizeString, font)
            ' Right-aligned to the printable area, with its bottom edge 63 units above the graph
            ' area.
            g.DrawString(sizeString, font, Brushes.Black, printSpace.Right - singleSize.Width, _graphArea.Top - 63 - singleSize.Height)

            'サブタイトル
            Dim subtitle As String = ""
            ' The subtitle source follows the same precedence as PrintPageEventHandler; a blank or
            ' whitespace subtitle is skipped.
            If _ts IsNot Nothing Then
                subtitle = _ts.DisplayText
            ElseIf _pi IsNot Nothing Then
                subtitle = _pi.Text
            ElseIf Not String.IsNullOrEmpty(_instDiagName) Then
                subtitle = _instDiagName
            End If
            If Not String.IsNullOrWhiteSpace(subtitle) Then
                font.Dispose()
                font = New Font(GlobalModule.SpgConstants.ReportFont, 12, FontStyle.Bold)
                singleSize = g.MeasureString(subtitle, font)
                Dim floorDrawRect As RectangleF = New RectangleF(printSpace.Left, drawingArea.Top - 32, printSpace.Width, singleSize.Height)
                g.DrawString(subtitle, font, Brushes.Black, floorDrawRect)
            End If
            If _floor IsNot Nothing Then
                font.Dispose()
                font = New Font(GlobalModule.SpgConstants.ReportFont, 12)
                sizeString = _sheet.GetFloorString(_floor)
                singleSize = g.MeasureString(sizeString, font)
                '階
                Dim floorDrawRect As RectangleF = New RectangleF(printSpace.Left, drawingArea.Top - 14, 160, singleSize.Height)
                g.DrawString(sizeString, font, Brushes.Black, floorDrawRect)
                '立面
                sizeString = _sheet.GetElevationString(_floor)
                Dim tmpX As Single = printSpace.Left + 160
                Dim ElevationDrawRect As RectangleF = New RectangleF(tmpX, drawingArea.Top - 14, printSpace.Right - tmpX, singleSize.Height)
                g.DrawString(sizeString, font, Brushes.Black, ElevationDrawRect)
            End If
            font.Dispose()
            pen.Dispose()
            g = Nothing

        End Sub

    End Class
End Namespace
