' Builds the list of display rows for an indoor unit that belongs to a system with an IMS
' combination, plus small helpers for adding rows and formatting or choosing values.
' GetDataSourceIMS returns an empty list unless the system has an IMS combination, the unit's
' first input item names a known FixedIMS_IuProperty record, and that first item is a Tube. It
' then turns that record into rows with localized labels, using the shared _resourceUtilInstance,
' _unitSetting and the unit-text fields. Grouped rows follow one layout: a level-0 row with status
' 1 opens the group, level-1 rows follow, and the last of them carries status 2. In simple mode
' only the high-airflow row is produced. The Reflection import serves GetConcatWords, which reads
' a property by its name.
Imports System.Reflection
Partial Public Class UnitPropertiesCreator

    Partial Private Class DataSourceCreator


        ''' <summary>
        ''' Every early exit returns the same empty list, so callers can always iterate the result
        ''' without a null check.
        ''' </summary>
        Public Function GetDataSourceIMS(iu As IndoorUnit,
                                         activeSystem As TubingSystem) As List(Of UnitProperties)
            Dim ret As List(Of UnitProperties) = New List(Of UnitProperties)

            ' IMS結合があるか確認
            If activeSystem.IMSCombination Is Nothing Then
                Return ret
            End If

            ' This check must stay ahead of the FixedIMS_IuProperty lookup below, because that
            ' query indexes InItems(0) and would fail on a unit with no input items.
            If iu.InItems.Count < 1 Then
                Return ret
            End If

            ' IMS結合情報を確認
            Dim IMS_IuProperty As FixedIMS_IuProperty = (From prop In FixedDatas.IMS_IuProperties
                                                             Where prop.MainUnit = iu.InItems(0).Product.ItemName).FirstOrDefault
            ' FirstOrDefault yields Nothing when no record's MainUnit equals the first item's
            ' product name, and the unit then gets no rows at all.
            If IMS_IuProperty Is Nothing Then
                Return ret
            End If

            ' 屋内機チューブを取得(RP選択で使用)
            ' 先頭のチューブを取得
            Dim iuTube As Tube = Nothing
            ' The count test is already guaranteed by the earlier guard, so the type test is what
            ' decides. If the first item is not a Tube, the method returns empty, even in simple
            ' mode where the tube is never read.
            If (iu.InItems.Count >= 1) AndAlso (TypeOf (iu.InItems(0)) Is Tube) Then
                iuTube = CType(iu.InItems(0), Tube)
            End If
            If iuTube Is Nothing Then
                Return ret
            End If

            ' Assigned only in the non-simple branch. It stays empty in simple mode.
            Dim PhaseName As String = String.Empty

            ' 固定部分のMainUnitを含むレコードを取得
            Dim indoorUnitItem = iu.Master(False)

            Dim indoorUnit2 As FixedIndoorUnitProperty2 = (From prop In FixedDatas.IndoorUnitProperties2
                                                               Where prop.IndoorUnitKey = indoorUnitItem.Key).FirstOrDefault()
            ' After this fallback indoorUnit2 is never Nothing. It then holds a property object
            ' built over an empty list of data sets.
            If indoorUnit2 Is Nothing Then
                indoorUnit2 = New FixedIndoorUnitProperty2(New FixedIndoorUnitProperties2(New List(Of DataSet)()), 1)
            End If

            ' 多言語ID設定
            ' 2021.03.12 #13183
            ' #002 2019.01.29 メッセージ変更
            Dim mlid_y263 As String = _resourceUtilInstance.GetString("D0045F0026")

            Dim mlid_y264 As String = _resourceUtilInstance.GetString("D0045F0027")
            ' 2021.03.17 #14853
            If Not RootConstants.IsSimpleMode Then
                PhaseName = _resourceUtilInstance.GetString("D0001F0332")
                ' D0001F0332    相数
                ret.Add(New UnitProperties(0, PhaseName, indoorUnitItem.ModelName, 0))

                Dim MarketClassName As String = _resourceUtilInstance.GetString("D0050F0009")
                ' D0050F0009 市場クラス 
                ret.Add(New UnitProperties(0, MarketClassName, indoorUnitItem.Division.TypeName, 0))
                Dim CapacityClassName As String = _resourceUtilInstance.GetString("D0005F0020")
                ' D0005F0020 容量クラス
                ret.Add(New UnitProperties(0, CapacityClassName, CStr(indoorUnitItem.CapacityRank), 0))

                Dim indoorUnitModelName As String = _resourceUtilInstance.GetString("D0001F0424")
                ' D0001F0424    屋内機MODEL名
                ret.Add(New UnitProperties(0, indoorUnitModelName, IMS_IuProperty.MainUnit, 1))

                Dim OutdoorMainModel As String = _resourceUtilInstance.GetString("D0001F0425")
                ' D0001F0425    屋内機
                ret.Add(New UnitProperties(1, OutdoorMainModel, IMS_IuProperty.MainUnit, 0))


                Dim IMSpanelModelName As String = _resourceUtilInstance.GetString("D0001F0426")
                ' D0001F0426    パネル型式
                ret.Add(New UnitProperties(1, IMSpanelModelName, IMS_IuProperty.PanelModel, 0))

                Dim panelColor As String = _resourceUtilInstance.GetString("D0001F0427")
                ' D0001F0427    パネル色
                ret.Add(New UnitProperties(1, panelColor, IMS_IuProperty.PanelColor, 2))


                ' Each dimension is converted with the Diameter unit type, then rounded to one
                ' decimal and turned into text. Math.Round uses round-half-to-even by default, so
                ' a converted 0.25 shows as 0.2 and 0.35 as 0.4.
                Dim _H As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Diameter, IMS_IuProperty.Height), 1))
                Dim _W As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Diameter, IMS_IuProperty.Width), 1))
                Dim _D As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Diameter, IMS_IuProperty.Depth), 1))

                Dim _PH As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Diameter, IMS_IuProperty.PanelHeight), 1))
                Dim _PW As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Diameter, IMS_IuProperty.PanelWidth), 1))
                Dim _PD As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Diameter, IMS_IuProperty.PanelDepth), 1))

                Dim strSize1 As String = _resourceUtilInstance.GetString("D0001F0428")
                ' D0001F0428   外形寸法（本体/パネル）(H/W/D), (PH/PW/PD)
                ret.Add(New UnitProperties(0, strSize1, String.Format("{0} / {1} / {2}, {3} / {4} / {5}", _H, _W, _D, _PH, _PW, _PD), 1))

                Dim strSize2 As String = _resourceUtilInstance.GetString("D0001F0354")
                ' D0001F0354   高さ(H) 本体
                ret.Add(New UnitProperties(1, strSize2, getCombineValueAndUnitText(_H, _diameterUnit), 0))

                Dim strSize3 As String = _resourceUtilInstance.GetString("D0001F0353")
                ' D0001F0353   幅(W)   本体
                ret.Add(New UnitProperties(1, strSize3, getCombineValueAndUnitText(_W, _diameterUnit), 0))

                Dim strSize4 As String = _resourceUtilInstance.GetString("D0001F0352")
                ' D0001F0352   奥行(D) 本体
                ret.Add(New UnitProperties(1, strSize4, getCombineValueAndUnitText(_D, _diameterUnit), 0))

                Dim strSize5 As String = _resourceUtilInstance.GetString("D0001F0432")
                ' D0001F0432   高さ(H) パネル
                ret.Add(New UnitProperties(1, strSize5, getCombineValueAndUnitText(_PH, _diameterUnit), 0))

                Dim strSize6 As String = _resourceUtilInstance.GetString("D0001F0433")
                ' D0001F0433   幅(W)   パネル
                ret.Add(New UnitProperties(1, strSize6, getCombineValueAndUnitText(_PW, _diameterUnit), 0))

                Dim strSize7 As String = _resourceUtilInstance.GetString("D0001F0434")
                ' D0001F0434   奥行(D) パネル 
                ret.Add(New UnitProperties(1, strSize7, getCombineValueAndUnitText(_PD, _diameterUnit), 2))

                Dim _UW As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Weight, IMS_IuProperty.UnitWeight), 1))
                Dim _PW2 As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Weight, IMS_IuProperty.PanelWeight), 1))
                ' The total is rounded from the sum of the unrounded base weights, not from the
                ' two rounded parts. With a linear conversion, parts of 20.04 and 5.04 show as
                ' 20.0 and 5.0 while the total shows 25.1.
                Dim _SUW As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Weight, IMS_IuProperty.UnitWeight + IMS_IuProperty.PanelWeight), 1))

                Dim weightName As String = _resourceUtilInstance.GetString("D0001F0435")
                ' D0001F0435   質量 運転質量
                ret.Add(New UnitProperties(0, weightName, getCombineValueAndUnitText(_SUW, _weightUnit), 1))

                Dim weightName2 As String = _resourceUtilInstance.GetString("D0001F0425")
                ' D0001F0425   屋内機
                ret.Add(New UnitProperties(1, weightName2, getCombineValueAndUnitText(_UW, _weightUnit), 0))

                Dim weightName3 As String = _resourceUtilInstance.GetString("D0001F0437")
                ' D0001F0437   パネル
                ret.Add(New UnitProperties(1, weightName3, getCombineValueAndUnitText(_PW2, _weightUnit), 2))

                Dim HexName As String = _resourceUtilInstance.GetString("D0001F0368")
                ' D0001F0368   熱交換コイル
                ret.Add(New UnitProperties(0, HexName, IMS_IuProperty.HeatExchanger, 0))

                Dim soundsName As String = _resourceUtilInstance.GetString("D0001F0439")
                ' D0001F0439   防音
                ret.Add(New UnitProperties(0, soundsName, IMS_IuProperty.Soundproof, 0))

                ' Airflows are rounded to whole numbers, unlike the one-decimal dimensions and
                ' weights.
                Dim _AH As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.AirFlow, IMS_IuProperty.AirflowH), 0))
                Dim _AMH As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.AirFlow, IMS_IuProperty.AirflowMH), 0))
                Dim _AM As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.AirFlow, IMS_IuProperty.AirflowM), 0))
                Dim _AML As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.AirFlow, IMS_IuProperty.AirflowML), 0))
                Dim _AL As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.AirFlow, IMS_IuProperty.AirflowL), 0))

                ' The factory and maximum static pressures are converted with the Pressure unit
                ' type and rounded to whole numbers before they are shown in the fan group.
                Dim _SP As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Pressure, IMS_IuProperty.PressureFactory), 0))
                Dim _MSP As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Pressure, IMS_IuProperty.StaticPressure), 0))

                ' The summary text uses only the H, M and L airflows plus the FanMotor text. The
                ' MH and ML values appear only in their own child rows further down.
                Dim _Afm As String = String.Format("{0} / {1} / {2}, {3}", _AH, _AM, _AL, IMS_IuProperty.FanMotor)

                Dim fanMotorName As String = _resourceUtilInstance.GetString("D0001F0440")
                ' D0001F0440 送風機（型式/台数）(kW)
                ret.Add(New UnitProperties(0, fanMotorName, _Afm, 1))

                Dim fanTypeName As String = _resourceUtilInstance.GetString("D0001F0441")
                ' D0001F0441 送風機部品名
                ret.Add(New UnitProperties(1, fanTypeName, IMS_IuProperty.FanType, 0))

                Dim fanHName As String = _resourceUtilInstance.GetString("D0001F0442")
                ' D0001F0442   風量     強
                ret.Add(New UnitProperties(1, fanHName, getCombineValueAndUnitText(_AH, _AirFlowUnit), 0))

                Dim fanMHName As String = _resourceUtilInstance.GetString("D0001F0551")
                ' D0001F0551   風量     強中
                ret.Add(New UnitProperties(1, fanMHName, getCombineValueAndUnitText(_AMH, _AirFlowUnit), 0))

                Dim fanMName As String = _resourceUtilInstance.GetString("D0001F0443")
                ' D0001F0443   風量     中
                ret.Add(New UnitProperties(1, fanMName, getCombineValueAndUnitText(_AM, _AirFlowUnit), 0))

                Dim fanMLName As String = _resourceUtilInstance.GetString("D0001F0552")
                ' D0001F0552   風量     中弱
                ret.Add(New UnitProperties(1, fanMLName, getCombineValueAndUnitText(_AML, _AirFlowUnit), 0))

                Dim fanLName As String = _resourceUtilInstance.GetString("D0001F0444")
                ' D0001F0444   風量     弱
                ret.Add(New UnitProperties(1, fanLName, getCombineValueAndUnitText(_AL, _AirFlowUnit), 0))

                Dim fanSpeedName As String = _resourceUtilInstance.GetString("D0001F0445")
                ' D0001F0445   段数
                ret.Add(New UnitProperties(1, fanSpeedName, IMS_IuProperty.FanMotor, 0))

                Dim spName As String = _resourceUtilInstance.GetString("D0001F1010")
                ' D0001F1010   機外静圧
                ret.Add(New UnitProperties(1, spName, getCombineValueAndUnitText(_SP, _pressureUnit), 0))

                Dim mspName As String = _resourceUtilInstance.GetString("D0001F1011")
                ' D0001F1011 最大設定外静圧
                ret.Add(New UnitProperties(1, mspName, getCombineValueAndUnitText(_MSP, _pressureUnit), 2))

                Dim filterName As String = _resourceUtilInstance.GetString("D0001F0449")
                ' D0001F0449 フィルター
                ret.Add(New UnitProperties(0, filterName, IMS_IuProperty.AirFilter, 0))

                Dim ControllerName As String = _resourceUtilInstance.GetString("D0001F0450")
                ' D0001F0450 コントローラー
                ret.Add(New UnitProperties(0, ControllerName, IMS_IuProperty.Controller, 0))

                ' Gas and liquid sizes come from the first input tube, not from the IMS record.
                ' This is the only use of the tube found by the earlier guard.
                Dim ps As Tube.PipeSize = iuTube.GetPipeSize

                Dim _GS As String = FixedDatas.GetPipeDiameterText(iu.Document, ps.Gaz, True)
                Dim _LS As String = FixedDatas.GetPipeDiameterText(iu.Document, ps.Liquid, True)
                ' Drain lift is converted as a Diameter quantity and rounded to one decimal.
                ' DrainDiameter, in contrast, is shown as the raw record text.
                Dim _DLF As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Diameter, IMS_IuProperty.DrainLift), 1))


                Dim connectDiameterName As String = _resourceUtilInstance.GetString("D0044F0029")
                ' D0044F0029 接続口径（ガス管/液管/ドレン）(mm)
                ret.Add(New UnitProperties(0, connectDiameterName, String.Format("{0} / {1} / {2}", _GS, _LS, IMS_IuProperty.DrainDiameter), 1))

                Dim connectGSName As String = _resourceUtilInstance.GetString("D0001F0376")
                ' D0001F0376   ガス管
                ret.Add(New UnitProperties(1, connectGSName, String.Format("{0} {1}", _GS, _diameterUnit), 0))

                Dim connectLSName As String = _resourceUtilInstance.GetString("D0001F0380")
                ' D0001F0380   液管
                ret.Add(New UnitProperties(1, connectLSName, String.Format("{0} {1}", _LS, _diameterUnit), 0))

                Dim connectDrainName As String = _resourceUtilInstance.GetString("D0001F0453")
                ' D0001F0453   ドレン
                ret.Add(New UnitProperties(1, connectDrainName, IMS_IuProperty.DrainDiameter, 0))

                Dim connectDrainLifteName As String = _resourceUtilInstance.GetString("D0001F0454")
                ' D0001F0454   ドレン揚程
                ret.Add(New UnitProperties(1, connectDrainLifteName, getCombineValueAndUnitText(_DLF, _diameterUnit), 2))

                Dim pressureName As String = _resourceUtilInstance.GetString("D0001F0455")
                ' D0001F0455 騒音値 (強/中強/中/中弱/弱) (dB)
                ret.Add(New UnitProperties(0, pressureName, String.Format("{0} / {1} / {2} / {3} / {4}", IMS_IuProperty.PressureH, IMS_IuProperty.PressureMH, IMS_IuProperty.PressureM, IMS_IuProperty.PressureML, IMS_IuProperty.PressureL), 1))

                Dim pressureHName As String = _resourceUtilInstance.GetString("D0036F0005")
                ' D0036F0005   強
                ret.Add(New UnitProperties(1, pressureHName, getCombineValueAndUnitText(IMS_IuProperty.PressureH, _decibelUnit), 0))

                Dim pressureMHName As String = _resourceUtilInstance.GetString("D0005F0079")
                ' D0005F0079   中強
                ret.Add(New UnitProperties(1, pressureMHName, getCombineValueAndUnitText(IMS_IuProperty.PressureMH, _decibelUnit), 0))

                Dim pressureMName As String = _resourceUtilInstance.GetString("D0036F0006")
                ' D0036F0006   中
                ret.Add(New UnitProperties(1, pressureMName, getCombineValueAndUnitText(IMS_IuProperty.PressureM, _decibelUnit), 0))

                Dim pressureMLName As String = _resourceUtilInstance.GetString("D0005F0081")
                ' D0005F0081   中弱
                ret.Add(New UnitProperties(1, pressureMLName, getCombineValueAndUnitText(IMS_IuProperty.PressureML, _decibelUnit), 0))

                Dim pressureLName As String = _resourceUtilInstance.GetString("D0036F0007")
                ' D0036F0007   弱
                ret.Add(New UnitProperties(1, pressureLName, getCombineValueAndUnitText(IMS_IuProperty.PressureL, _decibelUnit), 2))

                Dim PowerName As String = _resourceUtilInstance.GetString("D0001F0456")
                ' D0001F0456 消費電力 (強/中強/中/中弱/弱)(W)
                ret.Add(New UnitProperties(0, PowerName, String.Format("{0} / {1} / {2} / {3} / {4}", IMS_IuProperty.PowerH, IMS_IuProperty.PowerMH, IMS_IuProperty.PowerM, IMS_IuProperty.PowerML, IMS_IuProperty.PowerL), 1))


                Dim powerHName As String = _resourceUtilInstance.GetString("D0036F0005")
                ' D0036F0005   強
                ret.Add(New UnitProperties(1, powerHName, getCombineValueAndUnitText(IMS_IuProperty.PowerH, _decibelUnit), 0))

                Dim powerMHName As String = _resourceUtilInstance.GetString("D0005F0079")
                ' D0005F0079   中強
                ret.Add(New UnitProperties(1, powerMHName, getCombineValueAndUnitText(IMS_IuProperty.PowerMH, _decibelUnit), 0))

                Dim powerMName As String = _resourceUtilInstance.GetString("D0036F0006")
                ' D0036F0006   中
                ret.Add(New UnitProperties(1, powerMName, getCombineValueAndUnitText(IMS_IuProperty.PowerM, _decibelUnit), 0))


                Dim powerMLName As String = _resourceUtilInstance.GetString("D0005F0081")
                ' D0005F0081   中弱
                ret.Add(New UnitProperties(1, powerMLName, getCombineValueAndUnitText(IMS_IuProperty.PowerML, _decibelUnit), 0))

                Dim powerLName As String = _resourceUtilInstance.GetString("D0036F0007")
                ' D0036F0007   弱
                ret.Add(New UnitProperties(1, powerLName, getCombineValueAndUnitText(IMS_IuProperty.PowerL, _decibelUnit), 2))

                Dim seriesName As String = _resourceUtilInstance.GetString("D0001F0415")
                ' D0001F0415    シリーズ
                ret.Add(New UnitProperties(0, seriesName, IMS_IuProperty.Series, 2)) ' #030

            Else
                ' Simple mode applies the same conversion and whole-number rounding as the
                ' detailed branch, but emits the result as a standalone level-0 row.
                Dim _AH As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.AirFlow, IMS_IuProperty.AirflowH), 0))
                Dim fanHName As String = _resourceUtilInstance.GetString("D0001F0442")
                ' D0001F0442   風量     強
                ret.Add(New UnitProperties(0, fanHName, getCombineValueAndUnitText(_AH, _AirFlowUnit), 0))

            End If

            Return ret
        End Function


        ''' <summary>
        ''' Adds a row only when isAlwaysAdd is set or val is neither Nothing nor empty. The label
        ''' is resolved from the resource ID, so an empty value with isAlwaysAdd still yields a
        ''' labelled row.
        ''' </summary>
        Private Sub AddUnitProperty(ByVal isAlwaysAdd As Boolean, ByRef propList As List(Of UnitProperties), ByVal nodeLv As Integer, ByVal mltLangID As String, ByVal val As String, ByVal nodeStatus As Integer, Optional ByVal visible As Boolean = True)
            ' 対象の項目を追加するかどうか
            Dim isAddTarget As Boolean = False
            ' 常に追加する場合
            If isAlwaysAdd Then
                isAddTarget = True
                ' 値がない場合は追加しない
            ElseIf Not String.IsNullOrEmpty(val) Then
                isAddTarget = True
            End If

            If isAddTarget Then
                Dim label As String = _resourceUtilInstance.GetString(mltLangID)
                ' The visible flag is passed through. With the default of True, the row is created
                ' visible.
                propList.Add(New UnitProperties(nodeLv, label, val, nodeStatus, visible))
            End If

        End Sub



        ''' <summary>
        ''' Unlike the other overload, this one puts the mltLangID argument in the label position as
        ''' it is, with no resource lookup, and always adds the row with an empty value.
        ''' </summary>
        Private Sub AddUnitProperty(ByRef propList As List(Of UnitProperties), ByVal nodeLv As Integer, ByVal mltLangID As String, ByVal nodeStatus As Integer, Optional ByVal visible As Boolean = True)
            propList.Add(New UnitProperties(nodeLv, mltLangID, String.Empty, nodeStatus, visible))
        End Sub

        ' 2019.3.5 能力クラスを最大８文字に対応
        ''' <summary>
        ''' 出力用の能力クラス文字列を取得（小数点２位まで）
        ''' </summary>
        Private Function AdjDigitForCapacity(ByVal srcValue As Decimal, ByVal unitText As String) As String
            ' Capacity is converted with the Capacity unit type and rounded to two decimals. A
            ' converted 12.345 becomes 12.34 under half-to-even rounding, and 12.355 becomes
            ' 12.36.
            Dim dispValueStr As String = getNumericValueText(System.Math.Round(_unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, srcValue), 2))
            ' Trimming both the numeric text and the combined result keeps stray padding out of
            ' the output, whatever getNumericValueText or the unit text contain.
            dispValueStr = Trim(getCombineValueAndUnitText(Trim(dispValueStr), unitText))
            Return dispValueStr
        End Function

        ' 2021.04.14 #16463 安全処理
        Private Function GetConcatWords(ByVal propList As List(Of FixedOutdoorUnitProperty2), ByVal propName As String, splitter As String) As String
            ' Reads the named property from each record by reflection and joins the non-empty
            ' values with the splitter, with a space on each side. Values "A", "" and "B" with
            ' splitter "+" give "A + B". An empty list, or a name no record has, gives an empty
            ' string.
            Dim propValue As String = String.Empty
            Dim propVal As String
            For Each prop In propList
                ' GetProperty looks up a public property by exact name on the record's runtime
                ' type and returns Nothing when there is none. A mistyped name therefore skips the
                ' record silently instead of throwing.
                Dim modelNameMainPropInfo As PropertyInfo = prop.GetType().GetProperty(propName)
                If modelNameMainPropInfo IsNot Nothing Then
                    ' Convert.ToString turns a Nothing property value into an empty string, so
                    ' null values fall into the skip below rather than being joined.
                    propVal = Convert.ToString(modelNameMainPropInfo.GetValue(prop))
                    If Not String.IsNullOrEmpty(propVal) Then
                        ' The first kept value is used without a separator, so the result never
                        ' starts with the splitter.
                        If String.IsNullOrEmpty(propValue) Then
                            propValue = propVal
                        Else
                            propValue = String.Format("{0} {1} {2}", propValue, splitter, propVal)
                        End If
                    End If
                End If
            Next
            Return propValue
        End Function

        ' 2018.4.24 チューブ区分 「ガービング」対応
        ' クラスの共通化に伴って文字列取得方法を見直し
        Private Function IsNotEmptyValue(ByVal chkString As String,
                                         ByVal retString As String,
                                         Optional ByVal emptyValue As String = "") As String
            ' チェックして無ければ空値を返す設定
            Dim ret As String
            ' Returns retString only when chkString has content. For example, ("x", "Label") gives
            ' "Label", while ("", "Label") gives the emptyValue, which is "" unless the caller
            ' passes another value.
            If String.IsNullOrEmpty(chkString) Then
                ret = emptyValue
            Else
                ret = retString
            End If
            Return ret
        End Function

        ' 2022.04.08 #17585 空値に対応したnull値取得処理
        ' 取得パラメータ値群の先頭から null値でない値を返す
        ' いずれも null の場合 defValue を返す
        Private Function GetNotNullValue(ByVal defValue As Decimal, ByVal ParamArray values() As Decimal) As Decimal
            ' デフォルト値を退避
            Dim ret As Decimal = defValue
            ' パラメータチェック
            If values Is Nothing Then
                ' A caller can pass Nothing explicitly for the ParamArray, and that case also
                ' yields defValue.
                Return ret
            End If
            ' パラメータが 0 個の場合はデフォルト値を返す
            If values.Length = 0 Then
                Return ret
            End If

            ' ５で暗黙で使用している Tag のデフォルト値を考慮
            For Each convVal As Decimal In values
                ' 999999 はTagのデフォルト値のため、null 値扱い
                If convVal <> 999999 Then
                    ret = convVal
                    Exit For
                End If
            Next

            Return ret
        End Function

    End Class
End Class
