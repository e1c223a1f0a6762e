' Shows a page-by-page preview of a report PDF produced by the owning print dialog, and lets the
' user print it or save it as a PDF depending on the output mode. On Shown, a uniquely named temp
' directory is made, the dialog writes the PDF into it, Aspose loads it, and page 1 is displayed.
' Each page is rendered to a PNG, cached as a temp file keyed by page number, and wrapped in a
' one-page C1 print document sized to that image, so the preview control holds one page at a time.
' All page changes go through the CurrentPageNumber setter, which swaps the document and refreshes
' the toolbar and zoom checks. On close, the shown document, cached PNGs, loaded PDF and temp
' directory are released and the window bounds saved.
Imports System.IO
Imports System.Drawing.Imaging

Partial Public Class PrintPreviewDialog
    Inherits DialogBase

    ''' <summary>
    ''' File name, without extension, of the PDF written inside the temp directory.
    ''' </summary>
    Private Const outputFileTitle As String = "Report"
    Private Const pdfImageResolution As Integer = 200

#Region "Constructor"

    Private _outputMode As VALVIRIO.SystemDrawing.Model.GlobalModule.OutputMode = 0
    Private _printDialog As PrintDialog = Nothing

    Public Sub New(root As VALVIRIO.SystemDrawing.Root,
                   outputMode As VALVIRIO.SystemDrawing.Model.GlobalModule.OutputMode,
                   printDialog As PrintDialog)
        MyBase.New(root, True)
        InitializeComponent()
        InitializeForm()

        Me._document = root.ActiveDocument
        ' Mode 0 shows only the print button and mode 2 only the PDF save button; any other value
        ' shows neither.
        _outputMode = outputMode
        _printDialog = printDialog
        If outputMode = 0 Then
            Text = Me.getString("D0001F0029") & Me.getString("D0013F0021") 'Print Preview
        Else
            Text = Me.getString("D0001F0282") & Me.getString("D0013F0021")   'PDFファイル出力プレビュー
        End If
        printButton.Visible = (_outputMode = 0)
        pdfOutputButton.Visible = (_outputMode = 2)
        printPreview.PreviewPane.ContextMenuStrip = Nothing
    End Sub

#End Region

#Region "Private Properties"

    ''' <summary>
    ''' Maps a page number to the temp PNG already rendered for it, so returning to a page reads
    ''' that file instead of rendering the PDF page again.
    ''' </summary>
    Private _pageImagePathDic As New Dictionary(Of Integer, String)
    Private _currentPageNumber As Integer = 0
    ''' <summary>
    ''' Image behind the document now in the preview; kept so it can be disposed when the page
    ''' changes or the form closes.
    ''' </summary>
    Private _pageImage As Image = Nothing

    Private Property GenerateTempDirPath As String = Nothing
    Private Property GenerateTempPdfPath As String = Nothing
    Private Property PdfDocument As Aspose.Pdf.Document = Nothing

    Private Property CurrentPageNumber As Integer
        Get
            Return _currentPageNumber
        End Get
        Set(value As Integer)
            ' Ignores the same page and anything outside 1..page count, e.g. Prev on page 1 of 3
            ' asks for 0 and nothing happens. The equality test runs first, so an unchanged value
            ' never touches PdfDocument.
            If Not Me._currentPageNumber = value AndAlso
               value >= 1 AndAlso value <= Me.PdfDocument.Pages.Count Then
                Dim oldCursor = Me.Cursor
                Me.Cursor = Cursors.WaitCursor
                Me._currentPageNumber = value
                'ドキュメント更新
                DisposeDocument(Me.printPreview)
                Me.printPreview.Document = Me.GetPageDocument(value)
                '関連コントロールをアップデート
                Me.UpdatePageControls()
                Me.UpdateZoomControls()
                Me.Cursor = oldCursor
            End If
        End Set
    End Property

#End Region

#Region "Methods"
    Private Function GenerateTempFiles() As Boolean
        GenerateTempDirPath = Nothing
        Try
            ' GetTempFileName creates an empty file with a unique name, e.g. tmp1A2B.tmp. Its name
            ' gives a collision-free directory tmp1A2B.dir beside it, after which the placeholder
            ' file is deleted.
            Dim tempFilePath As String = IO.Path.GetTempFileName()
            Me.GenerateTempDirPath =
                IO.Path.Combine(IO.Path.GetDirectoryName(tempFilePath),
                                IO.Path.GetFileNameWithoutExtension(tempFilePath) & ".dir")
            IO.Directory.CreateDirectory(Me.GenerateTempDirPath)
            IO.File.Delete(tempFilePath)
        Catch ex As Exception
            Return False
        End Try
        ' E.g. ...\tmp1A2B.dir\Report.pdf. The print dialog writes the PDF there, and its result
        ' decides whether me_Shown keeps the form open.
        Me.GenerateTempPdfPath = IO.Path.Combine(Me.GenerateTempDirPath, outputFileTitle & ".pdf")
        Return _printDialog.GeneratePdfForPrint(Me, Me.GenerateTempPdfPath)
    End Function
    Private Function LoadPdf(pdfPath As String) As Aspose.Pdf.Document
        Dim pdfDoc As Aspose.Pdf.Document = Nothing
        Try
            ' Any load failure yields Nothing, so me_Shown shows no page and the toolbar stays
            ' disabled.
            pdfDoc = New Aspose.Pdf.Document(pdfPath)
        Catch ex As Exception
        End Try
        Return pdfDoc
    End Function
#End Region

#Region "doc"

#Region "Private Method"

    ''' <summary>
    ''' ドキュメント破棄
    ''' </summary>
    ''' <param name="printPreviewCtrl">PrintPreviewコントロール</param>
    ''' <remarks></remarks>
    Private Sub DisposeDocument(printPreviewCtrl As C1.Win.C1Preview.C1PrintPreviewControl)
        Dim printDoc = TryCast(printPreviewCtrl.Document, C1.C1Preview.C1PrintDocument)
        printPreviewCtrl.Document = Nothing
        If Not IsNothing(printDoc) Then
            printDoc.Dispose()
            printDoc = Nothing
        End If
        If Not IsNothing(_pageImage) Then
            _pageImage.Dispose()
            _pageImage = Nothing
        End If
    End Sub
    ''' <summary>
    ''' 該当ページのドキュメント取得
    ''' </summary>
    ''' <param name="pageNumber">ページNo.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPageDocument(pageNumber As Integer) As C1.C1Preview.C1PrintDocument
        Dim pageImage As Image = Nothing
        ' A cached page is read fully into memory, so the temp file itself is not held open by the
        ' image.
        If _pageImagePathDic.ContainsKey(pageNumber) Then
            Try
                Dim imagePath = _pageImagePathDic.Item(pageNumber)
                Dim memStream = New MemoryStream(IO.File.ReadAllBytes(imagePath))
                ' The image reads from its stream as long as it lives, so the stream stays open.
                pageImage = Image.FromStream(memStream)
            Catch ex As Exception
            End Try
        Else
            pageImage = Me.PdfPageToImage(Me.PdfDocument.Pages.Item(pageNumber), pdfImageResolution)
            ' Page PNGs get their own temp files outside the temp directory, which is why
            ' me_Closed deletes each one before removing the directory.
            Dim imagePath = Path.GetTempFileName()
            _pageImagePathDic.Add(pageNumber, imagePath)
            Try
                pageImage.Save(imagePath, ImageFormat.Png)
            Catch ex As Exception
            End Try
        End If
        ' Stored so the next DisposeDocument call frees it with the document that displays it.
        _pageImage = pageImage
        Return Me.ImageToPrintDocument(pageImage)
    End Function
    ''' <summary>
    ''' PdfPage→Image変換
    ''' </summary>
    ''' <param name="pdfPage">Pdfページ</param>
    ''' <param name="imageResolution">イメージ解像度</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PdfPageToImage(pdfPage As Aspose.Pdf.Page, imageResolution As Integer) As Image
        Dim pageImage As Image = Nothing
        ' Renders PDF pages to PNG bitmaps at a fixed DPI through Aspose's device API, into a
        ' memory stream.
        Dim resolution = New Aspose.Pdf.Devices.Resolution(pdfImageResolution)
        Dim converter = New Aspose.Pdf.Devices.PngDevice(resolution)
        Try
            Dim memStream = New IO.MemoryStream()
            ' As above, the stream stays open for the image.
            converter.Process(pdfPage, memStream)
            pageImage = Image.FromStream(memStream)
            Select Case pdfPage.Rotate
                Case Aspose.Pdf.Rotation.on90
                Case Aspose.Pdf.Rotation.on180
                Case Aspose.Pdf.Rotation.on270
            End Select
        Catch ex As Exception
        End Try
        Return pageImage
    End Function
    ''' <summary>
    ''' Image→ドキュメント化
    ''' </summary>
    ''' <param name="image">Image</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ImageToPrintDocument(image As Image) As C1.C1Preview.C1PrintDocument
        Dim printDocument = New C1.C1Preview.C1PrintDocument
        Dim marginZero = New C1.C1Preview.Unit(0, C1.C1Preview.UnitTypeEnum.Pixel)
        'Unitへの転換式：Pixcel / 96 = Inc
        Try
            ' Page size in inches is pixels divided by the image's DPI, e.g. 1700 px at 200 dpi
            ' gives 8.5 in. Width and height come straight from the image, so orientation follows
            ' the image.
            Dim paperWidth = New C1.C1Preview.Unit(image.Width / image.HorizontalResolution, C1.C1Preview.UnitTypeEnum.Inch)
            Dim paperHeight = New C1.C1Preview.Unit(image.Height / image.VerticalResolution, C1.C1Preview.UnitTypeEnum.Inch)
            With printDocument
                .PageLayout.PageSettings.SetPaperSizes(paperWidth, paperHeight)
                .PageLayout.PageSettings.Landscape = False
                ' Zero margins make the image start at the page corner and fill the page exactly.
                .PageLayout.PageSettings.TopMargin = marginZero
                .PageLayout.PageSettings.BottomMargin = marginZero
                .PageLayout.PageSettings.LeftMargin = marginZero
                .PageLayout.PageSettings.RightMargin = marginZero
                .StartDoc()
                ' Draws the image at the top-left corner inside StartDoc/EndDoc. Exceptions from
                ' sizing or rendering are swallowed, so a document object is still returned.
                .RenderDirectImage(marginZero, marginZero, image, Nothing, Nothing,
                                   New C1.C1Preview.ImageAlign(C1.C1Preview.ImageAlignHorzEnum.Left,
                                                               C1.C1Preview.ImageAlignVertEnum.Top,
                                                               True, True, False, False, False))
                .EndDoc()
            End With
        Catch ex As Exception
        End Try
        Return printDocument
    End Function

#End Region
#End Region

#Region "View"

#Region "Private Method"

    ''' <summary>
    ''' ページコントロールアップデート
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdatePageControls()
        ' The toolbar is usable only once a PDF has loaded; otherwise the labels and buttons are
        ' left as they are.
        toolStrip.Enabled = Not Me.PdfDocument Is Nothing
        If toolStrip.Enabled Then
            pageOfMaxLabel.Text = "/ " & Me.PdfDocument.Pages.Count.ToString()
            pageNumberTextBox.Text = CurrentPageNumber.ToString()
            ' First/Prev are enabled above page 1, Next/Last below the last page; with one page
            ' all four are off.
            goFirstButton.Enabled = CurrentPageNumber > 1
            goPrevButton.Enabled = CurrentPageNumber > 1
            goNextButton.Enabled = CurrentPageNumber < PdfDocument.Pages.Count
            goLastButton.Enabled = CurrentPageNumber < PdfDocument.Pages.Count
        End If
    End Sub
    ''' <summary>
    ''' ズームコントロール更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateZoomControls()
        If toolStrip.Enabled Then
            ' Clears every check first, so at most one factor item and one mode item end up
            ' checked.
            Dim zoomItems() As ToolStripMenuItem = {zoom500, zoom200, zoom150, zoom100, zoom75, zoom50, zoom25, zoom10}
            For Each item In zoomItems
                item.Checked = False
            Next
            zoomActualSize.Checked = False
            zoomPageWidth.Checked = False
            zoomFullPage.Checked = False

            ' Factor 1.5 becomes "150", which matches the "150%" item once its % is removed. A
            ' factor with no item, e.g. from a fit mode, checks no factor item, and only the first
            ' match is checked.
            Dim zoomFactor As String = (printPreview.PreviewPane.ZoomFactor * 100).ToString()
            For Each item In zoomItems
                If item.Text.Replace("%", "") = zoomFactor Then
                    item.Checked = True
                    Exit For
                End If
            Next

            Select Case printPreview.PreviewPane.ZoomMode
                Case C1.Win.C1Preview.ZoomModeEnum.ActualSize
                    zoomActualSize.Checked = True
                Case C1.Win.C1Preview.ZoomModeEnum.PageWidth
                    zoomPageWidth.Checked = True
                Case C1.Win.C1Preview.ZoomModeEnum.WholePage
                    zoomFullPage.Checked = True
            End Select
        End If
    End Sub
    ''' <summary>
    ''' ページ入力チェック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ValidatedPageNumberText()
        Dim newPageNumber As Integer = 0
        ' Text that does not parse, or a page out of range rejected by the setter, leaves the page
        ' unchanged. The box is then rewritten with the current page either way.
        If Integer.TryParse(pageNumberTextBox.Text, newPageNumber) Then
            Me.CurrentPageNumber = newPageNumber
        End If
        pageNumberTextBox.Text = Me.CurrentPageNumber.ToString()
    End Sub

#End Region

#Region "Form Event"

    Private Sub me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Restores saved size and location, then keeps the window inside the screen. The toolbar
        ' stays disabled until a PDF is loaded in me_Shown.
        MyBase.Size = _root.AppConfig.GetFormSize(Me)        'Formサイズ(復元)
        MyBase.Location = _root.AppConfig.GetFormLocation(Me) 'Form表示位置(復元)
        _root.AppConfig.SetFormPosInScreen(Me)               '位置調整(Screen内に表示される)
        toolStrip.Enabled = False
    End Sub
    ''' <summary>
    ''' [Show]イベント
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    ''' <remarks></remarks>
    Private Sub me_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.MaximizeBox = True

        ' If the temp directory or the PDF cannot be made, the form closes at once. A PDF that
        ' fails to load leaves it open with nothing shown.
        If Me.GenerateTempFiles Then
            Me.PdfDocument = Me.LoadPdf(Me.GenerateTempPdfPath)
            If Not Me.PdfDocument Is Nothing Then
                Me.CurrentPageNumber = 1
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub me_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Releases the displayed document and image before their cached PNG files are deleted.
        ' Failed deletes are ignored so cleanup continues.
        DisposeDocument(Me.printPreview)
        For Each imagePath As String In _pageImagePathDic.Values
            Try
                IO.File.Delete(imagePath)
            Catch ex As Exception
            End Try
        Next
        ' The loaded PDF is disposed before the directory that holds its file is deleted.
        If Not Me.PdfDocument Is Nothing Then
            Me.PdfDocument.Dispose()
            Me.PdfDocument = Nothing
        End If
        Try
            If IO.Directory.Exists(Me.GenerateTempDirPath) Then
                IO.Directory.Delete(Me.GenerateTempDirPath, True)
            End If
        Catch ex As Exception
        End Try
        ' Saves the window bounds that me_Load restores next time.
        _root.AppConfig.SetFormBounds(Me)
    End Sub

