' Decides whether an indoor unit falls short of the cooling, sensible or heating capacity its room
' needs, and derives unit-type flags from its master data, division type, accessories and tubing
' system. Each shortfall check first divides the configured room-load margin out of the stored
' requirement when a room is linked. Without load sharing it then compares that figure with the
' unit's corrected capacity. With load sharing, the spare corrected capacity of the units in the
' owning collection can be credited to this unit in proportion to its share of the system's total
' indoor capacity. The type flags gate other members here, such as the DX control name and
' elevation setters and TCC adapter visibility.
Option Strict Off
Option Explicit On
Imports MultiLanguageResources
Imports System.Collections.Generic
Imports ShapeDrawingModel

Partial Public Class IndoorUnit
    Inherits SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)

#Region "通気設定"

#End Region
#Region "ダクト計算関連"
#End Region



#Region "精算表処理 室内機追加情報"

    ''' <summary>
    ''' Backing fields for the settlement-sheet data exposed by UnitName through ExclideAutoSize;
    ''' the two string fields start as empty strings rather than Nothing.
    ''' </summary>
    Private _UnitName As String = ""
    Private _FanSpeed As GlobalModule.FanSpeeds
    ''' <summary>
    ''' The load-sharing checks read FanSpeedDetail.Cool.Low or Heat.Low on every unit in the owning
    ''' collection whose required capacity is zero, so this must be set on those units before such a
    ''' check reaches that branch.
    ''' </summary>
    Private _FanSpeedDetail As FanSpeedcoefficient
    ''' <summary>
    ''' Read by ViewTCCAdapter on LC systems to decide whether a header or follower unit shows a TCC
    ''' adapter.
    ''' </summary>
    Private _GroupControl As GlobalModule.GroupControlStats
    Private _GroupName As String = ""
    Private _ExclideAutoSize As Boolean

#End Region

#Region "PMV室内"
#End Region


#Region "天上カセット分類"

    Private _CeilingPanel As FixedIndoorUnit_Option
#End Region

#Region "室内機圧力損失 Issue 1366"
    Private _PressureLoss As Decimal

#End Region

    ''' <summary>
    ''' CapabilityHeating is the uncorrected limit in HeatingError; under load sharing, a
    ''' requirement above it is an error with no credit from other units.
    ''' </summary>
    Public Property CapabilityHeating() As Decimal
        Get
            Return _capabilityHeating
        End Get
        Set(ByVal value As Decimal)
            _capabilityHeating = value
        End Set
    End Property


    ''' <summary>
    ''' Corrected cooling is the baseline in CoolingError, and it is also read on every unit in the
    ''' owning collection to work out spare capacity that can be shared.
    ''' </summary>
    Public Property CorrectedCooling() As Decimal
        Get
            Return _correctedCooling
        End Get
        Set(ByVal value As Decimal)
            _correctedCooling = value
        End Set
    End Property

    ''' <summary>
    ''' Corrected sensible is the threshold in SensibleError when the requirement is within the
    ''' unit's nominal sensible capability.
    ''' </summary>
    Public Property CorrectedSensible() As Decimal
        Get
            Return _correctedSensible
        End Get
        Set(ByVal value As Decimal)
            _correctedSensible = value
        End Set
    End Property

    ''' <summary>
    ''' Corrected heating plays the same two roles for HeatingError that CorrectedCooling plays for
    ''' CoolingError.
    ''' </summary>
    Public Property CorrectedHeating() As Decimal
        Get
            Return _correctedHeating
        End Get
        Set(ByVal value As Decimal)
            _correctedHeating = value
        End Set
    End Property

#Region "通気設定"

    ''' <summary>
    ''' The setter always stores the value, but the getter hides it as 0 unless DuctCalc is on, so a
    ''' margin set earlier shows again once DuctCalc becomes true.
    ''' </summary>
    Public Property SensibleMargin() As Integer
        Get
            If Me.DuctCalc Then
                Return _sensibleMargin
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Integer)
            _sensibleMargin = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns 0 whatever was stored; the setter only writes _coolMargin.
    ''' </summary>
    Public Property CoolingCapasityMargin() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
            _coolMargin = value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' The three duct sensible values are stored exactly as given; none of these accessors derives,
    ''' rounds or checks them.
    ''' </summary>
    Public Property DuctSensible() As Decimal
        Get
            Return _ductSensible
        End Get
        Set(ByVal Value As Decimal)
            _ductSensible = Value
        End Set
    End Property

    Public Property DuctSensibleRate() As Decimal
        Get
            Return _ductSensibleRate
        End Get
        Set(ByVal Value As Decimal)
            _ductSensibleRate = Value
        End Set
    End Property

    Public Property DuctSensibleTD() As Decimal
        Get
            Return _ductSensibleTD
        End Get
        Set(ByVal Value As Decimal)
            _ductSensibleTD = Value
        End Set
    End Property
    ''' <summary>
    '''  室内機-能力不足：ダクト顕熱仕様  差圧表スクリーンは部屋負荷（％）　50%～100％　（0.1％単位）に制
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property DcutSensibleRequiredCoolingMin() As Double
        Get
            ' Lower bound of the accepted required cooling for units whose master has a duct
            ' sensible formula: half the master cool capacity, rounded to two places, e.g. 5.6
            ' gives 2.8; other units get 0.
            If _master IsNot Nothing Then
                If _master.DuctSensibleFormula <> "" Then
                    Return RoundDigit(_master.CoolCapacity * 0.5)
                End If
            End If
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Upper bound of the same range, which is the full master cool capacity rounded to two places,
    ''' or 0 when there is no master or no duct sensible formula.
    ''' </summary>
    Public ReadOnly Property DcutSensibleRequiredCoolingMax() As Double
        Get
            If _master IsNot Nothing Then
                If _master.DuctSensibleFormula <> "" Then
                    Return RoundDigit(_master.CoolCapacity)
                End If
            End If
            Return 0
        End Get
    End Property
    ' 対象室と室内機が関連づいていない時は、ルームの指定が無い為エラーが発生しない。
    Private Function RoundDigit(ByVal value As Decimal) As Double
        ' Rounds to two decimals with midpoints away from zero, so 2.345 becomes 2.35 rather than
        ' the banker's 2.34, then returns a Double that callers often assign back into a Decimal.
        Return Global.System.Convert.ToDouble(Math.Round(value, 2, MidpointRounding.AwayFromZero))
    End Function
    ''' <summary>
    ''' クールエラー表示（現状のクールエラー設定を利用）
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property CoolingError() As Boolean
        Get
            Dim flg As Boolean = False
            ' The stored requirement is scaled back by (1 + RoomLoadMargin/100) only when a room
            ' is linked; e.g. 11.0 with a 10 % margin gives rate 1.1 and a compared value of
            ' 10.00.
            Dim RequiredCooling As Decimal = _requiredCooling
            If Me.Room IsNot Nothing Then
                Dim rate As Decimal = 1
                ' TubingSystem is dereferenced here without a null check, so a unit with a linked
                ' room must also belong to a tubing system.
                rate += Me.TubingSystem.Document.AppConfig.RoomLoadMargin / 100
                RequiredCooling /= rate
                RequiredCooling = RoundDigit(RequiredCooling)
            End If
            ' Under load sharing, a requirement above the nominal capability is an error outright;
            ' a requirement between corrected and nominal capability may still be covered by spare
            ' capacity from the other units.
            If Me.TubingSystem IsNot Nothing AndAlso Me.TubingSystem.LoadSharing Then

                If RequiredCooling > RoundDigit(_capabilityCooling) Then
                    flg = True
                Else
                    If RequiredCooling > RoundDigit(_correctedCooling) Then

                        ' b2 is this unit's master cool capacity as a fraction of the system's
                        ' total indoor cooling capacity; a zero total leaves it 0, so no spare
                        ' capacity is credited.
                        Dim cap As Decimal = Me.TubingSystem.GetTotalInDoorUnitCapacity(TubingSystem.GetCapacityKinds.冷房kW)
                        Dim b2 As Decimal = 0
                        If cap <> 0 Then
                            b2 = _master.CoolCapacity / cap
                        End If
                        Dim B2dot As Decimal = 0
                        ' The loop covers every unit in the owning collection, this one included,
                        ' and adds only positive surpluses of corrected over required cooling; a
                        ' zero requirement is replaced by the unit's low-fan cooling figure.
                        For Each iu As IndoorUnit In Me._ownerCollection
                            Dim cooling As Decimal = iu.RequiredCooling
                            If cooling = 0 Then
                                '必要能力がゼロの場合、"標準風量"をセットする。
                                cooling = iu.FanSpeedDetail.Cool.Low
                            End If
                            If iu.CorrectedCooling - cooling > 0 Then
                                B2dot += iu.CorrectedCooling - cooling
                            End If
                        Next
                        ' Worked example: corrected 5.0, requirement 5.5, share 5.6/28 = 0.2 and
                        ' pooled surplus 2.0 give R = 0.4; 5.5 > 5.40, so the error is still
                        ' raised.
                        Dim R As Decimal = B2dot * b2
                        If RequiredCooling > RoundDigit(_correctedCooling + R) Then
                            flg = True
                        End If


                    End If
                End If
            Else
                ' Without load sharing, the check is a direct comparison with the rounded
                ' corrected cooling.
                flg = RequiredCooling > RoundDigit(_correctedCooling)

            End If
            Return flg
        End Get
    End Property

    ''' <summary>
    ''' Applies only to masters with a duct sensible formula when both required air volume and
    ''' required static pressure are non-zero.
    ''' </summary>
    Public ReadOnly Property DcutSensibleRequiredCoolingError() As Boolean
        Get
            Dim flg As Boolean = False
            If _master IsNot Nothing Then
                If _master.DuctSensibleFormula <> "" Then
                    If Me.RequireAirVolume <> 0 AndAlso Me.RequireStaticPressure <> 0 Then
                        ' Unlike CoolingError, the raw _requiredCooling is used here with no
                        ' room-load margin removed; it must lie in [Min, Max], e.g. 2.5 against a
                        ' 5.6 unit is below 2.80 and flags an error.
                        Dim reqCooling As Decimal = Me._requiredCooling
                        Dim min As Decimal = Me.DcutSensibleRequiredCoolingMin
                        Dim max As Decimal = Me.DcutSensibleRequiredCoolingMax
                        flg = reqCooling < min OrElse reqCooling > max
                    End If

                End If
            End If

            Return flg
        End Get
    End Property

    ''' <summary>
    ''' センシブルエラー表示（現状のセンシブルエラー設定を利用）
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property SensibleError() As Boolean
        Get
            ' For the three division types listed, an unlinked unit reports no sensible error
            ' before any calculation; every other type goes on to the comparison even without a
            ' room.
            If Me._masterDivision IsNot Nothing Then
                Select Case Me._masterDivision.TypeEnum
                    Case FixedIndoorUnitDivision.Types.全熱交換器, _
                         FixedIndoorUnitDivision.CassetTypes.天井カセットパッケージ形, _
                         FixedIndoorUnitDivision.CassetTypes.天吊形
                        If Me._room Is Nothing Then
                            Return False
                        End If
                End Select
            End If

            Dim flg As Boolean = False

            ' The margin is removed exactly as in CoolingError before any comparison.
            Dim requiredSensible As Decimal = _requiredSensible
            If Me.Room IsNot Nothing Then
                Dim rate As Decimal = 1
                rate += Me.TubingSystem.Document.AppConfig.RoomLoadMargin / 100
                requiredSensible /= rate
                requiredSensible = RoundDigit(requiredSensible)

            End If


            If Me.TubingSystem IsNot Nothing AndAlso Me.TubingSystem.LoadSharing Then
                If requiredSensible > RoundDigit(_capabilitySensible) Then
                    flg = True
                Else
                    If requiredSensible > RoundDigit(_correctedSensible) Then
                        ' 負荷分担中の能力　<　必要冷房能力
                        'これが目安なので、必ずしも必要冷房能力を満たせるとは限らない。
                        Dim T As Decimal = _temperature.DB.Cooling
                        Dim t2 As Decimal = _temperature.WB.Cooling

                        ' alpha is a quadratic in the wet-bulb temperature; for example, t2 = 19
                        ' gives -0.21058 + 1.00858 + 0.202, which is about 1.000.
                        Dim alpha As Decimal = -0.0005833333 * t2 * t2 + 0.0530833333 * t2 + _
                        0.202
                        Dim H0M As Decimal = ConvertValue.ShcFactor(Me.TubingSystem.Document.Properties.FirstRegion, t2, T)
                        ' K1 converts a cooling figure into a sensible one, using the master
                        ' sensible-to-cooling ratio adjusted by the ShcFactor for the region and
                        ' temperatures and divided by alpha.
                        Dim K1 As Decimal = _master.SenesibleCapacity * H0M / (_master.CoolCapacity * alpha)

                        Dim b2 As Decimal = _correctedCooling * K1

                        ' This share of the system's cooling capacity is named b2Dot here, where
                        ' CoolingError names the same quantity b2.
                        Dim cap As Decimal = Me.TubingSystem.GetTotalInDoorUnitCapacity(TubingSystem.GetCapacityKinds.冷房kW)
                        Dim b2Dot As Decimal = 0
                        If cap <> 0 Then
                            b2Dot = _master.CoolCapacity / cap
                        End If
                        Dim sumR As Decimal = 0
                        ' Unlike CoolingError, this loop skips the unit itself, so only other
                        ' units' cooling surpluses are pooled.
                        For Each iu As IndoorUnit In Me._ownerCollection
                            If Not iu Is Me Then
                                Dim cooling As Decimal = iu.RequiredCooling
                                If cooling = 0 Then
                                    '必要能力がゼロの場合、"標準風量"をセットする。
                                    cooling = iu.FanSpeedDetail.Cool.Low
                                End If
                                If iu.CorrectedCooling - cooling > 0 Then
                                    sumR += iu.CorrectedCooling - cooling
                                End If

                            End If
                        Next
                        ' The pooled cooling credit is added to corrected cooling and converted by
                        ' K1; e.g. (5.0 + 0.4) × 0.7 = 3.78, so a requirement of 3.9 raises the
                        ' error.
                        Dim R As Decimal = sumR * b2Dot
                        Dim ll As Decimal = (_correctedCooling + R) * K1

                        If RoundDigit(ll) < requiredSensible Then
                            flg = True
                        End If
                    End If
                End If
            Else
                ' Without load sharing, the required sensible capacity is compared directly with
                ' the rounded corrected sensible capacity.
                flg = requiredSensible > RoundDigit(_correctedSensible)
            End If

            Return flg

        End Get
    End Property


    ''' <summary>
    ''' 暖房エラー表示（現状の暖房エラー設定を利用）
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property HeatingError() As Boolean
        Get
            ' Only the combination of a cooling-only unit and no room short-circuits; a
            ' cooling-only unit that has a room still goes through the heating comparison.
            If IsCoolingOnly AndAlso Me._room Is Nothing Then
                ' 冷暖の必要暖房能力は、部屋に割り当てたら、算出される
                Return False
            End If
            Dim flg As Boolean = False

            Dim reqHeating As Decimal = _requiredHeating
            If Me.Room IsNot Nothing Then
                Dim rate As Decimal = 1
                rate += Me.TubingSystem.Document.AppConfig.RoomLoadMargin / 100
                reqHeating /= rate
                reqHeating = RoundDigit(reqHeating)

            End If

            If Me.TubingSystem IsNot Nothing AndAlso Me.TubingSystem.LoadSharing Then
                If reqHeating > RoundDigit(_capabilityHeating) Then
                    flg = True
                Else
                    If reqHeating > RoundDigit(_correctedHeating) Then
                        ' The share uses the master heat capacity variant selected by UseHeatMax,
                        ' divided by the system's total indoor heating capacity; a zero total
                        ' gives no credit.
                        Dim cap As Decimal = Me.TubingSystem.GetTotalInDoorUnitCapacity(TubingSystem.GetCapacityKinds.暖房Kw)
                        Dim b2 As Decimal = 0
                        If cap <> 0 Then
                            b2 = _master.HeatCapacity(Me.TubingSystem.UseHeatMax) / cap
                        End If
                        Dim B2dot As Decimal = 0
                        ' As in CoolingError, every unit in the owning collection, this one
                        ' included, adds its positive heating surplus, with a zero requirement
                        ' replaced by its low-fan heating figure.
                        For Each iu As IndoorUnit In Me._ownerCollection
                            Dim heating As Decimal = iu.RequiredHeating
                            If heating = 0 Then
                                '必要能力がゼロの場合、"標準風量"をセットする。
                                heating = iu.FanSpeedDetail.Heat.Low
                            End If
                            If iu.CorrectedHeating - heating > 0 Then
                                B2dot += iu.CorrectedHeating - heating
                            End If
                        Next
                        Dim R As Decimal = B2dot * b2
                        If reqHeating > RoundDigit(_correctedHeating + R) Then
                            flg = True
                        End If
                    End If
                End If
            Else
                ' Without load sharing, the required heating is compared directly with the rounded
                ' corrected heating.
                flg = reqHeating > RoundDigit(_correctedHeating)
            End If

            Return flg

        End Get
    End Property

    ''' <summary>
    ''' [visibleセンシブル]（現状のその他定数（部屋負荷対象））を利用。UL対応（RT）
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property NochekSenesible() As Boolean
        Get
            ' Both master and division must be present; then only the three listed division types
            ' return True.
            If _master IsNot Nothing AndAlso _masterDivision IsNot Nothing Then
                Select Case _masterDivision.TypeEnum
                    Case FixedIndoorUnitDivision.Types.全熱交換器
                        Return True
                    Case FixedIndoorUnitDivision.CassetTypes.天井カセットパッケージ形
                        Return True
                    Case FixedIndoorUnitDivision.CassetTypes.天吊自動首振り形
                        Return True
                    Case Else
                        Return False
                End Select
            End If
            Return False
        End Get
    End Property

    Public ReadOnly Property IsAllFreshAir() As Boolean
        Get
            If _masterDivision IsNot Nothing _
               AndAlso _masterDivision.TypeEnum = FixedIndoorUnitDivision.Types.全熱交換器 Then
                Return True
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' The 天吊自動首振り形 division always qualifies; otherwise, when withSpl is left at True and the
    ''' build region is Japanese, a master with SpecialActionKey 2 also qualifies.
    ''' </summary>
    Public ReadOnly Property IsAllFreshAir_Utype(Optional ByVal withSpl As Boolean = True) As Boolean
        Get
            If _masterDivision IsNot Nothing Then
                If _masterDivision.TypeEnum = FixedIndoorUnitDivision.CassetTypes.天吊自動首振り形 Then
                    Return True
                Else
                    If withSpl AndAlso GlobalModule.GetBuildRegionKey() = GlobalModule.FirstRegionKeys.Japanese Then
                        If _master IsNot Nothing Then
                            If _master.SpecialActionKey = 2 Then
                                Return True
                            End If
                        End If
                    End If
                End If

            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' AFA抑止 As Boolean</summary>
    ''' <remarks></remarks>
    Public ReadOnly Property chkAFA() As Boolean
        Get
            ' Requires a tubing system with a system division; the four checks below run in order,
            ' and the first one that matches returns True.
            If Me.TubingSystem IsNot Nothing Then
                If Me.TubingSystem.SystemDivision IsNot Nothing Then
                    If Me.TubingSystem.SystemDivision.IsUtypeSystem Then
                        If Me.IsAllFreshAir_Utype() Then
                            Return True
                        End If
                    End If
                    ' Or evaluates both system tests; on these systems, only a unit that is U-type
                    ' fresh-air but not the 全熱交換器 type qualifies.
                    If Me.TubingSystem.IsSMMS_Infinity_Standard Or Me.TubingSystem.IsSHRM_Advance_Standard Then
                        If Me.IsAllFreshAir_Utype AndAlso Not Me.IsAllFreshAir() Then
                            Return True
                        End If
                    End If
                    'system source S.07.02.04.018 - start
                    If Me.TubingSystem.IsSMMS_u_FA_SameProcOtherSystem Then
                        If Me.IsAllFreshAir_Utype AndAlso Not Me.IsAllFreshAir() Then
                            Return True
                        End If
                    End If
                    'system source S.07.02.04.018 - end
                    If Me.TubingSystem.SystemDivision.IsFreshAir() Then
                        If Me.IsAllFreshAir() OrElse Me.IsAllFreshAir_Utype() Then
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        End Get
    End Property


    Public ReadOnly Property IsDxKit() As Boolean
        Get
            ' These three cassette types count as DX kits; the flag gates the DxCorrect,
            ' DxControlName and DxControlElevation accessors below.
            If _masterDivision IsNot Nothing Then
                Select Case _masterDivision.TypeEnum
                    Case FixedIndoorUnitDivision.CassetTypes.天井カセットパッケージ形, _
                         FixedIndoorUnitDivision.CassetTypes.天吊形
                        Return True
                    Case FixedIndoorUnitDivision.CassetTypes.角型カセット形
                        Return True
                    Case Else
                        Return False
                End Select
            End If
            Return False
        End Get
    End Property

    Public ReadOnly Property HasDxKitSpecialActionKey() As Boolean
        Get
            Dim keyDX As Integer = -1 'Rev_91 SpecialActionKeys.DX
            ' True only when the master exists and its SpecialActionKey equals keyDX, which is -1.
            If Me._master IsNot Nothing AndAlso _master.SpecialActionKey = keyDX Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property IsHotWaterModule() As Boolean
        Get
            If _masterDivision IsNot Nothing _
               AndAlso _masterDivision.TypeEnum = FixedIndoorUnitDivision.Types.温水 Then
                Return True
            End If
            Return False
        End Get
    End Property

    Public ReadOnly Property isAirCurtain() As Boolean
        Get
            If _masterDivision IsNot Nothing _
               AndAlso _masterDivision.TypeEnum = FixedIndoorUnitDivision.Types.エアカーテン Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' 冷房専用で、FCU か、暖房不可の場合は、フォロア表示を「表示しない」 As Boolean</summary>
    ''' <remarks></remarks>
    Public ReadOnly Property HideFollower() As Boolean
        Get
            ' Returns False for every unit.
            Return False
        End Get
    End Property


    ''' <summary>
    ''' 冷房専用か </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property IsCoolingOnly As Boolean
        Get
            Dim ret As Boolean = False
            ' Cool-only unit types are cooling-only at once; on a 3-way system the unit's
            ' connection is traced instead; any other system, or a missing owner collection or
            ' tubing system, gives False.
            If _ownerCollection IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing Then
                If _ownerCollection.TubingSystem.UnitType = UnitTypeKeys.CoolOnly OrElse _
                  _ownerCollection.TubingSystem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                    ret = True

                ElseIf _ownerCollection.TubingSystem.SystemDivision IsNot Nothing AndAlso _ownerCollection.TubingSystem.SystemDivision.Is3way Then
                    ret = False
                    Dim checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = New Dictionary(Of ObjectTypeKeys, List(Of Integer))()
                    ' GetTopConnectedTubes walks from this unit toward the typical outdoor unit
                    ' and records the objects it passes in checkedList, grouped by type.
                    Dim Tubes As List(Of Tube) = _ownerCollection.TubingSystem.Connection.GetTopConnectedTubes(Me, _ownerCollection.TubingSystem.OutdoorUnits.Typical, checkedList)
                    ' A 3-way unit counts as cooling-only when the last tube of the traced path
                    ' has incoming items and no 電磁弁 entry was recorded on the way.
                    If Tubes.Count > 0 AndAlso Tubes.Item(Tubes.Count - 1).InItems.Count > 0 Then
                        If checkedList.ContainsKey(ObjectTypeKeys.電磁弁) = False OrElse checkedList.Item(ObjectTypeKeys.電磁弁).Count <= 0 Then
                            ret = True

                        End If
                    End If
                End If
            End If
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' ヒーター判定 有ればTrue As Boolean</summary>
    ''' <remarks>チェックの根拠　カテゴリー２７は、TCC-LINKです。（TCClinkと、ヒーターアダプタのカテゴリーは同じ２７）</remarks>
    Public ReadOnly Property IsHeater() As Boolean
        Get
            Dim ret As Boolean = False
            ' Only _accessories decides the answer, but the result is False when there is no
            ' master, whatever accessories are attached.
            If _master IsNot Nothing Then
                For Each Accessory As FixedIndoorUnit_Option In Me._accessories
                    If Accessory.CategoryKey = 12 Then 'カテゴリキー：１２ヒーター判定 外々のOption　CATEGORY参照
                        Return True
                    End If
                Next
            End If
            Return ret

        End Get
    End Property

    ''' <summary>
    ''' 自動運転モード スケジュールタイマー　サポート機種か。
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property HasSchrduleTimerSupport() As Boolean
        Get
            ' True when at least one attached remote controller reports schedule-timer support;
            ' with none attached, the result is False.
            Return Me.RemoteControllers.Where(Function(item) item.ScheduleTimerSupport).Any()
        End Get
    End Property

    Public ReadOnly Property HasWirelessReceiver() As Boolean
        Get
            Return Me.RemoteControllers.Where(Function(item) item.ExceptKey = 3).Any()  '197   Rev3.0
        End Get
    End Property

    Public Property TCCPosition() As GlobalModule.TCC_Positions
        Get
            Return _tccPosition
        End Get
        Set(ByVal value As GlobalModule.TCC_Positions)
            _tccPosition = value
        End Set
    End Property



    ''' <summary>
    ''' TCCアダプタ表示　オプション　機組に指定があれば　表示</summary>
    ''' <remarks>LGTcc --->  オプションは関係なくTCC配置がSHARED以外の場合、None、Mixed　　SHARED場合追加
    ''' </remarks>
    Public ReadOnly Property ViewTCCAdapter() As Boolean
        Get

            ' sourceS.17.012 - start
            Dim ret As Boolean = False
            ' Dummy units never show a TCC adapter, whatever their options or group role.
            If Me.isDummy Then ' if the indoor unit is dummy unit then no need to truely depend the true value is returned as false. 
                Return ret
            End If

            If _master IsNot Nothing _
              AndAlso _ownerCollection IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing Then
                ' Only LC tubing systems can return True; every other system leaves the result
                ' False.
                If _ownerCollection.TubingSystem.IsLC Then
                    'LC UNIT の場合は、TCC配置に応じて、下記の処理を行う（オプションフラグは無視する）
                    'TCC設置数が"SHARED HCC"の場合で、「切り分け機能」オプションR TCCアダプタがTrue、(旧「分割用TCC] のオプションがTrueの場合　　Addby 20150525
                    '  　・　IU LC Point 1 : TCC1, TCC2 
                    '  　・　IU LC Point 2 : TCC1 
                    '  　・　以上

                    If _master.TCCmountFlag = True Then
                        ' With TCCmountFlag set, the result depends only on whether any accessory
                        ' is a TCC link; the loop runs to the end, but the outcome is the same.
                        For Each Accessory As FixedIndoorUnit_Option In Me._accessories
                            If Accessory.IsTCCLink = True Then
                                ret = True
                            End If
                        Next
                    Else
                        ' Without the mount flag, SplitSingle LC systems show the adapter on every
                        ' unit that is not a follower, while other LC types show it only on the
                        ' header.
                        If _ownerCollection.TubingSystem.LcType = GlobalModule.LCType.SplitSingle Then

                            ' Debug Issue 1645 20150320 FIX SENSIBLE & COOLING ERROR & FOLLOWER The entire source code is revised.
                            If Me.GroupControl <> GlobalModule.GroupControlStats.Follwer Then
                                ret = True
                            End If
                        Else
                            If Me.GroupControl = GlobalModule.GroupControlStats.Header Then
                                ret = True
                            End If
                        End If
                    End If

                End If

            End If

            Return ret
        End Get
        ' sourceS.17.012 - end
    End Property

    ''' <summary>
    ''' リークデテクタ　機種への付属　有無 （TypeがLDなら　有り）</summary>
    ''' <remarks></remarks>
    Public ReadOnly Property HasLeakDetector() As Boolean
        Get
            ' Get the total number of leak detector items
            Return _accessories.Where(Function(ac) ac.IsLeakDetector = True).Any()
        End Get
    End Property

    ''' <summary>
    ''' リークデテクタインターフェース機種への付属　有無 （TypeがLDインターフェース）</summary>
    ''' <remarks></remarks>
    Public ReadOnly Property HasLeakDetectorInterface() As Boolean
        Get
            ' Get the total number of leak detector interface items
            Return _accessories.Where(Function(ac) ac.IsLeakDetectorInterface = True).Any()
        End Get
    End Property

    ''' <summary>
    ''' バッテリーキット機種への付属　有無 （TypeがBatteryキット）</summary>
    ''' <remarks></remarks>
    Public ReadOnly Property HasBatteryKit() As Boolean
        Get
            ' Get the total number of batter kit items
            Return _accessories.Where(Function(ac) ac.IsBatteryKit = True).Any()
        End Get
    End Property

    ''' <summary>
    ''' 蒸発器流量計機種への付属　有無</summary>
    ''' <remarks></remarks>
    Public ReadOnly Property LDInclude() As Boolean
        '
        '2019　NewMiniの蒸発器流量計　未実装 rev2.1のs source
        '
        Get


            Return False


        End Get
    End Property

    Public ReadOnly Property OnDetailDX() As Boolean
        Get
            Dim ret As Boolean = False
            ' True only for masters with SpecialActionKey 16 whose DxPattern is Pattern12 or
            ' Pattern34.
            If _master IsNot Nothing AndAlso _master.SpecialActionKey = 16 Then
                Select Case Me.DxPattern
                    Case GlobalModule.DxDrawPatterns.Pattern12
                        ret = True
                    Case GlobalModule.DxDrawPatterns.Pattern34
                        ret = True
                End Select
            End If
            Return ret
        End Get
    End Property

    Public Function CalcSensibleFactor() As Boolean

        ' True when the division defines a non-empty SensibleFactor; with no division, the result
        ' is False.
        If _masterDivision IsNot Nothing AndAlso _masterDivision.SensibleFactor.Length > 0 Then
            Return True
        End If
        Return False
    End Function

#Region "精算表処理 室内機追加情報"

    Public Property UnitName As String
        Get
            Return _UnitName
        End Get
        Set(value As String)
            _UnitName = value
        End Set
    End Property

    Public Property FanSpeed As GlobalModule.FanSpeeds
        Get
            Return _FanSpeed
        End Get
        Set(value As GlobalModule.FanSpeeds)
            _FanSpeed = value
        End Set
    End Property

    Public Property FanSpeedDetail As FanSpeedcoefficient
        Get
            Return _FanSpeedDetail
        End Get
        Set(value As FanSpeedcoefficient)
            _FanSpeedDetail = value
        End Set
    End Property

    Public Property GroupControl As GlobalModule.GroupControlStats
        Get
            Return _GroupControl
        End Get
        Set(value As GlobalModule.GroupControlStats)
            _GroupControl = value
        End Set
    End Property

    Public Property GroupName As String
        Get
            Return _GroupName
        End Get
        Set(value As String)
            _GroupName = value
        End Set
    End Property

    Public Property ExclideAutoSize As Boolean
        Get
            Return _ExclideAutoSize
        End Get
        Set(value As Boolean)
            _ExclideAutoSize = value
        End Set
    End Property

#End Region

#Region "PMV室内（R.10）"

    ''' <summary>この室内機に接続されたPMVキット（なければNothing）</summary>
    Public ReadOnly Property PmvKit() As PmvKit
        Get
            If Me.TubingSystem Is Nothing Then Return Nothing
            ' Matches kits by reference to this instance and returns the first one, or Nothing
            ' when there is no tubing system or no kit points here.
            Return Me.TubingSystem.PMVKits.Where(Function(item) item.OwnerIndoorUnit Is Me).FirstOrDefault
        End Get
    End Property

    Public Property PMVConnect() As Boolean
        Get
            Return _pmvConnect
        End Get
        Set(ByVal Value As Boolean)
            _pmvConnect = Value
        End Set
    End Property

    Public Property PMVElevation() As Decimal
        Get
            Return _pMVElevation
        End Get
        Set(ByVal Value As Decimal)
            _pMVElevation = Value
        End Set
    End Property

    Public Property PMVtoIULength() As Decimal
        Get
            Return _pMVtoIULength
        End Get
        Set(value As Decimal)
            _pMVtoIULength = value
        End Set
    End Property

