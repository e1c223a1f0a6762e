' Shows, for one TubingSystem at a time, how its indoor and outdoor unit capacities are corrected,
' and lets the user edit six cooling and heating special factors that feed that correction. The
' constructor copies each qualifying system of CurrentDocument into a private TubingSystems
' collection. It builds one tab per copy that has both indoor and outdoor units, and selects the
' tab that matches the document's active system. Tab switches, factor edits and the reset button
' write the factor controls into the selected copy, re-run its Calculation and rebuild both grids
' from the new results. The OK button copies the six factors back to the document's systems by key
' and recalculates them. The close button closes without doing so.
Imports System.Componentmodel
Imports System.Collections.Specialized
Imports System.Drawing.Drawing2D
Imports System.ComponentModel.Design
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command

Public Class SofteningFactorList
    Inherits DialogBaseBase

#Region "コントロール"

    ''' <summary>
    ''' Dialog arguments from the caller. They supply the active document used to pick the initial
    ''' tab, and the ImageManager used to draw unit images in both grids.
    ''' </summary>
    Private _root As IDialogArgs
    ''' <summary>
    ''' Working copies of the document's systems, built in the constructor. Tabs, grids and factor
    ''' edits all act on these copies, and saveData copies their factors back to the document's
    ''' systems by key.
    ''' </summary>
    Private _tubingSystems As TubingSystems

    ''' <summary>
    ''' Position of the selected tab among qualifying systems. A system qualifies when it is not
    ''' named "Central Controls", "Ventilators" or "ERV" and has both indoor and outdoor units. The
    ''' constructor counts it from -1, and the tab-changed handler compares it with SelectedIndex to
    ''' ignore notifications that change nothing.
    ''' </summary>
    Private _selectIndex As Integer = 0

    ''' <summary>
    ''' Background colours of the required-cooling, required-sensible and required-heating columns.
    ''' Cooling and sensible share the same blue.
    ''' </summary>
    Private _coolingColor As Color = Color.FromArgb(141, 180, 226)      '   8D B4E2
    Private _sensibleColor As Color = Color.FromArgb(141, 180, 226)      ' 　8D B4E2
    Private _heatingColor As Color = Color.FromArgb(230, 184, 183)      '   E6B8B7

    ''' <summary>
    ''' Alternating row backgrounds: rows with an even grid index get _rowColor1 and rows with an
    ''' odd index get _rowColor2.
    ''' </summary>
    Private _rowColor1 As Color = Color.FromArgb(204, 255, 255)
    Private _rowColor2 As Color = SystemColors.Window

    Private _copyIuList As New List(Of IndoorUnit)

    ''' <summary>
    ''' The copy shown in the selected tab, set by InitializeTab. It is still Nothing after the
    ''' first InitializeTab call only if no system qualified; in that case the constructor loads no
    ''' grid data.
    ''' </summary>
    Private _ActiveTs As TubingSystem = Nothing

    ''' <summary>
    ''' InitializeOuCellStyle creates these with the alternating row colours. DataLoad and
    ''' SetCellColorCorrected also use them as the plain background of type cells and
    ''' corrected-capacity cells.
    ''' </summary>
    Private _colType1 As CellStyle
    Private _colType2 As CellStyle

    ''' <summary>
    ''' Fan-speed cell styles come in pairs. The number is the count of speeds the unit model offers
    ''' (5, 3 or 2; 0 also serves models with 1). The suffix picks the even-row (_1) or odd-row (_2)
    ''' background. Both styles of a pair share one drop-down list and one data map.
    ''' </summary>
    Private _colFanSpeeds5_1 As CellStyle
    Private _colFanSpeeds5_2 As CellStyle
    Private _colFanSpeeds3_1 As CellStyle
    Private _colFanSpeeds3_2 As CellStyle
    Private _colFanSpeeds2_1 As CellStyle
    Private _colFanSpeeds2_2 As CellStyle
    Private _colFanSpeeds0_1 As CellStyle
    Private _colFanSpeeds0_2 As CellStyle

    ''' <summary>
    ''' _dtFanSpeedMap1 maps each FanSpeeds value to its display name, and _dtFanSpeedMap2 maps the
    ''' display name back to the value. Both cover every enum value.
    ''' </summary>
    Private _dtFanSpeedMap1 As ListDictionary
    Private _dtFanSpeedMap2 As ListDictionary

    ''' <summary>
    ''' Room lookups that RefreshRoomCombo rebuilds: map1 goes from room key to room name, map2 from
    ''' combo item index to Room, and map3 from room key to combo index. Each map also holds the "-
    ''' none -" entry at index 0.
    ''' </summary>
    Private _dtRoomMap1 As ListDictionary
    Private _dtRoomMap2 As ListDictionary
    Private _dtRoomMap3 As ListDictionary

    ''' <summary>
    ''' Floor lookups with the same three-way layout as the room maps, rebuilt by RefreshFloorCombo.
    ''' </summary>
    Private _dtFloorMap1 As ListDictionary
    Private _dtFloorMap2 As ListDictionary
    Private _dtFloorMap3 As ListDictionary

    ''' <summary>
    ''' _currentRow must hold the grid row being filled before RefrechFanSpeedCombo or
    ''' RefreshRoomCombo runs, because both methods read it to find their cell.
    ''' </summary>
    Private _currentCol As Integer = -1
    Private _currentRow As Integer = -1

    ''' <summary>変更があったかどうか</summary>
    Private _editFlag As Boolean = False

    ''' <summary>データロード中かどうか</summary>
    Private _dataLoading As Boolean = False

#End Region 'ユーザー変数定義

#Region "定数"

    ''' <summary>
    ''' Resource id of the window title. It is resolved through getString, like every other ID_
    ''' constant and literal id in this class.
    ''' </summary>
    Private Const ID_GAMEN_NAME As String = "D0072F0000"

    '<<<<Grid Header>>>>
    Private Const ID_SELECT As String = "D0019F0020"
    Private Const ID_NO As String = "D0039F0021"
    Private Const ID_IMAGE As String = "D0039F0040"
    Private Const ID_TYPE As String = "D0039F0022"
    Private Const ID_MODEL As String = "D0039F0023"
    Private Const ID_FAN_SPEED As String = "D0020F0020"
    Private Const ID_FLOOR As String = "D0039F0026"
    Private Const ID_ROOM As String = "D0039F0025"
    Private Const ID_NAME As String = "D0039F0024"
    Private Const ID_COOLING As String = "D0039F0005"
    Private Const ID_SENSIBLE As String = "D0005F0076"
    Private Const ID_HEATING As String = "D0039F0008"

    Private Const ID_INDOOR_UNITS As String = "D0039F0020"
    Private Const ID_REQUIREMENTS As String = "D0039F0038"
    Private Const ID_CORRECTED As String = "D0039F0039"

    ''' <summary>
    ''' Fan-speed names are looked up by this prefix followed by a four-digit counter. The counter
    ''' starts at ID_FAN_SPEED_ENUM_RIGHT and rises by one per FanSpeeds value. &amp;H103 is 259, so
    ''' the first enum value uses the prefix plus "0259", the second uses "0260", and so on.
    ''' </summary>
    Private Const ID_FAN_SPEED_ENUM_LEFT As String = "DO005O"
    Private Const ID_FAN_SPEED_ENUM_RIGHT As Integer = &H103


    ''' <summary>
    ''' Names under which cell styles are registered in each grid's style collection.
    ''' SetCellColorCorrected fetches the error styles back by these names.
    ''' </summary>
    Private Const STYLE_TYPE1 As String = "Type1"
    Private Const STYLE_TYPE2 As String = "Type2"

    Private Const STYLE_COOLING_ERROR As String = "CoolingError"
    Private Const STYLE_SENSIBLE_ERROR As String = "SensibleError"
    Private Const STYLE_HEATING_ERROR As String = "HeatingError"

    Private Const STYLE_FAN_SPEEDS_5_1 As String = "FanSpeeds5_1"
    Private Const STYLE_FAN_SPEEDS_5_2 As String = "FanSpeeds5_2"
    Private Const STYLE_FAN_SPEEDS_3_1 As String = "FanSpeeds3_1"
    Private Const STYLE_FAN_SPEEDS_3_2 As String = "FanSpeeds3_2"
    Private Const STYLE_FAN_SPEEDS_2_1 As String = "FanSpeeds2_1"
    Private Const STYLE_FAN_SPEEDS_2_2 As String = "FanSpeeds2_2"
    Private Const STYLE_FAN_SPEEDS_0_1 As String = "FanSpeeds0_1"
    Private Const STYLE_FAN_SPEEDS_0_2 As String = "FanSpeeds0_2"

    Private Const STYLE_ROOM1 As String = "Room1"
    Private Const STYLE_ROOM2 As String = "Room2"

    Private Const STYLE_COOLING As String = "Cooling"
    Private Const STYLE_SENSIBLE As String = "Sensible"
    Private Const STYLE_HEATING As String = "Heating"

    Private Const STYLE_ROW_STYLE_1 As String = "rowStyle1"
    Private Const STYLE_ROW_STYLE_2 As String = "rowStyle2"

    ''' <summary>
    ''' Display text of the "no floor / no room" entry. It is used as a map key in both the floor
    ''' maps and the room maps.
    ''' </summary>
    Private Const DEFAULT_ROOM As String = "- none -"

    ''' <summary>
    ''' Grey style for cells that do not apply and show "n/a". The constructor creates it before
    ''' DataLoad first runs. NextGrid steps over cells carrying it, and SetCellColorCorrected leaves
    ''' such cells as they are.
    ''' </summary>
    Private _disableStyle As CellStyle = Nothing

#End Region 'ユーザー定数定義

