' Builds the edit context menu of the drawing window each time it is about to open, from whatever
' is selected on the active page. The opening handler walks the selection once, counting shapes by
' object type, layer and owner. An ordered chain of tests then maps those counts to one
' contextMenuKbn category, and the first test that holds wins. It hides every menu item and lets
' the branch for that category (or, in wiring mode, a block for mixed selections) show the items
' that apply and rebuild the model and room submenus. A last pass writes each shown item's caption
' from contextMenuItemsText, or cancels the opening when no item is left; the two private enums
' give the base layer keys that the counting step tests texts and valves against.
Imports System.ComponentModel
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

#Region "Private Member"

    ''' <summary>
    ''' Runs before the menu appears, and setting e.Cancel to True keeps it closed. The work is done
    ''' in a fixed order: count the selection, pick a category, hide all items, show the category's
    ''' items and store captions, then run the caption pass that decides whether the menu opens.
    ''' Every early Return leaves e.Cancel True, so the menu stays closed for that click.
    ''' </summary>
    Private Sub _editContextMenuStrip_Opening(sender As Object, e As CancelEventArgs) Handles _editContextMenuStrip.Opening

        ' System names for which the wiring-mode mixed-selection block and the empty-selection
        ' mode entries are not offered; both checks compare these strings with
        ' _activeSystem.SystemName.
        Dim OTHER_PRODUCT() As String = {"Central Controls", "Ventilators", "ERV", "3D View"}
        ' All counting and menu building needs both an active page and an active system, and so
        ' does the final caption pass.
        If _sdoWrapper.ActivePage IsNot Nothing AndAlso _activeSystem IsNot Nothing Then
            '選択中のオブジェクトの個数を数える。
            Dim outdoorUnitCnt As Integer = 0
            Dim indoorUnitCnt As Integer = 0
            Dim branchCnt As Integer = 0
            Dim headerCnt As Integer = 0
            Dim flowSelectorCnt As Integer = 0
            Dim multiFlowSelectorCnt As Integer = 0
            Dim pmvCnt As Integer = 0
            Dim pmvkitCnt As Integer = 0
            Dim commentCnt As Integer = 0
            Dim unitCmtCnt As Integer = 0
            Dim pipeCmtCnt As Integer = 0
            ' Counts texts whose base layer is LayerKeys.ShutoffValveComment. When a single such
            ' text is owned by a series 1 or 5 flow selector or by a ShutoffValve, it is moved out
            ' of this count into flowLineCnt or containFMSCnt.
            Dim portLineCnt As Integer = 0
            Dim otherCmtCnt As Integer = 0
            Dim ventilatorCnt As Integer = 0
            Dim riserCnt As Integer = 0
            Dim LeakDetectorIfCnt As Integer = 0
            Dim shutoffValveUnitCnt As Integer = 0
            ' Counts valve and flow-selector shapes that lie on the active floor's form of
            ' LayerKeys.KenbanLayerShutoffvalve. Such shapes are counted here instead of as flow
            ' selectors or valve units, and a selection made only of them becomes BatteryKit.
            Dim shoutoffValveCnt As Integer = 0
            Dim tubeCount As Integer = 0
            Dim wireCount As Integer = 0
            ' Number of selected shapes that reach the end of the Select Case. Shapes left with
            ' Continue For are not counted: dummy units in IsLC or IsRAC systems, power items
            ' whose colour type cannot change, and pull boxes. Every category test below compares
            ' a sum of counters with this value.
            Dim cnt As Integer = 0
            Dim powerWireCount As Integer = 0
            Dim CircuitBreakerCnt As Integer = 0
            Dim otherCount As Integer = 0
            Dim outdoorUnitAccCnt As Integer = 0
            Dim indoorUnitAccCnt As Integer = 0
            Dim decorationLineU1U2Cnt As Integer = 0
            Dim flowLineCnt As Integer = 0
            Dim containFMSCnt As Integer = 0

            ' Read only by the group-control decisions in the wiring-mode paths.
            Dim isIndoorUnitsFSCU As Boolean = False
            Dim isIndoorUnitGroupControl As Boolean = False
            Dim isVentilatorGroupControl As Boolean = False
            Dim isDxKitExist As Boolean = False
            Dim isFlexAirStandSelected As Boolean = False
            Dim isFlexAirStandExist As Boolean = False
            ' Bit flags, one per model family, OR'd into ExistModel, so that ExistModel records
            ' which families occur among the selected indoor units. The group-control checks later
            ' reject any mix of two families.
            Dim NormalModelBit As Byte = 1
            Dim FlexAirHwEmbeddedModelBit As Byte = 2
            Dim FlexAirStandMiniModelBit As Byte = 4
            Dim ExistModel As Byte = 0
            ' Set when any selected indoor unit has ExclideAutoSize. It lets the single-unit model
            ' submenu appear even while indoor auto-sizing is on.
            Dim isExcludeAutoSize As Boolean = False
            Dim selectedItems As New List(Of SdoShape)()

            ' A single pass over the selection fills every counter and flag, dispatching on
            ' GlobalModule.GetObjectType of each shape's Tag.
            For Each item As SdoShape In _sdoWrapper.ActivePage.Selection
                Select Case GlobalModule.GetObjectType(item.Tag)
                    Case ObjectTypeKeys.室外機
                        outdoorUnitCnt += 1
                    Case ObjectTypeKeys.室内機
                        Dim iu As IndoorUnit = CType(item.Tag, IndoorUnit)

                        '3004-6 マルチを使う場合、ダミーを手動追加できるように修正(割り込みは行わない)
                        If (_activeSystem.IsLC OrElse _activeSystem.IsRAC) AndAlso iu.isDummy Then
                            ' Skipping here also skips cnt. In an IsLC or IsRAC system, a
                            ' selection holding only one dummy indoor unit therefore leaves cnt at
                            ' 0 and is handled as SelectNone.
                            Continue For
                        End If

                        indoorUnitCnt += 1

                        ' This flag becomes True if any selected unit is of the Fresh type or has a
                        ' remote controller with ExceptKey 1. A True value keeps group control
                        ' commands off.
                        If iu.MasterDivision.TypeEnum = FixedIndoorUnitDivision.TypeEnums.Fresh Then
                            isIndoorUnitsFSCU = True
                        End If
                        For Each rc1 In iu.RemoteControllers
                            If rc1.ExceptKey = 1 Then
                                isIndoorUnitsFSCU = True
                                Exit For
                            End If
                        Next

                        ' A unit counts as grouped only when its GroupControl is not Undefined and
                        ' its GroupName is not empty. One such unit is enough to offer the
                        ' release-group item.
                        If iu.GroupControl <> GroupControlStats.Undefined AndAlso iu.GroupName <> String.Empty Then
                            isIndoorUnitGroupControl = True
                        End If
                        ' isDxKitExist is overwritten by every unit whose master key is listed in
                        ' FixedDatas.DXKit_Details, so the last such unit in selection order
                        ' decides the value. For example, a unit with IsDxKit True followed by one
                        ' with False leaves it False.
                        If iu.Master(False) IsNot Nothing AndAlso _
                           FixedDatas.DXKit_Details.GetItem(iu.Master(False).Key) IsNot Nothing Then
                            isDxKitExist = iu.IsDxKit
                        End If
                        If iu.IsFlexAirStand Then
                            isFlexAirStandExist = True
                        End If

                        '3011-1 Replace settings to software components
                        If _activeSystem.ErrorCheckClass.IsHWMTargetRegion() Then
                            ' This mapping runs only where IsHWMTargetRegion returns True.
                            ' Division key 20 sets FlexAirHwEmbeddedModelBit, 26 sets
                            ' FlexAirStandMiniModelBit and any other key sets NormalModelBit. For
                            ' example, a key-20 unit plus a key-26 unit leave ExistModel = 2 Or 4
                            ' = 6.
                            Select Case iu.Master(False).DivisionKey
                                Case 20
                                    ExistModel = ExistModel Or FlexAirHwEmbeddedModelBit
                                Case 26
                                    ExistModel = ExistModel Or FlexAirStandMiniModelBit
                                Case Else
                                    ExistModel = ExistModel Or NormalModelBit
                            End Select
                        End If

                        '3040-15全く新しい内容を追加 20191209 Upd Start--------------
                        '割込が存在する場合
                        If iu.ExclideAutoSize Then
                            isExcludeAutoSize = True
                        End If
                        'Monitoring High Efficiency連携　IndoorUnit選択時
                        If _sdoWrapper.ActivePage.Selection.Count = 1 Then
                            Dim jp As Boolean = iu.ViewTCCAdapter
                        End If
                        '3040-15全く新しい内容を追加 20191209 Upd End--------------

                    Case ObjectTypeKeys.配管
                        ' Besides taking part in the category sums, any selected tube makes the
                        ' change-orientation item visible after the category switch, whatever
                        ' category the selection gets.
                        tubeCount += 1
                    Case ObjectTypeKeys.分岐菅
                        ' Branch shapes and the Series key both add to branchCnt, so a lone shape
                        ' of either kind gives the Branch category.
                        branchCnt += 1
                    Case ObjectTypeKeys.Series
                        branchCnt += 1
                    Case ObjectTypeKeys.ヘッダー
                        headerCnt += 1
                    Case ObjectTypeKeys.電磁弁
                        ' A shape of this type on the converted battery-kit layer counts as a
                        ' valve. Any other is cast to FlowSelector and split by Master.IsMulti
                        ' into the multi and single selector counts.
                        Dim kenban As Integer = _activeSystem.ConvertToActiveFloorLayerKey(LayerKeys.KenbanLayerShutoffvalve)
                        If item.LayerKey = kenban Then
                            shoutoffValveCnt += 1
                        Else
                            If CType(item.Tag, FlowSelector).Master.IsMulti Then
                                multiFlowSelectorCnt += 1
                            Else
                                flowSelectorCnt += 1
                            End If
                        End If
                    Case ObjectTypeKeys.シャットオフバルブ
                        ' As with flow selectors, a valve shape on the converted battery-kit layer
                        ' adds to shoutoffValveCnt; any other counts as a shutoff-valve unit.
                        Dim kenbanLayer As Integer = _activeSystem.ConvertToActiveFloorLayerKey(LayerKeys.KenbanLayerShutoffvalve)
                        If item.LayerKey = kenbanLayer Then
                            shoutoffValveCnt += 1
                        Else
                            shutoffValveUnitCnt += 1
                        End If
                    Case ObjectTypeKeys.PMVキット
                        pmvCnt += 1
                    Case ObjectTypeKeys.テキスト
                        Dim c As Comment = CType(item.Tag, Comment)
                        ' The text's layer key is reduced Mod 1000 to its base value before
                        ' matching, so a key such as 3108 matches LayerKeys.UnitComment (108), and
                        ' 3120 matches ShutoffValveComment (120).
                        Select Case c.Shape.LayerKey Mod 1000
                            Case LayerKeys.UnitComment
                                unitCmtCnt += 1
                            Case LayerKeys.PipeComment
                                pipeCmtCnt += 1
                            Case LayerKeys.ShutoffValveComment
                                portLineCnt += 1
                                ' With exactly one shape selected, a text owned by a series 1 or 5
                                ' flow selector moves from portLineCnt to flowLineCnt, and one
                                ' owned by a ShutoffValve moves to containFMSCnt. A lone label of
                                ' that kind then opens the selector or valve menu instead of the
                                ' comment menu.
                                If _sdoActivePage.Selection.Count = 1 Then
                                    Dim fs As FlowSelector = TryCast(c.OwnerObject, FlowSelector)
                                    If fs IsNot Nothing AndAlso fs.Master IsNot Nothing Then
                                        If fs.Master.SeriesKey = 1 OrElse fs.Master.SeriesKey = 5 Then
                                            flowLineCnt += 1
                                            portLineCnt -= 1
                                        End If
                                    End If
                                    If TypeOf c.OwnerObject Is ShutoffValve Then
                                        containFMSCnt += 1
                                        portLineCnt -= 1
                                    End If
                                End If
                            ' Texts on this layer count as other comments. The exception is a
                            ' single selected text owned by a PmvKit, which moves to pmvkitCnt so
                            ' that it opens the PMVKit menu.
                            Case ExcludedLayerKeys.UnitComment
                                otherCmtCnt += 1
                                If _sdoActivePage.Selection.Count = 1 AndAlso TypeOf c.OwnerObject Is PmvKit Then
                                    pmvkitCnt += 1
                                    otherCmtCnt -= 1
                                End If
                            Case Else
                                otherCmtCnt += 1
                        End Select

                        ' commentCnt counts every text shape, whichever layer case handled it.
                        commentCnt += 1
                    Case ObjectTypeKeys.全熱交換ユニット
                        ventilatorCnt += 1
                        Dim v As Ventilator = CType(item.Tag, Ventilator)
                        ' Same grouped test as for indoor units: a state other than Undefined plus
                        ' a non-empty GroupName.
                        If v.GroupControl <> GroupControlStats.Undefined AndAlso v.GroupName <> String.Empty Then
                            isVentilatorGroupControl = True
                        End If
                    Case ObjectTypeKeys.立ち管
                        riserCnt += 1
                    Case ObjectTypeKeys.LeakDetectorIF
                        LeakDetectorIfCnt += 1
                    Case ObjectTypeKeys.操作配線
                        wireCount += 1
                    Case ObjectTypeKeys.電源配線
                        '色変更を行うことができない電源配線。
                        Dim pwire As PowerWire = TryCast(item.Tag, PowerWire)
                        ' A power wire whose Tag is not a PowerWire, or whose DrawColorType is
                        ' flagged by CheckNotMoveColorType, is skipped before cnt. It therefore
                        ' neither counts nor prevents a category match.
                        If pwire Is Nothing OrElse TubingSystem.PowerBaseData.CheckNotMoveColorType(pwire.DrawColorType).Equals(True) Then
                            Continue For
                        End If
                        powerWireCount += 1
                    Case ObjectTypeKeys.IuAccIcon
                        Dim acc As GlobalModule.IuAccIcon = CType(item.Tag, GlobalModule.IuAccIcon)
                        ' An icon owned by an indoor unit joins the indoor-unit categories, and
                        ' one owned by an outdoor unit joins OutdoorUnit. An icon with neither
                        ' owner still adds to cnt, so it keeps the selection out of both.
                        If acc.OwnerIU IsNot Nothing Then
                            indoorUnitAccCnt += 1
                        ElseIf acc.OwnerOU IsNot Nothing Then
                            outdoorUnitAccCnt += 1
                        End If
                    Case Else
                        ' Decoration lines and U1U2 texts also reach otherCount below.
                        ' decorationLineU1U2Cnt is read only by the wiring-mode block, where it
                        ' offers Delete.
                        If TypeOf item.Tag Is TubingSystem.DecorationLineData OrElse
                            TypeOf item.Tag Is TubingSystem.U1U2TextData Then
                            decorationLineU1U2Cnt += 1
                        End If
                        ' Circuit breakers, power-supply texts and power decoration lines all add
                        ' to CircuitBreakerCnt. Any of them whose colour type is flagged by
                        ' CheckNotMoveColorType is skipped entirely, like the power wires above.
                        If TypeOf item.Tag Is TubingSystem.CircuitBreakerData Then
                            '色変更を行うことができない電気ブレーカー
                            If TubingSystem.PowerBaseData.CheckNotMoveColorType(CType(item.Tag, TubingSystem.CircuitBreakerData).DrawColorType).Equals(True) Then
                                Continue For
                            End If
                            CircuitBreakerCnt += 1
                        End If
                        If TypeOf item.Tag Is TubingSystem.PowerSupplyTextData Then
                            '色変更を行うことができない電源Text
                            If TubingSystem.PowerBaseData.CheckNotMoveColorType(CType(item.Tag, TubingSystem.PowerSupplyTextData).DrawColorType).Equals(True) Then
                                Continue For
                            End If
                            CircuitBreakerCnt += 1
                        End If

                        If TypeOf item.Tag Is TubingSystem.PowerDecorationLineData Then
                            '色変更を行うことができない電気装飾Line
                            If TubingSystem.PowerBaseData.CheckNotMoveColorType(CType(item.Tag, TubingSystem.PowerDecorationLineData).DrawColorType).Equals(True) Then
                                Continue For
                            End If
                            CircuitBreakerCnt += 1
                        End If
                        ' Pull boxes are always skipped, so selecting them never changes cnt or
                        ' any category.
                        If TypeOf item.Tag Is TubingSystem.PullBoxData Then
                            Continue For
                        End If

                        otherCount += 1
                End Select
                ' Reached only by shapes that no Continue For skipped.
                cnt += 1
            Next

            Dim oldContextKbn As contextMenuKbn
            '例外選択にあたるコンテクストメニュー区分を特定する
            If cnt = 0 Then
                ' The ElseIf chain is ordered, and the first test that holds decides the category.
                ' cnt is 0 both for an empty selection and for one made only of skipped shapes.
                ' Most later tests require cnt to equal a sum of counters, so one extra shape of
                ' another kind pushes the selection further down the chain.
                oldContextKbn = contextMenuKbn.SelectNone
            ElseIf outdoorUnitCnt > 0 AndAlso cnt = outdoorUnitCnt + _
                                                        unitCmtCnt + _
                                                        outdoorUnitAccCnt Then
                ' Example: one outdoor unit with its unit text gives outdoorUnitCnt 1, unitCmtCnt
                ' 1 and cnt 2 = 1 + 1 + 0, so the outdoor-unit menu is used.
                oldContextKbn = contextMenuKbn.OutdoorUnit
            ElseIf cnt = unitCmtCnt + _
                    pipeCmtCnt + _
                  portLineCnt Then
                'CentralControlContextの本来の初期化状態と、選卮0具合が異なるため無効化は別の処理で行う必要あり
                If _activeSystem.Text = "Central Controls" Then
                    ' None cancels the menu in the category switch below, so a comments-only
                    ' selection in that system shows nothing.
                    oldContextKbn = contextMenuKbn.None
                Else
                    ' Any other selection made only of unit, pipe and port-line texts uses the
                    ' UnitComment menu.
                    oldContextKbn = contextMenuKbn.UnitComment
                End If
            ElseIf indoorUnitCnt > 0 AndAlso cnt = indoorUnitCnt + _
                   pmvCnt + _
                    unitCmtCnt + _
                 indoorUnitAccCnt Then
                ' PMV kits, unit texts and accessory icons may be selected along with the units,
                ' and only the number of indoor units chooses single or multiple. Example: two
                ' indoor units plus one PMV kit give cnt 3 = 2 + 1 + 0 + 0, so the result is
                ' IndoorUnits.
                If indoorUnitCnt = 1 Then
                    oldContextKbn = contextMenuKbn.IndoorUnit
                Else
                    oldContextKbn = contextMenuKbn.IndoorUnits
                End If
            ElseIf riserCnt = 1 AndAlso cnt = riserCnt + portLineCnt Then
                ' Riser, Branch and HeaderBranch each need exactly one such shape, with nothing
                ' else selected except port-line texts.
                oldContextKbn = contextMenuKbn.Riser
            ElseIf branchCnt = 1 AndAlso cnt = branchCnt + portLineCnt Then
                oldContextKbn = contextMenuKbn.Branch
            ElseIf headerCnt = 1 AndAlso cnt = headerCnt + portLineCnt Then
                oldContextKbn = contextMenuKbn.HeaderBranch
            ElseIf _
                   (flowSelectorCnt = 1 OrElse flowLineCnt = 1) AndAlso _
                   cnt = flowSelectorCnt + flowLineCnt + portLineCnt + shoutoffValveCnt _
                Then
                ' A lone text moved into flowLineCnt also qualifies here. Example: a text owned by
                ' a series 1 selector, selected alone, gives flowSelectorCnt 0, flowLineCnt 1,
                ' portLineCnt 0 and cnt 1 = 0 + 1 + 0 + 0, so the result is SingleFsUnit. The
                ' MultiFsUnit test would hold too, but it is never reached.
                oldContextKbn = contextMenuKbn.SingleFsUnit
            ElseIf _
                   (multiFlowSelectorCnt = 1 OrElse flowLineCnt = 1) AndAlso _
                   cnt = multiFlowSelectorCnt + flowLineCnt + portLineCnt + shoutoffValveCnt _
                Then
                ' Because a lone flow-line text is always caught by the test above, this category
                ' is reached only with multiFlowSelectorCnt = 1.
                oldContextKbn = contextMenuKbn.MultiFsUnit
            ElseIf _
                   (shutoffValveUnitCnt = 1 OrElse containFMSCnt = 1) AndAlso _
                   cnt = shutoffValveUnitCnt + containFMSCnt + portLineCnt + shoutoffValveCnt _
                Then
                ' A single valve unit, or a lone text owned by a ShutoffValve (containFMSCnt),
                ' gives ShutoffValve, with battery-layer shapes and port texts allowed alongside.
                oldContextKbn = contextMenuKbn.ShutoffValve
            ElseIf shoutoffValveCnt = cnt Then
                ' Reached when every counted shape lay on the battery-kit layer; the switch
                ' cancels the menu for this category.
                oldContextKbn = contextMenuKbn.BatteryKit
            ElseIf indoorUnitCnt > 0 AndAlso _
                   headerCnt = 1 AndAlso _
                   cnt = indoorUnitCnt + _
                              pmvCnt + _
                              headerCnt + _
                              tubeCount + _
                              unitCmtCnt + _
                              pipeCmtCnt + _
                              portLineCnt + _
                              indoorUnitAccCnt Then
                ' Indoor units with exactly one header, plus connecting tubes, texts and icons,
                ' give the header menu. A second header or any other kind of shape moves on down
                ' the chain.
                oldContextKbn = contextMenuKbn.IndoorUnit_Head
            ElseIf indoorUnitCnt > 0 And _
                   multiFlowSelectorCnt = 1 AndAlso _
                   cnt = indoorUnitCnt + _
                              pmvCnt + _
                              multiFlowSelectorCnt + _
                              tubeCount + _
                              unitCmtCnt + _
                              pipeCmtCnt + _
                              portLineCnt + _
                              indoorUnitAccCnt + _
                              shoutoffValveCnt Then
                ' Same as the header case but with exactly one multi flow selector, and
                ' battery-layer shapes are also allowed.
                oldContextKbn = contextMenuKbn.IndoorUnit_Multi
            ElseIf ventilatorCnt > 0 AndAlso _
                   cnt = ventilatorCnt + _
                              unitCmtCnt Then
                If ventilatorCnt = 1 Then
                    ' Only ventilators and unit texts may be selected; their number chooses single
                    ' or multiple.
                    oldContextKbn = contextMenuKbn.Ventilator
                Else
                    oldContextKbn = contextMenuKbn.Ventilators
                End If
            ElseIf (pmvCnt = 1 OrElse pmvkitCnt = 1) AndAlso _
                    cnt = pmvCnt + pmvkitCnt Then
                ' One PMV kit shape, or one lone text owned by a PMV kit, with nothing else
                ' selected.
                oldContextKbn = contextMenuKbn.PMVKit
            ElseIf LeakDetectorIfCnt = 1 AndAlso _
                   cnt = LeakDetectorIfCnt + unitCmtCnt Then
                ' One leak detector interface, optionally with unit texts.
                oldContextKbn = contextMenuKbn.LeakDetectorIF
            ElseIf _activeSystem.SystemName = "Central Controls" Then
                ' In a system named "Central Controls", any selection not caught above is handed
                ' to the CentralControl menu logic in the switch.
                oldContextKbn = contextMenuKbn.CentralControl
            ElseIf tubeCount = 1 AndAlso cnt = tubeCount + unitCmtCnt Then
                ' A single tube, optionally with unit texts, gives Tube.
                oldContextKbn = contextMenuKbn.Tube
            ElseIf wireCount = 1 Then
                ' Wire and PowerWire do not compare with cnt. One control wire among other shapes
                ' still gives Wire. Without a control wire, one colour-changeable power wire gives
                ' PowerWire.
                oldContextKbn = contextMenuKbn.Wire
            ElseIf powerWireCount = 1 Then
                oldContextKbn = contextMenuKbn.PowerWire
            ElseIf cnt = 1 Then
                ' Anything left over is Other for a single shape and Others for several.
                oldContextKbn = contextMenuKbn.Other
            Else
                oldContextKbn = contextMenuKbn.Others
            End If


            ' _viewKbn is written here, before the wiring-mode block, so it keeps Others even when
            ' the local value is then changed to OtherNone.
            _viewKbn = oldContextKbn

            ' Every item is hidden before any branch runs, because the strip keeps each item's
            ' Visible setting from the previous opening. Each branch then only has to switch on
            ' what it needs.
            _enterPipingModeMenuItem.Visible = False
            _toolStripSeparator1.Visible = False
            _cutMenuItem.Visible = False
            _copyMenuItem.Visible = False
            _pasteMenuItem.Visible = False
            _deleteMenuItem.Visible = False
            _resetMenuItem.Visible = False
            _toolStripSeparator2.Visible = False
            _rotatedHeaderBranchMenuItem.Visible = False
            _rotatedMultiFlowSelectorMenuItem.Visible = False
            _deleteDownstreamPipesToolStripMenuItem.Visible = False
            _autoTubingForHeaderBranchMenuItem.Visible = False
            _autoTubingForMultiFlowSelectorMenuItem.Visible = False
            _setGroupControlMenuItem.Visible = False
            _releaseGroupControlMenuItem.Visible = False
            _deleteAllPipesOnThisSystemMenuItem.Visible = False
            _deleteAllUnconnectedPipesOnThisSystemMenuItem.Visible = False
            _copyThisAndAllDownstreamToolStripMenuItem.Visible = False
            _deleteThisAndAllDownstreamToolStripMenuItem.Visible = False
            _deleteRiserToolStripMenuItem.Visible = False
            _deleteUpRiserToolStripMenuItem.Visible = False
            _deleteDownRiserToolStripMenuItem.Visible = False
            _restoreToThroughRiserToolStripMenuItem.Visible = False
            _switchFsSeriesToolStripMenuItem.Visible = False
            _toolStripSeparator3.Visible = False
            _propertyMenuItem.Visible = False
            _addressSettingMenuItem.Visible = False
            _makeTCCLinkMenuItem.Visible = False
            _removeThisTCCLinkFromSmartCompliantManagersMenuItem.Visible = False
            _removeSystemFromTCCLinkMenuItem.Visible = False
            _removeSoftwareMenuItem.Visible = False
            _joinWithRS485MenuItem.Visible = False
            _removeFromTCCLink1LeftMenuItem.Visible = False
            _removeFromTCCLink2RightMenuItem.Visible = False
            _roomToolStripMenuItem.Visible = False
            _RotationToolStripMenuItem.Visible = False
            _accessoriesToolStripMenuItem.Visible = False
            _settingOfRelayIFAddressToolStripMenuItem.Visible = False
            _dxDetailStripMenuItem.Visible = False
            _addDecorationMenuItem.Visible = False
            _addPowerDecorationMenuItem.Visible = False
            _addCircuitBreakerMenuItem.Visible = False
            _enterWiringModeMenuItem.Visible = False
            _enterPowerWiringModeMenuItem.Visible = False

            _addVentilationToolStripMenuItem.Visible = False
            _removeVentilationToolStripMenuItem.Visible = False

            _announcementModeOnToolStripMenuItem.Visible = False
            _announcementModeOffToolStripMenuItem.Visible = False
            _changeOrientationMenuItem.Visible = False
            _modelMenuItem.Visible = False
            ' The model submenu is cleared so that entries from an earlier opening do not pile up;
            ' the Add...ModelMenuItem calls in the branches refill it.
            _modelMenuItem.DropDownItems.Clear()
            _editPipeDiameter.Visible = False
            '20190531 tccPositionを戻す変更を行った
            _tccPositionMenuItem.Visible = False
            _toolStripSeparator4.Visible = False


            ' The flow-selector and valve accessory items are reset too. Only the SingleFsUnit,
            ' MultiFsUnit, ShutoffValve and LeakDetectorIF branches turn them back on.
            _fsbatterymenu.Visible = False
            _fssv_GraphMenu.Visible = False
            _fssvAccGroupMenu.Visible = False
            _fssvBTMenu.Visible = False
            _fssvACCMenu.Visible = False

            'デモ用処理　その１_マルチ室内機や配管及び書き込みをオフ
            If OTHER_PRODUCT.Contains(_activeSystem.SystemName) = False AndAlso
                _sdoWrapper.InputMode = GlobalModule.InputModeTypes.Wiring AndAlso
                oldContextKbn = contextMenuKbn.Others Then
                ' commandFlag records whether this block offered anything. If nothing was offered,
                ' the menu is cancelled at once; otherwise the category becomes OtherNone so the
                ' switch adds nothing more.
                Dim commandFlag As Boolean = False

                ' Two or more indoor units set commandFlag even when the group conditions fail.
                ' The final caption pass still cancels the menu if no item ended up visible.
                If indoorUnitCnt >= 2 Then
                    If (_activeSystem.IsVRF OrElse _activeSystem.isFlexAir) _
                        AndAlso RootConstants.IsSimpleMode = False _
                        AndAlso isIndoorUnitsFSCU = False AndAlso isFlexAirStandExist = False Then

                        '3011-1 Replace settings to software components
                        If _activeSystem.ErrorCheckClass.IsHWMTargetRegion() Then
                            ' isAdd turns False when ExistModel holds any two of the three family
                            ' bits. Example: a normal unit (1) and a stand-mini unit (4) give
                            ' ExistModel 5; the third mask, 4 Or 1 = 5, matches, so Set Group
                            ' Control stays hidden. A selection from a single family keeps it
                            ' visible.
                            Dim tmpByte As Byte = 0

                            Dim isAdd As Boolean = True

                            tmpByte = FlexAirHwEmbeddedModelBit Or FlexAirStandMiniModelBit

                            If (ExistModel And tmpByte) = tmpByte Then isAdd = False
                            tmpByte = FlexAirHwEmbeddedModelBit Or NormalModelBit

                            If (ExistModel And tmpByte) = tmpByte Then isAdd = False
                            tmpByte = FlexAirStandMiniModelBit Or NormalModelBit

                            If (ExistModel And tmpByte) = tmpByte Then isAdd = False

                            _setGroupControlMenuItem.Visible = isAdd
                        Else
                            _setGroupControlMenuItem.Visible = True
                        End If

                        ' Release is offered only when at least one selected unit is already
                        ' grouped.
                        If isIndoorUnitGroupControl Then
                            _releaseGroupControlMenuItem.Visible = True
                        End If
                    End If
                    commandFlag = True
                End If

                ' Any selected control wire offers Add Decoration. Wires, decoration lines or U1U2
                ' texts offer Delete.
                If wireCount >= 1 Then
                    _addDecorationMenuItem.Visible = True
                    commandFlag = True
                End If

                If wireCount + decorationLineU1U2Cnt >= 1 Then
                    _deleteMenuItem.Visible = True
                    commandFlag = True
                End If

                If commandFlag = False Then
                    e.Cancel = True
                    Return
                End If
                ' From here on the switch treats the selection as OtherNone, whose case adds
                ' nothing.
                oldContextKbn = contextMenuKbn.OtherNone
            End If

            Select Case oldContextKbn
                ' None, BatteryKit and some CentralControl results cancel the menu and return
                ' before the caption pass.
                Case contextMenuKbn.None
                    e.Cancel = True
                    Return
                Case contextMenuKbn.SelectNone
                    'CentralControl画面
                    If OTHER_PRODUCT.Contains(_activeSystem.SystemName) = False Then              'Lane Way DMS MS
                        ' With nothing selected, wiring and power-wiring modes offer only their
                        ' own mode entry. They leave with Exit Select, so the paste items at the
                        ' end of this case are not shown in those modes.
                        If _sdoWrapper.InputMode = GlobalModule.InputModeTypes.Wiring Then
                            _enterWiringModeMenuItem.Visible = True
                            _enterWiringModeMenuItem.Enabled = True
                            Exit Select
                        ElseIf _sdoWrapper.InputMode = GlobalModule.InputModeTypes.PowerWiring Then
                            ' Large PAC systems get no power-wiring entry; the mode still exits
                            ' without offering paste.
                            If _activeSystem.isLargePAC = False Then
                                _enterPowerWiringModeMenuItem.Visible = True
                                _enterPowerWiringModeMenuItem.Enabled = True
                            End If
                            Exit Select
                        End If

                        ' In every other mode the piping-mode entry is offered. DMS products also
                        ' get the delete-all-pipes and delete-unconnected-pipes items, and a
                        ' second separator only when paste is possible.
                        _enterPipingModeMenuItem.Visible = True
                        _enterPipingModeMenuItem.Enabled = True
                        'デモ変更 20190830
                        Select Case _activeSystem.Product
                            Case ProductEnum.LanewayDMS, ProductEnum.MultiDMS
                                _toolStripSeparator1.Visible = True
                                _toolStripSeparator2.Visible = _sdoWrapper.ActivePage.CanPaste
                                _deleteAllPipesOnThisSystemMenuItem.Visible = True
                                _deleteAllUnconnectedPipesOnThisSystemMenuItem.Visible = True
                            Case Else
                                _deleteAllPipesOnThisSystemMenuItem.Visible = False
                                _deleteAllUnconnectedPipesOnThisSystemMenuItem.Visible = False
                        End Select
                    Else
                        _toolStripSeparator1.Visible = False
                    End If

                    ' Paste is shown only when the page reports CanPaste. For system names in
                    ' OTHER_PRODUCT this is the only item that can appear.
                    _pasteMenuItem.Visible = _sdoWrapper.ActivePage.CanPaste
                    _pasteMenuItem.Enabled = _sdoWrapper.ActivePage.CanPaste
                Case contextMenuKbn.OutdoorUnit
                    'デモ変更 20190605 /*
                    Select Case _activeSystem.Product
                        Case ProductEnum.LanewayDMS, ProductEnum.MultiDMS
                            ' The outdoor model submenu is filled only for DMS products, and only
                            ' when outdoor auto-sizing, free combination and large PAC are all
                            ' off.
                            If _activeSystem.OutdoorunitAutoSize = False AndAlso
                                _activeSystem.FreeCombination = False AndAlso
                                _activeSystem.isLargePAC = False Then
                                AddOutdoorUnitModelMenuItem()
                                _modelMenuItem.Visible = True
                                _toolStripSeparator1.Visible = True
                            End If
                    End Select
                    'デモ変更 20190605 */
                    If _sdoWrapper.InputMode = GlobalModule.InputModeTypes.Select OrElse _sdoWrapper.InputMode = GlobalModule.InputModeTypes.Piping Then
                        If _activeSystem.isLargePAC = False Then
                            _deleteMenuItem.Visible = True
                            _toolStripSeparator2.Visible = True
                        End If
                    End If
                    _propertyMenuItem.Visible = True
                    ' _propertyType records which property window goes with the visible Property
                    ' item for this selection.
                    _propertyType = propertyWindow.OutdoorUnit
                Case contextMenuKbn.UnitComment
                    ' Reset is always offered for texts. The rest of this branch only adds the
                    ' pipe-diameter item, and it leaves early unless the system is in one of the
                    ' renewal states.
                    _resetMenuItem.Visible = True
                    If _activeSystem.SystemDivision.IsRenewal = False AndAlso
                       _activeSystem.RenewalMode = False AndAlso
                       _activeSystem.SystemDivision.isRenewalMainPipeOnly(_activeSystem.JPMini_RenewalType) = False Then
                        Exit Select
                    End If

                    ' Only the first selected shape is checked. It must be a Comment owned by a
                    ' Tube; otherwise the menu keeps only Reset.
                    Dim cc As Comment = TryCast(_sdoActivePage.Selection.FirstOrDefault().Tag, Comment)
                    If cc Is Nothing Then
                        Exit Select
                    End If
                    Dim ownerTube As Tube = TryCast(cc.OwnerObject, Tube)
                    If ownerTube Is Nothing Then
                        Exit Select
                    End If

                    ' In main-pipe-only renewal the diameter item is offered only for a tube with
                    ' IsMainTube; in the other renewal states any owning tube qualifies. The
                    ' caption is stored in contextMenuItemsText so that the caption pass applies
                    ' it.
                    If _activeSystem.SystemDivision.isRenewalMainPipeOnly(_activeSystem.JPMini_RenewalType) Then
                        If ownerTube.IsMainTube = False Then
                            Exit Select
                        End If
                        _toolStripSeparator2.Visible = True
                        _editPipeDiameter.Visible = True
                        Me.contextMenuItemsText(Me._editPipeDiameter.Name) = Me.getString("D0001F1132")

                    Else
                        _toolStripSeparator2.Visible = True
                        _editPipeDiameter.Visible = True
                        contextMenuItemsText(_editPipeDiameter.Name) = getString("D0001F1132")
                    End If
                Case contextMenuKbn.IndoorUnit
                    'デモ変更 20190605 /*
                    Select Case _activeSystem.Product
                        Case ProductEnum.LanewayDMS, ProductEnum.MultiDMS
                            ' The indoor model submenu appears for DMS products when indoor
                            ' auto-sizing is off or some selected unit has isExcludeAutoSize set.
                            ' It never appears for large PAC.
                            If _activeSystem.IndoorunitAutoSize = False OrElse isExcludeAutoSize Then
                                If _activeSystem.isLargePAC = False Then
                                    AddIndoorUnitModelMenuItem()
                                    _modelMenuItem.Visible = True
                                    _toolStripSeparator1.Visible = True
                                End If
                            End If
                    End Select
                    'デモ変更 20190605 */

                    _propertyMenuItem.Visible = Not isFlexAirStandSelected
                    If RootConstants.IsSimpleMode = False Then
                        ' Outside simple mode, the DX detail item follows isDxKitExist as set by
                        ' the counting pass.
                        _dxDetailStripMenuItem.Visible = isDxKitExist
                    End If

                    _propertyType = propertyWindow.IndoorUnit
                    ' Editing items and the room submenu are built only in select and piping
                    ' modes. Wiring mode may instead offer Release Group Control, and power-wiring
                    ' mode adds nothing.
                    If _sdoWrapper.InputMode = GlobalModule.InputModeTypes.Select OrElse _sdoWrapper.InputMode = GlobalModule.InputModeTypes.Piping Then
                        ' Lve Room コマンドはすべてのモデルに追加するように修正
                        If _activeSystem.isLargePAC = False Then
                            _cutMenuItem.Visible = True
                            _copyMenuItem.Visible = True
                            _deleteMenuItem.Visible = True
                            _toolStripSeparator2.Visible = True
                        End If

                        _RotationToolStripMenuItem.Visible = Not isFlexAirStandSelected
                        If RootConstants.IsSimpleMode = True Then
                            _roomToolStripMenuItem.Visible = False
                        Else
                            _roomToolStripMenuItem.Visible = Not isFlexAirStandSelected
                        End If

                        ' current is the key of the room to leave out of the list. It stays -1
                        ' when the first selected indoor unit has no room, and then no room is
                        ' left out.
                        Dim current = -1

                        '選択中の室内機から、部屋情報取得（現在部屋に設置されてる室内機は全て同じ部屋のため先頭で確認）
                        Dim iuRoom = _sdoActivePage.Selection.Where(Function(item) GlobalModule.GetObjectType(item.Tag) = ObjectTypeKeys.室内機) _
                            .Select(Function(item) DirectCast(item.Tag, IndoorUnit).Room)
                        If iuRoom.Any Then
                            Dim firstRoom = iuRoom.First()

                            If firstRoom IsNot Nothing Then
                                current = firstRoom.Key
                            End If
                        Else
                            '何もない
                        End If
                        ' The room submenu is rebuilt on every opening. It starts with an entry
                        ' that has no Tag and whose text comes from getString("D0020F0101"),
                        ' followed by one entry per eligible room with the Room in Tag, all
                        ' handled by _roomToolStripMenuItem_Click.
                        _roomToolStripMenuItem.DropDownItems.Clear()

                        _roomToolStripMenuItem.DropDownItems.Add(Me.getString("D0020F0101"), Nothing, New EventHandler(AddressOf _roomToolStripMenuItem_Click))

                        If _activeDocument.ActiveSystem.Rooms IsNot Nothing Then
                            For Each ri In _activeDocument.ActiveSystem.Rooms
                                Dim bAddRoom As Boolean = True

                                ' Floor filter: in a Floor-structured system with no floors, only
                                ' rooms without a floor are listed; with floors, only rooms on
                                ' ActiveFloorKey. With any other floor structure every room is
                                ' listed. The unit's current room is left out.
                                If _activeSystem.FloorStructure = FloorStructureKey.Floor Then
                                    If _activeSystem.Floors.Count = 0 Then
                                        If (ri.Floor IsNot Nothing) Then
                                            'システムフロアなしの為ROOM名のみ 
                                            bAddRoom = False
                                        End If
                                    ElseIf ri.Floor Is Nothing OrElse ri.Floor.Key <> _activeSystem.ActiveFloorKey Then
                                        bAddRoom = False
                                    End If
                                End If

                                If bAddRoom Then

                                    If ri.Key <> current Then
                                        ' Room names go through TextTools.ReplaceAmpersand before
                                        ' becoming item text, since ToolStrip item text treats an
                                        ' ampersand as a mnemonic marker.
                                        Dim roomName As String = TextTools.ReplaceAmpersand(ri.RoomName)
                                        Dim item = _roomToolStripMenuItem.DropDownItems.Add(roomName, Nothing, New EventHandler(AddressOf _roomToolStripMenuItem_Click))
                                        item.Tag = ri
                                    End If
                                End If
                            Next
                        End If
                        ' The accessories item is hidden again in simple mode, whatever the line
                        ' above set.
                        _accessoriesToolStripMenuItem.Visible = Not isFlexAirStandSelected
                        If RootConstants.IsSimpleMode = True Then
                            _accessoriesToolStripMenuItem.Visible = False
                        End If

                    ElseIf _sdoWrapper.InputMode = GlobalModule.InputModeTypes.Wiring Then
                        ' Release Group Control needs a VRF or FlexAir system outside simple mode,
                        ' no Fresh or excepted units, no FlexAir Stand unit, and a unit that is
                        ' already grouped. If any condition fails, the item is not added.
                        If RootConstants.IsSimpleMode = True OrElse
                           (_activeSystem.IsVRF = False AndAlso _activeSystem.isFlexAir = False) OrElse
                           isIndoorUnitsFSCU OrElse isFlexAirStandExist OrElse Not isIndoorUnitGroupControl Then
                            Exit Select
                        End If

                        _releaseGroupControlMenuItem.Visible = True
                    ElseIf _sdoWrapper.InputMode = GlobalModule.InputModeTypes.PowerWiring Then
                    End If
                Case contextMenuKbn.Branch
                    ' The downstream copy and delete items appear only when the first selected
                    ' shape is a Branch with at least one OutItems entry; Property is always
                    ' shown.
                    If TypeOf _sdoActivePage.Selection.First().Tag Is Branch AndAlso DirectCast(_sdoActivePage.Selection.First().Tag, Branch).OutItems.Count > 0 Then
                        _copyThisAndAllDownstreamToolStripMenuItem.Visible = True
                        _deleteThisAndAllDownstreamToolStripMenuItem.Visible = True
                        _toolStripSeparator3.Visible = True
                    End If

                    _propertyMenuItem.Visible = True
                    _propertyType = propertyWindow.BranchSeries
                Case contextMenuKbn.HeaderBranch
                    ' A header gets Delete, rotation and delete-downstream-pipes, plus Property
                    ' with the branch window type.
                    _deleteMenuItem.Visible = True
                    _toolStripSeparator2.Visible = True
                    _rotatedHeaderBranchMenuItem.Visible = True
                    _deleteDownstreamPipesToolStripMenuItem.Visible = True
                    _toolStripSeparator3.Visible = True
                    _propertyMenuItem.Visible = True
                    _propertyType = propertyWindow.BranchSeries
                Case contextMenuKbn.SingleFsUnit
                    ' Delete starts visible. The loop finds the first selected FlowSelector, or
                    ' the selector that owns a selected text. When that text is the whole
                    ' selection, Delete is hidden and Reset is shown instead.
                    _deleteMenuItem.Visible = True
                    Dim isSeriesSwitchable As Boolean = False
                    Dim selectSeriesKey As Integer = -1
                    Dim fs As FlowSelector = Nothing
                    For Each item In _sdoWrapper.ActivePage.Selection
                        fs = TryCast(item.Tag, FlowSelector)
                        If fs IsNot Nothing Then
                            Exit For
                        End If
                        Dim c As Comment = TryCast(item.Tag, Comment)
                        If c IsNot Nothing Then
                            fs = TryCast(c.OwnerObject, FlowSelector)
                            If fs IsNot Nothing Then
                                If _sdoWrapper.ActivePage.Selection.Count = 1 Then
                                    _deleteMenuItem.Visible = False
                                End If
                                _resetMenuItem.Visible = True
                                Exit For
                            End If
                        End If
                    Next

                    If fs IsNot Nothing Then
                        ' Series 3 and 4 can switch to each other, and selectSeriesKey holds the
                        ' other one. Switching is offered only if FixedDatas.FlowSelectors has a
                        ' non-hidden selector of that series for the document's second region and
                        ' cycle that this system division may use; an empty DivisionKeys list
                        ' allows any division.
                        If fs.Master.SeriesKey = 3 OrElse fs.Master.SeriesKey = 4 Then
                            If fs.Master.SeriesKey = 3 Then
                                selectSeriesKey = 4
                            ElseIf fs.Master.SeriesKey = 4 Then
                                selectSeriesKey = 3
                            End If
                            For Each fs1 In FixedDatas.FlowSelectors
                                If fs1.HideFlag = False AndAlso
                                   fs1.SeriesKey = selectSeriesKey AndAlso
                                   fs1.SecondRegions.Contains(_activeDocument.Properties.SecondRegion) AndAlso
                                   fs1.Cycle.Contains(_activeDocument.Properties.Cycle) Then

                                    If (fs1.DivisionKeys.Count = 0 OrElse _
                                       fs1.DivisionKeys.Contains(_activeSystem.SystemDivisionKey)) Then

                                        ' A target series that the system division marks unused is
                                        ' passed over: series 4 is checked with UseFsUnits.Indoor
                                        ' and series 3 with UseFsUnits.Outdoor.
                                        If selectSeriesKey = 4 AndAlso _
                                           _activeSystem.SystemDivision.UnusedFSSeries(UseFsUnits.Indoor) Then
                                            Continue For
                                        End If
                                        If selectSeriesKey = 3 AndAlso _
                                           _activeSystem.SystemDivision.UnusedFSSeries(UseFsUnits.Outdoor) Then
                                            Continue For
                                        End If

                                        isSeriesSwitchable = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If

                    ' The switch item's caption depends on the target series and is stored for the
                    ' caption pass.
                    If isSeriesSwitchable = True Then
                        If selectSeriesKey = 3 Then
                            contextMenuItemsText(Me._switchFsSeriesToolStripMenuItem.Name) = Me.getString("D0001F0999")
                        Else
                            contextMenuItemsText(Me._switchFsSeriesToolStripMenuItem.Name) = Me.getString("D0001F1000")
                        End If
                        _toolStripSeparator2.Visible = True
                        _switchFsSeriesToolStripMenuItem.Visible = True
                    End If

                    ' Selectors of series 1 and 5 get the accessory group. Battery items appear
                    ' when any indoor-unit option is a battery kit. Accessory items appear when
                    ' any of the master's LDs passes CheckLeakDetectorOption for the system's
                    ' LegislCompEN378 setting. The graph item is always shown.
                    If fs IsNot Nothing AndAlso
                       fs.Master IsNot Nothing AndAlso
                       (fs.Master.SeriesKey = 1 OrElse
                        fs.Master.SeriesKey = 5) Then
                        _toolStripSeparator4.Visible = True
                        If FixedDatas.IndoorUnit_Options.Any(Function(op) op.IsBatteryKit) Then
                            _fssvAccGroupMenu.Visible = True
                            _fssvBTMenu.Visible = True
                        End If

                        If fs.Master.LDs.Any(Function(x) x.Value.CheckLeakDetectorOption(_activeSystem.LegislCompEN378, True)) Then
                            _fssvAccGroupMenu.Visible = True
                            _fssvACCMenu.Visible = True
                        End If
                        _fssv_GraphMenu.Visible = True

                        If RootConstants.IsSimpleMode = True Then
                            _roomToolStripMenuItem.Visible = False
                        Else
                            _roomToolStripMenuItem.Visible = Not isFlexAirStandSelected
                        End If
                        ' The room list leaves out the selector's own RoomKey and uses
                        ' _accessoriesRoomToolStripMenuItem_Click. It applies the same floor
                        ' filter as the indoor-unit list.
                        Dim current = -1
                        Dim iuRoom = fs.Room
                        current = fs.RoomKey

                        _roomToolStripMenuItem.DropDownItems.Clear()
                        _roomToolStripMenuItem.DropDownItems.Add(Me.getString("D0020F0101"), Nothing, New EventHandler(AddressOf _accessoriesRoomToolStripMenuItem_Click))

                        If _activeDocument.ActiveSystem.Rooms IsNot Nothing Then
                            For Each ri In _activeDocument.ActiveSystem.Rooms
                                Dim bAddRoom As Boolean = True

                                If _activeSystem.FloorStructure = FloorStructureKey.Floor Then
                                    If _activeSystem.Floors.Count = 0 Then
                                        If (ri.Floor IsNot Nothing) Then
                                            'システムフロアなしの為ROOM名のみ 
                                            bAddRoom = False
                                        End If
                                    ElseIf ri.Floor Is Nothing OrElse ri.Floor.Key <> _activeSystem.ActiveFloorKey Then
                                        bAddRoom = False
                                    End If
                                End If

                                If bAddRoom Then

                                    If ri.Key <> current Then
                                        Dim roomName As String = TextTools.ReplaceAmpersand(ri.RoomName)
                                        Dim item = _roomToolStripMenuItem.DropDownItems.Add(roomName, Nothing, New EventHandler(AddressOf _accessoriesRoomToolStripMenuItem_Click))
                                        item.Tag = ri
                                    End If
                                End If
                            Next

                        End If

                        ' An "Unoccupied" entry with its own handler is added unless the selector
                        ' is already marked unoccupied.
                        If fs.RoomUnoccupied = False Then
                            _roomToolStripMenuItem.DropDownItems.Add("Unoccupied", Nothing, New EventHandler(AddressOf _unoccupiedRoomToolStripMenuItem_Click))
                        End If

                    End If
                Case contextMenuKbn.MultiFsUnit
                    ' A multi selector always gets Delete, rotation, delete-downstream-pipes and
                    ' Property with the indoor-unit window type.
                    _deleteMenuItem.Visible = True
                    _toolStripSeparator2.Visible = True
                    _rotatedMultiFlowSelectorMenuItem.Visible = True
                    _deleteDownstreamPipesToolStripMenuItem.Visible = True
                    _toolStripSeparator3.Visible = True
                    _propertyMenuItem.Visible = True
                    _propertyType = propertyWindow.IndoorUnit

                    ' Looking only for a FlowSelector tag is enough here, because this category is
                    ' reached only with one multi selector shape in the selection.
                    Dim fs As FlowSelector = Nothing
                    For Each item In _sdoWrapper.ActivePage.Selection
                        fs = TryCast(item.Tag, FlowSelector)
                        If fs IsNot Nothing Then
                            Exit For
                        End If
                    Next

                    ' The accessory group and room list follow the same rules as for a single
                    ' selector of series 1 or 5.
                    If fs IsNot Nothing AndAlso
                       fs.Master IsNot Nothing AndAlso
                       (fs.Master.SeriesKey = 1 OrElse
                        fs.Master.SeriesKey = 5) Then
                        _toolStripSeparator4.Visible = True
                        If FixedDatas.IndoorUnit_Options.Any(Function(op) op.IsBatteryKit) Then
                            _fssvAccGroupMenu.Visible = True
                            _fssvBTMenu.Visible = True
                        End If

                        If fs.Master.LDs.Any(Function(x) x.Value.CheckLeakDetectorOption(_activeSystem.LegislCompEN378, True)) Then
                            _fssvAccGroupMenu.Visible = True
                            _fssvACCMenu.Visible = True
                        End If
                        _fssv_GraphMenu.Visible = True

                        If RootConstants.IsSimpleMode = True Then
                            _roomToolStripMenuItem.Visible = False
                        Else
                            _roomToolStripMenuItem.Visible = Not isFlexAirStandSelected
                        End If
                        Dim current = -1
                        Dim iuRoom = fs.Room
                        current = fs.RoomKey

                        _roomToolStripMenuItem.DropDownItems.Clear()
                        _roomToolStripMenuItem.DropDownItems.Add(Me.getString("D0020F0101"), Nothing, New EventHandler(AddressOf _accessoriesRoomToolStripMenuItem_Click))

                        If _activeDocument.ActiveSystem.Rooms IsNot Nothing Then
                            For Each ri In _activeDocument.ActiveSystem.Rooms
                                Dim bAddRoom As Boolean = True

                                If _activeSystem.FloorStructure = FloorStructureKey.Floor Then
                                    If _activeSystem.Floors.Count = 0 Then
                                        If (ri.Floor IsNot Nothing) Then
                                            'システムフロアなしの為ROOM名のみ 
                                            bAddRoom = False
                                        End If
                                    ElseIf ri.Floor Is Nothing OrElse ri.Floor.Key <> _activeSystem.ActiveFloorKey Then
                                        bAddRoom = False
                                    End If
                                End If

                                If bAddRoom Then

                                    If ri.Key <> current Then
                                        Dim roomName As String = TextTools.ReplaceAmpersand(ri.RoomName)
                                        Dim item = _roomToolStripMenuItem.DropDownItems.Add(roomName, Nothing, New EventHandler(AddressOf _accessoriesRoomToolStripMenuItem_Click))
                                        item.Tag = ri
                                    End If
                                End If
                            Next

                        End If

                        If fs.RoomUnoccupied = False Then
                            _roomToolStripMenuItem.DropDownItems.Add("Unoccupied", Nothing, New EventHandler(AddressOf _unoccupiedRoomToolStripMenuItem_Click))
                        End If
                    End If

                Case contextMenuKbn.ShutoffValve
                    ' Only the first selected shape is examined, either the valve itself or a text
                    ' owned by one. A lone owned text sets deleteResetFlg so Delete stays hidden,
                    ' and Reset is shown.
                    Dim sv As ShutoffValve = TryCast(_sdoWrapper.ActivePage.Selection.First().Tag, ShutoffValve)
                    Dim deleteResetFlg As Boolean = False
                    If sv Is Nothing Then
                        Dim c As Comment = TryCast(_sdoWrapper.ActivePage.Selection.First().Tag, Comment)
                        If c IsNot Nothing Then
                            sv = TryCast(c.OwnerObject, ShutoffValve)
                            If sv IsNot Nothing Then
                                If _sdoWrapper.ActivePage.Selection.Count = 1 Then
                                    deleteResetFlg = True
                                    _deleteMenuItem.Visible = False
                                End If
                                _resetMenuItem.Visible = True
                            End If
                        End If
                    End If

                    ' Once a valve is found, the battery, accessory, graph and room items follow
                    ' the same rules as for flow selectors, using the valve's own master, RoomKey
                    ' and RoomUnoccupied.
                    If sv IsNot Nothing Then
                        _deleteMenuItem.Visible = Not deleteResetFlg

                        _toolStripSeparator4.Visible = True
                        If FixedDatas.IndoorUnit_Options.Any(Function(op) op.IsBatteryKit) Then
                            _fssvAccGroupMenu.Visible = True
                            _fssvBTMenu.Visible = True
                        End If

                        If sv.Master.LDs.Any(Function(x) x.Value.CheckLeakDetectorOption(_activeSystem.LegislCompEN378, True)) Then
                            _fssvAccGroupMenu.Visible = True
                            _fssvACCMenu.Visible = True
                        End If
                        _fssv_GraphMenu.Visible = True

                        If RootConstants.IsSimpleMode = True Then
                            _roomToolStripMenuItem.Visible = False
                        Else
                            _roomToolStripMenuItem.Visible = Not isFlexAirStandSelected
                        End If
                        Dim current = -1
                        Dim iuRoom = sv.Room
                        current = sv.RoomKey

                        _roomToolStripMenuItem.DropDownItems.Clear()
                        _roomToolStripMenuItem.DropDownItems.Add(Me.getString("D0020F0101"), Nothing, New EventHandler(AddressOf _accessoriesRoomToolStripMenuItem_Click))

                        If _activeDocument.ActiveSystem.Rooms IsNot Nothing Then
                            For Each ri In _activeDocument.ActiveSystem.Rooms
                                Dim bAddRoom As Boolean = True

                                If _activeSystem.FloorStructure = FloorStructureKey.Floor Then
                                    If _activeSystem.Floors.Count = 0 Then
                                        If (ri.Floor IsNot Nothing) Then
                                            'システムフロアなしの為ROOM名のみ 
                                            bAddRoom = False
                                        End If
                                    ElseIf ri.Floor Is Nothing OrElse ri.Floor.Key <> _activeSystem.ActiveFloorKey Then
                                        bAddRoom = False
                                    End If
                                End If

                                If bAddRoom Then

                                    If ri.Key <> current Then
                                        Dim roomName As String = TextTools.ReplaceAmpersand(ri.RoomName)
                                        Dim item = _roomToolStripMenuItem.DropDownItems.Add(roomName, Nothing, New EventHandler(AddressOf _accessoriesRoomToolStripMenuItem_Click))
                                        item.Tag = ri
                                    End If
                                End If
                            Next

                        End If

                        If sv.RoomUnoccupied = False Then
                            _roomToolStripMenuItem.DropDownItems.Add("Unoccupied", Nothing, New EventHandler(AddressOf _unoccupiedRoomToolStripMenuItem_Click))
                        End If
                    End If

                Case contextMenuKbn.PMVKit
                    _deleteMenuItem.Visible = True
                    ' Delete is on by default. If the first shape is a text rather than the kit,
                    ' the kit comes from the text's owner, and a lone text hides Delete and shows
                    ' Reset. If no kit is found, Delete is hidden again below.
                    Dim selectedPmvKit As PmvKit = TryCast(_sdoWrapper.ActivePage.Selection.First().Tag, PmvKit)
                    If selectedPmvKit Is Nothing Then
                        Dim c As Comment = TryCast(_sdoWrapper.ActivePage.Selection.First().Tag, Comment)
                        If c IsNot Nothing Then
                            selectedPmvKit = TryCast(c.OwnerObject, PmvKit)
                            If _sdoWrapper.ActivePage.Selection.Count = 1 Then
                                _deleteMenuItem.Visible = False
                                _resetMenuItem.Visible = True
                            End If
                        End If
                    End If

                    If selectedPmvKit IsNot Nothing Then
                        ' Room assignment for a PMV kit applies only to VRF systems whose division
                        ' uses the R410A refrigerant type.
                        If _activeSystem.IsVRF AndAlso _activeSystem.SystemDivision IsNot Nothing AndAlso _activeSystem.SystemDivision.RefrigerantType = RefrigerantTypeKeys.R410A Then

                            If RootConstants.IsSimpleMode = True Then
                                _roomToolStripMenuItem.Visible = False
                            Else
                                _roomToolStripMenuItem.Visible = Not isFlexAirStandSelected
                            End If

                            Dim current = -1
                            ' The current room comes from the owning indoor unit's PMVRoom, so the
                            ' list leaves out that room, or nothing when PMVRoom is not set.
                            Dim iuRoom = selectedPmvKit.OwnerIndoorUnit.PMVRoom
                            If selectedPmvKit.OwnerIndoorUnit.PMVRoom IsNot Nothing Then
                                current = selectedPmvKit.OwnerIndoorUnit.PMVRoom.Key
                            End If

                            _roomToolStripMenuItem.DropDownItems.Clear()
                            _roomToolStripMenuItem.DropDownItems.Add(Me.getString("D0020F0101"), Nothing, New EventHandler(AddressOf _accessoriesRoomToolStripMenuItem_Click))

                            If _activeDocument.ActiveSystem.Rooms IsNot Nothing Then
                                ' Same floor filter as the other single-object lists, written with
                                ' Continue For instead of a flag.
                                For Each ri In _activeDocument.ActiveSystem.Rooms

                                    If _activeSystem.FloorStructure = FloorStructureKey.Floor Then
                                        If _activeSystem.Floors.Count = 0 Then
                                            If (ri.Floor IsNot Nothing) Then
                                                'システムフロアなしの為ROOM名のみ 
                                                Continue For
                                            End If
                                        ElseIf ri.Floor Is Nothing OrElse ri.Floor.Key <> _activeSystem.ActiveFloorKey Then
                                            Continue For
                                        End If
                                    End If
                                    If ri.Key <> current Then
                                        Dim roomName As String = TextTools.ReplaceAmpersand(ri.RoomName)
                                        Dim item = _roomToolStripMenuItem.DropDownItems.Add(roomName, Nothing, New EventHandler(AddressOf _accessoriesRoomToolStripMenuItem_Click))
                                        item.Tag = ri
                                    End If
                                Next

                            End If

                            ' The "Unoccupied" entry depends on the owning indoor unit's
                            ' PMVRoomUnoccupied flag, not on the kit.
                            If selectedPmvKit.OwnerIndoorUnit.PMVRoomUnoccupied = False Then
                                _roomToolStripMenuItem.DropDownItems.Add("Unoccupied", Nothing, New EventHandler(AddressOf _unoccupiedRoomToolStripMenuItem_Click))
                            End If
                        End If

                    Else
                        _deleteMenuItem.Visible = False
                    End If

                Case contextMenuKbn.BatteryKit
                    ' A selection made only of battery-layer shapes never opens the menu.
                    e.Cancel = True
                    Return
                Case contextMenuKbn.IndoorUnits
                    _deleteAllUnconnectedPipesOnThisSystemMenuItem.Visible = False
                    ' Several indoor units get cut, copy, delete and rotation in select and piping
                    ' modes, and a room submenu outside simple mode.
                    If _sdoWrapper.InputMode = GlobalModule.InputModeTypes.Select OrElse _sdoWrapper.InputMode = GlobalModule.InputModeTypes.Piping Then
                        _cutMenuItem.Visible = True
                        _copyMenuItem.Visible = True
                        _deleteMenuItem.Visible = True

                        _RotationToolStripMenuItem.Visible = True
                        If RootConstants.IsSimpleMode = True Then
                            _roomToolStripMenuItem.Visible = False
                        Else
                            _roomToolStripMenuItem.Visible = Not isFlexAirStandSelected

                            ' The list is rebuilt with the same untagged first entry, and all
                            ' entries use _roomToolStripMenuItem_Click.
                            _roomToolStripMenuItem.DropDownItems.Clear()

                            _roomToolStripMenuItem.DropDownItems.Add(Me.getString("D0020F0101"), Nothing, New EventHandler(AddressOf _roomToolStripMenuItem_Click))

                            If _activeDocument.ActiveSystem.Rooms IsNot Nothing Then

                                ' Here rooms are filtered differently from the single-unit list:
                                ' rooms on the active floor of a Floor-structured system, or every
                                ' room when the structure is Room_Floor. No room is left out as
                                ' the current one.
                                Dim selectorRoom = _activeDocument.ActiveSystem.Rooms.Where(Function(roomItem)
                                                                                                Return ( _
                                                                                                    roomItem.Floor IsNot Nothing AndAlso
                                                                                                    _activeSystem.FloorStructure = FloorStructureKey.Floor AndAlso
                                                                                                    roomItem.Floor.Key = _activeSystem.ActiveFloorKey) OrElse
                                                                                                    _activeSystem.FloorStructure = FloorStructureKey.Room_Floor
                                                                                            End Function)

                                ' Entries are ordered by floor elevation, using -1 for rooms
                                ' without a floor, then by name. Example: in a Room_Floor system,
                                ' a room with no floor sorts before one on a floor at elevation 0.
                                Dim orderdSelectorRoom = selectorRoom.Select(Function(roomItem) New With {
                                                             .FloorElevation = If(roomItem.Floor Is Nothing, -1, roomItem.Floor.Elevation),
                                                             .RoomName = roomItem.RoomName,
                                                             .RoomObject = roomItem}).OrderBy(Function(a) a.FloorElevation).ThenBy(Function(a) a.RoomName)
                                Dim value As String

                                For Each roomEntry In orderdSelectorRoom
                                    value = TextTools.ReplaceAmpersand(roomEntry.RoomName)
                                    Dim roomObj = roomEntry.RoomObject
                                    Dim item = _roomToolStripMenuItem.DropDownItems.Add(value, Nothing, New EventHandler(AddressOf _roomToolStripMenuItem_Click))
                                    item.Tag = roomObj
                                Next

                            End If

                        End If

                    ElseIf _sdoWrapper.InputMode = GlobalModule.InputModeTypes.Wiring Then
                        ' In wiring mode only VRF and FlexAir systems get group items. The
                        ' model-family check is the same as in the mixed-selection block.
                        If _activeSystem.IsVRF = False AndAlso _activeSystem.isFlexAir = False Then
                            Exit Select
                        End If
                        If (RootConstants.IsSimpleMode = False AndAlso
                            isIndoorUnitsFSCU = False AndAlso
                            isFlexAirStandExist = False) Then
                            If _activeSystem.ErrorCheckClass.IsHWMTargetRegion Then
                                Dim tmpByte As Byte = 0
                                Dim isAdd As Boolean = True

                                tmpByte = FlexAirHwEmbeddedModelBit Or FlexAirStandMiniModelBit

                                If (ExistModel And tmpByte) = tmpByte Then isAdd = False

                                tmpByte = FlexAirHwEmbeddedModelBit Or NormalModelBit

                                If (ExistModel And tmpByte) = tmpByte Then isAdd = False

                                tmpByte = FlexAirStandMiniModelBit Or NormalModelBit

                                If (ExistModel And tmpByte) = tmpByte Then isAdd = False

                                _setGroupControlMenuItem.Visible = isAdd
                            Else
                                _setGroupControlMenuItem.Visible = True
                            End If

                            If isIndoorUnitGroupControl Then
                                _releaseGroupControlMenuItem.Visible = True
                            End If
                        End If
                    ElseIf _sdoWrapper.InputMode = GlobalModule.InputModeTypes.PowerWiring Then
                    End If
                Case contextMenuKbn.IndoorUnit_Head
                    ' Indoor units with a header get editing items, paste shown but enabled only
                    ' when CanPaste, plus delete-downstream and auto-tubing for the header.
                    _cutMenuItem.Visible = True
                    _copyMenuItem.Visible = True
                    _pasteMenuItem.Visible = True
                    _pasteMenuItem.Enabled = _sdoWrapper.ActivePage.CanPaste
                    _deleteMenuItem.Visible = True
                    _toolStripSeparator2.Visible = True
                    _deleteDownstreamPipesToolStripMenuItem.Visible = True
                    _autoTubingForHeaderBranchMenuItem.Visible = True
                    _toolStripSeparator3.Visible = True
                    _propertyMenuItem.Visible = True
                    _propertyType = propertyWindow.IndoorUnit
                Case contextMenuKbn.IndoorUnit_Multi
                    ' Same items as the header case, with auto-tubing for the multi flow selector
                    ' instead.
                    _cutMenuItem.Visible = True
                    _copyMenuItem.Visible = True
                    _pasteMenuItem.Visible = True
                    _pasteMenuItem.Enabled = _sdoWrapper.ActivePage.CanPaste
                    _deleteMenuItem.Visible = True
                    _toolStripSeparator2.Visible = True
                    _deleteDownstreamPipesToolStripMenuItem.Visible = True
                    _autoTubingForMultiFlowSelectorMenuItem.Visible = True
                    _toolStripSeparator3.Visible = True
                    _propertyMenuItem.Visible = True
                    _propertyType = propertyWindow.IndoorUnit
                Case contextMenuKbn.CentralControl
                    Dim rtnMenuType As CentralControl.ContextType
                    Dim isAddressSettable = False
                    ' The CentralControl instance for the active system chooses the menu type from
                    ' the selection. isAddressSettable is passed to that call and afterwards
                    ' decides the address-setting item in each case.
                    rtnMenuType = Model.CentralControl.GetInstance(_activeSystem).GetContextMenu(_sdoWrapper.ActivePage.Selection, isAddressSettable)
                    Select Case rtnMenuType
                        ' None and Attachment results cancel the menu.
                        Case CentralControl.ContextType.None
                            e.Cancel = True
                            Return
                        Case CentralControl.ContextType.Attachment
                            e.Cancel = True
                            Return
                        Case CentralControl.ContextType.Contoller
                            ' Controllers, TCC-linked controllers, managers and RS485 joins all
                            ' get Delete. The later cases add the TCC-link or RS485 items that
                            ' match their type.
                            _deleteMenuItem.Visible = True
                            _addressSettingMenuItem.Visible = isAddressSettable

                        Case CentralControl.ContextType.TCCLinkedContoller
                            _deleteMenuItem.Visible = True
                            _addressSettingMenuItem.Visible = isAddressSettable
                            _removeFromTCCLink1LeftMenuItem.Visible = True

                        Case CentralControl.ContextType.Manager
                            _deleteMenuItem.Visible = True
                            _addressSettingMenuItem.Visible = isAddressSettable
                            _removeFromTCCLink1LeftMenuItem.Visible = True
                            _removeFromTCCLink2RightMenuItem.Visible = True

                        Case CentralControl.ContextType.JoinWithRS485
                            _deleteMenuItem.Visible = True
                            _addressSettingMenuItem.Visible = isAddressSettable
                            _joinWithRS485MenuItem.Visible = True

                        Case CentralControl.ContextType.Thumbnail
                            ' Thumbnail types get no Delete. They get Make TCC Link, plus the
                            ' remove items that match their type.
                            _addressSettingMenuItem.Visible = isAddressSettable
                            _makeTCCLinkMenuItem.Visible = True

                        Case CentralControl.ContextType.ThumbnailGroups
                            _addressSettingMenuItem.Visible = isAddressSettable
                            _makeTCCLinkMenuItem.Visible = True
                            _removeSystemFromTCCLinkMenuItem.Visible = True

                        Case CentralControl.ContextType.ContainSmartCompliantManagers
                            _addressSettingMenuItem.Visible = isAddressSettable
                            _makeTCCLinkMenuItem.Visible = True
                            _removeThisTCCLinkFromSmartCompliantManagersMenuItem.Visible = True

                        Case CentralControl.ContextType.ThumbnailGroupsAndContainSmartCompliantManagers
                            _addressSettingMenuItem.Visible = isAddressSettable
                            _makeTCCLinkMenuItem.Visible = True
                            _removeThisTCCLinkFromSmartCompliantManagersMenuItem.Visible = True
                            _removeSystemFromTCCLinkMenuItem.Visible = True
                        Case CentralControl.ContextType.InterfaceOnly
                            ' An interface-only selection gets Delete and the relay interface
                            ' address item, but no address-setting item.
                            _deleteMenuItem.Visible = True
                            _settingOfRelayIFAddressToolStripMenuItem.Visible = True

                    End Select

                Case contextMenuKbn.Ventilator
                    ' A single ventilator always gets the model submenu and the editing items,
                    ' with paste enabled only when CanPaste.
                    AddVentilatorModelMenuItem()
                    _modelMenuItem.Visible = True
                    _toolStripSeparator1.Visible = True
                    _cutMenuItem.Visible = True
                    _copyMenuItem.Visible = True
                    _pasteMenuItem.Visible = True
                    _pasteMenuItem.Enabled = _sdoWrapper.ActivePage.CanPaste
                    _deleteMenuItem.Visible = True
                    _toolStripSeparator2.Visible = True

                    _roomToolStripMenuItem.Visible = True

                    Dim current = -1

                    '選択中の室内機から、部屋情報取得（現在部屋に設置されてる室内機は全て同じ部屋のため先頭で確認）
                    Dim vRoom = _sdoActivePage.Selection.Where(Function(item) GlobalModule.GetObjectType(item.Tag) = ObjectTypeKeys.全熱交換ユニット) _
                        .Select(Function(item) DirectCast(item.Tag, Ventilator).Room)
                    If vRoom.Any Then
                        Dim firstRoom = vRoom.First()

                        If firstRoom IsNot Nothing Then
                            current = firstRoom.Key
                        End If
                    Else
                        '何もない
                    End If
                    _roomToolStripMenuItem.DropDownItems.Clear()

                    _roomToolStripMenuItem.DropDownItems.Add(Me.getString("D0020F0101"), Nothing, New EventHandler(AddressOf _roomToolStripMenuItem_Click))

                    If _activeDocument.ActiveSystem.Rooms IsNot Nothing Then
                        For Each ri In _activeDocument.ActiveSystem.Rooms
                            If ri.Key <> current Then
                                Dim item = _roomToolStripMenuItem.DropDownItems.Add(TextTools.ReplaceAmpersand(ri.RoomName), Nothing, New EventHandler(AddressOf _roomToolStripMenuItem_Click))
                                item.Tag = ri
                            End If
                        Next
                    End If

                    _propertyMenuItem.Visible = True
                    ' Release is offered when any selected ventilator is already grouped.
                    If isVentilatorGroupControl Then
                        _releaseGroupControlMenuItem.Visible = True
                    End If
                    _propertyType = propertyWindow.Ventilator

                Case contextMenuKbn.Ventilators
                    _cutMenuItem.Visible = True
                    _copyMenuItem.Visible = True
                    _toolStripSeparator2.Visible = True
                    _deleteMenuItem.Visible = True
                    ' Several ventilators always get Set Group Control, with no model-family
                    ' check.
                    _setGroupControlMenuItem.Visible = True
                    If isVentilatorGroupControl Then
                        _releaseGroupControlMenuItem.Visible = True
                    End If
                    _propertyMenuItem.Visible = True
                    _propertyType = propertyWindow.Ventilator

                    _roomToolStripMenuItem.Visible = Not isFlexAirStandSelected
                    _roomToolStripMenuItem.DropDownItems.Clear()

                    _roomToolStripMenuItem.DropDownItems.Add(Me.getString("D0020F0101"), Nothing, New EventHandler(AddressOf _roomToolStripMenuItem_Click))

                    If _activeDocument.ActiveSystem.Rooms IsNot Nothing Then
                        ' Same floor filter and ordering as the multiple indoor-unit list; no room
                        ' is left out.
                        Dim selectorRoom = _activeDocument.ActiveSystem.Rooms.Where(Function(roomItem)
                                                                                        Return ( _
                                                                                           roomItem.Floor IsNot Nothing AndAlso _
                                                                                                  _activeSystem.FloorStructure = FloorStructureKey.Floor AndAlso _
                                                                                                  roomItem.Floor.Key = _activeSystem.ActiveFloorKey) OrElse _
                                                                                               _activeSystem.FloorStructure = FloorStructureKey.Room_Floor
                                                                                    End Function)

                        Dim orderdSelectorRoom = selectorRoom.Select(Function(roomItem) New With {
                                                     .FloorElevation = If(roomItem.Floor Is Nothing, -1, roomItem.Floor.Elevation),
                                                     .RoomName = roomItem.RoomName,
                                                     .RoomObject = roomItem}).OrderBy(Function(a) a.FloorElevation).ThenBy(Function(a) a.RoomName)

                        Dim value As String
                        For Each roomEntry In orderdSelectorRoom
                            value = TextTools.ReplaceAmpersand(roomEntry.RoomName)
                            Dim roomObj = roomEntry.RoomObject
                            Dim item = _roomToolStripMenuItem.DropDownItems.Add(value, Nothing, New EventHandler(AddressOf _roomToolStripMenuItem_Click))
                            item.Tag = roomObj
                        Next

                    End If
                Case contextMenuKbn.Riser
                    Dim rcd = 0

                    ' getDeleteRisersCondition is called for the first riser in the selection. Bit
                    ' 1 of its result shows Delete Up Riser and bit 2 Delete Down Riser, so a
                    ' result of 3 shows both.
                    For Each selShape As SdoShape In _sdoWrapper.ActivePage.Selection
                        Dim shapeTag = selShape.Tag

                        Dim tag As Riser = TryCast(selShape.Tag, Riser)
                        Dim objType = GlobalModule.GetObjectType(selShape.Tag)
                        If objType = ObjectTypeKeys.立ち管 Then
                            rcd = _activeSystem.Risers.getDeleteRisersCondition(tag.Key)
                            Exit For
                        End If
                    Next

                    If (rcd And 1) = 1 Then
                        _deleteUpRiserToolStripMenuItem.Visible = True
                    End If
                    If (rcd And 2) = 2 Then
                        _deleteDownRiserToolStripMenuItem.Visible = True
                    End If
                    If (rcd And 3) = 3 Then
                        _deleteUpRiserToolStripMenuItem.Visible = True
                        _deleteDownRiserToolStripMenuItem.Visible = True
                    End If

                    ' The pipe-diameter item for a riser needs a renewal state and a selection of
                    ' exactly one shape, and that shape must be a Riser.
                    If (_activeSystem.SystemDivision.IsRenewal = False AndAlso
                       _activeSystem.RenewalMode = False AndAlso
                       _activeSystem.SystemDivision.isRenewalMainPipeOnly(_activeSystem.JPMini_RenewalType) = False) OrElse
                       _sdoWrapper.ActivePage.Selection.Count <> 1 OrElse
                       TypeOf _sdoWrapper.ActivePage.Selection(0).Tag IsNot Riser Then
                        Exit Select
                    End If
                    Dim selectedRiser As Riser = CType(_sdoWrapper.ActivePage.Selection(0).Tag, Riser)

                    ' The riser must be a tube whose first InItems entry is a Riser. That upstream
                    ' riser supplies the floor name for the caption.
                    If selectedRiser.IsTube = False OrElse
                       selectedRiser.InItems.Count <= 0 OrElse
                       TypeOf selectedRiser.InItems(0) IsNot Riser Then Exit Select
                    Dim outerRiser As Riser = CType(selectedRiser.InItems(0), Riser)

                    Dim checkOinr As New List(Of Tube)
                    ' The list handed to GetMainTubeLength is then searched for the riser's tube.
                    ' Outside the renewal division and RenewalMode, only a tube found in that list
                    ' continues.
                    _activeSystem.Connection.GetMainTubeLength(_activeSystem.MainTube, False, Nothing, checkOinr)

                    If (_activeSystem.SystemDivision.IsRenewal OrElse checkOinr.Contains(selectedRiser.Tube) OrElse _activeSystem.RenewalMode) = False Then Exit Select

                    Dim startText = Me.getString("D0001F1179")
                    ' If the riser lies lower than its upstream riser, the item needs a Middle or
                    ' Rise type; otherwise it needs Middle or Descent. Any other type gives no
                    ' item.
                    If selectedRiser.Floor.Elevation < outerRiser.Floor.Elevation Then
                        If selectedRiser.Type = RISER_TYPE_ENUM.Middle OrElse
                           selectedRiser.Type = RISER_TYPE_ENUM.Rise Then
                            _editPipeDiameter.Visible = True
                            ' "$1" in the caption text is replaced by the upstream riser's floor
                            ' name, shortened by SetEllipsis with _histryFileShowCount.
                            contextMenuItemsText(_editPipeDiameter.Name) = startText.Replace("$1", TextTools.SetEllipsis(outerRiser.Floor.FloorName, _histryFileShowCount, False))
                        Else
                            Exit Select
                        End If
                    Else
                        If selectedRiser.Type = RISER_TYPE_ENUM.Middle OrElse
                           selectedRiser.Type = RISER_TYPE_ENUM.Descent Then

                            _editPipeDiameter.Visible = True
                            contextMenuItemsText(_editPipeDiameter.Name) = startText.Replace("$1", TextTools.SetEllipsis(outerRiser.Floor.FloorName, _histryFileShowCount, False))
                        Else
                            Exit Select
                        End If
                    End If

                Case contextMenuKbn.LeakDetectorIF
                    ' Delete starts visible. The detector is the first LeakDetectorIF in the
                    ' selection or the owner of a selected text, and a text selected alone hides
                    ' Delete and shows Reset.
                    _deleteMenuItem.Visible = True

                    Dim ld As LeakDetectorIF = Nothing
                    For Each item In _sdoWrapper.ActivePage.Selection
                        ld = TryCast(item.Tag, LeakDetectorIF)
                        If ld IsNot Nothing Then
                            Exit For
                        End If
                        Dim c As Comment = TryCast(item.Tag, Comment)
                        If c IsNot Nothing Then
                            ld = TryCast(c.OwnerObject, LeakDetectorIF)
                            If ld IsNot Nothing Then
                                If _sdoWrapper.ActivePage.Selection.Count = 1 Then
                                    _deleteMenuItem.Visible = False
                                End If
                                _resetMenuItem.Visible = True
                                Exit For
                            End If
                        End If
                    Next

                    If ld IsNot Nothing AndAlso ld.Master IsNot Nothing Then
                        _toolStripSeparator3.Visible = True
                        ' In announcement mode the On item is shown but disabled, and the room,
                        ' battery and ventilation items are hidden. Otherwise the room list and
                        ' the battery item are offered.
                        If ld.IsAnnouncementMode Then
                            _announcementModeOnToolStripMenuItem.Visible = True
                            _announcementModeOnToolStripMenuItem.Enabled = False
                            _announcementModeOffToolStripMenuItem.Visible = False
                            _roomToolStripMenuItem.Visible = False
                            _fsbatterymenu.Visible = False
                            _removeVentilationToolStripMenuItem.Visible = False
                            _addVentilationToolStripMenuItem.Visible = False
                        Else
                            If RootConstants.IsSimpleMode = True Then
                                _roomToolStripMenuItem.Visible = False
                            Else
                                _roomToolStripMenuItem.Visible = Not isFlexAirStandSelected
                            End If

                            ' The detector's own RoomKey is left out of the room list, which uses
                            ' the accessory click handler and the usual floor filter.
                            Dim current = ld.RoomKey

                            _roomToolStripMenuItem.DropDownItems.Clear()
                            _roomToolStripMenuItem.DropDownItems.Add(Me.getString("D0020F0101"), Nothing, New EventHandler(AddressOf _accessoriesRoomToolStripMenuItem_Click))

                            If _activeDocument.ActiveSystem.Rooms IsNot Nothing Then
                                For Each ri In _activeDocument.ActiveSystem.Rooms
                                    Dim bAddRoom As Boolean = True

                                    If _activeSystem.FloorStructure = FloorStructureKey.Floor Then
                                        If _activeSystem.Floors.Count = 0 Then
                                            If (ri.Floor IsNot Nothing) Then
                                                'システムフロアなしの為ROOM名のみ 
                                                bAddRoom = False
                                            End If
                                        ElseIf ri.Floor Is Nothing OrElse ri.Floor.Key <> _activeSystem.ActiveFloorKey Then
                                            bAddRoom = False
                                        End If
                                    End If

                                    If bAddRoom Then

                                        If ri.Key <> current Then
                                            Dim roomName As String = TextTools.ReplaceAmpersand(ri.RoomName)
                                            Dim item = _roomToolStripMenuItem.DropDownItems.Add(roomName, Nothing, New EventHandler(AddressOf _accessoriesRoomToolStripMenuItem_Click))
                                            item.Tag = ri
                                        End If
                                    End If
                                Next

                            End If

                            ' The battery item appears only when some indoor-unit option is a
                            ' battery kit.
                            Dim isBatteryKitExist As Boolean = FixedDatas.IndoorUnit_Options.Any(Function(op) op.IsBatteryKit)

                            _fsbatterymenu.Visible = isBatteryKitExist
                        End If

                    End If
                Case contextMenuKbn.Tube

                    ' Delete is always offered for a single tube. The diameter item below needs a
                    ' renewal state.
                    _deleteMenuItem.Visible = True

                    If (_activeSystem.SystemDivision.IsRenewal = False AndAlso
                       _activeSystem.RenewalMode = False AndAlso
                       _activeSystem.SystemDivision.isRenewalMainPipeOnly(_activeSystem.JPMini_RenewalType) = False) Then
                        Exit Select
                    End If

                    Dim GetUpperObjectUnitAccType As ObjectTypeKeys = ObjectTypeKeys.None
                    Dim GetDownerObjectUnitAccType As ObjectTypeKeys = ObjectTypeKeys.None
                    Dim UpperObj As Object = Nothing
                    Dim selectedTube As Tube = Nothing
                    ' The last tube shape in the selection is used; this category holds exactly
                    ' one tube, optionally with unit texts.
                    For Each item In _sdoWrapper.ActivePage.Selection
                        Select Case GlobalModule.GetObjectType(item.Tag)
                            Case ObjectTypeKeys.配管
                                selectedTube = DirectCast(item.Tag, Tube)
                        End Select
                    Next
                    ' The objects upstream and downstream of the tube are typed with
                    ' GetObjectType. The diameter item is skipped when both are None, and in
                    ' main-pipe-only renewal also when the tube is not in the list given to
                    ' GetMainTubeLength.
                    UpperObj = _activeSystem.Connection.GetUpperObjectUnitOrAccessory(selectedTube, Nothing)

                    Dim DownerObj As Object = _activeSystem.Connection.GetDownerObjectUnitOrAccessory(selectedTube, Nothing)
                    GetUpperObjectUnitAccType = GetObjectType(UpperObj)
                    GetDownerObjectUnitAccType = GetObjectType(DownerObj)

                    Dim checkOinr As New List(Of Tube)
                    _activeSystem.Connection.GetMainTubeLength(_activeSystem.MainTube, False, Nothing, checkOinr)

                    If (GetUpperObjectUnitAccType = ObjectTypeKeys.None AndAlso GetDownerObjectUnitAccType = ObjectTypeKeys.None) OrElse
                       (_activeSystem.SystemDivision.isRenewalMainPipeOnly(_activeSystem.JPMini_RenewalType) AndAlso checkOinr.Contains(selectedTube) = False) Then
                        Exit Select
                    End If

                    _toolStripSeparator2.Visible = True
                    _editPipeDiameter.Visible = True

                    ' The caption is stored for the caption pass, as in the comment branch.
                    contextMenuItemsText(_editPipeDiameter.Name) = getString("D0001F1132")
                Case contextMenuKbn.Wire
                    ' A control wire gets Delete and Add Decoration.
                    _deleteMenuItem.Visible = True
                    _addDecorationMenuItem.Visible = True
                Case contextMenuKbn.PowerWire
                    _deleteMenuItem.Visible = True
                    Dim addCircuitBreakerflg As Boolean = False
                    Dim addDecorationflg As Boolean = False

                    ' Add Circuit Breaker appears when CircuitBreakerData.IsAbleDrawShape returns
                    ' True for any selected shape.
                    For Each shape In _sdoWrapper.ActivePage.Selection
                        If TubingSystem.CircuitBreakerData.IsAbleDrawShape(shape) = True Then
                            addCircuitBreakerflg = True
                        End If

                        If TubingSystem.CircuitBreakerData.IsAbleDrawShape(shape) = True Then
                            addDecorationflg = True
                        End If
                    Next

                    If addCircuitBreakerflg = True Then
                        _addCircuitBreakerMenuItem.Visible = True
                    End If
                    If addDecorationflg = True Then
                        _addPowerDecorationMenuItem.Visible = True
                    End If

                Case contextMenuKbn.Other, contextMenuKbn.Others
                    ' Other and Others only get Delete, and not in large PAC systems.
                    If _activeSystem.isLargePAC = False Then
                        _deleteMenuItem.Visible = True
                    End If
                Case contextMenuKbn.ERVKit
                Case contextMenuKbn.ERVKits
                ' OtherNone is reached only from the wiring-mode block, which already made its
                ' items visible; nothing more is added here.
                Case contextMenuKbn.OtherNone
            End Select

            ' Change Orientation follows any selected tube, whatever category was chosen.
            If tubeCount > 0 Then
                _changeOrientationMenuItem.Visible = True
            End If

            ' Products other than LanewayDMS and MultiDMS lose cut, copy, paste and the downstream
            ' copy and delete items, even when a branch above showed them.
            Select Case _activeSystem.Product
                Case ProductEnum.LanewayDMS, ProductEnum.MultiDMS
                Case Else
                    _cutMenuItem.Visible = False
                    _copyMenuItem.Visible = False
                    _pasteMenuItem.Visible = False
                    _copyThisAndAllDownstreamToolStripMenuItem.Visible = False
                    _deleteThisAndAllDownstreamToolStripMenuItem.Visible = False
            End Select

            ' The menu starts cancelled and opens only if the loop finds an item to show.
            e.Cancel = True

            For Each item As ToolStripItem In _editContextMenuStrip.Items
                ' Available is read instead of Visible: before the strip is shown, Visible reports
                ' False for every item, while Available returns the value set above.
                If item.Available Then
                    ' Captions are looked up in contextMenuItemsText by item Name at this point,
                    ' which is why the branches store changed captions there rather than in Text.
                    ' Hidden items get empty text.
                    item.Text = contextMenuItemsText(item.Name)
                    e.Cancel = False
                Else
                    item.Text = String.Empty
                End If
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Base layer keys (key Mod 1000) of the shapes counted above, as the drawing code places them:
    ''' tube texts on 102, unit texts on 108, flow selector and shutoff valve texts and icons on 120.
    ''' </summary>
    Private Enum LayerKeys
        PipeComment = 102
        UnitComment = 108
        ''' <summary>
        ''' ShutoffValveComment and KenbanLayerShutoffvalve share the value 120. The first is
        ''' matched against the base layer key of texts; the second is passed to
        ''' ConvertToActiveFloorLayerKey and compared with a shape's full layer key.
        ''' </summary>
        ShutoffValveComment = 120
        KenbanLayerShutoffvalve = 120
    End Enum

    ''' <summary>The layer of the PMV kit room-name texts (TubingSystem puts them on Accessories).</summary>
    Private Enum ExcludedLayerKeys
        ''' <summary>
        ''' Matched against a text's base layer key (LayerKey Mod 1000), so this case applies when
        ''' that base equals ReservedLayerKeys.Accessories.
        ''' </summary>
        UnitComment = ReservedLayerKeys.Accessories
    End Enum

End Class
