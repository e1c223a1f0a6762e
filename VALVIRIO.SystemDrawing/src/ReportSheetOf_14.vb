' Builds a landscape report sheet with at least one page per qualifying tubing system and one per
' floor where it has floors. Each page carries the system name, floor and elevation, a rendered
' drawing, and optionally a size and symbol legend. UpdateSheet first counts pages and copies the
' template body rows for each extra page. After InitializeSheet it walks the systems again,
' filling the legend fields and calling updateFloors, which renders each floor through GetImage
' and GetPage and moves OffsetRow to the next page. GetPage temporarily changes layer visibility
' and capacity display flags on the document and restores them in a Finally block. The legend
' fields filled by GetSizeLegend and GetSymbolLegend must be filled before SetSizeLegend,
' updateFloors or SetLegend read them.
Option Explicit On

Imports Belnedex.DrawingObjects
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model
Public Class ReportSheetOf_14 : Inherits ReportSheet

    ''' <summary>
    ''' One symbol row of the legend: the picture drawn beside the text and the text itself.
    ''' </summary>
    Public Structure SymbolLegendItem
        Public Image As Image
        Public Name As String
        Public Sub New(image As Image, name As String)
            Me.Image = image
            Me.Name = name
        End Sub
    End Structure
    ''' <summary>
    ''' A legend column: a bold title cell followed by one detail line per row.
    ''' </summary>
    Public Structure SizeLegendItems
        Public Title As String
        Public Details As List(Of String)
    End Structure
    Public Structure SymbolLegendItems
        Public Title As String
        Public Details As List(Of SymbolLegendItem)
    End Structure

