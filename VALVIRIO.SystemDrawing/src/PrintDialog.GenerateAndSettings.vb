' Builds and runs the print dialog's output: it fills the list of tubing systems and the list of
' reports, reads and writes the document's print settings, and starts print/PDF preview or Excel
' export. ReadPrintItem first calls GetTubingSystemList, which rebuilds _tsList, _tsHexErv, the
' _existsTs flags and several feature flags. ReadPrintItem then uses those flags to decide which
' reports to offer, and passes the system lists to GetReport. On the profile path, generate_Click
' applies a saved profile, runs the output, and then restores the dialog's own state in reverse
' order. Closing the dialog always writes the print settings and profiles back.
Imports MultiLanguageUtility.MultiLanguageUtility

Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataVisualization.Charting
Imports C1.C1Excel
Imports C1.Win.C1Command
Imports C1.Win.C1Input
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Ribbon
Imports C1.Win.C1Report
Imports ExcelCreator.XlsxCreator
Imports Belnedex.Win.Drawing
Imports Belnedex.CadDrawing
Imports Belnedex.CadDrawing.Common
Imports Common.Win.UI
Imports Common.Win.Dialogs
Imports Common.Win.API
Imports Common.Win.Drawing
Imports Common.Win.Common

Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.MultiTarget
Imports Belnedex.ExBook.EC