#Region "PMV室内 対象室"

    Public Property PMVRoom() As Room
        Get
            ' Reading this property can change state: a positive key is checked against PMVConnect
            ' and the tubing system's rooms, and is cleared together with the cache when it no
            ' longer resolves.
            If Me._ownerCollection IsNot Nothing AndAlso Me.TubingSystem IsNot Nothing Then
                If Me.PMVRoomKey > 0 Then
                    If Me.PMVConnect = False OrElse Me.TubingSystem.Rooms.Contains(PMVRoomKey) = False Then
                        '_pmvRoom から削除された
                        _pmvRoom = Nothing
                        Me.PMVRoomKey = 0

                    Else
                        ' Refreshes the cached room from the key, so a replaced Room instance with
                        ' the same key is picked up on the next read.
                        If Me.TubingSystem.Rooms.Item(Me.PMVRoomKey) IsNot _pmvRoom Then
                            _pmvRoom = Me.TubingSystem.Rooms.Item(Me.PMVRoomKey)
                        End If
                    End If

                    If _pmvRoom IsNot Nothing Then
                        ' On building floor structures that have floors, the PMV room must sit on
                        ' this unit's floor; otherwise both the cache and the key are cleared.
                        If Me.TubingSystem.Floors.Any AndAlso _
                           Me.TubingSystem.FloorStructure = GlobalModule.FloorStructureKey.Building Then

                            'フロア構成「ビル」の場合、PMV部屋
                            If _pmvRoom.Floor Is Nothing OrElse _pmvRoom.Floor.Key <> Me.FloorKey Then
                                _pmvRoom = Nothing
                                Me.PMVRoomKey = 0
                            End If
                        End If
                    End If 'end this._pmvRoom
                End If 'end of PMVRoomKey

            End If 'end of _ownerCollection
            Return _pmvRoom
        End Get
        Set(ByVal Value As Room)
            ' Keeps PMVRoomKey in step with the assigned room; Nothing resets the key to 0, which
            ' the getter treats as no room.
            _pmvRoom = Value
            If _pmvRoom IsNot Nothing Then
                Me.PMVRoomKey = _pmvRoom.Key
            Else
                Me.PMVRoomKey = 0
            End If
        End Set
    End Property

    Public Property PMVRoomNameText() As Comment
        Get
            Return _pmvRoomNameText
        End Get
        Set(ByVal Value As Comment)
            _pmvRoomNameText = Value
        End Set
    End Property

    Public Property PMVRoomNameShapeKey() As Integer
        Get
            Return _pmvRoomNameShapeKey
        End Get
        Set(ByVal Value As Integer)
            _pmvRoomNameShapeKey = Value
        End Set
    End Property

    Public Property PMVRoomUnoccupied() As Boolean
        Get
            Return _pmvRoomUnoccupied
        End Get
        Set(ByVal Value As Boolean)
            _pmvRoomUnoccupied = Value
        End Set
    End Property

