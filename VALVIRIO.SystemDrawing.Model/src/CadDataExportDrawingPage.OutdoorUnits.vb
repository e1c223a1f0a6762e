' Draws the outdoor-unit section of an exported CAD drawing page. Unit graphics come from DXF
' files, with a plain rectangle when none can be loaded, and the section also holds branch
' symbols, connecting tubes, balance-pipe lines, labels and a dashed enclosing box.
' AddOutdoorUnits first asks GetMinScaleAndOuSpace for one shared scale and gap, then lays the
' units out in a row. It records every unit, branch and tube shape in a dictionary keyed by its
' system object, and tubes find their end shapes there, so units and branches must be placed
' before tubes are drawn. AddTubeZoom builds the length and size caption for a tube segment, and
' AddOutdoorUnit places a single unit at its own shape's position and size.
Imports Belnedex.DrawingObjects
Imports System.Drawing.Drawing2D
Imports Belnedex.DrawingObjects.BaseCollections

Partial Public Class CadDataExportDrawingPage

    ''' <summary>
    ''' Chooses the floor CAD name when ShowTopView is set and the system name otherwise, falling
    ''' back to MasterDivision when the master's name is empty. Returns the last top-level shape it
    ''' placed, or the fallback rectangle.
    ''' </summary>
    Private Function AddOutdoorUnit(page As SdoPage, ts As TubingSystem, ou As OutdoorUnit) As SdoShape
        Dim shape As SdoShape = Nothing
        Dim shapes As New SdoShapeList
        Dim showTopView As Boolean = ts.Document.Properties.ShowTopView
        Dim cadName = ou.Master.CadNameSys
        If showTopView Then
            cadName = ou.Master.CadNameFloor
        End If
        ' An empty name on the master means the unit has no own drawing, so the division's drawing
        ' of the same view kind is tried.
        If cadName.Length = 0 Then
            cadName = ou.MasterDivision.CadNameSys
            If showTopView Then
                cadName = ou.MasterDivision.CadNameFloor
            End If
        End If
        If cadName.Length > 0 Then
            ' A failure while loading or copying the DXF is swallowed, so shapes stays empty and
            ' the rectangle fallback below is used.
            Try
                shapes = page.Shapes.AddShapeCopy(_unitDxfManager.CreateUnitShapeFromFileName(cadName, "DETAIL"), page.Layers.ItemOfText(OutDoorLayerName), Nothing, True)
            Catch ex As Exception
            End Try
        End If

        ' The fallback rectangle already has the unit's size, so the scale computed below for it
        ' is 1.
        If shapes.Count = 0 Then
            shape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(ou.Shape.Width, ou.Shape.Height), -1)
            shapes.Add(shape)
        End If

        For Each itemShape In shapes
            InitializeShape(itemShape, OutDoorLayerName)
            ' Only the top-level shape is scaled, moved and returned; the other copied shapes get
            ' only layer setup.
            If itemShape Is itemShape.TopMost() Then
                shape = itemShape
                ' Uniform fit into the unit's box keeps the aspect ratio: a 40x30 box over an
                ' 80x40 drawing gives Min(0.5, 0.75) = 0.5.
                Dim scale = Math.Min(ou.Shape.Width / shape.RectRegion.Width, ou.Shape.Height / shape.RectRegion.Height)
                shape.ChangeScale(shape.Pin, scale, scale)
                InitializeShape(shape, OutDoorLayerName)
                shape.Pin = ou.Shape.Pin
                shape.Tag = shape
                shape.Refresh()
            End If
        Next
        Return shape
    End Function

    ''' <summary>
    ''' Returns a single group holding every shape it adds. isZoom adds the text labels and pipe
    ''' captions and drops the main-tube routing to the box edge.
    ''' </summary>
    Private Shared Function AddOutdoorUnits(page As SdoPage, ts As TubingSystem, rect As SdoRectRegion,
                                            unitDxfManager As UnitDxfManager, isZoom As Boolean, Optional pacSysPos As GlobalModule.LargePACSysPos = GlobalModule.LargePACSysPos.none) As SdoShape
        Dim setOU = ts.SetOutdoorUnit

        Dim outdoorUnits = ts.OutdoorUnits
        Dim ouTubes = ts.OuConnectTubes
        Dim ouBranches = ts.OuConnectBranches
        Dim ouBalancePipeSize As Decimal = ts.BalancePipeSize
        Dim ouMainTube = ts.MainTube

        ' A large PAC system draws one subsystem at a time, so units, tubes, branches and balance
        ' size come from that subsystem. A position other than System1 to System3 leaves no main
        ' tube, which skips the main-tube routing below.
        If ts.isLargePAC AndAlso pacSysPos <> GlobalModule.LargePACSysPos.none Then
            With ts.LargePACUnits(pacSysPos)
                setOU = .SetUnit
                outdoorUnits = .Units
                ouTubes = .OuTubes
                ouBranches = .OuBranches
                ouBalancePipeSize = .BalancePipeSize

                Select Case pacSysPos
                    Case GlobalModule.LargePACSysPos.System1
                        ouMainTube = ts.PacMainTube_1
                    Case GlobalModule.LargePACSysPos.System2
                        ouMainTube = ts.PacMainTube_2
                    Case GlobalModule.LargePACSysPos.System3
                        ouMainTube = ts.PacMainTube_3
                    Case Else
                        ouMainTube = Nothing
                End Select

            End With
        End If


        Dim shapeOuDict As New Dictionary(Of ISystemObject, SdoShape)

        ' Both sizes derive from the rect width. For a width of 500 this gives ouWidth 100 and
        ' ouHeight 125, and ouWidth becomes 83.3 for four units or 71.4 for five.
        Dim ouWidth = rect.Width / 5
        Dim ouHeight = rect.Width / 4

        Dim ouSpace As Double = 0
        Dim minScale As Double = 0

        Select Case outdoorUnits.Count
            Case 4
                ouWidth = rect.Width / 6
            Case 5
                ouWidth = rect.Width / 7
        End Select
        ' Units are fitted into a slot of ouWidth by twice ouHeight; minScale and ouSpace come
        ' back by reference.
        GetMinScaleAndOuSpace(ts, outdoorUnits, New SdoSize(ouWidth, ouHeight * 2), minScale, ouSpace, unitDxfManager, isZoom)

        ' The row starts one ouWidth in from X1 and two ouHeights in from Y1, leaving room for the
        ' main-tube route and the branch row.
        Dim startPoint As New SdoPoint(rect.X1 + ouWidth, rect.Y1 + ouHeight * 2)

        Dim shapes = New SdoShapeList
        Dim ouIndex As Integer = 0

        Dim outdoorTubeBasePoints As New List(Of SdoPoint)
        Dim outdoorParallelTube As SdoLineShape = Nothing

        Dim showTopView As Boolean = ts.Document.Properties.ShowTopView

        For Each ou In outdoorUnits
            Dim ouTps = New SdoShapeList()
            Dim itemShape As SdoShape = Nothing

            Dim cadName = ou.Master.CadNameSys
            If showTopView Then
                cadName = ou.Master.CadNameFloor
            End If

            If cadName.Length = 0 Then
                cadName = ou.MasterDivision.CadNameSys
                If showTopView Then
                    cadName = ou.MasterDivision.CadNameFloor
                End If
            End If

            ' CAD name selection mirrors AddOutdoorUnit. A load failure is swallowed, and the
            ' rectangle below is used instead.
            If cadName.Length > 0 Then
                Try
                    ouTps = page.Shapes.AddShapeCopy(unitDxfManager.CreateUnitShapeFromFileName(cadName, "DETAIL"), page.Layers.ItemOfText(OutDoorLayerName), Nothing, True)
                Catch ex As Exception
                End Try
            End If

            ' The fallback rectangle is still scaled by minScale like a loaded drawing, so it can
            ' end up smaller than ouWidth.
            If ouTps.Count = 0 Then
                itemShape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(ouWidth, ouHeight * 1.3), -1)
                ouTps.Add(itemShape)
            End If

            For Each tmpItemShape In ouTps
                InitializeShape(tmpItemShape, OutDoorLayerName)
                If tmpItemShape Is tmpItemShape.TopMost() Then
                    itemShape = tmpItemShape
                    InitializeShape(itemShape, OutDoorLayerName)
                    ' With a left-bottom pin, setting Pin to a row position puts the unit's
                    ' lower-left corner there.
                    itemShape.PinType = SdoShapePinTypes.LeftBottom
                    itemShape.ChangeScale(itemShape.Pin, minScale, minScale)

                    ' Unit i is placed at startPoint.X + i*(ouWidth+ouSpace). With ouWidth 100 and
                    ' ouSpace 10, units sit at offsets 0, 110 and 220. Both branches give offset 0
                    ' for the first unit.
                    If ouIndex > 0 Then
                        itemShape.Pin = New SdoPoint(startPoint.X + ouIndex * (ouWidth + ouSpace), startPoint.Y)
                    Else
                        itemShape.Pin = New SdoPoint(startPoint.X + ouIndex * ouWidth, startPoint.Y)
                    End If
                    itemShape.Tag = itemShape
                    itemShape.Refresh()

                    ' Dictionary.Add raises an exception on a repeated key, so each unit may yield
                    ' one top-level shape only.
                    shapeOuDict.Add(ou, itemShape)
                    shapes.Add(itemShape)

                    ' With several units and a balance pipe, each unit gets a short stub of length
                    ' ouWidth/4 leaving its Y1 edge a quarter width left of its center. The stub's
                    ' far end is collected so the stubs can be joined later.
                    If outdoorUnits.Count > 1 AndAlso ouBalancePipeSize > 0 Then
                        Dim outdoorParallelTubeNew = page.Shapes.AddLine(New SdoPoint(itemShape.RectRegion.Center.X - ouWidth / 4, itemShape.RectRegion.Y1),
                                                                          New SdoPoint(itemShape.RectRegion.Center.X - ouWidth / 4, itemShape.RectRegion.Y1 - ouWidth / 4), -1)
                        InitializeShape(outdoorParallelTubeNew, OutDoorLayerName)
                        outdoorParallelTubeNew.Refresh()
                        If outdoorParallelTube Is Nothing Then
                            outdoorParallelTube = outdoorParallelTubeNew
                        End If
                        outdoorTubeBasePoints.Add(outdoorParallelTubeNew.Vertexes.Item(outdoorParallelTubeNew.Vertexes.Count - 1))

                        shapes.Add(outdoorParallelTubeNew)
                    End If


                    If isZoom Then

                        Dim ouName As String = ""
                        If ou.DetailName.Length > 0 Then
                            ouName = ou.DetailName
                        End If
                        Dim modelName As String = String.Empty
                        If ou.Master IsNot Nothing Then
                            modelName = ou.Master.ModelName(ou.AntiCorrosion)
                            If ouName.Length > 0 Then
                                ouName += Environment.NewLine + modelName
                            Else
                                ouName = modelName
                            End If
                        End If
                        Dim text = page.Shapes.AddText(itemShape.RectRegion.Center.X, itemShape.RectRegion.Y2 + ouHeight / 3, ouName, -1)
                        InitializeShape(text, ModelLayerName)
                        text.Width = itemShape.Width
                        text.TextShrinkToFit = True
                        text.TextFontHeight = ouHeight / 10
                        text.PinType = SdoShapePinTypes.CenterTop
                        text.TextHAligin = SdoTextHAlignTypes.中央揃え
                        text.Refresh()
                        ' An odd index counts as True here, so every second label is moved by
                        ' ouHeight/5, keeping neighbouring labels of narrow units apart.
                        If ouIndex Mod 2 Then
                            text.Pin = New SdoPoint(text.Pin.X, text.Pin.Y - ouHeight / 5)
                        End If
                        shapes.Add(text)
                    End If
                End If
            Next
            ouIndex += 1
        Next

        ' Consecutive stub ends are joined pairwise, so n stubs give n-1 segments forming the
        ' balance line.
        If outdoorTubeBasePoints.Count > 1 Then

            For ouIndex = 0 To outdoorTubeBasePoints.Count - 2
                Dim line = page.Shapes.AddLine(outdoorTubeBasePoints(ouIndex), outdoorTubeBasePoints(ouIndex + 1), -1)
                InitializeShape(line, OutDoorLayerName)
                line.Refresh()
                shapes.Add(line)
            Next

            ' The balance pipe diameter caption is anchored at the first stub end and extends from
            ' its left middle.
            If isZoom AndAlso ouBalancePipeSize > 0 Then
                Dim text = FixedDatas.GetPipeDiameterText(ts.Document, ouBalancePipeSize, False)
                Dim ouParallelTubeText = page.Shapes.AddText(outdoorTubeBasePoints(0), text, -1)
                InitializeShape(ouParallelTubeText, PipeDiametersLayerName)
                ouParallelTubeText.PinType = SdoShapePinTypes.LeftMiddle
                ouParallelTubeText.TextFontHeight = ouHeight / 10

                ouParallelTubeText.Refresh()
                shapes.Add(ouParallelTubeText)
            End If
        End If


        ' The set model name is placed at rect.Y1 + rect.Width and given the full row width, so
        ' TextShrinkToFit fits it over all units.
        If isZoom AndAlso setOU IsNot Nothing Then
            Dim ouName As String = setOU.ModelName(ts.AntiCorrosion, ts.HeavyAntiCorrosion)
            Dim setOutdoorLabel = page.Shapes.AddText(rect.Center.X, rect.Y1 + rect.Width, ouName, -1)
            InitializeShape(setOutdoorLabel, ModelLayerName)
            setOutdoorLabel.Width = (ouWidth + ouSpace) * outdoorUnits.Count
            setOutdoorLabel.TextShrinkToFit = True
            setOutdoorLabel.TextFontHeight = ouHeight / 6
            setOutdoorLabel.PinType = SdoShapePinTypes.CenterBottom
            setOutdoorLabel.Refresh()
            shapes.Add(setOutdoorLabel)
        End If

        ' Branches are matched to units by position, with branch i drawn under unit i. ItemAt
        ' therefore needs at least as many units as branches.
        ouIndex = 0

        For Each branch In ouBranches
            Dim ou = outdoorUnits.ItemAt(ouIndex)
            Dim baseItem As SdoShape = shapeOuDict(ou)
            ' Every branch sits on one row, ouHeight from the unit row, centred under its unit.
            Dim branchPoint As New SdoPoint(baseItem.RectRegion.Center.X, startPoint.Y - ouHeight)
            Dim itemShape = CreateTBranch(page, New SdoSize(ouWidth / 3, ouWidth / 3))
            InitializeShape(itemShape, BranchLayerName)

            itemShape.Pin = branchPoint
            itemShape.Refresh()

            ' Registering the branch lets tubes whose ends are branches find this shape.
            shapeOuDict.Add(branch, itemShape)
            shapes.Add(itemShape)

            If isZoom Then
                Dim name = ""
                If branch.Name.Length > 0 Then
                    name = branch.Name
                End If
                ' The model name is appended only when ShowBranchName is on and the branch has a
                ' master, on its own line after any branch name.
                If ts.Document.Properties.ShowBranchName AndAlso branch.Master IsNot Nothing Then
                    If name.Length > 0 Then
                        name += Environment.NewLine + branch.Master.ModelName
                    Else
                        name = branch.Master.ModelName
                    End If
                End If
                Dim ouText = page.Shapes.AddText(branchPoint.X, branchPoint.Y - ouHeight / 4, name, -1)
                InitializeShape(ouText, ModelLayerName)
                ouText.TextFontHeight = ouHeight / 8
                ouText.PinType = SdoShapePinTypes.CenterTop
                ouText.Refresh()
                shapes.Add(ouText)
            End If


            ouIndex += 1
        Next

        ' Each tube runs from the shape of its first in-item to that of its first out-item. An
        ' outdoor unit is left at the center of its Y1 edge, and any other shape is left at its
        ' center.
        For Each ouTube In ouTubes
            Dim itemShape = page.Shapes.AddPolyline(page.Layers.ItemOfText(PipeLayerName).Key)
            InitializeShape(itemShape, PipeLayerName)
            Dim startShape As SdoShape = Nothing
            If ouTube.InItems.Count > 0 AndAlso shapeOuDict.ContainsKey(ouTube.InItems(0)) Then
                startShape = shapeOuDict(ouTube.InItems(0))
            End If
            Dim endShape As SdoShape = Nothing
            If ouTube.OutItems.Count > 0 AndAlso shapeOuDict.ContainsKey(ouTube.OutItems(0)) Then
                endShape = shapeOuDict(ouTube.OutItems(0))
            End If

            Dim pointBases As New SdoPointCollection()
            Dim point1 = New SdoPoint
            If TypeOf ouTube.InItems(0) Is OutdoorUnit Then
                point1 = New SdoPoint(startShape.RectRegion.Center.X, startShape.RectRegion.Y1)
            Else
                point1 = startShape.RectRegion.Center
            End If
            Dim point2 = endShape.RectRegion.Center
            pointBases.Add(point1)
            ' Aligned ends give a straight segment. Otherwise an L is drawn with its corner at
            ' (point1.X, point2.Y): from (100,50) to (180,20) the corner is (100,20), running
            ' along Y first and then along X.
            If SdoPoint.IdenticalPointValue(point1.X, point2.X) OrElse
                    SdoPoint.IdenticalPointValue(point1.Y, point2.Y) Then
                pointBases.Add(point2)
            Else
                pointBases.Add(New SdoPoint(point1.X, point2.Y))
                pointBases.Add(point2)
            End If

            ProcessPointList(startShape, endShape, pointBases)
            itemShape.Vertexes.AddRange(pointBases)

            itemShape.Refresh()
            shapes.Add(itemShape)
            ' Tube shapes are registered too, so an item that refers to a tube can resolve it like
            ' units and branches.
            shapeOuDict.Add(ouTube, itemShape)

            ''Zoom
            If isZoom Then
                ' The caption built by AddTubeZoom is resized to match the other pipe captions in
                ' this section.
                Dim text = CType(AddTubeZoom(page, itemShape.Vertexes, ts, ouTube), SdoTextShape)
                text.TextFontHeight = ouHeight / 10
                text.Refresh()
                shapes.Add(text)
            End If
        Next

        ' The main tube's end at the typical unit's pin is found. If its first vertex is not
        ' there, the last vertex and the one before it are used instead, and the angle from that
        ' end to its neighbour shows which way the main tube leaves the units.
        If ouMainTube IsNot Nothing Then
            Dim index = 0
            Dim checkIndex = 1
            Dim ouMainTubePoint = ouMainTube.Shape.Vertexes.Item(index)
            If ouMainTubePoint.Identical(outdoorUnits.Typical.Shape.Pin) = False Then
                index = ouMainTube.Shape.Vertexes.Count - 1
                checkIndex = index - 1
            End If
            Dim mainTubeAngle = SdoMath.Degrees(SdoTools.GetLineAngle(ouMainTube.Shape.Vertexes.Item(index), ouMainTube.Shape.Vertexes.Item(checkIndex)))
            Dim parallelTubeToBranch = page.Shapes.AddPolyline(-1)
            InitializeShape(parallelTubeToBranch, PipeLayerName)

            ' The route to the main tube starts at the first branch's pin and runs to half a unit
            ' width left of the row start.
            Dim parallelTubeStartShape = shapeOuDict(ouBranches.ItemAt(0))
            Dim parallelTubeBasePoints As New SdoPointCollection()
            parallelTubeBasePoints.Add(parallelTubeStartShape.Pin)
            parallelTubeBasePoints.Add(New SdoPoint(startPoint.X - ouWidth / 2, parallelTubeStartShape.Pin.Y))

            If isZoom Then
                ' In zoom mode only this two-point segment is drawn, and its caption is nudged
                ' left by a tenth of its width.
                Dim text = CType(AddTubeZoom(page, parallelTubeBasePoints, ts, ouMainTube), SdoTextShape)
                text.TextFontHeight = ouHeight / 10
                text.MoveOffset(-(text.Width / 10), 0)
                text.Refresh()
                shapes.Add(text)
            End If

            If Not isZoom Then
                ' The angle picks the box side the route leaves by: 0 to 45 and above 315 go
                ' right, above 45 to 135 go to Y1 + rect.Width, above 135 to 225 go left, and
                ' above 225 to 315 go to Y1. The ±2 offsets take the end just past the dashed box.
                If (mainTubeAngle >= 0 AndAlso mainTubeAngle <= 45) OrElse
                    (mainTubeAngle > 315 AndAlso mainTubeAngle <= 360) Then

                    parallelTubeBasePoints.Add(New SdoPoint(startPoint.X - ouWidth / 2, rect.Y1 + ouHeight / 2))
                    parallelTubeBasePoints.Add(New SdoPoint(rect.X1 + rect.Width - ouWidth / 2, rect.Y1 + ouHeight / 2))
                    parallelTubeBasePoints.Add(New SdoPoint(rect.X1 + rect.Width - ouWidth / 2, rect.Center.Y))
                    parallelTubeBasePoints.Add(New SdoPoint(rect.X1 + rect.Width, rect.Center.Y))

                ElseIf mainTubeAngle > 45 AndAlso mainTubeAngle <= 135 Then

                    parallelTubeBasePoints.Add(New SdoPoint(startPoint.X - ouWidth / 2, rect.Y1 + rect.Width - ouHeight / 4))
                    parallelTubeBasePoints.Add(New SdoPoint(rect.Center.X, rect.Y1 + rect.Width - ouHeight / 4))
                    parallelTubeBasePoints.Add(New SdoPoint(rect.Center.X, rect.Y1 + rect.Width + 2))

                ElseIf mainTubeAngle > 135 AndAlso mainTubeAngle <= 225 Then

                    parallelTubeBasePoints.Add(New SdoPoint(startPoint.X - ouWidth / 2, rect.Center.Y))
                    parallelTubeBasePoints.Add(New SdoPoint(rect.X1 - 2, rect.Center.Y))

                ElseIf mainTubeAngle > 225 AndAlso mainTubeAngle <= 315 Then

                    parallelTubeBasePoints.Add(New SdoPoint(startPoint.X - ouWidth / 2, rect.Y1 + ouHeight / 2))
                    parallelTubeBasePoints.Add(New SdoPoint(rect.Center.X, rect.Y1 + ouHeight / 2))
                    parallelTubeBasePoints.Add(New SdoPoint(rect.Center.X, rect.Y1 - 2))

                End If
            End If

            ProcessPointList(parallelTubeStartShape, Nothing, parallelTubeBasePoints)
            parallelTubeToBranch.Vertexes.AddRange(parallelTubeBasePoints)
            parallelTubeToBranch.Refresh()
            shapes.Add(parallelTubeToBranch)
        End If

        ' The dashed box uses rect.Width for its height as well, matching the vertical positions
        ' above that also measure from Y1 by rect.Width.
        Dim lineShape = page.Shapes.AddRectangle(rect.X1 - 2, rect.Y1 - 2, rect.X2 - 2, rect.Y1 + rect.Width + 2, -1)
        InitializeShape(lineShape, OuBoxLayerName)
        lineShape.LineDraw = True
        lineShape.LineStyle = DashStyle.Dash
        lineShape.LineColor = Drawing.Color.Black
        lineShape.Refresh()
        shapes.Add(lineShape)


        ''Group
        Dim ouGroupItemShape = page.Shapes.AddGroup(shapes, -1)
        ' All shapes collected above, including each fallback rectangle, are grouped so the caller
        ' gets the whole outdoor section as one shape.
        InitializeShape(ouGroupItemShape, OuBoxLayerName)
        ouGroupItemShape.Refresh()

        Return ouGroupItemShape
    End Function

    ''' <summary>
    ''' Caption text is the length with its unit when ShowPipeLength is on ("0" plus the unit when
    ''' length is zero or less), with the equivalent length in parentheses if enabled and positive.
    ''' The merged tubing size follows on a new line. Needs at least two points.
    ''' </summary>
    Private Shared Function AddTubeZoom(page As SdoPage, points As SdoPointCollection, ts As TubingSystem, tb As Tube) As SdoShape
        Dim text As String = ""
        If ts.Document.Properties.ShowPipeLength Then
            If tb.Length <= 0 Then
                text += "0 " + ts.Document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Length, False)
            Else
                text += ts.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, tb.Length, False, False)
                If ts.OwnerCollection.Document.Properties.ShowEquivalentLength AndAlso tb.EquivalentLength > 0 Then
                    text += "(" + ts.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, tb.EquivalentLength, False, False) + ")"
                End If
            End If
        End If
        Dim slash As String = " / "
        Dim tubingSizeText = tb.GetTubingSizeMergedText(slash)
        ' A size text containing " ? " is left out entirely, so the caption may hold only the
        ' length or be empty.
        If tubingSizeText.Contains(" ? ") = False Then
            If text <> "" Then
                text += vbNewLine
            End If

            text += tubingSizeText
        End If

        Dim midPoint = SdoTools.GetMiddlePoint(points.Item(0), points.Item(1))
        Dim itemShape = page.Shapes.AddText(midPoint, text, -1)
        InitializeShape(itemShape, PipeDiametersLayerName)
        Dim angle = SdoMath.Degrees(SdoTools.GetLineAngle(points.Item(0), points.Item(1)))
        ' Segments within 45 degrees of vertical get a left-middle pin, so the text sits beside
        ' the line. Other segments get a right-middle pin, ending the text at the midpoint.
        If ((angle >= 45 AndAlso angle <= 135) OrElse angle >= 225 AndAlso angle <= 315) Then
            itemShape.PinType = SdoShapePinTypes.LeftMiddle
        Else
            itemShape.PinType = SdoShapePinTypes.RightMiddle
        End If

        Return itemShape
    End Function

    ''' <summary>
    ''' Makes two passes over the units. The first finds the smallest fit scale, so all units share
    ''' one scale and keep their relative sizes. The second sums the unit widths at that scale to
    ''' spread the leftover slot width evenly as spacing.
    ''' </summary>
    Private Shared Sub GetMinScaleAndOuSpace(ts As TubingSystem, outdoorUnits As OutdoorUnits, ouSize As SdoSize, ByRef minScale As Double, ByRef ouSpace As Double, unitDxfManager As UnitDxfManager, isZoom As Boolean)
        minScale = Double.MaxValue

        Dim showTopView As Boolean = ts.Document.Properties.ShowTopView
        For Each ou In outdoorUnits
            Dim scale As Double = 1
            ' A unit with no master, no CAD name or no loadable shape counts with scale 1, which
            ' caps minScale at 1.
            If ou IsNot Nothing AndAlso ou.Master IsNot Nothing Then
                Dim cadName = ou.Master.CadNameSys
                If showTopView Then
                    cadName = ou.Master.CadNameFloor
                End If
                If cadName.Length = 0 AndAlso ou.Master.Division IsNot Nothing Then
                    cadName = ou.Master.Division.CadNameSys
                    If showTopView Then
                        cadName = ou.Master.Division.CadNameFloor
                    End If
                End If

                If cadName.Length > 0 Then
                    Dim cadDataItemShape = unitDxfManager.CreateUnitShapeFromFileName(cadName, "DETAIL")
                    If cadDataItemShape IsNot Nothing Then
                        ' The fit scale is the same uniform scale that AddOutdoorUnit uses, taken
                        ' against the slot size passed in.
                        scale = Math.Min(ouSize.Width / cadDataItemShape.RectRegion.Width, ouSize.Height / cadDataItemShape.RectRegion.Height)
                    End If
                End If
            End If
            If minScale > scale Then
                minScale = scale
            End If
        Next

        Dim totalWidth As Double = 0
        For Each ou In outdoorUnits
            Dim tempWidth As Double = ouSize.Width
            If ou IsNot Nothing AndAlso ou.Master IsNot Nothing Then
                Dim cadName = ou.Master.CadNameSys
                If showTopView Then
                    cadName = ou.Master.CadNameFloor
                End If

                If cadName.Length = 0 AndAlso ou.Master.Division IsNot Nothing Then
                    cadName = ou.Master.Division.CadNameSys
                    If showTopView Then
                        cadName = ou.Master.Division.CadNameFloor
                    End If
                End If
                If cadName.Length > 0 Then
                    Dim cadDataItemShape = unitDxfManager.CreateUnitShapeFromFileName(cadName, "DETAIL")
                    If cadDataItemShape IsNot Nothing Then
                        ' A newly requested drawing is scaled by the shared minScale to measure
                        ' the width it will occupy. Units without a drawing count a full slot
                        ' width.
                        cadDataItemShape.ChangeScale(cadDataItemShape.Pin, minScale, minScale)
                        tempWidth = cadDataItemShape.Width
                    End If
                End If
            End If

            totalWidth += tempWidth
        Next

        ' minScale stays at MaxValue only when there are no units, and 1 is used then.
        If minScale = Double.MaxValue Then
            minScale = 1
        End If

        ' Gap is the average unused slot width plus a margin of 5 in zoom mode or 2 otherwise. Two
        ' slots of 100 with scaled widths 80 and 60 give (200-140)/2 + 5 = 35.
        ouSpace = (ouSize.Width * outdoorUnits.Count - totalWidth) / outdoorUnits.Count + If(isZoom, 5, 2)
    End Sub

End Class
