' Rotates the single selected multi flow selector to one of four directions and rebuilds
' everything that depends on its orientation. The steps run in order: pick the image and size for
' the branch count, regenerate the connect points, then replace the name and room-name labels.
' Connect points are always added in the same order: two main-rod ends first, then one point per
' branch. Later code relies on that indexing. The labels copy their font from an existing flow
' selector label when one differs from the defaults. The menu handlers only translate menu angles
' into direction keys for header branches and flow selectors.
Option Strict Off
Option Explicit On

Imports C1.Win.C1Command
Imports Belnedex
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow


#Region "Handles"

    ''' <summary>
    ''' MultiFlowSelectorの回転
    ''' </summary>
    ''' <param name="direction"></param>
    ''' <remarks></remarks>
    Private Sub RotatedMultiFlowSelector(direction As FlowSelectorDirectionKeys)
        ' Acts only when a system is open and exactly one shape is selected. Anything else is
        ' ignored.
        If _activeSystem IsNot Nothing AndAlso _activeSystem.SdoPage.Shapes.Selection.Count = 1 Then
            Dim sdoP As FlowSelector = Nothing
            Try
                ' TryCast yields Nothing for a tag of another type, so the Catch only covers a
                ' failure reading the selection itself.
                sdoP = TryCast(_activeSystem.SdoPage.Shapes.Selection.First.Tag, FlowSelector)
            Catch ex As Exception
                ' If the selection's first item cannot be read, the rotation ends without changes.
                Return
            End Try

            ' Only flow selectors whose master has 4 or more branches are rotated. Other tagged
            ' objects and smaller masters are left untouched.
            If sdoP IsNot Nothing AndAlso sdoP.Master IsNot Nothing AndAlso sdoP.Master.BranchCount >= 4 Then
                ' The direction is stored and the old points are cleared before the None check.
                ' None therefore returns with the new direction and an empty point list.
                sdoP.Direction = direction
                ' The rest of the method reaches the shape both as sdoShape and as sdoP.Shape.
                Dim sdoShape = sdoP.Shape
                '前のParentline削除
                sdoShape.FunctionPoints.Clear()
                ' Count only chooses the image and size below, while the branch loops read
                ' Master.BranchCount again. Both hold the same number.
                Dim Count As Integer = sdoP.Master.BranchCount
                ' Main-rod connect points sit this far from the pin, across the part's thin axis.
                Dim l As Double = 5

                ' Each direction case adds index 0 and 1 as the main-rod ends, then indexes 2
                ' onward as branches. Hiding index 1 further down depends on this order.
                Select Case direction
                    Case FlowSelectorDirectionKeys.None
                        Return

                    Case FlowSelectorDirectionKeys.Top
                        ' Width is 10 per branch plus 10: 4 gives 50, 6 gives 70, 8 gives 90 and
                        ' 12 gives 130. Any other count keeps the current image and width, while
                        ' the height is still set below.
                        If Count = 4 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-4")
                            sdoShape.Width = 50
                        ElseIf Count = 6 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-6")
                            sdoShape.Width = 70
                        ElseIf Count = 8 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-8")
                            sdoShape.Width = 90
                        ElseIf Count = 12 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-12")
                            sdoShape.Width = 130
                        End If
                        ' Horizontal layouts are always 30 thick, so the branch edge lies 15 from
                        ' the pin.
                        sdoShape.Height = 30
                        '格rod描画
                        sdoP.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint,
                                                             sdoP.Shape.Pin.X - sdoP.Shape.Width / 2, sdoP.Shape.Pin.Y + l, 0,
                                                             False, False)
                        ' With width 50 and pin (100, 100), the two main-rod ends are (75, 105)
                        ' and (125, 105).
                        sdoP.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint,
                                                             sdoP.Shape.Pin.X + sdoP.Shape.Width / 2, sdoP.Shape.Pin.Y + l, 0,
                                                             False, False)
                        '枝rod描画
                        For i As Integer = 0 To sdoP.Master.BranchCount - 1 Step 1
                            ' Branches step 10 apart from the left edge along the top edge. With
                            ' width 50 and pin (100, 100), i = 0 to 3 gives x 85, 95, 105 and 115
                            ' at y 85, each 10 in from an edge at the ends.
                            sdoP.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint,
                                                                 sdoP.Shape.Pin.X - sdoP.Shape.Width / 2 + (i + 1) * 10,
                                                                 sdoP.Shape.Pin.Y - sdoP.Shape.Height / 2, 0,
                                                                 False, False)
                        Next

                    ' Bottom mirrors Top. The main-rod ends are added right then left at pin.Y -
                    ' 5, and branches run from the right edge leftward along the bottom edge. With
                    ' width 50 and pin (100, 100) this gives (125, 95), (75, 95), then x 115, 105,
                    ' 95, 85 at y 115.
                    Case FlowSelectorDirectionKeys.Bottom
                        If Count = 4 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-4_U")
                            sdoShape.Width = 50
                        ElseIf Count = 6 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-6_u")
                            sdoShape.Width = 70
                        ElseIf Count = 8 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-8_U")
                            sdoShape.Width = 90
                        ElseIf Count = 12 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-12_u")
                            sdoShape.Width = 130
                        End If
                        ' As with Top, an unlisted count keeps the old image and width, but the
                        ' height is still forced to 30.
                        sdoShape.Height = 30
                        '格rod描画
                        sdoP.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint,
                                                             sdoP.Shape.Pin.X + sdoP.Shape.Width / 2, sdoP.Shape.Pin.Y - l, 0,
                                                             False, False)
                        sdoP.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint,
                                                             sdoP.Shape.Pin.X - sdoP.Shape.Width / 2, sdoP.Shape.Pin.Y - l, 0,
                                                             False, False)
                        '枝rod描画
                        For i As Integer = 0 To sdoP.Master.BranchCount - 1 Step 1
                            sdoP.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint,
                                                                 sdoP.Shape.Pin.X + sdoP.Shape.Width / 2 - (i + 1) * 10,
                                                                 sdoP.Shape.Pin.Y + sdoP.Shape.Height / 2, 0,
                                                                 False, False)
                        Next

                    ' For Left and Right the branch count sets the height and the width is fixed
                    ' at 30. Left puts the main-rod ends at pin.X + 5, bottom then top. With
                    ' height 50 and pin (100, 100) that is (105, 125) and (105, 75), and the
                    ' branches sit at x 85, y 115, 105, 95, 85.
                    Case FlowSelectorDirectionKeys.Left
                        If Count = 4 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-4_l")
                            sdoShape.Height = 50
                        ElseIf Count = 6 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-6_l")
                            sdoShape.Height = 70
                        ElseIf Count = 8 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-8_l")
                            sdoShape.Height = 90
                        ElseIf Count = 12 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-12_l")
                            sdoShape.Height = 130
                        End If
                        sdoShape.Width = 30
                        '格rod描画
                        sdoP.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint,
                                                             sdoP.Shape.Pin.X + l, sdoP.Shape.Pin.Y + sdoP.Shape.Height / 2, 0,
                                                             False, False)
                        sdoP.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint,
                                                             sdoP.Shape.Pin.X + l, sdoP.Shape.Pin.Y - sdoP.Shape.Height / 2, 0,
                                                             False, False)
                        '枝rod描画
                        For i As Integer = 0 To sdoP.Master.BranchCount - 1 Step 1
                            sdoP.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint,
                                                                 sdoP.Shape.Pin.X - sdoP.Shape.Width / 2,
                                                                 sdoP.Shape.Pin.Y + sdoP.Shape.Height / 2 - (i + 1) * 10,
                                                                 0, False, False)
                        Next

                    ' Right puts the main-rod ends at pin.X - 5, top then bottom. Branches are on
                    ' the right edge running downward: with height 50 and pin (100, 100), x 115 at
                    ' y 85, 95, 105, 115.
                    Case FlowSelectorDirectionKeys.Right
                        If Count = 4 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-4_r")
                            sdoShape.Height = 50
                        ElseIf Count = 6 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-6_r")
                            sdoShape.Height = 70
                        ElseIf Count = 8 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-8_r")
                            sdoShape.Height = 90
                        ElseIf Count = 12 Then
                            sdoShape.Image = _root.ImageManager.GetImage("tc_mfs-12_r")
                            sdoShape.Height = 130
                        End If
                        sdoShape.Width = 30
                        '格rod描画
                        sdoP.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint,
                                                             sdoP.Shape.Pin.X - l, sdoP.Shape.Pin.Y - sdoP.Shape.Height / 2, 0,
                                                             False, False)
                        sdoP.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint,
                                                             sdoP.Shape.Pin.X - l, sdoP.Shape.Pin.Y + sdoP.Shape.Height / 2, 0,
                                                             False, False)
                        '枝rod描画
                        For i As Integer = 0 To sdoP.Master.BranchCount - 1 Step 1
                            sdoP.Shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint,
                                                                 sdoP.Shape.Pin.X + sdoP.Shape.Width / 2,
                                                                 sdoP.Shape.Pin.Y - sdoP.Shape.Height / 2 + (i + 1) * 10,
                                                                 0, False, False)
                        Next
                End Select

                ' Index 1 is the second main-rod end added above: the right end for Top, left for
                ' Bottom, top for Left and bottom for Right.
                If sdoP.Master.IsMulti Then
                    '格rodを非表示にする
                    If sdoP.Master.SeriesKey = 1 OrElse sdoP.Master.SeriesKey = 5 Then
                        ' With at least 4 branches, any direction case leaves at least 6 points. A
                        ' direction no case matches leaves none, and this check then skips the
                        ' hide.
                        If sdoShape.FunctionPoints.Count > 2 Then
                            sdoShape.FunctionPoints(1).IsVisible = False
                        End If
                    End If
                End If
                ' These defaults apply when no existing label differs from them.
                Dim fontName As String = "Arial"
                Dim fontHeight As Single = 10
                Dim fontColor As Color = Color.DarkGreen
                Dim fontStyle As FontStyle = FontStyle.Regular

                '既存のTextが存在する場合、フォントを取得する
                For Each flowSelector In _activeSystem.FlowSelectors
                    ' The scan runs before RemoveUnitComment, so a label still attached to a
                    ' listed selector can supply the font.
                    If flowSelector.NameText IsNot Nothing Then
                        Dim sdoCommnetShape As SdoTextShape = flowSelector.NameText.Shape
                        ' Every label visited is set to centred until the loop exits. Labels after
                        ' the first differing one keep their alignment.
                        sdoCommnetShape.TextHAligin = SdoTextHAlignTypes.中央揃え
                        ' The first label whose font differs in any of the four properties
                        ' supplies all four. A label in height 12 makes the new labels Arial 12 in
                        ' that label's colour and style. Labels that match the defaults are passed
                        ' over without ending the scan.
                        If sdoCommnetShape.TextFontName <> fontName OrElse sdoCommnetShape.TextFontHeight <> fontHeight OrElse
                           sdoCommnetShape.TextColor <> fontColor OrElse sdoCommnetShape.TextFontStyle <> fontStyle Then
                            '値を取得する
                            fontName = sdoCommnetShape.TextFontName
                            fontHeight = sdoCommnetShape.TextFontHeight
                            fontColor = sdoCommnetShape.TextColor
                            fontStyle = sdoCommnetShape.TextFontStyle
                            Exit For
                        End If
                    End If
                Next

                '文字高さ">4"が設計者の意見から10に更新
                Dim sdoText As SdoTextShape = Nothing
                ' The old name label is removed only after CommentPin is taken, and a new one is
                ' built in its place.
                Dim commentObj As Comment = Nothing
                ' Taken after resizing. This method never moves the part's pin, so both labels are
                ' placed around the same centre.
                Dim CommentPin = New SdoPoint(sdoShape.Pin.X, sdoShape.Pin.Y)
                '修正前のComment　の削除 
                RemoveUnitComment(sdoP)

                '建屋高さの違う場合
                Dim ElevLayerKey = 120
                ' Both labels go on layer 120 as converted for the part's floor.
                ElevLayerKey = _activeSystem.ConvertToFloorLayerKey(120, sdoP.FloorKey)
                ' The label starts at the part's pin and is moved to its final pin below.
                sdoText = _activeSystem.SdoPage.Shapes.AddText(CommentPin.X, CommentPin.Y, sdoP.Name, ElevLayerKey)

                ' The links run both ways: the text shape's Tag points to the comment, the
                ' comment's OwnerObject points to sdoP, and sdoP.NameText points to the comment.
                commentObj = _activeSystem.Comments.Add
                ' Both new labels are created as drafts, linked to sdoP as owner.
                commentObj.Status = CommentStatusKeys.Draft
                commentObj.Shape = sdoText
                commentObj.OwnerObject = sdoP
                sdoText.Tag = commentObj
                sdoP.NameText = commentObj


                ' New labels are left-aligned, unlike the existing labels centred in the scan
                ' above.
                sdoText.TextHAligin = SdoTextHAlignTypes.左揃え
                sdoText.TextFontName = fontName
                sdoText.TextFontHeight = fontHeight
                sdoText.TextColor = fontColor
                sdoText.TextFontStyle = fontStyle

                Dim l1 = 5
                ' sdoP.Direction equals the direction argument set at the start.
                Select Case sdoP.Direction
                    Case FlowSelectorDirectionKeys.Top
                        ' The label's right end sits 5 in from the part's right edge, on the
                        ' main-rod side. Width 50, height 30 and pin (100, 100) give (120, 115).
                        sdoText.Pin = New SdoPoint(CommentPin.X - l1 + sdoP.Shape.Width / 2, CommentPin.Y + sdoP.Shape.Height / 2)
                        sdoText.PinType = SdoShapePinTypes.RightMiddle

                    Case FlowSelectorDirectionKeys.Bottom
                        ' The left end sits 5 in from the part's left edge on the upper side,
                        ' where the Bottom main rod lies. Width 50, height 30 and pin (100, 100)
                        ' give (80, 85).
                        sdoText.Pin = New SdoPoint(CommentPin.X + l1 - sdoP.Shape.Width / 2, CommentPin.Y - sdoP.Shape.Height / 2)
                        sdoText.PinType = SdoShapePinTypes.LeftMiddle

                    Case FlowSelectorDirectionKeys.Left
                        ' With width 30, height 50 and pin (100, 100), the right end is at (115,
                        ' 70), 5 above the top edge at the part's right side.
                        sdoText.Pin = New SdoPoint(CommentPin.X + sdoP.Shape.Width / 2, CommentPin.Y - l1 - sdoP.Shape.Height / 2)
                        sdoText.PinType = SdoShapePinTypes.RightMiddle

                    Case FlowSelectorDirectionKeys.Right
                        ' With width 30, height 50 and pin (100, 100), the label's top centre is
                        ' at (85, 70), over the part's left edge.
                        sdoText.Pin = New SdoPoint(CommentPin.X - sdoP.Shape.Width / 2, CommentPin.Y - l1 - sdoP.Shape.Height / 2)
                        sdoText.PinType = SdoShapePinTypes.CenterTop

                End Select
                ' Set after the final pin so that it records the placed position.
                commentObj.InitialPoint = sdoText.Pin

                ' Stays Nothing when no room label is made.
                Dim commentObject1 As Comment = Nothing
                Dim roomNameSdoText As SdoTextShape = Nothing
                ' roomName is read before the check below, so it may be empty. It is used only
                ' when the check passes.
                Dim roomName As String = sdoP.RoomName
                ' Without a room or a room name, no room label is made, and RoomNameText and
                ' RoomNameShapeKey are left as they are.
                If sdoP.Room IsNot Nothing AndAlso Not String.IsNullOrEmpty(sdoP.RoomName) Then
                    ' The room label uses the same converted layer and starting point as the name
                    ' label.
                    roomNameSdoText = _activeSystem.SdoPage.Shapes.AddText(CommentPin.X, CommentPin.Y, roomName, ElevLayerKey)

                    commentObject1 = _activeSystem.Comments.Add
                    commentObject1.Status = CommentStatusKeys.Draft
                    commentObject1.Shape = roomNameSdoText
                    commentObject1.OwnerObject = sdoP
                    roomNameSdoText.Tag = commentObject1
                    sdoP.RoomNameText = commentObject1
                    ' The comment's key is kept alongside the RoomNameText reference.
                    sdoP.RoomNameShapeKey = commentObject1.Key


                    ' 暫定対処として色を決定する
                    roomNameSdoText.TextHAligin = SdoTextHAlignTypes.左揃え
                    roomNameSdoText.TextFontName = fontName
                    roomNameSdoText.TextFontHeight = fontHeight
                    ' Room labels are always red. Only the font name, height and style come from
                    ' the name label.
                    roomNameSdoText.TextColor = Color.Red
                    roomNameSdoText.TextFontStyle = fontStyle

                    ' Only the Left case uses this extra gap.
                    Dim l2 As Integer = 10
                    ' With width 50, height 30 and pin (100, 100), Top gives (120, 85). Bottom
                    ' gives (80, 115), on the opposite edge from the name label.
                    Select Case sdoP.Direction
                        Case FlowSelectorDirectionKeys.Top
                            ' Same x as the name label, but on the branch edge: (120, 85) for the
                            ' example above.
                            roomNameSdoText.Pin = New SdoPoint(CommentPin.X - l1 + sdoP.Shape.Width / 2, CommentPin.Y - sdoP.Shape.Height / 2)
                            roomNameSdoText.PinType = SdoShapePinTypes.RightMiddle

                        Case FlowSelectorDirectionKeys.Bottom
                            roomNameSdoText.Pin = New SdoPoint(CommentPin.X + l1 - sdoP.Shape.Width / 2, CommentPin.Y + sdoP.Shape.Height / 2)
                            roomNameSdoText.PinType = SdoShapePinTypes.LeftMiddle

                        Case FlowSelectorDirectionKeys.Left
                            ' With width 30, height 50 and pin (100, 100), this is (75, 70): 10
                            ' further left than the part's left edge.
                            roomNameSdoText.Pin = New SdoPoint(CommentPin.X - l2 - sdoP.Shape.Width / 2, CommentPin.Y - l1 - sdoP.Shape.Height / 2)
                            roomNameSdoText.PinType = SdoShapePinTypes.RightMiddle

                        Case FlowSelectorDirectionKeys.Right
                            ' With width 30, height 50 and pin (100, 100), the top centre is at
                            ' (85, 120), just inside the bottom edge.
                            roomNameSdoText.Pin = New SdoPoint(CommentPin.X - sdoP.Shape.Width / 2, CommentPin.Y - l1 + sdoP.Shape.Height / 2)
                            roomNameSdoText.PinType = SdoShapePinTypes.CenterTop

                    End Select
                    ' Set after the final pin, as for the name label.
                    sdoP.RoomNameText.InitialPoint = roomNameSdoText.Pin
                End If
                ' The shape is refreshed once all points and labels are in place.
                sdoShape.Refresh()

                '           ANT_TCF-179: Non-uniform font size When Copy & Past
                _sdoWrapper.SetRefreshFlg_All(True)
                ' Refresh flags are set for everything first, so this pass covers the whole page
                ' before the final Draw.
                _sdoWrapper.AfterEditProcedure(False)
                ' Drawing comes last, after the page state has been updated.
                _sdoActivePage.Draw()

            End If
        End If
    End Sub


#End Region

#Region "Menu"

    ''' <summary>
    ''' Menu angles map to directions: 0° to Top, left 90° to Left, 180° to Bottom and right 90° to
    ''' Right.
    ''' </summary>
    Private Sub HeaderBranchDefault0DegreeToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles _headerBranchDefault0DegreeToolStripMenuItem.Click
        RotatedHeaderBranch(HeaderJointDirectionKeys.Top)

    End Sub

    Private Sub HeaderBranchLeft90DegreeToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles _headerBranchLeft90DegreeToolStripMenuItem.Click
        RotatedHeaderBranch(HeaderJointDirectionKeys.Left)

    End Sub

    Private Sub HeaderBranch180DegreeToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles _headerBranch180DegreeToolStripMenuItem.Click
        RotatedHeaderBranch(HeaderJointDirectionKeys.Bottom)

    End Sub

    Private Sub HeaderBranchRight90DegreeToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles _headerBranchRight90DegreeToolStripMenuItem.Click
        RotatedHeaderBranch(HeaderJointDirectionKeys.Right)

    End Sub

    #Region " Multi Flow Selector "

    ''' <summary>
    ''' Same angle-to-direction mapping as the header branch items.
    ''' </summary>
    Private Sub MultiFlowSelectorDefault0DegreeToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles _multiFlowSelectorDefault0DegreeToolStripMenuItem.Click
        RotatedMultiFlowSelector(FlowSelectorDirectionKeys.Top)

    End Sub

    Private Sub MultiFlowSelectorLeft90DegreeToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles _multiFlowSelectorLeft90DegreeToolStripMenuItem.Click
        ' As with every item here, a selection other than one flow selector with 4 or more
        ' branches leaves the drawing unchanged.
        RotatedMultiFlowSelector(FlowSelectorDirectionKeys.Left)

    End Sub

    Private Sub MultiFlowSelector180DegreeToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles _multiFlowSelector180DegreeToolStripMenuItem.Click
        RotatedMultiFlowSelector(FlowSelectorDirectionKeys.Bottom)

    End Sub

    Private Sub MultiFlowSelectorRight90DegreeToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles _multiFlowSelectorRight90DegreeToolStripMenuItem.Click
        RotatedMultiFlowSelector(FlowSelectorDirectionKeys.Right)

    End Sub

    #End Region

#End Region

End Class
