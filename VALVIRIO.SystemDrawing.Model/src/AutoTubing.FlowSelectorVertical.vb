' Draws refrigerant tubes on the page between indoor units and a vertical flow selector, or
' between an outdoor unit and a triple branch. The flow selector routine checks geometry and
' spacing first and returns False before touching anything. Only after that does it delete the old
' tubes and draw one new polyline per indoor unit. The helpers create tube and branch objects and
' tie each model object to its page shape through Shape and Tag. All routines share the
' collections in _ts and the offset and range fields, and TripleAutoTubing reads _iuRangeRect and
' _ouRangeRect without setting them.
Option Strict Off
Option Explicit On

Imports VALVIRIO.SystemDrawing.Accessary
Imports Belnedex.Win.Drawing
Imports Belnedex.DrawingObjects
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports VALVIRIO.SystemDrawing.Pipe
Imports VALVIRIO.SystemDrawing.Note
Imports VALVIRIO.SystemDrawing.ObjectExtensions
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports MultiLanguageUtility
Partial Public Class AutoTubing

#Region "定数、メンバー変数"

#End Region

    ''' <summary>
    ''' Routes each unit in iuX, in key order, to one outlet port of fs, drawn as a vertical run, an
    ''' optional horizontal jog and a vertical drop to the port. Returns False after a message when
    ''' the selector is on the wrong side of the units or the gap cannot hold the stacked jogs.
    ''' </summary>
    Private Function FlowSelectorAutoTubing_Vertical(ByVal fs As FlowSelector, ByVal iuX As SortedList(Of Double, IndoorUnit)) As Boolean
        ' The loop below takes the minimum for Left and Bottom and the maximum for Top and Right.
        ' This means Y grows upward, so Top is the highest block edge.
        Dim objRectIuRange As New SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)
        Dim ptTop As SdoPoint
        Dim maxIuTopPinY As Double = 0
        Dim minIuTopPinY As Double = Double.MaxValue
        Dim pipe As Tube
        Dim line As SdoPolylineShape

        For Each iu As IndoorUnit In iuX.Values
            Dim objIuRect As SdoRectangle = GetBlockRect(iu.Shape.Pin)
            If objIuRect.Left < objRectIuRange.Left Then objRectIuRange.Left = objIuRect.Left
            If objIuRect.Top > objRectIuRange.Top Then objRectIuRange.Top = objIuRect.Top
            If objIuRect.Right > objRectIuRange.Right Then objRectIuRange.Right = objIuRect.Right
            If objIuRect.Bottom < objRectIuRange.Bottom Then objRectIuRange.Bottom = objIuRect.Bottom

            ' The highest and lowest pin Y values are used to check that the selector sits fully
            ' above (down) or below (up) every unit.
            If iu.Shape.Pin.Y > maxIuTopPinY Then maxIuTopPinY = iu.Shape.Pin.Y
            If iu.Shape.Pin.Y < minIuTopPinY Then minIuTopPinY = iu.Shape.Pin.Y
        Next

        ' Classifies each unit against its port. rightCount counts units whose X matches the port,
        ' so they need no jog. leftCount counts units left of their port. The remainder lie right
        ' of their port.
        Dim leftCount As Integer = 0
        Dim rightCount As Integer = 0
        For i As Integer = 0 To iuX.Count - 1
            If fs.Direction = FlowSelectorDirectionKeys.down Then
                ' Going down, unit i pairs with FunctionPoints(i + 2), so the outlet ports start
                ' at index 2.
                If fs.Shape.FunctionPoints(i + 2).Location.IdenticalX(iuX.Values(i).Shape.Pin.X) Then
                    rightCount += 1
                ElseIf (CType(iuX.Values(i).Shape, SdoShape).Pin.X < CType(fs.Shape, SdoShape).FunctionPoints(i + 2).Location.X) Then
                    leftCount += 1
                End If
            Else
                ' Going up, the pairing is reversed: unit 0 takes FunctionPoints(Count + 1), and
                ' the last unit takes index 2.
                If fs.Shape.FunctionPoints(iuX.Count + 1 - i).Location.IdenticalX(iuX.Values(i).Shape.Pin.X) Then
                    rightCount += 1
                ElseIf (CType(iuX.Values(i).Shape, SdoShape).Pin.X < CType(fs.Shape, SdoShape).FunctionPoints(iuX.Count + 1 - i).Location.X) Then
                    leftCount += 1
                End If
            End If
        Next

        ' Validation happens before any deletion, so a rejected layout leaves the existing tubes
        ' untouched.
        If fs.Shape.Pin.Y < maxIuTopPinY AndAlso fs.Direction = FlowSelectorDirectionKeys.down Then
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0023"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf fs.Shape.Pin.Y > minIuTopPinY AndAlso fs.Direction = FlowSelectorDirectionKeys.up Then
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0024"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Left-of-port jogs and right-of-port jogs each stack 10 units apart, so the taller stack
        ' sets the space needed. For example, with 6 units, 3 left and 1 aligned, maxYDist is
        ' max(3, 2) = 3 and the required gap is 20.
        Dim maxYDist As Integer = Math.Max(leftCount, (iuX.Count - leftCount - rightCount))
        Dim selectorY = fs.Shape.Pin.Y
        Dim maxSelectorY As Double = 10 * CDbl(maxYDist) - 10

        ' selectorY is reused here as the free gap between the selector's near edge and the
        ' nearest unit pin, minus _returnOffset10.
        If fs.Direction = FlowSelectorDirectionKeys.down Then
            selectorY = selectorY - (CType(fs.Shape, SdoShape).Height / 2) - (maxIuTopPinY + _returnOffset10)
        ElseIf fs.Direction = FlowSelectorDirectionKeys.up Then
            selectorY = minIuTopPinY - _returnOffset10 - (selectorY + CType(fs.Shape, SdoShape).Height / 2)
        End If

        ' For a 12-branch master, the jogs are shifted 20 toward the selector in the drawing
        ' loops, and the same 20 is added to the gap in this check.
        Dim brIs12 As Double = 0
        If fs.Master.BranchCount = 12 Then
            brIs12 = 20
            If selectorY + brIs12 < maxSelectorY Then
                MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0022"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        Else
            If selectorY < maxSelectorY Then
                MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0022"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        End If

        '既存の配管を削除
        For Each iu2 As IndoorUnit In iuX.Values
            ' Only a Tube in the first InItems slot is treated as the unit's incoming pipe. Its
            ' shape, its size text shape and comment, and the tube itself are all removed.
            If iu2.InItems.Count > 0 AndAlso TypeOf iu2.InItems(0) Is Tube Then
                pipe = CType(iu2.InItems(0), Tube)

                ' The Contains test avoids removing a shape that is already gone from the page.
                If Not pipe.Shape Is Nothing AndAlso _ts.SdoPage.Shapes.Contains(pipe.Shape) Then
                    _ts.SdoPage.Shapes.Remove(pipe.Shape, True)
                End If

                If Not pipe.SizeText Is Nothing Then
                    If Not pipe.SizeText.Shape Is Nothing AndAlso _ts.SdoPage.Shapes.Contains(pipe.SizeText.Shape) Then
                        _ts.SdoPage.Shapes.Remove(pipe.SizeText.Shape, True)
                    End If
                    _ts.Comments.Remove(pipe.SizeText)
                End If
                _ts.Tubes.Remove(pipe)
            End If
        Next
        ' The selector's downstream tubes are cleared as well, so the new polylines do not
        ' duplicate existing runs.
        DeleteFlowSelectorDownstreamPipes(fs)

        If fs.Direction = FlowSelectorDirectionKeys.down Then

            ' Each unit gets its own tube and right-angle polyline, linked both ways through Tag
            ' and Shape.
            For i As Integer = 0 To iuX.Count - 1
                pipe = _ts.Tubes.Add()
                line = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(ReservedLayerKeys.Tube)
                line.Tag = pipe
                pipe.Shape = line
                _ts.InitializeSpgSdoPolylineShape(line, InputModeTypes.冷媒配管, 0)
                line.Vertexes.Add(CType(iuX.Values(i).Shape, SdoShape).Pin)
                ' Left-of-port units nest so the leftmost unit jogs highest, and the others climb
                ' with i, which keeps the horizontal runs from crossing. For example, with units 0
                ' and 1 left, unit 2 aligned and units 3 and 4 right, the offsets are 10, 0, 0, 0
                ' and 10.
                If i < leftCount Then
                    ptTop = New SdoPoint(CType(iuX.Values(i).Shape, SdoShape).Pin.X, objRectIuRange.Top + (10 * (leftCount - i - 1)) - brIs12)
                Else
                    ptTop = New SdoPoint(CType(iuX.Values(i).Shape, SdoShape).Pin.X, objRectIuRange.Top + (10 * (i - leftCount)) - brIs12)
                End If
                line.Vertexes.Add(ptTop)
                ' A jog is added only when the unit's X differs from the port's X by more than
                ' 0.0001.
                If Math.Abs(ptTop.X - CType(fs.Shape, SdoShape).FunctionPoints(i + 2).Location.X) > 0.0001 Then
                    ptTop = New SdoPoint(CType(fs.Shape, SdoShape).FunctionPoints(i + 2).Location.X, ptTop.Y)
                    line.Vertexes.Add(ptTop)
                Else
                    ' An aligned unit bumps leftCount so that the next right-of-port unit still
                    ' starts at level 0. It also keeps every later i compared against this shifted
                    ' base.
                    leftCount += 1
                End If
                ' The final vertex drops straight to the port. For an aligned unit, ptTop.X is
                ' still the unit's X, so the whole line stays vertical.
                line.Vertexes.Add(ptTop.X, CType(fs.Shape, SdoShape).FunctionPoints(i + 2).Location.Y)
                line.Refresh()
            Next
        ElseIf fs.Direction = FlowSelectorDirectionKeys.up Then
            ' The mirror of the down branch: jogs stack downward from the bottom edge of the
            ' units' block, and brIs12 is added instead of subtracted.
            For i As Integer = 0 To iuX.Count - 1
                pipe = _ts.Tubes.Add()
                line = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(ReservedLayerKeys.Tube)
                line.Tag = pipe
                pipe.Shape = line
                _ts.InitializeSpgSdoPolylineShape(line, InputModeTypes.冷媒配管, 0)
                line.Vertexes.Add(CType(iuX.Values(i).Shape, SdoShape).Pin)
                If i < leftCount Then
                    ptTop = New SdoPoint(CType(iuX.Values(i).Shape, SdoShape).Pin.X, objRectIuRange.Bottom - (10 * (leftCount - i - 1)) + brIs12)
                Else
                    ptTop = New SdoPoint(CType(iuX.Values(i).Shape, SdoShape).Pin.X, objRectIuRange.Bottom - (10 * (i - leftCount)) + brIs12)
                End If
                line.Vertexes.Add(ptTop)
                If Math.Abs(ptTop.X - CType(fs.Shape, SdoShape).FunctionPoints(iuX.Count + 1 - i).Location.X) > 0.0001 Then
                    ptTop = New SdoPoint(CType(fs.Shape, SdoShape).FunctionPoints(iuX.Count + 1 - i).Location.X, ptTop.Y)
                    line.Vertexes.Add(ptTop)
                Else
                    leftCount += 1
                End If
                line.Vertexes.Add(ptTop.X, CType(fs.Shape, SdoShape).FunctionPoints(iuX.Count + 1 - i).Location.Y)
                line.Refresh()
            Next
        End If
        Return True
    End Function

#Region "パイプ_内部メソッド"
    ''' <summary>
    ''' Returns a new tube and its right-angle polyline through ByRef, placed on the active floor's
    ''' tube layer and initialised in the 冷媒配管 input mode.
    ''' </summary>
    Private Sub InitialTube(ByRef tb As Tube, ByRef shape As SdoShape)
        tb = _ts.Tubes.Add
        shape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(_ts.ConvertToActiveFloorLayerKey(ReservedLayerKeys.Tube))
        shape.Tag = tb
        tb.Shape = shape
        _ts.InitializeSpgSdoPolylineShape(shape, InputModeTypes.冷媒配管, 0)

        ' For LC or RAC drawings, the new tube starts in the TubeError_LengthZero colour.
        If _ts.IsLC OrElse _ts.IsRAC Then tb.Shape.LineColor = SpgDrawingConfig.TubeError_LengthZero
    End Sub
    ''' <summary>
    ''' Adds a Branch and its image shape, both returned ByRef. The image, its size and br.Direction
    ''' depend on the product type and the isTees and isTriple flags.
    ''' </summary>
    Private Sub InitialBranch(ByVal isTees As Boolean, ByVal pt As SdoPoint, ByRef br As Branch, ByRef imgShape As SdoImageShape, ByVal seriesKey As JointSeriesKeys, Optional ByVal isTriple As Boolean = False)
        br = _ts.Branches.Add()

        Dim imgName As String = ""
        Dim sizeBrInUnit As New SdoSize()

        ' LC and SingleSplit ignore isTees and isTriple, and only LcType decides between the
        ' triple header and a tee.
        Select Case _ts.Product
            Case ProductEnum.LC, ProductEnum.SingleSplit
                If _ts.LcType = LCType.SplitTriple Then
                    imgName = "tc_header3_d"
                    sizeBrInUnit = New SdoSize(_branchWidth, _returnOffset3)
                    ' The triple header is placed 5 lower in Y than the requested point.
                    pt.Y += 5
                    br.Direction = ManualBranchDirectionKeys.Triple
                Else
                    imgName = "brancht_top"
                    sizeBrInUnit = New SdoSize(20, 20)
                    br.Direction = ManualBranchDirectionKeys.Tees_Top
                End If
            Case Else
                If isTriple Then
                    imgName = "tc_header3_d"
                    sizeBrInUnit = New SdoSize(_branchWidth, _returnOffset3)
                    pt.Y += 5
                    br.Direction = ManualBranchDirectionKeys.Triple
                Else
                    imgName = If(isTees, "brancht_top", "tc_branch_Right")
                    sizeBrInUnit = New SdoSize(20, 20)
                    br.Direction = If(isTees, ManualBranchDirectionKeys.Tees_Top, ManualBranchDirectionKeys.Right)
                End If
        End Select

        ' The image key comes from br.GetImageKey after Direction is set, and the shape is locked
        ' against moving.
        imgShape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes, pt, sizeBrInUnit, _ts.Document.ImageManager.GetImage(imgName), ObjectTypeKeys.分岐菅, ReservedLayerKeys.Accessories, br.GetImageKey())
        imgShape.MoveLocked = True
        br.Shape = imgShape
        imgShape.Tag = br
        imgShape.Refresh()
    End Sub
    ''' <summary>
    ''' Adds a Branch image at a given point and size. The image is chosen by product and, for other
    ''' products, by brDirection. The image name doubles as the shape's key.
    ''' </summary>
    Private Sub InitialTcBranch(ByVal brPoint As SdoPoint, ByVal brSize As SdoSize, Optional ByVal brDirection As BranchDirectionKeys = BranchDirectionKeys.Right)
        Dim br As Branch = _ts.Branches.Add()
        Dim imgName As String = ""

        Select Case _ts.Product
            Case ProductEnum.LC, ProductEnum.SingleSplit
                If _ts.LcType = LCType.SplitTriple Then
                    imgName = "tc_header3_d"
                Else
                    imgName = "brancht_top"
                End If
            Case Else
                ' brDirection is only consulted here, so LC and SingleSplit drawings always get a
                ' tee or a triple header whatever direction is passed.
                Select Case brDirection
                    Case BranchDirectionKeys.Left
                        imgName = "tc_branch_left"
                    Case BranchDirectionKeys.Top
                        imgName = "tc_branch_top"
                    Case BranchDirectionKeys.Right
                        imgName = "tc_branch_Right"
                    Case BranchDirectionKeys.Bottom
                        imgName = "tc_branch_down"
                End Select
        End Select

        Dim branchShape As SdoImageShape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes,
                                                                   brPoint,
                                                                   brSize,
                                                                   _ts.Document.ImageManager.GetImage(imgName),
                                                                   ObjectTypeKeys.分岐菅,
                                                                   ReservedLayerKeys.Accessories,
                                                                   imgName)
        br.Shape = branchShape
        branchShape.Tag = br
        ' This shape locks its size, whereas InitialBranch locks its movement.
        branchShape.SizeLocked = True
    End Sub


#End Region

#Region "AutoTubing_Other"
    ''' <summary>
    ''' Connects the first outdoor unit through one triple branch to each indoor unit, drawing every
    ''' straight segment as a separate tube.
    ''' </summary>
    Protected Sub TripleAutoTubing()
        Dim i As Integer = 0

        Dim pt As SdoPoint
        Dim pipe As Tube
        Dim line As SdoPolylineShape
        Dim iuX As New SortedList(Of Double, IndoorUnit)
        ' Units are keyed by pin X, so units sharing an X collapse into the first one found. The
        ' sorted keys give left-to-right order.
        For Each iu In _ts.IndoorUnits.GetIndoorUnits
            If Not iuX.ContainsKey(iu.Shape.Pin.X) Then
                iuX.Add(iu.Shape.Pin.X, iu)
            End If
        Next

        Dim msg As String = "トリプル配管の自動配管を実行できません。"
        ' Aborts when the top of the indoor range lies above the bottom of the outdoor range.
        If _iuRangeRect.Top > _ouRangeRect.Bottom Then
            msg = msg & vbCrLf & "室内機を室外機よりも下に配置して下さい。"
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        ElseIf iuX.Count < 3 Then
            msg = msg & vbCrLf & "室内機を垂直に配置しないで下さい。"
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        Dim ou As OutdoorUnit = _ts.OutdoorUnits.First
        Dim brInDu As Branch = Nothing
        Dim shpBrInDu As SdoShape = Nothing

        Dim brPt As SdoPoint
        '室内機側と室外機側が重なっている場合の分岐菅
        Dim verticalLinePoint As Double = 0
        Dim verticalLineY As Double = 0
        ' The branch sits on the second unit's X. When the ranges touch, its Y comes from the
        ' outdoor pin and offsets; otherwise it sits midway between them. For example, an outdoor
        ' bottom of 200 and an indoor top of 100 give 150.
        If _iuRangeRect.Top = _ouRangeRect.Bottom Then
            verticalLinePoint = iuX.Keys(1)
            verticalLineY = ou.Shape.Pin.Y - _returnOffset10 + _ouOffsetY
        Else
            verticalLinePoint = iuX.Keys(1)
            verticalLineY = _ouRangeRect.Bottom - ((_ouRangeRect.Bottom - _iuRangeRect.Top) / 2)
        End If
        brPt = New SdoPoint(verticalLinePoint, verticalLineY)
        ' isTriple is True, so except for LC or SingleSplit without SplitTriple, the branch uses
        ' the triple header image.
        InitialBranch(False, brPt, brInDu, shpBrInDu, _ts.OutdoorUnits.Typical.MasterDivision.BranchSeriesKeyForOther, True)
        shpBrInDu.Refresh()

        '室外機に分岐菅使用したChe105.Mが0件の場合
        pipe = _ts.Tubes.Add
        line = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(ReservedLayerKeys.Tube)
        line.Tag = pipe
        pipe.Shape = line
        _ts.InitializeSpgSdoPolylineShape(line, InputModeTypes.冷媒配管, 0)
        line.Vertexes.Add(ou.Shape.Pin)
        line.Vertexes.Add(New SdoPoint(CType(ou.Shape, SdoShape).Pin.X, CType(brInDu.Shape, SdoShape).FunctionPoints(0).Location.Y))
        line.Vertexes.Add(CType(brInDu.Shape, SdoShape).FunctionPoints(0).Location)
        line.Refresh()

        ' Each indoor unit pairs with branch port i + 2. It rises to a common height just above
        ' the indoor range, jogs to the port's X if needed, then runs to the port.
        For i = 0 To iuX.Count - 1
            pipe = _ts.Tubes.Add
            line = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(ReservedLayerKeys.Tube)
            line.Tag = pipe
            pipe.Shape = line
            _ts.InitializeSpgSdoPolylineShape(line, InputModeTypes.冷媒配管, 0)
            line.Vertexes.Add(CType(iuX.Values(i).Shape, SdoShape).Pin)
            pt = New SdoPoint(CType(iuX.Values(i).Shape, SdoShape).Pin.X, _iuRangeRect.Top - _iuOffsetY)
            line.Vertexes.Add(pt)
            line.Refresh()

            ' The horizontal jog tube exists only when the X values differ by more than 0.0001.
            ' Otherwise pt stays at the unit's X.
            If Math.Abs(pt.X - CType(brInDu.Shape, SdoShape).FunctionPoints(i + 2).Location.X) > 0.0001 Then
                pipe = _ts.Tubes.Add
                line = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(ReservedLayerKeys.Tube)
                line.Tag = pipe
                pipe.Shape = line
                _ts.InitializeSpgSdoPolylineShape(line, InputModeTypes.冷媒配管, 0)
                line.Vertexes.Add(pt)
                pt = New SdoPoint(CType(brInDu.Shape, SdoShape).FunctionPoints(i + 2).Location.X, pt.Y)
                line.Vertexes.Add(pt)
                line.Refresh()
            End If

            pipe = _ts.Tubes.Add
            line = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(ReservedLayerKeys.Tube)
            line.Tag = pipe
            pipe.Shape = line
            _ts.InitializeSpgSdoPolylineShape(line, InputModeTypes.冷媒配管, 0)
            line.Vertexes.Add(pt)
            ' This last tube starts at wherever pt ended, either after the jog or straight above
            ' the unit, and runs vertically to the port's Y.
            line.Vertexes.Add(pt.X, CType(brInDu.Shape, SdoShape).FunctionPoints(i + 2).Location.Y)
            line.Refresh()

        Next i

    End Sub
#End Region

End Class
