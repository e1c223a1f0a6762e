' Turns report books into Excel files, encrypted PDFs and printed copies, with each job run on an
' AnotherThreadProgress worker. Each public *AnotherThread method packs its inputs into an
' OutputFileRunWorkerAsyncArgument and wires a DoWork handler that calls the routine doing the
' work. That handler writes its result into the Status of the same argument object, which the
' entry point then returns. For a PDF, CreateFile fills the workbook, which is saved and converted
' to PDF. Placeholder pages are then replaced with drawings from CreateAddPdfFile, headers and
' footers are stamped, and extra files are appended before encryption. Printing may switch the
' Windows default printer and sends pages larger than A3 as a separate job.
Imports System.Management
Imports VALVIRIO.SystemDrawing.Model

''' <summary>
''' 日時 : 2015/06/04
''' </summary>
Public Module ReportManeger

#Region "シグネチャ"
    'フォーカスを当てるコード
    <Runtime.InteropServices.DllImport("user32.dll")> Public Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function
#End Region

#Region "定数"
    ''' <summary>A4サイズ(高さ)(ポイント)</summary>
    Private Const pageA4Height As Double = 841.68
    ''' <summary>A4サイズ(幅)(ポイント)</summary>
    Private Const pageA4Width As Double = 595.2
    ''' <summary>A3サイズ(高さ)(ポイント)</summary>
    Private Const pageA3Height As Double = 1190.4
    ''' <summary>A3サイズ(幅)(ポイント)</summary>
    Private Const pageA3Width As Double = pageA4Height
    ''' <summary>Letterサイズ(高さ)(ポイント)</summary>
    Private Const pageLetterHeight As Double = 792
    ''' <summary>Letterサイズ(幅)(ポイント)</summary>
    Private Const pageLetterWidth As Double = 612
#End Region

#Region "フィールド"
    'Copy style で使用する PDF のイメージ配列
    Private pdfAddImages As New List(Of ReportSheet.PDFAddImageInfo)
    Public LogFileName As String = ""
#End Region


#Region "共通処理"
    ''' <summary>
    ''' バックグラウンドで動作するPDF出力を行う。
    ''' </summary>
    ''' <param name="ownerForm"></param>
    ''' <param name="reportBookList"></param>
    ''' <param name="outputFolderPath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GeneratePdfForPrintAnotherThread(ownerForm As System.Windows.Forms.Form, reportBookList As List(Of Belnedex.ExBook.EC.ReportBook), outputFolderPath As String, submittals As List(Of String), root As Root, addPdfs As List(Of String), addStart As Boolean, pdfPath As String, paperKind As Drawing.Printing.PaperKind) As Boolean
        'バックグラウンドワーカを生成する
        Dim worker As New AnotherThreadProgress
        'イベントハンドラの作成
        AddHandler worker.DoWork, AddressOf GeneratePdfForPrint_DoWork

        ' The PDF job passes an empty printer name, so this nine-argument constructor is used only
        ' to carry the books, the extra PDFs and pdfPath to the worker.
        Dim runWorkerAsyncArgument As New OutputFileRunWorkerAsyncArgument(reportBookList, outputFolderPath, "", submittals, addPdfs, addStart, root, pdfPath, paperKind)

        Dim resourceUtility As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
        ' The dialog title is the owner form's caption. The final argument becomes e.Argument in
        ' GeneratePdfForPrint_DoWork, so the handler and this method share one object.
        worker.RunWorkerAsync(ownerForm, ownerForm.Text, resourceUtility.GetString("D0013F0014"), True, runWorkerAsyncArgument)

        ' Status starts False and holds whatever the DoWork handler last wrote into the shared
        ' argument by the time RunWorkerAsync returns.
        Return runWorkerAsyncArgument.Status
    End Function

    ''' <summary>
    ''' バックグラウンドワーカが実行する処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GeneratePdfForPrint_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        PutLog("GeneratePdfForPrint_DoWork START")

        'BackgroundWorkerを取得する()
        Dim bgWorker As AnotherThreadProgress = DirectCast(sender, AnotherThreadProgress)
        ' Status is reset before the loop, so an empty book list or an immediate cancel reports
        ' failure.
        Dim argument As OutputFileRunWorkerAsyncArgument = DirectCast(e.Argument, OutputFileRunWorkerAsyncArgument)
        argument.Status = False
        PutLog("PrinterName=" & argument.PrinterName)

        ' Each book overwrites Status, so only the last processed book decides the result. For
        ' example, if book A succeeds and book B fails, the caller gets False.
        For Each reportBook In argument.ReportBookList
            PutLog("Output item.GetOutputPdfFileName=" & reportBook.GetOutputPdfFileName)

            ' Cancellation is checked only between books. A book already inside
            ' GeneratePdfForPrint finishes its current step first.
            If bgWorker.CancellationPending = True Then
                '中断の場合
                argument.Status = False
                Exit For
            End If

            Dim resourceUtility As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
            bgWorker.ReportProgress(resourceUtility.GetString("D0053F0052"))
            ' The progress text is the same resource string for every book. The book's name
            ' appears only in the log.
            argument.Status = GeneratePdfForPrint(argument.Root, reportBook, argument.OutputFolderPath, bgWorker, argument.Submittals, argument.AddPdfs, argument.AddStart, argument.PdfPath, argument.PaperKind)
        Next
        PutLog("GeneratePdfForPrint_DoWork END")
    End Sub
    ''' <summary>
    ''' PDF出力を行う。
    ''' </summary>
    ''' <param name="reportBook">印刷するブック</param>
    ''' <param name="outputFolderPath">出力先フォルダパス</param>
    ''' <param name="progress">進捗状況を取得する為のオブジェクト</param>
    ''' <returns>処理の成否</returns>
    ''' <remarks></remarks>
    Private Function GeneratePdfForPrint(root As Root, reportBook As Belnedex.ExBook.EC.ReportBook, outputFolderPath As String, progress As AnotherThreadProgress, submittals As List(Of String), addPdfs As List(Of String), addStart As Boolean, pdfPath As String, paperKind As Drawing.Printing.PaperKind) As Boolean
        ' status becomes True only after the final PDF is written and no cancel was seen.
        ' isCreateFile gates the whole conversion stage.
        PutLog("GeneratePdfForPrint START")
        Dim status As Boolean = False
        Dim isCreateFile As Boolean = False

        ' Every sheet is switched to PDF mode before CreateFile fills the workbook. CreateFile
        ' returns how many sheets it wrote, and zero (open failure, cancel or a failed sheet)
        ' skips straight to closing the book.
        If progress.CancellationPending = False Then
            'クォリティの適用とファイルの作成
            For Each sheet As ReportSheet In reportBook.Sheets
                sheet.ProcessingMode = ReportSheet.OutputMode.PDF
            Next

            'ファイル作成・更新
            Dim ret As Integer = CreateFile(reportBook, progress)
            If ret > 0 Then
                isCreateFile = True
            End If
        End If

        If isCreateFile = True AndAlso Not progress.CancellationPending Then
            PutLog("PDF Output START")
            ' GetTempFileName creates an empty file to reserve a unique name. The file is deleted
            ' so that only the name is reused, with the extension of pdfPath, for the converted
            ' PDF.
            Dim tempFile As String = System.IO.Path.GetTempFileName()
            System.IO.File.Delete(tempFile)

            'Pdf,Excel変換用一時ﾌｧｲﾙの作成
            PutLog("tempFile=" & tempFile)
            Dim tempDirectoryName As String = System.IO.Path.GetDirectoryName(tempFile)
            PutLog("tempDirectoryName=" & tempDirectoryName)

            ' tempXls must match the file that reportBook.SaveAs(tempDirectoryName) writes.
            ' SavePdf reads that file and Finally deletes it.
            Dim tempXls As String = System.IO.Path.Combine(tempDirectoryName, reportBook.GetOutputFileName)
            PutLog("tempXls=" & tempXls)
            Dim tempPdf As String = System.IO.Path.ChangeExtension(tempFile, System.IO.Path.GetExtension(pdfPath))
            PutLog("tempPdf=" & tempPdf)


            ' Both are declared outside the Try so that Finally can release them. Each drawing
            ' insertion replaces them with a freshly opened stream and document.
            Dim fs As System.IO.FileStream = Nothing
            Dim basePdfDoc As Aspose.Pdf.Document = Nothing

            Try
                '差込用ページ位置配列取得
                Dim myAddPdfs As New Dictionary(Of Integer, ReportSheet)
                Dim sheetNames As New List(Of String)

                Dim count As Integer = 0

                ' Example: sheets with PageCnt 2 (no drawing), 3 (drawing) and 1 (drawing) give
                ' keys 3 and 6 and a count of 6. Sheets whose PrePageCnt is zero or less get
                ' PageCnt forced to 0 and add nothing.
                For Each sheet As ReportSheet In reportBook.Sheets
                    If sheet.PrePageCnt <= 0 Then
                        'シートの印刷ﾍﾟｰｼﾞ数=0の場合
                        sheet.PageCnt = 0
                    Else
                        If sheet.IsDraw Then
                            myAddPdfs.Add(count + 1, sheet)
                            sheetNames.Add(sheet.SheetName)
                        End If
                        count += sheet.PageCnt
                    End If
                Next


                ' Each empty branch falls through to Finally, which still deletes the temporary
                ' files and disposes sheets.
                If progress.CancellationPending Then
                    'try finallyへ
                Else
                    'Excelシートの出力
                    PutLog("ExcelSave " & tempDirectoryName & "\" & reportBook.GetOutputFileName)
                    ' SaveAs writes the filled workbook into the temp directory under
                    ' GetOutputFileName, which is exactly tempXls.
                    reportBook.SaveAs(tempDirectoryName)
                    PutLog("ExcelSave END " & tempDirectoryName & "\" & reportBook.GetOutputFileName)


                    If progress.CancellationPending Then
                        'try finallyへ
                    Else
                        ' The first sheet's Quarity decides for the whole book: only High converts
                        ' at full quality, and Medium or Low both request low quality.
                        Dim isLowQuality As Boolean = If(DirectCast(reportBook.Sheets(0), ReportSheet).Quarity = ReportSheet.QuarityMode.High, False, True)

                        PutLog("isLowQuality=" & isLowQuality.ToString)


                        PutLog("tempXls=" & tempXls)

                        PutLog("tempPdf=" & tempPdf)
                        PutLog("GetOutputFileName=" & tempDirectoryName & "\" & reportBook.GetOutputFileName)

                        PutLog("SavePdf START")
                        ' The fit-to-page data gives each output sheet one entry of {1, PageCnt},
                        ' the same data SaveAndFitExcel uses.
                        ReportAsposeCellsTools.SavePdf(tempXls, tempPdf, isLowQuality, True, GetFitToPageData(reportBook))

                        PutLog("SavePdf END")

                        If progress.CancellationPending Then
                            'try finallyへ
                        Else
                            PutLog("Aspose.PDF START")
                            'Pdf Page追加処理
                            fs = New System.IO.FileStream(tempPdf, IO.FileMode.Open, IO.FileAccess.ReadWrite)
                            basePdfDoc = New Aspose.Pdf.Document(fs)
                            Dim retryList As New List(Of String)
                            Dim errorList As New List(Of String)
                            Dim errorString As String = String.Empty

                            ' Drawings are inserted only when the converted PDF has at least as
                            ' many pages as the sheets expect. Otherwise everything down to the
                            ' error check is skipped, status stays False and pdfPath is not
                            ' written.
                            If basePdfDoc.Pages.Count >= count Then
                                Try
                                    ' Keys are visited in insertion order, which is ascending page
                                    ' order. InsertPdfPage removes exactly as many pages as it
                                    ' inserts, so later keys still point at the right pages.
                                    For Each key As Integer In myAddPdfs.Keys
                                        PutLog("InsertSTART InsertIndex=" & key)

                                        If progress.CancellationPending Then
                                            Exit For
                                        Else
                                            Dim sheet As ReportSheet = myAddPdfs(key)
                                            If sheet.IsDraw Then
                                                PutLog("***************************CreateAddPdfFile START=" & sheet.SheetName)
                                                Dim myAddPdf As String = String.Empty
                                                ' Attempts repeat until CreateAddPdfFile returns a
                                                ' file name. A failing attempt sleeps 500 ms before
                                                ' the next one, unless tryCount has already passed
                                                ' maxTryCount.
                                                Dim tryCount As Integer = 0
                                                Dim maxTryCount As Integer = 10
                                                'CADの描画エラーでCADが落ちた場合に再チャレンジ
                                                Do
                                                    '１回目、２回目はリトライと発生時ログを行う
                                                    PutLog("Draw SheetName=" & sheet.SheetName)
                                                    Try
                                                        ' CreateAddPdfFile disposes its document in Finally,
                                                        ' so a failed attempt leaves no open document behind
                                                        ' before the retry.
                                                        myAddPdf = CreateAddPdfFile(root, sheet, progress, paperKind)
                                                        PutLog("OK DrawSheetName=" & sheet.SheetName)
                                                    Catch ex As Exception
                                                        PutLog("Error DrawSheetName=" & sheet.SheetName)
                                                        PutLog("ex.Message=" & ex.Message)
                                                        PutLog("ex.StackTrace=" & If(ex.StackTrace IsNot Nothing, ex.StackTrace.ToString, ""))
                                                        PutLog("ex.GetType=" & ex.GetType.ToString)
                                                        PutLog("ex.InnerException=" & If(ex.InnerException IsNot Nothing, ex.InnerException.ToString, ""))

                                                        ' Only the first failure message is kept. It becomes
                                                        ' the text of the exception raised after all sheets
                                                        ' if any sheet never succeeded.
                                                        If String.IsNullOrEmpty(errorString) Then
                                                            errorString = ex.Message
                                                        End If

                                                        ' Trace: failures with tryCount 0 to 10 each sleep
                                                        ' and retry. The twelfth failure, at tryCount 11,
                                                        ' leaves the loop without incrementing, so a sheet
                                                        ' that never succeeds ends with tryCount 11 and an
                                                        ' empty name.
                                                        If tryCount > maxTryCount Then
                                                            Exit Do
                                                        Else
                                                            ' For ReportSheetOf_09 sheets, ClearAllPages is
                                                            ' called before the next attempt.
                                                            If TypeOf sheet Is ReportSheetOf_09 Then
                                                                DirectCast(sheet, ReportSheetOf_09).ClearAllPages()
                                                            End If
                                                            Threading.Thread.Sleep(500)
                                                        End If
                                                    End Try
                                                    ' tryCount counts attempts: a first-try success
                                                    ' leaves it at 1, and a success on the third try
                                                    ' leaves it at 3.
                                                    tryCount += 1
                                                Loop Until Not String.IsNullOrEmpty(myAddPdf)
                                                PutLog("***************************CreateAddPdfFile END=" & sheet.SheetName)
                                                ' Only sheets that needed more than one attempt go
                                                ' into retryList. Sheets that failed every attempt
                                                ' also go into errorList and are left with their
                                                ' placeholder pages.
                                                If tryCount > 1 Then
                                                    PutLog("retryListAdd" & String.Format("Sheet:{0} Retry:{1}", sheet.SheetName, tryCount))
                                                    retryList.Add(String.Format("Sheet:{0} Retry:{1}", sheet.SheetName, tryCount))
                                                    If String.IsNullOrEmpty(myAddPdf) Then
                                                        If tryCount > maxTryCount Then
                                                            PutLog("errorListAdd=" & sheet.SheetName)
                                                            errorList.Add(sheet.SheetName)
                                                            Continue For
                                                        End If
                                                    End If
                                                End If
                                                PutLog("tryCountCheck END")

                                                PutLog("InsertPdfPage START")
                                                ' This replaces the placeholder pages starting at
                                                ' page key with the drawing pages and saves into
                                                ' tempPdf through the open stream.
                                                InsertPdfPage(tempPdf, basePdfDoc, myAddPdf, key)
                                                PutLog("InsertPdfPage END")

                                                ' After every insertion the document is disposed and
                                                ' the file reopened, so the next insertion starts
                                                ' from the saved file rather than the document just
                                                ' modified.
                                                basePdfDoc.Dispose()
                                                fs.Close()
                                                PutLog("ReSTARTSAVE START")
                                                fs = New System.IO.FileStream(tempPdf, IO.FileMode.Open, IO.FileAccess.ReadWrite)
                                                basePdfDoc = New Aspose.Pdf.Document(fs)
                                                PutLog("ReSTARTSAVE END")

                                                ' The drawing PDF is a temp file created by
                                                ' CreateAddPdfFile. It is deleted once its pages
                                                ' have been copied in.
                                                If System.IO.File.Exists(myAddPdf) Then
                                                    System.IO.File.Delete(myAddPdf)
                                                End If
                                                PutLog("Insert END")
                                            End If
                                        End If
                                    Next
                                Catch ex As Exception
                                    PutLog("InsertError")
                                    PutLog("ex.Message=" & ex.Message)
                                    PutLog("ex.StackTrace=" & If(ex.StackTrace IsNot Nothing, ex.StackTrace.ToString, ""))
                                    PutLog("ex.GetType=" & ex.GetType.ToString)
                                    PutLog("ex.InnerException=" & If(ex.InnerException IsNot Nothing, ex.InnerException.ToString, ""))
                                    ' The log records the failure, and the rethrow sends it to the
                                    ' outer handlers, which show the message box. status then
                                    ' stays False.
                                    Throw
                                End Try

                                ' Headers and footers are stamped before AddPdfAndSecurity appends
                                ' submittals and add files. Those appended files therefore receive
                                ' no stamps and do not count in the page totals.
                                If Not progress.CancellationPending Then
                                    PutLog("AddHeaderFooterPdf START")
                                    AddHeaderFooterPdf(basePdfDoc, reportBook, paperKind)
                                    PutLog("AddHeaderFooterPdf END" & " AddPdfAndSecurity START")
                                    ' AddPdfAndSecurity writes the encrypted result to pdfPath.
                                    ' tempPdf itself is only a working copy and is deleted in
                                    ' Finally.
                                    AddPdfAndSecurity(basePdfDoc, pdfPath, submittals, addPdfs, addStart)
                                    PutLog("AddPdfAndSecurity END")
                                End If

                                PutLog("Stream Close START")
                                ' The stream is closed here and again in Finally.
                                If fs IsNot Nothing Then
                                    fs.Close()
                                End If
                                PutLog("Stream Close END")
                                ' A cancel seen at this point leaves status False even though the
                                ' output file may already have been written.
                                If Not progress.CancellationPending Then
                                    status = True
                                End If
                            End If
                            PutLog("errorListLastCheck")
                            ' Sheets whose drawing failed on every attempt are reported here,
                            ' after pdfPath has already been written. The exception goes to the
                            ' handler below.
                            If errorList.Count > 0 Then
                                Throw New Exception(errorString)
                            End If
                            PutLog("Aspose.PDF END")
                        End If
                    End If
                End If

            Catch ex As Reflection.TargetInvocationException
                ' Same handling as the general handler. The message names the book's PDF file and
                ' appends the exception text.
                PutLog("Catch TargetInvocationException")
                PutLog("ex.Message=" & ex.Message)
                PutLog("ex.Source=" & If(ex.Source IsNot Nothing, ex.Source.ToString, ""))
                PutLog("ex=" & ex.ToString())
                System.Windows.Forms.MessageBox.Show(String.Format(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0013F0016"), reportBook.GetOutputPdfFileName) & Environment.NewLine & Environment.NewLine & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Catch ex As Exception
                PutLog("Catch Exception")
                PutLog("ex.Message=" & ex.Message)
                PutLog("ex.Source=" & If(ex.Source IsNot Nothing, ex.Source.ToString, ""))
                PutLog("ex=" & ex.ToString())

                System.Windows.Forms.MessageBox.Show(String.Format(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0013F0016"), reportBook.GetOutputPdfFileName) & Environment.NewLine & Environment.NewLine & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Finally
                ' Only sheets that loaded a legend page are disposed here. CreateAddPdfFile also
                ' disposes sheets after each page group it draws.
                PutLog("sheetDispose")

                For Each sheet As ReportSheet In reportBook.Sheets
                    If sheet.LegendPage IsNot Nothing Then
                        sheet.Dispose()
                    End If
                Next

                ' このタイミングでないとフォントが書き込めない
                PutLog("basePdfDocDispose")
                ' The document is disposed before its stream is closed, because it was loaded from
                ' that stream.
                If basePdfDoc IsNot Nothing Then
                    basePdfDoc.Dispose()
                End If
                PutLog("fsClose")
                If fs IsNot Nothing Then
                    fs.Close()
                End If
                PutLog("TempDelete START")
                ' Temp files are removed whether the run succeeded, failed or was cancelled. If a
                ' cancel hit before tempXls was saved, the Exists checks simply skip it.
                If System.IO.File.Exists(tempXls) Then
                    System.IO.File.Delete(tempXls)
                End If
                If System.IO.File.Exists(tempPdf) Then
                    System.IO.File.Delete(tempPdf)
                End If
                PutLog("TempDelete END")
            End Try
        End If

        ' The book is closed even when CreateFile returned zero. A close error is shown only if
        ' the PDF had been produced, so a failed run does not raise a second message.
        Try
            PutLog("reportBook.Close")
            reportBook.Close()
        Catch ex As Exception
            PutLog("reportBook.Close Error")
            PutLog("ex.Message=" & ex.Message)
            PutLog("ex.StackTrace=" & If(ex.StackTrace IsNot Nothing, ex.StackTrace.ToString, ""))
            PutLog("ex.GetType=" & ex.GetType.ToString)
            PutLog("ex.InnerException=" & If(ex.InnerException IsNot Nothing, ex.InnerException.ToString, ""))
            If status = True Then
                System.Windows.Forms.MessageBox.Show(String.Format(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0013F0016"), reportBook.GetOutputPdfFileName) & Environment.NewLine & Environment.NewLine & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        PutLog("GeneratePdfForPrint END")
        Return status
    End Function

    ''' <summary>
    ''' Renders every drawing page of one sheet into a new C1Pdf document, saves it to a temp file
    ''' and returns its path. The caller inserts the file's pages and deletes the file. Any
    ''' exception reaches the caller's retry loop, and the document is disposed in Finally.
    ''' </summary>
    Private Function CreateAddPdfFile(root As Root, sheet As ReportSheet, progress As AnotherThreadProgress, paperKind As Drawing.Printing.PaperKind) As String
        Dim doc As New C1.C1Pdf.C1PdfDocument(paperKind)
        Try
        doc.FontType = C1.C1Pdf.FontTypeEnum.TrueType
        ' ReportSheetOf_38 sheets embed their fonts, while all other sheets use TrueType font
        ' references.
        If TypeOf sheet Is ReportSheetOf_38 Then
            doc.FontType = C1.C1Pdf.FontTypeEnum.Embedded
        End If

        ' The page list is cleared so that every page in the file comes from printDiagrmItem.
        doc.Pages.Clear()
        ' pageCnt counts down from the pages the sheet expects, one per drawn page. It decides
        ' below whether a final extra page is drawn.
        Dim pageCnt As Integer = sheet.PageCnt

        For Each tubing As TubingSystem In sheet.TubingSystemList
            If progress.CancellationPending Then
                Exit For
            End If

            ' Tubing systems with floor entries are drawn floor by floor. Continue For then skips
            ' the floor-less drawing of the same system.
            If sheet.FloorList IsNot Nothing AndAlso sheet.FloorList.ContainsKey(tubing.Key) Then
                For Each floor As Floor In sheet.FloorList(tubing.Key)
                    sheet.LoadLegend()
                    ' Each floor yields GetFloorPageCnt × SdoPageCount pages. For example, 2 floor
                    ' pages and an SdoPageCount of 3 give 6 pages, with DrawSdoPageIndex set to 0,
                    ' 1, 2 before each print.
                    For f As Integer = 0 To sheet.GetFloorPageCnt(tubing, floor) - 1
                        For sdoPageIndex As Integer = 0 To sheet.SdoPageCount - 1
                            Dim printItem As New Belsara.PrintObjects.PrintSystemDiagram(root, sheet, tubing, floor, f, paperKind)
                            sheet.DrawSdoPageIndex = sdoPageIndex
                            printDiagrmItem(sheet, doc, printItem)
                            pageCnt -= 1
                        Next
                    Next
                    ' The sheet is disposed after each floor, and LoadLegend is called again at
                    ' the top of the next floor.
                    sheet.Dispose()
                Next

                Continue For
            End If

            sheet.LoadLegend()
            For f As Integer = 0 To sheet.GetFloorPageCnt(tubing, Nothing) - 1
                For sdoPageIndex As Integer = 0 To sheet.SdoPageCount - 1
                    Dim printItem As New Belsara.PrintObjects.PrintSystemDiagram(root, sheet, tubing, Nothing, f, paperKind)
                    sheet.DrawSdoPageIndex = sdoPageIndex
                    printDiagrmItem(sheet, doc, printItem)
                    pageCnt -= 1
                Next
            Next

            sheet.Dispose()
        Next

        ' When pages were drawn and exactly one expected page remains, that page is drawn with the
        ' six-argument constructor for page index PageCnt − 1. For example, PageCnt 4 with 3 pages
        ' drawn leaves pageCnt 1 and triggers it.
        If pageCnt < sheet.PageCnt AndAlso pageCnt = 1 Then
            Dim printItem As New Belsara.PrintObjects.PrintSystemDiagram(root, sheet, sheet.TubingSystemList(0), sheet.PageCnt - 1, paperKind, True)
            printDiagrmItem(sheet, doc, printItem)

            pageCnt -= 1
        End If

        ' These extra print items are drawn without decrementing pageCnt, so they do not affect
        ' the check above.
        For Each sdpItem As SystemDiaglamPrintItem In sheet.SystemDiaglamPrintItemList
            Dim printItem As New Belsara.PrintObjects.PrintSystemDiagram(root, sheet, sdpItem, paperKind)
            printDiagrmItem(sheet, doc, printItem)
            sheet.Dispose()
        Next

        ' The InstDiagName page is drawn only when the sheet has a name for it.
        If String.IsNullOrEmpty(sheet.InstDiagName) = False Then
            sheet.LoadLegend()
            Dim printItem As New Belsara.PrintObjects.PrintSystemDiagram(root, sheet, sheet.InstDiagName, paperKind)
            printDiagrmItem(sheet, doc, printItem)
            pageCnt -= 1
        End If

        ' The sheet's Quarity maps to C1Pdf image quality, with Medium mapped to the library
        ' default.
        Select Case sheet.Quarity
            Case ReportSheet.QuarityMode.High
                doc.ImageQuality = C1.C1Pdf.ImageQualityEnum.High
            Case ReportSheet.QuarityMode.Medium
                doc.ImageQuality = C1.C1Pdf.ImageQualityEnum.Default
            Case ReportSheet.QuarityMode.Low
                doc.ImageQuality = C1.C1Pdf.ImageQualityEnum.Low
        End Select

        ' GetTempFileName returns the path of a new empty file, which Save then overwrites with
        ' the PDF.
        Dim fileName As String = System.IO.Path.GetTempFileName

        doc.Save(fileName)
        Return fileName
        Finally
            doc.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Binds the print item to the shared document and has it draw its page. For Letter sheets it
    ''' then sets the document page size to Letter points, 792×612 in landscape or 612×792 in
    ''' portrait, matching pageLetterHeight and pageLetterWidth.
    ''' </summary>
    Private Sub printDiagrmItem(sheet As ReportSheet, ByRef doc As C1.C1Pdf.C1PdfDocument, printItem As Belsara.PrintObjects.PrintSystemDiagram)
        printItem.InitPrintItemPdf(doc)
        '余白の調整
        printItem.Print()
        If sheet.PaperKind = Drawing.Printing.PaperKind.Letter Then
            If sheet.Orientation = ReportSheet.OrientationMode.Landscape Then
                doc.PageSize = New Drawing.SizeF(792, 612)
            Else
                doc.PageSize = New Drawing.SizeF(612, 792)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Pdfレポートをバックグラウンドで印刷する。
    ''' </summary>
    ''' <param name="ownerForm"></param>
    ''' <param name="pdfPath">印刷するPDFファイル</param>
    ''' <param name="printerName">プリンタ名</param>
    ''' <returns>処理の成否</returns>
    Public Function PrintPdfReportAnotherThread(ownerForm As System.Windows.Forms.Form, pdfPath As String, printerName As String, root As Root, paperKind As Drawing.Printing.PaperKind) As Boolean
        'バックグラウンドワーカを生成する
        Dim worker As New AnotherThreadProgress
        'イベントハンドラの作成
        AddHandler worker.DoWork, AddressOf PrintPdfReport_DoWork

        ' The print job carries no books. Only printerName and pdfPath are read by
        ' PrintPdfReport_DoWork.
        Dim runWorkerAsyncArgument As New OutputFileRunWorkerAsyncArgument(Nothing, Nothing, printerName, Nothing, Nothing, False, root, pdfPath, paperKind)

        Dim resourceUtility As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
        worker.RunWorkerAsync(ownerForm, resourceUtility.GetString("D0013F0000"), resourceUtility.GetString("D0013F0014"), True, runWorkerAsyncArgument)

        ' As with the PDF job, this returns the Status the handler wrote into the shared argument.
        Return runWorkerAsyncArgument.Status
    End Function

    ''' <summary>
    ''' バックグラウンドワーカが実行する処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub PrintPdfReport_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        'BackgroundWorkerを取得する
        Dim bgWorker As AnotherThreadProgress = DirectCast(sender, AnotherThreadProgress)
        Dim argument As OutputFileRunWorkerAsyncArgument = DirectCast(e.Argument, OutputFileRunWorkerAsyncArgument)
        argument.Status = False

        Dim resourceUtility As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
        bgWorker.ReportProgress(resourceUtility.GetString("D0053F0034"))
        ' The whole file is printed as a single step, so cancelling has no effect once this call
        ' has started.
        argument.Status = PrintPdfReport(argument.PdfPath, argument.PrinterName, bgWorker)
    End Sub
    ''' <summary>
    ''' Pdfレポートを印刷する。
    ''' </summary>
    ''' <param name="pdfPath">印刷するPDFファイル</param>
    ''' <param name="printerName">プリンタ名</param>
    ''' <param name="progress">進捗状況を取得する為のオブジェクト</param>
    ''' <returns>処理の成否</returns>
    Private Function PrintPdfReport(pdfPath As String, printerName As String, progress As AnotherThreadProgress) As Boolean
        ' The default printer is switched for the job and restored afterwards, because PrintPdfs
        ' prints to whatever printer is currently the default.
        Dim status As Boolean = False
        Dim prevPrinterName As String = Nothing
        Try
            'アクティブプリンタの取得
            prevPrinterName = GetActivePrinter()
            If prevPrinterName = printerName Then
                'アクティブプリンタ名が一致すればnull
                prevPrinterName = Nothing
            Else
                SetActivePrinter(printerName)
            End If

            PrintPdfs(New String() {pdfPath})
            status = True

        Catch ex As Exception
            ' Any failure, whether switching the printer or printing, is reported with a message
            ' box and leaves status False.
            MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0053M0007") & Environment.NewLine & Environment.NewLine & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Finally
            ' Restoring runs on both success and failure, so a failed print does not leave the
            ' chosen printer as the default.
            If Not String.IsNullOrWhiteSpace(prevPrinterName) Then
                SetActivePrinter(prevPrinterName)
            End If

        End Try
        Return status
    End Function
#End Region

#Region "Excel出力"
    ''' <summary>
    ''' バックグラウンドで動作するExcel出力を行う。
    ''' </summary>
    ''' <param name="ownerForm"></param>
    ''' <param name="reportBookList"></param>
    ''' <param name="outputFolderPath"></param>
    ''' <returns></returns>
    Public Function OutputExcelAnotherThread(ownerForm As System.Windows.Forms.Form, reportBookList As List(Of Belnedex.ExBook.EC.ReportBook), outputFolderPath As String, paperKind As Drawing.Printing.PaperKind) As Boolean
        'バックグラウンドワーカを生成する
        Dim worker As New AnotherThreadProgress
        'イベントハンドラの作成
        AddHandler worker.DoWork, AddressOf OutputExcel_DoWork

        ' This three-argument constructor sets an empty printer name and no extra PDFs, root or
        ' pdfPath. The Excel job needs only the books, the folder and the paper kind.
        Dim runWorkerAsyncArgument As New OutputFileRunWorkerAsyncArgument(reportBookList, outputFolderPath, paperKind)

        Dim resourceUtility As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
        worker.RunWorkerAsync(ownerForm, resourceUtility.GetString("D0013F0013"), resourceUtility.GetString("D0013F0014"), True, runWorkerAsyncArgument)

        Return runWorkerAsyncArgument.Status
    End Function

    ''' <summary>
    ''' バックグラウンドワーカが実行する処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OutputExcel_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        'BackgroundWorkerを取得する()
        Dim bgWorker As AnotherThreadProgress = DirectCast(sender, AnotherThreadProgress)
        Dim argument As OutputFileRunWorkerAsyncArgument = DirectCast(e.Argument, OutputFileRunWorkerAsyncArgument)
        argument.Status = False

        ' Exit Sub on cancel leaves Status False even if earlier books were written.
        For Each reportBook In argument.ReportBookList
            If bgWorker.CancellationPending = True Then
                '中断の場合
                argument.Status = False
                Exit Sub
            End If

            Dim resourceUtility As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
            bgWorker.ReportProgress(String.Format(resourceUtility.GetString("D0013F0015"), reportBook.GetOutputFileName))
            ' Each book overwrites Status, so as with the PDF job only the last processed book's
            ' result is returned.
            argument.Status = OutputExcel(reportBook, argument.OutputFolderPath, bgWorker, argument.PaperKind)
        Next
    End Sub
    ''' <summary>
    ''' Excel出力を行う
    ''' </summary>
    ''' <param name="reportBook">印刷するブック</param>
    ''' <param name="outputFolderPath">出力先フォルダパス</param>
    ''' <param name="progress">進捗状況を取得する為のオブジェクト</param>
    ''' <returns>処理の成否</returns>
    Private Function OutputExcel(reportBook As Belnedex.ExBook.EC.ReportBook, outputFolderPath As String, progress As AnotherThreadProgress, paperKind As Drawing.Printing.PaperKind) As Boolean
        Dim result As Boolean = False
        ' CreateFile returns the number of sheets written. Zero means it failed or was cancelled,
        ' and nothing is saved.
        Dim ret As Integer = CreateFile(reportBook, progress)

        If ret <> 0 Then
            If progress.CancellationPending = False Then
                Try
                    SaveAndFitExcel(reportBook, outputFolderPath)
                    result = True

                Catch ex As Exception
                    MessageBox.Show(String.Format(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0013F0016"), reportBook.GetOutputFileName()) & Environment.NewLine & Environment.NewLine & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                End Try
            End If
        End If

        ' The book is closed in every case. A close error is reported only when the save
        ' succeeded, since a failed save already showed a message.
        Try
            reportBook.Close()
        Catch ex As Exception
            If result = True Then
                MessageBox.Show(String.Format(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0013F0016"), reportBook.GetOutputFileName()) & Environment.NewLine & Environment.NewLine & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return result
    End Function
    ''' <summary>
    ''' Excel出力を行う。
    ''' </summary>
    ''' <param name="reportBook">印刷するブック</param>
    ''' <param name="directoryName">保存先フォルダのパス</param>
    Private Sub SaveAndFitExcel(reportBook As Belnedex.ExBook.EC.ReportBook, directoryName As String)
        ' path is the file that SaveAs writes into directoryName, and page fitting is applied to
        ' that saved file afterwards.
        Dim path As String = System.IO.Path.Combine(directoryName, reportBook.GetOutputFileName())
        reportBook.SaveAs(directoryName)
        Dim fitToPageData As Dictionary(Of String, Integer()) = GetFitToPageData(reportBook)
        ' SetFitToPage is called only when at least one sheet has an output name and pages.
        If fitToPageData.Count > 0 Then
            ReportAsposeCellsTools.SetFitToPage(path, fitToPageData, Nothing, "")
        End If
    End Sub

    Private Function GetFitToPageData(reportBook As Belnedex.ExBook.EC.ReportBook) As Dictionary(Of String, Integer())
        ' Maps each written sheet's output name to {1, PageCnt}. For example, a sheet "3_X" with 4
        ' pages gives "3_X" → {1, 4}. Sheets with no name or no pages are left out, and a repeated
        ' OutputSheetName makes Dictionary.Add throw.
        Dim dict As New Dictionary(Of String, Integer())

        For Each sheet As ReportSheet In reportBook.Sheets
            If String.IsNullOrEmpty(sheet.OutputSheetName) = False AndAlso sheet.PageCnt > 0 Then
                dict.Add(sheet.OutputSheetName, {1, sheet.PageCnt})
            End If
        Next

        Return dict
    End Function

