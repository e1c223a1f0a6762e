' Computes, for one room served by an R32 tubing system, the refrigerant charge limits, which band
' (a) to (d) the system's charge falls in, the equipment and safety-measure texts to show, and a
' line chart of the limits over floor area. RefreshInfo must run first: it resets and fills the
' limit, text and flag fields from the room's indoor units and the pipe path upstream of them. It
' then writes the chosen safety measure back to the room or to its ByRef argument. The Graph
' property reuses those fields: CreateChart builds the chart once through IntializeChart, adjusts
' its series and axis window, and rebinds it to the single DataSet that GetData refills row by row
' through AddDataRow. CalcRefrigerant and CalcEN378Refs serve both the result values and the chart
' rows, so the texts and the plotted lines come from the same formulas.
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports MultiLanguageUtility

''' <summary>
''' One instance can be refreshed many times: each RefreshInfo call overwrites the result fields,
''' while the Chart object and its DataSet are kept and refilled on each Graph read.
''' </summary>
Public Class CalcR32RefrigetantInfo

    ''' <summary>
    ''' Localized message that RefreshInfo copies into _errorText when the charge lands in band (d),
    ''' or in band (c) for a room marked lowest.
    ''' </summary>
    Public R32ComplyText As String = ""
    Private AreaStr As String = ""
    ''' <summary>
    ''' Default X window of the chart (5 to 230) and the row spacing GetData uses between those
    ''' bounds.
    ''' </summary>
    Private Const AreaMin As Integer = 5
    Private Const AreaMax As Integer = 230
    Private Const AreaStep As Integer = 5
    Private RefYStr As String = ""
    ''' <summary>
    ''' Default Y range; IntializeChart lowers the maximum of 75 when _maxRefrigerant is small.
    ''' </summary>
    Private Const RefrigerantMin As Integer = 0
    Private Const RefrigerantMax As Integer = 75
    Private LineA As String = ""
    Private LineB As String = ""

    ''' <summary>
    ''' Fixed column and series names. Together with the localized LineA and LineB texts and "QLMV"
    ''' they must all differ, because a DataTable refuses a second column with the same name.
    ''' </summary>
    Private Const RefMAX As String = "RefMAX"
    Private Const Value As String = "Value"

    Private _safetyMeasure As R32SafetyMeasurements = R32SafetyMeasurements.none
    Private LineQLMV As String = "QLMV"

    ''' <summary>
    ''' Limits in the document's base weight unit, already rounded down to 0.01 and capped by
    ''' _maxRefrigerant; they stay zero when RefreshInfo exits early.
    ''' </summary>
    Protected _areaLimit_A As Decimal = Decimal.Zero
    Protected _areaLimit_B As Decimal = Decimal.Zero
    Protected _areaLimit_QLMV As Decimal = Decimal.Zero
    Protected _areaText_A As String = "-"
    Protected _areaText_B As String = "-"
    Protected _areaText_C As String = "-"
    Protected _errorText As String = ""
    Protected _graphDataSet As DataSet = Nothing
    Protected _graphArea As R32GraphAreas = R32GraphAreas.none
    Protected _graphAreaText As String = "-"
    Protected _equipmentText As String = "-"
    Protected _measurementText As String = "-"
    Protected _leakDetectorText As String = ""
    Protected _batteryKitText As String = ""
    ''' <summary>
    ''' Created on the first Graph read and reused afterwards.
    ''' </summary>
    Protected _graph As Chart = Nothing

    Private _roomName As String = ""
    Private _area As Integer = 0
    Private _lowest As Boolean = False
    ''' <summary>
    ''' Smallest nonzero R32Coef among the room's indoor units; zero means no limit can be computed.
    ''' </summary>
    Private _calcCoef As Decimal = Decimal.Zero
    Private _isIuInstallHeightOver1_8m As Boolean = False
    Private _tsRefrigerant As Decimal = Decimal.Zero
    Private _limitLength As Decimal = Decimal.Zero
    Private _ts As TubingSystem = Nothing
    ''' <summary>
    ''' Cap used until RefreshInfo recomputes it from the outdoor unit and the indoor unit count.
    ''' </summary>
    Private _maxRefrigerant As Decimal = 63.85D
    ''' <summary>
    ''' Set during the path walk when a non-multi flow selector or a shutoff valve lies upstream;
    ''' cleared again unless the result is the leak-detector path.
    ''' </summary>
    Protected _selectableSafety As Boolean = False
    Private _isSideBlow As Boolean = False
    Private _legEN378 As Boolean = False
    Private _hasHWM As Boolean = False

    ''' <summary>
    ''' Column order here is relied on by AddDataRow, which writes by index: 0 area, 1 RefMAX, 2
    ''' line B, 3 line A, 4 Value, 5 QLMV.
    ''' </summary>
    Public Sub New()
        R32ComplyText = ResourceUtility.GetInstance().GetString("D0081M0010")     '"冷媒限界量に適合しません" --計算結果の文字
        AreaStr = ResourceUtility.GetInstance().GetString("D0097F0028")         '"適用面積(㎡)"
        RefYStr = ResourceUtility.GetInstance().GetString("D0005F0211")          '"システム使用冷媒量(ｋｇ)"
        LineA = ResourceUtility.GetInstance().GetString("D0005F0212")            '"M'MAX A/B0.2"
        LineB = ResourceUtility.GetInstance().GetString("D0005F0213")            '"M'MAX A/B0.3"
        LineQLMV = "QLMV"

        _graphDataSet = New DataSet

        Dim tbl As New System.Data.DataTable

        ' Area column is Short; AddDataRow stores whole-number areas into it.
        tbl.Columns.Add(AreaStr, GetType(Short))
        tbl.Columns.Add(RefMAX, GetType(Decimal))
        tbl.Columns.Add(LineB, GetType(Decimal))
        tbl.Columns.Add(LineA, GetType(Decimal))
        tbl.Columns.Add(Value, GetType(Decimal))
        tbl.Columns.Add(LineQLMV, GetType(Decimal))

        _graphDataSet.Tables.Add(tbl)
    End Sub

    Public ReadOnly Property AreaLimit_A As Decimal
        Get
            Return _areaLimit_A
        End Get
    End Property

    Public ReadOnly Property AreaLimit_B As Decimal
        Get
            Return _areaLimit_B
        End Get
    End Property

    Public ReadOnly Property AreaLimit_QLMV As Decimal
        Get
            Return _areaLimit_QLMV
        End Get
    End Property

    Public Property LimitLength As Decimal
        Get
            Return _limitLength
        End Get
        Set(newLength As Decimal)
            _limitLength = newLength
        End Set
    End Property

    Public ReadOnly Property AreaText_A As String
        Get
            Return _areaText_A
        End Get
    End Property

    Public ReadOnly Property AreaText_B As String
        Get
            Return _areaText_B
        End Get
    End Property

    Public ReadOnly Property AreaText_C As String
        Get
            Return _areaText_C
        End Get
    End Property

    ''' <summary>
    ''' Empty unless the last RefreshInfo placed the charge outside the allowed bands.
    ''' </summary>
    Public ReadOnly Property EroorText As String
        Get
            Return _errorText
        End Get
    End Property

    Public ReadOnly Property GraphArea As R32GraphAreas
        Get
            Return _graphArea
        End Get
    End Property

    Public ReadOnly Property GraphAreaText As String
        Get
            Return _graphAreaText
        End Get
    End Property

    Public ReadOnly Property EquipmentText As String
        Get
            Return _equipmentText
        End Get
    End Property

    Public ReadOnly Property MeasurementText As String
        Get
            Return _measurementText
        End Get
    End Property

    Public ReadOnly Property LeakDetectorText As String
        Get
            Return _leakDetectorText
        End Get
    End Property

    Public ReadOnly Property BatteryKitText As String
        Get
            Return _batteryKitText
        End Get
    End Property

    ''' <summary>
    ''' Every read rebinds the chart to freshly built rows, so it reflects the last RefreshInfo.
    ''' </summary>
    Public ReadOnly Property Graph As Chart
        Get
            CreateChart()
            Return _graph
        End Get
    End Property

    Public ReadOnly Property SelectableSafety As Boolean
        Get
            Return _selectableSafety
        End Get
    End Property

    ''' <summary>
    ''' When callRoomTab is True, area, lowest flag, stored measure and EN378 flag come from the
    ''' arguments instead of the room. The decided measure then goes back through the ByRef safety;
    ''' otherwise it goes into room.R32Safety.
    ''' </summary>
    Public Sub RefreshInfo(ByVal room As Room, ByVal ts As TubingSystem, callRoomTab As Boolean, Optional ByVal sysDiv As FixedSystemDivision = Nothing, Optional ByVal area As Integer = 0, Optional ByVal lowestChk As Boolean = False, Optional ByRef safety As R32SafetyMeasurements = R32SafetyMeasurements.none,
                             Optional chkEN378 As Boolean = False)
        If room Is Nothing Then Exit Sub
        If ts Is Nothing Then Exit Sub

        ' Outputs are reset before any precondition check, so an early exit leaves empty limits
        ' and "n/a" texts, not the previous room's results.
        _areaLimit_A = Decimal.Zero
        _areaLimit_B = Decimal.Zero
        _areaLimit_QLMV = Decimal.Zero
        _areaText_A = ""
        _areaText_B = ""
        _areaText_C = ""
        _errorText = ""
        _graphArea = R32GraphAreas.none
        _graphAreaText = ""
        _equipmentText = "n/a"
        _measurementText = "n/a"
        _leakDetectorText = "n/a"
        _batteryKitText = "n/a"
        _calcCoef = Decimal.Zero
        _isIuInstallHeightOver1_8m = False
        _tsRefrigerant = Decimal.Zero
        _hasHWM = False

        ' Calculation only proceeds for a system with a document, unit setting, master outdoor
        ' unit and an R32 system division.
        If ts.Document Is Nothing OrElse ts.Document.UnitSetting Is Nothing Then Exit Sub

        Dim fouMaster As FixedOutdoorUnit = ts.GetSystemOuMaster()
        If fouMaster Is Nothing Then Exit Sub
        Dim sysDiv2 As FixedSystemDivision = ts.SystemDivision
        If sysDiv2 Is Nothing Then Exit Sub
        If sysDiv2.RefrigerantType <> RefrigerantTypeKeys.R32 Then Exit Sub

        _legEN378 = ts.LegislCompEN378
        If callRoomTab = True Then
            _legEN378 = chkEN378
        End If

        ' Cap is the smaller of the outdoor unit limit and 15.96 per indoor unit, so a system with
        ' no indoor units gets a cap of at most zero.
        _maxRefrigerant = Math.Min(fouMaster.LimitRefregarant, 15.96 * ts.IndoorUnits.Count)
        If _legEN378 = True Then
            Select Case sysDiv2.SystemCategoryKey
                Case SystemTypeKeys.SHRM_Advance_3pipe, SystemTypeKeys.SHRM_Advance_2pipe
                    _maxRefrigerant = Math.Min(_maxRefrigerant, 59.86)
            End Select
        End If

        _isSideBlow = fouMaster.PropertyImageName.ToLower.Contains("side")

        _ts = ts
        _roomName = room.RoomName

        Dim unitChanged As Boolean = False

        Dim unitS As UnitSetting = _ts.Document.UnitSetting

        ' In room-tab mode the stored room values are ignored in favour of the arguments.
        If callRoomTab = True Then
            If sysDiv Is sysDiv2 = False Then
                sysDiv2 = sysDiv
            End If
            _area = area
            _lowest = lowestChk
            _safetyMeasure = safety
        Else
            _area = room.Area
            _lowest = room.LowestCheck
            _safetyMeasure = room.R32Safety
        End If

        ' A room without area yields no limits.
        If _area = 0 Then Exit Sub

        If unitChanged = True Then
            _area = CInt(_area / 10.76391)
        End If

        _calcCoef = Decimal.Zero
        _isIuInstallHeightOver1_8m = False
        Dim individual As Boolean = True
        _selectableSafety = False

        ' Indoor units are matched to the room by name, and only those with a Room set are
        ' counted.
        Dim iusInRoom = _ts.IndoorUnits.Where(Function(unit) unit.Room IsNot Nothing AndAlso unit.RoomName = room.RoomName)

        For Each unit In iusInRoom
            Dim unitOK As Boolean = False

            Dim coef As Decimal = Decimal.Zero
            If unit.MasterDivision IsNot Nothing AndAlso unit.MasterDivision.R32Coef <> Decimal.Zero Then
                coef = unit.MasterDivision.R32Coef
            End If

            Dim isOver1_8 As Boolean = False
            ' The height check runs only for coefficient 1.8; elevation is taken relative to the
            ' room's floor when one is set, so a unit 2.0 above a floor at 0.5 gives 1.5 and does
            ' not count as over.
            If coef = "1.8" Then

                Dim elv As Decimal = unit.Elevation
                If room.Floor IsNot Nothing Then elv -= room.Floor.Elevation
                isOver1_8 = elv >= 1.8
            End If

            ' Keeps the smallest nonzero coefficient. For units with 2.2, 1.8 and 1.8, the first
            ' 1.8 becomes the minimum and sets the height flag; the second, being equal, can only
            ' switch that flag on.
            If coef <> Decimal.Zero AndAlso (_calcCoef = Decimal.Zero OrElse coef < _calcCoef) Then
                _calcCoef = coef
                _isIuInstallHeightOver1_8m = isOver1_8

                If unit.IsHotWaterModule = True Then
                    _hasHWM = True
                End If

                unitOK = True
            ElseIf coef = _calcCoef Then
                If _isIuInstallHeightOver1_8m = False Then
                    If isOver1_8 = True Then
                        _isIuInstallHeightOver1_8m = isOver1_8
                    End If
                End If
            End If

            ' Only the unit that just set a new minimum has its upstream path inspected; the first
            ' item feeding it must be a tube, and that tube's first feeding item decides the case.
            If unitOK = True AndAlso unit.InItems.Count > 0 Then
                Dim tb As Tube = TryCast(unit.InItems(0), Tube)
                If tb IsNot Nothing AndAlso tb.InItems.Count > 0 Then

                    ' The cases reduce to two flags: individual turns False when the path shares a
                    ' branch, header, multi flow selector or branching riser, and
                    ' _selectableSafety turns True when a single flow selector or shutoff valve is
                    ' found.
                    Select Case GlobalModule.GetObjectType(tb.InItems(0))
                        Case ObjectTypeKeys.トリプル
                            Exit Select

                        Case ObjectTypeKeys.電磁弁
                            Dim fs As FlowSelector = tb.InItems(0)
                            If fs.Master IsNot Nothing Then
                                If fs.Master.IsMulti = True Then
                                    individual = False
                                Else
                                    _selectableSafety = True
                                End If
                            End If

                        Case ObjectTypeKeys.シャットオフバルブ
                            _selectableSafety = True

                        Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー
                            individual = False

                            ' Behind a branch or header the search goes further upstream; a found
                            ' flow selector settles the case, and only without one is a shutoff
                            ' valve looked for.
                            Dim fs As FlowSelector = _ts.Connection.FindUpperFSUnit(tb.InItems(0), Nothing)
                            If fs IsNot Nothing Then
                                If fs.Master IsNot Nothing AndAlso fs.Master.IsMulti = False Then
                                    _selectableSafety = True
                                End If
                                Exit Select
                            End If

                            If _ts.Connection.FindUpperShutoffValve(tb.InItems(0), Nothing) IsNot Nothing Then
                                _selectableSafety = True
                            End If

                        ' Risers are followed by checkIUtoRiser, which updates the same flags.
                        Case ObjectTypeKeys.立ち管
                            Dim rs As Riser = tb.InItems(0)
                            checkIUtoRiser(rs, Nothing, individual)

                    End Select
                End If
            End If
        Next

        ' With no indoor units in the room, coefficient 2.2 is used when room(_ts) is True;
        ' otherwise the coefficient stays zero.
        If iusInRoom.Any = False Then
            If room(_ts) = True Then
                _calcCoef = 2.2
                _isIuInstallHeightOver1_8m = False
            End If
        End If

        ' Without a coefficient the stored room measure is cleared even in room-tab mode, and no
        ' limits are produced.
        If _calcCoef = Decimal.Zero Then
            room.R32Safety = R32SafetyMeasurements.none
            Exit Sub
        End If

        ' Under EN378, a lowest room gets limit A from the 0.061 factor and a QLMV limit from the
        ' 0.063 factor; other rooms use the 0.063 factor for A. Example: area 40, coefficient 2.2
        ' gives 5.36 and 5.54.
        If _legEN378 = True Then
            If _lowest = True Then
                _areaLimit_A = Math.Min(_maxRefrigerant, CalcEN378Refs(_area, _calcCoef, True))
                _areaLimit_QLMV = Math.Min(_maxRefrigerant, CalcEN378Refs(_area, _calcCoef, False))
            Else
                _areaLimit_A = Math.Min(_maxRefrigerant, CalcEN378Refs(_area, _calcCoef, False))
            End If
        Else
            _areaLimit_A = Math.Min(_maxRefrigerant, CalcRefrigerant(_area, _calcCoef, True))
        End If

        ' Limit B always uses the line B formula; with area 40 and coefficient 2.2 that is 0.1535
        ' × 40 × 2.2 = 13.508, stored as 13.50.
        _areaLimit_B = Math.Min(_maxRefrigerant, CalcRefrigerant(_area, _calcCoef, False))

        Dim weightU As String = _ts.Document.UnitSetting.GetUnitText(PhysicalUnitType.Weight, False)

        Dim limitValueA As Decimal = _areaLimit_A
        Dim limitValueB As Decimal = _areaLimit_B

        If unitChanged = True Then
            limitValueA = _areaLimit_A / 0.453592
            limitValueB = _areaLimit_B / 0.453592
        End If

        ' Limits are converted from the base unit to the document's display weight unit and shown
        ' with two decimals.
        Dim MrefstrA As String = unitS.BaseUnitToUnit(PhysicalUnitType.Weight, limitValueA).ToString("0.00")
        Dim MrefstrB As String = unitS.BaseUnitToUnit(PhysicalUnitType.Weight, limitValueB).ToString("0.00")

        _areaText_A = "<=" + MrefstrA + weightU
        ' With a hot water module only band (a) is offered, so the b and c texts are dashes.
        If _hasHWM = True Then
            _areaText_B = "-"
            _areaText_C = "-"
        Else
            _areaText_B = "<=" + MrefstrB + weightU
            _areaText_C = ">" + MrefstrB + weightU
        End If



        ' Charge compared against the limits is the system's additional charge amount.
        _tsRefrigerant = _ts.AdditionalChargeAmount(True)
        If unitChanged = True Then
            _tsRefrigerant = _tsRefrigerant * 0.453592
        End If

        Dim selectGrapicalArea As Boolean = False
        Dim selectGrapicalAreaText As Boolean = False

        ' Hot water module systems only have bands (a) and (d).
        If _hasHWM = True Then
            If _tsRefrigerant <= _areaLimit_A Then
                _graphArea = R32GraphAreas.AreaA
                _graphAreaText = "(a)"
            Else
                _graphArea = R32GraphAreas.AreaD
                _graphAreaText = "(d)"
                _errorText = R32ComplyText
            End If
        Else
            ' First matching case wins. With A 7.94, B 13.50 and a cap of 40, a charge of 10 gives
            ' (b), 20 gives (c) and 45 gives (d).
            Select Case _tsRefrigerant
                Case Is <= _areaLimit_A
                    _graphArea = R32GraphAreas.AreaA
                    _graphAreaText = "(a)"

                Case Is <= _areaLimit_B
                    _graphArea = R32GraphAreas.AreaB
                    _graphAreaText = "(b)"

                    ' In band (b) a lowest room takes the leak-detector path, except under EN378
                    ' when the charge is within QLMV; a room that is not lowest takes the area
                    ' path.
                    If _lowest = True Then
                        selectGrapicalAreaText = True
                        If _legEN378 = True Then
                            If _tsRefrigerant <= _areaLimit_QLMV Then
                                selectGrapicalArea = True
                                selectGrapicalAreaText = False
                            End If
                        End If
                    Else
                        selectGrapicalArea = True
                    End If

                Case Is <= _maxRefrigerant
                    _graphArea = R32GraphAreas.AreaC
                    _graphAreaText = "(c)"

                    ' In band (c) a lowest room is not compliant; other rooms take the
                    ' leak-detector path.
                    If _lowest = True Then
                        _errorText = R32ComplyText
                    Else
                        selectGrapicalAreaText = True
                    End If

                Case Else
                    _graphArea = R32GraphAreas.AreaD
                    _graphAreaText = "(d)"
                    _errorText = R32ComplyText

            End Select
        End If

        Dim leakDetectorIfSet = room.OnlyLeakDetectorIFSet(ts)

        Dim sfMeasures As R32SafetyMeasurements = R32SafetyMeasurements.none

        ' Selectability only matters on the leak-detector path, so it is cleared for every other
        ' result.
        If selectGrapicalAreaText = False Then
            _selectableSafety = False
        End If

        ' Band (a), band (d) and non-compliant results set neither flag and keep the "n/a" texts.
        If selectGrapicalArea = True Then '面積Ａ
            _equipmentText = ResourceUtility.GetInstance().GetString("D0001F1385")
            _measurementText = ResourceUtility.GetInstance().GetString("D0005F0215")

        ElseIf selectGrapicalAreaText = True Then '面積Ｂorc、

            If leakDetectorIfSet = True Then
                _equipmentText = ResourceUtility.GetInstance().GetString("D0005F0223")  'D0005F0223= Leak Detector
            Else
                _equipmentText = ResourceUtility.GetInstance().GetString("D0005F0216") '漏洩検知器(Leak Detector) & 非常段表示盤(XXX)
            End If

            ' Without a stored measure, the path decides: an individual path gives Individual, a
            ' shared path gives PumpDown. A stored Individual survives only when the path allows
            ' selection; any other stored value becomes PumpDown.
            If _safetyMeasure = R32SafetyMeasurements.none Then
                If individual = True Then
                    If leakDetectorIfSet = True Then
                        _measurementText = ResourceUtility.GetInstance().GetString("D0005F0224")
                        '充電接続具or遮断手段(各機器単位)(Charging connector or Shutoff Device (Individual)
                    Else
                        _measurementText = ResourceUtility.GetInstance().GetString("D0005F0217")
                        '充電接続具 or pump down(各機器単位)(Charging Connector or Pump down (Individual)
                    End If
                    sfMeasures = R32SafetyMeasurements.Individual
                Else
                    _measurementText = ResourceUtility.GetInstance().GetString("D0005F0209")
                    'PUMP DOWN
                    sfMeasures = R32SafetyMeasurements.PumpDown
                End If
            Else
                ' In this branch a measure is already stored. A stored Individual is kept when the
                ' path allows selection; otherwise the result is PumpDown.
                Dim partialDecidedFlag = True
                If _selectableSafety = True AndAlso _safetyMeasure = R32SafetyMeasurements.Individual Then
                    If leakDetectorIfSet = True Then
                        _measurementText = ResourceUtility.GetInstance().GetString("D0005F0224")
                        '充電接続具or遮断手段(各機器単位)(Charging connector or Shutoff Device (Individual)
                    Else
                        _measurementText = ResourceUtility.GetInstance().GetString("D0005F0217")
                        '充電接続具 or pump down(各機器単位)(Charging Connector or pump down (Individual)
                    End If
                    sfMeasures = R32SafetyMeasurements.Individual
                    partialDecidedFlag = False
                End If

                If partialDecidedFlag = True Then
                    _measurementText = ResourceUtility.GetInstance().GetString("D0005F0209")
                    'PUMP DOWN
                    sfMeasures = R32SafetyMeasurements.PumpDown
                End If
            End If
        End If

        ' The result goes back to wherever the inputs came from, so room-tab mode never writes to
        ' the room here.
        If callRoomTab Then
            safety = sfMeasures
        Else
            room.R32Safety = sfMeasures
        End If

        ' Leak detector text is set for both the area path and the leak-detector path.
        If selectGrapicalArea = True OrElse selectGrapicalAreaText = True Then
            _leakDetectorText = ResourceUtility.GetInstance().GetString("D0097F0018")
        End If

    End Sub

    ''' <summary>
    ''' Walks upstream from a riser or tube through chained risers. A riser with IsBranch makes
    ''' individual False, and recursion stops when the first feeding item is neither a tube nor a
    ''' riser.
    ''' </summary>
    Private Sub checkIUtoRiser(ByVal rs As Riser, ByVal tb As Tube, ByRef individual As Boolean)
        If rs IsNot Nothing Then
            If rs.IsBranch = True Then
                individual = False
            End If
            ' Exactly one of tbx and rsx can be non-Nothing, so the next call follows either the
            ' riser branch or the tube branch.
            If rs.InItems.Count > 0 Then
                Dim tbx As Tube = TryCast(rs.InItems(0), Tube)
                Dim rsx As Riser = TryCast(rs.InItems(0), Riser)
                checkIUtoRiser(rsx, tbx, individual)
            End If
        End If
        If tb IsNot Nothing Then
            If tb.InItems.Count > 0 Then
                Select Case GlobalModule.GetObjectType(tb.InItems(0))
                    Case ObjectTypeKeys.トリプル
                        Exit Select

                    Case ObjectTypeKeys.電磁弁
                        Dim fs As FlowSelector = tb.InItems(0)
                        If fs.Master IsNot Nothing Then
                            If fs.Master.IsMulti = True Then
                                individual = False
                            Else
                                _selectableSafety = True
                            End If
                        End If

                    Case ObjectTypeKeys.シャットオフバルブ
                        _selectableSafety = True

                    ' Unlike the indoor-unit loop in RefreshInfo, no further upstream search for a
                    ' flow selector or shutoff valve is made here.
                    Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー
                        individual = False

                    Case ObjectTypeKeys.立ち管
                        Dim rs2 As Riser = tb.InItems(0)
                        checkIUtoRiser(rs2, Nothing, individual)

                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refills the one shared table and returns the same DataSet instance each time. Rows are
    ''' spaced by AreaStep, and the current area gets its own row when it falls between two steps.
    ''' </summary>
    Private Function GetData(ByVal areaMin2 As Integer, ByVal areaMax2 As Integer) As DataSet

        Dim dt As DataTable = _graphDataSet.Tables.Item(0)
        dt.Clear()

        ' Area is capped at 250 to match the cap inside the limit formulas.
        Dim areaNow = Math.Min(_area, 250) '現在の面積　250超えの場合は補正

        For area = areaMin2 To areaMax2 Step AreaStep

            AddDataRow(dt, area) 'まず、間の値を入れていく

            ' Strict bounds stop a duplicate row: for area 42 the rows are 40, 42, 45, while area
            ' 45 reuses the step row 45, which AddDataRow then marks with the value.
            If areaNow > area AndAlso areaNow < area + AreaStep Then
                '現在の面積が250以下でかつ、間にあります
                AddDataRow(dt, areaNow) '現在値を挿入

            End If

        Next

        Return _graphDataSet

    End Function

    ''' <summary>
    ''' Columns left unset stay DBNull, so the chart leaves that series blank at that point; the
    ''' value column is only filled on the row whose area equals the current area.
    ''' </summary>
    Private Sub AddDataRow(ByVal dt As DataTable, ByVal area As Decimal)

        Dim row As DataRow = dt.NewRow

        Dim areaNow = Math.Min(_area, 250) '現在の面積　250超えの場合は補正

        row(0) = area 'area

        row(1) = _maxRefrigerant 'max area

        ' Line B is skipped for hot water module systems, matching the dashes in the texts.
        If _hasHWM = False Then
            row(2) = CalcRefrigerant(area, _calcCoef, False) 'Line b coef 1.8 coef 2
        End If

        ' Under EN378 with a lowest room, column 3 holds the 0.061-factor limit and column 5 the
        ' QLMV limit, mirroring the values RefreshInfo computes.
        If _legEN378 = True Then
            If _lowest Then
                row(3) = CalcEN378Refs(area, _calcCoef, True)
                If _hasHWM = False Then
                    row(5) = CalcEN378Refs(area, _calcCoef, False)
                End If
            Else
                row(3) = CalcEN378Refs(area, _calcCoef, False)
            End If

            If areaNow = area Then
                row(4) = _tsRefrigerant 'value
            End If
        Else

            row(3) = CalcRefrigerant(area, _calcCoef, True) 'Line a coef 1.8 coef 2

            If areaNow = area Then
                row(4) = _tsRefrigerant 'value
            End If
        End If

        dt.Rows.Add(row)

    End Sub

    ''' <summary>
    ''' Returns a limit rounded down to 0.01 and capped by _maxRefrigerant. Outside EN378, small
    ''' areas switch to the square-root formula: line A below 56 and line B below 14, or 38 and 10
    ''' for coefficient 1.8 with the unit mounted at or above 1.8.
    ''' </summary>
    Private Function CalcRefrigerant(ByVal area As Integer, ByVal coef As Decimal, ByVal isLineA As Boolean) As Decimal

        Dim returnDecimal As Decimal = Decimal.Zero

        Dim calcA As Boolean = False

        ' Under EN378 no thresholds apply, and the requested line's plain formula is used.
        If _legEN378 = False AndAlso coef > 0 Then
            If coef = "1.8" AndAlso _isIuInstallHeightOver1_8m = True Then

                If isLineA = True Then
                    If area < 38 Then calcA = True
                Else
                    If area < 10 Then
                        isLineA = True
                        calcA = True
                    End If

                End If

                ' For coefficient 1.8 mounted high, areas beyond the small-area thresholds are
                ' computed with coefficient 2.2 instead.
                If calcA = False Then coef = 2.2
            Else
                If isLineA = True Then
                    If area < 56 Then calcA = True

                Else
                    If area < 14 Then
                        isLineA = True
                        calcA = True
                    End If

                End If

            End If

        End If

        ' Thresholds are checked on the uncapped area; only the formulas see the cap at 250.
        area = Math.Min(area, 250)

        Dim calcRef As Decimal

        If isLineA = True Then
            If calcA = True Then

                ' Example for coefficient 2.2 and area 40: 0.5712983608753525 × 2.2 × √40 ≈ 7.949
                ' against 0.75 × 40 × 0.307 × 2.2 = 20.262, so 7.949 is kept and becomes 7.94.
                Dim x As Decimal = Math.Min(0.5712983608753525 * coef * area ^ (0.5), 0.75 * area * 0.307 * coef)

                calcRef = Math.Min(63.856, x) * 100

            Else

                ' Example for line A at area 100, coefficient 2.2: 0.25 × 100 × 0.307 × 2.2 =
                ' 16.885, giving 16.88.
                calcRef = Math.Min(63.856, 0.25 * area * 0.307 * coef) * 100

            End If

        Else

            calcRef = Math.Min(63.856, 0.1535 * area * coef) * 100

        End If

        ' Multiplying by 100 before the floor rounds down to two decimals, so a limit is never
        ' rounded up.
        calcRef = Math.Floor(calcRef)

        returnDecimal = calcRef / 100

        Return Math.Min(returnDecimal, _maxRefrigerant)

    End Function


    ''' <summary>
    ''' EN378 limit is area × coefficient × 0.061 when rcl is True, else × 0.063, rounded down to
    ''' 0.01 and capped. For area 40, coefficient 2.2 and rcl True: 88 × 0.061 = 5.368, giving 5.36.
    ''' </summary>
    Private Function CalcEN378Refs(ByVal area As Integer, ByVal coef As Decimal, ByVal rcl As Boolean) As Decimal
        Dim calcRef As Decimal = Decimal.Zero
        area = Math.Min(area, 250)

        If rcl = True Then
            calcRef = CDec(area * coef) * 0.061 * 100
        Else
            calcRef = CDec(area * coef) * 0.063 * 100
        End If

        calcRef = Math.Floor(calcRef)

        Dim limitRef As Decimal = calcRef / 100

        Return Math.Min(limitRef, _maxRefrigerant)

    End Function

    ''' <summary>
    ''' Runs only when no chart exists yet, so axis bounds and the Y maximum set here reflect the
    ''' state at the first Graph read.
    ''' </summary>
    Private Sub IntializeChart()

        _graph = New Chart()

        _graph.Width = 480
        _graph.Height = 320

        _graph.Series.Clear()

        ' One series per column after the area column, which also creates the QLMV series;
        ' CreateChart removes it when it does not apply.
        For i As Integer = 1 To _graphDataSet.Tables(0).Columns.Count - 1
            Dim columnName As String = _graphDataSet.Tables(0).Columns(i).ColumnName
            _graph.Series.Add(columnName)
            _graph.Series(columnName).ChartType = Charting.SeriesChartType.Line
            _graph.Series(columnName).XValueMember = _graphDataSet.Tables(0).Columns(0).ColumnName.ToString()
            _graph.Series(columnName).YValueMembers = columnName
        Next

        _graph.Series(LineA).Color = Color.Navy

        _graph.Series(LineA).LegendText = LineA + " - " + ResourceUtility.GetInstance().GetString("D0005F0197")

        If _hasHWM = False Then

            _graph.Series(LineB).Color = Color.DarkGreen

            _graph.Series(LineB).LegendText = LineB + " - " + ResourceUtility.GetInstance().GetString("D0005F0199")

        End If

        _graph.Series(RefMAX).Color = Color.Black
        _graph.Series(RefMAX).BorderWidth = 1
        _graph.Series(RefMAX).BorderDashStyle = Charting.ChartDashStyle.Dash
        _graph.Series(RefMAX).IsVisibleInLegend = False

        _graph.Series(Value).ChartType = Charting.SeriesChartType.Point
        _graph.Series(Value).Color = Color.Magenta
        _graph.Series(Value).MarkerStyle = Charting.MarkerStyle.Circle
        _graph.Series(Value).MarkerSize = 14
        _graph.Series(Value).IsVisibleInLegend = False

        _graph.ChartAreas.Clear()
        _graph.ChartAreas.Add("ChartArea1")

        Dim xAxis As Axis = _graph.ChartAreas(0).AxisX

        xAxis.Title = AreaStr
        xAxis.Minimum = AreaMin
        xAxis.Maximum = AreaMax
        xAxis.Interval = 25
        xAxis.MajorGrid.Enabled = True
        xAxis.MajorGrid.LineColor = Color.Silver
        xAxis.MinorGrid.Enabled = True
        xAxis.MinorGrid.LineColor = Color.Gainsboro

        Dim yAxis As Axis = _graph.ChartAreas(0).AxisY
        yAxis.Title = RefYStr
        yAxis.Minimum = RefrigerantMin
        yAxis.Maximum = RefrigerantMax

        ' First matching range wins, so a cap of exactly 15 gives 20 and 20 gives 30; caps above
        ' 50 keep the maximum of 75.
        Select Case _maxRefrigerant
            Case 0 To 15
                yAxis.Maximum = 20
            Case 15 To 20
                yAxis.Maximum = 30
            Case 20 To 30
                yAxis.Maximum = 40
            Case 30 To 40
                yAxis.Maximum = 50
            Case 40 To 50
                yAxis.Maximum = 60
        End Select

        yAxis.Interval = 10
        yAxis.MajorGrid.Enabled = True
        yAxis.MajorGrid.LineColor = Color.Silver
        yAxis.MinorGrid.Enabled = True
        yAxis.MinorGrid.LineColor = Color.Gainsboro

        yAxis = Nothing

        _graph.Legends.Clear()

        ' Legend placed manually; CreateChart resets its height and Y on each rebuild.
        Dim lg As Legend = _graph.Legends.Add("Legend1")
        lg.Position.Auto = False
        lg.Position.Width = 100
        lg.Position.Height = 10
        lg.Position.X = 65
        lg.Position.Y = 8

    End Sub

    ''' <summary>
    ''' Prepares the reused chart for the current results: title, X window, optional QLMV and line B
    ''' series, legend texts, then rebinding to fresh rows.
    ''' </summary>
    Private Sub CreateChart()

        If _graph Is Nothing Then
            IntializeChart()
        End If

        _graph.Titles.Clear()
        Dim strTitle As String = _roomName + ":" & ResourceUtility.GetInstance().GetString("D0005F0214")
        _graph.Titles.Add(strTitle)

        Dim areaMin1 As Integer = AreaMin
        Dim areaMax1 As Integer = AreaMax

        Dim areaNow = Math.Min(_area, 250) '現在の面積　250超えの場合は補正

        ' For a capped area of 230 or more the window moves but keeps its 225 span. Area 240 gives
        ' 115 to 340, and since 115 plus steps of 5 reaches 240, the value lands on a step row.
        If areaNow >= AreaMax Then
            areaMax1 = areaNow + 100
            areaMin1 = areaMax1 - 225
        End If

        Dim xAxis As Axis = _graph.ChartAreas(0).AxisX

        xAxis.Minimum = areaMin1
        xAxis.Maximum = areaMax1

        ' Where is evaluated lazily, so each Any or First re-reads the current series collection,
        ' including a series added just before.
        Dim lsQLMV = _graph.Series.Where(Function(sr) sr.Name = LineQLMV)
        If _legEN378 = True AndAlso _lowest = True Then
            If lsQLMV.Any = False Then
                Dim qlmv = _graph.Series.Add(LineQLMV)
                qlmv.ChartType = Charting.SeriesChartType.Line
                qlmv.XValueMember = _graphDataSet.Tables(0).Columns(0).ColumnName.ToString()
                qlmv.YValueMembers = LineQLMV
                qlmv.Color = Color.Brown
            End If

            If _hasHWM = True Then
                ' With a hot water module the QLMV series is dropped even under EN378 with a
                ' lowest room.
                _graph.Series.Remove(lsQLMV.First)
            End If
        Else
            If lsQLMV.Any = True Then
                _graph.Series.Remove(lsQLMV.First)
            End If
        End If

        Dim lsLimb = _graph.Series.Where(Function(sr) sr.Name = LineB)
        ' The line b series is removed with a hot water module and added back otherwise, for
        ' later reads of the reused chart.
        If lsLimb.Any = True AndAlso _hasHWM = True Then
            _graph.Series.Remove(lsLimb.First)
        ElseIf lsLimb.Any = False AndAlso _hasHWM = False Then
            Dim limb = _graph.Series.Add(LineB)
            limb.ChartType = Charting.SeriesChartType.Line
            limb.XValueMember = _graphDataSet.Tables(0).Columns(0).ColumnName.ToString()
            limb.YValueMembers = LineB
            limb.Color = Color.DarkGreen
            limb.LegendText = LineB + " - " + ResourceUtility.GetInstance().GetString("D0005F0199")
        End If


        ' GetData returns the same DataSet instance on every call, refilled in place.
        _graph.DataSource = Nothing
        _graph.DataSource = GetData(areaMin1, areaMax1)
        ' Legend size and position are reset first because the EN378 lowest-room case enlarges
        ' them, which would otherwise carry over to the next read.
        _graph.Legends(0).Position.Height = 10
        _graph.Legends(0).Position.Y = 8

        ' Legend texts follow the limit in each series: under EN378 with a lowest room, line A
        ' holds the 0.061-factor limit and QLMV the 0.063-factor limit.
        If _legEN378 = True Then
            If _hasHWM = False Then
                If _lowest = True Then
                    '配錯一系統に最下階があり配管内全ての室が同一の設備モジュールを使用する室内ユニットの場合

                    _graph.Legends(0).Position.Height = 14
                    _graph.Legends(0).Position.Y = 5
                    _graph.Series(LineA).LegendText = " RLC - " + ResourceUtility.GetInstance().GetString("D0005F0199")
                    _graph.Series(LineQLMV).LegendText = "QLMV - " + ResourceUtility.GetInstance().GetString("D0005F0197")
                Else
                    '配管内の一部の室が同一の設備モジュールを使用する場合　又は　異なる複数の設備モジュールを使用する場合
                    _graph.Series(LineA).LegendText = "QLMV - " + ResourceUtility.GetInstance().GetString("D0005F0197")
                End If
            End If
        Else
            _graph.Series(LineA).LegendText = LineA + " - " + ResourceUtility.GetInstance().GetString("D0005F0197")
        End If
        _graph.DataBind()

    End Sub

    ''' <summary>
    ''' Changes only the name used in the chart title; the limits are left as they are.
    ''' </summary>
    Public Sub SetRoomName(name As String)
        _roomName = name
    End Sub

End Class
