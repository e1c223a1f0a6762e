' Lays out one tubing system for a large PAC export drawing: it works out how many pages the block
' grid needs, then draws outdoor and indoor unit symbols, pipe labels and wiring labels onto
' SdoPage objects. Unit symbols come from DXF files named on the unit's Master or MasterDivision,
' and a plain rectangle is drawn when no file name is found or loading fails. Each symbol's
' topmost shape is pinned at the given point and scaled to fit a fixed box. The text helpers set
' the font and call Refresh before positioning the text.
Option Strict Off

Imports Belnedex.ExBook.EC
Imports Belnedex.DrawingObjects
Imports Belnedex.ExBook.EC.Styles
Imports Belnedex.CadDrawing
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class CadDataExportPage

    ''' <summary>
    ''' Adds pages to _sdoPageList until it covers every row of bc that holds a block, with rows 0
    ''' to 2 on page 1 and two rows per page after that.
    ''' </summary>
    Private Sub GetTubingSystemPageCount(ByVal bc As BlockCollection)

        Dim pageNum As Integer = 1
        Dim pageCount As Integer = CadDataExportPage.ConstructionParam.BlockCount

        If _systemItem.IndoorUnits.Count >= 1 AndAlso CadDataExportPage.ConstructionParam.BlockCount >= 3 Then
            ' With Option Strict Off, / is floating division and CInt rounds. For example, 10
            ' indoor units and LineIndoorUnitCount 4 give 1 + (9 / 4 + 1) = 4.25, so 4 rows.
            Dim indexedPageCount As Integer = CInt(1 + ((_systemItem.IndoorUnits.Count - 1) / CadDataExportPage.ConstructionParam.LineIndoorUnitCount + 1))

            If pageCount < indexedPageCount Then pageCount = indexedPageCount
        End If

        For rowIndex As Integer = 0 To pageCount - 1
            For columnIndex As Integer = 0 To CadDataExportPage.ConstructionParam.BlockCount - 1

                ' Only occupied grid cells can add a page, so empty rows beyond the last block add
                ' nothing.
                If bc.ContainsKey(New Point(columnIndex, rowIndex)) Then

                    If rowIndex < 3 Then
                        pageNum = 1
                    Else
                        ' (rowIndex - 1) / 2 is a Double. Row 3 gives 1.0 and row 4 gives 1.5,
                        ' both rounded down with zero decimal places to 1, so both go on page 2.
                        ' Row 5 gives page 3.
                        pageNum = CInt(ConvertValue.RoundDown((rowIndex - 1) / 2, 0)) + 1
                    End If

                    ' Adds at most one page per cell. Rows are visited in ascending order and
                    ' pageNum grows by at most one between rows, so one page is enough each time.
                    If pageNum > _sdoPageList.Count Then AddSdoPage()

                End If

            Next
        Next

    End Sub

    ''' <summary>
    ''' Returns the CAD file name of the outdoor unit, or an empty string when neither Master nor
    ''' MasterDivision supplies one. Top view uses the floor name instead of the system name.
    ''' </summary>
    Private Function GetOotdoorUnitDxfFileName(ByVal ou As OutdoorUnit, ByVal isTopView As Boolean) As String
        Dim cadName As String = ""

        If ou.Master IsNot Nothing Then
            cadName = ou.Master.CadNameSys
            If isTopView = True Then cadName = ou.Master.CadNameFloor
        End If

        ' MasterDivision is only consulted when Master is missing or yields an empty name.
        If cadName.Length = 0 Then
            If ou.MasterDivision IsNot Nothing Then
                cadName = ou.MasterDivision.CadNameSys
                If isTopView = True Then cadName = ou.MasterDivision.CadNameFloor
            End If
        End If

        Return cadName
    End Function

    ''' <summary>
    ''' Returns the topmost shape of the placed symbol, which callers can use as the unit's anchor.
    ''' </summary>
    Private Function DrawLargePACOuShape(ByVal page As SdoPage, ByVal point As SdoPoint, ByVal outdoorUnit As OutdoorUnit) As SdoShape

        Dim isTopView As Boolean = _systemItem.Document.Properties.ShowTopView

        Dim outshapeList As SdoShapeList = Nothing
        Dim outShape As SdoShape = Nothing

        Dim dxfName = GetOotdoorUnitDxfFileName(outdoorUnit, isTopView)

        If dxfName.Length > 0 Then
            ' Any failure while loading or copying the DXF leaves outshapeList as Nothing, which
            ' switches to the rectangle fallback below.
            Try
                outshapeList = page.Shapes.AddShapeCopy(_unitDxfManager.CreateUnitShapeFromFileName(dxfName, "DETAIL"), page.Layers.ItemOfText(CadDataExportPage.UnitLayerName), Nothing, True)
            Catch ex As Exception

            End Try
        End If

        If outshapeList Is Nothing Then
            outShape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(_outDoorUnitSize.Width, _outDoorUnitSize.Height))
            outshapeList = New SdoShapeList
            outshapeList.Add(outShape)
        End If

        For Each ss As SdoShape In outshapeList
            Me.InitializeShape(ss, UnitLayerName)

            ' Only the topmost shape is pinned, scaled and labelled. The other shapes in the list
            ' are only initialized on the unit layer.
            If ss Is ss.TopMost Then
                outShape = ss
                outShape.Pin = point

                ' Math.Min keeps the aspect ratio while fitting inside _outDoorUnitSize. For
                ' example, a 400 by 100 region in a 200 by 100 box gives scale 0.5.
                Dim scale = Math.Min(_outDoorUnitSize.Width / outShape.RectRegion.Width, _outDoorUnitSize.Height / outShape.RectRegion.Height)
                outShape.ChangeScale(outShape.Pin, scale, scale)

                outShape.Refresh()

                CreateText(page, outdoorUnit, outShape, UnitLayerName)
            End If
        Next

        Return outShape
    End Function

    ''' <summary>
    ''' Same flow as the outdoor unit, with a fixed 180 by 110 box and no text label.
    ''' </summary>
    Private Function DrawLargePACIuShape(ByVal page As SdoPage, ByVal point As SdoPoint, ByVal indoorUnit As IndoorUnit) As SdoShape

        Dim isTopView As Boolean = _systemItem.Document.Properties.ShowTopView
        Dim unitsize As New SdoSize(180, 110)

        Dim iushapeList As SdoShapeList = Nothing
        Dim iuShape As SdoShape = Nothing
        Dim cadName = ""
        If indoorUnit.Master(False) IsNot Nothing Then
            cadName = indoorUnit.Master(False).CadNameSys
            If isTopView = True Then cadName = indoorUnit.Master(False).CadNameFloor
        End If
        If cadName.Length = 0 Then
            If indoorUnit.MasterDivision IsNot Nothing Then
                cadName = indoorUnit.MasterDivision.CadNameSys
                If isTopView = True Then cadName = indoorUnit.MasterDivision.CadNameFloor
            End If
        End If
        If cadName.Length > 0 Then
            Try
                iushapeList = page.Shapes.AddShapeCopy(_unitDxfManager.CreateUnitShapeFromFileName(cadName, "DETAIL"), page.Layers.ItemOfText(CadDataExportPage.UnitLayerName), Nothing, True)
            Catch ex As Exception

            End Try
        End If

        If iushapeList Is Nothing Then
            iuShape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(unitsize.Width, unitsize.Height))
            iushapeList = New SdoShapeList
            iushapeList.Add(iuShape)
        End If

        For Each ius As SdoShape In iushapeList
            Me.InitializeShape(ius, UnitLayerName)

            If ius Is ius.TopMost Then
                iuShape = ius
                iuShape.Pin = point

                ' Uniform fit into 180 by 110. For example, a 360 by 110 region gives min(0.5, 1)
                ' = 0.5, so the symbol becomes 180 by 55.
                Dim scale = Math.Min(unitsize.Width / iuShape.RectRegion.Width, unitsize.Height / iuShape.RectRegion.Height)
                iuShape.ChangeScale(iuShape.Pin, scale, scale)

                iuShape.Refresh()
            End If
        Next

        Return iuShape
    End Function

    ''' <summary>
    ''' Builds the pipe label: length, then equivalent length in parentheses when enabled and
    ''' positive, then the merged tubing sizes. It places the label against the first segment of
    ''' polylineShape, which must have at least two vertices when isNewLine is True.
    ''' </summary>
    Private Function DrawLargePACTubeText(ByVal page As SdoPage, ByVal polylineShape As SdoPolylineShape, ByVal tb As Tube, ByVal isNewLine As Boolean) As SdoTextShape

        Dim tubeText As String = ""
        Dim length As Double = tb.Length
        Dim eqlength As Double = tb.EquivalentLength
        If _systemItem.Document.Properties.ShowPipeLength Then
            tubeText = _systemItem.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, New Decimal(length), False, False)
            If _systemItem.Document.Properties.ShowEquivalentLength Then
                If eqlength > 0 Then
                    tubeText &= "(" & _systemItem.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, New Decimal(eqlength), False, False) & ")"
                End If
            End If
        End If
        ' The separator decides whether the sizes go on a second line or stay on the same line as
        ' the lengths.
        If isNewLine Then
            tubeText &= vbCrLf
        Else
            tubeText &= "  "
        End If
        tubeText &= tb.GetTubingSizeMergedText("-")

        Dim tubetextShape As SdoTextShape = page.Shapes.AddText(0, 0, tubeText)

        Me.InitializeShape(tubetextShape, PipeSizeLayerName)

        tubetextShape.TextFontName = _textFontName
        tubetextShape.TextFontHeight = 13
        ' Refresh applies the font before the pin type and position are set.
        tubetextShape.Refresh()

        Dim pin As New SdoPoint()
        If isNewLine = True Then
            pin = New SdoLine(polylineShape.Vertexes.Item(0), polylineShape.Vertexes.Item(1)).GetMiddlePoint()
            ' Equal X means the first segment is vertical. The text is then anchored left-middle
            ' with Y offset 10 from the first vertex. Otherwise it is anchored right-middle at the
            ' segment's midpoint.
            If pin.X = polylineShape.Vertexes.Item(0).X Then
                tubetextShape.PinType = SdoShapePinTypes.LeftMiddle
                pin.Y = polylineShape.Vertexes.Item(0).Y - 10
            Else
                tubetextShape.PinType = SdoShapePinTypes.RightMiddle
            End If
        Else
            ' Single-line labels sit 10 units across and 220 units in Y away from the first
            ' vertex.
            tubetextShape.PinType = SdoShapePinTypes.LeftBottom
            pin.X = polylineShape.Vertexes.Item(0).X + 10
            pin.Y = polylineShape.Vertexes.Item(0).Y - 220
        End If
        tubetextShape.Pin = pin

        tubetextShape.Angle = 0

        tubetextShape.Refresh()

        Return tubetextShape
    End Function

    ''' <summary>
    ''' Marks the power line with the WireTypeKeys.二本 symbol and centers a title just off it at the
    ''' line's horizontal midpoint.
    ''' </summary>
    Private Function AddLargePACWiringMarkAndText(ByVal page As SdoPage, ByVal lineShape As SdoPolylineShape, ByVal text As String, ByVal layerKey As String) As SdoTextShape

        AddMarkForPowerSupplyWiring(lineShape, WireTypeKeys.二本, layerKey)

        Dim titleTextShape = page.Shapes.AddText(0, 0, text)
        Me.InitializeShape(titleTextShape, layerKey)
        titleTextShape.PinType = SdoShapePinTypes.CenterBottom
        titleTextShape.TextFontName = _textFontName
        titleTextShape.TextFontHeight = 15
        ' This Refresh is needed so that Height reflects the 15-unit font before it is used to
        ' compute the pin's Y offset.
        titleTextShape.Refresh()
        titleTextShape.Pin = New SdoPoint(lineShape.Pin.X + lineShape.Width / 2, lineShape.Pin.Y + titleTextShape.Height / 2 + 3)
        titleTextShape.Refresh()

        Return titleTextShape
    End Function
End Class
