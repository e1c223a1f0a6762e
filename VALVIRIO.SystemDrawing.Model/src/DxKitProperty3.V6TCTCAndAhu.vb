' Paints the six-DX TC-TC piping diagram onto a Graphics in a DPI-scaled coordinate space and
' positions the tube buttons for each segment over it. picLoadV6TCTC lays out five branch points
' and six DX units lined up with the data grid's columns. It draws gas and liquid runs between the
' branches, the DX units and a shared AHU box, then calls SetTubeButton for each segment. That
' call moves the segment's button and draws its length and diameter text beside it. Tube button
' tags are cleared at the start of each pass and set again only for buttons placed during it,
' while DrawSmallAHUImage and DrawAHUImage draw an AHU picture in a framed box with an "AHU"
' caption at its bottom-right corner.
Imports System.Drawing.Drawing2D

Partial Public Class DxKitProperty3
    Inherits System.Windows.Forms.Form

#Region " 描画処理 TC TC6 "

    ''' <summary>
    ''' The transform is scaled by dx = DpiX/96, so plain numbers grow with DPI while a value
    ''' written as n/dx ends up as n device pixels. For example, at 120 DPI dx = 1.25 and brWid =
    ''' CInt(80/1.25) = 64, which is drawn 80 pixels wide. Control positions from the grid and
    ''' picture box are divided by dx so they land on the same screen spot after scaling. Runs are
    ''' drawn first, then the AHU, DX and branch images over their ends, and the buttons are placed
    ''' last.
    ''' </summary>
    Private Sub picLoadV6TCTC(ByVal g As Graphics)

        '座標系を一時保存
        Dim dx As Single = CSng(g.DpiX / 96.0)
        ' Graphics.Transform returns a copy of the current matrix; it is written back and disposed
        ' at the end so the caller's coordinate system is left as it was.
        Dim a As Matrix = g.Transform()
        Dim _lines As New List(Of PointF)

        '座標の拡大設定   
        g.ScaleTransform(dx, dx)

        g.Clear(Color.White)

        '引き出し線など、色々描画
        g.SmoothingMode = SmoothingMode.None
        ' Every length-dependent segment uses a Bk pen when its entry in _lengths is zero and the
        ' coloured pen otherwise; gas pens are 4 wide and liquid pens 3.
        Dim penGasBk As New Pen(DrawConst.ColorZero, 4) : penGasBk.DashStyle = Drawing2D.DashStyle.Solid
        Dim penGas As New Pen(DrawConst.ColorGas, 4) : penGas.DashStyle = Drawing2D.DashStyle.Solid
        Dim penLiqBk As New Pen(DrawConst.ColorZero, 3) : penLiqBk.DashStyle = Drawing2D.DashStyle.Solid
        Dim penLiq As New Pen(DrawConst.ColorLiq, 3) : penLiq.DashStyle = Drawing2D.DashStyle.Solid
        Dim penBlack As New Pen(DrawConst.ColorGas, 1)

        Dim strFmtCenter As New StringFormat()
        strFmtCenter.Alignment = StringAlignment.Center
        strFmtCenter.LineAlignment = StringAlignment.Center

        Dim strFmtLeft As New StringFormat()
        strFmtLeft.Alignment = StringAlignment.Near
        strFmtLeft.LineAlignment = StringAlignment.Center

        ' いったんチューブの編集ボタンのタグをすべて消す (表示は pictureBox_Paint で決まる).
        For Each ctrl As Button In _tubeButtons.Values
            ctrl.Tag = Nothing
        Next

        Dim brWid As Integer = CInt(80 / dx)
        Dim brHei As Integer = CInt(25 / dx)
        Dim imageBranchR As Image = Me._document.ImageManager.GetImage("branch_Right_Dx")
        ' Both reducer images are disposed at the end of this method; the left one is mirrored
        ' horizontally for the liquid reducers below the AHU.
        Dim imageReductingR As Image = My.Resources.Reducer
        Dim imageReductingL As Image = My.Resources.Reducer
        imageReductingL.RotateFlip(RotateFlipType.RotateNoneFlipX)

        'DX
        Dim img As Image = Me._document.ImageManager.GetImage(Me._dxKit.Master(False).ImageName)
        ' branchSpan is the DX image's width when drawn 110 high at its own aspect ratio, so a
        ' 220×110 image gives 220; it sets the DX image width, the x of the first branch and the
        ' centring of each DX on its column.
        Dim branchSpan As Integer = CInt(img.Width / img.Height * 110)
        Dim brY As Integer
        Dim brChx As Integer
        Dim brDy As Integer
        Dim dxY As Integer

