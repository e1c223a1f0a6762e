' Builds the text-and-symbol annotation block that labels a tubing system's units on an exported
' CAD page. CreateOutDootUnitsText stacks the outdoor-unit label lines, then appends one capacity
' row for each enabled document option and groups everything on the unit layer. Each row comes
' from CreateIndoorUnitComment or CreateOutdoorUnitComment, which both take their marker from
' CreateSymbol. The row routines hand the last text shape they draw back through the ByRef
' textShape, and the caller positions the next row from that shape, so rows must be drawn in
' sequence. Two helpers split strings into lines, one by measured pixel width and one by a fixed
' character count.
Imports System.Collections.Generic
Imports System.Text
Imports System.Drawing
Imports System.Windows.Forms
Imports Belnedex.DrawingObjects

Partial Public Class CadDataExportPage

#Region "Constants"

#End Region

#Region "Members"

#End Region

#Region "Methods"

#Region "For Unit Common"
    ''' <summary>
    ''' Draws one capacity row for an indoor unit: a marker, then the cooling and sensible values in
    ''' blue, the heating value in red, and the capacity unit label. Values come from unitString as
    ''' [cooling, sensible, heating, unit label], all formatted through the document's UnitSetting.
    ''' Nothing is drawn if the unit has no system, the system has no document, the document has no
    ''' unit setting, or the key is not one of the four capacity keys. On return, textShape holds
    ''' the unit label shape so the caller can place the next row under it.
    ''' </summary>
    Private Sub CreateIndoorUnitComment(page As SdoPage, ByRef textPin As SdoPoint, ByRef textShape As SdoTextShape, iu As VALVIRIO.SystemDrawing.Model.IndoorUnit, indoorUnitCommentKeys As TubingSystemDrawing.UnitCommentKeys, ByRef shapeList As SdoShapeList)
        Dim ownerSystem As VALVIRIO.SystemDrawing.Model.TubingSystem = iu.TubingSystem


        Dim unitString As String()

        unitString = Nothing
        Dim symbolShape As SdoShape = Nothing
        If ownerSystem Is Nothing Then
            Return
        End If
        Dim ownerDocument As VALVIRIO.SystemDrawing.Model.Document = ownerSystem.Document
        If ownerDocument Is Nothing Then
            Return
        End If
        Dim currentUnitSetting As VALVIRIO.SystemDrawing.Model.UnitSetting = ownerDocument.UnitSetting
        If currentUnitSetting Is Nothing Then
            Return
        End If
        ' Never changed below, so the sensible value is always appended to the cooling text after
        ' " /".
        Dim displaySymbol As Boolean = True

        Select Case indoorUnitCommentKeys
            Case TubingSystemDrawing.UnitCommentKeys.RatedCapacity
                symbolShape = CreateSymbol(page, indoorUnitCommentKeys, iu.Room IsNot Nothing)
                ' For IMS systems the rated cooling and heating values are looked up in the
                ' combination by this unit's key, and the sensible slot is filled with a formatted
                ' zero.
                If ownerSystem.IsIMS Then
                    unitString = New String() _
                         {
                            currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, ownerSystem.IMSCombination.IuRatedCools(iu.Key), False, False),
                            currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, 0D, False, False),
                            currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, ownerSystem.IMSCombination.IuRatedHeats(iu.Key), False, False),
                            UnitSetting.PhysicalUnitText(currentUnitSetting.GetUnitType(PhysicalUnitType.Capacity))
                         }
                Else
                    unitString = New String() _
                        {
                        currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.Master(False).CoolCapacity, False, False),
                        currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.Master(False).SenesibleCapacity, False, False),
                        currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.Master(False).HeatCapacity(ownerSystem.UseHeatMax), False, False),
                        UnitSetting.PhysicalUnitText(currentUnitSetting.GetUnitType(PhysicalUnitType.Capacity))
                        }
                End If

            ' Every capacity case passes whether the unit has a room, and CreateSymbol uses that
            ' flag only to draw a square outline for the corrected-capacity marker.
            Case TubingSystemDrawing.UnitCommentKeys.RequiredCapacity
                symbolShape = CreateSymbol(page, indoorUnitCommentKeys, iu.Room IsNot Nothing)
                unitString = New String() _
                    {
                    currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.RequiredCooling, False, False),
                    currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.RequiredSensible, False, False),
                    currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.RequiredHeating, False, False),
                    UnitSetting.PhysicalUnitText(currentUnitSetting.GetUnitType(PhysicalUnitType.Capacity))
                    }
            Case TubingSystemDrawing.UnitCommentKeys.CorrectedCapacity
                symbolShape = CreateSymbol(page, indoorUnitCommentKeys, iu.Room IsNot Nothing)
                unitString = New String() _
                    {
                    currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.CorrectedCooling, False, False),
                    currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.CorrectedSensible, False, False),
                    currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.CorrectedHeating, False, False),
                    UnitSetting.PhysicalUnitText(currentUnitSetting.GetUnitType(PhysicalUnitType.Capacity))
                    }
            Case TubingSystemDrawing.UnitCommentKeys.Capabilities
                symbolShape = CreateSymbol(page, indoorUnitCommentKeys, iu.Room IsNot Nothing)
                unitString = New String() _
                    {
                    currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.CapabilityCooling, False, False),
                    currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.CapabilitySensible, False, False),
                    currentUnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.CapabilityHeating, False, False),
                    UnitSetting.PhysicalUnitText(currentUnitSetting.GetUnitType(PhysicalUnitType.Capacity))
                    }
            Case Else
                Return
        End Select

        Dim symbolSpacing As Double = 0.0R
        Dim fontSize As Double = 1.0R
        Dim text As String

        ' Moves down one row, using the height of the shape the caller passed in, which is the
        ' previous row's last text.
        textPin.Y -= textShape.Height

        text = unitString(0)
        If displaySymbol Then
            text &= " /" & unitString(1)
        End If

        symbolSpacing += 0.0R
        ' The first text starts one symbol width to the right of the pin. symbolSpacing is still
        ' zero here, so the symbol width is the only offset.
        textShape = AddText(page, text, BlueTextLayerName, New SdoPoint(textPin.X + symbolSpacing + symbolShape.Width, textPin.Y), 0, fontSize)
        ' The marker is pinned one _symbolSize width left of the text pin and half a text height
        ' below it, which places it just before the cooling text.
        symbolShape.Pin = New SdoPoint(textShape.Pin.X - _symbolSize.Width, textShape.Pin.Y - textShape.Height / 2.0R)
        symbolShape.Refresh()
        textShape.Refresh()
        shapeList.Add(symbolShape)
        shapeList.Add(textShape)

        ' Cooling-only units skip the red heating text. Example: pin X = 100, symbol width 10,
        ' cooling text width 40. The cooling text sits at 110 and the heating text at 100 + (40 +
        ' 10) = 150.
        If iu.IsCoolingOnly = False Then
            text = unitString(2)
            symbolSpacing += (textShape.Width + symbolShape.Width)
            textShape = AddText(page, text, RedTextLayerName, New SdoPoint(textPin.X + symbolSpacing, textPin.Y), 0, fontSize)
            textShape.Refresh()
            shapeList.Add(textShape)
        End If

        text = unitString(3)
        ' When heating was drawn, textShape is the heating text. Continuing the example with a
        ' heating width of 30, the label lands at 100 + 50 + 30 = 180. For a cooling-only unit,
        ' textShape is still the cooling text and the symbol width is added here instead, giving
        ' 100 + 40 + 10 = 150.
        symbolSpacing += (textShape.Width + If(iu.IsCoolingOnly, symbolShape.Width, 0.0R))
        textShape = AddText(page, text, IndoorUnitTextLayerName, New SdoPoint(textPin.X + symbolSpacing, textPin.Y), 0, fontSize)
        textShape.Refresh()
        shapeList.Add(textShape)
    End Sub

    ''' <summary>
    ''' Builds the marker drawn before a capacity row as a group on the indoor unit text layer. All
    ''' four keys share an outline, a circle whose diameter is _symbolSize.Width; a room unit's
    ''' corrected-capacity marker uses a square instead. Each key then adds its own mark. Callers
    ''' only pass the four handled keys, so a group is always returned to them.
    ''' </summary>
    Private Function CreateSymbol(page As SdoPage, unitCommentKey As TubingSystemDrawing.UnitCommentKeys, isRoom As Boolean) As SdoShape
        Dim symbolShape As SdoShape = Nothing
        Dim shapeList As New SdoShapeList
        Dim circleshape As SdoShape = Nothing

        If isRoom AndAlso unitCommentKey = TubingSystemDrawing.UnitCommentKeys.CorrectedCapacity Then
            ' The square is centred on the origin with corners at plus and minus half of
            ' _symbolSize on each axis, so it lines up with the circle's bounds.
            circleshape = page.Shapes.AddRectangle(New SdoPoint(-_symbolSize.Width / 2.0R, -_symbolSize.Height / 2.0R), New SdoPoint(_symbolSize.Width / 2.0R, _symbolSize.Height / 2.0R), page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
        Else
            circleshape = page.Shapes.AddCircle(New SdoPoint(0.0R, 0.0R), _symbolSize.Width / 2.0R, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
        End If

        Select Case unitCommentKey

            Case TubingSystemDrawing.UnitCommentKeys.RatedCapacity
                shapeList.Add(circleshape)
                symbolShape = page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                symbolShape.Refresh()
            Case TubingSystemDrawing.UnitCommentKeys.RequiredCapacity
                ' Adds a right-pointing chevron inside the outline. With a 10 x 10 symbol size,
                ' the vertices are (-2, 3), (3, 0) and (-2, -3).
                Dim polyLine As SdoPolylineShape = page.Shapes.AddPolyline(page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)

                polyLine.Vertexes.Add(New SdoPoint(-2.0R, _symbolSize.Height / 2.0R - 2.0R))
                polyLine.Vertexes.Add(New SdoPoint(_symbolSize.Width / 2.0R - 2.0R, 0.0R))
                polyLine.Vertexes.Add(New SdoPoint(-2.0R, -_symbolSize.Height / 2.0R + 2.0R))
                polyLine.Refresh()

                shapeList.Add(circleshape)
                shapeList.Add(polyLine)

                symbolShape = page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                symbolShape.Refresh()

            Case TubingSystemDrawing.UnitCommentKeys.CorrectedCapacity
                ' Two 4-unit horizontal strokes at y = 2 and y = -2 sit across the centre of the
                ' outline.
                Dim topLine As SdoLineShape = page.Shapes.AddLine(New SdoPoint(-2.0R, 2.0R), New SdoPoint(2.0R, 2.0R), page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                Dim bottomLine As SdoLineShape = page.Shapes.AddLine(New SdoPoint(-2.0R, -2.0R), New SdoPoint(2.0R, -2.0R), page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)

                shapeList.Add(circleshape)
                shapeList.Add(topLine)
                shapeList.Add(bottomLine)
                symbolShape = page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                symbolShape.Refresh()

            Case TubingSystemDrawing.UnitCommentKeys.Capabilities
                ' Adds an inner concentric circle whose radius is 3 less than the outline's. With
                ' a symbol width of 10, the radius is 5 - 3 = 2.
                Dim center As SdoShape = page.Shapes.AddCircle(New SdoPoint(0.0R, 0.0R), _symbolSize.Width / 2.0R - 3.0R, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)

                shapeList.Add(circleshape)
                shapeList.Add(center)
                symbolShape = page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                symbolShape.Refresh()
        End Select
        Return symbolShape
    End Function

    ''' <summary>
    ''' Returns the grouped outdoor-unit label for _systemItem, anchored relative to pt. The label
    ''' holds a header line and a drawing number when the system has outdoor units, or the system
    ''' text when it has none. A model-name line follows when one can be found, then the enabled
    ''' capacity rows, an optional "Cooling Only" line and an optional set number.
    ''' </summary>
    Private Function CreateOutDootUnitsText(page As SdoPage, pt As SdoPoint, layerKey As String) As SdoShape
        Dim textShape As SdoTextShape = Nothing
        Dim outdoorUnitText As New List(Of String)
        Dim master As VALVIRIO.SystemDrawing.Model.FixedOutdoorUnit = Nothing
        Dim shapeList As New SdoShapeList

        Dim units As VALVIRIO.SystemDrawing.Model.OutdoorUnits
        Dim unit As VALVIRIO.SystemDrawing.Model.FixedOutdoorUnit

        Dim figure As VALVIRIO.SystemDrawing.Model.IndoorUnit = Nothing

        ' A large PAC system takes its units from the first system position. It also picks its
        ' first indoor unit, if any, so the capacity rows below describe that indoor unit instead
        ' of the outdoor unit.
        If _systemItem.isLargePAC Then
            units = _systemItem.LargePACUnits(GlobalModule.LargePACSysPos.System1).Units
            unit = _systemItem.LargePACUnits(GlobalModule.LargePACSysPos.System1).SetUnit

            If _systemItem.IndoorUnits.Any Then
                figure = _systemItem.IndoorUnits.ItemAt(0)
            End If
        Else
            units = _systemItem.OutdoorUnits
            unit = _systemItem.SetOutdoorUnit
        End If

        If units.Count > 0 Then
            outdoorUnitText.Add(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0002F0028"))
            ' An empty drawing number or system text is replaced by a single space, so the line
            ' still takes its slot in the stack.
            outdoorUnitText.Add(If(units.Typical.DrawingNumber.Length > 0, units.Typical.DrawingNumber, " "))

        Else
            outdoorUnitText.Add(If(_systemItem.Text.Length > 0, _systemItem.Text, " "))
        End If

        ' The model name comes from the set unit, using the system's anti-corrosion flag. Failing
        ' that, it is the typical unit's temporary name when non-empty, or else its generated
        ' name. With no set unit and no units, no model line is added and master stays Nothing.
        If unit IsNot Nothing Then

            Dim vUnitName As String = String.Empty
            vUnitName = unit.ModelName(_systemItem.AntiCorrosion)
            outdoorUnitText.Add(vUnitName)
            master = unit

        Else

            If (units.Count > 0) Then

                If (units.Typical.TemporaryModelName.Length > 0) Then

                    outdoorUnitText.Add(units.Typical.TemporaryModelName)
                    master = units.Typical.Master

                Else

                    outdoorUnitText.Add(units.Typical.GetModelName)
                    master = units.Typical.Master

                End If

            End If

        End If


        Dim fontSize As Double = 1.0R

        For index As Integer = 0 To outdoorUnitText.Count - 1
            textShape = AddText(page, outdoorUnitText(index), UnitLayerName, New SdoPoint(0.0R, 0.0R), 0, fontSize)
            ' Each line is pinned 23 below pt and one line height further down per index. With
            ' pt.Y = 200 and a height of 12, the lines sit at 177, 165 and 153.
            textShape.Pin = New SdoPoint(pt.X, pt.Y - CDbl(index) * textShape.Height - 23.0R)
            textShape.Refresh()
            shapeList.Add(textShape)
        Next index

        ' Capacity rows, the cooling-only line and the set number are only added when the system
        ' has outdoor units. Each one is placed below the current textShape, which the row
        ' routines replace with their last drawn shape.
        If units.Count > 0 Then

            Dim ratedComponent As Boolean = _systemItem.OwnerCollection.Document.Properties.ShowRatedCapacity
            Dim requiredComponent As Boolean = _systemItem.OwnerCollection.Document.Properties.ShowRquiredCapacity
            Dim correctedComponent As Boolean = _systemItem.OwnerCollection.Document.Properties.ShowCorrectedCapacity
            Dim capabilitiesComponent As Boolean = _systemItem.OwnerCollection.Document.Properties.ShowCapabillities

            If ratedComponent Then
                ' When a large PAC indoor unit was picked, the row shows that unit's values.
                ' Otherwise it shows outdoor values for master, which may be Nothing when no unit
                ' was found.
                If figure IsNot Nothing Then
                    CreateIndoorUnitComment(page, New SdoPoint(pt.X, textShape.Pin.Y), textShape, figure, TubingSystemDrawing.UnitCommentKeys.RatedCapacity, shapeList)
                Else
                    CreateOutdoorUnitComment(page, New SdoPoint(pt.X, textShape.Pin.Y), textShape, master, TubingSystemDrawing.UnitCommentKeys.RatedCapacity, shapeList)
                End If
            End If
            If requiredComponent Then
                If figure IsNot Nothing Then
                    CreateIndoorUnitComment(page, New SdoPoint(pt.X, textShape.Pin.Y), textShape, figure, TubingSystemDrawing.UnitCommentKeys.RequiredCapacity, shapeList)
                Else
                    CreateOutdoorUnitComment(page, New SdoPoint(pt.X, textShape.Pin.Y), textShape, master, TubingSystemDrawing.UnitCommentKeys.RequiredCapacity, shapeList)
                End If
            End If
            If correctedComponent Then
                If figure IsNot Nothing Then
                    CreateIndoorUnitComment(page, New SdoPoint(pt.X, textShape.Pin.Y), textShape, figure, TubingSystemDrawing.UnitCommentKeys.CorrectedCapacity, shapeList)
                Else
                    CreateOutdoorUnitComment(page, New SdoPoint(pt.X, textShape.Pin.Y), textShape, master, TubingSystemDrawing.UnitCommentKeys.CorrectedCapacity, shapeList)
                End If
            End If
            ' The "Cooling Only" line is placed one text height below the last drawn shape.
            If _systemItem.UnitType = UnitTypeKeys.CoolOnly OrElse
                _systemItem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then

                textShape = AddText(page, "Cooling Only", UnitLayerName, New SdoPoint(pt.X, textShape.Pin.Y - textShape.Height), 0, fontSize)
                shapeList.Add(textShape)
            End If
            If _systemItem.IsAvailableStdCombi Then
                Dim combi As String = _systemItem.GetSetNumber

                ' The set number follows the same rule, one text height below whichever shape was
                ' drawn last.
                textShape = AddText(page, combi, UnitLayerName, New SdoPoint(pt.X, textShape.Pin.Y - textShape.Height), 0, fontSize)
                shapeList.Add(textShape)
            End If

        End If

        ' group化
        Dim unitGroupShape As SdoGroupShape = page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(UnitLayerName).Key)
        unitGroupShape.PinType = 0
        unitGroupShape.Refresh()

        Return unitGroupShape

    End Function

    ''' <summary>
    ''' Draws one capacity row for the system's outdoor side: a marker, the cooling value in blue,
    ''' the heating value in red unless the system is cooling-only, then the capacity unit label.
    ''' Only the rated, required and corrected keys draw anything; any other key returns before
    ''' drawing. Both capacities start at zero, and a value stays zero when its source yields
    ''' nothing.
    ''' </summary>
    Private Sub CreateOutdoorUnitComment(page As SdoPage, ByRef textPin As SdoPoint, ByRef textShape As SdoTextShape, ou As VALVIRIO.SystemDrawing.Model.FixedOutdoorUnit, unitCommentKeys As TubingSystemDrawing.UnitCommentKeys, ByRef shapeList As SdoShapeList)
        Dim unitString As String() = Nothing

        Dim coolCapacity = CDec(0)
        Dim heatCapacity = CDec(0)

        Dim symbolShape As SdoShape = Nothing
        Dim displaySymbol As Boolean
        Dim symbolSpacing As Double
        Dim unit As String

        Select Case unitCommentKeys
            Case TubingSystemDrawing.UnitCommentKeys.RatedCapacity
                ' LC and RAC systems read rated values from detail data keyed by the outdoor unit.
                ' If that lookup returns False, both values remain zero.
                If _systemItem.IsLC OrElse _systemItem.IsRAC Then
                    Dim lcDetail As FixedDatas.LCDetailData = Nothing
                    If _systemItem.GetLCDetailData(lcDetail, ou.Key, -1) Then
                        coolCapacity = lcDetail.CoolRated
                        heatCapacity = lcDetail.HeatRated
                    End If
                ElseIf _systemItem.IsIMS Then
                    coolCapacity = _systemItem.IMSCombination.CoolCapacity
                    heatCapacity = _systemItem.IMSCombination.HeatCapacity
                Else
                    ' The system's set outdoor unit is preferred over the ou argument whenever it
                    ' exists.
                    coolCapacity = If(_systemItem.SetOutdoorUnit Is Nothing, ou.CoolCapacity, _systemItem.SetOutdoorUnit.CoolCapacity)
                    heatCapacity = If(_systemItem.SetOutdoorUnit Is Nothing, ou.HeatCapacity(_systemItem.UseHeatMax), _systemItem.SetOutdoorUnit.HeatCapacity(_systemItem.UseHeatMax))
                End If

                symbolShape = CreateSymbol(page, unitCommentKeys, False)
            Case TubingSystemDrawing.UnitCommentKeys.RequiredCapacity
                ' Required and corrected capacities are system totals and do not depend on ou.
                coolCapacity = _systemItem.IURequiredSumCool
                heatCapacity = _systemItem.IURequiredSumHeat

                symbolShape = CreateSymbol(page, unitCommentKeys, False)
            Case TubingSystemDrawing.UnitCommentKeys.CorrectedCapacity
                coolCapacity = _systemItem.CorrectedOUCapacityCool
                heatCapacity = _systemItem.CorrectedOUCapacityHeat

                symbolShape = CreateSymbol(page, unitCommentKeys, False)
            Case Else
                Return
        End Select

        ' Unlike the indoor routine, this flag is True for cooling-only unit types, and it
        ' suppresses the heating text.
        displaySymbol = _systemItem.UnitType = UnitTypeKeys.CoolOnly OrElse
                        _systemItem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency
        ' unitString is laid out as [cooling, heating, unit label]. There is no sensible value on
        ' the outdoor side.
        unitString = New String() _
            {
            _systemItem.Document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, coolCapacity, False, False),
            _systemItem.Document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, heatCapacity, False, False),
            UnitSetting.PhysicalUnitText(_systemItem.Document.UnitSetting.GetUnitType(PhysicalUnitType.Capacity))
            }

        symbolSpacing = 0.0R

        ' Steps down one row using the height of the caller's last text shape.
        textPin.Y -= textShape.Height

        unit = unitString(0)
        ' This gap of 10 makes the outdoor row start further right than the indoor one. The text
        ' is pinned at pin X + 10 + symbol width, and the marker at pin X + symbol width.
        symbolSpacing += 10.0R
        textShape = AddText(page, unit, BlueTextLayerName, New SdoPoint(textPin.X + symbolSpacing + symbolShape.Width, textPin.Y), 0, 1.0R)
        symbolShape.Pin = New SdoPoint(textPin.X + symbolShape.Width, textShape.Pin.Y - textShape.Height / 2.0R)
        shapeList.Add(symbolShape)
        shapeList.Add(textShape)
        symbolShape.Refresh()
        textShape.Refresh()

        If displaySymbol = False Then
            unit = unitString(1)
            ' Example: symbol width 10 and cooling text width 40. After the initial 10, spacing
            ' becomes 10 + 40 + 10 = 60, so the heating text sits at pin X + 60.
            symbolSpacing += (textShape.Width + symbolShape.Width)
            textShape = AddText(page, unit, RedTextLayerName, New SdoPoint(textPin.X + symbolSpacing, textPin.Y), 0, 1.0R)
            textShape.Refresh()
            shapeList.Add(textShape)
        End If

        unit = unitString(2)
        ' If heating was drawn, its width is added, for example 30, which puts the label at pin X
        ' + 90. For cooling-only, the cooling width plus the symbol width are added instead, which
        ' puts the label at pin X + 60.
        symbolSpacing += (textShape.Width + If(displaySymbol, symbolShape.Width, 0.0R))
        textShape = AddText(page, unit, UnitLayerName, New SdoPoint(textPin.X + symbolSpacing, textPin.Y), 0, 1.0R)
        textShape.Refresh()
        ' The unit label is the last shape, so it is the one the ByRef textShape hands back to the
        ' caller.
        shapeList.Add(textShape)
    End Sub

    ''' <summary>
    ''' Wraps text greedily into lines whose pixel width, measured with TextRenderer in
    ''' _textFontName at size 15, does not exceed width. Characters are added one at a time. When
    ''' adding the next character would overflow, the current line is emitted and a new line starts
    ''' with that character. Text that already fits comes back as a single element.
    ''' </summary>
    Private Function CreateTextLength(text As String, width As Double) As List(Of String)
        Dim outputText As New List(Of String)

        Dim measureFont As New Font(_textFontName, 15)
        Dim size = TextRenderer.MeasureText(text, measureFont)
        Dim testText As String
        Dim buildText As String

        If size.Width > width Then
            buildText = ""
            For index = 0 To text.Length - 1
                testText = buildText & text(index)
                size = TextRenderer.MeasureText(testText, measureFont)
                If size.Width > width Then
                    outputText.Add(buildText)
                    buildText = text(index)
                Else
                    buildText = buildText & text(index)
                End If
            Next index
            ' Adds the remaining partial line. It is empty only when the loop never ran.
            If buildText.Count > 0 Then
                outputText.Add(buildText)
            End If
        Else
            outputText.Add(text)
        End If
        ' The measuring font is created per call and disposed here.
        measureFont.Dispose()
        Return outputText
    End Function

    ''' <summary>
    ''' Cuts text into consecutive chunks of exactly length characters, with a shorter final chunk
    ''' for the remainder. For example, "ABCDEFGHIJKLM" with length 10 gives "ABCDEFGHIJ" and "KLM".
    ''' An empty string gives an empty list.
    ''' </summary>
    Private Function CreateText(text As String, Optional length As Integer = 10) As List(Of String)


        Dim outText As New List(Of String)

        Dim testWork = text

        While testWork.Length > length
            outText.Add(testWork.Substring(0, length))

            testWork = testWork.Substring(length, testWork.Length - length)
        End While
        ' Adds the remainder only when it is non-empty. A text length that is an exact multiple of
        ' length therefore produces no trailing empty chunk.
        If testWork.Length > 0 Then
            outText.Add(testWork)
        End If

        Return outText
    End Function

#End Region

#End Region

End Class
