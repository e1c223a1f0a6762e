' Initialisation routines for the indoor unit property dialog. They set ranges and decimal places
' on the numeric inputs and attach Leave handlers to them. They create the lookup dictionaries,
' label each unit caption with the document's unit text, and show or hide capacity rows from the
' heating, cooling, sensible and room flags. They also set up the accessory grid and the remote
' controller combos, then fill the room and type combos from the active system or from the fixed
' data. The lookup dictionaries must exist before the refresh routines run, and _typeList and
' _typeComboBox are filled together so that a combo entry's text is its dictionary key.
Imports Belnedex.CadDrawing
Imports Belnedex.Win.Drawing
Imports VALVIRIO.Entity
Imports aezEntity = VALVIRIO.Entity
Imports aez = VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.Common


Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase

    ''' <summary>
    ''' 最大最小設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetMaxMinValues()
        ' NumericUpDown moves its current Value into any new range it is given, so values loaded
        ' before this call are clamped. For example, a pipe length of 1200 becomes 999.99.
        Me._pipeLengthNumUpDown.Minimum = 0D
        Me._pipeLengthNumUpDown.Maximum = 999.99D
        Me._equivalentRatioUpDown.Minimum = 0D
        Me._equivalentRatioUpDown.Maximum = 100D
        Me._bendCountNormalUpDown.Minimum = 0D
        Me._bendCountNormalUpDown.Maximum = 999D
        Me._bendCountLongUpDown.Minimum = 0D
        Me._bendCountLongUpDown.Maximum = 999D
        Me._equivalentLengthUpDown.Minimum = 0D
        Me._equivalentLengthUpDown.Maximum = 99999D
        Me._pmvKitElevationNumericUpDown.Minimum = -999D
        Me._pmvKitElevationNumericUpDown.Maximum = 999D
        ' Only the lower bound is set here; the upper bound of the kit pipe input stays at
        ' whatever the control already had.
        Me._pmvKitPipeNumericUpDown.Minimum = 0D
        Me._requiredCoolingNumericUpDown.Minimum = 0D
        Me._requiredCoolingNumericUpDown.Maximum = 99999D
        Me._requiredSebsibleNumericUpDown.Minimum = 0D
        Me._requiredSebsibleNumericUpDown.Maximum = 99999D
        Me._requiredHeatingNumericUpDown.Minimum = 0D
        Me._requiredHeatingNumericUpDown.Maximum = 99999D
        Me._dbCoolingUpDown.Minimum = -999D
        Me._dbCoolingUpDown.Maximum = 999D
        Me._wbCoolingUpDown.Minimum = -999D
        Me._wbCoolingUpDown.Maximum = 999D
        Me._rhCoolingUpDown.Minimum = 0D
        Me._rhCoolingUpDown.Maximum = 999D
        Me._dbHeatingUpDown.Minimum = -999D
        Me._dbHeatingUpDown.Maximum = 999D
        Me._elevationNumericUpDown.Minimum = -999D
        Me._elevationNumericUpDown.Maximum = 999D
        ' Rotation accepts a full turn either way, so -360 and 360 both pass.
        Me._rotationUpDown.Maximum = 360D
        Me._rotationUpDown.Minimum = -360D
    End Sub

    ''' <summary>
    ''' Despite the name, this subscribes NumericUD_Leave to the Leave event of the numeric inputs.
    ''' Nothing guards against a second call, and each extra call adds another subscription, so the
    ''' handler would then run once more on each leave.
    ''' </summary>
    Private Sub addNumericUD_TextChanged()
        Dim _grpBxes As New Generic.List(Of Control)
        _grpBxes.Add(Me._requireGroupBox)
        _grpBxes.Add(Me._designCondiGroupBox)
        _grpBxes.Add(Me._pmvKitGroupBox)

        ' Only the direct children of the three group boxes are scanned, so a numeric input nested
        ' inside a panel within them is not hooked here.
        For Each grpBx As Control In _grpBxes
            For Each ctrl As Object In grpBx.Controls
                If TypeOf ctrl Is NumericUpDown Then
                    AddHandler CType(ctrl, NumericUpDown).Leave, AddressOf NumericUD_Leave
                End If
            Next
        Next

        ' These three inputs sit outside the scanned group boxes, so they are hooked one by one.
        AddHandler Me._pipeLengthNumUpDown.Leave, AddressOf NumericUD_Leave
        AddHandler Me._elevationNumericUpDown.Leave, AddressOf NumericUD_Leave
        AddHandler Me._rotationUpDown.Leave, AddressOf NumericUD_Leave
    End Sub

    ''' <summary>
    ''' コンボリストを初期化する処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeConboLists()
        ' Each dictionary maps the text shown in a combo to the fixed data item behind it.
        ' RefreshTypeCombo calls Clear on _typeList, so this must run before it.
        _typeList = New Dictionary(Of String, FixedIndoorUnitDivision)
        _modelList = New Dictionary(Of String, FixedIndoorUnit)
        _1stRmList = New Dictionary(Of String, FixedRemoteController)
        _2ndRmList = New Dictionary(Of String, FixedRemoteController)
        _timerList = New Dictionary(Of String, FixedCentralController)
        _panelList = New Dictionary(Of String, FixedIndoorUnit_Option)
    End Sub

    ''' <summary>
    ''' 外気処理対象コントロール作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeNotFreshAirControls()
        ' Clearing first lets this run again without adding the same control twice. The list
        ' gathers the cooling dry-bulb and humidity inputs together with their labels.
        _notFreshAirControls.Clear()
        _notFreshAirControls.Add(_coolDBLabel)
        _notFreshAirControls.Add(Me._dbCoolingUpDown)
        _notFreshAirControls.Add(Me._tempLabel1)
        _notFreshAirControls.Add(Me._rhLabel)
        _notFreshAirControls.Add(Me._rhCoolingUpDown)
        _notFreshAirControls.Add(Me._percentLabel)

    End Sub


    ''' <summary>
    ''' The method walks the whole control tree under ctrl. Each label whose name begins with the
    ''' length, capacity or temperature prefix gets the matching unit text from the document's unit
    ''' setting. Only the outermost call, with recursion False, then resets and applies visibility,
    ''' so that pass runs once per tree.
    ''' </summary>
    Private Sub initializeUnitLabels(ByRef ctrl As Control, Optional ByVal recursion As Boolean = False)
        For Each child As Control In ctrl.Controls
            If TypeOf child Is Label Then
                If child.Name.StartsWith(_lengthLabelText) Then
                    child.Text = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Length, True)
                ElseIf child.Name.StartsWith(_capaLabelText) Then
                    Select Case True
                        ' Labels 4, 7 and 10 follow the cooling column: they show the
                        ' not-available text when the unit is heating only and _noRoom is set.
                        Case child Is _capacityLabel4 OrElse child Is _capacityLabel7 OrElse child Is _capacityLabel10
                            If _isHeatOnly AndAlso _noRoom Then
                                child.Text = _notAvailableStr
                            Else
                                child.Text = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Capacity, False)
                            End If
                        ' For labels 5, 8 and 11, when sensible checking is off or the unit is
                        ' heating only, and _noRoom is set, the text becomes not-available. Exit
                        ' Select then skips the unit text assignment below. For example, with
                        ' _noCheckSens True and _noRoom False, the unit text is still written.
                        Case child Is _capacityLabel5 OrElse child Is _capacityLabel8 OrElse child Is _capacityLabel11
                            If _noCheckSens OrElse _isHeatOnly Then
                                If _noRoom Then
                                    child.Text = _notAvailableStr
                                    Exit Select
                                End If
                            End If
                            child.Text = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Capacity, False)
                        ' Labels 6, 9 and 12 follow the heating column and are marked
                        ' not-available only for a cooling-only unit with _noRoom.
                        Case child Is _capacityLabel6 OrElse child Is _capacityLabel9 OrElse child Is _capacityLabel12
                            If _isCoolingOnly AndAlso _noRoom Then
                                child.Text = _notAvailableStr
                            Else
                                child.Text = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Capacity, False)
                            End If
                        Case Else
                            child.Text = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Capacity, False)
                    End Select
                ElseIf child.Name.StartsWith(_tempLabelText) Then
                    child.Text = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
                End If

            End If
            ' Recursion covers group boxes and panels at any depth. It passes True so that the
            ' visibility pass below is not repeated for each container.
            If child.HasChildren Then
                ' 再帰呼び出し
                initializeUnitLabels(child, True)
            End If
        Next
        If recursion = False Then
            ' 再帰呼び出しの範疇でこの処理を終えると見栄えが良くない。

            _requireGroupBox.SuspendLayout()
            _infoGroupBox.SuspendLayout()
            ' Every control in both group boxes is first made visible, except check boxes, which
            ' keep their state. The conditions below then hide what the current flags rule out, so
            ' a repeated call starts from a full layout rather than from the previous hidden set.
            For Each ctrlN As Control In _requireGroupBox.Controls
                If TypeOf ctrlN Is CheckBox Then
                    Continue For
                End If
                ctrlN.Visible = True
            Next
            For Each ctrlN As Control In _infoGroupBox.Controls
                ctrlN.Visible = True
            Next

            _ratedHeatingLabel.Visible = True
            ' With sensible checking off and no room, the whole sensible row is hidden and its
            ' header caption is replaced.
            If _noCheckSens AndAlso _noRoom Then
                _ratedSensibleLabel.Visible = False
                _sensibleCapabillityLabel.Visible = False
                _correctedSensibleLabel.Visible = False
                _requiredSebsibleNumericUpDown.Visible = False
                _capacityLabel2.Text = _notAvailableStr
            End If
            ' A heating-only unit with no room loses both the cooling row and the sensible row.
            ' This repeats the sensible hiding from the block above, which can also apply.
            If _isHeatOnly AndAlso _noRoom Then
                _ratedCoolingLabel.Visible = False
                _coolingCapabillityLabel.Visible = False
                _correctedCoolingLabel.Visible = False
                _requiredCoolingNumericUpDown.Visible = False
                _capacityLabel1.Text = _notAvailableStr
                _ratedSensibleLabel.Visible = False
                _sensibleCapabillityLabel.Visible = False
                _correctedSensibleLabel.Visible = False
                _requiredSebsibleNumericUpDown.Visible = False
                _capacityLabel2.Text = _notAvailableStr
            End If

            ' A cooling-only unit with no room hides the heating row and also the heating dry-bulb
            ' input with its labels.
            If _isCoolingOnly AndAlso _noRoom Then
                _ratedHeatingLabel.Visible = False
                _heatingCapabillityLabel.Visible = False
                _correctedHeatingLabel.Visible = False
                _requiredHeatingNumericUpDown.Visible = False
                _capacityLabel3.Text = _notAvailableStr
                _heatDBLabel.Visible = False
                _dbHeatingUpDown.Visible = False
                _tempLabel3.Visible = False
            End If

            ' The capacity code is not shown for the RAC or IMS unit types.
            If _utype.RAC OrElse _utype.IMS Then
                _capaCodeTitleLabel.Visible = False
                _capacityCodeLabel.Visible = False
            End If

            ' 簡単入力の場合、能力を表示しません。
            If RootConstants.IsSimpleMode Then
                '能力ヘッダラベル
                _capabilityCoolLabel.Visible = False
                ' Simple mode hides every capability header, value and corrected value, and
                ' capacity labels 7 to 12. This runs after the flag checks, so simple mode
                ' overrides them.
                _capabillitySensLabel.Visible = False
                _capabilityHeatLabel.Visible = False

                'ラベル
                Label28.Visible = False
                Label29.Visible = False
                Label30.Visible = False
                _coolingCapabillityLabel.Visible = False
                _sensibleCapabillityLabel.Visible = False
                _heatingCapabillityLabel.Visible = False
                _correctedCoolingLabel.Visible = False
                _correctedSensibleLabel.Visible = False
                _correctedHeatingLabel.Visible = False


                'コントロール
                _capacityLabel7.Visible = False
                _capacityLabel8.Visible = False
                _capacityLabel9.Visible = False
                _capacityLabel10.Visible = False
                _capacityLabel11.Visible = False
                _capacityLabel12.Visible = False
                Label34.Visible = False
                Label35.Visible = False
            End If

            ' These calls pair with the SuspendLayout calls above, so both group boxes lay out
            ' once after all the visibility changes.
            _requireGroupBox.ResumeLayout()
            _infoGroupBox.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' 小数点以下桁数の初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeUnitDecimal()
        ' Lengths, elevations and capacities take two decimal places, which matches the 999.99
        ' pipe length limit. The three temperature inputs take one.
        Me._pipeLengthNumUpDown.DecimalPlaces = 2
        Me._equivalentLengthUpDown.DecimalPlaces = 2
        Me._elevationNumericUpDown.DecimalPlaces = 2
        Me._pmvKitElevationNumericUpDown.DecimalPlaces = 2
        Me._pmvKitPipeNumericUpDown.DecimalPlaces = 2
        Me._requiredCoolingNumericUpDown.DecimalPlaces = 2
        Me._requiredSebsibleNumericUpDown.DecimalPlaces = 2
        Me._requiredHeatingNumericUpDown.DecimalPlaces = 2
        Me._dbCoolingUpDown.DecimalPlaces = 1
        Me._wbCoolingUpDown.DecimalPlaces = 1
        Me._dbHeatingUpDown.DecimalPlaces = 1
    End Sub

    ''' <summary>
    ''' ファン風量データのコピー処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CopyFanSpec()
        ' Fifteen values are copied, five fan speeds for each of the cool, sensible and heat
        ' modes, from the unit's fan speed detail into _fanSpeed. Only their members are
        ' overwritten, so _fanSpeed and its Cool, Sensible and Heat parts must already exist.
        _fanSpeed.Cool.High = _indoorUnit.FanSpeedDetail.Cool.High
        _fanSpeed.Sensible.High = _indoorUnit.FanSpeedDetail.Sensible.High
        _fanSpeed.Heat.High = _indoorUnit.FanSpeedDetail.Heat.High
        _fanSpeed.Cool.MidPlus = _indoorUnit.FanSpeedDetail.Cool.MidPlus
        _fanSpeed.Sensible.MidPlus = _indoorUnit.FanSpeedDetail.Sensible.MidPlus
        _fanSpeed.Heat.MidPlus = _indoorUnit.FanSpeedDetail.Heat.MidPlus
        _fanSpeed.Cool.Middle = _indoorUnit.FanSpeedDetail.Cool.Middle
        _fanSpeed.Sensible.Middle = _indoorUnit.FanSpeedDetail.Sensible.Middle
        _fanSpeed.Heat.Middle = _indoorUnit.FanSpeedDetail.Heat.Middle
        _fanSpeed.Cool.LowPlus = _indoorUnit.FanSpeedDetail.Cool.LowPlus
        _fanSpeed.Sensible.LowPlus = _indoorUnit.FanSpeedDetail.Sensible.LowPlus
        _fanSpeed.Heat.LowPlus = _indoorUnit.FanSpeedDetail.Heat.LowPlus
        _fanSpeed.Cool.Low = _indoorUnit.FanSpeedDetail.Cool.Low
        _fanSpeed.Sensible.Low = _indoorUnit.FanSpeedDetail.Sensible.Low
        _fanSpeed.Heat.Low = _indoorUnit.FanSpeedDetail.Heat.Low
    End Sub

    ''' <summary>
    ''' アクセサリの一覧を表示するFlexGridを初期化します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initializeAccGrid()
        ' Column 1 holds the tree, and node rows are merged across columns. The "noderow" style is
        ' kept in _nodeStyle so that node rows can be given the light background later.
        Me._accGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Nodes
        Me._accGrid.Tree.Column = 1
        Me._accGrid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.SimpleLeaf
        Me._accGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me._nodeStyle = Me._accGrid.Styles.Add("noderow")
        Me._nodeStyle.BackColor = System.Drawing.SystemColors.ControlLight
        SetC1FlexGridEllipsisCharacter(Me._accGrid)
        ' Column captions come from resource strings looked up by key through getString, so they
        ' follow the display language.
        Me._accGrid.Cols(1).Caption = getString("D0050F0010")
        Me._accGrid.Cols(2).Caption = getString("D0050F0009")
        Me._accGrid.Cols(3).Caption = getString("D0050F0011")

    End Sub

    ''' <summary>リモコン選択ヘッドコンボBoxの初期化処理</summary>
    ''' <remarks></remarks>
    Private Sub initRmHeaderCombo()
        ' The header combo shows four columns: division, model, remote controller number and timer
        ' registration code number. Each column gets a fixed width, ellipsis trimming and the
        ' shared _fnt font.
        Dim fnt As New System.Drawing.Font("MS Gothic", 9.0!, System.Drawing.FontStyle.Regular)
        'ヘッダー作成 
        With Me._rmHeaderC1Combo
            .Splits(0).DisplayColumns(0).Width = 120 '区分
            .Splits(0).DisplayColumns(1).Width = 220 '型式
            .Splits(0).DisplayColumns(2).Width = 100
            .Splits(0).DisplayColumns(3).Width = 133

            .Splits(0).DisplayColumns(0).Style.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
            .Splits(0).DisplayColumns(1).Style.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
            .Splits(0).DisplayColumns(2).Style.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
            .Splits(0).DisplayColumns(3).Style.Trimming = System.Drawing.StringTrimming.EllipsisCharacter

            .Splits(0).DisplayColumns(0).Style.Font = _fnt
            .Splits(0).DisplayColumns(1).Style.Font = _fnt
            .Splits(0).DisplayColumns(2).Style.Font = _fnt
            .Splits(0).DisplayColumns(3).Style.Font = _fnt

            .Splits(0).DisplayColumns(0).DataColumn.Caption = getString("D0001F0219") '区分
            .Splits(0).DisplayColumns(1).DataColumn.Caption = getString("D0025F0018") '型式
            .Splits(0).DisplayColumns(2).DataColumn.Caption = getString("D0020F0112") 'リモコン番号
            .Splits(0).DisplayColumns(3).DataColumn.Caption = getString("D0020F0113") 'タイマー登録コード番号
            ' Every list style also gets _fnt, so any parts that are not styled per column use the
            ' same font.
            For Each s As C1.Win.C1List.Style In .Styles
                s.Font = _fnt
            Next
            .CellTips = C1.Win.C1List.CellTipEnum.Floating  'ツールティップの表示
            ' HoldFields keeps the column layout configured above when the list is later bound to
            ' data.
            .HoldFields()
        End With
    End Sub

    ''' <summary>リモコン選択コンボBoxの初期化処理</summary>
    ''' <remarks></remarks>
    Private Sub initRmFollowerCombo()
        'ヘッダー作成 
        With Me._rmFollwerC1Combo
            ' The follower combo has the same setup as the header combo but only three columns,
            ' with no timer code column.
            .Splits(0).DisplayColumns(0).Width = 120 '区分
            .Splits(0).DisplayColumns(1).Width = 220 '型式
            .Splits(0).DisplayColumns(2).Width = 100
            .Splits(0).DisplayColumns(0).Style.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
            .Splits(0).DisplayColumns(1).Style.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
            .Splits(0).DisplayColumns(2).Style.Trimming = System.Drawing.StringTrimming.EllipsisCharacter

            .Splits(0).DisplayColumns(0).Style.Font = _fnt
            .Splits(0).DisplayColumns(1).Style.Font = _fnt
            .Splits(0).DisplayColumns(2).Style.Font = _fnt

            .Splits(0).DisplayColumns(0).DataColumn.Caption = getString("D0001F0219") '区分
            .Splits(0).DisplayColumns(1).DataColumn.Caption = getString("D0025F0018") '型式
            .Splits(0).DisplayColumns(2).DataColumn.Caption = getString("D0020F0112") 'リモコン番号
            For Each s As C1.Win.C1List.Style In .Styles
                s.Font = _fnt
            Next
            .CellTips = C1.Win.C1List.CellTipEnum.Floating  'ツールティップの表示
            .HoldFields()
        End With
    End Sub

    ''' <summary>室内機が設置されている部屋のコンボボックスを更新する処理</summary>
    ''' <remarks></remarks>
    Private Sub RefreshRoomCombo()

        '更新前に内容をクリア
        Me._roomComboBox.Items.Clear()

        ' The none item always comes first, so the combo has a choice even when no room qualifies.
        Me._roomComboBox.Items.Add(Item_None)

        If Me._activeSystem IsNot Nothing Then

            ' Rooms with an empty name are left out. When the tubing system is structured by
            ' building and the system has floors, only rooms on the indoor unit's floor are
            ' listed. A room with no floor is excluded in that case. With no floors defined, every
            ' named room is listed.
            For Each aroom As Room In Me._activeSystem.Rooms
                If aroom.RoomName <> "" Then    '部屋名が未入力の場合、その部屋は無視する。
                    Dim validFlag As Boolean = True
                    If Me._tubingSystemCopy.FloorStructure = FloorStructureKey.Building Then
                        If Me._activeSystem.Floors.Count > 0 Then
                            If aroom.Floor Is Nothing OrElse aroom.Floor.Key <> Me._indoorUnit.FloorKey Then
                                validFlag = False
                            End If
                        End If
                    End If
                    If validFlag Then
                        Me._roomComboBox.Items.Add(aroom)
                    End If
                End If
            Next
            ' The room combo and the locate rooms button are enabled only when there is an active
            ' system.
            SetComboBoxEnabled(Me._roomComboBox, True)
            Me._locatRoomsButton.Enabled = True
        Else
            SetComboBoxEnabled(Me._roomComboBox, False)
            Me._locatRoomsButton.Enabled = False
        End If
    End Sub

    ''' <summary>各種室内機コンボBoxにおける区分コンボBoxを更新する処理</summary>
    ''' <remarks></remarks>
    Private Sub RefreshTypeCombo()
        ' The combo and _typeList are cleared together so that they stay in step. Each combo text
        ' is also the key that maps back to its division.
        Me._typeComboBox.Items.Clear()
        Me._typeList.Clear()
        If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.SystemDivision IsNot Nothing Then
            '選択されているシステム区分における最上位コントロールによって、ツリーを構成する。
            If Me._utype.LC OrElse Me._utype.RAC Then '「通信線式」「RACタイプ」
                'LC、PAC：システム区分直下に、対象区分毎計算機器の型式を取得する
                Dim _Indoorunits As Generic.SortedList(Of Integer, FixedIndoorUnit) = Nothing
                ' For the LC and RAC types, the usable units come from region-specific fixed data.
                ' The Japanese region uses a lookup that also takes the phase, corrosion
                ' protection, unit type and wireless options of the active system. Every other
                ' region uses a shorter lookup.
                Dim firstRegionKey As GlobalModule.FirstRegionKeys = GetBuildRegionKey()

                If firstRegionKey = GlobalModule.FirstRegionKeys.Japanese Then
                    _Indoorunits = FixedDatas.LCDetails_JP.GetUsableIndoorUnits(_activeSystem.SystemDivision.Key, _activeSystem.Document.Properties.SecondRegion, _activeSystem.Document.Properties.Cycle, _
                                                                       _activeSystem.PhazeType, _activeSystem.AntiCorrosion, _activeSystem.HeavyAntiCorrosion, _activeSystem.UnitType, _
                                                                       _activeSystem.LcType, _activeSystem.LC_UseWireless, _activeSystem.LC_DifferCombi, _activeSystem.OutdoorUnits.Typical.Master.Key, _
                                                                       _activeSystem.UnitClassKey, False, GlobalModule.AgeNumber.Mixed0and1)
                Else
                    _Indoorunits = FixedDatas.LC_Details.GetUsableIndoorUnits(_activeSystem.SystemDivision, _activeSystem.Document.Properties.SecondRegion, _activeSystem.Document.Properties.Cycle, _activeSystem.OutdoorUnits.Typical.Master.Key, _activeSystem.LcType, False, GlobalModule.AgeNumber.Mixed0and1)
                End If

                ' Units are grouped by division type name. The first unit of each division adds
                ' it, and later units of the same division are skipped through the ContainsKey
                ' check. Units without a division are ignored.
                For Each _iu As FixedIndoorUnit In _Indoorunits.Values
                    If _iu.Division IsNot Nothing AndAlso Not Me._typeList.ContainsKey(_iu.Division.TypeName) Then
                        Me._typeList.Add(_iu.Division.TypeName, _iu.Division)
                        Me._typeComboBox.Items.Add(_iu.Division.TypeName)
                    End If
                Next

            ElseIf Me._utype.IMS Then
                'マルチA：区分は「室内機」固定
                For Each _iuDivision In _imsIuList
                    ' No duplicate check is made here, so this relies on the IMS division names
                    ' being distinct, because Dictionary.Add throws on a repeated key.
                    Me._typeList.Add(_iuDivision.Key.TypeName, _iuDivision.Key)
                    Me._typeComboBox.Items.Add(_iuDivision.Key.TypeName)
                Next
            ElseIf Me._utype.LargePAC Then
                'ラージPAC : 暫定的にIMSに準拠して実装
                Me._typeList.Add(Me._activeSystem.LargePACDetail.Indoorunit.Division.TypeName, Me._activeSystem.LargePACDetail.Indoorunit.Division)
                ' The large PAC type offers exactly one division, taken from the system's large
                ' PAC detail.
                Me._typeComboBox.Items.Add(Me._activeSystem.LargePACDetail.Indoorunit.Division.TypeName)

            ElseIf Me._utype.VRF OrElse Me._utype.FlexAIR Then
                ''VRF・FlexAIR：区分毎に、対象機器があるか判定する
                For Each _iuDivision In FixedDatas.IndoorUnitDivisions
                    ' A VRF or FlexAIR division is listed only when it is not hidden, its key is
                    ' below 10000000, and at least one usable VRF unit exists for it with the
                    ' document's region, cycle and age and the system's division and DX interface
                    ' type.
                    If _iuDivision.Key < 10000000 AndAlso Not _iuDivision.HideFlag AndAlso _
                       FixedDatas.GetUsebleVRFIndoorUnits(_iuDivision.Key, CurrentDocument.Properties.SecondRegion, CurrentDocument.Properties.Cycle, _
                       Me._activeSystem.SystemDivisionKey, Me._activeSystem.DxIfType, CurrentDocument.AgeNumber, False).Any Then
                        Dim key As String = _iuDivision.TypeName
                        If Me._typeList.ContainsKey(key) Then
                            '既に存在している場合、番号を付ける。
                            Dim keySick As Integer = 0
                            For Each akey As String In Me._typeList.Keys
                                ' When the type name is already present, every existing key that
                                ' begins with it is counted, and the count becomes a suffix. For
                                ' example, with "Cassette" already present the new key is
                                ' "Cassette(1)"; with "Cassette" and "Cassette(1)" present it is
                                ' "Cassette(2)".
                                If akey.StartsWith(key) Then keySick += 1
                            Next
                            If keySick > 0 Then
                                key = key & "(" & keySick.ToString & ")"
                            End If
                        End If
                        Me._typeComboBox.Items.Add(key)
                        Me._typeList.Add(key, _iuDivision)
                    End If
                Next

            End If
        Else
            ' With no active system or no system division, the list is built from all fixed data.
            ' A division qualifies when it is not hidden, its key is below 10000000, and it has at
            ' least one unit that matches the document's region and cycle.
            For Each _iuDivision In FixedDatas.IndoorUnitDivisions
                If Not _iuDivision.HideFlag AndAlso _iuDivision.Key < 10000000 Then
                    For Each _iu As FixedIndoorUnit In FixedDatas.IndoorUnits
                        If _iu.Key < 10000000 Then
                            ' A unit tied to system division 6000, 6001 or 6002 is skipped, and
                            ' the scan for this division goes on with the next unit.
                            If _iu.SystemDivisions.ContainsKey(6000) OrElse _iu.SystemDivisions.ContainsKey(6001) Then
                                Continue For
                            End If
                            If _iu.SystemDivisions.ContainsKey(6002) Then
                                Continue For
                            End If
                            ' A unit must be visible, belong to this division and support both the
                            ' document's second region and cycle. The first match adds the
                            ' division, and Exit For ends the unit scan, so each division appears
                            ' at most once.
                            If Not _iu.HideFlag AndAlso _iu.DivisionKey = _iuDivision.Key AndAlso _iu.RegionKeys.Contains(CurrentDocument.Properties.SecondRegion) AndAlso _iu.Cycle.Contains(CurrentDocument.Properties.Cycle) Then
                                Dim key As String = _iuDivision.TypeName
                                If Me._typeList.ContainsKey(key) Then
                                    '既に存在している場合、番号を付ける。
                                    Dim keySick As Integer = 0
                                    For Each akey As String In Me._typeList.Keys
                                        ' This uses the same suffix numbering as the VRF branch,
                                        ' counting existing keys that begin with the type name.
                                        If akey.StartsWith(key) Then keySick += 1
                                    Next
                                    If keySick > 0 Then
                                        key = key & "(" & keySick.ToString & ")"
                                    End If
                                End If
                                Me._typeComboBox.Items.Add(key)
                                Me._typeList.Add(key, _iuDivision)
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next
            ' Only this path clears the model combo and its dictionary, so no model stays listed
            ' from a previous system.
            Me._modelComboBox.Items.Clear()
            Me._modelList.Clear()
        End If

        ' The type combo is enabled on every path, even when no division was added.
        SetComboBoxEnabled(Me._typeComboBox, True)
    End Sub

End Class
