' Validates and commits the property dialog's input when OK is pressed, and guards tab switches
' and form closing. okButton_Click runs a fixed order: name and system-division checks, a
' mode-specific comparison of the chosen product and options against the active system with an
' OK/Cancel warning when existing units would be discarded, floor or room validation for the
' visible tab, SaveData, clearing of the IMS arrangement, and finally the IMS_Selection dialog.
' Validation failures set Result to Abort, which FormClosing turns into a cancelled close, while a
' declined warning sets DialogResult to Cancel directly. The tab handlers validate and save floors
' or rooms when a tab is left and reload them when it is entered, and the note text box is kept to
' at most ten width-trimmed lines.
Imports System.Runtime.InteropServices
Imports MultiLanguageUtility
Imports VALVIRIO.Addin.Belnedex
Imports VALVIRIO.Addin.Belnedex.Catalogs
Imports VALVIRIO.TempFilter.COMMON
Imports VALVIRIO.TempFilter.COMMON.Constant
Imports VALVIRIO.TempFilter.COMMON.Constant.RefrigerantTypeDescription.Key
Imports VALVIRIO.TempFilter.COMMON.Constant.SystemTypeDescription.Key

Partial Public Class FileProperty
    Inherits DialogBaseBase

#Region "constants"

    'row on the rate of temprature
    Private Const DefaultROTCool As Decimal = 0.12D
    Private Const DefaultROTSens As Decimal = 0.09D
    Private Const DefaultROTHeat As Decimal = 0.11D

#End Region

