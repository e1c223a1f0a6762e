' Builds and refreshes a panel of small per-room load grids, and handles focus changes on the
' floor grids. CreateRoomLords configures a hidden template grid, serializes it to XML and reads
' one copy per room into the panel, with each Room object stored as user data on cell (0,0).
' Afterwards, while the set of rooms is unchanged, only the totals are refreshed. setTotalData
' fills the totals row from the corrected capacities of indoor units assigned to the room, and
' colours each cell by whether that total covers the room's required load. FloorGrid_GotFocus
' highlights the focused floor grid, makes its floor active and redraws the drawing page for the
' current input mode.
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects
Imports Belnedex.Win.Drawing.Tools
Imports System.Drawing.Drawing2D

Partial Public Class MainWindow

#Region "Declare"

#End Region

#Region "Room入力"

    ''' <summary>
    '''  各Roomグリッドの生成
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CreateRoomLords()

        ' With no document or no active system nothing is touched, so the panel keeps whatever
        ' grids it had.
        If _activeDocument IsNot Nothing AndAlso _activeDocument.ActiveSystem IsNot Nothing Then

            ' With zero rooms only the tab is removed; room grids already in the panel stay until
            ' the next rebuild.
            If _activeDocument.ActiveSystem.Rooms.Count = 0 Then

                ''全てのRoomが削除された場合
                If _systemInformationC1DockingTab.TabPages.Contains(_roomLoadTabPage) Then

                    _systemInformationC1DockingTab.TabPages.Remove(_roomLoadTabPage)

                End If

            Else

                ''Roomが追加の場合
                If _systemInformationC1DockingTab.TabPages.Contains(_roomLoadTabPage) = False Then

                    _systemInformationC1DockingTab.TabPages.Add(_roomLoadTabPage)

                End If

                ' This test reads the _activeSystem field rather than
                ' _activeDocument.ActiveSystem, which the rest of this method uses.
                If Me._activeSystem.SystemName = "Ventilators" Then
                    _roomLoadTabPage.Show()
                End If


                If _roomList Is Nothing Then
                    _roomList = New List(Of Room)
                End If

                ' useLoadMargin is set False here and never changed in this method, so every
                ' branch that builds the fifth load-margin row is skipped.
                Dim useLoadMargin As Boolean = False
                Dim needToReCreate As Boolean = False

                ' A rebuild is forced when the system name differs from _roomSystemName, when the
                ' room count differs, when the panel's grid count differs, or when any current
                ' room is missing from _roomList; otherwise only the totals are refreshed.
                If _activeDocument.ActiveSystem.SystemName <> _roomSystemName Then
                    needToReCreate = True
                Else

                    If _roomList.Count <> _activeDocument.ActiveSystem.Rooms.Count Then
                        needToReCreate = True
                    Else
                        ' The panel also holds _loadTempFlexGrid, which the rebuild below never
                        ' removes, so the panel has one control more than there are room grids.
                        If _roomList.Count <> _loadPanel.Controls.Count - 1 Then
                            needToReCreate = True
                        Else

                            For Each r As Room In _activeDocument.ActiveSystem.Rooms
                                If Not _roomList.Contains(r) Then
                                    needToReCreate = True
                                    Exit For
                                End If
                            Next


                        End If
                    End If

                End If
                '' Roomの数が変わっている場合、Roomパネル内を初期化する。
                If needToReCreate = False Then

                    '' Room数が変わっていない場合はデータのリセットのみ行う
                    ''

                    For Each c As Object In _loadPanel.Controls
                        ' Only grids count; the Room comes from the user data placed on cell (0,0)
                        ' when the grid was created, and grids without a Room there are skipped.
                        If TypeOf c Is C1.Win.C1FlexGrid.C1FlexGrid Then

                            Dim grd As C1.Win.C1FlexGrid.C1FlexGrid = CType(c, C1.Win.C1FlexGrid.C1FlexGrid)
                            Dim o As Object = grd.GetUserData(0, 0)
                            If TypeOf o Is Room Then
                                Dim rm As Room = CType(o, Room)
                                setTotalData(grd, rm)
                            End If

                        End If
                    Next

                Else


                    '' PanelのRoomグリッドを削除
                    Dim removeLoadList As New List(Of Control)

                    ' Controls are collected first and removed in a second loop, because removing
                    ' items from the Controls collection while enumerating it would disturb the
                    ' enumeration.
                    For Each c As Control In _loadPanel.Controls
                        If c IsNot _loadTempFlexGrid Then
                            removeLoadList.Add(c)

                            ' Each room grid owns three NumericUpDown editors and their fonts,
                            ' created below. They are found through the style names built the same
                            ' way ("<RoomCol name>_Numeric" for values 1 to 3), then unhooked from
                            ' the wheel handler and disposed along with their fonts.
                            If TypeOf c Is C1.Win.C1FlexGrid.C1FlexGrid Then
                                Dim roomGrid As C1.Win.C1FlexGrid.C1FlexGrid = CType(c, C1.Win.C1FlexGrid.C1FlexGrid)
                                For i As Integer = 1 To 3
                                    Dim ed As Control = roomGrid.Styles(CType(System.Enum.GetName(GetType(RoomCol), i), String) & "_Numeric").Editor
                                    RemoveHandler ed.MouseWheel, AddressOf NumericUD_Mousewheel
                                    Dim edFont As Font = ed.Font
                                    ed.Dispose()
                                    edFont.Dispose()
                                Next
                                ' The handlers attached at creation are detached so the disposed
                                ' grid no longer refers back to this form.
                                RemoveHandler roomGrid.GotFocus, AddressOf RoomGrid_GotFocus
                                RemoveHandler roomGrid.AfterEdit, AddressOf RoomGrid_AfterEdit
                                RemoveHandler roomGrid.KeyDownEdit, AddressOf RoomGrid_KeyDownEdit
                                RemoveHandler roomGrid.SetupEditor, AddressOf ControlEnter
                            End If

                        End If
                    Next

                    For i As Integer = 0 To removeLoadList.Count - 1
                        _loadPanel.Controls.Remove(removeLoadList(i))
                        removeLoadList(i).Dispose()
                    Next

                    ' _roomList is refilled below in the same order as the system's Rooms, so its
                    ' count and membership drive the next rebuild check.
                    _roomList.Clear()

                    ''
                    '' セル用定数設定
                    ''

                    Dim rowCollect As String() = New String(3) {RoomCol.Capacity.ToString, RoomCol.Cooling.ToString, RoomCol.Sensible.ToString, RoomCol.Heating.ToString}
                    ' Both names refer to the same array; its four entries become the header texts
                    ' of columns 0 to 3.
                    Dim columnCollector As String() = rowCollect

                    '' フォントの設定
                    Dim fnt As New Font("Arial", 9, FontStyle.Regular)
                    Dim fntB As New Font("Arial", 9, FontStyle.Bold)

                    ' Only the template is styled here; each room grid is a copy read from the
                    ' template's XML, so any change to the layout must be made on the template.
                    _loadTempFlexGrid.Font = fnt
                    With _loadTempFlexGrid
                        .AllowMerging = AllowMergingEnum.Custom

                        .Cols(0).AllowEditing = False

                        .FocusRect = FocusRectEnum.None

                        Dim cRan As CellRange

                        ''
                        '' 一段目設定
                        ''
                        cRan = .GetCellRange(0, 0, 0, 3)
                        cRan.Data = "Room"
                        cRan.StyleNew.TextAlign = TextAlignEnum.LeftCenter
                        .MergedRanges.Add(cRan)

                        .Rows(0).AllowEditing = False
                        .Rows(0).Height = _histryFileShowCount
                        .Rows(0).StyleNew.BackColor = SystemColors.Control

                        ''
                        '' 二段目設定
                        ''
                        .Rows(1).AllowEditing = False
                        ' Row 1 holds the column headers: the first is bold and left-aligned, the
                        ' load headers are centred.
                        .Rows(1).Height = 24
                        For i As Integer = 0 To 3
                            .Item(1, i) = columnCollector(i)

                            cRan = .GetCellRange(1, i)


                            If i = 0 Then
                                cRan.StyleNew.TextAlign = TextAlignEnum.LeftCenter
                                cRan.StyleNew.Font = fntB
                            Else

                                cRan.StyleNew.TextAlign = TextAlignEnum.CenterCenter
                                cRan.StyleNew.Font = fnt

                            End If

                        Next

                        ''
                        '' 三段目設定
                        ''
                        .Rows(2).Height = 24
                        ' Row 2 is the editable Required row, whose cells get numeric editors per
                        ' grid; row 3, Total, is read-only and filled by setTotalData.
                        .Item(2, 0) = RoomRow.Required.ToString

                        ''
                        '' 四段目設定
                        ''
                        .Rows(3).Height = 24
                        .Rows(3).AllowEditing = False
                        .Item(3, 0) = RoomRow.Total.ToString

                        ' Total cells start salmon; setTotalData recolours them once it has
                        ' compared totals against requirements.
                        For i As Integer = 1 To 3
                            cRan = .GetCellRange(3, i)
                            cRan.StyleNew.BackColor = Color.LightSalmon
                        Next


                        ''必要な場合5段目、6段目を作る

                        If useLoadMargin Then
                            ' The optional fifth row merges columns 0 and 1 for its label, holds
                            ' the integer margin in column 2 and a "%" sign in column 3.
                            .Rows.Count = 5

                            cRan = .GetCellRange(4, 0, 4, 1)

                            cRan.Data = getString("D0045F0007")
                            cRan.StyleNew.TextAlign = TextAlignEnum.LeftCenter
                            cRan.StyleNew.BackColor = Color.LemonChiffon
                            .MergedRanges.Add(cRan)

                            cRan = .GetCellRange(4, 3)

                            cRan.StyleNew.TextAlign = TextAlignEnum.LeftCenter
                            cRan.Data = "%"

                            .Rows(4).Height = 24

                            ' The fifth row is 24 pixels high, which is exactly the 24-pixel gap
                            ' between the two grid heights (119 against 95).
                            .Height = 119

                        Else
                            .Rows.Count = 4
                            .Height = 95
                        End If

                        .ShowButtons = ShowButtonsEnum.WithFocus
                        .EditOptions = EditFlags.None

                    End With

                    ' The template is written once to memory; Position is reset to 0 before every
                    ' ReadXml, so each room grid reads the full XML from the start.
                    Dim ms As New System.IO.MemoryStream
                    '' Gridをストリームに出力
                    _loadTempFlexGrid.WriteXml(ms)
                    ms.Position = 0

                    Dim gridList As New List(Of C1FlexGrid)

                    '' Roomグリッドのパネルへの貼り付け
                    ''
                    Dim cnt As Integer = 0

                    For Each rm As Room In _activeDocument.ActiveSystem.Rooms
                        Me._roomList.Add(rm)

                        ' Grids are stacked vertically. The first sits at (10,10) and each later
                        ' one at Y = 10 + Bottom of the previous grid; with 95-pixel grids the Y
                        ' values run 10, 115, 220.
                        Dim pt As New System.Drawing.Point(10, 10)
                        Dim newGrid As New C1.Win.C1FlexGrid.C1FlexGrid
                        '' Gridをコピー
                        newGrid.ReadXml(ms)
                        ms.Position = 0

                        '' Nameの調整
                        newGrid.Name = "grd" & cnt.ToString
                        '' Tabの設定
                        newGrid.TabIndex = (cnt + 1) * 10

                        newGrid.Visible = True

                        ' Size is copied from the template, whose Height was just set to 95 or
                        ' 119.
                        newGrid.Size = _loadTempFlexGrid.Size

                        _loadPanel.Controls.Add(newGrid)

                        If cnt > 0 Then
                            pt.Y += gridList(cnt - 1).Bottom
                        End If
                        '' グリッドの座標設定
                        newGrid.Location = pt

                        gridList.Add(newGrid)

                        For i As Integer = 1 To 3

                            ' Each load column gets its own editor, accepting 0 to 99999 with two
                            ' decimals. Its style declares Decimal, so cells in row 2 hold Decimal
                            ' values.
                            Dim nud As New VALVIRIO.SystemDrawing.Model.TextTools.NumericUpDownNoBeep
                            nud.Increment = 1
                            nud.Font = New Font("Arial", 9)
                            nud.DecimalPlaces = 2
                            nud.Minimum = 0
                            nud.Maximum = 99999

                            TextTools.SetNumericUpDownMaxLength(nud, 0)

                            Dim cs As CellStyle
                            cs = newGrid.Styles.Add(CType(System.Enum.GetName(GetType(RoomCol), i), String) & "_Numeric")
                            cs.Editor = nud
                            cs.DataType = GetType(Decimal)
                            newGrid.SetCellStyle(2, i, cs)

                            ' Index 0 is the Capacity column, which the loop never visits; loads
                            ' are read from the Room by matching i against the RoomCol values.
                            Dim ldData As Decimal = 0
                            Select Case i
                                Case RoomCol.Cooling
                                    ldData = rm.LoadCooling
                                Case RoomCol.Sensible
                                    ldData = rm.LoadSensible
                                Case RoomCol.Heating
                                    ldData = rm.LoadHeating
                            End Select

                            newGrid.SetData(2, i, ldData)

                            ' The wheel handler is attached here and detached by name during the
                            ' next rebuild.
                            AddHandler CType(nud, NumericUpDown).MouseWheel, AddressOf NumericUD_Mousewheel

                        Next

                        If useLoadMargin Then

                            ' The margin editor accepts whole numbers from 0 to 15 and also raises
                            ' LoadMargin_Changed when its value changes.
                            Dim nud As New VALVIRIO.SystemDrawing.Model.TextTools.NumericUpDownNoBeep
                            nud.Increment = 1
                            nud.Font = New Font("Arial", 9)
                            nud.DecimalPlaces = 0
                            nud.Minimum = 0
                            nud.Maximum = 15

                            TextTools.SetNumericUpDownMaxLength(nud, 0)

                            Dim cs As CellStyle
                            cs = newGrid.Styles.Add("LoadMarginNum")
                            cs.Editor = nud
                            cs.DataType = GetType(Integer)
                            newGrid.SetCellStyle(4, 2, cs)
                            newGrid.SetData(4, 2, 0)

                            AddHandler CType(nud, NumericUpDown).MouseWheel, AddressOf NumericUD_Mousewheel
                            AddHandler nud.ValueChanged, AddressOf LoadMargin_Changed

                            newGrid.SetData(4, 2, rm.LoadMargin)
                        End If

                        ' The room name overwrites the merged "Room" header, and the Room object
                        ' stored as user data links this grid back to its model for later
                        ' refreshes.
                        newGrid.SetData(0, 0, rm.RoomName)
                        newGrid.SetUserData(0, 0, rm)

                        ' Totals are filled only after the Room is bound, since setTotalData needs
                        ' both the grid and its Room.
                        setTotalData(newGrid, rm)

                        cnt += 1

                        AddHandler newGrid.GotFocus, AddressOf RoomGrid_GotFocus
                        AddHandler newGrid.AfterEdit, AddressOf RoomGrid_AfterEdit
                        AddHandler newGrid.KeyDownEdit, AddressOf RoomGrid_KeyDownEdit
                        AddHandler newGrid.SetupEditor, AddressOf ControlEnter
                        AddHandler newGrid.BeforeEdit, AddressOf Grid_BeforeEdit
                        newGrid.Cursor = Cursors.Default
                    Next
                End If
            End If
        End If
    End Sub


