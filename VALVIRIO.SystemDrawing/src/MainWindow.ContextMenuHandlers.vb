' Runs the main window's context-menu commands on the active drawing page. Each handler reads the
' current shape selection on _sdoActivePage and finds the model object behind a shape. It gets
' that object from the shape's Tag, or for some text shapes from a Comment's OwnerObject, and
' hands it to a model helper such as AutoTubing, CentralControl or the active system's Risers
' collection. After a change, handlers set refresh flags on _sdoWrapper, call AfterEditProcedure,
' and then redraw the page or refresh controller images, so post-processing always runs before
' painting. The TCC link handlers share one pattern: copy the selection into a new
' SdoShapeCollection, call a CentralControl method, then refresh flags and images.
Option Strict On

Imports System.IO
Imports System.Drawing.Printing
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports Belnedex.Win.Drawing
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.ExBook.EC

Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

#Region "Fields"

#End Region

#Region "Control Event Handlers"
    ''' <summary>
    ''' Opens the accessory dialog for the first selected shape that resolves to an
    ''' ObjectTypeKeys.電磁弁 or ObjectTypeKeys.シャットオフバルブ object. The dialog gets the object, its
    ''' Master, and the active system's answer to NeedCheckEN378Safety for the object's Room.
    ''' </summary>
    Private Sub _fssvACCMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _fssvACCMenu.Click

        Dim flowSelector As FlowSelector
        Dim dialog As UnitAccessorieDialog = Nothing
        Dim selectedShape As SdoShape = Nothing
        Dim Obj As Object = Nothing

        ' Image shapes carry the model object directly in Tag, while text shapes carry a Comment
        ' whose OwnerObject is the object. Exit For ends the scan at the first match, so with
        ' several valves selected only the earliest one in selection order is edited.
        For Each shape As SdoShape In Me._sdoActivePage.Selection

            If shape.ShapeType = SdoShapeTypes.イメージ Then
                Obj = shape.Tag
            ElseIf shape.ShapeType = SdoShapeTypes.テキスト Then
                Dim heat As Comment = CType(shape.Tag, Comment)

                If heat IsNot Nothing AndAlso heat.OwnerObject IsNot Nothing Then
                    Obj = heat.OwnerObject
                End If
            End If

            If GetObjectType(Obj) = ObjectTypeKeys.電磁弁 Then

                selectedShape = shape
                flowSelector = CType(Obj, FlowSelector)

                System.Diagnostics.Debug.Print("<_fssvACCMenu_Click>:" + flowSelector.Room.ToString + ":" + flowSelector.Master.ToString) 'EMLX-967
                ' The dialog is only built here; it is shown after the loop, so selectedShape and
                ' dialog must be set together for the refresh below to target the right shape.
                dialog = New UnitAccessorieDialog(CType(Me._root, IDialogArgs), flowSelector, flowSelector.Master, Me._activeSystem.NeedCheckEN378Safety(flowSelector.Room))
                Exit For

            ElseIf GetObjectType(Obj) = ObjectTypeKeys.シャットオフバルブ Then

                selectedShape = shape
                Dim shutoffVavle As ShutoffValve = CType(Obj, ShutoffValve)

                dialog = New UnitAccessorieDialog(CType(Me._root, IDialogArgs), shutoffVavle, shutoffVavle.Master, Me._activeSystem.NeedCheckEN378Safety(shutoffVavle.Room))
                Exit For
            End If
        Next

        ' When no selected shape matched either type, dialog stays Nothing and the handler does
        ' nothing.
        If dialog Is Nothing = False Then
            dialog.StartPosition = FormStartPosition.CenterParent
            If dialog.ShowDialog(CType(Me._root.MainWindow, Windows.Forms.IWin32Window)) = DialogResult.OK Then
                ' The accessory grid is refreshed after every OK result. Result and error-list
                ' recalculation and the page redraw follow only when isR32VRF is True.
                AccessoriesCreator.RefreshSystemInformation(Me._activeSystem, Me._root.MainWindow._accessoriesFlexGrid, selectedShape)

                If Me._activeSystem.isR32VRF = True Then
                    Me._sdoWrapper.SetRefreshFlg_Result(True)

                    Me._sdoWrapper.SetRefreshFlg_ErrorList(True)

                    Me._sdoWrapper.AfterEditProcedure(False)

                    Me._sdoActivePage.Draw()
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Execute delete downstream pipes of selected flow selector / header joint. 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DeleteDownstreamPipesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deleteDownstreamPipesToolStripMenuItem.Click
        ' With no active system or an empty selection the handler returns before the cursor is
        ' changed, so there is nothing to restore.
        If Me._activeSystem Is Nothing Then Return
        If Me._activeSystem.SdoPage.Shapes.Selection.Count < 1 Then Return

        Dim autoTubing As AutoTubing = New AutoTubing(Me._activeSystem)
        Me.Cursor = Cursors.WaitCursor

        ' Only the first selected ヘッダー or 電磁弁 shape is processed, and every other object type is
        ' skipped. The undo clear and the refreshes after the loop run even when no shape matched.
        For Each shape As SdoShape In Me._sdoActivePage.Shapes.Selection
            Dim objectType As ObjectTypeKeys = GlobalModule.GetObjectType(shape.Tag)

            Select Case objectType
                Case ObjectTypeKeys.ヘッダー
                    autoTubing.DeleteHeaderDownstreamPipes(CType(shape.Tag, HeaderJoint))
                    Exit For
                Case ObjectTypeKeys.電磁弁
                    autoTubing.DeleteFlowSelectorDownstreamPipes(CType(shape.Tag, FlowSelector))
                    Exit For
            End Select
        Next

        ' The page's undo history is discarded after this command, so earlier edits can no longer
        ' be undone once downstream pipes are deleted.
        Me._sdoActivePage.UndoBuffers.Clear()
        Me._sdoActivePage.Selection.Clear()

        ' Refresh all flags and Perform post-processing after executing the command
        Me._sdoWrapper.SetRefreshFlg_All(True)
        Me._sdoWrapper.AfterEditProcedure(False)
        Me._activeSystem?.Drawing.RefreshFreeEffect()
        Me._sdoActivePage.Draw()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Execute auto tubing for header branch.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _autoTubingForHeaderBranchMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _autoTubingForHeaderBranchMenuItem.Click

        'AutoTubing
        Dim autoTubing As AutoTubing = New AutoTubing(Me._activeSystem)

        Me.Cursor = Cursors.WaitCursor

        ' HeaderJointAutoTubing reports whether tubing was done. Undo clearing, selection
        ' clearing, post-processing and redraw happen only on True, and the wait cursor is reset
        ' either way.
        If autoTubing.HeaderJointAutoTubing Then

            Me._sdoActivePage.UndoBuffers.Clear()
            Me._sdoActivePage.Selection.Clear()

            ' Refresh all flags and Perform post-processing after executing the command
            Me._sdoWrapper.SetRefreshFlg_All(True)
            Me._sdoWrapper.AfterEditProcedure(False)
            Me._activeSystem?.Drawing.RefreshFreeEffect()
            Me._sdoActivePage.Draw()
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Execute auto tubing of multi flow selector
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>EMLX-612
    ''' Display tubing UI with auto tubing if auto tubing is executed</remarks>
    Private Sub _autoTubingForMultiFlowSelectorMenuItem_Click(sender As Object, e As EventArgs) Handles _autoTubingForMultiFlowSelectorMenuItem.Click
        'AutoTubing
        Dim autoTubing As AutoTubing = New AutoTubing(Me._activeSystem)

        Me.Cursor = Cursors.WaitCursor

        ' Follows the same sequence as the header branch command, but driven by
        ' FlowSelectorAutoTubing; a False result leaves the page and undo history untouched.
        If autoTubing.FlowSelectorAutoTubing Then

            Me._sdoActivePage.UndoBuffers.Clear()
            Me._sdoActivePage.Selection.Clear()

            ' Refresh all flags and Perform post-processing after executing the command
            Me._sdoWrapper.SetRefreshFlg_All(True)
            Me._sdoWrapper.AfterEditProcedure(False)
            Me._activeSystem?.Drawing.RefreshFreeEffect()
            Me._sdoActivePage.Draw()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Assigns a control wiring group key, passing False to SetControlWiringGroupKey. Only the
    ''' error list is flagged for refresh, not the results, before post-processing.
    ''' </summary>
    Private Sub _setGroupControlMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _setGroupControlMenuItem.Click

        If Me._activeSystem IsNot Nothing Then

            Me._activeSystem.SetControlWiringGroupKey(False)

            ' Refresh all flags and Perform post-processing after executing the command
            Me._sdoWrapper.SetRefreshFlg_ErrorList(True)
            Me._sdoWrapper.AfterEditProcedure(False)

            ' Refresh the view
            Me._activeSystem.SdoPage.Selection.Clear()
            Me._sdoActivePage.Draw()
        End If

    End Sub

    ''' <summary>
    ''' Releases the control wiring group through ResetControlWiringGroupKey. Unlike the set
    ''' command, the current selection is kept when the page is redrawn.
    ''' </summary>
    Private Sub _releaseGroupControlMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _releaseGroupControlMenuItem.Click

        If Me._activeSystem IsNot Nothing Then
            Me._activeSystem.ResetControlWiringGroupKey()

            ' Refresh all flags and Perform post-processing after executing the command
            Me._sdoWrapper.SetRefreshFlg_ErrorList(True)
            Me._sdoWrapper.AfterEditProcedure(False)

            ' Refresh the view
            Me._sdoActivePage.Draw()
        End If

    End Sub

    ''' <summary>
    ''' _propertyType decides whether the property window opens. For an outdoor unit it opens only
    ''' when CheckLargePACOu(Nothing) returns True, and property types not listed here do nothing.
    ''' </summary>
    Private Sub _propertyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _propertyMenuItem.Click

        Select Case _propertyType
            Case propertyWindow.OutdoorUnit
                Dim errorCls As TubingSystemErrorCheck = Me._activeSystem.ErrorCheckClass
                If errorCls.CheckLargePACOu(Nothing) Then
                    Me._sdoWrapper.ShowProperty(Nothing, Nothing)
                End If
            Case propertyWindow.IndoorUnit, propertyWindow.Ventilator, propertyWindow.BranchSeries
                Me._sdoWrapper.ShowProperty(Nothing, Nothing)
        End Select

    End Sub
    ''' <summary>
    ''' Show Dx Kit Detail Window  
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _dxDetailStripMenuItem_Click(sender As Object, e As EventArgs) Handles _dxDetailStripMenuItem.Click

        ' Requires exactly one selected shape whose Tag is an IndoorUnit. The detail dialog opens
        ' only for units with IsDxKit set.
        If _sdoActivePage.Selection.Count = 1 AndAlso _sdoActivePage.Selection.ElementAtOrDefault(0).Tag IsNot Nothing AndAlso TypeOf (_sdoActivePage.Selection.ElementAtOrDefault(0).Tag) Is IndoorUnit Then
            Dim iu As IndoorUnit = CType(_sdoActivePage.Selection.ElementAtOrDefault(0).Tag, IndoorUnit)
            If iu.IsDxKit Then
                '================EMLX-1243================
                Dim dx As New DxKitProperty3(iu, _activeDocument)
                '================EMLX-1243================
                If dx.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' After OK the system's error check reruns before the kit list grid is
                    ' rebuilt, so the grid reflects the updated check results.
                    _activeSystem.ErrorCheck()
                    KitListCreator.RefreshSystemInformation(_activeSystem, Me._kitListFlexGrid)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Change the ventilation state of LeakDetectorIF
    ''' </summary>
    ''' <param name="hasVenti"></param>
    ''' <remarks></remarks>
    Private Sub changeVentilation(ByVal hasVenti As Boolean)

        ' Sets HasVentilation on the first LeakDetectorIF found in the selection and leaves any
        ' later ones unchanged. A detector is matched either directly from a shape's Tag or
        ' through a text Comment whose OwnerObject is a detector.
        Dim leakDetectorIF As LeakDetectorIF = Nothing

        For Each shape As SdoShape In Me._sdoActivePage.Selection

            Select Case GlobalModule.GetObjectType(shape.Tag)
                Case ObjectTypeKeys.LEAKDETECTORIF
                    leakDetectorIF = CType(shape.Tag, LeakDetectorIF)
                    Exit For

                Case ObjectTypeKeys.テキスト
                    ' TryCast yields Nothing for text shapes whose Tag is not a Comment, so such
                    ' shapes are skipped and the scan moves on to the next shape.
                    Dim heat As Comment = TryCast(shape.Tag, Comment)

                    If heat IsNot Nothing AndAlso GlobalModule.GetObjectType(heat.OwnerObject) = ObjectTypeKeys.LEAKDETECTORIF Then
                        leakDetectorIF = CType(heat.OwnerObject, LeakDetectorIF)
                        Exit For
                    End If
                ' Other object types fall through here and the loop continues.
                Case Else

            End Select
        Next

        ' With no detector found, no flags are set and the page is not redrawn.
        If leakDetectorIF Is Nothing = False Then
            leakDetectorIF.HasVentilation = hasVenti

            ' Refresh all flags and Perform post-processing after executing the command
            Me._sdoWrapper.SetRefreshFlg_Result(True)
            Me._sdoWrapper.SetRefreshFlg_ErrorList(True)
            Me._sdoWrapper.AfterEditProcedure(False)

            Me._sdoActivePage.Draw()

        End If

    End Sub

    Private Sub _addVentilationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles _addVentilationToolStripMenuItem.Click
        ' Thin wrapper so the add menu item shares the lookup and refresh logic with the remove
        ' item.
        changeVentilation(True)
    End Sub

    Private Sub _removeVentilationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles _removeVentilationToolStripMenuItem.Click
        changeVentilation(False)
    End Sub
    ''' <summary>
    ''' Address setting for TCC link.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>EMLX-475</remarks>
    Private Sub _addressSettingMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _addressSettingMenuItem.Click
        ' The Using block disposes the dialog on every path. central.MouseDoubleClick reads the
        ' selection into the dialog and returns whether it should be shown at all.
        Using dialog As New AddressSettingDialog(Me._root)
            Dim central As CentralControl = CentralControl.GetInstance(Me._activeSystem)

            If central.MouseDoubleClick(Me._sdoActivePage.Selection, CType(dialog, IAddressSettingDialog)) Then

                ' Controller images are refreshed only when the dialog returns OK and
                ' isSystemAddressInput is set.
                If dialog.ShowDialog(CType(Me._root.MainWindow, Windows.Forms.IWin32Window)) = DialogResult.OK AndAlso dialog.isSystemAddressInput Then

                    ' Refresh image
                    CentralControlImage.RefreshImage(Me._activeSystem.Document, Nothing)

                End If
            End If
        End Using
    End Sub
    Private Sub _makeTCCLinkMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _makeTCCLinkMenuItem.Click
        ' The cursor in effect on entry is saved so the Finally block restores it, even if
        ' CentralControl throws.
        Dim currentCursor As Cursor = Windows.Forms.Cursor.Current

        Try
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

            ' The selection is copied into a new collection, so CentralControl works on a
            ' collection separate from the page's live Selection.
            Dim newShapeCol As New SdoShapeCollection(Nothing)

            For Each shape As SdoShape In Me._sdoActivePage.Selection
                newShapeCol.Add(shape)
            Next

            Dim central As CentralControl = CentralControl.GetInstance(Me._activeSystem)

            central.ThumbnailImageGroupSet(newShapeCol)

            ' Refresh all flags and Perform post-processing after executing the command
            Me._sdoWrapper.SetRefreshFlg_ErrorList(True)
            ' The TCC link handlers pass True to AfterEditProcedure, where the tubing, ventilation
            ' and group handlers pass False.
            Me._sdoWrapper.AfterEditProcedure(True)

            ' Refresh image
            CentralControlImage.RefreshImage(Me._activeDocument, Nothing)

        Finally
            Windows.Forms.Cursor.Current = currentCursor
        End Try
    End Sub

    ''' <summary>
    ''' Runs without the wait cursor or Try/Finally. After the removal it also redraws wiring
    ''' decoration on specific tubing systems before refreshing controller images.
    ''' </summary>
    Private Sub _removeThisTCCLinkFromSmartCompliantManagersMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _removeThisTCCLinkFromSmartCompliantManagersMenuItem.Click
        Dim newShapeCol As New SdoShapeCollection(Nothing)

        For Each shape As SdoShape In Me._sdoActivePage.Selection
            newShapeCol.Add(shape)
        Next

        Dim central As CentralControl = CentralControl.GetInstance(Me._activeSystem)

        central.RemoveThisTCCLinkFromSmartCompliantManagers(newShapeCol)

        ' Refresh all flags and Perform post-processing after executing the command
        Me._sdoWrapper.SetRefreshFlg_ErrorList(True)
        Me._sdoWrapper.AfterEditProcedure(True)

        ' The match is an exact, case-sensitive comparison of each system's Text against
        ' "Ventilators" and "ERV"; other systems keep their current decoration.
        Dim rsystems As IEnumerable(Of TubingSystem) = _activeDocument.TubingSystems _
                .Where(Function(ts As TubingSystem) ts.Text = "Ventilators" OrElse ts.Text = "ERV")

        For Each system As TubingSystem In rsystems
            system.DrawWiringDecoration(False)
        Next

        ' Refresh image
        CentralControlImage.RefreshImage(Me._activeDocument, Nothing)
    End Sub

    ''' <summary>
    ''' Passes the selected shapes to ThumbnailImageGroupReset ordered by descending Pin.X. For
    ''' example, shapes at X 10, 30 and 20 are passed as 30, 20, 10.
    ''' </summary>
    Private Sub _removeSystemFromTCCLinkMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _removeSystemFromTCCLinkMenuItem.Click
        Dim currentCursor As Cursor = Windows.Forms.Cursor.Current

        Try
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

            ' The SortedList is keyed by Pin.X, so two selected shapes with the same X make Add
            ' throw, because SortedList keys must be unique; the Finally block still restores the
            ' cursor.
            Dim newOrderSortShapeSorted As New SortedList(Of Double, SdoShape)

            For Each shape As SdoShape In Me._sdoActivePage.Selection
                newOrderSortShapeSorted.Add(shape.Pin.X, shape)
            Next

            Dim newOrderShape As New SdoShapeCollection(Nothing)

            ' Walking the ascending SortedList from its last index to 0 produces the right-to-left
            ' order.
            For i As Integer = newOrderSortShapeSorted.Count - 1 To 0 Step -1
                newOrderShape.Add(newOrderSortShapeSorted.Values(i))
            Next

            Dim central As CentralControl = CentralControl.GetInstance(Me._activeSystem)

            central.ThumbnailImageGroupReset(newOrderShape)

            ' Refresh all flags and Perform post-processing after executing the command
            Me._sdoWrapper.SetRefreshFlg_ErrorList(True)
            Me._sdoWrapper.AfterEditProcedure(True)

            ' Refresh image
            CentralControlImage.RefreshImage(Me._activeDocument, Nothing)

        Finally
            Windows.Forms.Cursor.Current = currentCursor
        End Try
    End Sub

    Private Sub _removeSoftwareMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _removeSoftwareMenuItem.Click
    End Sub

    ''' <summary>
    ''' Joins the selected shapes with RS485 through CentralControl. The page is then redrawn
    ''' instead of calling CentralControlImage.RefreshImage.
    ''' </summary>
    Private Sub _joinWithRS485MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _joinWithRS485MenuItem.Click
        Dim newShapeCol As New SdoShapeCollection(Nothing)

        For Each shape As SdoShape In Me._sdoActivePage.Selection
            newShapeCol.Add(shape)
        Next

        Dim central As CentralControl = CentralControl.GetInstance(Me._activeSystem)

        central.JoinWithRS485(newShapeCol)

        ' Refresh all flags and Perform post-processing after executing the command
        Me._sdoWrapper.SetRefreshFlg_ErrorList(True)
        Me._sdoWrapper.AfterEditProcedure(True)

        'Bug #7257
        Me._sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Uses the same copy, call, refresh pattern as the other TCC link handlers, calling
    ''' RemoveFromTCCLink1Left.
    ''' </summary>
    Private Sub _removeFromTCCLink1LeftMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _removeFromTCCLink1LeftMenuItem.Click
        Dim currentCursor As Cursor = Windows.Forms.Cursor.Current

        Try
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

            Dim newShapeCol As New SdoShapeCollection(Nothing)

            For Each shape As SdoShape In Me._sdoActivePage.Selection
                newShapeCol.Add(shape)
            Next

            Dim central As CentralControl = CentralControl.GetInstance(Me._activeSystem)

            central.RemoveFromTCCLink1Left(newShapeCol)

            ' Refresh all flags and Perform post-processing after executing the command
            Me._sdoWrapper.SetRefreshFlg_ErrorList(True)
            Me._sdoWrapper.AfterEditProcedure(True)

            ' Refresh image
            CentralControlImage.RefreshImage(Me._activeDocument, Nothing)

        Finally
            Windows.Forms.Cursor.Current = currentCursor
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the left-side removal but calls RemoveFromTCCLink2Right.
    ''' </summary>
    Private Sub _removeFromTCCLink2RightMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _removeFromTCCLink2RightMenuItem.Click
        Dim currentCursor As Cursor = Windows.Forms.Cursor.Current

        Try
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

            Dim newShapeCol As New SdoShapeCollection(Nothing)

            For Each shape As SdoShape In Me._sdoActivePage.Selection
                newShapeCol.Add(shape)
            Next

            Dim central As CentralControl = CentralControl.GetInstance(Me._activeSystem)

            central.RemoveFromTCCLink2Right(newShapeCol)

            ' Refresh all flags and Perform post-processing after executing the command
            Me._sdoWrapper.SetRefreshFlg_ErrorList(True)
            Me._sdoWrapper.AfterEditProcedure(True)

            ' Refresh image
            CentralControlImage.RefreshImage(Me._activeDocument, Nothing)

        Finally
            Windows.Forms.Cursor.Current = currentCursor
        End Try
    End Sub

    ''' <summary>
    ''' Setting Relay IF address
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>EMLX-1023</remarks>
    Private Sub _settingOfRelayIFAddressToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles _settingOfRelayIFAddressToolStripMenuItem.Click

        Dim central As CentralControl = CentralControl.GetInstance(Me._activeSystem)
        ' The controller image is looked up by the Pin position of the first selected shape, and
        ' the dialog opens only if an image is found there.
        Dim image As CentralControllerImage = central.ControllerImages.SearchControllerSdoPoint(Me._sdoActivePage.Selection.ElementAtOrDefault(0).Pin)

        If image Is Nothing = False Then
            Using dialog As RelayInterfaceDialog = New RelayInterfaceDialog(image)
                ' The dialog is shown modally without an owner, and its result is not checked.
                dialog.ShowDialog()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Deletes the first selected 立ち管 shape together with its floor links. A linked neighbour of
    ''' type Middle is kept: the upper one becomes Rise and the lower one becomes Descent, with the
    ''' link back cleared. Any other neighbour is removed. For example, if the upper neighbour is
    ''' Middle and the lower is Descent, the upper survives as Rise while the lower and the selected
    ''' riser are removed.
    ''' </summary>
    Private Sub _deleteRiserMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteRiserToolStripMenuItem.Click
        For Each shape As SdoShape In Me._sdoWrapper.ActivePage.Selection

            Dim riser As Riser = TryCast(shape.Tag, Riser)
            Dim objectType As ObjectTypeKeys = GlobalModule.GetObjectType(shape.Tag)

            If objectType = ObjectTypeKeys.立ち管 Then
                ' One undo buffer collects every removal made below. It is added to the page only
                ' after all of them, so a single undo restores the whole deletion.
                Dim undo As SdoUndoBuffer = Me._sdoActivePage.UndoBuffers.Create()
                Dim currentCursor As Cursor

                currentCursor = Cursor.Current
                Cursor.Current = Cursors.WaitCursor

                ' A key of 0 means no linked riser; only positive keys are looked up in Risers.
                If riser.UpperFloorRiserKey > 0 Then
                    Dim upperFloorRiser As Riser = Me._activeSystem.Risers(riser.UpperFloorRiserKey)

                    If upperFloorRiser.Type = RISER_TYPE_ENUM.Middle Then
                        upperFloorRiser.Type = RISER_TYPE_ENUM.Rise
                        upperFloorRiser.LowerFloorRiserKey = 0
                    Else
                        upperFloorRiser.LowerFloorRiserKey = 0
                        riser.UpperFloorRiserKey = 0
                        Me._activeSystem.Risers.RemoveRiser(upperFloorRiser, undo)

                    End If
                End If

                If riser.LowerFloorRiserKey > 0 Then
                    Dim lowerFloorRiser As Riser = Me._activeSystem.Risers(riser.LowerFloorRiserKey)

                    If lowerFloorRiser.Type = RISER_TYPE_ENUM.Middle Then
                        lowerFloorRiser.Type = RISER_TYPE_ENUM.Descent
                        lowerFloorRiser.UpperFloorRiserKey = 0
                    Else
                        lowerFloorRiser.UpperFloorRiserKey = 0
                        riser.LowerFloorRiserKey = 0
                        Me._activeSystem.Risers.RemoveRiser(lowerFloorRiser, undo)
                    End If
                End If

                'Delete riser
                Me._activeSystem.Risers.RemoveRiser(riser, undo)

                Me._sdoActivePage.UndoBuffers.Add(undo)

                ' Refresh all flags and Perform post-processing after executing the command
                Me._sdoWrapper.SetRefreshFlg_All(True)
                Me._sdoWrapper.AfterEditProcedure(True)

                Me._sdoActivePage.Draw()

                Cursor.Current = currentCursor

                ' Return stops after the first riser, so other selected risers are left as they
                ' are.
                Return

            End If

        Next
    End Sub
    ''' <summary>
    ''' Delete a up riser
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>EMLX-1020</remarks>
    Private Sub _deleteUpRiserMenuItem_Click(sender As Object, e As EventArgs) Handles _deleteUpRiserToolStripMenuItem.Click

        ' Deletes only the upper part of the first selected 立ち管: the upper neighbour is handled as
        ' in the full delete, and the lower link is never touched. The selected riser itself is
        ' removed unless it is Middle.
        For Each shape As SdoShape In Me._sdoWrapper.ActivePage.Selection
            Dim riser As Riser = TryCast(shape.Tag, Riser)
            Dim objectType As ObjectTypeKeys = GlobalModule.GetObjectType(shape.Tag)

            If objectType = ObjectTypeKeys.立ち管 Then
                Dim undo As SdoUndoBuffer = Me._sdoActivePage.UndoBuffers.Create()
                Dim currentCursor As Cursor

                currentCursor = Cursor.Current
                Cursor.Current = Cursors.WaitCursor

                If riser.UpperFloorRiserKey > 0 Then
                    Dim upperFloorRiser As Riser = Me._activeSystem.Risers(riser.UpperFloorRiserKey)

                    If upperFloorRiser.Type = RISER_TYPE_ENUM.Middle Then
                        upperFloorRiser.Type = RISER_TYPE_ENUM.Rise
                        upperFloorRiser.LowerFloorRiserKey = 0
                        riser.UpperFloorRiserKey = 0

                        ' The kept neighbour is only edited, so an Edit entry for its shape is
                        ' added to the undo buffer. Removed risers instead pass the same buffer to
                        ' RemoveRiser.
                        undo.AddShape(SdoUndoActionTypes.Edit, upperFloorRiser.Shape.Key, False, False)
                    Else
                        upperFloorRiser.LowerFloorRiserKey = 0
                        riser.UpperFloorRiserKey = 0
                        Me._activeSystem.Risers.RemoveRiser(upperFloorRiser, undo)

                    End If
                End If

                'Delete riser
                If riser.Type = RISER_TYPE_ENUM.Middle Then
                    riser.Type = RISER_TYPE_ENUM.Descent

                    undo.AddShape(SdoUndoActionTypes.Edit, riser.Shape.Key, False, False)
                Else
                    Me._activeSystem.Risers.RemoveRiser(riser, undo)
                End If

                ' The buffer is added only after every edit and removal has been recorded, so one
                ' undo step covers the whole operation.
                Me._sdoActivePage.UndoBuffers.Add(undo)

                ' Refresh all flags and Perform post-processing after executing the command
                Me._sdoWrapper.SetRefreshFlg_All(True)
                Me._sdoWrapper.AfterEditProcedure(True)

                Me._sdoActivePage.Draw()

                Cursor.Current = currentCursor

                ' Return stops after the first riser, so other selected risers are left as they
                ' are.
                Return

            End If

        Next
    End Sub
#End Region

End Class
