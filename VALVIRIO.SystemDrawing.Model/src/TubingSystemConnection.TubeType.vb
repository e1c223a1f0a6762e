' Rebuilds the in/out links between tubes and the fittings drawn at their ends, then walks the
' linked graph to mark tubes as three-way. TubeUnderConnect starts from a tube and one of its end
' points. It finds the accessory image on the active floor whose function point lies exactly on
' that point and links the tube to the model object held in the shape's Tag. It then recurses from
' the far end of each tube leaving that object, using a shared list of tube keys so no tube is
' revisited. RefreshTubeType follows OutItems downstream from any object, guarded by a member set
' of visited objects, and upgrades tubes to three-way. Both walks only consider tubes whose
' FloorKey is the active floor.
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing

Partial Public Class TubingSystemConnection

	''' <summary>
	''' Recursive step where pt is the end of target being examined; checkedList is created on the
	''' outer call and passed down, so every branch of the recursion shares one set of visited tube
	''' keys, e.g. if tube 5 is reached again through a loop of pipes the call returns at once.
	''' </summary>
	Private Sub TubeUnderConnect(
			ByVal target As Tube,
			ByVal pt As SdoPoint, Optional ByVal checkedList As List(Of Integer) = Nothing)
		Dim a As Tube = target
		If checkedList Is Nothing Then
			checkedList = New List(Of Integer)()
		End If
		' The whole body runs at most once per tube key, which is what ends the recursion on
		' cyclic piping.
		If Not checkedList.Contains(a.Key) Then
			checkedList.Add(a.Key)
			Dim ShapeUnderTube As SdoShape = Nothing
			' Exit For below leaves only the function-point loop, so when several accessory images
			' touch pt the last one in page order is used.
			For Each s As SdoShape In _tubingSystem.SdoPage.Shapes
				If s.ShapeType = SdoShapeTypes.イメージ Then
					GetObjectType(s.Tag)
				End If
				' Only image shapes on the accessories layer of the active floor count as
				' fittings.
				If s.ShapeType = SdoShapeTypes.イメージ AndAlso s.LayerKey = _tubingSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.Accessories) Then
					For Each fp As SdoFunctionPoint In s.FunctionPoints
						If fp.Location.Identical(pt) Then
							ShapeUnderTube = s
							Exit For '/** 意図は取れないが。
						End If
					Next
				End If
				Continue For
			Next
			' A shape without a Tag has no model object to link, so nothing is changed.
			If (Not ShapeUnderTube Is Nothing) AndAlso (Not ShapeUnderTube.Tag Is Nothing) Then
				Select Case GetObjectType(ShapeUnderTube.Tag)
					Case ObjectTypeKeys.分岐菅
						' The branch becomes the sole downstream item of a and a its sole upstream
						' item; the branch's previous outlets are dropped and rebuilt from the
						' tubes found at pt.
						Dim b As Branch = ShapeUnderTube.Tag
						'/** このケースはありエラーと考える
						If a.InItems.Contains(b) Then Exit Select
						a.OutItems.Clear()
						a.OutItems.Add(b)
						b.InItems.Clear()
						b.InItems.Add(a)
						b.OutItems.Clear()
						' Every other active-floor tube touching pt is collected, without
						' duplicates, before any of them is changed.
						Dim tubeList As New List(Of Tube)
						For Each t As Tube In _tubingSystem.Tubes
							If t.FloorKey = _tubingSystem.ActiveFloorKey AndAlso
								 t.CheckConnection(pt) AndAlso t IsNot a AndAlso Not tubeList.Contains(t) Then
								tubeList.Add(t)
							End If
						Next
						For Each t As Tube In tubeList
							'/** まず繋がっていた配管の設定だけ変更
							t.InItems.Clear()
							t.InItems.Add(b)
							If Not b.OutItems.Contains(b) Then
								b.OutItems.Add(t)
							End If
							' GetReversePoint yields the other end of t; the walk continues from
							' there and stops for t when it returns False.
							Dim reversed As New SdoPoint()
							If t.GetReversePoint(pt, reversed) Then
								'/** *new
								TubeUnderConnect(t, reversed, checkedList)
							End If
						Next
					Case ObjectTypeKeys.ヘッダー
						Dim b As HeaderJoint = ShapeUnderTube.Tag
						a.OutItems.Clear()
						a.OutItems.Add(b)
						b.InItems.Clear()
						b.InItems.Add(a)
						'/** 普通ありえない
						If a.InItems.Contains(b) Then Exit Select
						' The link made above is undone when pt lies on one of the header's outlet
						' points, since a tube ending at an outlet is downstream of the header
						' rather than feeding it.
						For fpkey As HeaderJointFunctionPointKeys = HeaderJointFunctionPointKeys.out1 To CType(ShapeUnderTube.FunctionPoints.Count - 1, HeaderJointFunctionPointKeys)
							Dim temp As SdoPoint = ShapeUnderTube.FunctionPoints.Item(fpkey).Location
							If temp.Identical(pt) Then
								a.OutItems.Clear()
								b.InItems.Clear()
								Return
							End If
						Next
						' Each outlet from out1 to the last function point takes the first
						' active-floor tube touching it, and that tube's InItems is replaced by
						' the header.
						For fpkey As HeaderJointFunctionPointKeys = HeaderJointFunctionPointKeys.out1 To CType(ShapeUnderTube.FunctionPoints.Count - 1, HeaderJointFunctionPointKeys)
							Dim temp As SdoPoint = ShapeUnderTube.FunctionPoints.Item(fpkey).Location
							Dim t As Tube = Nothing
							For Each tu As Tube In _tubingSystem.Tubes
								If tu.FloorKey = _tubingSystem.ActiveFloorKey AndAlso tu.CheckConnection(temp) Then
									t = tu
									Exit For
								End If
							Next
							If Not t Is Nothing Then
								If Not b.OutItems.Contains(t) Then
									b.OutItems.Add(t)
								End If
								t.InItems.Clear()
								t.InItems.Add(b)
								Dim sp As SdoPoint
								' With vertices (0,0),(5,0),(5,3) and temp (0,0), sp becomes
								' (5,3); for any other temp, sp is vertex 0.
								If t.Shape.Vertexes.Item(0).Identical(temp) Then
									sp = t.Shape.Vertexes.Item(t.Shape.Vertexes.Count - 1)
								Else
									sp = t.Shape.Vertexes.Item(0)
								End If
								TubeUnderConnect(t, sp, checkedList)
							End If
						Next
					Case ObjectTypeKeys.電磁弁
						Dim b As FlowSelector = ShapeUnderTube.Tag
						Dim IsMulti As Boolean = False
						If Not b.Master Is Nothing AndAlso b.Master.IsMulti Then
							Dim IsConnect As Boolean = False
							'/** マルチフローの分岐はA1,A2側のいずれかを繋ぐこと。
							If b.Master.SeriesKey = FlowSelectorSeriesKeys.I OrElse b.Master.SeriesKey = FlowSelectorSeriesKeys.D Then
								IsMulti = True
								IsConnect = a.CheckConnection(b.Shape.FunctionPoints(FlowSelectorFunctionPointKeys.p1A1).Location)
							Else
								IsConnect = (a.CheckConnection(b.Shape.FunctionPoints(FlowSelectorFunctionPointKeys.p1A1).Location) OrElse
											 a.CheckConnection(b.Shape.FunctionPoints(FlowSelectorFunctionPointKeys.p1A2).Location))
							End If
							If Not IsConnect Then Exit Sub
						End If
						a.OutItems.Clear()
						a.OutItems.Add(b)
						b.InItems.Clear()
						b.InItems.Add(a)
						' A selector shape with a single function point passes straight through:
						' the first other active-floor tube at pt becomes its only outlet, and the
						' walk continues from that tube's far end.
						If ShapeUnderTube.FunctionPoints.Count = 1 Then
							Dim the1Tube As Tube = Nothing
							For Each t As Tube In _tubingSystem.Tubes
								If t.FloorKey = _tubingSystem.ActiveFloorKey AndAlso
									 t.CheckConnection(pt) AndAlso t IsNot a Then
									the1Tube = t
									Exit For
								End If
							Next
							If the1Tube Is Nothing Then Exit Sub
							b.OutItems.Clear()
							b.OutItems.Add(the1Tube)
							the1Tube.InItems.Clear()
							the1Tube.InItems.Add(b)
							Dim reversed As New SdoPoint()
							If Not the1Tube.GetReversePoint(pt, reversed) Then Exit Sub
							'/** *new
							TubeUnderConnect(the1Tube, reversed, checkedList)
							Exit Sub
						End If
						'/** 既に接続済みの場合!!!!!
						If a.InItems.Contains(b) Then Exit Sub
						'/** 繋がれデータがある場合がある
						For fpkey As FlowSelectorFunctionPointKeys = 2 To CType(ShapeUnderTube.FunctionPoints.Count - 1, FlowSelectorFunctionPointKeys)
							Dim temp As SdoPoint = ShapeUnderTube.FunctionPoints.Item(fpkey).Location
							If temp.Identical(pt) Then
								a.OutItems.Clear()
								Exit Sub
							End If
						Next
						If IsMulti Then
							' Outlets are taken in even/odd pairs, e.g. with six function points
							' the pairs are (2,3) and (4,5); processedPt records an odd outlet
							' already consumed by its even partner so it is not linked again.
							Dim processedPt As New List(Of FlowSelectorFunctionPointKeys)
							For fpkey As FlowSelectorFunctionPointKeys = 2 To CType(ShapeUnderTube.FunctionPoints.Count - 1, FlowSelectorFunctionPointKeys)
								If Not processedPt.Contains(fpkey) Then
									Dim temp As SdoPoint = ShapeUnderTube.FunctionPoints.Item(fpkey).Location
									Dim t As Tube = Nothing
									For Each tu As Tube In _tubingSystem.Tubes
										If tu.FloorKey = _tubingSystem.ActiveFloorKey AndAlso tu.CheckConnection(temp) Then
											t = tu
											Exit For
										End If
									Next
									If Not t Is Nothing Then
										If Not b.OutItems.Contains(t) Then
											b.OutItems.Add(t)
										End If
										t.InItems.Clear()
										t.InItems.Add(b)
										'/** If-> 偶数 Else-> 奇数
										Dim isOddPt As Boolean = False
										If fpkey Mod 2 = 0 Then '// even_number
											'// get out vacant pt information
											Dim tempOut As SdoPoint = ShapeUnderTube.FunctionPoints.Item(fpkey + 1).Location
											Dim t2 As Tube = Nothing
											For Each tu As Tube In _tubingSystem.Tubes
												If tu.FloorKey = _tubingSystem.ActiveFloorKey AndAlso tu.CheckConnection(tempOut) Then
													t2 = tu
													Exit For
												End If
											Next
											If t2 Is Nothing Then
												isOddPt = True
											Else
												If Not b.OutItems.Contains(t2) Then
													b.OutItems.Add(t2)
												End If
												t2.InItems.Clear()
												t2.InItems.Add(b)
												Dim pt2out As New SdoPoint()
												Dim pt3out As New SdoPoint()
												' When the far ends of both tubes of a pair meet at
												' one point and exactly one active-floor branch has
												' its first function point there, both tubes feed
												' that branch and the walk continues from the one
												' other tube leaving it.
												If t.GetReversePoint(temp, pt2out) AndAlso t2.GetReversePoint(tempOut, pt3out) Then
													If pt2out.Identical(pt3out) Then
														Dim candidates As IEnumerable(Of Branch) = _tubingSystem.Branches.Where(Function(d) d.FloorKey = _tubingSystem.ActiveFloorKey AndAlso d.Shape IsNot Nothing AndAlso d.Shape.FunctionPoints.Item(0).Location.Identical(pt2out))
														If candidates.Any And candidates.Count = 1 Then
															Dim b2 As Branch = candidates.First
															t.OutItems.Add(b2)
															t2.OutItems.Add(b2)
															b2.InItems.Add(t)
															b2.InItems.Add(t2)
															processedPt.Add(fpkey + 1)
															Dim t3 As Tube = Nothing
															For Each tu As Tube In _tubingSystem.Tubes
																If tu.Key <> t.Key AndAlso tu.Key <> t2.Key AndAlso tu.FloorKey = _tubingSystem.ActiveFloorKey AndAlso tu.CheckConnection(pt2out) Then
																	t3 = tu
																	Exit For
																End If
															Next
															If Not t3 Is Nothing Then
																b2.OutItems.Add(t3)
																t3.InItems.Add(b2)
																Dim nextSearchPt As New SdoPoint()
																'/** *new
																If t3.GetReversePoint(pt2out, nextSearchPt) Then
																	TubeUnderConnect(t3, nextSearchPt, checkedList)
																End If
															End If
														Else
															isOddPt = True
														End If
													Else
														isOddPt = True
													End If
												End If
											End If
										Else
											' An odd outlet reached here was not consumed by its
											' even partner and is treated on its own.
											isOddPt = True
											processedPt.Add(fpkey)
										End If
										' Any outlet tube not merged into a branch is handled as a
										' plain outlet: linked to the selector and followed from
										' its far end.
										If isOddPt Then
											If Not b.OutItems.Contains(t) Then
												b.OutItems.Add(t)
											End If
											t.InItems.Clear()
											t.InItems.Add(b)
											Dim reversed As New SdoPoint()
											If t.GetReversePoint(temp, reversed) Then
												TubeUnderConnect(t, reversed, checkedList)
											End If
										End If
									End If
								End If
							Next
						Else
							' Without paired outlets, every outlet from 2 up is linked to the
							' first tube touching it and followed.
							For fpkey As FlowSelectorFunctionPointKeys = 2 To CType(ShapeUnderTube.FunctionPoints.Count - 1, FlowSelectorFunctionPointKeys)
								Dim temp As SdoPoint = ShapeUnderTube.FunctionPoints.Item(fpkey).Location
								Dim t As Tube = Nothing
								For Each tu As Tube In _tubingSystem.Tubes
									If tu.FloorKey = _tubingSystem.ActiveFloorKey AndAlso tu.CheckConnection(temp) Then
										t = tu
										Exit For
									End If
								Next
								If Not t Is Nothing Then
									If Not b.OutItems.Contains(t) Then
										b.OutItems.Add(t)
									End If
									t.InItems.Clear()
									t.InItems.Add(b)
									Dim reversed As New SdoPoint()
									If t.GetReversePoint(temp, reversed) Then
										'/** *new
										TubeUnderConnect(t, reversed, checkedList)
									End If
								End If
							Next
						End If
					Case ObjectTypeKeys.PMVキット
						' PMV kits and shutoff valves are in-line: a becomes the only input and
						' the first other active-floor tube with a vertex at pt becomes the only
						' output, matched through Vertexes.Contains rather than CheckConnection.
						Dim b As PmvKit = ShapeUnderTube.Tag
						a.OutItems.Clear()
						a.OutItems.Add(b)
						b.InItems.Clear()
						b.InItems.Add(a)
						Dim the1Tube As Tube = Nothing
						For Each t As Tube In _tubingSystem.Tubes
							If t.FloorKey = _tubingSystem.ActiveFloorKey AndAlso
								 t.Shape.Vertexes.Contains(pt, True) AndAlso t IsNot a Then
								the1Tube = t
								Exit For
							End If
						Next
						If the1Tube Is Nothing Then Exit Sub
						b.OutItems.Clear()
						b.OutItems.Add(the1Tube)
						the1Tube.InItems.Clear()
						the1Tube.InItems.Add(b)
						Dim reversed As New SdoPoint()
						If Not the1Tube.GetReversePoint(pt, reversed) Then Exit Sub
						'/** *new
						TubeUnderConnect(the1Tube, reversed, checkedList)
					Case ObjectTypeKeys.立ち管
						Dim b As Riser = ShapeUnderTube.Tag
						'/** b.InItems.Count > 0 -> こうなるケースは?
						If a.InItems.Contains(b) OrElse b.InItems.Count > 0 Then Exit Select
						a.OutItems.Add(b)
						b.InItems.Add(a)
					Case ObjectTypeKeys.シャットオフバルブ
						Dim b As ShutoffValve = ShapeUnderTube.Tag
						a.OutItems.Clear()
						a.OutItems.Add(b)
						b.InItems.Clear()
						b.InItems.Add(a)
						Dim the1Tube As Tube = Nothing
						For Each t As Tube In _tubingSystem.Tubes
							If t.FloorKey = _tubingSystem.ActiveFloorKey AndAlso
								 t.Shape.Vertexes.Contains(pt, True) AndAlso t IsNot a Then
								the1Tube = t
								Exit For
							End If
						Next
						If the1Tube Is Nothing Then Exit Sub
						b.OutItems.Clear()
						b.OutItems.Add(the1Tube)
						the1Tube.InItems.Clear()
						the1Tube.InItems.Add(b)
						Dim reversed As New SdoPoint()
						If Not the1Tube.GetReversePoint(pt, reversed) Then Exit Sub
						'/** *new
						TubeUnderConnect(the1Tube, reversed, checkedList)
					' These units end the walk without changing any links.
					Case ObjectTypeKeys.トリプル,
						 ObjectTypeKeys.室外機,
						 ObjectTypeKeys.室内機,
						 ObjectTypeKeys.全熱交換ユニット,
						 ObjectTypeKeys.氷蓄熱ユニット
						'Nop
				End Select
			End If
		End If
	End Sub

	''' <summary>
	''' 上流のシステムの種類をさかのぼる
	''' </summary>
	''' <param name="startObj"></param>
	Public Sub RefreshTubeType(ByVal startObj As Object)
		' The visited set is a member and is only added to here, so an object seen once is skipped
		' by every later call until something else clears the set.
		If Me._loopCheckerRefreshTubeType.Contains(startObj) Then Exit Sub '/** 以降の処理が行われないようにチェック
		Me._loopCheckerRefreshTubeType.Add(startObj)

		' The main tube's toe tubes are recollected on every call, including each recursive one.
		Dim mainToeTubes As New List(Of Tube)
		If Me._tubingSystem.MainTube IsNot Nothing Then
			GetMainTubeLength(Me._tubingSystem.MainTube, False, Nothing, mainToeTubes)
		End If
		Select Case GetObjectType(startObj)
			Case ObjectTypeKeys.配管
				Dim t As Tube = startObj
				' A tube becomes three-way when it is one of those toe tubes or FindDownerFSList
				' returns any item; nothing here sets another type, so a marked tube stays marked.
				If mainToeTubes.Contains(t) OrElse
					FindDownerFSList(t, Nothing).Any Then
					t.Type = TubeTypes._3Way
					t.Shape.LineColor = SpgDrawingConfig.RefrigerantTube_3way
				End If
				' Only the first downstream item of a tube is followed.
				If t.OutItems.Count > 0 Then
					RefreshTubeType(t.OutItems(0))
				End If
			Case ObjectTypeKeys.分岐菅
				'/**処理を行わないパターン　Newで生成直後のぶら下がり状態
				Dim b As Branch = startObj
				' A branch with no shape and IsOuConnect False is followed through the riser
				' looked up by its key instead of through its own outlets.
				If b.Shape Is Nothing AndAlso Not b.IsOuConnect Then
					RefreshTubeType(Me._tubingSystem.Risers.SearchRiserFromBranch(b.Key))
					Exit Select
				End If
				For Each a As Object In b.OutItems
					RefreshTubeType(a)
				Next
			Case ObjectTypeKeys.ヘッダー
				Dim hj As HeaderJoint = startObj
				For Each a As Object In hj.OutItems
					RefreshTubeType(a)
				Next
			Case ObjectTypeKeys.立ち管
				' For a riser where FindUpperFSUnit finds something, nothing is marked or
				' followed.
				If Not FindUpperFSUnit(startObj, Nothing) Is Nothing Then
					'/**暫定　上から流入してくる分岐ユニットは除外する
					Exit Select
				End If
				Dim r As Riser = startObj
				' The riser's tube gets the same three-way rule as a tube, but its line colour is
				' not changed here.
				If Not r.Tube Is Nothing AndAlso
					(mainToeTubes.Contains(r.Tube) OrElse
					FindDownerFSList(r, Nothing).Any) Then
					r.Tube.Type = TubeTypes._3Way
				End If
				' Only tube outputs of a riser are followed.
				For Each a As Object In r.OutItems
					If TypeOf a Is Tube Then
						RefreshTubeType(a)
					End If
				Next
			Case ObjectTypeKeys.シャットオフバルブ
				Dim sov As ShutoffValve = startObj
				For Each a As Object In sov.OutItems
					RefreshTubeType(a)
				Next
			' Units and flow selectors end the walk.
			Case ObjectTypeKeys.トリプル,
				 ObjectTypeKeys.室外機,
				 ObjectTypeKeys.室内機,
				 ObjectTypeKeys.氷蓄熱ユニット,
				 ObjectTypeKeys.全熱交換ユニット,
				 ObjectTypeKeys.電磁弁
			Case Else
		End Select
	End Sub

End Class
