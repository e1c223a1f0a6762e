' Event handlers of the main window that keep two grids' columns filling their width after a user
' resize, limit where docking panels may float or be dropped, react to clicks on the system tab
' strip, and add a new tubing system. The resize handlers compare current widths with the
' _beforeColSize fields recorded before the drag, so a snapshot of the widths must come before
' each AfterResizeColumn. Both add-system handlers insert a TubingSystem and take its division
' from the first matching fixed outdoor unit. One handler then asks the user to confirm the new
' system in a property dialog, and the other runs a quotation-mode step. Either way, the new
' system is discarded when that step is cancelled or fails.
Option Strict On
Imports C1.Win.C1Command
Imports System.Text
Imports System.Security.Permissions
Imports System.Runtime.CompilerServices
Imports C1.C1Pdf
Imports System.Timers
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.Extensions
Imports Belnedex.Win.Drawing


Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

    ''' <summary>
    ''' Refits the three system information columns to the grid's client width, with a floor of 31
    ''' pixels each. The column whose width differs from its snapshot is set last, so it takes
    ''' whatever width remains. Example with client width 300 and columns 100/100/100: dragging
    ''' column 0 to 150 gives column 2 = 300-150-100-1 = 49, column 1 = 300-150-49-1 = 100, and
    ''' column 0 = 300-100-49 = 151, which sums to 300.
    ''' </summary>
    Private Sub _systemInformationC1FlexGrid_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _systemInformationC1FlexGrid.AfterResizeColumn
        With Me._systemInformationC1FlexGrid
            Dim dif0 As Integer = .Cols(0).Width - _beforeColSize0
            Dim dif1 As Integer = .Cols(1).Width - _beforeColSize1
            Dim dif2 As Integer = .Cols(2).Width - _beforeColSize2

            Dim cliantWidth As Integer = Me._systemInformationC1FlexGrid.ClientSize.Width

            ' Columns are checked in the order 0, 1, 2, so only the first changed one counts. When
            ' none differ, the last branch treats column 2 as the resized one.
            If dif0 <> 0 Then
                ' A drag that goes too far is pulled back. With width 300 and column 0 dragged to
                ' 280, columns 2 and 1 both fall to the 31 floor, and column 0 becomes 300-31-31 =
                ' 238.
                .Cols(2).Width = Math.Max(cliantWidth - Math.Max(.Cols(0).Width, 31) - Math.Max(.Cols(1).Width, 31) - 1, 31)
                ' The one pixel subtracted in the earlier steps is slack that the final assignment
                ' absorbs. The widths therefore add up exactly to the client width, unless the
                ' 31-pixel floors push the total past it.
                .Cols(1).Width = Math.Max(cliantWidth - Math.Max(.Cols(0).Width, 31) - .Cols(2).Width - 1, 31)
                .Cols(0).Width = Math.Max(cliantWidth - .Cols(1).Width - .Cols(2).Width, 31)
            ElseIf dif1 <> 0 Then
                .Cols(2).Width = Math.Max(cliantWidth - Math.Max(.Cols(0).Width, 31) - Math.Max(.Cols(1).Width, 31) - 1, 31)

                .Cols(0).Width = Math.Max(cliantWidth - Math.Max(.Cols(1).Width, 31) - .Cols(2).Width - 1, 31)
                .Cols(1).Width = Math.Max(cliantWidth - .Cols(0).Width - .Cols(2).Width, 31)
            Else
                .Cols(0).Width = Math.Max(cliantWidth - Math.Max(.Cols(1).Width, 31) - Math.Max(.Cols(2).Width, 31) - 1, 31)
                .Cols(1).Width = Math.Max(cliantWidth - Math.Max(.Cols(0).Width, 31) - Math.Max(.Cols(2).Width, 31) - 1, 31)

                .Cols(2).Width = Math.Max(cliantWidth - .Cols(0).Width - .Cols(1).Width, 31)
            End If
        End With
    End Sub


    '[Error List]
    Private Sub _errorListC1FlexGrid1_BeforeResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _errorListC1FlexGrid.BeforeResizeColumn
        ' Snapshots all four error list column widths before the drag, so the AfterResizeColumn
        ' handler can tell which column changed.
        Me._beforeColSize0 = Me._errorListC1FlexGrid.Cols(0).Width
        Me._beforeColSize1 = Me._errorListC1FlexGrid.Cols(1).Width
        Me._beforeColSize2 = Me._errorListC1FlexGrid.Cols(2).Width
        Me._beforeColSize3 = Me._errorListC1FlexGrid.Cols(3).Width
    End Sub


    ''' <summary>
    ''' Works like the system information refit but over four columns. The other three columns are
    ''' recomputed from the right-most one leftward, skipping the resized one. The resized column is
    ''' assigned last from the remainder, and every column keeps a 31-pixel minimum.
    ''' </summary>
    Private Sub _errorListC1FlexGrid_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _errorListC1FlexGrid.AfterResizeColumn
        With Me._errorListC1FlexGrid
            Dim dif0 As Integer = .Cols(0).Width - _beforeColSize0
            Dim dif1 As Integer = .Cols(1).Width - _beforeColSize1
            Dim dif2 As Integer = .Cols(2).Width - _beforeColSize2
            Dim dif3 As Integer = .Cols(2).Width - _beforeColSize3

            Dim cliantWidth As Integer = Me._errorListC1FlexGrid.ClientSize.Width

            ' Example with client width 400 and columns 100 each: widening column 0 to 160 gives
            ' column 3 = 400-160-100-100-1 = 39, column 2 = 400-160-100-39-1 = 100, column 1 =
            ' 100, and column 0 = 400-100-100-39 = 161, for a total of 400.
            If dif0 <> 0 Then
                .Cols(3).Width = Math.Max(cliantWidth - Math.Max(.Cols(0).Width, 31) - Math.Max(.Cols(1).Width, 31) - Math.Max(.Cols(2).Width, 31) - 1, 31)
                .Cols(2).Width = Math.Max(cliantWidth - Math.Max(.Cols(0).Width, 31) - Math.Max(.Cols(1).Width, 31) - .Cols(3).Width - 1, 31)
                .Cols(1).Width = Math.Max(cliantWidth - Math.Max(.Cols(0).Width, 31) - .Cols(2).Width - .Cols(3).Width - 1, 31)
                .Cols(0).Width = Math.Max(cliantWidth - .Cols(1).Width - .Cols(2).Width - .Cols(3).Width, 31)
            ElseIf dif1 <> 0 Then
                .Cols(3).Width = Math.Max(cliantWidth - Math.Max(.Cols(0).Width, 31) - Math.Max(.Cols(1).Width, 31) - Math.Max(.Cols(2).Width, 31) - 1, 31)
                .Cols(2).Width = Math.Max(cliantWidth - Math.Max(.Cols(0).Width, 31) - Math.Max(.Cols(1).Width, 31) - .Cols(3).Width - 1, 31)

                .Cols(0).Width = Math.Max(cliantWidth - Math.Max(.Cols(1).Width, 31) - .Cols(2).Width - .Cols(3).Width - 1, 31)
                .Cols(1).Width = Math.Max(cliantWidth - .Cols(0).Width - .Cols(2).Width - .Cols(3).Width, 31)
            ElseIf dif2 <> 0 Then
                .Cols(3).Width = Math.Max(cliantWidth - Math.Max(.Cols(0).Width, 31) - Math.Max(.Cols(1).Width, 31) - Math.Max(.Cols(2).Width, 31) - 1, 31)

                .Cols(1).Width = Math.Max(cliantWidth - Math.Max(.Cols(2).Width, 31) - Math.Max(.Cols(0).Width, 31) - .Cols(3).Width - 1, 31)
                .Cols(0).Width = Math.Max(cliantWidth - Math.Max(.Cols(2).Width, 31) - .Cols(1).Width - .Cols(3).Width - 1, 31)
                .Cols(2).Width = Math.Max(cliantWidth - .Cols(0).Width - .Cols(1).Width - .Cols(3).Width, 31)
            Else
                .Cols(2).Width = Math.Max(cliantWidth - Math.Max(.Cols(3).Width, 31) - Math.Max(.Cols(0).Width, 31) - Math.Max(.Cols(1).Width, 31) - 1, 31)
                .Cols(1).Width = Math.Max(cliantWidth - Math.Max(.Cols(3).Width, 31) - Math.Max(.Cols(0).Width, 31) - .Cols(2).Width - 1, 31)
                .Cols(0).Width = Math.Max(cliantWidth - Math.Max(.Cols(3).Width, 31) - .Cols(1).Width - .Cols(2).Width - 1, 31)
                .Cols(3).Width = Math.Max(cliantWidth - .Cols(0).Width - .Cols(1).Width - .Cols(2).Width, 31)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Any docking tab whose CreatorDockingTab is set is kept from floating by cancelling the
    ''' event.
    ''' </summary>
    Private Sub _c1DockingManager_Floating(ByVal sender As Object, ByVal e As C1.Win.C1Command.FloatingEventArgs) Handles _c1DockingManager.Floating
        If e.DockingTab.CreatorDockingTab IsNot Nothing Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Vetoes a docking drop by setting e.Cancel. Drops with no source tab or no target dock are
    ''' refused first, so the later checks can read their names safely.
    ''' </summary>
    Private Sub _c1DockingManager_QueryAllowDrop(ByVal sender As Object, ByVal e As C1.Win.C1Command.AllowDropEventArgs) Handles _c1DockingManager.QueryAllowDrop
        If (e.SourceDockingTab Is Nothing OrElse e.TagretCommandDock Is Nothing) Then
            e.Cancel = True
            Return
        End If

        'Floatingは作成時のタブから移動できない
        If Not e.SourceDockingTab.CreatorDockingTab Is Nothing Then
            ' Uses the same creator test as the Floating handler, so such a tab can neither float
            ' nor be dropped elsewhere.
            e.Cancel = True
            Return
        End If

        '20181016 一時対処
        'Toolboxは初期位置へしか移動できない
        '初期位置が変わって困るのを回避
        If (e.SourceDockingTab.Name = Me._toolBoxC1DockingTab.Name AndAlso Not e.TagretCommandDock.Name = Me._toolBoxC1CommandDock.Name) _
            OrElse (e.SourceDockingTab.Name = Me._errorListC1DockingTab.Name AndAlso Not e.TagretCommandDock.Name = Me._errorListC1CommandDock.Name) _
            OrElse (e.SourceDockingTab.Name = Me._systemInformationC1DockingTab.Name AndAlso Not e.TagretCommandDock.Name = Me._systemInformationC1CommandDock.Name) Then
            ' Tabs and docks are matched by Name, not by reference. The three fixed panels may
            ' only land on their own command dock, and any other tab that reaches this point is
            ' allowed to drop.
            e.Cancel = True
            Return
        End If
    End Sub

    ''' <summary>
    ''' Locks tab reordering while the central control, heat exchange, ERV kit or isometric view is
    ''' selected, and unlocks it otherwise. The active SDO page is redrawn on every click.
    ''' </summary>
    Private Sub _systemC1DockingTab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _systemC1DockingTab.Click

        '2013/08/23 特定の系統ではDocking Panelの移動を不可とする
        If Me.IsSelCentralControl OrElse Me.IsSelHeatExchange OrElse Me.IsSelERVKit OrElse Me.IsSelIsometric Then
            Me._systemC1DockingTab.CanMoveTabs = False
        Else
            Me._systemC1DockingTab.CanMoveTabs = True
        End If

        Me._sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' A left double-click on the selected system tab runs the same action as the system ribbon
    ''' button, called with Nothing for both arguments.
    ''' </summary>
    Private Sub C1DockingTab_MouseWClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _systemC1DockingTab.MouseDoubleClick

        If e.Button <> Windows.Forms.MouseButtons.Left Then Return

        '選択されているタブ上だった場合
        If Not Me._systemC1DockingTab.IsHot(Me._systemC1DockingTab.SelectedTab) Then Return

        ' The "3D View" and "Central Controls" tabs match the empty case and are ignored.
        Select Case Me.GetSelEnglishTabName
            Case "3D View", "Central Controls"

            Case Else
                Me._systemRibbonButton_Click(Nothing, Nothing)
        End Select

    End Sub


    Private Sub C1DockingTab_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _systemC1DockingTab.MouseClick

        ' Only right clicks go on. The menu opens at the click point relative to the tab control,
        ' and the special tabs get no menu.
        If e.Button <> Windows.Forms.MouseButtons.Right Then Return

        Select Case Me.GetSelEnglishTabName
            Case "Central Controls", "Ventilators", "ERV", "3D View"
            Case Else
                '右クリックメニュー表示
                Me._tabContextMenuStrip.Show(Me._systemC1DockingTab, e.Location.X, e.Location.Y)
        End Select

    End Sub

    ''' <summary>
    ''' Adds a tubing system and lets the user confirm it in the property dialog. On OK the new
    ''' system is drawn, checked and shown in the current view; on cancel it is deleted again.
    ''' </summary>
    Private Sub _addSystemMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _addSystemMenuItem.Click

        '2011/06/20 イベント発生順序変更
        Select Case Me.GetSelEnglishTabName
            ' Special tabs are not tubing systems, so no system is added while one of them is
            ' selected.
            Case "Central Controls", "Ventilators", "ERV", "3D View"

                Return

        End Select

        ' Caps the document at 30 systems as counted by WithoutFixedCount. At 30 or more a warning
        ' is shown and nothing is created.
        If Me._activeDocument.TubingSystems.WithoutFixedCount >= 30 Then
            MessageBox.Show(Me.getString("D0001M0130").Replace("30", 30.ToString), "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        '作成する系統名を仮決定する
        '(仮)タイトル名考慮関数作成
        Dim ts As TubingSystem = _activeSystem.Document.TubingSystems.Insert( _
                    _activeSystem.OwnerCollection.GetNextIndex, _
                    _activeSystem.Document.TubingSystems.GetUniqueText(_activeSystem.Text))

        '先頭の室外機機種名を設定
        Dim outdoorUnit As FixedOutdoorUnit = FixedDatas.OutdoorUnits.GetFirstFixedOutdootUnit( _
                                (CInt(Me._activeDocument.Properties.SecondRegion)).ToString, _
                                (CInt(Me._activeDocument.Properties.Cycle)).ToString, _
                                CInt(Me._root.AppConfig.DefaultSystem).ToString, String.Empty, Me._activeDocument.AgeNumber, ProductEnum.None)
        ' First looks up an outdoor unit for the document's region, cycle and age plus the
        ' configured default system. When nothing matches, the lookup is repeated without the
        ' default-system filter.
        If outdoorUnit Is Nothing Then
            outdoorUnit = FixedDatas.OutdoorUnits.GetFirstFixedOutdootUnit( _
                                    (CInt(Me._activeDocument.Properties.SecondRegion)).ToString, _
                                    (CInt(Me._activeDocument.Properties.Cycle)).ToString, String.Empty, String.Empty, Me._activeDocument.AgeNumber, ProductEnum.None)
        End If
        ' A found unit supplies the division. For the DD, FreeComb and IMS types it also sets the
        ' unit type; any other type leaves UnitType as it was.
        If outdoorUnit IsNot Nothing Then
            ts.SystemDivision = outdoorUnit.Division

            Select Case outdoorUnit.TypeEnum
                Case Global.VALVIRIO.SystemDrawing.Model.GlobalModule.BusinessLogicSystemTypes.DD
                    ts.UnitType = Global.VALVIRIO.SystemDrawing.Model.UnitTypeKeys.DD

                Case Global.VALVIRIO.SystemDrawing.Model.GlobalModule.BusinessLogicSystemTypes.FreeComb
                    ts.UnitType = Global.VALVIRIO.SystemDrawing.Model.UnitTypeKeys.FreeCombination

                Case Global.VALVIRIO.SystemDrawing.Model.GlobalModule.BusinessLogicSystemTypes.IMS
                    ts.UnitType = Global.VALVIRIO.SystemDrawing.Model.UnitTypeKeys.IMS

            End Select
        Else
            ' With no matching unit, the division comes from SystemDivisions at the default
            ' system's index.
            ts.SystemDivision = FixedDatas.SystemDivisions.Item(CInt(Me._root.AppConfig.DefaultSystem))
        End If

        'タブページを作成する
        Dim tb As C1DockingTabPage = ts.TabPage

        ' Counts every tab that is not a special view and uses that count as the insert position.
        ' With two system tabs followed by the central control and ERV tabs, the count is 2, so
        ' the new tab lands after the system tabs and ahead of the special ones.
        Dim tbp As Integer = 0
        For Each page As C1DockingTabPage In Me._systemC1DockingTab.TabPages
            Select Case page.Text
                Case _
                    SpgConstants.TabCentralControl, _
                    SpgConstants.TabHeatExchange, _
                    "ERV", _
                    SpgConstants.TabIsometric
                Case Else
                    'V2Cだけ
                    tbp += 1
            End Select
        Next

        '親画面にタブを追加する
        '(未確定)タブページの位置を標準配置よりにする
        Me._systemC1DockingTab.TabPages.Insert(tbp, ts.TabPage)

        '新しい系統でSDO描画する
        Dim sdopage As Belnedex.DrawingObjects.SdoPage = ts.SdoPage
        ' Resets the new page to 100% zoom at the origin before its draw area is refreshed.
        sdopage.SetZoom(100, New System.Drawing.Point(0, 0))
        Me._sdoWrapper.RefreshDrawArea(sdopage)

        '作成した系統を選択する
        Me._systemC1DockingTab.SelectedTab = tb

        ts.Activate()

        '管路モードにする
        '2010/04/14 func44 TS表示デバイスの変更
        ts.OperationMode = OperationModeKeys.Tubing

        '2011/06/02 フォーカスを設定
        Me._sdoWrapper.InputMode = Me._sdoWrapper.InputMode

        'SDO情報を退避
        Dim tempOperationMode As PropertyMode = CType(Me._activeSystem.OperationMode, PropertyMode)

        '系統のプロパティダイアログを起動する
        Dim prop As New FileProperty(Me._root, tempOperationMode, Me._activeDocument, Nothing, Nothing)
        ' The dialog receives the active document and the active system's operation mode, cast to
        ' PropertyMode and captured just before.
        prop.Text = Me.getString("D0001F0318")
        prop.StartPosition = FormStartPosition.CenterScreen
        ' On OK the system is kept. The operation mode is set back to tubing and the wrapper is
        ' pointed at the active system. IMS systems then get their combination drawn and automatic
        ' tubing run, both before the page is drawn.
        If prop.ShowDialog(Me) = DialogResult.OK Then
            ts.OperationMode = OperationModeKeys.Tubing
            Me._sdoWrapper.ActiveSystem = Me._activeSystem

            'IMS
            If Me._activeSystem.Product = ProductEnum.IMS Then
                Me._sdoWrapper.DrawCombinationIMS()
                Me._activeSystem.AutoTubing(False)
            End If

            'Undo
            Me._sdoActivePage.UndoBuffers.Clear()

            ' Undo history and selection are cleared, so the new system starts with nothing to
            ' undo and nothing selected.
            Me._sdoActivePage.Selection.Clear()

            ' Refresh flags are set for everything before AfterEditProcedure and the draw. The
            ' list view, error check, system information and error list are then refreshed in that
            ' order.
            Me._sdoWrapper.SetRefreshFlg_All(True)
            Me._sdoWrapper.AfterEditProcedure(False)
            Me._activeSystem.SdoPage.Draw()

            RefreshListViewItem()

            Me._activeSystem.ErrorCheck(False)
            RefreshSystemInformation(False)
            'エラーリスト更新
            ReloadErrorList()

            '2011/06/02 フォーカスを設定
            Me._sdoWrapper.InputMode = InputModeTypes.Move
            ' Input mode is reset to Move with no sub-mode. The ActionModeChanged handler is then
            ' called directly with Nothing arguments, followed by the ribbon icon update for the
            ' operation mode.
            Me._sdoWrapper.InputSubMode = InputSubModeTypes.None

            '2011/03/01 状態を確認する為、イベントを発生
            Me._sdoWrapper_ActionModeChanged(Nothing, Nothing)

            Call ribbonIconControl(Me._activeSystem.OperationMode)

            ' Re-applies whichever view toggle is pressed, checking pipe, then wire, then power
            ' wiring. If none is pressed, the wire view is applied.
            If Me._pipeViewRibbonToggleButton.Pressed Then
                Call PipeViewRibbonButtonClickProc(sender, e)
            ElseIf Me._wireViewRibbonToggleButton.Pressed Then
                Call WireViewRibbonButtonClickProc(sender, e)
            ElseIf Me._powerWiringViewRibbonToggleButton.Pressed Then
                Call PowerWireViewRibbonButtonClickProc(sender, e)
            Else
                Call WireViewRibbonButtonClickProc(sender, e)
            End If
        Else
            'キャンセルされた場合、系統を削除する
            Me._deleteSystemMenuItemm_Click(Me._addSystemQuotationMenuItem, Nothing)
        End If

        ' Runs on both outcomes. The page is redrawn after a confirmed add, and also after the
        ' cancelled system has been deleted through the delete handler, which receives the
        ' quotation menu item as sender.
        Me._sdoActivePage.Draw()

    End Sub

    ''' <summary>
    ''' Adds a system in quotation mode instead of through the property dialog. Unlike the tubing
    ''' variant, it inserts through the active system's owner collection and sets only the division,
    ''' not the unit type.
    ''' </summary>
    Private Sub _addSystemQuotation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _addSystemQuotationMenuItem.Click
        Select Case Me.GetSelEnglishTabName
            Case "Central Controls", "Ventilators", "ERV", "3D View"

                Return

        End Select

        ' Applies the same 30-system cap as the tubing variant.
        If Me._activeDocument.TubingSystems.WithoutFixedCount >= 30 Then
            MessageBox.Show(Me.getString("D0001M0130").Replace("30", 30.ToString), "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If


        '作成する系統名を仮決定する
        '(仮)タイトル名考慮関数作成
        Dim ts As TubingSystem = Me._activeSystem.OwnerCollection.Insert( _
                    Me._activeSystem.OwnerCollection.GetNextIndex, _
                    Me._activeSystem.Document.TubingSystems.GetUniqueText(Me._activeSystem.Text))

        '先頭の室外機機種名を設定
        Dim outdoorUnit As FixedOutdoorUnit = FixedDatas.OutdoorUnits.GetFirstFixedOutdootUnit( _
                            CInt(Me._activeDocument.Properties.SecondRegion).ToString, _
                            CInt(Me._activeDocument.Properties.Cycle).ToString, _
                            CInt(Me._root.AppConfig.DefaultSystem).ToString, _
                            String.Empty, _
                            Me._activeDocument.AgeNumber, _
                            ProductEnum.None)
        ' Uses the same outdoor unit lookup and fallback: the default system first, then any
        ' system for the region, cycle and age.
        If outdoorUnit Is Nothing Then
            outdoorUnit = FixedDatas.OutdoorUnits.GetFirstFixedOutdootUnit( _
                                    CInt(Me._activeDocument.Properties.SecondRegion).ToString, _
                                    CInt(Me._activeDocument.Properties.Cycle).ToString, String.Empty, String.Empty, Me._activeDocument.AgeNumber, ProductEnum.None)
        End If
        If Not outdoorUnit Is Nothing Then
            ts.SystemDivision = outdoorUnit.Division
        Else
            ts.SystemDivision = FixedDatas.SystemDivisions.Item(CInt(Me._root.AppConfig.DefaultSystem))
        End If

        ts.Activate()

        ' The new system is activated and switched to quotation mode before QuotationModeProc
        ' runs. A True result keeps the system; False discards it.
        ts.OperationMode = OperationModeKeys.Quotation
        '2020/05/26
        If Me.QuotationModeProc(Me._activeDocument, True) Then
            ' The flag stays set while the tabs, floor tab and view buttons are changed below. It
            ' is cleared before the toolbox visibility update.
            _disableTabChangeEvent = True

            'クォーテーションモードをOKにする
            Me._activeSystem = Me._activeDocument.ActiveSystem

            ' Quotation always opens in pipe view: pipe is pressed, wire and power wiring are
            ' released, and then ChangeDDMode runs.
            Me._pipeViewRibbonToggleButton.Pressed = True
            Me._wireViewRibbonToggleButton.Pressed = False
            Me._powerWiringViewRibbonToggleButton.Pressed = False
            ChangeDDMode()

            ' Follows the same refresh sequence as the tubing variant. It also selects the
            ' system's tab and floor tab and shows the main panel.
            Me._sdoWrapper.ActiveSystem = Me._activeSystem
            Me._systemC1DockingTab.SelectedTab = Me._activeSystem.TabPage
            Me.SetFloorTab(Me._activeSystem.TabPage)
            Me._sdoActivePage.UndoBuffers.Clear()
            Me._sdoActivePage.Selection.Clear()
            Me._sdoWrapper.SetRefreshFlg_All(True)
            Me._sdoWrapper.AfterEditProcedure(False)
            Me._activeSystem.SdoPage.Draw()
            Me.RefreshListViewItem()
            Me._activeSystem.ErrorCheck(False)
            Me.RefreshSystemInformation(False)
            Me.VisibleMainPanel(True)

            '2011/06/02 フォーカスを設定
            Me._sdoWrapper.InputMode = InputModeTypes.Move
            Me._sdoWrapper.InputSubMode = InputSubModeTypes.None

            'Ver.1.0.6
            Me._sdoWrapper_ActionModeChanged(Nothing, Nothing)
            Call Me.ribbonIconControl(Me._activeSystem.OperationMode)

            Me._disableTabChangeEvent = False

            Me.SelectedToolBoxVisible()
        Else
            ' On failure, _activeSystem is reactivated unless it equals ts. The new system is then
            ' removed from the document's collection if it is there, and disposed.
            If ts Is Nothing AndAlso Not Me._activeSystem Is Nothing Then
                Me._activeSystem.Activate()
            ElseIf Not ts Is Nothing Then
                If Not Me._activeSystem.Equals(ts) Then
                    Me._activeSystem.Activate()
                End If

                '新しい系統を削除する
                If Me._activeDocument.TubingSystems.Contains(ts) Then
                    Me._activeDocument.TubingSystems.Remove(ts)
                End If
                ts.Dispose()
            End If
        End If

    End Sub


End Class
