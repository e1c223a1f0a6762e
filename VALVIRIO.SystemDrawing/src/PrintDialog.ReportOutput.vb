' Turns the print dialog's current choices into report output for Excel, PDF or a printer.
' getFooterInfo fills the shared footer fields: a coded, length-limited string for each Excel
' footer section, and plain text lists for PDF. SetReportInfo later copies those fields, the
' output mode, paper, quality and each report's option checkboxes onto a ReportSheet, so the
' footers must be built before the sheets are set up. For Excel, InputExcelOrPdfFilePath asks for
' a destination, collects the books and file names, and checks for overwrite, read-only and in-use
' files; OutputExcel then writes the books. For printing, GeneratePdfForPrint renders the selected
' reports into one PDF, and PrintReport sends an existing PDF to the chosen printer after the user
' confirms.
Imports System.IO
Imports System.Text
Imports Belnedex.Win.Drawing
Imports Belnedex.ExBook.EC
Imports System.Drawing.Printing
Imports VALVIRIO.SystemDrawing.Model.WaterPipingModule
Imports VALVIRIO.SystemDrawing.Model
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid

Partial Public Class PrintDialog
    Inherits DialogBase

#Region "Private Fields"

#End Region

#Region "Private method"

    ''' <summary>
    ''' Configures one sheet of the report the user selected. The footer values come from the fields
    ''' that getFooterInfo last filled, so a sheet set up before that call gets empty or stale
    ''' footers.
    ''' </summary>
    Private Sub SetReportInfo(currentRpt As ReportObject, sheet As ReportSheet, Optional existsCoverPage As Boolean = False)
        Dim paper As PaperKind
        ' Any other output mode leaves the sheet's ProcessingMode as it was.
        Select Case _outputMode
            Case GlobalModule.OutputMode.Print
                sheet.ProcessingMode = ReportSheet.OutputMode.Print
            Case GlobalModule.OutputMode.Excel
                sheet.ProcessingMode = ReportSheet.OutputMode.Excel
            Case GlobalModule.OutputMode.PDF
                sheet.ProcessingMode = ReportSheet.OutputMode.PDF
        End Select
        sheet.PicturePath = _root.AppConfig.PicturePath
        ' The paper kind depends on the sheet's own IsDraw flag, while the export and print paths
        ' below always call GetPaperKind(True).
        paper = GetPaperKind(sheet.IsDraw)
        sheet.PaperKind = paper
        sheet.OutputSystemKeys = _outputSystemKeys
        ' Only PDF output uses the quality combo. Index 0 gives Low, 1 gives Medium, and every
        ' other index gives High, including -1 when nothing is selected. Print and Excel output
        ' always use High.
        If _outputMode = GlobalModule.OutputMode.PDF Then
            Select Case qualityComboBox.SelectedIndex
                Case 0
                    sheet.Quarity = ReportSheet.QuarityMode.Low
                Case 1
                    sheet.Quarity = ReportSheet.QuarityMode.Medium
                Case Else
                    sheet.Quarity = ReportSheet.QuarityMode.High
            End Select
        Else
            sheet.Quarity = ReportSheet.QuarityMode.High
        End If
        sheet.HeaderImage = _headerImagePath
        sheet.ExistCoverPage = existsCoverPage
        sheet.FooterCenter = _footerCenter
        sheet.FooterRight = _footerRight
        sheet.FooterLeft = _footerLeft
        sheet.FooterCenterPdf = _footerCenterPdf
        sheet.FooterRightPdf = _footerRightPdf
        sheet.FooterLeftPdf = _footerLeftPdf

        ' The first Case whose TypeOf test passes wins, so if one listed sheet type derives from
        ' another, the order of these cases decides which flags are set. Sheet types not listed
        ' get no option flags. Each option is read by position, so a report's Options list must
        ' stay in exactly the order used here, and it must hold at least as many entries as the
        ' highest index read.
        Select Case True
            Case TypeOf sheet Is ReportSheetOf_04
                CType(sheet, ReportSheetOf_04).IsSystemNote = currentRpt.Options(0).Checked
            Case TypeOf sheet Is ReportSheetOf_05
                CType(sheet, ReportSheetOf_05).IsShowPrice = currentRpt.Options(0).Checked
                CType(sheet, ReportSheetOf_05).IsShowOutdoorUnitsCombined = currentRpt.Options(1).Checked
            Case TypeOf sheet Is ReportSheetOf_07
                CType(sheet, ReportSheetOf_07).IsShowPrice = currentRpt.Options(0).Checked
            Case TypeOf sheet Is ReportSheetOf_08
                ' ReportSheetOf_08 has three option layouts, chosen by option count and build
                ' region. With three or fewer options, SEER and SCOP are forced off and options 0
                ' to 2 give room info, safety equipment and the R32 graph exclusion. The count
                ' test runs first, so a Singapore build with three options also takes this branch.
                If currentRpt.Options.Count <= 3 Then
                    CType(sheet, ReportSheetOf_08).IsSEER = False
                    CType(sheet, ReportSheetOf_08).IsSCOP = False
                    CType(sheet, ReportSheetOf_08).IsRoomInfo = currentRpt.Options(0).Checked
                    CType(sheet, ReportSheetOf_08).ShowSafetyEquipment = currentRpt.Options(1).Checked
                    CType(sheet, ReportSheetOf_08).ExcludeR32Graph = currentRpt.Options(2).Checked
                ElseIf GlobalModule.GetBuildRegionKey() = GlobalModule.FirstRegionKeys.Singapore Then
                    ' On a Singapore build this layout is applied only when
                    ' IsSingaporeSmmsInfinity is set; otherwise no ReportSheetOf_08 flag is
                    ' touched. IsSCOP is never set in this branch, so it keeps its prior value.
                    If RootConstants.IsSingaporeSmmsInfinity Then
                        CType(sheet, ReportSheetOf_08).IsSEER = currentRpt.Options(0).Checked
                        CType(sheet, ReportSheetOf_08).IsRoomInfo = currentRpt.Options(1).Checked
                        CType(sheet, ReportSheetOf_08).ShowSafetyEquipment = currentRpt.Options(2).Checked
                        CType(sheet, ReportSheetOf_08).ExcludeR32Graph = currentRpt.Options(3).Checked
                    End If
                Else
                    ' This is the five-option layout. For example, with Count = 5 on a
                    ' non-Singapore build: 0 is SEER, 1 is SCOP, 2 is room info, 3 is safety
                    ' equipment and 4 is the R32 graph exclusion.
                    CType(sheet, ReportSheetOf_08).IsSEER = currentRpt.Options(0).Checked
                    CType(sheet, ReportSheetOf_08).IsSCOP = currentRpt.Options(1).Checked
                    CType(sheet, ReportSheetOf_08).IsRoomInfo = currentRpt.Options(2).Checked
                    CType(sheet, ReportSheetOf_08).ShowSafetyEquipment = currentRpt.Options(3).Checked
                    CType(sheet, ReportSheetOf_08).ExcludeR32Graph = currentRpt.Options(4).Checked
                End If
            Case TypeOf sheet Is ReportSheetOf_09
                CType(sheet, ReportSheetOf_09).IsHideLegend = currentRpt.Options(0).Checked
                CType(sheet, ReportSheetOf_09).IsShowLegendOnNewpage = currentRpt.Options(1).Checked
            Case TypeOf sheet Is ReportSheetOf_11
                CType(sheet, ReportSheetOf_11).IsShowElectricalIsolators = currentRpt.Options(0).Checked
                CType(sheet, ReportSheetOf_11).IsShowMcaMocp = currentRpt.Options(1).Checked
            Case TypeOf sheet Is ReportSheetOf_12
                CType(sheet, ReportSheetOf_12).IsHideLegend = currentRpt.Options(0).Checked
                CType(sheet, ReportSheetOf_12).IsShowLegendOnNewpage = currentRpt.Options(1).Checked
            Case TypeOf sheet Is ReportSheetOf_37
                CType(sheet, ReportSheetOf_37).IsShowElectricalIsolators = currentRpt.Options(0).Checked
                CType(sheet, ReportSheetOf_37).IsShowMcaMocp = currentRpt.Options(1).Checked
            Case TypeOf sheet Is ReportSheetOf_14
                CType(sheet, ReportSheetOf_14).IsShowElectricalIsolators = currentRpt.Options(0).Checked
                CType(sheet, ReportSheetOf_14).IsHideLegend = currentRpt.Options(1).Checked
                CType(sheet, ReportSheetOf_14).IsShowMcaMocp = currentRpt.Options(2).Checked
            Case TypeOf sheet Is ReportSheetOf_15
                CType(sheet, ReportSheetOf_15).IsShowDetailsInLegend = currentRpt.Options(0).Checked
            Case TypeOf sheet Is ReportSheetOf_24
                CType(sheet, ReportSheetOf_24).IsShowAverageDailyTemperature = currentRpt.Options(0).Checked
                CType(sheet, ReportSheetOf_24).IsShowOperationDays = currentRpt.Options(1).Checked
                CType(sheet, ReportSheetOf_24).IsShowCapacityTrend = currentRpt.Options(2).Checked
                CType(sheet, ReportSheetOf_24).IsShowMonthlyPowerConsumption = currentRpt.Options(3).Checked
                CType(sheet, ReportSheetOf_24).IsShowWeeklyPowerConsumption = currentRpt.Options(4).Checked
                CType(sheet, ReportSheetOf_24).IsShowMonthlyEnergyCostTrend = currentRpt.Options(5).Checked
                CType(sheet, ReportSheetOf_24).IsShowWeeklyEnergyCostTrend = currentRpt.Options(6).Checked
                CType(sheet, ReportSheetOf_24).IsShowAnnualEnergyCost = currentRpt.Options(7).Checked
                CType(sheet, ReportSheetOf_24).IsShowYearlyOutdoorTemperature = currentRpt.Options(8).Checked
                CType(sheet, ReportSheetOf_24).IsShowAnnualOutdoorActiveHours = currentRpt.Options(9).Checked
            Case TypeOf sheet Is ReportSheetOf_32
                ' The legend is always hidden for this sheet type; only option 0, the model list,
                ' comes from the user.
                CType(sheet, ReportSheetOf_32).IsHideLegend = True
                CType(sheet, ReportSheetOf_32).IsHideModelList = currentRpt.Options(0).Checked
                ' FlexAir multi details are always turned off for ReportSheetOf_32, _33 and _34,
                ' whatever the options say.
                CType(sheet, ReportSheetOf_32).IsFlexAirMultiDetails = False
            Case TypeOf sheet Is ReportSheetOf_33
                CType(sheet, ReportSheetOf_33).IsHideLegend = currentRpt.Options(0).Checked
                CType(sheet, ReportSheetOf_33).IsHideModelList = currentRpt.Options(1).Checked
                CType(sheet, ReportSheetOf_33).IsFlexAirMultiDetails = False
                CType(sheet, ReportSheetOf_33).IsShowMcaMocp = currentRpt.Options(2).Checked
            Case TypeOf sheet Is ReportSheetOf_34
                CType(sheet, ReportSheetOf_34).IsHideLegend = currentRpt.Options(0).Checked
                CType(sheet, ReportSheetOf_34).IsHideModelList = currentRpt.Options(1).Checked
                CType(sheet, ReportSheetOf_34).IsFlexAirMultiDetails = False
            Case TypeOf sheet Is ReportSheetOf_41
                ' ReportSheetOf_41 reads options 0 through 67, so its report needs at least 68
                ' options in this exact order. A new column must be inserted both in the options
                ' list and at the matching index here, or every later flag shifts by one.
                CType(sheet, ReportSheetOf_41).IsShowInput = currentRpt.Options(0).Checked
                CType(sheet, ReportSheetOf_41).IsShowSpecified = currentRpt.Options(1).Checked
                CType(sheet, ReportSheetOf_41).IsShowFloor = currentRpt.Options(2).Checked
                CType(sheet, ReportSheetOf_41).IsShowIndoorTagName = currentRpt.Options(3).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorTagName = currentRpt.Options(4).Checked
                CType(sheet, ReportSheetOf_41).IsShowRoomName = currentRpt.Options(5).Checked
                CType(sheet, ReportSheetOf_41).IsShowIndoorType = currentRpt.Options(6).Checked
                CType(sheet, ReportSheetOf_41).IsShowACLoad = currentRpt.Options(7).Checked
                CType(sheet, ReportSheetOf_41).IsShowOnCoilTemp = currentRpt.Options(8).Checked
                CType(sheet, ReportSheetOf_41).IsShowOnCoilTempIndoor = currentRpt.Options(9).Checked
                CType(sheet, ReportSheetOf_41).IsShowOnCoilTempDCB = currentRpt.Options(10).Checked
                CType(sheet, ReportSheetOf_41).IsShowOnCoilTempWBC = currentRpt.Options(11).Checked
                CType(sheet, ReportSheetOf_41).IsShowOnCoilTempOutdoor = currentRpt.Options(12).Checked
                CType(sheet, ReportSheetOf_41).IsShowOnCoilTempOutdoorDBC = currentRpt.Options(13).Checked
                CType(sheet, ReportSheetOf_41).IsShowOnCoilTempOutdoorWBC = currentRpt.Options(14).Checked
                CType(sheet, ReportSheetOf_41).IsShowCooling = currentRpt.Options(15).Checked
                CType(sheet, ReportSheetOf_41).IsShowCoolingTC = currentRpt.Options(16).Checked
                CType(sheet, ReportSheetOf_41).IsShowCoolingSC = currentRpt.Options(17).Checked
                CType(sheet, ReportSheetOf_41).IsShowHeatingTC = currentRpt.Options(18).Checked
                CType(sheet, ReportSheetOf_41).IsShowInputFanSpeed = currentRpt.Options(19).Checked
                CType(sheet, ReportSheetOf_41).IsShowAirFlowRate = currentRpt.Options(20).Checked
                CType(sheet, ReportSheetOf_41).IsShowESP = currentRpt.Options(21).Checked
                CType(sheet, ReportSheetOf_41).IsShowIndoorUnitQty = currentRpt.Options(22).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutput = currentRpt.Options(23).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnit = currentRpt.Options(24).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitIndoorType = currentRpt.Options(25).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitModelName = currentRpt.Options(26).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitCapacityCode = currentRpt.Options(27).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitCoolingCapacityRated = currentRpt.Options(28).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitSensibleCapacityRated = currentRpt.Options(29).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitCoolingCapacityCorrected = currentRpt.Options(30).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitSensibleCapacityCorrected = currentRpt.Options(31).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitFanSpeed = currentRpt.Options(32).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitAirVolume = currentRpt.Options(33).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitESP = currentRpt.Options(34).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitDN5dSetting = currentRpt.Options(35).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitJumperSetting = currentRpt.Options(36).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitAdditionalStaticPressure = currentRpt.Options(37).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitAirVolumeWithNoAddtional = currentRpt.Options(38).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitSoundLavel = currentRpt.Options(39).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitPowerSupply = currentRpt.Options(40).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitPowerInput = currentRpt.Options(41).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitDemension = currentRpt.Options(42).Checked
                CType(sheet, ReportSheetOf_41).IsShowOfferedIndoorUnitWeight = currentRpt.Options(43).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnit = currentRpt.Options(44).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitModelName = currentRpt.Options(45).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitCapacityCode = currentRpt.Options(46).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitModulesCombination = currentRpt.Options(47).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitModulesCombinationHeader = currentRpt.Options(48).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitModulesCombinationFollower = currentRpt.Options(49).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitCoolingCapacity = currentRpt.Options(50).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitCoolingCapacityCorrected = currentRpt.Options(51).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitCoolingCapacityRatedT3 = currentRpt.Options(52).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitCoolingCapacityRatedT1 = currentRpt.Options(53).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitPowerInput = currentRpt.Options(54).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitPowerInputCorrected = currentRpt.Options(55).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitPowerInputRatedT3 = currentRpt.Options(56).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitPowerInputRatedT1 = currentRpt.Options(57).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitPowerSupply = currentRpt.Options(58).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitPipingConnection = currentRpt.Options(59).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitPipingConnectionLiquid = currentRpt.Options(60).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitPipingConnectionGas = currentRpt.Options(61).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitPipingConnectionBalance = currentRpt.Options(62).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitDimension = currentRpt.Options(63).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitWeight = currentRpt.Options(64).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitSystemCombinationRatio = currentRpt.Options(65).Checked
                CType(sheet, ReportSheetOf_41).IsShowOutdoorUnitVrfSystemQty = currentRpt.Options(66).Checked
                CType(sheet, ReportSheetOf_41).IsShowNumberOfIndoorUnits = currentRpt.Options(67).Checked
        End Select
    End Sub

    ''' <summary>
    ''' Builds the three Excel footer sections in Excel header and footer code form (&amp;L, &amp;C
    ''' and &amp;R for the sections, &amp;P and &amp;N for page numbers), plus plain text lists for
    ''' PDF. The total length of all three coded strings is kept within maxLength. The right section
    ''' is never cut, the centre is cut next, and the left section gives way first.
    ''' </summary>
    Private Sub getFooterInfo(existsCoverPage As Boolean)
        Dim maxLength As Integer = 250
        Dim fontName As String = "Arial"
        Dim fontSize As Single = 9.0F
        ' Resetting the fields and creating new lists means repeated calls replace the footers
        ' instead of adding to the PDF lists.
        _footerRight = ""
        _footerCenter = ""
        _footerLeft = ""
        _footerRightPdf = New List(Of String)
        _footerCenterPdf = New List(Of String)
        _footerLeftPdf = New List(Of String)

        Dim versionText As String = getString("D0053F0046")
        Dim versions As String() = Split(Application.ProductVersion.ToString(), ".")
        If versions.Length >= 3 Then
            versionText = versionText & versions(0) & "." & versions(1) & "." & versions(2)
        End If
        Dim pageText As String = "Page &P of &N"
        If existsCoverPage Then
            ' With a cover page, the page number and the total are both reduced by one, so the
            ' cover is not counted.
            pageText = "Page &P-1 of &N-1 "
        End If
        Dim rightBuilder As New StringBuilder()
        rightBuilder.Append("&R")
        ' Adds the font name and size codes, which appear as &"[Arial]"&9 with the values above.
        rightBuilder.AppendFormat("&""[{0}]""&{1}", fontName, fontSize)
        rightBuilder.Append(versionText)
        rightBuilder.Append(Environment.NewLine)
        rightBuilder.Append(pageText)
        _footerRight = rightBuilder.ToString()
        ' The PDF right footer gets only the version line, without the page codes.
        _footerRightPdf.Add(versionText)

        ' The centre's first line is always empty, so the revision text sits on the second line,
        ' in line with the two-line right and left sections.
        Dim centerTopText As String = ""
        Dim revisionText As String = getString("D0053F0047") & _document.Properties.RevisionText
        Dim centerBuilder As New StringBuilder()
        centerBuilder.Append("&C")
        centerBuilder.AppendFormat("&""[{0}]""&{1}", fontName, fontSize)
        centerBuilder.Append(centerTopText)
        centerBuilder.Append(Environment.NewLine)
        centerBuilder.Append(revisionText)
        ' The centre is cut so that centre plus right fits the limit. For example, with right = 40
        ' and centre = 230 characters, the total of 270 is over 250, so the centre keeps its first
        ' 210 characters. centerBuilder itself is not shortened, and its full length is counted
        ' again below.
        Dim totalLength As Integer = centerBuilder.Length + rightBuilder.Length
        If totalLength > maxLength Then
            _footerCenter = centerBuilder.ToString().Substring(0, maxLength - rightBuilder.Length)
        Else
            _footerCenter = centerBuilder.ToString()
        End If
        _footerCenterPdf.Add(centerTopText)
        _footerCenterPdf.Add(revisionText)

        Dim subjectText As String = getString("D0053F0048") & _document.Properties.SubjectName.Trim()
        Dim preparedByText As String = getString("D0053F0049") & _document.Properties.PreparedByText.Trim()
        ' The cap of 110 covers the label prefix too, and it applies to both the Excel and the PDF
        ' left footer.
        If preparedByText.Length > 110 Then
            preparedByText = preparedByText.Substring(0, 110)
        End If
        Dim leftBuilder As New StringBuilder()
        leftBuilder.Append("&L")
        leftBuilder.AppendFormat("&""[{0}]""&{1}", fontName, fontSize)
        leftBuilder.Append(subjectText)
        leftBuilder.Append(Environment.NewLine)
        leftBuilder.Append(preparedByText)
        totalLength = leftBuilder.Length + centerBuilder.Length + rightBuilder.Length
        If totalLength > maxLength Then
            ' Case one: if dropping the prepared-by text would be enough, only the overflow is cut
            ' from the end of the left string, which eats into the prepared-by line only. For
            ' example, a total of 270 with a 40-character prepared-by text gives 230, which fits,
            ' so the last 20 characters are removed. preparedByText is unchanged here, so the PDF
            ' list still gets the full text.
            If totalLength - preparedByText.Length <= maxLength Then
                Dim leftText As String = leftBuilder.ToString().Substring(0, leftBuilder.Length - (totalLength - maxLength))
                leftBuilder.Clear()
                leftBuilder.Append(leftText)
            ElseIf totalLength - subjectText.Length - preparedByText.Length <= maxLength Then
                totalLength = totalLength - preparedByText.Length
                subjectText = subjectText.Substring(0, subjectText.Length - (totalLength - maxLength))
                preparedByText = ""
                leftBuilder.Clear()
                leftBuilder.Append("&L")
                leftBuilder.AppendFormat("&""[{0}]""&{1}", fontName, fontSize)
                leftBuilder.Append(subjectText)
                leftBuilder.Append(Environment.NewLine)
            Else
                ' Case three: even without both texts the limit is exceeded, so the Excel left
                ' footer is left empty, while the PDF list still gets the full texts.
                leftBuilder.Clear()
            End If
        End If
        _footerLeft = leftBuilder.ToString()
        _footerLeftPdf.Add(subjectText)
        _footerLeftPdf.Add(preparedByText)
    End Sub

    ''' <summary>
    ''' Returns True only when every check passes: the save dialog was accepted, there is at least
    ''' one book to write, the user agreed to the listed existing files, and none of the files is
    ''' read-only or in use. Both ByRef lists are replaced with new ones first, so callers get empty
    ''' lists when the function stops early. Print mode returns False without showing a dialog.
    ''' </summary>
    Private Function InputExcelOrPdfFilePath(outputMode As GlobalModule.OutputMode, ByRef outputItemList As List(Of ReportBook), ByRef fileNameList As List(Of String)) As Boolean
        Dim result As Boolean = False
        outputItemList = New List(Of ReportBook)
        fileNameList = New List(Of String)
        Dim dialogTitle As String = ""
        If outputMode = GlobalModule.OutputMode.Excel Then
            dialogTitle = getString("D0053F0025")
        ElseIf outputMode = GlobalModule.OutputMode.PDF Then
            dialogTitle = getString("D0053F0026")
        Else
            Return result
        End If
        If Not ShowSaveFileDialog(outputMode, dialogTitle) Then
            Return result
        End If

        ' OutputFileTitle is read only after the save dialog returns True. The main book is added
        ' only if it has sheets, and its name entry is the title plus extension without a
        ' directory.
        Dim outputBook As ReportBook = GetOutputReportBook(OutputFileTitle)
        If outputBook.SheetsCount > 0 Then
            outputItemList.Add(outputBook)
            If outputMode = GlobalModule.OutputMode.Excel Then
                fileNameList.Add(OutputFileTitle & _excelExtension)
            Else
                fileNameList.Add(OutputFileTitle & _pdfExtension)
            End If
        End If

        Dim updateList As List(Of String)
        If outputMode = GlobalModule.OutputMode.Excel Then
            ' Control-setting books are added only for Excel, each with a full path under
            ' OutputDirPath, so a PDF export has at most the main book.
            Dim settingBooks As List(Of ReportBook) = GetControlSettingReport(OutputDirPath)
            For Each settingBook As ReportBook In settingBooks
                outputItemList.Add(settingBook)
                fileNameList.Add(Path.Combine(OutputDirPath, settingBook.GetOutputFileName()))
            Next
        End If
        ' If there is nothing to write, the function returns False without any message.
        If outputItemList.Count <= 0 Then
            Return result
        End If

        ' A user who declines the file list that GetUpdateOutputDocumentList returns aborts the
        ' output.
        updateList = GetUpdateOutputDocumentList(OutputDirPath, fileNameList)
        If outputItemList.Count <> 0 AndAlso updateList.Count <> 0 Then
            Dim message As String = getString("D0053M0000") & vbCrLf
            For Each fileName As String In updateList
                message = message & vbCrLf & "'" & fileName & "'"
            Next
            If MessageBox.Show(message, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> DialogResult.Yes Then
                Return result
            End If
        End If

        ' The read-only and in-use checks run only when that list is not empty; an empty list
        ' skips both checks. outputItemList is known to be non-empty at this point.
        If outputItemList.Count <> 0 AndAlso updateList.Count <> 0 Then
            Dim readOnlyList As List(Of String) = GetDontWriteOutputDocumentList(OutputDirPath, fileNameList)
            If readOnlyList.Count <> 0 Then
                Dim message As String = getString("D0053M0001") & vbCrLf
                For Each fileName As String In readOnlyList
                    message = message & vbCrLf & "'" & fileName & "'"
                Next
                MessageBox.Show(message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Return result
            End If
        End If

        If outputItemList.Count <> 0 AndAlso updateList.Count <> 0 Then
            ' Files still open elsewhere stop the output, and all of them are named in a single
            ' message.
            Dim usingList As List(Of String) = GetUsingOutputDocumentList(OutputDirPath, fileNameList)
            If usingList.Count <> 0 Then
                Dim message As String = getString("D0053M0002") & vbCrLf
                For Each fileName As String In usingList
                    message = message & vbCrLf & "'" & fileName & "'"
                Next
                MessageBox.Show(message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Return result
            End If
        End If

        result = True
        Return result
    End Function

    ''' <summary>
    ''' If any selected report's first sheet is a ReportSheetOf_15, the central control image is
    ''' refreshed once before export. The loop stops at the first such report, and items that are
    ''' not ReportObject are skipped. Success depends only on
    ''' ReportManeger.OutputExcelAnotherThread.
    ''' </summary>
    Private Function OutputExcel(outputItemList As List(Of ReportBook), fileNameList As List(Of String)) As Boolean
        Dim result As Boolean = True
        Dim reportObj As ReportObject = Nothing
        For Each item As Object In printItemList.Items
            reportObj = TryCast(item, ReportObject)
            If reportObj IsNot Nothing AndAlso reportObj.Reports IsNot Nothing AndAlso reportObj.Reports.Count <> 0 Then
                If TypeOf reportObj.Reports.First() Is ReportSheetOf_15 Then
                    CentralControlImage.RefreshImage(_document, Nothing)
                    Exit For
                End If
                reportObj = Nothing
            End If
        Next

        Dim paper As PaperKind = GetPaperKind(True)
        result = ReportManeger.OutputExcelAnotherThread(Me, outputItemList, OutputDirPath, paper)
        If result Then
            ' The folder is stored in the document properties only after a successful export.
            _document.Properties.ExcelOutputFolderPath = OutputDirPath
            If MessageBox.Show(getString("D0053M0003"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = DialogResult.Yes Then
                Dim outputFiles As New List(Of String)
                For Each book As ReportBook In outputItemList
                    ' Paths are rebuilt from OutputDirPath and each book's file name, and only
                    ' files that exist are passed on to be opened.
                    Dim filePath As String = Path.Combine(OutputDirPath, book.GetOutputFileName())
                    If File.Exists(filePath) Then
                        outputFiles.Add(filePath)
                    End If
                Next
                ReportManeger.RunApplication(Me, outputFiles, _excelProcessName)
            End If
        End If
        Return result
    End Function

#End Region

#Region "Public method"

    ''' <summary>
    ''' Renders the selected reports into a single PDF at outputPdfPath, together with the submittal
    ''' files and any extra PDFs. Returns False when there is no book or it has no sheets.
    ''' Path.GetTempFileName creates an empty file, which serves as the book title and is deleted at
    ''' the end whatever the result.
    ''' </summary>
    Public Function GeneratePdfForPrint(ownerWindow As Form, outputPdfPath As String) As Boolean
        Dim result As Boolean = False
        Dim tempFilePath As String = Path.GetTempFileName()
        Dim outputBook As ReportBook = GetOutputReportBook(tempFilePath)
        If outputBook IsNot Nothing AndAlso outputBook.SheetsCount > 0 Then
            Dim reportObj As ReportObject = Nothing
            For Each item As Object In printItemList.Items
                reportObj = TryCast(item, ReportObject)
                If reportObj IsNot Nothing AndAlso reportObj.Reports IsNot Nothing AndAlso reportObj.Reports.Count <> 0 Then
                    ' Refreshes the central control image before rendering, in the same way as
                    ' OutputExcel.
                    If TypeOf reportObj.Reports.First() Is ReportSheetOf_15 Then
                        CentralControlImage.RefreshImage(_document, Nothing)
                        Exit For
                    End If
                    reportObj = Nothing
                End If
            Next

            Dim books As New List(Of ReportBook)
            books.Add(outputBook)
            Dim submittalFiles As List(Of String) = submittalDataList.Items.Cast(Of String)().ToList()
            Dim addPdfFiles As List(Of String) = addPdfList.Items.Cast(Of String)().ToList()
            Dim outputDir As String = Path.GetDirectoryName(outputPdfPath)
            Dim paper As PaperKind = GetPaperKind(True)
            ' The log file name is set only when there are no extra PDFs. It is the document's
            ' file name, or its default save-as name for an unsaved document, followed by "_" and
            ' a yyyyMMdd-HHmmss timestamp.
            If addPdfFiles.Count <= 0 Then
                ReportManeger.LogFileName = If(_document.FilePath.Length > 0, Path.GetFileName(_document.FilePath), Path.GetFileName(_document.GetSaveAsDefaultFilePath())) & "_" & Now.ToString("yyyyMMdd-HHmmss")
                result = ReportManeger.GeneratePdfForPrintAnotherThread(ownerWindow, books, outputDir, submittalFiles, _root, Nothing, False, outputPdfPath, paper)
            Else
                ' The radio button decides whether the extra PDFs go before or after the generated
                ' report.
                Dim addAtStart As Boolean = startOfExportRadioButton.Checked
                result = ReportManeger.GeneratePdfForPrintAnotherThread(ownerWindow, books, outputDir, submittalFiles, _root, addPdfFiles, addAtStart, outputPdfPath, paper)
            End If
        End If
        ' A failed delete is ignored, so it never changes the result.
        Try
            File.Delete(tempFilePath)
        Catch ex As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Prints a PDF that already exists at pdfPath on the printer named in the combo box. Returns
    ''' False without printing if the user declines the confirmation, which names that printer.
    ''' </summary>
    Public Function PrintReport(ownerForm As Form, pdfPath As String) As Boolean
        Dim result As Boolean = False
        If MessageBox.Show(String.Format(getString("D0053M0005"), printerComboBox.Text), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = DialogResult.Yes Then
            result = True
        End If
        If result Then
            Dim paper As PaperKind = GetPaperKind(True)
            result = ReportManeger.PrintPdfReportAnotherThread(ownerForm, pdfPath, printerComboBox.Text, _root, paper)
        End If
        Return result
    End Function

#End Region

End Class
