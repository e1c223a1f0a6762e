' Draws two variants of a piping diagram onto a Graphics surface: gas and liquid trunk lines,
' branch pipes with size labels, branch symbols, kit images with titles, and an AHU picture. Both
' subs read fixed layout coordinates from _ds and _ds.TCC, pipe data from _values.TCCPipes and the
' branch-name switch from _document.Properties. DrawDXKitByV4TCTC lays out the gas side in a loop
' over _values.DxkitList and the liquid side as three hand-placed branches. DrawDXKitByV5TCTC
' places everything from the TCTC6_BrPs point table, walking the pipe lists by zero-based index.
Option Strict Off

Partial Public Class ReportSheetOf_28
    Inherits ReportSheet

    ''' <summary>
    ''' Draw DXKit By v4TCTC
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub DrawDXKitByV4TCTC(ByVal g As Graphics)
        ' The kit image is fetched once here and reused for every kit drawn in the last loop.
        Dim drawImg = _document.ImageManager.GetImage(_values.ImageName)

        ' tcc is only a local alias for the layout object; all drawing positions below are offsets
        ' from its fixed points.
        Dim tcc = _ds.TCC
        'draw title
        Me.drawString(g, _values.DrawingNumber, _ds.TitleX, _ds.TitleY, Nothing, Nothing)

        'Br Offset X
        Dim bofx = 0
        'Br Offset Y
        Dim bofy = _ds.BrOffsetY * 5
        'Start Offset Y
        Dim sofy = tcc.GasStartOffsetY
        'gas
        g.DrawLines(tcc.GasTubeLPen, New Point() {
                    New Point(tcc.GasStartP.X, tcc.GasStartP.Y + sofy),
                    New Point(tcc.V4TCTC_GasBrToAhuX, tcc.GasStartP.Y + sofy)
        })
        ' The gas size label shares the trunk's sofy shift so it stays beside the line if
        ' GasStartOffsetY changes.
        Me.drawStringFar(g, _values.GasDiameter, tcc.GasInfoP.X, tcc.GasInfoP.Y + sofy, Nothing, Nothing)
        'Br to Ahu
        Dim pipe As New Dictionary(Of Integer, PipeInfo)
        ' pipe is filled under keys 1 to 6: keys 1 to 4 are the branch-to-AHU pipes, 5 and 6 the
        ' branch-to-branch gas pipes. The loop below looks up only these keys, so a kit key that
        ' maps outside 1 to 6 raises KeyNotFoundException.
        pipe(1) = _values.TCCPipes.V4TCTC_Br_to_AHU(1)
        Me.drawFarHzPipeInfo(g, pipe(1), tcc.V4TCTC_GasInfoToAhu1P.X, tcc.V4TCTC_GasInfoToAhu1P.Y + sofy)

        pipe(2) = _values.TCCPipes.V4TCTC_Br_to_AHU(2)
        Me.drawFarHzPipeInfo(g, pipe(2), tcc.V4TCTC_GasInfoToAhu2P.X, tcc.V4TCTC_GasInfoToAhu2P.Y + sofy)

        pipe(3) = _values.TCCPipes.V4TCTC_Br_to_AHU(3)
        Me.drawFarHzPipeInfo(g, pipe(3), tcc.V4TCTC_GasInfoToAhu3P.X, tcc.V4TCTC_GasInfoToAhu3P.Y + sofy)

        pipe(4) = _values.TCCPipes.V4TCTC_Br_to_AHU(4)
        Me.drawFarHzPipeInfo(g, pipe(4), tcc.V4TCTC_GasInfoToAhu4P.X, tcc.V4TCTC_GasInfoToAhu4P.Y + sofy)

        pipe(5) = _values.TCCPipes.V4TCTC_Br1_to_Br2_gas
        Me.drawFarPipeInfo(g, pipe(5), tcc.V4TCTC_GasInfoBr1ToBr2P.X, tcc.V4TCTC_GasInfoBr1ToBr2P.Y + sofy)

        pipe(6) = _values.TCCPipes.V4TCTC_Br2_to_Br3_gas
        Me.drawFarPipeInfo(g, pipe(6), tcc.V4TCTC_GasInfoBr2ToBr3P.X, tcc.V4TCTC_GasInfoBr2ToBr3P.Y + sofy)

        'gas 只有 6 根分線
        Dim brY As Integer
        Dim lastDownX As Integer
        Dim brX As Integer
        Dim ahuY As Integer
        Dim downX As Integer
        Dim endY As Integer
        Dim brPen As Pen
        Dim txtOffset As Point
        For Each value1 In _values.DxkitList
            ' Each iteration recomputes its points from the running offsets, so kit n (zero-based)
            ' sits n × DxKitOffsetX to the right and n × V4TCTC_GasOffsetY lower than the first.
            brY = tcc.GasStartP.Y + sofy
            ' lastDownX is the previous kit's vertical drop column: with bofx = n × DxKitOffsetX
            ' it equals V4TCTC_GasDownX + (n - 1) × DxKitOffsetX. Only the Else branch uses it.
            lastDownX = tcc.V4TCTC_GasDownX + bofx - _ds.DxKitOffsetX
            brX = tcc.V4TCTC_GasBrToAhuX + bofx
            ahuY = tcc.GasToAhuP.Y + sofy - _ds.BrOffsetY
            downX = tcc.V4TCTC_GasDownX + bofx

            ' With keys running 1 to Count, every kit but the last gets a branch symbol and a
            ' branch line to the next kit; the last kit only gets its AHU line, starting from
            ' where the previous branch ended.
            If value1.Key < _values.DxkitList.Count Then
                ' AHU line leaves the branch's upper outlet (brY - BrOffsetY), is coloured by that
                ' kit's own pipe length and ends at the reducer; the short plain segment after it
                ' reaches the AHU inlet.
                g.DrawLines(Me.getTccGasLPen(pipe(value1.Key).Length), New Point() {
                            New Point(brX, brY - _ds.BrOffsetY),
                            New Point(tcc.RedX, ahuY)
                })
                g.DrawLines(tcc.GasTubeLPen, New Point() {
                            New Point(tcc.RedX, brY - _ds.BrOffsetY),
                            New Point(tcc.GasToAhuP.X, ahuY)
                })
                Me.drawReducer(g, tcc.RedX, ahuY)

                ' endY equals the next kit's brY. For the second-to-last kit it is lifted by
                ' BrOffsetY so the branch ends at the last kit's line start, which the Else branch
                ' draws at the next brY - BrOffsetY.
                endY = brY + tcc.V4TCTC_GasOffsetY
                If value1.Key = _values.DxkitList.Count - 1 Then
                    endY = endY - _ds.BrOffsetY
                End If
                ' Branch-to-next pen mapping: key 1 uses pipe(5), key 2 uses pipe(6), key 3 or
                ' higher uses pipe(key + 1), e.g. key 3 uses pipe(4).
                If value1.Key <= 2 Then
                    brPen = Me.getTccGasLPen(pipe(value1.Key + 4).Length)
                Else
                    brPen = Me.getTccGasLPen(pipe(value1.Key + 1).Length)
                End If
                ' Branch path: out of the lower outlet, right to downX, down to endY, then right
                ' to brX + DxKitOffsetX, which is the next kit's brX.
                g.DrawLines(brPen, New Point() {
                            New Point(brX, brY + _ds.BrOffsetY),
                            New Point(downX, brY + _ds.BrOffsetY),
                            New Point(downX, endY),
                            New Point(brX + _ds.DxKitOffsetX, endY)
                })
                Me.drawBranchR(g, brX, brY)

                If _document.Properties.ShowBranchName Then
                    ' The first branch's name goes to the bottom offset, every later one to the
                    ' top offset.
                    txtOffset = If(value1.Key = 1, tcc.V4TCTC_BrBtmTxtOffset, tcc.V4TCTC_BrTopTxtOffset)
                    Me.drawStringFar(g, _values.TCCPipes.V4TCTC_GasBranch(value1.Key), brX + txtOffset.X, brY + txtOffset.Y, Nothing, Nothing)
                End If
            Else
                ' Same AHU line as above but starting from lastDownX, the previous kit's drop
                ' column, since this kit has no branch of its own.
                g.DrawLines(Me.getTccGasLPen(pipe(value1.Key).Length), New Point() {
                            New Point(lastDownX, brY - _ds.BrOffsetY),
                            New Point(tcc.RedX, ahuY)
                })
                g.DrawLines(tcc.GasTubeLPen, New Point() {
                            New Point(tcc.RedX, brY - _ds.BrOffsetY),
                            New Point(tcc.GasToAhuP.X, ahuY)
                })
                Me.drawReducer(g, tcc.RedX, ahuY)
            End If

            ' Advance to the next kit column and row; sofy moves the gas rows down by
            ' V4TCTC_GasOffsetY per kit.
            bofx += _ds.DxKitOffsetX
            bofy -= _ds.BrOffsetY * 3
            sofy += tcc.V4TCTC_GasOffsetY
        Next

        'liq

        'Br Offset Y
        bofx = 0
        ' bofy is reused here as the liquid start offset; the liquid side always draws three
        ' branches and four kit lines, whatever the size of DxkitList.
        bofy = tcc.LiqStartOffsetY
        g.DrawLines(tcc.LiqTubePen, New Point() {
                    New Point(tcc.V4TCTC_LiqStartP.X, tcc.V4TCTC_LiqStartP.Y + bofy),
                    New Point(tcc.V4TCTC_LiqBrX, tcc.V4TCTC_LiqStartP.Y + bofy)
        })
        Me.drawStringFar(g, _values.LiqDiameter, tcc.V4TCTC_LiqInfoP.X, tcc.V4TCTC_LiqInfoP.Y + bofy, Nothing, Nothing)

        Dim li As PipeInfo
        li = _values.TCCPipes.V4TCTC_Br_to_Dx(1)
        ' Five-point path from the first branch's lower outlet: right to the elbow column, down to
        ' the fixed elbow Y (not shifted by bofy), right to the kit column, then down to the kit.
        g.DrawLines(Me.getTccLiqPen(li.Length), New Point() {
                    New Point(tcc.V4TCTC_LiqBrX + bofx, tcc.V4TCTC_LiqStartP.Y + bofy + _ds.BrOffsetY),
                    New Point(tcc.V4TCTC_LiqElboP.X + bofx, tcc.V4TCTC_LiqStartP.Y + bofy + _ds.BrOffsetY),
                    New Point(tcc.V4TCTC_LiqElboP.X + bofx, tcc.V4TCTC_LiqElboP.Y),
                    New Point(tcc.V4TCTC_LiqToDxkP.X + bofx, tcc.V4TCTC_LiqElboP.Y),
                    New Point(tcc.V4TCTC_LiqToDxkP.X + bofx, tcc.V4TCTC_LiqToDxkP.Y)
        })
        Me.drawFarPipeInfo(g, li, tcc.V4TCTC_LiqInfoToDxkP.X + bofx, tcc.V4TCTC_LiqInfoToDxkP.Y)

        li = _values.TCCPipes.V4TCTC_Br1_to_Br2_liq
        ' The straight run ends at LiqBrX + DxKitOffsetX and at the first branch's upper outlet
        ' height. After the step below (bofx + DxKitOffsetX, bofy - BrOffsetY) that point is
        ' exactly the second branch's centre.
        g.DrawLines(Me.getTccLiqPen(li.Length), New Point() {
                    New Point(tcc.V4TCTC_LiqBrX + bofx, tcc.V4TCTC_LiqStartP.Y + bofy - _ds.BrOffsetY),
                    New Point(tcc.V4TCTC_LiqBrX + _ds.DxKitOffsetX + bofx, tcc.V4TCTC_LiqStartP.Y + bofy - _ds.BrOffsetY)
        })
        Me.drawFarPipeInfo(g, li, tcc.V4TCTC_LiqInfoToBrP.X + bofx, tcc.V4TCTC_LiqInfoToBrP.Y + bofy - _ds.BrOffsetY)

        Me.drawBranchR(g, tcc.V4TCTC_LiqBrX + bofx, tcc.V4TCTC_LiqStartP.Y + bofy)

        If _document.Properties.ShowBranchName Then
            Me.drawStringFar(g, _values.TCCPipes.V4TCTC_LiqBranch(1), tcc.V4TCTC_LiqBrX + tcc.V4TCTC_BrBtmTxtOffset.X + bofx, tcc.V4TCTC_LiqStartP.Y + tcc.V4TCTC_BrBtmTxtOffset.Y + bofy, Nothing, Nothing)
        End If

        bofx += _ds.DxKitOffsetX
        ' Lowering bofy by BrOffsetY puts the second branch at the height where the Br1-to-Br2
        ' line arrived.
        bofy -= _ds.BrOffsetY
        li = _values.TCCPipes.V4TCTC_Br_to_Dx(2)
        g.DrawLines(Me.getTccLiqPen(li.Length), New Point() {
                    New Point(tcc.V4TCTC_LiqBrX + bofx, tcc.V4TCTC_LiqStartP.Y + bofy + _ds.BrOffsetY),
                    New Point(tcc.V4TCTC_LiqElboP.X + bofx, tcc.V4TCTC_LiqStartP.Y + bofy + _ds.BrOffsetY),
                    New Point(tcc.V4TCTC_LiqElboP.X + bofx, tcc.V4TCTC_LiqElboP.Y),
                    New Point(tcc.V4TCTC_LiqToDxkP.X + bofx, tcc.V4TCTC_LiqElboP.Y),
                    New Point(tcc.V4TCTC_LiqToDxkP.X + bofx, tcc.V4TCTC_LiqToDxkP.Y)
        })
        Me.drawFarPipeInfo(g, li, tcc.V4TCTC_LiqInfoToDxkP.X + bofx, tcc.V4TCTC_LiqInfoToDxkP.Y)

        li = _values.TCCPipes.V4TCTC_Br2_to_Br3_liq
        ' The path ends at LiqBr3Offset.X + bofx + DxKitOffsetX and at Y offset LiqBr3Offset.Y.
        ' The step below moves bofx and bofy by those same amounts, so it meets the third branch's
        ' centre.
        g.DrawLines(Me.getTccLiqPen(li.Length), New Point() {
                    New Point(tcc.V4TCTC_LiqBrX + bofx, tcc.V4TCTC_LiqStartP.Y + bofy - _ds.BrOffsetY),
                    New Point(tcc.V4TCTC_LiqBrX + tcc.V4TCTC_LiqBr2To3ElboX + bofx, tcc.V4TCTC_LiqStartP.Y + bofy - _ds.BrOffsetY),
                    New Point(tcc.V4TCTC_LiqBrX + tcc.V4TCTC_LiqBr2To3ElboX + bofx, tcc.V4TCTC_LiqStartP.Y + bofy + tcc.V4TCTC_LiqBr3Offset.Y),
                    New Point(tcc.V4TCTC_LiqBr3Offset.X + bofx + _ds.DxKitOffsetX, tcc.V4TCTC_LiqStartP.Y + bofy + tcc.V4TCTC_LiqBr3Offset.Y)
        })
        Me.drawFarPipeInfo(g, li, tcc.V4TCTC_LiqInfoToBrP.X + bofx, tcc.V4TCTC_LiqInfoToBrP.Y + bofy - _ds.BrOffsetY)

        Me.drawBranchR(g, tcc.V4TCTC_LiqBrX + bofx, tcc.V4TCTC_LiqStartP.Y + bofy)

        If _document.Properties.ShowBranchName Then
            Me.drawStringFar(g, _values.TCCPipes.V4TCTC_LiqBranch(2), tcc.V4TCTC_LiqBrX + tcc.V4TCTC_BrTopTxtOffset.X + bofx, tcc.V4TCTC_LiqStartP.Y + tcc.V4TCTC_BrTopTxtOffset.Y + bofy, Nothing, Nothing)
        End If

        ' The third branch is positioned from LiqBr3Offset.X rather than LiqBrX, so its lines
        ' below start from that column.
        bofx += _ds.DxKitOffsetX
        bofy += tcc.V4TCTC_LiqBr3Offset.Y
        li = _values.TCCPipes.V4TCTC_Br_to_Dx(3)
        g.DrawLines(Me.getTccLiqPen(li.Length), New Point() {
                    New Point(tcc.V4TCTC_LiqBr3Offset.X + bofx, tcc.V4TCTC_LiqStartP.Y + bofy + _ds.BrOffsetY),
                    New Point(tcc.V4TCTC_LiqToDxkP.X + bofx, tcc.V4TCTC_LiqStartP.Y + bofy + _ds.BrOffsetY),
                    New Point(tcc.V4TCTC_LiqToDxkP.X + bofx, tcc.V4TCTC_LiqToDxkP.Y)
        })
        Me.drawFarPipeInfo(g, li, tcc.V4TCTC_LiqInfoToDxkP.X + bofx, tcc.V4TCTC_LiqInfoToDxkP.Y)

        li = _values.TCCPipes.V4TCTC_Br_to_Dx(4)
        ' The fourth kit line leaves the third branch's upper outlet and runs one extra
        ' DxKitOffsetX to the right, placing kit 4 one column past kit 3.
        g.DrawLines(Me.getTccLiqPen(li.Length), New Point() {
                    New Point(tcc.V4TCTC_LiqBr3Offset.X + bofx, tcc.V4TCTC_LiqStartP.Y + bofy - _ds.BrOffsetY),
                    New Point(tcc.V4TCTC_LiqToDxkP.X + bofx + _ds.DxKitOffsetX, tcc.V4TCTC_LiqStartP.Y + bofy - _ds.BrOffsetY),
                    New Point(tcc.V4TCTC_LiqToDxkP.X + bofx + _ds.DxKitOffsetX, tcc.V4TCTC_LiqToDxkP.Y)
        })
        Me.drawFarPipeInfo(g, li, tcc.V4TCTC_LiqInfoToDxkP.X + bofx + _ds.DxKitOffsetX, tcc.V4TCTC_LiqInfoToDxkP.Y)
        Me.drawBranchR(g, tcc.V4TCTC_LiqBr3Offset.X + bofx, tcc.V4TCTC_LiqStartP.Y + bofy)

        If _document.Properties.ShowBranchName Then
            Me.drawStringFar(g, _values.TCCPipes.V4TCTC_LiqBranch(3), tcc.V4TCTC_LiqBr3Offset.X + tcc.V4TCTC_BrTopTxtOffset.X + bofx, tcc.V4TCTC_LiqStartP.Y + tcc.V4TCTC_BrTopTxtOffset.Y + bofy, Nothing, Nothing)
        End If

        'Br to DX and AHU
        bofx = 0
        ' sofy restarts for the AHU-to-kit rows and drops by CInt(BrOffsetY × 2.5) per kit, e.g.
        ' BrOffsetY 10 gives 60, 35, 10, -15. CInt rounds halves to even, so BrOffsetY 5 steps by
        ' 12, not 13.
        sofy = _ds.BrOffsetY * 6
        For Each dx In _values.DxkitList
            'v4tctc 改版
            g.DrawLines(tcc.GasTubeLPen, New Point() {
                        New Point(tcc.GasFrAhuP.X, tcc.GasFrAhuP.Y + sofy),
                        New Point(tcc.RedX + tcc.V4TCTC_LiqRedXOffset, tcc.GasFrAhuP.Y + sofy)
            })
            ' A blank PipeInfo stands in when a kit has no AHU_to_Dx entry, so the pen lookup
            ' below still receives a Length value.
            li = New PipeInfo
            If _values.TCCPipes.V4TCTC_AHU_to_Dx.ContainsKey(dx.Key) Then
                li = _values.TCCPipes.V4TCTC_AHU_to_Dx(dx.Key)
            End If

            ' Line from the reducer to the kit: horizontal at this kit's row, then straight down
            ' to the kit's fixed Y.
            g.DrawLines(Me.getTccLiqPen(li.Length), New Point() {
                        New Point(tcc.RedX + tcc.V4TCTC_LiqRedXOffset, tcc.GasFrAhuP.Y + sofy),
                        New Point(tcc.GasToDxkP.X + bofx, tcc.GasFrAhuP.Y + sofy),
                        New Point(tcc.GasToDxkP.X + bofx, tcc.GasToDxkP.Y)
            })
            Me.drawReducer(g, tcc.RedX + tcc.V4TCTC_LiqRedXOffset, tcc.GasFrAhuP.Y + sofy)
            ' The size label is drawn only when the pipe has a non-empty length text.
            If li.Length <> "" Then
                Me.drawPipeInfo(g, li, tcc.V4TCTC_LiqInfoToAhuP.X + bofx, tcc.V4TCTC_LiqInfoToAhuP.Y)
            End If
            ' Kit image and title share the kit column offset bofx with the pipe above them.
            Me.drawDXkitImage(g, drawImg, _ds.DxKitImgX + bofx, _ds.DxKitImgY)
            Me.drawString(g, dx.Value.Title, _ds.DxKitTxtX + bofx, _ds.DxKitTxtY, Nothing, Nothing)
            bofx += _ds.DxKitOffsetX
            sofy -= CInt(_ds.BrOffsetY * 2.5)

        Next
        'draw fan

        Dim pen As New Pen(Color.Black, 5)

        ' A custom AHU image is drawn at its own point and size, but the frame below always uses
        ' the layout's default rectangle.
        If _values.AhuImg Is Nothing Then
            g.DrawImage(tcc.AhuImg, tcc.AhuImgP.X, tcc.AhuImgP.Y, tcc.AhuImgSize.Width, tcc.AhuImgSize.Height)
        Else
            g.DrawImage(_values.AhuImg, _values.AhuImgPt.X, _values.AhuImgPt.Y, _values.AhuImgSize.Width, _values.AhuImgSize.Height)
        End If
        g.DrawRectangle(pen, tcc.AhuImgP.X, tcc.AhuImgP.Y, tcc.AhuImgSize.Width, tcc.AhuImgSize.Height)
        pen.Dispose()

        Me.drawString(g, _values.AHUName, tcc.AhuTxtP.X, tcc.AhuTxtP.Y, tcc.AhuTxtFont, Nothing)

        ' Clears only the local alias; the layout object itself is untouched.
        tcc = Nothing
    End Sub
    ''' <summary>
    ''' TCCTC6 Gas Kit
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub DrawDXKitByV5TCTC(ByVal g As Graphics)
        ' Same one-time image fetch as the V4 variant, reused for each kit in the Br-to-Dxkit
        ' loop.
        Dim drawImg = _document.ImageManager.GetImage(_values.ImageName)

        Dim tcc = _ds.TCC
        Dim pipe As PipeInfo

        '畫標題和機型
        Me.drawString(g, _values.DrawingNumber, _ds.TitleX, _ds.TitleY, Nothing, Nothing)

        '處理氣
        g.DrawLines(tcc.GasTubeLPen, New Point() {
            New Point(tcc.TCTC6_StartP.X, tcc.TCTC6_StartP.Y),
            New Point(tcc.TCTC6_StartP.X + tcc.TCTC6_FirstTubeLen, tcc.TCTC6_StartP.Y)
        })
        Me.drawString(g, _values.GasDiameter, tcc.TCTC6_InfoP.X, tcc.TCTC6_InfoP.Y, Nothing, Nothing)

        '處理液
        g.DrawLines(tcc.LiqTubePen, New Point() {
            New Point(tcc.TCTC6_StartP.X, tcc.TCTC6_StartP.Y + tcc.TCTC6_LiqOffsetY),
            New Point(tcc.TCTC6_StartP.X + tcc.TCTC6_FirstTubeLen, tcc.TCTC6_StartP.Y + tcc.TCTC6_LiqOffsetY)
        })
        ' Liquid geometry mirrors the gas geometry shifted down by TCTC6_LiqOffsetY throughout
        ' this sub.
        Me.drawString(g, _values.LiqDiameter, tcc.TCTC6_InfoP.X, tcc.TCTC6_InfoP.Y + tcc.TCTC6_LiqOffsetY, Nothing, Nothing)
        '管路
        '畫 Br1 氣 和 Br2 氣
        pipe = _values.TCCPipes.TCTC6_Br_to_Br_gas(0)
        ' Straight line from branch 0's upper outlet to branch point 1; the label is placed from
        ' the zero-based TCTC6_GasInfoBrToBrPs table.
        g.DrawLines(Me.getTccGasLPen(pipe.Length), New Point() {
            New Point(tcc.TCTC6_BrPs(0).X, tcc.TCTC6_BrPs(0).Y - Me._ds.BrOffsetY),
            tcc.TCTC6_BrPs(1)
        })
        Me.drawFarHzPipeInfo(g, pipe, tcc.TCTC6_GasInfoBrToBrPs(0).X, tcc.TCTC6_GasInfoBrToBrPs(0).Y)

        pipe = _values.TCCPipes.TCTC6_Br_to_Br_gas(1)
        ' Branch 0's lower outlet goes right by the elbow offset, down to branch point 3's height,
        ' then into point 3.
        g.DrawLines(Me.getTccGasLPen(pipe.Length), New Point() {
            New Point(tcc.TCTC6_BrPs(0).X, tcc.TCTC6_BrPs(0).Y + Me._ds.BrOffsetY),
            New Point(tcc.TCTC6_BrPs(0).X + tcc.TCTC6_GasBrToBrElboXs(0), tcc.TCTC6_BrPs(0).Y + Me._ds.BrOffsetY),
            New Point(tcc.TCTC6_BrPs(0).X + tcc.TCTC6_GasBrToBrElboXs(0), tcc.TCTC6_BrPs(3).Y),
            tcc.TCTC6_BrPs(3)
        })
        Me.drawPipeInfo(g, pipe, tcc.TCTC6_GasInfoBrToBrPs(2).X, tcc.TCTC6_GasInfoBrToBrPs(2).Y)

        pipe = _values.TCCPipes.TCTC6_Br_to_Br_gas(2)
        ' Same shape from branch point 1's lower outlet to branch point 4, using the second elbow
        ' offset.
        g.DrawLines(Me.getTccGasLPen(pipe.Length), New Point() {
            New Point(tcc.TCTC6_BrPs(1).X, tcc.TCTC6_BrPs(1).Y + Me._ds.BrOffsetY),
            New Point(tcc.TCTC6_BrPs(1).X + tcc.TCTC6_GasBrToBrElboXs(1), tcc.TCTC6_BrPs(1).Y + Me._ds.BrOffsetY),
            New Point(tcc.TCTC6_BrPs(1).X + tcc.TCTC6_GasBrToBrElboXs(1), tcc.TCTC6_BrPs(4).Y),
            tcc.TCTC6_BrPs(4)
        })
        Me.drawPipeInfo(g, pipe, tcc.TCTC6_GasInfoBrToBrPs(3).X, tcc.TCTC6_GasInfoBrToBrPs(3).Y)

        '畫 Br1 液 和 Br2 液
        pipe = _values.TCCPipes.TCTC6_Br_to_Br_liq(0)
        ' Liquid twin of the first gas branch-to-branch line, with every Y moved by
        ' TCTC6_LiqOffsetY.
        g.DrawLines(Me.getTccLiqPen(pipe.Length), New Point() {
            New Point(tcc.TCTC6_BrPs(0).X, tcc.TCTC6_BrPs(0).Y - Me._ds.BrOffsetY + tcc.TCTC6_LiqOffsetY),
            New Point(tcc.TCTC6_BrPs(1).X, tcc.TCTC6_BrPs(1).Y + tcc.TCTC6_LiqOffsetY)
        })
        Me.drawFarHzPipeInfo(g, pipe, tcc.TCTC6_LiqInfoBrToBrPs(0).X, tcc.TCTC6_LiqInfoBrToBrPs(0).Y)

        pipe = _values.TCCPipes.TCTC6_Br_to_Br_liq(1)
        g.DrawLines(Me.getTccLiqPen(pipe.Length), New Point() {
            New Point(tcc.TCTC6_BrPs(0).X, tcc.TCTC6_BrPs(0).Y + Me._ds.BrOffsetY + tcc.TCTC6_LiqOffsetY),
            New Point(tcc.TCTC6_BrPs(0).X + tcc.TCTC6_LiqBrToBrElboXs(0), tcc.TCTC6_BrPs(0).Y + Me._ds.BrOffsetY + tcc.TCTC6_LiqOffsetY),
            New Point(tcc.TCTC6_BrPs(0).X + tcc.TCTC6_LiqBrToBrElboXs(0), tcc.TCTC6_BrPs(3).Y + tcc.TCTC6_LiqOffsetY),
            New Point(tcc.TCTC6_BrPs(3).X, tcc.TCTC6_BrPs(3).Y + tcc.TCTC6_LiqOffsetY)
        })
        Me.drawFarPipeInfo(g, pipe, tcc.TCTC6_LiqInfoBrToBrPs(2).X, tcc.TCTC6_LiqInfoBrToBrPs(2).Y)

        pipe = _values.TCCPipes.TCTC6_Br_to_Br_liq(2)
        g.DrawLines(Me.getTccLiqPen(pipe.Length), New Point() {
            New Point(tcc.TCTC6_BrPs(1).X, tcc.TCTC6_BrPs(1).Y + Me._ds.BrOffsetY + tcc.TCTC6_LiqOffsetY),
            New Point(tcc.TCTC6_BrPs(1).X + tcc.TCTC6_LiqBrToBrElboXs(1), tcc.TCTC6_BrPs(1).Y + Me._ds.BrOffsetY + tcc.TCTC6_LiqOffsetY),
            New Point(tcc.TCTC6_BrPs(1).X + tcc.TCTC6_LiqBrToBrElboXs(1), tcc.TCTC6_BrPs(4).Y + tcc.TCTC6_LiqOffsetY),
            New Point(tcc.TCTC6_BrPs(4).X, tcc.TCTC6_BrPs(4).Y + tcc.TCTC6_LiqOffsetY)
        })
        Me.drawFarPipeInfo(g, pipe, tcc.TCTC6_LiqInfoBrToBrPs(3).X, tcc.TCTC6_LiqInfoBrToBrPs(3).Y)

        '畫 Br 到 AHU 和 Dxkit
        Dim bsms As Integer() = New Integer() {3, -3, 4, -4, -1}
        Dim pt1 As Point
        Dim pt2 As Point
        Dim rct As Rectangle
        Dim sf As StringFormat
        Dim pen As Pen
        Dim sofx As Integer

        sofx = 0

        ' bsms picks the source for pipe i: the absolute value indexes TCTC6_BrPs and the sign
        ' picks the outlet (positive is below, negative above). So i = 0 to 4 use point 3 low,
        ' point 3 high, point 4 low, point 4 high and point 1 high. Only five entries exist, so a
        ' sixth pipe raises IndexOutOfRangeException.
        For i = 0 To Me._values.TCCPipes.TCTC6_Br_to_AHU.Count - 1
            pt1 = tcc.TCTC6_BrPs(Math.Abs(bsms(i)))
            pt1.Y += (Me._ds.BrOffsetY) * If(bsms(i) < 0, -1, 1)
            ' pt2 sits TCTC6_AHUPipeLen above the AHU box top, in this kit's column; the pipe runs
            ' horizontally at the outlet height, then vertically to pt2.
            pt2 = New Point(Me._ds.DxKitImgX + tcc.TCTC6_AHUGasPipeOffsetX + sofx, tcc.TCTC6_AHUDmP.Y - tcc.TCTC6_AHUPipeLen)
            pipe = Me._values.TCCPipes.TCTC6_Br_to_AHU(i)

            g.DrawLines(Me.getTccGasLPen(pipe.Length), New Point() {
                pt1,
                New Point(pt2.X, pt1.Y),
                pt2
            })
            Me.drawPipeInfo(g, pipe, tcc.TCTC6_GasInfoToAhuP.X + sofx, tcc.TCTC6_GasInfoToAhuP.Y)
            ' Plain stub from the reducer down to the AHU box top.
            g.DrawLines(tcc.GasTubeLPen, New Point() {
                pt2, New Point(pt2.X, tcc.TCTC6_AHUDmP.Y)
            })

            Me.drawReducerUp(g, pt2.X, pt2.Y)

            ' The liquid side mirrors this below the box: a stub from the box bottom down
            ' TCTC6_AHUPipeLen, then a length-coloured pipe down to the kit image's vertical
            ' middle.
            pt2 = New Point(Me._ds.DxKitImgX + tcc.TCTC6_AHULiqPipeOffsetX + sofx, tcc.TCTC6_AHUDmP.Y + tcc.TCTC6_AHUDmS.Height + tcc.TCTC6_AHUPipeLen)
            g.DrawLines(tcc.GasTubeLPen, New Point() {
                New Point(pt2.X, pt2.Y - tcc.TCTC6_AHUPipeLen), pt2
            })
            ' Indexed by the same i, so TCTC6_Dx_to_AHU needs at least as many entries as
            ' TCTC6_Br_to_AHU.
            pipe = Me._values.TCCPipes.TCTC6_Dx_to_AHU(i)
            g.DrawLines(Me.getTccLiqPen(pipe.Length), New Point() {
                pt2, New Point(pt2.X, Me._ds.DxKitImgY + CInt(Me._ds.DxKitImgHeight / 2))
            })
            Me.drawPipeInfo(g, pipe, tcc.TCTC6_LiqInfoDxToAhuP.X + sofx, tcc.TCTC6_LiqInfoDxToAhuP.Y)
            Me.drawReducerDw(g, pt2.X, pt2.Y)

            sofx += Me._ds.DxKitOffsetX
        Next

        '畫出 AHUdm
        rct = New Rectangle(tcc.TCTC6_AHUDmP.X, tcc.TCTC6_AHUDmP.Y, tcc.TCTC6_AHUDmS.Width - Me._ds.DxKitOffsetX, tcc.TCTC6_AHUDmS.Height)
        sf = New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        pen = New Pen(Brushes.Black, 1)
        g.FillRectangle(Brushes.AliceBlue, rct)
        g.DrawRectangle(pen, rct)
        g.DrawString("AHU", Me._ds.DefaultFont, Brushes.Black, rct, sf)
        sf.Dispose()
        ' Connector from the small AHU image's right edge (it is drawn half width, so StartP.X +
        ' Width \ 2) to the box's left edge at box mid-height.
        g.DrawLines(pen, New Point() {
            New Point(tcc.TCTC6_StartP.X + (tcc.AhuImgSize.Width \ 2), tcc.TCTC6_AHUDmP.Y + (tcc.TCTC6_AHUDmS.Height \ 2)),
            New Point(tcc.TCTC6_AHUDmP.X, tcc.TCTC6_AHUDmP.Y + (tcc.TCTC6_AHUDmS.Height \ 2))
        })
        pen.Dispose()

        '畫出 Ahu 小圖
        pen = New Pen(Color.Black, 2)
        If Me._values.AhuImg Is Nothing Then
            ' The default image is shrunk to half size. A custom image is also halved and centred
            ' in that half-size frame: with default width 200 and custom width 120, it is 60 wide
            ' at StartP.X + 50 - 30.
            g.DrawImage(tcc.AhuImg, tcc.TCTC6_StartP.X, tcc.TCTC6_AHUDmP.Y, tcc.AhuImgSize.Width \ 2, tcc.AhuImgSize.Height \ 2)
        Else
            g.DrawImage(Me._values.AhuImg, tcc.TCTC6_StartP.X + (tcc.AhuImgSize.Width \ 4) - (Me._values.AhuImgSize.Width \ 4), _
                        tcc.TCTC6_AHUDmP.Y + (tcc.AhuImgSize.Height \ 4) - (Me._values.AhuImgSize.Height \ 4), Me._values.AhuImgSize.Width \ 2, Me._values.AhuImgSize.Height \ 2)
        End If
        rct = New Rectangle(tcc.TCTC6_StartP.X, tcc.TCTC6_AHUDmP.Y, tcc.AhuImgSize.Width \ 2, tcc.AhuImgSize.Height \ 2)
        g.DrawRectangle(pen, rct)
        pen.Dispose()
        sf = New StringFormat()
        sf.Alignment = StringAlignment.Far
        sf.LineAlignment = StringAlignment.Far
        ' The AHU name is aligned to the frame's bottom-right corner.
        g.DrawString(Me._values.AHUName, Me._ds.DefaultFont, Brushes.Black, rct, sf)
        sf.Dispose()

        '畫 Br 到 Dxkit
        sofx = 0
        ' Liquid Br-to-Dxkit pipes reuse the same bsms mapping shifted by TCTC6_LiqOffsetY. Kit
        ' titles are read from DxkitList at key i + 1, since that list is keyed from 1.
        For i = 0 To Me._values.TCCPipes.TCTC6_Br_to_Dx.Count - 1
            pt1 = tcc.TCTC6_BrPs(Math.Abs(bsms(i)))
            pt1.Y += tcc.TCTC6_LiqOffsetY + (Me._ds.BrOffsetY * If(bsms(i) < 0, -1, 1))
            pipe = Me._values.TCCPipes.TCTC6_Br_to_Dx(i)

            g.DrawLines(Me.getTccLiqPen(pipe.Length), New Point() {
                pt1,
                New Point(Me._ds.DxKitImgX + tcc.TCTC6_DxLiqPipeOffsetX + sofx, pt1.Y),
                New Point(Me._ds.DxKitImgX + tcc.TCTC6_DxLiqPipeOffsetX + sofx, Me._ds.DxKitImgY + CInt(Me._ds.DxKitImgHeight / 2))
            })
            Me.drawFarPipeInfo(g, pipe, tcc.TCTC6_LiqInfoToDxP.X + sofx, tcc.TCTC6_LiqInfoToDxP.Y)
            Me.drawDXkitImage(g, drawImg, Me._ds.DxKitImgX + sofx, Me._ds.DxKitImgY)
            Me.drawStringFar(g, Me._values.DxkitList.Item(i + 1).Title, tcc.TCTC6_DxKitTxtP.X + sofx, tcc.TCTC6_DxKitTxtP.Y, Nothing, Nothing)

            sofx += Me._ds.DxKitOffsetX
        Next

        '畫 Br
        Dim spt As Point

        ' Up to four branch symbols map i = 0, 1, 2, 3 to points 0, 1, 3, 4; extra TCTC6_Branch
        ' entries are ignored by Exit For. Each symbol is drawn on both the gas and the liquid
        ' line.
        For i = 0 To Me._values.TCCPipes.TCTC6_Branch.Count - 1
            Select Case i
                Case 0
                    spt = tcc.TCTC6_BrPs(0)
                Case 1
                    spt = tcc.TCTC6_BrPs(1)
                Case 2
                    spt = tcc.TCTC6_BrPs(3)
                Case 3
                    spt = tcc.TCTC6_BrPs(4)
                Case Else
                    Exit For
            End Select

            Me.drawBranchR(g, spt.X, spt.Y)
            Me.drawBranchR(g, spt.X, spt.Y + tcc.TCTC6_LiqOffsetY)

            If (Me._document.Properties.ShowBranchName) Then
                ' The first branch name goes through drawStringCenter; the rest go through
                ' drawString at the same offset.
                If (i = 0) Then
                    Me.drawStringCenter(g, Me._values.TCCPipes.TCTC6_Branch(i), spt.X, spt.Y + tcc.TCTC6_BrTopTxtOffsetY, Nothing, Nothing)
                Else
                    Me.drawString(g, Me._values.TCCPipes.TCTC6_Branch(i), spt.X, spt.Y + tcc.TCTC6_BrTopTxtOffsetY, Nothing, Nothing)
                End If
            End If
        Next
        tcc = Nothing
    End Sub

End Class
