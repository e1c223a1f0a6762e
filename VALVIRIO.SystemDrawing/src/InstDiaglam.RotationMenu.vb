' Applies menu commands to the selection on the active drawing page and loads each tab's diagram
' data into the form. The rotate and z-order commands follow the same order of steps: record an
' undo buffer of the top-level selected shapes, change the shapes, refresh the undo/redo buttons,
' then redraw the page. LoadDiagramData and the orientation combo guard control updates with the
' shared _eventCancel flag, while LoadDiagramShapes rebuilds every tab's page from its stored
' items and replays their saved stacking order. Zoom is clamped to 10–300 percent and kept in step
' with a track bar whose value is the zoom divided by ten.
Imports System.Windows.Forms
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.Win.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class InstDiaglam
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' The value 10 is also used as the default X block count in LoadDiagramData, as the factor
	''' from track bar value to zoom percent, and as the layer key that the z-order replay in
	''' LoadDiagramShapes skips, so changing it changes all three.
	''' </summary>
	Public Const _bgMinScaleImageSize As Integer = 10

    ''' <summary>
    ''' Each rotate item passes Right with its angle key, so RotatedUnitBranch stores the negated
    ''' integer value of that key as the shape's angle.
    ''' </summary>
    Private Sub _RotationRight15MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RotationRight15MenuItem.Click
        Me.RotatedUnitBranch(GlobalModule.UnitDirectionKeys.Right, GlobalModule.AnglKeys._15)
    End Sub
    Private Sub _RotationRight30MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RotationRight30MenuItem.Click
        Me.RotatedUnitBranch(GlobalModule.UnitDirectionKeys.Right, GlobalModule.AnglKeys._30)
    End Sub
    Private Sub _RotationRight45MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RotationRight45MenuItem.Click
        Me.RotatedUnitBranch(GlobalModule.UnitDirectionKeys.Right, GlobalModule.AnglKeys._45)
    End Sub
    Private Sub _RotationRight60MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RotationRight60MenuItem.Click
        Me.RotatedUnitBranch(GlobalModule.UnitDirectionKeys.Right, GlobalModule.AnglKeys._60)
    End Sub
    Private Sub _RotationRight75MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RotationRight75MenuItem.Click
        Me.RotatedUnitBranch(GlobalModule.UnitDirectionKeys.Right, GlobalModule.AnglKeys._75)
    End Sub
    Private Sub _RotationRight90MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RotationRight90MenuItem.Click
        Me.RotatedUnitBranch(GlobalModule.UnitDirectionKeys.Right, GlobalModule.AnglKeys._90)
    End Sub
    Private Sub _RotationRight105MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RotationRight105MenuItem.Click
        Me.RotatedUnitBranch(GlobalModule.UnitDirectionKeys.Right, GlobalModule.AnglKeys._105)
    End Sub
    Private Sub _RotationRight120MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RotationRight120MenuItem.Click
        Me.RotatedUnitBranch(GlobalModule.UnitDirectionKeys.Right, GlobalModule.AnglKeys._120)
    End Sub
    Private Sub _RotationRight135MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RotationRight135MenuItem.Click
        Me.RotatedUnitBranch(GlobalModule.UnitDirectionKeys.Right, GlobalModule.AnglKeys._135)
    End Sub
    Private Sub _RotationRight150MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RotationRight150MenuItem.Click
        Me.RotatedUnitBranch(GlobalModule.UnitDirectionKeys.Right, GlobalModule.AnglKeys._150)
    End Sub
    Private Sub _RotationRight165MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RotationRight165MenuItem.Click
        Me.RotatedUnitBranch(GlobalModule.UnitDirectionKeys.Right, GlobalModule.AnglKeys._165)
    End Sub
    Private Sub _RotationRight180MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RotationRight180MenuItem.Click
        Me.RotatedUnitBranch(GlobalModule.UnitDirectionKeys.Right, GlobalModule.AnglKeys._180)
    End Sub
	''' <summary>
	''' Angle is assigned, not added, so clicking the same item twice gives the same result. Left
	''' and any direction other than Right give a positive angle. Undo entries come only from
	''' top-level selected shapes, but the rotation loop visits every selected shape and only
	''' changes image shapes.
	''' </summary>
	Private Sub RotatedUnitBranch(direction As GlobalModule.UnitDirectionKeys, angl As GlobalModule.AnglKeys)
		' The undo buffer is filled and added before any shape is changed, so the entries are
		' recorded ahead of the edit.
		Dim shapeUndoBuff = Me._sdoActivePage.UndoBuffers.Create()
		Dim selectedShapes = New Belnedex.DrawingObjects.SdoShapeList()
		For Each shp In Me._sdoActivePage.Shapes.Selection.Where(Function(msp) msp.ParentShape Is Nothing)
			selectedShapes.Add(shp)
			shapeUndoBuff.AddShape(SdoUndoActionTypes.Edit, shp.Key, True, False)
		Next
		Me._sdoActivePage.UndoBuffers.Add(shapeUndoBuff)

		For Each shp In Me._sdoActivePage.Shapes.Selection
            If TypeOf shp Is SdoImageShape Then
                If direction = GlobalModule.UnitDirectionKeys.Left Then
                    shp.Angle = CInt(angl)
                ElseIf direction = GlobalModule.UnitDirectionKeys.Right Then
                    shp.Angle = CInt(angl) * -1
                Else
                    shp.Angle = CInt(angl)
                End If
                shp.Refresh()
            End If
		Next

		' Called after the buffer is added so the buttons reflect the new undo entry.
		Me._sdoTool.UndoRedoManager.RefreshUndoRedoBtn()

        Me._sdoActivePage.Draw()

    End Sub

	''' <summary>
	''' The front item passes 0 and the back item passes 1 to the shape's ZOrder call.
	''' </summary>
	Private Sub _moveFrontMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles _moveFrontMenuItem.Click
		Me.moveShapeZOrder(0)
	End Sub
	Private Sub _moveBackMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles _moveBackMenuItem.Click
		Me.moveShapeZOrder(1)
	End Sub
	''' <summary>
	''' Uses the same undo pattern as RotatedUnitBranch. ZOrder is then applied to each selected
	''' shape in selection order, including child shapes.
	''' </summary>
	Private Sub moveShapeZOrder(Optional position As Integer = 0)
		Dim shapeUndoBuff = Me._sdoActivePage.UndoBuffers.Create()
		Dim selectedShapes = New Belnedex.DrawingObjects.SdoShapeList()
		For Each shp In Me._sdoActivePage.Shapes.Selection.Where(Function(msp) msp.ParentShape Is Nothing)
			selectedShapes.Add(shp)
			shapeUndoBuff.AddShape(SdoUndoActionTypes.Edit, shp.Key, True, False)
		Next
		Me._sdoActivePage.UndoBuffers.Add(shapeUndoBuff)

		For Each shp In Me._sdoActivePage.Shapes.Selection
			shp.ZOrder(position)
		Next

		Me._sdoTool.UndoRedoManager.RefreshUndoRedoBtn()

		Me._sdoActivePage.Draw()
	End Sub

