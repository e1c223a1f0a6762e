' Holds and maintains the per-unit data of an indoor unit inside a tubing system: its catalogue
' master model, accessories, remote controllers, room link, naming and capacity values. Import
' copies another unit's state field by field, looking catalogue entries up again by key in
' FixedDatas. The Master setter seeds defaults (remote controller, fan speed, leak detector) on a
' new unit's first assignment, and on later changes calls InheritRMC to reconcile the controller
' list with the new model. Many members reach the owning TubingSystem through _ownerCollection and
' fall back to empty or zero results when the unit has no owner. The Room getter and the Required*
' getters have side effects, refreshing cached fields from the room each time they are read.
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports ST.Common
Imports VALVIRIO.Model

Partial Public Class IndoorUnit
    Inherits SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)
    '''<summary> clear TCC-Link when preview/save excel</summary>
    Public Sub RemoveTCCLinkFromSmartCompliantManagers()
        ' Only LC and RAC systems continue; for every other system the TCC-Link entries are left
        ' in place.
        If Not TubingSystem.IsLC AndAlso Not TubingSystem.IsRAC Then Exit Sub 'LC Enertera AT ONLY (RAC ECO:ADD )
        If Me.IsExistTCCLink Then
            ' The removal itself is done by CentralControl, scoped to this unit's tubing system.
            CentralControl.RemoveThisTCCLinkFromSmartCompliantManagers(TubingSystem)
        End If
    End Sub
    ''' <summary>
    ''' True when at least one accessory reports IsTCCLink; a Nothing accessory list counts as no
    ''' link.
    ''' </summary>
    Private Function IsExistTCCLink() As Boolean
        Dim isExist As Boolean = False
        If Me.Accessories Is Nothing Then Return isExist
        isExist = Me.Accessories.Where(Function(a) a.IsTCCLink).Count > 0
        Return isExist
    End Function
    ''' <summary>
    ''' False for follower units and for units without a master. Otherwise, if the master is
    ''' TCC-mount capable, the result is True only when an accessory is a TCC link; a master without
    ''' TCC mounting counts as connected because there is nothing to attach.
    ''' </summary>
    Public ReadOnly Property TCC_LinkConnected As Boolean
        Get
            Dim result As Boolean = False
            If Me.GroupControl <> GroupControlStats.Follwer AndAlso Me._master IsNot Nothing Then
                If Me._master.TCCmountFlag Then
                    For Each option_ In Me._accessories
                        If option_.IsTCCLink Then
                            result = True
                            Exit For
                        End If
                    Next
                Else
                    result = True 'no have TCC
                End If
            End If
            Return result
        End Get
    End Property
    ''' <summary>
    ''' Removes each TCC-Link accessory plus any accessory that comes after it in list order and
    ''' names the most recently seen TCC-Link key in UseWithOptions. Because of that order, a
    ''' dependent option placed before its TCC link is kept, and 0 means no link seen yet. Items are
    ''' collected first and removed afterwards, since removing from a list inside its own For Each
    ''' throws.
    ''' </summary>
    Public Sub RemoveTCCLinks()
        Dim tccLinkKey As Integer = 0
        Dim removeOptions As New List(Of FixedIndoorUnit_Option)
        For Each option_ In Me._accessories
            If option_.IsTCCLink Then
                tccLinkKey = option_.Key
                removeOptions.Add(option_)
            ElseIf tccLinkKey <> 0 AndAlso option_.UseWithOptions.ContainsKey(tccLinkKey) Then
                removeOptions.Add(option_)
            End If
        Next
        For Each option_ In removeOptions
            Me._accessories.Remove(option_)
        Next
    End Sub
    ''' <summary>
    ''' Copies another unit's state into this one. With shapeImport the drawing shape is created or
    ''' updated as well; with nameIncrement the copied name is renumbered through AutoNaming.
    ''' </summary>
    Public Sub Import(ByVal item As IndoorUnit, Optional ByVal shapeImport As Boolean = False, Optional ByVal nameIncrement As Boolean = False)
        MyBase.Import(item)
        _order = item.Order
        _drawingNumber = item.DrawingNumber
        ' A new TemperatureBase is built from four of the source's values (DB cooling and heating,
        ' WB cooling, RH cooling) instead of sharing the source's object.
        _temperature = New TemperatureBase( _
            item.Temperature.DB.Cooling, item.Temperature.DB.Heating, _
            item.Temperature.WB.Cooling, item.Temperature.RH.Cooling )
        _elevation = item.Elevation
        _isAutomaticElevation = item.IsAutomaticElevation
        _timer = item.Timer
        _relayBoard = item.RelayBoard
        'lc_batch2
        Me.ControlWiringGroupKey = item.ControlWiringGroupKey
        ' Remote controllers and, further down, accessories and branches are resolved by a direct
        ' FixedDatas lookup. The schedule timer and wireless sender are checked with Contains
        ' first; when the source has none or the key is unknown, this unit keeps its previous
        ' value.
        _rmControllers.Clear()
        For Each rmcont In item.RemoteControllers
            _rmControllers.Add(FixedDatas.RemoteControllers(rmcont.Key))
        Next
        '
        If item.ScheduleTimer IsNot Nothing Then
            If FixedDatas.CentralControllers.Contains(item.ScheduleTimer.Key) Then
                _scheduleTimer = FixedDatas.CentralControllers(item.ScheduleTimer.Key)
            End If
        End If
        '
        If item.WirelessSender IsNot Nothing Then
            If FixedDatas.RemoteControllers.Contains(item.WirelessSender.Key) Then
                _wirelessSender = FixedDatas.RemoteControllers(item.WirelessSender.Key)
            End If
        End If
        '
        If shapeImport Then
            If item.Shape IsNot Nothing AndAlso _ownerCollection IsNot Nothing Then
                If _shape Is Nothing Then
                    _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage( _
                        item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
                End If
                _shape.Import(item.Shape)
                _shape.Refresh()
                _shape.Tag = Me
            End If
        End If
        ' Written to the field directly, so the Master setter's defaults, leak-detector selection
        ' and controller inheritance do not run during an import.
        _master = item.Master
        _masterDivision = item.MasterDivision
        TemporaryModelName = item.TemporaryModelName
        '
        _accessories.Clear()
        For Each option_ In item.Accessories
            _accessories.Add(FixedDatas.IndoorUnit_Options(option_.Key))
        Next
        '
        Me.IsControlWiringParent = item.IsControlWiringParent
        '
        Me.ShapeGroupKey = item.ShapeGroupKey
        '
        Me.WindVolume = item.WindVolume
        '
        Me.Room = item.Room
        ' RoomKey is set after Room, so the source's key wins over the key the Room setter
        ' derived.
        Me.RoomKey = item.RoomKey
        Me.FloorKey = item.FloorKey
        '
        Me.UnitName = item.UnitName
        ' With AutoNumberIU enabled this yields the next free number after the source's name;
        ' otherwise AutoNaming returns the current UnitName, which was just copied.
        If nameIncrement Then
            Me.UnitName = AutoNaming(False, item.UnitName)
        End If
        '
        Me.FanSpeed = item.FanSpeed
        Me.FanSpeedDetail = item.FanSpeedDetail
        Me.GroupControl = item.GroupControl
        Me.GroupName = item.GroupName
        '
        _requiredCooling = item.RequiredCooling
        _requiredSensible = item.RequiredSensible
        _requiredHeating = item.RequiredHeating
        '
        _capabilityCooling = item._capabilityCooling
        _capabilitySensible = item._capabilitySensible
        _capabilityHeating = item._capabilityHeating
        '
        _correctedCooling = item._correctedCooling
        _correctedSensible = item._correctedSensible
        _correctedHeating = item._correctedHeating
        '
        Me.ExclideAutoSize = item.ExclideAutoSize
        '
        Me.PMVConnect = item.PMVConnect
        Me.PMVElevation = item.PMVElevation
        Me.PMVtoIULength = item.PMVtoIULength
        '
        Me.Image = item.Image
        '
        Me.ForDesignPipeLength = item.ForDesignPipeLength
        Me.ForDesignEquivalentRatio = item.ForDesignEquivalentRatio
        Me.ForDesignBendCount = item.ForDesignBendCount
        Me.ForDesignLongBendCount = item.ForDesignLongBendCount
        Me.ForDesignEquivalentLength = item.ForDesignEquivalentLength
        ' Replaced only when the catalogue has the panel's key; otherwise this unit keeps its
        ' existing panel.
        If Not item.CeilingPanel Is Nothing AndAlso _
                    FixedDatas.IndoorUnit_Options.Contains(item.CeilingPanel.Key) Then
            Me.CeilingPanel = FixedDatas.IndoorUnit_Options.Item(item.CeilingPanel.Key)
        End If
        _rotateAngle = item.RotateAngle
        _roomWithin710mofLD = item.RoomWithin710mofLD

        'dx
        _dxDetailTubes.Clear()
        For Each keyValue In item.DxDetailTubes
            _dxDetailTubes.Add(keyValue.Key, keyValue.Value)
        Next
        _dxControlName_1 = item._dxControlName_1
        _dxControlName_2 = item._dxControlName_2
        _dxControlName_3 = item._dxControlName_3
        _dxControlName_4 = item._dxControlName_4
        _dxControlName_5 = item._dxControlName_5
        _dxControlName_6 = item._dxControlName_6
        ' All six DX control elevations take the source unit's own Elevation, not per-control
        ' values from the source.
        _dxControlElevation_1 = item.Elevation
        _dxControlElevation_2 = item.Elevation
        _dxControlElevation_3 = item.Elevation
        _dxControlElevation_4 = item.Elevation
        _dxControlElevation_5 = item.Elevation
        _dxControlElevation_6 = item.Elevation
        'flexAir
        _flexAirUseBranch = item.FlexAirUseBranch
        _flexAirInnerTubes.Clear()
        For Each keyValue In item.FlexAirInnerTubes
            _flexAirInnerTubes.Add(keyValue.Key, keyValue.Value)
        Next
        _flexAirInnerBranch.Clear()
        For Each bra In item.FlexAirInnerBranch
            ' Each inner branch is looked up in FixedDatas.Branches by key.
            _flexAirInnerBranch.Add(FixedDatas.Branches(bra.Key))
        Next
        If item.FlexAirInnerHeader IsNot Nothing Then
            _flexAirInnerHeader = FixedDatas.HeaderBranches(item.FlexAirInnerHeader.Key)
        End If
        ' Parent id stays -1 when this unit has no tubing system yet. Each FlexAirUnit is rebuilt
        ' with that id, this unit's Key and the source's dictionary key, then imports the source
        ' unit's data.
        Dim flxParentID As Integer = -1
        'import時、親IDがあればparentid-setする
        If Me.TubingSystem IsNot Nothing Then
            flxParentID = Me.TubingSystem.Key
        End If
        _flexAirUnits.Clear()
        For Each unit In item.FlexAirUnits
            Dim flX As New IndoorUnit.FlexAirUnit(flxParentID, Me.Key, unit.Key)
            flX.import(unit.Value)
            _flexAirUnits.Add(unit.Key, flX)
        Next
        _dxCorrect_Cool = item.DxCorrect_Cool
        _dxCorrect_Heat = item.DxCorrect_Heat
        _tccPosition = item.TCCPosition
        _ahuImageName = item.AhuImageName
        _ahuWidth = item.AhuWidth
        _ahuHeight = item.AhuHeight
        _showBlowoff = item.ShowBlowoff
        _highSensible = item.Highsensible
        '
        _requireAirVolume = item.RequireAirVolume
        _requireStaticPressure = item.RequireStaticPressure
        ' The duct result is always reset. It is recalculated only when DuctCalc is set, using the
        ' master's DuctCalcFactor, so this must stay after _master, fan speed, high-sensible and
        ' the required air volume and static pressure have been copied.
        _ductResult = New DuctCalcResult()
        '#脚上げ方式対応.2013.05.20 FanSpeedを引数として渡す.
        If Me.DuctCalc Then
            _ductResult.DoCalc(_master.DuctCalcFactor, _FanSpeed, _highSensible, _requireAirVolume, _requireStaticPressure)
        End If

        _sensibleMargin = item.SensibleMargin

        _coolMargin = item.CoolingCapasityMargin
        _ductSensible = item.DuctSensible
        _ductSensibleRate = item.DuctSensibleRate
        _ductSensibleTD = item.DuctSensibleTD
    End Sub
    ''' <summary>
    ''' True only when a master is set and its Key is 0; a unit with no master is not a dummy.
    ''' </summary>
    Public ReadOnly Property isDummy As Boolean
        Get
            If Me._master IsNot Nothing AndAlso Me._master.Key = 0 Then
                Return True
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' With no AppConfig (none passed and no owner), or with the matching option off, UnitName is
    ''' returned unchanged. On create with AutoNamingIU the base is DefaultIUName and the count
    ''' starts at 0; otherwise, with AutoNumberIU, the base is the given name and the count starts
    ''' at 1. For example, a base "FCU" with no numbered siblings becomes "FCU2".
    ''' </summary>
    Public Function AutoNaming(ByVal isCreat As Boolean, Optional ByVal name As String = "", Optional ByVal apConfig As AppConfig = Nothing, Optional ByVal iuList As IEnumerable(Of IndoorUnit) = Nothing) As String
        Dim result As String = UnitName
        If apConfig Is Nothing AndAlso _ownerCollection IsNot Nothing Then
            apConfig = _ownerCollection.TubingSystem.Document.AppConfig
        End If
        If apConfig IsNot Nothing Then
            Dim number As Integer = 0
            Dim doNaming As Boolean = False
            Dim baseName As String = ""
            If isCreat AndAlso apConfig.AutoNamingIU Then
                baseName = apConfig.DefaultIUName
                doNaming = True
            ElseIf Not isCreat AndAlso apConfig.AutoNumberIU Then
                baseName = name
                number = 1
                doNaming = True
            End If
            If doNaming Then
                Dim nextNumber As Integer = 0
                Dim prefix As String = baseName
                Dim isMaxNumber As Boolean = False
                ' Grows a numeric suffix from the end, one character at a time, up to Count-1, so
                ' the first character is never treated as a digit. Trace "Room12": n=1 gives
                ' prefix "Room1" and 2; n=2 gives prefix "Room" and 12; n=3 "m12" fails, and the
                ' inner loop stops at "m". The result is prefix "Room" and next number 13.
                ' Integer.TryParse also accepts a leading sign or whitespace, so "Room +5" yields
                ' prefix "Room ".
                For n As Integer = 1 To baseName.Count - 1
                    Dim num As Integer
                    If Integer.TryParse(baseName.Substring(baseName.Count - n, n), num) AndAlso num >= 0 Then
                        prefix = baseName.Substring(0, baseName.Count - n)
                        number = num
                        If num = Integer.MaxValue Then
                            isMaxNumber = True
                        End If
                    Else
                        ' Reached when the suffix no longer parses. If the failing character is
                        ' still a digit (the suffix overflowed Integer), the remaining digits are
                        ' folded off the prefix and the name is flagged as maxed out, so no number
                        ' is appended.
                        Do While n < baseName.Count AndAlso Integer.TryParse(baseName.Substring(baseName.Count - n, 1), num)
                            prefix = baseName.Substring(0, baseName.Count - n)
                            isMaxNumber = True
                            n += 1
                        Loop
                        Exit For
                    End If
                Next
                If Not isMaxNumber Then
                    nextNumber = number + 1
                End If
                ' Every unit whose name starts with the prefix and whose remainder parses raises
                ' the next number to one past it. For example, prefix "Room", next 13 and an
                ' existing "Room20" give "Room21". A remainder equal to Integer.MaxValue forces
                ' the bare prefix.
                If iuList Is Nothing AndAlso _ownerCollection IsNot Nothing Then
                    iuList = _ownerCollection.TubingSystem.IndoorUnits
                End If
                For Each iu In iuList
                    Dim iuNumber As Integer
                    If iu.UnitName.StartsWith(prefix) AndAlso Integer.TryParse(iu.UnitName.Remove(0, prefix.Count), iuNumber) Then
                        If iuNumber < Integer.MaxValue Then
                            If nextNumber < iuNumber + 1 Then
                                nextNumber = iuNumber + 1
                            End If
                        Else
                            isMaxNumber = True
                        End If
                    End If
                Next
                If isMaxNumber Then
                    result = prefix
                Else
                    result = prefix & nextNumber.ToString()
                End If
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Gives the drawing number (which reads back as UnitName) followed by a space when non-empty,
    ''' then the model name from GetModelName(False, False).
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim str As String = ""
        If DrawingNumber.Length > 0 Then
            str = DrawingNumber & " "
        End If
        str &= GetModelName(False, False)
        Return str
    End Function
    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            If _ownerCollection IsNot Nothing Then
                Return _ownerCollection.TubingSystem
            End If
            Return Nothing
        End Get
    End Property


#Region "Master"
    ''' <summary>
    ''' While _isNew is set, only the first assignment runs: a non-null value on an empty master
    ''' seeds defaults. _isNew is then cleared and the setter exits, so InheritRMC never runs on
    ''' that call. Later assignments of a different object reconcile controllers. LcDummyToReal
    ''' skips the inheritance.
    ''' </summary>
    Public Overloads Property Master(Optional ByVal LcDummyToReal As Boolean = False) As FixedIndoorUnit
        Get
            Return _master
        End Get
        Set(ByVal value As FixedIndoorUnit)
            If _isNew Then
                If _master Is Nothing AndAlso Not value Is Nothing Then
                    _master = value
                    Me.SetIndoorunitDefaultRemoteController(False)

                    If Not Me._ownerCollection Is Nothing Then
                        Me.SetProjectDefaultFanSpeed(Me._ownerCollection.Document)
                    End If
                    '20180409 R32 Leak ender,fixed start ++++++++++++++++++++++++++++++++++++++
                    'R32ｼｽﾃﾑにLeakDenderがない場合(R32ｼｽﾃﾑでﾃﾞﾌｫﾙﾄ追加無し設定の時もｼｽﾃﾑ上で代用)設定する

                    If _ownerCollection IsNot Nothing AndAlso _
                        TubingSystem IsNot Nothing AndAlso _
                        TubingSystem.isR32VRF AndAlso TubingSystem.DefaultSet_LeakDetector Then
                        ' Candidates are visible catalogue options flagged as leak detectors; the
                        ' query is only enumerated by Any and the loop below.
                        Dim ops = From op As FixedIndoorUnit_Option In FixedDatas.IndoorUnit_Options _
                              Where op.HideFlag = False AndAlso op.IsLeakDetector

                        If ops.Any() Then
                            Dim prod As ProductEnum = ProductEnum.None
                            Dim secRegion As SecondRegionKeys = SecondRegionKeys.None '2023ML LEAKDETECTOR widearea
                            Dim divKey As Integer = 0

                            ' Without a document, CheckCombined is called with ProductEnum.None,
                            ' SecondRegionKeys.None and division 0.
                            If Not _ownerCollection.Document Is Nothing Then
                                secRegion = _ownerCollection.Document.Properties.SecondRegion '2023ML LEAKDETECTOR widearea
                                prod = _ownerCollection.TubingSystem.Product
                                divKey = _ownerCollection.TubingSystem.SystemDivisionKey
                            End If

                            '対象品番から絞り込み
                            Dim leak As FixedIndoorUnit_Option = Nothing
                            ' A candidate must pass CheckCombined, be listed in the master's
                            ' Options and pass CheckLeakDetectorOption for the EN378 setting. The
                            ' first plain LeakDetector is remembered, but a LeakDetectorViaIF
                            ' replaces it and ends the search. For example, [plain A, plain B,
                            ' ViaIF C] picks C, and [plain A, plain B] picks A.
                            For Each op In ops
                                Dim isSelected As Boolean = False
                                If op.CheckCombined(prod, secRegion, divKey, False) Then
                                    If _master.Options.ContainsKey(op.Key) Then
                                        If op.CheckLeakDetectorOption(_ownerCollection.TubingSystem.LegislCompEN378, False) Then
                                            If op.SpecificUse = GlobalModule.IuOp_Specifics.LeakDetector Then
                                                If leak Is Nothing Then
                                                    leak = op
                                                End If
                                            ElseIf op.SpecificUse = GlobalModule.IuOp_Specifics.LeakDetectorViaIF Then
                                                leak = op
                                                Exit For  '高優先が先に順番にくるのでBreak;
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                            ' The chosen detector is added, followed by each companion in its
                            ' UseWithOptions that the master supports, is non-null and passes the
                            ' same combination and EN378 checks.
                            If leak IsNot Nothing Then
                                _accessories.Add(leak)
                                For Each keyValue In leak.UseWithOptions
                                    If _master.Options.ContainsKey(keyValue.Key) AndAlso _
                                        keyValue.Value IsNot Nothing AndAlso keyValue.Value.CheckCombined(prod, secRegion, divKey, False) Then
                                        If keyValue.Value.CheckLeakDetectorOption(_ownerCollection.TubingSystem.LegislCompEN378, False) Then
                                            _accessories.Add(keyValue.Value)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                    '20180409 R32 Leak ender,fixed end ----------------------------------------
                Else
                    _master = value
                End If
                _isNew = False
                Exit Property
            End If
            ' _isNew is always False here, because the new-unit branch exits above, so InheritRMC
            ' never takes its default-controller path from this call. AHU image data is cleared
            ' when the new master is not a DX kit.
            If Not value Is _master Then
                If Not LcDummyToReal Then
                    InheritRMC(_rmControllers, value, _isNew)
                End If
                If Not Me.HasWirelessReceiver Then
                    _wirelessSender = Nothing
                End If
                If Not value.IsDxKit Then
                    _ahuImageName = ""
                    _ahuWidth = 0
                    _ahuHeight = 0
                End If
            End If
            _master = value
        End Set
    End Property
    ''' <summary>
    ''' Edits the given controller list in place so that it fits newFxIdu. A dummy model (Key 0) or
    ''' a missing division leaves the list untouched.
    ''' </summary>
    Private Sub InheritRMC(ByRef rmControler As List(Of FixedRemoteController), newFxIdu As FixedIndoorUnit, isNewIdu As Boolean)
        If newFxIdu.Key = 0 Then Exit Sub 'dummyはKitを持たない
        If Me._masterDivision Is Nothing Then Exit Sub

        ' The model's bundled kit controller is dropped when hidden, or when the document's
        ' AgeNumber is 0 and the kit's AgeNumber is not.
        Dim dx_RmcKit = newFxIdu.IncludeRemoteController
        If Not dx_RmcKit Is Nothing Then
            If dx_RmcKit.HideFlag Then
                dx_RmcKit = Nothing
            ElseIf Me.Document IsNot Nothing Then
                If Me.Document.AgeNumber = 0 Then 'Old Product Only
                    If dx_RmcKit.AgeNumber <> 0 Then
                        dx_RmcKit = Nothing 'kit not found
                    End If
                End If
            End If
        End If

        Dim ss As FixedSystemDivision = Nothing
        If Not Me._ownerCollection Is Nothing AndAlso Not Me._ownerCollection.TubingSystem Is Nothing Then
            ss = Me._ownerCollection.TubingSystem.SystemDivision
        End If
        ' Allowed keys come from the model for the system division; only when that is empty are
        ' the division's RemoteControllersNew keys used. If both are empty the list is cleared.
        Dim rmCsFrmI As IEnumerable(Of Integer) = newFxIdu.RemoteControllers(ss).Select(Function(rmc) rmc.Key)
        Dim rmCsFrmD As IEnumerable(Of Integer) = Me._masterDivision.RemoteControllersNew.Select(Function(rmc) rmc.Key)
        Dim inheritedRmc As IEnumerable(Of Integer) = Nothing
        Select Case True
            Case rmCsFrmI.Any
                inheritedRmc = rmCsFrmI  'IDU
            Case rmCsFrmD.Any
                inheritedRmc = rmCsFrmD  'Division
        End Select

        Dim validRmc As IEnumerable(Of Integer) = Nothing
        If inheritedRmc IsNot Nothing Then
            ' Keeps only allowed keys that exist in FixedDatas. This is a lazy query, re-evaluated
            ' on each Contains below.
            validRmc = FixedDatas.RemoteControllers.Where(Function(rmc) inheritedRmc.Contains(rmc.Key)).Select(Function(rmc) rmc.Key)
        End If
        If validRmc Is Nothing Then
            rmControler.Clear()
            Return
        End If

        ' setEqu means the list already has entries; setEquTwin means exactly two, in which case
        ' the new controller goes in front instead of at the end.
        Dim setEqu As Boolean = False
        If rmControler IsNot Nothing AndAlso rmControler.Count > 0 Then
            setEqu = True
        End If
        Dim setEquTwin As Boolean = False
        If setEqu AndAlso rmControler.Count = 2 Then
            setEquTwin = True
        End If

        '新たに使用するRmc
        Dim setRcFixedDatas As FixedRemoteController = Nothing
        '2022 Ageチェック
        If dx_RmcKit IsNot Nothing AndAlso newFxIdu.IsDxKit AndAlso GroupControl <> GroupControlStats.Follwer Then
            setRcFixedDatas = dx_RmcKit
            'set必須
            If setEqu Then rmControler.RemoveAt(0)
            rmControler.RemoveAll(Function(x) x.Key = dx_RmcKit.Key)
        Else
            ' A default controller is only added for a new unit with an empty list; an age-0
            ' document rejects a default whose AgeNumber is not 0.
            If isNewIdu AndAlso Not setEqu AndAlso Not Document Is Nothing AndAlso Not Document.AppConfig Is Nothing Then
                Dim dfltRmcFd As FixedRemoteController = Document.AppConfig.DefaultRemoteController
                '2022 Ageチェック
                If dfltRmcFd IsNot Nothing AndAlso Document.AgeNumber = 0 AndAlso dfltRmcFd.AgeNumber <> 0 Then
                    dfltRmcFd = Nothing
                End If
                setRcFixedDatas = dfltRmcFd
            End If
        End If

        If setRcFixedDatas IsNot Nothing Then
            If setEquTwin Then
                rmControler.Insert(0, setRcFixedDatas)
            Else
                rmControler.Add(setRcFixedDatas)
            End If
        End If
        ' Entries whose key is not allowed are collected once each. If one of them is the first
        ' entry, the whole list is cleared; otherwise it is removed by key. With allowed {A, B},
        ' [A, X] becomes [A], and [X, A] becomes empty. An inserted kit controller is checked too.
        Dim newRc As New List(Of FixedRemoteController)
        For Each willAdd In rmControler.Select(Function(rmc) rmc)
            If Not validRmc.Contains(willAdd.Key) AndAlso Not newRc.Contains(willAdd) Then
                newRc.Add(willAdd)
            End If
        Next
        For Each notInherit In newRc
            If rmControler IsNot Nothing AndAlso rmControler.Count > 0 Then
                Dim firstRmc As FixedRemoteController = rmControler(0)
                If notInherit.Key = firstRmc.Key Then
                    rmControler.Clear()
                    Return
                End If
            End If
            rmControler.RemoveAll(Function(x) x.Key = notInherit.Key)
        Next
    End Sub
#End Region

    Public Property MasterDivision() As FixedIndoorUnitDivision
        Get
            Return _masterDivision
        End Get
        Set(ByVal value As FixedIndoorUnitDivision)
            _masterDivision = value
        End Set
    End Property
    Public ReadOnly Property Accessories() As List(Of FixedIndoorUnit_Option)
        Get
            Return _accessories
        End Get
    End Property
    Public ReadOnly Property RemoteControllers() As List(Of FixedRemoteController)
        Get
            Return _rmControllers
        End Get
    End Property
    Public Property ScheduleTimer() As FixedCentralController
        Get
            Return _scheduleTimer
        End Get
        Set(ByVal value As FixedCentralController)
            _scheduleTimer = value
        End Set
    End Property
    Public Property WirelessSender() As FixedRemoteController
        Get
            Return _wirelessSender
        End Get
        Set(ByVal value As FixedRemoteController)
            _wirelessSender = value
        End Set
    End Property
#Region "shape"
    Public Property Shape() As SdoImageShape
        Get
            Return _shape
        End Get
        Set(ByVal value As SdoImageShape)
            _shape = value
        End Set
    End Property

#End Region

    Public Property Order As Integer
        Get
            Return _order
        End Get
        Set(value As Integer)
            _order = value
        End Set
    End Property
    ''' <summary>
    ''' 1-based position in the owning collection; 0 when the unit has no owner or is not in it.
    ''' </summary>
    Public ReadOnly Property UnitNumber() As Integer
        Get
            If Not Me._ownerCollection Is Nothing AndAlso Me._ownerCollection.Contains(Me) Then
                Return Me.IndexOf + 1
            End If
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' In a building structure the name comes from the system floor matching FloorKey; otherwise it
    ''' comes from the room's floor. The result is empty when neither is found.
    ''' </summary>
    Public ReadOnly Property FloorName() As String
        Get
            Dim str As String = ""
            If Me.TubingSystem IsNot Nothing AndAlso _
                Me.TubingSystem.FloorStructure = FloorStructureKey.Building Then
                If Me.TubingSystem.Floors.Contains(FloorKey) Then
                    str = _ownerCollection.TubingSystem.Floors(FloorKey).FloorName
                End If
            Else
                If Me.Room IsNot Nothing AndAlso _
                    Me.Room.Floor IsNot Nothing Then
                    str = Me.Room.Floor.FloorName
                End If
            End If
            Return str

        End Get
    End Property
    ''' <summary>
    ''' Resolved again from RoomKey on each read. If the key is gone from the system's rooms, or (in
    ''' a building with floors) the room's floor no longer matches FloorKey, both the room and
    ''' RoomKey are cleared. Without an owner, a system or a positive key, the cached room is
    ''' returned as is.
    ''' </summary>
    Public Property Room() As Room
        Get
            If Not Me._ownerCollection Is Nothing AndAlso _
                Not Me.TubingSystem Is Nothing AndAlso _
                Me.RoomKey > 0 Then
                If Not Me.TubingSystem.Rooms.Contains(Me.RoomKey) Then
                    _room = Nothing
                    Me.RoomKey = 0
                ElseIf Not Me.TubingSystem.Rooms(Me.RoomKey) Is _room Then
                    _room = Me.TubingSystem.Rooms(Me.RoomKey)
                End If
                If Not _room Is Nothing AndAlso _
                    Me.TubingSystem.Floors.Any AndAlso _
                    Me.TubingSystem.FloorStructure = FloorStructureKey.Building Then
                    If _room.Floor Is Nothing OrElse _
                        _room.Floor.Key <> Me.FloorKey Then
                        _room = Nothing
                        Me.RoomKey = 0
                    End If
                End If
            End If

            Return _room
        End Get
        Set(ByVal value As Room)
            _room = value
            If _room IsNot Nothing Then
                Me.RoomKey = _room.Key
            Else
                Me.RoomKey = 0
            End If
        End Set
    End Property

    Public ReadOnly Property RoomName As String
        Get
            If Me.Room IsNot Nothing Then
                Return Me.Room.RoomName
            End If
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Reads back as UnitName, which is what ToString and Import receive.
    ''' </summary>
    Public Property DrawingNumber() As String
        Get
            Return UnitName
        End Get
        Set(ByVal value As String)
            Me._drawingNumber = value
        End Set
    End Property
    Public Property Temperature() As TemperatureBase
        Get
            Return _temperature
        End Get
        Set(ByVal value As TemperatureBase)
            _temperature = value
        End Set
    End Property
    Public Property Elevation() As Decimal
        Get
            Return _elevation
        End Get
        Set(ByVal value As Decimal)
            _elevation = value
        End Set
    End Property
    Public Property IsAutomaticElevation() As Boolean
        Get
            Return _isAutomaticElevation
        End Get
        Set(ByVal value As Boolean)
            _isAutomaticElevation = value
        End Set
    End Property
    Public Property Timer() As Boolean
        Get
            Return _timer
        End Get
        Set(ByVal value As Boolean)
            _timer = value
        End Set
    End Property
    '2009.09.09 追加
    Public Property RelayBoard() As Boolean
        Get
            Return _relayBoard
        End Get
        Set(ByVal value As Boolean)
            _relayBoard = value
        End Set
    End Property
    Public Property RemoteControllerCount() As Integer
        Get
            Return _remoteControllerCount
        End Get
        Set(ByVal value As Integer)
            _remoteControllerCount = value
        End Set
    End Property
    Public Property ControlWiringGroupKey() As Integer
        Get
            Return _controlWiringGroupKey
        End Get
        Set(ByVal value As Integer)
            _controlWiringGroupKey = value
        End Set
    End Property
    Public Property RemoteControllerError() As RemoteControllerErrorState
        Get
            Return _remoteControllerError
        End Get
        Set(ByVal value As RemoteControllerErrorState)
            _remoteControllerError = value
        End Set
    End Property
    Public Property GroupControlWiringError() As Boolean
        Get
            Return _groupControlWiringError
        End Get
        Set(ByVal value As Boolean)
            _groupControlWiringError = value
        End Set
    End Property
    ''' <summary>
    ''' Maps the shape pin to 200-unit grid cells, falling back to the shape-group shape when the
    ''' unit has none; with no shape the result is (0,0). CInt rounds half to even before the
    ''' integer division, so pin (450, 199) gives (2, 0), and X = -250 gives -1.
    ''' </summary>
    Public ReadOnly Property BlockIndex() As Point
        Get
            Dim xBlock As Integer = 0
            Dim yBlock As Integer = 0
            Dim sdoAdynIduCd As SdoShape = Nothing
            If Not _shape Is Nothing Then
                sdoAdynIduCd = _shape
            Else '_shape = Nothing
                sdoAdynIduCd = _ownerCollection.TubingSystem.GetShapeForShapeGroup(Me)
            End If
            If Not sdoAdynIduCd Is Nothing Then
                xBlock = CInt(sdoAdynIduCd.Pin.X) \ 200
                yBlock = CInt(sdoAdynIduCd.Pin.Y) \ 200
            End If
            Return New Point(xBlock, yBlock)
        End Get
    End Property
