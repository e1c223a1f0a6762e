' Builds and maintains the text labels drawn next to indoor units on a tubing system page, and
' provides drawing helpers. For each indoor unit the label is a row of cooling, sensible and
' heating capacity figures plus a capacity unit label, and a separate duct-sensible line. Each
' label is a Comment in the tubing system's Comments collection, found again by its Status key and
' by reference identity of OwnerObject, so a later call moves and rewrites the same shapes instead
' of adding new ones. The Remove methods delete both the page shapes and the Comment entries. The
' other helpers draw a grayscale copy of an image, place tube size text, draw a row of slash marks
' and clear shapes by layer.
Imports System.Collections.Generic
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Math
Imports Belnedex.DrawingObjects
Imports ST.Common

Partial Public Class TubingSystemDrawing

    ''' <summary>
    ''' Draws or updates one row of capacity labels for an indoor unit. textPin and textShape are
    ''' ByRef: on entry textShape must be the previous line's shape, because its height moves
    ''' textPin to start a new line. On exit it holds the last shape drawn, so the next call stacks
    ''' below it. Every shape touched is appended to shapeList. If the tubing system, its document
    ''' or the unit setting is missing, nothing happens.
    ''' </summary>
    Private Sub CreateIndoorUnitComment(ByRef textPin As SdoPoint, ByRef textShape As SdoTextShape, ByVal iu As IndoorUnit, _
    ByVal indoorUnitCommentKeys As UnitCommentKeys, ByRef shapeList As SdoShapeList)
        ' Filled by the comment search further down. When a variable stays Nothing, a new shape
        ' and Comment are created for it. Otherwise the existing shape is moved and its text
        ' replaced.
        Dim coolComment As Comment = Nothing
        Dim sensibleComment As Comment = Nothing
        Dim heatComment As Comment = Nothing
        Dim powerComment As Comment = Nothing

        Dim coolStatusKey As CommentStatusKeys
        Dim sensibleStatusKey As CommentStatusKeys
        Dim heatStatusKey As CommentStatusKeys
        Dim powerStatusKey As CommentStatusKeys
        ' Four entries in display order: cooling, sensible, heating and the capacity unit label.
        ' The later code reads them by index 0 to 3.
        Dim unitTexts As String() = Nothing
        Dim titleImage As Image = Nothing

        If Me._tubingSystem IsNot Nothing AndAlso Me._tubingSystem.Document IsNot Nothing AndAlso Me._tubingSystem.Document.UnitSetting IsNot Nothing Then
            Dim unitSet As UnitSetting = Me._tubingSystem.Document.UnitSetting
            Dim displaySensibleComment As Boolean = True

            ' Each label kind has its own set of four status keys and its own title image.
            ' RemoveIndoorUnitComment repeats this mapping, so both must change together. Any
            ' other key returns without drawing anything.
            Select Case indoorUnitCommentKeys
                Case UnitCommentKeys.RatedCapacity
                    coolStatusKey = CommentStatusKeys.IU_CoolCapacity
                    sensibleStatusKey = CommentStatusKeys.IU_SensCapacity
                    heatStatusKey = CommentStatusKeys.IU_HeatCapacity
                    powerStatusKey = CommentStatusKeys.IU_Kw

                    titleImage = My.Resources.d_rated
                    ' The large-PAC override replaces the heat rating, but cooling-only units
                    ' still end up at 0 because that check comes after it.
                    Dim tempHeatRatedCapacity As Decimal = iu.Master(False).HeatCapacity(Me._tubingSystem.UseHeatMax)
                    If Me._tubingSystem.isLargePAC AndAlso Me._tubingSystem.LargePACDetail IsNot Nothing Then
                        tempHeatRatedCapacity = Me._tubingSystem.LargePACDetail.HeatRated
                    End If
                    If iu.IsCoolingOnly Then tempHeatRatedCapacity = 0

                    ' In an IMS combination the rated cooling and heating values come from the
                    ' combination's per-unit tables, keyed by iu.Key. Sensible is always shown as
                    ' 0. The cooling-only and large-PAC heat value above is not used in this
                    ' branch.
                    If Me._tubingSystem.IsIMS Then
                        unitTexts = New String() {unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, Me._tubingSystem.IMSCombination.IuRatedCools(iu.Key), True, False),
                                                  unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, 0, True, False),
                                                  unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, Me._tubingSystem.IMSCombination.IuRatedHeats(iu.Key), True, False),
                                                  UnitSetting.PhysicalUnitText(unitSet.GetUnitType(PhysicalUnitType.Capacity))}
                    Else
                        unitTexts = New String() {unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.Master(False).CoolCapacity, True, False),
                                                  unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.Master(False).SenesibleCapacity, True, False),
                                                  unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, tempHeatRatedCapacity, True, False),
                                                  UnitSetting.PhysicalUnitText(unitSet.GetUnitType(PhysicalUnitType.Capacity))}
                    End If
                Case UnitCommentKeys.RequiredCapacity
                    coolStatusKey = CommentStatusKeys.IU_RequiredCooling
                    sensibleStatusKey = CommentStatusKeys.IU_RequiredSensible
                    heatStatusKey = CommentStatusKeys.IU_RequiredHeating
                    powerStatusKey = CommentStatusKeys.IU_RequiredKw

                    ' A unit without a room gets a different title image, but the same values.
                    titleImage = If(iu.Room Is Nothing, My.Resources.d_required_noroom, My.Resources.d_required)

                    unitTexts = New String() {unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.RequiredCooling, True, False),
                                              unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.RequiredSensible, True, False),
                                              unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.RequiredHeating, True, False),
                                              UnitSetting.PhysicalUnitText(unitSet.GetUnitType(PhysicalUnitType.Capacity))}
                Case UnitCommentKeys.CorrectedCapacity
                    coolStatusKey = CommentStatusKeys.IU_CorrectedCooling
                    sensibleStatusKey = CommentStatusKeys.IU_CorrectedSensible
                    heatStatusKey = CommentStatusKeys.IU_CorrectedHeating
                    powerStatusKey = CommentStatusKeys.IU_CorrectedKw

                    titleImage = My.Resources.d_corrected
                    Dim tempCorrectedHeatCapacity As Decimal = iu.CorrectedHeating
                    If iu.IsCoolingOnly Then tempCorrectedHeatCapacity = 0

                    unitTexts = New String() {unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.CorrectedCooling, True, False),
                                              unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.CorrectedSensible, True, False),
                                              unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, tempCorrectedHeatCapacity, True, False),
                                              UnitSetting.PhysicalUnitText(unitSet.GetUnitType(PhysicalUnitType.Capacity))}

                Case UnitCommentKeys.Capabilities
                    coolStatusKey = CommentStatusKeys.IU_CapabilityCooling
                    sensibleStatusKey = CommentStatusKeys.IU_CapabilitySensible
                    heatStatusKey = CommentStatusKeys.IU_CapabilityHeating
                    powerStatusKey = CommentStatusKeys.IU_CapabilityKw

                    titleImage = My.Resources.d_capacity
                    Dim tempCapabilityHeating As Decimal = iu.CapabilityHeating
                    If iu.IsCoolingOnly Then tempCapabilityHeating = 0

                    unitTexts = New String() {unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.CapabilityCooling, True, False),
                                              unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, iu.CapabilitySensible, True, False),
                                              unitSet.BaseUnitToUnitText(PhysicalUnitType.Capacity, tempCapabilityHeating, True, False),
                                              UnitSetting.PhysicalUnitText(unitSet.GetUnitType(PhysicalUnitType.Capacity))}
                Case Else
                    Exit Sub
            End Select

            ' If more than one comment matches a key and this unit, the last one in the collection
            ' wins. OwnerObject is compared by reference, not by value.
            For Each cm As Comment In Me._tubingSystem.Comments
                Select Case cm.Status
                    Case coolStatusKey
                        If cm.OwnerObject Is iu Then coolComment = cm
                    Case sensibleStatusKey
                        If cm.OwnerObject Is iu Then sensibleComment = cm
                    Case heatStatusKey
                        If cm.OwnerObject Is iu Then heatComment = cm
                    Case powerStatusKey
                        If cm.OwnerObject Is iu Then powerComment = cm
                End Select
            Next

            Dim offsetX As Double = 0
            ' Moves to a new line by subtracting the previous shape's height.
            textPin.Y -= textShape.Height
            Dim titleImageShape As SdoImageShape = Nothing
            ' Label shapes go on the comment-details layer that belongs to the unit's floor.
            Dim floorLayerKey As Integer = Me._tubingSystem.ConvertToFloorLayerKey(ReservedLayerKeys.IndoorUnitCommentDetails, iu.FloorKey)
            Dim unitText As String = unitTexts(0)
            offsetX += 0
            ' The cooling text is the first item in the row. The 10 x 10 title image is pinned at
            ' textPin, and the text starts one image width to its right.
            If coolComment Is Nothing Then
                titleImageShape = Me._tubingSystem.SdoPage.Shapes.AddImage(New SdoPoint(textPin.X + offsetX, textPin.Y), titleImage, floorLayerKey)
                titleImageShape.PinType = SdoShapePinTypes.LeftTop
                titleImageShape.Height = 10
                titleImageShape.Width = 10

                textShape = Me._tubingSystem.SdoPage.Shapes.AddText(textPin.X + offsetX + titleImageShape.Width, textPin.Y, unitText, floorLayerKey)
                textShape.PinType = SdoShapePinTypes.LeftTop
                textShape.TextFontName = "Arial"
                textShape.TextFontHeight = 10
                textShape.TextFontStyle = System.Drawing.FontStyle.Regular
                textShape.TextColor = System.Drawing.Color.Blue
                textShape.FillDraw = True
                textShape.FillColor = SpgDrawingConfig.PaperColor

                coolComment = Me._tubingSystem.Comments.Add()
                coolComment.Shape = textShape
                coolComment.ImageShape = titleImageShape
                coolComment.Status = coolStatusKey
                coolComment.OwnerObject = iu

                ' Both shapes point back to the Comment through Tag, so a click on either one
                ' resolves to the same label.
                titleImageShape.Tag = coolComment
                textShape.Tag = coolComment
            Else
                If coolComment.ImageShape IsNot Nothing Then
                    titleImageShape = coolComment.ImageShape
                Else
                    titleImageShape = Me._tubingSystem.SdoPage.Shapes.AddImage(New SdoPoint(textPin.X + offsetX, textPin.Y), titleImage, floorLayerKey)
                    titleImageShape.PinType = SdoShapePinTypes.LeftTop
                    titleImageShape.Height = 10
                    titleImageShape.Width = 10

                    coolComment.ImageShape = titleImageShape
                End If
                titleImageShape.Image = titleImage
                titleImageShape.Pin = New SdoPoint(textPin.X, textPin.Y)
                titleImageShape.Refresh()
                textShape = coolComment.Shape
                textShape.TextMarginLeft = 0
                ' Text is placed right after the 10-unit-wide image, which matches the layout used
                ' for new shapes.
                textShape.Pin = New SdoPoint(textPin.X + titleImageShape.Width, textPin.Y)
                textShape.Text = unitText
            End If
            titleImageShape.Refresh()
            shapeList.Add(titleImageShape)
            textShape.Refresh()
            shapeList.Add(textShape)

            ' offsetX adds up widths from the image's left edge. Example: a cooling text 30 wide
            ' plus the 10-wide image puts the sensible text at textPin.X + 40. A heating text
            ' would then start 40 + the sensible width further along.
            If displaySensibleComment Then
                unitText = " /" & unitTexts(1)
                offsetX += textShape.Width + titleImageShape.Width
                If sensibleComment Is Nothing Then
                    textShape = Me._tubingSystem.SdoPage.Shapes.AddText(textPin.X + offsetX, textPin.Y, unitText, floorLayerKey)
                    textShape.PinType = SdoShapePinTypes.LeftTop
                    textShape.TextFontName = "Arial"
                    textShape.TextFontHeight = 10
                    textShape.TextFontStyle = System.Drawing.FontStyle.Regular
                    textShape.TextColor = System.Drawing.Color.Blue
                    textShape.FillDraw = True
                    textShape.FillColor = SpgDrawingConfig.PaperColor

                    sensibleComment = Me._tubingSystem.Comments.Add()
                    sensibleComment.Shape = textShape
                    sensibleComment.Status = sensibleStatusKey
                    sensibleComment.OwnerObject = iu
                    textShape.Tag = sensibleComment
                Else
                    textShape = sensibleComment.Shape
                    textShape.TextMarginLeft = 0
                    ' Existing shapes are placed from the cool comment's image pin, which was set
                    ' to textPin.X above. This keeps them in line with new shapes, which use
                    ' textPin.X directly.
                    textShape.Pin = New SdoPoint(coolComment.ImageShape.Pin.X + offsetX, textPin.Y)
                    textShape.Text = unitText
                End If
                textShape.Refresh()
                shapeList.Add(textShape)
            Else
                If sensibleComment IsNot Nothing Then
                    If sensibleComment.Shape IsNot Nothing Then Me._tubingSystem.SdoPage.Shapes.Remove(sensibleComment.Shape, True)
                    Me._tubingSystem.Comments.Remove(sensibleComment)
                End If
            End If

            ' The heating text is dropped only when the unit is cooling-only and has no room. A
            ' cooling-only unit in a room still shows heating, as 0 for the rated, corrected and
            ' capability kinds.
            If iu.IsCoolingOnly AndAlso iu.Room Is Nothing Then
                If heatComment IsNot Nothing Then
                    Me._tubingSystem.SdoPage.Shapes.Remove(heatComment.Shape, True)
                    Me._tubingSystem.Comments.Remove(heatComment)
                End If
            Else
                unitText = unitTexts(2)
                ' If the sensible text was skipped, textShape is still the cooling text, so the
                ' offset carries on from that.
                offsetX += textShape.Width
                If heatComment Is Nothing Then
                    textShape = Me._tubingSystem.SdoPage.Shapes.AddText(textPin.X + offsetX, textPin.Y, unitText, floorLayerKey)
                    textShape.PinType = SdoShapePinTypes.LeftTop
                    textShape.TextFontName = "Arial"
                    textShape.TextFontHeight = 10
                    textShape.TextFontStyle = System.Drawing.FontStyle.Regular
                    textShape.TextColor = System.Drawing.Color.Red
                    textShape.FillDraw = True
                    textShape.FillColor = SpgDrawingConfig.PaperColor

                    heatComment = Me._tubingSystem.Comments.Add()
                    heatComment.Shape = textShape
                    heatComment.Status = heatStatusKey
                    heatComment.OwnerObject = iu
                    textShape.Tag = heatComment
                Else
                    textShape = heatComment.Shape
                    textShape.TextMarginLeft = 0
                    textShape.Pin = New SdoPoint(coolComment.ImageShape.Pin.X + offsetX, textPin.Y)
                    textShape.Text = unitText
                End If
                textShape.Refresh()
                shapeList.Add(textShape)
            End If

            ' The fourth entry is the capacity unit label, not a figure. It ends the row in black
            ' after the blue cooling and sensible texts and the red heating text.
            Dim powerText As String = unitTexts(3)
            ' When heating was skipped, this adds the width of the sensible text. The unit label
            ' then follows the sensible text directly.
            offsetX += textShape.Width
            If powerComment Is Nothing Then
                textShape = Me._tubingSystem.SdoPage.Shapes.AddText(textPin.X + offsetX, textPin.Y, powerText, floorLayerKey)
                textShape.PinType = SdoShapePinTypes.LeftTop
                textShape.TextFontName = "Arial"
                textShape.TextFontHeight = 10
                textShape.TextFontStyle = System.Drawing.FontStyle.Regular
                textShape.TextColor = System.Drawing.Color.Black
                textShape.FillDraw = True
                textShape.FillColor = SpgDrawingConfig.PaperColor
                powerComment = Me._tubingSystem.Comments.Add()
                powerComment.Shape = textShape
                powerComment.Status = powerStatusKey
                powerComment.OwnerObject = iu
                textShape.Tag = powerComment
            Else
                textShape = powerComment.Shape
                textShape.TextMarginLeft = 0
                textShape.Pin = New SdoPoint(coolComment.ImageShape.Pin.X + offsetX, textPin.Y)
                textShape.Text = powerText
            End If
            textShape.Refresh()
            shapeList.Add(textShape)
        End If
    End Sub

    ''' <summary>
    ''' Draws or updates the single duct-sensible line for an indoor unit, using the same ByRef pin
    ''' and shape stacking as CreateIndoorUnitComment. If the rate rounds to zero, any existing line
    ''' for the unit is removed instead, and textPin is left unchanged.
    ''' </summary>
    Private Sub CreateDuctSensibleComment(ByRef textPin As SdoPoint, ByRef textShape As SdoTextShape, ByVal iu As IndoorUnit, ByRef shapeList As SdoShapeList)
        Dim comment As Comment = Nothing

        If Me._tubingSystem IsNot Nothing AndAlso Me._tubingSystem.Document IsNot Nothing AndAlso Me._tubingSystem.Document.UnitSetting IsNot Nothing Then
            Dim unitSet As UnitSetting = Me._tubingSystem.Document.UnitSetting

            For Each cm As Comment In Me._tubingSystem.Comments
                Select Case cm.Status
                    Case CommentStatusKeys.IU_DuctSensible
                        If cm.OwnerObject Is iu Then comment = cm
                End Select
            Next

            ' Rounded to one decimal before the zero test. A rate of 0.04 becomes 0.0 and removes
            ' the label, while 0.05 becomes 0.1 and is shown.
            Dim ductSensibleRateValue As Decimal = Math.Round(iu.DuctSensibleRate, 1)
            '(20150209)Block for updating ductSensibleRateValue when it is 0.
            If ductSensibleRateValue = 0 Then
                RemoveUnitComment(iu, CommentStatusKeys.IU_DuctSensible)
                Exit Sub
            End If

            textPin.Y -= textShape.Height
            Dim floorKey = Me._tubingSystem.ConvertToFloorLayerKey(ReservedLayerKeys.IndoorUnitCommentDetails, iu.FloorKey)

            ' The label and the rate suffix are looked up by key through _langUty. The capacity is
            ' formatted together with its unit text.
            Dim ductsensibleText = Me._langUty.GetString("D0005F0076")
            Dim ductsensibleUnit = unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, iu.DuctSensible, False, False)
            Dim RateText = Me._langUty.GetString("D0020F0033")
            Dim comText As String = String.Format("{0}: {1} - {2} {3}", ductsensibleText, ductsensibleUnit, ductSensibleRateValue, RateText)

            If comment Is Nothing Then
                textShape = Me._tubingSystem.SdoPage.Shapes.AddText(textPin.X, textPin.Y, comText, floorKey)
                textShape.PinType = SdoShapePinTypes.LeftTop
                textShape.TextFontName = "Arial"
                textShape.TextFontHeight = 10
                textShape.TextFontStyle = System.Drawing.FontStyle.Regular
                textShape.TextColor = System.Drawing.Color.Black
                textShape.FillDraw = True
                textShape.FillColor = SpgDrawingConfig.PaperColor

                comment = Me._tubingSystem.Comments.Add()
                comment.Shape = textShape
                comment.Status = CommentStatusKeys.IU_DuctSensible
                comment.OwnerObject = iu
                textShape.Tag = comment
            Else
                textShape = comment.Shape
                textShape.TextMarginLeft = 0
                textShape.Pin = New SdoPoint(textPin.X, textPin.Y)
                textShape.Text = comText
            End If
            textShape.Refresh()
            shapeList.Add(textShape)
        End If
    End Sub


    ''' <summary>
    ''' Removes all four capacity labels of one kind from an indoor unit. It uses the same
    ''' key-to-status mapping as CreateIndoorUnitComment. An unknown kind does nothing.
    ''' </summary>
    Private Sub RemoveIndoorUnitComment(ByVal iu As IndoorUnit, ByVal indoorUnitCommentKeys As UnitCommentKeys)
        Dim coolStatusKey As CommentStatusKeys
        Dim sensibleStatusKey As CommentStatusKeys
        Dim heatStatusKey As CommentStatusKeys
        Dim powerStatusKey As CommentStatusKeys

        Select Case indoorUnitCommentKeys
            Case UnitCommentKeys.RatedCapacity
                coolStatusKey = CommentStatusKeys.IU_CoolCapacity
                sensibleStatusKey = CommentStatusKeys.IU_SensCapacity
                heatStatusKey = CommentStatusKeys.IU_HeatCapacity
                powerStatusKey = CommentStatusKeys.IU_Kw
            Case UnitCommentKeys.RequiredCapacity
                coolStatusKey = CommentStatusKeys.IU_RequiredCooling
                sensibleStatusKey = CommentStatusKeys.IU_RequiredSensible
                heatStatusKey = CommentStatusKeys.IU_RequiredHeating
                powerStatusKey = CommentStatusKeys.IU_RequiredKw
            Case UnitCommentKeys.CorrectedCapacity
                coolStatusKey = CommentStatusKeys.IU_CorrectedCooling
                sensibleStatusKey = CommentStatusKeys.IU_CorrectedSensible
                heatStatusKey = CommentStatusKeys.IU_CorrectedHeating
                powerStatusKey = CommentStatusKeys.IU_CorrectedKw
            Case UnitCommentKeys.Capabilities
                coolStatusKey = CommentStatusKeys.IU_CapabilityCooling
                sensibleStatusKey = CommentStatusKeys.IU_CapabilitySensible
                heatStatusKey = CommentStatusKeys.IU_CapabilityHeating
                powerStatusKey = CommentStatusKeys.IU_CapabilityKw
            Case Else
                Exit Sub
        End Select

        RemoveUnitComment(iu, coolStatusKey)
        RemoveUnitComment(iu, sensibleStatusKey)
        RemoveUnitComment(iu, heatStatusKey)
        RemoveUnitComment(iu, powerStatusKey)
    End Sub

    ''' <summary>
    ''' Removes every comment that has this status and whose OwnerObject is this exact object,
    ''' together with its shapes on the page. There may be none, one or several.
    ''' </summary>
    Private Sub RemoveUnitComment(ByVal ownerObject As Object, ByVal commentKeys As CommentStatusKeys)
        Dim bRemove As Boolean = False

        Dim i As Integer = 0
        ' The count is read again on every pass because removals shrink the collection.
        While i <= Me._tubingSystem.Comments.Count - 1
            bRemove = False

            Dim cm As Comment = Me._tubingSystem.Comments.ItemAt(i)
            If cm.Status = commentKeys AndAlso cm.OwnerObject Is ownerObject Then
                If cm.Shape IsNot Nothing Then
                    Me._tubingSystem.SdoPage.Shapes.Remove(cm.Shape, True)
                    ' The image shape is removed only inside the branch where the text shape
                    ' exists.
                    If cm.ImageShape IsNot Nothing Then
                        Me._tubingSystem.SdoPage.Shapes.Remove(cm.ImageShape, True)
                    End If
                End If
                Me._tubingSystem.Comments.Remove(cm)
                bRemove = True
            End If

            ' After a removal the next comment moves into index i, so the index only advances when
            ' nothing was removed. Example: with matches at 2 and 3, the first removal makes old
            ' item 3 the new item 2, and it is checked next.
            If Not bRemove Then
                i += 1
            End If
        End While

    End Sub

    ''' <summary>
    ''' Returns a new bitmap the size of img, drawn through a color matrix so each pixel becomes a
    ''' gray value. Alpha is kept, and the caller owns the returned bitmap.
    ''' </summary>
    Public Shared Function CreateGrayscaleImage(ByVal img As Image) As Image
        Dim bm As Bitmap = New Bitmap(img.Width, img.Height)
        Dim g As Graphics = Graphics.FromImage(bm)

        ' Each row weights one input channel, in the order red, green, blue, alpha, offset. All
        ' three output channels get 0.3086·R + 0.6094·G + 0.082·B. The weights add up to 1, so
        ' pure white (1, 1, 1) stays at 1.0 and the result is gray, never tinted.
        Dim colorMatrix As ColorMatrix = New ColorMatrix(New Single()() _
                                                         {New Single(4) _
                                                         {0.3086F, 0.3086F, 0.3086F, 0, 0}, New Single(4) _
                                                         {0.6094F, 0.6094F, 0.6094F, 0, 0}, New Single(4) _
                                                         {0.082F, 0.082F, 0.082F, 0, 0}, New Single(4) _
                                                         {0, 0, 0, 1, 0}, New Single(4) _
                                                         {0, 0, 0, 0, 1}})
        Dim attrs As ImageAttributes = New ImageAttributes()


        attrs.SetColorMatrix(colorMatrix)

        ' Drawing the whole source rectangle into a rectangle of the same size applies the matrix
        ' without scaling.
        g.DrawImage(img, New Rectangle(0, 0, img.Width, img.Height), _
                    0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attrs)

        g.Dispose()
        attrs.Dispose()

        Return bm
    End Function

    ''' <summary>
    ''' Chooses where to pin a tube's size text at point pt. The choice depends on whether all
    ''' outdoor units sit fully above or fully below all indoor units, and on the line direction. In
    ''' every other layout textShape is changed only in the single case below.
    ''' </summary>
    Private Sub CalcMaintubeSizeTextPin(ByVal tb As Tube, ByVal pt As SdoPoint, ByVal lineDir As GlobalModule.LineDirectionKeys, ByRef textShape As SdoTextShape)
        ' Starts the box as empty (Left and Bottom at MaxValue, Top and Right at 0) so the first
        ' unit replaces every side. The loops then widen it to the bounding box of all units. Top
        ' is kept as the largest Y and Bottom as the smallest.
        Dim minOutdoorRect As GlobalModule.SdoRectangle = New GlobalModule.SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)
        Dim minIndoorRect As GlobalModule.SdoRectangle = New GlobalModule.SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)

        For Each ou As OutdoorUnit In Me._tubingSystem.OutdoorUnits
            Dim rect As GlobalModule.SdoRectangle = GlobalModule.GetBlockRect(ou.Shape.Pin)
            If rect.Left < minOutdoorRect.Left Then minOutdoorRect.Left = rect.Left
            If rect.Top > minOutdoorRect.Top Then minOutdoorRect.Top = rect.Top
            If rect.Right > minOutdoorRect.Right Then minOutdoorRect.Right = rect.Right
            If rect.Bottom < minOutdoorRect.Bottom Then minOutdoorRect.Bottom = rect.Bottom
        Next

        ' Indoor units without a shape are skipped. If none have one, the box stays empty and the
        ' tests below compare against MaxValue and 0.
        For Each iu As IndoorUnit In Me._tubingSystem.IndoorUnits.GetIndoorUnits()
            If iu.Shape IsNot Nothing Then
                Dim rect As GlobalModule.SdoRectangle = GlobalModule.GetBlockRect(iu.Shape.Pin)
                If rect.Left < minIndoorRect.Left Then minIndoorRect.Left = rect.Left
                If rect.Top > minIndoorRect.Top Then minIndoorRect.Top = rect.Top
                If rect.Right > minIndoorRect.Right Then minIndoorRect.Right = rect.Right
                If rect.Bottom < minIndoorRect.Bottom Then minIndoorRect.Bottom = rect.Bottom
            End If
        Next

        ' The lowest outdoor Y is at or above the highest indoor Y, so the outdoor group sits
        ' entirely above the indoor group.
        If minOutdoorRect.Bottom >= minIndoorRect.Top Then
            If lineDir = GlobalModule.LineDirectionKeys.Horizontal Then
                ' A horizontal tube inside the outdoor units' vertical band gets its text 5 units
                ' toward Top, centred. Three-way tubes move a further 10 in X to clear the branch.
                ' Other horizontal tubes get it 5 units toward Bottom, with its top edge on that
                ' point.
                If pt.Y > minOutdoorRect.Bottom AndAlso pt.Y < minOutdoorRect.Top Then
                    textShape.Pin = New SdoPoint(If(tb.Type = GlobalModule.TubeTypes._3Way, pt.X + 10, pt.X), pt.Y + 5)
                    textShape.PinType = SdoShapePinTypes.CenterMiddle
                Else
                    textShape.Pin = New SdoPoint(pt.X, pt.Y - 5)
                    textShape.PinType = SdoShapePinTypes.CenterTop
                End If
            Else
                textShape.Pin = New SdoPoint(pt.X + 5, pt.Y)
                textShape.PinType = SdoShapePinTypes.LeftMiddle
            End If
        ElseIf minOutdoorRect.Top <= minIndoorRect.Bottom Then
            If lineDir = GlobalModule.LineDirectionKeys.Horizontal Then
                textShape.Pin = New SdoPoint(If(tb.Type = GlobalModule.TubeTypes._3Way, pt.X + 10, pt.X), pt.Y + 5)
                textShape.PinType = SdoShapePinTypes.CenterMiddle
            Else
                textShape.Pin = New SdoPoint(pt.X, minOutdoorRect.Top)
                textShape.PinType = SdoShapePinTypes.LeftTop
            End If
        Else
            ' The groups overlap. Only a horizontal tube where both groups share the same Bottom
            ' gets a new pin. For any other case the caller's current pin and pin type stay as
            ' they are.
            If minOutdoorRect.Bottom = minIndoorRect.Bottom AndAlso lineDir = GlobalModule.LineDirectionKeys.Horizontal Then
                textShape.Pin = New SdoPoint(pt.X, pt.Y - 5)
                textShape.PinType = SdoShapePinTypes.CenterTop
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws count short diagonal strokes in a row around pt: side by side along X when horizontal,
    ''' stacked along Y otherwise. Each stroke runs from the lower to the upper corner of a box 5 by
    ''' 10 (horizontal) or 10 by 5 (vertical), and each next stroke moves one box width or height
    ''' on.
    ''' </summary>
    Public Sub AddSlush(ByVal pt As SdoPoint, ByVal count As Integer, ByVal layerKey As GlobalModule.ReservedLayerKeys, ByVal lineColor As Drawing.Color, Optional ByVal horizontal As Boolean = True)
        Dim slushWidth, slushHeight As Double
        Dim slushShape As SdoLineShape = Nothing

        Dim slushSizeX, slushSizeY, slushLength As Double
        If horizontal Then
            slushSizeX = pt.X - slushLength / 2 + slushWidth / 2
            slushSizeY = pt.Y
            slushHeight = 10
            slushWidth = 5
            slushLength = slushWidth * count
        Else
            slushSizeX = pt.X
            slushSizeY = pt.Y - slushLength / 2 + slushWidth / 2
            slushHeight = 5
            slushWidth = 10
            slushLength = slushHeight * count
        End If

        For i As Integer = 0 To count - 1 Step 1
            If horizontal Then
                slushShape = Me._tubingSystem.SdoPage.Shapes.AddLine(slushSizeX - slushWidth / 2, slushSizeY - slushHeight / 2, slushSizeX + slushWidth / 2, slushSizeY + slushHeight / 2, CInt(layerKey))
                slushSizeX += slushWidth
            Else
                slushShape = Me._tubingSystem.SdoPage.Shapes.AddLine(slushSizeX - slushWidth / 2, slushSizeY - slushHeight / 2, slushSizeX + slushWidth / 2, slushSizeY + slushHeight / 2, CInt(layerKey))
                slushSizeY += slushHeight
            End If

            ' Color.Empty means the color comes from the layer. The two wiring layers have their
            ' own configured colors, and any other layer keeps the line's default color.
            If lineColor = Drawing.Color.Empty Then
                Select Case layerKey
                    Case ReservedLayerKeys.ControlWiringDecoration
                        slushShape.LineColor = SpgDrawingConfig.ControlWire
                    Case ReservedLayerKeys.GroupControlWire
                        slushShape.LineColor = SpgDrawingConfig.GroupingWire
                    Case Else
                End Select
            Else
                slushShape.LineColor = lineColor
            End If

            slushShape.LineWidth = 1
            slushShape.Refresh()
        Next
    End Sub

    ''' <summary>
    ''' Removes every shape whose LayerKey equals layerKey exactly. The next shape is fetched before
    ''' the current one is removed, so the walk can go on after the current shape leaves the list.
    ''' </summary>
    Public Sub RemoveShapesByLayerKey(ByVal page As SdoPage, ByVal layerKey As ReservedLayerKeys)
        Dim sdos As SdoShape = page.Shapes.First()
        While sdos IsNot Nothing
            Dim nextShape = page.Shapes.Next(sdos)
            If sdos.LayerKey = layerKey Then
                page.Shapes.Remove(sdos, True)
            End If
            sdos = nextShape
        End While
    End Sub

    ''' <summary>
    ''' Removes shapes whose layer is in layerKeyList. Each shape's layer key is first mapped
    ''' through ConvertToActiveFloorLayerKey, so a floor-specific layer matches its reserved key in
    ''' the list. As in RemoveShapesByLayerKey, the next shape is fetched before any removal.
    ''' </summary>
    Public Sub RemoveShapesByLayerKeys(ByVal page As SdoPage, ByVal layerKeyList As List(Of ReservedLayerKeys))
        Dim sdos As SdoShape = page.Shapes.First()
        While sdos IsNot Nothing
            If page.Shapes.Contains(sdos) Then
                Dim nextShape = page.Shapes.Next(sdos)
                If layerKeyList.Contains(Me._tubingSystem.ConvertToActiveFloorLayerKey(sdos.LayerKey)) Then
                    page.Shapes.Remove(sdos, True)
                End If
                sdos = nextShape
            End If
        End While
    End Sub

End Class