#Region "structures"
    ''' <summary>
    ''' Value-type holder for a decimal range, an attached object and a pass/fail flag; being a
    ''' Structure, each assignment copies it. With no arguments the constructor yields Min = Max = 0
    ''' and VariantObject Nothing, and Result starts False in every case.
    ''' </summary>
    Private Structure NumericRange
        Dim Min As Decimal
        Dim Max As Decimal
        Dim VariantObject As Object
        Dim Result As Boolean
        Public Sub New(Optional ByVal min As Decimal = 0, Optional ByVal max As Decimal = 0, Optional ByVal variantObject As Object = Nothing)
            Me.Min = min
            Me.Max = max
            Me.VariantObject = variantObject
            Me.Result = False
        End Sub
    End Structure
#End Region

#Region "event handlers"

    ''' <summary>
    ''' Ends in one of three ways: Result = Abort keeps the dialog open, a declined warning closes
    ''' it with Cancel, and success closes it with OK. The order matters because SaveData runs only
    ''' after every check and confirmation has passed, and the IMS clearing and IMS_Selection run
    ''' only after saving.
    ''' </summary>
    Private Sub okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click

        ' Abort is used rather than Cancel. If the form then starts to close, FormClosing sees
        ' Abort, cancels the close and resets Result, so the user stays in the dialog to correct
        ' the name.
        If Not checkName() Then
            Result = DialogResult.Abort
            Exit Sub
        End If

        ' An empty system name is rejected only in System, Quotation and DragDrop modes; Project
        ' mode and any other mode accept it.
        If String.IsNullOrEmpty(_systemNameTextBox.Text) Then
            Select Case _mode
                Case PropertyMode.System, PropertyMode.Quotation, PropertyMode.DragDrop
                    MessageBox.Show(ResourceUtility.GetInstance.GetString("D0061M0011"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Result = DialogResult.Abort
                    If Me._systemNameTextBox.Visible AndAlso Me._systemNameTextBox.CanFocus Then
                        Me._systemNameTextBox.Focus()
                    End If
                    Exit Sub
                Case Else
            End Select
        End If

        ' LC / RACの選択クリエイト用ダイアログの表示
        Dim selectProduct As GlobalModule.ProductEnum = GetSelectProdct()

        ' MultiSplit skips the division check here because at the end it either opens
        ' IMS_Selection or carries over the active system's SystemDivision.
        If selectProduct <> GlobalModule.ProductEnum.MultiSplit Then
            Select Case _mode
                Case PropertyMode.Quotation
                    ' 221219 New_Japanese(CurrentDocument.Properties.FirstRegion = GlobalModule.FirstRegionKeys.Japanese)の判定方法は移行
                    Dim SystemDivisionRefEn As Boolean = True
                    ' In Quotation mode a division is required except when the first region is not
                    ' Japanese and SingleSplit is chosen. Japanese with SingleSplit still requires
                    ' one, non-Japanese with SingleSplit skips it, and non-Japanese with LC
                    ' requires it.
                    If CurrentDocument.Properties.FirstRegion <> GlobalModule.FirstRegionKeys.Japanese AndAlso selectProduct = GlobalModule.ProductEnum.SingleSplit Then
                        SystemDivisionRefEn = False
                    End If
                    If SystemDivisionRefEn Then
                        If (GetSystemDivision() Is Nothing) Then
                            Result = DialogResult.Abort
                            Exit Sub
                        End If
                    End If
                Case PropertyMode.System, PropertyMode.DragDrop
                    If (GetSystemDivision() Is Nothing) Then
                        Result = DialogResult.Abort
                        Exit Sub
                    End If
                Case Else
            End Select
        End If

        'プロジェクトの場合は General2次試行カテゴリ
        '必要なら 通常多カテゴリをココに
        Select Case _mode
            Case PropertyMode.Project
                ' In Project mode a changed second region takes priority and its warning is the
                ' only one shown; the 50/60 Hz comparison runs only when the region is unchanged.
                ' Declining either warning closes the dialog with Cancel without saving.
                If _regionComboBox.SelectedItem IsNot Nothing Then
                    '2次カテゴリの変更確認
                    If CurrentDocument.Properties.SecondRegion <> GetSelectRegion() Then
                        Dim message As String = getString("D0001M0143")
                        If MessageBox.Show(Me, message, Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
                            Me.DialogResult = DialogResult.Cancel
                            Exit Sub
                        End If
                    Else
                        ' check becomes True only when the stored cycle and the checked radio
                        ' button disagree, for example a stored Hz50 with the 60 Hz button
                        ' checked. Any other stored cycle never warns.
                        Dim check As Boolean = False
                        '周波数の変更確認
                        If CurrentDocument.Properties.Cycle = CycleKeys.Hz50 Then
                            If Me._60HzRadioBtn.Checked Then
                                check = True
                            End If
                        ElseIf CurrentDocument.Properties.Cycle = CycleKeys.Hz60 Then
                            If Me._50HzRadioBtn.Checked Then
                                check = True
                            End If
                        End If

                        If check Then
                            Dim message As String = getString("D0001M0144")
                            If MessageBox.Show(Me, message, Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
                                Me.DialogResult = DialogResult.Cancel
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                ' Runs for every Project confirmation that was not cancelled, including when no
                ' region item is selected.
                checkTopViewSettings()
            Case PropertyMode.System, PropertyMode.Quotation

                ' Select Case True takes the first matching branch, so branch order decides the
                ' handling. For an active system that is IsIMS but not IsLC or IsRAC, choosing LC
                ' enters the LC branch, choosing SingleSplit enters the RAC branch, and only other
                ' products reach the IMS branch.
                Select Case True

                    ' cLC marks a switch to a different product and selects the "product" wording,
                    ' while askMsg means a confirmation is needed. Staying on the same product
                    ' (PACKAGE for a JP custom PAC, LC otherwise) leaves detail changes to
                    ' LC_ChangedCheck.
                    Case _activeSystem.IsLC OrElse selectProduct = GlobalModule.ProductEnum.LC
                        Dim cLC As Boolean = False
                        Dim askMsg As Boolean = False
                        If _activeSystem.IsLC Then
                            If _activeSystem.IsJPCustomPAC Then
                                '日本カスタムPAC
                                If selectProduct = GlobalModule.ProductEnum.PACKAGE Then
                                    ' PACのままは変更なし
                                Else
                                    askMsg = True  ' LC変で、PAC以外の選択は変更あり
                                    cLC = True   ' LC以外系統切り替え
                                End If
                            Else
                                '日本のカスタムエアコン
                                If selectProduct = GlobalModule.ProductEnum.LC Then
                                    ' LCのままは変更なし
                                Else
                                    askMsg = True  ' LC変でLC以外の選択は変更あり
                                    cLC = True   ' LC以外系統切り替え
                                End If
                            End If

                            ' Leaving LC for MultiSplit flags ChangedIMS, so after saving the IMS
                            ' arrangement is cleared and IMS_Selection opens.
                            If cLC Then
                                If selectProduct = GlobalModule.ProductEnum.MultiSplit Then
                                    ChangedIMS = True   ' LC変後でマルチ選択時はセット
                                End If
                            Else
                                '基幹で同じならLCのままサイズの変更チェック
                                '中で  IsJPCustomPAC か
                                askMsg = LC_ChangedCheck()
                            End If

                        Else

                            ' The active system is not LC here, so the branch was entered because
                            ' LC is selected, which always counts as a product switch.
                            If selectProduct = GlobalModule.ProductEnum.LC Then
                                ' LCへの変更
                                askMsg = True  ' LC変で、LC以外の選択は変更あり
                                cLC = True   ' LC以外系統切り替え
                            End If
                        End If

                        If _activeSystem.IsIMS Then
                            ' マルチ⇒LC変更
                            RemovedIMS = True
                        End If

                        ' The warning appears only when the active system has units or IsCustom;
                        ' with nothing to lose no prompt is shown and ChangedLC is not touched
                        ' here. The wording change depends on the resource text containing the
                        ' phrase "system type".
                        If askMsg Then
                            ' 変更前のシステム配列ありで（LC->LC サイズ変更対応）での警告表示
                            If _activeSystem.OutdoorUnits.Any OrElse _activeSystem.IndoorUnits.Any OrElse _activeSystem.IsCustom Then
                                Dim message As String = getString("D0001M0145")
                                If cLC Then
                                    message = message.Replace("system type", "product")
                                Else
                                    message = message.Replace("system type", "system detail")
                                End If
                                If MessageBox.Show(Me, message, Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
                                    Me.DialogResult = DialogResult.Cancel
                                    Exit Sub
                                End If
                                ' ChangedLC is set only after the user accepts the warning.
                                ChangedLC = askMsg
                            End If
                        End If

                        ' Evaluated before the custom selection is cleared. When custom is
                        ' selected, ChangedLC is recomputed from askMsg plus three checks, so it
                        ' can become True without any warning, for example on a system that has no
                        ' indoor units yet.
                        Dim IsUseWirecless As Boolean = IsSelectCustom() ' この時点でCustom外す前。
                        If IsUseWirecless Then

                            If Not _activeSystem.IndoorUnits.Any Then
                                'Noの時、セット作成直後で通信ありになっていない場合 自己チェックして戻る。
                                askMsg = True
                            End If
                            If _activeSystem.LC_UseWireless <> IsUseWireless() Then
                                '前回と違うなら変更あり
                                askMsg = True
                            End If
                            If _activeSystem.LC_DifferCombi <> IsDifferCombi() Then
                                '前回と違うなら変更あり
                                askMsg = True
                            End If

                            ' Overwrites any ChangedLC set above. With custom selected, unchanged
                            ' wireless and DifferCombi settings, and existing indoor units, it
                            ' takes askMsg's value from the earlier checks.
                            ChangedLC = askMsg

                        End If

                    ' Follows the same scheme as the LC branch for RAC and SingleSplit, but the
                    ' warning depends only on existing units and there is no wireless recheck.
                    ' Leaving RAC for MultiSplit also flags ChangedIMS.
                    Case _activeSystem.IsRAC OrElse selectProduct = GlobalModule.ProductEnum.SingleSplit
                        Dim cLC As Boolean = False
                        Dim askMsg As Boolean = False
                        If _activeSystem.IsRAC Then
                            If selectProduct = GlobalModule.ProductEnum.SingleSplit Then
                                askMsg = LC_ChangedCheck()
                            Else
                                askMsg = True  ' LC変で、LC以外の選択は変更あり
                                cLC = True   ' LC以外系統切り替え
                                If selectProduct = GlobalModule.ProductEnum.MultiSplit Then
                                    ChangedIMS = True
                                End If
                            End If
                        Else
                            If selectProduct = GlobalModule.ProductEnum.SingleSplit Then
                                ' LCへの変更
                                askMsg = True  ' LC変で、LC以外の選択は変更あり
                                cLC = True   ' LC以外系統切り替え
                            End If
                        End If

                        If _activeSystem.IsIMS Then
                            ' マルチ⇒LC変更
                            RemovedIMS = True
                        End If

                        If askMsg Then
                            ' 変更前のシステム配列ありで（LC->LC サイズ変更対応）での警告表示
                            If _activeSystem.OutdoorUnits.Any OrElse _activeSystem.IndoorUnits.Any Then
                                Dim message As String = getString("D0001M0145")
                                If cLC Then
                                    message = message.Replace("system type", "product")
                                Else
                                    message = message.Replace("system type", "system detail")
                                End If
                                If MessageBox.Show(Me, message, Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
                                    Me.DialogResult = DialogResult.Cancel
                                    Exit Sub
                                End If
                                ChangedLC = askMsg
                            End If
                        End If

                    ' cIMS means the IMS arrangement must be rebuilt, Removed means it must be
                    ' dropped, and askMsg here only picks the "product" wording. Removed is
                    ' reached only when an active IMS system gets a product other than MultiSplit,
                    ' LC or SingleSplit, because LC and SingleSplit are caught by earlier
                    ' branches.
                    Case _activeSystem.IsIMS OrElse selectProduct = GlobalModule.ProductEnum.MultiSplit
                        Dim cIMS As Boolean = False
                        Dim askMsg As Boolean = False
                        Dim Removed As Boolean = False
                        If _activeSystem.IsIMS Then
                            If selectProduct <> GlobalModule.ProductEnum.MultiSplit Then
                                Removed = True  'なくす時用（IMS並び空）
                                askMsg = True
                            Else
                                '　冷媒=:冷房専用は 純系へ
                                Select Case True
                                    ' When staying on MultiSplit, a rebuild is needed if the
                                    ' refrigerant radio differs from RefrigerantTypeROM (R32
                                    ' against R410A) or the phase radio differs from PhazeType.
                                    ' These are tested before the cool-only comparison.
                                    Case _activeSystem.RefrigerantTypeROM = RefrigerantTypeKeys.R32 AndAlso _r410Radio.Checked,
                                         _activeSystem.RefrigerantTypeROM = RefrigerantTypeKeys.R410A AndAlso _r32Radio.Checked

                                        cIMS = True   ' 系統切り替え

                                    Case (_activeSystem.PhazeType = GlobalModule.PhaseKeys.SinglePhase) AndAlso _threePhaseRadio.Checked,
                                        (_activeSystem.PhazeType = GlobalModule.PhaseKeys.TriplePhase) AndAlso _singlePhaseRadio.Checked

                                        cIMS = True   ' 系統切り替え

                                    Case Else
                                        ' A cool-only mismatch in either direction forces a
                                        ' rebuild, for example a HighEfficiency unit with the
                                        ' cool-only box checked. Other unit types never trigger a
                                        ' rebuild here.
                                        Select Case _activeSystem.UnitType
                                            Case UnitTypeKeys.None, UnitTypeKeys.HighEfficiency
                                                If _coolOnlyCheckBox.Checked Then
                                                    cIMS = True
                                                End If
                                            Case UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency

                                                If Not _coolOnlyCheckBox.Checked Then
                                                    cIMS = True
                                                End If
                                        End Select
                                End Select

                            End If
                        Else
                            ' RAC/LC⇒マルチ
                            If selectProduct = GlobalModule.ProductEnum.MultiSplit Then
                                cIMS = True   ' 系統切り替え
                                askMsg = True
                            End If
                        End If

                        ' Unlike the other branches, ChangedIMS and RemovedIMS are assigned after
                        ' this block whether or not a prompt was shown, replacing any earlier
                        ' values.
                        If cIMS OrElse Removed Then
                            ' 変更前のシステム配列ありで（IMS -> IMS サイズ変更対応）での警告表示
                            If _activeSystem.OutdoorUnits.Any OrElse _activeSystem.IndoorUnits.Any Then
                                Dim message As String = getString("D0001M0145")
                                If askMsg Then
                                    message = message.Replace("system type", "product")
                                Else
                                    message = message.Replace("system type", "system detail")
                                End If
                                If MessageBox.Show(Me, message, Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
                                    Me.DialogResult = DialogResult.Cancel
                                    Exit Sub
                                End If
                            End If
                        End If
                        ChangedIMS = cIMS
                        RemovedIMS = Removed

                    '#0028
                    Case _activeSystem.isLargePAC OrElse
                        (GetSystemDivision() IsNot Nothing AndAlso
                         GetSystemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.LargePAC)
                        ' Any product other than PACKAGE is a switch. With PACKAGE it is a switch
                        ' only if the active system is a large PAC but the chosen division is
                        ' missing or not LargePAC. The warning in this branch keeps the resource
                        ' text unchanged.
                        Dim cLC As Boolean = False
                        If selectProduct <> GlobalModule.ProductEnum.PACKAGE Then
                            cLC = True  ' LC以外系統切り替え
                        Else
                            If _activeSystem.isLargePAC Then
                                If GetSystemDivision() Is Nothing OrElse
                                   GetSystemDivision.SystemCategoryKey <> GlobalModule.SystemTypeKeys.LargePAC Then
                                    cLC = True  ' LC以外系統切り替え
                                End If
                            Else
                                Debug.Assert(False)
                                'LargePACは、純系変更へ（IMSならなくなる）
                            End If
                        End If

                        If cLC AndAlso (_activeSystem.OutdoorUnits.Any() OrElse _activeSystem.IndoorUnits.Any()) Then
                            Dim message As String = getString("D0001M0145")
                            If MessageBox.Show(Me, message, Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
                                Me.DialogResult = DialogResult.Cancel
                                Exit Sub
                            End If
                            ChangedLC = cLC
                        End If

                    Case Else

                        ' 低温用はGeneralセット時だけ有効
                        If (_RefrigerantSavingCheckBox.Checked AndAlso Me._refrigerantSavingCheckBoxVisible = False) Then
                            ' The refrigerant-saving option is cleared when its check box is
                            ' hidden, so a hidden option cannot be saved as checked.
                            _RefrigerantSavingCheckBox.Checked = False
                        End If

                        ' Without a division nothing is compared and no warning appears in this
                        ' branch.
                        Dim fSystemDivision As FixedSystemDivision = GetSystemDivision()
                        If fSystemDivision IsNot Nothing Then

                            ' 冷房専用？
                            Dim changedSystemType As Boolean = False

                            ' システム区分変更
                            If _activeSystem.SystemDivisionKey <> fSystemDivision.Key Then
                                changedSystemType = True
                            End If

                            ' The DX interface comparison applies only where
                            ' GlobalModule.SelectableDxRegion allows it and the combo has items;
                            ' any earlier difference skips it.
                            If GlobalModule.SelectableDxRegion() AndAlso Not changedSystemType Then
                                If _dxSelectCombo.Items.Count >= 1 Then
                                    If _dxSelectCombo.SelectedItem <> _activeSystem.DxIfType Then
                                        changedSystemType = True
                                    End If
                                End If
                            End If

                            If Not changedSystemType Then
                                ' The current unit type comes from the set outdoor unit, else from
                                ' the first outdoor unit's Master, else from the system's
                                ' UnitType.
                                Dim CheckUnitType As UnitTypeKeys = UnitTypeKeys.None
                                If _activeSystem.SetOutdoorUnit IsNot Nothing Then
                                    ' セット品
                                    CheckUnitType = _activeSystem.SetOutdoorUnit.TypeEnum
                                ElseIf _activeSystem.OutdoorUnits.Count > 0 AndAlso CType(_activeSystem.OutdoorUnits.First, OutdoorUnit).Master IsNot Nothing Then
                                    ' 単機品
                                    CheckUnitType = CType(_activeSystem.OutdoorUnits.First, OutdoorUnit).Master.TypeEnum
                                Else ' エラー？
                                    CheckUnitType = _activeSystem.UnitType ' とりあえず必要
                                End If

                                Dim regionCheck As CheckBox = getColdRegionSpecCheckBox()
                                ' Only moves into or out of the cool-only and cold-region specs
                                ' count: CoolOnly with the box unchecked, ColdRegionSpec with the
                                ' region box unchecked, or any other type with either box checked.
                                ' A missing region check box never counts.
                                Select Case CheckUnitType
                                    Case UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency
                                        ' 冷房専用
                                        If Not _coolOnlyCheckBox.Checked Then
                                            changedSystemType = True
                                        End If
                                    Case UnitTypeKeys.ColdRegionSpec
                                        ' 寒冷地
                                        If regionCheck IsNot Nothing AndAlso
                                            regionCheck.Checked = False Then
                                            changedSystemType = True
                                        End If

                                    Case Else
                                        ' 冷房専用->冷房専用ならOK
                                        ' それ以外からは変更ダメ
                                        If _coolOnlyCheckBox.Checked Then
                                            changedSystemType = True
                                        End If
                                        ' 寒冷地->寒冷地ならOK
                                        ' それ以外からは変更ダメ
                                        If Not regionCheck Is Nothing AndAlso
                                           regionCheck.Checked = True Then
                                            changedSystemType = True
                                        End If
                                End Select
                            End If

                            ' 耐海塩を追加
                            If Not changedSystemType AndAlso _antiCorrosionCheckBox.Checked <> _activeSystem.AntiCorrosion Then
                                ' Anti-corrosion differing from the active system is checked last,
                                ' and only if nothing else changed.
                                changedSystemType = True
                            End If

                            ' システムタイプに変更があった場合は
                            If changedSystemType Then
                                ' 室外機もしくは室内機が存在する場合はシステムを破棄するかどうか
                                If _activeSystem.OutdoorUnits.Count > 0 OrElse _activeSystem.IndoorUnits.Count > 0 Then

                                    ' The user is asked only when outdoor or indoor units exist,
                                    ' and after OK FreeCombination is switched off. Without units
                                    ' the change passes silently and FreeCombination stays as it
                                    ' was.
                                    Dim message As String

                                    message = getString("D0001M0145")

                                    If MessageBox.Show(Me, message, Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
                                        Me.DialogResult = DialogResult.Cancel
                                        Exit Sub
                                    End If

                                    ' 題意変更の場合は、自由組み合わせをオフにする
                                    _activeSystem.FreeCombination = False
                                End If

                            End If
                        End If

                End Select

        End Select

        ' Tab Deselecting validates only when a tab is left, so the tab still shown when OK is
        ' pressed is checked here with the same floor elevation and room name checks.
        If _propertyTab.SelectedTab.Equals(_floorTabPage) Then
            '------------------------------------------
            '階 - 高さチェック
            '------------------------------------------
            If CheckFloorElevation() Then
                MessageBox.Show(ResourceUtility.GetInstance.GetString("D0005M0001"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Result = DialogResult.Abort
                Exit Sub
            End If
        End If

        If _propertyTab.SelectedTab.Equals(_roomTabPage) Then
            '------------------------------------------
            '室名称変更チェック
            '------------------------------------------
            If CheckRoomName() Then
                MessageBox.Show(ResourceUtility.GetInstance.GetString("D0005M0002"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Result = DialogResult.Abort
                Exit Sub
            End If
        End If


        ' Reached only after all checks and confirmations; the clearing and IMS_Selection steps
        ' below work on the saved state.
        SaveData()

        '　221118
        '  - マルチ割ファイル立ち上げた時にChangedIMS がセットされているので、ここで、前纏めセットが残ってしまっている
        '    マルチへの変更時にはここでデバイスをクリア

        If ChangedIMS OrElse RemovedIMS Then
            ' IMSに変更があった場合、又はLCに変更があった場合前纏めの結果をクリアまたは残す
            GlobalModule.GetInstanceCC(_activeSystem).RemoveTsAdrsItm(_activeSystem)
            ' Calls RemoveTsAdrsItm on the object from GetInstanceCC, empties the IMS arrangement
            ' and redraws the page. This block and the next may both run.
            _activeSystem.ClearIMSSystem()
            _activeSystem.SdoPage.Draw()
        End If

        ' Applies the same clearing to a custom selection whose LC settings changed, including a
        ' ChangedLC that was set by the wireless recheck without a prompt.
        If IsSelectCustom() AndAlso ChangedLC Then
            ' LCの異系統に変更があった場合前纏めの結果をクリア
            GlobalModule.GetInstanceCC(_activeSystem).RemoveTsAdrsItm(_activeSystem)
            _activeSystem.ClearIMSSystem()
            _activeSystem.SdoPage.Draw()
        End If

        ' For MultiSplit, a new file or a changed arrangement opens IMS_Selection, and a non-OK
        ' result keeps this dialog open through Abort even though SaveData has already run.
        ' Otherwise the active system's division is carried over unchanged.
        If selectProduct = GlobalModule.ProductEnum.MultiSplit Then
            If IsNew OrElse ChangedIMS Then
                Using sd As New IMS_Selection(_activeSystem)
                    If sd.ShowDialog(Me) <> DialogResult.OK Then
                        'キャンセルして戻ったならクリアする。　221119
                        Result = DialogResult.Abort
                        Exit Sub
                    End If
                End Using
            Else
                ' マルチから変更が無かったら引き継ぎ
                SelectedSystemDivision = _activeSystem.SystemDivision
            End If
            ' IMS_Selection.ShowDialog で中で　ClearIMSSystemする場合があり、一旦クリア済み
        End If
        ' Setting DialogResult closes the modal dialog with OK.
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>Checks and saves the current tab before it is left.</summary>
    Private Sub propertyTabDeselecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) _
        Handles _propertyTab.Deselecting
        ' With no selected tab there is nothing to validate or save.
        If _propertyTab.SelectedTab Is Nothing Then
            Exit Sub
        End If

        ' Setting e.Cancel keeps the current tab selected. Each page is saved only after it passes
        ' validation, so invalid floor or room data never reaches saveFloors2 or SaveRooms2.
        Select Case _propertyTab.SelectedTab.Name

            Case _floorTabPage.Name '"_floorTabPage"
                '------------------------------------------
                '階 - 高さチェック
                '------------------------------------------
                If CheckFloorElevation() Then
                    MessageBox.Show(ResourceUtility.GetInstance.GetString("D0005M0001"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    e.Cancel = True
                    Exit Sub
                End If

                'Check End
                saveFloors2(True)

            Case _roomTabPage.Name '"_roomTabPage"
                ' While the room detail panel is open, leaving the tab is blocked silently,
                ' without a message.
                If _detailPanel.Visible Then
                    e.Cancel = True
                    Exit Sub
                End If
                '------------------------------------------
                '室名称変更チェック
                '------------------------------------------
                If CheckRoomName() Then
                    MessageBox.Show(ResourceUtility.GetInstance.GetString("D0005M0002"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    e.Cancel = True
                    Exit Sub
                End If

                'Check End
                SaveRooms2(True)

        End Select
    End Sub

#End Region

#Region "methods"

    ''' <summary>Loads the contents of the newly selected tab.</summary>
    Private Sub propertyTabSelected(ByVal sender As Object, ByVal e As EventArgs) _
        Handles _propertyTab.SelectedIndexChanged

        ' Runs once the switch has been allowed, pairing with Deselecting, which saved the page
        ' being left.
        Select Case _propertyTab.SelectedTab.Name

            Case _floorTabPage.Name '"_floorTabPage"
                LoadFloors()

            Case _roomTabPage.Name ' "_roomTabPage"
                LoadRooms()

                ' 201012 ROT 室内機を持たない室がある場合対応
                roomTabCoolingWBMinMaxReset()
                roomTabCoolingDBMinMaxReset()
                roomTabHeatingDBMinMaxReset()
                ' The three min/max ranges are reset first, then initRoomTempMinMaxLabels
                ' recomputes the labels from the selected division, the system's typical fixed
                ' outdoor unit and the current outdoor cooling DB value.
                initRoomTempMinMaxLabels(GetSystemDivision(), _activeSystem.GetTypicalFixedOutdoorUnit(), TextTools.GetNumValue(_outCoolDBNumeric, False))

            Case _generalTabPage.Name
                ' Changes made while the age combo flag is set are applied only on returning to
                ' General. The type handler reruns, the product list is rebuilt with its first
                ' entry selected, and the flag is then cleared so this happens once per change.
                If _ageComboChengedFlag = True Then
                    _typeComboBox_SelectedIndexChanged(Nothing, Nothing)
                    If CurrentDocument IsNot Nothing Then
                        _productComboBox.Items.Clear()
                        AddProductComboBox()
                        _productComboBox.SelectedIndex = 0
                    End If
                    _ageComboChengedFlag = False
                End If
        End Select

    End Sub

    Private Sub FilePropertyDialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' An Abort from a failed check cancels the close and resets Result to None, so a later OK
        ' is judged afresh. A Cancel result is copied into DialogResult.
        If Result = DialogResult.Abort Then
            e.Cancel = True
            result = System.Windows.Forms.DialogResult.None
        Else
            If Result = DialogResult.Cancel Then
                Me.DialogResult = DialogResult.Cancel
            End If
        End If
    End Sub

    Private Sub FileProperty_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes the floor and room collections once the form is gone and clears the references.
        ' The null checks cover a form closed before either collection was created.
        If _activefloors IsNot Nothing Then
            _activefloors.Dispose()
            _activefloors = Nothing
        End If

        If _activeRooms IsNot Nothing Then
            _activeRooms.Dispose()
            _activeRooms = Nothing
        End If

        TextTools.FinalizeToolTip()

    End Sub

    Private Sub _browseButton_Click(sender As Object, e As EventArgs) Handles _browseButton.Click
    End Sub