Partial Public Class PrintDialog
    Inherits DialogBase

    '2023.10.26 FlexAirの有無によりスタンド項目の出力有無を制御

    '2024.2.1 添付資料C-1「切削リスト」および、DXKit作図用データの出力

    '目次シート

    '2016.06.01 システム依存のマルチシート（複数帳票）

    '2023.07.06 「系統別資料(20)～(27)」の複数システムが混在する可能性がある帳票フォルダを新規追加

    'A4 / Letterの名称

    ''2019.01.20 依頼№809対応

    Private Sub generate_Click(sender As Object, e As EventArgs) Handles generateButton.Click
        ' When reports are grouped by system, generation stops here if checkExSheetName returns
        ' False; nothing has been changed yet, so there is nothing to restore.
        If reportIsBySystem() AndAlso Not checkExSheetName("", False) Then
            Return
        End If

        ' dummyList is created on every path but used only on the profile path; it is disposed at
        ' the end either way.
        Dim dummyList As New CheckedListBox()
        Dim profiles As OutputProfiles = Nothing
        Dim nowProfile As OutputProfile = Nothing
        Dim backupProfile As OutputProfile = Nothing
        Dim backupProfiles As OutputProfiles = Nothing
        Dim selectedIndex As Integer = -1

        ' backupProfile is filled by BackupNowProfile and later applied with SetOutputProfile.
        ' nowProfile and dummyList go to BackupNowSetting here and are handed back to
        ' ResetNowSetting after output, so the two calls must stay paired.
        If _OutputFrom = OutputFrom.FromProfile Then
            profiles = New OutputProfiles()
            nowProfile = profiles.Add()
            backupProfiles = New OutputProfiles()
            backupProfile = backupProfiles.Add()
            BackupNowProfile(backupProfile)
            BackupNowSetting(dummyList, nowProfile)
            selectedIndex = printItemList.SelectedIndex
            ' The copy gets the same size and position as printItemSelectList and is brought to
            ' front, so it covers the real list with a disabled grey one while the profile is
            ' applied.
            printItemSelectList.Parent.Controls.Add(dummyList)
            With dummyList
                .BeginUpdate()
                .IntegralHeight = printItemSelectList.IntegralHeight
                .Size = New Size(printItemSelectList.Width, printItemSelectList.Height)
                .Location = New Point(printItemSelectList.Left, printItemSelectList.Top)
                .Enabled = False
                .BackColor = Color.LightGray
                .BringToFront()
                .Name = "DummyprintItemSelectList"
                .EndUpdate()
                ' Visible and Refresh come after EndUpdate, so the overlay is painted before
                ' SetOutputProfile changes the list underneath.
                .Visible = True
                .Refresh()
            End With
            ' The profile is applied only once the overlay is in place.
            SetOutputProfile(backupProfile)
        End If

        ' This runs on both the profile path and the normal path, before either output mode
        ' starts.
        GetDefaultPrinterPaperKind()

        ' Print and Pdf share the preview dialog and differ only by the mode passed in. Excel
        ' export runs only if InputExcelOrPdfFilePath returns True. Any other mode produces no
        ' output but still goes through the restore below.
        Select Case _outputMode
            Case GlobalModule.OutputMode.Print, GlobalModule.OutputMode.Pdf
                Dim previewDialog As New PrintPreviewDialog(_root, _outputMode, Me)
                previewDialog.ShowDialog()
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' explicitly here.
                previewDialog.Dispose()
            Case GlobalModule.OutputMode.Excel
                Dim reportList As List(Of ReportBook) = Nothing
                Dim fileList As List(Of String) = Nothing
                If InputExcelOrPdfFilePath(GlobalModule.OutputMode.Excel, reportList, fileList) Then
                    OutputExcel(reportList, fileList)
                End If
        End Select

        ' This restore runs only on the profile path, in reverse of the setup above.
        ' ResetNowSetting runs before the copy is removed. The selected index is put back before
        ' the option panel is redrawn.
        If _OutputFrom = OutputFrom.FromProfile Then
            ResetNowSetting(dummyList, nowProfile)
            printItemSelectList.Parent.Controls.Remove(dummyList)
            printItemList.SelectedIndex = selectedIndex
            ' If no item is selected, or the selection is not a ReportObject, report stays Nothing
            ' and DispOptionSetting receives Nothing.
            Dim report As ReportObject = Nothing
            If printItemList.SelectedItem IsNot Nothing Then
                report = TryCast(printItemList.SelectedItem, ReportObject)
            End If
            DispOptionSetting(report)
        End If

        ' On the profile path the copy was already removed from its parent's Controls above, so
        ' only disposal remains.
        dummyList.Dispose()
        ' profiles is set only on the profile path, so this also tells whether nowProfile exists.
        ' nowProfile is disposed before its collection.
        If profiles IsNot Nothing Then
            nowProfile.Dispose()
            profiles.Dispose()
            backupProfile.Dispose()
            backupProfiles.Dispose()
        End If
    End Sub

    Private Sub closeButton_Click(sender As Object, e As EventArgs) Handles closeButton.Click
        ' Closing raises PrintDialog_Closing, which persists the settings, so the close button
        ' needs no saving of its own.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Settings and profiles are written on every close, whatever way the dialog is closed. The
    ''' page-count report is closed only if one was opened.
    ''' </summary>
    Private Sub PrintDialog_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WritePrintSetting()
        WriteProfiles()
        If _pageCntReport IsNot Nothing Then
            _pageCntReport.Close()
        End If
        InstDiagImageRelease()
    End Sub

    ''' <summary>
    ''' Items are added in the order the enum lists its values, and only Low, Medium and High
    ''' produce an entry.
    ''' </summary>
    Private Sub ReadOutputQuality()
        qualityComboBox.Items.Clear()
        For Each quality As OutputQuality In [Enum].GetValues(GetType(OutputQuality))
            Select Case quality
                Case OutputQuality.Low
                    qualityComboBox.Items.Add(getString("D0053F0000"))
                Case OutputQuality.Medium
                    qualityComboBox.Items.Add(getString("D0053F0001"))
                Case OutputQuality.High
                    qualityComboBox.Items.Add(getString("D0053F0002"))
            End Select
        Next
        ' Index 2 selects the third entry added, so at least three of the matched values must
        ' exist.
        qualityComboBox.SelectedIndex = 2
    End Sub

    ''' <summary>
    ''' This is the reverse of WritePrintSetting: it copies _document.PrintSetting into the
    ''' controls. Paper size is skipped in Excel mode.
    ''' </summary>
    Private Sub ReadPrintSetting()
        Dim item As Object
        With _document.PrintSetting
            If _outputMode <> GlobalModule.OutputMode.Excel Then
                ' The combo holds one combined A4/Letter name entry plus PaperSize objects. The
                ' combined entry is matched only when the stored kind is A4, and it never reaches
                ' the cast below. For example, a stored Letter matches a PaperSize entry whose
                ' Kind is Letter; if no entry matches, the current selection is left unchanged.
                For Each item In paperSizeComboBox.Items
                    If item.Equals(_paperNameA4Letter) Then
                        If PaperKind.A4 = .PaperSize Then
                            paperSizeComboBox.SelectedItem = item
                            Exit For
                        End If
                    ElseIf CType(item, PaperSize).Kind = .PaperSize Then
                        paperSizeComboBox.SelectedItem = item
                        Exit For
                    End If
                Next
            End If

            _headerImagePath = .HeaderImagePath

            Select Case .AddPdfPosition
                Case AddPdfPositionKeys.StartPosition
                    startOfExportRadioButton.Checked = True
                ' Any value other than StartPosition selects end of export.
                Case Else
                    endOfExportRadioButton.Checked = True
            End Select

            addPdfList.Items.Clear()
            ' A Nothing array and an empty array both leave the list empty.
            If .AddPdfFiles IsNot Nothing AndAlso .AddPdfFiles.Length > 0 Then
                addPdfList.Items.AddRange(.AddPdfFiles)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Any selection that is not a PaperSize (the combined A4/Letter entry) is saved as
    ''' PaperKind.A4, and so is no selection at all. ReadPrintSetting then maps A4 back to the
    ''' combined entry.
    ''' </summary>
    Private Sub WritePrintSetting()
        With _document.PrintSetting
            If _outputMode <> GlobalModule.OutputMode.Excel Then
                If paperSizeComboBox.SelectedItem IsNot Nothing Then
                    If paperSizeComboBox.SelectedItem.Equals(_paperNameA4Letter) Then
                        .PaperSize = PaperKind.A4
                    Else
                        .PaperSize = CType(paperSizeComboBox.SelectedItem, PaperSize).Kind
                    End If
                Else
                    .PaperSize = PaperKind.A4
                End If
            End If

            .HeaderImagePath = _headerImagePath

            ' Unless the start option is checked, the position is saved as EndPosition, which
            ' matches ReadPrintSetting treating any other value as the end position.
            If startOfExportRadioButton.Checked Then
                .AddPdfPosition = AddPdfPositionKeys.StartPosition
            Else
                .AddPdfPosition = AddPdfPositionKeys.EndPosition
            End If

            ' The array is sized to the list count and filled by CopyTo. An empty list is stored
            ' as Nothing rather than as a zero-length array.
            If addPdfList.Items.Count > 0 Then
                .AddPdfFiles = New String(addPdfList.Items.Count - 1) {}
                addPdfList.Items.CopyTo(.AddPdfFiles, 0)
            Else
                .AddPdfFiles = Nothing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Decides whether a system counts as an air-conditioning system. If it has outdoor and indoor
    ''' units, a custom system with any units passes. An LC or RAC system passes only if none of its
    ''' indoor units is a dummy. Any other system passes. Without both kinds of unit, a large PAC
    ''' passes, and with ventiERV a system with ventilators or ERV kits passes. Example: an RAC
    ''' system with one outdoor and two indoor units, one of them a dummy, returns False.
    ''' </summary>
    Private Function checkTS(ts As TubingSystem, Optional ventiERV As Boolean = False) As Boolean
        If ts.OutdoorUnits.Count > 0 AndAlso ts.IndoorUnits.GetIndoorUnits().Count > 0 Then
            ' A custom system whose Any checks fail is not rejected here; it falls through to the
            ' LC/RAC test below.
            If ts.IsCustom Then
                Dim hasOutdoor As Boolean = ts.OutdoorUnits.Any()
                Dim hasIndoor As Boolean = ts.IndoorUnits.Any()
                If hasOutdoor AndAlso hasIndoor Then
                    Return True
                End If
            End If
            If ts.IsLC OrElse ts.IsRAC Then
                Dim hasDummy As Boolean = False
                For Each indoor As IndoorUnit In ts.IndoorUnits.GetIndoorUnits()
                    If indoor.isDummy Then
                        hasDummy = True
                        Exit For
                    End If
                Next
                If Not hasDummy Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If
        ElseIf ts.isLargePAC Then
            Return True
        ElseIf ventiERV Then
            If ts.Ventilators.Count > 0 OrElse ts.ERVKits.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A Nothing system is always treated as output. Otherwise the system passes if its Key matches
    ''' a checked entry in systemSelectList, or, when ventiERV is set, if it has ventilators or ERV
    ''' kits, whether or not it is checked.
    ''' </summary>
    Private Function isOutputTS(ts As TubingSystem, Optional ventiERV As Boolean = False) As Boolean
        If ts Is Nothing Then
            Return True
        Else
            For Each outputSystem As OutputTubingSystem In systemSelectList.CheckedItems
                If outputSystem IsNot Nothing AndAlso outputSystem.Key = ts.Key Then
                    Return True
                End If
            Next
            If ventiERV Then
                If ts.Ventilators.Count > 0 OrElse ts.ERVKits.Count > 0 Then
                    Return True
                End If
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Every field is reset first, so repeated calls start from empty lists and cleared flags. Each
    ''' loop below only ORs bits into _existsTs or sets flags to True.
    ''' </summary>
    Private Sub GetTubingSystemList()
        _tsList = New List(Of TubingSystem)
        _tsHexErv = New List(Of TubingSystem)
        _existsTs = Nothing
        _contentFlexAirStand = False
        _isOutputDxKit = False
        _isOutputInstDiag = False
        _isOutputPartLoadTable = False

        Dim systemKeys As List(Of Integer)
        Dim partLoad As PartLoadDispData

        For Each ts As TubingSystem In _document.TubingSystems
            If checkTS(ts, False) Then
                _existsTs = _existsTs Or ExistsTS.System
                _tsList.Add(ts)
            End If
            ' One system can be added to both _tsList and _tsHexErv. The Contains check only stops
            ' a double entry in _tsHexErv when the system has both ventilators and ERV kits.
            If ts.Ventilators.Count > 0 Then
                _existsTs = _existsTs Or ExistsTS.HeatExchange
                _tsHexErv.Add(ts)
            End If
            If ts.ERVKits.Count > 0 Then
                _existsTs = _existsTs Or ExistsTS.ERVKit
                If Not _tsHexErv.Contains(ts) Then
                    _tsHexErv.Add(ts)
                End If
            End If
            ' The outer check skips later systems once a FlexAir stand has been found, and the
            ' inner loop stops at the first stand unit.
            If Not _contentFlexAirStand AndAlso ts.isFlexAir Then
                For Each indoor As IndoorUnit In ts.IndoorUnits.GetIndoorUnits()
                    _contentFlexAirStand = indoor.IsFlexAirStand
                    If _contentFlexAirStand Then
                        Exit For
                    End If
                Next
            End If
            ' GetPartLoadDispData stops being called once any system has cooling or heating rows.
            If Not _isOutputPartLoadTable Then
                partLoad = FixedDatas.PartLoadTable.GetPartLoadDispData(ts, Nothing)
                If partLoad IsNot Nothing Then
                    If partLoad.CoolingList.Count > 0 OrElse partLoad.HeatingList.Count > 0 Then
                        _isOutputPartLoadTable = True
                    End If
                End If
            End If
        Next

        If CentralControl.GetReportControllerData(_document).Count > 0 Then
            _existsTs = _existsTs Or ExistsTS.CentralControl
        End If

        ' The SPC bit is set only if the country and city of every system key are present in the
        ' weather data. A single missing city blocks the bit for all systems.
        systemKeys = _document.SeasonalPowerConsumption.DataSPC.SystemKeyList
        If systemKeys IsNot Nothing AndAlso systemKeys.Count > 0 Then
            Dim weatherData As FixedWeatherData = _document.SeasonalPowerConsumption.WeatherData
            Dim spcData As DataSPC = _document.SeasonalPowerConsumption.DataSPC
            Dim missingWeather As Boolean = False
            For Each key As Integer In systemKeys
                Dim country As String = spcData.CountryList(key)
                Dim city As String = spcData.CityList(key)
                If weatherData.WeatherDataArea.ContainsKey(country) Then
                    If Not weatherData.WeatherDataArea(country).Contains(city) Then
                        missingWeather = True
                        Exit For
                    End If
                Else
                    missingWeather = True
                    Exit For
                End If
            Next
            If Not missingWeather Then
                _existsTs = _existsTs Or ExistsTS.SPC
            End If
        End If

        ' Isometric views count only outside simple mode, matching where the isometric report (29)
        ' is offered.
        If Not RootConstants.IsSimpleMode Then
            For Each isometric As IsometricData In _document.IsometricDataCollection
                If isometric.IncludeInOutput Then
                    _existsTs = _existsTs Or ExistsTS.IsometricView
                    Exit For
                End If
            Next
        End If

        ' This flag depends on FixedDatas, not on the document's systems.
        If FixedDatas.DXKit_Details IsNot Nothing AndAlso FixedDatas.DXKit_Details.Count > 0 Then
            _isOutputDxKit = True
        End If

        ' Ventilators take precedence over ERV kits. If the region is not found, or both flags say
        ' neither kind is present, the name stays empty, and ReadPrintItem then offers neither
        ' OtherSystemList nor OtherSystemMaterialList.
        _otherSystemName = ""
        If FixedDatas.Region_ModelEnums.ContainsKey(_document.Properties.SecondRegion) Then
            Dim regionModel As FixedRegion_ModelEnum = FixedDatas.Region_ModelEnums(_document.Properties.SecondRegion)
            If Not regionModel.VentilatorLess Then
                _otherSystemName = getString("D0059F0014")
            ElseIf Not regionModel.ERVLess Then
                _otherSystemName = getString("D0001F0494")
            End If
        End If

        _isOutputInstDiag = _document.InstDiaglams.Any()

        selectAllSystemCheck.Checked = False
        With systemSelectList
            .BeginUpdate()
            .Items.Clear()
            ' _isAllSystemCheck is True only while items are being added and is reset before
            ' EndUpdate.
            _isAllSystemCheck = True
            ' _tsList entries come first, then _tsHexErv entries, all unchecked. A system held in
            ' both lists appears twice.
            For Each ts As TubingSystem In _tsList
                .Items.Add(New OutputTubingSystem(ts.Key, ts.DisplayText), False)
            Next
            For Each ts As TubingSystem In _tsHexErv
                .Items.Add(New OutputTubingSystem(ts.Key, ts.DisplayText), False)
            Next
            _isAllSystemCheck = False
            .EndUpdate()
        End With

        ' This must run after the list is rebuilt, because the new items replace any previous
        ' check state.
        getOutputSystemKeys()
    End Sub

    ''' <summary>
    ''' Report order in the list is the order of these Add calls. Each report is given the current
    ''' item count as its index, so indices stay contiguous even when optional reports are skipped.
    ''' </summary>
    Private Sub ReadPrintItem()
        GetTubingSystemList()

        ' allSystems is _tsList followed by _tsHexErv, so a system in both lists is included
        ' twice.
        Dim allSystems As New List(Of TubingSystem)
        allSystems.AddRange(_tsList)
        allSystems.AddRange(_tsHexErv)

        With printItemSelectList
            .BeginUpdate()
            .Items.Clear()
            .Items.Add(GetReport(GlobalModule.ReportNo.Cover, .Items.Count))
            .Items.Add(GetReport(GlobalModule.ReportNo.Notes, .Items.Count))
            ' The Index, InstrumentDiagram and MultiSystem reports are also kept in fields, so
            ' other code can reach them without searching the list.
            _indexReport = GetReport(GlobalModule.ReportNo.Index, .Items.Count)
            .Items.Add(_indexReport)
            ' SystemOverview is the only report added already checked. Its SubReportObject is
            ' added right after it and takes the next index.
            .Items.Add(GetReport(GlobalModule.ReportNo.SystemOverview, .Items.Count), CheckState.Checked)
            .Items.Add(New SubReportObject(GlobalModule.ReportNo.SystemOverview, .Items.Count, 0, getString("D0081F0021")))
            .Items.Add(GetReport(GlobalModule.ReportNo.EquipmentList, .Items.Count))
            .Items.Add(GetReport(GlobalModule.ReportNo.OutdoorUnitList, .Items.Count))
            .Items.Add(GetReport(GlobalModule.ReportNo.UnitSpecification, .Items.Count, allSystems))
            .Items.Add(GetReport(GlobalModule.ReportNo.SystemDiagram, .Items.Count, _tsList))
            If Not RootConstants.IsSimpleMode Then
                If Not String.IsNullOrWhiteSpace(_otherSystemName) Then
                    .Items.Add(GetReport(GlobalModule.ReportNo.OtherSystemList, .Items.Count, _tsHexErv))
                End If
                .Items.Add(GetReport(GlobalModule.ReportNo.BranchPipeList, .Items.Count, _tsList))
            End If
            .Items.Add(GetReport(GlobalModule.ReportNo.PipingDiagram, .Items.Count, _tsList))
            If Not RootConstants.IsSimpleMode Then
                .Items.Add(GetReport(GlobalModule.ReportNo.PipeSizeList, .Items.Count, _tsList))
                .Items.Add(GetReport(GlobalModule.ReportNo.WiringDiagram, .Items.Count, _tsList))
                If _isOutputDxKit Then
                    .Items.Add(GetReport(GlobalModule.ReportNo.DXKit, .Items.Count, _tsList))
                End If
            End If
            If _contentFlexAirStand Then
                .Items.Add(GetReport(GlobalModule.ReportNo.FlexAirStand, .Items.Count, _tsList))
            End If
            .Items.Add(GetReport(GlobalModule.ReportNo.EquipmentSchedule, .Items.Count, allSystems))
            .Items.Add(GetReport(GlobalModule.ReportNo.RefrigerantAmount, .Items.Count, _tsList))
            .Items.Add(GetReport(GlobalModule.ReportNo.NoiseCalculation, .Items.Count, allSystems))
            .Items.Add(GetReport(GlobalModule.ReportNo.ESPCalculation, .Items.Count, allSystems))
            .Items.Add(GetReport(GlobalModule.ReportNo.Accessories, .Items.Count, allSystems))
            If _isOutputPartLoadTable Then
                .Items.Add(GetReport(GlobalModule.ReportNo.PartLoadTable, .Items.Count, allSystems))
            End If
            .Items.Add(GetReport(GlobalModule.ReportNo.ControlList, .Items.Count))
            If Not RootConstants.IsSimpleMode Then
                .Items.Add(GetReport(GlobalModule.ReportNo.FloorPlan, .Items.Count))
                If _outputMode <> GlobalModule.OutputMode.Excel Then
                    .Items.Add(GetReport(GlobalModule.ReportNo.PerspectiveView, .Items.Count))
                    .Items.Add(GetReport(GlobalModule.ReportNo.IsometricView, .Items.Count))
                End If
            End If
            .Items.Add(GetReport(GlobalModule.ReportNo.CapacityCalculation, .Items.Count, _tsList))
            .Items.Add(GetReport(GlobalModule.ReportNo.EnergyConsumption, .Items.Count, allSystems))
            .Items.Add(GetReport(GlobalModule.ReportNo.SeasonalPowerConsumption, .Items.Count, allSystems))
            If _outputMode = GlobalModule.OutputMode.Excel Then
                If Not RootConstants.IsSimpleMode Then
                    .Items.Add(GetReport(GlobalModule.ReportNo.CalculationSheet, .Items.Count))
                End If
                .Items.Add(GetReport(GlobalModule.ReportNo.MaterialList, .Items.Count))
                .Items.Add(GetReport(GlobalModule.ReportNo.PipeMaterialList, .Items.Count))
                .Items.Add(GetReport(GlobalModule.ReportNo.WiringMaterialList, .Items.Count))
                If Not RootConstants.IsSimpleMode AndAlso Not String.IsNullOrWhiteSpace(_otherSystemName) Then
                    .Items.Add(GetReport(GlobalModule.ReportNo.OtherSystemMaterialList, .Items.Count, _tsHexErv))
                End If
            End If
            If _isOutputInstDiag Then
                _instrumentDiagramReport = GetReport(GlobalModule.ReportNo.InstrumentDiagram, .Items.Count)
                .Items.Add(_instrumentDiagramReport)
            End If
            ' The MultiSystem report is always built, but it is listed only when it has at least
            ' one report.
            _multiSystemReport = GetReport(GlobalModule.ReportNo.MultiSystem, .Items.Count)
            If _multiSystemReport.Reports.Count > 0 Then
                .Items.Add(_multiSystemReport)
            End If
            ' The regional certificate is offered only when the build region is Europe, Russia or
            ' Turkey and the output mode is Excel or Pdf.
            Dim buildRegion As GlobalModule.FirstRegionKeys = GlobalModule.GetBuildRegionKey()
            Select Case buildRegion
                Case GlobalModule.FirstRegionKeys.Europe, GlobalModule.FirstRegionKeys.Russia, GlobalModule.FirstRegionKeys.Turkey
                    If _outputMode = GlobalModule.OutputMode.Excel OrElse _outputMode = GlobalModule.OutputMode.Pdf Then
                        .Items.Add(GetReport(GlobalModule.ReportNo.RegionalCertificate, .Items.Count))
                    End If
            End Select
            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' The steps run in a fixed order: the name, then the fixed check value, then the sheets from
    ''' tsList (Nothing for reports not tied to systems), and finally InitialOption on the finished
    ''' object.
    ''' </summary>
    Private Function GetReport(rptNo As GlobalModule.ReportNo, rptIdx As Integer, Optional tsList As List(Of TubingSystem) = Nothing) As ReportObject
        Dim report As New ReportObject(rptNo, rptIdx, GetReportName(rptNo))
        report.FixedChecked = GetRptFixedValue(rptNo)
        SetRptSheets(report, tsList)
        InitialOption(report)
        Return report
    End Function

End Class
