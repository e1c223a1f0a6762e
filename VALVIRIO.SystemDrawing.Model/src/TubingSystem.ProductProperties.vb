' Computes a system's additional refrigerant charge by walking the tube groups it holds, and
' exposes the product, refrigerant, JP LC, Large PAC, floor and display settings that the rest of
' the tubing system reads. AdditionalChargeAmountTube sums a per-length factor from FixedDatas,
' looked up by liquid size, charge pattern and pipe position, over the shared _tubes,
' _ouConnectTubes and _verticalTubes and over the inner tubes of flex-air and DX indoor units.
' Flags such as IsVRF, IsLC, IsRAC, IsIMS and isR32VRF are derived on each read from Product and
' the optional _systemDivision. NeedCheckEN378Safety combines isR32VRF, the total charge and a
' room's density divisor against the document's limit density. JP LC data is resolved from
' FixedDatas.LCDetails_JP through _lcDetailsJPKey on every access, and floor-specific CAD layer
' keys are encoded as floor key times 1000 plus the base key.
#Region "Imports"

Imports VALVIRIO.SystemDrawing.Model.FixedDatas
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports MELRERO.SystemDrawing.Model
Imports Belnedex.CadDrawing

#End Region

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)


    ''' <summary>
    ''' (必要なら）減算した配管長を返して、配管長を減算させます。定義した配管分類でのフィルタもあります。
    ''' </summary>
    ''' <param name="pattern">定義した配管分類</param>
    ''' <param name="position">配管位置(Outdoor,Indoor,ForMaringDoorAdd,Plot)</param>
    ''' <returns>減算した配管長配管追加量</returns>
    ''' <remarks></remarks>
    Private Function AdditionalChargeAmountTube(pattern As AddChargePatternKeys, Optional position As AddChargePipePosition = AddChargePipePosition.none) As Decimal
        ' この関数でのUnitは、配管Model/Set Master Model
        Dim retValue As Decimal = 0.0
        '-----------------------
        ' 1.配管の補正

        '冷媒配管
        For Each tube As Tube In _tubes
            ' Each contribution is the lookup factor for the tube's liquid diameter multiplied by
            ' the tube's length; for example, a factor of 0.06 on a tube of length 10 adds 0.6.
            ' Every group below adds its tubes in this same way, so the result is one plain sum.
            retValue += FixedDatas.GetAddRefByLiquidDiameter(tube.GetPipeSize.Liquid, pattern, position) * tube.Length
        Next

        '屋外ユニット間配管
        If Not _setOutdoorUnit Is Nothing Then
            ' Connecting tubes between outdoor units are counted only when a set outdoor unit is
            ' assigned and the system has more than one outdoor unit. With a single outdoor unit,
            ' or with no set unit, they are skipped even if _ouConnectTubes holds entries.
            If _outdoorUnits.Count > 1 Then
                For Each tube As Tube In _ouConnectTubes
                    retValue += FixedDatas.GetAddRefByLiquidDiameter(tube.GetPipeSize.Liquid, pattern, position) * tube.Length
                Next
            End If
        End If

        '垂直配管
        For Each tube As Tube In _verticalTubes
            ' Vertical tubes are added with no condition; the order of the groups has no effect on
            ' the total.
            retValue += FixedDatas.GetAddRefByLiquidDiameter(tube.GetPipeSize.Liquid, pattern, position) * tube.Length
        Next

        '2.フレックスエアでの補正 (IUに依存のための追加)
        '-----------------------
        For Each iu As IndoorUnit In _indoorUnits.Where(Function(iu2) iu2.IsFlexAirStand AndAlso iu2.FlexAirInnerTubes.Any)

            ' Only indoor units flagged as flex-air stands that have at least one inner tube reach
            ' this loop. Their tubes carry LiquidSize directly instead of a pipe size object, but
            ' they feed the same lookup.
            For Each tube As IndoorUnit.FlexAirTube In iu.FlexAirInnerTubes.Values
                retValue += FixedDatas.GetAddRefByLiquidDiameter(tube.LiquidSize, pattern, position) * tube.Length
            Next

        Next

        '3.DX仕様での補正（IUに依存のための追加）
        '-----------------------
        'TCEUの場合
        Dim ius As IEnumerable(Of IndoorUnit)

        ' For TCEU DX kits, every detail tube is counted, whatever its mark. ius is reassigned for
        ' each DX case below. Each Where is evaluated lazily, when Any or For Each enumerates it.
        ius = _indoorUnits.Where(Function(iu) iu.IsDxKit AndAlso iu.DxType = DxIFType.TCEU)
        If ius.Any Then
            For Each iu As IndoorUnit In ius
                For Each tube As IndoorUnit.DxInnerTube In iu.DxDetailTubes.Values
                    retValue += FixedDatas.GetAddRefByLiquidDiameter(tube.LiquidSize, pattern, position) * tube.Length
                Next
            Next
        End If

        'TCCの場合
        ius = _indoorUnits.Where(Function(iu) iu.IsDxKit AndAlso (iu.DxType = DxIFType.TCC OrElse (iu.DxType = DxIFType.TCTC AndAlso iu.DxPatternType = DxIFType.TCC)))
        If ius.Any Then
            For Each iu As IndoorUnit In ius
                ' TCC kits, including TCTC kits whose pattern type is TCC, contribute only the
                ' liquid-connection and liquid-branch marks listed in this Case. Every other mark
                ' on the same unit is skipped, so a new liquid mark counts only after it is added
                ' to the list.
                For Each mark As DxInnerMark In iu.DxDetailTubes.Keys
                    Select Case mark
                        Case DxInnerMark.TCC2_LiqConnect_Kit1,
                             DxInnerMark.TCC2_LiqConnect_Kit2,
                             DxInnerMark.TCC3_LiqConnect_Kit1,
                             DxInnerMark.TCC3_LiqConnect_Kit2,
                             DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown,
                             DxInnerMark.TCC4_LiqConnect_Kit1,
                             DxInnerMark.TCC4_LiqConnect_Kit2,
                             DxInnerMark.TCC4_LiqConnect_Kit3
                            ' mark comes from the dictionary's own Keys, so this lookup finds an
                            ' entry.
                            Dim tube As IndoorUnit.DxInnerTube = iu.DxDetailTubes(mark)
                            retValue += FixedDatas.GetAddRefByLiquidDiameter(tube.LiquidSize, pattern, position) * tube.Length
                    End Select
                Next
            Next
        End If

        'TCTCの場合
        ius = _indoorUnits.Where(Function(iu) iu.IsDxKit AndAlso iu.DxType = DxIFType.TCTC AndAlso iu.DxPatternType = DxIFType.TCTC)
        For Each iu As IndoorUnit In ius
            ' A TCTC unit with a TCTC pattern contributes nothing unless it has the
            ' V4TCTC_Br1_to_AHU1 tube. When it does, the loop steps through the enum's underlying
            ' values from V4TCTC_Br1_to_Br2_liq to V4TCTC_Br1_to_AHU2_gas. It therefore relies on
            ' those members lying in one numeric range; values in the range with no tube are
            ' skipped by ContainsKey.
            If iu.DxDetailTubes.ContainsKey(DxInnerMark.V4TCTC_Br1_to_AHU1) Then
                For mark As DxInnerMark = DxInnerMark.V4TCTC_Br1_to_Br2_liq To DxInnerMark.V4TCTC_Br1_to_AHU2_gas
                    If iu.DxDetailTubes.ContainsKey(mark) Then
                        Dim tube As IndoorUnit.DxInnerTube = iu.DxDetailTubes(mark)
                        retValue += FixedDatas.GetAddRefByLiquidDiameter(tube.LiquidSize, pattern, position) * tube.Length
                    End If
                Next
            End If
        Next

        'Large PACの場合
        If isLargePAC Then
            ' Each Large PAC unit adds its own OuTubes, visited in LargePACSysPos key order; that
            ' order does not change the sum.
            For Each lppUnit As LargePACunit In LargePACUnits.Values
                For Each tube As Tube In lppUnit.OuTubes '実際にはLargePACoutdoorunit内の配管
                    retValue += FixedDatas.GetAddRefByLiquidDiameter(tube.GetPipeSize.Liquid, pattern, position) * tube.Length
                Next
            Next
        End If

        ' With no tubes and no qualifying indoor units, the sum is 0.
        Return retValue
    End Function

    ''' <summary>
    ''' (必要なら）減算した配管長を返して、配管長を減算させます。定義した配管分類でのフィルタもあります。
    ''' </summary>
    ''' <returns>減算したスーパースリムダクト冷媒量</returns>
    ''' <remarks></remarks>
    Private Function AmountRefrigerantbySuperSlimDuct() As Double
        ' この関数でのUnitは、配管Model/Set Master Model
        Dim retValue As Decimal = 0.0
        '-----------------------
        ' 1.配管の補正

        Dim master As FixedOutdoorUnit = GetSystemOuMaster()
        ' Without a system outdoor master, the result stays 0.
        If Not master Is Nothing Then
#Region "18Sで使うか使わないか。"
            Dim modelKeyLastDigit As Integer = -999
            Const Td1Nu3 As Integer = 401
            Const Td1Nu2 As Integer = 301
            Dim HpRange As List(Of Integer) = New List(Of Integer)
            '油返し対応 搭載ＯＵ追加時対応
            'スーパーＨＰの台数コントロールモデルでSUPERＨＰの2倍32型以上の場合
            '10型は、分母が32とは限らない
            If HpRange.Contains(master.Key) AndAlso _indoorUnits.Where(Function(iu) iu.Key <> Td1Nu2 AndAlso iu.Key <> Td1Nu3 AndAlso (iu.GetSpacePathShort = "p.Kabe2-32" OrElse iu.GetSpacePathShort = "p.Kabe3-32")).Any Then
                ' 1.5 is applied only when the master's key is in HpRange and at least one indoor
                ' unit, other than keys 301 and 401, has one of the two p.Kabe space paths.
                ' Otherwise the value stays 0.
                retValue = 1.5D
            End If
#End Region

        End If
        ' retValue is a Decimal and is converted to the Double return type here.
        Return retValue
    End Function

    ''' <summary>
    ''' Product種類
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Product() As GlobalModule.ProductEnum
        Get
            Return _Product
        End Get
        Set(ByVal value As GlobalModule.ProductEnum)
            _Product = value
        End Set
    End Property

    ''' <summary>
    ''' LC/LP搭載ユニット種類
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UnitType() As UnitTypeKeys
        Get
            Return _UnitType
        End Get
        Set(ByVal value As UnitTypeKeys)
            _UnitType = value
        End Set
    End Property

    ''' <summary>
    ''' LC/LP搭載種類
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LcType() As GlobalModule.LCType
        Get
            Return _LcType
        End Get
        Set(ByVal value As GlobalModule.LCType)
            _LcType = value
        End Set
    End Property

    ''' <summary>
    ''' 相種類
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PhazeType() As GlobalModule.PhaseKeys
        Get
            Return _PhazeType
        End Get
        Set(ByVal value As GlobalModule.PhaseKeys)
            _PhazeType = value
        End Set
    End Property

    ''' <summary>
    ''' PMVキットシリース
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PMVKitSeries() As GlobalModule.PmvSeriesKey
        Get
            Return _PMVKitSeries
        End Get
        Set(ByVal value As GlobalModule.PmvSeriesKey)
            _PMVKitSeries = value
        End Set
    End Property

    ''' <summary>
    ''' <c>True</c>：LoadSharing
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LoadSharing() As Boolean
        Get
            Return _LoadSharing
        End Get
        Set(ByVal value As Boolean)
            _LoadSharing = value
        End Set
    End Property

    ''' <summary>
    ''' <c>True</c>：Indoorunit Autosize
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IndoorunitAutoSize() As Boolean
        Get
            Return _IndoorunitAutoSize
        End Get
        Set(ByVal value As Boolean)
            _IndoorunitAutoSize = value
        End Set
    End Property

    ''' <summary>
    ''' フロア
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Floors() As Floors
        Get
            Return _Floors
        End Get
        Set(ByVal value As Floors)
            _Floors = value
        End Set
    End Property

    ''' <summary>
    ''' rooms
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Rooms() As Rooms
        Get
            Return _Rooms
        End Get
        Set(ByVal value As Rooms)
            _Rooms = value
        End Set
    End Property

    ''' <summary>
    ''' InnerDesignCondition Temperature Input
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InnerDesignCondition() As TemperatureBase
        Get
            Return _InnerDesignCondition
        End Get
        Set(ByVal value As TemperatureBase)
            _InnerDesignCondition = value
        End Set
    End Property

    ''' <summary>
    ''' OuterDesignCondition Temperature Input
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OuterDesignCondition() As TemperatureOuter
        Get
            Return _OuterDesignCondition
        End Get
        Set(ByVal value As TemperatureOuter)
            _OuterDesignCondition = value
        End Set
    End Property

    ''' <summary>
    ''' Fresh Air Condition
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FreshAirCondition() As TemperatureBase
        Get
            Return _FreshAirCondition
        End Get
        Set(ByVal value As TemperatureBase)
            _FreshAirCondition = value
        End Set
    End Property

    ''' <summary>
    ''' UseTemperatureImperial
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UseTemperatureImperial() As Boolean
        Get
            Return _UseTemperatureImperial
        End Get
        Set(ByVal value As Boolean)
            _UseTemperatureImperial = value
        End Set
    End Property

    ''' <summary>
    ''' UseCapacityImperial
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UseCapacityImperial() As Boolean
        Get
            Return _UseCapacityImperial
        End Get
        Set(ByVal value As Boolean)
            _UseCapacityImperial = value
        End Set
    End Property

    ''' <summary>
    ''' UseLengthImperial
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UseLengthImperial() As Boolean
        Get
            Return _UseLengthImperial
        End Get
        Set(ByVal value As Boolean)
            _UseLengthImperial = value
        End Set
    End Property

    ''' <summary>
    ''' UseDiameterImperial
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UseDiameterImperial() As Boolean
        Get
            Return _UseDiameterImperial
        End Get
        Set(ByVal value As Boolean)
            _UseDiameterImperial = value
        End Set
    End Property

    ''' <summary>
    ''' UseRefrigerantImperial
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UseRefrigerantImperial() As Boolean
        Get
            Return _UseRefrigerantImperial
        End Get
        Set(ByVal value As Boolean)
            _UseRefrigerantImperial = value
        End Set
    End Property

    ''' <summary>
    ''' UseAirFlowImperial
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UseAirFlowImperial() As Boolean
        Get
            Return _UseAirFlowImperial
        End Get
        Set(ByVal value As Boolean)
            _UseAirFlowImperial = value
        End Set
    End Property

    ''' <summary>
    ''' UsePressureImperial
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UsePressureImperial() As Boolean
        Get
            Return _UsePressureImperial
        End Get
        Set(ByVal value As Boolean)
            _UsePressureImperial = value
        End Set
    End Property

    Public ReadOnly Property IsEditable() As Boolean
        Get
            Dim ret As Boolean = False
            ' A system whose Text is one of the four listed names is not editable. Any other text,
            ' including an empty one, makes the system editable.
            Select Case Me.Text
                Case "Central Controls", "3D View", "Ventilators", "ERV"
                Case Else
                    ret = True
            End Select
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' PRODUCT（VRFかどうか)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsVRF() As Boolean
        Get
            Return (Product = ProductEnum.VRF)
        End Get
    End Property

    ''' <summary>
    ''' PRODUCT（LCPockageかどうか)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsLC() As Boolean
        Get
            Dim ret As Boolean = False
            ' LC products are always LC. PACKAGE products count as LC only when the system
            ' division marks a JP custom PAC, and every other product returns False.
            Select Case Product
                Case GlobalModule.ProductEnum.LC
                    ret = True
                Case GlobalModule.ProductEnum.PACKAGE
                    ret = IsJPCustomPAC
            End Select
            Return ret
        End Get
    End Property


    ''' <summary>
    ''' PRODUCT（LC Branch Kit かどうか)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsLCBranchKit() As Boolean
        Get
            ' The result is True only for a non-custom SplitDoubleTwin LC system whose fixed LC
            ' detail has no second branch.
            If IsCustom = False AndAlso IsLC AndAlso LcType = LCType.SplitDoubleTwin Then
                ' Both unit lists must hold at least one unit before their masters are read.
                If Not Me.OutdoorUnits.Any OrElse
                   Not Me.IndoorUnits.Any Then Return False

                ' The outdoor key comes from the typical outdoor unit and the indoor key comes
                ' from the first indoor unit only, so a system with mixed indoor models is judged
                ' by whichever unit is first.
                Dim ouKey As Integer = Me.OutdoorUnits.Typical.Master.Key
                Dim iuKey As Integer = Me.IndoorUnits.FirstOrDefault().Master(False).Key
                Dim lcDetail As FixedDatas.LCDetailData = Nothing

                ' GetLCDetailData fills lcDetail through its ByRef argument and reports whether a
                ' match exists. A failed lookup returns False, and a match returns True only when
                ' SecondBranchKey is 0.
                If Me.GetLCDetailData(lcDetail, ouKey, iuKey) AndAlso lcDetail.SecondBranchKey = 0 Then Return True
            End If
            Return False
        End Get
    End Property


    ''' <summary>
    ''' 冷媒の区分(ROM)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property RefrigerantTypeROM() As RefrigerantTypeKeys
        Get
            Dim ret As RefrigerantTypeKeys = RefrigerantTypeKeys.None

            ' Without a system division, the ROM refrigerant type is None.
            If _systemDivision IsNot Nothing Then ret = _systemDivision.RefrigerantType

            Return ret
        End Get
    End Property

    ''' <summary>
    ''' 選択冷媒の区分
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SelectRefrigerantType() As RefrigerantTypeKeys
        Get
            ' Only IMS and RAC products expose a selected refrigerant, and an unset (None)
            ' selection falls back to the ROM type from the system division. For any other product
            ' the getter returns None, although the setter still stores the value, so switching
            ' Product back to IMS or RAC brings the stored selection back.
            If Me.IsIMS OrElse Me.IsRAC Then
                If _selectRefrigerantType = RefrigerantTypeKeys.None Then
                    Return Me.RefrigerantTypeROM
                End If
                Return _selectRefrigerantType
            End If
            Return RefrigerantTypeKeys.None
        End Get
        Set(ByVal value As RefrigerantTypeKeys)
            _selectRefrigerantType = value
        End Set
    End Property

    ''' <summary>
    ''' PRODUCT（JP Custom PACkageかどうか)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsJPCustomPAC() As Boolean
        Get
            ' The division's flag is converted with CBool. With no division, the system is not a
            ' JP custom PAC.
            Return If(_systemDivision IsNot Nothing, CBool(_systemDivision.IsJPCustomPAC), False)
        End Get
    End Property

    ''' <summary>
    ''' PRODUCT(RAC)かどうか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsRAC() As Boolean
        Get
            Return (Product = ProductEnum.SingleSplit)
        End Get
    End Property

    ''' <summary>
    ''' PRODUCT（IMS)かどうか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsIMS() As Boolean
        Get
            Return (Product = ProductEnum.MultiSplit)
        End Get
    End Property

    ''' <summary>
    ''' PRODUCT（PACTwin, PACQuad,PACTriple)かどうか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property isPAC() As Boolean
        Get
            Return (Product = ProductEnum.PACKAGE)
        End Get
    End Property

    ''' <summary>
    ''' Flex Airカテゴリーの場合
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property isFlexAir() As Boolean
        Get
            ' Reads the _pacCategory field written by the PacCategory setter.
            Return (_pacCategory = PacCategories.FlexAir)
        End Get
    End Property

    ''' <summary>
    ''' 冷媒の区分R32VRF
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property isR32VRF() As Boolean
        Get
            ' Both conditions are required: an R32 division on a non-VRF product returns False,
            ' and so does a VRF product with no division. isR454BVRF below applies the same rule
            ' for R454B.
            If _systemDivision IsNot Nothing AndAlso _systemDivision.RefrigerantType = RefrigerantTypeKeys.R32 AndAlso Me.IsVRF Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' 冷媒の区分R454BVRF
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property isR454BVRF() As Boolean
        Get
            If _systemDivision IsNot Nothing AndAlso _systemDivision.RefrigerantType = RefrigerantTypeKeys.R454B AndAlso Me.IsVRF Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' R32冷媒用のEN378規制に対応するかかどうか
    ''' </summary>
    ''' <param name="room"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NeedCheckEN378Safety(Optional room As Room = Nothing) As Boolean
        ' The checks run in this order. A system that is not an R32 VRF never needs the safety
        ' check. The general EN378 legislation flag forces the check without looking at the room.
        ' Only the toxicity variant goes on to evaluate the room.
        If Me.isR32VRF = False Then Return False
        If Me.LegislCompEN378 Then Return True

        If Me.LegislCompEN378_Tox Then
            ' Without a room, the toxicity branch has no volume to judge and returns False.
            If room Is Nothing Then Return False

            '全屋内ユニットに充填する冷媒量（追加を含む）
            Dim totalCharge As Double = Me.AdditionalChargeAmount(True)

            '[kg]に変換する
            totalCharge = ConvertValue.BaseUnitToUnit(Me.Document.AppConfig.FirstRegiron, CDec(totalCharge), GlobalModule.PhysicalUnit.kg)

            '6kg以下なら安全対策不要
            If totalCharge < 6 Then Return False

            ' Charges below 6 kg have already returned False by this point. The divisor is
            ' computed from the room's area and volume, and a divisor of 0 returns False before
            ' the division, so there is no divide-by-zero.
            Dim density As Double = 0.0
            density = CalcR32RefrigerantInfo.GetRoomDensityCalcVolume(room.Area, room.Volume)

            If density = 0 Then Return False
            Dim roomDensity As Decimal = CDec(totalCharge / density)

            ' The limit is looked up per refrigerant type in the document's properties.
            Dim p As Decimal = CDec(Me.Document.Properties.GetLimitDensity(Me.SystemDivision.RefrigerantType))

            ' For example, 9 kg over a divisor of 30 gives 0.3. The method returns True only if
            ' 0.3 is strictly above the limit; equal to the limit returns False.
            If roomDensity > p Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' カスタムタイプフラグ(JPのLC Branch PAC決定用)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsCustom() As Boolean
        Get
            Return _isCustom
        End Get
        Set(ByVal value As Boolean)
            _isCustom = value
        End Set
    End Property

    ''' <summary>
    ''' Unitの分類
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property UnitClassKey() As FixedDatas.UnitClassKeys
        Get
            ' LCDetailsJP is resolved again on each access. When the key has no entry, the class
            ' is none.
            If Not Me.LCDetailsJP Is Nothing Then
                Return CType(Me.LCDetailsJP.UnitClass, FixedDatas.UnitClassKeys)
            End If
            Return FixedDatas.UnitClassKeys.none
        End Get
    End Property

    Public ReadOnly Property SetNumber() As String
        Get
            ' An LC detail key with no entry yields an empty set number rather than Nothing.
            If Not Me.LCDetailsJP Is Nothing Then
                Return Me.LCDetailsJP.SetNumber
            End If
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' JP用LCDetailKey
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LCDetailsJPKey() As Integer
        Get
            Return Me._lcDetailsJPKey
        End Get
        Set(ByVal value As Integer)
            Me._lcDetailsJPKey = value
        End Set
    End Property

    Public ReadOnly Property LCDetailsJP() As FixedLCDetail_JP
        Get
            ' The key is looked up in FixedDatas.LCDetails_JP on every read, so a change to
            ' LCDetailsJPKey takes effect immediately. A key with no entry gives Nothing.
            If FixedDatas.LCDetails_JP.Contains(Me._lcDetailsJPKey) Then
                Return FixedDatas.LCDetails_JP(Me._lcDetailsJPKey)
            Else
                Return Nothing
            End If
        End Get
    End Property


    ''' <summary>
    ''' Wireless構成用のSetNumber
    ''' </summary>
    Public ReadOnly Property GetSetNumber() As String
        Get
            Dim suffix As String = String.Empty
            ' The suffix depends on LC_UseWireless, and the result is the base set number followed
            ' by that suffix. LCDetailsJP is read three times in this getter, so it has to resolve
            ' to an entry for the current key.
            If Me.LC_UseWireless Then
                suffix = LCDetailsJP.SuffixWireless
            Else
                suffix = LCDetailsJP.SuffixWired
            End If
            Return String.Format("{0}{1}", LCDetailsJP.SetNumber, suffix)
        End Get
    End Property

    Public Property PacCategory() As GlobalModule.PacCategories
        Get
            Return GlobalModule.PacCategories.None
        End Get
        Set(ByVal value As GlobalModule.PacCategories)
            _pacCategory = value
        End Set
    End Property

    ''' <summary>
    ''' IMS組み合せ保持
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IMSCombination() As FixedIMS_Combination
        Get
            Return _imsCombination
        End Get
        Set(ByVal value As FixedIMS_Combination)
            _imsCombination = value
        End Set
    End Property

    Public ReadOnly Property isLargePAC() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>A Large PAC system of LC units; like isLargePAC, never true in this product.</summary>
    Public ReadOnly Property isLargePACLC() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Property LargePACDetail() As FixedLargePACDetail
        Get
            ' The getter clears the stored detail whenever isLargePAC is False, and the setter
            ' ignores values in that state. A detail is therefore kept only while the system is a
            ' Large PAC.
            If Not isLargePAC Then _largePACDetail = Nothing
            Return _largePACDetail
        End Get
        Set(ByVal value As FixedLargePACDetail)
            If isLargePAC Then _largePACDetail = value
        End Set
    End Property

    Public Property LargePACUnits() As SortedList(Of LargePACSysPos, LargePACunit)
        Get
            Return _largePACUnits
        End Get
        Set(ByVal value As SortedList(Of LargePACSysPos, LargePACunit))
            _largePACUnits = value
        End Set
    End Property

    ''' <summary>
    ''' 第１系統の主管長
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PacMainTube_1() As Tube
        Get
            ' The first tube stands for the main tube of the first system. With no tubes, the
            ' getter returns Nothing.
            If _tubes.Count > 0 Then
                Return _tubes.ItemAt(0)
            End If
            Return Nothing
        End Get
        Set(ByVal value As Tube)
            If _tubes.Count > 0 Then
                Dim tube As Tube = Me.Tubes.ItemAt(0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' 第２系統の主管長
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PacMainTube_2() As Tube
        Get
            ' The second tube is returned only when the Large PAC detail has more than one system
            ' and at least two tubes exist. This getter reads _largePACDetail directly, so a
            ' detail has to be present.
            If _largePACDetail.SystemCount > 1 AndAlso _tubes.Count > 1 Then
                Return _tubes.ItemAt(1)
            End If
            Return Nothing
        End Get
        Set(ByVal value As Tube)
            If _largePACDetail.SystemCount > 1 AndAlso _tubes.Count > 1 Then
                Dim tube As Tube = Me.Tubes.ItemAt(1)
            End If
        End Set
    End Property

    ''' <summary>
    ''' 第３系統の主管長
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PacMainTube_3() As Tube
        Get
            ' The third tube requires exactly three systems and at least three tubes.
            If _largePACDetail.SystemCount = 3 AndAlso _tubes.Count > 2 Then
                Return _tubes.ItemAt(2)
            End If
            Return Nothing
        End Get
        Set(ByVal value As Tube)
            If _largePACDetail.SystemCount = 3 AndAlso _tubes.Count > 2 Then
                Dim tube As Tube = Me.Tubes.ItemAt(2)
            End If
        End Set
    End Property

    ''' <summary>
    ''' DX種類
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DxIfType() As DxIFType
        Get
            ' The stored DX type is visible only where SelectableDxRegion allows DX; elsewhere
            ' None is returned. The setter still keeps the value, so it reappears if the region
            ' becomes selectable.
            If SelectableDxRegion() Then
                Return _dxIfType
            End If
            Return DxIFType.None
        End Get
        Set(ByVal value As DxIFType)
            _dxIfType = value
        End Set
    End Property

    ''' <summary>
    ''' 建物同時使用率[%]
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MaximumBuildingDiversity() As Decimal
        Get
            Return _maximumBuildingDiversity
        End Get
        Set(ByVal value As Decimal)
            _maximumBuildingDiversity = value
        End Set
    End Property

    ''' <summary>
    ''' <c>True</c>：建物同時使用率を使う（ShowMcaMocpはコンパクト表示))
    ''' <c>False</c>：建物同時使用率を使わない（ShowMcaMocpは詳細表示))
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsUseMaximumBuildingDiversity() As Boolean
        Get
            Return _isUseMaximumBuildingDiversity
        End Get
        Set(ByVal value As Boolean)
            _isUseMaximumBuildingDiversity = value
        End Set
    End Property

    ''' <summary>
    ''' 一時システムフラグ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsTempTubingSystem() As Boolean
        Get
            Return _isTempTubingSystem
        End Get
    End Property

    ''' <summary>
    ''' HideCADLegend
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HideCADLegend() As Boolean
        Get
            Return _hideCADLegend
        End Get
        Set(ByVal value As Boolean)
            _hideCADLegend = value
        End Set
    End Property

    ''' <summary>
    ''' CAD Manual Page にModel List表示するかどうかフラグ
    ''' </summary>
    Public Property HideCADModelList() As Boolean
        Get
            Return _hideCadModelList
        End Get
        Set(ByVal value As Boolean)
            _hideCadModelList = value
        End Set
    End Property

    ''' <summary>
    ''' Mca/Mocpコンパクト表示するかどうかフラグ
    ''' </summary>
    Public Property ShowMcaMocp() As Boolean
        Get
            Return _showMcaMocp
        End Get
        Set(ByVal value As Boolean)
            _showMcaMocp = value
        End Set
    End Property

    ''' <summary>
    ''' フレックスエアマルチのCAD有無
    ''' </summary>
    Public Property FlexAirMultiDetails() As Boolean
        Get
            Return _flexAirMultiDetails
        End Get
        Set(ByVal value As Boolean)
            _flexAirMultiDetails = value
        End Set
    End Property

    Public Property TempIUCoolSpecialFactor() As Decimal
        Get
            Return _tempIUCoolSpecialFactor
        End Get
        Set(ByVal value As Decimal)
            _tempIUCoolSpecialFactor = value
        End Set
    End Property

    Public Property TempIUHeatSpecialFactor() As Decimal
        Get
            Return _tempIUHeatSpecialFactor
        End Get
        Set(ByVal value As Decimal)
            _tempIUHeatSpecialFactor = value
        End Set
    End Property

    Public Property TempOUCoolSpecialFactor() As Decimal
        Get
            Return _tempOUCoolSpecialFactor
        End Get
        Set(ByVal value As Decimal)
            _tempOUCoolSpecialFactor = value
        End Set
    End Property

    Public Property TempOUHeatSpecialFactor() As Decimal
        Get
            Return _tempOUHeatSpecialFactor
        End Get
        Set(ByVal value As Decimal)
            _tempOUHeatSpecialFactor = value
        End Set
    End Property

    ''' <summary>
    ''' 冷房時における室内ユニットlift up distance の特殊設計条件補正係数 LC
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LiftIUCoolSpecialFactor() As Decimal
        Get
            Return _liftIUCoolSpecialFactor
        End Get
        Set(ByVal value As Decimal)
            _liftIUCoolSpecialFactor = value
        End Set
    End Property

    ''' <summary>
    '''  暖房時における室内ユニットlift up distance の特殊設計条件補正係数 LC
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LiftIUHeatSpecialFactor() As Decimal
        Get
            Return _liftIUHeatSpecialFactor
        End Get
        Set(ByVal value As Decimal)
            _liftIUHeatSpecialFactor = value
        End Set
    End Property

    ''' <summary>
    ''' CME法での安全係数チェック用（外気DB条件のみ）
    ''' </summary>
    ''' <remarks></remarks>
    Public Function CME_SafeFactorEnable(Optional ByVal coolDB As Decimal = -100D) As Boolean
        Dim area As FirstRegionKeys = GetBuildRegionKey()

        If RootConstants.IsSMode AndAlso RootConstants.IsProMode Then
            ' -100 is the sentinel for no argument; in that case the outer design cooling dry-bulb
            ' temperature is used.
            Dim t_Out As Decimal = If(coolDB <> -100D, coolDB, Me.OuterDesignCondition.DB.Cooling)
            ' This check runs only in S mode combined with Pro mode. The loop compares the
            ' temperature against the Decimal values 42.0, 42.1 and so on up to 50.0. It therefore
            ' returns True for a value in that range with at most one decimal place: 43.5 matches,
            ' while 43.55 and 41.9 do not.
            For d As Decimal = 42 To 50 Step 0.1D
                If t_Out = d Then Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' １段に設置する室内ユニットの台数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UnitPerLow() As Integer
        Get
            Return _unitPerLow
        End Get
        Set(ByVal value As Integer)
            _unitPerLow = value
        End Set
    End Property

    ''' <summary>
    ''' 最遠長さ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AutomaticFarthestPipeLength() As Decimal
        Get
            Return _automaticFarthestPipeLength
        End Get
        Set(ByVal value As Decimal)
            _automaticFarthestPipeLength = value
        End Set
    End Property

    ''' <summary>
    ''' 手動の場合の系統長
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ManualMainPipeLength() As Decimal
        Get
            Return _manualMainPipeLength
        End Get
        Set(ByVal value As Decimal)
            _manualMainPipeLength = value
        End Set
    End Property

    ''' <summary>
    ''' 手動の場合の枝管長
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ManualBranchngPipeLength() As Decimal
        Get
            Return _manualBranchngPipeLength
        End Get
        Set(ByVal value As Decimal)
            _manualBranchngPipeLength = value
        End Set
    End Property

    ''' <summary>
    ''' 手動の場合の各ユニット配管長
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ManualIndoorUnitConnectPipeLength() As Decimal
        Get
            Return _manualIndoorUnitConnectPipeLength
        End Get
        Set(ByVal value As Decimal)
            _manualIndoorUnitConnectPipeLength = value
        End Set
    End Property

    ''' <summary>
    ''' 業務用Rタイプの時だけTrue
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property OnlyAutoSizeOutdoorUnit() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Property OutdoorunitAutoSize() As Boolean
        Get
            Return _outdoorunitAutoSize
        End Get
        Set(ByVal value As Boolean)
            _outdoorunitAutoSize = value
        End Set
    End Property

    Public Property HighHeating() As Boolean
        Get
            ' Reading the flag has a side effect: when the governing master is not HighHeatingMode, the
            ' stored flag is reset to False. The assigned set outdoor unit takes precedence
            ' over the first outdoor unit's master. With no outdoor units the stored value is
            ' returned unchanged.
            If OutdoorUnits.Count > 0 Then
                Dim master As FixedOutdoorUnit = OutdoorUnits.First().Master

                If Me.SetOutdoorUnit IsNot Nothing Then master = Me.SetOutdoorUnit
                If master.TypeEnum <> UnitTypeKeys.HighHeatingMode Then Me._highHeating = False

            End If
            Return _highHeating
        End Get
        Set(ByVal value As Boolean)
            _highHeating = value
        End Set
    End Property

    ''' <summary>
    ''' AutoSize OptionDialog
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AutosizeOptionKey() As AutoSizeOptionKey
        Get
            Return _autosizeOptionKey
        End Get
        Set(ByVal value As AutoSizeOptionKey)
            _autosizeOptionKey = value
        End Set
    End Property

    Public Property AutoSizeCapacityRatio() As Decimal
        Get
            Return _autoSizeCapacityRatio
        End Get
        Set(ByVal Value As Decimal)
            _autoSizeCapacityRatio = Value
        End Set
    End Property

    ''' <summary>
    ''' <c>True</c>：自由組み合わせ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FreeCombination() As Boolean
        Get
            Return _freeCombination
        End Get
        Set(ByVal value As Boolean)
            _freeCombination = value
        End Set
    End Property

    ReadOnly Property UseFreePreset() As Boolean
        Get
            ' Without a set outdoor unit, no free preset is used.
            If _setOutdoorUnit Is Nothing Then Return False
            Return _setOutdoorUnit.isFreePresetData
        End Get
    End Property

    Public Property ActiveFloor() As Floor
        Get
            ' An active floor is reported only for a Building structure that has at least one
            ' floor. The setter stores the floor regardless, so the floor reappears once both
            ' conditions hold.
            If FloorStructure = FloorStructureKey.Building AndAlso
               Me.Floors.Any Then
                Return Me._activeFloor
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Floor)
            Me._activeFloor = value
        End Set
    End Property

    Public ReadOnly Property ActiveFloorKey() As Integer
        Get
            ' The key goes through ActiveFloor, so a structure other than Building, or an empty
            ' floor list, gives key 0.
            If Me.ActiveFloor IsNot Nothing Then
                Return Me._activeFloor.Key
            Else
                Return 0
            End If
        End Get
    End Property

    Public Property FloorStructure() As FloorStructureKey
        Get
            Return _floorStructure
        End Get
        Set(ByVal value As FloorStructureKey)
            _floorStructure = value
        End Set
    End Property

    ''' <summary>
    ''' BaseLayerKeyをActiveFloorKeyのKeyに変換する。
    ''' </summary>
    ''' <param name="baseLayerKey"></param>
    ''' <returns></returns>
    ''' 
    ''' <remarks></remarks>
    Public Function ConvertToActiveFloorLayerKey(baseLayerKey As Integer) As Integer
        ' With no active floor the key is 0, so the result is just the base key reduced below
        ' 1000.
        Return Me.ConvertToFloorLayerKey(baseLayerKey, Me.ActiveFloorKey)
    End Function

    Public Function ConvertToFloorLayerKey(baseLayerKey As Integer, floorKey As Integer) As Integer
        ' A layer key is encoded as floor times 1000 plus the base key. A key of 1000 or more is
        ' first cut back to its base part, so passing an already floor-specific key replaces its
        ' floor: 2005 on floor 3 becomes 5 and then 3005. A negative key is left as it is.
        If baseLayerKey >= 1000 Then baseLayerKey = baseLayerKey Mod 1000
        Return floorKey * 1000 + baseLayerKey
    End Function

    ''' <summary>
    ''' Total EER Cal Tmp (Cell A)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EER_A() As Decimal
        Get
            Return _eerA
        End Get
        Set(ByVal value As Decimal)
            _eerA = value
        End Set
    End Property

End Class