#Region "------------------------ maruti -------------------------"
        'ＤＸ引き出し線

        brChx = 20
        ' The incoming gas line sits at brY and the liquid line brHei below it; at dx = 1, brY =
        ' 55 and the liquid line is at 80.
        brY = CInt(70 - 15 / dx)

        brDy = CInt(9 / dx)

        _lines.Clear()
        _lines.Add(New Point(brChx, brY))
        _lines.Add(New Point(brChx + brWid, brY))
        g.DrawLines(penGas, _lines.ToArray)

        _lines.Clear()
        _lines.Add(New Point(brChx, brY + brHei))
        _lines.Add(New Point(brChx + brWid, brY + brHei))
        g.DrawLines(penLiq, _lines.ToArray)

        ' Diameter labels start at x = 20, brDy above each incoming line; without _inTube, a
        ' single localized text is drawn at the liquid label position instead.
        Dim white As Point = New Point(20, CInt(brY - brDy))
        Dim white2 As Point = New Point(20, CInt(brY + brHei - brDy))


        If _inTube IsNot Nothing Then

            Dim diaG As String = FixedDatas.GetPipeDiameterText(Me._document, _inTube.GetPipeSize().Gaz, False)
            Dim diaL As String = FixedDatas.GetPipeDiameterText(Me._document, _inTube.GetPipeSize().Liquid, False)


            g.DrawString(diaG, _dxFont, Brushes.Black, white, strFmtLeft)
            g.DrawString(diaL, _dxFont, Brushes.Black, white2, strFmtLeft)
        Else
            Dim w As String = Me._languageUty.GetString("DO001O0023")
            g.DrawString(w, _dxFont, Brushes.Black, white2, strFmtLeft)
        End If

        Dim dxCount As Integer = Me._dxKit.GetDxValveCount()
        ' pts has dxCount-1 entries, but indices 0 to 4 are set below and digarr writes index 5,
        ' so a dxCount below 6 throws IndexOutOfRangeException. pts(0) (Br1) is where the incoming
        ' pair ends, pts(1) and pts(2) step right and slightly up along the top row, and pts(3)
        ' and pts(4) sit 90/dx lower.
        Dim pts(dxCount - 2) As Point

        '枝管
        pts(0) = New Point(branchSpan + brChx, brY)

        pts(1) = New Point(branchSpan + brChx + CInt(200 / dx), brY - CInt(5 / dx) - 2)
        pts(2) = New Point(branchSpan + brChx + CInt(500 / dx), brY - CInt(5 / dx) * 2 - 4)

        pts(3) = New Point(branchSpan + brChx + CInt(50 / dx), brY + 90 / dx)
        pts(4) = New Point(branchSpan + brChx + CInt(300 / dx), brY + 90 / dx)


        'AHU
        Dim digWide As Single = 5 / dx
        ' digarr maps each DX index to the branch it leaves: the absolute value indexes pts and
        ' the sign picks the tap, +7 below the branch centre or -7 above. For example, DX2 (index
        ' 1) uses -3, so its gas run starts 7 above pts(3), which is Br4.
        Dim digarr(dxCount - 1) As Integer
        digarr(0) = 3
        digarr(1) = -3
        digarr(2) = 4
        digarr(3) = -4
        digarr(4) = 2
        digarr(5) = -2

        Dim padSize As Single = 15 / dx
        ' The AHU box starts near the centre of the grid's second column, nudged right by digWide
        ' + 12 and left by padSize, and sits 200 units above the picture box bottom. Its width is
        ' dxCount-1 column widths plus padSize on each side, so every DX gas drop falls inside it,
        ' with the first and last drops padSize from its ends.
        Dim ltPtAHU As New Point(((Me._dataGrid.Location.X + Me._colmunWidth) + Me._colmunWidth \ 2) / dx + digWide + 12 - padSize, _pictBox.Bottom / dx - 200)
        Dim szAHU As New Size((Me._colmunWidth / dx) * (dxCount - 1) + (padSize * 2), 20 / dx)
        Dim rcAHU As New Rectangle(ltPtAHU, szAHU)
        dxY = CInt(20 / dx)


