' Fills the indoor-unit selection dialog from the fixed master data and the document's active
' tubing system. LoadData first filters the master indoor units to those valid for the system's
' division, region and cycle. Where the region allows DX coil selection, it also keeps only units
' that accept DX connection. It sorts the kept units by a composite key and splits them into three
' groups: units with a capacity rank, DX kits with a rank, and DX kits without one. Each group is
' paged into the shared grids list, fourteen capacity columns per tab, in that fixed order until
' the grids run out. It then restores the pipe length, units-per-row and outdoor type or voltage
' choices from the tubing system, and TypeComboFormat supplies the display text for the type combo
' that LoadData fills.
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class SelectIndoorUnitDialog
    Inherits DialogBase

#Region "コントロール"

#End Region

#Region "メンバー変数"

    'このシステムのコンビネーション効率

#End Region

#Region "定数"

    ''' <summary>能力テーブルの１行当たりの列数</summary>
    Private Const _CapacityColumns As Integer = 14

#End Region

#Region "変数"

#End Region

#Region "プロパティ"

#End Region

#Region "データのロード"

    ''' <summary>
    ''' Reads _document.ActiveSystem, so the document must have an active system before this runs.
    ''' Every grid is hidden and suspended at the start and resumed only at the end, so each early
    ''' exit is a forward GoTo to GridsLoaded rather than a return.
    ''' </summary>
    Private Sub LoadData()
        'データの読み込みと，指定の項目が存在する場合の値の
        'コントロールへの設定

        Dim tubingSystem As TubingSystem = _document.ActiveSystem

        ' _useOuFreePreset becomes True only when at least one non-hidden free combination preset
        ' targets this system's division key. It later decides whether the unit type combo or the
        ' outdoor-unit radio groups are shown.
        If FixedDatas.FreeCombiPresets.Any Then
            _useOuFreePreset = FixedDatas.FreeCombiPresets.Where(Function(item) item.HideFlag = False AndAlso item.DivisionKey = _document.ActiveSystem.SystemDivisionKey).Any
        End If

        ' _preEfficiency keeps the system's current unit type. It decides which outdoor TypeEnum
        ' counts as high efficiency and which combo item or radio button starts selected.
        _preEfficiency = tubingSystem.UnitType

        Dim BestWhiteColor As Color = Color.FromArgb(204, 255, 255)
        Dim OuterBlueColor As Color = Color.FromArgb(141, 180, 226)
        Dim GasDxPiColor As Color = Color.FromArgb(230, 184, 183)


        ' Candidate tables are SortedLists keyed by the composite display key, so iterating them
        ' gives the grid order. The Added* dictionaries remember, per division key, which capacity
        ' ranks (ranked units) or capacity codes (rank-0 DX kits) already have a unit, so only the
        ' first matching unit per cell is kept.
        Dim dicIndoorUnitSingle As New Generic.SortedList(Of Long, FixedIndoorUnit)
        Dim AddedSingleDivisionID As New Generic.Dictionary(Of Integer, Generic.List(Of Integer))

        Dim dicIndoorUnitDxKit As New Generic.SortedList(Of Long, FixedIndoorUnit)

        Dim AddedDxKitDivisionID As New Generic.Dictionary(Of Integer, Generic.List(Of Decimal))

        ' Both branches below share these counters. BinbetCount gives each unit of an Order-0
        ' division its own band after the last ordered division. SingleCount gives each Order-0
        ' unit its own slot after the highest unit order in its division. They only increase, so
        ' keys from these cases stay apart.
        Dim SingleCount As Integer = 0
        Dim BinbetCount As Integer = 0

        'Cooling Only
        Dim coolingOnly As Boolean = False

        If FixedDatas.Region_ModelEnums.ContainsKey(_document.Properties.SecondRegion) Then
            Dim region_model As FixedRegion_ModelEnum = FixedDatas.Region_ModelEnums(_document.Properties.SecondRegion)

            If region_model.PMVLess Then
                coolingOnly = True
            End If
        End If

        Dim IsJPmini_1fan As Boolean = tubingSystem.IsJPmini_1fan

        ' A unit is kept only if it and its division are visible and it matches the system
        ' division, the second region and the power cycle. In a DX-selectable region it must also
        ' accept the system's DX interface type.
        For Each indoorunit In FixedDatas.IndoorUnits

            If indoorunit.HideFlag = True Then
                Continue For
            End If
            If Not indoorunit.Division Is Nothing Then
                If indoorunit.Division.HideFlag = True Then
                    Continue For
                End If
            End If

            'システムの設置方式に適した機種のみを抽出
            If Not indoorunit.SystemDivisions.ContainsKey(tubingSystem.SystemDivisionKey) Then Continue For
            'システムの地域に適した機種のみを抽出
            If Not indoorunit.RegionKeys.Contains(_document.Properties.SecondRegion) Then
                Continue For
            End If
            'システムの周波数に適した機種のみを抽出
            If Not indoorunit.Cycle.Contains(_document.Properties.Cycle) Then Continue For

            If GlobalModule.SelectableDxRegion Then
                'DXコイル機種選定可能エリアであれば、DX接続可能な機種に絞り込み
                If Not indoorunit.IsAbleDxCoil(_document.ActiveSystem.DxIfType, _document.Properties.SecondRegion, False) Then
                    Continue For
                End If
            End If


            ' Rank-0 DX kits cannot share the rank-based table, so they are deduplicated by
            ' capacity code within their division instead. Everything else, including DX kits that
            ' have a rank, goes to the ranked branch.
            If indoorunit.CapacityRank = 0 AndAlso indoorunit.IsDxKit = True Then
                '能力なしのDXコイルの場合

                '能力表に同じ能力コードが存在する場合、追加しない
                '（能力ランク０だから機種の一番最初に追加されたモノだけ使うルールで追加）
                Dim MyCap As Boolean = False
                ' The first unit seen for a division creates its list. Later units pass only if
                ' their capacity code is new, so master-data order decides which unit wins a
                ' duplicate.
                If AddedDxKitDivisionID.ContainsKey(indoorunit.DivisionKey) Then
                    If Not AddedDxKitDivisionID(indoorunit.DivisionKey).Contains(indoorunit.CapacityCode) Then
                        MyCap = True
                    End If
                Else
                    AddedDxKitDivisionID.Add(indoorunit.DivisionKey, New Generic.List(Of Decimal))
                    MyCap = True
                End If

                '能力表に同じ能力コードが存在する場合、追加しない
                If MyCap Then
                    ' The key built next sorts by division order, then capacity rank, then unit
                    ' order, as long as rank and order stay below their multipliers. For example,
                    ' division order 3, rank 12 and order 5 give 30,012,005.
                    AddedDxKitDivisionID(indoorunit.DivisionKey).Add(indoorunit.CapacityCode)

                    'キー情報を生成
                    Dim key As Long = indoorunit.Division.Order * 10000000 + indoorunit.CapacityRank * 1000 + indoorunit.Order

                    'もし、順番が０ならば機種分類の数だけ後ろに回す。
                    If indoorunit.Division.Order = 0 Then
                        ' Division order 0 pushes the key past the highest division order.
                        ' Example: if the highest order is 9 and BinbetCount becomes 1, the key
                        ' gains 10 × 10,000,000 and sorts after division 9.
                        Dim maxcnt As Integer = 0
                        For Each idc In FixedDatas.IndoorUnitDivisions
                            maxcnt = Math.Max(maxcnt, idc.Order)
                        Next
                        BinbetCount = BinbetCount + 1
                        key = key + (maxcnt + BinbetCount) * 10000000
                    End If


                    ' Unit order 0 is likewise moved after the highest unit order among the
                    ' division's units that pass the visibility, system division, region and cycle
                    ' filters; the DX filter is not reapplied here. Example: a highest order of 7
                    ' with SingleCount becoming 2 adds 9.
                    If indoorunit.Order = 0 Then
                        Dim maxcnt As Integer = 0
                        For Each dr In FixedDatas.IndoorUnits
                            If dr.HideFlag Then Continue For
                            If Not dr.SystemDivisions.ContainsKey(tubingSystem.SystemDivisionKey) Then Continue For
                            If Not dr.RegionKeys.Contains(_document.Properties.SecondRegion) Then Continue For
                            If Not dr.Cycle.Contains(_document.Properties.Cycle) Then Continue For
                            If dr.DivisionKey = indoorunit.DivisionKey Then
                                maxcnt = Math.Max(maxcnt, dr.Order)
                            End If
                        Next
                        SingleCount = SingleCount + 1
                        key = key + (maxcnt + SingleCount)
                    End If

                    ' If two units still produce the same key, the one met first is kept and the
                    ' later one is dropped silently.
                    If Not dicIndoorUnitDxKit.ContainsKey(key) Then
                        dicIndoorUnitDxKit.Add(key, indoorunit)
                    End If
                End If
            Else
                '能力ありの機種
                '能力表に同じ能力テーブルが存在する場合、追加しない
                Dim MyCap As Boolean = False
                ' Ranked units are deduplicated by capacity rank within their division, so each
                ' division/rank cell holds at most one unit.
                If AddedSingleDivisionID.ContainsKey(indoorunit.DivisionKey) Then
                    If Not AddedSingleDivisionID(indoorunit.DivisionKey).Contains(indoorunit.CapacityRank) Then
                        MyCap = True
                    End If
                Else
                    AddedSingleDivisionID.Add(indoorunit.DivisionKey, New Generic.List(Of Integer))
                    MyCap = True
                End If


                '能力表に同じ能力テーブルが存在する場合、追加しない
                If MyCap Then
                    AddedSingleDivisionID(indoorunit.DivisionKey).Add(indoorunit.CapacityRank)

                    'キー情報を生成
                    Dim key As Long = indoorunit.Division.Order * 10000000 + indoorunit.CapacityRank * 1000 + indoorunit.Order

                    'もし、順番が０ならば機種分類の数だけ後ろに回す。
                    If indoorunit.Division.Order = 0 Then
                        Dim maxcnt As Integer = 0
                        For Each idc In FixedDatas.IndoorUnitDivisions
                            maxcnt = Math.Max(maxcnt, idc.Order)
                        Next
                        BinbetCount = BinbetCount + 1
                        key = key + (maxcnt + BinbetCount) * 10000000
                    End If


                    ' Same Order-0 placement rule as the DX kit branch, sharing the same
                    ' SingleCount.
                    If indoorunit.Order = 0 Then
                        Dim maxcnt As Integer = 0
                        For Each dr In FixedDatas.IndoorUnits
                            If dr.HideFlag Then Continue For
                            If Not dr.SystemDivisions.ContainsKey(tubingSystem.SystemDivisionKey) Then Continue For
                            If Not dr.RegionKeys.Contains(_document.Properties.SecondRegion) Then Continue For
                            If Not dr.Cycle.Contains(_document.Properties.Cycle) Then Continue For
                            If dr.DivisionKey = indoorunit.DivisionKey Then
                                maxcnt = Math.Max(maxcnt, dr.Order)
                            End If
                        Next
                        SingleCount = SingleCount + 1
                        key = key + (maxcnt + SingleCount)
                    End If
                    If Not dicIndoorUnitSingle.ContainsKey(key) Then
                        dicIndoorUnitSingle.Add(key, indoorunit)
                    End If
                End If
            End If
        Next

        ' Ranked DX kits were collected with ordinary units so they share the rank-based
        ' deduplication and keys. Here they are copied out with their keys unchanged and removed
        ' from the ordinary table, so they get tabs of their own.
        Dim dicIndoorUnitDxKit_ As New Generic.SortedList(Of Long, FixedIndoorUnit)
        For Each item As KeyValuePair(Of Long, FixedIndoorUnit) In dicIndoorUnitSingle
            If item.Value.IsDxKit Then
                dicIndoorUnitDxKit_.Add(item.Key, item.Value)
            End If
        Next

        For Each i In dicIndoorUnitDxKit_.Keys
            dicIndoorUnitSingle.Remove(i)
        Next

        ' Rows (divisions) and columns (capacity ranks) for the ordinary tabs. Columns are keyed
        ' by rank, so they come out in rank order, and each shows the capacity code of the first
        ' unit with that rank in key order.
        Dim sl_UnitDevisions_single As Generic.SortedList(Of Integer, FixedIndoorUnitDivision) = New Generic.SortedList(Of Integer, FixedIndoorUnitDivision)
        Dim sl_Capacitys_single As Generic.SortedList(Of Integer, Decimal) = New Generic.SortedList(Of Integer, Decimal)
        For Each iu As FixedIndoorUnit In dicIndoorUnitSingle.Values
            ' Rows are keyed by Division.Order * 1000 plus the count of divisions so far, so two
            ' different divisions that share an Order (0, for example) each get a row, in the
            ' order their units come.
            If Not sl_UnitDevisions_single.ContainsValue(iu.Division) Then
                sl_UnitDevisions_single.Add(iu.Division.Order * 1000 + sl_UnitDevisions_single.Count, iu.Division)
            End If
            If Not sl_Capacitys_single.ContainsKey(iu.CapacityRank) Then
                sl_Capacitys_single.Add(iu.CapacityRank, iu.CapacityCode)
            End If
        Next

        Dim sl_UnitDivisions_DxKit As Generic.SortedList(Of Integer, FixedIndoorUnitDivision) = New Generic.SortedList(Of Integer, FixedIndoorUnitDivision)
        Dim sl_Capacitys_DxKit As Generic.SortedList(Of Integer, Decimal) = New Generic.SortedList(Of Integer, Decimal)
        For Each iuDxKit As FixedIndoorUnit In dicIndoorUnitDxKit_.Values
            If Not sl_UnitDivisions_DxKit.ContainsValue(iuDxKit.Division) Then
                sl_UnitDivisions_DxKit.Add(iuDxKit.Division.Order * 1000 + sl_UnitDivisions_DxKit.Count, iuDxKit.Division)
            End If
            If Not sl_Capacitys_DxKit.ContainsKey(iuDxKit.CapacityRank) Then
                sl_Capacitys_DxKit.Add(iuDxKit.CapacityRank, iuDxKit.CapacityCode)
            End If
        Next

        ' Rank-0 DX kits have no rank, so their columns are keyed and ordered by the capacity code
        ' itself.
        Dim sl_UnitDevisions_DxKit_ As Generic.SortedList(Of Integer, FixedIndoorUnitDivision) = New Generic.SortedList(Of Integer, FixedIndoorUnitDivision)
        Dim sl_Capacitys_DxKit_ As Generic.SortedList(Of Decimal, Decimal) = New Generic.SortedList(Of Decimal, Decimal)
        For Each iu As FixedIndoorUnit In dicIndoorUnitDxKit.Values
            If Not sl_UnitDevisions_DxKit_.ContainsValue(iu.Division) Then
                sl_UnitDevisions_DxKit_.Add(iu.Division.Order * 1000 + sl_UnitDevisions_DxKit_.Count, iu.Division)
            End If
            If Not sl_Capacitys_DxKit_.ContainsKey(iu.CapacityCode) Then
                sl_Capacitys_DxKit_.Add(iu.CapacityCode, iu.CapacityCode)
            End If
        Next

        ' gridIndex walks the shared grids list across all three groups, so DX kit tabs start
        ' right after the last ordinary tab.
        Dim gridIndex As Integer = 0
        Dim capIndex As Integer = 0
        Dim sl_TabCapacitys As Generic.SortedList(Of Integer, Decimal) = New Generic.SortedList(Of Integer, Decimal)
        ' Every grid starts hidden. Only tabs that receive data are made visible again below.
        For gridNo As Integer = 0 To grids.Count - 1
            setVisibleTabPage(grids(gridNo), False)
            grids(gridNo).SuspendLayout()
        Next
        '能力はキーでソート不要(キャパテーブルの順番と同じ)
        For Each capacity As KeyValuePair(Of Integer, Decimal) In sl_Capacitys_single
            sl_TabCapacitys.Add(capacity.Key, capacity.Value)
            capIndex += 1
            ' A tab is filled each time 14 capacities build up. Example: with 30 ranks, grids 0
            ' and 1 get 14 each here, the remaining 2 go to grid 2 in the block after the loop,
            ' and grid 3 is left for DX kits.
            If capIndex >= _CapacityColumns Then
                setVisibleTabPage(grids(gridIndex), True)
                setTabPageText(grids(gridIndex), sl_TabCapacitys.ToList, False)
                setGridData(grids(gridIndex), dicIndoorUnitSingle, sl_UnitDevisions_single, sl_TabCapacitys)
                sl_TabCapacitys.Clear()
                capIndex = 0
                gridIndex += 1
                ' Once every grid is used, filling stops here. Any remaining capacities are not
                ' shown, and the other grid sections are skipped.
                If gridIndex > grids.Count - 1 Then
                    GoTo GridsLoaded
                End If
            End If
        Next

        ' Flushes the partial last tab. It is skipped when the count was an exact multiple of 14,
        ' because the loop already flushed and cleared the list.
        If capIndex > 0 Then
            setVisibleTabPage(grids(gridIndex), True)
            setTabPageText(grids(gridIndex), sl_TabCapacitys.ToList, False)
            setGridData(grids(gridIndex), dicIndoorUnitSingle, sl_UnitDevisions_single, sl_TabCapacitys)
            gridIndex += 1
            If gridIndex > grids.Count - 1 Then
                GoTo GridsLoaded
            End If
        End If

        ' Ranked DX kits use the same paging, with True passed to setTabPageText to mark the DX
        ' kit tabs.
        If dicIndoorUnitDxKit_.Any Then
            Dim dxcapIndex As Integer = 0
            Dim sl_TabCapacitys_DxKit As Generic.SortedList(Of Integer, Decimal) = New Generic.SortedList(Of Integer, Decimal)
            For Each capacity As KeyValuePair(Of Integer, Decimal) In sl_Capacitys_DxKit
                sl_TabCapacitys_DxKit.Add(capacity.Key, capacity.Value)
                dxcapIndex += 1
                If dxcapIndex >= _CapacityColumns Then
                    setVisibleTabPage(grids(gridIndex), True)
                    setTabPageText(grids(gridIndex), sl_TabCapacitys_DxKit.ToList, True)
                    setGridData(grids(gridIndex), dicIndoorUnitDxKit_, sl_UnitDivisions_DxKit, sl_TabCapacitys_DxKit)
                    sl_TabCapacitys_DxKit.Clear()
                    dxcapIndex = 0
                    gridIndex += 1
                    If gridIndex > grids.Count - 1 Then
                        GoTo GridsLoaded
                    End If
                End If
            Next

            If dxcapIndex > 0 Then
                setVisibleTabPage(grids(gridIndex), True)
                setTabPageText(grids(gridIndex), sl_TabCapacitys_DxKit.ToList, True)
                setGridData(grids(gridIndex), dicIndoorUnitDxKit_, sl_UnitDivisions_DxKit, sl_TabCapacitys_DxKit)
                gridIndex += 1
                If gridIndex > grids.Count - 1 Then
                    GoTo GridsLoaded
                End If
            End If
        End If

        ' Rank-0 DX kits go through the Dx variants of the tab and grid setters, which take the
        ' Decimal code-keyed capacity list. This is the last section, so its final flush does not
        ' advance gridIndex.
        If sl_UnitDevisions_DxKit_.Any Then
            Dim dxcapIndex As Integer = 0
            Dim sl_TabCapacitys_DxKit As Generic.SortedList(Of Decimal, Decimal) = New Generic.SortedList(Of Decimal, Decimal)
            For Each capacity As KeyValuePair(Of Decimal, Decimal) In sl_Capacitys_DxKit_
                sl_TabCapacitys_DxKit.Add(capacity.Key, capacity.Value)
                dxcapIndex += 1
                If dxcapIndex >= _CapacityColumns Then
                    setVisibleTabPage(grids(gridIndex), True)
                    setTabPageTextDx(grids(gridIndex), sl_TabCapacitys_DxKit.ToList)
                    setGridDataDx(grids(gridIndex), dicIndoorUnitDxKit, sl_UnitDevisions_DxKit_, sl_TabCapacitys_DxKit)
                    sl_TabCapacitys_DxKit.Clear()
                    dxcapIndex = 0
                    gridIndex += 1
                    If gridIndex > grids.Count - 1 Then
                        GoTo GridsLoaded
                    End If
                End If

            Next

            If dxcapIndex > 0 Then
                setVisibleTabPage(grids(gridIndex), True)
                setTabPageTextDx(grids(gridIndex), sl_TabCapacitys_DxKit.ToList)
                setGridDataDx(grids(gridIndex), dicIndoorUnitDxKit, sl_UnitDevisions_DxKit_, sl_TabCapacitys_DxKit)
            End If
        End If

