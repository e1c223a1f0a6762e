' Lays out report pages on spreadsheet sheets and renders drawing pages to bitmaps for derived
' report sheets. InitializeSheet resets the shared row counters and, in Output mode, places the
' header logo, footer and paper size. The offset helpers then repeat or place template rows,
' moving OffsetRow by every row inserted or deleted, and call AddNewPage whenever a row would pass
' the last usable row of the page that starts at LastBreakRow; FinalizeSheet then pads the final
' page. In PageCnt mode the same calls leave the sheet's rows alone but still advance the counters
' by the same amounts, which is how PageCnt is measured. Image helpers downsample according to
' Quarity, and GetShapesRect with GetPageImage turn a drawing page into a bounded bitmap.
Imports DrawingObj = Belnedex.DrawingObjects
Imports ExcelCreator6
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Xml
Imports MultiLanguageUtility

''' <summary>
''' Abstract base: derived sheets override GetPageCnt, the GetPage overloads, GetLegendAreas and
''' SetOverlapDraw, whose base versions return zero, Nothing or False, or do nothing. The layout
''' methods share the mutable counters below, so an instance lays out one sheet at a time, and
''' InitializeSheet must run before the offset helpers. Dispose releases the legend pages loaded by
''' LoadLegend.
''' </summary>
<Serializable()> _
Public MustInherit Class ReportSheet
    Inherits ReportSheetBase
    Implements IDisposable

#Region "Variables"
    ''' <summary>
    ''' Localized text source obtained through its singleton; GetString and GetLanguage read from
    ''' it, and GetTitleName resolves its titles through GetString.
    ''' </summary>
    Private resource As ResourceUtility = ResourceUtility.GetInstance()

    Protected Const CheckStr As String = "○"
    Protected Const NoDataStr As String = "-"
    Protected Const BrankStr As String = ""

    Protected Const CenterOu As String = "Ｃ"
    Protected Const TerminalOu As String = "Ｔ"

    ''' <summary>
    ''' Number of blank rows AddNewPage adds below the copied header rows when its interval argument
    ''' is True; it is included in the row count AddNewPage returns.
    ''' </summary>
    Protected Const HedInterval As Integer = 1
    ''' <summary>
    ''' Rows kept free at the bottom of each page: the offset helpers treat LastBreakRow +
    ''' PageRowCnt - 1 - FotInterval as the last row a detail may occupy, e.g. 48 for a 50-row page
    ''' starting at row 0.
    ''' </summary>
    Protected Const FotInterval As Integer = 1

    ''' <summary>
    ''' Output edits the sheet; PageCnt runs the same layout arithmetic without inserting, copying
    ''' or deleting rows and without page breaks, logos or border lines, and the offset helpers then
    ''' return empty lists.
    ''' </summary>
    Public Enum Modes
        Output = 1
        PageCnt = 2
    End Enum
    Public Enum OrientationMode
        Landscape = 1
        Portrait = 2
    End Enum
    ''' <summary>
    ''' PDF suppresses the header logo and footer, and makes SetOutOfSpecImage record page numbers
    ''' instead of drawing an image.
    ''' </summary>
    Public Enum OutputMode
        Print = 0
        Excel = 1
        PDF = 2
    End Enum
    Public Enum Borders
        Top = 1
        Bottom = 2
    End Enum
    ''' <summary>
    ''' Low and Medium downscale images by 0.6 and 0.8 in ChgImageQuarity and render drawing pages
    ''' at 144 and 200 DPI in GetPageImage; High keeps images at full size and renders at 300 DPI.
    ''' </summary>
    Public Enum QuarityMode
        Low = 0
        Medium = 1
        High = 2
    End Enum
    Public Enum PACKinds
        none = 0
        マルチ = 204
        カスタム = 205
        設備 = 206
    End Enum

    ''' <summary>
    ''' Starts in PageCnt mode, so an instance only measures until Mode is set to Output.
    ''' </summary>
    Private modeValue As Modes = Modes.PageCnt
    Private orientationValue As OrientationMode = OrientationMode.Portrait
    Private existCoverPageValue As Boolean = False
    ''' <summary>
    ''' Stays -1 until GetPageCnt runs; the base GetPageCnt sets it to 0.
    ''' </summary>
    Private prePageCntValue As Integer = -1


    Private processingModeValue As OutputMode = OutputMode.Print
    ''' <summary>
    ''' Takes the base sheet name as it is when the instance is constructed; a later change to the
    ''' base name is not copied here.
    ''' </summary>
    Private outputSheetNameValue As String = MyBase.SheetName
    Private paperKindValue As Printing.PaperKind = Printing.PaperKind.A4
    Public Property PicturePath As String = ""
    Private quarityValue As QuarityMode = QuarityMode.High
    Private headerImageValue As String

    ''' <summary>
    ''' Keys of the tubing systems selected for output; IsOutputTS looks a system's Key up here, so
    ''' an empty list makes every system be skipped.
    ''' </summary>
    Private outputSystemKeysValue As New List(Of Integer)

    Public Property FooterRight As String
    Public Property FooterCenter As String
    Public Property FooterLeft As String

    Public Property FooterRightPdf As List(Of String)
    Public Property FooterCenterPdf As List(Of String)
    Public Property FooterLeftPdf As List(Of String)


    ''' <summary>
    ''' Rows per printed page, set by InitializeSheet. Pages are taken to begin at multiples of this
    ''' value, because SetFooterLine pads to the next multiple; it must be positive before any
    ''' layout call, since it is used as a Mod divisor.
    ''' </summary>
    Private pageRowCntValue As Integer = 0
    ''' <summary>
    ''' Number of rows at the top of the template that form the page header; AddNewPage copies these
    ''' rows to the start of each new page and counts them in its return value.
    ''' </summary>
    Private hedImgRowCntValue As Integer
    ''' <summary>
    ''' Net number of rows inserted minus rows deleted so far, so a template row r currently sits at
    ''' r + OffsetRow. Every layout helper updates it, and the offsets returned to callers are
    ''' snapshots of it.
    ''' </summary>
    Public OffsetRow As Integer = 0
    ''' <summary>
    ''' First row of the current page, the row on which AddNewPage last set a page break; 0 for the
    ''' first page.
    ''' </summary>
    Public LastBreakRow As Integer = 0
    ''' <summary>
    ''' Pages laid out so far; InitializeSheet sets it to 1 and AddNewPage adds one per page.
    ''' </summary>
    Private pageCntValue As Integer = 0

    Private indexNameValue As String = ""
    Private subIndexNameValue As String = ""
    Private _baseSheetName As String = ""

    Private _TitleName As String = ""
    Private _insertAfterSheetName As String = ""
    Public Property ImageList As Dictionary(Of Integer, List(Of ImageInfo))


    ''' <summary>
    ''' Owning document; GetShapesRect skips the background-based bounds when it is Nothing, while
    ''' LoadLegend and GetElevationString read from it directly.
    ''' </summary>
    Protected _document As Document = Nothing
    ''' <summary>
    ''' Page numbers that SetOutOfSpecImage recorded in PDF mode; Nothing until the first record and
    ''' reset to Nothing by InitializeSheet.
    ''' </summary>
    Public ReadOnly Property IsOutOfSpecPageIndexForPdf As List(Of Integer) = Nothing

    Private pdfAddImagesValue As New List(Of PDFAddImageInfo)

    Private startPageNoValue As Integer = -1

#End Region

