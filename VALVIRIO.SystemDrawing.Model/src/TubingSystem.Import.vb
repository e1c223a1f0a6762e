' Copies one tubing system's settings, drawing objects and comments into this instance. The steps
' run in a fixed order: base data and page layers first, then the plain settings, then every
' object collection when isObjectImport is set, then the comments, and finally the remaining
' calculation settings, background objects and large PAC units. When attributeOnly is set,
' existing objects are found by the source keys and updated in place. Otherwise each collection is
' cleared and rebuilt with new objects under the same keys. During a rebuild, a dictionary links
' each source comment to the new object that owns it, and the comment pass uses it to reattach
' owners and name texts.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects


Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region " Methods "
    ''' <summary>
    ''' 指定されたデータをインポートする
    ''' </summary>
    ''' <param name="item"></param>
    ''' <exclude />
    Public Overloads Sub Import(ByVal item As TubingSystem, ByVal attributeOnly As Boolean, ByVal shapeImport As Boolean, Optional ByVal isObjectImport As Boolean = True)
        ' The base class import runs before any of this class's own state is copied.
        MyBase.Import(item)

        ' Layers are merged, not replaced. A layer whose key already exists here keeps its current
        ' content, and only new keys are added and filled. For example, if the source has layers A
        ' and B and this page already has A, only B is added and imported.
        For Each layer In item.SdoPage.Layers
            If _sdoPage.Layers.Contains(layer.Key) Then
                '同じLayerがすでに存在する為、無視
                Continue For
            End If
            ' Add(key) returns the newly created layer, which then takes its content from the
            ' source layer.
            Me._sdoPage.Layers.Add(layer.Key).Import(layer)
        Next

        ' These settings are copied in every mode, whatever isObjectImport, attributeOnly or
        ' shapeImport are.
        _order = item.Order
        _canvasBlockCount = item.CanvasBlockCount
        _canvasBlockCount_X = item.CanvasBlockCount_X
        _canvasBlockCount_Y = item.CanvasBlockCount_Y
        _setOutdoorUnit = item.SetOutdoorUnit
        _outDoorUnitBetweenElevation = item.OutDoorUnitBetweenElevation
        Me.UseMaxCapacityByCustom = item.UseMaxCapacityByCustom
        _operationMode = item.OperationMode
        _tubeSizeManualSelect = item.TubeSizeManualSelect
        _tubeEquivalentLengthCalcType = item.TubeEquivalentLengthCalcType
        _equivalentLengthRatio = item.EquivalentLengthRatio
        _isBendCountValid = item.IsBendoCountValid
        Me.CadDrawingNo = item.CadDrawingNo

        ' Reads the source's private field directly, which Visual Basic allows between instances
        ' of the same class.
        Me._unitPerLow = item._unitPerLow
        Me.CorrectedOUCapacityCool = item.CorrectedOUCapacityCool
        Me.CorrectedOUCapacityHeat = item.CorrectedOUCapacityHeat
        Me.IURequiredSumCool = item.IURequiredSumCool
        Me.IURequiredSumHeat = item.IURequiredSumHeat
        Me.StdDiversityValue = item.StdDiversityValue

        ' A new dictionary is always created, so the two systems never share one. A source value
        ' of Nothing leaves this system with an empty dictionary rather than Nothing.
        Me.TotalElevation = New Dictionary(Of String, Decimal)()
        If item.TotalElevation IsNot Nothing Then
            For Each elevation In item.TotalElevation
                Me.TotalElevation.Add(elevation.Key, elevation.Value)
            Next

        End If
        ' Rooms and floors are handed to their own collections' Import methods, and this happens
        ' before any unit is imported.
        Me._Rooms.Import(item.Rooms)
        Me._Floors.Import(item.Floors)
        Me._activeFloor = item.ActiveFloor

        ' When isObjectImport is False, this whole block is skipped: no unit, tube, part, wiring
        ' list or comment is touched, and only the settings outside the block are copied.
        If isObjectImport Then
            ' Filled only on the rebuild path. It maps each source comment to the new object
            ' created for that comment's source owner, so the comment pass can point each new
            ' comment at the new object and not at the object in the source system.
            Dim comment2ParentDic As New Dictionary(Of Comment, Object)
            '外部ユニットのImport
            If attributeOnly = True Then
                ' Attribute-only path: Item(key) looks up an object that is already present, so
                ' this system must already hold an outdoor unit under every key in the source.
                ' Nothing is added or removed.
                For Each srcOutdoorUnit In item.OutdoorUnits
                    Me._outdoorUnits.Item(srcOutdoorUnit.Key).Import(srcOutdoorUnit, shapeImport)
                Next
            Else
                ' Rebuild path: the old units are discarded, and a new unit is created under each
                ' source key and filled from its source.
                Me._outdoorUnits.Clear()
                For Each srcOutdoorUnit In item.OutdoorUnits
                    Dim outdoorUnitNew = Me._outdoorUnits.Add(srcOutdoorUnit.Key)
                    outdoorUnitNew.Import(srcOutdoorUnit, shapeImport)

                    ' Every comment of the source is scanned for each unit, so the cost grows as
                    ' units times comments. The same pattern repeats for each collection below
                    ' that maps comments.
                    For Each cmt In item.Comments
                        If cmt.OwnerObject IsNot srcOutdoorUnit Then
                            Continue For
                        End If

                        ' Dictionary.Add throws when a key is repeated, so across all the loops
                        ' below each source comment may be matched by only one source object.
                        comment2ParentDic.Add(cmt, outdoorUnitNew)
                    Next

                Next
            End If


            '室内ユニットのImport
            If attributeOnly = True Then
                For Each srcIndoorUnit In item.IndoorUnits
                    ' Indoor units get False as their third import argument on both paths.
                    Me._indoorUnits.Item(srcIndoorUnit.Key).Import(srcIndoorUnit, shapeImport, False)
                Next
            Else
                Me._indoorUnits.Clear()
                For Each srcIndoorUnit In item.IndoorUnits
                    Dim indoorUnitNew = Me._indoorUnits.Add(srcIndoorUnit.Key)
                    indoorUnitNew.Import(srcIndoorUnit, shapeImport, False)

                    For Each cmt In item.Comments
                        If cmt.OwnerObject IsNot srcIndoorUnit Then
                            Continue For
                        End If

                        comment2ParentDic.Add(cmt, indoorUnitNew)
                    Next
                Next
            End If

            '熱交換換気のImport
            If attributeOnly = True Then
                For Each srcVentilator In item.Ventilators
                    Me._ventilators.Item(srcVentilator.Key).Import(srcVentilator, shapeImport)
                Next
            Else
                ' Ventilators follow the same clear, create, import and map-comments pattern as
                ' the outdoor and indoor units.
                Me._ventilators.Clear()
                For Each srcVentilator In item.Ventilators
                    Dim ventilatorNew = Me._ventilators.Add(srcVentilator.Key)
                    ventilatorNew.Import(srcVentilator, shapeImport)
                    For Each cmt In item.Comments
                        If cmt.OwnerObject IsNot srcVentilator Then
                            Continue For
                        End If

                        comment2ParentDic.Add(cmt, ventilatorNew)
                    Next
                Next
            End If

            '配管のImport
            If attributeOnly = True Then
                For Each srcTube In item.Tubes
                    Me._tubes.Item(srcTube.Key).Import(srcTube, shapeImport)
                Next
                For Each srcTube In item.OuConnectTubes
                    ' Outdoor-connection tubes and vertical tubes always get False for the shape
                    ' argument, whatever shapeImport is.
                    Me._ouConnectTubes.Item(srcTube.Key).Import(srcTube, False)
                Next
                For Each srcTube In item.VerticalTubes
                    Me._verticalTubes.Item(srcTube.Key).Import(srcTube, False)
                Next
            Else
                Me._tubes.Clear()
                For Each srcTube In item.Tubes
                    Dim tubeNew = Me._tubes.Add(srcTube.Key)
                    tubeNew.Import(srcTube, shapeImport)

                    For Each cmt In item.Comments
                        If cmt.OwnerObject IsNot srcTube Then
                            Continue For
                        End If

                        ' A comment owned by a tube is later set as that new tube's SizeText in
                        ' the comment pass.
                        comment2ParentDic.Add(cmt, tubeNew)
                    Next

                Next

                ' Outdoor-connection tubes do take part in comment mapping, so their comments also
                ' get the new tube as owner and SizeText.
                Me._ouConnectTubes.Clear()
                For Each srcTube In item.OuConnectTubes
                    Dim tubeNew = Me._ouConnectTubes.Add(srcTube.Key)
                    tubeNew.Import(srcTube, False)
                    For Each cmt In item.Comments
                        If cmt.OwnerObject IsNot srcTube Then
                            Continue For
                        End If

                        comment2ParentDic.Add(cmt, tubeNew)
                    Next
                Next


                ' Vertical tubes are rebuilt without comment mapping, so any comment they own is
                ' not in the map and keeps the owner that its own Import gives it.
                Me._verticalTubes.Clear()
                For Each srcTube In item.VerticalTubes
                    Dim tubeNew = Me._verticalTubes.Add(srcTube.Key)
                    tubeNew.Import(srcTube, False)
                Next
            End If

            '分岐槽のImport
            If attributeOnly Then
                For Each srcBranch In item.Branches
                    Me._branches.Item(srcBranch.Key).Import(srcBranch, shapeImport)
                Next

                For Each srcBranch In item.OuConnectBranches
                    Me._ouConnectBranches.Item(srcBranch.Key).Import(srcBranch, False)
                Next
            Else
                ' Branches are rebuilt from the source and their comments are mapped, so each
                ' later becomes the NameText of the new branch.
                Me._branches.Clear()
                For Each srcBranch In item.Branches
                    Dim branchNew = Me._branches.Add(srcBranch.Key)
                    branchNew.Import(srcBranch, shapeImport)

                    For Each cmt In item.Comments
                        If cmt.OwnerObject IsNot srcBranch Then
                            Continue For
                        End If

                        comment2ParentDic.Add(cmt, branchNew)
                    Next

                Next

                ' Outdoor-connection branches are mapped in the same way but are always imported
                ' with False for the shape argument.
                Me._ouConnectBranches.Clear()

                For Each srcBranch In item.OuConnectBranches
                    Dim branchNew = Me._ouConnectBranches.Add(srcBranch.Key)
                    branchNew.Import(srcBranch, False)

                    For Each cmt In item.Comments
                        If cmt.OwnerObject IsNot srcBranch Then
                            Continue For
                        End If

                        comment2ParentDic.Add(cmt, branchNew)
                    Next
                Next
            End If

            'ヘッダージョイントのImport
            If attributeOnly = True Then
                For Each srcHeaderJoint In item.HeaderJoints
                    Me._headerJoints.Item(srcHeaderJoint.Key).Import(srcHeaderJoint, shapeImport)
                Next
            Else
                Me._headerJoints.Clear()
                For Each srcHeaderJoint In item.HeaderJoints
                    Dim headerJointNew = Me._headerJoints.Add(srcHeaderJoint.Key)
                    headerJointNew.Import(srcHeaderJoint, shapeImport)

                    For Each cmt In item.Comments
                        If cmt.OwnerObject IsNot srcHeaderJoint Then
                            Continue For
                        End If

                        comment2ParentDic.Add(cmt, headerJointNew)
                    Next
                Next
            End If

            'フローセレクタのImport
            If attributeOnly = True Then
                For Each srcFlowSelector In item.FlowSelectors
                    Me._flowSelectors.Item(srcFlowSelector.Key).Import(srcFlowSelector, shapeImport)
                Next
            Else
                Me._flowSelectors.Clear()
                For Each srcFlowSelector In item.FlowSelectors
                    Dim flowSelectorNew = Me._flowSelectors.Add(srcFlowSelector.Key)
                    flowSelectorNew.Import(srcFlowSelector, shapeImport)
                    '日本様用（変位流量の名称）
                    For Each cmt In item.Comments
                        ' Only comments owned by this source selector are considered.
                        If Not cmt.OwnerObject Is srcFlowSelector Then Continue For
                        ' The comment whose key equals the selector's room-name shape key is left
                        ' out of the map. It is therefore neither given the new selector as owner
                        ' nor assigned as its NameText in the comment pass.
                        If cmt.Key = srcFlowSelector.RoomNameShapeKey Then Continue For
                        comment2ParentDic.Add(cmt, flowSelectorNew)
                    Next
                Next
            End If

            'パーツのImport
            If attributeOnly = True Then
                ' Part imports take only the source object, except shutoff valves, which get True
                ' on both paths. No part comments are put in the map here.
                For Each srcPmvKit In item.PMVKits
                    Me._pmvKits.Item(srcPmvKit.Key).Import(srcPmvKit)
                Next
                For Each srcBallValve In item.BallValves
                    Me._ballValves.Item(srcBallValve.Key).Import(srcBallValve)
                Next
                For Each srcEndCap In item.EndCaps
                    Me._endCaps.Item(srcEndCap.Key).Import(srcEndCap)
                Next
                For Each srcShutoffValve In item.ShutoffValves
                    Me._shutoffValves.Item(srcShutoffValve.Key).Import(srcShutoffValve, True)
                Next
                For Each srcLeakDetectorIF In item.LeakDetectorIFs
                    Me._leakDetectorIFs.Item(srcLeakDetectorIF.Key).Import(srcLeakDetectorIF)
                Next
            Else
                Me._pmvKits.Clear()
                For Each srcPmvKit In item.PMVKits
                    Dim pmvKitNew = Me._pmvKits.Add(srcPmvKit.Key)
                    pmvKitNew.Import(srcPmvKit)

                Next
                Me._ballValves.Clear()
                For Each srcBallValve In item.BallValves
                    Dim ballValveNew = Me._ballValves.Add(srcBallValve.Key)
                    ballValveNew.Import(srcBallValve)
                Next
                Me._endCaps.Clear()
                For Each srcEndCap In item.EndCaps
                    Dim endCapNew = Me._endCaps.Add(srcEndCap.Key)
                    endCapNew.Import(srcEndCap)
                Next
                Me._shutoffValves.Clear()
                For Each srcShutoffValve In item.ShutoffValves
                    Dim shutoffValveNew = Me._shutoffValves.Add(srcShutoffValve.Key)
                    shutoffValveNew.Import(srcShutoffValve, True)
                Next
                ' Page breaks are handled only on the rebuild path; the attribute-only path leaves
                ' them as they are.
                Me._pageBreaks.Clear()
                For Each srcPageBreak In item.PageBreaks
                    Dim pageBreakNew = Me._pageBreaks.Add(srcPageBreak.Key)
                    pageBreakNew.Import(srcPageBreak)
                Next
                Me._leakDetectorIFs.Clear()
                For Each srcLeakDetectorIF In item.LeakDetectorIFs
                    Dim leakDetectorIFNew = Me._leakDetectorIFs.Add(srcLeakDetectorIF.Key)
                    leakDetectorIFNew.Import(srcLeakDetectorIF)
                Next
            End If

            '立て管のImport
            If attributeOnly = True Then
                ' Risers, control wires, link systems and power wires below are copied or rebuilt
                ' with shapeImport but without any comment mapping.
                For Each srcRiser In item.Risers
                    Me._risers.Item(srcRiser.Key).Import(srcRiser, shapeImport)
                Next
            Else
                Me._risers.Clear()
                For Each srcRiser In item.Risers
                    Dim riserNew = Me._risers.Add(srcRiser.Key)
                    riserNew.Import(srcRiser, shapeImport)
                Next
            End If

            'コントロールワイヤーのImport
            If attributeOnly = True Then
                For Each srcControlWire In item.ControlWires
                    Me._controlWires.Item(srcControlWire.Key).Import(srcControlWire, shapeImport)
                Next
            Else
                Me._controlWires.Clear()
                For Each srcControlWire In item.ControlWires
                    Dim controlWireNew = Me._controlWires.Add(srcControlWire.Key)
                    controlWireNew.Import(srcControlWire, shapeImport)
                Next

            End If

            'リンクシステムのImport
            If attributeOnly = True Then
                For Each srcLinkSystem In item.LinkSystems
                    Me._linkSystems.Item(srcLinkSystem.Key).Import(srcLinkSystem, shapeImport)
                Next
            Else
                Me._linkSystems.Clear()
                For Each srcLinkSystem In item.LinkSystems
                    Dim linkSystemNew = Me._linkSystems.Add(srcLinkSystem.Key)
                    linkSystemNew.Import(srcLinkSystem, shapeImport)
                Next

            End If

            '電力線配線モード
            If attributeOnly Then
                For Each srcPowerWire In item.PowerWires
                    Me._powerWires.Item(srcPowerWire.Key).Import(srcPowerWire, shapeImport)
                Next
            Else
                Me._powerWires.Clear()
                For Each srcPowerWire In item.PowerWires
                    Dim powerWireNew = Me._powerWires.Add(srcPowerWire.Key)
                    powerWireNew.Import(srcPowerWire, shapeImport)
                Next
            End If

            'U1U2の基幹情報リスト
            Me.ManualWiringFlag = item.ManualWiringFlag
            ' Each text entry is copied into a new instance rather than shared with the source.
            ' This system's page is passed only on the rebuild path; the attribute-only path
            ' passes False and Nothing.
            If attributeOnly = True Then
                For Each srcU1u2TextData In item.U1U2TextDataList
                    Dim u1u2TextDataNew As New U1U2TextData()
                    u1u2TextDataNew.Import(srcU1u2TextData, False, Nothing)
                    Me._u1u2TextDataList.Add(u1u2TextDataNew)
                Next
            Else
                Me._u1u2TextDataList.Clear()
                For Each srcU1u2TextData In item.U1U2TextDataList
                    Dim u1u2TextDataNew As New U1U2TextData()
                    ' With True and this system's own page, the rebuilt text entries are tied to
                    ' this drawing and not to the source's.
                    u1u2TextDataNew.Import(srcU1u2TextData, True, Me._sdoPage)
                    Me._u1u2TextDataList.Add(u1u2TextDataNew)
                Next
            End If

            'Decoration線の基幹情報リスト
            If attributeOnly = True Then
                For Each srcDecorationLineData In item.DecorationLineDataList
                    Dim DecorationLineDataNew As New DecorationLineData()
                    DecorationLineDataNew.Import(srcDecorationLineData, False, Nothing)
                    Me._decorationLineDataList.Add(DecorationLineDataNew)
                Next
            Else
                Me._decorationLineDataList.Clear()
                For Each srcDecorationLineData In item.DecorationLineDataList
                    Dim DecorationLineDataNew As New DecorationLineData()
                    ' Decoration line entries follow the same rule: new instances, with the page
                    ' passed only when rebuilding.
                    DecorationLineDataNew.Import(srcDecorationLineData, True, Me._sdoPage)
                    Me._decorationLineDataList.Add(DecorationLineDataNew)
                Next

            End If

            ''''''電源線・Decoration線関係''''''

            Me.ManualPowerWiringFlag = item.ManualPowerWiringFlag
            ' Like ManualWiringFlag above, these two values are copied only inside the
            ' isObjectImport block, unlike the settings outside it.
            Me.PowerWiringCreateCount = item.PowerWiringCreateCount
            'format2、5用
            If attributeOnly = True Then
                ' Circuit breaker, power supply text and power decoration line lists below all use
                ' the same pattern: a new instance per source entry, with this page passed only on
                ' the rebuild path.
                For Each srcCircuitBreakerData In item.CircuitBreakerDataList
                    Dim circuitBreakerDataNew As New CircuitBreakerData()
                    circuitBreakerDataNew.Import(srcCircuitBreakerData, False, Nothing)
                    Me._circuitBreakerDataList.Add(circuitBreakerDataNew)
                Next
            Else
                Me._circuitBreakerDataList.Clear()
                For Each srcCircuitBreakerData In item.CircuitBreakerDataList
                    Dim circuitBreakerDataNew As New CircuitBreakerData()
                    circuitBreakerDataNew.Import(srcCircuitBreakerData, True, Me._sdoPage)
                    Me._circuitBreakerDataList.Add(circuitBreakerDataNew)
                Next
            End If

            'Format3用
            If attributeOnly = True Then
                For Each srcPowerSupplyTextData In item.PowerSupplyTextDataList
                    Dim powerSupplyTextDataNew As New PowerSupplyTextData()
                    powerSupplyTextDataNew.Import(srcPowerSupplyTextData, False, Nothing)
                    Me._powerSupplyTextDataList.Add(powerSupplyTextDataNew)
                Next
            Else
                Me._powerSupplyTextDataList.Clear()
                For Each srcPowerSupplyTextData In item.PowerSupplyTextDataList
                    Dim powerSupplyTextDataNew As New PowerSupplyTextData()
                    powerSupplyTextDataNew.Import(srcPowerSupplyTextData, True, Me._sdoPage)
                    Me._powerSupplyTextDataList.Add(powerSupplyTextDataNew)
                Next
            End If

            If attributeOnly = True Then
                For Each srcPowerDecorationLineData In item.PowerDecorationLineDataList
                    Dim powerDecorationLineDataNew As New PowerDecorationLineData()
                    powerDecorationLineDataNew.Import(srcPowerDecorationLineData, False, Nothing)
                    Me._powerDecorationLineDataList.Add(powerDecorationLineDataNew)
                Next
            Else
                Me._powerDecorationLineDataList.Clear()
                For Each srcPowerDecorationLineData In item.PowerDecorationLineDataList
                    Dim powerDecorationLineDataNew As New PowerDecorationLineData()
                    powerDecorationLineDataNew.Import(srcPowerDecorationLineData, True, Me._sdoPage)
                    Me._powerDecorationLineDataList.Add(powerDecorationLineDataNew)
                Next
            End If

            ''''''電源線・Decoration線関係''''''

            Dim nameCmt As Comment = Nothing

            ' Comments are imported last so that every new owner object already exists and
            ' comment2ParentDic is complete. On the attribute-only path existing comments are
            ' updated by key and their owners are left unchanged.
            If attributeOnly = True Then
                For Each cmt In item.Comments
                    Me._comments.Item(cmt.Key).Import(cmt, shapeImport)
                    If cmt.Status = CommentStatusKeys.TS_Name Then
                        ' On this path the name comment is the comment already present here under
                        ' the source key, not a new one.
                        nameCmt = Me._comments.Item(cmt.Key)
                    End If
                Next
            Else
                Me._comments.Clear()
                For Each cmt In item.Comments
                    ' Each comment is recreated under its source key, so keys stay the same
                    ' between the two systems.
                    Dim cmtNew = Me._comments.Add(cmt.Key)
                    cmtNew.Import(cmt, shapeImport)

                    ' Only comments found in the map get a new owner. The others, for example
                    ' those of vertical tubes, keep whatever their own Import set.
                    If comment2ParentDic.ContainsKey(cmt) Then
                        cmtNew.OwnerObject = comment2ParentDic.Item(cmt)

                        ' The new owner's type decides the back-reference: a tube stores the
                        ' comment as SizeText, while header joints, branches, flow selectors and
                        ' leak detector interfaces store it as NameText. Outdoor units, indoor
                        ' units and ventilators only become the comment's owner.
                        If TypeOf comment2ParentDic.Item(cmt) Is Tube Then
                            CType(comment2ParentDic.Item(cmt), Tube).SizeText = cmtNew
                        ElseIf TypeOf comment2ParentDic.Item(cmt) Is HeaderJoint Then
                            CType(comment2ParentDic.Item(cmt), HeaderJoint).NameText = cmtNew
                        ElseIf TypeOf comment2ParentDic.Item(cmt) Is Branch Then
                            CType(comment2ParentDic.Item(cmt), Branch).NameText = cmtNew
                        ElseIf TypeOf comment2ParentDic.Item(cmt) Is FlowSelector Then
                            CType(comment2ParentDic.Item(cmt), FlowSelector).NameText = cmtNew
                        ElseIf TypeOf comment2ParentDic.Item(cmt) Is LeakDetectorIF Then
                            CType(comment2ParentDic.Item(cmt), LeakDetectorIF).NameText = cmtNew
                        End If
                    End If

                    ' If more than one source comment has the system-name status, the last one in
                    ' enumeration order wins.
                    If cmt.Status = CommentStatusKeys.TS_Name Then
                        nameCmt = cmtNew
                    End If
                Next
            End If

            'コメントの名前から取得した名称設定を行う
            If _nameComment Is Nothing And nameCmt IsNot Nothing Then
                ' The name comment is set only if this system has none yet, so an existing name
                ' comment is never replaced by an import.
                _nameComment = nameCmt
            End If

        End If

        ' From here on, values are copied whether or not the object collections were imported.
        Me.Product = item.Product
        Me.UnitType = item.UnitType
        Me._maximumBuildingDiversity = item._maximumBuildingDiversity
        Me._isUseMaximumBuildingDiversity = item._isUseMaximumBuildingDiversity

        Me.TempIUCoolSpecialFactor = item.TempIUCoolSpecialFactor
        Me.TempIUHeatSpecialFactor = item.TempIUHeatSpecialFactor
        Me.TempOUCoolSpecialFactor = item.TempOUCoolSpecialFactor
        Me.TempOUHeatSpecialFactor = item.TempOUHeatSpecialFactor
        Me.LiftIUCoolSpecialFactor = item.LiftIUCoolSpecialFactor
        Me.LiftIUHeatSpecialFactor = item.LiftIUHeatSpecialFactor

        Me.AutomaticFarthestPipeLength = item.AutomaticFarthestPipeLength
        Me.ManualMainPipeLength = item.ManualMainPipeLength
        Me.ManualBranchngPipeLength = item.ManualBranchngPipeLength
        Me.ManualIndoorUnitConnectPipeLength = item.ManualIndoorUnitConnectPipeLength

        Me.PMVKitSeries = item.PMVKitSeries

        Me.LoadSharing = item.LoadSharing
        Me.IndoorunitAutoSize = item.IndoorunitAutoSize
        _outdoorunitAutoSize = item.OutdoorunitAutoSize
        _highHeating = item._highHeating

        _autosizeOptionKey = item.AutosizeOptionKey
        _autoSizeCapacityRatio = item.AutoSizeCapacityRatio

        ' Each design condition is copied into a new instance, so the two systems do not share it.
        ' When the source has none, this system keeps its current value instead of being set to
        ' Nothing.
        If item.InnerDesignCondition IsNot Nothing Then
            Me.InnerDesignCondition = New SystemDrawing.Model.TemperatureBase()
            Me.InnerDesignCondition.Import(item.InnerDesignCondition)
        End If

        If item.OuterDesignCondition IsNot Nothing Then
            Me.OuterDesignCondition = New SystemDrawing.Model.TemperatureOuter()
            Me.OuterDesignCondition.Import(item.OuterDesignCondition)
        End If

        If item.FreshAirCondition IsNot Nothing Then
            Me.FreshAirCondition = New SystemDrawing.Model.TemperatureBase()
            Me.FreshAirCondition.Import(item.FreshAirCondition)
        End If

        ' These flags select imperial or metric display for each quantity type.
        Me.UseTemperatureImperial = item.UseTemperatureImperial
        Me.UseCapacityImperial = item.UseCapacityImperial
        Me.UseLengthImperial = item.UseLengthImperial
        Me.UseDiameterImperial = item.UseDiameterImperial
        Me.UseRefrigerantImperial = item.UseRefrigerantImperial
        Me.UseAirFlowImperial = item.UseAirFlowImperial
        Me.UsePressureImperial = item.UsePressureImperial
        Me.UseTemperatureImperial = item.UseTemperatureImperial
        Me.UseFsUnit = item.UseFsUnit

        Me.SystemDivision = item.SystemDivision
        Me.BalancePipeSize = item.BalancePipeSize
        Me.FloorStructure = item.FloorStructure

        ' Background objects are copied only when shapes are imported.
        If shapeImport Then
            Dim backGroundObjects As New List(Of BackGroundObject)
            ' Matching objects are collected first because the loop below adds to the same
            ' BackGroundCollection. Adding while enumerating that collection could break the
            ' enumeration. Only objects that belong to the source system's key and to the tubing
            ' system tool mode are taken.
            For Each srcBackGroundObject In Me._ownerCollection.Document.BackGroundCollection
                If Not srcBackGroundObject.SystemKey = item.Key Then Continue For
                If Not srcBackGroundObject.ToolMode = GlobalModule.ToolMode.TubingSystem Then Continue For
                backGroundObjects.Add(srcBackGroundObject)
            Next
            For Each srcBackGroundObject In backGroundObjects
                ' Add() creates an empty background object in the document, and Import fills it
                ' from the source and passes this system as the new owner.
                Me._ownerCollection.Document.BackGroundCollection.Add().Import(srcBackGroundObject, Me)
            Next
        End If

        'マネージャークライアントでの追加
        _eerA = item.EER_A
        ' EER and COP values are copied one to one, for each of the four suffixes.
        _eerB = item.EER_B
        _eerC = item.EER_C
        _eerD = item.EER_D

        _copA = item.COP_A
        _copB = item.COP_B
        _copC = item.COP_C
        _copD = item.COP_D

        _antiCorrosion = item.AntiCorrosion
        _heavyAntiCorrosion = item.HeavyAntiCorrosion

        _isHighAmbient = item.SelectHiAmbient
        _useHeatMax = item.UseHeatMax
        _pipeSizedownSMMSu = item.PipeSizedownSMMSu
        _pipeSizeDownR32JP = item.PipeSizeDownR32JP
        _pipeSizeDown_SHRM_u = item.PipeSizeDown_SHRM_u

        _pipeSizeDownSMMSeSTD = item.PipeSizeDownSMMSeSTD

        ' These are assigned through properties, unlike the field copies around them.
        LcType = item.LcType
        PhazeType = item.PhazeType
        LC_UseWireless = item.LC_UseWireless
        LC_DifferCombi = item.LC_DifferCombi
        IsCustom = item.IsCustom
        LCDetailsJPKey = item.LCDetailsJPKey
        DxIfType = item.DxIfType
        _imsCombination = item.IMSCombination
        _refrigerantSaveForSHRMe = item.RefrigerantSaveForSHRMe
        _pacCategory = item.PacCategory
        _ouWireLink = item.OuWireLink
        _freeCombination = item.FreeCombination
        _seerMode = item.SEERMode

        _dxCorrect_Cool = item.DxCorrect_Cool
        _dxCorrect_Heat = item._dxCorrect_Heat

        _pipingFactor = item.PipingFactor

        _renewalMode = item.RenewalMode

        _cancelIUCountErrorCheck = item.CancelIUCountErrorCheck
        _calcPressureLoss = item.CalcPressureLoss

        ' The large PAC detail is taken from FixedDatas by the source's key, so this system refers
        ' to the shared master entry and not to the source's own object.
        If Not item.LargePACDetail Is Nothing Then
            _largePACDetail = FixedDatas.LargePACDetails.Item(item.LargePACDetail.Key)

            ' Iterates system positions from System1 up to the position whose value is 2. Each
            ' position's units, outdoor tubes, outdoor branches and balance pipe size are copied
            ' separately.
            For sysPos As VALVIRIO.SystemDrawing.Model.GlobalModule.LargePACSysPos = VALVIRIO.SystemDrawing.Model.GlobalModule.LargePACSysPos.System1 To CType(2, VALVIRIO.SystemDrawing.Model.GlobalModule.LargePACSysPos)
                ' The set unit is resolved by key from FixedDatas.OutdoorUnits. If the key is not
                ' there, this position's current set unit is left unchanged.
                If Not item.LargePACUnits.Item(sysPos).SetUnit Is Nothing Then
                    Dim outdoorUnitKey As Integer = item.LargePACUnits.Item(sysPos).SetUnit.Key
                    If FixedDatas.OutdoorUnits.Contains(outdoorUnitKey) Then
                        _largePACUnits.Item(sysPos).SetUnit = FixedDatas.OutdoorUnits.Item(outdoorUnitKey)
                    End If
                End If

                ' Units, tubes and branches are added under their source keys. Tubes and branches
                ' are always imported without shapes.
                For Each unit In item.LargePACUnits.Item(sysPos).Units
                    Me._largePACUnits.Item(sysPos).Units.Add(unit.Key).Import(unit, shapeImport)
                Next

                For Each ouTube In item.LargePACUnits.Item(sysPos).OuTubes
                    Me._largePACUnits.Item(sysPos).OuTubes.Add(ouTube.Key).Import(ouTube, False)
                Next
                For Each ouBranch In item.LargePACUnits.Item(sysPos).OuBranches
                    Me._largePACUnits.Item(sysPos).OuBranches.Add(ouBranch.Key).Import(ouBranch, False)
                Next

                _largePACUnits.Item(sysPos).BalancePipeSize = item.LargePACUnits.Item(sysPos).BalancePipeSize
            Next

            ' Unit function points are refreshed once, after all positions have been imported, so
            ' the refresh sees the complete large PAC setup.
            _drawing.RefreshUnitFunctionPoints(GlobalModule.InputModeTypes.None)
        End If


        _zoningTempControl = item.ZoningTemperatureControl
        _defaultSet_LeakDetector = item.DefaultSet_LeakDetector
        _defaultSet_BatteryKit = item.DefaultSet_BattryKit
        _legislCompEN378 = item.LegislCompEN378
        _legislCompEN378_Tox = item.LegislCompEN378_Tox

        ' The AHU values are copied only when FixedDatas has performance data. Otherwise this
        ' system keeps its current AHU values.
        If FixedDatas.PerformanceData.Any() Then
            _ahuTevaTemperature = item.AhuTevaTemperature
            _ahuRequireCooling = item.AhuRequireCooling
            _ahuRequireHeating = item.AhuRequireHeating
        End If

        ' These last settings are copied in every mode, like the block after the object import.
        _operationalLoad = item.OperationalLoad
        _jpmini_RenewalType = item.JPMini_RenewalType
        _correctIuCapa = item.CorrectIuCapa

    End Sub
#End Region

End Class
