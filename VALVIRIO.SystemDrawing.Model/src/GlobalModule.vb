Imports Belnedex.DrawingObjects

''' <summary>
''' The model's shared keys and helpers: the enums the documents, master data and dialogs
''' share, the drawing settings, and small helpers used across the model and the program.
''' </summary>
Public Module GlobalModule

#Region "Constants"
    ''' <summary>Side of one drawing block; the canvas is a grid of these blocks.</summary>
    Private Const BlockSize As Double = 200

    ''' <summary>Marks a master-data decimal that was left unset.</summary>
    Public Const UNFIXED_DECIMAL_VALUE As Decimal = Decimal.MinValue

    ''' <summary>
    ''' Mono difference: Mono's System.Windows.Forms.DataVisualization Chart is an empty shell. Its
    ''' BeginInit/EndInit, ChartAreas/Series.Add, DataBind and SaveImage throw NotImplementedException
    ''' and its Titles and Legends are Nothing, so it draws no chart. The chart dialogs skip the
    ''' chart's own calls under Mono and still work out and hold the values they would draw.
    ''' </summary>
    Public ReadOnly ChartCannotDraw As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
#End Region

#Region "Classes"
    ''' <summary>Drawing colours and settings shared by every page. AppConfig reads and writes them.</summary>
    Public Class SpgDrawingConfig
        Public Shared PaperColor As Color = Color.White
        Public Shared MarginColor As Color = Color.Gray
        Public Shared GridColor As Color = Color.Silver
        Public Shared GridLightColor As Color = Color.Gainsboro
        Public Shared PageCenterColor As Color = Color.LightSkyBlue
        Public Shared SystemBorderColor As Color = Color.Blue
        Public Shared DialogFormColor As Color = SystemColors.Control
        Public Shared InitTopViewBackColor As Color = Color.White
        Public Shared InitTopViewLineColor As Color = Color.Black
        Public Shared RefrigerantTube_2way As Color = Color.Blue
        Public Shared RefrigerantTube_3way As Color = Color.Red
        Public Shared InitRefrigerantTube_2way As Color = Color.Blue
        Public Shared ControlWire As Color = Color.Green
        Public Shared ControlWire_U3U4 As Color = Color.Green
        Public Shared ControlWire_U5U6 As Color = Color.DarkGreen
        Public Shared ControlWire_RS485 As Color = Color.Olive
        Public Shared ControlWire_シリアル As Color = Color.Teal
        Public Shared ControlWire_CentralControl_TccLink As Color = Color.DarkCyan
        Public Shared ControlWire_CentralControl_ScheduleTimerWiring As Color = Color.DarkOliveGreen
        Public Shared ControlWire_CentralControl_RS485 As Color = Color.Olive
        Public Shared ControlWire_CentralControl_Ethernet As Color = Color.SeaGreen
        Public Shared GroupingWire As Color = Color.Magenta
        Public Shared PowerSupplyWire_Single As Color = Color.Orange
        Public Shared PowerSupplyWire_Multiple As Color = Color.DarkOrange
        Public Shared PowerSupplyWire_OutIn As Color = Color.Brown
        Public Shared PowerSupplyWire_IndoorUnits As Color = Color.Chocolate
        Public Shared TubeError_LengthZero As Color = Color.Red
        Public Shared TubeError_LoopConnect1 As Color = Color.Red
        Public Shared TubeError_LoopConnect2 As Color = Color.OrangeRed
        Public Shared IuCoolErrorColor As Color = Color.Red
        Public Shared IuHeatErrorColor As Color = Color.Red
        Public Shared IuSensErrorColor As Color = Color.Red
        Public Shared InformationFontName As String = "Arial"
        Public Shared PrintItemBlockCount As Integer = 1
    End Class

    ''' <summary>Report font and the labels of the special system tabs.</summary>
    Public Class SpgConstants
        Public Const ReportFont As String = "Arial"
        Public Const TabCentralControl As String = "Central Controls"
        Public Const TabHeatExchange As String = "Ventilators"
        Public Const TabIsometric As String = "3D View"
    End Class

    ''' <summary>Cursors of the drawing modes, built from resource bytes on first access and shared.</summary>
    Public Class SpgCursors
        Private Shared _modeBallvalveCursor As Cursor

        Public Shared ReadOnly Property ModeBallvalveCursor() As Cursor
            Get
                If _modeBallvalveCursor Is Nothing Then
                    Using st As New IO.MemoryStream(My.Resources.ModeBallvalve)
                        _modeBallvalveCursor = New Cursor(st)
                    End Using
                End If
                Return _modeBallvalveCursor
            End Get
        End Property
    End Class

    ''' <summary>A rectangle in page coordinates; Y grows upwards, so Top is above Bottom.</summary>
    Public Class SdoRectangle
        Public Left As Double
        Public Top As Double
        Public Right As Double
        Public Bottom As Double

        Public ReadOnly Property Height As Double
            Get
                Return Top - Bottom
            End Get
        End Property

        Public Sub New(left As Double, top As Double, right As Double, bottom As Double)
            Me.Left = left
            Me.Top = top
            Me.Right = right
            Me.Bottom = bottom
        End Sub
    End Class

    ''' <summary>Tag of a print-item shape; ItemType tells what the shape stands for.</summary>
    Public Class ShapeTagItem
        Public Property ItemType As ObjectTypeKeys
    End Class

    ''' <summary>Tag of an accessory icon drawn beside an indoor or outdoor unit.</summary>
    Public Class IuAccIcon
        Public Property Type As IuAccType
        Public Property OwnerIU As IndoorUnit
        Public Property OwnerOU As OutdoorUnit
    End Class

    ''' <summary>Tag of an accessory icon drawn beside a leak detector interface.</summary>
    Public Class LdIFAccIcon
        Public Property Type As LdIFAccType
        Public Property OwnerLdIF As LeakDetectorIF
    End Class

    ''' <summary>Tag of an accessory icon drawn beside a flow selector or shut-off valve.</summary>
    Public Class FsSvAccIcon
        Public Property Type As FsSvAccType
        Public Property OwnerIU As IndoorUnit
        Public Property OwnerFS As FlowSelector
        Public Property OwnerSV As ShutoffValve
    End Class

    ''' <summary>Tag of a flow selector / shut-off valve icon.</summary>
    Public Class FsSvIconAttribute
        Public Property IsSingle As Boolean
    End Class

    ''' <summary>Tag of the address label shared by several flow selectors / shut-off valves.</summary>
    Public Class MultiFsSvAddressAttribute
    End Class

    ''' <summary>Additional refrigerant of one large PAC outdoor unit.</summary>
    Public Class LargePAC_SplitRefInfo
        Public Property OuModelName As String = String.Empty
        Public Property OuInithiaiCharge As Decimal
        Public Property AddCharge As Decimal
        Public Property CaptionOU As String = String.Empty
        Public Property DescriptOU As String = String.Empty
        Public Property CaptionAddRef As String = String.Empty
        Public Property DescriptAddRef As String = String.Empty
    End Class

    ''' <summary>Tag of an error marker on the page.</summary>
    Public Class ERROR_INFORMATION
        Public Enum ERROR_TYPE
            None = 0
            LoadInfomation
        End Enum

        Public Sub New(errorType As ERROR_TYPE)
            Me.ErrorType = errorType
        End Sub

        Public Property ErrorType As ERROR_TYPE
        Public Property LS_RequiredCooling As Boolean
        Public Property LS_Sensible As Boolean
        Public Property LS_HeatingLoads As Boolean
    End Class
#End Region

