' Loads a parsed JWW drawing held in a DirectJWWStream onto an SdoPage as layers and shapes, and
' records the additions in an undo buffer, along with any shapes it clears from reused layers.
' Load resets the per-call fields and builds the pen table in DrawingObject. It then adds filled
' solids and bitmap texts first, and walks the draw order so that LoadObject can pass each record
' to a loader for its data type. Every loader resolves its layer through GetLayerObject,
' multiplies JWW coordinates by header.Scale(0), appends the new shape to the shared list and
' widens _loadJWWDataRangeRect. Block references are flattened by ExpandBlockDataToDataSet, which
' uses ModifyDataSet and the Modify* functions to scale, rotate and move every member record
' before it is loaded like top-level data. After the walk, Load reorders the layers it touched,
' optionally shifts the top-level shapes, and writes the undo records.
Option Explicit On

Imports Belnedex.DrawingObjects.Utilities
Imports Belnedex.DrawingObjects.DirectJWWConstants

''' <summary> DirectJWWのデータをSdoPageに読み込む処理をまとめたクラスです。 </summary>
Public Class DirectJWWforPage

#Region "イベント変数"
	''' <summary>
	''' 進捗イベントハンドラ
	''' </summary>
	''' <param name="sender">送信元オブジェクト</param>
	''' <param name="e">イベントパラメーター(SdoProgressEventArgs)</param>
	''' <remarks>Progressイベントで使用されるイベントハンドラです。</remarks>
	Public Event Progress(ByVal sender As Object, ByVal e As SdoProgressEventArgs)
#End Region

#Region "インスタンス変数"
	''' <summary>
	''' 描画するレイヤーインデックス(オフセット)
	''' </summary>
	''' <remarks>描画開始番号を覚えておく</remarks>
	Protected _layerIndex As Integer = 0
	''' <summary>
	''' レイヤーを格納しているディクショナリー
	''' </summary>
	''' <remarks></remarks>
	Protected _jwwLayerDic As Generic.Dictionary(Of String, SdoLayer) = Nothing
	''' <summary>
	''' 読込んだデータ座標の最大最小値
	''' </summary>
	''' <remarks></remarks>
	Protected _loadJWWDataRangeRect As New SdoRectRegion
	''' <summary>
	''' Holds the pen table that every loader reads for colour and width by pen index; Load
	''' re-initializes it from the file header on each call.
	''' </summary>
	Protected _drawingObject As New DrawingObject
	''' <summary>
	''' 制御文字のフラグ
	''' </summary>
	''' <remarks></remarks>
	Protected _controlCharacter As Boolean = True
	''' <summary>
	''' 読込み対象のレイヤーグループ名
	''' </summary>
	''' <remarks></remarks>
	Private _loadLayerGroupName As String = ""
	''' <summary>
	''' レイヤーオーナーデータ
	''' </summary>
	''' <remarks></remarks>
	Private _loadLayerOwnerData As Integer = 0
	''' <summary>
	''' UndoBuffer
	''' </summary>
	''' <remarks></remarks>
	Private _loadUndoBuffer As SdoUndoBuffer = Nothing
#End Region

#Region "メソッド(Public)"
	'===========================================================
	'メソッド
	'===========================================================
	''' <summary> JWWデータの読込み処理を行います。 </summary>
	''' <param name="page">読込み対象のページです。</param>
	''' <param name="undoBuffer">UndoBufferオブジェクト</param>
	''' <param name="layerGroupName">読込み対象のレイヤーグループ名</param>
	''' <param name="layerOwnerData">SdoLayer.OwnerData値</param>
	''' <param name="workPageContainer">WorkPageの親コントロールオブジェクト</param>
	''' <param name="directJWW">読込み対象のDirectJWWStreamオブジェクトです。</param>
	''' <param name="isOffset">読込んだデータをページの先頭に配置する場合、True</param>
	''' <param name="offsetX">isOffset=Trueの場合の左上X座標</param>
	''' <param name="offsetY">isOffset=Trueの場合の左上Y座標</param>
	''' <param name="lineWidth">三角スケールで指定された開始図形番号</param>
	''' <returns>読込まれたshapeの数を返します。</returns>
	''' <remarks> undoBufferは、UNDO情報を保持しません。引数を通じて渡された情報を、アンドゥバッファに格納するだけです。</remarks>
	Public Function Load(page As SdoPage, undoBuffer As SdoUndoBuffer, layerGroupName As String, layerOwnerData As Integer, workPageContainer As Windows.Forms.Control, directJWW As DirectJWWStream, _
        Optional isOffset As Boolean = False, Optional offsetX As Double = 0, Optional offsetY As Double = 0, Optional lineWidth As Single = -1) As Integer
		' The loaders fill both lists as they go: addLayerList gets only layers newly created by
		' GetLayerObject, and addShapeList gets every shape created in this call. Load uses both
		' afterwards for the offset shift, the undo records and the returned count.
		Dim addLayerList As New Generic.List(Of SdoLayer)
		Dim addShapeList As New Generic.List(Of SdoShape)
		Dim jwwData As JwwDataFile = directJWW.Items

		' Captured before any layer is added, so the reindexing step places the layers of this
		' load after the page's existing ones; a page with 3 layers gives them indices 3, 4 and so
		' on.
		_layerIndex = page.Layers.Count
		_jwwLayerDic = New Generic.Dictionary(Of String, SdoLayer)
		' The range, layer cache, group name, owner data and undo buffer are per-call state read
		' by GetLayerObject and the loaders; each Load overwrites them here at its start.
		_loadJWWDataRangeRect.InitMaxMin()
		_loadLayerGroupName = layerGroupName
		_loadLayerOwnerData = layerOwnerData
		_loadUndoBuffer = undoBuffer

        '進捗状況(百分率)
        RaiseEvent Progress(Me, New SdoProgressEventArgs(0))

        ' Must run before any loader, because the loaders read _drawingObject.PenStyle(penColor)
        ' for colour and width. Initialize disposes the previous call's Graphics and pens before
        ' building new ones from this header.
        _drawingObject.Initialize(jwwData.Header, workPageContainer)

		'線、文字、寸法を除く図形データをすべて描く
		For j As Integer = 1 To directJWW.Items.DrawData.DataSet.SolidDataCount
			' Solid records are loaded before anything in the draw order, so their filled shapes
			' are added to the page ahead of lines, arcs and texts. Indices run from 1 to the
			' count, matching the 1-based arrays used throughout this class.
			LoadObjectSolidData(page, directJWW, directJWW.Items.Header, directJWW.Items.DrawData.DataSet.SolidData(j), addLayerList, addShapeList)
		Next
		' This pass creates image shapes only for texts that start with "^@BM". LoadObjectTextData
		' skips exactly those texts later, so a text record never yields both an image and a text
		' shape.
		For j As Integer = 1 To directJWW.Items.DrawData.DataSet.TextDataCount
			'Bitmap
			LoadObjectBmpData(page, directJWW, directJWW.Items.Header, directJWW.Items.DrawData.DataSet.TextData(j), addLayerList, addShapeList)
		Next

		Dim progressPercentageCur As Integer = 0
		Dim progressCount As Integer = 0
		For i As Integer = 1 To jwwData.DrawData.DataSet.DrawOrderCount
			' Progress is raised only when the rounded percentage changes. Convert.ToInt32 rounds
			' half to even: with 200 draw-order entries, progressCount 3 gives 1.5, which is
			' reported as 2.
			Dim progressPercentage As Integer = Convert.ToInt32(progressCount / jwwData.DrawData.DataSet.DrawOrderCount * 100)
			If (progressPercentage <> progressPercentageCur) Then
				progressPercentageCur = progressPercentage
                RaiseEvent Progress(Me, New SdoProgressEventArgs(progressPercentage))
			End If
			' Block references reached here are expanded recursively inside LoadObject, so one
			' draw-order entry can add many shapes.
			LoadObject(page, directJWW, directJWW.Items.Header, directJWW.Items.DrawData.DataSet, i, addLayerList, addShapeList)
			progressCount += 1
		Next
		' Every layer cached during this load, whether created or reused, is sorted by its Text
		' and given consecutive indices.
		Dim list As Generic.List(Of KeyValuePair(Of String, SdoLayer)) = SortByValue(_jwwLayerDic)
		For i As Integer = 0 To list.Count - 1 Step 1
			Dim obj As KeyValuePair(Of String, SdoLayer) = list(i)
			' With _layerIndex 3, the first layer in sorted order gets index 3 and the second gets
			' index 4.
			obj.Value.SetIndex(i + _layerIndex)
		Next

		'========== 図面の移送
		If isOffset Then
			For Each shape As SdoShape In addShapeList
				If (shape.ParentShapeKey = -1) Then
					' Only shapes whose ParentShapeKey is -1 are moved. The shift maps the data
					' range's minimum corner to (offsetX, offsetY); for example, X1 120 with
					' offsetX 0 moves each shape by -120 in X.
					shape.MoveOffset(offsetX - _loadJWWDataRangeRect.X1, offsetY - _loadJWWDataRangeRect.Y1)
					shape.Refresh()
				End If
			Next
		End If

		' Undo records come in this order: any Delete records written by GetLayerObject while
		' clearing reused layers, then Add records for the newly created layers, then Add records
		' for the top-level shapes.
		For Each obj As SdoLayer In addLayerList
			undoBuffer.AddLayer(SdoUndoActionTypes.Add, obj)
		Next
		For Each shape As SdoShape In addShapeList
			If (shape.ParentShapeKey = -1) Then
				undoBuffer.AddShape(SdoUndoActionTypes.Add, shape.Key, True, False)
			End If
		Next

        '進捗状況(百分率)
        RaiseEvent Progress(Me, New SdoProgressEventArgs(100))

        ' The count covers every shape in addShapeList, including those with a parent, and not
        ' only the ones given undo records.
        Return addShapeList.Count
	End Function
#End Region

