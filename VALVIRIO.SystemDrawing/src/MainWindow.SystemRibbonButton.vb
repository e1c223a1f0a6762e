' Handles the system ribbon button by opening the FileProperty dialog for the active system and
' applying what the user changed. Ventilator and ERV systems only get a redraw after OK. For other
' systems, the unit type, capacity code and several flags are read before the dialog opens, so
' they can be compared with the values afterwards. The result picks an IMS, LC or VRV path, and
' each path rebuilds the drawing in its own way. The shared refresh steps run next, followed by
' the ribbon button states.
Imports C1.Win.C1Ribbon
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

#Region "Property Controls"

#Region "Ribbon Group"

#End Region

#Region "Group [Editors]"

#End Region

#End Region

#Region "Event System Button Click"

    ''' <summary>
    ''' Does nothing without an active system. The Ventilators/ERV branch returns early. Every other
    ''' path reaches the single Dispose at the end, because the same dialog instance is reused
    ''' inside the LC Abort case.
    ''' </summary>
    Private Sub _systemRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _systemRibbonButton.Click
        ' アクティブなシステムがない場合は、処理を行わない。
        If _activeSystem Is Nothing Then
            Return
        End If

        ' Captured before any dialog opens, so ConsistencyTsCCAdrs later reconciles addresses
        ' against the controller that was in place before the edit.
        Dim selectedCentralController As CentralControllerImage = _activeSystem.GetCtlCtrlTopMngr()


        ' Only the system's Text picks this branch. The system division and product are not
        ' checked here.
        Select Case _activeSystem.Text
            Case "Ventilators", "ERV"
                ' The ventilator path refreshes the views only on OK. It disposes its own dialog
                ' and returns, so none of the product-specific handling below runs.
                Dim dlg As New FileProperty(_root, PropertyMode.System, _activeDocument, Nothing, Nothing)
                If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    Clipboard.Clear()
                    _activeSystem.ErrorCheck(False)
                    _activeSystem.SdoPage.Draw()
                    _activeSystem.Drawing.RefreshInformationLayer(False, False)

                    _sdoActivePage.Draw()
                    RefreshListViewItem()
                    CreateFloors()
                    CreateRoomLords()
                End If
                dlg.Dispose()
                Return
            Case Else
        End Select

        Dim currentSystemDividuonKey As Integer = _activeSystem.SystemDivisionKey
        ' Defaults are type 0 and capacity 0. The first outdoor unit's master supplies values when
        ' it exists. SetOutdoorUnit overrides them when it is set. Auto-size then forces the
        ' capacity back to 0 but keeps the type. For example, a master capacity of 10 with
        ' auto-size on yields a type from SetOutdoorUnit or the master, and capacity 0.
        Dim capacityCode As Decimal = 0
        Dim unitType As UnitTypeKeys = CType(0, UnitTypeKeys)
        If _activeSystem.OutdoorUnits.Count > 0 Then
            If _activeSystem.OutdoorUnits.First.Master IsNot Nothing Then
                unitType = CType(_activeSystem.OutdoorUnits.First.Master.TypeEnum, UnitTypeKeys)
                capacityCode = _activeSystem.OutdoorUnits.First().Master().CapacityCode
            End If
        End If
        If _activeSystem.SetOutdoorUnit IsNot Nothing Then
            unitType = CType(_activeSystem.SetOutdoorUnit.TypeEnum, UnitTypeKeys)
            capacityCode = _activeSystem.SetOutdoorUnit.CapacityCode
        End If

        If _activeSystem.OutdoorunitAutoSize Then
            capacityCode = CType(0, Decimal)
        End If

        ' Snapshots taken before the dialog edits the system. The VRV path passes "changed" flags
        ' for anti-corrosion and high ambient, and the IMS-on-Cancel test compares the product.
        Dim currentAntiCorrosion As Boolean = _activeSystem.AntiCorrosion
        Dim currentHighAmbientIsOn As Boolean = _activeSystem.IsHighAmbient
        Dim currentProduct As GlobalModule.ProductEnum = _activeSystem.Product
        Dim currentType As GlobalModule.DxIFType = _activeSystem.DxIfType
        Dim dialog As FileProperty = New FileProperty(_root, PropertyMode.System, _activeDocument, Nothing, Nothing)
        Dim dialogRes As DialogResult = dialog.ShowDialog(Me)
        ' Changes are applied on OK. They are also applied on Cancel, but only when the dialog has
        ' already switched the product to IMS, since that switch persists on the system even after
        ' Cancel.
        If (dialogRes = DialogResult.OK) OrElse (dialogRes = DialogResult.Cancel AndAlso currentProduct <> _activeSystem.Product AndAlso _activeSystem.Product = GlobalModule.ProductEnum.IMS) Then
            ' VRV is the default mode. IMS wins when both an IMS flag and ChangedLC are set,
            ' because of the order of the checks.
            Dim usedMode As GlobalModule.ProductEnum = GlobalModule.ProductEnum.VRV
            If dialog.RemovedIMS OrElse dialog.ChangedIMS Then
                usedMode = GlobalModule.ProductEnum.IMS
            ElseIf dialog.ChangedLC Then
                usedMode = GlobalModule.ProductEnum.LC
            End If
            ' Automatic wiring is switched off whenever the product changed, or the mode is IMS or
            ' LC.
            If currentProduct <> _activeSystem.Product OrElse usedMode <> GlobalModule.ProductEnum.VRV Then
                SetActiveSystemAutomaticWiringButton(False)
            End If

            Select Case usedMode
                Case GlobalModule.ProductEnum.IMS
                    ' Removing IMS resets all four pipe lengths to 0. It applies the newly
                    ' selected division and rebuilds through ChangedSystemType, with both
                    ' corrosion/ambient flags set to False.
                    If dialog.RemovedIMS Then
                        _activeSystem.ClearIMSSystem()
                        _activeSystem.AutomaticFarthestPipeLength = 0
                        _activeSystem.ManualMainPipeLength = 0
                        _activeSystem.ManualBranchngPipeLength = 0
                        _activeSystem.ManualIndoorUnitConnectPipeLength = 0
                        _activeSystem.SdoPage.Selection.Clear()
                        _activeSystem.SystemDivision = CType(dialog.SelectedSystemDivision, FixedSystemDivision)

                        Dim newSystemDivision = _activeSystem.SystemDivision
                        _sdoWrapper.ChangedSystemType(_activeDocument.ActiveSystem, dialog.SelectedSystemDivision, unitType, capacityCode, False, False)
                        '系統プロパティ変更用にメソッドを追加（2010/07/06）
                        _activeSystem.Drawing.RefreshControlWiringDecoration()
                        _sdoWrapper.SetRefreshFlg_All(True)
                        GlobalModule.GetInstanceCC(_activeSystem).RemoveTsAdrsItm(_activeSystem)
                    End If
                    ' A changed IMS combination needs risers removed, the combination redrawn,
                    ' pipes re-tubed and undo history cleared. Without an IMS change, only a
                    ' refresh runs.
                    If dialog.ChangedIMS Then
                        _activeSystem.Risers.RemoveRiserAll()
                        _sdoWrapper.DrawCombinationIMS()
                        _activeSystem.AutoTubing(False)
                        _activeSystem.SdoPage.UndoBuffers.Clear()
                        _sdoActivePage.Selection.Clear()

                        _sdoWrapper.SetRefreshFlg_All(True)
                        _sdoWrapper.AfterEditProcedure(True)
                        _activeSystem.Drawing.RefreshControlWiringDecoration()
                        GlobalModule.GetInstanceCC(_activeSystem).RemoveTsAdrsItm(_activeSystem)
                    Else
                        _sdoWrapper.SetRefreshFlg_All(True)
                        _sdoWrapper.AfterEditProcedure(False)
                    End If
                Case GlobalModule.ProductEnum.LC
                    If dialog.ChangedLC Then
                        ' The LC system is cleared first. The quotation dialog loop below runs
                        ' only for custom systems.
                        ClearLCSystem(dialog.SelectedSystemDivision, unitType, capacityCode)
                        If _activeSystem.IsCustom Then
                            ' Repeats the quotation dialog until a case exits. Retry falls through
                            ' and shows it again. Abort reopens the property dialog and loops
                            ' again only if that returns OK.
                            Do
                                'デフォルトの UserName, FloorName, RoolName をセットする。
                                Using lcDialog As New LC_QuotationDialog("", _root, _sdoWrapper, _activeDocument, LC_QuotationDialog.CustomCalleds.System)
                                lcDialog.StartPosition = FormStartPosition.CenterScreen

                                Select Case lcDialog.ShowDialog(Me)
                                    Case DialogResult.OK
                                        _sdoWrapper.InputMode = GlobalModule.InputModeTypes.Symbol
                                        _sdoWrapper.InputSubMode = GlobalModule.InputSubModeTypes.Yet
                                        _sdoActivePage.Selection.Clear()
                                        _sdoWrapper.DrawCombinationCustom()

                                        ' Auto-tubing runs only when the custom combination
                                        ' produced outdoor units.
                                        If _activeSystem.OutdoorUnits.Any() Then
                                            _activeSystem.AutoTubing(False)
                                        End If

                                        _activeSystem.SdoPage.UndoBuffers.Clear()
                                        _sdoWrapper.SetRefreshFlg_All(True)
                                        _sdoWrapper.AfterEditProcedure(False)
                                        _sdoActivePage.Draw()
                                        _systemC1DockingTab_SelectedTabChanged(Nothing, Nothing)
                                        Exit Do
                                    Case DialogResult.Cancel
                                        ' Cancelling the quotation keeps the cleared system with
                                        ' the new division, switched to Custom operation mode.
                                        _activeSystem.ClearIMSSystem()
                                        _activeSystem.SdoPage.Selection.Clear()
                                        _activeSystem.SystemDivision = CType(dialog.SelectedSystemDivision, FixedSystemDivision)

                                        Dim newSystemDivision = _activeSystem.SystemDivision
                                        _activeSystem.OperationMode = GlobalModule.OperationModeKeys.Custom
                                        Exit Do
                                    Case DialogResult.Abort
                                        ClearLCSystem(dialog.SelectedSystemDivision, unitType, capacityCode)
                                        dialog.StartPosition = FormStartPosition.CenterScreen
                                        dialog.DoModal(PropertyMode.System, _activeDocument, Nothing, Nothing)

                                        Dim dlogRes As DialogResult = dialog.ShowDialog(Me)
                                        ' Effectively true for Cancel or Abort, which exit the
                                        ' loop in Custom mode. OK continues the loop and shows the
                                        ' quotation dialog again.
                                        If (dlogRes <> DialogResult.OK) AndAlso ((dlogRes = DialogResult.Cancel) OrElse (dlogRes = DialogResult.Abort)) Then
                                            _activeSystem.OperationMode = GlobalModule.OperationModeKeys.Custom
                                            Exit Do
                                        End If
                                    Case DialogResult.Retry

                                    Case DialogResult.Ignore
                                        Exit Do
                                End Select
                                End Using
                            Loop
                            _systemC1DockingTab_SelectedTabChanged(Nothing, Nothing)
                        End If
                    End If
                Case GlobalModule.ProductEnum.VRV
                    ' DX接続方式が変更されている場合、DX接続可能なコイル型式を判定し、不可能な製品を室内機接続図から削除
                    If GlobalModule.SelectableDxRegion() AndAlso currentType <> _activeSystem.DxIfType Then
                        ' When the DX interface type changed in a region that allows the
                        ' selection, indoor units whose coil cannot connect under the new type are
                        ' deleted across every tubing system.
                        For Each ts As TubingSystem In _activeDocument.TubingSystems
                            ' The loop runs backwards so that RemoveAt(i) does not shift the
                            ' indexes still to be visited.
                            For i As Integer = ts.IndoorUnits.Count - 1 To 0 Step -1
                                Dim iu As IndoorUnit = ts.IndoorUnits.ItemAt(i)
                                If Not iu.Master(False).IsAbleDxCoil(ts.DxIfType, _activeDocument.Properties.SecondRegion, False) Then
                                    ' The unit's shape is taken off the drawing before the unit
                                    ' leaves the list, so no orphan shape remains.
                                    iu.Shape.OwnerCollection.Remove(iu.Shape, True)
                                    ts.IndoorUnits.RemoveAt(i)
                                End If
                            Next
                        Next
                    End If

                    ' Computed before ChangedSystemType updates the system, so the comparison is
                    ' against the old division key. The selection is cleared only when this is
                    ' True.
                    Dim changedSystemDivision As Boolean _
                    = (_activeDocument.ActiveSystem.SystemDivisionKey <> dialog.SelectedSystemDivision.Key)

                    _sdoWrapper.ChangedSystemType(
                        _activeDocument.ActiveSystem, dialog.SelectedSystemDivision, unitType, capacityCode,
                        _activeSystem.AntiCorrosion <> currentAntiCorrosion,
                        _activeSystem.IsHighAmbient <> currentHighAmbientIsOn)
                    _sdoWrapper.SetRefreshFlg_All(True)
                    _sdoWrapper.AfterEditProcedure(False)
                    _activeSystem.Drawing.RefreshControlWiringDecoration()
                    If changedSystemDivision Then
                        _sdoActivePage.Selection.Clear()
                    End If
                    _sdoActivePage.Draw()
            End Select

            ' The shared refresh for all three modes. It reconciles controller addresses against
            ' the controller captured at entry, then rebuilds the toolbox, floors and room lists.
            ConsistencyTsCCAdrs(selectedCentralController)

            SelectedToolBoxVisible()
            CreateFloors()
            CreateRoomLords()

            '---------------------------------------------------------------------------------------
            ' [マルチ変更（VRF⇒マルチ）]メニューアイテム使用可否制御
            '---------------------------------------------------------------------------------------
            Select Case _activeSystem.Product
                ' Auto tubing, clear pipe and the clipboard commands are enabled only for VRF and
                ' Simple products.
                Case GlobalModule.ProductEnum.VRF, GlobalModule.ProductEnum.Simple
                    ' Set from the product as it stands after the dialog, so switching to any
                    ' other product disables these five commands.
                    _autoTubeRibbonButton.Enabled = True
                    _clearPipeRibbonButton.Enabled = True
                    _cutRibbonButton.Enabled = True
                    _copyRibbonButton.Enabled = True
                    _pasteRibbonButton.Enabled = True
                Case Else
                    _autoTubeRibbonButton.Enabled = False
                    _clearPipeRibbonButton.Enabled = False
                    _cutRibbonButton.Enabled = False
                    _copyRibbonButton.Enabled = False
                    _pasteRibbonButton.Enabled = False
            End Select

        End If

        '20141126 Add 設計ボタン隠す
        If _activeSystem IsNot Nothing AndAlso _activeSystem.IsCustom Then
            _activeSystem.OperationMode = GlobalModule.OperationModeKeys.Custom
        End If
        ' The design button depends on isAllVRF. In simple mode the editors group stays hidden,
        ' whatever the dialog result.
        _designRibbonButton.Enabled = isAllVRF()
        If RootConstants.IsSimpleMode Then
            _editorsRibbonGroup.Visible = False
        End If
        If _activeSystem IsNot Nothing Then
            ' The SPC button is shown only for VRF systems.
            _spcRibbonButton.Visible = (_activeSystem.Product = GlobalModule.ProductEnum.VRF)
        End If
        ' The only disposal of the main dialog for the non-ventilator paths. It happens after the
        ' LC Abort case may have shown the same dialog again.
        dialog.Dispose()
    End Sub

#End Region

#Region "Protected Variables"

#End Region

End Class
