' Writes a tubing system and everything it contains into an XML element for saving. The base class
' writes first, then this code appends scalar settings as named child values and asks each owned
' collection to write itself into its own named container element. Several sections depend on
' state: ventilators, piping parts, design conditions, central control, large PAC units and
' performance-related values are written only when their conditions hold. Before the control wires
' and free texts are written, degenerate wires and empty or shapeless comments are removed from
' both their collections and the drawing page, so saving also changes the live drawing. Manual
' signal and power wiring data are filtered per floor for a building with floors, and otherwise
' written for the whole system.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Xml
Imports Belnedex.DrawingObjects
Imports ST.Common
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.SpgDrawingConfig


Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)
    ''' <summary>
    ''' Overrides the base serializer and calls it first, so the base content comes before this
    ''' system's values in parent. Enum-typed settings go through CInt before ToString, so they are
    ''' stored as integer codes rather than member names. Because of the pruning steps further down,
    ''' this is not a read-only call: running it removes control wires and comments from the model
    ''' and their shapes from _sdoPage.
    ''' </summary>
    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)

        ' An enum member whose underlying value is 2 is written as the text "2", not as its name.
        AppendValue(parent, "OperationMode", CInt(_operationMode).ToString())
        AppendValue(parent, "CanvasBlockCount", _canvasBlockCount.ToString())
        AppendValue(parent, "CanvasBlockCount_X", _canvasBlockCount_X.ToString())
        AppendValue(parent, "CanvasBlockCount_Y", _canvasBlockCount_Y.ToString())

        ' When no outdoor unit is set, the SetOutdoorUnitMasterKey value is left out entirely
        ' rather than written empty. Only the key is stored, not the unit itself.
        If Not _setOutdoorUnit Is Nothing Then
            AppendValue(parent, "SetOutdoorUnitMasterKey", _setOutdoorUnit.Key.ToString())
        End If

        AppendValue(parent, "OutDoorUnitBetweenElevation", _outDoorUnitBetweenElevation.ToString())
        AppendValue(parent, "LinkSystemNumber", _linkSystemNumber.ToString())
        AppendValue(parent, "PowerSupplyWiringTypeKey", CInt(_powerSupplyWiringTypeKey).ToString())
        ' Issue#1353 Tubing Linesize
        AppendValue(parent, "TubeEquivalentLengthCalcType", CInt(_tubeEquivalentLengthCalcType).ToString())
        AppendValue(parent, "EquivalentLengthRatio", _equivalentLengthRatio.ToString())
        ' The value name is spelled "IsBendoCountValid" while the field is _isBendCountValid. The
        ' name written here is the name that ends up in the file, so changing it changes the XML.
        AppendValue(parent, "IsBendoCountValid", _isBendCountValid.ToString())
        AppendValue(parent, "OutdoorUnitZoom", _outdoorUnitZoom.ToString())
        AppendValue(parent, "IndoorUnitZoom", _indoorUnitZoom.ToString())
        ' CadDrawingNo is passed straight through as a string with no conversion.
        AppendValue(parent, "CadDrawingNo", CadDrawingNo)
        AppendValue(parent, "UseMaxCapacityByCustom", UseMaxCapacityByCustom.ToString())
        AppendValue(parent, "TubeSizeManualSelect", TubeSizeManualSelect.ToString())
        AppendValue(parent, "AddressVisible", AddressVisible.ToString())
        Dim node As XmlElement
        ' One node variable is reused. Each AppendElement call creates a fresh container under
        ' parent, and the collection that follows fills that container with its own items.
        node = AppendElement(parent, "Floors")
        _Floors.AppendXml(node)
        node = AppendElement(parent, "Rooms")
        _Rooms.AppendXml(node)
        node = AppendElement(parent, "OutdoorUnits")
        _outdoorUnits.AppendXml(node)
        node = AppendElement(parent, "IndoorUnits")
        _indoorUnits.AppendXml(node)
        ' アイテムを追加する
        If _text = "Ventilators" Then
            ' The Ventilators container exists only when _text equals the literal "Ventilators".
            ' For any other text the element is absent, not empty.
            node = AppendElement(parent, "Ventilators")
            _ventilators.AppendXml(node)
        End If

        ' For a quotation-only user the whole piping group is skipped, from Tubes through
        ' LeakDetectorIFs, so none of those containers appear in the output.
        If Not RootConstants.IsQuotationOnlyUser Then
            node = AppendElement(parent, "Tubes")
            _tubes.AppendXml(node)
            ' Bug1848対応 Tubing XML ver.バージョンアップ 2010/09/27
            node = AppendElement(parent, "OuConnectTubes")
            ' OuConnectTubes is written right after Tubes. In the same way, OuConnectBranches
            ' follows Branches further down.
            _ouConnectTubes.AppendXml(node)
            ' ↑
            node = AppendElement(parent, "VerticalTubes")
            _verticalTubes.AppendXml(node)
            node = AppendElement(parent, "Branches")
            _branches.AppendXml(node)
            ' Bug1848対応 Tubing XML ver.バージョンアップ 2010/09/27
            node = AppendElement(parent, "OuConnectBranches")
            _ouConnectBranches.AppendXml(node)
            ' ↑
            node = AppendElement(parent, "HeaderJoints")
            _headerJoints.AppendXml(node)
            node = AppendElement(parent, "FlowSelectors")
            _flowSelectors.AppendXml(node)
            node = AppendElement(parent, "PMVKits")
            _pmvKits.AppendXml(node)
            node = AppendElement(parent, "BallValves")
            _ballValves.AppendXml(node)
            node = AppendElement(parent, "ShutoffValves")
            _shutoffValves.AppendXml(node)
            node = AppendElement(parent, "EndCaps")
            _endCaps.AppendXml(node)
            node = AppendElement(parent, "PageBreaks")
            _pageBreaks.AppendXml(node)
            node = AppendElement(parent, "TripleBranches")
            _tripleBranches.AppendXml(node)
            node = AppendElement(parent, "Reducers")
            _reducers.AppendXml(node)
            node = AppendElement(parent, "Risers")
            _risers.AppendXml(node)
            '#Num:20190610
            node = AppendElement(parent, "LeakDetectorIFs")
            ' LeakDetectorIFs is the last element inside the non-quotation-only group.
            _leakDetectorIFs.AppendXml(node)
        End If

        '----------------------------------------------------------------------------------------------------
        '  コメントオブジェクトの中で、紐付けられたShapeオブジェクトが存在せず、
        ' 　Shapeオブジェクトが、削除されたときにはそのコメントオブジェクトも削除する
        '　このような状況が発生する要因は、SystemDrawingForm.Generic.vb内、SdoPage_SdoShapeDeleting
        '　において、End Eventを強制的に発生させているため。
        '　通常、Shapeオブジェクトが削除されたときにはCommentオブジェクトのClientDataも削除されるが、
        '　End Eventが動いた場合、その処理は行われないため、CommentオブジェクトがXML上には残ってしまう。
        '----------------------------------------------------------------------------------------------------
#Region "Remove Unused Object Before Append XML"
        ' Removes every control wire that has a shape with at most one vertex, together with that
        ' shape on the page, which removes it for good. The inner loop exits right after each
        ' removal because changing _controlWires while For Each is walking it would break the
        ' enumeration. The outer loop then scans again from the start. Example: with three wires
        ' where only the second has one vertex, pass one removes it and pass two finds nothing, so
        ' the loop ends. Wires whose Shape is Nothing are kept.
        Dim bNeedRemoveObject As Boolean = True
        Do Until bNeedRemoveObject = False
            bNeedRemoveObject = False
            For Each wire As ControlWire In _controlWires
                If wire.Shape IsNot Nothing AndAlso
                        wire.Shape.Vertexes.Count <= 1 Then
                    ' The page shape is removed before the wire leaves the list, while wire.Shape
                    ' is still reachable through the wire.
                    _sdoPage.Shapes.Remove(wire.Shape, True)
                    _controlWires.Remove(wire)
                    bNeedRemoveObject = True
                    Exit For
                End If
            Next
        Loop

        ' Written only after the pruning above, so degenerate wires never reach the XML.
        node = AppendElement(parent, "ControlWires")
        _controlWires.AppendXml(node)
        node = AppendElement(parent, "LinkSystems")
        _linkSystems.AppendXml(node)
        node = AppendElement(parent, "PowerWires")
        _powerWires.AppendXml(node)
        node = AppendElement(parent, "PowerSwitches")
        _powerSwitches.AppendXml(node)

        ' Removes comments from _comments one at a time, rescanning after each removal for the
        ' same enumeration reason as the wire loop. A comment whose Shape is Nothing is always
        ' removed. A comment whose shape text is empty is removed only when that shape is still in
        ' _sdoPage.Shapes, and in that case the shape is removed from the page as well. An
        ' empty-text comment whose shape is no longer on the page is kept.
        Dim bNeedRemoveNullShape As Boolean = False
        Do
            bNeedRemoveNullShape = False
            For Each freeText As Comment In _comments
                If freeText.Shape IsNot Nothing Then
                    If freeText.Shape.Text.Length = 0 AndAlso _sdoPage.Shapes.Contains(freeText.Shape) Then
                        _sdoPage.Shapes.Remove(freeText.Shape, True)
                        bNeedRemoveNullShape = True
                    End If
                Else
                    ' A comment with no shape has nothing on the page to remove, so it is only
                    ' dropped from the list.
                    bNeedRemoveNullShape = True
                End If
                If bNeedRemoveNullShape Then
                    _comments.Remove(freeText)
                    Exit For
                End If
            Next
        Loop Until bNeedRemoveNullShape = False
#End Region
        ' The comments collection is serialized under the name FreeTexts, after pruning, so only
        ' comments with text and a shape are saved.
        node = AppendElement(parent, "FreeTexts")
        _comments.AppendXml(node)

        ' 2017.11.07
        ' Enhance for PAC S
        AppendValue(parent, "RequestIDforLimitOverride", _RequestIDforLimitOverride)
        ' 2017.11.07
        ' Enhance for PAC S
        node = AppendElement(parent, "LimitOverrides")
        ' The limit-override request ID is written just before this container, as a plain string
        ' value.
        _limitOverrides.AppendXml(node)

        ' Product and UnitType are stored as integer codes, like the other enum settings.
        AppendValue(parent, "Product", CInt(Product).ToString())
        AppendValue(parent, "UnitType", CInt(UnitType).ToString())
        AppendValue(parent, "MaximumBuildingDiversity", MaximumBuildingDiversity.ToString())
        AppendValue(parent, "IsUseMaximumBuildingDiversity", IsUseMaximumBuildingDiversity.ToString())
        AppendValue(parent, "AutomaticFarthestPipeLength", AutomaticFarthestPipeLength.ToString())
        AppendValue(parent, "ManualMainPipeLength", ManualMainPipeLength.ToString())
        AppendValue(parent, "ManualBranchngPipeLength", ManualBranchngPipeLength.ToString())
        AppendValue(parent, "ManualIndoorUnitConnectPipeLength", ManualIndoorUnitConnectPipeLength.ToString())
        AppendValue(parent, "PMVKitSeries", CInt(PMVKitSeries).ToString())
        AppendValue(parent, "LoadSharing", LoadSharing.ToString())
        AppendValue(parent, "IndoorunitAutoSize", IndoorunitAutoSize.ToString)
        AppendValue(parent, "OutdoorunitAutoSize", _outdoorunitAutoSize.ToString)
        AppendValue(parent, "HighHeating", _highHeating.ToString)
        AppendValue(parent, "AutosizeOptionKey", CInt(_autosizeOptionKey).ToString)
        AppendValue(parent, "AutoSizeCapacityRatio", _autoSizeCapacityRatio.ToString)
        ' UseFsUnit goes through CInt, so it is written as a number.
        AppendValue(parent, "UseFsUnit", CInt(UseFsUnit).ToString)
        AppendValue(parent, "TempIUCoolSpecialFactor", TempIUCoolSpecialFactor.ToString())
        AppendValue(parent, "TempIUHeatSpecialFactor", TempIUHeatSpecialFactor.ToString())
        AppendValue(parent, "TempOUCoolSpecialFactor", TempOUCoolSpecialFactor.ToString())
        AppendValue(parent, "TempOUHeatSpecialFactor", TempOUHeatSpecialFactor.ToString())
        AppendValue(parent, "LiftIUCoolSpecialFactor", LiftIUCoolSpecialFactor.ToString())
        AppendValue(parent, "LiftIUHeatSpecialFactor", LiftIUHeatSpecialFactor.ToString())
        ' Each design condition is written only when it is set. The inner condition is written
        ' under the name DesignCondition, not InnerDesignCondition. A condition that is Nothing
        ' leaves no element at all.
        If Not InnerDesignCondition Is Nothing Then
            node = AppendElement(parent, "DesignCondition")
            InnerDesignCondition.AppendXml(node)
        End If
        If Not OuterDesignCondition Is Nothing Then
            node = AppendElement(parent, "OuterDesignCondition")
            OuterDesignCondition.AppendXml(node)
        End If
        If Not FreshAirCondition Is Nothing Then
            node = AppendElement(parent, "FreshAirCondition")
            FreshAirCondition.AppendXml(node)
        End If
        '単位系
        AppendValue(parent, "UseTemperatureImperial", UseTemperatureImperial.ToString())
        ' The unit-system settings start on the line above and run down to UsePressureImperial.
        AppendValue(parent, "UseCapacityImperial", UseCapacityImperial.ToString())
        AppendValue(parent, "UseLengthImperial", UseLengthImperial.ToString())
        AppendValue(parent, "UseDiameterImperial", UseDiameterImperial.ToString())
        AppendValue(parent, "UseRefrigerantImperial", UseRefrigerantImperial.ToString())
        AppendValue(parent, "UseAirFlowImperial", UseAirFlowImperial.ToString())
        AppendValue(parent, "UsePressureImperial", UsePressureImperial.ToString())
        AppendValue(parent, "SystemDivisionKey", SystemDivisionKey.ToString())
        ' These protection-device, cable-size and power-input values are passed as strings with no
        ' conversion.
        AppendValue(parent, "OutdoorUnits_ProtectionDevicesSize", OutdoorUnits_ProtectionDevicesSize)
        AppendValue(parent, "OutdoorUnits_Wirecablesize_AWG", OutdoorUnits_Wirecablesize_AWG)
        AppendValue(parent, "IndoorUnits_ProtectionDevicesSize", IndoorUnits_ProtectionDevicesSize)
        AppendValue(parent, "IndoorUnits_Wirecablesize_AWG", IndoorUnits_Wirecablesize_AWG)
        AppendValue(parent, "CoolingPowerInput", CoolingPowerInput)
        AppendValue(parent, "HeatingPowerInput", HeatingPowerInput)

        ' Only when SystemName equals the central-control title resource, the CentralControl
        ' instance for this system writes straight into parent instead of into its own container
        ' element.
        If SystemName = My.Resources.TITLE_CENTRALCONTROL Then
            CentralControl.GetInstance(Me).AppendXml(parent)
        End If

        AppendValue(parent, "BalancePipeSize", BalancePipeSize.ToString())

        ' The floor structure code written here also decides, further down, whether wiring data is
        ' filtered per floor.
        AppendValue(parent, "FloorStructure", CInt(_floorStructure).ToString)
        ' パターン追加プロジェクトファイルXML出力追加 2011/07/04
        AppendValue(parent, "PipingPattern", CInt(_pipingPattern).ToString)

        ' Unit/Low Received Voltage 2009/06/08
        AppendValue(parent, "UnitPerLow", CStr(_unitPerLow))

        ' EER/COPをファイルに書き込む修正 2010/05/31 S
        AppendValue(parent, "EER_A", _eerA.ToString)
        ' Four EER values and four COP values, each stored under its own letter suffix from A to
        ' D.
        AppendValue(parent, "EER_B", _eerB.ToString)
        AppendValue(parent, "EER_C", _eerC.ToString)
        AppendValue(parent, "EER_D", _eerD.ToString)
        AppendValue(parent, "COP_A", _copA.ToString)
        AppendValue(parent, "COP_B", _copB.ToString)
        AppendValue(parent, "COP_C", _copC.ToString)
        AppendValue(parent, "COP_D", _copD.ToString)
        ' EER/COPをファイルに書き込む修正 2010/05/31 E

        ' アイテムを追加する
        AppendValue(parent, "LcType", CInt(LcType).ToString())
        ' The value is named ACType but holds the integer code of PhazeType.
        AppendValue(parent, "ACType", CInt(PhazeType).ToString())
        AppendValue(parent, "ThermoMessegeIndicated", _thermoMessegeIndicated.ToString)                                                  'JP Specification 2012/05/23
        AppendValue(parent, "AntiCorrosion", _antiCorrosion.ToString)                                                                    'JP Specification 2012/05/23(2012/09/04 DB access)
        AppendValue(parent, "HeavyAntiCorrosion", _heavyAntiCorrosion.ToString)                                                                    'JP Specification 2012/05/23(2012/09/04 DB access)
        AppendValue(parent, "HighAmbient", _isHighAmbient.ToString)                                                                    'JP Specification 2012/05/23(2012/09/04 DB access)
        ' DxIfType is written only when SelectableDxRegion returns True. Otherwise the value is
        ' absent.
        If SelectableDxRegion() Then
            AppendValue(parent, "DxIfType", CInt(DxIfType).ToString)
        End If
        If _imsCombination IsNot Nothing Then
            ' Both the value name here and the PICAT name below come from resources. The IMS
            ' combination key is written only when a combination is set.
            AppendValue(parent, My.Resources.IMSCombiKey, _imsCombination.Key.ToString())
        End If
        AppendValue(parent, My.Resources.PICAT, CInt(PacCategory).ToString())
AppendValue(parent, "PipeSizeDownSMMSeSTD", PipeSizeDownSMMSeSTD.ToString())

'SHRM-g対応 2021/04/06 add start
AppendValue(parent, "RefrigerantSaveForSHRMe", _refrigerantSaveForSHRMe.ToString)
' These refrigerant-saving and pipe-size-down settings are all written with ToString and no
' condition.
AppendValue(parent, "PipeSizedownSMMSu", _pipeSizedownSMMSu.ToString)
AppendValue(parent, "PipeSizeDownR32JP", _pipeSizeDownR32JP.ToString)
AppendValue(parent, "UseHeatMax", _useHeatMax.ToString)
AppendValue(parent, "PipeSizeDown_SHRM_u", _pipeSizeDown_SHRM_u.ToString)
'SHRM-g対応 2021/04/06 add end

AppendValue(parent, "RenewalMode", _renewalMode.ToString) '#4143

        ' LC settings for iTC and iTM，iTT
        AppendValue(parent, "LC_UseWireless", LC_UseWireless.ToString)                   ' Wireless
        ' Two local controller settings: whether wireless is used, and whether a different
        ' combination is allowed.
        AppendValue(parent, "LC_DifferCombi", LC_DifferCombi.ToString)                   ' Different Combination

        ' IsCustom is always written, whatever its value.
        AppendValue(parent, "IsCustom", IsCustom.ToString) ' custom Value add 20210802

        '#5791
        AppendValue(parent, "LCDetailsJPKey", LCDetailsJPKey)
        'end 5791
        ' Manual Wiring
        AppendValue(parent, "ManualWiringFlag", _manualWiringFlag.ToString)

        ' For a building that has at least one floor, signal-wiring text items are grouped in
        ' floor order and taken only from floors whose ManualWiringFlag is set. Example: floor A
        ' has the flag and floor B does not, and both have text items. Only A's items are written.
        ' Items whose FloorKey matches no floor are not written in this branch.
        If Me.FloorStructure = FloorStructureKey.Building AndAlso Floors.Any Then
            node = AppendElement(parent, "u1u2TextData")
            '-----------------------------------------------------------------------------------------------------'
            ' 2013/09/03 add begin
            '-----------------------------------------------------------------------------------------------------'
            For Each targetFloor As Floor In Floors
                ' In this branch each floor's own ManualWiringFlag is checked, not the
                ' system-level ManualWiringFlag used in the Else branch.
                If targetFloor.ManualWiringFlag Then
                    For Each u1u2 As U1U2TextData In _u1u2TextDataList
                        If targetFloor.Key = u1u2.FloorKey Then

                            Dim node2 As XmlElement
                            ' Each text item becomes an Item element holding its pin position,
                            ' colour flag, text and floor key.
                            node2 = AppendElement(node, "Item")
                            AppendValue(node2, "x", CStr(u1u2.Pin.X))
                            AppendValue(node2, "y", CStr(u1u2.Pin.Y))
                            AppendValue(node2, "IsBrownColor", u1u2.IsBrownColor.ToString())
                            AppendValue(node2, "Text", u1u2.Text)
                            AppendValue(node2, "FloorKey", CStr(u1u2.FloorKey))

                        End If
                    Next
                End If
            Next
            '-----------------------------------------------------------------------------------------------------'
            ' 2013/09/03 add end
            '-----------------------------------------------------------------------------------------------------'
            node = AppendElement(parent, "DecorationLineData")
            '-----------------------------------------------------------------------------------------------------'
            ' 2013/09/03 add begin
            '-----------------------------------------------------------------------------------------------------'
            For Each targetFloor As Floor In Floors
                ' Decoration lines follow the same per-floor filtering as the text items above.
                If targetFloor.ManualWiringFlag Then
                    For Each line As DecorationLineData In _decorationLineDataList
                        If targetFloor.Key = line.FloorKey Then

                            Dim node2 As XmlElement
                            ' Each line is stored by both of its end pins, its colour flag and its
                            ' floor key.
                            node2 = AppendElement(node, "Item")
                            AppendValue(node2, "x1", CStr(line.Pin1.X))
                            AppendValue(node2, "y1", CStr(line.Pin1.Y))
                            AppendValue(node2, "x2", CStr(line.Pin2.X))
                            AppendValue(node2, "y2", CStr(line.Pin2.Y))
                            AppendValue(node2, "IsBrownColor", line.IsBrownColor.ToString())
                            AppendValue(node2, "FloorKey", CStr(line.FloorKey))

                        End If
                    Next
                End If
            Next
            '-------------------------------------------------------------------------------------'
            ' 2013/09/03 add end
            '-------------------------------------------------------------------------------------'
        Else

            ' Outside the building case, the u1u2TextData and DecorationLineData containers are
            ' always created. They stay empty unless the system-level ManualWiringFlag is set.
            node = AppendElement(parent, "u1u2TextData")
            If ManualWiringFlag Then
                For Each u1u2 As U1U2TextData In _u1u2TextDataList
                    '-------------------------------------------------------------------------------------'
                    ' 2012/11/5 add begin
                    '-------------------------------------------------------------------------------------'
                    If isLargePAC Then
                        ' For a large PAC system, text items whose shape colour has the same ARGB
                        ' value as the U3U4 control-wire colour are skipped. The comparison is on
                        ' the full ARGB integer, so alpha counts too. Decoration lines below get
                        ' no such filter.
                        If u1u2.Shape.TextColor.ToArgb.Equals(SpgDrawingConfig.ControlWire_U3U4.ToArgb()) Then
                            Continue For
                        End If
                    End If
                    '-------------------------------------------------------------------------------------'
                    ' 2012/11/5 add end
                    '-------------------------------------------------------------------------------------'

                    Dim node2 As XmlElement
                    node2 = AppendElement(node, "Item")
                    AppendValue(node2, "x", CStr(u1u2.Pin.X))
                    AppendValue(node2, "y", CStr(u1u2.Pin.Y))
                    AppendValue(node2, "IsBrownColor", u1u2.IsBrownColor.ToString())
                    AppendValue(node2, "Text", u1u2.Text)
                    AppendValue(node2, "FloorKey", CStr(u1u2.FloorKey))
                Next
            End If

            ' Every decoration line is written when manual wiring is on, with no floor filter and
            ' no colour filter.
            node = AppendElement(parent, "DecorationLineData")
            If ManualWiringFlag Then
                For Each data As DecorationLineData In _decorationLineDataList
                    Dim node2 As XmlElement
                    node2 = AppendElement(node, "Item")
                    AppendValue(node2, "x1", CStr(data.Pin1.X))
                    AppendValue(node2, "y1", CStr(data.Pin1.Y))
                    AppendValue(node2, "x2", CStr(data.Pin2.X))
                    AppendValue(node2, "y2", CStr(data.Pin2.Y))
                    AppendValue(node2, "IsBrownColor", data.IsBrownColor.ToString())
                    AppendValue(node2, "FloorKey", CStr(data.FloorKey))
                Next
            End If
        End If

        ' Manual Power Wiring
        AppendValue(parent, "ManualPowerWiringFlag", _manualPowerWiringFlag.ToString)
        ' Power wiring uses the same structure as signal wiring: a per-floor branch for buildings
        ' with floors, and a system-level branch otherwise.
        AppendValue(parent, "PowerWiringCreateCount", _powerWiringCreateCount.ToString)

        ' Circuit breakers, power supply texts and power decoration lines are each written only
        ' for floors whose ManualPowerWiringFlag is set and whose key matches the item's FloorKey.
        ' Unlike the signal-wiring items, each of these items writes its own XML into the
        ' container.
        If Me.FloorStructure = FloorStructureKey.Building AndAlso Floors.Any Then
            node = AppendElement(parent, "CircuitBreakerData")
            '--------------------------------------------------------------------------------------------------'
            ' 2013/08/20 add begin
            '--------------------------------------------------------------------------------------------------'
            For Each targetFloor As Floor In Floors
                If targetFloor.ManualPowerWiringFlag Then
                    For Each breaker As CircuitBreakerData In _circuitBreakerDataList
                        If targetFloor.Key = breaker.FloorKey Then
                            ' The breaker appends itself directly into the CircuitBreakerData
                            ' container.
                            breaker.AppendXml(node)
                        End If
                    Next
                End If
            Next
            '--------------------------------------------------------------------------------------------------'
            ' 2013/08/20 add end
            '--------------------------------------------------------------------------------------------------'

            node = AppendElement(parent, "PowerSupplyTextData")
            '--------------------------------------------------------------------------------------------------'
            ' 2013/09/04 add begin
            '--------------------------------------------------------------------------------------------------'
            For Each targetFloor As Floor In Floors
                If targetFloor.ManualPowerWiringFlag Then
                    For Each textData As PowerSupplyTextData In _powerSupplyTextDataList
                        If targetFloor.Key = textData.FloorKey Then
                            textData.AppendXml(node)
                        End If
                    Next
                End If
            Next
            '--------------------------------------------------------------------------------------------------'
            ' 2013/09/04 add end
            '--------------------------------------------------------------------------------------------------'

            node = AppendElement(parent, "PowerDecorationLineData")
            '--------------------------------------------------------------------------------------------------'
            ' 2013/09/04 add begin
            '--------------------------------------------------------------------------------------------------'
            For Each targetFloor As Floor In Floors
                If targetFloor.ManualPowerWiringFlag Then
                    For Each data As PowerDecorationLineData In _powerDecorationLineDataList
                        If targetFloor.Key = data.FloorKey Then
                            data.AppendXml(node)
                        End If
                    Next
                End If
            Next
            '--------------------------------------------------------------------------------------------------'
            ' 2013/09/04 add end
            '--------------------------------------------------------------------------------------------------'
        Else

            ' The three power containers are always created. They are filled only when the
            ' system-level ManualPowerWiringFlag is set.
            node = AppendElement(parent, "CircuitBreakerData")
            If ManualPowerWiringFlag Then
                For Each breaker As CircuitBreakerData In _circuitBreakerDataList
                    breaker.AppendXml(node)
                Next
            End If

            node = AppendElement(parent, "PowerSupplyTextData")
            If ManualPowerWiringFlag Then
                For Each textData As PowerSupplyTextData In _powerSupplyTextDataList
                    textData.AppendXml(node)
                Next
            End If

            node = AppendElement(parent, "PowerDecorationLineData")
            If ManualPowerWiringFlag Then
                For Each data As PowerDecorationLineData In _powerDecorationLineDataList
                    data.AppendXml(node)
                Next
            End If
        End If
        ' System Combination 2013/09/24
        AppendValue(parent, "FreeCombination", _freeCombination.ToString)
        'ADD START 20131028 SEER Mode
        AppendValue(parent, "SEERMode", CInt(SEERMode).ToString)
        'ADD  E N D 20131028 SEER Mode


        AppendValue(parent, "DxCorrect_Cool", _dxCorrect_Cool.ToString)
        AppendValue(parent, "DxCorrect_Heat", _dxCorrect_Heat.ToString)

        ' PipingFactor is written as its integer code.
        AppendValue(parent, "PipingFactor", CInt(PipingFactor).ToString()) ' add 20200709 for 切管係数対応.
        AppendValue(parent, "CancelIUCountErrorCheck", CancelIUCountErrorCheck.ToString()) ' add 20231018 #3322.

        ' Middle Capacity PAC System #4155 2016/06/20
        If Me._largePACDetail IsNot Nothing Then
            ' Pac Detail
            AppendValue(parent, "LargePACDetail", Me._largePACDetail.Key.ToString())

            ' For each large PAC position, a container is named PacUnit followed by the position's
            ' integer code. A position with code 1 gives "PacUnit1". Each container holds that
            ' position's outdoor units, outdoor tubes, outdoor branches and balance pipe size. All
            ' of this is written only when _largePACDetail is set, and its key comes first.
            For Each de As KeyValuePair(Of LargePACSysPos, LargePACunit) In Me._largePACUnits
                node = AppendElement(parent, "PacUnit" & CInt(de.Key).ToString)
                Dim nodeU As XmlElement = AppendElement(node, "OutdoorUnits")
                de.Value.Units.AppendXml(nodeU)
                nodeU = AppendElement(node, "OuTubes")
                de.Value.OuTubes.AppendXml(nodeU)
                nodeU = AppendElement(node, "OuBranches")
                de.Value.OuBranches.AppendXml(nodeU)
                ' This is the position's own balance pipe size, separate from the system-level
                ' BalancePipeSize written earlier.
                AppendValue(node, "BalancePipeSize", de.Value.BalancePipeSize.ToString())
            Next
        End If
        ' #Issue 3058 & 3064
        AppendValue(parent, "ZoningTempControl", CInt(_zoningTempControl).ToString())
        AppendValue(parent, "DefaultSet_LeakDetector", _defaultSet_LeakDetector.ToString())
        AppendValue(parent, "DefaultSet_BatteryKit", _defaultSet_BatteryKit.ToString())
        ' The value name LegistCompliance holds _legislCompEN378. EN378Tox holds the related
        ' toxicity setting.
        AppendValue(parent, "LegistCompliance", _legislCompEN378.ToString)
        AppendValue(parent, "EN378Tox", _legislCompEN378_Tox.ToString)
        ' 2022.12.19 配管計算アドオン対応 add start
        AppendValue(parent, "CalcPressureLoss", _calcPressureLoss.ToString)
        ' 2022.12.19 配管計算アドオン対応 add end
        ' 2022.08.09 TBC-1115 Raw High MLTの温度指定可能 add start
        If FixedDatas.PerformanceData.Any Then
            ' The three AHU values are written only when FixedDatas.PerformanceData has at least
            ' one entry. Otherwise they are absent from the XML.
            AppendValue(parent, "AhuTevaTemperature", AhuTevaTemperature.ToString)
            AppendValue(parent, "AhuRequireCooling", AhuRequireCooling.ToString)
            AppendValue(parent, "AhuRequireHeating", AhuRequireHeating.ToString)
        End If
        ' 2022.08.09 TBC-1115 Raw High MLTの温度指定可能 add end
        '2023/02/21 #4384 Fix Include/Exclude setting not reflecting on the model/no in system section
        AppendValue(parent, "OperationalLoad", OperationalLoad)
        '#4364 SHRM-u Add ShakinetsuJPMiniR32（R32 MiniFWD Ver.2）
        AppendValue(parent, My.Resources.JPMini_RenewalType, CInt(_jpmini_RenewalType).ToString)
        '↓#5876 予熱用パラメータ.
AppendValue(parent, "CorrectIuCapa", _correctIuCapa.ToString)
'↑#5876
End Sub
End Class