#End Region

#End Region

#Region "天上カセット分類"

    Public Property CeilingPanel As FixedIndoorUnit_Option
        Get
            Return _CeilingPanel
        End Get
        Set(value As FixedIndoorUnit_Option)
            _CeilingPanel = value
        End Set
    End Property

#End Region

#Region " !! GET ONLY !! 回転角度 当該室内機のシンボルを回転する角度（度単位）現在は、傾斜天井室用の使用の為、床面は、Ｚ軸での回転をさせる為　自動回転認識108行"

    Public Property RotateAngle() As Integer
        Get
            Return _rotateAngle
        End Get
        Set(ByVal Value As Integer)
            _rotateAngle = Value
        End Set
    End Property

    Public ReadOnly Property IsFlexAirStand() As Boolean
        Get
            Return False
        End Get
    End Property


    Public ReadOnly Property IsFlexAirUType(Optional ByVal spKey As Integer = -1) As Boolean
        Get
            Dim ret As Boolean = False
            If spKey < 0 AndAlso Me._master IsNot Nothing Then
                spKey = Me._master.SpecialActionKey
            End If

            Return ret
        End Get
    End Property


#End Region

#Region "ダクト計算関連"

    Public Property DxCorrect_Cool() As Boolean
        Get
            ' Units that are not DX kits always report True; the stored flag only counts for DX
            ' kits, although the setter stores it for any unit.
            If IsDxKit = True Then
                Return _dxCorrect_Cool
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            _dxCorrect_Cool = value
        End Set
    End Property

    Public Property DxCorrect_Heat() As Boolean
        Get
            ' Same rule as DxCorrect_Cool, applied to the heating correction flag.
            If IsDxKit = True Then
                Return _dxCorrect_Heat
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            _dxCorrect_Heat = value
        End Set
    End Property