#Region "------------------------"
        '３－１ DX

        '枝管からAHU

        Dim dxPos As DxInnerMark
        dxPos = DxInnerMark.TCTC6_Br1_to_Br2_Gas
        ' Branch-to-branch gas runs leave 7 above or below the branch centre, matching the
        ' branch's two taps; the liquid runs repeat this pattern brHei lower.
        _lines.Clear()
        _lines.Add(New Point(pts(0).X, pts(0).Y - 7))
        _lines.Add(New Point(pts(1).X, pts(1).Y - 7))
        g.DrawLines(If(_lengths(dxPos) = 0, penGasBk, penGas), _lines.ToArray)

        dxPos = DxInnerMark.TCTC6_Br2_to_Br3_Gas
        _lines.Clear()
        _lines.Add(New Point(pts(1).X, pts(1).Y - 7))
        _lines.Add(New Point(pts(2).X, pts(2).Y - 7))
        g.DrawLines(If(_lengths(dxPos) = 0, penGasBk, penGas), _lines.ToArray)


        ' Br1 to Br4 leaves the lower tap of Br1, jogs 30/dx right, drops to the Br4 row and runs
        ' across to it; Br2 to Br5 follows the same shape with a 70/dx jog.
        dxPos = DxInnerMark.TCTC6_Br1_to_Br4_Gas
        _lines.Clear()
        _lines.Add(New Point(pts(0).X, pts(0).Y + 7))
        _lines.Add(New Point(pts(0).X + 30 / dx, pts(0).Y + 7))
        _lines.Add(New Point(pts(0).X + 30 / dx, pts(3).Y))
        _lines.Add(New Point(pts(3).X, pts(3).Y))
        g.DrawLines(If(_lengths(dxPos) = 0, penGasBk, penGas), _lines.ToArray)

        dxPos = DxInnerMark.TCTC6_Br2_to_Br5_Gas
        _lines.Clear()
        _lines.Add(New Point(pts(1).X, pts(1).Y + 7))
        _lines.Add(New Point(pts(1).X + 70 / dx, pts(1).Y + 7))
        _lines.Add(New Point(pts(1).X + 70 / dx, pts(4).Y))
        _lines.Add(New Point(pts(4).X, pts(4).Y))
        g.DrawLines(If(_lengths(dxPos) = 0, penGasBk, penGas), _lines.ToArray)


        ' Liquid runs start 7 above the source branch's liquid line and end on the target branch's
        ' liquid line, brHei below its centre.
        dxPos = DxInnerMark.TCTC6_Br1_to_Br2_Liq
        _lines.Clear()
        _lines.Add(New Point(pts(0).X, pts(0).Y + brHei - 7))
        _lines.Add(New Point(pts(1).X, pts(1).Y + brHei))
        g.DrawLines(If(_lengths(dxPos) = 0, penLiqBk, penLiq), _lines.ToArray)


        dxPos = DxInnerMark.TCTC6_Br2_to_Br3_Liq
        _lines.Clear()
        _lines.Add(New Point(pts(1).X, pts(1).Y + brHei - 7))
        _lines.Add(New Point(pts(2).X, pts(2).Y + brHei))
        g.DrawLines(If(_lengths(dxPos) = 0, penLiqBk, penLiq), _lines.ToArray)

        dxPos = DxInnerMark.TCTC6_Br1_to_Br4_Liq
        _lines.Clear()
        _lines.Add(New Point(pts(0).X, pts(0).Y + brHei + 7 - 1))
        _lines.Add(New Point(pts(0).X + 20 / dx, pts(0).Y + brHei + 7 - 1))
        _lines.Add(New Point(pts(0).X + 20 / dx, pts(3).Y + brHei))
        _lines.Add(New Point(pts(3).X, pts(3).Y + brHei))
        g.DrawLines(If(_lengths(dxPos) = 0, penLiqBk, penLiq), _lines.ToArray)


        dxPos = DxInnerMark.TCTC6_Br2_to_Br5_Liq
        _lines.Clear()
        _lines.Add(New Point(pts(1).X, pts(1).Y + brHei + 7 - 1))
        _lines.Add(New Point(pts(1).X + 60 / dx, pts(1).Y + brHei + 7 - 1))
        _lines.Add(New Point(pts(1).X + 60 / dx, pts(4).Y + brHei))
        _lines.Add(New Point(pts(4).X, pts(4).Y + brHei))
        g.DrawLines(If(_lengths(dxPos) = 0, penLiqBk, penLiq), _lines.ToArray)

        'AHUからDX

        Dim startX As Integer = ((Me._dataGrid.Location.X + Me._colmunWidth) + Me._colmunWidth \ 2)
        Dim ahuX As Integer = CInt(startX / dx - branchSpan / 2)
        Dim ahuY As Integer = CInt(_pictBox.Bottom / dx - 115)    '115 (100 + 倍率)

        Dim refPt(dxCount - 1) As Point
        For dNo As Integer = 0 To dxCount - 1

            refPt(dNo) = New Point(CInt(ahuX + (Me._colmunWidth / dx) * dNo), ahuY)
            ' Point is a structure, so shifting this local copy's Y to the tap side leaves pts
            ' unchanged.
            Dim posdxtop As Point = pts(Math.Abs(digarr(dNo)))
            posdxtop.Y = posdxtop.Y + 7 * (If(digarr(dNo) < 0, -1, 1))

            ' pt1 is the gas reducer, dxY above the AHU top; the gas run goes horizontally from
            ' the branch tap to this column and then down to it.
            Dim pt1 As Point = New Point(refPt(dNo).X + branchSpan \ 2 + 12 + 5 / dx, ltPtAHU.Y - dxY)

            Select Case dNo
                Case 0
                    dxPos = DxInnerMark.TCTC6_Br4_to_AHU1_Gas
                Case 1
                    dxPos = DxInnerMark.TCTC6_Br4_to_AHU2_Gas
                Case 2
                    dxPos = DxInnerMark.TCTC6_Br5_to_AHU3_Gas
                Case 3
                    dxPos = DxInnerMark.TCTC6_Br5_to_AHU4_Gas
                Case 4
                    dxPos = DxInnerMark.TCTC6_Br3_to_AHU5_Gas
                Case 5
                    dxPos = DxInnerMark.TCTC6_Br3_to_AHU6_Gas
            End Select

            _lines.Clear()
            _lines.Add(posdxtop)
            _lines.Add(New Point(pt1.X, posdxtop.Y))
            _lines.Add(pt1)
            g.DrawLines(If(_lengths(dxPos) = 0, penGasBk, penGas), _lines.ToArray)

            '縦
            _lines.Clear()
            _lines.Add(pt1)
            _lines.Add(New Point(pt1.X, ltPtAHU.Y))
            ' The stub from the reducer into the AHU always uses penGas, whatever the segment's
            ' length.
            g.DrawLines(penGas, _lines.ToArray)

            g.DrawImage(imageReductingR, pt1.X - 6, pt1.Y - 12, 13, 24)


            ' Below the AHU, the liquid reducer sits dxY under the box and 5/dx left of the gas
            ' drop. The liquid run then continues down to refPt.Y + 55, the vertical middle of the
            ' 110-high DX image.
            pt1 = New Point(refPt(dNo).X + branchSpan \ 2 + 12, ltPtAHU.Y + szAHU.Height + dxY)

            '縦
            _lines.Clear()
            _lines.Add(New Point(pt1.X, ltPtAHU.Y + szAHU.Height))
            _lines.Add(pt1)
            g.DrawLines(penGas, _lines.ToArray)

            Select Case dNo
                Case 0
                    dxPos = DxInnerMark.TCTC6_Dx1_to_AHU1_Liq
                Case 1
                    dxPos = DxInnerMark.TCTC6_Dx2_to_AHU2_Liq
                Case 2
                    dxPos = DxInnerMark.TCTC6_Dx3_to_AHU3_Liq
                Case 3
                    dxPos = DxInnerMark.TCTC6_Dx4_to_AHU4_Liq
                Case 4
                    dxPos = DxInnerMark.TCTC6_Dx5_to_AHU5_Liq
                Case 5
                    dxPos = DxInnerMark.TCTC6_Dx6_to_AHU6_Liq
            End Select

            _lines.Clear()
            _lines.Add(pt1)
            _lines.Add(New Point(pt1.X, refPt(dNo).Y + 55))
            g.DrawLines(If(_lengths(dxPos) = 0, penLiqBk, penLiq), _lines.ToArray)

            g.DrawImage(imageReductingL, pt1.X - 6, pt1.Y - 12, 13, 24)



        Next dNo




        '機器
        g.FillRectangle(Brushes.AliceBlue, rcAHU)
        ' The AHU box is painted after all the drops so it covers the line ends that reach its top
        ' and bottom edges.
        g.DrawRectangle(penBlack, rcAHU)
        g.DrawString("AHU", _dxFont, penBlack.Brush, rcAHU, strFmtCenter)

        '枝管連絡線
        _lines.Clear()
        ' This line joins the right edge of the 120-wide small AHU picture at brChx to the AHU
        ' box's left edge at mid-height.
        _lines.Add(New Point(brChx + 120, ltPtAHU.Y + szAHU.Height \ 2))
        _lines.Add(New Point(ltPtAHU.X, ltPtAHU.Y + szAHU.Height \ 2))
        g.DrawLines(penBlack, _lines.ToArray)

        ''３－３，４－３ DX

        Dim ahuPoint As New Point(brChx, ltPtAHU.Y)
        ' The small AHU picture sits at x = brChx with its top level with the AHU box top.
        Me.DrawSmallAHUImage(ahuPoint, g, penBlack)

        For dNo As Integer = 0 To refPt.Count - 1

            Dim posdxtop As Point = pts(Math.Abs(digarr(dNo)))
            ' Liquid taps use the same digarr side rule, shifted by brHei to the liquid row and
            ' then raised by 1.
            posdxtop.Y = posdxtop.Y + (brHei + 7 * (If(digarr(dNo) < 0, -1, 1)))
            ' Liquid from the branch enters the DX 12 left of its centre at mid-height, while the
            ' DX-to-AHU liquid leaves 12 right of it.
            Dim pt1 As Point = New Point(refPt(dNo).X + branchSpan \ 2 - 12, refPt(dNo).Y + 55)
            Select Case dNo
                Case 0
                    dxPos = DxInnerMark.TCTC6_Br4_to_Dx1_Liq
                Case 1
                    dxPos = DxInnerMark.TCTC6_Br4_to_Dx2_Liq
                Case 2
                    dxPos = DxInnerMark.TCTC6_Br5_to_Dx3_Liq
                Case 3
                    dxPos = DxInnerMark.TCTC6_Br5_to_Dx4_Liq
                Case 4
                    dxPos = DxInnerMark.TCTC6_Br3_to_Dx5_Liq
                Case 5
                    dxPos = DxInnerMark.TCTC6_Br3_to_Dx6_Liq
            End Select

            _lines.Clear()
            _lines.Add(New Point(posdxtop.X, posdxtop.Y - 1))
            _lines.Add(New Point(pt1.X, posdxtop.Y - 1))
            _lines.Add(pt1)
            g.DrawLines(If(_lengths(dxPos) = 0, penLiqBk, penLiq), _lines.ToArray)

            ' The DX image is drawn after the liquid run so it covers the run's end, and its DX1
            ' to DX6 label starts 35/dx to the left.
            g.DrawImage(img, refPt(dNo).X, refPt(dNo).Y, branchSpan, 110)
            Dim dxName As String = "DX" & (dNo + 1).ToString
            Dim ptDx As Point = New Point(CInt(refPt(dNo).X - 35 / dx), refPt(dNo).Y)
            g.DrawString(dxName, Me._dxFontDx, Brushes.Black, ptDx)
        Next dNo


        '２－１ 中継分岐器

        For Each pt As Point In pts
            ' Each branch point gets two branch images, one centred on the gas line and one brHei
            ' lower on the liquid line, both drawn over the run ends.
            g.DrawImage(imageBranchR, pt.X - 12, pt.Y - 11, 24, 22)
            g.DrawImage(imageBranchR, pt.X - 12, pt.Y - 11 + brHei, 24, 22)
        Next

        '枝管名
        If Me._document.Properties.ShowBranchName = True Then
            Dim v As Integer = 0
            For i As Integer = 0 To 4
                ' Names fill pts in order: each of the five branch kinds contributes BranchCount
                ' entries, and v advances only when a name is drawn. A key missing from
                ' FixedDatas.Branches therefore skips its entries, and names beyond pts.Count are
                ' dropped. For example, counts of 1 and 4 put kind 0's name on Br1 and kind 1's
                ' name on Br2 to Br5.
                Dim nend As Integer = Me._dxGetter.BranchCount(i, False)
                If nend > 0 Then
                    Dim bkey As Integer = Me._dxGetter.BranchKey(i, False)
                    For n As Integer = 1 To nend
                        If FixedDatas.Branches.Contains(bkey) Then
                            If v < pts.Count Then
                                Dim bName As String = FixedDatas.Branches(bkey).ModelName

                                Dim pt As Point = New Point(pts(v).X, pts(v).Y - 20)
                                ' The first name, above the junction with the incoming lines, is
                                ' centred, and the rest start at the branch x.
                                If v = 0 Then
                                    g.DrawString(bName, Me._dxFont, Brushes.Black, pt, strFmtCenter)
                                Else
                                    g.DrawString(bName, Me._dxFont, Brushes.Black, pt, strFmtLeft)
                                End If
                                v = v + 1
                            End If
                        End If
                    Next

                End If

            Next i

        End If

        'ボタンを表示配置
        For dNo As Integer = 0 To refPt.Count - 1
            ' For each DX, t = 0 places the button for the gas branch-to-AHU run, t = 1 the
            ' branch-to-DX liquid run and t = 2 the DX-to-AHU liquid run.
            For t As Integer = 0 To 2
                If t = 0 Then
                    Select Case dNo
                        Case 0
                            dxPos = DxInnerMark.TCTC6_Br4_to_AHU1_Gas
                        Case 1
                            dxPos = DxInnerMark.TCTC6_Br4_to_AHU2_Gas
                        Case 2
                            dxPos = DxInnerMark.TCTC6_Br5_to_AHU3_Gas
                        Case 3
                            dxPos = DxInnerMark.TCTC6_Br5_to_AHU4_Gas
                        Case 4
                            dxPos = DxInnerMark.TCTC6_Br3_to_AHU5_Gas
                        Case 5
                            dxPos = DxInnerMark.TCTC6_Br3_to_AHU6_Gas
                    End Select

                    ' The sixth DX's gas button goes up near the incoming lines at brY rather than
                    ' above its DX, with Center alignment, which SetTubeButton draws as
                    ' right-aligned text.
                    If dNo <> 5 Then
                        Dim pt As Point = New Point(CInt(refPt(dNo).X + 49 / dx), CInt(refPt(dNo).Y - 140 / dx))

                        Me.SetTubeButton(g, dxPos, pt, StringAlignment.Near)
                    Else
                        '５－２
                        Dim pt As Point = New Point(CInt(refPt(dNo).X + 35 / dx), CInt(brY - 21 - 21 / dx))
                        Me.SetTubeButton(g, dxPos, pt, StringAlignment.Center)
                    End If

                ElseIf t = 1 Then
                    Select Case dNo
                        Case 0
                            dxPos = DxInnerMark.TCTC6_Br4_to_Dx1_Liq
                        Case 1
                            dxPos = DxInnerMark.TCTC6_Br4_to_Dx2_Liq
                        Case 2
                            dxPos = DxInnerMark.TCTC6_Br5_to_Dx3_Liq
                        Case 3
                            dxPos = DxInnerMark.TCTC6_Br5_to_Dx4_Liq
                        Case 4
                            dxPos = DxInnerMark.TCTC6_Br3_to_Dx5_Liq
                        Case 5
                            dxPos = DxInnerMark.TCTC6_Br3_to_Dx6_Liq
                    End Select
                    Dim pt As Point = New Point(CInt(refPt(dNo).X - 5 / dx), CInt(refPt(dNo).Y - 105 / dx))
                    Me.SetTubeButton(g, dxPos, pt, StringAlignment.Far)

                ElseIf t = 2 Then
                    Select Case dNo
                        Case 0
                            dxPos = DxInnerMark.TCTC6_Dx1_to_AHU1_Liq
                        Case 1
                            dxPos = DxInnerMark.TCTC6_Dx2_to_AHU2_Liq
                        Case 2
                            dxPos = DxInnerMark.TCTC6_Dx3_to_AHU3_Liq
                        Case 3
                            dxPos = DxInnerMark.TCTC6_Dx4_to_AHU4_Liq
                        Case 4
                            dxPos = DxInnerMark.TCTC6_Dx5_to_AHU5_Liq
                        Case 5
                            dxPos = DxInnerMark.TCTC6_Dx6_to_AHU6_Liq
                    End Select
                    Dim pt As Point = New Point(CInt(refPt(dNo).X + 44 / dx), CInt(refPt(dNo).Y - 20 / dx))
                    Me.SetTubeButton(g, dxPos, pt, StringAlignment.Near)

                End If
            Next t
        Next dNo

        '枝管から枝管
        For dNo As Integer = 0 To pts.Count - 1
            For t As Integer = 0 To 1
                ' strFmtCenter.Alignment only carries the alignment handed to SetTubeButton. It is
                ' reset on every pass, so the lower-row branches (dNo 3 and 4) get Near for gas
                ' and Far for liquid while the top row gets Center.
                strFmtCenter.Alignment = StringAlignment.Center
                If dNo > 2 Then
                    If t = 0 Then
                        strFmtCenter.Alignment = StringAlignment.Near
                    Else
                        strFmtCenter.Alignment = StringAlignment.Far
                    End If
                End If
                Dim pt As Point
                ' Index 0 has no branch-to-branch run ending at it, so dxPos stays none and the
                ' unset pt is never passed on.
                dxPos = DxInnerMark.none
                If t = 0 Then
                    Select Case dNo
                        Case 1
                            dxPos = DxInnerMark.TCTC6_Br1_to_Br2_Gas
                            ' Top-row buttons are lifted by their own height so they sit just
                            ' above the run into the branch.
                            pt = New Point(CInt(pts(dNo).X - 40 / dx), CInt(pts(dNo).Y - Me._tubeButtons(dxPos).Height - 1 / dx))
                        Case 2
                            dxPos = DxInnerMark.TCTC6_Br2_to_Br3_Gas
                            pt = New Point(CInt(pts(dNo).X - 80 / dx), CInt(pts(dNo).Y - Me._tubeButtons(dxPos).Height - 1 / dx))
                        Case 3
                            dxPos = DxInnerMark.TCTC6_Br1_to_Br4_Gas
                            pt = New Point(CInt(pts(dNo).X - 16 / dx), CInt(pts(dNo).Y - 50 / dx))
                        Case 4
                            dxPos = DxInnerMark.TCTC6_Br2_to_Br5_Gas
                            pt = New Point(CInt(pts(dNo).X - 26 / dx), CInt(pts(dNo).Y - 50 / dx))
                    End Select
                ElseIf t = 1 Then
                    Select Case dNo
                        Case 1
                            dxPos = DxInnerMark.TCTC6_Br1_to_Br2_Liq
                            pt = New Point(CInt(pts(dNo).X - 40 / dx), CInt(pts(dNo).Y + brHei - Me._tubeButtons(dxPos).Height))
                        Case 2
                            dxPos = DxInnerMark.TCTC6_Br2_to_Br3_Liq
                            pt = New Point(CInt(pts(dNo).X - 80 / dx), CInt(pts(dNo).Y + brHei - Me._tubeButtons(dxPos).Height))
                        Case 3
                            dxPos = DxInnerMark.TCTC6_Br1_to_Br4_Liq
                            pt = New Point(CInt(pts(dNo).X - 51 / dx), CInt(pts(dNo).Y + brHei - 60 / dx))
                        Case 4
                            dxPos = DxInnerMark.TCTC6_Br2_to_Br5_Liq
                            pt = New Point(CInt(pts(dNo).X - 61 / dx), CInt(pts(dNo).Y + brHei - 60 / dx))
                    End Select
                End If
                If dxPos <> DxInnerMark.none Then
                    Me.SetTubeButton(g, dxPos, pt, strFmtCenter.Alignment)
                End If
            Next t
        Next dNo


