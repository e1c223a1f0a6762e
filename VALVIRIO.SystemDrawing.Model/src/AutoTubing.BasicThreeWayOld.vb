' Lays out tubing from one outdoor unit to indoor units arranged in horizontal rows, grouping runs
' of eligible units under multi-port flow selectors when the Multiport setting is on. The routine
' first sorts units into rows by pin Y (top first) and by X within a row. It then refuses layouts
' whose rows are too close, too near the canvas top, or straddle the outdoor unit in the checked
' case, and only after that draws. Drawing runs from the outdoor unit to a riser, usually left of
' the units, then row by row: each row's drops meet a return line that loops right, passes below
' the row and comes back left to feed the next row. Units dropped individually are finally handed
' to SetSingleFlowSelector, and RmcTagItem is a small tag holder for remote-controller items.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Linq
Imports Belnedex.DrawingObjects
Imports System.Windows.Forms
Imports MultiLanguageUtility

Partial Public Class AutoTubing



	'''<summary>
	''' 配管支管の幅
	'''</summary>
	'''<remarks></remarks>
	Protected Const _branchWidth As Double = 40.0R

	'''<summary>
	''' 配管幅(30...小)
	'''</summary>
	'''<remarks></remarks>
	Protected Const _returnOffset3 As Double = 30.0R

	'''<summary>
	''' 配管幅(50...小)
	'''</summary>
	'''<remarks></remarks>
	Protected Const _returnOffset5 As Double = 50.0R

	'''<summary>
	''' 配管幅(60...中)
	'''</summary>
	'''<remarks></remarks>
	Protected Const _returnOffset6 As Double = 60.0R

	'''<summary>
	''' 配管幅(100...大)
	'''</summary>
	'''<remarks></remarks>
	Protected Const _returnOffset10 As Double = 100.0R


	''' <summary>
	''' none = 0 stands for no position; the eight other members are the four sides and four
	''' corners.
	''' </summary>
	Protected Enum IndoorUnitPositionKeys
		none = 0
		上 = 1
		下 = 2
		左 = 3
		右 = 4
		左上 = 5
		右上 = 6
		左下 = 7
		右下 = 8
	End Enum

	''' <summary>
	''' 基本配管の区分
	''' </summary>
	''' <remarks></remarks>
	Protected Enum AutoTubingMode
		Basic = 0
		[Twin] = 1
		[Triple] = 2
		[DoubleTwin] = 3
		EcoIce = 4
		SuperWMultiIce = 5
		GHPTwin = 6
		GHPDualTwin = 7
		SingleAce = 8
		HighEfficiency = 9
		GeneralAirConditionar = 10
		Simple = 11
	End Enum

	''' <summary>
	''' FS関連オブジェクトポートコード定数
	''' </summary>
	''' <remarks></remarks>
	Protected Enum FsPortCounts
		''' <summary>
		''' Each member's value equals the port count in its name, e.g. Multi6Port = 6, and SingleFs
		''' is 1.
		''' </summary>
		none = 0
		SingleFs = 1
		[Multi4Port] = 4
		[Multi6Port] = 6
		[Multi8Port] = 8
		[Multi12Port] = 12
	End Enum

	''' <summary>
	''' 室外機の位置区別キー
	''' </summary>
	''' <remarks></remarks>
	Protected Enum OutdoorUnitPositionKeys
		''' <summary>
		''' The tens digit gives the vertical band (10, 20, 30, 50, 60) and the units digit 1 to 6
		''' gives the horizontal place, so a combined key is their sum, e.g. 上端右外 = 20 + 6 = 26;
		''' 特殊囲み stands apart at 99.
		''' </summary>
		none = 0

		左外 = 1
		左端 = 2
		左内 = 3
		右内 = 4
		右端 = 5
		右外 = 6

		上外 = 10

		上外左外 = 11
		上外左端 = 12
		上外左内 = 13
		上外右内 = 14
		上外右端 = 15
		上外右外 = 16

		上端 = 20

		上端左外 = 21
		上端左端 = 22
		上端左内 = 23
		上端右内 = 24
		上端右端 = 25
		上端右外 = 26

		内側 = 30

		内側左外 = 31
		内側左端 = 32
		内側左内 = 33
		内側右内 = 34
		内側右端 = 35
		内側右外 = 36

		下端 = 50

		下端左外 = 51
		下端左端 = 52
		下端左内 = 53
		下端右内 = 54
		下端右端 = 55
		下端右外 = 56

		下外 = 60

		下外左外 = 61
		下外左端 = 62
		下外左内 = 63
		下外右内 = 64
		下外右端 = 65
		下外右外 = 66

		特殊囲み = 99


	End Enum

	''' <summary>
	''' 室内機Ａ系統自動配管（高効率）
	''' </summary>
	''' <param name="ouShape">開始点となる室外機</param>
	''' <param name="iuShapes">施工対象のIuのリスト</param>
	''' <returns>成否</returns>
	''' <remarks></remarks>
	Private Function BasicAutoTubing_3Way_OLD(ByVal ouShape As SdoImageShape, ByVal iuShapes As List(Of SdoImageShape)) As Boolean
		' Stays False on every refused layout and becomes True only after the whole drawing pass
		' has run.
		Dim b_ret As Boolean = False

		'部屋ごと（左右）に別れた親機の座標をリストに入れる
		Dim yShapeList As New List(Of Double)
		For Each iuShape As SdoImageShape In iuShapes

			' Pins are compared with exact Double equality, so two units whose Y differs by any
			' fraction form separate rows.
			If yShapeList.Contains(iuShape.Pin.Y) = False Then
				yShapeList.Add(iuShape.Pin.Y)
			End If
		Next

		' Sorting then reversing gives descending Y, so index 0 is the top row and the last index
		' the bottom row.
		yShapeList.Sort()
		yShapeList.Reverse()

		'X軸に関しては子機を昇順でリストに入れる
		Dim yShapes As New SortedDictionary(Of Double, SortedDictionary(Of Double, SdoImageShape))
		For Each tempY As Double In yShapeList
			Dim xShapes As New SortedDictionary(Of Double, SdoImageShape)
			For Each iuShape As SdoImageShape In iuShapes
				If tempY = iuShape.Pin.Y Then
					' Keyed by X so each row iterates left to right; two units sharing both X and
					' Y make Add throw an ArgumentException.
					xShapes.Add(iuShape.Pin.X, iuShape)
				End If
			Next
			yShapes.Add(tempY, xShapes)

		Next

		Dim IsWfs As Boolean = False
		' The returned key later decides how far the return lines are widened left and right.
		Dim positionKey As OutdoorUnitPositionKeys = CheckTubingPattern(True, IsWfs, True)

		For i As Integer = 0 To yShapeList.Count - 1
			If IsWfs = True Then
				' The layout is refused when the outdoor unit sits exactly 200 above a row and its
				' X lies between that row's leftmost and rightmost units, which First and Last of
				' the sorted row give.
				If ouShape.Pin.IdenticalY(yShapeList(i) + 200) Then
					Dim firstPair = yShapes(yShapeList(i)).First
					If firstPair.Value.Pin.X <= ouShape.Pin.X Then
						Dim lastPair = yShapes(yShapeList(i)).Last
						If lastPair.Value.Pin.X >= ouShape.Pin.X Then
							'FS Unit使用の場合、シングルアセ交互運転は不適な配管状態
							If _ts.UseFsUnit = UseFsUnits.Multiport Then
								MessageBox.Show(ResourceUtility.GetInstance.GetString("D0055M0006"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
							End If
							Return b_ret
						End If
					End If
				End If
			End If
		Next



		For i As Integer = 0 To yShapeList.Count - 2
			' Neighbouring rows are compared after rounding, so they must be at least 400 apart:
			' rows at 1200 and 850 differ by 350 and are refused, while 1200 and 800 pass.
			If ConvertValue.Round(yShapeList(i), 0) - ConvertValue.Round(yShapeList(i + 1), 0) < 400.0# Then
				'流量SFは接続不能
				If _ts.UseFsUnit = UseFsUnits.Multiport Then
					MessageBox.Show(ResourceUtility.GetInstance.GetString("D0055M0007"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				End If
				Return b_ret
			End If
		Next

		' The top row must sit at least 200 from the canvas limit. With 10 blocks the limit
		' is 2000, so a row at 1850 is refused. An empty iuShapes list makes First throw here.
		If _ts.CanvasBlockCount_Y * 200 - ConvertValue.Round(yShapeList.First, 0) < 200 Then
			If _ts.UseFsUnit = UseFsUnits.Multiport Then
				MessageBox.Show(ResourceUtility.GetInstance.GetString("D0055M0008"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End If
			Return b_ret
		End If

		' Reached only after every check has passed, so an early False return never calls it.
		_ts.ClearTubingObjects(False)
		Dim maxX As Double = _iuRangeRect.Right
		If IsWfs Then
			maxX = Math.Max(maxX, Me._ouRangeRect.Right)
		End If
		maxX = Math.Max(maxX, _ouRangeRect.Right)

		Dim minX As Double = _iuRangeRect.Left

		' Example: indoor range 400 to 1600 with the outdoor range ending at 1800 and a 上外 key
		' gives maxX 1900 and minX 340.
		Select Case positionKey	'室外機〜室内機の間が外の場合は一番右の外が最大範囲
			Case OutdoorUnitPositionKeys.上外左外,
				 OutdoorUnitPositionKeys.上外左端,
				 OutdoorUnitPositionKeys.上外左内,
				 OutdoorUnitPositionKeys.上外右内,
				 OutdoorUnitPositionKeys.上外右端,
				 OutdoorUnitPositionKeys.上外右外,
				 OutdoorUnitPositionKeys.上端左外,
				 OutdoorUnitPositionKeys.上端左端,
				 OutdoorUnitPositionKeys.上端左内,
				 OutdoorUnitPositionKeys.上端右内,
				 OutdoorUnitPositionKeys.上端右端
				maxX += Me._returnOffset10
				minX -= Me._returnOffset6
			Case OutdoorUnitPositionKeys.内側左外,
				 OutdoorUnitPositionKeys.内側左端,
				 OutdoorUnitPositionKeys.内側左内,
				 OutdoorUnitPositionKeys.内側右内,
				 OutdoorUnitPositionKeys.内側右端,
				 OutdoorUnitPositionKeys.下端左外,
				 OutdoorUnitPositionKeys.下端左端,
				 OutdoorUnitPositionKeys.下端左内,
				 OutdoorUnitPositionKeys.下端右内,
				 OutdoorUnitPositionKeys.下端右端,
				 OutdoorUnitPositionKeys.下端右外,
				 OutdoorUnitPositionKeys.下外左外,
				 OutdoorUnitPositionKeys.下外左端,
				 OutdoorUnitPositionKeys.下外左内,
				 OutdoorUnitPositionKeys.下外右内,
				 OutdoorUnitPositionKeys.下外右端,
				 OutdoorUnitPositionKeys.下外右外
				maxX += Me._returnOffset10
				minX -= Me._returnOffset5

			Case OutdoorUnitPositionKeys.上端右外,
				 OutdoorUnitPositionKeys.内側右外
				maxX = Me._ouRangeRect.Right + Me._returnOffset10
				minX -= Me._returnOffset5
				IsWfs = True
			Case Else
		End Select

		'FSが作図限界Grid内に入っているか確認し、配管経路座標を取得
		maxX = Math.Min(maxX, _ts.CanvasBlockCount_X * 200 - Me._returnOffset3)
		minX = Math.Max(minX, Me._returnOffset3)

		Dim maxGridY As Double = _ts.CanvasBlockCount_Y * 200

		Dim leftShape1 As SdoImageShape = Nothing
		Dim rightShape1 As SdoImageShape = Nothing
		Dim leftShape2 As SdoImageShape = Nothing
		Dim rightShape2 As SdoImageShape = Nothing
		'上と下の室内機描画座標を取得
		For Each iuShape As SdoImageShape In iuShapes
			' Exact Y equality picks out the top and bottom rows; with a single row both pairs end
			' up on the same units.
			If iuShape.Pin.Y = yShapeList(0) Then
				If rightShape1 Is Nothing Then
					rightShape1 = iuShape

				Else
					If iuShape.Pin.X > rightShape1.Pin.X Then
						rightShape1 = iuShape
					End If
				End If
				If leftShape1 Is Nothing Then
					leftShape1 = iuShape
				Else
					If iuShape.Pin.X < leftShape1.Pin.X Then
						leftShape1 = iuShape
					End If
				End If
			End If

			If iuShape.Pin.Y = yShapeList(yShapeList.Count - 1) Then
				If rightShape2 Is Nothing Then
					rightShape2 = iuShape
				Else
					If iuShape.Pin.X > rightShape2.Pin.X Then
						rightShape2 = iuShape
					End If
				End If
				If leftShape2 Is Nothing Then
					leftShape2 = iuShape
				Else
					If iuShape.Pin.X < leftShape2.Pin.X Then
						leftShape2 = iuShape
					End If
				End If
			End If
		Next


		Dim ouIsSide As Boolean = False
		'室外機座標を取得
		Dim ouPt As SdoPoint = ouShape.Pin
		' With IsWfs set and the outdoor unit off every row Y, first decide whether it sits beside
		' a lower row, otherwise snap its Y onto a row.
		If IsWfs = True AndAlso yShapeList.Contains(ouPt.Y) = False Then
			If ouShape.Pin.ToRoundY <= Me._iuRangeRect.Top Then

				' Because the list is descending, the first yp below the outdoor unit is the
				' nearest lower row; only that row is searched for a unit with the same X, and the
				' outer Exit For stops after it.
				For Each yp As Double In yShapeList
					If yp < ouPt.Y Then
						For Each k2 As KeyValuePair(Of Double, SdoImageShape) In yShapes(yp)
							If k2.Value.Pin.IdenticalX(ouShape.Pin.X) Then
								ouIsSide = True
								Exit For
							End If
						Next
						Exit For
					End If
				Next
			End If


			If ouIsSide = False Then
				' Steps down by 200 until a row Y is hit: from 1400 with rows 1200 and 800 it
				' stops at 1200, but from 1300 it passes 1100, 900 and 700, falls below the bottom
				' row and is reset to the unit's own Y.
				Do While yShapeList.Contains(ouPt.Y) = False
					ouPt.Y -= 200
					If yShapeList.Last > ouPt.Y OrElse yShapeList.First < ouPt.Y Then
						ouPt.Y = ouShape.Pin.Y
						Exit Do
					End If
				Loop
			End If
		End If

		' The connection leg runs 70 below the chosen Y, e.g. 1130 for a row at 1200.
		ouPt.Y += -70

		'室外機と一番上の室内機を分岐盒で結ぶ
		ConnectVertices(ouShape.Pin, ouPt)

		Dim ouConnectPoint As SdoPoint

		If positionKey = OutdoorUnitPositionKeys.上外左外 Then
			ouConnectPoint = ouPt
			ouConnectPoint.X = Math.Max(ouConnectPoint.X, 0)
		Else
			' Other keys move the leg to 60 left of the indoor range, floored at 0: a range
			' starting at 40 gives X 0 rather than -20.
			ouConnectPoint = New SdoPoint(Me._iuRangeRect.Left - Me._returnOffset6, ouPt.Y)
			ouConnectPoint.X = Math.Max(ouConnectPoint.X, 0)
		End If

		ConnectVertices(ouPt, ouConnectPoint)
		' Rises to 200 above the indoor range top but stops 40 below the canvas top: a top of 1800
		' on a 10-block canvas gives 1960 instead of 2000.
		Dim ouTopConnectPoint As New SdoPoint(ouConnectPoint.X, Me._iuRangeRect.Top + 200)
		ouTopConnectPoint.Y = Math.Min(ouTopConnectPoint.Y, maxGridY - _branchWidth)
		ConnectVertices(ouConnectPoint, ouTopConnectPoint)
		' Holds the end of the previous row's return loop; until a non-bottom row sets it, it
		' equals New SdoPoint(), which the bottom-row branch tests.
		Dim tempPt As SdoPoint = Nothing
		Dim _AddedShapes As New List(Of SdoImageShape)

		For Each tempY As Double In yShapeList

			' With a single row both flags are True, so that row takes the bottom-row branch and
			' draws no return loop.
			Dim isTopY As Boolean = yShapeList(0).Equals(tempY)
			Dim isButtomY As Boolean = yShapeList(yShapeList.Count - 1).Equals(tempY)

			Dim IUInfoList As New SortedList(Of Double, IndoorUnit)

			' Once a row below the outdoor unit is reached, a detour leads from the last loop end
			' to maxX, to 100 below the unit, back to minX and down 40; clearing the flag keeps it
			' to one detour.
			If ouIsSide = True AndAlso tempY < ouShape.Pin.ToRoundY Then
				Dim ouN As New SdoPoint(maxX, tempPt.Y)
				ConnectVertices(tempPt, ouN)
				Dim ouN2 As New SdoPoint(ouN.X, ouShape.Pin.Y - Me._returnOffset10)
				ConnectVertices(ouN, ouN2)
				Dim ouN3 As New SdoPoint(minX, ouN2.Y)
				ConnectVertices(ouN2, ouN3)
				Dim ouN4 As New SdoPoint(ouN3.X, ouN3.Y - Me._branchWidth)
				ConnectVertices(ouN3, ouN4)

				tempPt = ouN4
				ouIsSide = False
			End If

			Dim returnYposition As Double = 0
			If isTopY Then
				returnYposition = tempY + Me._returnOffset10 + 200
			Else
				returnYposition = tempPt.Y
			End If
			returnYposition = Math.Min(returnYposition, maxGridY - _branchWidth)

			' Used as a Y value: the return loop passes 100 below the current row, e.g. 1100 for a
			' row at 1200.
			Dim returnXposition As Double = tempY - Me._returnOffset10

			Dim currentShapePoint As New SdoPoint

			For Each kv2 As KeyValuePair(Of Double, SdoImageShape) In yShapes(tempY)
				Dim isCapacityLimitOK As Boolean = False
				Dim yikSel As IndoorUnit = TryCast(kv2.Value.Tag, IndoorUnit)
				If yikSel IsNot Nothing Then
					'キャパシティ制限モデルなら3方、4方、6方、8方SWFS対象にセット
					If _ts.UseFsUnit = UseFsUnits.Multiport Then
						' SFJ-xx012（xx=8, 10, 12）
						If yikSel.Master(False).CapacityCode < Me._maxCapacityCode6Port OrElse yikSel.Master(False).CapacityCode < Me._maxCapacityCode4Port Then
							isCapacityLimitOK = True
						End If
					End If
				End If

				If isCapacityLimitOK Then
					IUInfoList.Add(kv2.Key, yikSel)

				End If

				' A pending group is flushed at the row's last unit, on reaching six, or when an
				' ineligible unit interrupts it, so a group never exceeds six and never spans an
				' ineligible unit.
				If kv2.Equals(yShapes(tempY).Last) OrElse IUInfoList.Count = 6 OrElse isCapacityLimitOK = False Then
					Select Case IUInfoList.Count
						' Up to three grouped units each get their own drop and are queued for
						' SetSingleFlowSelector; an empty list draws nothing.
						Case Is <= 3
							For Each iuinfo As KeyValuePair(Of Double, IndoorUnit) In IUInfoList
								currentShapePoint = New SdoPoint(iuinfo.Value.Shape.Pin.X, returnYposition)
								ConnectVertices(iuinfo.Value.Shape.Pin, currentShapePoint)
								_AddedShapes.Add(iuinfo.Value.Shape)
							Next
						' Four units share a 4-port selector placed at the first unit's X, 200
						' above the row; its first function point is led 30 left and then
						' vertically to the return line.
						Case 4
							Dim info As KeyValuePair(Of Double, IndoorUnit) = IUInfoList.First
							Dim connectionPt As New SdoPoint(info.Key, tempY + 200)
							Dim sel As FlowSelector = Nothing
							Dim ss As SdoShape = Nothing
							SetFlowSelector(connectionPt, sel, ss, UseFsUnits.Multiport, FsPortCounts.Multi4Port, True)
							FlowSelectorAutoTubing_Vertical(sel, IUInfoList)
							Dim t1 As SdoPoint = ss.FunctionPoints.First.Location.ToRoundPoint
							Dim t2 As New SdoPoint(t1.X - _returnOffset3, t1.Y)
							ConnectVertices(t1, t2)
							Dim t0 As New SdoPoint(t2.X, returnYposition)
							ConnectVertices(t2, t0)
							currentShapePoint = New SdoPoint(t2.X, returnYposition)
						' With five units the rightmost is dropped on its own and removed, and the
						' remaining four go to the 4-port selector; currentShapePoint stays on
						' that rightmost drop.
						Case 5
							Dim info As KeyValuePair(Of Double, IndoorUnit) = IUInfoList.First
							Dim connectionPt As New SdoPoint(info.Key, tempY + 200)
							Dim sel As FlowSelector = Nothing
							Dim ss As SdoShape = Nothing
							SetFlowSelector(connectionPt, sel, ss, UseFsUnits.Multiport, FsPortCounts.Multi4Port, True)

							If IUInfoList.Count = 5 Then
								info = IUInfoList.Last
								ConnectVertices(info.Value.Shape.Pin, New SdoPoint(info.Value.Shape.Pin.X, returnYposition))
								_AddedShapes.Add(IUInfoList.Last.Value.Shape)
								currentShapePoint = New SdoPoint(IUInfoList.Last.Value.Shape.Pin.X, returnYposition)
								IUInfoList.Remove(IUInfoList.Last.Key)
							End If

							FlowSelectorAutoTubing_Vertical(sel, IUInfoList)
							Dim t1 As SdoPoint = ss.FunctionPoints.First.Location.ToRoundPoint
							Dim t2 As New SdoPoint(t1.X - _returnOffset3, t1.Y)
							ConnectVertices(t1, t2)
							Dim t0 As New SdoPoint(t2.X, returnYposition)
							ConnectVertices(t2, t0)
						Case 6
							Dim info As KeyValuePair(Of Double, IndoorUnit) = IUInfoList.First
							' The 6-port selector sits 30 right of the first unit and is then
							' wired like the 4-port case.
							Dim connectionPt As New SdoPoint(info.Key + Me._returnOffset3, tempY + 200)
							Dim sel As FlowSelector = Nothing
							Dim ss As SdoShape = Nothing
							SetFlowSelector(connectionPt, sel, ss, UseFsUnits.Multiport, FsPortCounts.Multi6Port, True)
							FlowSelectorAutoTubing_Vertical(sel, IUInfoList)
							Dim t1 As SdoPoint = ss.FunctionPoints.First.Location.ToRoundPoint
							Dim t2 As New SdoPoint(t1.X - _returnOffset3, t1.Y)
							ConnectVertices(t1, t2)
							Dim t0 As New SdoPoint(t2.X, returnYposition)
							ConnectVertices(t2, t0)

							currentShapePoint = New SdoPoint(t2.X, returnYposition)
					End Select

					IUInfoList.Clear()
				End If


				' The pending group is flushed before this unit, so the unit's own drop follows it
				' in left-to-right order.
				If isCapacityLimitOK = False Then
					Dim l1 As New SdoPoint(yikSel.Shape.Pin.X, returnYposition)
					ConnectVertices(yikSel.Shape.Pin, New SdoPoint(yikSel.Shape.Pin.X, returnYposition))
					_AddedShapes.Add(yikSel.Shape)
					currentShapePoint = New SdoPoint(yikSel.Shape.Pin.X, returnYposition)
				End If

			Next

			' currentShapePoint holds the last drop drawn in the row, so the bottom row's line
			' ends at that leg; it starts from ouTopConnectPoint when no loop was drawn before, as
			' with one row.
			If isButtomY Then
				If tempPt.Equals(New SdoPoint()) Then
					ConnectVertices(ouTopConnectPoint, currentShapePoint)
				Else
					ConnectVertices(tempPt, currentShapePoint)
				End If
			Else
				' Example: rows at 1200 and 800 with minX 340 and maxX 1900: the line runs at 1500
				' to 1900, down to 1100, back to 340 and down to 1060, so the next row's drops
				' meet a line at 1060.
				Dim rPoint1 As New SdoPoint(maxX, returnYposition)
				If isTopY Then
					ConnectVertices(ouTopConnectPoint, rPoint1)
				Else
					ConnectVertices(New SdoPoint(minX, returnYposition), rPoint1)
				End If
				Dim rPoint2 As New SdoPoint(rPoint1.X, returnXposition)
				ConnectVertices(rPoint1, rPoint2)
				Dim rPoint3 As New SdoPoint(minX, returnXposition)
				ConnectVertices(rPoint2, rPoint3)
				Dim rPoint4 As New SdoPoint(rPoint3.X, rPoint3.Y - _branchWidth)
				ConnectVertices(rPoint3, rPoint4)


				tempPt = rPoint4
			End If

		Next

		' Units placed under a selector are not in this list, so only individually dropped units
		' are passed on.
		If _AddedShapes.Count > 0 Then
			Me.SetSingleFlowSelector(_AddedShapes)
		End If
		b_ret = True

		Return b_ret

	End Function

End Class

''' <summary>
''' RMCの管理用　タグに格納された情報を管理する
''' </summary>
''' <remarks></remarks>
Public Class RmcTagItem
	''' <summary>
	''' 所属するユニット
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property OwnerUnit As Object	' Of IndoorUnit, PwfcData, OutdoorUnit Or RemoteTemp
	''' <summary>
	''' RMC1台で操作する室内機器
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property InstdDiagramTag As InstDiagramViewOption


	''' <summary>
	''' OwnerUnit ends as the given owner, and the read-only InstdDiagramTag is fixed to
	''' RemoteController through its backing field, so it stays the same for every item.
	''' </summary>
	Public Sub New(owner As Object)
		OwnerUnit = Nothing
		_InstdDiagramTag = InstDiagramViewOption.RemoteController
		OwnerUnit = owner
	End Sub

End Class