#End Region 'end of Dx prosess  175

#Region "IsLargePAC"
    Public ReadOnly Property IsLargePAC() As Boolean
        Get
            Dim ret As Boolean = False
            ' Delegates to the tubing system and gives False for a unit that has none.
            If Me.TubingSystem IsNot Nothing Then
                ret = Me.TubingSystem.isLargePAC
            End If
            Return ret
        End Get
    End Property
#End Region

#Region "室内機圧力損失 Issue 1366"
    Public Property PressureLoss() As Decimal
        Get
            Return _PressureLoss
        End Get
        Set(ByVal value As Decimal)
            _PressureLoss = value
        End Set
    End Property
#End Region

#Region "Issue 1353 部屋との関連の中には ７１０ｍｍ３０対策機種の対象室と関連づいている場合"

    Public Property RoomWithin710mofLD() As Boolean
        Get
            Return _roomWithin710mofLD
        End Get
        Set(value As Boolean)
            _roomWithin710mofLD = value
        End Set
    End Property

#End Region


#Region "Function　記載"
    Public Function GetDxControllerCount() As Integer
        If _master Is Nothing Then
            Return 0
        End If

        ' The DX kit detail is looked up by the master key; with no master or no matching entry,
        ' the count is 0.
        Dim Dx As FixedDXKit_Detail = FixedDatas.DXKit_Details.GetItem(_master.Key)
        Dim cnt As Integer = 0
        If Not Dx Is Nothing Then
            Return Dx.Controllers.Count
        End If
        Return 0
    End Function

    Public Function GetDxValveCount() As Integer
        If _master Is Nothing Then
            Return 0
        End If
        ' The valve count sets how many DX control slots may hold values: slot n is writable only
        ' when there are more than n-1 valves.
        Dim Dx As FixedDXKit_Detail = FixedDatas.DXKit_Details.GetItem(_master.Key)
        Dim cnt As Integer = 0
        If Not Dx Is Nothing Then
            cnt = Dx.Valves.Count
        Else
            Return 0
        End If
        Return cnt
    End Function
