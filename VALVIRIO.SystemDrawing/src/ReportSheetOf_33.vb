' Two report sheets draw a tubing system's diagram onto a workbook sheet, one block per exported
' page. The first exports wiring only; the second exports piping and wiring. GetPageCnt runs a
' count-only export and caches the result in _sdoPageCount, which UpdateSheet then uses to copy
' template rows and to loop over pages. For each page, GetImage stores the index in
' _drawSdoPageIndex and calls GetPage, which forces layer visibility, exports, imports the chosen
' page and restores the layers in a Finally block. SetOverlapDraw reads the same index and count
' to print a page label.
Imports C1.Win.C1FlexGrid
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.Link
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model

''' <summary>
''' Wiring-only sheet: ViewPiping stays False in both export passes, and IsShowMcaMocp is passed
''' through to the tubing system.
''' </summary>
Public Class ReportSheetOf_33
    Inherits ReportSheet

    Public Property IsShowElectricalIsolators As Boolean
    Public Property IsHideLegend As Boolean
    Public Property IsHideModelList As Boolean
    Public Property IsFlexAirMultiDetails As Boolean
    Public Property IsShowMcaMocp As Boolean

    Public Sub New(document As VALVIRIO.SystemDrawing.Model.Document, ts As TubingSystem, pageNumber As PageNumber)
        MyBase.New(document, pageNumber)

        ' The single tubing system is kept in _tsList, and GetImage later draws from its first
        ' entry.
        _tsList.Add(ts)
        _isDraw = True
        Orientation = OrientationMode.Landscape
        BaseSheetName = GetSheetName(33)
        Dim title As String = GetString("D0053F0054")

        ' Only the texts "Ventilators" and "ERV" get a prefix before the base title; any other
        ' text keeps the base title unchanged.
        Select Case Me.TubingSystem.Text
            Case "Ventilators"
                title = GetString("D0001F0505") & " " & title
            Case "ERV"
                title = GetString("D0001F0494") & " " & title
            Case Else
        End Select

        GetTitleName(33, title)
        InsertAfterSheetName = GetSheetName(32)
        IndexName = Me.TubingSystem.SystemName.Trim()
        SubIndexName = Me.TubingSystem.SystemName.Trim() + " " + GetString("D0053F0054").Trim()
        ' Names are built from the trimmed system name, so " S1 " becomes "S1_" followed by the
        ' trimmed base title.
        _sheetName = Me.TubingSystem.SystemName.Trim() & "_" & GetString("D0053F0054").Trim()
    End Sub

    ''' <summary>
    ''' A page spans 42 rows, and the first 5 are header rows. The 37-row difference is the step
    ''' used when copying rows and when moving OffsetRow between pages.
    ''' </summary>
    Private Const _PageRowCnt As Integer = 42
    Private Const _HeadRowCnt As Integer = 5

    ''' <summary>
    ''' Keys passed to SetValue and SetImage to address template cells; the image is placed between
    ''' ImageStart and ImageEnd.
    ''' </summary>
    Private Enum Ckey
        Title = 1000
        System = 1001
        ImageStart = 1002
        ImageEnd = 1003
        Floor = 1101
        Elevation = 1102
        Title10001 = 10001
    End Enum

    Public Overrides Function UpdateSheet(exSheet As ExSheet) As Boolean
        ' Mode must be Output before updatePage runs, because setOutOfSpec returns without
        ' stamping in any other mode.
        Mode = Modes.Output
        ' When checkTS fails, the sheet is left untouched and False is returned.
        If checkTS(TubingSystem, True) = False Then Return False

        Dim addStep As Integer = 37
        Dim startRow As Integer = _PageRowCnt
        exSheet.SetValue(Ckey.Title, 0, 0, TitleName)
        If RootConstants.IsSimpleMode AndAlso ProcessingMode = OutputMode.Excel Then exSheet.SetValue(Ckey.Title10001, GetString("D0059F0022")) '並列分離のシートの場合、電気関係作図 Off の旨記載追加
        ' One CopyRow call is made per page after the first, with startRow moving by 37 from 42.
        ' For 3 pages the calls use startRow 42 and then 79. _sdoPageCount is filled by
        ' GetPageCnt.
        If _sdoPageCount > 1 Then
            For j As Integer = 1 To (_sdoPageCount - 1)
                CopyRow(exSheet, _HeadRowCnt, addStep, startRow)
                startRow = startRow + addStep
            Next
        End If

        InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)

        _floorList.Clear()

        updatePage(exSheet)
        Return True
    End Function

    ''' <summary>
    ''' When checkTS fails, PrePageCnt is set to -1 and 0 is returned. Otherwise, while
    ''' _sdoPageCount is negative, a count-only export is run and its result is cached. The cached
    ''' count is at least 1 even when the export yields no pages, and later calls reuse it.
    ''' </summary>
    Public Overloads Overrides Function GetPageCnt(exSheet As Belnedex.ExBook.EC.ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer
        If checkTS(TubingSystem, True) = False Then
            PrePageCnt = -1
            Return 0
        End If
        If _sdoPageCount < 0 Then
            Dim export As New CadDataExportPage(TubingSystem, SpgConstants.ReportFont)
            export.ViewPiping = False
            export.ViewWiring = True
            ' These flags are set before SetupDiagramParam and before Pages is read. GetPage later
            ' overwrites them from the public properties before drawing.
            TubingSystem.HideCADLegend = True
            TubingSystem.HideCADModelList = True
            TubingSystem.ShowMcaMocp = IsShowMcaMocp
            TubingSystem.FlexAirMultiDetails = False
            export.HideOuterFrameFlag = True
            export.SetupDiagramParam(CadDataExportPage.DiagramTypes.Report)
            export.PageCountOnly = True
            Dim pages As List(Of SdoPage) = export.Pages
            PrePageCnt = Math.Max(pages.Count, 1)
            _sdoPageCount = PrePageCnt
        Else
            PrePageCnt = _sdoPageCount
        End If
        Return PrePageCnt
    End Function

    ''' <summary>
    ''' Fills one block per exported page at OffsetRow. In PDF mode the system name and image are
    ''' skipped, but the out-of-spec stamp and the page label are still written. After every page
    ''' but the last, OffsetRow advances by AddNewPage's return value plus 37.
    ''' </summary>
    Private Sub updatePage(exSheet As ExSheet)
        For i As Integer = 0 To _sdoPageCount - 1
            ' システム名
            If ProcessingMode <> OutputMode.PDF Then
                exSheet.SetValue(Ckey.System, OffsetRow, 0, TubingSystem.SystemName)
                Dim image As Bitmap = GetImage(i)
                SetImage(exSheet, Ckey.ImageStart, Ckey.ImageEnd, OffsetRow, image, False, 0, 0, 0, 0)
                ' The bitmap from GetImage is disposed here once SetImage has used it.
                image.Dispose()
            End If
            setOutOfSpec(exSheet)
            ' The label is formatted with the one-based page number and the total, e.g. 2 and 3 on
            ' the second of three pages. It is written one row below OffsetRow.
            Dim title As String = String.Format(GetString("D0059F0021"), i + 1, _sdoPageCount)
            exSheet.SetValue(Ckey.ImageEnd, OffsetRow + 1, -1, title)
            If (i + 1) < _sdoPageCount Then
                OffsetRow += AddNewPage(exSheet, (exSheet.PageRows + OffsetRow), False)
                OffsetRow += 37
            End If
        Next
    End Sub

    ''' <summary>
    ''' Stamps the out-of-spec image 5 rows below the current page offset, but only in Output mode
    ''' and only when the error check reports a report error.
    ''' </summary>
    Private Sub setOutOfSpec(exSheet As ExSheet)
        If Not Mode = Modes.Output Then Return
        If TubingSystem.ErrorCheckClass.IsReportError = True Then
            SetOutOfSpecImage(exSheet, 5 + OffsetRow, 4, 610, -1)
        End If
    End Sub

    ''' <summary>
    ''' _drawSdoPageIndex must be set before GetPage, which reads it to pick the exported page to
    ''' import; SetOverlapDraw also reads it. The temporary page is disposed after it is rendered
    ''' within the bounds of its shapes.
    ''' </summary>
    Private Function GetImage(ByVal pageIndex As Integer) As Bitmap
        _drawSdoPageIndex = pageIndex
        Dim sdoPage As SdoPage = GetPage(_tsList.First(), Nothing)
        Dim imageData As Bitmap = GetPageImage(sdoPage, GetShapesRect(sdoPage.Shapes, Nothing, 0))
        sdoPage.Dispose()
        Return imageData
    End Function

    ''' <summary>
    ''' Builds a fresh page on the tubing system's root and fills it with one exported page. The
    ''' live page's layer visibility is recorded and every layer is hidden, so only layers 4 and 270
    ''' show during the export. The Finally block restores each saved state even if the export
    ''' throws.
    ''' </summary>
    Public Overrides Function GetPage(ts As TubingSystem, floor As Floor) As SdoPage
        Dim page As New SdoPage(ts.SdoPage.Root)

        Dim sdoPage As SdoPage = ts.SdoPage
        Dim layerStates As New Dictionary(Of Integer, Boolean)
        For Each layer As SdoLayer In sdoPage.Layers

            layerStates.Add(layer.Key, layer.Visible)
            layer.Visible = False
        Next

        Try
            ts.Drawing.RefreshInformationLayer(True, False) '表示されている室用途をカウントしたレイヤーを入力
            sdoPage.Layers(4).Visible = True

            Dim selectedLayer As List(Of SdoLayer) = sdoPage.Layers.SelectedItems

            For Each layer As SdoLayer In selectedLayer.Where(Function(selected) selected.Key <> 270)

                layer.Visible = False
            Next
            sdoPage.Layers(270).Visible = True

            Dim export As New CadDataExportPage(ts, SpgConstants.ReportFont)
            export.ViewPiping = False
            export.ViewWiring = True
            ' Only layer visibility and the information layer are restored afterwards, so these
            ' flags stay as set here.
            ts.HideCADLegend = IsHideLegend '凡例（図面中）
            ts.HideCADModelList = IsHideModelList '機器リスト（図面中）
            ts.ShowMcaMocp = IsShowMcaMocp
            ts.FlexAirMultiDetails = IsFlexAirMultiDetails

            export.HideOuterFrameFlag = True
            export.SetupDiagramParam(CadDataExportPage.DiagramTypes.Report)

            ' An index at or past the exported page count leaves the returned page empty instead
            ' of failing.
            If (_drawSdoPageIndex < export.Pages.Count) Then
                page.Import(export.Pages(_drawSdoPageIndex)) ' ループ対象
            End If
        Finally
            For Each item In layerStates
                sdoPage.Layers(item.Key).Visible = item.Value
            Next
            ts.Drawing.RefreshInformationLayer(False, False)
        End Try

        Return page
    End Function

    ''' <summary>
    ''' Draws the same page label as updatePage in a 7-point report font. The label is right-aligned
    ''' to drawingArea's right edge, with its top at the bottom minus the text height plus 5. It
    ''' shows whichever page index GetImage last stored.
    ''' </summary>
    Public Overrides Sub SetOverlapDraw(e As Drawing.Printing.PrintPageEventArgs, printSpace As RectangleF, drawingArea As RectangleF)
        Dim pnOutline As Pen = Pens.Black.Clone() 'アウトライン線の色を決める
        Dim fontBold As New Font(SpgConstants.ReportFont, 7) '新しいFontを作る
        Dim title As String = String.Format(GetString("D0059F0021"), _drawSdoPageIndex + 1, _sdoPageCount)
        Dim s As SizeF = e.Graphics.MeasureString(title, fontBold)
        Dim catchArea As New RectangleF(drawingArea.Right - s.Width, drawingArea.Bottom - s.Height + 5, printSpace.Width, s.Height)
        e.Graphics.DrawString(title, fontBold, Brushes.Black, catchArea)
        fontBold.Dispose()
        pnOutline.Dispose()
    End Sub
