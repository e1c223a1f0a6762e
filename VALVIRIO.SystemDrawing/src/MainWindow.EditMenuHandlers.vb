' Handles the main window's edit menu. It switches input modes through _sdoWrapper, sends cut,
' copy, paste and delete to the ribbon handlers, and removes tubes that lack a connection. It can
' also widen a single selection to the picked object plus everything found below it. A header
' joint can be re-oriented by rebuilding its image, size, pin and connect points. All the work
' reads and changes the shared _activeSystem, _sdoActivePage and _sdoWrapper. The downstream
' selection has to be built before the copy or delete handler runs, because those handlers act on
' whatever is selected.
Option Strict On

Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Controls.UserControls
Imports VALVIRIO.Utility
Imports VALVIRIO.SiPreference
Imports VALVIRIO.PropertyEditControl
Imports Belnedex.Win.Drawing
Imports VALVIRIO.SystemDrawing.Views
Imports Belnedex.DrawingObjects
Imports VALVIRIO.Common
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.DocumentOperation

Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

#Region "Member Fieldsx"
#Region "Enter Mode Components"
#End Region

#End Region




    ''' <summary>
    ''' Unlike the wiring and power handlers below, this one ticks no check box.
    ''' UpdateInputTypeButton is called after the mode change so the button shows the new mode.
    ''' </summary>
    Private Sub _enterPipingModeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _enterPipingModeMenuItem.Click
        _sdoWrapper.StartEditPipeMode(InputModeTypes.Piping)
        UpdateInputTypeButton()
    End Sub

    Private Sub _enterWiringModeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _enterWiringModeMenuItem.Click
        _sdoWrapper.StartEditPipeMode(InputModeTypes.Wiring)
        ' The wiring check is ticked before the input type button is refreshed, so that refresh
        ' sees it already set.
        _wiringEnterCheck.Checked = True

        UpdateInputTypeButton()
    End Sub
    Private Sub _enterPowerWiringModeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _enterPowerWiringModeMenuItem.Click
        _sdoWrapper.StartEditPipeMode(InputModeTypes.PowerWiring)
        _powerEnterCheck.Checked = True

        UpdateInputTypeButton()
    End Sub
    ''' <summary>
    ''' Each of the four clipboard menu items passes its own sender and event args to the matching
    ''' ribbon handler, so menu and ribbon share one code path.
    ''' </summary>
    Private Sub _cutMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cutMenuItem.Click
        _cutRibbonButton_Click(sender, e)
    End Sub

    Private Sub _copyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _copyMenuItem.Click
        _copyRibbonButton_Click(sender, e)
    End Sub

    Private Sub _pasteMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _pasteMenuItem.Click
        _pasteRibbonButton_Click(sender, e)
    End Sub

    Private Sub _deleteMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteMenuItem.Click
        _deleteRibbonButton_Click(sender, e)
    End Sub
    ''' <summary>
    ''' Reset does not have its own logic; it runs exactly the same delete handler as the Delete
    ''' item.
    ''' </summary>
    Private Sub _resetMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _resetMenuItem.Click
        _deleteRibbonButton_Click(sender, e)
    End Sub
    Private Sub _deleteAllPipesOnThisSystemMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deleteAllPipesOnThisSystemMenuItem.Click
        ' Nothing is passed for both sender and event args, so the ribbon handler receives no
        ' information about the menu item that fired it.
        _clearPipeRibbonButton_Click(Nothing, Nothing)
    End Sub
    Private Sub _deleteAllUnconnectedPipesOnThisSystemMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deleteAllUnconnectedPipesOnThisSystemMenuItem.Click
        Dim cullKeyList As List(Of Integer)

        ' A tube is picked when either its InItems or its OutItems is empty, so tubes open at only
        ' one end are removed too. ToList fills the key list before the loop below changes Tubes;
        ' removing entries while the query was still being enumerated would fail.
        cullKeyList = (From item As Tube In _activeSystem.Tubes Where item.InItems.Count <= 0 OrElse item.OutItems.Count <= 0 Select item.Key).ToList

        For Each cullKey As Integer In cullKeyList
            ' The size label and the tube shape are both reached through Tubes(cullKey), so they
            ' must be removed from the page before Tubes.Remove drops that entry.
            _sdoActivePage.Shapes.Remove(_activeSystem.Tubes(cullKey).SizeText.Shape, True)
            _sdoActivePage.Shapes.Remove(_activeSystem.Tubes(cullKey).Shape, True)
            _activeSystem.Tubes.Remove(cullKey)
        Next
        ' The page is redrawn once, after all removals, not once per tube.
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Callers must make sure exactly one shape is selected. That shape's Tag is the starting
    ''' object, and its LayerKey is integer-divided by 1000 before being passed on; for example,
    ''' 3005 becomes 3. The original shape stays selected only if GetBottomConnectedObjects includes
    ''' it in its result.
    ''' </summary>
    Private Sub selectThisAndAllDownstream()
        'check if the object is connected at bottom to the branch
        Dim connectedObjects As List(Of Object) = _activeSystem.Connection.GetBottomConnectedObjects(_sdoActivePage.Shapes.Selection.First.Tag, Nothing, _sdoActivePage.Shapes.Selection.First.LayerKey \ 1000)
        Dim key As ObjectTypeKeys
        Dim tubeItem As Model.Tube

        ' The selection is cleared only after the query above has read Selection.First, because
        ' clearing it first would leave nothing to read.
        _sdoActivePage.Selection.Clear()
        For Each item In connectedObjects
            ' Each connected object is mapped to its type key, and its Shape is added for the
            ' listed types. Objects whose key matches no Case are skipped without notice.
            key = GetObjectType(item)
            Select Case key
                Case ObjectTypeKeys.室外機
                    _sdoActivePage.Selection.Add(CType(item, SystemDrawing.Model.OutdoorUnit).Shape)
                Case ObjectTypeKeys.室内機
                    _sdoActivePage.Selection.Add(CType(item, SystemDrawing.Model.IndoorUnit).Shape)
                Case ObjectTypeKeys.分岐菅
                    _sdoActivePage.Selection.Add(CType(item, SystemDrawing.Model.Branch).Shape)
                Case ObjectTypeKeys.ヘッダー
                    _sdoActivePage.Selection.Add(CType(item, SystemDrawing.Model.HeaderJoint).Shape)
                Case ObjectTypeKeys.電磁弁
                    _sdoActivePage.Selection.Add(CType(item, SystemDrawing.Model.FlowSelector).Shape)
                Case ObjectTypeKeys.シャットオフバルブ
                    _sdoActivePage.Selection.Add(CType(item, SystemDrawing.Model.ShutoffValve).Shape)
                Case ObjectTypeKeys.エンドキャップ
                    _sdoActivePage.Selection.Add(CType(item, SystemDrawing.Model.EndCap).Shape)
                Case ObjectTypeKeys.配管
                    tubeItem = DirectCast(item, SystemDrawing.Model.Tube)
                    _sdoActivePage.Selection.Add(tubeItem.Shape)
                    ' Every ball valve whose OwnerTube is this tube is added. For page breaks only
                    ' the first match is added, because of the Exit For below.
                    If tubeItem.BallValveConnected Then
                        For Each ball As BallValve In _activeSystem.BallValves
                            If tubeItem.Equals(ball.OwnerTube) Then
                                _sdoActivePage.Selection.Add(ball.Shape)
                            End If
                        Next
                    End If
                    If tubeItem.PageBreakConnected Then
                        For Each pb As PageBreak In _activeSystem.PageBreaks
                            If tubeItem.Equals(pb.OwnerTube) Then
                                _sdoActivePage.Selection.Add(pb.Shape)
                                Exit For
                            End If
                        Next
                    End If
            End Select
        Next
    End Sub
    Private Sub _copyThisAndAllDownstreamToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _copyThisAndAllDownstreamToolStripMenuItem.Click
        ' If there is no active system, or not exactly one selected shape, the handler returns
        ' without doing anything or giving any feedback.
        If _activeSystem Is Nothing Then Return
        If _activeSystem.SdoPage.Shapes.Selection.Count <> 1 Then Return

        MyBase.Cursor = Cursors.WaitCursor
        ' The selection is replaced by the downstream set, so the copy handler copies the whole
        ' set. That selection remains in place after the copy finishes.
        selectThisAndAllDownstream()
        _copyRibbonButton_Click(Nothing, Nothing)

        MyBase.Cursor = Cursors.Default
    End Sub

    Private Sub _deleteThisAndAllDownstreamToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteThisAndAllDownstreamToolStripMenuItem.Click
        If _activeSystem Is Nothing Then Return
        If _activeSystem.SdoPage.Shapes.Selection.Count <> 1 Then Return

        MyBase.Cursor = Cursors.WaitCursor
        ' As with copy, the whole downstream set is selected before the delete handler runs, so
        ' everything below the picked object is deleted along with it.
        selectThisAndAllDownstream()
        _deleteRibbonButton_Click(Nothing, Nothing)

        MyBase.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Re-orients the single selected header joint. It clears its connect points and rebuilds them
    ''' for the new direction: two end points, then one outlet every 10 units. Only headers with 3,
    ''' 4 or 8 outlets get a new image and size. Any other outlet count keeps the old image and
    ''' size, but its points are still rebuilt.
    ''' </summary>
    Private Sub RotatedHeaderBranch(ByVal direction As GlobalModule.HeaderJointDirectionKeys)
        Dim branch As HeaderJoint = Nothing
        Dim pntcount As Integer
        Dim i As Integer
        Dim pinPoint As SdoPoint
        ' Distance of the two end connect points from the pin, measured across the header's long
        ' axis.
        Dim oldPntDist As Integer = 5

        If _activeSystem Is Nothing Then Return
        If _activeSystem.SdoPage.Shapes.Selection.Count <> 1 Then Return

        Try
            ' If the Tag is not a HeaderJoint, CType throws and the method returns with nothing
            ' changed.
            branch = CType(_activeSystem.SdoPage.Shapes.Selection.First.Tag, HeaderJoint)
        Catch ex As Exception
            Return
        End Try

        If branch Is Nothing Then Return
        If branch.Shape Is Nothing Then Return
        If branch.Shape.FunctionPoints Is Nothing Then Return
        ' At least 5 points are required, meaning two end points plus at least 3 outlets.
        If branch.Shape.FunctionPoints.Count < 5 Then Return

        ' The first two points are the ends; the rest are outlets. For example, 10 points give
        ' pntcount = 8.
        pntcount = branch.Shape.FunctionPoints.Count - 2
        ' A direction of None leaves the old points in place; otherwise they are cleared.
        If direction = GlobalModule.HeaderJointDirectionKeys.None Then Return
        ' The points are cleared only after every guard has passed. From here on, the Case arms
        ' below must add back all of the points.
        branch.Shape.FunctionPoints.Clear()

        Select Case direction
            Case GlobalModule.HeaderJointDirectionKeys.None
                Return

            ' Down puts the end points at the left and right edges, 5 below the pin, and the
            ' outlets along the top edge. Example: with 4 outlets, width 50 and Pin.X 100, the
            ' ends sit at 75 and 125 and the outlets at 85, 95, 105 and 115.
            Case GlobalModule.HeaderJointDirectionKeys.Down
                If pntcount = 4 Then
                    branch.Shape.Image = _root.ImageManager.GetImage("tc_header4_d")
                    branch.Shape.Width = 50
                    branch.Shape.Height = 30

                ElseIf pntcount = 8 Then
                    branch.Shape.Image = _root.ImageManager.GetImage("tc_header8_d")
                    branch.Shape.Width = 90
                    branch.Shape.Height = 30
                ElseIf pntcount = 3 Then
                    branch.Shape.Image = _root.ImageManager.GetImage("tc_header3_d")
                    branch.Shape.Width = 40
                    branch.Shape.Height = 30
                    ' branch.Direction still holds the previous direction here, so the 3-outlet
                    ' pin shift depends on which side the header is rotated from: 5 up, then 5
                    ' right when coming from Left or 5 left when coming from Right.
                    If branch.Direction = GlobalModule.HeaderJointDirectionKeys.Left Then
                        pinPoint = branch.Shape.Pin
                        pinPoint.Y -= 5
                        pinPoint.X += 5
                        branch.Shape.Pin = pinPoint
                    ElseIf branch.Direction = GlobalModule.HeaderJointDirectionKeys.Right Then
                        pinPoint = branch.Shape.Pin
                        pinPoint.Y -= 5
                        pinPoint.X -= 5
                        branch.Shape.Pin = pinPoint
                    End If

                End If

                branch.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, branch.Shape.Pin.X - branch.Shape.Width / 2, branch.Shape.Pin.Y + oldPntDist, 0, False, False, "")
                branch.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, branch.Shape.Pin.X + branch.Shape.Width / 2, branch.Shape.Pin.Y + oldPntDist, 0, False, False, "")

                For i = 0 To pntcount - 1
                    branch.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, branch.Shape.Pin.X - branch.Shape.Width / 2 + ((i + 1) * 10), branch.Shape.Pin.Y - branch.Shape.Height / 2, 0, False, False, "")
                Next


            ' Up mirrors Down: the right end point is added first, both ends sit 5 above the pin,
            ' and the outlets run along the bottom edge from right to left.
            Case GlobalModule.HeaderJointDirectionKeys.Up
                If pntcount = 4 Then
                    branch.Shape.Image = _root.ImageManager.GetImage("tc_header4_u")
                    branch.Shape.Width = 50
                    branch.Shape.Height = 30

                ElseIf pntcount = 8 Then
                    branch.Shape.Image = _root.ImageManager.GetImage("tc_header8_u")
                    branch.Shape.Width = 90
                    branch.Shape.Height = 30
                ElseIf pntcount = 3 Then
                    branch.Shape.Image = _root.ImageManager.GetImage("tc_header3_u")
                    branch.Shape.Width = 40
                    branch.Shape.Height = 30
                    If branch.Direction = GlobalModule.HeaderJointDirectionKeys.Left Then
                        pinPoint = branch.Shape.Pin
                        pinPoint.Y -= 5
                        pinPoint.X += 5
                        branch.Shape.Pin = pinPoint
                    ElseIf branch.Direction = GlobalModule.HeaderJointDirectionKeys.Right Then
                        pinPoint = branch.Shape.Pin
                        pinPoint.Y -= 5
                        pinPoint.X -= 5
                        branch.Shape.Pin = pinPoint
                    End If

                End If
                ' The end points are placed using the Width and Pin set just above, so for 3
                ' outlets they already include the pin shift.
                branch.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, branch.Shape.Pin.X + branch.Shape.Width / 2, branch.Shape.Pin.Y - oldPntDist, 0, False, False, "")
                branch.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, branch.Shape.Pin.X - branch.Shape.Width / 2, branch.Shape.Pin.Y - oldPntDist, 0, False, False, "")

                For i = 0 To pntcount - 1
                    branch.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, branch.Shape.Pin.X + branch.Shape.Width / 2 - ((i + 1) * 10), branch.Shape.Pin.Y + branch.Shape.Height / 2, 0, False, False, "")
                Next


            ' Left swaps the axes: width 30 and height spanning the outlets. The end points sit 5
            ' right of the pin at the bottom and top edges, and the outlets run up the left edge
            ' starting from the bottom.
            Case GlobalModule.HeaderJointDirectionKeys.Left
                If pntcount = 4 Then
                    branch.Shape.Image = _root.ImageManager.GetImage("tc_header4_l")
                    branch.Shape.Height = 50
                    branch.Shape.Width = 30

                ElseIf pntcount = 8 Then
                    branch.Shape.Image = _root.ImageManager.GetImage("tc_header8_l")
                    branch.Shape.Height = 90
                    branch.Shape.Width = 30
                ElseIf pntcount = 3 Then
                    branch.Shape.Image = _root.ImageManager.GetImage("tc_header3_l")
                    branch.Shape.Height = 40
                    branch.Shape.Width = 30

                    Select Case branch.Direction
                        Case GlobalModule.HeaderJointDirectionKeys.Down _
                            , GlobalModule.HeaderJointDirectionKeys.Up
                            pinPoint = branch.Shape.Pin
                            pinPoint.Y += 5
                            pinPoint.X += 5
                            ' After the +5, X drops by 10 only if it is above 20. So a pin at X
                            ' 100 ends at 95, while one at X 12 ends at 17.
                            If pinPoint.X > 20 Then
                                pinPoint.X -= 10
                            End If
                            branch.Shape.Pin = pinPoint
                        Case GlobalModule.HeaderJointDirectionKeys.Right
                            pinPoint = branch.Shape.Pin
                            ' Coming from Right, the pin moves 10 left only when its X is above
                            ' 20; Y is unchanged.
                            If pinPoint.X > 20 Then
                                pinPoint.X -= 10
                            End If
                            branch.Shape.Pin = pinPoint
                    End Select
                End If
                branch.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, branch.Shape.Pin.X + oldPntDist, branch.Shape.Pin.Y + branch.Shape.Height / 2, 0, False, False, "")
                branch.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, branch.Shape.Pin.X + oldPntDist, branch.Shape.Pin.Y - branch.Shape.Height / 2, 0, False, False, "")

                For i = 0 To pntcount - 1
                    branch.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, branch.Shape.Pin.X - branch.Shape.Width / 2, branch.Shape.Pin.Y + branch.Shape.Height / 2 - ((i + 1) * 10), 0, False, False, "")
                Next


            ' Right puts the end points 5 left of the pin, top first then bottom, and the outlets
            ' run down the right edge starting from the top.
            Case GlobalModule.HeaderJointDirectionKeys.Right
                If pntcount = 4 Then
                    branch.Shape.Image = _root.ImageManager.GetImage("tc_header4_r")
                    branch.Shape.Height = 50
                    branch.Shape.Width = 30

                ElseIf pntcount = 8 Then
                    branch.Shape.Image = _root.ImageManager.GetImage("tc_header8_r")
                    branch.Shape.Height = 90
                    branch.Shape.Width = 30
                ElseIf pntcount = 3 Then
                    branch.Shape.Image = _root.ImageManager.GetImage("tc_header3_r")
                    branch.Shape.Height = 40
                    branch.Shape.Width = 30

                    Select Case branch.Direction
                        Case GlobalModule.HeaderJointDirectionKeys.Down _
                            , GlobalModule.HeaderJointDirectionKeys.Up
                            pinPoint = branch.Shape.Pin
                            pinPoint.Y += 5
                            pinPoint.X += 5
                            branch.Shape.Pin = pinPoint
                        Case GlobalModule.HeaderJointDirectionKeys.Left
                            pinPoint = branch.Shape.Pin
                            ' Coming from Left, the pin moves 10 right with no X threshold, unlike
                            ' the guarded shift in the Left case.
                            pinPoint.X += 10
                            branch.Shape.Pin = pinPoint
                    End Select
                End If
                branch.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, branch.Shape.Pin.X - oldPntDist, branch.Shape.Pin.Y - branch.Shape.Height / 2, 0, False, False, "")
                branch.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, branch.Shape.Pin.X - oldPntDist, branch.Shape.Pin.Y + branch.Shape.Height / 2, 0, False, False, "")

                For i = 0 To pntcount - 1
                    branch.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, branch.Shape.Pin.X + branch.Shape.Width / 2, branch.Shape.Pin.Y - branch.Shape.Height / 2 + ((i + 1) * 10), 0, False, False, "")
                Next
        End Select

        ' The direction is stored only after the Case arms, because they read the previous value
        ' to choose the pin shift.
        branch.Direction = direction
        branch.Shape.Refresh()
        ' After the rebuild, the refresh flag is set for everything and AfterEditProcedure runs
        ' before the page is redrawn, the same closing steps used after other edits.
        _sdoWrapper.SetRefreshFlg_All(True)
        _sdoWrapper.AfterEditProcedure(False)
        _sdoActivePage.Draw()

    End Sub

End Class
