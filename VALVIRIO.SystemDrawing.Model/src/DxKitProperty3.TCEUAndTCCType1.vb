' Draws piping schematics onto a Graphics surface for two kit layouts and builds a branch list for
' one of them. picLoadTCEU draws a stepped header with a branch kit per outlet, the vertical lines
' down to each root image, and branch-name, length and diameter labels. picLoadTCC_p1 draws an
' AHU, two reducers and a single inner line feeding the first outlet. Both methods scale drawing
' to 96-dpi units and restore the transform at the end. Both clear every _tubeButtons tag, then
' place and re-tag only the buttons whose lines they draw. Line colours come from the lengths
' stored in _lengths per DxInnerMark.
Imports MultiLanguageUtility
Imports System.Drawing.Drawing2D
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class DxKitProperty3
    Inherits System.Windows.Forms.Form



#Region "TCEUのための関数"
    ''' <summary>
    ''' Load処理
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub picLoadTCEU(ByVal g As Graphics)

        ' st1 is the top-left of each root image in the outlet loop; st2 anchors the header size
        ' text.
        Dim st1, st2 As Point
        st1 = New Point(0, 0)

        ' Example: DpiX 144 gives dpiRate 1.5. After ScaleTransform, coordinates are in 96-dpi
        ' units, so control positions read in pixels are divided by dpiRate and button locations
        ' written back are multiplied by it.
        Dim dpiRate As Single = g.DpiX / 96.0!
        ' The transform is kept here and restored at the end, so the scaling does not leak to
        ' later drawing on the same Graphics.
        Dim transMatrix As Matrix = g.Transform
        g.ScaleTransform(dpiRate, dpiRate)
        g.Clear(Color.White)
        g.SmoothingMode = SmoothingMode.None

        ' dxSt holds each outlet's gas-line X; indexes 0 to 5 match the highest outlet count (6)
        ' in the valveCounts table.
        Dim dxSt(0 To 5) As Integer
        ' valveSt collects one centre point per branch kit drawn; v counts them and later limits
        ' how many branch names are written.
        Dim valveSt(0 To 6) As Point
        Dim v As Integer = 0

        '配管の色と太さの管理
        Dim penZero As Pen = New Pen(DrawConst.ColorZero, 4)
        Dim penGas As Pen = New Pen(DrawConst.ColorGas, 4)
        Dim penLiq As Pen = New Pen(DrawConst.ColorLiq, 3)
        Dim pen3rd As Pen = New Pen(DrawConst.ColorLiq, 2)

        'インナー連結配管用の色管理
        Dim tubeBrushZERO As Brush = Brushes.Peru
        Dim tubeBrushGAS As Brush = Brushes.Black
        Dim tubeBrushLIQ As Brush = Brushes.DarkGray
        Dim tubeBrush3RD As Brush = Brushes.DarkGray

        'テキスト描画のための書式
        Dim sfCenter As New StringFormat
        sfCenter.Alignment = StringAlignment.Center
        sfCenter.LineAlignment = StringAlignment.Center

        Dim sfNear As New StringFormat
        sfNear.Alignment = StringAlignment.Near
        sfNear.LineAlignment = StringAlignment.Center

        Dim sfFar As New StringFormat
        sfFar.Alignment = StringAlignment.Far
        sfFar.LineAlignment = StringAlignment.Center

        'インナー配管ボタンのタグを一旦消す (表示は pictureBox_Paint で決まる)
        For Each btn As Button In _tubeButtons.Values
            btn.Tag = Nothing
        Next

        '描画イメージの作成
        Dim imgDxKit As Image = _document.ImageManager.GetImage("branch_Right_Dx")
        Dim imgFS As Image = _document.ImageManager.GetImage("singlefs_dxdetail")

        Dim imgRoot As Image
        imgRoot = _document.ImageManager.GetImage(_dxKit.Master(False).ImageName)

        ' The root image keeps its aspect ratio at a fixed height of 110: an image 220 wide and
        ' 110 high gives iRate 2 and imgWidth 220.
        Dim iRate As Double = CType(imgRoot.Width, Double) / CType(imgRoot.Height, Double)
        Dim imgWidth As Integer = CType(110 * iRate, Integer)

        ' pp and pp2 are the left X and top Y of the header strip; both are reused for each branch
        ' segment inside the loop.
        Dim pp As Integer = 20

        Dim pp2 As Integer = 70

        Dim rct As Rectangle

        'インナー連結配管の始点部分
        rct = New Rectangle(pp, pp2 + 80, 100, 2)
        If _is3pipe Then
            g.FillRectangle(tubeBrush3RD, rct)
        End If
        rct = New Rectangle(pp, pp2 + 40, 100, 3)
        g.FillRectangle(tubeBrushLIQ, rct)
        rct = New Rectangle(pp, pp2, 100, 4)
        g.FillRectangle(tubeBrushGAS, rct)

        '上配管の描画
        st2 = New Point(70, 62)
        If _inTube IsNot Nothing Then
            Dim tD As String = _inTube.GetTubingSizeMergedText(" / ")
            g.DrawString(tD, _dxFont, tubeBrushGAS, st2, sfCenter)
        Else
            Dim msg As String = _languageUty.GetString("DO001O0023")
            g.DrawString(msg, _dxFont, tubeBrushGAS, st2, sfCenter)
        End If

        '１２０・１５０型の流量選択弁は2つ載せる
        Dim valveCounts() As Integer = New Integer() {0, 0, 2, 3, 4, 5, 6}
        Dim stopBranchs() As Integer = New Integer() {0, 0, 0, 1, 2, 3, 4}
        Dim dxValveCount As Integer = _dxKit.GetDxValveCount
        Dim conntViewCount As Integer = valveCounts(dxValveCount)
        Dim stopBranch As Integer = stopBranchs(dxValveCount)

        ' vs1 makes the lower line ends 347 (324 + 23). vp1/vp2 locate the current branch kit;
        ' each outlet moves vp1 117 right and vp2 7 up, so the header steps upward.
        Dim vs1 As Integer = 23
        Dim vp1 As Integer = pp + 100
        Dim vp2 As Integer = pp2

        '中段配管ポイントを登録するためのコレクション初期化
        Dim currentTubeP As New List(Of PointF)

        ' gridRight turns the grid's first column edge into drawing units plus an 18 margin; root
        ' images sit with their top 115 units above the picture bottom.
        Dim p0 As Point = _dataGrid.Location
        Dim gridRight As Integer = (p0.X + _colmunWidth) / dpiRate + 18
        Dim picBottom As Integer = _pictBox.Bottom / dpiRate - 115
        Dim stx As Integer

        'まず親機分の描画をする
        For i As Integer = 0 To dxValveCount - 1
            st1.Y = picBottom
            ' Example at dpiRate 1: gridRight 200 and _colmunWidth 150 give roots at 200, 350 and
            ' 500. From dxSt, the gas line is at +0, the third line at +12 and the liquid line at
            ' +25.
            st1.X = gridRight + _colmunWidth / dpiRate * i
            dxSt(i) = st1.X + imgWidth \ 2 - 12

            '流量選択弁とDXコック名の重複表示を修正
            g.DrawString("DX" + (i + 1).ToString, _dxFontDx, tubeBrushGAS, New Point(dxSt(i) - 44, st1.Y - 20))

            If i < dxValveCount - 1 Then
                'DX~枝管を追加
                pp = vp1 + 24
                pp2 = vp2 - 7
                stx = vp1 + 117 - pp

                If _is3pipe Then

                    currentTubeP.Clear()

                    ' Third line: right from the kit at the header's third-strip level, then down
                    ' to y 220, where the FS symbol is drawn.
                    currentTubeP.Add(New Point(vp1 + 24, vp2 + 7 + 1 + 80))
                    currentTubeP.Add(New Point(dxSt(i) + 12, vp2 + 7 + 1 + 80))
                    currentTubeP.Add(New Point(dxSt(i) + 12, 220))

                    g.DrawLines(pen3rd, currentTubeP.ToArray)
                    '3RD枝管の部分
                    rct = New Rectangle(pp, pp2 + 80, stx, 2)
                    g.FillRectangle(tubeBrush3RD, rct)
                    ' The 24x22 kit image is drawn centred on the strip at the kit position.
                    g.DrawImage(imgDxKit, vp1, vp2 + 1 - 11 + 80, 24, 22)
                End If

                'LIQ枝管の表示
                currentTubeP.Clear()

                ' The liquid line always runs to the bottom end of 347, even in 3-pipe.
                currentTubeP.Add(New Point(vp1 + 24, vp2 + 7 + 1 + 40))
                currentTubeP.Add(New Point(dxSt(i) + 25, vp2 + 7 + 1 + 40))
                currentTubeP.Add(New Point(dxSt(i) + 25, 324 + vs1))

                g.DrawLines(penLiq, currentTubeP.ToArray)

                'LIQ枝管の部分
                rct = New Rectangle(pp, pp2 + 40, stx, 3)
                g.FillRectangle(tubeBrushLIQ, rct)
                g.DrawImage(imgDxKit, vp1, vp2 + 1 - 11 + 40, 24, 22)

                currentTubeP.Clear()
                ' In 3-pipe the gas line stops at 220, the FS symbol's top; the part below is
                ' drawn and coloured separately further down.
                currentTubeP.Add(New Point(vp1 + 24, vp2 + 7 + 2))
                currentTubeP.Add(New Point(dxSt(i), vp2 + 7 + 2))

                If _is3pipe Then
                    currentTubeP.Add(New Point(dxSt(i), 220))
                Else
                    currentTubeP.Add(New Point(dxSt(i), 324 + vs1))
                End If

                ' The outlet's connection mark decides the colour; a missing key or a length of 0
                ' or less draws penZero.
                Dim innerMark As DxInnerMark = _dxGetter.InnerMarkConnectKit(i, _is3pipe)
                If _lengths.ContainsKey(innerMark) AndAlso _lengths(innerMark) > 0 Then
                    g.DrawLines(penGas, currentTubeP.ToArray)
                Else
                    g.DrawLines(penZero, currentTubeP.ToArray)

                End If


                '前段Tray中段配管
                rct = New Rectangle(pp, pp2, stx, 4)

                ' For counts 2 to 6, stopBranch always equals dxValveCount - 2, so this is the
                ' last segment before the final outlet. Its colour follows the last connected
                ' outlet's mark (conntViewCount - 1). Earlier segments use their own branch mark.
                If i = stopBranch Then
                    'pic横配管を塗る最右端の番号
                    Dim markIndex2 As Integer = conntViewCount - 1

                    innerMark = _dxGetter.InnerMarkConnectKit(markIndex2, _is3pipe)
                    If _lengths.ContainsKey(innerMark) AndAlso _lengths(innerMark) > 0 Then
                        g.FillRectangle(tubeBrushGAS, rct)
                    Else
                        g.FillRectangle(tubeBrushZERO, rct)

                    End If
                Else
                    innerMark = _dxGetter.InnerMarkBranch(i)
                    Dim branchTube As IndoorUnit.DxInnerTube = _dxGetter.BranchTubeData(i)
                    If _lengths.ContainsKey(innerMark) AndAlso _lengths(innerMark) > 0 Then
                        g.FillRectangle(tubeBrushGAS, rct)
                    Else
                        g.FillRectangle(tubeBrushZERO, rct)
                    End If
                End If


                g.DrawImage(imgDxKit, vp1, vp2 + 2 - 11, 24, 22)


                ' The kit centre is recorded for branch-name labels; v grows only here, so it ends
                ' at dxValveCount - 1.
                valveSt(v) = New Point(vp1 + 12, vp2)


                ' The gas line below the FS symbol is coloured by the outlet's non-3-pipe mark;
                ' the 40x30 symbol is centred on the third line at dxSt + 12.
                If _is3pipe Then
                    currentTubeP.Clear()
                    currentTubeP.Add(New Point(dxSt(i), 220))
                    currentTubeP.Add(New Point(dxSt(i), 324 + vs1))

                    innerMark = _dxGetter.InnerMarkConnectKit(i, False)
                    If _lengths.ContainsKey(innerMark) AndAlso _lengths(innerMark) > 0 Then
                        g.DrawLines(penGas, currentTubeP.ToArray)
                    Else
                        g.DrawLines(penZero, currentTubeP.ToArray)

                    End If

                    g.DrawImage(imgFS, dxSt(i) + 12 - 20, 220, 40, 30)

                    If _drawFSmodel Then
                        ' The model name is drawn only when _fsList has an entry for this outlet;
                        ' sfFar right-aligns it so it ends at the symbol's left edge.
                        If _fsList.Count > i Then
                            g.DrawString(_fsList(i).ModelName, _fsFont, Brushes.Black, New Point(dxSt(i) + 12 - 20, 220 + 15), sfFar)
                        End If
                    End If

                End If
                v += 1

            Else


                ' Last outlet: no kit image here, so the lines start at vp1 instead of vp1 + 24,
                ' one unit lower than on the header strips.
                If _is3pipe Then

                    currentTubeP.Clear()

                    currentTubeP.Add(New Point(vp1, vp2 + 1 + 80))
                    currentTubeP.Add(New Point(dxSt(i) + 12, vp2 + 1 + 80))
                    currentTubeP.Add(New Point(dxSt(i) + 12, 220))

                    g.DrawLines(pen3rd, currentTubeP.ToArray)

                End If
                currentTubeP.Clear()
                currentTubeP.Add(New Point(vp1, vp2 + 1 + 40))
                currentTubeP.Add(New Point(dxSt(i) + 25, vp2 + 1 + 40))
                currentTubeP.Add(New Point(dxSt(i) + 25, 324 + vs1))

                g.DrawLines(penLiq, currentTubeP.ToArray)
                currentTubeP.Clear()

                currentTubeP.Add(New Point(vp1, vp2 + 2))
                currentTubeP.Add(New Point(dxSt(i), vp2 + 2))
                If _is3pipe Then
                    currentTubeP.Add(New Point(dxSt(i), 220))
                Else
                    currentTubeP.Add(New Point(dxSt(i), 324 + vs1))
                End If

                Dim innerMark As DxInnerMark = _dxGetter.InnerMarkConnectKit(i, _is3pipe)
                ' With a single outlet the gas line is always drawn in gas colour; with more
                ' outlets the stored length decides.
                If dxValveCount > 1 Then
                    If _lengths.ContainsKey(innerMark) AndAlso _lengths(innerMark) > 0 Then
                        g.DrawLines(penGas, currentTubeP.ToArray)
                    Else
                        g.DrawLines(penZero, currentTubeP.ToArray)
                    End If
                Else
                    g.DrawLines(penGas, currentTubeP.ToArray)
                End If


                If _is3pipe Then
                    currentTubeP.Clear()
                    currentTubeP.Add(New Point(dxSt(i), 220))
                    currentTubeP.Add(New Point(dxSt(i), 324 + vs1))

                    innerMark = _dxGetter.InnerMarkConnectKit(i, False)
                    If _lengths.ContainsKey(innerMark) AndAlso _lengths(innerMark) > 0 Then
                        g.DrawLines(penGas, currentTubeP.ToArray)
                    Else
                        g.DrawLines(penZero, currentTubeP.ToArray)

                    End If

                    g.DrawImage(imgFS, dxSt(i) + 12 - 20, 220, 40, 30)

                    If _drawFSmodel Then
                        If _fsList.Count > i Then
                            g.DrawString(_fsList(i).ModelName, _fsFont, Brushes.Black, New Point(dxSt(i) + 12 - 20, 220 + 15), sfFar)
                        End If
                    End If

                End If
            End If

            ' The root image is drawn after this outlet's lines, so it covers their lower ends.
            g.DrawImage(imgRoot, st1.X, st1.Y, imgWidth, 110)

            ' The next kit goes 117 to the right and 7 higher.
            vp1 += 117
            vp2 = vp2 - 7
        Next

        ' For each of three branch kinds, the model name for BranchKey is written BranchCount
        ' times, filling valveSt positions in order. Keys not in FixedDatas.Branches are skipped
        ' without using a position, and j < v stops once every drawn kit has a label.
        If _document.Properties.ShowBranchName Then
            '枝管太さのタイトル表示
            Dim j As Integer = 0
            For i As Integer = 0 To 2
                Dim bCount As Integer = _dxGetter.BranchCount(i, _is3pipe)
                If bCount > 0 Then
                    Dim bKey As Integer = _dxGetter.BranchKey(i, _is3pipe)

                    For ii = 1 To bCount
                        If FixedDatas.Branches.Contains(bKey) Then
                            If j < v Then
                                Dim modelName As String = FixedDatas.Branches(bKey).ModelName
                                g.DrawString(modelName, _dxFont, Brushes.Black, New Point(valveSt(j).X, valveSt(j).Y + 20), sfCenter)
                                j += 1
                            End If
                        End If
                    Next
                End If
            Next


        End If

        '１２０・１５０型(3-way)且つ、親機の口が１コの場合は親機のインナーライン表示。TCE同様。
        If _is3pipe AndAlso dxValveCount = 1 AndAlso conntViewCount = 0 Then

            'FCUのみの連結でself:0の場合・・・
            Dim parentTube As IndoorUnit.DxInnerTube = _dxGetter.InnerTubeData(0, False)

            '左辺基点
            Dim StPX0 As Integer = dxSt(0) - 22
            Dim StPY0 As Integer = 70 + If(_is3pipe, 205, 120)
            ' Button locations are in control pixels, so they are multiplied by dpiRate, while the
            ' text stays in drawing units. Example: StPX0 100 at dpiRate 1.5 gives 150.
            Dim StPX As Integer = StPX0 * dpiRate
            Dim StPY As Integer = StPY0 * dpiRate
            Dim StP As New Point(StPX, StPY)
            Dim innerMark As DxInnerMark = _dxGetter.InnerMarkConnectKit(0, False)
            _tubeButtons(innerMark).Location = StP
            _tubeButtons(innerMark).Tag = innerMark

            ' _lengths is indexed directly, so the mark must already be a key or this throws.
            Dim LeftLength As String = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(innerMark), False, False)
            '左辺配管長の文字長
            Dim sz1 As SizeF = g.MeasureString(LeftLength, _dxFont, _pictBox.Width, sfNear)
            '左辺配管長表示位置にセット
            Dim Next1 As New Point(StPX0 - sz1.Width, StPY0 + 8)
            If _document.Properties.ShowPipeLength = False Then
                LeftLength = ""
            End If
            g.DrawString(LeftLength, _dxFont, tubeBrushGAS, Next1, sfNear)

            'インナーラインの内径表示
            Dim idTxt As String = _dxGetter.InnerTubeDiameterText(0, False, _document)
            'テキストサイズを確定し
            sz1 = g.MeasureString(idTxt, _dxFont, _pictBox.Width, sfNear)
            'テキストの左上座標を決定する
            Dim pos3 As New Point(dxSt(0) - (sz1.Width + If(parentTube.WayType = TubeTypes._3Way, -3, 2)), StPY0 - 8)
            g.DrawString(idTxt, _dxFont, Brushes.Black, pos3, sfNear)


        End If


        'インナーラインの内径表示
        For i As Integer = 0 To conntViewCount - 1
            '接続口がDX～のインナー中段配管
            Dim parentTube As IndoorUnit.DxInnerTube = _dxGetter.InnerTubeData(i, False)


            '左辺基点
            Dim StPX0 As Integer = dxSt(i) - 22

            Dim StPY0 As Integer = 70 + If(_is3pipe, 205, 120)
            Dim StPX As Integer = StPX0 * dpiRate
            Dim StPY As Integer = StPY0 * dpiRate
            Dim StP As New Point(StPX, StPY)
            Dim innerMark As DxInnerMark = _dxGetter.InnerMarkConnectKit(i, False)
            _tubeButtons(innerMark).Location = StP
            _tubeButtons(innerMark).Tag = innerMark

            Dim LeftLength As String = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(innerMark), False, False)
            '左辺配管長の文字長
            Dim sz1 As SizeF = g.MeasureString(LeftLength, _dxFont, _pictBox.Width, sfNear)
            '左辺配管長表示位置にセット
            Dim Next1 As New Point(StPX0 - sz1.Width, StPY0 + 8)
            If _document.Properties.ShowPipeLength = False Then
                LeftLength = ""
            End If
            g.DrawString(LeftLength, _dxFont, tubeBrushGAS, Next1, sfNear)

            'インナーラインの内径表示
            Dim idTxt As String = _dxGetter.InnerTubeDiameterText(i, False, _document)
            'テキストサイズを確定し
            sz1 = g.MeasureString(idTxt, _dxFont, _pictBox.Width, sfNear)
            'テキストの左上座標を決定する
            Dim pos3 As New Point(dxSt(i) - (sz1.Width + If(parentTube.WayType = TubeTypes._3Way, -3, 2)), StPY0 - 8)
            g.DrawString(idTxt, _dxFont, Brushes.Black, pos3, sfNear)

            If _is3pipe Then
                parentTube = _dxGetter.InnerTubeData(i, True)
                '左辺基点
                StPX0 = dxSt(i) - 22

                StPY0 = 185
                StPX = StPX0 * dpiRate
                StPY = StPY0 * dpiRate
                StP = New Point(StPX, StPY)

                innerMark = _dxGetter.InnerMarkConnectKit(i, True)
                _tubeButtons(innerMark).Location = StP
                _tubeButtons(innerMark).Tag = innerMark

                LeftLength = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(innerMark), False, False)
                '左辺配管長の文字長
                sz1 = g.MeasureString(LeftLength, _dxFont, _pictBox.Width, sfNear)
                '左辺配管長表示位置にセット
                Next1 = New Point(StPX0 - sz1.Width, StPY0 + 8)
                If _document.Properties.ShowPipeLength = False Then
                    LeftLength = ""
                End If
                g.DrawString(LeftLength, _dxFont, tubeBrushGAS, Next1, sfNear)

                'インナーラインの内径表示
                idTxt = _dxGetter.InnerTubeDiameterText(i, True, _document)
                'テキストサイズを確定し
                sz1 = g.MeasureString(idTxt, _dxFont, _pictBox.Width, sfNear)
                'テキストの左上座標を決定する
                Dim pos4 As New Point(dxSt(i) - (sz1.Width + If(parentTube.WayType = TubeTypes._3Way, -3, 2)), StPY0 - 8)
                g.DrawString(idTxt, _dxFont, Brushes.Black, pos4, sfNear)
            End If
        Next

        '枝管インナーラインの内径表示
        For i As Integer = 0 To stopBranch - 1
            'DXコック枝管
            Dim parentTube As IndoorUnit.DxInnerTube = _dxGetter.BranchTubeData(i)

            '枝管の位置設定
            Dim StPX0 As Integer = dxSt(i) + 20
            Dim StPY0 As Integer = 50 - 7 * (i + 1)
            Dim StPX As Integer = StPX0 * dpiRate
            Dim StPY As Integer = StPY0 * dpiRate
            Dim StP As New Point(StPX, StPY)

            Dim innerMark As DxInnerMark = _dxGetter.InnerMarkBranch(i)
            _tubeButtons(innerMark).Location = StP
            _tubeButtons(innerMark).Tag = innerMark

            Dim LeftLength As String = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(innerMark), False, False)
            Dim sz1 As SizeF = g.MeasureString(LeftLength, _dxFont, _pictBox.Width, sfNear)
            Dim Next1 As New Point(StPX0 - sz1.Width, StPY0 + 8)
            If _document.Properties.ShowPipeLength = False Then
                LeftLength = ""
            End If
            g.DrawString(LeftLength, _dxFont, tubeBrushGAS, Next1, sfNear)

            'インナーラインの内径表示
            Dim idTxt As String = _dxGetter.BranchTubeDiameterText(i, _document)
            sz1 = g.MeasureString(idTxt, _dxFont, _pictBox.Width, sfNear)
            ' The diameter text ends 2 units inside the button's right edge; the button width is
            ' in pixels, so it is divided by dpiRate.
            Dim pos3 As New Point(StPX0 + _tubeButtons(innerMark).Width / dpiRate - (sz1.Width + 2), StPY0 - 8)
            g.DrawString(idTxt, _dxFont, Brushes.Black, pos3, sfNear)

        Next

        ' Pens and formats are disposed here; the stock Brushes are shared and images come from
        ' ImageManager, so neither is disposed.
        g.Transform = transMatrix
        transMatrix.Dispose()
        penZero.Dispose()
        penGas.Dispose()
        penLiq.Dispose()
        pen3rd.Dispose()
        sfCenter.Dispose()
        sfNear.Dispose()
        sfFar.Dispose()

    End Sub

    ''' <summary>
    ''' TCC分枝管の一覧が返却される
    ''' </summary>
    ''' <remarks></remarks>
    Private Function getTCCBranches() As List(Of FixedBranch)

        ' Builds one FixedBranch entry per counted branch, using the Flex counts and keys in
        ' 3-pipe and the plain ones otherwise. Zero counts add nothing, and keys not in
        ' FixedDatas.Branches are skipped.
        Dim branches As List(Of FixedBranch) = New List(Of FixedBranch)

        ' The outer loop repeats all additions maxBcnt times: example, Branch1Count 2 and
        ' Branch2Count 1 with maxBcnt 2 return 6 entries, or 3 for Pt2_Normal32to40.
        Dim maxBcnt As Integer = 2
        If _dxDetail.DrawPattern = DxDrawPatterns.Pt2_Normal32to40 Then
            maxBcnt = 1
        End If
        'Branch1
        For i As Integer = 1 To maxBcnt

            If _is3pipe Then
                '枝１
                If _dxDetail.FlexBranch1Count <> 0 Then
                    For ii As Integer = 0 To _dxDetail.FlexBranch1Count - 1

                        If FixedDatas.Branches.Contains(_dxDetail.FlexBranch1Key) Then
                            branches.Add(FixedDatas.Branches(_dxDetail.FlexBranch1Key))
                        End If
                    Next
                End If

                '枝２
                If _dxDetail.FlexBranch2Count <> 0 Then
                    For ii As Integer = 0 To _dxDetail.FlexBranch2Count - 1

                        If FixedDatas.Branches.Contains(_dxDetail.FlexBranch2Key) Then
                            branches.Add(FixedDatas.Branches(_dxDetail.FlexBranch2Key))
                        End If
                    Next
                End If

                '枝3
                If _dxDetail.FlexBranch3Count <> 0 Then
                    For ii As Integer = 0 To _dxDetail.FlexBranch3Count - 1

                        If FixedDatas.Branches.Contains(_dxDetail.FlexBranch3Key) Then
                            branches.Add(FixedDatas.Branches(_dxDetail.FlexBranch3Key))
                        End If

                    Next
                End If

            Else
                '枝１
                If _dxDetail.Branch1Count <> 0 Then
                    For ii As Integer = 0 To _dxDetail.Branch1Count - 1

                        If FixedDatas.Branches.Contains(_dxDetail.Branch1Key) Then
                            branches.Add(FixedDatas.Branches(_dxDetail.Branch1Key))
                        End If
                    Next
                End If
                '枝２
                If _dxDetail.Branch2Count <> 0 Then
                    For ii As Integer = 0 To _dxDetail.Branch2Count - 1

                        If FixedDatas.Branches.Contains(_dxDetail.Branch2Key) Then
                            branches.Add(FixedDatas.Branches(_dxDetail.Branch2Key))
                        End If
                    Next
                End If
                '枝３
                If _dxDetail.Branch3Count <> 0 Then
                    For ii As Integer = 0 To _dxDetail.Branch3Count - 1

                        If FixedDatas.Branches.Contains(_dxDetail.Branch3Key) Then
                            branches.Add(FixedDatas.Branches(_dxDetail.Branch3Key))
                        End If
                    Next
                End If

            End If

        Next

        Return branches

    End Function
