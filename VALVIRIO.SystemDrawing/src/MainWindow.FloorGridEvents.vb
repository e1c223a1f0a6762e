' Event handlers for the main window's floor and room grids, the load panel and the
' custom/quotation button. The floor, room and load-margin editors read the model object from the
' user data of cell (0,0) in the sending grid and write the edited value into it. Every model
' change then raises refresh flags on _sdoWrapper before calling AfterEditProcedure. Enter and
' Shift+Enter move through the cells of a grid and then on to the next or previous control in tab
' order. The quotation path opens a dialog and acts on its ChangeState, then runs a shared refresh
' sequence.
Option Explicit On

Imports System.Drawing.Color

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports C1.Win.C1Input
Imports C1.Win.C1Ribbon

Imports MultiLanguageUtility
Imports System.ComponentModel
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports Belnedex.CadDrawing

Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

#Region "Declaration"

#End Region

    ''' <summary>
    ''' Runs after a floor-elevation cell is edited, and only when the sender is a grid and a system
    ''' is active. The value is clamped, converted to base units and checked against every floor's
    ''' elevation before it is stored.
    ''' </summary>
    Private Sub FloorGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)

        If TypeOf sender Is C1FlexGrid AndAlso _activeSystem IsNot Nothing Then
            Dim grid As C1FlexGrid = CType(sender, C1FlexGrid)
            Dim data As Object = grid.GetData(e.Row, e.Col)

            ' An empty cell or any non-Decimal value cancels the edit, and no model data is
            ' touched.
            If data Is Nothing OrElse TypeOf data IsNot Decimal Then
                e.Cancel = True
            Else
                Dim decData As Decimal = CType(data, Decimal)

                ' Clamps to the range -999 to 999 in display units. For example, 1200 becomes 999
                ' and -1500 becomes -999 before the value is converted.
                decData = Math.Max(decData, -999D)
                decData = Math.Min(decData, 999D)

                '既存のフロアと同じ高さが設定されると元に戻す。
                For Each f As Floor In _activeSystem.Floors
                    ' Floors hold elevations in base units, so the entered value is converted
                    ' before comparing. The loop includes the floor being edited, so entering its
                    ' current elevation also cancels.
                    If f.Elevation = _activeDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Length, decData) Then
                        e.Cancel = True
                        ' On a duplicate, FloorGrid_GotFocus is called with the same sender and
                        ' arguments, and the sub exits before any floor or indoor unit changes.
                        FloorGrid_GotFocus(sender, e)
                        Exit Sub
                    End If
                Next

                ' The floor being edited travels as user data on cell (0,0). If the cell holds no
                ' Floor, the entered value is not stored anywhere.
                Dim uddata As Object = grid.GetUserData(0, 0)
                If TypeOf (uddata) Is Floor Then
                    Dim editFloor As Floor = CType(uddata, Floor)
                    editFloor.Elevation = _activeDocument.UnitSetting.UnitToBaseUnit(VALVIRIO.SystemDrawing.Model.GlobalModule.PhysicalUnitType.Length, decData)

                    'フロアの高さを変更したら高さ自動連動の機器を連動させる
                    For Each ind As IndoorUnit In _activeSystem.IndoorUnits
                        ' Only indoor units on this floor with IsAutomaticElevation set follow the
                        ' new elevation. Every other unit keeps its own value.
                        If ind.FloorKey = editFloor.Key AndAlso ind.IsAutomaticElevation Then
                            ind.Elevation = editFloor.Elevation
                        End If
                    Next

                    ' Raises the result and error-list refresh flags before the shared post-edit
                    ' procedure runs. Room edits raise only the error-list flag.
                    _sdoWrapper.SetRefreshFlg_Result(True)
                    _sdoWrapper.SetRefreshFlg_ErrorList(True)
                    _sdoWrapper.AfterEditProcedure(False)
                End If
            End If
        End If

    End Sub

#Region "15.2.6 RoomGrid Popup"
    ''' <summary>
    ''' Marks the key as handled only when FloorGrid_NextGrid returns True, which happens for Enter
    ''' alone. Other keys keep the grid's default handling.
    ''' </summary>
    Private Sub FloorGrid_KeyDownEdit(ByVal sender As Object, ByVal e As KeyEditEventArgs)
        Dim grid As C1FlexGrid = TryCast(sender, C1FlexGrid)
        e.Handled = FloorGrid_NextGrid(grid, e.KeyCode, e.Shift)
    End Sub

    ''' <summary>
    ''' Treats Enter as leaving the floor grid. Plain Enter moves forward in tab order and
    ''' Shift+Enter moves backward, after which the newly focused grid gets its cursor reset.
    ''' Returns False for a Nothing grid or any key other than Enter.
    ''' </summary>
    Private Function FloorGrid_NextGrid(ByVal grid As C1FlexGrid, keyCode As System.Windows.Forms.Keys, shift As Boolean) As Boolean
        Dim ret As Boolean = False
        If grid IsNot Nothing Then
            If keyCode = Keys.Enter Then
                If grid.Editor IsNot Nothing AndAlso TypeOf (grid.Editor) Is NumericUpDown Then
                    ' Copies the spinner's Value into the current cell so the grid holds the
                    ' number shown in the editor when FinishEditing runs.
                    grid.SetData(grid.Row, grid.Col, CType(grid.Editor, NumericUpDown).Value)
                End If

                If Not shift Then
                    grid.FinishEditing()
                    If grid.Parent IsNot Nothing Then
                        ' Selects the next control forward, counting tab stops only, including
                        ' nested controls, with wrap-around, so the last control leads back to the
                        ' first.
                        grid.Parent.SelectNextControl(grid, True, True, True, True)
                        grid.Col = 1
                        FloorGrid_SetNextGridRowCol(grid)
                    End If
                Else
                    grid.FinishEditing()
                    If grid.Parent IsNot Nothing Then
                        ' Same as the forward branch except forward is False, so focus moves to
                        ' the previous control.
                        grid.Parent.SelectNextControl(grid, False, True, True, True)
                        grid.Col = 1
                        FloorGrid_SetNextGridRowCol(grid)
                    End If
                End If
                ret = True
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' After SelectNextControl, finds the sibling grid that now has focus and puts its cursor at
    ''' column 1, row 1. Nothing changes if focus landed on a non-grid control or stayed on the same
    ''' grid.
    ''' </summary>
    Private Sub FloorGrid_SetNextGridRowCol(ByVal grid As C1FlexGrid)

        Dim NextFlexGrid As C1FlexGrid = Nothing
        For Each con As Control In grid.Parent.Controls
            If TypeOf (con) Is C1FlexGrid AndAlso con.Focused Then
                NextFlexGrid = DirectCast(con, C1FlexGrid)
                Exit For
            End If
        Next

        If NextFlexGrid IsNot Nothing AndAlso NextFlexGrid IsNot grid Then
            NextFlexGrid.Col = 1
            NextFlexGrid.Row = 1
        End If
    End Sub

    '[0004088] ROTの変更UIについて
    Private Sub RoomGrid_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        ' Resets the header row (row 0) of every unfocused grid on the panel, except
        ' _loadTempFlexGrid, to the control colour. The sender's header row is then set to light
        ' blue, so only the active room grid stands out.
        For Each c As Control In __loadPanel.Controls
            If TypeOf c Is C1.Win.C1FlexGrid.C1FlexGrid AndAlso Not c.Focused AndAlso c IsNot _loadTempFlexGrid Then
                CType(CType(c, C1.Win.C1FlexGrid.C1FlexGrid).Rows(0), C1.Win.C1FlexGrid.RowCol).StyleNew.BackColor = SystemColors.Control
            End If
        Next
        CType(CType(sender, C1.Win.C1FlexGrid.C1FlexGrid).Rows(0), C1.Win.C1FlexGrid.RowCol).StyleNew.BackColor = Color.LightBlue
    End Sub

    ''' <summary>
    ''' In row 4, only column 2 may be edited. nextGrid relies on this by jumping straight to cell
    ''' (4,2).
    ''' </summary>
    Private Sub Grid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        If e.Row = 4 AndAlso e.Col <> 2 Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Runs after a room-load cell is edited. Decimal values are rounded to two places and written
    ''' to the Room held in cell (0,0), and the totals are then recomputed.
    ''' </summary>
    Private Sub RoomGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)

        If TypeOf sender Is C1.Win.C1FlexGrid.C1FlexGrid Then
            Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = DirectCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
            Dim data As Object = grid.GetData(e.Row, e.Col)

            ' Fix Bug0003716
            If TypeOf data Is Decimal Then
                Dim userData As Object = grid.GetUserData(0, 0)
                If TypeOf userData Is VALVIRIO.SystemDrawing.Model.Room Then
                    Dim editRoom As Room = DirectCast(userData, VALVIRIO.SystemDrawing.Model.Room)
                    Dim num As Decimal = CType(data, Decimal)
                    ' Math.Round on a Decimal rounds halves to even and is then formatted as
                    ' "0.00". For example, 12.345 becomes 12.34, and the string "12.34" is turned
                    ' back into a decimal.
                    num = VALVIRIO.SystemDrawing.Model.ConvertValue.ToDecimal(Math.Round(num, 2).ToString("0." + New String("0"c, 2)))
                    If data.ToString() <> num.ToString() Then
                        ' And now, this hack is for forcing the grid to display
                        ' the rounded number even when the two numbers (the one
                        ' in the cell and the rounded one) happen to be equal
                        grid.SetData(e.Row, e.Col, num + 1)
                        grid.SetData(e.Row, e.Col, num)
                    End If
                    ' Only the column chooses the target field: 1 is cooling, 2 is sensible and 3
                    ' is heating. ROTCheck is cleared only when the stored value actually changes.
                    Select Case e.Col
                        Case 1
                            If editRoom.LoadCooling <> num Then
                                editRoom.LoadCooling = num
                                editRoom.ROTCheck = False
                            End If
                        Case 2
                            If editRoom.LoadSensible <> num Then
                                editRoom.LoadSensible = num
                                editRoom.ROTCheck = False
                            End If
                        Case 3
                            If editRoom.LoadHeating <> num Then
                                editRoom.LoadHeating = num
                                editRoom.ROTCheck = False
                            End If
                    End Select

                    ' setTotalData is given the grid and the updated room after the load field is
                    ' written, so the totals reflect the new number.
                    setTotalData(grid, editRoom)

                    _sdoWrapper.SetRefreshFlg_ErrorList(True)
                    _sdoWrapper.AfterEditProcedure(False)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' The margin spinner is hosted inside a room grid, and its Parent grid supplies the Room
    ''' through cell (0,0). The refresh flag and AfterEditProcedure run even when no grid or room is
    ''' found.
    ''' </summary>
    Private Sub LoadMargin_Changed(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim downUp As VALVIRIO.SystemDrawing.Model.TextTools.NumericUpDownNoBeep = TryCast(sender, VALVIRIO.SystemDrawing.Model.TextTools.NumericUpDownNoBeep)

        If downUp IsNot Nothing Then
            Dim masterGrid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(downUp.Parent, C1.Win.C1FlexGrid.C1FlexGrid)
            If masterGrid IsNot Nothing Then
                Dim editRoom As Room = TryCast(masterGrid.GetUserData(0, 0), Room)
                If editRoom IsNot Nothing Then
                    editRoom.LoadMargin = downUp.Value
                    setTotalData(masterGrid, editRoom)
                End If
            End If
        End If

        _sdoWrapper.SetRefreshFlg_ErrorList(True)
        _sdoWrapper.AfterEditProcedure(False)

    End Sub

    ''' <summary>
    ''' Moves exactly one step per wheel event in the direction of Delta, whatever its size. A Delta
    ''' of 240 still steps once, and a Delta of 0 does nothing.
    ''' </summary>
    Private Sub NumericUD_Mousewheel(ByVal sender As Object, ByVal e As MouseEventArgs)

        Dim numeric As NumericUpDown = DirectCast(sender, NumericUpDown)
        If e.Delta > 0 Then
            numeric.UpButton()
        ElseIf e.Delta < 0 Then
            numeric.DownButton()
        End If

        If TypeOf (e) Is HandledMouseEventArgs Then
            ' Marking HandledMouseEventArgs as handled stops the spinner's built-in wheel
            ' stepping, so the value does not change twice for one wheel event.
            CType(e, HandledMouseEventArgs).Handled = True
        End If

    End Sub

    'flexgrid以外をクリック時にeditingを終了させるイベント
    Private Sub NumericUD_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Ends editing only when the mouse is outside the grid's screen rectangle. A click on
        ' another cell of the same grid leaves editing to the grid itself.
        Dim grid As C1FlexGrid = CType(CType(sender, NumericUpDown).Parent, C1FlexGrid)

        If Not grid.RectangleToScreen(grid.ClientRectangle).Contains(Control.MousePosition) Then
            ' Moves the selection to the first non-fixed cell before finishing the edit. With one
            ' fixed row and one fixed column, that cell is (1,1).
            grid.Select(grid.Rows.Fixed, grid.Cols.Fixed)
            grid.FinishEditing()
        End If
    End Sub

    '入力時に先頭以外の場合、入力テキストを全選択できるようにするイベント
    Public Sub ControlEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim masterGrid As C1FlexGrid = TryCast(sender, C1FlexGrid)
        If masterGrid IsNot Nothing Then
            Dim downUp As NumericUpDown = TryCast(masterGrid.Editor, NumericUpDown)
            If downUp IsNot Nothing AndAlso downUp.Enabled AndAlso Not downUp.ReadOnly Then
                ' Selects from position 0 with a length of Integer.MaxValue, which selects all of
                ' the text whatever its length. Disabled or read-only spinners are skipped.
                downUp.Select(0, Integer.MaxValue)
            End If
        End If
    End Sub

    Private Sub RoomGrid_KeyDownEdit(ByVal sender As Object, ByVal e As KeyEditEventArgs)
        Dim grid As C1FlexGrid = TryCast(sender, C1FlexGrid)
        e.Handled = nextGrid(grid, e.KeyCode, e.Shift)
    End Sub

    '   TAB効果
    Private Function nextGrid(ByVal grid As C1FlexGrid, keyCode As System.Windows.Forms.Keys, shift As Boolean) As Boolean
        Dim ret As Boolean = False
        If grid IsNot Nothing Then
            If keyCode = Keys.Enter Then
                If grid.Editor IsNot Nothing AndAlso TypeOf (grid.Editor) Is NumericUpDown Then
                    grid.SetData(grid.Row, grid.Col, CType(grid.Editor, NumericUpDown).Value)
                End If

                If Not shift Then
                    If grid.Col < 3 AndAlso grid.Row < 4 Then
                        grid.StartEditing(grid.Row, grid.Col + 1)
                    Else
                        If grid.Rows.Count = 5 AndAlso grid.Col = 3 Then
                            grid.StartEditing(4, 2)
                        Else
                            grid.FinishEditing()
                            grid.Parent.SelectNextControl(grid, True, True, True, True)
                            grid.Col = 1
                            setNextGridRowCol(grid)
                        End If
                    End If
                Else
                    ' Backward, Shift+Enter from row 4 of a 5-row grid jumps to (2,3). Otherwise
                    ' it moves one column left, and from column 1 it leaves for the previous
                    ' control.
                    If grid.Col > 1 Then
                        If grid.Rows.Count = 5 AndAlso grid.Row = 4 Then
                            grid.StartEditing(2, 3)
                        Else
                            grid.StartEditing(grid.Row, grid.Col - 1)
                        End If
                    Else
                        grid.FinishEditing()
                        grid.Parent.SelectNextControl(grid, False, True, True, True)
                        grid.Col = 1
                        setNextGridRowCol(grid)
                    End If
                End If
                ret = True
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Works like FloorGrid_SetNextGridRowCol, but it places the cursor of the newly focused grid
    ''' at row 2 instead of row 1.
    ''' </summary>
    Private Sub setNextGridRowCol(ByVal grid As C1FlexGrid)

        Dim NextFlexGrid As C1FlexGrid = Nothing
        For Each con As Control In grid.Parent.Controls
            If TypeOf (con) Is C1FlexGrid AndAlso con.Focused Then
                NextFlexGrid = DirectCast(con, C1FlexGrid)
                Exit For
            End If
        Next

        If NextFlexGrid IsNot Nothing AndAlso NextFlexGrid IsNot grid Then
            NextFlexGrid.Col = 1
            NextFlexGrid.Row = 2
        End If
    End Sub

#End Region


#Region "15.2.9 LoadImage Click Event"
    ''' <summary>
    ''' A click on the load panel focuses its topmost child, meaning the one with the smallest Y,
    ''' skipping _loadTempFlexGrid. On equal Y, the control found first in Controls wins, and an
    ''' empty panel does nothing.
    ''' </summary>
    Private Sub _loadPanel_click(ByVal sender As Object, ByVal e As EventArgs) Handles _loadPanel.Click
        Dim top_FocusControl As Control = Nothing
        For Each c As Control In _loadPanel.Controls
            If c IsNot _loadTempFlexGrid Then
                If top_FocusControl Is Nothing Then
                    top_FocusControl = c
                ElseIf c.Location.Y < top_FocusControl.Location.Y Then
                    top_FocusControl = c
                End If
            End If
        Next

        If top_FocusControl IsNot Nothing Then
            top_FocusControl.Focus()
        End If

    End Sub

#End Region

#Region "CustomLabel ButtonClick"

    ''' <summary>
    ''' Opens the quotation tool for the active system. In regular mode, only LC or RAC systems
    ''' proceed, since Select Case True has no other case. Custom mode sends large PAC systems to
    ''' their own dialog and all others to LC_QuotationDialog. Each path disposes its dialog
    ''' whatever the result.
    ''' </summary>
    Private Sub _callCustomButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _callCustomButton.Click, _customLabel.Click

        If Not _activeSystem.IsCustom Then
            '##################################################################################################
            'LC and R2M PAC Automated Quotation Tool in Regular Mode                                              '
            '##################################################################################################
            Select Case True
                '--------------------------------------------------------------------------------------------------
                'LC                                                                                               '
                '--------------------------------------------------------------------------------------------------
                Case _activeSystem.IsLC, _activeSystem.IsRAC
                    'FUNCTION VARIABLES ###############################################
                    Dim msg As String = ""
                    'PROCEDURE ########################################################
                    'check conditions
                    If _activeSystem.OutdoorUnits.Any() Then
                        ' The quotation needs at least one outdoor unit and at least one indoor
                        ' unit, none of them dummies. Otherwise the matching message is shown and
                        ' the sub returns before any dialog opens.
                        If _activeSystem.IndoorUnits.Where(Function(di) di.isDummy).Any() OrElse _
                             _activeSystem.IndoorUnits.Any() = False Then
                            msg = getString("D0001M0015")
                        End If
                    Else
                        msg = getString("D0001M0175")
                    End If

                    If msg.Length > 0 Then
                        MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK)
                        Return
                    End If

                    'Select None in SystemImage  '****20110705
                    _sdoActivePage.Selection.Clear()

                    ' Read before the dialog opens and used only to pick the image view names when
                    ' unit combinations change.
                    Dim docShowTopView As Boolean = _activeSystem.Document.Properties.ShowTopView
                    Dim generalLcDetail As FixedLC_Detail = _activeSystem.GetLCDetailGeneral()
                    Dim frmGeneral As LC_QuotationGeneral = New LC_QuotationGeneral(_root, _activeDocument, _
                                                                                    generalLcDetail)
                    If frmGeneral.ShowDialog() = DialogResult.OK Then
                        Select Case frmGeneral.ChangeState
                            Case LC_QuotationGeneral.ChangeStates.SplitChange
                                _activeSystem.OperationMode = OperationModeKeys.Singles 'masterSetStandardModeの中で呼ばせるため必要
                                SetActiveSystemAutomaticWiringButton(False)
                                _activeSystem.AutoTubing(False)
                                ' The mode is restored to All right after AutoTubing, so Singles
                                ' is in effect only for the wiring-button update and the tubing
                                ' pass.
                                _activeSystem.OperationMode = OperationModeKeys.All
                            Case LC_QuotationGeneral.ChangeStates.UnitCombiChange
                                ' Refreshes the typical outdoor unit's image and then each indoor
                                ' unit's image. Units whose master or shape is missing are
                                ' skipped.
                                Dim sysOu As FixedOutdoorUnit = _activeSystem.GetSystemOuMaster
                                Dim sysOuShape As SdoImageShape = Nothing
                                If _activeSystem.OutdoorUnits.Any Then
                                    sysOuShape = _activeSystem.OutdoorUnits.Typical.Shape
                                End If
                                If sysOu IsNot Nothing AndAlso sysOuShape IsNot Nothing Then
                                    _sdoWrapper.RefreshImageShapeImageOutdoorUnit(sysOuShape, _
                                                                                  sysOu.ImageViewName(docShowTopView), _
                                                                                  _activeSystem.OutdoorUnitZoom)
                                End If
                                For Each indoor As IndoorUnit In _activeSystem.IndoorUnits
                                    Dim sysIu As FixedIndoorUnit = indoor.Master(False)
                                    Dim sysIuShape As SdoImageShape = indoor.Shape
                                    If sysIu IsNot Nothing AndAlso sysIuShape IsNot Nothing Then
                                        _sdoWrapper.RefreshImageShapeImage(sysIuShape, _
                                                                           sysIu.ImageViewName(docShowTopView), _
                                                                           _activeSystem.IndoorUnitZoom)
                                    End If
                                Next
                        End Select

                        '[0005257] ACETシステムの編集後処理フラグが機能していない 
                        _sdoWrapper.SetRefreshFlg_All(True)
                        '[0005313] [機能追加]アンドゥ機能の実装
                        _activeSystem.SdoPage.UndoBuffers.Clear()
                        _sdoWrapper.AfterEditProcedure(False)

                        _activeSystem.Drawing.RefreshControlWiringDecoration()

                        CentralControlImage.RefreshImage(_activeSystem.Document, Nothing)

                        _activeSystem.SdoPage.Draw()

                        'change information on system explorer
                        RefreshListViewItem()

                    End If
                    ' Reached after both OK and Cancel, so the dialog is always disposed.
                    frmGeneral.Dispose()
                    '--------------------------------------------------------------------------------------------------
            End Select
            '##################################################################################################

        Else
            '##################################################################################################
            'LC and R2M PAC Automated Quotation Tool in Custom Mode                                               '
            '##################################################################################################
            'Select None in SystemImage  '****20110705
            _sdoActivePage.Selection.Clear()

            '--------------------------------------------------------------------------------------------------
            'R2M -> Open custom PAC Select                                                                    '
            '--------------------------------------------------------------------------------------------------
            If _activeSystem.isLargePAC Then
                ' Large PAC systems are handled entirely by _callCustomButton_ForPAC, and Exit Sub
                ' skips the LC dialog.
                _callCustomButton_ForPAC()
                Exit Sub
            End If
            '--------------------------------------------------------------------------------------------------

            '--------------------------------------------------------------------------------------------------
            'LC                                                                                               '
            '--------------------------------------------------------------------------------------------------
            Dim frmCustom As LC_QuotationDialog = New LC_QuotationDialog("", _root, _sdoWrapper, _activeDocument, LC_QuotationDialog.CustomCalleds.Button)
            Dim res As DialogResult = frmCustom.ShowDialog(Me)
            If res = DialogResult.OK Then
                _activeSystem.OperationMode = OperationModeKeys.Singles 'masterSetStandardModeの中で呼ばせるため必要
                _activeSystem.Drawing.RefreshInformationLayer(False, False)
                Select Case frmCustom.ChangeState
                    Case LC_QuotationDialog.ChangeStates.IndoorUnit
                        ' Regrouping runs only when every indoor unit has a shape. A single unit
                        ' without a shape sends the flow to AutoTubing instead, and an empty list
                        ' counts as all shapes present.
                        Dim doitembool As Boolean = True
                        For Each di As IndoorUnit In _activeSystem.IndoorUnits
                            If di.Shape Is Nothing Then
                                doitembool = False
                                Exit For
                            End If
                        Next
                        If doitembool = True Then
                            LCCustomReGrouping()
                        Else
                            _activeSystem.AutoTubing(False)
                        End If
                    Case LC_QuotationDialog.ChangeStates.SplitType
                        _activeSystem.AutoTubing(False)
                End Select
                _activeSystem.OperationMode = OperationModeKeys.All
                '[0005257] ACETシステムの編集後処理フラグが機能していない 
                _sdoWrapper.SetRefreshFlg_All(True)
                '[0005313] [機能追加]アンドゥ機能の実装
                _activeSystem.SdoPage.UndoBuffers.Clear()
                _sdoWrapper.AfterEditProcedure(False)

                _activeSystem.Drawing.RefreshControlWiringDecoration()

                CentralControlImage.RefreshImage(_activeSystem.Document, Nothing)

                _sdoActivePage.Draw()

                ' Unlike regular mode, custom mode resets the page to 100% zoom at the origin and
                ' then refreshes the draw area.
                _activeSystem.SdoPage.SetZoom(100, New Point(0, 0))
                _sdoWrapper.RefreshDrawArea(_activeSystem.SdoPage)

                'change information on system explorer
                RefreshListViewItem()
            End If
            frmCustom.Dispose()
            '--------------------------------------------------------------------------------------------------
        End If

    End Sub

    ''' <summary>
    ''' Fills the selection with every indoor shape right before SetControlWiringGroupKey and clears
    ''' it afterwards, so no selection is left on the page. Systems with one or zero indoor units
    ''' skip this step.
    ''' </summary>
    Private Sub LCCustomReGrouping()

        If _activeSystem.IndoorUnits.Count > 1 Then
            _activeSystem.SdoPage.Selection.Clear()
            For Each di As IndoorUnit In _activeSystem.IndoorUnits
                _activeSystem.SdoPage.Selection.Add(di.Shape)
            Next
            _activeSystem.SetControlWiringGroupKey(False)
            _activeSystem.SdoPage.Selection.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Opens the large PAC dialog. IuChange reloads the PAC units with True, while SetChange
    ''' reloads them with False and also redoes the tubing and control wiring. Both refresh the
    ''' function points and then run the same post-processing and zoom reset as the LC custom path.
    ''' </summary>
    Private Sub _callCustomButton_ForPAC()
        Dim frmCustomPAC As LargePAC_QuotationDialog = New LargePAC_QuotationDialog(_root, _activeDocument, True)
        Dim res As DialogResult = frmCustomPAC.ShowDialog(Me)
        If res = DialogResult.OK Then
            ' Singles stays in effect while the chosen change is applied and is switched back to
            ' All before the refresh sequence.
            _activeSystem.OperationMode = OperationModeKeys.Singles
            '-------------------------
            ' add [0005391]
            '-------------------------
            _activeSystem.Drawing.RefreshInformationLayer(False, False)
            Select Case frmCustomPAC.ChangeState
                Case LargePAC_QuotationDialog.ChangeStates.IuChange
                    _activeSystem.GetPACUnits(True)
                    _activeSystem.Drawing.RefreshUnitFunctionPoints(InputModeTypes.None)
                Case LargePAC_QuotationDialog.ChangeStates.SetChange
                    _activeSystem.GetPACUnits(False)
                    _activeSystem.Drawing.RefreshUnitFunctionPoints(InputModeTypes.None)
                    _activeSystem.AutoTubing(False)
                    _activeSystem.AutoControlWiring()
            End Select

            _activeSystem.OperationMode = OperationModeKeys.All

            '[0005257] ACETシステムの編集後処理フラグが機能していない 
            _sdoWrapper.SetRefreshFlg_All(True)
            '[0005313] [機能追加]アンドゥ機能の実装
            _activeSystem.SdoPage.UndoBuffers.Clear()
            _sdoWrapper.AfterEditProcedure(False)

            _activeSystem.Drawing.RefreshControlWiringDecoration()

            CentralControlImage.RefreshImage(_activeSystem.Document, Nothing)

            _sdoActivePage.Draw()

            _activeSystem.SdoPage.SetZoom(100, New Point(0, 0))
            _sdoWrapper.RefreshDrawArea(_activeSystem.SdoPage)

            'change information on system explorer
            RefreshListViewItem()

        End If
        frmCustomPAC.Dispose()
    End Sub

#End Region

End Class
