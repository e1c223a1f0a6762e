' Produces a landscape report sheet for one tubing system. Each page shows one floor's drawing,
' plus a size legend and a paged legend of symbols, branches, header joints, flow selectors and
' PMVs. Output goes either into an ExSheet workbook or onto SdoPage shapes. UpdateSheet fills the
' size legend, then GetLegend splits the remaining legend into page-sized chunks in _Legends,
' copies template rows for every page, and has updateFloors write each floor followed by any
' overflow legend pages. Cell writes happen at once, but bold and colour are queued in _BoldCells
' and _ColorCells and applied later by SetStyleCell. GetPage temporarily alters the shared
' tubing-system drawing (layers, branch names, capacity flags, page breaks) and restores all of it
' in a Finally block.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports ExcelCreator6
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.BaseCollections
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.ReportSheetOf_09

Public Class ReportSheetOf_12
    Inherits ReportSheet

#Region "Legend表示設定"
    ''' <summary>
    ''' When True, GetLegend leaves _Legends empty and returns 0, updateFloors writes no legend at
    ''' all, and GetLegendAreas reserves only the top strip.
    ''' </summary>
    Private isHideLegendValue As Boolean

    Public Property IsHideLegend As Boolean
        Get
            Return Me.isHideLegendValue
        End Get
        Set(value As Boolean)
            Me.isHideLegendValue = value
        End Set
    End Property

    ''' <summary>
    ''' When True, every legend chunk gets a page of its own after the floor pages, so the page
    ''' count becomes floors plus chunks instead of the larger of the two.
    ''' </summary>
    Private isShowLegendOnNewpageValue As Boolean
    Public Property IsShowLegendOnNewpage As Boolean
        Get
            Return isShowLegendOnNewpageValue
        End Get
        Set(value As Boolean)
            Me.isShowLegendOnNewpageValue = value
        End Set
    End Property

    ''' <summary>
    ''' Points keep the column in X and the row in Y; SetStyleCell reads them back as Cell(p.Y,
    ''' p.X), row first.
    ''' </summary>
    Private _BoldCells As New List(Of Point)
    ''' <summary>
    ''' Font colour per cell, with the same X = column, Y = row convention; a later write to the
    ''' same cell replaces the queued colour.
    ''' </summary>
    Private _ColorCells As New Dictionary(Of Point, Color)

#End Region

#Region "const"
    ''' <summary>
    ''' Row count of the first template page; it is the starting value of pageRowCnt in UpdateSheet
    ''' and is passed to InitializeSheet.
    ''' </summary>
    Private Const _PageRowCnt As Integer = 42
    Private Const _HeadRowCnt As Integer = 5
    ''' <summary>
    ''' Vertical step between legend text rows on SdoPage output; y decreases by this amount for
    ''' each row, so content grows downward.
    ''' </summary>
    Private Const _rowHeight As Double = 11

#End Region

#Region "enum"
    ''' <summary>
    ''' Keys passed to exSheet.GetRow, GetCol and SetValue to find named positions in the template
    ''' sheet.
    ''' </summary>
    Private Enum Ckey
        System = 1001
        ImageStart = 1002
        ImageEnd = 1003
        Floor = 1101
        Elevation = 1102

        LegendTitle = 1201
        LegendName = 1202
        LegendModel = 1203
        LegendQty = 1204

        SizeLegendName = 1301
        ''' <summary>
        ''' Members without a value continue counting from 1301, so SizeLegendLabel is 1302 and so
        ''' on up to SizeLegendOtherType at 1307.
        ''' </summary>
        SizeLegendLabel
        SizeLegendSize
        SizeLegendOther
        SizeLegendWiring
        SizeLegendType
        SizeLegendOtherType

    End Enum

    ''' <summary>
    ''' Keys for title cells; Title10001 is filled only in simple mode with Excel output.
    ''' </summary>
    Private Enum TitleCkey
        Title001 = 1
        Title10001 = 10001
    End Enum
#End Region

#Region "struct"
    ''' <summary>
    ''' One page-sized chunk of the legend built by GetLegend. A section whose Title is still
    ''' Nothing has not yet been started in this chunk, and SetLegend skips any section whose Items
    ''' is Nothing or empty.
    ''' </summary>
    Public Structure LegendItems
        Public Symbol As PMVLegends
        Public Branches As BLegends
        Public HeaderJoints As BLegends
        Public FlowSelector As BLegends
        Public PMV As PMVLegends
    End Structure

    ''' <summary>
    ''' One column of the size legend: a bold title followed by one text line per detail.
    ''' </summary>
    Public Structure SizeLegendItems
        Public Title As String
        Public Details As List(Of String)
    End Structure

#End Region

#Region "Member"
    ''' <summary>
    ''' Filled by GetSizeLegend. The wiring and type columns are written only when their Details
    ''' list exists and is non-empty; the name, label and size lists are read without that check.
    ''' </summary>
    Private _SizeLegendName As SizeLegendItems
    Private _SizeLegendLabel As SizeLegendItems
    Private _SizeLegendWiring As SizeLegendItems
    Private _SizeLegendType As SizeLegendItems
    Private _SizeLegendSize As SizeLegendItems
    Private _SizeLegendOther As SizeLegendItems

    ''' <summary>
    ''' Legend chunks in page order; index i - 1 holds legend page i. The count feeds the page-count
    ''' formula in UpdateSheet and GetPageCnt.
    ''' </summary>
    Private _Legends As List(Of LegendItems)
#End Region

    ''' <summary>
    ''' The sheet name joins the trimmed system name to the localized suffix with an underscore; the
    ''' sub-index name joins them with a space. The index name is the system name alone.
    ''' </summary>
    Public Sub New(document As Model.Document, ts As Model.TubingSystem,
                   pageNumber As PageNumber)
        MyBase.New(document, pageNumber)
        _tsList.Add(ts)

        _isDraw = True
        Me.Orientation = OrientationMode.Landscape
        Me.BaseSheetName = Me.GetSheetName(12)
        Me.GetTitleName(12, "")
        Me.InsertAfterSheetName = Me.GetSheetName(14)
        Me.IndexName = Me.TubingSystem.SystemName.Trim
        Me.SubIndexName = Me.TubingSystem.SystemName.Trim & " " & Me.GetString("D0053F0015").Trim
        Me._sheetName = Me.TubingSystem.SystemName.Trim & "_" & Me.GetString("D0053F0015").Trim
    End Sub

    ''' <summary>
    ''' Steps run in order: size legend, legend chunking, template row copying, title cells, sheet
    ''' initialisation, floor output, style flush. If checkTS rejects the system, it returns False
    ''' before touching the sheet.
    ''' </summary>
    Public Overrides Function UpdateSheet(exSheet As ExSheet) As Boolean
        Me.Mode = Modes.Output
        If Not Me.checkTS(Me.TubingSystem) Then Return False
        ' Rows per additional page. updateFloors also advances OffsetRow by 37 for each new page,
        ' so the two values must stay equal.
        Dim holizonRowCnt As Integer = 37
        Dim pageRowCnt As Integer = _PageRowCnt

        Me.GetSizeLegend(exSheet, Me.TubingSystem)
        Me.SetSizeLegend(exSheet)
        ' Math.Max keeps at least one page for a system with no floors.
        Dim floorCount As Integer = Math.Max(1, Me.GetFloorCnt)

        Dim legendCnt As Integer = Me.GetLegend(exSheet)
        ' Example: with 3 floors and 2 legend chunks there are 5 pages when legends go on new
        ' pages. Otherwise there are max(3, 2) = 3 pages, because chunks share the floor pages.
        If IsShowLegendOnNewpageValue Then
            floorCount = floorCount + legendCnt
        Else
            floorCount = Math.Max(floorCount, legendCnt)
        End If

        ' Each extra page copies the 37 template rows that start at row 5 onto the end of the
        ' sheet; pageRowCnt goes 42, 79, 116. Three pages therefore need two copies.
        If (floorCount > 1) Then
            For i As Integer = 2 To floorCount
                Me.CopyRow(exSheet, 5, holizonRowCnt, pageRowCnt)
                pageRowCnt += holizonRowCnt
            Next
        End If

        exSheet.SetValue(CInt(TitleCkey.Title001), Me.GetString("D0053F0015"))

        If RootConstants.IsSimpleMode AndAlso ProcessingMode = ReportSheet.OutputMode.Excel Then

            exSheet.SetValue(CInt(TitleCkey.Title10001), GetString("D0059F0022"))

        End If

        ' Initialised only after all rows are copied, so the settings cover every page.
        Me.InitializeSheet(exSheet, _PageRowCnt, 5)

        ' Cleared so the Add in updateFloors does not meet this system's key left over from an
        ' earlier run.
        MyBase._floorList.Clear()
        Me.updateFloors(exSheet)
        'Legendの設定
        SetStyleCell(exSheet)
        Return True
    End Function

    ''' <summary>
    ''' Uses the same page formula as UpdateSheet and stores it in PrePageCnt; -1 marks a system
    ''' rejected by checkTS. Calling GetLegend here rebuilds _Legends as a side effect.
    ''' </summary>
    Public Overrides Function GetPageCnt(exSheet As ExSheet, Optional isReacquire As Boolean = False) As Integer
        If Not Me.checkTS(Me.TubingSystem) Then
            MyBase.PrePageCnt = -1
            Return 0
        End If
        Dim floorCount As Integer = Math.Max(1, Me.GetFloorCnt)
        Dim legendCnt As Integer = Me.GetLegend(exSheet)
        If IsShowLegendOnNewpageValue Then
            floorCount = floorCount + legendCnt
        Else
            floorCount = Math.Max(floorCount, legendCnt)
        End If
        MyBase.PrePageCnt = floorCount
        Return MyBase.PrePageCnt
    End Function

    ''' <summary>
    ''' For each floor it writes the header values, the legend chunk, the image and the out-of-spec
    ''' mark, then moves OffsetRow to the next page except after the last floor. Afterwards it
    ''' appends pages for legend chunks that no floor page carried.
    ''' </summary>
    Private Sub updateFloors(exSheet As ExSheet)

        Dim floorList As List(Of Floor) = Me.GetFloors()
        Me._floorList.Add(Me.TubingSystem.Key, floorList)
        ' Entries of floorList may be Nothing, which GetPage treats as the whole-system view. If
        ' the last entry is Nothing, lastFloor is -1 and no page advance happens inside the loop.
        Dim lastFloor As Integer = If(floorList.Last IsNot Nothing, floorList.Last.Key, -1)
        Dim floorCnt As Integer = 0
        For Each floor In floorList
            floorCnt += 1
            If (Me.ProcessingMode <> OutputMode.PDF) Then
                exSheet.SetValue(CInt(Ckey.System), Me.OffsetRow, 0, Me.TubingSystem.SystemName)
                If (floor IsNot Nothing) Then
                    exSheet.SetValue(CInt(Ckey.Floor), Me.OffsetRow, 0, Me.GetFloorString(floor))
                    exSheet.SetValue(CInt(Ckey.Elevation), Me.OffsetRow, 0, Me.GetElevationString(floor))
                End If
                Dim ln As Integer = 0
                ' Chunk floorCnt is placed on floor page floorCnt only when legends share floor
                ' pages and that chunk exists. The image call then receives -5 instead of 0 as its
                ' last argument.
                If Not IsHideLegend AndAlso Not IsShowLegendOnNewpage AndAlso _Legends.Count >= floorCnt Then
                    ln = -5
                    Me.SetLegend(exSheet, floorCnt)
                End If
                ' GetImage returns a new bitmap for every floor, which is disposed here once
                ' SetImage has placed it.
                Dim bmp As Bitmap = Me.GetImage(floor)
                Me.SetImage(exSheet, CInt(Ckey.ImageStart), CInt(Ckey.ImageEnd), Me.OffsetRow,
                            bmp, False, 0, 0, 0, ln)
                bmp.Dispose()
            End If
            Me.setOutOfSpec(exSheet)
            ' Floors are compared by key, so the last floor does not add a trailing empty page.
            If lastFloor <> -1 AndAlso floor.Key <> lastFloor Then
                Me.OffsetRow += AddNewPage(exSheet, exSheet.PageRows + Me.OffsetRow)
                Me.OffsetRow += 37
            End If

        Next
        ' When legends share floor pages, only chunks beyond the floor count get extra pages;
        ' resetting floorCnt to 0 for new-page mode gives every chunk its own page. Example: 2
        ' floors and 4 chunks sharing pages yields new pages for chunks 3 and 4 only.
        If Not IsHideLegend Then
            If IsShowLegendOnNewpage Then
                floorCnt = 0
            End If
            If Me._Legends.Count > floorCnt Then
                For i As Integer = floorCnt + 1 To Me._Legends.Count
                    Me.OffsetRow += AddNewPage(exSheet, exSheet.PageRows + Me.OffsetRow)
                    Me.OffsetRow += 37
                    ' Removes the rows from LegendTitle down to just above System on this page and
                    ' inserts the same number after System. The inserted rows copy the height of
                    ' the row that followed System. The page keeps its row count, and the System
                    ' row moves up by height, which is why the system name is written at OffsetRow
                    ' - height.
                    Dim from As Integer = exSheet.GetRow(Ckey.LegendTitle) + Me.OffsetRow
                    Dim [to] As Integer = exSheet.GetRow(Ckey.System) + Me.OffsetRow
                    Dim height As Integer = [to] - from
                    Dim h As Double = exSheet.XlBook.Pos(0, [to] + 1).RowHeight
                    exSheet.InsertRow([to] + 1, height)
                    exSheet.XlBook.Pos(0, [to] + 1, 0, [to] + 1 + height - 1).RowHeight = h

                    Me.DeleteRow(exSheet, from, height)
                    If (Me.ProcessingMode <> OutputMode.PDF) Then
                        exSheet.SetValue(CInt(Ckey.System), Me.OffsetRow - height, 0,
                                         Me.TubingSystem.SystemName)
                        Me.SetLegend(exSheet, i)
                    End If
                    Me.setOutOfSpec(exSheet)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' The mark is placed at template row 5 of the current page, only in output mode and only when
    ''' the system reports an error.
    ''' </summary>
    Private Sub setOutOfSpec(exSheet As ExSheet)
        If Mode = Modes.Output AndAlso TubingSystem.ErrorCheckClass.IsReportError Then
            SetOutOfSpecImage(exSheet, 5 + OffsetRow, 4, 610, -1)
        End If
    End Sub

    ''' <summary>
    ''' The temporary page is disposed once rendered. The bitmap, sized to the bounds of all its
    ''' shapes, belongs to the caller.
    ''' </summary>
    Private Function GetImage(floor As Floor) As Bitmap
        Dim page As SdoPage = Me.GetPage(floor)
        Dim bmp As Bitmap = Me.GetPageImage(page, GetShapesRect(page.Shapes, Nothing))
        page.Dispose()
        Return bmp
    End Function

    ''' <summary>
    ''' In PDF mode with the legend on a new page, it only builds a legend page for the first chunk
    ''' into _legendPage and returns Nothing, so callers must handle a Nothing page.
    ''' </summary>
    Public Overrides Function GetPage(ts As Model.TubingSystem, floor As Model.Floor) As SdoPage

        If Me.IsNewPageLegendPDF Then
            Me._legendPage = New List(Of SdoPage)
            _legendPage.Add(New SdoPage(ts.SdoPage.Root))
            Me.SetLegend(_legendPage.Item(_legendPage.Count - 1))
            Return Nothing
        End If

        Dim page As New SdoPage(ts.SdoPage.Root)
        Dim drawPage As SdoPage = ts.SdoPage
        Dim showRatedCapacity As Boolean = _document.Properties.ShowRatedCapacity
        Dim showRquiredCapacity As Boolean = _document.Properties.ShowRquiredCapacity
        Dim showCorrectedCapacity As Boolean = _document.Properties.ShowCorrectedCapacity
        Dim showCapabillities As Boolean = _document.Properties.ShowCapabillities

        ' Records every layer's visibility and hides them all, so only the layers switched on
        ' below appear in the imported page; the Finally block restores each saved value.
        Dim layerVisible As New Dictionary(Of Integer, Boolean)
        For Each layer As Belnedex.DrawingObjects.SdoLayer In ts.SdoPage.Layers
            layerVisible.Add(layer.Key, layer.Visible)
            layer.Visible = False
        Next
        ' Branch names are temporarily prefixed with their legend mark: mark "A" and name "B1"
        ' become "A,B1", and an empty name becomes just "A". Original names are saved by branch
        ' key and restored in Finally.
        Dim lblBranchesName As Dictionary(Of Integer, String) = Nothing
        Dim branchesLegendTitle As String = Me.GetString("D0111F0017")
        Dim lnsBranches As BLegends = GetBranchesLegend(ts, branchesLegendTitle, True)
        If lnsBranches.Items IsNot Nothing Then
            lblBranchesName = New Dictionary(Of Integer, String)
            For Each br As Branch In ts.Branches
                If br.Master IsNot Nothing Then

                    lblBranchesName.Add(br.Key, br.Name)
                    If (br.Name.Length > 0) Then
                        br.Name = lnsBranches.GetMark(br.Master.ModelName) & "," & br.Name
                    Else
                        br.Name = lnsBranches.GetMark(br.Master.ModelName)
                    End If

                End If
            Next
        End If
        Try
            ' Unless corrected output is requested, only rated capacity is shown while drawing.
            ' The four flags captured above are put back in Finally.
            If (Not _document.IsOutputCorrectionValue) Then
                _document.Properties.ShowRatedCapacity = True
                _document.Properties.ShowRquiredCapacity = False
                _document.Properties.ShowCorrectedCapacity = False
                _document.Properties.ShowCapabillities = False
            End If

            ts.Drawing.RefreshInformationLayer(True)

            ' Page breaks are removed from the drawing so they do not reach the imported page;
            ' Finally re-adds any that are missing.
            For Each pagebreak In ts.PageBreaks

                drawPage.Shapes.Remove(pagebreak.Shape, True)

            Next

            ' Layers 520 and 521 are switched on for this floor here and off again in Finally.
            Me.SetLayerVisible(drawPage, 520, True, floor)
            Me.SetLayerVisible(drawPage, 521, True, floor)

            ' Without a floor, the base layer keys are shown directly. Otherwise floor layers use
            ' key = floor.Key * 1000 + base key. Example: layer 3102 on floor 3 gives 3102 \ 1000
            ' = 3 and 3102 Mod 1000 = 102, so it is shown. Keys of 1000 or less are never floor
            ' layers.
            If floor Is Nothing Then
                drawPage.Layers(1).Visible = True
                drawPage.Layers(102).Visible = True
                drawPage.Layers(11).Visible = True
                drawPage.Layers(10).Visible = True
                drawPage.Layers(108).Visible = True
                drawPage.Layers(120).Visible = True
                AutoWiring.DrawReportWiring(ts, True, True)
            Else

                For Each layer As SdoLayer In drawPage.Layers
                    If layer.Key > 1000 AndAlso ((layer.Key) \ 1000) = floor.Key Then
                        Dim layerKey As Integer = layer.Key Mod 1000
                        If layerKey = 1 Then
                            layer.Visible = True
                        End If
                        If layerKey = 102 Then
                            layer.Visible = True
                        End If
                        If layerKey = 11 Then
                            layer.Visible = True
                        End If
                        If layerKey = 10 Then
                            layer.Visible = True
                        End If
                        If layerKey = 108 Then
                            layer.Visible = True
                        End If
                        If layerKey = 120 Then
                            layer.Visible = True
                        End If
                    End If
                Next

                AutoWiring.DrawReportWiring(ts, True, True, floor.Key, False)
            End If

            ' The new page takes in drawPage while the temporary visibility, names and flags are
            ' in effect.
            page.Import(drawPage)
        Finally
            AutoWiring.ResetPowerSupplyShapeOffset(ts)
            Me.SetLayerVisible(drawPage, 520, False, floor)
            Me.SetLayerVisible(drawPage, 521, False, floor)
            For Each pagebreak In ts.PageBreaks
                If Not drawPage.Shapes.Contains(pagebreak.Shape) Then
                    drawPage.Shapes.Add(pagebreak.Shape)
                End If
            Next
            If lblBranchesName IsNot Nothing Then
                For Each key As Integer In lblBranchesName.Keys
                    ts.Branches(key).Name = lblBranchesName(key)
                Next
            End If
            For Each valuePair As KeyValuePair(Of Integer, Boolean) In layerVisible
                drawPage.Layers(valuePair.Key).Visible = valuePair.Value
            Next
            _document.Properties.ShowRatedCapacity = showRatedCapacity
            _document.Properties.ShowRquiredCapacity = showRquiredCapacity
            _document.Properties.ShowCorrectedCapacity = showCorrectedCapacity
            _document.Properties.ShowCapabillities = showCapabillities

            ts.Drawing.RefreshInformationLayer(False)
        End Try

        ' After loading, two legend pages are rebuilt on every call: the size legend, then the
        ' chunk whose number is the floor's 1-based position in this system's floor list (1 when
        ' there is no floor or no list).
        If _isLoaded Then
            Me._legendPage = New List(Of SdoPage)
            Me._legendPage.Add(New SdoPage(ts.SdoPage.Root))
            Me.SetSizeLegend(Me._legendPage.Item(Me._legendPage.Count - 1), ts)

            Me._legendPage.Add(New SdoPage(ts.SdoPage.Root))
            Dim legendPage As Integer = 1
            If Me._floorList IsNot Nothing AndAlso Me._floorList.ContainsKey(ts.Key) AndAlso floor IsNot Nothing Then
                legendPage = Me._floorList(ts.Key).IndexOf(floor) + 1
            End If
            Me.SetLegend(Me._legendPage.Item(Me._legendPage.Count - 1), legendPage)
        End If

        Return page
    End Function

    ''' <summary>
    ''' All columns share the title row of SizeLegendName, with details on the rows below; the Other
    ''' block has no title and starts at its own key row. GetSizeLegend must have run first, since
    ''' the name, label and size lists are read without a Nothing check.
    ''' </summary>
    Private Sub SetSizeLegend(exSheet As ExSheet)
        Dim row As Integer = exSheet.GetRow(Ckey.SizeLegendName)
        Dim col As Integer = exSheet.GetCol(Ckey.SizeLegendName)
        Me.SetLegendTitle(exSheet, row, col, Me._SizeLegendName.Title)

        For i As Integer = 0 To Me._SizeLegendName.Details.Count - 1
            Me.SetLegendText(exSheet, row + 1 + i, col, Me._SizeLegendName.Details(i))
        Next

        col = exSheet.GetCol(Ckey.SizeLegendLabel)
        Me.SetLegendTitle(exSheet, row, col, Me._SizeLegendLabel.Title)
        ' Control-line label details are queued in blue; the other columns use the default colour.
        Dim color As Color = Color.Blue
        For i As Integer = 0 To Me._SizeLegendLabel.Details.Count - 1
            Me.SetLegendText(exSheet, row + 1 + i, col, Me._SizeLegendLabel.Details(i), color)
        Next

        If (Me._SizeLegendWiring.Details IsNot Nothing) AndAlso (Me._SizeLegendWiring.Details.Count > 0) Then
            col = exSheet.GetCol(Ckey.SizeLegendWiring)
            Me.SetLegendTitle(exSheet, row, col, Me._SizeLegendWiring.Title)

            For i As Integer = 0 To Me._SizeLegendWiring.Details.Count - 1
                Me.SetLegendText(exSheet, row + 1 + i, col, Me._SizeLegendWiring.Details(i))
            Next
        End If

        If (Me._SizeLegendType.Details IsNot Nothing) AndAlso (Me._SizeLegendType.Details.Count > 0) Then
            col = exSheet.GetCol(Ckey.SizeLegendType)
            Me.SetLegendTitle(exSheet, row, col, Me._SizeLegendType.Title)

            For i As Integer = 0 To Me._SizeLegendType.Details.Count - 1
                Me.SetLegendText(exSheet, row + 1 + i, col, Me._SizeLegendType.Details(i))
            Next
        End If

        col = exSheet.GetCol(Ckey.SizeLegendSize)
        Me.SetLegendTitle(exSheet, row, col, Me._SizeLegendSize.Title)
        For i As Integer = 0 To Me._SizeLegendSize.Details.Count - 1
            Me.SetLegendText(exSheet, row + 1 + i, col, Me._SizeLegendSize.Details(i))
        Next

        If (Me._SizeLegendOther.Details IsNot Nothing) AndAlso (Me._SizeLegendOther.Details.Count > 0) Then
            row = exSheet.GetRow(Ckey.SizeLegendOther)
            col = exSheet.GetCol(Ckey.SizeLegendOther)
            For i As Integer = 0 To Me._SizeLegendOther.Details.Count - 1
                Me.SetLegendText(exSheet, row + i, col, Me._SizeLegendOther.Details(i))
            Next
        End If
        ' Flushes the bold titles and blue labels written above.
        SetStyleCell(exSheet)
    End Sub

    ''' <summary>
    ''' Writes chunk legendPage (1-based) starting at the LegendTitle row of the current page, and
    ''' returns at once if that chunk does not exist. Each section leaves one blank row after
    ''' itself. The frame always spans from LegendTitle to the LegendQty column and down to the
    ''' ImageEnd row, whatever the content.
    ''' </summary>
    Private Sub SetLegend(exSheet As ExSheet, Optional legendPage As Integer = 1)
        If Me._Legends.Count < legendPage Then Return
        Dim row As Integer = exSheet.GetRow(Ckey.LegendTitle) + Me.OffsetRow
        Dim col As Integer = exSheet.GetCol(Ckey.LegendTitle)
        Dim rightCol As Integer = exSheet.GetCol(Ckey.LegendQty)
        Dim fromRow As Integer = row
        Dim toRow As Integer = exSheet.GetRow(Ckey.ImageEnd) + Me.OffsetRow
        Dim legend As LegendItems = Me._Legends(legendPage - 1)

        If (legend.Symbol.Items IsNot Nothing) AndAlso (legend.Symbol.Items.Count > 0) Then
            Me.SetSymbolLegend(legend.Symbol, exSheet, row)
            row += 1
        End If

        If (legend.Branches.Items IsNot Nothing) AndAlso (legend.Branches.Items.Count > 0) Then
            Me.SetBranchesLegend(legend.Branches, exSheet, row)
            row += 1
        End If

        If (legend.HeaderJoints.Items IsNot Nothing) AndAlso (legend.HeaderJoints.Items.Count > 0) Then
            Me.SetBranchesLegend(legend.HeaderJoints, exSheet, row)
            row += 1
        End If

        If (legend.FlowSelector.Items IsNot Nothing) AndAlso (legend.FlowSelector.Items.Count > 0) Then
            Me.SetBranchesLegend(legend.FlowSelector, exSheet, row)
            row += 1
        End If

        If (legend.PMV.Items IsNot Nothing) AndAlso (legend.PMV.Items.Count > 0) Then
            Me.SetPMVLegend(legend.PMV, exSheet, row)
            row += 1
        End If

        legend = Nothing

        Dim from As Point = New Point(col, fromRow)
        Dim [to] As Point = New Point(rightCol, toRow)
        Me.SetLegendFrame(exSheet, from.X, from.Y, [to].X, [to].Y)
    End Sub

    ''' <summary>
    ''' The title goes in the LegendTitle column, names in LegendName and images in LegendModel.
    ''' Items after the ImageEnd row of the page are dropped. row is ByRef, so the caller continues
    ''' below the last written row.
    ''' </summary>
    Private Sub SetSymbolLegend(bLegends As PMVLegends, exSheet As ExSheet, ByRef row As Integer)
        Dim col As Integer = exSheet.GetCol(Ckey.LegendTitle)
        Dim namneCol As Integer = exSheet.GetCol(Ckey.LegendName)
        Dim imageCol As Integer = exSheet.GetCol(Ckey.LegendModel)
        Dim toRow As Integer = exSheet.GetRow(Ckey.ImageEnd) + Me.OffsetRow

        Me.SetLegendTitle(exSheet, row, col, bLegends.Title)
        row += 1
        For Each item As KeyValuePair(Of String, PMVLegendItems) In bLegends.Items
            Me.SetLegendText(exSheet, row, namneCol, item.Key)
            If (item.Value.Image IsNot Nothing) Then
                Me.SetLegendImage(exSheet, row, imageCol, item.Value.Image)
            End If
            row += 1
            If row > toRow Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' The title and mark go in the LegendName column, the name in LegendModel and the quantity in
    ''' LegendQty, for example Qty 3 becomes "(x3)". Nothing is written if the start row is already
    ''' past ImageEnd.
    ''' </summary>
    Private Sub SetBranchesLegend(bLegends As BLegends, exSheet As ExSheet, ByRef row As Integer)
        Dim col As Integer = exSheet.GetCol(Ckey.LegendName)
        Dim namneCol As Integer = exSheet.GetCol(Ckey.LegendModel)
        Dim countCol As Integer = exSheet.GetCol(Ckey.LegendQty)
        Dim toRow As Integer = exSheet.GetRow(Ckey.ImageEnd) + Me.OffsetRow

        If row > toRow Then Return

        Me.SetLegendTitle(exSheet, row, col, bLegends.Title)
        row += 1
        For Each item As KeyValuePair(Of String, BLegendItems) In bLegends.Items
            Me.SetLegendText(exSheet, row, col, item.Key)
            Me.SetLegendText(exSheet, row, namneCol, item.Value.Name)
            Me.SetLegendText(exSheet, row, countCol, String.Format("(x{0})", item.Value.Qty))
            row += 1
            If row > toRow Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' Same layout as the branch sections, except that the model column holds the PMV image rather
    ''' than a name.
    ''' </summary>
    Private Sub SetPMVLegend(pmvLegends As PMVLegends, exSheet As ExSheet, ByRef row As Integer)
        Dim col As Integer = exSheet.GetCol(Ckey.LegendName)
        Dim imageCol As Integer = exSheet.GetCol(Ckey.LegendModel)
        Dim countCol As Integer = exSheet.GetCol(Ckey.LegendQty)
        Dim toRow As Integer = exSheet.GetRow(Ckey.ImageEnd) + Me.OffsetRow

        If row > toRow Then Return

        Me.SetLegendTitle(exSheet, row, col, pmvLegends.Title)
        row += 1
        For Each item As KeyValuePair(Of String, PMVLegendItems) In pmvLegends.Items
            Me.SetLegendText(exSheet, row, col, item.Key)
            Me.SetPMVLegendImage(exSheet, row, imageCol, item.Value.Image)
            Me.SetLegendText(exSheet, row, countCol, String.Format("(x{0})", item.Value.Qty))
            row += 1
            If row > toRow Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' Pos takes column before row, so sx and ex are columns and sy and ey are rows; Cell in
    ''' SetStyleCell takes the row first.
    ''' </summary>
    Private Sub SetLegendFrame(exSheet As ExSheet, sx As Integer, sy As Integer, ex As Integer, ey As Integer)
        exSheet.XlBook.Pos(sx, sy, ex, sy).Attr.LineTop(xlBorderStyle.xlLineThin, Color.Black)
        exSheet.XlBook.Pos(sx, sy, sx, ey).Attr.LineLeft(xlBorderStyle.xlLineThin, Color.Black)
        exSheet.XlBook.Pos(ex, sy, ex, ey).Attr.LineRight(xlBorderStyle.xlLineThin, Color.Black)
        exSheet.XlBook.Pos(sx, ey, ex, ey).Attr.LineBottom(xlBorderStyle.xlLineThin, Color.Black)
    End Sub

    ''' <summary>
    ''' Writes the value now and queues the cell for bold; a cell already queued is not added twice.
    ''' </summary>
    Private Sub SetLegendTitle(exSheet As ExSheet, row As Integer, col As Integer, value As String)
        exSheet.SetValueByAddress(row, col, value)
        Dim p As New Point(col, row)
        If Not _BoldCells.Contains(p) Then
            _BoldCells.Add(p)
        End If
    End Sub

    ''' <summary>
    ''' Writes the value now and queues the colour unless it equals Color.Black; a repeat for the
    ''' same cell overwrites the queued colour.
    ''' </summary>
    Private Sub SetLegendText(exSheet As ExSheet, row As Integer, col As Integer, value As String, Optional color As Color = Nothing)
        exSheet.SetValueByAddress(row, col, value)
        If Not IsNothing(color) AndAlso Not color.Equals(Color.Black) Then
            Dim p As New Point(col, row)
            If Not _ColorCells.ContainsKey(p) Then
                Me._ColorCells.Add(p, color)
            Else
                Me._ColorCells(p) = color
            End If
        End If
    End Sub

    ''' <summary>
    ''' Symbol images use different fixed placement arguments from PMV images, which use 6 on every
    ''' side.
    ''' </summary>
    Private Sub SetLegendImage(exSheet As ExSheet, row As Integer, col As Integer, image As Image)
        exSheet.SetImageByAddress(row, col, row, col, image, 10, 9, 50, 2)
    End Sub

    Private Sub SetPMVLegendImage(exSheet As ExSheet, row As Integer, col As Integer, image As Image)
        exSheet.SetImageByAddress(row, col, row, col, image, 6, 6, 6, 6)
    End Sub

    ''' <summary>
    ''' Applies and then replaces both queues, so the next flush does not apply these cells again.
    ''' </summary>
    Private Sub SetStyleCell(exSheet As ExSheet)
        For Each p As Point In Me._BoldCells
            exSheet.Cell(p.Y, p.X).Attr.FontStyle = xlFontStyle.fsBold
        Next
        Me._BoldCells = New List(Of Point)
        For Each item As KeyValuePair(Of Point, Color) In Me._ColorCells
            exSheet.Cell(item.Key.Y, item.Key.X).Attr.FontColor = item.Value
        Next
        Me._ColorCells = New Dictionary(Of Point, Color)
    End Sub

    ''' <summary>
    ''' Splits graphArea into the drawing area and legend rectangles: a top strip of 25% of the
    ''' height and a right column of 24% of the width. Example: a 1000 x 800 area at (0, 100) gives
    ''' a top strip (0, 65, 760, 200), a drawing area (0, 300, 760, 600) and a right column (760,
    ''' 65, 240, 820). It always returns True.
    ''' </summary>
    Public Overrides Function GetLegendAreas(floor As Model.Floor, graphArea As RectangleF, ByRef drawingArea As RectangleF, ByRef legendArea As List(Of RectangleF)) As Boolean
        Dim result As Boolean = True

        Dim rowHeight As Single = CSng(graphArea.Height * 0.25)
        Dim colWidth As Single = CSng(graphArea.Width * 0.24)
        legendArea.Clear()

        If floor IsNot Nothing Then
            Dim floorKey As Integer = floor.Key
        End If

        ' In new-page PDF mode only the right column is reserved and drawingArea is left
        ' unchanged.
        If Me.IsNewPageLegendPDF Then
            legendArea.Add(New RectangleF(graphArea.Location.X + graphArea.Width - colWidth, graphArea.Location.Y - 35, colWidth, graphArea.Height + 20))
            Return result
        End If

        ' With the legend hidden or moved to its own page, the top strip spans the full width and
        ' the drawing area keeps the full width.
        If Me.IsShowLegendOnNewpage OrElse Me.IsHideLegend Then
            legendArea.Add(New RectangleF(graphArea.Location.X, graphArea.Location.Y - 35, graphArea.Width, rowHeight))
            drawingArea = New RectangleF(graphArea.Location.X, graphArea.Location.Y + rowHeight, graphArea.Width, graphArea.Height - rowHeight)
            Return result
        End If

        legendArea.Add(New RectangleF(graphArea.Location.X, graphArea.Location.Y - 35, graphArea.Width - colWidth, rowHeight))
        drawingArea = New RectangleF(graphArea.Location.X, graphArea.Location.Y + rowHeight, graphArea.Width - colWidth, graphArea.Height - rowHeight)

        legendArea.Add(New RectangleF(graphArea.Location.X + graphArea.Width - colWidth, graphArea.Location.Y - 35, colWidth, graphArea.Height + 20))

        Return result
    End Function

    ''' <summary>
    ''' Places the bold title at (x, y) and each detail one _rowHeight lower. y is passed by value,
    ''' so the caller's y is unchanged. The region returned covers the title shape only.
    ''' </summary>
    Private Function setLegendItem(shapeList As SdoShapeList, page As SdoPage, x As Double, y As Double, legend As SizeLegendItems, Optional color As Color = Nothing) As SdoRectRegion
        shapeList.Add(Me.SetLegendText(page, x, y, legend.Title))
        Dim rectRegion As SdoRectRegion = shapeList.Last.RectRegion
        y = y - _rowHeight
        For Each s In legend.Details
            shapeList.Add(Me.SetText(page, x, y, 0, _rowHeight, s, color))
            y = y - _rowHeight
        Next
        Return rectRegion
    End Function

    ''' <summary>
    ''' Columns are placed at x = 0, 140 and 190 (0 + 140 + 50). The Other lines start below the
    ''' tallest column. Example: name 4, label 4 and size 6 details give rowCount 6, so they start
    ''' at y = -(1 + 6) * 11 = -77.
    ''' </summary>
    Private Sub SetSizeLegend(page As SdoPage, Optional ts As TubingSystem = Nothing)
        Dim nameLmt As Integer = 140
        Dim dsgndLmt As Integer = 50
        Dim sizeLmt As Integer = 230

        Dim x As Double = 0
        Dim y As Double = 0

        Dim orgX As Double = x
        Dim orgY As Double = y

        Dim shapeList As New SdoShapeList

        x = orgX
        y = orgY

        Me.setLegendItem(shapeList, page, x, y, Me._SizeLegendName)
        x += nameLmt

        y = orgY
        Me.setLegendItem(shapeList, page, x, y, Me._SizeLegendLabel, Color.Blue)
        x += dsgndLmt

        y = orgY
        Me.setLegendItem(shapeList, page, x, y, Me._SizeLegendSize)
        x += sizeLmt

        x = orgX
        Dim rowCount As Integer = Math.Max(Me._SizeLegendName.Details.Count, Math.Max(Me._SizeLegendLabel.Details.Count, Me._SizeLegendSize.Details.Count))
        y = orgY - (1 + rowCount) * _rowHeight

        For i As Integer = 0 To Me._SizeLegendOther.Details.Count - 1
            shapeList.Add(Me.SetText(page, x, y, 0, _rowHeight, Me._SizeLegendOther.Details(i)))
            y -= _rowHeight
        Next

        ' The invisible group frame pads the content by 4 and the visible frame is inset by 3, so
        ' the drawn border sits 1 unit outside the content.
        Me.SetSizeLegendFrame(page, Me.SetLegendFrame(page, shapeList).RectRegion)

        ' SetText turns the empty value into a single space, so this places a blank text shape at
        ' (-230, 0).
        Me.SetText(page, orgX - 230, orgY, 0, 0, "")

    End Sub

    ''' <summary>
    ''' x starts at the paper size's Height value. Sections stack downward by the height of each
    ''' section's frame. The first non-empty section seeds rectRegion, which a zero-size region
    ''' marks as not yet set, and later sections widen it with AddMaxMin.
    ''' </summary>
    Private Sub SetLegend(page As SdoPage, Optional legendPage As Integer = 1)
        If Me._Legends.Count < legendPage Then Return

        Dim x As Double, y As Double
        With page.PaperSize
            x = .Height
            y = 0
        End With
        Dim shape As SdoShape = Nothing
        Dim rectRegion As New SdoRectRegion
        Dim legend As LegendItems = Me._Legends(legendPage - 1)

        If (legend.Symbol.Items IsNot Nothing) AndAlso (legend.Symbol.Items.Count > 0) Then
            shape = Me.SetSymbolLegend(legend.Symbol, page, x, y)
            If rectRegion.Width = 0 AndAlso rectRegion.Height = 0 Then
                rectRegion = shape.RectRegion
            Else
                rectRegion.AddMaxMin(shape.RectRegion)
            End If
            y -= shape.Height
        End If
        If (legend.Branches.Items IsNot Nothing) AndAlso (legend.Branches.Items.Count > 0) Then
            shape = Me.SetBranchesLegend(legend.Branches, page, x, y)
            If rectRegion.Width = 0 AndAlso rectRegion.Height = 0 Then
                rectRegion = shape.RectRegion
            Else
                rectRegion.AddMaxMin(shape.RectRegion)
            End If
            y -= shape.Height
        End If

        If (legend.HeaderJoints.Items IsNot Nothing) AndAlso (legend.HeaderJoints.Items.Count > 0) Then
            shape = Me.SetBranchesLegend(legend.HeaderJoints, page, x, y)
            If rectRegion.Width = 0 AndAlso rectRegion.Height = 0 Then
                rectRegion = shape.RectRegion
            Else
                rectRegion.AddMaxMin(shape.RectRegion)
            End If
            y -= shape.Height
        End If

        If (legend.FlowSelector.Items IsNot Nothing) AndAlso (legend.FlowSelector.Items.Count > 0) Then
            shape = Me.SetBranchesLegend(legend.FlowSelector, page, x, y)
            If rectRegion.Width = 0 AndAlso rectRegion.Height = 0 Then
                rectRegion = shape.RectRegion
            Else
                rectRegion.AddMaxMin(shape.RectRegion)
            End If
            y -= shape.Height
        End If

        If (legend.PMV.Items IsNot Nothing) AndAlso (legend.PMV.Items.Count > 0) Then
            shape = Me.SetPMVLegend(legend.PMV, page, x, y)
            If rectRegion.Width = 0 AndAlso rectRegion.Height = 0 Then
                rectRegion = shape.RectRegion
            Else
                rectRegion.AddMaxMin(shape.RectRegion)
            End If
            y -= shape.Height
        End If
        legend = Nothing

        ' The final frame goes through the overload that enforces a minimum extent.
        Me.SetLegendFrame(page, rectRegion)
    End Sub

    ''' <summary>
    ''' Each row has its name in a 40-wide text at x and an optional image at x + 103, fitted into a
    ''' 30 x 5 box. The returned invisible frame is what the caller uses for its Height.
    ''' </summary>
    Private Function SetSymbolLegend(sLegends As PMVLegends, page As SdoPage, ByRef x As Double, ByRef y As Double) As SdoShape
        Dim _x As Double = x
        Dim _y As Double = y
        Dim shapeList As New SdoShapeList
        Dim shape As SdoTextShape = Me.SetLegendText(page, _x, _y, sLegends.Title)
        _y -= shape.Height
        shapeList.Add(shape)
        For Each sItem As KeyValuePair(Of String, PMVLegendItems) In sLegends.Items
            _x = x
            shapeList.Add(Me.SetText(page, _x, _y, 40, _rowHeight, sItem.Key))
            _x += 100
            If (sItem.Value.Image IsNot Nothing) Then
                shapeList.Add(Me.SetLegendImage(page, _x + 3, _y - 3, 30, 5, sItem.Value.Image))
            End If
            _y -= _rowHeight
        Next
        Return Me.SetLegendFrame(page, shapeList)
    End Function

    ''' <summary>
    ''' Each row puts the mark at x (100 wide), the name at x + 100 and the quantity at x + 140; the
    ''' returned frame's Height tells the caller how far to step down.
    ''' </summary>
    Private Function SetBranchesLegend(bLegends As BLegends, page As SdoPage, ByRef x As Double, ByRef y As Double) As SdoShape
        Dim _x As Double = x
        Dim _y As Double = y
        Dim shapeList As New SdoShapeList
        Dim shape As SdoTextShape = Me.SetLegendText(page, _x, _y, bLegends.Title)
        _y -= shape.Height
        shapeList.Add(shape)
        For Each b_item As KeyValuePair(Of String, BLegendItems) In bLegends.Items
            _x = x
            shapeList.Add(Me.SetText(page, _x, _y, 100, _rowHeight, b_item.Key))
            _x += 100

            shapeList.Add(Me.SetText(page, _x, _y, 40, _rowHeight, b_item.Value.Name))
            _x += 40
            shapeList.Add(Me.SetText(page, _x, _y, 40, _rowHeight, String.Format("(x{0})", b_item.Value.Qty)))
            _y -= _rowHeight
        Next
        Return Me.SetLegendFrame(page, shapeList)
    End Function

    ''' <summary>
    ''' Same layout as the branch sections, but the middle cell is the PMV image fitted into a 5 x 5
    ''' box at x + 103.
    ''' </summary>
    Private Function SetPMVLegend(pmvLegends As PMVLegends, page As SdoPage, ByRef x As Double, ByRef y As Double) As SdoShape
        Dim _x As Double = x
        Dim _y As Double = y
        Dim shapeList As New SdoShapeList
        Dim shape As SdoTextShape = Me.SetLegendText(page, _x, _y, pmvLegends.Title)
        _y -= shape.Height
        shapeList.Add(shape)
        For Each pmvItem As KeyValuePair(Of String, PMVLegendItems) In pmvLegends.Items
            _x = x
            shapeList.Add(Me.SetText(page, _x, _y, 100, _rowHeight, pmvItem.Key))
            _x += 100
            shapeList.Add(Me.SetLegendImage(page, _x + 3, _y - 3, 5, 5, pmvItem.Value.Image))
            _x += 40
            shapeList.Add(Me.SetText(page, _x, _y, 40, _rowHeight, String.Format("(x{0})", pmvItem.Value.Qty)))
            _y -= _rowHeight
        Next
        Return Me.SetLegendFrame(page, shapeList)
    End Function

    Private Function SetLine(page As SdoPage, x1 As Double, y1 As Double, x2 As Double, y2 As Double) As SdoShape
        Dim shape As SdoShape = page.Shapes.AddLine(x1, y1, x2, y2)
        shape.LineDraw = True
        shape.LineColor = Color.Black
        shape.LinePrintWidth.Items.Clear()
        shape.LineWidth = 0.5
        shape.FillDraw = False
        shape.Refresh()
        Return shape
    End Function

    ''' <summary>
    ''' Groups the shapes and returns a rectangle 4 units larger on every side, with neither line
    ''' nor fill. It serves only for its RectRegion and Height.
    ''' </summary>
    Private Function SetLegendFrame(page As SdoPage, shapeList As SdoShapeList) As SdoShape
        Dim giShape As SdoShape = page.Shapes.AddGroup(shapeList)
        Dim x1 As Double = giShape.RectRegion.X1 - 4
        Dim y1 As Double = giShape.RectRegion.Y1 - 4
        Dim x2 As Double = giShape.RectRegion.X2 + 4
        Dim y2 As Double = giShape.RectRegion.Y2 + 4
        Dim frameShape As SdoShape = page.Shapes.AddRectangle(x1, y1, x2, y2)
        frameShape.LineDraw = False
        frameShape.FillDraw = False
        frameShape.Refresh()
        Return frameShape
    End Function

    ''' <summary>
    ''' Draws the visible 0.5-wide black frame 3 units inside the given region.
    ''' </summary>
    Private Sub SetSizeLegendFrame(page As SdoPage, rectRegion As SdoRectRegion)
        Dim x1 As Double = rectRegion.X1 + 3
        Dim y1 As Double = rectRegion.Y1 + 3
        Dim x2 As Double = rectRegion.X2 - 3
        Dim y2 As Double = rectRegion.Y2 - 3
        Dim frameShape As SdoShape = page.Shapes.AddRectangle(x1, y1, x2, y2)
        frameShape.LineDraw = True
        frameShape.LineColor = Color.Black
        frameShape.LinePrintWidth.Items.Clear()
        frameShape.LineWidth = 0.5
        frameShape.FillDraw = False
        frameShape.Refresh()
    End Sub

    ''' <summary>
    ''' Draws the chunk frame 3 units inside the region, but keeps y1 at -384 or lower and x2 at 370
    ''' or higher, so the frame reaches at least those coordinates even with few items.
    ''' </summary>
    Private Sub SetLegendFrame(page As SdoPage, rectRegion As SdoRectRegion)
        Dim x1 As Double = rectRegion.X1 + 3
        Dim y1 As Double = Math.Min(-384, rectRegion.Y1 + 3)
        Dim x2 As Double = Math.Max(370, rectRegion.X2 - 3)
        Dim y2 As Double = rectRegion.Y2 - 3
        Dim frameShape As SdoShape = page.Shapes.AddRectangle(x1, y1, x2, y2)
        frameShape.LineDraw = True
        frameShape.LineColor = Color.Black
        frameShape.LinePrintWidth.Items.Clear()
        frameShape.LineWidth = 0.5
        frameShape.FillDraw = False
        frameShape.Refresh()
    End Sub

    ''' <summary>
    ''' The shape is created at the origin and then pinned by its left-top corner to (x, y). Nothing
    ''' or empty text becomes a single space. A colour is applied only when it is neither empty nor
    ''' black.
    ''' </summary>
    Private Function SetText(page As SdoPage, x As Double, y As Double, width As Double, height As Double, value As String, Optional color As Color = Nothing) As SdoTextShape
        Dim shape As SdoTextShape = page.Shapes.AddText(0, 0, "")
        shape.Width = width
        shape.Height = height
        shape.TextFontName = VALVIRIO.SystemDrawing.Model.GlobalModule.SpgConstants.ReportFont
        shape.Text = If(value IsNot Nothing AndAlso value.Length > 0, value, " ")
        shape.TextFontHeight = 9
        shape.PinType = SdoShapePinTypes.LeftTop
        shape.Pin = New SdoPoint(x, y)
        If Not color.IsEmpty AndAlso Not color.Equals(Color.Black) Then
            shape.TextColor = color
        End If
        shape.Refresh()
        Return shape
    End Function

    Private Function SetText(page As SdoPage, x As Double, y As Double, width As Double, height As Double, value As String, fontSize As Integer) As SdoTextShape
        Dim shape As SdoTextShape = page.Shapes.AddText(0, 0, "")
        shape.Width = width
        shape.Height = height
        shape.TextFontName = VALVIRIO.SystemDrawing.Model.GlobalModule.SpgConstants.ReportFont
        shape.Text = If(value IsNot Nothing AndAlso value.Length > 0, value, " ")
        shape.TextFontHeight = fontSize
        shape.PinType = SdoShapePinTypes.LeftTop
        shape.Pin = New SdoPoint(x, y)
        shape.Refresh()
        Return shape
    End Function

    ''' <summary>
    ''' Bold 9-point text whose size is left to the shape, so callers read shape.Height to step
    ''' down. Unlike SetText, an empty value is kept as is.
    ''' </summary>
    Private Function SetLegendText(page As SdoPage, x As Double, y As Double, value As String, Optional color As Color = Nothing) As SdoTextShape
        Dim shape As SdoTextShape = page.Shapes.AddText(0, 0, "")
        shape.TextFontName = VALVIRIO.SystemDrawing.Model.GlobalModule.SpgConstants.ReportFont
        shape.Text = value
        shape.TextFontHeight = 9
        shape.TextFontBold = True
        shape.PinType = SdoShapePinTypes.LeftTop
        shape.Pin = New SdoPoint(x, y)
        If Not color.IsEmpty AndAlso Not color.Equals(Color.Black) Then
            shape.TextColor = color
        End If
        shape.Refresh()
        Return shape
    End Function

    ''' <summary>
    ''' Fits the image into the width x height box while keeping its aspect ratio. Example: a 60 x
    ''' 20 image (ratio 3) in a 30 x 5 box gives 30 / 3 = 10 &gt; 5, so it becomes 15 x 5. A 20 x 10
    ''' image in a 5 x 5 box gives 5 / 2 = 2.5 &lt;= 5, so it becomes 5 x 2.5.
    ''' </summary>
    Private Function SetLegendImage(page As SdoPage, x As Double, y As Double, width As Double, height As Double, image As Image) As SdoShape
        Dim shape As SdoImageShape = page.Shapes.AddImage(New SdoPoint(0, 0), image)
        shape.PinType = SdoShapePinTypes.LeftTop
        shape.Pin = New SdoPoint(x, y)
        Dim imgRatio As Double = CDbl(image.Width) / CDbl(image.Height)
        If (width / imgRatio <= height) Then
            shape.Width = width
            shape.Height = width / imgRatio
        Else
            shape.Width = height * imgRatio
            shape.Height = height
        End If
        shape.Refresh()
        Return shape
    End Function

    ''' <summary>
    ''' Builds all size legend lists from localized format strings and reads Me.TubingSystem, not
    ''' ts. The three control-line entries and the first three size entries depend on the primary,
    ''' secondary and tertiary control-line states.
    ''' </summary>
    Private Sub GetSizeLegend(exSheet As ExSheet, Optional ts As TubingSystem = Nothing)

        Me._SizeLegendName.Title = Me.GetString("D0113F0000")
        Me._SizeLegendName.Details = New List(Of String)
        Me._SizeLegendName.Details.Add(Me.GetString("D0113F0001"))
        Me._SizeLegendName.Details.Add(Me.GetString("D0113F0002"))
        Me._SizeLegendName.Details.Add(Me.GetString("D0113F0003"))
        Me._SizeLegendName.Details.Add(Me.GetString("D0113F0004"))

        ' Indexed at 0, 1 and 2 below, so the array must have at least three entries.
        Dim ctlState As AgeNumber() = TubingSystem.GetControlLineState

        Me._SizeLegendLabel.Title = Me.GetString("D0113F0005")
        Me._SizeLegendLabel.Details = New List(Of String)
        Me._SizeLegendLabel.Details.Add(CtrlLineName(LineType.Pri, ctlState(0)))
        Me._SizeLegendLabel.Details.Add(CtrlLineName(LineType.Sec, ctlState(1)))
        Me._SizeLegendLabel.Details.Add(CtrlLineName(LineType.Ter, ctlState(2)))
        Me._SizeLegendLabel.Details.Add("A,B")


        Me._SizeLegendSize.Title = Me.GetString("D0113F0006")
        Me._SizeLegendSize.Details = New List(Of String)

        Dim detailsStr As String = String.Format(Me.GetString("D0113F0007"), Me.GetDecStr(1.25D, 2), Me.GetDecStr(1000D), Me.GetDecStr(2D, 1), Me.GetDecStr(2000D))
        Dim detailsStr2 As String = Me.GetString("D0002F0065") + Me.GetString("D0002F0066")

        ' Example: a primary state of AgeOne formats D0113F0009 with "1.0", "1.5" and "1000". Any
        ' other state uses the shared D0113F0007 text with "1.25", "1000", "2.0" and "2000".
        If (ctlState(0) = AgeNumber.AgeOne) Then
            Dim detailsStr3 As String = String.Format(Me.GetString("D0113F0009"), Me.GetDecStr(1.0D, 1), Me.GetDecStr(1.5D, 1), Me.GetDecStr(1000D))
            Me._SizeLegendSize.Details.Add(detailsStr3)
        Else
            Me._SizeLegendSize.Details.Add(detailsStr)
        End If
        If (ctlState(1) = AgeNumber.AgeOne) Then
            Dim detailsStr3 As String = String.Format(Me.GetString("D0113F0007"), "1.0-1.5", Me.GetDecStr(1000D), Me.GetDecStr(2D, 1), Me.GetDecStr(2000D))
            Me._SizeLegendSize.Details.Add(detailsStr3)
        Else
            Me._SizeLegendSize.Details.Add(detailsStr)
        End If
        If (ctlState(2) = AgeNumber.AgeOne) Then
            Dim detailsStr3 As String = String.Format(Me.GetString("D0113F0009"), Me.GetDecStr(1.0D, 1), Me.GetDecStr(1.5D, 1), Me.GetDecStr(1000D))
            Me._SizeLegendSize.Details.Add(detailsStr3)
        Else
            ' For a tertiary line that is not AgeOne, detailsStr is overwritten with a D0113F0009
            ' text using "1.25", "2.0" and "100".
            detailsStr = String.Format(Me.GetString("D0113F0009"), Me.GetDecStr(1.25D, 2), Me.GetDecStr(2D, 1), Me.GetDecStr(100D))
            Me._SizeLegendSize.Details.Add(detailsStr)
        End If

        Me._SizeLegendSize.Details.Add(String.Format(Me.GetString("D0113F0010"), Me.GetDecStr(0.5D, 1), Me.GetDecStr(2D, 1), Me.GetDecStr(500D)))
        Me._SizeLegendSize.Details.Add(String.Format(Me.GetString("D0113F0011"), Me.GetDecStr(400D)))
        Me._SizeLegendSize.Details.Add(String.Format(Me.GetString("D0113F0012"), Me.GetDecStr(200D)))

        ' Other lines carry no title; SetSizeLegend places them below the other columns.
        Me._SizeLegendOther.Details = New List(Of String)
        Me._SizeLegendOther.Details.Add(Me.GetString("D0113F0013"))
        Me._SizeLegendOther.Details.Add(Me.GetString("D0113F0014"))
    End Sub

    ''' <summary>
    ''' Examples: (1.25, 2) gives "1.25", (2, 1) gives "2.0", 1000 gives "1000" and 0.5 gives "0.5".
    ''' The decimal separator follows the current culture.
    ''' </summary>
    Private Function GetDecStr(value As Decimal, Optional decimalPlace As Integer = 0) As String
        Select Case decimalPlace
            Case 1
                Return value.ToString("0.0")
            Case 2
                Return value.ToString("0.00")
            Case Else
                Return value.ToString("0.#")
        End Select
    End Function

    ''' <summary>
    ''' Splits the legend into chunks that each fit between the LegendTitle and ImageEnd rows. The
    ''' symbol section always opens chunk 1. Each later section costs 1 separator row. Every item
    ''' costs 1 row, or 2 for the first item of a section within a chunk because of its title. When
    ''' the next item would exceed the partition, the chunk is stored and a fresh one starts.
    ''' </summary>
    Private Function GetLegend(exSheet As ExSheet) As Integer
        Me._Legends = New List(Of LegendItems)
        If Me.isHideLegendValue Then Return 0

        Dim legend As LegendItems = Nothing
        ' Rows available per chunk, counting both ends.
        Dim partition As Integer = exSheet.GetRow(Ckey.ImageEnd) - exSheet.GetRow(Ckey.LegendTitle) + 1
        legend.Symbol = New PMVLegends(Me.GetString("D0113F0015"))
        legend.Symbol.Add(Me.GetString("D0113F0016"), Model.My.Resources.Resources.Line_Control)
        legend.Symbol.Add(Me.GetString("D0113F0017"), Model.My.Resources.Resources.Line_Power)
        legend.Symbol.Add(Me.GetString("D0113F0018"), Model.My.Resources.Resources.Line_RemoteControl)
        legend.Symbol.Add(Me.GetString("D0113F0019"), Model.My.Resources.Resources.Line_Signal)
        legend.Symbol.Add(Me.GetString("D0113F0020"), Model.My.Resources.Resources.Line_Piping)

        Dim useText As String = _document.UnitSetting.GetUnitText(PhysicalUnitType.Density, True)
        ' The density line has no image, so SetSymbolLegend writes its name only.
        legend.Symbol.Add(String.Format(Me.GetString("D0113F0021"), useText), Nothing)

        ' Six symbol items plus a title give a starting count of 7.
        Dim rowCnt As Integer = (legend.Symbol.Items.Count + 1)

        Dim branchesTitle As String = Me.GetString("D0111F0017")
        Dim branches As BLegends = GetBranchesLegend(Me.TubingSystem, branchesTitle, True)
        If (branches.Items.Count > 0) Then
            rowCnt += 1
            For Each branchesCntPair As KeyValuePair(Of String, BLegendItems) In branches.Items
                ' Example with partition 20: the count starts at 7, the branch separator makes 8,
                ' and the first item makes 10. Items 2 to 11 reach 20, item 12 would make 21, so
                ' chunk 1 closes. Item 12 opens chunk 2 at 2 rows, with its own section title.
                Dim spaceRow As Integer = If(legend.Branches.Title Is Nothing, 2, 1)
                If (rowCnt + spaceRow) > partition Then
                    Me._Legends.Add(legend)
                    legend = Nothing
                    rowCnt = 0
                    spaceRow = 2
                End If
                If legend.Branches.Title Is Nothing Then
                    legend.Branches = New BLegends(branches.Title, branches.IsHasName)
                End If
                legend.Branches.Items.Add(branchesCntPair.Key, branchesCntPair.Value)
                rowCnt += spaceRow
            Next
        End If

        Dim headerTitle As String = Me.GetString("D0111F0018")
        Dim headerJoints As BLegends = GetHeaderJointsLegend(Me.TubingSystem, headerTitle, False)
        If (headerJoints.Items.Count > 0) Then
            rowCnt += 1
            For Each headerCntPair As KeyValuePair(Of String, BLegendItems) In headerJoints.Items
                Dim spaceRow As Integer = If(legend.HeaderJoints.Title Is Nothing, 2, 1)
                If (rowCnt + spaceRow) > partition Then
                    Me._Legends.Add(legend)
                    legend = Nothing
                    rowCnt = 0
                    spaceRow = 2
                End If
                If legend.HeaderJoints.Title Is Nothing Then
                    legend.HeaderJoints = New BLegends(headerJoints.Title, headerJoints.IsHasName)
                End If
                legend.HeaderJoints.Items.Add(headerCntPair.Key, headerCntPair.Value)
                rowCnt += spaceRow
            Next
        End If

        Dim flowSelectorTitle As String = Me.GetString("D0111F0019")
        Dim flowSelector As BLegends = GetFlowSelectorLegend(Me.TubingSystem, flowSelectorTitle, False)
        If (flowSelector.Items.Count > 0) Then
            rowCnt += 1
            For Each flowSelectorCntPair As KeyValuePair(Of String, BLegendItems) In flowSelector.Items
                Dim spaceRow As Integer = If(legend.FlowSelector.Title Is Nothing, 2, 1)
                If (rowCnt + spaceRow) > partition Then
                    Me._Legends.Add(legend)
                    legend = Nothing
                    rowCnt = 0
                    spaceRow = 2
                End If
                If legend.FlowSelector.Title Is Nothing Then
                    legend.FlowSelector = New BLegends(flowSelector.Title, flowSelector.IsHasName)
                End If
                legend.FlowSelector.Items.Add(flowSelectorCntPair.Key, flowSelectorCntPair.Value)
                rowCnt += spaceRow
            Next
        End If

        Dim pmvTitle As String = Me.GetString("D0111F0020")
        Dim pmvLegends As PMVLegends = GetPMVLegend(Me._document, Me.TubingSystem, pmvTitle)
        If (pmvLegends.Items.Count > 0) Then
            rowCnt += 1
            For Each pmvItem As KeyValuePair(Of String, PMVLegendItems) In pmvLegends.Items
                Dim spaceRow As Integer = If(legend.PMV.Title Is Nothing, 2, 1)
                If (rowCnt + spaceRow) > partition Then
                    Me._Legends.Add(legend)
                    legend = Nothing
                    rowCnt = 0
                    spaceRow = 2
                End If
                If legend.PMV.Title Is Nothing Then
                    legend.PMV = New PMVLegends(pmvLegends.Title)
                End If
                legend.PMV.Items.Add(pmvItem.Key, pmvItem.Value)
                rowCnt += spaceRow
            Next
        End If
        ' The last chunk is always stored, so the result is at least 1 whenever legends are shown,
        ' and 0 only when they are hidden.
        Me._Legends.Add(legend)
        Return Me._Legends.Count
    End Function

End Class