#End Region

#Region "印刷処理"

    ''' <summary>
    ''' 指定されたPdfファイルを印刷する。
    ''' </summary>
    ''' <param name="pdfPaths"></param>
    Private Sub PrintPdfs(ByVal pdfPaths As IEnumerable(Of String))
        ' Each existing file is printed as two jobs: pages up to A3 size through the default
        ' printer settings, and larger pages on A3 paper with zero margins. Paths that do not
        ' exist are skipped silently.
        If pdfPaths Is Nothing = True Then Return

        For Each path In pdfPaths
            If IO.File.Exists(path) Then
                Dim pdf = New Aspose.Pdf.Document(path)
                Dim a3Pages As New List(Of Integer)
                Dim otherPages As New List(Of Integer)
                For Each page As Aspose.Pdf.Page In pdf.Pages
                    ' A page counts as larger only when its area exceeds floor(1190.4) ×
                    ' floor(841.68) = 1190 × 841 = 1,000,790 square points. An A3 page of 841.68 ×
                    ' 1190.4, about 1,001,936, is over the limit, while A4 at about 500,967 is
                    ' not.
                    If page.Rect.Height * page.Rect.Width > Math.Floor(pageA3Height) * Math.Floor(pageA3Width) Then
                        a3Pages.Add(page.Number)
                    Else
                        otherPages.Add(page.Number)
                    End If
                Next

                ' The larger pages are deleted only from the loaded document, not from the file.
                ' That is why the file is loaded again below for the second job.
                If otherPages.Count > 0 Then
                    '印刷
                    If a3Pages.Count > 0 Then
                        'A3は削除
                        pdf.Pages.Delete(a3Pages.ToArray)
                    End If

                    ' AutoResize and AutoRotate let the viewer scale and turn each page to fit the
                    ' printer's paper.
                    Dim viewer = New Aspose.Pdf.Facades.PdfViewer()
                    viewer.BindPdf(pdf)
                    viewer.AutoResize = True
                    viewer.AutoRotate = True
                    viewer.PrintDocument()

                    viewer.Close()
                    viewer.Dispose()
                End If
                pdf.Dispose()

                If a3Pages.Count > 0 Then
                    '印刷
                    pdf = New Aspose.Pdf.Document(path)
                    If otherPages.Count > 0 Then
                        'それ以外は削除
                        pdf.Pages.Delete(otherPages.ToArray)
                    End If

                    Dim l3Viewer = New Aspose.Pdf.Facades.PdfViewer()
                    l3Viewer.BindPdf(pdf)
                    l3Viewer.AutoResize = True
                    l3Viewer.AutoRotate = True
                    l3Viewer.PrintPageDialog = False

                    Dim l3_a3PrinterSettings = New System.Drawing.Printing.PrinterSettings()
                    Dim prtDoc As New Drawing.Printing.PrintDocument
                    ' The printer is whatever a new PrintDocument reports as the default, which is
                    ' the printer PrintPdfReport may have just selected.
                    l3_a3PrinterSettings.PrinterName = prtDoc.PrinterSettings.PrinterName
                    prtDoc.Dispose()
                    Dim tmpPageSetting As New System.Drawing.Printing.PageSettings

                    ' The first A3 size the printer offers is used. If it offers none, the page
                    ' settings keep their default paper size.
                    For Each size1 As System.Drawing.Printing.PaperSize In l3_a3PrinterSettings.PaperSizes
                        If size1.Kind = Drawing.Printing.PaperKind.A3 Then
                            tmpPageSetting.PaperSize = size1
                            Exit For
                        End If
                    Next
                    tmpPageSetting.Margins = New Drawing.Printing.Margins(0, 0, 0, 0)

                    ' PrintPageDialog was set to False on this viewer, so this job is printed
                    ' without showing a print dialog.
                    l3Viewer.PrintDocumentWithSettings(tmpPageSetting, l3_a3PrinterSettings)

                    l3Viewer.Close()
                    l3Viewer.Dispose()

                    pdf.Dispose()
                End If
            End If
        Next
    End Sub
