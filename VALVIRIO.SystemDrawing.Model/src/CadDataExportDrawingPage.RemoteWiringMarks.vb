' Draws remote-controller boxes, their model-number labels and the link from a unit shape to each
' remote, and draws the short strokes that mark how many wires a line carries. The three
' unit-specific AddRemote overloads look up the unit's shape in _sysShapeDic and pass its remotes
' and schedule timer to one shared routine. Only the indoor-unit path passes the unit itself,
' which enables the wireless-sender text and registers every drawn shape back into _sysShapeDic,
' tagged with the unit's shape. Wired remotes get a polyline that AddMarkForPowerSupplyWiring
' finishes with two strokes. The group-settings methods bucket unit shapes by group name for
' drawGroupSettings.
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Partial Public Class CadDataExportDrawingPage

	''' <summary>
	''' Looks up the layer key by its display name, then applies a solid line, the configured
	''' information font and height 10 before Refresh, so the returned shape's size reflects those
	''' settings. Text is right-aligned only when isRightArrign is True.
	''' </summary>
	Protected Function drawWiringText(ByVal page As SdoPage, ByVal x As Int32, ByVal y As Int32, ByVal text As String, ByVal drawLayerName As String,
		Optional ByVal pinType As SdoShapePinTypes = SdoShapePinTypes.CenterMiddle,
		Optional ByVal isRightArrign As Boolean = False) As SdoTextShape

		Dim layerKey As ReservedLayerKeys = page.Layers.ItemOfText(drawLayerName).Key
		Dim s As SdoTextShape = page.Shapes.AddText(x, y, text, layerKey)
		s.LineStyle = Drawing2D.DashStyle.Solid
		s.TextFontName = SpgDrawingConfig.InformationFontName
		s.TextFontHeight = 10
		s.PinType = pinType

		If isRightArrign Then
			s.TextHAligin = SdoTextHAlignTypes.右揃え
		End If
		s.Refresh()

		Return s
	End Function

	Private Sub AddRemote(ByVal iu As IndoorUnit)
		' Only this overload passes the unit as iu, so only indoor units get sender text,
		' registration and tags.
		AddRemote(_sysShapeDic(iu), iu.RemoteControllers, iu.ScheduleTimer, iu)
	End Sub

	Private Sub AddRemote(ByVal venti As Ventilator)
		AddRemote(_sysShapeDic(venti), venti.RemoteControllers, venti.ScheduleTimer)
	End Sub

	Private Sub AddRemote(ByVal erv As ERVKit)
		AddRemote(_sysShapeDic(erv), erv.RemoteControllers, erv.ScheduleTimer)
	End Sub

	''' <summary>
	''' Positions are computed only for remote lists of one or two entries; addCount tells the first
	''' remote of a pair from the second, and the same split picks the box position, the label side,
	''' the AB-line route and the label nudge.
	''' </summary>
	Private Sub AddRemote(ByVal unitShape As SdoShape, ByVal remoteList As List(Of FixedRemoteController), ByVal scheduleTimer As FixedCentralController, Optional ByVal iu As IndoorUnit = Nothing)

		Dim _sendReceivedRemoteController As FixedRemoteController = Nothing

		If iu IsNot Nothing Then
			_sendReceivedRemoteController = iu.WirelessSender
		End If

		' Extra X offset applied to both boxes and to the bend of the first AB line when two
		' remotes are drawn.
		Dim remoteInterval As Double = 5

		'リモコン描画
		Dim addCount As Integer = 0
		' Top edge of the unit, e.g. pin Y 100 and height 40 give 80; boxes are placed at this
		' value minus the configured Y distance.
		Dim tPin_Y = unitShape.Pin.Y - unitShape.Height / 2	'上辺Ｙ座標

		'DX用変更器（IU）でリモコンの配置に変更が必要なシステムでは、リモコンの描画を飛ばす
		If iu Is Nothing OrElse Not _drawTargetData.DrawDxKitDetail OrElse Not IsValveSizeMoveDxKitIU(iu) Then

			Dim pageObj As SdoPage = unitShape.OwnerCollection.Page
			For Each remoteController In remoteList
				Dim remoteText As String = remoteController.ModelNumber
				' Created at the origin because the box position is not known yet; the pin is set
				' after the box is placed.
				Dim remoteTextShape As SdoTextShape = pageObj.Shapes.AddText(0, 0, remoteText)	'とりあえず適当な位置に描画する
				InitializeShape(remoteTextShape, ModelLayerName)
				remoteTextShape.PinType = SdoShapePinTypes.CenterTop
				remoteTextShape.TextFontName = _textFontName
				remoteTextShape.TextFontHeight = 10
				remoteTextShape.Refresh()
				' Measured before sender or timer lines are appended, so this is the height of the
				' single-line model number and is what the label offset below uses.
				Dim remoteTextHeight As Double = remoteTextShape.Height

				' ExceptKey 3 means the remote is paired with the unit's wireless sender, whose
				' model number is added as a "+" line.
				If remoteController.ExceptKey = 3 AndAlso _sendReceivedRemoteController IsNot Nothing Then
					remoteText = remoteText & ControlChars.CrLf & "+" & _sendReceivedRemoteController.ModelNumber
					remoteTextShape.Text = remoteText
					remoteTextShape.Refresh()
				End If

				' スケジュールタイマー
				If remoteController.ScheduleTimerSupport AndAlso scheduleTimer IsNot Nothing Then
					remoteText = remoteText & ControlChars.CrLf & "+" & scheduleTimer.ModelNumber
					remoteTextShape.Text = remoteText
					remoteTextShape.Refresh()
				End If

				'リモコンボックス
				Dim remoteShape As SdoShape = pageObj.Shapes.AddRectangle(
					New SdoPoint(0, 0),
					New SdoPoint(_remoteSize.Width, _remoteSize.Height))
				InitializeShape(remoteShape, ModelLayerName)

				' A single remote sits right of the unit pin by _remoteRightDist. Its label is
				' anchored at its left-bottom on the box's right edge, e.g. box pin (200, 50),
				' width 20 and text height 10 give a label pin of (210, 35).
				If remoteList.Count = 1 Then
					remoteShape.Pin = New SdoPoint(unitShape.Pin.X + _remoteRightDist.X, tPin_Y - _remoteRightDist.Y)
					remoteShape.Refresh()

					Dim x As Double = remoteShape.Pin.X + remoteShape.Width / 2
					Dim y As Double = remoteShape.Pin.Y - remoteTextHeight - 5
					remoteTextShape.Pin = New SdoPoint(x, y)
					remoteTextShape.PinType = SdoShapePinTypes.LeftBottom
					remoteTextShape.TextHAligin = SdoTextHAlignTypes.右揃え

				ElseIf remoteList.Count = 2 Then
					' The first of two remotes uses _remoteLeftDist and a label on the box's right
					' edge; the second uses _remoteRightDist with the label mirrored to the left
					' edge, anchored right-bottom and left-aligned.
					If addCount = 0 Then
						remoteShape.Pin = New SdoPoint(unitShape.Pin.X + remoteInterval + _remoteLeftDist.X, tPin_Y - _remoteLeftDist.Y)
						remoteShape.Refresh()

						Dim x As Double = remoteShape.Pin.X + remoteShape.Width / 2
						Dim y As Double = remoteShape.Pin.Y - remoteTextHeight - 5
						remoteTextShape.Pin = New SdoPoint(x, y)
						remoteTextShape.PinType = SdoShapePinTypes.LeftBottom
						remoteTextShape.TextHAligin = SdoTextHAlignTypes.右揃え

					Else
						remoteShape.Pin = New SdoPoint(unitShape.Pin.X + remoteInterval + _remoteRightDist.X, tPin_Y - _remoteRightDist.Y)
						remoteShape.Refresh()

						Dim x As Double = remoteShape.Pin.X - remoteShape.Width / 2
						Dim y As Double = remoteShape.Pin.Y - remoteTextHeight - 5
						remoteTextShape.Pin = New SdoPoint(x, y)
						remoteTextShape.PinType = SdoShapePinTypes.RightBottom
						remoteTextShape.TextHAligin = SdoTextHAlignTypes.左揃え

					End If
				End If

				remoteTextShape.Refresh()

				' Tagging with the unit's shape lets later code find these shapes through the unit
				' they belong to.
				If iu IsNot Nothing Then
					_sysShapeDic.Add(New GeneralRegistTypeData(GeneralRegistTypeData.Types.リモコン), remoteShape)
					remoteShape.Tag = iu.Shape

					_sysShapeDic.Add(New GeneralRegistTypeData(GeneralRegistTypeData.Types.名称), remoteTextShape)
					remoteTextShape.Tag = iu.Shape
				End If

				' A wireless remote gets the radio-wave mark unless it is an indoor unit's
				' ExceptKey 3 remote with no wireless sender; that case, like every wired remote,
				' falls through to an AB line.
				Dim drawWireless As Boolean = False
				If remoteController.IsWireless Then
					If iu IsNot Nothing Then
						If remoteController.ExceptKey = 3 Then
							If _sendReceivedRemoteController IsNot Nothing Then
								drawWireless = True
							End If
						Else
							drawWireless = True
						End If
					Else
						drawWireless = True
					End If
				End If

				If drawWireless Then
					'屋内機間の通信線は表示しないため、ワイヤレスの電波表示
					Dim p As SdoPoint = New SdoPoint(remoteShape.GetRegion.GetRectRegion.X1, remoteShape.GetRegion.GetRectRegion.Y2 + 10)
					Dim p2 As SdoPoint = New SdoPoint(remoteShape.GetRegion.GetRectRegion.X2, remoteShape.GetRegion.GetRectRegion.Y2 + 10)
					Dim s1 As SdoLineShape = pageObj.Shapes.AddLine(p, p2)
					InitializeShape(s1, ModelLayerName)


					p.Offset(-5, 5)
					p2.Offset(5, 5)
					Dim s2 As SdoLineShape = pageObj.Shapes.AddLine(p, p2)
					InitializeShape(s2, ModelLayerName)

					p.Offset(-5, 5)
					p2.Offset(5, 5)
					Dim s3 As SdoLineShape = pageObj.Shapes.AddLine(p, p2)
					InitializeShape(s3, ModelLayerName)
					If iu IsNot Nothing Then
						_sysShapeDic.Add(New GeneralRegistTypeData(GeneralRegistTypeData.Types.ワイヤレス電波線), s1)
						s1.Tag = iu.Shape

						_sysShapeDic.Add(New GeneralRegistTypeData(GeneralRegistTypeData.Types.ワイヤレス電波線), s2)
						s2.Tag = iu.Shape

						_sysShapeDic.Add(New GeneralRegistTypeData(GeneralRegistTypeData.Types.ワイヤレス電波線), s3)
						s3.Tag = iu.Shape
					End If
				Else
					'AB線（リモコン）
					Dim abLayerName As String = AbLineLayerName

					' Every AB line starts on the unit's top edge at pin X + _remoteRightDist.X
					' and ends on the box edge at pin Y + height/2.
					Dim abLine As SdoPolylineShape = pageObj.Shapes.AddPolyline
					InitializeShape(abLine, abLayerName)
					If remoteList.Count = 1 Then
						abLine.Vertexes.Add(New SdoPoint(unitShape.Pin.X + _remoteRightDist.X, tPin_Y))
						abLine.Vertexes.Add(New SdoPoint(remoteShape.Pin.X, remoteShape.Pin.Y + remoteShape.Height / 2))

					ElseIf remoteList.Count = 2 Then
						If addCount = 0 Then
							abLine.Vertexes.Add(New SdoPoint(unitShape.Pin.X + _remoteRightDist.X, tPin_Y))
							' The first of a pair bends halfway between the unit's top edge and
							' its box position, shifted by remoteInterval from the box pin, so the
							' two routes do not overlap.
							abLine.Vertexes.Add(New SdoPoint(remoteShape.Pin.X + remoteInterval, tPin_Y - _remoteLeftDist.Y / 2))
							abLine.Vertexes.Add(New SdoPoint(remoteShape.Pin.X + remoteInterval, remoteShape.Pin.Y + remoteShape.Height / 2))
						Else
							abLine.Vertexes.Add(New SdoPoint(unitShape.Pin.X + _remoteRightDist.X, tPin_Y))
							abLine.Vertexes.Add(New SdoPoint(unitShape.Pin.X + _remoteRightDist.X, remoteShape.Pin.Y + remoteShape.Height / 2))

						End If
					End If
					abLine.Refresh()

					' WireTypeKeys.二本 yields exactly two strokes at the midpoint of the line's
					' longest segment.
					Dim abMarks As List(Of SdoShape) = Me.AddMarkForPowerSupplyWiring(abLine, WireTypeKeys.二本, abLayerName)
					Dim nameText As SdoTextShape = DirectCast(AddText(pageObj, ABStr, abLayerName, New SdoPoint(remoteShape.Pin.X, remoteShape.Pin.Y + remoteShape.Height + 20), SdoShapePinTypes.LeftMiddle, 0.7), SdoTextShape)
					'マークと標記との間を少し詰める
					If remoteList.Count = 1 Then
						nameText.Pin = New SdoPoint(nameText.Pin.X - 3, nameText.Pin.Y)
					ElseIf remoteList.Count = 2 Then
						If addCount = 0 Then
							nameText.Pin = New SdoPoint(nameText.Pin.X + 6, nameText.Pin.Y - 6)
						Else
							nameText.Pin = New SdoPoint(nameText.Pin.X + 18, nameText.Pin.Y - 6)
						End If
					End If
					nameText.Refresh()

					If iu IsNot Nothing Then
						_sysShapeDic.Add(New GeneralRegistTypeData(GeneralRegistTypeData.Types.AB線), abLine)
						abLine.Tag = iu.Shape

						' Each stroke is registered separately as a decoration line, tagged like
						' the AB line itself.
						For Each abMark As SdoShape In abMarks
							_sysShapeDic.Add(New GeneralRegistTypeData(GeneralRegistTypeData.Types.装飾線), abMark)
							'IU⇒リモコン間の配線にIUのタグをつける
							abMark.Tag = iu.Shape
						Next

						_sysShapeDic.Add(New GeneralRegistTypeData(GeneralRegistTypeData.Types.名称), nameText)
						nameText.Tag = iu.Shape
					End If
				End If
				addCount += 1
			Next remoteController
		End If

	End Sub

	''' <summary>
	''' Same as the layered overload with the power-source layer as the target.
	''' </summary>
	Private Function AddMarkForPowerSupplyWiring(ByVal lineTypeShape As SdoShape, ByVal type As WireTypeKeys) As List(Of SdoShape)
		Return Me.AddMarkForPowerSupplyWiring(lineTypeShape, type, PowerSourceLayerName)
	End Function

	''' <summary>
	''' For line and polyline shapes, the mark goes at the midpoint of the longest segment. Its
	''' angle is normalized to degrees and counts as vertical strictly inside 45–135 or 225–315, so
	''' 90° is vertical while exactly 45° stays horizontal. Any other shape uses its rectangle's
	''' center and horizontal strokes.
	''' </summary>
	Private Function AddMarkForPowerSupplyWiring(ByVal lineTypeShape As SdoShape, ByVal type As WireTypeKeys, ByVal layerKey As String) As List(Of SdoShape)

		Dim centerLocation As New SdoPoint(0, 0)

		'描画するマークの向き（基本は横）
		Dim verticalFlag As Boolean = False

		If TypeOf lineTypeShape Is SdoLineShape OrElse TypeOf lineTypeShape Is SdoPolylineShape Then
			Dim l As SdoLine = lineTypeShape.Vertexes.GetMaxDistanceLine(False)

			Dim center As SdoPoint = l.GetMiddlePoint
			Dim deg As Double = SdoMath.RepairDegrees(SdoMath.Degrees(l.GetAngle))
			centerLocation.X = center.X
			centerLocation.Y = center.Y

			'縦の線の場合はフラグを立てる
			If (deg > 45 AndAlso deg < 135) OrElse (deg > 225 AndAlso deg < 315) Then
				verticalFlag = True
			End If

		Else

			centerLocation = lineTypeShape.RectRegion.Center
		End If
		Return Me.AddMarkForPowerSupplyWiring(lineTypeShape.OwnerCollection.Page, centerLocation, type, layerKey, verticalFlag)
	End Function

	''' <summary>
	''' Every stroke starts as a line from the origin to (5·scale, 10·scale), then is moved by its
	''' pin and rotated, 90° when vertical and -10° otherwise. Strokes are spaced one mark width
	''' apart. The returned list lets callers register and tag each stroke.
	''' </summary>
	Private Function AddMarkForPowerSupplyWiring(ByVal page As SdoPage, ByVal centerLocation As SdoPoint, ByVal type As WireTypeKeys, ByVal layerKey As String, ByVal verticalFlag As Boolean, Optional ByVal scale As Double = 1) As List(Of SdoShape)

		Dim markSize As New SdoSize(5 * scale, 10 * scale)

		Dim result As New List(Of SdoShape)

		'マークの追加
		If verticalFlag Then
			'縦の場合
			Dim line As SdoLineShape
			line = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(markSize.Width, markSize.Height))
			InitializeShape(line, layerKey)
			line.Pin = centerLocation
			line.Angle = 90
			line.Refresh()
			result.Add(line)

			line = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(markSize.Width, markSize.Height))
			InitializeShape(line, layerKey)
			line.Pin = New SdoPoint(centerLocation.X, centerLocation.Y - markSize.Width)
			line.Angle = 90
			line.Refresh()
			result.Add(line)

			' Relies on the enum ordering of the wire-type keys: each threshold exceeded adds one
			' more stroke.
			If type > WireTypeKeys.二本 Then
				line = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(markSize.Width, markSize.Height))
				InitializeShape(line, layerKey)
				line.Pin = New SdoPoint(centerLocation.X, centerLocation.Y + markSize.Width)
				line.Angle = 90
				line.Refresh()
				result.Add(line)
			End If

			If type > WireTypeKeys.三本 Then
				line = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(markSize.Width, markSize.Height))
				InitializeShape(line, layerKey)
				line.Pin = New SdoPoint(centerLocation.X, centerLocation.Y + markSize.Width * 2)
				line.Angle = 90
				line.Refresh()
				result.Add(line)
			End If

			If type > WireTypeKeys.四本 Then
				line = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(markSize.Width, markSize.Height))
				InitializeShape(line, layerKey)
				line.Pin = New SdoPoint(centerLocation.X, centerLocation.Y - markSize.Width * 2)
				line.Angle = 90
				line.Refresh()
				result.Add(line)
			End If

		Else
			'横の場合
			Dim line As SdoLineShape

			line = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(markSize.Width, markSize.Height))
			InitializeShape(line, layerKey)
			' Horizontal placement order is -w/2, +w/2, 0, +w, -w from the center; with scale 1 at
			' (100,50), a two-wire mark has pins at X 97.5 and 102.5, and a third stroke lands at
			' 100.
			line.Pin = New SdoPoint(centerLocation.X - (markSize.Width / 2), centerLocation.Y)
			line.Angle = -10
			line.Refresh()
			result.Add(line)

			line = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(markSize.Width, markSize.Height))
			InitializeShape(line, layerKey)
			line.Pin = New SdoPoint(centerLocation.X + (markSize.Width / 2), centerLocation.Y)
			line.Angle = -10
			line.Refresh()
			result.Add(line)

			If type > WireTypeKeys.二本 Then
				line = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(markSize.Width, markSize.Height))
				InitializeShape(line, layerKey)
				line.Pin = New SdoPoint(centerLocation.X, centerLocation.Y)
				line.Angle = -10
				line.Refresh()
				result.Add(line)
			End If

			If type > WireTypeKeys.三本 Then
				line = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(markSize.Width, markSize.Height))
				InitializeShape(line, layerKey)
				line.Pin = New SdoPoint(centerLocation.X + markSize.Width, centerLocation.Y)
				line.Angle = -10
				line.Refresh()
				result.Add(line)
			End If

			If type > WireTypeKeys.四本 Then
				line = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(markSize.Width, markSize.Height))
				InitializeShape(line, layerKey)
				line.Pin = New SdoPoint(centerLocation.X - markSize.Width, centerLocation.Y)
				line.Angle = -10
				line.Refresh()
				result.Add(line)
			End If
		End If
		Return result
	End Function

	''' <summary>
	''' Ventilator and ERVKit tags are wrapped in AutoWiringTarget so both expose GroupControl and
	''' GroupName. Shapes with other tags, or with GroupControl None, join no group. All shapes are
	''' still passed to drawGroupSettings together with the groups.
	''' </summary>
	Private Sub drawGroupSettingsVentilators(ByVal page As SdoPage, ByVal ts As TubingSystem, ByVal inUnitShapes As List(Of SdoShape), ByVal targetLayer As String, ByRef lines As List(Of List(Of Point)), ByRef lineParents As List(Of SdoShape))

		Dim groupDictionary As New Dictionary(Of String, List(Of SdoShape))

		For Each s In inUnitShapes
			Dim atg As IAutoWiringTarget = Nothing

			If TypeOf s.Tag Is Ventilator Then
				atg = New AutoWiringTarget(Of Ventilator)(s.Tag)
			End If

			If TypeOf s.Tag Is ERVKit Then
				atg = New AutoWiringTarget(Of ERVKit)(s.Tag)
			End If

			If atg IsNot Nothing Then
				If atg.GroupControl <> GroupControlStats.None Then
					If Not groupDictionary.ContainsKey(atg.GroupName) Then
						groupDictionary(atg.GroupName) = New List(Of SdoShape)
					End If

					groupDictionary(atg.GroupName).Add(s)

				End If

			End If

		Next

		Me.drawGroupSettings(page, ts, inUnitShapes, targetLayer, lines, lineParents, groupDictionary)

	End Sub

	''' <summary>
	''' Same grouping as for ventilators, read directly from IndoorUnit tags. Shapes keep their
	''' inUnitShapes order inside each group, and lines and lineParents are handed through ByRef
	''' unchanged here.
	''' </summary>
	Private Sub drawGroupSettingsIndoors(ByVal page As SdoPage, ByVal ts As TubingSystem, ByVal inUnitShapes As List(Of SdoShape), ByVal targetLayer As String, ByRef lines As List(Of List(Of Point)), ByRef lineParents As List(Of SdoShape))


		Dim groupDictionary As New Dictionary(Of String, List(Of SdoShape))

		For Each s As SdoShape In inUnitShapes
			If s.Tag IsNot Nothing Then
				If TypeOf s.Tag Is IndoorUnit Then
					Dim iu As IndoorUnit = DirectCast(s.Tag, IndoorUnit)
					If iu.GroupControl <> GroupControlStats.None Then
						If Not groupDictionary.ContainsKey(iu.GroupName) Then
							groupDictionary(iu.GroupName) = New List(Of SdoShape)
						End If

						groupDictionary(iu.GroupName).Add(s)

					End If

				End If

			End If

		Next

		Me.drawGroupSettings(page, ts, inUnitShapes, targetLayer, lines, lineParents, groupDictionary)

	End Sub


End Class