#End Region

#Region " !! GET ONLY !! DX　 コントロー配置に関連する変数 コントロール名"

    Public Property DxControlName_1() As String
        Get
            ' Getters check only IsDxKit, so a name stored while the kit had enough valves is
            ' still returned later, whatever the valve count is then.
            If IsDxKit Then
                Return _dxControlName_1
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            ' Slot 1 needs only a DX kit; for any other unit the setter stores an empty string
            ' instead of the given value.
            If IsDxKit Then
                _dxControlName_1 = value
            Else
                _dxControlName_1 = String.Empty
            End If
        End Set
    End Property
    Public Property DxControlName_2() As String
        Get
            If IsDxKit Then
                Return _dxControlName_2
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            ' Worked example: a DX kit with one valve stores an empty string here, while a kit
            ' with two or more valves keeps the name.
            If IsDxKit AndAlso GetDxValveCount() > 1 Then
                _dxControlName_2 = value
            Else
                _dxControlName_2 = String.Empty
            End If
        End Set
    End Property
    Public Property DxControlName_3() As String
        Get
            If IsDxKit Then
                Return _dxControlName_3
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            ' Slot 3 requires at least three valves; otherwise the name is replaced with an empty
            ' string.
            If IsDxKit AndAlso GetDxValveCount() > 2 Then
                _dxControlName_3 = value
            Else
                _dxControlName_3 = String.Empty
            End If
        End Set
    End Property

    Public Property DxControlName_4() As String
        Get
            If IsDxKit Then
                Return _dxControlName_4
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            If IsDxKit AndAlso GetDxValveCount() > 3 Then
                _dxControlName_4 = value
            Else
                _dxControlName_4 = String.Empty
            End If
        End Set
    End Property

    Public Property DxControlName_5() As String
        Get
            If IsDxKit Then
                Return _dxControlName_5
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            If IsDxKit AndAlso GetDxValveCount() > 4 Then
                _dxControlName_5 = value
            Else
                _dxControlName_5 = String.Empty
            End If
        End Set
    End Property

    Public Property DxControlName_6() As String
        Get
            If IsDxKit Then
                Return _dxControlName_6
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            If IsDxKit AndAlso GetDxValveCount() > 5 Then
                _dxControlName_6 = value
            Else
                _dxControlName_6 = String.Empty
            End If
        End Set
    End Property

    Public Sub ResetDxControlElevationAndNames()
        ' Clears only the six name fields; the _dxControlElevation_n fields keep whatever values
        ' they hold.
        _dxControlName_1 = String.Empty
        _dxControlName_2 = String.Empty
        _dxControlName_3 = String.Empty
        _dxControlName_4 = String.Empty
        _dxControlName_5 = String.Empty
        _dxControlName_6 = String.Empty
    End Sub


