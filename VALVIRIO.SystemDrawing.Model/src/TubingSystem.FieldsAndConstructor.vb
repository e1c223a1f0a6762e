' Sets up the field defaults and construction of one tubing system inside a document's system
' collection. The constructor runs the base constructor with the owner and key. It then seeds the
' input mode, order and canvas block counts from the document and creates helper objects and child
' collections, each given the document and this system. Next it builds a docking tab page that
' hosts a fill-docked panel and drawing page, and fills the design conditions through
' SetDefaultValues, with a fallback if that throws. Last it sets the region-dependent DX interface
' type, the joint array and three large PAC unit slots.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports OBDALIA.Shared.ProductInfo
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "Public Variables"

#End Region

#Region "Class Variables"
    ''' <summary>
    ''' Starts as HP. SetDefaultValues replaces it with the document's configured piping factor when
    ''' it runs to its last line.
    ''' </summary>
    Private _pipingFactor As GlobalModule.PipingFactors = GlobalModule.PipingFactors.HP

    ''' <summary>
    ''' Evaluated as a field initializer, so kWSelectSupport runs for every new instance before the
    ''' constructor body after MyBase.New.
    ''' </summary>
    Private _kWSupport As Boolean = kWSelectSupport()
    ''' <summary>
    ''' Both axis counts are overwritten in the constructor with the document's DefaultBlockCount,
    ''' so these zeros are never seen after construction.
    ''' </summary>
    Private _canvasBlockCount_X As Integer = 0
    Private _canvasBlockCount_Y As Integer = 0
    ''' <summary>
    ''' The 1.2 is replaced in the constructor by FixedDatas.DefaultValues(1).Value.
    ''' </summary>
    Private _equivalentLengthRatio As Decimal = 1.2

    ''' <summary>
    ''' The constructor switches the input mode to 冷媒配管 and leaves the sub mode at None.
    ''' </summary>
    Protected _inputMode As GlobalModule.InputModeTypes = InputModeTypes.None
    Protected _lastInputMode As GlobalModule.InputModeTypes = InputModeTypes.None
    Protected _inputSubMode As GlobalModule.InputSubModeTypes = InputSubModeTypes.None

    Private _sdoPageInitialized As Boolean = False

    ''' <summary>
    ''' Assigned the owner collection's Count at construction, so a system built while the
    ''' collection holds two systems gets order 2.
    ''' </summary>
    Private _order As Integer = 0
    Private _linkSystemNumber As Integer = 0

    Private _canvasBlockCount As Integer = 0

    Private _powerSupplyWiringTypeKey As GlobalModule.PowerSupplyWiringTypeKeys = GlobalModule.PowerSupplyWiringTypeKeys.None

    Private _tubingError As Boolean = False

    Private _afterEditEventCancel As Boolean = False

    Private _unitPerLow As Integer = 8

    Private _automaticFarthestPipeLength As Decimal = Decimal.Zero
    Private _manualMainPipeLength As Decimal = Decimal.Zero
    Private _manualBranchngPipeLength As Decimal = Decimal.Zero
    Private _manualIndoorUnitConnectPipeLength As Decimal = Decimal.Zero

    Private _maximumBuildingDiversity As Decimal = Decimal.Zero
    Private _isUseMaximumBuildingDiversity As Boolean = False

    Private _operationMode As GlobalModule.OperationModeKeys = GlobalModule.OperationModeKeys.None

    Private _tubeSizeManualSelect As Boolean = False

    Private _tubingSizeErrorCount As Integer = 0

    Private _outDoorUnitBetweenElevation As Double = 0.0

    ''' <summary>
    ''' The constructor sets this to 係数を乗算 after the default values are filled, whether or not
    ''' SetDefaultValues succeeded.
    ''' </summary>
    Private _tubeEquivalentLengthCalcType As TubeEquivalentLengthCalcTypes = TubeEquivalentLengthCalcTypes.None
    Private _isBendCountValid As Boolean = False

    Private _outdoorUnitZoom As Integer = 0
    Private _indoorUnitZoom As Integer = 0

    Private _thermoMessegeIndicated As Boolean = False

    Private _antiCorrosion As Boolean = False
    Private _heavyAntiCorrosion As Boolean = False

    Private _outdoorunitAutoSize As Boolean = False
    Private _autoSizeCapacityRatio As Decimal = 100
    Private _highHeating As Boolean = False
    Private _autosizeOptionKey As GlobalModule.AutoSizeOptionKey = GlobalModule.AutoSizeOptionKey.None
    Private _pipingPattern As GlobalModule.PipingPattern = GlobalModule.PipingPattern.Straight
    Private _isTempTubingSystem As Boolean = False
    Private _isHighAmbient As Boolean = False

    Private _hideCADLegend As Boolean = False
    Private _hideCadModelList As Boolean = False
    Private _showMcaMocp As Boolean = False
    Private _flexAirMultiDetails As Boolean = False

    Protected _refrigerantSaveForSHRMe As Boolean = False
    Protected _pipeSizeDownSMMSeSTD As Boolean = False
    Private _pacCategory As GlobalModule.PacCategories = GlobalModule.PacCategories.none

    Private _ouWireLink As Boolean = False

    Private _pipeSizedownSMMSu As Boolean = False
    Private _pipeSizeDownR32JP As Boolean = False

    Private _useHeatMax As Boolean = True
    Private _freeCombination As Boolean = False
    Private _seerMode As GlobalModule.SEERModes = GlobalModule.SEERModes.Average
    Private _dxCorrect_Cool As Boolean = True
    Private _dxCorrect_Heat As Boolean = True
    Private _isCustom As Boolean = False
    Private _lcDetailsJPKey As Integer = -1

    Private _renewalMode As Boolean = False
    Private _manualWiringFlag As Boolean = False
    Private _u1u2TextDataList As List(Of U1U2TextData) = New List(Of U1U2TextData)
    Private _decorationLineDataList As List(Of DecorationLineData) = New List(Of DecorationLineData)

    '電源ケーブル手動生成
    Private _manualPowerWiringFlag As Boolean = False   '電源枚数結線を手動(True)で使用するか
    Private _powerWiringCreateCount As Integer = 0      '電源結線枚数

    Private _circuitBreakerDataList As List(Of CircuitBreakerData) = New List(Of CircuitBreakerData) '遮断器情報を格納するList
    Private _powerSupplyTextDataList As List(Of PowerSupplyTextData) = New List(Of PowerSupplyTextData)
    Private _powerDecorationLineDataList As List(Of PowerDecorationLineData) = New List(Of PowerDecorationLineData)
    Private _pullBoxDataList As List(Of PullBoxData) = New List(Of PullBoxData)
    Private _cancelIUCountErrorCheck As Boolean = True

    Protected _zoningTempControl As GlobalModule.ZoningTempControls = GlobalModule.ZoningTempControls.TA

    Protected _defaultSet_LeakDetector As Boolean = True
    Protected _defaultSet_BatteryKit As Boolean = True

    Protected _legislCompEN378 As Boolean = False             'EN378-2:2016のChgフラグ
    Protected _legislCompEN378_Tox As Boolean = False         'EN378-2:2020のChgフラグ


    Private _ahuTevaTemperature As Decimal = 7.0
    Private _ahuRequireCooling As Decimal = Decimal.Zero
    Private _ahuRequireHeating As Decimal = Decimal.Zero
    Private _calcPressureLoss As Boolean = True

    Private _operationalLoad As Integer = 100

    Private _r454Calc As GlobalModule.R454B_CalcType = GlobalModule.R454B_CalcType.none
    Private _jpmini_RenewalType As GlobalModule.JPMini_RenewalType = GlobalModule.JPMini_RenewalType.none

    Private _correctIuCapa As Boolean = False
