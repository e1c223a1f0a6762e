' Reshapes the system-options part of the property dialog whenever the product, system type,
' refrigerant, phase or one of the option checkboxes changes. ProductSelect is the main entry
' point: it rebuilds the table layout through systemTableFomart, applies the defaults for each
' product, and then hides or shows whole groups. A change of type combo goes to a per-product
' routine that sets the 3-way panel, PMV, diversity and load-sharing controls and updates the
' _isR32VRF and _isR454B flags. The shared _dataLoading flag makes most handlers return early
' while the code itself is changing controls. Each layout change sits between a BeginControlUpdate
' and EndControlUpdate pair inside Try/Finally.
Option Strict Off
Partial Public Class FileProperty
    Inherits DialogBaseBase

#Region "Private Member Attributes"
#End Region

#Region "プロダクトセレクトのイベント"
    ''' <summary>
    ''' プロダクトセレクトのイベント
    ''' </summary>
    Private Sub ProductSelect(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _productComboBox.SelectedIndexChanged
        ' The Finally block pairs each BeginControlUpdate with an EndControlUpdate on the same
        ' group box, so both boxes are released even when one of the product branches throws.
        Try
            BeginControlUpdate(_systemDetailGroupBox)
            BeginControlUpdate(_layoutGroupBox)
            '-- IMS選択フラグ
            Dim imsFlag As Boolean = False
            ' Cooling-only is disabled first so that each product branch starts from the same
            ' baseline before it applies its own settings.
            SetCoolingOnlyEnabled(False)            '2016/02/18
            '-- システムテーブルを毎回初期化
            systemTableFomart()
            '-- 更新モードのフォーマット
            If CanRenewalMode() Then                                                                '表示するか否か
                ' When renewal mode is allowed, the checkbox is only made visible and its current
                ' checked state is kept.
                _renewalModeCheckBox.Visible = True                                                 '表示のみ
            Else
                ' The box is unchecked before it is hidden, so a hidden renewal box can never stay
                ' checked.
                _renewalModeCheckBox.Checked = False                                                'チェック解除
                _renewalModeCheckBox.Visible = False                                                '非表示
            End If
            'MiniRENEWAL 専用フォーマット追加 2015/05/15
            MiniRenewal_JPChecks()
            'R454Bフォーマットの追加
            CorrIUCapaCheckVisibled_TME()

            ' Only VRF, LC, SingleSplit and MultiSplit have bodies; PACKAGE and any other value
            ' skip straight to the common visibility steps after the Select.
            Select Case GetSelectProdct()
                Case ProductEnum.VRF
                    '-- 恒エアコンタイプ用パネルの設定--
                    If _mode = PropertyMode.Design Then                                             'デザインモードの時はタイプは持たない
                        _systemTypeGroupBox.Hide()
                    Else
                        _systemTypeGroupBox.Show()
                    End If
                    ' VRF takes its equivalent-piping ratio from FixedDatas.DefaultValues(1),
                    ' while every other product below fixes it at 1.
                    TextTools.SetNumValue(_equivalentRatioUpDown, FixedDatas.DefaultValues(1).Value)  '相当配管
                    _freshAirBox.Show()                                    '外気負荷(LC非表示)
                    SetSystemTypeCombo()                                    'システムタイプ
                    setLayoutGroupBoxEnabled()                                              '2015/07/17 Layoutエリア非表示
                    SetDxKitSelectVisible(True)
                    ExecuteSelectionControl_ForLC()
                    SetPMV_PatrsVisible()
                Case ProductEnum.LC
                    '恒LCタイプ用パネルの設定
                    _systemTypeGroupBox.Hide()
                    _RefrigerantSavingCheckBox.Hide()
                    _freshAirBox.Hide()                                    '外気負荷(LC非表示)
                    TextTools.SetNumValue(_equivalentRatioUpDown, 1D)      '相当配管
                    SetRadioBxRefPhase()
                    ' R32 is preferred; R410A is checked only when R32 is disabled, and when
                    ' neither is enabled no refrigerant radio is changed. Checking a radio raises
                    ' Refrigerant_Select unless _dataLoading is set.
                    If _r32Radio.Enabled Then
                        _r32Radio.Checked = True
                    ElseIf _r410Radio.Enabled Then
                        _r410Radio.Checked = True
                    End If
                    SetSystemTypeComboLC()                'コンボボックスの名前を変更
                    ' LC tests CanFocus and CanSelect, which also fail for a radio that is not
                    ' visible, whereas SingleSplit tests only Enabled.
                    If _singlePhaseRadio.CanFocus AndAlso _singlePhaseRadio.CanSelect Then
                        _singlePhaseRadio.Checked = True
                    ElseIf _threePhaseRadio.CanFocus AndAlso _threePhaseRadio.CanSelect Then
                        _threePhaseRadio.Checked = True
                    End If
                    SetDxKitSelectVisible(False)                                                    '恒LCタイプはDX、FSはコンボボックスを非表示
                    ' Non-VRF products are forced to a single drawing with the layout group
                    ' disabled; checking _singleDrawing raises FloorStructure_CheckedChanged.
                    _singleDrawing.Checked = True
                    _singleDrawing.Show()
                    _layoutGroupBox.Enabled = False
                    If _lcRemoteWiredRadio.Enabled Then
                        _lcRemoteWiredRadio.Checked = True                                   '2015/02/10 LC集合に無線の項目が追加 恒LCはデフォルト有線に
                    ElseIf _lcRemoteWirelessRadio.Enabled Then
                        _lcRemoteWirelessRadio.Checked = True
                    End If
                    ' LC combination always falls back to the normal option when the product is
                    ' selected.
                    _sys_LcCombiRadioNormal.Checked = True
                Case ProductEnum.SingleSplit
                    _systemTypeGroupBox.Hide()
                    _RefrigerantSavingCheckBox.Hide()
                    _freshAirBox.Hide()                                    '外気負荷(LC非表示)
                    TextTools.SetNumValue(_equivalentRatioUpDown, 1D)      '相当配管
                    ' Anti-corrosion is cleared on every switch to SingleSplit, so no earlier
                    ' choice carries over.
                    _antiCorrosionCheckBox.Checked = False                                          'チェック初期化
                    ' The pipe-size-down control is refreshed here only in Quotation mode; in
                    ' other modes it is refreshed by the type-combo handler.
                    If _mode = PropertyMode.Quotation Then
                        PipeSizeDownVisibleControl()        'R32パイプサイズ減
                    End If
                    RACchoicesControl()                                   'RAC対応
                    If _r32Radio.Enabled Then
                        _r32Radio.Checked = True
                    ElseIf _r410Radio.Enabled Then
                        _r410Radio.Checked = True
                    End If
                    If _singlePhaseRadio.Enabled Then
                        _singlePhaseRadio.Checked = True                  'RAC三相単相判別
                    ElseIf _threePhaseRadio.Enabled Then
                        _threePhaseRadio.Checked = True
                    End If
                    SetSystemTypeComboLC()                                                          '単品空調の選択時、コンボボックスの名前を変更する
                    SetDxKitSelectVisible(False)                                                    '恒LCタイプはDX、FSはコンボボックスを非表示
                    _singleDrawing.Checked = True                                                   '2015/07/07
                    _singleDrawing.Show()
                    _layoutGroupBox.Enabled = False
                Case ProductEnum.MultiSplit
                    'ダイキンINディスプレイtype(名前は仮称) Refrigerantselect／ac-phase
                    'freshairはfalse
                    imsFlag = True
                    _freshAirBox.Hide()                                    '外気負荷(LC非表示)
                    TextTools.SetNumValue(_equivalentRatioUpDown, 1D)      '相当配管
                    _singleDrawing.Checked = True
                    _singleDrawing.Show()
                    ' The dictionary maps each refrigerant key to a Boolean array; the True
                    ' argument is what separates product selection from the False used in
                    ' Refrigerant_Select.
                    Dim dicResult As Dictionary(Of RefrigerantTypeKeys, Boolean()) = getIMSControl(True)
                    'オブジェクト読み込みフェーズ
                    Dim default_rtk As RefrigerantTypeKeys = RefrigerantTypeKeys.None
                    If _r32Radio.Enabled Then
                        _r32Radio.Checked = True
                        default_rtk = RefrigerantTypeKeys.R32
                    ElseIf _r410Radio.Enabled Then
                        _r410Radio.Checked = True
                        default_rtk = RefrigerantTypeKeys.R410A
                    End If

                    ' default_rtk stays None when neither refrigerant radio is enabled, and
                    ' IMSphazeControl then receives None as the default.
                    IMSphazeControl(dicResult, default_rtk, True)
                    SetSystemTypeComboIMS()
                    SetCoolOnlyIMS(True)
                    PipeSizeDownVisibleControl()

                Case ProductEnum.PACKAGE
            End Select

            ' PMV controls are hidden for every non-VRF product; for VRF their visibility is set
            ' by SetPMV_PatrsVisible in the branch above.
            If GetSelectProdct() <> ProductEnum.VRF Then            '2015/08/19 VRF以外ならPMV選択を非表示
                _pmvLabel.Hide()
                _pmvKitComboBox.Hide()
            End If

            ' In simple mode the option and layout groups keep whatever visibility they already
            ' had.
            If Not RootConstants.IsSimpleMode Then
                _systemOptionGroupBox.Visible = Not imsFlag
            End If
            If Not RootConstants.IsSimpleMode Then
                _layoutGroupBox.Visible = Not imsFlag
            End If

        Finally
            EndControlUpdate(_systemDetailGroupBox)
            EndControlUpdate(_layoutGroupBox)
        End Try
    End Sub

#End Region

#Region "システムテーブルのフォーマットメソッド"
    ''' <summary>
    ''' システムテーブルのフォーマットメソッド
    ''' </summary>
    Private Sub systemTableFomart()
        ' The Finally releases _sys_TablePanel even if a panel move fails partway.
        Try
            BeginControlUpdate(_sys_TablePanel)
            ' The host cells are emptied first so panels placed by the previous product are
            ' detached before the product cases below place them again.
            _sys_RefCombBasePanel.Controls.Clear()                                                  'テーブルの格納を一旦全解除
            _sys_Row2LeftBasePanel.Controls.Clear()
            _sys_Row2RightBasePanel.Controls.Clear()
            _sys_Row4RightPanel.Controls.Clear()
            _checkBoxPanel.Show()

            ' Every optional panel is hidden here, and each product case shows again only the
            ' panels it uses.
            _sys_GasPanel.Hide()                                                                    'テーブル隠すものを隠す
            _sys_ACPanel.Hide()
            _sys_SysTypeChkPanel.Hide()
            _lcTypeGroupBox.Hide()
            _sys_DxFSPanel.Hide()

            '新規に名前のセルを追加とかテーブルレイアウトの制約大きすぎだろ・・・
            Dim product As ProductEnum = GetSelectProdct()
            ' VRF keeps its current row heights, which _systemTypeGroupBox_visibleChange may have
            ' changed; all other products get rows 2 and 3 back at 17% and 50%.
            Select Case (product)
                Case ProductEnum.VRF                                                       'VRFタイプは全ての表示
                Case Else
                    _sys_TablePanel.RowStyles(2) = New RowStyle(SizeType.Percent, 17.0F)  ''セルの高さを元に戻す（メチャクチャダサい）
                    _sys_TablePanel.RowStyles(3) = New RowStyle(SizeType.Percent, 50.0F)
            End Select
            ''QTモードの単品空調判定
            Dim sw = True
            ' Only Quotation mode with SingleSplit hides the row-3 panels and the anti-corrosion
            ' box; every other combination shows the row-3 panels.
            If _mode = PropertyMode.Quotation AndAlso product = ProductEnum.SingleSplit Then
                '冷凍機油は単品空調は非表示
                sw = False
                'Rack対応 防錆対仕様判定 無効化
                _antiCorrosionCheckBox.Hide()
            End If
            _sys_Row3LeftBasePanel.Visible = sw
            _sys_Row3RightBasePanel.Visible = sw

            'テーブルに格納するオブジェクトとその構成を決定
            Select Case (product)
                ' VRF puts the type title and type panel in row 2, the system-type check panel in
                ' row 3 right and the DX/FS panel in row 4.
                Case ProductEnum.VRF
                    initializeWindow(_sys_TypeTitlePanel)
                    _sys_Row2LeftBasePanel.Controls.Add(_sys_TypeTitlePanel)
                    _sys_Row2RightBasePanel.Controls.Add(_sys_TypePanel)
                    _sys_Row3RightBasePanel.Controls.Add(_sys_SysTypeChkPanel)
                    _sys_SysTypeChkPanel.Show()
                    _sys_Row4RightPanel.Controls.Add(_sys_DxFSPanel)
                    _sys_DxFSPanel.Show()
                ' LC moves the type title and type panel down to row 3, uses row 2 right for the
                ' AC panel and, unlike VRF and MultiSplit, does not call initializeWindow.
                Case ProductEnum.LC
                    _sys_RefCombBasePanel.Controls.Add(_sys_GasPanel)
                    _sys_GasPanel.Show()
                    _sys_Row2RightBasePanel.Controls.Add(_sys_ACPanel)
                    _sys_ACPanel.Show()
                    _sys_Row3LeftBasePanel.Controls.Add(_sys_TypeTitlePanel)
                    _sys_Row3RightBasePanel.Controls.Add(_sys_TypePanel)
                    ' The LC type group is always placed in row 4 but shown only outside Quotation
                    ' mode.
                    _sys_Row4RightPanel.Controls.Add(_lcTypeGroupBox)
                    If _mode <> PropertyMode.Quotation Then
                        _lcTypeGroupBox.Show()
                    End If
                Case ProductEnum.SingleSplit
                    initializeWindow(_sys_TypeTitlePanel)
                    _sys_RefCombBasePanel.Controls.Add(_sys_GasPanel)
                    _sys_GasPanel.Show()
                    _sys_Row2RightBasePanel.Controls.Add(_sys_ACPanel)
                    _sys_ACPanel.Show()
                    _sys_Row3LeftBasePanel.Controls.Add(_sys_TypeTitlePanel)                   '単品空調、CCはシステムタイプあり
                    _sys_Row3RightBasePanel.Controls.Add(_sys_TypePanel)
                    'LCTypeを追加
                    _sys_Row4RightPanel.Controls.Add(_lcTypeGroupBox)
                    If _mode <> PropertyMode.Quotation Then
                        _lcTypeGroupBox.Show()
                    End If
                ' MultiSplit uses the same layout as SingleSplit but adds nothing to row 4, so
                ' that cell stays empty.
                Case ProductEnum.MultiSplit
                    initializeWindow(_sys_TypeTitlePanel)
                    _sys_RefCombBasePanel.Controls.Add(_sys_GasPanel)
                    _sys_GasPanel.Show()
                    _sys_Row2RightBasePanel.Controls.Add(_sys_ACPanel)
                    _sys_ACPanel.Show()
                    _sys_Row3LeftBasePanel.Controls.Add(_sys_TypeTitlePanel)                'IMSはシステムタイプあり
                    _sys_Row3RightBasePanel.Controls.Add(_sys_TypePanel)
                'IMSはFreshAir、DX／FS、単一図
            End Select
        Finally
            ' Ends the update begun at the top.
            EndControlUpdate(_sys_TablePanel)
        End Try

    End Sub


