' Sizes the drawing control to a paper aspect ratio, opens drawing files, rebuilds or repositions
' the isometric content in the CAD database, and draws pipes with their size and length labels.
' Both RecreatePage and ChangePosition write entities into model space, refresh the database
' extents into _extents, and then run ChangeThema, ChangeVisible, ChangeTranspancy,
' TextLocationChange and SetTextSize in that order; OpenFile runs the same sequence and then
' SetView. AddPipe relies on GetPipeSectionVertexList, which splits a tube's outline into sections
' at crossings with pipes beneath it and at height changes. Label placement shares
' _pipeTextCheckPosList across AddPipe calls so that later labels avoid earlier ones.
Imports System.IO.Directory
Imports System.IO.File
Imports Belnedex
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports Belnedex.ExBook.EC
Imports Belnedex.Win.Drawing
Imports MultiLanguageUtility
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.GraphicsInterface
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports System.Math
Imports ST.Common
Imports VALVIRIO.SystemModule
Imports VALVIRIO.SystemDrawing.Common

Partial Public Class IsometricDrawingPage
    Implements IDisposable

#Region "Private Member Variables"

#Region "Excel Setting Values"

#End Region

#Region "View Options"

#End Region

#Region "その他"

#Region "出力の時に入る値TextStyleId"
    '文字スタイルID
#End Region

#End Region

#Region "(Arx)"

#End Region

#Region "Dispose Fields"

#End Region

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' 用紙サイズと縦横比に合わせて表示する
    ''' </summary>
    Public Sub SetPaperOrientationSize()

        '最大化した時に図面をドキュメントサイズに合わせる
        If ActiveItem IsNot Nothing AndAlso ActiveItem.OutputPreview Then
            'サイズを用紙サイズに保つための設定(StartBorder)
            Me.DrawingPage.Dock = DockStyle.None
            '左上部に表示させる
            Me.DrawingPage.Location = New Point(0, 0)

            '色を変えるのはサイズを把握するため
            Me.DrawingPage.Parent.BackColor = Color.Red

            '親のサイズから最大のサイズを考慮する
            Dim parentSizeW As Double = Me.DrawingPage.Parent.Width
            ' If the parent height is zero, parentLength becomes Infinity or NaN, the comparison
            ' below is false, and the else branch yields a zero height.
            Dim parentSizeH As Double = Me.DrawingPage.Parent.Height

            '親の縦横幅
            Dim parentLength As Double = parentSizeW / parentSizeH

            'SPG用紙の縦横幅設定
            Dim toPaperLength As Double = 0.0
            ' Both constants are width-to-height ratios for the page; only their comparison with
            ' the parent's ratio decides which side limits the size.
            If Me.ActiveItem.PaperOrientationKey = PaperOrientationKeys.Portrait Then
                '縦
                toPaperLength = 0.7555555555555555
            Else
                '横
                toPaperLength = 1.7301587301587302
            End If

            ' Example: a 1000x500 parent gives a ratio of 2.0, and landscape 1.7302 < 2.0, so
            ' height limits: Size(865, 500). A 600x800 parent gives 0.75, and portrait 0.7556 >=
            ' 0.75, so width limits: Size(600, 794).
            If toPaperLength >= parentLength Then
                ' The paper is relatively wider than the parent, so it takes the full parent width
                ' and its height follows from the ratio.
                Me.DrawingPage.Size = New Size(CInt(parentSizeW), CInt(parentSizeW / toPaperLength))
            Else
                ' The paper is relatively taller, so it takes the full parent height and its width
                ' follows from the ratio.
                Me.DrawingPage.Size = New Size(CInt(parentSizeH * toPaperLength), CInt(parentSizeH))
            End If
        Else
            '自由に伸びる
            Me.DrawingPage.Dock = DockStyle.Fill
        End If


        ' Runs in both branches, after the dock and size have changed, so zoom and orbit work on
        ' the final control size.
        ZoomChanged(Me.DrawingPage)

        ShapeOrbiting(Me.DrawingPage)

    End Sub


    ''' <summary>
    ''' 図面を開きます。
    ''' </summary>
    ''' <param name="fileName"></param>
    Public Sub OpenFile(fileName As String)

        ' DeleteImageFrame and LoadLayer then work on the database that this call has just loaded.
        Me.DrawingPage.FileOpen(fileName, False)

        Me.DeleteImageFrame(Me.DrawingPage.Database)

        'デフォルト表示ではモデル空間が表示されてしまう。
        Me.LoadLayer(Me.DrawingPage.Database)

        ' The same display-refresh order as RecreatePage and ChangePosition, so an opened file
        ' looks the same as a freshly built page.
        ChangeThema()

        'デフォルト表示に戻す
        ChangeVisible()
        ChangeTranspancy()

        TextLocationChange()
        'テキストを大きさ変更する
        SetTextSize()

        ' Only OpenFile resets the view afterwards; the rebuild methods keep the current view.
        SetView()

    End Sub

#End Region

#Region "Destructors"

    ''' <summary>Releases the resources used by the <see cref="VALVIRIO.SystemDrawing.Model.IsometricDrawingPage" /> instance.</summary>
    ''' <param name="disposing">If <c>true</c>, indicates that the <see cref="M:VALVIRIO.SystemDrawing.Model.IsometricDrawingPage.Dispose(System.Boolean)" /> method is called from <see cref="M:VALVIRIO.SystemDrawing.Model.IsometricDrawingPage.Dispose" />, otherwise from the finalizer.</param>
    Protected Overridable Sub Dispose(disposing As Boolean)

        ' The flag makes repeated calls no-ops. The cleanup runs whether or not disposing is True.
        If Not Me._isDisposed Then
            If Me.DrawingPage IsNot Nothing Then
                ' The page is closed before it is disposed.
                Me.DrawingPage.Close()
                Me.DrawingPage.Dispose()
            End If

            ' The Exists check avoids an exception when the folder was never created. Passing True
            ' deletes its contents recursively.
            If Directory.Exists(Me._TemporaryFolderPath) Then
                Directory.Delete(Me._TemporaryFolderPath, True)
            End If

            ' The flag is set only after cleanup; if Close or Delete throws, it stays False and a
            ' later Dispose call tries again.
            Me._isDisposed = True
        End If

    End Sub

    ''' <summary>Releases the resources used by the <see cref="VALVIRIO.SystemDrawing.Model.IsometricDrawingPage" /> instance.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Cleanup has already run, so the finalizer is suppressed to avoid a second pass.
        GC.SuppressFinalize(Me)
    End Sub

