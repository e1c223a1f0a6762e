' Rebuilds, for the active floor, which items each control wire is linked to, then redraws the
' wires' tip markers. The refresh routine clears the floor's wire links. For each large-PAC system
' it finds wires touching that system's first outdoor unit, or a riser on this floor when that
' unit is elsewhere. It hands each such wire's far end to RoutingWire, which recursively follows
' wires whose endpoints coincide and fills their InItems and OutItems. Chain ends are then matched
' to indoor units or risers, RepairWire merges straight adjacent pairs, and branch wires get a
' round marker, with chkConItem classifying a wire's first links.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.BaseTypes
Imports Belnedex.DrawingObjects.BaseCollections
Imports ST.Common
Imports Belnedex.CadDrawing
Imports System.Linq
Partial Public Class TubingSystemConnection

#Region "操作配線の配線ガイドライン描画更新"

    ''' <summary>
    ''' 操作配線の配線ガイドラインを描画する
    ''' </summary>
    Private Sub RefreshControlWireInOuts_LargePPAC()
        ' Every floor filter compares against this active floor key, read once here; the
        ' indoor-unit and riser lookups further down read .ActiveFloorKey again directly.
        With _tubingSystem
            Dim flrkey As String = .ActiveFloorKey

            ' flrWires is a deferred LINQ query over .ControlWires, so each For Each below re-runs
            ' the filter, and wires that RepairWire removes from ControlWires drop out of every
            ' later loop.
            Dim flrWires = (From item In .ControlWires Where item.FloorKey = flrkey)
            If flrWires.Any Then
                For Each wire As ControlWire In flrWires
                    ' Links are rebuilt from scratch, so old InItems, OutItems and both
                    ' tip-connection records are dropped before any system is examined; they are
                    ' not cleared between systems, so links found for one system remain while the
                    ' next is routed.
                    wire.InItems.Clear()
                    wire.OutItems.Clear()
                    If wire.Shape Is Nothing = False Then
                        wire.Shape.ClearLineTipConnectedInfo(SdoLineTipConnectionInfo.TipTypes.始点)
                        wire.Shape.ClearLineTipConnectedInfo(SdoLineTipConnectionInfo.TipTypes.終点)
                    End If
                Next
                ' Each value of the LargePACSysPos enum is handled as a separate system, and only
                ' the first unit in that system's Units serves as the outdoor anchor.
                For Each sys As GlobalModule.LargePACSysPos In [Enum].GetValues(GetType(GlobalModule.LargePACSysPos))
                    If (From item In .LargePACUnits(sys).Units).Any Then
                        Dim outdoor As OutdoorUnit = (From item In .LargePACUnits(sys).Units).First
                        Dim outdoorShape As SdoShape = outdoor.Shape
                        Dim flrRisers = (From item In .Risers Where item.FloorKey = flrkey)
                        ' An outdoor unit on another floor cannot be touched by this floor's
                        ' wires, so its shape is dropped and risers on this floor become the
                        ' anchors instead.
                        If outdoor.FloorKey <> flrkey Then
                            outdoorShape = Nothing
                        End If
                        If outdoorShape Is Nothing = True AndAlso flrRisers.Any = False Then
                            Continue For
                        End If
                        ' Maps each wire that touches the anchor to its opposite endpoint, the
                        ' point from which RoutingWire continues the chain; it is rebuilt for
                        ' every system.
                        Dim dic = New Dictionary(Of ControlWire, SdoPoint)
                        '操作配線の先端が対象機器の回転後の位置にあるものにその位置を設定
                        For Each wire In flrWires
                            If wire.Shape Is Nothing = False Then
                                Dim wp1 As SdoPoint = wire.Shape.Vertexes.Item(0)
                                Dim wp2 As SdoPoint = wire.Shape.Vertexes.Item(wire.Shape.Vertexes.Count - 1)
                                If outdoorShape Is Nothing = False Then
                                    ' The outdoor unit's bounds are grown by 10 on every side, so
                                    ' an endpoint slightly outside the shape still counts as
                                    ' connected; bounds spanning X 100..200 become 90..210 and
                                    ' accept an endpoint at X 95.
                                    Dim rec As New SdoRectRegion(outdoorShape.RectRegion)
                                    rec.X1 -= 10
                                    rec.X2 += 10
                                    rec.Y1 -= 10
                                    rec.Y2 += 10
                                    ' Whichever endpoint lies in the grown box is the connected
                                    ' one and the other endpoint is stored as the far end; if both
                                    ' lie inside, the first vertex wins.
                                    If rec.InPoint(wp1) = True Then
                                        wire.InItems.Add(outdoorShape.Tag)
                                        dic.Add(wire, wp2)
                                    ElseIf rec.InPoint(wp2) = True Then
                                        wire.InItems.Add(outdoorShape.Tag)
                                        dic.Add(wire, wp1)
                                    End If
                                Else
                                    ' Without an outdoor anchor, risers are tried in order with a
                                    ' wider margin of 20, and the loop stops at the first riser
                                    ' touching either endpoint, so the wire gets at most one entry
                                    ' in dic.
                                    For Each flrRiser In flrRisers
                                        Dim rec As New SdoRectRegion(flrRiser.Shape.RectRegion)
                                        Dim sayu As Double = 20
                                        rec.X1 -= sayu
                                        rec.X2 += sayu
                                        rec.Y1 -= sayu
                                        rec.Y2 += sayu
                                        If rec.InPoint(wp1) = True Then
                                            If wire.InItems.Contains(flrRiser) = False Then wire.InItems.Add(flrRiser)
                                            dic.Add(wire, wp2)
                                            Exit For
                                        ElseIf rec.InPoint(wp2) = True Then
                                            If wire.InItems.Contains(flrRiser) = False Then wire.InItems.Add(flrRiser)
                                            dic.Add(wire, wp1)
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        Next
                        '操作配線の始点から他の操作配線の終点に接続
                        For Each pair In dic
                            ' Each anchored wire is followed from its far end; RoutingWire links
                            ' the wires meeting there and recurses along them.
                            RoutingWire(pair.Key, pair.Value, flrWires)
                        Next
                        '終点が特定の操作配線の始点にあり、その操作配線の先に室内機がある場合は室内機のタグをセット
                        For Each wire In flrWires
                            ' A wire with exactly one incoming link and no outgoing link ends a
                            ' chain, so its free end is checked for a device.
                            If wire.InItems.Count = 1 AndAlso wire.OutItems.Count = 0 Then
                                ' The free end defaults to the first vertex; anchored wires use
                                ' the far end recorded in dic instead.
                                Dim nextP As SdoPoint = wire.Shape.Vertexes.Item(0)
                                If dic.ContainsKey(wire) Then
                                    nextP = dic(wire)
                                Else
                                    Dim iwire As ControlWire = TryCast(wire.InItems(0), ControlWire)
                                    '前の操作配線と逆向きの場合は終点断面チェック
                                    If iwire Is Nothing = False AndAlso iwire.Shape Is Nothing = False Then

                                        ' nextP still holds the first vertex here; if it coincides
                                        ' with either end of the incoming wire, the first vertex
                                        ' is the joined end, so the last vertex is the free one.
                                        If nextP.Identical(iwire.Shape.Vertexes.Item(0)) OrElse _
                                        nextP.Identical(iwire.Shape.Vertexes.Item(iwire.Shape.Vertexes.Count - 1)) Then
                                            nextP = wire.Shape.Vertexes.Item(wire.Shape.Vertexes.Count - 1)
                                        End If
                                    End If

                                End If


                                ' Indoor units on the active floor are tested with a margin of 10
                                ' around their bounds, and only the first unit containing the free
                                ' end is linked.
                                Dim chk As Boolean = False
                                For Each iu As IndoorUnit In (From item As IndoorUnit In .IndoorUnits Where item.FloorKey = .ActiveFloorKey)
                                    Dim rec As New SdoRectRegion(iu.Shape.RectRegion)
                                    rec.X1 -= 10
                                    rec.X2 += 10
                                    rec.Y1 -= 10
                                    rec.Y2 += 10
                                    If rec.InPoint(nextP) = True Then
                                        wire.OutItems.Add(iu)
                                        chk = True
                                        Exit For
                                    End If
                                Next
                                ' Risers are tried only when no indoor unit matched and the floor
                                ' structure is Building, using the wider margin of 20 and linking
                                ' the first riser hit.
                                If chk = False AndAlso .FloorStructure = GlobalModule.FloorStructureKey.Building Then
                                    Dim actRisers = (From item In .Risers Where item.FloorKey = .ActiveFloorKey)
                                    If actRisers.Any Then
                                        For Each iu In actRisers
                                            Dim rec As New SdoRectRegion(iu.Shape.RectRegion)
                                            Dim sayu As Double = 20
                                            rec.X1 -= sayu
                                            rec.X2 += sayu
                                            rec.Y1 -= sayu
                                            rec.Y2 += sayu
                                            If rec.InPoint(nextP) = True Then
                                                wire.OutItems.Add(CType(iu, Riser))
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        Next
                        ' Merging runs after all links are set because it finds adjacent pairs
                        ' through OutItems and hands the removed wire's OutItems to the surviving
                        ' one.
                        RepairWire(flrWires)
                        '終点に何も繋がっていないものは点でなく丸にする
                        For Each wire In flrWires
                            If wire.Shape Is Nothing = False Then
                                Dim sp As Boolean = False
                                ' Any tip style already present at either end is replaced with a
                                ' fresh SdoLineTipPointStyleInfo(0, 1.0, 1.0), and sp marks the
                                ' shape for redraw.
                                If wire.Shape.LineStartTipPointStyleInfo.LineTipPointStyle Is Nothing = False Then
                                    wire.Shape.LineStartTipPointStyleInfo = New SdoLineTipPointStyleInfo(0, 1.0R, 1.0R)
                                    sp = True
                                End If
                                If wire.Shape.LineEndTipPointStyleInfo.LineTipPointStyle Is Nothing = False Then
                                    wire.Shape.LineEndTipPointStyleInfo = New SdoLineTipPointStyleInfo(0, 1.0R, 1.0R)
                                    sp = True
                                End If
                                ' Two or more outgoing links make this wire a branch point, marked
                                ' with a circle at whichever end is not attached to its incoming
                                ' item.
                                If wire.OutItems.Count >= 2 Then
                                    Dim nextP As SdoPoint = wire.Shape.Vertexes.Item(wire.Shape.Vertexes.Count - 1)
                                    Dim chg As Boolean = True
                                    Dim chkr As New SdoRectRegion
                                    Dim chkf As Double = 0
                                    ' Only the first incoming item's type decides the check; other
                                    ' types leave chg True without any proximity test.
                                    Dim chk = chkConItem(wire)
                                    Select Case chk(0)
                                        Case ObjectTypeKeys.操作配線
                                            ' For an incoming control wire, a last vertex that
                                            ' coincides with either end of it means the wire is
                                            ' joined at its end, so the circle goes to the start
                                            ' instead.
                                            Dim swire As ControlWire = TryCast(wire.InItems(0), ControlWire)
                                            If swire Is Nothing = False AndAlso swire.Shape Is Nothing = False Then

                                                Dim p1 As SdoPoint = swire.Shape.Vertexes.Item(0)
                                                Dim p2 As SdoPoint = swire.Shape.Vertexes.Item(swire.Shape.Vertexes.Count - 1)
                                                If nextP.Identical(p1) = True OrElse nextP.Identical(p2) = True Then chg = False

                                            End If
                                        Case ObjectTypeKeys.室外機
                                            ' Outdoor units are tested with a margin of 1 and
                                            ' risers with 15; chkf stays 0 for other types, which
                                            ' skips the box test below.
                                            chkr = New SdoRectRegion(CType(wire.InItems(0), OutdoorUnit).Shape.RectRegion)
                                            chkf = 1
                                        Case ObjectTypeKeys.立ち管
                                            Dim stand = CType(wire.InItems(0), Riser)
                                            chkr = New SdoRectRegion(stand.Shape.RectRegion)
                                            chkf = 15
                                    End Select
                                    If chkf > 0 Then
                                        chkr.X1 -= chkf
                                        chkr.X2 += chkf
                                        chkr.Y1 -= chkf
                                        chkr.Y2 += chkf
                                        ' Example: an outdoor unit spanning X 0..50 grown by 1
                                        ' covers X -1..51, so a last vertex at X 50.5 sets chg
                                        ' False and the start tip gets the circle.
                                        If chkr.InPoint(nextP) = True Then
                                            chg = False
                                        End If
                                    End If
                                    If chg = True Then
                                        If wire.Shape.LineEndTipPointStyleInfo.LineTipPointStyle Is Nothing Then
                                            ' The circle style is looked up by its text in
                                            ' SdoRoot.LineTipPointStyles and sized 0.015 by 0.015;
                                            ' a style already present is kept and only its cap is
                                            ' set to round.
                                            wire.Shape.LineEndTipPointStyleInfo = New SdoLineTipPointStyleInfo(SdoRoot.LineTipPointStyles.ItemOfText("円").Key, 0.015, 0.015)
                                        End If
                                        wire.Shape.LineEndTipPointStyleInfo.LineTipPointStyle.LineCap = Drawing2D.LineCap.Round
                                        sp = True
                                    Else
                                        If wire.Shape.LineStartTipPointStyleInfo.LineTipPointStyle Is Nothing Then
                                            wire.Shape.LineStartTipPointStyleInfo = New SdoLineTipPointStyleInfo(SdoRoot.LineTipPointStyles.ItemOfText("円").Key, 0.015, 0.015)
                                        End If
                                        wire.Shape.LineStartTipPointStyleInfo.LineTipPointStyle.LineCap = Drawing2D.LineCap.Round
                                        sp = True
                                    End If
                                End If
                                ' The shape is refreshed only when a tip style was changed.
                                If sp = True Then
                                    wire.Shape.Refresh()
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' 対象機器に接続する操作配線の接続先情報
    ''' </summary>
    Public Function chkConItem(ByVal wire As ControlWire) As ObjectTypeKeys()
        ' rtns(1) declares two slots: index 0 holds the type of the first incoming item and index
        ' 1 the type of the first outgoing item, and a slot whose list is empty keeps the enum's
        ' default value.
        Dim rtns(1) As ObjectTypeKeys
        If wire.InItems.Count > 0 Then
            rtns(0) = GetObjectType(wire.InItems(0))
        End If
        If wire.OutItems.Count > 0 Then
            rtns(1) = GetObjectType(wire.OutItems(0))
        End If
        Return rtns
    End Function

    ''' <summary>
    ''' 操作配線の配線
    ''' </summary>
    ''' <param name="wire">起点操作配線</param>
    ''' <param name="nextP">終点座標</param>
    ''' <param name="flrires">操作配線リスト</param>
    Public Sub RoutingWire(ByRef wire As ControlWire, ByVal nextP As SdoPoint, ByVal flrires As IEnumerable)
        ' dic collects wires newly linked at nextP, each with its opposite endpoint, as the next
        ' steps of the recursion.
        Dim dic As New Dictionary(Of ControlWire, SdoPoint)
        For Each item In flrires
            Dim wire1 As ControlWire = item
            ' Option Strict Off lets each element of the untyped IEnumerable be cast implicitly to
            ' ControlWire; the start wire itself and wires without a shape are skipped.
            If wire1 Is wire = False AndAlso _
            wire1.Shape Is Nothing = False Then
                Dim lp As SdoPoint = wire1.Shape.Vertexes.Item(0)
                Dim ep As SdoPoint = wire1.Shape.Vertexes.Item(wire1.Shape.Vertexes.Count - 1)
                Dim chk As Boolean = False
                Dim getp As New SdoPoint

                ' Only an exact endpoint match links two wires, and the matched wire continues
                ' from its other end.
                If lp.Identical(nextP) = True Then
                    chk = True
                    getp = ep
                ElseIf ep.Identical(nextP) = True Then
                    chk = True
                    getp = lp
                End If

                If chk = True Then
                    ' Meeting a wire that is already in OutItems ends this call's scan at once,
                    ' leaving the remaining wires unchecked.
                    If wire.OutItems.Contains(wire1) = False Then
                        wire.OutItems.Add(wire1)
                        dic.Add(wire1, getp)
                    Else
                        Exit For
                    End If
                    If wire1.InItems.Contains(wire) = False Then
                        ' A wire that already has two or more incoming links is not joined again,
                        ' and the tentative link from this wire is undone.
                        If wire1.InItems.Count > 1 Then
                            wire.OutItems.Remove(wire1)
                            dic.Remove(wire1)
                            Continue For
                        End If
                        If wire1.InItems.Count = 1 Then
                            Select Case chkConItem(wire1)(0)
                                ' A wire whose single incoming link is an outdoor unit or riser
                                ' starts its own chain, so this wire is not added to its incoming
                                ' links; it stays among this wire's outgoing ones.
                                Case ObjectTypeKeys.室外機, ObjectTypeKeys.立ち管
                                    Continue For
                                Case Else

                            End Select
                        End If
                        ' Recording this wire as wire1's incoming link makes the link two-way.
                        wire1.InItems.Add(wire)
                        If wire1.InItems.Count = 2 Then
                            ' A merge point is followed from its first incoming wire, so it is
                            ' not followed again from this call.
                            dic.Remove(wire1)
                        End If
                    Else
                        Exit For
                    End If
                End If
            End If
        Next
        ' Recursion starts only after the scan, so every wire meeting at nextP is linked before
        ' any of them is followed further.
        For Each item In dic
            Dim nw As ControlWire = item.Key
            RoutingWire(nw, item.Value, flrires)
        Next
    End Sub

    ''' <summary>
    ''' 同一線上+隣接操作配線の統合
    ''' </summary>
    ''' <param name="flrWires">操作配線リスト</param>
    Private Sub RepairWire(ByVal flrWires As IEnumerable)
        ' dic holds pairs to merge, first wire then its single outgoing wire; chk keeps every wire
        ' already paired so a first wire is not paired twice.
        Dim dic As New List(Of ControlWire())
        Dim chk As New List(Of ControlWire)

        Dim del As Boolean = False
        For Each item In flrWires
            Dim wiret1 As ControlWire = item
            If chk.Contains(wiret1) = False Then
                If wiret1.Shape Is Nothing = False Then
                    ' Only straight two-vertex wires with exactly one outgoing link are
                    ' candidates, and that outgoing wire must also have two vertices.
                    If wiret1.Shape.Vertexes.Count <> 2 Then Continue For
                    If wiret1.OutItems.Count <> 1 Then Continue For
                    Dim wiret2 As ControlWire = TryCast(wiret1.OutItems(0), ControlWire)
                    If wiret2 Is Nothing = False AndAlso wiret2.Shape.Vertexes.Count = 2 Then

                        '２統合(横線)
                        Dim p1 As SdoPoint = wiret1.Shape.Vertexes.Item(0)
                        Dim p2 As SdoPoint = wiret1.Shape.Vertexes.Item(1)
                        Dim p3 As SdoPoint = wiret2.Shape.Vertexes.Item(0)
                        Dim p4 As SdoPoint = wiret2.Shape.Vertexes.Item(1)
                        ' The pair is merged when all four endpoints share one Y (horizontal) or
                        ' one X (vertical).
                        If p1.IdenticalY(p2.Y) = True AndAlso p1.IdenticalY(p3.Y) = True AndAlso p1.IdenticalY(p4.Y) = True Then
                            dic.Add({wiret1, wiret2})
                            chk.AddRange({wiret1, wiret2})
                        End If
                        '２統合(縦線)
                        If p1.IdenticalX(p2.X) = True AndAlso p1.IdenticalX(p3.X) = True AndAlso p1.IdenticalX(p4.X) = True Then
                            dic.Add({wiret1, wiret2})
                            chk.AddRange({wiret1, wiret2})
                        End If
                    End If
                End If
            End If
        Next
        For Each items In dic
            Dim wire0p1 As SdoPoint = items(0).Shape.Vertexes.Item(0)
            Dim wire0p2 As SdoPoint = items(0).Shape.Vertexes.Item(1)
            Dim wire1p1 As SdoPoint = items(1).Shape.Vertexes.Item(0)
            Dim wire1p2 As SdoPoint = items(1).Shape.Vertexes.Item(1)
            Dim rtno As Boolean = True
            ' Comparing True with each test equals the test itself; the first wire's shared
            ' endpoint moves to the second wire's other end, so (0,0)-(10,0) and (10,0)-(25,0),
            ' sharing (10,0), make the first wire (0,0)-(25,0).
            If rtno = wire0p1.Identical(wire1p1) Then
                items(0).Shape.Vertexes.Item(0) = wire1p2
                items(0).Shape.Refresh()
            ElseIf rtno = wire0p1.Identical(wire1p2) Then
                items(0).Shape.Vertexes.Item(0) = wire1p1
                items(0).Shape.Refresh()
            ElseIf rtno = wire0p2.Identical(wire1p1) Then
                items(0).Shape.Vertexes.Item(1) = wire1p2
                items(0).Shape.Refresh()
            ElseIf rtno = wire0p2.Identical(wire1p2) Then
                items(0).Shape.Vertexes.Item(1) = wire1p1
                items(0).Shape.Refresh()
            End If
            ' The surviving wire takes over the removed wire's outgoing links, then the second
            ' wire's shape is removed from the page and the wire from ControlWires.
            items(0).OutItems.Clear()
            items(0).OutItems.AddRange(items(1).OutItems)
            _tubingSystem.SdoPage.Shapes.Remove(items(1).Shape, True)
            _tubingSystem.ControlWires.Remove(items(1))
            del = True
        Next
        ' The page selection is cleared only when at least one wire was removed.
        If del = True Then
            _tubingSystem.SdoPage.Selection.Clear()
        End If
    End Sub

#End Region

End Class
