' Builds the rows shown in the unit property grid for systems that carry an IMS combination,
' returning them as a list of UnitProperties. The shape-based GetDataSourceIMS first refreshes the
' shared unit-text fields from the active document's unit setting and the resource table. It then
' chooses an overload by the object type of the shape's Tag. The outdoor-unit overload reads those
' shared fields, so calling it directly relies on them having been filled by an earlier call. That
' overload combines four sources into section, summary and detail rows: the system's IMS
' combination, the IMS property row matching it, the fixed outdoor unit model, and the tubes
' attached to the unit's drawing shape.
Partial Public Class UnitPropertiesCreator
    ''' <summary>
    ''' Contains the logic used to create and populate the DataSource to be used in the Unit and Component Property grids.
    ''' </summary>
    Partial Private Class DataSourceCreator

#Region "Member"
#End Region

#Region "IMSDataSource"
        ''' <summary>
        ''' Entry point from a drawing shape. Every shape-based call overwrites the shared unit-text
        ''' fields before dispatching, so the overloads always format against the document's current
        ''' unit choices.
        ''' </summary>
        Public Function GetDataSourceIMS(sp As Belnedex.DrawingObjects.SdoShape, activeSystem As TubingSystem) As List(Of UnitProperties)

            ' The overloads read _unitSetting for every BaseUnitToUnit and BaseUnitToUnitText
            ' conversion, so it must be assigned before either overload runs.
            _unitSetting = activeSystem.Document.UnitSetting
            _temperatureUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Temperature, False)
            _lengthUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Length, False)
            _diameterUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Diameter, False)
            _capacityUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity, False)
            _weightUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Weight, False)
            _AirFlowUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.AirFlow, False)
            _pressureUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Pressure, False)
            ' These four unit texts come from fixed resource keys rather than from the unit
            ' setting, so they stay the same whatever units the user has chosen.
            _horsepowerUnit = _resourceUtilInstance.GetString("D0014F0033")
            _fixedUnitPa = _resourceUtilInstance.GetString("D0005F0141")
            _ampereUnit = _resourceUtilInstance.GetString("D0037F0009")
            _fixedUnitkW = _resourceUtilInstance.GetString("D0019F0040")
            ' The DirectCast in each case relies on GetObjectType reporting a type that matches
            ' the Tag's runtime class; a mismatch would throw InvalidCastException.
            Select Case GlobalModule.GetObjectType(sp.Tag)
                Case ObjectTypeKeys.室外機
                    Dim ou = DirectCast(sp.Tag, OutdoorUnit)
                    Return GetDataSourceIMS(ou, activeSystem)
                Case ObjectTypeKeys.室内機
                    Dim iu = DirectCast(sp.Tag, IndoorUnit)
                    Return GetDataSourceIMS(iu, activeSystem)
                Case Else
                    ' Any other object type, such as a tube or a note, gets an empty list rather
                    ' than Nothing, so callers can bind the result without a null check.
                    Return New List(Of UnitProperties)
            End Select
        End Function

        ''' <summary>IMS用</summary>
        Public Function GetDataSourceIMS(ou As OutdoorUnit, activeSystem As TubingSystem) As List(Of UnitProperties)
            ' Builds the outdoor-unit grid from the active system's IMS combination. It returns an
            ' empty list when the system has no combination, when no IMS property row matches the
            ' combination's outdoor unit key, or in simple mode.
            Dim _OutdoorUnit = ou
            ' Every early exit and the simple-mode path return this same list, so the result is
            ' never Nothing, only possibly empty.
            Dim propList As New List(Of UnitProperties)
            Dim ImsCombi = activeSystem.IMSCombination
            If ImsCombi Is Nothing Then Return propList

            ' The IMS property row is matched on the combination's outdoor key; if several rows
            ' share the key, FirstOrDefault takes the first one in table order.
            Dim idm_ou = FixedDatas.IMS_OuProperties.Where(
                Function(_flp)
                    Return _flp.UnitKey = ImsCombi.OutdoorKey
                End Function).FirstOrDefault
            If idm_ou Is Nothing Then Return propList

            Dim strCaption As String = String.Empty
            Dim _MergedOuUnit As FixedOutdoorUnit
            ' The system must hold at least one outdoor unit: First throws
            ' InvalidOperationException on an empty sequence. This unit supplies the master model,
            ' the anti-corrosion choice and the document used for pipe texts.
            Dim FirstOudoorUnit As OutdoorUnit = activeSystem.OutdoorUnits.First

            'Static Data
            If activeSystem.SetOutdoorUnit Is Nothing Then
                ' An explicitly set outdoor unit on the system takes precedence; otherwise the
                ' master of the first outdoor unit supplies the model data used below.
                _MergedOuUnit = FirstOudoorUnit.Master
            Else
                _MergedOuUnit = activeSystem.SetOutdoorUnit
            End If

            'default for other types of OU
            Dim fup As FixedOutdoorUnitProperty2 = FixedDatas.OutdoorUnitProperties2.Where(Function(fop) fop.OutdoorUnitKey = _MergedOuUnit.Key).FirstOrDefault
            If fup Is Nothing Then
                '該当する機種名が見つからなかったときに、'未選択'が選択されたことにする
                fup = New FixedOutdoorUnitProperty2(New FixedOutdoorUnitProperties2(New List(Of DataSet)), 1)
            End If

            ' These two texts are used as parenthesised suffixes on the rated capacity and
            ' labelling captions. The same keys are reused as child captions for the sound and
            ' temperature rows further down.
            Dim strLowNoise50 As String = _resourceUtilInstance.GetString("D0045F0026")
            Dim strLowNoise60 As String = _resourceUtilInstance.GetString("D0045F0027")

            ' The whole grid is built only outside simple mode; in simple mode the method returns
            ' the empty list.
            If Not RootConstants.IsSimpleMode Then
                '能力（冷/暖）
                strCaption = _resourceUtilInstance.GetString("D0001F0235")

                ' The first constructor argument is 0 for section rows, which carry an empty
                ' value, 1 for summary rows and 2 for the detail rows listed under them.
                propList.Add(New UnitProperties(0, strCaption, "", 1, True))
                ' Capacity is converted from the base unit and rounded to two decimals before it
                ' becomes text; for example, 12.3456 becomes 12.35. The cool and heat strings are
                ' reused in the "cool / heat" summary and in both child rows, so all of them show
                ' identical numbers.
                Dim capacityCool = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, ImsCombi.CoolCapacity), 2))
                Dim capacityHeat = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, ImsCombi.HeatCapacity), 2))
                strCaption = _resourceUtilInstance.GetString("D0001F0334")
                propList.Add(New UnitProperties(1, strCaption, String.Format("{0} / {1}", capacityCool, capacityHeat), 1, True))
                strCaption = _resourceUtilInstance.GetString("D0019F0039")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(capacityCool, _capacityUnit), 0, True))
                strCaption = _resourceUtilInstance.GetString("D0019F0041")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(capacityHeat, _capacityUnit), 2, True))


                '能力インデックス
                strCaption = _resourceUtilInstance.GetString("D0033F0023")
                ' This summary row shows the unit type from the IMS property row. The cool / heat
                ' input figures follow it in a separate row.
                propList.Add(New UnitProperties(1, strCaption, idm_ou.UnitType, 1, True))
                ' The inputs are divided by 1000 and then converted as a Capacity quantity; for
                ' example, 3500 becomes 3.5 before unit conversion and rounding. These strings are
                ' shown again, with the capacity unit, in the electrical capacity rows.
                Dim CapChangeCool = Convert.ToDouble(ImsCombi.CoolInput) / 1000
                Dim CapChangeHeat = Convert.ToDouble(ImsCombi.HeatInput) / 1000
                Dim CapChangeCool_kW = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, CapChangeCool), 2))
                Dim CapChangeHeat_kW = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, CapChangeHeat), 2))
                strCaption = _resourceUtilInstance.GetString("D0001F0339")
                propList.Add(New UnitProperties(1, strCaption, String.Format("{0} / {1}", CapChangeCool_kW, CapChangeHeat_kW), 1, True))

                '電気品箱
                strCaption = _resourceUtilInstance.GetString("D0001F0340")
                ' The electrical box caption comes from the merged fixed outdoor unit, not from
                ' the IMS combination.
                propList.Add(New UnitProperties(2, strCaption, _MergedOuUnit.ErectricalCaptionOU, 0, True))

                '運転電流（冷/暖）
                strCaption = _resourceUtilInstance.GetString("D0001F0342")
                ' The currents are passed to getCombineValueAndUnitText unconverted and unrounded,
                ' with the fixed ampere text as their unit.
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(ImsCombi.CoolCurrent, _ampereUnit), 0, True))
                strCaption = _resourceUtilInstance.GetString("D0001F0343")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(ImsCombi.HeatCurrent, _ampereUnit), 0, True))

                '電気容量（冷/暖）
                strCaption = _resourceUtilInstance.GetString("D0001F0344")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(CapChangeCool_kW, _capacityUnit), 0, True))
                strCaption = _resourceUtilInstance.GetString("D0001F0345")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(CapChangeHeat_kW, _capacityUnit), 0, True))

                '冷房成績係数
                strCaption = _resourceUtilInstance.GetString("D0001F0348")
                ' The efficiency figures EER, SEER, COP and SCOP are shown without a unit and are
                ' not rounded by this method.
                propList.Add(New UnitProperties(2, strCaption, getNumericValueText(ImsCombi.EER), 0, True))

                '年間冷房負荷
                strCaption = _resourceUtilInstance.GetString("D0001F1002")
                propList.Add(New UnitProperties(2, strCaption, getNumericValueText(ImsCombi.SEER), 0, True))

                '定格冷房能力
                strCaption = String.Concat(_resourceUtilInstance.GetString("D0001F1001"), " (", strLowNoise50, ")")
                propList.Add(New UnitProperties(2, strCaption, getNumericValueText(ImsCombi.PdesignCool), 0, True))

                'エネルギー効率ラベリング
                strCaption = String.Concat(_resourceUtilInstance.GetString("D0001F1004"), " (", strLowNoise50, ")")
                ' The energy class is shown as stored in the combination, with no numeric
                ' formatting.
                propList.Add(New UnitProperties(2, strCaption, ImsCombi.ClassCool, 0, True))

                '冷房運転時効率
                strCaption = _resourceUtilInstance.GetString("D0001F0349")
                propList.Add(New UnitProperties(2, strCaption, getNumericValueText(ImsCombi.COP), 0, True))

                '年間期節電消費電力
                strCaption = _resourceUtilInstance.GetString("D0001F1005")
                propList.Add(New UnitProperties(2, strCaption, getNumericValueText(ImsCombi.SCOP), 0, True))

                '定格暖房能力
                strCaption = String.Concat(_resourceUtilInstance.GetString("D0001F1001"), " (", strLowNoise60, ")")
                propList.Add(New UnitProperties(2, strCaption, getNumericValueText(ImsCombi.PdesignHeat), 0, True))

                'エネルギー効率ラベリング
                strCaption = String.Concat(_resourceUtilInstance.GetString("D0001F1004"), " (", strLowNoise60, ")")
                propList.Add(New UnitProperties(2, strCaption, ImsCombi.ClassHeat, 0, True))

                '始動電流
                strCaption = _resourceUtilInstance.GetString("D0001F0350")
                ' The starting current comes from the IMS property row rather than the
                ' combination, and it has no unit appended.
                propList.Add(New UnitProperties(2, strCaption, idm_ou.StartingCurrent, 2, True))

                '製品仕様
                strCaption = _resourceUtilInstance.GetString("D0001F0221")

                ' A second section row with an empty value opens the product specification block.
                propList.Add(New UnitProperties(0, strCaption, "", 1, True))


                Dim strAntiCorrosion As String = String.Empty
                ' The model name shown depends on the anti-corrosion setting of the first outdoor
                ' unit, even when the merged model came from the system's set outdoor unit.
                strAntiCorrosion = _MergedOuUnit.ModelName(FirstOudoorUnit.AntiCorrosion)

                '耐腐食性
                strCaption = _resourceUtilInstance.GetString("D0001F0332")
                propList.Add(New UnitProperties(1, strCaption, strAntiCorrosion, 0, True))

                '概要
                strCaption = _resourceUtilInstance.GetString("D0050F0009")
                propList.Add(New UnitProperties(1, strCaption, idm_ou.Description, 0, True))

                '地域呼称
                strCaption = _resourceUtilInstance.GetString("D0001F0333")
                propList.Add(New UnitProperties(1, strCaption, idm_ou.RegionCode, 0, True))

                '梱包サイズ（D/W/H）
                Dim PackingDepth = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Diameter, idm_ou.PackingDepth), 1))
                Dim PackingWidth = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Diameter, idm_ou.PackingWidth), 1))
                Dim PackingHeight = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Diameter, idm_ou.PackingHeight), 1))
                strCaption = _resourceUtilInstance.GetString("D0001F0351")
                ' The summary row joins depth, width and height in D / W / H order. The last child
                ' row passes 2 as its fourth argument, as do the last children of several other
                ' groups.
                propList.Add(New UnitProperties(1, strCaption, String.Format("{0} / {1} / {2}", PackingDepth, PackingWidth, PackingHeight), 1, True))
                strCaption = _resourceUtilInstance.GetString("D0001F0352")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(PackingDepth, _diameterUnit), 0, True))
                strCaption = _resourceUtilInstance.GetString("D0001F0353")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(PackingWidth, _diameterUnit), 0, True))
                strCaption = _resourceUtilInstance.GetString("D0001F0354")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(PackingHeight, _diameterUnit), 2, True))

                '据付サイズ（D/W/H）
                Dim UnitDepth = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Diameter, idm_ou.UnitDepth), 1))
                Dim UnitWidth = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Diameter, idm_ou.UnitWidth), 1))
                Dim UnitHeight = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Diameter, idm_ou.UnitHeight), 1))
                strCaption = _resourceUtilInstance.GetString("D0001F0355")
                propList.Add(New UnitProperties(1, strCaption, String.Format("{0} / {1} / {2}", UnitDepth, UnitWidth, UnitHeight), 1, True))
                strCaption = _resourceUtilInstance.GetString("D0001F0352")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(UnitDepth, _diameterUnit), 0, True))
                strCaption = _resourceUtilInstance.GetString("D0001F0353")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(UnitWidth, _diameterUnit), 0, True))
                strCaption = _resourceUtilInstance.GetString("D0001F0354")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(UnitHeight, _diameterUnit), 2, True))

                '質量（梱包）
                Dim _WeightPacking = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Weight, idm_ou.WeightPacking), 1))
                strCaption = _resourceUtilInstance.GetString("D0001F0359")
                propList.Add(New UnitProperties(1, strCaption, getCombineValueAndUnitText(_WeightPacking, _weightUnit), 1, True))

                '質量（据付）
                Dim _WeightUnitValue = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Weight, idm_ou.WeightUnit), 1))
                strCaption = _resourceUtilInstance.GetString("D0001F0361")
                propList.Add(New UnitProperties(1, strCaption, getCombineValueAndUnitText(_WeightUnitValue, _weightUnit), 1, True))

                '本体外装色
                strCaption = _resourceUtilInstance.GetString("D0007F0006")
                propList.Add(New UnitProperties(1, strCaption, idm_ou.Color, 1, True))

                '圧縮機モータ
                strCaption = _resourceUtilInstance.GetString("D0001F0363")
                ' The summary shows CompMotor raw. The capacity child below appends the fixed kW
                ' text to the same CompMotor value.
                propList.Add(New UnitProperties(1, strCaption, idm_ou.CompMotor, 1, True))
                '圧縮機表示
                strCaption = _resourceUtilInstance.GetString("D0033F0011")
                propList.Add(New UnitProperties(2, strCaption, idm_ou.CompType, 0, True))
                '容量
                strCaption = _resourceUtilInstance.GetString("D0001F0364")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(idm_ou.CompMotor, _fixedUnitkW), 2, True))

                'ファンモータ
                Dim FanAir = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.AirFlow, idm_ou.FanAir), 0))
                strCaption = _resourceUtilInstance.GetString("D0001F0365")
                propList.Add(New UnitProperties(1, strCaption, String.Format("{0} / {1}", idm_ou.FanMotor, FanAir), 1, True))
                '運転モード
                strCaption = _resourceUtilInstance.GetString("D0033F0011")
                propList.Add(New UnitProperties(2, strCaption, idm_ou.FanType, 0, True))
                '容量
                strCaption = _resourceUtilInstance.GetString("D0001F0364")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(idm_ou.FanMotor, _fixedUnitkW), 0, True))

                '風量（排気最大）
                strCaption = _resourceUtilInstance.GetString("D0001F0367")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(FanAir, _AirFlowUnit), 2, True))

                '熱交換器
                strCaption = _resourceUtilInstance.GetString("D0001F0368")
                propList.Add(New UnitProperties(1, strCaption, idm_ou.HeatExchanger, 1, True))

                ' The refrigerant name is looked up in Region_ModelEnums by the merged unit's
                ' division refrigerant type. The initial charge is converted as a weight and
                ' rounded to three decimals.
                Dim _refrigerantKind As String = FixedDatas.Region_ModelEnums(_MergedOuUnit.Division.RefrigerantType).SystemModelShort
                Dim _refrigerantAmount = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Weight, _MergedOuUnit.InitialRefrigerant), 3))

                '冷媒（種類/初期充填量）
                strCaption = _resourceUtilInstance.GetString("D0050F0015")
                propList.Add(New UnitProperties(1, strCaption, String.Format("{0} / {1}", _refrigerantKind, _refrigerantAmount), 1, True))
                '種類
                strCaption = _resourceUtilInstance.GetString("D0033F0011")
                propList.Add(New UnitProperties(2, strCaption, _refrigerantKind, 0, True))
                '初期充填量
                strCaption = _resourceUtilInstance.GetString("D0001F0369")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(_refrigerantAmount, _weightUnit), 2, True))

                '高圧圧力スイッチのセット
                strCaption = _resourceUtilInstance.GetString("D0001F0370")
                propList.Add(New UnitProperties(1, strCaption, idm_ou.HighPressureSwitch, 1, True))

                '電配片
                strCaption = _resourceUtilInstance.GetString("D0017F0012")
                ' The wiring group row carries no value. Each child caption is formed by inserting
                ' a length text into the same resource format string.
                propList.Add(New UnitProperties(1, strCaption, String.Empty, 1, True))
                '適応電線長1000m
                strCaption = String.Format(_resourceUtilInstance.GetString("D0001F0374"), "1000m")
                propList.Add(New UnitProperties(2, strCaption, idm_ou.Wiring1000, 0, True))
                '適応電線長2000m
                strCaption = String.Format(_resourceUtilInstance.GetString("D0001F0374"), "2000m")
                propList.Add(New UnitProperties(2, strCaption, idm_ou.Wiring2000, 2, True))

                'ガス管NO
                Dim tGNo() As String = {"A", "B", "C", "D", "E"} 'GNo(i)="A", GNo(j)="B", ...

                '適応冷媒管(Φ，気(ガス)側Φ, 液側Φ別々)
                Dim tDiaG As Tube() = New Tube(5) {}
                Dim tLNG As String() = New String(5) {}
                Dim tLNL As String() = New String(5) {}


                ' Only the first six function points are inspected. A slot is filled only when its
                ' point's Tag is a Tube; otherwise the pipe-size texts in that slot stay Nothing.
                For j As Integer = 0 To 5
                    If j <= DirectCast(_OutdoorUnit.Shape, Belnedex.DrawingObjects.SdoShape).FunctionPoints.Count - 1 AndAlso DirectCast(_OutdoorUnit.Shape, Belnedex.DrawingObjects.SdoShape).FunctionPoints(j).Tag IsNot Nothing AndAlso TypeOf DirectCast(_OutdoorUnit.Shape, Belnedex.DrawingObjects.SdoShape).FunctionPoints(j).Tag Is Tube Then
                        '冷媒管
                        tDiaG(j) = CType(DirectCast(_OutdoorUnit.Shape, Belnedex.DrawingObjects.SdoShape).FunctionPoints(j).Tag, Tube)
                        ' Gas and liquid pipe texts are formatted through the first outdoor unit's
                        ' document, so they follow that document's diameter settings.
                        tLNG(j) = FixedDatas.GetPipeDiameterText(FirstOudoorUnit.Document, tDiaG(j).GetPipeSize.Gaz, True)
                        tLNL(j) = FixedDatas.GetPipeDiameterText(FirstOudoorUnit.Document, tDiaG(j).GetPipeSize.Liquid, True)
                    Else
                        tDiaG(j) = Nothing
                    End If
                Next j

                '複数冷媒管
                Dim tLnGL As String = ""

                Dim inFlag As Boolean = False
                ' This loop runs over every function point, whether or not it holds a tube. In VB,
                ' & treats a Nothing string as empty, so a point without a tube contributes " / ".
                For j As Integer = 0 To DirectCast(_OutdoorUnit.Shape, Belnedex.DrawingObjects.SdoShape).FunctionPoints.Count - 1
                    ' inFlag adds the ", " separator before each entry except the first. For
                    ' example, two tube points with texts g1/l1 and g2/l2 give "g1 / l1, g2 / l2".
                    If inFlag = True Then
                        tLnGL = tLnGL & ", "
                        inFlag = False
                    End If
                    tLnGL = tLnGL & tLNG(j) & " / " & tLNL(j)
                    inFlag = True
                Next j

                '適応冷媒管(Φ，気(ガス)側Φ-液側Φ混合)
                strCaption = _resourceUtilInstance.GetString("D0044F0029")
                propList.Add(New UnitProperties(1, strCaption, tLnGL, 1, True))

                '冷媒接続管気側
                strCaption = _resourceUtilInstance.GetString("D0001F0375")
                propList.Add(New UnitProperties(2, strCaption, idm_ou.GasConnect, 0, True))
                ' One gas row is added per function point, captioned with the resource text plus
                ' the matching letter from tGNo.
                For j As Integer = 0 To DirectCast(_OutdoorUnit.Shape, Belnedex.DrawingObjects.SdoShape).FunctionPoints.Count - 1
                    '適応冷媒管(Φ，気(ガス)側Φ)
                    strCaption = _resourceUtilInstance.GetString("D0001F0376") + " " + tGNo(j)
                    propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(tLNG(j), _diameterUnit), 0, True))
                Next j
                '冷媒接続管液側
                strCaption = _resourceUtilInstance.GetString("D0001F0379")
                propList.Add(New UnitProperties(2, strCaption, idm_ou.LiquidConnect, 0, True))
                ' The liquid rows repeat the same per-point pattern with the liquid texts and
                ' captions.
                For j As Integer = 0 To DirectCast(_OutdoorUnit.Shape, Belnedex.DrawingObjects.SdoShape).FunctionPoints.Count - 1
                    '適応冷媒管(Φ，液側Φ)
                    strCaption = _resourceUtilInstance.GetString("D0001F0380") + " " + tGNo(j)
                    propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(tLNL(j), _diameterUnit), 0, True))
                Next j

                '追加冷媒充填量(kg/m)
                Dim _MinLengthperUnit As String = _unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Length, _MergedOuUnit.MinLengthperUnit, False, False)
                strCaption = _resourceUtilInstance.GetString("D0001F1007")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(_MinLengthperUnit, _lengthUnit), 2, True))

                '室内機限度台数
                Dim _MaxLengthperUnit As String = _unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Length, _MergedOuUnit.MaxLengthperUnit, False, False)
                strCaption = _resourceUtilInstance.GetString("D0001F1008")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(_MaxLengthperUnit, _lengthUnit), 2, True))

                '室内外高低差限度
                Dim _MaxTotalLength As String = _unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Length, _MergedOuUnit.MaxTotalLength, False, False)
                strCaption = _resourceUtilInstance.GetString("D0001F1009")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(_MaxTotalLength, _lengthUnit), 0, True))

                '運転音(dB)
                Dim PressureCool = idm_ou.PressureCool
                Dim PressureHeat = idm_ou.PressureHeat
                strCaption = _resourceUtilInstance.GetString("D0001F0398")
                propList.Add(New UnitProperties(1, strCaption, String.Format("{0} / {1}", PressureCool, PressureHeat), 1, True))
                strCaption = _resourceUtilInstance.GetString("D0045F0026")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(PressureCool, _decibelUnit), 0, True))
                strCaption = _resourceUtilInstance.GetString("D0005F0151")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(PressureHeat, _decibelUnit), 2, True))

                '無情運転音(dB) => 標準運転音
                Dim PowerCool = idm_ou.PowerCool
                Dim PowerHeat = idm_ou.PowerHeat
                strCaption = _resourceUtilInstance.GetString("D0001F0400")
                propList.Add(New UnitProperties(1, strCaption, String.Format("{0} / {1}", idm_ou.PowerCool, idm_ou.PowerHeat), 1, True))
                strCaption = _resourceUtilInstance.GetString("D0045F0026")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(PowerCool, _decibelUnit), 0, True))
                strCaption = _resourceUtilInstance.GetString("D0005F0151")
                propList.Add(New UnitProperties(2, strCaption, getCombineValueAndUnitText(PowerHeat, _decibelUnit), 2, True))
                '使用可能外気温度(℃)
                Dim tempmin_Cool As String = String.Empty
                Dim tempmax_Cool As String = String.Empty
                Dim tempmin_Heat As String = String.Empty
                Dim tempmax_Heat As String = String.Empty
                ' After each True return, the method reads _tempmin and _tempmax as they stand
                ' following that call. When a lookup returns False, that mode's texts stay empty.
                Dim _tempmin As Decimal = 0
                Dim _tempmax As Decimal = 0
                ' For example, if the cooling lookup fails and the heating texts come out as -20
                ' and 24, the summary reads " -  / -20 - 24".
                If GetTempMinMax(UnitPropertiesCreator.OperatingTemperatures.Cooling, _MergedOuUnit, _tempmin, _tempmax) Then
                    tempmin_Cool = activeSystem.Document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temperature, _tempmin, False, False)
                    tempmax_Cool = activeSystem.Document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temperature, _tempmax, False, False)
                End If
                If GetTempMinMax(UnitPropertiesCreator.OperatingTemperatures.Heating, _MergedOuUnit, _tempmin, _tempmax) Then
                    tempmin_Heat = activeSystem.Document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temperature, _tempmin, False, False)
                    tempmax_Heat = activeSystem.Document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temperature, _tempmax, False, False)
                End If
                strCaption = _resourceUtilInstance.GetString("D0001F0403")
                ' The summary joins min - max for cooling and heating. The child rows repeat each
                ' range with "to", then list each bound separately with the temperature unit.
                propList.Add(New UnitProperties(1, strCaption, String.Format("{0} - {1} / {2} - {3}", tempmin_Cool, tempmax_Cool, tempmin_Heat, tempmax_Heat), 1, True))

                strCaption = _resourceUtilInstance.GetString("D0045F0026")
                propList.Add(New UnitProperties(2, strCaption, String.Format("{0} to {1}", tempmin_Cool, tempmax_Cool), 0, True))
                strCaption = _resourceUtilInstance.GetString("D0045F0027")
                propList.Add(New UnitProperties(2, strCaption, String.Format("{0} to {1}", tempmin_Heat, tempmax_Heat), 0, True))

                '冷房時下限値
                strCaption = _resourceUtilInstance.GetString("D0001F0404")
                propList.Add(New UnitProperties(2, strCaption, String.Format("{0} {1}", tempmin_Cool, _temperatureUnit), 0, True))

                '冷房時上限値
                strCaption = _resourceUtilInstance.GetString("D0001F0405")
                propList.Add(New UnitProperties(2, strCaption, String.Format("{0} {1}", tempmax_Cool, _temperatureUnit), 0, True))

                '暖房時下限値
                strCaption = _resourceUtilInstance.GetString("D0001F0406")
                propList.Add(New UnitProperties(2, strCaption, String.Format("{0} {1}", tempmin_Heat, _temperatureUnit), 0, True))

                '暖房時の上限
                strCaption = _resourceUtilInstance.GetString("D0001F0407")
                ' The last temperature child passes 3 as its fourth argument, unlike the 2 used to
                ' end the earlier groups.
                propList.Add(New UnitProperties(2, strCaption, String.Format("{0} {1}", tempmax_Heat, _temperatureUnit), 3, True))

                '機種内容コード
                strCaption = _resourceUtilInstance.GetString("D0001F0414")
                propList.Add(New UnitProperties(1, strCaption, idm_ou.NoUnits, 1, True))

                'シリーズ名
                strCaption = _resourceUtilInstance.GetString("D0001F0415")
                ' The series row is the last row added and passes 4 as its fourth argument.
                propList.Add(New UnitProperties(1, strCaption, idm_ou.Series, 4, True))
            End If
            ' Outside simple mode this returns the full row list; in simple mode, the empty list
            ' created at the start.
            Return propList
        End Function
#End Region

    End Class

End Class
