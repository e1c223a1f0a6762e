' Uses Aspose.Cells to convert a workbook file to PDF and to set page fitting and worksheet
' protection. Each helper either works on a Workbook the caller passes in, leaving saving and
' disposal to the caller, or opens the book from the given path itself. When it opens the book
' itself, it saves the book back to that same path and disposes it. SavePdf hands its open book to
' SetFitToPage, and SetFitToPage hands it on to SetBookProtect when a password is given, so one
' load serves every step.
Imports Aspose.Cells

''' <summary>
''' レポート 'Aspose.Cells' 共通処理
'''</summary>
Public Class ReportAsposeCellsTools

    ''' <summary>
    ''' ExcelファイルをPDFに変換
    ''' </summary>
    ''' <param name="excelBookPath">出力するExcelファイル名</param>
    ''' <param name="pdfFileName">出力するPDFファイル名</param>
    ''' <param name="isLowQuality">最高解像度で出力する印刷品質を指定します。 trueは印刷品質低、 falseは印刷品質高</param>
    ''' <param name="includeDocumentProperty">ドキュメントのプロパティが含まれているかどうかを示します。</param>
    ''' <param name="sheetsFitToPage">ページに合わせるシート{シート名, {幅ページ数,高さページ数}}</param>
    Public Shared Sub SavePdf(
            ByVal excelBookPath As String,
            ByVal pdfFileName As String,
            ByVal isLowQuality As Boolean,
            ByVal includeDocumentProperty As Boolean,
            Optional ByVal sheetsFitToPage As Dictionary(Of String, Integer()) = Nothing)

        Dim workBook As Workbook = New Workbook(excelBookPath)

        Try
            ' ブックに合わせるシート対象
            If sheetsFitToPage IsNot Nothing AndAlso sheetsFitToPage.Count > 0 Then
                ' Because the open book is passed in, SetFitToPage neither reopens nor saves the
                ' file, and the empty password skips protection. The fitting therefore affects
                ' only the PDF, and the Excel file on disk is left as it was.
                SetFitToPage("", sheetsFitToPage, workBook, "")
            End If

            ' PDF変換オプションを設定
            Dim pdfSaveOptions As PdfSaveOptions = New PdfSaveOptions(SaveFormat.Pdf)

            ' PDF最適化タイプ
            If isLowQuality Then
                ' The low-quality flag selects size-minimizing optimization; otherwise standard
                ' optimization is used.
                pdfSaveOptions.OptimizationType = Aspose.Cells.Rendering.PdfOptimizationType.MinimumSize
            Else
                pdfSaveOptions.OptimizationType = Aspose.Cells.Rendering.PdfOptimizationType.Standard
            End If
            ' The image format, compression and PDF/A-1a compliance are the same for every
            ' conversion, whatever the flags.
            pdfSaveOptions.ImageType = Drawing.Imaging.ImageFormat.Emf
            pdfSaveOptions.PdfCompression = Aspose.Cells.Rendering.PdfCompressionCore.Lzw

            ' PDF/Aファイルの標準 (1a) に準拠するようにPDFファイル適合規定を指定
            pdfSaveOptions.Compliance = Aspose.Cells.Rendering.PdfCompliance.PdfA1a

            ' PDFに変換する
            workBook.Save(pdfFileName, pdfSaveOptions)

        Finally
            ' The workbook is disposed even when fitting or saving throws.
            workBook.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' シートをページ数に合わせる
    ''' </summary>
    ''' <param name="excelBookPath">出力するExcelファイル名</param>
    ''' <param name="sheetsFitToPage">ページに合わせるシート{シート名, {幅ページ数,高さページ数}}</param>
    ''' <param name="workBook">対象 workBook</param>
    Public Shared Sub SetFitToPage(
            ByVal excelBookPath As String,
            ByVal sheetsFitToPage As Dictionary(Of String, Integer()),
            Optional ByVal workBook As Workbook = Nothing,
            Optional ByVal password As String = "")

        ' True only when this method opened the book itself, in which case it also saves and
        ' disposes it; a caller-supplied book is never saved or disposed here.
        Dim lastSave As Boolean = False

        Try

            ' 対象 workBook がない場合はファイルから開く
            If workBook Is Nothing Then
                workBook = New Workbook(excelBookPath)
                lastSave = True
            End If

            ' ブックに合わせるシート対象
            If sheetsFitToPage IsNot Nothing Then

                Dim pageSetup As PageSetup
                Dim worksheet As Worksheet
                For Each keySheetName As String In sheetsFitToPage.Keys

                    ' A sheet name with no matching worksheet yields Nothing and is skipped
                    ' without error.
                    worksheet = workBook.Worksheets(keySheetName)
                    If worksheet IsNot Nothing Then

                        pageSetup = worksheet.PageSetup

                        ' 幅、高さページ数
                        pageSetup.FitToPagesWide = sheetsFitToPage(keySheetName)(0)
                        ' Each array needs at least two elements, width first. For example,
                        ' {"Sheet1", {1, 2}} fits Sheet1 to 1 page wide and 2 pages tall, and a
                        ' shorter array throws an index error.
                        pageSetup.FitToPagesTall = sheetsFitToPage(keySheetName)(1)
                    End If
                Next
            End If

            ' Protection is applied to the same in-memory book before the save below, so a
            ' self-opened file is written once, already fitted and protected. SetBookProtect
            ' receives the book and therefore does not save it.
            If Not String.IsNullOrEmpty(password) Then
                ' ブックを保護
                SetBookProtect("", password, workBook)
            End If

            If lastSave Then
                ' 保存
                workBook.Save(excelBookPath)
            End If

        Catch ex As Exception
            ' Rethrows unchanged, and the Finally block still disposes a self-opened book.
            Throw

        Finally
            ' If opening the file threw, lastSave is still False, so Dispose is never called on
            ' Nothing.
            If lastSave Then
                workBook.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' シートをページ数に合わせてブック保護する
    ''' </summary>
    ''' <param name="excelBookPath">出力するExcelファイル名</param>
    ''' <param name="sheetsFitToPage">ページに合わせるシート{シート名, {幅ページ数,高さページ数}}</param>
    ''' <param name="password">パスワード</param>
    Public Shared Sub SetFitToPageAndProtect(
            ByVal excelBookPath As String,
            ByVal sheetsFitToPage As Dictionary(Of String, Integer()),
            ByVal password As String)

        ' Passing Nothing makes SetFitToPage open, fit, protect and save the file in place.
        SetFitToPage(excelBookPath, sheetsFitToPage, Nothing, password)

    End Sub

    ''' <summary>
    ''' ブック保護する
    ''' </summary>
    ''' <param name="excelBookPath">出力するExcelファイル名</param>
    ''' <param name="password">パスワード</param>
    ''' <param name="workBook">対象 workBook</param>
    Public Shared Sub SetBookProtect(
            ByVal excelBookPath As String,
            ByVal password As String,
            Optional ByVal workBook As Workbook = Nothing)

        Dim lastSave As Boolean = False

        Try

            ' 対象 workBook がない場合はファイルから開く
            If workBook Is Nothing Then
                workBook = New Workbook(excelBookPath)
                lastSave = True
            End If

            ' すべてのシートを保護に設定する
            For Each sheet As Worksheet In workBook.Worksheets
                sheet.Protect(ProtectionType.All, password, Nothing)
            Next

            ' Only a self-opened book is saved, back to the path it was read from.
            If lastSave Then
                ' 保存
                workBook.Save(excelBookPath)
            End If

        Catch ex As Exception
            Throw

        Finally
            ' This follows the same ownership rule as SetFitToPage: a book passed in by the caller
            ' stays open.
            If lastSave Then
                workBook.Dispose()
            End If
        End Try

    End Sub

End Class