#Region "Region"
    ''' <summary>The region this build is made for; like AppConfig.FirstRegiron it is Europe.</summary>
    Public Function GetBuildRegionKey() As FirstRegionKeys
        Return FirstRegionKeys.Europe
    End Function

    ' Brand variant of the build: not set by this program's data.
    Public Property IsSolvimexBrand As Boolean

    ''' <summary>DX kits can be chosen only in the Japanese build.</summary>
    Public Function SelectableDxRegion() As Boolean
        Return GetBuildRegionKey() = FirstRegionKeys.Japanese
    End Function

    ''' <summary>Refrigerant saving is offered in the Japanese build.</summary>
    Public Function IsRefrigerantSavingRegion() As Boolean
        Return GetBuildRegionKey() = FirstRegionKeys.Japanese
    End Function

    ''' <summary>Capacities may be chosen in kW everywhere but in the Japanese build.</summary>
    Public Function kWSelectSupport() As Boolean
        Return GetBuildRegionKey() <> FirstRegionKeys.Japanese
    End Function

    ''' <summary>SEER/SCOP applies in Europe and Africa, and in the Middle East in pro mode.</summary>
    Public Function IsSeerRegion(isProMode As Boolean) As Boolean
        Select Case GetBuildRegionKey()
            Case FirstRegionKeys.Europe, FirstRegionKeys.Africa
                Return True
            Case FirstRegionKeys.MiddleEast
                Return isProMode
        End Select
        Return False
    End Function

    Public Function IsJapanLanguage() As Boolean
        Return MultiLanguageUtility.ResourceUtility.GetInstance().GetLanguageResource() = MultiLanguageUtility.ResourceUtility.LanguageResources.Japanese
    End Function

    ''' <summary>Pipe size down for U-type systems.</summary>
    Public Function AllowPipeSizeDown_Utype(division As FixedSystemDivision) As Boolean
        Return division IsNot Nothing AndAlso division.IsUtypeSystem
    End Function

    ''' <summary>Pipe size down for R32 systems of the Japanese build.</summary>
    Public Function AllowPipeSizeDown_R32JP(division As FixedSystemDivision) As Boolean
        Return division IsNot Nothing AndAlso division.RefrigerantType = RefrigerantTypeKeys.R32 AndAlso GetBuildRegionKey() = FirstRegionKeys.Japanese
    End Function
#End Region

#Region "Objects and shapes"
    ''' <summary>
    ''' The type of a shape's tag. A tool-box tag (master object, AccessoriesEnum value or ShapeTagItem)
    ''' gives the type of the unit it becomes when dropped; anything else gives None.
    ''' </summary>
    Public Function GetObjectType(obj As Object) As ObjectTypeKeys
        If TypeOf obj Is ISystemObject Then Return CType(obj, ISystemObject).ObjectType
        If TypeOf obj Is ShapeTagItem Then Return CType(obj, ShapeTagItem).ItemType
        If TypeOf obj Is FixedOutdoorUnit Then Return ObjectTypeKeys.室外機
        If TypeOf obj Is FixedIndoorUnit Then Return ObjectTypeKeys.室内機
        If TypeOf obj Is FixedVentilator Then Return ObjectTypeKeys.全熱交換ユニット
        If TypeOf obj Is FixedERVKit Then Return ObjectTypeKeys.ERVKit
        If TypeOf obj Is FixedHeaderBranch Then Return ObjectTypeKeys.ヘッダー
        If TypeOf obj Is FixedFlowSelector Then Return ObjectTypeKeys.電磁弁
        If TypeOf obj Is FixedPMVKit Then Return ObjectTypeKeys.PMVキット
        If TypeOf obj Is FixedShutoffValve Then Return ObjectTypeKeys.シャットオフバルブ
        If TypeOf obj Is FixedLeakDetectorIF Then Return ObjectTypeKeys.LeakDetectorIF
        If TypeOf obj Is FixedCentralController Then Return ObjectTypeKeys.マルチコントローラ
        If TypeOf obj Is AccessoriesEnum Then
            Select Case CType(obj, AccessoriesEnum)
                Case AccessoriesEnum.BallValve
                    Return ObjectTypeKeys.ボールバルブ
                Case AccessoriesEnum.EndCap
                    Return ObjectTypeKeys.エンドキャップ
                Case AccessoriesEnum.PageBreak
                    Return ObjectTypeKeys.PageBreak
                Case AccessoriesEnum.PMVKit
                    Return ObjectTypeKeys.PMVキット
                Case AccessoriesEnum.shutoffValve
                    Return ObjectTypeKeys.シャットオフバルブ
                Case AccessoriesEnum.LeakDetectorIF
                    Return ObjectTypeKeys.LeakDetectorIF
                Case AccessoriesEnum.HeaderBranch_1branch_4tubes, AccessoriesEnum.HeaderBranch_1branch_8tubes
                    Return ObjectTypeKeys.ヘッダー
                Case AccessoriesEnum.Riser_Type_A, AccessoriesEnum.Riser_Type_B, AccessoriesEnum.Riser_Type_A_B,
                     AccessoriesEnum.Riser_Up, AccessoriesEnum.Riser_Down, AccessoriesEnum.Riser_Through,
                     AccessoriesEnum.ThroughRiser, AccessoriesEnum.UpwardRiser, AccessoriesEnum.DownwardRiser
                    Return ObjectTypeKeys.立ち管
                Case AccessoriesEnum.StoryPolicyUpperLower, AccessoriesEnum.StoryPolicyUpper, AccessoriesEnum.StoryPolicyLower,
                     AccessoriesEnum.ChangeInternalDiameterWithoutConnection
                    Return ObjectTypeKeys.None
                Case Else
                    Return ObjectTypeKeys.電磁弁
            End Select
        End If
        Return ObjectTypeKeys.None
    End Function

    ''' <summary>The block that holds the point. Example: (350, 420) lies in Left 200, Bottom 400, Right 400, Top 600.</summary>
    Public Function GetBlockRect(pt As SdoPoint) As SdoRectangle
        Dim left As Double = Math.Floor(pt.X / BlockSize) * BlockSize
        Dim bottom As Double = Math.Floor(pt.Y / BlockSize) * BlockSize
        Return New SdoRectangle(left, bottom + BlockSize, left + BlockSize, bottom)
    End Function

    ''' <summary>The centre of the block that holds the point. Example: (350, 420) gives (300, 500).</summary>
    Public Function GetBlockCenter(pt As SdoPoint) As SdoPoint
        Dim rect As SdoRectangle = GetBlockRect(pt)
        Return New SdoPoint(rect.Left + BlockSize / 2, rect.Bottom + BlockSize / 2)
    End Function

    ''' <summary>Which way a line leaves basePoint towards nextPoint; the longer axis decides.</summary>
    Public Function GetLineDirection(pin As SdoPoint, basePoint As SdoPoint, nextPoint As SdoPoint) As TubeDirectionKeys
        Dim dx As Double = nextPoint.X - basePoint.X
        Dim dy As Double = nextPoint.Y - basePoint.Y
        If Math.Abs(dx) >= Math.Abs(dy) Then
            Return If(dx < 0, TubeDirectionKeys.Left, TubeDirectionKeys.Right)
        End If
        Return If(dy > 0, TubeDirectionKeys.Top, TubeDirectionKeys.Bottom)
    End Function

    ''' <summary>Removes the shape when it is still on the page; True when it was removed.</summary>
    Public Function SafelyRemoveShape(shapes As SdoShapeCollection, shape As SdoShape) As Boolean
        If shape Is Nothing OrElse Not shapes.Contains(shape) Then Return False
        shapes.Remove(shape, True)
        Return True
    End Function

    ''' <summary>
    ''' Label of a control line for the age of the units on it. Example: U3U4_Uh gives "U3,U4" when new,
    ''' "Uh(U3,U4)" when mixed and "Uh" when old.
    ''' </summary>
    Public Function CtrlLineName(line As LineType, age As AgeNumber) As String
        Dim newName As String
        Dim oldName As String
        Select Case line
            Case LineType.U1U2_Uv
                newName = "U1,U2"
                oldName = "Uv"
            Case LineType.U3U4_Uh
                newName = "U3,U4"
                oldName = "Uh"
            Case Else
                newName = "U5,U6"
                oldName = "Uc"
        End Select
        Select Case age
            Case AgeNumber.TypeNew
                Return newName
            Case AgeNumber.Mixed0and1
                Return String.Format("{0}({1})", oldName, newName)
        End Select
        Return oldName
    End Function

    ''' <summary>システム小区分の表示名 (区分キーの名前)</summary>
    Public Function GetSysSubCateName(subCategoryKey As SystemSubCategoryKeys, categoryKey As Integer) As String
        Return subCategoryKey.ToString()
    End Function

    ''' <summary>The central control of ts's document (of its Central Controls system; Nothing without one).</summary>
    Public Function GetInstanceCC(ts As TubingSystem) As CentralControl
        Dim central As TubingSystem = ts.OwnerCollection.ItemOfText("Central Controls")
        Return If(central Is Nothing, Nothing, CentralControl.GetInstance(central))
    End Function
#End Region

#Region "Controls"
    ''' <summary>Removes the tab at the index when there is one.</summary>
    Public Sub SafelyRemoveTab(tabPages As TabControl.TabPageCollection, index As Integer)
        If index >= 0 AndAlso index < tabPages.Count Then tabPages.RemoveAt(index)
    End Sub

    Public Sub BeginControlUpdate(ctrl As Control)
        IndoorUnitProperty.SuspendRedraw(ctrl)
    End Sub

    Public Sub EndControlUpdate(ctrl As Control)
        IndoorUnitProperty.ResumeRedraw(ctrl)
    End Sub

    ''' <summary>Enables or disables the control and its children; a colour given becomes their back colour.</summary>
    Public Sub SetCtrlEnabled(ctrl As Control, enabled As Boolean, Optional backColor As Color = Nothing)
        ctrl.Enabled = enabled
        For Each child As Control In ctrl.Controls
            child.Enabled = enabled
            If Not backColor.IsEmpty Then child.BackColor = backColor
        Next
    End Sub

    ''' <summary>Cut texts that do not fit with an ellipsis.</summary>
    Public Sub SetC1FlexGridEllipsisCharacter(grid As C1.Win.C1FlexGrid.C1FlexGrid)
        grid.Styles.Normal.Trimming = StringTrimming.EllipsisCharacter
    End Sub
#End Region

#Region "Data"
    Public Function ReadDBInteger(dr As IDataRecord, colName As String) As Integer
        If IsDBNull(dr(colName)) Then Return 0
        Return CInt(dr(colName))
    End Function

    Public Function ReadDBDecimal(dr As IDataRecord, colName As String) As Decimal
        If IsDBNull(dr(colName)) Then Return 0D
        Return CDec(dr(colName))
    End Function

    Public Function ReadDBDouble(dr As IDataRecord, colName As String) As Double
        If IsDBNull(dr(colName)) Then Return 0.0
        Return CDbl(dr(colName))
    End Function
#End Region

