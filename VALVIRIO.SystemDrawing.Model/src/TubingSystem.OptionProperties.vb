' Option and state properties of a tubing system. Most of them wrap a private field, and many
' getters hide the stored value behind a rule: the build region, the system division's category
' key, staff status or a product flag. The setters still store whatever they are given (except
' JPMini_RenewalType), so a hidden value comes back when the rule later allows it. The read-only
' properties are worked out on each read. They scan the system's indoor units, outdoor units and
' risers, or its master outdoor unit, so their results follow the current unit lists with no
' cached state. The last two properties map the system's Text to tab behaviour and to the caption
' shown on the tab.
Imports TD_Mgd_4.TD_Api
Imports System.Linq
Imports System.Data
Imports System.Drawing
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports C1.Win.C1Command
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports MultiLanguageUtility
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports Belnedex.Win.Drawing
Imports Belnedex.BaseTypeEx
Imports System.Text.RegularExpressions.Regex
Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "プロパティ"
    ''' <summary>
    ''' The EER_B to EER_D and COP_A to COP_D values are stored as Decimal exactly as given. No
    ''' range check or rounding is applied here.
    ''' </summary>
    Public Property EER_B As Decimal
        Get
            Return _eerB
        End Get
        Set(ByVal value As Decimal)
            _eerB = value
        End Set
    End Property

    Public Property EER_C As Decimal
        Get
            Return _eerC
        End Get
        Set(ByVal value As Decimal)
            _eerC = value
        End Set
    End Property

    Public Property EER_D As Decimal
        Get
            Return _eerD
        End Get
        Set(ByVal value As Decimal)
            _eerD = value
        End Set
    End Property

    Public Property COP_A As Decimal
        Get
            Return _copA
        End Get
        Set(ByVal value As Decimal)
            _copA = value
        End Set
    End Property

    Public Property COP_B As Decimal
        Get
            Return _copB
        End Get
        Set(ByVal value As Decimal)
            _copB = value
        End Set
    End Property

    Public Property COP_C As Decimal
        Get
            Return _copC
        End Get
        Set(ByVal value As Decimal)
            _copC = value
        End Set
    End Property


    Public Property COP_D As Decimal
        Get
            Return _copD
        End Get
        Set(ByVal value As Decimal)
            _copD = value
        End Set
    End Property

    Public Property SEERMode As SEERModes
        Get
            Return _seerMode
        End Get
        Set(ByVal value As SEERModes)
            _seerMode = value
        End Set
    End Property

    ''' <summary>
    ''' Sums control boards over indoor units for which iu.Master(True) returns an object. With
    ''' fromCentral and IsLC both set, LcType limits which units take part.
    ''' </summary>
    Public ReadOnly Property ControlBoardCount(Optional ByVal fromCentral As Boolean = False) As Integer
        Get
            ' The running total starts at 0, so a system with no indoor units, or none that have a
            ' master, reports 0 boards.
            Dim ctrlBoardCount = 0

            'セントラルコントロール使用時　制御盤数が異なる場合があるのでセントラルコントロールに従う
            If fromCentral = True AndAlso IsLC = True Then
                For Each iu As IndoorUnit In _indoorUnits
                    Dim getFlg As Boolean = False
                    Select Case LcType
                        Case LCType.SplitSingle
                            ' VB reads this as (GroupControl = Follwer) = False. Under
                            ' SplitSingle, every unit that is not a follower counts. Under other
                            ' types, only headers count.
                            If iu.GroupControl = GroupControlStats.Follwer = False Then
                                getFlg = True
                            End If
                        Case Else
                            If iu.GroupControl = GroupControlStats.Header Then
                                getFlg = True
                            End If
                    End Select

                    ' Master(True) is called up to three times per unit here. A master whose
                    ' ControlBoardCount is 0 still counts as one board. For example, selected
                    ' masters with counts 0, 2 and 1 give 1 + 2 + 1 = 4.
                    If getFlg = True AndAlso iu.Master(True) IsNot Nothing Then
                        ctrlBoardCount += If(iu.Master(True).ControlBoardCount = 0, 1, iu.Master(True).ControlBoardCount)
                    End If
                Next
            Else
                ' Without central control every indoor unit for which iu.Master(True) returns an object
                ' is counted, whatever its group role.
                For Each iu As IndoorUnit In _indoorUnits
                    ' This is the same rule as the central branch, where a board count of 0 counts
                    ' as one. Here the group role is ignored, so followers add their boards too.
                    If iu.Master(True) IsNot Nothing Then
                        If iu.Master(True).ControlBoardCount = 0 Then
                            ctrlBoardCount += 1
                        Else
                            ctrlBoardCount += iu.Master(True).ControlBoardCount
                        End If
                    End If
                Next
            End If

            Return ctrlBoardCount
        End Get
    End Property

    ''' <summary>
    ''' True as soon as any shape's pin differs from the block centre that GetBlockCenter works out
    ''' from that pin. Outdoor units are checked first, then indoor units, then risers. Units with
    ''' no Shape are skipped, so a system with no shapes reports False.
    ''' </summary>
    Public ReadOnly Property IsTweaked() As Boolean
        Get
            Dim ret = False

            'マニーの座標にずれが無いか確認
            For Each ou As OutdoorUnit In _outdoorUnits
                If ou.Shape IsNot Nothing Then
                    If GetBlockCenter(ou.Shape.Pin).Identical(CType(ou.Shape, Belnedex.DrawingObjects.SdoShape).Pin) = False Then
                        Return True
                    End If
                End If
            Next

            ' ret is never set to True above, because a mismatch returns at once. So this guard,
            ' and the one before the risers, always lets the next scan run.
            If ret = False Then
                For Each iu As IndoorUnit In _indoorUnits
                    If iu.Shape IsNot Nothing Then
                        If GetBlockCenter(iu.Shape.Pin).Identical(CType(iu.Shape, Belnedex.DrawingObjects.SdoShape).Pin) = False Then
                            Return True
                        End If
                    End If
                Next
            End If

            If ret = False Then
                For Each riser As Riser In _risers
                    If riser.Shape IsNot Nothing Then
                        If GetBlockCenter(riser.Shape.Pin).Identical(CType(riser.Shape, Belnedex.DrawingObjects.SdoShape).Pin) = False Then
                            Return True
                        End If
                    End If
                Next
            End If

            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Reports where the outdoor unit sits relative to the indoor units, judged from each indoor
    ''' unit's Elevation plus its PMV elevation. With exclHWM set, hot water modules are left out.
    ''' </summary>
    Public ReadOnly Property OutdoorunitPosition(Optional ByVal exclHWM As Boolean = False) As OuPositions
        Get
            Dim ret = OuPositions.none

            Dim isUp As Boolean = False
            Dim isBottom As Boolean = False
            For Each iu As IndoorUnit In _indoorUnits

                '考え方訂正　運転PMV含めていずれかがあればOK
                If exclHWM = False OrElse iu.IsHotWaterModule = False Then

                    ' A positive PMVElevation only extends the upward reach, and a negative one
                    ' only extends the downward reach. For example, Elevation -2 with PMVElevation
                    ' 3 gives leng_up = 1 and leng_down = -2.
                    Dim leng_up As Decimal = iu.Elevation
                    If iu.PMVConnect AndAlso iu.PMVElevation > 0 Then leng_up += iu.PMVElevation
                    Dim leng_down As Decimal = iu.Elevation
                    If iu.PMVConnect AndAlso iu.PMVElevation < 0 Then leng_down += iu.PMVElevation

                    ' The checks are an If/ElseIf, so a unit with any upward reach never marks
                    ' isBottom, even if its downward value is negative. In the example above, the
                    ' unit only sets isUp.
                    If leng_up > 0 Then
                        isUp = True
                    ElseIf leng_down < 0 Then
                        isBottom = True
                    End If

                End If

            Next

            ' Indoor units reaching above give Lower, units only below give Upper, and both give
            ' Mixed. When nothing is above or below (every reach is 0, or there are no units), the
            ' result also falls back to Upper. none is never returned.
            Select Case True
                Case isUp AndAlso isBottom
                    ret = OuPositions.Mixed
                Case isUp AndAlso isBottom = False
                    ret = OuPositions.Lower
                Case isBottom AndAlso isUp = False
                    ret = OuPositions.Upper
                Case Else
                    ret = OuPositions.Upper
            End Select

            Return ret
        End Get


    End Property

    Public Property ThermoMesseageIndicated As Boolean
        Get
            Return _thermoMessegeIndicated
        End Get
        Set(ByVal value As Boolean)
            _thermoMessegeIndicated = value
        End Set
    End Property

    Public ReadOnly Property HasThermoStatIF() As Boolean
        Get
            Return False

        End Get
    End Property

    ''' <summary>
    ''' For an IMS system the getter always reports False, but the stored flag is kept for when
    ''' IsIMS is no longer true.
    ''' </summary>
    Public Property AntiCorrosion As Boolean
        Get
            If Me.IsIMS = True Then Return False

            Return _antiCorrosion
        End Get
        Set(ByVal value As Boolean)
            _antiCorrosion = value
        End Set
    End Property

    Public Property HeavyAntiCorrosion As Boolean
        Get
            Return _heavyAntiCorrosion
        End Get
        Set(ByVal value As Boolean)
            _heavyAntiCorrosion = value
        End Set
    End Property

    Public Property SelectHiAmbient As Boolean
        Get
            Return _isHighAmbient
        End Get
        Set(ByVal value As Boolean)
            _isHighAmbient = value
        End Set
    End Property

    ''' <summary>
    ''' The result is built from several conditions, checked in this order. The SelectHiAmbient flag
    ''' must be set and DxIfType must not be none. GetSystemOuMaster must return an outdoor unit
    ''' that allows high ambient. If that unit is missing, the result is False.
    ''' </summary>
    Public ReadOnly Property IsHighAmbient() As Boolean
        Get
            Dim ret = False

            If _isHighAmbient = False Then Return ret
            If Me.DxIfType = DxIFType.none Then Return False
            Dim ou As FixedOutdoorUnit = Me.GetSystemOuMaster
            If ou IsNot Nothing Then
                If ou.CanSelectHighAmbient = True Then
                    'ハイアンビエント選択可能の場合
                    '全てのIU機種変換区分が、ハイアンビエント
                    If Me._systemDivision IsNot Nothing AndAlso Me._systemDivision.SystemSubCategoryKey = SystemSubCategoryKeys.DxKit Then
                        'DXキットの場合
                        Return True
                    Else
                        ' Indoor units whose MasterDivision is Nothing never match, so one unit
                        ' without a division makes the result False.
                        Dim list = Me._indoorUnits.Where(Function(iu As IndoorUnit) iu.MasterDivision IsNot Nothing AndAlso
                                    (iu.MasterDivision.TypeEnum = SystemDivision.SystemDivisionType.DX_HiAmb OrElse
                                     iu.MasterDivision.TypeEnum = SystemDivision.SystemDivisionType.DX))
                        ' The Any check keeps an empty indoor list from passing, since 0 = 0 would
                        ' otherwise give True. For example, 4 units with 3 matching DX or DX_HiAmb
                        ' gives 3 ≠ 4, so the result is False.
                        If list.Any = True Then
                            If list.Count = Me._indoorUnits.Count Then
                                ret = True
                            End If
                        End If
                    End If
                End If
            End If

            Return ret
        End Get
    End Property

    ''' <summary>
    ''' The stored flag is visible only in a refrigerant-saving region and only for a system whose
    ''' division category is SHRM_e. Anywhere else the getter reports False, whatever was set.
    ''' </summary>
    Public Property RefrigerantSaveForSHRMe As Boolean
        Get
            Dim ret = False

            If GlobalModule.IsRefrigerantSavingRegion = False Then Return ret

            If Me._systemDivision IsNot Nothing AndAlso
                Me._systemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_e Then
                ret = Me._refrigerantSaveForSHRMe
            End If

            Return ret
        End Get
        Set(ByVal value As Boolean)
            Me._refrigerantSaveForSHRMe = value
        End Set
    End Property

    Public Property PipeSizeDownSMMSeSTD As Boolean
        Get
            Return Me._pipeSizeDownSMMSeSTD
        End Get
        Set(ByVal value As Boolean)
            Me._pipeSizeDownSMMSeSTD = value
        End Set
    End Property

    Public Property PipeSizedownSMMSu As Boolean
        Get
            Return _pipeSizedownSMMSu
        End Get
        Set(ByVal value As Boolean)
            _pipeSizedownSMMSu = value
        End Set
    End Property

    Public Property PipeSizeDownR32JP As Boolean
        Get
            Return _pipeSizeDownR32JP
        End Get
        Set(ByVal value As Boolean)
            _pipeSizeDownR32JP = value
        End Set
    End Property

    ''' <summary>
    ''' The stored value shows only for a VRF system in the SHRM_u category. Elsewhere the getter
    ''' returns False while keeping the field unchanged.
    ''' </summary>
    Public Property PipeSizeDown_SHRM_u As Boolean
        Get
            If Me.IsVRF = True AndAlso
                Me._systemDivision IsNot Nothing AndAlso
                Me._systemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_u Then
                Return _pipeSizeDown_SHRM_u
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            _pipeSizeDown_SHRM_u = value
        End Set
    End Property

    Public ReadOnly Property isSHRM_u() As Boolean
        Get
            If Me._systemDivision IsNot Nothing Then
                Return Me._systemDivision.IsSHRM_u
            Else
                Return False
            End If
        End Get

    End Property

    ''' <summary>
    ''' A large PAC system always reads False, but the setter still records the flag.
    ''' </summary>
    Public Property UseHeatMax As Boolean
        Get
            'ラージPACの場合は暖房Maxを無効
            If Me.isLargePAC = True Then Return False

            Return Me._useHeatMax
        End Get
        Set(value As Boolean)
            Me._useHeatMax = value
        End Set
    End Property

    Public Property OuWireLink As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            Me._ouWireLink = value
        End Set
    End Property

    Public ReadOnly Property OuWireLinkCheck As Boolean
        Get
            Return False
        End Get
    End Property


    Public Property DxCorrect_Cool As Boolean
        Get
            Return Me._dxCorrect_Cool
        End Get
        Set(value As Boolean)
            Me._dxCorrect_Cool = value
        End Set
    End Property

    Public Property DxCorrect_Heat As Boolean
        Get
            Return Me._dxCorrect_Heat
        End Get
        Set(value As Boolean)
            Me._dxCorrect_Heat = value
        End Set
    End Property

    ' Set-cooling modes and hot-water / back-board system types: not set by this program's data.
    Public Property IsSetCoolingMode As Boolean
    Public Property IsSetCoolingNotSetIndoor As Boolean
    Public Property IsHotWaterType As Boolean
    Public Property IsBackBoardType As Boolean
    ' Layer of the ceiling line shapes: not set by this program's data.
    Public Property CeilingLayer As GlobalModule.ReservedLayerKeys

    Public Property RenewalMode As Boolean
        Get
            Return _renewalMode
        End Get
        Set(ByVal value As Boolean)
            _renewalMode = value
        End Set
    End Property

    Public Property CancelIUCountErrorCheck As Boolean
        Get
            Return _cancelIUCountErrorCheck
        End Get
        Set(ByVal value As Boolean)
            _cancelIUCountErrorCheck = value
        End Set
    End Property

    Public Property ZoningTemperatureControl As ZoningTempControls
        Get
            Return Me._zoningTempControl
        End Get
        Set(value As ZoningTempControls)
            Me._zoningTempControl = value
        End Set
    End Property

    Public Property DefaultSet_LeakDetector As Boolean
        Get
            Return Me._defaultSet_LeakDetector
        End Get
        Set(ByVal value As Boolean)
            Me._defaultSet_LeakDetector = value
        End Set
    End Property

    Public Property DefaultSet_BattryKit As Boolean
        Get
            Return Me._defaultSet_BatteryKit
        End Get
        Set(ByVal value As Boolean)
            Me._defaultSet_BatteryKit = value
        End Set
    End Property

    Public Property LegislCompEN378 As Boolean
        Get
            Return _legislCompEN378
        End Get
        Set(ByVal value As Boolean)
            _legislCompEN378 = value
        End Set
    End Property

    Public Property LegislCompEN378_Tox As Boolean
        Get
            Return _legislCompEN378_Tox
        End Get
        Set(ByVal value As Boolean)
            _legislCompEN378_Tox = value
        End Set
    End Property

    Public Property R454BCalcType As R454B_CalcType
        Get
            Return Me._r454Calc
        End Get
        Set(value As R454B_CalcType)
            Me._r454Calc = value
        End Set
    End Property

    Public Property AhuTevaTemperature As Decimal
        Get
            Return _ahuTevaTemperature
        End Get
        Set(ByVal value As Decimal)
            _ahuTevaTemperature = value
        End Set
    End Property


    Public Property AhuRequireCooling As Decimal
        Get
            Return _ahuRequireCooling
        End Get
        Set(ByVal value As Decimal)
            _ahuRequireCooling = value
        End Set
    End Property

    Public Property AhuRequireHeating As Decimal
        Get
            Return _ahuRequireHeating
        End Get
        Set(ByVal value As Decimal)
            _ahuRequireHeating = value
        End Set
    End Property

    ''' <summary>
    ''' Only JP staff see the stored flag. For everyone else the getter is False, and
    ''' PressureLossCheckTargetCheck below therefore returns False.
    ''' </summary>
    Public Property CalcPressureLoss As Boolean
        Get
            If RootConstants.IsJPStaff = False Then Return False
            Return _calcPressureLoss
        End Get
        Set(ByVal value As Boolean)
            _calcPressureLoss = value
        End Set
    End Property

    ''' <summary>
    ''' True only when pressure loss calculation is on (see CalcPressureLoss) and the division
    ''' category is one of the four FlexAir or JPMini keys listed. Any other category, or a missing
    ''' division, gives False.
    ''' </summary>
    Public Function PressureLossCheckTargetCheck() As Boolean
        If Me.CalcPressureLoss = False Then Return False

        Dim ret = False

        Dim lvl = Me._systemDivision
        If lvl IsNot Nothing Then
            Select Case lvl.SystemCategoryKey
                Case GlobalModule.SystemTypeKeys.FlexAir,
                            GlobalModule.SystemTypeKeys.FlexAir_2Series_SideBlow,
                            GlobalModule.SystemTypeKeys.JPMini,
                            GlobalModule.SystemTypeKeys.JPMini_2Series_SideBlow
                    ' One indoor unit whose division sets ExcludePressureCalc makes the whole
                    ' system False. Units with no MasterDivision don't block, and an empty indoor
                    ' list yields True.
                    ret = Not Me._indoorUnits.Where(Function(iu As IndoorUnit) iu.MasterDivision IsNot Nothing AndAlso
                                                 iu.MasterDivision.ExcludePressureCalc = True).Any
            End Select

        End If

        Return ret
    End Function

    Public ReadOnly Property IsCarrierModel As Boolean
        Get
            Dim ret = False

            If Me._systemDivision IsNot Nothing Then
                Dim secondRegion As SecondRegionKeys = SecondRegionKeys.None
                ' A system with no Document or no Properties is judged with SecondRegionKeys.None.
                ' With no division at all, the result is False.
                If Me.Document IsNot Nothing AndAlso Me.Document.Properties IsNot Nothing Then
                    secondRegion = Me.Document.Properties.SecondRegion
                End If

                ret = Me._systemDivision.IsCarrierModel(secondRegion)
            End If

            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Outside the Middle East build region the load always reads 100, whatever is stored. The
    ''' setter stores in every region, so the stored value only takes effect in that build.
    ''' </summary>
    Public Property OperationalLoad As Integer
        Get
            If GlobalModule.GetBuildRegionKey = GlobalModule.FirstRegionKeys.MiddleEast Then
                Return _operationalLoad
            Else
                Return 100
            End If
        End Get
        Set(value As Integer)
            _operationalLoad = value
        End Set
    End Property

    ''' <summary>
    ''' Both sides depend on the build region. Outside the Japanese build the getter returns none,
    ''' and the setter drops the value instead of storing it.
    ''' </summary>
    Public Property JPMini_RenewalType As JPMini_RenewalType
        Get
            If GlobalModule.GetBuildRegionKey = GlobalModule.FirstRegionKeys.Japanese Then
                Return _jpmini_RenewalType
            Else
                Return JPMini_RenewalType.none
            End If
        End Get
        Set(value As JPMini_RenewalType)
            If GlobalModule.GetBuildRegionKey = GlobalModule.FirstRegionKeys.Japanese Then
                _jpmini_RenewalType = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the field directly, not the region-checked JPMini_RenewalType property. SMMS_7 and
    ''' SMMS_u systems need OtherRef, while FlexAir_2Series_SideBlow is always main-pipe-only.
    ''' </summary>
    Public ReadOnly Property Renewal_OnlyMainPipe As Boolean
        Get
            If Me._systemDivision IsNot Nothing Then
                Select Case Me._systemDivision.SystemCategoryKey
                    Case SystemTypeKeys.SMMS_7,
                         SystemTypeKeys.SMMS_u
                        If _jpmini_RenewalType = JPMini_RenewalType.OtherRef Then Return True
                    Case SystemTypeKeys.FlexAir_2Series_SideBlow
                        Return True
                End Select
            End If

            Return False
        End Get
    End Property

    Public Property CorrectIuCapa As Boolean
        Get
            Return _correctIuCapa
        End Get
        Set(ByVal value As Boolean)
            _correctIuCapa = value
        End Set
    End Property

    ''' <summary>
    ''' Only an SHRM_u system in the Europe build maps to BrandT_Europe. Every other combination,
    ''' including a missing division, gives none.
    ''' </summary>
    Public ReadOnly Property SHRMu_Condition As SHRMu_Conditions
        Get
            If Me._systemDivision IsNot Nothing AndAlso
                Me._systemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_u AndAlso
                GlobalModule.GetBuildRegionKey = FirstRegionKeys.Europe Then
                Return SHRMu_Conditions.BrandT_Europe
            End If

            Return SHRMu_Conditions.none
        End Get
    End Property

    ''' <summary>
    ''' Needs both the Europe build region and an SMMS_7 division. The region is checked first, so
    ''' other builds return False without looking at the division.
    ''' </summary>
    Public ReadOnly Property IsEur_SD_CNC As Boolean
        Get
            Dim ret = False

            'ＣＮＣ資料取得対象はヨーロッパ
            If GlobalModule.GetBuildRegionKey() <> GlobalModule.FirstRegionKeys.Europe Then
                Return ret
            End If

            'ヒートポンプのとき
            If Me._systemDivision IsNot Nothing AndAlso
                Me._systemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SMMS_7 Then
                ret = True
            End If


            Return ret
        End Get
    End Property

    ''' <summary>
    ''' The Text comparison uses the same four literal names as DisplayText, so the two lists must
    ''' be changed together.
    ''' </summary>
    Public ReadOnly Property IsFixedTab As Boolean
        Get
            Dim ret = False

            Select Case Me.Text
                Case "Central Controls",
                        "Ventilators",
                        "ERV",
                        "3D View"
                    ret = True
            End Select

            Return ret
        End Get
    End Property

    Public ReadOnly Property DisplayText As String
        Get
            Dim ret As String = Me.Text
            ' Three of the fixed names are swapped for SpgConstants captions, and "ERV" is shown
            ' as it is. Any other Text is returned unchanged.
            Select Case Me.Text
                Case "Central Controls"
                    ret = SpgConstants.TabCentralControl
                Case "Ventilators"
                    ret = SpgConstants.TabHeatExchange
                Case "ERV"
                    ret = "ERV"
                Case "3D View"
                    ret = SpgConstants.TabIsometric
            End Select

            Return ret
        End Get
    End Property
#End Region

End Class