#End Region

#Region " !! GET ONLY !! DX　 コントロー配置に関連する変数 コントロール距離　"

    Public Property DxControlElevation_1() As Decimal
        Get
            ' Elevations follow the same gating as the control names, with 0 in place of an empty
            ' string for non-DX units and for slots beyond the valve count.
            If IsDxKit Then
                Return _dxControlElevation_1
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Decimal)
            If IsDxKit Then
                _dxControlElevation_1 = value
            Else
                _dxControlElevation_1 = 0
            End If
        End Set
    End Property

    Public Property DxControlElevation_2() As Decimal
        Get
            If IsDxKit Then
                Return _dxControlElevation_2
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Decimal)
            ' Slot 2 requires at least two valves, so a single-valve kit stores 0 whatever value
            ' is passed.
            If IsDxKit AndAlso GetDxValveCount() > 1 Then
                _dxControlElevation_2 = value
            Else
                _dxControlElevation_2 = 0
            End If
        End Set
    End Property

    Public Property DxControlElevation_3() As Decimal
        Get
            If IsDxKit Then
                Return _dxControlElevation_3
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Decimal)
            If IsDxKit AndAlso GetDxValveCount() > 2 Then
                _dxControlElevation_3 = value
            Else
                _dxControlElevation_3 = 0
            End If
        End Set
    End Property

    Public Property DxControlElevation_4() As Decimal
        Get
            If IsDxKit Then
                Return _dxControlElevation_4
            Else
                Return 0
            End If
        End Get

        Set(ByVal value As Decimal)
            If IsDxKit AndAlso GetDxValveCount() > 3 Then
                _dxControlElevation_4 = value
            Else
                _dxControlElevation_4 = 0
            End If
        End Set
    End Property

    Public Property DxControlElevation_5() As Decimal
        Get
            If IsDxKit Then
                Return _dxControlElevation_5
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Decimal)
            ' Slot 5 requires at least five valves; otherwise the stored elevation becomes 0.
            If IsDxKit AndAlso GetDxValveCount() > 4 Then
                _dxControlElevation_5 = value
            Else
                _dxControlElevation_5 = 0
            End If
        End Set
    End Property


#End Region


End Class