#End Region

#Region "Command Button"

    Private Sub printButton_Click(sender As Object, e As EventArgs) Handles printButton.Click
        ' Printing and saving both use the PDF already generated in the temp directory rather than
        ' producing a new one.
        Me._printDialog.PrintReport(Me, Me.GenerateTempPdfPath)
    End Sub
    Private Sub pdfOutputButton_Click(sender As Object, e As EventArgs) Handles pdfOutputButton.Click
        Me._printDialog.SavePDF(Me, Me.GenerateTempPdfPath)
    End Sub

#Region "zoom"

    Private Sub zoomFactor_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles zoom500.Click, zoom200.Click, zoom150.Click,
            zoom100.Click, zoom75.Click, zoom50.Click, zoom25.Click, zoom10.Click
        ' The factor comes from the menu text, e.g. "75%" becomes 75 / 100 = 0.75.
        Dim factor As Double = Double.Parse(DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Text.Replace("%", "")) / 100.0
        Me.printPreview.PreviewPane.ZoomFactor = factor
        UpdateZoomControls()
    End Sub
    Private Sub zoomActualSize_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles zoomActualSize.Click
        ' Actual-size and page-width modes scroll back to the top after changing zoom; whole-page
        ' mode fits the page and does not.
        Me.printPreview.PreviewPane.ZoomMode = C1.Win.C1Preview.ZoomModeEnum.ActualSize
        Me.printPreview.PreviewPane.DoScrollUp()
        UpdateZoomControls()
    End Sub
    Private Sub zoomPageWidth_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles zoomPageWidth.Click
        Me.printPreview.PreviewPane.ZoomMode = C1.Win.C1Preview.ZoomModeEnum.PageWidth
        Me.printPreview.PreviewPane.DoScrollUp()
        UpdateZoomControls()
    End Sub
    Private Sub zoomFullPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles zoomFullPage.Click
        Me.printPreview.PreviewPane.ZoomMode = C1.Win.C1Preview.ZoomModeEnum.WholePage
        UpdateZoomControls()
    End Sub

