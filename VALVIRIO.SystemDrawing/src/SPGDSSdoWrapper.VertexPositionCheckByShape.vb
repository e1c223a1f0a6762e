' Checks a tube polyline that is being drawn or edited against the other equipment shapes of the
' active system. It returns True when the polyline may be placed and False at the first conflict
' it finds. Each segment of the polyline is tested against every kind of equipment. Where a
' polyline end sits on a shape's pin or function points, connection rules apply; otherwise a
' segment that LineInRect reports against the shape's rectangle is refused. The isNew flag adds
' checks that only a new tube needs, and on multi-level floor structures only shapes on the active
' floor are compared.
Option Explicit On
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.SdoTools
Imports System.Math
Imports VALVIRIO.SystemDrawing.MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.TubingSystem
Imports VALVIRIO.SystemDrawing.Model.SanitaryUnitModule
Partial Public Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

    ''' <summary>
    ''' Outdoor unit TypeEnum of the unit that carries a Large PAC system's checks, for PAC and for
    ''' LC. isLargePAC is never True in this product, so neither is looked up.
    ''' </summary>
    Private Const PAC_CODE As Integer = 1
    Private Const LC_CODE As Integer = 2

    ''' <summary>
    ''' Returns ResultOK only after every segment passes every equipment test, and returns ResultNG
    ''' as soon as any single test fails. The vertexes collection must hold at least one point,
    ''' because Item(0) is read unconditionally.
    ''' </summary>
    Private Function SdoPointCollectionPositionCheckByShape(ByVal vertexes As SdoPointCollection, ByVal isNew As Boolean) As Boolean
        Const ResultOK As Boolean = True
        Const ResultNG As Boolean = False

        ' Floor filtering is used only for multi-level structures that have an active floor. With
        ' no active floor, isIntersect falls back to False and shapes on all floors are compared.
        Dim isIntersect As Boolean = _activeSystem.FloorStructure = FloorStructureKey.MultiLevel
        Dim currentFloorKey As Integer = 0
        If isIntersect Then
            If Not _activeSystem.ActiveFloor Is Nothing Then
                currentFloorKey = _activeSystem.ActiveFloor.Key
            Else
                isIntersect = False
            End If
        End If

        ' Only the two ends of the whole polyline are matched against pins and function points,
        ' and this is done for every segment. A shape attached at either end is therefore handled
        ' by its connection rules, and is not tested against any segment of the polyline.
        Dim spt21 As SdoPoint = vertexes.Item(0)
        Dim lastIndex As Integer = vertexes.Count - 1
        Dim spt22 As SdoPoint = vertexes.Item(lastIndex)

        ' The closing edge from the last vertex back to the first is included only when the
        ' collection reports IsClosed.
        For Each line As SdoLine In vertexes.ToLineList(vertexes.IsClosed)

            ' The target outdoor unit is chosen again for each segment. For a Large PAC system it
            ' is the first unit, across all LargePACUnits, whose master TypeEnum matches the code.
            ' If no unit matches, the typical unit is kept.
            Dim targetOutdoorUnit As OutdoorUnit = _activeSystem.OutdoorUnits.Typical
            If _activeSystem.isLargePAC Then
                For Each lpudc As LargePACunit In _activeSystem.LargePACUnits.Values
                    Dim Outdoors As OutdoorUnits = lpudc.Units
                    ' The code compared is LC_CODE when isLargePACLC is set, and PAC_CODE
                    ' otherwise.
                    Dim WhereOutdoor As IEnumerable(Of OutdoorUnit) = Outdoors.Where(Function(s) s.Master.TypeEnum = If(Not _activeSystem.isLargePACLC, PAC_CODE, LC_CODE))
                    If WhereOutdoor.Any Then
                        targetOutdoorUnit = WhereOutdoor.First
                        Exit For
                    End If
                Next
            End If

            If Not targetOutdoorUnit Is Nothing AndAlso Not targetOutdoorUnit.Shape Is Nothing Then
                If targetOutdoorUnit.Shape IsNot Nothing AndAlso targetOutdoorUnit.Shape.Layer.Visible Then
                    Dim shapeIntersect As Boolean = False
                    ' The loop stops at the first function point lying on either polyline end, so
                    ' ii is that point's index.
                    For ii As Integer = 0 To targetOutdoorUnit.Shape.FunctionPoints.Count - 1
                        Dim spt3 As SdoFunctionPoint
                        spt3 = targetOutdoorUnit.Shape.FunctionPoints(ii)
                        If spt21.Identical(spt3.Location) OrElse spt22.Identical(spt3.Location) Then
                            ' In IMS systems, a vertical leg leaving the outdoor unit is only
                            ' allowed from one particular function point. For example, take
                            ' vertices (10,50),(10,80),(40,80) where the start matches function
                            ' point 0 of three. Here spt24.Y is 80, which is greater than 50, and
                            ' ii is 0 rather than 2, so the result is NG. The same match on
                            ' function point 2 would pass.
                            If _activeSystem.IsIMS Then ' 20240129
                                ' 20211217 PAC, LC 和IMS 都可以在線頭旁新增幹管，管子要由下而上畫
                                ' 幹管要由下而上畫，如果起點與LC重站(spt3 = spt21) Andalso (spt23 Y > spt21)，結果為不正確
                                ' 幹管要由下而上畫，如果起點與LC重站(spt3 = spt21) Andalso (spt23 Y <= spt21)，結果為正確
                                ' 幹管要由下而上畫，如果起點與LC重站(spt3 = spt22) Andalso (spt24 Y < spt22)，結果為不正確
                                ' 幹管要由下而上畫，如果起點與LC重站(spt3 = spt22) Andalso (spt24 Y >= spt22)，結果為正確
                                ' 幹管要由下而上畫，如果子cell的終點與LC重站(vDrawingType = DrawingTypeKeys.IMSPlan)，結果為正確
                                Dim spt23 As SdoPoint = If(spt21.Identical(spt3.Location), spt21, spt22)
                                ' spt24 is the vertex next to the matching end: the second vertex
                                ' for the start, or the second-to-last for the end. This needs at
                                ' least two vertices.
                                Dim spt24 As SdoPoint = If(spt21.Identical(spt3.Location), vertexes.Item(1), vertexes.Item(lastIndex - 1)) ' PAC在開頭增加paint才會出現mouseUp事情
                                ' Only a first or last leg that shares spt23's X is restricted.
                                ' Legs that are not vertical pass this rule.
                                If spt24.IdenticalX(spt23.X) Then
                                    If spt24.Y > spt23.Y Then
                                        ' When the neighbour's Y is greater, only the last
                                        ' function point is accepted.
                                        If Not (ii >= targetOutdoorUnit.Shape.FunctionPoints.Count - 1) Then
                                            Return ResultNG
                                        End If
                                    Else
                                        ' When the neighbour's Y is equal or smaller, only the
                                        ' first function point, index 0, is accepted.
                                        If ii > 0 Then
                                            Return ResultNG
                                        End If
                                    End If
                                End If
                            End If
                            shapeIntersect = True
                            Exit For
                        End If
                    Next
                    If shapeIntersect Then
                        ' A new tube that ends on the outdoor unit is refused when the main tube
                        ' already connects to the outdoor unit's pin.
                        If isNew AndAlso Not _activeSystem.MainTube Is Nothing AndAlso _activeSystem.MainTube.CheckConnection(targetOutdoorUnit.Shape.Pin) Then
                            Return ResultNG
                        End If
                    Else
                        ' If neither polyline end touches the outdoor unit, the segment must not
                        ' meet the unit's rectangle.
                        If LineInRect(targetOutdoorUnit.Shape.RectRegion, line.P1, line.P2) Then Return ResultNG
                    End If
                End If
            End If

            For Each indoor As IndoorUnit In _activeSystem.IndoorUnits
                '如果是多層系統則檢查是否為同樓層讓物件疊圖
                Dim checkind As Boolean = True
                If isIntersect Then
                    ' On a multi-level structure, only shapes whose FloorKey equals the active
                    ' floor's key are checked.
                    checkind = (indoor.FloorKey = currentFloorKey)
                End If
                If checkind AndAlso Not indoor.Shape Is Nothing AndAlso indoor.Shape.Layer.Visible Then
                    ' A segment may pass through an indoor unit's rectangle only if one polyline
                    ' end is on that unit's pin.
                    If Not spt21.Identical(indoor.Shape.Pin) AndAlso Not spt22.Identical(indoor.Shape.Pin) Then
                        If LineInRect(indoor.Shape.RectRegion, line.P1, line.P2) Then Return ResultNG
                    Else
                        ' When a new tube ends on an indoor pin, it is refused if the unit already
                        ' has an incoming item, so each indoor unit keeps a single incoming link.
                        If isNew AndAlso indoor.InItems.Count > 0 Then
                            Return ResultNG
                        End If
                    End If
                End If
            Next

            For Each joint As HeaderJoint In _activeSystem.HeaderJoints
                '如果是多層系統則檢查是否為同樓層讓物件疊圖
                Dim checkind As Boolean = True
                If isIntersect Then
                    checkind = (joint.FloorKey = currentFloorKey)
                End If
                If checkind AndAlso Not joint.Shape Is Nothing AndAlso joint.Shape.Layer.Visible Then
                    Dim boolIsFirstFuncPointOnConnectedLine As Boolean = False
                    Dim boolIsSecondFuncPointOnConnectedLine As Boolean = False
                    ' This point is only read when the second flag is set, and in that branch it
                    ' is always assigned. If both polyline ends lie on the same function point,
                    ' spt22 wins.
                    Dim sdpConnectedFP As SdoPoint = New SdoPoint(0, 0)
                    For ii As Integer = 0 To joint.Shape.FunctionPoints.Count - 1
                        If joint.Shape.FunctionPoints(ii).Location.Identical(spt21) OrElse
                           joint.Shape.FunctionPoints(ii).Location.Identical(spt22) Then
                            ' The function point index is read as a HeaderJointFunctionPointKeys
                            ' value. The in and out connection points follow one rule, and every
                            ' other index counts as a side connection.
                            Select Case CType(ii, HeaderJointFunctionPointKeys)
                                Case HeaderJointFunctionPointKeys.ConnectionIn, HeaderJointFunctionPointKeys.ConnectionOut
                                    boolIsFirstFuncPointOnConnectedLine = True
                                    Exit For
                                Case Else
                                    boolIsSecondFuncPointOnConnectedLine = True
                                    If joint.Shape.FunctionPoints(ii).Location.Identical(spt21) Then
                                        sdpConnectedFP = spt21
                                    End If
                                    If joint.Shape.FunctionPoints(ii).Location.Identical(spt22) Then
                                        sdpConnectedFP = spt22
                                    End If
                                    Exit For
                            End Select
                        End If
                    Next
                    If boolIsFirstFuncPointOnConnectedLine Then
                        ' Ending on the in or out point exempts the joint from the rectangle test.
                        ' Only a new tube reaching a joint that already has incoming items is
                        ' refused.
                        If Not isNew OrElse joint.InItems.Count <= 0 Then
                            ' Continue For moves on to the next header joint and skips the
                            ' rectangle test below.
                            Continue For
                        Else
                            Return ResultNG
                        End If
                    ElseIf boolIsSecondFuncPointOnConnectedLine Then '20190318
                        ' 在第二個點畫上新增Tube, 第三點以後可以重疊畫圖 '20190314
                        If isNew Then
                            ' At a side point, a new tube is refused when an outgoing tube of the
                            ' joint already connects at that same polyline end. Other side points
                            ' stay free for overlapping drawing.
                            For Each linkingObject As Object In joint.OutItems
                                ' Only outgoing items whose object type is a tube, and which have
                                ' a shape, take part in this test.
                                If GetObjectType(linkingObject) = ObjectTypeKeys.配管 Then
                                    Dim _tube As Tube = CType(linkingObject, Tube)
                                    If Not _tube.Shape Is Nothing Then
                                        If _tube.CheckConnection(sdpConnectedFP) Then
                                            Return ResultNG
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Else
                        ' A joint that neither polyline end touches must not meet any segment.
                        If LineInRect(joint.Shape.RectRegion, line.P1, line.P2) Then Return ResultNG
                    End If
                End If
            Next

            For Each selector As FlowSelector In _activeSystem.FlowSelectors
                '如果是多層系統則檢查是否為同樓層讓物件疊圖
                Dim checkind As Boolean = True
                If isIntersect Then
                    checkind = (selector.FloorKey = currentFloorKey)
                End If

                If checkind AndAlso Not selector.Shape Is Nothing AndAlso Not selector.Master Is Nothing Then
                    If selector.Shape IsNot Nothing AndAlso selector.Shape.Layer.Visible Then
                        ' Multi selectors follow exactly the same in/out and side-point rules as
                        ' header joints.
                        If selector.Master.IsMulti Then
                            Dim boolIsFirstFuncPointOnConnectedLine As Boolean = False
                            Dim boolIsSecondFuncPointOnConnectedLine As Boolean = False
                            Dim sdpConnectedFP As SdoPoint = New SdoPoint(0, 0)
                            For ii As Integer = 0 To selector.Shape.FunctionPoints.Count - 1
                                If selector.Shape.FunctionPoints(ii).Location.Identical(spt21) OrElse
                                    selector.Shape.FunctionPoints(ii).Location.Identical(spt22) Then
                                    Select Case CType(ii, FlowSelectorFunctionPointKeys)
                                        Case FlowSelectorFunctionPointKeys.ConnectionIn, FlowSelectorFunctionPointKeys.ConnectionOut
                                            boolIsFirstFuncPointOnConnectedLine = True
                                            Exit For
                                        Case Else
                                            boolIsSecondFuncPointOnConnectedLine = True
                                            If selector.Shape.FunctionPoints(ii).Location.Identical(spt21) Then
                                                sdpConnectedFP = spt21
                                            End If
                                            If selector.Shape.FunctionPoints(ii).Location.Identical(spt22) Then
                                                sdpConnectedFP = spt22
                                            End If
                                            Exit For
                                    End Select
                                End If
                            Next
                            If boolIsFirstFuncPointOnConnectedLine Then
                                If Not isNew OrElse selector.InItems.Count <= 0 Then
                                    Continue For
                                Else
                                    Return ResultNG
                                End If
                            ElseIf boolIsSecondFuncPointOnConnectedLine Then '20190318
                                ' 在第二個點畫上新增Tube, 第三點以後可以重疊畫圖 '20190314
                                If isNew Then
                                    For Each linkingObject As Object In selector.OutItems
                                        If GetObjectType(linkingObject) = ObjectTypeKeys.配管 Then
                                            Dim _tube As Tube = CType(linkingObject, Tube)
                                            If Not _tube.Shape Is Nothing Then
                                                If _tube.CheckConnection(sdpConnectedFP) Then
                                                    Return ResultNG
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            Else
                                If LineInRect(selector.Shape.RectRegion, line.P1, line.P2) Then Return ResultNG
                            End If
                        Else
                            ' Single selectors are only checked for new tubes. A segment that
                            ' LineInRect reports against the selector's rectangle is refused
                            ' unless the selector pin equals the corrected form of P1 or of P2.
                            If isNew Then
                                If LineInRect(selector.Shape.RectRegion, line.P1, line.P2) Then
                                    ' 20170417 B03IMS02-85: if 左上角或右上角的座標有不線頭重疊，要返回false.
                                    If Not selector.Shape.Pin.Identical(GetCorrectedPoint(line.P1, Nothing)) Then
                                        If Not selector.Shape.Pin.Identical(GetCorrectedPoint(line.P2, Nothing)) Then
                                            Return ResultNG
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            For Each riserItem As Riser In _activeSystem.Risers
                '如果是多層系統則檢查是否為同樓層讓物件疊圖
                Dim checkind As Boolean = True
                If isIntersect Then
                    checkind = (riserItem.FloorKey = currentFloorKey)
                End If
                If checkind AndAlso Not riserItem.Shape Is Nothing AndAlso riserItem.Shape.Layer.Visible Then
                    ' Risers are exempt when either polyline end lies on the riser pin. Otherwise
                    ' any segment meeting the riser's rectangle is refused.
                    If Not (spt21.Identical(riserItem.Shape.Pin) OrElse spt22.Identical(riserItem.Shape.Pin)) Then
                        If LineInRect(riserItem.Shape.RectRegion, line.P1, line.P2) Then Return ResultNG
                    End If
                End If
            Next

            ' Branch rectangles are only tested for new tubes, and never in LC or RAC systems.
            If isNew AndAlso Not _activeSystem.IsLC AndAlso Not _activeSystem.IsRAC Then  '20240517
                For Each branchItem As Branch In _activeSystem.Branches
                    '如果是多層系統則檢查是否為同樓層讓物件疊圖
                    Dim checkind As Boolean = True
                    If isIntersect Then
                        checkind = (branchItem.FloorKey = currentFloorKey)
                    End If
                    If checkind AndAlso Not branchItem.Shape Is Nothing AndAlso branchItem.Shape.Layer.Visible AndAlso LineInRect(branchItem.Shape.RectRegion, line.P1, line.P2) Then Return ResultNG
                Next
            End If

            ' Kits, end caps, ball valves and page breaks are obstacles only for new tubes. Edited
            ' polylines may cross them, and for these kinds there is no exemption for a polyline
            ' end on a pin.
            If isNew Then

                For Each kit As PmvKit In _activeSystem.PMVKits
                    '如果是多層系統則檢查是否為同樓層讓物件疊圖
                    Dim checkind As Boolean = True
                    If isIntersect Then
                        checkind = (kit.FloorKey = currentFloorKey)
                    End If
                    If checkind AndAlso Not kit.Shape Is Nothing AndAlso kit.Shape.Layer.Visible AndAlso LineInRect(kit.Shape.RectRegion, line.P1, line.P2) Then Return ResultNG
                Next

                For Each cap As EndCap In _activeSystem.EndCaps
                    '如果是多層系統則檢查是否為同樓層讓物件疊圖
                    Dim checkind As Boolean = True
                    If isIntersect Then
                        checkind = (cap.FloorKey = currentFloorKey)
                    End If
                    If checkind AndAlso Not cap.Shape Is Nothing AndAlso cap.Shape.Layer.Visible AndAlso LineInRect(cap.Shape.RectRegion, line.P1, line.P2) Then Return ResultNG
                Next


                For Each valve As BallValve In _activeSystem.BallValves
                    '如果是多層系統則檢查是否為同樓層讓物件疊圖
                    Dim checkind As Boolean = True
                    If isIntersect Then
                        checkind = (valve.FloorKey = currentFloorKey)
                    End If

                    If checkind AndAlso Not valve.Shape Is Nothing AndAlso valve.Shape.Layer.Visible AndAlso LineInRect(valve.Shape.RectRegion, line.P1, line.P2) Then Return ResultNG
                Next


                For Each pageBreakItem As PageBreak In _activeSystem.PageBreaks
                    '如果是多層系統則檢查是否為同樓層讓物件疊圖
                    Dim checkind As Boolean = True
                    If isIntersect Then
                        checkind = (pageBreakItem.FloorKey = currentFloorKey)
                    End If
                    If checkind AndAlso Not pageBreakItem.Shape Is Nothing AndAlso pageBreakItem.Shape.Layer.Visible AndAlso LineInRect(pageBreakItem.Shape.RectRegion, line.P1, line.P2) Then Return ResultNG
                Next

            End If

        Next

        ' This point is reached only when no segment hit any rejection, including when there are
        ' no other shapes at all.
        Return ResultOK

    End Function

End Class