#Region "図面データ読込み処理"
	''' <summary>
	''' 図面読込み処理(1オブジェクト)
	''' </summary>
	''' <param name="page">SdoPage</param>
	''' <param name="directJWW"></param>
	''' <param name="header"></param>
	''' <param name="dataSet"></param>
	''' <param name="selectIndex"></param>
	''' <param name="addedLayerList"></param>
	''' <param name="addedShapeList"></param>
	''' <remarks></remarks>
	Protected Sub LoadObject(page As SdoPage, directJWW As DirectJWWStream, header As DirectJWWHeader, dataSet As DirectJWWConstants.DataSet, _
		selectIndex As Integer, addedLayerList As Generic.List(Of SdoLayer), addedShapeList As Generic.List(Of SdoShape))
		Dim typeOrder As Integer = 0

		' DataTypeOrder is the 1-based index of the record inside its own type's array, so one
		' draw-order entry selects LineData, CircleArcData, PointData, TextData or BlockData
		' depending on DataType.
		typeOrder = CInt(dataSet.DrawOrder(selectIndex).DataTypeOrder)
		Select Case dataSet.DrawOrder(selectIndex).DataType
			Case 1
				'=====================================================
				'線
				'=====================================================
				LoadObjectLineData(page, directJWW, header, dataSet.LineData(typeOrder), addedLayerList, addedShapeList)

			' Records with ZenEnFlg 1 go to the full-circle loader; every other value is treated
			' as an arc.
			Case 2
				'=====================================================
				'円／円弧
				'=====================================================
				If dataSet.CircleArcData(typeOrder).ZenEnFlg <> 1 Then
					LoadObjectCircleArcData(page, directJWW, header, dataSet.CircleArcData(typeOrder), addedLayerList, addedShapeList)
				Else
					LoadObjectCircleData(page, directJWW, header, dataSet.CircleArcData(typeOrder), addedLayerList, addedShapeList)
				End If

			Case 3
				'=====================================================
				'点
				'=====================================================
				LoadObjectPointData(page, directJWW, header, dataSet.PointData(typeOrder), addedLayerList, addedShapeList)

			Case 4
				'=====================================================
				'文字／寸法文字
				'=====================================================
				LoadObjectTextData(page, directJWW, header, dataSet.TextData(typeOrder), addedLayerList, addedShapeList)

			' Types 5 and 6 produce no shape here, and any other type falls through without
			' effect.
			Case 5, 6

			Case 7
				'=====================================================
				'ブロック参照
				'=====================================================
				LoadObjectBlockData(page, directJWW, header, dataSet.BlockData(typeOrder), selectIndex, addedLayerList, addedShapeList)

			Case Else
				Exit Select

		End Select
	End Sub

	''' <summary>
	''' Picks a builder from PenStyle, then fills the result with the pen colour for PenColor;
	''' PenStyle 111 leaves shapeObj Nothing, so nothing is added for it.
	''' </summary>
	Protected Sub LoadObjectSolidData(page As SdoPage, directJWW As DirectJWWStream, header As DirectJWWHeader, solidData As SolidData, addedLayerList As Generic.List(Of SdoLayer), addedShapeList As Generic.List(Of SdoShape))
		Dim layerObj As SdoLayer = GetLayerObject(page, directJWW, solidData.GLayer, solidData.Layer, addedLayerList)
		Dim shapeObj As SdoShape = Nothing
		Select Case solidData.PenStyle
			Case 105, 106
				' Arcs and full shapes are told apart by the sweep in X3: anything farther than
				' 0.00001 from ±2π is an arc. EndY 1 with a sweep above 0.1 picks the circular
				' builder, so a full 2π sweep with EndY 1 goes to AddCircleSolidData, and the same
				' sweep with EndY 0.5 goes to AddEllipseSolidData.
				If 0.00001 < Math.Abs(Math.Abs(solidData.X3) - (Math.PI * 2)) Then
					If solidData.EndY = 1 AndAlso 0.1 < Math.Abs(solidData.X3) Then
						shapeObj = AddCircleArcSolidData(page, layerObj, header, solidData)
					Else
						shapeObj = AddEllipseArcSolidData(page, layerObj, header, solidData)
					End If
				Else
					If solidData.EndY = 1 AndAlso 0.1 < Math.Abs(solidData.X3) Then
						shapeObj = AddCircleSolidData(page, layerObj, header, solidData)
					Else
						shapeObj = AddEllipseSolidData(page, layerObj, header, solidData)
					End If
				End If
			Case 111
				Exit Select
			Case Else
				shapeObj = AddOtherSolidData(page, layerObj, header, solidData)
		End Select
		' The fill colour comes from the same pen table the line loaders use, indexed by PenColor.
		' Each shape also widens the data range that Load's offset step relies on.
		If Not shapeObj Is Nothing Then
			shapeObj.FillDraw = True
			shapeObj.FillColor = _drawingObject.PenStyle(solidData.PenColor).Color
			shapeObj.Refresh()
			addedShapeList.Add(shapeObj)
			_loadJWWDataRangeRect.AddMaxMin(shapeObj.RectRegion)
		End If
	End Sub

	''' <summary>
	''' Builds a region whose outer points are the arc at radius EndX and whose one inner collection
	''' is the arc at radius Y3. Both are scaled by Scale(0), share the centre and span the same
	''' angles, which gives a filled band along the arc.
	''' </summary>
	Protected Function AddCircleArcSolidData(page As SdoPage, layerObj As SdoLayer, header As DirectJWWHeader, solidData As SolidData) As SdoShape
		Dim centerX As Double = solidData.StartX * header.Scale(0)
		Dim centerY As Double = solidData.StartY * header.Scale(0)
		Dim center As New SdoPoint(centerX, centerY)
		Dim hankei As Double = solidData.EndX * header.Scale(0)
		Dim angle1 As Double = 0.0
		Dim angle2 As Double = 0.0
		' A negative sweep is turned around so that angle1 stays below angle2: Y2 1.0, X2 0.5 and
		' X3 -0.8 give 0.7 to 1.5.
		If solidData.X3 < 0 Then
			angle1 = solidData.Y2 + solidData.X2 + solidData.X3
			angle2 = solidData.Y2 + solidData.X2
		Else
			angle1 = solidData.Y2 + solidData.X2
			angle2 = solidData.Y2 + solidData.X2 + solidData.X3
		End If
		' Both end points come from rotating the outer-radius point on the +X side about the
		' centre, and the same two points are passed to both CreateArcPoints calls.
		Dim pts1 As SdoPoint = SdoTools.GetRotationPoint(New SdoPoint(centerX + hankei, centerY), New SdoPoint(centerX, centerY), angle1)
		Dim pts2 As SdoPoint = SdoTools.GetRotationPoint(New SdoPoint(centerX + hankei, centerY), New SdoPoint(centerX, centerY), angle2)
		' Curve division follows the page root's CircleDivMinCount and CircleDivMaxLineLength.
		Dim ptsColl As SdoPointCollection = SdoTools.CreateArcPoints(center, hankei, pts1, pts2, page.Root.CircleDivMinCount, page.Root.CircleDivMaxLineLength)
		Dim hankei2 As Double = solidData.Y3 * header.Scale(0)
		Dim colls(0) As SdoPointCollection
		colls(0) = SdoTools.CreateArcPoints(center, hankei2, pts1, pts2, page.Root.CircleDivMinCount, page.Root.CircleDivMaxLineLength)
		Return page.Shapes.AddRegion(ptsColl, colls, colls.Length, layerObj.Key)
	End Function
	''' <summary>
	''' 楕円弧->ソリッド(塗り潰し楕円弧、塗り潰しに楕円を描き素材で穴を開ける)
	''' </summary>
	''' <param name="page"></param>
	''' <param name="layerObj"></param>
	''' <param name="header"></param>
	''' <param name="solidData"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Protected Function AddEllipseArcSolidData(page As SdoPage, layerObj As SdoLayer, header As DirectJWWHeader, solidData As SolidData) As SdoShape
		' Builds one closed polyline outline: the outer ellipse arc in its own order, then the
		' inner arc backwards, so that the two arcs join end to end into a single loop.
		Dim circleArcData As CircleArcData = ConvertSolidDataToCircleArcData(solidData)
		Dim shapeColl As New SdoShapeCollection(Nothing)
		Dim shape1 As SdoShape = shapeColl.AddPolyline(layerObj.Key)

		Dim points() As SdoPoint = GetEllipsePoints(header, circleArcData)
		For j As Integer = 0 To points.Length - 1
			shape1.Vertexes.Add(points(j).X, points(j).Y)
		Next

		'-------------------------------------------------------------
		'変平率
		Dim henekiritsu As Double = solidData.Y3
		' For PenStyle 106 the inner Henpeiritsu is recomputed so that both axes shrink by the
		' same amount. Outer Hankei 10, Henpeiritsu 0.8 and inner Y3 5 give (10*-0.2+5)/5 = 0.6,
		' so the outer axes 10 and 8 become 5 and 3. Other styles keep the outer ratio.
		If circleArcData.PenStyle = 106 Then
			circleArcData.Henpeiritsu = ((circleArcData.Hankei * (circleArcData.Henpeiritsu - 1)) + henekiritsu) / henekiritsu
		End If
		' Y3 is used unscaled here because GetEllipsePoints applies Scale(0) itself.
		circleArcData.Hankei = henekiritsu
		points = GetEllipsePoints(header, circleArcData)
		For j As Integer = points.Length - 1 To 0 Step -1
			shape1.Vertexes.Add(points(j).X, points(j).Y)
		Next
		'-------------------------------------------------------------

		' The points already carry the tilt (GetEllipsePoints turns them by KatamukiKaku), so no turn is added.
		shape1.Angle = 0
		shape1.PinType = SdoShapePinTypes.CenterMiddle
		shape1.Closed = True
		shape1.Refresh()

		'Regionではださないので、PolyLineとして出力
		Dim shape2 As SdoPolylineShape = page.Shapes.AddPolyline(layerObj.Key)
		' The outline is built in a detached SdoShapeCollection created with Nothing and then
		' imported into a polyline added to the page's own collection; that page polyline is the
		' shape returned and recorded.
		shape2.Import(shape1)
		Return shape2
	End Function
	''' <summary>
	''' Same construction as AddCircleArcSolidData but with full circles: outer radius EndX and
	''' inner radius Y3, both times Scale(0), sharing the centre.
	''' </summary>
	Protected Function AddCircleSolidData(page As SdoPage, layerObj As SdoLayer, header As DirectJWWHeader, solidData As SolidData) As SdoShape
		Dim centerX As Double = solidData.StartX * header.Scale(0)
		Dim centerY As Double = solidData.StartY * header.Scale(0)
		Dim center As New SdoPoint(centerX, centerY)
		Dim hankei As Double = solidData.EndX * header.Scale(0)
		Dim ptsColl As SdoPointCollection = SdoTools.CreateCirclePoints(center, hankei, page.Root.CircleDivMinCount, page.Root.CircleDivMaxLineLength)
		Dim hankei2 As Double = solidData.Y3 * header.Scale(0)
		Dim colls(0) As SdoPointCollection
		colls(0) = SdoTools.CreateCirclePoints(center, hankei2, page.Root.CircleDivMinCount, page.Root.CircleDivMaxLineLength)
		Return page.Shapes.AddRegion(ptsColl, colls, colls.Length, layerObj.Key)
	End Function
	''' <summary>
	''' 楕円->ソリッド(塗り潰し楕円、塗り潰しに楕円を描き素材で穴を開ける)
	''' </summary>
	''' <param name="page"></param>
	''' <param name="layerObj"></param>
	''' <param name="header"></param>
	''' <param name="solidData"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Protected Function AddEllipseSolidData(page As SdoPage, layerObj As SdoLayer, header As DirectJWWHeader, solidData As SolidData) As SdoShape
		' Builds an outer ellipse from Hankei and an inner one with Hankei replaced by Y3, both
		' untilted, in a detached collection from integer boxes. Both are turned by X2 about the
		' exact centre, and their WorkDatas become the outer and inner point collections of a page
		' region.
		Dim centerX As Double = solidData.StartX * header.Scale(0)
		Dim centerY As Double = solidData.StartY * header.Scale(0)
		Dim center As New SdoPoint(centerX, centerY)
		Dim inf As CircleArcData = ConvertSolidDataToCircleArcData(solidData)
		Dim infs(1) As Drawing.Point
		' GetEllipseInf returns Drawing.Point values, so the box corners are whole units; a left
		' edge at 7.4 becomes 7.
		infs = GetEllipseInf(header, inf)
		centerX = infs(0).X
		centerY = infs(0).Y
		Dim endX As Double = infs(1).X
		Dim endY As Double = infs(1).Y
		Dim shape1 As SdoShape = Nothing
		Dim shape2 As SdoShape = Nothing

		Dim shapeColl As New SdoShapeCollection(Nothing)
		shape1 = shapeColl.AddEllipse(centerX, centerY, endX, endY, layerObj.Key)
		' Only Hankei changes for the inner ellipse, so it keeps the outer Henpeiritsu and centre.
		inf.Hankei = solidData.Y3
		infs = GetEllipseInf(header, inf)
		centerX = infs(0).X
		centerY = infs(0).Y
		endX = infs(1).X
		endY = infs(1).Y
		shape2 = shapeColl.AddEllipse(centerX, centerY, endX, endY, layerObj.Key)
		' X2 is passed through SdoMath.Degrees to set Angle.
		shape1.Angle = SdoMath.Degrees(solidData.X2)
		shape2.Angle = SdoMath.Degrees(solidData.X2)
		' The pin is the unrounded centre computed before GetEllipseInf, so both ellipses turn
		' about the exact centre rather than the middle of the rounded box.
		shape1.Pin = center
		shape1.PinType = SdoShapePinTypes.CenterMiddle
		shape2.Pin = center
		shape2.PinType = SdoShapePinTypes.CenterMiddle
		shape1.Refresh()
		shape2.Refresh()
		'-------------------------------------------------------------
		Dim ptsColl As New SdoPointCollection
		Dim colls(0) As SdoPointCollection
		ptsColl.Import(shape1.WorkDatas)
		colls(0) = New SdoPointCollection
		colls(0).Import(shape2.WorkDatas)
		Return page.Shapes.AddRegion(ptsColl, colls, colls.Length, layerObj.Key)
	End Function
	''' <summary>
	''' Region以外のAutoCAD上の塗り潰し図形(ポリライン⇒Donutなど)を作成します
	''' </summary>
	''' <param name="page"></param>
	''' <param name="layerObj"></param>
	''' <param name="header"></param>
	''' <param name="solidData"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Protected Function AddOtherSolidData(page As SdoPage, layerObj As SdoLayer, header As DirectJWWHeader, solidData As SolidData) As SdoShape
		' Builds a closed polyline from GetSolidPoints: four corners for PenStyle below 101, and
		' ellipse outline points for PenStyle 101.
		Dim shapeColl As New SdoShapeCollection(Nothing)
		Dim shape As SdoShape = shapeColl.AddPolyline(layerObj.Key)
		Dim jwwPts() As JWWPoint = GetSolidPoints(header, solidData)
		' shapePts has the same length as the JWWPoint array, so the polyline gets one vertex per
		' returned point.
		Dim shapePts(jwwPts.Length - 1) As SdoPoint
		For i As Integer = 0 To jwwPts.Length - 1
			shapePts(i).X = jwwPts(i).X
			shapePts(i).Y = jwwPts(i).Y
		Next
		For i As Integer = 0 To shapePts.Length - 1
			shape.Vertexes.Add(shapePts(i).X, shapePts(i).Y)
		Next
		shape.Closed = True
		shape.Refresh()

		' As in the ellipse-arc builder, the detached polyline is imported into a polyline on the
		' page, which is returned.
		Dim shape2 As SdoPolylineShape = page.Shapes.AddPolyline(layerObj.Key)
		shape2.Import(shape)
		Return shape2
	End Function

	''' <summary>
	''' Maps the solid's generic fields onto arc fields: StartX and StartY stay the centre, EndX
	''' becomes Hankei, Y2 becomes KaishiKaku, X3 EnkoKaku, X2 KatamukiKaku and EndY Henpeiritsu.
	''' ModifySolid uses the same mapping in both directions.
	''' </summary>
	Protected Function ConvertSolidDataToCircleArcData(ByRef solidData As SolidData) As CircleArcData
		Dim circleArcData As New CircleArcData
		circleArcData.GroupNo = solidData.GroupNo
		circleArcData.PenStyle = solidData.PenStyle
		circleArcData.PenColor = solidData.PenColor
		circleArcData.PenWidth = solidData.PenWidth
		circleArcData.Layer = solidData.Layer
		circleArcData.GLayer = solidData.GLayer
		circleArcData.Flg = solidData.Flg
		circleArcData.StartX = solidData.StartX
		circleArcData.StartY = solidData.StartY
		circleArcData.Hankei = solidData.EndX
		circleArcData.KaishiKaku = solidData.Y2
		circleArcData.EnkoKaku = solidData.X3
		circleArcData.KatamukiKaku = solidData.X2
		circleArcData.Henpeiritsu = solidData.EndY
		' ZenEnFlg is set to 1 only when Y3 is 100; otherwise it keeps the value of a new
		' CircleArcData.
		If solidData.Y3 = 100 Then circleArcData.ZenEnFlg = 1

		Return circleArcData
	End Function
	''' <summary>
	''' Returns the outline for a solid. PenStyle below 101 gives four scaled corner points, and
	''' PenStyle 101 gives the ellipse arc points plus a closing point chosen by Y3. Any other
	''' PenStyle returns the one-element array from the declaration.
	''' </summary>
	Protected Function GetSolidPoints(header As DirectJWWHeader, solidData As SolidData) As JWWPoint()
		Dim dblKakudo1 As Double
		Dim dblKakudo2 As Double
		Dim kasanari As Integer
        Dim circleArcData As CircleArcData
		Dim jwwPt(0) As JWWPoint
		Select Case solidData.PenStyle
			Case Is < 101
				ReDim jwwPt(3)
				jwwPt(0).X = solidData.StartX * header.Scale(0)
				jwwPt(0).Y = solidData.StartY * header.Scale(0)
				jwwPt(1).X = solidData.EndX * header.Scale(0)
				jwwPt(1).Y = solidData.EndY * header.Scale(0)
				jwwPt(2).X = solidData.X2 * header.Scale(0)
				jwwPt(2).Y = solidData.Y2 * header.Scale(0)
				jwwPt(3).X = solidData.X3 * header.Scale(0)
				jwwPt(3).Y = solidData.Y3 * header.Scale(0)
			Case 101
				circleArcData = ConvertSolidDataToCircleArcData(solidData)
				Dim tmpJwwPt() As SdoPoint = GetEllipsePoints(header, circleArcData)
				ReDim jwwPt(tmpJwwPt.Length - 1)
				For i As Integer = 0 To tmpJwwPt.Length - 1
					jwwPt(i).X = tmpJwwPt(i).X
					jwwPt(i).Y = tmpJwwPt(i).Y
				Next
				Select Case solidData.Y3
					' Y3 0 appends the scaled centre, so the closed outline is a sector.
					Case 0
						ReDim Preserve jwwPt(UBound(jwwPt) + 1)
						jwwPt(UBound(jwwPt)).X = solidData.StartX * header.Scale(0)
						jwwPt(UBound(jwwPt)).Y = solidData.StartY * header.Scale(0)
					' Y3 5 and 100 add nothing, so the closed polyline joins the two arc ends
					' directly.
					Case 5
					Case 100
					' Y3 -1 appends the point where the tangents at the two arc ends meet.
					Case -1
						kasanari = UBound(jwwPt)
						' The angles of the first and last points are measured from the scaled
						' centre with the tilt removed, putting them in the ellipse's own axes.
						dblKakudo1 = GetAngle(circleArcData.StartX * header.Scale(0), circleArcData.StartY * header.Scale(0), jwwPt(0).X, jwwPt(0).Y) - circleArcData.KatamukiKaku
						dblKakudo2 = GetAngle(circleArcData.StartX * header.Scale(0), circleArcData.StartY * header.Scale(0), jwwPt(kasanari).X, jwwPt(kasanari).Y) - circleArcData.KatamukiKaku
						Dim dblBairitsu1 As Double = 1
						Dim dblBairitsu2 As Double = 1 / circleArcData.Henpeiritsu
						' Dividing Y by Henpeiritsu maps each angle onto the unstretched circle,
						' where adding π/2 gives the tangent direction. The following calls
						' stretch Y back by Henpeiritsu and restore the tilt.
						dblKakudo1 = ChangeAngle(dblKakudo1, dblBairitsu1, dblBairitsu2) + (Math.PI / 2)
						dblBairitsu1 = 1
						dblBairitsu2 = 1 / circleArcData.Henpeiritsu
						dblKakudo2 = ChangeAngle(dblKakudo2, dblBairitsu1, dblBairitsu2) + (Math.PI / 2)
						dblBairitsu1 = 1
						dblKakudo1 = ChangeAngle(dblKakudo1, dblBairitsu1, circleArcData.Henpeiritsu) + circleArcData.KatamukiKaku
						dblBairitsu1 = 1
						dblKakudo2 = ChangeAngle(dblKakudo2, dblBairitsu1, circleArcData.Henpeiritsu) + circleArcData.KatamukiKaku
						ReDim Preserve jwwPt(kasanari + 1)
						' Intersects the line through the first point along its tangent with the
						' line through the last point along its tangent; the Cos and Sin offsets
						' only set the directions.
						jwwPt(UBound(jwwPt)) = GetCrossPoint(jwwPt(0).X, jwwPt(0).Y, jwwPt(0).X + Math.Cos(dblKakudo1), jwwPt(0).Y + Math.Sin(dblKakudo1), jwwPt(kasanari).X, jwwPt(kasanari).Y, jwwPt(kasanari).X + Math.Cos(dblKakudo2), jwwPt(kasanari).Y + Math.Sin(dblKakudo2))
				End Select
		End Select
		Return jwwPt
	End Function

	''' <summary>
	''' Bitmap画像の読込み
	''' </summary>
	''' <param name="page">SdoPage</param>
	''' <param name="directJWW"></param>
	''' <param name="header"></param>
	''' <param name="textData"></param>
	''' <param name="addedLayerList"></param>
	''' <param name="addedShapeList"></param>
	''' <remarks>
	''' Jww仕様書には「Bitmap画像を使う時は、文字で管理する」と書かれているため、上書きレイヤーの文字にBitmapファイルのパスが
	''' 書かれている場合は、jwwデータ文字中のBitmap指定を解釈し、指定されている最大・最小ブロック数に収まる範囲で
	''' 画像をはります。
	''' </remarks>
	Protected Sub LoadObjectBmpData(page As SdoPage, directJWW As DirectJWWStream, header As DirectJWWHeader, textData As TextData, addedLayerList As Generic.List(Of SdoLayer), addedShapeList As Generic.List(Of SdoShape))
        ' The length check guards Substring; shorter texts are left to LoadObjectTextData.
        If textData.Text.Length >= 4 Then
            If textData.Text.Substring(0, 4) = "^@BM" Then
                Dim layerObj As SdoLayer = GetLayerObject(page, directJWW, textData.GLayer, textData.Layer, addedLayerList)
                Dim location As New SdoPoint(textData.StartX * header.Scale(0), textData.StartY * header.Scale(0))
                ' The expected form is prefix plus path, then width and height, separated by
                ' commas. For example, "^@BMpic.bmp,100,50" gives the file "pic.bmp", width 100
                ' and height 50, before scaling by Scale(0).
                Dim listStr() As String = textData.Text.Split(","c)
                Dim file As String = listStr(0).Substring(4)
                Dim width As Double = ConvertValue.ToDouble(listStr(1)) * header.Scale(0)
                Dim height As Double = ConvertValue.ToDouble(listStr(2)) * header.Scale(0)
                Dim size As New SdoSize(width, height)

                Dim imageInfo As SdoImageInfo = Nothing
                ' Any exception from FromFile leaves imageInfo Nothing, so an unreadable or absent
                ' file adds no shape.
                Try
                    imageInfo = SdoImageInfo.FromFile(file)
                Catch ex As Exception
                    'イメージファイルがない場合
                End Try
                If Not imageInfo Is Nothing Then
                    Try
                        Dim img As SdoDivideImage = SdoDivideImage.FromImageInfo(imageInfo)
                        If Not img Is Nothing Then
                            Dim shapeObj As SdoShape = page.Shapes.AddImage(location, size, img, layerObj.Key)
                            ' imageInfo is disposed and cleared once the image shape exists. The
                            ' Finally block therefore disposes it only when no shape was made,
                            ' either because FromImageInfo returned Nothing or because it threw.
                            imageInfo.Dispose()
                            imageInfo = Nothing
                            shapeObj.Refresh()
                            addedShapeList.Add(shapeObj)
                            _loadJWWDataRangeRect.AddMaxMin(shapeObj.RectRegion)
                        End If
                    Finally
                        If Not imageInfo Is Nothing Then imageInfo.Dispose()
                    End Try
                End If
            End If
        End If
    End Sub

	''' <summary>
	''' 線データを読込む
	''' </summary>
	''' <param name="page">SdoPage</param>
	''' <param name="directJWW"></param>
	''' <param name="header"></param>
	''' <param name="lineData"></param>
	''' <param name="addedLayerList"></param>
	''' <param name="addedShapeList"></param>
	''' <remarks></remarks>
	Protected Sub LoadObjectLineData(page As SdoPage, directJWW As DirectJWWStream, header As DirectJWWHeader, lineData As LineData, addedLayerList As Generic.List(Of SdoLayer), addedShapeList As Generic.List(Of SdoShape))
		' Both ends are scaled by Scale(0). Colour comes from the pen table by PenColor, dash
		' style from PenStyle, and width from GetLineWidth, which is also keyed by PenColor.
		Dim layerObj As SdoLayer = GetLayerObject(page, directJWW, lineData.GLayer, lineData.Layer, addedLayerList)
		Dim startX As Double = lineData.StartX * header.Scale(0)
		Dim startY As Double = lineData.StartY * header.Scale(0)
		Dim endX As Double = lineData.EndX * header.Scale(0)
		Dim endY As Double = lineData.EndY * header.Scale(0)
		Dim shapeObj As SdoShape = page.Shapes.AddLine(startX, startY, endX, endY, layerObj.Key)
		shapeObj.LineColor = _drawingObject.PenStyle(lineData.PenColor).Color
		shapeObj.LineStyle = GetDrawStyle(lineData.PenStyle)
		shapeObj.LineWidth = CType(GetLineWidth(lineData.PenColor), Single)
		' Lines, arcs, circles, points and texts loaded here all get NonSnapFlags.All; solids and
		' images do not.
		shapeObj.NonSnapFlags = SdoShapeNonSnapFlags.All
		shapeObj.Refresh()
		addedShapeList.Add(shapeObj)
		_loadJWWDataRangeRect.AddMaxMin(shapeObj.RectRegion)
	End Sub
	''' <summary>
	''' 円弧データを読込む
	''' </summary>
	''' <param name="page">SdoPage</param>
	''' <param name="directJWW"></param>
	''' <param name="header"></param>
	''' <param name="circleArcData"></param>
	''' <param name="addedLayerList"></param>
	''' <param name="addedShapeList"></param>
	''' <remarks></remarks>
	Protected Sub LoadObjectCircleArcData(page As SdoPage, directJWW As DirectJWWStream, header As DirectJWWHeader, circleArcData As CircleArcData, addedLayerList As Generic.List(Of SdoLayer), addedShapeList As Generic.List(Of SdoShape))
		Dim layerObj As SdoLayer = GetLayerObject(page, directJWW, circleArcData.GLayer, circleArcData.Layer, addedLayerList)
		Dim shapeObj As SdoShape = Nothing
        ' A plain arc shape is used only for Henpeiritsu exactly 1 with a sweep above 0.1. Other
        ' arcs, including very short circular ones, become polylines from GetEllipsePoints.
        If circleArcData.Henpeiritsu = 1 AndAlso 0.1 < Math.Abs(circleArcData.EnkoKaku) Then
            Dim sdoX As Double = circleArcData.StartX * header.Scale(0)
			Dim sdoY As Double = circleArcData.StartY * header.Scale(0)
			Dim sdoHankei As Double = circleArcData.Hankei * header.Scale(0)
			Dim sdoAngle1 As Double = 0.0
			Dim sdoAngle2 As Double = 0.0
			' The sweep sign decides which end comes first, so that sdoAngle1 is below sdoAngle2,
			' as in AddCircleArcSolidData.
			If circleArcData.EnkoKaku < 0 Then
				sdoAngle1 = circleArcData.KaishiKaku + circleArcData.KatamukiKaku + circleArcData.EnkoKaku
				sdoAngle2 = circleArcData.KaishiKaku + circleArcData.KatamukiKaku
			Else
				sdoAngle1 = circleArcData.KaishiKaku + circleArcData.KatamukiKaku
				sdoAngle2 = circleArcData.KaishiKaku + circleArcData.KatamukiKaku + circleArcData.EnkoKaku
			End If
			SdoTools.GetRotationPoint(New SdoPoint(sdoX + sdoHankei, sdoY), New SdoPoint(sdoX, sdoY), sdoAngle1)
			SdoTools.GetRotationPoint(New SdoPoint(sdoX + sdoHankei, sdoY), New SdoPoint(sdoX, sdoY), sdoAngle2)
			shapeObj = page.Shapes.AddArc(New SdoPoint(sdoX, sdoY), sdoHankei, sdoAngle1, sdoAngle2, layerObj.Key)
		Else
			' The vertices from GetEllipsePoints already include the tilt and the scaled centre.
			shapeObj = page.Shapes.AddPolyline(layerObj.Key)
			shapeObj.PinType = SdoShapePinTypes.CenterMiddle
			Dim points() As SdoPoint = GetEllipsePoints(header, circleArcData)
			For j As Integer = 0 To points.Length - 1
				shapeObj.Vertexes.Add(points(j).X, points(j).Y)
			Next
			' The points already carry the tilt (GetEllipsePoints turns them by KatamukiKaku), so no turn is added.
			shapeObj.Angle = 0
		End If
		shapeObj.LineColor = _drawingObject.PenStyle(circleArcData.PenColor).Color
		shapeObj.LineStyle = GetDrawStyle(circleArcData.PenStyle)
		shapeObj.LineWidth = CType(GetLineWidth(circleArcData.PenColor), Single)
		shapeObj.NonSnapFlags = SdoShapeNonSnapFlags.All
		shapeObj.Refresh()
		addedShapeList.Add(shapeObj)
		_loadJWWDataRangeRect.AddMaxMin(shapeObj.RectRegion)
    End Sub
    ''' <summary>
    ''' 円データを読込む
    ''' </summary>
    ''' <param name="page">SdoPage</param>
    ''' <param name="directJWW"></param>
    ''' <param name="header"></param>
    ''' <param name="circleData"></param>
    ''' <param name="addedLayerList"></param>
    ''' <param name="addedShapeList"></param>
    ''' <remarks></remarks>
    Protected Sub LoadObjectCircleData(page As SdoPage, directJWW As DirectJWWStream, header As DirectJWWHeader, circleData As CircleArcData, addedLayerList As Generic.List(Of SdoLayer), addedShapeList As Generic.List(Of SdoShape))
        ' Reached for ZenEnFlg 1. A true circle needs Henpeiritsu 1 and an EnkoKaku magnitude
        ' above 0.1. Otherwise an ellipse is built from GetEllipseInf's rounded box, pinned at the
        ' unrounded centre and turned by KatamukiKaku in degrees.
        Dim layerObj As SdoLayer = GetLayerObject(page, directJWW, circleData.GLayer, circleData.Layer, addedLayerList)
        Dim sdoX As Double = 0.0
        Dim sdoY As Double = 0.0
        Dim shapeObj As SdoShape = Nothing
        If circleData.Henpeiritsu = 1 AndAlso 0.1 < Math.Abs(circleData.EnkoKaku) Then
            'jwwの情報を初期ディレクトリのDWGの単位に変更
            sdoX = circleData.StartX * header.Scale(0)
            sdoY = circleData.StartY * header.Scale(0)
            Dim hankei As Double = circleData.Hankei * header.Scale(0)
            ' The centre and Hankei are both scaled by Scale(0) before AddCircle.
            shapeObj = page.Shapes.AddCircle(sdoX, sdoY, hankei, layerObj.Key)
        Else
            Dim infs(1) As Drawing.Point
            infs = GetEllipseInf(header, circleData)
            sdoX = infs(0).X
            sdoY = infs(0).Y
            Dim endX As Double = infs(1).X
            Dim endY As Double = infs(1).Y
            shapeObj = page.Shapes.AddEllipse(sdoX, sdoY, endX, endY, layerObj.Key)
            shapeObj.Pin = New SdoPoint(circleData.StartX * header.Scale(0), circleData.StartY * header.Scale(0))
            shapeObj.PinType = SdoShapePinTypes.CenterMiddle
            shapeObj.Angle = SdoMath.Degrees(circleData.KatamukiKaku)
        End If
        shapeObj.LineColor = _drawingObject.PenStyle(circleData.PenColor).Color
        shapeObj.LineStyle = GetDrawStyle(circleData.PenStyle)
        shapeObj.LineWidth = CType(GetLineWidth(circleData.PenColor), Single)
        shapeObj.NonSnapFlags = SdoShapeNonSnapFlags.All
        shapeObj.Refresh()
        addedShapeList.Add(shapeObj)
        _loadJWWDataRangeRect.AddMaxMin(shapeObj.RectRegion)
    End Sub

    ''' <summary>
    ''' 点データを読込む
    ''' </summary>
    ''' <param name="page">SdoPage</param>
    ''' <param name="directJWW"></param>
    ''' <param name="header"></param>
    ''' <param name="pointData"></param>
    ''' <param name="addedLayerList"></param>
    ''' <param name="addedShapeList"></param>
    ''' <remarks></remarks>
    Protected Sub LoadObjectPointData(page As SdoPage, directJWW As DirectJWWStream, header As DirectJWWHeader, pointData As PointData, addedLayerList As Generic.List(Of SdoLayer), addedShapeList As Generic.List(Of SdoShape))
        Dim layerObj As SdoLayer = GetLayerObject(page, directJWW, pointData.GLayer, pointData.Layer, addedLayerList)
        Dim sdoX As Double = pointData.StartX * header.Scale(0)
        Dim sdoY As Double = pointData.StartY * header.Scale(0)
        ' Points use only the scaled position and the pen settings; KaitenKaku and other PointData
        ' fields are not read here.
        Dim shapeObj As SdoShape = page.Shapes.AddPoint(sdoX, sdoY, layerObj.Key)
        shapeObj.LineColor = _drawingObject.PenStyle(pointData.PenColor).Color
        shapeObj.LineStyle = GetDrawStyle(pointData.PenStyle)
        shapeObj.LineWidth = CType(GetLineWidth(pointData.PenColor), Single)
        shapeObj.NonSnapFlags = SdoShapeNonSnapFlags.All
        shapeObj.Refresh()
        addedShapeList.Add(shapeObj)
        _loadJWWDataRangeRect.AddMaxMin(shapeObj.RectRegion)
    End Sub
    ''' <summary>
    ''' 文字列データを読込む
    ''' </summary>
    ''' <param name="page">SdoPage</param>
    ''' <param name="directJWW"></param>
    ''' <param name="header"></param>
    ''' <param name="textData"></param>
    ''' <param name="addedLayerList"></param>
    ''' <param name="addedShapeList"></param>
    ''' <remarks></remarks>
    Protected Sub LoadObjectTextData(page As SdoPage, directJWW As DirectJWWStream, header As DirectJWWHeader, textData As TextData, addedLayerList As Generic.List(Of SdoLayer), addedShapeList As Generic.List(Of SdoShape))
        ' Mirrors the check in LoadObjectBmpData: texts of three or fewer characters, or without
        ' the "^@BM" prefix, become text shapes. OrElse keeps Substring from running on short
        ' strings.
        If textData.Text.Length <= 3 OrElse textData.Text.Substring(0, 4) <> "^@BM" Then
            Dim layerObj As SdoLayer = GetLayerObject(page, directJWW, textData.GLayer, textData.Layer, addedLayerList)
            '---------------------------
            '外接矩形線分ポイント設定
            Dim dblSin As Double = Math.Sin(SdoMath.Radians(textData.Kakudo))
            ' Kakudo is in degrees. The insertion point is moved by SizeY along the text's up
            ' direction to get the top-left corner that matches the LeftTop pin set below; with
            ' Kakudo 0 and SizeY 5, the point rises by 5 before scaling.
            Dim dblCos As Double = Math.Cos(SdoMath.Radians(textData.Kakudo))
            Dim sdoX As Double = (textData.StartX - (textData.SizeY * dblSin)) * header.Scale(0)
            Dim sdoY As Double = (textData.StartY + (textData.SizeY * dblCos)) * header.Scale(0)
            Dim shapeObj As SdoTextShape = page.Shapes.AddText(sdoX, sdoY, textData.Text, layerObj.Key)
            ' Bold and italic come from MojiShu through SetTextStyle.
            shapeObj = SetTextStyle(textData, shapeObj)
            '制御文字を削除する場合
            Dim sText As String = RemoveControlCharacter(textData)
            ' The shape is created with the raw text and then given the text with control
            ' sequences stripped by RemoveControlCharacter.
            shapeObj.Text = sText
            ' The outline colour is Empty and TextColor comes from the pen table; width is still
            ' set from PenColor.
            shapeObj.LineColor = Drawing.Color.Empty
            shapeObj.TextColor = _drawingObject.PenStyle(textData.PenColor).Color
            shapeObj.LineStyle = GetDrawStyle(textData.PenStyle)
            shapeObj.LineWidth = CType(GetLineWidth(textData.PenColor), Single)
            Dim textHeight As Double = textData.SizeY * header.Scale(0)
            shapeObj.TextFontHeight = CType(textHeight, Single)
            ' Bit 32 of Flg marks vertical text, whose angle gets 90 added.
            shapeObj.TextOrientation = If((textData.Flg And 32) = 32, SdoTextOrientationTypes.Vertical, SdoTextOrientationTypes.Horizontal)
            If shapeObj.TextOrientation = SdoTextOrientationTypes.Horizontal Then
                shapeObj.Angle = textData.Kakudo
            Else
                shapeObj.Angle = textData.Kakudo + 90
            End If

            ' The LeftTop pin matches the top-left point computed above. SetPinAndPinType then
            ' re-anchors the shape to the corner or edge chosen from PenStyle.
            shapeObj.PinType = SdoShapePinTypes.LeftTop
            shapeObj.NonSnapFlags = SdoShapeNonSnapFlags.All
            shapeObj.Refresh()

            Dim pinType As SdoShapePinTypes = SdoShapePinTypes.LeftBottom
            ' PenStyle 1 to 9 picks a 3x3 anchor: 1 to 3 are bottom, 4 to 6 middle and 7 to 9 top,
            ' each row running left, centre, right. Other values keep LeftBottom. The same
            ' PenStyle also fed GetDrawStyle above.
            Select Case textData.PenStyle
                Case 1
                    pinType = SdoShapePinTypes.LeftBottom
                Case 2
                    pinType = SdoShapePinTypes.CenterBottom
                Case 3
                    pinType = SdoShapePinTypes.RightBottom
                Case 4
                    pinType = SdoShapePinTypes.LeftMiddle
                Case 5
                    pinType = SdoShapePinTypes.CenterMiddle
                Case 6
                    pinType = SdoShapePinTypes.RightMiddle
                Case 7
                    pinType = SdoShapePinTypes.LeftTop
                Case 8
                    pinType = SdoShapePinTypes.CenterTop
                Case 9
                    pinType = SdoShapePinTypes.RightTop
            End Select
            shapeObj.SetPinAndPinType(pinType)
            shapeObj.Refresh()
            addedShapeList.Add(shapeObj)
            _loadJWWDataRangeRect.AddMaxMin(shapeObj.RectRegion)
        End If
    End Sub
    ''' <summary>
    ''' ブロック参照データを読込む
    ''' </summary>
    ''' <param name="page">SdoPage</param>
    ''' <param name="directJWW"></param>
    ''' <param name="header"></param>
    ''' <param name="blockData"></param>
    ''' <param name="startIndex"></param>
    ''' <param name="addedLayerList"></param>
    ''' <param name="addedShapeList"></param>
    ''' <remarks></remarks>
    Protected Sub LoadObjectBlockData(page As SdoPage, directJWW As DirectJWWStream, header As DirectJWWHeader, blockData As BlockData, startIndex As Integer, addedLayerList As Generic.List(Of SdoLayer), addedShapeList As Generic.List(Of SdoShape))
        ' The block becomes a flat DataSet with its transform and layer already applied, and
        ' nested blocks are expanded and combined during that step. Each of its draw-order entries
        ' then goes back through LoadObject.
        Dim dataSet As DirectJWWConstants.DataSet = ExpandBlockDataToDataSet(directJWW.Items, blockData)
        For i As Integer = 1 To dataSet.DrawOrderCount
            LoadObject(page, directJWW, header, dataSet, i, addedLayerList, addedShapeList)
        Next
    End Sub

    ''' <summary>
    ''' レイヤーオブジェクトを取得
    ''' </summary>
    ''' <param name="page">SdoPage</param>
    ''' <param name="directJWW"></param>
    ''' <param name="gLayer"></param>
    ''' <param name="layer"></param>
    ''' <param name="addedLayerList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetLayerObject(page As SdoPage, directJWW As DirectJWWStream, gLayer As Short, layer As Short, addedLayerList As Generic.List(Of SdoLayer)) As SdoLayer
        ' The key is the group and layer numbers in hex between underscores; group 10 and layer 3
        ' give "_A_3_".
        Dim strKey As String = "_" & gLayer.ToString("X") & "_" & layer.ToString("X") & "_"
        Dim layerObj As SdoLayer = Nothing
        ' The cache makes the create-or-clear work below happen once per layer per Load.
        If _jwwLayerDic.ContainsKey(strKey) Then
            layerObj = _jwwLayerDic(strKey)
        Else
            ' Control characters in the header's layer name are replaced with "□" and the key
            ' prefix is joined in front.
            Dim layerName As String = strKey & TextTools.ReplaceControlChars(directJWW.Items.Header.StrLayName(gLayer, layer), "□")
            ' An existing page layer with the same Text is reused instead of creating another one.
            layerObj = page.Layers.ItemOfText(layerName, True)
            If layerObj Is Nothing Then
                layerObj = page.Layers.Add(layerName)
                layerObj.GroupName = _loadLayerGroupName
                ' A new layer starts visible only when both the group entry Glay and the layer
                ' entry Lay are non-zero in the header.
                layerObj.Visible = (directJWW.Items.Header.Glay(gLayer) <> 0) AndAlso (directJWW.Items.Header.Lay(gLayer, layer) <> 0)
                layerObj.Enabled = True
                layerObj.Background = True
                layerObj.OwnerData = _loadLayerOwnerData
                '-----------------------------------------------------
                addedLayerList.Add(layerObj)
            Else
                ' A reused layer is forced visible and takes this load's group name and owner
                ' data. It is not added to addedLayerList, so no Add undo record is written for
                ' it.
                layerObj.Visible = True
                layerObj.GroupName = _loadLayerGroupName
                layerObj.OwnerData = _loadLayerOwnerData
                '============================================================
                Dim shapeKeyList As New SdoShapeKeyList

                ' Walks the page shapes from last to first and collects, once each, the top-most
                ' ancestor of every shape on this layer. Each collected shape gets a Delete undo
                ' record before removal.
                Dim shapeObj As SdoShape = page.Shapes.Last
                Do Until shapeObj Is Nothing
                    If shapeObj.LayerKey = layerObj.Key Then
                        Dim shapeTopMost As SdoShape = shapeObj.TopMost
                        If Not shapeKeyList.Contains(shapeTopMost.Key) Then
                            _loadUndoBuffer.AddShape(SdoUndoActionTypes.Delete, shapeTopMost.Key, True, False)
                            shapeKeyList.Add(shapeTopMost.Key)
                        End If

                    End If
                    shapeObj = page.Shapes.Previous(shapeObj)
                Loop

                ' Removal waits until the walk ends, so the traversal through Previous runs over
                ' an unchanged collection.
                For Each key As Integer In shapeKeyList
                    page.Shapes.Remove(key, True)
                Next
                '============================================================

            End If
            _jwwLayerDic.Add(strKey, layerObj)
        End If
        Return layerObj
    End Function
    Protected Function SortByValue(layerDic As Generic.Dictionary(Of String, SdoLayer)) As Generic.List(Of KeyValuePair(Of String, SdoLayer))
        ' Copies the dictionary into a list of pairs and sorts that list, leaving the dictionary
        ' itself untouched.
        Dim list As Generic.List(Of KeyValuePair(Of String, SdoLayer)) = New Generic.List(Of KeyValuePair(Of String, SdoLayer))(layerDic)
        list.Sort(AddressOf SortLayerCompareTo)
        Return list
    End Function
    Protected Function SortLayerCompareTo(kvp1 As KeyValuePair(Of String, SdoLayer), kvp2 As KeyValuePair(Of String, SdoLayer)) As Integer
        ' Orders pairs by layer Text using String.CompareTo, which is culture-sensitive.
        Return kvp1.Value.Text.CompareTo(kvp2.Value.Text)
    End Function

