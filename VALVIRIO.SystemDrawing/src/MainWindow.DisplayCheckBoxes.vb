' Ribbon display check boxes in the main window are handled here, plus a routine that empties the
' active tubing system and switches its system division. Each handler writes its Checked value
' into a setting on _activeDocument.Properties, or into layer visibility, and then redraws through
' _sdoWrapper or the SDO pages. Every handler except the background-image one returns early while
' _loadDispOpt is True. ClearLCSystem exists only when ControlerV160 is not defined. It removes
' central-controller links, relay remote groups, units, risers and shapes in a fixed order before
' ChangedSystemType and the final redraw.
Option Strict Off


Imports C1.Win.C1Command
Imports C1.Win.C1Input
Imports C1.Win.C1Ribbon

Imports Belnedex.DrawingObjects

Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule


Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow


#If Not ControlerV160 Then
    ''' <summary>
    ''' Tears down the active system before its division changes. preUnitType and preCapacity are
    ''' not read here and only go to ChangedSystemType. Shapes are removed from SdoPage before each
    ''' unit collection is cleared, because after Clear the shapes can no longer be reached through
    ''' the units.
    ''' </summary>
    Private Sub ClearLCSystem(ByVal systemDivision As FixedSystemDivision, ByVal preUnitType As UnitTypeKeys, ByVal preCapacity As Decimal)
        Dim CC = GlobalModule.GetInstanceCC(_activeSystem)
        If CC IsNot Nothing Then
            ' The group test below only goes ahead when this key is greater than -1.
            Dim GroupKey = CC.GetThumbnailGroupKey(_activeSystem.Key)
            Dim Groups = CentralControl.GetThumbnailGroups()
            '該当化判定
            If GroupKey > -1 AndAlso Groups IsNot Nothing Then
                ' Keeps only the group's thumbnails whose SystemKey text equals the active
                ' system's key.
                Dim ThumbnailList = Groups(GroupKey).Items.Where(Function(thumbnail) thumbnail.SystemKey = _activeSystem.Key.ToString).ToList
                ' When the group holds more than one thumbnail (for example 3), only this system's
                ' thumbnail is reset within the group. When it is the sole member, the group's
                ' controllers are unlinked and removed instead.
                If ThumbnailList IsNot Nothing AndAlso ThumbnailList.First.Group.Items.Count > 1 Then
                    Groups.GroupReset(ThumbnailList.First, CC.ControllerImages)
                Else

                    ' Controllers whose pin lies left of AreaRect.X are unlinked from the
                    ' smart-compliant managers, from top to bottom by Pin.Y. A pin between
                    ' AreaRect.X and AreaRect.Right is in neither this list nor the right-hand
                    ' list.
                    Dim leftControllers = (From cci As CentralControllerImage In CC.ControllerImages Where cci.ImageShape.Pin.X < CC.AreaRect.X).ToList
                    For Each c As CentralControllerImage In From cci In leftControllers Order By cci.ImageShape.Pin.Y
                        CC.ControllerImages.RemoveThisTCCLinkFromSmartCompliantManagers(c.GroupKey, Groups, c)
                    Next

                    ' Controllers whose pin lies right of AreaRect.Right have their lines unset,
                    ' again from top to bottom. Both lists are copied with ToList before the loops
                    ' run.
                    Dim rightControllers = (From cci As CentralControllerImage In CC.ControllerImages Where cci.ImageShape.Pin.X > CC.AreaRect.Right).ToList
                    For Each c As CentralControllerImage In From cci In rightControllers Order By cci.ImageShape.Pin.Y
                        CC.ControllerImages.LineUnSetting(c.Key)
                    Next
                    ' The group's controllers are removed only after the left and right link
                    ' cleanup has finished.
                    CC.ControllerImages.RemoveControllers(GroupKey)
                End If
            End If
        End If

        '中継リモコンのクリア
        For Each groupNameItem In (From idu In _activeSystem.IndoorUnits
                                   Where idu.isDummy = False).GroupBy(
                                       Function(idu) idu.GroupName,
                                       Function(GroupName, a) New With {.GroupName = GroupName, .Group = a}).Select(Function(a) a.Group.First.GroupName)
            ' Units are grouped by GroupName and one name is taken per group. This means
            ' ResetGroupControl runs once for each distinct group among the non-dummy indoor
            ' units, not once per unit.
            _activeDocument.IndoorUnitGroups.ResetGroupControl(groupNameItem)
        Next
        _activeSystem.ClearTubingObjectsProc(False)

        '室外機図形の削除
        If _activeSystem.LargePACUnits IsNot Nothing AndAlso _activeSystem.LargePACUnits.Any() Then
            ' Only the SystemA entry's units have their shapes removed from the page, but the
            ' whole LargePACUnits collection is then cleared.
            For Each ou As OutdoorUnit In (From odu In _activeSystem.LargePACUnits(GlobalModule.LargePACSysPos.SystemA).Units Where odu.Shape IsNot Nothing)
                _activeSystem.SdoPage.Shapes.Remove(ou.Shape, True)
            Next
            _activeSystem.LargePACUnits.Clear()
        End If
        For Each ou As OutdoorUnit In (From odu In _activeSystem.OutdoorUnits Where odu.Shape IsNot Nothing)
            _activeSystem.SdoPage.Shapes.Remove(ou.Shape, True)
        Next
        _activeSystem.OutdoorUnits.Clear()
        _activeSystem.SetOutdoorUnit = Nothing
        ' The new division is set after the outdoor units are gone and before ChangedSystemType
        ' reads the system.
        _activeSystem.SystemDivision = systemDivision

        For Each idu In (From i In _activeSystem.IndoorUnits Where i.Shape IsNot Nothing)
            _activeSystem.SdoPage.Shapes.Remove(idu.Shape, True)
        Next
        _activeSystem.IndoorUnits.Clear()
        _activeSystem.Risers.RemoveRiserAll()

        _sdoWrapper.ChangedSystemType(_activeDocument.ActiveSystem, systemDivision, preUnitType, preCapacity, False, False)
        _activeSystem.Drawing.RefreshControlWiringDecoration()

        _sdoWrapper.SetRefreshFlg_All(True)
        ' The selection is cleared first, then the RemoveAll calls run, and AfterEditProcedure and
        ' Draw come last, so the page is redrawn only after every removal.
        _activeSystem.SdoPage.Selection.Clear()
        _activeSystem.SdoPage.Shapes.RemoveAll(3)
        _activeSystem.SdoPage.Shapes.RemoveAll(4)
        _activeSystem.SdoPage.Shapes.RemoveAll(5)
        _activeSystem.SdoPage.Shapes.RemoveAll(108)
        _sdoWrapper.AfterEditProcedure(False)
        _sdoActivePage.Draw()
        ' Rebuilds the central-control image for the whole document after the system has been
        ' emptied.
        CentralControlImage.RefreshImage(_activeDocument, Nothing)
    End Sub
