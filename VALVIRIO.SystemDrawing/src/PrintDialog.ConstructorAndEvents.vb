' Sets up the print, save-as-PDF and save-settings dialog from the active document, and keeps the
' dialog's state in step with what the user picks. The constructor first prepares the document's
' tubing systems, including duct results that page counting needs. It then sets up the controls
' for the chosen output mode and loads the saved quality, print settings, print items, profiles
' and sales data. The checked-list handlers keep the ordered printItemList of chosen reports in
' step with printItemSelectList and systemSelectList, and add page-count changes to _toalPageCnt
' and its label. _nowLoading stops several handlers while the constructor fills the controls, and
' _isAllSystemCheck stops per-item work during a bulk system check.
Imports System.IO
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports Belnedex.ExBook.EC
Imports ST.SolvimexAC.SystemDrawing.ExcelExportTools
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports ST.WinForms
Imports ExcelCreator.XlsxCreator
Imports ST.SolvimexAC.SystemDrawing.ExcelManager
Imports ST.WinForms.MultiLanguage
Imports System.Drawing.Printing
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.ExcelOperator
Imports System.Management
Imports MapiMailClient
Imports C1.C1Report
Imports ST.ExcelUtility
Imports VALVIRIO.SystemDrawing.Model
Imports System.Windows.Forms.DataVisualization.Charting
Imports ST.WinForms.MultiLanguage.DisplayDataId
Imports InstallationDrawingInfoLib.ComponentsCombination
Imports System.Windows.Forms.DataVisualization
Imports System.IO.Compression
Imports Aspose.Pdf
Imports Aspose.Pdf.Facades
Imports Aspose.Pdf.Text
Imports ST.Common
Imports ST.Common.OSFileOperation
Imports System.Text.Encoding
Imports Belnedex.CadDrawing
Imports C1.C1Pdf
Imports System.Drawing.Text