#End Region


#Region "注釈そのもの"

    ''' <summary>
    ''' 描画データ全体を作成
    ''' </summary>
    ''' <param name="db"></param>
    ''' <remarks></remarks>
    Private Sub RecreatePage(db As Database)

        'Isometric関連Layerの登録
        AddLayer(db)

        ' Objects are opened directly with GetObject for write, with no explicit transaction,
        ' unlike ChangePosition.
        Using bt As BlockTable = CType(db.BlockTableId.GetObject(OpenMode.kForWrite), BlockTable)
            ' The model-space ObjectId is what AddVerticalPipe receives; the opened record goes to
            ' AddIsometricPage.
            Dim id As ObjectId = bt.Item(BlockTableRecord.ModelSpace)
            Using btr As BlockTableRecord = CType(id.GetObject(OpenMode.kForWrite), BlockTableRecord)
                'ArxModule呼出し
                AddCommonParts(bt, ActiveItem.TubingSystem)

                ' Runs after AddCommonParts, so common parts added to the block table are already
                ' present when the isometric content is built.
                AddIsometricPage(bt, btr, ActiveItem.TubingSystem)

                ' Vertical pipes are drawn only when no single floor is selected.
                If Me.ActiveItem.Floor Is Nothing Then
                    AddVerticalPipe(id, ActiveItem.TubingSystem)
                End If

                '凡例作成
                CreateSystemDetailAndLegends(bt)

                ' UpdateExt(True) recomputes extents so that btr.Bounds includes the new entities.
                ' Bounds.Value throws if model space has no bounded entity.
                db.UpdateExt(True)
                Me._extents = btr.Bounds.Value
            End Using
        End Using

        'アイソメの表示を作成

        ChangeThema()
        'デフォルト表示に戻す
        ChangeVisible()
        ' The same display sequence as the other rebuild paths.
        ChangeTranspancy()

        TextLocationChange()
        'テキストを大きさ変更する
        SetTextSize()

    End Sub

    ''' <summary>
    ''' 位置変更
    ''' </summary>
    ''' <param name="db"></param>
    ''' <remarks></remarks>
    Private Sub ChangePosition(db As Database)

        '位置変更は最初の
        Using tran As Transaction = db.TransactionManager.StartTransaction
            ' Entities on the listed pipe, unit, text, component and legend-mark layers are erased
            ' inside one transaction. Entities on other layers stay, which is why AddCommonParts
            ' and CreateSystemDetailAndLegends are not called again below.
            Using table As BlockTable = DirectCast(tran.GetObject(db.BlockTableId, OpenMode.kForRead), BlockTable)
                Using btr As BlockTableRecord = DirectCast(tran.GetObject(table.Item(BlockTableRecord.ModelSpace), OpenMode.kForWrite), BlockTableRecord)

                    ' Each entity is opened for write, because erasing requires write mode.
                    For Each id As ObjectId In btr
                        Using ent As Entity = DirectCast(tran.GetObject(id, OpenMode.kForWrite), Entity)


                            ' Select Case compares the entity's layer ObjectId by equality with
                            ' each cached layer id.
                            Select Case ent.LayerId
                                Case _legendMarkPipingDiameterLayerId,
                                     _verticalPipeLayerId, _ouIuModelTextLayerId, _ouLayerId, _iuLayerId, _pipeLayerId, _pipeLengthTextLayerId,
                                     _branchLayerId, _legendMarkComponentModelLayerId,
                                     _headerLayerId, _mfsLayerId, _sfsLayerId, _pmvkitLayerId, _ballValveLayerId, _riserLayerId, _endCapLayerId, _ouIuModelMarkLayerId
                                    ent.Erase(True)

                            End Select
                        End Using
                    Next
                End Using
            End Using

            ' Without Commit, disposing the transaction would roll back every erase.
            tran.Commit()

        End Using

        ' The extents are refreshed on the page's own database, and a garbage collection follows
        ' before the pipes are re-added.
        Me.DrawingPage.Database.UpdateExt(True)

        System.GC.Collect()

        ' Here the block table is opened for read, while RecreatePage opens it for write; only
        ' model space is written.
        Using bt As BlockTable = CType(db.BlockTableId.GetObject(OpenMode.kForRead), BlockTable)
            Dim id As ObjectId = bt.Item(BlockTableRecord.ModelSpace)
            Using btr As BlockTableRecord = CType(id.GetObject(OpenMode.kForWrite), BlockTableRecord)
                'ArxModule呼出し
                AddIsometricPage(bt, btr, ActiveItem.TubingSystem)

                ' Same rule as RecreatePage: vertical pipes are added only when Floor is Nothing.
                If Me.ActiveItem.Floor Is Nothing Then
                    AddVerticalPipe(id, ActiveItem.TubingSystem)
                End If

                db.UpdateExt(True)
                ' _extents is recomputed after the re-add, so later view code sees the new bounds.
                Me._extents = btr.Bounds.Value
            End Using
        End Using

        'アイソメの表示を作成

        ChangeThema()
        'デフォルト表示に戻す
        ChangeVisible()
        ChangeTranspancy()

        TextLocationChange()
        'テキストを大きさ変更する
        SetTextSize()

    End Sub

    ''' <summary>
    ''' （管路の中で立ち上がる配管の垂直位置が異なる場合）配管線(垂直)の頂点情報を作成します。
    ''' </summary>
    ''' <param name="tb"></param>
    ''' <param name="elevation"></param>
    ''' <returns></returns>
    Private Function GetPipeSectionVertexList(tb As Tube, elevation As Decimal) As List(Of PipeSectionVertex)

        ' The list stays empty when the tube has no shape or fewer than 2 vertices; AddPipe then
        ' draws nothing.
        Dim resultList As New List(Of PipeSectionVertex)

        '頂点が複数必要な場合が多」（“立ち上がりの高さ”で分割必要な場合）
        If tb.Shape IsNot Nothing Then
            Dim shape As SdoShape = tb.Shape
            ' Every section after the first also starts with the last vertex of the previous one,
            ' so drawn pieces join end to end.
            If 2 <= shape.Vertexes.Count Then

                '初期化
                Dim newList As New PipeSectionVertex
                ' The first section is added before it is filled; it is filled through the
                ' reference newList.
                resultList.Add(newList)

                ' Vertex 0 opens the first section; each loop pass then handles the segment from
                ' beforeItem to vertex i.
                Dim beforeItem As PipeLineVertex = Me.GetPipeLineVertex(tb, 0, elevation)

                newList.Vertexes.Add(beforeItem)

                For i As Integer = 1 To shape.Vertexes.Count - 1
                    Dim perVertex As PipeLineVertex = Me.GetPipeLineVertex(tb, i, elevation)

                    '垂直同士の線分と線分を結ぶ線と他の線分がある場合

                    'beforeItemからperVertexの間にある線分には交点がある
                    Dim touchPoints As New SdoPointCollection
                    ' Only other tubes in the same collection, on the same layer, whose bounding
                    ' rectangles touch this shape are tested.
                    For Each otherTube As Tube In tb.OwnerCollection
                        If otherTube Is tb OrElse otherTube.Shape Is Nothing OrElse shape.LayerKey <> otherTube.Shape.LayerKey Then Continue For
                        If otherTube.Shape.RectRegion.IsContact(shape.RectRegion) Then

                            '前面にある
                            If shape.OwnerCollection.GetZOrderPosition(shape) > shape.OwnerCollection.GetZOrderPosition(otherTube.Shape) Then
                                For Each otherSdoLine As SdoLine In otherTube.Shape.GetAllLineList
                                    Dim touchPoint As SdoPoint = Nothing

                                    ' Exit For keeps at most one intersection per other tube for
                                    ' this segment.
                                    If (otherSdoLine.IntersectLine(New SdoLine(beforeItem.Location, perVertex.Location), touchPoint)) Then
                                        touchPoints.Add(touchPoint)
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    Next

                    '１つ手前の頂点と取得した交点の間を線分に分割
                    If 0 < touchPoints.Count Then
                        ' The crossings are sorted with the segment start as reference, so the
                        ' loop below cuts them in order along the segment.
                        touchPoints.Sort(beforeItem.Location)

                        ' Each crossing closes the current section at offset -5, adds a section
                        ' flagged IsIntersectionPoint from offset -5 to offset +5, and starts a
                        ' new plain section at +5. Example: one crossing on one segment yields
                        ' three sections.
                        For j As Integer = 0 To touchPoints.Count - 1
                            Dim touchPoint As SdoPoint = touchPoints.Item(j)
                            '線を切る
                            Dim before As SdoPoint = SdoTools.GetLineExtend(beforeItem.Location, touchPoint, -5)
                            Dim before3D As New PipeLineVertex(before, elevation)
                            newList.Vertexes.Add(before3D)

                            '前頂点を追加
                            '線を切った追加データを作成
                            newList = New PipeSectionVertex
                            newList.IsIntersectionPoint = True
                            '線分リストに追加
                            resultList.Add(newList)
                            newList.Vertexes.Add(before3D)

                            Dim after As SdoPoint = SdoTools.GetLineExtend(beforeItem.Location, touchPoint, 5)
                            ' beforeItem moves to the point after the crossing, so later offsets
                            ' and the height check below start from there.
                            beforeItem = New PipeLineVertex(after, elevation)
                            newList.Vertexes.Add(beforeItem)

                            '線を切った追加データを作成
                            newList = New PipeSectionVertex
                            '線分リストに追加
                            resultList.Add(newList)
                            newList.Vertexes.Add(beforeItem)

                        Next

                    End If

                    ' Check if height change
                    If beforeItem.Height <> perVertex.Height Then
                        ' A height change at the first segment simply extends the first section.
                        ' Otherwise the segment from beforeItem to perVertex gets its own section.
                        If i = 1 Then
                            newList.Vertexes.Add(perVertex)
                        Else
                            newList = New PipeSectionVertex
                            '線分リストに追加
                            resultList.Add(newList)
                            newList.Vertexes.Add(beforeItem)
                            '前頂点を追加
                            newList.Vertexes.Add(perVertex)
                        End If

                        'end vertex
                        If i < shape.Vertexes.Count - 1 Then
                            ' If vertices remain, a new section starts at perVertex, so the
                            ' height-change segment stays isolated from the level runs that
                            ' follow.
                            newList = New PipeSectionVertex
                            '線分リストに追加
                            resultList.Add(newList)
                            newList.Vertexes.Add(perVertex)
                            '前頂点を追加
                        End If
                    Else
                        ' At equal height the segment just extends the current section.
                        newList.Vertexes.Add(perVertex)
                    End If
                    beforeItem = perVertex
                Next
            End If

            ' Each section's geometric length (mm) is added to Length, divided by 1000 to get
            ' metres, and passed to ConvertValue.RoundUp with 2 digits. Example: 1234 mm becomes
            ' 1.234 before rounding.
            For Each sectionVertexItem As PipeSectionVertex In resultList
                '長さ
                sectionVertexItem.Length += sectionVertexItem.Vertexes.GetLength
                '単位変換mm to m
                sectionVertexItem.Length /= 1000D
                '四捨五入２
                sectionVertexItem.Length = ConvertValue.RoundUp(sectionVertexItem.Length, 2)
            Next
        End If

        Return resultList

    End Function

    ''' <summary>
    ''' 配管線(断面)の頂点（Index指定）を返します。
    ''' </summary>
    ''' <param name="tb"></param>
    ''' <param name="index"></param>
    Private Function GetPipeLineVertex(tb As Tube, index As Integer, elevation As Decimal) As PipeLineVertex

        ' index must be within shape.Vertexes; no range check is made here.
        Dim sdoPoint As SdoPoint = tb.Shape.Vertexes.Item(index)

        Return New PipeLineVertex(sdoPoint, elevation)

    End Function

    ''' <summary>
    ''' 配管線、垂直配管線を図面に追加する
    ''' </summary>
    ''' <param name="id">追加する図面エンティティ（BlockTableRecord)</param>
    ''' <param name="ts"></param>
    ''' <param name="floor"></param>
    ''' <param name="tb">追加する配管</param>
    ''' <remarks></remarks>
    Private Sub AddPipe(id As ObjectId, ts As TubingSystem, floor As Floor, tb As Tube)
        '基準階との高低差
        Dim installationHeight As Decimal
        ' The same elevation value is given to every vertex built for this tube.
        Dim elevation As Decimal

        installationHeight = InstallationHeightFromLowestFloor(ts, floor, 0)
        elevation = installationHeight

        '分岐点により線分化する垂直位置調整した位置にある配管線(垂直)の頂点情報を作成します。
        Dim pipeSectionVertexList As List(Of PipeSectionVertex) = Me.GetPipeSectionVertexList(tb, elevation)
        ' No sections means no geometry and no labels for this tube.
        If pipeSectionVertexList.Count = 0 Then
            Return
        Else
            ' largestLine tracks the longest drawn piece; the labels are anchored along it.
            Dim lineId As New ObjectId
            Dim largestLine As New ObjectId
            Dim largestLength As Double = 0

            For lineIndex As Integer = 0 To pipeSectionVertexList.Count - 1
                Dim vertexItem As PipeSectionVertex = pipeSectionVertexList.Item(lineIndex)
                ' beforePt is only read from i = 1 onward, so its default value never reaches a
                ' drawn entity.
                Dim beforePt As New Point3d
                For i As Integer = 0 To vertexItem.Vertexes.Count - 1
                    Dim pt3 As PipeLineVertex = vertexItem.Vertexes.Item(i)
                    ' The Z coordinate comes from the vertex Height.
                    Dim pt As Point3d = SdoPointToPoint3d(pt3.Location, CDbl(pt3.Height))

                    If i > 0 Then
                        If vertexItem.IsIntersectionPoint Then
                            ' Intersection sections are drawn as arcs, whose Length is read back.
                            ' Plain sections go through AddLine and are read back as Polyline3d.
                            lineId = AddArc(id, beforePt, pt, _pipeLayerId)
                            Dim arcLength As Double = 0

                            Using arcEntity As Arc = DirectCast(lineId.GetObject(OpenMode.kForRead), Arc)
                                arcLength = arcEntity.Length
                            End Using

                            ' A strictly greater comparison keeps the first piece when lengths
                            ' tie.
                            If arcLength > largestLength Then
                                largestLine = lineId
                                largestLength = arcLength
                            End If
                        Else

                            lineId = AddLine(id, beforePt, pt, _pipeLayerId, Me._pipeLineColor)
                            Dim lineLength As Double = 0

                            Using polyline As Teigha.DatabaseServices.Polyline3d = DirectCast(lineId.GetObject(OpenMode.kForRead), Teigha.DatabaseServices.Polyline3d)
                                lineLength = polyline.Length
                            End Using

                            If lineLength > largestLength Then
                                largestLine = lineId
                                largestLength = lineLength
                            End If
                        End If
                    End If

                    beforePt = pt
                Next
            Next

            'テキストの挿入処理

            If tb.SizeText IsNot Nothing AndAlso Decimal.Compare(tb.Length, 0.0D) <> 0 Then
                'タグデータの取得
                Dim sdoText As SdoTextShape = tb.SizeText.Shape

                ' Labels are produced only when the tube has size text with a shape and a nonzero
                ' Length. The first candidate position is computed without a step fraction.
                If sdoText IsNot Nothing Then
                    'テキスト サイズ
                    Dim textSize As New SdoSize(sdoText.Width, sdoText.Height)

                    Dim halfTextWidth As Double = sdoText.Width / 2

                    '挿入される位置のテキストがかぶって見にくくなるのを防ぐ処理
                    Dim sample As Point3d = GetLineTypeTextLocationOfAlongLine(largestLine, 5, textSize, -halfTextWidth, sdoText.Angle)
                    Dim pipeLengthtext As String = ""
                    ' The text is the tube length converted to display units; the equivalent
                    ' length is appended in parentheses only when that option is on and the value
                    ' is positive.
                    pipeLengthtext = ActiveItem.TubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, tb.Length, False, False)
                    If Me._showEquivalentsLength AndAlso 0D < tb.EquivalentLength Then
                        pipeLengthtext &= String.Format("({0})", ActiveItem.TubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, tb.EquivalentLength, False, False))
                    End If

                    ' Fractions along the longest piece, tried in this order: 0.45 down to 0.1,
                    ' then 0.55 up to 0.9, then 0.5.
                    Dim stepLength() As Double = {0.45, 0.4, 0.35, 0.3, 0.25, 0.2, 0.15, 0.1, 0.55, 0.6, 0.65, 0.7, 0.75, 0.8, 0.85, 0.9, 0.5}

                    Dim beforeTextPos As Point3d = sample
                    For i As Integer = 0 To stepLength.Count - 1
                        Dim isGoodText As Boolean = True
                        For Each checkPos As Point3d In Me._pipeTextCheckPosList
                            ' A candidate is rejected when any earlier label lies within 35 in X
                            ' and 15 in both Y and Z. Example: an earlier label at (100,50,0) and
                            ' a candidate at (120,60,0) give dx 20, dy 10, dz 0, so the candidate
                            ' is rejected.
                            If 15 > Abs(beforeTextPos.Y - checkPos.Y) AndAlso
                               35 > Abs(beforeTextPos.X - checkPos.X) AndAlso
                               15 > Abs(beforeTextPos.Z - checkPos.Z) Then
                                isGoodText = False
                                Exit For
                            End If
                        Next

                        If isGoodText Then
                            ' If no candidate passes, sample keeps the first position. Either way
                            ' it is recorded in _pipeTextCheckPosList, which is shared across
                            ' AddPipe calls, so later tubes steer away from it.
                            sample = beforeTextPos
                            'OKの位置が取得できた
                            Exit For
                        End If
                        ' The next candidate is computed after the check, so the fraction at index
                        ' i is tested on the following pass.
                        beforeTextPos = GetLineTypeTextLocationOfAlongLine(largestLine, 5, textSize, -halfTextWidth, sdoText.Angle, stepLength(i))
                    Next

                    '配管長さテキスト候補登録
                    Me._pipeTextCheckPosList.Add(sample)

                    Dim pipeSizetext As String
                    pipeSizetext = GetTubingSizeMergedText(tb)
                    Dim legendMarkSizeTextId As New ObjectId

                    ' In output mode with full model numbers, the size legend sits exactly at
                    ' sample; otherwise it is shifted by _legendVector.
                    If _isOutput AndAlso ActiveItem.ModelNumberLegendOptions = LegendOptionKeys.FullModelNumbers Then
                        '配管口径モデル番号登録
                        legendMarkSizeTextId = AddLegendMark(id, sample, pipeSizetext, tb.ObjectType, _legendMarkPipingDiameterLayerId)
                    Else
                        legendMarkSizeTextId = AddLegendMark(id, sample + _legendVector, pipeSizetext, tb.ObjectType, _legendMarkPipingDiameterLayerId)
                    End If

                    Dim pipeLenghtTextLocation As New Point3d
                    Dim pipeLengthPin As SdoShapePinTypes = sdoText.PinType
                    If _isOutput AndAlso ActiveItem.ModelNumberLegendOptions = LegendOptionKeys.FullModelNumbers Then
                        Dim legendMarkSizeTextWidth As Double = 0

                        ' The legend block's width is measured so the length text can be placed
                        ' beside it.
                        Using br As BlockReference = TryCast(legendMarkSizeTextId.GetObject(OpenMode.kForRead), BlockReference)
                            Dim legendMarkSizeTextExtents As Extents3d = br.Bounds.Value
                            legendMarkSizeTextWidth = legendMarkSizeTextExtents.MaxPoint.X - legendMarkSizeTextExtents.MinPoint.X
                        End Using

                        ' Face-camera labels go half the legend width plus 5 to the right;
                        ' floor-plane labels go 5 up in Y. For any other option value the location
                        ' stays at the origin.
                        If ActiveItem.TextOrientationOptions = TextOrientationOptionKeys.LabelsFaceCamera Then
                            pipeLenghtTextLocation = New Point3d(sample.X + (legendMarkSizeTextWidth / 2) + 5, sample.Y, sample.Z)
                        ElseIf ActiveItem.TextOrientationOptions = TextOrientationOptionKeys.LabelsOnFloorPlane Then
                            pipeLenghtTextLocation = New Point3d(sample.X, sample.Y + 5, sample.Z)
                        End If

                        ' In this mode the pin is forced to CenterTop, overriding the size text's
                        ' own pin.
                        pipeLengthPin = SdoShapePinTypes.CenterTop
                    Else
                        ' Otherwise the length text sits 20 units right of sample and keeps
                        ' sdoText's pin type.
                        pipeLenghtTextLocation = New Point3d(sample.X + 20, sample.Y, sample.Z)
                    End If

                    ' Output mode writes real MText. On screen the text is rendered to an image
                    ' and inserted as a block.
                    If _isOutput Then
                        '管長さ
                        AddMText(id, pipeLenghtTextLocation, pipeLengthtext, _defaultTextFontHeight, _pipeLengthtextColor, _textStyleId, _pipeLengthTextLayerId, 0, pipeLengthPin)
                    Else

                        '管長さ
                        Dim imageName As String = "TubeLength" & tb.Key.ToString

                        '幅と高さの設定
                        Dim width As Double = pipeLengthtext.Length * 6
                        ' The image box is 6 units per character by 18. Example: "12.5 m" has 6
                        ' characters, giving a width of 36.
                        Dim height As Double = 18

                        Dim OutImagePath As String
                        OutImagePath = CreateImageText(pipeLengthtext, imageName, _defaultTextFontHeight, width, height, Color.Black, Color.White, True, False)

                        Using btr As BlockTableRecord = DirectCast(id.GetObject(OpenMode.kForWrite), BlockTableRecord)
                            Using db As Database = btr.Database
                                Using bt As BlockTable = DirectCast(db.BlockTableId.GetObject(OpenMode.kForWrite), BlockTable)

                                    Dim imageId As ObjectId
                                    ' The image block is named per tube key and reused if it
                                    ' already exists. The image file is still created on every
                                    ' call, but an existing block keeps its first image.
                                    If bt.Has(imageName) Then
                                        imageId = bt(imageName)
                                    Else
                                        Using btr1 As New BlockTableRecord
                                            btr1.Name = imageName
                                            imageId = bt.Add(btr1)
                                            'イメージを追加
                                            AddImage(imageId, Point3d.Origin, OutImagePath, imageName, width, height, _pipeLengthTextLayerId)
                                        End Using

                                    End If

                                    ' The reference is appended to model space and then pointed at
                                    ' the image block, and placed on the pipe-length layer.
                                    Using blockRef As New BlockReference(pipeLenghtTextLocation, id)
                                        blockRef.SetDatabaseDefaults(db)
                                        btr.AppendEntity(blockRef)
                                        blockRef.BlockTableRecord = imageId
                                        blockRef.SetLayerId(_pipeLengthTextLayerId, True)

                                    End Using
                                End Using
                            End Using
                        End Using

                    End If


                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns a line type text's tubing size merged text.
    ''' </summary>
    Public Function GetTubingSizeMergedText(tb As Tube) As String
        ' The texts are joined with spaces: liquid, discharge, gas for 3-way tubes; liquid, gas
        ' otherwise.
        Dim tubingSizeMergedText As String
        Dim gasPipeSizeText As String = ""
        Dim liquidPipeSizeText As String = ""
        Dim dischargePipeSizeText As String = ""

        'Gas
        gasPipeSizeText = FixedDatas.GetPipeDiameterText(ActiveItem.TubingSystem.Document, tb.GetPipeSize().Gaz, False)

        'Liquid
        liquidPipeSizeText = FixedDatas.GetPipeDiameterText(ActiveItem.TubingSystem.Document, tb.GetPipeSize().Liquid, False)

        'Discharge
        dischargePipeSizeText = FixedDatas.GetPipeDiameterText(ActiveItem.TubingSystem.Document, tb.GetPipeSize().Discharge, False)

        '3Way
        If tb.Type = TubeTypes._3Way Then
            tubingSizeMergedText = liquidPipeSizeText & " " & dischargePipeSizeText & " " & gasPipeSizeText
        Else
            tubingSizeMergedText = liquidPipeSizeText & " " & gasPipeSizeText
        End If

        Return tubingSizeMergedText

    End Function

    ''' <summary>
    ''' Creates a text style from the given parameters and returns its new ObjectId.
    ''' </summary>
    Private Function AddTextStyle(ByVal pDb As Database, ByVal styleName As String, ByVal textSize As Double, _
    ByVal xScale As Double, ByVal priorSize As Double, _
    ByVal obliquing As Double, ByVal fileName As String, _
    ByVal isShapeFile As Boolean, ByVal ttFaceName As String, _
    ByVal bold As Boolean, ByVal italic As Boolean, _
    ByVal charset As Integer, ByVal pitchAndFamily As Integer) As ObjectId

        Dim retStyleId As ObjectId = ObjectId.Null
        Using tStyleTbl As TextStyleTable = pDb.TextStyleTableId.GetObject(OpenMode.kForWrite)
            Using tStyleTblRec As New TextStyleTableRecord()
                tStyleTblRec.Name = styleName
                tStyleTblRec.IsShapeFile = isShapeFile
                ' The record is added to the table before its properties are set, so the values
                ' below are written to the database-resident record.
                retStyleId = tStyleTbl.Add(tStyleTblRec)
                tStyleTblRec.TextSize = textSize
                tStyleTblRec.XScale = xScale
                tStyleTblRec.PriorSize = priorSize
                tStyleTblRec.ObliquingAngle = obliquing
                tStyleTblRec.FileName = fileName
                If isShapeFile Then
                    ' For shape files the priorSize argument is overwritten with a fixed 22.45.
                    tStyleTblRec.PriorSize = 22.45
                End If
                ' A TrueType font descriptor is set only when a face name is given; otherwise only
                ' FileName defines the font.
                If Not String.IsNullOrEmpty(ttFaceName) Then
                    tStyleTblRec.Font = New FontDescriptor(ttFaceName, bold, italic, charset, pitchAndFamily)
                End If
            End Using
        End Using

        Return retStyleId

    End Function

#End Region

End Class
