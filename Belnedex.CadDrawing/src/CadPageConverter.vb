' Converts entities from a Teigha CAD drawing database into shapes on an SdoPage, and selects
' which model-space entities to convert. GetAllEntityInfoDictionary walks model space and groups
' the entities that pass CheckSearchEntity by layer name. ConvertShapes opens each selected entity
' and hands it to EntityToShapes, which picks a per-type converter; each converter then calls
' EntityToShape and LineWidthToShapes to resolve line type, colour and width. The finished shapes
' are offset, copied onto the page and recorded in an undo buffer. Option Compare Text makes the
' "BYBLOCK"/"BYLAYER" and layer "0" string tests below case-insensitive.
Option Compare Text

Imports System.Runtime.InteropServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Belnedex.DrawingObjects

''' <summary>
''' Stateful module: TempBlockRefId is shared by every converter, and ConvertShapes sets it to Null
''' at both its start and its end.
''' </summary>
Public Module CadPageConverter

    ''' <summary>
    ''' ellipseの弧を折れ線で表現する際の線分の長さのデフォルト値
    ''' </summary>
    Public Const DefaultEllipseArcLineLength As Double = 10#

    ''' <summary>
    ''' カラーがByLayerを示す場合の文字列
    ''' </summary>
    Public Const ByLayerText As String = "BYLAYER"

    ''' <summary>
    ''' カラーがByBlockを示す場合の文字列
    ''' </summary>
    Public Const ByBlockText As String = "BYBLOCK"

    ''' <summary>
    ''' カラーがByBlockの場合にByを示すレイヤキー
    ''' </summary>
    Public Const ByBlockLayerText As String = "0"

    ''' <summary>
    ''' Block reference consulted when an entity's line type, colour or weight is ByBlock, or
    ''' ByLayer on layer "0". While it is Null, those properties resolve from the entity and its own
    ''' layer.
    ''' </summary>
    Private TempBlockRefId As ObjectId = ObjectId.Null

    ''' <summary>
    ''' 検索対象とするTeigha Entityの種類
    ''' </summary>
    Public Enum TeighaEntityTypes
        ''' <summary>
        ''' Each value maps to exactly one Teigha class in ConvertTeighaEntityTypeToType; a value
        ''' added here also needs a case there, or it is silently ignored as a filter.
        ''' </summary>
        Line = 0
        Polyline = 1
        Polyline2d = 2
        Circle = 3
        Arc = 4
        Ellipse = 5
    End Enum

    ''' <summary>
    ''' Teigha Entityを図形に変換する
    ''' </summary>
    ''' <param name="destPage">変換先ページ</param>
    ''' <param name="entityInfos">変換するEntityの情報</param>
    ''' <param name="insertionPoint">変換後プロットを配置する位置</param>
    ''' <param name="cadLeftDownPt">CAD座標左下</param>
    ''' <param name="ellipseArcLineLength">楕円の弧を折れ線表現する時の線分の長さ</param>
    ''' <returns>処理結果</returns>
    ''' <version>1.0.0</version>
    Public Function ConvertShapes(destPage As SdoPage,
                                  entityInfos As IEnumerable(Of CadEntityInfo),
                                  insertionPoint As SdoPoint,
                                  Optional cadLeftDownPt As SdoPoint = Nothing,
                                  Optional ellipseArcLineLength As Double = DefaultEllipseArcLineLength) As Boolean

        ' layerList holds only the layers this call creates, so the undo buffer records just
        ' those; layers that already exist on the page are reused and are not recorded.
        Dim layerList As New List(Of SdoLayer)
        Dim shapeList As New List(Of SdoShape)
        TempBlockRefId = ObjectId.Null

        Dim layerObj As SdoLayer
        ' Converters build shapes in this collection bound to destPage; they reach the page itself
        ' only through AddShapesCopy further down.
        Dim shapes As New SdoShapeCollection(destPage)
        For Each entInfo In entityInfos
            Dim entId As ObjectId = entInfo.ObjectId
            Using entityObj = DirectCast(entId.GetObject(OpenMode.ForRead), Entity)
                ' Layers are matched by entity layer name. ItemOfText is used first so that
                ' repeated entities on one layer share a single SdoLayer.
                layerObj = destPage.Layers.ItemOfText(entityObj.Layer)
                If layerObj Is Nothing Then
                    layerObj = destPage.Layers.Add(entityObj.Layer)
                    layerList.Add(layerObj)
                End If
                entId = entityObj.LayerId
                Using layerRecord As LayerTableRecord = entId.GetObject(OpenMode.ForRead)
                    layerObj.DrawColor = System.Drawing.Color.Empty
                End Using
                ' Converted shapes are still in CAD coordinates here; they are moved only after
                ' every entity has been processed.
                shapeList.AddRange(EntityToShapes(entityObj, layerObj, shapes, ellipseArcLineLength))
            End Using
        Next

        ' 変換後プロットを配置する位置から挿入位置を算出
        Dim targetInsertionPoint As New SdoPoint(insertionPoint.X, insertionPoint.Y)
        ' The offset is insertionPoint minus cadLeftDownPt, so the drawing's lower-left corner
        ' lands on insertionPoint. Example: insertion (200,100) and lower-left (50,20) move every
        ' shape by (150,80). A zero lower-left point means the shapes move by insertionPoint
        ' unchanged.
        If Not cadLeftDownPt.IsZero Then
            targetInsertionPoint.Offset(-cadLeftDownPt.X, -cadLeftDownPt.Y)
        End If

        ' Refresh runs after each move so the shape's derived geometry matches its new position
        ' before it is copied.
        For Each shapeObj In shapeList
            shapeObj.MoveOffset(targetInsertionPoint.X, targetInsertionPoint.Y)
            shapeObj.Refresh()
        Next

        If shapeList.Count > 0 Then
            ' shapeList is replaced by the copies that now live on the page, so the undo entries
            ' below refer to page shapes rather than the temporary ones.
            shapeList = destPage.Shapes.AddShapesCopy(shapeList, Nothing, Nothing)

            ' アンドゥーバッファ作成
            Dim undoBuff As SdoUndoBuffer = destPage.UndoBuffers.Create()
            If undoBuff IsNot Nothing Then
                For Each layerItem In layerList
                    undoBuff.AddLayer(SdoUndoActionTypes.Add, layerItem)
                Next
                ' Only shapes with ParentShapeKey -1, the top-level ones, get their own undo
                ' entry; child shapes are left out of this loop.
                For Each shape In shapeList
                    If shape.ParentShapeKey = -1 Then
                        undoBuff.AddShape(SdoUndoActionTypes.Add, shape.Key, True, False)
                    End If
                Next
                ' The buffer is registered only when it holds at least one action, so a conversion
                ' that adds nothing leaves the undo history untouched.
                If undoBuff.Count <> 0 Then
                    destPage.UndoBuffers.Add(undoBuff)
                End If
            End If
        End If

        ' True is returned whenever the method runs to completion, including when no entity
        ' produced a shape.
        ConvertShapes = True

        TempBlockRefId = ObjectId.Null
    End Function

    ''' <summary>
    ''' 図面要素の情報をレイヤごとに取得する
    ''' </summary>
    ''' <param name="pageData">CAD図面ページデータ</param>
    ''' <returns>EntityInfoのディクショナリ</returns>
    ''' <version>1.0.0</version>
    Public Function GetAllEntityInfoDictionary(pageData As CadPageData,
                                               Optional ByRef otherThanEntityDic As Dictionary(Of String, IList(Of CadEntityInfo)) = Nothing) As Dictionary(Of String, IList(Of CadEntityInfo))
        ' No area, no overlap mode and no type filter, so every visible, non-erased model-space
        ' entity with bounds is returned.
        Return GetAllEntityInfoDictionary(pageData, Nothing, False, Nothing, otherThanEntityDic)
    End Function

    ''' <summary>
    ''' 図面要素の情報をレイヤごとに取得する
    ''' </summary>
    ''' <param name="pageData">CAD図面ページデータ</param>
    ''' <returns>EntityInfoのディクショナリ</returns>
    ''' <version>1.0.0</version>
    Public Function GetAllEntityInfoDictionary(pageData As CadPageData,
                                               rect As SdoRectRegion,
                                               isOverlap As Boolean,
                                               entityTypes As IEnumerable(Of TeighaEntityTypes),
                                               Optional ByRef otherThanEntityDic As Dictionary(Of String, IList(Of CadEntityInfo)) = Nothing) As Dictionary(Of String, IList(Of CadEntityInfo))

        ' Keys are layer names; each value lists the entities of that layer in model-space order.
        Dim entityDic = New Dictionary(Of String, IList(Of CadEntityInfo))
        ' 検索対象の型のリスト
        Dim searchEntityTypes As List(Of Type) = Nothing
        ' A Nothing type list disables type filtering. An empty list does not: it is passed
        ' through and then rejects every entity.
        If entityTypes IsNot Nothing Then
            searchEntityTypes = GetTeighaEntityTypeList(entityTypes)
        End If

        ' Only the model-space block table record is scanned; entities in paper-space layouts or
        ' inside block definitions are not visited.
        Using blockTableObj = DirectCast(pageData.Database.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            Using modelSpaceRec = DirectCast(blockTableObj(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForRead), BlockTableRecord)
                If modelSpaceRec IsNot Nothing Then
                    For Each item In modelSpaceRec
                        Using ent = TryCast(item.GetObject(OpenMode.ForRead), Entity)
                            If ent IsNot Nothing Then
                                ' 図形を囲む矩形が取得でき、消去状態でない場合
                                If ent.Bounds.HasValue AndAlso Not ent.IsErased Then
                                    ' Entities without bounds, and erased ones, appear in neither
                                    ' dictionary. Only entities that fail CheckSearchEntity go to
                                    ' otherThanEntityDic.
                                    If CheckSearchEntity(ent, rect, isOverlap, searchEntityTypes) Then
                                        ' The layer's list is created on first use, so layers with
                                        ' no matching entity have no key in the result.
                                        If Not entityDic.ContainsKey(ent.Layer) Then
                                            entityDic.Add(ent.Layer, New List(Of CadEntityInfo))
                                        End If
                                        entityDic(ent.Layer).Add(New CadEntityInfo(item))
                                    Else
                                        ' The caller opts in to collecting rejected entities by
                                        ' passing a dictionary; with Nothing they are simply
                                        ' dropped.
                                        If otherThanEntityDic IsNot Nothing Then
                                            If Not otherThanEntityDic.ContainsKey(ent.Layer) Then
                                                otherThanEntityDic.Add(ent.Layer, New List(Of CadEntityInfo))
                                            End If
                                            otherThanEntityDic(ent.Layer).Add(New CadEntityInfo(item))
                                        End If
                                    End If
                                End If
                            End If
                        End Using
                    Next
                End If
            End Using
        End Using
        Return entityDic
    End Function

    ''' <summary>
    ''' 検索対象とする図面要素であるかを返す
    ''' </summary>
    ''' <version>1.0.0</version>
    Private Function CheckSearchEntity(targetEntity As Entity,
                                       rect As SdoRectRegion,
                                       isOverlap As Boolean,
                                       searchEntityTypes As List(Of Type)) As Boolean
        ' The match is on the exact runtime type from GetType, so subclasses of a listed Teigha
        ' class are not accepted.
        If searchEntityTypes IsNot Nothing Then
            ' 検索対象の型でない場合は対象外とする
            If searchEntityTypes.Contains(targetEntity.GetType) = False Then
                Return False
            End If
        End If

        ' Entities on frozen, hidden or switched-off layers are always rejected, whatever the area
        ' or type filter says.
        Using layerRecord As LayerTableRecord = targetEntity.LayerId.GetObject(OpenMode.ForRead)
            If layerRecord.IsFrozen OrElse
               layerRecord.IsHidden OrElse
               layerRecord.IsOff Then
                Return False
            End If
        End Using

        ' An empty rect means no spatial filter; otherwise the entity's bounding box becomes an
        ' SdoRectRegion from its min and max corners.
        If rect.IsEmpty = False Then
            Dim rectMinPoint = targetEntity.Bounds.Value.MinPoint()
            Dim rectMaxPoint = targetEntity.Bounds.Value.MaxPoint()
            Dim entRect As New SdoRectRegion(rectMinPoint.X, rectMinPoint.Y,
                                             rectMaxPoint.X, rectMaxPoint.Y)
            ' With isOverlap False, every corner of the entity's box must lie in rect (full
            ' containment). With isOverlap True, the test is delegated to SdoTools.RectInRect.
            If isOverlap = False AndAlso Not RectContainsRect(rect, entRect) Then
                Return False
            ElseIf isOverlap AndAlso Not SdoTools.RectInRect(rect, entRect) Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Teigha Entityの型リストを作成する
    ''' </summary>
    ''' <version>1.0.0</version>
    Private Function GetTeighaEntityTypeList(teighaEntityTypes As IEnumerable(Of TeighaEntityTypes)) As List(Of Type)
        ' Enum values are translated to Teigha types; duplicates and unmapped values (Nothing) are
        ' skipped, so the list holds each type at most once.
        Dim entityTypes As New List(Of Type)
        For Each entityType In teighaEntityTypes
            Dim t As Type = ConvertTeighaEntityTypeToType(entityType)
            If t IsNot Nothing AndAlso Not entityTypes.Contains(t) Then
                entityTypes.Add(t)
            End If
        Next
        Return entityTypes
    End Function

    ''' <summary>
    ''' Teigha Entityの型に変換する
    ''' </summary>
    ''' <version>1.0.0</version>
    Private Function ConvertTeighaEntityTypeToType(teighaEntityType As TeighaEntityTypes) As Type
        ' Any value outside the six defined members returns Nothing, which GetTeighaEntityTypeList
        ' drops.
        Select Case teighaEntityType
            Case TeighaEntityTypes.Line
                Return GetType(Line)
            Case TeighaEntityTypes.Polyline
                Return GetType(Polyline)
            Case TeighaEntityTypes.Polyline2d
                Return GetType(Polyline2d)
            Case TeighaEntityTypes.Circle
                Return GetType(Circle)
            Case TeighaEntityTypes.Arc
                Return GetType(Arc)
            Case TeighaEntityTypes.Ellipse
                Return GetType(Ellipse)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' 矩形SdoRectRegionに矩形SdoRectRegionが含まれているかを返す
    ''' </summary>
    ''' <param name="rf1">矩形SdoRectRegion</param>
    ''' <param name="rf2">矩形SdoRectRegion</param>
    ''' <returns>処理結果</returns>
    ''' <version>1.0.0</version>
    Private Function RectContainsRect(rf1 As SdoRectRegion, rf2 As SdoRectRegion) As Boolean
        ' Tests all four corners of rf2 against rf1 with SdoTools.PointInRect and returns False at
        ' the first corner outside, so the result is True only when all four pass.
        If Not SdoTools.PointInRect(rf1, rf2.X1, rf2.Y1) Then
            Return False
        End If
        If Not SdoTools.PointInRect(rf1, rf2.X1, rf2.Y2) Then
            Return False
        End If
        If Not SdoTools.PointInRect(rf1, rf2.X2, rf2.Y2) Then
            Return False
        End If
        If Not SdoTools.PointInRect(rf1, rf2.X2, rf2.Y1) Then
            Return False
        End If
        Return True
    End Function

#Region "AutoCad Entity → 図形 変換処理"
    ''' <summary>
    ''' AutoCadのDBObjectを図形オブジェクトに変換する
    ''' </summary>
    Private Function EntityToShapes(item As Entity,
                                    layerObj As SdoLayer,
                                    shapes As SdoShapeCollection,
                                    ellipseArcLineLength As Double) As List(Of SdoShape)
        Dim retShapes As New List(Of SdoShape)
        Dim typeObj As Type = item.GetType
        Dim shapeObj As SdoShape = Nothing
        ' The Select compares exact Type objects. Entity types not listed here (text, hatches,
        ' block references and others) produce an empty list and are skipped without error.
        Select Case typeObj
            Case GetType(Line)
                shapeObj = LineToLine(DirectCast(item, Line), layerObj, shapes)
                If Not shapeObj Is Nothing Then retShapes.Add(shapeObj)
            Case GetType(Polyline)
                ' Polylines may yield several shapes, because arc segments are split out; see
                ' PolylineToShapes.
                retShapes.AddRange(PolylineToShapes(DirectCast(item, Polyline), layerObj, shapes, ellipseArcLineLength))
                If Not shapeObj Is Nothing Then retShapes.Add(shapeObj)
            Case GetType(Polyline2d)
                retShapes.AddRange(Polyline2dToShapes(DirectCast(item, Polyline2d), layerObj, shapes, ellipseArcLineLength))
                If Not shapeObj Is Nothing Then retShapes.Add(shapeObj)
            Case GetType(Circle)
                shapeObj = CircleToCircle(DirectCast(item, Circle), layerObj, shapes)
                If Not shapeObj Is Nothing Then retShapes.Add(shapeObj)
            Case GetType(Arc)
                shapeObj = ArcToArc(DirectCast(item, Arc), layerObj, shapes)
                If Not shapeObj Is Nothing Then retShapes.Add(shapeObj)
            Case GetType(Ellipse)
                ' Closed ellipses map to a native ellipse shape; open ones, which are elliptical
                ' arcs, are approximated by a polyline with segments of about
                ' ellipseArcLineLength.
                If DirectCast(item, Ellipse).Closed Then
                    shapeObj = EllipseToEllipse(DirectCast(item, Ellipse), layerObj, shapes)
                    If Not shapeObj Is Nothing Then retShapes.Add(shapeObj)
                Else
                    shapeObj = EllipseArcToPolyline(DirectCast(item, Ellipse), layerObj, shapes, ellipseArcLineLength)
                    If Not shapeObj Is Nothing Then retShapes.Add(shapeObj)
                End If
        End Select
        Return retShapes
    End Function

    ''' <summary>
    ''' Line変換処理
    ''' </summary>
    Private Function LineToLine(item As Line, layerObj As SdoLayer, shapes As SdoShapeCollection) As SdoLineShape
        ' Endpoints are taken in CAD coordinates through CadPageData.ToSdoPoint; the caller shifts
        ' them to page position later.
        Dim shapeObj As SdoLineShape = shapes.AddLine(CadPageData.ToSdoPoint(item.StartPoint),
                                                      CadPageData.ToSdoPoint(item.EndPoint),
                                                      layerObj.Key)
        EntityToShape(item, shapeObj)
        LineWidthToShapes(item, shapeObj)
        shapeObj.Refresh()
        Return shapeObj
    End Function

    ''' <summary>
    ''' Polyline変換処理
    ''' </summary>
    Private Function PolylineToShapes(item As Polyline, layerObj As SdoLayer, shapes As SdoShapeCollection, ellipseArcLineLength As Double) As List(Of SdoShape)
        Dim retShapes As New List(Of SdoShape)

        ' Explodeする
        Dim explodedObjColl As New DBObjectCollection
        Dim explodeSuccess As Boolean = False
        Try
            ' Explode breaks the polyline into Line and Arc pieces that exist only in memory. Any
            ' exception just leaves explodeSuccess False, which leads to the plain-polyline
            ' fallback below.
            DirectCast(item, Entity).Explode(explodedObjColl)
            explodeSuccess = True
        Catch ex As Exception
        End Try

        ' Two paths follow. If any exploded piece is not a Line (for example an Arc from a bulged
        ' segment), each piece is converted on its own through EntityToShapes. If every piece is a
        ' Line, the original polyline is kept as a single shape, which keeps its constant width.
        If explodeSuccess AndAlso explodedObjColl.Count > 0 Then
            ' Explodeした中にLine以外があるかどうかで分岐
            Dim existsOtherThanLine = False
            For Each exploded As DBObject In explodedObjColl
                If exploded.GetType IsNot GetType(Line) Then
                    existsOtherThanLine = True
                    Exit For
                End If
            Next

            If existsOtherThanLine Then
                ' Lineのみでないため、各オブジェクトの作成を試行する
                For Each explodedObj As DBObject In explodedObjColl
                    Dim ent As Entity = TryCast(explodedObj, Entity)
                    If ent IsNot Nothing Then
                        retShapes.AddRange(
                            EntityToShapes(ent, layerObj, shapes, ellipseArcLineLength))
                    End If
                Next
            Else
                ' ExplodeしてもすべてLineであるので、Polylineとして作成する
                retShapes.Add(PolylineToPolyline(item, layerObj, shapes))
            End If
        Else
            ' Fallback when explode failed or produced nothing: vertices are joined by straight
            ' segments.
            Dim polylineObj As SdoPolylineShape = PolylineToPolyline(item, layerObj, shapes)
            If polylineObj IsNot Nothing Then retShapes.Add(polylineObj)
        End If

        ' 破棄する
        For Each explodedObj As DBObject In explodedObjColl
            ' Exploded pieces were never added to the database, so each must be disposed here,
            ' after conversion, because the converters read from them.
            explodedObj.Dispose()
        Next
        explodedObjColl.Dispose()

        Return retShapes
    End Function

    Private Function PolylineToPolyline(item As Polyline, layerObj As SdoLayer, shapes As SdoShapeCollection) As SdoPolylineShape
        Dim shapeObj As SdoPolylineShape = Nothing

        Dim pointColl As New SdoPointCollection()
        ' Only vertex positions are read through GetPoint2dAt; bulges are not, which is why arc
        ' segments take the explode path above.
        For tmpCnt As Integer = 0 To item.NumberOfVertices - 1
            pointColl.Add(CadPageData.ToSdoPoint(item.GetPoint2dAt(tmpCnt)))
        Next

        ' 2点以上ならば折れ線作成
        If pointColl.Count > 1 Then
            shapeObj = shapes.AddPolyline(pointColl,
                                          item.Closed,
                                          layerObj.Key)
            EntityToShape(item, shapeObj)
            ' A positive constant width is used directly as the line width, with the same
            ' SdoPrintValueScaling as other shapes. Zero or negative falls back to the entity's
            ' lineweight.
            If item.ConstantWidth <= 0.0 Then
                LineWidthToShapes(item, shapeObj)
            Else
                shapeObj.LinePrintWidth.Import(New SdoPrintValueScaling())
                shapeObj.LineWidth = CSng(item.ConstantWidth)
            End If
            shapeObj.Refresh()
        End If

        Return shapeObj
    End Function

    ''' <summary>
    ''' Polyline2d変換処理
    ''' </summary>
    Private Function Polyline2dToShapes(item As Polyline2d, layerObj As SdoLayer, shapes As SdoShapeCollection, ellipseArcLineLength As Double) As List(Of SdoShape)
        Dim retShapes As New List(Of SdoShape)

        ' Explodeする
        Dim explodedObjColl As New DBObjectCollection
        Dim explodeSuccess As Boolean = False
        Try
            DirectCast(item, Entity).Explode(explodedObjColl)
            explodeSuccess = True
        Catch ex As Exception
        End Try

        If explodeSuccess AndAlso explodedObjColl.Count > 0 Then
            ' Explodeした中にLine以外があるかどうかで分岐
            Dim existsOtherThanLine = False
            For Each exploded As DBObject In explodedObjColl
                If exploded.GetType IsNot GetType(Line) Then
                    existsOtherThanLine = True
                    Exit For
                End If
            Next

            If existsOtherThanLine Then
                ' Lineのみでないため、各オブジェクトの作成を試行する
                For Each explodedObj As DBObject In explodedObjColl
                    Dim ent As Entity = TryCast(explodedObj, Entity)
                    If ent IsNot Nothing Then
                        retShapes.AddRange(
                            EntityToShapes(ent, layerObj, shapes, ellipseArcLineLength))
                    End If
                Next
            Else
                ' ExplodeしてもすべてLineであるので、Polylineとして作成する
                retShapes.Add(Polyline2dToPolyline(item, layerObj, shapes))
            End If
        Else
            Dim polylineObj As SdoPolylineShape = Polyline2dToPolyline(item, layerObj, shapes)
            If polylineObj IsNot Nothing Then retShapes.Add(polylineObj)
        End If

        ' 破棄する
        For Each explodedObj As DBObject In explodedObjColl
            explodedObj.Dispose()
        Next
        explodedObjColl.Dispose()

        Return retShapes
    End Function

    Private Function Polyline2dToPolyline(item As Polyline2d, layerObj As SdoLayer, shapes As SdoShapeCollection) As SdoPolylineShape
        Dim shapeObj As SdoPolylineShape = Nothing

        Dim pointColl As New SdoPointCollection()
        ' A Polyline2d lists its vertices as ObjectIds, so each one is opened and only Vertex2d
        ' objects contribute a point.
        For Each vId As ObjectId In item

            Using vertexObj As DBObject = vId.GetObject(OpenMode.ForRead)
                If vertexObj IsNot Nothing Then
                    Dim vtx As Vertex2d = TryCast(vertexObj, Vertex2d)
                    If vtx IsNot Nothing Then
                        pointColl.Add(CadPageData.ToSdoPoint(vtx.Position))
                    End If
                End If
            End Using
        Next

        ' 2点以上ならば折れ線作成
        If pointColl.Count > 1 Then
            shapeObj = shapes.AddPolyline(pointColl,
                                          item.Closed,
                                          layerObj.Key)
            EntityToShape(item, shapeObj)
            If item.ConstantWidth <= 0.0 Then
                LineWidthToShapes(item, shapeObj)
            Else
                shapeObj.LinePrintWidth.Import(New SdoPrintValueScaling())
                shapeObj.LineWidth = CSng(item.ConstantWidth)
            End If
            shapeObj.Refresh()
        End If

        Return shapeObj
    End Function

    ''' <summary>
    ''' Circle変換処理
    ''' </summary>
    Private Function CircleToCircle(item As Circle, layerObj As SdoLayer, shapes As SdoShapeCollection) As SdoCircleShape
        Dim shapeObj As SdoCircleShape = Nothing
        ' 円作成
        shapeObj = shapes.AddCircle(CadPageData.ToSdoPoint(item.Center),
                                    item.Radius,
                                    layerObj.Key)
        EntityToShape(item, shapeObj)
        LineWidthToShapes(item, shapeObj)
        shapeObj.Refresh()
        Return shapeObj
    End Function

    ''' <summary>
    ''' Arc変換処理
    ''' </summary>
    Private Function ArcToArc(item As Arc, layerObj As SdoLayer, shapes As SdoShapeCollection) As SdoArcShape
        Dim shapeObj As SdoArcShape = Nothing
        ' 円弧作成
        shapeObj = shapes.AddArc(CadPageData.ToSdoPoint(item.Center),
                                     item.Radius,
                                     item.StartAngle,
                                     item.EndAngle,
                                     layerObj.Key)
        EntityToShape(item, shapeObj)
        LineWidthToShapes(item, shapeObj)
        shapeObj.Refresh()

        Return shapeObj
    End Function

    ''' <summary>
    ''' Ellipse変換処理
    ''' </summary>
    Private Function EllipseToEllipse(item As Ellipse, layerObj As SdoLayer, shapes As SdoShapeCollection) As SdoEllipseShape
        Dim shapeObj As SdoEllipseShape = Nothing

        ' The ellipse is given to AddEllipse as an axis-aligned box of half-width MajorAxis length
        ' and half-height MinorAxis length. Example: centre (100,50), major 30, minor 10 gives
        ' corners (70,40) and (130,60). The tilt is applied afterwards through Angle.
        Dim minPoint = CadPageData.ToSdoPoint(item.Center - Vector3d.XAxis * item.MajorAxis.Length -
                       Vector3d.YAxis * item.MinorAxis.Length)
        Dim maxPoint = CadPageData.ToSdoPoint(item.Center + Vector3d.XAxis * item.MajorAxis.Length +
                       Vector3d.YAxis * item.MinorAxis.Length)
        shapeObj = shapes.AddEllipse(minPoint,
                                     maxPoint,
                                     layerObj.Key)
        ' The angle is measured from the major axis to the X axis about -Z, and converted by
        ' SdoMath.Degrees before it is stored as the shape angle.
        Dim angle As Double =
            item.MajorAxis.GetAngleTo(Vector3d.XAxis, -Vector3d.ZAxis)
        shapeObj.Angle = SdoMath.Degrees(angle)
        EntityToShape(item, shapeObj)
        LineWidthToShapes(item, shapeObj)
        shapeObj.Refresh()
        Return shapeObj
    End Function

    ''' <summary>
    '''  Ellipseの弧変換処理
    ''' </summary>
    Private Function EllipseArcToPolyline(item As Ellipse, layerObj As SdoLayer, shapes As SdoShapeCollection, ellipseArcLineLength As Double) As SdoPolylineShape
        Dim shapeObj As SdoPolylineShape = Nothing

        Dim pointColl As New SdoPointCollection
        ' Arc length is the curve distance at the end-angle parameter, measured from the curve's
        ' start.
        Dim arcLength As Double = DirectCast(item, Curve).
                                    GetDistanceAtParameter(item.GetParameterAtAngle(item.EndAngle))
        ' 一つを描画しきれる線分長
        Dim drawLineLength As Double =
                If((arcLength / 2) < ellipseArcLineLength, arcLength / 2, ellipseArcLineLength)
        ' 線分数
        Dim lineCount As Integer = Convert.ToInt32(Math.Ceiling(arcLength / drawLineLength))
        ' Segment length is ellipseArcLineLength, but never more than half the arc, so at least
        ' two segments are produced. Example: arc 25 and setting 10 give length 10 and 3 points at
        ' 0, 10, 20, then the end point at 25. Arc 8 gives length 4 and points at 0, 4, then 8.
        Dim addLength As Double = 0.0
        For idx As Integer = 0 To lineCount - 1
            addLength = idx * drawLineLength
            Dim arcPoint As Point3d = DirectCast(item, Curve).GetPointAtDist(addLength)
            pointColl.Add(CadPageData.ToSdoPoint(arcPoint))
        Next

        ' 総計の線分長が弧長と異なるならば最後にendAngleまでの点を追加
        If addLength < arcLength Then
            ' The last loop point lies one segment short of the end, so the true end point is
            ' added to reach EndAngle exactly.
            pointColl.Add(CadPageData.ToSdoPoint(DirectCast(item, Curve).GetPointAtDist(arcLength)))
        End If

        ' 2点以上ならば折れ線作成
        If pointColl.Count > 1 Then
            shapeObj = shapes.AddPolyline(pointColl,
                                          DirectCast(item, Curve).Closed,
                                          layerObj.Key)
            EntityToShape(item, shapeObj)
            LineWidthToShapes(item, shapeObj)
            shapeObj.Refresh()
        End If

        Return shapeObj
    End Function
#End Region

#Region "AutoCad Entity → 図形 各プロパティ設定処理"
    ''' <summary>
    ''' Resolves line type, then colour, in the same way for both. ByBlock uses TempBlockRefId
    ''' (falling through to its layer when the block reference itself is ByLayer). ByLayer on layer
    ''' "0" with a block reference uses the block reference's layer. Any other ByLayer uses the
    ''' entity's own layer. Explicit values use the entity.
    ''' </summary>
    Private Sub EntityToShape(item As Entity, shapeObj As SdoShape)
        ' 線種
        If item.Linetype = ByBlockText Then
            ' Without a block reference, a ByBlock entity falls back to its own LinetypeId record.
            Dim layerObj As LayerTableRecord
            If Not TempBlockRefId.IsNull Then
                Using blockRef As BlockReference = TempBlockRefId.GetObject(OpenMode.ForRead)
                    ' When the block reference is itself ByLayer, the line type comes from the
                    ' block reference's layer, not from the block reference.
                    If blockRef.Linetype = ByLayerText Then
                        layerObj = blockRef.LayerId.GetObject(OpenMode.ForRead)
                        Using layerObj
                            Using layerLineType As LinetypeTableRecord = layerObj.LinetypeObjectId.GetObject(OpenMode.ForRead)
                                shapeObj.LineStyle = GetLineStyle(layerLineType)
                            End Using
                        End Using
                    Else
                        Using blockRefLineType As LinetypeTableRecord = blockRef.LinetypeId.GetObject(OpenMode.ForRead)
                            shapeObj.LineStyle = GetLineStyle(blockRefLineType)
                        End Using
                    End If
                End Using
            Else
                Using itemLineType As LinetypeTableRecord = item.LinetypeId.GetObject(OpenMode.ForRead)
                    shapeObj.LineStyle = GetLineStyle(itemLineType)
                End Using
            End If
        ElseIf item.Linetype = ByLayerText Then

            Dim objId As ObjectId
            ' Layer "0" is the only layer whose ByLayer properties follow the enclosing block
            ' reference; any other layer always supplies its own line type.
            If item.Layer = ByBlockLayerText AndAlso Not TempBlockRefId.IsNull Then
                Using blockRef As BlockReference = TempBlockRefId.GetObject(OpenMode.ForRead)
                    objId = blockRef.LayerId
                    Using layer As LayerTableRecord = objId.GetObject(OpenMode.ForRead)
                        Using layerLineType As LinetypeTableRecord = layer.LinetypeObjectId.GetObject(OpenMode.ForRead)
                            shapeObj.LineStyle = GetLineStyle(layerLineType)
                        End Using
                    End Using
                End Using
            Else
                objId = item.LayerId
                Using layer As LayerTableRecord = objId.GetObject(OpenMode.ForRead)
                    Using layerLineType As LinetypeTableRecord = layer.LinetypeObjectId.GetObject(OpenMode.ForRead)
                        shapeObj.LineStyle = GetLineStyle(layerLineType)
                    End Using
                End Using
            End If
        Else
            ' An explicitly named line type is converted from the entity's own linetype record.
            Using itemLineType As LinetypeTableRecord = item.LinetypeId.GetObject(OpenMode.ForRead)
                shapeObj.LineStyle = GetLineStyle(itemLineType)
            End Using
        End If
        ' 色
        If item.EntityColor.IsByBlock Then
            ' A ByBlock colour without a block reference takes the entity's own Color value as it
            ' stands.
            If Not TempBlockRefId.IsNull Then
                Using blockRef As BlockReference = TempBlockRefId.GetObject(OpenMode.ForRead)
                    If blockRef.Color.IsByLayer Then
                        Using layerObj As LayerTableRecord = blockRef.LayerId.GetObject(OpenMode.ForRead)
                            shapeObj.LineColor = layerObj.Color.ColorValue
                        End Using
                    Else
                        shapeObj.LineColor = blockRef.Color.ColorValue
                    End If
                End Using
            Else
                shapeObj.LineColor = item.Color.ColorValue
            End If
        ElseIf item.EntityColor.IsByLayer Then
            ' Same layer-"0" rule as for line type: with a block reference, the colour comes from
            ' the block reference's layer.
            If item.Layer = ByBlockLayerText AndAlso Not TempBlockRefId.IsNull Then
                Using blockRef As BlockReference = TempBlockRefId.GetObject(OpenMode.ForRead)
                    Using layerObj As LayerTableRecord = blockRef.LayerId.GetObject(OpenMode.ForRead)
                        shapeObj.LineColor = layerObj.Color.ColorValue
                    End Using
                End Using
            Else
                Using layerObj As LayerTableRecord = item.LayerId.GetObject(OpenMode.ForRead)
                    shapeObj.LineColor = layerObj.Color.ColorValue
                End Using
            End If
        Else
            ' An explicit colour, whether indexed or true colour, is passed through as its
            ' ColorValue.
            shapeObj.LineColor = item.Color.ColorValue
        End If
    End Sub

    Private Function GetLineStyle(style As LinetypeTableRecord) As Drawing2D.DashStyle
        ' Maps a linetype record to a GDI+ DashStyle by dash count only. With 2 dashes the
        ' absolute lengths are compared: 0.5 and -0.25 gives Dash, 0 and -0.25 gives Dot. 4 gives
        ' DashDot, 6 or more gives DashDotDot, and 0, 1, 3 or 5 give Solid.
        Select Case style.NumDashes
            Case 2
                ' 2つの差を判定してDotかDashかを判定。
                If Math.Abs(style.DashLengthAt(0)) > Math.Abs(style.DashLengthAt(1)) Then
                    Return Drawing2D.DashStyle.Dash
                Else
                    Return Drawing2D.DashStyle.Dot
                End If
            Case 4
                Return Drawing2D.DashStyle.DashDot
            Case Is >= 6
                Return Drawing2D.DashStyle.DashDotDot
            Case Else
                Return Drawing2D.DashStyle.Solid
        End Select
    End Function

    ''' <summary>
    ''' Lineweights are stored in hundredths of a millimetre, so multiplying by 0.01 gives
    ''' millimetres (LineWeight035 becomes 0.35). ByBlock and ByLayer resolve as in EntityToShape,
    ''' and ByLineWeightDefault becomes 0.25.
    ''' </summary>
    Private Sub LineWidthToShapes(item As Entity, shapeObj As SdoShape)
        ' 線幅（印刷）印刷設定時の指定
        shapeObj.LinePrintWidth.Import(New SdoPrintValueScaling())

        ' CADの線幅を図形の線幅に変換する
        If item.LineWeight = LineWeight.ByBlock Then
            ' Without a block reference the ByBlock value itself is converted. The By-values are
            ' negative, so the result is caught by the final check and becomes 0.25.
            If Not TempBlockRefId.IsNull Then
                Using blockRef As BlockReference = TempBlockRefId.GetObject(OpenMode.ForRead)
                    If blockRef.LineWeight() = LineWeight.ByLineWeightDefault Then
                        shapeObj.LineWidth = 0.25F
                    ElseIf blockRef.LineWeight() = LineWeight.ByLayer Then
                        Using layerObj As LayerTableRecord = blockRef.LayerId.GetObject(OpenMode.ForRead)
                            If layerObj.LineWeight = LineWeight.ByLineWeightDefault Then
                                shapeObj.LineWidth = 0.25F
                            Else
                                shapeObj.LineWidth = CInt(layerObj.LineWeight) * 0.01F
                            End If
                        End Using
                    Else
                        shapeObj.LineWidth = CInt(blockRef.LineWeight()) * 0.01F
                    End If
                End Using
            Else
                shapeObj.LineWidth = CInt(item.LineWeight) * 0.01F
            End If
        ElseIf item.LineWeight = LineWeight.ByLayer Then
            ' Layer "0" with a block reference takes the weight of the block reference's layer,
            ' just as colour and line type do.
            If item.Layer = ByBlockLayerText AndAlso Not TempBlockRefId.IsNull Then
                Using blockRef As BlockReference = TempBlockRefId.GetObject(OpenMode.ForRead)
                    Using layerObj As LayerTableRecord = blockRef.LayerId.GetObject(OpenMode.ForRead)
                        If layerObj.LineWeight = LineWeight.ByLineWeightDefault Then
                            shapeObj.LineWidth = 0.25F
                        Else
                            shapeObj.LineWidth = CInt(layerObj.LineWeight) * 0.01F
                        End If
                    End Using
                End Using
            Else
                Using layerObj As LayerTableRecord = item.LayerId.GetObject(OpenMode.ForRead)
                    If layerObj.LineWeight = LineWeight.ByLineWeightDefault Then
                        shapeObj.LineWidth = 0.25F
                    Else
                        shapeObj.LineWidth = CInt(layerObj.LineWeight) * 0.01F
                    End If
                End Using
            End If
        ElseIf item.LineWeight = LineWeight.ByLineWeightDefault Then
            ' The default lineweight is fixed at 0.25 mm here rather than read from the drawing.
            shapeObj.LineWidth = 0.25F
        Else
            ' An explicit lineweight such as LineWeight050 (value 50) becomes 0.5.
            shapeObj.LineWidth = CInt(item.LineWeight) * 0.01F
        End If
        ' Any width that resolved to zero or below, including unresolved negative By-values and
        ' LineWeight000, is raised to 0.25 so every shape has a visible line.
        If shapeObj.LineWidth <= 0.0 Then
            shapeObj.LineWidth = 0.25F
        End If
    End Sub
#End Region

End Module