#Region "Note入力制御"
    Private Sub _systemNoteTextBox_TextChanged(sender As Object, e As EventArgs) Handles _systemNoteTextBox.TextChanged
        ' Every text change reapplies the line count, height and width limits.
        InputControlEdit(_systemNoteTextBox)
    End Sub

    ''' <summary>
    ''' Return is refused once the note has ten or more lines. At 2 lines the limit is 3 and 2 &lt;
    ''' 3; at 9 lines the limit becomes 10 and 9 &lt; 10, so a tenth line can still be started; at
    ''' 10 lines e.Handled blocks it.
    ''' </summary>
    Private Sub _systemNoteTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles _systemNoteTextBox.KeyPress
        If (e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return)) Then
            Dim CntLines As Integer = _systemNoteTextBox.Lines.Count
            If (CntLines >= 0 AndAlso CntLines <= 2) Then
                _systemNoteMaxLineCount = 3
            ElseIf (CntLines >= 3 AndAlso CntLines <= 9) Then
                _systemNoteMaxLineCount = _systemNoteTextBox.Lines.Count + 1
            Else
                e.Handled = True
            End If
            ' For counts up to 9 this test never blocks, because the limit set above is always
            ' greater than the count.
            If (_systemNoteTextBox.Lines.Count >= _systemNoteMaxLineCount) Then
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recomputes the line limit and the box height, merges overflow lines into the last line, and
    ''' trims each line to the control width using a measuring Label. It writes the text back only
    ''' if it changed, restoring the caret.
    ''' </summary>
    Private Sub InputControlEdit(ByVal control As TextBox)
        control.SuspendLayout()
        Dim startSel As Integer = control.SelectionStart
        Dim stTextActual As String()
        Dim stTextApplied As String()
        Dim CntLines As Integer = control.Lines.Count
        ' Height rules: up to 3 lines give 3 × 17 = 51, 5 lines give 5 × 17 = 85, 8 lines give 8 ×
        ' 16 = 128, and anything past 10 is capped at 10 × 16 = 160.
        If (CntLines >= 0 AndAlso CntLines <= 3) Then
            _systemNoteMaxLineCount = 3
            control.Height = _systemNoteMaxLineCount * 17
        ElseIf (CntLines >= 4 AndAlso CntLines <= 6) Then
            _systemNoteMaxLineCount = control.Lines.Count
            control.Height = _systemNoteMaxLineCount * 17
        ElseIf (CntLines >= 7 AndAlso CntLines <= 10) Then
            _systemNoteMaxLineCount = control.Lines.Count
            control.Height = _systemNoteMaxLineCount * 16
        Else
            _systemNoteMaxLineCount = 10
            control.Height = _systemNoteMaxLineCount * 16
        End If

        ' 変更前のテキストを行ベースで取得
        stTextActual = control.Lines
        ' Sized to the limit, but the array is replaced below by either the split result or the
        ' original lines.
        ReDim stTextApplied(_systemNoteMaxLineCount - 1)

        '　行数が_maxLinesを超えていた場合、改行状態を無視して
        '　一度すべて連結し
        '　再配置
        If (control.Lines.Count > _systemNoteMaxLineCount) Then
            Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
            For i As Integer = 1 To stTextActual.Count
                If (i < _systemNoteMaxLineCount) Then
                    sb.AppendLine(stTextActual(i - 1))
                Else
                    sb.Append(stTextActual(i - 1))
                End If
            Next

            'splitは区切文字列で分割しリストに入れていくので改行が混じっている
            stTextApplied = sb.ToString.Split(System.Environment.NewLine)
            '改行をカット
            For i As Integer = 0 To stTextApplied.Length - 1
                ' Removes line-feed characters left in the pieces after splitting.
                stTextApplied(i) = stTextApplied(i).Replace(Microsoft.VisualBasic.ChrW(Keys.LineFeed), "")
            Next
        Else
            '行数が_maxLines内なら
            '行単位に改行位置を保持
            stTextApplied = stTextActual
        End If

        '　以下、全ての行に対して文字数制限適用
        '　文字数制限の方法は行幅で指定
        Dim label As Label = New Label()
        label.Font = control.Font '対象コントロールと同じフォント
        label.AutoSize = True
        ' The measuring Label uses the control's font and 7-pixel padding, so PreferredWidth
        ' includes 14 pixels of horizontal padding.
        label.Padding = New System.Windows.Forms.Padding(7)

        For i As Integer = 0 To stTextApplied.Length - 1
            label.Text = stTextApplied(i)
            ' Characters are dropped from the end one at a time until the padded width fits the
            ' control's width, so long lines are cut rather than wrapped.
            Do While (label.PreferredWidth > control.Width)
                label.Text = label.Text.Substring(0, label.Text.Length - 1)
            Loop
            stTextApplied(i) = label.Text
        Next
        label.Dispose()
        label = Nothing

        ' テキストが変わっていればここで反映させる。
        Dim uAppliedText As String = String.Join(System.Environment.NewLine, stTextApplied)

        ' Writing Text raises TextChanged and re-enters this method. This comparison prevents
        ' another write when nothing further changes.
        If (control.Text <> uAppliedText) Then
            control.Text = uAppliedText

            '元 : "aadaefagr \n zxvacdgf hrte \n yurtyretup \n qazvetai"//5行目から削除された場合
            '後 : "aadaefagr \n zxvacdgf hrte \n yurtyretup "

            If (control.Text.Length < startSel) Then startSel = control.Text.Length
            ' After clamping, if the caret would land between a carriage return and its line feed,
            ' it moves back before the pair so it is not placed inside the line break.
            If (control.Text.Substring(startSel - 1, 1) = Microsoft.VisualBasic.ChrW(Keys.Return) AndAlso
                control.Text.Substring(startSel, 1) = Microsoft.VisualBasic.ChrW(Keys.LineFeed)) Then
                startSel -= 1
            End If
            control.SelectionStart = startSel
        End If
        control.ResumeLayout()
    End Sub