#Region "変数"

    ''' <summary>
    ''' Result of the active copy's Calculation, refreshed before every DataLoad and DataLoadOU.
    ''' DataLoad reads per-unit results from it by indoor unit key, and DataLoadOU reads the outdoor
    ''' results.
    ''' </summary>
    Private _calc As CalculationActualCapacity = Nothing

#End Region 'ユーザー変数定義

#Region "Form Initialize"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="root">ダイアログ表示定義オブジェクト</param>
    ''' <remarks>ec-, measure は Forms.MainWindow,
    ''' spg- は SystemDrawing.Forms.MainWindow を渡してください。</remarks>
    Public Sub New(root As IDialogArgs, document As Document, isDebug As Boolean)
        ' この宣言は、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _root = root
        ' CurrentDocument must be set here, before the copies are made and before the header code reads
        ' CurrentDocument.UnitSetting.
        CurrentDocument = document

        ' Copies are built from CurrentDocument, not from the caller's live systems. Systems
        ' flagged IsLC or IsRAC get no copy at all, so they never appear as tabs.
        _tubingSystems = New TubingSystems(CurrentDocument)

        For Each ts As TubingSystem In CurrentDocument.TubingSystems
            If Not ts.IsLC AndAlso Not ts.IsRAC Then
                ' The shared CustomSdoRoot is set from the original system's page root only for
                ' the duration of Add, and is cleared right after, so the value does not stay set
                ' for other code that creates systems.
                TubingSystem.CustomSdoRoot = TubingSystem.CreateSdoRoot(ts.SdoPage.Root)

                ' The copy keeps the original's key, which saveData later uses to find the
                ' matching document system.
                Dim tsNew As TubingSystem = _tubingSystems.Add(ts.Key)
                TubingSystem.CustomSdoRoot = Nothing

                tsNew.Import(ts, False, True, True)

                tsNew.Connection.RefreshConnections()
            End If
        Next

        Me.initializeWindow(Me)

        '-----------------------------------------------------
        '   ダイアログウインドウを開く
        '-----------------------------------------------------
        Dim stGamenName As String = Me.getString(ID_GAMEN_NAME)
        Me.Text = stGamenName


        ' Debug用処理
        If isDebug Then
            ' The debug button opens the actual-capacity dialog for the active copy. It is visible
            ' only when isDebug is set.
            Me._debugButton.Visible = True
        Else
            Me._debugButton.Visible = False
        End If

        ' Headers and named styles must exist before any row is loaded, because DataLoad and
        ' DataLoadOU assign those styles to cells and write data into the header layout these
        ' methods define.
        Me.InitializeGridHeader()
        Me.InitializeOUGridHeader()

        Me.InitializeCellStyle()
        Me.InitializeOuCellStyle()
        HighDpiInitialize.InitFlexGrid(_editListC1FlexGrid)
        HighDpiInitialize.InitFlexGrid(_ouC1FlexGrid)

        ' Indoor grid rows are 23 pixels high, and cell buttons show only while a cell is being
        ' edited. Editing starts with no extra options; RowColChange and Leave later switch to the
        ' fuller option set.
        _editListC1FlexGrid.Rows.DefaultSize = 23

        _editListC1FlexGrid.ShowButtons = ShowButtonsEnum.WhenEditing

        _editListC1FlexGrid.EditOptions = EditFlags.None

        ' Trace of the count: each non-LC, non-RAC system adds one, and the named group systems or
        ' systems lacking indoor or outdoor units take it back. With systems A (valid),
        ' "Ventilators", B (no indoor units) and C (valid, active), the count reads 0, 0, 0, 1 and
        ' stops at C, so the second tab is selected. If the active system is never matched, the
        ' count ends on the last qualifying system.
        Me._selectIndex = -1
        For Each ts As TubingSystem In _root.ActiveDocument.TubingSystems
            If ts.IsLC Then Continue For
            If ts.IsRAC Then Continue For

            _selectIndex += 1

            Select Case ts.Text
                Case "Central Controls", "Ventilators", "ERV"
                    _selectIndex -= 1
                    Continue For
                Case Else
                    If ts.OutdoorUnits.Count = 0 OrElse ts.IndoorUnits.Count = 0 Then
                        _selectIndex -= 1
                        Continue For
                    End If
                    If ts.Text = _root.ActiveDocument.ActiveSystem.Text Then
                        Exit For
                    End If
            End Select
        Next

        ' InitializeTab uses _selectIndex to choose _ActiveTs. It must therefore run after the
        ' index is counted and before DataLoadFactor, which reads _ActiveTs.
        Call InitializeTab()


        '----------------------

        Dim IUTempLimitMax As Decimal
        Dim IUTempLimitMin As Decimal
        Dim OUTempLimitMax As Decimal
        Dim OUTempLimitMin As Decimal
        Dim LiftTempLimitMax As Decimal
        Dim LiftTempLimitMin As Decimal

        ' 温度上限、下限設定(Cooling,Heating共通)
        IUTempLimitMax = Math.Min(30, FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.ReverseCorrectIUTemp))
        IUTempLimitMin = Math.Max(0, 0)
        OUTempLimitMax = Math.Min(30, FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.ReverseCorrectOUTemp))
        OUTempLimitMin = Math.Max(0, 0)
        LiftTempLimitMax = Math.Min(30, FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.ReverseCorrectLift))
        LiftTempLimitMin = Math.Max(0, 0)

        Me._tempIUCoolSpecialFactorNumericUpDown.Maximum = IUTempLimitMax
        Me._tempIUCoolSpecialFactorNumericUpDown.Minimum = IUTempLimitMin
        Me._tempOUCoolSpecialFactorNumericUpDown.Maximum = OUTempLimitMax
        Me._tempOUCoolSpecialFactorNumericUpDown.Minimum = OUTempLimitMin
        Me._liftIUCoolSpecialFactorNumericUpDown.Maximum = LiftTempLimitMax
        Me._liftIUCoolSpecialFactorNumericUpDown.Minimum = LiftTempLimitMin

        Me._tempIUHeatSpecialFactorNumericUpDown.Maximum = IUTempLimitMax
        Me._tempIUHeatSpecialFactorNumericUpDown.Minimum = IUTempLimitMin
        Me._tempOUHeatSpecialFactorNumericUpDown.Maximum = OUTempLimitMax
        Me._tempOUHeatSpecialFactorNumericUpDown.Minimum = OUTempLimitMin
        Me._liftIUHeatSpecialFactorNumericUpDown.Maximum = LiftTempLimitMax
        Me._liftIUHeatSpecialFactorNumericUpDown.Minimum = LiftTempLimitMin

        ' The six factor controls also get NumericUD_Leave for their Leave event. Their
        ' ValueChanged events are wired through the Handles clause of
        ' _softFactorNumericUpDown_ValueChanged.
        AddHandler Me._tempIUCoolSpecialFactorNumericUpDown.Leave, AddressOf NumericUD_Leave
        AddHandler Me._tempOUCoolSpecialFactorNumericUpDown.Leave, AddressOf NumericUD_Leave
        AddHandler Me._liftIUCoolSpecialFactorNumericUpDown.Leave, AddressOf NumericUD_Leave

        AddHandler Me._tempIUHeatSpecialFactorNumericUpDown.Leave, AddressOf NumericUD_Leave
        AddHandler Me._tempOUHeatSpecialFactorNumericUpDown.Leave, AddressOf NumericUD_Leave
        AddHandler Me._liftIUHeatSpecialFactorNumericUpDown.Leave, AddressOf NumericUD_Leave

        ' DataLoadFactor fills the factor controls while _dataLoading is set, so these initial
        ' values do not trigger a recalculation.
        Call DataLoadFactor()

        ' _disableStyle must exist before DataLoad, which gives it to "n/a" cells. Both grid loads
        ' are skipped when InitializeTab found no system to select.
        _disableStyle = Me._editListC1FlexGrid.Styles.Add("Disable")
        _disableStyle.BackColor = Color.LightGray
        _disableStyle.ForeColor = System.Drawing.SystemColors.ControlDarkDark

        If _ActiveTs IsNot Nothing Then
            _calc = _ActiveTs.Calculation
            Call DataLoad()
            Call DataLoadOU()
        End If

    End Sub

    ''' <summary>
    ''' グリッドヘッダの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitializeGridHeader()

        ' With Custom merging, only ranges added to MergedRanges span more than one cell. Header
        ' rows 0 to 2 hold the headings. Row 0 has the group titles: indoor units over columns
        ' 1–9, requirements over 10–12 and corrected values over 13–24. Row 1 has the column
        ' titles, and single-value columns span rows 1 and 2.
        _editListC1FlexGrid.AllowMerging = AllowMergingEnum.Custom

        Dim rg As CellRange

        '<<<<Grid Header>>>>
        rg = _editListC1FlexGrid.GetCellRange(1, 1)
        rg.Data = Me.getString(ID_SELECT)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(1, 2, 2, 2)
        rg.Data = Me.getString(ID_NO)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(1, 3, 2, 3)
        rg.Data = Me.getString(ID_IMAGE)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(1, 4, 2, 4)
        rg.Data = Me.getString(ID_TYPE)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(1, 5, 2, 5)
        rg.Data = Me.getString(ID_MODEL)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(1, 6, 2, 6)
        rg.Data = Me.getString(ID_FAN_SPEED)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(1, 7, 2, 7)
        rg.Data = Me.getString(ID_FLOOR)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(1, 8, 2, 8)
        rg.Data = Me.getString(ID_ROOM)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(1, 9, 2, 9)
        rg.Data = Me.getString(ID_NAME)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(1, 10, 2, 10)
        rg.Data = Me.getString(ID_COOLING)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(1, 11, 2, 11)
        rg.Data = Me.getString(ID_SENSIBLE)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(1, 12, 2, 12)
        rg.Data = Me.getString(ID_HEATING)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        ' The corrected-cooling title spans columns 13–16 in row 1, with four labels below it in
        ' row 2. These line up with SystemCols colTempCoolF through colCrCooling.
        rg = _editListC1FlexGrid.GetCellRange(1, 13, 1, 16)
        rg.Data = Me.getString(ID_COOLING)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(2, 13)
        rg.Data = Me.getString("D0072F0008")
        _editListC1FlexGrid.MergedRanges.Add(rg)
        rg = _editListC1FlexGrid.GetCellRange(2, 14)
        rg.Data = Me.getString("D0072F0010")
        _editListC1FlexGrid.MergedRanges.Add(rg)
        rg = _editListC1FlexGrid.GetCellRange(2, 15)
        rg.Data = Me.getString("D0072F0014")
        _editListC1FlexGrid.MergedRanges.Add(rg)
        rg = _editListC1FlexGrid.GetCellRange(2, 16)
        rg.Data = Me.getString("D0072F0012")
        _editListC1FlexGrid.MergedRanges.Add(rg)

        ' The corrected-sensible group covers columns 17–20, matching colRefSensF through
        ' colCrSensible.
        rg = _editListC1FlexGrid.GetCellRange(1, 17, 1, 20)
        rg.Data = Me.getString(ID_SENSIBLE)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(2, 17)
        rg.Data = Me.getString("D0072F0015")
        _editListC1FlexGrid.MergedRanges.Add(rg)
        rg = _editListC1FlexGrid.GetCellRange(2, 18)
        rg.Data = Me.getString("D0072F0016")
        _editListC1FlexGrid.MergedRanges.Add(rg)
        rg = _editListC1FlexGrid.GetCellRange(2, 19)
        rg.Data = Me.getString("D0072F0010")
        _editListC1FlexGrid.MergedRanges.Add(rg)
        rg = _editListC1FlexGrid.GetCellRange(2, 20)
        rg.Data = Me.getString("D0072F0012")
        _editListC1FlexGrid.MergedRanges.Add(rg)

        ' The corrected-heating group covers columns 21–24, matching colTempHeatF through
        ' colCrHeating.
        rg = _editListC1FlexGrid.GetCellRange(1, 21, 1, 24)
        rg.Data = Me.getString(ID_HEATING)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(2, 21)
        rg.Data = Me.getString("D0072F0008")
        _editListC1FlexGrid.MergedRanges.Add(rg)
        rg = _editListC1FlexGrid.GetCellRange(2, 22)
        rg.Data = Me.getString("D0072F0010")
        _editListC1FlexGrid.MergedRanges.Add(rg)
        rg = _editListC1FlexGrid.GetCellRange(2, 23)
        rg.Data = Me.getString("D0072F0014")
        _editListC1FlexGrid.MergedRanges.Add(rg)
        rg = _editListC1FlexGrid.GetCellRange(2, 24)
        rg.Data = Me.getString("D0072F0012")
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(0, 1, 0, 9)
        rg.Data = Me.getString(ID_INDOOR_UNITS)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(0, 10, 0, 12)
        ' The requirement and corrected group titles append the long name of the document's
        ' capacity unit, so CurrentDocument must already be set when this method runs.
        rg.Data = Me.getString(ID_REQUIREMENTS) & " (" & UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.GetUnitType(GlobalModule.PhysicalUnitType.Capacity)) & ")"
        _editListC1FlexGrid.MergedRanges.Add(rg)

        rg = _editListC1FlexGrid.GetCellRange(0, 13, 0, 24)
        rg.Data = Me.getString(ID_CORRECTED) & " (" & UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.GetUnitType(GlobalModule.PhysicalUnitType.Capacity)) & ")"
        _editListC1FlexGrid.MergedRanges.Add(rg)


    End Sub

    ''' <summary>
    ''' グリッドヘッダの初期化（OU)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitializeOUGridHeader()

        ' The outdoor grid uses the same scheme, with these differences: floor, room and
        ' requirement titles occupy only row 1. Cooling spans columns 13–17 with five sub-columns,
        ' sensible is the single column 18, and heating spans 19–24 with six sub-columns.
        _ouC1FlexGrid.AllowMerging = AllowMergingEnum.Custom

        Dim rg As CellRange

        '<<<<Grid Header>>>>
        rg = _ouC1FlexGrid.GetCellRange(1, 1)
        rg.Data = Me.getString(ID_SELECT)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(1, 2, 2, 2)
        rg.Data = Me.getString(ID_NO)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(1, 3, 2, 3)
        rg.Data = Me.getString(ID_IMAGE)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(1, 4, 2, 4)
        rg.Data = Me.getString(ID_TYPE)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(1, 5, 2, 5)
        rg.Data = Me.getString(ID_MODEL)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(1, 6, 2, 6)
        rg.Data = Me.getString(ID_FAN_SPEED)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(1, 7)
        rg.Data = Me.getString(ID_FLOOR)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(1, 8)
        rg.Data = Me.getString(ID_ROOM)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(1, 9, 2, 9)
        rg.Data = Me.getString(ID_NAME)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(1, 10)
        rg.Data = Me.getString(ID_COOLING)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(1, 11)
        rg.Data = Me.getString(ID_SENSIBLE)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(1, 12)
        rg.Data = Me.getString(ID_HEATING)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(1, 13, 1, 17)
        rg.Data = Me.getString(ID_COOLING)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        ' The row-2 sub-titles of the outdoor grid are written as plain cell data and are not
        ' added to MergedRanges.
        rg = _ouC1FlexGrid.GetCellRange(2, 13)
        rg.Data = Me.getString("D0072F0007")
        rg = _ouC1FlexGrid.GetCellRange(2, 14)
        rg.Data = Me.getString("D0072F0008")
        rg = _ouC1FlexGrid.GetCellRange(2, 15)
        rg.Data = Me.getString("D0072F0009")
        rg = _ouC1FlexGrid.GetCellRange(2, 16)
        rg.Data = Me.getString("D0072F0010")
        rg = _ouC1FlexGrid.GetCellRange(2, 17)
        rg.Data = Me.getString("D0072F0012")

        rg = _ouC1FlexGrid.GetCellRange(1, 18)
        rg.Data = Me.getString(ID_SENSIBLE)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(1, 19, 1, 24)
        rg.Data = Me.getString(ID_HEATING)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(2, 19)
        rg.Data = Me.getString("D0072F0007")
        rg = _ouC1FlexGrid.GetCellRange(2, 20)
        rg.Data = Me.getString("D0072F0008")
        rg = _ouC1FlexGrid.GetCellRange(2, 21)
        rg.Data = Me.getString("D0072F0009")
        rg = _ouC1FlexGrid.GetCellRange(2, 22)
        rg.Data = Me.getString("D0072F0010")
        rg = _ouC1FlexGrid.GetCellRange(2, 23)
        rg.Data = Me.getString("D0072F0011")
        rg = _ouC1FlexGrid.GetCellRange(2, 24)
        rg.Data = Me.getString("D0072F0012")

        rg = _ouC1FlexGrid.GetCellRange(0, 1, 0, 9)
        rg.Data = Me.getString("D0039F0013")
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(0, 10, 0, 12)
        rg.Data = Me.getString(ID_REQUIREMENTS) & " (" & UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.GetUnitType(GlobalModule.PhysicalUnitType.Capacity)) & ")"
        _ouC1FlexGrid.MergedRanges.Add(rg)

        rg = _ouC1FlexGrid.GetCellRange(0, 13, 0, 24)
        rg.Data = Me.getString(ID_CORRECTED) & " (" & UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.GetUnitType(GlobalModule.PhysicalUnitType.Capacity)) & ")"
        _ouC1FlexGrid.MergedRanges.Add(rg)

        ' The outdoor grid is display-only. Its value cells are filled by DataLoadOU and cannot be
        ' edited.
        _ouC1FlexGrid.AllowEditing = False

    End Sub
    ''' <summary>
    ''' セルスタイルの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeCellStyle()


        ' The error styles use the configured indoor error colours with white text.
        ' SetCellColorCorrected applies them when corrected capacity falls short of the
        ' requirement.
        Dim styleCoolingError As CellStyle = _editListC1FlexGrid.Styles.Add(STYLE_COOLING_ERROR)
        Dim styleSensibleError As CellStyle = _editListC1FlexGrid.Styles.Add(STYLE_SENSIBLE_ERROR)
        Dim styleHeatingError As CellStyle = _editListC1FlexGrid.Styles.Add(STYLE_HEATING_ERROR)

        styleCoolingError.BackColor = GlobalModule.SpgDrawingConfig.IuCoolErrorColor
        styleCoolingError.ForeColor = Color.White
        styleSensibleError.BackColor = GlobalModule.SpgDrawingConfig.IuSensErrorColor
        styleSensibleError.ForeColor = Color.White
        styleHeatingError.BackColor = GlobalModule.SpgDrawingConfig.IuHeatErrorColor
        styleHeatingError.ForeColor = Color.White

        ' -----------------------------------------
        ' Fan Speed style list
        Dim cbFanSpeeds5 As New ComboBox
        Dim cbFanSpeeds3 As New ComboBox
        Dim cbFanSpeeds2 As New ComboBox
        Dim cbFanSpeeds0 As New ComboBox

        Dim FanSpeeds_5 As New DataTable
        Dim FanSpeeds_3 As New DataTable
        Dim FanSpeeds_2 As New DataTable
        Dim FanSpeeds_0 As New DataTable

        Dim n As Decimal = ID_FAN_SPEED_ENUM_RIGHT

        Dim fanSpeedMap5 As New ListDictionary
        Dim fanSpeedMap3 As New ListDictionary
        Dim fanSpeedMap2 As New ListDictionary
        Dim fanSpeedMap0 As New ListDictionary

        _dtFanSpeedMap1 = New ListDictionary
        _dtFanSpeedMap2 = New ListDictionary

        ' Fan Speed 5
        FanSpeeds_5.Columns.Add("key", GetType(GlobalModule.FanSpeeds))
        FanSpeeds_3.Columns.Add("key", GetType(GlobalModule.FanSpeeds))
        FanSpeeds_2.Columns.Add("key", GetType(GlobalModule.FanSpeeds))
        FanSpeeds_5.Columns.Add("name", GetType(String))
        FanSpeeds_3.Columns.Add("name", GetType(String))
        FanSpeeds_2.Columns.Add("name", GetType(String))
        Dim dataRow As DataRow = Nothing
        Dim wkName As String
        ' Walks the FanSpeeds values in enum order. The 5-speed table takes every value, the
        ' 3-speed table every value except MediumPlus and LowPlus, and the 2-speed table only High
        ' and Low. Both lookup maps take every value. A repeated display name would make the Add
        ' into _dtFanSpeedMap2 throw, because ListDictionary rejects duplicate keys.
        For Each fan As GlobalModule.FanSpeeds In [Enum].GetValues(GetType(GlobalModule.FanSpeeds))
            wkName = GetString(ID_FAN_SPEED_ENUM_LEFT & n.ToString("0000"))
            n += 1

            '5段
            dataRow = FanSpeeds_5.NewRow()
            dataRow("key") = fan
            dataRow("name") = wkName
            FanSpeeds_5.Rows.Add(dataRow)

            '3段
            Select Case fan
                Case GlobalModule.FanSpeeds.MediumPlus
                Case GlobalModule.FanSpeeds.LowPlus
                Case Else
                    dataRow = FanSpeeds_3.NewRow()
                    dataRow("key") = fan
                    dataRow("name") = wkName
                    FanSpeeds_3.Rows.Add(dataRow)
            End Select

            '2段
            Select Case fan
                Case GlobalModule.FanSpeeds.High, GlobalModule.FanSpeeds.Low
                    dataRow = FanSpeeds_2.NewRow()
                    dataRow("key") = fan
                    dataRow("name") = wkName
                    FanSpeeds_2.Rows.Add(dataRow)
            End Select

            _dtFanSpeedMap1.Add(fan, wkName)
            _dtFanSpeedMap2.Add(wkName, fan)

        Next

        ' Each drop-down binds the enum value as ValueMember and the looked-up name as
        ' DisplayMember, and allows only list choices. The even-row and odd-row styles share the
        ' drop-down and differ only in BackColor.
        cbFanSpeeds5.DataSource = FanSpeeds_5
        cbFanSpeeds5.ValueMember = "key"
        cbFanSpeeds5.DisplayMember = "name"
        cbFanSpeeds5.DropDownStyle = ComboBoxStyle.DropDownList

        _colFanSpeeds5_1 = _editListC1FlexGrid.Styles.Add(STYLE_FAN_SPEEDS_5_1)
        _colFanSpeeds5_1.DataMap = fanSpeedMap5
        _colFanSpeeds5_1.Editor = cbFanSpeeds5
        _colFanSpeeds5_1.BackColor = _rowColor1

        _colFanSpeeds5_2 = _editListC1FlexGrid.Styles.Add(STYLE_FAN_SPEEDS_5_2)
        _colFanSpeeds5_2.DataMap = fanSpeedMap5
        _colFanSpeeds5_2.Editor = cbFanSpeeds5
        _colFanSpeeds5_2.BackColor = _rowColor2

        cbFanSpeeds3.DataSource = FanSpeeds_3
        cbFanSpeeds3.ValueMember = "key"
        cbFanSpeeds3.DisplayMember = "name"
        cbFanSpeeds3.DropDownStyle = ComboBoxStyle.DropDownList

        _colFanSpeeds3_1 = _editListC1FlexGrid.Styles.Add(STYLE_FAN_SPEEDS_3_1)
        _colFanSpeeds3_1.DataMap = fanSpeedMap3
        _colFanSpeeds3_1.Editor = cbFanSpeeds3
        _colFanSpeeds3_1.BackColor = _rowColor1

        _colFanSpeeds3_2 = _editListC1FlexGrid.Styles.Add(STYLE_FAN_SPEEDS_3_2)
        _colFanSpeeds3_2.DataMap = fanSpeedMap3
        _colFanSpeeds3_2.Editor = cbFanSpeeds3
        _colFanSpeeds3_2.BackColor = _rowColor2

        cbFanSpeeds2.DataSource = FanSpeeds_2
        cbFanSpeeds2.ValueMember = "key"
        cbFanSpeeds2.DisplayMember = "name"
        cbFanSpeeds2.DropDownStyle = ComboBoxStyle.DropDownList

        _colFanSpeeds2_1 = _editListC1FlexGrid.Styles.Add(STYLE_FAN_SPEEDS_2_1)
        _colFanSpeeds2_1.DataMap = fanSpeedMap2
        _colFanSpeeds2_1.Editor = cbFanSpeeds2
        _colFanSpeeds2_1.BackColor = _rowColor1

        _colFanSpeeds2_2 = _editListC1FlexGrid.Styles.Add(STYLE_FAN_SPEEDS_2_2)
        _colFanSpeeds2_2.DataMap = fanSpeedMap2
        _colFanSpeeds2_2.Editor = cbFanSpeeds2
        _colFanSpeeds2_2.BackColor = _rowColor2

        cbFanSpeeds0.DataSource = FanSpeeds_0
        cbFanSpeeds0.ValueMember = "key"
        cbFanSpeeds0.DisplayMember = "name"
        cbFanSpeeds0.DropDownStyle = ComboBoxStyle.DropDownList

        _colFanSpeeds0_1 = _editListC1FlexGrid.Styles.Add(STYLE_FAN_SPEEDS_0_1)
        _colFanSpeeds0_1.DataMap = fanSpeedMap0
        _colFanSpeeds0_1.Editor = cbFanSpeeds0
        _colFanSpeeds0_1.BackColor = _rowColor1

        _colFanSpeeds0_2 = _editListC1FlexGrid.Styles.Add(STYLE_FAN_SPEEDS_0_2)
        _colFanSpeeds0_2.DataMap = fanSpeedMap0
        _colFanSpeeds0_2.Editor = cbFanSpeeds0
        _colFanSpeeds0_2.BackColor = _rowColor2

        ' The floor and room maps start with only the "- none -" entry, which has key 0 and shows
        ' as an empty string. RefreshFloorCombo and RefreshRoomCombo later clear and refill these
        ' same maps.
        _dtFloorMap1 = New ListDictionary
        _dtFloorMap2 = New ListDictionary
        _dtFloorMap3 = New ListDictionary

        ' " - none - " は KEY=0
        Dim floorKey As Integer = 0
        _dtFloorMap1.Add(DEFAULT_ROOM, String.Empty)
        _dtFloorMap2.Add(floorKey, DEFAULT_ROOM)
        _dtFloorMap3.Add(DEFAULT_ROOM, floorKey)

        _dtRoomMap1 = New ListDictionary
        _dtRoomMap2 = New ListDictionary
        _dtRoomMap3 = New ListDictionary

        Dim roomKey As Integer = 0
        _dtRoomMap1.Add(DEFAULT_ROOM, String.Empty)
        _dtRoomMap2.Add(roomKey, DEFAULT_ROOM)
        _dtRoomMap3.Add(DEFAULT_ROOM, roomKey)


        ' One shared NumericUpDown edits all three required-capacity columns, with step 1, two
        ' decimals and a range of 0 to 9999. Its ValueChanged handler pushes each new value into
        ' the current grid cell, and its wheel handler moves one step per wheel event.
        Dim numericUpDown As New TextTools.NumericUpDownNoBeep

        numericUpDown.Increment = 1
        numericUpDown.Font = New Font("Arial", 9)
        numericUpDown.DecimalPlaces = 2
        numericUpDown.Minimum = 0
        numericUpDown.Maximum = 9999

        AddHandler numericUpDown.ValueChanged, AddressOf Me._numericUpDown_ValueChanged
        AddHandler numericUpDown.MouseWheel, AddressOf Me.Numeric_Mousewheel

        ' --------------------------------
        '　変更列のスタイル登録
        Dim cbrowStyleErv As CellStyle = _editListC1FlexGrid.Styles.Add(STYLE_COOLING)
        Dim txtrowStyleErv As CellStyle = _editListC1FlexGrid.Styles.Add(STYLE_SENSIBLE)
        Dim rdoFanrowStyleErv As CellStyle = _editListC1FlexGrid.Styles.Add(STYLE_HEATING)

        cbrowStyleErv.Editor = numericUpDown
        cbrowStyleErv.BackColor = _coolingColor
        txtrowStyleErv.Editor = numericUpDown
        txtrowStyleErv.BackColor = _sensibleColor
        rdoFanrowStyleErv.Editor = numericUpDown
        rdoFanrowStyleErv.BackColor = _heatingColor

        ' The column styles give the required columns their editor and colour. Every column from
        ' colRqCooling to colCrHeating (10–24) is right-aligned with format "0.00", so a numeric
        ' value such as 3.5 shows as "3.50".
        _editListC1FlexGrid.Cols(SystemCols.colRqCooling).Style = cbrowStyleErv
        _editListC1FlexGrid.Cols(SystemCols.colRqSensible).Style = txtrowStyleErv
        _editListC1FlexGrid.Cols(SystemCols.colRqHeating).Style = rdoFanrowStyleErv

        For Index As SystemCols = SystemCols.colRqCooling To SystemCols.colCrHeating
            _editListC1FlexGrid.Cols(Index).TextAlign = TextAlignEnum.RightCenter
            _editListC1FlexGrid.Cols(Index).Format = "0.00"
        Next

    End Sub

    ''' <summary>
    ''' セルスタイルの初期化（OU)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeOuCellStyle()

        ' Type1 and Type2 carry the alternating row colours. DataLoad and SetCellColorCorrected
        ' also use them on cells of the indoor grid.
        _colType1 = _ouC1FlexGrid.Styles.Add(STYLE_TYPE1)
        _colType1.BackColor = _rowColor1

        _colType2 = _ouC1FlexGrid.Styles.Add(STYLE_TYPE2)
        _colType2.BackColor = _rowColor2

        ' The same error styles are registered again on the outdoor grid, because each grid has
        ' its own style collection.
        Dim styleCoolingError As CellStyle = _ouC1FlexGrid.Styles.Add(STYLE_COOLING_ERROR)
        Dim styleSensibleError As CellStyle = _ouC1FlexGrid.Styles.Add(STYLE_SENSIBLE_ERROR)
        Dim styleHeatingError As CellStyle = _ouC1FlexGrid.Styles.Add(STYLE_HEATING_ERROR)

        styleCoolingError.BackColor = GlobalModule.SpgDrawingConfig.IuCoolErrorColor
        styleCoolingError.ForeColor = Color.White
        styleSensibleError.BackColor = GlobalModule.SpgDrawingConfig.IuSensErrorColor
        styleSensibleError.ForeColor = Color.White
        styleHeatingError.BackColor = GlobalModule.SpgDrawingConfig.IuHeatErrorColor
        styleHeatingError.ForeColor = Color.White

        ' The outdoor grid gets its own editor instance with the same settings as the indoor one,
        ' although AllowEditing is off on that grid.
        Dim numericUpDown As New TextTools.NumericUpDownNoBeep
        numericUpDown.Increment = 1
        numericUpDown.Font = New Font("Arial", 9)
        numericUpDown.DecimalPlaces = 2
        numericUpDown.Minimum = 0
        numericUpDown.Maximum = 9999

        AddHandler numericUpDown.ValueChanged, AddressOf Me._numericUpDown_ValueChanged
        AddHandler numericUpDown.MouseWheel, AddressOf Me.Numeric_Mousewheel

        ' --------------------------------
        '　変更列のスタイル登録
        Dim cbrowStyleErv As CellStyle = _ouC1FlexGrid.Styles.Add(STYLE_COOLING)
        Dim txtrowStyleErv As CellStyle = _ouC1FlexGrid.Styles.Add(STYLE_SENSIBLE)
        Dim rdoFanrowStyleErv As CellStyle = _ouC1FlexGrid.Styles.Add(STYLE_HEATING)

        cbrowStyleErv.Editor = numericUpDown
        cbrowStyleErv.BackColor = _coolingColor
        txtrowStyleErv.Editor = numericUpDown
        txtrowStyleErv.BackColor = _sensibleColor
        rdoFanrowStyleErv.Editor = numericUpDown
        rdoFanrowStyleErv.BackColor = _heatingColor

        _ouC1FlexGrid.Cols(SystemCols.colRqCooling).Style = cbrowStyleErv
        _ouC1FlexGrid.Cols(SystemCols.colRqSensible).Style = txtrowStyleErv
        _ouC1FlexGrid.Cols(SystemCols.colRqHeating).Style = rdoFanrowStyleErv

        For Index As OUCols = OUCols.colRqCooling To OUCols.colCrHeating
            _ouC1FlexGrid.Cols(Index).TextAlign = TextAlignEnum.RightCenter
            _ouC1FlexGrid.Cols(Index).Format = "0.00"
        Next

    End Sub
    ''' <summary>
    ''' システムタブの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeTab()

        ' The index is counted the same way the constructor counts _selectIndex, so the selected
        ' position matches the tab created for the active system when both count the same set of
        ' systems.
        Dim index As Integer = -1

        ' Both tab handlers are detached while pages are removed and inserted. This way the
        ' rebuild does not save factors through SelectedIndexChanging, and it does not re-enter
        ' SelectedTabChanged, which would call InitializeTab again.
        RemoveHandler C1DockingTab.SelectedTabChanged, AddressOf Me.C1DockingTab_SelectedTabChanged
        RemoveHandler C1DockingTab.SelectedIndexChanging, AddressOf Me.C1DockingTab_SelectedIndexChanging

        ' Every page except the designer's C1DockingTabPage is removed. The loop walks backwards
        ' so that each removal does not shift pages not yet visited.
        For i As Integer = Me.C1DockingTab.TabPages.Count - 1 To 0 Step -1
            If Not Me.C1DockingTabPage.Equals(Me.C1DockingTab.TabPages(i)) Then
                Me.C1DockingTab.TabPages.RemoveAt(i)
            End If
        Next

        For Each ts As TubingSystem In _tubingSystems
            index += 1
            Select Case ts.Text
                Case "Central Controls", "Ventilators", "ERV"
                    index -= 1
                    Continue For
                Case Else
                    If ts.OutdoorUnits.Count = 0 OrElse ts.IndoorUnits.Count = 0 Then
                        index -= 1
                        Continue For
                    End If
                    ' The designer page is reused for the selected system, and new pages are
                    ' inserted at their index. Example with three qualifying systems and index 1
                    ' selected: system 0's page is inserted at 0, pushing the designer page to 1.
                    ' System 1 takes the designer page, and system 2's page is inserted at 2, so
                    ' the tab order matches the system order.
                    Dim tp As C1DockingTabPage
                    If _selectIndex.Equals(index) Then
                        tp = Me.C1DockingTabPage
                        _ActiveTs = ts
                        tp.Text = _ActiveTs.Text
                    Else
                        tp = New C1DockingTabPage
                        tp.Text = ts.Text
                        Me.C1DockingTab.TabPages.Insert(index, tp)
                    End If
            End Select
        Next

        Me.C1DockingTab.SelectedIndex = _selectIndex
        Me.C1DockingTab.ScrollToSelectedTab()

        ' _ActiveTs is not reset at the start of this method. It is Nothing here only if no call
        ' has matched a system yet, and in that case all pages, including the designer page, are
        ' cleared.
        If _ActiveTs Is Nothing Then
            Me.C1DockingTab.TabPages.Clear()
        End If

        AddHandler C1DockingTab.SelectedTabChanged, AddressOf Me.C1DockingTab_SelectedTabChanged
        AddHandler C1DockingTab.SelectedIndexChanging, AddressOf Me.C1DockingTab_SelectedIndexChanging

    End Sub

    ''' <summary>
    ''' データのロード
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DataLoad()

        ' The grid is cut back to its fixed rows first, so every early exit leaves an empty grid
        ' rather than rows from the previously shown system.
        _editListC1FlexGrid.Rows.Count = _editListC1FlexGrid.Rows.Fixed

        If _ActiveTs Is Nothing Then Exit Sub

        Select Case _ActiveTs.Text
            Case "Central Controls", "Ventilators", "ERV"
                Exit Sub
            Case Else
                ' Rows are loaded only when the copy's text matches the selected tab's text; on a
                ' mismatch the grid stays empty.
                If Not _ActiveTs.Text.Equals(Me.C1DockingTab.SelectedTab.Text) Then
                    Exit Sub
                End If
        End Select

        If _ActiveTs.IndoorUnits.Count = 0 Then
            Exit Sub
        End If

        Dim isVisibleFloor As Boolean = False
        Dim isVisibleRoom As Boolean = False

        Dim rg As CellRange

        Dim cbTemp As ComboBox
        Dim mapTemp As ListDictionary

        ' In a Building floor structure, units whose FloorKey is not among the system's floors are
        ' removed from the working copy before any rows are built. The keys are collected first
        ' because the collection cannot change while it is being enumerated.
        If _ActiveTs.FloorStructure = GlobalModule.FloorStructureKey.Building Then

            If Not _ActiveTs.Floors Is Nothing AndAlso _ActiveTs.Floors.Count > 0 Then
                Dim removeKey As New List(Of Integer)
                For Each iu As IndoorUnit In _ActiveTs.IndoorUnits
                    If Not _ActiveTs.Floors.Contains(iu.FloorKey) Then
                        removeKey.Add(iu.Key)
                    End If
                Next
                For Each iukey As Integer In removeKey
                    _ActiveTs.IndoorUnits.Remove(iukey)
                Next
            End If
        End If

        Dim rowStyle1 As CellStyle = Me._editListC1FlexGrid.Styles.Add(STYLE_ROW_STYLE_1)
        Dim rowStyle2 As CellStyle = Me._editListC1FlexGrid.Styles.Add(STYLE_ROW_STYLE_2)
        Dim rowStyle As CellStyle = Nothing

        rowStyle1.BackColor = _rowColor1
        rowStyle2.BackColor = _rowColor2

        For Each iu As IndoorUnit In _ActiveTs.IndoorUnits

            ' One row is appended per indoor unit, so the row index `no` starts at the first
            ' non-fixed row. Its parity picks the alternating colour, and column 0 stores the unit
            ' key. Each cell is added to MergedRanges as a one-cell range.
            _editListC1FlexGrid.Rows.Add()
            Dim no As Integer = _editListC1FlexGrid.Rows.Count - 1

            If no Mod 2 = 0 Then
                rowStyle = rowStyle1
            Else
                rowStyle = rowStyle2
            End If

            rg = New CellRange

            _editListC1FlexGrid(no, 0) = iu.Key

            rg = _editListC1FlexGrid.GetCellRange(no, 1)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            rg.Data = False

            rg.Style = rowStyle


            rg = _editListC1FlexGrid.GetCellRange(no, 2)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            rg.Data = iu.UnitNumber
            rg.Style = rowStyle

            rg = _editListC1FlexGrid.GetCellRange(no, 3)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            ' The unit image comes from the unit's master when one exists, otherwise from its
            ' division. It is scaled into the cell on a window-coloured background.
            If iu.Master(False) IsNot Nothing Then
                rg.Image = _root.ImageManager.GetImage(iu.Master(False).ImageName)
            Else
                rg.Image = _root.ImageManager.GetImage(iu.MasterDivision.ImageName)
            End If
            rg.StyleNew.ImageAlign = ImageAlignEnum.Scale
            rg.StyleNew.BackColor = SystemColors.Window

            '機種
            rg = _editListC1FlexGrid.GetCellRange(no, 4)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            rg.Data = iu.MasterDivision.TypeName

            If no Mod 2 = 0 Then
                rg.Style = _colType1
            Else
                rg.Style = _colType2
            End If

            ' ***********************************************************************************
            ' 2011/09/16 コンボボックス再生成してイベントが発生されないよう対応 Start
            ' ***********************************************************************************

            cbTemp = New ComboBox
            mapTemp = New ListDictionary

            '型番
            rg = _editListC1FlexGrid.GetCellRange(no, 5)
            _editListC1FlexGrid.MergedRanges.Add(rg)

            RefreshModelCombo(cbTemp, mapTemp, iu.MasterDivision)

            ' The model cell shows the model name followed by its cooling capacity in display
            ' units, for example the model name then "(7.1" plus the capacity unit text ")".
            rg.Data = iu.Master(False).ModelName & " (" & Me.BtoDCapaText(iu.Master(False).CoolCapacity) & ")"

            If no Mod 2 = 0 Then
                rg.StyleNew.BackColor = _rowColor1
            Else
                rg.StyleNew.BackColor = _rowColor2
            End If

            rg.StyleNew.Editor = cbTemp
            rg.StyleNew.DataMap = mapTemp

            ' ***********************************************************************************
            ' 2011/09/16 コンボボックス再生成してイベントが発生されないよう対応 End
            ' ***********************************************************************************

            '風量
            rg = _editListC1FlexGrid.GetCellRange(no, 6)
            _editListC1FlexGrid.MergedRanges.Add(rg)

            ' _currentRow is set first because RefrechFanSpeedCombo finds its cell through it. The
            ' line after the call then sets the cell to the unit's own fan-speed name, replacing
            ' whatever RefrechFanSpeedCombo wrote.
            _currentRow = no
            RefrechFanSpeedCombo(iu.Master(False), iu.FanSpeed)
            rg.Data = _dtFanSpeedMap1(iu.FanSpeed)


            ' ***********************************************************************************
            ' 2011/09/16 コンボボックス再生成してイベントが発生されないよう対応 Start
            ' ***********************************************************************************
            cbTemp = New ComboBox


            '階
            rg = _editListC1FlexGrid.GetCellRange(no, 7)
            _editListC1FlexGrid.MergedRanges.Add(rg)

            ' RefreshFloorCombo clears and refills the shared _dtFloorMap maps for every row. All
            ' rows' floor DataMaps therefore point at the same dictionary, which holds the last
            ' fill.
            RefreshFloorCombo(_ActiveTs, cbTemp)
            ' ***********************************************************************************
            ' 2011/09/16 コンボボックス再生成してイベントが発生されないよう対応 End
            ' ***********************************************************************************

            If Not _ActiveTs.Floors Is Nothing AndAlso _ActiveTs.Floors.Count > 0 Then
                Dim fl As Floor = Nothing

                ' In a Building structure the floor is found by the unit's FloorKey. Otherwise the
                ' floor is that of the unit's room, and only when both the room and its floor
                ' exist.
                If _ActiveTs.FloorStructure = GlobalModule.FloorStructureKey.Building Then
                    fl = _ActiveTs.Floors(iu.FloorKey)
                Else
                    ' Room に紐づく Floor
                    If iu.Room IsNot Nothing AndAlso iu.Room.Floor IsNot Nothing Then
                        fl = iu.Room.Floor
                    End If
                End If

                If fl IsNot Nothing Then
                    rg.Data = _dtFloorMap1(fl.Key)
                    rg.UserData = fl
                Else
                    ' Fallback trace: _dtFloorMap2(0) is "- none -", and _dtFloorMap1("- none -")
                    ' is an empty string. The cell therefore shows blank, while UserData holds the
                    ' "- none -" text instead of a Floor.
                    rg.Data = _dtFloorMap1(_dtFloorMap2(0))
                    rg.UserData = _dtFloorMap2(0)
                End If

                If no Mod 2 = 0 Then
                    rg.StyleNew.BackColor = _rowColor1
                Else
                    rg.StyleNew.BackColor = _rowColor2
                End If

                rg.StyleNew.Editor = cbTemp

                rg.StyleNew.DataMap = Me._dtFloorMap1

            End If

            ' The floor and room columns become visible once the system has any floor or room. The
            ' flags are only ever switched on within one load.
            If Not _ActiveTs.Floors Is Nothing AndAlso _ActiveTs.Floors.Count > 0 Then
                isVisibleFloor = True
            End If

            ' ***********************************************************************************
            ' 2011/09/16 コンボボックス再生成してイベントが発生されないよう対応 Start
            ' ***********************************************************************************
            cbTemp = New ComboBox
            '部屋name
            rg = _editListC1FlexGrid.GetCellRange(no, 8)
            _editListC1FlexGrid.MergedRanges.Add(rg)

            RefreshRoomCombo(_ActiveTs, cbTemp)
            ' ***********************************************************************************
            ' 2011/09/16 コンボボックス再生成してイベントが発生されないよう対応 End
            ' ***********************************************************************************

            If Not iu.Room Is Nothing Then
                rg.Data = _dtRoomMap1(iu.Room.Key)
                rg.UserData = iu.Room
            Else
                ' Same fallback as for floors: the cell shows an empty string and UserData holds
                ' the "- none -" text rather than a Room.
                rg.Data = _dtRoomMap1(_dtRoomMap2(0))
                rg.UserData = _dtRoomMap2(0)
            End If

            If no Mod 2 = 0 Then
                rg.StyleNew.BackColor = _rowColor1
            Else
                rg.StyleNew.BackColor = _rowColor2
            End If


            rg.StyleNew.Editor = cbTemp

            ' ---------------------------------------
            ' DataMapの上書きをしないと、小画面で一旦保存後に
            ' 開きなおしたときに一旦Defaultでも十分な画面が
            ' 開かれるのに表示がDefaultになっていない
            ' ---------------------------------------
            rg.StyleNew.DataMap = Me._dtRoomMap1

            If Not _ActiveTs.Rooms Is Nothing AndAlso _ActiveTs.Rooms.Count > 0 Then
                isVisibleRoom = True
            End If

            '名前
            rg = _editListC1FlexGrid.GetCellRange(no, 9)
            _editListC1FlexGrid.MergedRanges.Add(rg)

            rg.Data = iu.UnitName
            rg.Style = rowStyle

            ' When the unit is in a room, required values come from the room's loads; otherwise
            ' they come from the unit's own required values. Both are converted from base units to
            ' the document's capacity unit.
            If iu.Room IsNot Nothing Then

                '必要能力	cool
                rg = _editListC1FlexGrid.GetCellRange(no, 10)
                _editListC1FlexGrid.MergedRanges.Add(rg)
                rg.Data = CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, iu.Room.LoadCooling)

                '必要能力	sensible
                rg = _editListC1FlexGrid.GetCellRange(no, 11)
                _editListC1FlexGrid.MergedRanges.Add(rg)

                ' Required sensible shows "n/a" with the disable style when NochekSenesible is
                ' set. Required heating does the same below when the unit IsCoolingOnly.
                If iu.NochekSenesible Then
                    rg.Style = _disableStyle
                    rg.Data = "n/a"
                Else
                    rg.Data = CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, iu.Room.LoadSensible)
                End If

                '必要能力	heating
                rg = _editListC1FlexGrid.GetCellRange(no, 12)
                _editListC1FlexGrid.MergedRanges.Add(rg)

                If iu.IsCoolingOnly Then
                    rg.Style = _disableStyle
                    rg.Data = "n/a"
                Else
                    rg.Data = CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, iu.Room.LoadHeating)
                End If
            Else
                '必要能力	cool
                rg = _editListC1FlexGrid.GetCellRange(no, 10)
                _editListC1FlexGrid.MergedRanges.Add(rg)
                rg.Data = CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, iu.RequiredCooling)

                '必要能力	sensible
                rg = _editListC1FlexGrid.GetCellRange(no, 11)
                _editListC1FlexGrid.MergedRanges.Add(rg)
                If iu.NochekSenesible Then
                    rg.Style = _disableStyle
                    rg.Data = "n/a"
                Else
                    rg.Data = CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, iu.RequiredSensible)
                End If

                '必要能力	heating
                rg = _editListC1FlexGrid.GetCellRange(no, 12)
                _editListC1FlexGrid.MergedRanges.Add(rg)
                If iu.IsCoolingOnly Then
                    rg.Style = _disableStyle
                    rg.Data = "n/a"
                Else
                    rg.Data = CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, iu.RequiredHeating)
                End If

            End If

            Dim result As CalculationActualCapacity.calcIUResult

            ' Cooling results are fetched by unit key. Column 15 is corrected over capability
            ' capped at 1: corrected 2.7 over capability 3.0 gives "0.90000", while 3.3 over 3.0
            ' shows "1.00000". Factors are written as five-decimal text.
            result = _calc.Result_Cool(iu.Key)
            '補正V	冷房	TOTAL	計算値  室内温度補正係数 
            rg = _editListC1FlexGrid.GetCellRange(no, 13)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            rg.Data = result.室内温度Factor.ToString("0.00000")
            rg.Style = rowStyle

            '補正V	冷房	TOTAL	計算値  配管補正係数（能力）
            rg = _editListC1FlexGrid.GetCellRange(no, 14)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            rg.Data = result.配管Factor.ToString("0.00000")
            rg.Style = rowStyle

            '補正V	冷房	TOTAL	計算値  室内機能力補正係数
            rg = _editListC1FlexGrid.GetCellRange(no, 15)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            rg.Data = Math.Min(1D, result.iu.CorrectedCooling / result.iu.CapabilityCooling).ToString("0.00000")
            rg.Style = rowStyle

            '補正V	冷房	TOTAL	Actual Capacity
            rg = _editListC1FlexGrid.GetCellRange(no, 16)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            ' The actual cooling capacity is shown as BaseUnitToUnitText of the unit's corrected
            ' cooling value in the document's capacity unit.
            rg.Data = _ActiveTs.Document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, iu.CorrectedCooling, False, False)
            rg.Style = rowStyle

            '補正V	冷房	顕熱	計算値  SH 
            rg = _editListC1FlexGrid.GetCellRange(no, 17)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            rg.Data = result.SH算出_冷房顕熱負荷.ToString("0.00000")
            rg.Style = rowStyle

            '補正V	冷房	顕熱	計算値 風量補正係数
            rg = _editListC1FlexGrid.GetCellRange(no, 18)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            rg.Data = result.FanSensibleFactor.ToString("0.00000")
            rg.Style = rowStyle

            '補正V	冷房	顕熱	計算値 配管補正係数 (SH )
            rg = _editListC1FlexGrid.GetCellRange(no, 19)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            ' Column 19 repeats the same pipe factor shown in column 14.
            rg.Data = result.配管Factor.ToString("0.00000")
            rg.Style = rowStyle

            '補正V	冷房	顕熱	Actual SH
            rg = _editListC1FlexGrid.GetCellRange(no, 20)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            If iu.NochekSenesible Then
                rg.Style = _disableStyle
                rg.Data = "n/a"
            Else
                rg.Data = _ActiveTs.Document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, iu.CorrectedSensible, False, False)
                rg.Style = rowStyle
            End If

            ' result is replaced by the heating results for the same unit key. Columns 21–24
            ' follow the cooling layout.
            result = _calc.Result_Heat(iu.Key)
            '補正V	暖房	TOTAL	計算値  室内温度補正係数 
            rg = _editListC1FlexGrid.GetCellRange(no, 21)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            rg.Data = result.室内温度Factor.ToString("0.00000")
            rg.Style = rowStyle

            '補正V	暖房	TOTAL	計算値  配管補正係数（能力）
            rg = _editListC1FlexGrid.GetCellRange(no, 22)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            rg.Data = result.配管Factor.ToString("0.00000")
            rg.Style = rowStyle

            '補正V	暖房	TOTAL	計算値  室内機能力補正係数
            rg = _editListC1FlexGrid.GetCellRange(no, 23)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            ' A unit with no heating capability (cooling-only) has no ratio and shows "-".
            If result.iu.CapabilityHeating <> 0 Then
                rg.Data = Math.Min(1D, result.iu.CorrectedHeating / result.iu.CapabilityHeating).ToString("0.00000")
            Else
                rg.Data = "-"
            End If
            rg.Style = rowStyle

            '補正V	暖房	TOTAL	Actual Capacity
            rg = _editListC1FlexGrid.GetCellRange(no, 24)
            _editListC1FlexGrid.MergedRanges.Add(rg)
            If iu.IsCoolingOnly Then
                rg.Style = _disableStyle
                rg.Data = "n/a"
            Else
                rg.Data = _ActiveTs.Document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, iu.CorrectedHeating, False, False)
                rg.Style = rowStyle
            End If

            ' SetCellColorCorrected runs last, after the "n/a" cells have received _disableStyle,
            ' because it reads those styles to decide which corrected cells to colour.
            SetCellColorCorrected(iu, no)

        Next

        _editListC1FlexGrid.Cols(SystemCols.colIuFloor).Visible = isVisibleFloor
        _editListC1FlexGrid.Cols(SystemCols.colIuRoom).Visible = isVisibleRoom

        ' Fresh-air system divisions hide both sensible columns, and cooling-only unit types hide
        ' both heating columns. The other branches show them again, because the same grid is
        ' reused across tabs.
        If _ActiveTs.SystemDivision IsNot Nothing AndAlso _ActiveTs.SystemDivision.IsFreshAir Then
            _editListC1FlexGrid.Cols(SystemCols.colRqSensible).Visible = False
            _editListC1FlexGrid.Cols(SystemCols.colCrSensible).Visible = False
        Else
            _editListC1FlexGrid.Cols(SystemCols.colRqSensible).Visible = True      '必要能力	sensible
            _editListC1FlexGrid.Cols(SystemCols.colCrSensible).Visible = True
        End If

        Select Case _ActiveTs.UnitType
            Case UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency
                _editListC1FlexGrid.Cols(SystemCols.colRqHeating).Visible = False  '必要能力	heating
                _editListC1FlexGrid.Cols(SystemCols.colCrHeating).Visible = False
            Case Else
                _editListC1FlexGrid.Cols(SystemCols.colRqHeating).Visible = True  '必要能力	heating
                _editListC1FlexGrid.Cols(SystemCols.colCrHeating).Visible = True
        End Select

        'グリッド列幅整形
        Dim Width As Integer = Me.getGridWidth()
        ' The form only grows: it widens to the grid width plus 20 when it is narrower, and it
        ' never shrinks.
        If Me.Width < Width Then
            Me.Width = Width + 20
        End If
    End Sub

    ''' <summary>
    ''' OUデータのロード
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DataLoadOU()

        ' DataLoadOU uses the same guards as DataLoad. The outdoor grid always gets exactly one
        ' data row, numbered 1, summarising the whole system.
        _ouC1FlexGrid.Rows.Count = _ouC1FlexGrid.Rows.Fixed

        If _ActiveTs Is Nothing Then Exit Sub

        Select Case _ActiveTs.Text
            Case "Central Controls", "Ventilators", "ERV"
                Exit Sub
            Case Else
                If Not _ActiveTs.Text.Equals(Me.C1DockingTab.SelectedTab.Text) Then
                    Exit Sub
                End If
        End Select

        If _ActiveTs.IndoorUnits.Count = 0 Then
            Exit Sub
        End If

        Dim rowStyle1 As CellStyle = Me._ouC1FlexGrid.Styles.Add(STYLE_ROW_STYLE_1)
        Dim rowStyle2 As CellStyle = Me._ouC1FlexGrid.Styles.Add(STYLE_ROW_STYLE_2)
        Dim rowStyle As CellStyle = Nothing

        rowStyle1.BackColor = _rowColor1
        rowStyle2.BackColor = _rowColor2

        _ouC1FlexGrid.Rows.Add()
        Dim no As Integer = _ouC1FlexGrid.Rows.Count - 1

        rowStyle = rowStyle1


        Dim rg As CellRange = New CellRange

        _ouC1FlexGrid(no, 0) = 1

        rg = _ouC1FlexGrid.GetCellRange(no, 2)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        rg.Data = 1
        rg.Style = rowStyle

        '　イメージ
        rg = _ouC1FlexGrid.GetCellRange(no, 3)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        ' The set outdoor unit is preferred for the image, division name and model name. Otherwise
        ' the first of OutdoorUnits is used, and these cells stay empty when that list is empty.
        If _ActiveTs.SetOutdoorUnit IsNot Nothing Then
            rg.Image = _root.ImageManager.GetImage(_ActiveTs.SetOutdoorUnit.ImageName)
        Else
            If 0 < _ActiveTs.OutdoorUnits.Count Then
                rg.Image = _root.ImageManager.GetImage(_ActiveTs.OutdoorUnits.First.Master.ImageName)
            End If
        End If
        rg.StyleNew.ImageAlign = ImageAlignEnum.Scale
        rg.StyleNew.BackColor = SystemColors.Window

        '機種
        rg = _ouC1FlexGrid.GetCellRange(no, 4)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        rg.StyleNew.BackColor = _rowColor1
        If _ActiveTs.SetOutdoorUnit IsNot Nothing Then
            rg.Data = _ActiveTs.SetOutdoorUnit.Division.DivisionName
        Else
            If 0 < _ActiveTs.OutdoorUnits.Count Then
                rg.Data = _ActiveTs.OutdoorUnits.First.Master.Division.DivisionName
            End If
        End If

        '型番
        rg = _ouC1FlexGrid.GetCellRange(no, 5)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        rg.StyleNew.BackColor = _rowColor1
        If _ActiveTs.SetOutdoorUnit IsNot Nothing Then
            Dim modelName As String = String.Empty
            ' The model name taken from the set unit follows the system's AntiCorrosion setting.
            modelName = _ActiveTs.SetOutdoorUnit.ModelName(_ActiveTs.AntiCorrosion)
            rg.Data = modelName
        Else
            If 0 < _ActiveTs.OutdoorUnits.Count Then
                rg.Data = _ActiveTs.OutdoorUnits.First.GetModelName()
            End If
        End If

        '名前
        rg = _ouC1FlexGrid.GetCellRange(no, 9)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        rg.Data = _ActiveTs.OutdoorUnits.First.DetailName
        rg.Style = rowStyle

        rg = _ouC1FlexGrid.GetCellRange(no, 13)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        ' Columns 13–16 show FinalDiversityFactor, IT_Factor, ODB_Factor and Pipe_Factor of
        ' ResultOU_Cool to five decimals. Column 17 shows the corrected outdoor cooling capacity
        ' with the cooling colour style. Column 18 is left empty.
        rg.Data = _calc.ResultOU_Cool.FinalDiversityFactor.ToString("0.00000")
        rg.Style = rowStyle

        rg = _ouC1FlexGrid.GetCellRange(no, 14)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        rg.Data = _calc.ResultOU_Cool.IT_Factor.ToString("0.00000")
        rg.Style = rowStyle

        rg = _ouC1FlexGrid.GetCellRange(no, 15)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        rg.Data = _calc.ResultOU_Cool.ODB_Factor.ToString("0.00000")
        rg.Style = rowStyle

        rg = _ouC1FlexGrid.GetCellRange(no, 16)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        rg.Data = _calc.ResultOU_Cool.Pipe_Factor.ToString("0.00000")
        rg.Style = rowStyle

        rg = _ouC1FlexGrid.GetCellRange(no, 17)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        rg.Data = _ActiveTs.Document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, _ActiveTs.CorrectedOUCapacityCool, False, False)
        rg.Style = rowStyle
        _ouC1FlexGrid.SetCellStyle(no, 17, _ouC1FlexGrid.Styles.Add(STYLE_COOLING))

        rg = _ouC1FlexGrid.GetCellRange(no, 19)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        ' The heating side repeats the cooling layout from ResultOU_Heat, and adds Defrost_Factor
        ' in column 23 before the capacity in column 24.
        rg.Data = _calc.ResultOU_Heat.FinalDiversityFactor.ToString("0.00000")
        rg.Style = rowStyle

        rg = _ouC1FlexGrid.GetCellRange(no, 20)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        rg.Data = _calc.ResultOU_Heat.IT_Factor.ToString("0.00000")
        rg.Style = rowStyle

        rg = _ouC1FlexGrid.GetCellRange(no, 21)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        rg.Data = _calc.ResultOU_Heat.ODB_Factor.ToString("0.00000")
        rg.Style = rowStyle

        rg = _ouC1FlexGrid.GetCellRange(no, 22)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        rg.Data = _calc.ResultOU_Heat.Pipe_Factor.ToString("0.00000")
        rg.Style = rowStyle

        rg = _ouC1FlexGrid.GetCellRange(no, 23)
        _ouC1FlexGrid.MergedRanges.Add(rg)
        rg.Data = _calc.ResultOU_Heat.Defrost_Factor.ToString("0.00000")
        rg.Style = rowStyle

        rg = _ouC1FlexGrid.GetCellRange(no, 24)
        _ouC1FlexGrid.MergedRanges.Add(rg)

        ' Heating capacity is "n/a" when the set unit is cooling-only, or, with no set unit, when
        ' the first outdoor unit's master is cooling-only.
        If (_ActiveTs.SetOutdoorUnit IsNot Nothing AndAlso _ActiveTs.SetOutdoorUnit.IsCoolingOnly) OrElse
           (_ActiveTs.SetOutdoorUnit Is Nothing AndAlso _ActiveTs.OutdoorUnits.First.Master.IsCoolingOnly) Then
            rg.Style = _disableStyle
            rg.Data = "n/a"
        Else
            '補正V	暖房	TOTAL	Actual Capacity
            rg.Data = _ActiveTs.Document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, _ActiveTs.CorrectedOUCapacityHeat, False, False)
            rg.Style = rowStyle
            _ouC1FlexGrid.SetCellStyle(no, 24, _ouC1FlexGrid.Styles.Add(STYLE_HEATING))

        End If

    End Sub

    ''' <summary>
    ''' データロード（ファクター)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DataLoadFactor()

        ' _dataLoading is raised around the control writes so that
        ' _softFactorNumericUpDown_ValueChanged ignores them. Without it, the first SetNumValue
        ' would write the still-unchanged remaining controls into _ActiveTs and recalculate.
        _dataLoading = True

        If _ActiveTs IsNot Nothing Then
            Select Case _ActiveTs.Text
                Case "Central Controls", "Ventilators", "ERV"
                Case Else
                    ' Values are loaded only for a qualifying system that matches the selected
                    ' tab. Otherwise the controls keep whatever they showed before.
                    If _ActiveTs.Text = Me.C1DockingTab.SelectedTab.Text Then
                        ' Cooling
                        TextTools.SetNumValue(_tempIUCoolSpecialFactorNumericUpDown, _ActiveTs.TempIUCoolSpecialFactor)
                        TextTools.SetNumValue(_tempOUCoolSpecialFactorNumericUpDown, _ActiveTs.TempOUCoolSpecialFactor)
                        TextTools.SetNumValue(_liftIUCoolSpecialFactorNumericUpDown, _ActiveTs.LiftIUCoolSpecialFactor)

                        ' Heating
                        TextTools.SetNumValue(_tempIUHeatSpecialFactorNumericUpDown, _ActiveTs.TempIUHeatSpecialFactor)
                        TextTools.SetNumValue(_tempOUHeatSpecialFactorNumericUpDown, _ActiveTs.TempOUHeatSpecialFactor)
                        TextTools.SetNumValue(_liftIUHeatSpecialFactorNumericUpDown, _ActiveTs.LiftIUHeatSpecialFactor)
                    End If
            End Select
        End If

        _dataLoading = False

    End Sub

    ''' <summary>
    ''' Copies the six control values into the current _ActiveTs without recalculating. It is called
    ''' from SelectedIndexChanging, before the tab switch replaces _ActiveTs, so edits stay on the
    ''' system being left.
    ''' </summary>
    Private Sub SaveDataFactor()

        _ActiveTs.TempIUCoolSpecialFactor = TextTools.GetNumValue(_tempIUCoolSpecialFactorNumericUpDown, False)
        _ActiveTs.TempOUCoolSpecialFactor = TextTools.GetNumValue(_tempOUCoolSpecialFactorNumericUpDown, False)
        _ActiveTs.LiftIUCoolSpecialFactor = TextTools.GetNumValue(_liftIUCoolSpecialFactorNumericUpDown, False)
        _ActiveTs.TempIUHeatSpecialFactor = TextTools.GetNumValue(_tempIUHeatSpecialFactorNumericUpDown, False)
        _ActiveTs.TempOUHeatSpecialFactor = TextTools.GetNumValue(_tempOUHeatSpecialFactorNumericUpDown, False)
        _ActiveTs.LiftIUHeatSpecialFactor = TextTools.GetNumValue(_liftIUHeatSpecialFactorNumericUpDown, False)

    End Sub

    'Gridの幅を取得する
    Private Function getGridWidth() As Integer

        ' Adds the widths of the visible columns, plus 18 when a vertical scrollbar shows, plus a
        ' 50-pixel margin. For example, visible widths totalling 1200 with a scrollbar give 1268.
        Dim columnwidth As Integer = 0

        For Each col As C1.Win.C1FlexGrid.Column In _editListC1FlexGrid.Cols
            If col.Visible = True Then
                columnwidth = columnwidth + col.Width
            End If
        Next

        If (_editListC1FlexGrid.ScrollBarsVisible And ScrollBars.Vertical) = ScrollBars.Vertical Then
            columnwidth = columnwidth + 18
        End If

        columnwidth = columnwidth + 50

        Return columnwidth

    End Function

