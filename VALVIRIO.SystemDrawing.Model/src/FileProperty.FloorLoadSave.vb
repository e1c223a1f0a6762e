' Manages the floor tab of a property dialog and the design-condition buttons on the same dialog.
' Floors in `_activefloors` are shown in a two-column grid: name, and elevation in the display
' length unit. Each data row carries its Floor object as user data on column 1. `saveFloors(True)`
' only copies the grid text back into those Floor objects. `saveFloors(False)` also drops unnamed
' floors and brings the active system in line with the list: it removes floors with their layers
' and background, adds floors and layers, reorders, places or removes risers, and rebases
' elevations. The ordering and sorting handlers call `saveFloors(True)` before `LoadFloors`,
' because `LoadFloors` rebuilds every row from `_activefloors`.
Imports C1.Win.C1FlexGrid
Imports Belnedex.DrawingObjects
Imports VALVIRIO.tool

Partial Public Class FileProperty
    Inherits DialogBaseBase

    ''' <summary>
    ''' Column 1 holds the floor name and column 2 the elevation text. Column 1's user data is the
    ''' Floor that the save paths write to.
    ''' </summary>
    Private WithEvents _floorsGrid As C1FlexGrid
    ''' <summary>立ち管画像の大きさ (Risers と同じ 26 x 38)</summary>
    Private Const RiserImageWidthBase As Integer = 26
    Private Const RiserImageHeightBase As Integer = 38


    Private Sub _selectTempButton_Click(sender As Object, e As EventArgs) Handles _selectTempButton.Click
        Dim isnorthAm As Boolean = CurrentDocument.Properties.FirstRegion = FirstRegionKeys.NorthAmerica
        Using tempfrm As New Temperture_Profiles(CurrentDocument.AppConfig.DesignConditions, isnorthAm)
            If tempfrm.ShowDialog() = DialogResult.OK Then
                Dim distemp As DesignCondition = tempfrm.SelectedDesignCodition
                ' The flag is recomputed from the display temperature unit, so
                ' `SetDesignCondition` receives whether Fahrenheit is in use, not the region flag
                ' that was given to the dialog.
                isnorthAm = CurrentDocument.UnitSetting.GetUnitType(PhysicalUnitType.Temperature) = PhysicalUnit.FahrenHeit
                SetDesignCondition(distemp, isnorthAm)
            End If
        End Using
    End Sub
    Private Sub _editTempProfButton_Click(sender As Object, e As EventArgs) Handles _editTempProfButton.Click
        Dim isnorthAm As Boolean = CurrentDocument.Properties.FirstRegion = FirstRegionKeys.NorthAmerica
        Using designFRM As New DesignConditionsSetting(CurrentDocument.AppConfig.DesignConditions, isnorthAm, CurrentDocument.AppConfig)
            ' Edits act on CurrentDocument.AppConfig.DesignConditions as passed; the dialog result is not
            ' checked.
            designFRM.ShowDialog()
        End Using
    End Sub
    ''' <summary>
    ''' Sets up the grid's editor, formats and captions and sizes it for the current floors, but
    ''' leaves the cells empty; `LoadFloors` fills them.
    ''' </summary>
    Private Sub floorInitialize()
        'フロアー設定初期処理

        Dim FLXCurRow As Integer = 1 '最初の追加行
        ' One numeric editor limited to -999.99..999.99 with two decimals, shared through the
        ' "Numeric" style by every elevation cell.
        Dim numunit As New TextTools.NumericUpDownNoBeep
        numunit.Increment = 1
        numunit.Maximum = 999.99D
        numunit.Minimum = -999.99D
        numunit.Font = New Font("Arial", 9)
        numunit.DecimalPlaces = 2
        numunit.TextAlign = HorizontalAlignment.Right
        AddHandler numunit.MouseWheel, AddressOf NumericUD_Mousewheel
        AddHandler numunit.Click, AddressOf ControlEnter

        With _floorsGrid
            .Styles.Add("Numeric")
            .Styles("Numeric").Editor = numunit
            .Font = New Font("Arial", 9)
            ' Assumes one fixed row: with 3 floors the grid gets 4 rows.
            .Rows.Count = FLXCurRow + _activefloors.Count

            .Cols(1).TextAlign = TextAlignEnum.LeftCenter
            .Cols(1).Caption = getString("D0004F0007")
            .Cols(2).Style = .Styles("Numeric")
            .Cols(2).Format = "0.00"
            .Cols(2).Caption = getString("D0081F0022") & "(" & UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.GetUnitType(PhysicalUnitType.Length)) & ")"

        End With
        If _activefloors.Any Then
            _floorsGrid.Row = _floorsGrid.Rows.Fixed
        Else
            ' With no floors, the cursor goes to the row above the first data row.
            _floorsGrid.Row = _floorsGrid.Rows.Fixed - 1

        End If
        _floorsGrid.Col = 1
        _floorManualOderCheckBox.Checked = True  'sort指定とロードのため
        _foorOrderUPButton.Enabled = True
        _foorOrderDownButton.Enabled = True
        AddHandler _floorManualOderCheckBox.CheckedChanged, AddressOf _floorManualOderCheckBox_CheckedChanged

    End Sub
    ''' <summary>
    ''' Does nothing when the floor tab has been removed from the dialog. Otherwise it rebuilds
    ''' every data row from `_activefloors`, then restores the cursor and any column sort.
    ''' </summary>
    Private Sub LoadFloors()
        If _propertyTab.TabPages.Contains(_floorTabPage) Then
            Dim oldrow As Integer = _floorsGrid.Row
            Dim oldcol As Integer = _floorsGrid.Col
            Dim sortcolumn As Column = _floorsGrid.SortColumn
            ' Cuts the grid back to its fixed rows, dropping any text still unsaved in the old
            ' rows.
            _floorsGrid.Rows.Count = _floorsGrid.Rows.Fixed 'stateで行数が固定で決まる
            For Each flr As Floor In _activefloors
                With _floorsGrid
                    _floorsGrid.Rows.Add()
                    Dim newrowidx As Integer = _floorsGrid.Rows.Count - 1
                    .Item(newrowidx, 1) = flr.FloorName
                    ' Elevation is stored in base units and shown in the document's length unit.
                    .Item(newrowidx, 2) = CurrentDocument.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, flr.Elevation, False, False)
                    .SetUserData(newrowidx, 1, flr)
                End With
            Next
            ' The old row is restored only if it still exists: row 5 is not restored when the grid
            ' now has 5 rows (0..4).
            If oldrow < _floorsGrid.Rows.Count Then _floorsGrid.Row = oldrow
            _floorsGrid.Col = oldcol

            ' Rows are added in collection order, so an active column sort has to be applied
            ' again.
            If sortcolumn IsNot Nothing AndAlso sortcolumn.Sort <> 0 Then _floorsGrid.Sort(sortcolumn.Sort, sortcolumn.Index)
        End If

    End Sub
    ''' <summary>
    ''' With isOnlyActive True, only names and elevations are copied from the grid into the Floor
    ''' objects. With False, unnamed floors also leave `_activefloors` and the active system's
    ''' floors, layers, risers and elevations are synchronized.
    ''' </summary>
    Private Sub saveFloors(ByVal isOnlyActive As Boolean)
        If _propertyTab.TabPages.Contains(_floorTabPage) Then
            With _floorsGrid
                'grid--->_activefloor
                For rowidx As Integer = _floorsGrid.Rows.Fixed To _floorsGrid.Rows.Count - 1
                    ' Every data row is expected to hold the Floor that `LoadFloors` attached to
                    ' it.
                    Dim f As Floor = TryCast(_floorsGrid.GetUserData(rowidx, 1), Floor)
                    f.FloorName = CStr(_floorsGrid.Item(rowidx, 1))
                    If Not isOnlyActive AndAlso f.FloorName = "" Then
                        ' The loop runs over grid rows, not over `_activefloors`, so removing from
                        ' the collection here does not disturb it.
                        _activefloors.Remove(f)
                    End If '20120522 削除されないとimportでエラー

                    Dim elv As Decimal = 0
                    ' Text that does not parse leaves elv at 0, so the floor gets elevation 0.
                    Decimal.TryParse(CStr(_floorsGrid.Item(rowidx, 2)), elv)
                    f.Elevation = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Length, elv)

                Next
            End With
            If Not isOnlyActive AndAlso _activeSystem IsNot Nothing Then
                For i As Integer = _activeSystem.Floors.Count - 1 To 0 Step -1
                    'system側を削除または更新 new gridに残っていないfloorを削除
                    'または
                    'systemに存在要素をimportで更新
                    Dim sysf As Floor = _activeSystem.Floors.ItemAt(i)
                    ' Floors are matched by Key. A floor still in the list takes the grid values
                    ' through Import; any other floor is removed.
                    If _activefloors.Contains(sysf.Key) Then
                        sysf.Import(_activefloors(sysf.Key))
                    Else

                        If _activeSystem.FloorStructure = FloorStructureKey.Building Then
                            _activeSystem.RemoveLayersByFloor(sysf.Key)
                            ' Each floor's background layer key is 500 + Key * 1000; for floor key
                            ' 2 that is 2500.
                            Dim backlayerkey As Integer = 500 + sysf.Key * 1000
                            If _activeSystem.SdoPage.Layers.Contains(backlayerkey) Then
                                For Each back As BackGroundObject In CurrentDocument.BackGroundCollection
                                    If back.SystemKey = _activeSystem.Key AndAlso back.FloorKey = sysf.Key AndAlso back.ToolMode = ToolMode.TubingSystem Then
                                        CurrentDocument.BackGroundCollection.Remove(back)
                                        ' Leaves the loop right after the removal, so at most one
                                        ' background entry goes per deleted floor.
                                        Exit For
                                    End If
                                Next
                                _activeSystem.SdoPage.Shapes.RemoveAll(backlayerkey)
                                _activeSystem.SdoPage.Layers.Remove(backlayerkey)
                            End If
                            If sysf.Key = _activeSystem.ActiveFloorKey Then
                                For Each newsysf As Floor In
                       (From item In _activeSystem.Floors Order By item.Elevation Descending)
                                    If newsysf.Key <> sysf.Key Then
                                        _activeSystem.ActiveFloor = newsysf
                                        Exit For
                                    End If

                                Next
                            End If
                            _activeSystem.ClearFloorObjects(sysf.Key)
                        End If
                        _activeSystem.Floors.RemoveAt(i)

                    End If
                Next
                ' Set only when a building system had no floors and gains its first one in this
                ' save.
                Dim oneFloor As Boolean = False 'RISERを置く必要がある

                For Each fgrid As Floor In _activefloors 'gridの要素を追加または更新

                    If Not _activeSystem.Floors.Contains(fgrid.Key) Then
                        _activeSystem.Floors.Add(fgrid.Key).Import(fgrid)
                        If _activeSystem.FloorStructure = FloorStructureKey.Building Then
                            _activeSystem.AddLayersByFloor(fgrid.Key)
                            If _activeSystem.Floors.Count = 1 Then oneFloor = True
                        End If
                    End If
                Next
                ' After the two loops above, the system holds the same keys as `_activefloors`.
                ' Each floor is moved to its list index. Example: list A,B,C and system B,A,C; A
                ' is found at 1 and moved to 0, giving A,B,C. The grid's sort order plays no part;
                ' only the order of `_activefloors` counts.
                For gridindex As Integer = 0 To _activefloors.Count - 1
                    'system側の順番を更新
                    Dim fgrid As Floor = _activefloors.ItemAt(gridindex)
                    If gridindex <> _activeSystem.Floors.IndexOf(fgrid.Key) Then
                        Dim f As Floor = _activeSystem.Floors(fgrid.Key)
                        _activeSystem.Floors.Remove(f)
                        _activeSystem.Floors.Insert(gridindex, f)
                    End If
                Next

                If _activeSystem.Floors.Any AndAlso _activeSystem.FloorStructure = FloorStructureKey.Building Then
                    If _activefloors.Count > 1 Then
                        'RISER置く
                        Dim colorShape As SdoShape = _activeSystem.SearchSdoShapeEx(_activeSystem.SdoPage, New SdoPoint(100, CDbl((200 * _activeSystem.CanvasBlockCount_Y - 100))), ReservedLayerKeys.None, SdoShapeTypes.線分 + SdoShapeTypes.長方形 + SdoShapeTypes.円弧)
                        If colorShape IsNot Nothing AndAlso Not TypeOf colorShape.Tag Is Riser Then

                            _activeSystem.CanvasBlockCount_X += 1
                            _activeSystem.SdoPage.Shapes.MoveOffset(200, 0)
                            For Each com As Comment In _activeSystem.Comments
                                If Not com.InitialPoint.Identical(New SdoPoint) Then com.InitialPoint = New SdoPoint(com.InitialPoint.X + 200, com.InitialPoint.Y)
                            Next
                            _activeSystem.RefreshDrawArea()
                            _activeSystem.SdoPage.Shapes.RefreshAll()
                        End If
                        ' Adds a riser only for floors that have none, each on its own floor's
                        ' riser layer, so saving twice does not duplicate risers.
                        For Each flr As Floor In _activefloors
                            Dim addRiser As Boolean = True
                            For Each rsr As Riser In _activeSystem.Risers
                                If rsr.FloorKey = flr.Key Then
                                    addRiser = False
                                    Exit For
                                End If
                            Next
                            If addRiser Then
                                Dim newriser As Riser = _activeSystem.Risers.Add()
                                newriser.FloorKey = flr.Key
                                Dim issdo As SdoPoint = New SdoPoint(100, CDbl((200 * _activeSystem.CanvasBlockCount_Y - 100)))
                                Dim zousdo As SdoSize = New SdoSize(CDbl(RiserImageWidthBase), CDbl(RiserImageHeightBase))
                                Dim returnValue As SdoImageShape = _
                                    _activeSystem.SpgAddSdoImageShape(_activeSystem.SdoPage.Shapes, issdo, zousdo, _
                                      _activeSystem.Document.ImageManager.GetImage("riser_middle"), ObjectTypeKeys.立ち管, CType(_activeSystem.ConvertToFloorLayerKey(ReservedLayerKeys.Riser, flr.Key), ReservedLayerKeys))
                                newriser.Shape = returnValue
                                returnValue.Tag = newriser
                                returnValue.Refresh()

                            End If

                        Next
                    Else
                        ' With one floor or none, all risers are removed.
                        _activeSystem.Risers.RemoveRiserAll()
                    End If
                    If oneFloor Then
                        ' The floor whose elevation is closest to 0 becomes active. More floors
                        ' may have been added in the same save, so this is not always the first
                        ' one.
                        _activeSystem.ActiveFloor = (From item In _activeSystem.Floors Order By Math.Abs(item.Elevation)).First
                        _activeSystem.MoveLayersToActiveFloor()
                        For Each sdp As SystemDiaglamPrintItem In CurrentDocument.SystemDiagramPrintItems
                            For Each detail As PrintItemDetail In sdp.Details
                                ' Print items for this system that have no floor yet get the new
                                ' active floor.
                                If _activeSystem.Equals(detail.TubingSystem) AndAlso detail.Floor Is Nothing Then
                                    detail.Floor = _activeSystem.ActiveFloor
                                    detail.TubingSystem.MoveLayersToActiveFloor()
                                End If
                            Next
                        Next

                        '_activeSystemの背景コネクタ　Viewのみ移動必要　20111214
                        For Each lyr As SdoLayer In _activeSystem.SdoPage.Layers
                            If lyr.Background Then
                                ' Shapes on layer 500, the background key without a floor offset
                                ' (compare 500 + Key * 1000 above), are moved to the active
                                ' floor's layer. The background objects that point to them get the
                                ' active floor key.
                                For Each bkgshape As SdoShape In _activeSystem.SdoPage.Shapes.GetLayerShapeList(500)
                                    bkgshape.LayerKey = _activeSystem.ConvertToActiveFloorLayerKey(bkgshape.LayerKey)
                                    bkgshape.Refresh()
                                    For Each bg As BackGroundObject In CurrentDocument.BackGroundCollection
                                        If bg.SdoImageShapeKey = bkgshape.Key Then
                                            bg.FloorKey = _activeSystem.ActiveFloor.Key
                                        End If
                                    Next
                                Next
                            End If
                        Next

                    End If
                End If

                ' Rebases elevations so the floor of the first outdoor unit sits at 0. For
                ' example, with that floor at 30 and another at 27, they become 0 and -3.
                ' Values are in base units. Units on no floor of the system (a system without floors)
                ' are left as they are, as ResetLoadXmlElevation does.
                If _activeSystem.OutdoorUnits.Any AndAlso _activeSystem.Floors.Contains(_activeSystem.OutdoorUnits.First.FloorKey) Then
                    Dim TopFloorElevation As Decimal = _activeSystem.Floors(_activeSystem.OutdoorUnits.First.FloorKey).Elevation
                    For Each f As Floor In _activeSystem.Floors
                        f.Elevation -= TopFloorElevation
                    Next

                End If

                ' This runs after the rebase above, so units with automatic elevation take their
                ' floor's rebased value.
                For Each i As IndoorUnit In _activeSystem.IndoorUnits
                    If i.IsAutomaticElevation AndAlso _activeSystem.Floors.Contains(i.FloorKey) Then
                        i.Elevation = _activeSystem.Floors(i.FloorKey).Elevation
                    End If
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Like the grid-copy part of `saveFloors`, but it always removes unnamed floors from
    ''' `_activefloors`, parses elevation only for named rows and never touches the system.
    ''' </summary>
    Private Sub saveFloors2(ByVal isOnlyActive As Boolean)
        If _propertyTab.TabPages.Contains(_floorTabPage) Then
            With _floorsGrid
                'grid--->_activefloor
                For rowidx As Integer = .Rows.Fixed To .Rows.Count - 1
                    Dim f As Floor = TryCast(.GetUserData(rowidx, 1), Floor)
                    f.FloorName = CStr(.Item(rowidx, 1))
                    If f.FloorName = "" Then
                        _activefloors.Remove(f)
                    Else
                        Dim elv As Decimal = 0
                        Decimal.TryParse(CStr(.Item(rowidx, 2)), elv)
                        f.Elevation = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Length, elv)
                    End If

                Next
            End With
        End If
    End Sub
    ''' <summary>
    ''' Reads column 3 of the rooms grid and returns True as soon as a row has no value there. It
    ''' returns False when every row has one or when there are no rows.
    ''' </summary>
    Private Function CheckFloorName() As Boolean
        Dim FloorNameList As New List(Of String)
        For rowidx As Integer = _roomsGrid.Rows.Fixed To _roomsGrid.Rows.Count - 1
            Dim fn As String = CStr(_roomsGrid.GetData(rowidx, 3))
            If fn Is Nothing Then
                Return True
            End If

        Next
        Return False
    End Function
    Private Function CheckFloorElevation() As Boolean
        'flooreleとfloornamecheck newfloorよってcheckに交換
        'false は重複してない　true 重複してる
        Dim elelist As New List(Of Decimal)
        For rowidx As Integer = _floorsGrid.Rows.Fixed To _floorsGrid.Rows.Count - 1
            ' Rows with an empty name are ignored, as the save paths drop them.
            If Not _floorsGrid.GetData(rowidx, 1) = "" Then
                Dim ele As Decimal = 0
                ' Values are compared as parsed numbers in the display unit, so "3.00" and "3"
                ' count as duplicates. Two rows whose text does not parse both become 0 and also
                ' count.
                Decimal.TryParse(CStr(_floorsGrid.GetData(rowidx, 2)), ele)
                If elelist.Contains(ele) Then
                    Return True
                Else

                    elelist.Add(ele)
                End If

            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' Grid edits are saved first because both branches rebuild or reorder the rows. Turning manual
    ''' order off sorts by name ascending, which only reorders the grid and not `_activefloors`.
    ''' Turning it on clears the sort marks and reloads rows in collection order.
    ''' </summary>
    Private Sub _floorManualOderCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        _foorOrderUPButton.Enabled = _floorManualOderCheckBox.Checked
        _foorOrderDownButton.Enabled = _floorManualOderCheckBox.Checked

        saveFloors(True)
        _floorsGrid.Cols(1).AllowSorting = Not _floorManualOderCheckBox.Checked
        _floorsGrid.Cols(2).AllowSorting = Not _floorManualOderCheckBox.Checked

        If _floorsGrid.Cols(1).AllowSorting Then
            _floorsGrid.Sort(SortFlags.Ascending, 1)
        Else

            _floorsGrid.Cols(1).Sort = C1.Win.C1FlexGrid.SortFlags.None
            _floorsGrid.Cols(2).Sort = C1.Win.C1FlexGrid.SortFlags.None

            LoadFloors()
        End If


    End Sub
    Private Sub _orderingButton_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                               Handles _foorOrderDownButton.Click, _foorOrderUPButton.Click
        Dim isUpOrder As Boolean = (sender Is _foorOrderUPButton)
        ' A TopRow of 0 or less does nothing.
        If Not _floorsGrid.Selection.TopRow <= 0 Then
            ' Only a single-row selection can be moved; a range shows a message instead.
            If _floorsGrid.Selection.TopRow = _floorsGrid.Selection.BottomRow Then
                If isUpOrder Then
                    ' The first data row cannot move up and the last row cannot move down.
                    If _floorsGrid.Selection.TopRow = _floorsGrid.Rows.Fixed Then
                        Exit Sub
                    End If
                Else
                    If _floorsGrid.Selection.TopRow = _floorsGrid.Rows.Count - 1 Then
                        Exit Sub
                    End If
                End If

                ' Saves pending edits, since `LoadFloors` below rebuilds the rows from the Floor
                ' objects.
                saveFloors(True)

                Dim tgtfloor As Floor = TryCast(_floorsGrid.GetUserData(_floorsGrid.Selection.TopRow, 1), Floor)
                If tgtfloor IsNot Nothing Then
                    Dim newRow As Integer = 0
                    Dim newCol As Integer = _floorsGrid.Col
                    Dim replasepos As Integer = tgtfloor.IndexOf
                    Dim newIndex As Integer = 0
                    If isUpOrder Then ' up
                        newIndex = replasepos - 1
                        newRow = _floorsGrid.Selection.TopRow - 1
                    Else
                        newIndex = replasepos + 1
                        newRow = _floorsGrid.Selection.TopRow + 1
                    End If

                    ' Swaps two neighbours by remove and insert. Moving C up in A,B,C: C is
                    ' removed (A,B), inserted at 1 (A,C,B), B is removed (A,C), and B is inserted
                    ' at 2 (A,C,B).
                    If newIndex >= 0 AndAlso newIndex < _activefloors.Count Then
                        Dim replaceFloor As Floor = _activefloors.ItemAt(newIndex)
                        _activefloors.Remove(tgtfloor)
                        _activefloors.Insert(newIndex, tgtfloor)
                        _activefloors.Remove(replaceFloor)
                        _activefloors.Insert(replasepos, replaceFloor)
                        LoadFloors()
                        ' The moved floor is reselected at its new row, keeping the same column.
                        If newRow >= _floorsGrid.Rows.Fixed AndAlso newRow < _floorsGrid.Rows.Count Then
                            _floorsGrid.Row = newRow
                            _floorsGrid.Col = newCol
                        End If
                    End If
                End If
            Else
                MsgBox(getString("D0061M0008"))
                Exit Sub
            End If
        End If

    End Sub


End Class