#Region "Property"
    Public Property Mode As Modes
        Get
            Return Me.modeValue
        End Get
        Set(ByVal value As Modes)
            Me.modeValue = value
        End Set
    End Property

    Public Property Orientation As OrientationMode
        Get
            Return Me.orientationValue
        End Get
        Set(ByVal value As OrientationMode)
            Me.orientationValue = value
        End Set
    End Property

    Public Property ExistCoverPage As Boolean
        Get
            Return Me.existCoverPageValue
        End Get
        Set(ByVal value As Boolean)
            Me.existCoverPageValue = value
        End Set
    End Property

    ''' <summary>
    ''' Result of the last GetPageCnt call, or -1 before any.
    ''' </summary>
    Public Property PrePageCnt As Integer
        Get
            Return Me.prePageCntValue
        End Get
        Set(ByVal value As Integer)
            Me.prePageCntValue = value
        End Set
    End Property
    Public Property ProcessingMode As OutputMode
        Get
            Return Me.processingModeValue
        End Get
        Set(ByVal value As OutputMode)
            Me.processingModeValue = value
        End Set
    End Property

    Public Property OutputSheetName As String
        Get
            Return Me.outputSheetNameValue
        End Get
        Set(ByVal value As String)
            Me.outputSheetNameValue = value
        End Set
    End Property

    Public Property PaperKind As Printing.PaperKind
        Get
            Return Me.paperKindValue
        End Get
        Set(ByVal value As Printing.PaperKind)
            Me.paperKindValue = value
        End Set
    End Property
    Public Property Quarity As QuarityMode
        Get
            Return Me.quarityValue
        End Get
        Set(ByVal value As QuarityMode)
            Me.quarityValue = value
        End Set
    End Property
    Public Property HeaderImage As String
        Get
            Return Me.headerImageValue
        End Get
        Set(ByVal value As String)
            Me.headerImageValue = value
        End Set
    End Property

    Public Property OutputSystemKeys As List(Of Integer)
        Get
            Return Me.outputSystemKeysValue
        End Get
        Set(ByVal value As List(Of Integer))
            Me.outputSystemKeysValue = value
        End Set
    End Property

    Public Property PageRowCnt As Integer
        Get
            Return Me.pageRowCntValue
        End Get
        Set(ByVal value As Integer)
            Me.pageRowCntValue = value
        End Set
    End Property

    Public Property PageCnt As Integer
        Get
            Return Me.pageCntValue
        End Get
        Set(ByVal value As Integer)
            Me.pageCntValue = value
        End Set
    End Property

    Public Property IndexName As String
        Get
            Return Me.indexNameValue
        End Get
        Set(ByVal value As String)
            Me.indexNameValue = value
        End Set
    End Property

    Public Property SubIndexName As String
        Get
            Return Me.subIndexNameValue
        End Get
        Set(ByVal value As String)
            Me.subIndexNameValue = value
        End Set
    End Property

    Public Property BaseSheetName As String
        Get
            Return Me._baseSheetName
        End Get
        Set(ByVal value As String)
            Me._baseSheetName = value
        End Set
    End Property

    ''' <summary>
    ''' Filled by GetTitleName, which stores the title here instead of returning it.
    ''' </summary>
    Public ReadOnly Property TitleName As String
        Get
            Return Me._TitleName
        End Get
    End Property

    Public Property InsertAfterSheetName As String
        Get
            Return Me._insertAfterSheetName
        End Get
        Set(ByVal value As String)
            Me._insertAfterSheetName = value
        End Set
    End Property

    Public Property PDFAddImages As List(Of PDFAddImageInfo)
        Get
            Return pdfAddImagesValue
        End Get
        Set(value As List(Of PDFAddImageInfo))
            pdfAddImagesValue = value
        End Set
    End Property

    Public Property StartPageNo As Integer
        Get
            Return Me.startPageNoValue
        End Get
        Set(value As Integer)
            Me.startPageNoValue = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The page number goes to the base class; the document is kept for legend loading, background
    ''' lookup and unit formatting.
    ''' </summary>
    Public Sub New(document As Document, pageNumber As PageNumber)
        MyBase.New(pageNumber)

        _document = document
    End Sub

    ''' <summary>
    ''' Decides whether a tubing system belongs in the report by its Text. "Central Controls" always
    ''' yields False; "Ventilators" and "ERV" count only when heatExErv is True and they hold
    ''' ventilators or ERV kits; any other system needs indoor units plus either outdoor units or
    ''' isLargePAC. A system passing these checks must still be listed in OutputSystemKeys, which
    ''' IsOutputTS tests.
    ''' </summary>
    Public Function checkTS(ts As TubingSystem, Optional heatExErv As Boolean = False) As Boolean
        Select Case ts.Text
            Case "Central Controls"
            Case "Ventilators"
                If heatExErv AndAlso ts.Ventilators.Count > 0 Then
                    Return IsOutputTS(ts)
                End If
            Case "ERV"
                If heatExErv AndAlso ts.ERVKits.Count > 0 Then
                    Return IsOutputTS(ts)
                End If
            Case Else
                If ts.IndoorUnits.GetIndoorUnits.Count > 0 AndAlso (ts.OutdoorUnits.Count > 0 OrElse ts.isLargePAC) Then
                    Return IsOutputTS(ts)
                End If
        End Select

        Return False
    End Function

    ''' <summary>
    ''' True only for a system other than "Central Controls" whose Key is in OutputSystemKeys.
    ''' </summary>
    Public Function IsOutputTS(ts As TubingSystem) As Boolean
        If ts.Text <> "Central Controls" AndAlso OutputSystemKeys.Contains(ts.Key) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Maps a report index to its template sheet name; an index without a case, such as 8, 13, 16
    ''' to 18 or 21, returns an empty string.
    ''' </summary>
    Public Function GetSheetName(index As Integer) As String
        Select Case index
            Case 1
                Return "cover_page"
            Case 2
                Return "ProjectQuotation"
            Case 3
                Return "Index"
            Case 4
                Return "ProjectNote"
            Case 5
                Return "ProjectEquipList"
            Case 6
                Return "ProjectCompliance"
            Case 7
                Return "SystemEquipList"
            Case 9
                Return "SchematicOverview"
            Case 10
                Return "OutdoorUnitDetails"
            Case 11
                Return "SystemWiringDiagram"
            Case 12
                Return "PipingAndWiringDiagram"
            Case 14
                Return "ProjectWiringDiagram"
            Case 15
                Return "ControlSystem"
            Case 19
                Return "ControlSetting"
            Case 20
                Return "TotalEquipList"
            Case 22
                Return "IndoorUnitList"
            Case 23
                Return "SeasonalPowerConsumption"
            Case 24
                Return "Graph"

            Case 25
                Return "LMultiSystem"
            Case 26
                Return "PMultiSystem"
            Case 27
                Return "ERVDetail"
            Case 28
                Return "ERVUnitList"
            Case 29
                Return "L3DView"
            Case 30
                Return "P3DView"

            Case 31
                Return "DxkitDetails"

            Case 32
                Return "PipingDiagram"
            Case 33
                Return "WiringDiagram"
            Case 34
                Return "SystemDiagram"
            Case 35
                Return "PipingAndWiringDiagram_NA"
            Case 36
                Return "ProjectWiringDiagram_NA"
            Case 37
                Return "PipingAndWiringDiagram_JP"
            Case 38
                Return "ProjectWiringDiagram_JP"
            Case 39
                Return "FlexAirDetails"
            Case 40
                Return "ControlWiringDiagram"
            Case 41
                Return "PowerWiringDiagram"
            Case 42
                Return "LInstDiagram"
            Case 43
                Return "PInstDiagram"

            Case 44
                Return "SEER_SCOP"
            Case 45
                Return "PartLoadTable"
            Case 46
                Return "OutdoorUnitList_ESEER"
            Case 47
                Return "OutdoorUnitList_SEER"
            Case 48
                Return "SystemDetail_ESEER"
            Case 49
                Return "SystemDetail_SEER"
            Case 50
                Return "Outdoor_Indoor Report Profile"
            Case 51
                Return "OutdoorUnitList_IEER"
            Case 52
                Return "SystemDetail_IEER"
            Case Else
                Return ""
        End Select
    End Function


    ''' <summary>
    ''' A non-blank title argument is used as is; otherwise the index picks a localized string
    ''' through GetString. Index 1 clears the title, and an index without a case, such as 13 or 27
    ''' to 31, leaves the previous TitleName in place. Indexes 8 and 21 have a title here but no
    ''' sheet name in GetSheetName.
    ''' </summary>
    Public Sub GetTitleName(index As Integer, Optional title As String = "")
        If Not String.IsNullOrWhiteSpace(title) Then
            _TitleName = title
        Else
            Select Case index
                Case 1
                    _TitleName = ""
                Case 2
                    _TitleName = Me.GetString("D0092F0000")
                Case 3
                    _TitleName = Me.GetString("D0053F0005")
                Case 4
                    _TitleName = Me.GetString("D0093F0000")
                Case 5
                    _TitleName = Me.GetString("D0094F0000")
                Case 6
                    _TitleName = Me.GetString("D0053F0008")
                Case 7
                    _TitleName = Me.GetString("D0030F0008")
                Case 8
                    _TitleName = Me.GetString("D0097F0000")
                Case 9
                    _TitleName = Me.GetString("D0111F0000")
                Case 10
                    _TitleName = Me.GetString("D0053F0012")
                Case 11
                    _TitleName = Me.GetString("D0053F0032")
                Case 12
                    _TitleName = Me.GetString("D0053F0015")
                Case 14
                    _TitleName = Me.GetString("D0053F0033")
                Case 15
                    _TitleName = Me.GetString("D0053F0020")
                Case 19
                    _TitleName = Me.GetString("D0059F0019")
                Case 20
                    _TitleName = Me.GetString("D0101F0000")
                Case 21
                    _TitleName = Me.GetString("D0039F0013")
                Case 22
                    _TitleName = Me.GetString("D0039F0020")
                Case 23
                    _TitleName = Me.GetString("D0066F0000")
                Case 24
                    _TitleName = Me.GetString("D0066F0001")
                Case 25
                    _TitleName = Me.GetString("D0106F0000")
                Case 26
                    _TitleName = Me.GetString("D0059F0020")
                Case 32
                    _TitleName = Me.GetString("D0053F0053")
                Case 33
                    _TitleName = Me.GetString("D0053F0054")
                Case 34
                    _TitleName = Me.GetString("D0053F0055")
                Case 35
                    _TitleName = Me.GetString("D0053F0057")
                Case 36
                    _TitleName = Me.GetString("D0053F0058")
                Case 37
                    _TitleName = Me.GetString("D0053F0059")
                Case 38
                    _TitleName = Me.GetString("D0013F0065")
                Case 44
                    _TitleName = Me.GetString("D0037F0031")
                Case 45
                    _TitleName = Me.GetString("D0122F0000")
            End Select

        End If
    End Sub