#End Region

#Region "Pen設定(旧)"
    ''' <summary>
    ''' Maps JWW line types 1 to 9 to GDI+ dash styles in pairs. Any other value leaves penStyle at
    ''' Nothing, which for this enum is 0, DashStyle.Solid.
    ''' </summary>
    Protected Function GetDrawStyle(drawStyle As Byte) As System.Drawing.Drawing2D.DashStyle
        Dim penStyle As Drawing.Drawing2D.DashStyle = Nothing
        Select Case drawStyle
            Case 1 '実線
                penStyle = Drawing.Drawing2D.DashStyle.Solid
            Case 2, 9
                penStyle = Drawing.Drawing2D.DashStyle.Dot
            Case 3, 4
                penStyle = Drawing.Drawing2D.DashStyle.Dash
            Case 5, 6
                penStyle = Drawing.Drawing2D.DashStyle.DashDot
            Case 7, 8
                penStyle = Drawing.Drawing2D.DashStyle.DashDotDot
        End Select
        Return penStyle
    End Function
    Protected Function GetLineWidth(penColor As Short) As Double
        ' Pen width times DrawScaleX, divided by 25.4. With DrawScaleX set to 1 by Initialize, a
        ' width of 3 gives about 0.118.
        Return _drawingObject.PenStyle(penColor).Width * _drawingObject.DrawScaleX / 25.4
    End Function
