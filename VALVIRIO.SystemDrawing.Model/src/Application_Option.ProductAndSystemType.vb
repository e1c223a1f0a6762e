' Runs the product and system-type section of the option dialog. Choosing a product shows or hides
' the refrigerant and phase groups. It enables only the refrigerant and phase radios that some
' visible indoor/outdoor pairing supports, then rebuilds the system-type combo from the fixed
' data, filtered by region, frequency, refrigerant and phase. ProductSelect sets the order of
' these steps, and radio changes rebuild the LC combo again once initialization is over. The file
' also resets density warning defaults, tests files for locks and write access by trying to open
' them, counts running copies of the executable and handles the form's show and close events.
Imports VALVIRIO.SystemDrawing.Model.FixedDatas
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.GlobalModule.ColorManage
Imports VALVIRIO.SystemDrawing.Model.GlobalModule.FileIOControl
Imports VALVIRIO.SystemDrawing.Model.GlobalModule.ProgressBarWindow
Imports VALVIRIO.SystemDrawing.Model.GlobalModule.SubFunction

Partial Public Class Application_Option
    Inherits DialogBaseBase

#Region "Field"
#End Region ' Field

#Region "Controls"
#End Region ' Controls

#Region "Function"
    ' 開いているファイルのリストを取得
    Private Function GetUsingOutputDocumentList(ByVal outputFolderPath As String, ByVal fileNameList As List(Of String)) As List(Of String)
        ' Returns bare file names, not combined paths, in the order of fileNameList. Names whose
        ' combined path is missing are never included.
        Dim usingList As New List(Of String)
        For Each fileName As String In fileNameList
            ' Each name is joined to the folder, so an absolute name in the list replaces the
            ' folder entirely under Path.Combine rules.
            If IsFileAlreadyOpen(IO.Path.Combine(outputFolderPath, fileName)) Then
                usingList.Add(fileName)
            End If
        Next
        Return usingList
    End Function

    ''' <summary>
    ''' Opens the file for read/write with the default FileShare.None, so any other handle on it
    ''' makes the open fail with a sharing IOException. A missing file returns False.
    ''' </summary>
    Public Function IsFileAlreadyOpen(ByVal filePath As String) As Boolean
        Dim flag As Boolean = False
        If IO.File.Exists(filePath) Then
            ' ファイルモードをオープンしてみる
            Dim fs As IO.FileStream = Nothing
            Try
                ' Only IOException sets the flag. UnauthorizedAccessException, for example on a
                ' read-only file, goes to the bare Catch and still returns False.
                fs = System.IO.File.Open(filePath, IO.FileMode.Open, IO.FileAccess.ReadWrite)
            Catch ex As IO.IOException
                ' 使用中
                flag = True
            Catch
            End Try
            ' The stream exists only when the trial open succeeded, so the file is released at
            ' once and the check leaves no handle behind.
            If fs IsNot Nothing Then
                Try
                    fs.Close()
                Catch
                End Try
            End If
        End If
        Return flag
    End Function
    ''' <summary>
    ''' 書き込み可能かを返す（表示更新は時間がかかる）
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsFileWrite(ByVal filePath As String) As Boolean
        Dim flag As Boolean = True
        ' A missing file counts as writable. IOException and UnauthorizedAccessException give
        ' False, and any other exception leaves True.
        If IO.File.Exists(filePath) Then
            ' 書き込みでオープンしてみる
            Dim fs As IO.FileStream = Nothing
            Try
                ' OpenWrite opens the existing file without truncating it, so the trial write open
                ' does not change its contents.
                fs = System.IO.File.OpenWrite(filePath)
            Catch ex As IO.IOException
                ' 使用中
                flag = False
            Catch ex As UnauthorizedAccessException
                flag = False
            Catch
            End Try
            If fs IsNot Nothing Then
                Try
                    fs.Close()
                Catch
                End Try
            End If
        End If
        Return flag
    End Function
#End Region ' Function


