' Builds the drawing-database content for an isometric piping page: legend marks for branches,
' components and pipe diameters, vertical riser lines with length labels, and raster images of
' text and shapes. AddLegends gives each model name a mark and counts its uses in three
' dictionaries. GetMark turns a mark into a named block that is built once and then reused by
' name. On screen (_isOutput False), text is rendered to bitmaps by CreateImageText or CreateImage
' and placed with AddImage; in output mode, MText is written instead. Filled symbols come from
' AddPolyFaceMesh, which uses AppendPfMeshVertex and AppendFaceRecord, and image files go under
' TemporaryFolderPath named after their block.
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports ST.Common
Imports Belnedex.Win.Drawing
Imports C1.Win.C1List
Imports System.Runtime.InteropServices
Imports Belnedex.DrawingObjects
Imports Teigha.Runtime

Imports Teigha.GraphicsInterface
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.BoundaryRepresentation
Imports Teigha.Branding

Imports GrxCADColor = Teigha.Colors.Color
Imports System.IO

Partial Public Class IsometricDrawingPage
    Implements IDisposable

#Region " クラス変数宣言 "

#End Region

#Region " 関数 "
    ''' <summary>
    ''' Returns the id of a block definition that draws one legend mark, building it on the first
    ''' request. The block name is modelName with colons and double quotes removed and commas turned
    ''' into periods, so A:1,5 becomes A1.5. Any later call whose model name reduces to the same
    ''' name gets the existing block back unchanged, whatever mark, type or colours are passed then.
    ''' </summary>
    Private Function GetMark(btrId As ObjectId, modelName As String, type As ObjectTypeKeys, mark As String, layerId As ObjectId) As ObjectId
        Dim id As ObjectId = New ObjectId()

        ' The symbol is one unit smaller than the legend font height. With a font height of 15,
        ' markHeight is 14, and the square symbols below span -7 to 7 on both axes.
        Dim markHeight As Double = _defaultLegendMarkTextFontHeight - 1

        Using btr As BlockTableRecord = DirectCast(btrId.GetObject(OpenMode.ForRead), BlockTableRecord)
            Using acCurDb As Database = btr.Database
                ' Opened for write because a missing block definition is added to it below; the
                ' Finally block closes it whether or not the build succeeds.
                Dim bTable As BlockTable = DirectCast(acCurDb.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)

                Try
                    Dim bts As String = modelName.Replace(":", "").Replace("""", "").Replace(",", ".")
                    If bTable.Has(bts) Then
                        id = bTable(bts)
                    End If

                    ' Only a block not yet in the table is populated, so shapes and images are
                    ' drawn once per block name.
                    If id.IsNull Then
                        Using cirBtr As New BlockTableRecord
                            Dim pt As New Point3d(0, 0, 0)

                            cirBtr.Name = bts
                            id = bTable.Add(cirBtr)
                            ' These defaults apply to types not matched below: text colour, opaque
                            ' white background and no fill.
                            Dim col As Drawing.Color = _textColor
                            Dim backCol As Drawing.Color = Drawing.Color.White
                            Dim isFill As Boolean = False

                            Select Case type
                                Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー
                                    ' On screen, a filled orange circle of diameter markHeight
                                    ' sits behind the mark. In output mode only the text is drawn.
                                    If _isOutput = False Then
                                        AddCircle(id, pt, markHeight / 2, layerId, Drawing.Color.Orange, True, Drawing.Color.Orange)
                                        backCol = Drawing.Color.Orange
                                        isFill = True
                                    End If
                                Case ObjectTypeKeys.電磁弁, ObjectTypeKeys.PMVキット, ObjectTypeKeys.シャットオフバルブ
                                    If _isOutput = False Then
                                        Dim pList As New List(Of Point3d)
                                        ' The four corners of a markHeight square centred on the
                                        ' origin, listed in drawing order so they form one
                                        ' four-vertex face.
                                        Dim marKx As Double = markHeight
                                        pList.Add(New Point3d(-1 * marKx / 2, marKx / 2, 0))
                                        pList.Add(New Point3d(marKx / 2, marKx / 2, 0))
                                        pList.Add(New Point3d(marKx / 2, -1 * marKx / 2, 0))
                                        pList.Add(New Point3d(-1 * marKx / 2, -1 * marKx / 2, 0))
                                        ' Only the fill colour differs between the three types;
                                        ' backCol records it so the text image can match it.
                                        If type = ObjectTypeKeys.PMVキット Then
                                            AddPolyFaceMesh(acCurDb, cirBtr, pList, layerId, Drawing.Color.Salmon)
                                            backCol = Drawing.Color.Salmon
                                        ElseIf type = ObjectTypeKeys.電磁弁 Then
                                            AddPolyFaceMesh(acCurDb, cirBtr, pList, layerId, Drawing.Color.Aqua)
                                            backCol = Drawing.Color.Aqua
                                        ElseIf type = ObjectTypeKeys.シャットオフバルブ Then
                                            AddPolyFaceMesh(acCurDb, cirBtr, pList, layerId, Drawing.Color.LightGray)
                                            backCol = Drawing.Color.LightGray
                                        End If

                                        isFill = True
                                    End If
                                Case ObjectTypeKeys.配管
                                    col = _pipeDiameterTextColor
                                    If _isOutput = False Then
                                        ' The triangle is shifted up by okVal. With markHeight 14,
                                        ' its apex is at (0, 8) and its base runs from (-7, -6) to
                                        ' (7, -6).
                                        Dim okVal As Double = 1.0

                                        Dim pipelist As New List(Of Point3d)
                                        Dim marKx As Double = markHeight
                                        pipelist.Add(New Point3d(0, marKx / 2 + okVal, 0))
                                        pipelist.Add(New Point3d(marKx / 2, -1 * marKx / 2 + okVal, 0))
                                        pipelist.Add(New Point3d(-1 * marKx / 2, -1 * marKx / 2 + okVal, 0))
                                        AddPolyFaceMesh(acCurDb, cirBtr, pipelist, layerId, _whiteBackColor)
                                        backCol = _whiteBackColor
                                        ' The filled mesh has already been built from the first
                                        ' three points. Repeating the apex now closes the outline,
                                        ' so the black polyline traces all three edges.
                                        pipelist.Add(New Point3d(0, marKx / 2 + okVal, 0))
                                        Add3dPolyline(id, pipelist, layerId, Drawing.Color.Black)

                                        isFill = True
                                    End If
                            End Select

                            ' Output mode: MText placed 0.1 above the symbol plane, with a font
                            ' three units smaller than markHeight.
                            If _isOutput Then
                                Dim locTexPt As New Point3d(pt.X, pt.Y, pt.Z + 0.1)

                                'text
                                AddMText(id, locTexPt, mark, _defaultLegendMarkTextFontHeight - 4, col, _legendMarkStyleId, layerId)
                            Else
                                ' On screen: a markHeight square image, offset so it is centred on
                                ' the origin and raised 0.1 to draw over the symbol. When isFill
                                ' is True, the image background colour is made transparent so the
                                ' coloured symbol shows around the text.
                                Dim markAreaSize As Double = markHeight
                                Dim locImagePt As New Point3d(pt.X - markAreaSize / 2, pt.Y - markAreaSize / 2, pt.Z + 0.1)
                                ' The bitmap file takes the block name, so each block has its own
                                ' image file. The 10 by 10 box only fixes the square aspect of the
                                ' bitmap.
                                Dim markImgFile As String = CreateImageText(mark, bts, _defaultLegendMarkTextFontHeight, 10, 10, Drawing.Color.Black, backCol, isFill, False)
                                AddImage(id, locImagePt, markImgFile, modelName, markAreaSize, markAreaSize, layerId)
                            End If
                        End Using
                    End If
                Finally
                    If bTable IsNot Nothing Then
                        bTable.Dispose()
                    End If
                End Try

            End Using
        End Using

        Return id
    End Function

    ''' <summary>
    ''' Appends one filled planar face to bBTR, built from three or four points; any other point
    ''' count gives vertices but no face. The mesh is appended to the block before any vertex is
    ''' added, because vertices and face records are appended to a mesh that already belongs to the
    ''' database.
    ''' </summary>
    Private Sub AddPolyFaceMesh(pDb As Database, bBTR As BlockTableRecord, points As List(Of Point3d), layerId As ObjectId, fillColor As Drawing.Color)
        'BKU[No63](start) END条件変更
        Using pfMesh As New PolyFaceMesh
            pfMesh.SetDatabaseDefaults(pDb)
            bBTR.AppendEntity(pfMesh)

            For Each pt As Point3d In points
                ' 頂点を作成
                Call AppendPfMeshVertex(pfMesh, pt.X, pt.Y, pt.Z)
            Next

            ' Face records index vertices from 1 in the order they were added; a 0 in the fourth
            ' slot marks a triangle.
            If points.Count = 3 Then
                ' 面レコードを作成
                Call AppendFaceRecord(pfMesh, 1, 2, 3, 0, fillColor)
            ElseIf points.Count = 4 Then
                ' 面レコードを作成
                Call AppendFaceRecord(pfMesh, 1, 2, 3, 4, fillColor)
            End If

            ' The layer is set after the geometry exists; the True argument also applies it to the
            ' mesh's subentities.
            pfMesh.SetLayerId(layerId, True)
        End Using
        'BKU[No63](end)
    End Sub

    ''' <summary>
    ''' Vertices are numbered in the order they are appended, and those numbers are what the face
    ''' indices in AppendFaceRecord refer to.
    ''' </summary>
    Private Sub AppendPfMeshVertex(pMesh As PolyFaceMesh, x As Double, y As Double, z As Double)
        ' メッシュ頂点を作成
        Using pVertex As New PolyFaceMeshVertex
            pMesh.AppendVertex(pVertex)

            ' 頂点に座標をセット
            pVertex.Position = New Point3d(x, y, z)
        End Using
    End Sub

    ''' <summary>
    ''' Adds a face over vertices i1 to i4 (1-based; i4 = 0 for a triangle) and colours it with the
    ''' System.Drawing colour converted to a drawing colour. An alpha of 255 keeps the face fully
    ''' opaque.
    ''' </summary>
    Private Sub AppendFaceRecord(pMesh As PolyFaceMesh, i1 As Short, i2 As Short, i3 As Short, i4 As Short, color As Drawing.Color)
        ' 面レコードを作成
        Using pFace As New FaceRecord
            pMesh.AppendFaceRecord(pFace)

            ' 面形状をセット
            pFace.SetVertexAt(0, i1)
            pFace.SetVertexAt(1, i2)
            pFace.SetVertexAt(2, i3)
            pFace.SetVertexAt(3, i4)

            pFace.Color = GrxCADColor.FromColor(color)
            pFace.Transparency = New Transparency(255)
        End Using
    End Sub

    ''' <summary>
    ''' Returns the text to show for one occurrence of modelName and records it in the legend
    ''' dictionary for its type, keyed by model name. With letter or number marks, a new branch or
    ''' header gets a lower-case ToAlphabet of the branch dictionary size, a new component an
    ''' upper-case one of the component count, and a new pipe diameter the next number from 1.
    ''' Otherwise the mark is the model name itself. Other types return the Mark of a fresh
    ''' LegendItem that is not stored.
    ''' </summary>
    Private Function AddLegends(modelName As String, type As ObjectTypeKeys) As String
        Dim legendItem As New LegendItem

        Dim isLCBK As Boolean = False
        If ActiveItem.TubingSystem.IsLCBranchKit Then
            isLCBK = True
        End If

        ' On screen marks are always used. Model names replace marks in output when the
        ' legend option is FullModelNumbers.
        If (_isOutput = False OrElse ActiveItem.ModelNumberLegendOptions = LegendOptionKeys.LegendTable) Then
            '名称を表示する場合
            Select Case type
                Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー
                    '分岐菅は小文字のアルファベットで表示する
                    If _branchLegends.ContainsKey(modelName) Then
                        legendItem = _branchLegends(modelName)
                        ' For an LC branch kit, an already known branch returns its stored mark
                        ' early, so its Count is not increased. A new branch is still added and
                        ' counted.
                        If isLCBK Then
                            'LCBKの時は、MarkだからMarkを表示
                            Return legendItem.Mark
                        End If
                    Else
                        legendItem = New LegendItem

                        ' Marks follow insertion order: the first new branch model gets
                        ' ToAlphabet(0, False), the second ToAlphabet(1, False), and so on.
                        Dim cnt As Integer = Me._branchLegends.Count()
                        Dim mark As String = ToAlphabet(cnt, False)
                        legendItem.Mark = mark
                        legendItem.ModelName = modelName
                        Me._branchLegends.Add(modelName, legendItem)
                    End If
                    ' The item is written back after Count changes so the dictionary entry holds
                    ' the updated item.
                    legendItem.Count += 1
                    Me._branchLegends(modelName) = legendItem
                Case ObjectTypeKeys.電磁弁, ObjectTypeKeys.PMVキット, ObjectTypeKeys.シャットオフバルブ
                    '部材は大文字のアルファベットで表示する
                    If _componentLegends.ContainsKey(modelName) Then
                        legendItem = _componentLegends(modelName)
                    Else
                        legendItem = New LegendItem

                        Dim cnt As Integer = Me._componentLegends.Count
                        Dim mark As String = ToAlphabet(cnt, True)
                        legendItem.Mark = mark
                        legendItem.ModelName = modelName
                        Me._componentLegends.Add(modelName, legendItem)
                    End If
                    legendItem.Count += 1
                    Me._componentLegends(modelName) = legendItem
                Case ObjectTypeKeys.配管
                    '菅寸法は数字で番号を表示する
                    If Me._pipeDiameterLegends.ContainsKey(modelName) Then
                        legendItem = _pipeDiameterLegends(modelName)
                    Else
                        legendItem = New LegendItem

                        ' Numbering starts at 1: with two diameters already stored, the next new
                        ' one gets the mark "3". Count is not changed for pipe diameters.
                        Dim cnt As Integer = Me._pipeDiameterLegends.Count + 1
                        Dim mark As String = cnt.ToString()
                        legendItem.Mark = mark
                        legendItem.ModelName = modelName
                        Me._pipeDiameterLegends.Add(modelName, legendItem)
                    End If
                    Me._pipeDiameterLegends(modelName) = legendItem
            End Select
        Else
            '型式名を表示する場合
            Select Case type
                Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー
                    If Me._branchLegends.ContainsKey(modelName) Then
                        legendItem = Me._branchLegends(modelName)
                        ' Returns whatever mark is already stored for this model, without counting
                        ' this use.
                        If isLCBK Then
                            'LCBKの時は、MarkだからMarkを表示
                            Return legendItem.Mark
                        End If
                    Else
                        legendItem = New LegendItem
                        ' When listing by full model name, the mark is the model name itself.
                        legendItem.Mark = modelName
                        legendItem.ModelName = modelName
                        Me._branchLegends.Add(modelName, legendItem)
                    End If
                    legendItem.Count += 1
                    Me._branchLegends(modelName) = legendItem
                Case ObjectTypeKeys.電磁弁, ObjectTypeKeys.PMVキット, ObjectTypeKeys.シャットオフバルブ
                    If Me._componentLegends.ContainsKey(modelName) Then
                        legendItem = Me._componentLegends(modelName)
                    Else
                        legendItem = New LegendItem
                        legendItem.Mark = modelName
                        legendItem.ModelName = modelName
                        Me._componentLegends.Add(modelName, legendItem)
                    End If
                    legendItem.Count += 1
                    Me._componentLegends(modelName) = legendItem
                Case ObjectTypeKeys.配管
                    If Me._pipeDiameterLegends.ContainsKey(modelName) Then
                        legendItem = Me._pipeDiameterLegends(modelName)
                    Else
                        legendItem = New LegendItem
                        legendItem.Mark = modelName
                        legendItem.ModelName = modelName
                        Me._pipeDiameterLegends.Add(modelName, legendItem)
                    End If
                    Me._pipeDiameterLegends(modelName) = legendItem
            End Select
        End If

        Return legendItem.Mark
    End Function


    Private Sub AddVerticalPipe(id As ObjectId, ts As TubingSystem)
        Dim riserkeys As New List(Of Integer)
        If _riserKeyDic IsNot Nothing Then
            For Each key As Integer In _riserKeyDic.Keys
                Dim rk As Integer = key

                Dim riser As Riser = ts.Risers(rk)
                If riser.InItems.Count > 0 AndAlso riser.OutItems.Count > 0 Then
                    Dim mainpt As Point3d = _riserKeyDic(rk)

                    Dim upPt As New Point3d
                    Dim isUpRiser As Boolean = False
                    Dim lowPt As New Point3d
                    Dim isLowRiser As Boolean = False

                    If _riserKeyDic.ContainsKey(riser.UpperFloorRiserKey) _
                        AndAlso riserkeys.Contains(riser.UpperFloorRiserKey) = False Then
                        upPt = _riserKeyDic(riser.UpperFloorRiserKey)
                        isUpRiser = True
                    End If

                    If _riserKeyDic.ContainsKey(riser.LowerFloorRiserKey) _
                        AndAlso riserkeys.Contains(riser.LowerFloorRiserKey) = False Then
                        lowPt = _riserKeyDic(riser.LowerFloorRiserKey)
                        isLowRiser = True
                    End If

                    If isUpRiser Then
                        'Riser
                        AddLine(id, mainpt, upPt, _verticalPipeLayerId, _verticalPipeLineColor)

                        ' The label uses the tube of whichever riser feeds the other. That is the
                        ' upper riser's tube if its first in item is this riser, otherwise this
                        ' riser's tube if its own first in item is the upper riser. If neither
                        ' holds, no label is drawn.
                        Dim driser As Riser = ts.Risers(riser.UpperFloorRiserKey)
                        If driser.InItems IsNot Nothing AndAlso driser.InItems.Count > 0 AndAlso driser.InItems(0) Is riser AndAlso driser.Tube IsNot Nothing Then
                            AddVerticalPipeLengthText(id, driser, mainpt, upPt)
                        ElseIf riser.InItems(0) Is driser AndAlso riser.Tube IsNot Nothing Then
                            AddVerticalPipeLengthText(id, riser, mainpt, upPt)
                        End If
                    End If

                    If isLowRiser Then
                        'Riser
                        AddLine(id, mainpt, lowPt, _verticalPipeLayerId, _verticalPipeLineColor)

                        ' The same feeding rule picks the tube for the label towards the lower
                        ' neighbour.
                        Dim driser As Riser = ts.Risers(riser.LowerFloorRiserKey)
                        If driser.InItems IsNot Nothing AndAlso driser.InItems.Count > 0 AndAlso driser.InItems(0) Is riser AndAlso driser.Tube IsNot Nothing Then
                            AddVerticalPipeLengthText(id, driser, mainpt, lowPt)
                        ElseIf riser.InItems(0) Is driser AndAlso riser.Tube IsNot Nothing Then
                            AddVerticalPipeLengthText(id, riser, mainpt, lowPt)
                        End If
                    End If

                    '分岐部でのサイズ表示
                    If riser.Tube IsNot Nothing AndAlso riser.Branch IsNot Nothing _
                        AndAlso riser.InItems.Count > 0 AndAlso TypeOf (riser.InItems(0)) Is Riser Then
                        ' At a branch riser fed directly by another branch riser, the merged tube
                        ' size is marked halfway along the line to that feeder. If the feeder is
                        ' neither the upper nor the lower neighbour, the mark stays at the origin.
                        Dim r As Riser = riser.InItems(0)
                        If r.Branch IsNot Nothing Then
                            Dim mabaiPt As New Point3d()
                            If riser.UpperFloorRiserKey = r.Key Then
                                mabaiPt = GetMiddlePoint(mainpt, _riserKeyDic(riser.UpperFloorRiserKey))
                            ElseIf riser.LowerFloorRiserKey = r.Key Then
                                mabaiPt = GetMiddlePoint(mainpt, _riserKeyDic(riser.LowerFloorRiserKey))
                            End If

                            Dim sizeText As String = GetTubingSizeMergedText(riser.Tube)
                            AddLegendMark(id, mabaiPt, sizeText, riser.Tube.ObjectType, _legendMarkPipingDiameterLayerId)
                        End If
                    End If
                End If
                ' The key is recorded even when the riser was skipped, so links to it from risers
                ' visited later are not drawn either.
                riserkeys.Add(rk)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds the length label for riser's tube halfway between two points, used for both upper and
    ''' lower neighbours, and returns the id of the added entity. The length is converted from base
    ''' units to the document's length unit with its unit text.
    ''' </summary>
    Private Function AddVerticalPipeLengthText(id As ObjectId, riser As Riser, mainpt As Point3d, upPt As Point3d) As ObjectId

        Dim inBaseY As Double = 18
        Dim yVal As Double = inBaseY
        Dim lenStr As String = ActiveItem.TubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, riser.Tube.Length, False)
        ' Output mode: MText at the midpoint, raised by half of yVal (9 units) in Z.
        If _isOutput Then
            Dim strpt As Point3d = GetMiddlePoint(mainpt, upPt)
            strpt = strpt.Add(New Vector3d(0, 0, yVal / 2))
            Return AddMText(id, strpt, lenStr, _defaultTextFontHeight, _pipeLengthtextColor, _textStyleId, _pipeLengthTextLayerId)
        Else
            Dim imgname As String = "TubeLengthRiser" & riser.Key
            ' The image width is estimated at 6 units per character. A six-character label gives
            ' width 36, so the reference below moves 18 in -X and 9 in +Z, centring the 36 by 18
            ' image on the midpoint.
            Dim txtWidth As Double = lenStr.Length * 6
            Dim imgFile As String = CreateImageText(lenStr, imgname, _defaultTextFontHeight, txtWidth, yVal, Drawing.Color.Black, Drawing.Color.White, True, False)
            Dim strpt As Point3d = GetMiddlePoint(mainpt, upPt)
            strpt = strpt.Add(New Vector3d(-1 * txtWidth / 2, 0, yVal / 2))
            Using acBlkTblRec As BlockTableRecord = DirectCast(id.GetObject(OpenMode.ForWrite), BlockTableRecord)
                Using acCurDb As Database = acBlkTblRec.Database
                    Using bt As BlockTable = acCurDb.BlockTableId.GetObject(OpenMode.ForWrite)
                        Dim btId As ObjectId
                        ' The block for each riser key is built once. CreateImageText runs on
                        ' every call, but the raster is only added when the block is first
                        ' created.
                        If bt.Has(imgname) = True Then
                            btId = bt(imgname)
                        Else
                            Using newBlkTblRec As New BlockTableRecord
                                newBlkTblRec.Name = imgname
                                btId = bt.Add(newBlkTblRec)

                                'DWGデータではイメージは背景で座標は(0,0)となる
                                AddImage(btId, Point3d.Origin, imgFile, imgname, txtWidth, yVal, _pipeLengthTextLayerId)
                            End Using
                        End If

                        ' The reference is constructed with id and then retargeted to btId, so it
                        ' shows the label block while being appended to block id.
                        Using br As New BlockReference(strpt, id)
                            br.SetDatabaseDefaults(acCurDb)
                            acBlkTblRec.AppendEntity(br)

                            br.BlockTableRecord = btId

                            br.SetLayerId(_pipeLengthTextLayerId, True)
                            Return br.Id
                        End Using
                    End Using
                End Using
            End Using
        End If
    End Function


#Region "Image"
    ''' <summary>
    ''' Renders shape and all its child shapes to a 300 dpi bitmap and returns the saved path under
    ''' TemporaryFolderPath. Pixel size is the shape size scaled by 300/96 = 3.125, so a shape 100
    ''' wide becomes CInt(312.5) = 312 pixels. The view maps the shape's world rectangle onto the
    ''' whole bitmap, with the left-top corner at RectRegion X1, Y2.
    ''' </summary>
    Private Function CreateImage(shape As SdoShape, name As String) As String
        Dim outPath As String = Path.Combine(TemporaryFolderPath, name & ".bmp")

        Const dpi As Integer = 300
        Dim bmp As New Bitmap(CInt(shape.Width * (dpi / 96)), CInt(shape.Height * (dpi / 96)))

        Using cgs As Graphics = Graphics.FromImage(bmp)
            cgs.Clear(Drawing.Color.White)
            cgs.PageUnit = GraphicsUnit.Pixel

            Using sds As New SdoDeviceSurface(cgs, New SizeF(CInt(shape.Width * (dpi / 96)), CInt(shape.Height * (dpi / 96))))
                Using sd As SdoDevice = New SdoDevice(sds, False)
                    sd.ViewWorldSize = New SdoSize(shape.Width, shape.Height)
                    sd.ViewWorldLeftTop = New SdoPoint(shape.RectRegion.X1, shape.RectRegion.Y2)

                    Using sdArgs As New SdoShapeDrawArgs(sd)
                        ' Drawn in print style on the white-cleared bitmap, without paper, grid or
                        ' function points.
                        sdArgs.ShapeColor = Drawing.Color.Empty
                        sdArgs.LineWidthDraw = True
                        sdArgs.PaperColorRightDarkMode = SdoColorRightDarkModes.Light
                        sdArgs.GridDraw = False
                        sdArgs.PrintMode = True
                        sdArgs.PaperDraw = False
                        sdArgs.FunctionPointsDraw = False
                        shape.StandardDrawShape(shape, sdArgs)

                        ' Children are drawn after the parent, so they paint over it.
                        For Each child As SdoShape In shape.GetAllChildShapeList
                            child.StandardDrawShape(child, sdArgs)
                        Next

                        'BKU[No82](start) text属性でTransparentならば
                        If ActiveItem.IsTextTransparent Then
                            ' Every pure white pixel becomes transparent, including any white
                            ' inside the shape, not only the background.
                            bmp.MakeTransparent(Drawing.Color.White)
                        End If
                        'BKU[No82](end)

                        bmp.Save(outPath)
                    End Using
                End Using
            End Using
        End Using

        bmp.Dispose()

        Return outPath
    End Function


    ''' <summary>
    ''' Draws text centred on a bitmap filled with backColor, saves it as name.bmp under
    ''' TemporaryFolderPath and returns the path. The bitmap keeps the width:height ratio of the
    ''' requested box and is sized so the measured text fits along its longer side.
    ''' </summary>
    Private Function CreateImageText(text As String, name As String, fontHeight As Double, width As Double, height As Double, fontColor As Drawing.Color, backColor As Drawing.Color, isTransparent As Boolean, isBold As Boolean) As String
        Dim outPath As String = Path.Combine(TemporaryFolderPath, name & ".bmp")

        Const dpi As Integer = 300

        Dim style As System.Drawing.FontStyle
        If isBold Then
            style = FontStyle.Bold
        Else
            style = FontStyle.Regular
        End If
        ' The font size is scaled by 300/96, so a height meant for 96 dpi renders at 300 dpi; the
        ' font family comes from _textStyle.
        Dim font As New Font(Me._textStyle, CSng(fontHeight * (dpi / 96)), style)
        Dim size As SizeF
        ' This scratch bitmap is used only to measure the text.
        Using bmp As Bitmap = New Bitmap(CInt(width * (dpi / 96)), CInt(height * (dpi / 96)))
            Using cgs As Graphics = Graphics.FromImage(bmp)
                size = cgs.MeasureString(text, font)
            End Using
        End Using

        Dim setWidth As Integer = 0
        Dim setHeight As Integer = 0
        ' For a 10 by 10 mark box and text measuring 40 by 25, width wins and the bitmap is 40 by
        ' 40. For a 36 by 18 length box and text measuring 90 by 30, it is 90 by 45. Results are
        ' converted to whole pixels.
        If size.Width < size.Height Then
            setHeight = size.Height
            setWidth = size.Height * width / height
        Else
            setWidth = size.Width
            setHeight = size.Width * height / width
        End If

        Using bmp As New Bitmap(setWidth, setHeight)
            Dim objfont As New SolidBrush(fontColor)
            ' These offsets centre the measured text within the larger bitmap.
            Dim posX As Double = (bmp.Width - size.Width) / 2
            Dim posY As Double = (bmp.Height - size.Height) / 2

            Using cgs As Graphics = Graphics.FromImage(bmp)
                cgs.Clear(backColor)
                cgs.PageUnit = GraphicsUnit.Pixel

                cgs.DrawString(text, font, objfont, New PointF(posX, posY))

                ' Every pixel matching backColor becomes transparent, so whatever is behind the
                ' image shows around the glyphs.
                If isTransparent Then
                    bmp.MakeTransparent(backColor)
                End If

                bmp.Save(outPath)
            End Using
            objfont.Dispose()
        End Using
        font.Dispose()

        Return outPath
    End Function

    ''' <summary>
    ''' Places an image of the first comment shape that has a TopMost shape, using that TopMost
    ''' shape, as a block reference in btrId and returns the reference id. If no comment qualifies,
    ''' nothing is added and a null id is returned.
    ''' </summary>
    Private Function AddTextEntityImage(btrId As ObjectId, location As Point3d, elevation As Decimal, locationHeight As Decimal, comments As List(Of Comment), name As String, layerId As ObjectId) As ObjectId
        Dim id As New ObjectId

        Dim shape As SdoShape = Nothing
        For Each cmt As Comment In comments
            If cmt.Shape IsNot Nothing AndAlso DirectCast(cmt.Shape, SdoShape).TopMost IsNot Nothing Then
                shape = DirectCast(cmt.Shape, SdoShape).TopMost
                Exit For
            End If
        Next

        If shape IsNot Nothing Then
            ' X is moved left by half the shape width to centre the image on location; Z is
            ' elevation plus locationHeight, converted from Decimal.
            Dim pt As New Point3d(location.X - shape.Width / 2, location.Y, CType(elevation + locationHeight, Double))

            Dim imgFile As String = CreateImage(shape, name)
            Using acBlkTblRec As BlockTableRecord = btrId.GetObject(OpenMode.ForWrite)
                Using acCurDb As Database = acBlkTblRec.Database
                    Using bt As BlockTable = acCurDb.BlockTableId.GetObject(OpenMode.ForWrite)
                        Dim btId As ObjectId
                        ' The block named name is built only once: a white four-corner face at Z
                        ' -1 lies under the image at the origin, both shape.Width by shape.Height.
                        ' Later calls with the same name reuse it, although CreateImage still
                        ' writes the file each time.
                        If bt.Has(name) = False Then
                            Using acBlkTblRec2 As New BlockTableRecord
                                acBlkTblRec2.Name = name
                                btId = bt.Add(acBlkTblRec2)

                                '画像の背景色を白とする場合
                                '背景画像に、白の長方形を描く

                                Dim backPt As New List(Of Point3d)
                                backPt.Add(New Point3d(0, 0, -1))
                                backPt.Add(New Point3d(0, shape.Height, -1))
                                backPt.Add(New Point3d(shape.Width, shape.Height, -1))
                                backPt.Add(New Point3d(shape.Width, 0, -1))
                                AddPolyFaceMesh(acCurDb, acBlkTblRec2, backPt, _backGroundTextLayerId, _whiteBackColor)
                                AddImage(btId, Point3d.Origin, imgFile, name, shape.Width, shape.Height, layerId)
                            End Using
                        Else
                            btId = bt.Item(name)
                        End If

                        ' As with the length labels, the reference is constructed with btrId and
                        ' then pointed at the image block btId.
                        Using br As New BlockReference(pt, btrId)
                            br.SetDatabaseDefaults(acCurDb)
                            id = acBlkTblRec.AppendEntity(br)

                            br.BlockTableRecord = btId

                            br.SetLayerId(layerId, True)
                        End Using
                    End Using
                End Using
            End Using
        End If

        Return id
    End Function


    ''' <summary>
    ''' Adds a raster image entity to btrId showing filePath, spanning width by height drawing units
    ''' from location. The image definition is stored in the image dictionary under name. If name is
    ''' already there nothing is added, so the first file registered under a name is the one shown.
    ''' </summary>
    Private Function AddImage(btrId As ObjectId, location As Point3d, filePath As String, name As String, width As Double, height As Double, layerId As ObjectId) As ObjectId
        Dim id As New ObjectId

        'BKU[No9](start) 印刷・PDFを白黒印刷にした場合、背景を白色にする
        Dim imgWidth As Integer = 0
        Dim imgHeight As Integer = 0
        ' The pixel size read from the file feeds the image description given to the definition
        ' below.
        Using bmp As Drawing.Image = Drawing.Image.FromFile(filePath)
            imgWidth = bmp.Width
            imgHeight = bmp.Height
        End Using
        'BKU[No9](end)

        Using acBlkTblRec As BlockTableRecord = btrId.GetObject(OpenMode.ForWrite)
            Using acCurDb As Database = acBlkTblRec.Database

                ' Gets the id of the drawing's image dictionary, creating the dictionary when it
                ' does not yet exist.
                Dim imgId As ObjectId = RasterImageDef.CreateImageDictionary(acCurDb)
                Using gDic As DBDictionary = imgId.GetObject(OpenMode.ForRead)
                    If gDic.Contains(name) = False Then
                        ' The dictionary is upgraded to write only when a new definition must be
                        ' added.
                        gDic.UpgradeOpen()

                        Using imgDef As New RasterImageDef
                            Dim rasterId As ObjectId = gDic.SetAt(name, imgDef)
                            imgDef.SourceFileName = String.Format(filePath)
                            imgDef.Load()

                            'BKU[No9](start) 印刷・PDFを白黒印刷にした場合、背景を白色にする
                            Using imageInfo As New GIRasterImageDesc(imgWidth, imgHeight, Units.Inch)
                                ' The description carries the bitmap's pixel width and height in
                                ' inch units.
                                imgDef.SetImage(imageInfo.UnmanagedObject, IntPtr.Zero, True)

                                Using raster As New RasterImage
                                    raster.SetDatabaseDefaults(acCurDb)
                                    acBlkTblRec.AppendEntity(raster)
                                    raster.ImageDefId = rasterId
                                    ' The U and V vectors set the drawn size directly, so the
                                    ' image spans exactly width by height whatever its pixel
                                    ' count; for example, a 43 by 43 pixel mark fills a 14 by 14
                                    ' square.
                                    raster.Orientation = New CoordinateSystem3d(location, New Vector3d(width, 0, 0), New Vector3d(0, height, 0))
                                    raster.DisplayOptions = ImageDisplayOptions.Show Or ImageDisplayOptions.ShowUnAligned
                                    ' Image transparency is enabled so pixels made transparent by
                                    ' MakeTransparent show what lies behind.
                                    raster.ImageTransparency = True

                                    raster.SetLayerId(layerId, True)
                                End Using
                            End Using
                            'BKU[No9](end)

                        End Using
                    End If
                End Using
            End Using
        End Using

        Return id

    End Function

#End Region


#End Region

End Class