#End Region

#Region "関数群"
    '==================================================
    '関数群
    '==================================================
    ''' <summary>
    ''' 全角文字を判別します。
    ''' </summary>
    ''' <param name="character">判別する文字です。</param>
    ''' <returns>全角なら真を返します。</returns>
    ''' <remarks></remarks>
    Protected Function CheckCharacterWidth(character As String) As Boolean
        ' True only when Shift_JIS encodes the character in exactly two bytes. GetTextLength uses
        ' this to count a character at full size rather than half size.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(character) = 2
    End Function

    ''' <summary>
    ''' 座標変換
    ''' </summary>
    ''' <param name="angle">変換前の角度</param>
    ''' <param name="scaleX">X方向の倍率</param>
    ''' <param name="scaleY">Y方向の倍率</param>
    ''' <returns></returns>
    Protected Function ChangeAngle(ByRef angle As Double, ByRef scaleX As Double, ByRef scaleY As Double) As Double
        ' Returns the direction of (cos angle, sin angle) after stretching X by scaleX and Y by
        ' scaleY, measured with GetAngle.
        Return GetAngle(0, 0, Math.Cos(angle) * scaleX, Math.Sin(angle) * scaleY)
    End Function

    ''' <summary>
    ''' Returns the direction from the first point to the second in radians within [0, 2π), or -1
    ''' when the points coincide. For example, (0,0) to (-1,-1) has yy &lt; 0 and xx &lt; 0, giving
    ''' Atan(1) + π = 5π/4.
    ''' </summary>
    Protected Function GetAngle(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Double

        Dim angle As Double = -1.0
        Dim xx As Double = x2 - x1
        Dim yy As Double = y2 - y1
        If xx = 0 AndAlso yy = 0 Then
            Return angle
        End If
        If 0 <= yy Then
            Select Case xx
                Case Is > 0
                    angle = Math.Atan(yy / xx)
                Case Is < 0
                    ' 180 / 180 * π is π and 360 / 180 * π is 2π; adding these moves Atan's (-π/2,
                    ' π/2) result into the correct quadrant.
                    angle = Math.Atan(yy / xx) + 180 / 180 * Math.PI
                Case Else
                    ' Vertical directions are handled separately, so Atan is never given a
                    ' division by zero.
                    angle = 90 / 180 * Math.PI
            End Select
        Else
            Select Case xx
                Case Is > 0
                    angle = Math.Atan(yy / xx) + 360 / 180 * Math.PI
                Case Is < 0
                    angle = Math.Atan(yy / xx) + 180 / 180 * Math.PI
                Case Else
                    angle = 270 / 180 * Math.PI
            End Select
        End If
        Return angle
    End Function

    ''' <summary>
    ''' 楕円／楕円弧のポイント配列を取得
    ''' </summary>
    ''' <param name="header"></param>
    ''' <param name="circleData"></param>
    ''' <returns></returns>
    Protected Function GetEllipsePoints(header As DirectJWWHeader, circleData As CircleArcData) As SdoPoint()
        ' Samples the ellipse arc from KaishiKaku over EnkoKaku, rotated by KatamukiKaku about the
        ' scaled centre. A Henpeiritsu of 0 returns the one-element default array.
        Dim startPoint As Double = 0
        Dim endPoint As Double = 6.28318530717959 '2Π

        Dim newSingle As Double
        ' A sweep of 0 or less runs from start plus sweep up to start. A zero sweep therefore
        ' becomes a full turn: the two angles are equal after normalizing, so start drops by 2π.
        If 0.0 < circleData.EnkoKaku Then
            startPoint = circleData.KaishiKaku
            endPoint = startPoint + circleData.EnkoKaku
        Else
            endPoint = circleData.KaishiKaku
            startPoint = endPoint + circleData.EnkoKaku
        End If
        ' Int floors, so both angles land in [0, 2π): -1 becomes -1 + 2π ≈ 5.28.
        startPoint -= Int(startPoint / 6.28318530717959) * 6.28318530717959
        endPoint -= Int(endPoint / 6.28318530717959) * 6.28318530717959
        If endPoint <= startPoint Then startPoint -= 6.28318530717959

        Dim pts(0) As SdoPoint
        If circleData.Henpeiritsu <> 0 Then
            '長円(長楕円)
            Dim dblE As Double

            newSingle = circleData.Henpeiritsu

            ' The step uses the smaller of the ratio and its inverse, so ratio 2 samples like
            ' ratio 0.5.
            If 1.0 < newSingle Then newSingle = 1.0 / newSingle

            ' Ratio 0.5 gives a parameter step of 0.05. A quarter arc from 0 to π/2 needs
            ' Int(1.5708/0.05)+1 = 32, so the array holds 33 points.
            dblE = newSingle / 10.0  '0.1mm以下なし
            Dim sinKakudo As Double = Math.Sin(circleData.KatamukiKaku)
            Dim cosKakudo As Double = Math.Cos(circleData.KatamukiKaku)
            Dim sinKakudoR As Double
            Dim cosKakudo2 As Double
            Dim i As Double = startPoint

            Dim cntI As Integer = 0
            ReDim pts(CInt(Int((endPoint - startPoint) / dblE) + 1))
            Do
                ' Each point is (Hankei·cos t, Hankei·Henpeiritsu·sin t), scaled by Scale(0),
                ' rotated by the tilt and shifted to the scaled centre.
                cosKakudo2 = circleData.Hankei * header.Scale(0)
                sinKakudoR = cosKakudo2 * Math.Cos(i)
                cosKakudo2 = cosKakudo2 * circleData.Henpeiritsu * Math.Sin(i)
                pts(cntI).X = sinKakudoR * cosKakudo - cosKakudo2 * sinKakudo + circleData.StartX * header.Scale(0)
                pts(cntI).Y = sinKakudoR * sinKakudo + cosKakudo2 * cosKakudo + circleData.StartY * header.Scale(0)
                ' The final step is clamped to endPoint, so the last point lies exactly on the arc
                ' end and the loop stops right after writing it; in the quarter-arc example this
                ' is index 32.
                If i = endPoint Then Exit Do
                cntI += 1
                i = i + dblE
                If endPoint < i Then i = endPoint
            Loop
        End If
        Return pts
    End Function
    ''' <summary>
    ''' 楕円／楕円弧のバウンディングボックスを取得
    ''' </summary>
    ''' <param name="header"></param>
    ''' <param name="circleData"></param>
    ''' <returns></returns>
    Protected Function GetEllipseInf(header As DirectJWWHeader, circleData As CircleArcData) As Drawing.Point()
        ' Returns the axis-aligned corners of the untilted ellipse: centre ± Hankei in X and ±
        ' Hankei·Henpeiritsu in Y, all scaled by Scale(0).
        Dim dblA As Double
        Dim dblB As Double
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double

        dblA = circleData.Hankei * header.Scale(0)
        dblB = circleData.Hankei * circleData.Henpeiritsu * header.Scale(0)

        x1 = circleData.StartX * header.Scale(0) - dblA
        y1 = circleData.StartY * header.Scale(0) - dblB

        x2 = x1 + (dblA * 2.0)
        y2 = y1 + (dblB * 2.0)
        ' CInt rounds half to even, and every corner becomes integer.
        Return {New Drawing.Point(CInt(x1), CInt(y1)), New Drawing.Point(CInt(x2), CInt(y2))}
    End Function
#End Region

#Region "文字種関連処理"
    '==================================================
    '文字種関連処理
    '==================================================
    Protected Function SetTextStyle(textData As TextData, textshapeObj As SdoTextShape) As SdoTextShape
        ' MojiShu / 10000 is rounded by CInt, half to even: 1 gives bold, 2 italic, 3 both. For
        ' example, 10005 gives 1 (bold), while 15000 gives 1.5, which rounds to 2 (italic).
        Dim textShape As SdoTextShape = textshapeObj
        Dim textStyle As Integer = CInt(textData.MojiShu / 10000)
        If textStyle = 1 OrElse textStyle = 3 Then
            textShape.TextFontBold = True
        Else
            textShape.TextFontBold = False
        End If
        If textStyle = 2 OrElse textStyle = 3 Then
            textShape.TextFontItalic = True
        Else
            textShape.TextFontItalic = False
        End If
        Return textShape
    End Function

    ''' <summary>
    ''' Builds the displayed text one position at a time. CheckControlCharacter can advance the loop
    ''' variable through its ByRef position to drop a "^" sequence.
    ''' </summary>
    Protected Function RemoveControlCharacter(textData As TextData) As String
        Dim newText As String = ""
        ' Resets the flag so that state left by a previous text does not carry into this one.
        _controlCharacter = True
        For i As Integer = 0 To textData.Text.Length - 1 Step 1
            newText &= CheckControlCharacter(textData, i)
        Next
        Return newText
    End Function
    ''' <summary>
    ''' 制御文字
    ''' </summary>
    ''' <param name="textData"></param>
    ''' <param name="position"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function CheckControlCharacter(textData As TextData, ByRef position As Integer) As String
        ' Returns the character at position, or an empty string when a "^" sequence is recognized;
        ' in that case position is moved onto the code letter so that the caller's loop skips it.
        Dim isControlCharacterNextData As Boolean = False
        Dim text As String = ""
        ' A "^" in the last position is kept as text.
        If textData.Text.Substring(position, 1) = "^" AndAlso position + 1 < textData.Text.Length Then
            ' While _controlCharacter is False (after "^*"), only "^^" is still recognized; other
            ' sequences stay in the text.
            If _controlCharacter OrElse textData.Text.Substring(position + 1, 1) = "^" Then
                Select Case textData.Text.Substring(position + 1, 1)
                    ' "^*" switches recognition off and "^^" switches it back on; both pairs are
                    ' removed from the output.
                    Case "*"   '下線の開始、終了
                        _controlCharacter = False
                        isControlCharacterNextData = True
                    Case "^"   '下線の開始、終了
                        _controlCharacter = True
                        isControlCharacterNextData = True
                    ' These codes are dropped together with their "^".
                    Case "!", "/", "_", "-", "#", "%", "\", "&", "u", "d", "c", "o", "b", "B", "n", "w" '幅設定
                        isControlCharacterNextData = True
                    ' "^$" followed by a digit 1 to 9 drops all three characters: position moves
                    ' once here and once more below, and the loop adds one more. Mid is 1-based,
                    ' so position + 3 reads the character after "$".
                    Case "$"
                        '表示せん不可能なので読込んでよい
                        Dim sunpou1 As String = Mid(textData.Text, position + 3, 1)
                        Dim suu As Integer = CInt(Val(sunpou1))
                        If 1 <= suu AndAlso suu <= 9 Then isControlCharacterNextData = True
                        If isControlCharacterNextData Then
                            position += 1
                        End If
                    Case "m"
                        If textData.Text.Length = position + 1 Then isControlCharacterNextData = True
                End Select
            End If
        End If
        text = ""
        If isControlCharacterNextData Then
            position += 1
        Else
            text = textData.Text.Substring(position, 1)
        End If
        Return text
    End Function

#End Region

#Region "座標編集"
    '==================================================
    '座標編集
    '==================================================

    '        処理対象点座標を計算する
    '        イ:
    '        アフィン変換ベクトル公式を適用する
    '        ロ:
    '            Ex = (x - Ox) * Sx  ' X方向オフセット前の処理対象点X座標
    '            Ey = (y - Oy) * Sy  ' Y方向オフセット前の処理対象点Y座標
    '            If G = 0.0 Then
    '                処理対象点X座標 = Ex + Ox + Dx * Sx    ' X方向オフセット後の処理対象点X座標
    '                処理対象点Y座標 = Ey + Oy + Dy * Sy    ' Y方向オフセット後の処理対象点Y座標
    '            Else
    '                処理対象点X座標 = Ex * Cos(G) - Ey * Sin(G) + Ox + Dx * Sx    ' X方向オフセット後の処理対象点X座標
    '                処理対象点Y座標 = Ex * Sin(G) + Ey * Cos(G) + Oy + Dy * Sy    ' Y方向オフセット後の処理対象点Y座標
    '            End If
    '            ここで、Ex: X方向オフセット前の処理対象点X座標、Ey: Y方向オフセット前の処理対象点Y座標、Ox: 原点のX座標、Oy: 原点のY座標
    '            、Dx: X方向平行移動量、Dy: Y方向平行移動量、G: 回転角度を示す

    Protected Function MovePoint(x As Double, y As Double, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0, Optional infomation As Short = 0) As JWWPoint
        ' For example, point (3,4) with origin (1,1), scale 2 and no angle or offset gives (2·2+1,
        ' 3·2+1) = (5,7). Offsets are multiplied by the scale as well.
        Dim juty As New JWWPoint
        Dim xx As Double = (x - originX) * scaleX
        Dim yy As Double = (y - originY) * scaleY
        If angle = 0.0 Then
            juty.X = xx + originX + offsetX * scaleX
            juty.Y = yy + originY + offsetY * scaleY
        Else
            juty.X = xx * Math.Cos(angle) - yy * Math.Sin(angle) + originX + offsetX * scaleX
            juty.Y = xx * Math.Sin(angle) + yy * Math.Cos(angle) + originY + offsetY * scaleY
        End If
        ' Infomation is passed through to the result unchanged.
        juty.Infomation = infomation
        Return juty
    End Function

    ''' <summary>
    ''' Flattens one block reference. Its definition's records, with nested blocks expanded
    ''' recursively, are scaled by the block's ScaleX and ScaleY about (0,0) and given the block's
    ''' layer unless PenStyle bit 64 is set. They are then rotated by Rotation about (0,0) and moved
    ''' by BaseX and BaseY.
    ''' </summary>
    Protected Function ExpandBlockDataToDataSet(jwwDataFile As JwwDataFile, blockData As BlockData) As DirectJWWConstants.DataSet
        Dim listDataSet As New DirectJWWConstants.DataSet()
        '対象のBLOKTYPのDATA(そのほか点、線、文字、寸法もはいっている)を取得
        '-------------------------------------------
        'グループ分写してく
        listDataSet = CopyToDataSet(jwwDataFile.DrawData.ListData(jwwDataFile.DrawData.ListIndex(blockData.DataListNumber)).DataSetList)

        ' Nested blocks are expanded first and combined into this DataSet, so the outer scale,
        ' layer and rotation also reach their records.
        For i As Integer = 1 To UBound(listDataSet.BlockData) Step 1
            Dim dataSet As DirectJWWConstants.DataSet = ExpandBlockDataToDataSet(jwwDataFile, listDataSet.BlockData(i))
            ' Bit 64 of a block's PenStyle keeps the members' own layers.
            If (listDataSet.BlockData(i).PenStyle And 64) <> 64 Then
                dataSet = ChangeDataSetLayer(dataSet, listDataSet.BlockData(i).GLayer, listDataSet.BlockData(i).Layer)
            End If
            listDataSet = CombineDataSet(listDataSet, dataSet)
        Next

        ' After the block records are cleared, the scale pass runs with no offset, then the layer
        ' change, then rotation with BaseX and BaseY as offset.
        listDataSet = ClearTypeData(listDataSet, 7)
        '-----
        '拡大率の処理
        listDataSet = ModifyDataSet(listDataSet, jwwDataFile, 0, 0, 0, 0, blockData.ScaleX, blockData.ScaleY)

        'レイヤーが違う場合コピー先のレイヤー変更
        If ((blockData.PenStyle And 64) <> 64) Then
            listDataSet = ChangeDataSetLayer(listDataSet, blockData.GLayer, blockData.Layer)
        End If
        '-----
        '回転
        listDataSet = ModifyDataSet(listDataSet, jwwDataFile, 0, 0, blockData.BaseX, blockData.BaseY, 1, 1, blockData.Rotation)

        ' For example, with ScaleX 2, Rotation π/2 and base (10,5), a member point (1,0) scales to
        ' (2,0), rotates to (0,2) and ends at (10,7).
        Return listDataSet

    End Function

    ''' <summary>
    ''' ブロック内のレイヤ情報の変更
    ''' </summary>
    ''' <param name="dataSet">処理を行うDataSet</param>
    ''' <param name="gLayer">JWWのグループレイヤNo</param>
    ''' <param name="layer">JWWのレイヤNo</param>
    ''' <returns></returns>
    Protected Function ChangeDataSetLayer(ByRef dataSet As DirectJWWConstants.DataSet, ByRef gLayer As Short, ByRef layer As Short) As DirectJWWConstants.DataSet

        ' Sets GLayer and Layer on every record in six arrays, starting at index 1; BlockData and
        ' index 0 are not touched.
        Dim listDataSet As DirectJWWConstants.DataSet = dataSet
        For i As Integer = 1 To UBound(dataSet.LineData) Step 1
            listDataSet.LineData(i).GLayer = gLayer
            listDataSet.LineData(i).Layer = layer
        Next
        For i As Integer = 1 To UBound(dataSet.CircleArcData) Step 1
            listDataSet.CircleArcData(i).GLayer = gLayer
            listDataSet.CircleArcData(i).Layer = layer
        Next
        For i As Integer = 1 To UBound(dataSet.PointData) Step 1
            listDataSet.PointData(i).GLayer = gLayer
            listDataSet.PointData(i).Layer = layer
        Next
        For i As Integer = 1 To UBound(dataSet.TextData) Step 1
            listDataSet.TextData(i).GLayer = gLayer
            listDataSet.TextData(i).Layer = layer
        Next
        For i As Integer = 1 To UBound(dataSet.SunpouData) Step 1
            listDataSet.SunpouData(i).GLayer = gLayer
            listDataSet.SunpouData(i).Layer = layer
        Next
        For i As Integer = 1 To UBound(dataSet.SolidData) Step 1
            listDataSet.SolidData(i).GLayer = gLayer
            listDataSet.SolidData(i).Layer = layer
        Next
        Return listDataSet
    End Function
	''' <summary>
	''' DataSetオブジェクトのデータも編集する
	''' </summary>
	''' <param name="dataSet">処理を行うDataSet</param>
	''' <param name="jwwDataFile"></param>
	''' <param name="originX"></param>
	''' <param name="originY"></param>
	''' <param name="offsetX"></param>
	''' <param name="offsetY"></param>
	''' <param name="scaleX"></param>
	''' <param name="scaleY"></param>
	''' <param name="angle"></param>
	''' <returns></returns>
	Protected Function ModifyDataSet(dataSet As DirectJWWConstants.DataSet, jwwDataFile As JwwDataFile, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0) As DirectJWWConstants.DataSet
		' Applies MovePoint's scale, rotation and move to every record of a DataSet, working on a
		' copy made by CopyToDataSet.
		Dim listDataSet As DirectJWWConstants.DataSet = CopyToDataSet(dataSet)

		' Blocks are visited from last to first, because some are expanded and deleted at index i
		' during the loop.
		For i As Integer = UBound(dataSet.BlockData) To 1 Step -1
			' A block keeps its reference form when it has no rotation or when the scale is 1 on
			' both axes; only its base, scale and rotation then change. A rotated block under a
			' non-unit scale is expanded into plain records instead.
			If listDataSet.BlockData(i).Rotation = 0 OrElse (scaleX = 1 And scaleY = 1) Then
				listDataSet.BlockData(i) = ModifyBlock(listDataSet.BlockData(i), originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
			Else
				Dim block2DataSet As DirectJWWConstants.DataSet = ExpandBlockDataToDataSet(jwwDataFile, listDataSet.BlockData(i))
				listDataSet = CombineDataSet(listDataSet, block2DataSet)
				DeleteBlockData(listDataSet, i)
			End If

		Next

		listDataSet = ClearTypeData(listDataSet, 7)

		' Each loop reads the record from the original dataSet and stores the transformed result
		' at the same index of the copy.
		For i As Integer = 1 To UBound(dataSet.LineData) Step 1
			listDataSet.LineData(i) = ModifyLine(dataSet.LineData(i), originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
		Next

		For i As Integer = 1 To UBound(dataSet.CircleArcData) Step 1
			listDataSet.CircleArcData(i) = ModifyCircleArc(dataSet.CircleArcData(i), originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
		Next

		For i As Integer = 1 To UBound(dataSet.PointData) Step 1
			listDataSet.PointData(i) = ModifyPoint(dataSet.PointData(i), originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
		Next

		For i As Integer = 1 To UBound(dataSet.TextData) Step 1
			listDataSet.TextData(i) = ModifyText(dataSet.TextData(i), originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
		Next

		For i As Integer = 1 To UBound(dataSet.SunpouData) Step 1
			Dim changeValue As Boolean = False
			' Dimension text is regenerated only when SxfMode is 0.
			If (dataSet.SunpouData(i).SxfMode = 0) Then
				changeValue = True
			End If
			listDataSet.SunpouData(i) = ModifySunpou(dataSet.SunpouData(i), jwwDataFile.Header, originX, originY, offsetX, offsetY, scaleX, scaleY, angle, changeValue)
		Next

		For i As Integer = 1 To UBound(dataSet.SolidData) Step 1
			listDataSet.SolidData(i) = ModifySolid(dataSet.SolidData(i), originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
		Next
		Return listDataSet
	End Function
	''' <summary>
	''' ブロック編集
	''' </summary>
	''' <param name="blockData"></param>
	''' <param name="originX"></param>
	''' <param name="originY"></param>
	''' <param name="offsetX"></param>
	''' <param name="offsetY"></param>
	''' <param name="scaleX"></param>
	''' <param name="scaleY"></param>
	''' <param name="angle"></param>
	''' <returns></returns>
	Protected Function ModifyBlock(blockData As BlockData, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0) As BlockData
		' Moves the base point, folds the outer scale into the block's own ScaleX and ScaleY
		' through its current rotation, then adds angle.
		Dim newData As BlockData = blockData

		Dim pts As JWWPoint = MovePoint(blockData.BaseX, blockData.BaseY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle, 0)
		newData.BaseX = pts.X
		newData.BaseY = pts.Y

		' With Rotation 0 this reduces to ScaleX·scaleX and ScaleY·scaleY.
		newData.ScaleX = newData.ScaleX * (scaleX * Math.Cos(newData.Rotation) + scaleY * Math.Sin(newData.Rotation))
		newData.ScaleY = newData.ScaleY * (-scaleX * Math.Sin(newData.Rotation) + scaleY * Math.Cos(newData.Rotation))

		newData.Rotation = newData.Rotation + angle
		' Fix truncates toward zero, so the result keeps its sign within (-2π, 2π): 7 becomes
		' about 0.717 and -7 about -0.717.
		newData.Rotation = newData.Rotation - Fix(newData.Rotation / (Math.PI * 2)) * (Math.PI * 2)

		Return newData
	End Function
	''' <summary>
	''' 線編集
	''' </summary>
	''' <param name="lineData"></param>
	''' <param name="originX"></param>
	''' <param name="originY"></param>
	''' <param name="offsetX"></param>
	''' <param name="offsetY"></param>
	''' <param name="scaleX"></param>
	''' <param name="scaleY"></param>
	''' <param name="angle"></param>
	''' <returns></returns>
	Protected Function ModifyLine(lineData As LineData, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0) As LineData
		' Both end points go through MovePoint; all other fields are kept.
		Dim newData As LineData = lineData

		Dim pts As JWWPoint = MovePoint(lineData.StartX, lineData.StartY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
		newData.StartX = pts.X
		newData.StartY = pts.Y
		pts = MovePoint(lineData.EndX, lineData.EndY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
		newData.EndX = pts.X
		newData.EndY = pts.Y
		Return newData
	End Function
	''' <summary>
	''' 円／円弧編集
	''' </summary>
	''' <param name="circleArcData"></param>
	''' <param name="originX"></param>
	''' <param name="originY"></param>
	''' <param name="offsetX"></param>
	''' <param name="offsetY"></param>
	''' <param name="scaleX"></param>
	''' <param name="scaleY"></param>
	''' <param name="angle"></param>
	''' <returns></returns>
	Protected Function ModifyCircleArc(circleArcData As CircleArcData, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0) As CircleArcData
		' Transforms an ellipse arc: it moves the centre, then derives the new tilt, Henpeiritsu,
		' Hankei and start angle from the quadratic form of the scaled ellipse. Records with
		' Henpeiritsu 0 come back unchanged.
		Dim newData As CircleArcData = circleArcData
		If circleArcData.Henpeiritsu <> 0 Then
			Dim pts As JWWPoint = MovePoint(circleArcData.StartX, circleArcData.StartY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
			newData.StartX = pts.X
			newData.StartY = pts.Y

			Dim sin_ As Double
			Dim cos_ As Double
			Dim dA As Double
			Dim dB As Double
			Dim dC As Double

			sin_ = Math.Sin(circleArcData.KatamukiKaku)
			cos_ = Math.Cos(circleArcData.KatamukiKaku)
			' dA, dB and dC are the quadratic-form coefficients of the tilted ellipse after X is
			' scaled by scaleX and Y by scaleY.
			dA = (Math.Pow(cos_, 2) + Math.Pow(sin_, 2) / Math.Pow(circleArcData.Henpeiritsu, 2)) / Math.Pow(scaleX, 2)
			dB = 2 * cos_ * sin_ * (1 - 1 / Math.Pow(circleArcData.Henpeiritsu, 2)) / (scaleX * scaleY)
			dC = (Math.Pow(sin_, 2) + Math.Pow(cos_, 2) / Math.Pow(circleArcData.Henpeiritsu, 2)) / Math.Pow(scaleY, 2)
			' For example, a circle (Henpeiritsu 1, tilt 0) scaled by 2 on both axes gives dA = dC
			' = 0.25, so the tilt becomes π/4. Then dE is 0.25, Henpeiritsu stays 1 and Hankei
			' doubles.
			If dA = dC Then
				newData.KatamukiKaku = Math.PI / 4
			Else
				newData.KatamukiKaku = Math.Atan(dB / (dA - dC)) / 2
			End If
			newData.KatamukiKaku = newData.KatamukiKaku + angle

			sin_ = Math.Sin(newData.KatamukiKaku - angle)
			cos_ = Math.Cos(newData.KatamukiKaku - angle)

			Dim dE As Double = dA * Math.Pow(cos_, 2) + dB * sin_ * cos_ + dC * Math.Pow(sin_, 2)
			' dE is the form along the new tilt direction; its ratio to the form along the
			' perpendicular gives the new Henpeiritsu.
			newData.Henpeiritsu = Math.Pow((dE / (dA * Math.Pow(sin_, 2) - dB * sin_ * cos_ + dC * Math.Pow(cos_, 2))), 0.5)
			newData.Hankei = Math.Pow(Math.Pow(circleArcData.Hankei, 2) / dE, 0.5)

			Dim x1 As Double = circleArcData.KaishiKaku
			' The start point on the unit ellipse is placed with the old ratio and tilt, scaled,
			' then turned back by the new tilt, so that GetAngle can read the new parameter once Y
			' is divided by the new ratio.
			pts = MovePoint(Math.Cos(x1), Math.Sin(x1) * circleArcData.Henpeiritsu, 0.0, 0.0, 0.0, 0.0, 1, 1, circleArcData.KatamukiKaku, 0)
			pts = MovePoint(pts.X, pts.Y, 0.0, 0.0, 0.0, 0.0, scaleX, scaleY, angle - newData.KatamukiKaku, 0)

			newData.KaishiKaku = GetAngle(0.0, 0.0, pts.X, pts.Y / newData.Henpeiritsu)

			'計算した開始角度では幅が拡大されている場合があるので、
			'円弧の開始角度を逆回りにする

			If (scaleX * scaleY) < 0.0 Then
				' A mirroring transform, where the product of the scales is negative, reverses the
				' arc direction by negating EnkoKaku.
				newData.EnkoKaku = -newData.EnkoKaku
			End If
		End If

		Return newData
	End Function
	''' <summary>
	''' 点編集
	''' </summary>
	''' <param name="pointData"></param>
	''' <param name="originX"></param>
	''' <param name="originY"></param>
	''' <param name="offsetX"></param>
	''' <param name="offsetY"></param>
	''' <param name="scaleX"></param>
	''' <param name="scaleY"></param>
	''' <param name="angle"></param>
	''' <returns></returns>
	Protected Function ModifyPoint(pointData As PointData, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0) As PointData
		' Moves the point; for PenStyle 100 it also adds angle to KaitenKaku and reduces the
		' result with Fix, as in ModifyBlock.
		Dim newData As PointData = pointData

		Dim pts As JWWPoint = MovePoint(pointData.StartX, pointData.StartY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle, 0)
		newData.StartX = pts.X
		newData.StartY = pts.Y
		If (pointData.PenStyle = 100) Then
			newData.KaitenKaku = newData.KaitenKaku + angle
			newData.KaitenKaku = newData.KaitenKaku - Fix(newData.KaitenKaku / (Math.PI * 2)) * (Math.PI * 2)
		End If
		Return newData
	End Function
	''' <summary>
	''' 文字列編集
	''' </summary>
	''' <param name="textData"></param>
	''' <param name="originX"></param>
	''' <param name="originY"></param>
	''' <param name="offsetX"></param>
	''' <param name="offsetY"></param>
	''' <param name="scaleX"></param>
	''' <param name="scaleY"></param>
	''' <param name="angle"></param>
	''' <returns></returns>
	Protected Function ModifyText(textData As TextData, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0) As TextData
		' Transforms the text baseline (start to end) and the line one text height above it. It
		' then removes the shear that a non-uniform scale introduces, and rebuilds start, end,
		' angle, spacing and sizes from the result.
		Dim newData As TextData = textData
        Dim sinData As Double = Math.Sin(SdoMath.Radians(textData.Kakudo))
        Dim cosData As Double = Math.Cos(SdoMath.Radians(textData.Kakudo))

        Dim pts1 As JWWPoint
        Dim pts2 As JWWPoint
        Dim pts3 As JWWPoint '計算前の直線１の始点
        Dim pts4 As JWWPoint '計算前の直線１の終点
        Dim pts5 As JWWPoint '計算前の直線２の始点
        Dim pts6 As JWWPoint '計算前の直線２の終点
        Dim pts7 As JWWPoint '計算後の直線２の終点
        Dim sizeX As Single = 0.0
        Dim sizeY As Single = 0.0
        ' Vertical texts (Flg bit 32) use SizeX as the offset to the upper line, other texts use
        ' SizeY; the offset is perpendicular to Kakudo.
        If (textData.Flg And 32) = 32 Then
            sizeX = CSng(textData.SizeX * sinData)
            sizeY = CSng(textData.SizeX * cosData)
        Else
            sizeX = CSng(textData.SizeY * sinData)
            sizeY = CSng(textData.SizeY * cosData)
        End If
        pts3 = MovePoint(textData.StartX, textData.StartY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle, 0)
        pts4 = MovePoint(textData.EndX, textData.EndY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle, 0)
        pts5 = MovePoint(textData.StartX - sizeX, textData.StartY + sizeY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle, 0)

		pts6 = MovePoint(textData.EndX - sizeX, textData.EndY + sizeY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle, 0)
		' pts7 is the foot of the perpendicular from the transformed upper start onto the
		' transformed baseline, so pts7 minus pts3 is the sideways shear.
		pts7 = GetPointOnPerpendicular(pts5.X, pts5.Y, pts3.X, pts3.Y, pts4.X, pts4.Y)
		' Half of the shear moves the baseline forward and half moves the upper line back, so the
		' two lines line up across the text again.
		Dim dZ1 As Single = CSng((pts7.X - pts3.X) / 2)
		Dim dZ2 As Single = CSng((pts7.Y - pts3.Y) / 2)
		pts3.X = pts3.X + dZ1
		pts3.Y = pts3.Y + dZ2
		pts4.X = pts4.X + dZ1
		pts4.Y = pts4.Y + dZ2
		pts5.X = pts5.X - dZ1
		pts5.Y = pts5.Y - dZ2
		pts6.X = pts6.X - dZ1
		pts6.Y = pts6.Y - dZ2

		' A negative scaleY makes the upper line the new baseline, and a negative scaleX swaps
		' start and end.
		If (0.0 < scaleY) Then
			If (0.0 < scaleX) Then
				pts1 = pts3
				pts2 = pts4
			Else
				pts1 = pts4
				pts2 = pts3
			End If
		Else
			If (0.0 < scaleX) Then
				pts1 = pts5
				pts2 = pts6
			Else
				pts1 = pts6
				pts2 = pts5
			End If
		End If

        newData.StartX = pts1.X
		newData.StartY = pts1.Y
		newData.EndX = pts2.X
		newData.EndY = pts2.Y

        ' Kakudo is rebuilt in degrees from the new start and end.
        newData.Kakudo = SdoMath.Degrees(GetAngle(newData.StartX, newData.StartY, newData.EndX, newData.EndY))

        ' dblLen is the stretch along the old text direction. With scale 2 on both axes it is 2,
        ' so Kankaku and the along-text size double.
        pts7 = MovePoint(cosData, sinData, 0.0, 0.0, 0.0, 0.0, scaleX, scaleY, angle, 0)
		Dim dblLen As Double = Math.Sqrt(Math.Pow(pts7.X, 2) + Math.Pow(pts7.Y, 2))

		newData.Kankaku = newData.Kankaku * dblLen
        ' The across-text size becomes the distance between the corrected upper start and the
        ' corrected baseline start.
        If (newData.Flg And 32) = 32 Then
            newData.SizeY = newData.SizeY * dblLen
            newData.SizeX = GetDistancePoint(pts5.X, pts5.Y, pts3.X, pts3.Y)
        Else
            newData.SizeX = newData.SizeX * dblLen
            newData.SizeY = GetDistancePoint(pts5.X, pts5.Y, pts3.X, pts3.Y)
        End If

        Return newData
    End Function
	''' <summary>
	''' 寸法編集
	''' </summary>
	''' <param name="sunpouData"></param>
	''' <param name="header"></param>
	''' <param name="originX"></param>
	''' <param name="originY"></param>
	''' <param name="offsetX"></param>
	''' <param name="offsetY"></param>
	''' <param name="scaleX"></param>
	''' <param name="scaleY"></param>
	''' <param name="angle"></param>
	''' <param name="changeValue"></param>
	''' <returns></returns>
	Protected Function ModifySunpou(sunpouData As SunpouData, header As DirectJWWHeader, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0, Optional changeValue As Boolean = True) As SunpouData
		' Transforms a dimension: its measured line, a regenerated value text refitted to its
		' alignment when requested, the text itself and, for SxfMode non-zero, the extra lines and
		' points.
		Dim newData As SunpouData = sunpouData
		newData.LineMember = ModifyLine(newData.LineMember, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)

		If (changeValue = True) Then
			Dim length As Double = GetDistancePoint(newData.LineMember.StartX, newData.LineMember.StartY, newData.LineMember.EndX, newData.LineMember.EndY)
			length = length * header.Scale(0)
			' The length is taken from the already transformed line and multiplied by Scale(0).
			' The text's PenWidth carries the format flags that ChangeSunpouText reads.
			newData.TextMember.Text = ChangeSunpouText(newData.TextMember.Text, length, newData.TextMember.PenWidth)
			' pts is where the new text ends, measured from StartX and StartY toward EndX and EndY
			' by GetTextLength of the regenerated text.
			Dim pts As JWWPoint = GetPointFromBase(newData.TextMember.StartX, newData.TextMember.StartY, newData.TextMember.EndX, newData.TextMember.EndY, GetTextLength(newData.TextMember))

			' PenStyle 1, 4 and 7 keep the start and move the end; 3, 6 and 9 keep the end by
			' shifting the start back by the overshoot; all other values split the change evenly
			' between both ends.
			Select Case newData.TextMember.PenStyle
				Case 1, 4, 7         '寸法線左寄せ
					newData.TextMember.EndX = pts.X
					newData.TextMember.EndY = pts.Y
				Case 3, 6, 9         '寸法線右寄せ
					newData.TextMember.StartX = newData.TextMember.StartX - (pts.X - newData.TextMember.EndX)
					newData.TextMember.StartY = newData.TextMember.StartY - (pts.Y - newData.TextMember.EndY)
				Case Else
					newData.TextMember.StartX = newData.TextMember.StartX - ((pts.X - newData.TextMember.EndX) / 2)
					newData.TextMember.StartY = newData.TextMember.StartY - ((pts.Y - newData.TextMember.EndY) / 2)
					newData.TextMember.EndX = ((pts.X + newData.TextMember.EndX) / 2)
					newData.TextMember.EndY = ((pts.Y + newData.TextMember.EndY) / 2)
			End Select
		End If

		' The text is transformed only after its value and ends have been adjusted in the
		' untransformed coordinates.
		newData.TextMember = ModifyText(newData.TextMember, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)

		' Only records with SxfMode non-zero also move SenHo1, SenHo2, Ten1, Ten2, TenHo1 and
		' TenHo2.
		If sunpouData.SxfMode <> 0 Then
			newData.SenHo1 = ModifyLine(newData.SenHo1, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
			newData.SenHo2 = ModifyLine(newData.SenHo2, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
			newData.Ten1 = ModifyPoint(newData.Ten1, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
			newData.Ten2 = ModifyPoint(newData.Ten2, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
			newData.TenHo1 = ModifyPoint(newData.TenHo1, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
			newData.TenHo2 = ModifyPoint(newData.TenHo2, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
		End If
		Return newData
	End Function
	''' <summary>
	''' ソリッド編集
	''' </summary>
	''' <param name="solidData"></param>
	''' <param name="originX"></param>
	''' <param name="originY"></param>
	''' <param name="offsetX"></param>
	''' <param name="offsetY"></param>
	''' <param name="scaleX"></param>
	''' <param name="scaleY"></param>
	''' <param name="angle"></param>
	''' <returns></returns>
	Protected Function ModifySolid(solidData As SolidData, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0) As SolidData
		' PenStyle below 101 moves all four corner points. Higher styles are arc-based, so their
		' fields are copied into a CircleArcData, transformed by ModifyCircleArc and mapped back.
		' Y3 is left unchanged in that branch.
		Dim newData As SolidData = solidData
		If (solidData.PenStyle < 101) Then
			Dim pts As JWWPoint = MovePoint(solidData.StartX, solidData.StartY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle, 0)
			newData.StartX = pts.X
			newData.StartY = pts.Y
			pts = MovePoint(solidData.EndX, solidData.EndY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle, 0)
			newData.EndX = pts.X
			newData.EndY = pts.Y
			pts = MovePoint(solidData.X2, solidData.Y2, originX, originY, offsetX, offsetY, scaleX, scaleY, angle, 0)
			newData.X2 = pts.X
			newData.Y2 = pts.Y
			pts = MovePoint(solidData.X3, solidData.Y3, originX, originY, offsetX, offsetY, scaleX, scaleY, angle, 0)
			newData.X3 = pts.X
			newData.Y3 = pts.Y
		Else
			Dim ARCExchange As New CircleArcData
			ARCExchange.StartX = solidData.StartX
			ARCExchange.StartY = solidData.StartY
			ARCExchange.Hankei = solidData.EndX
			ARCExchange.Henpeiritsu = solidData.EndY
			ARCExchange.KatamukiKaku = solidData.X2
			ARCExchange.KaishiKaku = solidData.Y2
			ARCExchange.EnkoKaku = solidData.X3
			ARCExchange = ModifyCircleArc(ARCExchange, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
			newData.StartX = ARCExchange.StartX
			newData.StartY = ARCExchange.StartY
			newData.EndX = ARCExchange.Hankei
			newData.EndY = ARCExchange.Henpeiritsu
			newData.X2 = ARCExchange.KatamukiKaku
			newData.Y2 = ARCExchange.KaishiKaku
			newData.X3 = ARCExchange.EnkoKaku
		End If
		Return newData
	End Function

    '''-----------------------------------------------------------------------
    ''' <summary>
    ''' 指定された点から引いた垂線上の座標を返す
    ''' </summary>
    ''' <param name="pointX">指定された座標</param>
    ''' <param name="pointY">指定された座標</param>
    ''' <param name="lineX1">指定線座標(Start)</param>
    ''' <param name="lineY1">指定線座標(Start)</param>
    ''' <param name="lineX2">指定線座標(End)</param>
    ''' <param name="lineY2">指定線座標(End)</param>
    ''' <returns><see cref="JWWPoint">JWWPoint</see></returns>
    ''' <remarks></remarks>
    Protected Function GetPointOnPerpendicular(pointX As Double, pointY As Double, lineX1 As Double, lineY1 As Double, lineX2 As Double, lineY2 As Double) As JWWPoint
        ' The second line passes through the point with direction (-(dy), dx), which is
        ' perpendicular to the given line, so the intersection is the foot of the perpendicular.
        Return GetCrossPoint(lineX1, lineY1, lineX2, lineY2, pointX, pointY, pointX - (lineY2 - lineY1), pointY + (lineX2 - lineX1))
    End Function

    ''' <summary>
    ''' 2直線の交点を求めます
    ''' </summary>
    ''' <param name="lineX1">直線１座標</param>
    ''' <param name="lineY1">直線１座標</param>
    ''' <param name="lineX2">直線１座標</param>
    ''' <param name="lineY2">直線１座標</param>
    ''' <param name="lineX3">直線２座標</param>
    ''' <param name="lineY3">直線２座標</param>
    ''' <param name="lineX4">直線２座標</param>
    ''' <param name="lineY4">直線２座標</param>
    ''' <returns>交点の座標</returns>
    ''' <remarks>
    ''' 座標が求められなかった場合（二直線が平行など）Infomation=0で返します。
    ''' </remarks>
    Protected Function GetCrossPoint(lineX1 As Double, lineY1 As Double, lineX2 As Double, lineY2 As Double, lineX3 As Double, lineY3 As Double, lineX4 As Double, lineY4 As Double) As JWWPoint
        ' Infomation reports the outcome. It is 0 when |d| is below 0.00001 and X and Y are left
        ' unset. Otherwise it is 1, plus 1 if the point lies within segment 1's bounding box and
        ' plus 2 if it lies within segment 2's, so 4 means on both.
        Dim resultPoint As JWWPoint
        Dim a1 As Double = lineY1 - lineY2
        Dim b1 As Double = lineX2 - lineX1
        Dim c1 As Double = lineX1 * lineY2 - lineX2 * lineY1

        Dim a2 As Double = lineY3 - lineY4
        Dim b2 As Double = lineX4 - lineX3
        Dim c2 As Double = lineX3 * lineY4 - lineX4 * lineY3

        Dim d As Double = a1 * b2 - a2 * b1
        '座標が求められなかった場合
        If Math.Abs(d) < 0.00001 Then
            resultPoint.Infomation = 0
        Else
            '座標が求められた場合
            resultPoint.Infomation = 1
            ' Cramer's rule applied to the a·x + b·y + c = 0 forms of both lines.
            resultPoint.X = (b1 * c2 - b2 * c1) / d
            resultPoint.Y = (a2 * c1 - a1 * c2) / d
        End If

        '戻り情報チェック
        If resultPoint.Infomation = 1 Then
            '交点座標が線分１上にあるか
            If CheckPointInRect(resultPoint.X, resultPoint.Y, lineX1, lineY1, lineX2, lineY2) Then
                resultPoint.Infomation += 1S
            End If
            '交点座標が線分２上にあるか
            If CheckPointInRect(resultPoint.X, resultPoint.Y, lineX3, lineY3, lineX4, lineY4) Then
                resultPoint.Infomation += 2S
            End If
        End If
        Return resultPoint
    End Function

    ''' <summary>
    ''' 座標が矩形内に含まれるか調べる
    ''' </summary>
    ''' <param name="pointX">座標値</param>
    ''' <param name="pointY">座標値</param>
    ''' <param name="rectX1">矩形上の座標</param>
    ''' <param name="rectY1">矩形上の座標</param>
    ''' <param name="rectX2">矩形上の座標</param>
    ''' <param name="rectY2">矩形上の座標</param>
    ''' <returns>座標が矩形内に含まれる場合 True</returns>
    ''' <remarks>
    ''' 矩形が線分の場合、その矩形の辺上なら矩形に含まれる判定にします。
    ''' </remarks>
    Protected Function CheckPointInRect(pointX As Double, pointY As Double, rectX1 As Double, rectY1 As Double, rectX2 As Double, rectY2 As Double) As Boolean
        ' Select Case ranges only match when written low To high, so both orders are tried. A side
        ' of zero width still accepts a point within 0.00001.
        Dim result As Boolean = True
        Select Case pointX
            Case rectX1 To rectX2
            Case rectX2 To rectX1
            Case Else
                If rectX1 = rectX2 AndAlso Math.Abs(rectX1 - pointX) < 0.00001 Then
                Else
                    result = False
                End If
        End Select
        If result Then
            Select Case pointY
                Case rectY1 To rectY2
                Case rectY2 To rectY1
                Case Else
                    If rectY1 = rectY2 AndAlso Math.Abs(rectY1 - pointY) < 0.00001 Then
                    Else
                        result = False
                    End If
            End Select
        End If
        Return result
    End Function

    Protected Function GetDistancePoint(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Double
        Dim resultValue As Double = 0.0
        ' Axis-aligned cases skip Sqrt and give the same result.
        If x1 = x2 Then
            resultValue = Math.Abs(y1 - y2)
        ElseIf y1 = y2 Then
            resultValue = Math.Abs(x1 - x2)
        Else
            resultValue = Math.Sqrt(Math.Pow((x1 - x2), 2) + Math.Pow((y1 - y2), 2))
        End If
        Return resultValue
    End Function
	''' <summary>
	''' 寸法値を変更し、寸法文字列を新しい値に変更する
	''' </summary>
	''' <param name="text"></param>
	''' <param name="value"></param>
	''' <param name="flag"></param>
	''' <returns></returns>
	Protected Function ChangeSunpouText(text As String, value As Double, flag As Short) As String
		' Replaces the numeric part of a dimension text with value formatted according to flag
		' bits, keeping the text before and after the number.
		Dim intKugiri As Integer
        Dim strKugiri As String = ","
        ' The thousands separator is the first found, after the first character, of space,
        ' full-width space or full-width comma, else ","; it is used only when bit 64 is set.
        If text.IndexOf(" ") > 0 Then
            strKugiri = " "
        ElseIf text.IndexOf("　") > 0 Then
            strKugiri = "　"
        ElseIf text.IndexOf("，") > 0 Then
            strKugiri = "，"
        End If
        Dim intCnt As Integer = 0
        Dim strS1 As String = ""
        Dim strS2 As String = ""
        Dim strS3 As String = ""
        Dim strS4 As String = ""
        Dim strFromat As String
        Dim dblGosa As Double

		'if text part
		intKugiri = Len(text)
		' The prefix is every character before the first one whose narrow form is a non-zero
		' number or "0".
		For intCnt = 1 To intKugiri Step 1
            strS4 = Mid(text, intCnt, 1)
            If Val(StrConv(strS4, VbStrConv.Narrow, 0)) <> 0 OrElse StrConv(strS4, VbStrConv.Narrow, 0) = "0" Then Exit For
            strS1 = strS1 & strS4
        Next
        'if number part
        Dim intStart As Integer = Len(strS1) + 1
        intKugiri = Len(text)
        ' The number part is the digits, '.', ',' and spaces after the prefix; intCnt stops on the
        ' first other character, or one past the end.
        For intCnt = intStart To intKugiri Step 1
            strS4 = StrConv(Mid(text, intCnt, 1), VbStrConv.Narrow, 0)
            If Val(strS4) = 0 AndAlso strS4 <> "0" AndAlso strS4 <> "." AndAlso strS4 <> "," AndAlso strS4 <> " " Then
                Exit For
            End If
        Next

        strS3 = Mid(text, intCnt)

		'if have flag mesuring put 0
		strFromat = ""
		If (flag And 64) = 64 Then
			strFromat = "###" & strKugiri & "###" & strKugiri & "###" & strKugiri & "###" & strKugiri & "##0"
		Else
			strFromat = "##############0"
		End If
		dblGosa = 0
		' Bits 4096, 8192 and 16384 add one, two or three decimals, and dblGosa is half a unit of
		' that last place.
		Select Case (flag And 28672)
			Case 4096
				strFromat = strFromat & ".#"
				dblGosa = 0.05
			Case 8192
				strFromat = strFromat & ".##"
				dblGosa = 0.005
			Case 16384
				strFromat = strFromat & ".###"
				dblGosa = 0.0005
			Case Else
				dblGosa = 0
		End Select

		' Bit 128 turns the last format character into 0; ".##" becomes ".#0".
		If (flag And 128) = 128 Then
            'if have flag fromat put 0
            strFromat = Left(strFromat, Len(strFromat) - 1) & "0"
        End If

        If (flag And 16) = 16 Then
            'if change dimension /1000
            value = value / 1000
        End If

        ' Bits 256 and 512 subtract or add dblGosa before formatting.
        Select Case (flag And 768)
            Case 256
                value = value - dblGosa
            Case 512
                value = value + dblGosa
        End Select
        strS2 = Format(value, strFromat)

        'if fromat deletea last charct
        If Right(strS2, 1) = "." Then
            strS2 = Left(strS2, Len(strS2) - 1)
        End If

        ' Bit 8 converts the formatted digits to full-width.
        If (flag And 8) = 8 Then
            strS2 = StrConv(strS2, VbStrConv.Wide, 0)
        End If
        ' For example, text "L=1200mm" with value 1500 and flag 0 splits into prefix "L=", number
        ' "1200" and suffix "mm", giving "L=1500mm".
        Return strS1 & strS2 & strS3
    End Function

    ''' <summary>
    ''' Returns the point at distance from base toward (x, y); coincident inputs return the base
    ''' itself.
    ''' </summary>
    Protected Function GetPointFromBase(baseX As Double, baseY As Double, x As Double, y As Double, distance As Double) As JWWPoint
		'基点から指定点方向へ指定距離だけ進んだ点を求める
		Dim juty As New JWWPoint
		Dim x1 As Double = x - baseX
		Dim y1 As Double = y - baseY
		Dim b2 As Double = GetDistancePoint(baseX, baseY, x, y)
		If b2 <> 0.0 Then
			juty.X = baseX + (x1 * distance / b2)
			juty.Y = baseY + (y1 * distance / b2)
		Else
			juty.X = baseX
			juty.Y = baseY
		End If
		' Infomation is 1 in both cases.
		juty.Infomation = 1
		Return juty
	End Function

    ''' <summary>
    ''' Estimates the text width. Full-width characters add SizeX + Kankaku and half-width ones half
    ''' of that. "^" codes are skipped or counted as each code requires, and the last character's
    ''' spacing is taken off at the end.
    ''' </summary>
    Protected Function GetTextLength(textData As TextData) As Single
        Dim letterSpacing As Double
        Dim shuLen As Single = 0.0!
        ' blnTizimu works like _controlCharacter in CheckControlCharacter: after "^*" only "^^" is
        ' treated as a code.
        Dim blnTizimu As Boolean = True
        'item Text
        For intCnt As Integer = 1 To textData.Text.Length Step 1
            '"^"
            If Mid(textData.Text, intCnt, 1) <> "^" Then
                If CheckCharacterWidth(Mid(textData.Text, intCnt, 1)) Then
                    shuLen = CSng(shuLen + textData.SizeX + textData.Kankaku)
                    letterSpacing = textData.Kankaku
                Else
                    shuLen = CSng(shuLen + (textData.SizeX + textData.Kankaku) / 2)
                    letterSpacing = textData.Kankaku / 2
                End If
            Else
                ' A "^" followed by a final digit 1 to 9 ends the count.
                If Len(textData.Text) = intCnt + 1 Then
                    Select Case Mid(textData.Text, intCnt + 1, 1)
                        Case "1", "2", "3", "4", "5", "6", "7", "8", "9"
                            Exit For
                    End Select
                End If
                Select Case Mid(textData.Text, intCnt + 1, 1)
                    Case "^"
                        blnTizimu = True
                        intCnt = intCnt + 1
                    Case Else
                        If blnTizimu Then
                            Select Case Mid(textData.Text, intCnt + 1, 1)
                                Case "!", "/", "_", "-", "#", "%", "\", "&"
                                    intCnt = intCnt + 1
                                Case "$"
                                    ' "^$" followed by a digit skips both characters; otherwise it
                                    ' counts as one full width.
                                    Select Case Mid(textData.Text, intCnt + 2, 1)
                                        Case "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                            intCnt = intCnt + 2
                                        Case Else
                                            shuLen = CSng(shuLen + textData.SizeX + textData.Kankaku)
                                            letterSpacing = textData.Kankaku
                                    End Select
                                Case "*"
                                    blnTizimu = False
                                    intCnt = intCnt + 1
                                Case "^"
                                    blnTizimu = True
                                    intCnt = intCnt + 1
                                ' "^u", "^d" and "^c" skip two characters and count as one half
                                ' width.
                                Case "u", "d", "c"
                                    intCnt = intCnt + 2
                                    shuLen = CSng(shuLen + (textData.SizeX + textData.Kankaku) / 2)
                                    letterSpacing = textData.Kankaku / 2
                                ' "b", "B", "n" and "o" count as one full width at the start of
                                ' the text, and otherwise skip two characters.
                                Case "b", "B", "n", "o"
                                    If intCnt = 1 Then
                                        shuLen = CSng(shuLen + (textData.SizeX + textData.Kankaku))
                                        letterSpacing = textData.Kankaku
                                        intCnt = intCnt + 1
                                    Else
                                        intCnt = intCnt + 2
                                    End If
                                ' "^w" at the start counts as one full width. Later in the text,
                                ' up to two following half-width characters are skipped along with
                                ' the code.
                                Case "w"
                                    If intCnt = 1 Then
                                        shuLen = CSng(shuLen + (textData.SizeX + textData.Kankaku))
                                        letterSpacing = textData.Kankaku
                                    ElseIf Not CheckCharacterWidth(Mid(textData.Text, intCnt + 2, 1)) Then
                                        intCnt = intCnt + 1
                                        If Not CheckCharacterWidth(Mid(textData.Text, intCnt + 2, 1)) Then
                                            intCnt = intCnt + 1
                                        End If
                                    End If
                                    intCnt = intCnt + 1
                                Case Else
                                    shuLen = CSng(shuLen + (textData.SizeX + textData.Kankaku) / 2)
                                    letterSpacing = textData.Kankaku / 2
                            End Select
                        End If
                End Select
            End If
        Next
        ' For example, "AB" with SizeX 4 and Kankaku 1 gives 2.5 + 2.5 - 0.5 = 4.5.
        shuLen = CSng(shuLen - letterSpacing)
        Return shuLen
    End Function

#End Region

#Region "構造体"
	'==================================================
	'構造体
	'==================================================
    ''' <summary>
    ''' 印刷要素保持構造体
    ''' </summary>
    Public Structure DrawingObject
        ''' <summary>
        ''' Holds the drawing context and the pen table; Initialize must run before PenStyle is
        ''' read.
        ''' </summary>
        Public DrawObject As Windows.Forms.Control
        Public DrawGraphics As Drawing.Graphics
        Public DpiX As Single
        Public DpiY As Single
        Public PrintPageEventArgs As Drawing.Printing.PrintPageEventArgs
        Public hDC As IntPtr
        Public ReDrawDo As Boolean
        Public IncludeText As Boolean
        Public SizeX As Single
        Public SizeY As Single
        Public ViewPortScale As Single
        Public ViewPortOffsetX As Double
        Public ViewPortOffsetY As Double
        Public DrawScaleX As Single
        Public DrawScaleY As Single
        Public ViewPortScale2 As Single
        Public ViewPortOffsetX2 As Double
        Public ViewPortOffsetY2 As Double
        Public DrawScaleX2 As Single
        Public DrawScaleY2 As Single
		''' <summary>
		''' Indexed by JWW pen number 0 to 356; Initialize sizes it.
		''' </summary>
		Public PenStyle() As Drawing.Pen
		''' <summary>
		''' 構造体の初期化
		''' </summary>
		Public Sub Initialize(ByRef header As DirectJWWHeader, ByRef objControl As Windows.Forms.Control)

            DrawObject = objControl
            ' The existing Graphics and pens are disposed first, so calling Initialize again on
            ' each Load does not keep the previous ones.
            If DrawGraphics IsNot Nothing Then
                DrawGraphics.Dispose()
                DrawGraphics = Nothing
            End If
            If PenStyle IsNot Nothing Then
                For Each oldPen As Drawing.Pen In PenStyle
                    If oldPen IsNot Nothing Then oldPen.Dispose()
                Next
            End If
            ' Graphics and DPI come from the control unless its runtime type name is
            ' "PrintDocument"; SetPenWidth divides by the DpiX set here.
            If TypeName(objControl) <> "PrintDocument" Then
                DrawGraphics = objControl.CreateGraphics
                DpiX = DrawGraphics.DpiX
                DpiY = DrawGraphics.DpiY
            End If

            ' All scales reset to 1 and offsets to 0, so InitializePenWidth and GetLineWidth see
            ' DrawScaleX 1.
            ViewPortScale = 1
            ViewPortOffsetX = 0
            ViewPortOffsetY = 0
            ViewPortScale2 = 1
            ViewPortOffsetX2 = 0
            ViewPortOffsetY2 = 0
            ReDrawDo = False
            IncludeText = False
            DrawScaleX = 1
            DrawScaleY = 1
            DrawScaleX2 = 1
            DrawScaleY2 = 1
            ' 357 entries, 0 to 356, matching the loops in InitializePen and InitializePenWidth.
            ReDim PenStyle(356)
            ' The screen path sets colours against the control's background and then widths; the
            ' other path uses print colours on white and sets no widths here.
            If TypeName(objControl) <> "PrintDocument" Then
                InitializePen(header.PenColor, objControl.BackColor)
                InitializePenWidth(header.PenWidth)
            Else
                '印刷の場合
                InitializePen(header.PrtPenColor, Drawing.Color.White)
            End If

        End Sub
        ''' <summary>
        ''' Takes Graphics and DPI from a print page event and applies the print pen widths.
        ''' </summary>
        Private Sub InitializePrinter(ByRef header As DirectJWWHeader, ByVal PrintPageEvent As Drawing.Printing.PrintPageEventArgs)
            PrintPageEventArgs = PrintPageEvent
            DrawGraphics = PrintPageEventArgs.Graphics
            DpiX = DrawGraphics.DpiX
            DpiY = DrawGraphics.DpiY
            InitializePenWidth(header.PrtPenWidth)
        End Sub

        ''' <summary>
        ''' Creates one zero-width pen per index from the header colour table, which must have at
        ''' least 357 entries.
        ''' </summary>
        Private Sub InitializePen(ByRef intPenColor() As Integer, ByVal BackColor As Drawing.Color)
            For intI As Integer = 0 To 356
                If BackColor.ToArgb <> SetPenColor(intPenColor(intI)).ToArgb Then
                    PenStyle(intI) = New Drawing.Pen(SetPenColor(intPenColor(intI)), 0.0F)
                Else
                    PenStyle(intI) = New Drawing.Pen(SetPenColor(intPenColor(intI)), 0.0F)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Indices 0 to 16 get SetPenWidth of the header width, and 100 to 356 get width /
        ''' DrawScaleX / 100; indices 17 to 99 keep the zero width from InitializePen.
        ''' </summary>
        Private Sub InitializePenWidth(ByRef penWidth() As Integer)
            For intI As Integer = 0 To 16
                PenStyle(intI).Width = CSng(SetPenWidth(penWidth(intI)))
            Next
            For intI As Integer = 100 To 356
                PenStyle(intI).Width = CSng(penWidth(intI) / DrawScaleX / 100)
            Next
        End Sub

        Private Function SetPenColor(ByVal penColor As Integer) As Drawing.Color
            ' The low byte is red, the next green and the next blue: &H00FF8040 gives R 64, G 128,
            ' B 255.
            Return Drawing.Color.FromArgb((penColor And 255), CInt((penColor And 65280) / 256), CInt((penColor And 16711680) / 65536))
        End Function
        Private Function SetPenWidth(ByVal penWidth As Integer) As Integer
            ' penWidth · 25.4 / DpiX, rounded by CInt: 4 at 96 dpi gives 1.058, which becomes 1.
            Return CInt(penWidth * 25.4 / DpiX)
        End Function

    End Structure
#End Region
End Class
