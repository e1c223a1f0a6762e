' Works out how much R32 refrigerant a room may hold for one tubing system, and builds a chart of
' those limits. RefreshInfo is the entry point. It resets every result and reads area, volume and
' flags from a TypingR32Info, or else from the Room. It takes the smallest nonzero coefficients of
' the room's indoor units and computes the (a) and (b) limits, plus the QLMV limit under EN378. It
' then places the system's additional charge in area (a) to (d), picks the equipment, measure and
' leak detector texts, and writes the chosen safety measure back. Graph builds its chart lazily
' from this state through CreateChart, IntializeChart, GetData and AddDataRow, so RefreshInfo must
' run before Graph is read.
Imports System.Drawing
Imports System.Windows.Forms.DataVisualization.Charting
Imports MultiLanguageUtility

Public Class CalcR32RefrigerantInfo
    ''' <summary>
    ''' Loaded in the constructor and copied into _errorText when the charge falls in area (d), or
    ''' in area (c) for a room flagged as lowest.
    ''' </summary>
    Public R32ComplyText As String = ""
    Private AreaStr As String = ""
    ''' <summary>
    ''' Default X axis range of the chart in square metres, and the row spacing GetData uses.
    ''' CreateChart shifts this range for rooms of 230 or more.
    ''' </summary>
    Private Const AreaMin As Integer = 5
    Private Const AreaMax As Integer = 230
    Private Const AreaStep As Integer = 5
    Private RefYStr As String = ""
    ''' <summary>
    ''' Default Y axis range in kg. IntializeChart lowers the maximum to between 20 and 60 when
    ''' _maxRefrigerant is 50 or less.
    ''' </summary>
    Private Const RefrigerantMin As Integer = 0
    Private Const RefrigerantMax As Integer = 75
    ''' <summary>
    ''' GetRoomDensityCalcVolume, CalcEN378Refs, GetData, AddDataRow and CreateChart all clamp to
    ''' this value. CalcRefrigerant uses the same number as a literal.
    ''' </summary>
    Public Const RoomAreaMax As Integer = 250   '計算上の面積の上限（ａ、ｂ領域の面積グラフの描画に影響あり）
    Private LineA As String = ""
    Private LineB As String = ""
    ''' <summary>
    ''' These are fixed column and series names, unlike LineA and LineB, whose names come from
    ''' resource texts.
    ''' </summary>
    Private Const RefMAX As String = "RefMAX"
    Private Const Value As String = "Value"

    '' 2018/03/01 追加
    Private _safetyMeasure As R32SafetyMeasurements = R32SafetyMeasurements.none

    ''' <summary>
    ''' The constructor sets this again to the same text. It names both the QLMV column and the QLMV
    ''' series.
    ''' </summary>
    Private LineQLMV As String = "QLMV"
    ''' <summary>
    ''' Limits in kg, each capped at _maxRefrigerant. They stay 0 when RefreshInfo stops early, and
    ''' the QLMV limit is set only for EN378 rooms flagged as lowest.
    ''' </summary>
    Protected _areaLimit_A As Decimal = 0
    Protected _areaLimit_B As Decimal = 0
    Protected _areaLimit_QLMV As Decimal = 0
    Protected _areaText_A As String = "-"
    Protected _areaText_B As String = "-"
    Protected _areaText_C As String = "-"
    Protected _errorText As String = ""
    ''' <summary>
    ''' Holds the single table built in the constructor. GetData refills it on every chart build,
    ''' and it is handed to the chart as its DataSource.
    ''' </summary>
    Protected _graphDataSet As System.Data.DataSet = Nothing
    Protected _graphArea As R32GraphAreas = R32GraphAreas.none
    Protected _graphAreaText As String = "-"
    Protected _equipmentText As String = "-"
    Protected _measurementText As String = "-"
    Protected _leakDetectorText As String = ""
    Protected _batteryKitText As String = ""
    ''' <summary>
    ''' Stays Nothing until Graph is read. RefreshInfo sets it back to Nothing so that the next read
    ''' rebuilds the chart from fresh results.
    ''' </summary>
    Protected _graph As System.Windows.Forms.DataVisualization.Charting.Chart = Nothing
    Private _roomName As String = ""
    Private _area As Integer = 0
    Private _roomHeight As Decimal = 0
    Private _roomHeightLessThan2_2m As Boolean = False
    ''' <summary>
    ''' _lowest picks the RLC/QLMV pair of EN378 limits, turns area (b) into step C and turns area
    ''' (c) into an error. _moveRestricted forces step C in area (b).
    ''' </summary>
    Private _lowest As Boolean = False
    Private _moveRestricted As Boolean = False
    ''' <summary>
    ''' The smallest nonzero coefficients among the room's indoor units. A value of 0 means none was
    ''' found, and RefreshInfo then stops before computing limits.
    ''' </summary>
    Private _calcCoef As Decimal = 0
    Private _calcCoefGG104 As Decimal = 0
    ''' <summary>
    ''' The system's additional charge in kg, compared against the limits and plotted as the Value
    ''' marker.
    ''' </summary>
    Private _tsRefrigerant As Decimal = 0
    Private _limitLength As Decimal = 0
    Private _ts As TubingSystem = Nothing
    ''' <summary>
    ''' The starting value applies only until RefreshInfo recomputes it. This value caps every
    ''' limit, marks the boundary between (c) and (d) and is drawn as the RefMAX line.
    ''' </summary>
    Private _maxRefrigerant As Decimal = 63.85D
    ''' <summary>
    ''' Set while walking the piping when a single-type flow selector or a shutoff valve feeds a
    ''' unit. RefreshInfo clears it again unless the result is step C.
    ''' </summary>
    Protected _selectableSafety As Boolean = False
    ''' <summary>
    ''' True when the outdoor unit's image name contains "side", in any letter case.
    ''' </summary>
    Private _isSideBlow As Boolean = False
    ''' <summary>
    ''' When True, line A and the QLMV line come from CalcEN378Refs instead of CalcRefrigerant.
    ''' </summary>
    Private _legEN378 As Boolean = False

    ''' <summary>
    ''' Becomes True only when a hot water module unit supplies the current smallest coefficient. It
    ''' drops line B and areas (b) and (c) from the results and the chart.
    ''' </summary>
    Private _hasHWM As Boolean