#Region "Event"
    ''' <summary>
    ''' 冷媒密度警告初期値に戻す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub _densityResetButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _densityResetButton.Click
        ' A key missing from DefaultValues leaves its density at 0, which is then shown
        ' (converted) as the reset value.
        Dim r410_kg As Decimal = 0
        Dim r32_kg As Decimal = 0
        If DefaultValues.ContainsKey(DefaultValueKeys.LimitDensity) Then
            r410_kg = DefaultValues.Item(DefaultValueKeys.LimitDensity).Value
        End If
        If DefaultValues.ContainsKey(DefaultValueKeys.LimitDensityR32) Then
            r32_kg = DefaultValues.Item(DefaultValueKeys.LimitDensityR32).Value
        End If
        ' The unit-setting grid cell decides the unit. Any text other than exactly "kg/m³" is
        ' treated as the imperial unit, and both defaults are converted before display.
        If CStr(_unitSettiongControl1.grid(10, 1)) <> "kg/m³" Then
            r410_kg = ConvertValue.DensityKgmeter_to_LbFeet(r410_kg)
            r32_kg = ConvertValue.DensityKgmeter_to_LbFeet(r32_kg)
        End If
        TextTools.SetNumValue(_densityR410UpDown, r410_kg)
        TextTools.SetNumValue(_densityR32UpDown, r32_kg)
    End Sub
    ''' <summary>
    ''' 製品選択変更事
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ProductSelect(ByVal sender As Object, ByVal e As System.EventArgs) Handles _productComboBox.SelectedIndexChanged

        ' Order matters here. LCchoicesControl must set the radios' Enabled state before the code
        ' picks a radio, and the combo is rebuilt only after both radios are chosen, because
        ' SetSystemTypeComboLC reads their Checked state.
        Select Case GetSelectProdct()
            Case ProductEnum.VRF
                _refrigerantGroupBox.Hide()
                _phaseGroup.Hide()
                SetSystemTypeCombo()
            Case ProductEnum.LC, ProductEnum.SingleSplit
                _refrigerantGroupBox.Show()
                _phaseGroup.Show()
                LCchoicesControl()
                ' R32 is preferred over R410A, and single phase over three phase. If neither radio
                ' of a pair is enabled, the previous Checked state stays as it was.
                If _r32Radio.Enabled Then
                    ' Setting Checked raises CheckedChanged, so TypeComboboxListUpdate may rebuild
                    ' the combo in between. The call after the radios are set then rebuilds it
                    ' with the final choices.
                    _r32Radio.Checked = True
                ElseIf _r410Radio.Enabled Then
                    _r410Radio.Checked = True
                End If

                If _singlePhaseRadio.Enabled Then
                    _singlePhaseRadio.Checked = True
                ElseIf _threePhaseRadio.Enabled Then
                    _threePhaseRadio.Checked = True
                End If

                SetSystemTypeComboLC()
        End Select
        ' Both calls run for every product, after the product-specific branch, so the
        ' remote-controller and drawing-mode controls always follow the current selection.
        SetRemotecontroller()
        FloorSelectControl()
    End Sub

    ''' <summary>
    ''' Only VRF can use the floor drawing group. Any other product forces single drawing mode and
    ''' shows the group disabled, so the user sees the fixed choice.
    ''' </summary>
    Private Sub FloorSelectControl()
        ' フロア図はVRFのみフロア選択ありとする
        If GetSelectProdct() = ProductEnum.VRF Then
            ' With _onlySeparateDraw set, the drawing group and its label are hidden entirely for
            ' VRF instead of being disabled.
            If _onlySeparateDraw Then
                _drawingModeLabel.Hide()
                _drawingGroup.Hide()
            Else
                _drawingModeLabel.Show()
                _drawingGroup.Show()
                _drawingGroup.Enabled = True
            End If
        Else
            _drawingModeLabel.Show()
            _drawingGroup.Show()
            _drawingGroup.Enabled = False
            _singleDrawMode.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' 製品選択の表示テキスト追加変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub _productComboBox_Fotmat(ByVal sender As Object, ByVal e As System.Windows.Forms.ListControlConvertEventArgs) Handles _productComboBox.Format
        ' Format runs once for each displayed item. The item's text is replaced with
        ' SystemModelShort only when Region_ModelEnums has an entry for it; otherwise the default
        ' text (the enum name) is shown.
        If TypeOf e.ListItem Is ProductEnum Then
            Dim item As ProductEnum = CType(e.ListItem, ProductEnum)
            If Region_ModelEnums.ContainsKey(item) = True Then
                e.Value = Region_ModelEnums(item).SystemModelShort
            End If
        End If
    End Sub

    ''' <summary>
    ''' 製品を取得
    ''' </summary>
    ''' <returns>製品</returns>
    ''' <remarks></remarks>
    Private Function GetSelectProdct() As ProductEnum
        Dim product As ProductEnum = ProductEnum.None
        ' A combo with nothing selected counts as VRF, so code that runs before the product list
        ' is filled follows the VRF path.
        If _productComboBox.SelectedItem Is Nothing Then
            product = ProductEnum.VRF
        Else
            product = CType(_productComboBox.SelectedItem, ProductEnum)
        End If
        Return product
    End Function
#End Region ' Event

#Region "製品種別コンボの制御"
    ''' <summary>
    ''' LCの構成種別をセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetSystemTypeComboLC()
        Dim selectRegion As GlobalModule.SecondRegionKeys = GetSelectRegion()
        Dim selectProduct As GlobalModule.ProductEnum = GetSelectProdct()
        Dim cycleType As Integer = 0

        ' If neither frequency radio is checked, cycleType stays 0 and is passed on as that raw
        ' value.
        If _50HzRadioBtn.Checked Then
            cycleType = CycleKeys.Hz50
        ElseIf _60HzRadioBtn.Checked Then
            cycleType = CycleKeys.Hz60
        End If
        Dim refType As RefrigerantTypeKeys = RefrigerantTypeKeys.R410A
        If _r32Radio.Checked Then
            refType = RefrigerantTypeKeys.R32
        End If

        Dim phase As GlobalModule.PhaseKeys = GlobalModule.PhaseKeys.SinglePhase
        If _singlePhaseRadio.Checked Then
            phase = GlobalModule.PhaseKeys.SinglePhase
        ElseIf _threePhaseRadio.Checked Then
            phase = GlobalModule.PhaseKeys.TriplePhase
        End If

        ' The current selection is captured before Clear, so it can be restored if the same object
        ' is still offered after the rebuild.
        Dim catchOriginal As Object = _systemTypeComboBox.SelectedItem

        _systemTypeComboBox.Items.Clear()

        ' SortedList orders the combo by each division's Order value. Two qualifying divisions
        ' with the same Order would make Add throw, so Order must be unique among them.
        Dim dispList As New SortedList(Of Integer, FixedSystemDivision)
        For Each division As FixedSystemDivision In SystemDivisions
            If division.HideFlag = False _
            AndAlso division.SystemModelKey = selectProduct _
            AndAlso division.RefrigerantType = refType _
            AndAlso FixedDatas.GetUsableLCOutdoorUnits(division, selectRegion, CType(cycleType, CycleKeys), phase, False, False).Count > 0 Then
                dispList.Add(division.Order, division)
            End If
        Next
        _systemTypeComboBox.Items.AddRange(dispList.Values.ToArray())

        ' The old selection is kept if it survived the filter; otherwise the first entry is
        ' selected. An empty list leaves the combo with no selection.
        If _systemTypeComboBox.Items.Count > 0 Then
            If catchOriginal IsNot Nothing AndAlso _systemTypeComboBox.Items.Contains(catchOriginal) Then
                _systemTypeComboBox.SelectedItem = catchOriginal
            Else
                _systemTypeComboBox.SelectedItem = _systemTypeComboBox.Items(0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' LCのコントローラー設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LCchoicesControl()


        Dim selectRegion As GlobalModule.SecondRegionKeys = GetSelectRegion()
        ' If neither frequency radio is checked, Both is used as the cycle filter for the unit
        ' lookups.
        Dim selectCycle As GlobalModule.FrequencyKeys = GlobalModule.FrequencyKeys.Both
        If _50HzRadioBtn.Checked Then
            selectCycle = GlobalModule.FrequencyKeys.Hz50
        ElseIf _60HzRadioBtn.Checked Then
            selectCycle = GlobalModule.FrequencyKeys.Hz60
        End If

        Dim lcProduct As GlobalModule.ProductEnum = GlobalModule.ProductEnum.None

        Select Case GetSelectProdct()
            Case ProductEnum.LC


                lcProduct = GlobalModule.ProductEnum.LC
            Case ProductEnum.SingleSplit
                lcProduct = GlobalModule.ProductEnum.SingleSplit

        End Select


        Dim enableR410A As Boolean = False
        Dim enableR32 As Boolean = False
        Dim enableSingle As Boolean = False
        Dim enableTriple As Boolean = False

        ' Scans each visible division of the chosen LC product and its visible LC details. A
        ' refrigerant becomes available when a detail pairs a usable outdoor unit with a usable
        ' indoor unit; the phase flags come only from the outdoor unit.
        For Each syste As FixedSystemDivision In SystemDivisions
            ' LCの冷媒選択 :系統条件
            If syste.HideFlag = False AndAlso syste.SystemModelKey = lcProduct Then


                For Each lc As FixedLC_Detail In FixedDatas.LC_Details
                    If lc.HideFlag = False AndAlso lc.DivisionKey = syste.Key Then
                        Dim pSingle As Boolean = False
                        Dim pTriple As Boolean = False
                        Dim pVRF As Boolean = False

                        ' ＬＣに該当する室外機を取得（周波数、リージョンのみ判定）
                        If FixedDatas.OutdoorUnits.Contains(lc.OutdoorKey) = True Then
                            Dim ou As FixedOutdoorUnit = FixedDatas.OutdoorUnits(lc.OutdoorKey)
                            If ou.HideFlag = False Then
                                If ou.RegionKeys.Contains(selectRegion) Then
                                    If ou.Cycle.Contains(selectCycle) Then
                                        pVRF = True

                                        ' Outdoor Phase 0 marks three phase and 1 marks single
                                        ' phase; any other value enables neither. For example, if
                                        ' the only matching detail has a phase-1 outdoor unit, the
                                        ' single-phase radio is enabled and the three-phase radio
                                        ' is disabled.
                                        Select Case ou.Phase
                                            Case 0
                                                pTriple = True
                                            Case 1
                                                pSingle = True
                                        End Select
                                    End If
                                End If
                            End If
                        End If

                        Dim pIDU As Boolean = False
                        ''ＬＣに該当する室内機を取得（室内機～リージョンまでの条件を判定する）
                        If FixedDatas.IndoorUnits.Contains(lc.IndoorKey) = True Then
                            Dim iu As FixedIndoorUnit = FixedDatas.IndoorUnits(lc.IndoorKey)


                            ' The indoor unit must be visible, mapped to this division's key, and
                            ' listed for the selected region and cycle. Unlike the outdoor check,
                            ' the division mapping is tested here.
                            If iu.HideFlag = False _
                            AndAlso iu.SystemDivisions.ContainsKey(syste.Key) = True _
                            AndAlso iu.RegionKeys.Contains(selectRegion) = True _
                            AndAlso iu.Cycle.Contains(selectCycle) = True Then

                                pIDU = True
                            End If

                        End If


                        If pVRF = True AndAlso pIDU = True Then
                            If syste.RefrigerantType = RefrigerantTypeKeys.R410A Then
                                If enableR410A = False Then
                                    enableR410A = True
                                End If

                            ElseIf syste.RefrigerantType = RefrigerantTypeKeys.R32 Then
                                If enableR32 = False Then
                                    enableR32 = True
                                End If

                            End If

                            ' These flags only move from False to True, so one supporting detail
                            ' is enough to keep a radio enabled.
                            If enableSingle = False Then
                                enableSingle = pSingle
                            End If
                            If enableTriple = False Then
                                enableTriple = pTriple
                            End If

                        End If
                        ' This Exit For leaves only the inner detail loop. The same test after
                        ' that loop then ends the division scan, once both refrigerants and both
                        ' phases are known to be available.
                        If enableR410A = True AndAlso enableR32 = True Then
                            If enableSingle = True AndAlso enableTriple = True Then
                                Exit For
                            End If
                        End If

                    End If
                Next

                If enableR410A = True AndAlso enableR32 = True Then
                    If enableSingle = True AndAlso enableTriple = True Then
                        Exit For
                    End If
                End If
            End If
        Next
        ' The flags only set Enabled and never change Checked. ProductSelect picks the checked
        ' radio afterwards.
        _r410Radio.Enabled = enableR410A
        _r32Radio.Enabled = enableR32


        _singlePhaseRadio.Enabled = enableSingle
        _threePhaseRadio.Enabled = enableTriple

    End Sub
    ''' <summary>
    ''' VRFの種別コントローラーセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetSystemTypeCombo()

        Dim R410 As Boolean = False
        Dim Hz50 As Boolean = False
        Hz50 = True

        Dim selectRegion As GlobalModule.SecondRegionKeys = GetSelectRegion()
        Dim selectProduct As GlobalModule.ProductEnum = GetSelectProdct()
        Dim selectCycle As Integer = 0
        If _50HzRadioBtn.Checked Then
            selectCycle = CycleKeys.Hz50
        ElseIf _60HzRadioBtn.Checked Then
            selectCycle = CycleKeys.Hz60
        End If
        ' As in the LC version, the selection is saved before the rebuild and restored if the same
        ' object is still listed.
        Dim catchOriginal As Object = _systemTypeComboBox.SelectedItem

        _systemTypeComboBox.Items.Clear()

        ' If SystemDivisions is Nothing, the combo stays empty with no selection. Divisions are
        ' added in the order GetSystemTypeStandardList returns them, with no extra sorting.
        If SystemDivisions IsNot Nothing Then
            For Each division As FixedSystemDivision In SystemDivisions.GetSystemTypeStandardList
                If division.HideFlag = False Then
                    If R410 = True Then
                        If RootConstants.IsProMode = False AndAlso division.PromodeOnly Then
                            'R410でプロじゃないプロオンリーは非対象
                            Continue For
                        End If
                    End If
                    ' Divisions flagged PromodeOnly are skipped unless RootConstants.IsSMode is
                    ' True.
                    If Hz50 = True Then
                        If RootConstants.IsSMode = False AndAlso division.PromodeOnly Then
                            'Hz50プロオンリーは非対象
                            Continue For
                        End If
                    End If

                    If division.SystemModelKey = selectProduct Then
                        Dim outdoorExist As Boolean = False
                        ' The outdoor search stops at the first visible unit of this division that
                        ' matches the cycle and region.
                        For Each outdoor As FixedOutdoorUnit In FixedDatas.OutdoorUnits
                            If outdoor.HideFlag = False _
                            AndAlso outdoor.DivisionKey = division.Key _
                            AndAlso outdoor.Cycle.Contains(selectCycle) _
                            AndAlso outdoor.RegionKeys.Contains(selectRegion) Then
                                outdoorExist = True
                                Exit For
                            End If
                        Next
                        Dim indoorExist As Boolean = False
                        For Each indoor As FixedIndoorUnit In FixedDatas.IndoorUnits
                            ' The indoor unit's own Division must be non-null and visible, as well
                            ' as the unit itself. The unit must also map to the candidate division
                            ' and match the cycle and region.
                            If (indoor.Division Is Nothing = False) AndAlso (indoor.Division.HideFlag = False) _
                            AndAlso (indoor.HideFlag = False) _
                            AndAlso indoor.SystemDivisions.ContainsKey(division.Key) _
                            AndAlso indoor.Cycle.Contains(selectCycle) _
                            AndAlso indoor.RegionKeys.Contains(selectRegion) Then
                                indoorExist = True
                                Exit For
                            End If
                        Next
                        ' A division is listed only when at least one outdoor unit and one indoor
                        ' unit pass these filters.
                        If outdoorExist AndAlso indoorExist Then
                            _systemTypeComboBox.Items.Add(division)
                        End If
                    End If
                End If
            Next
        End If

        If _systemTypeComboBox.Items.Count > 0 Then
            If catchOriginal IsNot Nothing AndAlso _systemTypeComboBox.Items.Contains(catchOriginal) Then
                _systemTypeComboBox.SelectedItem = catchOriginal
            Else
                _systemTypeComboBox.SelectedItem = _systemTypeComboBox.Items(0)
            End If
        End If
    End Sub
#End Region '製品種別コンボの制御

    Private Sub TypeComboboxListUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles _r32Radio.CheckedChanged, _r410Radio.CheckedChanged,
        _threePhaseRadio.CheckedChanged, _singlePhaseRadio.CheckedChanged
        ' Rebuilds are suppressed while _initialize is True, so the combo is not filled from radio
        ' states that are only half set.
        If _initialize = False Then
            Dim radioBtn = TryCast(sender, RadioButton)
            ' The test looks only at the sender's name, not its Checked state. A radio switch
            ' raises CheckedChanged on the unchecked and the newly checked button alike, so the
            ' combo can be rebuilt twice.
            If radioBtn IsNot Nothing AndAlso radioBtn.Name.Length > 0 Then ' チェックされたボタン
                SetSystemTypeComboLC()
            End If
        End If
    End Sub

    ''' <summary>指定した名前のプロセスいくつ起動されているか確認する</summary>
    ''' <returns>起動中の数</returns>
    Private Function GetMultipleActivationCount() As Integer
        Dim processes As System.Diagnostics.Process()
        Dim activationCount As Integer = 0

        ' EXEファイルの存在するパスを取得する
        Dim expectedPath As String
        Using currentProcess = System.Diagnostics.Process.GetCurrentProcess()
            ' The expected path is the fixed executable name in the same folder as the running
            ' module, lower-cased, so the comparison ignores case.
            expectedPath = IO.Path.Combine(IO.Path.GetDirectoryName(currentProcess.MainModule.FileName),
                                           String.Format("{0}.exe", "ST.SystemDrawing")).ToLower()
        End Using

        ' GetProcessesByName matches without the .exe extension. The count includes the current
        ' process when it runs under that name from that folder.
        processes = System.Diagnostics.Process.GetProcessesByName("ST.SystemDrawing")

        For Each process In processes
            Try
                ' Reading MainModule can throw, for example with access denied. Such processes are
                ' skipped rather than counted.
                Dim pathName = process.MainModule.FileName

                If pathName.ToLower = expectedPath Then
                    ' 起動中プロセスのパスが一致するものがあればカウント
                    activationCount += 1
                End If

            Catch ex As Exception
                ' MainModule.FileNameにアクセスで例外発生ならパスが取得出来ないのでスキップ

            Finally
                ' Each Process from GetProcessesByName is disposed in Finally, including those
                ' whose path could not be read.
                process.Dispose()
            End Try
        Next
        Return activationCount

    End Function

    Private Sub Application_Option_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The four product and system-type panels are made transparent once the form is shown.
        _pnlProductBase.BackColor = Color.Transparent
        _PnlProduct.BackColor = Color.Transparent
        _pnlSystenTypeBase.BackColor = Color.Transparent
        _pnlSystenType.BackColor = Color.Transparent
    End Sub

    Private Sub Application_Option_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Closing is cancelled for as long as _cancelFlag is True, so a set flag keeps the dialog
        ' open.
        e.Cancel = _cancelFlag
    End Sub

    Private Sub Application_Option_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' FinalizeToolTip runs once the form has really closed, after no Closing handler cancelled
        ' it.
        TextTools.FinalizeToolTip()
    End Sub

    ''' <summary>
    ''' Both is 3, which equals Only50 Or Only60 as bit values.
    ''' </summary>
    Private Enum CycleTypeKey As Integer
        Only50 = 1
        Only60 = 2
        Both = 3
    End Enum

    ''' <summary>
    ''' The values run from ProfileName as 1 up to 9, one per name in declaration order.
    ''' </summary>
    Private Enum ExcelCols As Integer
        ProfileName = 1
        In_CoolingDB = 2
        In_CoolingWB = 3
        In_CoolingRH = 4
        In_HeatingDB = 5
        Out_CoolingDB = 6
        Out_HeatingWB = 7
        Air_CoolingWB = 8
        Air_HeatingDB = 9
    End Enum

    ''' <summary>
    ''' These values start at 0, while ExcelCols starts at 1.
    ''' </summary>
    Private Enum ExcelSheets As Integer
        ImperialProfiles = 0
        MetricProfiles = 1
    End Enum

End Class
