' Holds one read-only record of fixed master data for a split-type outdoor/indoor combination,
' filled column by column from a DataRow and then exposed through read-only properties. The record
' is built in two steps: the constructor only registers the owner collection and key, and
' ReadFieldXML must run afterwards to load the fields. Many properties turn stored keys into
' objects from the shared FixedDatas collections (units, remote controllers, branches, header
' branches, system divisions), looking them up again on every call and returning Nothing when a
' key is absent. GetCanCombinedRMCs builds the remote controllers allowed for the indoor unit, and
' the default property IsRMCCombinedError checks the configured wired or wireless controllers
' against that list. IsUsable combines this record's hide flag with the outdoor unit's supported
' cycles.
Imports ST.Common.Logic

''' <summary>
''' 基本データ（マスタ）LCDetail(Splitシリーズ JapanV)項目クラス
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class FixedLCDetail_JP
    Inherits DataFixedKeyObjectItemBase(Of FixedLCDetails_JP, Integer, FixedLCDetail_JP)


    ''' <summary>
    ''' Shared fallback for every string column in ReadFieldXML and the value returned by the
    ''' properties that have no backing column, such as SEER or ClassOU.
    ''' </summary>
    Private Const _noProperty As String = ""

    '''-------------------------
    ''' <summary>DB項目定義　Start</summary>
    '''-------------------------

    '    RowIndex	DivisionKey	Order	HideFlag	SplitType	Phase	Refrigerant	UnitClass	SetNumber	
    '    SuffixWired	SuffixWireless	OutdoorKey	OuSeries	IndoorKey	WiredRC	WirelessSender	WirelessReceiver	PanelKey	Branch1	
    '    Branch2	CoolRated	SensibleRated	HeatRated	CoolMin	CoolMax	HeatMin	HeatMax	MainPipeGas	MainPipeLiquid	
    '    IndoorPipeGas	IndoorPipeLiquid	BranchPipeGas	BranchPipeLiquid	ChargelessLength	ChargelessBeta	AddChargePattern	
    '    CalcAlpha	CalcBeta	CalcGamma	SystemCheckTableKey	SoundPressureOuCool	SoundPressureOuHeat	SoundPowerOuCool	SoundPowerOuHeat	
    '    SoundPressureIuCool	SoundPressureIuHeat	SoundPowerIuCool	SoundPowerIuHeat	SensibleFactor	MaxBendCount	RunningCurrentCool	RunningCurrentHeat	
    '    ConsumptionCool	ConsumptionHeat	EER	COP 

    Protected _divisionKey As Integer = 0                                '	DivisionKey	
    Protected _order As Integer = 0                                      '	Order	
    Protected _hideFlag As Boolean                                       '	HideFlag	
    ''' <summary>
    ''' Loaded by casting the integer SplitType column, so any integer is accepted; TripleHeader
    ''' only resolves a header branch when this equals LCType.SplitTriple.
    ''' </summary>
    Protected _splitType As GlobalModule.LCType = GlobalModule.LCType.none '	SplitType	
    Protected _phase As Integer = 0                                      '	Phase	
    Protected _refrigerant As Integer = 0                                '	Refrigerant	
    Protected _unitClass As Integer = 0                                  '	UnitClass	
    Protected _setNumber As String = String.Empty                        '	SetNumber	
    Protected _suffixWired As String = String.Empty                      '	SuffixWired	
    Protected _suffixWireless As String = String.Empty                   '	SuffixWireless	
    ''' <summary>
    ''' Holds the OutdoorKey column plus 10000000 (see ReadFieldXML), so it is already in the key
    ''' space used for FixedDatas.OutdoorUnits by OutdoorUnit and IsUsable.
    ''' </summary>
    Protected _outdoorKey As Integer = 0                          '	OutdoorKey	
    Protected _ouSeries As Integer = 0                                   '	OuSeries	
    ''' <summary>
    ''' Holds the IndoorKey column plus 10000000, matching the keys IndoorUnit looks up in
    ''' FixedDatas.IndoorUnits.
    ''' </summary>
    Protected _indoorKey As Integer = 0                           '	IndoorKey	
    ''' <summary>
    ''' Remote controller keys are stored as read, with no offset, and resolved against
    ''' FixedDatas.RemoteControllers by GetRMCWired, GetRMCWlessSend and GetRMCWlessRecv.
    ''' </summary>
    Protected _wiredRC As Integer = 0                                    '	WiredRC	
    Protected _wirelessSender As Integer = 0                             '	WirelessSender	
    Protected _wirelessReceiver As Integer = 0                           '	WirelessReceiver	
    Protected _panelKey As Integer = 0                            '	PanelKey	
    ''' <summary>
    ''' Also exposed as FirstBranchKey; it is looked up in FixedDatas.Branches by FirstBranch and in
    ''' FixedDatas.HeaderBranches by TripleHeader.
    ''' </summary>
    Protected _branch1 As Integer = 0                                    '	Branch1	
    Protected _branch2 As Integer = 0                                    '	Branch2	
    Protected _coolRated As Decimal = 0                               '	CoolRated	
    Protected _sensibleRated As Decimal = 0                           '	SensibleRated	
    Protected _heatRated As Decimal = 0                               '	HeatRated	
    Protected _coolMin As Decimal = 0                                 '	CoolMin	
    Protected _coolMax As Decimal = 0                                 '	CoolMax	
    Protected _heatMin As Decimal = 0                                 '	HeatMin	
    Protected _heatMax As Decimal = 0                                 '	HeatMax	
    Protected _mainPipeGas As Decimal = 0                            '	MainPipeGas	
    Protected _mainPipeLiquid As Decimal = 0                         '	MainPipeLiquid	
    Protected _indoorPipeGas As Decimal = 0                          '	IndoorPipeGas	
    Protected _indoorPipeLiquid As Decimal = 0                       '	IndoorPipeLiquid	
    Protected _branchPipeGas As Decimal = 0                          '	BranchPipeGas	
    Protected _branchPipeLiquid As Decimal = 0                       '	BranchPipeLiquid	
    Protected _chargelessLength As Decimal = 0                    '	ChargelessLength	
    Protected _chargelessBeta As Decimal = 0                      '	ChargelessBeta	
    Protected _addChargePattern As Integer = 0                           '	AddChargePattern	
    Protected _calcAlpha As Decimal = 0                               '	CalcAlpha	
    Protected _calcBeta As Decimal = 0                                '	CalcBeta	
    Protected _calcGamma As Decimal = 0                               '	CalcGamma	
    Protected _systemCheckTableKey As Integer = 0              '	SystemCheckTableKey	
    ''' <summary>
    ''' Sound, current, consumption and efficiency values are kept as text exactly as read and are
    ''' never parsed here.
    ''' </summary>
    Protected _soundPressureOuCool As String = String.Empty              '	SoundPressureOuCool	
    Protected _soundPressureOuHeat As String = String.Empty              '	SoundPressureOuHeat	
    Protected _soundPowerOuCool As String = String.Empty                 '	SoundPowerOuCool	
    Protected _soundPowerOuHeat As String = String.Empty                 '	SoundPowerOuHeat	
    Protected _soundPressureIuCool As String = String.Empty              '	SoundPressureIuCool	
    Protected _soundPressureIuHeat As String = String.Empty              '	SoundPressureIuHeat	
    Protected _soundPowerIuCool As String = String.Empty                 '	SoundPowerIuCool	
    Protected _soundPowerIuHeat As String = String.Empty                 '	SoundPowerIuHeat	
    Protected _sensibleFactor As String = String.Empty                   '	SensibleFactor	
    Protected _maxBendCount As Integer = 0                               '	MaxBendCount	
    ''' <summary>
    ''' Backing field of RunningCurrentCool; the name is spelled without the first "u" and
    ''' ReadFieldXML writes to it under that name.
    ''' </summary>
    Protected _rnningCurrentCool As String = String.Empty                '	RunningCurrentCool	
    Protected _runningCurrentHeat As String = String.Empty               '	RunningCurrentHeat	
    Protected _consumptionCool As String = String.Empty                  '	ConsumptionCool	
    Protected _consumptionHeat As String = String.Empty                  '	ConsumptionHeat	
    Protected _eer As String = String.Empty                              '	EER	
    Protected _cop As String = String.Empty                              '	COP	

    '''-------------------------
    ''' <summary>DB項目定義　End</summary>
    '''-------------------------

    ''' <summary>キー</summary>
    Public Overrides ReadOnly Property Key() As Integer
        Get
            ' _key comes from the base class, set through the constructor's key argument.
            Return Me._key
        End Get
    End Property

    '''-------------------------
    ''' <summary>プロパティ定義　Start</summary>
    '''-------------------------

    Public ReadOnly Property DivisionKey() As Integer
        Get
            Return Me._divisionKey
        End Get
    End Property

    Public ReadOnly Property Order() As Integer
        Get
            Return Me._order
        End Get
    End Property

    ''' <summary>
    ''' This record's own hide flag; IsUsable returns False whenever it is set.
    ''' </summary>
    Public ReadOnly Property HideFlag() As Boolean
        Get
            Return Me._hideFlag
        End Get
    End Property

    Public ReadOnly Property SplitType() As GlobalModule.LCType
        Get
            Return Me._splitType
        End Get
    End Property

    Public ReadOnly Property Phase() As Integer
        Get
            Return Me._phase
        End Get
    End Property

    Public ReadOnly Property Refrigerant() As Integer
        Get
            Return Me._refrigerant
        End Get
    End Property

    Public ReadOnly Property UnitClass() As Integer
        Get
            Return Me._unitClass
        End Get
    End Property

    Public ReadOnly Property SetNumber() As String
        Get
            Return Me._setNumber
        End Get
    End Property

    Public ReadOnly Property SuffixWired() As String
        Get
            Return Me._suffixWired
        End Get
    End Property

    Public ReadOnly Property SuffixWireless() As String
        Get
            Return Me._suffixWireless
        End Get
    End Property

    ''' <summary>
    ''' Returns the offset key, e.g. a column value of 25 gives 10000025, not the raw column value.
    ''' </summary>
    Public ReadOnly Property OutdoorKey() As Integer
        Get
            Return Me._outdoorKey
        End Get
    End Property

    Public ReadOnly Property OuSeries() As Integer
        Get
            Return Me._ouSeries
        End Get
    End Property

    ''' <summary>
    ''' Returns the offset key, like OutdoorKey.
    ''' </summary>
    Public ReadOnly Property IndoorKey() As Integer
        Get
            Return Me._indoorKey
        End Get
    End Property

    ''' <summary>
    ''' Raw key of the wired controller; IsRMCCombinedError uses it through GetRMCWired on the wired
    ''' path.
    ''' </summary>
    Public ReadOnly Property WiredRC() As Integer
        Get
            Return Me._wiredRC
        End Get
    End Property

    Public ReadOnly Property WirelessSender() As Integer
        Get
            Return Me._wirelessSender
        End Get
    End Property

    Public ReadOnly Property WirelessReceiver() As Integer
        Get
            Return Me._wirelessReceiver
        End Get
    End Property


    Public ReadOnly Property PanelKey() As Integer
        Get
            Return Me._panelKey
        End Get
    End Property


    Public ReadOnly Property Branch1() As Integer
        Get
            Return Me._branch1
        End Get
    End Property

    Public ReadOnly Property Branch2() As Integer
        Get
            Return Me._branch2
        End Get
    End Property


    ''' <summary>
    ''' Numeric columns are read as Decimal with 0D passed as the fallback, so a record built but
    ''' never read reports 0 here.
    ''' </summary>
    Public ReadOnly Property CoolRated() As Decimal
        Get
            Return Me._coolRated
        End Get
    End Property

    Public ReadOnly Property SensibleRated() As Decimal
        Get
            Return Me._sensibleRated
        End Get
    End Property

    Public ReadOnly Property HeatRated() As Decimal
        Get
            Return Me._heatRated
        End Get
    End Property

    Public ReadOnly Property CoolMin() As Decimal
        Get
            Return Me._coolMin
        End Get
    End Property

    Public ReadOnly Property CoolMax() As Decimal
        Get
            Return Me._coolMax
        End Get
    End Property

    Public ReadOnly Property HeatMin() As Decimal
        Get
            Return Me._heatMin
        End Get
    End Property

    Public ReadOnly Property HeatMax() As Decimal
        Get
            Return Me._heatMax
        End Get
    End Property


    Public ReadOnly Property MainPipeGas() As Decimal
        Get
            Return Me._mainPipeGas
        End Get
    End Property

    Public ReadOnly Property MainPipeLiquid() As Decimal
        Get
            Return Me._mainPipeLiquid
        End Get
    End Property

    Public ReadOnly Property IndoorPipeGas() As Decimal
        Get
            Return Me._indoorPipeGas
        End Get
    End Property

    Public ReadOnly Property IndoorPipeLiquid() As Decimal
        Get
            Return Me._indoorPipeLiquid
        End Get
    End Property

    Public ReadOnly Property BranchPipeGas() As Decimal
        Get
            Return Me._branchPipeGas
        End Get
    End Property

    Public ReadOnly Property BranchPipeLiquid() As Decimal
        Get
            Return Me._branchPipeLiquid
        End Get
    End Property

    Public ReadOnly Property ChargelessLength() As Decimal
        Get
            Return Me._chargelessLength
        End Get
    End Property

    Public ReadOnly Property ChargelessBeta() As Decimal
        Get
            Return Me._chargelessBeta
        End Get
    End Property


    Public ReadOnly Property AddChargePattern() As Integer
        Get
            Return Me._addChargePattern
        End Get
    End Property

    Public ReadOnly Property CalcAlpha() As Decimal
        Get
            Return Me._calcAlpha
        End Get
    End Property

    Public ReadOnly Property CalcBeta() As Decimal
        Get
            Return Me._calcBeta
        End Get
    End Property

    Public ReadOnly Property CalcGamma() As Decimal
        Get
            Return Me._calcGamma
        End Get
    End Property

    Public ReadOnly Property SystemCheckTableKey() As Integer
        Get
            Return Me._systemCheckTableKey
        End Get
    End Property

    Public ReadOnly Property SoundPressureOuCool() As String
        Get
            Return Me._soundPressureOuCool
        End Get
    End Property

    Public ReadOnly Property SoundPressureOuHeat() As String
        Get
            Return Me._soundPressureOuHeat
        End Get
    End Property

    Public ReadOnly Property SoundPowerOuCool() As String
        Get
            Return Me._soundPowerOuCool
        End Get
    End Property

    Public ReadOnly Property SoundPowerOuHeat() As String
        Get
            Return Me._soundPowerOuHeat
        End Get
    End Property

    Public ReadOnly Property SoundPressureIuCool() As String
        Get
            Return Me._soundPressureIuCool
        End Get
    End Property

    Public ReadOnly Property SoundPressureIuHeat() As String
        Get
            Return Me._soundPressureIuHeat
        End Get
    End Property

    Public ReadOnly Property SoundPowerIuCool() As String
        Get
            Return Me._soundPowerIuCool
        End Get
    End Property

    Public ReadOnly Property SoundPowerIuHeat() As String
        Get
            Return Me._soundPowerIuHeat
        End Get
    End Property

    Public ReadOnly Property SensibleFactor() As String
        Get
            Return Me._sensibleFactor
        End Get
    End Property

    Public ReadOnly Property MaxBendCount() As Integer
        Get
            Return Me._maxBendCount
        End Get
    End Property

    Public ReadOnly Property RunningCurrentCool() As String
        Get
            Return Me._rnningCurrentCool
        End Get
    End Property

    Public ReadOnly Property RunningCurrentHeat() As String
        Get
            Return Me._runningCurrentHeat
        End Get
    End Property

    Public ReadOnly Property ConsumptionCool() As String
        Get
            Return Me._consumptionCool
        End Get
    End Property

    Public ReadOnly Property ConsumptionHeat() As String
        Get
            Return Me._consumptionHeat
        End Get
    End Property

    Public ReadOnly Property EER() As String
        Get
            Return Me._eer
        End Get
    End Property

    Public ReadOnly Property COP() As String
        Get
            Return Me._cop
        End Get
    End Property

    '-------------------------------------------------
    ' Readonlyプロパティ
    '-------------------------------------------------
    ''' <summary>室外機オブジェクト(Fixed)の取得</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property OutdoorUnit() As FixedOutdoorUnit
        Get
            ' Contains is checked before Item, so an unknown key gives Nothing; callers such as
            ' GetCanCombinedRMCs must handle Nothing.
            If (FixedDatas.OutdoorUnits.Contains(Me._outdoorKey) = True) Then

                Return FixedDatas.OutdoorUnits.Item(Me._outdoorKey)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>室内機オブジェクト(Fixed)の取得</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IndoorUnit() As FixedIndoorUnit
        Get
            ' Same lookup pattern as OutdoorUnit, against the indoor unit collection with the
            ' offset indoor key.
            If (FixedDatas.IndoorUnits.Contains(Me._indoorKey) = True) Then

                Return FixedDatas.IndoorUnits.Item(Me._indoorKey)
            Else
                Return Nothing
            End If
        End Get

    End Property
    ''' <summary>
    ''' 採用できるRCオブジェクト取得
    ''' </summary>
    ''' <param name="isWireless"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCanCombinedRMCs(ByVal isWireless As Boolean) As List(Of FixedRemoteController)

        ' Returns Nothing when the indoor unit or its Division cannot be resolved, or when no
        ' candidate keys are found; otherwise it returns a list, possibly empty, of visible
        ' controllers whose IsWireless equals isWireless. IsRMCCombinedError treats Nothing and an
        ' empty list the same way.
        If IndoorUnit Is Nothing Then Return Nothing
        If IndoorUnit.Division Is Nothing Then Return Nothing

        Dim canCombinedRMCs As New List(Of FixedRemoteController)

        '採用可能RCキー
        Dim canCombinedRMCKeys As IEnumerable(Of Integer) = Nothing

        ' The With block evaluates IndoorUnit once, so the two controller lookups below work on
        ' the same unit object.
        With IndoorUnit

            'RC一覧
            Dim sysDiv As FixedSystemDivision = Nothing

            ' When _divisionKey is not a known system division, sysDiv stays Nothing and is passed
            ' as Nothing to RemoteControllers.
            If FixedDatas.SystemDivisions.Contains(_divisionKey) = True Then
                sysDiv = FixedDatas.SystemDivisions(_divisionKey)
            End If

            ' The indoor unit's per-division controller list takes priority; the division's
            ' RemoteControllersNew list is used only when that list is empty.
            If .RemoteControllers(sysDiv).Any = True Then
                '新ユニット製番
                canCombinedRMCKeys = .RemoteControllers(sysDiv).Select(Function(row As KeyValuePair(Of Integer, FixedRemoteController)) row.Key)
            Else
                '旧ユニットシリーズ
                With IndoorUnit.Division
                    If .RemoteControllersNew.Any Then
                        canCombinedRMCKeys = .RemoteControllersNew.Select(Function(row As KeyValuePair(Of Integer, FixedRemoteController)) row.Key)
                    Else
                        ' No candidates from either source ends the search with Nothing rather
                        ' than an empty list.
                        Return Nothing
                    End If
                End With
            End If

        End With

        ' canCombinedRMCKeys is assigned at this point, because every branch above either sets it
        ' or returns.
        If canCombinedRMCKeys.Any Then
            For Each canCombinedKey As Integer In canCombinedRMCKeys
                ' Candidate keys with no master controller entry are skipped without error.
                If FixedDatas.RemoteControllers.Contains(canCombinedKey) Then
                    Dim rmc = FixedDatas.RemoteControllers(canCombinedKey)
                    ' Hidden controllers never count as combinable, even if listed for the unit.
                    If rmc.HideFlag Then Continue For
                    ' Only controllers of the requested kind (wireless or wired) are kept, so one
                    ' call never returns both kinds.
                    If rmc.IsWireless = isWireless Then
                        canCombinedRMCs.Add(rmc)
                    End If
                End If
            Next
        End If

        Return canCombinedRMCs
    End Function


    ''' <summary>
    ''' 採用可能なRCであるのか
    ''' </summary>
    ''' <param name="isWireless"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public ReadOnly Property IsRMCCombinedError(ByVal isWireless As Boolean) As Boolean
        Get
            ' True means the configured controller set cannot be used with this combination; as
            ' the default property it is read as item(isWireless).
            Dim canCombinedRMCs As List(Of FixedRemoteController) = GetCanCombinedRMCs(isWireless)
            ' With no combinable controllers of the requested kind, the result is an error
            ' whatever keys are configured.
            If canCombinedRMCs Is Nothing OrElse canCombinedRMCs.Any = False Then
                Return True
            End If

            ' Wireless path: the sender decides the result, and the receiver is required only when
            ' it is still present after the checks below.
            If isWireless Then
                ' A receiver that resolves to a non-wireless controller is dropped and treated as
                ' absent.
                Dim wirelessReceiver = GetRMCWlessRecv
                If wirelessReceiver IsNot Nothing Then
                    If Not wirelessReceiver.IsWireless Then wirelessReceiver = Nothing
                End If

                ' A sender that is not wireless or is hidden is treated as absent.
                Dim wirelessSender = GetRMCWlessSend
                If wirelessSender IsNot Nothing Then
                    If Not wirelessSender.IsWireless Then
                        wirelessSender = Nothing
                    ElseIf wirelessSender.HideFlag Then
                        wirelessSender = Nothing
                    End If
                End If

                '送信器のみ
                If wirelessSender IsNot Nothing AndAlso wirelessReceiver Is Nothing Then
                    Return If(canCombinedRMCs.Where(Function(rmc) rmc.Key = wirelessSender.Key).Any, False, True)
                End If

                ' A hidden receiver is dropped here, so below it can only make the result an
                ' error.
                If wirelessReceiver IsNot Nothing AndAlso wirelessReceiver.HideFlag Then
                    wirelessReceiver = Nothing
                End If

                ' isReceiverEnable stays False when no usable receiver is left.
                Dim isReceiverEnable As Boolean = False
                If wirelessReceiver IsNot Nothing Then
                    '受信器採用
                    isReceiverEnable = canCombinedRMCs.Where(Function(rmc) rmc.Key = wirelessReceiver.Key).Any
                End If

                ' isSenderEnable stays False when no usable sender is left.
                Dim isSenderEnable As Boolean = False
                If wirelessSender IsNot Nothing Then
                    '送信器採用
                    isSenderEnable = canCombinedRMCs.Where(Function(rmc) rmc.Key = wirelessSender.Key).Any
                End If


                ' A missing sender, or one not in the list, is always an error, even if the
                ' receiver is allowed.
                If isSenderEnable = False Then
                    Return True
                End If

                ' Example: sender key 5 and receiver key 7 both in the list gives False (no
                ' error); with only 5 in the list, control falls through and the result is True.
                If isReceiverEnable = True Then
                    Return False
                End If

                ' Reached when the sender is allowed but the receiver is missing, hidden or not in
                ' the list.
                Return True

            Else
                ' Wired path: no error only when the controller resolved from _wiredRC is one of
                ' the objects in the list built from FixedDatas.RemoteControllers.
                Return If(canCombinedRMCs.Contains(GetRMCWired), False, True)
            End If

        End Get
    End Property

    ''' <summary>リモコンオブジェクト(Fixed)の取得</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GetRMCWired() As FixedRemoteController
        Get
            ' Resolves the wired controller key; Nothing when the key is not in the master
            ' collection.
            If (FixedDatas.RemoteControllers.Contains(Me._wiredRC) = True) Then
                Return FixedDatas.RemoteControllers.Item(Me._wiredRC)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>リモコンオブジェクト(Fixed)の取得</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GetRMCWlessSend() As FixedRemoteController
        Get
            ' Resolves the wireless sender key; IsRMCCombinedError also checks the result's
            ' IsWireless and HideFlag.
            If (FixedDatas.RemoteControllers.Contains(Me._wirelessSender) = True) Then
                Return FixedDatas.RemoteControllers.Item(Me._wirelessSender)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>リモコンオブジェクト(Fixed)の取得</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GetRMCWlessRecv() As FixedRemoteController
        Get
            ' Resolves the wireless receiver key; IsRMCCombinedError checks IsWireless and
            ' HideFlag on the result.
            If (FixedDatas.RemoteControllers.Contains(Me._wirelessReceiver) = True) Then

                Return FixedDatas.RemoteControllers.Item(Me._wirelessReceiver)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same value as Branch1, used as the lookup key by FirstBranch and TripleHeader.
    ''' </summary>
    Public ReadOnly Property FirstBranchKey As Integer
        Get
            Return Me._branch1
        End Get
    End Property
    Public ReadOnly Property FirstBranch As FixedBranch
        Get
            ' Nothing when the first branch key is not in FixedDatas.Branches.
            If (FixedDatas.Branches.Contains(FirstBranchKey) = True) Then
                Return FixedDatas.Branches(FirstBranchKey)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' 3管の分岐器はヘッダー分岐でしょう
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TripleHeader As FixedHeaderBranch
        Get
            ' Other split types always get Nothing, even if the key exists among header branches.
            If Me._splitType = GlobalModule.LCType.SplitTriple Then

                ' For SplitTriple the first branch key is looked up in HeaderBranches instead of
                ' Branches, and an unknown key falls through to Nothing.
                If (FixedDatas.HeaderBranches.Contains(FirstBranchKey) = True) Then
                    Return FixedDatas.HeaderBranches(FirstBranchKey)
                End If

            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>機外静圧</summary>
    Public ReadOnly Property PdesignOU As String
        Get
            ' This property and the ones after it up to SetModelName have no column in this record
            ' and return _noProperty for every row.
            Return _noProperty
        End Get
    End Property

    ''' <summary>SEER/ApF</summary>
    Public ReadOnly Property SEER As String
        Get
            Return _noProperty
        End Get
    End Property

    ''' <summary>AEER</summary>
    Public ReadOnly Property AEER As String
        Get
            Return _noProperty
        End Get
    End Property

    ''' <summary>室外機等級</summary>
    Public ReadOnly Property ClassOU As String
        Get
            Return _noProperty
        End Get
    End Property

    ''' <summary>機外静圧</summary>
    Public ReadOnly Property PdesignIDU As String
        Get
            Return _noProperty
        End Get
    End Property

    ''' <summary>SCOP</summary>
    Public ReadOnly Property SCOP As String
        Get
            Return _noProperty
        End Get
    End Property

    ''' <summary>ACOP</summary>
    Public ReadOnly Property ACOP As String
        Get
            Return _noProperty
        End Get
    End Property

    ''' <summary>室内機等級</summary>
    Public ReadOnly Property ClassIDU As String
        Get
            Return _noProperty
        End Get
    End Property

    ''' <summary>セットモデル</summary>
    Public ReadOnly Property SetModelName As String
        Get
            ' Same as the properties above: no column in this record, so the shared fallback
            ' string is returned.
            Return _noProperty
        End Get
    End Property

    '''-------------------------
    ''' <summary>プロパティ定義　End</summary>
    '''-------------------------


    ''' <summary>キー指定コンストラクタ</summary>
    ''' <param name="ownerCollection">所有者コレクション</param>
    ''' <param name="key">キー</param>
    Public Sub New(ByVal ownerCollection As FixedLCDetails_JP, ByVal key As Integer)
        ' Only the owner collection and key are stored; all fields keep their initializer defaults
        ' until ReadFieldXML runs.
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>フィールド読込</summary>
    ''' <param name="dt">フィールド読込元テーブル</param>
    ''' <param name="dr">フィールド読込元レコード</param>
    Public Overridable Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        ' Each column goes through a FixedDatas reader helper, given the table, the row, the
        ' column name and a fallback value as its last argument.
        Me._divisionKey = FixedDatas.ReadFixedDataInteger(dt, dr, "DivisionKey", 0)
        Me._order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        Me._hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        ' The integer is cast to LCType with no range check, so the stored value is whatever
        ' integer the column holds.
        Me._splitType = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "SplitType", 0), GlobalModule.LCType)
        Me._phase = FixedDatas.ReadFixedDataInteger(dt, dr, "Phase", 0)
        Me._refrigerant = FixedDatas.ReadFixedDataInteger(dt, dr, "Refrigerant", 0)
        Me._unitClass = FixedDatas.ReadFixedDataInteger(dt, dr, "UnitClass", 0)
        ' String columns use _noProperty as their fallback.
        Me._setNumber = FixedDatas.ReadFixedDataString(dt, dr, "SetNumber", _noProperty)
        Me._suffixWired = FixedDatas.ReadFixedDataString(dt, dr, "SuffixWired", _noProperty)
        Me._suffixWireless = FixedDatas.ReadFixedDataString(dt, dr, "SuffixWireless", _noProperty)
        ' The 10000000 offset puts the key in the range used by FixedDatas.OutdoorUnits; e.g. 25
        ' becomes 10000025, and the fallback 0 becomes 10000000.
        Me._outdoorKey = FixedDatas.ReadFixedDataInteger(dt, dr, "OutdoorKey", 0) + 10000000
        Me._ouSeries = FixedDatas.ReadFixedDataInteger(dt, dr, "OuSeries", 0)
        ' Same offset as OutdoorKey, so IndoorUnit finds the matching entry in
        ' FixedDatas.IndoorUnits.
        Me._indoorKey = FixedDatas.ReadFixedDataInteger(dt, dr, "IndoorKey", 0) + 10000000
        ' Controller, panel and branch keys get no offset, unlike the unit keys above.
        Me._wiredRC = FixedDatas.ReadFixedDataInteger(dt, dr, "WiredRC", 0)
        Me._wirelessSender = FixedDatas.ReadFixedDataInteger(dt, dr, "WirelessSender", 0)
        Me._wirelessReceiver = FixedDatas.ReadFixedDataInteger(dt, dr, "WirelessReceiver", 0)
        Me._panelKey = FixedDatas.ReadFixedDataInteger(dt, dr, "PanelKey", 0)
        Me._branch1 = FixedDatas.ReadFixedDataInteger(dt, dr, "Branch1", 0)
        Me._branch2 = FixedDatas.ReadFixedDataInteger(dt, dr, "Branch2", 0)
        Me._coolRated = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolRated", 0D)
        Me._sensibleRated = FixedDatas.ReadFixedDataDecimal(dt, dr, "SensibleRated", 0D)
        Me._heatRated = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatRated", 0D)
        Me._coolMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolMin", 0D)
        Me._coolMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolMax", 0D)
        Me._heatMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatMin", 0D)
        Me._heatMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatMax", 0D)
        Me._mainPipeGas = FixedDatas.ReadFixedDataDecimal(dt, dr, "MainPipeGas", 0D)
        Me._mainPipeLiquid = FixedDatas.ReadFixedDataDecimal(dt, dr, "MainPipeLiquid", 0D)
        Me._indoorPipeGas = FixedDatas.ReadFixedDataDecimal(dt, dr, "IndoorPipeGas", 0D)
        Me._indoorPipeLiquid = FixedDatas.ReadFixedDataDecimal(dt, dr, "IndoorPipeLiquid", 0D)
        Me._branchPipeGas = FixedDatas.ReadFixedDataDecimal(dt, dr, "BranchPipeGas", 0D)
        Me._branchPipeLiquid = FixedDatas.ReadFixedDataDecimal(dt, dr, "BranchPipeLiquid", 0D)
        Me._chargelessLength = FixedDatas.ReadFixedDataDecimal(dt, dr, "ChargelessLength", 0D)
        Me._chargelessBeta = FixedDatas.ReadFixedDataDecimal(dt, dr, "ChargelessBeta", 0D)
        Me._addChargePattern = FixedDatas.ReadFixedDataInteger(dt, dr, "AddChargePattern", 0)
        Me._calcAlpha = FixedDatas.ReadFixedDataDecimal(dt, dr, "CalcAlpha", 0D)
        Me._calcBeta = FixedDatas.ReadFixedDataDecimal(dt, dr, "CalcBeta", 0D)
        Me._calcGamma = FixedDatas.ReadFixedDataDecimal(dt, dr, "CalcGamma", 0D)
        Me._systemCheckTableKey = FixedDatas.ReadFixedDataInteger(dt, dr, "SystemCheckTableKey", 0)
        Me._soundPressureOuCool = FixedDatas.ReadFixedDataString(dt, dr, "SoundPressureOuCool", _noProperty)
        Me._soundPressureOuHeat = FixedDatas.ReadFixedDataString(dt, dr, "SoundPressureOuHeat", _noProperty)
        Me._soundPowerOuCool = FixedDatas.ReadFixedDataString(dt, dr, "SoundPowerOuCool", _noProperty)
        Me._soundPowerOuHeat = FixedDatas.ReadFixedDataString(dt, dr, "SoundPowerOuHeat", _noProperty)
        Me._soundPressureIuCool = FixedDatas.ReadFixedDataString(dt, dr, "SoundPressureIuCool", _noProperty)
        Me._soundPressureIuHeat = FixedDatas.ReadFixedDataString(dt, dr, "SoundPressureIuHeat", _noProperty)
        Me._soundPowerIuCool = FixedDatas.ReadFixedDataString(dt, dr, "SoundPowerIuCool", _noProperty)
        Me._soundPowerIuHeat = FixedDatas.ReadFixedDataString(dt, dr, "SoundPowerIuHeat", _noProperty)
        Me._sensibleFactor = FixedDatas.ReadFixedDataString(dt, dr, "SensibleFactor", _noProperty)
        Me._maxBendCount = FixedDatas.ReadFixedDataInteger(dt, dr, "MaxBendCount", 0)
        ' Writes the misspelled backing field that RunningCurrentCool returns.
        Me._rnningCurrentCool = FixedDatas.ReadFixedDataString(dt, dr, "RunningCurrentCool", _noProperty)
        Me._runningCurrentHeat = FixedDatas.ReadFixedDataString(dt, dr, "RunningCurrentHeat", _noProperty)
        Me._consumptionCool = FixedDatas.ReadFixedDataString(dt, dr, "ConsumptionCool", _noProperty)
        Me._consumptionHeat = FixedDatas.ReadFixedDataString(dt, dr, "ConsumptionHeat", _noProperty)
        Me._eer = FixedDatas.ReadFixedDataString(dt, dr, "EER", _noProperty)
        Me._cop = FixedDatas.ReadFixedDataString(dt, dr, "COP", _noProperty)

    End Sub

    ''' <summary>
    ''' 非表示でなく、室外機がその周波数 (Cycle) で使えるときに使用可能
    ''' </summary>
    Public Function IsUsable(ByVal cycleKey As Integer) As Boolean
        ' AndAlso short-circuits, so the indexer runs only after Contains succeeds; e.g. a visible
        ' record whose outdoor unit lists cycles 1 and 2 gives True for cycleKey 2 and False for
        ' 3.
        Return Not HideFlag AndAlso FixedDatas.OutdoorUnits.Contains(OutdoorKey) AndAlso
            FixedDatas.OutdoorUnits(OutdoorKey).Cycle.Contains(cycleKey)
    End Function


End Class
