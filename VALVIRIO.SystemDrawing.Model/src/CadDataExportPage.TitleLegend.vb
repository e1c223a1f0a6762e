' Draws the title, the stacked explanatory notes and the legend table onto an SdoPage, and works
' out how tall a model list must be. CreateTitle places the title text with a frame and records
' its pin in _titlePoint. CreateComment walks a point downward, adding one note per set existence
' flag and then optional icons with captions. AddText is the shared helper that creates and styles
' a text shape. CreateLegendList lays text on a fixed grid of offsets, and GetModelListHeight
' counts distinct model names per equipment category to size a row-based list. Option Strict Off
' allows implicit narrowing, such as storing shape results in SdoTextShape variables without a
' cast.
Option Strict Off

Imports System.Math

Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports VALVIRIO.Windows.DataExportNew
Imports VALVIRIO.SystemDrawing.Model.GlobalModule.AgeNumber


Partial Public Class CadDataExportPage




    Private Sub CreateTitle(page As SdoPage, ByVal pt As SdoPoint)


        ' The resource string is only the fallback title; a system division, when present,
        ' replaces it with its DivisionName.
        Dim text As String = ResourceUtility.GetInstance.GetString("D0002F0029")

        If _systemItem.SystemDivision IsNot Nothing Then
            text = _systemItem.SystemDivision.DivisionName
        End If

        Dim titleTextShape As SdoTextShape

        ' The text is created at the origin and styled first, then moved, so its Width and Height
        ' already reflect the font when the frame rectangle is sized from them.
        titleTextShape = DirectCast(page.Shapes.AddText(0, 0, text), SdoTextShape)
        InitializeShape(titleTextShape, UnitLayerName)
        titleTextShape.PinType = SdoShapePinTypes.LeftBottom
        titleTextShape.TextFontName = _textFontName
        titleTextShape.TextFontHeight = 15
        titleTextShape.Refresh()

        titleTextShape.Pin = New SdoPoint(pt.X, pt.Y)
        titleTextShape.Refresh()

        ' The frame is as wide as the title text and 10 units taller than it, and shares the
        ' text's left-bottom pin, so both are anchored at the same corner.
        Dim SdoUpperShape As SdoShape = page.Shapes.AddRectangle(0, 0, titleTextShape.Width, titleTextShape.Height + 10)
        InitializeShape(SdoUpperShape, UnitLayerName)
        SdoUpperShape.PinType = SdoShapePinTypes.LeftBottom
        SdoUpperShape.Pin = titleTextShape.Pin
        SdoUpperShape.Refresh()

        ' The title's final pin is kept in _titlePoint for other layout code in the class.
        _titlePoint = titleTextShape.Pin

    End Sub

    ''' <summary>
    ''' Notes are stacked in a fixed order, one per set flag, each pinned left-top at pt; after each
    ''' one pt moves 23 below that note's pin. For example, starting at Y 500 with two flags set,
    ''' the notes sit at 500 and 477 and pt ends at 454. Unset flags leave no gap.
    ''' </summary>
    Private Sub CreateComment(page As SdoPage, ByVal pt As SdoPoint)

        Dim commentTextShape As SdoTextShape = Nothing

        If _u5u6ExistFlag Then
            ' The literal "U5/U6" inside the resource text is replaced with U5U6Str; the next two
            ' notes do the same with their own placeholders.
            Dim comment = ResourceUtility.GetInstance().GetString("D0002F0030").Replace("U5/U6", U5U6Str)
            commentTextShape =
            DirectCast(AddText(page, comment, UnitLayerName, pt, SdoShapePinTypes.LeftTop), SdoTextShape)
            pt = New SdoPoint(pt.X, commentTextShape.Pin.Y - 23)
        End If
        If _u3u4ExistFlag Then
            Dim comment = ResourceUtility.GetInstance().GetString("D0002F0031").Replace("U3/U4", U3U4Str)
            commentTextShape =
                DirectCast(AddText(page, comment, UnitLayerName, pt, SdoShapePinTypes.LeftTop), SdoTextShape)
            pt = New SdoPoint(pt.X, commentTextShape.Pin.Y - 23)
        End If
        If _u1u2ExistFlag Then
            Dim comment = ResourceUtility.GetInstance().GetString("D0002F0032").Replace("U1/U2", U1U2Str)
            commentTextShape =
                DirectCast(AddText(page, comment, UnitLayerName, pt, SdoShapePinTypes.LeftTop), SdoTextShape)
            pt = New SdoPoint(pt.X, commentTextShape.Pin.Y - 23)
        End If
        If _abExistFlag Then
            ' Here the "A/B" placeholder is replaced by the fixed text "A,B" rather than a field.
            Dim comment = ResourceUtility.GetInstance().GetString("D0002F0033").Replace("A/B", "A,B")
            commentTextShape =
                DirectCast(AddText(page, comment, UnitLayerName, pt, SdoShapePinTypes.LeftTop), SdoTextShape)
            pt = New SdoPoint(pt.X, commentTextShape.Pin.Y - 23)
        End If
        If _rs485ExistFlag Then
            commentTextShape =
                DirectCast(
                    AddText(page, ResourceUtility.GetInstance().GetString("D0002F0034"), UnitLayerName, pt,
                            SdoShapePinTypes.LeftTop), SdoTextShape)
            pt = New SdoPoint(pt.X, commentTextShape.Pin.Y - 23)
        End If
        If _123ExistFlag Then
            commentTextShape =
                DirectCast(
                    AddText(page, ResourceUtility.GetInstance().GetString("D0002F0035"), UnitLayerName, pt,
                            SdoShapePinTypes.LeftTop), SdoTextShape)
            pt = New SdoPoint(pt.X, commentTextShape.Pin.Y - 23)
        End If
        If _12ExistFlag Then
            commentTextShape =
                DirectCast(
                    AddText(page, ResourceUtility.GetInstance().GetString("D0002F0036"), UnitLayerName, pt,
                            SdoShapePinTypes.LeftTop), SdoTextShape)
            pt = New SdoPoint(pt.X, commentTextShape.Pin.Y - 23)
        End If

        ' The pull box icon is placed 7 right of and 40 below the current point.
        If _pullBoxExistFlag Then
            Dim sdoBox As SdoShape =
                AddPulBox(page, New SdoPoint(pt.X + 7, pt.Y - 40), UnitLayerName)
            Dim boxTextShape As SdoTextShape = page.Shapes.AddText(0, 0, ResourceUtility.GetInstance.GetString("D0002F0037"))
            InitializeShape(boxTextShape, UnitLayerName)
            boxTextShape.PinType = SdoShapePinTypes.LeftMiddle
            boxTextShape.TextFontName = _textFontName
            boxTextShape.TextFontHeight = 15
            boxTextShape.Refresh()

            ' The caption's X is the icon pin X plus the icon width plus a 7-unit gap plus half
            ' the caption width; for an icon pinned at X 107 and 20 wide, with a 60-wide caption,
            ' that gives 107 + 20 + 7 + 30 = 164. Y matches the icon pin.
            boxTextShape.Pin = New SdoPoint(sdoBox.Pin.X + sdoBox.Width + 7 + boxTextShape.Width / 2,
                                       sdoBox.Pin.Y)
            boxTextShape.Refresh()

            ' Moving pt to the icon's Y makes a following power supply icon land another 40 below
            ' this one.
            pt = New SdoPoint(pt.X, sdoBox.Pin.Y)
        End If


        ' The power supply icon uses the same 7-right, 40-down offset from pt; pt is not advanced
        ' afterwards.
        If _ldiPowerSupplyExistFlag Then
            Dim sdoBox As SdoShape =
    AddLDIPowerSupplyIcon(page, New SdoPoint(pt.X + 7, pt.Y - 40), UnitLayerName)

            ' The caption is two lines: a resource heading, a line break, then the electric
            ' caption built from _systemItem.
            Dim electricCaption As String = ResourceUtility.GetInstance().GetString("D0002F0109") & Environment.NewLine & getElectricCaption(Nothing, _systemItem)

            Dim powerTextShape As SdoTextShape = page.Shapes.AddText(0, 0, electricCaption)
            InitializeShape(powerTextShape, UnitLayerName)
            powerTextShape.PinType = SdoShapePinTypes.LeftMiddle
            powerTextShape.TextFontName = _textFontName
            powerTextShape.TextFontHeight = 15
            powerTextShape.Refresh()
            ' The caption sits 23 right of the icon pin plus half its own width, and a quarter of
            ' its height below the icon pin's Y, so the two-line text is offset downward against
            ' the icon.
            powerTextShape.Pin =
                New SdoPoint(sdoBox.Pin.X + 23 + powerTextShape.Width / 2,
                             sdoBox.Pin.Y - powerTextShape.Height / 4)
            powerTextShape.Refresh()

        End If
    End Sub

    ''' <summary>
    ''' Creates a text shape directly at pt and applies layer, pin type, the class font and a font
    ''' height of 15 times scale. The height goes through CInt, which rounds half to even, so scale
    ''' 1.5 gives 22.5 and becomes 22. The result is typed Object, so callers DirectCast it to
    ''' SdoTextShape.
    ''' </summary>
    Private Function AddText(
                            page As SdoPage,
                            ByVal text As String, layerKey As String, ByVal pt As SdoPoint,
                            Optional ByVal pintype As SdoShapePinTypes = SdoShapePinTypes.LeftTop, Optional scale As Double = 1) As Object
        Dim textShape As SdoTextShape = page.Shapes.AddText(pt, text)
        Dim fontHeight As Integer = CInt(15 * scale)

        InitializeShape(textShape, layerKey)
        textShape.PinType = pintype
        textShape.TextFontName = _textFontName
        textShape.TextFontHeight = fontHeight
        textShape.Refresh()
        Return textShape
    End Function

    ''' <summary>
    ''' Returns the stored legend frame height as is; nothing is computed here.
    ''' </summary>
    Private Function GetLegendListHeight() As Integer
        Return _legendFrameHeight
    End Function


    ''' <summary>
    ''' Each cell is placed at pt plus one column offset from xPoints and one row offset from
    ''' yPoints; rows are 20 apart downward. Row 0 holds the headers, row 1 a dashed rule, rows 2 to
    ''' 5 one line each with label, string field, type text and a formatted spec, and rows 6 and 7
    ''' only spec text in the last column.
    ''' </summary>
    Private Sub CreateLegendList(sys As TubingSystem, page As SdoPage, pt As SdoPoint)
        Dim legendtHeight As Integer
        legendtHeight = _legendFrameHeight

        ' 表内のX座標の基準位置.
        Dim xPoints As Integer() = {0, 250, 325, 480, 800}
        ' 表内のY座標の基準位置.
        Dim yPoints As Integer() = {0, -20, -40, -60, -80, -100, -120, -140, -160, -legendtHeight}

        ' 凡例線の種類の文字列を格納する変数.
        Dim linetypeStr As String =
                        "- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - " &
                        "- - - - - - - - - - - - - - - - - - - - - - - -"

        ' The dashed rule is drawn as a text string at row 1, directly under the header row.
        CreateListText(page, New SdoPoint(pt.X + xPoints(0), pt.Y + yPoints(1)), linetypeStr, SdoShapePinTypes.LeftTop)

        ' 凡例のタイトルを書く.
        CreateListText(page, New SdoPoint(pt.X + xPoints(0), pt.Y + yPoints(0)), ResourceUtility.GetInstance().GetString("D0113F0000"),
                       SdoShapePinTypes.LeftTop)
        CreateListText(page, New SdoPoint(pt.X + xPoints(1), pt.Y + yPoints(0)), ResourceUtility.GetInstance().GetString("D0113F0005"),
                       SdoShapePinTypes.LeftTop)
        CreateListText(page, New SdoPoint(pt.X + xPoints(2), pt.Y + yPoints(0)), ResourceUtility.GetInstance().GetString("D0114F0000"),
                       SdoShapePinTypes.LeftTop)
        CreateListText(page, New SdoPoint(pt.X + xPoints(3), pt.Y + yPoints(0)), ResourceUtility.GetInstance().GetString("D0113F0006"),
                       SdoShapePinTypes.LeftTop)

        ' 本体配管区分に対応する文字列を書く.
        CreateListText(page, New SdoPoint(pt.X + xPoints(0), pt.Y + yPoints(2)), ResourceUtility.GetInstance().GetString("D0114F0005"),
                       SdoShapePinTypes.LeftTop)
        CreateListText(page, New SdoPoint(pt.X + xPoints(0), pt.Y + yPoints(3)), ResourceUtility.GetInstance().GetString("D0114F0006"),
                       SdoShapePinTypes.LeftTop)

        CreateListText(page, New SdoPoint(pt.X + xPoints(0), pt.Y + yPoints(4)), ResourceUtility.GetInstance().GetString("D0114F0007"),
                       SdoShapePinTypes.LeftTop)
        CreateListText(page, New SdoPoint(pt.X + xPoints(0), pt.Y + yPoints(5)), ResourceUtility.GetInstance().GetString("D0114F0008"),
                       SdoShapePinTypes.LeftTop)

        ' The second column takes the U1U2Str, U3U4Str, U5U6Str and ABStr fields, in the same row
        ' order as the labels above.
        CreateListText(page, New SdoPoint(pt.X + xPoints(1), pt.Y + yPoints(2)), U1U2Str, SdoShapePinTypes.LeftTop)
        CreateListText(page, New SdoPoint(pt.X + xPoints(1), pt.Y + yPoints(3)), U3U4Str, SdoShapePinTypes.LeftTop)
        CreateListText(page, New SdoPoint(pt.X + xPoints(1), pt.Y + yPoints(4)), U5U6Str, SdoShapePinTypes.LeftTop)
        CreateListText(page, New SdoPoint(pt.X + xPoints(1), pt.Y + yPoints(5)), ABStr, SdoShapePinTypes.LeftTop)

        CreateListText(page, New SdoPoint(pt.X + xPoints(2), pt.Y + yPoints(2)), ResourceUtility.GetInstance().GetString("D0114F0001"),
                       SdoShapePinTypes.LeftTop)
        ' 選択機で利用するため
        CreateListText(page, New SdoPoint(pt.X + xPoints(2), pt.Y + yPoints(3)), ResourceUtility.GetInstance().GetString("D0114F0001"),
                       SdoShapePinTypes.LeftTop)
        CreateListText(page, New SdoPoint(pt.X + xPoints(2), pt.Y + yPoints(4)), ResourceUtility.GetInstance().GetString("D0114F0001"),
                       SdoShapePinTypes.LeftTop)
        CreateListText(page, New SdoPoint(pt.X + xPoints(2), pt.Y + yPoints(5)), ResourceUtility.GetInstance().GetString("D0114F0002"),
                       SdoShapePinTypes.LeftTop)

        ' _lineState(0), (1) and (2) each choose, for rows 2, 3 and 4, between two spec texts,
        ' depending on whether that entry equals AgeNumber.TypeOld_1. The numbers are filled into
        ' the chosen resource format through GetDecStr.
        If _lineState(0) = AgeNumber.TypeOld_1 Then
            CreateListText(page, New SdoPoint(pt.X + xPoints(3), pt.Y + yPoints(2)),
                           String.Format(ResourceUtility.GetInstance().GetString("D0113F0009"), GetDecStr(1, 1), GetDecStr(1.5, 1),
                             GetDecStr(1000, 0)), SdoShapePinTypes.LeftTop)
        Else
            CreateListText(page, New SdoPoint(pt.X + xPoints(3), pt.Y + yPoints(2)),
                           String.Format(ResourceUtility.GetInstance().GetString("D0113F0007"), GetDecStr(1.25, 2), GetDecStr(1000, 0),
                             GetDecStr(2, 1),
                             GetDecStr(2000, 0)), SdoShapePinTypes.LeftTop)
        End If
        If _lineState(1) = AgeNumber.TypeOld_1 Then
            ' In this branch the first format argument is the fixed text "1.0-1.5" instead of a
            ' GetDecStr result.
            CreateListText(page, New SdoPoint(pt.X + xPoints(3), pt.Y + yPoints(3)),
                           String.Format(ResourceUtility.GetInstance().GetString("D0113F0007"), "1.0-1.5", GetDecStr(1000, 0),
                             GetDecStr(2, 1),
                             GetDecStr(2000, 0)), SdoShapePinTypes.LeftTop)
        Else
            CreateListText(page, New SdoPoint(pt.X + xPoints(3), pt.Y + yPoints(3)),
                           String.Format(ResourceUtility.GetInstance().GetString("D0113F0007"), GetDecStr(1.25, 2), GetDecStr(1000, 0),
                             GetDecStr(2, 1),
                             GetDecStr(2000, 0)), SdoShapePinTypes.LeftTop)
        End If

        If _lineState(2) = AgeNumber.TypeOld_1 Then
            CreateListText(page, New SdoPoint(pt.X + xPoints(3), pt.Y + yPoints(4)),
                           String.Format(ResourceUtility.GetInstance().GetString("D0113F0009"), GetDecStr(1, 1), GetDecStr(1.5, 1),
                             GetDecStr(1000, 0)), SdoShapePinTypes.LeftTop)
        Else
            CreateListText(page, New SdoPoint(pt.X + xPoints(3), pt.Y + yPoints(4)),
                           String.Format(ResourceUtility.GetInstance().GetString("D0113F0009"), GetDecStr(1.25, 2), GetDecStr(2, 1),
                             GetDecStr(100, 0)), SdoShapePinTypes.LeftTop)
        End If

        ' Rows 5, 6 and 7 do not depend on _lineState and always use the same formats and values.
        CreateListText(page, New SdoPoint(pt.X + xPoints(3), pt.Y + yPoints(5)), String.Format(ResourceUtility.GetInstance().GetString("D0113F0010"), GetDecStr(0.5, 1), GetDecStr(2, 1), GetDecStr(500, 0)),
                       SdoShapePinTypes.LeftTop)
        CreateListText(page, New SdoPoint(pt.X + xPoints(3), pt.Y + yPoints(6)), String.Format(ResourceUtility.GetInstance().GetString("D0113F0011"), GetDecStr(400, 0)),
                       SdoShapePinTypes.LeftTop)
        CreateListText(page, New SdoPoint(pt.X + xPoints(3), pt.Y + yPoints(7)), String.Format(ResourceUtility.GetInstance().GetString("D0113F0012"), GetDecStr(200, 0)),
                       SdoShapePinTypes.LeftTop)

        ' The footer is centered at half of the last column offset (800 / 2 = 400) on row 8, using
        ' a center-middle pin.
        CreateListText(page, New SdoPoint(pt.X + xPoints(4) / 2, pt.Y + yPoints(8)), ResourceUtility.GetInstance().GetString("D0113F0014"),
                       SdoShapePinTypes.CenterMiddle)

    End Sub


    ''' <summary>
    ''' Counts occurrences per model name in six dictionaries, but only the number of distinct keys
    ''' affects the result, since repeats of a name share one row. The height is _legendRowHeight
    ''' times the total distinct count plus one; for example, one outdoor set, three indoor models
    ''' and two branch models give 6 rows, so 7 times the row height.
    ''' </summary>
    Private Function GetModelListHeight(ts As TubingSystem) As Integer
        Dim modelouttypes As New Dictionary(Of String, Integer)
        Dim modelindoors As New Dictionary(Of String, Integer)
        Dim modelventilators As New Dictionary(Of String, Integer)
        Dim modelbranches As New Dictionary(Of String, Integer)
        Dim modelflowselectors As New Dictionary(Of String, Integer)
        Dim modelheaderjoints As New Dictionary(Of String, Integer)

        Dim totalRow As Integer
        Dim otherList = GetOtherObject(ts)

        ' With a set outdoor unit, only the set's model name is counted, as one row; the
        ' individual outdoor units do not add rows.
        If ts.SetOutdoorUnit IsNot Nothing Then
            Dim modelname As String = String.Empty

            modelname = ts.SetOutdoorUnit.ModelName(ts.AntiCorrosion)
            modelouttypes.Add(modelname, 1)
            For Each setname In ts.OutdoorUnits
                Dim is3way As Boolean = setname.MasterDivision.Is3way
            Next

        Else
            For Each outdoor In ts.OutdoorUnits
                Dim modelname As String = String.Empty

                ' Without a set, each outdoor unit counts by its master's model name, and units
                ' lacking a Master or MasterDivision are skipped.
                If outdoor.Master IsNot Nothing AndAlso outdoor.MasterDivision IsNot Nothing Then
                    modelname = outdoor.Master.ModelName(ts.AntiCorrosion)
                    If modelouttypes.ContainsKey(modelname) Then
                        modelouttypes(modelname) += 1
                    Else
                        modelouttypes.Add(modelname, 1)
                    End If
                    Dim is3way As Boolean = outdoor.MasterDivision.Is3way
                End If
            Next outdoor
        End If

        '室内機
        For Each indoor In ts.IndoorUnits
            ' Indoor units are keyed by Master(False).ModelName, so all units sharing that name
            ' collapse into one row.
            If modelindoors.ContainsKey(indoor.Master(False).ModelName) Then
                modelindoors(indoor.Master(False).ModelName) += 1
            Else
                modelindoors.Add(indoor.Master(False).ModelName, 1)
            End If
        Next indoor

        ' From the other objects only Ventilator and ERVKit items are counted, and both share the
        ' modelventilators dictionary, so a model name appearing in both types still counts once.
        For Each item In otherList
            If TypeOf item Is Ventilator Then
                Dim ventilatorItem = DirectCast(item, Ventilator)
                If ventilatorItem.Master IsNot Nothing Then
                    If modelventilators.ContainsKey(ventilatorItem.Master.ModelName) Then
                        modelventilators(ventilatorItem.Master.ModelName) += 1
                    Else
                        modelventilators.Add(ventilatorItem.Master.ModelName, 1)
                    End If
                End If
            ElseIf TypeOf item Is ERVKit Then
                Dim ervKitItem As ERVKit = CType(item, ERVKit)
                If ervKitItem.Master IsNot Nothing Then
                    If modelventilators.ContainsKey(ervKitItem.Master.ModelName) Then
                        modelventilators(ervKitItem.Master.ModelName) += 1
                    Else
                        modelventilators.Add(ervKitItem.Master.ModelName, 1)
                    End If
                End If
            End If
        Next item

        '分岐ユニット
        For Each branchItem In ts.Branches
            ' Branches are counted by their master's model name the same way.
            If modelbranches.ContainsKey(branchItem.Master.ModelName) Then
                modelbranches(branchItem.Master.ModelName) += 1
            Else
                modelbranches.Add(branchItem.Master.ModelName, 1)
            End If
        Next branchItem

        ' Flow selectors and header joints without a Master are skipped.
        For Each selector In ts.FlowSelectors
            If selector.Master IsNot Nothing Then
                If modelflowselectors.ContainsKey(selector.Master.ModelName) Then
                    modelflowselectors(selector.Master.ModelName) += 1
                Else
                    modelflowselectors.Add(selector.Master.ModelName, 1)
                End If
            End If
        Next selector

        For Each headerJoints In ts.HeaderJoints
            If headerJoints.Master IsNot Nothing Then
                If modelheaderjoints.ContainsKey(headerJoints.Master.ModelName) Then
                    modelheaderjoints(headerJoints.Master.ModelName) += 1
                Else
                    modelheaderjoints.Add(headerJoints.Master.ModelName, 1)
                End If
            End If
        Next headerJoints

        ' The total is the sum of distinct model names across the six categories.
        totalRow = modelouttypes.Count + modelindoors.Count +
            modelventilators.Count + modelbranches.Count + modelflowselectors.Count + modelheaderjoints.Count

        Return _legendRowHeight * (totalRow + 1)

    End Function


End Class
