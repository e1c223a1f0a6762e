' Decides, from the selected product, system division, project region and dialog mode, which
' pipe-size-down, refrigerant-saving, renewal and Dx kit compressor (high ambient) options the
' property dialog shows. It also keeps related check boxes mutually exclusive. Most checks start
' from GetSelectProdct and GetSystemDivision, then filter the FixedDatas tables.
' GetExistPipeSizeDownType scans unit data for IsUsablePipeSizeDown, whose answer flows through
' CanPipeSizeDown into PipeSizeDownVisibleControl. High-ambient state is shared through _hAmbient,
' _hAmbientDivision, _isHighAmbientVisible and _dxKitDDCMode: HighAmbientVisibleControl resets it
' and the combo handler reads it, while _dataLoading silences that handler during programmatic
' selection. CanPipeSizeDown reads _refrigerantSavingCheckBoxVisible, so
' SetRefrigerantSavingVisible has to run first for its answer to match the current screen.
Partial Public Class FileProperty
    Inherits DialogBaseBase

    'Dx kit圧縮機
    'Dx kit圧縮機 2014.9.22 追加

    Private Sub _cmbDxKitDDC_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _cmbDxKitDDC.SelectedIndexChanged
        ' HighAmbientVisibleControl raises _dataLoading while it selects Standard itself, so that
        ' programmatic change skips the range checks below.
        If _dataLoading = True Then
            Exit Sub
        End If

        ' Reset first so that every path that does not end in high ambient leaves both flags
        ' cleared. The division is captured only when the panel is visible and the high ambient
        ' item is selected.
        _hAmbient = False
        _hAmbientDivision = Nothing

        If _isHighAmbientVisible Then
            If _cmbDxKitDDC.SelectedItem = DxkitDDCMode.HighAmbient Then
                _hAmbient = True
                _hAmbientDivision = GetSystemDivision()
            End If
        End If

        ' When high ambient is off, _hAmbientDivision is Nothing and the current division is
        ' fetched again, so sysDiv is never taken from a stale capture.
        Dim sysDiv As FixedSystemDivision = If(_hAmbientDivision Is Nothing, GetSystemDivision(), _hAmbientDivision)

        '2014.5.6 追加 室内温度の範囲ラベルを初期化する
        initRoomTempMinMaxLabels(sysDiv, Nothing, 0D)

        '2014.3.17 作成 「屋外側冷房条件」「屋内側冷房条件」「室内乾球設定 冷房」の範囲チェック処理を追加
        Dim changeUnitValueByTemp As Boolean = False
        ' changeUnitValueByTemp is handed to every CheckDesignConditions call below and is True
        ' only when the document's temperature unit is Celsius.
        If CurrentDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Temperature) = PhysicalUnit.Celsius Then
            changeUnitValueByTemp = True
        End If
        ' min and max go to SetLimitTemp for each condition key before CheckDesignConditions reads
        ' them, and the same two variables are reused for all three checks.
        Dim min As Double = Double.MaxValue, max As Double = Double.MaxValue
        Dim designConditionsKey As DesignConditionTypes
        Dim unitString As String

        ' In high ambient mode the outdoor dry-bulb cooling value is not range-checked. Instead
        ' the field gets the normal window colours back, and a control named after it plus "Pic"
        ' is removed from its parent if one exists.
        If _hAmbient = True Then
            '上限温度なし時

            _outCoolDBNumeric.BackColor = SystemColors.Window
            _outCoolDBNumeric.ForeColor = SystemColors.WindowText

            Dim nInfo As String = _outCoolDBNumeric.Name & "Pic"

            If Not _outCoolDBNumeric.Parent.Controls.Find(nInfo, True).Length <= 0 Then
                _outCoolDBNumeric.Parent.Controls.RemoveByKey(nInfo)
            End If
        Else
            designConditionsKey = DesignConditionTypes.OutDoorDBCooling
            unitString = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
            SetLimitTemp(sysDiv, designConditionsKey, min, max, False, _hAmbient)
            TextTools.CheckDesignConditions(_outCoolDBNumeric, designConditionsKey, unitString, changeUnitValueByTemp, min, max, False, 0D)
        End If
        ' The indoor wet-bulb and dry-bulb cooling checks run in both modes. _hAmbient is passed
        ' along so SetLimitTemp can choose limits for the current mode.
        designConditionsKey = DesignConditionTypes.IndoorWBCooling
        unitString = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
        SetLimitTemp(sysDiv, designConditionsKey, min, max, False, _hAmbient)
        TextTools.CheckDesignConditions(_intCoolWBNumeric, designConditionsKey, unitString, changeUnitValueByTemp, min, max, False, 0D)

        ' unitString from the wet-bulb step is reused, since both are temperature fields.
        designConditionsKey = DesignConditionTypes.IndoorDBCooling
        SetLimitTemp(sysDiv, designConditionsKey, min, max, False, _hAmbient)
        TextTools.CheckDesignConditions(_intCoolDBNumeric, designConditionsKey, unitString, changeUnitValueByTemp, min, max, False, 0D)

    End Sub


    '指定された配管径ダウンが有効かを判定する
    'pipeSizeDownType   :判定対象の配管径ダウンタイプ
    '戻り値             :指定された配管径ダウンが使用可能の場合True、それ以外False
    '   ※FileProperty内用変数を使用している。プロパティセット完了後にコールすること
    Private Function IsUsablePipeSizeDown(ByVal pipeSizeDownType As PipeSizeDownTypes) As Boolean

        ' Returns False outside refrigerant-saving regions, for any product other than VRF, and
        ' when no division is selected. After that, only the SMMS_e and SHRM_e categories can give
        ' True, and every other category falls through with False.
        If GlobalModule.IsRefrigerantSavingRegion = False Then

            Return False

        Else
            If GetSelectProdct() <> GlobalModule.ProductEnum.VRF Then
                'VRF以外は冷媒削減不可
                Return False
            End If

            'SMMSe、SHRM_eのみ
            Dim sysDiv As FixedSystemDivision = GetSystemDivision()

            If sysDiv Is Nothing Then
                Return False
            Else

                Dim resultVisible As Boolean = False    '判定結果

                Dim PrjInf As PrjRegInformation = GetPrjRegionInformation()


                ' For SMMS_e, the answer comes from GetExistPipeSizeDownType, i.e. which
                ' sub-categories have usable unit combinations for the project's second region,
                ' frequency and the selected Dx kit type.
                Select Case sysDiv.SystemCategoryKey

                Case SystemTypeKeys.SMMS_e
                    'SMMSeはDXKit状態で判定する
                    '冷媒削減
                    '配管径ダウン


                    Dim dxkType As DxIFType = GetSelectDxIfType()

                    Dim existType As ExistPipeSizeDownTypes =
                                                GetExistPipeSizeDownType(PrjInf.Region2nd,
                                                                         PrjInf.Frequency,
                                                                         sysDiv,
                                                                         dxkType)

                    Select Case pipeSizeDownType    '引数の判定条件

                    ' Refrigerant saving is offered only when both sub-categories exist, so the
                    ' user has a real choice, and never for the United Kingdom. For example,
                    ' RefrigerantSavingOnly gives False.
                    Case PipeSizeDownTypes.RefrigerantSaving
                        '冷媒削減
                        Select Case existType
                        Case ExistPipeSizeDownTypes.Both

                            resultVisible = True

                            '2013.7.17　英国は冷媒削減を使用しない
                            If PrjInf.Region2nd = SecondRegionKeys.UnitedKingdom Then
                                '英国の場合Falseとする
                                resultVisible = False
                            End If

                        Case Else
                            '冷媒削減のあるものとないものが混在しない場合チェックボックス非表示
                            resultVisible = False
                        End Select

                    Case PipeSizeDownTypes.PipingSizeDown
                        '配管径ダウン
                        Select Case existType
                        ' Pipe size down needs at least one usable sub-category, so only none
                        ' gives False.
                        Case ExistPipeSizeDownTypes.Both _
                            , ExistPipeSizeDownTypes.StandardOnly _
                            , ExistPipeSizeDownTypes.RefrigerantSavingOnly

                            resultVisible = True

                        Case Else
                            resultVisible = False
                        End Select

                    End Select


                ' For SHRM_e the Dx kit type is ignored. Refrigerant saving depends on region
                ' alone: True for Europe with one of the four listed second regions, or for any
                ' Africa region. Pipe size down is always False.
                Case SystemTypeKeys.SHRM_e
                    'DXKit状態に依存しない

                    Select Case pipeSizeDownType
                    Case PipeSizeDownTypes.RefrigerantSaving
                        '地域で判定する

                        Select Case PrjInf.Region1st
                        Case GlobalModule.FirstRegionKeys.Europe
                            Select Case PrjInf.Region2nd
                            Case SecondRegionKeys.ItalyAndGreece, SecondRegionKeys.Switzerland,
                                SecondRegionKeys.Turkey, SecondRegionKeys.RestOfEurope
                                resultVisible = True
                            ' Other European second regions leave resultVisible at its initial
                            ' False.
                            Case Else
                            End Select
                        Case GlobalModule.FirstRegionKeys.Africa
                            resultVisible = True
                        Case Else
                            resultVisible = False

                        End Select


                    Case PipeSizeDownTypes.PipingSizeDown
                        '配管径ダウンは使用不可
                        resultVisible = False

                    End Select

                End Select

                Return resultVisible

            End If

        End If

    End Function
    ''' <summary>
    ''' Design mode hides the checkbox whatever value says. The resulting visibility is cached in
    ''' _refrigerantSavingCheckBoxVisible, which CanPipeSizeDown reads later.
    ''' </summary>
    Private Sub SetRefrigerantSavingVisible(value As Boolean)
        If _mode = PropertyMode.Design Then
            ' 設計中はタイプ変更不可なので削減チェックボックスは表示しない
            _RefrigerantSavingCheckBox.Visible = False
        Else
            _RefrigerantSavingCheckBox.Visible = value
        End If
        _refrigerantSavingCheckBoxVisible = _RefrigerantSavingCheckBox.Visible

        ' The label text is replaced only in a refrigerant-saving region when the current category
        ' is in _refrigerantSavingDiv; otherwise the previous text stays.
        If GlobalModule.IsRefrigerantSavingRegion() Then
            Dim dvSys As FixedSystemDivision = GetSystemDivision()
            If dvSys IsNot Nothing AndAlso _refrigerantSavingDiv.Contains(dvSys.SystemCategoryKey) Then
                'チェックボックス文言入力
                Me._RefrigerantSavingCheckBox.Text = GetSysSubCateName(GlobalModule.SystemSubCategoryKeys.RefrigerantSave, dvSys.SystemCategoryKey)
            End If
        End If

    End Sub