#End Region

#Region "VRFシステムタイプ....コントロール[システムタイプ]のイベント"
    ''' <summary>
    ''' VRFシステムタイプ....コントロール[システムタイプ]のイベント
    ''' </summary>
    Private Sub _systemTypeGroupBox_visibleChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _systemTypeGroupBox.VisibleChanged
        ' When VRF is selected and the type group is hidden, row 2 shrinks to 1% and row 3 grows
        ' to 66%. In every other case the rows return to the 17% and 50% also used in
        ' systemTableFomart.
        If GetSelectProdct() = ProductEnum.VRF AndAlso Not _systemTypeGroupBox.Visible Then
            _sys_TablePanel.RowStyles(2) = New RowStyle(SizeType.Percent, 1.0F)  ''セルの高さを広げる
            _sys_TablePanel.RowStyles(3) = New RowStyle(SizeType.Percent, 66.0F)
        Else
            _sys_TablePanel.RowStyles(2) = New RowStyle(SizeType.Percent, 17.0F)  ''セルの高さを元に戻す（メチャクチャダサい） 
            _sys_TablePanel.RowStyles(3) = New RowStyle(SizeType.Percent, 50.0F)
        End If
    End Sub
#End Region

#Region "LC種類選択イベント"
    ''' <summary>
    ''' LC種類選択イベント
    ''' </summary>
    Private Sub _typeComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _typeComboBox.SelectedIndexChanged
        ' The whole handler is skipped while _dataLoading is set, so combo fills made by the code
        ' do not rebuild the panel.
        If Not _dataLoading Then
            'プロパティ外でのオブジェクト操作を格納しようとしている箇所
            If Not _typeComboBox.Visible Then
                'システムタイプ選択やIMSのResetで隠す場合も
                PipeSizeDownVisibleControl()
                ' When the combo is hidden, only the pipe-size-down control is refreshed, and the
                ' product dispatch and the refreshes below are skipped.
                Return
            End If

            ' The Finally releases _systemDetailGroupBox however the product routines exit.
            Try
                BeginControlUpdate(_systemDetailGroupBox)
                'シンプルモード判定
                If RootConstants.IsSimpleMode Then
                    SimpleModeHide()
                End If

                ' LC and SingleSplit share one routine. MultiSplit falls to Case Else and gets
                ' only the common refreshes that follow. _isR32VRF is cleared for non-VRF
                ' products, while the VRF routine sets it from the system division.
                Select Case GetSelectProdct()
                    Case ProductEnum.VRF
                        _typeComboBox_Changed_VRF()
                    Case ProductEnum.LC, ProductEnum.SingleSplit                                                  'LCと単品空調メソッドも共有
                        _typeComboBox_Changed_LCRAC()
                        _isR32VRF = False
                    Case ProductEnum.PACKAGE
                        _typeComboBox_Changed_PACKAGE()
                        _isR32VRF = False
                    Case Else

                End Select

                '' 3ポートは機種ごとの定数で決定  '2015/08/06　ただし最終ユニットコンボがなぜか取得できない、原因不明
                FSUnitCombo_Refresh()

                'R410、雲南の高外気条件仕様【非表示】
                HighAmbientVisibleControl()

                'パイプサイズダウンチェック【非表示】
                PipeSizeDownVisibleControl()

                '更新モードのフォーマット
                If CanRenewalMode() Then
                    _renewalModeCheckBox.Visible = True
                Else
                    _renewalModeCheckBox.Checked = False
                    _renewalModeCheckBox.Visible = False
                End If


                'MiniRENEWAL 専用フォーマット追加 2015/05/15
                MiniRenewal_JPChecks()

                '温調コントローラコンボのリセット 2022/05/30 MultiZone関連
                ResetZoningTempCotrolsComboBoxItem()

                ' The R32 accessory group follows _isR32VRF, but in North America its visibility
                ' is replaced by _isR454B below.
                _r32AccGroup.Visible = _isR32VRF

                ' For North America with R454B the group is made taller and the two legislation
                ' checkboxes are relabelled, moved and reset. The toxicity check is hidden, and
                ' nothing here reverses these changes when _isR454B is False.
                If GetBuildRegionKey() = FirstRegionKeys.NorthAmerica Then
                    If _isR454B Then
                        _r32AccGroup.Height = 60
                        _legEN378Check.Text = "ASHRAE15 (Commercial use)"
                        _legICECheck.Text = "ASHRAE15.2 (Residencial use)"
                        _legICECheck.Width = 200
                        _legICECheck.Left = 225
                        _legICECheck.Checked = False
                        _legICECheck.Enabled = True
                        _legEN378ToxCheck.Hide()
                    End If
                    _r32AccGroup.Visible = _isR454B
                End If
            Finally
                ' Releases the group box begun at the top of the Try.
                EndControlUpdate(_systemDetailGroupBox)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets up LC and SingleSplit: refreshes the split and remote-controller groups, locks the
    ''' building-diversity controls, clears and hides load sharing and IU autosize, and shows the
    ''' 3-way panel according to the current system division.
    ''' </summary>
    Private Sub _typeComboBox_Changed_LCRAC()
        SetVisible_CoolColdAntiCorr()
        RefreshLCSplitGroup(False)
        SetEnabledRMC()                                     '20180802 リモコン選択の再実装
        RefreshRMCGroup(False)
        ' With _opLoad_forMe the diversity is fixed at 100 and cannot be edited. Otherwise the
        ' max-building option is cleared, the diversity is set to 0 and the checkbox is disabled.
        If _opLoad_forMe Then
            _builDiversityUpDown.Value = 100
            _builDiversityUpDown.Enabled = False
        Else
            _isUseMaxBuildingDivercityCheckBox.Checked = False
            _dataLoading = True
            _builDiversityUpDown.Value = 0
            _isUseMaxBuildingDivercityCheckBox.Enabled = False
        End If
        _buillDiverstyLabel.Enabled = False
        _percentLabel1.Enabled = False
        _dataLoading = True
        ' Because _dataLoading is True, clearing load sharing here does not open the confirmation
        ' dialog in _loadSharingCheckBox_CheckedChanged.
        _loadSharingCheckBox.Checked = False            '全運転負荷
        _iuAutoSizeCheckBox.Checked = False             'IU Autosize
        ' The flag is set back to False, not to the value it had before this routine.
        _dataLoading = False

        _loadSharingCheckBox.Hide()                     '隠す
        _iuAutoSizeCheckBox.Hide()                      '隠す
        '3wayオブジェクトが有効であるかどうか取得
        Dim sysdiv As FixedSystemDivision = GetSystemDivision()
        ' With no system division the 3-way panel is hidden and the refrigerant limit temperature
        ' is not refreshed.
        If sysdiv IsNot Nothing Then
            _fsPanel.Visible = sysdiv.Is3way             '3way非表示
            RefreshLimitTemp()                          '冷媒管制限長
        Else
            _fsPanel.Hide()                             'unit nou yo 3way
        End If
    End Sub

    ''' <summary>
    ''' Sets up VRF: refreshes the intermediate-unit radios and the DX combo, enables the diversity
    ''' and load-sharing controls outside simple mode, and updates the R32 and R454B flags from the
    ''' system division.
    ''' </summary>
    Private Sub _typeComboBox_Changed_VRF()
        RefreshSystemTypeRadio()                    '中間ユニットタイプラジオボタン
        ' The DX combo handler is detached while the combo is refilled, so the refill does not
        ' raise _dxSelectCombo_SelectedIndexChanged, and it is attached again afterwards.
        RemoveHandler _dxSelectCombo.SelectedIndexChanged, AddressOf _dxSelectCombo_SelectedIndexChanged
        RefreshDxCoilIFCombo()                      'Dxユニットコンボ
        AddHandler _dxSelectCombo.SelectedIndexChanged, AddressOf _dxSelectCombo_SelectedIndexChanged
        ' In simple mode the diversity and load-sharing controls are left as they are.
        If Not RootConstants.IsSimpleMode Then
            If _opLoad_forMe Then
                _builDiversityUpDown.Enabled = True
                _percentLabel1.Enabled = True
                _buillDiverstyLabel.Enabled = True
            Else
                _isUseMaxBuildingDivercityCheckBox.Enabled = True                                                           'チェックボックス使用可
                ' The percent label is enabled only while the max-building checkbox is checked,
                ' the same rule used in its own CheckedChanged handler.
                _percentLabel1.Enabled = _isUseMaxBuildingDivercityCheckBox.Checked                                         '左ラベル
                _buillDiverstyLabel.Enabled = True                                                                          '右ラベル
            End If
            _loadSharingCheckBox.Show()                     '負荷をアレする
        End If
        'PMV KIT
        SetPMV_PatrsVisible()                               '2015/08/19 Region settings

        _iuAutoSizeCheckBox.Show()                      'IU Autosize

        '3wayオブジェクトが有効であるかどうか取得
        Dim sysdiv As FixedSystemDivision = GetSystemDivision()
        If sysdiv IsNot Nothing Then
            '3way表示
            _fsPanel.Visible = sysdiv.Is3way
            '冷媒管制限長
            RefreshLimitTemp()
            'R32 Add quserver値取得　なんか煩雑すぎね？（後でかんがえる）2014/09/19
            If _isR32VRF <> (sysdiv.RefrigerantType = RefrigerantTypeKeys.R32) Then
                _isR32VRF = (sysdiv.RefrigerantType = RefrigerantTypeKeys.R32)
                R32RoomColumnSet()
            End If
            'R454B Add quserver値取得
            If _isR454B <> (sysdiv.RefrigerantType = RefrigerantTypeKeys.R454B) Then
                _isR454B = (sysdiv.RefrigerantType = RefrigerantTypeKeys.R454B)
                R32RoomColumnSet()
            End If
        Else
            'unit nou yo 3way
            _fsPanel.Hide()
        End If
        ' Cooling-only and anti-corrosion are re-evaluated last, after the refrigerant flags are
        ' settled.
        SetVisible_CoolColdAntiCorr()
    End Sub

    ''' <summary>
    ''' Simple mode always hides PMV. In PMV-less regions the combo is cleared and shown and enabled
    ''' only when the division is JPmini_1fan and PMVCombo_Refresh returns True. In other regions it
    ''' is simply shown.
    ''' </summary>
    Private Sub SetPMV_PatrsVisible()
        If RootConstants.IsSimpleMode Then
            _pmvLabel.Hide()
            _pmvKitComboBox.Hide()
            Return
        End If
        If _regionModel_PMVLess Then
            '2017/05/01 日本 海外特殊モデルの判定
            Dim pmvEnabled = False
            ' Clearing first means a hidden PMV combo never keeps items from an earlier system
            ' division.
            _pmvKitComboBox.Items.Clear()
            Dim sysdiv = GetSystemDivision()
            If sysdiv IsNot Nothing AndAlso sysdiv.IsJPmini_1fan Then     '2017/02/20 //0718 条件付PMV機能有効化
                pmvEnabled = PMVCombo_Refresh()          'RAC 1.5HP　SHRM   
            End If
            _pmvLabel.Enabled = pmvEnabled
            _pmvKitComboBox.Enabled = pmvEnabled
            _pmvLabel.Visible = pmvEnabled
            _pmvKitComboBox.Visible = pmvEnabled
        Else
            _pmvLabel.Show()
            _pmvKitComboBox.Show()
        End If

    End Sub

    ''' <summary>
    ''' Sets up PACKAGE like VRF but without detaching the DX handler, without diversity or
    ''' load-sharing changes, and without touching the refrigerant flags.
    ''' </summary>
    Private Sub _typeComboBox_Changed_PACKAGE()
        RefreshSystemTypeRadio()                    '中間ユニットタイプラジオボタン
        RefreshDxCoilIFCombo()                      'Dxユニットコンボ
        '3way  2015/08/07
        Dim sysdiv As FixedSystemDivision = GetSystemDivision()
        If sysdiv IsNot Nothing Then
            '3way表示
            _fsPanel.Visible = sysdiv.Is3way
            RefreshLimitTemp()  '冷媒管制限長
        Else
            _fsPanel.Hide()
            'unit nou yo 3way
        End If
        SetVisible_CoolColdAntiCorr()
    End Sub

#End Region

#Region "システムタイプリモートボタンイベントハンドラ [システムタイプ]"
    ''' <summary>
    ''' システムタイプリモートボタンイベントハンドラ
    ''' </summary>
    Private Sub _systemTypeStandard_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _systemTypeStandard.CheckedChanged,
        _systemType2ndRadio.CheckedChanged,
        _systemType3rdRadio.CheckedChanged

        ' Returns while loading or when no active system exists, because the template reset and
        ' the refreshes below need _activeSystem.
        If _dataLoading OrElse _activeSystem Is Nothing Then Return

        Try
            BeginControlUpdate(_systemDetailGroupBox)
            SetVisible_CoolColdAntiCorr()
            ' Switching radios raises this handler for both the unchecked and the checked button.
            ' Only the checked one resets room templates and refreshes the limit temperature,
            ' while the refreshes after this block run for both.
            If Not _dataLoading AndAlso sender IsNot Nothing AndAlso TypeOf sender Is RadioButton Then
                Dim rdobtn As RadioButton = DirectCast(sender, RadioButton)
                ' The radio's Tag carries the FixedSystemDivision it represents, and a radio
                ' without such a Tag skips the template reset.
                If rdobtn.Checked AndAlso rdobtn.Tag IsNot Nothing AndAlso TypeOf rdobtn.Tag Is FixedSystemDivision Then
                    resetRoomTemplates(DirectCast(rdobtn.Tag, FixedSystemDivision))
                End If
                If rdobtn.Checked Then RefreshLimitTemp()
            End If

            ' The DX combo, high-ambient and pipe-size-down controls are refreshed on every radio
            ' change, checked or not.
            RefreshDxCoilIFCombo()
            'R410、雲南の高外気条件仕様【非表示】
            HighAmbientVisibleControl()
            'パイプサイズダウンチェック【非表示】
            PipeSizeDownVisibleControl()
        Finally
            EndControlUpdate(_systemDetailGroupBox)
        End Try
    End Sub