#End Region

    Private Sub CorrIUCapaCheckVisibled_TME()
    End Sub


#Region "キーイベントの追加"
    ''' <summary>
    ''' Walks the control tree recursively: text boxes and numeric up-downs get Enter suppression,
    ''' other controls are searched for children, and the system note box is skipped so it can take
    ''' line breaks under its own KeyPress limit. Text boxes and up-downs are not searched for
    ''' children.
    ''' </summary>
    Private Sub SetKeyEvent(ByVal ctrl As Control)
        If (ctrl Is _systemNoteTextBox) Then
            '追加をしない
        ElseIf (TypeOf (ctrl) Is TextBox) Then
            AddHandler ctrl.KeyPress, AddressOf TextBox_KeyPress
        ElseIf (TypeOf (ctrl) Is NumericUpDown) Then
            AddHandler ctrl.KeyDown, AddressOf Numeric_KeyDown
        Else
            For Each ctl As Object In ctrl.Controls
                SetKeyEvent(ctl)
            Next
        End If
    End Sub
    '改行しない
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Handled stops the Return character from being inserted, so these text boxes stay on one
        ' line.
        If (e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return)) Then
            e.Handled = True
        End If
    End Sub
    '改行しない
    Private Sub Numeric_KeyDown(sender As Object, e As KeyEventArgs)
        If (e.KeyCode = Keys.Enter) Then
            ' SuppressKeyPress stops Enter from also producing a KeyPress for the up-down control.
            e.SuppressKeyPress = True
        End If
    End Sub
#End Region

#End Region
End Class