#End Region

#Region "page"

    Private Sub goFirstButton_Click(sender As Object, e As EventArgs) Handles goFirstButton.Click
        Me.CurrentPageNumber = 1
    End Sub
    Private Sub goPrevButton_Click(sender As Object, e As EventArgs) Handles goPrevButton.Click
        ' Stepping past either end is ignored by the setter's range check.
        Me.CurrentPageNumber -= 1
    End Sub
    Private Sub pageNumberTextBox_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles pageNumberTextBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            ValidatedPageNumberText()
        End If
    End Sub
    ''' <summary>
    ''' Enter, Validated and LostFocus can all fire for one edit. Repeat calls do nothing, because
    ''' the setter ignores an unchanged page.
    ''' </summary>
    Private Sub pageNumberTextBox_Validated(sender As Object, e As EventArgs) Handles pageNumberTextBox.Validated, pageNumberTextBox.LostFocus
        ValidatedPageNumberText()
    End Sub
    Private Sub goNextButton_Click(sender As Object, e As EventArgs) Handles goNextButton.Click
        Me.CurrentPageNumber += 1
    End Sub
    Private Sub goLastButton_Click(sender As Object, e As EventArgs) Handles goLastButton.Click
        ' Aspose page numbering starts at 1, so the page count is also the last page number.
        Me.CurrentPageNumber = PdfDocument.Pages.Count
    End Sub
    Private Sub previewCancelButton_Click(sender As Object, e As EventArgs) Handles previewCancelButton.Click
        Me.Close()
    End Sub

#End Region

#End Region

#End Region

End Class