#End Region

    ''' <summary>
    ''' ＴＣＣのロードを処理する
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks>整理中。</remarks>
    Private Sub picLoadTCC_p1(ByVal g As Graphics)

        ' Uses the same dpi scaling and transform restore as picLoadTCEU.
        Dim dpiRate As Single = g.DpiX / 96.0!
        Dim transMatrix As Matrix = g.Transform
        g.ScaleTransform(dpiRate, dpiRate)
        g.Clear(Color.White)
        g.SmoothingMode = SmoothingMode.None
        Dim st1 As Point = New Point(0, 0)
        Dim rootSt As New List(Of Integer)
        Dim dxSt As New List(Of Integer)
        Dim valveSt As New List(Of Integer)
        Dim gasTubeP(4) As Point

        '配管の色と太さの管理
        Dim penGas As Pen = New Pen(DrawConst.ColorGas, 4)
        ' penZero and pen3 share the zero colour; pen3 draws the inner line when its length is 0.
        Dim penZero As Pen = New Pen(DrawConst.ColorZero, 3)
        Dim pen3 As Pen = New Pen(DrawConst.ColorZero, 3)
        Dim pen3rd As Pen = New Pen(DrawConst.ColorGas, 3)
        Dim penLiq As Pen = New Pen(DrawConst.ColorLiq, 3)

        Dim tubePts As List(Of PointF)
        tubePts = New List(Of PointF)

        'インナー連結配管用の色管理
        Dim tubeBrush3RD As Brush = Brushes.Black

        Dim sfCenter As New StringFormat
        sfCenter.Alignment = StringAlignment.Center
        sfCenter.LineAlignment = StringAlignment.Center

        Dim sfNear As New StringFormat
        sfNear.Alignment = StringAlignment.Near
        sfNear.LineAlignment = StringAlignment.Center

        'インナー配管ボタンのタグを一旦消す (表示は pictureBox_Paint で決まる)
        For Each btn As Button In _tubeButtons.Values
            btn.Tag = Nothing
        Next

        '描画イメージの作成
        Dim imgRoot As Image
        imgRoot = _document.ImageManager.GetImage(_dxKit.Master(False).ImageName)

        ' My.Resources returns a new bitmap on each access, so rotating it in place and disposing
        ' it at the end affect only this copy.
        Dim imgTCCReducer As Image = My.Resources.Reducer
        imgTCCReducer.RotateFlip(RotateFlipType.Rotate90FlipNone)

        Dim iRate As Double = CType(imgRoot.Width, Double) / CType(imgRoot.Height, Double)
        Dim imgWidth As Integer = CType(110 * iRate, Integer)

        Dim dxValveCount As Integer = _dxKit.GetDxValveCount()

        '1番目DXコックのX軸始点のスペースをGridより取得する
        Dim p0 As Point = _dataGrid.Location
        Dim gridRight As Integer = (p0.X + _colmunWidth) / dpiRate + 18

        '配管のベースとなるY軸始点のスペースをpicから取得する
        Dim picBottom As Integer = _pictBox.Bottom / dpiRate - 115

        'dxコックのX軸座標始点を取得する
        For i As Integer = 0 To dxValveCount - 1
            ' イメージはボタンの座標から描画される(x,yは座標の[左上]となる） ※イメージと配管の相対座標
            rootSt.Add(gridRight + _colmunWidth / dpiRate * i)
            dxSt.Add(rootSt(i) + imgWidth \ 2 - 12)
            valveSt.Add(dxSt(i) + 25)
        Next

        'AHUの描画
        Dim ahuX As Integer = _pictBox.Width / dpiRate - 250
        DrawAHUImage(ahuX, g, pen3rd, tubeBrush3RD)
        Dim reducerX As Integer = ahuX - 60
        Dim tccInnerLines() As Integer = New Integer() {50, 130}

        'レデューサー～AHU間の配管
        For Each tccInnerLine As Integer In tccInnerLines
            tubePts.Clear()
            tubePts.Add(New Point(reducerX, tccInnerLine))
            tubePts.Add(New Point(ahuX, tccInnerLine))
            g.DrawLines(penGas, tubePts.ToArray)
        Next

        'TCCコンパクトの配管
        Dim innerMark As DxInnerMark = DxInnerMark.TCC1_AhuToKit
        Dim startX As Integer = 20
        Dim liqY As Integer = 90
        Dim tubeY As Integer = tccInnerLines(0)
        Dim dxBottom As Integer = _pictBox.Bottom / dpiRate - 57
        Dim firstDxX As Integer = dxSt(0)
        Dim firstValveX As Integer = valveSt(0)

        tubePts.Clear()
        tubePts.Add(New Point(startX, tubeY))
        tubePts.Add(New Point(reducerX, tubeY))
        g.DrawLines(penGas, tubePts.ToArray)

        ' The inner line rises from the first outlet's valveSt to Y 130 and runs to the reducer; a
        ' length of 0 draws pen3, anything else penLiq.
        tubeY = tccInnerLines(1)
        tubePts.Clear()
        tubePts.Add(New Point(firstValveX, dxBottom))
        tubePts.Add(New Point(firstValveX, tubeY))
        tubePts.Add(New Point(reducerX, tubeY))
        g.DrawLines(If(_lengths(innerMark) = 0, pen3, penLiq), tubePts.ToArray)

        'インナーラインのボタン位置設定
        Dim btnX As Integer = firstValveX + (reducerX - firstValveX) \ 2 + 40
        Dim btnY As Integer = tubeY - 22
        _tubeButtons(innerMark).Location = New Point(btnX * dpiRate, btnY * dpiRate)
        _tubeButtons(innerMark).Tag = innerMark

        Dim LeftLength As String = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(innerMark), False, False)
        '左辺配管長の文字長
        Dim sz1 As SizeF = g.MeasureString(LeftLength, _dxFont, _pictBox.Width, sfNear)
        '左辺配管長表示位置にセット
        Dim Next1 As New Point(btnX - sz1.Width, btnY + 8)
        If _document.Properties.ShowPipeLength = False Then
            LeftLength = ""
        End If
        g.DrawString(LeftLength, _dxFont, tubeBrush3RD, Next1, sfNear)

        'インナーラインの内径表示
        Dim idTxt As String = _dxKit.GetDxInnerTubeText(innerMark, _document, "", True)
        sz1 = g.MeasureString(idTxt, _dxFont, _pictBox.Width, sfNear)
        Dim pos3 As New Point(btnX + _tubeButtons(innerMark).Width / dpiRate - (sz1.Width + 2), btnY - 8)
        g.DrawString(idTxt, _dxFont, Brushes.Black, pos3, sfNear)

        ' The reducers are drawn after the lines so they cover the joints; the -10/-6 offsets
        ' roughly centre the 24x13 image on each line.
        g.DrawImage(imgTCCReducer, reducerX - 10, tccInnerLines(0) - 6, 24, 13)
        g.DrawImage(imgTCCReducer, reducerX - 10, tccInnerLines(1) - 6, 24, 13)

        ' The liquid header runs at Y 90 from startX to the first dxSt, then down to 57 units
        ' above the picture bottom.
        tubePts.Clear()
        tubePts.Add(New Point(startX, liqY))
        tubePts.Add(New Point(firstDxX, liqY))
        tubePts.Add(New Point(firstDxX, dxBottom))
        g.DrawLines(penLiq, tubePts.ToArray)

        '上配管の配管径表示
        Dim gasTextP As New Point(53, tccInnerLines(0) - 9)
        Dim liqTextP As New Point(53, liqY - 9)
        If _inTube IsNot Nothing Then
            Dim gasTxt As String = FixedDatas.GetPipeDiameterText(_document, _inTube.GetPipeSize().Gaz, False)
            Dim liqTxt As String = FixedDatas.GetPipeDiameterText(_document, _inTube.GetPipeSize().Liquid, False)
            g.DrawString(gasTxt, _dxFont, tubeBrush3RD, gasTextP, sfCenter)
            g.DrawString(liqTxt, _dxFont, tubeBrush3RD, liqTextP, sfCenter)
        Else
            Dim msg As String = _languageUty.GetString("DO001O0023")
            g.DrawString(msg, _dxFont, tubeBrush3RD, liqTextP, sfCenter)
        End If

        'DXコックの描画
        For i As Integer = 0 To dxValveCount - 1
            g.DrawImage(imgRoot, rootSt(i), picBottom, imgWidth, 110)
            Dim dxName As String = "DX" + (i + 1).ToString
            Dim namePos As New Point(rootSt(i) - 25, picBottom - 20)
            g.DrawString(dxName, _dxFontDx, tubeBrush3RD, namePos)
        Next

        ' Restores the caller's transform and releases the pens, formats and rotated reducer
        ' bitmap.
        g.Transform = transMatrix
        transMatrix.Dispose()
        imgTCCReducer.Dispose()
        penGas.Dispose()
        penZero.Dispose()
        pen3.Dispose()
        pen3rd.Dispose()
        penLiq.Dispose()
        sfCenter.Dispose()
        sfNear.Dispose()


    End Sub


End Class
