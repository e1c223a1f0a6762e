' Draws error markers and capacity labels for units of a tubing system on the drawing page.
' DrawIndoorUnitErrorRectangle frames an indoor unit with color-cycled segments and letter badges,
' one color per flagged error type. CreateOutdoorUnitComment builds or refreshes one row of three
' labels for an outdoor unit: cooling value, heating value and capacity unit. It reuses comments
' already registered in the system's comment collection. RemoveOutdoorUnitComment deletes the same
' three labels by status key, so both methods must keep the same mapping from comment kind to
' status keys.
Imports System.Drawing.Drawing2D

Imports VALVIRIO
Imports VALVIRIO.Localizer
Imports MELRERO.NamespaceRef
Imports MELRERO.Utility

Imports Belnedex.ExBook.EC

Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.BaseCollections

Partial Public Class TubingSystemDrawing

#Region "define"

#End Region 'define

#Region "Method:Icon"
	''' <summary>
	''' Frames the indoor unit's pin with a 60-unit square of short segments and stacks C/S/H badges
	''' at one corner; nothing is drawn unless the unit's shape is on the active floor's layer 10.
	''' </summary>
	Private Sub DrawIndoorUnitErrorRectangle(ByVal iu As IndoorUnit, ByVal coolErr As Boolean, ByVal sensErr As Boolean, ByVal heatErr As Boolean)

		If CType(iu.Shape, SdoShape).LayerKey <> _tubingSystem.ConvertToActiveFloorLayerKey(10) Then Exit Sub

		Dim coolColor As System.Drawing.Color = GlobalModule.SpgDrawingConfig.IuCoolErrorColor
		Dim sensColor As System.Drawing.Color = GlobalModule.SpgDrawingConfig.IuSensErrorColor
		Dim heatColor As System.Drawing.Color = GlobalModule.SpgDrawingConfig.IuHeatErrorColor

		' Corners lie 30 units either side of the pin on both axes, so each side of the square is
		' 60 units long.
		Dim rectRegion As New SdoRectRegion(CType(iu.Shape, SdoShape).Pin.X - 30, CType(iu.Shape, SdoShape).Pin.Y + 30, CType(iu.Shape, SdoShape).Pin.X + 30, CType(iu.Shape, SdoShape).Pin.Y - 30)
		' At least one flag must be set, because every segment and badge below takes its color by
		' index from this list.
		Dim errClrs As New List(Of System.Drawing.Color)
		If coolErr Then errClrs.Add(coolColor)
		If sensErr Then errClrs.Add(sensColor)
		If heatErr Then errClrs.Add(heatColor)

		' The color index carries over from side to side instead of restarting. Since 6 divides
		' evenly by 1, 2 and 3 colors, each side still begins with the first color.
		Dim j As Integer = 0
		Dim lineWidth As Double = 10
		Dim pin As SdoPoint

		'▼左上
		pin = New SdoPoint(rectRegion.X1, rectRegion.Y2)
		' Six segments of 10 units cover one 60-unit side. Each run ends at the corner where the
		' next run starts, so the four runs chain into a closed outline.
		For i As Integer = 0 To 5
			Dim errLine As SdoShape = CType(_tubingSystem.SdoPage.ViewFrontShapes.AddRightAnglePolylineShape(-1), SdoShape)
			errLine.Vertexes.Add(pin.X, pin.Y - lineWidth * i)
			errLine.Vertexes.Add(pin.X, pin.Y - lineWidth * (i + 1))

			errLine.LineColor = errClrs.Item(j)
			errLine.LineStyle = Drawing2D.DashStyle.Solid
			errLine.LineWidth = 1

			errLine.LinePrintWidth.Items.Clear()
			errLine.Refresh()

			' The index wraps at the color count. With cool and heat set, the segments alternate
			' blue-like cool, heat, cool, heat… using the configured colors, 24 segments in all.
			j = j + 1
			If j = errClrs.Count Then j = 0
		Next i

		'▼右上
		pin = New SdoPoint(rectRegion.X1, rectRegion.Y1)
		' This run starts at the opposite corner of the first run and steps along X.
		For i As Integer = 0 To 5
			Dim errLine As SdoShape = CType(_tubingSystem.SdoPage.ViewFrontShapes.AddRightAnglePolylineShape(-1), SdoShape)
			errLine.Vertexes.Add(pin.X + lineWidth * i, pin.Y)
			errLine.Vertexes.Add(pin.X + lineWidth * (i + 1), pin.Y)

			errLine.LineColor = errClrs.Item(j)
			errLine.LineStyle = Drawing2D.DashStyle.Solid
			errLine.LineWidth = 1

			errLine.LinePrintWidth.Items.Clear()
			errLine.Refresh()

			j = j + 1
			If j = errClrs.Count Then j = 0
		Next i

		'▼右下
		pin = New SdoPoint(rectRegion.X2, rectRegion.Y1)
		' This run walks the remaining vertical side, from the far X corner.
		For i As Integer = 0 To 5
			Dim errLine As SdoShape = CType(_tubingSystem.SdoPage.ViewFrontShapes.AddRightAnglePolylineShape(-1), SdoShape)
			errLine.Vertexes.Add(pin.X, pin.Y + lineWidth * i)
			errLine.Vertexes.Add(pin.X, pin.Y + lineWidth * (i + 1))

			errLine.LineColor = errClrs.Item(j)
			errLine.LineStyle = Drawing2D.DashStyle.Solid
			errLine.LineWidth = 1

			errLine.LinePrintWidth.Items.Clear()
			errLine.Refresh()

			j = j + 1
			If j = errClrs.Count Then j = 0
		Next i

		'▼左下
		pin = New SdoPoint(rectRegion.X2, rectRegion.Y2)
		' This run closes the outline back toward the start of the first run.
		For i As Integer = 0 To 5
			Dim errLine As SdoShape = CType(_tubingSystem.SdoPage.ViewFrontShapes.AddRightAnglePolylineShape(-1), SdoShape)
			errLine.Vertexes.Add(pin.X - lineWidth * i, pin.Y)
			errLine.Vertexes.Add(pin.X - lineWidth * (i + 1), pin.Y)

			errLine.LineColor = errClrs.Item(j)
			errLine.LineStyle = Drawing2D.DashStyle.Solid
			errLine.LineWidth = 1

			errLine.LinePrintWidth.Items.Clear()
			errLine.Refresh()

			j = j + 1
			If j = errClrs.Count Then j = 0
		Next i

		'▼テキスト
		pin = New SdoPoint(rectRegion.X2, rectRegion.Y2)
		' Badges are placed right to left from the corner, so the list is walked backwards. With
		' cool and heat set, "H" is placed first at the corner and "C" lands to its left, reading
		' C H.
		For index As Integer = errClrs.Count - 1 To 0 Step -1
			Dim text As SdoTextShape = _tubingSystem.SdoPage.ViewFrontShapes.AddText(pin, "", -1)
			text.TextFontName = "Arial"
			text.TextFontHeight = 8
			text.TextFontStyle = FontStyle.Regular
			' Near-white text stays readable on the colored fill behind it.
			text.TextColor = Drawing.Color.FromArgb(250, 255, 255)

			Dim myColor As System.Drawing.Color = errClrs.Item(index)
			' The letter comes from matching the fill color back to its setting. If two settings
			' share one color, the earlier branch decides the letter.
			If coolColor.Equals(myColor) Then
				text.Text = "C"
			ElseIf sensColor.Equals(myColor) Then
				text.Text = "S"
			ElseIf heatColor.Equals(myColor) Then
				text.Text = "H"
			End If
			CType(text, SdoShape).FillDraw = True
			CType(text, SdoShape).FillColor = myColor
			CType(text, SdoShape).Pin = pin
			' Anchoring at the bottom-right corner lets the next badge be placed by moving the pin
			' left by this badge's width.
			CType(text, SdoShape).PinType = SdoShapePinTypes.RightBottom
			CType(text, SdoShape).Refresh()

			pin.X -= CType(text, SdoShape).Width
		Next


		'■IUレイヤがアクティブならレイヤを表示する
		If CType(iu.Shape, SdoShape).LayerKey = _tubingSystem.ConvertToActiveFloorLayerKey(10) Then
			_tubingSystem.SdoPage.ViewFrontShapes.Layers.Item(0).Visible = True
		Else
			_tubingSystem.SdoPage.ViewFrontShapes.Layers.Item(0).Visible = False
		End If
	End Sub