#End Region

#Region "冷媒削減チェックイベント"
    ''' <summary>
    ''' 冷媒削減チェックイベント
    ''' </summary>
    Private Sub _RefrigerantSavingCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RefrigerantSavingCheckBox.CheckedChanged

        ' Skipped during data or system loading, so loading a saved state does not clear
        ' cool-only.
        If _dataLoading OrElse _systemLoading Then Return

        ' Refrigerant saving and cool-only exclude each other only in refrigerant-saving regions.
        ' Unchecking cool-only raises its handler, which clears saving only when cool-only is
        ' checked, so the pair does not loop.
        If IsRefrigerantSavingRegion() Then                             '2014.08.14
            If _RefrigerantSavingCheckBox.Checked Then
                _coolOnlyCheckBox.Checked = False                       '冷媒/暖房排他
            End If
            Dim sysdiv = GetSystemDivision()
            ' The SHRM_e flag is reset on every change and copies the checkbox only when the
            ' current division is SHRM_e; with no division it stays False.
            _refrigerantSaveForSHRMe = False
            If sysdiv IsNot Nothing Then
                Select Case sysdiv.SystemCategoryKey
                    Case SystemTypeKeys.SHRM_e
                        _refrigerantSaveForSHRMe = _RefrigerantSavingCheckBox.Checked
                    Case Else
                End Select
            End If
        End If
        '冷凍機商仕様に関する連動操作(その他)
        SetAntiCorrosionEnabled(False)

        '既存コードより分離、整理 'パイプサイズダウン　メソッド以上
        If sender.Equals(_RefrigerantSavingCheckBox) Then
            ' Pipe-size-down is refreshed only when this checkbox itself raised the event.
            PipeSizeDownVisibleControl()
        End If
        ''VJワンタッチインバータ対応
        RefreshDxCoilIFCombo()


    End Sub
#End Region

#Region "冷房専用のチェックボックスイベント"
    ''' <summary>
    ''' 冷房専用のチェックボックスイベント 2017/11/24 //0906 One Tachi inv DX Only
    ''' </summary>
    Private Sub _coolOnlyCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _coolOnlyCheckBox.CheckedChanged
        ' MultiSplit is ignored here because its cool-only state is handled by SetCoolOnlyIMS.
        If _dataLoading OrElse GetSelectProdct() = ProductEnum.MultiSplit Then Return
        '冷媒放棄チェックファンクション
        If IsRefrigerantSavingRegion() AndAlso _coolOnlyCheckBox.Checked Then
            ' Clearing saving raises _RefrigerantSavingCheckBox_CheckedChanged, which does not set
            ' cool-only again.
            _RefrigerantSavingCheckBox.Checked = False                      '冷房-暖房/冷媒排他
        End If

        '冷凍機商チェックファンクション
        If sender.Equals(_coolOnlyCheckBox) Then
            ' ManageCoolCold receives the control's name and runs only when the cool-only box
            ' itself raised the event.
            ManageCoolCold(_coolOnlyCheckBox.Name)
        End If

        '冷凍機商仕様に関する連動操作(その他)
        SetAntiCorrosionEnabled(False)

        'R410、雲南の高外気条件仕様【非表示】
        HighAmbientVisibleControl()
        'パイプサイズダウンチェック【非表示】
        PipeSizeDownVisibleControl()

    End Sub
