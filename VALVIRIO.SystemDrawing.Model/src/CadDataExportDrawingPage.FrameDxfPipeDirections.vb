' Draws a title frame on a page and places the title-block text in it, works out which way a pipe
' leaves a unit or riser, and builds pipe and wire polylines. The frame is loaded as a set of
' shapes, then scaled and moved to fill the rectangle given by insertPoint, width and height. The
' text labels are placed on a column and row grid scaled from _pageWidth. The three direction
' functions share one method: take the pipe end nearest the unit's pin and compare it with the
' next vertex. Each DrawTube, DrawControlWire and DrawPowerWire overload passes its points through
' ProcessPointList and then ConnectVertices, which builds a polyline on the chosen layer.
Imports VALVIRIO.SystemDrawing.Model.CadDataExportDrawingPage
Imports System.Text
Imports VALVIRIO.SystemDrawing.Model.CadDataOnGridItem
Imports Belnedex.DrawingObjects.BaseCollections
Imports Belnedex.DrawingObjects
Imports System.Math
Imports Belnedex.PointFilterMethod



Partial Public Class CadDataExportDrawingPage

	''' <summary>
	''' Fills the rectangle from insertPoint (width by height) with the scaled frame shapes and the
	''' title-block labels: title, subject, drawing name, date, scale, page number and page caption.
	''' </summary>
	Public Sub AddDrawingFrameDxf(ByVal page As SdoPage,
								  ByVal layerKey As Integer,
								  ByVal layer2Key As Integer,
								  ByVal insertPoint As SdoPoint,
								  ByVal width As Double, ByVal height As Double, ByVal sysDoc As Document,
								  ByVal cadDrawingNo As String, ByVal paperScale As Double, ByVal pageCount As Integer, ByVal title As String, floor As Floor)
		Dim firstPoint As New SdoPoint(insertPoint)
		Dim secondPoint As New SdoPoint(insertPoint.X + width, insertPoint.Y + height)

		' Widths are in page units. Column 4 takes whatever _pageWidth leaves after columns 1 to
		' 3, so columns 1 to 4 always add up to _pageWidth. Column 0 sits outside that sum and
		' acts only as a left offset.
		Dim column0Width As Integer = 140
		Dim column1Width As Integer = 1390
		Dim column2Width As Integer = 1390
		Dim column3Width As Integer = 470
		Dim column4Width As Integer = _pageWidth - column1Width - column2Width - column3Width
		' Because the divisor equals _pageWidth, scale is simply width / _pageWidth. For example,
		' a width of twice _pageWidth gives scale 2, and column 1 becomes 2780 units wide. If the
		' quotient is infinite or NaN, CDec throws an OverflowException.
		Dim scale As Decimal = CDec(width / (column1Width + column4Width + column2Width + column3Width))

		Dim column0LeftMargin As Integer = Convert.ToInt32(column0Width * scale)
		Dim column1LeftMargin As Integer = Convert.ToInt32(column1Width * scale)
		Dim column2LeftMargin As Integer = Convert.ToInt32(column2Width * scale)
		Dim column3LeftMargin As Integer = Convert.ToInt32(column3Width * scale)
		' This is the width left over for column 4 after the rounded widths of columns 1 to 3.
		' Convert.ToInt32 rounds halves to even, so the result can differ by a unit from
		' column4Width * scale.
		Dim remainingWidth As Integer = CInt(width - column1LeftMargin - column2LeftMargin - column3LeftMargin)
		' The negative offset moves rows 1 to 3 down from their nominal heights. At scale 1, row1
		' = 110 - 130 = -20, row2 = 20 and row3 = 90. Row 4 gets no offset and stays at 200.
		Dim topOffset As Double = Convert.ToDouble(-130 * scale)
		Dim row1TopMargin As Integer = CInt(Convert.ToDouble(110 * scale) + topOffset)
		Dim row2TopMargin As Integer = CInt(Convert.ToDouble(150 * scale) + topOffset)
		Dim row3TopMargin As Integer = CInt(Convert.ToDouble(220 * scale) + topOffset)
		Dim row4TopMargin As Integer = Convert.ToInt32(200 * scale)

		' Every label uses this font height, 60 units at scale 1. The page caption offset below
		' also assumes about one text height per character.
		Dim textHeight As Double = Convert.ToDouble(60 * scale)
		Dim leftMargin As Double
		Dim scaleText As String
		Dim labelTextLength As Integer
		Dim shapeList As New SdoShapeList()

		'【注意】GUIBUG要求，暂时保留DXF边框、其他地方均可替换为shapefile
		Dim dxfFile = "cad_frame_japan_2020"
		' If loading or copying the frame file throws, the exception is swallowed. shapeList then
		' stays the empty list created above, so the scaling loop does nothing, but all the labels
		' are still drawn.
		If dxfFile.Length > 0 Then
			Try
				shapeList = page.Shapes.AddShapeCopy(_unitDxfManager.CreateUnitShapeFromFileName(dxfFile, FrameJapanLayerName),
					page.Layers.ItemOfText(FrameJapanLayerName), Nothing, True)
			Catch ex As Exception
			End Try
		End If

		'外枠自由拡大 (maxScale =1 : not changed，otherwise bigger);
		Dim frameMin As SdoPoint = If(shapeList.Count > 0, shapeList.Item(0).Pin, New SdoPoint(0, 0))
		' The box is built from shape pins, not shape extents. Both corners start at the first
		' pin, so the ElseIf branches only ever widen the box.
		Dim frameMax As SdoPoint = If(shapeList.Count > 0, shapeList.Item(0).Pin, New SdoPoint(0, 0))
		For Each s In shapeList
			If s.Pin.X < frameMin.X Then
				frameMin.X = s.Pin.X
			ElseIf s.Pin.X > frameMax.X Then
				frameMax.X = s.Pin.X
			End If
			If s.Pin.Y < frameMin.Y Then
				frameMin.Y = s.Pin.Y
			ElseIf s.Pin.Y > frameMax.Y Then
				frameMax.Y = s.Pin.Y
			End If
		Next

		' The pin span is reduced by 40 in X and 20 in Y. It is clamped to 1 when the list is
		' empty or all pins coincide, which keeps the divisions below finite. With no shapes, -40
		' becomes 1.
		Dim fWidth As Double = frameMax.X - frameMin.X - 40
		Dim fHeight As Double = frameMax.Y - frameMin.Y - 20
		If fWidth <= 0 Then fWidth = 1
		If fHeight <= 0 Then fHeight = 1

		' These are the ratios of the target rectangle to the frame's pin span in each axis.
		Dim maxScaleWidth As Double = (secondPoint.X - firstPoint.X) / fWidth
		Dim maxScaleHeight As Double = (secondPoint.Y - firstPoint.Y) / fHeight

		' The larger ratio is used, so the frame covers the rectangle in both axes. For a 4200 by
		' 2970 target and a 2100 by 1000 span, the ratios are 2 and 2.97, so 2.97 is used and the
		' width overshoots.
		Dim fScale As Double = Max(maxScaleWidth, maxScaleHeight)
		For Each s In shapeList
			' Every copied shape, nested or not, is moved to the frame layer here, before the
			' top-level check below.
			InitializeShape(s, FrameLayerName)
			' Only top-level shapes are scaled and re-pinned. The pin is set to half the target
			' width and height, measured from insertPoint.
			If s Is s.TopMost Then
				InitializeShape(s, FrameLayerName)
				' Scaling about the shape's current pin keeps that pin fixed. The pin assignment
				' that follows alone decides where the scaled frame ends up.
				s.ChangeScale(s.Pin, fScale, fScale)
				s.Pin = New SdoPoint(firstPoint.X + (secondPoint.X - firstPoint.X) * 0.5, firstPoint.Y + (secondPoint.Y - firstPoint.Y) * 0.5)
				s.Refresh()
			End If
		Next

		'ShapeFileFramework
		leftMargin = Convert.ToDouble(73 * scale)
		' At scale 1 the title's bottom-left corner is 140 + 450 = 590 units right of insertPoint
		' and 20 units above it, on row 2.
		leftMargin = Convert.ToDouble(450 * scale)
		' The caption text comes from the resource string for the current language. LeftBottom
		' means the pin set later is the text's bottom-left corner.
		Dim labelFrameTitle = page.Shapes.AddText(New SdoPoint(0, 0), MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0080"), -1)
		InitializeFrameWorkShape(labelFrameTitle, layerKey, False)
		labelFrameTitle.PinType = SdoShapePinTypes.LeftBottom
		labelFrameTitle.Height = textHeight * 2
		labelFrameTitle.TextFontName = _textFontName
		labelFrameTitle.TextFontHeight = CType(textHeight, Single)
		labelFrameTitle.Refresh()
		labelFrameTitle.Pin = New SdoPoint(firstPoint.X + column0LeftMargin + leftMargin, firstPoint.Y + row2TopMargin)
		labelFrameTitle.Refresh()

		'ShapeFileFramework
		leftMargin = Convert.ToDouble(192 * scale)
		' The subject name sits in column 1 on row 3: at scale 1, x = 140 + 1390 + 192 = 1722 and
		' y = 90. Its width stops 20 units short of the remaining width. Shrink-to-fit is on and
		' automatic sizing is off, so long names are reduced to fit instead of growing the box.
		Dim labelFrameSubject = page.Shapes.AddText(New SdoPoint(0, 0), sysDoc.Properties.SubjectName, -1)
		InitializeFrameWorkShape(labelFrameSubject, layerKey, False)
		labelFrameSubject.PinType = SdoShapePinTypes.LeftMiddle
		labelFrameSubject.TextFontName = _textFontName
		labelFrameSubject.Width = remainingWidth - leftMargin - Convert.ToDouble(20 * scale)
		labelFrameSubject.Height = textHeight
		labelFrameSubject.TextFontHeight = CType(textHeight, Single)
		labelFrameSubject.TextShrinkToFit = True
		labelFrameSubject.TextNonAutoSize = True
		labelFrameSubject.TextVAligin = SdoTextVAlignTypes.中央揃え
		labelFrameSubject.Pin = New SdoPoint(firstPoint.X + column0LeftMargin + column1LeftMargin + leftMargin, firstPoint.Y + row3TopMargin)
		labelFrameSubject.Refresh()

		'ShapeFileFramework
		leftMargin = Convert.ToDouble(192 * scale)
		' The drawing name uses the same x and width as the subject but sits on row 1 (y = -20 at
		' scale 1), stacking the two labels vertically.
		Dim labelFrameTitleEn = page.Shapes.AddText(New SdoPoint(0, 0), sysDoc.Properties.DrawingName, -1)
		InitializeFrameWorkShape(labelFrameTitleEn, layerKey, False)
		labelFrameTitleEn.PinType = SdoShapePinTypes.LeftMiddle
		labelFrameTitleEn.TextFontName = _textFontName
		labelFrameTitleEn.Width = remainingWidth - leftMargin - Convert.ToDouble(20 * scale)
		labelFrameTitleEn.Height = textHeight
		labelFrameTitleEn.TextFontHeight = CType(textHeight, Single)
		labelFrameTitleEn.TextShrinkToFit = True
		labelFrameTitleEn.TextNonAutoSize = True
		labelFrameTitleEn.TextVAligin = SdoTextVAlignTypes.中央揃え
		labelFrameTitleEn.Pin = New SdoPoint(firstPoint.X + column0LeftMargin + column1LeftMargin + leftMargin, firstPoint.Y + row1TopMargin)
		labelFrameTitleEn.Refresh()

		'日付
		leftMargin = Convert.ToDouble(250 * scale)
		' The date is today's date in the current culture's short format. It is placed in column 3
		' on row 3: at scale 1, x = 140 + 1390 + 1390 + 250 = 3170. Its width is 1390 - 250 - 20 =
		' 1120.
		Dim labelDate = page.Shapes.AddText(New SdoPoint(0, 0), Date.Now.ToShortDateString(), -1)
		InitializeFrameWorkShape(labelDate, layerKey, False)
		labelDate.PinType = SdoShapePinTypes.LeftMiddle
		labelDate.TextFontName = _textFontName
		labelDate.Width = column2LeftMargin - leftMargin - Convert.ToDouble(20 * scale)
		labelDate.Height = textHeight
		labelDate.TextVAligin = SdoTextVAlignTypes.中央揃え
		labelDate.TextFontHeight = CType(textHeight, Single)
		labelDate.TextShrinkToFit = True
		labelDate.TextNonAutoSize = True
		labelDate.Refresh()

		labelDate.Pin = New SdoPoint(firstPoint.X + column0LeftMargin + column1LeftMargin + column2LeftMargin + leftMargin, firstPoint.Y + row3TopMargin)
		labelDate.Refresh()

		leftMargin = Convert.ToDouble(250 * scale)
		scaleText = ""
		' A paperScale of 0 is shown as "None". Any other value becomes "1 / " plus the number in
		' current-culture format, so 100 gives "1 / 100" and 0.5 may show as "1 / 0,5" under some
		' cultures.
		If paperScale = 0 Then
			scaleText = "None"
		Else
			scaleText = "1 / " + paperScale.ToString()
		End If

		Dim labelScale = page.Shapes.AddText(New SdoPoint(0, 0), scaleText, -1)
		InitializeFrameWorkShape(labelScale, layerKey, False)
		labelScale.PinType = SdoShapePinTypes.LeftMiddle
		labelScale.TextFontName = _textFontName
		labelScale.TextFontHeight = CType(textHeight, Single)
		labelScale.Width = column2LeftMargin - leftMargin - Convert.ToDouble(20 * scale)
		labelScale.Height = textHeight
		labelScale.TextVAligin = SdoTextVAlignTypes.中央揃え
		labelScale.TextShrinkToFit = True
		labelScale.TextNonAutoSize = True
		labelScale.Refresh()

		' The scale label shares the date's x position but sits on row 1, directly above the date.
		labelScale.Pin = New SdoPoint(firstPoint.X + column0LeftMargin + column1LeftMargin + column2LeftMargin + leftMargin, firstPoint.Y + row1TopMargin)
		labelScale.Refresh()

		'ShapeFileFramework
		leftMargin = Convert.ToDouble(270 * scale)
		' A pageCount of 0 yields an empty label. The label sits 20 scaled units below row 2 in
		' the last column: at scale 1, x = 140 + 1390 + 1390 + 470 + 270 = 3660 and y = 0.
		Dim labelPage = page.Shapes.AddText(New SdoPoint(0, 0), If(pageCount = 0, "", pageCount.ToString()), -1)
		InitializeFrameWorkShape(labelPage, layerKey, False)
		labelPage.PinType = SdoShapePinTypes.LeftBottom
		labelPage.TextFontName = _textFontName
		labelPage.TextFontHeight = CType(textHeight, Single)
		labelPage.Width = column2LeftMargin - leftMargin - Convert.ToDouble(20 * scale)
		labelPage.Height = textHeight * 1.2
		labelPage.TextVAligin = SdoTextVAlignTypes.中央揃え
		labelPage.TextShrinkToFit = True
		labelPage.TextNonAutoSize = True
		labelPage.Refresh()

		labelPage.Pin = New SdoPoint(firstPoint.X + column0LeftMargin + column1LeftMargin + column2LeftMargin + column3LeftMargin + leftMargin, firstPoint.Y + row2TopMargin - Convert.ToDouble(20 * scale))
		labelPage.Refresh()

		labelTextLength = labelPage.Text.Length
		' The caption is pushed right by 60 scaled units per character of the page number. For
		' example, "12" gives (290 + 120) × scale, so at scale 1 the caption starts at x = 3800.
		leftMargin = Convert.ToDouble((290 + labelTextLength * 60) * scale)

		'ShapeFileFramework
		Dim labelPageText = page.Shapes.AddText(New SdoPoint(0, 0), MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0079"), -1)
		InitializeFrameWorkShape(labelPageText, layerKey, False)
		labelPageText.PinType = SdoShapePinTypes.LeftBottom
		labelPageText.Height = textHeight
		labelPageText.TextFontName = _textFontName
		labelPageText.TextFontHeight = CType(textHeight, Single)
		labelPageText.Refresh()

		' The caption shares the page number's baseline, so the two read as one line.
		labelPageText.Pin = New SdoPoint(firstPoint.X + column0LeftMargin + column1LeftMargin + column2LeftMargin + column3LeftMargin + leftMargin,
									firstPoint.Y + row2TopMargin - Convert.ToDouble(20 * scale))
		labelPageText.Refresh()
	End Sub

	''' <summary>
	''' 获取室内机的出口管的方向
	''' </summary>
	Public Shared Function GetIndoorUnitOutPipeDir(iu As IndoorUnit) As PipeDirection
		' The result is Disconnected when the unit or its shape is missing, when it has no
		' in-items, when its first in-item is not a Tube, or when that tube has fewer than two
		' vertexes. Only the first in-item is examined.
		Dim pipeDir As PipeDirection = PipeDirection.Disconnected
		If iu Is Nothing OrElse iu.Shape Is Nothing OrElse iu.InItems.Count <= 0 OrElse TypeOf iu.InItems(0) IsNot Tube Then
			Return pipeDir
		End If
		Dim pipe = CType(iu.InItems(0), Tube)
		If pipe.Shape.Vertexes.Count < 2 Then
			Return pipeDir
		End If
		' Squared distances pick the pipe end nearest the unit's pin. On a tie, vertex 0 is kept.
		' The direction is then read from that end towards its neighbouring vertex.
		Dim distance1 = GetDistanceSquare(iu.Shape.Pin, pipe.Shape.Vertexes.Item(0))
		Dim distance2 = GetDistanceSquare(iu.Shape.Pin, pipe.Shape.Vertexes.Item(pipe.Shape.Vertexes.Count - 1))
		Dim index1 = 0
		Dim index2 = index1 + 1
		If distance1 > distance2 Then
			index1 = pipe.Shape.Vertexes.Count - 1
			index2 = index1 - 1
		End If
		' CInt rounds each difference half to even, so shifts below 0.5 count as zero. For
		' example, nearest (100, 50) and neighbour (100.3, 80) give differX 0 and differY 30,
		' which is Up.
		Dim differX = CInt(pipe.Shape.Vertexes.Item(index2).X - pipe.Shape.Vertexes.Item(index1).X)
		Dim differY = CInt(pipe.Shape.Vertexes.Item(index2).Y - pipe.Shape.Vertexes.Item(index1).Y)
		' The vertical component decides whenever differY is nonzero, so a diagonal step of (10,
		' -5) gives Down. Only a purely horizontal step yields Left or Right. Identical points
		' leave Disconnected.
		If differX = 0 Then
			'横方向（X）にシフトしていない
			If differY > 0 Then
				pipeDir = PipeDirection.Up
			ElseIf differY < 0 Then
				pipeDir = PipeDirection.Down
			End If
		Else
			'横方向（X）にシフトしている
			If differY = 0 Then
				'縦方向（Y）にシフトしていない
				If differX > 0 Then
					pipeDir = PipeDirection.Right
				ElseIf differX < 0 Then
					pipeDir = PipeDirection.Left
				End If
			Else
				'縦方向（Y）にシフトしている
				If differY > 0 Then
					pipeDir = PipeDirection.Up
				ElseIf differY < 0 Then
					pipeDir = PipeDirection.Down
				End If
			End If
		End If
		Return pipeDir
	End Function

	''' <summary>
	''' 获取室外机的出口管的方向
	''' </summary>
	Public Shared Function GetOutdoorUnitOutPipeDir(ou As OutdoorUnit) As PipeDirection
		' Works like the indoor version but reads the first of the unit's out-items instead of its
		' in-items.
		Dim pipeDir As PipeDirection = PipeDirection.Disconnected
		If ou Is Nothing OrElse ou.Shape Is Nothing OrElse ou.OutItems.Count <= 0 OrElse TypeOf ou.OutItems(0) IsNot Tube Then
			Return pipeDir
		End If
		Dim pipe = CType(ou.OutItems(0), Tube)
		If pipe.Shape.Vertexes.Count < 2 Then
			Return pipeDir
		End If
		Dim distance1 = GetDistanceSquare(ou.Shape.Pin, pipe.Shape.Vertexes.Item(0))
		Dim distance2 = GetDistanceSquare(ou.Shape.Pin, pipe.Shape.Vertexes.Item(pipe.Shape.Vertexes.Count - 1))
		Dim index1 = 0
		Dim index2 = index1 + 1
		If distance1 > distance2 Then
			index1 = pipe.Shape.Vertexes.Count - 1
			index2 = index1 - 1
		End If
		Dim differX = CInt(pipe.Shape.Vertexes.Item(index2).X - pipe.Shape.Vertexes.Item(index1).X)
		Dim differY = CInt(pipe.Shape.Vertexes.Item(index2).Y - pipe.Shape.Vertexes.Item(index1).Y)
		If differX = 0 Then
			'横方向（X）にシフトしていない
			If differY > 0 Then
				pipeDir = PipeDirection.Up
			ElseIf differY < 0 Then
				pipeDir = PipeDirection.Down
			End If
		Else
			'横方向（X）にシフトしている
			If differY = 0 Then
				'縦方向（Y）にシフトしていない
				If differX > 0 Then
					pipeDir = PipeDirection.Right
				ElseIf differX < 0 Then
					pipeDir = PipeDirection.Left
				End If
			Else
				'縦方向（Y）にシフトしている
				If differY > 0 Then
					pipeDir = PipeDirection.Up
				ElseIf differY < 0 Then
					pipeDir = PipeDirection.Down
				End If
			End If
		End If
		Return pipeDir
	End Function

	''' <summary>
	''' 获取立管的出口管的方向
	''' </summary>
	Public Shared Function GetRiserOutPipeDir(riser As Riser) As PipeDirection
		' The first Tube among the in-items is used, and the out-items are searched only when
		' there is none. Non-Tube items are skipped, unlike the unit versions. Direction is then
		' found exactly as for the units.
		Dim pipeDir As PipeDirection = PipeDirection.Disconnected
		If riser Is Nothing OrElse riser.Shape Is Nothing Then
			Return pipeDir
		End If
		Dim pipe As Tube = Nothing
		For Each item As Object In riser.InItems
			pipe = TryCast(item, Tube)
			If pipe IsNot Nothing Then
				Exit For
			End If
		Next
		If pipe Is Nothing Then
			For Each item As Object In riser.OutItems
				pipe = TryCast(item, Tube)
				If pipe IsNot Nothing Then
					Exit For
				End If
			Next
		End If
		If pipe Is Nothing Then
			Return pipeDir
		End If
		If pipe.Shape.Vertexes.Count < 2 Then
			Return pipeDir
		End If
		Dim distance1 = GetDistanceSquare(riser.Shape.Pin, pipe.Shape.Vertexes.Item(0))
		Dim distance2 = GetDistanceSquare(riser.Shape.Pin, pipe.Shape.Vertexes.Item(pipe.Shape.Vertexes.Count - 1))
		Dim index1 = 0
		Dim index2 = index1 + 1
		If distance1 > distance2 Then
			index1 = pipe.Shape.Vertexes.Count - 1
			index2 = index1 - 1
		End If
		Dim differX = CInt(pipe.Shape.Vertexes.Item(index2).X - pipe.Shape.Vertexes.Item(index1).X)
		Dim differY = CInt(pipe.Shape.Vertexes.Item(index2).Y - pipe.Shape.Vertexes.Item(index1).Y)
		If differX = 0 Then
			'横方向（X）にシフトしていない
			If differY > 0 Then
				pipeDir = PipeDirection.Up
			ElseIf differY < 0 Then
				pipeDir = PipeDirection.Down
			End If
		Else
			'横方向（X）にシフトしている
			If differY = 0 Then
				'縦方向（Y）にシフトしていない
				If differX > 0 Then
					pipeDir = PipeDirection.Right
				ElseIf differX < 0 Then
					pipeDir = PipeDirection.Left
				End If
			Else
				'縦方向（Y）にシフトしている
				If differY > 0 Then
					pipeDir = PipeDirection.Up
				ElseIf differY < 0 Then
					pipeDir = PipeDirection.Down
				End If
			End If
		End If
		Return pipeDir
	End Function

	''' <summary>
	''' 获取2点间的距离的平方
	''' </summary>
	Public Shared Function GetDistanceSquare(p1 As SdoPoint, p2 As SdoPoint) As Double
		' The square root is left out because only comparisons are needed, and squaring keeps the
		' order. For (0, 0) and (3, 4) the result is 25.
		Dim diffX = p1.X - p2.X
		Dim diffY = p1.Y - p2.Y
		Return diffX * diffX + diffY * diffY
	End Function

	''' <summary>
	''' The layer is looked up by name. Points are copied in order until the first one whose IsZero
	''' is true, so a zero point ends the line and any points after it are dropped. A polyline is
	''' returned even if no vertexes were added.
	''' </summary>
	Private Function ConnectVertices(ByRef newPage As SdoPage, ByVal points As SdoPointCollection, ByVal layerName As String) As SdoShape
		Dim polyline As SdoPolylineShape = Nothing
		polyline = newPage.Shapes.AddPolyline(newPage.Layers.ItemOfText(layerName).Key)
		InitializeShape(polyline, layerName)
		For Each point As SdoPoint In points.Item
			If point.IsZero() Then
				Exit For
			End If
			polyline.Vertexes.Add(point)
		Next
		polyline.Refresh()
		Return polyline
	End Function

	''' <summary>
	''' Returns Nothing when the pins are equal. Otherwise the line is straight, or L-shaped with
	''' its corner at (endPin.X, startPin.Y), going horizontal first. For example, (0, 0) to (10, 5)
	''' gives (0, 0), (10, 0), (10, 5). It always draws on the pipe layer and does no zero-point
	''' check.
	''' </summary>
	Private Function ConnectVertices(ByRef newPage As SdoPage, ByVal startPin As SdoPoint, ByVal endPin As SdoPoint) As SdoShape
		Dim polyline As SdoPolylineShape
		If startPin.Equals(endPin) Then Return Nothing
		Dim resultShape As SdoShape = Nothing
		polyline = newPage.Shapes.AddPolyline(newPage.Layers.ItemOfText(PipeLayerName).Key)
		InitializeShape(polyline, PipeLayerName)
		polyline.Vertexes.Add(startPin)
		If startPin.X <> endPin.X AndAlso startPin.Y <> endPin.Y Then
			polyline.Vertexes.Add(New SdoPoint(endPin.X, startPin.Y))
		End If
		polyline.Vertexes.Add(endPin)
		polyline.Refresh()
		resultShape = polyline
		Return resultShape
	End Function

	''' <summary>
	''' The collection goes through ProcessPointList before drawing, so whatever that call does to
	''' it is what ConnectVertices draws. The fixed-count overloads do no minimum-count check.
	''' </summary>
	Private Function DrawTube(ByRef newPage As SdoPage, stShape As SdoShape, edShape As SdoShape, ByVal point1 As SdoPoint, ByVal point2 As SdoPoint) As SdoShape
		Dim pointList As New SdoPointCollection
		pointList.Add(point1)
		pointList.Add(point2)
		ProcessPointList(stShape, edShape, pointList)
		Return ConnectVertices(newPage, pointList, PipeLayerName)
	End Function

	Private Function DrawTube(ByRef newPage As SdoPage, stShape As SdoShape, edShape As SdoShape, ByVal point1 As SdoPoint, ByVal point2 As SdoPoint, ByVal point3 As SdoPoint) As SdoShape
		Dim pointList As New SdoPointCollection
		pointList.Add(point1)
		pointList.Add(point2)
		pointList.Add(point3)
		ProcessPointList(stShape, edShape, pointList)
		Return ConnectVertices(newPage, pointList, PipeLayerName)
	End Function

	Private Function DrawTube(ByRef newPage As SdoPage, stShape As SdoShape, edShape As SdoShape, ByVal point1 As SdoPoint, ByVal point2 As SdoPoint, ByVal point3 As SdoPoint,
									ByVal point4 As SdoPoint) As SdoShape
		Dim pointList As New SdoPointCollection
		pointList.Add(point1)
		pointList.Add(point2)
		pointList.Add(point3)
		pointList.Add(point4)
		ProcessPointList(stShape, edShape, pointList)
		Return ConnectVertices(newPage, pointList, PipeLayerName)
	End Function

	''' <summary>
	''' Returns Nothing for a null list or fewer than two points. Otherwise the points are copied
	''' into a collection and drawn on the pipe layer.
	''' </summary>
	Private Function DrawTube(ByRef newPage As SdoPage, stShape As SdoShape, edShape As SdoShape, pointList As List(Of SdoPoint)) As SdoShape
		If pointList Is Nothing OrElse pointList.Count < 2 Then
			Return Nothing
		End If
		Dim ps = New SdoPointCollection
		For Each p In pointList
			ps.Add(p)
		Next
		ProcessPointList(stShape, edShape, ps)
		Return ConnectVertices(newPage, ps, PipeLayerName)
	End Function

	''' <summary>
	''' Same steps as the list overload of DrawTube, but the polyline goes on the control wiring
	''' layer.
	''' </summary>
	Private Function DrawControlWire(ByRef newPage As SdoPage, stShape As SdoShape, edShape As SdoShape, pointList As List(Of SdoPoint)) As SdoShape
		If pointList Is Nothing OrElse pointList.Count < 2 Then
			Return Nothing
		End If
		Dim ps = New SdoPointCollection
		For Each p In pointList
			ps.Add(p)
		Next
		ProcessPointList(stShape, edShape, ps)
		Return ConnectVertices(newPage, ps, ControlWiringLayerName)
	End Function

	''' <summary>
	''' Same steps as the list overload of DrawTube, but the polyline goes on the power source
	''' layer.
	''' </summary>
	Private Function DrawPowerWire(ByRef newPage As SdoPage, stShape As SdoShape, edShape As SdoShape, pointList As List(Of SdoPoint)) As SdoShape
		If pointList Is Nothing OrElse pointList.Count < 2 Then
			Return Nothing
		End If
		Dim ps = New SdoPointCollection
		For Each p In pointList
			ps.Add(p)
		Next
		ProcessPointList(stShape, edShape, ps)
		Return ConnectVertices(newPage, ps, PowerSourceLayerName)
	End Function

End Class