#End If

    ''' <summary>
    ''' Shared pattern for the capacity-style options: store the flag, mark all drawings for
    ''' refresh, run AfterEditProcedure, then draw. While _loadDispOpt is True, setting Checked from
    ''' code does not write back to the document.
    ''' </summary>
    Private Sub _showEquivalentLengthRibbonCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles _showEquivalentLengthRibbonCheckBox.CheckedChanged
        If _loadDispOpt Then Exit Sub
        If _activeDocument Is Nothing Then Exit Sub
        _activeDocument.Properties.ShowEquivalentLength = _showEquivalentLengthRibbonCheckBox.Checked
        _sdoWrapper.SetRefreshFlg_All(True)
        _sdoWrapper.AfterEditProcedure(False)
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Same pattern, storing ShowCorrectedCapacity.
    ''' </summary>
    Private Sub _showCorrectedCapacitiesRibbonCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles _showCorrectedCapacitiesRibbonCheckBox.CheckedChanged
        If _loadDispOpt Then Exit Sub
        If _activeDocument Is Nothing Then Exit Sub
        _activeDocument.Properties.ShowCorrectedCapacity = _showCorrectedCapacitiesRibbonCheckBox.Checked
        _sdoWrapper.SetRefreshFlg_All(True)
        _sdoWrapper.AfterEditProcedure(False)
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Same pattern, storing ShowRatedCapacity.
    ''' </summary>
    Private Sub _showRatedCapacitiesRibbonCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles _showRatedCapacitiesRibbonCheckBox.CheckedChanged
        If _loadDispOpt Then Exit Sub
        If _activeDocument Is Nothing Then Exit Sub
        _activeDocument.Properties.ShowRatedCapacity = _showRatedCapacitiesRibbonCheckBox.Checked
        _sdoWrapper.SetRefreshFlg_All(True)
        _sdoWrapper.AfterEditProcedure(False)
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Same pattern, storing ShowCapabillities.
    ''' </summary>
    Private Sub _showCapabilitiesRibbonCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles _showCapabilitiesRibbonCheckBox.CheckedChanged
        If _loadDispOpt Then Exit Sub
        If _activeDocument Is Nothing Then Exit Sub
        _activeDocument.Properties.ShowCapabillities = _showCapabilitiesRibbonCheckBox.Checked
        _sdoWrapper.SetRefreshFlg_All(True)
        _sdoWrapper.AfterEditProcedure(False)
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Same pattern, storing ShowRquiredCapacity.
    ''' </summary>
    Private Sub _showRequiredCapacitiesRibbonCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles _showRequiredCapacitiesRibbonCheckBox.CheckedChanged
        If _loadDispOpt Then Exit Sub
        If _activeDocument Is Nothing Then Exit Sub
        _activeDocument.Properties.ShowRquiredCapacity = _showRequiredCapacitiesRibbonCheckBox.Checked
        _sdoWrapper.SetRefreshFlg_All(True)
        _sdoWrapper.AfterEditProcedure(False)
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Refreshes only the active system's information layer instead of doing a full refresh, so an
    ''' active system is required as well as a document.
    ''' </summary>
    Private Sub _showSensibleCheck_CheckedChanged(sender As Object, e As EventArgs) Handles _showSensibleCheck.CheckedChanged
        If _loadDispOpt Then Exit Sub
        If _activeDocument Is Nothing OrElse _activeSystem Is Nothing Then Exit Sub
        _activeDocument.Properties.ShowSensible = _showSensibleCheck.Checked
        _activeSystem.Drawing.RefreshInformationLayer(False, False)
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Sets grid layers 255 and 105 on every tubing system. When IsSelCentralControl is True, both
    ''' layers are hidden whatever the check box state is.
    ''' </summary>
    Private Sub _showGridLinesRibbonCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles _showGridLinesRibbonCheckBox.CheckedChanged
        If _loadDispOpt Then Exit Sub
        If _activeDocument Is Nothing OrElse _activeDocument.Properties Is Nothing Then Exit Sub
        '全てのセクションに配線図を表示
        For Each System As TubingSystem In _activeDocument.TubingSystems
            If IsSelCentralControl() Then
                System.SdoPage.Layers(255).Visible = False
                System.SdoPage.Layers(105).Visible = False
            Else
                If _showGridLinesRibbonCheckBox.Checked Then
                    System.SdoPage.Layers(255).Visible = True
                    System.SdoPage.Layers(105).Visible = True
                Else
                    System.SdoPage.Layers(255).Visible = False
                    System.SdoPage.Layers(105).Visible = False
                End If
            End If
            System.SdoPage.Draw()
        Next
        ' Calling this with a Nothing sender reapplies layer visibility without changing the
        ' stored ShowGrid setting.
        If sender IsNot Nothing Then
            _activeDocument.Properties.ShowGrid = _showGridLinesRibbonCheckBox.Checked
        End If
    End Sub

    ''' <summary>
    ''' Has no _loadDispOpt guard and stores no document property, so it only changes layer
    ''' visibility. Systems whose Text is "Ventilators" or "ERV" are skipped.
    ''' </summary>
    Private Sub _showBackgroundImagesRibbonCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles _showBackgroundImagesRibbonCheckBox.CheckedChanged
        If _activeDocument Is Nothing Then Exit Sub
        For Each System As TubingSystem In _activeDocument.TubingSystems
            If "Ventilators".Equals(System.Text) OrElse "ERV".Equals(System.Text) Then Continue For
            ' In multi-unit floor mode, each floor has its own background layer, derived by
            ' ConvertToFloorLayerKey from 500 and the floor key. At most the active floor's layer
            ' is made visible. Otherwise the single layer 500 is used.
            If System.Floors.Any AndAlso System.FloorStructure = GlobalModule.FloorStructureKey.MultiUnit Then
                'フロアモードの場合のの処理 複数背景画像対応
                For Each Floor As Floor In System.Floors
                    If _showBackgroundImagesRibbonCheckBox.Checked AndAlso Floor.Equals(System.ActiveFloor) Then
                        '背景画像が見える場合
                        System.SdoPage.Layers(System.ConvertToFloorLayerKey(500, Floor.Key)).Visible = True
                    Else
                        '背景画像が見えない場合
                        System.SdoPage.Layers(System.ConvertToFloorLayerKey(500, Floor.Key)).Visible = False
                    End If
                Next
            Else
                '通常の処理
                If _showBackgroundImagesRibbonCheckBox.Checked Then
                    '背景画像が見える場合
                    System.SdoPage.Layers(500).Visible = True
                Else
                    '背景画像が見えない場合
                    System.SdoPage.Layers(500).Visible = False
                End If
            End If
            System.SdoPage.Draw()
        Next
    End Sub

    ''' <summary>
    ''' Same information-layer refresh as the sensible option, storing ShowBranchName.
    ''' </summary>
    Private Sub viewBranchNameChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _showBranchNameCheck.CheckedChanged
        If _loadDispOpt Then Exit Sub
        If _activeDocument Is Nothing OrElse _activeSystem Is Nothing Then Exit Sub
        _activeDocument.Properties.ShowBranchName = _showBranchNameCheck.Checked
        _activeSystem.Drawing.RefreshInformationLayer(False, False)
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Same information-layer refresh, storing ShowPipeLength.
    ''' </summary>
    Private Sub viewPipeLengthChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _showPipeLengthCheck.CheckedChanged
        If _loadDispOpt Then Exit Sub
        If _activeDocument Is Nothing OrElse _activeSystem Is Nothing Then Exit Sub
        _activeDocument.Properties.ShowPipeLength = _showPipeLengthCheck.Checked
        _activeSystem.Drawing.RefreshInformationLayer(False, False)
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' The view is switched on every tubing system, but only the active page is drawn afterwards.
    ''' </summary>
    Private Sub topViewChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _topViewCheck.CheckedChanged
        If _loadDispOpt Then Exit Sub
        If _activeDocument Is Nothing OrElse _activeSystem Is Nothing Then Exit Sub
        _activeDocument.Properties.ShowTopView = _topViewCheck.Checked
        For Each System As TubingSystem In _activeDocument.TubingSystems
            _sdoWrapper.ChangedUnitView(System)
        Next
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Only the active system's control-wiring decoration is rebuilt for this option.
    ''' </summary>
    Private Sub _showWiringBetweenOUs_CheckedChanged(sender As Object, e As EventArgs) Handles _showWiringBetweenOUs.CheckedChanged
        If _loadDispOpt Then Exit Sub
        If _activeDocument Is Nothing OrElse _activeSystem Is Nothing Then Exit Sub
        _activeDocument.Properties.ShowBetweenOudWire = _showWiringBetweenOUs.Checked
        _activeSystem.Drawing.RefreshControlWiringDecoration()
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Refreshes the system information first and then reloads the error list.
    ''' </summary>
    Private Sub _activeSystem_ErrorListChanged() Handles _activeSystem.ErrorListChanged
        Me.RefreshSystemInformation(True)
        Me.ReloadErrorList()
    End Sub

#Region " Windows フォーム デザイナで生成されたコード "


#End Region

    ''' <summary>
    ''' Because this field is declared WithEvents, assigning a new system moves the ErrorListChanged
    ''' handler above onto that system. The handlers check it for Nothing before use.
    ''' </summary>
    Protected WithEvents _activeSystem As VALVIRIO.SystemDrawing.Model.TubingSystem




End Class
