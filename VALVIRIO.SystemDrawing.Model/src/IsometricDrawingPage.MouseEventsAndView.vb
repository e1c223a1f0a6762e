' Handles mouse clicks, resizing and view changes for the isometric drawing page, and applies
' display settings from ActiveItem. A left press records the entities under the cursor, and the
' release selects only if the same entities are still hit; the page target then moves to the first
' hit entity that lies on a piping or unit layer, while a right click puts back the stored target.
' Both SetView overloads and UpdateSelection erase the legend, system-detail and frame entities
' before the view changes and insert the legend and system-detail block references again
' afterwards. SetView also recomputes _targetLocation from the model extents, and ClearTarget
' restores that value. The other methods map ActiveItem flags to the render mode, to layer freeze
' states and to corner positions for the legend and system detail.
Imports System.Drawing.Printing
Imports Belnedex.CadDrawing
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Class IsometricDrawingPage
    Implements IDisposable

#Region " Field Region "

#End Region

#Region " Event 処理 "
    ''' <summary>
    ''' Records what lies under a left press so that DrawingPage_MouseUp can tell a click from a
    ''' drag; any exception is caught and ignored.
    ''' </summary>
    Private Sub DrawingPage_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Try
            If e.Button = MouseButtons.Left Then
                Dim page As Belnedex.Win.Drawing.DrawingPage = TryCast(sender, Belnedex.Win.Drawing.DrawingPage)
                If page IsNot Nothing Then
                    ' Hit test at the cursor with a tolerance argument of 8, the same value the
                    ' release uses, so a press and a release at the same point give the same set.
                    _mouseDownShape = page.HitTestEntities(e.X, e.Y, 8)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A left release counts as a click only if every entity hit at the press is also hit at the
    ''' release. A right release puts the page target back to _targetLocation. Exceptions are
    ''' swallowed, so a failure leaves the current selection and target as they were.
    ''' </summary>
    Private Sub DrawingPage_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim page As Belnedex.Win.Drawing.DrawingPage = TryCast(sender, Belnedex.Win.Drawing.DrawingPage)
            If e.Button = MouseButtons.Left Then
                ' If nothing was hit at the press, the handler returns here and does not reach the
                ' Clear below.
                If _mouseDownShape.Count = 0 Then
                    Exit Sub
                End If
                If page IsNot Nothing Then
                    Dim objList As ObjectIdCollection = page.HitTestEntities(e.X, e.Y, 8)
                    Dim isContainAllMouseDownShape As Boolean = True
                    ' Example: a press over {A, B} and a release over {A} sets the flag to False,
                    ' so the selection is left unchanged, but _mouseDownShape is still cleared.
                    For Each item As ObjectId In _mouseDownShape
                        If objList.Contains(item) = False Then
                            isContainAllMouseDownShape = False
                        End If
                    Next
                    If isContainAllMouseDownShape Then
                        ' Walks backwards because Remove shifts the later items down; a forward
                        ' loop would skip the item that follows each removed one.
                        For num As Integer = objList.Count - 1 To 0 Step -1
                            Dim ObjId As ObjectId = objList.Item(num)
                            Using obj As Entity = TryCast(ObjId.GetObject(OpenMode.ForRead), Entity)
                                ' Keeps only entities on the eleven outdoor unit, indoor unit,
                                ' pipe, fitting and valve layers listed here. Anything else hit at
                                ' the cursor, such as text, the legend or the frame, is dropped
                                ' from the candidate list.
                                If obj.LayerId <> _ouLayerId AndAlso
                                    obj.LayerId <> _iuLayerId AndAlso
                                    obj.LayerId <> _verticalPipeLayerId AndAlso
                                    obj.LayerId <> _branchLayerId AndAlso
                                    obj.LayerId <> _headerLayerId AndAlso
                                    obj.LayerId <> _sfsLayerId AndAlso
                                    obj.LayerId <> _mfsLayerId AndAlso
                                    obj.LayerId <> _ballValveLayerId AndAlso
                                    obj.LayerId <> _riserLayerId AndAlso
                                    obj.LayerId <> _pmvkitLayerId AndAlso
                                    obj.LayerId <> _endCapLayerId Then
                                    objList.Remove(ObjId)
                                End If
                            End Using
                        Next
                        ' UpdateSelection uses only the first remaining id, and it does nothing if
                        ' the filter removed every entry.
                        UpdateSelection(page, objList)
                        page.Invalidate()
                    End If
                End If
                ' Resets the press record so that the next click starts from an empty set.
                _mouseDownShape.Clear()
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                Dim selected As New ObjectIdCollection()
                ' Restores the target computed by the last SetView, which undoes a target set by
                ' an earlier left click.
                ClearTarget(page)
                page.Invalidate()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs for the page's parent container and ignores events from any other sender. It skips the
    ''' paper size and orientation update while no item is active or while the page or its parent
    ''' has a zero width or height.
    ''' </summary>
    Private Sub DrawingPage_Resize(sender As Object, e As System.EventArgs)
        Try
            If DrawingPage Is Nothing OrElse DrawingPage.Parent IsNot sender Then
                Exit Sub
            End If
            If ActiveItem Is Nothing OrElse DrawingPage.Width = 0 OrElse DrawingPage.Height = 0 Then
                Exit Sub
            End If
            If DrawingPage.Parent.Size.Width = 0 OrElse DrawingPage.Parent.Size.Height = 0 Then
                Exit Sub
            End If
            SetPaperOrientationSize()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " Update selection "
    ''' <summary>
    ''' Centres the view on the first selected entity. The target is first reset to the stored
    ''' default. Then, only if a target other than the origin was found, the legend and system
    ''' detail are removed, the new target is set, and both are inserted again so they are placed
    ''' for the new view.
    ''' </summary>
    Private Sub UpdateSelection(page As Belnedex.Win.Drawing.DrawingPage, selected As ObjectIdCollection)
        If selected.Count <= 0 Then
            Return
        End If

        ClearTarget(page)
        ' The transaction is committed after the block table and view are used. The legend and
        ' system-detail changes made in between go through their own opened objects.
        Using trans As Transaction = page.Database.TransactionManager.StartTransaction()
            Using view As Teigha.GraphicsSystem.View = page.HelperDevice.ActiveView
                Using pView As New AbstractViewPE(view)
                    Using btt As BlockTable = CType(trans.GetObject(page.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim modelSpaceBtr As ObjectId = btt.Item(BlockTableRecord.ModelSpace)
                        Dim objId As ObjectId = selected(0)
                        Dim targetLocation As Point3d = GetObjectTarget(objId)
                        ' Origin is GetObjectTarget's "nothing found" result, so an entity whose
                        ' real centre is exactly the origin is also ignored.
                        If targetLocation.IsEqualTo(Point3d.Origin) = False Then
                            DeleteLegendAndSystemDetail()
                            SetTarget(page, targetLocation)
                            AddLegendAndSystemDetail()
                            Dim tempVpPos As New Point3d(targetLocation.X, targetLocation.Y, targetLocation.Z + 300)
                        End If
                    End Using
                End Using
            End Using
            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Works out where to aim the view for one entity. A 3D polyline with exactly two vertices
    ''' gives the midpoint of those vertices, and a 3D polyline with any other vertex count gives
    ''' the origin. Any other entity gives the centre of its geometric extents, and an object that
    ''' is not an entity gives the origin.
    ''' </summary>
    Private Function GetObjectTarget(id As ObjectId) As Point3d
        Dim result As New Point3d()

        Using lineUL As Polyline3d = TryCast(id.GetObject(OpenMode.ForRead), Polyline3d)
            If lineUL IsNot Nothing Then
                Dim count As Integer = 0
                ' Counts the vertices by enumerating them, because only a straight two-vertex run
                ' is handled.
                For Each plId As ObjectId In lineUL
                    count += 1
                Next
                ' Polylines with three or more vertices fall through with the origin, which
                ' UpdateSelection treats as no target.
                If count = 2 Then
                    ' Getting the 1st segment
                    Dim idLine As ObjectId = CType(lineUL(0), ObjectId)
                    Dim line1N As PolylineVertex3d = CType(idLine.GetObject(OpenMode.ForRead), PolylineVertex3d)
                    ' Getting the 2nd segment
                    idLine = CType(lineUL(1), ObjectId)
                    Dim line2N As PolylineVertex3d = CType(idLine.GetObject(OpenMode.ForRead), PolylineVertex3d)
                    ' Calculating the middle point
                    result = GetMiddlePoint(line1N.Position, line2N.Position)

                    line1N.Dispose()
                    line2N.Dispose()
                End If
                lineUL.Dispose()
            Else
                Using ent As Entity = TryCast(id.GetObject(OpenMode.ForRead), Entity)
                    If ent IsNot Nothing Then
                        Dim env As Extents3d = ent.GeometricExtents
                        ' Midpoint of the extents, written as point plus vector because two points
                        ' cannot be added. For example, Min (0,0,0) and Max (10,20,4) give
                        ' (5,10,2).
                        result = (env.MaxPoint + env.MinPoint.GetAsVector()) / 2.0
                    End If
                End Using
            End If
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Returns False without saving when there is no page or graphics device. Otherwise it passes
    ''' ActiveItem to SaveIsometricView and returns True.
    ''' </summary>
    Private Function SaveView() As Boolean
        Dim result As Boolean = False

        If DrawingPage Is Nothing OrElse DrawingPage.HelperDevice Is Nothing Then
            Return result
        End If

        Using viewTable As Teigha.GraphicsSystem.View = DrawingPage.HelperDevice.ActiveView
            SaveIsometricView(ActiveItem)
            result = True
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Restores the camera stored on ActiveItem. The legend and system detail are erased before
    ''' _targetLocation is recomputed from the model extents, and they are inserted again only after
    ''' the view is set, so their placement follows the new view.
    ''' </summary>
    Public Sub SetView()
        DeleteLegendAndSystemDetail()
        _targetLocation = GetTargetLocation(DrawingPage)
        Using viewTable As Teigha.GraphicsSystem.View = DrawingPage.HelperDevice.ActiveView
            Dim _position As New Point3d(ActiveItem.ViewPositionX, ActiveItem.ViewPositionY, ActiveItem.ViewPositionZ)
            Dim _target As New Point3d(ActiveItem.ViewTargetX, ActiveItem.ViewTargetY, ActiveItem.ViewTargetZ)
            Dim _upVector As New Vector3d(ActiveItem.ViewUpVectorX, ActiveItem.ViewUpVectorY, ActiveItem.ViewUpVectorZ)

            ' The position, target, up vector and field size all come from ActiveItem, and
            ' IsPerspective chooses between perspective and parallel projection.
            viewTable.SetView(_position, _target, _upVector, ActiveItem.ViewFieldWidth, ActiveItem.ViewFieldHeight, If(ActiveItem.IsPerspective, Teigha.GraphicsSystem.Projection.Perspective, Teigha.GraphicsSystem.Projection.Parallel))
        End Using
        AddLegendAndSystemDetail()
    End Sub

    ''' <summary>
    ''' Does nothing when there is no page or graphics device; otherwise it moves the page's target
    ''' to the given point.
    ''' </summary>
    Private Sub SetTarget(page As Belnedex.Win.Drawing.DrawingPage, point As Point3d)
        If page Is Nothing OrElse page.HelperDevice Is Nothing Then
            Return
        End If

        page.TargetLocation = point
    End Sub

    ''' <summary>
    ''' Puts the page target back to _targetLocation, which only the two SetView overloads assign.
    ''' </summary>
    Private Sub ClearTarget(page As Belnedex.Win.Drawing.DrawingPage)
        If page Is Nothing OrElse page.HelperDevice Is Nothing Then
            Return
        End If

        page.TargetLocation = _targetLocation
    End Sub

    ''' <summary>
    ''' Returns the centre of the model-space extents. For example, Min (-10,0,0) and Max (30,40,20)
    ''' give (10,20,10).
    ''' </summary>
    Private Function GetTargetLocation(page As Belnedex.Win.Drawing.DrawingPage) As Point3d
        Dim bdBox As BoundBlock3d = page.GetModelSpaceExtents()
        Dim leftLower As Point3d = bdBox.GetMinimumPoint()
        Dim rightUpper As Point3d = bdBox.GetMaximumPoint()
        Dim hm As Point3d = (leftLower + rightUpper.GetAsVector()) / 2.0

        Return New Point3d(hm.X, hm.Y, hm.Z)
    End Function

    ''' <summary>
    ''' Erases every model-space entity on the legend, system-detail or frame layer. Every entity is
    ''' opened for write, including those that are kept. UpdateExt(True) then recalculates the
    ''' database extents so that later extent-based centring works from what remains.
    ''' </summary>
    Private Sub DeleteLegendAndSystemDetail()
        Dim _database As Database = DrawingPage.Database
        Dim _idBt As ObjectId = _database.BlockTableId
        Using _bt As BlockTable = CType(_idBt.GetObject(OpenMode.ForRead), BlockTable)
            _idBt = _bt(BlockTableRecord.ModelSpace)
            Using _btr As BlockTableRecord = CType(_idBt.GetObject(OpenMode.ForWrite), BlockTableRecord)
                For Each _objId As ObjectId In _btr
                    Using _ent As Entity = TryCast(_objId.GetObject(OpenMode.ForWrite), Entity)
                        If _ent IsNot Nothing Then
                            If _ent.LayerId = _legendLayerId OrElse
                            _ent.LayerId = _systemDetailLayerId OrElse
                            _ent.LayerId = _frameLayerId Then
                                _ent.Erase()
                            End If
                        End If
                    End Using
                Next
            End Using
        End Using
        _database.UpdateExt(True)
    End Sub

    ''' <summary>
    ''' Inserts the legend and system-detail blocks into model space at the origin, each on its own
    ''' layer. On screen, each block is inserted whenever its definition exists. In output, the
    ''' legend needs the LegendTable option and the system detail needs
    ''' IncludeBorderAndProjectsSystemDetails. ZoomChanged and ShapeOrbiting are then called with
    ''' the page after the references exist.
    ''' </summary>
    Private Sub AddLegendAndSystemDetail()
        Dim _database As Database = DrawingPage.Database
        Using _bt As BlockTable = CType(_database.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            Dim _idBtr As ObjectId = _bt(BlockTableRecord.ModelSpace)
            Using _btr As BlockTableRecord = CType(_idBtr.GetObject(OpenMode.ForWrite), BlockTableRecord)
                ' On screen the legend is always inserted when its block exists. In output it
                ' is inserted only when ModelNumberLegendOptions is LegendTable.
                If Not _isOutput OrElse ActiveItem.ModelNumberLegendOptions = LegendOptionKeys.LegendTable Then
                    '凡例
                    If _bt.Has(LegendName) Then
                        Using _legendSymbol As BlockTableRecord = CType(_bt(LegendName).GetObject(OpenMode.ForRead), BlockTableRecord)
                            ' The reference is created at the origin pointing at model space, and
                            ' its real block definition is assigned only after it has been
                            ' appended to model space.
                            Using _legendBlkRef As New BlockReference(New Point3d(0, 0, 0), _idBtr)
                                _legendBlkRef.SetDatabaseDefaults(_database)
                                _btr.AppendEntity(_legendBlkRef)
                                _legendBlkRef.BlockTableRecord = _legendSymbol.Id
                                ' This layer is the one DeleteLegendAndSystemDetail looks for, so
                                ' the reference is erased again at the next view change.
                                _legendBlkRef.SetLayerId(_legendLayerId, True)
                            End Using
                        End Using
                    End If
                End If
                ' The system detail follows the same pattern as the legend, but in output it
                ' depends on IncludeBorderAndProjectsSystemDetails.
                If Not _isOutput OrElse ActiveItem.IncludeBorderAndProjectsSystemDetails Then
                    'システム詳細図
                    If _bt.Has(SystemDetailName) Then
                        Using _legendSymbol As BlockTableRecord = CType(_bt(SystemDetailName).GetObject(OpenMode.ForRead), BlockTableRecord)
                            Using _legendBlkRef As New BlockReference(New Point3d(0, 0, 0), _idBtr)
                                _legendBlkRef.SetDatabaseDefaults(_database)
                                _btr.AppendEntity(_legendBlkRef)
                                _legendBlkRef.BlockTableRecord = _legendSymbol.Id
                                _legendBlkRef.SetLayerId(_systemDetailLayerId, True)
                            End Using
                        End Using
                    End If
                End If
            End Using
        End Using
        ZoomChanged(DrawingPage)
        ShapeOrbiting(DrawingPage)
    End Sub


    ''' <summary>
    ''' Builds a view from angles in degrees. The call is skipped when there is no database or no
    ''' tubing system. The camera starts at the model's minimum X, level with the centre, looking
    ''' along +X, and is then rotated about the X, Y and Z axes through the centre, in that order.
    ''' The order matters because rotations do not commute.
    ''' </summary>
    Public Sub SetView(xAngle As Decimal, yAngle As Decimal, zAngle As Decimal)
        If DrawingPage.Database IsNot Nothing Then
            If ActiveItem.TubingSystem Is Nothing Then
                Exit Sub
            End If
            DeleteLegendAndSystemDetail()
            _targetLocation = GetTargetLocation(DrawingPage)
            Using viewTable As Teigha.GraphicsSystem.View = DrawingPage.HelperDevice.ActiveView
                Dim _database As Database = DrawingPage.Database
                Using _bt As BlockTable = CType(_database.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                    Using model As BlockTableRecord = CType(_bt(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForRead), BlockTableRecord)
                        Dim extent As Extents3d = model.Bounds.Value
                        Dim modeMinPoint As Point3d = extent.MinPoint
                        Dim modeMaxPoint As Point3d = extent.MaxPoint
                        ' Centre of the model bounds, used as the view target; the start position
                        ' shares its Y and Z values and differs only in X.
                        Dim targetBase As Point3d = (modeMinPoint + modeMaxPoint.GetAsVector) / 2
                        Dim target As Point3d = New Point3d(targetBase.X, targetBase.Y, targetBase.Z)
                        Dim position As Point3d = New Point3d(modeMinPoint.X, target.Y, target.Z)
                        ' A zero angle skips its rotation. Example with only zAngle = 90: the
                        ' offset from the target (-d,0,0) turns into (0,-d,0), so the camera looks
                        ' from the -Y side.
                        If xAngle <> 0 Then
                            position = position.RotateBy(OdaToRadian(xAngle), Vector3d.XAxis, target)
                        End If
                        If yAngle <> 0 Then
                            position = position.RotateBy(OdaToRadian(yAngle), Vector3d.YAxis, target)
                        End If
                        If zAngle <> 0 Then
                            position = position.RotateBy(OdaToRadian(zAngle), Vector3d.ZAxis, target)
                        End If
                        ' The up vector is always +Z, while the field size and projection are kept
                        ' from the current view.
                        Dim up As New Point3d(0, 0, 1)
                        viewTable.SetView(position, target, up.GetAsVector(), viewTable.FieldWidth, viewTable.FieldHeight, If(viewTable.IsPerspective, Teigha.GraphicsSystem.Projection.Perspective, Teigha.GraphicsSystem.Projection.Parallel))
                    End Using
                End Using
            End Using

            ' Fits the page before the legend and system detail are inserted again, so their
            ' positions are based on the fitted view.
            DrawingPage.ZoomFitPage(0.7)
            AddLegendAndSystemDetail()
        End If
    End Sub

    ''' <summary>
    ''' Returns the extents of the layout that owns model space, as a BoundBlock3d.
    ''' </summary>
    Private Function GetLayoutExtents() As BoundBlock3d
        Dim result As New BoundBlock3d()

        Dim _database As Database = DrawingPage.Database
        Using _bt As BlockTable = CType(_database.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            Dim _idBt As ObjectId = _bt(BlockTableRecord.ModelSpace)
            Using _btr As BlockTableRecord = CType(_idBt.GetObject(OpenMode.ForRead), BlockTableRecord)
                Dim _idLayout As ObjectId = _btr.LayoutId
                Using _layout As Layout = CType(_idLayout.GetObject(OpenMode.ForRead), Layout)
                    Dim env As New Extents3d()
                    env = _layout.Extents

                    result.Set(env.MinPoint, env.MaxPoint)
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Finds the insertion point for the legend or the system detail at the corner chosen on
    ''' ActiveItem. On screen it works in pixels scaled by the page size and converts the result to
    ''' world coordinates. In output it starts at the view target and steps by half the field width
    ''' and height along the screen directions.
    ''' </summary>
    Private Function GetPositionKeyPoint(brRef As BlockReference, isSystemDetail As Boolean) As Point3d
        Dim margin As Double = 0.0
        Dim pos As Point3d = New Point3d()

        If _isOutput = False Then
            margin = 1
            Dim pageHeight As Double = 0.0
            ' In output preview, the page's height or width is used depending on paper
            ' orientation. Otherwise the longer side is used; for example, an 800×600 page gives
            ' 800.
            If ActiveItem.OutputPreview Then
                If ActiveItem.PaperOrientationKey = PaperOrientationKeys.LandScape Then
                    pageHeight = DrawingPage.Height
                ElseIf ActiveItem.PaperOrientationKey = PaperOrientationKeys.Portrait Then
                    pageHeight = DrawingPage.Width
                End If
            Else
                If DrawingPage.Height < DrawingPage.Width Then
                    pageHeight = DrawingPage.Width
                Else
                    pageHeight = DrawingPage.Height
                End If
            End If

            ' This ratio scales the stored block width and height, which are in fixed units, to
            ' the current page size.
            Dim _ratio As Double = pageHeight / _dedaultFixedTextHeightFieldWidth

            Dim _positionKey As PositionKeys = PositionKeys.BottomLeft
            Dim _width As Integer = 0
            Dim _height As Integer = 0
            If isSystemDetail Then
                _positionKey = ActiveItem.SystemDetailPosition
                _width = _systemDetailWidth
                _height = _systemDetailHeight
            Else
                _positionKey = ActiveItem.LegendPosition
                _width = _legendWidth
                _height = _legendHeight
            End If
            Select Case _positionKey
                Case PositionKeys.BottomLeft
                    pos = DrawingPage.ToEyeToWorld(CInt(margin), CInt(DrawingPage.HelperDevice.ActiveView.Viewport.MinPoint.Y - margin))
                Case PositionKeys.BottomRight
                    ' The right-hand corners subtract the scaled width from the viewport's right
                    ' edge. For example, MaxX 1000, width 200, ratio 1.5 and margin 1 give an x of
                    ' 699.
                    pos = DrawingPage.ToEyeToWorld(CInt(DrawingPage.HelperDevice.ActiveView.Viewport.MaxPoint.X - _width * _ratio - margin), CInt(DrawingPage.HelperDevice.ActiveView.Viewport.MinPoint.Y - margin))
                Case PositionKeys.TopLeft
                    ' The top corners use the scaled block height plus the margin as the pixel y
                    ' value, and the bottom corners use the viewport's minimum Y less the margin.
                    pos = DrawingPage.ToEyeToWorld(CInt(margin), CInt(_height * _ratio + margin))
                Case PositionKeys.TopRight
                    pos = DrawingPage.ToEyeToWorld(CInt(DrawingPage.HelperDevice.ActiveView.Viewport.MaxPoint.X - _width * _ratio - margin), CInt(_height * _ratio + margin))
            End Select

            ' Moves the point toward the camera by twice the position-to-target vector, so it sits
            ' nearer the viewer than the picked screen point.
            pos = OffsetPointToNormal(pos, 2.0)
        Else
            'Output
            margin = 1
            Using view As Teigha.GraphicsSystem.View = DrawingPage.HelperDevice.ActiveView
                Dim target As Point3d = view.Target
                Dim vpWidth As Double = view.FieldWidth
                Dim vpHeight As Double = view.FieldHeight

                pos = target
                Dim _positionKey As PositionKeys = PositionKeys.BottomLeft
                Dim _width As Integer = 0
                Dim _height As Integer = 0
                If isSystemDetail Then
                    _positionKey = ActiveItem.SystemDetailPosition
                Else
                    _positionKey = ActiveItem.LegendPosition
                End If

                Dim extSize As Extents3d = New Extents3d()
                ' In output the block size comes from the definition's bounds times the X scale,
                ' for both width and height. For example, MaxX 120, MinY -80 and scale 0.5 give a
                ' width of 60 and a height of 40.
                Using block As BlockTableRecord = CType(brRef.BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord)
                    extSize = block.Bounds.Value
                End Using
                _width = CInt(extSize.MaxPoint.X * brRef.ScaleFactors.X)
                _height = CInt(Math.Abs(extSize.MinPoint.Y) * brRef.ScaleFactors.X)

                Using br As New AbstractViewPE(view)
                    Select Case _positionKey
                        Case PositionKeys.BottomLeft
                            ' The eye X and Y axes, converted to world coordinates, are the
                            ' screen's right and up directions. Bottom-left moves left by half the
                            ' width plus the margin, and down by half the height less the block
                            ' height plus the margin.
                            pos += (-1.0 * Vector3d.XAxis.TransformBy(br.EyeToWorld)) * ((vpWidth / 2) + margin)
                            pos += (-1.0 * Vector3d.YAxis.TransformBy(br.EyeToWorld)) * ((vpHeight / 2) - _height + margin)
                        Case PositionKeys.BottomRight
                            pos += Vector3d.XAxis.TransformBy(br.EyeToWorld) * ((vpWidth / 2) - _width + margin)
                            pos += (-1.0 * Vector3d.YAxis.TransformBy(br.EyeToWorld)) * ((vpHeight / 2) - _height + margin)
                        Case PositionKeys.TopLeft
                            pos += (-1.0 * Vector3d.XAxis.TransformBy(br.EyeToWorld)) * ((vpWidth / 2) + margin)
                            pos += Vector3d.YAxis.TransformBy(br.EyeToWorld) * ((vpHeight / 2) + margin)
                        Case PositionKeys.TopRight
                            pos += Vector3d.XAxis.TransformBy(br.EyeToWorld) * ((vpWidth / 2) - _width + margin)
                            pos += Vector3d.YAxis.TransformBy(br.EyeToWorld) * ((vpHeight / 2) + margin)
                    End Select
                End Using
            End Using
        End If

        Return pos
    End Function

    ''' <summary>
    ''' Adds value times the vector from target to camera, without normalising it, so the offset
    ''' grows with camera distance. For example, a position of (0,0,100), a target at the origin and
    ''' a value of 2 add 200 in Z. The point is returned unchanged when there is no page or graphics
    ''' device.
    ''' </summary>
    Private Function OffsetPointToNormal(pt As Point3d, value As Double) As Point3d
        If DrawingPage IsNot Nothing AndAlso DrawingPage.HelperDevice IsNot Nothing Then
            Using view As Teigha.GraphicsSystem.View = DrawingPage.HelperDevice.ActiveView
                Dim vPos As Point3d = view.Position
                Dim vTgt As Point3d = view.Target
                Dim vDir As Vector3d = vPos.GetAsVector - vTgt.GetAsVector()

                pt += vDir * value
            End Using
        End If
        Return pt
    End Function

#End Region

#Region " Calculating Function Region "
    ''' <summary>
    ''' Converts degrees to radians; for example, 90 gives π/2. SetView's Decimal angles are widened
    ''' to Double here.
    ''' </summary>
    Private Shared Function OdaToRadian(dAngle As Double) As Double
        Return dAngle * Math.PI / 180.0
    End Function

    ''' <summary>
    ''' Maps ActiveItem.Thema to the graphics system's render mode case by case; a value that
    ''' matches no case leaves None.
    ''' </summary>
    Public Sub ChangeThema()
        If DrawingPage Is Nothing Then
            Exit Sub
        End If

        Dim _renderMode As Teigha.GraphicsSystem.RenderMode = Teigha.GraphicsSystem.RenderMode.None
        Select Case ActiveItem.Thema
            Case RenderMode.BoundingBox
                _renderMode = Teigha.GraphicsSystem.RenderMode.BoundingBox
            Case RenderMode.Optimized2D
                _renderMode = Teigha.GraphicsSystem.RenderMode.Optimized2D
            Case RenderMode.Wireframe
                _renderMode = Teigha.GraphicsSystem.RenderMode.Wireframe
            Case RenderMode.HiddenLine
                _renderMode = Teigha.GraphicsSystem.RenderMode.HiddenLine
            Case RenderMode.FlatShaded
                _renderMode = Teigha.GraphicsSystem.RenderMode.FlatShaded
            Case RenderMode.GouraudShaded
                _renderMode = Teigha.GraphicsSystem.RenderMode.GouraudShaded
            Case RenderMode.FlatShadedWithWireframe
                _renderMode = Teigha.GraphicsSystem.RenderMode.FlatShadedWithWireframe
            Case RenderMode.GouraudShadedWithWireframe
                _renderMode = Teigha.GraphicsSystem.RenderMode.GouraudShadedWithWireframe
            Case RenderMode.None
                _renderMode = Teigha.GraphicsSystem.RenderMode.None
        End Select

        DrawingPage.SetDrawStyle(_renderMode)
    End Sub
#End Region

#Region " ComboBox Region "
    ''' <summary>
    ''' Stores the new height on ActiveItem before calling the parameterless overload and
    ''' ShapeOrbiting, so both run after the change.
    ''' </summary>
    Public Sub TextLocationChange(locationHeight As Integer)
        If DrawingPage Is Nothing Then
            Exit Sub
        End If
        ActiveItem.TextLocationHeight = locationHeight
        TextLocationChange()
        ShapeOrbiting(DrawingPage)
    End Sub

#End Region

#Region " CheckBox Region "
    ''' <summary>
    ''' Freezes each layer whose ActiveItem visibility flag is off, all in one transaction.
    ''' DiametersVisible controls two layers and IndoorOutDoorModelsVisible controls three. If an
    ''' exception occurs before Commit, none of the changes are kept.
    ''' </summary>
    Public Sub ChangeVisible()
        If DrawingPage IsNot Nothing Then
            If ActiveItem.TubingSystem Is Nothing Then
                Exit Sub
            End If

            Dim db As Database = DrawingPage.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Using layer As LayerTableRecord = CType(trans.GetObject(_legendMarkComponentModelLayerId, OpenMode.ForWrite), LayerTableRecord)
                    layer.IsFrozen = Not ActiveItem.PipingComponentModelsVisible
                End Using
                Using layer As LayerTableRecord = CType(trans.GetObject(_legendMarkPipingDiameterLayerId, OpenMode.ForWrite), LayerTableRecord)
                    layer.IsFrozen = Not ActiveItem.DiametersVisible
                End Using

                Using layer As LayerTableRecord = CType(trans.GetObject(_pipeLengthTextLayerId, OpenMode.ForWrite), LayerTableRecord)
                    layer.IsFrozen = Not ActiveItem.DiametersVisible
                End Using
                Using layer As LayerTableRecord = CType(trans.GetObject(_ouIuModelTextLayerId, OpenMode.ForWrite), LayerTableRecord)
                    layer.IsFrozen = Not ActiveItem.IndoorOutDoorModelsVisible
                End Using
                Using layer As LayerTableRecord = CType(trans.GetObject(_textLineLayerId, OpenMode.ForWrite), LayerTableRecord)
                    layer.IsFrozen = Not ActiveItem.IndoorOutDoorModelsVisible
                End Using
                Using layer As LayerTableRecord = CType(trans.GetObject(_ouIuModelMarkLayerId, OpenMode.ForWrite), LayerTableRecord)
                    layer.IsFrozen = Not ActiveItem.IndoorOutDoorModelsVisible
                End Using

                trans.Commit()
            End Using
        End If
    End Sub
#End Region

#Region " Transparency update "
    ''' <summary>
    ''' Unlike ChangeVisible, this uses the flag directly: the background text layer is frozen while
    ''' IsTextTransparent is True.
    ''' </summary>
    Public Sub ChangeTranspancy()
        If DrawingPage IsNot Nothing Then
            If ActiveItem.TubingSystem Is Nothing Then
                Exit Sub
            End If
            Dim db As Database = DrawingPage.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Using layer As LayerTableRecord = CType(trans.GetObject(_backGroundTextLayerId, OpenMode.ForWrite), LayerTableRecord)
                    layer.IsFrozen = ActiveItem.IsTextTransparent
                End Using
                trans.Commit()
            End Using
        End If
    End Sub
#End Region

End Class