#End Region

#Region "Roomグリッド操作"


    ''' <summary>
    ''' グリッドのトータルを計算しセット
    ''' </summary>
    ''' <param name="grd">セットを行うグリッド</param>
    ''' <param name="rm">計算を行うRoomオブジェクト（Grid⇔Roomオブジェクトの関連付け確認用）</param>
    ''' <remarks></remarks>
    Private Sub setTotalData(ByVal grd As C1FlexGrid, ByVal rm As Room)
        ' With no active system the totals row is left exactly as it was.
        If _activeSystem IsNot Nothing Then

            Dim ttCooling As Decimal = Decimal.Zero
            Dim ttSensible As Decimal = Decimal.Zero
            Dim ttHeating As Decimal = Decimal.Zero

            ' For Ventilators and ERV systems no capacity totals are shown: each total cell shows
            ' "-" in green.
            If Me._activeSystem.SystemName = "Ventilators" OrElse Me._activeSystem.SystemName = "ERV" Then

                grd.SetData(3, RoomCol.Cooling, "-")
                grd.GetCellStyle(3, RoomCol.Cooling).TextAlign = TextAlignEnum.CenterCenter
                grd.GetCellStyle(3, RoomCol.Cooling).BackColor = Color.LightGreen

                grd.SetData(3, RoomCol.Sensible, "-")
                grd.GetCellStyle(3, RoomCol.Sensible).TextAlign = TextAlignEnum.CenterCenter
                grd.GetCellStyle(3, RoomCol.Sensible).BackColor = Color.LightGreen

                grd.SetData(3, RoomCol.Heating, "-")
                grd.GetCellStyle(3, RoomCol.Heating).TextAlign = TextAlignEnum.CenterCenter
                grd.GetCellStyle(3, RoomCol.Heating).BackColor = Color.LightGreen
            Else

                ' Capacities are summed over indoor units whose RoomName equals this room's name.
                ' For LC or RAC systems the loop stops at the first match, so at most one unit
                ' counts.
                For Each idu As IndoorUnit In _activeSystem.IndoorUnits.GetIndoorUnits
                    If rm.RoomName = idu.RoomName Then
                        ttCooling += idu.CorrectedCooling
                        ttSensible += idu.CorrectedSensible
                        ttHeating += idu.CorrectedHeating
                        If _activeSystem.IsLC Then Exit For
                        If _activeSystem.IsRAC Then
                            Exit For
                        End If
                    End If
                Next

                ' Totals are rounded to two places before conversion to display units; the colour
                ' checks below start from these rounded values.
                ttCooling = ConvertValue.Round(ttCooling, 2)
                ttSensible = ConvertValue.Round(ttSensible, 2)
                ttHeating = ConvertValue.Round(ttHeating, 2)

                grd.SetData(3, RoomCol.Cooling, Me._activeDocument.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, ttCooling, False, False))
                grd.SetData(3, RoomCol.Sensible, Me._activeDocument.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, ttSensible, False, False))
                grd.SetData(3, RoomCol.Heating, Me._activeDocument.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, ttHeating, False, False))

                Dim cRan As New CellRange
                '' 値の装飾
                Dim mgrt As Decimal = Decimal.One
                ' RoomLoadMargin is a percentage added on top of the totals for the comparison
                ' only. For example, a margin of 10 gives a factor of 1.10, so a total of 5.00
                ' becomes 5.50; a required 5.40 turns green and a required 5.60 turns salmon,
                ' while the cell still shows 5.00.
                mgrt += CDec(Me._activeSystem.Document.AppConfig.RoomLoadMargin / 100)
                ttCooling = Math.Round(ttCooling * mgrt, 2, MidpointRounding.AwayFromZero)
                ttSensible = Math.Round(ttSensible * mgrt, 2, MidpointRounding.AwayFromZero)
                ttHeating = Math.Round(ttHeating * mgrt, 2, MidpointRounding.AwayFromZero)

                cRan = grd.GetCellRange(3, RoomCol.Cooling)

                ' A requirement exactly equal to the adjusted total counts as covered and turns
                ' green.
                If rm.LoadCooling <= ttCooling Then
                    cRan.StyleNew.BackColor = Color.LightGreen
                Else
                    cRan.StyleNew.BackColor = Color.LightSalmon
                End If

                cRan = grd.GetCellRange(3, RoomCol.Sensible)

                If rm.LoadSensible <= ttSensible Then
                    cRan.StyleNew.BackColor = Color.LightGreen
                Else
                    cRan.StyleNew.BackColor = Color.LightSalmon
                End If

                cRan = grd.GetCellRange(3, RoomCol.Heating)

                If rm.LoadHeating <= ttHeating Then
                    cRan.StyleNew.BackColor = Color.LightGreen
                Else
                    cRan.StyleNew.BackColor = Color.LightSalmon
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' FloorGridのGotFocus.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub FloorGrid_GotFocus(ByVal sender As Object, ByVal e As EventArgs)

        ' Without an active system nothing is highlighted and no floor changes.
        If _activeSystem IsNot Nothing Then

            ' Every floor grid that is not focused, apart from the template, gets its header reset
            ' to the control colour, so only the one coloured below stands out.
            For Each c As Control In _floorPanel.Controls
                If TypeOf c Is C1.Win.C1FlexGrid.C1FlexGrid Then
                    If Not c.Focused Then
                        If c IsNot _floorTempFlexGrid Then
                            DirectCast(c, C1FlexGrid).Rows(0).StyleNew.BackColor = SystemColors.Control
                        End If
                    End If
                End If
            Next

            Dim grd As C1.Win.C1FlexGrid.C1FlexGrid = Nothing
            ' A Nothing sender lets code call this directly; the grid is then taken from
            ' GetActiveFloorGrid, and nothing happens if that returns Nothing.
            If sender Is Nothing Then
                grd = GetActiveFloorGrid()
            Else
                grd = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
            End If

            'Gridの色を設定
            If grd IsNot Nothing Then
                grd.Rows(0).StyleNew.BackColor = Color.Orange

                'Floor選択時に、Shapeの選択状態を解除する。
                Me._activeSystem.SdoPage.Shapes.Selection.Clear()
                Me._activeSystem.SdoPage.UndoBuffers.Clear()
                _undoRibbonButton.Enabled = _sdoActivePage.CanUndo()
                _redoRibbonButton.Enabled = _sdoActivePage.CanRedo()

                ' The floor stored on the grid is made active only if the system still has a floor
                ' with the same name, and the grid's own Floor object is the one assigned.
                Dim tmpFloor As Floor = CType(grd.GetUserData(0, 0), Floor)
                Dim bFloorChange As Boolean = False
                For Each flr As Floor In Me._activeSystem.Floors
                    If flr.FloorName = tmpFloor.FloorName Then
                        bFloorChange = True
                        Exit For
                    End If
                Next
                If bFloorChange Then
                    Me._activeSystem.ActiveFloor = tmpFloor
                End If

                ' Only the three listed input modes are copied; any other mode leaves myRev at its
                ' default value, and the wrapper's input mode is then not reassigned.
                Dim myRev As GlobalModule.InputModeTypes = Nothing
                Select Case _activeSystem.InputMode
                    Case GlobalModule.InputModeTypes.SingleDrawing_Easy
                        myRev = GlobalModule.InputModeTypes.SingleDrawing_Easy
                    Case GlobalModule.InputModeTypes.SingleDrawing_Normal
                        myRev = GlobalModule.InputModeTypes.SingleDrawing_Normal
                    Case GlobalModule.InputModeTypes.PowerDrawing
                        myRev = GlobalModule.InputModeTypes.PowerDrawing
                End Select

                Dim myWiringShapes = From row As SdoShape In _sdoActivePage.Shapes
                                     Where row.Tag IsNot Nothing AndAlso row.LayerKey = Me._activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.DefaultLayers.CNTNLine)

                If myRev <> Nothing Then _sdoWrapper.InputMode = myRev
                ChangeVisibleOfAdjustBGCheckbox()

                '' 再表示はAfterEditProcedureでも行われる
                _sdoWrapper.SetRefreshFlg_All(True)
                _sdoWrapper.AfterEditProcedure(False)

                _activeSystem.SdoPage.Draw()

                ' The automatic wiring and power wiring buttons are re-evaluated for the newly
                ' active floor.
                Me.SetActiveSystemAutomaticWiringButton()

                ' 自動電源配線の活性化を設定
                Me.SetActiveSystemAutomaticPowerWiringButton()

                '******** 冷媒配管モードレイヤの有効・無効設定 ********************
                '電源作成モードの場合、冷媒配管図モードレイヤを有効にする
                'それ以外のモードの場合、冷媒配管図モードレイヤを無効にする
                If _activeSystem.InputMode = GlobalModule.InputModeTypes.PowerDrawing Then
                    _sdoActivePage.Layers.Item( _
                                       _activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.DefaultLayers.TubingLine)).Enabled = True
                    _sdoActivePage.Layers.Item( _
                                       _activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.DefaultLayers.TubingLine_Lock)).Enabled = True
                Else
                    _sdoActivePage.Layers.Item( _
                                       _activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.DefaultLayers.TubingLine)).Enabled = False
                    _sdoActivePage.Layers.Item( _
                                       _activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.DefaultLayers.TubingLine_Lock)).Enabled = False
                End If
            End If
        End If
    End Sub

#End Region

#Region "プロパティ"

#End Region

End Class
