' Loads a tubing system's settings into the property dialog, merges imported floors and rooms into
' the dialog's grids, checks typed room values, and rebuilds the product list. LoadData_System
' copies document properties and the active system into the controls, choosing which controls
' apply by product. It also sets _hAmbient, which SetValueText later passes to every limit lookup,
' so the high-ambient state chosen at load affects validation. SetToGridFL must run before
' SetToGridRM: the first adds new floors to _activefloors and repoints incoming rooms at matching
' active floors, and the second builds the floor column's key-to-name map from _activefloors and
' drops any room floor not found there. Grids show values converted from base units, and parsed
' input is converted back to base units before storage.
Imports Belnedex.CadDrawing
Imports C1.Win.C1FlexGrid
Imports Belnedex.DrawingObjects

Imports System.Collections.Generic
Imports System.Text

Imports ACET.Spg
Imports ACET.Belnedex
Imports ACET.Sheet
Imports ACET.Function
Imports ACET.SystemDrawing.Model.Property
Imports ACET.SystemDrawing.Model.BelnedexModule


''' <summary>
''' プロパティダイアログ
''' </summary>
Partial Public Class FileProperty
    Inherits DialogBaseBase

    ' <summary>
    ' Ver.0.07e mod デフォルト値の計算を追加
    ' </summary>
    Private Function SetValueText(ByVal ValueText As String, ByRef SettingItem As Decimal, ByVal DefaultCols As RoomCols, ByVal UnitConversion As GlobalModule.PhysicalUnitType, ByVal RowIndex As Integer, ByVal ColIndex As Integer, ByRef eMessage As String, ByRef ePos As List(Of String)) As Boolean

        ' Parses one room cell's text into SettingItem in base units and returns False on failure.
        ' Failures go into eMessage and ePos instead of throwing, so a caller can gather every bad
        ' cell. There are three outcomes: empty text gives a default, numeric text is
        ' range-checked by column, and anything else is an error.
        Dim aRet As Boolean = True
        Dim aDec As Decimal = 0

        ' Empty text is not an error. Temperature columns get an initial room or intake
        ' temperature from GetInitRoomTemperature, with True selecting the intake-air columns.
        ' Every other column, e.g. Area, becomes 0.
        If ValueText = "" Then
            ' Ver.0.07e add デフォルト値の計算を追加 Start
            Select Case DefaultCols
                Case RoomCols.DBHeat, RoomCols.DB, RoomCols.WB 'Setting initial tempareture
                    SettingItem = Me.GetInitRoomTemperature(False, DefaultCols)
                Case RoomCols.AFADB_C, RoomCols.AFAWB, RoomCols.AFADB_H
                    SettingItem = Me.GetInitRoomTemperature(True, DefaultCols)
                Case Else
                    SettingItem = 0
            End Select

            ' Ver.0.07e add デフォルト値の計算を追加 End
        ElseIf Decimal.TryParse(ValueText, aDec) Then

            ' Limits start fully open, so columns without a case below (Area, Volume, the loads,
            ' Floor) accept any number that parses.
            Dim aIsRangeEntered As Boolean = True
            Dim temp_min As Decimal = Decimal.MinValue
            Dim temp_max As Decimal = Decimal.MaxValue

            Dim SysDiv As FixedSystemDivision = Me.GetSystemDivision()
            Dim OU As FixedOutdoorUnit = Me._activeSystem.GetTypicalFixedOutdoorUnit()
            Dim LO As LimitOverrides = Me._activeSystem.LimitOverrides
            Dim UnitSet As UnitSetting = Me._activeSystem.Document.UnitSetting

            ' Each temperature column asks for its own design condition's limits. These calls fill
            ' temp_min and temp_max in the base unit, and all of them pass _hAmbient as set by
            ' LoadData_System.
            Select Case DefaultCols
                Case RoomCols.DB
                    FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.IndoorDBCooling, 0, SysDiv, OU, LO, UnitSet, temp_min, temp_max, Me._hAmbient, 0, Nothing, False)
                Case RoomCols.WB
                    ' Indoor wet-bulb limits depend on the outdoor cooling dry bulb. The stored
                    ' value is used unless the condition tab is shown; then the value currently in
                    ' that numeric control wins, so unsaved edits there affect this check.
                    Dim db As Decimal = Me._activeSystem.OuterDesignCondition.DB.Cooling
                    If Me._propertyTab.TabPages.Contains(_conditionTabPage) Then
                        db = TextTools.GetNumValue(Me._outCoolDBNumeric, False)
                    End If

                    FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.IndoorWBCooling, db, SysDiv, OU, LO, UnitSet, temp_min, temp_max, Me._hAmbient, 0, Nothing, False)
                Case RoomCols.DBHeat
                    ' Only heating dry bulb passes the active system to the lookup; the other
                    ' columns pass Nothing.
                    FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.IndoorDBHeating, 0, SysDiv, OU, LO, UnitSet, temp_min, temp_max, Me._hAmbient, 0, Me._activeSystem, False)
                Case RoomCols.AFADB_C
                    FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.IntakeAirDBCooling, 0, SysDiv, OU, LO, UnitSet, temp_min, temp_max, Me._hAmbient, 0, Nothing, False)
                Case RoomCols.AFAWB
                    FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.IntakeAirWBCooling, 0, SysDiv, OU, LO, UnitSet, temp_min, temp_max, Me._hAmbient, 0, Nothing, False)
                Case RoomCols.AFADB_H
                    FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.IntakeAirDBHeating, 0, SysDiv, OU, LO, UnitSet, temp_min, temp_max, Me._hAmbient, 0, Nothing, False)

                    'Ver.1.25 JP64ok Add Start
                    If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.ApplyUTypeAFA_NewLogic Then
                        ' Under the new intake logic the limits are fetched a second time with the
                        ' control board count, so for this column the result of this call is what
                        ' the range check uses.
                        FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.IntakeAirDBHeating, 0, SysDiv, OU, LO, UnitSet, temp_min, temp_max, Me._hAmbient, Me._activeSystem.ControlBoardCount(False), Nothing, False)
                    End If
                    'Ver.1.25 JP64ok Add End
            End Select

            ' The limits are fetched in the base unit and converted to the display unit
            ' because aDec is compared exactly as typed. Only after it passes is the value
            ' converted back to the base unit for storage. Unbounded limits (Area, Volume, Load, Floor)
            ' stay unbounded: in Fahrenheit their conversion overflows.
            If temp_min <> Decimal.MinValue Then temp_min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, temp_min)
            ' For example, if the base unit is Celsius and the display is Fahrenheit, base limits
            ' of 10 and 30 become 50 and 86, and a typed 90 then fails the check below.
            If temp_max <> Decimal.MaxValue Then temp_max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, temp_max)

            ' The bounds are inclusive: a value equal to temp_min or temp_max passes.
            If aDec < temp_min OrElse aDec > temp_max Then
                aIsRangeEntered = False
            End If

            If aIsRangeEntered Then
                ' Conversion back to base units is chosen per column; Case Else covers every
                ' temperature column.
                Select Case DefaultCols
                    Case RoomCols.Area
                        ' Area and volume go through GetBaseArea and GetBaseVolume rather than
                        ' UnitSetting, and the result is forced to Decimal.
                        SettingItem = CDec(GetBaseArea(aDec))
                    Case RoomCols.Volume
                        SettingItem = CDec(GetBaseVolume(aDec))
                    Case RoomCols.LoadCool, RoomCols.LoadSens, RoomCols.LoadHeat
                        SettingItem = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Capacity, aDec)
                    Case RoomCols.Floor
                        SettingItem = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Length, aDec)
                    Case Else
                        SettingItem = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, aDec)
                End Select
            Else
                eMessage = Me.getString("D0061M0002")
                ' 2021/06/09 Add Start
                ePos.Add("Line " & (RowIndex + 1).ToString() & " Of " & (ColIndex + 1).ToString())
                ' 2021/06/09 Add End
                aRet = False
            End If
        Else
            ' Gives the same message and one-based position as the out-of-range case.
            eMessage = Me.getString("D0061M0002")
            ' 2021/06/09 Add Start
            ePos.Add("Line " & (RowIndex + 1).ToString() & " Of " & (ColIndex + 1).ToString())
            ' 2021/06/09 Add End
            aRet = False
        End If

        Return aRet

    End Function


    ''' <summary>
    ''' Merges a list of imported floors into _activefloors and the floors grid, and repoints the
    ''' imported rooms in tempRM at the floors they end up on. A floor is identified by name plus
    ''' elevation, and tempFL itself is changed in place.
    ''' </summary>
    Private Sub SetToGridFL(ByVal tempFL As List(Of Floor), ByRef tempRM As List(Of Room))
        'indexの大きいほうが重複の対象に選ばれる
        'tempFLにおいて名称と階高が、重複しないよう設定　重複の場合を""にする
        For i As Integer = 0 To tempFL.Count - 1
            ' Within tempFL the first occurrence is kept. For ("1F", 0), ("2F", 3), ("1F", 0), the
            ' third entry is blanked because it matches the first on both name and elevation.
            ' Entries that already have no name are skipped here and removed below.
            If tempFL(i).FloorName <> "" Then
                For j As Integer = i + 1 To tempFL.Count - 1
                    If tempFL(i).FloorName = tempFL(j).FloorName AndAlso tempFL(i).Elevation = tempFL(j).Elevation Then
                        tempFL(j).FloorName = ""
                    End If
                Next
            End If
        Next

        ' Removing from the end keeps the indexes of entries not yet visited valid.
        For i As Integer = tempFL.Count - 1 To 0 Step -1
            If tempFL(i).FloorName = "" Then
                tempFL.RemoveAt(i)
            End If
        Next

        For Each FL As Floor In tempFL
            If FL.FloorName <> "" Then
                Dim inList As Boolean = False
                For Each activeFL As Floor In _activefloors
                    ' A name-and-elevation match reuses the existing active floor. Rooms are
                    ' repointed before the name is cleared, because UpdateRoomListInfo matches
                    ' rooms on the imported floor's name.
                    If FL.FloorName = activeFL.FloorName And FL.Elevation = activeFL.Elevation Then
                        inList = True
                        UpdateRoomListInfo(FL, activeFL, tempRM)
                        FL.FloorName = ""
                        Exit For
                    ElseIf FL.Elevation = activeFL.Elevation Then
                        'アクティブフロアに同じ階高があったらエラーとする
                        inList = True
                        ' An elevation already taken by a differently named active floor rejects
                        ' the imported floor. Its rooms are not repointed and keep their imported
                        ' floor, which SetToGridRM clears unless that floor's key is found in
                        ' _activefloors.
                        FL.FloorName = ""
                        Exit For
                    End If
                Next

                ' A floor with no match of either kind is copied into a new active floor, and its
                ' rooms are repointed to it. A grid row is added showing its name and its
                ' elevation in the display length unit, with the floor object kept as the row's
                ' user data.
                If Not inList Then
                    Dim NFL As Floor = _activefloors.Add()
                    NFL.Import(FL)
                    UpdateRoomListInfo(FL, NFL, tempRM)

                    With _floorsGrid
                        .Rows.Add()
                        Dim i As Integer = .Rows.Count - 1
                        .Item(i, 1) = NFL.FloorName  '階名称
                        .Item(i, 2) = CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Length, NFL.Elevation)
                        .SetUserData(i, 1, NFL) 'Rowに係数の階オブジェクトをセット
                    End With
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Replaces the floor of every room in tempRM whose floor has the same name and elevation as
    ''' tFloor with oFloor. Rooms with no floor are left alone, and the Room objects are changed,
    ''' not the list.
    ''' </summary>
    Private Sub UpdateRoomListInfo(ByVal tFloor As Floor, ByVal oFloor As Floor, ByRef tempRM As List(Of Room))

        For Each rm As Room In tempRM
            If rm.Floor IsNot Nothing Then
                If rm.Floor.FloorName = tFloor.FloorName And rm.Floor.Elevation = tFloor.Elevation Then
                    rm.Floor = oFloor
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Adds each imported room to _activeRooms and appends a rooms-grid row for it.
    ''' </summary>
    Private Sub SetToGridRM(ByVal tempRM As List(Of Room))
        ' The Floor column stores a floor key and shows the matching name through this map.
        ' Dictionary.Add throws on a repeated key, so keys in _activefloors must be distinct.
        Dim Dic As New Dictionary(Of Integer, String)
        For Each FL As Floor In _activefloors
            Dic.Add(FL.Key, FL.FloorName)
        Next

        ' Declaring the column Integer lets the stored key match the map's Integer keys.
        Me._roomsGrid.Cols(RoomCols.Floor).DataType = GetType(Integer)
        Me._roomsGrid.Cols(RoomCols.Floor).DataMap = Dic

        For Each srcRoom As Room In tempRM
            Dim NRM As Room = _activeRooms.Add()
            ' The grid is filled from NRM, the imported copy, not from srcRoom, and NRM is the
            ' object kept on the row.
            NRM.Import(srcRoom)

            With _roomsGrid
                .Rows.Add()

                Dim i As Integer = .Rows.Count - 1
                .Item(i, RoomCols.Room) = NRM.RoomName ' 室番号
                ' A room whose floor key is not in _activefloors loses its floor in the model, and
                ' its Floor cell is not set.
                If NRM.Floor IsNot Nothing Then
                    If _activefloors.Contains(NRM.Floor.Key) Then
                        .Item(i, RoomCols.Floor) = NRM.Floor.Key   '階名称
                    Else
                        NRM.Floor = Nothing
                    End If
                End If
                ' Temperatures are shown in the display unit, but relative humidity is computed
                ' from the stored base-unit dry and wet bulbs, so it does not depend on the
                ' display unit.
                .Item(i, RoomCols.DB) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, NRM.CoolDB)
                .Item(i, RoomCols.RH) = _calcTemp.CalcRH(NRM.CoolDB, NRM.CoolWB, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)
                .Item(i, RoomCols.WB) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, NRM.CoolWB)
                .Item(i, RoomCols.DBHeat) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, NRM.HeatDB)
                .Item(i, RoomCols.AFADB_C) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, NRM.AFACDB)
                .Item(i, RoomCols.AFARH) = _calcTemp.CalcRH(NRM.AFACDB, NRM.AFACWB, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)
                .Item(i, RoomCols.AFAWB) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, NRM.AFACWB)
                .Item(i, RoomCols.AFADB_H) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, NRM.AFAHDB)
                .Item(i, RoomCols.Area) = GetUnitArea(NRM.Area)
                ' Each Area cell gets its own editor from MakeAreaNumEditor through a new cell
                ' style.
                .GetCellRange(i, RoomCols.Area).StyleNew.Editor = MakeAreaNumEditor()
                .Item(i, RoomCols.Volume) = GetUnitVolume(NRM.Volume)

                ' When ROTCheck is on, the load columns come from CalcRoomLoad for this row. The
                ' stored loads are shown only when it is off.
                If NRM.ROTCheck Then
                    Me.CalcRoomLoad(i, NRM)
                Else
                    .Item(i, RoomCols.LoadCool) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, NRM.LoadCooling)
                    .Item(i, RoomCols.LoadSens) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, NRM.LoadSensible)
                    .Item(i, RoomCols.LoadHeat) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, NRM.LoadHeating)
                End If

                .Item(i, RoomCols.ROT) = NRM.ROTCheck
                .SetUserData(i, 33, NRM)

            End With
        Next

    End Sub

    Public Property ChangedLC() As Boolean
        Get
            Return Me._ChangedLC
        End Get
        Set(ByVal value As Boolean)
            Me._ChangedLC = value
        End Set
    End Property

    Public Property ChangedIMS() As Boolean
        Get
            Return Me._ChangedIMS
        End Get
        Set(ByVal value As Boolean)
            Me._ChangedIMS = value
        End Set
    End Property

    ''' <summary>
    ''' IMSUnit クリア
    ''' </summary>
    Public Property RemovedIMS() As Boolean
        Get
            Return Me._RemovedIMS
        End Get
        Set(ByVal value As Boolean)
            Me._RemovedIMS = value
        End Set
    End Property

    ''' <summary>
    ''' Copies document properties and the active tubing system into the dialog's controls; nothing
    ''' happens unless the general tab page is present. _systemLoading stays True while controls are
    ''' set. Both flags are reset at the end, and the MultiSplit path clears _systemLoading itself
    ''' before returning early.
    ''' </summary>
    Private Sub LoadData_System()
        Dim HasCompatibleMixPMV As Boolean = False

        If Me._propertyTab.TabPages.Contains(Me._generalTabPage) Then
            ' The project fields are hidden here, but SaveData writes them back in this mode too.
            With Me.CurrentDocument.Properties
                Me._projectTitleTextBox.Text = .SubjectName
                LoadCycle()
                ' Calling the frequency radio handler directly applies its effects for the cycle
                ' just loaded, with no sender or event data.
                Me._50HzRadioBtn_CheckedChanged(Nothing, Nothing)
                LoadRegion()
                Me._refierenceNoTextBox.Text = .ReferenceNo
                Me._refierenceTextBox.Text = .ReferenceText
                Me._preparedTextBox.Text = .PreparedByText
                Me._revisonTextBox.Text = .RevisionText
            End With
            Dim aTubingSys As TubingSystem = Me._activeSystem
            Me._systemLoading = True
            ' An empty system name leaves the text box as it was.
            If aTubingSys.SystemName.Length > 0 Then
                Me._systemNameTextBox.Text = aTubingSys.SystemName
            End If
            Me._productComboBox.SelectedItem = aTubingSys.Product
            Select Case aTubingSys.Product
                Case ProductEnum.VRF
                    ' For VRF, every setting below, including clearing _systemLoading, is skipped
                    ' when the system has no division. The flag is then cleared at the end of the
                    ' method.
                    If Not Me._activeSystem.SystemDivision Is Nothing Then
                        ' The system type combo is filled and the current type loaded before the
                        ' checkboxes that depend on the division.
                        SetSystemTypeCombo()
                        LoadSystemType(Nothing)
                        SetCoolingOnlyEnabled(True)
                        Select Case Me._activeSystem.UnitType
                            Case UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency
                                Me._coolOnlyCheckBox.Checked = True
                            Case Else
                                Me._coolOnlyCheckBox.Checked = False
                        End Select
                        '20171010 ここから
                        '冷媒回収対応
                        '適用可能なシステム区分のみ処理及び表示
                        If IsRefrigerantSavingRegion() Then
                            ' Refrigerant saving is handled only for regions and divisions that
                            ' support it. For the SMMS_e divisions the checkbox mirrors the
                            ' division's subcategory and the SHRM_e flag is cleared. For SHRM_e it
                            ' mirrors the system's own flag, which is copied into
                            ' _refrigerantSaveForSHRMe. Unsupported divisions get both cleared.
                            If _refrigerantSavingDiv.Contains(aTubingSys.SystemDivision.SystemCategoryKey) Then
                                Select Case aTubingSys.SystemDivision.SystemCategoryKey
                                    Case SystemTypeKeys.SMMS_e, SystemTypeKeys.SMMS_e_SaveRefrigerant
                                        Me._RefrigerantSavingCheckBox.Checked = _activeSystem.SystemDivision.SystemSubCategoryKey = SystemSubCategoryKeys.RefrigerantSave
                                        Me._refrigerantSaveForSHRMe = False
                                    Case SystemTypeKeys.SHRM_e
                                        Me._RefrigerantSavingCheckBox.Checked = aTubingSys.RefrigerantSaveForSHRMe
                                        Me._refrigerantSaveForSHRMe = Me._RefrigerantSavingCheckBox.Checked
                                End Select
                            Else
                                Me._RefrigerantSavingCheckBox.Checked = False
                                Me._refrigerantSaveForSHRMe = False
                            End If
                        End If
                        '20171010 ここまで

                        'SMRMu Ver.0.10e Add Start
                        If Me._activeSystem.SystemDivision.IsSHRM_u Then
                            ' SHRM_u divisions do not use refrigerant saving: that box is
                            ' unchecked and hidden, and the pipe size-down box is shown with its
                            ' SHRM_u setting.
                            Me._RefrigerantSavingCheckBox.Checked = False
                            Me._RefrigerantSavingCheckBox.Hide()
                            Me._pipeSizeDownCheckBox.Show()
                            Me._pipeSizeDownCheckBox.Checked = aTubingSys.PipeSizeDown_SHRM_u
                        ElseIf PipeSizeDownVisibleControl() Then
                            ' Each division family keeps its own pipe size-down flag, so the
                            ' checkbox reads whichever applies: the U-type flag, the R32 Japan
                            ' flag, or the SMMS_e standard flag. When PipeSizeDownVisibleControl
                            ' is False the box is unchecked.
                            If PipeSizeDownVisible_Utype() Then
                                Me._pipeSizeDownCheckBox.Checked = aTubingSys.PipeSizedownSMMSu
                            Else
                                'JPN_R32
                                If GlobalModule.AllowPipeSizeDown_R32JP(aTubingSys.SystemDivision) Then
                                    Me._pipeSizeDownCheckBox.Checked = aTubingSys.PipeSizeDownR32JP
                                Else
                                    Me._pipeSizeDownCheckBox.Checked = aTubingSys.PipeSizeDownSMMSeSTD
                                End If
                            End If
                        Else
                            Me._pipeSizeDownCheckBox.Checked = False
                        End If
                        'SMRMu Ver.0.10e Add End

                        Me._antiCorrosionCheckBox.Checked = aTubingSys.AntiCorrosion
                        SetAntiCorrosionEnabled(True)

                        'Ver.1.25.0 JP64dxkit Add Start
                        If GlobalModule.SelectableDxRegion() Then
                            Me.RefreshDxCoilIFCombo()
                            Me.InitializeSelectDxKitCombo()
                        End If
                        'Ver.1.25.0 JP64dxkit Add End

                        If Me._activeSystem.SystemDivision.Is3way Then
                            ' Only three-way divisions load the FS unit choice.
                            Me._fsUnitComboBox.SelectedItem = aTubingSys.UseFsUnit
                        End If

                        'Ver.1.3.0 Renewal Japan Add Start
                        If CanRenewalMode() Then
                            ' Renewal mode is shown only when CanRenewalMode allows it; otherwise
                            ' it is unchecked and hidden.
                            Me._renewalModeCheckBox.Visible = True
                            Me._renewalModeCheckBox.Checked = aTubingSys.RenewalMode
                        Else
                            Me._renewalModeCheckBox.Checked = False
                            Me._renewalModeCheckBox.Visible = False
                        End If

                        ' Only the three listed mini renewal types check a box; any other value
                        ' leaves all three boxes as they were.
                        MiniRenewal_JPChecks()
                        Select Case aTubingSys.JPMini_RenewalType
                            Case JPMini_RenewalType.R410A
                                Me._renewalModeCheckBox_2.Checked = True
                            Case JPMini_RenewalType.OtherRef
                                Me._renewalModeCheckBox_3.Checked = True
                            Case JPMini_RenewalType.Custom
                                Me._renewalModeCheckBox_4.Checked = True
                        End Select
                        'Ver.1.3.0 Renewal Japan Add End

                        'Ver.1.30 DefaultSet Add Start
                        Me._leakDetectorCheck.Checked = Me._activeSystem.DefaultSet_LeakDetector
                        Me._batteryKitCheck.Checked = Me._activeSystem.DefaultSet_BattryKit
                        'Ver.1.30 DefaultSet Add End

                        'Ver.1.89 LegislationかどうかはLegislCompEN378で判定する Start
                        Me._legEN378Check.Checked = Me._activeSystem.LegislCompEN378
                        ' An EN378 compliance setting forces the toxicity box on. Only when
                        ' compliance is off is the stored toxicity flag loaded.
                        If Me._legEN378Check.Checked Then
                            Me._legEN378ToxCheck.Checked = True
                        Else
                            Me._legEN378ToxCheck.Checked = Me._activeSystem.LegislCompEN378_Tox
                        End If
                        'Ver.1.89 LegislationかどうかはLegislCompEN378で判定する End

                        Me._systemLoading = False
                    End If

                Case ProductEnum.LC, ProductEnum.SingleSplit
                    'For LC Loading
                    If aTubingSys.RefrigerantTypeROM = RefrigerantTypeKeys.R410A Then
                        ' LC and SingleSplit load refrigerant, phase, remote type and combination
                        ' as radio pairs. Any refrigerant other than R410A selects R32, and any
                        ' phase other than single selects three-phase.
                        Me._r410Radio.Checked = True
                    Else
                        Me._r32Radio.Checked = True
                    End If

                    If aTubingSys.PhazeType = PhaseKeys.SinglePhase Then
                        Me._singlePhaseRadio.Checked = True
                    Else
                        Me._threePhaseRadio.Checked = True
                    End If

                    If aTubingSys.LC_UseWireless Then
                        Me._lcRemoteWirelessRadio.Checked = True
                    Else
                        Me._lcRemoteWiredRadio.Checked = True
                    End If

                    If aTubingSys.LC_DifferCombi Then
                        Me._sys_LcCombiRadioDiffer.Checked = True
                    Else
                        Me._sys_LcCombiRadioNormal.Checked = True
                    End If

                    ' The type combo prefers the system's division when it is listed. A hidden
                    ' division is added to the list so it can still be shown. Otherwise the first
                    ' type is selected, if the list has any.
                    Dim SetTypeFlag As Boolean = True

                    If Me._activeSystem.SystemDivision IsNot Nothing Then
                        If Me._typeComboBox.Items.Contains(Me._activeSystem.SystemDivision) Then
                            Me._typeComboBox.SelectedItem = Me._activeSystem.SystemDivision
                            SetTypeFlag = False
                        ElseIf Me._activeSystem.SystemDivision.HideFlag Then
                            Me._typeComboBox.Items.Add(Me._activeSystem.SystemDivision)
                            Me._typeComboBox.SelectedItem = Me._activeSystem.SystemDivision
                            SetTypeFlag = False
                        End If
                    End If

                    If SetTypeFlag AndAlso Me._typeComboBox.Items.Count > 0 Then
                        '1つも適応できない場合には先頭のタイプを表示。
                        Me._typeComboBox.SelectedIndex = 0
                    End If


                    ' Unlike the VRF path, a cool-only unit here also sets _coolOnlyVisible.
                    Me.SetCoolingOnlyEnabled(True)
                    Select Case Me._activeSystem.UnitType
                        Case UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency
                            Me._coolOnlyCheckBox.Checked = True
                            Me._coolOnlyVisible = True
                        Case Else
                            Me._coolOnlyCheckBox.Checked = False
                    End Select
                    '20170420 LCのプロパティにチェックボックスを追加 START
                    Me._pipeSizeDownCheckBox.Checked = False
                    ' Pipe size-down is always off for these products, while anti-corrosion is
                    ' loaded from the system.
                    Me._antiCorrosionCheckBox.Checked = aTubingSys.AntiCorrosion
                    Me.SetAntiCorrosionEnabled(True)
                    '20170420 LCのプロパティにチェックボックスを追加 END

                    'Ver.1.25.0 JP64dxkit Add Start
                    If GlobalModule.SelectableDxRegion() Then
                        Me.InitializeSelectDxKitCombo()
                    End If
                    'Ver.1.25.0 JP64dxkit Add End

                    'LC Kind
                    Me.RefreshLCSplitGroup(True)
                    ' The split group is refreshed before the split kind is loaded. An LcType
                    ' outside the four cases leaves the radios as they were.
                    Select Case aTubingSys.LcType
                        Case LCType.SplitSingle
                            Me._lcSingleRadio.Checked = True
                        Case LCType.SplitTwin
                            Me._lcTwinRadio.Checked = True
                        Case LCType.SplitTriple
                            Me._lcTripleRadio.Checked = True
                        Case LCType.SplitDoubleTwin
                            Me._lcWTwinRadio.Checked = True
                    End Select
                    Me._systemLoading = False
                Case ProductEnum.MultiSplit
                    'For IMS Loading|PAC or PACEco
                    If aTubingSys.RefrigerantTypeROM = RefrigerantTypeKeys.R410A Then
                        ' MultiSplit loads the same refrigerant and phase pairs, turns pipe
                        ' size-down off and returns. Diversity, PMV kit, equivalent length, auto
                        ' size, high ambient and RMC settings below are therefore not loaded for
                        ' it.
                        Me._r410Radio.Checked = True
                    Else
                        Me._r32Radio.Checked = True
                    End If

                    If aTubingSys.PhazeType = PhaseKeys.SinglePhase Then
                        Me._singlePhaseRadio.Checked = True
                    Else
                        Me._threePhaseRadio.Checked = True
                    End If
                    Me.SetCoolingOnlyEnabled(True)
                    Select Case Me._activeSystem.UnitType
                        Case UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency
                            Me._coolOnlyCheckBox.Checked = True
                        Case Else
                            Me._coolOnlyCheckBox.Checked = False
                    End Select
                    '20170420 LCのプロパティにチェックボックスを追加 START
                    Me._pipeSizeDownCheckBox.Checked = False
                    Me.PipeSizeDownVisibleControl()
                    '20170420 LCのプロパティにチェックボックスを追加 END
                    Me._systemLoading = False
                    Return
            End Select

            'Ver.1.21.0 肯定否定を反転
            If Me._opLoad_forMe Then
                ' When _opLoad_forMe is set, the spin box shows the operational load. Otherwise it
                ' shows maximum building diversity, except for LC and RAC systems, which only
                ' disable the diversity checkbox and leave the spin box unchanged.
                TextTools.SetNumValue(Me._builDiversityUpDown, aTubingSys.OperationalLoad)
            Else
                If aTubingSys.IsLC OrElse aTubingSys.IsRAC Then
                    'skip setting values
                    Me._isUseMaxBuildingDivercityCheckBox.Enabled = False
                Else
                    Me._isUseMaxBuildingDivercityCheckBox.Enabled = True
                    ' A stored diversity above the control's Maximum is clamped: with a maximum of
                    ' 130 and a stored 150, the box shows 130.
                    If aTubingSys.MaximumBuildingDiversity > Me._builDiversityUpDown.Maximum Then
                        TextTools.SetNumValue(Me._builDiversityUpDown, Me._builDiversityUpDown.Maximum)
                    Else
                        TextTools.SetNumValue(Me._builDiversityUpDown, aTubingSys.MaximumBuildingDiversity)
                    End If
                    Me._isUseMaxBuildingDivercityCheckBox.Checked = aTubingSys.IsUseMaximumBuildingDiversity
                End If
            End If

            ' The PMV kit combo is set only if at least one indoor unit can connect a PMV with the
            ' selected division; otherwise it keeps its current item.
            If Me._typeComboBox.SelectedItem IsNot Nothing Then
                Dim s As FixedSystemDivision = Me.GetSystemDivision()
                If s IsNot Nothing Then
                    For Each iu In FixedDatas.IndoorUnits.Where(Function(iu1) iu1.ConnectablePMV(s))
                        If iu.ConnectablePMV(s) Then
                            HasCompatibleMixPMV = True
                            Exit For
                        End If
                    Next
                End If
            End If

            If HasCompatibleMixPMV Then
                If aTubingSys.PMVKitSeries = PmvSeriesKey.Series2 Then
                    ' Series2 selects item 2, and any other series selects item 3.
                    Me._pmvKitComboBox.SelectedItem = 2
                Else
                    Me._pmvKitComboBox.SelectedItem = 3
                End If
            End If

            TextTools.SetNumValue(Me._equivalentRatioUpDown, aTubingSys.EquivalentLengthRatio)

            ' LC and RAC systems hide auto size and load sharing. Other systems always show auto
            ' size, show load sharing only outside simple mode, and then load both values.
            If aTubingSys.IsLC OrElse aTubingSys.IsRAC Then
                Me._iuAutoSizeCheckBox.Hide()
                Me._loadSharingCheckBox.Hide()
            Else
                Me._iuAutoSizeCheckBox.Show()
                If RootConstants.IsSimpleMode Then
                    Me._loadSharingCheckBox.Hide()
                Else
                    Me._loadSharingCheckBox.Show()
                End If
                Me._iuAutoSizeCheckBox.Checked = aTubingSys.IndoorunitAutoSize
                Me._dataLoading = True
                Me._loadSharingCheckBox.Checked = aTubingSys.LoadSharing
                Me._dataLoading = False
            End If

            HighAmbientVisibleControl()

            ' _hAmbient and _hAmbientDivision are reset, then set from SelectHiAmbient.
            ' SetValueText passes _hAmbient to its limit lookups, so this choice changes which
            ' room temperatures are accepted.
            Me._hAmbient = False
            Me._hAmbientDivision = Nothing

            If _activeSystem.SelectHiAmbient Then

                Me._cmbDxKitDDC.SelectedItem = GlobalModule.DxkitDDCMode.HighAmbient
                Me._hAmbient = True
                Me._hAmbientDivision = aTubingSys.SystemDivision
            Else
                Me._cmbDxKitDDC.SelectedItem = GlobalModule.DxkitDDCMode.Standard
            End If

            aTubingSys = Nothing
            ' The RMC group is refreshed after all other system controls are set.
            Me.RefreshRMCGroup(False)

            Me._dataLoading = False
        End If
        ' This is reached whether or not the general tab exists, so both loading flags end False
        ' on every path that does not return early.
        Me._dataLoading = False
        Me._systemLoading = False
    End Sub


    ''' <summary>
    ''' Rebuilds the product combo for the current age selection, region and property mode. It keeps
    ''' the previously selected product when that product is still offered.
    ''' </summary>
    Private Sub RefreshProductCombo()
        ' The selection is read before Clear empties the list.
        Dim p As ProductEnum = Me.GetSelectProdct()
        Me._productComboBox.Items.Clear()

        'Add For Ver2.0 Sekkei-Man Connection

        'Not LogOn
        If (Me._ageCombo.SelectedIndex = -1 AndAlso CInt(CurrentDocument.AgeNumber) = 0) OrElse (Me._ageCombo.SelectedIndex >= 0 AndAlso Me._ageCombo.SelectedItem = GlobalModule.AgeNumber.TypeNew) Then
            'OnLine mode product combo

            Me._productComboBox.Items.Add(ProductEnum.VRF)
            ' Applies when no age is selected and the document age is 0, or when the new age type
            ' is selected. The list is then VRF plus whatever SetProductCBXList_LCRAC provides for
            ' the project's second-level region and frequency at the new age type.
            Dim rg As PrjRegInformation = Me.GetPrjRegionInformation()
            SetProductCBXList_LCRAC(rg.Region2nd, CType(rg.Frequency, CycleKeys), GlobalModule.AgeNumber.TypeNew)

        Else
            Dim rg As PrjRegInformation = Me.GetPrjRegionInformation()

            ' For other ages VRF is still first. Quotation and DragDrop add LC/RAC choices with
            ' the mixed age type, and any other mode offers VRF alone.
            Me._productComboBox.Items.Add(ProductEnum.VRF)
            'Ver.2.1.9 MultSplit IMS区分削除 Start
            Select Case _mode
                Case PropertyMode.Quotation
                    'Ver.2.1.5 MultiSplit 圧縮機容量区分 Start
                    Dim selectableLCRAC As Boolean = False
                    If rg.Region1st = GlobalModule.FirstRegionKeys.Japanese Then
                        selectableLCRAC = True
                    Else
                        selectableLCRAC = True
                    End If

                    If selectableLCRAC Then
                        SetProductCBXList_LCRAC(rg.Region2nd, CType(rg.Frequency, CycleKeys), GlobalModule.AgeNumber.Mixed0and1)
                    End If
                    'Ver.2.1.5 MultiSplit 圧縮機容量区分 End
                Case PropertyMode.DragDrop

                    SetProductCBXList_LCRAC(rg.Region2nd, CType(rg.Frequency, CycleKeys), GlobalModule.AgeNumber.Mixed0and1)
                    'Ver.2.1.5 MultiSplit 圧縮機容量区分 Start
                    If FixedDatas.OutdoorUnits.IMSUnits.Where(Function(iu) iu.HideFlag = False AndAlso iu.RegionKeys.Contains(CInt(rg.Region2nd)) AndAlso iu.Cycle.Contains(rg.Frequency) AndAlso FixedDatas.IMS_Combinations.UseableOutdoorUnit(iu.Key)).Any Then
                        ' MultiSplit is offered only in DragDrop mode. It also needs at least one
                        ' visible IMS outdoor unit that lists the project's region and frequency
                        ' and is usable in an IMS combination.
                        Me._productComboBox.Items.Add(ProductEnum.MultiSplit)
                    End If
                    'Ver.2.1.5 MultiSplit 圧縮機容量区分 End
            End Select
            'Ver.2.1.9 MultSplit IMS区分削除 End


        End If

        ' If the previous product is gone, index 0 is selected, which is VRF because it is always
        ' added first.
        If Me._productComboBox.Items.Contains(p) Then
            Me._productComboBox.SelectedItem = p
        Else
            Me._productComboBox.SelectedIndex = 0
        End If
    End Sub


End Class