#Region "Ckey"
    ''' <summary>
    ''' Keys that exSheet.GetRow and exSheet.GetCol resolve to template cell positions; page content
    ''' is written relative to these positions plus OffsetRow.
    ''' </summary>
    Private Enum Ckey
        SystemStart = 1001
        SystemEnd = 1002
        ImageStart = 1003
        ImageEnd = 1004
        SymbolLegend = 1201
        MultiFlowSelector = 1011
        FlowSelector = 1012
        PMVKit = 1013
        Electricalisolator = 1014
        Floor = 1101
        Elevation = 1102
        SizeLegendName = 1301
        SizeLegendLabel = 1302
        SizeLegendWiring = 1303
        SizeLegendSize = 1304
        SizeLegendOther = 1305
        SizeLegendType = 1306
        SizeLegendOtherType = 1307
    End Enum
    ''' <summary>
    ''' Keys for the two title cells set through exSheet.SetValue in UpdateSheet.
    ''' </summary>
    Private Enum TitleCkey
        Title001 = 1
        Title10001 = 10001
    End Enum
#End Region
    Private isShowElectricalIsolatorsValue As Boolean
    Private isHideLegendValue As Boolean
    Private isShowMcaMocpValue As Boolean

    ''' <summary>
    ''' Cells collected by SetLegendTitle, stored as Point(column, row), and made bold in one batch
    ''' by SetStyleCell, which then empties the list.
    ''' </summary>
    Private _BoldCells As New List(Of Point)
    ''' <summary>
    ''' Per-cell font colours collected by the sheet overload of SetLegendText, keyed as
    ''' Point(column, row) and applied then cleared by SetStyleCell.
    ''' </summary>
    Private _ColorCells As New Dictionary(Of Point, Color)
    ''' <summary>
    ''' Each page spans 42 sheet rows and the first 5 are the header, so a page body copied for each
    ''' extra page is 42 - 5 = 37 rows.
    ''' </summary>
    Private _PageRowCnt As Integer = 42
    Private _HeadRowCnt As Integer = 5

    ''' <summary>
    ''' Vertical step in drawing units between consecutive legend lines on a drawing page; y is
    ''' decreased by it for each line.
    ''' </summary>
    Private Const _rowHeight As Double = 11

    ''' <summary>
    ''' Legend contents are filled by GetSizeLegend and GetSymbolLegend and read later by
    ''' SetSizeLegend, updateFloors and SetLegend, so the fill must come first.
    ''' </summary>
    Private _SizeLegendName As SizeLegendItems
    Private _SizeLegendLabel As SizeLegendItems
    Private _SizeLegendWiring As SizeLegendItems
    Private _SizeLegendType As SizeLegendItems
    Private _SizeLegendSize As SizeLegendItems
    Private _SizeLegendOther As SizeLegendItems
    Private _SymbolLegend As SymbolLegendItems

    ''' <summary>
    ''' Forwarded to AutoWiring.DrawReportWiring in GetPage to choose whether the wiring drawing
    ''' includes electrical isolators.
    ''' </summary>
    Public Property IsShowElectricalIsolators() As Boolean
        Get
            Return isShowElectricalIsolatorsValue
        End Get
        Set(ByVal value As Boolean)
            isShowElectricalIsolatorsValue = value
        End Set
    End Property
    ''' <summary>
    ''' When True, UpdateSheet clears the legend block E7:O14, no legend is filled or drawn, floor
    ''' rows are not shifted down, and GetLegendAreas gives the whole graph area to the drawing.
    ''' </summary>
    Public Property IsHideLegend() As Boolean
        Get
            Return isHideLegendValue
        End Get
        Set(ByVal value As Boolean)
            isHideLegendValue = value
        End Set
    End Property
    ''' <summary>
    ''' Forwarded to AutoWiring.DrawReportWiring in GetPage alongside the isolator flag.
    ''' </summary>
    Public Property IsShowMcaMocp() As Boolean
        Get
            Return isShowMcaMocpValue
        End Get
        Set(ByVal value As Boolean)
            isShowMcaMocpValue = value
        End Set
    End Property

    ''' <summary>
    ''' Sets landscape layout and derives the sheet, index and sub-index names from sheet number 14
    ''' and a localized string; _isDraw marks the sheet as one that renders drawings.
    ''' </summary>
    Public Sub New(document As Document, pageNumber As PageNumber)
        MyBase.New(document, pageNumber)

        Orientation = OrientationMode.Landscape
        BaseSheetName = GetSheetName(14)
        GetTitleName(14, "")
        InsertAfterSheetName = BaseSheetName
        IndexName = GetString("D0053F0033").Trim
        SubIndexName = IndexName
        _sheetName = SubIndexName

        _isDraw = True

    End Sub

    ''' <summary>
    ''' Fills the sheet and returns False without writing titles when no tubing system passes
    ''' checkTS. Otherwise it returns True after FinalizeSheet.
    ''' </summary>
    Public Overrides Function UpdateSheet(exSheet As ExSheet) As Boolean
        Mode = Modes.Output

        If Me.IsHideLegend = True Then
            ' The fixed legend area of the template is wiped so that a hidden legend leaves no
            ' template text behind.
            exSheet.XlBook.Cell("E7:O14").Clear()
        End If

        ' First pass: for each page after the first, the 37 body rows starting after the 5 header
        ' rows are copied to row 5 + 37 * page index. For example, the second page goes to row 42
        ' and the third to row 79.
        Dim rowCnt = _PageRowCnt - _HeadRowCnt
        Dim totalRowCnt = _PageRowCnt
        Dim copyPageCnt = 0
        Dim lastTsKey = 0
        For Each ts In _document.TubingSystems
            If Not checkTS(ts, True) Then
                Continue For
            End If
            Dim floorCnt = Math.Max(GetFloorCnt(ts), 1)
            For index = 1 To floorCnt
                If copyPageCnt > 0 Then
                    CopyRow(exSheet, _HeadRowCnt, rowCnt, _HeadRowCnt + (rowCnt * copyPageCnt))
                End If
                copyPageCnt += 1
            Next
            ' Remembers the key of the last qualifying system so updateFloors can avoid adding a
            ' page after the final floor of the final system.
            lastTsKey = ts.Key
        Next

        If copyPageCnt < 1 Then
            Return False
        End If

        exSheet.SetValue(TitleCkey.Title001, GetString("D0053F0033"))
        ' The second title cell is written only in simple mode when the output target is Excel.
        If RootConstants.IsSimpleMode AndAlso Me.ProcessingMode = OutputMode.Excel Then
            exSheet.SetValue(TitleCkey.Title10001, GetString("D0059F0022"))
        End If
        InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)

        ' Second pass: page counting starts again from zero, and the system and floor lists are
        ' rebuilt as pages are filled.
        _tsList.Clear()
        _floorList.Clear()
        copyPageCnt = 0
        For Each ts In _document.TubingSystems
            ' ts
            If Not checkTS(ts, True) Then
                Continue For
            End If
            If Me.IsHideLegend = False Then
                ' The size legend is rebuilt from this system's control line states before its
                ' floors are written. The symbol legend must be filled before updateFloors, which
                ' reads its images by index 0 to 3.
                GetSizeLegend(exSheet, ts)
                GetSymbolLegend(exSheet)
            End If
            _tsList.Add(ts)
            updateFloors(exSheet, ts, ts.Key = lastTsKey)

            Dim floorCnt = Math.Max(GetFloorCnt(ts), 1)
            For index = 1 To floorCnt
                If Me.IsHideLegend = False Then
                    ' The legend text block is written once per page at an offset of 42 rows per
                    ' page index: 0, 42, 84 and so on.
                    SetSizeLegend(exSheet, _PageRowCnt * copyPageCnt)
                End If
                copyPageCnt += 1
            Next
        Next

        FinalizeSheet(exSheet)

        Return True
    End Function

    ''' <summary>
    ''' Counts pages the same way as UpdateSheet: one per floor of each qualifying system, with a
    ''' minimum of one when a system has no floors. The count is cached in PrePageCnt.
    ''' </summary>
    Public Overrides Function GetPageCnt(exSheet As ExSheet, Optional isReacquire As Boolean = False) As Integer
        Dim copyPageCnt = 0
        For Each ts In _document.TubingSystems
            If Not checkTS(ts, True) Then
                Continue For
            End If
            Dim floorCnt = Math.Max(GetFloorCnt(ts), 1)
            For index = 1 To floorCnt
                copyPageCnt += 1
            Next
        Next

        PrePageCnt = copyPageCnt
        Return PrePageCnt
    End Function

    ''' <summary>
    ''' Writes one page per floor of the system, starting at the current OffsetRow, and advances
    ''' OffsetRow as each page is finished.
    ''' </summary>
    Private Sub updateFloors(ByVal exSheet As ExSheet, ts As TubingSystem, lastTs As Boolean)
        Dim rowOfsset As Integer = 0
        If Me.IsHideLegend = False Then
            ' With the legend shown, the system, floor and drawing rows are pushed 8 rows down to
            ' sit below the legend block.
            rowOfsset = 8
        End If
        Dim floorList = GetFloors(ts)
        _floorList.Add(ts.Key, floorList)
        ' The key of the final floor decides where page breaks stop; -1 means no final floor key
        ' is available.
        Dim lastKey = If(floorList.Last IsNot Nothing, floorList.Last.Key, -1)
        For Each floor In floorList
            ' In PDF mode nothing is written to cells and no image is rendered here, but the
            ' out-of-spec mark and page advancing still happen.
            If ProcessingMode <> OutputMode.PDF Then
                If Me.IsHideLegend = False Then
                    ' sysbol
                    SetImageCenter(exSheet, Ckey.MultiFlowSelector, OffsetRow, 0, _SymbolLegend.Details(0).Image, 25, 15)
                    SetImageCenter(exSheet, Ckey.FlowSelector, OffsetRow, 0, _SymbolLegend.Details(1).Image, 10, 10)
                    SetImageCenter(exSheet, Ckey.PMVKit, OffsetRow, 0, _SymbolLegend.Details(2).Image, 10, 10)
                    SetImageCenter(exSheet, Ckey.Electricalisolator, OffsetRow, 0, _SymbolLegend.Details(3).Image, 10, 16)
                End If
                ' output
                Dim col1 = exSheet.GetCol(Ckey.SystemStart)
                Dim col2 = exSheet.GetCol(Ckey.SystemEnd)
                Dim row = exSheet.GetRow(Ckey.SystemStart) + OffsetRow + rowOfsset
                ' The system name cell spans from the SystemStart column to the SystemEnd column
                ' on the shifted row.
                exSheet.JointCell(col1, row, col2, row)
                exSheet.SetValue(Ckey.SystemStart, OffsetRow + rowOfsset, 0, ts.DisplayText)
                If floor IsNot Nothing Then
                    exSheet.SetValue(Ckey.Floor, OffsetRow + rowOfsset, 0, GetFloorString(floor))
                    exSheet.SetValue(Ckey.Elevation, OffsetRow + rowOfsset, 0, GetElevationString(floor))
                End If
                ' image
                Dim bmp = GetImage(ts, floor)
                SetImage(exSheet, Ckey.ImageStart, Ckey.ImageEnd, OffsetRow, bmp, False, rowOfsset, 0, 0, 0)
                ' The bitmap is disposed once it has been placed on the sheet; GetImage returns a
                ' new one for each floor.
                bmp.Dispose()

            End If
            setOutOfSpec(exSheet, ts)

            ' A new page is added after every floor of systems that are not last, and after every
            ' floor of the last system except its final floor. For example, if the last system has
            ' floors with keys 1 and 2, a page is added only after floor 1.
            If Not lastTs OrElse (lastKey <> -1 AndAlso floor.Key <> lastKey) Then
                OffsetRow += AddNewPage(exSheet, exSheet.PageRows + OffsetRow, False)
                ' OffsetRow moves by the rows AddNewPage reports plus one 37-row page body.
                OffsetRow += _PageRowCnt - _HeadRowCnt
            End If

        Next
    End Sub

    Private Sub setOutOfSpec(exSheet As ExSheet, ts As TubingSystem)
        ' The out-of-spec image is placed only in output mode when the error checker reports an
        ' error, at row 5 below the current page offset, column 4.
        If Mode = Modes.Output AndAlso TubingSystem.ErrorCheckClass.IsReportError Then
            Dim dmg = 5 + OffsetRow
            SetOutOfSpecImage(exSheet, dmg, 4, 610, -1)
        End If
    End Sub

    ''' <summary>
    ''' Renders the floor page over the bounds of its shapes, disposes the temporary page, and
    ''' returns a bitmap that the caller must dispose.
    ''' </summary>
    Private Function GetImage(ts As TubingSystem, floor As Floor) As Bitmap
        Dim page As SdoPage = GetPage(ts, floor)
        Dim image = GetPageImage(ts, page, GetShapesRect(page.Shapes, ts, 0))
        page.Dispose()
        Return image
    End Function
    ''' <summary>
    ''' Builds a new page that shares the system page's root and holds a wiring view of one floor,
    ''' or of the whole system when floor is Nothing. It then restores the system page and document
    ''' flags to their earlier state.
    ''' </summary>
    Public Overrides Function GetPage(ts As TubingSystem, floor As Floor) As SdoPage
        Dim page As SdoPage = New Belnedex.DrawingObjects.SdoPage(ts.SdoPage.Root)
        Dim tsPage As SdoPage = ts.SdoPage

        ' The four capacity display flags are saved so they can be switched off for the report
        ' view and put back in the Finally block.
        Dim showRatedCapacity As Boolean = ts.OwnerCollection.Document.Properties.ShowRatedCapacity
        Dim showRquiredCapacity As Boolean = ts.OwnerCollection.Document.Properties.ShowRquiredCapacity
        Dim showCorrectedCapacity As Boolean = ts.OwnerCollection.Document.Properties.ShowCorrectedCapacity
        Dim showCapabillities As Boolean = ts.OwnerCollection.Document.Properties.ShowCapabillities

        'レイヤー可視フラグ格納（非表示化→復帰用）
        Dim LayerVisibles As New Dictionary(Of Integer, Boolean)
        For Each layer As SdoLayer In tsPage.Layers
            LayerVisibles.Add(layer.Key, layer.Visible)
            ' Every layer is hidden first so that only the layers made visible below are imported.
            layer.Visible = False
        Next

        Try
            ts.OwnerCollection.Document.Properties.ShowRatedCapacity = False
            ts.OwnerCollection.Document.Properties.ShowRquiredCapacity = False
            ts.OwnerCollection.Document.Properties.ShowCorrectedCapacity = False
            ts.OwnerCollection.Document.Properties.ShowCapabillities = False

            ' The information layer is redrawn after the capacity flags are turned off so that the
            ' imported view omits capacity text.
            ts.Drawing.RefreshInformationLayer(True, False)

            '3-8	The highest part is no, Side wall number, Side of the drawing, setback position and zone number
            SetLayerVisible(tsPage, 520, True, floor)
            SetLayerVisible(tsPage, 521, True, floor)

            If floor Is Nothing Then
                tsPage.Layers(10).Visible = True
                tsPage.Layers(108).Visible = True
                ' Without a floor, layers 10 and 108 are shown and wiring is drawn for floor key
                ' -1.
                AutoWiring.DrawReportWiring(ts, True, True, -1, Me.IsShowElectricalIsolators, Me.IsShowMcaMocp)
            Else
                For Each lay In tsPage.Layers
                    ' Per-floor layers use keys above 1000 of the form floor key * 1000 + layer
                    ' number. For example, key 3010 has 3010 \ 1000 = 3 and 3010 Mod 1000 = 10, so
                    ' it is shown for floor 3.
                    If lay.Key > 1000 Then
                        If lay.Key \ 1000 = floor.Key Then
                            Select Case lay.Key Mod 1000
                                Case 10
                                    lay.Visible = True
                                Case 108
                                    lay.Visible = True
                            End Select
                        End If
                    End If
                Next
                AutoWiring.DrawReportWiring(ts, True, True, floor.Key, Me.IsShowElectricalIsolators, Me.IsShowMcaMocp)
            End If

            ' The system page is copied into the new page while only the chosen layers are
            ' visible.
            page.Import(tsPage)

        Finally
            ' Everything below runs even if drawing or import throws, so the system page and
            ' document are always put back. This includes the power supply shape offsets changed
            ' by the wiring drawing.
            AutoWiring.ResetPowerSupplyShapeOffset(ts)

            SetLayerVisible(tsPage, 520, False, floor)
            SetLayerVisible(tsPage, 521, False, floor)

            ts.OwnerCollection.Document.Properties.ShowRatedCapacity = showRatedCapacity
            ts.OwnerCollection.Document.Properties.ShowRquiredCapacity = showRquiredCapacity
            ts.OwnerCollection.Document.Properties.ShowCorrectedCapacity = showCorrectedCapacity
            ts.OwnerCollection.Document.Properties.ShowCapabillities = showCapabillities

            'レイヤー可視フラグ復帰
            For Each kvLyer In LayerVisibles
                ' Restoring each saved visibility also hides again the layers that were made
                ' visible for the import.
                tsPage.Layers(kvLyer.Key).Visible = kvLyer.Value
            Next

            ts.Drawing.RefreshInformationLayer(False, False)
        End Try

        ' Once the sheet is loaded and the legend is shown, a separate legend page is created and
        ' the size legend is filled from this system (with no sheet) before it is drawn as shapes.
        If _isLoaded AndAlso Me.IsHideLegend = False Then
            _legendPage = New List(Of SdoPage)
            _legendPage.Add(New Belnedex.DrawingObjects.SdoPage(ts.SdoPage.Root))
            GetSizeLegend(Nothing, ts)
            SetLegend(_legendPage(_legendPage.Count - 1), ts)
        End If

        Return page
    End Function

    ''' <summary>
    ''' Writes the legend text block into the sheet, shifted down by rowIndex, then applies the bold
    ''' and colour styles collected along the way.
    ''' </summary>
    Private Sub SetSizeLegend(exSheet As ExSheet, Optional rowIndex As Integer = 0)
        Dim row0 = exSheet.GetRow(Ckey.SizeLegendName) + rowIndex
        Dim col0 = exSheet.GetCol(Ckey.SizeLegendName)
        SetLegendTitle(exSheet, row0, col0, _SizeLegendName.Title)
        For i = 0 To _SizeLegendName.Details.Count - 1
            ' Detail lines go one row per entry directly below the title row of each column.
            SetLegendText(exSheet, row0 + 1 + i, col0, _SizeLegendName.Details(i))
        Next

        Dim col1 = exSheet.GetCol(Ckey.SizeLegendLabel)
        SetLegendTitle(exSheet, row0, col1, _SizeLegendLabel.Title)
        Dim color1 As Color = Color.Blue
        For i = 0 To _SizeLegendLabel.Details.Count - 1
            ' Control line label entries are coloured blue through the colour list.
            SetLegendText(exSheet, row0 + 1 + i, col1, _SizeLegendLabel.Details(i), color1)
        Next

        Dim col2 = exSheet.GetCol(Ckey.SizeLegendWiring)
        SetLegendTitle(exSheet, row0, col2, _SizeLegendWiring.Title)
        For i = 0 To _SizeLegendWiring.Details.Count - 1
            SetLegendText(exSheet, row0 + 1 + i, col2, _SizeLegendWiring.Details(i))
        Next

        ' The type column is written only when its details list exists and is not empty.
        If _SizeLegendType.Details IsNot Nothing AndAlso _SizeLegendType.Details.Count > 0 Then
            Dim col7 = exSheet.GetCol(Ckey.SizeLegendType)
            SetLegendTitle(exSheet, row0, col7, _SizeLegendType.Title)
            For i = 0 To _SizeLegendType.Details.Count - 1
                SetLegendText(exSheet, row0 + 1 + i, col7, _SizeLegendType.Details(i))
            Next
        End If

        Dim col3 = exSheet.GetCol(Ckey.SizeLegendSize)
        SetLegendTitle(exSheet, row0, col3, _SizeLegendSize.Title)
        For i = 0 To _SizeLegendSize.Details.Count - 1
            SetLegendText(exSheet, row0 + 1 + i, col3, _SizeLegendSize.Details(i))
        Next

        If _SizeLegendOther.Details IsNot Nothing AndAlso _SizeLegendOther.Details.Count > 0 Then
            ' Other lines have no title; they start at the row of their own key.
            row0 = exSheet.GetRow(Ckey.SizeLegendOther) + rowIndex
            Dim col4 = exSheet.GetCol(Ckey.SizeLegendOther)
            For i = 0 To _SizeLegendOther.Details.Count - 1
                SetLegendText(exSheet, row0 + i, col4, _SizeLegendOther.Details(i))
            Next
        End If

        Dim col5 = exSheet.GetCol(Ckey.SymbolLegend)
        row0 = exSheet.GetRow(Ckey.SymbolLegend) + rowIndex
        SetLegendTitle(exSheet, row0, col5, _SymbolLegend.Title)
        For i = 0 To _SymbolLegend.Details.Count - 1
            ' Symbol names go one column to the right of the symbol title column.
            SetLegendText(exSheet, row0 + 1 + i, col5 + 1, _SymbolLegend.Details(i).Name)
        Next

        SetStyleCell(exSheet)
    End Sub

    ''' <summary>
    ''' Writes the value and marks the cell for bold, adding it only once even when the same cell is
    ''' titled again.
    ''' </summary>
    Private Sub SetLegendTitle(exSheet As ExSheet, row As Integer, col As Integer, value As String)
        exSheet.SetValueByAddress(row, col, value)
        Dim pt As New Point(col, row)
        If Not _BoldCells.Contains(pt) Then
            _BoldCells.Add(pt)
        End If
    End Sub

    ''' <summary>
    ''' Writes the value and records a font colour for the cell unless the colour is black; a later
    ''' colour for the same cell replaces the earlier one.
    ''' </summary>
    Private Sub SetLegendText(exSheet As ExSheet, row As Integer, col As Integer, value As String, Optional color As Color = Nothing)
        exSheet.SetValueByAddress(row, col, value)
        If Not IsNothing(color) AndAlso Not color.Equals(Color.Black) Then
            Dim pt As New Point(col, row)
            If Not _ColorCells.ContainsKey(pt) Then
                _ColorCells.Add(pt, color)
            Else
                _ColorCells.Item(pt) = color
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies all pending bold and colour marks at once, then starts fresh collections so the next
    ''' page's legend does not reapply them.
    ''' </summary>
    Private Sub SetStyleCell(exSheet As ExSheet)
        For Each pt As Point In _BoldCells
            exSheet.Cell(pt.Y, pt.X).Attr.FontStyle = ExcelCreator6.xlFontStyle.fsBold
        Next
        _BoldCells = New List(Of Point)

        For Each kv As KeyValuePair(Of Point, Color) In _ColorCells
            exSheet.Cell(kv.Key.Y, kv.Key.X).Attr.FontColor = kv.Value
        Next
        _ColorCells = New Dictionary(Of Point, Color)
    End Sub

    ''' <summary>
    ''' Splits the graph area into a legend band and a drawing area. For example, Y 100 and height
    ''' 400 give a legend of height 92 starting at Y 65, and a drawing area from Y 192 with height
    ''' 308. When the legend is hidden, legendArea is set to Nothing and the result is False.
    ''' </summary>
    Public Overrides Function GetLegendAreas(floor As Floor, graphArea As RectangleF, ByRef drawingArea As RectangleF, ByRef legendArea As List(Of RectangleF)) As Boolean
        Dim ret = False
        If Me.IsHideLegend = False Then
            Dim newHeight As Single = CSng(graphArea.Height * 0.23)
            legendArea.Add(New RectangleF(graphArea.Location.X, graphArea.Location.Y - 35, graphArea.Width, newHeight))
            drawingArea = New RectangleF(graphArea.Location.X, graphArea.Location.Y + newHeight, graphArea.Width, graphArea.Height - newHeight)
            ret = True
        Else
            drawingArea = New RectangleF(graphArea.Location, graphArea.Size)
            legendArea = Nothing
        End If
        Return ret
    End Function

    ' #4611 SizeLegend is too narrow.
    '       Position change.
    ' ↓
    ' #4966 SizeLegend is too wide.
    '       Position change.
    Private Function setLegendItem(shapeList As SdoShapeList, page As SdoPage, x As Double, y As Double, legend As SizeLegendItems, Optional color As Color = Nothing) As SdoRectRegion
        ' The title is bold and each detail line sits one _rowHeight lower. For example, y 0 puts
        ' the title at 0 and the details at -11, -22 and so on. The returned region is the
        ' title's, not the whole column's.
        shapeList.Add(SetLegendText(page, x, y, legend.Title))
        Dim RectRegion As SdoRectRegion = shapeList.Last.RectRegion
        y -= _rowHeight
        For Each detailText In legend.Details
            shapeList.Add(SetText(page, x, y, detailText, color))
            y -= _rowHeight
        Next
        Return RectRegion
    End Function

    ''' <summary>
    ''' Draws the legend as shapes on a drawing page. The size columns start at x 0, 140, 190 and
    ''' 310, framed together. The other lines are centred under them, and the symbol list starts at
    ''' x 560 in its own frame.
    ''' </summary>
    Private Sub SetLegend(page As SdoPage, Optional ts As TubingSystem = Nothing)
        Dim OffsetXSizeLegendName As Integer = 140
        Dim OffsetXSizeLegendLabel As Integer = 50
        Dim OffsetXSizeLegendWiring As Integer = 120
        Dim OffsetXSizeLegendSize As Integer = 220
        Dim baseX As Double = 0
        Dim baseY As Double = 0

        Dim x = baseX
        Dim y = baseY
        Dim shapeList As New SdoShapeList
        y = baseY
        setLegendItem(shapeList, page, x, y, _SizeLegendName)
        x += OffsetXSizeLegendName
        y = baseY
        setLegendItem(shapeList, page, x, y, _SizeLegendLabel, Color.Blue)
        x += OffsetXSizeLegendLabel
        y = baseY
        setLegendItem(shapeList, page, x, y, _SizeLegendWiring)
        x += OffsetXSizeLegendWiring
        y = baseY
        setLegendItem(shapeList, page, x, y, _SizeLegendSize)
        x += OffsetXSizeLegendSize
        ' The first call groups the column shapes and returns a padded invisible rectangle; the
        ' second draws the visible border inside that padding.
        Dim rectRegion As SdoRectRegion = SetLegendFrame(page, shapeList).RectRegion
        SetLegendFrame(page, rectRegion)

        y = rectRegion.Y1

        ' Other lines are centred at half the total column width, (140 + 50 + 120 + 220) / 2 =
        ' 265, starting from the frame's Y1.
        x = baseX + (OffsetXSizeLegendName + OffsetXSizeLegendLabel + OffsetXSizeLegendWiring + OffsetXSizeLegendSize) / 2

        For i = 0 To _SizeLegendOther.Details.Count - 1
            shapeList.Add(SetCenterText(page, x, y, _SizeLegendOther.Details(i)))
            y -= _rowHeight
        Next

        ' Clearing the list keeps the symbol frame from enclosing the size columns.
        shapeList.Clear()

        Dim offsetY As Integer = 30
        Dim OffsetX As Integer = 20
        ' offsetY (30) is added to x here, so the symbol block starts 30 units right of the
        ' 530-wide size columns.
        x = baseX + OffsetXSizeLegendName + OffsetXSizeLegendLabel + OffsetXSizeLegendWiring + OffsetXSizeLegendSize + offsetY
        y = baseY
        shapeList.Add(SetLegendText(page, x, y, _SymbolLegend.Title))
        y -= _rowHeight
        For i = 0 To _SymbolLegend.Details.Count - 1
            x = baseX + OffsetXSizeLegendName + OffsetXSizeLegendLabel + OffsetXSizeLegendWiring + OffsetXSizeLegendSize + offsetY
            ' Each symbol picture fits a 20x10 box at the line start, and its name starts 20 units
            ' to the right.
            shapeList.Add(SetLegendImage(page, x, y, OffsetX, 10, _SymbolLegend.Details(i).Image))
            x += OffsetX
            shapeList.Add(SetText(page, x, y, _SymbolLegend.Details(i).Name))
            y -= _rowHeight
        Next
        SetLegendFrame(page, SetLegendFrame(page, shapeList).RectRegion)

        ' Adds a blank text shape 200 units left of the legend origin; SetText turns the empty
        ' value into a single space.
        SetText(page, baseX - 200, baseY, "")

    End Sub
    ''' <summary>
    ''' Adds a black line of width 0.5 with no fill, after clearing any per-print line widths.
    ''' </summary>
    Private Function SetLine(page As SdoPage, x1 As Double, y1 As Double, x2 As Double, y2 As Double) As SdoShape
        Dim shape As SdoShape
        shape = page.Shapes.AddLine(x1, y1, x2, y2)
        shape.LineDraw = True
        shape.LineColor = Color.Black
        shape.LinePrintWidth.Items.Clear()
        shape.LineWidth = 0.5
        shape.FillDraw = False
        shape.Refresh()

        Return shape
    End Function
    ''' <summary>
    ''' Groups the shapes and adds an unlined, unfilled rectangle 4 units larger on every side than
    ''' the group; its region gives the frame size to the other overload.
    ''' </summary>
    Private Function SetLegendFrame(page As SdoPage, shapeList As SdoShapeList) As SdoShape
        Dim ShapeGroup As SdoShape = page.Shapes.AddGroup(shapeList)
        Dim x1 = ShapeGroup.RectRegion.X1 - 4
        Dim y1 = ShapeGroup.RectRegion.Y1 - 4
        Dim x2 = ShapeGroup.RectRegion.X2 + 4
        Dim y2 = ShapeGroup.RectRegion.Y2 + 4

        ' invisibleShape for KeyOperetion.showOnAllLayer
        Dim invisibleShape As SdoShape = page.Shapes.AddRectangle(x1, y1, x2, y2)
        invisibleShape.LineDraw = False
        invisibleShape.FillDraw = False
        invisibleShape.Refresh()

        Return invisibleShape

    End Function
    ''' <summary>
    ''' Draws the visible black border 3 units inside the given region, so with the 4-unit padding
    ''' it ends 1 unit outside the grouped shapes.
    ''' </summary>
    Private Sub SetLegendFrame(page As SdoPage, rectRegion As SdoRectRegion)
        Dim x1 = rectRegion.X1 + 3
        Dim y1 = rectRegion.Y1 + 3
        Dim x2 = rectRegion.X2 - 3
        Dim y2 = rectRegion.Y2 - 3

        Dim shape As SdoShape = page.Shapes.AddRectangle(x1, y1, x2, y2)
        shape.LineDraw = True
        shape.LineColor = Color.Black
        shape.LinePrintWidth.Items.Clear()
        shape.LineWidth = 0.5
        shape.FillDraw = False
        shape.Refresh()

    End Sub
    ''' <summary>
    ''' Left-top pinned, 9-point report-font text. Nothing or empty text becomes a single space, and
    ''' a colour is applied only when it is set and not black.
    ''' </summary>
    Private Function SetText(page As SdoPage, x As Double, y As Double, value As String, Optional color As Color = Nothing) As SdoTextShape
        Dim shape As SdoTextShape
        shape = page.Shapes.AddText(0, 0, "")
        shape.TextFontName = SpgConstants.ReportFont
        shape.Text = If(value?.Length > 0, value, " ") '※例外対策
        shape.TextFontHeight = 9
        shape.PinType = SdoShapePinTypes.LeftTop
        shape.Pin = New Belnedex.DrawingObjects.SdoPoint(x, y)
        If Not color.IsEmpty AndAlso Not color.Equals(Color.Black) Then
            shape.TextColor = color
        End If
        shape.Refresh()
        Return shape
    End Function
    ''' <summary>
    ''' Same as the colour overload, but with a caller-chosen font height and no colour.
    ''' </summary>
    Private Function SetText(page As SdoPage, x As Double, y As Double, value As String, fontSize As Integer) As SdoTextShape
        Dim shape As SdoTextShape
        shape = page.Shapes.AddText(0, 0, "")
        shape.TextFontName = SpgConstants.ReportFont
        shape.Text = If(value?.Length > 0, value, " ") '※例外対策
        shape.TextFontHeight = fontSize
        shape.PinType = SdoShapePinTypes.LeftTop
        shape.Pin = New Belnedex.DrawingObjects.SdoPoint(x, y)
        shape.Refresh()
        Return shape
    End Function
    ''' <summary>
    ''' Pinned at its top centre, so x is the horizontal middle of the text.
    ''' </summary>
    Private Function SetCenterText(page As SdoPage, x As Double, y As Double, value As String, Optional color As Color = Nothing) As SdoTextShape
        Dim shape As SdoTextShape
        shape = page.Shapes.AddText(0, 0, "")
        shape.TextFontName = SpgConstants.ReportFont
        shape.Text = If(value?.Length > 0, value, " ") '※例外対策
        shape.TextFontHeight = 9
        shape.PinType = SdoShapePinTypes.CenterTop
        shape.Pin = New Belnedex.DrawingObjects.SdoPoint(x, y)
        If Not color.IsEmpty AndAlso Not color.Equals(Color.Black) Then
            shape.TextColor = color
        End If
        shape.Refresh()
        Return shape
    End Function
    ''' <summary>
    ''' Bold 9-point title text; unlike SetText, the value is used as given, with no space
    ''' substitution.
    ''' </summary>
    Private Function SetLegendText(page As SdoPage, x As Double, y As Double, value As String, Optional color As Color = Nothing) As SdoTextShape
        Dim shape As SdoTextShape
        shape = page.Shapes.AddText(0, 0, "")
        shape.TextFontName = SpgConstants.ReportFont
        shape.Text = value
        shape.TextFontHeight = 9
        shape.TextFontBold = True
        shape.PinType = SdoShapePinTypes.LeftTop
        shape.Pin = New Belnedex.DrawingObjects.SdoPoint(x, y)
        If Not color.IsEmpty AndAlso Not color.Equals(Color.Black) Then
            shape.TextColor = color
        End If
        shape.Refresh()
        Return shape
    End Function
    ''' <summary>
    ''' Scales the picture to fit a box from (x1, y1) to (x1 + width, y1 - height), keeping its
    ''' aspect ratio, then shrinks it to 90 percent. For example, a 40x10 picture in a 20x10 box
    ''' gives 20 / 4 = 5 &lt;= 10, so it becomes 20x5 and then 18x4.5.
    ''' </summary>
    Private Function SetLegendImage(page As SdoPage, x1 As Double, y1 As Double, width As Double, height As Double, image As Image) As SdoShape
        Dim rect = New SdoRectRegion(x1, y1, x1 + width, y1 - height)
        Dim shape As SdoImageShape = page.Shapes.AddImage(rect.Center, image)
        shape.PinType = SdoShapePinTypes.CenterMiddle

        Dim aspectRatio As Double = shape.Width / shape.Height
        If (rect.Width / aspectRatio <= rect.Height) Then
            shape.Width = rect.Width
            shape.Height = rect.Width / aspectRatio
        Else
            shape.Width = rect.Height * aspectRatio
            shape.Height = rect.Height
        End If
        shape.Width *= 0.9
        shape.Height *= 0.9

        shape.Refresh()
        Return shape
    End Function
    ''' <summary>
    ''' Fills the name, label, wiring, size and other legend columns. Label and size lines depend on
    ''' the system's first three control line states and default to State_2 when no system is given.
    ''' </summary>
    Private Sub GetSizeLegend(exSheet As ExSheet, Optional ts As TubingSystem = Nothing)
        _SizeLegendName.Title = GetString("D0113F0000")
        _SizeLegendName.Details = New List(Of String)()
        _SizeLegendName.Details.Add(GetString("D0114F0005"))
        _SizeLegendName.Details.Add(GetString("D0114F0006"))
        _SizeLegendName.Details.Add(GetString("D0114F0007"))
        _SizeLegendName.Details.Add(GetString("D0114F0008"))

        _SizeLegendLabel.Title = GetString("D0113F0005")
        _SizeLegendLabel.Details = New List(Of String)()

        Dim ctrlLineState() As AgeNumber = {AgeNumber.State_2, AgeNumber.State_2, AgeNumber.State_2}
        If ts IsNot Nothing Then
            Select Case ts.Text
                ' For these system texts the control line states keep their State_2 defaults
                ' instead of being read from the system.
                Case "Ventilators", "ERV", "Central Controls", "3D View"
                Case Else
                    Dim ctrlLineStateList = ts.GetControlLineState
                    ctrlLineState(0) = ctrlLineStateList(0)
                    ctrlLineState(1) = ctrlLineStateList(1)
                    ctrlLineState(2) = ctrlLineStateList(2)
            End Select
        End If
        _SizeLegendLabel.Details.Add(CtrlLineName(LineType.SingleWire, ctrlLineState(0)))
        _SizeLegendLabel.Details.Add(CtrlLineName(LineType.DoubleWire, ctrlLineState(1)))
        _SizeLegendLabel.Details.Add(CtrlLineName(LineType.ElectricThermometer, ctrlLineState(2)))
        _SizeLegendLabel.Details.Add("A,B")

        _SizeLegendWiring.Title = GetString("D0114F0000")
        _SizeLegendWiring.Details = New List(Of String)()
        Dim wiring = GetString("D0114F0018")
        ' The same wiring text is added four times so the wiring column has one row for each of
        ' the four name rows.
        _SizeLegendWiring.Details.Add(wiring)
        _SizeLegendWiring.Details.Add(wiring)
        _SizeLegendWiring.Details.Add(wiring)
        _SizeLegendWiring.Details.Add(wiring)

        _SizeLegendSize.Title = GetString("D0113F0006")
        _SizeLegendSize.Details = New List(Of String)()

        Dim sp = String.Format(GetString("D0113F0007"), GetDecStr(1.25D, 2), GetDecStr(1000), GetDecStr(2, 1), GetDecStr(2000))

        Dim ductType As String = GetString("D0002F0065") & GetString("D0002F0066")
        ' Each of the three control lines gets its own size line; State_1 selects a different
        ' format and numbers than the other states.
        If ctrlLineState(0) = AgeNumber.State_1 Then
            Dim s1 = String.Format(GetString("D0113F0009"), GetDecStr(1, 1), GetDecStr(1.5D, 1), GetDecStr(1000))
            _SizeLegendSize.Details.Add(s1)
        Else
            _SizeLegendSize.Details.Add(sp)
        End If
        If ctrlLineState(1) = AgeNumber.State_1 Then
            Dim s2 = String.Format(GetString("D0113F0007"), "1.0-1.5", GetDecStr(1000), GetDecStr(2, 1), GetDecStr(2000))
            _SizeLegendSize.Details.Add(s2)
        Else
            _SizeLegendSize.Details.Add(sp)
        End If
        If ctrlLineState(2) = AgeNumber.State_1 Then
            Dim s3 = String.Format(GetString("D0113F0009"), GetDecStr(1, 1), GetDecStr(1.5D, 1), GetDecStr(1000))
            _SizeLegendSize.Details.Add(s3)
        Else
            ' For the third line, sp is rebuilt with another format and numbers before it is
            ' added.
            sp = String.Format(GetString("D0113F0009"), GetDecStr(1.25D, 2), GetDecStr(2, 1), GetDecStr(100))
            _SizeLegendSize.Details.Add(sp)
        End If
        _SizeLegendSize.Details.Add(String.Format(GetString("D0113F0010"), GetDecStr(0.5D, 1), GetDecStr(2, 1), GetDecStr(500)))
        _SizeLegendSize.Details.Add(String.Format(GetString("D0113F0011"), GetDecStr(400)))
        _SizeLegendSize.Details.Add(String.Format(GetString("D0113F0012"), GetDecStr(200)))


        _SizeLegendOther.Details = New List(Of String)()
        _SizeLegendOther.Details.Add(GetString("D0113F0014"))
    End Sub
    Private Sub GetSymbolLegend(exSheet As ExSheet)
        _SymbolLegend.Title = GetString("D0113F0015")
        _SymbolLegend.Details = New List(Of SymbolLegendItem)()
        ' The order must stay as it is: updateFloors reads the images at index 0 to 3 for four
        ' fixed symbol cells. Three pictures come from the document image manager and the last
        ' from the project resources.
        _SymbolLegend.Details.Add(New SymbolLegendItem(_document.ImageManager.GetImage("tc_mfs-4"), GetString("D0114F0003")))  ' MultiFlowSelector
        _SymbolLegend.Details.Add(New SymbolLegendItem(_document.ImageManager.GetImage("tc_singlefs_3"), GetString("D0001F0232"))) ' FlowSelector
        _SymbolLegend.Details.Add(New SymbolLegendItem(_document.ImageManager.GetImage("pmv_onsystem"), GetString("D0020F0089")))  ' PMVKit
        _SymbolLegend.Details.Add(New SymbolLegendItem(My.Resources.Electricalisolator, GetString("D0114F0004"))) ' Electricalisolator
    End Sub

    ''' <summary>
    ''' Formats with two decimals for decimalPlace 2, one decimal for 1, and at most one decimal
    ''' otherwise, using the current culture. For example, 1.25 with 2 gives 1.25, 2 with 1 gives
    ''' 2.0, and 1000 gives 1000.
    ''' </summary>
    Private Function GetDecStr(ByVal value As Decimal, Optional ByVal decimalPlace As Integer = 0) As String
        Dim cnvValue As String
        Select Case decimalPlace
            Case 1 : cnvValue = value.ToString("0.0")
            Case 2 : cnvValue = value.ToString("0.00")
            Case Else : cnvValue = value.ToString("0.#")
        End Select
        Return cnvValue
    End Function
End Class