#Region "Method"
    ''' <summary>
    ''' Base version reports no pages and records 0 in PrePageCnt; derived sheets override it to
    ''' count their pages.
    ''' </summary>
    Public Overridable Function GetPageCnt(sheet As ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer
        Me.PrePageCnt = 0

        Return Me.PrePageCnt
    End Function

    ''' <summary>
    ''' Resets layout state for one sheet and must precede the offset helpers: PageCnt restarts at 1
    ''' and OffsetRow and LastBreakRow at 0, so counts from a previous sheet never carry over. In
    ''' Output mode a cover page gets neither logo nor footer, and the paper size falls back to A4
    ''' for any kind other than A3 or Letter; A3 is applied only when IsDraw is False.
    ''' </summary>
    Public Sub InitializeSheet(exSheet As ExSheet, pageRowCnt As Integer, hedImgRowCnt As Integer, Optional ByVal isCoverPage As Boolean = False)
        Me.PageRowCnt = pageRowCnt
        Me.hedImgRowCntValue = hedImgRowCnt
        Me.OffsetRow = 0
        Me.LastBreakRow = 0
        Me.PageCnt = 1
        If Me.Mode = Modes.Output Then
            If Not isCoverPage Then
                Me.SetHeaderLogo(exSheet, 0)
            End If
            If Not isCoverPage Then
                Me.SetFooter(exSheet)
            End If

            If Me.PaperKind = Printing.PaperKind.A3 Then
                If Not IsDraw Then
                    exSheet.XlBook.Size(Printing.PaperKind.A3)
                End If
            ElseIf Me.PaperKind = Printing.PaperKind.Letter Then
                exSheet.XlBook.Size(Printing.PaperKind.Letter)
            Else
                exSheet.XlBook.Size(Printing.PaperKind.A4)
            End If
        End If

        ' Clears the out-of-spec pages recorded for a previous sheet.
        Me._IsOutOfSpecPageIndexForPdf = Nothing
    End Sub

    ''' <summary>
    ''' PDF output gets no logo; otherwise the logo resource goes to column 0 of the given row with
    ''' x 1, y 3 and width 190 as passed to SetLogoImage, which is also how AddNewPage repeats it on
    ''' each new page.
    ''' </summary>
    Protected Sub SetHeaderLogo(exSheet As ExSheet, row As Integer)
        If Me.processingModeValue = OutputMode.PDF Then
            Exit Sub
        End If

        Me.SetLogoImage(exSheet, row, 0, Belsara.Properties.Resources.Solvimex_Logo_Red_RGB, 1.0#, 3.0#, 190.0#)
    End Sub

    ''' <summary>
    ''' Downsamples only below High quality and only when the target width is smaller than the
    ''' image. Example: a 760-pixel image at width 190 gives a rate of 0.25; Medium moves it halfway
    ''' toward 1, to 0.625 (475 pixels), while Low keeps 0.25 (190 pixels). The Excel scale is then
    ''' taken from the resized width, 190 / 475 = 0.4, so the placed width is 190 in every mode. The
    ''' image passed in is disposed in every case, so callers must not reuse it.
    ''' </summary>
    Private Sub SetLogoImage(exSheet As ExSheet, row As Integer, col As Integer, hedImg As Image, x As Double, y As Double, width As Double)
        If Me.Quarity <> QuarityMode.High Then
            Dim quarityRate As Single = CSng(width / hedImg.Width)
            If quarityRate < 1.0F Then
                If Me.Quarity = QuarityMode.Medium Then
                    quarityRate += (1.0F - quarityRate) / 2.0F
                End If
                Dim img As Image = Me.ChgImageQuarity(hedImg, quarityRate)

                hedImg.Dispose()
                hedImg = img
            End If
        End If

        Dim scale As Double = width / (hedImg.Width)
        'excelの縮小率
        Dim excelScale As Double = scale
        ' The default font point is held at 10 while the image is placed and set back to 9
        ' afterwards, the same bracket every image placement in this class uses.
        exSheet.XlBook.DefFontPoint = 10.0
        exSheet.SetImageByAddress(row, col, hedImg, x, y, excelScale)
        exSheet.XlBook.DefFontPoint = 9.0
        hedImg.Dispose()
        hedImg = Nothing
    End Sub

    ''' <summary>
    ''' Writes the left, center and right footer texts only in Output mode and never for PDF.
    ''' Footer2 is called on the workbook, so the sheet is activated first.
    ''' </summary>
    Public Sub SetFooter(exSheet As ExSheet)
        If Me.Mode <> Modes.Output Then
            Exit Sub
        End If
        If Me.processingModeValue = OutputMode.PDF Then
            Exit Sub
        End If

        exSheet.Activate()
        exSheet.XlBook.Footer2(FooterLeft, FooterCenter, FooterRight, xlHeaderFooterType.xlFooter)

    End Sub

    ''' <summary>
    ''' フッター線設定
    ''' </summary>
    ''' <param name="exSheet">対象シート</param>
    ''' <remarks></remarks>
    Public Sub FinalizeSheet(exSheet As ExSheet)
        ' Pads from row PageRows + OffsetRow to the end of its page and draws the double footer
        ' line there, adding the padding rows to OffsetRow. Example: PageRowCnt 50, PageRows 30
        ' and OffsetRow 62 start at row 92, insert 8 rows, underline row 99 and set the break at
        ' row 100.
        Me.OffsetRow += Me.SetFooterLine(exSheet, exSheet.PageRows + Me.OffsetRow)

        '改ページ設定
        If Me.Mode = Modes.Output Then
            ' Page break on the first row after the padded page, in Output mode only.
            exSheet.Cell(exSheet.PageRows + Me.OffsetRow, 0).Break = True
        End If
    End Sub

    ''' <summary>
    ''' In PageCnt mode, or for a zero or negative count, the sheet is left untouched but the count
    ''' is still returned, so callers subtract the same amount from OffsetRow in both modes.
    ''' </summary>
    Public Function DeleteRow(exSheet As ExSheet, deleteRowIndex As Integer, deleteRowCnt As Integer) As Integer
        If (Me.Mode <> Modes.Output OrElse deleteRowCnt <= 0) Then Return deleteRowCnt

        exSheet.DeleteRow(deleteRowIndex, deleteRowCnt)

        Return (deleteRowCnt)
    End Function

    ''' <summary>
    ''' Inserts a copy of the source rows at destRowIndex in Output mode and returns the row count
    ''' in both modes. The source rows' heights are read before the copy and written back to the
    ''' same row indices afterwards; with the destination below the source, as in every call in this
    ''' class, those indices still hold the source rows.
    ''' </summary>
    Public Function CopyRow(exSheet As ExSheet, sourceRowIndex As Integer, sourceRowCount As Integer, destRowIndex As Integer) As Integer
        If (Me.Mode <> Modes.Output OrElse sourceRowCount <= 0) Then Return sourceRowCount
        Dim heightDic As New Dictionary(Of Integer, Double)
        For i = sourceRowIndex To sourceRowIndex + sourceRowCount - 1 Step 1
            heightDic.Add(i, exSheet.XlBook.Pos(0, i).RowHeight)
        Next

        exSheet.CopyRow(sourceRowIndex, sourceRowCount, destRowIndex, True)
        For Each item In heightDic
            exSheet.XlBook.Pos(0, item.Key).RowHeight = item.Value
        Next
        Return sourceRowCount
    End Function

    ''' <summary>
    ''' Repeats a detail block of dtlRowCnt rows outputCnt times, keeping each block whole on one
    ''' page, and returns OffsetRow for each block, so the caller writes block i at srcDtlRowIndex +
    ''' list(i). Above the detail the template has hedRowCnt header rows, and above those nulRowCnt
    ''' spacer rows. With outputCnt 0 or less the spacer, header and detail rows are all deleted.
    ''' The list is filled only in Output mode.
    ''' </summary>
    Public Function GetDetailOffsets(exSheet As ExSheet, outputCnt As Integer, nulRowCnt As Integer, hedRowCnt As Integer, dtlCkey As Integer, Optional dtlRowCnt As Integer = 1) As List(Of Integer)
        Dim outputOffsetList As New List(Of Integer)

        Dim srcDtlRowIndex As Integer = exSheet.GetRow(dtlCkey)
        Dim dtlRowIndex As Integer = Me.OffsetRow + srcDtlRowIndex
        ' Header rows sit directly above the detail and spacer rows directly above the header;
        ' negative counts are treated as 0.
        Dim hedRowIndex As Integer = dtlRowIndex - Math.Max(hedRowCnt, 0)
        Dim brkRowIndex As Integer = hedRowIndex - Math.Max(nulRowCnt, 0)

        If (outputCnt <= 0) Then
            Me.OffsetRow -= Me.DeleteRow(exSheet, brkRowIndex, dtlRowIndex + (dtlRowCnt - 1) - brkRowIndex + 1)
        Else
            ' If even the first block would end past the last usable row, the spacer rows are
            ' dropped and a new page is started where they began, so the header and detail open
            ' the next page.
            If dtlRowIndex + (dtlRowCnt - 1) > Me.LastBreakRow + (Me.PageRowCnt - 1) - FotInterval Then
                Me.OffsetRow -= Me.DeleteRow(exSheet, brkRowIndex, nulRowCnt)
                Me.OffsetRow += Me.AddNewPage(exSheet, brkRowIndex)
                dtlRowIndex = Me.OffsetRow + srcDtlRowIndex
                hedRowIndex = dtlRowIndex - Math.Max(hedRowCnt, 0)
            End If

            For i As Integer = 0 To outputCnt - 1 Step 1
                ' The template block is copied below itself before it is filled, so a fresh copy
                ' always waits beneath the current block; these inserted rows are counted by the
                ' OffsetRow += dtlRowCnt step below, not by this return value.
                Me.CopyRow(exSheet, dtlRowIndex, dtlRowCnt, dtlRowIndex + (dtlRowCnt - 1) + 1)

                ' When the current block would run past the page, a page starts at the block and
                ' the header rows are copied above it again, so the block stays at OffsetRow +
                ' srcDtlRowIndex.
                If dtlRowIndex + (dtlRowCnt - 1) > Me.LastBreakRow + (Me.PageRowCnt - 1) - FotInterval Then
                    Me.OffsetRow += Me.AddNewPage(exSheet, dtlRowIndex)
                    Me.OffsetRow += Me.CopyRow(exSheet, hedRowIndex, hedRowCnt, Me.OffsetRow + srcDtlRowIndex)
                End If

                If Me.Mode = Modes.Output Then
                    outputOffsetList.Add(Me.OffsetRow)
                End If
                ' Example: PageRowCnt 50, LastBreakRow 0, srcDtlRowIndex 10 and dtlRowCnt 1 give a
                ' last usable row of 48; three items fill rows 10, 11 and 12 and the list is 0, 1,
                ' 2.
                Me.OffsetRow += dtlRowCnt
                dtlRowIndex = Me.OffsetRow + srcDtlRowIndex
            Next
            ' Deletes the spare copy of the template block left below the last item, leaving
            ' exactly outputCnt blocks.
            Me.OffsetRow -= Me.DeleteRow(exSheet, dtlRowIndex, dtlRowCnt)
        End If

        Return outputOffsetList
    End Function

    ''' <summary>
    ''' Reserves one fixed-size detail area that is not repeated: all outputCnt entries hold the
    ''' same OffsetRow. The area moves to a new page only when its last row would pass the last
    ''' usable row, after the spacer rows above the header are dropped; with outputCnt 0 or less the
    ''' spacer, header and detail rows are deleted. The list is filled only in Output mode.
    ''' </summary>
    Public Function GetFixedOffsets(exSheet As ExSheet, outputCnt As Integer, nulRowCnt As Integer, hedRowCnt As Integer, dtlCkey As Integer, Optional dtlRowCnt As Integer = 1) As List(Of Integer)
        Dim outputOffsetList As New List(Of Integer)

        Dim srcDtlRowIndex As Integer = exSheet.GetRow(dtlCkey)
        Dim dtlRowIndex As Integer = Me.OffsetRow + srcDtlRowIndex
        ' Unlike the other helpers, this index starts at the spacer rows, above the header.
        Dim hedRowIndex As Integer = dtlRowIndex - Math.Max(hedRowCnt, 0) - Math.Max(nulRowCnt, 0)

        If (outputCnt <= 0) Then
            Me.OffsetRow -= Me.DeleteRow(exSheet, hedRowIndex, dtlRowIndex + (dtlRowCnt - 1) - hedRowIndex + 1)
        Else
            If dtlRowIndex + (dtlRowCnt - 1) > Me.LastBreakRow + (Me.PageRowCnt - 1) - FotInterval Then
                Me.OffsetRow -= Me.DeleteRow(exSheet, hedRowIndex, nulRowCnt)
                Me.OffsetRow += Me.AddNewPage(exSheet, hedRowIndex)
                dtlRowIndex = Me.OffsetRow + srcDtlRowIndex
                hedRowIndex = dtlRowIndex - Math.Max(hedRowCnt, 0)
            End If

            If Me.Mode = Modes.Output Then
                For i As Integer = 0 To outputCnt - 1 Step 1
                    outputOffsetList.Add(Me.OffsetRow)
                Next
            End If
        End If

        Return outputOffsetList
    End Function

    ''' <summary>
    ''' Like GetDetailOffsets, but a block may be split across pages: the page test is made for each
    ''' row, so a new page can start inside a block and the header is copied above the row that
    ''' moved. The list gets one entry per row, outputCnt × dtlRowCnt in all, and the caller writes
    ''' each row at srcDtlRowIndex + its entry. The list is filled only in Output mode.
    ''' </summary>
    Public Function GetSplittableDetailOffsets(exSheet As ExSheet, outputCnt As Integer, nulRowCnt As Integer, hedRowCnt As Integer, dtlCkey As Integer, Optional dtlRowCnt As Integer = 1) As List(Of Integer)
        Dim outputOffsetList As New List(Of Integer)

        Dim srcDtlRowIndex As Integer = exSheet.GetRow(dtlCkey)
        Dim dtlRowIndex As Integer = Me.OffsetRow + srcDtlRowIndex
        Dim hedRowIndex As Integer = dtlRowIndex - Math.Max(hedRowCnt, 0)
        Dim brkRowIndex As Integer = hedRowIndex - Math.Max(nulRowCnt, 0)

        If (outputCnt <= 0) Then
            Me.OffsetRow -= Me.DeleteRow(exSheet, brkRowIndex, dtlRowIndex + (dtlRowCnt - 1) - brkRowIndex + 1)
        Else
            ' Only the first detail row has to fit for the section to start on the current page.
            If dtlRowIndex > Me.LastBreakRow + (Me.PageRowCnt - 1) - FotInterval Then
                Me.OffsetRow -= Me.DeleteRow(exSheet, brkRowIndex, nulRowCnt)
                Me.OffsetRow += Me.AddNewPage(exSheet, brkRowIndex)
                dtlRowIndex = Me.OffsetRow + srcDtlRowIndex
                hedRowIndex = dtlRowIndex - Math.Max(hedRowCnt, 0)
            End If

            For i As Integer = 0 To outputCnt - 1 Step 1
                dtlRowIndex = Me.OffsetRow + srcDtlRowIndex
                Me.CopyRow(exSheet, dtlRowIndex, dtlRowCnt, dtlRowIndex + (dtlRowCnt - 1) + 1)
                ' Example: dtlRowCnt 2 and outputCnt 3 yield six entries; with no page break they
                ' run 0 to 5, and the spare block left at rows 16 and 17 is deleted afterwards.
                For j = 0 To dtlRowCnt - 1 Step 1
                    If dtlRowIndex > Me.LastBreakRow + (Me.PageRowCnt - 1) - FotInterval Then
                        Me.OffsetRow += Me.AddNewPage(exSheet, dtlRowIndex)
                        Me.OffsetRow += CopyRow(exSheet, hedRowIndex, hedRowCnt, srcDtlRowIndex + Me.OffsetRow)
                    End If

                    If Me.Mode = Modes.Output Then
                        outputOffsetList.Add(Me.OffsetRow)
                    End If
                    Me.OffsetRow += 1
                    dtlRowIndex = Me.OffsetRow + srcDtlRowIndex
                Next

            Next
            Me.OffsetRow -= Me.DeleteRow(exSheet, dtlRowIndex, dtlRowCnt)
        End If
        Return outputOffsetList
    End Function

    ''' <summary>
    ''' Places outputCnt single rows below the detail row without copying any rows; item i sits at
    ''' srcDtlRowIndex + i + its entry. Each row is tested against the page end, and when one
    ''' passes, a new page starts at that row and the header rows are copied above it, which raises
    ''' OffsetRow for that item and all later ones. The list is filled only in Output mode; with
    ''' outputCnt 0 or less the spacer, header and detail rows are deleted.
    ''' </summary>
    Public Function GetSplittableFixedOffsets(exSheet As ExSheet, outputCnt As Integer, nulRowCnt As Integer, hedRowCnt As Integer, dtlCkey As Integer, Optional dtlRowCnt As Integer = 1) As List(Of Integer)
        Dim outputOffsetList As New List(Of Integer)

        Dim srcDtlRowIndex As Integer = exSheet.GetRow(dtlCkey)
        Dim dtlRowIndex As Integer = Me.OffsetRow + srcDtlRowIndex
        Dim hedRowIndex As Integer = dtlRowIndex - Math.Max(hedRowCnt, 0)
        Dim brkRowIndex As Integer = hedRowIndex - Math.Max(nulRowCnt, 0)

        If (outputCnt <= 0) Then
            Me.OffsetRow -= Me.DeleteRow(exSheet, brkRowIndex, dtlRowIndex + (dtlRowCnt - 1) - brkRowIndex + 1)
        Else
            If dtlRowIndex > Me.LastBreakRow + (Me.PageRowCnt - 1) - FotInterval Then
                Me.OffsetRow -= Me.DeleteRow(exSheet, brkRowIndex, nulRowCnt)
                Me.OffsetRow += Me.AddNewPage(exSheet, brkRowIndex)
                dtlRowIndex = Me.OffsetRow + srcDtlRowIndex
                hedRowIndex = dtlRowIndex - Math.Max(hedRowCnt, 0)
            End If

            For i As Integer = 0 To outputCnt - 1 Step 1
                dtlRowIndex = Me.OffsetRow + srcDtlRowIndex + i
                ' Example: with the last usable row at 48 and srcDtlRowIndex 45, items 0 to 3 use
                ' rows 45 to 48 with offset 0; item 4 at row 49 starts a new page, and it and
                ' later items get the larger offset.
                If dtlRowIndex > Me.LastBreakRow + (Me.PageRowCnt - 1) - FotInterval Then
                    Me.OffsetRow += Me.AddNewPage(exSheet, dtlRowIndex)
                    Me.OffsetRow += Me.CopyRow(exSheet, hedRowIndex, hedRowCnt, Me.OffsetRow + srcDtlRowIndex + i)
                End If

                If Me.Mode = Modes.Output Then
                    outputOffsetList.Add(Me.OffsetRow)
                End If

                dtlRowIndex = Me.OffsetRow + srcDtlRowIndex + i
            Next

        End If
        Return outputOffsetList
    End Function

    ''' <summary>
    ''' Ends the current page at row and starts the next, returning the rows added so callers can
    ''' add them to OffsetRow: the padding from SetFooterLine, plus hedImgRowCnt header rows, plus
    ''' HedInterval when interval is True. Header and interval rows are counted in PageCnt mode too,
    ''' though only Output mode copies and inserts them. Example: PageRowCnt 50, row 47, three
    ''' header rows: rows 47 to 49 are padding, the next page starts at 50, the header fills 50 to
    ''' 52, a blank row goes to 53 and 7 is returned.
    ''' </summary>
    Public Function AddNewPage(exSheet As ExSheet, row As Integer, Optional interval As Boolean = True) As Integer

        Dim ret As Integer = Me.SetFooterLine(exSheet, row)
        ' The new page starts on the first row after the padding; the offset helpers measure their
        ' page end from here.
        Me.LastBreakRow = row + ret

        If Me.Mode = Modes.Output Then
            exSheet.Cell(row + ret, 0).Break = True
        End If

        Me.PageCnt += 1

        If Me.Mode = Modes.Output Then

            Dim height As Double = exSheet.XlBook.Pos(0, 0).RowHeight
            ' The template's first hedImgRowCnt rows are copied to the top of the new page and all
            ' given the height of row 0.
            exSheet.CopyRow(0, Me.hedImgRowCntValue, row + ret, True)
            exSheet.XlBook.Pos(0, row + ret, 0, row + ret + Me.hedImgRowCntValue - 1).RowHeight = height

            Me.SetHeaderLogo(exSheet, row + ret)

            If interval Then
                ' A blank row is inserted below the copied header; the row pushed down keeps its
                ' former height, and the new row takes the height of the template row just below
                ' the header.
                Dim interval_row As Integer = Me.hedImgRowCntValue + row + ret
                height = exSheet.XlBook.Pos(0, interval_row).RowHeight
                exSheet.InsertRow(interval_row, 1)
                exSheet.XlBook.Pos(0, interval_row + 1).RowHeight = height

                height = exSheet.XlBook.Pos(0, Me.hedImgRowCntValue).RowHeight
                exSheet.XlBook.Pos(0, interval_row, 0, interval_row + 1 - 1).RowHeight = height
            End If
        End If
        ret += hedImgRowCntValue
        If interval Then
            ret += Me.HedInterval
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Fills the current page with rows that take the height of the row above (row 0 when row is 0
    ''' or less) until row + added count is a multiple of PageRowCnt, then draws a double bottom
    ''' border across all PageCols columns of the last padded row. Example: row 47 with PageRowCnt
    ''' 50 adds three rows and underlines row 49; a row already on a multiple adds none and
    ''' underlines the row above it. In PageCnt mode rows are not inserted and no border is drawn,
    ''' but heights are still set and the count returned.
    ''' </summary>
    Private Function SetFooterLine(exSheet As ExSheet, row As Integer) As Integer
        If Me.Mode = Modes.Output Then
            exSheet.Activate()
        End If

        Dim addRowCnt As Integer = 0
        Dim height As Double
        If row <= 0 Then
            height = exSheet.XlBook.Pos(0, 0).RowHeight
        Else
            height = exSheet.XlBook.Pos(0, row - 1).RowHeight
        End If
        Do Until (row + addRowCnt) Mod Me.PageRowCnt = 0

            If Me.Mode = Modes.Output Then
                exSheet.InsertRow(row + addRowCnt, 1)
            End If

            exSheet.XlBook.Pos(0, row + addRowCnt).RowHeight = height
            addRowCnt += 1
        Loop

        If Me.Mode = Modes.Output Then
            For i As Integer = 0 To exSheet.PageCols - 1 Step 1
                exSheet.Cell(row + addRowCnt - 1, i).Attr.LineBottom(ExcelCreator6.xlBorderStyle.xlLineDouble, Color.Black)
            Next
        End If

        Return addRowCnt
    End Function


    ''' <summary>
    ''' Sums ColWidth over the column range, in either order, adds 0.71 per column and scales the
    ''' total by 6.9. Example: two columns of widths 10 and 12 give (22 + 1.42) × 6.9 ≈ 161.6.
    ''' </summary>
    Public Function GetCellWidth(exSheet As ExSheet, col As Integer, Optional col2 As Integer = -1) As Double
        Dim c1 As Integer = col
        Dim c2 As Integer = If(col2 = -1, col, col2)

        ' A reversed range is swapped: col 5 with col2 3 sums columns 3 to 5.
        If c1 > c2 Then
            c1 = c2
            c2 = col
        End If

        Dim width As Double = 0.0
        For i As Integer = c1 To c2 Step 1
            width += exSheet.Cell(0, i).ColWidth
        Next
        'excelのシート上のセル幅 + 余白
        width += 0.71 + (c2 - c1) * 0.71
        width = width * 6.9
        Return width
    End Function

    ''' <summary>
    ''' Sums RowHeight over the row range, in either order, and multiplies by 4/3, so two rows of
    ''' 13.5 give 36; SetImage and SetImageCenter compare this with GetCellWidth to size images.
    ''' </summary>
    Public Function GetCellHeight(exSheet As ExSheet, row As Integer, Optional row2 As Integer = -1) As Double
        Dim r1 As Integer = row
        Dim r2 As Integer = If(row2 = -1, row, row2)

        If r1 > r2 Then
            r1 = r2
            r2 = row
        End If

        Dim height As Double = 0.0
        For i As Integer = r1 To r2 Step 1
            height += exSheet.Cell(i, 0).RowHeight
        Next
        height *= 1.3333333333333333

        Return height
    End Function

    ''' <summary>
    ''' Places an image in the cell range from startCellKey to endCellKey, rows shifted by offsetRow
    ''' and each corner by its own offsets. The image is downsampled per Quarity, but sizes are
    ''' computed from the original width through ratio, so quality changes resolution and not the
    ''' placed size. The image passed in is disposed in every case, either by ChgImageQuarity or at
    ''' the end.
    ''' </summary>
    Public Sub SetImage(exSheet As ExSheet, startCellKey As Integer, endCellKey As Integer, offsetRow As Integer, imageValue As Image, Optional ByVal expansion As Boolean = False, Optional ByVal startRowOffset As Integer = 0, Optional ByVal startColOffset As Integer = 0, Optional ByVal endRowOffset As Integer = 0, Optional ByVal endColOffset As Integer = 0)
        If imageValue Is Nothing Then
            Exit Sub
        End If

        Dim originalWidth As Double = imageValue.Width
        Dim outputImage As Image = Me.ChgImageQuarity(imageValue)
        ' Example: Low quality turns a 1000-pixel width into 600, so ratio is about 1.667.
        Dim ratio As Double = originalWidth / outputImage.Width
        With exSheet
            Dim startRow As Integer = .GetRow(startCellKey) + offsetRow + startRowOffset
            Dim startCol As Integer = .GetCol(startCellKey) + startColOffset
            Dim endRow As Integer = .GetRow(endCellKey) + offsetRow + endRowOffset
            Dim endCol As Integer = .GetCol(endCellKey) + endColOffset

            .XlBook.DefFontPoint = 10.0
            Dim width As Double = Me.GetCellWidth(exSheet, startCol, endCol)
            Dim height As Double = Me.GetCellHeight(exSheet, startRow, endRow)
            ' Expansion scales the image to the largest size that fits both dimensions and centers
            ' it: a 200 × 100 image in a 400 × 300 area becomes 400 × 200, shifted down 50.
            If expansion Then
                Dim expansionRatio As Double = Math.Min(width / outputImage.Width, height / outputImage.Height)
                Dim imageW As Double = outputImage.Width * expansionRatio
                Dim imageH As Double = outputImage.Height * expansionRatio
                Dim shift_X As Double = (width - imageW) / 2.0
                Dim shift_Y As Double = (height - imageH) / 2.0
                .SetImageByAddress(startRow, startCol, endRow, endCol, outputImage, shift_X, shift_Y, imageW, imageH)
            Else
                ' Without expansion the image is only shrunk, never enlarged, and anchored at the
                ' top-left corner. Example: an original width of 1000 (600 after Low) in an area
                ' 500 wide with enough height gives shrinkRatio 0.5 and a placed width of 600 ×
                ' 1.667 × 0.5 = 500; an image that fits is placed at original size with scale
                ' ratio.
                Dim shrinkRatio As Double = Math.Min(width / (outputImage.Width * ratio), height / (outputImage.Height * ratio))
                If shrinkRatio < 1.0 Then
                    Dim imageW As Double = outputImage.Width * ratio * shrinkRatio
                    Dim imageH As Double = outputImage.Height * ratio * shrinkRatio
                    .SetImageByAddress(startRow, startCol, endRow, endCol, outputImage, 0.0, 0.0, imageW, imageH)
                Else
                    .SetImageByAddress(startRow, startCol, outputImage, 0.0, 0.0, ratio)
                End If

            End If
            .XlBook.DefFontPoint = 9.0
            outputImage.Dispose()
        End With

    End Sub

    ''' <summary>
    ''' Centers an image in a single cell at its own pixel size, or at imageWidth and imageHeight
    ''' when these are non-zero; a larger image gets negative offsets. Unlike SetImage, the image is
    ''' neither resized nor disposed.
    ''' </summary>
    Public Sub SetImageCenter(exSheet As ExSheet, cellKey As Integer, offsetRow As Integer, offsetCol As Integer, imageValue As Image, Optional imageWidth As Double = 0.0, Optional imageHeight As Double = 0.0)
        With exSheet
            Dim rowIndex As Integer = .GetRow(cellKey) + offsetRow
            Dim colIndex As Integer = .GetCol(cellKey) + offsetCol

            Dim areaWidth As Double = Me.GetCellWidth(exSheet, colIndex)
            Dim areaHeight As Double = Me.GetCellHeight(exSheet, rowIndex)
            Dim w As Double = If(imageWidth = 0.0, imageValue.Width, imageWidth)
            Dim h As Double = If(imageHeight = 0.0, imageValue.Height, imageHeight)
            Dim x As Double = (areaWidth - w) / 2.0
            Dim y As Double = (areaHeight - h) / 2.0

            .XlBook.DefFontPoint = 10.0
            .SetImageByAddress(rowIndex, colIndex, rowIndex, colIndex, imageValue, x, y, w, h)
            .XlBook.DefFontPoint = 9.0
        End With
    End Sub

    ''' <summary>
    ''' In PDF mode nothing is drawn: the page, or PageCnt when page is negative, is appended to
    ''' IsOutOfSpecPageIndexForPdf, which is created on first use. Otherwise the out-of-spec
    ''' resource is downsampled per Quarity and placed at the given cell so that it spans width.
    ''' </summary>
    Public Sub SetOutOfSpecImage(exSheet As ExSheet, rowIndex As Integer, colIndex As Integer, width As Integer, Optional page As Integer = -1)

        If Me.ProcessingMode = OutputMode.PDF Then
            If Me._IsOutOfSpecPageIndexForPdf Is Nothing Then
                Me._IsOutOfSpecPageIndexForPdf = New List(Of Integer)
            End If

            If page >= 0 Then
                Me._IsOutOfSpecPageIndexForPdf.Add(page)
            Else
                Me._IsOutOfSpecPageIndexForPdf.Add(Me.PageCnt)
            End If
            Exit Sub
        End If

        ' Correction 0.0 takes the factor from Quarity (0.6 Low, 0.8 Medium, none for High); below
        ' High the image is resized again toward the target width, and Low halves that rate.
        ' Example: a 400-pixel image at width 120 under Low becomes 240, then 240 × 0.25 = 60
        ' pixels, and the Excel scale is 120 / 60 = 2.
        Dim oosImage As Image = Me.ChgImageQuarity(My.Resources.Resources.OutOfSpec, 0.0)
        If Me.Quarity <> QuarityMode.High Then
            Dim quarityRate As Single = CSng(width / oosImage.Width)
            If Me.Quarity = QuarityMode.Low Then
                quarityRate *= CSng(0.5)
            End If
            oosImage = Me.ChgImageQuarity(oosImage, quarityRate)
        End If

        Dim scale As Double = width / (oosImage.Width)
        'excelの縮小率
        Dim excelScale As Double = scale

        ' The 48 rows from rowIndex are set to height 13.5 while the image is placed and then
        ' restored to their saved heights.
        Dim heightDic As New Dictionary(Of Integer, Double)
        For i = rowIndex To rowIndex + 47 Step 1
            heightDic.Add(i, exSheet.XlBook.Pos(0, i).RowHeight)
        Next
        exSheet.XlBook.Pos(0, rowIndex, 0, rowIndex + 47).RowHeight = 13.5
        exSheet.XlBook.DefFontPoint = 10.0
        exSheet.SetImageByAddress(rowIndex, colIndex, oosImage, 0.0, 0.0, excelScale)
        For Each item In heightDic
            exSheet.XlBook.Pos(0, item.Key).RowHeight = item.Value
        Next
        exSheet.XlBook.DefFontPoint = 9.0
        oosImage.Dispose()
    End Sub

    ''' <summary>
    ''' Resizes an image by correction, or by the Quarity factor when correction is 0.0, in which
    ''' case High returns the original untouched. The new bitmap's resolution is scaled by the same
    ''' factor, so the physical size is unchanged: 1000 pixels at 96 DPI become 600 pixels at 57.6
    ''' DPI, both about 10.4 inches. When a new image is made the original is disposed, so callers
    ''' must use only the returned image.
    ''' </summary>
    Public Function ChgImageQuarity(orgImage As Image, Optional ByVal correction As Single = 0.0) As Image
        If correction = 0.0 Then
            Select Case Me.Quarity
                Case QuarityMode.Low
                    correction = CSng(0.6)
                Case QuarityMode.Medium
                    correction = CSng(0.8)
                Case Else
                    Return orgImage
            End Select
        End If

        Dim newImage As New Bitmap(CInt(orgImage.Width * correction), CInt(orgImage.Height * correction))
        newImage.SetResolution(orgImage.HorizontalResolution * correction, orgImage.VerticalResolution * correction)
        Dim g As Graphics = Graphics.FromImage(newImage)
        g.DrawImage(orgImage, 0, 0, CInt(orgImage.Width * correction), CInt(orgImage.Height * correction))

        g.Dispose()
        orgImage.Dispose()

        Return newImage
    End Function

    ''' <summary>
    ''' Both convenience overloads use the first tubing system of TubingSystemList, this one with no
    ''' floor.
    ''' </summary>
    Public Function GetPage() As DrawingObj.SdoPage
        Return GetPage(TubingSystem, Nothing)
    End Function

    Public Function GetPage(floor As Floor) As DrawingObj.SdoPage
        Return GetPage(TubingSystem, floor)
    End Function

    ''' <summary>
    ''' Base versions return Nothing; derived sheets build the page to draw.
    ''' </summary>
    Public Overridable Function GetPage(ts As TubingSystem, floor As Floor) As DrawingObj.SdoPage
        Return Nothing
    End Function
    Public Overridable Function GetPage(ts As TubingSystem, floor As Floor, pageIndex As Integer) As DrawingObj.SdoPage
        Return Nothing
    End Function

    Public Overridable Function GetPage(pi As SystemDiaglamPrintItem) As DrawingObj.SdoPage
        Return Nothing
    End Function

    Public Function GetPageImage(page As DrawingObj.SdoPage, rectRegion As DrawingObj.SdoRectRegion) As Bitmap
        Return GetPageImage(TubingSystem, page, rectRegion)
    End Function

    ''' <summary>
    ''' 系統単位図イメージ取得
    ''' </summary>
    ''' <param name="ts"></param>
    ''' <param name="page"></param>
    ''' <param name="rectRegion"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPageImage(ts As TubingSystem, page As DrawingObj.SdoPage, rectRegion As DrawingObj.SdoRectRegion) As Bitmap
        ' Renders the part of a drawing page inside rectRegion to a white bitmap. The DPI follows
        ' Quarity (144, 200, 300) but is lowered so the bitmap stays within 3000 × 2500 pixels,
        ' with region units converted at 96 per inch. Example: a 1500 × 1000 region allows at most
        ' 192 DPI across and 240 down, so High drops to 192 and the bitmap is 3000 × 2000. The
        ' caller owns the returned bitmap.
        Dim dpi As Single = 144.0

        Select Case Me.Quarity
            Case QuarityMode.Medium
                dpi = 200.0
            Case QuarityMode.High
                dpi = 300.0
        End Select

        Dim dpi_X As Single = CSng(3000.0 / rectRegion.Width) * 96.0F
        Dim dpi_Y As Single = CSng(2500.0 / rectRegion.Height) * 96.0F
        If dpi > dpi_X OrElse dpi > dpi_Y Then
            dpi = Math.Min(dpi_X, dpi_Y)
        End If

        Dim img As Bitmap = New Bitmap(CInt(rectRegion.Width * (dpi / 96.0F)), CInt(rectRegion.Height * (dpi / 96.0F)))
        ' The page is drawn from a copy imported into a new page on the same root, and that copy
        ' is disposed after drawing.
        Dim tmpPage As New DrawingObj.SdoPage(page.Root)
        tmpPage.Import(page)

        Dim imageG As Graphics = Graphics.FromImage(img)
        imageG.Clear(Color.White)
        imageG.PageUnit = GraphicsUnit.Pixel

        Dim surface As New DrawingObj.SdoDeviceSurface(imageG, New SizeF(CInt(rectRegion.Width * (dpi / 96.0F)), CInt(rectRegion.Height * (dpi / 96.0F))))
        Dim device As New DrawingObj.SdoDevice(surface, False)
        device.ViewWorldSize = New DrawingObj.SdoSize(rectRegion.Width, rectRegion.Height)
        ' The view's top-left corner is (X1, Y2), so Y2 is the region's top edge.
        device.ViewWorldLeftTop = New DrawingObj.SdoPoint(rectRegion.X1, rectRegion.Y2)
        Dim args As New DrawingObj.SdoShapeDrawArgs(device)
        ' Print rendering without grid, paper or function points, with light paper colors and line
        ' widths drawn.
        args.ShapeColor = Color.Empty
        args.LineWidthDraw = True
        args.PaperColorRightDarkMode = DrawingObj.SdoColorRightDarkModes.Light
        args.GridDraw = False
        args.PrintMode = True
        args.PaperDraw = False
        args.FunctionPointsDraw = False
        tmpPage.Draw(args)

        ' Everything created for drawing is disposed; only the bitmap is returned.
        If args IsNot Nothing Then
            args.Dispose()
            args = Nothing
        End If
        If device IsNot Nothing Then
            device.Dispose()
        End If

        If surface IsNot Nothing Then
            surface.Dispose()
        End If


        If imageG IsNot Nothing Then
            imageG.Dispose()
        End If

        If tmpPage IsNot Nothing Then
            tmpPage.Dispose()
        End If

        Return img
    End Function

    ''' <summary>
    ''' Converts a region in points to a pixel rectangle at dpi, measuring the top edge Max(Y1, Y2)
    ''' down from srcSize.Height. When the paper image is taller or wider than srcSize at dpi, the
    ''' rectangle grows by the difference; a region of zero width or height yields the whole paper
    ''' image.
    ''' </summary>
    Private Function GetRect(paperImageSize As DrawingObj.SdoSize, srcSize As Size, rectRegion As DrawingObj.SdoRectRegion, dpi As Double) As Rectangle
        If rectRegion.Width = 0.0 OrElse rectRegion.Height = 0.0 Then
            Return New Rectangle(0, 0, CInt(paperImageSize.Width), CInt(paperImageSize.Height))
        Else
            Dim rect As New Rectangle(CInt(ConvertPointToPixel(Math.Min(rectRegion.X1, rectRegion.X2), dpi)), CInt(ConvertPointToPixel(srcSize.Height - Math.Max(rectRegion.Y1, rectRegion.Y2), dpi)), CInt(ConvertPointToPixel(rectRegion.Width, dpi)), CInt(ConvertPointToPixel(rectRegion.Height, dpi)))

            Dim iHeight As Integer = CInt(ConvertPointToPixel(srcSize.Height, dpi))
            If CInt(paperImageSize.Height) > iHeight Then
                rect.Height += CInt(paperImageSize.Height) - iHeight
            End If

            Dim iWidth As Integer = CInt(ConvertPointToPixel(srcSize.Width, dpi))
            If CInt(paperImageSize.Width) > iWidth Then
                rect.Width += CInt(paperImageSize.Width) - iWidth
            End If

            Return rect

        End If

    End Function

    ''' <summary>
    ''' Computes the region to print for a drawing page from the bounds of visible, non-empty
    ''' shapes, leaving out tube shapes not drawn as lines. A separate region, rect2, then widens or
    ''' replaces those bounds depending on the document's report background settings. The result is
    ''' at least 750 wide and 400 high, with a margin of 10 on every side.
    ''' </summary>
    Public Function GetShapesRect(shapes As DrawingObj.SdoShapeCollection, Optional ts As TubingSystem = Nothing, Optional floorKey As Integer = 0) As DrawingObj.SdoRectRegion
        Dim rect As New DrawingObj.SdoRectRegion
        Dim rect2 As New DrawingObj.SdoRectRegion

        rect.InitMaxMin()

        For Each shape As DrawingObj.SdoShape In shapes
            If shape.Layer.Visible = False Then Continue For

            If shape.RectRegion.Width = 0.0 AndAlso shape.RectRegion.Height = 0.0 Then Continue For

            If Tube.IsTubeShape(shape) AndAlso shape.LineDraw = False Then Continue For

            ' Layer keys carry the floor in their thousands (see SetLayerVisible), so this matches
            ' layer 500 on any floor; such shapes are not bounded, and only the first one's
            ' normalized region is kept as rect2.
            If shape.LayerKey Mod 1000 = 500 Then
                If rect2.Width = 0.0 AndAlso rect2.Height = 0.0 Then
                    rect2 = shape.RectRegion
                    rect2.Optimize()
                End If
                Continue For
            End If

            rect.AddMaxMin(shape.RectRegion)
        Next

        If ts Is Nothing Then
            ts = Me.TubingSystem
        End If

        ' With no shape bounded, the region falls back to the origin and the system's paper size,
        ' or to 0 without a system.
        If rect.X1 = Double.MaxValue Then rect.X1 = 0.0
        If rect.Y1 = Double.MaxValue Then rect.Y1 = 0.0
        If rect.X2 = Double.MinValue Then
            If ts Is Nothing Then
                rect.X2 = 0.0
            Else
                rect.X2 = ts.SdoPage.PaperSize.Width
            End If
        End If
        If rect.Y2 = Double.MinValue Then
            If ts Is Nothing Then
                rect.Y2 = 0.0
            Else
                rect.Y2 = ts.SdoPage.PaperSize.Height
            End If
        End If
        rect.Optimize()
        If rect2.Width <> 0.0 AndAlso rect2.Height <> 0.0 Then
            ' Without a document, rect2 widens the bounds only up to the next 200-unit grid line
            ' outside them. Example: X1 450 with rect2.X1 100 becomes Max(100, 400) = 400, and X2
            ' 930 with rect2.X2 1500 becomes Min(1500, 1000) = 1000. Values are rounded to whole
            ' numbers before the integer division.
            If Me._document Is Nothing Then
                '欠号の観は正規化
                If rect2.X1 < rect.X1 Then
                    rect.X1 = Math.Max(rect2.X1, (CLng(rect.X1) \ 200) * 200)
                End If
                If rect2.X2 > rect.X2 Then
                    rect.X2 = Math.Min(rect2.X2, (CLng(rect.X2) \ 200 + 1) * 200)
                End If
                If rect2.Y1 < rect.Y1 Then
                    rect.Y1 = Math.Max(rect2.Y1, (CLng(rect.Y1) \ 200) * 200)
                End If
                If rect2.Y2 > rect.Y2 Then
                    rect.Y2 = Math.Min(rect2.Y2, (CLng(rect.Y2) \ 200 + 1) * 200)
                End If
            Else
                Dim backgroundCollection As IEnumerable(Of VALVIRIO.SystemDrawing.Model.BackGroundObject) = Nothing
                Dim instDiagItems As IEnumerable(Of VALVIRIO.SystemDrawing.Model.InstrumentDiagram) = Nothing
                ' The background entry is looked up for the system and floor in drawing-area mode,
                ' or, with no system, for the instrument diagram whose TabName equals InstDiagName
                ' in instrument-area mode.
                If ts IsNot Nothing Then
                    backgroundCollection = Me._document.BackGroundCollection.Where(Function(item As VALVIRIO.SystemDrawing.Model.BackGroundObject) item.ToolMode = VALVIRIO.SystemDrawing.Model.GlobalModule.ToolMode.mode_DrawingArea AndAlso item.SystemKey = ts.Key AndAlso item.FloorKey = floorKey)
                Else
                    If Me.InstDiagName <> "" Then
                        instDiagItems = Me._document.InstDiaglams.Where(Function(item As VALVIRIO.SystemDrawing.Model.InstrumentDiagram) item.TabName = Me.InstDiagName)
                        If instDiagItems IsNot Nothing AndAlso instDiagItems.Count > 0 Then
                            backgroundCollection = Me._document.BackGroundCollection.Where(Function(item As VALVIRIO.SystemDrawing.Model.BackGroundObject) item.ToolMode = VALVIRIO.SystemDrawing.Model.GlobalModule.ToolMode.mode_InstrumentArea AndAlso item.SystemKey = instDiagItems.First.Key)
                        End If
                    End If
                End If

                ' No background entry, or one with the report background off, gets the same
                ' grid-limited widening.
                If backgroundCollection Is Nothing OrElse backgroundCollection.Count <= 0 OrElse backgroundCollection.First.IsReportBGOn = False Then
                    '欠号の観は正規化
                    If rect2.X1 < rect.X1 Then
                        rect.X1 = Math.Max(rect2.X1, (CLng(rect.X1) \ 200) * 200)
                    End If
                    If rect2.X2 > rect.X2 Then
                        rect.X2 = Math.Min(rect2.X2, (CLng(rect.X2) \ 200 + 1) * 200)
                    End If
                    If rect2.Y1 < rect.Y1 Then
                        rect.Y1 = Math.Max(rect2.Y1, (CLng(rect.Y1) \ 200) * 200)
                    End If
                    If rect2.Y2 > rect.Y2 Then
                        rect.Y2 = Math.Min(rect2.Y2, (CLng(rect.Y2) \ 200 + 1) * 200)
                    End If
                Else
                    Select Case backgroundCollection.First.ReportBGDrawType
                        Case ReportBGDrawType.ReportBGDrawTypeOff
                            '欠号の観は正規化
                            If rect2.X1 < rect.X1 Then
                                rect.X1 = Math.Max(rect2.X1, (CLng(rect.X1) \ 200) * 200)
                            End If
                            If rect2.X2 > rect.X2 Then
                                rect.X2 = Math.Min(rect2.X2, (CLng(rect.X2) \ 200 + 1) * 200)
                            End If
                            If rect2.Y1 < rect.Y1 Then
                                rect.Y1 = Math.Max(rect2.Y1, (CLng(rect.Y1) \ 200) * 200)
                            End If
                            If rect2.Y2 > rect.Y2 Then
                                rect.Y2 = Math.Min(rect2.Y2, (CLng(rect.Y2) \ 200 + 1) * 200)
                            End If
                        ' AllTS prints the whole original paper, or for an instrument diagram its
                        ' block counts × 200.
                        Case ReportBGDrawType.ReportBGDrawTypeAllTS
                            rect.X1 = 0.0
                            rect.Y1 = 0.0
                            If ts IsNot Nothing Then
                                rect.X2 = ts.SdoPage.PaperOriginalSize.Width
                                rect.Y2 = ts.SdoPage.PaperOriginalSize.Height
                            Else
                                If Me.InstDiagName <> "" Then
                                    rect.X2 = instDiagItems.First().BlockCountX * 200
                                    rect.Y2 = instDiagItems.First().BlockCountY * 200
                                End If
                            End If
                            rect.Optimize()
                        ' SameImage prints exactly rect2.
                        Case ReportBGDrawType.ReportBGDrawTypeSameImage
                            rect.X1 = rect2.X1
                            rect.X2 = rect2.X2
                            rect.Y1 = rect2.Y1
                            rect.Y2 = rect2.Y2
                        ' UserDraw prints the stored rectangle with only its left edge moved by
                        ' 200.
                        Case ReportBGDrawType.ReportBGDrawTypeUserDraw
                            rect = backgroundCollection.First.ReportBGRect
                            rect.X1 += 200.0
                        Case ReportBGDrawType.ReportBGDrawTypeSameImage_Around50pixel
                            '欠号の観は正規化
                            If rect2.X1 < rect.X1 Then
                                rect.X1 = Math.Max(rect2.X1, (CLng(rect.X1) \ 200) * 200)
                            End If
                            If rect2.X2 > rect.X2 Then
                                rect.X2 = Math.Min(rect2.X2, (CLng(rect.X2) \ 200 + 1) * 200)
                            End If
                            If rect2.Y1 < rect.Y1 Then
                                rect.Y1 = Math.Max(rect2.Y1, (CLng(rect.Y1) \ 200) * 200)
                            End If
                            If rect2.Y2 > rect.Y2 Then
                                rect.Y2 = Math.Min(rect2.Y2, (CLng(rect.Y2) \ 200 + 1) * 200)
                            End If

                            ' After the grid-limited step these checks extend each edge fully to
                            ' rect2, so the net result is the union of the bounds and rect2.
                            If rect2.X1 < rect.X1 Then
                                rect.X1 = rect2.X1
                            End If
                            If rect2.X2 > rect.X2 Then
                                rect.X2 = rect2.X2
                            End If
                            If rect2.Y1 < rect.Y1 Then
                                rect.Y1 = rect2.Y1
                            End If
                            If rect2.Y2 > rect.Y2 Then
                                rect.Y2 = rect2.Y2
                            End If
                        Case Else
                            '欠号の観は正規化
                            If rect2.X1 < rect.X1 Then
                                rect.X1 = Math.Max(rect2.X1, (CLng(rect.X1) \ 200) * 200)
                            End If
                            If rect2.X2 > rect.X2 Then
                                rect.X2 = Math.Min(rect2.X2, (CLng(rect.X2) \ 200 + 1) * 200)
                            End If
                            If rect2.Y1 < rect.Y1 Then
                                rect.Y1 = Math.Max(rect2.Y1, (CLng(rect.Y1) \ 200) * 200)
                            End If
                            If rect2.Y2 > rect.Y2 Then
                                rect.Y2 = Math.Min(rect2.Y2, (CLng(rect.Y2) \ 200 + 1) * 200)
                            End If
                    End Select
                End If
            End If
        End If
        ' Minimum size: a region 400 wide from X1 100 is stretched rightward to X2 850, and a
        ' short region is extended by lowering Y1; the margin then makes the first example 90 to
        ' 860.
        If rect.Width < 750.0 Then
            rect.X2 = rect.X1 + 750.0
        End If
        If rect.Height < 400.0 Then
            rect.Y1 = rect.Y2 - 400.0
        End If
        rect.X1 -= 10.0
        rect.Y1 -= 10.0
        rect.X2 += 10.0
        rect.Y2 += 10.0
        Return rect
    End Function

    ''' <summary>
    ''' Hook for derived sheets to draw over a printed page; the base does nothing.
    ''' </summary>
    Public Overridable Sub SetOverlapDraw(e As Printing.PrintPageEventArgs, printSpace As System.Drawing.RectangleF, drawingArea As System.Drawing.RectangleF)

    End Sub
    ''' <summary>
    ''' 72 points per inch: 144 pixels at 96 DPI are 108 points.
    ''' </summary>
    Private Function ConvertPixelToPoint(value As Integer, dpi As Double) As Double
        Return (value * 72) / dpi
    End Function

    ''' <summary>
    ''' Inverse of ConvertPixelToPoint: 72 points at 144 DPI are 144 pixels.
    ''' </summary>
    Private Function ConvertPointToPixel(value As Double, dpi As Double) As Double
        Return (value * dpi) / 72
    End Function

    ''' <summary>
    ''' Floor layers are keyed as layerKey + floor.Key × 1000, so layer 500 on floor 3 is 3500, the
    ''' Mod 1000 = 500 pattern GetShapesRect looks for. A missing layer is created only when it is
    ''' being made visible.
    ''' </summary>
    Public Sub SetLayerVisible(page As DrawingObj.SdoPage, layerKey As Integer, visible As Boolean, floor As Floor)
        If floor IsNot Nothing Then
            layerKey += floor.Key * 1000
        End If

        If visible AndAlso Not page.Layers.Contains(layerKey) Then
            page.Layers.Add(layerKey)
        End If

        page.Layers(layerKey).Visible = visible
    End Sub

    ''' <summary>
    ''' Loads the legend drawing from the XML at _sheetPagePath into a single new page built on the
    ''' document's root. An empty path or a file that fails to load leaves _legendPage as it was,
    ''' yet _isLoaded is set True in both cases.
    ''' </summary>
    Public Sub LoadLegend()
        If Me._sheetPagePath.Length = 0 Then
            _isLoaded = True
            Exit Sub
        End If

        Dim ex As Exception = Nothing

        'SDOPageの情報をＸＭＬから復元
        Dim doc As New XmlDocument
        Dim path As String = ""

        Dim ci As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        ' The current culture is switched to ja-JP while the XML is parsed and restored
        ' afterwards, so values in the file are read with that culture's formats whatever the
        ' user's settings.
        Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("ja-JP")

        Try
            doc.Load(_sheetPagePath)
        Catch ex1 As Exception
            ex = ex1
        End Try
        If ex Is Nothing = True Then
            Me._legendPage = New List(Of DrawingObj.SdoPage)

            Me._legendPage.Add(New DrawingObj.SdoPage(Me._document.SdoRoot))
            TubingSystem.InitializeSdoPage(_legendPage(0), False)
            If doc IsNot Nothing Then
                ' Only "Pages" elements are read into the legend page; an element that fails to
                ' load is skipped without error.
                For Each node As XmlElement In doc.DocumentElement.ChildNodes()
                    Try
                        Select Case node.Name
                            Case "Pages"
                                _legendPage(0).LoadXml(node, New DrawingObj.SdoReadXmlIOArgs(path))
                        End Select
                    Catch ex1 As Exception
                    End Try

                Next

            End If
        End If

        Globalization.CultureInfo.CurrentCulture = ci
        _isLoaded = True

    End Sub
    ''' <summary>
    ''' Base versions report no legend areas by returning False; derived sheets fill drawingArea and
    ''' legendArea.
    ''' </summary>
    Public Overridable Function GetLegendAreas(floor As Floor, graphArea As RectangleF, ByRef drawingArea As RectangleF, ByRef legendArea As List(Of RectangleF)) As Boolean
        Return False
    End Function

    Public Overridable Function GetLegendAreas(floor As Floor, pageIndex As Integer, graphArea As RectangleF, ByRef drawingArea As RectangleF, ByRef legendArea As List(Of RectangleF)) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Returns 0 for the "Central Controls", "Ventilators" and "ERV" systems and for single-floor
    ''' systems, otherwise the number of floors; without an argument it uses the sheet's first
    ''' tubing system.
    ''' </summary>
    Public Function GetFloorCnt(Optional ts As TubingSystem = Nothing) As Integer
        If ts Is Nothing Then
            ts = Me.TubingSystem
        End If

        If ts.Text = "Central Controls" Then
            Return 0
        End If
        If ts.Text = "Ventilators" Then
            Return 0
        End If
        If ts.Text = "ERV" Then
            Return 0
        End If
        If ts.FloorStructure = FloorStructureKey.SingleFloor Then
            Return 0
        End If

        Return ts.Floors.Count
    End Function

    ''' <summary>
    ''' When GetFloorCnt is 0 the list holds a single Nothing, so callers iterate once and pass no
    ''' floor; otherwise floors come highest elevation first.
    ''' </summary>
    Public Function GetFloors(Optional ts As TubingSystem = Nothing) As List(Of Floor)
        Dim resultList As New List(Of Floor)
        If ts Is Nothing Then
            ts = Me.TubingSystem
        End If

        If Me.GetFloorCnt(ts) = 0 Then
            resultList.Add(Nothing)
            Return resultList
        End If

        For Each item In ts.Floors.OrderByDescending(Function(x) x.Elevation)
            resultList.Add(item)
        Next

        Return resultList
    End Function

    Public Function GetFloorString(floor As Floor) As String
        Return "Floor" & ": " & floor.FloorName
    End Function

    ''' <summary>
    ''' Adds "Above Outdoor Unit" to the label whenever the elevation is non-zero.
    ''' </summary>
    Public Function GetElevationString(floor As Floor) As String

        Dim text As String = "Elevation" & ": "
        If floor.Elevation <> 0 Then
            text += "Above Outdoor Unit" & " "
        End If
        Dim mark As String = UnitSetting.PhysicalUnitLongText(Me._document.UnitSetting.GetUnitType(PhysicalUnitType.LengthUnit))
        ' Elevation is shown in the project's length unit with two decimals, 3.5 m as 3.50, followed by the length unit name.
        Return text & Me._document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.LengthUnit, floor.Elevation).ToString("0.00") & mark
    End Function

    ''' <summary>
    ''' Page counts are stored per system key and then per floor key; a missing system or floor
    ''' counts as 1 page. Without a floor the count of the first stored floor is returned, and an
    ''' empty entry also gives 1.
    ''' </summary>
    Public Function GetFloorPageCnt(ts As TubingSystem, Optional floor As Floor = Nothing) As Integer
        If _floorPageCnt.ContainsKey(ts.Key) = False Then Return 1

        Dim pageDic As Dictionary(Of Integer, Integer) = _floorPageCnt(ts.Key)
        If floor IsNot Nothing Then
            If pageDic.ContainsKey(floor.Key) = False Then Return 1

            Return pageDic(floor.Key)
        ElseIf pageDic.Count <= 0 Then
            Return 1
        End If

        Return pageDic(pageDic.Keys.First)
    End Function

    Public Function GetString(id As String) As String
        Return resource.GetString(id)
    End Function
    Public Function GetLanguage() As ResourceUtility.LanguageResources
        Return resource.GetLanguageResource()
    End Function