GridsLoaded:
        ' All four inputs are cleared first, so whichever pipe length mode is not chosen below
        ' shows 0 instead of an earlier value.
        _autoFarthestNumericUpDown.Value = 0
        _manualMainNumericUpDown.Value = 0
        _manualBranchingNumericUpDown.Value = 0
        _manualIndoorunitNumericUpDown.Value = 0


        ' Any positive manual length selects manual mode, and the stored automatic farthest length
        ' is then not shown. Lengths are stored in base units and converted to the display unit
        ' set.
        If tubingSystem.ManualBranchngPipeLength > 0 OrElse _
           tubingSystem.ManualIndoorUnitConnectPipeLength > 0 OrElse _
           tubingSystem.ManualMainPipeLength > 0 Then
            _pipeLengthManualRadioButton.Checked = True

            'マニュアル入力が有った場合、オートの値は無視
            TextTools.SetNumValue(_manualMainNumericUpDown, _unitSet.BaseUnitToUnit(PhysicalUnitType.Length, tubingSystem.ManualMainPipeLength))
            TextTools.SetNumValue(_manualBranchingNumericUpDown, _unitSet.BaseUnitToUnit(PhysicalUnitType.Length, tubingSystem.ManualBranchngPipeLength))
            TextTools.SetNumValue(_manualIndoorunitNumericUpDown, _unitSet.BaseUnitToUnit(PhysicalUnitType.Length, tubingSystem.ManualIndoorUnitConnectPipeLength))
        Else
            _pipeLengthAutoRadioButton.Checked = True
            TextTools.SetNumValue(_autoFarthestNumericUpDown, _unitSet.BaseUnitToUnit(PhysicalUnitType.Length, tubingSystem.AutomaticFarthestPipeLength))
        End If


        ' A stored units-per-row outside the control's Minimum..Maximum range falls back to 8
        ' instead of being written directly, since assigning an out-of-range Value to a
        ' NumericUpDown throws.
        If _unitPerRowNumericUpDown.Minimum > tubingSystem.UnitPerLow OrElse _
           _unitPerRowNumericUpDown.Maximum < tubingSystem.UnitPerLow Then
            _unitPerRowNumericUpDown.Value = 8
        Else
            TextTools.SetNumValue(_unitPerRowNumericUpDown, tubingSystem.UnitPerLow)
        End If

        _totalC1FlexGrid.ResumeLayout()
        _outdoorunitC1FlexGrid.ResumeLayout()
        _indoorunitsC1FlexGrid.ResumeLayout()

        ' 合計能力の表示
        RefreshTotalCapacity()

        ' Preset systems swap the outdoor-unit and voltage groups for the type combo, placed at
        ' the outdoor group's top so it takes that slot. The combo lists None plus the preset unit
        ' types for this division, and the current unit type is preselected.
        If _useOuFreePreset Then
            'フリー入力＆室外機プリセットが定義されているシステムなら
            _ouSelectGroupBox.Hide()
            _ouSelectVoltageGroupBox.Hide()
            _typeGroup.Show()
            _typeGroup.Top = _ouSelectGroupBox.Top

            Me._typeCombo.Items.Clear()
            Me._typeCombo.Items.Add(UnitTypeKeys.None)
            For Each ut In FixedDatas.FreeCombiPresets.GetUnitTypes(tubingSystem.SystemDivisionKey)
                Me._typeCombo.Items.Add(ut)
            Next
            Me._typeCombo.SelectedItem = Me._preEfficiency

        Else

            'フリー入力＆室外機プリセットが定義されていないシステムなら
            _typeGroup.Hide()

            'OUタイプ選択
            _typeCombo.Items.Clear()
            ' These flags are gathered from the visible outdoor units of this division and region.
            ' They record whether a high-efficiency or free-cooling type exists, and which supply
            ' kinds exist: add for three-phase 200/220, age for single-phase, and460 for 460.
            Dim exist_HighEff_Outdoor As Boolean = False
            Dim exist_FreeCooling As Boolean = False

            Dim add As Boolean = False
            Dim age As Boolean = False
            Dim and460 As Boolean = False
            For Each outdoorunit In FixedDatas.OutdoorUnits
                If outdoorunit.HideFlag OrElse _
                   outdoorunit.DivisionKey <> tubingSystem.SystemDivisionKey OrElse _
                   Not outdoorunit.RegionKeys.Contains(_document.Properties.SecondRegion) Then
                    Continue For
                End If
                ' An outdoor unit with an empty Cycle list is treated as valid for every cycle.
                If outdoorunit.Cycle.Count <> 0 AndAlso Not outdoorunit.Cycle.Contains(_document.Properties.Cycle) Then
                    Continue For
                End If

                ' Which TypeEnum counts as high efficiency depends on the current type: 3 when it
                ' is Combination, 2 otherwise.
                If _preEfficiency = UnitTypeKeys.Combination Then
                    If outdoorunit.TypeEnum = 3 Then
                        exist_HighEff_Outdoor = True
                    End If
                Else
                    'Std、新Std、SMMS-c、SMMS-sはStdにする　コンビネーションは最低でも新Std
                    If outdoorunit.TypeEnum = 2 Then
                        exist_HighEff_Outdoor = True
                    End If
                End If


                If outdoorunit.TypeEnum = 6 Then
                    exist_FreeCooling = True
                End If

                '単相，3相，460の有無
                If outdoorunit.Voltage = 2 Then
                    '200/220
                    If outdoorunit.Phase = 0 Then
                        '3相
                        add = True
                    ElseIf outdoorunit.Phase = 1 Then
                        '単相
                        age = True
                    End If
                ElseIf outdoorunit.Voltage = 1 Then
                    '460
                    and460 = True
                End If
            Next

            '室外機タイプが選択可能な場合
            _ouSelectGroupBox.Visible = If(exist_HighEff_Outdoor, True, exist_FreeCooling)
            ' Only HighEfficiency selects the high-efficiency button. Every other current type, or
            ' having no selectable outdoor type, selects standard.
            If exist_HighEff_Outdoor OrElse exist_FreeCooling Then
                Select Case _preEfficiency
                    Case UnitTypeKeys.HighEfficiency, UnitTypeKeys.HighEfficiency
                        'コンビネーションもしくは高効率で、室外機がある
                        Me._highEffRadioButton.Checked = True

                    Case Else
                        'Standardで、室外機がある
                        Me._stdRadioButton.Checked = True

                End Select
            Else
                'Standard
                Me._stdRadioButton.Checked = True
            End If

            Me._autoSizeOptionKey = tubingSystem.AutosizeOptionKey

            ' AndAlso binds tighter than OrElse, so this is true when at least two of the three
            ' supply kinds exist. With only one kind there is no choice, and the voltage group is
            ' hidden.
            If add AndAlso age OrElse (add AndAlso and460) OrElse (age AndAlso and460) Then
                ' An undefined option defaults to 208/230 if three-phase units exist, otherwise to
                ' single phase. Example: if only single-phase and 460 units are present, the
                ' result is Age.
                If Me._autoSizeOptionKey = GlobalModule.AutoSizeOptionKey.Nodefine Then
                    If add Then
                        Me._autoSizeOptionKey = GlobalModule.AutoSizeOptionKey.V208_230
                    Else
                        Me._autoSizeOptionKey = GlobalModule.AutoSizeOptionKey.Age
                    End If
                End If

                ' Each radio button is shown only for a supply kind that exists, and the stored or
                ' defaulted key picks the checked one.
                Me._ouSelectVoltageGroupBox.Visible = True
                Me._autosize230VRadioButton.Visible = add
                Me._autosizeSinglePhaseRadioButton.Visible = age
                Me._autosize460VRadioButton.Visible = and460

                Select Case Me._autoSizeOptionKey
                    Case GlobalModule.AutoSizeOptionKey.V208_230
                        Me._autosize230VRadioButton.Checked = True
                    Case GlobalModule.AutoSizeOptionKey.Age
                        Me._autosizeSinglePhaseRadioButton.Checked = True
                    Case GlobalModule.AutoSizeOptionKey._460
                        Me._autosize460VRadioButton.Checked = True
                End Select
            Else
                Me._autoSizeOptionKey = GlobalModule.AutoSizeOptionKey.Nodefine
                Me._ouSelectVoltageGroupBox.Visible = False
            End If
        End If

        ' Runs after the type and voltage controls are set, so the outdoor unit display reflects
        ' those choices.
        RefreshOutdoorUnit()

        ' Pairs with the SuspendLayout calls at the start, which every GoTo path also reaches.
        For gridNo As Integer = 0 To grids.Count - 1
            grids(gridNo).ResumeLayout()
        Next

        tubingSystem = Nothing

    End Sub

    ''' <summary>
    ''' Handles the combo's Format event to show localized text from resource keys for None,
    ''' HighEfficiency, SpaceSaving and HighCapacity. Any other value keeps the default conversion.
    ''' </summary>
    Private Sub TypeComboFormat(ByVal sender As Object, ByVal e As System.Windows.Forms.ListControlConvertEventArgs) Handles _typeCombo.Format
        If TypeOf (e.ListItem) Is UnitTypeKeys Then
            Select Case CType(e.ListItem, UnitTypeKeys)
                Case UnitTypeKeys.None
                    e.Value = MyBase.getString("D0048F0007")
                Case UnitTypeKeys.HighEfficiency
                    e.Value = MyBase.getString("D0048F0008")
                Case UnitTypeKeys.SpaceSaving
                    e.Value = MyBase.getString("D0048F0009")
                Case UnitTypeKeys.HighCapacity
                    e.Value = MyBase.getString("D0048F0010")
            End Select
        End If
    End Sub

#End Region

End Class
