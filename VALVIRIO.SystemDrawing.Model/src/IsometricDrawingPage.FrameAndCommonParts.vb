' Prepares shared content for an isometric drawing in a Teigha database: an image-textured
' material, raster image frames switched off, a rectangle framing the active view, and block
' definitions for the parts of a tubing system. The database helpers open what they need, edit it,
' and dispose it through Using blocks or a Finally before returning. AddCommonParts only adds
' named block definitions, one per name, and resets the instance field _baseValue so the first
' unit of known size can fill it. AddFrame takes its size and orientation from the active view of
' DrawingPage.HelperDevice, so that view must be set up first.
Imports ST.ConstantHelper
Imports System.Math
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Class IsometricDrawingPage
    Implements IDisposable

#Region "Method"

    ''' <summary>
    ''' Creates a Material named name whose diffuse colour comes from the image at filePath, stores
    ''' it in the material dictionary under name, and returns the id that SetAt gives back. width
    ''' and height become the planar mapper's X and Y scale. The dictionary is opened for write
    ''' before the Try, so a failure there skips the Finally. A failure inside the Try still
    ''' disposes the dictionary, and the exception passes on without an id being returned.
    ''' </summary>
    Public Function AddMaterial(pDb As Database, filePath As String, name As String, width As Double, height As Double) As ObjectId
        Dim id As ObjectId
        Dim matDict As DBDictionary = pDb.MaterialDictionaryId.GetObject(OpenMode.ForWrite)
        Try
            Using mat As New Material
                mat.Name = name
                mat.Description = name
                Dim texture As New Teigha.GraphicsInterface.ImageFileTexture
                texture.SourceFileName = filePath
                ' The texture scale is taken directly from width and height, and the offsets stay
                ' at zero.
                Dim scaleX As Double = width
                Dim scaleY As Double = height
                Dim offsetX As Double = 0.0
                Dim offsetY As Double = 0.0

                ' Row-major 4×4 transform: scaleX and scaleY sit on the diagonal, and the fourth
                ' column holds scale*offset as the translation, which is zero here. For width 2
                ' and height 3 the matrix is diag(2, 3, 1, 1) with no translation.
                Dim xform As Matrix3d = New Matrix3d(New Double(15) {scaleX _
                                             , 0.0 _
                                             , 0.0 _
                                             , scaleX * offsetX _
                                             , 0.0 _
                                             , scaleY _
                                             , 0.0 _
                                             , scaleY * offsetY _
                                             , 0.0 _
                                             , 0.0 _
                                             , 1.0 _
                                             , 0.0 _
                                             , 0.0 _
                                             , 0.0 _
                                             , 0.0 _
                                             , 1.0 _
                                             })
                ' Planar projection, with tiling and auto-transform inherited, so only the matrix
                ' above is set by this code.
                Dim mapper As Teigha.GraphicsInterface.Mapper = New Teigha.GraphicsInterface.Mapper(Teigha.GraphicsInterface.Projection.Planar, Teigha.GraphicsInterface.Tiling.InheritTiling, Teigha.GraphicsInterface.Tiling.InheritTiling, Teigha.GraphicsInterface.AutoTransform.InheritAutoTransform, xform)
                ' The map reads its image from a file with a blend factor of 1, so the texture is
                ' used at full strength.
                Dim diffuseMap As Teigha.GraphicsInterface.MaterialMap = New Teigha.GraphicsInterface.MaterialMap(Teigha.GraphicsInterface.Source.File, texture, 1,
                    mapper)
                ' The image map is assigned to the diffuse component.
                mat.Diffuse = New Teigha.GraphicsInterface.MaterialDiffuseComponent(New Teigha.GraphicsInterface.MaterialColor(), diffuseMap)

                mat.Mode = Teigha.GraphicsInterface.Mode.Realistic
                mat.IlluminationModel = Teigha.GraphicsInterface.IlluminationModel.BlinnShader
                ' SetAt adds the material to the dictionary and returns its id. The Using then
                ' disposes the wrapper after it has been added.
                id = matDict.SetAt(name, mat)
            End Using
        Finally
            If matDict IsNot Nothing Then matDict.Dispose()
        End Try
        Return id
    End Function

    ''' <summary>
    ''' Turns off the frame drawn around raster images by setting ImageFrame on the RasterVariables
    ''' object stored in the named objects dictionary under ACAD_IMAGE_VARS. If that entry is
    ''' missing, one is created first, so the setting always has an object to land on.
    ''' </summary>
    Private Sub DeleteImageFrame(pDb As Database)
        Dim id As ObjectId = pDb.NamedObjectsDictionaryId
        ' Opened for read only; it is upgraded below just when a new entry must be added.
        Dim ptr As DBDictionary = id.GetObject(OpenMode.ForRead)
        Try
            Dim rv As RasterVariables
            Const key As String = "ACAD_IMAGE_VARS"
            If ptr.Contains(key) Then
                rv = ptr.GetAt(key).GetObject(OpenMode.ForWrite)
            Else
                rv = New RasterVariables
                ' SetAt needs the dictionary open for write, so it is upgraded before the new
                ' RasterVariables is stored.
                ptr.UpgradeOpen()
                ptr.SetAt(key, rv)
            End If
            rv.ImageFrame = FrameSetting.ImageFrameOff
            ' Disposing rv closes it, whether it was opened from the dictionary or just added.
            rv.Dispose()
        Finally
            If ptr IsNot Nothing Then ptr.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Draws a rectangle the size of the active view's field as its own block. It then inserts that
    ''' block into model space at the view target, turned to face along the line between the view
    ''' position and the target. Relies on DrawingPage.HelperDevice having an active view and on
    ''' _frameLayerId and _frameColor being set.
    ''' </summary>
    Private Sub AddFrame(db As Database)
        Dim bt As BlockTable = DirectCast(db.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
        Try
            ' The model space record is the owner of the inserted reference, and its Database is
            ' the route to the block table for the new frame block.
            Dim btrid As ObjectId = bt.Item(BlockTableRecord.ModelSpace)
            Using btr As BlockTableRecord = btrid.GetObject(OpenMode.ForWrite)
                Using vw = DrawingPage.HelperDevice.ActiveView
                    Dim pos = vw.Target
                    Dim fwidth = vw.FieldWidth
                    Dim fheight = vw.FieldHeight
                    ' btrFrame is model space opened again, and tempDB is the database that owns
                    ' it.
                    Using btrFrame As BlockTableRecord = btrid.GetObject(OpenMode.ForWrite), tempDB As Database = btrFrame.Database
                        Using frameBt As BlockTable = tempDB.BlockTableId.GetObject(OpenMode.ForWrite)
                            ' The new record is named FrameName and is added to the block table
                            ' before any entities go into it, so idFrame can be handed to
                            ' Add3dPolyline.
                            Using frameBtr As New BlockTableRecord
                                frameBtr.Name = FrameName
                                Dim idFrame = frameBt.Add(frameBtr)
                                ' Five points trace the rectangle clockwise from the top-left
                                ' corner, repeating the first point to close it, centred on the
                                ' block origin. For a 400 × 300 field the corners are (±200, ±150,
                                ' 0).
                                Dim listpts As New List(Of Point3d)
                                listpts.Add(New Point3d(-fwidth / 2, fheight / 2, 0))
                                listpts.Add(New Point3d(fwidth / 2, fheight / 2, 0))
                                listpts.Add(New Point3d(fwidth / 2, -fheight / 2, 0))
                                listpts.Add(New Point3d(-fwidth / 2, -fheight / 2, 0))
                                listpts.Add(New Point3d(-fwidth / 2, fheight / 2, 0))
                                Add3dPolyline(idFrame, listpts, _frameLayerId, _frameColor)
                                ' The reference is built against model space and appended there,
                                ' then pointed at the frame block, so the inserted geometry is the
                                ' rectangle.
                                Using br As New BlockReference(pos, btrid)
                                    br.SetDatabaseDefaults(tempDB)
                                    btrFrame.AppendEntity(br)
                                    br.BlockTableRecord = idFrame
                                    br.SetLayerId(_frameLayerId, True)
                                    ' The normal is the vector from the target to the view
                                    ' position, so the rectangle's plane lies square to the line
                                    ' of sight.
                                    br.Normal = vw.Position.GetAsVector - vw.Target.GetAsVector
                                    ' Position is written again after the normal changes, so the
                                    ' insertion point ends at the view target.
                                    br.Position = pos
                                    ' Returning here lets each enclosing Using dispose its object
                                    ' in reverse order, and the Finally then disposes the block
                                    ' table.
                                    Return
                                End Using
                            End Using
                        End Using
                    End Using
                End Using
            End Using
        Finally
            If bt IsNot Nothing Then bt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure pBlocks holds one block definition, drawn at the origin, for each kind of part in
    ''' ts that lies on the active floor. A null id from pBlocks(name) marks a name as not yet
    ''' defined, and an existing record of that name is left as it is. When no floor is active,
    ''' every part counts.
    ''' </summary>
    Private Sub AddCommonParts(pBlocks As BlockTable, ts As TubingSystem)
        Dim origin As Point3d = Point3d.Origin
        ' -1 stands for no active floor; each currentFloor < 0 test below then lets parts from
        ' every floor through.
        Dim currentFloor = If(ActiveItem.Floor Is Nothing, -1, ActiveItem.Floor.Key)
        ' -1 marks _baseValue as unset, and the first unit whose size is worked out replaces it.
        _baseValue = -1
        ' Only one outdoor unit gets a block here: the typical unit, or, for a large PAC system
        ' with units in System1, the first of those.
        Dim [of] As OutdoorUnit = ts.OutdoorUnits.Typical
        If ActiveItem.TubingSystem.isLargePAC = True AndAlso ActiveItem.TubingSystem.LargePACUnits(LargePACSysPos.System1).Units.Any Then
            [of] = ActiveItem.TubingSystem.LargePACUnits(LargePACSysPos.System1).Units.First
        End If
        If [of] IsNot Nothing AndAlso [of].Shape IsNot Nothing AndAlso [of].Master IsNot Nothing Then
            Dim ppid As ObjectId
            ' The block name carries the master key, so each outdoor model gets its own
            ' definition.
            Dim btrNameOUmodel As String = _btrNameOuPrefix & CStr([of].Master.Key)
            ppid = pBlocks(btrNameOUmodel)
            If ppid.IsNull Then
                Dim ouwidth As Decimal = 0
                Dim oudepth As Decimal = 0
                Dim ouheight As Decimal = 0
                Dim po = (From f1 In FixedDatas.OutdoorUnitProperties2 Where f1.OutdoorUnitKey = [of].Master.Key).FirstOrDefault
                ' Missing properties, or any zero dimension, fall back to a 30 × 30 × 50 box and
                ' set _baseValue to 1500 if it is still unset.
                If po Is Nothing Then
                    ouwidth = 30
                    oudepth = 30
                    ouheight = 50
                    If _baseValue < 0 Then _baseValue = 1500
                ElseIf po.UnitWidthDecimal = 0 OrElse po.UnitDepthDecimal = 0 OrElse po.UnitHeightDecimal = 0 Then
                    ouwidth = 30
                    oudepth = 30
                    ouheight = 50
                    If _baseValue < 0 Then _baseValue = 1500
                Else
                    ' With real properties, the unit that first sets _baseValue stores GetDecimal
                    ' of its height there. Its own box uses its real width and depth but is drawn
                    ' only 50 high.
                    If _baseValue < 0 Then
                        _baseValue = GetDecimal(po.UnitHeightDecimal)
                        ouheight = 50
                        ouwidth = GetDecimal(po.UnitWidthDecimal)
                        oudepth = GetDecimal(po.UnitDepthDecimal)
                    Else
                        ouwidth = GetDecimal(po.UnitWidthDecimal)
                        oudepth = GetDecimal(po.UnitDepthDecimal)
                        ouheight = GetDecimal(po.UnitHeightDecimal)
                    End If
                End If
                ' The size and _baseValue above are worked out whatever the floor, but the block
                ' is added only when the unit is on the active floor or no floor is active.
                If currentFloor < 0 OrElse [of].FloorKey = currentFloor Then
                    Using btrOU As New BlockTableRecord
                        btrOU.Name = btrNameOUmodel
                        Dim idOU = pBlocks.Add(btrOU)
                        AddBox(idOU, origin, ouwidth, oudepth, ouheight, _ouLayerId, _ouIuColor)
                    End Using
                End If
            End If
            ' The outdoor leak detector is a 10 × 10 × 10 cube shared by all outdoor units under
            ' one name, and it is not filtered by floor.
            If [of].HasLeakDetector Then
                ppid = pBlocks(_btrNameLeakDetectorForOu)
                If ppid.IsNull Then
                    Using btrLeak = New BlockTableRecord
                        btrLeak.Name = _btrNameLeakDetectorForOu
                        Dim idLd = pBlocks.Add(btrLeak)
                        AddBox(idLd, origin, 10, 10, 10, _ouLayerId, _ouIuColor)
                    End Using
                End If
            End If
        End If
        ' Each indoor model on the active floor gets its own block named by its master key; units
        ' with no master are skipped.
        For Each iu In ts.IndoorUnits
            If iu.Master(False) Is Nothing Then Continue For
            If currentFloor < 0 OrElse iu.FloorKey = currentFloor Then
                Dim iuBtrName As String = _btrNameIuPrefix & CStr(iu.Master(False).Key)
                Dim ppid = pBlocks(iuBtrName)
                If ppid.IsNull Then
                    Dim iuwidth As Decimal = 0
                    Dim iudepth As Decimal = 0
                    Dim iuheight As Decimal = 0
                    Dim iu1 = (From iu2 In FixedDatas.IndoorUnitProperties2 Where iu2.IndoorUnitKey = iu.Master.Key).FirstOrDefault
                    ' Without properties the box is 30 × 30 × 20, and _baseValue is left as it
                    ' was.
                    If iu1 Is Nothing Then
                        iuwidth = 30
                        iudepth = 30
                        iuheight = 20
                    Else
                        ' If _baseValue is still unset, this indoor unit fills it from its height
                        ' and is drawn 100 high; otherwise its own width, depth and height are
                        ' used. Example: with no outdoor unit sized earlier, the first indoor unit
                        ' with properties sets _baseValue and gets a box of its width × depth ×
                        ' 100.
                        If _baseValue < 0 Then
                            _baseValue = GetDecimal(iu1.HeightDecimal)
                            iuheight = 100
                            iuwidth = GetDecimal(iu1.WidthDecimal)
                            iudepth = GetDecimal(iu1.DepthDecimal)
                        Else
                            iuwidth = GetDecimal(iu1.WidthDecimal)
                            iudepth = GetDecimal(iu1.DepthDecimal)
                            iuheight = GetDecimal(iu1.HeightDecimal)
                        End If
                    End If
                    Using btrIU As New BlockTableRecord
                        btrIU.Name = iuBtrName
                        Dim idIU = pBlocks.Add(btrIU)
                        AddBox(idIU, origin, iuwidth, iudepth, iuheight, _iuLayerId, _ouIuColor)
                    End Using
                End If
                ' Indoor leak detectors share one 5 × 5 × 5 cube, added only for units that pass
                ' the floor test.
                If iu.HasLeakDetector Then
                    ppid = pBlocks(_btrNameLeakDetectorForIu)
                    If ppid.IsNull Then
                        Using btrLeak As New BlockTableRecord
                            btrLeak.Name = _btrNameLeakDetectorForIu
                            Dim idLd = pBlocks.Add(btrLeak)
                            AddBox(idLd, origin, 5, 5, 5, _iuLayerId, _ouIuColor)
                        End Using
                    End If
                End If
            End If
        Next
        Dim hasRisers = False
        If ts.Branches.Count > 0 Then
            For Each br In ts.Branches
                If br.Shape Is Nothing Then Continue For
                If currentFloor < 0 OrElse br.FloorKey = currentFloor Then
                    ' For both plain and tee branches, an existing block means keep scanning. The
                    ' loop also keeps scanning after creating a block, so both kinds get one. hasRisers
                    ' becomes True only when the plain branch triangle is created here.
                    If br.IsTees = False Then
                        Dim btrnm As String = _btrNameBranch
                        Dim ppid = pBlocks(btrnm)
                        If ppid.IsNull = False Then
                            Continue For
                        Else
                            Using btr As New BlockTableRecord
                                btr.Name = btrnm
                                Dim idnew = pBlocks.Add(btr)
                                ' Plain branches are drawn as a 20 × 20 triangle with the Right
                                ' direction key.
                                AddTriangle(idnew, origin, 20, 20, AutomaticBranchDirectionKeys.Right, 5, _branchColor, _branchLayerId)
                            End Using
                        End If
                        hasRisers = True
                        Continue For
                    Else
                        Dim btrnm As String = _btrNameTeesBranch
                        Dim ppid = pBlocks(btrnm)
                        If ppid.IsNull = False Then
                            Continue For
                        Else
                            Using btr As New BlockTableRecord
                                btr.Name = btrnm
                                Dim idnew = pBlocks.Add(btr)
                                ' Tee branches get their own 20 × 20 symbol under a separate block
                                ' name.
                                AddTeesBranch(idnew, origin, 20, 20, _branchColor, _branchLayerId)
                                Continue For
                            End Using
                        End If
                    End If
                End If
            Next
        End If
        ' Risers use the same triangle block name as plain branches. If no plain branch block was
        ' created above, the first riser on the active floor creates it and the loop ends. If the
        ' name already exists, the loop keeps scanning but finds the same name each time, so
        ' nothing more is added.
        If hasRisers = False AndAlso ts.Risers.Count > 0 Then
            For Each riserItem In ts.Risers
                If currentFloor < 0 OrElse riserItem.FloorKey = currentFloor Then
                    Dim btrnm As String = _btrNameBranch
                    Dim ppid = pBlocks(btrnm)
                    If ppid.IsNull = False Then
                        Continue For
                    Else
                        Using btr As New BlockTableRecord
                            btr.Name = btrnm
                            Dim idnew = pBlocks.Add(btr)
                            AddTriangle(idnew, origin, 20, 20, AutomaticBranchDirectionKeys.Right, 5, _branchColor, _branchLayerId)
                        End Using
                    End If
                    Exit For
                End If
            Next
        End If
        ' Header joints are split by their master's branch count: 4 and 8 get header blocks and 3
        ' gets a triple block, each a box of the shape's width and height with depth 8. Other
        ' counts, and joints without a master, get no block. Each definition takes its size from
        ' the first matching joint, and later joints reuse it even if their shapes differ.
        If ts.HeaderJoints.Count > 0 Then
            For Each hj In ts.HeaderJoints
                If hj.Shape Is Nothing Then Continue For
                If currentFloor < 0 OrElse hj.FloorKey = currentFloor Then
                    If hj.Master IsNot Nothing Then
                        If hj.Master.BranchCount = 4 Then
                            Dim btrnm As String = _btrNameHeader4
                            Dim ppid = pBlocks(btrnm)
                            If ppid.IsNull = False Then
                                Continue For
                            Else
                                Using btr As New BlockTableRecord
                                    btr.Name = btrnm
                                    Dim idnew = pBlocks.Add(btr)
                                    AddBox(idnew, origin, hj.Shape.Width, hj.Shape.Height, 8, _headerLayerId, _headerColor)
                                End Using
                            End If
                        ElseIf hj.Master.BranchCount = 8 Then
                            Dim btrnm As String = _btrNameHeader8
                            Dim ppid = pBlocks(btrnm)
                            If ppid.IsNull = False Then
                                Continue For
                            Else
                                Using btr As New BlockTableRecord
                                    btr.Name = btrnm
                                    Dim idnew = pBlocks.Add(btr)
                                    AddBox(idnew, origin, hj.Shape.Width, hj.Shape.Height, 8, _headerLayerId, _headerColor)
                                End Using
                            End If
                        ElseIf hj.Master.BranchCount = 3 Then
                            Dim btrnm As String = _btrNameTriple
                            Dim ppid = pBlocks(btrnm)
                            If ppid.IsNull = False Then
                                Continue For
                            Else
                                Using btr As New BlockTableRecord
                                    btr.Name = btrnm
                                    Dim idnew = pBlocks.Add(btr)
                                    AddBox(idnew, origin, hj.Shape.Width, hj.Shape.Height, 8, _headerLayerId, _headerColor)
                                End Using
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Multi flow selectors pick a name by branch count 6, 8 or 12, and any other count falls
        ' back to the 4-way name. All of them are boxes of depth 8 on _mfsLayerId.
        For Each fs In ts.FlowSelectors
            If fs.Shape Is Nothing Then Continue For
            If currentFloor < 0 OrElse fs.FloorKey = currentFloor Then
                If fs.Master.IsMulti Then
                    Dim btrnm As String = _btrNameFlowSelectorMulti4
                    If fs.Master.BranchCount = 6 Then
                        btrnm = _btrNameFlowSelectorMulti6
                    ElseIf fs.Master.BranchCount = 8 Then
                        btrnm = _btrNameFlowSelectorMulti8
                    ElseIf fs.Master.BranchCount = 12 Then
                        btrnm = _btrNameFlowSelectorMulti12
                    End If
                    Dim ppid = pBlocks(btrnm)
                    If ppid.IsNull = False Then
                        Continue For
                    Else
                        Using btr As New BlockTableRecord
                            btr.Name = btrnm
                            Dim idnew = pBlocks.Add(btr)
                            AddBox(idnew, origin, fs.Shape.Width, fs.Shape.Height, 8, _mfsLayerId, _flowSelectorMultiColor)
                        End Using
                    End If
                Else
                    ' Single selectors are boxes of depth 10 on _sfsLayerId. Series 3 and 5 share
                    ' the 3-series block, series 1 has its own block with the 3-series colour, and
                    ' every other series uses the 4-series block and colour.
                    If fs.Master.SeriesKey = 3 Then
                        Dim btrnm As String = _btrNameFlowSelector3
                        Dim ppid = pBlocks(btrnm)
                        If ppid.IsNull = False Then
                            Continue For
                        Else
                            Using btr As New BlockTableRecord
                                btr.Name = btrnm
                                Dim idnew = pBlocks.Add(btr)
                                AddBox(idnew, origin, fs.Shape.Width, fs.Shape.Height, 10, _sfsLayerId, _flowSelector3SeriesColor)
                            End Using
                        End If
                    ElseIf fs.Master.SeriesKey = 1 Then
                        Dim btrnm As String = _btrNameFlowSelectorU
                        Dim ppid = pBlocks(btrnm)
                        If ppid.IsNull = False Then
                            Continue For
                        Else
                            Using btr As New BlockTableRecord
                                btr.Name = btrnm
                                Dim idnew = pBlocks.Add(btr)
                                AddBox(idnew, origin, fs.Shape.Width, fs.Shape.Height, 10, _sfsLayerId, _flowSelector3SeriesColor)
                            End Using
                        End If
                    ElseIf fs.Master.SeriesKey = 5 Then
                        Dim btrnm As String = _btrNameFlowSelector3
                        Dim ppid = pBlocks(btrnm)
                        If ppid.IsNull = False Then
                            Continue For
                        Else
                            Using btr As New BlockTableRecord
                                btr.Name = btrnm
                                Dim idnew = pBlocks.Add(btr)
                                AddBox(idnew, origin, fs.Shape.Width, fs.Shape.Height, 10, _sfsLayerId, _flowSelector3SeriesColor)
                            End Using
                        End If
                    Else
                        Dim btrnm As String = _btrNameFlowSelector4
                        Dim ppid = pBlocks(btrnm)
                        If ppid.IsNull = False Then
                            Continue For
                        Else
                            Using btr As New BlockTableRecord
                                btr.Name = btrnm
                                Dim idnew = pBlocks.Add(btr)
                                AddBox(idnew, origin, fs.Shape.Width, fs.Shape.Height, 10, _sfsLayerId, _flowSelector4SeriesColor)
                            End Using
                        End If
                    End If
                End If
            End If
        Next
        ' Shutoff valves share one block drawn like a 4-series selector: depth 10, _sfsLayerId and
        ' the 4-series colour, sized from the first valve that reaches it.
        For Each sov In ts.ShutoffValves
            If sov.Shape Is Nothing Then Continue For
            If currentFloor < 0 OrElse sov.FloorKey = currentFloor Then
                Dim btrnm As String = _btrNameShutoffValve
                Dim ppid = pBlocks(btrnm)
                If ppid.IsNull = False Then
                    Continue For
                Else
                    Using btr As New BlockTableRecord
                        btr.Name = btrnm
                        Dim idnew = pBlocks.Add(btr)
                        AddBox(idnew, origin, sov.Shape.Width, sov.Shape.Height, 10, _sfsLayerId, _flowSelector4SeriesColor)
                    End Using
                End If
            End If
        Next
        ' Only the first kit on the active floor matters: the block is created if it is missing,
        ' and the loop ends either way.
        For Each kit In ts.PMVKits
            If currentFloor < 0 OrElse kit.FloorKey = currentFloor Then
                Dim btrnm As String = _btrNamePmvKit
                Dim ppid = pBlocks(btrnm)
                If ppid.IsNull Then
                    Using btr As New BlockTableRecord
                        btr.Name = btrnm
                        Dim idnew = pBlocks.Add(btr)
                        AddPmvKit(idnew, origin, 5, _pmvkitLayerId)
                    End Using
                End If
                Exit For
            End If
        Next
        ' Follows the same pattern as the kits. The ball valve's size comes from that first
        ' valve's shape rectangle, and pBlocks is passed to AddBallValve as well.
        For Each bv In ts.BallValves
            If currentFloor < 0 OrElse bv.FloorKey = currentFloor Then
                Dim btrnm As String = _btrNameBallBalve
                Dim ppid = pBlocks(btrnm)
                If ppid.IsNull Then
                    Using btr As New BlockTableRecord
                        btr.Name = btrnm
                        Dim idnew = pBlocks.Add(btr)
                        AddBallValve(pBlocks, idnew, origin, bv.Shape.RectRegion.Width, bv.Shape.RectRegion.Height, _ballValveLayerId)
                    End Using
                End If
                Exit For
            End If
        Next
        ' End caps follow the same first-match pattern, drawn facing right at the size of the
        ' first cap on the active floor.
        For Each ec In ts.EndCaps
            If currentFloor < 0 OrElse ec.FloorKey = currentFloor Then
                Dim btrnm As String = _btrNameEndCap
                Dim ppid = pBlocks(btrnm)
                If ppid.IsNull Then
                    Using btr As New BlockTableRecord
                        btr.Name = btrnm
                        Dim idnew = pBlocks.Add(btr)
                        AddEndCap(idnew, origin, ec.Shape.Width, ec.Shape.Height, EndCapDirectionKeys.right, _endCapLayerId)
                    End Using
                End If
                Exit For
            End If
        Next
    End Sub
#End Region

End Class