#End Region

#Region "防錆対応仕様のチェックボックスイベント"
    ''' <summary>
    ''' 防錆対応仕様のチェックボックスイベント
    ''' </summary>
    Private Sub _antiCorrosionCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _antiCorrosionCheckBox.CheckedChanged
        ' The anti-corrosion choice can change the LC split options and the remote-controller
        ' choices, so both groups are refreshed after it.
        If sender.Equals(_antiCorrosionCheckBox) Then
            ManageAntiCorrosion(_antiCorrosionCheckBox)
            RefreshLCSplitGroup(False)
            SetEnabledRMC()                                     '20180802 リモコン選択の再実装
            RefreshRMCGroup(False)
        End If
    End Sub
#End Region

#Region "更新モードイベント"
    ''' <summary>
    ''' 更新モードイベント(既存のプロパティを更新するブランク状態)
    ''' ※外見上は非表示
    ''' </summary>
    Private Sub _renewalModeCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _renewalModeCheckBox.CheckedChanged
        ' Renewal mode affects only whether pipe-size-down applies.
        PipeSizeDownVisibleControl()
    End Sub
#End Region

#Region "年度セレクトイベント"
    ''' <summary>
    ''' 年度セレクトイベント
    ''' </summary>
    Private Sub ageSelect(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ageCombo.SelectedIndexChanged
        ' The system-type list is rebuilt on every change of year. The changed flag is raised only
        ' when the change does not come from building the combo.
        SetSystemTypeCombo()
        If Not _ageComboCreate Then
            _ageComboChengedFlag = True
        End If
    End Sub
#End Region

#Region "建物最大負荷でQを決定チェックボックスイベント"
    ''' <summary>
    '''建物最大負荷でQを決定チェックボックスイベント
    ''' </summary>
    Private Sub _isUseMaxBuildingDivercityCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _isUseMaxBuildingDivercityCheckBox.CheckedChanged
        ' With _opLoad_forMe nothing changes here, because the type handlers fix the diversity
        ' value. Otherwise the real up-down is shown while the box is checked and the dummy one
        ' while it is not.
        If Not _opLoad_forMe Then
            _builDiversityUpDown.Visible = _isUseMaxBuildingDivercityCheckBox.Checked                       'チェックのあるなしでコントロール非表示
            _dummyBuilDiversityUpDown.Visible = Not _isUseMaxBuildingDivercityCheckBox.Checked              'チェックの反転でコントロール表示
            _percentLabel1.Enabled = _isUseMaxBuildingDivercityCheckBox.Checked                             '左ラベル
        End If
    End Sub
#End Region

#Region "負荷共有チェックボックスイベント"
    ''' <summary>
    ''' 負荷共有チェックボックスイベント
    ''' </summary>
    Private Sub _loadSharingCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _loadSharingCheckBox.CheckedChanged
        ' No dialog is shown while loading, so restoring a checked state does not prompt.
        If _dataLoading Then Return

        ' Only checking asks for confirmation. Cancel unchecks the box, which raises this handler
        ' again with Checked False and no dialog.
        If _loadSharingCheckBox.Checked Then
            If MessageBox.Show(getString("D0081M0003"),
                               "Load Sharing", MessageBoxButtons.OKCancel, MessageBoxIcon.None) = Windows.Forms.DialogResult.Cancel Then
                '任意のダイアログを表示
                'キャンセルが押されたときは負荷共有チェックをアンチェック
                _loadSharingCheckBox.Checked = False
            End If
        End If
    End Sub
#End Region

#Region "Floor Structureイベント"
    ''' <summary>
    ''' Floor Structureイベント
    ''' </summary>
    Private Sub FloorStructure_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _separateDrawing.CheckedChanged,
        _singleDrawing.CheckedChanged
        ' Both drawing radios raise this, including when ProductSelect forces _singleDrawing on.
        ExecuteSelectionControl_ForLC()
    End Sub
#End Region

#Region "ビルダイバーシティファクターのラベルクリックイベント"
    ''' <summary>
    ''' ビルダイバーシティファクターのラベルクリックイベント
    ''' </summary>
    Private Sub _buillDiverstyLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _buillDiverstyLabel.Click
        ' Clicking the label toggles the checkbox, which raises its CheckedChanged handler.
        _isUseMaxBuildingDivercityCheckBox.Checked = Not _isUseMaxBuildingDivercityCheckBox.Checked
    End Sub
#End Region

#Region "冷媒選択ラジオボタン変更時イベント"
    ''' <summary>
    ''' 冷媒選択ラジオボタン変更時イベント
    ''' </summary>
    Private Sub Refrigerant_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _r32Radio.CheckedChanged,
        _r410Radio.CheckedChanged
        ' Skipped during data load.
        If _dataLoading Then Return                                             'データロード中は実行せず
        ' Skipped for LC custom or Japanese LC quotation, as decided by IsSelectCustom.
        If IsSelectCustom() Then Return                                         'カスタム判定用メソッド
        ' Each switch raises the event for both radios, and only the newly checked one continues.
        If CType(sender, RadioButton).Checked = False Then Return               'イベントが友効になっている場合のみ実行

        ' MultiSplit rebuilds the IMS controls with getIMSControl(False), while ProductSelect
        ' passes True. The default refrigerant is whichever radio is now checked, or None if
        ' neither is.
        If GetSelectProdct() = ProductEnum.MultiSplit Then
            'ダイキンINディスプレイtype(名前は仮称) Refrigerantselect／ac-phase
            'freshairはfalse
            Dim dicResult As Dictionary(Of RefrigerantTypeKeys, Boolean()) = getIMSControl(False)
            'オブジェクト読み込みフェーズ
            Dim default_rtk As RefrigerantTypeKeys = RefrigerantTypeKeys.None
            If _r410Radio.Checked Then
                default_rtk = RefrigerantTypeKeys.R410A
            ElseIf _r32Radio.Checked Then
                default_rtk = RefrigerantTypeKeys.R32
            End If
            IMSphazeControl(dicResult, default_rtk, False)
            SetCoolOnlyIMS(False)
        Else
            ' When the system combo has no data the phase radio is switched to the other phase: a
            ' checked three-phase radio leads to single-phase being checked, and otherwise
            ' three-phase is checked.
            If Not IsExistSystemComboData() Then         'システムコンボにデータがある時は無視
                Dim defaultphase As PhaseKeys = PhaseKeys.SinglePhase
                If _threePhaseRadio.Checked Then
                    defaultphase = PhaseKeys.TriplePhase
                End If
                Select Case defaultphase
                    Case PhaseKeys.TriplePhase
                        _singlePhaseRadio.Checked = True
                    Case PhaseKeys.SinglePhase
                        _threePhaseRadio.Checked = True
                End Select
            End If
            'システムタイププロダクトLC/MSの二条件で動作
            '空調種類・防錆対応仕様の動作
            SetVisible_CoolColdAntiCorr()

            ' The LC system-type combo is rebuilt for the new refrigerant after the cooling-only
            ' and anti-corrosion states are set.
            SetSystemTypeComboLC()                          'Product内で使用できるコンボデータを表示
        End If

    End Sub


#End Region

#Region "Visibleのコントロールメソッド"
    ''' <summary>
    ''' Does nothing until a system is active, and then disables cooling-only and anti-corrosion
    ''' through the shared setters.
    ''' </summary>
    Private Sub SetVisible_CoolColdAntiCorr()
        If _activeSystem Is Nothing Then Exit Sub
        SetCoolingOnlyEnabled(False)
        SetAntiCorrosionEnabled(False)


    End Sub
#End Region


    ''' <summary>
    ''' カスタムボタンを選択中であることの判定に使用
    ''' </summary>
    ''' <returns></returns>
    Public Function IsSelectCustom() As Boolean
        ' True only in the Japanese region, when the active system is a custom LC or when
        ' Quotation mode has LC selected. Every other case returns False.
        Dim ret As Boolean = False
        Dim rkey = GetBuildRegionKey()
        If rkey = FirstRegionKeys.Japanese Then
            If _activeSystem IsNot Nothing AndAlso
               _activeSystem.Product = ProductEnum.LC AndAlso
               _activeSystem.IsCustom Then
                Return True
            End If
            If _mode = PropertyMode.Quotation AndAlso GetSelectProdct() = ProductEnum.LC Then
                Return True
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' 見積時のLC/MS
    ''' カスタム条件の一部機能に適用
    ''' </summary>
    ''' <returns></returns>
    Public Function IsUsableCustom() As Boolean
        ' In the Japanese region this is True for any custom active system or in Quotation mode,
        ' whatever the product. Other regions always get False.
        Dim ret As Boolean = False
        Dim rkey = GetBuildRegionKey()
        If rkey = FirstRegionKeys.Japanese Then
            If _activeSystem IsNot Nothing AndAlso
               _activeSystem.IsCustom Then
                Return True
            End If
            If _mode = PropertyMode.Quotation Then
                Return True
            End If
        Else
            Return False
        End If
        Return ret
    End Function

    ''' <summary>
    ''' True only outside the Japanese region in Quotation mode with LC or SingleSplit selected.
    ''' </summary>
    Public Function GeneralLCQuotation() As Boolean
        Dim ret As Boolean = False
        Dim rkey = GetBuildRegionKey()
        If rkey <> FirstRegionKeys.Japanese AndAlso
           _mode = PropertyMode.Quotation Then
            Dim CP = GetSelectProdct()
            If CP = ProductEnum.LC OrElse CP = ProductEnum.SingleSplit Then
                Return True
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' Returns the division's JP custom PAC flag, or False when no system division is selected.
    ''' </summary>
    Public Function IsPacCustomJP() As Boolean
        Dim ret As Boolean = False
        Dim sysdiv = GetSystemDivision()
        If sysdiv IsNot Nothing Then
            ret = sysdiv.IsJPCustomPAC
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Returns the division's large-PAC flag, or False when no system division is selected.
    ''' </summary>
    Public Function IsLargePacQuotation() As Boolean
        Dim ret As Boolean = False
        Dim sysdiv = GetSystemDivision()
        If sysdiv IsNot Nothing Then
            ret = sysdiv.isLargePAC
        End If
        Return ret
    End Function

#Region "運転仕様選択イベント"
    ''' <summary>
    ''' 運転仕様選択イベント
    ''' </summary>
    Private Sub AcPhase_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _threePhaseRadio.CheckedChanged,
        _singlePhaseRadio.CheckedChanged
        ' Unlike Refrigerant_Select there is no Checked filter here, so this body runs for both
        ' radios of a single switch.
        If _dataLoading Then Return                                             'データロード中は実行せず
        If GetSelectProdct() = ProductEnum.MultiSplit Then
            'ダイキンINディスプレイtype(名前は仮称) Refrigerantselect／ac-phase
            'freshairはfalse
            SetCoolOnlyIMS(False)
        Else
            ' When the system combo has no data the refrigerant radio is switched to the other
            ' refrigerant: R32 checked leads to R410A being checked, and otherwise R32 is checked.
            If Not IsExistSystemComboData() Then         'システムコンボにデータがある時は無視
                Dim defaultrefrigerant As RefrigerantTypeKeys = RefrigerantTypeKeys.R410A
                If _r32Radio.Checked Then
                    defaultrefrigerant = RefrigerantTypeKeys.R32
                End If
                Select Case defaultrefrigerant
                    Case RefrigerantTypeKeys.R32
                        _r410Radio.Checked = True
                    Case RefrigerantTypeKeys.R410A
                        _r32Radio.Checked = True
                End Select
            End If
            '空調種類・防錆対応仕様の動作
            SetVisible_CoolColdAntiCorr()

            ' The combo is rebuilt after the cooling-only and anti-corrosion states, so it lists
            ' only data valid for the current refrigerant and phase.
            SetSystemTypeComboLC()                          'Product内で使用できるコンボデータを表示
        End If



    End Sub
#End Region

End Class