#End Region

#Region "決して無くしてはいけない"
    ''' <summary>
    ''' Stays none unless GlobalModule.SelectableDxRegion is true, in which case the constructor
    ''' picks a type by build region.
    ''' </summary>
    Private _dxIfType As DxIFType = DxIFType.none
#End Region

#Region "Properties"
    Protected _selectRefrigerantType As RefrigerantTypeKeys = RefrigerantTypeKeys.None
    Private _tempIUCoolSpecialFactor As Decimal = 0D
    Private _tempIUHeatSpecialFactor As Decimal = 0D
    Private _tempOUCoolSpecialFactor As Decimal = 0D
    Private _tempOUHeatSpecialFactor As Decimal = 0D
    Private _liftIUCoolSpecialFactor As Decimal = 0D
    Private _liftIUHeatSpecialFactor As Decimal = 0D

    Private _floorStructure As GlobalModule.FloorStructureKey = GlobalModule.FloorStructureKey.Single

#End Region

#Region "VALVIRIO.SystemDisplay.Model.TubingSystemから移行"
    ''' <summary>本流以降の分岐数抑止を有効にするか</summary>
    Protected _pipeSizeDown_SHRM_u As Boolean = False
#End Region

#Region "VALVIRIO.SystemDrawing.Controls.IMS_Convert関連"

#End Region

#Region "各国法規対応"
    Protected _splCondiMin As Boolean = False
    Protected _splCondi As Boolean = False
#End Region

    ''' <summary>
    ''' A list despite its name, created empty for each system.
    ''' </summary>
    Private _lcDetailDtDic As List(Of FixedDatas.LCDetailData) = New List(Of FixedDatas.LCDetailData)

