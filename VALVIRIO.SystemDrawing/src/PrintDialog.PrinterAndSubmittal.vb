' Chooses a paper kind and matching Excel template from the default printer, builds page counts
' for an index sheet, creates extra report books from per-sheet templates, copies a finished PDF
' to the chosen output path, and collects submittal PDF files by model number. The no-argument
' GetDefaultPrinterPaperKind stores _defaultPrinterPaperKind, which GetPaperKind later reads to
' turn A4 into Letter. GetSubmittalDatas resets submittalModels and then calls GetPDFpath many
' times, which uses that list to add each model's file at most once. GetIndexPageCnt in AddReport
' mode calls SetIndexSheetInfo before counting, so the index entries are rebuilt before the
' index's own page count is taken.
Imports System.IO
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class PrintDialog
    Inherits DialogBase



    ''' <summary>
    ''' Determine Excel template
    ''' </summary>
    Private Sub GetDefaultPrinterPaperKind()
        ' Mono difference: Mono keeps a printer's settings once read and gives every later
        ' PrintDocument a default paper of kind Custom, taken below for "no default printer".
        ' Reading the printer list drops what it keeps; on Windows the read changes nothing.
        Drawing.Printing.PrinterSettings.InstalledPrinters.Count.ToString()
        ' This document is only used to read the default page settings of the current system
        ' default printer, and it is disposed once the paper kind is known.
        Dim pd As New System.Drawing.Printing.PrintDocument
        Dim b As Boolean = False
        Dim isDefaultPrinterChanged As Boolean = False

        ' This flag is cleared every time the template is chosen, whatever printer is found.
        VALVIRIO.SystemDrawing.Model.RootConstants.IsUseCarrierGrobalReport = False

        ' A False result means reading the paper size threw, for example when there is no usable
        ' default printer.
        b = GetDefaultPrinterPaperKind(pd, _defaultPrinterPaperKind)
        If Not b Then
            ' Each installed printer is made the system default in turn until a read of the paper
            ' kind succeeds; printers that cannot be set as default are skipped.
            For Each pn As String In Drawing.Printing.PrinterSettings.InstalledPrinters
                If SetDefaultPrinter(pn) Then
                    isDefaultPrinterChanged = True
                    b = GetDefaultPrinterPaperKind(pd, _defaultPrinterPaperKind)
                    If b Then Exit For
                End If
            Next
            ' The original default is restored only if at least one switch succeeded, so the
            ' user's default printer is left unchanged when this method returns.
            If isDefaultPrinterChanged Then
                SetDefaultPrinter(_root.ActivePrinterName)
            End If
            If Not b Then
                ' When no printer gives a paper kind, A4 is assumed.
                _defaultPrinterPaperKind = Drawing.Printing.PaperKind.A4
            End If
        End If

        pd.Dispose()
        ' Only Letter selects the Letter template; every other kind, including the A4 fallback and
        ' sizes such as Legal, selects the A4 template. The path is relative, under
        ' ExcelTemplates.
        If _defaultPrinterPaperKind = Drawing.Printing.PaperKind.Letter Then
            _templateFileName = Path.Combine("ExcelTemplates", "TCSelectionTool_Solvimex_Letter_template.xlsx")
        Else
            _templateFileName = Path.Combine("ExcelTemplates", "TCSelectionTool_Solvimex_A4_template.xlsx")
        End If
    End Sub


    ''' <summary>
    ''' On any exception the ByRef argument is left as it was, so the caller's field keeps its
    ''' previous value and only the False result signals failure.
    ''' </summary>
    Private Function GetDefaultPrinterPaperKind(pd As System.Drawing.Printing.PrintDocument, ByRef pk As System.Drawing.Printing.PaperKind) As Boolean
        Try
            pk = pd.DefaultPageSettings.PaperSize.Kind
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Calls the COM object WScript.Network through late binding. If the ProgID is not registered,
    ''' GetTypeFromProgID returns Nothing and CreateInstance throws; that and any failure of the
    ''' call itself end in False.
    ''' </summary>
    Public Function SetDefaultPrinter(ByVal printerName As String) As Boolean

        Try
            Dim net As Type = Type.GetTypeFromProgID("WScript.Network")
            Dim PrintNetwork As Object = Activator.CreateInstance(net)
            net.InvokeMember("SetDefaultPrinter", System.Reflection.BindingFlags.InvokeMethod, Nothing, PrintNetwork, New Object() {printerName})
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Get PaperKind.
    ''' </summary>
    ''' <param name="isDraw">You check is Draw.</param>
    ''' <returns></returns>
    Private Function GetPaperKind(Optional ByVal isDraw As Boolean = True) As System.Drawing.Printing.PaperKind

        ' A4 is the starting value, and it is also the result when isDraw is False or nothing is
        ' selected.
        Dim paperKind As System.Drawing.Printing.PaperKind = Drawing.Printing.PaperKind.A4
        If isDraw AndAlso paperSizeComboBox.SelectedItem IsNot Nothing Then
            ' The combined A4/Letter entry first maps to A4, and the check below may then turn it
            ' into Letter.
            If paperSizeComboBox.SelectedItem.Equals(PrintDialog._paperNameA4Letter) Then
                paperKind = Drawing.Printing.PaperKind.A4
            Else
                ' Any other selected item must be a PaperSize; DirectCast throws if it is not.
                paperKind = DirectCast(paperSizeComboBox.SelectedItem, System.Drawing.Printing.PaperSize).Kind
            End If
        End If
        ' Any A4 result becomes Letter when the default printer uses Letter. For example, with
        ' isDraw False the value starts as A4 and is returned as Letter on such a printer, while
        ' an explicit A5 selection is returned unchanged.
        If paperKind = Drawing.Printing.PaperKind.A4 AndAlso _defaultPrinterPaperKind = System.Drawing.Printing.PaperKind.Letter Then
            paperKind = _defaultPrinterPaperKind
        End If

        Return paperKind

    End Function


    ''' <summary>
    ''' Asks for the output location through InputExcelOrPdfFilePath, which sets OutputDirPath and
    ''' OutputFileTitle, then copies an existing PDF there. It returns True only when the copy
    ''' succeeds.
    ''' </summary>
    Public Function SavePDF(ownerForm As Form, sourcePdfPath As String) As Boolean
        Dim executeResult As Boolean = False
        Dim tmpImportBooks As List(Of Belnedex.ExBook.EC.ReportBook) = Nothing
        Dim tmpImportNames As List(Of String) = Nothing
        If Not InputExcelOrPdfFilePath(OutputMode.Pdf, tmpImportBooks, tmpImportNames) Then
            Return False
        End If

        ' The destination is OutputDirPath\OutputFileTitle plus the PDF extension, as set by the
        ' call above.
        Dim destinationPdfPat As String = Path.Combine(Me.OutputDirPath, Me.OutputFileTitle & PrintDialog._pdfExtension)
        Try
            ' An existing file at the destination is overwritten.
            File.Copy(sourcePdfPath, destinationPdfPat, True)
            executeResult = True
        Catch ex As Exception
            ' A failed copy shows the file name and the exception text as a warning; executeResult
            ' stays False and nothing is stored.
            MessageBox.Show(String.Format(Me.getString("D0013F0016"), Path.GetFileName(destinationPdfPat)) & System.Environment.NewLine & System.Environment.NewLine & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        ' The saved path is recorded in the document properties before the user is asked whether
        ' to open the file.
        If executeResult Then
            ' Save Pdf file path.
            Me._document.Properties.PdfOutputFolderPath = destinationPdfPat

            ' Confirm whether to see the output Pdf file.
            If MessageBox.Show(Me.getString("D0053M0004"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

                ' The file is opened with its associated application only if it still exists; an
                ' error from Process.Start is shown but does not change the returned True.
                If File.Exists(destinationPdfPat) Then
                    Try
                        Process.Start(destinationPdfPat)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try

                End If
            End If

        End If

        Return executeResult
    End Function

    ''' <summary>
    ''' <para>Get Index sheet Pagecount.</para>
    ''' </summary>
    Private Function GetIndexPageCnt(ByVal mode As GetPageCntMode) As Integer

        ' Check existence of Index sheet
        Dim indexReportSheet As ReportSheet = _indexReport.Reports(0)
        ' The page count is taken against the workbook sheet named by BaseSheetName when one is
        ' set, otherwise against the sheet named SheetName.
        Dim indexBaseSheet As Belnedex.ExBook.EC.ExSheet
        If Not String.IsNullOrWhiteSpace(indexReportSheet.BaseSheetName) Then
            indexBaseSheet = _pageCntReport.ExBook.Sheets(indexReportSheet.BaseSheetName)
        Else
            indexBaseSheet = _pageCntReport.ExBook.Sheets(indexReportSheet.SheetName)
        End If
        Dim sheetCnt As Integer = 0
        Select Case mode
            Case GetPageCntMode.AddReport

                ' In AddReport mode the output keys are passed in and the index entries are
                ' rebuilt first. The page count is then taken with True and stored on the index
                ' sheet, which is assumed to be a ReportSheetOf_03.
                indexReportSheet.OutputSystemKeys = _outputSystemKeys
                'Selection for Excel-output is narrowed down before pageCount-----S
                SetIndexSheetInfo()
                'Selection for Excel-output is narrowed down before pageCount-----E

                sheetCnt = indexReportSheet.GetPageCnt(indexBaseSheet, True)
                TryCast(_indexReport.Reports(0), ReportSheetOf_03).SetIndexPageCnt(sheetCnt)
            ' In RemoveReport mode the page count is taken with False and no state is changed.
            Case GetPageCntMode.RemoveReport
                sheetCnt = indexReportSheet.GetPageCnt(indexBaseSheet, False)
        End Select

        Return sheetCnt
    End Function
    ''' <summary>
    ''' Selection for Excel-output is narrowed down before pageCount-----
    ''' </summary>
    Private Sub SetIndexSheetInfo()

        ' The index entries are rebuilt only when the index report is in the print list, and only
        ' when there is at least one output sheet.
        If Not Me.printItemList.Items.Contains(_indexReport) Then
            Return
        End If
        Dim outputReportSheets = GetOutputReportSheets()
        If outputReportSheets.Count <= 0 Then
            Return
        End If

        ' A new Indexs list is assigned on each call, so entries do not pile up across repeated
        ' counts.
        Dim IndexReportSheet As ReportSheetOf_03 = TryCast(_indexReport.Reports.First(), ReportSheetOf_03)
        IndexReportSheet.Indexs = New List(Of ReportSheetOf_03.IndexValue)
        Dim baseSheet As Belnedex.ExBook.EC.ExSheet
        For Each sheet In outputReportSheets
            ' Sheets of these four types never get an index entry.
            If (TypeOf sheet Is ReportSheetOf_01) OrElse (TypeOf sheet Is ReportSheetOf_16) OrElse (TypeOf sheet Is ReportSheetOf_17) OrElse (TypeOf sheet Is ReportSheetOf_19) Then
                Continue For
            End If
            ' Unlike the index sheet, these sheets get no SheetName fallback: baseSheet stays
            ' Nothing when BaseSheetName is blank.
            baseSheet = Nothing
            If Not String.IsNullOrWhiteSpace(sheet.BaseSheetName) Then
                baseSheet = _pageCntReport.ExBook.Sheets(sheet.BaseSheetName)
            End If
            Dim sheetCnt As Integer = sheet.GetPageCnt(baseSheet, False)
            ' Sheets that produce zero pages are left out of the index.
            If sheetCnt > 0 Then
                IndexReportSheet.Indexs.Add(New ReportSheetOf_03.IndexValue(sheet.IndexName, sheet.SubIndexName, sheetCnt))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds the first print item whose first report is a ReportSheetOf_19. For each of its sheets
    ''' that has an existing template, it builds one ReportBook holding just that sheet. It returns
    ''' an empty list when there is no such item.
    ''' </summary>
    Private Function GetControlSettingReport(ByVal outputFilePath As String) As List(Of Belnedex.ExBook.EC.ReportBook)

        Dim addReports As New List(Of Belnedex.ExBook.EC.ReportBook)

        'This section finds the firstItem beginning to concurrent-print.
        Dim reportObj As ReportObject = Nothing
        For Each item In printItemList.Items
            reportObj = TryCast(item, ReportObject)
            If reportObj IsNot Nothing AndAlso reportObj.Reports IsNot Nothing AndAlso reportObj.Reports.Count <> 0 Then
                If TypeOf reportObj.Reports.First Is ReportSheetOf_19 Then
                    Exit For
                Else
                    ' Clearing reportObj on each miss means it is non-Nothing after the loop only
                    ' when the loop exited early on a match.
                    reportObj = Nothing
                End If
            Else
                reportObj = Nothing
            End If
        Next

        If reportObj Is Nothing Then
            Return addReports
        End If

        Dim templateName As String = ""
        Dim outputFileFullPath As String = ""
        Dim templatePath As String = "ExcelTemplates"
        ' Templates are read from ExcelTemplates\Europe under the application's startup folder.
        templatePath += "\Europe"

        Dim duplicationFileNameKeys As New Dictionary(Of String, Integer)
        For Each sheet In reportObj.Reports
            ' Only the first report was type-checked above; each sheet in the object is assumed to
            ' be a ReportSheetOf_19 and DirectCast throws otherwise.
            Dim rs = DirectCast(sheet, ReportSheetOf_19)
            ' Sheets with no template name, or whose template file is missing, are skipped without
            ' a message.
            If String.IsNullOrWhiteSpace(rs.TempFileName) Then
                Continue For
            End If
            templateName = Path.Combine(Application.StartupPath, templatePath, rs.TempFileName)
            If Not File.Exists(templateName) Then
                Continue For
            End If

            ' Repeated FileName values are numbered from the second one on. For example, three
            ' sheets named "X" with .xlsx templates produce X.xlsx, X_2.xlsx and X_3.xlsx. Skipped
            ' sheets are not counted.
            If duplicationFileNameKeys.ContainsKey(rs.FileName) Then
                duplicationFileNameKeys(rs.FileName) += 1
                outputFileFullPath = Path.Combine(outputFilePath, rs.FileName & "_" & duplicationFileNameKeys(rs.FileName) & Path.GetExtension(templateName))
            Else
                duplicationFileNameKeys(rs.FileName) = 1
                outputFileFullPath = Path.Combine(outputFilePath, rs.FileName & Path.GetExtension(templateName))
            End If

            Dim addBook As New Belnedex.ExBook.EC.ReportBook(templateName, outputFileFullPath)
            addBook.Add(sheet)
            addReports.Add(addBook)
        Next

        Return addReports
    End Function


    Private Sub GetSubmittalDatas()

        ' The list and the seen-model record are cleared before the folder check, so a missing
        ' Documents\SubmittalData folder leaves the list empty.
        Me.submittalDataList.Items.Clear()
        Me.submittalModels = New List(Of String)
        Dim submittalDataPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "SubmittalData")
        If Not Directory.Exists(submittalDataPath) Then
            Return
        End If

        ' The wait cursor and BeginUpdate are set only after the folder check and are undone at
        ' the end of the method.
        Me.Cursor = Cursors.WaitCursor
        Me.submittalDataList.BeginUpdate()

        ' One list per category. Their concatenation order below (outdoor, fan coil, BC
        ' controller, flow selector, option board, controller) sets the display order, whatever
        ' order the models are found in.
        Dim OuFan As New List(Of String)
        Dim FanCoil As New List(Of String)
        Dim BC_Controller As New List(Of String)
        Dim FlowSelectKit As New List(Of String)
        Dim OptionBoard As New List(Of String)
        Dim Controller As New List(Of String)
        For Each ts In _document.TubingSystems
            ' Tubing systems that fail either checkTS or isOutputTS contribute nothing.
            If Not checkTS(ts, True) OrElse Not isOutputTS(ts, True) Then Continue For

            Dim tempModel As String = ""
            ' The set outdoor unit's model, which depends on the anti-corrosion setting, is
            ' preferred; otherwise the first outdoor unit's model is used.
            If ts.SetOutdoorUnit IsNot Nothing Then
                tempModel = ts.SetOutdoorUnit.ModelName(ts.AntiCorrosion)
            ElseIf ts.OutdoorUnits IsNot Nothing AndAlso ts.OutdoorUnits.Count > 0 Then
                tempModel = ts.OutdoorUnits.ItemAt(0).GetModelName
            End If
            If Not String.IsNullOrWhiteSpace(tempModel) Then
                GetPDFpath(OuFan, submittalDataPath, tempModel)
            End If

            If ts.OutdoorUnits IsNot Nothing Then
                For Each ou In ts.OutdoorUnits
                    For Each op In ou.OptionBords
                        GetPDFpath(OptionBoard, submittalDataPath, op.Value.ModelNumber)
                    Next
                Next

                For Each ou In ts.OutdoorUnits
                    For Each op In ou.Options
                        For Each opt In op.Value
                            ' Each option key is looked up in the fixed outdoor-unit option data
                            ' to get its model number.
                            Dim datas = FixedDatas.OutdoorUnit_Options.Item(opt.Key)
                            GetPDFpath(OptionBoard, submittalDataPath, datas.ModelNumber)
                        Next
                    Next
                Next
            End If

            If ts.IndoorUnits IsNot Nothing Then
                For Each indoor In ts.IndoorUnits.GetIndoorUnits()
                    GetPDFpath(FanCoil, submittalDataPath, indoor.Master(False).ModelName)

                    For Each accessory In indoor.Accessories
                        GetPDFpath(OptionBoard, submittalDataPath, accessory.ModelNumber)
                    Next

                    ' The remote controller that is the master's included controller is skipped
                    ' once, at its first match; every other remote controller is listed.
                    Dim includeRemoteController As Boolean = False
                    For Each remoteController In indoor.RemoteControllers
                        If Not includeRemoteController AndAlso indoor.Master(False) IsNot Nothing AndAlso indoor.Master(False).IncludeRemoteController IsNot Nothing _
                        AndAlso remoteController Is indoor.Master(False).IncludeRemoteController Then
                            includeRemoteController = True
                        Else
                            GetPDFpath(OptionBoard, submittalDataPath, remoteController.ModelNumber)
                        End If
                    Next
                    If indoor.WirelessSender IsNot Nothing Then
                        GetPDFpath(OptionBoard, submittalDataPath, indoor.WirelessSender.ModelNumber)
                    End If
                    If indoor.ScheduleTimer IsNot Nothing Then
                        GetPDFpath(OptionBoard, submittalDataPath, indoor.ScheduleTimer.ModelNumber)
                    End If

                    ' The default panel is assumed to be a FixedIndoorUnit_Option; DirectCast
                    ' throws otherwise.
                    If indoor.Master(False).DefaultPanel IsNot Nothing Then
                        Dim datas = DirectCast(indoor.Master(False).DefaultPanel, FixedIndoorUnit_Option)
                        GetPDFpath(OptionBoard, submittalDataPath, datas.ModelNumber)
                    End If

                Next
            End If

            If ts.Ventilators IsNot Nothing Then
                For Each vt In ts.Ventilators
                    GetPDFpath(FanCoil, submittalDataPath, vt.Master.ModelName)

                    For Each accessory In vt.Accessories
                        GetPDFpath(OptionBoard, submittalDataPath, accessory.ModelNumber)
                    Next

                    'Concerning FIVE-941-----S
                    'Visualize scheduleTimerModel and remoteControllerModel, by adding GetData Method-----S
                    For Each remoconModel In vt.RemoteControllers
                        GetPDFpath(OptionBoard, submittalDataPath, remoconModel.ModelNumber)
                    Next

                    If vt.ScheduleTimer IsNot Nothing Then
                        GetPDFpath(OptionBoard, submittalDataPath, vt.ScheduleTimer.ModelNumber)
                    End If
                    'Concerning FIVE-941-----E
                    'Visualize scheduleTimerModel and remoteControllerModel, by adding GetData Method-----E

                Next
            End If

            If ts.ERVKits IsNot Nothing Then
                For Each vt In ts.ERVKits
                    GetPDFpath(FanCoil, submittalDataPath, vt.Master.ModelName)
                    'Concerning FIVE-941-----S
                    'Visualize scheduleTimerModel and remoteControllerModel, by adding GetData Method-----S
                    For Each remoconModel In vt.RemoteControllers
                        GetPDFpath(OptionBoard, submittalDataPath, remoconModel.ModelNumber)
                    Next

                    If vt.ScheduleTimer IsNot Nothing Then
                        GetPDFpath(OptionBoard, submittalDataPath, vt.ScheduleTimer.ModelNumber)
                    End If
                    'Concerning FIVE-941-----E
                    'Visualize scheduleTimerModel and remoteControllerModel, by adding GetData Method-----E

                Next
            End If

            If ts.HeaderJoints IsNot Nothing Then
                For Each hj In ts.HeaderJoints
                    If hj.Master IsNot Nothing Then
                        GetPDFpath(BC_Controller, submittalDataPath, hj.Master.Model)
                    End If

                Next
            End If

            If ts.OuConnectBranches IsNot Nothing Then
                For Each bch In ts.OuConnectBranches
                    GetPDFpath(BC_Controller, submittalDataPath, bch.Master.Model)
                Next
            End If

            If ts.GetDxKitBranches IsNot Nothing Then
                For Each bch In ts.GetDxKitBranches
                    GetPDFpath(BC_Controller, submittalDataPath, bch.Key.Model)
                Next
            End If

            If ts.Branches IsNot Nothing Then
                For Each bch In ts.Branches
                    GetPDFpath(BC_Controller, submittalDataPath, bch.Master.Model)
                Next
            End If

            If ts.FlowSelectors IsNot Nothing Then
                For Each fs In ts.FlowSelectors
                    ' When a flow selector has a downstream Dx, the Dx's inner flow-selector units
                    ' are listed instead of the selector's own master model.
                    Dim downDx = fs.GetDownStreamDx
                    If downDx Is Nothing Then
                        GetPDFpath(FlowSelectKit, submittalDataPath, fs.Master.Model)
                    Else
                        For Each fsUnit In downDx.GetDxInnerFsUnits
                            GetPDFpath(FlowSelectKit, submittalDataPath, fsUnit.Model)
                        Next
                    End If
                Next
            End If

            If ts.PMVKits IsNot Nothing Then
                For Each pmv In ts.PMVKits
                    ' PMV kits are listed only when they have a master with a non-blank model
                    ' name.
                    If pmv.Master IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(pmv.Master.ModelName) Then
                        GetPDFpath(OptionBoard, submittalDataPath, pmv.Master.ModelName)
                    End If
                Next
            End If
        Next

        ' Controller data comes from the whole document rather than per tubing system, so it is
        ' gathered once after the loop.
        Dim controllerDatas = CentralControl.GetReportControllerData(_document)
        For Each controllerData In controllerDatas
            GetPDFpath(Controller, submittalDataPath, controllerData.ModelNumber)
        Next


        Dim totals As New List(Of String)
        totals.AddRange(OuFan)
        totals.AddRange(FanCoil)
        totals.AddRange(BC_Controller)
        totals.AddRange(FlowSelectKit)
        totals.AddRange(OptionBoard)
        totals.AddRange(Controller)
        For Each submittal In totals
            submittalDataList.Items.Add(submittal)
        Next

        Me.submittalDataList.EndUpdate()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Adds to datas the highest-numbered file named model_N.pdf found anywhere under dataPath. A
    ''' model is processed at most once per GetSubmittalDatas run, because it is recorded in
    ''' submittalModels before any further checks.
    ''' </summary>
    Private Sub GetPDFpath(ByRef datas As List(Of String), dataPath As String, model As String)
        'FIVE-1494-----S
        If String.IsNullOrWhiteSpace(model) OrElse Me.submittalModels.Contains(model) Then
            Return
        End If
        Me.submittalModels.Add(model)
        ' A model containing characters not allowed in file names is skipped, but it stays
        ' recorded, so it is not tried again.
        If model.IndexOfAny(Path.GetInvalidFileNameChars) >= 0 Then
            Return
        End If

        ' Subfolders are searched too, so files with the same name in different folders compete on
        ' their number alone.
        Dim matchFiles = Directory.EnumerateFiles(dataPath, model & "_*.pdf", SearchOption.AllDirectories)

        Dim fileId As Integer = -1
        Dim maxFilePath As String = ""
        For Each filePath In matchFiles
            Dim fileNameId As Integer
            ' The part after "model_" must parse as an integer. For model ABC, files ABC_1.pdf,
            ' ABC_3.pdf and ABC_x.pdf give 1, 3 and a skip, so ABC_3.pdf wins, while ABC_DEF_2.pdf
            ' is skipped because "DEF_2" does not parse.
            If Not Integer.TryParse(Path.GetFileNameWithoutExtension(filePath).Substring(model.Length + 1), fileNameId) Then
                Continue For
            End If
            ' A strict greater-than keeps the first file found when two files share the highest
            ' number. Because fileId starts at -1, a file numbered 0 can be chosen but negative
            ' numbers never are.
            If String.IsNullOrWhiteSpace(filePath) OrElse fileNameId > fileId Then
                fileId = fileNameId
                maxFilePath = filePath
            End If
        Next

        ' When no file matches, nothing is added for this model.
        If Not String.IsNullOrWhiteSpace(maxFilePath) Then
            datas.Add(maxFilePath)
        End If

    End Sub

    ''' <summary>
    ''' The submittal list is rebuilt only when a report numbered No16 is in the print list, and it
    ''' is rebuilt at most once per call.
    ''' </summary>
    Private Sub reacquireSubmittalDatas()

        For Each item In printItemList.Items
            Dim reportObj = TryCast(item, ReportObject)
            If reportObj IsNot Nothing AndAlso reportObj.No = GlobalModule.ReportNo.No16 Then
                GetSubmittalDatas()
                Exit Sub
            End If
        Next
    End Sub

End Class