#Region "R32"
    ''' <summary>
    ''' Tube length allowed below a flow selector or shut-off valve for a room of the given area.
    ''' The room may take 2.5 x 0.307^1.25 x coef x sqrt(area) kg of R32 (the IEC 60335 term the
    ''' room charts use). The indoor units below hold about 0.2 kg per horsepower, which a
    ''' pump-down system (isPD) pulls back to the outdoor unit; each metre of tube holds about
    ''' 0.054 kg. The length is floored to a metre and capped at the gray limit: 120 for a multi
    ''' flow selector whose BranchCount is 4, 180 for other multi ones, 50 for a single one, 300 for a side-discharge
    ''' valve and 500 for any other valve. calcLengthToGrayLmt is True once the cap is reached.
    ''' </summary>
    Public Function CalcR32DlLimitLength(fs As FlowSelector, sv As ShutoffValve, isPD As Boolean, totalHP As Decimal, coef As Decimal,
                                         area As Decimal, isSideDischarge As Boolean, ByRef calcLengthToGrayLmt As Boolean, ByRef grayLmtLength As Decimal) As Decimal
        If fs IsNot Nothing Then
            If fs.Master IsNot Nothing AndAlso fs.Master.IsMulti Then
                grayLmtLength = If(fs.Master.BranchCount = 4, 120D, 180D)
            Else
                grayLmtLength = 50D
            End If
        Else
            grayLmtLength = If(isSideDischarge, 300D, 500D)
        End If
        Dim allowed As Double = 2.5 * 0.307 ^ 1.25 * CDbl(coef) * Math.Sqrt(Math.Max(0, CDbl(area)))
        If Not isPD Then allowed -= CDbl(totalHP) * 0.2
        Dim length As Decimal = Math.Max(0D, CDec(Math.Floor(allowed / 0.054)))
        calcLengthToGrayLmt = length >= grayLmtLength
        Return Math.Min(length, grayLmtLength)
    End Function
#End Region

#Region "Enums"
    Public Enum PhysicalUnitType
        None = 0
        Temperature = 1
        Capacity = 2
        Length = 3
        Diameter = 4
        Weight = 5
        AirFlow = 6
        Pressure = 7
        absolute_temperature = Temperature
        kW = Capacity
        Dimension = 10
        KiloWatt = Capacity
        c = Temperature
        Dencity = 13
        Power = Capacity
        Temp = Temperature
        RuleOfThumb = 16
        Currency = 17
        m = Length
        m3_min = AirFlow
        RefrigerantAmount = Weight
        MassOrWeight = Weight
        SmallLength = Length
        AirVolumePerTime = AirFlow
        m2kW = RuleOfThumb
        kPa = Pressure
        mm = Dimension
        Refrigerant_Capacity = Capacity
        Distance = Dimension
        CapacityIndoorSide = Capacity
        kg = Weight
        PhysicalLength = Length
        Heat = Capacity
        AirVolume = AirFlow
        Volume = 34
        TsrRateKw = Capacity
        CapKw = Capacity
        Density = Dencity
        UnitOfPipeDiameter = Diameter
        UnitOfPipeLength = Length
        StaticPressure = Pressure
        LengthSmall = Length
        LengthUnit = Length
        RefrigerantDensity = Weight
        Celsius = PhysicalUnit.Celsius
        Temperature_Fahrenheit = 45
    End Enum

    Public Enum ReservedLayerKeys
        None = 0
        Accessories = 11
        Unit = 10
        RefrigerantTubing = 1
        Tube = 1
        TubeLine = 1
        ControlWiringDecoration = 3
        LocalUnit = 10
        OtherLocalUnit = 11
        FieldUnit = 1
        Grid = 255
        ControlWiring = 2
        FreeEffect = 160
        PowerSupplyWiringDecoration = 5
        GroupControlWire = 104
        CircuitBreaker = 4
        OutdoorUnit = 100
        PowerSupplyWiring = 4
        Branch = 13
        RefrigerantInformation = 14
        TubingLength = 102
        SystemBorder = 105
        JointsInforMation = 120
        LeadLine = 270
        Icon = 120
        PipingAccessories = 901
        Information = 260
        FreeText_ControlWiring = 111
        TubeAccessories = 15
        UnitComment = 108
        圧力損失計算基準 = 5
        電源配線ID16 = 4
        Piping = 1
        PipingText = 102
        IndoorUnit = 10
        IndoorUnitText = 108
        OutdoorUnitText = 108
        BranchText = 120
        ControlWire = 2
        ControlConnector = 902
        CentralControl = 2
        PowerSupplyWire = 4
        WiringText = 903
        ControlWireU3U4 = 904
        ControlWireCoreU3U4 = 905
        HeaderJoint = 11
        TubingSize = 103
        Elevation = 906
        Debug = 907
        Controllers = 12
        BackGroundImage = 500
        IndoorUnitSymbol = 908
        Background = 255
        DrawingNormal = 1
        ReservedLayer04 = 4
        WidthDimension = 13
        Caption = 100
        FreeText_RefrigerantTubing = 110
        FreeText_PowerSupplyWiring = 112
        ThumbnailBack = 271
        Original_Image = 909
        AutoConnectionsRefrigerant = 13
        FrameData = 255
        Layer0 = 0
        Legend = 910
        ZK_LEGEND = 911
        D_DEVICE_LEGEND = 912
        ZKD_LEGEND = 913
        ControlWireU1U2 = 914
        ReservedLayer108 = 108
        ReservedLayer02 = 2
        ReservedLayer03 = 3
        OptionBox = 10
        配管露出 = 4
        FreeText = 106
        BlackBox = 10
        IndoorUnitCommentDetails = 108
        Tubing = 1
        Wiring = 2
        PowerSupply = 4
        MeasurementLayer = 915
        IndoorUnits = 10
        OthersSymbol = 10
        FixedOutdoorunit = 10
        FixedIndoorunit = 10
        ReservedLayer10 = 10
        ReservedLayer01 = 1
        ReservedLayer102 = 102
        ReservedLayer270 = 270
        ReservedLayer05 = 5
        Polygon = 1
        CentralControls = 12
        Hatch = 916
        indoorUnitComment = 108
        IndoorUnitAddress = 917
        FreeLine = 918
        TubingSystemName = 919
        UserInterface = 109
        Equipment = 10
        Indoor_LeakDetectorIF = 920
        WiredLine = 2
        PullBox = 4
        操作配線 = 2
        電源配線 = 4
        備考 = 108
        情報シンボル内蔵記号 = 120
        文消しの四角 = 102
        Riser = 11
        Text = TubingLength
    End Enum

    Public Enum FirstRegionKeys
        None = -1
        Europe = 1
        MiddleEast
        NorthAmerica
        [Global]
        China
        Japanese
        India
        Africa
        Africa_French
        Chekoslovakia
        Australia_Europe
        Singapore
        Other
        SouthAfricaA
        Oceania
        Norway
        Unknow
        Sweden
        Finland
        Middle_East_Asia
        Oversea
        UsAc
        Russia
        Turkey
        IA_METRIC
        Asia
        ASEAN
        Japan = Japanese
        Mideast = MiddleEast
    End Enum

    Public Enum PhysicalUnit
        None = 0
        feet
        Celsius
        FahrenHeit
        metre
        kg
        kW
        inch
        kBTU_h
        lbs
        mm
        m3_h
        cfm
        kcal_h
        Ton
        Pa
        In_WG
        m3_min
        l_sec
        cfh
        DBT_RH
        DBT_WBT
        WBT_RH
        ' The SEER/SCOP sheet's (ReportSheetOf_39) temperature, kW and m3/h unit texts.
        Temperature = Celsius
        PowerConsumption = kW
        AirFlowRateHour = m3_h
        Meter = metre
    End Enum

    Public Enum ReportNo
        InstrumentationDiagram = 38
        No_25 = 25
        Rpt26 = 26
        Rpt27 = 27
        Rpt29 = 29
        Rpt38 = 38
        LeedReport = 41
        InstrumentDiagram = 38
        No_38 = 38
        Rpt04 = 4
        Rpt05 = 5
        Rpt06 = 6
        Rpt07 = 7
        Rpt08 = 8
        RptSPC01 = 23
        Rpt09 = 9
        Rpt10 = 10
        Rpt11 = 11
        Rpt12 = 12
        Rpt14 = 14
        Rpt16 = 16
        Rpt17 = 17
        Rpt19 = 19
        Rpt20 = 20
        Rpt21 = 21
        Rpt22 = 22
        Rpt25 = 25
        Rpt28 = 28
        Rpt32 = 32
        Rpt33 = 33
        Rpt34 = 34
        Rpt35 = 35
        Rpt36 = 36
        Rpt37 = 37
        Rpt39 = 39
        Rpt40 = 40
        Submittal = 16
        SalesAssist = 17
        CertificateReport = 4
        FlexAirStand = 35
        PartLoadTable = 40
        SystemOverview = 4
        No_33 = 33
        No_1 = 1
        Rpt01 = 1
        Rpt02 = 2
        Rpt03 = 3
        Rpt15 = 15
        Rpt41 = 41
        Lighting = 41
        InstDiagSDO = 38
        RefrigerantPipingSchematicDiagram = 9
        OutdoorIndoorProfile = 12
        No16 = 16
        ParameterHiddenSheet = 1
        ProjectSummary = 2
        DecisionTree = 3
        CoolingReport = 5
        HeatingReport = 21
        CoefficientDerateReport = 7
        EnergyConsumptionReport = 8
        OtherSystemAirCOEDS = 26
        TCEDReportCoolingMaximum = 9
        TCEDReportHeatingRegionalMaximum = 10
        TCEDReport = 12
        RSTable = 29
        DXDrawing = 28
        SystemTCGDrawing = 11
        SystemDetailDrawing = 36
        OtherSystemAirAreaAndFlowRate = 32
        OtherSystemAirDuct = 33
        OtherSystemAirSummary = 34
        IndoorReport = 19
        OutdoorReport = 14
        OutdoorIndoorTable = 16
        OutdoorIndoorSiteRepresentative = 17
        CircuitSchematicChart = 6
        TypicalSchematicChart = 15
        RefrigerantPipeSizing = 20
        SelectionPipeSize = 22
        OtherSystemSchematicChart = 27
        ReportOutput_Prm31 = 37
        ReportOutput_Prm32 = 39
        ReportOutput_Prm33 = 23
        InstallationDiagram = 38
        SOV_FSEnginring = 132
        SOV_THSSCharge = 133
        SOV_THSSOtherCharge = 134
        OLD_SXD = 135
        SXDV2_PSEL = 136
        SOV_SalesOther = 137
        SOV_SDLD = 138
        SOV_ES = 139
        SCG_ES = 140
        PLD = 141
        CHK_Outdoor = 142
        SMMS = 143
        RAC = 144
        PEL = 5
        SEL = 7
        SD = 8
        SCSW = 15
        SPC = 23
        SO = 9
        SWD = 11
        PAWD = 12
        PWD = 14
        PWRWD = 37
        OPX_IPX = 25
        CadPiping = 32
        CadWiring = 33
        CadSystem = 34
        OptionMultiSheet = 4
        IndoorOutdoorProfile = 41
        Cover = 1
        Notes = 2
        Index = 3
        EquipmentList = 5
        OutdoorUnitList = 21
        UnitSpecification = 7
        SystemDiagram = 8
        OtherSystemList = 26
        BranchPipeList = 9
        PipingDiagram = 10
        PipeSizeList = 12
        WiringDiagram = 29
        DXKit = 28
        EquipmentSchedule = 11
        RefrigerantAmount = 36
        NoiseCalculation = 32
        ESPCalculation = 33
        Accessories = 34
        ControlList = 19
        FloorPlan = 14
        PerspectiveView = 16
        IsometricView = 17
        CapacityCalculation = 37
        EnergyConsumption = 39
        SeasonalPowerConsumption = 23
        CalculationSheet = 6
        MaterialList = 15
        PipeMaterialList = 20
        WiringMaterialList = 22
        OtherSystemMaterialList = 27
        MultiSystem = 25
        RegionalCertificate = 41
        No_4 = 4
        No_5 = 5
        No_7 = 7
        No_8 = 8
        No_23 = 23
        No_9 = 9
        No_12 = 12
        No_11 = 11
        No_37 = 37
        No_14 = 14
        No_15 = 15
        No_32 = 32
        No_34 = 34
        No_41 = 41
        Rpt24 = 24
        Rpt30 = 30
        Rpt31 = 31
        ParamDataSheet = 163
    End Enum

    ''' <summary>The class-name keys the quotation writes share the values of the master-table keys the unit pricing list writes.
    ''' noneCustom and UnableToGetObjectType are 0: the project quotation writes custom items and ball valves / end caps
    ''' with object key 0, which its custom tab and the equipment list (ReportSheetOf_05) read under those names.
    ''' The equipment lists (ReportSheetOf_05 / _07) look up the quotation's prices of a unit, option, controller, branch,
    ''' header, flow selector, DX kit part, valve, pipe or central controller under names of their own: aliases of the keys
    ''' the quotation writes them under.</summary>
    Public Enum UnitPriceObjectKeys
        None = 0
        InnerOption = FixedIndoorUnit_Option
        iu_opt = FixedIndoorUnit_Option
        FixedRemoteController = 3
        RemoteController = FixedRemoteController
        iu_rcd = FixedRemoteController
        FixedIndoorUnit_Option = 6
        OutdoorUnit
        LCDetail_JP
        LargePACDetail
        Piping = Piping_Diameters
        tube = Piping_Diameters
        Piping_Diameters = 12
        Ventilator
        FixedBranch
        Branch = FixedBranch
        bc = FixedBranch
        Indoorunit = 17
        DXKit_Details
        ERVKits
        LargePAC_ModelName
        Indoorunit_Options = FixedIndoorUnit_Option
        Outdoorunit_Options = 22
        CentralControllers
        RemoteControllers = FixedRemoteController
        Branches = FixedBranch
        HeaderBranches = 26
        FlowSelectors
        PMVKits
        ShutoffValves
        LeakDetectorIF
        FixedOutdoorUnit_Option = Outdoorunit_Options
        LargePAC = 32
        ou = OutdoorUnit
        noneCustom = None
        FixedDXKit_Detail = DXKit_Details
        FixedHeaderBranch = HeaderBranches
        FixedFlowSelector = FlowSelectors
        OutdoorOption = Outdoorunit_Options
        SubCooling = DXKit_Details
        YJoint = HeaderBranches
        InnerFlowSelector = FlowSelectors
        ou_opt1 = Outdoorunit_Options
        dc = DXKit_Details
        iu = Indoorunit
        hj = HeaderBranches
        mfs = FlowSelectors
        UnableToGetObjectType = None
        FixedLCDetail_JP = LCDetail_JP
        FixedLargePACDetail = LargePACDetail
        FixedOutdoorUnit = OutdoorUnit
        FixedIndoorUnit = Indoorunit
        FixedVentilator = Ventilator
        FixedERVKit = ERVKits
        FixedLeakDetectorIF = LeakDetectorIF
        FixedPMVKit = PMVKits
        FixedShutoffValve = ShutoffValves
        FixedCentralController = CentralControllers
        ERV = ERVKits
        PMV = PMVKits
        Valve = ShutoffValves
        ou_largePac = 61
        vent = Ventilator
        ervkit = ERVKits
        sv = ShutoffValves
        cc = CentralControllers
        IndoorUnitOption = 66
        LCUnitJP
    End Enum

    Public Enum GroupControlStats
        None = 0
        Header
        Follwer
        Individual = 0
        Group = 4
        Independent = 0
        Subordinate = 6
        grp_Y
        MasterOfGroup
        GroupControl
        Controlled
        ServiceMode
        MasterUnit
        GroupsTotalHeatEx
        親機
        子機
        Undefined
        FollowedDevice
        ControlDevice
        ONOFFANDFAN
        FAN
        SingleMode
        Disconnect
        SingleOrMaster
        Grouping
        AllUnits
        grFree
        ' The Central Controls thumbnail's units outside any group (with its headers) give the central control line's age.
        Normal = None
        Follower = Follwer
        Start = Header
        Leader = Header
        ControlTarget = Follwer
    End Enum

    Public Enum SystemTypeKeys
        None = 0
        SHRM_e
        SHRM_Advance_3pipe
        SHRM_Advance_2pipe
        SHRM_u
        SMMS_e
        SMMS_u_Classic_SystemCategory
        SMMS_u_SystemCategory
        SMMS_i
        XCT_HeatPump
        Side_blow_VRF
        MiNi_SMMS_R32_2series
        SMMS_i_Flex
        XCT_HeatRecovery
        SMMS_Infinity_SystemCategory
        XCT_CoolingOnly
        XCT_Mini2FAN_3ph
        MiNi_SMMS_e_08_10HP
        MiNi_SMMS
        SM_MiniR32_1fan
        FlexAir_2Series_SideBlow
        MiNi_SMMS_R32
        SMMS_i_Renewal
        SMMS_u2series_Renewal
        SMMS_u2series_Renewal_HiCOP
        SHRMe
        SMMS_e_SaveRefrigerant
        SMMS_u_HiCOP_SystemCategory
        SMMS_u2series
        SMMS_u2series_HiCOP
        MiNi_SMMS_e
        SMMSi_1
        XCT_Mini1FAN
        SMMS_7
        SMMS_u
        FlexAir_SideBlow
        TCC
        SMMS_u_HiCOP
        TCEU
        Simultaneous_series_AllFreshAir
        Simultaneous_series_OuterAir
        Aero
        Aero_Multi
        MiNi_SMMS_7
        LargePAC
        SuperMultiMini_1fan
        SMMS_u_SystemCategory_Manager
        SMMS_u_HiCOP_SystemCategory_Manager
        SMMS_u2series_Renewal_Manager
        XCT_Mini2FAN
        SMMS_u_HiCOP_SE
        SMMS_u_FlexAir_u10of20
        SMMS_u_FlexAir_u10series
        SMMS_u_FlexAir_u10series_HiCOP
        MiniSplit_u
        MiniMultiSplit_u
        SMMSi_2
        AERV
        AHU_A1
        AHU_A2
        AHU_HWS
        AHU_RZ
        AHU_SA
        AHU_SW
        HeaderHRHC
        LCP_Cassette_LCP_Ducted
        LCP_Cassette_LCP_Ducted_2WAY_MIDDLE
        FlexAir
        JPMini
        JPMini_2Series_SideBlow
        SuperMultiMini
        SHRM_5_Model
        SHRM_8_Model
        SHRM_e_DX
        SMMS_u_L2_Center
        SMMS_u_L2_Trunk
        SMMS_u_R77_Center
        SMMS_u_R77_Center_Eu
        SMMS_u_SE_Basic
        SMMSu
        SMMSe
        SMMS_i_FlexAir_u10of20
        SMMS_i_FlexAir_u10series_HiCOP
        SMMS_u_R410A
        SM_u_Flex_HiEff
        SM_u_Flex_HiEff_S
        SM_u_Flex_ColdRegion
        SHRM_e_SaveRefrigerant
        SHRM_Advance
        SMMS_u_NA
        MiniR32OU小容量_MINI
        MiniR32OU大容量_MINI
        CITY_MULTI_SHRMe
        AIR_NET_S_1_e
        AIR_NET_S_FAN_e
        SMMS_P
        SMMS_S
        DC_Inverter
        AC_Inverter
        DC_Inverter_Plus
        AC_Inverter_Plus
        AC_i_Flex
        City_Multi
        Mini_SMMS_R32_BCU
        Mini_SMMS_R32_CH_BOX_VAM
        Fresh_SHRM_Advance
        U_Fresh_SMMSInfinity
        U_Fresh_SMMS_u
        MiNi_SMMS_Standard
        MiNi_SMMS_Flexi
        U_SMMS_u
        Fresh_SMMS_u
        Cassette_4way
    End Enum

    Public Enum DxInnerMark
        None = 0
        ' TCEU inner pipes: DxKitProperty3.MakeButtonList walks each group as one range (first To last).
        Connect_Kit1
        Connect_Kit2
        Connect_Kit3
        Connect_Kit4
        Connect_Kit5
        Connect_Kit6
        ConnectExtB4
        BranchToBranch1
        BranchToBranch2
        BranchToBranch3
        BranchToBranch4
        BranchToBranchBD
        SubcoolHE
        BranchToFS1
        BranchToFS2
        BranchToFS3
        BranchToFS4
        BranchToFS5
        BranchToFS6
        SlideAdjust
        TCC4_LiqBranchUpToLiqBranchDown
        TCC4_LiqConnect_Kit1
        TCC4_LiqConnect_Kit2
        TCC4_LiqConnect_Kit3
        TCC2_LiqConnect_Kit1
        TCC2_LiqConnect_Kit2
        TCC3_LiqConnect_Kit1
        TCC3_LiqConnect_Kit2
        TCTC6_Br1_to_Br2_Gas
        TCTC6_Br1_to_Br2_Liq
        TCTC6_Br1_to_Br4_Liq
        TCTC6_Br2_to_Br3_Liq
        TCTC6_Br2_to_Br5_Liq
        TCTC6_Br4_to_Dx1_Liq
        TCTC6_Br4_to_Dx2_Liq
        TCTC6_Br5_to_Dx3_Liq
        TCTC6_Br5_to_Dx4_Liq
        TCTC6_Br3_to_Dx5_Liq
        TCTC6_Br2_to_Br3_Gas
        TCTC6_Br1_to_Br4_Gas
        TCTC6_Br2_to_Br5_Gas
        TCTC6_Br3_to_Dx6_Liq
        TCTC6_Br4_to_AHU1_Gas
        TCTC6_Br4_to_AHU2_Gas
        TCTC6_Br5_to_AHU3_Gas
        TCTC6_Br5_to_AHU4_Gas
        TCTC6_Br3_to_AHU5_Gas
        TCTC6_Br3_to_AHU6_Gas
        TCTC6_Dx1_to_AHU1_Liq
        TCTC6_Dx2_to_AHU2_Liq
        TCTC6_Dx3_to_AHU3_Liq
        TCTC6_Dx4_to_AHU4_Liq
        TCTC6_Dx5_to_AHU5_Liq
        TCTC6_Dx6_to_AHU6_Liq
        TCC2_AhuToBranch
        TCC3_BranchToAhu1
        TCC3_BranchToAhu2
        TCC4_GasBranchUpToAhu1
        TCC4_GasBranchUpToBranchDown
        TCC4_GasBranchDownToAhu2
        TCC4_GasBranchDownToAhu3
        TCC1_AhuToKit
        TCC4_GasConnect_Kit1
        TCC4_GasConnect_Kit2
        TCC4_GasConnect_Kit3
        TCC2_GasConnect_Kit1
        TCC2_GasConnect_Kit2
        TCC3_GasConnect_Kit1
        TCC3_GasConnect_Kit2
        TCTC5_Br1_to_Br2_Gas
        TCTC5_Br1_to_Br2_Liq
        TCTC5_Br1_to_Br3_Gas
        TCTC5_Br2_to_Br4_Gas
        TCTC5_Br1_to_Br3_Liq
        TCTC5_Br2_to_Br4_Liq
        TCTC5_Br3_to_Dx1_Liq
        TCTC5_Br3_to_Dx2_Liq
        TCTC5_Br4_to_Dx3_Liq
        TCTC5_Br4_to_Dx4_Liq
        TCTC5_Br2_to_Dx5_Liq
        TCTC5_Br3_to_AHU1_Gas
        TCTC5_Br3_to_AHU2_Gas
        TCTC5_Br4_to_AHU3_Gas
        TCTC5_Br4_to_AHU4_Gas
        TCTC5_Br2_to_AHU5_Gas
        TCTC5_Dx1_to_AHU1_Liq
        TCTC5_Dx2_to_AHU2_Liq
        TCTC5_Dx3_to_AHU3_Liq
        TCTC5_Dx4_to_AHU4_Liq
        TCTC5_Dx5_to_AHU5_Liq
        TCTC5_Br4_to_Dx5_Liq
        TCTC4_Br1_to_Br2
        TCTC4_Br1_to_Br3
        TCTC4_Br2_to_Dx1_Liq
        TCTC4_Br2_to_Dx2_Liq
        TCTC4_Br3_to_Dx3_Liq
        TCTC4_Br3_to_Dx4_Liq
        Pt1_AhuToKit
        Pt2_AhuToBranch
        Pt2_GasToKit1
        Pt2_GasToKit2
        Pt2_LiqToKit1
        Pt2_LiqToKit2
        Pt3_BranchToAhu1
        Pt3_BranchToAhu2
        Pt3_GasToKit1
        Pt3_GasToKit2
        Pt3_LiqToKit1
        Pt3_LiqToKit2
        Pt4_GasBranchUpToAhu1
        Pt4_GasBranchUpToBranchDown
        Pt4_GasBranchDownToAhu2
        Pt4_GasBranchDownToAhu3
        Pt4_LiqBranchUpToLiqBranchDown
        Pt4_GasToKit1
        Pt4_GasToKit2
        Pt4_GasToKit3
        Pt4_LiqToKit1
        Pt4_LiqToKit2
        Pt4_LiqToKit3
        V4TCTC_Br_to_AHU1
        V4TCTC_Br_to_AHU2
        V4TCTC_Br_to_AHU3
        V4TCTC_Br_to_AHU4
        V4TCTC_Br_to_Dx1
        V4TCTC_Br_to_Dx2
        V4TCTC_Br_to_Dx3
        V4TCTC_Br_to_Dx4
        V4TCTC_AHU_to_Dx1
        V4TCTC_AHU_to_Dx2
        V4TCTC_AHU_to_Dx3
        V4TCTC_AHU_to_Dx4
        TCTC6_Br_to_AHU1
        TCTC6_Br_to_AHU2
        TCTC6_Br_to_AHU3
        TCTC6_Br_to_AHU4
        TCTC6_Br_to_AHU5
        TCTC6_Br_to_Br_gas1
        TCTC6_Br_to_Br_gas2
        TCTC6_Br_to_Br_gas3
        TCTC6_Br_to_Dx1
        TCTC6_Br_to_Dx2
        TCTC6_Br_to_Dx3
        TCTC6_Br_to_Dx4
        TCTC6_Br_to_Dx5
        TCTC6_Br_to_Br_liq1
        TCTC6_Br_to_Br_liq2
        TCTC6_Br_to_Br_liq3
        TCTC6_Dx_to_AHU1
        TCTC6_Dx_to_AHU2
        TCTC6_Dx_to_AHU3
        TCTC6_Dx_to_AHU4
        TCTC6_Dx_to_AHU5
        TCTC6_Bl_Br_to_AHU1
        TCTC6_Bl_Br_to_AHU2
        TCTC6_Bl_Br_to_AHU3
        TCTC6_Bl_Br_to_AHU4
        TCTC6_Bl_Br_to_AHU5
        TCTC6_Bl_Br_to_AHU6
        TCTC6_Bl_Br_to_Br_gas1
        TCTC6_Bl_Br_to_Br_gas2
        TCTC6_Bl_Br_to_Br_gas3
        TCTC6_Bl_Br_to_Br_gas4
        TCTC6_Bl_Br_to_Dx1
        TCTC6_Bl_Br_to_Dx2
        TCTC6_Bl_Br_to_Dx3
        TCTC6_Bl_Br_to_Dx4
        TCTC6_Bl_Br_to_Dx5
        TCTC6_Bl_Br_to_Dx6
        TCTC6_Bl_Br_to_Br_liq1
        TCTC6_Bl_Br_to_Br_liq2
        TCTC6_Bl_Br_to_Br_liq3
        TCTC6_Bl_Br_to_Br_liq4
        TCTC6_Bl_Dx_to_AHU1
        TCTC6_Bl_Dx_to_AHU2
        TCTC6_Bl_Dx_to_AHU3
        TCTC6_Bl_Dx_to_AHU4
        TCTC6_Bl_Dx_to_AHU5
        TCTC6_Bl_Dx_to_AHU6
        NonDefineMark
        DX1_TC_EU
        DX2_TC_EU
        DX3_TC_EU
        DX4_TC_EU
        DX5_TC_EU
        DX6_TC_EU
        DX1_TCTC_EU
        DX2_TCTC_EU
        DX3_TCTC_EU
        DX4_TCTC_EU
        DX5_TCTC_EU
        DX6_TCTC_EU
        TC_EU_DX1_TC_EU_4Pipe
        TC_EU_DX2_TC_EU_4Pipe
        TC_EU_DX3_TC_EU_4Pipe
        TC_EU_DX4_TC_EU_4Pipe
        V4TCTC_Br1_to_AHU1
        V4TCTC_Br1_to_Br2_liq
        V4TCTC_Br1_to_Dx1
        V4TCTC_Br2_to_Br3_liq
        V4TCTC_Br2_to_Dx2
        V4TCTC_Br3_to_DX3
        V4TCTC_Br3_to_Dx4
        V4TCTC_Br1_to_Br2_gas
        V4TCTC_Br2_to_Br3_gas
        V4TCTC_Br2_to_AHU2
        V4TCTC_Br3_to_AHU3
        V4TCTC_Br3_to_AHU4
        V4TCTC_AHU4_to_Dx1
        V4TCTC_AHU3_to_Dx2
        V4TCTC_AHU2_to_Dx3
        V4TCTC_AHU1_to_Dx4
        V4TCTC_Dx4_to_AHU4_Liq
        V4TCTC_Br1_to_AHU2_gas
        TCC4_LiqBranchUp_AhuToBranchDown
        TCC4_LiqBranchDown_ToAhu2
        TCC4_LiqBranchDown_ToAhu3
        Line_Seal
        TCTC4_Br2_to_AHU1_Gas
        TCTC4_Dx1_to_AHU1_Liq
        TCTC4_Br2_to_AHU2_Gas
        TCTC4_Dx2_to_AHU2_Liq
        TCTC4_Br3_to_AHU3_Gas
        TCTC4_Dx3_to_AHU3_Liq
        TCTC4_Br3_to_AHU4_Gas
        TCTC4_Dx4_to_AHU4_Liq
        TCC2_DxToBranch1
        TCC2_DxToBranch3
        TCC2_DxToBranch2
        TCC2_DxToBranch4
        TCC3_inToBranchGas
        TCC3_DxGasToBranchGas1
        TCC3_DxLiqToBranchLiq1
        TCC3_DxGasToBranchGas2
        TCC3_DxLiqToBranchLiq2
        ' The CAD schematic's Dx kit details read a multi-valve kit's pipes by these names, kit by kit
        ' (suction1 + i, discharge1 + i, connection1 + i): the pipes SetDxTube2way / SetDxTube3way keep.
        suction1 = Connect_Kit1
        discharge1 = BranchToFS1
        connection1 = BranchToBranch1
    End Enum

    Public Enum InputModeTypes
        None = 0
        冷媒配管
        操作配線
        電源配線
        ' The drawing wrapper's mode for control wires (drawn, pasted, undone) is the wiring view's mode (Wiring).
        ControlWire = 11
        Pipe = 5
        ' The print item dialog tags a system diagram's details with these; the print item reads them under the
        ' piping and wiring modes' names.
        Refrigerant = 冷媒配管
        ControlWiring = 操作配線
        PowerSupplyWiring = 電源配線
        FloorEdit = 9
        Piping = 冷媒配管
        Wiring = 11
        ' The wiring views' modes: the wiring view's Power Wiring box redraws the power wires in the first, and
        ' both lock the units' shapes for hand wiring.
        InputWiring = Wiring
        ' The drawing wrapper's mode for refrigerant pipes (drawn, pasted, undone) is the piping view's mode.
        Tube = 冷媒配管
        冷媒配管_斜め = 14
        [Select]
        ' The power wiring view's mode, in which a right click beside the drawing offers power wire input.
        PowerWiring = [Select]
        InputPowerWiring = [Select]
        CentralPipe = 18
        ' The floor grid's focus sets these three again, so the floors' layers follow the floor shown: the power
        ' wiring, piping and wiring views' modes.
        PowerDrawing = [Select]
        LayerEdit = 20
        instUnit
        SingleDrawing_Easy = 冷媒配管
        SingleDrawing_Normal = Wiring
        ' The view a system is duplicated in (and the error list's power wire row) reads the power wiring view's mode.
        PowerWire = [Select]
        Component = 25
        IMS
        ' The installation diagram's system tree tags its diagrams ControlWire (refrigerant piping),
        ' Pipe (control wire) and CentralPipe (power wire); its layer lookup reads them under these names.
        Drawing = ControlWire
        CoolingPipe = Pipe
        PowerSupplyLine = CentralPipe
        Normal = 冷媒配管
        Move = 31
        LargePacRiser
        ' The page's delete handler reads the wiring views' modes under these names (the decorations, wires and texts
        ' each view deletes leave the system's lists there): CCM the wiring view's, Airflow the power wiring view's.
        CCM = Wiring
        Airflow = [Select]
        ' The drawing wrapper's mode for power wires (drawn, pasted, undone) is the power wiring view's mode.
        PowerSupplyWire = [Select]
        Symbol = 36
        ' The view a system is duplicated in reads the wiring view's mode.
        wire = Wiring
        ' The tab change leaves the power wire layers as the view set them only in this mode: the power wiring view's.
        Magic = [Select]
        ' The tab change redraws and shows the power wires again in this mode when the wiring view's Power Wiring box
        ' is checked: the wiring view's mode.
        WiringType = Wiring
        LargePacBranch = 40
        BlockEdit
        EditIndoorOutdoor
        EditIndoorPipeing
        InsertDuctSystem
        InsertPipingSystem
        InputTubing
        Pipings
        PipingsSlant
        Wires
        PowerWires
        TextBox
        LinkLine
        DecorationLine
        冷媒配管_操作配線
        ' The initial mode a system is built with and returns to from the Central Controls tab: refrigerant piping.
        InitMode = 冷媒配管
        ObjectPipeConnection = 冷媒配管
        ' The installation diagram's drop guide reads the same three diagrams under these names.
        RemoteUnit = ControlWire
        Line = Pipe
        LightSensor = CentralPipe
    End Enum

    Public Enum FanSpeeds
        None = 0
        Medium = 1
        MediumPlus = 2
        MediumHigh = 3
        LowPlus = 4
        Low = 5
        High = 6
        ' The design import brings a sheet's speed within a model's speeds: one-speed models to MEDIUM1 and three-speed
        ' ones from High to MEDIUM3, both High, the top speed each model has (Document.GetProjectDefaultFanSpeed).
        MEDIUM1 = High
        MEDIUM2
        MEDIUM3 = High
        LowMedium
        SpeedHI = High
        SpeedMediumPlus = MediumPlus
        SpeedMedium = Medium
        SpeedLowPlus = LowPlus
        SpeedLOW = Low
    End Enum

    Public Enum ProductEnum
        None = 0
        ' SystemModelKey of the master data compares with these (101 VRF, 102 LC, 103 IMS, 104 RAC).
        VRF = 101
        LC = 102
        IMS = 103
        SingleSplit = 105
        ' The IMS product: the dialogs list it as MultiSplit and compare it with SystemModelKey 103.
        MultiSplit = IMS
        PACKAGE = 107
        VRV
        LanewayDMS
        MultiDMS
        ' The tool box lists LC units under Cooling and SplitPLFY, the LC and SingleSplit the dialogs store.
        SplitPLFY = SingleSplit
        [Nothing] = 112
        PAC
        HomePAC
        スーパーエコキュート
        マルチタイプ
        ACP
        FreshAir
        Cooling = LC
        MULTI = 120
        RELAY
        Simple
        GMF
        R2Series
    End Enum

    Public Enum LCType
        None = 0
        SplitSingle = 1
        SplitTwin = 2
        SplitTriple = 3
        SplitDoubleTwin = 4
        SiteSplit
        GroupSplit
        ZoneSplit
        distributedSplit
        [Single]
        Twin
        Triple
        LC
        T1
        T2
        T3
        T4
        MRFAN
        Quads
        Commercial
        Heat_MP
        Heat_LP
        DoubleTwin
        NoneLC
        InnerPanelAir
        Non
        Package
        MultiFreon
        MultiYPod
    End Enum

    Public Enum SecondRegionKeys
        None = 0
        [Global]
        Turkey
        FarEast
        UK
        GeneralEurope
        Northeurope
        UnitedKingdom
        ItalyAndGreece
        Switzerland
        RestOfEurope
    End Enum

    Public Enum AgeNumber
        None = 0
        TypeNew = 0
        TypeOld_1 = 1
        Mixed0and1 = 2
        TypeOld_2 = 3
        OutScope
        TypeNothing
        NotMixed
        [NEW]
        OLD
        One = TypeOld_1
        AgeOne = 10
        State_2
        State_1
        AQ
        New_0
        AGE_NULL
        AgelessControlType = 1001
        NonSet = 17
        AgeNonSet
        Heritage
        Current
        New_Series
        AW
        Standard
        Zero
    End Enum

    Public Enum OuPositions
        None = 0
        Upper
        Lower
        Mixed
        Top
        CenterTop
        DOWN
        UP
        AboveLower
        AboveLevel
        DownLU
        DownRU
    End Enum

    Public Enum LargePACSysPos
        None = 0
        System1
        System3
        System2
        iuSys1
        iuSys3
        iuSys2
        Primary
        Low
        High
        TOP
        SysLeft
        SysRight
        SystemA
        Thrid
        Horizontal
        First
        Second
        Third
        Mid
    End Enum

    Public Enum DesignConditionTypes
        None = 0
        IndoorWBCooling
        IndoorDBCooling
        IntakeAirDBHeating
        IndoorDBHeating
        IndoorRHCooling
        OutDoorDBCooling
        IntakeAirWBCooling
        IntakeAirDBCooling
        IntakeAirRHCooling
        OutDoorWBHeating
        TeveCooling
        OutDoorWBCooling
        OutDoorDBHeating
        AirVolume
        StaticPressure
        IntakeAirWBHeating
        FreshAirTemperatureCelsiusDBHeatingMax = IntakeAirDBHeating
        OUTemperatureCelsiusCoolingMax = OutDoorDBCooling
        OUTemperatureCelsiusWBHeatingMax = OutDoorWBHeating
        FreshAirTemperatureCelsiusDBCoolingMax = IntakeAirWBCooling
        IndoorTemperatureCelsiusCooling = IndoorDBCooling
        IndoorTemperatureCelsiusWBCooling = IndoorWBCooling
        IndoorHum = IndoorRHCooling
        IndoorTemperatureCelsiusHeating = IndoorDBHeating
    End Enum

    Public Enum FloorStructureKey
        None = 0
        Building
        [Single] = None
        ' The print item dialog lists a floor node per floor of a system drawn per floor; its details read that system as Building.
        Floor = Building
        Vertical_VRF = Building
        ' The wrapper's drop and paste give a unit its floor's elevation in a system drawn per floor.
        Elevation_along_Floor = Building
        Underfloor = 6
        ' The wiring views' Clear and automatic wiring take only the shown floor of a system drawn per floor (with floors).
        Large = Building
        Separate = 8
        Selected = Building
        Room_Floor = 10
        CeilingSuspended
        MultiLevel
        TwoOrMoreFloorStructure
        MultiUnit
        ' The error list's double click shows the floor of a shape of a system drawn per floor (its layer key's thousands).
        Stack = Building
        CommonDrawing = [Single]
        ' The system dialog's Separate Drawing choice, which the system properties dialog stores as Building.
        SeparateDrawing = Building
        SpecifiedFloor = 18
        NoFloor
        Multiple = Building
        SingleFloor = 21
        StoryPolicy
        ' The main window's background adjustment takes the active floor's image in a system drawn per floor.
        MultiFloor = Building
        SystemFloor = [Single]
        FloorSystem = 25
        Basement = Building
        StorageKey = 27
        FloorStructureH
        FIT
        Diff_System
        Multi
    End Enum

    Public Enum CoolHeatKeys
        冷房
        Notdef
        暖房
        Cool = 冷房
    End Enum

    Public Enum DxIFType
        None = 0
        TCTC
        TCC
        TCEU
        R2
        TCCN
        DX = TCEU
        TC = 7
        ACETC
        TcTcEf
        Switch
        Rtu
        jyoutankaki
    End Enum

    Public Enum UseFsUnits
        None = 0
        Multiport
        Multiport_UVseries
        Multiport_Useries
        Singleport_3series
        Singleport_UVseries
        Singleport_Useries
        Singleport_4series
        ContainsSeries1
        ContainsSeries2
        ContainsSeries3
        ContainsSingleModule
        ContainsSPfanExtended
        Auto
        Indoor
        Outdoor
        FSNotSaleInUSA
        FSNotSaleInChina
        FSNotSaleInCE
        FSNotSaleInMiddleEast
        FSNotSaleInOthers
        ' The design dialog's names of the same choices (SelectDesignSystemDialog)
        AMulti = Multiport
        PW = Singleport_Useries
        C = Singleport_UVseries
        A = Singleport_3series
        B = Singleport_4series
        DUC = Multiport_UVseries
        PWC = Multiport_Useries
    End Enum

    Public Enum HeaderJointDirectionKeys
        None = 0
        Left
        Right
        down
        Up
        ' The header's context menu turns it to its default 0 degrees (Top: outlets down, as a new
        ' header) or to 180 degrees (Bottom).
        Top = down
        Bottom = Up
    End Enum

    Public Enum UnitDirectionKeys
        UnitDirection_Left
        UnitDirection_Right
        UnitDirection_Default
        Left = UnitDirection_Left
        Right = UnitDirection_Right
        [Default] = UnitDirection_Default
    End Enum

    ' The eight note templates sit in list order 0 to 7; Free1 is the first free note and the
    ' loops over all templates run up to TitleComment.
    Public Enum TextTempIndex
        Note1 = 0
        Note2
        Note3
        Note4
        Note5
        Note6
        Note7
        Note8
        Free1 = Note4
        TitleComment = Note8
    End Enum

    Public Enum AutoSizeOptionKey
        None = 0
        V208_230
        V208_230_Single
        Nodefine
        Age
        V460
        CoolCodeComparison
        Three_One
        One_PW1
        _460
        _230V = V208_230
        _230V_Single_Phase = Age
        _460V = _460
    End Enum

    Public Enum AnglKeys
        Angl_15 = 15
        Angl_30 = 30
        Angl_45 = 45
        Angl_60 = 60
        Angl_75 = 75
        Angl_90 = 90
        Angl_105 = 105
        Angl_120 = 120
        Angl_135 = 135
        Angl_150 = 150
        Angl_165 = 165
        Angl_180 = 180
        Angl_Default = 0
        _15 = Angl_15
        _30 = Angl_30
        _45 = Angl_45
        _60 = Angl_60
        _75 = Angl_75
        _90 = Angl_90
        _105 = Angl_105
        _120 = Angl_120
        _135 = Angl_135
        _150 = Angl_150
        _165 = Angl_165
        _180 = Angl_180
        [Default] = Angl_Default
    End Enum

    Public Enum AccessoriesEnum
        FlowSelectorMaster_Elbow45
        FlowSelectorBallValveMaster_MULTI_Elbow45
        FlowSelectorBallValveMaster_MULTI_Elbow90
        FlowSelectorBallValveMaster_MULTI_Puffy
        FlowSelectorMaster_MULTI_Straight
        FlowSelectorMaster_MULTI_Elbow45
        FlowSelectorMaster_MULTI_Elbow90
        FlowSelectorMaster_MULTI_Puffy
        FlowSelectorBallValve_Straight
        FlowSelectorBallValve_Elbow45
        FlowSelectorBallValve_Elbow90
        FlowSelectorBallValve_Puffy
        FlowSelectorMaster_Straight
        FlowSelectorMaster_Elbow90
        FlowSelectorMaster_Puffy
        FlowSelectorBallValveMaster_MULTI_Straight
        Riser_Type_B
        BallValve
        EndCap
        PageBreak
        Riser_Type_A
        PMVKit
        HeaderBranch_1branch_4tubes
        HeaderBranch_1branch_8tubes
        Riser_Up = Riser_Type_B
        Riser_Down = Riser_Type_A
        Riser_Through = Riser_Type_A_B
        shutoffValve = 27
        LeakDetectorIF
        Riser_Type_A_B
        StoryPolicyUpperLower
        ChangeInternalDiameterWithoutConnection
        StoryPolicyUpper
        StoryPolicyLower
        ThroughRiser
        UpwardRiser
        DownwardRiser
    End Enum

    Public Enum OutputMode
        Excel = 1
        PDF = 2
        Print = 0
        SaveAsSetting = Excel
        Investigation = Excel
        SaveAsPDF = PDF
        DetailedSpecification = PDF
    End Enum

    Public Enum TubeTypes
        None = 0
        _3Way
        _2Way
        Liquid
        twoWays
        DischargeLine
        Fitting
        HeaderJoint
        SuctionGas
        Vapor
    End Enum

    Public Enum AddChargePatternKeys
        None = 0
        SMMS_e
        SideblowR32VRF
        SMMS_7
        RefrigerantSaving
        SMMS_u
        SHRM_A_2pipe
        SHRM_A_3pipe
        [Nothing]
        Mini
        Sideblow
        SHRM_e
        Mini_MCY_MAP
        SMMS_Infinity
        LargePAC
        SHRMu_Euro
        SMu_R32JP
        SMMS_Flexi
        SMmini_R32
    End Enum

    Public Enum PhaseKeys
        SinglePhase = 1
        TriplePhase = 0
        [Single] = SinglePhase
        Single_Phase = SinglePhase
        One = SinglePhase
        Three = TriplePhase
        Triple = TriplePhase
    End Enum

    Public Enum InstDiagramViewOption
        None = 0
        DrawingOut
        ABwire
        RemoteController
        ServiceReport
        BalloonOnly
        Comment
    End Enum

    Public Enum WireKinds
        Uh
        Uv
        RS485
        UhU3U4
        U3U4
        UvU1U2
        U1U2
        C_N
        C_S
        C_T
        R_L_I
        R_L_O
        R_L_L
        AB_N
        U_D
        U_D_C
        U_D_R
        U_D_A
        U_D_U
        AB
        Pipe
        ' The installation diagram's A,B and Piping boxes draw under these names; the drawn line's handler reads AB and Pipe.
        ABWire = AB
        GasPipe = Pipe
        UhMain = 23
        UhBranch
        UvMain
        UvBranch
        ' Deleting a pipe of the installation diagram reads this name; its pipes are tagged Pipe.
        LightPipe = Pipe
        UvDeco = 28
        AbDeco
        UhDeco
        UserDecoLine
        Line
        User_Line
        Uv_Deco
        AB_Deco
        Uh_Deco
        User_Deco
    End Enum

    ' Three climates, each one set of SEER/SCOP data columns (A, C, H/W): the ESEER/SCOP dialog names them Average / Cool /
    ' Warm, the reports Average / Cold / Warm, ReportSheetOf_21 Standard / Control / WARMBOOST. 0 is none (Non):
    ' the SEER/SCOP sheet's season symbol reads 0 as the system's own climate.
    Public Enum SEERModes
        Non
        Average
        Warm
        Cold
        Cool = Cold
        Standard = Average
        Control = Cold
        WARMBOOST = Warm
    End Enum

    Public Enum ControlWireTypeKeys
        CentralControl_TccLink
        U3U4
        CentralControl_ScheduleTimerWiring
        U1U2
        CentralControl_Ethernet
        CentralControl_RS485
        CentralControl_ConnectNetRelayWire
        U5U6
        RS485
        シリアル
    End Enum

    Public Enum ToolMode
        TubingSystem
        InstrumentationDiagram
        InstrumentDiag = InstrumentationDiagram
        SystemDrawing = InstrumentationDiagram
        mode_DrawingArea = TubingSystem
        mode_InstrumentArea = InstrumentationDiagram
        InstrumentDiagramTool = InstrumentationDiagram
        Design = TubingSystem
        SelectionTool = TubingSystem
    End Enum

    Public Enum FlowSelectorFunctionPointKeys
        in1 = 0
        out1 = 1
        out2 = 2
        out3 = 3
        out4 = 4
        out5 = 5
        out6 = 6
        out7 = 7
        out8 = 8
        out9 = 9
        out10 = 10
        out11 = 11
        out12 = 12
        p1A1
        ConnectionIn
        ConnectionOut
        [In]
        Out
        p1A2
    End Enum

    Public Enum SystemSubCategoryKeys
        Standard
        RefrigerantSave
        RefrigerantSavingR2
        DxKit
        MBS_AllAir
        AllFreshAir
        AQHV
        AERV_F2
        SMMS_us
        SMMS_Nu
    End Enum

    ' The unit tip totals the horsepower below a branch or flow selector as Coll (shown with "HP") and the safety device
    ' location dialog as Code (its totalHP, the capacity code the error check totals as ByHorsePower for the same valve).
    Public Enum CapacityKinds
        None = 0
        ByHorsePower
        BykW
        ByMaxkW
        Load_Cooling
        Coll = ByHorsePower
        Code = ByHorsePower
        BySizeRank = 7
    End Enum

    Public Enum AddChargePipePosition
        None = 0
    End Enum

    Public Enum LanguageKeys
        Japanese = 0
        English = 1
        English_NorthAmerica
        en
    End Enum

    Public Enum UnitIndex
        OU
        IU1
        IU2
        IU3
        IU4
        IU5
    End Enum

    Public Enum EndCapDirectionKeys
        up
        down
        Left
        Right
    End Enum

    Public Enum FrequencyKeys
        None = 0
        Hz50 = 1
        Hz60 = 2
        All = 3
        _Mix
        Both
        b50Hz = Hz50
    End Enum

    Public Enum ZoningTempControls
        None = 0
        DDC_TF
        TF
        DDC
        TA
        CheckSameCapa
        Individual
        SeparateType_DC_1MPa
    End Enum

    Public Enum InputSubModeTypes
        None = 0
        NORMAL
        Yet
        RiserAddStart
        RiserAddChain
        RiserAddMoving
        RiserDragMode
        RoomDirectAdd
        ConstructionMode
    End Enum

    Public Enum DxDrawPatterns
        None = 0
        Pt2_Normal32to40
        Pt4_Split48to60
        Utype_4Valve
        Utype_5Valve
        Utype_6Valve
        Pt3_Split16to40
        TCEU
        Pt1_Normal08to20
        Pattern1
        Pattern2
        Pattern3
        Pattern4
        U_Normal_Pt
        PatternEF1
        PatternEF2
        PatternEF3
        PatternV4_TCTC
        PatternTCTC6
        PatternTCTC6_Bl
        DX1_Main_Sub1
        DX2_Main_Sub1
        DX3_Main_Sub1
        DX4_Main_Sub1
        DX5_Main_Sub1
        DX6_Main_Sub1
        DX_Main_Sub1_3Row
        No_Main
        TCC2_Linked_Ahu
        TCC3_Linked_Ahu
        TCC4_Linked_Ahu
        Pattern12
        Pattern34
        Ntype_2Valve
        Ntype_3Valve
        Utype_2Valve
        Utype_3Valve
    End Enum

    Public Enum ReducerDirectionKeys
        None = 0
        Top
        Right
        Bottom
        Left
    End Enum

    Public Enum PipingFactors
        HP
        CoolKW
        MoreThin
    End Enum

    ''' <summary>
    ''' TubingSystem.OperationMode. Quotation, DESIGN and DragDrop carry the values of the same
    ''' PropertyMode members, because the system's mode is handed on to FileProperty as a PropertyMode.
    ''' </summary>
    Public Enum OperationModeKeys
        None = 0
        Quotation = PropertyMode.Quotation
        Master = 2
        Custom
        Singles
        All
        OperationModeTypeAllRefrigeration = DESIGN
        QuotationMode = PropertyMode.Quotation
        DragAndDropMode = PropertyMode.DragDrop
        Tubing = PropertyMode.DragDrop
        DESIGN = PropertyMode.Design
        Added = DESIGN
        AutoMode = DragDrop
        Cooling = Quotation
        DragDrop = PropertyMode.DragDrop
        Normal = Quotation
        FromVisioExchange = 16
        HEX = Quotation
        DD = DragDrop
        Editing = 19
        EXC_COOLING
        Vrf
        LC100
        OperationModeTypeAllRefrigerationTotalHeatExchange = Quotation
        リニューアル = 24
    End Enum

    Public Enum HWMCombinationState
        None = 0
        MiddleOnly
        HighOnly
        Mixed
        NormalOnly
        NormalMid
    End Enum

    Public Enum JPMini_RenewalType
        None = 0
        OtherRef
        R410A
        Custom
        NewPipe
        Replace
        MainBeautification
        GasInlet
        SameRef
    End Enum

    Public Enum FlowSelectorDirectionKeys
        None = 0
        down
        left
        up
        right
        Top
        Bottom
    End Enum

    Public Enum DxkitDDCMode
        None = 0
        Standard
        HighAmbient
        Basic
    End Enum

    Public Enum WiroptionTypes
        OPEN_CLOSED
        OPEN
        U5U6
        RS485
        ETHERNET
        TCCLINK
        CC_RS485
        SCHE_TIME
        SERIAL
        CLOSED
        MULTIPLE
        OUT_IN
        Indoor
    End Enum

    Public Enum LineDirectionKeys
        None = 0
        Horizontal
        Vertical
        Slant
        Left
    End Enum

    Public Enum R454B_CalcType
        None = 0
        ASHRE150_tr1_not120
        ASHRE152
        ASHRE150_tr1_120
    End Enum

    Public Enum PmvSeriesKey
        None = 0
        Series2
        Series3
        Mini_PMVD
        Medium_PMV
        VRFBDisable
        Dual
        SeriesU
        Series1
        DualMedium_PMV
        Large_PMV
    End Enum

    ''' <summary>SeriesKey of the flow selector master data.</summary>
    Public Enum FsSeriesKey
        Series1 = 1
        Series2
        Series3
        Series4
        Series5
    End Enum

    ''' <summary>SystemModelKey of the master data (same numbering as ProductEnum).</summary>
    Public Enum SystemModels
        RAC = 104
        GHP
    End Enum

    Public Enum FlexAirTubePos
        ConnectUnit1
        BrabchToBranchUpper
        BrabchToBranchLower
        ConnectUnit4
        ConnectUnit2
        ConnectUnit3
        To1pm
        To3pm
        To1am
        To3am
        BranchToYbr1am
        BranchToYbr3am
    End Enum

    Public Enum BranchDirectionKeys
        None = 0
        Right
        Top
        Bottom
        Left
    End Enum

    Public Enum TubeDirectionKeys
        Right
        Left
        Top
        Bottom
        Up = Top
        Down = Bottom
        All = 6
    End Enum

    Public Enum R32GraphAreas
        None = 0
        AreaB
        AreaA
        AreaD
        AreaC
    End Enum

    Public Enum HeatSources
        HeatMaster1TypeMid
        HeatMaster1TypeHigh
    End Enum

    Public Enum PipingPattern
        None = 0
        Branch
        Above = None
        Straight = 3
        normal = Above
        [Not] = 5
        Periferal
    End Enum

    Public Enum LineType
        U1U2_Uv = 0
        U3U4_Uh = 1
        U5U6_Uc = 2
        Pri = U1U2_Uv
        Sec = U3U4_Uh
        Ter = U5U6_Uc
        ControlLine1 = U1U2_Uv
        ControlLine2 = U3U4_Uh
        ControlLine3 = U5U6_Uc
        SingleWire = U1U2_Uv
        DoubleWire = U3U4_Uh
        ElectricThermometer = U5U6_Uc
    End Enum

    Public Enum OuOptionCategory
        None = 0
        Power_supply_unit
        Power_supply_wiring_branch_kit
        Active_filter
    End Enum

    ''' <summary>ExceptKey of FixedRemoteController: 3 is the wireless master (receiver) that is listed with its sender.</summary>
    Public Enum ExceptKeyTypes
        Master = 3
    End Enum

    ''' <summary>CategoryKey of FixedIndoorUnit_Option (CategoriesEnum: 3 local operation, 4 option; 6-11 connectors).</summary>
    Public Enum OptionCategory
        LocalOp = 3
        IuOp = 4
        Kit = 5
        CN61 = 6
        CN32 = 7
        CN60 = 8
        CN70 = 9
        CN73 = 10
        CN80 = 11
        BatteryKit = 12
    End Enum

    Public Enum ManualBranchDirectionKeys
        None = 0
        Tees_Top
        Triple
        Tees_Bottom
        Tees_Left
        Tees_Right
        LeftDown
        RightDown
        LeftUp
        RightUp
        TopLeft
        BottomLeft
        TopRight
        BottomRight
        Right
    End Enum

    Public Enum LayerKeyTypes
        BG_Text
        BG_TsDimension
        BG_CoolingPipeDes
        CB_ZoneName
        CB_SPACE
        CB_SPACE_NAME
    End Enum

    Public Enum IndoorunitTypes
        None = 0
        HotWaterModule
        FreshAirUnit
        AC_Indoor_ModuleSP
        天井埋込カセット形
        RemoteControllerSensor
        AC_Indoor_Cassette
        AC_Indoor_DuctConcealed
        everyTypeUnits
        VRFIndoorUnit
        FreshAirIntake
        DXMaster
        DX20_50Master
        DX60_80Master
        AirconverterMaster
    End Enum

    Public Enum FlexAirInternalBranch
        BranchY
        Header4way
        Header8way
        Niny
        UseInnerBranch
        Hachi
        Yon
        Text
    End Enum

    ' The project's rooms grid offers a room's measure as 0 (individual measures: none forced, the piping decides) and
    ' 1 (pump down), reads the cell back as this enum and shows the measure the R32 check returns by the same keys.
    ' SizeTwo is the pump down the safety device location dialog reads (isPD), as the error check reads PumpDown.
    Public Enum R32SafetyMeasurements
        None = 0
        PumpDown = 1
        Individual = 2
        SizeTwo = PumpDown
    End Enum

    Public Enum FlexAirUnitPos
        None = 0
        Unit4
        Unit3
        OneAm
        ThreeAm
        Unit1
        OnePm
        Unit2
        ThreePm
    End Enum

    Public Enum DefaultValueKeys
        EquivalentLengthRatio = 1
        室内設計温度_冷房O_DB = 53
        室内設計温度_冷房O_WB = 54
        室内設計温度_暖房O_DB = 56
        外気設計温度_冷房O_DB = 59
        外気設計温度_暖房O_WB = 63
        AppliedEER_A = 20
        AppliedEER_B = 21
        AppliedEER_C = 22
        AppliedEER_D = 23
        AppliedCOP_A = 24
        AppliedCOP_B = 25
        AppliedCOP_C = 26
        AppliedCOP_D = 27
        LimitDensity = 28
        CoolIuDBMin = 29
        CoolIuDBMax = 30
        CoolIuWBMin = 31
        CoolIuWBMax = 32
        CoolOuDBMin = 41
        CoolOuDBMax = 42
        通風_全熱交換機_冷房_DB = 65
        通風_全熱交換機_冷房_WB = 66
        通風_全熱交換機_暖房_DB = 67
        LimitDensityR32 = 133
    End Enum

    Public Enum BaseStringsID4
        St_Ten_LowerLeftLine_Layer = ReservedLayerKeys.PowerSupplyWiring
        St_Ten_UpperRightLine_Layer = ReservedLayerKeys.PowerSupplyWiringDecoration
    End Enum

    Public Enum SpcRegionEnum
        None = 0
    End Enum

    Public Enum PowerSupplyWiringTypeKeys
        None = 0
        電源配線3線式
    End Enum

    ' The division types the indoor unit dialog keeps apart in group control: each groups only with its own type, every
    ' other division (an ordinary indoor unit 0, a Dx kit 3 / 4) with the others. 送風 is the hot water module's type
    ' (IsHotWaterModule), whose floor and wall divisions the follower list keeps apart in the HWM region.
    Public Enum IndoorUnitCoolingControl
        送風 = FixedIndoorUnitDivision.Types.温水
        空調 = 1
    End Enum

    Public Enum AutomaticBranchDirectionKeys
        None = 0
        Right
        Up
        Down
        Left
        Rise
        Descent
    End Enum

    Public Enum SystemDivisionKeys
        FLEXAIR_GHP = 6000
        FLEXAIR_XHP = 6001
        FLEXAIR_XHP_R410Hq = 6002
        RACDDC
    End Enum

    ' The background dialog stores its report area choice (combo index 0-3) under the first names; the printed sheet
    ' (ReportSheet.GetShapesRect) reads the same choices under the ReportBGDrawType names: the units' extent, the
    ' whole page, the background image (layer 500), the user's rectangle, image and units together.
    Public Enum ReportBGDrawType
        背景図全体
        機器設置範囲
        ブロック全体
        手動設定
        全表示物が映る範囲
        ReportBGDrawTypeOff = 機器設置範囲
        ReportBGDrawTypeAllTS = ブロック全体
        ReportBGDrawTypeSameImage = 背景図全体
        ReportBGDrawTypeUserDraw = 手動設定
        ReportBGDrawTypeSameImage_Around50pixel = 全表示物が映る範囲
    End Enum

    Public Enum PacCategories
        None = 0
        FlexAir
    End Enum

    Public Enum LdIFAccType
        LeakDetector
        BatteryKit
        Ventilation
    End Enum

    Public Enum IuOp_Specifics
        None = 0
        LeakDetectorViaIF
        LeakDetector
        BatteryKit
        LeakDetectorInterface
        TCC_LinkIF
    End Enum

    Public Enum UnitTypeEnum
        DX套件_3 = 3
        DX套件_4 = 4
        TU套件
    End Enum

    Public Enum JointSeriesKeys
        None = 0
    End Enum

    Public Enum DefaultLayers
        TubingLine = ReservedLayerKeys.RefrigerantTubing
        TubingLine_Lock = ReservedLayerKeys.RefrigerantTubing
        CNTNLine = ReservedLayerKeys.ControlWiring
    End Enum

    Public Enum CategoriesEnum_CentralControl
        AttachedObject
        CentralControllers
        OpenNetworkControllers
    End Enum

    Public Enum CalcPressureLostPos
        None = 0
        IndoorUnit
        BetweenBranch
        MainTube
        Main
    End Enum

    Public Enum VoltageKeys
        _230V = 2
        _460V = 1
        V230
        V460
        V200
        V400
    End Enum

    Public Enum OuInstallPositions
        Normal
        SemiBasement
        ConfinedSpace
        MachineRoom
    End Enum

    Public Enum BtoBLimitTypes
        None = 0
        SHRMu_Sizedown
        SHRMu_Sizeup
        ItSelf
        H1
    End Enum

    Public Enum SeriesKeys
        SC_M2O_2pipe
        FXMQ_On_Off_Constant_Volume
        SRR_35
        Fsnq
        Fjt
        KitBS4Y14
        BCCG
        TBILE
        TBDCI
    End Enum

    Public Enum SEERIndoorGroups
        None = 0
        Group03 = 3
        Group02 = 2
        Group01 = 1
        Group04 = 4
        Group05 = 5
        Group06 = 6
        Group20 = 20
        Group07 = 7
        Group08 = 8
        Group09 = 9
        Group10 = 10
        Group11 = 11
        Group12 = 12
        Group13 = 13
        Group14 = 14
        Group15 = 15
        Group16 = 16
        Group17 = 17
        Group18 = 18
        Group19 = 19
    End Enum

    Public Enum HWMTypes
        None = 0
        HWM
        Middle
        High
    End Enum

    Public Enum HWMHeightDifferences
        H2
        H4
        H5
    End Enum

    Public Enum BusinessLogicSystemTypes
        DD
        FreeComb
        IMS
    End Enum

    Public Enum TubingOptionTypes
        ONE_PATTERN
    End Enum

    Public Enum TCC_Positions
        Right
        Left
        Top
        Bottom
    End Enum

    Public Enum SpecialActionKey
        ValveMove = 904
        ValveMoveCross = 905
    End Enum

    ' Document.Softing2Level holds the safety level, 1 to 3; these mark a document in the middle
    ' of an import or an upgrade, which no safety level is.
    Public Enum SoftingLevel2
        Import = 4
        Upgrade = 5
    End Enum

    Public Enum PowerWireTypeKeys
        単相
    End Enum

    Public Enum OutdoorUnitType
        Standard
        Standard_Colder
    End Enum

    Public Enum ObjectCategory_CentralControllerImage
        制御_操作盤
        表示系
    End Enum

    Public Enum IuAccType
        Iu_LeacDetectorr
        Iu_RemoteController
        Iu_BatteryKit
        Iu_LeacDetectorInterface
    End Enum

    Public Enum IsLeakDetectorIFOpen
        Closed
        Opened
    End Enum

    Public Enum FixedDivisionTypeKeys
        MasterIU
    End Enum

    ' The division kinds and remote controller wiring below are not set by this program's data.
    Public Enum DivisionTypes
        HC = -1
        ESCO = -2
        分岐管 = -3
    End Enum

    Public Enum General78Divisions
        uvLDI = -1
    End Enum

    Public Enum DivisionsEnum
        RaccParallel = -1
    End Enum

    Public Enum WiringTypes
        Parallel = -1
    End Enum

    Public Enum UseFsUnitState
        ユニットを使用する = -1
    End Enum

    Public Enum FlowSelectorSeriesKeys
        I = -1
        D = -2
    End Enum

    Public Enum SpcialAction
        TempratureFix = -1
    End Enum

    ''' <summary>Check item keys read from the check results; no check here records them.</summary>
    Public Enum KeyItems
        QITEM_SMMSU_MAINPIPESIZE_CHECK = -1
        QITEM_SMMS_HIEGHT_CHECK = -2
        QITEM_R32VRF_JP_LIQUID_CHECK = -3
        QITEM_SHRM_U_Main_Pipe_Size_UpLim = -4
    End Enum

    ''' <summary>Check item keys read from the check results; no check here records them.</summary>
    Public Enum ErrorCheckItem
        MainTubeDiameter = -5
    End Enum

    ''' <summary>FixedRemoteController.ExceptKey kinds Application settings leaves out; 0 (no ExceptKey) is an ordinary controller.</summary>
    Public Enum ExceptKeys
        IduOnly = 2
        RegionORDataNothing = 1
    End Enum

    ' Division kinds the kit list leaves out of its indoor units; no division of this program's data has them (0 is an
    ' ordinary indoor unit, 3 a Dx kit).
    Public Enum DivisionEnum
        Terminal = -1
        Unknown = -2
    End Enum

    Public Enum AgeNumberKey
        Ver1
    End Enum

    Public Enum ZoningTemperatureControlKind
        ControlZoneLevel
    End Enum

    Public Enum UnitDigit
        NoDigit
    End Enum

    Public Enum SystemDivisionSubCategoryKeys
        SC = SystemSubCategoryKeys.AllFreshAir
    End Enum

    Public Enum SpecialAction
        ExceptCapa = 2
        Fixed_Low_Static_Pressure_Duct_Connect_Type_F = 901
    End Enum

    Public Enum SpActionKeys
        DxCoil = 902
    End Enum

    ''' <summary>SpecialActionKey of FixedIndoorUnit (CS-Free piping four-way cassettes, DX valve connection).</summary>
    Public Enum SpecialActionKeys
        SA_CS_Free_Piping_4Way_Cassette = 34
        SA_CS_Free_Piping_4Way_Cassette_Plus = 36
        SA_CS_Free_Piping_4Way_Cassette_AC2 = 37
        SA_CS_Free_Piping_4Way_Cassette_Plus_AC2 = 38
        SA_CS_Free_Piping_4Way_Cassette_AC3 = 39
        SA_CS_Free_Piping_4Way_Cassette_Plus_AC3 = 40
        SA_CS_Free_Piping_4Way_Cassette_8H_16H = 45
        DX追加可能な接続 = 16
        DX_MTM = 16
        蒸発器 = 16
        ModelChangeCS = 903
    End Enum

    ''' <summary>Key of FixedRemoteController.</summary>
    Public Enum RemoteKeys
        P8_WireRemote = 117
        P10_MainRemote = 118
        P11_SubRemote = 119
        P4_4WayCassette = 124
        SPHA_CS_450 = 128
        SPHA_CS_600 = 129
        PV7_MasterOdu_Wire = 128
        PV7_SlaveOdu_Wire = 129
    End Enum

    ''' <summary>TypeEnum of FixedIndoorUnitDivision: 3 and 4 are the V-dx kits.</summary>
    Public Enum ProductType
        DxNa = 3
        ConstantVolumeUnit = 4
    End Enum

    ' The view switches name the page's own layers by these keys, as the power wiring view names
    ' them by number (10, 01/102/270, 108, 02/03, 04/05); every one has a copy on each floor.
    Public Enum SdoLayerKey
        Insulation_Optional = ReservedLayerKeys.UnitComment
        ComputerLineWiring = ReservedLayerKeys.ControlWiring
        RemoteSwitchWiring = ReservedLayerKeys.ControlWiringDecoration
        PowerWiring = ReservedLayerKeys.PowerSupplyWiring
        CircuitMCBWiring = ReservedLayerKeys.PowerSupplyWiringDecoration
        Pipe = ReservedLayerKeys.Unit
        Wire_Accessory = ReservedLayerKeys.LeadLine
        Unit = ReservedLayerKeys.RefrigerantTubing
        ElectricTerminal = ReservedLayerKeys.TubingLength
        Insulation = ReservedLayerKeys.Accessories
    End Enum

    Public Enum OutdoorUnitTypes
        MINISMMSe
    End Enum

    Public Enum LimitHeaderPorts
        限定なし
    End Enum

    Public Enum IndoorUnitCategoryKeys
        None = 0
        ERV
        Empty
        天井埋込型全熱交換器
        天井カセット形４方向
        天井カセット形２方向
        天井カセット形１方向
        高天井用１方向カセット形
        天井ビルトインカセット形
        ビルトインオールダクト形
        天井埋込形
        天井吊形
        天井吊形厨房用
        壁掛形_マルチ
    End Enum

    Public Enum IduType
        Cassette
        Other
    End Enum

    Public Enum IceThermalStorageUnitPatternKeys
        None = 0
    End Enum

    Public Enum FreshAirMixState
        None = 0
        AllFreshAir
        Mixed
    End Enum

    Public Enum FlexAirConectPattern
        Connection
    End Enum

    Public Enum DxKitTypeKeys
        OnboardKit
    End Enum

    Public Enum CapacityUnits
        None = 0
        BTU
        kW
    End Enum

    ' A header's function points 0 and 1 carry its main pipe and the rest are its outlets (MainWindow.RotatedHeaderBranch);
    ' the drawn pipe checks read points 0 and 1 as ConnectionIn / ConnectionOut and In / Out.
    Public Enum HeaderJointFunctionPointKeys
        in1 = 0
        out1 = 1
        out2 = 2
        out3 = 3
        out4 = 4
        out5 = 5
        out6 = 6
        out7 = 7
        out8 = 8
        ConnectionIn = 0
        ConnectionOut = 1
        [In] = 0
        Out = 1
    End Enum

    Public Enum LargePACTypes
        None = 0
    End Enum

    Public Enum FsSvAccType
        LeakDetectorInterface
        BatteryKit
        LeakDetector
    End Enum

    Public Enum CapacityCodeKeys
        Code
    End Enum

    Public Class AppConst
        Public Enum IndoorUnitBlend
            Normal
            Mix
        End Enum
    End Class
#End Region

End Module