#Region "FuncPoints"
	''' <summary>
	''' Returns two segments, each 20 units long (±10 along the unit direction from centerPin to the
	''' rotated vertex). The first segment is centred on centerPin. The second is centred 8 units
	''' from centerPin toward vertex(0). Example: centerPin (0,0), rotated mark (5,0) and vertex(0)
	''' (0,4) give vector (1,0), segment one (10,0)-(-10,0), start (0,8), and segment two
	''' (10,8)-(-10,8).
	''' </summary>
	Private Function CalcDecorationLines(vertex As List(Of Belnedex.DrawingObjects.SdoPoint), centerPin As Belnedex.DrawingObjects.SdoPoint, angle As Double) As List(Of List(Of Point))
		Dim decorateLength As Double = 10
		Dim rotateMark As SdoPoint
		Dim vector As SdoPoint
		Dim reverseVector As SdoPoint
		Dim lines As New List(Of List(Of Point)) From {New List(Of Point), New List(Of Point)}
		rotateMark = Me.CalcRotateLine(vertex, centerPin, angle)

		vector = GetUnitVector(centerPin, rotateMark)
		reverseVector = New SdoPoint(vector.X * -1, vector.Y * -1)

		lines(0).Add(New SdoPoint(centerPin.X + vector.X * decorateLength, centerPin.Y + vector.Y * decorateLength).ToPoint())
		lines(0).Add(New SdoPoint(centerPin.X + reverseVector.X * decorateLength, centerPin.Y + reverseVector.Y * decorateLength).ToPoint())

		Dim startVector As SdoPoint = GetUnitVector(centerPin, vertex(0))
		Dim start = New SdoPoint(centerPin.X + startVector.X * 8, centerPin.Y + startVector.Y * 8)
		lines(1).Add(New SdoPoint(start.X + vector.X * decorateLength, start.Y + vector.Y * decorateLength).ToPoint())
		lines(1).Add(New SdoPoint(start.X + reverseVector.X * decorateLength, start.Y + reverseVector.Y * decorateLength).ToPoint())

		Return lines
	End Function
	''' <summary>
	''' Needs at least two vertices. It picks the vertex with the larger X, or on equal X the one
	''' with the larger Y, moves it relative to centerPin, applies the 2D rotation matrix [cos −sin;
	''' sin cos], and moves it back. Example: a relative point (10,0) rotated by a radian value of
	''' π/2 gives (0,10) before centerPin is added back.
	''' </summary>
	Private Function CalcRotateLine(vertex As List(Of Belnedex.DrawingObjects.SdoPoint), centerPin As Belnedex.DrawingObjects.SdoPoint, angle As Double) As SdoPoint
		Dim point As SdoPoint
		Dim rotatePoint As SdoPoint
		Dim affineMatrix(1, 1) As Double
		Dim radian As Double

		If vertex(0).X > vertex(1).X Then
			'右侧点
			point = vertex(0)
		ElseIf vertex(0).X < vertex(1).X Then
			'左侧点
			point = vertex(1)
		Else
			If vertex(0).Y > vertex(1).Y Then
				'右侧点(y反转)
				point = vertex(0)
			Else
				'左侧点(y反转)
				point = vertex(1)
			End If
		End If
		' The rotation is about the origin, so the point is made relative to centerPin first and
		' shifted back at the end.
		point = New SdoPoint(point.X - centerPin.X, point.Y - centerPin.Y)

		radian = SdoMath.Radians(angle)
		affineMatrix(0, 0) = System.Math.Cos(radian)
		affineMatrix(0, 1) = System.Math.Sin(radian) * -1
		affineMatrix(1, 0) = System.Math.Sin(radian)
		affineMatrix(1, 1) = System.Math.Cos(radian)
		rotatePoint.X = affineMatrix(0, 0) * point.X + affineMatrix(0, 1) * point.Y
		rotatePoint.Y = affineMatrix(1, 0) * point.X + affineMatrix(1, 1) * point.Y
		rotatePoint.X += centerPin.X
		rotatePoint.Y += centerPin.Y

		Return rotatePoint
	End Function
	''' <summary>
	''' Coincident points give length 0, which is replaced with 1 so the result is (0,0) instead of
	''' NaN. Example: a difference of (3,4) has length 5 and gives (0.6,0.8).
	''' </summary>
	Private Function GetUnitVector(startPin As Belnedex.DrawingObjects.SdoPoint, endPin As Belnedex.DrawingObjects.SdoPoint) As Belnedex.DrawingObjects.SdoPoint
		Dim vector As Belnedex.DrawingObjects.SdoPoint

		vector = New SdoPoint(endPin.X - startPin.X, endPin.Y - startPin.Y)
		Dim length = System.Math.Sqrt(vector.X * vector.X + vector.Y * vector.Y)
		If length <= 0 Then
			length = 1
		End If

		Return New SdoPoint(vector.X / length, vector.Y / length)
	End Function
#End Region

	''' <summary>
	''' Returns early when the selected tab has no diagram or its BlockCountX is zero. A zero
	''' BlockCountY shows as 7. NumericUpDown.Value throws ArgumentOutOfRangeException for values
	''' outside the control's Minimum and Maximum, so stored values must fit those ranges.
	''' </summary>
	Private Sub LoadDiagramData()
		Dim diag = TryCast(_sdoTab.SelectedTab.Tag, InstrumentDiagram)
		If diag Is Nothing OrElse diag.BlockCountX = Nothing Then Exit Sub

		Dim bCx0 = (diag.BlockCountX = Nothing)
		Dim bCy0 = (diag.BlockCountY = Nothing)
		' If the flag is already set, it is left set. Otherwise it is raised only around the two
		' count updates and then cleared.
		If Me._eventCancel Then
			_xCountNum.Value = If(bCx0, _bgMinScaleImageSize, diag.BlockCountX)
			_yCountNum.Value = If(bCy0, 7, diag.BlockCountY)
		Else
			Me._eventCancel = True
			_xCountNum.Value = If(bCx0, _bgMinScaleImageSize, diag.BlockCountX)
			_yCountNum.Value = If(bCy0, 7, diag.BlockCountY)
			Me._eventCancel = False
		End If

		' These background-image updates run with _eventCancel in its entry state, usually False,
		' so they are not guarded the way the count and orientation updates are.
		_loadFilePath = diag.BackImagePath
		NumericUpDown_BGPosX.Value = CDec(diag.BackImageLocation.X)
		NumericUpDown_BGPosY.Value = CDec(diag.BackImageLocation.Y)
		NumericUpDown_BGScale.Value = CDec(diag.BackImageScale)

		' _eventCancel is restored to its value on entry.
		Dim prevEventCancel = Me._eventCancel
		Me._eventCancel = True
		_orientationCombo.SelectedItem = diag.Orientation
		Me._eventCancel = prevEventCancel
	End Sub
	''' <summary>
	''' Runs for each tab whose tag is a diagram with a page. It first removes controller items
	''' whose controller is not in the current controller data, along with their shapes, z-order
	''' entries and comments. It then rebuilds one group shape per system item and finally replays
	''' the stored z-order.
	''' </summary>
	Private Sub LoadDiagramShapes()
		Dim dummy = "Ventilators"
		' tubing is Nothing when no tubing system's text matches.
		Dim tubing As TubingSystem = Me._doc.TubingSystems.Where(Function(row) row.ToString() = dummy).FirstOrDefault()
		Dim vts As List(Of FixedCentralController) = CentralControl.GetAllControllerData(_doc)
		For Each adiag As TabPage In Me._sdoTab.TabPages
			Dim diag As InstrumentDiagram = TryCast(adiag.Tag, InstrumentDiagram)

			If diag Is Nothing OrElse diag.SdoPage Is Nothing Then Continue For

			' Items to remove are collected first so diag.Controllers is not modified while it is
			' being enumerated.
			Dim cbl As New List(Of CtrlItem)
			For Each cbobj In diag.Controllers
				If cbobj.Controller Is Nothing OrElse cbobj.Shape Is Nothing OrElse vts.Contains(cbobj.Controller) Then Continue For
				cbl.Add(cbobj)
			Next
			For Each ctrlItm In cbl
				If diag.SdoPage.Shapes.Contains(ctrlItm.Shape) Then diag.SdoPage.Shapes.Remove(ctrlItm.Shape, True)
				If diag.ShapeZOrders.ContainsKey(ctrlItm.Shape) Then diag.ShapeZOrders.Remove(ctrlItm.Shape)

				Dim comment As InstDiagComment = diag.CtrlComments.FirstOrDefault(Function(row) row.OwnerShape Is ctrlItm.Shape)
				If comment IsNot Nothing Then
					For Each cmntshp In comment.CommentShapes
						If diag.SdoPage.Shapes.Contains(cmntshp) Then diag.SdoPage.Shapes.Remove(cmntshp, True)
						If diag.ShapeZOrders.ContainsKey(cmntshp) Then diag.ShapeZOrders.Remove(cmntshp)
					Next
					diag.CtrlComments.Remove(comment)
				End If
				ctrlItm.Controller = Nothing
				diag.Controllers.Remove(ctrlItm)

			Next

			' Comment shapes of image-owned comments get their owner shape as Tag, linking them
			' back to it.
			For Each comment In From row In diag.CtrlComments Where row.OwnerShape IsNot Nothing AndAlso TypeOf row.OwnerShape Is SdoImageShape
				For Each shp In comment.CommentShapes
					shp.Tag = comment.OwnerShape
				Next
			Next

			For Each ins In diag.SysItems
				Dim tubingSys As TubingSystem = Nothing
				If _doc.TubingSystems.Contains(ins.TubingSystemKey) Then tubingSys = _doc.TubingSystems(ins.TubingSystemKey)
				Dim floor As Floor = Nothing
				If tubingSys IsNot Nothing Then
					For Each curFloor In tubingSys.Floors
						If curFloor.Key = ins.FloorKey Then
							floor = curFloor
							Exit For
						End If
					Next
				End If

				Dim ventilator As Ventilator = Nothing
				' Both the ventilator and the ERV kit are looked up with the same VentilatorKey in
				' the tubing system found by name.
				If tubing IsNot Nothing AndAlso tubing.Ventilators.Contains(ins.VentilatorKey) Then ventilator = tubing.Ventilators(ins.VentilatorKey)

				Dim kit As ERVKit = Nothing
				If tubing IsNot Nothing AndAlso tubing.ERVKits.Contains(ins.VentilatorKey) Then kit = tubing.ERVKits(ins.VentilatorKey)

				Dim fpl As New List(Of SdoFunctionPoint)
				' The group's function points are whatever fpl holds after this call.
				If Me.CheckGetObject(tubingSys, floor, tubing, ventilator, kit, fpl) Then
					Dim dataList As New List(Of Integer)
					GetDataLayers(ins.OutType, dataList, tubingSys, floor, Nothing)

					Dim shapes = New Belnedex.DrawingObjects.SdoShapeList()
					Me.CopyDiaglamShape(diag.SdoPage.Shapes, shapes, dataList, tubingSys, tubing, ventilator, kit, Nothing)

					Dim shp = diag.SdoPage.Shapes.AddGroup(shapes, 20)
					shp.Tag = ins
					For Each fp In fpl
						shp.FunctionPoints.Add(fp)
					Next
					If shp.FunctionPoints.Any Then
						' When function points exist, the pin is shifted by the difference between
						' the stored GroupPin and the first function point's location, instead of
						' being set to GroupPin directly.
						Dim diff = ins.GroupPin.ToSubtract(shp.FunctionPoints.First.Location)
						shp.Pin = shp.Pin.ToOffset(diff)
					Else
						shp.Pin = ins.GroupPin
					End If

					ins.GroupShapeKey = shp.Key
					' A stored ZOrder of -1 keeps the group out of the z-order replay below.
					If ins.ZOrder <> -1 Then
						diag.ShapeZOrders.Add(shp, ins.ZOrder)
					End If
				End If
			Next
			' Each shape is brought to the front in ascending order of its stored value, so the
			' largest value ends on top. Example: values 2 and 5 bring the first shape forward,
			' then the second, which leaves the second frontmost.
			For Each kv In diag.ShapeZOrders.OrderBy(Function(item) item.Value)
				If kv.Key.LayerKey <> _bgMinScaleImageSize Then
					kv.Key.ZOrder(0)
				End If
			Next

			diag.SdoPage.Shapes.RefreshAll()
			diag.SdoPage.Draw()
		Next
	End Sub

	''' <summary>
	''' Linear search for the smallest key no tab's diagram uses. Example: with keys 0, 1 and 3 in
	''' use, it returns 2.
	''' </summary>
	Private Function GetNonUseInstrumentKey() As Integer
		Dim checkKey As Integer = 0
		Do While (True)
			If Not IsUseInstrumentKey(checkKey) Then
				Exit Do
			End If
			checkKey += 1
		Loop
		Return checkKey
	End Function
	Private Function IsUseInstrumentKey(checkKey As Integer) As Boolean
		For Each selectItem In Me._sdoTab.TabPages
			Dim selectPage As TabPage = TryCast(selectItem, TabPage)
			If selectPage Is Nothing Then
				Continue For
			End If
			Dim diag As InstrumentDiagram = TryCast(selectPage.Tag, InstrumentDiagram)
			If diag IsNot Nothing AndAlso diag.Key = checkKey Then
				Return True
			End If
		Next
		Return False
	End Function

	''' <summary>
	''' Example: a zoom of 325 is reset to 300, giving the label "300%" and track value 30. CInt
	''' rounds halves to even, so a zoom of 125 gives track value 12.
	''' </summary>
	Private Sub _sdoActivePage_ZoomChanged(sender As Object, e As EventArgs) Handles _sdoActivePage.ZoomChanged
		If Me._sdoActivePage Is Nothing Then Exit Sub

		If Me._sdoActivePage.Zoom > 300 Then
			Me._sdoActivePage.SetZoom(300)
		End If
		If Me._sdoActivePage.Zoom < 10 Then
			Me._sdoActivePage.SetZoom(10)
		End If

		Me._zoomLabel.Text = Me._sdoActivePage.Zoom.ToString("0") & "%"
		Me._zoomTrack.Value = CInt(Me._sdoActivePage.Zoom / 10)
	End Sub
	Private Sub _zoomTrack_Scroll(sender As Object, e As EventArgs) Handles _zoomTrack.Scroll
		If Me._sdoActivePage Is Nothing Then Exit Sub

		' The track value is multiplied by 10 to give the zoom percent. Example: a track value of
		' 15 sets the zoom to 150.
		Me._sdoActivePage.SetZoom(CDbl(Me._zoomTrack.Value * _bgMinScaleImageSize), New Point(0, 0))
	End Sub

	''' <summary>
	''' Each wheel event moves the track one step in the sign of Delta, whatever its size, and stays
	''' within Minimum and Maximum. Setting Handled stops the TrackBar's own wheel scrolling. Scroll
	''' is not raised when Value is set from code, so the handler is called directly.
	''' </summary>
	Public Sub Track_Mousewheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _zoomTrack.MouseWheel
		Dim _trc As TrackBar = CType(sender, TrackBar)
		If e.Delta > 0 Then
			If _trc.Value < _trc.Maximum Then
				_trc.Value += 1
			End If
		ElseIf e.Delta < 0 Then
			If _trc.Value > _trc.Minimum Then
				_trc.Value -= 1
			End If
		End If
		CType(e, HandledMouseEventArgs).Handled = True

		Me._zoomTrack_Scroll(Nothing, Nothing)
	End Sub

End Class
