' Handles the design dialog's user events: moving indoor units or tubing systems up and down,
' switching between the main tabs, opening the indoor-unit property dialog on double-click, and
' creating a new indoor unit or tubing system. Edits go to _iuList and _documentCopy. These
' handlers read _document but do not change it: it is used to find master-mode tubing systems
' whose indoor units must keep their order, and to supply defaults. In both grids, the user data
' in column 0 holds an index into _iuList, which is how a grid row maps back to its unit. After
' each change, the handler calls RefreshIuGrid, RefreshComboIuGrid or RefreshComboTree and then
' restores the selection.
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class DesignDialog
    Inherits DialogBase

#Region " Local variables "

#End Region

#Region " Event "

    ''' <summary>
    ''' Moves the selected indoor unit or tubing system one place up or down. Both buttons share
    ''' this handler, and the direction comes from which button raised it. With IsIu set it reorders
    ''' _iuList behind the indoor-unit grid. Otherwise it reorders systems, or units inside one
    ''' system, in _documentCopy as shown in the combination tree.
    ''' </summary>
    Private Sub _orderingButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles _orderingUpButton.Click, _orderingDownButton.Click
        Dim isUp As Boolean = sender Is _orderingUpButton

        If Me.IsIu Then
            ' Reordering needs exactly one selected row. A selection spanning several rows shows
            ' message D0061M0008 and changes nothing.
            If _iuGrid.Selection.TopRow > 0 Then
                If _iuGrid.Selection.TopRow = _iuGrid.Selection.BottomRow Then
                    If isUp Then
                        ' The first row after the fixed header rows cannot move up, and the last
                        ' grid row cannot move down.
                        If _iuGrid.Selection.TopRow = _iuGrid.Rows.Fixed Then
                            Return
                        End If
                    Else
                        If _iuGrid.Selection.TopRow = _iuGrid.Rows.Count - 1 Then
                            Return
                        End If
                    End If
                    ' The row's column 0 user data is the unit's position in _iuList. Rows without
                    ' an integer there, or with an index outside the list, are ignored.
                    Dim indexData As Object = _iuGrid.GetUserData(_iuGrid.Selection.TopRow, 0)

                    If indexData IsNot Nothing AndAlso TypeOf indexData Is Integer Then
                        Dim index As Integer = DirectCast(indexData, Integer)
                        If index >= 0 AndAlso Me._iuList.Count > index Then
                            Dim newTop As Integer = 0
                            If isUp Then
                                Dim upIndex = index - 1
                                If index >= upIndex AndAlso upIndex >= 0 Then
                                    Dim iUnitUp = Me._iuList(upIndex)
                                    ' A unit cannot pass a neighbour that belongs to a master-mode
                                    ' tubing system which still lists that neighbour in _document.
                                    ' Such a move simply returns.
                                    If iUnitUp.TubingSystem IsNot Nothing AndAlso iUnitUp.TubingSystem.OperationMode = OperationModeKeys.Master Then
                                        Dim tubingSystemUpKey = iUnitUp.TubingSystem.Key
                                        If _document.TubingSystems.Contains(tubingSystemUpKey) AndAlso
                                            _document.TubingSystems(tubingSystemUpKey).IndoorUnits.Contains(iUnitUp.Key) Then
                                            Return
                                        End If
                                    End If
                                    ' Remove followed by Insert at the neighbour's index swaps the
                                    ' two entries. For example, moving index 3 up reinserts it at
                                    ' 2 and pushes the old entry 2 to 3.
                                    Dim currentIUnit = Me._iuList(index)
                                    Me._iuList.Remove(currentIUnit)
                                    Me._iuList.Insert(upIndex, currentIUnit)
                                    newTop = _iuGrid.Selection.TopRow - 1
                                Else
                                    Return
                                End If
                            Else
                                Dim downIndex = index + 1
                                If downIndex < index AndAlso downIndex > Me._iuList.Count - 1 Then
                                    Return
                                End If
                                ' Moving down applies the same master-system check, this time to
                                ' the unit below.
                                Dim iUnitDown = Me._iuList(downIndex)
                                If iUnitDown.TubingSystem IsNot Nothing AndAlso iUnitDown.TubingSystem.OperationMode = OperationModeKeys.Master Then
                                    Dim tubingSystemDownKey = iUnitDown.TubingSystem.Key
                                    If _document.TubingSystems.Contains(tubingSystemDownKey) AndAlso
                                        _document.TubingSystems(tubingSystemDownKey).IndoorUnits.Contains(iUnitDown.Key) Then
                                        Return
                                    End If
                                End If

                                ' After Remove the list is one shorter, so inserting at index + 1
                                ' lands just past the old lower neighbour. For example, [A,B,C,D]
                                ' with B moved down becomes [A,C,B,D].
                                Dim currentIUnit = Me._iuList(index)
                                Me._iuList.Remove(currentIUnit)
                                Me._iuList.Insert(downIndex, currentIUnit)
                                newTop = _iuGrid.Selection.TopRow + 1
                            End If

                            ' Moves the grid cursor along with the unit. With one fixed row and
                            ' TopRow 3 moved up, newTop is 2 and Row becomes 1 + 2 - 1 = 2. The
                            ' bounds test keeps the target row inside the grid.
                            If newTop >= _iuGrid.Rows.Fixed AndAlso _iuGrid.Rows.Fixed + newTop - 1 < _iuGrid.Rows.Count Then
                                _iuGrid.Row = _iuGrid.Rows.Fixed + newTop - 1
                            End If

                            Me.RefreshIuGrid(False)
                        End If
                    End If
                Else
                    MsgBox(getString("D0061M0008"))
                    Return
                End If
            End If
        Else
            If Me._comboTree.SelectedNode IsNot Nothing Then
                ' The node's full path is kept so the same item can be found again with
                ' GetFullPathNode once RefreshComboTree has run.
                Dim treeFullPath As String = Me._comboTree.SelectedNode.FullPath
                Dim moveSystem As TubingSystem = TryCast(Me._comboTree.SelectedNode.Tag, TubingSystem)
                If moveSystem IsNot Nothing Then
                    Dim currentIndex As Integer = moveSystem.IndexOf
                    Dim moveToIndex As Integer = 0
                    If isUp Then
                        moveToIndex = currentIndex - 1
                    Else
                        moveToIndex = currentIndex + 1
                    End If
                    ' 如果moveToIndex = 2 則withoutfixedcount = 2
                    ' count = 5, count - withoutfixedcount = 3
                    If moveToIndex >= 0 AndAlso moveToIndex < (_documentCopy.TubingSystems.Count - 3) Then
                        Dim moveToSystem As TubingSystem = _documentCopy.TubingSystems.ItemAt(moveToIndex)
                        ' Moving down places the system after its neighbour and moving up places
                        ' it before, so the two trade places. The target always differs by one, so
                        ' the indexes are never equal.
                        If currentIndex < moveToIndex Then
                            _documentCopy.TubingSystems.MovePositionAfter(moveSystem, moveToSystem)
                        ElseIf currentIndex > moveToIndex Then
                            _documentCopy.TubingSystems.MovePositionBefore(moveSystem, moveToSystem)
                        End If

                        Me.RefreshComboTree()
                        Dim selectedNode As TreeNode = GetFullPathNode(Me._comboTree.Nodes, treeFullPath)
                        If selectedNode IsNot Nothing Then
                            Me._comboTree.SelectedNode = selectedNode
                        End If
                    End If
                Else
                    Dim selectedIndoorUnit As IndoorUnit = TryCast(Me._comboTree.SelectedNode.Tag, IndoorUnit)
                    If selectedIndoorUnit IsNot Nothing Then
                        moveSystem = selectedIndoorUnit.TubingSystem

                        Dim currentIndex As Integer = selectedIndoorUnit.IndexOf
                        Dim moveToIndex As Integer = 0
                        If isUp Then
                            moveToIndex = currentIndex - 1
                        Else
                            moveToIndex = currentIndex + 1
                        End If

                        ' Indoor units move only within their own tubing system, bounded by that
                        ' system's unit count.
                        If moveToIndex >= 0 AndAlso moveToIndex < moveSystem.IndoorUnits.Count Then
                            Dim moveToIndoorUnit As IndoorUnit = moveSystem.IndoorUnits.ItemAt(moveToIndex)
                            ' The move is refused when the system is in master mode and its
                            ' counterpart in _document already contains the target unit.
                            Dim tubingSystemKey = moveSystem.Key

                            ' Handle Master/Slave PMV Running System - IndoorUnit
                            If _document.TubingSystems.Contains(tubingSystemKey) AndAlso moveSystem.OperationMode = OperationModeKeys.Master AndAlso _
                                _document.TubingSystems(tubingSystemKey).IndoorUnits.Contains(moveToIndoorUnit.Key) Then
                                Return
                            End If

                            If currentIndex < moveToIndex Then
                                moveSystem.IndoorUnits.MovePositionAfter(selectedIndoorUnit, moveToIndoorUnit)
                            ElseIf currentIndex > moveToIndex Then
                                moveSystem.IndoorUnits.MovePositionBefore(selectedIndoorUnit, moveToIndoorUnit)
                            End If

                            ' The tree is refreshed and the moved node is reselected by the path
                            ' saved before the move.
                            Me.RefreshComboTree()
                            Dim selectedNode As TreeNode = GetFullPathNode(Me._comboTree.Nodes, treeFullPath)
                            If selectedNode IsNot Nothing Then
                                Me._comboTree.SelectedNode = selectedNode
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs while the main tab is changing. When IsIu is false it may cancel the change, refreshes
    ''' the combination tree and grid, and restores the tree selection remembered earlier. Otherwise
    ''' it remembers the current tree node and refreshes the indoor-unit grid.
    ''' </summary>
    Private Sub tabSelecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles _mainTabControl.Selecting

        If Not Me.IsIu Then
            ' The change is allowed if at least one VRF system already has both outdoor and indoor
            ' units, or if the indoor-unit grid has data rows. With neither, message D0061M0004 is
            ' shown and the tab change is cancelled.
            Dim canCopy As Boolean = False
            For Each checkSystem As TubingSystem In Me._documentCopy.TubingSystems
                If checkSystem.IsVRF AndAlso checkSystem.OutdoorUnits.Count > 0 AndAlso checkSystem.IndoorUnits.Count > 0 Then
                    canCopy = True
                    Exit For
                End If
            Next
            If Not canCopy AndAlso _iuGrid.Rows.Count = _iuGrid.Rows.Fixed Then
                MessageBox.Show(getString("D0061M0004"))
                e.Cancel = True
            End If

            If Not e.Cancel Then
                Dim selectedNodeTag As Object
                Dim selectedSystem As TubingSystem = Nothing
                Dim selectedIu As IndoorUnit = Nothing
                Dim selectedIu1 As OutdoorUnit = Nothing

                ' _SelectedTreeNode is stored by the other branch of this handler. Its tag gives
                ' the system or indoor unit to reselect. The system side is remembered through its
                ' typical outdoor unit, which is what the search below compares.
                If Not Me._SelectedTreeNode Is Nothing Then
                    selectedNodeTag = Me._SelectedTreeNode.Tag
                    Select Case True
                        Case TypeOf selectedNodeTag Is TubingSystem
                            selectedSystem = TryCast(Me._SelectedTreeNode.Tag, TubingSystem)
                            If selectedSystem IsNot Nothing AndAlso selectedSystem.OutdoorUnits.Count > 0 Then
                                selectedIu1 = selectedSystem.OutdoorUnits.Typical
                            End If

                        Case TypeOf selectedNodeTag Is IndoorUnit
                            selectedIu = DirectCast(Me._SelectedTreeNode.Tag, IndoorUnit)
                            If selectedIu IsNot Nothing AndAlso selectedIu.TubingSystem.OutdoorUnits.Count > 0 Then
                                selectedIu1 = selectedIu.TubingSystem.OutdoorUnits.Typical
                            End If
                    End Select
                End If

                Me.RefreshComboTree()
                Me.RefreshComboIuGrid()
                Dim selectNode As TreeNode = Nothing
                ' Searches the children of the first root node. A system node matches when its
                ' typical outdoor unit equals the saved one (or both are missing) and no indoor
                ' unit was saved. An indoor-unit node matches when both its system's outdoor unit
                ' and the unit itself equal the saved ones. The first match ends both loops.
                For Each outdoorUnitNode As TreeNode In _comboTree.Nodes(0).Nodes
                    Dim system1 As TubingSystem = TryCast(outdoorUnitNode.Tag, TubingSystem)
                    Dim ou1 As OutdoorUnit = Nothing

                    If system1 IsNot Nothing AndAlso system1.OutdoorUnits.Count > 0 Then
                        ou1 = system1.OutdoorUnits.Typical
                    End If
                    Dim iu1 As IndoorUnit = Nothing

                    If (selectedIu1 IsNot Nothing AndAlso selectedIu1.Equals(ou1)) OrElse (selectedIu1 Is Nothing AndAlso ou1 Is Nothing) Then
                        If (selectedIu IsNot Nothing AndAlso selectedIu.Equals(iu1)) OrElse (selectedIu Is Nothing AndAlso iu1 Is Nothing) Then
                            selectNode = outdoorUnitNode

                            Exit For
                        End If
                    End If

                    For Each indoorUnitNode As TreeNode In outdoorUnitNode.Nodes
                        iu1 = TryCast(indoorUnitNode.Tag, IndoorUnit)

                        If selectedIu1 IsNot Nothing AndAlso selectedIu1.Equals(ou1) AndAlso selectedIu IsNot Nothing AndAlso selectedIu.Equals(iu1) Then
                            selectNode = indoorUnitNode

                            Exit For
                        Else
                            ' Falls back to the system node, for example when the child node
                            ' carries no IndoorUnit and none was saved.
                            If (selectedIu1 IsNot Nothing AndAlso selectedIu1.Equals(ou1)) OrElse (selectedIu1 Is Nothing AndAlso ou1 Is Nothing) Then
                                If (selectedIu IsNot Nothing AndAlso selectedIu.Equals(iu1)) OrElse (selectedIu Is Nothing AndAlso iu1 Is Nothing) Then
                                    selectNode = outdoorUnitNode

                                    Exit For
                                End If
                            End If
                        End If

                        If selectNode IsNot Nothing Then
                            Exit For
                        End If
                    Next

                    If selectNode IsNot Nothing Then
                        Exit For
                    End If
                Next

                If selectNode IsNot Nothing Then
                    ' Setting SelectedNode to the node already selected does not raise
                    ' AfterSelect. The handler is therefore called directly, with Nothing for its
                    ' event args, so dependent controls still update.
                    If selectNode.Equals(_comboTree.SelectedNode) Then
                        _comboTree_AfterSelect(_comboTree, Nothing)
                    Else
                        _comboTree.SelectedNode = selectNode
                    End If
                    selectNode.EnsureVisible()
                End If

                ' Add is enabled only when the combination grid has rows beyond its fixed header.
                If _comboIuGrid.Rows.Count = _comboIuGrid.Rows.Fixed Then
                    _addButton.Enabled = False
                Else
                    _addButton.Enabled = True
                End If
                ' In create mode, saving is enabled and import and export are disabled on this
                ' page. The other branch turns import and export back on.
                _saveBotton.Enabled = _isCreate
                If _isCreate Then
                    _importButton.Enabled = False
                    _exportButton.Enabled = False
                End If
                Me._orderingUpButton.Enabled = True
                Me._orderingDownButton.Enabled = True
            End If

        Else
            ' Remembers the tree selection so the branch above can restore it later.
            Me._SelectedTreeNode = Me._comboTree.SelectedNode

            Me._saveBotton.Enabled = True
            If _isCreate Then
                _importButton.Enabled = True
                _exportButton.Enabled = True
            End If

            Me.RefreshIuGrid(False)

            ' Up/down availability is taken from the grid only when it has data rows.
            If Me._iuGrid.Rows.Count > Me._iuGrid.Rows.Fixed Then
                Me.SetUpDownEnabled(Me._iuGrid)
            End If
        End If

        ' The design button shows only when the page being selected is the combination tab page.
        Me._designButton.Visible = (e.TabPage Is Me._comboTabPage)
    End Sub

    ''' <summary>
    ''' Opens the indoor-unit property dialog for the double-clicked row of either grid. In both
    ''' grids, the column 0 user data is read as an index into _iuList. Clicks outside cells, or on
    ''' rows without an integer, do nothing.
    ''' </summary>
    Private Sub _iuGrid_DoubleClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles _comboIuGrid.BeforeDoubleClick, _iuGrid.BeforeDoubleClick
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        If Not grid Is Nothing Then
            Dim hitTestInfo As C1.Win.C1FlexGrid.HitTestInfo = grid.HitTest(e.X, e.Y)
            If hitTestInfo.Type = C1.Win.C1FlexGrid.HitTestTypeEnum.Cell Then
                Dim indexData As Object = grid.GetUserData(hitTestInfo.Row, 0)
                If indexData IsNot Nothing AndAlso TypeOf indexData Is Integer Then
                    Dim index As Integer = DirectCast(grid.GetUserData(hitTestInfo.Row, 0), Integer)
                    Dim indexList As New List(Of IndoorUnit)

                    indexList.Add(Me._iuList(index))
                    ' NowShowProperty is set to True while the property dialog is open and back to
                    ' False afterwards. The new-button handler follows the same pattern.
                    Document.NowShowProperty = True
                    With New IndoorUnitProperty(Me._root, Me._documentCopy, indexList(0)) With {.StartPosition = FormStartPosition.CenterParent}
                        If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            ' On OK the edits are written to the unit through SaveData, and both
                            ' grids are refreshed because this handler serves both.
                            .SaveData(indexList, True)

                            .Dispose()
                            Me.RefreshIuGrid(False)
                            Me.RefreshComboIuGrid()
                        End If

                        .Dispose()
                    End With
                    Document.NowShowProperty = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a new item. With IsIu set, it creates a standalone indoor unit edited in its
    ''' property dialog. Otherwise it creates or reuses a tubing system and gives it an outdoor unit
    ''' through SelectDesignSystemDialog and OutdoorUnitProperty.
    ''' </summary>
    Private Sub _newBotton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _newButton.Click
        If Me.IsIu Then
            ' The unit starts with no owning IndoorUnits collection. Its defaults come from
            ' SetDefaultAppConfigTemp, automatic elevation and the document's default fan speed.
            Dim _iUnit As New IndoorUnit(DirectCast(Nothing, IndoorUnits), 0)
            Me.SetDefaultAppConfigTemp(_iUnit)

            _iUnit.IsAutomaticElevation = True
            _iUnit.FanSpeed = _document.Properties.DefaultFanSpeed

            Document.NowShowProperty = True

            If Not _document Is Nothing AndAlso _document.AppConfig.AutoNamingIU Then
                ' When the app config asks for automatic naming, AutoNaming is given _iuList, the
                ' units already in this dialog.
                _iUnit.UnitName = _iUnit.AutoNaming(True, "", _document.AppConfig, Me._iuList)
            End If

            With New IndoorUnitProperty(Me._root, Me._documentCopy, _iUnit) With {.StartPosition = FormStartPosition.CenterParent}
                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    .SaveData(New List(Of IndoorUnit)(New IndoorUnit() {_iUnit}), True)

                    ' After saving, the unit is kept only if Master(False) returns a value: it is
                    ' then added to ForDesignIndoorUnits and _iuList. Otherwise it is disposed and
                    ' dropped.
                    If _iUnit.Master(False) IsNot Nothing Then
                        Me._documentCopy.ForDesignIndoorUnits.Add(_iUnit)
                        Me._iuList.Add(_iUnit)
                        Me.RefreshIuGrid(True)
                    Else
                        _iUnit.Dispose()
                        _iUnit = Nothing
                    End If
                End If

                .Dispose()
            End With

            Document.NowShowProperty = False
        Else
            ' At most 30 systems are allowed, counted by WithoutFixedCount. At the limit a warning
            ' is shown and nothing is created.
            If Me._documentCopy.TubingSystems.WithoutFixedCount >= 30 Then
                MessageBox.Show(getString("D0001M0130").Replace("30", CStr(30)), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Dim needAddNewSystem As Boolean = False

                Dim selectedSystem As TubingSystem = Nothing

                ' Before creating a system, the first editable VRF system that has no outdoor
                ' units and is either floor-less or not two-or-more-floor structured is reused. An
                ' empty system left from an earlier attempt is therefore taken again.
                For Each t As TubingSystem In Me._documentCopy.TubingSystems
                    ' 只考慮可編輯的系統
                    ' 為避免使用者新增冷媒系統沒有連接到OU時，按儲存跳到錯誤訊息，在此再步作防止重複Call addOutdoorUnit
                    If t.IsVRF AndAlso t.IsEditable AndAlso t.OutdoorUnits.Count <= 0 Then
                        If t.Floors.Count <= 0 OrElse t.FloorStructure <> FloorStructureKey.TwoOrMoreFloorStructure Then
                            selectedSystem = t
                            Exit For
                        End If
                    End If
                Next

                ' 如果裡面沒有“沒有IU系統，就新增一個
                If selectedSystem Is Nothing Then
                    ' The new name is based on the first system's text unless that entry is
                    ' Central Controls, Ventilators or ERV, in which case the default name is
                    ' used. GetUniqueText keeps the name distinct. ItemAt(0) needs at least one
                    ' system to exist.
                    Dim defaultSystemName As String = "系統"

                    If Not (Me._documentCopy.TubingSystems.ItemAt(0).Text = "Central Controls" OrElse Me._documentCopy.TubingSystems.ItemAt(0).Text = "Ventilators" OrElse Me._documentCopy.TubingSystems.ItemAt(0).Text = "ERV") Then
                        defaultSystemName = Me._documentCopy.TubingSystems.ItemAt(0).Text
                    End If

                    ' The new system is inserted at GetNextIndex and activated. needAddNewSystem
                    ' marks it for removal if the user cancels later.
                    selectedSystem = Me._documentCopy.TubingSystems.Insert(Me._documentCopy.TubingSystems.GetNextIndex, Me._documentCopy.TubingSystems.GetUniqueText(defaultSystemName))
                    selectedSystem.Activate()
                    needAddNewSystem = True
                End If
                ' The dialog's current settings are copied onto the system, whether reused or new,
                ' before the selection dialog opens.
                selectedSystem.MaximumBuildingDiversity = Me._maximumBuildingDiversity
                selectedSystem.PMVKitSeries = Me._pMVKitSeries
                selectedSystem.EquivalentLengthRatio = Me._equivalentLengthRatio
                selectedSystem.IndoorunitAutoSize = Me._indoorunitAutoSize
                selectedSystem.LoadSharing = Me._loadSharing

                ' Where the DX interface type is selectable, it is taken from the active system of
                ' _document.
                If SelectableDxRegion() Then
                    selectedSystem.DxIfType = _document.ActiveSystem.DxIfType
                End If

                With New SelectDesignSystemDialog(Me._root, selectedSystem, True)

                    If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        ' The outdoor-unit property dialog opens only when the selection produced
                        ' exactly one outdoor unit. Accepting it sets the system to normal
                        ' operation with UnitPerLow 8.
                        If selectedSystem.OutdoorUnits.Count = 1 Then
                            Dim selectedOutdoorUnits As New List(Of OutdoorUnit)

                            selectedOutdoorUnits.Add(selectedSystem.OutdoorUnits.ItemAt(0))
                            Document.NowShowProperty = True
                            With New OutdoorUnitProperty(Me._root, selectedOutdoorUnits, False)
                                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                    .ReflectionInputData(selectedOutdoorUnits)

                                    .Dispose()
                                    Me.RefreshComboTree()

                                    selectedSystem.OperationMode = OperationModeKeys.Normal
                                    selectedSystem.UnitPerLow = 8
                                Else
                                    ' On cancel remove, otherwise will commit delete which activates the delete figure code
                                    .RollbackInputData(selectedSystem)
                                    ' After the rollback, the outdoor units are cleared and the
                                    ' division is reset. A system created by this click is removed
                                    ' again.
                                    selectedSystem.OutdoorUnits.Clear()

                                    selectedSystem.SystemDivision = Nothing

                                    If needAddNewSystem Then
                                        Me._documentCopy.TubingSystems.Remove(selectedSystem)
                                    End If

                                    .Dispose()
                                End If
                            End With

                            Document.NowShowProperty = False
                        End If
                    ElseIf needAddNewSystem Then
                        ' Cancelling the system dialog removes a system created by this click. A
                        ' reused system stays, keeping the settings copied above.
                        Me._documentCopy.TubingSystems.Remove(selectedSystem)
                    End If
                    .Dispose()
                End With

                ' The first system is made active again in every path past the limit check,
                ' undoing the Activate of a newly created system.
                Me._documentCopy.TubingSystems.ItemAt(0).Activate()
            End If
        End If
    End Sub

#End Region

End Class
