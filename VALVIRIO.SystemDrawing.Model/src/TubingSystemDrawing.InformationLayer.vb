' Rebuilds every annotation of one tubing-system diagram, reached through the _tubingSystem field,
' in a single long pass. Each label is a Comment in _tubingSystem.Comments that links a text
' shape, whose Tag points back to the Comment, to an OwnerObject and a Status. Every section finds
' its labels by scanning Comments for that Status and owner, then updates them or creates them.
' The sections run in a fixed order: outdoor units, indoor units, highlights and load errors,
' ventilators, joints, leak-detector interfaces, pipe size texts and package labels. The cleanup
' passes come last, because they delete Comments whose owner has left its collection and texts
' whose Comment has no owner.
Option Strict Off
Option Explicit On

Imports VALVIRIO.Drawing
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystemDrawing

       'オブジェクトのInformationレイヤーを再描画する
       Public Sub RefreshInformationLayer(ByVal Optional isPrintOut As Boolean = False, ByVal Optional pdfPiping As Boolean = False)
           ' Rebuilds the annotation layer of the diagram: unit labels, capacity columns,
           ' accessory icons, error markers, pipe size texts and lead lines. It then drops
           ' annotations whose owners are gone. When AfterEditEventCancel is set, nothing is
           ' cleared or redrawn.
           If Me._tubingSystem.AfterEditEventCancel Then
               Exit Sub
           End If

           ' i is not a loop counter. It holds the floor-converted layer key of the object
           ' currently being labelled, set from ConvertToFloorLayerKey for each outdoor unit,
           ' indoor unit, leak-detector interface and pipe. The AddText calls for that object read
           ' it, so any new section must assign it before creating shapes, or they land on the
           ' previous object's floor.
           Dim i As Integer

           '予約レイヤーを取得
           Dim tmpReserveLayerKeys As New List(Of ReservedLayerKeys)
           ' Shapes on these reserved layers do not survive a refresh. Anything placed on them
           ' has to be drawn again below or by the routines called from here.
           tmpReserveLayerKeys.Add(ReservedLayerKeys.Information)
           ' All five keys go to RemoveShapesByLayerKeys in a single call. Adding a key to this
           ' list therefore makes every refresh delete that layer's shapes before anything is
           ' redrawn.
           tmpReserveLayerKeys.Add(ReservedLayerKeys.TubingSize)
           tmpReserveLayerKeys.Add(ReservedLayerKeys.Elevation)
           tmpReserveLayerKeys.Add(ReservedLayerKeys.Debug)
           tmpReserveLayerKeys.Add(ReservedLayerKeys.RefrigerantInformation)

           'Informationレイヤーのオブジェクトをすべて削除
           Me._tubingSystem.Drawing.RemoveShapesByLayerKeys(Me._tubingSystem.SdoPage, tmpReserveLayerKeys)

           'システム区分
           Dim tmpSystemDivision = _tubingSystem.SystemDivision
           Dim tmpOUModelNameOffset As SdoPoint = _tubingSystem.OwnerCollection.Document.AppConfig(AppConfig.TextOffsetKeys.OutdoorUnit_ModelName)
           Dim tmpOUDrawingNumberOffset As SdoPoint = _tubingSystem.OwnerCollection.Document.AppConfig(AppConfig.TextOffsetKeys.OutdoorUnit_DrawingNumber)
           ' The display flags are read once, so every unit in this pass is drawn with the same
           ' settings.
           Dim tmpIsEquivalentLength As Boolean = _tubingSystem.OwnerCollection.Document.Properties.ShowEquivalentLength
           ' These three flags are shared by the outdoor-unit and indoor-unit capacity lines, so
           ' switching one off removes that line from both kinds of unit in the same refresh.
           ' tmpIsEquivalentLength is read only in the pipe size text section.
           Dim tmpIsRatedCapacity As Boolean = _tubingSystem.OwnerCollection.Document.Properties.ShowRatedCapacity
           Dim tmpIsRequiredCapacity As Boolean = _tubingSystem.OwnerCollection.Document.Properties.ShowRquiredCapacity
           Dim tmpIsCorrectedCapacity As Boolean = _tubingSystem.OwnerCollection.Document.Properties.ShowCorrectedCapacity
           ' ShowCapabillities is read only in the indoor-unit loop. Outdoor units have no
           ' capabilities line, so this flag has no effect on them.
           Dim tmpCapabillities As Boolean = _tubingSystem.OwnerCollection.Document.Properties.ShowCapabillities

           'OutdoorUnitLayer =============================================================================================================

           '室外機オブジェクト
           Dim tmpOUModelFont As String = "Arial"
           Dim tmpOUModelFontHeight As Single = 10
           Dim tmpOUModelFontStyle As FontStyle = FontStyle.Regular
           Dim tmpOUModelColor As Color = Color.Black
           ' Layer key 108 is shared by the outdoor-unit, indoor-unit and LDIF labels and icons.
           ' The Mod 1000 and exact-match sweeps further down test for the same number.
           Dim tmpOUModelLayerkey As Integer = 108

           '最初の室外機のフォントとサイズを保持
           For Each commentItem As Comment In _tubingSystem.Comments
               ' Adopts the style of the first outdoor-unit model label whose font, height, style
               ' or color differs from the defaults, so new labels match a user's restyling. If
               ' every label is at the defaults, the defaults stay.
               If commentItem.Status = CommentStatusKeys.OU_ModelNumber Then
                   ' The Comment's Shape is assigned to an SdoTextShape without a cast. Option
                   ' Strict Off at the top of the file allows this implicit narrowing, which
                   ' throws InvalidCastException at run time if the shape is another type. Every
                   ' OU_ModelNumber Comment must therefore hold a text shape.
                   Dim outdoorUnitNumberText As SdoTextShape = commentItem.Shape

                   ' The color test uses the System.Drawing Color inequality operator, which
                   ' compares the known-color identity and name as well as the ARGB value. A text
                   ' colored with an ARGB black that was not made from Color.Black therefore
                   ' counts as different, and its style is adopted.
                   If outdoorUnitNumberText.TextFontName <> tmpOUModelFont _
                       OrElse outdoorUnitNumberText.TextFontHeight <> tmpOUModelFontHeight _
                       OrElse outdoorUnitNumberText.TextFontStyle <> tmpOUModelFontStyle _
                       OrElse outdoorUnitNumberText.TextColor <> tmpOUModelColor Then
                       tmpOUModelFont = outdoorUnitNumberText.TextFontName
                       tmpOUModelFontHeight = outdoorUnitNumberText.TextFontHeight
                       tmpOUModelFontStyle = outdoorUnitNumberText.TextFontStyle
                       tmpOUModelColor = outdoorUnitNumberText.TextColor
                       Exit For
                   Else
                       outdoorUnitNumberText = Nothing
                   End If
               End If
           Next
           ' For each outdoor unit this builds or updates the label stack in order: drawing
           ' number and model, capacity lines, cooling-only line, set number. It then groups the
           ' labels and keeps the lead line in step with where the group sits.
           For Each outdoorUnit As OutdoorUnit In _tubingSystem.OutdoorUnits
               '再描画
               If Not outdoorUnit.Shape Is Nothing And Not outdoorUnit.Master Is Nothing Then
                   ' oduPoint is a fresh SdoPoint built from the pin coordinates and is only read,
                   ' to compute the default label point. The offsets are added to the separate
                   ' textPoint, so the unit's own pin is never changed by this code.
                   Dim oduPoint As New SdoPoint(outdoorUnit.Shape.Pin.X, outdoorUnit.Shape.Pin.Y)
                   ' commentItem stays Nothing until a model-number Comment owned by this unit is
                   ' found. Nothing then selects the branch that creates both the text and its
                   ' Comment, and the grouping and lead-line code later reads commentItem in
                   ' either case.
                   Dim commentItem As Comment = Nothing
                   ' There is no Exit For, so if one unit owns several model-number comments, the
                   ' last one in Comments is used.
                   For Each cItem As Comment In _tubingSystem.Comments
                       Dim status As CommentStatusKeys = cItem.Status
                       If status = CommentStatusKeys.OU_ModelNumber Then
                           If cItem.OwnerObject Is outdoorUnit Then
                               commentItem = cItem
                           End If
                       End If
                   Next
                   Dim textShape As SdoTextShape = Nothing
                   ' newItems gathers this unit's label shapes in stacking order. It feeds both
                   ' column-alignment passes, the page-membership check and the grouping step, so
                   ' a label left out of it is neither aligned nor grouped with the unit.
                   Dim newItems As New SdoShapeList
                   ' The default label point is the unit pin offset by 55 in X and 50 in Y.
                   ' Example: a pin at (100, 200) gives (155, 250).
                   Dim textPoint As New SdoPoint(oduPoint.X + 40.0, oduPoint.Y + 40.0)
                   textPoint.X += 15.0
                   textPoint.Y += 10.0

                   Dim strText As String = ""
                   ' Names longer than 24 characters are shortened by SetEllipsis. An empty
                   ' drawing number adds no line, so the model name becomes the first line.
                   Dim drawingNum As String = TextTools.SetEllipsis(outdoorUnit.DrawingNumber, 24, False)
                   ' Each part that is present ends with vbNewLine, so the shape text has one line
                   ' per part. Example: a drawing number "A-1" and a model name "X" give "A-1", a
                   ' line break, then "X".
                   strText += If(drawingNum = "", "", drawingNum & vbNewLine)

                   ' 中型PAC 室外機モデル名
                   Dim tmpOUType As OutdoorUnit = _tubingSystem.OutdoorUnits.Typical
                   ' When SetOutdoorUnit is present, every outdoor unit gets the text looked up
                   ' with the typical unit's AntiCorrosion value, not its own model name.
                   If (Not _tubingSystem.SetOutdoorUnit Is Nothing) Then
                       ' SetOutdoorUnit.ModelName receives the AntiCorrosion value of
                       ' OutdoorUnits.Typical. Typical is read without a Nothing check, so this
                       ' branch requires a typical unit whenever SetOutdoorUnit is set.
                       strText += _tubingSystem.SetOutdoorUnit.ModelName(tmpOUType.AntiCorrosion)
                   Else
                       strText &= outdoorUnit.GetModelName()
                   End If

                   ' i holds the floor-specific form of layer 108 for this unit and is reused for
                   ' every label this unit creates.
                   i = _tubingSystem.ConvertToFloorLayerKey(tmpOUModelLayerkey, outdoorUnit.FloorKey)

                   ' A new label records its creation pin as InitialPoint. The lead-line logic
                   ' below compares the current pin against it to tell whether the label has been
                   ' moved.
                   If commentItem Is Nothing Then
                       ' A new label is created at the default point on the floor layer in i. It
                       ' is styled with the font, height, style and color adopted above, so it
                       ' matches the first model label the user restyled.
                       textShape = _tubingSystem.SdoPage.Shapes.AddText(textPoint.X, textPoint.Y, strText, i)
                       textShape.PinType = SdoShapePinTypes.LeftTop
                       textShape.TextFontName = tmpOUModelFont
                       textShape.TextFontHeight = tmpOUModelFontHeight
                       textShape.TextFontStyle = tmpOUModelFontStyle
                       textShape.TextColor = tmpOUModelColor
                       textShape.FillDraw = True
                       ' The paper-colored fill covers pipes and lead lines that pass behind the
                       ' text.
                       textShape.FillColor = GlobalModule.SpgDrawingConfig.PaperColor
                       ' Comments.Add returns a new record that is filled in here. Status and
                       ' OwnerObject are the pair that every later lookup and the orphan cleanup
                       ' at the end match on. Both must be set for the label to be found again on
                       ' the next refresh instead of being created a second time.
                       commentItem = _tubingSystem.Comments.Add
                       commentItem.Shape = textShape
                       commentItem.Status = CommentStatusKeys.OU_ModelNumber
                       commentItem.OwnerObject = outdoorUnit
                       commentItem.InitialPoint = textShape.Pin
                       ' Tag points from the shape back to its Comment. The alignment passes cast
                       ' the Tag of every text in newItems to Comment, and the drawer-line and
                       ' fill passes at the end of the method read it as well.
                       textShape.Tag = commentItem
                   Else
                       textShape = commentItem.Shape
                       ' The text is rebuilt from the drawing number and model name on every
                       ' refresh. Any text typed directly into a model label is replaced, while
                       ' the label's position, font and color are kept.
                       textShape.Text = strText
                       ' For an existing label, textPoint is taken from where the label sits now,
                       ' so the lines stacked from it follow a label the user has moved.
                       textPoint = textShape.Pin
                   End If
                   ' Refresh runs before textShape is handed to the capacity helpers and before
                   ' its Height is read for stacking, so both work from the text just assigned.
                   textShape.Refresh()
                   newItems.Add(textShape)

                   ' Each capacity line is added when its display flag is on, and its old comment
                   ' is removed when the flag is off.
                   If tmpIsCorrectedCapacity = True Then
                       ' The capacity value shapes that the alignment passes look for in newItems
                       ' are added only by these helper calls, since nothing else in this loop
                       ' creates them. Each call gets the stack point, the model text and the
                       ' shared newItems list.
                       CreateOutdoorUnitComment(textPoint, textShape, outdoorUnit, UnitCommentKeys.CorrectedCapacity, newItems)
                   Else
                       ' With the flag off, RemoveOutdoorUnitComment is called for the same key
                       ' instead. Each of the three capacity keys therefore gets exactly one of
                       ' the two calls per unit on every refresh.
                       RemoveOutdoorUnitComment(outdoorUnit, UnitCommentKeys.CorrectedCapacity)
                   End If
                   If tmpIsRequiredCapacity = True Then
                       CreateOutdoorUnitComment(textPoint, textShape, outdoorUnit, UnitCommentKeys.RequiredCapacity, newItems)
                   Else
                       RemoveOutdoorUnitComment(outdoorUnit, UnitCommentKeys.RequiredCapacity)
                   End If
                   If tmpIsRatedCapacity = True Then
                       CreateOutdoorUnitComment(textPoint, textShape, outdoorUnit, UnitCommentKeys.RatedCapacity, newItems)
                   Else
                       RemoveOutdoorUnitComment(outdoorUnit, UnitCommentKeys.RatedCapacity)
                   End If
                   '****************************************************************************************************************************************************
                   ' 室外機コメントの数値部分の右上揃え　2016/09/05
                   '****************************************************************************************************************************************************
                   ' 最大幅を取得
                   Dim targetMaxWidthCooling As Double = 0 ' 冷房列
                   Dim targetMaxWidthHeating As Double = 0 ' 暖房列
                   ' First pass only measures. It records the widest cooling and heating value
                   ' shapes among the labels collected for this unit, so the second pass can line
                   ' the columns up.
                   For Each commentShape In newItems
                       ' Every text in newItems is expected to carry a Comment in its Tag, because
                       ' CType here throws on any other tag. All labels created directly in this
                       ' loop are tagged that way.
                       If commentShape.ShapeType = SdoShapeTypes.テキスト Then
                           ' kW statuses are not measured. The kW column is the last one, so no
                           ' column is placed after it and its width is never needed for an
                           ' offset.
                           Select Case CType(commentShape.Tag, Comment).Status
                               Case CommentStatusKeys.OU_CoolCapacity, CommentStatusKeys.OU_RequiredCooling, CommentStatusKeys.OU_CorrectedCooling ' 冷房列
                                   ' Each maximum starts at 0, so a column with no entries adds
                                   ' nothing to the offsets. Example: with no heating entries, kW
                                   ' texts go at the cooling pin X plus the widest cooling width
                                   ' plus the 1.0 gap.
                                   targetMaxWidthCooling = Math.Max(targetMaxWidthCooling, commentShape.Width)
                               Case CommentStatusKeys.OU_HeatCapacity, CommentStatusKeys.OU_RequiredHeating, CommentStatusKeys.OU_CorrectedHeating ' 暖房列
                                   targetMaxWidthHeating = Math.Max(targetMaxWidthHeating, commentShape.Width)
                           End Select
                       End If
                   Next
                   Dim addLeftMarginCooling As Double = 0 ' 冷房列差分の格納
                   Dim addLeftMarginHeating As Double = 0 ' 暖房列差分の格納
                   Dim basePointCooling As SdoPoint ' Pin用 冷房列基準点座標格納
                   ' Second pass applies the widths measured above. In newItems, a cooling-column
                   ' entry must come before any heating or kW entry, because basePointCooling is
                   ' only assigned in the cooling case and the later columns are placed from it.
                   For Each commentShape In newItems
                       If commentShape.ShapeType = SdoShapeTypes.テキスト Then
                           Dim comment As Comment = CType(commentShape.Tag, Comment)
                           Dim valueTextShape As SdoTextShape = comment.Shape
                           Select Case comment.Status
                               Case CommentStatusKeys.OU_CoolCapacity, CommentStatusKeys.OU_RequiredCooling, CommentStatusKeys.OU_CorrectedCooling ' 冷房列
                                   If targetMaxWidthCooling <> commentShape.Width Then
                                       ' A value narrower than the widest in its column gets the
                                       ' difference as a left margin and is right-aligned, so
                                       ' every value in the column ends at the same X. Example:
                                       ' with widths 30 and 42, the narrower text gets a margin
                                       ' of 12.
                                       addLeftMarginCooling = targetMaxWidthCooling - commentShape.Width
                                       valueTextShape.TextMarginLeft = addLeftMarginCooling
                                   Else
                                       addLeftMarginCooling = 0
                                   End If
                                   ' 右揃え設定
                                   valueTextShape.TextHAligin = SdoTextHAlignTypes.右揃え
                                   commentShape.Refresh()
                                   ' Each cooling entry overwrites basePointCooling, so heating
                                   ' and kW entries use the pin of the most recent cooling entry
                                   ' before them in newItems. Only its X is read.
                                   basePointCooling = commentShape.Pin
                               Case CommentStatusKeys.OU_HeatCapacity, CommentStatusKeys.OU_RequiredHeating, CommentStatusKeys.OU_CorrectedHeating ' 暖房列
                                   ' The heating column starts just right of the widest cooling
                                   ' value. Example: a cooling pin at X 100 with a widest cooling
                                   ' text of 40 puts the heating text at X 140.5.
                                   commentShape.Pin = New SdoPoint(basePointCooling.X + targetMaxWidthCooling + (0.5), commentShape.Pin.Y)
                                   If targetMaxWidthHeating <> commentShape.Width Then
                                       addLeftMarginHeating = targetMaxWidthHeating - commentShape.Width
                                       valueTextShape.TextMarginLeft = addLeftMarginHeating
                                   Else
                                       addLeftMarginHeating = 0
                                   End If
                                   ' 右揃え設定
                                   valueTextShape.TextHAligin = SdoTextHAlignTypes.右揃え
                                   commentShape.Refresh()
                               Case CommentStatusKeys.OU_Kw, CommentStatusKeys.OU_RequiredKw, CommentStatusKeys.OU_CorrectedKw ' 力率列
                                   ' The kW column follows both value columns with a total gap of
                                   ' 1.0. Example: a cooling pin at X 100 with widest widths 40
                                   ' and 35 puts the kW text at X 176.
                                   commentShape.Pin = New SdoPoint(basePointCooling.X + targetMaxWidthCooling + targetMaxWidthHeating + (1.0), commentShape.Pin.Y)
                                   ' kW entries are only moved. They get no left margin and keep
                                   ' their own horizontal alignment, so their right edges can
                                   ' differ from row to row.
                                   commentShape.Refresh()
                           End Select
                       End If
                   Next
                   '****************************************************************************************************************************************************

                   If _tubingSystem.UnitType = UnitTypeKeys.CoolOnly _
                   OrElse _tubingSystem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                       ' The cooling-only line is stacked one text height away from textPoint.
                       textPoint.Y -= textShape.Height
                       '冷房専用らしい
                       Dim commntCoolingOnly As Comment = Nothing
                       For Each cItem As Comment In _tubingSystem.Comments
                           Dim status As CommentStatusKeys = cItem.Status
                           If status = CommentStatusKeys.OU_CoolingOnly Then
                               If cItem.OwnerObject Is outdoorUnit Then
                                   commntCoolingOnly = cItem
                               End If
                           End If
                       Next
                       If commntCoolingOnly Is Nothing Then
                           ' A new cooling-only line uses a fixed Arial 10 regular style and takes
                           ' only the color adopted from the model labels. It gets no
                           ' InitialPoint, so the lead-line logic never runs for it.
                           textShape = _tubingSystem.SdoPage.Shapes.AddText(textPoint.X, textPoint.Y, "Cooling Only", i)
                           textShape.PinType = SdoShapePinTypes.LeftTop
                           textShape.TextFontName = "Arial"
                           textShape.TextFontHeight = 10.0
                           textShape.TextFontStyle = FontStyle.Regular
                           textShape.TextColor = tmpOUModelColor
                           textShape.FillDraw = True
                           textShape.FillColor = GlobalModule.SpgDrawingConfig.PaperColor
                           commntCoolingOnly = _tubingSystem.Comments.Add
                           commntCoolingOnly.Shape = textShape
                           commntCoolingOnly.Status = CommentStatusKeys.OU_CoolingOnly
                           commntCoolingOnly.OwnerObject = outdoorUnit
                           textShape.Tag = commntCoolingOnly
                       Else
                           ' Either branch leaves textShape pointing at the cooling-only text. The
                           ' set-number block below therefore stacks from this shape's Height
                           ' instead of the model label's.
                           textShape = commntCoolingOnly.Shape
                           ' An existing cooling-only line keeps its X position; only its Y is
                           ' reset to the stacked position.
                           textShape.Pin = New SdoPoint(textShape.Pin.X, textPoint.Y)
                       End If
                       textShape.Refresh()
                       newItems.Add(textShape)
                   Else
                       ' A system with any other unit type loses an existing cooling-only line
                       ' here, so a change of unit type shows on the next refresh.
                       RemoveUnitComment(outdoorUnit, CommentStatusKeys.OU_CoolingOnly)
                   End If


                   If _tubingSystem.IsAvailableStdCombi = True Then
                       ' The set number comes from the tubing system, not from this unit, so
                       ' every outdoor unit shows the same value.
                       Dim tmpSetNumber = _tubingSystem.GetSetNumber

                       textPoint.Y -= textShape.Height
                       Dim commntSetNumber As Comment = Nothing
                       For Each cItem As Comment In _tubingSystem.Comments
                           Dim status As CommentStatusKeys = cItem.Status
                           If status = CommentStatusKeys.OU_SetNumber Then
                               If cItem.OwnerObject Is outdoorUnit Then
                                   commntSetNumber = cItem
                               End If
                           End If
                       Next
                       If commntSetNumber Is Nothing Then
                           textShape = _tubingSystem.SdoPage.Shapes.AddText(textPoint.X, textPoint.Y, tmpSetNumber, i)
                           textShape.PinType = SdoShapePinTypes.LeftTop
                           textShape.TextFontName = "Arial"
                           textShape.TextFontHeight = 10.0
                           textShape.TextFontStyle = FontStyle.Regular
                           textShape.TextColor = tmpOUModelColor
                           textShape.FillDraw = True
                           textShape.FillColor = GlobalModule.SpgDrawingConfig.PaperColor
                           commntSetNumber = _tubingSystem.Comments.Add
                           commntSetNumber.Shape = textShape
                           commntSetNumber.Status = CommentStatusKeys.OU_SetNumber
                           commntSetNumber.OwnerObject = outdoorUnit
                           textShape.Tag = commntSetNumber
                       Else
                           textShape = commntSetNumber.Shape
                           ' As with the cooling-only line, an existing set-number label keeps its
                           ' X and its text. Only its Y is reset to the stacked position.
                           textShape.Pin = New SdoPoint(textShape.Pin.X, textPoint.Y)
                       End If
                       textShape.Refresh()
                       newItems.Add(textShape)

                   Else
                       ' When IsAvailableStdCombi is False, any set-number label owned by this
                       ' unit is removed. The removal happens on the same refresh that sees the
                       ' flag change.
                       RemoveUnitComment(outdoorUnit, CommentStatusKeys.OU_SetNumber)
                   End If


                   ' Makes sure every collected label is on the page before grouping. Shapes
                   ' already on the page are not added a second time.
                   For Each item As SdoShape In newItems
                       If Not _tubingSystem.SdoPage.Shapes.Contains(item) Then
                           _tubingSystem.SdoPage.Shapes.Add(item)
                       End If
                   Next

                   ' If the model text sits in a group whose Comment belongs to another owner,
                   ' the text is detached and its group key is cleared, so a fresh group is built
                   ' for this unit.
                   Dim textGroup As SdoGroupShape = TryCast(commentItem.Shape.ParentShape, SdoGroupShape)
                   If Not textGroup Is Nothing Then
                       ' A group whose Tag is not a Comment gives Nothing here and is left alone.
                       ' The text then stays in that group, whatever else the group holds.
                       Dim groupCheckComment As Comment = TryCast(textGroup.Tag, Comment)
                       If Not groupCheckComment Is Nothing Then
                           If groupCheckComment.OwnerObject IsNot outdoorUnit Then
                               'text shapeの所属グループがある場合で、text objectが違ったらグループから外す
                               commentItem.Shape.ParentShape = Nothing
                               commentItem.Shape.ParentShapeKey = 0
                           End If
                       End If
                   End If

                   ' This branch is reached both by a text that was never grouped and by one
                   ' detached just above from a group owned by a different unit.
                   If commentItem.Shape.ParentShape Is Nothing Then
                       'OUに従属するテキストがない場合で、グループに引き入れる必要がある場合
                       Dim group As SdoGroupShape = Nothing
                       ' A text that has lost its group but still holds a group key gets its
                       ' group rebuilt under that same key, rather than under a newly allocated
                       ' one.
                       If commentItem.Shape.ParentShapeKey > 0 Then
                           group = New SdoGroupShape(_tubingSystem.SdoPage.Shapes, commentItem.Shape.ParentShapeKey, i)
                           _tubingSystem.SdoPage.Shapes.Add(group)

                           ' SetGroup is only called when there is at least one label to put in
                           ' the group.
                           If Not newItems Is Nothing Then
                               If newItems.Count <> 0 Then
                                   ' SetGroup puts this pass's labels into the group restored
                                   ' under the old key. An empty newItems leaves the restored
                                   ' group without children, though it is still tagged below.
                                   _tubingSystem.SdoPage.Shapes.SetGroup(group, newItems)
                               End If
                           End If
                       Else
                           group = _tubingSystem.SdoPage.Shapes.AddGroup(newItems, i)
                       End If
                       ' The group is tagged with the model-number Comment. The owner test above
                       ' reads this Tag to identify which unit the group belongs to.
                       group.Tag = commentItem
                   Else
                       ' The text already has a parent. If that parent is a group, labels missing
                       ' from it are attached one by one. If it is any other kind of shape, a
                       ' separate group is built from newItems.
                       If TypeOf commentItem.Shape.ParentShape Is SdoGroupShape Then
                           'OUに従属するテキストがある場合
                           commentItem.Shape.ParentShape.Refresh()
                           ' Labels created in this pass are not yet in a group kept from an
                           ' earlier refresh. Setting ParentShape attaches each of them, and the
                           ' parent is refreshed after every addition so its bounds include the
                           ' new label.
                           For Each item As SdoShape In newItems
                               If Not commentItem.Shape.ParentShape.GetAllChildShapeList.Contains(item) Then
                                   item.ParentShape = commentItem.Shape.ParentShape
                                   item.ParentShape.Refresh()
                               End If
                           Next
                       Else
                           'OUにテキストがあるがプロジェクターが入っていない場合
                           Dim tmp As SdoGroupShape
                           ' Unlike the other two branches, this group is created on the base key
                           ' in tmpOUModelLayerkey rather than on the floor key in i.
                           tmp = _tubingSystem.SdoPage.Shapes.AddGroup(newItems, tmpOUModelLayerkey)
                           tmp.Tag = commentItem
                       End If
                   End If
                   'グループの設定 LeadLine End
                   '移設のフラグが経ててはずした時　=　ヒモ削除
                   If Not commentItem.LeadLine Is Nothing AndAlso commentItem.InitialPoint.Identical(commentItem.Shape.Pin) Then
                       ' Moving the label back onto its InitialPoint deletes the line and clears
                       ' LeadLine. The third branch can then draw a new line if the label is moved
                       ' again later.
                       _tubingSystem.SdoPage.Shapes.Remove(commentItem.LeadLine, True)
                       commentItem.LeadLine = Nothing

                   ElseIf Not commentItem.LeadLine Is Nothing Then

                       ' Only vertex 1, the label end of the line, is moved here.
                       commentItem.LeadLine.MoveVertexePoint(1, commentItem.Shape.ParentShape.Pin)
                       commentItem.LeadLine.Refresh()
                       ' RefreshLeadLineEndPoint runs after the vertex move and the line refresh.
                       ' It receives the group shape, not the text, matching the group pin used as
                       ' vertex 1.
                       RefreshLeadLineEndPoint(commentItem.LeadLine, commentItem.Shape.ParentShape)
                   ElseIf Not commentItem.InitialPoint.Identical(New SdoPoint) Then
                       If Not commentItem.InitialPoint.Identical(commentItem.Shape.Pin) Then
                           ' The line starts at the owner's current pin, read through OwnerObject.
                           ' This is the same unit as outdoorUnit, because the Comment was matched
                           ' on that owner.
                           Dim oduinitlaPoint As SdoPoint = CType(commentItem.OwnerObject, OutdoorUnit).Shape.Pin
                           Dim line As SdoLineShape
                           Dim leadLineLayerKey As Integer = _tubingSystem.ConvertToFloorLayerKey(270, outdoorUnit.FloorKey)
                           ' The line runs from the unit pin (vertex 0) to the group pin (vertex
                           ' 1), on layer 270 for the unit's floor, thin and dark gray.
                           line = _tubingSystem.SdoPage.Shapes.AddLine(oduinitlaPoint, commentItem.Shape.ParentShape.Pin, leadLineLayerKey)
                           line.LineWidth = 0.1!
                           line.LineStyle = Drawing2D.DashStyle.Solid
                           line.LineColor = Color.DarkGray
                           line.LinePrintWidth.Items.Clear()
                           ' The line is placed behind the text, so the text's paper fill hides
                           ' the end that meets it.
                           _tubingSystem.SdoPage.Shapes.SetOrderBack(line, commentItem.Shape)
                           ' LeadLine on the Comment and Tag on the line link the two both ways,
                           ' like the text's Tag link. The cleanup at the end removes the line
                           ' through this LeadLine reference when the unit is deleted.
                           commentItem.LeadLine = line
                           line.Tag = commentItem
                           line.Refresh()
                           RefreshLeadLineEndPoint(line, commentItem.Shape.ParentShape)
                       End If
                   End If
               End If
           Next

           '非表示になっているIDU室外機接続確認用アイコンを再描画
           If _tubingSystem.OutdoorUnits.Any Then
               ' Only the first outdoor unit gets the leak-detector icon. The icon is looked up
               ' on that unit's floor layer.
               Dim oduShape As OutdoorUnit = _tubingSystem.OutdoorUnits.First

               ' The icon position needs the unit's shape. With no shape, nothing is searched,
               ' created or removed for this unit.
               If Not oduShape.Shape Is Nothing Then

                   Dim tmpTCUShape As SdoImageShape = Nothing
                   Dim layerKey = _tubingSystem.ConvertToFloorLayerKey(tmpOUModelLayerkey, oduShape.FloorKey)

                   ' Only shapes on the first unit's floor layer are searched. An icon on any
                   ' other layer is not found here and is not touched by this block.
                   For Each tmpShape As SdoShape In _tubingSystem.SdoPage.Shapes.Where(Function(sp) sp.LayerKey = layerKey)
                       Dim iconInfo = TryCast(tmpShape.Tag, IuAccIcon)
                       If iconInfo IsNot Nothing AndAlso iconInfo.OwnerOU Is oduShape AndAlso tmpTCUShape Is Nothing AndAlso iconInfo.Type = IuAccType.Iu_LeacDetectorr Then
                           tmpTCUShape = tmpShape
                           Exit For
                       End If
                   Next

                   ' Printing without PDF piping removes the icon. It is drawn again on the next
                   ' refresh that is not such a print, as long as HasLeakDetector holds.
                   If isPrintOut AndAlso pdfPiping = False Then
                       If Not tmpTCUShape Is Nothing Then
                           _tubingSystem.SdoPage.Shapes.Remove(tmpTCUShape, True)
                       End If
                   ElseIf oduShape.HasLeakDetector Then
                       Dim tmpPoint As New SdoPoint(oduShape.Shape.Pin)
                       ' The icon's right-top corner goes at the unit's left edge, half a height
                       ' from the pin. Example: a 40 × 30 unit with its pin at (300, 200) gives
                       ' (280, 215).
                       tmpPoint.X -= (oduShape.Shape.Width / 2.0)
                       tmpPoint.Y += (oduShape.Shape.Height / 2.0)

                       If tmpTCUShape Is Nothing Then
                           Dim iconInfo As New IuAccIcon With {.Type = IuAccType.Iu_LeacDetectorr, .OwnerOU = oduShape}
                           'シンボルの更新
                           Dim img As Image
                           img = My.Resources.d_leak
                           tmpTCUShape = _tubingSystem.SdoPage.Shapes.AddImage(tmpPoint, img, layerKey)
                           tmpTCUShape.Width = 10
                           tmpTCUShape.Height = 10
                           tmpTCUShape.PinType = SdoShapePinTypes.RightTop
                           ' The icon is locked against moving and resizing. Its position is
                           ' rewritten from the unit on every refresh.
                           tmpTCUShape.MoveLocked = True
                           tmpTCUShape.SizeLocked = True
                           tmpTCUShape.Tag = iconInfo
                       Else
                           ' An existing icon is only moved to the new point. Its size, pin type,
                           ' locks and tag stay as they were set when it was created.
                           tmpTCUShape.Pin = tmpPoint
                       End If
                       tmpTCUShape.Refresh()
                   Else
                       ' When the first unit no longer has a leak detector, its icon is removed in
                       ' the same pass.
                       If Not tmpTCUShape Is Nothing Then
                           _tubingSystem.SdoPage.Shapes.Remove(tmpTCUShape, True)
                       End If
                   End If

               End If
           End If
           '--------------------------------------------------------------------------------------------------------------------------------
           'IndoorUnitLayer ==============================================================================================================
           '--------------------------------------------------------------------------------------------------------------------------------

           '室内機オブジェクト
           Dim tmpIUModelFont As String = "Arial"
           Dim tmpIUModelFontHeight As Single = 10
           Dim tmpIUModelFontStyle As FontStyle = FontStyle.Regular
           Dim tmpIUModelColor As Color = Color.Black

           ' The pressure-loss check runs before the indoor-unit loop, so the per-unit check
           ' result read further down reflects this refresh.
           If Me._tubingSystem.CalcPressureLoss = True Then
               _tubingSystem.ErrorCheckClass.CalcPressureLossCheck(Nothing)
           End If
           ' Indoor-unit labels use the same base layer key 108 as the outdoor units.
           Dim tmpIUModelLayerkey As Integer = 108

           '最初の希望Model文字レイヤとサイズを保持
           For Each commentItem As Comment In _tubingSystem.Comments
               ' Same style adoption as for outdoor units: the first model label that differs
               ' from the defaults sets the font for new labels.
               If commentItem.Status = CommentStatusKeys.IU_ModelNumber Then
                   Dim IndoorUnitNumberText As SdoTextShape = commentItem.Shape

                   If IndoorUnitNumberText.TextFontName <> tmpIUModelFont _
                       OrElse IndoorUnitNumberText.TextFontHeight <> tmpIUModelFontHeight _
                       OrElse IndoorUnitNumberText.TextFontStyle <> tmpIUModelFontStyle _
                       OrElse IndoorUnitNumberText.TextColor <> tmpIUModelColor Then
                       tmpIUModelFont = IndoorUnitNumberText.TextFontName
                       tmpIUModelFontHeight = IndoorUnitNumberText.TextFontHeight
                       tmpIUModelFontStyle = IndoorUnitNumberText.TextFontStyle
                       tmpIUModelColor = IndoorUnitNumberText.TextColor
                       Exit For
                   Else
                       IndoorUnitNumberText = Nothing
                   End If
               End If
           Next

           ' Each indoor unit goes through the same stages as an outdoor unit: model label, room
           ' label, capacity lines, column alignment, cooling-only line, grouping and lead line.
           ' It also gets an accessory icon row and a pressure-loss label, and its grouping and
           ' lead-line stage runs inside Try.
           For Each indoorUnit As IndoorUnit In _tubingSystem.IndoorUnits
               '再描画
               If Not indoorUnit.Shape Is Nothing And Not indoorUnit.Master(False) Is Nothing Then
                   '室内機ダンパー選択時には前に持ってくる。
                   If _tubingSystem.IsLC OrElse _tubingSystem.IsRAC Then
                       ' For LC or RAC systems, a unit whose TCC link is connected has its shape
                       ' brought to the front.
                       If indoorUnit.TCC_LinkConnected Then
                           indoorUnit.Shape.ZOrder(0)
                       End If
                   End If

                   Dim iduPoint As New SdoPoint(indoorUnit.Shape.Pin.X, indoorUnit.Shape.Pin.Y)
                   Dim newItems As New SdoShapeList
                   Dim commentItem As Comment = Nothing
                   For Each cItem As Comment In _tubingSystem.Comments
                       Dim status As CommentStatusKeys = cItem.Status
                       If status = CommentStatusKeys.IU_ModelNumber Then
                           If cItem.OwnerObject Is indoorUnit Then
                               commentItem = cItem
                           End If
                       End If
                   Next
                   Dim textShape As SdoTextShape = Nothing
                   ' Indoor labels start 30 right of the pin and 30 off it, closer than the 55 and
                   ' 50 used for outdoor units. Example: a pin at (100, 200) gives (130, 230).
                   Dim textPoint As New SdoPoint(iduPoint.X + 30.0, iduPoint.Y + 30.0)
                   ' Large-PAC labels are anchored at the top-left corner (X1, Y1) of the unit's
                   ' rectangle, instead of at the pin offset by 30.
                   If indoorUnit.IsLargePAC Then
                       textPoint.X = indoorUnit.Shape.RectRegion.X1
                       textPoint.Y = indoorUnit.Shape.RectRegion.Y1
                   End If
                   Dim strText As String = ""
                   Dim unitName As String = TextTools.SetEllipsis(indoorUnit.UnitName, 24, False)
                   strText += If(unitName = "", "", unitName & vbNewLine)

                   ' For a large-PAC unit, the model lines come from the system's LargePACDetail,
                   ' not the unit's master. Every large-PAC indoor unit in the system therefore
                   ' shows the same model text.
                   If indoorUnit.IsLargePAC = True Then
                       ' Each "/" in the PAC model name starts a new line. Example: "A/B" becomes
                       ' "A", then "/B" on the next line.
                       strText &= _tubingSystem.LargePACDetail.PACModelName.Replace("/", ControlChars.NewLine & "/")
                   Else
                       strText &= indoorUnit.Master(False).ModelName
                   End If

                   i = _tubingSystem.ConvertToFloorLayerKey(tmpIUModelLayerkey, indoorUnit.FloorKey)

                   If commentItem Is Nothing Then
                       textShape = _tubingSystem.SdoPage.Shapes.AddText(textPoint.X, textPoint.Y, strText, i)
                       textShape.PinType = SdoShapePinTypes.LeftTop
                       textShape.TextFontName = tmpIUModelFont
                       textShape.TextFontHeight = tmpIUModelFontHeight
                       textShape.TextFontStyle = tmpIUModelFontStyle
                       textShape.TextColor = tmpIUModelColor
                       textShape.FillDraw = True
                       textShape.FillColor = GlobalModule.SpgDrawingConfig.PaperColor
                       commentItem = _tubingSystem.Comments.Add
                       commentItem.Shape = textShape
                       commentItem.Status = CommentStatusKeys.IU_ModelNumber
                       commentItem.OwnerObject = indoorUnit
                       commentItem.InitialPoint = textShape.Pin
                       textShape.Tag = commentItem
                   Else
                       textShape = commentItem.Shape
                       textShape.Text = strText
                       textPoint = textShape.Pin
                   End If
                   textShape.Refresh()
                   ' 幅が140をこえてたらなるべく同じ長さになるよう改行
                   If (140 < textShape.Width) Then
                       ' Splits once, at a character position proportional to 140 over the
                       ' measured width. Example: 30 characters at width 200 give CInt(30 * 140 /
                       ' 200) = 21, so the break goes after the 21st character. The count covers
                       ' the whole text, including the unit-name line and its line break. CInt
                       ' rounds halves to even.
                       Dim newLineNum = CInt(textShape.Text.Length * 140 / textShape.Width)
                       ' newLineNum never exceeds the text length, because 140 / Width is below 1
                       ' whenever this branch runs. The text was rebuilt from strText above, so
                       ' the break goes into fresh text on each refresh and breaks do not pile up.
                       textShape.Text = textShape.Text.Substring(0, newLineNum) + ControlChars.NewLine + textShape.Text.Substring(newLineNum)
                   End If
                   ' The second Refresh makes Width and Height match the split text. The room
                   ' label below is stacked using textShape.Height.
                   textShape.Refresh()
                   newItems.Add(textShape)
                   ' A room label is only drawn when the unit has a Room and a non-empty room
                   ' name. Otherwise any old room label is removed.
                   If Not indoorUnit.Room Is Nothing AndAlso indoorUnit.RoomName <> "" Then
                       ' The room label stacks one text height from textPoint. Example: a model
                       ' label at Y 230 that is 24 high puts the room label at 206.
                       textPoint.Y -= textShape.Height
                       Dim commentItemRoomName As Comment = Nothing
                       For Each cItem As Comment In _tubingSystem.Comments
                           Dim status As CommentStatusKeys = cItem.Status
                           If status = CommentStatusKeys.IU_RoomName Then
                               If cItem.OwnerObject Is indoorUnit Then
                                   commentItemRoomName = cItem
                               End If
                           End If
                       Next

                       ' SetEllipsis shortens the room name to 24 characters before any prefix is
                       ' considered.
                       Dim roomName As String = TextTools.SetEllipsis(indoorUnit.RoomName, 24, False)

                       'タワマン「再熱対応」
                       If (GetBuildRegionKey() = FirstRegionKeys.Japanese) _
                               AndAlso (_tubingSystem.isR32VRF = True) AndAlso indoorUnit.Room.Ventilation Then
                           ' Under the Japanese build region, an R32 VRF system and a room with
                           ' Ventilation set, a fixed prefix goes before the room name. The whole
                           ' string is then shortened again, so the prefix uses part of the
                           ' 24-character limit.
                           roomName = TextTools.SetEllipsis("[換]" + indoorUnit.RoomName, 24, False)
                       End If

                       If commentItemRoomName Is Nothing Then
                           ' New room labels are Arial 10 in red with a paper fill, whatever font
                           ' and color were adopted for the model labels.
                           textShape = _tubingSystem.SdoPage.Shapes.AddText(textPoint.X, textPoint.Y, roomName, i)
                           textShape.PinType = SdoShapePinTypes.LeftTop
                           textShape.TextFontName = "Arial"
                           textShape.TextFontHeight = 10.0
                           textShape.TextFontStyle = FontStyle.Regular
                           textShape.TextColor = Color.Red
                           textShape.FillDraw = True
                           textShape.FillColor = GlobalModule.SpgDrawingConfig.PaperColor
                           commentItemRoomName = _tubingSystem.Comments.Add
                           commentItemRoomName.Shape = textShape
                           commentItemRoomName.Status = CommentStatusKeys.IU_RoomName
                           commentItemRoomName.OwnerObject = indoorUnit
                           textShape.Tag = commentItemRoomName
                       Else
                           textShape = commentItemRoomName.Shape
                           textShape.Text = roomName
                           ' An existing room label is moved back to the stacked position in both
                           ' X and Y, unlike the cooling-only line, which keeps its X.
                           textShape.Pin = New SdoPoint(textPoint.X, textPoint.Y)
                       End If
                       textShape.Refresh()
                       newItems.Add(textShape)
                   Else
                       RemoveUnitComment(indoorUnit, CommentStatusKeys.IU_RoomName)
                   End If
                   ' LC and RAC systems never show capacity lines. The duct-sensible label is
                   ' removed in both branches.
                   If _tubingSystem.IsLC OrElse _tubingSystem.IsRAC Then
                       RemoveIndoorUnitComment(indoorUnit, UnitCommentKeys.CorrectedCapacity)
                       RemoveIndoorUnitComment(indoorUnit, UnitCommentKeys.RequiredCapacity)
                       RemoveIndoorUnitComment(indoorUnit, UnitCommentKeys.Capabilities)
                       RemoveIndoorUnitComment(indoorUnit, UnitCommentKeys.RatedCapacity)
                       RemoveUnitComment(indoorUnit, CommentStatusKeys.IU_DuctSensible)
                   Else
                       If tmpIsCorrectedCapacity = True Then
                           ' The indoor calls run in the order corrected, required, capabilities,
                           ' rated, each with the same stack point, text and newItems list. A flag
                           ' that is off removes that line instead.
                           CreateIndoorUnitComment(textPoint, textShape, indoorUnit, UnitCommentKeys.CorrectedCapacity, newItems)
                       Else
                           RemoveIndoorUnitComment(indoorUnit, UnitCommentKeys.CorrectedCapacity)
                       End If

                       If tmpIsRequiredCapacity = True Then
                           CreateIndoorUnitComment(textPoint, textShape, indoorUnit, UnitCommentKeys.RequiredCapacity, newItems)
                       Else
                           RemoveIndoorUnitComment(indoorUnit, UnitCommentKeys.RequiredCapacity)
                       End If

                       If tmpCapabillities = True Then
                           CreateIndoorUnitComment(textPoint, textShape, indoorUnit, UnitCommentKeys.Capabilities, newItems)
                       Else
                           RemoveIndoorUnitComment(indoorUnit, UnitCommentKeys.Capabilities)
                       End If
                       If tmpIsRatedCapacity = True Then
                           CreateIndoorUnitComment(textPoint, textShape, indoorUnit, UnitCommentKeys.RatedCapacity, newItems)
                       Else
                           RemoveIndoorUnitComment(indoorUnit, UnitCommentKeys.RatedCapacity)
                       End If
                       RemoveUnitComment(indoorUnit, CommentStatusKeys.IU_DuctSensible)
                   End If
                   '****************************************************************************************************************************************************
                   ' 室内機コメントの数値部分の右上揃え　2016/09/06
                   '****************************************************************************************************************************************************
                   ' 最大幅を取得
                   Dim targetMaxWidthCoolingCapacity As Double = 0 ' 冷房能力列
                   Dim targetMaxWidthCoolingSensible As Double = 0 ' 顕熱列
                   Dim targetMaxWidthHeating As Double = 0 ' 暖房列
                   For Each commentShape In newItems
                       If commentShape.ShapeType = SdoShapeTypes.テキスト Then
                           ' Three column families are measured: cooling capacity, sensible and
                           ' heating. kW is left out as the last column. Each Case lists the
                           ' rated, required, capability and corrected statuses that share one
                           ' column.
                           Select Case CType(commentShape.Tag, Comment).Status
                               Case CommentStatusKeys.IU_CoolCapacity, CommentStatusKeys.IU_RequiredCooling, CommentStatusKeys.IU_CapabilityCooling, CommentStatusKeys.IU_CorrectedCooling ' 冷房能力列
                                   targetMaxWidthCoolingCapacity = Math.Max(targetMaxWidthCoolingCapacity, commentShape.Width)
                               Case CommentStatusKeys.IU_SensCapacity, CommentStatusKeys.IU_RequiredSensible, CommentStatusKeys.IU_CapabilitySensible, CommentStatusKeys.IU_CorrectedSensible ' 顕熱列
                                   targetMaxWidthCoolingSensible = Math.Max(targetMaxWidthCoolingSensible, commentShape.Width)
                               Case CommentStatusKeys.IU_HeatCapacity, CommentStatusKeys.IU_RequiredHeating, CommentStatusKeys.IU_CapabilityHeating, CommentStatusKeys.IU_CorrectedHeating ' 暖房列
                                   targetMaxWidthHeating = Math.Max(targetMaxWidthHeating, commentShape.Width)
                           End Select
                       End If
                   Next
                   Dim addLeftMarginCoolingCapacity As Double = 0 ' 冷房能力列差分の格納
                   Dim addLeftMarginCoolingSensible As Double = 0 ' 顕熱列差分の格納
                   Dim addLeftMarginHeating As Double = 0 ' 暖房列差分の格納
                   Dim basePointCoolingCapacity As SdoPoint ' 冷房能力列　Pin用 基準点座標格納
                   ' Same ordering rule as for outdoor units: a cooling-capacity entry must
                   ' precede the sensible, heating and kW entries in newItems, because
                   ' basePointCoolingCapacity is only set in the first case.
                   For Each commentShape In newItems
                       If commentShape.ShapeType = SdoShapeTypes.テキスト Then
                           Dim comment As Comment = CType(commentShape.Tag, Comment)
                           Dim valueTextShape As SdoTextShape = comment.Shape
                           Select Case comment.Status
                               Case CommentStatusKeys.IU_CoolCapacity, CommentStatusKeys.IU_RequiredCooling, CommentStatusKeys.IU_CapabilityCooling, CommentStatusKeys.IU_CorrectedCooling ' 冷房能力列
                                   If targetMaxWidthCoolingCapacity <> commentShape.Width Then
                                       addLeftMarginCoolingCapacity = targetMaxWidthCoolingCapacity - commentShape.Width
                                       valueTextShape.TextMarginLeft = addLeftMarginCoolingCapacity
                                   Else
                                       addLeftMarginCoolingCapacity = 0
                                   End If
                                   ' 右揃え設定
                                   valueTextShape.TextHAligin = SdoTextHAlignTypes.右揃え
                                   commentShape.Refresh()
                                   ' Each cooling-capacity entry overwrites the base point, so the
                                   ' later columns align to the most recent one. Only its X is
                                   ' used.
                                   basePointCoolingCapacity = commentShape.Pin
                               Case CommentStatusKeys.IU_SensCapacity, CommentStatusKeys.IU_RequiredSensible, CommentStatusKeys.IU_CapabilitySensible, CommentStatusKeys.IU_CorrectedSensible ' 顕熱列
                                   ' The sensible column starts right of the widest
                                   ' cooling-capacity value. Example: a cooling pin at X 100 with
                                   ' a widest cooling text of 40 gives X 140.5.
                                   commentShape.Pin = New SdoPoint(basePointCoolingCapacity.X + targetMaxWidthCoolingCapacity + (0.5), commentShape.Pin.Y)
                                   If targetMaxWidthCoolingSensible <> commentShape.Width Then
                                       addLeftMarginCoolingSensible = targetMaxWidthCoolingSensible - commentShape.Width
                                       valueTextShape.TextMarginLeft = addLeftMarginCoolingSensible
                                   Else
                                       addLeftMarginCoolingSensible = 0
                                   End If
                                   ' 右揃え設定
                                   valueTextShape.TextHAligin = SdoTextHAlignTypes.右揃え
                                   commentShape.Refresh()
                               Case CommentStatusKeys.IU_HeatCapacity, CommentStatusKeys.IU_RequiredHeating, CommentStatusKeys.IU_CapabilityHeating, CommentStatusKeys.IU_CorrectedHeating ' 暖房列
                                   ' The heating column comes after both cooling columns with a
                                   ' total gap of 1.0. Example: a pin at X 100 with widths 40 and
                                   ' 30 gives X 171.
                                   commentShape.Pin = New SdoPoint(basePointCoolingCapacity.X + targetMaxWidthCoolingCapacity + targetMaxWidthCoolingSensible + (1.0), commentShape.Pin.Y)
                                   If targetMaxWidthHeating <> commentShape.Width Then
                                       addLeftMarginHeating = targetMaxWidthHeating - commentShape.Width
                                       valueTextShape.TextMarginLeft = addLeftMarginHeating
                                   Else
                                       addLeftMarginHeating = 0
                                   End If
                                   ' 右揃え設定
                                   valueTextShape.TextHAligin = SdoTextHAlignTypes.右揃え
                                   commentShape.Refresh()
                               Case CommentStatusKeys.IU_Kw, CommentStatusKeys.IU_RequiredKw, CommentStatusKeys.IU_CapabilityKw, CommentStatusKeys.IU_CorrectedKw ' 力率列
                                   ' The kW column comes after all three value columns with a
                                   ' total gap of 1.5. Example: a pin at X 100 with widths 40, 30
                                   ' and 35 gives X 206.5.
                                   commentShape.Pin = New SdoPoint(basePointCoolingCapacity.X + targetMaxWidthCoolingCapacity + targetMaxWidthCoolingSensible + targetMaxWidthHeating + (1.5), commentShape.Pin.Y)
                                   ' As for outdoor units, kW entries are only moved and are never
                                   ' padded or right-aligned.
                                   commentShape.Refresh()
                           End Select
                       End If
                   Next
                   '****************************************************************************************************************************************************
                   If indoorUnit.IsCoolingOnly Then
                       ' The cooling-only line is stacked one text height away from textPoint, as
                       ' for outdoor units.
                       textPoint.Y -= textShape.Height
                       '冷房専用らしい
                       Dim commntCoolingOnly As Comment = Nothing
                       For Each cItem As Comment In _tubingSystem.Comments
                           Dim status As CommentStatusKeys = cItem.Status
                           If status = CommentStatusKeys.IU_CoolingOnly Then
                               If cItem.OwnerObject Is indoorUnit Then
                                   commntCoolingOnly = cItem
                               End If
                           End If
                       Next
                       If commntCoolingOnly Is Nothing Then
                           ' For outdoor units the system's UnitType decides, but here the
                           ' cooling-only line depends on each unit's own IsCoolingOnly. New lines
                           ' use a fixed Arial 10 regular style with the adopted color.
                           textShape = _tubingSystem.SdoPage.Shapes.AddText(textPoint.X, textPoint.Y, "Cooling Only", i)
                           textShape.PinType = SdoShapePinTypes.LeftTop
                           textShape.TextFontName = "Arial"
                           textShape.TextFontHeight = 10.0
                           textShape.TextFontStyle = FontStyle.Regular
                           textShape.TextColor = tmpIUModelColor
                           textShape.FillDraw = True
                           textShape.FillColor = GlobalModule.SpgDrawingConfig.PaperColor
                           commntCoolingOnly = _tubingSystem.Comments.Add
                           commntCoolingOnly.Shape = textShape
                           commntCoolingOnly.Status = CommentStatusKeys.IU_CoolingOnly
                           commntCoolingOnly.OwnerObject = indoorUnit
                           textShape.Tag = commntCoolingOnly
                       Else
                           textShape = commntCoolingOnly.Shape
                           textShape.Pin = New SdoPoint(textShape.Pin.X, textPoint.Y)
                       End If
                       textShape.Refresh()
                       newItems.Add(textShape)
                   Else
                       RemoveUnitComment(indoorUnit, CommentStatusKeys.IU_CoolingOnly)
                   End If

                   For Each item As SdoShape In newItems
                       If Not _tubingSystem.SdoPage.Shapes.Contains(item) Then
                           _tubingSystem.SdoPage.Shapes.Add(item)
                       End If
                   Next
                   'グループの設定 LeadLine Start
                   Try
                       ' Any exception raised while regrouping the labels or drawing the lead
                       ' line lands in the Catch below. The Catch deletes every label this indoor
                       ' unit owns, so the next refresh builds them from scratch.
                       Dim textGroup As SdoGroupShape = TryCast(commentItem.Shape.ParentShape, SdoGroupShape)
                       ' This is the same foreign-group check as for outdoor units. The text is
                       ' detached when the group's Comment belongs to a different owner.
                       If Not textGroup Is Nothing Then
                           Dim groupCheckComment As Comment = TryCast(textGroup.Tag, Comment)
                           If Not groupCheckComment Is Nothing Then
                               If groupCheckComment.OwnerObject IsNot indoorUnit Then
                                   'text shapeの所属グループがある場合で、text objectが違ったらグループから外す
                                   commentItem.Shape.ParentShape = Nothing
                                   commentItem.Shape.ParentShapeKey = 0
                               End If
                           End If
                       End If

                       If commentItem.Shape.ParentShape Is Nothing Then
                           'IDUに従属するテキストがない場合で、グループに引き入れる必要がある場合
                           Dim group As SdoGroupShape = Nothing
                           If commentItem.Shape.ParentShapeKey > 0 Then
                               group = New SdoGroupShape(_tubingSystem.SdoPage.Shapes, commentItem.Shape.ParentShapeKey, i)
                               _tubingSystem.SdoPage.Shapes.Add(group)

                               If Not newItems Is Nothing Then
                                   If newItems.Count <> 0 Then
                                       _tubingSystem.SdoPage.Shapes.SetGroup(group, newItems)
                                   End If
                               End If
                           Else
                               group = _tubingSystem.SdoPage.Shapes.AddGroup(newItems, i)
                           End If
                           group.Tag = commentItem
                       Else
                           If TypeOf commentItem.Shape.ParentShape Is SdoGroupShape Then
                               'IDUに従属するテキストがある場合
                               commentItem.Shape.ParentShape.Refresh()
                               For Each item As SdoShape In newItems
                                   If Not commentItem.Shape.ParentShape.GetAllChildShapeList.Contains(item) Then
                                       item.ParentShape = commentItem.Shape.ParentShape
                                       item.ParentShape.Refresh()
                                   End If
                               Next
                           Else
                               'IDUにテキストがあるがプロジェクターが入っていない場合
                               Dim tmp As SdoGroupShape
                               ' This fallback group is created on the base key in
                               ' tmpIUModelLayerkey rather than on the floor key in i.
                               tmp = _tubingSystem.SdoPage.Shapes.AddGroup(newItems, tmpIUModelLayerkey)
                               tmp.Tag = commentItem
                           End If
                       End If

                       'グループの設定 LeadLine End
                       '移設のフラグが経ててはずした時　=　ヒモ削除
                       If Not commentItem.LeadLine Is Nothing AndAlso commentItem.InitialPoint.Identical(commentItem.Shape.Pin) Then
                           _tubingSystem.SdoPage.Shapes.Remove(commentItem.LeadLine, True)
                           commentItem.LeadLine = Nothing
                       ElseIf Not commentItem.LeadLine Is Nothing Then

                           commentItem.LeadLine.MoveVertexePoint(1, commentItem.Shape.ParentShape.Pin)
                           commentItem.LeadLine.Refresh()
                           RefreshLeadLineEndPoint(commentItem.LeadLine, commentItem.Shape.ParentShape)
                       ElseIf Not commentItem.InitialPoint.Identical(New SdoPoint) Then
                           If Not commentItem.InitialPoint.Identical(commentItem.Shape.Pin) Then
                               ' The line starts at the owning indoor unit's current pin and ends
                               ' at the group pin. It is drawn on layer 270 converted to this
                               ' unit's floor.
                               Dim iduinitlaPoint As SdoPoint = CType(commentItem.OwnerObject, IndoorUnit).Shape.Pin
                               Dim line As SdoLineShape
                               Dim leadLineLayerKey As Integer = _tubingSystem.ConvertToFloorLayerKey(270, indoorUnit.FloorKey)
                               line = _tubingSystem.SdoPage.Shapes.AddLine(iduinitlaPoint, commentItem.Shape.ParentShape.Pin, leadLineLayerKey)
                               line.LineWidth = 0.1!
                               line.LineStyle = Drawing2D.DashStyle.Solid
                               line.LineColor = Color.DarkGray
                               line.LinePrintWidth.Items.Clear()
                               _tubingSystem.SdoPage.Shapes.SetOrderBack(line, commentItem.Shape)
                               commentItem.LeadLine = line
                               line.Tag = commentItem
                               line.Refresh()
                               RefreshLeadLineEndPoint(line, commentItem.Shape.ParentShape)
                           End If
                       End If
                   Catch ex As Exception
                       ' Deletes every indoor-unit comment owned by this unit, together with its
                       ' parent group, its image and its text shape, and removes it from
                       ' Comments.
                       Dim finished As Boolean = False
                       Dim j As Integer = 0
                       ' Walks by index because Comments shrinks inside the loop. After a removal
                       ' the index stays put, so the comment that moved into this slot is checked
                       ' next.
                       Do While j <= _tubingSystem.Comments.Count - 1
                           finished = False
                           ' ItemAt reads by position, which is why the index only advances when
                           ' nothing was removed at it.
                           Dim comment As Comment = _tubingSystem.Comments.ItemAt(j)
                           Select Case comment.Status
                               Case CommentStatusKeys.IU_DrawingNo,
                                   CommentStatusKeys.IU_Comment,
                                   CommentStatusKeys.IU_RoomName,
                                   CommentStatusKeys.IU_ModelNumber,
                                   CommentStatusKeys.IU_CoolCapacity,
                                   CommentStatusKeys.IU_HeatCapacity,
                                   CommentStatusKeys.IU_Kw,
                                   CommentStatusKeys.IU_RequiredCooling,
                                   CommentStatusKeys.IU_RequiredHeating,
                                   CommentStatusKeys.IU_RequiredKw,
                                   CommentStatusKeys.IU_CapabilityCooling,
                                   CommentStatusKeys.IU_CapabilityHeating,
                                   CommentStatusKeys.IU_CapabilityKw,
                                   CommentStatusKeys.IU_CorrectedCooling,
                                   CommentStatusKeys.IU_CorrectedHeating,
                                   CommentStatusKeys.IU_CorrectedKw,
                                   CommentStatusKeys.IU_CoolingOnly,
                                   CommentStatusKeys.IU_SensCapacity,
                                   CommentStatusKeys.IU_RequiredSensible,
                                   CommentStatusKeys.IU_CapabilitySensible,
                                   CommentStatusKeys.IU_CorrectedSensible,
                                   CommentStatusKeys.IU_PressureLost,
                                   CommentStatusKeys.IU_DuctSensible
                                   Dim targetIndoorUnitItem As IndoorUnit
                                   targetIndoorUnitItem = TryCast(comment.OwnerObject, IndoorUnit)
                                   If targetIndoorUnitItem IsNot Nothing Then
                                       ' Equals is used here, while the rest of the method matches
                                       ' owners with Is. For a type that does not override Equals,
                                       ' both test reference identity.
                                       If indoorUnit.Equals(targetIndoorUnitItem) Then
                                           If Not comment.Shape.ParentShape Is Nothing Then
                                               _tubingSystem.SdoPage.Shapes.Remove(comment.Shape.ParentShape, True)
                                           End If
                                           If Not comment.ImageShape Is Nothing Then
                                               _tubingSystem.SdoPage.Shapes.Remove(comment.ImageShape, True)
                                           End If
                                           _tubingSystem.SdoPage.Shapes.Remove(comment.Shape, True)
                                           ' After removal, the Comment held in commentItem is no
                                           ' longer in Comments. Nothing after End Try reads
                                           ' commentItem, so the unit's labels are only rebuilt on
                                           ' the next refresh.
                                           _tubingSystem.Comments.Remove(comment)
                                           finished = True
                                       End If
                                   End If
                           End Select
                           If Not finished Then
                               j += 1
                           End If
                       Loop
                   End Try
                   Dim tmpFloorKey = indoorUnit.FloorKey
                   ' The icon layer is base key 108 converted to this unit's floor. The search
                   ' below and every new icon use it.
                   Dim tmpLayerKey = _tubingSystem.ConvertToFloorLayerKey(tmpIUModelLayerkey, tmpFloorKey)

                   Dim remoteController_Shape As SdoImageShape = Nothing
                   Dim batteryKit_Shape As SdoImageShape = Nothing
                   Dim detectorIF_Shape As SdoImageShape = Nothing
                   Dim lD_Leak_Shape As SdoImageShape = Nothing

                   ' Looks for this unit's icons on its floor layer and stops once all four kinds
                   ' have been found. Only the first icon of each kind is used.
                   For Each tmpShape As SdoShape In _tubingSystem.SdoPage.Shapes.Where(Function(sp) sp.LayerKey = tmpLayerKey)
                       Dim iconInfo = TryCast(tmpShape.Tag, IuAccIcon)
                       If iconInfo IsNot Nothing AndAlso iconInfo.OwnerIU Is indoorUnit Then
                           If remoteController_Shape Is Nothing AndAlso iconInfo.Type = IuAccType.Iu_RemoteController Then
                               remoteController_Shape = tmpShape
                           End If
                           If batteryKit_Shape Is Nothing AndAlso iconInfo.Type = IuAccType.Iu_BatteryKit Then
                               batteryKit_Shape = tmpShape
                           End If
                           If detectorIF_Shape Is Nothing AndAlso iconInfo.Type = IuAccType.Iu_LeacDetectorInterface Then
                               detectorIF_Shape = tmpShape
                           End If
                           If lD_Leak_Shape Is Nothing AndAlso iconInfo.Type = IuAccType.Iu_LeacDetectorr Then
                               lD_Leak_Shape = tmpShape
                           End If
                       End If
                       ' The early exit only saves time. When a kind is missing, the loop simply
                       ' runs to the end of the layer's shapes.
                       If Not remoteController_Shape Is Nothing AndAlso Not batteryKit_Shape Is Nothing AndAlso Not detectorIF_Shape Is Nothing AndAlso Not lD_Leak_Shape Is Nothing Then
                           Exit For
                       End If
                   Next

                   ' Printing without PDF piping removes all four icons; they are rebuilt on the
                   ' next refresh that is not such a print.
                   If isPrintOut AndAlso pdfPiping = False Then
                       If Not remoteController_Shape Is Nothing Then
                           _tubingSystem.SdoPage.Shapes.Remove(remoteController_Shape, True)
                       End If
                       If Not batteryKit_Shape Is Nothing Then
                           _tubingSystem.SdoPage.Shapes.Remove(batteryKit_Shape, True)
                       End If
                       If Not detectorIF_Shape Is Nothing Then
                           _tubingSystem.SdoPage.Shapes.Remove(detectorIF_Shape, True)
                       End If
                       If Not lD_Leak_Shape Is Nothing Then
                           _tubingSystem.SdoPage.Shapes.Remove(lD_Leak_Shape, True)
                       End If
                   Else
                       Dim sdoShapes As New List(Of SdoShape)
                       ' The icons are laid out leftward from a point 2 left of the pin and half
                       ' a height off it. Each shown icon moves a further 11, giving 10-wide
                       ' icons a gap of 1. Example: a pin at X 500 gives icons at X 487, 476, 465
                       ' and 454.
                       Dim tmpPoint As New SdoPoint(indoorUnit.Shape.Pin)
                       tmpPoint.X -= 2
                       tmpPoint.Y += (indoorUnit.Shape.Height / 2.0)
                       ' Or evaluates both properties. Either a leak detector or LDInclude is
                       ' enough for the leak icon.
                       If indoorUnit.HasLeakDetector Or indoorUnit.LDInclude Then
                           If lD_Leak_Shape Is Nothing Then
                               Dim iconInfo As New IuAccIcon With {.Type = IuAccType.Iu_LeacDetectorr, .OwnerIU = indoorUnit}
                               'シンボルの更新
                               Dim img As Image
                               img = My.Resources.d_leak
                               ' The point passed to AddImage is only a starting place. The
                               ' placement loop below moves every shown icon, new or old, so no
                               ' icon stays at tmpPoint.
                               lD_Leak_Shape = _tubingSystem.SdoPage.Shapes.AddImage(tmpPoint, img, tmpLayerKey)
                               lD_Leak_Shape.Width = 10
                               lD_Leak_Shape.Height = 10
                               lD_Leak_Shape.PinType = SdoShapePinTypes.LeftBottom
                               lD_Leak_Shape.MoveLocked = True
                               lD_Leak_Shape.SizeLocked = True
                               lD_Leak_Shape.Tag = iconInfo
                           End If
                           sdoShapes.Add(lD_Leak_Shape)
                       Else
                           If Not lD_Leak_Shape Is Nothing Then
                               _tubingSystem.SdoPage.Shapes.Remove(lD_Leak_Shape, True)
                           End If
                       End If
                       If indoorUnit.HasLeakDetectorInterface Then
                           If detectorIF_Shape Is Nothing Then
                               Dim iconInfo As New IuAccIcon With {.Type = IuAccType.Iu_LeacDetectorInterface, .OwnerIU = indoorUnit}
                               'シンボルの更新
                               Dim img As Image
                               img = My.Resources.d_leakIF
                               detectorIF_Shape = _tubingSystem.SdoPage.Shapes.AddImage(tmpPoint, img, tmpLayerKey)
                               detectorIF_Shape.Width = 10
                               detectorIF_Shape.Height = 10
                               detectorIF_Shape.PinType = SdoShapePinTypes.LeftBottom
                               detectorIF_Shape.MoveLocked = True
                               detectorIF_Shape.SizeLocked = True
                               detectorIF_Shape.Tag = iconInfo
                           End If
                           sdoShapes.Add(detectorIF_Shape)
                       Else
                           If Not detectorIF_Shape Is Nothing Then
                               _tubingSystem.SdoPage.Shapes.Remove(detectorIF_Shape, True)
                           End If
                       End If
                       If indoorUnit.HasBatteryKit Then
                           If batteryKit_Shape Is Nothing Then
                               Dim iconInfo As New IuAccIcon With {.Type = IuAccType.Iu_BatteryKit, .OwnerIU = indoorUnit}
                               'シンボルの更新
                               Dim img As Image
                               img = My.Resources.d_battery
                               batteryKit_Shape = _tubingSystem.SdoPage.Shapes.AddImage(tmpPoint, img, tmpLayerKey)
                               batteryKit_Shape.Width = 10
                               batteryKit_Shape.Height = 10
                               batteryKit_Shape.PinType = SdoShapePinTypes.LeftBottom
                               batteryKit_Shape.MoveLocked = True
                               batteryKit_Shape.SizeLocked = True
                               batteryKit_Shape.Tag = iconInfo
                           End If
                           sdoShapes.Add(batteryKit_Shape)
                       Else
                           If Not batteryKit_Shape Is Nothing Then
                               _tubingSystem.SdoPage.Shapes.Remove(batteryKit_Shape, True)
                           End If
                       End If
                       If indoorUnit.RemoteControllers.Any Then
                           If remoteController_Shape Is Nothing Then
                               Dim iconInfo As New IuAccIcon With {.Type = IuAccType.Iu_RemoteController, .OwnerIU = indoorUnit}
                               'シンボルの更新
                               Dim img As Image
                               img = My.Resources.d_remote
                               remoteController_Shape = _tubingSystem.SdoPage.Shapes.AddImage(tmpPoint, img, tmpLayerKey)
                               remoteController_Shape.Width = 10
                               remoteController_Shape.Height = 10
                               remoteController_Shape.PinType = SdoShapePinTypes.LeftBottom
                               remoteController_Shape.MoveLocked = True
                               remoteController_Shape.SizeLocked = True
                               remoteController_Shape.Tag = iconInfo
                           End If
                           sdoShapes.Add(remoteController_Shape)
                       Else
                           If Not remoteController_Shape Is Nothing Then
                               _tubingSystem.SdoPage.Shapes.Remove(remoteController_Shape, True)
                           End If
                       End If

                       ' Only icons that are shown go into sdoShapes, so the row has no gaps.
                       ' Icons are placed in the order leak detector, interface, battery kit,
                       ' remote controller, and existing icons are re-placed too.
                       For Each shp As SdoShape In sdoShapes
                           tmpPoint.X -= 11
                           shp.Pin = tmpPoint
                           '優先表示をする
                           shp.ZOrder(0)
                           shp.Refresh()
                       Next
                   End If

                   '配管圧損値の表示	
                   Dim excessError = False
                   ' The CheckItem declared here is passed to GetItemByItemKey. Because of
                   ' AndAlso, IsError and LimitItem are read only after the lookup returns True.
                   Dim pressurelossLimit As New SystemCheckList.CheckItem
                   ' The excess label is shown only when the check item is found, is flagged as
                   ' an error, and this unit's loss is above Limit1. A unit at or below the limit
                   ' has its label removed.
                   If _tubingSystem.ErrorCheckClass.Results.GetItemByItemKey(1080, pressurelossLimit) AndAlso pressurelossLimit.IsError Then
                       ' The test is strictly greater than Limit1. Example: with Limit1 of 30, a
                       ' loss of exactly 30 shows no label, and 30.1 shows one.
                       If indoorUnit.PressureLoss > pressurelossLimit.LimitItem.Limit1 Then
                           excessError = True
                       End If
                   End If
                   If excessError Then
                       ' textShape here is the last label this loop assigned to it, such as the
                       ' cooling-only, room or model text. The pressure-loss label stacks one
                       ' height beyond that label.
                       textPoint.Y -= textShape.Height
                       Dim pressurelossComment As Comment = Nothing
                       For Each tmpItem As Comment In _tubingSystem.Comments
                           Dim status As CommentStatusKeys = tmpItem.Status
                           If status = CommentStatusKeys.IU_PressureLost Then
                               If tmpItem.OwnerObject Is indoorUnit Then
                                   pressurelossComment = tmpItem
                               End If
                           End If
                       Next
                       ' The text is a language-table string, a colon and the loss in parentheses.
                       ' It is rebuilt on every refresh, so an existing label always shows the
                       ' current value.
                       Dim tmpComentText As String = _langUty.GetString("D0001F1462") & "：(" & indoorUnit.PressureLoss.ToString & ")"
                       ' The pressure-loss label is not added to newItems, so it is not grouped
                       ' with the unit's other labels, and it has no paper fill.
                       If pressurelossComment Is Nothing Then
                           textShape = _tubingSystem.SdoPage.Shapes.AddText(textPoint.X, textPoint.Y, tmpComentText, i)
                           textShape.PinType = SdoShapePinTypes.LeftTop
                           textShape.TextFontName = "Arial"
                           textShape.TextFontHeight = 10.0
                           textShape.TextFontStyle = FontStyle.Regular
                           textShape.TextColor = Color.Red
                           pressurelossComment = _tubingSystem.Comments.Add
                           pressurelossComment.Shape = textShape
                           pressurelossComment.Status = CommentStatusKeys.IU_PressureLost
                           pressurelossComment.OwnerObject = indoorUnit
                           textShape.Tag = pressurelossComment
                       Else
                           textShape = pressurelossComment.Shape
                           textShape.Text = tmpComentText
                           ' An existing pressure-loss label keeps its X. Its text and Y are
                           ' updated.
                           textShape.Pin = New SdoPoint(textShape.Pin.X, textPoint.Y)
                       End If
                       textShape.Refresh()
                   Else
                       RemoveUnitComment(indoorUnit, CommentStatusKeys.IU_PressureLost)
                   End If

               End If

           Next

           ' Icons to delete are collected here and removed after the enumeration, so the shape
           ' collection is not changed while it is being walked.
           Dim listShape As New List(Of SdoShape)
           For Each tmpShape As SdoShape In _tubingSystem.SdoPage.Shapes
               ' Mod 1000 matches any key whose last three digits are 108. Example: 108, 1108 and
               ' 2108 all match, so icons on every floor are swept, not only the active one.
               If tmpShape.LayerKey Mod 1000 = 108 Then

                   Dim iconTag As IuAccIcon = TryCast(tmpShape.Tag, IuAccIcon)
                   Dim tmpIsRemove As Boolean = False
                   ' Shapes on these layers whose Tag is not an IuAccIcon are left untouched. The
                   ' sweep covers both outdoor-unit and indoor-unit icons.
                   If Not iconTag Is Nothing Then
                       If Not iconTag.OwnerOU Is Nothing Then
                           tmpIsRemove = True
                           ' Owners are matched by reference against the live OutdoorUnits
                           ' collection. An icon whose unit has been deleted is queued for
                           ' removal.
                           For Each tmpOutdoorUnit As OutdoorUnit In Me._tubingSystem.OutdoorUnits
                               If iconTag.OwnerOU Is tmpOutdoorUnit Then
                                   tmpIsRemove = False
                                   Exit For
                               End If
                           Next
                           If tmpIsRemove Then
                               listShape.Add(tmpShape)
                           Else
                               ' An icon tied to an existing outdoor unit survives only if it is
                               ' a leak-detector icon and that unit still has a leak detector.
                               ' Any other outdoor-unit icon type is removed.
                               If iconTag.Type = IuAccType.Iu_LeacDetectorr AndAlso iconTag.OwnerOU.HasLeakDetector Then
                                   Continue For
                               Else
                                   listShape.Add(tmpShape)
                               End If
                           End If
                       ElseIf Not iconTag.OwnerIU Is Nothing Then
                           tmpIsRemove = True

                           For Each tmpIndoorUnit As IndoorUnit In Me._tubingSystem.IndoorUnits
                               If iconTag.OwnerIU Is tmpIndoorUnit Then
                                   tmpIsRemove = False
                                   Exit For
                               End If
                           Next
                           If tmpIsRemove Then
                               listShape.Add(tmpShape)
                           Else
                               ' An indoor-unit icon survives only while the matching accessory
                               ' is still present on its existing unit: a leak detector or
                               ' LDInclude, a remote controller, a leak-detector interface, or a
                               ' battery kit.
                               If (iconTag.Type = IuAccType.Iu_LeacDetectorr AndAlso (iconTag.OwnerIU.HasLeakDetector Or iconTag.OwnerIU.LDInclude)) _
                                   OrElse (iconTag.Type = IuAccType.Iu_RemoteController AndAlso iconTag.OwnerIU.RemoteControllers.Any) _
                                   OrElse (iconTag.Type = IuAccType.Iu_LeacDetectorInterface AndAlso iconTag.OwnerIU.HasLeakDetectorInterface) _
                                   OrElse (iconTag.Type = IuAccType.Iu_BatteryKit AndAlso iconTag.OwnerIU.HasBatteryKit) Then
                                   Continue For
                               Else
                                   listShape.Add(tmpShape)
                               End If
                           End If
                       Else
                           ' An IuAccIcon with neither an outdoor-unit nor an indoor-unit owner
                           ' is always removed.
                           listShape.Add(tmpShape)
                       End If
                   End If
               End If
           Next

           ' The Contains check skips shapes that are already off the page, so each one is
           ' removed at most once.
           For Each tmpShape In listShape
               If _tubingSystem.SdoPage.Shapes.Contains(tmpShape) Then
                   _tubingSystem.SdoPage.Shapes.Remove(tmpShape, True)
               End If
           Next
           '--------------------------------------------------------------------------------------------------------------------------------
           'IndoorUnitLayer End===========================================================================================================
           '--------------------------------------------------------------------------------------------------------------------------------
           _tubingSystem.SdoPage.ViewMidShapes.Clear()

           ' ViewMidShapes was emptied just before this, so the highlight backgrounds are rebuilt
           ' from scratch on each refresh. GetFarthestIndoorUnitList gives the starting list, and
           ' for IMS systems more units are appended to it below.
           Dim farthestIndoorUnitList As List(Of IndoorUnit) = _tubingSystem.Connection.GetFarthestIndoorUnitList
           ' For IMS systems, every indoor unit whose connecting tube has the largest length of
           ' all tubes is added. Example: tube lengths 12, 30 and 30 add both units on 30-length
           ' tubes. Nothing is added when all lengths are 0.
           If _tubingSystem.IsIMS Then
               ' The maximum starts at 0 and covers the Length of every tube in Tubes, including
               ' tubes that connect no indoor unit.
               Dim tmpLargestTubeLength As Decimal = 0
               For Each lastTube As Tube In _tubingSystem.Tubes
                   tmpLargestTubeLength = Math.Max(tmpLargestTubeLength, lastTube.Length)
               Next
               If tmpLargestTubeLength > 0 Then
                   For Each tmpIndoorUnit As IndoorUnit In _tubingSystem.IndoorUnits
                       Dim tmpLastTube As Tube = tmpIndoorUnit.GetConnectTube
                       If Not tmpLastTube Is Nothing Then
                           ' Exact equality with the maximum is required. The maximum comes from
                           ' the same Length values, so at least one tube matches it, though that
                           ' tube need not lead to an indoor unit.
                           If tmpLastTube.Length = tmpLargestTubeLength Then
                               farthestIndoorUnitList.Add(tmpIndoorUnit)
                           End If
                       End If
                   Next
               End If
           End If
           '最遠室内機～最遠外に配置
           For Each indoorUnit As IndoorUnit In farthestIndoorUnitList
               ' Highlights are only drawn for units on the active floor.
               If indoorUnit.FloorKey = _tubingSystem.ActiveFloorKey Then
                   Dim img As Image
                   img = _tubingSystem.Document.ImageManager.GetImage("iuback")
                   Dim backImage As SdoImageShape = _tubingSystem.SdoPage.ViewMidShapes.Add(SdoShapeTypes.イメージ, -1, -1)

                   backImage.Image = img
                   ' The background is 15 larger in each direction and centered on the unit.
                   ' Example: a 40 × 30 unit gets a 55 × 45 background.
                   backImage.Height = indoorUnit.Shape.Height + 15
                   backImage.Width = indoorUnit.Shape.Width + 15
                   backImage.Pin = indoorUnit.Shape.Pin
                   backImage.PinType = SdoShapePinTypes.CenterMiddle
                   backImage.Tag = "iuback"
                   backImage.Refresh()
               End If
           Next
           ' On the "Central Controls" system the front view shapes are kept. Elsewhere they are
           ' cleared so the error markers below are rebuilt.
           If Not _tubingSystem.Text = "Central Controls" Then
               _tubingSystem.SdoPage.ViewFrontShapes.Clear()
           End If

           '室内機ロード集計

           Dim indoorUnitDic As New Dictionary(Of Room, List(Of IndoorUnit))
           '字内機の場合
           For Each indoorUnit As IndoorUnit In _tubingSystem.IndoorUnits
               '字内機の場合
               If indoorUnit.Room Is Nothing Then
                   '字内機の場合はエラー表示
                   '冷房能力不足　または　暖房能力不足の場合
                   Dim coolingLoadError As Boolean = indoorUnit.CoolingError
                   ' For a unit without a room, the starting flags are the unit's own
                   ' CoolingError, SensibleError and HeatingError. Only LC and RAC systems
                   ' recompute them below.
                   Dim sensibleLoadError As Boolean = indoorUnit.SensibleError
                   Dim heatingLoadError As Boolean = indoorUnit.HeatingError

                   'システム図のデータ
                   Dim tmpReqiredCoolingBaseSpec As Decimal = ConvertValue.Round(indoorUnit.RequiredCooling, 2)
                   ' The required values are rounded to two places once here, and every LC or RAC
                   ' comparison below uses these rounded values.
                   Dim tmpReqiredSensibleBaseSpec As Decimal = ConvertValue.Round(indoorUnit.RequiredSensible, 2)
                   Dim tmpReqiredHeatingBaseSpec As Decimal = ConvertValue.Round(indoorUnit.RequiredHeating, 2)

                   ' Units without a room: LC and RAC systems recompute the errors with both
                   ' sides rounded to two places. Capability values are used under load sharing,
                   ' Corrected values otherwise. Example: 5.004 against a requirement of 5.001
                   ' rounds to 5.00 against 5.00, so there is no error.
                   If _tubingSystem.IsLC OrElse _tubingSystem.IsRAC Then
                       If _tubingSystem.LoadSharing Then
                           coolingLoadError = ConvertValue.Round(indoorUnit.CapabilityCooling, 2) < tmpReqiredCoolingBaseSpec
                           sensibleLoadError = ConvertValue.Round(indoorUnit.CapabilitySensible, 2) < tmpReqiredSensibleBaseSpec
                           heatingLoadError = ConvertValue.Round(indoorUnit.CapabilityHeating, 2) < tmpReqiredHeatingBaseSpec
                       Else
                           coolingLoadError = ConvertValue.Round(indoorUnit.CorrectedCooling, 2) < tmpReqiredCoolingBaseSpec
                           sensibleLoadError = ConvertValue.Round(indoorUnit.CorrectedSensible, 2) < tmpReqiredSensibleBaseSpec
                           heatingLoadError = ConvertValue.Round(indoorUnit.CorrectedHeating, 2) < tmpReqiredHeatingBaseSpec
                       End If
                   End If

                   ' tmpLoadError is fixed here from the primary flags with a non-short-circuit
                   ' Or. The load-sharing block below never changes the three flags.
                   Dim tmpLoadError As Boolean = coolingLoadError Or sensibleLoadError Or heatingLoadError
                   '負荷分担によるエラー判定()
                   If _tubingSystem.LoadSharing Then
                       ' Under load sharing, shortfalls are also tested on the corrected values.
                       ' These are unrounded except for LC and RAC.
                       Dim tmpCoolingError = (indoorUnit.CorrectedCooling < indoorUnit.RequiredCooling)
                       Dim tmpSensibleError = (indoorUnit.CorrectedSensible < indoorUnit.RequiredSensible)
                       Dim tmpHeatingError = (indoorUnit.CorrectedHeating < indoorUnit.RequiredHeating)

                       ' For LC and RAC these values are rounded too. Under load sharing, the
                       ' primary flags used Capability values while these use Corrected values, so
                       ' the two tests can disagree.
                       If _tubingSystem.IsLC OrElse _tubingSystem.IsRAC Then
                           tmpCoolingError = ConvertValue.Round(indoorUnit.CorrectedCooling, 2) < tmpReqiredCoolingBaseSpec
                           tmpSensibleError = ConvertValue.Round(indoorUnit.CorrectedSensible, 2) < tmpReqiredSensibleBaseSpec
                           tmpHeatingError = ConvertValue.Round(indoorUnit.CorrectedHeating, 2) < tmpReqiredHeatingBaseSpec
                       End If

                       ' The load-sharing marker is drawn only when a corrected shortfall exists
                       ' that the primary flags do not already show.
                       If (coolingLoadError = False AndAlso tmpCoolingError = True) _
                           OrElse (sensibleLoadError = False AndAlso tmpSensibleError = True) _
                           OrElse (heatingLoadError = False AndAlso tmpHeatingError = True) Then
                           ' The marker is only drawn for a unit whose shape sits on layer 10 of
                           ' the active floor.
                           If indoorUnit.Shape.LayerKey = _tubingSystem.ConvertToActiveFloorLayerKey(10) Then

                               ' The marker is centered 15 left of the pin and 15 off it in Y.
                               ' Example: a pin at (200, 100) gives (185, 115).
                               Dim tmpPoint As New SdoPoint(indoorUnit.Shape.Pin.X - 15, indoorUnit.Shape.Pin.Y + 15)
                               ' The marker lives on ViewFrontShapes rather than among the page
                               ' shapes. It is therefore not part of the Comments bookkeeping or
                               ' the shape sweeps at the end.
                               Dim img As Image = _tubingSystem.Document.ImageManager.GetImage("exerror")
                               Dim tmpSize As New SdoSize(15, 15)
                               Dim backImage As SdoImageShape = _tubingSystem.SdoPage.ViewFrontShapes.AddImage(tmpPoint, tmpSize, img, -1)
                               backImage.PinType = SdoShapePinTypes.CenterMiddle

                               ' The marker's tag records the primary flags, not the
                               ' corrected-value shortfalls.
                               backImage.Tag = New ERROR_INFORMATION(ERROR_INFORMATION.ERROR_TYPE.LoadInfomation) With {
                                   .LS_RequiredCooling = coolingLoadError,
                                   .LS_Sensible = sensibleLoadError,
                                   .LS_HeatingLoads = heatingLoadError
                               }

                               backImage.Refresh()
                           End If
                       End If
                   End If

                   ' The error rectangle is driven only by the primary flags.
                   If tmpLoadError Then
                       ' Under load sharing, a unit can get both the marker and this rectangle.
                       ' That happens when one flag fails on the primary values and another fails
                       ' only on the corrected ones.
                       DrawIndoorUnitErrorRectangle(indoorUnit, coolingLoadError, sensibleLoadError, heatingLoadError)
                   End If
               Else

                   '部屋に属する室内機の場合は軽微、中型PACロード集計
                   If indoorUnitDic.ContainsKey(indoorUnit.Room) = False Then
                       ' Units with a room are grouped by Room reference. The Contains check keeps
                       ' a unit from being listed twice under the same room.
                       indoorUnitDic.Add(indoorUnit.Room, New List(Of IndoorUnit))
                   End If
                   If Not indoorUnitDic.Item(indoorUnit.Room).Contains(indoorUnit) Then
                       indoorUnitDic.Item(indoorUnit.Room).Add(indoorUnit)
                   End If
               End If
           Next

           If indoorUnitDic.Count > 0 Then
               For Each tmpItem As KeyValuePair(Of Room, List(Of IndoorUnit)) In indoorUnitDic


                   Dim tmpCorrectedCoolingLoadTotal As Decimal = 0
                   Dim tmpCorrectedSensibleLoadTotal As Decimal = 0
                   Dim tmpCorrectedHeatingLoadTotal As Decimal = 0


                   ' Systems other than LC and RAC sum the corrected values of every unit in the
                   ' room. Example: units with 2.00 and 3.50 cooling give a room total of 5.50.
                   For Each indoorUnit As IndoorUnit In tmpItem.Value
                       ' LC and RAC rooms take only the first unit's corrected values instead of
                       ' summing the units.
                       If _tubingSystem.IsLC OrElse _tubingSystem.IsRAC Then
                           tmpCorrectedCoolingLoadTotal = indoorUnit.CorrectedCooling
                           tmpCorrectedSensibleLoadTotal = indoorUnit.CorrectedSensible
                           tmpCorrectedHeatingLoadTotal = indoorUnit.CorrectedHeating
                           Exit For
                       Else
                           tmpCorrectedCoolingLoadTotal += indoorUnit.CorrectedCooling
                           tmpCorrectedSensibleLoadTotal += indoorUnit.CorrectedSensible
                           tmpCorrectedHeatingLoadTotal += indoorUnit.CorrectedHeating
                       End If
                   Next

                   ' Totals are rounded to two places with halves away from zero. Example: 3.345
                   ' + 2.000 = 5.345 becomes 5.35.
                   tmpCorrectedCoolingLoadTotal = Math.Round(tmpCorrectedCoolingLoadTotal, 2, MidpointRounding.AwayFromZero)
                   tmpCorrectedSensibleLoadTotal = Math.Round(tmpCorrectedSensibleLoadTotal, 2, MidpointRounding.AwayFromZero)
                   tmpCorrectedHeatingLoadTotal = Math.Round(tmpCorrectedHeatingLoadTotal, 2, MidpointRounding.AwayFromZero)

                   '能力は足りているか？
                   Dim coolingLoadError As Boolean = tmpCorrectedCoolingLoadTotal < tmpItem.Key.LoadCooling
                   ' Room totals are checked against the room's own loads, not against each unit's
                   ' required values. Example: two units of 2.50 cooling in a room whose
                   ' LoadCooling is 5.01 total 5.00 and fail.
                   Dim sensibleLoadError As Boolean = tmpCorrectedSensibleLoadTotal < tmpItem.Key.LoadSensible
                   Dim heatingLoadError As Boolean = tmpCorrectedHeatingLoadTotal < tmpItem.Key.LoadHeating


                   ' A shortfall in a room marks every unit in that room with the same flags.
                   If coolingLoadError Or sensibleLoadError Or heatingLoadError Then
                       ' Units that belong to a room never get the load-sharing marker. A room
                       ' shortfall only draws the error rectangle on each unit in the room, with
                       ' the same three flags.
                       For Each indoorUnit As IndoorUnit In tmpItem.Value
                           Dim coolingError As Boolean = coolingLoadError
                           Dim sensibleError As Boolean = sensibleLoadError
                           Dim heatingError As Boolean = heatingLoadError

                           If coolingError Or sensibleError Or heatingError Then
                               '室内機のバツ印描画
                               DrawIndoorUnitErrorRectangle(indoorUnit, coolingError, sensibleError, heatingError)
                           End If
                       Next
                   End If

               Next
           End If
           '--------------------------------------------------------------------------------------------------------------------------------
           'Comments on Branches (Tp1、Tmaxなど)
           '--------------------------------------------------------------------------------------------------------------------------------
           '初期化の設定
           Dim commentFontName As String = "Arial"
           Dim commentFontHeight As Single = 10.0!
           Dim commentFontStyle As FontStyle = FontStyle.Regular
           Dim commentFontColor As Color = Color.Black

           Dim tmpRemoveCommentItemArray As New List(Of Comment)
           For Each commentItem As Comment In _tubingSystem.Comments
               ' Ventilator name comments with no owner are collected and dropped from Comments
               ' after the loop. Comments that have an owner set the font used for new ventilator
               ' labels.
               If commentItem.Status = CommentStatusKeys.TotalHeatExchangeUnitNumber Then
                   ' A ventilator name Comment with no owner can never be matched by the lookups
                   ' below. It is queued for removal instead of being used as a style source.
                   If commentItem.OwnerObject Is Nothing Then
                       tmpRemoveCommentItemArray.Add(commentItem)
                   Else
                       Dim commentShape As SdoTextShape = commentItem.Shape
                       If commentShape.TextFontName <> commentFontName _
                           OrElse commentShape.TextFontHeight <> commentFontHeight _
                           OrElse commentShape.TextFontStyle <> commentFontStyle _
                           OrElse commentShape.TextColor <> commentFontColor Then
                           commentFontName = commentShape.TextFontName
                           commentFontHeight = commentShape.TextFontHeight
                           commentFontStyle = commentShape.TextFontStyle
                           commentFontColor = commentShape.TextColor
                           Exit For
                       Else
                           commentShape = Nothing
                       End If
                   End If
               End If
           Next
           For Each tmpRemoveComment As Comment In tmpRemoveCommentItemArray
               ' Only the Comment records are dropped here; their shapes are not removed in this
               ' step. The list is filled first, so Comments is not changed while it is being
               ' enumerated.
               _tubingSystem.Comments.Remove(tmpRemoveComment)
           Next

           For Each ventilator As Ventilator In _tubingSystem.Ventilators
               '再描画
               If Not ventilator.Shape Is Nothing And Not ventilator.Master Is Nothing Then
                   Dim ventilatorPoint As New SdoPoint(ventilator.Shape.Pin.X, ventilator.Shape.Pin.Y)
                   Dim newItems As New SdoShapeList
                   Dim commentItem As Comment = Nothing
                   For Each cItem As Comment In _tubingSystem.Comments
                       Dim itemStatus As CommentStatusKeys = cItem.Status
                       If itemStatus = CommentStatusKeys.TotalHeatExchangeUnitNumber Then
                           If cItem.OwnerObject Is ventilator Then
                               commentItem = cItem
                           End If
                       End If
                   Next
                   Dim commentTextShape As SdoTextShape = Nothing
                   ' The label sits at the pin offset by half the shape's width and height.
                   ' Example: a 40 × 20 shape with its pin at (100, 100) gives (120, 110).
                   Dim tmpPin As New SdoPoint(ventilatorPoint.X + ventilator.Shape.Width / 2D, ventilatorPoint.Y + ventilator.Shape.Height / 2D)
                   '"全熱交換器機名"に改行挿入
                   Dim commentText = ""
                   ' IIf evaluates all of its arguments before choosing. SetEllipsis therefore
                   ' runs on UnitName even when the test picks the empty string.
                   commentText = commentText & IIf(IsNothing(ventilator.UnitName) OrElse ventilator.UnitName = "", "", _
                                                   TextTools.SetEllipsis(ventilator.UnitName, 24, False) & vbNewLine)
                   ' The model name line always comes last and is read from the ventilator's
                   ' master.
                   commentText = commentText & ventilator.Master.ModelName

                   If commentItem Is Nothing Then
                       ' Ventilator labels go on layer 108 itself; the key is not converted to
                       ' the unit's floor.
                       commentTextShape = _tubingSystem.SdoPage.Shapes.AddText(tmpPin.X, tmpPin.Y, commentText, 108)
                       commentTextShape.PinType = SdoShapePinTypes.LeftTop
                       commentTextShape.TextFontName = commentFontName
                       commentTextShape.TextFontHeight = commentFontHeight
                       commentTextShape.TextFontStyle = commentFontStyle
                       commentTextShape.TextColor = commentFontColor
                       commentItem = _tubingSystem.Comments.Add
                       commentItem.Shape = commentTextShape
                       commentItem.Status = CommentStatusKeys.TotalHeatExchangeUnitNumber
                       commentItem.OwnerObject = ventilator
                       commentTextShape.Tag = commentItem
                   Else
                       ' An existing label keeps its position, and tmpPin becomes its current pin,
                       ' so the room label stacks from a label the user has moved.
                       commentTextShape = commentItem.Shape
                       commentTextShape.Text = commentText
                       tmpPin = commentTextShape.Pin
                   End If
                   commentTextShape.Refresh()
                   newItems.Add(commentTextShape)

                   ' The ventilator room label is not shortened with SetEllipsis and has no paper
                   ' fill.
                   If Not IsNothing(ventilator.RoomName) AndAlso ventilator.RoomName <> "" Then
                       ' The room label stacks one text height from the name label. Example: a
                       ' name label at Y 110 that is 24 high puts the room label at 86.
                       tmpPin.Y -= commentTextShape.Height
                       Dim commentItemRoomName As Comment = Nothing
                       For Each cItem As Comment In _tubingSystem.Comments
                           Dim itemStatus As CommentStatusKeys = cItem.Status
                           If itemStatus = CommentStatusKeys.VN_RoomName Then
                               If cItem.OwnerObject Is ventilator Then
                                   commentItemRoomName = cItem
                               End If
                           End If
                       Next
                       If commentItemRoomName Is Nothing Then
                           commentTextShape = _tubingSystem.SdoPage.Shapes.AddText(tmpPin.X, tmpPin.Y, ventilator.RoomName, 108)

                           commentTextShape.PinType = SdoShapePinTypes.LeftTop
                           commentTextShape.TextFontName = "Arial"
                           commentTextShape.TextFontHeight = 10.0
                           commentTextShape.TextFontStyle = FontStyle.Regular
                           commentTextShape.TextColor = Color.Red
                           commentItemRoomName = _tubingSystem.Comments.Add
                           commentItemRoomName.Shape = commentTextShape
                           commentItemRoomName.Status = CommentStatusKeys.VN_RoomName
                           commentItemRoomName.OwnerObject = ventilator
                           commentTextShape.Tag = commentItemRoomName
                       Else
                           commentTextShape = commentItemRoomName.Shape
                           commentTextShape.Text = ventilator.RoomName
                           ' An existing ventilator room label is moved back to the stacked
                           ' position in both X and Y.
                           commentTextShape.Pin = New SdoPoint(tmpPin.X, tmpPin.Y)
                       End If
                       commentTextShape.Refresh()
                       newItems.Add(commentTextShape)
                   Else
                       RemoveUnitComment(ventilator, CommentStatusKeys.VN_RoomName)
                   End If
                   ' Ventilators get no foreign-group check and no lead line; their labels are
                   ' only grouped.
                   If commentItem.Shape.ParentShape Is Nothing Then
                       Dim group As SdoGroupShape = Nothing
                       If commentItem.Shape.ParentShapeKey > 0 Then
                           ' Ventilator groups use base key 108 in both branches, the same
                           ' unconverted key as their texts.
                           group = New SdoGroupShape(_tubingSystem.SdoPage.Shapes, commentItem.Shape.ParentShapeKey, 108)
                           _tubingSystem.SdoPage.Shapes.Add(group)
                           If Not newItems Is Nothing Then
                               If newItems.Count <> 0 Then
                                   _tubingSystem.SdoPage.Shapes.SetGroup(group, newItems)
                               End If
                           End If
                       Else
                           group = _tubingSystem.SdoPage.Shapes.AddGroup(newItems, 108)
                       End If
                       group.Tag = commentItem
                   Else
                       commentItem.Shape.ParentShape.Refresh()
                       For Each item As SdoShape In newItems
                           If Not commentItem.Shape.ParentShape.GetAllChildShapeList.Contains(item) Then
                               item.ParentShape = commentItem.Shape.ParentShape
                               item.ParentShape.Refresh()
                           End If
                       Next
                   End If


               End If
           Next

           ' Joint labels are refreshed after all unit labels and before the pipe size texts. The
           ' print flag is passed on unchanged.
           RefreshJointsInformationTexts(isPrintOut)

           '設定いっかのシャットオフバルブのシンボル描画
           _tubingSystem.RefreshJointIMS()

           ' Leak-detector-interface labels and icons are skipped entirely when the system has no
           ' LDIFs. The icon sweep after this block still runs.
           If _tubingSystem.LeakDetectorIFs.Count > 0 Then

               'LeakDetectorIFNameText ************************************************************************************************************************************
               ' コメント初期化の設定
               '***********************************************************************************************************************************************************
               Dim ldIFModelFont As String = "Arial"
               Dim ldIFModelFontHeight As Single = 10.0!
               Dim ldIFModelFontStyle As FontStyle = FontStyle.Regular
               Dim ldIFModelColor As Color = Color.Black
               ' 最初のコメントのフォントとサイズを保持
               For Each commentItem As Comment In _tubingSystem.Comments
                   ' Same style adoption for leak-detector-interface model labels.
                   If commentItem.Status = CommentStatusKeys.LDIF_ModelNumber Then
                       Dim commentShape As SdoTextShape = commentItem.Shape
                       If commentShape.TextFontName <> ldIFModelFont _
                          OrElse commentShape.TextFontHeight <> ldIFModelFontHeight _
                          OrElse commentShape.TextFontStyle <> ldIFModelFontStyle _
                          OrElse commentShape.TextColor <> ldIFModelColor Then
                           ldIFModelFont = commentShape.TextFontName
                           ldIFModelFontHeight = commentShape.TextFontHeight
                           ldIFModelFontStyle = commentShape.TextFontStyle
                           ldIFModelColor = commentShape.TextColor
                           Exit For
                       Else
                           commentShape = Nothing
                       End If
                   End If
               Next
               ' Each LDIF with a shape and a master gets a model label, optional
               ' announcement-mode and room lines, a group with a lead line, and a row of up to
               ' three icons.
               For Each LDIF As LeakDetectorIF In _tubingSystem.LeakDetectorIFs
                   '再描画
                   If Not LDIF.Shape Is Nothing And Not LDIF.Master Is Nothing Then
                       Dim LDIFPoint As New SdoPoint(LDIF.Shape.Pin.X, LDIF.Shape.Pin.Y)
                       Dim newItems As New SdoShapeList
                       Dim commentItem As Comment = Nothing
                       For Each cItem As Comment In _tubingSystem.Comments
                           Dim itemStatus As CommentStatusKeys = cItem.Status
                           If itemStatus = CommentStatusKeys.LDIF_ModelNumber Then
                               If cItem.OwnerObject Is LDIF Then
                                   commentItem = cItem
                               End If
                           End If
                       Next
                       Dim commentTextShape As SdoTextShape = Nothing
                       ' The default label point is the LDIF pin offset by 30 in each direction.
                       Dim newPin As New SdoPoint(LDIFPoint.X + 30.0, LDIFPoint.Y + 30.0)
                       ' The LDIF label has no unit-name line; its text is the model name alone.
                       Dim commentText As String = LDIF.ModelName
                       i = _tubingSystem.ConvertToFloorLayerKey(108, LDIF.FloorKey)
                       If commentItem Is Nothing Then
                           commentTextShape = _tubingSystem.SdoPage.Shapes.AddText(newPin.X, newPin.Y, commentText,
                                                                                   i)
                           commentTextShape.PinType = SdoShapePinTypes.LeftTop
                           commentTextShape.TextFontName = ldIFModelFont
                           commentTextShape.TextFontHeight = ldIFModelFontHeight
                           commentTextShape.TextFontStyle = ldIFModelFontStyle
                           commentTextShape.TextColor = ldIFModelColor
                           commentTextShape.FillDraw = True
                           commentTextShape.FillColor = GlobalModule.SpgDrawingConfig.PaperColor
                           commentItem = _tubingSystem.Comments.Add
                           commentItem.Shape = commentTextShape
                           commentItem.Status = CommentStatusKeys.LDIF_ModelNumber
                           commentItem.OwnerObject = LDIF
                           commentItem.InitialPoint = commentTextShape.Pin
                           commentTextShape.Tag = commentItem
                           ' The LDIF keeps a reference to its model-number Comment in NameText.
                           LDIF.NameText = commentItem
                       Else
                           commentTextShape = commentItem.Shape
                           commentTextShape.Text = commentText
                           newPin = commentTextShape.Pin
                       End If
                       commentTextShape.Refresh()
                       newItems.Add(commentTextShape)

                       ' The announcement-mode line is stacked one text height away from the
                       ' model text. Its text comes from the language table.
                       If LDIF.IsAnnouncementMode Then
                           newPin.Y -= commentTextShape.Height
                           Dim commentTextAnnouncementMode As Comment = Nothing
                           For Each itemComment As Comment In _tubingSystem.Comments
                               If itemComment.Status = CommentStatusKeys.LDIF_AnnouncementMode _
                                   AndAlso itemComment.OwnerObject Is LDIF Then
                                   ' This lookup and the room lookup below stop at the first
                                   ' match, while the unit lookups keep the last one.
                                   commentTextAnnouncementMode = itemComment
                                   Exit For
                               End If
                           Next
                           ' The announcement text is read from the language table on every
                           ' refresh and is written into an existing line as well.
                           Dim announcementModeText As String = _langUty.GetString("D0001F1496")
                           If commentTextAnnouncementMode Is Nothing Then
                               commentTextShape = _tubingSystem.SdoPage.Shapes.AddText(newPin.X, newPin.Y,
                                                                                       announcementModeText, i)

                               commentTextShape.PinType = SdoShapePinTypes.LeftTop
                               commentTextShape.TextFontName = ldIFModelFont
                               commentTextShape.TextFontHeight = ldIFModelFontHeight
                               commentTextShape.TextFontStyle = ldIFModelFontStyle
                               commentTextShape.TextColor = ldIFModelColor
                               commentTextShape.FillDraw = True
                               commentTextShape.FillColor = GlobalModule.SpgDrawingConfig.PaperColor
                               commentTextAnnouncementMode = _tubingSystem.Comments.Add
                               commentTextAnnouncementMode.Shape = commentTextShape
                               commentTextAnnouncementMode.Status = CommentStatusKeys.LDIF_AnnouncementMode
                               commentTextAnnouncementMode.OwnerObject = LDIF
                               commentTextShape.Tag = commentTextAnnouncementMode
                               LDIF.RoomNameText = commentTextAnnouncementMode
                           Else
                               commentTextShape = commentTextAnnouncementMode.Shape
                               commentTextShape.Text = announcementModeText
                               commentTextShape.Pin = New SdoPoint(newPin.X, newPin.Y)
                           End If
                           commentTextShape.Refresh()
                           newItems.Add(commentTextShape)
                       Else
                           RemoveUnitComment(LDIF, CommentStatusKeys.LDIF_AnnouncementMode)
                       End If
                       'RoomNameText ************************************************************************************************************************************************
                       If LDIF.Room IsNot Nothing AndAlso LDIF.RoomName <> "" Then
                           newPin.Y -= commentTextShape.Height
                           Dim commentTextRoom As Comment = Nothing
                           For Each itemComment As Comment In _tubingSystem.Comments
                               If itemComment.Status = CommentStatusKeys.LDIF_RoomName _
                                   AndAlso itemComment.OwnerObject Is LDIF Then
                                   commentTextRoom = itemComment
                                   Exit For
                               End If
                           Next
                           Dim roomName As String = TextTools.SetEllipsis(LDIF.RoomName, 24, False)

                           'タワマン「再熱対応」
                           If (GetBuildRegionKey() = FirstRegionKeys.Japanese) _
                                   AndAlso (_tubingSystem.isR32VRF = True) AndAlso LDIF.Room.Ventilation Then
                               ' This is the same prefix rule as for indoor-unit room labels,
                               ' applied to the LDIF's own room.
                               roomName = TextTools.SetEllipsis("[換]" + LDIF.RoomName, 24, False)
                           End If

                           If commentTextRoom Is Nothing Then
                               commentTextShape = _tubingSystem.SdoPage.Shapes.AddText(newPin.X, newPin.Y, roomName, i)

                               commentTextShape.PinType = SdoShapePinTypes.LeftTop
                               commentTextShape.TextFontName = "Arial"
                               commentTextShape.TextFontHeight = 10.0
                               commentTextShape.TextFontStyle = FontStyle.Regular
                               commentTextShape.TextColor = Color.Red
                               commentTextShape.FillDraw = True
                               commentTextShape.FillColor = GlobalModule.SpgDrawingConfig.PaperColor
                               commentTextRoom = _tubingSystem.Comments.Add
                               commentTextRoom.Shape = commentTextShape
                               commentTextRoom.Status = CommentStatusKeys.LDIF_RoomName
                               commentTextRoom.OwnerObject = LDIF
                               commentTextShape.Tag = commentTextRoom
                               LDIF.RoomNameText = commentTextRoom
                           Else
                               commentTextShape = commentTextRoom.Shape
                               commentTextShape.Text = roomName
                               commentTextShape.Pin = New SdoPoint(newPin.X, newPin.Y)
                           End If
                           commentTextShape.Refresh()
                           newItems.Add(commentTextShape)
                       Else
                           RemoveUnitComment(LDIF, CommentStatusKeys.LDIF_RoomName)
                       End If

                       Try
                           Dim textGroup As SdoGroupShape = TryCast(commentItem.Shape.ParentShape, SdoGroupShape)
                           If Not textGroup Is Nothing Then
                               Dim groupCheckComment As Comment = TryCast(textGroup.Tag, Comment)
                               If Not groupCheckComment Is Nothing Then
                                   If groupCheckComment.OwnerObject IsNot LDIF Then
                                       'text shapeの所属グループがある場合で、text objectが違ったらグループから外す
                                       commentItem.Shape.ParentShape = Nothing
                                       commentItem.Shape.ParentShapeKey = 0
                                   End If
                               End If
                           End If

                           If commentItem.Shape.ParentShape Is Nothing Then
                               'LDIFに従属するテキストがない場合で、グループに引き入れる必要がある場合
                               Dim group As SdoGroupShape = Nothing
                               If commentItem.Shape.ParentShapeKey > 0 Then
                                   group = New SdoGroupShape(_tubingSystem.SdoPage.Shapes, commentItem.Shape.ParentShapeKey, i)
                                   _tubingSystem.SdoPage.Shapes.Add(group)
                                   If Not newItems Is Nothing Then
                                       If newItems.Count <> 0 Then
                                           _tubingSystem.SdoPage.Shapes.SetGroup(group, newItems)
                                       End If
                                   End If
                               Else
                                   group = _tubingSystem.SdoPage.Shapes.AddGroup(newItems, i)
                               End If
                               group.Tag = commentItem
                           Else
                               If TypeOf commentItem.Shape.ParentShape Is SdoGroupShape Then
                                   'LDIFに従属するテキストがある場合
                                   commentItem.Shape.ParentShape.Refresh()
                                   For Each item As SdoShape In newItems
                                       If Not commentItem.Shape.ParentShape.GetAllChildShapeList.Contains(item) Then
                                           item.ParentShape = commentItem.Shape.ParentShape
                                           item.ParentShape.Refresh()
                                       End If
                                   Next
                               Else
                                   'LDIFにテキストがあるがプロジェクターが入っていない場合
                                   Dim tmp As SdoGroupShape
                                   ' This fallback group uses base key 108 rather than the floor
                                   ' key in i.
                                   tmp = _tubingSystem.SdoPage.Shapes.AddGroup(newItems, 108)
                                   tmp.Tag = commentItem
                               End If
                           End If

                           'グループの設定 LeadLine End
                           '移設のフラグが経ててはずした時　=　ヒモ削除
                           If Not commentItem.LeadLine Is Nothing AndAlso commentItem.InitialPoint.Identical(commentItem.Shape.Pin) Then
                               _tubingSystem.SdoPage.Shapes.Remove(commentItem.LeadLine, True)
                               commentItem.LeadLine = Nothing
                           ElseIf Not commentItem.LeadLine Is Nothing Then
                               commentItem.LeadLine.MoveVertexePoint(1, commentItem.Shape.ParentShape.Pin)
                               commentItem.LeadLine.Refresh()
                               RefreshLeadLineEndPoint(commentItem.LeadLine, commentItem.Shape.ParentShape)
                           ElseIf Not commentItem.InitialPoint.Identical(New SdoPoint) Then
                               If Not commentItem.InitialPoint.Identical(commentItem.Shape.Pin) Then
                                   ' The line starts at the owning LDIF's current pin and is drawn
                                   ' on layer 270 converted to the LDIF's floor.
                                   Dim leakDetectorIFInitialPoint As SdoPoint = CType(commentItem.OwnerObject, LeakDetectorIF).Shape.Pin
                                   Dim line As SdoLineShape
                                   Dim leadLineLayerKey As Integer = _tubingSystem.ConvertToFloorLayerKey(270, LDIF.FloorKey)
                                   line = _tubingSystem.SdoPage.Shapes.AddLine(leakDetectorIFInitialPoint, commentItem.Shape.ParentShape.Pin, leadLineLayerKey)
                                   line.LineWidth = 0.1!
                                   line.LineStyle = Drawing2D.DashStyle.Solid
                                   line.LineColor = Color.DarkGray
                                   line.LinePrintWidth.Items.Clear()
                                   _tubingSystem.SdoPage.Shapes.SetOrderBack(line, commentItem.Shape)
                                   commentItem.LeadLine = line
                                   line.Tag = commentItem
                                   line.Refresh()
                                   RefreshLeadLineEndPoint(line, commentItem.Shape.ParentShape)
                               End If
                           End If
                       Catch ex As Exception
                           ' Same recovery as for indoor units. Every leak-detector-interface
                           ' label owned by this LDIF is removed with its group, image and text,
                           ' so the next refresh recreates them.
                           Dim finished As Boolean = False
                           Dim index As Integer = 0
                           ' Index loop for the same reason as above: the index only advances
                           ' when nothing was removed at this position.
                           Do While index <= _tubingSystem.Comments.Count - 1
                               finished = False
                               Dim comment As Comment = _tubingSystem.Comments.ItemAt(index)
                               Select Case comment.Status
                                   Case CommentStatusKeys.LDIF_ModelNumber,
                                       CommentStatusKeys.LDIF_RoomName,
                                       CommentStatusKeys.LDIF_AnnouncementMode
                                       Dim targetLDIFItem As LeakDetectorIF
                                       targetLDIFItem = TryCast(comment.OwnerObject, LeakDetectorIF)
                                       If targetLDIFItem IsNot Nothing Then
                                           ' Only Comments whose owner Equals this LDIF are
                                           ' removed. Comments of other LDIFs are stepped over.
                                           If LDIF.Equals(targetLDIFItem) Then
                                               If Not comment.Shape.ParentShape Is Nothing Then
                                                   _tubingSystem.SdoPage.Shapes.Remove(comment.Shape.ParentShape, True)
                                               End If
                                               If Not comment.ImageShape Is Nothing Then
                                                   _tubingSystem.SdoPage.Shapes.Remove(comment.ImageShape, True)
                                               End If
                                               _tubingSystem.SdoPage.Shapes.Remove(comment.Shape, True)
                                               _tubingSystem.Comments.Remove(comment)
                                               finished = True
                                           End If
                                       End If
                               End Select
                               If Not finished Then
                                   index += 1
                               End If
                           Loop
                       End Try
                       Dim tmpFloorKey = LDIF.FloorKey
                       ' This LDIF's icons are searched for and created on base key 108 converted
                       ' to its floor.
                       Dim tmpLayerKey = _tubingSystem.ConvertToFloorLayerKey(108, tmpFloorKey)

                       Dim lD_Leak_Shape As SdoImageShape = Nothing
                       Dim batteryKit_Shape As SdoImageShape = Nothing
                       Dim ventilation_Shape As SdoImageShape = Nothing

                       ' Uses ElseIf, so one shape fills at most one icon slot. The search stops
                       ' once all three kinds are found.
                       For Each tmpShape As SdoShape In _tubingSystem.SdoPage.Shapes.Where(Function(sp) sp.LayerKey = tmpLayerKey)
                           Dim iconInfo = TryCast(tmpShape.Tag, LdIFAccIcon)
                           If iconInfo IsNot Nothing AndAlso iconInfo.OwnerLdIF Is LDIF Then
                               If lD_Leak_Shape Is Nothing AndAlso iconInfo.Type = LdIFAccType.LeakDetector Then
                                   lD_Leak_Shape = tmpShape
                               ElseIf batteryKit_Shape Is Nothing AndAlso iconInfo.Type = LdIFAccType.BatteryKit Then
                                   batteryKit_Shape = tmpShape
                               ElseIf ventilation_Shape Is Nothing AndAlso iconInfo.Type = LdIFAccType.Ventilation Then
                                   ventilation_Shape = tmpShape
                               End If
                           End If
                           If Not lD_Leak_Shape Is Nothing AndAlso Not batteryKit_Shape Is Nothing AndAlso Not ventilation_Shape Is Nothing Then
                               Exit For
                           End If
                       Next

                       ' Printing without PDF piping removes all three icons. They are rebuilt on
                       ' the next refresh that is not such a print.
                       If isPrintOut AndAlso pdfPiping = False Then
                           If Not lD_Leak_Shape Is Nothing Then
                               _tubingSystem.SdoPage.Shapes.Remove(lD_Leak_Shape, True)
                           End If
                           If Not batteryKit_Shape Is Nothing Then
                               _tubingSystem.SdoPage.Shapes.Remove(batteryKit_Shape, True)
                           End If
                           If Not ventilation_Shape Is Nothing Then
                               _tubingSystem.SdoPage.Shapes.Remove(ventilation_Shape, True)
                           End If
                       Else
                           If LDIF.HasLeakDetector Then
                               ' The base icon point is the LDIF's left edge, half a height off
                               ' the pin. Each shown icon before this one shifts it a further 13.
                               ' Example: a 20-wide LDIF with its pin at X 200 puts the leak icon
                               ' at 190, the battery at 203 and ventilation at 216.
                               Dim tmpPoint As New SdoPoint(LDIF.Shape.Pin)
                               tmpPoint.X -= (LDIF.Shape.Width / 2.0)
                               tmpPoint.Y += (LDIF.Shape.Height / 2.0)

                               If lD_Leak_Shape Is Nothing Then
                                   Dim iconInfo As New LdIFAccIcon With {.Type = LdIFAccType.LeakDetector, .OwnerLdIF = LDIF}
                                   'シンボルの更新
                                   Dim img As Image
                                   img = My.Resources.d_leak
                                   lD_Leak_Shape = _tubingSystem.SdoPage.Shapes.AddImage(tmpPoint, img, tmpLayerKey)
                                   lD_Leak_Shape.Width = 10
                                   lD_Leak_Shape.Height = 10
                                   lD_Leak_Shape.PinType = SdoShapePinTypes.LeftBottom
                                   lD_Leak_Shape.MoveLocked = True
                                   lD_Leak_Shape.SizeLocked = True
                                   lD_Leak_Shape.Tag = iconInfo
                               Else
                                   ' An existing leak icon is moved to the base point on every
                                   ' refresh.
                                   lD_Leak_Shape.Pin = tmpPoint
                               End If
                               '優先表示をする
                               lD_Leak_Shape.ZOrder(0)
                               lD_Leak_Shape.Refresh()
                           Else
                               If Not lD_Leak_Shape Is Nothing Then
                                   _tubingSystem.SdoPage.Shapes.Remove(lD_Leak_Shape, True)
                               End If
                           End If

                           If LDIF.HasBatteryKit Then
                               Dim tmpPoint As New SdoPoint(LDIF.Shape.Pin)
                               tmpPoint.X -= (LDIF.Shape.Width / 2.0)
                               tmpPoint.Y += (LDIF.Shape.Height / 2.0)
                               ' The battery icon moves 13 right of the base only when a leak icon
                               ' comes first, so the row has no gap.
                               If LDIF.HasLeakDetector Then
                                   tmpPoint.X += 13
                               End If

                               If batteryKit_Shape Is Nothing Then
                                   Dim iconInfo As New LdIFAccIcon With {.Type = LdIFAccType.BatteryKit, .OwnerLdIF = LDIF}
                                   'シンボルの更新
                                   Dim img As Image
                                   img = My.Resources.d_battery
                                   batteryKit_Shape = _tubingSystem.SdoPage.Shapes.AddImage(tmpPoint, img, tmpLayerKey)
                                   batteryKit_Shape.Width = 10
                                   batteryKit_Shape.Height = 10
                                   batteryKit_Shape.PinType = SdoShapePinTypes.LeftBottom
                                   batteryKit_Shape.MoveLocked = True
                                   batteryKit_Shape.SizeLocked = True
                                   batteryKit_Shape.Tag = iconInfo
                               Else
                                   batteryKit_Shape.Pin = tmpPoint
                               End If
                               '優先表示をする
                               batteryKit_Shape.ZOrder(0)
                               batteryKit_Shape.Refresh()
                           Else
                               If Not batteryKit_Shape Is Nothing Then
                                   _tubingSystem.SdoPage.Shapes.Remove(batteryKit_Shape, True)
                               End If
                           End If

                           If LDIF.HasVentilation Then
                               Dim tmpPoint As New SdoPoint(LDIF.Shape.Pin)
                               tmpPoint.X -= (LDIF.Shape.Width / 2.0)
                               tmpPoint.Y += (LDIF.Shape.Height / 2.0)
                               ' The ventilation icon counts the leak and battery icons before it
                               ' and shifts 13 for each one shown.
                               If LDIF.HasLeakDetector Then
                                   tmpPoint.X += 13
                               End If
                               If LDIF.HasBatteryKit Then
                                   tmpPoint.X += 13
                               End If

                               If ventilation_Shape Is Nothing Then
                                   Dim iconInfo As New LdIFAccIcon With {.Type = LdIFAccType.Ventilation, .OwnerLdIF = LDIF}
                                   'シンボルの更新
                                   Dim img As Image
                                   img = My.Resources.d_ventilation
                                   ventilation_Shape = _tubingSystem.SdoPage.Shapes.AddImage(tmpPoint, img, tmpLayerKey)
                                   ventilation_Shape.Width = 10
                                   ventilation_Shape.Height = 10
                                   ventilation_Shape.PinType = SdoShapePinTypes.LeftBottom
                                   ventilation_Shape.MoveLocked = True
                                   ventilation_Shape.SizeLocked = True
                                   ventilation_Shape.Tag = iconInfo
                               Else
                                   ventilation_Shape.Pin = tmpPoint
                               End If
                               '優先表示をする
                               ventilation_Shape.ZOrder(0)
                               ventilation_Shape.Refresh()
                           Else
                               If Not ventilation_Shape Is Nothing Then
                                   _tubingSystem.SdoPage.Shapes.Remove(ventilation_Shape, True)
                               End If
                           End If

                       End If
                   End If
               Next
           End If
           ' Removes leak-detector-interface icons whose LDIF has left LeakDetectorIFs, on every
           ' floor. Icons for accessories that are off are removed in the loop above. This sweep
           ' also runs when there are no LDIFs, and then every such icon goes.
           Dim deleteIcons As New List(Of SdoShape)
           For Each sdoShape As SdoShape In _tubingSystem.SdoPage.Shapes
               If sdoShape.LayerKey Mod 1000 = 108 Then
                   '判断LeakDetectIFIcon
                   Dim iconTag As LdIFAccIcon = TryCast(sdoShape.Tag, LdIFAccIcon)
                   If iconTag IsNot Nothing Then
                       Dim ret As Boolean = False
                       ' Owners are matched by reference against the live LeakDetectorIFs
                       ' collection.
                       For Each tmpLdIF As LeakDetectorIF In Me._tubingSystem.LeakDetectorIFs
                           If iconTag.OwnerLdIF Is tmpLdIF Then
                               ret = True
                               Exit For
                           End If
                       Next
                       If Not ret Then
                           deleteIcons.Add(sdoShape)
                       End If
                   End If
               End If
           Next
           For Each sShape In deleteIcons
               ' Contains is checked before removal, so a shape that has already left the page is
               ' skipped.
               If _tubingSystem.SdoPage.Shapes.Contains(sShape) Then
                   _tubingSystem.SdoPage.Shapes.Remove(sShape, True)
               End If
           Next


           'The end of LeakDetectorIF ********************************************************************************************************************************************************
           'Pipes(SizeText)

           Dim tubeCommentLayerKey As Integer = 102

           ' tmpCommentItem is reused for every new size-text Comment created in the pipe loop.
           Dim tmpCommentItem As Comment = Nothing

           ' pipeMarginX holds the font name and pipeMarginY the font height for pipe size texts.
           Dim pipeMarginX As String = "Arial"
           Dim pipeMarginY As Single = 10.0!
           Dim pipeFontStyle As FontStyle = FontStyle.Regular
           Dim pipeFontColor As Color = Color.Black
           ' pipeErrorColor is both the color given to faulty size texts and a color that is never
           ' adopted as the default text color.
           Dim pipeErrorColor As Color = Color.Red

           ' フォントの設定を更新
           For Each pipeItem As Tube In _tubingSystem.Tubes
               If pipeItem.SizeText IsNot Nothing Then
                   ' This is an implicit conversion to SdoTextShape, allowed by Option Strict Off.
                   ' Every SizeText Comment must hold a text shape.
                   Dim tubeSizeText As SdoTextShape = pipeItem.SizeText.Shape
                   ' As a side effect of the scan, every existing size text is set to centered
                   ' alignment.
                   tubeSizeText.TextHAligin = SdoTextHAlignTypes.中央揃え
                   ' Under the リニューアル operation mode, color is left out of the comparison. A
                   ' restyled color alone then does not trigger adoption, while font name, height
                   ' and style still do.
                   If tubeSizeText.TextFontName <> pipeMarginX _
                       OrElse tubeSizeText.TextFontHeight <> pipeMarginY _
                       OrElse tubeSizeText.TextFontStyle <> pipeFontStyle _
                       OrElse (_tubingSystem.OperationMode <> OperationModeKeys.リニューアル AndAlso tubeSizeText.TextColor <> pipeFontColor) Then

                       pipeMarginX = tubeSizeText.TextFontName
                       pipeMarginY = tubeSizeText.TextFontHeight
                       pipeFontStyle = tubeSizeText.TextFontStyle

                       ' A size text colored with the error red is never taken as the default
                       ' color.
                       If tubeSizeText.TextColor.ToArgb = pipeErrorColor.ToArgb Then
                           ' When the first differing text is red, its font name, height and style
                           ' are still adopted, but the color stays at the default black.
                           Exit For
                       Else
                           pipeFontColor = tubeSizeText.TextColor
                       End If
                       Exit For
                   End If
               End If
           Next

           For Each pipeItem As Tube In _tubingSystem.Tubes
               If Not pipeItem.Shape Is Nothing Then

                   Dim centerPoint As SdoPoint
                   Dim tmpLineDirection As LineDirectionKeys
                   ' tmpLineDirection is passed in unassigned and read afterwards. It holds
                   ' whatever direction GetSdoPolylineHalfPoint leaves in it, alongside the
                   ' midpoint it returns.
                   centerPoint = _tubingSystem.GetSdoPolylineHalfPoint(pipeItem.Shape, tmpLineDirection)
                   Dim textShape As SdoTextShape = Nothing

                   Dim newText As String = ""
                   Dim newDiaText As String
                   Dim isTubeError As Boolean = False
                   ' With ShowPipeLength off, the text starts empty and holds only the diameter
                   ' part, if there is one.
                   If _tubingSystem.Document.Properties.ShowPipeLength Then
                       ' A length of 0 or less is shown as "0" followed by the unit text.
                       If pipeItem.Length <= 0 Then
                           newText += "0 " & _tubingSystem.Document.UnitSetting.GetUnitText(PhysicalUnitType.Length, False)
                       Else
                           newText += _tubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, pipeItem.Length, True, False)
                           If tmpIsEquivalentLength Then
                               ' The equivalent length is appended in parentheses only when its
                               ' display is on and its value is above 0.
                               If pipeItem.EquivalentLength > 0 Then
                                   newText += "(" & _tubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, pipeItem.EquivalentLength, True, False) & ")"
                               End If
                           End If
                       End If
                   End If

                   '配管径の表示
                   Dim HaihunText As String = " / "

                   newDiaText = pipeItem.GetTubingSizeMergedText(HaihunText)

                   ' The diameter part is left out when the merged size text contains " ? ".
                   If Not newDiaText.Contains(" ? ") Then
                       If newText <> "" Then
                           newText += vbNewLine
                       End If
                       ' Example: with the length shown, the label holds the length text, a line
                       ' break, then the merged sizes. With the length hidden it holds the sizes
                       ' alone.
                       newText += newDiaText
                   End If
                   ' Between these units the whole text is cleared. No new label is created, and
                   ' an existing label is set to empty text.
                   If pipeItem.IsBetween3FS_TCEUDx = True Then
                       newText = ""
                   End If

                   ' The reset flag is cleared first. The old text is then deselected, its lead
                   ' line, shape and Comment are removed, and the label is recreated below at its
                   ' default position.
                   If pipeItem.SizeTextResetFlg = True Then
                       pipeItem.SizeTextResetFlg = False
                       If Not pipeItem.SizeText Is Nothing Then
                           ' The text is deselected before it is removed, so the selection holds
                           ' no key of a removed shape.
                           If _tubingSystem.SdoPage.Selection.Contains(CType(pipeItem.SizeText.Shape, SdoShape).Key) Then
                               _tubingSystem.SdoPage.Selection.Remove(CType(pipeItem.SizeText.Shape, SdoShape).Key)
                           End If
                           If Not pipeItem.SizeText.LeadLine Is Nothing Then
                               ' The lead line is removed by key before the text itself goes.
                               _tubingSystem.SdoPage.Shapes.Remove(CType(pipeItem.SizeText.LeadLine, SdoLineShape).Key, True)
                           End If
                           If _tubingSystem.SdoPage.Shapes.Contains(CType(pipeItem.SizeText.Shape, SdoShape)) Then
                               _tubingSystem.SdoPage.Shapes.Remove(CType(pipeItem.SizeText.Shape, SdoShape), True)
                           End If
                           ' Comments is tested by key before removal, so a SizeText already
                           ' dropped from Comments is skipped.
                           If _tubingSystem.Comments.Contains(pipeItem.SizeText.Key) Then
                               _tubingSystem.Comments.Remove(pipeItem.SizeText)
                           End If
                           ' Clearing SizeText sends this pipe into the creation branch just
                           ' below, which rebuilds the label at its default position.
                           pipeItem.SizeText = Nothing
                       End If
                   End If

                   If pipeItem.SizeText Is Nothing Then

                       Dim isDirectOpen As Boolean = False
                       Dim directOpenPoint As SdoPoint = New SdoPoint
                       Dim isNoError As Boolean = False
                       Dim isError As Boolean = False
                       Dim isMainTubeTextError As Boolean = False
                       Dim isSensibleTubeTextError As Boolean = False
                       Dim isDiameterError As Boolean = False
                       Dim isMainTube As Boolean = pipeItem.IsMainTube
                       Dim isMiddlePACError As Boolean = False

                       If isDirectOpen = False Then
                           ' Placement depends on the first out item. An indoor unit marks the
                           ' pipe as a main-tube text. A flow selector as the first in item also
                           ' marks it sensible.
                           If pipeItem.OutItems.Count > 0 Then
                               ' Only the indoor-unit, selector or valve, and branch kinds of the
                               ' first out item set any placement flag. Any other kind leaves
                               ' every flag False.
                               Dim objectType As ObjectTypeKeys = GetObjectType(pipeItem.OutItems(0))
                               If objectType = ObjectTypeKeys.室内機 Then
                                   isMainTubeTextError = True
                                   If pipeItem.InItems.Count > 0 Then
                                       If GetObjectType(pipeItem.InItems(0)) = ObjectTypeKeys.電磁弁 Then
                                           isSensibleTubeTextError = True
                                       End If
                                   End If

                               ElseIf objectType = ObjectTypeKeys.電磁弁 OrElse objectType = ObjectTypeKeys.シャットオフバルブ Then
                                   If pipeItem.Type = TubeTypes._3Way Then
                                       ' The direct-open test needs a 3-way pipe with more than
                                       ' two vertexes and a header as its first in item.
                                       If pipeItem.Shape.Vertexes.Count > 2 AndAlso pipeItem.InItems.Count > 0 AndAlso GetObjectType(pipeItem.InItems(0)) = ObjectTypeKeys.ヘッダー Then
                                           Dim fsShape As SdoShape = Nothing

                                           Dim sel As FlowSelector = TryCast(pipeItem.OutItems(0), FlowSelector)
                                           If sel Is Nothing Then
                                               Dim soV As ShutoffValve = TryCast(pipeItem.OutItems(0), ShutoffValve)
                                               If Not soV Is Nothing Then
                                                   fsShape = soV.Shape
                                               End If
                                           Else
                                               fsShape = sel.Shape
                                           End If

                                           ' The direct-open check only runs when the selector or
                                           ' valve pin X is a multiple of 100.
                                           If Not fsShape Is Nothing AndAlso fsShape.Pin.X Mod 100 = 0 Then
                                               Dim selVtx As SdoPointCollection = pipeItem.Shape.Vertexes

                                               ' Only a pipe whose first vertex lies exactly on the
                                               ' selector pin takes this branch. A pipe that ends
                                               ' on the pin takes the next one.
                                               If selVtx.Item(0).Identical(fsShape.Pin) Then 'FS出分岐以外はしない
                                                   ' isNoError holds when the first segment leaving the
                                                   ' selector is horizontal or vertical.
                                                   isNoError = (selVtx.Item(1).X = fsShape.Pin.X OrElse selVtx.Item(1).Y = fsShape.Pin.Y)
                                                   ' A three-vertex pipe picks its side from vertex 1,
                                                   ' and a longer one from vertex 2; Y always comes
                                                   ' from vertex 1. Example: a selector at (300, 100)
                                                   ' with vertexes (300,100), (300,150), (250,150)
                                                   ' gives (350, 150), because vertex 1 is not left of
                                                   ' 300.
                                                   If pipeItem.Shape.Vertexes.Count = 3 Then
                                                       If selVtx.Item(1).X < fsShape.Pin.X Then
                                                           ' The direct-open point lies 50 to the left or right
                                                           ' of the selector, on the side where the pipe runs.
                                                           directOpenPoint = New SdoPoint(fsShape.Pin.X - 50, selVtx.Item(1).Y)
                                                       Else
                                                           directOpenPoint = New SdoPoint(fsShape.Pin.X + 50, selVtx.Item(1).Y)
                                                       End If
                                                   Else
                                                       If selVtx.Item(2).X < fsShape.Pin.X Then
                                                           directOpenPoint = New SdoPoint(fsShape.Pin.X - 50, selVtx.Item(1).Y)
                                                       Else
                                                           directOpenPoint = New SdoPoint(fsShape.Pin.X + 50, selVtx.Item(1).Y)
                                                       End If
                                                   End If
                                               ElseIf selVtx.Item(selVtx.Count - 1).Identical(fsShape.Pin) Then

                                                   ' At the far end, isNoError holds only when the
                                                   ' segment before the last vertex is vertical.
                                                   isNoError = (selVtx.Item(selVtx.Count - 2).X = fsShape.Pin.X)
                                                   If pipeItem.Shape.Vertexes.Count = 3 Then
                                                       If selVtx.Item(selVtx.Count - 2).X < fsShape.Pin.X Then
                                                           directOpenPoint = New SdoPoint(fsShape.Pin.X - 50, selVtx.Item(selVtx.Count - 2).Y)
                                                       Else
                                                           directOpenPoint = New SdoPoint(fsShape.Pin.X + 50, selVtx.Item(selVtx.Count - 2).Y)
                                                       End If
                                                   Else
                                                       If selVtx.Item(selVtx.Count - 3).X < fsShape.Pin.X Then
                                                           directOpenPoint = New SdoPoint(fsShape.Pin.X - 50, selVtx.Item(selVtx.Count - 2).Y)
                                                       Else
                                                           directOpenPoint = New SdoPoint(fsShape.Pin.X + 50, selVtx.Item(selVtx.Count - 2).Y)
                                                       End If
                                                   End If
                                               End If
                                               selVtx = Nothing
                                           End If
                                       End If
                                   End If
                                   ' isError is the negation of isNoError for every selector or
                                   ' valve out-pipe, so it is True whenever the 3-way test above
                                   ' did not set isNoError.
                                   isError = Not isNoError
                               ElseIf objectType = ObjectTypeKeys.分岐菅 Then
                                   ' A non-main pipe coming out of a Branch that has a shape gets
                                   ' the diameter placement.
                                   If Not pipeItem.IsMainTube AndAlso pipeItem.InItems.Count > 0 AndAlso TypeOf pipeItem.InItems.Item(0) Is Branch Then
                                       If Not CType(pipeItem.InItems.Item(0), Branch).Shape Is Nothing Then
                                           isDiameterError = True
                                       End If
                                   End If
                               End If
                           End If
                       End If

                       ' When there is no text, no label is created and nothing is classified
                       ' further.
                       If newText = "" Then
                           Continue For
                       End If

                       ' Size texts go on layer 102 for the pipe's floor. The orphan-text sweep
                       ' below also looks at 102.
                       i = _tubingSystem.ConvertToFloorLayerKey(tubeCommentLayerKey, pipeItem.FloorKey)
                       ' The text is created at the midpoint returned above. The placement
                       ' branches below replace that pin in most cases.
                       textShape = _tubingSystem.SdoPage.Shapes.AddText(centerPoint.X, centerPoint.Y, newText, i)
                       textShape.TextFontName = pipeMarginX
                       textShape.FillColor = GlobalModule.SpgDrawingConfig.PaperColor
                       textShape.TextFontHeight = pipeMarginY
                       textShape.TextColor = If(isTubeError, pipeErrorColor, pipeFontColor)
                       textShape.TextFontStyle = pipeFontStyle
                       textShape.TextHAligin = SdoTextHAlignTypes.中央揃え

                       Dim isTubeUnderText = False
                       ' A pipe that starts at an outdoor unit gets its text placed by the unit.
                       ' IMS and large-PAC systems cancel this, and IMS also forces vertical
                       ' handling.
                       If pipeItem.InItems.Count > 0 AndAlso TypeOf pipeItem.InItems(0) Is OutdoorUnit Then
                           isTubeUnderText = True
                       End If

                       If _tubingSystem.IsIMS Then
                           isTubeUnderText = False
                           tmpLineDirection = LineDirectionKeys.Vertical
                       End If

                       If _tubingSystem.isLargePAC Then
                           isTubeUnderText = False
                           isMainTubeTextError = False
                       End If


                       If isTubeUnderText Then
                           Dim ou As OutdoorUnit
                           ' This is an implicit cast from the first in item to OutdoorUnit,
                           ' allowed by Option Strict Off. The TypeOf test that set
                           ' isTubeUnderText guarantees it holds.
                           ou = pipeItem.InItems(0)

                           ' The end of the polyline that touches the outdoor unit is found by
                           ' testing vertex 0 against the unit's rectangle. The direction is
                           ' taken from the segment at that end.
                           If ou.Shape.RectRegion.InPoint(pipeItem.Shape.Vertexes.Item(0)) Then
                               If pipeItem.Shape.Vertexes.Item(0).X = pipeItem.Shape.Vertexes.Item(1).X Then
                                   tmpLineDirection = LineDirectionKeys.Vertical
                               Else
                                   tmpLineDirection = LineDirectionKeys.Horizontal
                               End If
                           Else
                               If pipeItem.Shape.Vertexes.Item(pipeItem.Shape.Vertexes.Count - 1).X = pipeItem.Shape.Vertexes.Item(pipeItem.Shape.Vertexes.Count - 2).X Then
                                   tmpLineDirection = LineDirectionKeys.Vertical
                               Else
                                   tmpLineDirection = LineDirectionKeys.Horizontal
                               End If
                           End If

                           If tmpLineDirection = LineDirectionKeys.Horizontal Then
                               centerPoint = ou.Shape.Pin
                               If pipeItem.Shape.Vertexes.Item(0).Equals(centerPoint) Then
                                   ' Horizontal case: the text is centered over the end segment
                                   ' and sits 2.5 off the unit pin Y. Example: an end segment
                                   ' from X 400 to 460 gives X 430.
                                   centerPoint.X = (pipeItem.Shape.Vertexes.Item(0).X + pipeItem.Shape.Vertexes.Item(1).X) / 2.0
                               Else
                                   centerPoint.X = (pipeItem.Shape.Vertexes.Item(pipeItem.Shape.Vertexes.Count - 1).X + pipeItem.Shape.Vertexes.Item(pipeItem.Shape.Vertexes.Count - 2).X) / 2.0
                               End If
                               textShape.Pin = New SdoPoint(centerPoint.X, centerPoint.Y - 2.5)
                               textShape.PinType = SdoShapePinTypes.CenterTop
                           Else
                               centerPoint = ou.Shape.Pin
                               Dim x As Double = centerPoint.X + 5
                               ' Vertical default: 5 right of the pin and 10 plus half the unit
                               ' height off it. Example: a 40-high unit with its pin at (400,
                               ' 300) gives (405, 270).
                               Dim y As Double = centerPoint.Y - 10 - ou.Shape.Height / 2
                               Dim pinType As SdoShapePinTypes = SdoShapePinTypes.LeftTop
                               '縦に処理する
                               If pipeItem.Shape.Vertexes.Count >= 3 Then
                                   Dim ptIndex1 As Integer = 1
                                   Dim ptIndex2 As Integer = 2
                                   Dim ptIndex3 As Integer = 3
                                   ' The three vertex indexes are counted from whichever end of
                                   ' the pipe touches the unit.
                                   If pipeItem.Shape.Vertexes.Item(pipeItem.Shape.Vertexes.Count - 1).Identical(centerPoint) Then
                                       ptIndex1 = pipeItem.Shape.Vertexes.Count - 2
                                       ptIndex2 = ptIndex1 - 1
                                       ptIndex3 = ptIndex2 - 1
                                   End If

                                   Dim tmpX1 As Double = pipeItem.Shape.Vertexes.Item(ptIndex1).X
                                   Dim tmpX2 As Double = pipeItem.Shape.Vertexes.Item(ptIndex2).X
                                   Dim tmpY2 As Double = pipeItem.Shape.Vertexes.Item(ptIndex2).Y
                                   ' A fitted placement is tried only when vertex 1 lies left of
                                   ' vertex 2. Otherwise the default point and the LeftTop pin
                                   ' stay.
                                   If tmpX1 < tmpX2 Then
                                       ' The text is refreshed first so that Width reflects the
                                       ' new text before the fit test.
                                       textShape.Refresh()
                                       If pipeItem.Shape.Vertexes.Count = 3 Then
                                           ' Example: with x at 405, a text 60 wide and X2 at 450,
                                           ' 465 is past X2. The text then moves to 10 left of the
                                           ' unit pin, at Y2, with a CenterTop pin.
                                           If x + textShape.Width > tmpX2 Then
                                               x = centerPoint.X - 10
                                               y = tmpY2
                                               pinType = SdoShapePinTypes.CenterTop
                                           Else
                                               ' If the text fits before X2, it is centered on the
                                               ' segment from X1 to X2. Example: X1 400 and X2 500
                                               ' give X 450.
                                               x = tmpX1 + (tmpX2 - tmpX1) / 2.0
                                               y = tmpY2
                                               pinType = SdoShapePinTypes.CenterBottom
                                           End If
                                       Else
                                           Dim tmpY3 As Double = pipeItem.Shape.Vertexes.Item(ptIndex3).Y
                                           If x + textShape.Width > tmpX2 Then
                                               ' On a longer pipe where the text does not fit: if
                                               ' vertex 3 lies beyond y, the text goes 5 right of
                                               ' X2 at the unit pin's Y. Otherwise it keeps x and
                                               ' moves to Y2 with a LeftBottom pin.
                                               If tmpY3 > y Then
                                                   x = tmpX2 + 5
                                                   y = ou.Shape.Pin.Y
                                               Else
                                                   y = tmpY2
                                                   pinType = SdoShapePinTypes.LeftBottom
                                               End If
                                           Else
                                               x = tmpX1 + (tmpX2 - tmpX1) / 2.0
                                               y = tmpY2
                                               pinType = SdoShapePinTypes.CenterBottom
                                           End If
                                       End If
                                   End If
                               End If
                               ' The pin type is assigned after the pin here, as in the other
                               ' placement branches.
                               textShape.Pin = New SdoPoint(x, y)
                               textShape.PinType = pinType
                           End If
                       ElseIf isMiddlePACError Then
                           centerPoint = pipeItem.Shape.Vertexes.Item(pipeItem.Shape.Vertexes.Count - 1 - 1)
                           textShape.Pin = New SdoPoint(centerPoint.X - 10, centerPoint.Y - 10)
                           textShape.PinType = SdoShapePinTypes.RightTop
                       ElseIf isNoError Then
                           textShape.Pin = directOpenPoint
                           textShape.PinType = SdoShapePinTypes.CenterTop
                       ElseIf tmpLineDirection = LineDirectionKeys.Horizontal Then
                           Dim isAllowDiagonal As Boolean = False
                           ' For two-system large-PAC pipes, the text goes at the midpoint of the
                           ' longest vertical segment. Because the test uses >=, a later segment
                           ' wins a tie. With no vertical segment the normal placement applies.
                           If _tubingSystem.isLargePAC = True AndAlso _tubingSystem.LargePACDetail.SystemCount = 2 Then
                               Dim tmpLength As Double = 0
                               Dim targetVertexes As New SdoPoint(0, 0)
                               Dim targetVertexes2 As New SdoPoint(0, 0)
                               For j As Integer = 0 To pipeItem.Shape.Vertexes.Count - 2
                                   ' Every segment is measured, but only a vertical one, whose two
                                   ' ends share X, can be taken.
                                   Dim tmp As Double = SdoTools.GetPointDistance(pipeItem.Shape.Vertexes.Item(j), pipeItem.Shape.Vertexes.Item(j + 1))
                                   If pipeItem.Shape.Vertexes.Item(j).IdenticalX(pipeItem.Shape.Vertexes.Item(j + 1).X) _
                                       AndAlso tmp >= tmpLength Then
                                       tmpLength = tmp
                                       targetVertexes = pipeItem.Shape.Vertexes.Item(j)
                                       targetVertexes2 = pipeItem.Shape.Vertexes.Item(j + 1)
                                   End If
                               Next
                               ' A zero maximum means no vertical segment was found, so
                               ' isAllowDiagonal stays False and the normal placement runs.
                               ' Example: a vertical segment from (100, 40) to (100, 120) puts the
                               ' text at (100, 80).
                               If tmpLength <> 0 Then
                                   textShape.Pin = New SdoPoint(((targetVertexes.X + targetVertexes2.X) / 2), ((targetVertexes.Y + targetVertexes2.Y) / 2))
                                   isAllowDiagonal = True
                               End If
                           End If
                           If Not isAllowDiagonal Then
                               ' tmp is always True, so each "tmp = flag" test below passes only
                               ' when that flag is set. The chain therefore takes the first flag
                               ' that is set, in the order isMainTubeTextError, isError,
                               ' isDiameterError, isDirectOpen. When none is set, it falls
                               ' through to the plain placement in the final Else.
                               Dim tmp As Boolean = True
                               If tmp = isMainTubeTextError Then
                                   If isSensibleTubeTextError Then
                                       ' The sensible placement near the indoor unit applies only
                                       ' for UseFsUnit 0 or the two multiport types, and only on
                                       ' 3-way systems.
                                       If _tubingSystem.UseFsUnit = 0 _
                                           OrElse _tubingSystem.UseFsUnit = UseFsUnits.Multiport_UVseries _
                                           OrElse _tubingSystem.UseFsUnit = UseFsUnits.Multiport_Useries Then
                                           If _tubingSystem.SystemDivision.Is3way Then
                                               Dim targetIndoorUnitImage As SdoImageShape = Nothing
                                               ' The first out item is cast to IndoorUnit without a
                                               ' check. isSensibleTubeTextError is set only when
                                               ' that item is an indoor unit, so the cast holds.
                                               Dim tagetIndoorUnit As IndoorUnit = CType(pipeItem.OutItems(0), IndoorUnit)
                                               If Not tagetIndoorUnit.Shape Is Nothing Then
                                                   targetIndoorUnitImage = tagetIndoorUnit.Shape
                                               Else
                                                   ' When the unit has no shape, its shape is looked up
                                                   ' again by reference through GetIndoorUnits.
                                                   Dim iuImageQuery = _tubingSystem.IndoorUnits.GetIndoorUnits.Where(Function(idu) idu Is tagetIndoorUnit).Select(Function(idu) idu.Shape)
                                                   If iuImageQuery.Any() Then
                                                       targetIndoorUnitImage = iuImageQuery.FirstOrDefault()
                                                   End If
                                               End If

                                               Dim tmpKasenna As SdoPoint
                                               Dim tmpKasennma As SdoPoint
                                               ' Takes the end vertex and its neighbor at whichever
                                               ' end of the pipe meets the indoor unit.
                                               If CType(pipeItem.Shape.Vertexes.Item(0), SdoPoint).Identical(CType(targetIndoorUnitImage, SdoShape).Pin) Then
                                                   tmpKasenna = pipeItem.Shape.Vertexes.Item(0)
                                                   tmpKasennma = pipeItem.Shape.Vertexes.Item(1)
                                               Else
                                                   tmpKasenna = pipeItem.Shape.Vertexes.Item(pipeItem.Shape.Vertexes.Count - 1)
                                                   tmpKasennma = pipeItem.Shape.Vertexes.Item(pipeItem.Shape.Vertexes.Count - 2)
                                               End If
                                               Dim targetX As Double = 0
                                               Dim targetY As Double = 0

                                               If tmpKasenna.X = tmpKasennma.X Then
                                                   targetX = tmpKasenna.X
                                                   targetY = tmpKasenna.Y
                                                   centerPoint.X = targetX
                                                   centerPoint.Y = targetY
                                                   ' A vertical end segment puts the text 4 and 30 off
                                                   ' the end vertex. A horizontal one moves back by the
                                                   ' unit width and one text height, then by 5 and 9.
                                                   ' If the segment is neither, the pin stays where
                                                   ' AddText put it.
                                                   textShape.Pin = New SdoPoint(centerPoint.X + 4, centerPoint.Y + 30)
                                               ElseIf tmpKasenna.Y = tmpKasennma.Y Then
                                                   targetX = tmpKasenna.X - targetIndoorUnitImage.Width
                                                   targetY = tmpKasenna.Y - textShape.Height
                                                   centerPoint.X = targetX
                                                   centerPoint.Y = targetY
                                                   textShape.Pin = New SdoPoint(centerPoint.X - 5, centerPoint.Y + 9)

                                               End If
                                               ' Skips the default placement below, but the overlap
                                               ' nudge and the comment creation after Conti still
                                               ' run.
                                               GoTo Conti
                                           End If
                                       End If
                                       ' This is reached when the sensible conditions fail. The
                                       ' text goes 20 right of the center point and 45 off it,
                                       ' with a RightTop pin. Example: a center at (200, 100)
                                       ' gives (220, 55).
                                       textShape.Pin = New SdoPoint(centerPoint.X + 20, centerPoint.Y - 45)
                                       textShape.PinType = SdoShapePinTypes.RightTop
                                   Else

                                       ' A main-tube text without a selector in front goes 5 right
                                       ' of the center point and 5 off it, with a RightTop pin.
                                       ' Example: (200, 100) gives (205, 95).
                                       textShape.Pin = New SdoPoint(centerPoint.X + 5, centerPoint.Y - 5)
                                       textShape.PinType = SdoShapePinTypes.RightTop
                                   End If
                               ElseIf tmp = isError Then
                                   ' mod 2011.8.1
                                   Dim tmpShutOffValve As SdoShape = Nothing
                                   Dim tmpFlowSelector As FlowSelector
                                   ' The valve shape comes from a flow selector when the first out
                                   ' item is one, otherwise from a shutoff valve.
                                   tmpFlowSelector = TryCast(pipeItem.OutItems(0), FlowSelector)
                                   If tmpFlowSelector Is Nothing Then
                                       Dim shutoffValveItem As ShutoffValve
                                       shutoffValveItem = TryCast(pipeItem.OutItems(0), ShutoffValve)
                                       If Not shutoffValveItem Is Nothing Then
                                           tmpShutOffValve = shutoffValveItem.Shape
                                       End If
                                   Else
                                       tmpShutOffValve = tmpFlowSelector.Shape
                                   End If
                                   ' With neither a selector nor a valve as the first out item,
                                   ' the text keeps the pin that AddText gave it.
                                   If Not tmpShutOffValve Is Nothing Then
                                       Dim tmpselVtx As SdoPointCollection = pipeItem.Shape.Vertexes
                                       Dim tmpKasenna As SdoPoint = New SdoPoint
                                       Dim tmpKasennma As SdoPoint = New SdoPoint
                                       If tmpselVtx.Item(0).Identical(tmpShutOffValve.Pin) Then
                                           tmpKasenna = tmpselVtx.Item(0)
                                           tmpKasennma = tmpselVtx.Item(1)
                                       ElseIf tmpselVtx.Item(tmpselVtx.Count - 1).Identical(tmpShutOffValve.Pin) Then
                                           tmpKasenna = tmpselVtx.Item(tmpselVtx.Count - 1)
                                           ' On a two-vertex pipe, vertex 0 is used as the
                                           ' neighbor.
                                           tmpKasennma = If(tmpselVtx.Count > 2, tmpselVtx.Item(tmpselVtx.Count - 2), tmpselVtx.Item(0))
                                       End If
                                       Dim ng As Boolean = False
                                       Dim diff As Double = 0
                                       If tmpKasenna.X = tmpKasennma.X Then
                                           diff = tmpKasennma.Y - tmpKasenna.Y
                                           If diff < 0 Then
                                               diff = diff * (-1)
                                           End If
                                           ' A vertical segment of 40 or more from the valve puts
                                           ' the label beside it, halfway along and 10/3 to the
                                           ' right. Example: a segment length of 60 places the
                                           ' label 30 from the valve pin.
                                           If diff >= 40 Then
                                               ng = True
                                           End If
                                       End If

                                       If ng Then
                                           ' The label goes on the side of the valve where the
                                           ' segment runs. Example: a valve at Y 100 with its
                                           ' neighbor at Y 160 gives diff 60 and a label at Y 130.
                                           If tmpShutOffValve.Pin.Y < tmpKasennma.Y Then
                                               textShape.Pin = New SdoPoint(tmpShutOffValve.Pin.X + (10 / 3), tmpShutOffValve.Pin.Y + diff / 2)
                                           Else
                                               textShape.Pin = New SdoPoint(tmpShutOffValve.Pin.X + (10 / 3), tmpShutOffValve.Pin.Y - diff / 2)
                                           End If
                                           textShape.PinType = SdoShapePinTypes.LeftMiddle
                                           tmpselVtx = Nothing
                                       Else
                                           ' A shorter or non-vertical segment falls back to the
                                           ' midpoint, 2.5 off it, with a CenterTop pin.
                                           textShape.Pin = New SdoPoint(centerPoint.X, centerPoint.Y - 2.5)
                                           textShape.PinType = SdoShapePinTypes.CenterTop
                                           tmpselVtx = Nothing
                                       End If
                                   End If
                               ElseIf tmp = isDiameterError Then
                                   ' A branch out-pipe puts the text's bottom center exactly on
                                   ' the midpoint.
                                   textShape.Pin = New SdoPoint(centerPoint.X, centerPoint.Y)
                                   textShape.PinType = SdoShapePinTypes.CenterBottom
                               ElseIf tmp = isDirectOpen Then
                                   textShape.Pin = New SdoPoint(centerPoint.X, centerPoint.Y + 5)
                                   textShape.PinType = SdoShapePinTypes.LeftBottom
                                   textShape.TextVAligin = SdoTextVAlignTypes.上詰め
                               Else
                                   ' This is the fallback. A pipe whose first in item is a flow
                                   ' selector or shutoff valve gets the 2.5 offset with CenterTop;
                                   ' any other pipe puts the bottom center on the midpoint.
                                   Dim isFsSvConnection As Boolean = False
                                   If pipeItem.InItems.Count > 0 Then
                                       isFsSvConnection = TypeOf pipeItem.InItems(0) Is FlowSelector OrElse TypeOf pipeItem.InItems(0) Is ShutoffValve
                                   End If
                                   If isFsSvConnection Then
                                       textShape.Pin = New SdoPoint(centerPoint.X, centerPoint.Y - 2.5)
                                       textShape.PinType = SdoShapePinTypes.CenterTop
                                   Else
                                       textShape.Pin = New SdoPoint(centerPoint.X, centerPoint.Y)
                                       textShape.PinType = SdoShapePinTypes.CenterBottom
                                   End If
                               End If
                           End If
                       ElseIf isMainTubeTextError Then
                           If isMiddlePACError Then
                               centerPoint = pipeItem.Shape.Vertexes.Item(pipeItem.Shape.Vertexes.Count - 1 - 1)
                               textShape.Pin = New SdoPoint(centerPoint.X - 10, centerPoint.Y - 10)
                               textShape.PinType = SdoShapePinTypes.RightTop
                           Else
                               Dim iDUTo As IndoorUnit
                               iDUTo = pipeItem.OutItems(0)

                               If _tubingSystem.IsIMS Then
                                   ' The case is chosen by where the point returned by
                                   ' GetNextVertexesPoint for this pipe lies relative to the unit
                                   ' pin.
                                   Dim targetVrtx = _tubingSystem.Connection.GetNextVertexesPoint(pipeItem, iDUTo.Shape.Pin)
                                   Dim x As Double = 0
                                   Dim y As Double = 0
                                   textShape.PinType = SdoShapePinTypes.LeftBottom
                                   Dim targetIndoorUnitPin As SdoPoint = iDUTo.Shape.Pin
                                   ' Select Case True takes the first matching case. The straight
                                   ' cases come before the diagonal ones, and a target at the pin
                                   ' itself falls to Case Else.
                                   Select Case True
                                       Case (targetIndoorUnitPin.IdenticalX(targetVrtx.X) AndAlso targetVrtx.Y > targetIndoorUnitPin.Y)
                                           x = targetIndoorUnitPin.X + 10 / 3
                                           ' CLng rounds to a whole number and \ then divides as
                                           ' integers. Example: a gap of 25 gives 12, and a gap
                                           ' of 24.6 rounds to 25 and also gives 12.
                                           y = targetIndoorUnitPin.Y + CLng(targetVrtx.Y - targetIndoorUnitPin.Y) \ 2
                                       Case (targetIndoorUnitPin.IdenticalX(targetVrtx.X) AndAlso targetVrtx.Y < targetIndoorUnitPin.Y)
                                           x = targetIndoorUnitPin.X + 10 / 3
                                           y = targetIndoorUnitPin.Y - CLng(targetIndoorUnitPin.Y - targetVrtx.Y) \ 2
                                       ' Example: a pin at (200, 100) and a vertex at (140, 100)
                                       ' give x = 200 − 30 = 170 and y = 103.33, with a
                                       ' CenterBottom pin.
                                       Case (targetIndoorUnitPin.IdenticalY(targetVrtx.Y) AndAlso targetVrtx.X < targetIndoorUnitPin.X)
                                           x = targetIndoorUnitPin.X - CLng(targetIndoorUnitPin.X - targetVrtx.X) \ 2
                                           y = targetIndoorUnitPin.Y + 10 / 3
                                           textShape.PinType = SdoShapePinTypes.CenterBottom
                                       Case (targetIndoorUnitPin.IdenticalY(targetVrtx.Y) AndAlso targetVrtx.X > targetIndoorUnitPin.X)
                                           x = targetIndoorUnitPin.X + CLng(targetVrtx.X - targetIndoorUnitPin.X) \ 2
                                           y = targetIndoorUnitPin.Y + 10 / 3
                                           textShape.PinType = SdoShapePinTypes.CenterBottom
                                       ' The diagonal cases halve both gaps. Example: a pin at
                                       ' (200, 100) and a vertex at (160, 140) give (180, 120)
                                       ' with a LeftBottom pin.
                                       Case (targetVrtx.X < targetIndoorUnitPin.X AndAlso targetVrtx.Y > targetIndoorUnitPin.Y)
                                           x = targetIndoorUnitPin.X - CLng(targetIndoorUnitPin.X - targetVrtx.X) \ 2
                                           y = targetIndoorUnitPin.Y + CLng(targetVrtx.Y - targetIndoorUnitPin.Y) \ 2
                                           textShape.PinType = SdoShapePinTypes.LeftBottom
                                       Case (targetVrtx.X < targetIndoorUnitPin.X AndAlso targetVrtx.Y < targetIndoorUnitPin.Y)
                                           x = targetIndoorUnitPin.X - CLng(targetIndoorUnitPin.X - targetVrtx.X) \ 2
                                           y = targetIndoorUnitPin.Y - CLng(targetIndoorUnitPin.Y - targetVrtx.Y) \ 2
                                           textShape.PinType = SdoShapePinTypes.RightBottom
                                       Case (targetVrtx.X > targetIndoorUnitPin.X AndAlso targetVrtx.Y > targetIndoorUnitPin.Y)
                                           x = targetIndoorUnitPin.X + CLng(targetVrtx.X - targetIndoorUnitPin.X) \ 2
                                           y = targetIndoorUnitPin.Y + CLng(targetVrtx.Y - targetIndoorUnitPin.Y) \ 2
                                           textShape.PinType = SdoShapePinTypes.LeftTop
                                       Case (targetVrtx.X > targetIndoorUnitPin.X AndAlso targetVrtx.Y < targetIndoorUnitPin.Y)
                                           x = targetIndoorUnitPin.X + CLng(targetVrtx.X - targetIndoorUnitPin.X) \ 2
                                           y = targetIndoorUnitPin.Y - CLng(targetIndoorUnitPin.Y - targetVrtx.Y) \ 2
                                       Case Else
                                           ' Example: a pin at (200, 100) gives (203.33, 190),
                                           ' with the LeftBottom pin set before the Select.
                                           x = iDUTo.Shape.Pin.X + 10 / 3
                                           y = iDUTo.Shape.Pin.Y + 90
                                   End Select
                                   textShape.Pin = New SdoPoint(x, y)
                               Else

                                   ' Flex air stand units get the text 40 off the pin instead of
                                   ' 30.
                                   If iDUTo.IsFlexAirStand Then
                                       textShape.Pin = New SdoPoint(iDUTo.Shape.Pin.X + (10 / 3), iDUTo.Shape.Pin.Y + 40)
                                   Else
                                       textShape.Pin = New SdoPoint(iDUTo.Shape.Pin.X + (10 / 3), iDUTo.Shape.Pin.Y + 30)
                                   End If
                                   textShape.PinType = SdoShapePinTypes.LeftBottom
                               End If
                           End If
                       Else
                           ' This is the default for vertical pipes: 10/3 right of the midpoint
                           ' with a LeftBottom pin. Example: a midpoint at (300, 150) gives
                           ' (303.33, 150).
                           textShape.Pin = New SdoPoint(centerPoint.X + (10 / 3), centerPoint.Y)
                           If pipeItem.InItems.Count > 0 Then
                               If TypeOf pipeItem.InItems(0) Is OutdoorUnit Then
                                   ' A pipe starting at an outdoor unit replaces the default
                                   ' offset with 5 and -10.
                                   textShape.Pin = New SdoPoint(centerPoint.X + 5, centerPoint.Y - 10)
                               End If
                           End If
                           textShape.PinType = SdoShapePinTypes.LeftBottom
                       End If