#Region "SDOPage Draw"
    ''' <summary>
    ''' Systems this sheet draws; TubingSystem returns the first element, or Nothing when the list
    ''' is empty.
    ''' </summary>
    Protected _tsList As New List(Of TubingSystem)
    Protected _isDraw As Boolean

    Public ReadOnly Property TubingSystem As TubingSystem
        Get
            If _tsList.Count <= 0 Then Return Nothing
            Return _tsList(0)
        End Get
    End Property

    Public ReadOnly Property TubingSystemList As List(Of TubingSystem)
        Get
            Return _tsList
        End Get
    End Property

    Protected _floorList As New Dictionary(Of Integer, List(Of Floor))
    Public ReadOnly Property FloorList As Dictionary(Of Integer, List(Of Floor))
        Get
            Return _floorList
        End Get
    End Property

    ''' <summary>
    ''' Outer key is a system Key, inner key a floor Key, and the value the page count read by
    ''' GetFloorPageCnt.
    ''' </summary>
    Protected _floorPageCnt As New Dictionary(Of Integer, Dictionary(Of Integer, Integer))
    Public ReadOnly Property FloorPageCnt As Dictionary(Of Integer, Dictionary(Of Integer, Integer))
        Get
            Return _floorPageCnt
        End Get
    End Property

    Protected _isPageBreak As Boolean = False
    Public Property IsPageBreak As Boolean
        Get
            Return _isPageBreak
        End Get
        Set(ByVal value As Boolean)
            _isPageBreak = value
        End Set
    End Property

    Protected _piList As New List(Of SystemDiaglamPrintItem)
    Public ReadOnly Property SystemDiaglamPrintItemList As List(Of SystemDiaglamPrintItem)
        Get
            Return _piList
        End Get
    End Property

    ''' <summary>
    ''' Used by GetShapesRect, when no system is given, to find the instrument diagram by TabName.
    ''' </summary>
    Protected _instDiagName As String = ""
    Public ReadOnly Property InstDiagName As String
        Get
            Return _instDiagName
        End Get
    End Property

    ''' <summary>
    ''' When True, InitializeSheet leaves an A3 paper kind unapplied.
    ''' </summary>
    Public ReadOnly Property IsDraw As Boolean
        Get
            Return _isDraw
        End Get
    End Property

    ''' <summary>
    ''' Legend XML path read by LoadLegend; empty means no legend is loaded.
    ''' </summary>
    Protected _sheetPagePath As String = ""
    Protected _legendPage As List(Of DrawingObj.SdoPage) = Nothing
    Public ReadOnly Property LegendPage As List(Of DrawingObj.SdoPage)
        Get
            Return Me._legendPage
        End Get
    End Property

    Private _isNewPageLegendPDF As Boolean = False
    Public Property IsNewPageLegendPDF As Boolean
        Get
            Return _isNewPageLegendPDF
        End Get
        Set(ByVal value As Boolean)
            _isNewPageLegendPDF = value
        End Set
    End Property

    ''' <summary>
    ''' SdoPageCount reports 1 while this is 0 or less.
    ''' </summary>
    Protected _sdoPageCount As Integer = -1
    Public ReadOnly Property SdoPageCount As Integer
        Get
            If Me._sdoPageCount <= 0 Then
                Return 1
            Else
                Return Me._sdoPageCount
            End If
        End Get
    End Property

    Protected _drawSdoPageIndex As Integer = 0
    Public Property DrawSdoPageIndex As Integer
        Get
            Return Me._drawSdoPageIndex
        End Get
        Set(ByVal value As Integer)
            Me._drawSdoPageIndex = value
        End Set
    End Property

    Public Structure PDFAddImageInfo
        Public Image As String
        Public Page As Integer
        Public Orient As OrientationMode
        Public Sub New(ByVal image As String, ByVal page As Integer, ByVal orient As OrientationMode)
            Me.Image = image
            Me.Page = page
            Me.Orient = orient
        End Sub
    End Structure

    Public Structure ImageInfo

        Public Padding As System.Windows.Forms.Padding
        Public ImagePath As String
        Public Sub New(ByVal padding As System.Windows.Forms.Padding, ByVal imagePath As String)
            Me.Padding = padding
            Me.ImagePath = imagePath
        End Sub
    End Structure

    ''' <summary>
    ''' Set True by LoadLegend and cleared by Dispose.
    ''' </summary>
    Protected _isLoaded As Boolean = False
#End Region

    ''' <summary>
    ''' Disposes each loaded legend page and clears the list and the loaded flag, so LoadLegend can
    ''' fill them again.
    ''' </summary>
    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        If _legendPage IsNot Nothing Then
            For Each item In _legendPage
                item.Dispose()
            Next
            _legendPage = Nothing
        End If
        Me._isLoaded = False
    End Sub

#End Region

End Class