#End Region

#Region "PDF要素の付加"
    ''' <summary>
    ''' Describes the placement of an image stamp in points. Height is derived from Width so that
    ''' the bitmap keeps its aspect ratio.
    ''' </summary>
    Public Structure LogoInfo
        Public Image As Drawing.Bitmap
        Public Top As Double
        Public Left As Double
        Public Right As Double
        Public Width As Double
        Public Height As Double
        Public Position As Aspose.Pdf.HorizontalAlignment

        Public Sub New(top As Double, left As Double, right As Double, width As Double, image As Drawing.Bitmap)
            Me.Image = image
            Me.Top = top
            Me.Left = left
            Me.Right = right
            Me.Width = width
            ' Example: Width 130 for a 520×200-pixel bitmap gives a Height of 130 / 520 × 200 =
            ' 50.
            Me.Height = width / image.Width * image.Height

            ' Position is chosen from which margins are set: only left gives Left, only right
            ' gives Right, and neither gives Center. When both are positive, Position keeps the
            ' enum's default value.
            If left > 0 AndAlso right = 0 Then
                Me.Position = Aspose.Pdf.HorizontalAlignment.Left
            ElseIf left = 0 AndAlso right > 0 Then
                Me.Position = Aspose.Pdf.HorizontalAlignment.Right
            ElseIf left = 0 AndAlso right = 0 Then
                Me.Position = Aspose.Pdf.HorizontalAlignment.Center
            End If
        End Sub
    End Structure

    ''' <summary>
    ''' The values index the list from GetOutOfSpecStamp: A4 (0) is the 1.0-scale stamp and A3 (1)
    ''' is the 1.35-scale stamp.
    ''' </summary>
    Private Enum OOSSize
        A4
        A3
    End Enum

    ''' <summary>
    ''' Adjusts every sheet page of the converted PDF in place. It resizes and recentres the media
    ''' box, adds sheet images and, except on ReportSheetOf_01 pages, adds the logo, footer, page
    ''' number and out-of-spec stamp. Pages are addressed by running through the sheets in order, so
    ''' page order must match the order CreateFile used.
    ''' </summary>
    Private Sub AddHeaderFooterPdf(pdfBaseDoc As Aspose.Pdf.Document, reportBook As Belnedex.ExBook.EC.ReportBook, paperKind As Drawing.Printing.PaperKind)
        Dim releaseFiles As New List(Of String)
        Try
            Dim headerLogos As New List(Of Aspose.Pdf.Stamp)
            ' releaseFiles collects the temporary bitmaps behind the stamps. They are deleted in
            ' Finally, only after every page has been stamped.
            headerLogos.AddRange(GetHeaderLogoStamps(releaseFiles))

            ' Footer texts come from the first sheet and are reused on every page of the book.
            Dim sheet = DirectCast(reportBook.Sheets(0), ReportSheet)
            Dim lTexts As New List(Of String)
            Dim cTexts As New List(Of String)
            Dim rTexts As New List(Of String)
            lTexts.AddRange(sheet.FooterLeftPdf)
            cTexts.AddRange(sheet.FooterCenterPdf)
            rTexts.AddRange(sheet.FooterRightPdf)
            ' The extra last slot in the right column is overwritten with the page number on each
            ' page before the footer is written.
            rTexts.Add("")

            Dim ooss As New List(Of Aspose.Pdf.Stamp)
            ooss.AddRange(GetOutOfSpecStamp(releaseFiles))


            ' pageIndex is the 1-based PDF page where the current sheet starts. Sheets with
            ' PrePageCnt of zero or less have no pages and are skipped, as in GeneratePdfForPrint.
            Dim pageIndex As Integer = 1
            For Each sheet1 As ReportSheet In reportBook.Sheets
                If sheet1.PrePageCnt > 0 Then
                    ' The default target is A4 with the long side as width (841.68 × 595.2). A3
                    ' drawing sheets use 1190.4 × 841.68, and Letter sheets use 792 × 612.
                    Dim pdfPageHeight As Double = pageA4Width
                    Dim pdfPageWidth As Double = pageA4Height
                    If sheet1.IsDraw AndAlso sheet1.PaperKind = Drawing.Printing.PaperKind.A3 Then
                        pdfPageHeight = pageA4Height
                        pdfPageWidth = pageA3Height
                    ElseIf sheet1.PaperKind = Drawing.Printing.PaperKind.Letter Then
                        'US版の場合
                        pdfPageHeight = pageLetterWidth
                        pdfPageWidth = pageLetterHeight
                    End If

                    Dim isSheetOf01 As Boolean = TypeOf sheet1 Is ReportSheetOf_01
                    ' Sheets with a cover page shift both the page number and the page total down
                    ' by one.
                    Dim coverOffSet As Integer = If(sheet1.ExistCoverPage, 1, 0)

                    For j As Integer = 0 To sheet1.PageCnt - 1
                        Dim page As Aspose.Pdf.Page = pdfBaseDoc.Pages(pageIndex + j)

                        Dim pageSize As Aspose.Pdf.Rectangle = page.MediaBox
                        ' Portrait pages swap the target so the long side becomes the height.
                        ' Landscape pages, where width exceeds height, keep the target as given.
                        Dim myPageHeight = pdfPageWidth
                        Dim myPageWidth = pdfPageHeight
                        If page.Rect.Width > page.Rect.Height Then
                            myPageHeight = pdfPageHeight
                            myPageWidth = pdfPageWidth
                        End If
                        ' The new media box keeps the page's top edge and centres horizontally.
                        ' For example, a 600 × 850 portrait A4 page at the origin gives y = 850 −
                        ' 841.68 = 8.32 and x1 = (600 − 595.2) / 2 = 2.4, so the box is (2.4,
                        ' 8.32, 597.6, 850).
                        Dim y = pageSize.LLY + (pageSize.Height - myPageHeight)
                        Dim x = pageSize.LLX
                        Dim x1 = (pageSize.Width - myPageWidth) / 2
                        page.MediaBox = New Aspose.Pdf.Rectangle(x + x1, y, x + x1 + myPageWidth, y + myPageHeight)

                        '画像追加処理
                        If sheet1.ImageList IsNot Nothing AndAlso sheet1.ImageList.ContainsKey(j) Then
                            ' ImageList is keyed by the 0-based page index within the sheet.
                            Dim imgList As List(Of ReportSheet.ImageInfo) = sheet1.ImageList(j)

                            For Each imageInfo In imgList
                                Dim rect As Aspose.Pdf.Rectangle = page.MediaBox
                                ' Each padding value is added to one edge of the media box: Left
                                ' to LLX, Right to URX, Top to LLY and Bottom to URY.
                                rect.LLX += imageInfo.Padding.Left
                                rect.URX += imageInfo.Padding.Right
                                rect.LLY += imageInfo.Padding.Top
                                rect.URY += imageInfo.Padding.Bottom

                                page.AddImage(imageInfo.ImagePath, rect)

                                ' The image file is deleted right after it is added, so each
                                ' ImagePath can be used only once.
                                System.IO.File.Delete(imageInfo.ImagePath)
                            Next
                        End If
                        'Logo追加
                        If Not isSheetOf01 Then
                            ' The same stamp objects are reused on every page. Their bitmap files
                            ' must stay on disk until Finally.
                            For Each logo In headerLogos
                                page.AddStamp(logo)
                            Next

                            ' Example: with a cover page, the fourth page of a 10-page document
                            ' reads as page 3 of 9. The total counts only the pages present now,
                            ' before AddPdfAndSecurity appends more.
                            rTexts(rTexts.Count - 1) = String.Format(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0059F0021"), pageIndex + j - coverOffSet, pdfBaseDoc.Pages.Count - coverOffSet)
                            SetFooterText(page, lTexts, cTexts, rTexts)
                            AddHeaderLine(page)
                            If RootConstants.IsSimpleMode Then
                                SetSimpleModeMessege(page)
                            End If
                            ' IsOutOfSpecPageIndexForPdf holds 1-based page numbers within the
                            ' sheet. A3 drawing sheets and portrait pages get the larger 1.35
                            ' stamp, and other landscape pages get the 1.0 stamp.
                            If sheet1.IsOutOfSpecPageIndexForPdf IsNot Nothing AndAlso sheet1.IsOutOfSpecPageIndexForPdf.Contains(j + 1) Then
                                If sheet1.IsDraw AndAlso sheet1.PaperKind = Drawing.Printing.PaperKind.A3 Then
                                    page.AddStamp(ooss(OOSSize.A3))
                                ElseIf page.Rect.Width > page.Rect.Height Then
                                    page.AddStamp(ooss(OOSSize.A4))
                                Else
                                    page.AddStamp(ooss(OOSSize.A3))
                                End If
                            End If
                        End If
                    Next

                    ' The next sheet starts right after this sheet's PageCnt pages.
                    pageIndex += sheet1.PageCnt
                End If
            Next
        Finally
            ' Bitmaps are deleted even if stamping failed part way through.
            For Each path In releaseFiles
                If System.IO.File.Exists(path) Then
                    System.IO.File.Delete(path)
                End If
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Writes the three footer columns as text lines, 9-point Arial, stacked upward 10 points apart
    ''' with the last line on baseline x2. For example, three lines sit at x2 + 20, x2 + 10 and x2.
    ''' </summary>
    Private Sub SetFooterText(page As Aspose.Pdf.Page, lTexts As List(Of String), cTexts As List(Of String), rTexts As List(Of String))
        ' x1 is the side margin and x2 is the bottom baseline. Both are adjusted below for Letter
        ' portrait, Letter landscape, other portrait and other landscape widths.
        Dim x1 As Double = 20
        Dim x2 As Double = 26

        Dim font As Aspose.Pdf.Text.Font
        Try
            font = Aspose.Pdf.Text.FontRepository.FindFont("Arial")
        Catch ex As Exception
            font = Aspose.Pdf.Text.FontRepository.FindFont("Arial")
        End Try
        Dim fontSize As Single = 9

        If page.MediaBox.Width = Aspose.Pdf.PageSize.PageLetter.Width Then
            x1 = 25
            x2 = 26
        ElseIf page.MediaBox.Width = Aspose.Pdf.PageSize.PageLetter.Height Then
            x1 = 20
            x2 = 30
        ElseIf page.MediaBox.Width < page.MediaBox.Height Then
            x1 = 21
            x2 = 22
        Else
            x1 = 20
            x2 = 26
        End If

        Dim trxt As New Aspose.Pdf.Text.TextBuilder(page)

        'L
        Dim h As Integer = lTexts.Count - 1
        For Each text As String In lTexts
            Dim tf As New Aspose.Pdf.Text.TextFragment(text)
            tf.TextState.Font = font
            tf.TextState.FontSize = fontSize
            ' The left column starts at x1 from the left edge of the page coordinate space.
            tf.Position = New Aspose.Pdf.Text.Position(x1, x2 + (h * 10))
            trxt.AppendText(tf)
            h -= 1
        Next

        'C
        h = cTexts.Count - 1
        For Each text As String In cTexts
            Dim tf As New Aspose.Pdf.Text.TextFragment(text)
            tf.TextState.Font = font
            tf.TextState.FontSize = fontSize
            ' Each centre line is placed at half the gap between the page's right edge and the
            ' fragment's measured right edge.
            tf.Position = New Aspose.Pdf.Text.Position(((page.MediaBox.URX - tf.Rectangle.URX) / 2), x2 + (h * 10))
            trxt.AppendText(tf)
            h -= 1
        Next

        'R
        h = rTexts.Count - 1
        For Each text As String In rTexts
            Dim tf As New Aspose.Pdf.Text.TextFragment(text)
            tf.TextState.Font = font
            tf.TextState.FontSize = fontSize
            ' Right-column lines end x1 points before the media box's right edge, using the
            ' fragment's measured right edge as its width.
            tf.Position = New Aspose.Pdf.Text.Position(page.MediaBox.URX - x1 - tf.Rectangle.URX, x2 + (h * 10))
            trxt.AppendText(tf)
            h -= 1
        Next

    End Sub

    ''' <summary>
    ''' Builds one image stamp per LogoInfo. Each bitmap is saved to a temp .bmp file because
    ''' ImageStamp is created from a file path, and the path is added to releaseFiles for the caller
    ''' to delete later.
    ''' </summary>
    Private Function GetHeaderLogoStamps(ByRef releaseFiles As List(Of String)) As List(Of Aspose.Pdf.Stamp)
        Dim logoInfos As New List(Of LogoInfo)
        Dim stamps As New List(Of Aspose.Pdf.Stamp)


        ' A single logo is placed 11 points from the top and left, 130 points wide. With left set
        ' and right 0, it is left-aligned.
        logoInfos.Add(New LogoInfo(11, 11, 0, 130, Belsara.Properties.Resources.Solvimex_Logo_Red_RGB))

        For Each logo In logoInfos
            ' The reserved temp name is deleted and reused with a .bmp extension, so only the
            ' bitmap file remains to be cleaned up.
            Dim tempFile As String = System.IO.Path.GetTempFileName
            System.IO.File.Delete(tempFile)
            ' 拡張子を変更する
            Dim tempBmp As String = System.IO.Path.ChangeExtension(tempFile, "bmp")
            logo.Image.Save(tempBmp)
            releaseFiles.Add(tempBmp)

            Dim image As New Aspose.Pdf.ImageStamp(tempBmp)
            image.HorizontalAlignment = logo.Position
            image.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Top
            image.TopMargin = logo.Top
            image.LeftMargin = logo.Left
            image.RightMargin = logo.Right
            image.Width = logo.Width
            image.Height = logo.Height

            stamps.Add(image)
            ' The bitmap is disposed once saved. The stamp needs only the file on disk from here
            ' on.
            logo.Image.Dispose()
        Next

        Return stamps
    End Function

    Private Sub AddHeaderLine(page As Aspose.Pdf.Page)
        'PDFファイルのViewerでは線を表示するが、印刷時には印刷されないため、Lineは印刷データに描画する形にする
    End Sub

    ''' <summary>
    ''' Writes one resource text line in 9-point Arial at x = 25, 75 points below the top of the
    ''' page rectangle. On pages whose media box width matches either Letter side, the line is moved
    ''' 8 points higher.
    ''' </summary>
    Private Sub SetSimpleModeMessege(page As Aspose.Pdf.Page)

        Dim posY As Double = page.Rect.URY - 75
        Dim posX As Double = 25

        Dim pdfPageWidth As Double = page.Rect.Width

        If page.MediaBox.Width = Aspose.Pdf.PageSize.PageLetter.Width OrElse
           page.MediaBox.Width = Aspose.Pdf.PageSize.PageLetter.Height Then

            posY = posY + 8

        End If

        Dim font As Aspose.Pdf.Text.Font
        Try
            font = Aspose.Pdf.Text.FontRepository.FindFont("Arial")
        Catch ex As Exception
            font = Aspose.Pdf.Text.FontRepository.FindFont("Arial")
        End Try
        Dim fontSize As Single = 9

        Dim trxt As New Aspose.Pdf.Text.TextBuilder(page)

        Dim tf As New Aspose.Pdf.Text.TextFragment(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0059F0022"))
        tf.TextState.Font = font
        tf.TextState.FontSize = fontSize

        tf.Position = New Aspose.Pdf.Text.Position(posX, posY)
        trxt.AppendText(tf)


    End Sub

    ''' <summary>
    ''' Saves the out-of-spec bitmap once to a temp .bmp and returns two centred stamps that share
    ''' that file. Index 0 is at scale 1.0 and index 1 at scale 1.35, as named by OOSSize.
    ''' </summary>
    Private Function GetOutOfSpecStamp(ByRef releaseFiles As List(Of String)) As List(Of Aspose.Pdf.Stamp)

        Dim stamps As New List(Of Aspose.Pdf.Stamp)

        ' The width is 420 points and the height follows the bitmap's aspect ratio through
        ' LogoInfo. Zero margins mean centred placement, although the stamps below set their own
        ' alignment.
        Dim oss As New LogoInfo(0, 0, 0, 420, My.Resources.Resources.OutOfSpec)

        Dim tempFile As String = System.IO.Path.GetTempFileName
        System.IO.File.Delete(tempFile)
        ' 拡張子を変更する
        Dim tempBmp As String = System.IO.Path.ChangeExtension(tempFile, "bmp")
        oss.Image.Save(tempBmp)
        releaseFiles.Add(tempBmp)

        ' Example: the 1.35 stamp is 420 × 1.35 = 567 points wide, and its height is scaled by the
        ' same factor.
        For Each zoom As Double In {1.0, 1.35}
            Dim fSize As Double = zoom

            Dim image As New Aspose.Pdf.ImageStamp(tempBmp)
            image.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
            image.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

            image.Width = oss.Width * fSize
            image.Height = oss.Height * fSize
            image.Quality = 10

            stamps.Add(image)
        Next

        Return stamps

    End Function


    ''' <summary>
    ''' Loads the PDF at basePdf and runs the document overload on it. The loaded document is
    ''' disposed afterwards.
    ''' </summary>
    Private Sub AddPdfAndSecurity(basePdf As String, outPdf As String, submittals As List(Of String), addPdfs As List(Of String), addStart As Boolean)
        Dim basePdfDoc As New Aspose.Pdf.Document(basePdf)
        AddPdfAndSecurity(basePdfDoc, outPdf, submittals, addPdfs, addStart)
        basePdfDoc.Dispose()
    End Sub

    ''' <summary>
    ''' Appends submittals, inserts or appends the add files, then saves a temporary copy and writes
    ''' an encrypted, print-only version to outPdf.
    ''' </summary>
    Private Sub AddPdfAndSecurity(pdfBaseDoc As Aspose.Pdf.Document, outPdf As String, submittals As List(Of String), addPdfs As List(Of String), addStart As Boolean)
        ' Source documents stay open until Finally, because the pages added from them are still in
        ' use when the base document is saved.
        Dim openedDocs As New List(Of Aspose.Pdf.Document)

        'Submittalの添付
        If submittals IsNot Nothing Then
            ' Submittals always go at the end of the base document, in list order. Missing files
            ' are skipped.
            For Each path In submittals
                If System.IO.File.Exists(path) Then
                    Dim submittalDoc As New Aspose.Pdf.Document(path)
                    openedDocs.Add(submittalDoc)
                    pdfBaseDoc.Pages.Add(submittalDoc.Pages)
                End If
            Next
        End If

        'Addファイルの差込
        If addPdfs IsNot Nothing Then
            ' With addStart, files are inserted at the front in list order. For example, A with 2
            ' pages and B with 3 go to pages 1–2 and 3–5, and the report starts at page 6. Without
            ' addStart they are appended after the submittals.
            Dim addPos As Integer = 1

            For Each path In addPdfs
                If System.IO.File.Exists(path) Then
                    Dim addDoc As New Aspose.Pdf.Document(path)
                    openedDocs.Add(addDoc)
                    If addStart Then
                        pdfBaseDoc.Pages.Insert(addPos, addDoc.Pages)
                        addPos += addDoc.Pages.Count
                    Else
                        pdfBaseDoc.Pages.Add(addDoc.Pages)
                    End If
                End If
            Next
        End If

        Dim tempFullPath As String = ""

        ' An unoptimised copy is saved first so that the fallback below can reload it if
        ' optimising or encrypting fails.
        Dim path2 As String = System.IO.Path.GetTempFileName
        pdfBaseDoc.Save(path2)
        tempFullPath = path2


        ' Duplicate streams are linked and unused objects and streams removed, while fonts stay
        ' embedded.
        Dim optSave As New Aspose.Pdf.Document.OptimizationOptions
        optSave.LinkDuplcateStreams = True
        optSave.RemoveUnusedObjects = True
        optSave.RemoveUnusedStreams = True
        optSave.UnembedFonts = False
        pdfBaseDoc.OptimizeResources(optSave)

        Try
            ' Encrypts with AES at 128 bits and an empty user password, so the file opens without
            ' a prompt. Only printing and screen readers are allowed.
            Dim pdfSecu As New Aspose.Pdf.Facades.PdfFileSecurity(pdfBaseDoc)
            Dim privilege As Aspose.Pdf.Facades.DocumentPrivilege = Aspose.Pdf.Facades.DocumentPrivilege.ForbidAll
            privilege.AllowPrint = True
            privilege.AllowScreenReaders = True
            privilege.PrintAllowLevel = 2
            pdfSecu.EncryptFile("", "OWNER_PASSWORD_PLACEHOLDER", privilege, Aspose.Pdf.Facades.KeySize.x128, Aspose.Pdf.Facades.Algorithm.AES)
            pdfSecu.Save(outPdf)
        Catch ex As Exception
            ' The fallback reloads the saved copy and optimises it without RemoveUnusedObjects,
            ' then encrypts and saves it with the same permissions.
            Using baseReDoc As New Aspose.Pdf.Document(tempFullPath)
                Dim optSave2 As New Aspose.Pdf.Document.OptimizationOptions
                optSave2.LinkDuplcateStreams = True
                optSave2.RemoveUnusedStreams = True
                optSave2.UnembedFonts = False
                baseReDoc.OptimizeResources(optSave2)

                Dim pdfSecu As New Aspose.Pdf.Facades.PdfFileSecurity(baseReDoc)
                Dim privilege As Aspose.Pdf.Facades.DocumentPrivilege = Aspose.Pdf.Facades.DocumentPrivilege.ForbidAll
                privilege.AllowPrint = True
                privilege.AllowScreenReaders = True
                privilege.PrintAllowLevel = 2
                pdfSecu.EncryptFile("", "OWNER_PASSWORD_PLACEHOLDER", privilege, Aspose.Pdf.Facades.KeySize.x128, Aspose.Pdf.Facades.Algorithm.AES)
                pdfSecu.Save(outPdf)
            End Using
        Finally
            ' The temp copy and the opened source documents are released whether or not encryption
            ' succeeded.
            If System.IO.File.Exists(tempFullPath) Then
                System.IO.File.Delete(tempFullPath)
            End If
            For Each openedDoc In openedDocs
                openedDoc.Dispose()
            Next
        End Try
    End Sub

    Private Sub InsertPdfPage(tempPdf As String, basePdfDoc As Aspose.Pdf.Document, addPdf As String, insertPageNumber As Integer)
        ' Example: for insertPageNumber 3 and a 3-page drawing file, pages 3, 4 and 5 are deleted
        ' and the drawing pages inserted at 3, so the page count is unchanged. An empty or missing
        ' path does nothing.
        If addPdf.Length > 0 AndAlso (System.IO.File.Exists(addPdf)) Then
            '差込みがある場合処理
            Using addPdfDoc As New Aspose.Pdf.Document(addPdf)
                Dim deletePages As New List(Of Integer)
                Dim i As Integer = insertPageNumber

                For j As Integer = 0 To addPdfDoc.Pages.Count - 1
                    deletePages.Add(i)
                    i += 1
                Next

                basePdfDoc.Pages.Delete(deletePages.ToArray)
                basePdfDoc.Pages.Insert(insertPageNumber, addPdfDoc.Pages)

                ' Save with no path writes the document back to the stream it was loaded from,
                ' which is the ReadWrite stream on tempPdf.
                basePdfDoc.Save()
            End Using
        End If
    End Sub
#End Region

#Region "印刷処理"

    ''' <summary>
    ''' 規定のプリンタを設定します。
    ''' </summary>
    ''' <param name="printerName">プリンタ名</param>
    Private Sub SetActivePrinter(ByVal printerName As String)

        ' Finds the printer through the WMI Win32_Printer class and calls its SetDefaultPrinter
        ' method.
        Dim mos As New ManagementObjectSearcher("Select * from Win32_Printer")
        Dim moc As ManagementObjectCollection = mos.Get()
        If moc IsNot Nothing Then
            Dim isDetect As Boolean = False

            For Each printer As ManagementObject In moc
                If CStr(printer.Item("Name")) = printerName Then
                    ' A returnValue of 0 means success. Any other value, or no printer with that
                    ' name, leaves isDetect False and skips the wait.
                    If Convert.ToInt64(printer.InvokeMethod("SetDefaultPrinter", Nothing, Nothing).Item("returnValue")) <> 0 Then
                        Exit For
                    Else
                        'OK
                        isDetect = True
                        Exit For
                    End If
                End If
            Next

            ' The change may not be visible at once, so GetActivePrinter is polled up to 11 times,
            ' 3 seconds apart (about 33 seconds at most), until it reports the new default.
            If isDetect Then
                For i As Integer = 0 To 10
                    If printerName = GetActivePrinter() Then
                        Exit For
                    Else
                        Threading.Thread.Sleep(3000)
                    End If
                Next
            End If

            moc.Dispose()
        End If

        mos.Dispose()

    End Sub

    ''' <summary>
    ''' 規定のプリンタ名を取得する
    ''' </summary>
    ''' <returns>プリンタ名</returns>
    Private Function GetActivePrinter() As String
        ' A new PrintDocument starts on the system default printer, so its printer name is the
        ' current default. The result is Nothing when no printers are installed.
        Dim printerName As String = Nothing
        If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
            Dim doc As New System.Drawing.Printing.PrintDocument()
            printerName = doc.PrinterSettings.PrinterName
            doc.Dispose()
        End If

        Return printerName
    End Function

#End Region

#Region "ファイル作成・更新"
    ''' <summary>
    ''' 帳票ブックのファイルを作成または更新します。
    ''' </summary>
    ''' <param name="reportBook">作成・更新するブック</param>
    ''' <returns>作成・更新に成功したシート数</returns>
    Public Function CreateFile(ByRef reportBook As Belnedex.ExBook.EC.ReportBook, ByVal progress As AnotherThreadProgress) As Integer
        ' doneSheets holds the workbook names of the sheets written successfully. Its count is the
        ' return value, and it decides which workbook sheets survive at the end.
        Dim doneSheets As New List(Of String)
        PutLog("CreateFile START")
        ' The module-level image list is rebuilt on every call, so it holds only the images of the
        ' most recent book.
        pdfAddImages = New List(Of ReportSheet.PDFAddImageInfo)
        Try
            'ファイルを開く
            reportBook.Open()
        Catch ex As Exception
            ' On any open failure the book is closed and 0 is returned, so callers skip saving.
            reportBook.Close()
            Return 0
        End Try

        If reportBook.ExBook Is Nothing Then
            MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0013F0017"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            reportBook.Close()
            Return 0
        End If

        ' The sheets are copied to a list first because UpdateSheets can remove a failed sheet
        ' from the book during the loop.
        Dim sheets As New List(Of Belnedex.ExBook.EC.ReportSheetBase)
        For sheetIndex As Integer = 0 To reportBook.SheetsCount - 1
            sheets.Add(reportBook.Sheets(sheetIndex))

        Next

        ' For ordinary sheets the workbook name is "{start page}_{sheet name}". For example,
        ' sheets X and Y with PrePageCnt 2 and 3 become "1_X" and "3_Y", and the next sheet would
        ' start at 6. Sheets with no pages get a start page but are not written.
        Dim actualStartPageNo As Integer = 1
        Dim sheetName As String = ""
        For Each sheet As ReportSheet In sheets
            If progress.CancellationPending Then
                ' 帳票の出力を中断する場合
                reportBook.Close()
                Return 0
            End If

            ' ReportSheetOf_01 keeps its own sheet name, and ReportSheetOf_19 takes the name of
            ' the workbook's first sheet. Neither assigns StartPageNo or advances the page
            ' numbering.
            If TypeOf sheet Is ReportSheetOf_01 Then
                sheetName = sheet.SheetName
            ElseIf TypeOf sheet Is ReportSheetOf_19 Then
                sheetName = sheet.ReportBook.ExBook.Sheets(0).Text
            Else
                sheetName = String.Format("{0}_{1}", actualStartPageNo, sheet.SheetName)

                sheet.StartPageNo = actualStartPageNo
                sheet.PDFAddImages = Nothing
                If sheet.PrePageCnt <= 0 Then
                    'シートの印刷ﾍﾟｰｼﾞ数=0の場合
                    Continue For
                Else
                    actualStartPageNo += sheet.PrePageCnt
                End If
            End If

            ' Names are cut to 31 characters, the Excel limit for sheet names.
            If sheetName.Length > 31 Then
                sheetName = sheetName.Substring(0, 31)
            End If

            ' When the base sheet exists, it is copied under the new name, after
            ' InsertAfterSheetName if one is given. UpdateSheets then fills that copy.
            With sheet.ReportBook.ExBook
                If Not String.IsNullOrWhiteSpace(sheet.BaseSheetName) Then
                    If .Sheets.Contains(sheet.BaseSheetName) Then
                        If String.IsNullOrWhiteSpace(sheet.InsertAfterSheetName) Then
                            .Sheets.Copy(.Sheets(sheet.BaseSheetName), sheetName)
                        Else
                            .Sheets.Copy(.Sheets(sheet.BaseSheetName), sheetName, .Sheets(sheet.InsertAfterSheetName))
                        End If
                    End If
                End If
                sheet.OutputSheetName = sheetName
            End With

            ' The first failed sheet returns 0 immediately without closing the book. Both callers
            ' close it afterwards.
            If UpdateSheets(sheet, sheetName) = True Then
                doneSheets.Add(sheetName)
            Else
                Return 0
            End If

            ' Copies of the sheet's images are collected into the module-level list.
            If sheet.PDFAddImages IsNot Nothing AndAlso sheet.PDFAddImages.Count > 0 Then
                For Each info In sheet.PDFAddImages
                    pdfAddImages.Add(New ReportSheet.PDFAddImageInfo(info.Image, info.Page, info.Orient))
                Next
            End If

        Next

        ' Walking backwards keeps RemoveAt from shifting sheets not yet checked. Every workbook
        ' sheet not written in this run is removed, including the base sheets used as templates.
        If doneSheets.Count <> 0 Then
            ' deleteしていないシートしか残っていなくなる
            For j As Integer = reportBook.ExBook.Sheets.Count - 1 To 0 Step -1
                If Not doneSheets.Contains(reportBook.ExBook.Sheets(j).Text) Then
                    reportBook.ExBook.Sheets.RemoveAt(j)
                End If
            Next
            reportBook.SetActiveSheetNo(0)

        End If

        PutLog("CreateFile END")
        Return doneSheets.Count

    End Function
    ''' <summary>
    ''' Fills the named workbook sheet through the report sheet's UpdateSheet. An empty name, a
    ''' missing sheet, a False result or an exception counts as failure, and a failed report sheet
    ''' is removed from its book.
    ''' </summary>
    Private Function UpdateSheets(sheet As Belnedex.ExBook.EC.ReportSheetBase, ByVal sheetName As String) As Boolean

        If sheetName Is Nothing OrElse sheetName = "" Then
            Return False
        End If

        Dim UpdateSuccess As Boolean = False

        If sheet.ReportBook.ExBook.Sheets.Contains(sheetName) Then
            Dim _sheet As Belnedex.ExBook.EC.ExSheet = sheet.ReportBook.ExBook.Sheets(sheetName)
            If _sheet Is Nothing = False Then
                Try
                    UpdateSuccess = sheet.UpdateSheet(_sheet)
                Catch ex As Exception
                    MessageBox.Show(String.Format(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0013M0013"), Convert.ToString(sheetName)) & Environment.NewLine & Environment.NewLine & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    UpdateSuccess = False
                End Try
            End If
        End If

        If Not UpdateSuccess Then
            sheet.ReportBook.Remove(sheet)
        End If

        Return UpdateSuccess
    End Function

    ''' <summary>
    ''' File出力後ファイルを開く
    ''' </summary>
    ''' <param name="ownerForm">親フォーム。null指定可</param>
    ''' <param name="filePathList">開くファイルのパスリスト</param>
    ''' <param name="processName">Prosess名</param>
    Public Sub RunApplication(ownerForm As System.Windows.Forms.Form, filePathList As List(Of String), processName As String)
        ' Opens each path with the shell, reports any failure in one message box, and on success
        ' brings the opened application's window to the front. An empty list does nothing.
        If filePathList.Count = 0 Then
            'ファイル名が一つも存在しない時。
            Return
        End If

        'ファイルを開く
        Dim activeForm As System.Windows.Forms.Form = System.Windows.Forms.Form.ActiveForm
        Dim tempCursor As Cursor = Nothing
        If activeForm IsNot Nothing Then
            tempCursor = activeForm.Cursor
            activeForm.Cursor = Cursors.WaitCursor
        End If
        Dim exception As Exception = Nothing

        'ファイルを開いているプロセスを取得する
        Dim process As System.Diagnostics.Process = Nothing

        ' Every path is tried even after a failure. Only the first exception is kept, and process
        ' ends as the result of the last successful start.
        For Each filePath As String In filePathList
            Try
                process = System.Diagnostics.Process.Start(filePath)
            Catch ex As Exception
                If exception Is Nothing Then exception = ex
            End Try
        Next


        If exception Is Nothing Then
            '上にあげる
            If process Is Nothing Then
                ' Process.Start returns Nothing when no new process is started, for example when
                ' the file is handed to an application already running. In that case the first
                ' process matching processName is used instead.
                If processName Is Nothing = False AndAlso processName.Length > 0 Then

                    Dim processes = System.Diagnostics.Process.GetProcessesByName(processName)

                    If processes.Length > 0 Then
                        process = processes(0)
                    End If

                End If
            End If
            If process IsNot Nothing Then
                ' SetForegroundWindow is the user32 function declared at the top of this module.
                ReportManeger.SetForegroundWindow(process.MainWindowHandle)
            End If
            If activeForm IsNot Nothing Then
                activeForm.Cursor = tempCursor
            End If
        Else
            If activeForm IsNot Nothing Then
                activeForm.Cursor = tempCursor
            End If
            Dim resources As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
            Dim message As String = String.Empty
            ' A single path names its file in the message, while several paths use a general
            ' message. The first exception's text is appended either way.
            If filePathList.Count = 1 Then
                message = String.Format(resources.GetString("D0013M0014"), System.IO.Path.GetFileName(filePathList(0)))
            Else
                message = resources.GetString("D0013M0015")
            End If
            If exception IsNot Nothing Then
                message = message & exception.Message
            End If
            MessageBox.Show(DirectCast(ownerForm, System.Windows.Forms.IWin32Window), message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub
#End Region

#Region "Input / Output"
    ''' <summary>
    ''' ファイルが別のプロセスにより開かれているかを調査します。
    ''' </summary>
    ''' <param name="filePath">調査するファイルのパス</param>
    ''' <returns>別のプロセスにより開かれていればTrue、そうでなければFalse</returns>
    Public Function IsFileAlreadyOpen(filePath As String) As Boolean
        ' Tries to open the file for ReadWrite. Only an IOException, such as a sharing violation,
        ' counts as already open; other errors and a missing file return False.
        Dim isAlreadyOpen As Boolean = False

        If System.IO.File.Exists(filePath) = True Then
            Dim fs As IO.FileStream = Nothing
            Try
                fs = IO.File.Open(filePath, IO.FileMode.Open, IO.FileAccess.ReadWrite)
            Catch ex As System.IO.IOException
                isAlreadyOpen = True
            Catch ex As Exception
            End Try

            If fs Is Nothing = False Then
                Try
                    fs.Close()
                Catch ex As Exception
                End Try
            End If
        End If

        Return isAlreadyOpen
    End Function

    ''' <summary>
    ''' ファイルに書き込めるかを調査します。
    ''' </summary>
    ''' <param name="filePath">調査するファイルのパス</param>
    ''' <returns>書き込めればTrue、そうでなければFalse</returns>
    Public Function IsFileWrite(filePath As String) As Boolean
        ' Tries OpenWrite on the file without changing its contents. IOException or
        ' UnauthorizedAccessException returns False; any other error or a missing file returns
        ' True.
        Dim isWrite As Boolean = True

        If System.IO.File.Exists(filePath) = True Then
            Dim fs As IO.FileStream = Nothing
            Try
                fs = IO.File.OpenWrite(filePath)
            Catch ex As System.IO.IOException
                isWrite = False
            Catch ex As UnauthorizedAccessException
                isWrite = False
            Catch ex As Exception
            End Try

            If fs Is Nothing = False Then
                Try
                    fs.Close()
                Catch ex As Exception
                End Try
            End If
        End If

        Return isWrite
    End Function

#End Region

#Region "RunAsync"

    ''' <summary>
    ''' Carries the result of a background job. The DoWork handler sets Status and the starting
    ''' method reads it from the same instance.
    ''' </summary>
    Public Class RunWorkerAsyncArgument
        Private _status As Boolean = False

        Public Sub New()
        End Sub

        Public Property Status() As Boolean
            Get
                Return Me._status
            End Get
            Set(ByVal value As Boolean)
                Me._status = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds a job's inputs in ReadOnly fields set once by the full constructor, so the worker
    ''' thread reads values the caller can no longer reassign.
    ''' </summary>
    Public Class OutputFileRunWorkerAsyncArgument
        Inherits RunWorkerAsyncArgument

        Public ReadOnly ExcelFilePathList As List(Of String) = Nothing
        Public ReadOnly ReportBookList As List(Of Belnedex.ExBook.EC.ReportBook) = Nothing
        Public ReadOnly OutputFolderPath As String = Nothing
        Public ReadOnly PrinterName As String = ""
        Public ReadOnly Submittals As List(Of String) = Nothing
        Public ReadOnly AddPdfs As List(Of String) = Nothing
        Public ReadOnly AddStart As Boolean = False
        Public ReadOnly Root As Root = Nothing
        Public ReadOnly PdfPath As String = Nothing
        Public ReadOnly PaperKind As Drawing.Printing.PaperKind

        ''' <summary>
        ''' Excel job form: empty printer name, no extra PDFs, no root and no pdfPath.
        ''' </summary>
        Public Sub New(reportBookList As List(Of Belnedex.ExBook.EC.ReportBook), outputFolderPath As String, paperKind As Drawing.Printing.PaperKind)
            Me.New(reportBookList, outputFolderPath, "", Nothing, Nothing, False, Nothing, Nothing, paperKind)
        End Sub

        ''' <summary>
        ''' Same as the full form with an empty printer name and no pdfPath.
        ''' </summary>
        Public Sub New(reportBookList As List(Of Belnedex.ExBook.EC.ReportBook), outputFolderPath As String, submittals As List(Of String), addPdfs As List(Of String), addStart As Boolean, root As Root, paperKind As Drawing.Printing.PaperKind)
            Me.New(reportBookList, outputFolderPath, "", submittals, addPdfs, addStart, root, Nothing, paperKind)
        End Sub

        Public Sub New(reportBookList As List(Of Belnedex.ExBook.EC.ReportBook), outputFolderPath As String, printerName As String, submittals As List(Of String), addPdfs As List(Of String), addStart As Boolean, root As Root, paperKind As Drawing.Printing.PaperKind)
            Me.New(reportBookList, outputFolderPath, printerName, submittals, addPdfs, addStart, root, Nothing, paperKind)
        End Sub

        ''' <summary>
        ''' Every other constructor chains here. Note that printerName comes before submittals, and
        ''' pdfPath comes just before paperKind.
        ''' </summary>
        Public Sub New(reportBookList As List(Of Belnedex.ExBook.EC.ReportBook), outputFolderPath As String, printerName As String, submittals As List(Of String), addPdfs As List(Of String), addStart As Boolean, root As Root, pdfPath As String, paperKind As Drawing.Printing.PaperKind)
            Me.ReportBookList = reportBookList
            Me.OutputFolderPath = outputFolderPath
            Me.PrinterName = printerName
            Me.Submittals = submittals
            Me.AddPdfs = addPdfs
            Me.AddStart = addStart
            Me.Root = root
            Me.PdfPath = pdfPath
            Me.PaperKind = paperKind
        End Sub
    End Class

#End Region

#Region "Debug"
    Public Sub PutLog(text As String)
    End Sub
#End Region

End Module