#Region "Requrreed Capasity"
    ''' <summary>
    ''' While a room is attached, each read overwrites the stored value with the room's load, so a
    ''' set value only survives while there is no room. Import copies through these getters and so
    ''' takes the source room's loads. RequiredSensible and RequiredHeating below follow the same
    ''' rule.
    ''' </summary>
    Public Property RequiredCooling() As Decimal
        Get
            If Me.Room IsNot Nothing Then
                _requiredCooling = Me.Room.LoadCooling
            End If
            Return _requiredCooling
        End Get
        Set(ByVal value As Decimal)
            _requiredCooling = value
        End Set
    End Property

    Public Property RequiredSensible() As Decimal
        Get
            If Me.Room IsNot Nothing Then
                _requiredSensible = Me.Room.LoadSensible
            End If
            Return _requiredSensible
        End Get
        Set(ByVal value As Decimal)
            _requiredSensible = value
        End Set
    End Property

    Public Property RequiredHeating() As Decimal
        Get
            If Me.Room IsNot Nothing Then
                _requiredHeating = Me.Room.LoadHeating
            End If
            Return _requiredHeating
        End Get
        Set(ByVal value As Decimal)
            _requiredHeating = value
        End Set
    End Property
    Public Property CapabilityCooling() As Decimal
        Get
            Return _capabilityCooling
        End Get
        Set(ByVal value As Decimal)
            _capabilityCooling = value
        End Set
    End Property
    Public Property CapabilitySensible() As Decimal
        Get
            Return _capabilitySensible
        End Get
        Set(ByVal value As Decimal)
            _capabilitySensible = value
        End Set
    End Property
#End Region
End Class
