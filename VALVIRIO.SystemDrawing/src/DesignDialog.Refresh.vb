' Rebuilds the dialog's views from the indoor-unit list and the working document copy: a full
' indoor-unit grid, a shorter combination grid, a tree of VRF systems with their indoor units, and
' a set of outdoor-unit detail labels. Both grid refreshes hold _processMode at GridReflesh for
' the whole rebuild and set it to ProcessEnd at the end. They suspend redraw while the rows are
' recreated, then restore the earlier selection, clipped to the new row range. RefreshComboTree
' clears the detail labels, rebuilds the nodes, and then fills the labels through RefreshOuDetail
' for the first system node. IsErrorCheck inspects the copy's tubing systems and indoor units,
' shows warnings, and returns True when the caller should stop.
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class DesignDialog
    Inherits DialogBase

    ''' <summary>
    ''' grid‚ÌWhole Setting
    ''' </summary>
    ''' <param name="isNew">true:new</param>
    ''' <remarks></remarks>
    Private Sub RefreshIuGrid(Optional ByVal isNew As Boolean = False)

        ' _processMode stays GridReflesh until the last line of this method, so anything reading
        ' it during the rebuild sees a refresh in progress.
        Me._processMode = ProcessMode.GridReflesh

        With Me._iuGrid
            ' The selection is captured before the rows are cleared so that it can be restored
            ' over the new rows afterwards.
            Dim selTop As Integer = .Selection.TopRow
            Dim selBottom As Integer = .Selection.BottomRow

            ' The previous Redraw state is kept in the shared field _gridRedraw and put back only
            ' after AutoSizeCols, so column sizing and row filling cause no repaints.
            Me._gridRedraw = .Redraw
            .Redraw = False

            ' Cutting the count back to the fixed header rows drops every data row; each unit in
            ' _iuList then appends exactly one row, in list order.
            .Rows.Count = .Rows.Fixed
            Dim gridRowCursor As Integer = 0

            For Each iu As IndoorUnit In _iuList
                .Rows.Count += 1
                gridRowCursor = .Rows.Count - 1

                '¦‚±‚ÌDBŒ»İŠiƒm[ƒm[ƒq‰İ’è‚Ì‚Ü‚Ü‚Å‚æ‚¢‚Ì‚©ÈŒª“I‚É‚Ífixed—R—L‚æ‚¤‚É‚·‚é‚×‚«‚©B
                .SetUserData(gridRowCursor, 0, _iuList.IndexOf(iu))

                ' Column 0 user data links the row back to the unit's zero-based position in
                ' _iuList, and column 1 shows that position one-based; for example, the third unit
                ' stores 2 and displays 3.
                .Item(gridRowCursor, 1) = _iuList.IndexOf(iu) + 1

                .Item(gridRowCursor, 2) = If(iu.TubingSystem IsNot Nothing, iu.TubingSystem.SystemName, "")

                If iu.MasterDivision IsNot Nothing Then
                    .Item(gridRowCursor, 3) = iu.MasterDivision.TypeName
                End If

                If iu.Master IsNot Nothing Then
                    .Item(gridRowCursor, 4) = iu.Master.ModelName

                    ' LC and RAC models show their capacity in HP in column 9, while all other
                    ' models show their capacity code.
                    If iu.Master.isLC OrElse iu.Master.isRAC Then
                        .Item(gridRowCursor, 9) = iu.Master.CapacityinHP
                    Else
                        .Item(gridRowCursor, 9) = iu.Master.CapacityCode
                    End If

                    ' Without a tubing system the heating capacity is read with useHeatMax False;
                    ' the three capacities are converted from base kW to display text through the
                    ' document's unit setting. Without a Master, columns 4, 9 and 15 to 17 stay
                    ' empty.
                    Dim useHeatMax As Boolean = If(iu.TubingSystem IsNot Nothing, iu.TubingSystem.UseHeatMax, False)
                    .Item(gridRowCursor, 15) = _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.KiloWatt, iu.Master.CoolCapacity)
                    .Item(gridRowCursor, 16) = _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.KiloWatt, iu.Master.SenesibleCapacity)
                    .Item(gridRowCursor, 17) = _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.KiloWatt, iu.Master.HeatCapacity(useHeatMax))
                End If

                .Item(gridRowCursor, 5) = iu.UnitName
                .Item(gridRowCursor, 6) = iu.RoomName
                .Item(gridRowCursor, 7) = iu.FloorName

                ''>Tubing System‰æ–Ê‚ÉˆË‘¶‚µ‚È‚¢Ø‚èŒü‚¯İ’è
                If iu.TubingSystem IsNot Nothing Then
                    ' The auto-size tick in column 8 is on only when auto sizing is enabled and
                    ' the unit does not exclude itself. The switch comes from the unit's tubing
                    ' system, or from the dialog-wide _indoorunitAutoSize when the unit has none.
                    If iu.TubingSystem.IndoorunitAutoSize Then
                        .Item(gridRowCursor, 8) = Not iu.ExclideAutoSize
                    Else
                        .Item(gridRowCursor, 8) = False
                    End If
                Else
                    If _indoorunitAutoSize Then
                        .Item(gridRowCursor, 8) = Not iu.ExclideAutoSize
                    Else
                        .Item(gridRowCursor, 8) = False
                    End If
                End If

                .Item(gridRowCursor, 10) = iu.GroupName

                Dim groupControlString As String = ""

                ' Each known group-control state maps to a localized text; any other value leaves
                ' column 11 empty.
                If iu.GroupControl = GlobalModule.GroupControlStats.Start Then
                    groupControlString = getString("D0020F0053")
                ElseIf iu.GroupControl = GlobalModule.GroupControlStats.ControlTarget Then
                    groupControlString = getString("D0020F0054")
                ElseIf iu.GroupControl = GlobalModule.GroupControlStats.None Then
                    groupControlString = getString("D0020F0052")
                End If

                .Item(gridRowCursor, 11) = groupControlString

                ''>F.A–â‘è‚Ì‘Îˆ (R2B-00042223‚É‚Ä‘Îˆ)
                If iu.TubingSystem IsNot Nothing AndAlso iu.TubingSystem.SystemDivision IsNot Nothing AndAlso iu.TubingSystem.SystemDivision.IsFreshAir() Then
                    ' Fresh-air systems show a right-aligned "-" for cooling dry bulb and
                    ' humidity, set through a per-cell style. Wet bulb in column 13 is shown for
                    ' every unit.
                    .GetCellRange(gridRowCursor, 12).StyleNew.TextAlign = TextAlignEnum.RightCenter
                    .GetCellRange(gridRowCursor, 14).StyleNew.TextAlign = TextAlignEnum.RightCenter
                    .Item(gridRowCursor, 12) = "-"
                    .Item(gridRowCursor, 14) = "-"
                Else
                    .Item(gridRowCursor, 12) = _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temperature, iu.Temperature.DB.Cooling)
                    .Item(gridRowCursor, 14) = iu.Temperature.RH.Cooling
                End If

                .Item(gridRowCursor, 13) = _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temperature, iu.Temperature.WB.Cooling)

                ''>In‚ªV‹K‚Ìê‡‚ÍAPipeLengthEq.Length‚ğ•\¦‚·‚é
                If _isCreate OrElse iu.TubingSystem Is Nothing Then
                    ' While creating, or for a unit outside any system, the design pipe and
                    ' equivalent lengths come from the unit itself. Otherwise they come from its
                    ' connecting tube; without such a tube, columns 18 and 19 stay empty.
                    .Item(gridRowCursor, 18) = _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.SmallLength, iu.ForDesignPipeLength)
                    .Item(gridRowCursor, 19) = _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.SmallLength, iu.ForDesignEquivalentLength)
                ElseIf iu.TubingSystem IsNot Nothing Then
                    Dim connectTube As Tube = iu.GetConnectTube()
                    If connectTube IsNot Nothing Then
                        .Item(gridRowCursor, 18) = _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.SmallLength, connectTube.Length)
                        .Item(gridRowCursor, 19) = _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.SmallLength, connectTube.EquivalentLength)
                    End If
                End If

                .Item(gridRowCursor, 20) = _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.SmallLength, iu.Elevation)
                .Item(gridRowCursor, 21) = iu.PMVConnect
                .Item(gridRowCursor, 22) = iu.PMVElevation

                '>FanSpeed–¼‚ğ•ÏŠ·‚·‚é
                Dim fanSpdName As String = getString(FixedDatas.GetFanSpdNameID(iu.FanSpeed))
                ' The fan-speed name is looked up from the unit's speed. It is then blanked when
                ' the model reports zero fan speeds.
                .Item(gridRowCursor, 23) = fanSpdName

                If iu.Master IsNot Nothing Then
                    If iu.Master.FanSpeeds = 0 Then
                        .Item(gridRowCursor, 23) = ""
                    End If
                End If
            Next

            .AutoSizeCols()
            .Redraw = _gridRedraw

            Dim newTop, newBottom As Integer
            newTop = -1
            newBottom = -1
            ' Only old selection rows that still exist are kept. For example, with one fixed row,
            ' an old selection of 3 to 7, and rows now ending at index 5, the new selection is 3
            ' to 5. If none remain, newTop stays -1.
            For i As Integer = selTop To selBottom
                If i >= .Rows.Fixed AndAlso i < .Rows.Count Then
                    If newTop = -1 Then
                        newTop = i
                    End If
                    newBottom = i
                End If
            Next

            ' A new unit moves the cursor to the last row. Otherwise the clipped selection is
            ' reapplied. If nothing survived, the cursor goes to the last row when the old bottom
            ' equals the new row count, or else to the first data row if there is one.
            If Not isNew Then
                If newTop >= .Rows.Fixed Then
                    .Row = newTop
                    .RowSel = newBottom
                Else
                    If selBottom = .Rows.Count Then
                        .Row = .Rows.Count - 1
                    ElseIf .Rows.Count > .Rows.Fixed Then
                        .Row = .Rows.Fixed
                    End If
                End If
            Else
                .Row = .Rows.Count - 1
            End If

        End With

        Me._processMode = ProcessMode.ProcessEnd

    End Sub

    ''' <summary>
    ''' IŠª•\²‚Ì‰ê•”İ’è
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshComboIuGrid()

        ' Same rebuild pattern as RefreshIuGrid, but only unit number, model and name are shown.
        Me._processMode = ProcessMode.GridReflesh

        With Me._comboIuGrid

            'Šù‘¶‚Ì¦‘I‘ğ‚ğî•ñcopy
            Dim selTop As Integer = .Selection.TopRow
            Dim selBottom As Integer = .Selection.BottomRow

            Me._gridRedraw = .Redraw
            .Redraw = False

            'Grid‚ğ‰Šú‰»
            .Rows.Count = .Rows.Fixed
            Dim gridRowCursor As Integer = 0

            For Each iu As IndoorUnit In _iuList
                ' Each unit in _iuList is looked up in the copy's design indoor units. Only the
                ' first equal entry is used, because of the Exit For.
                For Each iuDoc As IndoorUnit In Me._documentCopy.ForDesignIndoorUnits
                    If iu.Equals(iuDoc) Then

                        'AgeNumber of document should be current age.
                        If _document.AgeNumber <> 0 OrElse iuDoc.Master Is Nothing OrElse iuDoc.Master.AgeNumber = 0 Then

                            ' A row is added when the document age number is non-zero, when the
                            ' copied unit has no Master, or when its Master's age number is zero.
                            ' With a document age of zero, units whose model has a non-zero age
                            ' are left out.
                            .Rows.Count += 1
                            gridRowCursor = .Rows.Count - 1

                            '¦‚±‚ÌDBŒ»İŠiƒm[ƒm[ƒq‰İ’è‚Ì‚Ü‚Ü‚Å‚æ‚¢‚Ì‚©ÈŒª“I‚É‚Ífixed—R—L‚æ‚¤‚É‚·‚é‚×‚«‚©B
                            .SetUserData(gridRowCursor, 0, _iuList.IndexOf(iuDoc))
                            ' The stored index and the displayed number come from the copied
                            ' unit's position in _iuList, one-based on screen, as in the main
                            ' grid.
                            .Item(gridRowCursor, 1) = _iuList.IndexOf(iuDoc) + 1

                            If iuDoc.Master IsNot Nothing Then
                                .Item(gridRowCursor, 2) = iuDoc.Master.ModelName
                            End If

                            .Item(gridRowCursor, 3) = iuDoc.UnitName

                            Exit For
                        End If
                    End If
                Next
            Next

            ' Redraw is restored only after every row is added and the columns are sized.
            .AutoSizeCols()
            .Redraw = _gridRedraw


            Dim newTop, newBottom As Integer
            newTop = -1
            newBottom = -1
            For i As Integer = selTop To selBottom
                If i >= .Rows.Fixed AndAlso i < .Rows.Count Then
                    If newTop = -1 Then
                        newTop = i
                    End If
                    newBottom = i
                End If
            Next

            ' Selection is restored as in RefreshIuGrid, without the new-row case, since this grid
            ' has no isNew option.
            If newTop >= .Rows.Fixed Then
                .Row = newTop
                .RowSel = newBottom
            Else
                If selBottom = .Rows.Count Then
                    .Row = .Rows.Count - 1
                ElseIf .Rows.Count > .Rows.Fixed Then
                    .Row = .Rows.Fixed
                End If
            End If

        End With

        Me._processMode = ProcessMode.ProcessEnd
    End Sub

    Private Sub RefreshComboTree()
        ' The detail labels are cleared first, so they stay empty when no system qualifies for a
        ' node.
        RefreshOuDetail(Nothing, Nothing)

        ' BeginUpdate suspends tree repainting until the EndUpdate at the end.
        _comboTree.BeginUpdate()
        ' This runs before Nodes.Clear, while the old nodes still exist.
        GetExpandNodeList(_comboTree.TopNode)

        _comboTree.Nodes.Clear()
        'add the root
        Dim treeNodeRoot As TreeNode = _comboTree.Nodes.Add(Me._documentCopy.Properties.SubjectName)
        ' The root carries the subject name and has no image, because both image indexes are -1
        ' and the keys are empty.
        treeNodeRoot.ToolTipText = Me._documentCopy.Properties.SubjectName
        treeNodeRoot.ImageKey = ""
        treeNodeRoot.SelectedImageKey = ""
        treeNodeRoot.ImageIndex = -1
        treeNodeRoot.SelectedImageIndex = -1


        Dim selectingNode As TreeNode = Nothing
        For Each ts As TubingSystem In Me._documentCopy.TubingSystems
            ' Only VRF systems with at least one outdoor unit and a SystemFloor structure get a
            ' node, and each is recalculated before its values are read.
            If ts.IsVRF AndAlso ts.OutdoorUnits.Count > 0 AndAlso ts.FloorStructure = GlobalModule.FloorStructureKey.SystemFloor Then
                ts.Calculation()

                ' The node describes the first outdoor unit, but a system-level SetOutdoorUnit
                ' replaces that unit's own model when present.
                Dim ou As OutdoorUnit = ts.OutdoorUnits.ItemAt(0)
                Dim fou As FixedOutdoorUnit = ou.Master

                If ts.SetOutdoorUnit IsNot Nothing Then
                    fou = ts.SetOutdoorUnit
                End If

                '>“Á’è—pŠO—u/’měò‘f’ÄˆÚÁ 20131011
                Dim modelName As String = String.Empty
                modelName = fou.ModelName(ts.AntiCorrosion)

                Dim tipText As String = ts.Text & " - " & ou.DrawingNumber
                ' Each part of the visible text is shortened to 24 characters, while the tooltip
                ' keeps the full texts.
                Dim displayNodeText As String = TextTools.SetEllipsis(ts.Text, 24) & " - " & TextTools.SetEllipsis(ou.DrawingNumber, 24)
                ' The tooltip gets the " : " separator before the model only for a non-empty
                ' drawing number. The display text also gets it when it already ends in "...".
                If ou.DrawingNumber.Length > 0 Then
                    tipText &= " : "
                End If

                tipText &= modelName

                If ou.DrawingNumber.Length > 0 OrElse displayNodeText.EndsWith("...") Then
                    displayNodeText &= " : "
                End If

                displayNodeText &= modelName

                Dim nodeSysOu As TreeNode = treeNodeRoot.Nodes.Add(displayNodeText)
                nodeSysOu.ToolTipText = tipText
                nodeSysOu.ImageKey = "OutdoorUnitImage"
                nodeSysOu.SelectedImageKey = "OutdoorUnitImage"
                ' The tag holds the system so that selection code can recover it. The first
                ' qualifying node is the one selected after the rebuild.
                nodeSysOu.Tag = ts

                If selectingNode Is Nothing Then
                    selectingNode = nodeSysOu
                End If

                For Each iu As IndoorUnit In ts.IndoorUnits

                    ' Unit name and model are joined by four spaces only when the name is
                    ' non-empty. The visible name is shortened to 24 characters, and the node tag
                    ' holds the unit.
                    Dim tipTextIu As String = iu.UnitName
                    Dim diplayNodeTextIu As String = TextTools.SetEllipsis(iu.UnitName, 24)

                    If tipTextIu.Length > 0 Then
                        tipTextIu &= "    "
                    End If

                    tipTextIu &= If(iu.Master IsNot Nothing, iu.Master.ModelName, "")

                    If diplayNodeTextIu.Length > 0 Then
                        diplayNodeTextIu &= "    "
                    End If

                    diplayNodeTextIu &= If(iu.Master IsNot Nothing, iu.Master.ModelName, "")

                    Dim nodeSysOuIu As TreeNode = nodeSysOu.Nodes.Add(diplayNodeTextIu)
                    nodeSysOuIu.ToolTipText = tipTextIu
                    nodeSysOuIu.ImageKey = "IndoorUnitImage"
                    nodeSysOuIu.SelectedImageKey = "IndoorUnitImage"
                    nodeSysOuIu.Tag = iu


                Next

            End If
        Next

        _comboTree.ExpandAll()
        If selectingNode IsNot Nothing Then

            _comboTree.SelectedNode = selectingNode

            ' selectingNode is always a system node, so its tag is a TubingSystem. The same model
            ' override as in the loop keeps the detail labels consistent with the node text.
            Dim ts As TubingSystem = TryCast(selectingNode.Tag, TubingSystem)
            Dim ou As OutdoorUnit = ts.OutdoorUnits.ItemAt(0)
            Dim fou As FixedOutdoorUnit = ou.Master

            If ts.SetOutdoorUnit IsNot Nothing Then
                fou = ts.SetOutdoorUnit
            End If

            RefreshOuDetail(fou, ou)
            ' EnsureVisible on the root scrolls the tree back to its top after the full expand.
            treeNodeRoot.EnsureVisible()
        End If

        _comboTree.EndUpdate()

    End Sub

    Private Sub RefreshOuDetail(ByVal fou As FixedOutdoorUnit, ByVal ou As OutdoorUnit)
        ' When fou or its Division is Nothing, every label is blanked; RefreshComboTree relies on
        ' this when it passes Nothing. Otherwise ou and its tubing system are read without further
        ' checks.
        If fou IsNot Nothing AndAlso fou.Division IsNot Nothing Then
            ' The system's zero-based IndexOf is shown one-based, so index 0 displays "1".
            Dim systemNumber As Integer = ou.TubingSystem.IndexOf
            systemNumber += 1
            _systemNumberLabel.Text = systemNumber.ToString
            _ouNameLabel.Text = ou.DrawingNumber
            _systemTypeLabel.Text = fou.Division.DivisionName
            'ÂÃ°½²İ‰æ–Ê‚Æˆê’v‚·‚é‚æ‚¤’ˆÓB
            Dim ts As TubingSystem = ou.TubingSystem
            Dim modelName As String = String.Empty
            If ts IsNot Nothing Then
                ' The model name depends on the system's anti-corrosion setting and stays empty
                ' when the unit has no system.
                modelName = fou.ModelName(ts.AntiCorrosion)
            End If

            _ouModelLabel.Text = modelName
            _coolCapaLabel.Text = _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.KiloWatt, fou.CoolCapacity)
            _heatCapaLabel.Text = _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.KiloWatt, fou.HeatCapacity(ou.TubingSystem.UseHeatMax))
            ' The total cooling and heating figures sum the capacities of all indoor units in the
            ' system, converted from kW for display.
            _totalCoolLabel.Text = _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.KiloWatt, ou.TubingSystem.GetTotalInDoorUnitCapacity(TubingSystem.GetCapacityKinds.冷房kW))
            _totalHeatLabel.Text = _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.KiloWatt, ou.TubingSystem.GetTotalInDoorUnitCapacity(TubingSystem.GetCapacityKinds.暖房Kw))
            _iuCountLabel.Text = ou.TubingSystem.IndoorUnits.Count.ToString
            ' The cooling capacity ratio is shown as a percentage, so a ratio of 0.85 displays as
            ' 85.
            _capaRatioLabel.Text = (ou.TubingSystem.CapacityRatio(GlobalModule.CoolHeatKeys.cool) * 100).ToString

        Else
            _systemNumberLabel.Text = ""
            _ouNameLabel.Text = ""
            _systemTypeLabel.Text = ""
            _ouModelLabel.Text = ""
            _coolCapaLabel.Text = ""
            _heatCapaLabel.Text = ""
            _iuCountLabel.Text = ""
            _totalCoolLabel.Text = ""
            _totalHeatLabel.Text = ""
            _capaRatioLabel.Text = ""
        End If
    End Sub


    ''' <summary>
    ''' Returns True when a warning stopped the check or the user cancelled, and False when the
    ''' caller may go on.
    ''' </summary>
    Private Function IsErrorCheck() As Boolean

        'Copy«Ì‚Ìİ’è’l‚ğŸ‚É‚ÉÜ‚µ‚ÄAIsErrorCheck‚ğs‚í‚È‚¯‚ê‚Î‚È‚ç‚È‚¢
        Dim isOneSystemOk As Boolean = False
        Dim isOneSystemExist As Boolean = False

        For Each ts As TubingSystem In Me._documentCopy.TubingSystems


            ' Only VRF systems whose text is not one of the three named exclusions are examined.
            ' Those with floors and a FloorSystem structure are skipped and do not count as
            ' existing.
            If ts.IsVRF AndAlso ts.Text <> "Central Controls" AndAlso ts.Text <> "Ventilators" AndAlso ts.Text <> "ERV" Then
                If ts.Floors.Count > 0 AndAlso ts.FloorStructure = GlobalModule.FloorStructureKey.FloorSystem Then
                    'Skip System(s) Check Floor Structure
                Else
                    'At least 1 Tubing System with valid Floor Structure as VRF Outdoor Unit(s)
                    isOneSystemExist = True
                    'Error Check 1 - At least 1 Outdoor Unit
                    If ts.OutdoorUnits.Count = 0 Then
                        ' The first counted system without outdoor units shows a warning and ends
                        ' the loop with a True result.
                        MessageBox.Show(getString("D0061M0005"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        isOneSystemOk = True
                        Exit For
                    End If

                End If
            End If
        Next

        'Sprint-19 #55614
        'ÏÈ:í±ªÚ°¸‰e‚Ì—‰ğ
        If Not isOneSystemOk AndAlso Not isOneSystemExist Then
            ' If no system was counted at all, a different warning is shown and the result is
            ' True.
            MessageBox.Show(getString("D0061M0006"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            isOneSystemOk = True
        End If

        If Not isOneSystemOk Then

            'Error Check 2 - With 2 or more Group Control IU of having Target IU will delete group of group-controls
            If Me._documentCopy.ForDesignIndoorUnits.Count > 0 Then
                Dim groupStartIu As New List(Of IndoorUnit)

                For Each iu As IndoorUnit In Me._documentCopy.ForDesignIndoorUnits
                    If iu.GroupControl = GlobalModule.GroupControlStats.Start Then
                        groupStartIu.Add(iu)
                    End If
                Next

                If groupStartIu.Count > 0 Then
                    If MessageBox.Show(getString("D0061M0010"), Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then
                        CancelGroup(groupStartIu)
                    Else
                        isOneSystemOk = True
                    End If
                End If
            End If

        End If

        Return isOneSystemOk
    End Function

End Class