End Class

''' <summary>
''' Piping-and-wiring variant of the sheet above: ViewPiping is True in both exports, and
''' ShowMcaMocp is always False because this class has no property for it.
''' </summary>
Public Class ReportSheetOf_34
    Inherits ReportSheet

    Public Property IsShowElectricalIsolators As Boolean
    Public Property IsHideLegend As Boolean
    Public Property IsHideModelList As Boolean
    Public Property IsFlexAirMultiDetails As Boolean

    Public Sub New(ByVal document As VALVIRIO.SystemDrawing.Model.Document, ts As TubingSystem, pageNumber As PageNumber)
        MyBase.New(document, pageNumber)

        _tsList.Add(ts)
        _isDraw = True
        Orientation = OrientationMode.Landscape
        BaseSheetName = GetSheetName(34)

        Dim title As String = GetString("D0053F0055")
        Select Case Me.TubingSystem.Text
            Case "Ventilators"
                title = GetString("D0001F0505") & " " & title
            Case "ERV"
                title = GetString("D0001F0494") & " " & title
            Case Else
        End Select
        GetTitleName(34, title)
        ' This sheet is also inserted after sheet 32, the same anchor the wiring-only sheet uses.
        InsertAfterSheetName = GetSheetName(32)
        IndexName = Me.TubingSystem.SystemName.Trim()
        SubIndexName = Me.TubingSystem.SystemName.Trim() + " " + GetString("D0053F0055").Trim()
        _sheetName = Me.TubingSystem.SystemName.Trim() & "_" & GetString("D0053F0055").Trim()
    End Sub

    Private Const _PageRowCnt As Integer = 42
    Private Const _HeadRowCnt As Integer = 5

    Private Enum Ckey
        Title = 1000
        System = 1001
        ImageStart = 1002
        ImageEnd = 1003
        Floor = 1101
        Elevation = 1102
        Title10001 = 10001
    End Enum

    Public Overrides Function UpdateSheet(exSheet As ExSheet) As Boolean
        Mode = Modes.Output
        If checkTS(TubingSystem, True) = False Then Return False

        Dim addStep As Integer = 37
        Dim startRow As Integer = _PageRowCnt
        exSheet.SetValue(Ckey.Title, 0, 0, TitleName) '結線図のシートの場合、電気関係作図 On の旨記載追加
        If RootConstants.IsSimpleMode AndAlso ProcessingMode = OutputMode.Excel Then exSheet.SetValue(Ckey.Title10001, GetString("D0059F0022")) '並列分離のシートの場合、電気関係作図 Off の旨記載追加
        ' As in the wiring-only sheet, one CopyRow call is made per extra page, at startRow 42,
        ' 79, 116 and so on.
        If _sdoPageCount > 1 Then
            For j As Integer = 1 To (_sdoPageCount - 1)
                CopyRow(exSheet, _HeadRowCnt, addStep, startRow)
                startRow = startRow + addStep
            Next
        End If

        InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)
        _floorList.Clear()

        updatePage(exSheet)
        Return True
    End Function

    ''' <summary>
    ''' Uses the same caching as the wiring-only sheet, but the count-only export here includes
    ''' piping, so the cached count is of piping-and-wiring pages.
    ''' </summary>
    Public Overloads Overrides Function GetPageCnt(exSheet As Belnedex.ExBook.EC.ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer
        If checkTS(TubingSystem, True) = False Then
            PrePageCnt = -1
            Return 0
        End If
        If _sdoPageCount < 0 Then
            Dim export As New CadDataExportPage(TubingSystem, SpgConstants.ReportFont)
            export.ViewPiping = True
            export.ViewWiring = True
            TubingSystem.HideCADLegend = True
            TubingSystem.HideCADModelList = True
            TubingSystem.ShowMcaMocp = False
            TubingSystem.FlexAirMultiDetails = False

            export.HideOuterFrameFlag = True
            export.SetupDiagramParam(CadDataExportPage.DiagramTypes.Report)
            export.PageCountOnly = True
            Dim pages As List(Of SdoPage) = export.Pages
            PrePageCnt = Math.Max(pages.Count, 1)
            _sdoPageCount = PrePageCnt
        Else
            PrePageCnt = _sdoPageCount
        End If
        Return PrePageCnt
    End Function

    ''' <summary>
    ''' Same per-page flow as above. OffsetRow keeps growing across pages, so each out-of-spec stamp
    ''' and label lands in that page's block.
    ''' </summary>
    Private Sub updatePage(exSheet As ExSheet)
        For i As Integer = 0 To _sdoPageCount - 1
            ' システム名
            If ProcessingMode <> OutputMode.PDF Then
                exSheet.SetValue(Ckey.System, OffsetRow, 0, TubingSystem.SystemName)
                Dim image As Bitmap = GetImage(i)
                SetImage(exSheet, Ckey.ImageStart, Ckey.ImageEnd, OffsetRow, image, False, 0, 0, 0, 0)
                image.Dispose()
            End If
            setOutOfSpec(exSheet)
            Dim title As String = String.Format(GetString("D0059F0021"), i + 1, _sdoPageCount)
            exSheet.SetValue(Ckey.ImageEnd, OffsetRow + 1, -1, title)

            If (i + 1) < _sdoPageCount Then
                OffsetRow += AddNewPage(exSheet, (exSheet.PageRows + OffsetRow), False)
                OffsetRow += 37
            End If
        Next
    End Sub

    Private Sub setOutOfSpec(exSheet As ExSheet)
        If Not Mode = Modes.Output Then Return
        If TubingSystem.ErrorCheckClass.IsReportError = True Then
            SetOutOfSpecImage(exSheet, 5 + OffsetRow, 4, 610, -1)
        End If
    End Sub

    ''' <summary>
    ''' Sets the page index that GetPage and SetOverlapDraw read, then renders and disposes the
    ''' temporary page.
    ''' </summary>
    Private Function GetImage(ByVal pageIndex As Integer) As Bitmap
        _drawSdoPageIndex = pageIndex
        Dim sdoPage As SdoPage = GetPage(_tsList.First(), Nothing)
        Dim imageData As Bitmap = GetPageImage(sdoPage, GetShapesRect(sdoPage.Shapes, Nothing, 0))
        sdoPage.Dispose()
        Return imageData
    End Function

    ''' <summary>
    ''' Same layer save, hide and restore as above, but the export also shows piping and turns
    ''' ShowMcaMocp off whatever the caller wants.
    ''' </summary>
    Public Overrides Function GetPage(ts As TubingSystem, floor As Floor) As SdoPage
        Dim page As New SdoPage(ts.SdoPage.Root)

        Dim sdoPage As SdoPage = ts.SdoPage
        Dim layerStates As New Dictionary(Of Integer, Boolean)
        For Each layer As SdoLayer In sdoPage.Layers
            layerStates.Add(layer.Key, layer.Visible)
            layer.Visible = False
        Next

        Try
            ts.Drawing.RefreshInformationLayer(True, False) '表示されている室用途をカウントしたレイヤーを入力
            sdoPage.Layers(4).Visible = True

            Dim selectedLayer As List(Of SdoLayer) = sdoPage.Layers.SelectedItems

            For Each layer As SdoLayer In selectedLayer.Where(Function(selected) selected.Key <> 270)
                layer.Visible = False
            Next
            sdoPage.Layers(270).Visible = True

            Dim export As New CadDataExportPage(ts, SpgConstants.ReportFont)
            export.ViewPiping = True
            export.ViewWiring = True
            ts.HideCADLegend = IsHideLegend '凡例（図面中）
            ts.HideCADModelList = IsHideModelList '機器リスト（図面中）
            ts.ShowMcaMocp = False
            ts.FlexAirMultiDetails = IsFlexAirMultiDetails

            export.HideOuterFrameFlag = True
            export.SetupDiagramParam(CadDataExportPage.DiagramTypes.Report)

            ' An out-of-range index leaves the returned page empty.
            If (_drawSdoPageIndex < export.Pages.Count) Then
                page.Import(export.Pages(_drawSdoPageIndex)) ' ループ対象
            End If
        Finally
            For Each Item In layerStates
                sdoPage.Layers(Item.Key).Visible = Item.Value
            Next
            ts.Drawing.RefreshInformationLayer(False, False)
        End Try

        Return page
    End Function

    ''' <summary>
    ''' Prints the page label for the index GetImage last stored, placed at the bottom-right of
    ''' drawingArea.
    ''' </summary>
    Public Overrides Sub SetOverlapDraw(e As Drawing.Printing.PrintPageEventArgs, printSpace As RectangleF, drawingArea As RectangleF)
        Dim pnOutline As Pen = Pens.Black.Clone() 'アウトライン線の色を決める
        Dim fontBold As New Font(SpgConstants.ReportFont, 7) '新しいFontを作る
        Dim title As String = String.Format(GetString("D0059F0021"), _drawSdoPageIndex + 1, _sdoPageCount)
        Dim s As SizeF = e.Graphics.MeasureString(title, fontBold)
        Dim catchArea As New RectangleF(drawingArea.Right - s.Width, drawingArea.Bottom - s.Height + 5, printSpace.Width, s.Height)
        e.Graphics.DrawString(title, fontBold, Brushes.Black, catchArea)
        fontBold.Dispose()
        pnOutline.Dispose()
    End Sub
End Class
