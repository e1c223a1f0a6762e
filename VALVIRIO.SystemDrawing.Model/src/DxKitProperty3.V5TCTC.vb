' Paints the TCTC five-valve piping diagram onto a Graphics. It draws gas and liquid trunk lines,
' four junction points, and branch runs from those junctions down to five DX coil images and a
' shared AHU process box, then places the editable tube buttons over the drawing. Each run is
' keyed by a DxInnerMark, and it is drawn with the zero-colour pen when _lengths for that mark is
' 0. The drawing order matters because later images (coils, junction fittings) are painted over
' the ends of lines drawn earlier. The method clears every _tubeButtons Tag first and re-sets only
' the buttons it places, and it restores the Graphics transform before returning.
Imports Belnedex.DrawingObjects
Imports ST.Common
Imports ST.Common.MultiLanguageString
Imports System.Math
Imports Belnedex.CadDrawing
Imports System.Windows.Forms.DataVisualization.Charting
Imports C1.Win.C1FlexGrid

Partial Public Class DxKitProperty3
    Inherits System.Windows.Forms.Form

    'TCTC5P

    Private Sub picLoadV5TCTC(ByVal g As Graphics)

        ' A single point list is reused for every polyline, so each run clears it before adding
        ' its own points.
        Dim points As New List(Of PointF)

        Dim dxMk As DxInnerMark

        '描画スケール対応
        Dim ratio As Single = g.DpiX / 96.0F '2022/12/27 97がDPIとして取得されてしまっていた。
        ' The caller's transform is saved here and put back at the end. Because ScaleTransform
        ' multiplies every coordinate by ratio, most offsets below are divided by ratio so that
        ' the DPI scaling leaves them near the pixel size given. For example, at 144 DPI ratio is
        ' 1.5, so 80F/ratio becomes 53, which is drawn as about 80 pixels.
        Dim oldm = g.Transform
        g.ScaleTransform(ratio, ratio)

        g.Clear(Color.White)

        'TCTCでは勾配をつけない
        g.SmoothingMode = Drawing2D.SmoothingMode.None

        ' The wide pens are used for gas runs and the narrow pens for liquid runs; the zero pens
        ' replace them for any run whose recorded length is 0.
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

        ' Every tube button's Tag is cleared before this layout places its own, so no
        ' button keeps an earlier drawing's state unless SetTubeButton sets it again.
        For Each btn As Windows.Forms.Button In _tubeButtons.Values
            btn.Tag = Nothing
        Next

        ' Assigning to Integer rounds the scaled length, so trunk lengths and every coordinate
        ' built from them are whole drawing units.
        Dim tubeLenTCTC As Integer = 80F / ratio 'TCTCの幹線の長さ  2020/08/19 100から変更
        Dim tubeLenTCTCliq As Integer = 25F / ratio 'TCTCの幹線の長さ(Liq)  2021/11/04 リヒートコイルが増えたら幹線を長くする、とのこと)

        '冷媒管
        Dim gasImage = _document.ImageManager.GetImage("branch_Right_Dx")
        Dim liqReducerImage = My.Resources.Reducer
        Dim gasReducerImage = My.Resources.Reducer
        ' RotateFlip changes this bitmap in place, so the gas reducer is drawn upside down
        ' relative to the liquid one; both bitmaps are disposed at the end.
        gasReducerImage.RotateFlip(RotateFlipType.Rotate180FlipNone)

        Dim dxImg = _document.ImageManager.GetImage(_dxKit.Master(False).ImageName)

        ' The coil image is always drawn 110 units high, so its width keeps the source aspect
        ' ratio. For example, a 220×110 image gives dxImgRatio 2 and _Dxwidth 220.
        Dim dxImgRatio As Double = CDbl(dxImg.Width) / CDbl(dxImg.Height)
        Dim _Dxwidth As Integer = 110 * dxImgRatio

        'パラメータ

        '幹線開始X座標
        Dim brStartX As Integer = 20

        '幹線開始Y座標
        Dim brStartY As Integer = 70 - 15F / ratio

        'TCTCの幹線
        points.Clear()
        ' The gas trunk runs horizontally from brStartX for tubeLenTCTC units; its right end
        ' becomes the first junction, tctcPoints(0).
        points.Add(New Point(brStartX, brStartY))
        points.Add(New Point(brStartX + tubeLenTCTC, brStartY))
        g.DrawLines(thickGasPen, points.ToArray)

        'TCTCの幹線(Liq)
        points.Clear()
        ' The liquid trunk is the same line shifted down by tubeLenTCTCliq, and every liquid
        ' coordinate below reuses that same vertical offset.
        points.Add(New Point(brStartX, brStartY + tubeLenTCTCliq))
        points.Add(New Point(brStartX + tubeLenTCTC, brStartY + tubeLenTCTCliq))
        g.DrawLines(thickLiqPenNarrow, points.ToArray)

        '管径寸法
        Dim gasSizePos As New Point(brStartX, brStartY - 9F / ratio)
        ' The liquid size label sits the same distance above the liquid trunk as the gas label
        ' sits above the gas trunk.
        Dim liqSizePos As New Point(brStartX, brStartY - 9F / ratio + tubeLenTCTCliq)
        '管径寸法
        If Not _inTube Is Nothing Then '2020/06/7 冷媒管が設定されていない時は表示しないように
            Dim gasSize As String = FixedDatas.GetPipeDiameterText(_document, _inTube.GetPipeSize.Gaz, False)
            Dim liqSize As String = FixedDatas.GetPipeDiameterText(_document, _inTube.GetPipeSize.Liquid, False)
            g.DrawString(gasSize, _dxFont, System.Drawing.Brushes.Black, gasSizePos, leftStringFormat)
            g.DrawString(liqSize, _dxFont, System.Drawing.Brushes.Black, liqSizePos, leftStringFormat)
        Else
            ' When no refrigerant tube is set, only this one prompt is drawn, at the liquid label
            ' position, and no pipe sizes are shown.
            Dim outputSize As String = _languageUty.GetString("DO001O0023") '冷媒管の設定（表中の幹線）
            g.DrawString(outputSize, _dxFont, System.Drawing.Brushes.Black, liqSizePos, leftStringFormat)

        End If

        ' The code below writes indexes up to 3 in tctcPoints and up to 4 in dxValves, so the
        ' valve count must be at least 5; with exactly 5 there are four junctions.
        Dim dxValveCount As Integer = _dxKit.GetDxValveCount

        'TCTC5の幹線交差点座標
        Dim tctcPoints(dxValveCount - 2) As Point

        ' The junctions are laid out as follows: Br1 at the trunk end, Br2 far right and slightly
        ' raised, and Br3 and Br4 on a lower row.
        tctcPoints(0) = New Point(brStartX + tubeLenTCTC, brStartY)
        tctcPoints(1) = New Point(brStartX + tubeLenTCTC + 200F / ratio, brStartY - 7)
        tctcPoints(2) = New Point(brStartX + tubeLenTCTC + 50F / ratio, brStartY + 90F / ratio)
        tctcPoints(3) = New Point(brStartX + tubeLenTCTC + 300F / ratio, brStartY + 90F / ratio)

        'TCTC幹線ずらし量
        Dim zure As Single = 5F / ratio


        ' Each entry maps a coil index to a junction through Abs(value). The sign picks the side
        ' of that junction the branch leaves from: positive means 7 units below, negative means 7
        ' above. For example, coil 1 has -2, so its branch leaves tctcPoints(2) at Y-7.
        Dim dxValves(dxValveCount - 1) As Integer
        dxValves(0) = 2 '2-1
        dxValves(1) = -2 '2-2
        dxValves(2) = 3 '3-1
        dxValves(3) = -3 '3-2
        dxValves(4) = -1 '1

        Dim groupBoxMargin As Single = 15F / ratio

        Dim gridLocation = _dataGrid.Location
        ' The AHU box starts at the centre of the grid's second column, converted to drawing
        ' units, and spans one column per gap between coils plus a margin on each side. For
        ' example, with ratio 1, grid X 10 and column width 100, X is 160+5+12-15=162 and the
        ' width is 100*4+30=430.
        Dim procLoc As New Point((gridLocation.X + _colmunWidth + _colmunWidth \ 2) / ratio + zure + 12 - groupBoxMargin, (_pictBox.Bottom - 200) / ratio)
        Dim procSize As New Size(_colmunWidth / ratio * (dxValveCount - 1) + groupBoxMargin * 2, 20 / ratio)
        Dim procBox As New Rectangle(procLoc, procSize)

        Dim dxWireInt As Integer = 20F / ratio

        dxMk = GlobalModule.DxInnerMark.TCTC5_Br1_to_Br2_Gas
        points.Clear()
        ' The ±7 offsets make a run start at the top or bottom port of a junction fitting rather
        ' than at its centre.
        points.Add(New Point(tctcPoints(0).X, tctcPoints(0).Y - 7)) '2020/08/28
        points.Add(tctcPoints(1))
        g.DrawLines(If(_lengths(dxMk) = 0, zeroPen, thickGasPen), points.ToArray)

        dxMk = GlobalModule.DxInnerMark.TCTC5_Br1_to_Br3_Gas
        points.Clear()
        points.Add(New Point(tctcPoints(0).X, tctcPoints(0).Y + 7))
        points.Add(New Point(tctcPoints(0).X + 30F / ratio, tctcPoints(0).Y + 7))
        points.Add(New Point(tctcPoints(0).X + 30F / ratio, tctcPoints(2).Y))
        points.Add(tctcPoints(2))
        g.DrawLines(If(_lengths(dxMk) = 0, zeroPen, thickGasPen), points.ToArray)

        dxMk = GlobalModule.DxInnerMark.TCTC5_Br2_to_Br4_Gas
        points.Clear()
        points.Add(New Point(tctcPoints(1).X, tctcPoints(1).Y + 7))
        points.Add(New Point(tctcPoints(1).X + 70F / ratio, tctcPoints(1).Y + 7))
        points.Add(New Point(tctcPoints(1).X + 70F / ratio, tctcPoints(3).Y))
        points.Add(tctcPoints(3))
        g.DrawLines(If(_lengths(dxMk) = 0, zeroPen, thickGasPen), points.ToArray)

        dxMk = GlobalModule.DxInnerMark.TCTC5_Br1_to_Br2_Liq
        points.Clear()
        ' The liquid junction-to-junction runs repeat the gas paths on the lower trunk. The extra
        ' -1 nudges these narrower lines onto the same port positions.
        points.Add(New Point(tctcPoints(0).X, tctcPoints(0).Y + tubeLenTCTCliq - 7))
        points.Add(New Point(tctcPoints(1).X, tctcPoints(1).Y + tubeLenTCTCliq))
        g.DrawLines(If(_lengths(dxMk) = 0, zeroPenNarrow, thickLiqPenNarrow), points.ToArray)

        dxMk = GlobalModule.DxInnerMark.TCTC5_Br1_to_Br3_Liq
        points.Clear()
        points.Add(New Point(tctcPoints(0).X, tctcPoints(0).Y + tubeLenTCTCliq + 7 - 1))
        points.Add(New Point(tctcPoints(0).X + 20F / ratio, tctcPoints(0).Y + tubeLenTCTCliq + 7 - 1))
        points.Add(New Point(tctcPoints(0).X + 20F / ratio, tctcPoints(2).Y + tubeLenTCTCliq))
        points.Add(New Point(tctcPoints(2).X, tctcPoints(2).Y + tubeLenTCTCliq))
        g.DrawLines(If(_lengths(dxMk) = 0, zeroPenNarrow, thickLiqPenNarrow), points.ToArray)

        dxMk = GlobalModule.DxInnerMark.TCTC5_Br2_to_Br4_Liq
        points.Clear()
        points.Add(New Point(tctcPoints(1).X, tctcPoints(1).Y + tubeLenTCTCliq + 7 - 1))
        points.Add(New Point(tctcPoints(1).X + 60F / ratio, tctcPoints(1).Y + tubeLenTCTCliq + 7 - 1))
        points.Add(New Point(tctcPoints(1).X + 60F / ratio, tctcPoints(3).Y + tubeLenTCTCliq))
        points.Add(New Point(tctcPoints(3).X, tctcPoints(3).Y + tubeLenTCTCliq))
        g.DrawLines(If(_lengths(dxMk) = 0, zeroPenNarrow, thickLiqPenNarrow), points.ToArray)

        gridLocation = _dataGrid.Location
        ' The first coil image is centred on the same column centre as the AHU box, and each later
        ' coil is one column width further right (see the loop below).
        Dim airHandlerHairPinX As Integer = (gridLocation.X + _colmunWidth + _colmunWidth \ 2) / ratio - _Dxwidth \ 2
        Dim airHandlerHairPinY As Integer = _pictBox.Bottom / ratio - 115F

        Dim airHandlerStartPoint(dxValveCount - 1) As Point

        'ここからTCTC幹線から分枝する部分　厄介な処理なのだ…
        For i As Integer = 0 To dxValveCount - 1
            airHandlerStartPoint(i) = New Point(airHandlerHairPinX + _colmunWidth / ratio * i, airHandlerHairPinY)
            Dim bp As Point = tctcPoints(Abs(dxValves(i)))
            ' The sign of dxValves(i) only moves the start point onto the upper or lower port of
            ' its junction.
            bp.Y += 7 * If(dxValves(i) < 0, -1, 1)

            ' This is the top reducer point: the gas branch bends down to it, dxWireInt above the
            ' AHU box, with a small extra X offset from the coil centre line.
            Dim donimoRedu As Point = New Point(airHandlerStartPoint(i).X + _Dxwidth \ 2 + 12 + 5F / ratio, procLoc.Y - dxWireInt)
            Select Case i
                Case 0
                    dxMk = DxInnerMark.TCTC5_Br3_to_AHU1_Gas
                Case 1
                    dxMk = DxInnerMark.TCTC5_Br3_to_AHU2_Gas
                Case 2
                    dxMk = DxInnerMark.TCTC5_Br4_to_AHU3_Gas
                Case 3
                    dxMk = DxInnerMark.TCTC5_Br4_to_AHU4_Gas
                Case 4
                    dxMk = DxInnerMark.TCTC5_Br2_to_AHU5_Gas
            End Select
            points.Clear()
            points.Add(bp)
            points.Add(New Point(donimoRedu.X, bp.Y))
            points.Add(donimoRedu)
            ' Each gas branch runs horizontally from its junction port to the reducer's X, then
            ' vertically down to the reducer.
            g.DrawLines(If(_lengths(dxMk) = 0, zeroPen, thickGasPen), points.ToArray)

            '下に降ろす
            points.Clear()
            points.Add(donimoRedu)
            points.Add(New Point(donimoRedu.X, procLoc.Y))
            ' The short drop from the reducer into the box always uses the full gas pen, whatever
            ' the run's length.
            g.DrawLines(thickGasPen, points.ToArray)

            ' The reducer bitmap is drawn 13×24 and centred on the point, so it covers the joint
            ' between the two segments.
            g.DrawImage(gasReducerImage, donimoRedu.X - 6, donimoRedu.Y - 12, 13, 24)

            ' The lower point sits dxWireInt below the box, 5/ratio left of the upper reducer's X.
            donimoRedu = New Point(airHandlerStartPoint(i).X + _Dxwidth \ 2 + 12, procLoc.Y + procSize.Height + dxWireInt)
            points.Clear()
            points.Add(New Point(donimoRedu.X, procLoc.Y + procSize.Height))
            points.Add(donimoRedu)
            g.DrawLines(thickGasPen, points.ToArray)

            'DXコイル下の液管配管
            Select Case i
                Case 0
                    dxMk = DxInnerMark.TCTC5_Dx1_to_AHU1_Liq
                Case 1
                    dxMk = DxInnerMark.TCTC5_Dx2_to_AHU2_Liq
                Case 2
                    dxMk = DxInnerMark.TCTC5_Dx3_to_AHU3_Liq
                Case 3
                    dxMk = DxInnerMark.TCTC5_Dx4_to_AHU4_Liq
                Case 4
                    dxMk = DxInnerMark.TCTC5_Dx5_to_AHU5_Liq
            End Select
            points.Clear()
            points.Add(donimoRedu)
            points.Add(New Point(donimoRedu.X, airHandlerStartPoint(i).Y + 55))
            ' This liquid run goes from below the box down to 55 units into the coil image, which
            ' is also where the second loop ends each coil's other liquid inlet.
            g.DrawLines(If(_lengths(dxMk) = 0, zeroPenNarrow, thickLiqPenNarrow), points.ToArray)

            g.DrawImage(liqReducerImage, donimoRedu.X - 6, donimoRedu.Y - 12, 13, 24)

        Next
        ' The box is drawn after the loop, so its fill and outline sit on top of the segment ends
        ' that meet its edges.
        g.FillRectangle(Brushes.AliceBlue, procBox)
        g.DrawRectangle(thin, procBox)

        g.DrawString("AHU", _dxFont, thin.Brush, procBox, centerStringFormat)


        '2020/06/9 プロセスボックスに横線で繋ぐ
        points.Clear()
        ' A thin horizontal line joins the small AHU image at the left to the box at its vertical
        ' middle.
        points.Add(New Point(brStartX + 120, procLoc.Y + procSize.Height \ 2))
        points.Add(New Point(procLoc.X, procLoc.Y + procSize.Height \ 2))
        g.DrawLines(thin, points.ToArray)

        'TCTCの右に空調機イメージを表示
        Dim smallAHUImagePt As New Point(brStartX, procLoc.Y)
        DrawSmallAHUImage(smallAHUImagePt, g, thin)

        ' The second pass draws each junction-to-coil liquid run before the coil image, so the
        ' image is painted over the end of the line.
        For i As Integer = 0 To airHandlerStartPoint.Count - 1
            Dim bp As Point = tctcPoints(Abs(dxValves(i)))
            ' The liquid start adds the trunk offset to the same port rule. For example, coil 4
            ' has -1, so it starts at tctcPoints(1).Y + tubeLenTCTCliq - 7, and then one unit
            ' higher.
            bp.Y += tubeLenTCTCliq + (7 * If(dxValves(i) < 0, -1, 1))
            ' The inlet is 12 units left of the coil centre, while the lower reducer is 12 units
            ' right of it, so the two liquid lines reach the coil side by side.
            Dim donimInPt As New Point(airHandlerStartPoint(i).X + _Dxwidth \ 2 - 12, airHandlerStartPoint(i).Y + 55)
            Select Case i
                Case 0
                    dxMk = DxInnerMark.TCTC5_Br3_to_Dx1_Liq
                Case 1
                    dxMk = DxInnerMark.TCTC5_Br3_to_Dx2_Liq
                Case 2
                    dxMk = DxInnerMark.TCTC5_Br4_to_Dx3_Liq
                Case 3
                    dxMk = DxInnerMark.TCTC5_Br4_to_Dx4_Liq
                Case 4
                    dxMk = DxInnerMark.TCTC5_Br2_to_Dx5_Liq
            End Select
            points.Clear()
            points.Add(New Point(bp.X, bp.Y - 1))
            points.Add(New Point(donimInPt.X, bp.Y - 1))
            points.Add(donimInPt)
            g.DrawLines(If(_lengths(dxMk) = 0, zeroPenNarrow, thickLiqPenNarrow), points.ToArray)

            '空調機前をHairPinする
            g.DrawImage(dxImg, airHandlerStartPoint(i).X, airHandlerStartPoint(i).Y, _Dxwidth, 110)

            Dim dxText As String = "DX" & (i + 1).ToString
            ' The "DX n" label is placed 35/ratio units left of the coil image's top-left corner.
            Dim dxTextPoint As New Point(airHandlerStartPoint(i).X - 35F / ratio, airHandlerStartPoint(i).Y)
            g.DrawString(dxText, _dxFontDx, System.Drawing.Brushes.Black, dxTextPoint)

        Next

        ' The fitting images are drawn after all runs at each junction, on both trunks, so they
        ' hide the line ends meeting there.
        For Each p As Point In tctcPoints
            g.DrawImage(gasImage, p.X - 12, p.Y - 11, 24, 22)
            g.DrawImage(gasImage, p.X - 12, p.Y - 11 + tubeLenTCTCliq, 24, 22)
        Next

        'TCTC幹線に支線名を表記
        'TCTC構成に応じて幹線位置が変わるので座標位置等を決める初めのタイミングでないと錯そうしている時の位置と微妙にずれている。　2020/11/4
        If _document.Properties.ShowBranchName Then
            ' Branch names are assigned to junctions in order. Each branch group's model name is
            ' repeated once per counted branch. An id missing from FixedDatas.Branches is skipped
            ' without using up a junction, and labels stop once all junctions are named.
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
                            ' Only the first junction's label is centred; the others start at the
                            ' junction's X so they extend to the right.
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
        'TubeButtonセット
        For i As Integer = 0 To airHandlerStartPoint.Count - 1
            ' Each coil gets up to three buttons: j=0 for its gas branch, j=1 for the
            ' junction-to-coil liquid run, and j=2 for the liquid run below the box. Each is
            ' placed relative to the coil image's top-left corner.
            For j As Integer = 0 To 2
                Dim pp As Point
                Dim align As StringAlignment
                dxMk = DxInnerMark.none

                If j = 0 Then
                    Select Case i
                        Case 0
                            dxMk = DxInnerMark.TCTC5_Br3_to_AHU1_Gas
                        Case 1
                            dxMk = DxInnerMark.TCTC5_Br3_to_AHU2_Gas
                        Case 2
                            dxMk = DxInnerMark.TCTC5_Br4_to_AHU3_Gas
                        Case 3
                            dxMk = DxInnerMark.TCTC5_Br4_to_AHU4_Gas
                        Case 4
                            dxMk = DxInnerMark.TCTC5_Br2_to_AHU5_Gas
                    End Select
                    pp = New Point(airHandlerStartPoint(i).X + 49F / ratio, airHandlerStartPoint(i).Y - 140F / ratio)
                    align = StringAlignment.Near
                ElseIf j = 1 Then
                    Select Case i
                        Case 0
                            dxMk = DxInnerMark.TCTC5_Br3_to_Dx1_Liq
                        Case 1
                            dxMk = DxInnerMark.TCTC5_Br3_to_Dx2_Liq
                        Case 2
                            dxMk = DxInnerMark.TCTC5_Br4_to_Dx3_Liq
                        Case 3
                            dxMk = DxInnerMark.TCTC5_Br4_to_Dx4_Liq
                        Case 4
                            dxMk = DxInnerMark.TCTC5_Br2_to_Dx5_Liq
                    End Select

                    '冷媒管
                    pp = New Point(airHandlerStartPoint(i).X - 5F / ratio, airHandlerStartPoint(i).Y - 105F / ratio)
                    align = StringAlignment.Far
                ElseIf j = 2 Then
                    Select Case i
                        Case 0
                            dxMk = DxInnerMark.TCTC5_Dx1_to_AHU1_Liq
                        Case 1
                            dxMk = DxInnerMark.TCTC5_Dx2_to_AHU2_Liq
                        Case 2
                            dxMk = DxInnerMark.TCTC5_Dx3_to_AHU3_Liq
                        Case 3
                            dxMk = DxInnerMark.TCTC5_Dx4_to_AHU4_Liq
                        Case 4
                            dxMk = DxInnerMark.TCTC5_Dx5_to_AHU5_Liq
                    End Select
                    pp = New Point(airHandlerStartPoint(i).X + 44F / ratio, airHandlerStartPoint(i).Y - 20F / ratio)
                    align = StringAlignment.Near
                End If
                ' The mark is reset to none on each pass, so no button is set unless a case above
                ' assigned a mark.
                If dxMk <> DxInnerMark.none Then

                    SetTubeButton(g, dxMk, pp, align)
                End If
            Next
        Next
        'TCTC幹線用　3種類の中から必要なTubebuttonをセットする
        For i As Integer = 0 To tctcPoints.Count - 1
            ' The trunk junction with index 0 has no case here, so it gets no button; its incoming
            ' runs are the trunks themselves.
            For j As Integer = 0 To 1
                Dim location As System.Drawing.Point
                Dim center As StringAlignment = StringAlignment.Center
                ' Junction 1 keeps centred buttons. Junctions 2 and 3 align gas buttons Near and
                ' liquid buttons Far, which keeps them away from the vertical runs drawn beside
                ' them.
                If i > 1 Then center = If(j = 0, StringAlignment.Near, StringAlignment.Far)
                Dim pointDxMark As DxInnerMark = DxInnerMark.none
                If j = 0 Then
                    Select Case i
                        Case 1
                            pointDxMark = DxInnerMark.TCTC5_Br1_to_Br2_Gas
                            ' The button's own height is subtracted so it sits just above the
                            ' Br1-to-Br2 line instead of over it.
                            location = New Point(tctcPoints(i).X - 40F / ratio, tctcPoints(i).Y - _tubeButtons(pointDxMark).Height - 1 / ratio)
                        Case 2
                            pointDxMark = DxInnerMark.TCTC5_Br1_to_Br3_Gas
                            location = New Point(tctcPoints(i).X - 16F / ratio, tctcPoints(i).Y - 50F / ratio)
                        Case 3
                            pointDxMark = DxInnerMark.TCTC5_Br2_to_Br4_Gas
                            location = New Point(tctcPoints(i).X - 26F / ratio, tctcPoints(i).Y - 50F / ratio)
                    End Select
                ElseIf j = 1 Then
                    Select Case i
                        Case 1
                            pointDxMark = DxInnerMark.TCTC5_Br1_to_Br2_Liq
                            location = New Point(tctcPoints(i).X - 40F / ratio, tctcPoints(i).Y + tubeLenTCTCliq - _tubeButtons(pointDxMark).Height)
                        Case 2
                            pointDxMark = DxInnerMark.TCTC5_Br1_to_Br3_Liq
                            location = New Point(tctcPoints(i).X - 51F / ratio, tctcPoints(i).Y + tubeLenTCTCliq - 60F / ratio)
                        Case 3
                            pointDxMark = DxInnerMark.TCTC5_Br2_to_Br4_Liq
                            location = New Point(tctcPoints(i).X - 61F / ratio, tctcPoints(i).Y + tubeLenTCTCliq - 60F / ratio)
                    End Select
                End If
                If pointDxMark <> DxInnerMark.none Then
                    SetTubeButton(g, pointDxMark, location, center)
                End If
            Next
        Next

        ' Only the objects created in this method, including the two reducer bitmaps, are disposed
        ' here; the images obtained from ImageManager are not disposed here.
        zeroPen.Dispose()
        thickGasPen.Dispose()
        zeroPenNarrow.Dispose()
        thickLiqPenNarrow.Dispose()
        thin.Dispose()
        centerStringFormat.Dispose()
        leftStringFormat.Dispose()
        liqReducerImage.Dispose()
        gasReducerImage.Dispose()

        ' The transform is restored before the saved matrix is disposed, so later drawing on g is
        ' not affected by this method's DPI scaling.
        g.Transform = oldm
        oldm.Dispose()

    End Sub

End Class
