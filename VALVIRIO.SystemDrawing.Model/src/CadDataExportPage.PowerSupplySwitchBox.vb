' Draws the power-supply wiring for one tubing system onto its CAD pages. The outdoor part runs
' only when the system has a master outdoor unit. It places either a single shared breaker, a
' branch box, or one breaker per outdoor unit, and draws their feed lines, active-filter boxes and
' a caption. The indoor part runs for VRF, LC, FlexAir and large PAC systems. It makes two scans;
' the second uses heavier wire keys and, for large PAC, only MCAFK-division units. Each scan
' strings pull boxes along rows, ties each row to a breaker or wavy continuation line, and
' captions it. LC fan wiring is drawn before the scans and LDI wiring after them. The method also
' reads the fields _branchCount, _systemItem, _flexAirWiringNodeDic, _flexAirUnitStdSpaceX,
' _pageRowDic, optLdifShapes and _textFontName.
Imports System.Text
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports ST.Common
Imports ST.Common.Patch
Imports VALVIRIO
Imports VALVIRIO.Cad.Arbitrary
Imports TD

Partial Public Class CadDataExportPage

#Region "スイッチボックス"
    ''' <summary>
    ''' sysShapeDic maps CAD nodes to the shapes already placed, and every outdoor and indoor shape
    ''' wired here is found through it. pacSysPos picks one sub-system of a large PAC; with none,
    ''' the whole system is drawn at the base row.
    ''' </summary>
    Private Sub AddPowerSupplyWiring(sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), sys As TubingSystem, Optional pacSysPos As LargePACSysPos = LargePACSysPos.none)
        '室外機全てが結線された時の設備に一つある大電力を載せるブレーカ
        Dim setOu As FixedOutdoorUnit = sys.GetSystemOuMaster()

        ' Only the outdoor breaker section depends on a master outdoor unit; the LC fan and indoor
        ' sections further down run even when it is Nothing.
        If setOu IsNot Nothing Then
            ' pacGap moves every outdoor row for a large PAC sub-system by 80 drawing units per
            ' enum step. An enum value of 2, for example, gives 160.
            Dim pacGap As Integer = 0
            If pacSysPos <> LargePACSysPos.none Then
                pacGap = CInt(pacSysPos) * 80
            End If
            ' Groups the outdoor-unit shapes by the page they sit on, so each page gets its own
            ' breaker block and caption.
            Dim outDootUnitDic As Dictionary(Of SdoPage, List(Of SdoShape)) = GetOutDoorUnits(sys.OutdoorUnits, sysShapeDic)

            '大容量PACは一箇所にブレーカ(室外機3台まであると、3分岐する)
            If sys.isLargePAC Then
                ' For a large PAC the per-page grouping is dropped. All outdoor shapes in
                ' sysShapeDic go into one list, keyed by the page of the first one found.
                outDootUnitDic = New Dictionary(Of SdoPage, List(Of SdoShape))()
                '2台までなので、最初に見つかった室外機ページに作成する
                Dim outdootShapes = New List(Of SdoShape)
                ' Only nodes typed as outdoor units are collected; dictionary order sets which
                ' shape is first and so which page is used.
                For Each kvp In sysShapeDic
                    If kvp.Key.ObjectType = ObjectTypeKeys.室外機 Then
                        outdootShapes.Add(kvp.Value)
                    End If
                Next
                outDootUnitDic.Add(outdootShapes.First.OwnerCollection.Page, outdootShapes)
            End If

            '84シリーズ用処理。ブレーカはシステムで１つだけ。
            If sys.OuWireLinkCheck Then
                ' ----------------------------------------------------------------------------------------------------
                ' ブレーカを1つに変更する
                ' ----------------------------------------------------------------------------------------------------
                Dim targetPage As SdoPage = outDootUnitDic.Keys.First
                ' This branch draws a single breaker for the whole system on the first page, at x
                ' 300 on the row 2770 minus PowerBrakerOutDootUnit. All the lines below are laid
                ' on that same row.
                Dim pw As SdoShape = AddBrakerShape(targetPage, New SdoPoint(300, 2770 - ConstructionParam.PowerBrakerOutDootUnit), True)
                ' This branch always marks the lines with the three-wire key, whatever the unit's
                ' phase or neutral setting.
                Dim wireKey = WireTypeKeys.三本
                ' The first outdoor shape on the page takes the direct line from the breaker; the
                ' others are chained off it in the loop below.
                Dim targetSd As SdoShape = outDootUnitDic(targetPage).First
                ' ----------------------------------------------------------------------------------------------------
                ' 電源からブレーカへのライン
                ' ----------------------------------------------------------------------------------------------------
                Dim startPoint As List(Of SdoPoint) = New List(Of SdoPoint)
                ' The feed starts at x 258 and ends at the breaker's left edge, found as pin X
                ' minus half its width.
                startPoint.Add(New SdoPoint(258, 2770 - ConstructionParam.PowerBrakerOutDootUnit))
                startPoint.Add(New SdoPoint(pw.Pin.X - pw.Width / 2, 2770 - ConstructionParam.PowerBrakerOutDootUnit))
                AddPowerSupplyWiring(targetPage, startPoint, wireKey, Nothing, pw)
                ' ----------------------------------------------------------------------------------------------------
                ' ブレーカから室外機１へのライン
                ' ----------------------------------------------------------------------------------------------------
                Dim linkPoint As List(Of SdoPoint) = New List(Of SdoPoint)
                ' Three points: the breaker's right edge, then a point 10 units inside the unit's
                ' left edge on the breaker row, then the same x at the unit's pin Y.
                linkPoint.Add(New SdoPoint(pw.Pin.X + pw.Width / 2, 2770 - ConstructionParam.PowerBrakerOutDootUnit))
                linkPoint.Add(New SdoPoint(targetSd.Pin.X - targetSd.Width / 2 + 10, 2770 - ConstructionParam.PowerBrakerOutDootUnit))
                linkPoint.Add(New SdoPoint(targetSd.Pin.X - targetSd.Width / 2 + 10, targetSd.Pin.Y))
                AddPowerSupplyWiring(targetPage, linkPoint, wireKey, pw, targetSd)
                ' ----------------------------------------------------------------------------------------------------
                ' 室外機２へ
                ' ----------------------------------------------------------------------------------------------------
                Dim d = New List(Of SdoPoint)
                ' The lead starts where the unit line ended, at the unit's pin Y. It ends on the
                ' breaker row 30 units right of the corner, giving the next unit a starting point.
                d.Add(linkPoint(linkPoint.Count - 1))
                d.Add(New SdoPoint(linkPoint(1).X + 30, linkPoint(1).Y))
                ' The returned object is cast to a list of shapes, and its first entry is the
                ' drawn lead.
                Dim lead As SdoShape = DirectCast(AddPowerSupplyWiring(targetPage, d, WireTypeKeys.none), List(Of SdoShape))(0)
                ' Reorders the unarked lead relative to the first unit's shape so the unit is
                ' drawn over it where they overlap.
                targetPage.Shapes.SetOrderBack(lead, targetSd)


                ' Chains every remaining unit on the page (indices 1 and up) from the end of the
                ' previous lead. With one unit, the loop does not run.
                For i = 1 To outDootUnitDic(targetPage).Count - 1
                    Dim du = outDootUnitDic(targetPage)(i)
                    Dim linkPoint2 = New List(Of SdoPoint)
                    ' Horizontal, marked segment from the lead's end to 10 units inside the next
                    ' unit's left edge.
                    linkPoint2.Add(d(d.Count - 1))
                    linkPoint2.Add(New SdoPoint(du.Pin.X - du.Width / 2 + 10, d(d.Count - 1).Y))
                    AddPowerSupplyWiring(targetPage, linkPoint2, wireKey)
                    ' Reuses the list: dropping the first point leaves the corner, and adding the
                    ' unit's pin Y makes the unmarked vertical drop into the unit.
                    linkPoint2.RemoveAt(0)
                    linkPoint2.Add(New SdoPoint(linkPoint2(0).X, du.Pin.Y))
                    AddPowerSupplyWiring(targetPage, linkPoint2, WireTypeKeys.none, Nothing, du)
                    ' A new lead is built only if another unit follows. It always returns to
                    ' linkPoint(1).Y, the breaker row, so all leads end on one row.
                    d.Clear()
                    If i < outDootUnitDic(targetPage).Count - 1 Then
                        d.Add(linkPoint2(linkPoint2.Count - 1))
                        d.Add(New SdoPoint(linkPoint2(1).X + 30, linkPoint(1).Y))
                        lead = DirectCast(AddPowerSupplyWiring(targetPage, d, WireTypeKeys.none), List(Of SdoShape))(0)
                        targetPage.Shapes.SetOrderBack(lead, targetSd)
                    End If
                Next
                ' The supply text goes 30 units off the breaker row, centred on the breaker's x of
                ' 300.
                Dim y As Integer = 2770 - ConstructionParam.PowerBrakerOutDootUnit - 30
                Dim text As String = getOutdoorSupplyText(setOu, sys)
                Dim t As SdoTextShape = targetPage.Shapes.AddText(300, y, text)
                InitializeShape(t, PowerSourceLayerName)
                t.PinType = SdoShapePinTypes.CenterMiddle
                t.TextFontName = _textFontName
                t.TextFontHeight = 15
                t.Refresh()

            Else

                ' Vertical spacing between stacked breakers: 15 when the system has more than
                ' three outdoor units, otherwise 20.
                Dim pageGap = If(sys.OutdoorUnits.Count > 3, 15, 20)

                '電源ユニット、分岐キットがある場合は1ライン追加
                For Each targetPage As SdoPage In outDootUnitDic.Keys

                    ' These counts depend only on sys and pacSysPos, so they come out the same for
                    ' every page in this loop.
                    Dim setCount As Integer = sys.GetAttachOUOption2Count(GlobalModule.OuOptionCategory.Power_supply_unit, pacSysPos)       '設置個数
                    Dim branchCount As Integer = sys.GetAttachOUOption2Count(GlobalModule.OuOptionCategory.Power_supply_wiring_branch_kit, pacSysPos)       '設置個数
                    Dim filterCount As Integer = sys.GetAttachOUOption2Count(GlobalModule.OuOptionCategory.Active_filter, pacSysPos)
                    ' Wire key by unit: three-phase gives five wires, or four without a neutral
                    ' point; single-phase gives three, or two without a neutral point.
                    Dim wire As WireTypeKeys = WireTypeKeys.五本
                    ' The reference unit is the set unit when one exists, else the master of the
                    ' first outdoor unit. For a large PAC both are taken from the chosen
                    ' sub-system instead.
                    Dim ou As FixedOutdoorUnit = Nothing
                    If pacSysPos = LargePACSysPos.none Then
                        If sys.SetOutdoorUnit IsNot Nothing Then
                            ou = sys.SetOutdoorUnit
                        Else
                            ou = sys.OutdoorUnits.First.Master
                        End If
                    Else
                        If sys.LargePACUnits(pacSysPos).SetUnit IsNot Nothing Then
                            ou = sys.LargePACUnits(pacSysPos).SetUnit
                        Else
                            ou = sys.LargePACUnits(pacSysPos).Units.First.Master
                        End If
                    End If

                    If ou.NonuseNewtralPoint Then
                        wire = WireTypeKeys.四本
                    End If
                    If ou.Phase = 1 Then
                        wire = WireTypeKeys.三本
                        If ou.NonuseNewtralPoint Then
                            wire = WireTypeKeys.二本
                        End If
                    End If
                    ' A power supply unit or a branch kit switches to the shared branch box;
                    ' otherwise each outdoor unit gets its own breaker.
                    Dim useBranch As Boolean = branchCount > 0 OrElse setCount > 0
                    ' useFilter only adds the filter notes and brackets to the caption. The
                    ' per-unit filter boxes depend on filterCount alone.
                    Dim useFilter As Boolean = useBranch OrElse filterCount > 0


                    Dim sysCount As Integer = 0
                    Dim electricbranchCount As Integer = 0
                    Dim txtY As Integer = -1
                    Dim pBoxBasicPoint As New SdoPoint(15, 30)
                    Dim adtBasicPoint As New SdoPoint(0, 0)
                    Dim pBoxAreaSize As New SdoPoint(80, 40)
                    ' _branchCount shifts the branch box right and the caption left by the same
                    ' amount.
                    Dim braGap As Integer = _branchCount
                    If pacSysPos <> LargePACSysPos.none Then
                        'HBUOMは大容量PACのシステム2以降のIUがある場合は存在するかを確認する
                        If pacSysPos = LargePACSysPos.System1 Then
                            If Not useFilter Then
                                For i = LargePACSysPos.System2 To LargePACSysPos.System3
                                    If sys.LargePACUnits(i).Units IsNot Nothing AndAlso sys.LargePACUnits(i).Units.Any Then
                                        If sys.GetAttachOUOption2Count(GlobalModule.OuOptionCategory.Power_supply_unit, i) > 0 OrElse sys.GetAttachOUOption2Count(GlobalModule.OuOptionCategory.Power_supply_wiring_branch_kit, i) > 0 OrElse sys.GetAttachOUOption2Count(GlobalModule.OuOptionCategory.Active_filter, i) > 0 Then
                                            useFilter = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            '大容量PACのシステム2以降は対象外
                            useFilter = False
                        End If
                    End If


                    If useBranch Then
                        ' The branch box centre sits 10 units past the breaker row, at x 300 plus
                        ' braGap.
                        Dim powBoxPoint As New SdoPoint(300 + braGap, 2770 + pacGap - ConstructionParam.PowerBrakerOutDootUnit + 10)
                        ' The 80 by 40 rectangle is created at the origin and then moved by
                        ' setting its centre pin.
                        Dim pBox As SdoShape = targetPage.Shapes.AddRectangle(New SdoPoint(0, 0), pBoxAreaSize)
                        InitializeShape(pBox, PowerSourceLayerName)
                        pBox.Pin = powBoxPoint
                        pBox.PinType = SdoShapePinTypes.CenterMiddle
                        pBox.Refresh()

                        For Each sd In outDootUnitDic(targetPage)
                            ' With one unit, the line row is offset by half of pageGap. With
                            ' several, offsets are spread evenly from 0 to 20. For example, three
                            ' units get 0, 10 and 20.
                            Dim height As Double = pageGap / 2
                            If outDootUnitDic(targetPage).Count >= 2 Then
                                height = (sysCount / (outDootUnitDic(targetPage).Count - 1)) * 20
                            End If

                            Dim linkPoint3 = New List(Of SdoPoint)
                            ' setY is the unit's pin Y plus half its height.
                            Dim setY = CInt(sd.Pin.Y + sd.Height / 2)
                            Dim measure = CInt(2770 + pacGap - ConstructionParam.PowerBrakerOutDootUnit + height)
                            ' txtY is fixed by the first unit on the page, so every filter box on
                            ' the page shares it. For example, setY 1000 and measure 1500 give
                            ' 1000 + 500 × 0.6 = 1300.
                            If txtY < 0 Then
                                txtY = CInt(setY + Math.Abs((measure - setY) * 0.6))
                            End If

                            ' The first filterCount units, in list order, get a filter box;
                            ' electricbranchCount counts how many have been placed so far.
                            If electricbranchCount < filterCount Then

                                ' The line from the box is cut into two pieces that stop 15 units
                                ' either side of txtY, half of pBoxBasicPoint.Y. This leaves a
                                ' 30-unit gap where the filter box is drawn.
                                linkPoint3.Add(New SdoPoint(pBox.Pin.X + pBox.Width / 2, measure))
                                linkPoint3.Add(New SdoPoint(sd.Pin.X - sd.Width / 2 + 10, measure))
                                linkPoint3.Add(New SdoPoint(sd.Pin.X - sd.Width / 2 + 10, txtY + pBoxBasicPoint.Y / 2))

                                AddPowerSupplyWiring(targetPage, linkPoint3, WireTypeKeys.none, pBox, sd)
                                ' adtBasicPoint keeps the corner point of the last unit wired on
                                ' the page; the filter text is placed from it below.
                                adtBasicPoint = linkPoint3(1)
                                linkPoint3.Clear()
                                linkPoint3.Add(New SdoPoint(sd.Pin.X - sd.Width / 2 + 10, txtY - pBoxBasicPoint.Y / 2))
                                linkPoint3.Add(New SdoPoint(sd.Pin.X - sd.Width / 2 + 10, sd.Pin.Y))
                                AddPowerSupplyWiring(targetPage, linkPoint3, WireTypeKeys.none, pBox, sd)

                                '電力ロス低減ボックス
                                Dim pBox2 As SdoShape = targetPage.Shapes.AddRectangle(New SdoPoint(0, 0), pBoxBasicPoint)
                                Dim powBoxPoint2 = New SdoPoint(sd.Pin.X - sd.Width / 2 + 10, txtY)
                                InitializeShape(pBox2, PowerSourceLayerName)
                                pBox2.Pin = powBoxPoint2
                                pBox2.PinType = SdoShapePinTypes.CenterMiddle
                                pBox2.Refresh()
                                ' The extra plus sign is unary, so this adds one.
                                electricbranchCount += +1
                            Else

                                linkPoint3.Add(New SdoPoint(pBox.Pin.X + pBox.Width / 2, measure))
                                linkPoint3.Add(New SdoPoint(sd.Pin.X - sd.Width / 2 + 10, measure))

                                linkPoint3.Add(New SdoPoint(sd.Pin.X - sd.Width / 2 + 10, sd.Pin.Y))

                                AddPowerSupplyWiring(targetPage, linkPoint3, WireTypeKeys.none, pBox, sd)
                                adtBasicPoint = linkPoint3(1)
                            End If

                            ' sysCount is the unit's index on the page and drives the row offset
                            ' above.
                            sysCount += 1
                        Next
                        ' Only the feed into the branch box carries the wire marking; the branch
                        ' lines out of it are drawn unmarked.
                        Dim powBoxPoint4 As New SdoPoint(258, 2770 + pacGap - ConstructionParam.PowerBrakerOutDootUnit + 10)
                        Dim startPoint4 As New List(Of SdoPoint)
                        startPoint4.Add(powBoxPoint4)
                        startPoint4.Add(New SdoPoint(pBox.Pin.X - pBox.Width / 2, 2770 + pacGap - ConstructionParam.PowerBrakerOutDootUnit + 10))
                        AddPowerSupplyWiring(targetPage, startPoint4, wire, Nothing, pBox)

                    Else
                        For Each sd In outDootUnitDic(targetPage)
                            ' One breaker per unit, stacked by sysCount × pageGap. For example,
                            ' with pageGap 20 the third unit sits 40 units past the first.
                            Dim pBox As SdoShape = AddBrakerShape(targetPage, New SdoPoint(300, 2770 + pacGap - ConstructionParam.PowerBrakerOutDootUnit + sysCount * pageGap), True)
                            Dim linkPoint3 = New List(Of SdoPoint)
                            Dim setY = CInt(sd.Pin.Y + sd.Height / 2)
                            Dim measure = CInt(2770 + pacGap - ConstructionParam.PowerBrakerOutDootUnit + sysCount * pageGap)
                            If txtY < 0 Then
                                txtY = CInt(setY + Math.Abs((measure - setY) * 0.6))
                            End If

                            ' Same filter split as in the branch-box case, but here the unit's
                            ' line is marked with the wire key only when no filter box is placed.
                            If electricbranchCount < filterCount Then

                                linkPoint3.Add(New SdoPoint(pBox.Pin.X + pBox.Width / 2, measure))
                                linkPoint3.Add(New SdoPoint(sd.Pin.X - sd.Width / 2 + 10, measure))
                                linkPoint3.Add(New SdoPoint(sd.Pin.X - sd.Width / 2 + 10, txtY + pBoxBasicPoint.Y / 2))

                                AddPowerSupplyWiring(targetPage, linkPoint3, WireTypeKeys.none, pBox, sd)
                                adtBasicPoint = linkPoint3(1)
                                linkPoint3.Clear()
                                linkPoint3.Add(New SdoPoint(sd.Pin.X - sd.Width / 2 + 10, txtY - pBoxBasicPoint.Y / 2))
                                linkPoint3.Add(New SdoPoint(sd.Pin.X - sd.Width / 2 + 10, sd.Pin.Y))
                                AddPowerSupplyWiring(targetPage, linkPoint3, WireTypeKeys.none, pBox, sd)

                                '電力ロス低減ボックス
                                Dim pBox2 As SdoShape = targetPage.Shapes.AddRectangle(New SdoPoint(0, 0), pBoxBasicPoint)
                                Dim powBoxPoint2 = New SdoPoint(sd.Pin.X - sd.Width / 2 + 10, txtY)
                                InitializeShape(pBox2, PowerSourceLayerName)
                                pBox2.Pin = powBoxPoint2
                                pBox2.PinType = SdoShapePinTypes.CenterMiddle
                                pBox2.Refresh()
                                electricbranchCount += +1
                            Else

                                linkPoint3.Add(New SdoPoint(pBox.Pin.X + pBox.Width / 2, measure))
                                linkPoint3.Add(New SdoPoint(sd.Pin.X - sd.Width / 2 + 10, measure))
                                linkPoint3.Add(New SdoPoint(sd.Pin.X - sd.Width / 2 + 10, sd.Pin.Y))
                                AddPowerSupplyWiring(targetPage, linkPoint3, wire, pBox, sd)
                                adtBasicPoint = linkPoint3(1)
                            End If

                            ' Each breaker gets its own marked feed from x 258 to its left edge,
                            ' on the same row.
                            linkPoint3.Clear()
                            linkPoint3.Add(New SdoPoint(258, 2770 + pacGap - ConstructionParam.PowerBrakerOutDootUnit + sysCount * pageGap))
                            linkPoint3.Add(New SdoPoint(pBox.Pin.X - pBox.Width / 2, 2770 + pacGap - ConstructionParam.PowerBrakerOutDootUnit + sysCount * pageGap))
                            AddPowerSupplyWiring(targetPage, linkPoint3, wire, Nothing, pBox)
                            sysCount += 1
                        Next
                    End If

                    ' The filter label is placed 15 units past the last wired corner, at txtY,
                    ' with its pin at the bottom centre.
                    If filterCount > 0 Then
                        Dim filterTextPoint As New SdoPoint(adtBasicPoint.X + pBoxBasicPoint.X, txtY)
                        'アクティブノイズフィルタのテキストを追加
                        Dim text As String = ResourceUtility.GetInstance.GetString("D0001F1273")
                        Dim t2 As SdoTextShape = targetPage.Shapes.AddText(filterTextPoint.X, filterTextPoint.Y, text)
                        InitializeShape(t2, PowerSourceLayerName)
                        t2.PinType = SdoShapePinTypes.CenterBottom
                        t2.TextFontName = _textFontName
                        t2.TextFontHeight = 15
                        t2.Refresh()
                    End If

                    ' Caption anchor: 30 units left of 300 − braGap, and 10 units before the row.
                    Dim x2 As Integer = 300 - braGap - 30
                    Dim y As Integer = 2770 + pacGap - ConstructionParam.PowerBrakerOutDootUnit - 10
                    Dim text2 As String = getOutdoorSupplyText(setOu, sys)
                    ' captionY tracks where the bracketed block begins. Every extra caption line
                    ' moves it 20 units further from y.
                    Dim captionY = y - 33
                    ' The MCA/MOCP line adds height only when display is enabled and at least one
                    ' of the two values is non-zero.
                    If sys.ShowMcaMocp AndAlso setOu IsNot Nothing Then
                        If setOu.MCA <> 0 OrElse setOu.MOCAP <> 0 Then
                            captionY -= 20
                        End If
                    End If
                    ' The branch-kit name and number are appended as a line of their own.
                    If useBranch Then
                        text2 += System.Environment.NewLine
                        Dim branchName = ResourceUtility.GetInstance().GetString("D0001F1121")
                        Dim branchNo = ResourceUtility.GetInstance().GetString("D0001F1120")
                        text2 += branchName + "(" + branchNo + ")"
                        captionY -= 20
                    End If
                    If useFilter Then
                        Dim noName = ResourceUtility.GetInstance().GetString("D0001F1316")
                        Dim capacitor1 = ResourceUtility.GetInstance().GetString("D0001F1317")
                        Dim capacitor2 = ResourceUtility.GetInstance().GetString("D0001F1318")
                        ' A blank line, then two bulleted notes; capacitor2 continues the second
                        ' bullet on a line without a bullet.
                        text2 += Environment.NewLine + Environment.NewLine + "・" + noName + Environment.NewLine + "・" + capacitor1 + Environment.NewLine + capacitor2

                        '外線
                        Dim ln As SdoPolylineShape = targetPage.Shapes.AddPolyline()
                        InitializeShape(ln, PowerSourceLayerName)
                        ln.Vertexes.Add(New SdoPoint(x2 + 5, captionY))
                        ln.Vertexes.Add(New SdoPoint(x2 - 5, captionY))
                        ln.Vertexes.Add(New SdoPoint(x2 - 5, captionY - 70))
                        ln.Vertexes.Add(New SdoPoint(x2 + 5, captionY - 70))
                        ln.Refresh()

                        ' Right bracket: a matching stroke 260 units further right, with its ticks
                        ' pointing back toward the text.
                        Dim ln2 As SdoPolylineShape = targetPage.Shapes.AddPolyline()
                        InitializeShape(ln2, PowerSourceLayerName)
                        ln2.Vertexes.Add(New SdoPoint(x2 + 260, captionY))
                        ln2.Vertexes.Add(New SdoPoint(x2 + 260 + 10, captionY))
                        ln2.Vertexes.Add(New SdoPoint(x2 + 260 + 10, captionY - 70))
                        ln2.Vertexes.Add(New SdoPoint(x2 + 260, captionY - 70))
                        ln2.Refresh()
                    End If
                    ' The caption hangs from its top centre at (x2, y).
                    Dim t As SdoTextShape = targetPage.Shapes.AddText(x2, y, text2)
                    InitializeShape(t, PowerSourceLayerName)
                    t.PinType = SdoShapePinTypes.CenterTop
                    t.TextFontName = _textFontName
                    t.TextFontHeight = 15
                    t.Refresh()
                Next
            End If
        End If

        ' LC fan wiring is drawn before the indoor scans.
        If sys.IsLC Then
            AddPowerSupplyWiringLCfan(sysShapeDic, sys)
        End If

        ' The two scans below run even when no master outdoor unit was found.
        If sys.IsVRF OrElse sys.IsLC OrElse sys.isFlexAir OrElse sys.isLargePAC Then
            'VRFまたはLC-fan
            '次の処理に影響を与えないよう室内機ループを２度行い電源の設置を終了させる
            For masterScan = 0 To 1
                Dim pullIu As IndoorUnit = Nothing

                Dim isFirstPage = True
                ' x is the breaker column for the first row: 367, or 257 when DiagramTypes is 1.
                ' For a large PAC it moves a further 35 left.
                Dim x As Integer = 367
                Dim pullBoxBaseY As Integer = 131
                Dim airCbtStartY As Double = 0
                Dim multiAirCbtStartY As Double = 0
                If ConstructionParam.DiagramTypes = 1 Then
                    x -= 110
                End If
                Dim getPage = GetPullBoxLists(sys, sysShapeDic, pullBoxBaseY, airCbtStartY, multiAirCbtStartY, pullIu, masterScan Mod 2 <> 0, 0)
                ' lineY is the x offset of each unit's vertical drop from its pin: 5 normally and
                ' −30 for a large PAC.
                Dim lineY = 5
                If sys.isLargePAC Then
                    getPage = New Dictionary(Of SdoPage, List(Of SdoShape))
                    ' For a large PAC only the first indoor shape whose division matches the scan
                    ' is wired. Its pin Y plus 150 becomes both row values, so every unit uses
                    ' that one row.
                    For Each kvp In sysShapeDic
                        If kvp.Key.ObjectType = ObjectTypeKeys.室内機 Then
                            pullIu = DirectCast(kvp.Key.SystemObject, IndoorUnit)
                            If pullIu.MasterDivision IsNot Nothing AndAlso ((masterScan = 0 AndAlso pullIu.MasterDivision.TypeEnum <> DivisionModels.MCAFK) OrElse (masterScan = 1 AndAlso pullIu.MasterDivision.TypeEnum = DivisionModels.MCAFK)) Then
                                Dim shapes = New List(Of SdoShape)
                                shapes.Add(kvp.Value)
                                getPage.Add(shapes.First.OwnerCollection.Page, shapes)
                                airCbtStartY = kvp.Value.Pin.Y + 150
                                multiAirCbtStartY = airCbtStartY
                                Exit For
                            End If
                        End If
                    Next
                    lineY = -30
                    x -= 35
                End If
                ' When a scan finds nothing to wire, it draws nothing.
                If getPage.Count > 0 Then
                    Dim wire As WireTypeKeys
                    If sys.IsLC Then
                        'LC-fan
                        '全熱交換器の場合、モニターが表示されている室内機分だけを取得
                        Dim getMonPage As New Dictionary(Of SdoPage, List(Of SdoShape))
                        ' For LC, each page keeps only shapes whose tag is not an IndoorUnit.
                        ' Pages with no such shapes keep their original list, because only
                        ' matching pages are overwritten.
                        For Each existPage In getPage.Keys
                            Dim existShapes = getPage(existPage)
                            Dim getPageShapes = From item As SdoShape In existShapes Where TypeOf item.Tag IsNot IndoorUnit
                            If getPageShapes.Any Then
                                getMonPage.Add(existPage, getPageShapes.ToList)
                            End If
                        Next
                        ' With no such shape on any page, the method returns at once, so the rest
                        ' of the scans and the LDI wiring at the end are not drawn.
                        If Not getMonPage.Any Then
                            Exit Sub
                        End If
                        For Each kvp In getMonPage
                            getPage(kvp.Key) = kvp.Value
                        Next
                    End If
                    ' Without a pull indoor unit, the wire key stays at three.
                    wire = WireTypeKeys.三本
                    If pullIu IsNot Nothing Then
                        If pullIu.Master(False).NonuseNewtralPoint Then
                            wire = WireTypeKeys.二本
                        End If
                        'IUに電源プルボックスと電力ロスコントロールがある  
                        If masterScan Mod 2 <> 0 Then
                            wire = WireTypeKeys.五本
                            If pullIu.Master(False).NonuseNewtralPoint Then
                                wire = WireTypeKeys.四本
                            End If
                        End If
                    End If
                    ' sysCount is the index of the page within this scan; it detects the last page
                    ' and numbers the continuation labels.
                    Dim sysCount = 0
                    For Each page In getPage.Keys
                        Dim adtPoint As New SdoPoint(0, 0)
                        ' Pull boxes are grouped by row Y; each row is later chained in list order
                        ' from its breaker or wavy line. The Double row value is converted to a
                        ' Decimal key.
                        Dim heightPulPowDic As New Dictionary(Of Decimal, List(Of SdoShape))
                        Dim pointCount = 0
                        Dim backCount = 0
                        Dim setTextLine = False

                        '取得したページのシェイプリストがなくなるまで室内機と設置点を結ぶ点を作成する
                        For Each iuSd In getPage(page)
                            Dim oneDuct As Boolean = False                      '１行配管の室外機かどうか
                            Dim setLineHeight As Double = 0
                            ' With a second row present, a unit whose pin Y is past the midpoint
                            ' uses airCbtStartY, and the rest use multiAirCbtStartY. For example,
                            ' rows 800 and 400 give a midpoint of 600, so a unit at 700 goes on
                            ' row 800.
                            If multiAirCbtStartY = 0 Then
                                setLineHeight = airCbtStartY
                            Else
                                If iuSd.Pin.Y > (airCbtStartY + multiAirCbtStartY) / 2 Then
                                    setLineHeight = airCbtStartY
                                Else
                                    setLineHeight = multiAirCbtStartY
                                End If
                            End If
                            If sys.IsLC Then
                                'LC-fanの場合は縦ライン位置を調整
                                setLineHeight += 40
                            End If

                            ' The loop variable is replaced by the shape's own page, so the
                            ' drawing calls and the getPage(page) lookups below use that page.
                            page = iuSd.OwnerCollection.Page
                            '電源に直接つながっているIUは電源結線のみ行う
                            If DrawPowerSupplyWiringLargeCapacity(sys, iuSd, wire, setLineHeight, 76) Then
                                pointCount += 1
                                Continue For
                            End If


                            Dim targetSd As SdoShape = Nothing
                            ' The last shape on the last page gets no pull box. Its drop starts
                            ' from no shape, and adtPoint marks where the row's tail line must
                            ' end.
                            If sysCount = getPage.Count - 1 AndAlso pointCount = getPage(page).Count - 1 Then
                                '最後の室内機はその上に点を作成
                                If Not heightPulPowDic.ContainsKey(setLineHeight) Then
                                    heightPulPowDic.Add(setLineHeight, New List(Of SdoShape))
                                End If
                                adtPoint = New SdoPoint(iuSd.Pin.X + lineY, setLineHeight)
                                setTextLine = True
                            Else
                                If oneDuct Then
                                    '一行配管の場合は縦線の上のみに設置
                                    targetSd = page.Shapes.AddLine(New SdoPoint(iuSd.Pin.X + 5, setLineHeight), New SdoPoint(iuSd.Pin.X + 5, setLineHeight))
                                    InitializeShape(targetSd, PowerSourceLayerName)
                                    targetSd.Pin = New SdoPoint(iuSd.Pin.X + 5, setLineHeight)
                                    targetSd.PinType = SdoShapePinTypes.CenterMiddle
                                    targetSd.LineColor = Color.Transparent
                                    targetSd.Refresh()
                                    targetSd.Tag = iuSd
                                Else
                                    ' Each other unit gets a pull box on its row, 5 units right of
                                    ' its pin.
                                    targetSd = AddPulBox(page, New SdoPoint(iuSd.Pin.X + 5, setLineHeight), PowerSourceLayerName)
                                End If
                                If Not heightPulPowDic.ContainsKey(setLineHeight) Then
                                    heightPulPowDic.Add(setLineHeight, New List(Of SdoShape))
                                End If
                                heightPulPowDic(setLineHeight).Add(targetSd)
                            End If

                            ' Vertical drop from the row to the unit's pin Y, offset by lineY from
                            ' the pin X.
                            Dim iuAadt As New List(Of SdoPoint)
                            iuAadt.Add(New SdoPoint(iuSd.Pin.X + lineY, setLineHeight))
                            iuAadt.Add(New SdoPoint(iuSd.Pin.X + lineY, iuSd.Pin.Y))
                            AddPowerSupplyWiring(page, iuAadt, wire, targetSd, iuSd)

                            ' backCount counts only units given a drop, and it seeds the unit
                            ' count for the FlexAir chains below.
                            pointCount += 1
                            backCount += 1

                        Next

                        ' For FlexAir multi-detail PAC systems, each FlexAir node on this page
                        ' gets its own chain of pull boxes along its OutItems(0) links.
                        If _systemItem.FlexAirMultiDetails AndAlso _systemItem.isPAC Then
                            Dim setUnitCount = backCount
                            For Each kvp In _flexAirWiringNodeDic
                                Dim targetPage = kvp.Value.Shape.OwnerCollection.Page
                                If targetPage Is page Then
                                    '同一ページ
                                    Dim setLinePointY As Double = 0
                                    If multiAirCbtStartY = 0 Then
                                        setLinePointY = airCbtStartY
                                    Else
                                        If kvp.Value.Shape.Pin.Y > (airCbtStartY + multiAirCbtStartY) / 2 Then
                                            setLinePointY = airCbtStartY
                                        Else
                                            setLinePointY = multiAirCbtStartY
                                        End If
                                    End If
                                    ' The chain's column sits _flexAirUnitStdSpaceX left of the
                                    ' node, and another 46.5 left for a 4-way or 8-way header.
                                    Dim setUnitBasePointX As Double = kvp.Value.Shape.Pin.X - _flexAirUnitStdSpaceX
                                    Dim positionY As Double = setLinePointY
                                    Dim firstLineY As Double = setLinePointY
                                    Dim lineOffsetY As Double = -8
                                    Dim node As CadNodeSimple = kvp.Value

                                    Dim pullList As New List(Of SdoShape)
                                    If kvp.Key.FlexAirUseBranch = GlobalModule.FlexAirInternalBranch.Header4way OrElse kvp.Key.FlexAirUseBranch = GlobalModule.FlexAirInternalBranch.Header8way Then
                                        setUnitBasePointX -= 46.5
                                    End If
                                    Dim setFirst As Boolean = False
                                    ' When this chain is the last item on the last page and no
                                    ' tail point has been set, the chain's first pull box is
                                    ' skipped and the tail point moves to the chain's column.
                                    If sysCount = getPage.Count - 1 AndAlso setUnitCount = getPage(page).Count - 1 Then
                                        '最後の室内機はその上に点を作成
                                        If Not setTextLine Then
                                            setFirst = True
                                            adtPoint = New SdoPoint(setUnitBasePointX, setLinePointY)
                                        End If
                                        setTextLine = True
                                    End If
                                    ' The loop bound allows one more pass than FlexAirUnits.Count,
                                    ' but it stops at the first node without OutItems. After the
                                    ' first box, each box sits 8 units before the node's pin Y.
                                    For i = 0 To kvp.Key.FlexAirUnits.Count
                                        Dim setpull As SdoShape = Nothing
                                        If Not setFirst OrElse i <> 0 Then
                                            '最初の室内機線上の場合はプルボックスを作らない
                                            setpull = AddPulBox(targetPage, New SdoPoint(setUnitBasePointX, positionY), PowerSourceLayerName)
                                        End If
                                        ' A skipped box is stored as Nothing, so list indices
                                        ' still match node steps in the wiring loop.
                                        pullList.Add(setpull)
                                        positionY = node.Shape.Pin.Y + lineOffsetY
                                        If node.OutItems.Count < 1 Then
                                            Exit For
                                        End If
                                        node = node.OutItems(0)
                                    Next
                                    ' The chain's first box joins the row in x order: it goes
                                    ' before the first existing box with a larger x, or at the
                                    ' end. For example, with boxes at 100 and 300, a box at 200
                                    ' goes to index 1.
                                    If Not heightPulPowDic.ContainsKey(setLinePointY) Then
                                        heightPulPowDic.Add(setLinePointY, New List(Of SdoShape))
                                        If pullList(0) IsNot Nothing Then
                                            heightPulPowDic(setLinePointY).Add(pullList(0))
                                        End If
                                    Else
                                        ' When setFirst is set, pullList(0) is Nothing, so no box
                                        ' is added to the row.
                                        If Not setFirst Then
                                            Dim add = False
                                            Dim listCount = 0
                                            For Each getPowerPull In heightPulPowDic(setLinePointY)
                                                If pullList(0).Pin.X < getPowerPull.Pin.X Then
                                                    heightPulPowDic(setLinePointY).Insert(listCount, pullList(0))
                                                    add = True
                                                    Exit For
                                                End If
                                                listCount += 1
                                            Next
                                            If Not add Then
                                                heightPulPowDic(setLinePointY).Add(pullList(0))
                                            End If
                                        End If
                                    End If
                                    node = kvp.Value
                                    ' For each node: a vertical segment from its pull box (or from
                                    ' the row when the box was skipped) to the node's level, then
                                    ' a horizontal one into the node. The last unit's vertical is
                                    ' drawn unmarked.
                                    For i = 0 To kvp.Key.FlexAirUnits.Count
                                        Dim firstPull = pullList.Item(i)
                                        Dim secondPull As SdoShape = Nothing
                                        If (i + 1) < pullList.Count Then
                                            secondPull = pullList.Item(i + 1)
                                        End If
                                        Dim startPoint As New List(Of SdoPoint)
                                        If firstPull IsNot Nothing Then
                                            startPoint.Add(New SdoPoint(setUnitBasePointX, firstPull.Pin.Y))
                                        Else
                                            startPoint.Add(New SdoPoint(setUnitBasePointX, firstLineY))
                                        End If
                                        startPoint.Add(New SdoPoint(setUnitBasePointX, node.Shape.Pin.Y + lineOffsetY))
                                        If i < kvp.Key.FlexAirUnits.Count - 1 Then
                                            AddPowerSupplyWiring(page, startPoint, wire, firstPull, secondPull)
                                        Else
                                            AddPowerSupplyWiring(page, startPoint, WireTypeKeys.none, firstPull, secondPull)
                                        End If
                                        startPoint.Clear()
                                        startPoint.Add(New SdoPoint(setUnitBasePointX, node.Shape.Pin.Y + lineOffsetY))
                                        startPoint.Add(New SdoPoint(node.Shape.Pin.X, node.Shape.Pin.Y + lineOffsetY))
                                        AddPowerSupplyWiring(page, startPoint, wire, secondPull, node.Shape)
                                        If node.OutItems.Count < 1 Then
                                            Exit For
                                        End If
                                        node = node.OutItems(0)
                                    Next
                                    setUnitCount += 1
                                End If
                            Next
                        End If

                        'プルボックスがある位置にテキストを追加（今回追加したプルボックスアウト）
                        Dim maxCount = 0
                        ' Each row begins at x. Only the first row of the scan gets a breaker with
                        ' a 76-unit feed line, because isFirstPage is cleared after every row.
                        ' Every later row, even one on the same page, begins from a wavy line.
                        For Each lineYPosition In heightPulPowDic.Keys
                            Dim setPowPullSd As SdoShape = Nothing
                            If isFirstPage Then
                                setPowPullSd = AddBrakerShape(page, New SdoPoint(x, lineYPosition), True)
                                Dim list As New List(Of SdoPoint)
                                list.Add(New SdoPoint(setPowPullSd.Pin.X - 76, lineYPosition))
                                list.Add(setPowPullSd.Pin)
                                AddPowerSupplyWiring(page, list, wire, Nothing, setPowPullSd)
                            Else
                                setPowPullSd = AddWavyLine(page, New SdoPoint(x, lineYPosition), False, PowerSourceLayerName)
                                ' On pages after the first, only the page's first row is labelled,
                                ' using the page index.
                                If sysCount <> 0 AndAlso maxCount = 0 Then
                                    '電源上段のセデックス管理用番号
                                    Dim setKanriTextLine = page.Shapes.AddText(setPowPullSd.Pin.X, setPowPullSd.Pin.Y, String.Format(ResourceUtility.GetInstance.GetString("D0002F0016"), sysCount.ToString))
                                    InitializeShape(setKanriTextLine, PowerSourceLayerName)        'レイヤー名設定
                                    setKanriTextLine.PinType = SdoShapePinTypes.CenterMiddle
                                    setKanriTextLine.TextFontName = _textFontName
                                    setKanriTextLine.TextFontHeight = 15
                                    setKanriTextLine.Refresh()
                                    ' After the label is drawn, it is moved left by its own width
                                    ' minus 20, so it sits left of the wavy line's pin.
                                    setKanriTextLine.Pin = New SdoPoint(setKanriTextLine.Pin.X - setKanriTextLine.Width + 20, setKanriTextLine.Pin.Y)
                                    setKanriTextLine.Refresh()
                                End If
                            End If
                            Dim powPull As SdoShape = setPowPullSd
                            ' Chains each box from the previous one, starting at the row's head
                            ' shape. powPull ends on the row's last box.
                            For Each pullPowId In heightPulPowDic(lineYPosition)
                                Dim list2 As New List(Of SdoPoint)
                                list2.Add(powPull.Pin)
                                list2.Add(pullPowId.Pin)
                                AddPowerSupplyWiring(page, list2, wire, powPull, pullPowId)
                                powPull = pullPowId
                            Next

                            'テキスト見出し行
                            If Not adtPoint.IsZero() AndAlso adtPoint.Y = CDbl(lineYPosition) Then
                                Dim list2 As New List(Of SdoPoint)
                                list2.Add(powPull.Pin)
                                list2.Add(adtPoint)
                                AddPowerSupplyWiring(page, list2, WireTypeKeys.none, powPull, Nothing)
                            End If
                            If sysCount <> getPage.Count - 1 OrElse Not maxCount = heightPulPowDic.Count - 1 Then
                                '最後以外は戻しプルボックス追加
                                Dim bypull As SdoShape = AddWavyLine(page, New SdoPoint(powPull.Pin.X + 76, powPull.Pin.Y), True, PowerSourceLayerName)

                                Dim list3 As New List(Of SdoPoint)
                                list3.Add(powPull.Pin)
                                list3.Add(New SdoPoint(powPull.Pin.X + 76, powPull.Pin.Y))
                                AddPowerSupplyWiring(page, list3, wire, powPull, bypull)
                                ' Rows after the first on a non-last page also get a label giving
                                ' the next page's position in _pageRowDic, plus one. For example,
                                ' a next page at index 2 gives "3".
                                If sysCount <> getPage.Count - 1 AndAlso maxCount <> 0 Then
                                    '中央部折り返しテキスト
                                    Dim setIndex = getPage.Keys.ToList.IndexOf(page)
                                    Dim nextPage = getPage.Keys.ElementAt(setIndex + 1)
                                    Dim nextRowIndex = _pageRowDic.Keys.ToList.IndexOf(nextPage)
                                    Dim setKanriTextBackLine = page.Shapes.AddText(bypull.Pin.X, bypull.Pin.Y, String.Format(ResourceUtility.GetInstance.GetString("D0002F0015"), (nextRowIndex + 1).ToString))
                                    InitializeShape(setKanriTextBackLine, PowerSourceLayerName)        'レイヤー名設定
                                    setKanriTextBackLine.PinType = SdoShapePinTypes.CenterMiddle
                                    setKanriTextBackLine.TextFontName = _textFontName
                                    setKanriTextBackLine.TextFontHeight = 15
                                    setKanriTextBackLine.Refresh()
                                    setKanriTextBackLine.Pin = New SdoPoint(setKanriTextBackLine.Pin.X + setKanriTextBackLine.Width - 20, setKanriTextBackLine.Pin.Y)
                                    setKanriTextBackLine.Refresh()
                                End If
                            End If
                            ' For LC, when the page's first shape is a total heat exchanger, the
                            ' caption is replaced by the ventilator's master division for the
                            ' document's cycle.
                            Dim caption As String = getElectricCaption(pullIu, sys)

                            If sys.IsLC AndAlso GlobalModule.GetObjectType(getPage(page).First.Tag) = ObjectTypeKeys.全熱交換ユニット Then
                                caption = DirectCast(getPage(page).First.Tag, Ventilator).MasterDivision(sys.Document.Properties.Cycle)
                            End If
                            ' The Boolean result picks the caption placement below.
                            Dim blnAddMocMca As Boolean = addIuMcaMocpText(getPage, sys, caption)

                            If caption.Length > 0 Then
                                Dim t As SdoTextShape = page.Shapes.AddText(0, 0, caption)
                                InitializeShape(t, PowerSourceLayerName)
                                t.PinType = SdoShapePinTypes.CenterMiddle
                                t.TextFontName = _textFontName
                                t.TextFontHeight = 15
                                t.Refresh()
                                ' With the MCA/MOCP line, the caption sits 4 units past the row on
                                ' the odd scan and 5 units before it on the even scan. It is then
                                ' moved 20 units right for LC, or 80 units left with a new pin
                                ' type otherwise.
                                If blnAddMocMca Then
                                    '高効率<CX>セパレートで電力ロスコントロール＆MOC/MCA取得行のある場合、電源が上書きされるため退避。
                                    If masterScan Mod 2 <> 0 Then
                                        t.Pin = New SdoPoint(setPowPullSd.Pin.X, lineYPosition + 4)
                                        t.PinType = SdoShapePinTypes.LeftTop
                                    Else
                                        t.Pin = New SdoPoint(setPowPullSd.Pin.X, lineYPosition - 5)
                                        t.PinType = SdoShapePinTypes.LeftBottom
                                    End If
                                    If sys.IsLC Then
                                        t.Pin = New SdoPoint(t.Pin.X + 20, t.Pin.Y)
                                    Else
                                        t.Pin = New SdoPoint(t.Pin.X - 80, t.Pin.Y)
                                        If masterScan Mod 2 <> 0 Then
                                            t.PinType = SdoShapePinTypes.LeftMiddle
                                        Else
                                            t.PinType = SdoShapePinTypes.CenterTop
                                        End If
                                    End If
                                Else
                                    ' Without that line, a large PAC caption is offset by its
                                    ' height minus 6. Other systems are offset by their full
                                    ' height in the scan's direction, then moved 20 units right
                                    ' for LC, or 80 units left with a bottom-centre pin.
                                    If sys.isLargePAC Then
                                        '解除されていないゆらぎ矢印分の上に記載
                                        t.Pin = New SdoPoint(setPowPullSd.Pin.X, lineYPosition + t.Height - 6)
                                    Else
                                        If masterScan Mod 2 <> 0 Then
                                            t.Pin = New SdoPoint(setPowPullSd.Pin.X, lineYPosition + t.Height)
                                        Else
                                            t.Pin = New SdoPoint(setPowPullSd.Pin.X, lineYPosition - t.Height)
                                        End If

                                        If sys.IsLC Then
                                            t.Pin = New SdoPoint(t.Pin.X + 20, t.Pin.Y)
                                        Else
                                            t.Pin = New SdoPoint(t.Pin.X - 80, t.Pin.Y)
                                            t.PinType = SdoShapePinTypes.CenterBottom
                                        End If
                                    End If
                                End If
                                t.Refresh()
                            End If

                            ' maxCount is the row index within the page and is used by the
                            ' first-row and last-row tests above.
                            maxCount += 1
                            isFirstPage = False
                        Next
                        sysCount += 1
                    Next
                End If
            Next
            ' LDI and optional LDI wiring are added once, after both scans have finished.
            AddLDIPowerSupplyWiring(sysShapeDic, sys)
            AddOptLDIPowerSupplyWiring(optLdifShapes, sys)
        End If
    End Sub
#End Region

End Class
