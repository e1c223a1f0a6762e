' Draws one tubing system into an isometric model space. It first groups the system's comments by
' owner in reading order. It then places a block reference for each outdoor unit, indoor unit,
' branch, header joint, flow selector, shutoff valve, PMV kit, ball valve, riser and end cap, with
' Z taken from the object's floor through InstallationHeightFromLowestFloor; tubes go through
' AddPipe. Definitions are looked up by name in the block table, and an object whose definition is
' absent is skipped. When the active item has a floor, only objects with that floor key are drawn.
' reFloor, reInstallationHeightFromLowestFloor and reTextPosition are shared and overwritten per
' object, and later steps for the same object read them, such as leak detector placement.
Imports Belnedex.DrawingObjects
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Class IsometricDrawingPage
    Implements IDisposable

#Region "Private method"

    ''' <summary>
    ''' pBlocks supplies the named block definitions and the database for defaults, modelBtr
    ''' receives every appended entity, and ts supplies the objects, floors and comments.
    ''' SetFloorSpacingCalc runs first, ahead of every InstallationHeightFromLowestFloor call below.
    ''' </summary>
    Private Sub AddIsometricPage(pBlocks As BlockTable, modelBtr As BlockTableRecord, ts As TubingSystem)

        ' Set Floor Spacing Data
        Call SetFloorSpacingCalc()

        ' ----------------------------
        ' Comment

        ' Dictionary for all Comments
        Dim commentsDic = New Dictionary(Of ISystemObject, List(Of Comment))

        ' Dictionary for sorting Comments in the rendering order ( Key:Y, Value:Dictionary( Key:X, Value:Comment ) )
        Dim commentsSortingDic = New Dictionary(Of ISystemObject, SortedDictionary(Of Double, SortedDictionary(Of Double, Comment)))

        ' Add all Comments to the dictionary for sorting
        For Each comment As Comment In ts.Comments

            ' A comment with no owner is dropped entirely and never reaches commentsDic.
            If comment.OwnerObject Is Nothing Then
                Continue For
            End If

            ' Check the Key ( OwnerObject : ISystemObject )
            If Not commentsSortingDic.ContainsKey(comment.OwnerObject) Then
                ' The owner is registered before the shape check, so an owner whose comments all
                ' lack a shape keeps an empty inner dictionary here. The second pass adds nothing
                ' for such an owner, so commentsDic has no entry for it.
                commentsSortingDic.Add(comment.OwnerObject, New SortedDictionary(Of Double, SortedDictionary(Of Double, Comment))())
            End If

            ' Check the Shape
            If comment.Shape Is Nothing Then
                ' A comment without a shape has no pin to sort by, so it is skipped.
                Continue For
            End If

            ' Check the Key ( Y : Double )
            If Not commentsSortingDic(comment.OwnerObject).ContainsKey(CType(comment.Shape, SdoShape).Pin.Y) Then
                ' Rows are keyed by the pin's exact Y value; the SortedDictionary keeps them in
                ' ascending order.
                commentsSortingDic(comment.OwnerObject).Add(CType(comment.Shape, SdoShape).Pin.Y, New SortedDictionary(Of Double, Comment))
            End If

            ' Check the Key ( X : Double )
            If Not commentsSortingDic(comment.OwnerObject)(CType(comment.Shape, SdoShape).Pin.Y).ContainsKey(CType(comment.Shape, SdoShape).Pin.X) Then
                ' Only the first comment at a given exact (Y, X) pin is kept for an owner; a later
                ' comment at the same point is silently dropped.
                commentsSortingDic(comment.OwnerObject)(CType(comment.Shape, SdoShape).Pin.Y).Add(CType(comment.Shape, SdoShape).Pin.X, comment)
            End If
        Next

        ' Add all Comments to the dictionary
        For Each ownerKey In commentsSortingDic.Keys

            ' Rows are read with Y descending and columns with X ascending, which gives
            ' top-to-bottom, left-to-right order. Example: pins (0,5), (3,5) and (1,2) come out as
            ' (0,5), (3,5), (1,2).
            For Each y In commentsSortingDic(ownerKey).Keys.Reverse

                For Each x In commentsSortingDic(ownerKey)(y).Keys

                    ' Each (owner, Y, X) key maps to exactly one comment, so this lookup cannot
                    ' miss.
                    Dim comment As Comment = commentsSortingDic(ownerKey)(y)(x)

                    ' Check the Key ( OwnerObject : ISystemObject )
                    If Not commentsDic.ContainsKey(ownerKey) Then
                        ' The list is created only when a comment is actually added. So
                        ' commentsDic.ContainsKey below is true only for owners with at least one
                        ' drawable comment.
                        commentsDic.Add(ownerKey, New List(Of Comment))
                    End If

                    ' Add the Comment
                    commentsDic(ownerKey).Add(comment)

                Next
            Next
        Next

        ' Base text spacing for marks placed above blocks; most callers use TextHeight / 3, which
        ' is about 3.33, while header joints use the full 10.
        Dim TextHeight As Integer = 10
        Dim reFloor As Floor = Nothing
        ' -1 means there is no active floor. Every filter below treats a negative key as "draw
        ' every floor".
        Dim reActiveFloorKey As Integer = If(ActiveItem.Floor Is Nothing, -1, ActiveItem.Floor.Key)
        Dim reInstallationHeightFromLowestFloor As Decimal = 0
        ' Holds the insertion point of the object being drawn. After a unit's block is placed, the
        ' leak detector and the text calls read it again.
        Dim reTextPosition As Point3d

        '---Outdoor unit
        If ActiveItem.TubingSystem.isLargePAC Then
            ' Each of the three large PAC system slots contributes only the first unit in its
            ' Units list; an empty slot is skipped.
            For SystemPos As LargePACSysPos = LargePACSysPos.System1 To LargePACSysPos.System3

                Dim reOutdoorUnit As OutdoorUnit = Nothing
                If ActiveItem.TubingSystem.LargePACUnits(SystemPos).Units.Any Then
                    reOutdoorUnit = ActiveItem.TubingSystem.LargePACUnits(SystemPos).Units.First
                End If
                ' A unit without a shape or master cannot be positioned or matched to a block, so
                ' it is skipped.
                If reOutdoorUnit Is Nothing OrElse reOutdoorUnit.Shape Is Nothing OrElse reOutdoorUnit.Master Is Nothing Then
                    Continue For
                End If

                ' With an active floor, units on other floors are skipped; with key -1 this never
                ' skips.
                If reActiveFloorKey >= 0 AndAlso Not reOutdoorUnit.FloorKey = reActiveFloorKey Then
                    Continue For
                End If

                ' The definition name is the outdoor prefix followed by the master key, so each
                ' master model has its own block.
                Dim blkName As String = _btrNameOuPrefix & reOutdoorUnit.Master.Key
                Dim reOutdoorUnitBlkHeight As Decimal = 0
                ' When the block definition is missing, the unit, its comments and its leak
                ' detector are not drawn.
                If pBlocks.Has(blkName) Then
                    ' The definition's ObjectId is stored so the reference created below can be
                    ' pointed at it.
                    Dim blkOutdoorUnitId As ObjectId = pBlocks.Item(blkName)

                    ' TryCast yields Nothing if the id opens as something other than a block table
                    ' record, and the branch below is then skipped.
                    Using blkOutdoorUnitBtr As BlockTableRecord = TryCast(blkOutdoorUnitId.GetObject(OpenMode.ForRead), BlockTableRecord)
                        If blkOutdoorUnitBtr IsNot Nothing Then
                            ' The vertical size of the definition comes from its Z extents. It is
                            ' used both to centre the unit and to drop the leak detector.
                            reOutdoorUnitBlkHeight = CDec(blkOutdoorUnitBtr.Bounds.Value.MaxPoint.Z - blkOutdoorUnitBtr.Bounds.Value.MinPoint.Z)

                            ' The floor is reset first so that a unit whose FloorKey is not in
                            ' ts.Floors does not inherit the previous object's floor.
                            reFloor = Nothing
                            If ts.Floors.Contains(reOutdoorUnit.FloorKey) Then
                                reFloor = ts.Floors.Item(reOutdoorUnit.FloorKey)
                            End If

                            ' Outdoor units pass 0 as the extra elevation, so they sit on their
                            ' floor's computed height.
                            reInstallationHeightFromLowestFloor = InstallationHeightFromLowestFloor(ts, reFloor, 0)
                            ' The Z handed to SdoPointToPoint3d is the floor height plus half the
                            ' block height. Example: floor height 300 and block height 80 give Z
                            ' 340.
                            reTextPosition = SdoPointToPoint3d(CType(reOutdoorUnit.Shape, SdoShape).Pin, reInstallationHeightFromLowestFloor + reOutdoorUnitBlkHeight / 2)

                            ' The reference is built with the model space id, appended, and only
                            ' then pointed at the unit definition through BlockTableRecord.
                            Using blkOutdoorUnitRef As BlockReference = New BlockReference(reTextPosition, modelBtr.Id)
                                ' Database defaults such as layer, colour and linetype come from
                                ' the drawing that owns the block table.
                                blkOutdoorUnitRef.SetDatabaseDefaults(pBlocks.Database)
                                modelBtr.AppendEntity(blkOutdoorUnitRef)
                                blkOutdoorUnitRef.BlockTableRecord = blkOutdoorUnitId

                                ' Set Shape data
                                If CType(reOutdoorUnit.Shape, SdoShape).Angle <> 0 Then
                                    ' The shape angle is in degrees and the block rotation is in
                                    ' radians. A zero angle leaves the rotation at its default of
                                    ' 0.
                                    blkOutdoorUnitRef.Rotation = SdoMath.Radians(CType(reOutdoorUnit.Shape, SdoShape).Angle)
                                End If
                                ' The second argument is passed as True on every SetLayerId call
                                ' in this method.
                                blkOutdoorUnitRef.SetLayerId(_ouLayerId, True)

                                ' Set Comment
                                If commentsDic.ContainsKey(reOutdoorUnit) Then
                                    ' The same tag is given to the text call and to the attribute
                                    ' below, which links the label to this unit's block reference.
                                    Dim tagName As String = "OU" & reOutdoorUnit.Key.ToString

                                    ' When _isOutput is set, AddTextEntity receives the unit
                                    ' itself; otherwise AddTextEntityImage receives the model text
                                    ' layer id instead.
                                    If _isOutput Then
                                        ' Text is anchored at the unit's insertion point and floor
                                        ' height, and uses the active item's text location height.
                                        Call AddTextEntity(modelBtr.Id, reTextPosition, reInstallationHeightFromLowestFloor, ActiveItem.TextLocationHeight, commentsDic(reOutdoorUnit), tagName, reOutdoorUnit)
                                    Else
                                        ' The image path draws the same comment list on
                                        ' _ouIuModelTextLayerId.
                                        Call AddTextEntityImage(modelBtr.Id, reTextPosition, reInstallationHeightFromLowestFloor, ActiveItem.TextLocationHeight, commentsDic(reOutdoorUnit), tagName, _ouIuModelTextLayerId)
                                    End If

                                    ' Add Unit CodeNo
                                    Using blkAttributeRef As AttributeReference = New AttributeReference
                                        ' Only the tag is set; no text value is assigned to the
                                        ' attribute here.
                                        blkAttributeRef.Tag = tagName
                                        ' The attribute is attached only when the unit has
                                        ' comments, because it sits inside the ContainsKey branch.
                                        blkOutdoorUnitRef.AttributeCollection.AppendAttribute(blkAttributeRef)
                                    End Using

                                End If

                            End Using

                        End If
                    End Using
                End If

                '-----Draw Leak detector for OU-----
                If reOutdoorUnit.HasLeakDetector AndAlso pBlocks.Has(blkName) Then

                    ' The detector sits straight below the unit's insertion point, lowered by the
                    ' full block height. Example: a unit at Z 340 with height 80 puts the detector
                    ' at Z 260.
                    Dim reLeakDetectorPos As Point3d = New Point3d(reTextPosition.X, reTextPosition.Y, reTextPosition.Z - CDbl(reOutdoorUnitBlkHeight))

                    '----add block reference and mark----
                    Dim blkLeakDetectorId As ObjectId = Nothing

                    ' Only the unit's own definition name was checked with Has; the detector
                    ' definition is fetched directly.
                    blkLeakDetectorId = pBlocks.Item(_btrNameLeakDetectorForOu)

                    ' The detector reference follows the same construct, append and
                    ' assign-definition order as the unit itself.
                    Using blkLeakDetectorRef = New BlockReference(reLeakDetectorPos, modelBtr.Id)
                        blkLeakDetectorRef.SetDatabaseDefaults(pBlocks.Database)
                        modelBtr.AppendEntity(blkLeakDetectorRef)
                        blkLeakDetectorRef.BlockTableRecord = blkLeakDetectorId
                        ' The detector shares the outdoor unit layer, so hiding that layer hides
                        ' both.
                        blkLeakDetectorRef.SetLayerId(_ouLayerId, True)  '---set same LayerId as outdoor
                        Dim reMarkLeakTxt As String
                        ' The mark text is the detector prefix followed by the unit key, which
                        ' makes it unique per unit.
                        reMarkLeakTxt = _btrTextNameLeakDetectorOu & reOutdoorUnit.Key.ToString

                        Dim txtHeight As Double
                        ' Bounds are read after the reference is appended and assigned its
                        ' definition, so they reflect the detector's placed geometry; half its Z
                        ' extent is used.
                        txtHeight = (blkLeakDetectorRef.Bounds.Value.MaxPoint.Z - blkLeakDetectorRef.Bounds.Value.MinPoint.Z) / 2.0#
                        ' The mark sits above the detector's insertion point by half its height
                        ' plus about 3.33.
                        Dim reMarkLeakTxtLocation As Point3d = New Point3d(reLeakDetectorPos.X, reLeakDetectorPos.Y, reLeakDetectorPos.Z + txtHeight + TextHeight / 3)
                        ' The mark is added to model space at the computed location.
                        AddMarkLeakDetector(modelBtr.Id, reMarkLeakTxtLocation, reMarkLeakTxt)
                    End Using

                    '----draw line----
                    AddLine(modelBtr.Id, reTextPosition, reLeakDetectorPos, _ouLayerId, _pipeLineColor)

                End If

            Next
        Else
            ' Outside large PAC mode, only the system's typical outdoor unit is drawn.
            Dim reOutdoorUnit As OutdoorUnit = ts.OutdoorUnits.Typical
            ' The same shape and master guards apply as in the large PAC loop.
            If reOutdoorUnit IsNot Nothing AndAlso Not reOutdoorUnit.Shape Is Nothing AndAlso Not reOutdoorUnit.Master Is Nothing Then
                ' And binds tighter than OrElse, so this reads (active floor set And floor
                ' matches) OrElse no active floor.
                If reActiveFloorKey >= 0 AndAlso reOutdoorUnit.FloorKey = reActiveFloorKey OrElse reActiveFloorKey < 0 Then
                    ' From here on, the steps match the large PAC branch: block name, Z centring,
                    ' rotation, layer, comments and attribute.
                    Dim blkName As String = _btrNameOuPrefix & reOutdoorUnit.Master.Key
                    Dim reOutdoorUnitBlkHeight As Decimal = 0
                    ' A missing definition leaves the block height at 0 and skips the unit and its
                    ' comments; the detector check below also requires Has.
                    If pBlocks.Has(blkName) Then
                        Dim blkOutdoorUnitId As ObjectId = pBlocks.Item(blkName)

                        Using blkOutdoorUnitBtr As BlockTableRecord = TryCast(blkOutdoorUnitId.GetObject(OpenMode.ForRead), BlockTableRecord)

                            If blkOutdoorUnitBtr IsNot Nothing Then
                                ' The block height is again the Z extent of the definition and
                                ' feeds both the centring and the detector drop.
                                reOutdoorUnitBlkHeight = CDec(blkOutdoorUnitBtr.Bounds.Value.MaxPoint.Z - blkOutdoorUnitBtr.Bounds.Value.MinPoint.Z)
                                ' Reset so that a FloorKey missing from ts.Floors does not reuse
                                ' an earlier floor.
                                reFloor = Nothing
                                If ts.Floors.Contains(reOutdoorUnit.FloorKey) Then
                                    reFloor = ts.Floors.Item(reOutdoorUnit.FloorKey)
                                End If
                                ' Extra elevation 0, as for the large PAC units.
                                reInstallationHeightFromLowestFloor = InstallationHeightFromLowestFloor(ts, reFloor, 0)
                                ' Z is the floor height plus half the block height.
                                reTextPosition = SdoPointToPoint3d(CType(reOutdoorUnit.Shape, SdoShape).Pin, reInstallationHeightFromLowestFloor + reOutdoorUnitBlkHeight / 2)

                                ' Construct, append, then point at the unit definition.
                                Using blkOutdoorUnitRef As BlockReference = New BlockReference(reTextPosition, modelBtr.Id)
                                    blkOutdoorUnitRef.SetDatabaseDefaults(pBlocks.Database)
                                    modelBtr.AppendEntity(blkOutdoorUnitRef)
                                    blkOutdoorUnitRef.BlockTableRecord = blkOutdoorUnitId

                                    ' Set Shape data
                                    If CType(reOutdoorUnit.Shape, SdoShape).Angle <> 0 Then
                                        ' Degrees are converted to radians; angle 0 is left unset.
                                        blkOutdoorUnitRef.Rotation = SdoMath.Radians(CType(reOutdoorUnit.Shape, SdoShape).Angle)
                                    End If
                                    blkOutdoorUnitRef.SetLayerId(_ouLayerId, True)

                                    ' Set Comment
                                    If commentsDic.ContainsKey(reOutdoorUnit) Then
                                        ' The "OU" prefix plus key is shared by the text and the
                                        ' attribute.
                                        Dim tagName As String = "OU" & reOutdoorUnit.Key.ToString

                                        ' _isOutput chooses between the entity path and the image
                                        ' path.
                                        If _isOutput Then
                                            Call AddTextEntity(modelBtr.Id, reTextPosition, reInstallationHeightFromLowestFloor, ActiveItem.TextLocationHeight, commentsDic(reOutdoorUnit), tagName, reOutdoorUnit)
                                        Else
                                            Call AddTextEntityImage(modelBtr.Id, reTextPosition, reInstallationHeightFromLowestFloor, ActiveItem.TextLocationHeight, commentsDic(reOutdoorUnit), tagName, _ouIuModelTextLayerId)
                                        End If

                                        ' Add Unit CodeNo
                                        Using blkAttributeRef As AttributeReference = New AttributeReference
                                            ' Tag only; no attribute value is set.
                                            blkAttributeRef.Tag = tagName
                                            blkOutdoorUnitRef.AttributeCollection.AppendAttribute(blkAttributeRef)
                                        End Using

                                    End If

                                End Using

                            End If
                        End Using
                    End If

                    '-----Draw Leak detector for OU-----
                    If reOutdoorUnit.HasLeakDetector AndAlso pBlocks.Has(blkName) Then

                        ' Lowered by the full block height below the unit's insertion point.
                        Dim reLeakDetectorPos As Point3d = New Point3d(reTextPosition.X, reTextPosition.Y, reTextPosition.Z - CDbl(reOutdoorUnitBlkHeight))

                        '----add block reference and mark----
                        Dim blkLeakDetectorId As ObjectId = Nothing

                        ' The detector definition is fetched directly by name.
                        blkLeakDetectorId = pBlocks.Item(_btrNameLeakDetectorForOu)

                        Using blkLeakDetectorRef = New BlockReference(reLeakDetectorPos, modelBtr.Id)
                            blkLeakDetectorRef.SetDatabaseDefaults(pBlocks.Database)
                            modelBtr.AppendEntity(blkLeakDetectorRef)
                            blkLeakDetectorRef.BlockTableRecord = blkLeakDetectorId
                            ' Same layer as the outdoor unit.
                            blkLeakDetectorRef.SetLayerId(_ouLayerId, True)  '---set same LayerId as outdoor
                            Dim reMarkLeakTxt As String
                            reMarkLeakTxt = _btrTextNameLeakDetectorOu & reOutdoorUnit.Key.ToString

                            Dim txtHeight As Double
                            ' Half of the placed detector's Z extent.
                            txtHeight = (blkLeakDetectorRef.Bounds.Value.MaxPoint.Z - blkLeakDetectorRef.Bounds.Value.MinPoint.Z) / 2.0#
                            ' Placed above the detector by half its height plus about 3.33.
                            Dim reMarkLeakTxtLocation As Point3d = New Point3d(reLeakDetectorPos.X, reLeakDetectorPos.Y, reLeakDetectorPos.Z + txtHeight + TextHeight / 3)
                            ' Writes the detector mark text into model space.
                            AddMarkLeakDetector(modelBtr.Id, reMarkLeakTxtLocation, reMarkLeakTxt)

                        End Using

                        '----draw line----
                        AddLine(modelBtr.Id, reTextPosition, reLeakDetectorPos, _ouLayerId, _pipeLineColor)

                    End If

                End If
            End If
        End If

        '---Indoor unit
        For Each reIndoorUnit In ts.IndoorUnits
            ' Set inside the Using block and read after the label to offset the leak detector from
            ' the unit's width and height.
            Dim blkExt As Extents3d

            ' Shapeless units and units off the active floor are skipped before any block lookup.
            If reIndoorUnit.Shape Is Nothing OrElse (reActiveFloorKey >= 0 AndAlso Not reIndoorUnit.FloorKey.Equals(reActiveFloorKey)) Then
                Continue For
            End If

            ' The name is the indoor prefix plus the key of Master(False).
            Dim blkName As String = _btrNameIuPrefix & reIndoorUnit.Master(False).Key
            If Not pBlocks.Has(blkName) Then
                ' The label lies past the Using block; a missing definition skips the unit and,
                ' at the label, its leak detector too.
                GoTo Draw_IndoorUnit_End
            End If

            ' Reached only when the definition exists.
            Dim blkId As ObjectId = pBlocks.Item(blkName)

            ' A failed cast jumps past the whole Using block, so the unit is not drawn.
            Using blkBtr As BlockTableRecord = TryCast(blkId.GetObject(OpenMode.ForRead), BlockTableRecord)
                If blkBtr Is Nothing Then
                    ' GoTo leaves the Using block, and the block table record is still disposed on
                    ' the way out.
                    GoTo Draw_IndoorUnit_End
                End If

                blkExt = blkBtr.Bounds.Value
                ' The Z extent of the definition is used for centring and for the detector drop.
                Dim blkHeight As Double = blkExt.MaxPoint.Z - blkExt.MinPoint.Z


                ' Reset so that an unknown FloorKey yields Nothing rather than the last object's
                ' floor.
                reFloor = Nothing
                If ts.Floors.Contains(reIndoorUnit.FloorKey) Then
                    reFloor = ts.Floors.Item(reIndoorUnit.FloorKey)
                End If
                ' Unlike every other object here, indoor units pass their own Elevation, so the
                ' floor height includes the mounting elevation.
                reInstallationHeightFromLowestFloor = InstallationHeightFromLowestFloor(ts, reFloor, reIndoorUnit.Elevation)
                ' The unit is centred vertically at that height plus half the block height.
                reTextPosition = SdoPointToPoint3d(CType(reIndoorUnit.Shape, SdoShape).Pin, reInstallationHeightFromLowestFloor + blkHeight / 2.0)

                ' Block Reference
                Using blkRef As BlockReference = New BlockReference(reTextPosition, modelBtr.Id)
                    blkRef.SetDatabaseDefaults(pBlocks.Database)
                    modelBtr.AppendEntity(blkRef)
                    blkRef.BlockTableRecord = blkId

                    ' Set Shape data
                    If CType(reIndoorUnit.Shape, SdoShape).Angle <> 0 Then
                        ' Degrees are converted to radians; a zero angle keeps the default
                        ' rotation.
                        blkRef.Rotation = SdoMath.Radians(CType(reIndoorUnit.Shape, SdoShape).Angle)
                    End If
                    ' Indoor units go on their own layer, separate from outdoor units.
                    blkRef.SetLayerId(_iuLayerId, True)

                    'Comment
                    If commentsDic.ContainsKey(reIndoorUnit) Then
                        ' The "IU" prefix plus key ties the label text to this block's attribute.
                        Dim tagName As String = "IU" & reIndoorUnit.Key.ToString
                        ' _isOutput selects AddTextEntity with the unit, or AddTextEntityImage
                        ' with the model text layer.
                        If _isOutput Then
                            Call AddTextEntity(modelBtr.Id, reTextPosition, reInstallationHeightFromLowestFloor, ActiveItem.TextLocationHeight, commentsDic(reIndoorUnit), tagName, reIndoorUnit)
                        Else
                            Call AddTextEntityImage(modelBtr.Id, reTextPosition, reInstallationHeightFromLowestFloor, ActiveItem.TextLocationHeight, commentsDic(reIndoorUnit), tagName, _ouIuModelTextLayerId)
                        End If

                        '---Add IU Code No. ( attribute reference )
                        Using blkAttributeRef As AttributeReference = New AttributeReference
                            ' Only the tag is set, matching the tagName given to the text call.
                            blkAttributeRef.Tag = tagName
                            blkRef.AttributeCollection.AppendAttribute(blkAttributeRef)
                        End Using
                    End If
                End Using

                '---Add Installation Height Line
                If (reFloor IsNot Nothing AndAlso reFloor.Elevation <> reIndoorUnit.Elevation) OrElse reIndoorUnit.Elevation <> 0 Then
                    ' A line is drawn when the unit's elevation is non-zero or differs from its
                    ' floor's elevation. The target point uses elevation 0, so the line runs from
                    ' the unit's centre to the plain floor height at the same pin.
                    Dim reTargetInstallationHeight As Decimal = InstallationHeightFromLowestFloor(ts, reFloor, 0)
                    ' Same pin X and Y as the unit, with Z at floor level.
                    Dim reTargetTextPosition As Point3d = SdoPointToPoint3d(CType(reIndoorUnit.Shape, SdoShape).Pin, reTargetInstallationHeight)
                    ' The height line is drawn on the pipe layer in the pipe colour.
                    AddLine(modelBtr.Id, reTextPosition, reTargetTextPosition, _pipeLayerId, _pipeLineColor)
                End If
            End Using

' Reached both after a drawn unit and by GoTo when the definition is missing or fails to cast; the
' Has check below stops detectors for missing definitions.
Draw_IndoorUnit_End:
            '---Draw Leak detector for IU-----
            If reIndoorUnit.HasLeakDetector AndAlso pBlocks.Has(blkName) Then
                ' 10 is added to X to clear the unit sideways, and 20 is subtracted from Z below
                ' the unit's height.
                Dim reMinHeight As Decimal = 10
                Dim reMinDistanceXFromTextToLeaker As Decimal = 20
                ' The detector is shifted right by the block width plus 10 and lowered by the
                ' block height plus 20. Example: a unit at (100, 50, 340) that is 60 wide and 80
                ' high puts the detector at (170, 50, 240).
                Dim reLeakDetectorPos As Point3d = New Point3d(reTextPosition.X + (blkExt.MaxPoint.X - blkExt.MinPoint.X) + reMinHeight, reTextPosition.Y, reTextPosition.Z - (blkExt.MaxPoint.Z - blkExt.MinPoint.Z) - reMinDistanceXFromTextToLeaker)
                ' The corner takes the detector's X and the unit's Y and Z, so the two lines form
                ' a right angle. In the example above they run (100,50,340) to (170,50,340), then
                ' down to (170,50,240).
                Dim reLeakDetectorRightAngleCornerPos As Point3d = New Point3d(reLeakDetectorPos.X, reTextPosition.Y, reTextPosition.Z)

                '----add block reference and mark----
                Dim blkLeakDetectorId As ObjectId = pBlocks.Item(_btrNameLeakDetectorForIu)
                ' The detector reference is created at the offset position and then assigned the
                ' indoor detector definition.
                Using blkLeakDetectorRef = New BlockReference(reLeakDetectorPos, modelBtr.Id)
                    blkLeakDetectorRef.SetDatabaseDefaults(pBlocks.Database)
                    modelBtr.AppendEntity(blkLeakDetectorRef)
                    blkLeakDetectorRef.BlockTableRecord = blkLeakDetectorId
                    ' Same layer as the indoor unit.
                    blkLeakDetectorRef.SetLayerId(_iuLayerId, True) '---set same LayerId as indoor
                    Dim reMarkLeakTxt As String
                    ' The mark text is the indoor detector prefix plus the unit key.
                    reMarkLeakTxt = _btrTextNameLeakDetectorIu & reIndoorUnit.Key.ToString

                    Dim txtHeight As Double
                    ' Half of the placed detector's Z extent, read after the definition is
                    ' assigned.
                    txtHeight = (blkLeakDetectorRef.Bounds.Value.MaxPoint.Z - blkLeakDetectorRef.Bounds.Value.MinPoint.Z) / 2.0#
                    ' The mark goes above the detector by half its height plus about 3.33.
                    Dim reMarkLeakTxtLocation As Point3d = New Point3d(reLeakDetectorPos.X, reLeakDetectorPos.Y, reLeakDetectorPos.Z + txtHeight + TextHeight / 3)

                    ' Writes the detector mark into model space.
                    AddMarkLeakDetector(modelBtr.Id, reMarkLeakTxtLocation, reMarkLeakTxt)
                End Using

                '----draw line----
                AddLine(modelBtr.Id, reTextPosition, reLeakDetectorRightAngleCornerPos, _iuLayerId, _pipeLineColor)
                ' The second segment drops vertically from the corner to the detector.
                AddLine(modelBtr.Id, reLeakDetectorRightAngleCornerPos, reLeakDetectorPos, _iuLayerId, _pipeLineColor)
            End If
        Next

        ' Emptied before the tube loop, so positions gathered in an earlier call do not carry into
        ' this one.
        _pipeTextCheckPosList.Clear()
        '---pipe line
        For Each reTube In ts.Tubes
            ' Tubes without a shape have no geometry and are skipped.
            If reTube.Shape Is Nothing Then
                Continue For
            End If
            ' A negative key draws every tube; otherwise only tubes on the active floor are drawn.
            If reActiveFloorKey < 0 OrElse reTube.FloorKey.Equals(reActiveFloorKey) Then
                ' Reset so that a FloorKey not found in ts.Floors passes Nothing to AddPipe.
                reFloor = Nothing
                If ts.Floors.Contains(reTube.FloorKey) Then
                    reFloor = ts.Floors.Item(reTube.FloorKey)
                End If

                ' AddPipe receives the system, the floor (which may be Nothing) and the tube, and
                ' draws into model space.
                AddPipe(modelBtr.Id, ts, reFloor, reTube)
            End If

        Next

        For Each branch In ts.Branches
            If branch.Shape Is Nothing Then
                Continue For
            End If

            If reActiveFloorKey < 0 OrElse branch.FloorKey.Equals(reActiveFloorKey) Then

                ' Tee branches and ordinary branches use different definitions.
                Dim blkName As String = ""
                If Not branch.IsTees Then
                    blkName = _btrNameBranch
                Else
                    blkName = _btrNameTeesBranch
                End If
                ' A missing definition skips the branch entirely, including its legend mark.
                If Not pBlocks.Has(blkName) Then
                    Continue For
                End If
                Dim blkId As ObjectId = pBlocks.Item(blkName)

                reFloor = Nothing
                If ts.Floors.Contains(branch.FloorKey) Then
                    reFloor = ts.Floors.Item(branch.FloorKey)
                End If
                ' Branches use extra elevation 0.
                reInstallationHeightFromLowestFloor = InstallationHeightFromLowestFloor(ts, reFloor, 0)
                ' Branches sit at floor height with no half-height offset, unlike units.
                reTextPosition = SdoPointToPoint3d(CType(branch.Shape, SdoShape).Pin, reInstallationHeightFromLowestFloor)

                Using blkRef As BlockReference = New BlockReference(reTextPosition, modelBtr.Id)
                    blkRef.SetDatabaseDefaults(pBlocks.Database)
                    modelBtr.AppendEntity(blkRef)
                    blkRef.BlockTableRecord = blkId

                    If Not branch.IsTees Then
                        ' Right keeps the default rotation of 0; Left is 180, Up is 90 and Down is
                        ' -90. Any other direction is left unrotated.
                        Select Case branch.AutomaticDirection
                            Case AutomaticBranchDirectionKeys.Right
                            Case AutomaticBranchDirectionKeys.Left
                                blkRef.Rotation = SdoMath.Radians(180)
                            Case AutomaticBranchDirectionKeys.Up
                                blkRef.Rotation = SdoMath.Radians(90)
                            Case AutomaticBranchDirectionKeys.Down
                                blkRef.Rotation = SdoMath.Radians(-90)
                        End Select
                    Else
                        ' For tees, Tees_Bottom is 180, Tees_Left is 90 and Tees_Right is -90;
                        ' other directions keep rotation 0.
                        Select Case branch.Direction
                            Case ManualBranchDirectionKeys.Tees_Bottom
                                blkRef.Rotation = SdoMath.Radians(180)
                            Case ManualBranchDirectionKeys.Tees_Left
                                blkRef.Rotation = SdoMath.Radians(90)
                            Case ManualBranchDirectionKeys.Tees_Right
                                blkRef.Rotation = SdoMath.Radians(-90)
                        End Select
                    End If
                    blkRef.SetLayerId(_branchLayerId, True)

                    Dim txtHeight As Double
                    ' Half of the placed reference's Z extent, measured after rotation and
                    ' definition are set.
                    txtHeight = (blkRef.Bounds.Value.MaxPoint.Z - blkRef.Bounds.Value.MinPoint.Z) / 2.0#

                    ' The legend sits above the branch by half its height plus about 3.33, then is
                    ' shifted by _legendVector. It is drawn only when a master exists.
                    If branch.Master IsNot Nothing Then AddLegendMark(modelBtr.Id, New Point3d(reTextPosition.X, reTextPosition.Y, reTextPosition.Z + txtHeight + TextHeight / 3) + _legendVector, branch.Master.ModelName, branch.ObjectType, _legendMarkComponentModelLayerId)
                End Using
            End If

        Next

        '---Main joint
        For Each headerJoint In ts.HeaderJoints
            If headerJoint.Shape Is Nothing Then
                Continue For
            End If

            If reActiveFloorKey < 0 OrElse headerJoint.FloorKey.Equals(reActiveFloorKey) Then
                ' The block choice needs Master.BranchCount, so a header without a master is
                ' skipped.
                If headerJoint.Master Is Nothing Then
                    Continue For
                End If

                ' Four-way is the default; a branch count of 8 selects the eight-way block and 3
                ' selects the triple block. Any other count stays four-way.
                Dim blkName As String = _btrNameHeader4
                If headerJoint.Master.BranchCount = 8 Then
                    blkName = _btrNameHeader8
                ElseIf headerJoint.Master.BranchCount = 3 Then
                    blkName = _btrNameTriple
                End If
                If Not pBlocks.Has(blkName) Then
                    Continue For
                End If
                Dim blkId As ObjectId = pBlocks.Item(blkName)

                reFloor = Nothing
                If ts.Floors.Contains(headerJoint.FloorKey) Then
                    reFloor = ts.Floors.Item(headerJoint.FloorKey)
                End If
                ' Headers use extra elevation 0 and sit at floor height.
                reInstallationHeightFromLowestFloor = InstallationHeightFromLowestFloor(ts, reFloor, 0)
                reTextPosition = SdoPointToPoint3d(CType(headerJoint.Shape, SdoShape).Pin, reInstallationHeightFromLowestFloor)

                Using blkRef As BlockReference = New BlockReference(reTextPosition, modelBtr.Id)
                    blkRef.SetDatabaseDefaults(pBlocks.Database)
                    modelBtr.AppendEntity(blkRef)
                    blkRef.BlockTableRecord = blkId

                    ' Set Shape data
                    If CType(headerJoint.Shape, SdoShape).Angle <> 0 Then
                        ' The shape angle in degrees is converted to radians; 0 keeps the default.
                        blkRef.Rotation = SdoMath.Radians(CType(headerJoint.Shape, SdoShape).Angle)
                    End If
                    blkRef.SetLayerId(_headerLayerId, True)

                    Dim txtHeight As Double
                    ' Half of the placed header's Z extent.
                    txtHeight = (blkRef.Bounds.Value.MaxPoint.Z - blkRef.Bounds.Value.MinPoint.Z) / 2.0#

                    If headerJoint.Master IsNot Nothing Then
                        ' Headers add the full TextHeight of 10 above half their height, rather
                        ' than a third, before _legendVector.
                        AddLegendMark(modelBtr.Id, New Point3d(reTextPosition.X, reTextPosition.Y, reTextPosition.Z + txtHeight + TextHeight) + _legendVector, headerJoint.Master.ModelName, headerJoint.ObjectType, _legendMarkComponentModelLayerId)
                    End If
                End Using
            End If
        Next

        '---Flow selector
        For Each flowselector In ts.FlowSelectors
            If flowselector.Shape Is Nothing Then
                Continue For
            End If
            If reActiveFloorKey < 0 OrElse flowselector.FloorKey.Equals(reActiveFloorKey) Then

                ' The defaults are the four-branch multi block and the multi layer. The
                ' single-selector branch below overrides both.
                Dim blkName As String = _btrNameFlowSelectorMulti4
                Dim layerId As ObjectId = _mfsLayerId
                Dim reLegendVectorMin As Double = 0.0#
                ' Multi selectors choose by branch count 6, 8 or 12; any other count keeps the
                ' four-branch block.
                If flowselector.Master.IsMulti Then
                    If flowselector.Master.BranchCount = 6 Then
                        blkName = _btrNameFlowSelectorMulti6
                    ElseIf flowselector.Master.BranchCount = 8 Then
                        blkName = _btrNameFlowSelectorMulti8
                    ElseIf flowselector.Master.BranchCount = 12 Then
                        blkName = _btrNameFlowSelectorMulti12
                    End If
                    ' Multi selectors lift their legend by the full 10.
                    reLegendVectorMin = TextHeight
                Else
                    ' Single selectors switch to the single layer.
                    layerId = _sfsLayerId
                    ' Series keys 3 and 5 share one block, 4 and 1 have their own, and any other
                    ' series keeps the multi-4 name set above.
                    If flowselector.Master.SeriesKey = 3 Then
                        blkName = _btrNameFlowSelector3
                    ElseIf flowselector.Master.SeriesKey = 4 Then
                        blkName = _btrNameFlowSelector4
                    ElseIf flowselector.Master.SeriesKey = 1 Then
                        blkName = _btrNameFlowSelectorU
                    ElseIf flowselector.Master.SeriesKey = 5 Then
                        blkName = _btrNameFlowSelector3
                    End If
                    ' Single selectors lift their legend by about 3.33.
                    reLegendVectorMin = TextHeight / 3
                End If

                ' If the chosen name has no definition, the selector is skipped.
                If Not pBlocks.Has(blkName) Then
                    Continue For
                End If
                Dim blkId As ObjectId = pBlocks.Item(blkName)

                reFloor = Nothing
                If ts.Floors.Contains(flowselector.FloorKey) Then
                    reFloor = ts.Floors.Item(flowselector.FloorKey)
                End If
                ' Extra elevation 0, at floor height.
                reInstallationHeightFromLowestFloor = InstallationHeightFromLowestFloor(ts, reFloor, 0)
                reTextPosition = SdoPointToPoint3d(CType(flowselector.Shape, SdoShape).Pin, reInstallationHeightFromLowestFloor)
                Using blkRef As BlockReference = New BlockReference(reTextPosition, modelBtr.Id)
                    blkRef.SetDatabaseDefaults(pBlocks.Database)
                    modelBtr.AppendEntity(blkRef)
                    blkRef.BlockTableRecord = blkId

                    ' Set Shape data
                    If CType(flowselector.Shape, SdoShape).Angle <> 0 Then
                        blkRef.Rotation = SdoMath.Radians(CType(flowselector.Shape, SdoShape).Angle)
                    End If
                    ' The layer chosen above (multi or single) is applied here.
                    blkRef.SetLayerId(layerId, True)

                    Dim txtHeight As Double
                    ' Half of the placed selector's Z extent.
                    txtHeight = (blkRef.Bounds.Value.MaxPoint.Z - blkRef.Bounds.Value.MinPoint.Z) / 2.0#

                    If flowselector.Master IsNot Nothing Then
                        ' The legend sits at half height plus the offset chosen for multi or
                        ' single, then is shifted by _legendVector.
                        AddLegendMark(modelBtr.Id, New Point3d(reTextPosition.X, reTextPosition.Y, reTextPosition.Z + txtHeight + reLegendVectorMin) + _legendVector, flowselector.Master.ModelName, flowselector.ObjectType, _legendMarkComponentModelLayerId)
                    End If
                End Using
            End If
        Next

        '--Shutoff valve
        For Each shutoffvalve In ts.ShutoffValves
            If shutoffvalve.Shape Is Nothing Then
                Continue For
            End If
            If reActiveFloorKey < 0 OrElse shutoffvalve.FloorKey.Equals(reActiveFloorKey) Then

                ' A single fixed definition is used, on the single flow selector layer, with a
                ' legend offset of about 3.33.
                Dim blkName As String = _btrNameShutoffValve
                Dim layerId As ObjectId = _sfsLayerId
                Dim reLegendVectorMin As Double = TextHeight / 3
                ' Without the definition, every shutoff valve is skipped.
                If Not pBlocks.Has(blkName) Then
                    Continue For
                End If
                Dim blkId As ObjectId = pBlocks.Item(blkName)

                reFloor = Nothing
                If ts.Floors.Contains(shutoffvalve.FloorKey) Then
                    reFloor = ts.Floors.Item(shutoffvalve.FloorKey)
                End If
                ' Extra elevation 0.
                reInstallationHeightFromLowestFloor = InstallationHeightFromLowestFloor(ts, reFloor, 0)
                reTextPosition = SdoPointToPoint3d(CType(shutoffvalve.Shape, SdoShape).Pin, reInstallationHeightFromLowestFloor)
                Using blkRef As BlockReference = New BlockReference(reTextPosition, modelBtr.Id)
                    blkRef.SetDatabaseDefaults(pBlocks.Database)
                    modelBtr.AppendEntity(blkRef)
                    blkRef.BlockTableRecord = blkId

                    ' No rotation is applied to shutoff valves.
                    blkRef.SetLayerId(layerId, True)

                    Dim txtHeight As Double
                    txtHeight = (blkRef.Bounds.Value.MaxPoint.Z - blkRef.Bounds.Value.MinPoint.Z) / 2.0#

                    If shutoffvalve.Master IsNot Nothing Then
                        ' The legend text comes from Master.Model here, while the other legends
                        ' use ModelName.
                        AddLegendMark(modelBtr.Id, New Point3d(reTextPosition.X, reTextPosition.Y, reTextPosition.Z + txtHeight + reLegendVectorMin) + _legendVector, shutoffvalve.Master.Model, shutoffvalve.ObjectType, _legendMarkComponentModelLayerId)
                    End If
                End Using
            End If
        Next

        '---Pmv kit
        For Each pmvkit In ts.PMVKits
            If pmvkit.Shape Is Nothing Then
                Continue For
            End If
            If reActiveFloorKey < 0 OrElse pmvkit.FloorKey.Equals(reActiveFloorKey) Then

                ' A single fixed definition for every PMV kit.
                Dim blkName As String = _btrNamePmvKit

                If Not pBlocks.Has(blkName) Then
                    Continue For
                End If
                Dim blkId As ObjectId = pBlocks.Item(blkName)

                reFloor = Nothing
                If ts.Floors.Contains(pmvkit.FloorKey) Then
                    reFloor = ts.Floors.Item(pmvkit.FloorKey)
                End If
                ' Extra elevation 0, at floor height.
                reInstallationHeightFromLowestFloor = InstallationHeightFromLowestFloor(ts, reFloor, 0)
                reTextPosition = SdoPointToPoint3d(CType(pmvkit.Shape, SdoShape).Pin, reInstallationHeightFromLowestFloor)
                Using blkRef As BlockReference = New BlockReference(reTextPosition, modelBtr.Id)
                    blkRef.SetDatabaseDefaults(pBlocks.Database)
                    modelBtr.AppendEntity(blkRef)
                    blkRef.BlockTableRecord = blkId
                    ' No rotation is applied; the kit goes on its own layer.
                    blkRef.SetLayerId(_pmvkitLayerId, True)

                    Dim txtHeight As Double
                    ' Half of the placed kit's Z extent.
                    txtHeight = (blkRef.Bounds.Value.MaxPoint.Z - blkRef.Bounds.Value.MinPoint.Z) / 2.0#

                    If pmvkit.Master IsNot Nothing Then
                        ' The legend is lifted by half the height plus about 3.33, then shifted by
                        ' _legendVector.
                        AddLegendMark(modelBtr.Id, New Point3d(reTextPosition.X, reTextPosition.Y, reTextPosition.Z + txtHeight + TextHeight / 3) + _legendVector, pmvkit.Master.ModelName, pmvkit.ObjectType, _legendMarkComponentModelLayerId)
                    End If
                End Using
            End If
        Next

        '---BallValve
        For Each balve In ts.BallValves
            If balve.Shape Is Nothing Then
                Continue For
            End If
            If reActiveFloorKey < 0 OrElse balve.FloorKey.Equals(reActiveFloorKey) Then

                ' A single fixed definition for every ball valve.
                Dim blkName As String = _btrNameBallBalve

                If Not pBlocks.Has(blkName) Then
                    Continue For
                End If
                Dim blkId As ObjectId = pBlocks.Item(blkName)

                reFloor = Nothing
                If ts.Floors.Contains(balve.FloorKey) Then
                    reFloor = ts.Floors.Item(balve.FloorKey)
                End If
                ' Extra elevation 0.
                reInstallationHeightFromLowestFloor = InstallationHeightFromLowestFloor(ts, reFloor, 0)
                reTextPosition = SdoPointToPoint3d(CType(balve.Shape, SdoShape).Pin, reInstallationHeightFromLowestFloor)
                Using blkRef As BlockReference = New BlockReference(reTextPosition, modelBtr.Id)
                    blkRef.SetDatabaseDefaults(pBlocks.Database)
                    modelBtr.AppendEntity(blkRef)
                    blkRef.BlockTableRecord = blkId
                    Dim angle As Double = CType(balve.Shape, SdoShape).Angle
                    ' Rotation is always assigned from the shape angle, including 0.
                    blkRef.Rotation = SdoMath.Radians(angle)
                    ' Ball valves go on their own layer.
                    blkRef.SetLayerId(_ballValveLayerId, True)
                End Using
            End If
        Next

        '---riser
        For Each riser In ts.Risers
            ' Risers without a shape are skipped and are not recorded in _riserKeyDic.
            If riser.Shape Is Nothing Then
                Continue For
            End If
            If reActiveFloorKey < 0 OrElse riser.FloorKey.Equals(reActiveFloorKey) Then
                reFloor = Nothing
                If ts.Floors.Contains(riser.FloorKey) Then
                    reFloor = ts.Floors.Item(riser.FloorKey)
                End If
                ' Extra elevation 0, at floor height.
                reInstallationHeightFromLowestFloor = InstallationHeightFromLowestFloor(ts, reFloor, 0)
                reTextPosition = SdoPointToPoint3d(CType(riser.Shape, SdoShape).Pin, reInstallationHeightFromLowestFloor)
                ' The dictionary is created on first use and kept on the instance across calls.
                If _riserKeyDic Is Nothing Then
                    _riserKeyDic = New Dictionary(Of Integer, Point3d)
                End If
                ' Recorded before the branch checks, so every riser drawn on this floor has a
                ' position even without a branch block. Dictionary.Add throws ArgumentException if
                ' the key is already present.
                _riserKeyDic.Add(riser.Key, reTextPosition)

                '-draw riser line
                If riser.Branch Is Nothing Then
                    ' Jumping to the label at the end of the loop body acts as Continue For.
                    GoTo draw_riser_end
                End If

                Dim blkName As String = _btrNameBranch
                ' Risers reuse the ordinary branch definition.
                If Not pBlocks.Has(blkName) Then
                    GoTo draw_riser_end
                End If
                Dim blkId As ObjectId = pBlocks.Item(blkName)
                Using blkRef As BlockReference = New BlockReference(reTextPosition, modelBtr.Id)
                    blkRef.SetDatabaseDefaults(pBlocks.Database)
                    modelBtr.AppendEntity(blkRef)
                    blkRef.BlockTableRecord = blkId
                    ' Setting the normal to -Y places the block in the vertical XZ plane, so the
                    ' branch symbol stands upright; Rotation then turns it within that plane.
                    blkRef.Normal = -1.0 * Vector3d.YAxis
                    ' Rise turns by 90 and Descent by -90; other directions keep rotation 0.
                    If riser.Branch.AutomaticDirection = AutomaticBranchDirectionKeys.Rise Then
                        blkRef.Rotation = SdoMath.Radians(90)
                    ElseIf riser.Branch.AutomaticDirection = AutomaticBranchDirectionKeys.Descent Then
                        blkRef.Rotation = SdoMath.Radians(-90)
                    End If
                    ' The insertion point is set again after the normal and rotation change, so
                    ' the block stays anchored at the riser point.
                    blkRef.Position = reTextPosition

                    ' Riser branch blocks go on the riser layer.
                    blkRef.SetLayerId(_riserLayerId, True)

                    Dim txtHeight As Double
                    ' Half of the placed riser block's Z extent, measured after the normal and
                    ' rotation are applied.
                    txtHeight = (blkRef.Bounds.Value.MaxPoint.Z - blkRef.Bounds.Value.MinPoint.Z) / 2.0#

                    If riser.Branch.Master IsNot Nothing Then
                        ' The legend uses the riser branch's master and is lifted by half height
                        ' plus about 3.33, then shifted by _legendVector.
                        AddLegendMark(modelBtr.Id, New Point3d(reTextPosition.X, reTextPosition.Y, reTextPosition.Z + txtHeight + TextHeight / 3) + _legendVector, riser.Branch.Master.ModelName, riser.Branch.ObjectType, _legendMarkComponentModelLayerId)
                    End If
                End Using
            End If
' Every riser reaches this label, whether drawn or skipped.
draw_riser_end:
        Next

        ' End Cap
        For Each balve In ts.EndCaps
            ' End caps without a shape are skipped.
            If balve.Shape Is Nothing Then
                Continue For
            End If
            If reActiveFloorKey < 0 OrElse balve.FloorKey.Equals(reActiveFloorKey) Then

                ' A single fixed definition for every end cap.
                Dim blkName As String = _btrNameEndCap

                If Not pBlocks.Has(blkName) Then
                    Continue For
                End If
                Dim blkId As ObjectId = pBlocks.Item(blkName)

                reFloor = Nothing
                If ts.Floors.Contains(balve.FloorKey) Then
                    reFloor = ts.Floors.Item(balve.FloorKey)
                End If
                ' Extra elevation 0.
                reInstallationHeightFromLowestFloor = InstallationHeightFromLowestFloor(ts, reFloor, 0)
                reTextPosition = SdoPointToPoint3d(CType(balve.Shape, SdoShape).Pin, reInstallationHeightFromLowestFloor)
                Using blkRef As BlockReference = New BlockReference(reTextPosition, modelBtr.Id)
                    blkRef.SetDatabaseDefaults(pBlocks.Database)
                    modelBtr.AppendEntity(blkRef)
                    blkRef.BlockTableRecord = blkId

                    ' Up and down caps are turned by 90; other directions keep rotation 0.
                    If balve.Direction = EndCapDirectionKeys.up OrElse balve.Direction = EndCapDirectionKeys.down Then
                        blkRef.Rotation = SdoMath.Radians(90)
                    End If
                    ' End caps go on their own layer.
                    blkRef.SetLayerId(_endCapLayerId, True)
                End Using
            End If
        Next

    End Sub

#End Region

End Class
