' Merges chains of straight power wires on one floor into single segments, and only when the
' system's SeparateFloorManualPowerWiringFlag is set. One pass over the floor's wires pairs each
' two-vertex wire with its sole outflow and sole inflow neighbour when their directions match.
' Pairs that share a wire are merged into groups. Each group is then collapsed: the first wire is
' stretched to the group's extreme points, and the rest lose their shapes and are removed from the
' system, with undo records kept in step. RefreshPowerWireInOuts then rebuilds the floor's wire
' connections.
Option Strict Off
Option Explicit On

Imports MELRERO.Common.Types
Imports OBDALIA.Su7.Common.Application
Imports System.Windows.Forms
Imports Belnedex.ExBook.EC
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystemConnection


	''' <summary>
	'''  切断していると判断したパワー線を修復する
	''' </summary>
	''' <param name="undo">Undoオブジェクト</param>
	''' <param name="flrWires">フロア内の全パワー線のコレクション</param>
	''' <param name="floorKey">フロアのユニークキー</param>
	''' <returns>True:修正済、False:修正対象なし</returns>
	''' <remarks></remarks>
	Private Function RepairPowerWire( _
			flrWires As IEnumerable, _
			ByVal floorKey As Integer, _
			Optional ByVal undo As SdoUndoBuffer = Nothing _
		) As Boolean

		Dim retBoo As Boolean

		retBoo = False

		' システムを切断したパワー線を修正する設定のチェック
		If _tubingSystem.SeparateFloorManualPowerWiringFlag = False Then
			' With the setting off, no wire is examined and False is returned.
			Return (retBoo)
		End If

		' マニュアル接続になっているパワー線の仮想線が直列に繋がっていれば接続

		Dim tmpCols As New List(Of List(Of PowerWire)) '修復を検討するパワー線のコレクション
		' Holds every wire already placed in a group, so the outer loop does not start a second
		' scan from it.
		Dim tmpCon As New List(Of PowerWire)	'判定済みのパワー線のコレクション


		' フロア内全てのパワー線からパワー線間の連続判定を行う
		For Each wire As PowerWire In flrWires

			If tmpCon.Contains(wire) Then
				Continue For
			End If
			' Wires without a shape, or whose shape is not a single two-vertex segment, are never
			' a starting point; they can still join a group only as a neighbour.
			If wire.Shape Is Nothing Then
				Continue For
			End If
			' 両端で線分になっている場合のみ対象にする
			If CType(wire.Shape, SdoShape).Vertexes.Count <> 2 Then
				Continue For
			End If

			' wireを始点とした連続するパワー線を作成する

			Dim tgtWires As New List(Of PowerWire)

			' The scanned wire is always index 0 of a new group, so it is the wire that survives
			' the collapse.
			tgtWires.Add(wire)

			' 流出があり、

			If wire.OutItems.Count = 1 Then

				' Only a single direct outflow is followed, one hop; longer chains are built when
				' later scans and the merge step join overlapping pairs.
				Dim oWire As PowerWire = TryCast(wire.OutItems.Item(0), PowerWire)

				If Not oWire Is Nothing Then
					If Not oWire.Shape Is Nothing Then

						' 流出するshapeが線分である場合
						If CType(oWire.Shape, SdoShape).Vertexes.Count = 2 Then

							' 始点、終点の座標を取り出す

							Dim p1 As SdoPoint
							Dim p2 As SdoPoint
							Dim p3 As SdoPoint
							Dim p4 As SdoPoint

							p1 = CType(wire.Shape, SdoShape).Vertexes.Item(0)
							p2 = CType(wire.Shape, SdoShape).Vertexes.Item(1)
							p3 = CType(oWire.Shape, SdoShape).Vertexes.Item(0)
							p4 = CType(oWire.Shape, SdoShape).Vertexes.Item(1)

							' 傾きを取得する

							Dim aB1 As Double : aB1 = 0
							Dim bXZero1 As Boolean : bXZero1 = False

							' X座標軸に平行か
							If p2.X - p1.X = 0 Then
								' p1(x,y)、p2(x,y)を通る線(直線)のy軸線上の切片の取得は不可
								' (切片 b = y1 - m(x1))
								bXZero1 = True
							Else
								' Slope as rise over run, e.g. (0,0)-(10,5) gives 0.5; a vertical
								' segment keeps 0 and is told apart by bXZero1.
								aB1 = (p2.Y - p1.Y) / (p2.X - p1.X)
							End If

							Dim aB2 As Double : aB2 = 0
							Dim bXZero2 As Boolean : bXZero2 = False

							' X座標軸に平行か
							If p4.X - p3.X = 0 Then
								' p1(x,y)、p2(x,y)を通る線(直線)のy軸線上の切片の取得は不可
								' (切片 b = y1 - m(x1))
								bXZero2 = True
							Else
								' The pair matches when both are vertical, or both are
								' non-vertical with exactly equal Double slopes; e.g.
								' (10,5)-(20,10) also gives 0.5 and joins. Only direction is
								' compared, not the intercept.
								aB2 = (p4.Y - p3.Y) / (p4.X - p3.X)
							End If

							' p3、p4 が、p1、p2と同じ線上にある場合
							If (bXZero1 = bXZero2) AndAlso (aB1 = aB2) Then
								' 連続パワー線とする
								tgtWires.Add(oWire)
							End If

						End If
					End If
				End If

			End If

			If wire.InItems.Count = 1 Then

				' Mirror of the outflow test for a single inflow wire, so a group can hold up to
				' three wires from one scan.
				Dim iWire As PowerWire = TryCast(wire.InItems.Item(0), PowerWire)

				If Not iWire Is Nothing Then
					If Not iWire.Shape Is Nothing Then

						' 流入するshapeが線分である場合
						If CType(iWire.Shape, SdoShape).Vertexes.Count = 2 Then

							' 始点、終点の座標を取り出す

							Dim p1 As SdoPoint
							Dim p2 As SdoPoint
							Dim p3 As SdoPoint
							Dim p4 As SdoPoint

							p1 = CType(wire.Shape, SdoShape).Vertexes.Item(0)
							p2 = CType(wire.Shape, SdoShape).Vertexes.Item(1)
							p3 = CType(iWire.Shape, SdoShape).Vertexes.Item(0)
							p4 = CType(iWire.Shape, SdoShape).Vertexes.Item(1)

							' 傾きを取得する

							Dim aB1 As Double : aB1 = 0
							Dim bXZero1 As Boolean : bXZero1 = False

							' X座標軸に平行か
							If p2.X - p1.X = 0 Then
								' p1(x,y)、p2(x,y)を通る線(直線)のy軸線上の切片の取得は不可
								' (切片 b = y1 - m(x1))
								bXZero1 = True
							Else
								aB1 = (p2.Y - p1.Y) / (p2.X - p1.X)
							End If

							Dim aB2 As Double : aB2 = 0
							Dim bXZero2 As Boolean : bXZero2 = False

							' X座標軸に平行か
							If p4.X - p3.X = 0 Then
								' p1(x,y)、p2(x,y)を通る線(直線)のy軸線上の切片の取得は不可
								' (切片 b = y1 - m(x1))
								bXZero2 = True
							Else
								aB2 = (p4.Y - p3.Y) / (p4.X - p3.X)
							End If

							' p3、p4 が、p1、p2と同じ線上にある場合
							If (bXZero1 = bXZero2) AndAlso (aB1 = aB2) Then
								' 連続パワー線とする
								tgtWires.Add(iWire)
							End If

						End If
					End If
				End If

			End If

			' If any wire here already sits in a group, the new wires extend the first such
			' group, and any other group they touch is merged into it.
			If tgtWires.Count >= 2 Then
				'一連のパワー線がtgtWireに登録されている状態

				'既存の連続したパワー線のコレクションに存在しているか
				Dim isInCol As Boolean : isInCol = False
				' Remembers the first group that overlaps tgtWires; later overlapping groups are
				' folded into it.
				Dim firstCol As List(Of PowerWire) = Nothing
				For Each powerWires As List(Of PowerWire) In tmpCols
					For Each pw As PowerWire In tgtWires
						If powerWires.Contains(pw) Then
							isInCol = True
							Exit For
						End If
					Next
					If isInCol Then
						'作成中の連続するパワー線のうち、既存の連続パワー線のコレクションに
						' 含まれていないパワー線を追加する
						For Each pw As PowerWire In tgtWires
							If powerWires.Contains(pw) = False Then
								powerWires.Add(pw)
								tmpCon.Add(pw)
							End If
						Next

						firstCol = powerWires
						Exit For
					End If
				Next

				If isInCol Then
					' Iterates a snapshot because tmpCols.Remove inside the loop would otherwise
					' break enumeration of the live list.
					For Each otherCol As List(Of PowerWire) In tmpCols.ToArray()
						If Not otherCol Is firstCol AndAlso otherCol.Exists(Function(x As PowerWire) firstCol.Contains(x)) Then
							For Each pw As PowerWire In otherCol
								If firstCol.Contains(pw) = False Then
									firstCol.Add(pw)
								End If
							Next
							tmpCols.Remove(otherCol)
						End If
					Next
				End If

				If Not isInCol Then
					'既存の連続したパワー線のコレクションに存在しないときは、
					' 新たなパワー線コレクションに追加する
					tmpCols.Add(tgtWires)
					For Each pw As PowerWire In tgtWires
						tmpCon.Add(pw)
					Next
				End If
			End If

		Next

		Dim pwRepairFlag As Boolean : pwRepairFlag = False

		' 連続するパワー線が検出されている場合
		For Each powerWires As List(Of PowerWire) In tmpCols

			If Not undo Is Nothing Then
				For Each w As PowerWire In powerWires

					If Not w Is Nothing Then

						Dim s As SdoShape
						' Each wire is recorded for undo as Edit before any change, via the page
						' shape with the same key.
						s = (From row As SdoShape In _tubingSystem.SdoPage.Shapes Where row.Key = CType(w.Shape, SdoShape).Key).FirstOrDefault
						If Not s Is Nothing Then

							Dim rcd As SdoUndoBufferItem

							' Reusing an existing record for the key avoids a second entry for the
							' same shape; its action is overwritten.
							rcd = (From row As SdoUndoBufferItem In undo Where row.ShapeKey = s.Key).FirstOrDefault

							'　consider historical item
							If Not rcd Is Nothing Then
								rcd.Action = SdoUndoActionTypes.Edit
							Else
								undo.AddShape(SdoUndoActionTypes.Edit, s.Key, False, False)
							End If
						End If
					End If
				Next
			End If

			' The (0,0) start values are replaced by the first vertex seen, so they never end up
			' in the result.
			Dim pntMin As SdoPoint : pntMin = New SdoPoint(0, 0)
			Dim bPntMin As Boolean
			Dim pntMax As SdoPoint : pntMax = New SdoPoint(0, 0)
			Dim bPntMax As Boolean
			bPntMin = False
			bPntMax = False
			' 連続するパワー線をすべて包括するパワー線の座標（x軸にほぼ平行な垂れ線)を取得する
			For Each w As PowerWire In powerWires
				For IDX As Integer = 0 To 1
					If Not bPntMin Then
						pntMin = CType(w.Shape, SdoShape).Vertexes.Item(IDX)
						bPntMin = True
					Else
						' Strict comparisons keep the first vertex found on ties. For (0,0)-(10,0)
						' and (10,0)-(25,0) the result is (0,0) and (25,0).
						If pntMin.X > CType(w.Shape, SdoShape).Vertexes.Item(IDX).X Then
							pntMin = CType(w.Shape, SdoShape).Vertexes.Item(IDX)
						End If
					End If
					If Not bPntMax Then
						pntMax = CType(w.Shape, SdoShape).Vertexes.Item(IDX)
						bPntMax = True
					Else
						If pntMax.X < CType(w.Shape, SdoShape).Vertexes.Item(IDX).X Then
							pntMax = CType(w.Shape, SdoShape).Vertexes.Item(IDX)
						End If
					End If
				Next
			Next
			' Equal X at both ends means the group is vertical, so the extent is recomputed by Y;
			' e.g. (5,0)-(5,10) and (5,10)-(5,30) give (5,0) and (5,30).
			If pntMin.X = pntMax.X Then
				bPntMin = False
				bPntMax = False
				' 連続するパワー線をすべて包括するパワー線の座標（y軸にほぼ平行な垂れ線)を取得する
				For Each w As PowerWire In powerWires
					For IDX As Integer = 0 To 1
						If Not bPntMin Then
							pntMin = CType(w.Shape, SdoShape).Vertexes.Item(IDX)
							bPntMin = True
						Else
							If pntMin.Y > CType(w.Shape, SdoShape).Vertexes.Item(IDX).Y Then
								pntMin = CType(w.Shape, SdoShape).Vertexes.Item(IDX)
							End If
						End If
						If Not bPntMax Then
							pntMax = CType(w.Shape, SdoShape).Vertexes.Item(IDX)
							bPntMax = True
						Else
							If pntMax.Y < CType(w.Shape, SdoShape).Vertexes.Item(IDX).Y Then
								pntMax = CType(w.Shape, SdoShape).Vertexes.Item(IDX)
							End If
						End If
					Next
				Next
			End If

			' The first wire's segment is replaced by the full extent, then its shape is redrawn
			' and its parameters are read back from the shape.
			CType(powerWires.Item(0).Shape, SdoShape).Vertexes.Item(0) = pntMin
			CType(powerWires.Item(0).Shape, SdoShape).Vertexes.Item(1) = pntMax
			CType(powerWires.Item(0).Shape, SdoShape).Refresh()
			powerWires.Item(0).TakeInShapeParam()

			Dim w1 As PowerWire
			' Starts at 1 so that the stretched first wire is kept.
			For idx As Integer = 1 To powerWires.Count - 1

				w1 = powerWires.Item(idx)
				If Not w1 Is Nothing Then

					Dim s As SdoShape = Nothing
					If _tubingSystem.SdoPage.Shapes.Contains(CType(w1.Shape, SdoShape)) Then
						s = _tubingSystem.SdoPage.Shapes.Item(CType(w1.Shape, SdoShape).Key)

						If Not undo Is Nothing Then
							Dim rcd As SdoUndoBufferItem
							' This finds the Edit record written above for the same key, so the
							' undo buffer ends with Delete for every removed shape.
							rcd = (From row As SdoUndoBufferItem In undo Where row.ShapeKey = s.Key).FirstOrDefault
							If Not rcd Is Nothing Then
								rcd.Action = SdoUndoActionTypes.Delete
							Else
								undo.AddShape(SdoUndoActionTypes.Delete, s.Key, False, False)
							End If
						End If

						_tubingSystem.SdoPage.Shapes.Remove(s, True)
					End If

					' Shape and list entry are dropped even when the shape was no longer on the
					' page.
					w1.Shape = Nothing
					_tubingSystem.PowerWires.Remove(w1)

				End If
			Next

			pwRepairFlag = True

		Next

		If pwRepairFlag = True Then
			_tubingSystem.SdoPage.Selection.Clear()

			' Runs once after all groups are collapsed, so in/out links are rebuilt for the
			' shortened wire set. The page selection is cleared first.
			RefreshPowerWireInOuts(floorKey, Nothing, False)
		End If

		' True when at least one group was collapsed.
		retBoo = pwRepairFlag

		Return (retBoo)

	End Function


#Region "Class Definition"
	''' <summary>
	''' With no explicit values, the members number from 0 for Oud upward in declared order.
	''' </summary>
	Private Enum WTwinTubePos
		Oud
		Iud1
		Iud2
		Iud3
		Iud4
		Between1
		Between2
	End Enum

#End Region

End Class
