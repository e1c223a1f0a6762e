' Partial MainWindow code that drives the main window's grid tooltips, the limit-override
' workflow, the memory readout, tab-selection helpers, localized ribbon tooltips and the
' background-image adjustment controls. In the override flow, CheckResultOfLimitOverride resets
' each tubing system's approval state and fills ReceivedLimitOverrides from the response for its
' pending request. SetLimitOverVisible reads the active system's error results and
' IsApprovalLimitOverride to show and colour the limit-over panel. The receive button copies
' received limits into LimitOverrides, clears the request, re-runs the error check and calls
' SetLimitOverVisible again. RefreshSystemInformation also calls SetLimitOverVisible after it
' refreshes the system information grid.
Option Explicit On

Imports Belnedex.DrawingObjects
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.Win.Drawing
Imports MultiLanguageUtility
Imports ST.SystemDrawing.Model
Imports C1.C1Zip
Imports Belnedex.CadDrawing
Imports C1.Win.C1Ribbon
Imports C1.Win.C1FlexGrid
Imports Belnedex.Forms
Imports System.ComponentModel
Imports Belnedex.ExBook.EC
Imports Belnedex.Forms.Diagnostics

Partial Public Class MainWindow
    Inherits BaseMainWindow

    ''' <summary>
    ''' Double-clicking toggles the collapsed state of the current row when that row is a tree node;
    ''' the row-count check skips grids that hold only fixed header rows, so Rows.Item(Row) is never
    ''' read on an empty grid.
    ''' </summary>
    Private Sub _unitPropertiesFlexGrid_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _unitPropertiesFlexGrid.MouseDoubleClick
        If _unitPropertiesFlexGrid.Rows.Count > _unitPropertiesFlexGrid.Rows.Fixed Then
            If _unitPropertiesFlexGrid.Rows.Item(_unitPropertiesFlexGrid.Row).IsNode Then
                If _unitPropertiesFlexGrid.Rows.Item(_unitPropertiesFlexGrid.Row).Node.Collapsed Then
                    _unitPropertiesFlexGrid.Rows.Item(_unitPropertiesFlexGrid.Row).Node.Collapsed = False
                Else
                    _unitPropertiesFlexGrid.Rows.Item(_unitPropertiesFlexGrid.Row).Node.Collapsed = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when no system is active; passing noFloorRefresh = True refreshes the grids and
    ''' the limit-over panel but skips the CreateFloors and CreateRoomLords calls.
    ''' </summary>
    Public Sub RefreshSystemInformation(Optional ByVal noFloorRefresh As Boolean = False)
        If _activeSystem IsNot Nothing Then
            _activeSystem.ErrorCheckClass.RefreshSystemInformation(_systemInformationC1FlexGrid)
            SetLimitOverVisible()
            ' No sort text is passed here, whereas _ListKitTypeOrder_Click passes the sort
            ' button's current text.
            KitListCreator.RefreshSystemInformation(_activeSystem, _kitListFlexGrid, "")
            If Not noFloorRefresh Then
                CreateFloors()
                CreateRoomLords()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The button text doubles as the sort state: GetNodeSortButtonText maps the current text to
    ''' the next one, and that new text is what rebuilds the kit list.
    ''' </summary>
    Private Sub _ListKitTypeOrder_Click(sender As Object, e As EventArgs) Handles _ListKitTypeOrder.Click
        Dim sortButton As Button = CType(sender, Button)
        sortButton.Text = KitListCreator.GetNodeSortButtonText(sortButton.Text)
        KitListCreator.RefreshSystemInformation(_activeSystem, _kitListFlexGrid, sortButton.Text)
    End Sub

    ''' <summary>
    ''' Shared by four grids, this handler shows a cell's display text as a tooltip only when the
    ''' text is wider than the visible column, that is, when the cell truncates it; row 0 is skipped
    ''' on every grid.
    ''' </summary>
    Private Sub _accGrid_MouseEnterCell(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _errorListC1FlexGrid.MouseEnterCell, _systemInformationC1FlexGrid.MouseEnterCell, _unitPropertiesFlexGrid.MouseEnterCell, _kitListFlexGrid.MouseEnterCell
        Dim flexGrid As C1FlexGrid = CType(sender, C1FlexGrid)
        Dim value As String

        ' On the system information grid only row 0 is excluded, so its column 0 cells can still
        ' get a tooltip; the other grids also exclude column 0.
        If flexGrid Is _systemInformationC1FlexGrid Then
            If e.Row = 0 Then
                _toolTip.SetToolTip(flexGrid, "")
                Exit Sub
            End If
        Else
            If e.Row = 0 OrElse e.Col = 0 Then
                _toolTip.SetToolTip(flexGrid, "")
                Exit Sub
            End If
        End If

        Dim cellRange As CellRange = flexGrid.GetCellRange(e.Row, e.Col)
        value = cellRange.DataDisplay

        ' 文字列の幅を取得する
        Dim gr As Graphics = Me.CreateGraphics
        ' Text width is measured in the grid's font, with 3 pixels added as margin; for example,
        ' text measuring 120.4 px becomes CInt(120.4) + 3 = 123.
        Dim cellWidth As Integer = CInt(gr.MeasureString(value, flexGrid.Font).Width) + 3
        ' A Graphics object is created on each cell entry, so it is disposed straight after
        ' measuring.
        gr.Dispose()

        ' セルの幅を取得する
        Dim col As C1.Win.C1FlexGrid.Column = flexGrid.Cols.Item(e.Col)
        Dim colWidth As Integer = col.WidthDisplay
        ' With ExtendLastCol the rightmost visible column stretches to fill the grid, so its drawn
        ' width is taken as the grid width minus the widths of all columns before it, summed from
        ' column 0; for example, a grid 500 px wide with earlier columns of 80, 100 and 120 px
        ' gives 200.
        If flexGrid.ExtendLastCol AndAlso e.Col = flexGrid.RightCol Then
            Dim w As Integer
            For j As Integer = 0 To e.Col - 1
                Dim col2 As C1.Win.C1FlexGrid.Column = flexGrid.Cols.Item(j)
                w += col2.WidthDisplay
            Next
            colWidth = flexGrid.Width - w
        End If

        ' Text that fits clears the tooltip: 123 against a 200 px column shows nothing. Because
        ' the test is strictly less than, text exactly as wide as the column still gets a tooltip.
        If cellWidth < colWidth Then
            value = ""
        End If

        _toolTip.SetToolTip(flexGrid, value)
    End Sub

    ''' <summary>
    ''' Clearing on leave keeps one cell's text from staying attached to the grid while the pointer
    ''' moves over other cells.
    ''' </summary>
    Private Sub _accGrid_MouseLeaveCell(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _errorListC1FlexGrid.MouseLeaveCell, _systemInformationC1FlexGrid.MouseLeaveCell, _unitPropertiesFlexGrid.MouseLeaveCell, _kitListFlexGrid.MouseLeaveCell
        Dim flexGrid As C1FlexGrid = CType(sender, C1FlexGrid)
        _toolTip.SetToolTip(flexGrid, "")
    End Sub

#Region "Check Result Of Limit Over Override"
    ''' <summary>
    ''' Returns at once for a null document or an unregistered license; otherwise each tubing system
    ''' with a pending request has its override response queried, and the outcome is recorded on
    ''' that system.
    ''' </summary>
    Private Sub CheckResultOfLimitOverride(ByVal doc As Document)
        If doc Is Nothing Then Return
        If Root.LicenseManager.IsRegist = False Then Return

        Dim resultNoticeFlag As Boolean = False

        For Each targetSystem As TubingSystem In doc.TubingSystems
            ' The reset runs before the request check, so a system without a pending request ends
            ' up unapproved with an empty received list.
            targetSystem.IsApprovalLimitOverride = False
            targetSystem.ReceivedLimitOverrides = New LimitOverrides
            Dim requestID As String = targetSystem.RequestIDforLimitOverride
            ' The request ID must be non-empty and numeric; an ID such as "12a" is not queried.
            If requestID.Length > 0 AndAlso IsNumeric(requestID) Then
                Dim regId As String = doc.AppConfig.FirstRegiron.ToString
                Dim inPutData As New ST.Common.ProductManage.OverrideResponseData(regId, Root.LicenseManager.UserConfig.RegId, requestID)
                Dim productManage As New ST.Common.ProductManage
                Dim errMsg As String = ""
                ' Failure is reported through errMsg, and Answer and Details are read back from
                ' inPutData. On an error the whole method exits, so later systems are not queried
                ' and keep their reset state, and no rejection notice is shown even if an earlier
                ' system was rejected.
                Root.LicenseManager.TryOverrideResponse(errMsg, productManage, inPutData)
                If errMsg.Length > 0 Then
                    MessageBox.Show(errMsg, "Solvimex Selection Tool", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    Exit Sub
                End If
                ' Any answer other than Approval or Rejection leaves the system unapproved with an
                ' empty received list.
                Select Case inPutData.Answer
                    Case ST.Common.ProductManage.OverrideResponseData.ResponseData.Answers.Approval

                        ' Each approved detail is matched to a locally stored request by its
                        ' detailId, and details with no match are skipped. The new entry keeps
                        ' CheckKey and RequestItemID, and takes a limit from the response only
                        ' when that limit string is non-empty; otherwise it keeps its default.
                        For Each detail As ST.Common.ProductManage.OverrideResponseData.DetailClass In inPutData.Details
                            Dim limit As LimitOverride = targetSystem.LimitOverrides.FindByRequestID(detail.detailId.ToString)
                            If limit IsNot Nothing Then
                                Dim addLimit As LimitOverride = targetSystem.ReceivedLimitOverrides.Add
                                addLimit.CheckKey = limit.CheckKey
                                addLimit.RequestItemID = limit.RequestItemID
                                If Not String.IsNullOrEmpty(detail.overrideLowerLimit) Then
                                    addLimit.LowerLimit = ConvertValue.ToDecimal(detail.overrideLowerLimit)
                                End If
                                If Not String.IsNullOrEmpty(detail.overrideUpperLimit) Then
                                    addLimit.UpperLimit = ConvertValue.ToDecimal(detail.overrideUpperLimit)
                                End If
                            End If
                        Next
                        ' The system is marked approved even when no detail matched a stored
                        ' request.
                        targetSystem.IsApprovalLimitOverride = True
                    ' Rejection discards the requested overrides and the request ID, so an empty
                    ' ID means the next check does not query this system again.
                    Case ST.Common.ProductManage.OverrideResponseData.ResponseData.Answers.Rejection
                        targetSystem.LimitOverrides.Clear()
                        targetSystem.RequestIDforLimitOverride = String.Empty
                        targetSystem.IsApprovalLimitOverride = False
                        resultNoticeFlag = True
                End Select
            End If
        Next

        ' A single notice is shown after the loop, however many systems were rejected.
        If resultNoticeFlag Then
            MessageBox.Show(getString("D0001M0148"), "Solvimex Selection Tool", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        End If
    End Sub
#End Region

#Region "LimitOver Override 関連"

    ''' <summary>
    ''' リミットオーバーボタンの表示状態を変更します
    ''' </summary>
    Public Sub SetLimitOverVisible()
        ' The panel is shown only when the license is registered, the document's AppConfig enables
        ' limit override, and the active system has an error result whose ItemKey is not 1001.
        ' receiveFlag is copied from the approval state only when such an error is found, so an
        ' approved system with no qualifying error leaves the panel hidden and the receive button
        ' disabled.
        Dim limitOverFlag As Boolean = False
        Dim receiveFlag As Boolean = False
        If Root.LicenseManager.IsRegist AndAlso _activeDocument.AppConfig.LimitOverride Then
            If _activeSystem IsNot Nothing Then
                For Each cItem As SystemCheckList.CheckItem In _activeSystem.ErrorCheckClass.Results.Values
                    Select Case cItem.ItemKey
                        ' An error on ItemKey 1001 does not count toward showing the panel.
                        Case 1001

                        Case Else
                            If cItem.IsError = True Then
                                limitOverFlag = True
                                receiveFlag = _activeSystem.IsApprovalLimitOverride
                                ' The first qualifying error is enough to decide, so the scan
                                ' stops there.
                                Exit For
                            End If
                    End Select
                Next
            End If
        End If
        If limitOverFlag = False Then
            _limitOverPanel.Visible = False
        End If

        ' An approved system gets the lavender and steel-blue scheme with the receive button
        ' enabled; otherwise the bisque and orange scheme is used with the button disabled.
        If receiveFlag Then
            _limitOverPanel.BackColor = Color.Lavender
            _limitOverReqButton.BackColor = Color.LightSteelBlue
            _limitOverReceiveButton.BackColor = Color.LightSteelBlue
        Else
            _limitOverPanel.BackColor = Color.Bisque
            _limitOverReqButton.BackColor = Color.DarkOrange
            _limitOverReceiveButton.BackColor = Color.DarkOrange
        End If
        _limitOverReceiveButton.Enabled = receiveFlag

        _limitOverPanel.Visible = limitOverFlag
    End Sub


#Region "_limitOverReqButton_Click(sender As Object, e As EventArgs) Handles _limitOverReqButton.Click"

    ''' <summary>
    ''' When the request dialog returns OK, previously received limits and the approval are
    ''' discarded, so receiving stays disabled until a later CheckResultOfLimitOverride records an
    ''' approval.
    ''' </summary>
    Private Sub _limitOverReqButton_Click(sender As Object, e As EventArgs) Handles _limitOverReqButton.Click
        Dim override As New RequestOverrideDialog(_root)
        Dim dresult As DialogResult = override.ShowDialog(Me)
        override.Dispose()
        If dresult = System.Windows.Forms.DialogResult.OK Then
            _activeSystem.ReceivedLimitOverrides.Clear()
            _activeSystem.IsApprovalLimitOverride = False
            SetLimitOverVisible()
        End If
    End Sub
#End Region
#Region "_limitOverReceiveButton_Click(sender As Object, e As EventArgs) Handles _limitOverReceiveButton.Click"

    ''' <summary>
    ''' For each requested override, the lower and upper limits are copied from the received entry
    ''' with the same CheckKey; overrides with no received match keep their current limits.
    ''' </summary>
    Private Sub _limitOverReceiveButton_Click(sender As Object, e As EventArgs) Handles _limitOverReceiveButton.Click
        With _activeSystem
            For Each limit As LimitOverride In .LimitOverrides
                Dim itemLimit As LimitOverride = .ReceivedLimitOverrides.Find(limit.CheckKey)
                If itemLimit IsNot Nothing Then
                    limit.LowerLimit = itemLimit.LowerLimit
                    limit.UpperLimit = itemLimit.UpperLimit
                End If
            Next
            ' Clearing the received list, request ID and approval ends the request cycle. The
            ' error check then runs against the new limits, the information layer and error list
            ' are redrawn, and the panel is re-evaluated, so it hides if no qualifying error
            ' remains.
            .ReceivedLimitOverrides.Clear()
            .RequestIDforLimitOverride = String.Empty
            .IsApprovalLimitOverride = False
            .ErrorCheck(False)
            .Drawing.RefreshInformationLayer(False, False)
            ReloadErrorList()
        End With
        SetLimitOverVisible()
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' The label shows free physical memory as a percentage, and the progress bar shows the used
    ''' percentage.
    ''' </summary>
    Private Sub DrawMemoryInfo(ByVal label As RibbonLabel, ByVal progressBar As RibbonProgressBar)
        System.Diagnostics.Process.GetCurrentProcess.Refresh()

        Dim total As Int64 = CType(My.Computer.Info.TotalPhysicalMemory, Int64)
        Dim available As Int64 = CType(My.Computer.Info.AvailablePhysicalMemory, Int64)

        ' use = (total - available) / total * 100, capped at 100; for example, 16 GB total with 4
        ' GB available gives 75, so the label reads "25.0%" and the bar shows 75.
        Dim use As Double = Math.Min((total - available) / total * 100, 100)

        '空き容量をラベルに表示
        Dim str2 As String

        str2 = (100 - use).ToString("0.0") & "%"

        label.Text = getString("D0001F0554") & " " & str2

        Dim useColor As Color = Nothing
        Select Case use
            Case Is < 70
                useColor = Color.LimeGreen
            Case Is < 90
                useColor = Color.Gold
            Case Else
                useColor = Color.Tomato
        End Select

        '使用率を色で表示
        Dim brush As New System.Drawing.SolidBrush(useColor)
        brush.Dispose()

        ' CInt rounds to the nearest integer, with halves going to even, so 74.5 becomes 74.
        progressBar.Value = CInt(use)
    End Sub


#Region "タイマー関連"

    ''' <summary>
    ''' Each timer tick re-reads the memory figures, so the readout updates at the timer's interval.
    ''' </summary>
    Private Sub _memoryInfoTimer_Tick(sender As Object, e As EventArgs) Handles _memoryInfoTimer.Tick
        DrawMemoryInfo(Me._memoryInfoLabel, Me._memoryInfoProgressBar)
    End Sub
#End Region


    ''' <summary>
    ''' Redrawing once the resize ends avoids redrawing on every intermediate size.
    ''' </summary>
    Private Sub MainWindow_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        If Me._sdoActivePage IsNot Nothing Then
            _sdoActivePage.Draw()
        End If
    End Sub

    ''' <summary>
    ''' Returns the selected system's Text, "3D View" when the selected tab's Tag is not a
    ''' TubingSystem, or an empty string when no tab is selected; IsSelIsometric depends on the "3D
    ''' View" value.
    ''' </summary>
    Private Function GetSelEnglishTabName() As String
        Dim result As String = ""

        If _systemC1DockingTab.SelectedIndex < 0 Then
            Return result
        End If

        Dim tbs As TubingSystem = Me.GetSelTubingSystem
        If tbs IsNot Nothing Then
            result = tbs.Text
        Else
            result = "3D View"
        End If

        Return result
    End Function

    Private Function GetSelTubingSystem() As TubingSystem
        Dim result As TubingSystem = Nothing

        If _systemC1DockingTab.SelectedIndex < 0 Then
            Return result
        End If

        ' TryCast yields Nothing for a tab whose Tag is not a TubingSystem, and the callers treat
        ' that as a non-system tab.
        result = TryCast(_systemC1DockingTab.SelectedTab.Tag, TubingSystem)

        Return result
    End Function

    ''' <summary>
    ''' Returns False when no system tab is selected; otherwise it compares the selected system's
    ''' Text exactly with the given name. The helpers below pass fixed English tab names.
    ''' </summary>
    Private Function IsSelect(ByVal tabName As String) As Boolean
        Dim result As Boolean = False

        Dim tbs As TubingSystem = Me.GetSelTubingSystem

        If tbs IsNot Nothing Then
            If tbs.Text = tabName Then
                result = True
            End If
        End If

        Return result
    End Function

    Private Function IsSelCentralControl() As Boolean
        Return Me.IsSelect("Central Controls")
    End Function

    Private Function IsSelHeatExchange() As Boolean
        Return Me.IsSelect("Ventilators")
    End Function

    Private Function IsSelERVKit() As Boolean
        Return Me.IsSelect("ERV")
    End Function

    Private Function IsSelIsometric() As Boolean
        ' True for any selected tab without a TubingSystem tag, and also for a system whose Text
        ' is exactly "3D View".
        Return Me.GetSelEnglishTabName = "3D View"
    End Function


#Region " ツールチップの多言語対応化 "

    ''' <summary>
    ''' Sets each ribbon and menu tooltip from a localized resource key through getString.
    ''' </summary>
    Private Sub ToolTipMultilingualization()

        ' 左上のプロジェクトボタン関係
        Me._ribbonButton_Project.ToolTip = getString("D0001F0316")

        ' システム関係
        Me._systemRibbonButton.ToolTip = getString("D0001F0317")
        Me._systemAddRibbonButton.ToolTip = getString("D0001F0318")
        Me._systemCopyRibbonButton.ToolTip = getString("D0001F0272")
        Me._editListRibbonButton.ToolTip = getString("D0001F0319")
        Me._designRibbonButton.ToolTip = getString("D0001F0274")

        ' 編集関係
        Me._cutRibbonButton.ToolTip = getString("D0001F0034")
        Me._copyRibbonButton.ToolTip = getString("D0001F0035")
        Me._pasteRibbonButton.ToolTip = getString("D0001F0036")
        Me._undoRibbonButton.ToolTip = getString("D0001F0039")
        Me._redoRibbonButton.ToolTip = getString("D0001F0040")

        ' 配管ビュー関係
        Me._pipeViewRibbonToggleButton.ToolTip = getString("D0001F0275")
        Me._autoTubeRibbonButton.ToolTip = getString("D0001F0320")
        Me._clearPipeRibbonButton.ToolTip = getString("D0001F0321")

        ' 配線ビュー関係
        Me._wireViewRibbonToggleButton.ToolTip = getString("D0001F0276")
        Me._powerWiringViewRibbonToggleButton.ToolTip = getString("D0001F1321")
        Me._autoPowerWiringRibbonToggleButton.ToolTip = getString("D0001F1230")
        Me._clearPowerWireRibbonButton.ToolTip = getString("D0001F0321")


        ' 表示関係
        Me._zoomInRibbonButton.ToolTip = getString("D0001F0322")
        Me._zoomOutRibbonButton.ToolTip = getString("D0001F0323")
        Me._fitPageRibbonButton.ToolTip = getString("D0001F0280")
        Me._backgroundImageRibbonButton.ToolTip = getString("D0001F0477")

        ' 出力関係
        Me._printRibbonButton.ToolTip = getString("D0001F0029")
        Me._excelOutputRibbonButton.ToolTip = getString("D0001F0281")
        Me._pdfOutputRibbonButton.ToolTip = getString("D0001F0324")
        Me._autoCADExportRibbonButton.ToolTip = getString("D0001F0325")

        ' 見積もり関係
        Me._projectQuotationRibbonButton.ToolTip = getString("D0001F0292")
        Me._currentRibbonButton.ToolTip = getString("D0001F0326")
        Me._essrScopRibbonButton.ToolTip = getString("D0001F0293")
        Me._spcRibbonButton.ToolTip = getString("D0066F0000")
        Me._softingFactorRibbonButton.ToolTip = getString("D0001F0478")

        ' マニュアル関係
        Me._manualRibbonButton.ToolTip = getString("D0001F0307")
        Me._aboutRibbonButton.ToolTip = getString("D0001F0308")

        ' 試験関係
        Me._actualCalcRibbonButton.ToolTip = getString("D0001F0328")
        Me._userRegist1RibbonButton.ToolTip = getString("D0001F0327")

        ' リボン下部の縮小拡大ボタン
        Me._ribbonSizeChanger_Down.ToolTip = getString("D0001F0329")
        Me._ribbonSizeChanger.ToolTip = getString("D0001F0330")

        ' Quick Access Toolbar
        Me._c1Ribbon.Qat.ToolTip = getString("D0001F0331")

        'ﾍﾟｰｼﾞ切り替えメニュー
        Me._submittalMenu.ToolTip = getString(Me._submittalMenu.Tag.ToString)
        Me._submittalImportButton.ToolTip = getString(Me._submittalImportButton.Tag.ToString)
        Me._submittalExportButton.ToolTip = getString(Me._submittalExportButton.Tag.ToString)

        'オレンジボタン用
        Me._newProjectMenu.ToolTip = getString("D0001F0010")
        Me._appMenu_Save.ToolTip = getString("D0001F0021")
        Me._appMenu_SaveAs.ToolTip = getString("D0001F0022")
        Me._appMenu_Open.ToolTip = getString("D0001F0497")
        Me._appMenu_Close.ToolTip = getString("D0001F0500")
        Me._settingMenu.ToolTip = getString("D0001F0498")
        Me._appMenu_Recent.ToolTip = getString("D0001F0263")
        Me._appMenu_Quit.ToolTip = getString("D0001F0499")


        'New Project
        Me._newQuotation.ToolTip = getString("D0001F1025")
        Me._newDesign.ToolTip = getString("D0001F1026")
        Me._newDragDrop.ToolTip = getString("D0001F1027")

        'Print
        Me._printButton.ToolTip = getString("D0001F1028")
        Me._excelOutButton.ToolTip = getString("D0001F1029")
        Me._pdfOutButton.ToolTip = getString("D0001F1030")
        Me._cadOutButton.ToolTip = getString("D0001F1031")
        Me._backGroundImageExportButton.ToolTip = getString("D0001F1032")

        'Import
        Me._importMenu_importButton.ToolTip = getString("D0001F1033")

        'Settings
        Me._appSettingButton.ToolTip = getString("D0001F1035")
        Me._clientButton.ToolTip = getString("D0001F1036")
        Me._pricingButton.ToolTip = getString("D0001F1037")
        Me._proxyButton.ToolTip = getString("D0001F1038")

        'Submittal
        Me._submittalMenu.ToolTip = getString("D0001F1039")

    End Sub

#End Region

    ''' <summary>
    ''' The check box shows or hides the scale and move controls for the background image.
    ''' </summary>
    Private Sub _ribbonAdjustBgCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles _adjustBgRibbonCheckBox.CheckedChanged
        If _adjustBgRibbonCheckBox.Checked Then
            ChangeVisivleOfAdjustBGUI(True)
        Else
            ChangeVisivleOfAdjustBGUI(False)
        End If
    End Sub

    Private Sub _bgScaleUpButton_Click(sender As Object, e As EventArgs) Handles _bgScaleUpButton.Click
        ChangeScalingOfBackGroundImage(scaleUpDownKeys.Up)
    End Sub

    Private Sub _bgScaleDownButton_Click(sender As Object, e As EventArgs) Handles _bgScaleDownButton.Click
        ChangeScalingOfBackGroundImage(scaleUpDownKeys.Down)
    End Sub

    Private Sub _bgUpButton_Click(sender As Object, e As EventArgs) Handles _bgUpButton.Click
        MoveCurrentBackGroundImage(moveDirectionKeys.Up)
    End Sub

    Private Sub _bgDownButton_Click(sender As Object, e As EventArgs) Handles _bgDownButton.Click
        MoveCurrentBackGroundImage(moveDirectionKeys.Down)
    End Sub

    Private Sub _bgLeftButton_Click(sender As Object, e As EventArgs) Handles _bgLeftButton.Click
        MoveCurrentBackGroundImage(moveDirectionKeys.Left)
    End Sub

    Private Sub _bgRightButton_Click(sender As Object, e As EventArgs) Handles _bgRightButton.Click
        MoveCurrentBackGroundImage(moveDirectionKeys.Right)
    End Sub

    ''' <summary>
    ''' Covers only the scale and move buttons and their spacer labels; the check box and
    ''' _bgDummyLabel1 are shown or hidden by ChangeVisibleOfAdjustBGCheckbox instead.
    ''' </summary>
    Private Sub ChangeVisivleOfAdjustBGUI(ByVal changeFlg As Boolean)
        Me._bgScaleDownButton.Visible = changeFlg
        Me._bgScaleUpButton.Visible = changeFlg
        Me._bgDummyLabel2.Visible = changeFlg
        Me._bgLeftButton.Visible = changeFlg
        Me._bgDummyLabel3.Visible = changeFlg
        Me._bgUpButton.Visible = changeFlg
        Me._bgDummyLabel4.Visible = changeFlg
        Me._bgDownButton.Visible = changeFlg
        Me._bgDummyLabel5.Visible = changeFlg
        Me._bgRightButton.Visible = changeFlg
        Me._bgDummyLabel6.Visible = changeFlg
    End Sub

    ''' <summary>
    ''' Unlike the visibility helper, this one also includes the check box and _bgDummyLabel1.
    ''' </summary>
    Private Sub ChangeEnabledOfAdjustBGUI(ByVal changeFlg As Boolean)
        Me._adjustBgRibbonCheckBox.Enabled = changeFlg
        Me._bgDummyLabel1.Enabled = changeFlg
        Me._bgScaleDownButton.Enabled = changeFlg
        Me._bgScaleUpButton.Enabled = changeFlg
        Me._bgDummyLabel2.Enabled = changeFlg
        Me._bgLeftButton.Enabled = changeFlg
        Me._bgDummyLabel3.Enabled = changeFlg
        Me._bgUpButton.Enabled = changeFlg
        Me._bgDummyLabel4.Enabled = changeFlg
        Me._bgDownButton.Enabled = changeFlg
        Me._bgDummyLabel5.Enabled = changeFlg
        Me._bgRightButton.Enabled = changeFlg
        Me._bgDummyLabel6.Enabled = changeFlg
    End Sub

    ''' <summary>
    ''' The check box appears only when HasBackGroundImage finds exactly one matching image; when
    ''' hidden it is also unchecked, so it is not left on while out of view.
    ''' </summary>
    Private Sub ChangeVisibleOfAdjustBGCheckbox()
        If HasBackGroundImage() IsNot Nothing Then
            Me._adjustBgRibbonCheckBox.Visible = True
            Me._bgDummyLabel1.Visible = True
        Else
            Me._adjustBgRibbonCheckBox.Visible = False
            Me._adjustBgRibbonCheckBox.Checked = False
            Me._bgDummyLabel1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Returns the one background object with a shape that belongs to the active system and the
    ''' Design tool mode, and, for multi-floor systems, to the active floor. It returns Nothing when
    ''' there are no matches or more than one; for example, two matching images give Nothing.
    ''' </summary>
    Private Function HasBackGroundImage() As BackGroundObject
        Dim result As BackGroundObject = Nothing

        If _activeDocument.BackGroundCollection IsNot Nothing AndAlso _activeDocument.BackGroundCollection.Any Then
            Dim items As IEnumerable(Of BackGroundObject) = _activeDocument.BackGroundCollection.Where(
                Function(item As BackGroundObject) item.Shape IsNot Nothing AndAlso
                    item.SystemKey = _activeSystem.Key AndAlso
                    item.ToolMode = GlobalModule.ToolMode.Design AndAlso
                    If(_activeSystem.FloorStructure = GlobalModule.FloorStructureKey.MultiFloor, item.FloorKey = _activeSystem.ActiveFloorKey, True))
            If items.Any AndAlso items.Count = 1 Then
                result = items.FirstOrDefault
            End If
        End If

        Return result
    End Function
End Class
