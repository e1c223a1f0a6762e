' Adds three line-editing operations to SdoPage, declares the page's event delegate types, and
' defines a paper-size item with its fixed collection. TrimLine and ExtendLine act on exactly two
' shapes from the line-edit selection. They build the two end segments of each straight line, find
' where an end crosses the other shape (or, when extended, would meet it), and move that endpoint
' there. DivideLine splits each independently selected, parentless line or arc at its crossings
' with the other selected shapes, and records both the edit and the new copies in one undo buffer
' that event handlers can cancel. Each operation records undo data before it changes vertices. On
' success it redraws and raises OnShapeSelected; otherwise it shows a warning box and returns
' False.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Xml.Serialization
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.ComponentModel

Imports Belnedex.DrawingObjects.BaseCollections


Partial Public NotInheritable Class SdoPage

#Region "図形処理(Partial))"


#Region "はみ出し修正(Partial)"

	''' <summary>
	'''   はみ出し線長さ修正処理を行います.
	''' </summary>
	''' <returns>True:処理実行、False:未処理</returns>
	Public Function TrimLine() As Boolean

		' Stays False unless a crossing is found, and its final value decides between redrawing
		' and showing the warning box.
		Dim ret As Boolean = False

		' The operation needs exactly two shapes, the line to trim and the boundary it crosses;
		' any other count goes straight to the warning.
		Dim shapeList As SdoShapeList = _selection.GetShapeListOfLineEdit()
		If shapeList.Count = 2 Then

			' These hold the best candidate so far across both shapes: the owning shape, which end
			' it is (0 = start, 1 = last), the crossing, its distance from the tip, and the end
			' segment's length for ties. The MaxValue starts let the first real crossing win.
			Dim baseShape = DirectCast(Nothing, SdoShape)
			Dim baseLength As Double = Double.MaxValue
			Dim baseVertexIndex As Integer = -1

			Dim baseCrossPoint As SdoPoint = Nothing
			Dim baseCrossPointDistance As Double = Double.MaxValue

			For Each shape1 In shapeList
				Dim lines1 As New List(Of SdoLine)
				' Only straight line shapes with two or more vertices get end segments, and each
				' points outward so P2 is the tip. Index 0 runs from vertex 1 to vertex 0, and
				' index 1 from the second-last vertex to the last WorkDatas entry. For a
				' two-vertex line, both are the whole line in opposite directions.
				Select Case shape1.ShapeType
					Case SdoShapeTypes.線分
						If shape1.Vertexes.Count >= 2 Then
							lines1.Add(New SdoLine(shape1.Vertexes.Item(1), shape1.Vertexes.Item(0)))
							lines1.Add(New SdoLine(shape1.Vertexes.Item(shape1.Vertexes.Count - 2), shape1.WorkDatas.Item(shape1.Vertexes.Count - 1)))
						End If
				End Select

				' A shape of any other type yields no end segments and only serves as a boundary
				' for the other shape.
				If lines1.Count >= 2 Then
					'延長線と境界線の交点から交点截断を探す
					For Each shape2 In shapeList
						If shape2 IsNot shape1 Then
							' Every segment of the other shape counts as a boundary.
							Dim lines2 = shape2.GetAllLineList()
							'２線分間の交点を計算
							For i1 = 0 To lines1.Count - 1
								Dim line1P1 = lines1(i1).P1
								Dim line1P2 = lines1(i1).P2
								For i2 = 0 To lines2.Count - 1
									Dim line2P1 = lines2(i2).P1
									Dim line2P2 = lines2(i2).P2
									' Pairs whose tips touch, or that overlap, are skipped before
									' any intersection is computed.
									If SdoTools.LineTipOnLineTip(line1P1, line1P2, line2P1, line2P2) = False AndAlso SdoTools.LineOverlap(line1P1, line1P2, line2P1, line2P2) = False Then
										Dim tempCrossPoint = New SdoPoint()
										If SdoTools.GetLineIntersectPoint(line1P1, line1P2, line2P1, line2P2, tempCrossPoint) Then
											' A crossing at either end of the end segment would
											' not shorten it, so only crossings strictly inside it
											' count.
											If line1P1.Identical(tempCrossPoint) = False AndAlso line1P2.Identical(tempCrossPoint) = False Then

												' Example: a two-vertex line from (0,0) with its tip
												' at (10,0) is crossed by a boundary at x = 8. End 1
												' is 2 from its tip and end 0 is 8 from (0,0), so
												' end 1 wins and the last vertex becomes (8,0),
												' cutting off the 2-unit overhang.
												Dim distance = SdoTools.GetPointDistance(line1P2, tempCrossPoint)
												If distance > 0 Then
													' The crossing nearest its tip wins; a shorter end
													' segment only breaks a tie. Both shapes are
													' checked, so either selected line may end up
													' trimmed.
													If distance < baseCrossPointDistance OrElse (distance = baseCrossPointDistance AndAlso lines1(i1).Length() < baseLength) Then
														baseShape = shape1
														baseLength = lines1(i1).Length()
														baseCrossPoint = tempCrossPoint
														baseVertexIndex = i1
														baseCrossPointDistance = distance
													End If
												End If
											End If
										End If
									End If
								Next
							Next
						End If
					Next
				End If
			Next

			'同じ向きの交点がある場合、カットする
			If baseVertexIndex >= 0 Then
				' The shape is recorded in a new undo buffer before its vertex moves, so undo
				' brings back the untrimmed line.
				Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create()
				undoBuffer.AddShape(SdoUndoActionTypes.[Edit], baseShape.Key, True, False)
				_undoBuffers.Add(undoBuffer)

				' End index 0 maps to vertex 0 and end index 1 to the last vertex; inner vertices
				' are left untouched.
				baseShape.Vertexes.Item(If(baseVertexIndex = 0, 0, baseShape.Vertexes.Count - 1)) = baseCrossPoint

				' Refresh follows the vertex change here and after every other geometry change in
				' this file, before the shape is drawn or its region read.
				baseShape.Refresh()
				ret = True
			End If

		End If

		' Redraw and the selection notification happen only when a shape changed; on failure
		' nothing is drawn.
		If ret Then
			Draw()
			OnShapeSelected(EventArgs.Empty)
		Else
			MessageBox.Show("はみ出し線または境界線が選択されていません。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		End If

		Return ret
	End Function

#End Region

#Region "延長線処理(Partial)"

	''' <summary>
	'''   延長線処理を行います.
	''' </summary>
	''' <returns>True:処理実行、False:未処理</returns>
	Public Function ExtendLine() As Boolean

		Dim ret As Boolean = False

		' Same two-shape rule as TrimLine, but each line is tried in list order and only the first
		' one that finds a crossing is changed.
		Dim shapeList As SdoShapeList = _selection.GetShapeListOfLineEdit()
		If shapeList.Count = 2 Then
			For Each shape1 In shapeList

				Dim lines1 As New List(Of SdoLine)
				Select Case shape1.ShapeType
					Case SdoShapeTypes.線分
						If shape1.Vertexes.Count >= 2 Then
							lines1.Add(New SdoLine(shape1.Vertexes.Item(1), shape1.Vertexes.Item(0)))
							lines1.Add(New SdoLine(shape1.Vertexes.Item(shape1.Vertexes.Count - 2), shape1.WorkDatas.Item(shape1.Vertexes.Count - 1)))
						End If
				End Select

				If lines1.Count >= 2 Then
					'延長線と境界線の交点から交点截断を探す
					Dim baseVertexIndex As Integer = -1
					Dim baseCrossPoint As New SdoPoint()
					Dim baseCrossPointDistance As Double = Double.MaxValue
					For Each shape2 In shapeList
						If shape2 IsNot shape1 Then
							Dim lines2 = shape2.GetAllLineList()
							'２線分間の交点を計算
							For i1 = 0 To lines1.Count - 1
								Dim line1P1 = lines1(i1).P1
								Dim line1P2 = lines1(i1).P2
								For i2 = 0 To lines2.Count - 1
									Dim line2P1 = lines2(i2).P1
									Dim line2P2 = lines2(i2).P2
									If SdoTools.LineTipOnLineTip(line1P1, line1P2, line2P1, line2P2) = False AndAlso SdoTools.LineOverlap(line1P1, line1P2, line2P1, line2P2) = False Then
										Dim tempCrossPoint As New SdoPoint()
										' The extended intersection is used here instead of
										' GetLineIntersectPoint, and there is no interior-point
										' filter. The strict less-than keeps the first of equally
										' near crossings.
										If SdoTools.GetLineExtendIntersectPoint(line1P1, line1P2, line2P1, line2P2, tempCrossPoint) Then
											' Example: for a line from (0,0) with its tip at
											' (10,0) whose extension meets a boundary at x = 14,
											' the distance is 4, so the last vertex moves out to
											' (14,0).
											Dim distance = SdoTools.GetPointDistance(line1P2, tempCrossPoint)
											If distance > 0 AndAlso distance < baseCrossPointDistance Then
												baseVertexIndex = i1
												baseCrossPoint = tempCrossPoint
												baseCrossPointDistance = distance
											End If
										End If
									End If
								Next
							Next
						End If
					Next
					'交点の直前の絵図形点座標を交点座標に変更する
					If baseVertexIndex >= 0 Then
						Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create()
						undoBuffer.AddShape(SdoUndoActionTypes.[Edit], shape1.Key, True, False)
						_undoBuffers.Add(undoBuffer)

						shape1.Vertexes.Item(If(baseVertexIndex = 0, 0, shape1.Vertexes.Count - 1)) = baseCrossPoint

						shape1.Refresh()
						ret = True
						' Exit For leaves the outer loop, so the second shape is never tried once
						' the first has been extended.
						Exit For
					End If
				End If

			Next
		End If

		If ret Then
			Draw()
			OnShapeSelected(EventArgs.Empty)
		Else
			MessageBox.Show("延長線または境界線が選択されていません。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		End If

		Return ret
	End Function

#End Region

#Region "交点分割処理(Partial)"

	''' <summary>
	'''   交点分割処理を行います.
	''' </summary>
	''' <returns>True:処理実行、False:未処理</returns>
	Public Function DivideLine() As Boolean

		Dim ret As Boolean = False

		Dim baseShapeList As New SdoShapeList()
		Dim lineShapeList As New SdoShapeList()
		' Only independently selected shapes take part. Each goes into the search list, but only
		' parentless lines and arcs are split.
		For Each shape In _selection
			If _selection.IsIndependentSelect(shape) Then
				If shape.ShapeType = SdoShapeTypes.線分 OrElse shape.ShapeType = SdoShapeTypes.円弧 Then
					If shape.ParentShapeKey = -1 Then
						baseShapeList.Add(shape)	'単独交点分割処理
					End If
				End If
				lineShapeList.Add(shape)	'交点サーチ用
			End If
		Next

		' One undo buffer collects every split shape's edit and, on success, the added copies, so
		' the whole division undoes as a single step.
		Dim baseUndoBuffer As SdoUndoBuffer = _undoBuffers.Create()
		Dim createShapeList As New SdoShapeList()
		Dim createShapeAllList As New SdoShapeList()
		For Each baseShape As SdoShape In baseShapeList
			Dim crossPoints = New SdoPointCollection()
			' Crossings are collected per line of the base shape, sorted against that line's start
			' point, and appended in the order of the shape's lines.
			For Each baseLine In baseShape.GetAllLineList()
				Dim lineCrossPoints = New SdoPointCollection()
				Dim baseLineP1 = baseLine.P1
				Dim baseLineP2 = baseLine.P2
				For Each lineShape As SdoShape In lineShapeList
					If baseShape IsNot lineShape Then
						For Each line In lineShape.GetAllLineList()
							If SdoTools.LineTipOnLineTip(baseLineP1, baseLineP2, line.P1, line.P2) = False AndAlso SdoTools.LineOverlap(baseLineP1, baseLineP2, line.P1, line.P2) = False Then
								Dim tempCrossPoint = New SdoPoint()
								If SdoTools.GetLineIntersectPoint(baseLineP1, baseLineP2, line.P1, line.P2, tempCrossPoint) Then
									lineCrossPoints.Add(tempCrossPoint)
								End If
							End If
						Next
					End If
				Next
				lineCrossPoints.Sort(baseLineP1)
				crossPoints.AddRange(lineCrossPoints)
			Next
			If crossPoints.Count <> 0 Then
				Dim dic As New Dictionary(Of SdoShape, SdoPoint)

				'領域計算のため、コンテナの座標が子図形中心点の割合を確保
				If baseShape.ShapeType = SdoShapeTypes.線分 Then
					Dim baseRegion = baseShape.RectRegion
					For Each child In baseShape.GetAllChildShapeList()
						Dim childRegRateX As Double = If(baseRegion.Width = 0, 0, (child.Pin.X - baseRegion.X1) / baseRegion.Width)
						Dim childRegRateY As Double = If(baseRegion.Height = 0, 0, (child.Pin.Y - baseRegion.Y1) / baseRegion.Height)
						' The ContainsKey check keeps a child listed twice from causing a
						' duplicate-key exception.
						If dic.ContainsKey(child) = False Then
							dic.Add(child, New SdoPoint(childRegRateX, childRegRateY))
						End If
					Next
				End If

				crossPoints.Optimize()

				'分割（サイズなし要素）の作成は参照コピーで行われるため、開始の頂点座標を保存しておく
				Dim baseP0 = baseShape.Vertexes.Item(1)

				baseUndoBuffer.AddShape(SdoUndoActionTypes.[Edit], baseShape.Key, True, False)

				' The base keeps the part from vertex 0 to the first crossing, and each later part
				' becomes a copy. For an arc, EndAngle is also set from the center to that
				' crossing so it matches the moved vertex.
				If baseShape.ShapeType = SdoShapeTypes.線分 Then
					baseShape.Vertexes.Item(1) = crossPoints.Item(0)
				ElseIf baseShape.ShapeType = SdoShapeTypes.円弧 Then
					Dim angle = SdoTools.GetLineAngle(baseShape.Center, crossPoints.Item(0))
					DirectCast(baseShape, SdoArcShape).EndAngle = angle
					baseShape.Vertexes.Item(1) = crossPoints.Item(0)
				End If
				baseShape.Refresh()
				createShapeList.Add(baseShape)

				Dim region As SdoRectRegion = baseShape.RectRegion
				' Children found in dic are placed by their saved ratios within the shortened
				' region; any others go to its center.
				For Each child As SdoShape In baseShape.GetAllChildShapeList()
					If dic.ContainsKey(child) Then
						Dim childRegRateX = dic(child).X
						Dim childRegRateY = dic(child).Y
						Dim childPinX As Double = If(childRegRateX = 0, child.Pin.X, region.X1 + (region.Width * childRegRateX))
						Dim childPinY As Double = If(childRegRateY = 0, child.Pin.Y, region.Y1 + (region.Height * childRegRateY))
						child.Pin = New SdoPoint(childPinX, childPinY)
					Else
						child.Pin = New SdoPoint(region.Center)
					End If
					child.Refresh()
				Next

				'基本図形検索用
				Dim basicShapeList As New SdoShapeList()
				basicShapeList.Add(baseShape)
				basicShapeList.AddRange(baseShape.GetAllChildShapeList())

				' Each crossing i starts a piece running to crossing i+1, or to the saved original
				' end for the last crossing. Example: a line (0,0)-(10,0) crossed at x = 3 and x =
				' 7 leaves the base as (0,0)-(3,0) and adds (3,0)-(7,0) and (7,0)-(10,0).
				For i = 0 To crossPoints.Count - 1
					'コピー
					Dim list = _shapes.AddShapesCopy(basicShapeList, Nothing, Nothing)

					Dim newShape = DirectCast(Nothing, SdoShape)

					' The first copy whose type matches the base becomes the new piece. It was
					' copied from the already shortened base, so its vertices are overwritten
					' below.
					For Each shape In list
						If shape.ShapeType = baseShape.ShapeType Then
							'最初に該当タイプのコピー図形を返信
							newShape = shape
							Exit For
						End If
					Next
					If newShape.ShapeType = SdoShapeTypes.線分 Then
						newShape.Vertexes.Item(0) = crossPoints.Item(i + 0)
						newShape.Vertexes.Item(1) = If(i < crossPoints.Count - 1, crossPoints.Item(i + 1), baseP0)
					ElseIf newShape.ShapeType = SdoShapeTypes.円弧 Then
						Dim angle0 = SdoTools.GetLineAngle(newShape.Center, crossPoints.Item(i + 0))
						Dim angle1 = SdoTools.GetLineAngle(newShape.Center, If(i < crossPoints.Count - 1, crossPoints.Item(i + 1), baseP0))

						DirectCast(newShape, SdoArcShape).StartAngle = angle0
						DirectCast(newShape, SdoArcShape).EndAngle = angle1

						newShape.Vertexes.Item(0) = crossPoints.Item(i + 0)
						newShape.Vertexes.Item(1) = If(i < crossPoints.Count - 1, crossPoints.Item(i + 1), baseP0)
					End If
					newShape.Refresh()

					Dim region2 As SdoRectRegion = newShape.RectRegion
					' Each copied child takes the ratio of the first dic entry with the same shape
					' type, or the new region's center when dic is empty. A child whose type
					' matches no dic entry keeps its copied pin.
					For Each child In list
						If child IsNot newShape Then
							If dic.Count > 0 Then
								For Each dicChild In dic.Keys
									If dicChild.ShapeType = child.ShapeType Then
										Dim childRegRateX = dic(dicChild).X
										Dim childRegRateY = dic(dicChild).Y
										Dim childPinX As Double = If(childRegRateX = 0, child.Pin.X, region2.X1 + (region2.Width * childRegRateX))
										Dim childPinY As Double = If(childRegRateY = 0, child.Pin.Y, region2.Y1 + (region2.Height * childRegRateY))
										child.Pin = New SdoPoint(childPinX, childPinY)
										Exit For
									End If
								Next
							Else
								child.Pin = New SdoPoint(region2.Center)
							End If
							child.Refresh()
						End If
					Next

					' Every copy goes into the created list. The new piece also joins the search
					' list, so base shapes handled later also find crossings with it.
					createShapeAllList.AddRange(list)

					'交点分割追加
					lineShapeList.Add(newShape)

				Next
			End If
		Next

		' The list is empty when no base shape had a crossing, which leads to the warning.
		If createShapeAllList.Count <> 0 Then

			Dim layers As New List(Of SdoLayer)

			'イベント通知：追加キャンセル
			Dim args As _
				 New SdoOffsetCancelShapesEventArgs(ShapeEventActionTypes.Change, baseUndoBuffer, New SdoPoint(0, 0), createShapeList, _activeActionArgument)
			' Two vetoable notifications follow: ShapeMoving for the shortened bases, then
			' ShapeAdding for the copies, raised only if the move was not cancelled. The layer
			' list starts empty, and any layers handlers put in it are recorded as additions.
			Dim addArgs As _
				 New SdoCancelShapesEventArgs(ShapeEventActionTypes.Paste, baseUndoBuffer, layers, createShapeAllList, _activeActionArgument)
			OnShapeMoving(args)
			If args.Cancel = False Then
				OnShapeMoved(New SdoShapesEventArgs(ShapeEventActionTypes.Change, baseUndoBuffer, createShapeList, _activeActionArgument))

				OnShapeAdding(addArgs)
			End If

			' On success the Add entries go into the same buffer after the Edit entries. The
			' buffer is then pushed and all created shapes are selected.
			If args.Cancel = False AndAlso addArgs.Cancel = False Then
				For Each layer In addArgs.LayerList
					baseUndoBuffer.AddLayer(SdoUndoActionTypes.Add, layer)
				Next
				For Each shape In addArgs.ShapeList
					baseUndoBuffer.AddShape(SdoUndoActionTypes.[Add], shape.Key, True, False)
				Next
				'イベント通知：追加完了(ペイント)
				OnShapeAdded(New SdoShapesEventArgs(ShapeEventActionTypes.Paste, baseUndoBuffer, createShapeAllList, _activeActionArgument))
				'履歴
				_undoBuffers.Add(baseUndoBuffer)
				For Each shape In createShapeAllList
					shape.Select()
				Next
				ret = True
			Else
				' On cancel only top-level copies are removed directly. Each shape in the buffer,
				' which here holds only the bases' Edit entries, is restored from its serialized
				' data.
				For Each shape In createShapeAllList
					If shape.ParentShapeKey = -1 Then
						_shapes.Remove(shape, True)
					End If
				Next
				For Each serializeDatas As SdoUndoBufferItem In baseUndoBuffer
					Dim tempShape = SdoShape.FromSerializeData(serializeDatas.ShapeSerializeDatas)
					_shapes(tempShape.Key).Import(tempShape)
					_shapes(tempShape.Key).Refresh()
				Next
			End If

			'再表示
			Draw()
			' This runs after both success and cancel; on cancel ret stays False, yet no warning
			' is shown.
			OnShapeSelected(EventArgs.Empty)
		Else
			MessageBox.Show("交点分割対象の線が選択されていません。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		End If

		Return ret
	End Function

#End Region

#End Region

#Region "Delegates"

	''' <summary>
	''' Handler signatures for the page's events. Those taking Cancel argument types let a handler
	''' veto an action, as DivideLine does through ShapeMoving and ShapeAdding.
	''' </summary>
	Public Delegate Sub ActionModeChangedEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub ActionMouseSelectionDelegate(e As MouseEventArgs)
	Public Delegate Sub ActiveLayerChangedEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub ActivePageStatusChangedEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub ActiveRegionFindLayersChangedEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub ConnectPointHitedEventHandler(sender As Object, e As SdoConnectPointHitEventArgs)
	Public Delegate Sub ConnectPointNonEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub DrawArgsInitializedEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub MeasuredEventHandler(sender As Object, e As SdoMeasuredEventArgs)
	Public Delegate Sub MouseDoubleClickEventHandler(sender As Object, e As SdoMouseEventArgs)
	Public Delegate Sub MouseDownEventHandler(sender As Object, e As SdoMouseEventArgs)
	Public Delegate Sub MouseEnterEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub MouseLeaveEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub MouseMoveEventHandler(sender As Object, e As SdoMouseEventArgs)
	Public Delegate Sub MouseUpEventHandler(sender As Object, e As SdoMouseEventArgs)
	Public Delegate Sub MouseZoomEventHandler(sender As Object, e As SdoCancelMouseEventArgs)
	Public Delegate Sub OperationModeChangeEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub PaperInfoChangedEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub PreviewKeyDownEventHandler(sender As Object, e As PreviewKeyDownEventArgs)
	Public Delegate Sub ProgressEventHandler(sender As Object, e As SdoProgressEventArgs)
	Public Delegate Sub ResizeEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub ScrollBarSettingChangedEventHandler(sender As Object, e As SdoScrollBarSettingChangedEventArgs)
	Public Delegate Sub ShapeActionExceptionEventHandler(sender As Object, e As SdoShapeActionExceptionEventArgs)
	Public Delegate Sub ShapeAddOperatedEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub ShapeAddedEventHandler(sender As Object, e As SdoShapesEventArgs)
	Public Delegate Sub ShapeAddingEventHandler(sender As Object, e As SdoCancelShapesEventArgs)
	Public Delegate Sub ShapeDeletedEventHandler(sender As Object, e As SdoShapesEventArgs)
	Public Delegate Sub ShapeDeletingEventHandler(sender As Object, e As SdoCancelShapesEventArgs)
	Public Delegate Sub ShapeEditHandleMovedEventHandler(sender As Object, e As SdoShapeEditHandleEventArgs)
	Public Delegate Sub ShapeEditHandleMovingDrawEventHandler(sender As Object, e As SdoShapeEditHandleDrawEventArgs)
	Public Delegate Sub ShapeEditHandleMovingEventHandler(sender As Object, e As SdoCancelShapeEditHandleEventArgs)
	Public Delegate Sub ShapeMovedEventHandler(sender As Object, e As SdoShapesEventArgs)
	Public Delegate Sub ShapeMovingEventHandler(sender As Object, e As SdoOffsetCancelShapesEventArgs)
	Public Delegate Sub ShapePointSearchingEventHandler(sender As Object, e As SdoPointSearchingEventArgs)
	Public Delegate Sub ShapeQueryContinueInputEventHandler(sender As Object, e As SdoShapeQueryContinueInputEventArgs)
	Public Delegate Sub ShapeRegionCreatingEventHandler(sender As Object, e As SdoRegionCreatingEventArgs)
	Public Delegate Sub ShapeRestoringEventHandler(sender As Object, e As SdoShapesEventArgs)
	Public Delegate Sub ShapeSelectedEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub ShapeVertexEditingEventHandler(sender As Object, e As SdoCancelShapeEventArgs)
	Public Delegate Sub ShowMessageEventHandler(sender As Object, e As SdoMessageEventArgs)
	Public Delegate Sub UndoBufferAddedEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub WindowClientGotFocusEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub WindowClientLostFocusEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub ZoomChangedEventHandler(sender As Object, e As EventArgs)

#End Region

End Class

#Region "Config/Paper"

''' <summary>図紙情報を保持するクラス</summary>
<Serializable> _
Public Class SdoPaper
	Inherits BaseCollections.DataFixedKeyObjectItemBase(Of SdoPaperCollection, SdoPaperKeys, SdoPaper)

	''' <summary>
	''' For standard entries the collection stores _size with the shorter side as width, and the
	''' default is 210×297 mm.
	''' </summary>
	Private _orientation As SdoPaperOrientations = SdoPaperOrientations.Landscape
	Private _size As Size = New Size(210, 297)

	Public Sub New(OwnerCollection As SdoPaperCollection, key As SdoPaperKeys)
		MyBase.New(OwnerCollection, key)
	End Sub

	''' <summary>
	''' Any orientation other than Portrait swaps the stored sides; for example, A4 stored as
	''' 210×297 returns 297×210 for Landscape.
	''' </summary>
	Public Function GetSize(orientation As SdoPaperOrientations) As Size
		If orientation = SdoPaperOrientations.Portrait Then
			Return _size
		Else
			Return New Size(_size.Height, _size.Width)
		End If
	End Function

	''' <summary>
	''' The size is stored exactly as given, unswapped, so callers pass it in the portrait order
	''' that GetSize assumes.
	''' </summary>
	Public Sub SetSize(orientation As SdoPaperOrientations, size As Size)
		Me._orientation = orientation
		Me._size = size
	End Sub

	''' <summary>
	''' The text uses whatever size is passed; for example, "A4" with GetSize(Landscape) gives "A4
	''' (297mm × 210mm)".
	''' </summary>
	Public Function GetViewText(size As Size) As String
		Return _text & " (" & size.Width & "mm × " & size.Height & "mm)"
	End Function

	''' <summary>
	''' Width and Height return the stored size with no orientation applied.
	''' </summary>
	Public ReadOnly Property Width() As Integer
		Get
			Return _size.Width
		End Get
	End Property

	Public ReadOnly Property Height() As Integer
		Get
			Return _size.Height
		End Get
	End Property

	''' <summary>
	''' 現在の値からPaperKind変換を行います.
	''' </summary>
	''' <returns>変換された標準用紙タイプ</returns>
	Public Function ToPaperKind() As PaperKind
		' The key's numeric value is parsed as a PaperKind, so a key maps to a standard kind only
		' where its number equals that kind's number. If parsing fails, TryParse sets the default
		' value, which is PaperKind.Custom (0).
		Dim keyText As String = CInt(Key).ToString()

		'PaperKind.Customから設定可能なすべての紙サイズを定数で設定でき、
		'指定した定数と異なる場合はCustomで返します.
		Dim kind As PaperKind = PaperKind.Custom
		[Enum].TryParse(Of PaperKind)(keyText, kind)

		Return kind
	End Function

End Class

''' <summary>標準図紙情報コレクションクラス</summary>
<Serializable> _
Public Class SdoPaperCollection
	Inherits BaseCollections.DataFixedKeyCollectionBase(Of SdoPaperCollection, SdoPaperKeys, SdoPaper)

	''' <summary>
	''' Registers the fixed paper list in millimetres, each with the shorter side first and
	''' Landscape as the orientation; the custom entry starts at 0×0.
	''' </summary>
	Public Sub New()
		Add(SdoPaperKeys.A1, "A1", SdoPaperOrientations.Landscape, New Size(594, 841))
		Add(SdoPaperKeys.A2, "A2", SdoPaperOrientations.Landscape, New Size(420, 594))
		Add(SdoPaperKeys.A3, "A3", SdoPaperOrientations.Landscape, New Size(297, 420))
		Add(SdoPaperKeys.A4, "A4", SdoPaperOrientations.Landscape, New Size(210, 297))
		Add(SdoPaperKeys.B2, "B2", SdoPaperOrientations.Landscape, New Size(500, 707))
		Add(SdoPaperKeys.Original, "カスタム", SdoPaperOrientations.Landscape, New Size(0, 0))
	End Sub

	''' <summary>
	''' The base collection calls this factory to build the item for a key, with this collection as
	''' its owner.
	''' </summary>
	Protected Overrides Function CreateItem(key As SdoPaperKeys) As Object
		Return New SdoPaper(Me, key)
	End Function

	''' <summary>
	''' Creates the item through the base Add(key, text) and then sets its orientation and size on
	''' it.
	''' </summary>
	Public Overridable Overloads Function Add(key As SdoPaperKeys, text As String, orientation As SdoPaperOrientations, size As Size) As SdoPaper
		Dim item = Add(key, text)
		item.SetSize(orientation, size)
		Return item
	End Function

End Class

#End Region