#Region "Constructors"

    Public Sub New(ByVal ownerCollection As TubingSystems, ByVal key As Integer,
                    Optional ByVal systemName As String = "")
        ' The base constructor receives the owner and key before any member is set here.
        MyBase.New(ownerCollection, key)

        _inputMode = GlobalModule.InputModeTypes.冷媒配管
        _inputSubMode = GlobalModule.InputSubModeTypes.None

        ' The system name, empty by default, also becomes the tab caption.
        Me._text = systemName
        Me._order = ownerCollection.Count
        Me._canvasBlockCount = _ownerCollection.Document.Properties.DefaultBlockCount

        ' A new system starts with no outdoor unit chosen.
        Me._setOutdoorUnit = Nothing

        Me._canvasBlockCount_X = _ownerCollection.Document.Properties.DefaultBlockCount
        Me._canvasBlockCount_Y = _ownerCollection.Document.Properties.DefaultBlockCount
        Me._equivalentLengthRatio = FixedDatas.DefaultValues(1).Value

        ' Each helper gets a reference to this system so it can work on its collections.
        Me._connection = New TubingSystemConnection(Me)
        Me._drawing = New TubingSystemDrawing(Me)
        Me._errorCheck = New TubingSystemErrorCheck(Me)

        Me._errorLists = New ErrorListItems(_ownerCollection.Document, Me)

        Me._outdoorUnits = New OutdoorUnits(ownerCollection.Document, Me)
        Me._indoorUnits = New IndoorUnits(ownerCollection.Document, Me)
        Me._ventilators = New Ventilators(ownerCollection.Document, Me)
        Me._ervKits = New ERVKits(ownerCollection.Document, Me)
        Me._tubes = New Tubes(ownerCollection.Document, Me)
        Me._branches = New Branches(ownerCollection.Document, Me)
        Me._headerJoints = New HeaderJoints(ownerCollection.Document, Me)
        Me._flowSelectors = New FlowSelectors(ownerCollection.Document, Me)
        Me._tripleBranches = New TripleBranches(ownerCollection.Document, Me)
        Me._reducers = New Reducers(ownerCollection.Document, Me)
        Me._controlWires = New ControlWires(ownerCollection.Document, Me)
        Me._linkSystems = New LinkSystems(ownerCollection.Document, Me)

        ' Three separate Tubes instances exist: main tubes, outdoor-unit connection tubes and
        ' vertical tubes, so each group is tracked apart from the others.
        Me._ouConnectTubes = New Tubes(ownerCollection.Document, Me)
        Me._ouConnectBranches = New Branches(ownerCollection.Document, Me)
        Me._verticalTubes = New Tubes(ownerCollection.Document, Me)
        Me._ballValves = New BallValves(ownerCollection.Document, Me)
        Me._pmvKits = New PmvKits(ownerCollection.Document, Me)
        Me._endCaps = New EndCaps(ownerCollection.Document, Me)
        Me._pageBreaks = New PageBreaks(ownerCollection.Document, Me)
        Me._shutoffValves = New ShutoffValves(_ownerCollection.Document, Me)
        Me._leakDetectorIFs = New LeakDetectorIFs(_ownerCollection.Document, Me)
        Me._powerWires = New PowerWires(ownerCollection.Document, Me)
        Me._powerSwitches = New PowerSwitches(ownerCollection.Document, Me)
        Me._comments = New Comments(ownerCollection.Document, Me)

        Me._risers = New Risers(ownerCollection.Document, Me)

        ' Limit override state starts clear, with separate fresh containers for local and received
        ' overrides.
        Me.IsApprovalLimitOverride = False
        Me._limitOverrides = New LimitOverrides
        Me.ReceivedLimitOverrides = New LimitOverrides

        ' The tab page carries this system in its Tag, so code that holds only the page can reach
        ' the system.
        _tabPage = New C1.Win.C1Command.C1DockingTabPage()
        _tabPage.TabBackColor = System.Drawing.Color.AliceBlue
        _tabPage.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        _tabPage.Text = Me._text
        _tabPage.Tag = Me
        _tabPage.Size = New System.Drawing.Size(255, 255)
        _panel = New System.Windows.Forms.Panel()
        _panel.Dock = System.Windows.Forms.DockStyle.Fill
        _tabPage.Controls.Add(_panel)
        ' The drawing page is hosted in the fill-docked panel, so it resizes with the tab.
        _sdoPage = AddSdoPage(Me, _panel, False)

        ' A new tab copies the size of the active system's tab so pages line up. With no active
        ' system or tab it falls back to 255 by 255.
        If ownerCollection.ActiveSystem IsNot Nothing AndAlso ownerCollection.ActiveSystem.TabPage IsNot Nothing Then
            _tabPage.Size = New System.Drawing.Size(ownerCollection.ActiveSystem.TabPage.Size)
        Else
            _tabPage.Size = New System.Drawing.Size(255, 255)
        End If

        ' If SetDefaultValues throws, the three condition objects are replaced with new empty
        ' ones, so no partly filled condition survives. EER/COP values and the piping factor after
        ' the failing step keep their earlier values.
        Try
            SetDefaultValues()
        Catch ex As Exception
            Me.InnerDesignCondition = New TemperatureBase
            Me.OuterDesignCondition = New TemperatureOuter
            Me.FreshAirCondition = New TemperatureBase
        End Try

        _tubeEquivalentLengthCalcType = TubeEquivalentLengthCalcTypes.係数を乗算
        _isBendCountValid = False

        Me.CadDrawingNo = ""

        _Rooms = New Rooms(_ownerCollection.Document, Me)
        _Floors = New Floors(_ownerCollection.Document, Me)
        ' Europe maps to TCEU. The Middle East and every other region map to TCC.
        If GlobalModule.SelectableDxRegion Then
            Select Case GlobalModule.GetBuildRegionKey
                Case GlobalModule.FirstRegionKeys.Europe
                    Me.DxIfType = DxIFType.TCEU
                Case GlobalModule.FirstRegionKeys.MiddleEast
                    Me.DxIfType = DxIFType.TCC
                Case Else
                    Me.DxIfType = DxIFType.TCC
            End Select
        End If
        ' Fills the array only when it is still Nothing. ReDim with upper bound 4 gives five
        ' slots, indices 0 to 4, and each gets its own JointIMS.
        If _jointIMS Is Nothing Then
            ReDim _jointIMS(4)
            For i As Integer = 0 To 4
                _jointIMS(i) = New JointIMS
            Next
        End If
        Me.IMSPipeMarkList = New List(Of SdoShape)

        ' Keyed by system position. Each of the three positions is added once, since
        ' SortedList.Add throws on a duplicate key.
        _largePACUnits = New SortedList(Of LargePACSysPos, LargePACunit)
        _largePACUnits.Add(LargePACSysPos.System1, New LargePACunit(Me))
        _largePACUnits.Add(LargePACSysPos.System2, New LargePACunit(Me))
        _largePACUnits.Add(LargePACSysPos.System3, New LargePACunit(Me))
    End Sub

    ''' <summary>
    ''' Builds the indoor, outdoor and fresh-air design conditions from the document's AppConfig. It
    ''' then loads EER/COP defaults and the piping factor. Only the fields assigned here are set.
    ''' For example, the outer condition gets just cooling DB and heating WB.
    ''' </summary>
    Private Sub SetDefaultValues()
        Dim calc As CalcTemperature = New CalcTemperature(_ownerCollection.Document.AppConfig)

        Me.InnerDesignCondition = New TemperatureBase
        With Me.InnerDesignCondition
            .DB.Cooling = _ownerCollection.Document.AppConfig.Internal.DB.Cooling
            .WB.Cooling = _ownerCollection.Document.AppConfig.Internal.WB.Cooling
            ' Indoor cooling RH is derived from the cooling DB and WB just assigned, so those two
            ' lines must come before this one.
            .RH.Cooling = calc.CalcRH(.DB.Cooling, .WB.Cooling,
                                      CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)
            .DB.Heating = _ownerCollection.Document.AppConfig.Internal.DB.Heating
        End With
        Me.OuterDesignCondition = New TemperatureOuter
        With Me.OuterDesignCondition
            .DB.Cooling = _ownerCollection.Document.AppConfig.Outdoor.DB.Cooling
            .WB.Heating = _ownerCollection.Document.AppConfig.Outdoor.WB.Heating
        End With
        Me.FreshAirCondition = New TemperatureBase
        With Me.FreshAirCondition
            ' A system division value equal to 999999 counts as not set. For example,
            ' OutsideCoolDB of 999999 keeps the AppConfig fresh-air value, while any other number
            ' replaces it.
            Dim DefaultValue As Decimal = 999999
            .DB.Cooling = _ownerCollection.Document.AppConfig.FreshAir.DB.Cooling
            If _systemDivision IsNot Nothing AndAlso _systemDivision.OutsideCoolDB <> DefaultValue Then
                .DB.Cooling = _systemDivision.OutsideCoolDB
            End If
            .WB.Cooling = _ownerCollection.Document.AppConfig.FreshAir.WB.Cooling
            If _systemDivision IsNot Nothing AndAlso _systemDivision.OutsideCoolWB <> DefaultValue Then
                .WB.Cooling = _systemDivision.OutsideCoolWB
            End If
            ' Fresh-air cooling RH is copied from the config, not calculated, and the system
            ' division cannot override it.
            .RH.Cooling = _ownerCollection.Document.AppConfig.FreshAir.RH.Cooling
            .DB.Heating = _ownerCollection.Document.AppConfig.FreshAir.DB.Heating
            If _systemDivision IsNot Nothing AndAlso _systemDivision.OutsideHeatDB <> DefaultValue Then
                .DB.Heating = _systemDivision.OutsideHeatDB
            End If
        End With

        ' EER and COP A to D come from fixed default entries 20 to 27 in that order.
        _eerA = FixedDatas.DefaultValues(20).Value
        _eerB = FixedDatas.DefaultValues(21).Value
        _eerC = FixedDatas.DefaultValues(22).Value
        _eerD = FixedDatas.DefaultValues(23).Value
        _copA = FixedDatas.DefaultValues(24).Value
        _copB = FixedDatas.DefaultValues(25).Value
        _copC = FixedDatas.DefaultValues(26).Value
        _copD = FixedDatas.DefaultValues(27).Value
        _pipingFactor = _ownerCollection.Document.AppConfig.PipingFactor
    End Sub

#End Region

#Region "Control Properties"

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Making this system active also makes its tab size the template for systems constructed
    ''' afterwards.
    ''' </summary>
    Public Sub Activate()
        _ownerCollection.ActiveSystem = Me
    End Sub

#End Region

#Region "Public Functions"
    Private Property iu As Object
        Get
            Return _iu
        End Get
        Set(value As Object)
            _iu = value
        End Set
    End Property

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Has no body. The single-argument overload forwards here with isFloorUsed False.
    ''' </summary>
    Public Sub RefreshToolBoxTreeView(tree As Windows.Forms.TreeView, isFloorUsed As Boolean)
    End Sub

    ''' <summary>
    ''' UsableCycleメソッドは指定されたサイクルが使用可能かどうかをチェックするメソッド
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UsableCycle(ByVal key As GlobalModule.FrequencyKeys) As Boolean
        ' All is always usable. Hz50 and Hz60 are usable only when the document cycle matches, and
        ' any other key returns False. For example, Hz60 with a Hz50 document gives False.
        Dim ret As Boolean = False

        If key = GlobalModule.FrequencyKeys.All Then
            ret = True
        ElseIf key = FrequencyKeys.Hz50 AndAlso Me.Document.Properties.Cycle = CycleKeys.Hz50 Then
            ret = True
        ElseIf key = FrequencyKeys.Hz60 AndAlso Me.Document.Properties.Cycle = CycleKeys.Hz60 Then
            ret = True
        End If

        Return ret
    End Function

    ''' <summary>
    ''' 渡されたTreeViewモデルから全てのノードを取得する
    ''' </summary>
    Public Sub GetAllTreeViewItems(ByVal nodes As System.Windows.Forms.TreeNodeCollection, ByVal nodeList As List(Of System.Windows.Forms.TreeNode),
                                   Optional ByVal onlyTerminal As Boolean = True)
        ' Walks depth first and appends to the caller's list without clearing it. Leaf nodes are
        ' always added. A parent is added before its children, and only when onlyTerminal is
        ' False.
        For Each node As System.Windows.Forms.TreeNode In nodes
            If node.Nodes.Count = 0 Then
                nodeList.Add(node)
            Else
                If Not onlyTerminal Then nodeList.Add(node)
                GetAllTreeViewItems(node.Nodes, nodeList, onlyTerminal)
            End If
        Next node
    End Sub

    ''' <summary>
    ''' 渡されたTreeViewを検索してテキストが一致するノードを返す
    ''' </summary>
    Protected Function FindTreeNode(ByVal tree As System.Windows.Forms.TreeView, ByVal text As String) As System.Windows.Forms.TreeNode
        Dim retNode As System.Windows.Forms.TreeNode = Nothing
        Dim nodeList As New List(Of System.Windows.Forms.TreeNode)
        ' Parents are included, so branch nodes can match as well as leaves.
        GetAllTreeViewItems(tree.Nodes, nodeList, False)

        ' Returns the first match in depth-first order, or Nothing when no node's text matches.
        For Each node In nodeList
            If node.Text = text Then
                retNode = node
                Exit For
            End If
        Next node
        Return retNode
    End Function

    ''' <summary>
    ''' 単相/三相が設定されているかと異なる単相/三相のパッケージが入っていないかのチェック
    ''' </summary>
    Protected Function IsOutdoorUnitDivisionSelectable(ByVal foud As FixedSystemDivision) As Boolean
        ' Defaults to not selectable. Each branch below sets the result explicitly.
        Dim iuChk As Boolean = False
        If Me.SystemDivision IsNot Nothing Then
            ' Once a division is set, only that same division instance is selectable, compared by
            ' reference.
            iuChk = Me.SystemDivision Is foud
        Else
            If Me.IndoorUnits.Count = 0 Then '画面上にユニットがない場合
                ' An empty system accepts any division.
                iuChk = True
            Else
                Dim errFlag As Boolean = False
                ' Every indoor unit is checked and errFlag never resets, so one mismatch makes the
                ' whole result False. Units without a master record are skipped.
                For Each iu As IndoorUnit In Me.IndoorUnits
                    If iu.Master(False) IsNot Nothing Then
                        If Not iu.Master(False).IsTotalHeadExchangeUnit Then
                            ' Ordinary units must list the division key among their master's
                            ' SystemDivisions. For example, with two units where one master lacks
                            ' the key, the result is False.
                            If Not iu.Master(False).SystemDivisions.ContainsKey(foud.Key) Then
                                errFlag = True
                            End If
                        ElseIf Not foud.TotalHeadExchangeUnits.ContainsKey(iu.Master(False).Key) Then
                            errFlag = True
                        End If
                    End If
                Next
                iuChk = Not errFlag
            End If
        End If
        Return iuChk
    End Function

    Public Sub RefreshToolBoxTreeView(ByVal tree As System.Windows.Forms.TreeView)
        RefreshToolBoxTreeView(tree, False)
    End Sub

#End Region

End Class