#End Region 'Method:Icon

#Region "Function:Comment"
	''' <summary>
	''' Creates or updates the cooling, heating and unit labels for one outdoor unit in a single
	''' row. textPin and textShape are passed by reference. textPin moves up by the incoming label's
	''' height. textShape comes back as the unit label, so repeated calls stack rows upward. Every
	''' shape placed is appended to shapeList in drawing order.
	''' </summary>
	Private Sub CreateOutdoorUnitComment(ByRef textPin As SdoPoint, ByRef textShape As SdoTextShape, ByVal ou As OutdoorUnit, ByVal unitCommentKeys As UnitCommentKeys, ByRef shapeList As SdoShapeList)
		Dim capaCommentCool As Comment = Nothing
		Dim capaCommentHeat As Comment = Nothing
		Dim capaCommentKw As Comment = Nothing
		Dim statusKeyCool As CommentStatusKeys
		Dim statusKeyHeat As CommentStatusKeys
		Dim statusKeyKw As CommentStatusKeys
		Dim commentItems As String() = Nothing
		Dim unitCommentImg As System.Drawing.Image = Nothing

		Dim coolValue As Decimal = 0D
		Dim heatValue As Decimal = 0D

		' Each comment kind picks its three status keys, the values to show and the icon. Any
		' other kind returns before textPin is moved.
		Select Case unitCommentKeys
			Case UnitCommentKeys.RatedCapacity
				statusKeyCool = CommentStatusKeys.OU_CoolCapacity
				statusKeyHeat = CommentStatusKeys.OU_HeatCapacity
				statusKeyKw = CommentStatusKeys.OU_Kw

				' If the detail lookup fails, both values stay 0 and the labels show zero.
				If _tubingSystem.IsLC OrElse _tubingSystem.IsRAC Then
					Dim lcDetailData As FixedDatas.LCDetailData = Nothing
					If _tubingSystem.GetLCDetailData(lcDetailData, ou.Master.Key, -1) Then
						coolValue = lcDetailData.CoolRated
						heatValue = lcDetailData.HeatRated
					End If
				ElseIf _tubingSystem.IsIMS Then
					coolValue = _tubingSystem.IMSCombination.CoolCapacity
					heatValue = _tubingSystem.IMSCombination.HeatCapacity
				Else
					' A set outdoor unit, when present, takes priority over the unit's master
					' data.
					coolValue = If(_tubingSystem.SetOutdoorUnit Is Nothing, ou.Master.CoolCapacity, _tubingSystem.SetOutdoorUnit.CoolCapacity)
					heatValue = If(_tubingSystem.SetOutdoorUnit Is Nothing, ou.Master.HeatCapacity(_tubingSystem.UseHeatMax), _tubingSystem.SetOutdoorUnit.HeatCapacity(_tubingSystem.UseHeatMax))
				End If

				unitCommentImg = My.Resources.d_rated

			Case UnitCommentKeys.RequiredCapacity
				statusKeyCool = CommentStatusKeys.OU_RequiredCooling
				statusKeyHeat = CommentStatusKeys.OU_RequiredHeating
				statusKeyKw = CommentStatusKeys.OU_RequiredKw
				coolValue = _tubingSystem.IURequiredSumCool
				heatValue = _tubingSystem.IURequiredSumHeat
				unitCommentImg = My.Resources.d_required_noroom

			Case UnitCommentKeys.CorrectedCapacity
				statusKeyCool = CommentStatusKeys.OU_CorrectedCooling
				statusKeyHeat = CommentStatusKeys.OU_CorrectedHeating
				statusKeyKw = CommentStatusKeys.OU_CorrectedKw
				coolValue = _tubingSystem.CorrectedOUCapacityCool
				heatValue = _tubingSystem.CorrectedOUCapacityHeat
				unitCommentImg = My.Resources.d_corrected

			Case Else
				Exit Sub
		End Select

		Dim coolOnly As Boolean = (_tubingSystem.UnitType = UnitTypeKeys.CoolOnly) OrElse (_tubingSystem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency)

		' The first two entries are the values converted from base units to display text. The
		' third is the name of the current capacity unit, not a converted value.
		commentItems = New String() { _
		  _tubingSystem.Document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, coolValue, True, False), _
		  _tubingSystem.Document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, heatValue, True, False), _
		   UnitSetting.PhysicalUnitText(_tubingSystem.Document.UnitSetting.GetUnitType(PhysicalUnitType.Capacity))}

		' Existing labels are found by status key and by reference to this exact unit. If several
		' match, the last one found is used.
		For Each currComment As Comment In _tubingSystem.Comments
			Dim status As CommentStatusKeys = currComment.Status

			Select Case status
				Case statusKeyCool
					If currComment.OwnerObject Is ou Then capaCommentCool = currComment
				Case statusKeyHeat
					If currComment.OwnerObject Is ou Then capaCommentHeat = currComment
				Case statusKeyKw
					If currComment.OwnerObject Is ou Then capaCommentKw = currComment
			End Select
		Next

		Dim offsetX As Double = 0
		' The new row sits one label height above the previous row's label.
		textPin.Y -= CType(textShape, SdoShape).Height

		Dim imageShape As SdoImageShape = Nothing
		Dim layerKey As Integer = _tubingSystem.ConvertToFloorLayerKey(108, ou.FloorKey)

		Dim itemValue As String = commentItems(0)
		offsetX += 0
		' With no existing cooling comment, the 10×10 icon and blue text are created on the unit's
		' floor layer and registered as a new comment. Otherwise the stored shapes are moved to
		' the new pin and the text is updated.
		If capaCommentCool Is Nothing Then
			imageShape = _tubingSystem.SdoPage.Shapes.AddImage(New SdoPoint(textPin.X + offsetX, textPin.Y), unitCommentImg, layerKey)
			imageShape.PinType = SdoShapePinTypes.LeftTop
			imageShape.Height = 10
			imageShape.Width = 10

			textShape = _tubingSystem.SdoPage.Shapes.AddText(textPin.X + offsetX + imageShape.Width, textPin.Y, itemValue, layerKey)
			CType(textShape, SdoShape).PinType = SdoShapePinTypes.LeftTop
			textShape.TextFontName = "Arial"
			textShape.TextFontHeight = 10
			textShape.TextFontStyle = System.Drawing.FontStyle.Regular
			textShape.TextColor = System.Drawing.Color.Blue
			CType(textShape, SdoShape).FillDraw = True
			CType(textShape, SdoShape).FillColor = GlobalModule.SpgDrawingConfig.PaperColor

			capaCommentCool = _tubingSystem.Comments.Add
			capaCommentCool.Shape = textShape
			capaCommentCool.ImageShape = imageShape
			capaCommentCool.Status = statusKeyCool
			capaCommentCool.OwnerObject = ou

			' Tagging both shapes with the comment lets either one lead back to it from the
			' drawing.
			imageShape.Tag = capaCommentCool
			textShape.Tag = capaCommentCool
		Else
			imageShape = capaCommentCool.ImageShape

			CType(imageShape, SdoShape).Pin = New SdoPoint(textPin.X, textPin.Y)
			CType(imageShape, SdoShape).Refresh()

			textShape = capaCommentCool.Shape
			textShape.TextMarginLeft = 0.0R
			CType(textShape, SdoShape).Pin = New SdoPoint(textPin.X + CType(imageShape, SdoShape).Width, textPin.Y)
			textShape.Text = itemValue
		End If
		CType(imageShape, SdoShape).Refresh()
		CType(textShape, SdoShape).Refresh()

		shapeList.Add(CType(imageShape, SdoShape))
		shapeList.Add(CType(textShape, SdoShape))

		' Heat
		If coolOnly Then
			' Cool-only systems show no heating value, so a heating label left over from earlier
			' is removed together with its shape.
			If Not capaCommentHeat Is Nothing Then
				_tubingSystem.Comments.Remove(capaCommentHeat)
				_tubingSystem.SdoPage.Shapes.Remove(capaCommentHeat.Shape, True)
			End If
		Else
			itemValue = commentItems(1)
			' The heating label starts just after the icon and cooling text plus 1 unit. Example:
			' icon 10 and cooling text 40 place it at offset 51.
			offsetX += CType(imageShape, SdoShape).Width + CType(textShape, SdoShape).Width + 1

			If capaCommentHeat Is Nothing Then
				textShape = _tubingSystem.SdoPage.Shapes.AddText(textPin.X + offsetX, textPin.Y, itemValue, layerKey)
				CType(textShape, SdoShape).PinType = SdoShapePinTypes.LeftTop
				textShape.TextFontName = "Arial"
				textShape.TextFontHeight = 10
				textShape.TextFontStyle = System.Drawing.FontStyle.Regular
				textShape.TextColor = System.Drawing.Color.Red
				CType(textShape, SdoShape).FillDraw = True
				CType(textShape, SdoShape).FillColor = GlobalModule.SpgDrawingConfig.PaperColor

				capaCommentHeat = _tubingSystem.Comments.Add
				capaCommentHeat.Shape = textShape
				capaCommentHeat.Status = statusKeyHeat
				capaCommentHeat.OwnerObject = ou

				textShape.Tag = capaCommentHeat
			Else
				textShape = capaCommentHeat.Shape
				textShape.TextMarginLeft = 0.0R

				' Measuring from the cooling icon's new pin keeps the reused label aligned with
				' the row just moved.
				CType(textShape, SdoShape).Pin = New SdoPoint(CType(capaCommentCool.ImageShape, SdoShape).Pin.X + offsetX, textPin.Y)
				textShape.Text = itemValue
			End If
			CType(textShape, SdoShape).Refresh()

			shapeList.Add(CType(textShape, SdoShape))
		End If

		' KW
		itemValue = commentItems(2)
		' On a cool-only system, textShape is still the cooling text and offsetX is still 0, so
		' the icon width is added here. Example: icon 10 and cooling 40 put the unit at 51.
		' Otherwise heating at 51 with width 35 puts the unit at 51+35+1=87.
		offsetX += (If(coolOnly, CType(imageShape, SdoShape).Width, 0)) + CType(textShape, SdoShape).Width + 1

		If capaCommentKw Is Nothing Then
			textShape = _tubingSystem.SdoPage.Shapes.AddText(textPin.X + offsetX, textPin.Y, itemValue, layerKey)
			CType(textShape, SdoShape).PinType = SdoShapePinTypes.LeftTop
			textShape.TextFontName = "Arial"
			textShape.TextFontHeight = 10
			textShape.TextFontStyle = System.Drawing.FontStyle.Regular
			textShape.TextColor = System.Drawing.Color.Black
			CType(textShape, SdoShape).FillDraw = True
			CType(textShape, SdoShape).FillColor = GlobalModule.SpgDrawingConfig.PaperColor


			capaCommentKw = _tubingSystem.Comments.Add
			capaCommentKw.Shape = textShape
			capaCommentKw.Status = statusKeyKw
			capaCommentKw.OwnerObject = ou

			textShape.Tag = capaCommentKw
		Else
			textShape = capaCommentKw.Shape
			textShape.TextMarginLeft = 0.0R

			CType(textShape, SdoShape).Pin = New SdoPoint(CType(capaCommentCool.ImageShape, SdoShape).Pin.X + offsetX, textPin.Y)
			textShape.Text = itemValue
		End If
		CType(textShape, SdoShape).Refresh()

		' textShape now refers to the unit label, which the caller sees through the ByRef
		' parameter.
		shapeList.Add(CType(textShape, SdoShape))
	End Sub

	''' <summary>
	''' Deletes the three labels of the given kind for one outdoor unit. It uses the same key
	''' mapping as CreateOutdoorUnitComment, and an unknown kind removes nothing.
	''' </summary>
	Private Sub RemoveOutdoorUnitComment(ByVal ou As OutdoorUnit, ByVal unitCommentKeys As UnitCommentKeys)

		Dim statusKeyCool As CommentStatusKeys
		Dim statusKeyHeat As CommentStatusKeys
		Dim statusKeyKw As CommentStatusKeys

		Select Case unitCommentKeys
			Case UnitCommentKeys.RatedCapacity
				statusKeyCool = CommentStatusKeys.OU_CoolCapacity
				statusKeyHeat = CommentStatusKeys.OU_HeatCapacity
				statusKeyKw = CommentStatusKeys.OU_Kw

			Case UnitCommentKeys.RequiredCapacity
				statusKeyCool = CommentStatusKeys.OU_RequiredCooling
				statusKeyHeat = CommentStatusKeys.OU_RequiredHeating
				statusKeyKw = CommentStatusKeys.OU_RequiredKw

			Case UnitCommentKeys.CorrectedCapacity
				statusKeyCool = CommentStatusKeys.OU_CorrectedCooling
				statusKeyHeat = CommentStatusKeys.OU_CorrectedHeating
				statusKeyKw = CommentStatusKeys.OU_CorrectedKw

			Case Else
				Exit Sub
		End Select

		RemoveUnitComment(ou, statusKeyCool)
		RemoveUnitComment(ou, statusKeyHeat)
		RemoveUnitComment(ou, statusKeyKw)
	End Sub

#End Region 'Function:Comment


End Class
