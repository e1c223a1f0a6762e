' Draws the power-supply wiring for large PAC systems on the main layer. CreatePowerWire_PAC draws
' the outdoor supply for each large-PAC system slot that has units. When there is exactly one
' indoor unit with a shape, it also adds a short brown wire and an indoor supply shortcut beside
' that unit. drawPowerSupplyNotSystem builds lines for a given or looked-up fan list, draws them,
' and then places pull boxes at the points collected while the lines were built.
Imports System.Drawing

Partial Public Class AutoPowerSupply
    Inherits AutoWiring

#Region "フィールド"

#End Region ' フィールド

#Region "電源計算 (大型PAC版）"

    ''' <summary>
    ''' 電源系統結線（大型PAC）
    ''' </summary>
    ''' <param name="isDrawOption">オプションのみ選択時フラグ</param>
    ''' <param name="floorkey">対象フロア</param>
    ''' <param name="isReport">印刷中フラグ（印刷中はTrueを設定する）</param>
    Private Sub CreatePowerWire_PAC(isDrawOption As Boolean, floorkey As Integer, isReport As Boolean)
        '大型PACの電源系統を作成する
        For i = GlobalModule.LargePACSysPos.System1 To GlobalModule.LargePACSysPos.System3
            ' Slots with no units are skipped, so an empty system draws no outdoor supply.
            If _ts.LargePACUnits(i).Units.Any() Then
                With Me
                    Call .drawOutdoorSupply(
                                CType(.mainLayer, GlobalModule.ReservedLayerKeys),
                                floorkey,
                                _ts,
                                i
                            )
                End With
            End If
        Next

        ' #43003 1室のみ場合、屋内機と電源線を描画する
        If _ts.IndoorUnits.Count() <> 1 OrElse _ts.IndoorUnits.First().Shape Is Nothing Then
            ' Zero indoor units, several indoor units, or a single unit without a shape stop here,
            ' after the outdoor wiring.
            Return
        End If

        Dim intUnit As Belnedex.DrawingObjects.SdoShape = _ts.IndoorUnits.First().Shape
        Dim pntList As New List(Of Point)
        Dim lnList As New List(Of List(Of Point))
        Dim pnt2 As Belnedex.DrawingObjects.SdoPoint
        Dim pnt3 As Belnedex.DrawingObjects.SdoPoint
        Dim ptList As New List(Of Point)

        pnt2 = intUnit.Pin
        pnt2.Y += 60
        pnt3 = intUnit.Pin

        ' Both ends start from the same Pin, so with a height of 100 the wire runs from Pin.Y+60
        ' to Pin.Y+30.
        pnt3.Y += intUnit.Height / 2 - 20

        ' Only the +60 point anchors the indoor supply shortcut, while ptList holds both wire
        ' ends.
        pntList.Add(pnt2.ToPoint)
        ptList.Add(pnt2.ToPoint)
        ptList.Add(pnt3.ToPoint)
        '線の作成
        Call Me.drawingPowerWiring(
            CType(Me.mainLayer, GlobalModule.ReservedLayerKeys),
            New List(Of List(Of Point)) From {ptList},
            Color.Brown,
            floorkey,
            Nothing,
            GlobalModule.InstDiagramViewOption.none,
            Nothing,
            False
            )

        '屋内機ショートカットの作成
        Call Me.drawIndoorSupply(
                    floorkey,
                    CType(Me.mainLayer, GlobalModule.ReservedLayerKeys),
                    pntList(0),
                    Color.Brown,
                    0,
                    New List(Of Belnedex.DrawingObjects.SdoShape) From {intUnit}
                    )
        intUnit.ZOrder(0)
    End Sub

    ''' <summary>
    ''' PAC系付帯設備の電源系統を描画
    ''' </summary>
    ''' <param name="isDrawOption"></param>
    ''' <param name="floorkey"></param>
    ''' <param name="instDiagList">描画対象の室内機リスト</param>
    Private Sub drawPowerSupplyNotSystem(isDrawOption As Boolean, floorkey As Integer, Optional instDiagList As List(Of Belnedex.DrawingObjects.SdoShape) = Nothing)

        Dim layerkey = mainLayer
        Dim linecolor = defaultLineColor

        Dim fanList As List(Of Belnedex.DrawingObjects.SdoShape)
        If instDiagList Is Nothing Then
            ' Without an explicit list, the floor's routing list is fetched instead.
            fanList = getRootingList(floorkey, True, True, 0, False)
        Else
            fanList = instDiagList
        End If

        ' An empty list draws neither wiring nor pull boxes.
        If fanList.Count = 0 Then Return

        Dim pullBoxList As New List(Of Point)
        ' createPowerSupplyLines fills pullBoxList, so the pull-box loop below must run after this
        ' call.
        Dim lineList As List(Of List(Of Point)) = createPowerSupplyLines(floorkey, layerkey, fanList, isDrawOption, linecolor, 0, pullBoxList)
        drawingWiring(layerkey, lineList, linecolor, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)

        'プルボックスの作成
        For Each sp As Point In pullBoxList
            drawPullBox(layerkey, sp, linecolor)
        Next

    End Sub

#End Region ' 電源計算 (大型PAC版）

End Class
