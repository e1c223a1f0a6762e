' Exports the dialog's indoor units to an Excel workbook and drives the combo tree that assigns
' indoor units to tubing systems. Export asks for a target path, refuses targets reported as not
' writable or in use, fills a template copy with lookup lists and one row per unit, saves it and
' can open it. The tree handlers keep the tree, the indoor unit grid, the outdoor detail panel and
' the buttons in step. Adding and removing units swaps entries in _iuList at the same index, so
' grid user data that stores list indices stays valid. Closing asks for confirmation, and the
' closed handler releases the working document copy.
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports C1.Win.C1FlexGrid
Imports C1.Misc
Imports C1.Win.C1Command
Imports System.IO
Imports VALVIRIO.SystemDrawing.gui.ReportManeger
Imports Belnedex.ExBook.EC

Partial Public Class DesignDialog
    Inherits DialogBase




    ''' <summary>
    ''' Builds one workbook from the template named by _templateFileName. The default name comes
    ''' from the document copy's save-as path plus " DesignExport", and the extension is forced to
    ''' .xlsx whatever the user types.
    ''' </summary>
    Private Sub _exportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _exportButton.Click

        Const outputFilePostfix As String = ".xlsx"
        Using exportFileDialog As New SaveFileDialog()
            exportFileDialog.Title = getString("D0033F0007")
            exportFileDialog.InitialDirectory = Path.GetDirectoryName(_documentCopy.GetSaveAsDefaultFilePath())
            exportFileDialog.FileName = Path.GetFileNameWithoutExtension(_documentCopy.GetSaveAsDefaultFilePath()) & " DesignExport"
            exportFileDialog.DefaultExt = outputFilePostfix
            exportFileDialog.Filter = "Excel Files (*" & outputFilePostfix & ")|*" & outputFilePostfix
            'OKボタンがクリックされたとき
            If exportFileDialog.ShowDialog() = DialogResult.OK Then
                Dim exportDirectory As String = Path.GetDirectoryName(exportFileDialog.FileName)
                ' Only the bare file name is kept here; the directory is passed separately to the
                ' output checks and to SaveAs.
                Dim exportFileName As String = Path.GetFileNameWithoutExtension(exportFileDialog.FileName) & outputFilePostfix

                Dim reportBookList As New List(Of ReportBook)

                Dim otputFileNameList As New List(Of String)

                Dim designModeTemplate As String = _templateFileName

                Dim report As New ReportBook(Path.Combine(Application.StartupPath, designModeTemplate), exportFileName)

                reportBookList.Add(report)
                otputFileNameList.Add(exportFileName)


                'reportの上書き有無、利用有無のチェック
                Dim success As Boolean = True
                ' The counts below act as conditions, so any nonzero count is True. Both the
                ' write-protection and in-use checks run only when this list of documents to
                ' update is non-empty.
                Dim updateRpoert As List(Of String) = GetUpdateOutputDocumentList(exportDirectory, otputFileNameList)

                ' If any output is reported as not writable, its names are listed one per line in
                ' an error box and nothing is written.
                If success AndAlso reportBookList.Count AndAlso updateRpoert.Count Then
                    Dim dontWriteRΩeport As List(Of String) = GetDontWriteOutputDocumentList(exportDirectory, otputFileNameList)

                    If dontWriteRΩeport.Count Then

                        Dim message As String = getString("D0053M0001") & vbCrLf

                        For Each reportId As String In dontWriteRΩeport
                            message &= vbCrLf & "'" & reportId & "'"
                        Next

                        MessageBox.Show(message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

                        success = False
                    End If
                End If

                ' The in-use check runs only if the write check passed, so the user sees at most
                ' one of the two error boxes.
                If success AndAlso reportBookList.Count AndAlso updateRpoert.Count Then
                    Dim usingReportId As List(Of String) = GetUsingOutputDocumentList(exportDirectory, otputFileNameList)

                    If usingReportId.Count Then

                        Dim message As String = getString("D0053M0002") & vbCrLf

                        For Each reportId As String In usingReportId
                            message &= vbCrLf & "'" & reportId & "'"
                        Next

                        MessageBox.Show(message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

                        success = False
                    End If
                End If

                ' Close sits in Finally so the workbook is released even when writing or saving
                ' throws, and also when the checks failed and Open was never called.
                Try
                    If success Then
                        report.Open()

                        'Roomの格納
                        Dim worksheet As ExSheet = report.ExBook.Sheets(1)
                        ' Sheet 1 receives lookup lists. Each list keeps the second address
                        ' argument fixed and steps the first argument once per item.
                        Dim currentColumn As Integer = 0
                        Dim currentRow As Integer = 0

                        ' Lists only divisions that are not hidden, have a real category and are
                        ' VRF, in the order of IndoorUnitDivisions.
                        For Each divisionItem As FixedIndoorUnitDivision In FixedDatas.IndoorUnitDivisions
                            If divisionItem.HideFlag = False AndAlso divisionItem.CategoryKey <> IndoorUnitCategoryKeys.Empty AndAlso divisionItem.IsVRF Then
                                worksheet.SetValueByAddress(currentColumn, currentRow, divisionItem.ToString)
                                currentColumn = currentColumn + 1
                            End If
                        Next

                        currentRow = 1
                        currentColumn = 0
                        ' Units are grouped by walking the division order. Each unit goes at
                        ' second argument 1 with its division name at 2 under the same first
                        ' index, so the two stay paired. The first index keeps growing across all
                        ' divisions.
                        For Each divisionItem As FixedIndoorUnitDivision In FixedDatas.IndoorUnitDivisions
                            For Each indoorUnitItem As FixedIndoorUnit In FixedDatas.IndoorUnits
                                ' A unit is listed only if it matches the division, is offered in
                                ' the document's SecondRegion, is not hidden, is not a total heat
                                ' exchange unit and belongs to a VRF division.
                                If divisionItem.Key = indoorUnitItem.DivisionKey AndAlso indoorUnitItem.RegionKeys.Contains(_documentCopy.Properties.SecondRegion) AndAlso indoorUnitItem.HideFlg = False AndAlso indoorUnitItem.IsTotalHeadExchangeUnit = False AndAlso indoorUnitItem.Division.IsVRF Then
                                    worksheet.SetValueByAddress(currentColumn, 1, indoorUnitItem.ToString)
                                    worksheet.SetValueByAddress(currentColumn, 2, indoorUnitItem.Division.ToString)
                                    currentColumn = currentColumn + 1
                                End If
                            Next

                        Next

                        'groupcontrolstate
                        currentRow = 4
                        currentColumn = 0
                        ' Writes every GroupControlStats name in the order Enum.GetValues returns
                        ' them; fan speed names follow the same pattern with second argument 5.
                        For Each groupControlStateItem In System.Enum.GetValues(GetType(VALVIRIO.SystemDrawing.Model.GlobalModule.GroupControlStats))
                            worksheet.SetValueByAddress(currentColumn, currentRow, System.Enum.GetName(GetType(VALVIRIO.SystemDrawing.Model.GlobalModule.GroupControlStats), groupControlStateItem))
                            currentColumn = currentColumn + 1
                        Next

                        'fanspeed
                        currentRow = 5
                        currentColumn = 0
                        For Each fanSpeedItem In System.Enum.GetValues(GetType(VALVIRIO.SystemDrawing.Model.GlobalModule.FanSpeeds))
                            worksheet.SetValueByAddress(currentColumn, currentRow, System.Enum.GetName(GetType(VALVIRIO.SystemDrawing.Model.GlobalModule.FanSpeeds), fanSpeedItem))
                            currentColumn = currentColumn + 1
                        Next

                        'Indoor
                        worksheet = report.ExBook.Sheets(0)
                        worksheet.Activate()
                        currentRow = 1
                        For Each iu As IndoorUnit In Me._iuList
                            ' Division and model name are written only when both are set;
                            ' otherwise those cells stay empty.
                            If iu.MasterDivision IsNot Nothing AndAlso iu.Master IsNot Nothing Then
                                worksheet.SetValueByAddress(currentRow, 0, iu.MasterDivision.ToString)
                                worksheet.SetValueByAddress(currentRow, 2, iu.Master.ModelName)
                            End If
                            worksheet.SetValueByAddress(currentRow, 3, iu.UnitName)
                            ' The room name is written whenever a room is set, and the floor name
                            ' only when that room also has a floor.
                            If iu.Room IsNot Nothing Then
                                If iu.Room.Floor IsNot Nothing Then
                                    worksheet.SetValueByAddress(currentRow, 4, iu.FloorName)
                                    worksheet.SetValueByAddress(currentRow, 5, iu.RoomName)
                                Else
                                    worksheet.SetValueByAddress(currentRow, 5, iu.RoomName)
                                End If
                            End If
                            ' The auto-size source is the unit's tubing system when it has one,
                            ' otherwise the dialog-wide flag. In both cases ExclideAutoSize forces
                            ' False, e.g. system auto-size on with the exclusion set gives an
                            ' empty cell.
                            Dim isAutoSize As Boolean = False
                            If iu.TubingSystem IsNot Nothing Then
                                If iu.TubingSystem.IndoorunitAutoSize = True Then
                                    isAutoSize = If(iu.ExclideAutoSize, False, True)
                                Else
                                    isAutoSize = False
                                End If
                            Else
                                If Me._indoorunitAutoSize Then
                                    isAutoSize = If(iu.ExclideAutoSize, False, True)
                                Else
                                    isAutoSize = False
                                End If
                            End If

                            worksheet.SetValueByAddress(currentRow, 1, If(isAutoSize, "✓", ""))
                            ' Loads are converted from base units to the unit chosen in the
                            ' original document's settings, then rounded to 2 decimals away from
                            ' zero, so a midpoint such as 0.125 becomes 0.13 rather than 0.12.
                            worksheet.SetValueByAddress(currentRow, 6, Math.Round(_document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.KiloWatt, iu.RequiredCooling), 2, MidpointRounding.AwayFromZero))
                            worksheet.SetValueByAddress(currentRow, 7, Math.Round(_document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.KiloWatt, iu.RequiredSensible), 2, MidpointRounding.AwayFromZero))
                            worksheet.SetValueByAddress(currentRow, 8, Math.Round(_document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.KiloWatt, iu.RequiredHeating), 2, MidpointRounding.AwayFromZero))
                            worksheet.SetValueByAddress(currentRow, 9, iu.GroupName)
                            worksheet.SetValueByAddress(currentRow, 10, iu.GroupControl.ToString)
                            worksheet.SetValueByAddress(currentRow, 11, Math.Round(_document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Length, iu.ForDesignPipeLength), 2, MidpointRounding.AwayFromZero))
                            worksheet.SetValueByAddress(currentRow, 12, Math.Round(_document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Length, iu.ForDesignEquivalentLength), 2, MidpointRounding.AwayFromZero))
                            worksheet.SetValueByAddress(currentRow, 13, Math.Round(_document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Length, iu.Elevation), 2, MidpointRounding.AwayFromZero))
                            worksheet.SetValueByAddress(currentRow, 14, If(iu.PMVConnect, "✓", ""))
                            worksheet.SetValueByAddress(currentRow, 15, Math.Round(_document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Length, iu.PMVElevation), 2, MidpointRounding.AwayFromZero))
                            ' Fan speed is written when the unit has no master model, or when its
                            ' master offers fan speeds other than None.
                            If iu.Master Is Nothing OrElse iu.Master.FanSpeeds <> FanSpeeds.None Then 'VRFタイプの場合
                                worksheet.SetValueByAddress(currentRow, 16, iu.FanSpeed.ToString)
                            End If
                            ' For units in a fresh-air system, dry bulb and relative humidity are
                            ' left blank; wet bulb is written for every unit. Temperatures are
                            ' rounded to 1 decimal.
                            If iu.TubingSystem Is Nothing OrElse iu.TubingSystem.SystemDivision Is Nothing OrElse iu.TubingSystem.SystemDivision.IsFreshAir = False Then
                                worksheet.SetValueByAddress(currentRow, 17, Math.Round(_document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, iu.Temperature.DB.Cooling), 1, MidpointRounding.AwayFromZero))
                                worksheet.SetValueByAddress(currentRow, 19, iu.Temperature.RH.Cooling)
                            End If

                            worksheet.SetValueByAddress(currentRow, 18, Math.Round(_document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, iu.Temperature.WB.Cooling), 1, MidpointRounding.AwayFromZero))

                            ' Air volume and static pressure are written only for duct-calculated
                            ' units, converted but not rounded.
                            If iu.DuctCalc = True Then
                                worksheet.SetValueByAddress(currentRow, 20, _document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.AirVolume, iu.RequireAirVolume))
                                worksheet.SetValueByAddress(currentRow, 21, _document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Pressure, iu.RequireStaticPressure))
                            End If
                            currentRow = currentRow + 1
                        Next

                        'reportBookの出力対象シートをすべてActiveにする
                        report.SetActiveSheetNo(0)
                        'reportBookをファイル出力する
                        report.SaveAs(exportDirectory)

                        ' On Yes the saved file is handed to RunApplication with
                        ' _excelProcessName. If the file is not found, an empty list is passed.
                        If MessageBox.Show(getString("D0053M0003"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then
                            Dim fileList As New List(Of String)
                            Dim outputFile As String = Path.Combine(exportDirectory, report.GetOutputFileName)
                            If System.IO.File.Exists(outputFile) Then
                                fileList.Add(outputFile)
                            End If
                            ReportManeger.RunApplication(Me, fileList, _excelProcessName)

                        End If

                    End If

                Finally
                    report.Close()
                End Try

            End If
        End Using

    End Sub

    ''' <summary>
    ''' In piping edit mode the dialog closes without checks. For a newly created document,
    ''' DocumentCloseValidation decides. Otherwise, once _isSaved is set, the user must confirm with
    ''' OK.
    ''' </summary>
    Private Sub me_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        If Me._isEditPiping = False Then
            If Me._isCreate = True Then
                If DocumentCloseValidation() = False Then
                    e.Cancel = True
                    Return
                End If
            Else
                If Me._isSaved Then
                    Dim canNotClose As DialogResult = MessageBox.Show(getString("D0061M0007"), Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                    If canNotClose = DialogResult.Cancel Then
                        e.Cancel = True
                        Return
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Disposes the working copy and clears the field, so a second call does nothing.
    ''' </summary>
    Private Sub me_Closed(sender As Object, e As System.EventArgs)
        If _documentCopy IsNot Nothing Then
            _documentCopy.Dispose()
            _documentCopy = Nothing
        End If
    End Sub

    Private Sub _iuGrid_AfterRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs) Handles _iuGrid.AfterRowColChange

        If _processMode = ProcessMode.ProcessEnd Then
            ' Up/down buttons are updated only after loading has ended and only when the current row is a
            ' data row, not a fixed header row.
            If Me._iuGrid.Row >= Me._iuGrid.Rows.Fixed Then
                ' Button state is refreshed only while the selection's top row lies within the row
                ' count.
                If Me._iuGrid.Selection.TopRow <= Me._iuGrid.Rows.Count Then
                    SetUpDownEnabled(_iuGrid)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking an indoor unit node edits that unit against the document copy.
    ''' Double-clicking a system node edits its first outdoor unit. Other nodes and untagged nodes
    ''' are ignored.
    ''' </summary>
    Private Sub _comboTree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _comboTree.DoubleClick

        If Not Me._comboTree.SelectedNode Is Nothing AndAlso Not Me._comboTree.SelectedNode.Tag Is Nothing Then
            If TypeOf Me._comboTree.SelectedNode.Tag Is IndoorUnit Then

                Dim iulist As New List(Of IndoorUnit)
                iulist.Add(DirectCast(Me._comboTree.SelectedNode.Tag, IndoorUnit))

                ' NowShowProperty is set True while either property dialog is open and reset to
                ' False after it is disposed.
                Document.NowShowProperty = True
                Dim ipropetsDialog As New IndoorUnitProperty(Me._root, Me._documentCopy, iulist(0))
                ipropetsDialog.StartPosition = FormStartPosition.CenterParent
                If ipropetsDialog.ShowDialog(Me) = DialogResult.OK Then
                    ipropetsDialog.SaveData(iulist, True)
                    ' Temporary tubing system copies are removed from the document copy whether
                    ' the dialog is confirmed or cancelled; only OK saves data and rebuilds the
                    ' tree.
                    ipropetsDialog.RemoveTscopyfromDesignModeDocument(Me._documentCopy)
                    RefreshComboTree()
                Else
                    ipropetsDialog.RemoveTscopyfromDesignModeDocument(Me._documentCopy)
                End If
                ipropetsDialog.Dispose()
                Document.NowShowProperty = False
            Else
                Dim selectedSystem As TubingSystem = TryCast(Me._comboTree.SelectedNode.Tag, TubingSystem)

                If Not selectedSystem Is Nothing Then

                    Dim outdoorUnitList As New List(Of OutdoorUnit)
                    ' Only the first outdoor unit of the system is passed, so edits apply to
                    ' ItemAt(0) alone.
                    outdoorUnitList.Add(selectedSystem.OutdoorUnits.ItemAt(0))

                    Document.NowShowProperty = True
                    Dim opropetsDialog As New OutdoorUnitProperty(Me._root, outdoorUnitList, False)
                    If opropetsDialog.ShowDialog(Me) = DialogResult.OK Then
                        opropetsDialog.ReflectionInputData(outdoorUnitList)
                        opropetsDialog.Dispose()
                        RefreshComboTree()
                    Else
                        opropetsDialog.Dispose()
                    End If
                    Document.NowShowProperty = False
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the indoor unit list for the new node and clears the outdoor detail first, then
    ''' fills it again if a system can be found. Design is enabled only when a system node itself is
    ''' selected.
    ''' </summary>
    Private Sub _comboTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles _comboTree.AfterSelect


        Dim canUp As Boolean = True
        Dim canDown As Boolean = True

        Dim selectnode As TreeNode = Me._comboTree.SelectedNode

        SetIndoorUnitList(selectnode)
        RefreshOuDetail(Nothing, Nothing)

        If selectnode IsNot Nothing AndAlso Me._comboTree.SelectedNode.Tag IsNot Nothing Then
            Dim selectedSystem As TubingSystem = TryCast(Me._comboTree.SelectedNode.Tag, TubingSystem)
            Me._designButton.Enabled = selectedSystem IsNot Nothing

            ' For an indoor unit node the parent's system supplies the outdoor detail. Ordering
            ' buttons are disabled when the unit sits in a VRF system whose key and unit key both
            ' exist in the original document, not the copy.
            If selectedSystem Is Nothing AndAlso Me._comboTree.SelectedNode.Parent IsNot Nothing Then
                Dim selectedIndoorUnit As IndoorUnit = TryCast(Me._comboTree.SelectedNode.Tag, IndoorUnit)
                If selectedIndoorUnit IsNot Nothing AndAlso _
                    selectedIndoorUnit.TubingSystem IsNot Nothing AndAlso _
                    selectedIndoorUnit.TubingSystem.OperationMode = OperationModeKeys.Vrf Then
                    Dim systemkey As Integer = selectedIndoorUnit.TubingSystem.Key
                    If Me._document.TubingSystems.Contains(systemkey) AndAlso Me._document.TubingSystems(systemkey).IndoorUnits.Contains(selectedIndoorUnit.Key) Then
                        canUp = False
                        canDown = False
                    End If
                End If

                selectedSystem = TryCast(Me._comboTree.SelectedNode.Parent.Tag, TubingSystem)
            End If

            If selectedSystem IsNot Nothing Then
                ' The detail shows the system's SetOutdoorUnit model when set, otherwise the first
                ' outdoor unit's master. The system is activated before the detail is drawn.
                Dim firstOutdoorUnit As OutdoorUnit = selectedSystem.OutdoorUnits.ItemAt(0)
                Dim masterModel As FixedOutdoorUnit = firstOutdoorUnit.Master

                If Not selectedSystem.SetOutdoorUnit Is Nothing Then
                    masterModel = selectedSystem.SetOutdoorUnit
                End If
                selectedSystem.Activate()
                RefreshOuDetail(masterModel, firstOutdoorUnit)
            End If
        Else
            Me._designButton.Enabled = False
        End If

        Me._orderingUpButton.Enabled = canUp
        Me._orderingDownButton.Enabled = canDown

        ' Add is enabled only when the grid has rows beyond its fixed header rows.
        If Me._comboIuGrid.Rows.Count = Me._comboIuGrid.Rows.Fixed Then
            Me._addButton.Enabled = False
        Else
            Me._addButton.Enabled = True
        End If

    End Sub

    Private Sub _comboTree_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _comboTree.LostFocus
        ' Design stays enabled only when focus moved to the Design button itself, so clicking it
        ' after leaving the tree still works.
        If Me._designButton.Focused = False Then
            Me._designButton.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Moves the selected grid units into the selected system, or into the parent system when an
    ''' indoor unit node is selected. All rows are validated before any is moved, so one unsupported
    ''' unit cancels the whole add.
    ''' </summary>
    Private Sub _addButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _addButton.Click
        If Me._comboTree.SelectedNode Is Nothing Then
            Exit Sub
        End If

        If Me._comboIuGrid.Selection.TopRow >= Me._comboIuGrid.Rows.Fixed Then
            Dim targetSystem As TubingSystem = TryCast(Me._comboTree.SelectedNode.Tag, TubingSystem)
            If targetSystem Is Nothing AndAlso TypeOf Me._comboTree.SelectedNode.Tag Is IndoorUnit Then
                targetSystem = TryCast(Me._comboTree.SelectedNode.Parent.Tag, TubingSystem)
            End If
            If targetSystem Is Nothing Then
                Exit Sub
            End If

            Dim ignoreMasterAdd As Boolean = False

            For rowIndex As Integer = Me._comboIuGrid.Selection.TopRow To Me._comboIuGrid.Selection.BottomRow
                ' Column 0 user data holds each row's index into _iuList.
                Dim iuIndex As Integer = CInt(Me._comboIuGrid.GetUserData(rowIndex, 0))
                ' A unit qualifies only if its master model lists the target system's division
                ' key. The first failure shows a warning and stops the check.
                If Me._iuList(iuIndex).Master(False).SystemDivisions.ContainsKey(targetSystem.SystemDivisionKey) = False Then
                    ignoreMasterAdd = True

                    MessageBox.Show(getString("D0061M0005"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Exit For
                End If
            Next

            If ignoreMasterAdd Then
                Exit Sub
            End If

            For rowIndex As Integer = Me._comboIuGrid.Selection.TopRow To Me._comboIuGrid.Selection.BottomRow
                Dim iuIndex As Integer = CInt(Me._comboIuGrid.GetUserData(rowIndex, 0))
                Dim iu As IndoorUnit = Me._iuList(iuIndex)

                ' Each added unit is a new member of the system that imports the grid unit's data
                ' and takes the system's equivalent length ratio.
                Dim addiu As IndoorUnit = targetSystem.IndoorUnits.Add
                addiu.Import(iu, False, False)
                addiu.ForDesignEquivalentRatio = targetSystem.EquivalentLengthRatio
                ' In a basement floor structure that has floors, a unit with FloorKey 0 or a floor
                ' not in the system is moved to the active floor; e.g. FloorKey 0 becomes
                ' ActiveFloorKey.
                If targetSystem.Floors.Count > 0 AndAlso targetSystem.FloorStructure = FloorStructureKey.Basement Then
                    If addiu.FloorKey = 0 OrElse targetSystem.Floors.Contains(addiu.FloorKey) = False Then
                        addiu.FloorKey = targetSystem.ActiveFloorKey
                    End If
                End If

                ' The source unit leaves the unassigned pool, and the new unit takes its slot in
                ' _iuList, so the indices stored in the other selected rows still point at the
                ' right entries.
                Me._documentCopy.ForDesignIndoorUnits.Remove(iu)
                Me._iuList.Remove(iu)
                Me._iuList.Insert(iuIndex, addiu)
            Next

            RefreshComboTree()
            RefreshComboIuGrid()

            ' After both refreshes the target system node is found again by name and reselected.
            ' Add is disabled if no unassigned rows remain.
            Me._comboTree.SelectedNode = SearchTreeNode(targetSystem.SystemName)
            If Me._comboIuGrid.Rows.Count = Me._comboIuGrid.Rows.Fixed Then
                Me._addButton.Enabled = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Moves the selected indoor unit out of its system back into the unassigned pool; nodes that
    ''' are not indoor units are ignored.
    ''' </summary>
    Private Sub _removeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _removeButton.Click
        If Me._comboTree.SelectedNode Is Nothing Then
            Exit Sub
        End If

        Dim removeIndoor As IndoorUnit = TryCast(Me._comboTree.SelectedNode.Tag, IndoorUnit)
        If removeIndoor IsNot Nothing Then
            Dim parentSystem As TubingSystem = TryCast(Me._comboTree.SelectedNode.Parent.Tag, TubingSystem)
            Dim nodeIndex As Integer = Me._comboTree.SelectedNode.Index
            Dim iuIndex As Integer = removeIndoor.IndexOf
            removeIndoor.OwnerCollection.Remove(removeIndoor)

            ' A detached unit is built from the removed one, reset to default temperatures and
            ' given no room, then added to the copy's ForDesignIndoorUnits.
            Dim importIu As IndoorUnit = New IndoorUnit(Nothing, 0)
            importIu.Import(removeIndoor, False, False)
            SetDefaultAppConfigTemp(importIu)
            importIu.Room = Nothing
            Me._documentCopy.ForDesignIndoorUnits.Add(importIu)

            ' The detached unit replaces the removed one at the same _iuList position, keeping
            ' grid order and stored indices stable.
            Dim index As Integer = Me._iuList.IndexOf(removeIndoor)
            Me._iuList.Remove(removeIndoor)
            Me._iuList.Insert(index, importIu)

            RefreshComboTree()
            RefreshComboIuGrid()

            ' Reselects the child at the removed node's old index. If that index is gone, the last
            ' child is chosen, e.g. removing index 2 of 3 children selects index 1. With no
            ' children left nothing is selected there. Add is enabled again because a unit was
            ' returned to the pool.
            If parentSystem IsNot Nothing Then
                Dim tree As TreeNode = SearchTreeNode(parentSystem.SystemName)
                Dim select_flag As Boolean = False
                For Each node As TreeNode In tree.Nodes
                    If node.Index = nodeIndex Then
                        Me._comboTree.SelectedNode = node
                        select_flag = True
                        Exit For
                    End If
                Next
                If select_flag = False AndAlso tree.Nodes.Count - 1 >= 0 Then
                    Me._comboTree.SelectedNode = tree.Nodes(tree.Nodes.Count - 1)
                End If
                If Me._addButton.Enabled = False Then
                    Me._addButton.Enabled = True
                End If
            End If
        End If
    End Sub

End Class
