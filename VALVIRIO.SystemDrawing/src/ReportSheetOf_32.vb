' Puts a tubing system's piping diagram into a landscape report sheet, one sheet page per drawing
' page. GetPageCnt runs a count-only CAD export once and caches the result in _sdoPageCount.
' UpdateSheet then uses that count to copy the template rows for extra pages and to drive
' updatePage. For each page, GetImage stores the page index in _drawSdoPageIndex, and GetPage
' reads it to import that page from a fresh CadDataExportPage while temporarily hiding the
' system's own layers. SetOverlapDraw also reads _drawSdoPageIndex and _sdoPageCount to print the
' page number.
Imports VALVIRIO.SystemDrawing.Model

Public Class ReportSheetOf_32
    Inherits ReportSheet

#Region "Definition"

    ''' <summary>
    ''' Cell keys in the template sheet. ImageStart and ImageEnd bound the diagram image, and
    ''' ImageEnd also anchors the page number text.
    ''' </summary>
    Private Enum Ckey As Integer
        Title = 1000
        System = 1001
        ImageStart = 1002
        ImageEnd = 1003
        Floor = 1101
        Elevation = 1102
        Title10001 = 10001
    End Enum

    ''' <summary>Page row count</summary>
    Private Const _PageRowCnt As Integer = 42

    ''' <summary>Head row count</summary>
    Private Const _HeadRowCnt As Integer = 5

#End Region

#Region "Properties"

    Private isShowElectricalIsolatorsValue As Boolean
    Public Property IsShowElectricalIsolators As Boolean
        Get
            Return Me.isShowElectricalIsolatorsValue
        End Get
        Set(value As Boolean)
            Me.isShowElectricalIsolatorsValue = value
        End Set
    End Property

    Private isHideLegendValue As Boolean
    ''' <summary>
    ''' IsHideLegend, IsHideModelList and IsFlexAirMultiDetails are copied onto the tubing system
    ''' each time GetPage builds a page. The count-only export in GetPageCnt ignores them.
    ''' </summary>
    Public Property IsHideLegend As Boolean
        Get
            Return Me.isHideLegendValue
        End Get
        Set(value As Boolean)
            Me.isHideLegendValue = value
        End Set
    End Property

    Private isHideModelListValue As Boolean
    Public Property IsHideModelList As Boolean
        Get
            Return Me.isHideModelListValue
        End Get
        Set(value As Boolean)
            Me.isHideModelListValue = value
        End Set
    End Property

    Private isFlexAirMultiDetailsValue As Boolean
    Public Property IsFlexAirMultiDetails As Boolean
        Get
            Return Me.isFlexAirMultiDetailsValue
        End Get
        Set(value As Boolean)
            Me.isFlexAirMultiDetailsValue = value
        End Set
    End Property
#End Region