#Region "追加 ExistPipeSizeDownTypes GetExistPipeSizeDownType"

    ''' <summary>
    ''' Reports which of the Standard and RefrigerantSave sub-categories in the given division's
    ''' system category have a usable VRF indoor unit list for the region, frequency and Dx kit
    ''' type. Returns none when the division is Nothing or its own sub-category is neither of those
    ''' two.
    ''' </summary>
    Public Function GetExistPipeSizeDownType(ByVal secRegionKey As SecondRegionKeys,
                                      ByVal frequencyKey As Integer,
                                      ByVal sysdiv As FixedSystemDivision,
                                      ByVal dxKitIFType As DxIFType) As ExistPipeSizeDownTypes

        Dim nowselect As ExistPipeSizeDownTypes = ExistPipeSizeDownTypes.none

        If sysdiv Is Nothing Then
            Return nowselect
        End If

        '配管径ダウンの存在チェック
        '選択が不可能なのでその場合は非表示か未選択にする

        '指定された地域、周波数、システムで利用されている配管径ダウンの種類を戻す

        'System
        '-Outdoor-配管径ダウン
        '           -Indoor

        'システム（冷媒削減、通常）
        Select Case sysdiv.SystemSubCategoryKey

        Case SystemSubCategoryKeys.Standard, SystemSubCategoryKeys.RefrigerantSave

        Case Else
            Return nowselect

        End Select

        ' Every division sharing the system category is examined, not only the one passed in.
        Dim sysdivList As IEnumerable(Of FixedSystemDivision) =
                    From sysd In FixedDatas.SystemDivisions Where sysd.SystemCategoryKey = sysdiv.SystemCategoryKey

        If sysdivList Is Nothing Then Return nowselect
        If sysdivList.Count = 0 Then Return nowselect

        ' Only indoor divisions whose key is below 1000 and whose HideFlag is False are tried.
        Dim Indoors As IEnumerable(Of FixedIndoorUnitDivision) =
                    From iduDiv In FixedDatas.IndoorUnitDivisions Where iduDiv.Key < 1000 AndAlso iduDiv.HideFlag = False

        'システム選択
        Dim hasStandard As Boolean = False
        Dim hasRefrigerantSaving As Boolean = False

        For Each syd As FixedSystemDivision In sysdivList
            '室外ユニット
            Dim isUse As Boolean = False

            '設定されているシステムの種類
            Select Case syd.SystemSubCategoryKey
            ' A division is skipped when its sub-category has already been proven usable by an
            ' earlier division.
            Case SystemSubCategoryKeys.Standard
                If hasStandard Then Continue For
            Case SystemSubCategoryKeys.RefrigerantSave
                If hasRefrigerantSaving Then Continue For
            Case Else
                '判定不要
            End Select

            ' Outdoor units are matched by sub-category rather than by division key. If ouList is
            ' empty, isUse stays False for this division.
            Dim ouList As IEnumerable(Of FixedOutdoorUnit) =
                From ou In FixedDatas.OutdoorUnits
                Where ou.Division.SystemSubCategoryKey = syd.SystemSubCategoryKey

            For Each ou In ouList
                '室内ユニット
                For Each idu In Indoors

                    Dim iduList As IOrderedEnumerable(Of FixedIndoorUnit) =
                    FixedDatas.GetUsebleVRFIndoorUnits(idu.Key, secRegionKey,
                                                   frequencyKey, syd.Key, dxKitIFType,
                                                   AgeNumber.Mixed0and1, False)

                    ' One non-empty indoor unit list is enough. Exit For leaves the indoor loop,
                    ' and the isUse check after it leaves the outdoor loop as well.
                    If iduList Is Nothing = False AndAlso iduList.Count <> 0 Then

                        '一種類でも組み合わせ可能ならOK

                        isUse = True
                        Exit For
                    End If

                Next

                If isUse Then Exit For

            Next

            If isUse Then

                Select Case syd.SystemSubCategoryKey
                Case SystemSubCategoryKeys.Standard
                    hasStandard = True
                Case SystemSubCategoryKeys.RefrigerantSave
                    hasRefrigerantSaving = True
                Case Else
                    '判定不要
                End Select
            End If

            ' Once both flags are set the result cannot change, so the scan stops.
            If hasStandard And hasRefrigerantSaving Then Exit For

        Next

        '状態判定
        Select Case True

        ' Maps the two flags to the enum. For example, Standard usable with RefrigerantSave not
        ' usable gives StandardOnly, and neither usable gives none.
        Case (Not hasStandard) AndAlso (Not hasRefrigerantSaving)
            nowselect = ExistPipeSizeDownTypes.none

        Case hasStandard AndAlso hasRefrigerantSaving
            nowselect = ExistPipeSizeDownTypes.Both

        Case hasStandard AndAlso (Not hasRefrigerantSaving)
            nowselect = ExistPipeSizeDownTypes.StandardOnly

        Case (Not hasStandard) AndAlso hasRefrigerantSaving
            nowselect = ExistPipeSizeDownTypes.RefrigerantSavingOnly
        Case Else
            nowselect = ExistPipeSizeDownTypes.none
        End Select

        Return nowselect

    End Function