Conti:
                       ' If the text rectangle crosses a pipe segment, it is moved once. A
                       ' near-vertical segment, between 45 and 135 or 225 and 315 degrees, moves
                       ' it half a width in X; any other angle moves it half a height in Y. Only
                       ' the first crossing is handled.
                       If pipeItem.Shape.ShapeType = SdoShapeTypes.ポリライン Then
                           textShape.Refresh()
                           For Each tmpItem As SdoLine In pipeItem.Shape.GetAllLineList
                               If SdoTools.LineInRect(textShape.RectRegion, tmpItem.P1, tmpItem.P2) Then
                                   Dim tmpAngel As Double
                                   tmpAngel = SdoMath.RepairDegrees(SdoMath.Degrees(tmpItem.GetAngle))
                                   ' Example: a segment at 90 degrees moves a 40-wide text 20 in
                                   ' X, and a segment at 0 degrees moves a 12-high text 6 in Y.
                                   If (tmpAngel > 45 AndAlso tmpAngel < 135) OrElse (tmpAngel > 225 AndAlso tmpAngel < 315) Then
                                       textShape.Pin = New SdoPoint(textShape.Pin.X + (textShape.Width / 2), textShape.Pin.Y)
                                   Else
                                       textShape.Pin = New SdoPoint(textShape.Pin.X, textShape.Pin.Y + (textShape.Height / 2))
                                   End If
                                   textShape.Refresh()
                                   Exit For
                               End If
                           Next
                       End If


                       ' InitialPoint is recorded at the final pin after the nudge, so the drawer
                       ' line below only appears once the user moves the text.
                       tmpCommentItem = _tubingSystem.Comments.Add
                       tmpCommentItem.Shape = textShape
                       ' No Status is set on size-text Comments. The pipe is the OwnerObject, and
                       ' pipeItem.SizeText points back to the Comment.
                       tmpCommentItem.OwnerObject = pipeItem
                       tmpCommentItem.InitialPoint = textShape.Pin
                       textShape.Tag = tmpCommentItem
                       pipeItem.SizeText = tmpCommentItem
                   Else
                       ' An existing size text keeps its position; only its style and text are
                       ' refreshed. It turns red on isTubeError or IsDiameterError.
                       textShape = pipeItem.SizeText.Shape
                       textShape.TextFontName = pipeMarginX
                       textShape.TextFontHeight = pipeMarginY
                       ' The error color is applied or removed on every refresh, so an existing
                       ' text follows the pipe's current IsDiameterError state.
                       If isTubeError OrElse pipeItem.IsDiameterError Then
                           textShape.TextColor = pipeErrorColor
                       Else
                           textShape.TextColor = pipeFontColor
                       End If
                       textShape.TextFontStyle = pipeFontStyle
                       ' The text is rewritten on every refresh. An empty newText, such as for a
                       ' pipe with IsBetween3FS_TCEUDx set, leaves an existing label with no text.
                       textShape.Text = newText
                       textShape.TextHAligin = SdoTextHAlignTypes.中央揃え
                   End If

                   ' Each size text that was created or updated in this iteration is refreshed
                   ' once here.
                   textShape.Refresh()
               End If
           Next

           '--------------------------------------------------------------------------------------------------------------------------------
           ' パッケージコメントの描画処理
           '--------------------------------------------------------------------------------------------------------------------------------
           Dim packageCommentModelFont As String = "Arial"
           ' Package labels default to height 20, not the 10 used by the unit labels.
           Dim packageCommentModelFontHeight As Single = 20
           Dim packageCommentModelFontStyle As FontStyle = FontStyle.Regular
           Dim packuageCommmentModelColor As Color = Color.Black
           ' 最初の希望Model文字レイヤとサイズを保持
           For Each commentItem As Comment In _tubingSystem.Comments
               If commentItem.Status = CommentStatusKeys.CC_ModelNumber Then
                   Dim ccModelText As SdoTextShape = commentItem.Shape

                   If ccModelText.TextFontName <> packageCommentModelFont _
                       OrElse ccModelText.TextFontHeight <> packageCommentModelFontHeight _
                       OrElse ccModelText.TextFontStyle <> packageCommentModelFontStyle _
                       OrElse ccModelText.TextColor <> packuageCommmentModelColor Then
                       packageCommentModelFont = ccModelText.TextFontName
                       packageCommentModelFontHeight = ccModelText.TextFontHeight
                       packageCommentModelFontStyle = ccModelText.TextFontStyle
                       packuageCommmentModelColor = ccModelText.TextColor
                       Exit For
                   Else
                       ccModelText = Nothing
                   End If
               End If
           Next
           'パッケージコメント
           If _tubingSystem.Text.Equals("Central Controls") AndAlso Not _tubingSystem.Document.IsImporting Then
               ' Package labels are maintained only for the system named "Central Controls", and
               ' never while the document is importing. The controller images come from
               ' CentralControl.GetInstance for this system.
               For Each cc As CentralControllerImage In CentralControl.GetInstance(_tubingSystem).ControllerImages
                   '再描画
                   If Not cc.ImageShape Is Nothing And Not cc.Master Is Nothing Then
                       Dim centralControlPoint As New SdoPoint(cc.ImageShape.Pin.X, cc.ImageShape.Pin.Y)
                       Dim commentItem As Comment = Nothing
                       For Each tmpComment As Comment In _tubingSystem.Comments
                           If tmpComment.Status = CommentStatusKeys.CC_ModelNumber Then
                               If tmpComment.OwnerObject Is cc Then
                                   commentItem = tmpComment
                               End If
                           End If
                       Next
                       Dim ccModelShape As SdoTextShape = Nothing
                       ' The label point is the image pin offset by half the image width and 55.
                       ' Example: a 40-wide image with its pin at (100, 50) gives (120, 105).
                       Dim textPoint As New SdoPoint(centralControlPoint.X + (cc.ImageShape.Width / 2D), centralControlPoint.Y + 60 - 5D)
                       Dim ccModelNumber As String
                       ccModelNumber = ""
                       ccModelNumber += cc.Master.ModelNumber
                       ' A blank model number falls back to the master's Name.
                       If ccModelNumber.Trim = String.Empty Then ccModelNumber += cc.Master.Name
                       Dim tmpText As String = "(not supplied)"
                       ' "(not supplied)" is moved to its own line, and the label point moves 9
                       ' to make room.
                       If ccModelNumber.Contains(tmpText) = True Then
                           textPoint = New SdoPoint(textPoint.X, textPoint.Y + 9)
                           ' Example: "ABC (not supplied)" becomes "ABC " and "(not supplied)" on
                           ' separate lines, and the label point moves 9.
                           ccModelNumber = ccModelNumber.Replace(tmpText, Environment.NewLine & tmpText)
                       End If

                       If cc.IsScheduleTimer AndAlso cc.IsScheduleTimerDrawHorizon Then
                           ' The timer line is appended with vbCrLf after any "(not supplied)"
                           ' split.
                           ccModelNumber += vbCrLf & "Weekly Timer Mode"
                       End If

                       If commentItem Is Nothing Then
                           ' Single-line texts and texts containing "(not supplied)" start 20
                           ' further left. A single line pins at its left-bottom corner, anything
                           ' else at its left center. An existing label only has its text
                           ' updated.
                           If ccModelNumber.Split(vbCrLf).Count = 1 OrElse ccModelNumber.Contains(tmpText) Then
                               ccModelShape = _tubingSystem.SdoPage.Shapes.AddText(textPoint.X - 20D, textPoint.Y, ccModelNumber, 108)
                           Else
                               ccModelShape = _tubingSystem.SdoPage.Shapes.AddText(textPoint.X, textPoint.Y, ccModelNumber, 108)
                           End If
                           If ccModelNumber.Split(vbCrLf).Count = 1 Then
                               ccModelShape.PinType = SdoShapePinTypes.LeftBottom
                           Else
                               ccModelShape.PinType = SdoShapePinTypes.LeftMiddle
                           End If
                           ccModelShape.TextFontName = packageCommentModelFont
                           ccModelShape.TextFontHeight = packageCommentModelFontHeight
                           ccModelShape.TextFontStyle = packageCommentModelFontStyle
                           ccModelShape.TextColor = packuageCommmentModelColor
                           commentItem = _tubingSystem.Comments.Add
                           commentItem.Shape = ccModelShape
                           commentItem.Status = CommentStatusKeys.CC_ModelNumber
                           commentItem.OwnerObject = cc
                           ccModelShape.Tag = commentItem
                       Else
                           ' An existing package label only has its text rewritten. Its position
                           ' and pin type stay as they are.
                           ccModelShape = commentItem.Shape
                           ccModelShape.Text = ccModelNumber
                       End If
                       ccModelShape.Refresh()
                   End If
               Next
           End If

           Dim tmpFindFlg As Boolean = False
           Dim tmpIndex As Integer = 0
           ' Cleanup of comments whose owner no longer exists. The index only advances when
           ' nothing was removed, because a removal shifts the later comments down one slot. Each
           ' case looks the owner up by key in the live collection of its kind.
           Do Until tmpIndex > _tubingSystem.Comments.Count - 1
               tmpFindFlg = False
               Dim tmpComment As Comment = _tubingSystem.Comments.ItemAt(tmpIndex)
               Select Case tmpComment.Status
                   Case CommentStatusKeys.OU_DrawingNo, _
                   CommentStatusKeys.OU_Comment, _
                   CommentStatusKeys.OU_ModelNumber, _
                   CommentStatusKeys.OU_CoolCapacity, _
                   CommentStatusKeys.OU_HeatCapacity, _
                   CommentStatusKeys.OU_Kw, _
                   CommentStatusKeys.OU_RequiredCooling, _
                   CommentStatusKeys.OU_RequiredHeating, _
                   CommentStatusKeys.OU_RequiredKw, _
                   CommentStatusKeys.OU_CorrectedCooling, _
                   CommentStatusKeys.OU_CorrectedHeating, _
                   CommentStatusKeys.OU_CorrectedKw, _
                   CommentStatusKeys.OU_CoolingOnly, _
                   CommentStatusKeys.OU_SetNumber
                       Dim targetOutdoorUnit As OutdoorUnit = TryCast(tmpComment.OwnerObject, OutdoorUnit)
                       ' An owner that is Nothing, is not an OutdoorUnit, or is no longer in
                       ' OutdoorUnits by Key causes the Comment and all its shapes to be removed.
                       If targetOutdoorUnit Is Nothing OrElse Not _tubingSystem.OutdoorUnits.Contains(targetOutdoorUnit.Key) Then
                           If Not tmpComment.Shape.ParentShape Is Nothing Then
                               ' For each shape, the undo-buffer entry is dropped by key before
                               ' the shape itself is removed. The order is parent group, image,
                               ' lead line, text shape, and finally the Comment record.
                               _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.Shape.ParentShape.Key)
                               _tubingSystem.SdoPage.Shapes.Remove(tmpComment.Shape.ParentShape, True)
                           End If
                           If Not tmpComment.ImageShape Is Nothing Then
                               _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.ImageShape.Key)
                               _tubingSystem.SdoPage.Shapes.Remove(tmpComment.ImageShape, True)
                           End If

                           If Not tmpComment.LeadLine Is Nothing Then
                               _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.LeadLine.Key)
                               _tubingSystem.SdoPage.Shapes.Remove(tmpComment.LeadLine, True)
                           End If

                           _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.Shape.Key)
                           _tubingSystem.SdoPage.Shapes.Remove(tmpComment.Shape, True)
                           _tubingSystem.Comments.Remove(tmpComment)
                           tmpFindFlg = True
                       End If

                   Case CommentStatusKeys.IU_DrawingNo, _
                   CommentStatusKeys.IU_Comment, _
                   CommentStatusKeys.IU_RoomName, _
                   CommentStatusKeys.IU_ModelNumber, _
                   CommentStatusKeys.IU_CoolCapacity, _
                   CommentStatusKeys.IU_HeatCapacity, _
                   CommentStatusKeys.IU_Kw, _
                   CommentStatusKeys.IU_RequiredCooling, _
                   CommentStatusKeys.IU_RequiredHeating, _
                   CommentStatusKeys.IU_RequiredKw, _
                   CommentStatusKeys.IU_CapabilityCooling, _
                   CommentStatusKeys.IU_CapabilityHeating, _
                   CommentStatusKeys.IU_CapabilityKw, _
                   CommentStatusKeys.IU_CorrectedCooling, _
                   CommentStatusKeys.IU_CorrectedHeating, _
                   CommentStatusKeys.IU_CorrectedKw, _
                   CommentStatusKeys.IU_CoolingOnly, _
                   CommentStatusKeys.IU_SensCapacity, _
                   CommentStatusKeys.IU_RequiredSensible, _
                   CommentStatusKeys.IU_CapabilitySensible, _
                   CommentStatusKeys.IU_CorrectedSensible, _
                   CommentStatusKeys.IU_PressureLost, _
                   CommentStatusKeys.IU_DuctSensible
                       Dim targetIndoorUnit As IndoorUnit = TryCast(tmpComment.OwnerObject, IndoorUnit)
                       ' Indoor-unit Comments are removed the same way, except that no ImageShape
                       ' is removed.
                       If targetIndoorUnit Is Nothing OrElse Not _tubingSystem.IndoorUnits.Contains(targetIndoorUnit.Key) Then
                           If Not tmpComment.Shape.ParentShape Is Nothing Then
                               _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.Shape.ParentShape.Key)
                               _tubingSystem.SdoPage.Shapes.Remove(tmpComment.Shape.ParentShape, True)
                           End If

                           If Not tmpComment.LeadLine Is Nothing Then
                               _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.LeadLine.Key)
                               _tubingSystem.SdoPage.Shapes.Remove(tmpComment.LeadLine, True)
                           End If

                           _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.Shape.Key)
                           _tubingSystem.SdoPage.Shapes.Remove(tmpComment.Shape, True)
                           _tubingSystem.Comments.Remove(tmpComment)
                           tmpFindFlg = True
                       End If

                   Case CommentStatusKeys.CC_ModelNumber
                       'パッケージコメント
                       Dim targetControllerImage As CentralControllerImage = TryCast(tmpComment.OwnerObject, CentralControllerImage)
                       ' Package labels are removed without touching the undo buffer, and there is
                       ' no group or lead-line step.
                       If targetControllerImage Is Nothing OrElse Not CentralControl.GetInstance(_tubingSystem).ControllerImages.Contains(targetControllerImage.Key) Then
                           _tubingSystem.SdoPage.Shapes.Remove(tmpComment.Shape, True)
                           _tubingSystem.Comments.Remove(tmpComment)
                           tmpFindFlg = True
                       End If
                   Case CommentStatusKeys.TotalHeatExchangeUnitNumber, _
                    CommentStatusKeys.VN_RoomName
                       Dim targetVentilatorItem As Ventilator = TryCast(tmpComment.OwnerObject, Ventilator)
                       If targetVentilatorItem Is Nothing OrElse Not _tubingSystem.Ventilators.Contains(targetVentilatorItem.Key) Then
                           If Not tmpComment.Shape.ParentShape Is Nothing Then
                               _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.Shape.ParentShape.Key)
                               _tubingSystem.SdoPage.Shapes.Remove(tmpComment.Shape.ParentShape, True)
                           End If
                           _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.Shape.Key)
                           _tubingSystem.SdoPage.Shapes.Remove(tmpComment.Shape, True)
                           _tubingSystem.Comments.Remove(tmpComment)
                           tmpFindFlg = True
                       End If

                   Case CommentStatusKeys.JointsNumber
                       Dim targetBranchItem As Branch = TryCast(tmpComment.OwnerObject, Branch)
                       ' Only a Branch owner that is not Nothing and is missing from Branches is
                       ' removed here. A JointsNumber comment with no owner fails every TryCast
                       ' in this chain and is kept.
                       If targetBranchItem IsNot Nothing AndAlso _tubingSystem.Branches.IndexOf(targetBranchItem) < 0 Then

                           Dim discommentshape As SdoTextShape = tmpComment.Shape
                           ' A joint label that has a drawer line is not removed; it only beeps.
                           ' Because it stays in Comments, it beeps again on every refresh until
                           ' the line is gone.
                           If discommentshape.TextDrawerLineDraw Then

                               Beep()

                           Else
                               _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, discommentshape.Key)
                               _tubingSystem.SdoPage.Shapes.Remove(discommentshape, True)
                               _tubingSystem.Comments.Remove(tmpComment)
                               tmpFindFlg = True
                           End If
                       ElseIf Not TryCast(tmpComment.OwnerObject, HeaderJoint) Is Nothing Then
                           Dim target As HeaderJoint = TryCast(tmpComment.OwnerObject, HeaderJoint)
                           ' Joint labels owned by a header joint, flow selector or triple branch
                           ' are removed once the owner's key leaves its collection. Unlike the
                           ' Branch case, a drawer line does not keep them.
                           If Not _tubingSystem.HeaderJoints.Contains(target.Key) Then
                               _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.Shape.Key)
                               _tubingSystem.SdoPage.Shapes.Remove(tmpComment.Shape, True)
                               _tubingSystem.Comments.Remove(tmpComment)
                               tmpFindFlg = True
                           End If
                       ElseIf Not TryCast(tmpComment.OwnerObject, FlowSelector) Is Nothing Then
                           Dim target As FlowSelector = TryCast(tmpComment.OwnerObject, FlowSelector)
                           If Not _tubingSystem.FlowSelectors.Contains(target.Key) Then
                               _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.Shape.Key)
                               _tubingSystem.SdoPage.Shapes.Remove(tmpComment.Shape, True)
                               _tubingSystem.Comments.Remove(tmpComment)
                               tmpFindFlg = True
                           End If
                       ElseIf Not TryCast(tmpComment.OwnerObject, TripleBranch) Is Nothing Then
                           Dim target As TripleBranch = TryCast(tmpComment.OwnerObject, TripleBranch)
                           If Not _tubingSystem.TripleBranches.Contains(target.Key) Then
                               _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.Shape.Key)
                               _tubingSystem.SdoPage.Shapes.Remove(tmpComment.Shape, True)
                               _tubingSystem.Comments.Remove(tmpComment)
                               tmpFindFlg = True
                           End If
                       End If
                   Case CommentStatusKeys.LDIF_ModelNumber, _
                   CommentStatusKeys.LDIF_RoomName, _
                   CommentStatusKeys.LDIF_AnnouncementMode
                       Dim targetLDIFItem As LeakDetectorIF = TryCast(tmpComment.OwnerObject, LeakDetectorIF)
                       ' LDIF Comments are removed with their group, lead line and text, each
                       ' dropped from the undo buffer first.
                       If targetLDIFItem Is Nothing OrElse Not _tubingSystem.LeakDetectorIFs.Contains(targetLDIFItem.Key) Then
                           If Not tmpComment.Shape.ParentShape Is Nothing Then
                               _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.Shape.ParentShape.Key)
                               _tubingSystem.SdoPage.Shapes.Remove(tmpComment.Shape.ParentShape, True)
                           End If
                           If Not tmpComment.LeadLine Is Nothing Then
                               _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.LeadLine.Key)
                               _tubingSystem.SdoPage.Shapes.Remove(tmpComment.LeadLine, True)
                           End If
                           _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.Shape.Key)
                           _tubingSystem.SdoPage.Shapes.Remove(tmpComment.Shape, True)
                           _tubingSystem.Comments.Remove(tmpComment)
                           tmpFindFlg = True
                       End If
                   Case Else
                       ' Covers every status not listed above. Only comments owned by a Tube that
                       ' has left Tubes are removed; comments with no owner or another owner type
                       ' are left alone.
                       Dim targetPipeItem As Tube = TryCast(tmpComment.OwnerObject, Tube)
                       If Not targetPipeItem Is Nothing AndAlso _tubingSystem.Tubes.IndexOf(targetPipeItem) < 0 Then
                           _tubingSystem.RemoveUndoBuffer(_tubingSystem.SdoPage, tmpComment.Shape.Key)
                           _tubingSystem.SdoPage.Shapes.Remove(tmpComment.Shape, True)
                           _tubingSystem.Comments.Remove(tmpComment)
                           tmpFindFlg = True
                       End If
               End Select
               If tmpFindFlg Then
                   ' Continue Do skips the increment, so the Comment that moved into this slot is
                   ' checked next.
                   Continue Do
               End If
               tmpIndex += 1
           Loop
           '--------------------------------------------------------------------------------------------------------------------------------
           'Pipe check ***********************************************************************************************************************************************************
           For Each pipeItem As Tube In _tubingSystem.Tubes
               '配管の長さが0で接続オブジェクトがない場合
               Dim LengthFlg As Boolean = True
               ' Pipes with a loop-connection error are not recolored here.
               If Not pipeItem.LoopConnectionError Then  'ループエラー
                   ' Connection errors color the pipe red and take priority over the zero-length
                   ' check.
                   If pipeItem.NoConnectionError Then '片一方の接続のみエラー
                       pipeItem.Shape.LineColor = (Color.Red)
                       LengthFlg = False
                   ElseIf pipeItem.SingleConnectionError Then '両方の接続がないエラー
                       pipeItem.Shape.LineColor = (Color.Red)
                       LengthFlg = False
                   Else
                       If Not pipeItem.IsBetween3FS_TCEUDx Then
                           ' A zero-length pipe turns Peru unless an end cap sits at either end.
                           If pipeItem.Length = 0 Then
                               ' The two empty branches leave the color unchanged when an end cap
                               ' is the first in item or the first out item.
                               If pipeItem.InItems.Count > 0 AndAlso GetObjectType(pipeItem.InItems(0)) = ObjectTypeKeys.エンドキャップ Then
                               ElseIf pipeItem.OutItems.Count > 0 AndAlso GetObjectType(pipeItem.OutItems(0)) = ObjectTypeKeys.エンドキャップ Then
                               Else
                                   ' This loop only sets error colors. A pipe whose error has
                                   ' cleared is not recolored here.
                                   pipeItem.Shape.LineColor = Color.Peru
                                   LengthFlg = False
                               End If
                           End If

                       End If
                   End If
               End If
               ' Only pipes whose color was changed above are refreshed.
               If Not LengthFlg Then pipeItem.Shape.Refresh()
           Next
           '--------------------------------------------------------------------------------------------------------------------------------
           'Comments with no assignment of an object ***********************************************************************************************************************************************************

           Dim ccFindFlg As Boolean
           ' The shape enumeration is left as soon as one text is removed and then started again,
           ' because the removal happens inside it. The loop ends after a full pass with no
           ' removal. It checks text shapes on layers 102 and 120 of any floor whose Comment has
           ' no owner.
           Do
               ' ccFindFlg is reset at the start of every pass. It turns True only when a text is
               ' removed, which restarts the scan.
               ccFindFlg = False
               For Each tmpShape As SdoShape In _tubingSystem.SdoPage.Shapes
                   If tmpShape.ShapeType = SdoShapeTypes.テキスト Then
                       '102のやつインフォメーションテキスト、果たして120は
                       If tmpShape.LayerKey Mod 1000 = 102 OrElse tmpShape.LayerKey Mod 1000 = 120 Then
                           If TypeOf tmpShape.Tag Is Comment Then
                               If DirectCast(tmpShape.Tag, Comment).OwnerObject Is Nothing Then
                                   _tubingSystem.SdoPage.Shapes.Remove(tmpShape, True)
                                   ccFindFlg = True
                                   Exit For
                               End If
                           End If
                       End If
                   End If
               Next
           Loop While ccFindFlg


           ' Unit controllers are refreshed after the Comment cleanup and before drawer lines are
           ' attached.
           RefreshUnitControllers()

           '各テキストの配管接続状況の描画
           Dim groups As New List(Of SdoGroupShape)
           ' Gives each moved size or joint label a drawer line back to its owner. Group shapes
           ' are collected here for the fill pass below.
           For Each groupShapes In _tubingSystem.SdoPage.Shapes
               ' Every text shape on the page is examined, not only those on the label layers.
               If groupShapes.ShapeType = SdoShapeTypes.テキスト Then
                   Dim CommentText As SdoTextShape = groupShapes
                   Dim tmpFlg As Boolean = False
                   If Not groupShapes.Tag Is Nothing Then
                       If TypeOf groupShapes.Tag Is Comment Then
                           Dim tmpCom As Comment = groupShapes.Tag
                           ' Labels still at their InitialPoint are skipped, and their drawer
                           ' line settings are neither set nor cleared.
                           If tmpCom.InitialPoint.Identical(tmpCom.Shape.Pin) Then Continue For
                           ' Owners of an unlisted type, an indoor unit for example, leave tmpFlg
                           ' False and get no drawer line from this loop.
                           Select Case GetObjectType(tmpCom.OwnerObject)
                               Case ObjectTypeKeys.配管
                                   tmpFlg = True
                                   Dim tmpTube As Tube = tmpCom.OwnerObject
                                   ' tmpFlg is set before the owner shape test, so the drawer
                                   ' style is still applied when the owner has no shape.
                                   If tmpTube.Shape Is Nothing Then Exit Select
                                   '配管の中点をとる
                                   Dim tmpLength As Double = 0
                                   Dim targetVertexes As New SdoPoint(0, 0)
                                   Dim targetVertexes2 As New SdoPoint(0, 0)
                                   Dim isAllowDiagonal As Boolean = False

                                   ' On IMS systems, a pipe to an indoor unit points at the
                                   ' middle of the segment next to the unit pin.
                                   If _tubingSystem.IsIMS AndAlso (tmpTube.OutItems.Count > 0) _
                                                   AndAlso (tmpTube.Shape.Vertexes.Count > 1) Then
                                       Dim tmpIndoorUnitItem As IndoorUnit
                                       tmpIndoorUnitItem = TryCast(tmpTube.OutItems.Item(0), IndoorUnit)
                                       If (Not tmpIndoorUnitItem Is Nothing) AndAlso (Not tmpIndoorUnitItem.Shape Is Nothing) Then
                                           isAllowDiagonal = True
                                           targetVertexes2 = tmpIndoorUnitItem.Shape.Pin
                                           ' The neighbor of whichever end sits on the unit pin is
                                           ' taken, so the line points at the middle of the
                                           ' segment that touches the unit.
                                           If tmpTube.Shape.Vertexes.Item(0).Identical(tmpIndoorUnitItem.Shape.Pin) Then
                                               targetVertexes = tmpTube.Shape.Vertexes.Item(1)
                                           ElseIf tmpTube.Shape.Vertexes.Item(tmpTube.Shape.Vertexes.Count - 1).Identical(tmpIndoorUnitItem.Shape.Pin) Then
                                               targetVertexes = tmpTube.Shape.Vertexes.Item(tmpTube.Shape.Vertexes.Count - 2)
                                           End If
                                       End If
                                   End If

                                   If Not isAllowDiagonal Then
                                       ' Otherwise the target is the midpoint of the longest
                                       ' segment, with later segments winning ties. Example:
                                       ' vertexes (0,0), (0,40), (60,40) give (30,40).
                                       For j As Integer = 0 To tmpTube.Shape.Vertexes.Count - 2
                                           Dim tmp As Double = SdoTools.GetPointDistance(tmpTube.Shape.Vertexes.Item(j), tmpTube.Shape.Vertexes.Item(j + 1))

                                           If tmp >= tmpLength Then
                                               tmpLength = tmp
                                               targetVertexes = tmpTube.Shape.Vertexes.Item(j)
                                               targetVertexes2 = tmpTube.Shape.Vertexes.Item(j + 1)
                                           End If

                                       Next
                                   End If
                                   ' Example: an IMS pipe ending at a unit pin (200, 100) whose
                                   ' neighbor is (200, 160) gives (200, 130).
                                   Dim tmpPoint As New SdoPoint(((targetVertexes.X + targetVertexes2.X) / 2), ((targetVertexes.Y + targetVertexes2.Y) / 2))

                                   ' Only the first drawer point is replaced or added; any
                                   ' further points are kept.
                                   If CommentText.TextDrawerLinePoints.Count > 0 Then
                                       CommentText.TextDrawerLinePoints.Item(0) = tmpPoint
                                   Else
                                       CommentText.TextDrawerLinePoints.Add(tmpPoint)
                                   End If
                               Case ObjectTypeKeys.分岐菅
                                   tmpFlg = True
                                   Dim tmpBranch As Branch = tmpCom.OwnerObject
                                   If tmpBranch.Shape Is Nothing Then Exit Select
                                   '分岐管の場合
                                   If CommentText.TextDrawerLinePoints.Count > 0 Then
                                       ' For branches and the other fitting owners, the first
                                       ' drawer point is the owner's pin.
                                       CommentText.TextDrawerLinePoints.Item(0) = tmpBranch.Shape.Pin
                                   Else
                                       CommentText.TextDrawerLinePoints.Add(tmpBranch.Shape.Pin)
                                   End If
                               Case ObjectTypeKeys.ヘッダー 'ヘッダージョイント
                                   tmpFlg = True
                                   Dim tmpHeaderJoint As HeaderJoint = tmpCom.OwnerObject
                                   If tmpHeaderJoint.Shape Is Nothing Then Exit Select
                                   'ヘッダージョイントの場合
                                   If CommentText.TextDrawerLinePoints.Count > 0 Then
                                       CommentText.TextDrawerLinePoints.Item(0) = tmpHeaderJoint.Shape.Pin
                                   Else
                                       CommentText.TextDrawerLinePoints.Add(tmpHeaderJoint.Shape.Pin)
                                   End If
                               Case ObjectTypeKeys.電磁弁
                                   tmpFlg = True
                                   Dim tmpFlowS As FlowSelector = tmpCom.OwnerObject
                                   If tmpFlowS.Shape Is Nothing Then Exit Select
                                   If CommentText.TextDrawerLinePoints.Count > 0 Then
                                       CommentText.TextDrawerLinePoints.Item(0) = tmpFlowS.Shape.Pin
                                   Else
                                       CommentText.TextDrawerLinePoints.Add(tmpFlowS.Shape.Pin)
                                   End If
                               Case ObjectTypeKeys.シャットオフバルブ
                                   tmpFlg = True
                                   Dim tmpShutOffValve As ShutoffValve = tmpCom.OwnerObject
                                   If tmpShutOffValve.Shape Is Nothing Then Exit Select
                                   'シャットオフバルブの場合
                                   If CommentText.TextDrawerLinePoints.Count > 0 Then
                                       CommentText.TextDrawerLinePoints.Item(0) = tmpShutOffValve.Shape.Pin
                                   Else
                                       CommentText.TextDrawerLinePoints.Add(tmpShutOffValve.Shape.Pin)
                                   End If
                               Case ObjectTypeKeys.PMVキット
                                   tmpFlg = True
                                   ' The PMV kit owner is cast with CType, and a missing shape is
                                   ' tested with If instead of Exit Select. In both cases the
                                   ' drawer point is left as it was.
                                   Dim pmvKit = CType(tmpCom.OwnerObject, PmvKit)
                                   If pmvKit.Shape IsNot Nothing Then
                                       If CommentText.TextDrawerLinePoints.Count > 0 Then
                                           CommentText.TextDrawerLinePoints.Item(0) = pmvKit.Shape.Pin
                                       Else
                                           CommentText.TextDrawerLinePoints.Add(pmvKit.Shape.Pin)
                                       End If
                                   End If
                           End Select
                       End If
                   End If
                   If tmpFlg Then
                       ' The drawer style is written every time the label qualifies, so a style
                       ' changed by hand is reset on the next refresh.
                       CommentText.TextDrawerLineDraw = True
                       CommentText.TextDrawerLineColor = Color.DarkGray
                       CommentText.TextDrawerLineBasePointMoveLock = True
                       CommentText.TextDrawerLineStyle = Drawing2D.DashStyle.Solid
                       CommentText.TextDrawerLineType = SdoTextDrawerLineTypes.UnderLine
                       CommentText.TextDrawerLinePrintWidth.Items.Clear()
                       CommentText.TextDrawerLineWidth = 0.1!
                       groupShapes.Refresh()
                   End If
               ElseIf groupShapes.ShapeType = SdoShapeTypes.グループ Then
                   ' Groups are only collected here. Their text children are filled in the loop
                   ' below.
                   groups.Add(groupShapes)
               End If
           Next
           For Each tmpShapeGroup In groups
               ' Text children of groups that carry a Comment are filled with the paper color
               ' when printing, and with TranslucentColor on screen.
               For Each subShapeItem In tmpShapeGroup.ChildShapeKeys
                   Dim sdoSubShapeItem As SdoShape
                   ' Each child key is looked up in the page's Shapes by key.
                   sdoSubShapeItem = _tubingSystem.SdoPage.Shapes(subShapeItem)
                   Dim shapeType As SdoShapeTypes
                   shapeType = sdoSubShapeItem.ShapeType
                   If shapeType = SdoShapeTypes.テキスト Then
                       Dim sdoTextShape As SdoTextShape = sdoSubShapeItem
                       If Not sdoSubShapeItem.Tag Is Nothing AndAlso TypeOf sdoSubShapeItem.Tag Is Comment Then
                           Dim strCode As CommentStatusKeys
                           strCode = CType(sdoSubShapeItem.Tag, Comment).Status
                           If strCode = CommentStatusKeys.OU_ModelNumber _
                               OrElse strCode = CommentStatusKeys.IU_ModelNumber Then
                               If isPrintOut Then
                                   sdoTextShape.FillColor = GlobalModule.SpgDrawingConfig.PaperColor
                               Else
                                   sdoTextShape.FillColor = TranslucentColor
                               End If
                               sdoTextShape.FillDraw = True
                               sdoTextShape.Refresh()
                           Else
                               If isPrintOut Then
                                   sdoTextShape.FillColor = GlobalModule.SpgDrawingConfig.PaperColor
                               Else
                                   sdoTextShape.FillColor = TranslucentColor
                               End If
                               sdoTextShape.FillDraw = True
                               sdoTextShape.Refresh()
                           End If
                       End If
                   End If
               Next
           Next

           For Each indoorUnit As IndoorUnit In _tubingSystem.IndoorUnits
               If Not indoorUnit.Shape Is Nothing Then
                   ' Each indoor unit's rotation is applied again from RotateAngle.
                   indoorUnit.Shape.Angle = indoorUnit.RotateAngle
                   indoorUnit.Shape.Refresh()
               End If
           Next

           '移設された室内機操作パネルの削除
           Dim deleteImageShapes As New List(Of SdoShape)
           ' Matches layer key 108 exactly, not by Mod 1000, so only image shapes whose key
           ' equals 108 are checked.
           For Each sdoShape In _tubingSystem.SdoPage.Shapes.
               Where(Function(usp) usp.LayerKey = 108 AndAlso usp.ShapeType = SdoShapeTypes.イメージ AndAlso Not usp.Tag Is Nothing AndAlso TypeOf usp.Tag Is Comment)
               Dim ptItm As Comment = DirectCast(sdoShape.Tag, Comment)
               ' An image shape still tagged with a Comment that is no longer in Comments is
               ' removed. The shapes are collected first and removed after the enumeration ends.
               If Not _tubingSystem.Comments.Contains(ptItm) Then
                   deleteImageShapes.Add(sdoShape)
               End If
           Next
           For Each sdoShape In deleteImageShapes
               _tubingSystem.SdoPage.Shapes.Remove(sdoShape, True)
           Next

       End Sub

   End Class
