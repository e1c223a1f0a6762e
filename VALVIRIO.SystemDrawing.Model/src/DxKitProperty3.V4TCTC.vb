' Paints the four-coil TCTC piping diagram onto the given Graphics: gas and liquid trunks, branch
' 1 splitting into branches 2 and 3, and two DX coils hanging off each of those, all joined to one
' AHU box. Positions come from fixed offsets plus the form's _dataGrid column layout and _pictBox
' bottom, so the coils line up under the grid columns. Every segment tied to a DxInnerMark is
' drawn with the zero pen when _lengths has no positive entry for that mark. The order of drawing
' matters, because later images (reducers, coils, branch fittings) cover line ends drawn earlier.
' The method ends by placing a tube button for each mark through SetTubeButton and restoring the
' caller's transform.
Imports Belnedex.DrawingObjects
Imports ST.Common
Imports ST.Common.MultiLanguageString
Imports System.Math
Imports Belnedex.CadDrawing
Imports System.Windows.Forms.DataVisualization.Charting
Imports C1.Win.C1FlexGrid

Partial Public Class DxKitProperty3
    Inherits System.Windows.Forms.Form

    'TCTC4P

    ''' <summary>
    ''' Four-coil version of picLoadV5TCTC. Branch 1 at the trunk end feeds branches 2 and 3, and
    ''' each of those feeds two coils, following the TCTC4 marks that SetDxTubeTCTC fills.
    ''' </summary>
    Private Sub picLoadV4TCTC(ByVal g As Graphics)

        ' Reused for every polyline below; each drawing step clears it before adding its own
        ' points.
        Dim points As New List(Of PointF)

        Dim dxMk As DxInnerMark

        '描画スケール対応
        Dim ratio As Single = g.DpiX / 96.0F
        ' The original transform is kept so it can be restored at the end; many offsets below are
        ' divided by ratio so they keep a fixed device-pixel size after this scaling.
        Dim oldm = g.Transform
        g.ScaleTransform(ratio, ratio)

        g.Clear(Color.White)

        'TCTCでは勾配をつけない
        g.SmoothingMode = Drawing2D.SmoothingMode.None

        Dim zeroPen As New Pen(DrawConst.ColorZero, 4)
        Dim thickGasPen As New Pen(DrawConst.ColorGas, 4)

        Dim zeroPenNarrow As New Pen(DrawConst.ColorZero, 3)
        Dim thickLiqPenNarrow As New Pen(DrawConst.ColorLiq, 3)
        Dim thin As New Pen(DrawConst.ColorGas, 1)

        Dim centerStringFormat As New System.Drawing.StringFormat
        centerStringFormat.Alignment = System.Drawing.StringAlignment.Center
        centerStringFormat.LineAlignment = System.Drawing.StringAlignment.Center

        Dim leftStringFormat As New System.Drawing.StringFormat
        leftStringFormat.Alignment = System.Drawing.StringAlignment.Near
        leftStringFormat.LineAlignment = System.Drawing.StringAlignment.Center

        ' Every tube button's Tag is reset to Nothing at the start of each paint, before any
        ' SetTubeButton call.
        For Each btn As Windows.Forms.Button In _tubeButtons.Values
            btn.Tag = Nothing
        Next

        ' A mark missing from _lengths is drawn like a zero-length segment.
        Dim isZero = Function(mk As DxInnerMark) Not _lengths.ContainsKey(mk) OrElse _lengths(mk) = 0

        ' Dividing by ratio cancels the scale transform, e.g. at 144 DPI ratio is 1.5, so 80 / 1.5
        ' = 53.33 is stored as 53 and drawn about 80 device pixels long.
        Dim tubeLenTCTC As Integer = 80F / ratio 'TCTCの幹線の長さ
        Dim tubeLenTCTCliq As Integer = 25F / ratio 'TCTCの幹線の長さ(Liq)

        '冷媒管
        Dim gasImage = _document.ImageManager.GetImage("branch_Right_Dx")
        Dim liqReducerImage = My.Resources.Reducer
        Dim gasReducerImage = My.Resources.Reducer
        ' The gas reducer is turned 180 degrees so it faces the opposite way from the liquid
        ' reducer; both bitmaps are disposed at the end of the method.
        gasReducerImage.RotateFlip(RotateFlipType.Rotate180FlipNone)

        Dim dxImg = _document.ImageManager.GetImage(_dxKit.Master(False).ImageName)

        Dim dxImgRatio As Double = CDbl(dxImg.Width) / CDbl(dxImg.Height)
        ' Coil width follows the image's aspect ratio at a fixed height of 110, e.g. a 200x100
        ' image gives 2.0 * 110 = 220.
        Dim _Dxwidth As Integer = 110 * dxImgRatio

        '幹線開始X座標
        Dim brStartX As Integer = 20

        '幹線開始Y座標
        Dim brStartY As Integer = 70 - 15F / ratio

        'TCTCの幹線
        points.Clear()
        points.Add(New Point(brStartX, brStartY))
        points.Add(New Point(brStartX + tubeLenTCTC, brStartY))
        g.DrawLines(thickGasPen, points.ToArray)

        'TCTCの幹線(Liq)
        points.Clear()
        points.Add(New Point(brStartX, brStartY + tubeLenTCTCliq))
        points.Add(New Point(brStartX + tubeLenTCTC, brStartY + tubeLenTCTCliq))
        g.DrawLines(thickLiqPenNarrow, points.ToArray)

        '管径寸法
        Dim gasSizePos As New Point(brStartX, brStartY - 9F / ratio)
        Dim liqSizePos As New Point(brStartX, brStartY - 9F / ratio + tubeLenTCTCliq)
        ' With no inlet tube, the diameters are replaced by a single prompt text drawn at the
        ' liquid label position.
        If Not _inTube Is Nothing Then
            Dim gasSize As String = FixedDatas.GetPipeDiameterText(_document, _inTube.GetPipeSize.Gaz, False)
            Dim liqSize As String = FixedDatas.GetPipeDiameterText(_document, _inTube.GetPipeSize.Liquid, False)
            g.DrawString(gasSize, _dxFont, System.Drawing.Brushes.Black, gasSizePos, leftStringFormat)
            g.DrawString(liqSize, _dxFont, System.Drawing.Brushes.Black, liqSizePos, leftStringFormat)
        Else
            Dim outputSize As String = _languageUty.GetString("DO001O0023") '冷媒管の設定（表中の幹線）
            g.DrawString(outputSize, _dxFont, System.Drawing.Brushes.Black, liqSizePos, leftStringFormat)
        End If

        Const dxValveCount As Integer = 4

        ' Junctions: 0 is branch 1 at the trunk end, 1 is branch 2 (lower left) and 2 is branch 3
        ' (lower right), placed like junctions 0, 2 and 3 of the 5-coil drawing.
        Dim tctcPoints(2) As Point
        tctcPoints(0) = New Point(brStartX + tubeLenTCTC, brStartY)
        tctcPoints(1) = New Point(brStartX + tubeLenTCTC + 50F / ratio, brStartY + 90F / ratio)
        tctcPoints(2) = New Point(brStartX + tubeLenTCTC + 300F / ratio, brStartY + 90F / ratio)

        'TCTC幹線ずらし量
        Dim zure As Single = 5F / ratio

        ' Junction feeding each coil; positive leaves 7 below it, negative 7 above.
        Dim dxValves() As Integer = {1, -1, 2, -2}

        ' Marks of each coil: gas branch to the AHU, liquid branch to the coil, liquid coil to AHU.
        Dim gasMarks() As DxInnerMark = {DxInnerMark.TCTC4_Br2_to_AHU1_Gas, DxInnerMark.TCTC4_Br2_to_AHU2_Gas,
                                         DxInnerMark.TCTC4_Br3_to_AHU3_Gas, DxInnerMark.TCTC4_Br3_to_AHU4_Gas}
        Dim brDxMarks() As DxInnerMark = {DxInnerMark.TCTC4_Br2_to_Dx1_Liq, DxInnerMark.TCTC4_Br2_to_Dx2_Liq,
                                          DxInnerMark.TCTC4_Br3_to_Dx3_Liq, DxInnerMark.TCTC4_Br3_to_Dx4_Liq}
        Dim dxAhuMarks() As DxInnerMark = {DxInnerMark.TCTC4_Dx1_to_AHU1_Liq, DxInnerMark.TCTC4_Dx2_to_AHU2_Liq,
                                           DxInnerMark.TCTC4_Dx3_to_AHU3_Liq, DxInnerMark.TCTC4_Dx4_to_AHU4_Liq}

        Dim groupBoxMargin As Single = 15F / ratio

        Dim gridLocation = _dataGrid.Location
        ' The AHU box starts at the centre of the grid's second column, shifted by zure, 12 and
        ' the margin, and sits 200 pixels above the picture box bottom.
        Dim procLoc As New Point((gridLocation.X + _colmunWidth + _colmunWidth \ 2) / ratio + zure + 12 - groupBoxMargin, (_pictBox.Bottom - 200) / ratio)
        ' Width spans the distance between the first and last coil, which is three column widths
        ' for four coils, plus a margin on each side.
        Dim procSize As New Size(_colmunWidth / ratio * (dxValveCount - 1) + groupBoxMargin * 2, 20 / ratio)
        Dim procBox As New Rectangle(procLoc, procSize)

        Dim dxWireInt As Integer = 20F / ratio

        ' One mark covers both the gas and the liquid line between two branches.
        dxMk = DxInnerMark.TCTC4_Br1_to_Br2
        points.Clear()
        ' The gas route to branch 2 leaves 7 below the trunk end and turns down at 30, while the
        ' liquid route turns at 20, so the two vertical runs stay apart.
        points.Add(New Point(tctcPoints(0).X, tctcPoints(0).Y + 7))
        points.Add(New Point(tctcPoints(0).X + 30F / ratio, tctcPoints(0).Y + 7))
        points.Add(New Point(tctcPoints(0).X + 30F / ratio, tctcPoints(1).Y))
        points.Add(tctcPoints(1))
        g.DrawLines(If(isZero(dxMk), zeroPen, thickGasPen), points.ToArray)

        points.Clear()
        points.Add(New Point(tctcPoints(0).X, tctcPoints(0).Y + tubeLenTCTCliq + 7 - 1))
        points.Add(New Point(tctcPoints(0).X + 20F / ratio, tctcPoints(0).Y + tubeLenTCTCliq + 7 - 1))
        points.Add(New Point(tctcPoints(0).X + 20F / ratio, tctcPoints(1).Y + tubeLenTCTCliq))
        points.Add(New Point(tctcPoints(1).X, tctcPoints(1).Y + tubeLenTCTCliq))
        g.DrawLines(If(isZero(dxMk), zeroPenNarrow, thickLiqPenNarrow), points.ToArray)

        dxMk = DxInnerMark.TCTC4_Br1_to_Br3
        points.Clear()
        ' The route to branch 3 leaves 7 above the trunk end instead, so it does not overlap the
        ' branch-2 route; its gas and liquid runs turn down at 270 and 260.
        points.Add(New Point(tctcPoints(0).X, tctcPoints(0).Y - 7))
        points.Add(New Point(tctcPoints(0).X + 270F / ratio, tctcPoints(0).Y - 7))
        points.Add(New Point(tctcPoints(0).X + 270F / ratio, tctcPoints(2).Y))
        points.Add(tctcPoints(2))
        g.DrawLines(If(isZero(dxMk), zeroPen, thickGasPen), points.ToArray)

        points.Clear()
        points.Add(New Point(tctcPoints(0).X, tctcPoints(0).Y + tubeLenTCTCliq - 7))
        points.Add(New Point(tctcPoints(0).X + 260F / ratio, tctcPoints(0).Y + tubeLenTCTCliq - 7))
        points.Add(New Point(tctcPoints(0).X + 260F / ratio, tctcPoints(2).Y + tubeLenTCTCliq))
        points.Add(New Point(tctcPoints(2).X, tctcPoints(2).Y + tubeLenTCTCliq))
        g.DrawLines(If(isZero(dxMk), zeroPenNarrow, thickLiqPenNarrow), points.ToArray)

        gridLocation = _dataGrid.Location
        Dim airHandlerHairPinX As Integer = (gridLocation.X + _colmunWidth + _colmunWidth \ 2) / ratio - _Dxwidth \ 2
        Dim airHandlerHairPinY As Integer = _pictBox.Bottom / ratio - 115F

        Dim airHandlerStartPoint(dxValveCount - 1) As Point

        'TCTC幹線から分枝する部分
        For i As Integer = 0 To dxValveCount - 1
            airHandlerStartPoint(i) = New Point(airHandlerHairPinX + _colmunWidth / ratio * i, airHandlerHairPinY)
            Dim bp As Point = tctcPoints(Abs(dxValves(i)))
            bp.Y += 7 * If(dxValves(i) < 0, -1, 1)

            ' The gas line runs level from the junction to this reducer point, which lies
            ' dxWireInt above the AHU box and just right of the coil centre.
            Dim donimoRedu As Point = New Point(airHandlerStartPoint(i).X + _Dxwidth \ 2 + 12 + 5F / ratio, procLoc.Y - dxWireInt)
            points.Clear()
            points.Add(bp)
            points.Add(New Point(donimoRedu.X, bp.Y))
            points.Add(donimoRedu)
            g.DrawLines(If(isZero(gasMarks(i)), zeroPen, thickGasPen), points.ToArray)

            '下に降ろす
            points.Clear()
            points.Add(donimoRedu)
            points.Add(New Point(donimoRedu.X, procLoc.Y))
            ' The stub from the reducer into the box uses the gas pen whatever the mark's length.
            g.DrawLines(thickGasPen, points.ToArray)

            g.DrawImage(gasReducerImage, donimoRedu.X - 6, donimoRedu.Y - 12, 13, 24)

            ' Below the box a second reducer, 12 right of the coil centre, starts the liquid line
            ' that runs down to 55 below the coil top, coloured by the Dx-to-AHU mark.
            donimoRedu = New Point(airHandlerStartPoint(i).X + _Dxwidth \ 2 + 12, procLoc.Y + procSize.Height + dxWireInt)
            points.Clear()
            points.Add(New Point(donimoRedu.X, procLoc.Y + procSize.Height))
            points.Add(donimoRedu)
            g.DrawLines(thickGasPen, points.ToArray)

            'DXコイル下の液管配管
            points.Clear()
            points.Add(donimoRedu)
            points.Add(New Point(donimoRedu.X, airHandlerStartPoint(i).Y + 55))
            g.DrawLines(If(isZero(dxAhuMarks(i)), zeroPenNarrow, thickLiqPenNarrow), points.ToArray)

            g.DrawImage(liqReducerImage, donimoRedu.X - 6, donimoRedu.Y - 12, 13, 24)

        Next
        ' The box is painted after the vertical stubs, which end exactly at its top and bottom
        ' edges.
        g.FillRectangle(Brushes.AliceBlue, procBox)
        g.DrawRectangle(thin, procBox)

        g.DrawString("AHU", _dxFont, thin.Brush, procBox, centerStringFormat)

        'プロセスボックスに横線で繋ぐ
        points.Clear()
        ' A thin line at the box's mid-height links it to the small AHU picture placed at the left
        ' edge.
        points.Add(New Point(brStartX + 120, procLoc.Y + procSize.Height \ 2))
        points.Add(New Point(procLoc.X, procLoc.Y + procSize.Height \ 2))
        g.DrawLines(thin, points.ToArray)

        'TCTCの右に空調機イメージを表示
        Dim smallAHUImagePt As New Point(brStartX, procLoc.Y)
        DrawSmallAHUImage(smallAHUImagePt, g, thin)

        For i As Integer = 0 To airHandlerStartPoint.Count - 1
            Dim bp As Point = tctcPoints(Abs(dxValves(i)))
            ' The liquid junction sits tubeLenTCTCliq below the gas junction with the same ±7 side
            ' offset, and the -1 matches the liquid trunk routes drawn above.
            bp.Y += tubeLenTCTCliq + (7 * If(dxValves(i) < 0, -1, 1))
            ' The liquid feed enters 12 left of the coil centre, mirroring the outlet 12 to the
            ' right.
            Dim donimInPt As New Point(airHandlerStartPoint(i).X + _Dxwidth \ 2 - 12, airHandlerStartPoint(i).Y + 55)
            points.Clear()
            points.Add(New Point(bp.X, bp.Y - 1))
            points.Add(New Point(donimInPt.X, bp.Y - 1))
            points.Add(donimInPt)
            g.DrawLines(If(isZero(brDxMarks(i)), zeroPenNarrow, thickLiqPenNarrow), points.ToArray)

            '空調機前をHairPinする
            g.DrawImage(dxImg, airHandlerStartPoint(i).X, airHandlerStartPoint(i).Y, _Dxwidth, 110)

            Dim dxText As String = "DX" & (i + 1).ToString
            Dim dxTextPoint As New Point(airHandlerStartPoint(i).X - 35F / ratio, airHandlerStartPoint(i).Y)
            g.DrawString(dxText, _dxFontDx, System.Drawing.Brushes.Black, dxTextPoint)

        Next

        ' Branch fittings go on last, centred on every junction of both the gas and the liquid
        ' line, covering the meeting route ends.
        For Each p As Point In tctcPoints
            g.DrawImage(gasImage, p.X - 12, p.Y - 11, 24, 22)
            g.DrawImage(gasImage, p.X - 12, p.Y - 11 + tubeLenTCTCliq, 24, 22)
        Next

        'TCTC幹線に支線名を表記
        If _document.Properties.ShowBranchName Then
            Dim tubeCount As Integer = 0

            For i As Integer = 0 To 3
                Dim cnt As Integer = _dxGetter.BranchCount(i, False)
                If cnt > 0 Then
                    Dim id As Integer = _dxGetter.BranchKey(i, False)
                    For j As Integer = 1 To cnt
                        If FixedDatas.Branches.Contains(id) AndAlso
                            tubeCount < tctcPoints.Count Then
                            Dim txt As String = FixedDatas.Branches.Item(id).ModelName
                            Dim p As New Point(tctcPoints(tubeCount).X, tctcPoints(tubeCount).Y - 20)
                            ' Only the trunk-end junction has a centred label; labels on branches
                            ' 2 and 3 start at the junction and extend to the right.
                            If tubeCount = 0 Then
                                g.DrawString(txt, _dxFont, System.Drawing.Brushes.Black, p, centerStringFormat)
                            Else
                                g.DrawString(txt, _dxFont, System.Drawing.Brushes.Black, p, leftStringFormat)
                            End If
                            tubeCount += 1
                        End If
                    Next
                End If
            Next
        End If

        'TubeButtonセット (SetTubeButton skips marks without a button)
        For i As Integer = 0 To airHandlerStartPoint.Count - 1
            ' Each coil gets three buttons, placed relative to its top-left corner: the gas mark
            ' above it to the right, the branch-to-coil liquid mark above it to the left, and the
            ' coil-to-AHU liquid mark near its top.
            SetTubeButton(g, gasMarks(i), New Point(airHandlerStartPoint(i).X + 49F / ratio, airHandlerStartPoint(i).Y - 140F / ratio), StringAlignment.Near)
            SetTubeButton(g, brDxMarks(i), New Point(airHandlerStartPoint(i).X - 5F / ratio, airHandlerStartPoint(i).Y - 105F / ratio), StringAlignment.Far)
            SetTubeButton(g, dxAhuMarks(i), New Point(airHandlerStartPoint(i).X + 44F / ratio, airHandlerStartPoint(i).Y - 20F / ratio), StringAlignment.Near)
        Next
        'TCTC幹線用
        SetTubeButton(g, DxInnerMark.TCTC4_Br1_to_Br2, New Point(tctcPoints(1).X - 16F / ratio, tctcPoints(1).Y - 50F / ratio), StringAlignment.Near)
        SetTubeButton(g, DxInnerMark.TCTC4_Br1_to_Br3, New Point(tctcPoints(2).X - 26F / ratio, tctcPoints(2).Y - 50F / ratio), StringAlignment.Near)

        ' Pens, string formats and the two reducer bitmaps are released here; gasImage and dxImg,
        ' taken from the document's ImageManager, are not disposed in this method.
        zeroPen.Dispose()
        thickGasPen.Dispose()
        zeroPenNarrow.Dispose()
        thickLiqPenNarrow.Dispose()
        thin.Dispose()
        centerStringFormat.Dispose()
        leftStringFormat.Dispose()
        liqReducerImage.Dispose()
        gasReducerImage.Dispose()
        ' Restoring the saved transform stops the DPI scaling from carrying into any later drawing
        ' on g.
        g.Transform = oldm
        oldm.Dispose()

    End Sub

End Class