#End Region

    ''' <summary>
    ''' Sets the pipe size down checkbox's visibility and checked state, stores the visibility in
    ''' _pipeSizeDownVisible and returns it. It takes one of three paths: U-type models, R32 Japan
    ''' models, then the regional refrigerant-saving rule.
    ''' </summary>
    Private Function PipeSizeDownVisibleControl() As Boolean
        ' This VRF-only starting value survives the first two paths unless design mode, or renewal
        ' in the U-type path, turns it off.
        If GetSelectProdct() = ProductEnum.VRF Then
            _pipeSizeDownVisible = True
        Else
            _pipeSizeDownVisible = False
        End If
        Dim nowSysDiv As FixedSystemDivision = GetSystemDivision()
        If PipeSizeDownVisible_Utype() Then

            If Me._mode = PropertyMode.Design Then
                _pipeSizeDownVisible = False
            End If

            If _renewalModeCheckBox.Checked Then
                _pipeSizeDownVisible = False
            End If

            ' In the U-type path the box is checked whenever it is shown, except for SMMS_u_R410A
            ' and SMMS_u, which are always left unchecked.
            Me._pipeSizeDownCheckBox.Checked = _pipeSizeDownVisible

            If nowSysDiv IsNot Nothing Then
                Select Case nowSysDiv.SystemCategoryKey
                Case SystemTypeKeys.SMMS_u_R410A, SystemTypeKeys.SMMS_u
                    Me._pipeSizeDownCheckBox.Checked = False
                Case Else
                End Select
            End If

            Me._pipeSizeDownCheckBox.Visible = _pipeSizeDownVisible
            Return _pipeSizeDownVisible

        ElseIf GlobalModule.AllowPipeSizeDown_R32JP(GetSystemDivision()) Then

            If Me._mode = PropertyMode.Design Then
                _pipeSizeDownVisible = False
            End If

            ' For R32 Japan the same visibility rule applies, but the box is always left
            ' unchecked.
            Me._pipeSizeDownCheckBox.Checked = False
            Me._pipeSizeDownCheckBox.Visible = _pipeSizeDownVisible
            Return _pipeSizeDownVisible

        Else

            '地域が冷媒削減の時は表示する
            If (Me._mode = PropertyMode.Design) _
                OrElse (Not GlobalModule.IsRefrigerantSavingRegion() AndAlso nowSysDiv IsNot Nothing AndAlso nowSysDiv.IsSHRM_u = False) Then
                '地域が冷媒削減の地域以外
                'システムが調整対象のシステムでない場合、その他は表示しない

                Me._pipeSizeDownCheckBox.Hide()

            Else

                ' Reached outside design mode when the region supports refrigerant saving, the
                ' division is Nothing, or the division is SHRM_u; CanPipeSizeDown makes the final
                ' decision.
                If CanPipeSizeDown() Then

                    ' The box is unchecked only when it changes from hidden to shown, so a user's
                    ' choice survives repeated calls while the box stays visible.
                    Dim beforeVisible As Boolean = Me._pipeSizeDownCheckBox.Visible
                    Me._pipeSizeDownCheckBox.Show()
                    If beforeVisible <> Me._pipeSizeDownCheckBox.Visible Then
                        Me._pipeSizeDownCheckBox.Checked = False
                    End If

                Else
                    Me._pipeSizeDownCheckBox.Hide()
                End If

            End If


            ' In this path the flag follows the checkbox rather than the VRF starting value.
            Me._pipeSizeDownVisible = Me._pipeSizeDownCheckBox.Visible
            Return _pipeSizeDownVisible
        End If

    End Function
    ''' <summary>
    ''' 配管径ダウンチェックボックス表示判定
    ''' </summary>
    ''' <returns>True:表示</returns>
    Private Function CanPipeSizeDown() As Boolean
        ' SHRM_u always returns True. Otherwise True needs a refrigerant-saving region,
        ' IsUsablePipeSizeDown allowing pipe size down, and refrigerant saving not both shown and
        ' checked. Outside those regions the result stays False.
        Dim resultVisivle As Boolean = False

        Dim nowSysDiv As FixedSystemDivision = GetSystemDivision()

        If nowSysDiv IsNot Nothing AndAlso nowSysDiv.IsSHRM_u Then
            Return True
            'SHRM_uの時の調整（冷媒削減チェック関係なし）
        End If

        '配管径ダウン対応地域かチェック
        '対応地域ならチェック処理継続
        If GlobalModule.IsRefrigerantSavingRegion Then
            If IsUsablePipeSizeDown(PipeSizeDownTypes.PipingSizeDown) = False Then

                resultVisivle = False
            Else

                'システムに関して
                If _refrigerantSavingCheckBoxVisible AndAlso Me._RefrigerantSavingCheckBox.Checked Then

                    '冷媒削減選択時は配管径ダウン使用できない

                    resultVisivle = False
                Else
                    resultVisivle = True

                End If

            End If

        End If

        Return resultVisivle

    End Function

    ''' <summary>
    ''' Uタイプ配管径ダウン可能判定
    ''' </summary>
    ''' <returns>可能ならTrue</returns>
    Private Function PipeSizeDownVisible_Utype() As Boolean
        '型式ごとに機能を制限

        Dim nowSysDiv As FixedSystemDivision = GetSystemDivision()
        ' The per-model restriction is delegated to GlobalModule.AllowPipeSizeDown_Utype with the
        ' current division, which can be Nothing.
        Return GlobalModule.AllowPipeSizeDown_Utype(nowSysDiv)

    End Function

    ''' <summary>
    ''' Renewal is offered only outside design mode, for VRF, and only with a division that has
    ''' isSMSu_Renewal off, is not a mini split category, and has PipingTableKey_Renewal above zero.
    ''' </summary>
    Private Function CanRenewalMode() As Boolean

        Dim resultVisivle As Boolean = False

        If Me._mode = PropertyMode.Design Then Return False

        If GetSelectProdct() <> ProductEnum.VRF Then Return False

        Dim sysDiv As FixedSystemDivision = GetSystemDivision()

        If sysDiv Is Nothing Then Return False

        If CType(sysDiv.isSMSu_Renewal, Boolean) Then
            '2023年度から型式統合による不使用プロパティがある場合不表示とする
            Return False
        End If


        '対応システムと配管表をチェック
        Select Case sysDiv.SystemCategoryKey
        Case SystemTypeKeys.MiniSplit_u, SystemTypeKeys.MiniMultiSplit_u
            Return False

        Case Else
            If sysDiv.PipingTableKey_Renewal > 0 Then
                '対応システムと配管表が設定されている
                resultVisivle = True
            End If
        End Select

        Return resultVisivle
    End Function

    ''' <summary>
    ''' 日本のみ更新モードが使用可能か判定する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>SystemCategoryKey 3000-3001のPipingTableKey_Renewalのデータが必要</remarks>
    Private Function MiniRenewal_JP() As Boolean
        ' Japan-only counterpart of CanRenewalMode. It returns True only for MiniSplit_u or
        ' MiniMultiSplit_u in a Japanese build region outside design mode with a nonzero renewal
        ' piping table key, which are the very categories CanRenewalMode rejects.
        Dim retBool As Boolean = False
        If Me._mode = PropertyMode.Design Then Return False
        ' 以下が日本の判定ポイント
        If GetBuildRegionKey() <> FirstRegionKeys.Japanese Then Return False

        Dim NowSystemDiv As FixedSystemDivision = GetSystemDivision()
        If NowSystemDiv Is Nothing Then Return False

        Select Case NowSystemDiv.SystemCategoryKey

        Case SystemTypeKeys.MiniSplit_u, SystemTypeKeys.MiniMultiSplit_u

            If NowSystemDiv.PipingTableKey_Renewal <> 0 Then
                'renewalについている配管表の番号確認
                '0以外なら実行可
                retBool = True
            End If

        End Select
        Return retBool

    End Function

    ''' <summary>
    ''' ↑に関しての画面表示設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MiniRenewal_JPChecks()
        ' Boxes 2 and 3 are unchecked before being hidden so that no stale choice stays active.
        ' Box 4 is not touched here.
        Dim rete As Boolean = MiniRenewal_JP()

        If rete = True Then
            Me._renewalModeCheckBox_3.Show()
            Me._renewalModeCheckBox_2.Show()
        Else
            Me._renewalModeCheckBox_2.Checked = False
            Me._renewalModeCheckBox_3.Checked = False
            Me._renewalModeCheckBox_2.Hide()
            Me._renewalModeCheckBox_3.Hide()
        End If

    End Sub

    ''' <summary>
    ''' 変更用　チェック時の調整
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MiniRenewal_Check(sender As Object, e As System.EventArgs) Handles _renewalModeCheckBox_2.CheckedChanged,
                                                                                   _renewalModeCheckBox_4.CheckedChanged,
                                                                                   _renewalModeCheckBox_3.CheckedChanged
        ' Keeps boxes 2 and 3 mutually exclusive, and checking box 4 clears both; unchecking a box
        ' changes nothing else. Each Checked = False assignment re-enters this handler for that
        ' box, but the nested call finds it unchecked and does nothing.
        Select Case True
        Case sender Is _renewalModeCheckBox_2
            If _renewalModeCheckBox_2.Checked = True Then
                _renewalModeCheckBox_3.Checked = False
            End If
        Case sender Is _renewalModeCheckBox_3
            If _renewalModeCheckBox_3.Checked = True Then
                _renewalModeCheckBox_2.Checked = False
            End If
        Case sender Is _renewalModeCheckBox_4
            If _renewalModeCheckBox_4.Checked = True Then
                ' 2023更新 下側２つのチェックをはずす
                _renewalModeCheckBox_2.Checked = False
                _renewalModeCheckBox_3.Checked = False
            End If
        End Select
    End Sub

    ''' <summary>
    ''' Given the name of the box that just changed, unchecks the other member of the cool-only /
    ''' cold-region-spec pair when the changed box is checked. A name that matches neither, or a
    ''' control that is not a CheckBox, leads to no change.
    ''' </summary>
    Private Sub ManageCoolCold(ByVal chkBoxName As String)
        Dim noUseCheckBox As CheckBox = Nothing

        ' Find searches nested containers, and the first match is used.
        Dim fCtrl As Control = Me.Controls.Find(chkBoxName, True).FirstOrDefault

        If fCtrl IsNot Nothing Then
            If TypeOf fCtrl Is CheckBox Then
                noUseCheckBox = DirectCast(fCtrl, CheckBox)

                ' DirectCast passes Nothing through when no control has the name, which is why
                ' both boxes are tested for Nothing before use.
                Dim coolOnly As CheckBox = DirectCast(Me.Controls.Find("_coolOnlyCheckBox", True).FirstOrDefault, CheckBox)
                Dim coolCold As CheckBox = DirectCast(Me.Controls.Find("_coldRegionSpecCheckBox", True).FirstOrDefault, CheckBox)
                Select Case True
                Case noUseCheckBox.Equals(coolOnly)
                    If noUseCheckBox.Checked = True Then
                        If coolCold IsNot Nothing Then
                            coolCold.Checked = False
                        End If
                    End If
                Case noUseCheckBox.Equals(coolCold)
                    If noUseCheckBox.Checked = True Then
                        If coolOnly IsNot Nothing Then
                            coolOnly.Checked = False
                        End If
                    End If
                End Select
            End If
        End If
    End Sub

    Private Function GetColdRegionSpecCheckBox() As CheckBox
        Dim retBox As CheckBox = Nothing
        ' Returns Nothing when the control is absent or is not a CheckBox.
        Dim fCtrl As Control = Me.Controls.Find("_coldRegionSpecCheckBox", True).FirstOrDefault
        If fCtrl IsNot Nothing Then
            If TypeOf fCtrl Is CheckBox Then
                retBox = DirectCast(fCtrl, CheckBox)
            End If
        End If

        Return retBox
    End Function

    Private Function GetCoolColdUnitType() As UnitTypeKeys
        Dim retVal As UnitTypeKeys = UnitTypeKeys.None
        Dim coldRegionCheckbox As CheckBox = GetColdRegionSpecCheckBox()
        Dim coldRegionVisible As Boolean = coldRegionCheckbox IsNot Nothing AndAlso coldRegionCheckbox.Visible

        ' Cool-only takes priority when both boxes are checked. The cold-region box counts only
        ' while visible, and if neither case applies the result is None.
        Select Case True
        Case _coolOnlyVisible = True AndAlso _coolOnlyCheckBox.Checked

            retVal = UnitTypeKeys.CoolOnly

        Case coldRegionCheckbox IsNot Nothing AndAlso coldRegionVisible = True AndAlso coldRegionCheckbox.Checked

            retVal = UnitTypeKeys.ColdRegionSpec

        End Select

        Return retVal

    End Function


    'Dx kit圧縮機 追加
    Private Sub HighAmbientInitialize()
        ' Clearing first stops repeated calls from duplicating the two items. The items are enum
        ' values, and HiambientComboFormat turns them into display text.
        _cmbDxKitDDC.Items.Clear()
        _cmbDxKitDDC.Items.Add(DxkitDDCMode.Standard)
        _cmbDxKitDDC.Items.Add(DxkitDDCMode.HighAmbient)
    End Sub

    Private Sub HiambientComboFormat(sender As Object, e As ListControlConvertEventArgs) Handles _cmbDxKitDDC.Format
        Dim intNum As Integer = 0
        ' The list item is converted to text and parsed as an Integer. Items that fail to parse,
        ' or that match neither mode, keep their default display text; the labels come from
        ' getString by key.
        If Integer.TryParse(e.ListItem, intNum) = True Then

            Select Case intNum

            Case DxkitDDCMode.HighAmbient
                e.Value = getString("D0081F0057") 'DxKit圧縮機接続型高外気温
            Case DxkitDDCMode.Standard
                e.Value = getString("D0081F0058") 'DxKit圧縮機（標準）
            Case Else
                Exit Sub
            End Select
        End If
    End Sub

    Private Sub HighAmbientVisibleControl()

        ' Design mode clears every high-ambient field and hides the panel, then returns before the
        ' selection logic.
        If Me._mode = PropertyMode.Design Then
            '設計中は非表示

            _dxKitDDCMode = DxkitDDCMode.None
            Me._pnlDxKitDDC.Visible = False

            _hAmbient = False
            _hAmbientDivision = Nothing

            _isHighAmbientVisible = False
            Exit Sub
        End If

        If CanSelectHighAmbient() Then
            Me._pnlDxKitDDC.Visible = True
        Else
            Me._pnlDxKitDDC.Visible = False

            _hAmbient = False
            _hAmbientDivision = Nothing

            _isHighAmbientVisible = False
        End If
        ' Copying the panel's visibility after either branch keeps _isHighAmbientVisible in step
        ' with what is shown.
        _isHighAmbientVisible = Me._pnlDxKitDDC.Visible

        '表示されていて、選択がない場合標準を選択する
        If _isHighAmbientVisible Then
            ' With nothing selected, Standard is chosen while _dataLoading is raised so the
            ' SelectedIndexChanged handler exits early, and the flags are then cleared here
            ' instead. Items are added first when the combo is empty, because SelectedItem needs a
            ' matching item.
            If Me._cmbDxKitDDC.SelectedItem Is Nothing Then

                If Me._cmbDxKitDDC.Items.Count = 0 Then HighAmbientInitialize()

                _dataLoading = True
                _dxKitDDCMode = DxkitDDCMode.Standard
                Me._cmbDxKitDDC.SelectedItem = _dxKitDDCMode

                _hAmbient = False
                _hAmbientDivision = Nothing

                _dataLoading = False

            End If

        End If


    End Sub

    'Dx kit圧縮機 追加 2014.9.22
    Private Function CanSelectHighAmbient() As Boolean
        ' True when at least one outdoor unit matches. GetHighAmbientFixedOUList returns Nothing
        ' rather than an empty sequence, so the Nothing test covers the empty case.
        Dim fixedOutdoorList As IEnumerable(Of FixedOutdoorUnit) = GetHighAmbientFixedOUList()
        If fixedOutdoorList IsNot Nothing Then
            Return If(fixedOutdoorList.Count > 0, True, False)
        End If
        Return False
    End Function

    ''' <summary>
    ''' 表示中の室外機区分・地域・周波数・室外機タイプに合う室外機か
    ''' </summary>
    Private Function IsValidOutdoorDivision(outdoor As FixedOutdoorUnit, sysDiv As FixedSystemDivision, region1st As FirstRegionKeys,
                                            region2nd As SecondRegionKeys, frequency As Integer, unitTypes As List(Of UnitTypeKeys)) As Boolean
        ' A unit matches when it is not hidden, belongs to the given division, lists the second
        ' region and the frequency, and its type is in unitTypes.
        Return Not outdoor.HideFlag AndAlso outdoor.DivisionKey = sysDiv.Key AndAlso
            outdoor.RegionKeys.Contains(region2nd) AndAlso outdoor.Cycle.Contains(frequency) AndAlso
            unitTypes.Contains(CType(outdoor.TypeEnum, UnitTypeKeys))
    End Function

    '2014.9.22 追加
    Private Function GetHighAmbientFixedOUList() As IEnumerable(Of FixedOutdoorUnit)

        Dim listHighAmbientOutdoorUnit As New List(Of FixedOutdoorUnit)
        Dim pRegInfo As PrjRegInformation = GetPrjRegionInformation()
        Dim nowSysDiv As FixedSystemDivision = GetSystemDivision()
        If nowSysDiv Is Nothing Then Return Nothing

        Dim oUnitTypeList As New List(Of UnitTypeKeys)

        ' With cool-only shown and checked, both cool-only types (plain and high efficiency) are
        ' searched; otherwise only units of type None are searched.
        If _coolOnlyVisible = True AndAlso _coolOnlyCheckBox.Checked Then
            oUnitTypeList.AddRange({UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency})
        Else
            oUnitTypeList.Add(UnitTypeKeys.None)
        End If


        ' The query is deferred, so Count runs it here and any later enumeration by the caller
        ' runs it again.
        Dim DataQuery4 As IEnumerable(Of FixedOutdoorUnit) =
            From outdoor As FixedOutdoorUnit In FixedDatas.OutdoorUnits
            Where IsValidOutdoorDivision(outdoor, nowSysDiv, pRegInfo.Region1st, pRegInfo.Region2nd,
                                         pRegInfo.Frequency, oUnitTypeList)
        If DataQuery4 IsNot Nothing Then
            ' An empty result becomes Nothing, which CanSelectHighAmbient treats as no units.
            If DataQuery4.Count = 0 Then Return Nothing
            Return DataQuery4
        End If
        Return Nothing

    End Function

    '2014.9.22追加
    '高外気温が選択されているか判定
    Private Function IsHighAmbient() As Boolean
        'Dx kit圧縮機 追加
        '二種動作モードによる処理に切替
        Dim retBool As Boolean = False

        ' Requires the panel to be visible. CInt of an empty selection gives 0, so having nothing
        ' selected reads as False.
        If Me._isHighAmbientVisible AndAlso CInt(Me._cmbDxKitDDC.SelectedItem) = 2 Then
            '高外気温
            retBool = True
        End If
        Return retBool

    End Function

    '_sys_LcCombiRadioDiffer
    Private Function IsDifferCombi() As Boolean
        '<2016.09.15>混合可能／不可の選択関連
        Dim retBool As Boolean = False

        ' Only a custom selection can give True. Outside it, or with neither radio checked, the
        ' result is False.
        If IsSelectCustom() Then
            If _sys_LcCombiRadioNormal.Checked Then
                retBool = False
            ElseIf _sys_LcCombiRadioDiffer.Checked Then
                retBool = True
            End If
        End If
        Return retBool


    End Function

    Private Function IsUseWireless() As Boolean

        Dim retBool As Boolean = False

        ' Same pattern as IsDifferCombi: wireless is reported only for a custom selection with the
        ' wireless radio checked.
        If IsSelectCustom() Then
            If _lcRemoteWiredRadio.Checked Then
                retBool = False
            ElseIf _lcRemoteWirelessRadio.Checked Then
                retBool = True
            End If
        End If
        Return retBool


    End Function

    Private Sub _productComboBox_Fotmat(sender As Object, e As ListControlConvertEventArgs) Handles _productComboBox.Format

        ' Shows the short model name from Region_ModelEnums. Products missing from the dictionary,
        ' and non-ProductEnum items, keep the default text.
        If TypeOf e.ListItem Is ProductEnum Then

            Dim nowEnum As ProductEnum = CType(e.ListItem, ProductEnum)

            If FixedDatas.Region_ModelEnums.ContainsKey(nowEnum) Then
                e.Value = FixedDatas.Region_ModelEnums(nowEnum).SystemModelShort
            End If

        End If
    End Sub

    Private Function GetSelectProdct() As ProductEnum
        ' With nothing selected, falls back to the active system's product, or to None when there
        ' is no active system.
        If _productComboBox.SelectedItem Is Nothing Then
            '選択されていないので初期値はアクティブシステムの製品情報
            If _activeSystem Is Nothing Then
                Return ProductEnum.None
            Else
                Return _activeSystem.Product
            End If
        Else
            Return CType(_productComboBox.SelectedItem, ProductEnum)
        End If

    End Function

    ''' <summary>
    ''' 現在選択している電源方式を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' 2016.04.08    :LC(システム)のデフォルト相間の復旧に対応
    ''' </remarks>
    Private Function GetSelectPhase() As PhaseKeys
        ' Defaults to single phase. When the phase group is visible the radios decide; otherwise
        ' LC, RAC and IMS systems use PhazeType, and other systems use the first outdoor unit's
        ' master phase when any outdoor unit exists.
        Dim retPhase As PhaseKeys = PhaseKeys.SinglePhase

        '<2016.04.08>電源方式が表示されていない場合、システムの情報を使用する
        If _phaseGroup.Visible Then
            If _singlePhaseRadio.Checked Then
                retPhase = PhaseKeys.SinglePhase
            ElseIf _threePhaseRadio.Checked Then
                retPhase = PhaseKeys.TriplePhase
            End If
        Else
            'アクティブシステムがある場合、その情報にする
            If _activeSystem IsNot Nothing Then
                If _activeSystem.IsLC OrElse _activeSystem.IsRAC OrElse _activeSystem.IsIMS Then
                    retPhase = _activeSystem.PhazeType
                Else
                    ' A nonzero Count converts to True, so a system without outdoor units keeps
                    ' the single-phase default.
                    If _activeSystem.OutdoorUnits.Count Then
                        '室外ユニットがある場合、先頭のMasterUnitの電源方式にする
                        retPhase = CType(_activeSystem.OutdoorUnits.First.Master.Phase, PhaseKeys)
                    End If
                End If
            End If
        End If


        Return retPhase

    End Function
    ''' <summary>
    ''' 現在選択しているＬＣのタイプを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelectLCType() As LCType
        Dim oUnit As LCType

        Select Case GetSelectProdct()
        Case GlobalModule.ProductEnum.LC

            ' List order (single, twin, triple, double twin) decides which visible radio is picked
            ' when none is checked.
            Dim btnList As List(Of RadioButton) =
                            New List(Of RadioButton) From {_lcSingleRadio, _lcTwinRadio, _lcTripleRadio, _lcWTwinRadio}

            Dim nowBtn As RadioButton =
                            btnList.Where(Function(radioBtn As RadioButton) radioBtn.Checked).FirstOrDefault

            Dim NewChk As RadioButton = Nothing
            If nowBtn IsNot Nothing Then
                NewChk = nowBtn
            Else
                Dim btnList3 As IEnumerable(Of RadioButton) =
                        btnList.Where(Function(radioBtn As RadioButton) radioBtn.Visible)
                If btnList3.Any Then
                    NewChk = btnList3.FirstOrDefault
                    ' Setting Checked here changes the form as a side effect and raises that
                    ' radio's CheckedChanged event.
                    NewChk.Checked = True
                End If
            End If

            ' If no radio is checked or visible, the result is none. SingleSplit products always
            ' map to SplitSingle without looking at the radios.
            Select Case True
            Case NewChk Is _lcSingleRadio
                oUnit = LCType.SplitSingle
            Case NewChk Is _lcTwinRadio
                oUnit = LCType.SplitTwin
            Case NewChk Is _lcTripleRadio
                oUnit = LCType.SplitTriple
            Case NewChk Is _lcWTwinRadio
                oUnit = LCType.SplitDoubleTwin
            Case Else
                oUnit = LCType.none
            End Select

        Case GlobalModule.ProductEnum.SingleSplit
            oUnit = LCType.SplitSingle
        Case Else
            oUnit = LCType.none
        End Select

        Return oUnit

    End Function

End Class