#Region "Constructor/Destructor"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="document">Document object</param>
    ''' <param name="ts">Tubing system object</param>
    ''' <param name="pageNumber">Page number object</param>
    Public Sub New(document As Document, ts As TubingSystem, pageNumber As Belnedex.ExBook.EC.PageNumber)
        MyBase.New(document, pageNumber)
        _tsList.Add(ts)
        Me._isDraw = True
        Me.Orientation = OrientationMode.Landscape
        Me.BaseSheetName = Me.GetSheetName(32)
        ' The continuation suffix gets a prefix only for systems whose Text is exactly
        ' "Ventilators" or "ERV". Any other Text keeps the plain suffix.
        Dim continueString As String = GetString("D0053F0053") 'CONTINUED

        Select Case TubingSystem.Text
            Case "Ventilators"
                continueString = GetString("D0001F0505") & " " & continueString 'ERV & VENTILATOR
            Case "ERV"
                continueString = GetString("D0001F0494") & " " & continueString 'ERV
        End Select
        Me.GetTitleName(32, continueString)
        ' The new sheet is based on template 32 and is inserted directly after the sheet of that
        ' name.
        Me.InsertAfterSheetName = Me.GetSheetName(32)

        ' The index entries and the sheet name start with the trimmed system name. The sub-index
        ' joins the localized suffix with a space, and the sheet name joins it with an underscore.
        Me.IndexName = Me.TubingSystem.SystemName.Trim
        Me.SubIndexName = Me.TubingSystem.SystemName.Trim & " " & Me.GetString("D0053F0053").Trim
        '''Sheet name
        Me._sheetName = Me.TubingSystem.SystemName.Trim & "_" & Me.GetString("D0053F0053").Trim

    End Sub
#End Region

#Region "Public Function/Sub"

    ''' <summary>
    ''' Update the sheet.
    ''' </summary>
    ''' <param name="exSheet">Target ExSheet</param>
    ''' <returns>Function result code</returns>
    Public Overrides Function UpdateSheet(exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean

        Me.Mode = Modes.Output
        If Me.checkTS(Me.TubingSystem, True) = False Then
            Return False
        End If

        Dim sdoPageHeight As Integer = 37
        Dim offsetRowForNextPage As Integer = _PageRowCnt


        exSheet.SetValue(Ckey.Title, 0, 0, Me.TitleName)
        If (RootConstants.IsSimpleMode AndAlso Me.ProcessingMode = OutputMode.Excel) Then
            exSheet.SetValue(Ckey.Title10001, Me.GetString("D0059F0022"))
        End If

        ' Each extra drawing page gets a copy of the 37-row print area that starts at row offset
        ' 5, placed one page further down. The first copy lands at 42 and each later one 37 rows
        ' further, so three drawing pages give copies at 42 and 79.
        If _sdoPageCount > 1 Then
            For i As Integer = 1 To _sdoPageCount - 1

                'Copy the print area of the next page.
                Me.CopyRow(exSheet, 5, sdoPageHeight, offsetRowForNextPage)
                offsetRowForNextPage += sdoPageHeight
            Next
        End If

        'Initialize sheet.
        Me.InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)

        Me._floorList.Clear()

        Me.updatePage(exSheet)

        Return True

    End Function

    ''' <summary>
    ''' Get the page count.
    ''' </summary>
    ''' <param name="exSheet">Target ExSheet</param>
    ''' <param name="isReacquire">Reacquisition flag</param>
    ''' <returns>Page count</returns>
    Public Overrides Function GetPageCnt(exSheet As Belnedex.ExBook.EC.ExSheet, Optional isReacquire As Boolean = False) As Integer

        If Me.checkTS(Me.TubingSystem, True) = False Then
            Me.PrePageCnt = -1
            Return 0
        End If

        ' A negative _sdoPageCount is treated as not yet computed. Once it is set, later calls
        ' reuse it without exporting again, so it reflects the system as it was at the first call.
        If Me._sdoPageCount < 0 Then

            Dim CadDataExportPgae As New CadDataExportPage(TubingSystem, SpgConstants.ReportFont)
            CadDataExportPgae.ViewPiping = True
            CadDataExportPgae.ViewWiring = False

            ' The count-only export forces the legend and model list hidden and multi details off,
            ' whatever this sheet's properties say. GetPage sets them again from the properties
            ' before building each page.
            Me.TubingSystem.HideCADLegend = True
            Me.TubingSystem.HideCADModelList = True
            Me.TubingSystem.ShowMcaMocp = False
            Me.TubingSystem.FlexAirMultiDetails = False

            CadDataExportPgae.HideOuterFrameFlag = True
            CadDataExportPgae.SetupDiagramParam(VALVIRIO.SystemDrawing.Model.CadDataExportPage.DiagramTypes.Report)

            'Get page count.
            CadDataExportPgae.PageCountOnly = True
            Dim sdoPageList As List(Of Belnedex.DrawingObjects.SdoPage) = CadDataExportPgae.Pages
            ' At least one page is reported even if the export yields none, so a zero-page export
            ' still gives 1 and UpdateSheet always writes a page number.
            Me.PrePageCnt = Math.Max(sdoPageList.Count, 1)

            Me._sdoPageCount = Me.PrePageCnt

        Else

            '** The page count has already been calculated, so reuse it

            Me.PrePageCnt = Me._sdoPageCount

        End If

        Return Me.PrePageCnt
    End Function

    ''' <summary>
    ''' Update the each page in a sheet.
    ''' </summary>
    ''' <param name="exSheet">Target ExSheet</param>
    Private Sub updatePage(exSheet As Belnedex.ExBook.EC.ExSheet)

        ' After each page except the last, OffsetRow advances by the rows AddNewPage adds plus 37.
        ' The system name, image, out-of-spec note and page number of each page are therefore
        ' written relative to that page's start.
        For pageIndex As Integer = 0 To _sdoPageCount - 1

            ' In PDF mode no system name or image is written to the cells. Only the out-of-spec
            ' note and the page number are written.
            If Me.ProcessingMode <> OutputMode.PDF Then
                'Write system name
                exSheet.SetValue(Ckey.System, Me.OffsetRow, 0, Me.TubingSystem.SystemName)

                Dim pageImage As Bitmap = Me.GetImage(pageIndex)

                Dim floorNo = 0
                ' Output image
                Me.SetImage(exSheet, Ckey.ImageStart, Ckey.ImageEnd, Me.OffsetRow, pageImage, False, 0, 0, 0, floorNo)

                ' This method owns the bitmap and disposes it once it has been placed in the
                ' sheet.
                pageImage.Dispose()
            End If

            'Write OutofSpec Comment
            Me.setOutOfSpec(exSheet)

            'Write page number
            '----------------------------------------
            'P{0} of {1}　例） P1 of 2
            '----------------------------------------
            Dim pNo As String = String.Format(Me.GetString("D0059F0021"), pageIndex + 1, _sdoPageCount)
            exSheet.SetValue(Ckey.ImageEnd, Me.OffsetRow + 1, -1, pNo)

            If pageIndex + 1 < _sdoPageCount Then
                'Not the last page
                Me.OffsetRow += Me.AddNewPage(exSheet, exSheet.PageRows + Me.OffsetRow, False)
                Me.OffsetRow += 37
            End If

        Next

    End Sub

    ''' <summary>
    ''' Set OutofSpec Comment
    ''' </summary>
    ''' <param name="exSheet">Target ExSheet</param>
    Private Sub setOutOfSpec(exSheet As Belnedex.ExBook.EC.ExSheet)

        'Write OutofSpec Comment
        If Me.Mode = Modes.Output AndAlso Me.TubingSystem.ErrorCheckClass.IsReportError = True Then

            ' The out-of-spec image is placed five rows below the current page's start. It is
            ' written only in output mode and only when the system reports an error.
            Me.SetOutOfSpecImage(exSheet, 5 + Me.OffsetRow, 4, 610, -1)

        End If

    End Sub

    ''' <summary>
    ''' Get image object specified page.
    ''' </summary>
    ''' <param name="pageIndex">Page index</param>
    ''' <returns>Image object</returns>
    Private Function GetImage(pageIndex As Integer) As Bitmap

        ' GetPage has no index parameter, so the index is passed through this field. The same
        ' field tells SetOverlapDraw which page number to draw.
        Me._drawSdoPageIndex = pageIndex

        Dim sdoPage As Belnedex.DrawingObjects.SdoPage = Me.GetPage(Me._tsList.First, Nothing)

        Dim image As Bitmap = Me.GetPageImage(sdoPage, Me.GetShapesRect(sdoPage.Shapes, Nothing, 0))

        ' The page is disposed once it has been rendered. Only the bitmap outlives this call, and
        ' the caller must dispose it.
        sdoPage.Dispose()

        Return image

    End Function

    ''' <summary>
    ''' Get the contents of the page(Override).
    ''' </summary>
    ''' <param name="ts">Tubing system object</param>
    ''' <param name="floor">Floor object</param>
    ''' <returns>SDO page object</returns>
    ''' <remarks>
    ''' Override: adjust the legend shape
    ''' </remarks>
    Public Overrides Function GetPage(ts As TubingSystem, floor As Floor) As Belnedex.DrawingObjects.SdoPage

        '========================================
        'Get page(for A4 Landscape)
        '========================================
        Dim sdoPage As New Belnedex.DrawingObjects.SdoPage(ts.SdoPage.Root)
        ' The visibility of every layer is recorded by key and then all layers are hidden, so only
        ' the layers made visible below take part in the export. The Finally restores each layer
        ' and refreshes the information layer back, leaving the system's page as it was even if
        ' the export throws.
        Dim currentSdoPage = ts.SdoPage
        'Set All layer invisible
        Dim layerStateDict As New Dictionary(Of Integer, Boolean)
        For Each sdoLayer In currentSdoPage.Layers
            layerStateDict.Add(sdoLayer.Key, sdoLayer.Visible)
            sdoLayer.Visible = False
        Next

        Try
            '========================================
            ts.Drawing.RefreshInformationLayer(True, False)
            currentSdoPage.Layers(4).Visible = True
            currentSdoPage.Layers(270).Visible = True

            Dim caddataExport = New CadDataExportPage(ts, SpgConstants.ReportFont)
            caddataExport.ViewPiping = True
            caddataExport.ViewWiring = False
            ts.HideCADLegend = Me.IsHideLegend
            ts.HideCADModelList = Me.IsHideModelList
            ts.ShowMcaMocp = False
            ts.FlexAirMultiDetails = Me.IsFlexAirMultiDetails
            caddataExport.HideOuterFrameFlag = True
            caddataExport.SetupDiagramParam(VALVIRIO.SystemDrawing.Model.CadDataExportPage.DiagramTypes.Report)

            Dim exportPages As List(Of Belnedex.DrawingObjects.SdoPage) = caddataExport.Pages
            ' An index past the export's page count imports nothing, so an empty page is returned.
            If Me._drawSdoPageIndex < exportPages.Count Then
                sdoPage.Import(exportPages(Me._drawSdoPageIndex))
            End If

        Finally
            For Each keyValPair As KeyValuePair(Of Integer, Boolean) In layerStateDict
                currentSdoPage.Layers(keyValPair.Key).Visible = keyValPair.Value
            Next

            ts.Drawing.RefreshInformationLayer(False, False)
        End Try

        Return sdoPage

    End Function

    ''' <summary>
    ''' Draw the print image.
    ''' </summary>
    ''' <param name="e">Print page event arguments</param>
    ''' <param name="printSpace">Print space</param>
    ''' <param name="drawingArea">Drawing area</param>
    Public Overrides Sub SetOverlapDraw(e As System.Drawing.Printing.PrintPageEventArgs, printSpace As RectangleF, drawingArea As RectangleF)

        Dim frameLinePen As Pen = DirectCast(Pens.Black.Clone(), Pen)
        Dim font As New Font(SpgConstants.ReportFont, 7)

        ' The page number is measured and placed so its right edge meets the drawing area's right
        ' edge, with its top 5 units lower than bottom-aligned. For example, a string 40 wide and
        ' 10 high, with a Right of 500 and a Bottom of 300, starts at x 460, y 295.
        Dim pageNumberString As String = String.Format(Me.GetString("D0059F0021"), Me._drawSdoPageIndex + 1, Me._sdoPageCount)
        Dim stringSize As SizeF = e.Graphics.MeasureString(pageNumberString, font)
        Dim stringArea As New RectangleF(drawingArea.Right - stringSize.Width,
                                                 drawingArea.Bottom - stringSize.Height + 5, printSpace.Width, stringSize.Height)

        e.Graphics.DrawString(pageNumberString, font, Brushes.Black, stringArea)

        font.Dispose()
        frameLinePen.Dispose()

    End Sub

#End Region

End Class
