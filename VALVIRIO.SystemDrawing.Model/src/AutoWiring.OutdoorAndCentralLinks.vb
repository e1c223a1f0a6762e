' Generates the decorative wiring drawn beside outdoor units: a dark-green polyline joining the
' terminals of one system's units, with its relay marks and label, and the U3-U4 control leaders
' toward central controllers. createLineBetweenOUs computes the polyline from the first target
' unit's pin and width, appending relay marks to the caller's list and drawing the label itself.
' drawLineBetweenOUs and drawLineBetweenOUs_LPAC decide per floor, and per large-PAC system,
' whether to call it, then hand the points to drawingWiring. drawCentralControlLink picks the
' ventilator path or the system path; both build three-point leaders with marks and text and draw
' them in one drawingWiring call. The class-level _ts supplies the units, document properties and
' system type throughout.
Imports System.Drawing
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility

Partial Public Class AutoWiring


#Region "外部室外機間配線の作成"
    ''' <summary>室外機間配線を作成する(1系統分)</summary>
    ''' <param name="lineMarks">作成した中継線の情報</param>
    ''' <returns>ポイント座標リスト(1本の配線分の座標の並び)</returns>
    Public Function createLineBetweenOUs(ByRef lineMarks As List(Of List(Of Point)),
                                         Optional lPACPos As LargePACSysPos = LargePACSysPos.none) As List(Of Point)
        ' An empty list is returned whenever nothing is to be drawn; callers still add it to their
        ' point lists.
        Dim result As New List(Of Point)
        If _ts.OutdoorUnits Is Nothing OrElse _ts.Document.Properties.ShowBetweenOudWire = False Then
            Return result
        End If

        Dim targetOus As IEnumerable(Of OutdoorUnit) = Nothing
        Dim ouCount = _ts.OutdoorUnits.Count
        Dim floorKey = 0
        ' With a large-PAC position, units come from that system only and ouCount is that system's
        ' full count. Otherwise ouCount counts every outdoor unit regardless of floor. In both
        ' cases targetOus keeps only the units on the first unit's floor.
        If _ts.isLargePAC AndAlso lPACPos <> LargePACSysPos.none Then
            floorKey = _ts.LargePACUnits(lPACPos).Units.First.FloorKey
            targetOus = _ts.LargePACUnits(lPACPos).Units.Where(Function(ou) ou.FloorKey = floorKey)
            ouCount = _ts.LargePACUnits(lPACPos).Units.Count
        Else
            floorKey = _ts.OutdoorUnits.First.FloorKey
            targetOus = _ts.OutdoorUnits.Where(Function(ou) ou.FloorKey = floorKey)
        End If

        Dim layer As Integer = decorationLayer
        Dim color As Color = Color.DarkGreen

        Dim w As Double
        Dim h As Double
        Dim mirror As Integer
        Dim hankei As Integer
        Dim p1 As SdoPoint

        ' Only the first target unit's pin and shape are used; every x position below is an offset
        ' across that one shape's width.
        p1 = targetOus.First.Shape.Pin
        Dim mark1 As Point = p1.ToPoint()

        'lineMarkの作成用
        Dim lineMark As New Point

        Dim chokkaku As Double = 25 * Math.PI / 180 '座標変換時に角度をラジアンに変換
        Dim sina = Math.Sin(chokkaku)
        Dim cosa = Math.Cos(chokkaku)
        mirror = 3
        ' hankei shifts every relay mark 2 to the left of the midpoint of its horizontal run.
        hankei = -2
        Dim cc As String = _U5U6Str  '基本表記
        ' Counts 2 to 5 each have their own layout; any other count matches no case, leaving an
        ' empty result with no relay marks and no text.
        Select Case ouCount
            Case 2
                ' Example: width 100 and pin X 200 give w = 50, x1 = 175, x2 = 225, and a
                ' horizontal run from 175 to 215.
                w = targetOus.First.Shape.Width / 2
                Dim outdoorUnitPinPointX = targetOus.First.Shape.Pin.X
                Dim x1 As Double = outdoorUnitPinPointX - w / 2
                Dim x2 As Double = outdoorUnitPinPointX + w / 2
                ' y1 is the height at each terminal and y2 the height of the horizontal runs. Each
                ' run stops delta short of the next terminal, and the next point returns to (next
                ' x, y1), so all points form one continuous path.
                Dim y1 As Double = mark1.Y - 20
                Dim y2 As Double = mark1.Y - 35
                Dim delta As Double = 10

                '室外機要素左側の配線生成
                result.Add(New Point(x1, y1))
                result.Add(New Point(x1, y2))
                result.Add(New Point(x2 - delta, y2))
                '中継線要素の生成
                lineMark = New Point((result(result.Count - 2).X + result(result.Count - 1).X) / 2 + hankei, y2)
                createLineMark(lineMark, lineMarks, LineMarkType.Horizontal)
                '室外機要素右側の配線生成
                result.Add(New Point(x2, y1))
                'テキストの追加(mark1の位置から中央寄せで行う)
                drawWiringText(mark1.X, y2 - 10, cc, layer, color, SdoShapePinTypes.CenterMiddle, False)

            Case 3
                ' Example: width 90 and pin X 200 give w = 30 and terminals at 170, 200 and 230.
                w = targetOus.First.Shape.Width / 3
                Dim x1 As Double = targetOus.First.Shape.Pin.X - w
                Dim x2 As Double = targetOus.First.Shape.Pin.X
                Dim x3 As Double = targetOus.First.Shape.Pin.X + w
                Dim y1 As Double = mark1.Y - 10
                Dim y2 As Double = mark1.Y - 30
                Dim delta As Double = 10

                '室外機要素左側の配線生成
                result.Add(New Point(x1, y1))
                result.Add(New Point(x1, y2))
                result.Add(New Point(x2 - delta, y2))
                '中継線要素の生成
                lineMark = New Point((result(result.Count - 2).X + result(result.Count - 1).X) / 2 + hankei, y2)
                createLineMark(lineMark, lineMarks, LineMarkType.Horizontal)
                '室外機要素真ん中側の配線生成
                result.Add(New Point(x2, y1))
                result.Add(New Point(x2, y2))
                result.Add(New Point(x3 - delta, y2))
                '中継線要素の生成
                lineMark = New Point((result(result.Count - 2).X + result(result.Count - 1).X) / 2 + hankei, y2)
                createLineMark(lineMark, lineMarks, LineMarkType.Horizontal)
                '室外機要素右側の配線生成
                result.Add(New Point(x3, y1))
                'テキストの追加(mark1の位置から中央寄せで行う)
                drawWiringText(mark1.X, y2 - 10, cc, layer, color, SdoShapePinTypes.CenterMiddle, False)

            Case 4
                ' The end terminals sit 10 inside the half-width edges. Example: width 100 and pin
                ' X 200 give x1 = 160 and x4 = 240, with spacing 80 / 3, so x2 ≈ 186.7 and x3 ≈
                ' 213.3.
                w = targetOus.First.Shape.Width / 2
                Dim x1 As Double = targetOus.First.Shape.Pin.X - w + 10
                Dim x4 As Double = targetOus.First.Shape.Pin.X + w - 10
                Dim delta As Double = (x4 - x1) / 3
                Dim x2 As Double = x1 + delta
                Dim x3 As Double = x2 + delta
                Dim y1 As Double = mark1.Y - 10
                Dim y2 As Double = mark1.Y - 25
                ' delta is reused here: from this point it is the 4-unit gap each run leaves
                ' before the next terminal, no longer the spacing.
                delta = 4

                '室外機要素左側の配線生成
                result.Add(New Point(x1, y1))
                result.Add(New Point(x1, y2))
                result.Add(New Point(x2 - delta, y2))
                '中継線要素の生成
                lineMark = New Point((result(result.Count - 2).X + result(result.Count - 1).X) / 2 + hankei, y2)
                createLineMark(lineMark, lineMarks, LineMarkType.Horizontal)
                '室外機要素2番目側の配線生成
                result.Add(New Point(x2, y1))
                result.Add(New Point(x2, y2))
                result.Add(New Point(x3 - delta, y2))
                '中継線要素の生成
                lineMark = New Point((result(result.Count - 2).X + result(result.Count - 1).X) / 2 + hankei, y2)
                createLineMark(lineMark, lineMarks, LineMarkType.Horizontal)
                '室外機要素3番目側の配線生成
                result.Add(New Point(x3, y1))
                result.Add(New Point(x3, y2))
                result.Add(New Point(x4 - delta, y2))
                '中継線要素の生成
                lineMark = New Point((result(result.Count - 2).X + result(result.Count - 1).X) / 2 + hankei, y2)
                createLineMark(lineMark, lineMarks, LineMarkType.Horizontal)
                '室外機要素右側の配線生成
                result.Add(New Point(x4, y1))
                'テキストの追加(mark1の位置から中央寄せで行う)
                drawWiringText(mark1.X, y2 - 10, cc, layer, color, SdoShapePinTypes.CenterMiddle, False)

            Case 5
                ' Example: width 100 and pin X 200 give terminals at 160, 180, 200, 220 and 240,
                ' with a spacing of 80 / 4 = 20.
                w = targetOus.First.Shape.Width / 2
                Dim x1 As Double = targetOus.First.Shape.Pin.X - w + 10
                Dim x5 As Double = targetOus.First.Shape.Pin.X + w - 10
                Dim delta As Double = (x5 - x1) / 4
                Dim x2 As Double = x1 + delta
                Dim x3 As Double = x2 + delta
                Dim x4 As Double = x3 + delta
                Dim y1 As Double = mark1.Y - 10
                Dim y2 As Double = mark1.Y - 25
                delta = 4

                '室外機要素左側の配線生成
                result.Add(New Point(x1, y1))
                result.Add(New Point(x1, y2))
                result.Add(New Point(x2 - delta, y2))
                '中継線要素の生成
                lineMark = New Point((result(result.Count - 2).X + result(result.Count - 1).X) / 2 + hankei, y2)
                createLineMark(lineMark, lineMarks, LineMarkType.Horizontal)
                '室外機要素2番目側の配線生成
                result.Add(New Point(x2, y1))
                result.Add(New Point(x2, y2))
                result.Add(New Point(x3 - delta, y2))
                '中継線要素の生成
                lineMark = New Point((result(result.Count - 2).X + result(result.Count - 1).X) / 2 + hankei, y2)
                createLineMark(lineMark, lineMarks, LineMarkType.Horizontal)
                '室外機要素3番目側の配線生成
                result.Add(New Point(x3, y1))
                result.Add(New Point(x3, y2))
                result.Add(New Point(x4 - delta, y2))
                '中継線要素の生成
                lineMark = New Point((result(result.Count - 2).X + result(result.Count - 1).X) / 2 + hankei, y2)
                createLineMark(lineMark, lineMarks, LineMarkType.Horizontal)
                '室外機要素4番目側の配線生成
                result.Add(New Point(x4, y1))
                result.Add(New Point(x4, y2))
                result.Add(New Point(x5 - delta, y2))
                '中継線要素の生成
                lineMark = New Point((result(result.Count - 2).X + result(result.Count - 1).X) / 2 + hankei, y2)
                createLineMark(lineMark, lineMarks, LineMarkType.Horizontal)
                '室外機要素右側の配線生成
                result.Add(New Point(x5, y1))
                'テキストの追加(mark1の位置から中央寄せで行う)
                drawWiringText(mark1.X, y2 - 10, cc, layer, color, SdoShapePinTypes.CenterMiddle, False)

        End Select


        Return result
    End Function
    ''' <summary>
    ''' 室外機間配線を描画する(1本の配線分)
    ''' </summary>
    ''' <param name="floorkey">生成対象の階Key</param>
    ''' <remarks></remarks>
    Public Sub drawLineBetweenOUs(ByVal floorkey As Integer)
        ' Large-PAC systems are handled per system by drawLineBetweenOUs_LPAC, which applies its
        ' own checks.
        If _ts.isLargePAC Then
            drawLineBetweenOUs_LPAC(floorkey)
        Else
            ' A single unit has nothing to join, so at least two units are required.
            If _ts.OutdoorUnits Is Nothing OrElse
                _ts.OutdoorUnits.Count <= 1 OrElse
                _ts.Document.Properties.ShowBetweenOudWire = False Then
                Exit Sub
            End If

            ' The wiring belongs to the first outdoor unit's floor. Calls for any other floor draw
            ' nothing, so calling this for every floor draws it once.
            Dim firstOudFloorkey = _ts.OutdoorUnits.First.FloorKey
            If firstOudFloorkey <> floorkey Then
                Exit Sub
            End If

            Dim linePoints As New List(Of List(Of Point))
            Dim lineMarks As New List(Of List(Of Point))

            ' createLineBetweenOUs fills lineMarks as a side effect, so it must run before the
            ' second drawingWiring call.
            linePoints.Add(createLineBetweenOUs(lineMarks))

            ' The polyline and the relay marks are drawn as two separate wirings on the same layer
            ' and in the same colour.
            drawingWiring(decorationLayer, linePoints, Color.DarkGreen, , InstDiagramViewOption.none, , True)
            drawingWiring(decorationLayer, lineMarks, Color.DarkGreen, , InstDiagramViewOption.none, , True)
        End If
    End Sub
    ''' <summary>
    ''' 室外機間配線を描画する(局マルチの1本の配線分)
    ''' </summary>
    ''' <param name="floorkey"></param>
    ''' <remarks></remarks>
    Public Sub drawLineBetweenOUs_LPAC(ByVal floorkey As Integer)
        If _ts.Document.Properties.ShowBetweenOudWire = False Then
            Exit Sub
        End If

        ' Each large-PAC system from System1 to System3 gets its own polyline and mark lists,
        ' drawn independently.
        For lpSysPos As LargePACSysPos = LargePACSysPos.System1 To LargePACSysPos.System3
            ' A system is skipped when it has fewer than two units or when its first unit is not
            ' on the requested floor.
            If _ts.LargePACUnits(lpSysPos).Units.Count <= 1 Then
                Continue For
            End If
            Dim firstOudFloorkey = _ts.LargePACUnits(lpSysPos).Units.First.FloorKey
            If firstOudFloorkey <> floorkey Then
                Continue For
            End If

            Dim linePoints As New List(Of List(Of Point))
            Dim lineMarks As New List(Of List(Of Point))

            ' Passing lpSysPos makes createLineBetweenOUs use this system's units and count
            ' instead of all outdoor units.
            linePoints.Add(createLineBetweenOUs(lineMarks, lpSysPos))

            drawingWiring(decorationLayer, linePoints, Color.DarkGreen, , InstDiagramViewOption.none, , True)
            drawingWiring(decorationLayer, lineMarks, Color.DarkGreen, , InstDiagramViewOption.none, , True)
        Next
    End Sub
#End Region

#Region "制御線の生成(U3-U4)"
    ''' <summary>
    ''' 2点間のユークリッド距離算出
    ''' </summary>
    ''' <param name="srcFrom">点1</param>
    ''' <param name="srcTo">点2</param>
    ''' <returns>2点間のユークリッド距離</returns>
    ''' <remarks></remarks>
    Private Function getDistance(ByVal srcFrom As SdoPoint, ByVal srcTo As SdoPoint) As Double

        ' Subtracting the points gives the offset between them; for example, offsets of 3 and 4
        ' give a distance of 5.
        Dim distancePoint As Point = srcFrom.ToPoint - srcTo.ToPoint
        Dim result As Double = Math.Sqrt(distancePoint.X * distancePoint.X + distancePoint.Y * distancePoint.Y)
        getDistance = result
    End Function

    ''' <summary>集中コントローラ制御線(セントラル制御用)</summary>
    ''' <param name="floorkey"></param>
    Private Sub drawCentralControlLink(ByVal floorkey As Integer)

        If _callByInstDiag Then
            Return '取付業者ではセントラルコントローラの制御線は表示しない

        Else
            'セントラルコントローラが存在するかを最初にチェックする
            If _ts.SystemName = "Ventilators" Then

                ' ventilatorsList and ccLists are filled in step, so entry i of ccLists holds the
                ' controllers for target i. drawCentralControlLinkVentilators relies on this
                ' pairing.
                Dim ventilatorsList As New List(Of IAutoWiringTarget)
                Dim ccLists As New List(Of List(Of CentralControllerImage))

                'すべての[換気・空調]について、セントラルコントローラにセッティングしているか調べる
                For Each tv In _ts.Ventilators
                    Dim ccList As New List(Of CentralControllerImage)

                    '取付業者図用の制御線では、グループ内の代表機以外は対象外とする
                    If tv.GroupControl = GroupControlStats.Follwer Then
                        Continue For
                    End If

                    ' The list passed in is the one stored for this ventilator, so whatever
                    ' ExistsController puts into it stays paired with the target. Only ventilators
                    ' for which it returns True are linked.
                    If CentralControl.ExistsController(CStr(tv.Key), True, False, ccList) Then
                        ventilatorsList.Add(AutoWiringTargetFactory.Create(tv))
                        ccLists.Add(ccList)
                    End If
                Next

                If ventilatorsList.Any Then
                    'CC所属の[換気・空調]が存在する場合、[換気・空調]のセントラルコントローラリンクを作成する
                    drawCentralControlLinkVentilators(ventilatorsList, ccLists)
                End If

            Else

                Dim tsKey As String = _ts.Key
                Dim ccList As List(Of CentralControllerImage) = Nothing

                ' For other systems only the existence check matters; ccList is not used
                ' afterwards.
                If CentralControl.ExistsController(tsKey, False, False, ccList) Then

                    If (_ts.IsLC) Then
                        drawCentralControlLinkSystemForLC(floorkey)
                    Else
                        drawCentralControlLinkSystem(floorkey)
                    End If

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' セントラル制御下システムのU3・U4伝送線生成
    ''' </summary>
    ''' <param name="floorkey">生成対象の階Key</param>
    ''' <remarks></remarks>
    Private Sub drawCentralControlLinkSystem(ByVal floorkey As Integer)

        ' The label is the U3-U4 name followed by a localised resource string, with each $1 in
        ' that string turned into a line break.
        Dim cc As String = U3U4Str + Environment.NewLine + Replace(ResourceUtility.GetInstance().GetString("D0114F0021"), "$1", vbNewLine)  '基本表記

        Dim panels As New List(Of List(Of Point))

        ' Large-PAC systems take their units from System1 only, still filtered by floor.
        Dim targetOus As IEnumerable(Of OutdoorUnit) = _ts.OutdoorUnits.Where(Function(o) o.FloorKey = floorkey)
        If _ts.isLargePAC Then
            targetOus = _ts.LargePACUnits(LargePACSysPos.System1).Units.Where(Function(o) o.FloorKey = floorkey)
        End If

        ' The Exit For at the end of the loop means only the first unit on the floor gets a
        ' leader. With no unit on the floor, panels stays empty.
        For Each ou As OutdoorUnit In targetOus

            Dim p1 As SdoPoint

            Dim panel As New List(Of Point)   '本線用配列の初期化
            '室外機要素作成
            p1 = ou.Shape.Pin

            Dim mark1 As Point = p1.ToPoint
            ' Example: pin X 500 gives startX1 = 370, a bend at X 450 and an end at X 380; the
            ' mark sits at 450 + (380 - 450) / 2 = 415.
            Dim startX1 As Integer = mark1.X - 100 - 30
            Dim pnt As Point = mark1

            panel.Add(pnt)

            pnt.X = startX1 + 80
            ' The bend is offset by +10 in Y for large PAC and by -20 otherwise.
            If _ts.isLargePAC Then
                pnt.Y = pnt.Y + 10
            Else
                pnt.Y = pnt.Y - 20                                               '室外機要素と重複しないように配置調整する
            End If

            panel.Add(pnt)

            ' lineMark is taken from the bend point before pnt moves 70 further, then shifted
            ' halfway toward the end point.
            Dim lineMark As Point = pnt
            pnt.X = pnt.X - 70

            panel.Add(pnt)
            lineMark.X += (pnt.X - lineMark.X) / 2
            createLineMark(lineMark, panels, LineMarkType.Horizontal)

            ' In the example, the text anchor is at X 420, 40 from the end point in both
            ' directions.
            drawWiringText(pnt.X + 40, pnt.Y + 40, cc, decorationLayer, SpgDrawingConfig.ControlWire_U3U4, SdoShapePinTypes.LeftMiddle, False)

            panels.Add(panel)
            Exit For
        Next

        ' Every collected leader and mark is drawn in a single call with the U3-U4 control-wire
        ' setting.
        drawingWiring(decorationLayer, panels, SpgDrawingConfig.ControlWire_U3U4, , InstDiagramViewOption.none, , False)

    End Sub
    ''' <summary> 各種類で水平方向に中継線を作る</summary>
    ''' <param name="ccLists">CC入力状態(関連づけがされるごとに番号が進められる)</param>
    Private Sub drawCentralControlLinkVentilators(targets As List(Of IAutoWiringTarget), Optional ccLists As List(Of List(Of CentralControllerImage)) = Nothing)
        ' ventilatorsCount indexes ccLists for the current target and advances only while ccLists
        ' has an entry, so targets beyond its length keep the default label.
        Dim panels As New List(Of List(Of Point))
        Dim ventilatorsCount As Integer = 0

        For Each target As IAutoWiringTarget In targets

            Dim panel As New List(Of Point)   '本線用配列の初期化

            Dim ccText As String = U3U4Str + Environment.NewLine + Replace(ResourceUtility.GetInstance().GetString("D0114F0021"), "$1", vbNewLine) '基本表記
            If ccLists IsNot Nothing Then
                If ventilatorsCount < ccLists.Count Then
                    Dim list As List(Of CentralControllerImage) = ccLists(ventilatorsCount)

                    ' Only controllers whose master exists and is not OutScope take part in the
                    ' classification.
                    Dim ccByMaster = list.Where(Function(cci) cci.Master IsNot Nothing AndAlso cci.Master.AgeNumber <> AgeNumber.OutScope)
                    ventilatorsCount += 1

                    Dim ccByMasterTypeNew = ccByMaster.Where(Function(cc) cc.Master.AgeNumber = AgeNumber.TypeNew)
                    Dim ccByMasterTypeOld = ccByMaster.Where(Function(cc) cc.Master.AgeNumber <> AgeNumber.TypeOld_2)

                    'この室外機系統に配線されているCCがすべて同一IDか調べる
                    Dim systemId As AgeNumber = AgeNumber.TypeOld_2
                    ' If every qualifying master is TypeNew, the result is TypeNew. Otherwise, if
                    ' none is TypeOld_2, it is TypeOld_1. Anything else, including no qualifying
                    ' controller at all, gives Mixed0and1. For example, TypeNew plus TypeOld_2
                    ' gives Mixed0and1.
                    If ccByMasterTypeNew.Any AndAlso ccByMasterTypeNew.Count = ccByMaster.Count Then
                        systemId = AgeNumber.TypeNew

                    ElseIf ccByMasterTypeOld.Any AndAlso ccByMasterTypeOld.Count = ccByMaster.Count Then
                        systemId = AgeNumber.TypeOld_1

                    Else
                        systemId = AgeNumber.Mixed0and1

                    End If

                    'この換気・空調が所属するグループ内に接続されているCCを調べる
                    Dim groupId As AgeNumber = AgeNumber.TypeOld_2
                    ' A group header classifies its whole group by the same rule, and an empty
                    ' group leaves groupId at TypeOld_2. Any other target uses the age number of
                    ' its own ventilator's master.
                    If target.GroupControl = GroupControlStats.Header Then
                        'この[換気・空調]の制御対象となる、すべての[換気・空調]をグループから取得する
                        Dim groupName As String = target.GroupName
                        Dim groupList = _ts.Document.IndoorUnitGroups.GetVentilatorList(groupName, -1)
                        If groupList.Any Then
                            'ID取得
                            Dim groupCcByMasterTypeNew = groupList.Where(Function(hx) hx.Master IsNot Nothing AndAlso hx.Master.AgeNumber = AgeNumber.TypeNew)
                            Dim groupCcByMasterTypeOld = groupList.Where(Function(hx) hx.Master IsNot Nothing AndAlso hx.Master.AgeNumber <> AgeNumber.TypeOld_2)

                            ' Group entries without a master are counted in groupList but in
                            ' neither filter, so their presence always yields Mixed0and1.
                            If groupCcByMasterTypeNew.Any AndAlso groupCcByMasterTypeNew.Count = groupList.Count Then
                                groupId = AgeNumber.TypeNew

                            ElseIf groupCcByMasterTypeOld.Any AndAlso groupCcByMasterTypeOld.Count = groupList.Count Then
                                groupId = AgeNumber.TypeOld_1

                            Else
                                groupId = AgeNumber.Mixed0and1

                            End If

                        End If
                    Else
                        ' The age number is read only when Tag holds a Ventilator that has a
                        ' master; otherwise groupId stays TypeOld_2.
                        Dim vent As Ventilator = TryCast(target.Shape.Tag, Ventilator)
                        If vent IsNot Nothing AndAlso vent.Master IsNot Nothing Then
                            groupId = vent.Master.AgeNumber
                        End If
                    End If

                    Dim isUniOrSingleHead As Boolean = True
                    ' With the flag always True, this test holds only when systemId is TypeNew
                    ' and groupId is TypeNew.
                    If isUniOrSingleHead = (systemId = AgeNumber.TypeNew AndAlso groupId = AgeNumber.TypeNew) Then
                        ' Replace changes the label only if it contains the literal text "U3,U4".
                        ccText = ccText.Replace("U3,U4", CtrlLineName(LineType.U3U4_Uh, AgeNumber.TypeNew))
                    ElseIf isUniOrSingleHead <> (systemId = AgeNumber.TypeOld_1 AndAlso groupId = AgeNumber.TypeOld_1) Then
                        ccText = ccText.Replace("U3,U4", CtrlLineName(LineType.U3U4_Uh, AgeNumber.Mixed0and1))
                    End If

                End If

            End If

            ' Example: pin (300, 200) and height 40 give a start at (300, 220), a bend at (280,
            ' 240), an end at (210, 240), a mark at X 245 and text at (250, 275).
            Dim mark1 As Point = target.Shape.Pin.ToPoint()
            mark1.Y += target.Shape.Height / 2
            Dim pnt As Point = mark1

            panel.Add(pnt)

            pnt.X = pnt.X - 20
            pnt.Y = pnt.Y + 20                                               '室外機要素と重複しないように配置調整する

            panel.Add(pnt)

            Dim lineMark As Point = pnt
            pnt.X = pnt.X - 70

            panel.Add(pnt)
            lineMark.X += (pnt.X - lineMark.X) / 2
            createLineMark(lineMark, panels, LineMarkType.Horizontal)

            drawWiringText(pnt.X + 40, pnt.Y + 40 - 5, ccText, decorationLayer, SpgDrawingConfig.ControlWire_U3U4, SdoShapePinTypes.LeftMiddle, False)

            ' Every target adds its own panel, so each linked ventilator gets a leader, unlike the
            ' system path, which stops after one unit.
            panels.Add(panel)
        Next

        drawingWiring(decorationLayer, panels, SpgDrawingConfig.ControlWire_U3U4, , InstDiagramViewOption.none, , False)

    End Sub
#End Region

End Class