#End Region


#End Region

        ' Restoring the saved matrix gives the caller back its coordinate system before the pens,
        ' formats and reducer images are disposed.
        g.Transform = a
        a.Dispose()
        penGasBk.Dispose()
        penGas.Dispose()
        penLiqBk.Dispose()
        penLiq.Dispose()
        penBlack.Dispose()
        strFmtCenter.Dispose()
        strFmtLeft.Dispose()
        imageReductingR.Dispose()
        imageReductingL.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the full-size AHU in a 240×160 box at (ahuX, 10). A custom image, used when
    ''' _ahuImageName is non-empty and _ahuImage is set, keeps its _ahuWidth×_ahuHeight size and is
    ''' centred on (ahuX + 120, 90), the box centre; otherwise the stock image is stretched over the
    ''' box.
    ''' </summary>
    Private Sub DrawAHUImage(ByVal ahuX As Integer, ByVal g As Graphics,
                             ByVal pen_GasBk As Pen, ByVal brushBlack As Brush)

        Dim ahuImage As Image = Nothing
        If Me._ahuImageName.Length > 0 AndAlso Me._ahuImage IsNot Nothing Then
            ahuImage = Me._ahuImage
            Dim locX As Integer = CInt(ahuX + 120.0 - Me._ahuWidth / 2)
            Dim locY As Integer = CInt(90.0 - Me._ahuHeight / 2)
            g.DrawImage(ahuImage, locX, locY, Me._ahuWidth, Me._ahuHeight)
        Else
            ahuImage = Me._document.ImageManager.GetImage("ahuimage2021")
            g.DrawImage(ahuImage, ahuX, 10, 240, 160)
        End If

        ' The frame is drawn after the picture, so it stays on top in both cases.
        g.DrawRectangle(pen_GasBk, New Rectangle(ahuX, 10, 240, 160))

        ' AHU文字を右下に配置する.
        Dim sz As SizeF = g.MeasureString("AHU", Me._ahuFont)
        ' Measuring the caption puts its bottom-right corner on the box corner: x = ahuX + 240 -
        ' width and y = 10 + 160 - height.
        Dim strX As Single = ahuX + 240 - sz.Width
        Dim strY As Single = 170 - sz.Height
        g.DrawString("AHU", Me._ahuFont, brushBlack, strX, strY)

    End Sub

    ''' <summary>
    ''' Does nothing when there is no button for pos. Otherwise it moves the button to btnPoint and
    ''' tags it with pos so it counts as placed in this pass. It then draws the pipe length (when
    ''' ShowPipeLength is set) and the diameter text around the button using _dxFont.
    ''' </summary>
    Private Sub SetTubeButton(ByVal g As Graphics, ByVal pos As DxInnerMark, ByVal btnPoint As Point, ByVal align As StringAlignment)

        If Me._tubeButtons.ContainsKey(pos) Then

            ' ボタンの左上座標をセット.
            Me._tubeButtons(pos).Location = btnPoint
            Me._tubeButtons(pos).Tag = pos

            Dim sf As New StringFormat
            sf.Alignment = align
            ' Center is drawn right-aligned, so with Center the length text ends at btnPoint.X.
            If align = StringAlignment.Center Then
                sf.Alignment = StringAlignment.Far
            End If
            sf.LineAlignment = StringAlignment.Center


            ' dx comes from the same Graphics as the caller's, so each 8/dx offset below equals 8
            ' device pixels under the caller's scaling.
            Dim dx As Single = CSng(g.DpiX / 96.0F)

            '管長セット.
            Dim s As String
            Dim p As Point
            ' 管長表示
            If Me._document.Properties.ShowPipeLength = True Then
                ' The stored length is in base units; the unit set converts it to the display unit
                ' and appends its unit text.
                s = Me._unitset.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, Me._lengths(pos), False, False)

                p = New Point(btnPoint.X,
                              CInt(btnPoint.Y + 8 / dx))
                If align = StringAlignment.Near Then
                    p.X = p.X + Me._tubeButtons(pos).Width
                End If


                g.DrawString(s, Me._dxFont, Brushes.Black, p, sf)

            End If

            '配管径セット.
            s = Me._dxKit.GetDxInnerTubeText(pos, Me._document, "", True)


            p = New Point(btnPoint.X,
                                     CInt(btnPoint.Y - 8 / dx))
            ' With Center, the diameter text moves 55/dx left and 16/dx down onto the length line
            ' at btnPoint.Y + 8/dx. With Far it ends at the button's right edge, and with Near it
            ' starts at btnPoint.X.
            If align = StringAlignment.Center Then
                p.X = CInt(p.X - 55 / dx)
                p.Y = CInt(p.Y + 16 / dx)
            ElseIf align = StringAlignment.Far Then
                p.X = p.X + Me._tubeButtons(pos).Width
            End If

            g.DrawString(s, Me._dxFont, Brushes.Black, p, sf)
            sf.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Half-size counterpart of DrawAHUImage that draws a 120×80 frame at ahuPoint. A custom image
    ''' is drawn at half its size (integer division) centred on (X + 60, Y + 40); for example,
    ''' 200×100 becomes 100×50 at offset (10, 15). Otherwise the stock image is stretched into the
    ''' frame, and the caption uses _smallAhuFont with the pen's brush.
    ''' </summary>
    Private Sub DrawSmallAHUImage(ahuPoint As Point, ByVal g As Graphics, ByVal ahuPen As Pen)

        Dim ahuImage As Image = Nothing

        Dim ahuImageSize As Size = New Size(Me._ahuWidth \ 2, Me._ahuHeight \ 2)

        If Me._ahuImageName.Length > 0 AndAlso Me._ahuImage IsNot Nothing Then
            ahuImage = Me._ahuImage

            Dim locX As Integer = CInt(ahuPoint.X + 60 - ahuImageSize.Width / 2)
            Dim locY As Integer = CInt(ahuPoint.Y + 40 - ahuImageSize.Height / 2)
            g.DrawImage(ahuImage, locX, locY, ahuImageSize.Width, ahuImageSize.Height)
        Else
            ahuImage = Me._document.ImageManager.GetImage("ahuimage2021")
            g.DrawImage(ahuImage, ahuPoint.X, ahuPoint.Y, 120, 80)
        End If

        g.DrawRectangle(ahuPen, New Rectangle(ahuPoint, New Size(120, 80)))


        Dim sz As SizeF = g.MeasureString("AHU", Me._smallAhuFont)
        Dim strX As Single = ahuPoint.X + 120 - sz.Width
        Dim strY As Single = ahuPoint.Y + 80 - sz.Height
        g.DrawString("AHU", Me._smallAhuFont, ahuPen.Brush, strX, strY)
    End Sub

#End Region

End Class