#Region "Property"

    Public ReadOnly Property RoomName As String
        Get
            Return Me._roomName
        End Get
    End Property

    Public ReadOnly Property AreaLimit_A As Decimal
        Get
            Return Me._areaLimit_A
        End Get
    End Property
    Public ReadOnly Property AreaLimit_B As Decimal
        Get
            Return Me._areaLimit_B
        End Get
    End Property
    Public ReadOnly Property AreaLimit_QLMV As Decimal
        Get
            Return Me._areaLimit_QLMV
        End Get
    End Property

    Public Property LimitLength As Decimal
        Get
            Return _limitLength
        End Get
        Set(value As Decimal)
            _limitLength = value
        End Set
    End Property
    Public ReadOnly Property AreaText_A As String
        Get
            Return Me._areaText_A
        End Get
    End Property
    Public ReadOnly Property AreaText_B As String
        Get
            Return Me._areaText_B
        End Get
    End Property
    Public ReadOnly Property AreaText_C As String
        Get
            Return Me._areaText_C
        End Get
    End Property

    Public ReadOnly Property EroorText As String
        Get
            Return Me._errorText
        End Get
    End Property
    Public ReadOnly Property GraphArea As R32GraphAreas
        Get
            Return Me._graphArea
        End Get
    End Property
    Public ReadOnly Property GraphAreaText As String
        Get
            Return Me._graphAreaText
        End Get
    End Property
    Public ReadOnly Property EquipmentText As String
        Get
            Return Me._equipmentText
        End Get
    End Property
    Public ReadOnly Property MeasurementText As String
        Get
            Return Me._measurementText
        End Get
    End Property
    Public ReadOnly Property LeakDetectorText As String
        Get
            Return Me._leakDetectorText
        End Get
    End Property
    Public ReadOnly Property BatteryKitText As String
        Get
            Return Me._batteryKitText
        End Get
    End Property
    ''' <summary>
    ''' Builds the chart once per RefreshInfo. Later reads return the same Chart, even after
    ''' SetRoomName.
    ''' </summary>
    Public ReadOnly Property Graph As System.Windows.Forms.DataVisualization.Charting.Chart
        Get
            If Me._graph Is Nothing Then
                Call Me.CreateChart()
            End If

            Return Me._graph
        End Get
    End Property
    Public ReadOnly Property SelectableSafety As Boolean
        Get
            Return Me._selectableSafety
        End Get
    End Property


#End Region

#Region "定数"

#End Region

#Region "構造体"

#End Region

#Region "Constructor"
    ''' <summary>
    ''' The column order sets the fixed indices AddDataRow writes to: 0 area, 1 RefMAX, 2 LineB, 3
    ''' LineA, 4 Value, 5 QLMV. The resource texts must differ from one another and from the fixed
    ''' names, since DataTable rejects duplicate column names and series are later looked up by
    ''' these names.
    ''' </summary>
    Public Sub New()
        R32ComplyText = ResourceUtility.GetInstance().GetString("D0081M0010")
        AreaStr = ResourceUtility.GetInstance().GetString("D0097F0028")
        RefYStr = ResourceUtility.GetInstance().GetString("D0005F0211")
        LineA = ResourceUtility.GetInstance().GetString("D0005F0212")
        LineB = ResourceUtility.GetInstance().GetString("D0005F0213")
        LineQLMV = "QLMV"

        Me._graphDataSet = New DataSet
        Dim dt As New DataTable
        dt.Columns.Add(AreaStr, GetType(Short))
        dt.Columns.Add(RefMAX, GetType(Decimal))
        dt.Columns.Add(LineB, GetType(Decimal))
        dt.Columns.Add(LineA, GetType(Decimal))
        dt.Columns.Add(Value, GetType(Decimal))
        dt.Columns.Add(LineQLMV, GetType(Decimal))
        Me._graphDataSet.Tables.Add(dt)
    End Sub

#End Region