Partial Public Class PrintDialog
    Inherits DialogBase

    Public Sub New(root As Root, mode As GlobalModule.OutputMode)
        MyBase.New(root)
        InitializeComponent()
        InitializeForm()
        _document = root.ActiveDocument

        _outputMode = mode

        If _document IsNot Nothing Then
            ' Every system's manual wiring is optimised before the control-wiring decoration is
            ' refreshed in the next loop, so the refresh works on the optimised wiring.
            For Each tubingSystem As TubingSystem In _document.TubingSystems
                tubingSystem.Drawing.OptimizeManualWiring()
            Next
            Dim t As TubingSystems = _document.TubingSystems
            If t.Count > 0 Then
                For Each tubingSystem As TubingSystem In t
                    ' Only systems without separate-floor manual wiring, or systems that cannot be
                    ' edited, get their decoration redrawn; editable separate-floor systems keep
                    ' theirs.
                    If tubingSystem.SeparateFloorManualWiringFlag = False OrElse Not tubingSystem.IsEditable Then
                        ' 以下のcontrol wiringコマンド、oapimergeコマンドに対してcontrol wiring再表示の必要性確認
                        tubingSystem.Drawing.RefreshControlWiringDecoration()
                    End If

                Next
            End If
        End If

        ' pdf出力枚数を算入する際にDuctCalcResult.DoCalc()を行わないため、ここで行っておく
        If _document IsNot Nothing Then
            Dim t As TubingSystems = _document.TubingSystems
            If t.Count > 0 Then
                For Each tubingSystem As TubingSystem In t
                    ' Units are visited in Key order. A unit gets a new DuctCalcResult only when
                    ' it has a Master, needs a duct calculation and has no result yet, so results
                    ' that already exist are never recalculated.
                    Dim q = From item In tubingSystem.IndoorUnits.GetIndoorUnits() Order By item.Key
                    For Each c As IndoorUnit In q
                        If c.Master IsNot Nothing AndAlso c.DuctCalc AndAlso c.DuctResult Is Nothing Then
                            Dim ductResult = New DuctCalcResult
                            ductResult.DoCalc(c.Master.DuctCalcFactor, c.FanSpeed, c.Highsensible, c.RequireAirVolume, c.RequireStaticPressure)
                            c.DuctResult = ductResult
                        End If
                    Next
                Next
            End If
        End If


        ' A Custom paper kind from the default-printer check stops construction here, before any
        ' control is set up, and the dialog closes with a Cancel result.
        GetDefaultPrinterPaperKind()
        If _defaultPrinterPaperKind = PaperKind.Custom Then
            '' Defaultのプリンターがない場合
            DialogResult = DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If

        ' While this flag is set, the system-check handlers return at once, so the Read calls
        ' below can fill the lists without validation or page recounts.
        _nowLoading = True

        sdOption1.Tag = "D0053F0061"
        ' ini-fileからの文字列取得処理
        initializeWindow(Me)

        ' ダイアログのタイトル
        Select Case _outputMode
            Case GlobalModule.OutputMode.Print
                Text = getString("D0001F0029")
            Case GlobalModule.OutputMode.SaveAsSetting
                Text = getString("D0001F0281")
            Case GlobalModule.OutputMode.SaveAsPDF
                Text = getString("D0001F0282")
        End Select

        ' ダイアログのサイズと位置
        Size = _root.AppConfig.GetFormSize(Me)
        Location = _root.AppConfig.GetFormLocation(Me)
        _root.AppConfig.SetFormPosInScreen(Me)

        '' プロジェクト名
        projectNameLabel.Text = GetSaveAsDefaultFileName()

        ' 出力品質
        If _outputMode = GlobalModule.OutputMode.SaveAsPDF Then
            qualityLabel.Visible = True
            qualityComboBox.Visible = True
        Else
            qualityLabel.Visible = False
            qualityComboBox.Visible = False
        End If

        ' isSaveAsSetting is True when the mode is anything other than SaveAsSetting, that is, for
        ' Print and SaveAsPDF, and the branches below rely on that meaning.
        Dim isPrint As Boolean = _outputMode = GlobalModule.OutputMode.Print
        Dim isSaveAsSetting As Boolean = _outputMode <> GlobalModule.OutputMode.SaveAsSetting

        ' A new PrintDocument holds the default printer's settings, so both the printer
        ' preselection and the paper list below come from the default printer.
        Dim printDoc As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument()

        If isPrint Then ' Print
            ' プリンタ 
            printerLabel.Enabled = True
            printerComboBox.Enabled = True
            Dim printerName As String = ""
            ' Each installed printer is listed, and the one whose name matches the default printer
            ' is selected. Setting SelectedIndex raises printerComboBox_SelectedIndexChanged,
            ' which also runs InitColorRadioButtons.
            For Each printerName In PrinterSettings.InstalledPrinters
                printerComboBox.Items.Add(printerName)
                If printerName = printDoc.PrinterSettings.PrinterName Then
                    printerComboBox.SelectedIndex = printerComboBox.Items.Count - 1
                End If
            Next
            ' If no entry matched the default printer's name, the first printer is selected
            ' instead; an empty list is left with no selection.
            If (printerComboBox.SelectedIndex < 0) And (printerComboBox.Items.Count > 0) Then
                printerComboBox.SelectedIndex = 0
            End If

            ' 色設定
            InitColorRadioButtons()

        Else 'Save As PDF
            printerLabel.Enabled = False
            printerComboBox.Enabled = False
        End If

        If isSaveAsSetting Then ' Save As PDF,Print
            ' 用紙サイズ
            paperSizeLabel.Enabled = True
            paperSizeComboBox.Enabled = True

            ' Only A3 and A4 sizes are offered. A3 entries are added as PaperSize objects, while
            ' every A4 variant collapses into one _paperNameA4Letter string. The combo box
            ' therefore holds both kinds of item.
            For Each paperSize As System.Drawing.Printing.PaperSize In printDoc.PrinterSettings.PaperSizes
                Select Case paperSize.Kind
                    Case PaperKind.A3
                        paperSizeComboBox.Items.Add(paperSize)
                        If paperSize.Kind = PaperKind.A4 Then
                            paperSizeComboBox.SelectedIndex = paperSizeComboBox.Items.Count - 1
                        End If
                    Case PaperKind.A4
                        'A4用紙サイズはA4とA4(LetterControlPaper)があるが、出力用紙サイズは統一して表示させる
                        '英語PC上でプリンタ設定用紙でA4を選択した場合でも日本語PC上ではA4(LetterControlPaper)で表示されるため
                        '日本語PCでの運用時にプリンタ設定をやり直さなくて済むように統一用の用紙名として固定文言を出力する
                        If paperSizeComboBox.Items.Contains(_paperNameA4Letter) = False Then
                            ' The Contains check means that even if the printer reports several A4
                            ' sizes, the single string entry is added and selected only once.
                            paperSizeComboBox.Items.Add(_paperNameA4Letter)
                            If paperSize.Kind = PaperKind.A4 Then
                                paperSizeComboBox.SelectedIndex = paperSizeComboBox.Items.Count - 1
                            End If
                        End If
                End Select
            Next

        Else ' Save As Setting
            paperSizeLabel.Enabled = False
            paperSizeComboBox.Enabled = False

        End If

        ' Because Print mode also makes isSaveAsSetting True, this condition holds exactly for
        ' Print and SaveAsPDF.
        If isPrint OrElse isSaveAsSetting Then ' Save As PDF,Print
            'プリンタの用紙設定グループボックス
            useThePrinterGroupBox.Enabled = True
        Else ' Save As Setting
            useThePrinterGroupBox.Enabled = False
        End If

        Select Case _outputMode
            Case GlobalModule.OutputMode.SaveAsSetting
                ' The tabs are removed from the highest index down, so each RemoveAt still points
                ' at the intended page; only tab 0 is left in SaveAsSetting mode.
                printSettingTabControl.TabPages.RemoveAt(3)
                printSettingTabControl.TabPages.RemoveAt(2)
                printSettingTabControl.TabPages.RemoveAt(1)
            Case Else
                ' シンプルモードの場合はリストタブと画像タブを除く
                If RootConstants.IsSimpleMode Then
                    ' Removing tab 2 before tab 1 keeps the indices valid. Tab 3 then moves to
                    ' index 1.
                    printSettingTabControl.TabPages.RemoveAt(2)
                    printSettingTabControl.TabPages.RemoveAt(1)
                End If
        End Select

        ' プレビューを非表示
        previewButton.Visible = False

        ' リストボックスの高さを設定(リスト高＝タブページ高-リスト座標-16) 
        printItemList.Height = PrintingTabPage.Height - printItemList.Top - 16
        ' Each list fills its tab page down to a 16-pixel margin. For example, a page 400 high
        ' with the list at top 24 gives a height of 400 - 24 - 16 = 360.
        printImage.Height = PrintingTabPage.Height - printImage.Top - 16
        salesDataList.Height = salesDataTabPage.Height - salesDataList.Top - 16
        submittalDataList.Height = submittalDataTabPage.Height - submittalDataList.Top - 16
        addPdfList.Height = pdfMergeSettingsTabPage.Height - addPdfList.Top - 16

        'ラベルの相対位置設定
        approxPagesLabel.Left = approxPagesTitleLabel.Left + approxPagesTitleLabel.Width

        '' オプション Y座標をプリントアイテムグループの下端にあわせ込む・・・下端のみは表示したいため(上端は隠れてもOK)
        optionsGroup.Height = 103
        ' This puts the group's bottom edge one pixel below the bottom of printItemList. For
        ' example, a list at top 30 with height 300 gives a group top of 30 + 300 - 103 + 1 = 228
        ' and a bottom of 331.
        optionsGroup.Top = printItemList.Top + printItemList.Height - optionsGroup.Height + 1
        For Each c As Object In optionsGroup.Controls
            Dim panel As Panel = TryCast(c, Panel)
            If panel IsNot Nothing Then
                ' Each panel in the options group is placed at the same fixed position, so the
                ' panels overlap and the option display chooses which one shows.
                panel.Location = New System.Drawing.Point(6, 16)
            End If
        Next

        'ＤＰＩ対応
        HighDpiInitialize.InitFlexGrid(profilesGrid)
        profileTreeView.ItemHeight = HighDpiInitialize.GetEnvDpiPixel(profileTreeView.ItemHeight)

        '' Output Quality
        ReadOutputQuality()

        '' Print Setting
        ReadPrintSetting()

        ' The page-count report is opened from the template in the application's startup folder.
        ' If opening fails, it is closed and left Nothing, so the rest of the constructor still
        ' runs.
        _pageCntReport = New ReportBook(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, _templateFileName), "GetPageCnt")
        Try
            _pageCntReport.Open()
        Catch ex As Exception
            _pageCntReport.Close()
            _pageCntReport = Nothing
        End Try

        ' プリント項目の取得
        ReadPrintItem()

        '' プロファィール
        InitialProfile()

        '' Sales Data
        ReadSalesData()

        ' Loading is finished, so from here on the check handlers validate, recount pages and
        ' reload the submittal data.
        _nowLoading = False

        _editSystemsButton.Visible = True

    End Sub