#End Region

#Region "まとめてインポート実行関数"

    ''' <summary>
    ''' C1tabSystem（SystemとSystem2）が切り替わった時に処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub C1DockingTab_SelectedTabChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' After the index check, the handler stores the new index, rebuilds the tabs around it,
        ' loads that system's factors into the controls, recalculates the newly active copy and
        ' reloads both grids.
        If Me._selectIndex.Equals(Me.C1DockingTab.SelectedIndex) Then Exit Sub

        Me._selectIndex = Me.C1DockingTab.SelectedIndex

        Me.InitializeTab()

        DataLoadFactor()

        If _ActiveTs IsNot Nothing Then
            _calc = _ActiveTs.Calculation
            DataLoad()
            Call DataLoadOU()
        End If

    End Sub

    ''' <summary>
    ''' Runs before the selection changes, while _ActiveTs still points at the system being left.
    ''' </summary>
    Private Sub C1DockingTab_SelectedIndexChanging(sender As Object, e As EventArgs)
        SaveDataFactor()
    End Sub

    Private Sub EditList_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Restores the saved location and window state (Normal when none is saved), then
        ' SetFormPosInScreen adjusts the position against the screen.
        Me.Location = CurrentDocument.AppConfig.GetFormLocation(Me)
        Me.WindowState = CurrentDocument.AppConfig.GetFormWindowState(Me, FormWindowState.Normal)
        CurrentDocument.AppConfig.SetFormPosInScreen(Me)
    End Sub

    Private Sub EditList_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Stores the bounds for the next opening and detaches the tab handlers that InitializeTab
        ' attached.
        CurrentDocument.AppConfig.SetFormBounds(Me)

        RemoveHandler C1DockingTab.SelectedTabChanged, AddressOf Me.C1DockingTab_SelectedTabChanged
        RemoveHandler C1DockingTab.SelectedIndexChanging, AddressOf Me.C1DockingTab_SelectedIndexChanging

    End Sub

#End Region

    Private Sub _closeButton_Click(sender As Object, e As EventArgs) Handles _closeButton.Click
        ' Closes without calling saveData, so the document's systems do not receive the factor
        ' edits.
        Me.Close()
    End Sub

    Private Sub _okButton_Click(sender As Object, e As EventArgs) Handles _okButton.Click
        ' saveData runs before Close, copying the factors of every copy to the document and
        ' recalculating the document's systems.
        saveData()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sizes the shape so its longer side is 80 + 10 × zoom and the other side keeps the image's
    ''' aspect ratio. A 200×100 image at zoom 2 gives 100×50. The shape is left unchanged when the
    ''' key yields no image.
    ''' </summary>
    Private Sub refreshImageShapeImageOutdoorUnit(shape As Belnedex.DrawingObjects.SdoImageShape, imageKey As String, Optional zoom As Integer = 0)
        Dim img As Image
        img = _root.ImageManager.GetImage(imageKey)

        If img Is Nothing Then Exit Sub

        If img.Width > img.Height Then
            shape.Width = 80 + 10 * zoom
            shape.Height = shape.Width * (img.Height / img.Width)
        Else
            shape.Height = 80 + 10 * zoom
            shape.Width = shape.Height * (img.Width / img.Height)
        End If
        shape.Image = img
        shape.Refresh()
    End Sub

    Private Function GetMaxOrder() As Integer
        ' Returns the largest Order among the active system's indoor units, or 0 when there are
        ' none or all are below zero.
        Dim ordermax As Integer = 0
        For Each iu As IndoorUnit In _ActiveTs.IndoorUnits
            ordermax = Math.Max(ordermax, iu.Order)
        Next
        Return ordermax
    End Function


    Private Sub saveData()

        ' For each working copy whose key still exists in the document, copies the six special
        ' factors into the document's system and runs Calculation there. Copies with no matching
        ' key are ignored, and nothing else from the copies is written back.
        For Each tsNew As TubingSystem In _tubingSystems
            If CurrentDocument.TubingSystems.Contains(tsNew.Key) Then
                Dim ts As TubingSystem = CurrentDocument.TubingSystems.Item(tsNew.Key)

                ' RMS(154)で追加された補正を移送します
                ts.TempIUCoolSpecialFactor = tsNew.TempIUCoolSpecialFactor     ' Correction factor for ST-graph.
                ts.TempOUCoolSpecialFactor = tsNew.TempOUCoolSpecialFactor     ' Correction factor for ST-graph.
                ts.LiftIUCoolSpecialFactor = tsNew.LiftIUCoolSpecialFactor         ' Correction factor for ST-graph.
                ts.TempIUHeatSpecialFactor = tsNew.TempIUHeatSpecialFactor     ' Correction factor for ST-graph.
                ts.TempOUHeatSpecialFactor = tsNew.TempOUHeatSpecialFactor     ' Correction factor for ST-graph.
                ts.LiftIUHeatSpecialFactor = tsNew.LiftIUHeatSpecialFactor         ' Correction factor for ST-graph.

                ts.Calculation()

            End If

        Next

    End Sub


    ''' <summary>
    ''' Dispaly m
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BtoDLength(value As Decimal) As Decimal

        ' Converts a length from base units to the document's display unit, returning 0 when there
        ' is no UnitSetting.
        If _ActiveTs.Document.UnitSetting IsNot Nothing Then
            Return _ActiveTs.Document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Length, value)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' 単位のついた表示容量
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BtoDCapaText(value As Decimal) As String
        ' Formats capacity to one decimal and appends the unit text: a converted 7.1 becomes "7.1"
        ' followed by GetUnitText. Without a UnitSetting, BtoDCapa returns 0 and the text is "0.0"
        ' with no unit.
        Dim capa As String = Me.BtoDCapa(value).ToString("0.0")


        If CurrentDocument.UnitSetting IsNot Nothing Then
            capa &= CurrentDocument.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity, False)
        End If

        Return capa
    End Function

    ''' <summary>
    ''' Display kW
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BtoDCapa(value As Decimal) As Decimal
        ' Converts capacity from base units to the document's display unit, or returns 0 when
        ' UnitSetting is missing.
        If CurrentDocument.UnitSetting IsNot Nothing Then
            Return CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, value)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' 型番コンボボックス更新
    ''' </summary>
    ''' <param name="cbModel">コンボボックス</param>
    ''' <param name="dtModelMap">コンボボックス表示を格納する</param>
    ''' <param name="iud">定形室内機分類</param>
    ''' <remarks></remarks>
    Private Sub RefreshModelCombo(ByRef cbModel As ComboBox, ByRef dtModelMap As ListDictionary, iud As FixedIndoorUnitDivision)

        ' Clears the list and the map, then adds each fixed indoor unit that is not hidden,
        ' belongs to division iud and is offered in the document's SecondRegion. The map key is
        ' the FixedIndoorUnit and its value is the same "model (capacity)" text that the cell
        ' shows.
        If cbModel Is Nothing Then Exit Sub

        cbModel.Items.Clear()
        dtModelMap.Clear()

        Dim sizeModelMax As New Size

        If iud IsNot Nothing Then
            For Each fiu As FixedIndoorUnit In FixedDatas.IndoorUnits
                If fiu.HideFlag Then
                    Continue For
                End If

                If fiu.DivisionKey = iud.Key AndAlso fiu.RegionKeys.Contains(CurrentDocument.Properties.SecondRegion) Then

                    ' With an active system, a model must also list that system's
                    ' SystemDivisionKey. When the active system has no SystemDivision, no model
                    ' qualifies and the list stays empty.
                    If Me._ActiveTs Is Nothing Or (Me._ActiveTs IsNot Nothing AndAlso Me._ActiveTs.SystemDivision IsNot Nothing AndAlso fiu.SystemDivisions.ContainsKey(Me._ActiveTs.SystemDivisionKey)) Then

                        Dim buff As String = fiu.ModelName & " (" & BtoDCapaText(fiu.CoolCapacity) & ")"

                        '表示部品にアイテム追加
                        cbModel.Items.Add(buff)

                        'アイテムマップにモデルキー、平面図表示を追加
                        dtModelMap.Add(fiu, buff)

                        '幅制限
                        Dim sizeModel As Size = TextRenderer.MeasureText(buff, Me.Font)
                        If sizeModelMax.Width < sizeModel.Width Then
                            sizeModelMax = sizeModel
                        End If

                    End If

                End If


            Next
        End If

        '機種ドロップダウン停止
        cbModel.DropDownStyle = ComboBoxStyle.DropDownList
        ' The drop-down is as wide as the widest text plus 20, so long names fit. When nothing was
        ' added, the width is 20.
        cbModel.DropDownWidth = sizeModelMax.Width + 20
    End Sub

    ''' <summary>
    ''' ファンスピードコンボボックス更新
    ''' </summary>
    ''' <param name="fiu">定型ファンスピード</param>
    ''' <param name="fanBack">室内機の現在のファンスピード</param>
    ''' <remarks></remarks>
    Private Sub RefrechFanSpeedCombo(fiu As FixedIndoorUnit, fanBack As GlobalModule.FanSpeeds, Optional styleBack As Color = Nothing)

        Dim rg As CellRange = New CellRange
        ' fan is the display name of the unit's current speed, or Nothing when the speed has no
        ' entry.
        Dim fan As String = _dtFanSpeedMap1(fanBack)

        rg = _editListC1FlexGrid.GetCellRange(_currentRow, 6)
        _editListC1FlexGrid.MergedRanges.Add(rg)

        ' -----------------------------------
        ' 台数によってスタイル名を分ける
        ' ----------------------------------
        If _currentRow Mod 2 = 0 Then
            Select Case fiu.FanSpeeds
                Case 5
                    rg.Style = Me._colFanSpeeds5_1
                Case 3
                    rg.Style = Me._colFanSpeeds3_1
                Case 2
                    rg.Style = Me._colFanSpeeds2_1
                Case 1
                    rg.Style = Me._colFanSpeeds0_1
                Case 0
                    rg.Style = Me._colFanSpeeds0_1
            End Select


        Else
            Select Case fiu.FanSpeeds
                Case 5
                    rg.Style = Me._colFanSpeeds5_2
                Case 3
                    rg.Style = Me._colFanSpeeds3_2
                Case 2
                    rg.Style = Me._colFanSpeeds2_2
                Case 1
                    rg.Style = Me._colFanSpeeds0_2
                Case 0
                    rg.Style = Me._colFanSpeeds0_2
            End Select
        End If

        '----------------------------

        If styleBack <> Nothing Then
            rg.Style.BackColor = styleBack
        End If

        ' The cell keeps the unit's speed name when the style's DataMap contains it. Otherwise,
        ' including when the speed has no name, the cell falls back to the name of High.
        If Not fan Is Nothing Then
            If rg.Style.DataMap.Contains(fan) Then
                rg.Data = _dtFanSpeedMap1(fanBack)
                Exit Sub
            End If
        End If
        rg.Data = _dtFanSpeedMap1(GlobalModule.FanSpeeds.High)

    End Sub

    ''' <summary>
    ''' 階コンボボックス更新
    ''' </summary>
    ''' <param name="ts">なし</param>
    ''' <param name="cbFloor">コンボボックス</param>
    ''' <remarks></remarks>
    Private Sub RefreshFloorCombo(ts As TubingSystem, cbFloor As ComboBox)

        ' Rebuilds the combo list and the three shared floor maps. Index 0 is an empty item
        ' standing for "- none -", then named floors follow and unnamed ones are skipped. Example:
        ' floors "1F" (key 5), unnamed (key 6) and "2F" (key 7) give items "", "1F", "2F".
        ' _dtFloorMap2 becomes {0: "- none -", 1: floor 5, 2: floor 7} and _dtFloorMap3 becomes
        ' {"- none -": 0, 5: 1, 7: 2}.
        If cbFloor Is Nothing Then Exit Sub

        cbFloor.Items.Clear()
        _dtFloorMap1.Clear()
        _dtFloorMap2.Clear()
        _dtFloorMap3.Clear()

        Dim FloorKey As Integer = 0
        cbFloor.Items.Add(String.Empty)
        _dtFloorMap1.Add(DEFAULT_ROOM, String.Empty)
        _dtFloorMap2.Add(FloorKey, DEFAULT_ROOM)
        _dtFloorMap3.Add(DEFAULT_ROOM, FloorKey)

        For Each fl As Floor In ts.Floors

            If Not fl.FloorName = "" Then

                cbFloor.Items.Add(fl.FloorName)

                _dtFloorMap1.Add(fl.Key, fl.FloorName)

                ' 0:- none - に対するオフセット
                _dtFloorMap2.Add(cbFloor.Items.Count - 1, fl)

                _dtFloorMap3.Add(fl.Key, cbFloor.Items.Count - 1)

            End If
        Next

        cbFloor.DropDownStyle = ComboBoxStyle.DropDownList

    End Sub

    ''' <summary>
    ''' 部屋コンボボックス　更新
    ''' </summary>
    ''' <param name="cbRoom">コンボボックス</param>
    ''' <remarks></remarks>
    Private Sub RefreshRoomCombo(ts As TubingSystem, cbRoom As ComboBox)

        ' Rebuilds the room combo and the three shared room maps in the same way as
        ' RefreshFloorCombo: index 0 for "- none -", then each named room.
        If cbRoom Is Nothing Then Exit Sub

        cbRoom.Items.Clear()
        _dtRoomMap1.Clear()
        _dtRoomMap2.Clear()
        _dtRoomMap3.Clear()

        Dim roomKey As Integer = 0

        cbRoom.Items.Add(String.Empty)
        _dtRoomMap1.Add(DEFAULT_ROOM, String.Empty)
        _dtRoomMap2.Add(roomKey, DEFAULT_ROOM)
        _dtRoomMap3.Add(DEFAULT_ROOM, roomKey)

        Dim rg As CellRange = _editListC1FlexGrid.GetCellRange(_currentRow, 7)

        For Each rm As Room In ts.Rooms

            If Not rm.RoomName = "" Then

                cbRoom.Items.Add(rm.RoomName)

                _dtRoomMap1.Add(rm.Key, rm.RoomName)

                ' 0:- none - に対するオフセット
                _dtRoomMap2.Add(cbRoom.Items.Count - 1, rm)

                _dtRoomMap3.Add(rm.Key, cbRoom.Items.Count - 1)

            End If
        Next

        cbRoom.DropDownStyle = ComboBoxStyle.DropDownList

    End Sub

    ''' <summary>
    ''' 数値変更ハンドラ
    ''' </summary>
    ''' <param name="sender">NumericUpDown</param>
    ''' <param name="e">なし</param>
    ''' <remarks></remarks>
    Private Sub _numericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Writes the editor's value into the grid's current cell, so the cell follows the spinner
        ' while it is being edited. Senders that are not NumericUpDown are ignored.
        Dim numericUpDown As NumericUpDown = TryCast(sender, NumericUpDown)

        If numericUpDown IsNot Nothing Then
            _editListC1FlexGrid.SetData(_editListC1FlexGrid.Row, _editListC1FlexGrid.Col, TextTools.GetNumValue(numericUpDown, False))
        End If

    End Sub

    ''' <summary>
    ''' propertyグリッド 編集レコード移動アクション開始時
    ''' </summary>
    ''' <param name="sender">C1FlexGrid</param>
    ''' <param name="e">RangeEventArgs</param>
    ''' <remarks></remarks>
    Private Sub _editListC1FlexGrid_BeforeScroll(ByVal sender As Object, ByVal e As RangeEventArgs) Handles _editListC1FlexGrid.BeforeScroll
        ' Acts only while a NumericUpDown is editing. A scroll to a negative top row, or one that
        ' reaches the last row while that row is current, is cancelled. Any other scroll switches
        ' to EditFlags.All and commits the pending edit before the view moves.
        If _editListC1FlexGrid.Editor Is Nothing Then Exit Sub

        If TypeOf _editListC1FlexGrid.Editor Is NumericUpDown Then
            Dim lastRow As Integer = _editListC1FlexGrid.Rows.Count - 1
            If e.NewRange.TopRow < 0 OrElse (e.NewRange.BottomRow = lastRow AndAlso _editListC1FlexGrid.Row = lastRow) Then
                e.Cancel = True
            Else
                _editListC1FlexGrid.EditOptions = EditFlags.All
                _editListC1FlexGrid.FinishEditing()
            End If
        End If

    End Sub

    ''' <summary>
    ''' propertyグリッド 編集レコード移動後
    ''' </summary>
    ''' <param name="sender">C1FlexGrid</param>
    ''' <param name="e">なし</param>
    ''' <remarks></remarks>
    Private Sub _editListC1FlexGrid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles _editListC1FlexGrid.RowColChange

        ' Restores the option set that includes DelayedCommit, which BeforeScroll temporarily
        ' replaces with EditFlags.All.
        _editListC1FlexGrid.EditOptions = EditFlags.AutoSearch Or EditFlags.CycleOnDoubleClick Or EditFlags.MultiCheck Or EditFlags.ExitOnLeftRightKeys Or EditFlags.DelayedCommit

    End Sub

    ''' <summary>
    ''' グリッドからフォーカスが外れた際に、編集オプションを元に戻す
    ''' </summary>
    ''' <param name="sender">C1FlexGrid</param>
    ''' <param name="e">なし</param>
    ''' <remarks></remarks>
    Private Sub _editListC1FlexGrid_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _editListC1FlexGrid.Leave

        ' Applies the same restore when focus leaves the grid, so the next entry starts with the
        ' usual options.
        _editListC1FlexGrid.EditOptions = EditFlags.AutoSearch Or EditFlags.CycleOnDoubleClick Or EditFlags.MultiCheck Or EditFlags.ExitOnLeftRightKeys Or EditFlags.DelayedCommit

    End Sub

    ''' <summary>
    ''' PropertyグリッドでEnterキーが押された場合
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _editListC1FlexGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _editListC1FlexGrid.KeyDown
        Dim grid As C1FlexGrid = TryCast(sender, C1FlexGrid)
        ' NextGrid takes over Enter and Shift+Enter. Other keys pass through because NextGrid
        ' returns False for them. KeyDownEdit does the same while a cell editor is open.
        e.Handled = NextGrid(grid, e.KeyCode, e.Shift)
    End Sub

    Private Sub _editListC1FlexGrid_KeyDownEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles _editListC1FlexGrid.KeyDownEdit
        Dim grid As C1FlexGrid = TryCast(sender, C1FlexGrid)
        e.Handled = NextGrid(grid, e.KeyCode, e.Shift)
    End Sub

    ''' <summary>
    ''' Enterキー処理
    ''' </summary>
    ''' <param name="grid">C1FlexGrid</param>
    ''' <param name="keyCode">KeyEventArgs#KeyCode、KeyEditEventArgs#KeyCodeから</param>
    ''' <param name="shift">KeyEventArgs#Shift、KeyEditEventArgs#Shiftから</param>
    ''' <remarks>KeyEventArgs#Handled、KeyEditEventArgs#Handledをtrueにする時true。</remarks>
    Private Function NextGrid(ByVal grid As C1FlexGrid,
                              ByVal keyCode As Keys,
                              ByVal shift As Boolean) As Boolean

        ' positionList is the column the cursor wraps to, so column 0, which holds the unit key,
        ' is never reached by wrapping.
        Dim positionList As Integer = 1
        Dim result As Boolean = False

        If grid IsNot Nothing Then
            If keyCode = Keys.Enter Then
                If Not shift Then
                    '次セルへ
                    Do
                        If grid.Col + 1 < grid.Cols.Count Then
                            Dim n As Integer = 1
                            For i As Integer = (grid.Col + n) To grid.Cols.Count
                                Dim cr As CellRange = grid.GetCellRange(grid.Row, i)
                                If cr.Style Is Nothing OrElse Not cr.Style.Equals(Me._disableStyle) Then
                                    Exit For
                                Else
                                    n += 1
                                End If
                            Next

                            'within IF #2654 対応
                            grid.Col = grid.Col + n
                        Else
                            If grid.Row + 1 < grid.Rows.Count Then
                                grid.Col = positionList
                                grid.Row = grid.Row + 1
                            Else
                                grid.Col = positionList
                                grid.Row = grid.Rows.Fixed
                                Exit Do
                            End If
                        End If
                    Loop While Not (grid.Cols(grid.Col).AllowEditing)
                    ' Boolean (checkbox) columns get no editor. Other columns get an editor
                    ' started with its whole text selected, so typing replaces the old value.
                    If grid.Cols(grid.Col).DataType Is Nothing OrElse
                        grid.Cols(grid.Col).DataType.FullName <> GetType(Boolean).FullName Then
                        If grid.Editor Is Nothing Then
                            grid.StartEditing()
                        End If
                        If grid.Editor IsNot Nothing Then
                            ''すべて選択
                            Dim tb As TextBox = TryCast(grid.Editor, TextBox)
                            If tb IsNot Nothing Then
                                tb.SelectAll()
                            End If
                            Dim nud As NumericUpDown = TryCast(grid.Editor, NumericUpDown)
                            If nud IsNot Nothing Then
                                nud.Select(0, Integer.MaxValue)
                            End If
                        End If
                    End If
                Else
                    '前セルへ
                    Do
                        ' Backward move: steps left over a disabled neighbour. From column 1 it
                        ' goes to the last column of the previous row. At column 1 of the first
                        ' data row, focus moves to the previous control in tab order instead.
                        If grid.Col - 1 >= 0 AndAlso grid.Col <> positionList Then
                            Dim n As Integer = 1
                            For i As Integer = (grid.Col - n) To grid.Cols.Count
                                Dim cr As CellRange = grid.GetCellRange(grid.Row, i)
                                If cr.Style Is Nothing OrElse Not cr.Style.Equals(Me._disableStyle) Then
                                    Exit For
                                Else
                                    n += 1
                                End If
                            Next
                            'within IF #2654 対応
                            grid.Col = grid.Col - n
                        ElseIf grid.Row > grid.Rows.Fixed AndAlso grid.Col = positionList Then
                            grid.Col = grid.Cols.Count - 1
                            grid.Row = grid.Row - 1
                        Else
                            grid.Parent.SelectNextControl(grid, False, True, True, True)
                            Exit Do
                        End If
                    Loop While Not (grid.Cols(grid.Col).AllowEditing)
                    If grid.Cols(grid.Col).DataType Is Nothing OrElse
                        grid.Cols(grid.Col).DataType.FullName <> GetType(Boolean).FullName Then
                        If grid.Editor Is Nothing Then
                            grid.StartEditing()
                        End If
                        If grid.Editor IsNot Nothing Then
                            ''すべて選択
                            Dim tb As TextBox = TryCast(grid.Editor, TextBox)
                            If tb IsNot Nothing Then
                                tb.SelectAll()
                            End If
                            Dim nud As NumericUpDown = TryCast(grid.Editor, NumericUpDown)
                            If nud IsNot Nothing Then
                                nud.Select(0, Integer.MaxValue)
                            End If
                        End If
                    End If
                End If

                ' Every Enter is reported as handled, so the grid's own Enter handling does not
                ' also run.
                result = True ' KeyEventArgs#Handled、KeyEditEventArgs#Handledをtrueにする
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' NumericUpDown の MouseWheel イベントハンドラ
    ''' </summary>
    ''' <param name="sender">NumericUpDown</param>
    ''' <param name="e">eにHandled=True; すれば上位にイベント送らない</param>
    ''' <remarks></remarks>
    Private Sub Numeric_Mousewheel(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        ' Moves one UpButton or DownButton step per wheel event, whatever the size of Delta.
        ' Setting Handled stops the default wheel handling. Events that are not
        ' HandledMouseEventArgs are ignored.
        Dim wheelEventArgs As System.Windows.Forms.HandledMouseEventArgs = TryCast(e, System.Windows.Forms.HandledMouseEventArgs)
        If wheelEventArgs Is Nothing Then Exit Sub

        Dim nud As NumericUpDown = DirectCast(sender, NumericUpDown)
        If 0 < wheelEventArgs.Delta Then
            nud.UpButton()
        ElseIf wheelEventArgs.Delta < 0 Then
            nud.DownButton()
        End If
        wheelEventArgs.Handled = True
    End Sub

    ''' <summary>Enum Col を上から順に定義すること</summary>
    Private Enum OUCols As Integer

        ''' <summary>
        ''' Column indices of the outdoor grid. Members are numbered implicitly from Key = 0, so
        ''' inserting or reordering a member shifts every later column.
        ''' </summary>
        Key = 0

        colIuSelect                         '1
        colIuNo                             '2
        colIuImage                          '3
        colIuType                           '4
        colIuModel                          '5
        colIuFanSpeed                       '6
        colIuFloor                          '7
        colIuRoom                           '8
        colIuName                           '9

        colRqCooling                        '10
        colRqSensible                       '11
        colRqHeating                        '12

        colCrDivCool                        '13
        colCrITempCool                      '14
        colCrOTempCool                      '15
        colCrLiftCool                       '16
        colCrCooling                        '17

        colCrSensible                       '18

        colCrDivHeat                        '19
        colCrITempHeat                      '20
        colCrOTempHeat                      '21
        colCrLiftHeat                       '22
        colCrDefrost                        '23
        colCrHeating                        '24

    End Enum

    ''' <summary>Enum Col を上から順に定義すること</summary>
    Private Enum SystemCols As Integer

        ''' <summary>
        ''' Column indices of the indoor grid. InitializeGridHeader, DataLoad and
        ''' SetCellColorCorrected also use literal numbers that must stay equal to these members.
        ''' </summary>
        Key = 0

        colIuSelect                         '1
        colIuNo                             '2
        colIuImage                          '3
        colIuType                           '4
        colIuModel                          '5
        colIuFanSpeed                       '6
        colIuFloor                          '7
        colIuRoom                           '8
        colIuName                           '9

        colRqCooling                        '10
        colRqSensible                       '11
        colRqHeating                        '12

        colTempCoolF                        '13
        colLengthCoolF                      '14
        colDistCoolF                        '15
        colCrCooling                        '16

        colRefSensF                     '17
        colFanSensF                     '18
        colLengthSensF                  '19
        colCrSensible                   '20
        colTempHeatF                        '21
        colLengthHeatF                      '22
        colDistHeatF                        '23
        colCrHeating                        '24

    End Enum

    ''' <summary>
    ''' 起動時に色を設定する
    ''' </summary>
    ''' <param name="iu"></param>
    ''' <param name="row"></param>
    ''' <remarks></remarks>
    Private Sub SetCellColorCorrected(iu As IndoorUnit, row As Integer)

        Dim styleRowColor As CellStyle = Nothing

        ' Row parity picks the plain background used when a corrected value is not short.
        If row Mod 2 = 0 Then
            styleRowColor = _colType1
        Else
            styleRowColor = _colType2
        End If

        Dim corCool As Decimal = iu.CorrectedCooling           ' iu.CorrectedCooling
        Dim corSens As Decimal = iu.CorrectedSensible     ' iu.CorrectedSensible
        Dim corHeat As Decimal = iu.CorrectedHeating      ' iu.CorrectedHeating

        ' Corrected values are summed over every unit of the same system that shares this unit's
        ' Room, then compared with this unit's own required values. Example: this unit corrects to
        ' 2.5 and a roommate to 2.0, so the sum is 4.5. With 5.0 required the cooling cell gets
        ' the error style; with 4.0 required it keeps the row colour.
        If Not iu Is Nothing AndAlso Not iu.Room Is Nothing Then
            For Each _iu As IndoorUnit In iu.TubingSystem.IndoorUnits
                If Not _iu Is iu AndAlso Not _iu.Room Is Nothing AndAlso _iu.Room Is iu.Room Then
                    corCool += _iu.CorrectedCooling
                    corSens += _iu.CorrectedSensible
                    corHeat += _iu.CorrectedHeating
                End If
            Next
        End If

        Dim isCoolOver As Boolean = (corCool < iu.RequiredCooling)
        ' Sensible is not checked when NochekSenesible is set, and heating is not checked when the
        ' unit IsCoolingOnly.
        Dim isSensOver As Boolean = (Not iu.NochekSenesible AndAlso corSens < iu.RequiredSensible)
        Dim isHeatOver As Boolean = (Not iu.IsCoolingOnly AndAlso corHeat < iu.RequiredHeating)

        ' A cell that already carries _disableStyle ("n/a") keeps it. Other cells are switched
        ' between the error style and the row style.
        Dim rgOuStyle As CellStyle = _editListC1FlexGrid.GetCellRange(row, 16).Style

        If rgOuStyle Is Nothing OrElse Not rgOuStyle.Equals(_disableStyle) Then
            If isCoolOver Then
                _editListC1FlexGrid.SetCellStyle(row, SystemCols.colCrCooling, _editListC1FlexGrid.Styles(STYLE_COOLING_ERROR))
            Else
                _editListC1FlexGrid.SetCellStyle(row, SystemCols.colCrCooling, styleRowColor)
            End If
        End If

        rgOuStyle = _editListC1FlexGrid.GetCellRange(row, 20).Style
        If rgOuStyle Is Nothing OrElse Not rgOuStyle.Equals(_disableStyle) Then
            If isSensOver Then
                _editListC1FlexGrid.SetCellStyle(row, SystemCols.colCrSensible, _editListC1FlexGrid.Styles(STYLE_SENSIBLE_ERROR))
            Else
                _editListC1FlexGrid.SetCellStyle(row, SystemCols.colCrSensible, styleRowColor)
            End If
        End If

        rgOuStyle = _editListC1FlexGrid.GetCellRange(row, 24).Style
        If rgOuStyle Is Nothing OrElse Not rgOuStyle.Equals(_disableStyle) Then
            If isHeatOver Then
                _editListC1FlexGrid.SetCellStyle(row, SystemCols.colCrHeating, _editListC1FlexGrid.Styles(STYLE_HEATING_ERROR))
            Else
                _editListC1FlexGrid.SetCellStyle(row, SystemCols.colCrHeating, styleRowColor)
            End If
        End If

    End Sub

    Private Sub _softFactorNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles _tempIUCoolSpecialFactorNumericUpDown.ValueChanged, _tempOUCoolSpecialFactorNumericUpDown.ValueChanged, _liftIUCoolSpecialFactorNumericUpDown.ValueChanged, _tempIUHeatSpecialFactorNumericUpDown.ValueChanged, _tempOUHeatSpecialFactorNumericUpDown.ValueChanged, _liftIUHeatSpecialFactorNumericUpDown.ValueChanged

        ' Ignores changes made while DataLoadFactor is filling the controls. Any other edit writes
        ' all six controls into _ActiveTs, recalculates it and reloads both grids, so the results
        ' follow each change on the working copy.
        If _dataLoading Then Exit Sub

        _ActiveTs.TempIUCoolSpecialFactor = TextTools.GetNumValue(_tempIUCoolSpecialFactorNumericUpDown, False)
        _ActiveTs.TempOUCoolSpecialFactor = TextTools.GetNumValue(_tempOUCoolSpecialFactorNumericUpDown, False)
        _ActiveTs.LiftIUCoolSpecialFactor = TextTools.GetNumValue(_liftIUCoolSpecialFactorNumericUpDown, False)
        _ActiveTs.TempIUHeatSpecialFactor = TextTools.GetNumValue(_tempIUHeatSpecialFactorNumericUpDown, False)
        _ActiveTs.TempOUHeatSpecialFactor = TextTools.GetNumValue(_tempOUHeatSpecialFactorNumericUpDown, False)
        _ActiveTs.LiftIUHeatSpecialFactor = TextTools.GetNumValue(_liftIUHeatSpecialFactorNumericUpDown, False)

        If _ActiveTs IsNot Nothing Then
            _calc = _ActiveTs.Calculation
            DataLoad()
            Call DataLoadOU()
        End If

    End Sub

    Private Sub _debugButton_Click(sender As Object, e As EventArgs) Handles _debugButton.Click

        ' Opens the actual-capacity dialog modally for the active copy and disposes it after it
        ' closes.
        Dim dlg As New actualCapacity_Dialog(Me._root, CurrentDocument, _ActiveTs)
        dlg.ShowDialog()
        dlg.Dispose()

    End Sub

    Private Sub _resetAllButton_Click(sender As Object, e As EventArgs) Handles _resetAllButton.Click
        ' Sets all six factors to 0. _dataLoading is not raised here, so any ValueChanged these
        ' calls raise triggers a recalculation and reload for each one.
        TextTools.SetNumValue(_tempIUCoolSpecialFactorNumericUpDown, 0)
        TextTools.SetNumValue(_tempOUCoolSpecialFactorNumericUpDown, 0)
        TextTools.SetNumValue(_liftIUCoolSpecialFactorNumericUpDown, 0)
        TextTools.SetNumValue(_tempIUHeatSpecialFactorNumericUpDown, 0)
        TextTools.SetNumValue(_tempOUHeatSpecialFactorNumericUpDown, 0)
        TextTools.SetNumValue(_liftIUHeatSpecialFactorNumericUpDown, 0)
    End Sub
End Class