#Region "Function"

    ''' <summary>
    ''' Scales a quantity to at most RoomAreaMax of floor. With 300 m² and 900, the density is 3 per
    ''' m², so the result is 250 × 3 = 750. Up to 250 m² the volume is returned as given.
    ''' </summary>
    Public Shared Function GetRoomDensityCalcVolume(area As Double, volume As Double) As Double

        Dim volumeKg As Double
        If area <= CalcR32RefrigerantInfo.RoomAreaMax Then
            volumeKg = volume
        Else
            Dim density As Double = 0
            ' Area is already above 250 here, so only a volume of 0 or less gives a result of 0.
            If volume > 0 AndAlso area > 0 Then
                density = volume / area
            End If

            volumeKg = CalcR32RefrigerantInfo.RoomAreaMax * density
        End If

        Return volumeKg

    End Function


    ''' <summary>
    ''' Each early exit below leaves the texts empty or "n/a", the graph area none and the limits 0.
    ''' It also leaves the room's stored safety measure untouched.
    ''' </summary>
    Public Sub RefreshInfo(room As Room, ts As TubingSystem, typingInfo As TypingR32Info)

        Me._areaLimit_A = 0
        Me._areaLimit_B = 0
        Me._areaLimit_QLMV = 0
        Me._areaText_A = ""
        Me._areaText_B = ""
        Me._areaText_C = ""
        Me._errorText = ""
        Me._graphArea = R32GraphAreas.none
        Me._graphAreaText = ""
        Me._equipmentText = "n/a"
        Me._measurementText = "n/a"
        Me._leakDetectorText = "n/a"
        Me._batteryKitText = "n/a"
        Me._calcCoef = 0
        Me._calcCoefGG104 = 0
        Me._roomHeightLessThan2_2m = False
        Me._tsRefrigerant = 0
        Me._hasHWM = False
        Me._graph = Nothing

        If room Is Nothing OrElse ts Is Nothing Then
            Exit Sub
        End If

        If ts.Document Is Nothing OrElse ts.Document.UnitSetting Is Nothing Then
            Exit Sub
        End If

        Dim ou As FixedOutdoorUnit = ts.GetSystemOuMaster()

        If ou Is Nothing Then
            Exit Sub
        End If

        Dim systemDivision As FixedSystemDivision = ts.SystemDivision
        If systemDivision Is Nothing OrElse systemDivision.RefrigerantType <> RefrigerantTypeKeys.R32 Then
            Exit Sub
        End If

        ' With typing info, the flammability flag alone turns on EN378. The toxicity flag turns it
        ' on only when the total charge is 6 kg or more and the typing info reports room density
        ' over the limit. Without typing info, the tubing system's flags defer to
        ' NeedCheckEN378Safety.
        If typingInfo IsNot Nothing Then
            Me._legEN378 = False

            If typingInfo.ChkEN378Flam Then
                Me._legEN378 = True
            ElseIf typingInfo.ChkEN378Tox Then
                Dim totalcharge As Double = ts.AdditionalChargeAmount(True)
                ' Converted to kg so that the 6 kg threshold applies in any unit setting.
                totalcharge = ConvertValue.BaseUnitToUnit(ts.Document.AppConfig.FirstRegiron, totalcharge, PhysicalUnit.kg)

                If totalcharge >= 6 Then
                    Me._legEN378 = typingInfo.IsOverRoomDencity
                End If
            End If
        Else
            Me._legEN378 = False

            If ts.LegislCompEN378 Then
                Me._legEN378 = ts.NeedCheckEN378Safety(room)
            ElseIf ts.LegislCompEN378_Tox Then
                Me._legEN378 = ts.NeedCheckEN378Safety(room)
            End If
        End If

        ' Each indoor unit allows 15.96 kg. With 3 units and an outdoor limit of 60, the cap is
        ' min(60, 47.88) = 47.88. With no indoor units the cap is 0.
        Me._maxRefrigerant = Math.Min(ou.LimitRefregarant, 15.96 * ts.IndoorUnits.Count)

        ' Only under EN378, the LCP cassette/ducted categories get a further cap of 59.86 kg.
        If Me._legEN378 Then
            Select Case systemDivision.SystemCategoryKey
                Case SystemTypeKeys.LCP_Cassette_LCP_Ducted, SystemTypeKeys.LCP_Cassette_LCP_Ducted_2WAY_MIDDLE
                    Me._maxRefrigerant = Math.Min(Me._maxRefrigerant, 59.86)
            End Select
        End If

        Me._isSideBlow = ou.PropertyImageName.ToLower.Contains("side")
        Me._ts = ts
        Me._roomName = room.RoomName

        If typingInfo IsNot Nothing Then
            Me._roomName = typingInfo.RoomName
        End If

        Dim isFeet As Boolean = False

        Dim uSetting As UnitSetting = Me._ts.Document.UnitSetting

        Dim volume As Decimal

        ' When typing info is given, every input comes from it instead of the Room: area, flags,
        ' stored safety measure and volume.
        If typingInfo IsNot Nothing Then
            If Not typingInfo.SystemDivision Is systemDivision Then
                systemDivision = typingInfo.SystemDivision
            End If
            Me._area = typingInfo.Area

            Me._roomHeightLessThan2_2m = typingInfo.HeightLessThan2_2m
            Me._lowest = typingInfo.LowestChk
            Me._moveRestricted = typingInfo.MoveRestrictedChk

            Me._safetyMeasure = typingInfo.R32Safety
            volume = typingInfo.Volume
        Else
            ' CInt rounds to the nearest integer, and halves go to the even number: 30.5 m²
            ' becomes 30 and 31.5 becomes 32.
            Me._area = CInt(room.Area)
            Me._roomHeightLessThan2_2m = room.HeightLessThan2_2m
            Me._lowest = room.LowestCheck
            Me._moveRestricted = room.MoveRestricted

            Me._safetyMeasure = room.R32Safety
            volume = room.Volume
        End If

        ' With zero area or volume there is no height to derive, so no limits are computed and no
        ' safety measure is written.
        If Me._area = 0 OrElse volume = 0 Then
            Exit Sub
        End If

        If isFeet Then
            '許容区画面積がm2の換算はRefrigerantLimitTableで行われている(RefrigerantLimitTable._row.RoomAreaInSquarMetre）
            Me._area /= 10.76391
            volume /= 35.3147
        End If

        ' Mean ceiling height, for example 75 m³ / 30 m² = 2.5 m.
        Me._roomHeight = volume / Me._area

        Me._calcCoef = 0
        Me._calcCoefGG104 = 0

        Dim isIndividual As Boolean = True

        Me._selectableSafety = False

        'GG 104 0.22以下なら個別対策型の可否は判定せずに可とする。
        '' 2018/06/19 計算式係数については、全てのIU中の最小値とする。（暫定対応）
        Dim Incs As IEnumerable(Of IndoorUnit) = (From unit As IndoorUnit In Me._ts.IndoorUnits
                                                  Where unit.Room IsNot Nothing AndAlso unit.RoomName = room.RoomName
                                      Select unit)

        For Each unit As IndoorUnit In Incs

            Dim isSetted As Boolean = False
            Dim coef As Decimal = 0

            If unit.MasterDivision IsNot Nothing AndAlso unit.MasterDivision.R32Coef <> 0 Then
                coef = unit.MasterDivision.R32Coef
            End If

            ' 0 stands for "not set", so the first unit's value is always taken. A unit
            ' without a coefficient leaves the running value as it is. isSetted marks the unit
            ' whose value is now current, and only that unit's piping and hot water module flag
            ' are checked below.
            If coef <> 0 AndAlso (Me._calcCoef = 0 OrElse coef < Me._calcCoef) Then
                Me._calcCoef = coef

                If unit.IsHotWaterModule Then
                    Me._hasHWM = True
                End If

                isSetted = True
            End If

            ' The GG104 minimum is tracked on its own. It does not depend on isSetted and does not
            ' trigger the piping check.
            Dim coefGG104 As Decimal = 0

            If unit.MasterDivision IsNot Nothing AndAlso unit.MasterDivision.R32CoefGG104 <> 0 Then
                coefGG104 = unit.MasterDivision.R32CoefGG104
            End If

            If coefGG104 <> 0 AndAlso (Me._calcCoefGG104 = 0 OrElse coefGG104 < Me._calcCoefGG104) Then
                Me._calcCoefGG104 = coefGG104
            End If

            ' The unit's first input is expected to be a Tube. The item feeding that tube decides
            ' whether safety is individual and whether it is selectable.
            If isSetted = True AndAlso unit.InItems.Count > 0 Then
                Dim inTube As Tube = TryCast(unit.InItems(0), Tube)
                If inTube Is Nothing OrElse inTube.InItems.Count = 0 Then
                    Continue For
                End If

                Dim ot As ObjectTypeKeys = GetObjectType(inTube.InItems(0))
                Dim fs As FlowSelector

                ' A 電磁弁 is read as a FlowSelector. A multi selector clears isIndividual and a
                ' single one makes safety selectable. A シャットオフバルブ makes it selectable, and a トリプル
                ' or any other type leaves both flags as they are.
                Select Case ot
                    Case ObjectTypeKeys.トリプル
                        Continue For
                    Case ObjectTypeKeys.電磁弁
                        fs = CType(inTube.InItems(0), FlowSelector)
                        If fs.Master Is Nothing Then
                            Continue For
                        End If
                        If fs.Master.IsMulti Then
                            isIndividual = False
                        Else
                            Me._selectableSafety = True
                        End If
                    Case ObjectTypeKeys.シャットオフバルブ
                        Me._selectableSafety = True
                    ' A branch or header rules out individual safety. Safety is selectable only if
                    ' an upstream single flow selector is found, or, when there is no flow
                    ' selector, an upstream shutoff valve.
                    Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー
                        isIndividual = False

                        fs = Me._ts.Connection.FindUpperFSUnit(inTube.InItems(0), Nothing)
                        If fs Is Nothing Then
                            Dim SOV As ShutoffValve = Me._ts.Connection.FindUpperShutoffValve(inTube.InItems(0), Nothing)
                            If SOV Is Nothing Then
                                Continue For
                            Else
                                Me._selectableSafety = True
                            End If
                        Else
                            If fs.Master IsNot Nothing Then
                                If Not fs.Master.IsMulti Then
                                    Me._selectableSafety = True
                                End If
                            End If
                        End If

                    ' checkIUtoRiser follows the riser chain and can clear isIndividual through
                    ' its ByRef argument.
                    Case ObjectTypeKeys.立ち管
                        Dim nextRiser As Riser = CType(inTube.InItems(0), Riser)
                        Me.checkIUtoRiser(nextRiser, Nothing, isIndividual)
                    Case Else
                        Continue For
                End Select
            End If
        Next unit

        'IUにつながっていないがRoomに属している（アイコンは描画されているが配管されていない）
        If Not Incs.Any AndAlso room(Me._ts) Then
            Me._calcCoef = 22 / 10
            Me._calcCoefGG104 = 22 / 10
        End If

        ' Here the Room's stored measure is reset even when typing info was given, and the limits
        ' stay 0.
        If Me._calcCoef = 0 Then
            room.R32Safety = R32SafetyMeasurements.none

            Return
        End If

        If Me._calcCoefGG104 = 0 Then
            room.R32Safety = R32SafetyMeasurements.none

            Return
        End If

        '面積制限を超えてはいけない。
        If Me._legEN378 Then
            If Me._lowest Then
                Me._areaLimit_A = Math.Min(Me._maxRefrigerant, Me.CalcEN378Refs(Me._area, Me._calcCoef, True))
                Me._areaLimit_QLMV = Math.Min(Me._maxRefrigerant, Me.CalcEN378Refs(Me._area, Me._calcCoef, False))
            Else
                Me._areaLimit_A = Math.Min(Me._maxRefrigerant, Me.CalcEN378Refs(Me._area, Me._calcCoef, False))
            End If
        Else
            Me._areaLimit_A = Math.Min(Me._maxRefrigerant, Me.CalcRefrigerant(Me._area, Me._roomHeight, Me._calcCoef, Me._calcCoefGG104, True))
        End If

        ' Line B always uses the IEC formula. With 30 m², a height of 2.5 m and coefficients of
        ' 2.2, it gives 10.13 kg, against 6.88 kg for the non-EN378 line A.
        Me._areaLimit_B = Math.Min(Me._maxRefrigerant, Me.CalcRefrigerant(Me._area, Me._roomHeight, Me._calcCoef, Me._calcCoefGG104, False))

        Dim unitText As String = Me._ts.Document.UnitSetting.GetUnitText(PhysicalUnitType.Weight, False)

        Dim areaA As Decimal = Me._areaLimit_A
        Dim areaB As Decimal = Me._areaLimit_B

        If isFeet Then
            areaA = CType(Me._areaLimit_A / 0.453592, Decimal)
            areaB = CType(Me._areaLimit_B / 0.453592, Decimal)
        End If

        ' Each limit is converted to the display weight unit and shown with two decimals, for
        ' example "<=6.88" followed by the unit text.
        Dim locAreaA As String = uSetting.BaseUnitToUnit(PhysicalUnitType.Weight, areaA).ToString("0.00")
        Dim locAreaB As String = uSetting.BaseUnitToUnit(PhysicalUnitType.Weight, areaB).ToString("0.00")

        Me._areaText_A = "<=" & locAreaA & unitText
        ' With a hot water module there is no (b) or (c) band, so both texts show "-".
        If Me._hasHWM = True Then
            Me._areaText_B = "-"
            Me._areaText_C = "-"
        Else
            Me._areaText_B = "<=" & locAreaB & unitText
            Me._areaText_C = ">" & locAreaB & unitText
        End If


        Me._tsRefrigerant = CType(Me._ts.AdditionalChargeAmount(True), Decimal)

        If isFeet Then
            Me._tsRefrigerant *= 0.453592
        End If
        Dim isStepB As Boolean = False '配管距離のチェックでシン管Bになったとき設置スペースを考慮する必要があるかどうかのチェック
        Dim isStepC As Boolean = False '配管距離のチェックでシン管Cになったフラグ

        ' Example with A = 6.88, B = 10.13 and a cap of 47.88: a charge of 5 kg is (a), 8 kg is
        ' (b), 20 kg is (c) and 50 kg is (d). With a hot water module only (a) and (d) exist, so 8
        ' kg is (d).
        If Me._hasHWM = True Then
            'HWMが存在する場合
            If Me._tsRefrigerant <= Me._areaLimit_A Then
                Me._graphArea = R32GraphAreas.AreaA
                Me._graphAreaText = "(a)"
            Else
                Me._graphArea = R32GraphAreas.AreaD
                Me._graphAreaText = "(d)"
                Me._errorText = Me.R32ComplyText
            End If
        Else
            Dim loc As Decimal = Me._tsRefrigerant

            If loc <= Me._areaLimit_A Then
                Me._graphArea = R32GraphAreas.AreaA
                Me._graphAreaText = "(a)"

            ElseIf loc <= Me._areaLimit_B Then
                Me._graphArea = R32GraphAreas.AreaB
                Me._graphAreaText = "(b)"
                If Me._lowest Then
                    isStepC = True
                    If Me._legEN378 AndAlso Me._tsRefrigerant <= Me._areaLimit_QLMV Then
                        isStepB = True
                        isStepC = False
                    End If
                Else
                    isStepB = True
                End If
                If Me._moveRestricted AndAlso (Not isStepC) Then
                    isStepB = False
                    isStepC = True
                End If

            ElseIf loc <= Me._maxRefrigerant Then
                Me._graphArea = R32GraphAreas.AreaC
                Me._graphAreaText = "(c)"
                If Me._lowest Then
                    Me._errorText = Me.R32ComplyText
                Else
                    isStepC = True
                End If

            Else
                Me._graphArea = R32GraphAreas.AreaD
                Me._graphAreaText = "(d)"
                Me._errorText = Me.R32ComplyText
            End If
        End If
        ' This flag chooses between the leak-detector-only texts and the standard texts for step
        ' C.
        Dim leakDetectorOnly As Boolean = room.OnlyLeakDetectorIFSet(ts)

        Dim errorType As R32SafetyMeasurements = R32SafetyMeasurements.none

        ' The selectable flag gathered from the piping counts only for step C, so it is shown as
        ' False in every other case.
        If Not isStepC Then
            Me._selectableSafety = False
        End If

        ' Step B sets fixed texts and leaves errorType at none, so the stored safety measure is
        ' reset to none.
        If isStepB Then
            Me._equipmentText = ResourceUtility.GetInstance().GetString("D0001F1385")

            Me._measurementText = ResourceUtility.GetInstance().GetString("D0005F0215")

        ElseIf isStepC Then

            If leakDetectorOnly Then
                Me._equipmentText = ResourceUtility.GetInstance().GetString("D0005F0223")
            Else
                Me._equipmentText = ResourceUtility.GetInstance().GetString("D0005F0216")
            End If

            ' With no stored measure, the piping decides: individual units get Individual, and
            ' anything else gets PumpDown.
            If Me._safetyMeasure = R32SafetyMeasurements.none Then
                'IU　個別

                If isIndividual Then
                    'IU　個別
                    If leakDetectorOnly Then
                        Me._measurementText = ResourceUtility.GetInstance().GetString("D0005F0224")
                    Else
                        Me._measurementText = ResourceUtility.GetInstance().GetString("D0005F0217")
                    End If

                    errorType = R32SafetyMeasurements.Individual
                Else
                    'ポンプダウン
                    Me._measurementText = ResourceUtility.GetInstance().GetString("D0005F0209")

                    errorType = R32SafetyMeasurements.PumpDown
                End If
            Else
                'ポンプダウン：個別設定時
                'IU　個別（優先）：個別設定時
                Dim isPD As Boolean = True
                If Me._selectableSafety AndAlso Me._safetyMeasure = R32SafetyMeasurements.Individual Then
                    If leakDetectorOnly Then
                        Me._measurementText = ResourceUtility.GetInstance().GetString("D0005F0224")
                    Else
                        Me._measurementText = ResourceUtility.GetInstance().GetString("D0005F0217")
                    End If

                    errorType = R32SafetyMeasurements.Individual
                    isPD = False
                End If
                If isPD Then
                    'ポンプダウン
                    Me._measurementText = ResourceUtility.GetInstance().GetString("D0005F0209")

                    errorType = R32SafetyMeasurements.PumpDown
                End If
            End If
        End If

        ' The result goes back to the typing info when one was given, and otherwise to the room,
        ' including none for steps other than C.
        If typingInfo IsNot Nothing Then
            typingInfo.R32Safety = errorType
        Else
            room.R32Safety = errorType
        End If

        ' The leak detector text is set only when step B or C applies, and otherwise stays "n/a".
        If isStepB OrElse isStepC Then
            Me._leakDetectorText = ResourceUtility.GetInstance().GetString("D0097F0018")
        End If
    End Sub

    ''' <summary>
    ''' Walks upstream from a riser or a tube. A branching riser clears individual. A riser's first
    ''' input is followed recursively as either a Tube or a Riser. The walk ends at an empty input
    ''' list, a トリプル, or an item of an unlisted type.
    ''' </summary>
    Private Sub checkIUtoRiser(rs As Riser, tb As Tube, ByRef individual As Boolean)

        If Not rs Is Nothing Then
            If rs.IsBranch Then
                individual = False
            End If

            If rs.InItems.Count > 0 Then
                ' At most one of these casts succeeds. If both give Nothing, the recursive call
                ' does nothing.
                Dim ntb As Tube = TryCast(rs.InItems(0), Tube)
                Dim nrs As Riser = TryCast(rs.InItems(0), Riser)
                checkIUtoRiser(nrs, ntb, individual)
            End If
        End If

        If Not tb Is Nothing Then
            If tb.InItems.Count > 0 Then
                Dim ot As ObjectTypeKeys = GetObjectType(tb.InItems(0))
                Dim fs As FlowSelector

                Select Case ot
                    Case ObjectTypeKeys.トリプル
                        Exit Sub
                    Case ObjectTypeKeys.電磁弁

                        fs = CType(tb.InItems(0), FlowSelector)
                        If fs.Master Is Nothing Then
                            Exit Sub
                        End If
                        If fs.Master.IsMulti Then
                            individual = False
                        Else
                            Me._selectableSafety = True
                        End If
                    Case ObjectTypeKeys.シャットオフバルブ

                        Me._selectableSafety = True

                    ' Unlike the piping walk in RefreshInfo, a branch or header here does not
                    ' search upstream for a flow selector or valve.
                    Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー
                        individual = False
                    Case ObjectTypeKeys.立ち管
                        Dim rs2 As Riser = CType(tb.InItems(0), Riser)
                        checkIUtoRiser(rs2, Nothing, individual)

                    Case Else
                        Exit Sub
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' limitLineDtからdundas dataset を編集作成する
    ''' </summary>
    ''' <param name="areaMin2"></param>
    ''' <param name="areaMax2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetData(areaMin2 As Integer, areaMax2 As Integer) As DataSet

        ' The table is shared, so it is cleared first and each chart build starts from empty rows.
        Dim dt As DataTable = Me._graphDataSet.Tables(0)
        dt.Clear()
        Dim roomAreaLimit As Integer = Math.Min(Me._area, RoomAreaMax)

        'グラフのX座標の長さ（field-refrigerantチェック欄の値）と各X座標での上限冷媒量、下限冷媒量と
        'グラフのX座標の長さとグラフ上限切片X座標が一致する場合とグラフのX座標の長さより大きいグラフ上限切片がある場合を抽出してチェックする。

        For areaX As Integer = areaMin2 To areaMax2 Step AreaStep

            Me.AddDataRow(dt, areaX)

            ' Adds a row at the room's own area when that area falls strictly between two steps.
            ' For 37 m² the rows run ..., 35, 37, 40, ... so the Value marker has a row to sit on.
            ' The literal 5 matches AreaStep.
            If roomAreaLimit > areaX AndAlso roomAreaLimit < areaX + 5 Then
                'グラフの上限面積（TBR）の座標が現在のデータの座標より大きい場合、１つ加算する 
                'グラフの上限面積（TBR）の座標と各数値データの座標の中間にあり、 
                Me.AddDataRow(dt, roomAreaLimit)
            End If

        Next

        ' Returns the shared DataSet, not a copy.
        Return Me._graphDataSet
    End Function

    '1行分のデータを追加する
    Private Sub AddDataRow(dt As DataTable, area As Decimal)
        Dim dr As DataRow = dt.NewRow

        ' This uses the same cap as GetData, so the marker row's area matches exactly.
        Dim roomAreaLimit As Integer = Math.Min(Me._area, RoomAreaMax)

        'X座標（面積）のデータを追加する
        dr.Item(0) = area
        dr.Item(1) = Me._maxRefrigerant
        ' Under a hot water module, the LineB cell stays empty.
        If Me._hasHWM = False Then
            'Y座標のデータ 1-2, 1-1，ref-MAX,マーカーの値を追加する。
            dr.Item(2) = Me.CalcRefrigerant(area, Me._roomHeight, Me._calcCoef, Me._calcCoefGG104, False)
        End If

        ' Under EN378, column 3 holds the RLC line for a room flagged as lowest and the QLMV line
        ' for other rooms. Column 5 holds QLMV only for a lowest room without a hot water module.
        If Me._legEN378 Then
            If Me._lowest Then
                dr.Item(3) = Me.CalcEN378Refs(CInt(area), Me._calcCoef, True)

                If Me._hasHWM = False Then
                    dr.Item(5) = Me.CalcEN378Refs(CInt(area), Me._calcCoef, False)
                End If
            Else
                dr.Item(3) = Me.CalcEN378Refs(CInt(area), Me._calcCoef, False)
            End If

            ' Only the row whose area equals the capped room area carries the charge. For 37 m²
            ' that is the inserted 37 row.
            If roomAreaLimit = area Then
                dr.Item(4) = Me._tsRefrigerant
            End If
        Else
            dr.Item(3) = Me.CalcRefrigerant(area, Me._roomHeight, Me._calcCoef, Me._calcCoefGG104, True)

            If roomAreaLimit = area Then
                dr.Item(4) = Me._tsRefrigerant
            End If
        End If

        dt.Rows.Add(dr)
    End Sub

    ''' <summary>
    ''' Example with 30 m², a height of 2.5 m and both coefficients 2.2. Line A gives max(5.07,
    ''' 6.88) = 6.88 kg and line B gives max(10.13, 6.88) = 10.13 kg, each then capped at
    ''' _maxRefrigerant.
    ''' </summary>
    Private Function CalcRefrigerant(area As Decimal, roomHeight As Decimal, coef As Decimal, coefGG104 As Decimal, isLineA As Boolean) As Decimal

        Dim result As Decimal = 0

        ' The GG104 coefficient may not exceed the room height. With a 2.0 m room and 2.2, the
        ' value 2.0 is used.
        coefGG104 = Math.Min(roomHeight, coefGG104)


        ' Same value as RoomAreaMax, so larger rooms produce flat lines.
        area = Math.Min(area, 250)

        Dim inflammableF As Double = 0.307    '冷媒可燃を示すパラメータ(R32=0.307)

        Dim zengo As Decimal = 0

        If isLineA Then
            ' Line A uses a quarter of area × coefficient × 0.307 and line B uses half. For 30 m²
            ' and 2.2 this gives 5.07 and 10.13.
            zengo = (area * coefGG104 * 0.25) * inflammableF
        Else
            zengo = (area * coefGG104 * 0.5) * inflammableF
        End If

        Dim large As Double

        ' Three quarters of the same product is an upper bound on nami: 15.20 for 30 m².
        large = (area * coefGG104 * 0.75) * inflammableF
        Dim coef2 As Decimal = coef

        ' When the room is taller than the GG104 coefficient, that coefficient replaces coef in
        ' the square-root formula.
        If roomHeight > coefGG104 Then
            coef2 = coefGG104
        End If

        ' For 30 m² and 2.2: 2.5 × 0.307^1.25 (about 0.2285) × 2.2 × √30 ≈ 6.88.
        Dim nami As Double = 2.5 * inflammableF ^ 1.25 * coef2 * area ^ 0.5
        'IEC60335
        nami = Math.Min(nami, large)

        ' The larger term wins, and the result is truncated to two decimals, for example 6.8838
        ' becomes 6.88.
        result = Math.Max(zengo, nami)
        result = Math.Floor(result * 100) / 100

        result = Math.Min(result, Me._maxRefrigerant)

        Return result
    End Function

    ''' <summary>
    ''' Example with 30 m² and 2.2: 30 × 2.2 × 0.061 × 100 = 402.6, which truncates to 402, giving
    ''' 4.02 kg. The 0.063 factor gives 415.8, then 415, then 4.15 kg.
    ''' </summary>
    Private Function CalcEN378Refs(area As Integer, coef As Decimal, rcl As Boolean) As Decimal

        Dim result As Decimal = 0
        area = Math.Min(area, RoomAreaMax)
        If rcl Then
            'Ｋ１（coef）、Ａ０（1m^3）（500*sq）
            result = area * coef * 0.061 * 100
        Else
            result = area * coef * 0.063 * 100
        End If

        ' Flooring after scaling by 100 truncates to two decimals and never rounds up.
        result = Math.Floor(result)

        result = result / 100

        Return Math.Min(result, Me._maxRefrigerant)

    End Function

    ''' <summary>
    ''' グラフ作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub IntializeChart()

        ' Creates a 480 × 320 chart with one line series per data column except the area column,
        ' axes with grids, and a manually placed legend.
        Me._graph = New Chart()
        Me._graph.Width = 480
        Me._graph.Height = 320
        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart takes no series, area or
        ' legend, so under Mono the chart stays blank; CreateChart still binds its table.
        If ChartCannotDraw Then Return

        'Series設定を消去する（初期化）
        Me._graph.Series.Clear()

        'Series設定
        For i As Integer = 1 To Me._graphDataSet.Tables(0).Columns.Count - 1

            ' Column 0 is the X value. Every other column becomes a line series named after it,
            ' including QLMV, which CreateChart later keeps or removes.
            Dim colName As String = Me._graphDataSet.Tables(0).Columns(i).ColumnName

            Me._graph.Series.Add(colName)

            Me._graph.Series(colName).ChartType = SeriesChartType.Line

            Me._graph.Series(colName).XValueMember = Me._graphDataSet.Tables(0).Columns(0).ColumnName.ToString

            Me._graph.Series(colName).YValueMembers = colName
        Next

        ' Series are looked up by the resource-derived column names, so these names must match the
        ' constructor's.
        Me._graph.Series(Me.LineA).Color = Color.Navy
        Me._graph.Series(Me.LineA).LegendText = Me.LineA & " - " & ResourceUtility.GetInstance().GetString("D0005F0197")

        'IUヒータがある場合はマクロでＺ軸は0に設定されている。
        If Me._hasHWM = False Then
            ' Under a hot water module the LineB series keeps its default style, and CreateChart
            ' later removes it.
            Me._graph.Series(Me.LineB).Color = Color.DarkGreen
            Me._graph.Series(Me.LineB).LegendText = Me.LineB & " - " & ResourceUtility.GetInstance().GetString("D0005F0199")
        End If

        Me._graph.Series(RefMAX).Color = Color.Black
        Me._graph.Series(RefMAX).BorderWidth = 1
        Me._graph.Series(RefMAX).BorderDashStyle = ChartDashStyle.Dash
        Me._graph.Series(RefMAX).IsVisibleInLegend = False

        ' The Value series is drawn as a single large circle at the system's charge.
        Me._graph.Series(Value).ChartType = SeriesChartType.Point
        Me._graph.Series(Value).Color = Color.Magenta
        Me._graph.Series(Value).MarkerStyle = MarkerStyle.Circle
        Me._graph.Series(Value).MarkerSize = 14

        Me._graph.Series(Value).IsVisibleInLegend = False

        Me._graph.ChartAreas.Clear()
        Me._graph.ChartAreas.Add("ChartArea1")


        Dim xAxis As Axis = Me._graph.ChartAreas(0).AxisX
        xAxis.Title = Me.AreaStr
        xAxis.Minimum = CalcR32RefrigerantInfo.AreaMin
        xAxis.Maximum = CalcR32RefrigerantInfo.AreaMax
        xAxis.Interval = 25  ' TitleのKey値　"X_Step"
        xAxis.MajorGrid.Enabled = True
        xAxis.MajorGrid.LineColor = Color.Silver
        xAxis.MinorGrid.Enabled = True
        xAxis.MinorGrid.LineColor = Color.Gainsboro

        Dim yAxis As Axis = Me._graph.ChartAreas(0).AxisY
        yAxis.Title = Me.RefYStr
        yAxis.Minimum = CalcR32RefrigerantInfo.RefrigerantMin
        yAxis.Maximum = CalcR32RefrigerantInfo.RefrigerantMax

        ' The first matching Case wins, so 15 maps to 20 and 20 maps to 30. A cap of 47.88 gives a
        ' maximum of 60, and anything above 50 keeps 75.
        Select Case Me._maxRefrigerant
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
            Case Else
        End Select

        yAxis.Interval = 10

        yAxis.MajorGrid.Enabled = True
        yAxis.MajorGrid.LineColor = Color.Silver
        yAxis.MinorGrid.Enabled = True
        yAxis.MinorGrid.LineColor = Color.Gainsboro

        yAxis = Nothing

        'Legendesの設定を消去(初期化)
        Me._graph.Legends.Clear()

        'Legendの設定
        ' Mono difference (GlobalModule.ChartCannotDraw): added as New Legend(name), as
        ' Legends.Add(name) does; Mono's LegendCollection lacks Add(String), and a call to it
        ' would keep this whole routine from running.
        Dim chartLegend As New Legend("Legend1")
        Me._graph.Legends.Add(chartLegend)
        ' Legend position values are percentages of the chart size.
        chartLegend.Position.Auto = False

        '凡例の大きさと表示位置の微調整
        chartLegend.Position.Width = 100
        chartLegend.Position.Height = 10 '改行がある場合、通常8にする。
        chartLegend.Position.X = 65
        chartLegend.Position.Y = 8 '改行がある場合、通常3にする。

    End Sub


    ''' <summary>
    ''' グラフの生成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateChart()

        ' Sets the title, shifts the X window for large rooms, keeps or removes the QLMV and LineB
        ' series, rebinds the refilled table and adjusts the legend texts.
        If Me._graph Is Nothing Then

            Call Me.IntializeChart()

        End If

        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart has no titles. The title is
        ' added as New Title(text), as Titles.Add(text) does: Mono's TitleCollection lacks
        ' Add(String), and a call to it would keep this whole routine from running.
        If Not ChartCannotDraw Then Me._graph.Titles.Clear()

        '部屋名：ＸＸＸＸＸの場合の満足条件
        Dim strRoomName As String = Me._roomName & ":" & ResourceUtility.GetInstance().GetString("D0005F0214")
        ''グラフタイトル
        If Not ChartCannotDraw Then Me._graph.Titles.Add(New Title(strRoomName))

        Dim xMin As Integer = CalcR32RefrigerantInfo.AreaMin
        Dim xMax As Integer = CalcR32RefrigerantInfo.AreaMax

        ' For rooms of 230 m² or more, the window is 225 m² wide and ends 100 past the capped
        ' area. 240 m² gives 115 to 340, and any room of 250 m² or more gives 125 to 350.
        Dim areaRoomMax As Integer = Math.Min(Me._area, CalcR32RefrigerantInfo.RoomAreaMax)

        If areaRoomMax >= CalcR32RefrigerantInfo.AreaMax Then

            xMax = areaRoomMax + 100
            xMin = xMax - 225

        End If

        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart has no area, series or legend
        ' to set; under Mono it gets only the table it would draw.
        If ChartCannotDraw Then
            Me._graph.DataSource = Me.GetData(xMin, xMax)
            Return
        End If

        Dim xAxis As Axis = Me._graph.ChartAreas(0).AxisX
        xAxis.Minimum = xMin
        xAxis.Maximum = xMax

        ' This query is deferred, so se.First runs it again and also finds a series added just
        ' below.
        Dim se = From sr As System.Windows.Forms.DataVisualization.Charting.Series In Me._graph.Series
                 Where sr.Name = Me.LineQLMV

        'LineQLMV（QLMV）の制御
        If Me._legEN378 AndAlso Me._lowest Then

            If se.Any = False Then
                Dim ser As System.Windows.Forms.DataVisualization.Charting.Series = Me._graph.Series.Add(Me.LineQLMV)
                ser.ChartType = SeriesChartType.Line
                ser.XValueMember = Me._graphDataSet.Tables(0).Columns(0).ColumnName.ToString
                ser.YValueMembers = Me.LineQLMV
                ser.Color = Color.Brown
            End If

            If _hasHWM Then
                Me._graph.Series.Remove(se.First())
            End If
        Else
            If se.Any Then
                Me._graph.Series.Remove(se.First())
            End If

        End If

        'ヒータ個別対策elseの制御
        Dim se2 = From sr As System.Windows.Forms.DataVisualization.Charting.Series In Me._graph.Series
                  Where sr.Name = Me.LineB

        ' Under a hot water module the LineB series is removed, which matches its empty column.
        If se2.Any AndAlso Me._hasHWM Then
            Me._graph.Series.Remove(se2.First())
        End If

        ' The DataSource is cleared, then set again to the refilled shared DataSet before binding.
        Me._graph.DataSource = Nothing

        Me._graph.DataSource = Me.GetData(xMin, xMax)

        '凡例の設定
        Me._graph.Legends.Item(0).Position.Height = 10 '改行がある場合、通常8にする。
        Me._graph.Legends.Item(0).Position.Y = 8 '改行がある場合、通常3にする。


        ' For an EN378 room flagged as lowest, the legend is made taller and moved up for the
        ' extra line. Line A is relabelled RLC with the D0005F0199 text and QLMV gets the
        ' D0005F0197 text. In other EN378 rooms, line A is labelled QLMV. With a hot water module,
        ' the label set by IntializeChart stays.
        If Me._legEN378 Then

            If Not Me._hasHWM Then

                If Me._lowest Then

                    Me._graph.Legends.Item(0).Position.Height = 14 '改行がある場合、通常8にする。
                    Me._graph.Legends.Item(0).Position.Y = 5 '改行がある場合、通常3にする。

                    Me._graph.Series(Me.LineA).LegendText = " RLC - " & ResourceUtility.GetInstance().GetString("D0005F0199")
                    Me._graph.Series(Me.LineQLMV).LegendText = "QLMV - " & ResourceUtility.GetInstance().GetString("D0005F0197")
                Else
                    Me._graph.Series(Me.LineA).LegendText = "QLMV" & " - " & ResourceUtility.GetInstance().GetString("D0005F0197")
                End If
            End If
        Else
            Me._graph.Series(Me.LineA).LegendText = Me.LineA & " - " & ResourceUtility.GetInstance().GetString("D0005F0197")
        End If


        ' Reads the table rows into the series by their X and Y members.
        Me._graph.DataBind()

    End Sub

    ''' <summary>
    ''' The name shows in the chart title only if the chart has not been built yet. The next
    ''' RefreshInfo overwrites it.
    ''' </summary>
    Public Sub SetRoomName(name As String)
        Me._roomName = name
    End Sub
#End Region

End Class