#Region " Menu, Uiststyle, DPI 対応 "

    ''' <summary>
    ''' The system edit dialog is modal and is disposed after it closes. The multi-system print
    ''' items are then rebuilt, since the edits may have changed them.
    ''' </summary>
    Private Sub _editSystemsButton_Click(sender As Object, e As EventArgs) Handles _editSystemsButton.Click
        Dim d As New printItemEditDialog(_root) With {
            .StartPosition = FormStartPosition.CenterScreen
        }
        d.ShowDialog()
        d.Dispose()

        ResetMultiSystemPrintItem()
    End Sub

    ''' <summary>
    ''' The colour choices depend on the selected printer, so they are rebuilt on every printer
    ''' change, including the selection the constructor makes.
    ''' </summary>
    Private Sub printerComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles printerComboBox.SelectedIndexChanged
        InitColorRadioButtons()
    End Sub

#End Region

#Region " Output Item checkbox "

    ' Systemのチェックボックスをすべてチェックする
    Private Sub selectAllSystemCheck_CheckStateChanged(sender As Object, e As EventArgs) Handles selectAllSystemCheck.CheckStateChanged
        If _nowLoading Then
            Exit Sub
        End If
        ' Checking all systems is allowed only if checkExSheetName passes for the by-system
        ' report. Unchecking is never validated.
        If selectAllSystemCheck.CheckState = CheckState.Checked Then
            If reportIsBySystem() Then
                If Not checkExSheetName("", True) Then
                    ' The handler is detached while the box is reverted to Unchecked, so the
                    ' revert does not run this validation again.
                    RemoveHandler selectAllSystemCheck.CheckStateChanged, AddressOf selectAllSystemCheck_CheckStateChanged
                    selectAllSystemCheck.CheckState = CheckState.Unchecked
                    AddHandler selectAllSystemCheck.CheckStateChanged, AddressOf selectAllSystemCheck_CheckStateChanged
                    Exit Sub
                End If
            End If
        End If
        ' While this flag is True, systemSelectList_ItemCheck returns at once. The loop below
        ' therefore does no per-item validation or recount, and the recount is done once
        ' afterwards.
        _isAllSystemCheck = True

        ' 個別チェックの場合ページ存在チェックを行うので0からsystemSelectList.Items.Count - 1までのループ処理にする
        For i As Integer = 0 To systemSelectList.Items.Count - 1
            systemSelectList.SetItemCheckState(i, selectAllSystemCheck.CheckState)
        Next

        _isAllSystemCheck = False

        getOutputSystemKeys()
        getTotalPageCnt()
        reacquireSubmittalDatas()

    End Sub

    ''' <summary>
    ''' A check that fails checkExSheetName for that system's FullName is rejected by setting
    ''' NewValue back to CurrentValue.
    ''' </summary>
    Private Sub systemSelectList_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles systemSelectList.ItemCheck
        If _nowLoading Then
            Exit Sub
        End If
        If _isAllSystemCheck Then
            Exit Sub
        End If

        If e.NewValue = CheckState.Checked Then
            If reportIsBySystem() Then
                If Not checkExSheetName(CType(systemSelectList.Items(e.Index), OutputTubingSystem).FullName, False) Then
                    e.NewValue = e.CurrentValue
                    Exit Sub
                End If
            End If
        End If
        ' ItemCheck is raised before the list updates its state. The new state is therefore
        ' applied here, with this handler detached to avoid re-entry, so that getOutputSystemKeys
        ' and the page count see it.
        RemoveHandler systemSelectList.ItemCheck, AddressOf systemSelectList_ItemCheck
        systemSelectList.SetItemCheckState(e.Index, e.NewValue)
        AddHandler systemSelectList.ItemCheck, AddressOf systemSelectList_ItemCheck
        getOutputSystemKeys()
        getTotalPageCnt()
        reacquireSubmittalDatas()
    End Sub

    '印刷アイテムのチェックボックスをすべてチェックする
    Private Sub selectAllCheck_CheckStateChanged(sender As Object, e As EventArgs) Handles selectAllCheck.CheckStateChanged
        ' Unlike the system handlers, this one has no _nowLoading guard, so it also runs if the
        ' state changes during loading.
        If selectAllCheck.CheckState = CheckState.Checked Then
            If Not checkExSheetName("", False) Then
                RemoveHandler selectAllCheck.CheckStateChanged, AddressOf selectAllCheck_CheckStateChanged
                selectAllCheck.CheckState = CheckState.Unchecked
                AddHandler selectAllCheck.CheckStateChanged, AddressOf selectAllCheck_CheckStateChanged
                Exit Sub
            End If
        End If
        printItemList.BeginUpdate()

        Dim isAllSystemCheck As Boolean = (selectAllSystemCheck.CheckState = CheckState.Checked)

        ' Each SetItemCheckState raises printItemSelectList_ItemCheck, which inserts the report
        ' into printItemList or removes it; BeginUpdate holds back redrawing until all items are
        ' done.
        For i As Integer = 0 To printItemSelectList.Items.Count - 1
            printItemSelectList.SetItemCheckState(i, selectAllCheck.CheckState)
            Dim repObj As ReportObject = TryCast(printItemSelectList.Items(i), ReportObject)
            If repObj IsNot Nothing Then
                SetReportInfo(repObj, isAllSystemCheck)
            End If
        Next
        If selectAllCheck.CheckState = CheckState.Checked Then
            printItemList.SelectedIndex = 0
        End If
        printItemList.EndUpdate()

    End Sub

    ''' <summary>
    ''' Handles a check on a sub-report entry, meaning any printItemSelectList item that is not a
    ''' ReportObject. Its parent is the first ReportObject whose No equals the sub-report's MainNo;
    ''' without a parent, nothing changes.
    ''' </summary>
    Private Sub SubReport_ItemCheck(e As ItemCheckEventArgs)

        Dim subObj As SubReportObject = TryCast(printItemSelectList.Items(e.Index), SubReportObject)
        If subObj IsNot Nothing Then
            Dim repObj As ReportObject = Nothing
            For Each i As Object In printItemSelectList.Items
                Dim ro As ReportObject = TryCast(i, ReportObject)
                If ro IsNot Nothing AndAlso ro.No = subObj.MainNo Then
                    repObj = ro
                    Exit For
                End If
            Next
            If repObj IsNot Nothing Then
                ' リストに挿入されているReportを探す
                Dim index As Integer? = Nothing
                ' Finds the first report or sub-report in printItemList whose Index is not below
                ' the sub-report's Index; other item types are skipped. For example, with listed
                ' Indexes 1, 4 and 7, a sub-report with Index 5 gets position 2.
                For i As Integer = 0 To printItemList.Items.Count - 1
                    Dim rt As ReportObject = TryCast(printItemList.Items(i), ReportObject)
                    If rt Is Nothing Then ' サブレポートの場合
                        Dim subRt = TryCast(printItemList.Items(i), SubReportObject)
                        If subRt Is Nothing Then
                            Continue For
                        ElseIf subRt.Index < subObj.Index Then
                            Continue For
                        End If
                    Else ' レポートの場合
                        If rt.Index < subObj.Index Then
                            Continue For
                        End If
                    End If
                    ' リストに入るべきindex決定
                    index = i
                    Exit For

                Next

                If e.NewValue = CheckState.Checked Then
                    ' If no listed item ranks at or after it, the sub-report is appended at the
                    ' end.
                    index = index.GetValueOrDefault(printItemList.Items.Count)
                    printItemList.Items.Insert(index.Value, subObj)
                    printItemList.SelectedIndex = index.Value
                    ' 該当Reportを除く
                ElseIf e.NewValue = CheckState.Unchecked AndAlso index.HasValue Then
                    ' When unchecking, the found position holds the sub-report itself if it is
                    ' listed, because it ranks ahead of every later item.
                    printItemList.Items.RemoveAt(index.Value)
                End If

                ' The parent's option at OptionIndex follows the check, and the page-count change
                ' for that option is then added to the running total.
                repObj.Options(subObj.OptionIndex).Checked = (e.NewValue = CheckState.Checked) 'チェック

                _toalPageCnt += GetPageCntFluctuation(repObj, GetPageCntMode.ChangeOption)
                approxPagesLabel.Text = _toalPageCnt.ToString()
            End If
        End If

    End Sub
    Private Sub printItemSelectList_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles printItemSelectList.ItemCheck
        Dim repObj As ReportObject = TryCast(printItemSelectList.Items(e.Index), ReportObject)
        If repObj Is Nothing Then
            SubReport_ItemCheck(e)
            Return
        End If
        Dim fixed As CheckState
        ' A report with FixedChecked set cannot change state: any other new value is forced back
        ' to the fixed one and nothing else is done.
        If repObj.FixedChecked.HasValue Then
            fixed = If(repObj.FixedChecked.Value, CheckState.Checked, CheckState.Unchecked)
            If e.NewValue <> fixed Then
                e.NewValue = fixed
                Exit Sub
            End If
        End If
        ' Checking a multi-system report must pass checkExSheetName, or the check is cancelled.
        If e.NewValue = CheckState.Checked AndAlso repObj.IsMulti Then
            If Not checkExSheetName("", False) Then
                e.NewValue = e.CurrentValue
                Exit Sub
            End If
        End If

        ' リストに挿入されているReportを探す
        Dim index As Integer? = Nothing
        ' Unlike the sub-report search, only ReportObjects count here; the first one with Index
        ' not below this report's Index gives the insert position, or the match when removing.
        For i As Integer = 0 To printItemList.Items.Count - 1
            Dim rt As ReportObject = TryCast(printItemList.Items(i), ReportObject)
            If rt Is Nothing Then
                Continue For
            End If
            If rt.Index < repObj.Index Then
                Continue For
            End If
            ' リストに入るべきindex決定
            index = i
            Exit For
        Next

        '' OF-38 選択肢表示有無
        If e.NewValue = CheckState.Checked Then
            If repObj.No = ReportNo.InstDiagSDO Then
                ' When the InstDiagSDO report is checked, its page set-up is prepared before it is
                ' inserted and selected, so the option display shows the prepared pages.
                SetInstDiagSdoPage(repObj)
            End If
        End If

        Dim isChangeOption As Boolean = False
        If e.NewValue = CheckState.Checked Then
            index = index.GetValueOrDefault(printItemList.Items.Count)
            printItemList.Items.Insert(index.Value, repObj)
            ' Mono keeps the selected index on an insert (Windows moves it on with the item), so the
            ' selection is cleared first and setting it shows the new report's options.
            printItemList.SelectedIndex = -1
            printItemList.SelectedIndex = index.Value
        ElseIf e.NewValue = CheckState.Unchecked AndAlso index.HasValue Then
            printItemList.Items.RemoveAt(index.Value)
            ' Unchecking resets every option to its default. If any option actually changed, the
            ' report's cached page counts are cleared below and its info is set again.
            For Each option1 In repObj.Options
                If option1.Checked <> option1.DefaultValue Then
                    option1.Checked = option1.DefaultValue
                    isChangeOption = True
                End If
            Next
        End If

        Select Case repObj.No

            ' The Submittal and SalesAssist reports are left out of _toalPageCnt. Unchecking one
            ' leaves its data tab if that tab is showing, since printSettingTabControl_Selecting
            ' would refuse to select it again.
            Case ReportNo.Submittal
                If e.NewValue = CheckState.Checked Then
                    GetSubmittalDatas()
                Else
                    submittalDataList.Items.Clear()
                    submittalModels = New List(Of String)
                    If printSettingTabControl.SelectedIndex = 1 Then
                        printSettingTabControl.SelectedIndex = 0
                    End If
                End If
            Case ReportNo.SalesAssist
                If e.NewValue <> CheckState.Checked Then
                    If printSettingTabControl.SelectedIndex = 2 Then
                        printSettingTabControl.SelectedIndex = 0
                    End If
                End If

            Case Else
                If e.NewValue = CheckState.Checked Then
                    _toalPageCnt += GetPageCntFluctuation(repObj, GetPageCntMode.AddReport)
                ElseIf e.NewValue = CheckState.Unchecked AndAlso index.HasValue Then
                    ' The removal is counted only when the report was found in printItemList, so
                    ' the total cannot drop for a report that was never added.
                    _toalPageCnt += GetPageCntFluctuation(repObj, GetPageCntMode.RemoveReport)
                End If

        End Select

        approxPagesLabel.Text = _toalPageCnt.ToString()

        If isChangeOption Then
            For Each rs In repObj.Reports
                ' A PrePageCnt of -1 on each report means none of them keeps a page count from
                ' before the options were reset.
                rs.PrePageCnt = -1
            Next
            SetReportInfo(repObj, False)
        End If
    End Sub

    ''' <summary>
    ''' A sub-report selection, or no selection at all, passes Nothing, and DispOptionSetting
    ''' receives that.
    ''' </summary>
    Private Sub printItemList_SelectedValueChanged(sender As Object, e As EventArgs) Handles printItemList.SelectedValueChanged
        Dim repObj As ReportObject = Nothing

        If (printItemList.SelectedItem IsNot Nothing) Then
            repObj = TryCast(printItemList.SelectedItem, ReportObject)
        End If
        DispOptionSetting(repObj)

    End Sub

    ''' <summary>
    ''' Optionチェックボックスチェックイベント
    ''' </summary>
    Private Sub Option_CheckedChanged(sender As Object, e As EventArgs)
        Dim checkBox As CheckBox = TryCast(sender, CheckBox)
        If checkBox Is Nothing Then
            Return
        End If
        Dim repObj As ReportObject = TryCast(printItemList.SelectedItem, ReportObject)
        If repObj Is Nothing Then
            Return
        End If
        For Each option1 In repObj.Options
            ' The option is matched to the sender by CheckBox name, and only the first match is
            ' handled.
            If option1.CheckBox.Name = checkBox.Name Then
                option1.Checked = checkBox.Checked

                ' For these two reports, options 0 and 1 exclude each other: checking either one
                ' clears the other, both its check box and its stored value.
                If repObj.No = ReportNo.RefrigerantPipingSchematicDiagram OrElse repObj.No = ReportNo.OutdoorIndoorProfile Then
                    If checkBox.Checked Then
                        If repObj.Options(0).CheckBox.Name = checkBox.Name Then
                            repObj.Options(1).CheckBox.Checked = False
                            repObj.Options(1).Checked = False
                        End If
                        If repObj.Options(1).CheckBox.Name = checkBox.Name Then
                            repObj.Options(0).CheckBox.Checked = False
                            repObj.Options(0).Checked = False
                        End If
                    End If
                End If

                ' The page count is adjusted once for the option change, after any paired option
                ' has been cleared, so the change covers both options.
                _toalPageCnt += GetPageCntFluctuation(repObj, GetPageCntMode.ChangeOption)
                approxPagesLabel.Text = _toalPageCnt.ToString()
                Return
            End If
        Next ' option
    End Sub

    ''' <summary>
    ''' The check box's Tag holds the page it controls. Its IsOutput flag follows the box, that
    ''' page's count is recalculated, and then the whole total is recalculated. Nothing happens when
    ''' there is no multi-system report.
    ''' </summary>
    Private Sub InstDiagOption_CheckedChanged(sender As Object, e As EventArgs)
        If _multiSystemReport Is Nothing Then
            Exit Sub
        End If

        Dim checkButton As CheckBox = CType(sender, CheckBox)
        Dim page As ReportSheetOf_38 = TryCast(checkButton.Tag, ReportSheetOf_38)

        If page IsNot Nothing Then
            page.IsOutput = checkButton.Checked
            page.GetPageCnt(Nothing, False)
            Me.getTotalPageCnt()
        End If
    End Sub

    ''' <summary>
    ''' Works like InstDiagOption_CheckedChanged, but for pages of the other sheet type carried in
    ''' the Tag.
    ''' </summary>
    Private Sub MultiSystemOption_CheckedChanged(sender As Object, e As EventArgs)
        If _multiSystemReport Is Nothing Then
            Exit Sub
        End If

        Dim checkButton As CheckBox = CType(sender, CheckBox)
        Dim page As ReportSheetOf_25 = TryCast(checkButton.Tag, ReportSheetOf_25)

        If page IsNot Nothing Then
            page.IsOutput = checkButton.Checked
            page.GetPageCnt(Nothing, False)
            Me.getTotalPageCnt()
        End If
    End Sub
#End Region


#Region " Add with pdf "


    Private Sub addPdfButton_Click(sender As Object, e As EventArgs) Handles addPdfButton.Click

        Dim pdfFile As OpenFileDialog = New OpenFileDialog
        pdfFile.Filter = "PDF Files (*.pdf)|*.pdf"
        If pdfFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The chosen path is appended as it is, so the same file can be added more than once.
            addPdfList.Items.Add(pdfFile.FileName)
        End If
        pdfFile.Dispose()
        pdfFile = Nothing

    End Sub


    Private Sub removePdfButton_Click(sender As Object, e As EventArgs) Handles removePdfButton.Click

        ' Fileリストの選択indexを確認
        Dim selectIndex As Integer = addPdfList.SelectedIndex

        ' A SelectedIndex of -1, meaning no selection, leaves the list unchanged.
        If selectIndex >= 0 Then
            addPdfList.Items.RemoveAt(selectIndex)
        End If

    End Sub

    ' 上へボタン
    Private Sub upPdfButton_Click(sender As Object, e As EventArgs) Handles upPdfButton.Click

        ' Fileリストの選択indexを確認
        Dim selectIndex As Integer = addPdfList.SelectedIndex
        ' An index below 1 covers both no selection (-1) and the first item, which cannot move up.
        If (selectIndex < 1) Then ' 選択されていないまたは先頭index
            Exit Sub
        End If
        ' リストボックスの選択されているアイテム取得
        Dim selectItem As String = addPdfList.SelectedItem.ToString()
        addPdfList.BeginUpdate()
        ' The move removes the item and inserts it one place higher, then moves the selection with
        ' it; BeginUpdate holds back redrawing until the move is done.
        addPdfList.Items.RemoveAt(selectIndex)
        addPdfList.Items.Insert(selectIndex - 1, selectItem)
        addPdfList.SelectedIndex = selectIndex - 1
        addPdfList.EndUpdate()
    End Sub

    ' 下へボタン
    Private Sub downPdfButton_Click(sender As Object, e As EventArgs) Handles downPdfButton.Click

        ' Fileリストの選択indexを確認
        Dim selectIndex As Integer = addPdfList.SelectedIndex
        ' Nothing moves when there is no selection or the item is already last; for example, with
        ' 3 items, index 2 stops here.
        If (selectIndex < 0) OrElse (selectIndex >= addPdfList.Items.Count - 1) Then ' 選択されていないまたは最後のindex
            Exit Sub
        End If
        ' リストボックスの選択されているアイテム取得
        Dim selectItem As String = addPdfList.SelectedItem.ToString()
        addPdfList.BeginUpdate()
        addPdfList.Items.RemoveAt(selectIndex)
        ' Works like the up move, but re-inserts the item one place lower.
        addPdfList.Items.Insert(selectIndex + 1, selectItem)
        addPdfList.SelectedIndex = selectIndex + 1
        addPdfList.EndUpdate()
    End Sub

#End Region

#Region " PrintSetting "


    Private Sub printSettingTabControl_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles printSettingTabControl.Selecting
        ' In SaveAsSetting mode these tabs have been removed, so the check applies only to the
        ' other modes.
        If _outputMode <> GlobalModule.OutputMode.SaveAsSetting Then
            ' Tab 1 can be selected only while a Submittal report is in printItemList, and tab 2
            ' only while a SalesAssist report is. Finding one returns before the cancel.
            If e.TabPageIndex = 1 Then
                For i As Integer = 0 To printItemList.Items.Count - 1
                    Dim ro As ReportObject = TryCast(printItemList.Items(i), ReportObject)
                    If ro Is Nothing Then
                        Continue For
                    End If
                    If ro.No <> ReportNo.Submittal Then
                        Continue For
                    End If
                    Exit Sub
                Next

                e.Cancel = True
            ElseIf e.TabPageIndex = 2 Then
                For i As Integer = 0 To printItemList.Items.Count - 1
                    Dim ro As ReportObject = TryCast(printItemList.Items(i), ReportObject)
                    If ro Is Nothing Then
                        Continue For
                    End If
                    If ro.No <> ReportNo.SalesAssist Then
                        Continue For
                    End If
                    Exit Sub
                Next

                e.Cancel = True

            End If
        End If

    End Sub

    Private Sub printSettingTabControl_Selected(sender As Object, e As TabControlEventArgs) Handles printSettingTabControl.Selected
        ' Each time a tab is selected, the templates list is updated for that page.
        ControlTemplatesList(e.TabPage)
    End Sub

    Private Sub HeaderSettingButton_Click(sender As Object, e As EventArgs) Handles HeaderSettingButton.Click
        _root.Dialogs.ShowHeaderSetting(_headerImagePath)
    End Sub

    Private Sub sdOption4_Checked(sender As Object, e As EventArgs) Handles sdOption4.CheckedChanged
        ' Outside the SouthAfricaA region, sdOption5 is usable only while sdOption4 is checked,
        ' and clearing sdOption4 also unchecks it; for SouthAfricaA both are left as they are.
        If GetBuildRegionKey() <> FirstRegionKeys.SouthAfricaA Then
            If (sdOption4.Checked) Then
                sdOption5.Enabled = True
            Else
                sdOption5.Checked = False
                sdOption5.Enabled = False
            End If
        End If
    End Sub

#End Region

End Class
