' Draws the controller communication wiring for one unit node onto the CAD pages that already hold
' the system's unit shapes. AddControllerWiring first resolves the connected central controller
' and the node's shape in sysShapeDic, and returns early if either is missing; every later
' position is derived from that shape's Pin, Width and Height. For a group head it places the
' controller shape and routes a line from it to the unit, or to the first indoor unit in bc when
' isLC is set on an outdoor unit. Otherwise it links the node back to beforNode, or, for
' groupFollowVent or line2, draws a stub listing the other systems it is linked to. Routes get
' power-supply wiring marks and a U3U4Str label, and the class fields _u3u4ExistFlag and _u3u4Jump
' carry state across calls.
Imports VALVIRIO.SystemDrawing.Model.CadUnitLinkTree
Imports Belnedex.DrawingObjects

Partial Public Class CadDataExportPage

	''' <summary>
	''' sysShapeDic must already hold the shapes of mainItem and, when used, beforNode. groupHead
	''' picks controller placement, and beforNode is read only when groupFollowVent is also set.
	''' </summary>
	Private Sub AddControllerWiring(sysShapeDic As Dictionary(Of CadNode, SdoShape), sys As TubingSystem, mainItem As CadUnitLinkTree.CadNode, isLC As Boolean, bc As BlockCollection, groupHead As Boolean, Optional line2 As Boolean = False, Optional groupFollowVent As Boolean = False, Optional beforNode As CadNode = Nothing)

		Dim controller As CentralControllerImage = Nothing
		Dim controllerStartPos As New SdoPoint(0, 0)

		'コントローラの割り当て
		controller = GetConnectController(mainItem)

		' Without a connected controller nothing is drawn and _u3u4ExistFlag is left unchanged.
		If controller Is Nothing Then
			Exit Sub
		End If

		If sysShapeDic.ContainsKey(mainItem) = False Then
			Exit Sub
		End If

		Dim page As SdoPage
		' New lines go on the page that owns the unit's shape, so the wiring lands next to the
		' unit even when the system spans several pages.
		page = sysShapeDic(mainItem).OwnerCollection.Page


		Dim wire As SdoLineShape = Nothing
		Dim controllerX As Double = 0
		Dim controllerY As Double = 0

		' An outdoor unit's controller uses a fixed position on the sheet. For example, with
		' BranchStartHeight 500 the controller Y is 2270. Any other unit places it relative to its
		' own shape: two thirds of XOffset to the left and 280 lower in Y.
		If mainItem.ObjectType = ObjectTypeKeys.室外機 Then
			controllerX = ConstructionParam.ControllerX
			controllerY = 2770 - ConstructionParam.BranchStartHeight
		Else
			controllerX = sysShapeDic(mainItem).Pin.X - (ConstructionParam.XOffset / 3) * 2
			controllerY = sysShapeDic(mainItem).Pin.Y - 280

		End If

		Dim cntX As Integer = 0
		Dim cntY As Integer = 0

		If groupHead Then

			' 通常時
			Dim lst2 As New List(Of SdoShape)
			' If SetControllerShape returns Nothing, no wiring is drawn and the flag stays unset.
			Dim con As SdoShape = SetControllerShape(page, controller.OwnerCollection, controller, controllerX, controllerY, cntX, cntY, Nothing, controllerStartPos, lst2)

			If con IsNot Nothing Then
				If mainItem.ObjectType = ObjectTypeKeys.室外機 Then

					'配線（短線）
					Dim point2 As SdoPoint
					' The short stub runs 40 units out from the controller's right edge, and
					' point2, its far end, is where every following route starts.
					point2 = New SdoPoint(con.Pin.X + (con.Width / 2) + 40, con.Pin.Y)
					wire = page.Shapes.AddLine(New SdoPoint(con.Pin.X + (con.Width / 2), con.Pin.Y), point2)
					InitializeShape(wire, UnitLayerName)

					wire.Refresh()
					If isLC Then
						' ローカルコントローラー有の場合
						' コントローラー真下の屋内機を基準に配線
						Dim skipCount As Integer = 0
						Dim u As CadUnitLinkTree.CadNode
						Dim ind As IndoorUnit
						Dim qc As SdoShape = Nothing

						' With skipCount at zero, the first entry of bc whose unit is an indoor
						' unit is taken and the loop ends. qc is that indoor unit's shape.
						For Each item In bc
							If item.Value.UnitItem.ObjectType = ObjectTypeKeys.室内機 Then
								If skipCount = 0 Then
									ind = CType(item.Value.UnitItem.SystemObject, IndoorUnit)
									u = _cadUnitLinkTree.NodeDic(ind)
									qc = sysShapeDic(u)
									Exit For
								Else
									skipCount -= 1
									Exit For
								End If
							End If
						Next

						' Route: 15 units right of point2, then straight to a quarter of qc's
						' height off its pin, then across to qc's left edge.
						Dim p_list As New List(Of SdoPoint)
						p_list.Add(point2)
						p_list.Add(New SdoPoint(point2.X + 15, point2.Y))
						p_list.Add(New SdoPoint(point2.X + 15, qc.Pin.Y - (qc.Height / 4)))
						p_list.Add(New SdoPoint(qc.Pin.X - (qc.Width / 2), qc.Pin.Y - (qc.Height / 4)))

						Dim pl As SdoPolylineShape = page.Shapes.AddPolyline()
						For i As Integer = 0 To p_list.Count - 1
							pl.Vertexes.Add(p_list(i))
						Next
						InitializeShape(pl, UnitLayerName)
						pl.Refresh()

						' The mark sits at the middle of the final horizontal run. For example,
						' from X 100 to X 300 it lands at X 200.
						Dim mark_pos As SdoPoint = New SdoPoint(p_list(2).X + ((p_list(3).X - p_list(2).X) / 2), p_list(2).Y)
						AddMarkForPowerSupplyWiring(page, mark_pos, WireTypeKeys.二本, UnitLayerName, False, 1)

						'電源ユニットタグテキスト追加
						Dim percentText3 As SdoTextShape
						percentText3 = page.Shapes.AddText(0, 0, U3U4Str)
						InitializeShape(percentText3, UnitLayerName)
						percentText3.PinType = SdoShapePinTypes.CenterBottom
						percentText3.TextFontName = _textFontName		' フォント名は共通のものを使用する
						percentText3.TextFontHeight = 15
						percentText3.Refresh()
						' The label is centred halfway between the corner and the mark. Its
						' CenterBottom pin places the text directly on the line.
						percentText3.Pin = New SdoPoint(p_list(2).X + ((mark_pos.X - p_list(2).X) / 2), p_list(2).Y)
						percentText3.Refresh()
					Else
						If sysShapeDic.ContainsKey(mainItem) Then
							' ローカルコントローラー無の場合
							Dim p_list As New List(Of SdoPoint)
							' Route: from the outdoor unit's left edge at Pin.Y - 56, across to
							' point2's X, then straight to point2.
							p_list.Add(New SdoPoint(sysShapeDic(mainItem).Pin.X - (sysShapeDic(mainItem).Width / 2), sysShapeDic(mainItem).Pin.Y - 56))
							p_list.Add(New SdoPoint(point2.X, sysShapeDic(mainItem).Pin.Y - 56))
							p_list.Add(point2)

							Dim pl As SdoPolylineShape = page.Shapes.AddPolyline()
							For i As Integer = 0 To p_list.Count - 1
								pl.Vertexes.Add(p_list(i))
							Next
							InitializeShape(pl, UnitLayerName)
							pl.Refresh()

							AddMarkForPowerSupplyWiring(pl, WireTypeKeys.二本, UnitLayerName)

							'電源ユニットタグテキスト追加
							Dim percentText3 As SdoTextShape
							percentText3 = page.Shapes.AddText(0, 0, U3U4Str)
							InitializeShape(percentText3, UnitLayerName)
							percentText3.PinType = SdoShapePinTypes.CenterTop
							percentText3.TextFontName = _textFontName		' フォント名は共通のものを使用する
							percentText3.TextFontHeight = 15
							percentText3.Refresh()
							' The label is centred over the first segment and shifted by its own
							' height. Height is read only after the font is set and Refresh is
							' called.
							percentText3.Pin = New SdoPoint((p_list(0).X + p_list(1).X) / 2, (sysShapeDic(mainItem).Pin.Y - 56) + percentText3.Height)
							percentText3.Refresh()
							_u3u4ExistFlag = True
						End If
					End If
				Else
					'配線（短線）
					Dim point2 As SdoPoint
					point2 = New SdoPoint(con.Pin.X + (con.Width / 2) + 40, con.Pin.Y)
					wire = page.Shapes.AddLine(New SdoPoint(con.Pin.X + (con.Width / 2), con.Pin.Y), point2)
					InitializeShape(wire, UnitLayerName)

					wire.Refresh()
					If sysShapeDic.ContainsKey(mainItem) Then

						Dim p_list As New List(Of SdoPoint)
						p_list.Add(point2)
						' The wire enters the unit 5 left of its pin, on the edge at Pin.Y +
						' Height / 2. It bends 35 units past that edge, so the run to point2
						' clears the shape.
						Dim unitPos As SdoPoint = New SdoPoint(sysShapeDic(mainItem).Pin.X - 5, sysShapeDic(mainItem).Pin.Y + (sysShapeDic(mainItem).Height / 2))
						Dim bendPos As SdoPoint = New SdoPoint(point2.X, unitPos.Y + 35)
						Dim endPos As SdoPoint = New SdoPoint(unitPos.X, bendPos.Y)
						p_list.Add(bendPos)
						p_list.Add(endPos)
						p_list.Add(unitPos)

						Dim pl As SdoPolylineShape = page.Shapes.AddPolyline()
						For i As Integer = 0 To p_list.Count - 1
							pl.Vertexes.Add(p_list(i))
						Next
						InitializeShape(pl, UnitLayerName)
						pl.Refresh()

						AddMarkForPowerSupplyWiring(pl, WireTypeKeys.二本, UnitLayerName)

						'U3U4テキスト追加
						Dim percentText3 As SdoTextShape
						percentText3 = page.Shapes.AddText(0, 0, U3U4Str)
						InitializeShape(percentText3, UnitLayerName)
						percentText3.PinType = SdoShapePinTypes.CenterTop
						percentText3.TextFontName = _textFontName
						percentText3.TextFontHeight = 15
						percentText3.Refresh()
						percentText3.Pin = New SdoPoint(point2.X, (sysShapeDic(mainItem).Pin.Y - 56) + percentText3.Height)
						percentText3.Refresh()
						_u3u4ExistFlag = True
					End If
				End If
			End If

		Else

			' An outdoor unit that is not a group head gets no lines here, but _u3u4ExistFlag is
			' still set at the end of this branch.
			If mainItem.ObjectType = ObjectTypeKeys.室外機 Then

				If isLC Then

				Else

				End If

			Else

				' A follower chains its wire from the previous node's shape instead of from the
				' controller.
				If groupFollowVent AndAlso beforNode IsNot Nothing Then
					' 通常時(新フロー)
					If sysShapeDic.ContainsKey(mainItem) Then
						Dim p_list As New List(Of SdoPoint)
						Dim beforPos As SdoPoint = sysShapeDic(beforNode).Pin
						Dim bp As SdoPoint = New SdoPoint(beforPos.X - 5, beforPos.Y + (sysShapeDic(beforNode).Height / 2))
						' bp and cp are the connection points 5 left of each pin on the shape
						' edge. mp offsets 35 in X from bp and 35 in Y from cp.
						Dim cp As SdoPoint = New SdoPoint(sysShapeDic(mainItem).Pin.X - 5, sysShapeDic(mainItem).Pin.Y + (sysShapeDic(mainItem).Height / 2))
						p_list.Add(bp)
						Dim mp As SdoPoint = New SdoPoint(bp.X + 35, cp.Y + 35)
						Dim end_mp As SdoPoint = New SdoPoint(cp.X, mp.Y)

						' When both pins share a Y, one polyline on the current page joins the two
						' units.
						If sysShapeDic(mainItem).Pin.IdenticalY(beforPos.Y) Then

							p_list.Add(mp)
							p_list.Add(end_mp)
							p_list.Add(cp)

							Dim pl As SdoPolylineShape = page.Shapes.AddPolyline()
							For i As Integer = 0 To p_list.Count - 1
								pl.Vertexes.Add(p_list(i))
							Next
							InitializeShape(pl, UnitLayerName)
							pl.Refresh()

							AddMarkForPowerSupplyWiring(pl, WireTypeKeys.二本, UnitLayerName)

							'U3U4テキスト追加
							Dim percentText3 As SdoTextShape
							percentText3 = page.Shapes.AddText(0, 0, U3U4Str)
							InitializeShape(percentText3, UnitLayerName)
							percentText3.PinType = SdoShapePinTypes.CenterTop
							percentText3.TextFontName = _textFontName
							percentText3.TextFontHeight = 15
							percentText3.Refresh()
							percentText3.Pin = New SdoPoint((mp.X + cp.X) / 2, mp.Y + percentText3.Height)
							percentText3.Refresh()
						Else

							' When the pins differ in Y, the link is drawn as two labelled ends
							' joined by the same label. Each such break takes the next label from
							' alpha and advances _u3u4Jump, so labels do not repeat within the
							' run.
							Dim warning_text As String = alpha(_u3u4Jump)
							_u3u4Jump += 1

							p_list.Clear()
							' The incoming end on this page is a stub starting 100 units left of
							' end_mp, then running to cp.
							Dim sp As SdoPoint = New SdoPoint(end_mp.X - 100, end_mp.Y)
							p_list.Add(sp)
							p_list.Add(end_mp)
							p_list.Add(cp)

							Dim pl As SdoPolylineShape = page.Shapes.AddPolyline()
							For i As Integer = 0 To p_list.Count - 1
								pl.Vertexes.Add(p_list(i))
							Next
							InitializeShape(pl, UnitLayerName)
							pl.Refresh()

							AddMarkForPowerSupplyWiring(pl, WireTypeKeys.二本, UnitLayerName)

							'U3U4テキスト追加
							Dim percentText3 As SdoTextShape
							percentText3 = page.Shapes.AddText(0, 0, U3U4Str)
							InitializeShape(percentText3, UnitLayerName)
							percentText3.PinType = SdoShapePinTypes.CenterTop
							percentText3.TextFontName = _textFontName
							percentText3.TextFontHeight = 15
							percentText3.Refresh()
							percentText3.Pin = New SdoPoint((sp.X + end_mp.X) / 2, end_mp.Y + percentText3.Height)
							percentText3.Refresh()

							'水平にならないので波線にしてみる
							AddWavyLine(page, sp, False, UnitLayerName)
							Dim fromText As SdoTextShape = page.Shapes.AddText(0, 0, warning_text)
							InitializeShape(fromText, UnitLayerName)
							fromText.PinType = SdoShapePinTypes.RightBottom
							fromText.TextFontName = _textFontName
							fromText.TextFontHeight = 15
							fromText.Refresh()
							fromText.Pin = New SdoPoint(sp.X - 10, end_mp.Y)
							fromText.Refresh()

							' The outgoing end is rebuilt from bp on the previous node's page: 35
							' down from bp, then 50 to the right, ending in a wavy end and the
							' same label 10 units to its right.
							mp.Y = bp.Y + 35

							end_mp = New SdoPoint(mp.X + 50, mp.Y)

							p_list.Add(mp)
							p_list.Add(end_mp)

							Dim page2 As SdoPage = sysShapeDic(beforNode).OwnerCollection.Page
							'前の機器のシェイプがあるページとここまでの配線情報Listを取得
							wire = page2.Shapes.AddLine(bp, mp)
							InitializeShape(wire, UnitLayerName)
							wire.Refresh()
							wire = page2.Shapes.AddLine(mp, end_mp)
							InitializeShape(wire, UnitLayerName)
							wire.Refresh()
							AddMarkForPowerSupplyWiring(wire, WireTypeKeys.二本, UnitLayerName)

							AddWavyLine(page2, end_mp, True, UnitLayerName)

							Dim percentText2prev As SdoTextShape = page2.Shapes.AddText(0, 0, warning_text)
							InitializeShape(percentText2prev, UnitLayerName)
							percentText2prev.PinType = SdoShapePinTypes.LeftBottom
							percentText2prev.TextFontName = _textFontName
							percentText2prev.TextFontHeight = 15
							percentText2prev.Refresh()
							percentText2prev.Pin = New SdoPoint(end_mp.X + 10, end_mp.Y)
							percentText2prev.Refresh()

						End If

					End If
				ElseIf groupFollowVent OrElse line2 Then
					' リニューアル(現行)はカバーとレイキャスティングの場所が離れているので別の線で通信線を表現する
					If sysShapeDic.ContainsKey(mainItem) Then
						' Link data for the system decides which other tubing systems appear in
						' the list below the stub.
						Dim kv_ls As List(Of KeyValuePair(Of Integer, CentralControl.CADTCCLinkType)) = CentralControl.GetCADTCCLinkData(sys.Key, False)
						If kv_ls.Count = 0 Then
							' A heat-exchange unit that has no links under the system key falls
							' back to the ventilator with the same key. That ventilator must not
							' be a follower and must have a controller.
							If mainItem.ObjectType = ObjectTypeKeys.全熱交換ユニット Then
								'全熱SKYの場合は本体のKeyでTCC有無を決めきれない
								Dim vents As Ventilators = sys.Ventilators
								For Each v As Ventilator In vents
									If v.Key = mainItem.Key Then
										If v.GroupControl <> GroupControlStats.Follwer Then
											Dim find_key As String = CStr(v.Key)
											If CentralControl.ExistsController(find_key, True, False, Nothing) Then
												kv_ls = CentralControl.GetCADTCCLinkDataVentilator(v.Key)
												Exit For
											End If
										End If
									End If
								Next
							End If
						End If

						Dim ret_text As List(Of String) = New List(Of String)
						Dim ovs As TubingSystems = sys.OwnerCollection
						Dim oUnits As TubingSystem = ovs.ItemOfText("Ventilators")
						Dim oERV As TubingSystem = ovs.ItemOfText("ERV")

						Dim typ As CentralControl.CADTCCLinkType

						' Only TubingSystem-type links whose key exists in the owning collection
						' are listed, and the system itself is skipped.
						For Each ls As KeyValuePair(Of Integer, CentralControl.CADTCCLinkType) In kv_ls
							typ = ls.Value
							If typ = CentralControl.CADTCCLinkType.TubingSystem Then
								If ovs.Contains(ls.Key) Then
									If sys.Key <> ls.Key Then
										ret_text.Add(ovs(ls.Key).Text)
									End If
								End If
							End If
						Next

						Dim p_list As List(Of SdoPoint) = New List(Of SdoPoint)
						' Worked shape: with bp.Y = 1000, bp1 and bp2 are at Y 1035 (bp2 80 units
						' left), and bp3 ends at 1035 - 350 + 80 = 765.
						Dim bp As SdoPoint = New SdoPoint(sysShapeDic(mainItem).Pin.X - 5, sysShapeDic(mainItem).Pin.Y + (sysShapeDic(mainItem).Height / 2))
						Dim bp1 As SdoPoint = New SdoPoint(bp.X, bp.Y + 35)
						Dim bp2 As SdoPoint = New SdoPoint(bp.X - 80, bp1.Y)
						Dim bp3 As SdoPoint = New SdoPoint(bp2.X, bp2.Y - 350)
						Dim term_point As SdoPoint = New SdoPoint(bp2.X, sysShapeDic(mainItem).Pin.Y - 56)


						Dim pl As SdoPolylineShape = page.Shapes.AddPolyline()
						p_list.Add(bp)
						p_list.Add(bp1)
						p_list.Add(bp2)

						bp3.Y += 80
						p_list.Add(bp3)

						For i As Integer = 0 To p_list.Count - 1
							pl.Vertexes.Add(p_list(i))
						Next
						InitializeShape(pl, UnitLayerName)
						pl.Refresh()
						AddMarkForPowerSupplyWiring(pl, WireTypeKeys.二本, UnitLayerName)

						' The label anchor is 30 units left of the vertical run, midway along it.
						' With the numbers above that is Y 900.
						term_point = New SdoPoint(bp2.X - 30, bp2.Y + ((bp3.Y - bp2.Y) / 2))
						' With no other linked systems, the polyline receives a second wiring
						' mark.
						If ret_text.Count <= 0 Then
							AddMarkForPowerSupplyWiring(pl, WireTypeKeys.二本, UnitLayerName)
						End If

						'U3U4テキスト追加
						Dim percentText3 As SdoTextShape
						percentText3 = page.Shapes.AddText(0, 0, U3U4Str)
						InitializeShape(percentText3, UnitLayerName)
						percentText3.PinType = SdoShapePinTypes.CenterTop
						percentText3.TextFontName = _textFontName
						percentText3.TextFontHeight = 15
						percentText3.Refresh()
						percentText3.Pin = New SdoPoint(term_point.X, term_point.Y + percentText3.Height)
						percentText3.Refresh()

						' The vertical run ends in a horizontal wavy line at bp3. The heading text
						' is pinned 10 units off that point.
						AddWavyLineHorizon(page, bp3, UnitLayerName, False)

						Dim text As String = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0114F0019")
						If line2 Then
							text &= MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0114F0020")
						End If
						Dim percentText4 As SdoTextShape = page.Shapes.AddText(0, 0, text)
						InitializeShape(percentText4, UnitLayerName)
						percentText4.TextHAligin = SdoTextHAlignTypes.左揃え
						percentText4.PinType = SdoShapePinTypes.LeftTop
						percentText4.TextFontName = _textFontName
						percentText4.TextFontHeight = 15
						percentText4.Refresh()
						percentText4.Pin = New SdoPoint(bp3.X, bp3.Y - 10)

						Dim idx As Integer = 0
						' Entries are written from the last to the first. Each row sits a further
						' 15 × 1.5 = 22.5 units from the heading pin, so the first row is at 22.5
						' and the second at 45.
						For i As Integer = 1 To ret_text.Count
							Dim idx2 As Integer = ret_text.Count - i
							Dim s As String = ret_text(idx2)
							Dim sp As SdoPoint = New SdoPoint(percentText4.Pin.X, percentText4.Pin.Y - ((idx + 1) * 15 * 1.5))
							Dim percentText5 As SdoTextShape = page.Shapes.AddText(sp.X, sp.Y, s)
							InitializeShape(percentText5, UnitLayerName)
							percentText5.TextHAligin = SdoTextHAlignTypes.左揃え
							percentText5.PinType = SdoShapePinTypes.LeftTop
							percentText5.TextFontName = _textFontName
							percentText5.TextFontHeight = 15
							' Above seven entries, the sixth row shows the total count and an
							' ellipsis, and the seventh row shows ret_text(0), after which the
							' loop stops. With 10 entries, the rows are entries 10 to 6, then the
							' total line, then entry 1.
							Dim view_max As Integer = 7
							If ret_text.Count > view_max Then
								If idx = view_max - 1 Then
									percentText5.Text = ret_text(0)
									percentText5.Refresh()
									Exit For
								ElseIf idx = view_max - 2 Then
									Dim add_text_5 As String = ""
									add_text_5 = "(Total " & ret_text.Count.ToString & " system connected) "
									add_text_5 &= "︙"
									percentText5.Text = add_text_5
								End If
							End If
							percentText5.Refresh()
							idx += 1


						Next
					End If
				End If

			End If
			' The flag is set for every non-group-head call that reaches this point, whether or
			' not a line was drawn.
			_u3u4ExistFlag = True

		End If
	End Sub

End Class
