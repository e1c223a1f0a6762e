' Builds and maintains the floor panel of the main window: one small C1FlexGrid per floor of the
' active system, stacked from highest to lowest elevation, each showing the floor name, an
' elevation editor, the length unit and, on the outdoor unit's floor, the system image.
' CreateFloors first decides whether the existing grids still match the system's floors. If they
' match, it only refreshes their text through RefreshFloorGrid. Otherwise it removes them with
' ClearFloorPanel and clones new ones from the template grid _floorTempFlexGrid. Each grid keeps
' its Model.Floor as user data of cell (0,0), which is how refresh, change detection and
' GetActiveFloorGrid find the floor behind a grid, while _checkFloorList remembers which floors
' the current grids were built for.
Imports System.ComponentModel
'-- Belnedex SDO define
Imports Belnedex.DrawingObjects
Imports C1.Win.C1FlexGrid
Imports C1.Framework
Imports C1.Win.C1Command.Localization
Imports System.Resources
Imports C1.Win.C1Command
Imports C1.Win.C1Ribbon
Imports Belnedex.Win.Drawing
Imports System.IO
Imports MultiLanguageUtility

Partial Public Class MainWindow
    Inherits BaseMainWindow

#Region "Member"
#End Region


#Region "Tabs and Floor Panels Object Create/Drawing Method"
    ''' <summary>
    ''' Add Tab/Panel/C1FlexGrid Control for each floor in System
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CreateFloors()
        ' Without an active document and system nothing is done at all, so the dock keeps whatever
        ' visibility it had.
        If _activeDocument IsNot Nothing AndAlso _activeDocument.ActiveSystem IsNot Nothing Then
            If _systemC1DockingTab.SelectedTab IsNot Nothing Then
                ' Tabs that have no floor view hide the floor dock and stop here; the selected tab
                ' is matched against these fixed English names.
                Select Case GetSelEnglishTabName()
                    Case "Central Controls", "Ventilators", "ERV", "3D View"
                        _floorC1CommandDock.Visible = False
                        Exit Sub
                    Case Else
                End Select


                ' A system with no floor structure or an empty floor list also hides the dock, so
                ' past this point there is at least one floor, which the later call to
                ' _checkFloorList.First depends on.
                Select Case True
                    Case _activeDocument.ActiveSystem.FloorStructure = Model.GlobalModule.FloorStructureKey.NoFloor
                        _floorC1CommandDock.Visible = False
                        Exit Sub
                    Case _activeDocument.ActiveSystem.Floors.Count = 0
                        _floorC1CommandDock.Visible = False
                        Exit Sub
                    Case Else
                End Select
                _floorC1CommandDock.Visible = True

            Else
                ' With no selected tab there is nothing to show floors for, so the dock is hidden.
                _floorC1CommandDock.Visible = False
                Exit Sub
            End If

            If _checkFloorList Is Nothing Then _checkFloorList = New List(Of Model.Floor)

            ' A rebuild is needed when the system changed, the floor count changed, the panel
            ' holds a different number of grids, a floor instance is new, or the grids no longer
            ' match their floors' elevations; otherwise the existing grids are only refreshed.
            Dim blnNeedReDrawFloorGrid As Boolean = False
            If _activeDocument.ActiveSystem.SystemName <> _activeFloorSystemName Then
                blnNeedReDrawFloorGrid = True
                _activeFloorSystemName = _activeDocument.ActiveSystem.SystemName
            ElseIf _checkFloorList.Count <> _activeDocument.ActiveSystem.Floors.Count Then
                blnNeedReDrawFloorGrid = True
            ElseIf _checkFloorList.Count <> _floorPanel.Controls.Count - 1 Then  ''第一個是temp flex grid control會計算到
                blnNeedReDrawFloorGrid = True
            Else
                ' Equal counts can still hide a swapped floor, so each floor of the system is
                ' looked up in _checkFloorList with List.Contains.
                For Each flr As Model.Floor In _activeDocument.ActiveSystem.Floors
                    If _checkFloorList.Contains(flr) = False Then
                        blnNeedReDrawFloorGrid = True
                        Exit For
                    End If
                Next
                ' '' in case the grid is changed by recalculate, the tag and userdata of the grid is not changed or match
                Dim maxUnderOUFloor As Decimal = Decimal.MaxValue
                ' Grids must appear in panel order with non-increasing elevation; maxUnderOUFloor
                ' holds the previous grid's elevation, so elevations 8 then 5 pass, while 5 then 8
                ' forces a rebuild.
                For Each c In _floorPanel.Controls
                    If TypeOf c Is C1.Win.C1FlexGrid.C1FlexGrid Then
                        Dim tmpGrid As C1.Win.C1FlexGrid.C1FlexGrid = CType(c, C1.Win.C1FlexGrid.C1FlexGrid)
                        Dim flrUserData = tmpGrid.GetUserData(0, 0)
                        If TypeOf flrUserData Is Model.Floor Then
                            Dim flr As Model.Floor = CType(flrUserData, Model.Floor)
                            ' A ground-level grid is built at full FLOOR_GRID_0M_HEIGHT, so a
                            ' shorter grid at elevation 0 was built when the floor was still above
                            ' ground and must be recreated.
                            If flr.Elevation = 0 AndAlso tmpGrid.Height < FLOOR_GRID_0M_HEIGHT Then
                                blnNeedReDrawFloorGrid = True
                                Exit For
                            End If
                            If maxUnderOUFloor < flr.Elevation Then
                                blnNeedReDrawFloorGrid = True
                                Exit For
                            End If
                            maxUnderOUFloor = flr.Elevation
                        End If
                    End If
                Next
            End If

            ' Floors and layout still match, so only the displayed texts and image are updated in
            ' place.
            If blnNeedReDrawFloorGrid = False Then
                For Each c In _floorPanel.Controls
                    If TypeOf c Is C1.Win.C1FlexGrid.C1FlexGrid Then
                        Dim tmpGrid As C1.Win.C1FlexGrid.C1FlexGrid = CType(c, C1.Win.C1FlexGrid.C1FlexGrid)
                        Dim flrUserData As Object = tmpGrid.GetUserData(0, 0)
                        If TypeOf flrUserData Is Model.Floor Then
                            Dim flr As Model.Floor = CType(flrUserData, Model.Floor)
                            Me.RefreshFloorGrid(tmpGrid, flr)
                        End If
                    End If

                Next
            Else
                ' The undo history of the active system's drawing page is discarded before the
                ' grids are replaced.
                _activeSystem.SdoPage.UndoBuffers.Clear()
                Me.ClearFloorPanel()
                _checkFloorList.Clear()

                Dim _floorFont As System.Drawing.Font = New Font("Arial", 9, FontStyle.Regular)
                Dim _floorStaticFont As System.Drawing.Font = New Font("Arial", 9, FontStyle.Bold)
                ' The template grid defines the shared layout: row 0 is a read-only header merged
                ' over columns 0 to 4, and row 1 is the editable data row.
                With _floorTempFlexGrid
                    .AllowMerging = AllowMergingEnum.Custom
                    .FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None

                    Dim rStatic = .GetCellRange(0, 0, 0, 4)
                    rStatic.Data = "Floor"
                    rStatic.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                    .MergedRanges.Add(rStatic)

                    .Rows(0).AllowEditing = False
                    ' The header row height comes from _histryFileShowCount, the same amount later
                    ' taken off every grid above ground level.
                    .Rows(0).Height = _histryFileShowCount
                    .Rows(0).StyleNew.BackColor = SystemColors.Control

                    .Rows(1).AllowEditing = True
                    .Rows(1).Height = 40

                    .Height = FLOOR_GRID_0M_HEIGHT
                    .ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.WithFocus
                    .EditOptions = C1.Win.C1FlexGrid.EditFlags.None
                End With

                ' The template is serialized once, and every new floor grid is loaded from this
                ' stream so that all grids share its layout and styles.
                Dim ms As New MemoryStream
                ' Save the grid to this stream
                _floorTempFlexGrid.WriteXml(ms)
                ' Rewind the stream
                ms.Position = 0

                Dim floorList = New List(Of C1FlexGrid)

                ' The sorted list orders floors by elevation; two floors with equal elevation
                ' would make SortedList.Add throw ArgumentException, so elevations must be unique.
                Dim sortedFloors As New SortedList(Of Decimal, Model.Floor)
                For Each fl As Model.Floor In _activeDocument.ActiveSystem.Floors
                    sortedFloors.Add(fl.Elevation, fl)
                Next
                Dim floorCount As Integer = 0
                ' Reversed, the highest floor comes first, so the panel and _checkFloorList both
                ' run from top to bottom.
                For Each flr In sortedFloors.Reverse

                    Me._checkFloorList.Add(flr.Value)

                    Dim ptFlrGrid As New Point(0, 10)
                    Dim flrGrid As New C1.Win.C1FlexGrid.C1FlexGrid
                    flrGrid.ReadXml(ms)
                    ' ReadXml leaves the stream at its end, so the position is rewound for the
                    ' next floor's grid.
                    ms.Position = 0 '' 要reset
                    flrGrid.Name = "grd" & floorCount.ToString
                    ' Tab order follows panel order: 10, 20, 30 and so on.
                    flrGrid.TabIndex = (floorCount + 1) * 10
                    flrGrid.Visible = True
                    flrGrid.Size = _floorTempFlexGrid.Size
                    _floorPanel.Controls.Add(flrGrid)

                    ' Each grid is placed 10 pixels below the previous one's bottom; with a first
                    ' grid at Y 10 and height 60, the second starts at 10 + 70 = 80.
                    If floorCount > 0 Then ptFlrGrid.Y += floorList.Item(floorCount - 1).Bottom

                    flrGrid.Location = ptFlrGrid
                    floorList.Add(flrGrid)


                    ''FLOOR z column
                    Dim nudFloor As New Model.TextTools.NumericUpDownNoBeep
                    nudFloor.Increment = 1
                    nudFloor.Font = New Font("Arial", 9)
                    nudFloor.DecimalPlaces = 2
                    ' The editor accepts elevations from -999 to 999 with two decimals.
                    nudFloor.Minimum = -999
                    nudFloor.Maximum = 999
                    nudFloor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
                    nudFloor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    Model.TextTools.SetNumericUpDownMaxLength(nudFloor, 0)
                    Dim tmpStr As String = flr.Value.Elevation.ToString
                    ' Adding 0.00D raises the decimal's scale to at least two, so 3 becomes 3.00
                    ' and 3.5 becomes 3.50 and the stored elevation is updated, while 3.125 keeps
                    ' its scale and stays as it is.
                    If Not String.Equals(tmpStr, (flr.Value.Elevation + 0.00D).ToString) Then

                        flr.Value.Elevation += 0.00D

                    End If

                    ' The style name is built from the FloorCol name; ClearFloorPanel finds the
                    ' editor again by this exact name to unhook and dispose it.
                    Dim ccPower = flrGrid.Styles.Add(System.Enum.GetName(GetType(FloorCol), FloorCol.Data) & "_Numeric")
                    ccPower.Editor = nudFloor
                    ccPower.DataType = GetType(Decimal)
                    ccPower.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None
                    ccPower.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightTop
                    ccPower.Format = "0." & New String("0"c, 2)
                    flrGrid.SetCellStyle(1, 1, ccPower)
                    AddHandler nudFloor.MouseWheel, AddressOf NumericUD_Mousewheel
                    ' These editor handlers are removed again in ClearFloorPanel before the grid
                    ' is disposed.
                    AddHandler ccPower.Editor.LostFocus, AddressOf NumericUD_LostFocus

                    flrGrid.SetData(0, 0, flr.Value.FloorName)
                    ' The floor stored here is the only link from a grid back to its floor, used
                    ' by every later lookup.
                    flrGrid.SetUserData(0, 0, flr.Value)

                    Dim ccLabel = flrGrid.Styles.Add(System.Enum.GetName(GetType(FloorCol), FloorCol.Label) & "_Label")
                    ccLabel.DataType = GetType(String)
                    ccLabel.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                    ccLabel.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None
                    flrGrid.SetCellStyle(1, FloorCol.Label, ccLabel)


                    flrGrid.SetData(1, FloorCol.Data, flr.Value.Elevation)

                    ' Grids above ground level lose a header row's height and stay editable, while
                    ' the ground floor keeps its full height and gets a read-only elevation row,
                    ' which the height check in the change detection relies on.
                    If flr.Value.Elevation <> 0 Then
                        flrGrid.Rows(FloorCol.Data).Height -= _histryFileShowCount
                        flrGrid.Height -= _histryFileShowCount ''grid 內容太多, resize後, 有一行會被截斷,(table layout panel問題?)
                    Else
                        flrGrid.Rows(FloorCol.Data).AllowEditing = False
                    End If


                    Dim ccImage As New Model.TextTools.NumericUpDownNoBeep

                    Dim ccImg = flrGrid.Styles.Add(System.Enum.GetName(GetType(FloorCol), FloorCol.Image) & "_Image")
                    ccImg.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None
                    flrGrid.SetCellStyle(1, FloorCol.Image, ccImg)

                    ' The unit cell shows the long text of the document's current length unit,
                    ' held in a label editor.
                    Dim lb As New Label With {.Text = Model.UnitSetting.PhysicalUnitLongText(_activeDocument.UnitSetting.GetUnitType(Model.GlobalModule.PhysicalUnitType.PhysicalLength))}
                    Dim ccType = flrGrid.Styles.Add(System.Enum.GetName(GetType(FloorCol), FloorCol.Unit) & "_Unit")
                    ccType.Editor = lb
                    ccType.DataType = GetType(String)
                    ccType.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
                    ccType.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None
                    flrGrid.SetData(1, FloorCol.Unit, lb.Text)
                    flrGrid.SetCellStyle(1, FloorCol.Unit, ccType)

                    ' The counter is raised only after the position is computed, so the previous
                    ' grid is still at index floorCount - 1.
                    floorCount += 1

                    AddHandler flrGrid.GotFocus, AddressOf FloorGrid_GotFocus
                    AddHandler flrGrid.AfterEdit, AddressOf FloorGrid_AfterEdit
                    AddHandler flrGrid.KeyDownEdit, AddressOf FloorGrid_KeyDownEdit
                    ' -- Handle Edit Change to display units
                    AddHandler flrGrid.SetupEditor, AddressOf ControlEnter

                    flrGrid.Cursor = System.Windows.Forms.Cursors.Default
                Next


                ''在window ground edit change floor後, redraw floor時要active a floor
                If _activeSystem.ActiveFloor Is Nothing OrElse _checkFloorList.Contains(_activeSystem.ActiveFloor) = False Then
                    ' After a rebuild the active floor must be one of the new grids' floors;
                    ' otherwise the first entry, the highest floor, becomes active.
                    _activeSystem.ActiveFloor = _checkFloorList.First
                End If


                ' The got-focus handler is called with no sender so that the UI follows the active
                ' floor's grid, but only when such a grid exists.
                If GetActiveFloorGrid() IsNot Nothing Then FloorGrid_GotFocus(Nothing, Nothing)

                '' in case the grid is changed by recalculate, the tag and userdata of the grid is not changed or match
                For Each c In _floorPanel.Controls
                    ' The new grids so far hold the raw elevation, so each one is refreshed to
                    ' show unit-converted text, labels and the image.
                    If TypeOf c Is C1.Win.C1FlexGrid.C1FlexGrid Then
                        Dim tmpGrid As C1.Win.C1FlexGrid.C1FlexGrid = CType(c, C1.Win.C1FlexGrid.C1FlexGrid)
                        Dim flrUserData As Object = tmpGrid.GetUserData(0, 0)
                        If TypeOf flrUserData Is Model.Floor Then
                            Dim flr As Model.Floor = CType(flrUserData, Model.Floor)
                            Me.RefreshFloorGrid(tmpGrid, flr)
                        End If
                    End If

                Next
            End If

        End If


    End Sub
    ''' <summary>
    ''' Clear All Tab/Panel/C1FlexGrid Control
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearFloorPanel()
        ' Controls are first collected and unhooked, and removed only in a second pass, because
        ' the panel's collection cannot change while it is being enumerated; the template grid is
        ' kept for later rebuilds.
        Dim ctrlList = New List(Of System.Windows.Forms.Control)
        For Each ctrl As System.Windows.Forms.Control In _floorPanel.Controls
            If ctrl IsNot _floorTempFlexGrid Then
                ctrlList.Add(ctrl)
                If TypeOf ctrl Is C1.Win.C1FlexGrid.C1FlexGrid Then
                    Dim grd As C1.Win.C1FlexGrid.C1FlexGrid = CType(ctrl, C1.Win.C1FlexGrid.C1FlexGrid)
                    ' The numeric style is looked up by the name CreateFloors gave it, to reach
                    ' its editor's handlers.
                    Dim cc As CellStyle = grd.Styles.Item(System.Enum.GetName(GetType(FloorCol), FloorCol.Data) & "_Numeric")
                    RemoveHandler cc.Editor.MouseWheel, AddressOf NumericUD_Mousewheel

                    RemoveHandler cc.Editor.LostFocus, AddressOf NumericUD_LostFocus
                    RemoveHandler grd.GotFocus, AddressOf FloorGrid_GotFocus
                    RemoveHandler grd.AfterEdit, AddressOf FloorGrid_AfterEdit
                    RemoveHandler grd.KeyDownEdit, AddressOf FloorGrid_KeyDownEdit
                    ' -- Handle Edit Change to display units
                    RemoveHandler grd.SetupEditor, AddressOf ControlEnter
                End If
            End If
        Next
        ''clear floor panel  in "ctrlList" fist because ctrl.Dispose();
        ''     will cause _floorPanel.Controls.Count: 2->1->0->-1   when grid.add() to floorPanel 
        For i As Integer = 0 To ctrlList.Count - 1
            ' The controls are removed from the panel here and then disposed, with their editors.
            _floorPanel.Controls.Remove(ctrlList.Item(i))
            ' Grid styles hold the numeric and label editors, which are disposed along with the
            ' grid.
            If TypeOf ctrlList.Item(i) Is C1.Win.C1FlexGrid.C1FlexGrid Then
                Dim grd As C1.Win.C1FlexGrid.C1FlexGrid = CType(ctrlList.Item(i), C1.Win.C1FlexGrid.C1FlexGrid)
                For Each styleName As String In New String() {System.Enum.GetName(GetType(FloorCol), FloorCol.Data) & "_Numeric", System.Enum.GetName(GetType(FloorCol), FloorCol.Unit) & "_Unit"}
                    Dim st As CellStyle = grd.Styles.Item(styleName)
                    If st IsNot Nothing AndAlso st.Editor IsNot Nothing Then st.Editor.Dispose()
                Next
            End If
            ctrlList.Item(i).Dispose()
        Next

    End Sub
    ''' <summary>
    ''' Refresh Each Tab/Panel/C1FlexGrid after Height to Size Changed
    ''' </summary>
    ''' <param name="grd"></param>
    ''' <param name="fl"></param>
    ''' <remarks></remarks>
    Private Sub RefreshFloorGrid(ByVal grd As C1FlexGrid, ByVal fl As Model.Floor)
        ' Without an active system the grid is left as it is.
        If _activeSystem Is Nothing Then Exit Sub
        grd.SetData(0, 0, fl.FloorName)
        ' Only floors above ground level get the "Above OU" label; the ground floor's label cell
        ' is cleared.
        If fl.Elevation = 0 Then
            grd.SetData(1, 0, "")
        Else
            grd.SetData(1, 0, "Above OU")
        End If
        ' The elevation is shown converted from base units into the document's display length
        ' unit, replacing the raw decimal written in CreateFloors.
        grd.SetData(1, FloorCol.Data, _activeDocument.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.PhysicalLength, fl.Elevation, False, False))
        Dim crFloorImage As C1.Win.C1FlexGrid.CellRange = grd.GetCellRange(1, FloorCol.Image, 1, FloorCol.Image)

        grd.SetData(1, FloorCol.Unit, Model.UnitSetting.PhysicalUnitLongText(_activeDocument.UnitSetting.GetUnitType(Model.GlobalModule.PhysicalUnitType.PhysicalLength)))

        ' The image appears on the floor that holds the first outdoor unit: its shape's layer key
        ' divided by 1000 gives the floor key, so layer key 3002 matches the floor with key 3.
        If _activeSystem.OutdoorUnits.Any AndAlso _activeSystem.OutdoorUnits.First.Shape.LayerKey \ 1000 = CType(grd.GetUserData(0, 0), Model.Floor).Key Then
            Dim ouImage = _activeDocument.ImageManager.GetImage(_activeSystem.SystemDivision.ImageName.ToLower)
            crFloorImage.Image = _activeDocument.ImageManager.GetImage(_activeSystem.SystemDivision.ImageName.ToLower)
            crFloorImage.StyleNew.ImageAlign = ImageAlignEnum.Scale
        Else
            ' Any other floor has its image cleared, so the image moves when the outdoor unit
            ' changes floor.
            crFloorImage.Image = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Get Current Floor Grid Control
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetActiveFloorGrid() As C1FlexGrid
        ' Without an active system or active floor no grid can match, and Nothing is returned.
        Dim fGrid As C1FlexGrid = Nothing
        If _activeSystem IsNot Nothing AndAlso _activeSystem.ActiveFloor IsNot Nothing Then            'Get active grid according to ActiveSystem
            For Each c In _floorPanel.Controls
                If TypeOf c Is C1.Win.C1FlexGrid.C1FlexGrid Then
                    ' The template grid holds no floor, so it is skipped.
                    If c Is _floorTempFlexGrid Then Continue For
                    fGrid = TryCast(c, C1.Win.C1FlexGrid.C1FlexGrid)
                    If fGrid IsNot Nothing Then
                        Dim _flr As Model.Floor = TryCast(fGrid.GetUserData(0, 0), Model.Floor)
                        ' The match is by reference, so only the grid built for the very same
                        ' floor instance is returned.
                        If _flr IsNot Nothing AndAlso _flr Is _activeSystem.ActiveFloor Then Return fGrid
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function
#End Region

End Class
