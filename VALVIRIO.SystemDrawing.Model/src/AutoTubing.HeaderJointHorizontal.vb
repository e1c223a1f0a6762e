' Automatic refrigerant tubing for a header joint and the indoor units selected with it.
' HeaderJointAutoTubing reads the page selection, checks the unit count against the joint's
' function points and checks that unit coordinates are distinct along the joint's axis, then
' dispatches by joint direction. The horizontal path checks that the joint lies beyond all units
' with enough room. It then deletes each unit's first incoming tube and the joint's downstream
' tubes, and draws one right-angle polyline per unit to a function point numbered 2 or higher.
' GetCorrectedPoint separately snaps a point to a 10-unit grid and shifts it by 5 according to the
' branch type it will attach to.
Option Strict On

Imports System.Windows.Forms
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports MultiLanguageUtility
Imports VALVIRIO.CadDrawing.CadModel

Partial Public Class AutoTubing


    ''' <summary>
    ''' Removes every tube on the joint's floor that has a vertex at any function point from index 2
    ''' upward, and then every Tube in hj.OutItems. Each removal takes the tube shape, its size text
    ''' shape, the lead line and the comment off the page or list before dropping the tube from
    ''' _ts.Tubes.
    ''' </summary>
    Public Sub DeleteHeaderDownstreamPipes(hj As HeaderJoint)
        For i = 0 To hj.Shape.FunctionPoints.Count - 1
            ' Function points 0 and 1 are skipped; only points 2 and above are treated as outlets
            ' here, which matches the count check in HeaderJointAutoTubing.
            If i > 1 Then
                Dim pt = hj.Shape.FunctionPoints(i).Location
                ' Walks the tube list backwards so that removing an item does not shift the index
                ' of tubes not yet visited.
                For index = _ts.Tubes.Count - 1 To 0 Step -1
                    Dim t = _ts.Tubes.ItemAt(index)
                    If t.FloorKey = hj.FloorKey Then
                        If t.Shape.Vertexes.Contains(pt, True) Then
                            ' A matching tube is only deleted when its shape is still on the page;
                            ' otherwise it is left in _ts.Tubes.
                            If _ts.SdoPage.Shapes.Contains(t.Shape) Then
                                _ts.SdoPage.Shapes.Remove(t.Shape, True)
                                If Not t.SizeText Is Nothing Then
                                    If Not t.SizeText.Shape Is Nothing AndAlso _ts.SdoPage.Shapes.Contains(t.SizeText.Shape) Then
                                        _ts.SdoPage.Shapes.Remove(t.SizeText.Shape, True)
                                        If Not t.SizeText.LeadLine Is Nothing Then
                                            _ts.SdoPage.Shapes.Remove(t.SizeText.LeadLine, True)
                                            t.SizeText.LeadLine = Nothing
                                        End If
                                    End If
                                    ' The comment is removed even when its size text shape was not
                                    ' on the page.
                                    _ts.Comments.Remove(t.SizeText)
                                End If
                                _ts.Tubes.Remove(t)
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' Second pass: outgoing tubes are removed whether or not they touch a function point.
        Dim outTube As Tube = Nothing
        If hj.OutItems.Count > 0 Then
            For index = 0 To hj.OutItems.Count - 1
                If Not hj.OutItems(index) Is Nothing AndAlso TypeOf (hj.OutItems(index)) Is Tube Then
                    outTube = DirectCast(hj.OutItems(index), Tube)

                    If Not outTube.Shape Is Nothing AndAlso _ts.SdoPage.Shapes.Contains(outTube.Shape) Then
                        _ts.SdoPage.Shapes.Remove(outTube.Shape, True)
                    End If

                    If Not outTube.SizeText Is Nothing Then
                        If Not outTube.SizeText.Shape Is Nothing AndAlso _ts.SdoPage.Shapes.Contains(outTube.SizeText.Shape) Then
                            _ts.SdoPage.Shapes.Remove(outTube.SizeText.Shape, True)
                            If Not outTube.SizeText.LeadLine Is Nothing Then
                                _ts.SdoPage.Shapes.Remove(outTube.SizeText.LeadLine, True)
                                outTube.SizeText.LeadLine = Nothing
                            End If
                        End If
                        _ts.Comments.Remove(outTube.SizeText)
                    End If

                    _ts.Tubes.Remove(outTube)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Auto tubing for multiple indoor units and header joint.
    ''' </summary>
    Public Function HeaderJointAutoTubing() As Boolean
        Dim blnResult = False
        '0.Get Headerjoint and blocks from selection
        Dim headerJoint As HeaderJoint = Nothing

        Dim headerJointCount = 0
        ' Both lists sort units ascending by pin coordinate. A second unit at an already used X or
        ' Y is not added, but blockCount still counts it, so the later Count = blockCount checks
        ' reject coinciding coordinates.
        Dim iusx As New SortedList(Of Double, IndoorUnit)
        Dim iusy As New SortedList(Of Double, IndoorUnit)

        Dim blockCount = 0

        For Each shape In _ts.SdoPage.Selection
            If TypeOf shape.Tag Is IndoorUnit Then
                Dim indoor = DirectCast(shape.Tag, IndoorUnit)
                ' Units without a master, or whose master is a total heat exchange unit, are
                ' ignored and do not count as blocks.
                If Not indoor.Master(False) Is Nothing AndAlso Not indoor.Master(False).IsTotalHeadExchangeUnit Then
                    If Not iusx.ContainsKey(shape.Pin.X) Then
                        iusx.Add(shape.Pin.X, indoor)
                    End If
                    If Not iusy.ContainsKey(shape.Pin.Y) Then
                        iusy.Add(shape.Pin.Y, indoor)
                    End If
                    blockCount += 1
                End If
            ElseIf TypeOf shape.Tag Is HeaderJoint Then
                ' If several header joints are selected, the last one enumerated is used.
                headerJoint = DirectCast(shape.Tag, HeaderJoint)
                headerJointCount += 1
            End If
        Next

        '1-1.Conract gathering information
        If headerJoint Is Nothing Then Return blnResult
        ' Only function points from index 2 up take units, so a joint with 6 function points
        ' accepts at most 4 units.
        If (Not headerJoint Is Nothing) AndAlso blockCount > headerJoint.Shape.FunctionPoints.Count - 2 Then
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0009"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return blnResult
        End If

        '2.Manage tubing depending on headerjoint direction.
        If headerJoint.Direction = HeaderJointDirectionKeys.down OrElse headerJoint.Direction = HeaderJointDirectionKeys.up Then
            If Not (iusx.Count = blockCount) Then
                MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0010"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return blnResult
            End If
            RemoveExistingTube(From idu In iusx.Values Select idu)
            blnResult = HeaderJointAutoTubing_Vertical(headerJoint, iusx)
        ElseIf headerJoint.Direction = HeaderJointDirectionKeys.right OrElse headerJoint.Direction = HeaderJointDirectionKeys.left Then
            If Not (iusy.Count = blockCount) Then
                MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0011"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return blnResult
            End If
            RemoveExistingTube(From idu In iusy.Values Select idu)
            blnResult = HeaderJointAutoTubing_Horizontal(headerJoint, iusy)
        End If

        ' Polygon shapes on the refrigerant tubing layer are only re-collected after tubes were
        ' actually drawn.
        If blnResult Then
            _ts.CollectPolygonShapes(_ts.SdoPage.Shapes, ReservedLayerKeys.RefrigerantTubing, Nothing, InputModeTypes.冷媒配管)
        End If

        Return blnResult

    End Function

    ''' <summary>
    ''' Validates placement, deletes old tubes, then draws one tube per unit from its pin out to a
    ''' shared column beside the units and across to the joint's function point. Returns False,
    ''' after a message, when the joint is on the wrong side of the units or too close to them.
    ''' </summary>
    Private Function HeaderJointAutoTubing_Horizontal(hj As HeaderJoint, iuY As SortedList(Of Double, IndoorUnit)) As Boolean

        '3.Create tubes between blocks and headerjoiny 
        '  and delete existing manual tubes.
        Dim rectAll As New SdoRectangle(Double.MaxValue, 0.0#, 0.0#, Double.MaxValue)
        'Check archievements between headerjoint and indoors
        Dim rightXmin As Double = 0.0#
        ' Despite the names, rightXmin ends as the largest unit pin X and leftXmax as the
        ' smallest. rectAll accumulates the minimum Left and Bottom and the maximum Top and Right
        ' of every unit's block rectangle.
        Dim leftXmax As Double = Double.MaxValue
        For Each unit In iuY.Values
            Dim rect = GetBlockRect(unit.Shape.Pin)
            If rect.Left < rectAll.Left Then rectAll.Left = rect.Left
            If rect.Top > rectAll.Top Then rectAll.Top = rect.Top
            If rect.Right > rectAll.Right Then rectAll.Right = rect.Right
            If rect.Bottom < rectAll.Bottom Then rectAll.Bottom = rect.Bottom

            If unit.Shape.Pin.X > rightXmin Then rightXmin = unit.Shape.Pin.X
            If unit.Shape.Pin.X < leftXmax Then leftXmax = unit.Shape.Pin.X
        Next

        Dim totalRightPointCount = 0
        Dim totalLeftPointCount = 0
        ' Units are in ascending Y. For a left joint, unit index pairs with function point
        ' Count+1-index, and for a right joint with index+2. With 3 units, left gives 0→4, 1→3,
        ' 2→2 and right gives 0→2, 1→3, 2→4. Units level with their point are counted in
        ' totalLeftPointCount, and units below it in totalRightPointCount.
        For index = 0 To iuY.Count - 1
            If hj.Direction = HeaderJointDirectionKeys.left Then
                If hj.Shape.FunctionPoints(iuY.Count + 1 - index).Location.IdenticalY(iuY.Values(index).Shape.Pin.Y) Then
                    totalLeftPointCount += 1
                Else
                    If iuY.Values(index).Shape.Pin.Y < hj.Shape.FunctionPoints(iuY.Count + 1 - index).Location.Y Then
                        totalRightPointCount += 1
                    End If
                End If
            Else
                If hj.Shape.FunctionPoints(index + 2).Location.IdenticalY(iuY.Values(index).Shape.Pin.Y) Then
                    totalLeftPointCount += 1
                Else
                    If iuY.Values(index).Shape.Pin.Y < hj.Shape.FunctionPoints(index + 2).Location.Y Then
                        totalRightPointCount += 1
                    End If
                End If
            End If
        Next

        ' A left joint must sit at or right of every unit pin, and a right joint at or left of
        ' every unit pin.
        If hj.Shape.Pin.X < rightXmin AndAlso hj.Direction = HeaderJointDirectionKeys.left Then
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0012"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf hj.Shape.Pin.X > leftXmax AndAlso hj.Direction = HeaderJointDirectionKeys.right Then
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0013"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' The larger of the below-point and above-point counts decides how many 20-wide columns
        ' are needed. For 3 such units, maxPin is 20*3-10 = 50.
        Dim totalPointCountOnOneSide As Integer = Math.Max(totalRightPointCount, iuY.Count - totalRightPointCount - totalLeftPointCount)
        Dim hjPin As Double = hj.Shape.Pin.X
        Dim maxPin As Double = 20.0# * totalPointCountOnOneSide - 10.0#

        ' hjPin becomes the free gap between the joint's near edge and the nearest unit pin plus
        ' _returnOffset10. For a left joint at X 300 with width 40 and rightXmin 200, the gap is
        ' 80 minus _returnOffset10, and it must be at least maxPin.
        If hj.Direction = HeaderJointDirectionKeys.left Then
            hjPin = hjPin - hj.Shape.Width / 2.0# - (rightXmin + _returnOffset10)
        ElseIf hj.Direction = HeaderJointDirectionKeys.right Then
            hjPin = (leftXmax - _returnOffset10) - (hjPin + hj.Shape.Width / 2.0#)
        End If

        If hjPin < maxPin Then
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0014"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        'Delete existing manual tubes
        For Each unit In iuY.Values
            ' Only the first incoming item of each unit is treated as its manual tube and removed.
            If unit.InItems.Count > 0 AndAlso TypeOf (unit.InItems(0)) Is Tube Then
                Dim inTube = DirectCast(unit.InItems(0), Tube)

                If Not inTube.Shape Is Nothing AndAlso _ts.SdoPage.Shapes.Contains(inTube.Shape) Then
                    _ts.SdoPage.Shapes.Remove(inTube.Shape, True)
                End If

                If Not inTube.SizeText Is Nothing Then
                    If Not inTube.SizeText.Shape Is Nothing AndAlso _ts.SdoPage.Shapes.Contains(inTube.SizeText.Shape) Then
                        _ts.SdoPage.Shapes.Remove(inTube.SizeText.Shape, True)
                        If Not inTube.SizeText.LeadLine Is Nothing Then
                            _ts.SdoPage.Shapes.Remove(inTube.SizeText.LeadLine, True)
                            inTube.SizeText.LeadLine = Nothing
                        End If
                    End If
                    _ts.Comments.Remove(inTube.SizeText)
                End If

                _ts.Tubes.Remove(inTube)
            End If
        Next

        ' Clears tubes already attached to the joint's outlets so that the new tubes do not
        ' overlap them.
        DeleteHeaderDownstreamPipes(hj)

        Dim newTube As Tube = Nothing
        Dim shape As SdoPolylineShape
        Dim pt As SdoPoint
        If hj.Direction = HeaderJointDirectionKeys.left Then
            For index = 0 To iuY.Count - 1
                'Create LC tube for left of hj
                newTube = _ts.Tubes.Add()
                shape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                shape.Tag = newTube
                newTube.Shape = shape
                _ts.InitializeSpgSdoPolylineShape(shape, InputModeTypes.冷媒配管, 0)
                shape.Vertexes.Add(iuY.Values(index).Shape.Pin)

                ' The lowest units, those below their function point, get columns stepping inward:
                ' with totalRightPointCount 2, index 0 uses rectAll.Right+20 and index 1 uses
                ' rectAll.Right. Later units step outward by 20 per index past that count.
                If index < totalRightPointCount Then
                    pt = New SdoPoint(rectAll.Right + (20.0# * (totalRightPointCount - index - 1)), iuY.Values(index).Shape.Pin.Y)
                Else
                    pt = New SdoPoint(rectAll.Right + (20.0# * (index - totalRightPointCount)), iuY.Values(index).Shape.Pin.Y)
                End If
                shape.Vertexes.Add(pt)

                'Create tube between iu and colummn.
                If Math.Abs(pt.Y - hj.Shape.FunctionPoints(iuY.Count + 1 - index).Location.Y) > 0.0001 Then
                    pt = New SdoPoint(pt.X, hj.Shape.FunctionPoints(iuY.Count + 1 - index).Location.Y)
                    shape.Vertexes.Add(pt)
                Else
                    ' A level unit needs no vertical leg. Incrementing the counter shifts the
                    ' column offsets computed for the units after it.
                    totalRightPointCount += 1
                End If

                ' The last vertex runs horizontally at the current Y to the function point's X.
                shape.Vertexes.Add(hj.Shape.FunctionPoints(iuY.Count + 1 - index).Location.X, pt.Y)
                shape.Refresh()
            Next
        ElseIf hj.Direction = HeaderJointDirectionKeys.right Then
            ' Mirror of the left case: columns are placed left of rectAll.Left, and units map to
            ' function points from index 2 in ascending order.
            For index = 0 To iuY.Count - 1
                'Create LC tube for right of hj
                newTube = _ts.Tubes.Add()
                shape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                shape.Tag = newTube
                newTube.Shape = shape
                _ts.InitializeSpgSdoPolylineShape(shape, InputModeTypes.冷媒配管, 0)
                shape.Vertexes.Add(iuY.Values(index).Shape.Pin)

                If index < totalRightPointCount Then
                    pt = New SdoPoint(rectAll.Left - (20.0# * (totalRightPointCount - index - 1)), iuY.Values(index).Shape.Pin.Y)
                Else
                    pt = New SdoPoint(rectAll.Left - (20.0# * (index - totalRightPointCount)), iuY.Values(index).Shape.Pin.Y)
                End If
                shape.Vertexes.Add(pt)

                'Create tube between iu and colummn.
                If Math.Abs(pt.Y - hj.Shape.FunctionPoints(index + 2).Location.Y) > 0.0001 Then
                    pt = New SdoPoint(pt.X, hj.Shape.FunctionPoints(index + 2).Location.Y)
                    shape.Vertexes.Add(pt)
                Else
                    totalRightPointCount += 1
                End If

                shape.Vertexes.Add(hj.Shape.FunctionPoints(index + 2).Location.X, pt.Y)
                shape.Refresh()
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Snaps pt to the nearest multiple of 10 on each axis, then shifts by 5 depending on
    ''' targetBranch. With no target, or a type not handled here, the grid point is returned.
    ''' </summary>
    Public Function GetCorrectedPoint(pt As SdoPoint, Optional targetBranch As Object = Nothing) As SdoPoint
        ' Math.Round rounds halves to even, so 23,47 becomes 20,50 and an X of 25 becomes 20.
        Dim pt1 As New SdoPoint(Math.Round(pt.X / 10.0#) * 10, Math.Round(pt.Y / 10.0#) * 10)
        If Not targetBranch Is Nothing Then
            If TypeOf targetBranch Is Branch Then
                Select Case CType(targetBranch, Branch).Direction
                    ' Triple branches take whichever of Y+5 or Y-5 is nearer to the original
                    ' point; a tie picks Y-5. Other branch directions keep the grid point.
                    Case ManualBranchDirectionKeys.Triple
                        Dim pt2 As New SdoPoint(pt1.X, pt1.Y + 5)
                        Dim pt3 As New SdoPoint(pt1.X, pt1.Y - 5)
                        If SdoTools.GetPointDistance(pt, pt2) < SdoTools.GetPointDistance(pt, pt3) Then
                            pt1 = pt2
                        Else
                            pt1 = pt3
                        End If
                    Case Else
                End Select
            ElseIf TypeOf targetBranch Is HeaderJoint Then
                ' The joint is treated as a control box when it has no master and the system is LC
                ' or RAC, or when its master has a BranchCount of 3.
                Dim hj = DirectCast(targetBranch, HeaderJoint)
                Dim isCcontrolBOX As Boolean = False
                If hj.Master Is Nothing Then
                    If _ts.IsLC OrElse _ts.IsRAC Then
                        isCcontrolBOX = True
                    End If
                Else
                    If hj.Master.BranchCount = 3 Then
                        isCcontrolBOX = True
                    End If
                End If

                If isCcontrolBOX = True Then
                    'LCモードはコントロールBOXとの接続。
                    '         上
                    '  左 コントロールBOX 右  → 末端
                    '         下
                    Select Case hj.Direction
                        ' Fixed shift by direction: up and down both move Y down by 5. A direction
                        ' not listed keeps the grid point.
                        Case HeaderJointDirectionKeys.down, HeaderJointDirectionKeys.up
                            pt1.Y -= 5
                        Case HeaderJointDirectionKeys.left
                            pt1.X -= 5
                        Case HeaderJointDirectionKeys.right
                            pt1.X += 5
                    End Select
                Else
                    '従来どおりの接続
                    Dim pt2 As New SdoPoint(pt1.X + 5, pt1.Y + 5)
                    Dim pt3 As New SdoPoint(pt1.X + 5, pt1.Y - 5)
                    Dim pt4 As New SdoPoint(pt1.X - 5, pt1.Y + 5)
                    Dim pt5 As New SdoPoint(pt1.X - 5, pt1.Y - 5)
                    ' Picks the nearest of the four diagonal corners at ±5; on equal distance the
                    ' earlier candidate wins. For pt 23,47 the grid point is 20,50, and the corner
                    ' 25,45 (distance about 2.83) is chosen.
                    Dim shortDistance As Double = 0.0#
                    Dim ptCandidate As New SdoPoint
                    shortDistance = SdoTools.GetPointDistance(pt, pt2)
                    ptCandidate = pt2
                    If SdoTools.GetPointDistance(pt, pt3) < shortDistance Then
                        shortDistance = SdoTools.GetPointDistance(pt, pt3)
                        ptCandidate = pt3
                    End If
                    If SdoTools.GetPointDistance(pt, pt4) < shortDistance Then
                        shortDistance = SdoTools.GetPointDistance(pt, pt4)
                        ptCandidate = pt4
                    End If
                    If SdoTools.GetPointDistance(pt, pt5) < shortDistance Then
                        shortDistance = SdoTools.GetPointDistance(pt, pt5)
                        ptCandidate = pt5
                    End If
                    pt1 = ptCandidate
                End If

            Else
                ' Flow selectors get the same four-corner choice only when their master is multi;
                ' otherwise the grid point is kept.
                If TypeOf targetBranch Is FlowSelector Then
                    If DirectCast(targetBranch, FlowSelector).Master.IsMulti Then
                        Dim pt2 As New SdoPoint(pt1.X + 5, pt1.Y + 5)
                        Dim pt3 As New SdoPoint(pt1.X + 5, pt1.Y - 5)
                        Dim pt4 As New SdoPoint(pt1.X - 5, pt1.Y + 5)
                        Dim pt5 As New SdoPoint(pt1.X - 5, pt1.Y - 5)
                        Dim shortDistance As Double = 0.0#
                        Dim ptCandidate As New SdoPoint
                        shortDistance = SdoTools.GetPointDistance(pt, pt2)
                        ptCandidate = pt2
                        If SdoTools.GetPointDistance(pt, pt3) < shortDistance Then
                            shortDistance = SdoTools.GetPointDistance(pt, pt3)
                            ptCandidate = pt3
                        End If
                        If SdoTools.GetPointDistance(pt, pt4) < shortDistance Then
                            shortDistance = SdoTools.GetPointDistance(pt, pt4)
                            ptCandidate = pt4
                        End If
                        If SdoTools.GetPointDistance(pt, pt5) < shortDistance Then
                            shortDistance = SdoTools.GetPointDistance(pt, pt5)
                            ptCandidate = pt5
                        End If
                        pt1 = ptCandidate
                    End If
                End If
            End If
        End If

        Return pt1
    End Function

End Class
