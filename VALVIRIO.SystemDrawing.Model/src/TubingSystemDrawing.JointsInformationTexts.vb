' Keeps the annotation labels of branches, header joints, flow selectors and shutoff valves in
' step with the tubing model by creating, updating or deleting one text shape per item. Each kind
' of item has its own block, and each block makes two passes. The first pass takes a label style
' from the labels already on the page. The second pass builds each item's caption, then either
' adds a new text shape and Comment or rewrites the text and layer of the existing one, and
' applies the shared style. A new label is linked several ways: the Comment holds the shape and
' the owner, the shape's Tag holds the Comment, and the item's NameText or RoomNameText holds the
' Comment, so a removal clears the page shape, the Comments entry and the item reference together.
' Position is worked out only when a label is first created, so labels already on the page keep
' their place.
Option Strict Off
Option Explicit On

Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports Belnedex.Win.Drawing
Imports System.Drawing
Imports C1.Win.C1List

Partial Public Class TubingSystemDrawing

    ''' <summary>
    ''' Rebuilds the labels of all four kinds of item in one call. isPrint only matters for branch
    ''' labels: when model names are hidden, it keeps the branch's own text instead of clearing the
    ''' label.
    ''' </summary>
    Private Sub RefreshJointsInformationTexts(Optional isPrint As Boolean = False)
        '刷新Branch,HeaderJoint和FlowSelector等构件的文字信息显示
        Dim measureTypeLayerKey As Integer = 120
        ' Length limit handed to TextTools.SetEllipsis: for branches it applies to the whole
        ' caption, and for header joints and flow selectors only to the user text, with the model
        ' name appended after the call.
        Dim maxLength As Integer = 16

        ' 刷新Branch
        If _tubingSystem.Branches.Count > 0 Then
            ' Holds the Comment made for the branch being labelled; it is read only right after it
            ' is assigned, so a value left from an earlier branch is never reused.
            Dim branchNamedComment As Comment = Nothing
            ' Default branch label style is Arial 10, dark green, regular. The scan below replaces
            ' all four values at once with the style of the first existing label that differs from
            ' them in any one.
            Dim branchNameFont As String = "Arial"
            Dim branchFontHeight As Single = 10.0F
            Dim branchTextColor As Color = Drawing.Color.DarkGreen
            Dim branchTextStyle As FontStyle = FontStyle.Regular

            Dim iuXMin As Double = 0.0
            For Each iuItem In _tubingSystem.IndoorUnits.GetIndoorUnits()
                If iuItem.Shape IsNot Nothing Then
                    Dim topLeft As SdoRectangle = GetBlockRect(iuItem.Shape.Pin)
                    If topLeft.Left < iuXMin Then iuXMin = topLeft.Left
                End If
            Next

            ' Style scan visits the labels in branch order and centres each one it visits. The
            ' first label whose font name, height, colour or style differs from the defaults sets
            ' the style for every branch label and ends the scan. Example: the first label is
            ' Arial 10 dark green and the second is Arial 12, so all branch labels are refreshed
            ' to Arial 12. If no label differs, the defaults are kept.
            For Each branchItem In _tubingSystem.Branches
                If branchItem.NameText IsNot Nothing Then
                    With branchItem.NameText.Shape
                        .TextHAligin = SdoTextHAlignTypes.中央揃え
                        If .TextFontName <> branchNameFont _
                        OrElse .TextFontHeight <> branchFontHeight _
                        OrElse .TextColor <> branchTextColor _
                        OrElse .TextFontStyle <> branchTextStyle Then
                            branchNameFont = .TextFontName
                            branchFontHeight = .TextFontHeight
                            branchTextColor = .TextColor
                            branchTextStyle = .TextFontStyle
                            Exit For
                        End If
                    End With
                End If
            Next
            ' Only branches with a shape are handled; a branch without one keeps its NameText as
            ' it is.
            For Each branchItem In _tubingSystem.Branches
                If branchItem.Shape IsNot Nothing Then
                    Dim branchCurrentText As String = branchItem.Text
                    ' Caption is the branch text plus the master's model name on a new line, and
                    ' the line break is added only when the text is not empty. Example: text B1
                    ' and model M give B1, CRLF, M; empty text gives just M.
                    If _tubingSystem.Document.Properties.ShowBranchName AndAlso branchItem.Master IsNot Nothing Then
                        branchCurrentText = branchCurrentText &
                                            If(String.IsNullOrEmpty(branchItem.Text), "", vbCrLf) &
                                            branchItem.Master.ModelName
                    ElseIf Not isPrint Then '供APP标注排序显示用
                        ' When names are hidden on screen, the caption is emptied so the label is
                        ' removed below. When printing, the branch's own text is kept on its own.
                        branchCurrentText = ""
                    End If
                    ' The whole combined caption, model name included, is shortened with the limit
                    ' of 16.
                    Dim branchNewText As String = TextTools.SetEllipsis(branchCurrentText, maxLength, True)
                    ' A blank caption means no label: the shape, the Comment and the branch's
                    ' reference are all dropped, and Continue For skips placement and styling.
                    If branchNewText.Trim() = "" Then
                        If branchItem.NameText IsNot Nothing Then
                            _tubingSystem.SdoPage.Shapes.Remove(branchItem.NameText.Shape, True)
                            _tubingSystem.Comments.Remove(branchItem.NameText)
                            branchItem.NameText = Nothing
                        End If
                        Continue For
                    End If
                    ' Working copy of the pin; the offsets below move this copy, not the branch
                    ' shape, and it is used only when a new label is created.
                    Dim pinPoint As New SdoPoint(branchItem.Shape.Pin.X, branchItem.Shape.Pin.Y)
                    Dim myText As SdoTextShape = Nothing
                    Dim layerKey As Integer = _tubingSystem.ConvertToFloorLayerKey(measureTypeLayerKey, branchItem.FloorKey)
                    ' New label: it is added at the branch pin, then offset and anchored by the
                    ' branch direction and the tube geometry. An existing label keeps its position
                    ' and only has its text, layer and style refreshed.
                    If branchItem.NameText Is Nothing Then
                        myText = _tubingSystem.SdoPage.Shapes.AddText(pinPoint.X, pinPoint.Y, branchNewText, layerKey)

                        branchNamedComment = _tubingSystem.Comments.Add() ' 添加标注信息

                        ' These direction offsets add to the ones applied further down. The
                        ' PinType set here is always replaced by the isJoint block, so only the
                        ' offsets carry over. Example: LeftDown with shape width 30 moves the
                        ' point by X -20 and Y +3, and a joint then adds X +5 and Y +3.
                        Select Case branchItem.Direction
                            Case ManualBranchDirectionKeys.LeftDown
                                pinPoint.Y += 3
                                pinPoint.X -= branchItem.Shape.Width / 1.5
                                myText.PinType = SdoShapePinTypes.LeftBottom
                            Case ManualBranchDirectionKeys.Triple
                                pinPoint.Y += 20
                                myText.PinType = SdoShapePinTypes.CenterTop
                        End Select
                        Dim isJoint As Boolean = False
                        Dim isJoint1 As Boolean = False
                        ' The image tag is compared with lower-case names. Left and right tags
                        ' give isJoint1 False, top and down tags give True, and any other tag
                        ' leaves it False.
                        Select Case branchItem.Shape.Image.Tag
                            Case "tc_branch_left".ToLower, "tc_branch_Right".ToLower
                                isJoint1 = False
                            Case "tc_branch_top".ToLower, "tc_branch_down".ToLower
                                isJoint1 = True
                        End Select
                        ' Finds the vertex next to whichever end of each in or out tube sits on
                        ' the branch pin: the second vertex, or the second to last. If neither end
                        ' matches, vertex 0 is used. If any such vertex has a larger Y than the
                        ' branch pin, isJoint is set and the inner loop stops; the outer loop
                        ' still runs but cannot clear the flag.
                        Dim allTubeList As New List(Of ArrayList)
                        ' InItems and OutItems are untyped ArrayLists; TryCast skips any entry
                        ' that is not a Tube.
                        allTubeList.Add(branchItem.InItems)
                        allTubeList.Add(branchItem.OutItems)
                        For Each TubeList As ArrayList In allTubeList
                            For Each tubeOjb As Object In TubeList
                                Dim tube As Tube = TryCast(tubeOjb, Tube)
                                If tube IsNot Nothing Then
                                    Dim branchIndex As Integer = 0
                                    ' The start vertex is checked first, so a tube with both ends
                                    ' on the pin takes index 1.
                                    If tube.Shape.Vertexes.Item(0).Identical(branchItem.Shape.Pin) Then
                                        branchIndex = 1
                                    ElseIf tube.Shape.Vertexes.Item(tube.Shape.Vertexes.Count - 1).Identical(branchItem.Shape.Pin) Then
                                        branchIndex = tube.Shape.Vertexes.Count - 2
                                    End If
                                    Dim vertex As SdoPoint = tube.Shape.Vertexes.Item(branchIndex)
                                    If branchItem.Shape.Pin.Y < vertex.Y Then
                                        isJoint = True
                                        Exit For
                                    End If
                                End If
                            Next
                        Next

                        ' Joint case: the label is anchored at its bottom-left, X +5 and Y +3 from
                        ' the working point. Otherwise it is anchored at its right middle, and Y
                        ' moves by half the shape's view height for top and down images, or by 5
                        ' for the rest. Example: a top image with view height 40 adds 20.
                        If isJoint Then
                            pinPoint.X += 5
                            pinPoint.Y += 3
                            myText.PinType = SdoShapePinTypes.LeftBottom
                        Else
                            myText.PinType = SdoShapePinTypes.RightMiddle
                            If isJoint1 Then
                                pinPoint.Y += Math.Abs(branchItem.Shape.ViewRectRegion.Y2 - branchItem.Shape.ViewRectRegion.Y1) / 2
                            Else
                                pinPoint.Y += 5
                            End If
                        End If

                        Dim pinPointY As Double = branchItem.Shape.Pin.X

                        myText.TextHAligin = SdoTextHAlignTypes.中央揃え
                        myText.Pin = pinPoint
                        ' Wires the label into the comments: the Comment is marked JointsNumber,
                        ' holds the shape and the branch, and records the final pin as
                        ' InitialPoint, which is why this comes after the pin is moved. The
                        ' shape's Tag and the branch's NameText point back to the same Comment.
                        branchNamedComment.Status = CommentStatusKeys.JointsNumber
                        branchNamedComment.Shape = myText
                        branchNamedComment.InitialPoint = myText.Pin
                        branchNamedComment.OwnerObject = branchItem
                        myText.Tag = branchNamedComment
                        branchItem.NameText = branchNamedComment
                    Else
                        ' Existing label: only the text and layer are updated; position and anchor
                        ' stay as they are.
                        myText = branchItem.NameText.Shape
                        myText.Text = branchNewText
                        myText.LayerKey = layerKey
                    End If

                    ' Applied to new and existing labels alike, so after the refresh every branch
                    ' label carries the scanned style; Refresh comes after all properties are set.
                    myText.TextFontName = branchNameFont
                    myText.TextFontHeight = branchFontHeight
                    myText.TextColor = branchTextColor
                    myText.TextFontStyle = branchTextStyle
                    myText.Refresh()
                End If
            Next
        End If

        ' 刷新HeaderJoint
        If _tubingSystem.HeaderJoints.Count > 0 Then
            ' Same style scan as for branches, with the same defaults and the same centring of the
            ' labels it visits.
            Dim headerJointNamedComment As Comment = Nothing
            Dim headerJointNameFont As String = "Arial"
            Dim headerJointFontHeight As Single = 10.0F
            Dim headerJointTextColor As Color = Drawing.Color.DarkGreen
            Dim headerJointTextStyle As FontStyle = FontStyle.Regular
            For Each headerJointItem In _tubingSystem.HeaderJoints
                If headerJointItem.NameText IsNot Nothing Then
                    With headerJointItem.NameText.Shape
                        .TextHAligin = SdoTextHAlignTypes.中央揃え
                        If .TextFontName <> headerJointNameFont _
                        OrElse .TextFontHeight <> headerJointFontHeight _
                        OrElse .TextColor <> headerJointTextColor _
                        OrElse .TextFontStyle <> headerJointTextStyle Then
                            headerJointNameFont = .TextFontName
                            headerJointFontHeight = .TextFontHeight
                            headerJointTextColor = .TextColor
                            headerJointTextStyle = .TextFontStyle
                            Exit For
                        End If
                    End With
                End If
            Next
            ' A header joint with a shape gets a label only while it has a Master; without one,
            ' its existing label is removed in the Else branch.
            For Each headerJointItem In _tubingSystem.HeaderJoints
                If headerJointItem.Shape IsNot Nothing Then
                    If headerJointItem.Master IsNot Nothing Then
                        Dim pinPoint As New SdoPoint(headerJointItem.Shape.Pin.X, headerJointItem.Shape.Pin.Y)
                        Dim myCaption As String = ""

                        ' Caption is the shortened user text plus a line break when the text is
                        ' not blank, then Master.Model unshortened. Example: text H1 and model M
                        ' give H1, CRLF, M; blank text gives just M.
                        If headerJointItem.Text.Trim() <> "" Then
                            myCaption = myCaption & TextTools.SetEllipsis(headerJointItem.Text, maxLength, True) & vbCrLf
                        End If
                        myCaption = myCaption & headerJointItem.Master.Model
                        Dim myText As SdoTextShape = Nothing
                        Dim layerKey As Integer = _tubingSystem.ConvertToFloorLayerKey(measureTypeLayerKey, headerJointItem.FloorKey)
                        If headerJointItem.NameText Is Nothing Then
                            ' The label is placed half the joint's size away from its pin, on the
                            ' side given by Direction, with a separate anchor for each side.
                            ' Example: down with height 20 at pin (100, 50) gives (100, 60),
                            ' anchored bottom-left. A direction outside the four cases leaves the
                            ' label on the pin with its default anchor.
                            myText = _tubingSystem.SdoPage.Shapes.AddText(pinPoint.X, pinPoint.Y, myCaption, layerKey)

                            Select Case headerJointItem.Direction
                                Case HeaderJointDirectionKeys.down
                                    myText.Pin = New SdoPoint(pinPoint.X, pinPoint.Y + headerJointItem.Shape.Height / 2)
                                    myText.PinType = SdoShapePinTypes.LeftBottom
                                Case HeaderJointDirectionKeys.up
                                    myText.Pin = New SdoPoint(pinPoint.X, pinPoint.Y - headerJointItem.Shape.Height / 2)
                                    myText.PinType = SdoShapePinTypes.RightBottom
                                Case HeaderJointDirectionKeys.left
                                    myText.Pin = New SdoPoint(pinPoint.X + headerJointItem.Shape.Width / 2, pinPoint.Y)
                                    myText.PinType = SdoShapePinTypes.LeftMiddle
                                Case HeaderJointDirectionKeys.right
                                    myText.Pin = New SdoPoint(pinPoint.X - headerJointItem.Shape.Width / 2, pinPoint.Y)
                                    myText.PinType = SdoShapePinTypes.LeftTop
                            End Select

                            ' The Comment is created after placement, so InitialPoint takes the
                            ' pin that has already been moved.
                            headerJointNamedComment = _tubingSystem.Comments.Add() ' 添加标注信息
                            headerJointNamedComment.Status = CommentStatusKeys.JointsNumber
                            headerJointNamedComment.Shape = myText
                            headerJointNamedComment.InitialPoint = myText.Pin
                            headerJointNamedComment.OwnerObject = headerJointItem
                            myText.Tag = headerJointNamedComment
                            headerJointItem.NameText = headerJointNamedComment ' 添加上对于标注的引用

                            myText.TextHAligin = SdoTextHAlignTypes.中央揃え
                        Else
                            ' Existing label keeps its place; its text and floor layer are
                            ' rewritten.
                            myText = headerJointItem.NameText.Shape
                            myText.Text = myCaption
                            myText.LayerKey = layerKey
                        End If
                        ' The scanned style is applied to new and existing header joint labels
                        ' alike.
                        myText.TextFontName = headerJointNameFont
                        myText.TextFontHeight = headerJointFontHeight
                        myText.TextColor = headerJointTextColor
                        myText.TextFontStyle = headerJointTextStyle
                        myText.Refresh()
                    Else
                        ' Without a Master, the label shape, the Comment and the reference are
                        ' removed together.
                        If headerJointItem.NameText IsNot Nothing Then
                            _tubingSystem.SdoPage.Shapes.Remove(headerJointItem.NameText.Shape, True)
                            _tubingSystem.Comments.Remove(headerJointItem.NameText)
                            headerJointItem.NameText = Nothing
                        End If
                    End If
                End If
            Next
        End If

        ' 刷新FlowSelector
        If _tubingSystem.FlowSelectors.Count > 0 Then
            ' Separate holders for the name Comment and the room Comment; the room holder is reset
            ' to Nothing for each flow selector further down.
            Dim flowSelectorNamedComment As Comment = Nothing
            Dim flowSelectorRoomNamedComment As Comment = Nothing
            ' Same style scan as above, except that the labels it visits are set to left
            ' alignment. The refresh below sets centre alignment again on each label it handles.
            Dim flowSelectorNameFont As String = "Arial"
            Dim flowSelectorFontHeight As Single = 10.0F
            Dim flowSelectorTextColor As Color = Drawing.Color.DarkGreen
            Dim flowSelectorTextStyle As FontStyle = FontStyle.Regular
            For Each flowSelectorItem In _tubingSystem.FlowSelectors
                If flowSelectorItem.NameText IsNot Nothing Then
                    With flowSelectorItem.NameText.Shape
                        .TextHAligin = SdoTextHAlignTypes.左揃え
                        If .TextFontName <> flowSelectorNameFont _
                        OrElse .TextFontHeight <> flowSelectorFontHeight _
                        OrElse .TextColor <> flowSelectorTextColor _
                        OrElse .TextFontStyle <> flowSelectorTextStyle Then
                            flowSelectorNameFont = .TextFontName
                            flowSelectorFontHeight = .TextFontHeight
                            flowSelectorTextColor = .TextColor
                            flowSelectorTextStyle = .TextFontStyle
                            Exit For
                        End If
                    End With
                End If
            Next
            For Each flowSelectorItem In _tubingSystem.FlowSelectors
                ' Single-unit masters are checked for one case: exactly one indoor unit is
                ' connected below, and that unit reports more than one inner flow selector unit.
                ' When that holds, the name and room labels of this flow selector are removed and
                ' the item is skipped, with no icons drawn for it.
                If flowSelectorItem.Master IsNot Nothing AndAlso flowSelectorItem.Master.IsMulti = False Then
                    Dim innerIUlist As List(Of IndoorUnit) = Me._tubingSystem.Connection. _
                                GetBottomConnectedIndoorUnits(flowSelectorItem, Nothing)
                    If innerIUlist IsNot Nothing AndAlso innerIUlist.Count > 0 AndAlso innerIUlist.Count = 1 AndAlso innerIUlist(0).GetDxInnerFsUnits().Count > 1 Then
                        If flowSelectorItem.NameText IsNot Nothing Then
                            ' The shape is checked for Nothing before it is removed; the Comment
                            ' and the reference are cleared either way.
                            If flowSelectorItem.NameText.Shape IsNot Nothing Then
                                _tubingSystem.SdoPage.Shapes.Remove(flowSelectorItem.NameText.Shape, True)
                            End If
                            '单体Multi-FS，才需要跟switch一样，显示fs的名字，故先移除那些原本已经在图面上的fs的name text.
                            _tubingSystem.Comments.Remove(flowSelectorItem.NameText)
                            flowSelectorItem.NameText = Nothing
                        End If
                        If flowSelectorItem.RoomNameText IsNot Nothing Then
                            If flowSelectorItem.RoomNameText.Shape IsNot Nothing Then
                                _tubingSystem.SdoPage.Shapes.Remove(flowSelectorItem.RoomNameText.Shape, True)
                            End If
                            _tubingSystem.Comments.Remove(flowSelectorItem.RoomNameText)
                            flowSelectorItem.RoomNameText = Nothing
                        End If
                        Continue For
                    End If
                End If
                ' Labels are built only when both a shape and a Master exist; items lacking either
                ' keep their labels untouched.
                If flowSelectorItem.Shape IsNot Nothing And flowSelectorItem.Master IsNot Nothing Then
                    Dim pinPoint As New SdoPoint(flowSelectorItem.Shape.Pin.X, flowSelectorItem.Shape.Pin.Y)
                    Dim myCaption As String = ""

                    ' Caption uses the item's own ModelName, not Master.Model as header joints do;
                    ' the user text is shortened and the model name is not.
                    If flowSelectorItem.Text.Trim() <> "" Then
                        myCaption = myCaption & TextTools.SetEllipsis(flowSelectorItem.Text, maxLength, True) & vbCrLf
                    End If
                    myCaption = myCaption & flowSelectorItem.ModelName

                    If flowSelectorItem.Count > 1 Then
                        Dim modelNumber As String = flowSelectorItem.Master.Key
                    End If


                    Dim myText As SdoTextShape = Nothing
                    Dim layerKey As Integer = _tubingSystem.ConvertToFloorLayerKey(measureTypeLayerKey, flowSelectorItem.FloorKey)
                    If flowSelectorItem.NameText Is Nothing Then
                        myText = _tubingSystem.SdoPage.Shapes.AddText(pinPoint.X, pinPoint.Y, myCaption, layerKey)

                        ' Unlike header joints, the Comment is created before the label is moved,
                        ' so InitialPoint first takes the AddText pin and is overwritten once the
                        ' label is placed.
                        flowSelectorNamedComment = _tubingSystem.Comments.Add() ' 添加标注信息
                        flowSelectorNamedComment.Status = CommentStatusKeys.JointsNumber
                        flowSelectorNamedComment.Shape = myText
                        flowSelectorNamedComment.InitialPoint = myText.Pin
                        flowSelectorNamedComment.OwnerObject = flowSelectorItem
                        myText.Tag = flowSelectorNamedComment

                        flowSelectorItem.NameText = flowSelectorNamedComment ' 添加上对于标注的引用
                        myText.TextHAligin = SdoTextHAlignTypes.中央揃え

                        ' SVTextWidth is a fixed inset of 5, combined with half the shape size for
                        ' each direction. Example: width 20, height 10 and pin (100, 50) give
                        ' (105, 55) anchored bottom-left for down, and (110, 40) for left.
                        Dim SVTextWidth As Integer = 5
                        Select Case flowSelectorItem.Direction
                            Case FlowSelectorDirectionKeys.down
                                myText.Pin = New SdoPoint(pinPoint.X - SVTextWidth + flowSelectorItem.Shape.Width / 2, pinPoint.Y + flowSelectorItem.Shape.Height / 2)
                                myText.PinType = SdoShapePinTypes.LeftBottom
                            Case FlowSelectorDirectionKeys.up
                                myText.Pin = New SdoPoint(pinPoint.X + SVTextWidth - flowSelectorItem.Shape.Width / 2, pinPoint.Y - flowSelectorItem.Shape.Height / 2)
                                myText.PinType = SdoShapePinTypes.RightBottom
                            Case FlowSelectorDirectionKeys.left
                                myText.Pin = New SdoPoint(pinPoint.X + flowSelectorItem.Shape.Width / 2, pinPoint.Y - SVTextWidth - flowSelectorItem.Shape.Height / 2)
                                myText.PinType = SdoShapePinTypes.LeftBottom
                            Case FlowSelectorDirectionKeys.right
                                myText.Pin = New SdoPoint(pinPoint.X - flowSelectorItem.Shape.Width / 2, pinPoint.Y - SVTextWidth - flowSelectorItem.Shape.Height / 2)
                                myText.PinType = SdoShapePinTypes.LeftTop
                        End Select

                        ' Needed because InitialPoint was recorded before the pin moved.
                        flowSelectorItem.NameText.InitialPoint = myText.Pin
                    Else
                        ' Existing label: alignment, text and layer are rewritten and the position
                        ' is kept.
                        myText = flowSelectorItem.NameText.Shape
                        myText.TextHAligin = SdoTextHAlignTypes.中央揃え
                        myText.Text = myCaption
                        myText.LayerKey = layerKey
                    End If
                    ' Name labels of flow selectors take the scanned font, height, colour and
                    ' style.
                    myText.TextFontName = flowSelectorNameFont
                    myText.TextFontHeight = flowSelectorFontHeight
                    myText.TextColor = flowSelectorTextColor
                    myText.TextFontStyle = flowSelectorTextStyle
                    myText.Refresh()

                    '#5069-刷新sv icon
                    Me.DrawFsSvIcons(flowSelectorItem, Nothing, layerKey, True, Nothing)

                    'show room name
                    Dim roomText As SdoTextShape = Nothing
                    ' The room label is shown only when the item has both a Room and a non-empty
                    ' RoomName; otherwise an existing room label is removed together with its
                    ' ImageShape.
                    Dim RoomCapiton As String = flowSelectorItem.RoomName
                    ' Reset for each item so a Comment created for an earlier flow selector is not
                    ' carried over.
                    flowSelectorRoomNamedComment = Nothing
                    roomText = Nothing
                    If Not (flowSelectorItem.Room Is Nothing OrElse String.IsNullOrEmpty(flowSelectorItem.RoomName)) Then
                        If flowSelectorItem.RoomNameText Is Nothing Then
                            roomText = _tubingSystem.SdoPage.Shapes.AddText(pinPoint.X, pinPoint.Y, RoomCapiton, layerKey)
                            flowSelectorRoomNamedComment = _tubingSystem.Comments.Add()
                            flowSelectorRoomNamedComment.Status = CommentStatusKeys.JointsNumber
                            flowSelectorRoomNamedComment.Shape = roomText
                            flowSelectorRoomNamedComment.InitialPoint = roomText.Pin
                            flowSelectorRoomNamedComment.OwnerObject = flowSelectorItem
                            roomText.Tag = flowSelectorRoomNamedComment
                            flowSelectorItem.RoomNameText = flowSelectorRoomNamedComment
                            ' The room Comment's Key is also stored on the item as
                            ' RoomNameShapeKey.
                            flowSelectorItem.RoomNameShapeKey = flowSelectorRoomNamedComment.Key
                            roomText.TextHAligin = SdoTextHAlignTypes.中央揃え

                            ' Placement depends on the master: multi masters use Direction with
                            ' offsets of 10 and 5, and single masters always use one rule.
                            ' Example: a single master with width 20, height 10 and pin (100, 50)
                            ' gives (105, 35), anchored bottom-left.
                            Dim offsetRoomTextX As Integer = 10
                            Dim offsetRoomTextY As Integer = 5
                            If flowSelectorItem.Master.IsMulti Then
                                Select Case flowSelectorItem.Direction
                                    Case FlowSelectorDirectionKeys.down
                                        roomText.Pin = New SdoPoint(pinPoint.X - offsetRoomTextY + flowSelectorItem.Shape.Width / 2, pinPoint.Y - flowSelectorItem.Shape.Height / 2)
                                        roomText.PinType = SdoShapePinTypes.LeftBottom
                                    Case FlowSelectorDirectionKeys.up
                                        roomText.Pin = New SdoPoint(pinPoint.X + offsetRoomTextY - flowSelectorItem.Shape.Width / 2, pinPoint.Y + flowSelectorItem.Shape.Height / 2)
                                        roomText.PinType = SdoShapePinTypes.RightBottom
                                    Case FlowSelectorDirectionKeys.left
                                        roomText.Pin = New SdoPoint(pinPoint.X - offsetRoomTextX - flowSelectorItem.Shape.Width / 2, pinPoint.Y - offsetRoomTextY - flowSelectorItem.Shape.Height / 2)
                                        roomText.PinType = SdoShapePinTypes.LeftBottom
                                    Case FlowSelectorDirectionKeys.right
                                        roomText.Pin = New SdoPoint(pinPoint.X - flowSelectorItem.Shape.Width / 2, pinPoint.Y - offsetRoomTextY + flowSelectorItem.Shape.Height / 2)
                                        roomText.PinType = SdoShapePinTypes.LeftTop
                                End Select
                            Else
                                roomText.Pin = New SdoPoint(pinPoint.X - offsetRoomTextY + flowSelectorItem.Shape.Width / 2, pinPoint.Y - offsetRoomTextY - flowSelectorItem.Shape.Height)
                                roomText.PinType = SdoShapePinTypes.LeftBottom
                            End If
                            ' Records the placed position, since the Comment was created at the
                            ' AddText pin.
                            flowSelectorItem.RoomNameText.InitialPoint = roomText.Pin
                        Else
                            roomText = flowSelectorItem.RoomNameText.Shape
                            roomText.TextHAligin = SdoTextHAlignTypes.中央揃え
                            roomText.Text = RoomCapiton
                        End If
                        ' Room text uses the scanned font, height and style but is always red,
                        ' whatever the scanned colour is.
                        roomText.TextFontName = flowSelectorNameFont
                        roomText.TextFontHeight = flowSelectorFontHeight
                        roomText.TextColor = Color.Red
                        roomText.TextFontStyle = flowSelectorTextStyle
                        roomText.Refresh()
                    Else
                        If flowSelectorItem.RoomNameText IsNot Nothing Then
                            If flowSelectorItem.RoomNameText.Shape IsNot Nothing Then
                                _tubingSystem.SdoPage.Shapes.Remove(flowSelectorItem.RoomNameText.Shape, True)
                                ' ImageShape is removed only when the text shape exists; the
                                ' Comment and the reference are cleared in both cases.
                                If flowSelectorItem.RoomNameText.ImageShape IsNot Nothing Then
                                    _tubingSystem.SdoPage.Shapes.Remove(flowSelectorItem.RoomNameText.ImageShape, True)
                                End If
                            End If
                            _tubingSystem.Comments.Remove(flowSelectorItem.RoomNameText)
                            flowSelectorItem.RoomNameText = Nothing
                        End If
                    End If

                End If
            Next
        End If


        ' 刷新ShutoffValve
        If _tubingSystem.ShutoffValves.Count > 0 Then
            ' Shutoff valve defaults differ from the others only in black text. The scan works the
            ' same way and sets left alignment on the labels it visits.
            Dim shutoffValveNamedComment As Comment = Nothing
            Dim shutoffValveRoomNamedComment As Comment = Nothing
            Dim shutoffValveNameFont As String = "Arial"
            Dim shutoffValveFontHeight As Single = 10.0F
            Dim shutoffValveTextColor As Color = Drawing.Color.Black
            Dim shutoffValveTextStyle As FontStyle = FontStyle.Regular
            For Each shutoffValveItem In _tubingSystem.ShutoffValves
                If shutoffValveItem.NameText IsNot Nothing Then
                    With shutoffValveItem.NameText.Shape
                        .TextHAligin = SdoTextHAlignTypes.左揃え
                        If .TextFontName <> shutoffValveNameFont _
                        OrElse .TextFontHeight <> shutoffValveFontHeight _
                        OrElse .TextColor <> shutoffValveTextColor _
                        OrElse .TextFontStyle <> shutoffValveTextStyle Then
                            shutoffValveNameFont = .TextFontName
                            shutoffValveFontHeight = .TextFontHeight
                            shutoffValveTextColor = .TextColor
                            shutoffValveTextStyle = .TextFontStyle
                            Exit For
                        End If
                    End With
                End If
            Next
            For Each shutoffValveItem In _tubingSystem.ShutoffValves
                ' Same requirement as for flow selectors, a shape and a Master, but with no
                ' single-unit skip.
                If shutoffValveItem.Shape IsNot Nothing And shutoffValveItem.Master IsNot Nothing Then
                    Dim pinPoint As New SdoPoint(shutoffValveItem.Shape.Pin.X, shutoffValveItem.Shape.Pin.Y)
                    Dim myCaption As String = ""
                    ' Caption is Master.Model alone; the valve's own text is neither shown nor
                    ' shortened.
                    myCaption = myCaption & shutoffValveItem.Master.Model

                    Dim myText As SdoTextShape = Nothing
                    Dim layerKey As Integer = _tubingSystem.ConvertToFloorLayerKey(measureTypeLayerKey, shutoffValveItem.FloorKey)
                    If shutoffValveItem.NameText Is Nothing Then
                        myText = _tubingSystem.SdoPage.Shapes.AddText(pinPoint.X, pinPoint.Y, myCaption, layerKey)

                        shutoffValveNamedComment = _tubingSystem.Comments.Add() ' 添加标注信息
                        shutoffValveNamedComment.Status = CommentStatusKeys.JointsNumber
                        shutoffValveNamedComment.Shape = myText
                        shutoffValveNamedComment.InitialPoint = myText.Pin
                        shutoffValveNamedComment.OwnerObject = shutoffValveItem
                        myText.Tag = shutoffValveNamedComment

                        shutoffValveItem.NameText = shutoffValveNamedComment ' 添加上对于标注的引用
                        myText.TextHAligin = SdoTextHAlignTypes.中央揃え

                        Dim SVTextWidth As Integer = 5

                        ' A new label is always placed like a flow selector facing down, at X -5 +
                        ' width/2 and Y + height/2, anchored bottom-left; no direction is
                        ' consulted.
                        myText.Pin = New SdoPoint(pinPoint.X - SVTextWidth + shutoffValveItem.Shape.Width / 2, pinPoint.Y + shutoffValveItem.Shape.Height / 2)
                        myText.PinType = SdoShapePinTypes.LeftBottom

                        shutoffValveItem.NameText.InitialPoint = myText.Pin
                    Else
                        myText = shutoffValveItem.NameText.Shape
                        myText.TextHAligin = SdoTextHAlignTypes.中央揃え
                        myText.Text = myCaption
                        myText.LayerKey = layerKey
                    End If
                    myText.TextFontName = shutoffValveNameFont
                    myText.TextFontHeight = shutoffValveFontHeight
                    myText.TextColor = shutoffValveTextColor
                    myText.TextFontStyle = shutoffValveTextStyle
                    myText.Refresh()

                    '#5069-刷新sv icon
                    Me.DrawFsSvIcons(Nothing, shutoffValveItem, layerKey, True, Nothing)

                    'show room name
                    Dim roomText As SdoTextShape = Nothing
                    Dim RoomCapiton As String = shutoffValveItem.RoomName
                    shutoffValveRoomNamedComment = Nothing
                    roomText = Nothing
                    ' Same room-label condition as for flow selectors: a Room and a non-empty
                    ' RoomName.
                    If Not (shutoffValveItem.Room Is Nothing OrElse String.IsNullOrEmpty(shutoffValveItem.RoomName)) Then
                        If shutoffValveItem.RoomNameText Is Nothing Then
                            roomText = _tubingSystem.SdoPage.Shapes.AddText(pinPoint.X, pinPoint.Y, RoomCapiton, layerKey)
                            shutoffValveRoomNamedComment = _tubingSystem.Comments.Add()
                            shutoffValveRoomNamedComment.Status = CommentStatusKeys.JointsNumber
                            shutoffValveRoomNamedComment.Shape = roomText
                            shutoffValveRoomNamedComment.InitialPoint = roomText.Pin
                            shutoffValveRoomNamedComment.OwnerObject = shutoffValveItem
                            roomText.Tag = shutoffValveRoomNamedComment
                            shutoffValveItem.RoomNameText = shutoffValveRoomNamedComment
                            shutoffValveItem.RoomNameShapeKey = shutoffValveRoomNamedComment.Key
                            roomText.TextHAligin = SdoTextHAlignTypes.中央揃え

                            Dim offsetRoomTextY As Integer = 5

                            ' Same room placement as a single-master flow selector. Example: width
                            ' 20, height 10 and pin (100, 50) give (105, 35).
                            roomText.Pin = New SdoPoint(pinPoint.X - offsetRoomTextY + shutoffValveItem.Shape.Width / 2, pinPoint.Y - offsetRoomTextY - shutoffValveItem.Shape.Height)
                            roomText.PinType = SdoShapePinTypes.LeftBottom

                            shutoffValveItem.RoomNameText.InitialPoint = roomText.Pin

                            ' Styling is repeated in both branches here rather than placed after
                            ' them; either way the room text ends up red with the scanned font,
                            ' height and style.
                            roomText.TextFontName = shutoffValveNameFont
                            roomText.TextFontHeight = shutoffValveFontHeight
                            roomText.TextColor = Color.Red
                            roomText.TextFontStyle = shutoffValveTextStyle
                            roomText.Refresh()
                        Else
                            roomText = shutoffValveItem.RoomNameText.Shape
                            roomText.TextHAligin = SdoTextHAlignTypes.中央揃え
                            roomText.Text = RoomCapiton
                            roomText.TextFontName = shutoffValveNameFont
                            roomText.TextFontHeight = shutoffValveFontHeight
                            roomText.TextColor = Color.Red
                            roomText.TextFontStyle = shutoffValveTextStyle
                            roomText.Refresh()
                        End If
                    Else
                        ' Without a room name, the text shape, its ImageShape, the Comment and the
                        ' reference are cleared as for flow selectors.
                        If shutoffValveItem.RoomNameText IsNot Nothing Then
                            If shutoffValveItem.RoomNameText.Shape IsNot Nothing Then
                                _tubingSystem.SdoPage.Shapes.Remove(shutoffValveItem.RoomNameText.Shape, True)
                                If shutoffValveItem.RoomNameText.ImageShape IsNot Nothing Then
                                    _tubingSystem.SdoPage.Shapes.Remove(shutoffValveItem.RoomNameText.ImageShape, True)
                                End If
                            End If
                            _tubingSystem.Comments.Remove(shutoffValveItem.RoomNameText)
                            shutoffValveItem.RoomNameText = Nothing
                        End If
                    End If

                End If
            Next
        End If
    End Sub

End Class
