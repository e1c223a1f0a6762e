' Keeps the isometric drawing's labels readable as the user orbits, zooms and dollies the view.
' The mouse handlers call ZoomChanged first, which scales pipe-length text and label blocks from
' the current view field size. ShapeOrbiting then turns those labels to face the camera and places
' OU/IU text blocks above their matching unit blocks, and Dolling re-anchors the legend and
' system-detail blocks. SetTextSize sets the field-width divisors that drive the scaling and
' reapplies both passes. TextLocationChange redraws the leader lines from each unit to its raised
' label.
Imports System.ComponentModel
Imports Belnedex.CadDrawing.Group
Imports Belnedex.CadDrawing.Items
Imports Belnedex.Win.Drawing
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports VALVIRIO.ExcelBook.Model
Imports ST.SystemDrawing.Model

Partial Public Class IsometricDrawingPage
    Implements IDisposable

    ''' <summary>
    ''' Fallback field-width divisor used by SetTextSize for the VerySmall setting and for the fixed
    ''' (legend/detail) divisor outside output preview; a larger divisor gives smaller text for the
    ''' same field size.
    ''' </summary>
    Private Const DedaultTextHeightFieldWidth As Double = 1000


    ''' <summary>
    ''' 文字位置調整
    ''' </summary>
    ''' <param name="page"></param>
    Public Sub ShapeOrbiting(page As DrawingPage)
        ' Needs a database and an active view, because the label orientation comes from the view's
        ' position, target and eye-to-world transform; otherwise nothing is changed.
        If IsNothing(page) OrElse
            IsNothing(page.Database) OrElse
            IsNothing(page.HelperDevice) OrElse
            IsNothing(page.HelperDevice.ActiveView) Then
            Return
        End If
        ' All edits are made in one transaction and become visible only through the Commit at the
        ' end of the method.
        Using tr As Transaction = page.Database.TransactionManager.StartTransaction
            Using av As Teigha.GraphicsSystem.View = page.HelperDevice.ActiveView
                Using pe As New AbstractViewPE(av)
                    Using bt As BlockTable = tr.GetObject(page.Database.BlockTableId, OpenMode.ForRead)
                        Dim btrModel As ObjectId = bt(BlockTableRecord.ModelSpace)
                        Using btr As BlockTableRecord = tr.GetObject(btrModel, OpenMode.ForWrite)
                            For Each objectId As ObjectId In btr
                                ' Pipe-length MText is turned to face the camera while editing,
                                ' and in output only when the labels-face-camera option is set;
                                ' otherwise it keeps its stored orientation.
                                If Not _isOutput OrElse ActiveItem.TextOrientationOptions = IsometricDrawingPage.TextOrientationOptionKeys.LabelsFaceCamera Then
                                    Using m As MText = TryCast(tr.GetObject(objectId, OpenMode.ForWrite), MText)
                                        If Not IsNothing(m) AndAlso m.LayerId = _pipeLengthTextLayerId Then
                                            Dim p = m.Location
                                            ' The normal points from the view target toward the
                                            ' eye, so the text plane is perpendicular to the line
                                            ' of sight.
                                            m.Normal = av.Position.GetAsVector() - av.Target.GetAsVector()
                                            ' The eye X axis mapped into world coordinates is the
                                            ' screen's horizontal, so the text baseline runs left
                                            ' to right on screen.
                                            m.Direction = Vector3d.XAxis.TransformBy(pe.EyeToWorld)
                                            ' Setting the normal and direction can move the text,
                                            ' so the location captured beforehand is written back
                                            ' to keep the anchor fixed.
                                            m.Location = p
                                        End If
                                    End Using
                                End If

                                Using br As BlockReference = TryCast(tr.GetObject(objectId, OpenMode.ForWrite), BlockReference)
                                    If Not IsNothing(br) Then
                                        ' The OU/IU model text is a block whose Name matches an
                                        ' attribute tag on an OU or IU unit block; it is turned to
                                        ' the camera and then placed above that unit.
                                        If br.LayerId = _ouIuModelTextLayerId Then
                                            If Not _isOutput OrElse ActiveItem.TextOrientationOptions = IsometricDrawingPage.TextOrientationOptionKeys.LabelsFaceCamera Then
                                                br.Normal = av.Position.GetAsVector() - av.Target.GetAsVector()
                                                Dim f = Vector3d.XAxis.TransformBy(pe.EyeToWorld)
                                                Dim plane = CType(br, Teigha.DatabaseServices.Entity).GetPlane()
                                                Dim coordinateSystem3d = CType(plane, Teigha.Geometry.PlanarEntity).GetCoordinateSystem()
                                                Dim coordinateXaxis = coordinateSystem3d.Xaxis
                                                Dim workStandX = coordinateXaxis.TransformBy(pe.WorldToEye)
                                                ' GetAngleTo gives an unsigned angle between the
                                                ' block's own X axis and the screen horizontal. The
                                                ' sign comes from which side of the screen's X axis
                                                ' the block's X axis lies in eye space: when its
                                                ' eye-space Y is zero or above, the rotation is
                                                ' negated.
                                                Dim a = coordinateXaxis.GetAngleTo(f)
                                                If workStandX.Y >= 0 Then
                                                    br.Rotation = -1 * a
                                                Else
                                                    br.Rotation = a
                                                End If
                                                ' A default ObjectId is null, and it stays null
                                                ' until a unit block whose attribute tag equals this
                                                ' block's name is found.
                                                Dim ouId As New ObjectId
                                                Dim id As ObjectId
                                                For Each id In btr
                                                    Using brt As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                                                        If Not IsNothing(brt) Then
                                                            If brt.LayerId = _ouLayerId OrElse brt.LayerId = _iuLayerId Then
                                                                ' Tags are compared with the text block's Name; the
                                                                ' first match ends the attribute loop, and the
                                                                ' non-null check below ends the scan of model space,
                                                                ' so the first matching unit in model-space order
                                                                ' wins.
                                                                For Each k As ObjectId In brt.AttributeCollection
                                                                    Using att As AttributeReference = TryCast(tr.GetObject(k, OpenMode.ForRead), AttributeReference)
                                                                        If att.Tag IsNot Nothing AndAlso att.Tag.ToString() = br.Name Then
                                                                            ouId = brt.Id
                                                                            Exit For
                                                                        End If
                                                                    End Using
                                                                Next
                                                            End If
                                                        End If
                                                        If Not (ouId.IsNull) Then
                                                            Exit For
                                                        End If
                                                    End Using
                                                Next
                                                If Not (ouId.IsNull) Then
                                                    Dim nPClnt As Point3d = New Point3d()
                                                    Dim ouExtents As Extents3d = New Extents3d()
                                                    Using ouBr As BlockReference = ouId.GetObject(OpenMode.ForRead)
                                                        ouExtents = ouBr.Bounds.Value
                                                        ' Centre of the unit's bounding box: the sum of the
                                                        ' max point and the min point vector, halved. For
                                                        ' example, min (0,0,0) and max (100,40,20) give
                                                        ' (50,20,10).
                                                        nPClnt = (ouExtents.MaxPoint + ouExtents.MinPoint.GetAsVector()) / 2
                                                        ouExtents = New Extents3d()
                                                        Dim oId = br.BlockTableRecord
                                                        Using oBtr As BlockTableRecord = oId.GetObject(OpenMode.ForRead)
                                                            ouExtents = oBtr.Bounds.Value
                                                        End Using

                                                        ' Width of the label block definition's extents
                                                        ' times its X scale. This is why ZoomChanged must
                                                        ' run before this method: with a definition 50 wide
                                                        ' and scale 2, the width is 100.
                                                        Dim width = (ouExtents.MaxPoint.X - ouExtents.MinPoint.X) * br.ScaleFactors.X
                                                        ' The label is lifted straight up in world Z by the
                                                        ' item's TextLocationHeight above the unit's centre.
                                                        Dim newPCent As Point3d = New Point3d(nPClnt.X, nPClnt.Y, nPClnt.Z + ActiveItem.TextLocationHeight)
                                                        Dim p As Vector3d = (-1 * Vector3d.XAxis).TransformBy(pe.EyeToWorld)
                                                        ' The lifted point is moved half the label width
                                                        ' along the screen's leftward direction, so the
                                                        ' label is centred horizontally over the unit; in
                                                        ' the width-100 example, it moves 50 units left on
                                                        ' screen.
                                                        br.Position = newPCent + p * (width / 2)
                                                    End Using
                                                End If
                                            End If
                                        ElseIf br.LayerId = _legendLayerId OrElse br.LayerId = _systemDetailLayerId Then
                                            ' Legend and system-detail blocks are always turned to
                                            ' face the camera, with no output check, and are then
                                            ' re-anchored through GetPositionKeyPoint: False for
                                            ' the legend, True for system detail.
                                            br.Normal = av.Position.GetAsVector() - av.Target.GetAsVector()
                                            Dim f = Vector3d.XAxis.TransformBy(pe.EyeToWorld)
                                            Dim plane = CType(br, Teigha.DatabaseServices.Entity).GetPlane()
                                            Dim coordinateSystem3d = CType(plane, Teigha.Geometry.PlanarEntity).GetCoordinateSystem()
                                            Dim coordinateXaxis = coordinateSystem3d.Xaxis
                                            Dim workStandX = coordinateXaxis.TransformBy(pe.WorldToEye)
                                            Dim a = coordinateXaxis.GetAngleTo(f)
                                            If workStandX.Y >= 0 Then
                                                br.Rotation = -1 * a
                                            Else
                                                br.Rotation = a
                                            End If

                                            If br.LayerId = _legendLayerId Then
                                                br.Position = GetPositionKeyPoint(br, False)
                                            ElseIf br.LayerId = _systemDetailLayerId Then
                                                br.Position = GetPositionKeyPoint(br, True)
                                            End If

                                        ElseIf br.LayerId = _legendMarkComponentModelLayerId OrElse
                                        br.LayerId = _legendMarkPipingDiameterLayerId OrElse
                                        br.LayerId = _pipeLengthTextLayerId OrElse
                                        br.LayerId = _ouIuModelMarkLayerId Then

                                            ' The remaining label layers, such as legend marks,
                                            ' pipe-length blocks and OU/IU marks, get the same
                                            ' face-camera rotation but keep their original
                                            ' insertion point, which is saved before and restored
                                            ' after.
                                            If Not _isOutput OrElse ActiveItem.TextOrientationOptions = IsometricDrawingPage.TextOrientationOptionKeys.LabelsFaceCamera Then
                                                Dim p = br.Position
                                                br.Normal = av.Position.GetAsVector() - av.Target.GetAsVector()
                                                Dim f = Vector3d.XAxis.TransformBy(pe.EyeToWorld)
                                                Dim plane = CType(br, Teigha.DatabaseServices.Entity).GetPlane()
                                                Dim coordinateSystem3d = CType(plane, Teigha.Geometry.PlanarEntity).GetCoordinateSystem()
                                                Dim coordinateXaxis = coordinateSystem3d.Xaxis
                                                Dim workStandX = coordinateXaxis.TransformBy(pe.WorldToEye)
                                                Dim a = coordinateXaxis.GetAngleTo(f)

                                                If workStandX.Y >= 0 Then
                                                    br.Rotation = -1 * a
                                                Else
                                                    br.Rotation = a
                                                End If
                                                br.Position = p
                                            End If
                                        End If
                                    End If
                                End Using
                            Next
                        End Using
                    End Using
                End Using
            End Using
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds the leader lines from each unit to its label and re-places OU/IU text blocks. The
    ''' first transaction erases every entity on the text-line layer and is committed on its own, so
    ''' old leaders are gone even when no active view is available for the second pass.
    ''' </summary>
    Public Sub TextLocationChange()
        Dim page As DrawingPage = Me.DrawingPage
        If IsNothing(page) OrElse IsNothing(page.Database) Then Return
        Using tr As Transaction = page.Database.TransactionManager.StartTransaction()
            Using bt As BlockTable = tr.GetObject(page.Database.BlockTableId, OpenMode.ForRead)
                Dim btrModel As ObjectId = bt(BlockTableRecord.ModelSpace)
                Using btr As BlockTableRecord = tr.GetObject(btrModel, OpenMode.ForWrite)
                    For Each objectId As ObjectId In btr
                        Using ent = TryCast(tr.GetObject(objectId, OpenMode.ForWrite), Entity)
                            ' Only the text-line layer is cleared, so the lines added below are
                            ' removed again on the next call instead of piling up.
                            If ent.LayerId = _textLineLayerId Then
                                ent.Erase()
                            End If
                        End Using
                    Next
                End Using
            End Using
            tr.Commit()
        End Using
        ' The erase above runs without a view, but placing labels and drawing leaders needs one,
        ' so the method stops here when the view is missing.
        If IsNothing(page.HelperDevice) OrElse IsNothing(page.HelperDevice.ActiveView) Then
            Return
        End If
        Using tr As Transaction = page.Database.TransactionManager.StartTransaction
            Using av As Teigha.GraphicsSystem.View = page.HelperDevice.ActiveView
                Using pe As New AbstractViewPE(av)
                    Using bt As BlockTable = tr.GetObject(page.Database.BlockTableId, OpenMode.ForRead)
                        Dim btrModel As ObjectId = bt(BlockTableRecord.ModelSpace)
                        Using btr As BlockTableRecord = tr.GetObject(btrModel, OpenMode.ForWrite)
                            For Each objectId As ObjectId In btr
                                Using br As BlockReference = TryCast(tr.GetObject(objectId, OpenMode.ForWrite), BlockReference)
                                    If Not IsNothing(br) AndAlso br.LayerId = _ouIuModelTextLayerId Then
                                        Dim ouId As New ObjectId
                                        ' The matching unit is found the same way as in
                                        ' ShapeOrbiting: the first OU or IU block with an
                                        ' attribute tag equal to this text block's name.
                                        For Each id As ObjectId In btr
                                            Using brt As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                                                If Not IsNothing(brt) Then
                                                    If brt.LayerId = _ouLayerId OrElse brt.LayerId = _iuLayerId Then
                                                        For Each k As ObjectId In brt.AttributeCollection
                                                            Using att As AttributeReference = TryCast(tr.GetObject(k, OpenMode.ForRead), AttributeReference)
                                                                If att.Tag IsNot Nothing AndAlso att.Tag.ToString() = br.Name Then
                                                                    ouId = brt.Id
                                                                    Exit For
                                                                End If
                                                            End Using
                                                        Next
                                                    End If
                                                End If
                                                If Not (ouId.IsNull) Then
                                                    Exit For
                                                End If
                                            End Using
                                        Next
                                        If Not (ouId.IsNull) Then
                                            Dim nPClnt As Point3d = New Point3d()
                                            Dim ouExtents As Extents3d = New Extents3d()
                                            Using ouBr As BlockReference = ouId.GetObject(OpenMode.ForRead)
                                                ouExtents = ouBr.Bounds.Value
                                                nPClnt = (ouExtents.MaxPoint + ouExtents.MinPoint.GetAsVector()) / 2
                                                ' A vertical leader from the unit centre up by
                                                ' TextLocationHeight is drawn while editing, and in
                                                ' output only when labels face the camera.
                                                If Not _isOutput OrElse ActiveItem.TextOrientationOptions = IsometricDrawingPage.TextOrientationOptionKeys.LabelsFaceCamera Then
                                                    Dim newPCent As Point3d = New Point3d(nPClnt.X, nPClnt.Y, nPClnt.Z + ActiveItem.TextLocationHeight)
                                                    AddLine(btrModel, nPClnt, newPCent, _textLineLayerId, System.Drawing.Color.LightGray)
                                                End If

                                                ouExtents = New Extents3d()
                                                Dim oId = br.BlockTableRecord
                                                Using oBtr As BlockTableRecord = oId.GetObject(OpenMode.ForRead)
                                                    ouExtents = oBtr.Bounds.Value
                                                End Using

                                                ' The label width uses the block definition's
                                                ' extents times the current X scale, so the offset
                                                ' follows whatever scale ZoomChanged last applied.
                                                Dim width = (ouExtents.MaxPoint.X - ouExtents.MinPoint.X) * br.ScaleFactors.X
                                                Dim newPCent2 As Point3d = New Point3d(nPClnt.X, nPClnt.Y, nPClnt.Z + ActiveItem.TextLocationHeight)
                                                ' Here the half-width offset is along world −X, not
                                                ' the screen's left direction as in ShapeOrbiting; a
                                                ' following ShapeOrbiting call re-places the label
                                                ' along the screen axis.
                                                Dim p As Vector3d = -1 * Vector3d.XAxis
                                                br.Position = newPCent2 + p * (width / 2)

                                            End Using
                                        End If
                                    End If
                                End Using
                            Next
                        End Using
                    End Using
                End Using
            End Using
            tr.Commit()
        End Using
    End Sub

    Private Sub ZoomChanged(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        ' Mouse handler for zoom, active only while editing. Any exception is swallowed, so a
        ' failed update leaves the previous scale and orientation in place.
        Try
            If Not _isOutput Then
                Dim page As DrawingPage = TryCast(sender, DrawingPage)
                If Not IsNothing(page) Then
                    ' Order matters. Scaling comes first because ShapeOrbiting reads each label's
                    ' X scale to centre it; only then is the page refreshed and the view saved.
                    ZoomChanged(page)
                    ShapeOrbiting(page)
                    page.Refresh()
                    SaveIsometricView(ActiveItem)
                    ' The drawing extents are measured in X and Z, the horizontal and vertical
                    ' spans of the isometric model; a zero span skips the zoom-limit update.
                    Dim width = _extents.MaxPoint.X - _extents.MinPoint.X
                    Dim height = _extents.MaxPoint.Z - _extents.MinPoint.Z
                    If width <> 0 AndAlso height <> 0 Then
                        Dim minWidth = width * 0.4
                        Dim maxWidth = width * 4
                        Dim minHeight = height * 0.4
                        Dim maxHeight = height * 4

                        ' When the view field is under 40% of the extents in both directions,
                        ' ZoomRateMax becomes 1 instead of 0.95. For extents 1000 by 500, this
                        ' happens when the field is under 400 wide and 200 high.
                        If DrawingPage.HelperDevice.ActiveView.FieldWidth < minWidth AndAlso DrawingPage.HelperDevice.ActiveView.FieldHeight < minHeight Then
                            DrawingPage.ZoomRateMax = 1
                        Else
                            DrawingPage.ZoomRateMax = 0.95
                        End If
                        ' When the view field exceeds four times the extents in both directions
                        ' (over 4000 by 2000 in the same example), ZoomRateMin becomes 1 instead
                        ' of 0.95.
                        If DrawingPage.HelperDevice.ActiveView.FieldWidth > maxWidth AndAlso DrawingPage.HelperDevice.ActiveView.FieldHeight > maxHeight Then
                            DrawingPage.ZoomRateMin = 1
                        Else
                            DrawingPage.ZoomRateMin = 0.95
                        End If


                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ZoomChanged(page As DrawingPage)
        ' Rescales label text and blocks in proportion to the visible field, so they keep a
        ' constant size on screen. The factor is the field size divided by a divisor that
        ' SetTextSize chooses.
        If IsNothing(page) OrElse IsNothing(page.Database) OrElse
            IsNothing(page.HelperDevice) OrElse
            IsNothing(page.HelperDevice.ActiveView) Then
            Return
        End If
        Using trans As Transaction = page.Database.TransactionManager.StartTransaction
            Using view As Teigha.GraphicsSystem.View = page.HelperDevice.ActiveView
                Using pe As New AbstractViewPE(view)
                    Dim fieldSize As Double = 0
                    ' In output preview, the field side follows the paper: height for landscape,
                    ' width for portrait. For any other orientation value, fieldSize stays 0 and
                    ' every factor below becomes 0.
                    If ActiveItem.OutputPreview Then
                        If ActiveItem.PaperOrientationKey = PaperOrientationKeys.LandScape Then
                            fieldSize = view.FieldHeight
                        ElseIf ActiveItem.PaperOrientationKey = PaperOrientationKeys.Portrait Then
                            fieldSize = view.FieldWidth
                        End If
                    Else
                        ' While editing, the larger field side is used, so the text size follows
                        ' the longer dimension of the window.
                        If view.FieldHeight < view.FieldWidth Then
                            fieldSize = view.FieldWidth
                        Else
                            fieldSize = view.FieldHeight
                        End If
                    End If

                    Using bt As BlockTable = trans.GetObject(page.Database.BlockTableId, OpenMode.ForRead)
                        Dim btrModel As ObjectId = bt(BlockTableRecord.ModelSpace)
                        Using btr As BlockTableRecord = trans.GetObject(btrModel, OpenMode.ForRead)
                            For Each objectId As ObjectId In btr
                                Using m As MText = TryCast(trans.GetObject(objectId, OpenMode.ForWrite), MText)
                                    If Not IsNothing(m) Then
                                        If m.LayerId = _pipeLengthTextLayerId Then
                                            ' For example, a field size of 2400 with a divisor of
                                            ' 1200 gives c = 2, so the pipe-length text height
                                            ' becomes twice _defaultTextFontHeight.
                                            Dim c = fieldSize / _dedaultTextHeightFieldWidth
                                            m.TextHeight = _defaultTextFontHeight * c
                                        End If
                                    End If
                                End Using

                                Using br As BlockReference = TryCast(trans.GetObject(objectId, OpenMode.ForWrite), BlockReference)
                                    If Not IsNothing(br) Then
                                        If br.LayerId = _ouIuModelTextLayerId Then
                                            ' OU/IU model text blocks and pipe-length blocks share
                                            ' the main text divisor with the MText above, so they
                                            ' scale together.
                                            Dim c = fieldSize / _dedaultTextHeightFieldWidth
                                            br.ScaleFactors = New Scale3d(c, c, c)
                                        ElseIf br.LayerId = _legendLayerId OrElse br.LayerId = _systemDetailLayerId Then
                                            ' Legend and system-detail blocks use the fixed
                                            ' divisor; legend marks and OU/IU marks below use the
                                            ' legend divisor. Each group can therefore be sized
                                            ' separately.
                                            Dim c = fieldSize / _dedaultFixedTextHeightFieldWidth
                                            br.ScaleFactors = New Scale3d(c, c, c)
                                        ElseIf br.LayerId = _legendMarkComponentModelLayerId OrElse
                                            br.LayerId = _legendMarkPipingDiameterLayerId OrElse
                                            br.LayerId = _ouIuModelMarkLayerId Then
                                            Dim c = fieldSize / _dedaultLegendTextHeightFieldWidth
                                            br.ScaleFactors = New Scale3d(c, c, c)
                                        ElseIf br.LayerId = _pipeLengthTextLayerId Then
                                            Dim c = fieldSize / _dedaultTextHeightFieldWidth
                                            br.ScaleFactors = New Scale3d(c, c, c)
                                        End If

                                    End If
                                End Using
                            Next
                        End Using
                    End Using
                End Using
            End Using
            trans.Commit()
        End Using
    End Sub

    Public Sub SetTextSize()
        ' Chooses the field-width divisors that ZoomChanged divides by; a larger divisor gives
        ' smaller text. In output preview they follow the chosen label and legend sizes, for
        ' example Normal 600, Small 800, VerySmall 1000 for the main text. A size value outside
        ' these cases leaves the previous divisor in place.
        If ActiveItem.OutputPreview Then
            Select Case ActiveItem.DiagramLabelsSize
                Case TextSizeKeys.Normal
                    _dedaultTextHeightFieldWidth = 600.0R
                    _dedaultLegendTextHeightFieldWidth = 300.0R
                Case TextSizeKeys.Small
                    _dedaultTextHeightFieldWidth = 800.0R
                    _dedaultLegendTextHeightFieldWidth = 400.0R
                Case TextSizeKeys.VerySmall
                    _dedaultTextHeightFieldWidth = DedaultTextHeightFieldWidth
                    _dedaultLegendTextHeightFieldWidth = 500.0R
            End Select

            Select Case ActiveItem.LegendDetailsSize
                Case TextSizeKeys.Normal
                    _dedaultFixedTextHeightFieldWidth = 600.0R
                Case TextSizeKeys.Small
                    _dedaultFixedTextHeightFieldWidth = 800.0R
                Case TextSizeKeys.VerySmall
                    _dedaultFixedTextHeightFieldWidth = DedaultTextHeightFieldWidth
            End Select
        Else
            ' Outside output preview, fixed divisors are used whatever size options are set.
            _dedaultTextHeightFieldWidth = 1200.0R
            _dedaultLegendTextHeightFieldWidth = 500.0R
            _dedaultFixedTextHeightFieldWidth = DedaultTextHeightFieldWidth
        End If

        ' ZoomChanged runs before ShapeOrbiting so that the new scale is in place before labels
        ' are centred. Errors are swallowed, so the divisors stay changed even if reapplying them
        ' fails.
        Try
            Dim page As DrawingPage = Me.DrawingPage
            If Not IsNothing(page) Then
                ZoomChanged(page)
                ShapeOrbiting(page)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub SetMaxElevation()

        ' Computes the elevation extent of the system from indoor units and, for a building floor
        ' structure, from floors as well. It is reset first, so it stays 0 when there is no active
        ' item, no tubing system or no elevations.
        _MaxElevation = 0

        If ActiveItem Is Nothing OrElse ActiveItem.TubingSystem Is Nothing Then Return

        Dim maxPositive As Decimal = 0
        Dim sum As Decimal = 0
        ' Max and min start at the opposite extremes so that the first elevation read sets both.
        Dim max As Decimal = Decimal.MinValue
        Dim min As Decimal = Decimal.MaxValue

        ' The flag stays True while no elevation has been seen, which keeps maxPositive and sum at
        ' 0 instead of using the sentinel values.
        Dim flget As Boolean = True
        For Each Item As IndoorUnit In ActiveItem.TubingSystem.IndoorUnits
            flget = False
            max = Math.Max(max, Item.Elevation)
            min = Math.Min(min, Item.Elevation)
        Next
        If ActiveItem.TubingSystem.FloorStructure = FloorStructureKey.Building Then
            For Each Item As Floor In ActiveItem.TubingSystem.Floors
                flget = False
                max = Math.Max(max, Item.Elevation)
                min = Math.Min(min, Item.Elevation)
            Next
        End If
        ' The result is the larger of the biggest absolute elevation and the total range. For
        ' elevations −3 and 5: max(5, 3) = 5 and the range is 8, giving 8. For 2 and 5: 5 beats
        ' the range of 3. For −4 and −1: |−4| = 4 beats the range of 3.
        If Not flget Then
            maxPositive = Math.Max(max, Math.Abs(min))
            sum = max - min
        End If
        If maxPositive > sum Then
            _MaxElevation = maxPositive

        Else
            _MaxElevation = sum
        End If
    End Sub

    Private Sub Dolling(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        ' Mouse handler for dolly, active only while editing. It re-anchors the legend and detail
        ' blocks, refreshes and saves the view, and swallows any exception.
        Try
            If Not _isOutput Then
                Dim page As DrawingPage = TryCast(sender, DrawingPage)
                If Not IsNothing(page) Then
                    Dolling(page)
                    page.Refresh()
                    SaveIsometricView(ActiveItem)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Dolling(page As DrawingPage)
        ' Only the legend and system-detail blocks are moved, through GetPositionKeyPoint; their
        ' scale and rotation are left as they were.
        If IsNothing(page) OrElse IsNothing(page.Database) OrElse
            IsNothing(page.HelperDevice) OrElse
            IsNothing(page.HelperDevice.ActiveView) Then
            Return
        End If
        Using tr As Transaction = page.Database.TransactionManager.StartTransaction
            Using av As Teigha.GraphicsSystem.View = page.HelperDevice.ActiveView
                Using pe As New AbstractViewPE(av)
                    Using bt As BlockTable = tr.GetObject(page.Database.BlockTableId, OpenMode.ForRead)
                        Dim btrModel As ObjectId = bt(BlockTableRecord.ModelSpace)
                        Using btr As BlockTableRecord = tr.GetObject(btrModel, OpenMode.ForWrite)
                            For Each objectId As ObjectId In btr
                                Using br As BlockReference = TryCast(tr.GetObject(objectId, OpenMode.ForWrite), BlockReference)
                                    If Not IsNothing(br) Then
                                        If br.LayerId = _legendLayerId Then
                                            br.Position = GetPositionKeyPoint(br, False)
                                        ElseIf br.LayerId = _systemDetailLayerId Then
                                            br.Position = GetPositionKeyPoint(br, True)
                                        End If
                                    End If
                                End Using
                            Next
                        End Using
                    End Using
                End Using
            End Using
            tr.Commit()
        End Using
    End Sub

End Class
