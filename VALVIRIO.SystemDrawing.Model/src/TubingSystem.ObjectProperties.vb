' Holds the state of one piping system and derives values from it: plain settable fields cover
' capacities, wiring choices, limit overrides and view settings, while read-only accessors expose
' the collections of placed items such as units, tubes, branches and wires. Some getters change
' state when they are read: IndoorUnits renumbers its items when IsIMS is set, Ventilators and
' ERVKits empty their collections unless the system's text is a fixed name, and SystemDivision
' overwrites its stored value from the outdoor units. The capacity totals and the capacity ratio
' use SetOutdoorUnit's capacity code when it is non-zero, and otherwise add up the masters of the
' outdoor units. The category checks read the _systemDivision field directly, so they see whatever
' the SystemDivision getter or setter stored last. Renaming through Text or SystemName relabels
' TabPage and raises SystemNameChanged.
Imports Belnedex.DrawingObjects
Imports Belnedex.Win.Drawing

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

    '2008.02.13

    '室外機

    '室内機
    ''換気機
    '2016.05.16 add

    '配管
    '2008.02.13

    Public ReadOnly Property TabPage() As C1.Win.C1Command.C1DockingTabPage
        Get
            ' The Text setter writes this page's caption without a null check, so _tabPage must be
            ' assigned before the system is named or renamed.
            Return _tabPage
        End Get
    End Property

    '2008.12.17 配管パターン

    Public Property CorrectedOUCapacityCool() As Decimal
        Get
            ' Stores a value that the caller computes; nothing in this class recalculates it, so
            ' it stays as set until it is assigned again.
            Return _CorrectedOUCapacityCool
        End Get
        Set(ByVal value As Decimal)
            _CorrectedOUCapacityCool = value
        End Set
    End Property

    Public Property CorrectedOUCapacityHeat() As Decimal
        Get
            Return _CorrectedOUCapacityHeat
        End Get
        Set(ByVal value As Decimal)
            _CorrectedOUCapacityHeat = value
        End Set
    End Property

    Public Property IURequiredSumCool() As Decimal
        Get
            Return _IURequiredSumCool
        End Get
        Set(ByVal value As Decimal)
            _IURequiredSumCool = value
        End Set
    End Property

    Public Property IURequiredSumHeat() As Decimal
        Get
            Return _IURequiredSumHeat
        End Get
        Set(ByVal value As Decimal)
            _IURequiredSumHeat = value
        End Set
    End Property

    Public Property StdDiversityValue() As Decimal
        Get
            Return _StdDiversityValue
        End Get
        Set(ByVal value As Decimal)
            _StdDiversityValue = value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the stored Dictionary object itself, not a copy. Adding or removing
    ''' entries through it changes this system's state directly, and the setter replaces the whole
    ''' reference.
    ''' </summary>
    Public Property TotalElevation() As Dictionary(Of String, Decimal)
        Get
            Return _TotalElevation
        End Get
        Set(ByVal value As Dictionary(Of String, Decimal))
            _TotalElevation = value
        End Set
    End Property

    Public Property RequestIDforLimitOverride() As String
        Get
            Return _RequestIDforLimitOverride
        End Get
        Set(ByVal value As String)
            _RequestIDforLimitOverride = value
        End Set
    End Property

    Public Property IsApprovalLimitOverride() As Boolean
        Get
            Return _IsApprovalLimitOverride
        End Get
        Set(ByVal value As Boolean)
            _IsApprovalLimitOverride = value
        End Set
    End Property

    ''' <summary>
    ''' Kept in a field separate from LimitOverrides further down. Setting one of the two never
    ''' touches the other.
    ''' </summary>
    Public Property ReceivedLimitOverrides() As LimitOverrides
        Get
            Return _ReceivedLimitOverrides
        End Get
        Set(ByVal value As LimitOverrides)
            _ReceivedLimitOverrides = value
        End Set
    End Property

    Public Property CadDrawingNo() As String
        Get
            Return _CadDrawingNo
        End Get
        Set(ByVal value As String)
            _CadDrawingNo = value
        End Set
    End Property

    Public Property UseMaxCapacityByCustom() As Boolean
        Get
            Return _UseMaxCapacityByCustom
        End Get
        Set(ByVal value As Boolean)
            _UseMaxCapacityByCustom = value
        End Set
    End Property

    Public Property AddressVisible() As Boolean
        Get
            Return _AddressVisible
        End Get
        Set(ByVal value As Boolean)
            _AddressVisible = value
        End Set
    End Property

    Public Property UseFsUnit() As GlobalModule.UseFsUnits
        Get
            Return _UseFsUnit
        End Get
        Set(ByVal value As GlobalModule.UseFsUnits)
            _UseFsUnit = value
        End Set
    End Property

    Public Property BalancePipeSize() As Decimal
        Get
            Return _BalancePipeSize
        End Get
        Set(ByVal value As Decimal)
            _BalancePipeSize = value
        End Set
    End Property

    Public Property WireTypeByMainWindow() As GlobalModule.ControlWireTypeKeys
        Get
            Return _WireTypeByMainWindow
        End Get
        Set(ByVal value As GlobalModule.ControlWireTypeKeys)
            _WireTypeByMainWindow = value
        End Set
    End Property

    Public Property PowerSupplyWireTypeByMainWindow() As GlobalModule.PowerWireTypeKeys
        Get
            Return _PowerSupplyWireTypeByMainWindow
        End Get
        Set(ByVal value As GlobalModule.PowerWireTypeKeys)
            _PowerSupplyWireTypeByMainWindow = value
        End Set
    End Property

    Public Property OutdoorUnits_ProtectionDevicesSize() As String
        Get
            Return _OutdoorUnits_ProtectionDevicesSize
        End Get
        Set(ByVal value As String)
            _OutdoorUnits_ProtectionDevicesSize = value
        End Set
    End Property

    Public Property OutdoorUnits_Wirecablesize_AWG() As String
        Get
            Return _OutdoorUnits_Wirecablesize_AWG
        End Get
        Set(ByVal value As String)
            _OutdoorUnits_Wirecablesize_AWG = value
        End Set
    End Property

    Public Property IndoorUnits_ProtectionDevicesSize() As String
        Get
            Return _IndoorUnits_ProtectionDevicesSize
        End Get
        Set(ByVal value As String)
            _IndoorUnits_ProtectionDevicesSize = value
        End Set
    End Property

    Public Property IndoorUnits_Wirecablesize_AWG() As String
        Get
            Return _IndoorUnits_Wirecablesize_AWG
        End Get
        Set(ByVal value As String)
            _IndoorUnits_Wirecablesize_AWG = value
        End Set
    End Property

    Public Property CoolingPowerInput() As String
        Get
            Return _CoolingPowerInput
        End Get
        Set(ByVal value As String)
            _CoolingPowerInput = value
        End Set
    End Property

    Public Property HeatingPowerInput() As String
        Get
            Return _HeatingPowerInput
        End Get
        Set(ByVal value As String)
            _HeatingPowerInput = value
        End Set
    End Property

    Public Property LC_UseWireless() As Boolean
        Get
            Return _LC_UseWireless
        End Get
        Set(ByVal value As Boolean)
            _LC_UseWireless = value
        End Set
    End Property

    Public Property LC_DifferCombi() As Boolean
        Get
            Return _LC_DifferCombi
        End Get
        Set(ByVal value As Boolean)
            _LC_DifferCombi = value
        End Set
    End Property

    ''' <summary>
    ''' These read-only accessors return the owned collection objects. Callers can add or remove
    ''' items but cannot swap in a new collection, so every reader shares the same instance.
    ''' </summary>
    Public ReadOnly Property Connection() As TubingSystemConnection
        Get
            Return _connection
        End Get
    End Property

    Public ReadOnly Property Drawing() As TubingSystemDrawing
        Get
            Return _drawing
        End Get
    End Property

    Public ReadOnly Property ErrorCheckClass() As TubingSystemErrorCheck
        Get
            Return _errorCheck
        End Get
    End Property

    Public ReadOnly Property ErrorLists() As ErrorListItems
        Get
            Return _errorLists
        End Get
    End Property

    Public ReadOnly Property OutdoorUnits() As OutdoorUnits
        Get
            Return _outdoorUnits
        End Get
    End Property

    Public ReadOnly Property IndoorUnits() As IndoorUnits
        Get
            ' When IsIMS is true, every read of this property renumbers the units first. For each
            ' i from 1 to Count that the collection Contains, item i gets index i − 1. With items
            ' 1, 2 and 3 the indices become 0, 1 and 2. Members of this class that go through
            ' _indoorUnits directly skip this renumbering.
            If IsIMS Then
                For i As Integer = 1 To _indoorUnits.Count
                    If _indoorUnits.Contains(i) Then
                        _indoorUnits(i).SetIndex(i - 1)
                    End If
                Next
            End If
            Return _indoorUnits
        End Get
    End Property

    Public ReadOnly Property Ventilators() As Ventilators
        Get
            ' Reading this property empties the collection on any system whose text is not exactly
            ' "Ventilators". Ventilator items therefore survive only on the system with that name,
            ' and a read on another system discards whatever was added there.
            If _text <> "Ventilators" Then
                _ventilators.Clear()
            End If
            Return _ventilators
        End Get
    End Property

    Public ReadOnly Property ERVKits() As ERVKits
        Get
            ' Works the same way as Ventilators, but the collection is kept only on the system
            ' whose text is "ERV".
            If _text <> "ERV" Then
                _ervKits.Clear()
            End If
            Return _ervKits
        End Get
    End Property

    Public ReadOnly Property Branches() As Branches
        Get
            Return _branches
        End Get
    End Property

    Public ReadOnly Property HeaderJoints() As HeaderJoints
        Get
            Return _headerJoints
        End Get
    End Property

    Public ReadOnly Property Tubes() As Tubes
        Get
            Return _tubes
        End Get
    End Property

    Public ReadOnly Property OuConnectTubes() As Tubes
        Get
            Return _ouConnectTubes
        End Get
    End Property

    Public ReadOnly Property VerticalTubes() As Tubes
        Get
            Return _verticalTubes
        End Get
    End Property

    Public ReadOnly Property OuConnectBranches() As Branches
        Get
            Return _ouConnectBranches
        End Get
    End Property

    Public ReadOnly Property FlowSelectors() As FlowSelectors
        Get
            Return _flowSelectors
        End Get
    End Property

    Public ReadOnly Property PMVKits() As PmvKits
        Get
            Return _pmvKits
        End Get
    End Property

    Public ReadOnly Property ShutoffValves() As ShutoffValves
        Get
            Return _shutoffValves
        End Get
    End Property

    Public ReadOnly Property BallValves() As BallValves
        Get
            Return _ballValves
        End Get
    End Property

    Public ReadOnly Property EndCaps() As EndCaps
        Get
            Return _endCaps
        End Get
    End Property

    Public ReadOnly Property PageBreaks() As PageBreaks
        Get
            Return _pageBreaks
        End Get
    End Property

    Public ReadOnly Property TripleBranches() As TripleBranches
        Get
            Return _tripleBranches
        End Get
    End Property

    Public ReadOnly Property Reducers() As Reducers
        Get
            Return _reducers
        End Get
    End Property

    Public ReadOnly Property ControlWires() As ControlWires
        Get
            Return _controlWires
        End Get
    End Property

    Public ReadOnly Property LinkSystems() As LinkSystems
        Get
            Return _linkSystems
        End Get
    End Property

    Public ReadOnly Property Risers() As Risers
        Get
            Return _risers
        End Get
    End Property

    Public ReadOnly Property Comments() As Comments
        Get
            Return _comments
        End Get
    End Property

    Public ReadOnly Property LeakDetectorIFs() As LeakDetectorIFs
        Get
            Return _leakDetectorIFs
        End Get
    End Property

    Public Property SdoPage() As Belnedex.DrawingObjects.SdoPage
        Get
            Return _sdoPage
        End Get
        Set(ByVal value As Belnedex.DrawingObjects.SdoPage)
            _sdoPage = value
        End Set
    End Property

    Public Property BorderRect() As SdoRectRegion
        Get
            Return _borderRect
        End Get
        Set(ByVal value As SdoRectRegion)
            _borderRect = value
        End Set
    End Property

    Public ReadOnly Property SystemDivisionKey() As Integer
        Get
            ' Gives 0 when there is no division. The getter called here can first replace the
            ' stored division from the outdoor units.
            Dim ret As Integer = 0
            If SystemDivision IsNot Nothing Then
                ret = SystemDivision.Key
            End If
            Return ret
        End Get
    End Property

    Public Property SystemDivision() As FixedSystemDivision
        Get
            ' The stored division is refreshed only when at least one outdoor unit exists and the
            ' first one has a Master. The Division of SetOutdoorUnit wins over the first unit's
            ' master division. In every other case the value from the setter or from an earlier
            ' refresh is returned unchanged, so a value given to the setter is overwritten on the
            ' next read whenever the first outdoor unit has a master.
            If _outdoorUnits.Count > 0 AndAlso _outdoorUnits.First().Master IsNot Nothing Then
                If SetOutdoorUnit IsNot Nothing Then
                    _systemDivision = SetOutdoorUnit.Division
                Else
                    _systemDivision = _outdoorUnits.First().Master.Division
                End If
            End If
            Return _systemDivision
        End Get
        Set(ByVal value As FixedSystemDivision)
            _systemDivision = value
        End Set
    End Property

    Public Property SetOutdoorUnit() As FixedOutdoorUnit
        Get
            Return _setOutdoorUnit
        End Get
        Set(ByVal value As FixedOutdoorUnit)
            _setOutdoorUnit = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the _systemDivision field and not the property, so no refresh happens here. It returns
    ''' True only for the listed system categories, and False when no division is stored.
    ''' </summary>
    Public Function FirstBranchSelectWithOUPaca() As Boolean
        If _systemDivision IsNot Nothing Then
            Select Case _systemDivision.SystemCategoryKey
                Case GlobalModule.SystemTypeKeys.SMMS_e,
                     GlobalModule.SystemTypeKeys.SHRM_e,
                     GlobalModule.SystemTypeKeys.SHRM_Advance_3pipe,
                     GlobalModule.SystemTypeKeys.SHRM_Advance_2pipe,
                     GlobalModule.SystemTypeKeys.SMMS_7,
                     GlobalModule.SystemTypeKeys.SMMS_u_SystemCategory,
                     GlobalModule.SystemTypeKeys.SMMS_u_Classic_SystemCategory,
                     GlobalModule.SystemTypeKeys.SHRM_u,
                     GlobalModule.SystemTypeKeys.SMMS_i_Flex,
                     GlobalModule.SystemTypeKeys.SMMS_i,
                     GlobalModule.SystemTypeKeys.SMMS_i_Renewal
                    Return True
            End Select
        End If
        Return False
    End Function

    Public Property PipingPattern() As GlobalModule.PipingPattern
        Get
            Return _pipingPattern
        End Get
        Set(ByVal value As GlobalModule.PipingPattern)
            _pipingPattern = value
        End Set
    End Property

    Public Property NameComment() As Comment
        Get
            Return _nameComment
        End Get
        Set(ByVal value As Comment)
            _nameComment = value
        End Set
    End Property

    '名前の変更時にイベントを起動
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            ' The old name is captured before the base text changes, so that it can be passed on
            ' with the event.
            Dim oldName As String = MyBase.Text
            MyBase.Text = Value
            ' The four fixed names are shown in full on the tab, and every other name is shortened
            ' by TextTools.SetEllipsis with a limit of 30. The Ventilators and ERVKits getters
            ' depend on these same fixed strings.
            Select Case _text
                Case "Central Controls", "Ventilators", "ERV", "3D View"
                    TabPage.Text = _text
                Case Else
                    TabPage.Text = TextTools.SetEllipsis(_text, 30, False)
            End Select
            ' The event fires only when the new text differs from the old one under String.Equals,
            ' which is an ordinal, case-sensitive comparison. Setting the same name again still
            ' refreshes the tab caption but raises nothing.
            If Not Text.Equals(oldName) Then
                RaiseEvent SystemNameChanged(_text, oldName)
            End If
        End Set
    End Property
    '名前の変更にともなって、名前の変更時にイベントを起動
    Public Overloads Property SystemName() As String
        Get
            Return _text
        End Get
        Set(ByVal Value As String)
            ' Goes through Text, so renaming by SystemName also updates the tab caption and raises
            ' SystemNameChanged.
            Text = Value
        End Set
    End Property
    ''' <summary>系統のグループ名</summary>
    Public Property SystemGroupName As String ' not set by this program's data
    '2007.04.02(ChangeCount:580)
    'ファイルのロード時に順番の復元を行うための項目
    Public Overloads Property Order() As Integer
        Get
            ' The value is only stored here; restoring the order of systems is left to the code
            ' that reads it.
            Return _order
        End Get
        Set(ByVal value As Integer)
            _order = value
        End Set
    End Property

    Public Overloads Property CanvasBlockCount() As Integer
        Get
            Return _canvasBlockCount
        End Get
        Set(ByVal value As Integer)
            _canvasBlockCount = value
        End Set
    End Property

    Public Overloads Property CanvasBlockCount_X() As Integer
        Get
            Return _canvasBlockCount_X
        End Get
        Set(ByVal value As Integer)
            _canvasBlockCount_X = value
        End Set
    End Property

    Public Overloads Property CanvasBlockCount_Y() As Integer
        Get
            Return _canvasBlockCount_Y
        End Get
        Set(ByVal value As Integer)
            _canvasBlockCount_Y = value
        End Set
    End Property

    '配管管径計算時にエラーが発生したときにON
    Public Property TubingError() As Boolean
        Get
            ' The flag is only stored here; it stays as set until a caller changes it.
            Return _tubingError
        End Get
        Set(ByVal Value As Boolean)
            _tubingError = Value
        End Set
    End Property

    '2008.07.15(ChangeCount:720)暫定能力比の再計算
    'GetEqRatioより、関数名の無さと内容に対するプロパティの適切から
    'Indexerに変更するものとする。
    Public Overloads ReadOnly Property CapacityRatio(Optional ByVal reiDan As GlobalModule.CoolHeatKeys = CoolHeatKeys.冷房) As Double
        Get
            ' When isLargePAC is true, the ratio is fixed at 1 without looking at any units.
            If isLargePAC = True Then '202102 LPAC対応
                Return 1  'PACが一台ならば、能力比算出は無し
            End If
            Dim coolTotalCapa As Double
            Dim indoorUnitTotalCapa As Double
            coolTotalCapa = 0
            indoorUnitTotalCapa = 0

            ' Without a Document both sums stay 0, and the property returns 0.
            If Document IsNot Nothing Then '<- add 2007.11.15
                '親を持っている場合、このシステムの室外機の能力の総和が能力比の分母になる。
                If Me.SystemDivision IsNot Nothing AndAlso _setOutdoorUnit IsNot Nothing Then
                    coolTotalCapa = coolTotalCapa + Convert.ToDouble(_setOutdoorUnit.CapacityCode)
                End If
                ' A set unit whose capacity code is 0 counts the same as having no set unit, so
                ' the sum over all outdoor units with a Master is used instead.
                If coolTotalCapa = 0 Then
                    '室外機全ての能力を足していく
                    For Each item As OutdoorUnit In _outdoorUnits
                        If item.Master IsNot Nothing Then
                            coolTotalCapa = coolTotalCapa + Convert.ToDouble(item.Master.CapacityCode)
                        End If
                    Next
                End If

                '室内機全ての能力を足していく
                For Each item As IndoorUnit In _indoorUnits.GetIndoorUnits()
                    If item.Master IsNot Nothing Then
                        indoorUnitTotalCapa = CDbl(item.Master.CapacityCode) + indoorUnitTotalCapa
                    End If
                Next
            End If
            ' Result = indoor total ÷ outdoor total, rounded to 4 decimals. Example: outdoor 280
            ' and indoor units 112 + 140 + 71 = 323 give 1.15357…, returned as 1.1536. An outdoor
            ' total of 0 returns 0, so there is no division by zero.
            If coolTotalCapa > 0 Then
                Return Math.Round(indoorUnitTotalCapa / coolTotalCapa, 4)
            Else
                Return 0
            End If
        End Get
    End Property

    '2007.04.05(ChangeCount:720)読み取り専用の室外機の総計能力
    Public ReadOnly Property OutdoorUnitTotalCapacityCode() As Decimal
        Get
            ' Uses the same rule as the denominator of CapacityRatio, but in Decimal and without
            ' checking Document or SystemDivision. Example: with no set unit and two outdoor
            ' masters of 224 and 280, the result is 504.
            Dim ou_total_capacity_code As Decimal
            ou_total_capacity_code = 0

            If Me._setOutdoorUnit IsNot Nothing Then
                ou_total_capacity_code = ou_total_capacity_code + _setOutdoorUnit.CapacityCode
            End If
            If ou_total_capacity_code = 0 Then
                For Each item As OutdoorUnit In Me._outdoorUnits
                    If item.Master IsNot Nothing Then
                        ou_total_capacity_code = ou_total_capacity_code + item.Master.CapacityCode
                    End If
                Next
            End If
            Return ou_total_capacity_code
        End Get
    End Property

    'カード「配管」のルートチューブ：変数
    Public Property MainTube() As Tube
        Get
            Return _mainTube
        End Get
        Set(ByVal value As Tube)
            _mainTube = value
        End Set
    End Property

    '2010.2.8
    Public ReadOnly Property IsCancelActualCapacity() As Boolean
        Get
            ' Without a division the result is False. The division's own ActualCapacityCancel
            ' decides first; otherwise one indoor unit whose MasterDivision has
            ' ActualCapacityCancelFlg set is enough. The loop reads the IndoorUnits property, so
            ' the IsIMS renumbering also runs here.
            Dim ret As Boolean
            ret = False
            If Me.SystemDivision IsNot Nothing Then
                If Me.SystemDivision.ActualCapacityCancel = True Then
                    ret = True
                Else
                    For Each iu_kari As IndoorUnit In Me.IndoorUnits.GetIndoorUnits()
                        If iu_kari.MasterDivision IsNot Nothing AndAlso iu_kari.MasterDivision.ActualCapacityCancelFlg = True Then
                            ret = True
                            Exit For
                        End If
                    Next
                End If
            End If
            Return ret
        End Get
    End Property

    '2008.07.17(ChangeCount:727)総合馬力
    Public ReadOnly Property TotalHorsePower() As Double
        Get
            ' Adds the same capacity codes as the denominator of CapacityRatio. It returns 0 when
            ' there is no Document or when no unit has a usable code.
            Dim horse_total As Double
            horse_total = 0
            If Document IsNot Nothing Then
                If Me.SystemDivision IsNot Nothing AndAlso _setOutdoorUnit IsNot Nothing Then
                    horse_total = horse_total + Convert.ToDouble(_setOutdoorUnit.CapacityCode)
                End If
                If horse_total = 0 Then
                    For Each ou_kari As OutdoorUnit In _outdoorUnits
                        If ou_kari.Master IsNot Nothing Then
                            horse_total = horse_total + Convert.ToDouble(ou_kari.Master.CapacityCode)
                        End If
                    Next
                End If
            End If
            Return horse_total
        End Get
    End Property

    '2008.02.13
    Public Property LinkSystemNumber() As Integer
        Get
            Return _linkSystemNumber
        End Get
        Set(ByVal Value As Integer)
            _linkSystemNumber = Value
        End Set
    End Property
    '2016/08/03 冷媒配管自動選定

    Public Property OutDoorUnitBetweenElevation() As Double
        Get
            Return _outDoorUnitBetweenElevation
        End Get
        Set(ByVal Value As Double)
            _outDoorUnitBetweenElevation = Value
        End Set
    End Property

    Public Property OperationMode() As OperationModeKeys '2008.09.19
        Get
            Return _operationMode
        End Get
        Set(ByVal Value As OperationModeKeys)
            _operationMode = Value
        End Set
    End Property

    '2010.1.26
    Public Property TubeSizeManualSelect() As Boolean
        Get
            Return _tubeSizeManualSelect
        End Get
        Set(ByVal Value As Boolean)
            _tubeSizeManualSelect = Value
        End Set
    End Property

    '2011.2.24
    Public Property TubingSizeErrorCount() As Integer
        Get
            Return _tubingSizeErrorCount
        End Get
        Set(ByVal Value As Integer)
            _tubingSizeErrorCount = Value
        End Set
    End Property

    Public Property InputMode() As GlobalModule.InputModeTypes
        Get
            Return _inputMode
        End Get
        Set(ByVal value As GlobalModule.InputModeTypes)
            _inputMode = value
        End Set
    End Property

    Public Property LastInputMode() As GlobalModule.InputModeTypes  '2000.8.17 (抜熱対応)
        Get
            Return _lastInputMode
        End Get
        Set(ByVal value As GlobalModule.InputModeTypes)
            _lastInputMode = value
        End Set
    End Property

    '2014.06.17 
    Public Property InputSubMode() As GlobalModule.InputSubModeTypes
        Get
            Return _inputSubMode
        End Get
        Set(ByVal value As GlobalModule.InputSubModeTypes)
            _inputSubMode = value
        End Set
    End Property

    'キャンバスコントロールのイベント内の再帰的イベント呼び出し防止用
    '本当はキャンバスコントロールのイベント内でキャンバスコントロールに変更を加えてはいけない。
    'OnAfterEdit 内でTubingSystemの情報を変更している場所があるのでこれを使って対策。
    'UnDo,ReDo ではOnAfterEditをコールしない方法でいくので大丈夫らしい。
    Public Property AfterEditEventCancel() As Boolean
        Get
            Return _afterEditEventCancel
        End Get
        Set(ByVal Value As Boolean)
            _afterEditEventCancel = Value
        End Set
    End Property

    Public Property IsBendoCountValid() As Boolean
        Get
            Return _isBendCountValid
        End Get
        Set(ByVal Value As Boolean)
            _isBendCountValid = Value
        End Set
    End Property

    Public Property TubeEquivalentLengthCalcType As TubeEquivalentLengthCalcTypes
        '2016.10.14
        Get
            Return _tubeEquivalentLengthCalcType
        End Get
        Set(ByVal value As TubeEquivalentLengthCalcTypes)
            _tubeEquivalentLengthCalcType = value
        End Set
    End Property

    Public Property EquivalentLengthRatio As Decimal
        Get
            Return _equivalentLengthRatio
        End Get
        Set(ByVal value As Decimal)
            _equivalentLengthRatio = value
        End Set
    End Property

    Public Property OutdoorUnitZoom() As Integer
        Get
            ' The value is clamped to the range 0–10. For example, −3 is stored as 0, 15 as 10 and
            ' 7 as 7.
            Return _outdoorUnitZoom
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then
                _outdoorUnitZoom = 0
            ElseIf Value >= 10 Then
                _outdoorUnitZoom = 10
            Else
                _outdoorUnitZoom = Value
            End If
        End Set
    End Property

    Public Property IndoorUnitZoom() As Integer
        Get
            ' Uses the same 0–10 clamp as OutdoorUnitZoom.
            Return _indoorUnitZoom
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then
                _indoorUnitZoom = 0
            ElseIf Value >= 10 Then
                _indoorUnitZoom = 10
            Else
                _indoorUnitZoom = Value
            End If
        End Set
    End Property

    Public ReadOnly Property TubeLengthInputed() As Boolean
        Get
            ' True as soon as one tube in Tubes has a length above 0. An empty collection gives
            ' False. OuConnectTubes and VerticalTubes are not checked.
            Dim lengthInputed As Boolean = False
            For Each t As Tube In Me._tubes
                If t.Length > 0 Then
                    lengthInputed = True
                    Exit For
                End If
            Next
            Return lengthInputed
        End Get
    End Property

    '2019/05/15：技術確認依頼対応機能の追加
    Public Property LimitOverrides() As LimitOverrides
        Get
            Return _limitOverrides
        End Get
        Set(ByVal value As LimitOverrides)
            _limitOverrides = value
        End Set
    End Property


    'システムバージョン判定プロパティ
    Public ReadOnly Property IsJPmini_1fan() As Boolean
        Get
            ' Reads the field, so a division that the SystemDivision getter has not yet refreshed
            ' is used as it stands. Without a division the result is False.
            If _systemDivision IsNot Nothing Then
                Return _systemDivision.IsJPmini_1fan
            End If
            Return False
        End Get
    End Property

    '2021/09/07 ＳＭＭＳｕＵＰ対応 Start 
    ''' <summary>
    ''' 専用プログラムによる (u+)UTypeSystemのAFA新ロジック適用判定 <br/>
    ''' SystemDivision.IsUtypeSystemによる標準判定は(u+)UTypeSystem全てをTrueにするため <br/>
    ''' AFA新ロジック適用判定は本プロパティで判定する <br/>
    ''' </summary>
    Public ReadOnly Property ApplyUTypeAFA_NewLogic() As Boolean
        Get
            ' Returns False whatever the state of the system, so code that branches on this
            ' property always takes its False path.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' 専用プログラムによる (u+ Standard)UTypeSystem判定 <br/>
    ''' SystemDivision.IsUtypeSystem、SystemDivision.SystemSubCategoryKey による標準判定に加えて、<br/>
    ''' 上位系統に適用される(u+)全ての細別バージョンを判定するためにプロパティーを設定<br/>
    ''' </summary>
    Public ReadOnly Property IsSMMS_u_Standard() As Boolean
        Get
            ' Both conditions must hold: the category must be in the list and the sub-category
            ' must be Standard. For example, SHRM_u with any other sub-category gives False, and
            ' so does a system with no division.
            Dim ret As Boolean = False
            If _systemDivision IsNot Nothing Then
                Select Case _systemDivision.SystemCategoryKey
                    '2022/05/29 PACi改造案件対応
                    Case GlobalModule.SystemTypeKeys.SMMS_u_SystemCategory,
                         GlobalModule.SystemTypeKeys.SMMS_u_HiCOP_SystemCategory,
                         GlobalModule.SystemTypeKeys.SMMS_u2series,
                         GlobalModule.SystemTypeKeys.SMMS_u2series_HiCOP,
                         GlobalModule.SystemTypeKeys.SMMS_u2series_Renewal,
                         GlobalModule.SystemTypeKeys.SMMS_u2series_Renewal_HiCOP,
                         GlobalModule.SystemTypeKeys.XCT_HeatPump,
                         GlobalModule.SystemTypeKeys.SHRM_u,
                         GlobalModule.SystemTypeKeys.SMMS_u_SystemCategory_Manager, '2021.12.05 Manager対応
                         GlobalModule.SystemTypeKeys.SMMS_u_HiCOP_SystemCategory_Manager, '2021.12.20 Manager対応
                         GlobalModule.SystemTypeKeys.SMMS_u2series_Renewal_Manager, '2021.12.21 Manager対応
                         GlobalModule.SystemTypeKeys.SMMS_u_Classic_SystemCategory
                        If _systemDivision.SystemSubCategoryKey = GlobalModule.SystemSubCategoryKeys.Standard Then
                            ret = True
                        End If
                End Select
            End If
            Return ret
        End Get
    End Property
    Public ReadOnly Property IsSMMS_Infinity_Standard() As Boolean
        Get
            ' The check requires category SMMS_i or SMMS_i_Renewal together with the Standard
            ' sub-category.
            Dim ret As Boolean = False
            If _systemDivision IsNot Nothing Then
                Select Case _systemDivision.SystemCategoryKey
                    Case GlobalModule.SystemTypeKeys.SMMS_i,
                         GlobalModule.SystemTypeKeys.SMMS_i_Renewal
                        '②Infinity(i) STD　⇒　Switch(i) STD
                        If _systemDivision.SystemSubCategoryKey = GlobalModule.SystemSubCategoryKeys.Standard Then
                            ret = True
                        End If
                End Select
            End If
            Return ret
        End Get
    End Property
    Public ReadOnly Property IsSHRM_Advance_Standard() As Boolean
        Get
            ' Only the two SHRM_Advance categories qualify, and only with the Standard
            ' sub-category.
            Dim ret As Boolean = False
            If _systemDivision IsNot Nothing Then
                Select Case _systemDivision.SystemCategoryKey
                    Case GlobalModule.SystemTypeKeys.SHRM_Advance_3pipe, GlobalModule.SystemTypeKeys.SHRM_Advance_2pipe
                        If _systemDivision.SystemSubCategoryKey = GlobalModule.SystemSubCategoryKeys.Standard Then
                            ret = True
                        End If
                End Select
            End If
            Return ret
        End Get
    End Property
    '2021/09/07 ＳＭＭＳｕＵＰ対応 End

    Public ReadOnly Property IsMiNiSMMSe_2Fan() As Boolean
        Get
            '2022/03/25 PACi2Fan対応
            Return False
        End Get
    End Property

    '2023/07/24 Spanish定置箱RE1対応 'change 2024/10/31 
    'Open 'change 2024/11/26 
    ''' <summary>
    ''' SMSu(Renewal+専用)
    ''' </summary>
    Public ReadOnly Property IsSMSu_Renewal() As Boolean
        Get
            ' The division's isSMSu_Renewal value is passed through CBool. A missing division
            ' gives False.
            If _systemDivision IsNot Nothing Then
                Return CBool(_systemDivision.isSMSu_Renewal)
            End If
            Return False
        End Get
    End Property

    '2023/08/10 DX計算書印刷対応
    ''' <summary>
    ''' (u)系統判定プロパティー　2Seriesから（ｕ)2Series系の判定に利用。
    ''' </summary>
    Public ReadOnly Property IsSM_u_Flex() As Boolean
        Get
            ' Matches only the three Manager categories. None of them appears in the list of
            ' IsSM_u_2seres, so the two properties never both return True for the same category.
            If _systemDivision IsNot Nothing Then
                Select Case _systemDivision.SystemCategoryKey
                    Case SystemTypeKeys.SMMS_u_SystemCategory_Manager, SystemTypeKeys.SMMS_u_HiCOP_SystemCategory_Manager, SystemTypeKeys.SMMS_u2series_Renewal_Manager
                        Return True
                End Select
            End If
            Return False
        End Get
    End Property

    '2023/09/15 DX計算書印刷対応 2Seriesを含む判定局面を確認する際に　IsSM_u_Flexを利用しないこと！
    ''' <summary>
    ''' SMSu 2Seriesを含む（ｕ)2Series系の判定に利用
    ''' </summary>
    Public ReadOnly Property IsSM_u_2seres() As Boolean
        Get
            Dim ret As Boolean = False
            ' Apart from the category, the build region must be Japanese. Under any other region
            ' the result is False whatever the category is.
            If GetBuildRegionKey() = GlobalModule.FirstRegionKeys.Japanese Then
                If _systemDivision IsNot Nothing Then
                    Select Case _systemDivision.SystemCategoryKey
                        Case SystemTypeKeys.SMMS_u2series, SystemTypeKeys.SMMS_u2series_HiCOP, SystemTypeKeys.SMMS_u2series_Renewal, SystemTypeKeys.SMMS_u2series_Renewal_HiCOP
                            ret = True
                    End Select
                End If
            End If
            Return ret
        End Get
    End Property

    '2023/09/15 DX計算書印刷対応
    Public ReadOnly Property isR32VRF_JP() As Boolean
        Get
            ' Matches only SMMS_u_HiCOP. This is a different key from SMMS_u_HiCOP_SystemCategory,
            ' which IsSMMS_u_Standard checks.
            If _systemDivision IsNot Nothing Then
                Select Case _systemDivision.SystemCategoryKey
                    Case SystemTypeKeys.SMMS_u_HiCOP
                        Return True
                End Select
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' i系統のFA用途判定
    ''' </summary>
    Public ReadOnly Property IsSMMS_u_FA_SameProcOtherSystem As Boolean
        Get
            ' True only for the SMMS_i_Flex category.
            Dim ret As Boolean = False
            If _systemDivision IsNot Nothing Then
                Select Case _systemDivision.SystemCategoryKey
                    Case SystemTypeKeys.SMMS_i_Flex
                        ret = True
                End Select
            End If
            Return ret
        End Get
    End Property

    '2021/09/07 ＳＭＭＳｕＵＰ対応 Start 
    Public ReadOnly Property IsMixedUtypeAFA As Boolean
        '(u)系として同一システムに含めることになるAFA用途の混在の判定を行う
        Get
            Dim ret As Boolean = False
            ' Ignores the system division and looks only at the indoor units. One unit whose
            ' MasterDivision has TypeEnum 1 makes the result True. Units without a MasterDivision,
            ' and an empty collection, leave it False.
            If _indoorUnits.Where(
                Function(indoor As IndoorUnit)
                    If indoor.MasterDivision IsNot Nothing AndAlso indoor.MasterDivision.TypeEnum = 1 Then
                        Return True
                    Else
                        Return False
                    End If
                End Function).Any() Then
                '条件に合う要素が1つでもある場合の処理
                Return True
            End If
            Return ret
        End Get
    End Property

    Public ReadOnly Property IsMixedUtypeAFA_SMMSuSTD As Boolean
        Get
            '2022/01/27 (u+)Standardの新ロジックに対して移設元ロジックにAFA用途の判定を入れる
            Dim ret As Boolean = False
            ' True only when IsSMMS_u_Standard and IsMixedUtypeAFA both hold, so a Standard system
            ' with no TypeEnum 1 indoor unit gives False.
            If IsSMMS_u_Standard Then 'IsApplyUUFlowSelect() は外気処理を含める為、除外
                If IsMixedUtypeAFA Then
                    Return True
                End If
            End If
            Return ret
        End Get
    End Property
    '2021/09/07 ＳＭＭＳｕＵＰ  End

    'PACi→室内機全部がAFAかどうか
    Public Function isUtypeAllFresh() As Boolean
        Dim ret As Boolean = False
        If _systemDivision IsNot Nothing Then
            ' Only systems that are U-type or match isR32VRF_JP are examined; for any other system
            ' the result stays False.
            If _systemDivision.IsUtypeSystem OrElse isR32VRF_JP Then
                Dim utype As IEnumerable(Of IndoorUnit) = _indoorUnits.Where(
                Function(ind As IndoorUnit)
                    ' A unit counts if it is all-fresh-air while the system's sub-category is
                    ' Standard, or if its MasterDivision has TypeEnum 1. This line reads the
                    ' SystemDivision property, so it can refresh the stored division during the
                    ' check.
                    If ind.IsAllFreshAir AndAlso SystemDivision.SystemSubCategoryKey = SystemSubCategoryKeys.Standard Then
                        Return True
                    ElseIf ind.MasterDivision IsNot Nothing AndAlso ind.MasterDivision.TypeEnum = 1 Then
                        Return True
                    Else
                        Return False
                    End If
                End Function)
                ' The filtered sequence is lazy, so Any and Count each run the predicate again.
                ' Any makes an empty system return False. Count must equal the number of indoor
                ' units: with 4 units of which 3 match, the result is False.
                If utype.Any() AndAlso utype.Count = _indoorUnits.Count Then   'システムに室内機が全てAndある
                    ret = True
                End If
            End If
        End If
        Return ret
    End Function

    Public Function isAPtypeAllFresh() As Boolean
        Dim ret As Boolean = False
        If _systemDivision IsNot Nothing Then
            ' Narrower than isUtypeAllFresh: only IsUtypeSystem opens the check, and only TypeEnum
            ' 1 counts. All-fresh-air units of a Standard system are not accepted here.
            If _systemDivision.IsUtypeSystem Then
                Dim utype As IEnumerable(Of IndoorUnit) = _indoorUnits.Where(
                Function(iu As IndoorUnit)
                    If iu.MasterDivision IsNot Nothing AndAlso iu.MasterDivision.TypeEnum = 1 Then
                        Return True
                    Else
                        Return False
                    End If
                End Function)
                If utype.Any() AndAlso utype.Count = _indoorUnits.Count Then   'システムに室内機が全てAndある
                    ret = True
                End If
            End If
        End If
        Return ret
    End Function

    Public Function isUtypeAllFresh_SHRM_Advance() As Boolean
        Dim ret As Boolean = False
        If _systemDivision IsNot Nothing Then
            ' Same all-units test as the functions above, but for the two SHRM_Advance categories,
            ' and the units must have TypeEnum 11.
            If _systemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SHRM_Advance_3pipe OrElse
                _systemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SHRM_Advance_2pipe Then
                Dim utype As IEnumerable(Of IndoorUnit) = _indoorUnits.Where(
                Function(iu As IndoorUnit)
                    If iu.MasterDivision IsNot Nothing AndAlso iu.MasterDivision.TypeEnum = 11 Then
                        Return True
                    Else
                        Return False
                    End If
                End Function)
                If utype.Any() AndAlso utype.Count = _indoorUnits.Count Then   'システムに室内機が全てAndある
                    ret = True
                End If
            End If
        End If
        Return ret
    End Function

End Class
