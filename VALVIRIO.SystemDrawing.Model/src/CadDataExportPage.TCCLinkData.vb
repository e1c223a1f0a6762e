' Draws the central-control link annotations onto the pages of a CAD export. SetTCCLinkData draws
' a three-vertex leader off the left side of one unit's shape and marks it with a wavy line and a
' two-wire power-supply mark. It labels the leader with U3U4Str, then stacks the link names and an
' optional central-controller line beside it, capped at seven lines. SetTCCLinkDataOther handles
' ventilator and ERV tubing systems: it finds linked objects through CentralControl, draws short
' connectors above their shapes, collects the connector ends per page and row, and joins them into
' horizontal runs with wavy continuation marks and page-reference text. Both methods find where an
' object was drawn through _cadUnitLinkTree.NodeDic and the caller's sysShapeDic, and only draw
' for objects that have both a node and a shape.
Imports ExcelOutput
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports VALVIRIO.OutOfVisibilityAreaErrorLog.Model
Imports VALVIRIO.WiringLineDrawer.Model
Imports VALVIRIO.WiringLineDrawer.Model.CentralControl

Partial Public Class CadDataExportPage

#Region "定数定義"

#End Region

#Region "変数定義"

#End Region

#Region "Shared 変数定義"

#End Region

    ''' <summary>
    ''' Draws one unit's link annotation. With isLc the annotation moves to the first indoor unit in
    ''' bc, and its rows step to lower Y from the quarter-height point; otherwise it attaches to
    ''' item, and rows step to higher Y from the pin height. drawToCCNo adds a trailing controller
    ''' line: 0 adds none, 1 uses resource D0114F0019, and 2 appends D0114F0020 to it. isGroupHead
    ''' only affects the vertical offset in the non-isLc branch.
    ''' </summary>
    Private Sub SetTCCLinkData(page As SdoPage, sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), item As ISystemObject, tccLinkNameList As List(Of String), isLc As Boolean, bc As BlockCollection, drawToCCNo As Integer, isGroupHead As Boolean)
        ' Counts text rows drawn so far; each row moves the text by 15 * 1.5 = 22.5 units, so row
        ' 3 sits 67.5 units from row 0.
        Dim lineCount As Integer = 0
        If isLc Then
            Dim indoorNode As CadUnitLinkTree.CadNode = Nothing
            ' Only the first block whose unit type is 室内機 is used; if none matches, item keeps the
            ' value passed in.
            For Each block As KeyValuePair(Of Point, BlockObject) In bc
                If block.Value.UnitItem.ObjectType = ObjectTypeKeys.室内機 Then
                    Dim indoor As IndoorUnit = CType(block.Value.UnitItem.SystemObject, IndoorUnit)
                    ' Direct indexing here requires the indoor unit to have both a node and a
                    ' drawn shape.
                    indoorNode = _cadUnitLinkTree.NodeDic(indoor)
                    Dim indoorShape As SdoShape = sysShapeDic(indoorNode)
                    item = indoor
                    Exit For
                End If
            Next
            If _cadUnitLinkTree.NodeDic.ContainsKey(item) AndAlso sysShapeDic.ContainsKey(_cadUnitLinkTree.NodeDic(item)) Then
                Dim unitNode As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(item)
                ' The anchor is 200 left of the shape's left edge and 56 lower in Y than its
                ' quarter-height point, which is the leader's last vertex; the lineCount term is
                ' zero here.
                Dim textPoint As New SdoPoint(sysShapeDic(unitNode).Pin.X - sysShapeDic(unitNode).Width / 2 - 200, sysShapeDic(unitNode).Pin.Y - sysShapeDic(unitNode).Height / 4 - 56 - lineCount * 15 * 1.5)
                Dim textShape As SdoTextShape = Nothing
                ' Nothing is drawn when there is neither a link name nor a controller line to
                ' show.
                If sysShapeDic.ContainsKey(unitNode) AndAlso (tccLinkNameList.Count > 0 OrElse drawToCCNo > 0) Then
                    Dim lineShape As SdoPolylineShape = page.Shapes.AddPolyline(-1)
                    InitializeShape(lineShape, UnitLayerName)
                    ' Leader path: from the left edge at quarter height, diagonally 91 left and 56
                    ' lower, then level out to 200 left, where the text column starts.
                    lineShape.Vertexes.Add(New SdoPoint(sysShapeDic(unitNode).Pin.X - sysShapeDic(unitNode).Width / 2, sysShapeDic(unitNode).Pin.Y - sysShapeDic(unitNode).Height / 4))
                    lineShape.Vertexes.Add(New SdoPoint(sysShapeDic(unitNode).Pin.X - sysShapeDic(unitNode).Width / 2 - 91, sysShapeDic(unitNode).Pin.Y - sysShapeDic(unitNode).Height / 4 - 56))
                    lineShape.Vertexes.Add(New SdoPoint(sysShapeDic(unitNode).Pin.X - sysShapeDic(unitNode).Width / 2 - 200, sysShapeDic(unitNode).Pin.Y - sysShapeDic(unitNode).Height / 4 - 56))
                    lineShape.Refresh()
                    ' Set whenever a U3U4 leader is drawn, so it records that the export contains
                    ' at least one.
                    _u3u4ExistFlag = True
                    AddWavyLine(page, textPoint, False, UnitLayerName)
                    AddMarkForPowerSupplyWiring(lineShape, WireTypeKeys.二本, UnitLayerName)
                    ' The label is created at the origin and refreshed first so its Height is
                    ' known; it is then placed at the diagonal's end X, half a text height off the
                    ' leader row.
                    textShape = page.Shapes.AddText(0, 0, U3U4Str, -1)
                    InitializeShape(textShape, UnitLayerName)
                    textShape.PinType = SdoShapePinTypes.LeftBottom
                    textShape.TextFontName = _textFontName
                    textShape.TextFontHeight = 15
                    textShape.Refresh()
                    Dim textX As Double = lineShape.Vertexes.Item(1).X
                    textShape.Pin = New SdoPoint(textX, textPoint.Y - textShape.Height / 2)
                    textShape.Refresh()
                    ' One row per name, each 22.5 lower in Y than the previous one.
                    For Each tccLinkName As String In tccLinkNameList
                        textPoint = New SdoPoint(sysShapeDic(unitNode).Pin.X - sysShapeDic(unitNode).Width / 2 - 200, sysShapeDic(unitNode).Pin.Y - sysShapeDic(unitNode).Height / 4 - 56 - lineCount * 15 * 1.5)
                        Dim linkText As String = tccLinkName
                        ' "To " prefixes only the first row, and only when no controller line
                        ' follows.
                        If lineCount = 0 AndAlso drawToCCNo = 0 Then
                            linkText = "To " & linkText
                        End If
                        textShape = page.Shapes.AddText(textPoint.X - 12, textPoint.Y, linkText, -1)
                        InitializeShape(textShape, UnitLayerName)
                        textShape.PinType = SdoShapePinTypes.LeftBottom
                        textShape.TextFontName = _textFontName
                        textShape.TextFontHeight = 15
                        Dim maxLineCount As Integer = 7
                        ' Lists longer than seven collapse to seven rows. For example, with 10
                        ' names, rows 0-4 show names 1-5, and row 5 shows "(Total 10 system
                        ' connected) ︙". Row 6 shows the 10th name, and the loop exits with
                        ' lineCount 7.
                        If tccLinkNameList.Count > maxLineCount Then
                            ' lineCount is advanced before Exit For so the controller line lands
                            ' on the next free row.
                            If lineCount = maxLineCount - 1 Then
                                textShape.Text = tccLinkNameList.Last()
                                textShape.Refresh()
                                lineCount += 1
                                Exit For
                            End If
                            If lineCount = maxLineCount - 2 Then
                                Dim totalText As String = ""
                                totalText = "(Total " & tccLinkNameList.Count.ToString() & " system connected) "
                                totalText &= "︙"
                                textShape.Text = totalText
                            End If
                        End If
                        textShape.Refresh()
                        Dim textWidth As Integer = CInt(textShape.Width)
                        lineCount += 1
                    Next
                    ' The controller line goes one row past the last name; with no names it takes
                    ' row 0.
                    If drawToCCNo >= 1 Then
                        textPoint = New SdoPoint(sysShapeDic(unitNode).Pin.X - sysShapeDic(unitNode).Width / 2 - 200, sysShapeDic(unitNode).Pin.Y - sysShapeDic(unitNode).Height / 4 - 56 - lineCount * 15 * 1.5)
                        Dim ccText As String = ResourceUtility.GetInstance().GetString("D0114F0019")
                        ' Any value other than 2, including values above 2, uses only the first
                        ' resource text.
                        If drawToCCNo = 2 Then
                            ccText &= ResourceUtility.GetInstance().GetString("D0114F0020")
                        End If
                        textShape = page.Shapes.AddText(textPoint.X - 12, textPoint.Y, ccText, -1)
                        InitializeShape(textShape, UnitLayerName)
                        textShape.PinType = SdoShapePinTypes.LeftBottom
                        textShape.TextFontName = _textFontName
                        textShape.TextFontHeight = 15
                        textShape.Refresh()
                    End If
                End If
            End If
        ElseIf _cadUnitLinkTree.NodeDic.ContainsKey(item) AndAlso sysShapeDic.ContainsKey(_cadUnitLinkTree.NodeDic(item)) Then
            Dim unitNode As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(item)
            Dim textPoint As New SdoPoint(sysShapeDic(unitNode).Pin.X - sysShapeDic(unitNode).Width / 2 - 200, sysShapeDic(unitNode).Pin.Y + lineCount * 15 * 1.5)
            Dim textShape As SdoTextShape = Nothing
            Dim offsetY As Double = 0
            If sysShapeDic.ContainsKey(unitNode) Then
                If tccLinkNameList.Count > 0 OrElse drawToCCNo > 0 Then
                    Dim lineShape As SdoPolylineShape = page.Shapes.AddPolyline(-1)
                    InitializeShape(lineShape, UnitLayerName)
                    ' Leader path: from the left edge 56 lower than the pin, to pin height 14
                    ' units further left, then level to 200 left.
                    lineShape.Vertexes.Add(New SdoPoint(sysShapeDic(unitNode).Pin.X - sysShapeDic(unitNode).Width / 2, sysShapeDic(unitNode).Pin.Y - 56))
                    lineShape.Vertexes.Add(New SdoPoint(sysShapeDic(unitNode).Pin.X - sysShapeDic(unitNode).Width / 2 - 14, sysShapeDic(unitNode).Pin.Y))
                    lineShape.Vertexes.Add(New SdoPoint(sysShapeDic(unitNode).Pin.X - sysShapeDic(unitNode).Width / 2 - 200, sysShapeDic(unitNode).Pin.Y))
                    lineShape.Refresh()
                    _u3u4ExistFlag = True
                    AddWavyLine(page, textPoint, False, UnitLayerName)
                    AddMarkForPowerSupplyWiring(lineShape, WireTypeKeys.二本, UnitLayerName)
                    textShape = page.Shapes.AddText(0, 0, U3U4Str, -1)
                    InitializeShape(textShape, UnitLayerName)
                    textShape.PinType = SdoShapePinTypes.LeftMiddle
                    textShape.TextFontName = _textFontName
                    textShape.TextFontHeight = 15
                    textShape.Refresh()
                    ' The label goes 50 left of the shape's left edge, after a refresh that gives
                    ' it a Height.
                    textShape.Pin = New SdoPoint(sysShapeDic(unitNode).Pin.X - sysShapeDic(unitNode).Width / 2 - 50, textPoint.Y - textShape.Height / 2)
                    textShape.Refresh()
                    ' With two or more names, the stack is shifted back: a group head moves a
                    ' fixed 15, and any other unit moves half a text height per name (4 names give
                    ' -30). Zero or one name keeps offsetY 0.
                    If tccLinkNameList.Count >= 2 Then
                        If isGroupHead Then
                            offsetY = -15
                        Else
                            offsetY = tccLinkNameList.Count * 15 * 0.5 * -1
                        End If
                    End If
                    For Each tccLinkName As String In tccLinkNameList
                        ' Rows step to higher Y by 22.5 from the pin height, plus offsetY.
                        textPoint = New SdoPoint(sysShapeDic(unitNode).Pin.X - sysShapeDic(unitNode).Width / 2 - 200, sysShapeDic(unitNode).Pin.Y + lineCount * 15 * 1.5 + offsetY)
                        Dim linkText As String = tccLinkName
                        If lineCount = 0 AndAlso drawToCCNo = 0 Then
                            linkText = "To " & linkText
                        End If
                        textShape = page.Shapes.AddText(textPoint.X - 12, textPoint.Y, linkText, -1)
                        InitializeShape(textShape, UnitLayerName)
                        textShape.PinType = SdoShapePinTypes.LeftBottom
                        textShape.TextFontName = _textFontName
                        textShape.TextFontHeight = 15
                        Dim maxLineCount As Integer = 7
                        ' Same seven-row cap as in the isLc branch.
                        If tccLinkNameList.Count > maxLineCount Then
                            If lineCount = maxLineCount - 1 Then
                                textShape.Text = tccLinkNameList.Last()
                                textShape.Refresh()
                                lineCount += 1
                                Exit For
                            End If
                            If lineCount = maxLineCount - 2 Then
                                Dim totalText As String = ""
                                totalText = "(Total " & tccLinkNameList.Count.ToString() & " system connected) "
                                totalText &= "︙"
                                textShape.Text = totalText
                            End If
                        End If
                        textShape.Refresh()
                        Dim textWidth As Integer = CInt(textShape.Width)
                        lineCount += 1
                    Next
                    If drawToCCNo >= 1 Then
                        ' The controller row follows the last name row and uses the same offsetY.
                        textPoint = New SdoPoint(sysShapeDic(unitNode).Pin.X - sysShapeDic(unitNode).Width / 2 - 200, sysShapeDic(unitNode).Pin.Y + lineCount * 15 * 1.5 + offsetY)
                        Dim ccText As String = ResourceUtility.GetInstance().GetString("D0114F0019")
                        If drawToCCNo = 2 Then
                            ccText &= ResourceUtility.GetInstance().GetString("D0114F0020")
                        End If
                        textShape = page.Shapes.AddText(textPoint.X - 12, textPoint.Y, ccText, -1)
                        InitializeShape(textShape, UnitLayerName)
                        textShape.PinType = SdoShapePinTypes.LeftBottom
                        textShape.TextFontName = _textFontName
                        textShape.TextFontHeight = 15
                        textShape.Refresh()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wires together the ventilator or ERV units of ts that CentralControl reports as linked. For
    ''' each undrawn object it builds the group linked to it, then draws a vertical and a stub per
    ''' member. It records their end points per page and rounded Y, and finally joins those points
    ''' into runs. For any other ts.Text, linkObjectList stays empty and nothing is drawn.
    ''' </summary>
    Private Sub SetTCCLinkDataOther(sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), ts As TubingSystem)
        ' Height above a member's pin where its bend point, and the run through it, sits.
        Dim lineLength As Double = 60
        Dim otherObjectList As List(Of ISystemObject) = GetOtherObject(ts)
        Dim layerName As String = ControlWiringLayerName
        Dim shape As SdoShape = Nothing
        ' Keeps a group from being drawn again when the outer loop reaches another of its members.
        Dim drawnObjectList As New List(Of ISystemObject)
        For Each obj As ISystemObject In otherObjectList
            If _cadUnitLinkTree.NodeDic.ContainsKey(obj) Then
                Dim node As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(obj)
                If sysShapeDic.ContainsKey(node) AndAlso Not drawnObjectList.Contains(obj) Then
                    ' Maps page, then rounded Y, to the ascending X values of connector ends on
                    ' that row; the SortedSet drops a repeated X.
                    Dim pointDic As New Dictionary(Of SdoPage, Dictionary(Of Integer, SortedSet(Of Double)))
                    Dim linkDataList As List(Of KeyValuePair(Of Integer, CentralControl.CADTCCLinkType)) = Nothing
                    Dim linkObjectList As New List(Of ISystemObject)
                    ' Only Ventilator entries count for "Ventilators" and only ERVKit entries for
                    ' "ERV". Targets are collected in otherObjectList order, once each because of
                    ' Exit For.
                    If ts.Text = "Ventilators" Then
                        linkDataList = CentralControl.GetCADTCCLinkDataVentilator(obj.Key)
                        For Each target As ISystemObject In otherObjectList
                            For Each linkData As KeyValuePair(Of Integer, CentralControl.CADTCCLinkType) In linkDataList
                                If linkData.Key = target.Key AndAlso linkData.Value = CentralControl.CADTCCLinkType.Ventilator Then
                                    linkObjectList.Add(target)
                                    Exit For
                                End If
                            Next
                        Next
                    ElseIf ts.Text = "ERV" Then
                        linkDataList = CentralControl.GetCADTCCLinkDataERVKit(obj.Key)
                        For Each target As ISystemObject In otherObjectList
                            For Each linkData As KeyValuePair(Of Integer, CentralControl.CADTCCLinkType) In linkDataList
                                If linkData.Key = target.Key AndAlso linkData.Value = CentralControl.CADTCCLinkType.ERVKit Then
                                    linkObjectList.Add(target)
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                    ' Receives a 1-based page number for each connector end recorded, in drawing
                    ' order; it supplies the "to page" numbers below.
                    Dim pageNoList As New List(Of Integer)
                    ' With one or no linked object there is nothing to connect, so pointDic stays
                    ' empty and the second loop draws nothing.
                    If linkObjectList.Count > 1 Then
                        Dim index As Integer = 0
                        For Each linkObject As ISystemObject In linkObjectList
                            If _cadUnitLinkTree.NodeDic.ContainsKey(linkObject) Then
                                Dim linkNode As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(linkObject)
                                If sysShapeDic.ContainsKey(linkNode) Then
                                    ' startPoint is the top centre of the member's shape,
                                    ' bendPoint is straight above it at Pin.Y + 60, and nextPoint
                                    ' is 14 right of the bend.
                                    Dim startPoint As New SdoPoint(sysShapeDic(linkNode).Pin.X + 0, sysShapeDic(linkNode).Pin.Y + sysShapeDic(linkNode).Height / 2)
                                    Dim bendPoint As New SdoPoint(startPoint.X, sysShapeDic(linkNode).Pin.Y + lineLength)
                                    Dim nextPoint As New SdoPoint(startPoint.X + 14, bendPoint.Y)
                                    Dim shapePage As SdoPage = sysShapeDic(linkNode).OwnerCollection.Page
                                    If Not pointDic.ContainsKey(shapePage) Then
                                        pointDic.Add(shapePage, New Dictionary(Of Integer, SortedSet(Of Double)))
                                    End If
                                    ' Every member but the first gets a vertical to its bend
                                    ' point, which is where the run from the previous member
                                    ' arrives.
                                    If index <> 0 Then
                                        shape = shapePage.Shapes.AddLine(startPoint, bendPoint, -1)
                                        InitializeShape(shape, layerName)
                                        If Not pointDic(shapePage).ContainsKey(CInt(ConvertValue.Round(bendPoint.Y, 0))) Then
                                            pointDic(shapePage).Add(CInt(ConvertValue.Round(bendPoint.Y, 0)), New SortedSet(Of Double))
                                        End If
                                        pointDic(shapePage)(CInt(ConvertValue.Round(bendPoint.Y, 0))).Add(bendPoint.X)
                                        pageNoList.Add(_sdoPageList.IndexOf(shapePage) + 1)
                                    End If
                                    ' The object whose index equals linkObjectList.Count - 1
                                    ' gets no stub to the right. Its bend point ends the row.
                                    If index <> linkObjectList.Count - 1 Then
                                        ' The stub's end, nextPoint, is where the run toward the
                                        ' next member leaves.
                                        shape = shapePage.Shapes.AddLine(startPoint, nextPoint, -1)
                                        InitializeShape(shape, layerName)
                                        If Not pointDic(shapePage).ContainsKey(CInt(ConvertValue.Round(nextPoint.Y, 0))) Then
                                            pointDic(shapePage).Add(CInt(ConvertValue.Round(nextPoint.Y, 0)), New SortedSet(Of Double))
                                        End If
                                        pointDic(shapePage)(CInt(ConvertValue.Round(nextPoint.Y, 0))).Add(nextPoint.X)
                                        pageNoList.Add(_sdoPageList.IndexOf(shapePage) + 1)
                                    End If
                                End If
                                ' A member is marked drawn and index advances even when its shape
                                ' is missing, so that member still counts as first or last.
                                drawnObjectList.Add(linkObject)
                                index += 1
                            End If
                        Next
                    End If
                    ' isFirst marks the very first point over all pages, and pageIndex and yIndex
                    ' locate the current page and row. fromPageNo carries the page of the last
                    ' outgoing run. pageNoIndex starts at 1, one past the current point's position
                    ' in pageNoList.
                    Dim isFirst As Boolean = True
                    Dim pageIndex As Integer = 0
                    Dim fromPageNo As Integer = 0
                    Dim pageNoIndex As Integer = 1
                    For Each drawPage As SdoPage In pointDic.Keys
                        Dim yIndex As Integer = 0
                        For Each y As Double In pointDic(drawPage).Keys
                            ' CInt(y) recovers the Integer key that y came from.
                            For pointIndex As Integer = 0 To pointDic(drawPage)(CInt(y)).Count - 1
                                ' The first point of each row except the very first gets an
                                ' incoming wavy mark XOffset/3 to its left, plus a line to it,
                                ' showing the run continues from a previous row or page.
                                If Not isFirst AndAlso pointIndex = 0 Then
                                    Dim fromPoint As SdoPoint = AddWavyLine(drawPage, New SdoPoint(pointDic(drawPage)(CInt(y)).ElementAtOrDefault(pointIndex) - ConstructionParam.XOffset / 3, y), False, layerName).Pin
                                    shape = drawPage.Shapes.AddPolyline(-1)
                                    InitializeShape(shape, layerName)
                                    shape.Vertexes.Add(fromPoint)
                                    shape.Vertexes.Add(pointDic(drawPage)(CInt(y)).ElementAtOrDefault(pointIndex), y)
                                    shape.Refresh()
                                    ' On pages after the first, the first row also gets "from
                                    ' page" text (D0002F0016, formatted with fromPageNo), moved
                                    ' left by its width minus 20 so it ends near the wavy mark.
                                    If pageIndex > 0 AndAlso yIndex = 0 Then
                                        Dim fromText As SdoTextShape = drawPage.Shapes.AddText(fromPoint.X, fromPoint.Y, String.Format(ResourceUtility.GetInstance().GetString("D0002F0016"), fromPageNo.ToString()), -1)
                                        InitializeShape(fromText, layerName)
                                        fromText.PinType = SdoShapePinTypes.LeftMiddle
                                        fromText.TextFontName = _textFontName
                                        fromText.TextFontHeight = 15
                                        fromText.Refresh()
                                        fromText.Pin = New SdoPoint(fromText.Pin.X - fromText.Width + 20, fromText.Pin.Y)
                                        fromText.Refresh()
                                    End If
                                End If
                                ' Even-indexed points join the next point. For example, members A,
                                ' B, C at a < b < c, with 14-unit gaps, give the points a+14, b,
                                ' b+14 and c. Pairs (0,1) and (2,3) then join A's stub to B's bend
                                ' and B's stub to C's bend.
                                If pointIndex Mod 2 = 0 AndAlso pointIndex < pointDic(drawPage)(CInt(y)).Count - 1 Then
                                    shape = drawPage.Shapes.AddPolyline(-1)
                                    InitializeShape(shape, layerName)
                                    shape.Vertexes.Add(pointDic(drawPage)(CInt(y)).ElementAtOrDefault(pointIndex), y)
                                    shape.Vertexes.Add(pointDic(drawPage)(CInt(y)).ElementAtOrDefault(pointIndex + 1), y)
                                    shape.Refresh()
                                End If
                                ' The last point of each row gets an outgoing wavy mark XOffset/3
                                ' to its right, except on the final row of the final page, where
                                ' the run ends.
                                If pointIndex = pointDic(drawPage)(CInt(y)).Count - 1 Then
                                    If yIndex <> pointDic(drawPage).Keys.Count - 1 OrElse pageIndex <> pointDic.Keys.Count - 1 Then
                                        Dim toPoint As SdoPoint = AddWavyLine(drawPage, New SdoPoint(pointDic(drawPage)(CInt(y)).ElementAtOrDefault(pointIndex) + ConstructionParam.XOffset / 3, y), False, layerName).Pin
                                        shape = drawPage.Shapes.AddPolyline(-1)
                                        InitializeShape(shape, layerName)
                                        shape.Vertexes.Add(toPoint)
                                        shape.Vertexes.Add(pointDic(drawPage)(CInt(y)).ElementAtOrDefault(pointIndex), y)
                                        shape.Refresh()
                                        ' Leaving a page from its last row adds "to page" text
                                        ' (D0002F0015) with the pageNoList entry at pageNoIndex.
                                        ' It also stores this page's number as fromPageNo for the
                                        ' next page's "from" text.
                                        If yIndex = pointDic(drawPage).Keys.Count - 1 AndAlso pageIndex <> pointDic.Keys.Count - 1 Then
                                            Dim toPageNo As Integer = 0
                                            If pageNoList(pageNoIndex) <> 0 Then
                                                toPageNo = pageNoList(pageNoIndex)
                                            End If
                                            Dim toText As SdoTextShape = drawPage.Shapes.AddText(toPoint.X, toPoint.Y, String.Format(ResourceUtility.GetInstance().GetString("D0002F0015"), toPageNo.ToString()), -1)
                                            InitializeShape(toText, layerName)
                                            toText.PinType = SdoShapePinTypes.LeftMiddle
                                            toText.TextFontName = _textFontName
                                            toText.TextFontHeight = 15
                                            toText.Refresh()
                                            toText.Pin = New SdoPoint(toText.Pin.X + toText.Width - 20, toText.Pin.Y)
                                            toText.Refresh()
                                            fromPageNo = _sdoPageList.IndexOf(drawPage) + 1
                                        End If
                                    End If
                                End If
                                ' Cleared after the first point so only that point skips the
                                ' incoming mark.
                                isFirst = False
                                pageNoIndex += 1
                            Next
                            yIndex += 1
                        Next
                        pageIndex += 1
                    Next
                End If
            End If
        Next
    End Sub

End Class
