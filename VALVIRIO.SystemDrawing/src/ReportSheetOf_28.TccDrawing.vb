' Draws the gas and liquid pipe diagrams that link a main unit, DX kits and AHUs, with one private
' routine for each of the four layouts, DrawDXKitByTccPt1 to DrawDXKitByTccPt4. Each routine reads
' pens, coordinates and offsets from _ds.TCC and _ds, pipe lengths and labels from
' _values.TCCPipes, and kits from _values.DxkitList, and paints onto the supplied Graphics. Every
' routine starts with the title and ends with the AHU image, its frame and the AHU name. Multi-kit
' layouts walk the kit list with running offsets: each kit shifts right by DxKitOffsetX, and
' branch legs step vertically by multiples of BrOffsetY so they fan out around a trunk drawn by
' drawBranch or drawBranchR. In the per-kit loops, a kit key with no pipe entry gets a new
' PipeInfo, so its line is drawn but its length label is skipped.
Partial Public Class ReportSheetOf_28
    Inherits ReportSheet

#Region "Fields"
#End Region

#Region "Subs"
    ''' <summary>
    ''' 主機出風透絞出風方式第一點繪製函數
    ''' </summary>
    Private Sub DrawDXKitByTccPt1(g As Graphics)
        ' The kit image is looked up once and reused for every kit drawn in this routine.
        Dim KitImg As Image = _document.ImageManager.GetImage(_values.ImageName)
        With _ds.TCC
            '標題
            drawString(g, _values.DrawingNumber, _ds.TitleX, _ds.TitleY)
            '瓦斯管 (主機-配管區)
            g.DrawLines(.GasTubeLPen, New Point() {New Point(.GasStartP.X, .GasStartP.Y), New Point(.GasToAhuP.X, .GasToAhuP.Y)})
            ' The reducer is placed at RedX on the gas start row, the same X where the lower
            ' AHU-to-kit run switches from the fixed gas pen to the length-dependent pen.
            drawReducer(g, .RedX, .GasStartP.Y)
            drawStringFar(g, _values.GasDiameter, .GasInfoP.X, .GasInfoP.Y)
            '瓦斯管 (配管-DxKit)
            g.DrawLines(.GasTubeLPen, New Point() {New Point(.GasFrAhuP.X, .GasFrAhuP.Y), New Point(.RedX, .GasFrAhuP.Y)})
            Dim AhuToKitPipe As PipeInfo = _values.TCCPipes.Pt1_AhuToKit
            ' The AHU-to-kit run is an L shape: horizontal from RedX to the kit column, then
            ' vertical to GasToDxkP.Y. getTccLiqPen picks its pen from the pipe's length string.
            g.DrawLines(getTccLiqPen(AhuToKitPipe.Length), New Point() {New Point(.RedX, .GasFrAhuP.Y), New Point(.GasToDxkP.X, .GasFrAhuP.Y), New Point(.GasToDxkP.X, .GasToDxkP.Y)})
            ' The reducer is drawn after the line so its symbol sits over the joint at RedX.
            drawReducer(g, .RedX, .GasFrAhuP.Y)
            drawFarPipeInfo(g, AhuToKitPipe, .Pt1_GasInfoToDxkP.X, .Pt1_GasInfoToDxkP.Y)
            '液體管 (主機-DxKit)
            g.DrawLines(.LiqTubePen, New Point() {New Point(.LiqStartP.X, .LiqStartP.Y), New Point(.LiqToDxkP.X, .LiqStartP.Y), New Point(.LiqToDxkP.X, .LiqToDxkP.Y)})
            drawStringFar(g, _values.LiqDiameter, .LiqInfoP.X, .LiqInfoP.Y)
            'Dxkit
            For Each dxKit In _values.DxkitList.Values
                drawDXkitImage(g, KitImg, _ds.DxKitImgX, _ds.DxKitImgY)
                drawString(g, dxKit.Title, _ds.DxKitTxtX, _ds.DxKitTxtY)
            Next
            '箱型箭頭
            Dim p As New Pen(Color.Black, 5)
            ' When _values carries no AHU image, the layout's default image is drawn at the layout
            ' position. Otherwise the supplied image is drawn at its own point and size.
            If _values.AhuImg Is Nothing Then
                g.DrawImage(.AhuImg, .AhuImgP.X, .AhuImgP.Y, .AhuImgSize.Width, .AhuImgSize.Height)
            Else
                g.DrawImage(_values.AhuImg, _values.AhuImgPt.X, _values.AhuImgPt.Y, _values.AhuImgSize.Width, _values.AhuImgSize.Height)
            End If
            ' The frame always uses the layout's AHU position and size, whichever image was drawn
            ' above.
            g.DrawRectangle(p, .AhuImgP.X, .AhuImgP.Y, .AhuImgSize.Width, .AhuImgSize.Height)
            ' The pen is created for each call, so it is disposed here once the frame is drawn.
            p.Dispose()
            'AHU名稱
            drawString(g, _values.AHUName, .AhuTxtP.X, .AhuTxtP.Y, .AhuTxtFont)
        End With
    End Sub
    ''' <summary>
    ''' 主機出風透絞出風方式第二點繪製函數
    ''' </summary>
    Private Sub DrawDXKitByTccPt2(g As Graphics)
        Dim KitImg As Image = _document.ImageManager.GetImage(_values.ImageName)
        With _ds.TCC
            '標題
            drawString(g, _values.DrawingNumber, _ds.TitleX, _ds.TitleY)
            '瓦斯管 (主機-配管區)
            g.DrawLines(.GasTubeLPen, New Point() {New Point(.GasStartP.X, .GasStartP.Y), New Point(.GasToAhuP.X, .GasToAhuP.Y)})
            drawReducer(g, .RedX, .GasStartP.Y)
            drawStringFar(g, _values.GasDiameter, .GasInfoP.X, .GasInfoP.Y)
            '液體管 (主機-分歧管-DxKit)
            Dim offsetX As Integer = 0
            ' offsetX moves each kit right by DxKitOffsetX, and offsetY starts at +BrOffsetY and
            ' falls by 2×BrOffsetY per kit. With BrOffsetY = 10, the legs leave at LiqStartP.Y +
            ' 10, then −10, −30 and so on, so the first two straddle the trunk row.
            Dim offsetY As Integer = _ds.BrOffsetY
            For Each Dxkit As KeyValuePair(Of Integer, DxkitValue) In _values.DxkitList
                Dim TccLiqPipe As New PipeInfo
                ' A key missing from Pt2_LiqToKit keeps the new PipeInfo, so the leg is still
                ' drawn with a pen chosen from its length but gets no label.
                If _values.TCCPipes.Pt2_LiqToKit.ContainsKey(Dxkit.Key) Then TccLiqPipe = _values.TCCPipes.Pt2_LiqToKit(Dxkit.Key)
                ' Each leg runs from LiqBrX on its offset row across to the kit's shifted column,
                ' then vertically to LiqToDxkP.Y.
                g.DrawLines(getTccLiqPen(TccLiqPipe.Length), New Point() {New Point(.LiqBrX, .LiqStartP.Y + offsetY), New Point(.LiqToDxkP.X + offsetX, .LiqStartP.Y + offsetY), New Point(.LiqToDxkP.X + offsetX, .LiqToDxkP.Y)})
                If TccLiqPipe.Length <> "" Then drawFarPipeInfo(g, TccLiqPipe, .LiqInfoToDxP.X + offsetX, .LiqInfoToDxP.Y)
                offsetX += _ds.DxKitOffsetX
                offsetY -= _ds.BrOffsetY * 2
            Next
            ' drawBranch is called after all legs, on the unshifted row LiqStartP.Y and spanning
            ' LiqStartP.X to LiqBrX, so it meets the legs fanned out around that row.
            drawBranch(g, .LiqTubePen, .LiqStartP.Y, .LiqStartP.X, .LiqBrX)
            ' The branch name is only printed when the document's ShowBranchName property is on.
            If _document.Properties.ShowBranchName Then drawString(g, _values.TCCPipes.Pt2_LiqBranch, .LiqBrTxtP.X, .LiqBrTxtP.Y)
            drawStringFar(g, _values.LiqDiameter, .LiqInfoP.X, .LiqInfoP.Y)
            '瓦斯管 (分歧管-DxKit)
            g.DrawLines(.GasTubeLPen, New Point() {New Point(.GasFrAhuP.X, .GasFrAhuP.Y), New Point(.RedX, .GasFrAhuP.Y)})
            offsetX = 0
            ' The offsets are reset so the gas legs fan out from Pt2_GasBrToDxkX in the same
            ' pattern as the liquid legs.
            offsetY = _ds.BrOffsetY
            For Each Dxkit As KeyValuePair(Of Integer, DxkitValue) In _values.DxkitList
                Dim TccGasPipe As New PipeInfo
                If _values.TCCPipes.Pt2_GasToKit.ContainsKey(Dxkit.Key) Then TccGasPipe = _values.TCCPipes.Pt2_GasToKit(Dxkit.Key)
                g.DrawLines(getTccLiqPen(TccGasPipe.Length), New Point() {New Point(.Pt2_GasBrToDxkX, .GasFrAhuP.Y + offsetY), New Point(.GasToDxkP.X + offsetX, .GasFrAhuP.Y + offsetY), New Point(.GasToDxkP.X + offsetX, .GasToDxkP.Y)})
                If TccGasPipe.Length <> "" Then drawPipeInfo(g, TccGasPipe, .GasInfoToDxkP.X + offsetX, .GasInfoToDxkP.Y)
                'Dxkit
                drawDXkitImage(g, KitImg, _ds.DxKitImgX + offsetX, _ds.DxKitImgY)
                drawString(g, Dxkit.Value.Title, _ds.DxKitTxtX + offsetX, _ds.DxKitTxtY)
                ' The kit image and title use the same offsetX as this kit's gas and liquid legs,
                ' which keeps each kit aligned under its own column.
                offsetX += _ds.DxKitOffsetX
                offsetY -= _ds.BrOffsetY * 2
            Next
            '瓦斯管 (配管區-分歧管)
            Dim Pt2_GasBranchToAhu As PipeInfo = _values.TCCPipes.Pt2_AhuToBranch
            ' This draws the gas segment between RedX and the gas branch point on row GasFrAhuP.Y,
            ' using a pen chosen from the Pt2_AhuToBranch length. The reducer follows so it
            ' overlays the segment's start.
            drawBranch(g, getTccLiqPen(Pt2_GasBranchToAhu.Length), .GasFrAhuP.Y, .RedX, .Pt2_GasBrToDxkX)
            If _document.Properties.ShowBranchName Then drawString(g, _values.TCCPipes.Pt2_GasBranch, .Pt2_GasBrTxtToDxkXP.X, .Pt2_GasBrTxtToDxkXP.Y)
            drawReducer(g, .RedX, .GasFrAhuP.Y)
            drawFarPipeInfo(g, Pt2_GasBranchToAhu, .Pt2_GasInfoFrAhuP.X, .Pt2_GasInfoFrAhuP.Y)
            '箱型箭頭
            Dim p As New Pen(Color.Black, 5)
            If _values.AhuImg Is Nothing Then
                g.DrawImage(.AhuImg, .AhuImgP.X, .AhuImgP.Y, .AhuImgSize.Width, .AhuImgSize.Height)
            Else
                g.DrawImage(_values.AhuImg, _values.AhuImgPt.X, _values.AhuImgPt.Y, _values.AhuImgSize.Width, _values.AhuImgSize.Height)
            End If
            g.DrawRectangle(p, .AhuImgP.X, .AhuImgP.Y, .AhuImgSize.Width, .AhuImgSize.Height)
            p.Dispose()
            'AHU名稱
            drawString(g, _values.AHUName, .AhuTxtP.X, .AhuTxtP.Y, .AhuTxtFont)
        End With
    End Sub
    ''' <summary>
    ''' 主機出風透絞出風方式第三點繪製函數
    ''' </summary>
    Private Sub DrawDXKitByTccPt3(g As Graphics)
        Dim KitImg As Image = _document.ImageManager.GetImage(_values.ImageName)
        With _ds.TCC
            '標題
            drawString(g, _values.DrawingNumber, _ds.TitleX, _ds.TitleY)
            Dim offsetX As Integer = 0
            Dim offsetY As Integer = _ds.BrOffsetY * 5
            ' tmpGasStartOffsetY is advanced by GasOffsetY after each kit, so each kit's AHU gas
            ' row is drawn one GasOffsetY lower than the previous one.
            Dim tmpGasStartOffsetY As Integer = .GasStartOffsetY '瓦斯管(Ahu2向下分歧用)
            '瓦斯管 (主機-配管-箱型)
            g.DrawLines(.GasTubeLPen, New Point() {New Point(.GasStartP.X, .GasStartP.Y + tmpGasStartOffsetY), New Point(.GasBrToAhuX, .GasStartP.Y + tmpGasStartOffsetY)})
            drawStringFar(g, _values.GasDiameter, .GasInfoP.X, .GasInfoP.Y + tmpGasStartOffsetY)
            '記錄對應AHU的Dic
            Dim TccGasPipe As New Dictionary(Of Integer, PipeInfo)
            ' The dictionary is keyed by kit key, and entry k is the pipe into AHU k. The loop
            ' looks up Dxkit.Key and Dxkit.Key + 1, so with only keys 1 and 2 present it expects
            ' kits keyed 1 and 2.
            TccGasPipe.Add(1, _values.TCCPipes.Pt3_BranchToAhu1)
            drawFarPipeInfo(g, TccGasPipe(1), .Pt3_GasInfoToAhu1P.X, .Pt3_GasInfoToAhu1P.Y + tmpGasStartOffsetY)
            TccGasPipe.Add(2, _values.TCCPipes.Pt3_BranchToAhu2)
            drawFarPipeInfo(g, TccGasPipe(2), .Pt3_GasInfoToAhu2P.X, .Pt3_GasInfoToAhu2P.Y + tmpGasStartOffsetY)

            For Each Dxkit As KeyValuePair(Of Integer, DxkitValue) In _values.DxkitList '瓦斯管 (配管-DxKit)
                Dim StartY As Integer = .GasStartP.Y + tmpGasStartOffsetY
                Dim DownX As Integer = .GasDownX + offsetX - _ds.DxKitOffsetX
                Dim BrToAhuX As Integer = .GasBrToAhuX + offsetX
                Dim GasToAhuY As Integer = .GasToAhuP.Y + tmpGasStartOffsetY - _ds.BrOffsetY
                Dim BranchToKitX As Integer = .GasDownX + offsetX
                ' Key < Count selects every kit except the last, which relies on keys running from
                ' 1 to Count. With two kits, key 1 takes this branch and key 2 takes the Else.
                If Dxkit.Key < _values.DxkitList.Count Then '不是最後一個Dxkit的情況
                    ' This line leads into AHU k from BrToAhuX, starting one BrOffsetY above the
                    ' row, with a pen chosen from that AHU's pipe length. The next line adds the
                    ' fixed-pen stub from RedX to GasToAhuP.X.
                    g.DrawLines(getTccGasLPen(TccGasPipe(Dxkit.Key).Length), New Point() {New Point(BrToAhuX, StartY - _ds.BrOffsetY), New Point(.RedX, GasToAhuY)})
                    g.DrawLines(.GasTubeLPen, New Point() {New Point(.RedX, StartY - _ds.BrOffsetY), New Point(.GasToAhuP.X, GasToAhuY)})
                    drawReducer(g, .RedX, GasToAhuY)
                    Dim _Ynext = StartY + .GasOffsetY
                    ' Before the last kit, the leg is shortened by BrOffsetY. With GasOffsetY =
                    ' 100 and BrOffsetY = 10, it ends at StartY + 90, which is the next row's
                    ' StartY − 10, where the last kit's AHU line starts.
                    If Dxkit.Key = _values.DxkitList.Count - 1 Then _Ynext -= _ds.BrOffsetY
                    ' The downward leg goes right to BranchToKitX one BrOffsetY below the row,
                    ' drops to _Ynext, then runs to the next column's BrToAhuX. Its pen is chosen
                    ' from the next AHU's pipe length.
                    g.DrawLines(getTccGasLPen(TccGasPipe(Dxkit.Key + 1).Length), New Point() {New Point(BrToAhuX, StartY + _ds.BrOffsetY),
                                                                                                  New Point(BranchToKitX, StartY + _ds.BrOffsetY),
                                                                                                  New Point(BranchToKitX, _Ynext),
                                                                                                  New Point(BrToAhuX + _ds.DxKitOffsetX, _Ynext)})
                    ' The branch on row StartY spans from DownX to this column's BrToAhuX.
                    drawBranch(g, .GasTubeLPen, StartY, DownX, BrToAhuX)
                    If _document.Properties.ShowBranchName Then drawStringFar(g, _values.TCCPipes.Pt3_GasBranch, .GasBrTxtToAhuP.X + offsetX, .GasBrTxtToAhuP.Y + tmpGasStartOffsetY)
                Else '最後一個Dxkit的情況
                    ' For the last kit, DownX is GasDownX plus the previous offsetX, which is the
                    ' previous kit's BranchToKitX column. The line therefore starts where the
                    ' previous downward leg came down.
                    g.DrawLines(getTccGasLPen(TccGasPipe(Dxkit.Key).Length), New Point() {New Point(DownX, StartY - _ds.BrOffsetY), New Point(.RedX, GasToAhuY)})
                    g.DrawLines(.GasTubeLPen, New Point() {New Point(.RedX, StartY - _ds.BrOffsetY), New Point(.GasToAhuP.X, GasToAhuY)})
                    drawReducer(g, .RedX, GasToAhuY)
                End If
                offsetX += _ds.DxKitOffsetX
                offsetY -= _ds.BrOffsetY * 3
                ' The next kit moves one column right and one gas row lower.
                tmpGasStartOffsetY += .GasOffsetY
            Next

            offsetX = 0
            ' In the liquid pass, offsetY starts at LiqStartOffsetY and drops by BrOffsetY per
            ' kit.
            offsetY = .LiqStartOffsetY
            For Each Dxkit As KeyValuePair(Of Integer, DxkitValue) In _values.DxkitList '液體管 (主機-分歧管-Dxkit)
                Dim TccLiqPipe As New PipeInfo
                If _values.TCCPipes.Pt3_LiqToKit.ContainsKey(Dxkit.Key) Then TccLiqPipe = _values.TCCPipes.Pt3_LiqToKit(Dxkit.Key)
                Dim StartY As Integer = .LiqStartP.Y + offsetY
                Dim BrToDxkX As Integer = .LiqToDxkP.X + offsetX
                ' Non-last legs run at StartY + BrOffsetY and the last at StartY. With
                ' LiqStartOffsetY = 0 and BrOffsetY = 10, the first kit's leg is at +10 and the
                ' second at −10, straddling the trunk.
                If Dxkit.Key < _values.DxkitList.Count Then '不是最後一個Dxkit的情況
                    g.DrawLines(getTccLiqPen(TccLiqPipe.Length), New Point() {New Point(.LiqBrX, StartY + _ds.BrOffsetY), New Point(BrToDxkX, StartY + _ds.BrOffsetY), New Point(BrToDxkX, .LiqToDxkP.Y)})
                Else '最後一個Dxkit的情況
                    g.DrawLines(getTccLiqPen(TccLiqPipe.Length), New Point() {New Point(.LiqBrX, StartY), New Point(BrToDxkX, StartY), New Point(BrToDxkX, .LiqToDxkP.Y)})
                End If
                ' The label's Y stays fixed at the shifted liquid info row, and only X moves per
                ' kit.
                If TccLiqPipe.Length <> "" Then drawFarPipeInfo(g, TccLiqPipe, .LiqInfoToDxP.X + offsetX, .LiqInfoToDxP.Y + .LiqStartOffsetY)
                offsetX += _ds.DxKitOffsetX
                offsetY -= _ds.BrOffsetY
            Next
            ' The trunk and branch are drawn after the legs, on the row LiqStartP.Y +
            ' LiqStartOffsetY that the legs straddle.
            drawBranch(g, .LiqTubePen, .LiqStartP.Y + .LiqStartOffsetY, .LiqStartP.X, .LiqBrX)
            If _document.Properties.ShowBranchName Then drawString(g, _values.TCCPipes.Pt3_LiqBranch, .LiqBrTxtP.X, .LiqBrTxtP.Y + .LiqStartOffsetY)
            drawStringFar(g, _values.LiqDiameter, .LiqInfoP.X, .LiqInfoP.Y + .LiqStartOffsetY)

            offsetX = 0
            ' offsetY starts at 5×BrOffsetY and drops by 3×BrOffsetY per kit. With BrOffsetY = 10,
            ' the kit rows are +50, +20, −10, and each kit gets its own stub, reducer and L-shaped
            ' run into the kit.
            offsetY = _ds.BrOffsetY * 5
            For Each Dxkit As KeyValuePair(Of Integer, DxkitValue) In _values.DxkitList
                g.DrawLines(.GasTubeLPen, New Point() {New Point(.GasFrAhuP.X, .GasFrAhuP.Y + offsetY), New Point(.RedX, .GasFrAhuP.Y + offsetY)}) '瓦斯管 (分歧管-DxKit)
                Dim TccGasKitPipe As New PipeInfo
                If _values.TCCPipes.Pt3_GasToKit.ContainsKey(Dxkit.Key) Then TccGasKitPipe = _values.TCCPipes.Pt3_GasToKit(Dxkit.Key)
                g.DrawLines(getTccLiqPen(TccGasKitPipe.Length), New Point() {New Point(.RedX, .GasFrAhuP.Y + offsetY), New Point(.GasToDxkP.X + offsetX, .GasFrAhuP.Y + offsetY), New Point(.GasToDxkP.X + offsetX, .GasToDxkP.Y)})
                drawReducer(g, .RedX, .GasFrAhuP.Y + offsetY)
                If TccGasKitPipe.Length <> "" Then drawPipeInfo(g, TccGasKitPipe, .GasInfoToDxkP.X + offsetX, .GasInfoToDxkP.Y)
                'Dxkit
                drawDXkitImage(g, KitImg, _ds.DxKitImgX + offsetX, _ds.DxKitImgY)
                drawString(g, Dxkit.Value.Title, _ds.DxKitTxtX + offsetX, _ds.DxKitTxtY)
                offsetX += _ds.DxKitOffsetX
                offsetY -= _ds.BrOffsetY * 3
            Next

            Dim p As New Pen(Color.Black, 5)
            If _values.AhuImg Is Nothing Then
                g.DrawImage(.AhuImg, .AhuImgP.X, .AhuImgP.Y, .AhuImgSize.Width, .AhuImgSize.Height)
            Else
                g.DrawImage(_values.AhuImg, _values.AhuImgPt.X, _values.AhuImgPt.Y, _values.AhuImgSize.Width, _values.AhuImgSize.Height)
            End If
            g.DrawRectangle(p, .AhuImgP.X, .AhuImgP.Y, .AhuImgSize.Width, .AhuImgSize.Height)
            p.Dispose()
            'AHU名稱
            drawString(g, _values.AHUName, .AhuTxtP.X, .AhuTxtP.Y, .AhuTxtFont)
        End With
    End Sub
    ''' <summary>
    ''' 主機出風透絞出風方式第四點繪製函數
    ''' </summary>
    Private Sub DrawDXKitByTccPt4(g As Graphics)
        Dim KitImg As Image = _document.ImageManager.GetImage(_values.ImageName)
        With _ds.TCC
            '標題
            drawString(g, _values.DrawingNumber, _ds.TitleX, _ds.TitleY)
            Dim offsetX As Integer = 0
            Dim offsetY As Integer = _ds.BrOffsetY * 5
            ' As in the three-kit layout, each kit's AHU gas row is pushed down by GasOffsetY
            ' through this running offset.
            Dim tmpGasStartOffsetY As Integer = .GasStartOffsetY '瓦斯管(Ahu2向下分歧用)
            '瓦斯管 (主機-配管-箱型)
            g.DrawLines(.GasTubeLPen, New Point() {New Point(.GasStartP.X, .GasStartP.Y + tmpGasStartOffsetY), New Point(.GasBrToAhuX, .GasStartP.Y + tmpGasStartOffsetY)})
            drawStringFar(g, _values.GasDiameter, .GasInfoP.X, .GasInfoP.Y + tmpGasStartOffsetY)
            '記錄對應AHU的Dic
            Dim TccGasPipe As New Dictionary(Of Integer, PipeInfo)
            ' Entries 1 to 3 are the pipes into AHU 1 to 3, and entry 4 is the pipe between the
            ' upper and lower branches. The loop reads entries Key, Key + 1 and 4, so it expects
            ' kits keyed 1 to 3.
            TccGasPipe.Add(1, _values.TCCPipes.Pt4_GasBranchUpToAhu1)
            drawFarPipeInfo(g, TccGasPipe(1), .Pt4_GasInfoToAhu1P.X, .Pt4_GasInfoToAhu1P.Y + tmpGasStartOffsetY)
            TccGasPipe.Add(2, _values.TCCPipes.Pt4_GasBranchDownToAhu2)
            drawFarPipeInfo(g, TccGasPipe(2), .Pt4_GasInfoToAhu2P.X, .Pt4_GasInfoToAhu2P.Y + tmpGasStartOffsetY)
            TccGasPipe.Add(3, _values.TCCPipes.Pt4_GasBranchDownToAhu3)
            drawFarPipeInfo(g, TccGasPipe(3), .Pt4_GasInfoToAhu3P.X, .Pt4_GasInfoToAhu3P.Y + tmpGasStartOffsetY)
            TccGasPipe.Add(4, _values.TCCPipes.Pt4_GasBranchUpToBranchDown)
            drawFarPipeInfo(g, TccGasPipe(4), .Pt4_GasInfoBrToBrP.X, .Pt4_GasInfoBrToBrP.Y + tmpGasStartOffsetY)

            For Each Dxkit As KeyValuePair(Of Integer, DxkitValue) In _values.DxkitList '瓦斯管 (配管-DxKit)
                Dim StartY As Integer = .GasStartP.Y + tmpGasStartOffsetY
                Dim DownX As Integer = .GasDownX + offsetX - _ds.DxKitOffsetX
                Dim BrToAhuX As Integer = .GasBrToAhuX + offsetX
                Dim GasToAhuY As Integer = .GasToAhuP.Y + tmpGasStartOffsetY - _ds.BrOffsetY
                Dim BranchToKitX As Integer = .GasDownX + offsetX
                If Dxkit.Key < _values.DxkitList.Count Then '不是最後一個Dxkit的情況
                    g.DrawLines(getTccGasLPen(TccGasPipe(Dxkit.Key).Length), New Point() {New Point(BrToAhuX, StartY - _ds.BrOffsetY), New Point(.RedX, GasToAhuY)})
                    g.DrawLines(.GasTubeLPen, New Point() {New Point(.RedX, StartY - _ds.BrOffsetY), New Point(.GasToAhuP.X, GasToAhuY)})
                    drawReducer(g, .RedX, GasToAhuY)
                    Dim _Ynext = StartY + .GasOffsetY
                    If Dxkit.Key = _values.DxkitList.Count - 1 Then _Ynext -= _ds.BrOffsetY
                    '第一台出風方式 (由4開始轉方向)
                    Dim tmpPipes As Pen
                    ' The first kit's downward leg uses entry 4, the pipe between the branches.
                    ' Later non-last kits use entry Key + 1, the next AHU's pipe.
                    If Dxkit.Key = 1 Then
                        tmpPipes = getTccGasLPen(TccGasPipe(4).Length)
                    Else
                        tmpPipes = getTccGasLPen(TccGasPipe(Dxkit.Key + 1).Length)
                    End If
                    g.DrawLines(tmpPipes, New Point() {New Point(BrToAhuX, StartY + _ds.BrOffsetY),
                                                                                                  New Point(BranchToKitX, StartY + _ds.BrOffsetY),
                                                                                                  New Point(BranchToKitX, _Ynext),
                                                                                                  New Point(BrToAhuX + _ds.DxKitOffsetX, _Ynext)})
                    ' This layout uses drawBranchR at the leg junction (BrToAhuX, StartY). Branch
                    ' names are indexed per kit key from Pt4_GasBranch.
                    drawBranchR(g, BrToAhuX, StartY)
                    If _document.Properties.ShowBranchName Then drawStringFar(g, _values.TCCPipes.Pt4_GasBranch(Dxkit.Key), .GasBrTxtToAhuP.X + offsetX, .GasBrTxtToAhuP.Y + tmpGasStartOffsetY)
                Else '最後一個Dxkit的情況
                    g.DrawLines(getTccGasLPen(TccGasPipe(Dxkit.Key).Length), New Point() {New Point(DownX, StartY - _ds.BrOffsetY), New Point(.RedX, GasToAhuY)})
                    g.DrawLines(.GasTubeLPen, New Point() {New Point(.RedX, StartY - _ds.BrOffsetY), New Point(.GasToAhuP.X, GasToAhuY)})
                    drawReducer(g, .RedX, GasToAhuY)
                End If
                offsetX += _ds.DxKitOffsetX
                offsetY -= _ds.BrOffsetY * 3
                tmpGasStartOffsetY += .GasOffsetY
            Next

            offsetX = 0
            offsetY = .LiqStartOffsetY
            ' The liquid part is written out for exactly three kits. It reads fixed entries 1, 2
            ' and 3 of Pt4_LiqToKit and entries 1 and 2 of Pt4_LiqBranch.
            g.DrawLines(.LiqTubePen, New Point() {New Point(.LiqStartP.X, .LiqStartP.Y + offsetY), New Point(.LiqBrX, .LiqStartP.Y + offsetY)}) '液體管 (主機-分歧管-Dxkit)
            drawStringFar(g, _values.LiqDiameter, .LiqInfoP.X, .LiqInfoP.Y + offsetY)
            '第一個液管
            Dim LiquitPips As PipeInfo = _values.TCCPipes.Pt4_LiqToKit(1)
            ' The first kit's leg leaves the first branch one BrOffsetY below the trunk row, Y0 =
            ' LiqStartP.Y + LiqStartOffsetY.
            g.DrawLines(getTccLiqPen(LiquitPips.Length), New Point() {New Point(.LiqBrX, .LiqStartP.Y + offsetY + _ds.BrOffsetY), New Point(.LiqToDxkP.X, .LiqStartP.Y + offsetY + _ds.BrOffsetY), New Point(.LiqToDxkP.X, .LiqToDxkP.Y)})
            drawFarPipeInfo(g, LiquitPips, .LiqInfoToDxP.X, .LiqInfoToDxP.Y + offsetY)
            LiquitPips = _values.TCCPipes.Pt4_LiqBranchUpToLiqBranchDown
            ' The connector between branches runs one BrOffsetY above Y0, from LiqBrX to one
            ' DxKitOffsetX further right.
            g.DrawLines(getTccLiqPen(LiquitPips.Length), New Point() {New Point(.LiqBrX, .LiqStartP.Y + offsetY - _ds.BrOffsetY), New Point(.LiqBrX + _ds.DxKitOffsetX, .LiqStartP.Y + offsetY - _ds.BrOffsetY)})
            drawFarPipeInfo(g, LiquitPips, .Pt4_LiqInfoBrP.X, .Pt4_LiqInfoBrP.Y + offsetY - _ds.BrOffsetY)
            ' The first branch sits at (LiqBrX, Y0), between the first kit's leg below and the
            ' connector above.
            drawBranchR(g, .LiqBrX, .LiqStartP.Y + offsetY)
            If _document.Properties.ShowBranchName Then
                drawString(g, _values.TCCPipes.Pt4_LiqBranch(1), .LiqBrTxtP.X, .LiqBrTxtP.Y + offsetY)
            End If

            '第二個液管
            offsetX += _ds.DxKitOffsetX
            ' Dropping offsetY by BrOffsetY puts the second branch at Y0 − BrOffsetY, the row
            ' where the connector ends. With BrOffsetY = 10, its legs run at Y0 and Y0 − 20.
            offsetY -= _ds.BrOffsetY
            LiquitPips = _values.TCCPipes.Pt4_LiqToKit(2)
            g.DrawLines(getTccLiqPen(LiquitPips.Length), New Point() {New Point(.LiqBrX + offsetX, .LiqStartP.Y + offsetY + _ds.BrOffsetY), New Point(.LiqToDxkP.X + offsetX, .LiqStartP.Y + offsetY + _ds.BrOffsetY), New Point(.LiqToDxkP.X + offsetX, .LiqToDxkP.Y)})
            drawFarPipeInfo(g, LiquitPips, .LiqInfoToDxP.X + offsetX, .LiqInfoToDxP.Y + .LiqStartOffsetY)

            '第三個液管
            LiquitPips = _values.TCCPipes.Pt4_LiqToKit(3)
            ' The third kit's leg runs one BrOffsetY above the second branch and reaches two
            ' columns right of the first kit.
            g.DrawLines(getTccLiqPen(LiquitPips.Length), New Point() {New Point(.LiqBrX + offsetX, .LiqStartP.Y + offsetY - _ds.BrOffsetY), New Point(.LiqToDxkP.X + offsetX + _ds.DxKitOffsetX, .LiqStartP.Y + offsetY - _ds.BrOffsetY), New Point(.LiqToDxkP.X + offsetX + _ds.DxKitOffsetX, .LiqToDxkP.Y)})
            drawFarPipeInfo(g, LiquitPips, .LiqInfoToDxP.X + offsetX + _ds.DxKitOffsetX, .LiqInfoToDxP.Y + .LiqStartOffsetY)

            ' The second branch is drawn one column right, at the end of the connector.
            drawBranchR(g, .LiqBrX + offsetX, .LiqStartP.Y + offsetY)
            If _document.Properties.ShowBranchName Then drawString(g, _values.TCCPipes.Pt4_LiqBranch(2), .LiqBrTxtP.X + offsetX, .LiqBrTxtP.Y + offsetY)

            offsetX = 0
            ' The per-kit gas stubs and the kit images repeat the three-kit pattern: rows start at
            ' 5×BrOffsetY and drop by 3×BrOffsetY per kit.
            offsetY = _ds.BrOffsetY * 5
            For Each Dxkit As KeyValuePair(Of Integer, DxkitValue) In _values.DxkitList
                g.DrawLines(.GasTubeLPen, New Point() {New Point(.GasFrAhuP.X, .GasFrAhuP.Y + offsetY), New Point(.RedX, .GasFrAhuP.Y + offsetY)}) '瓦斯管 (分歧管-DxKit)
                Dim TccGasKitPipe As New PipeInfo
                If _values.TCCPipes.Pt4_GasToKit.ContainsKey(Dxkit.Key) Then TccGasKitPipe = _values.TCCPipes.Pt4_GasToKit(Dxkit.Key)
                g.DrawLines(getTccLiqPen(TccGasKitPipe.Length), New Point() {New Point(.RedX, .GasFrAhuP.Y + offsetY), New Point(.GasToDxkP.X + offsetX, .GasFrAhuP.Y + offsetY), New Point(.GasToDxkP.X + offsetX, .GasToDxkP.Y)})
                drawReducer(g, .RedX, .GasFrAhuP.Y + offsetY)
                If TccGasKitPipe.Length <> "" Then drawPipeInfo(g, TccGasKitPipe, .GasInfoToDxkP.X + offsetX, .GasInfoToDxkP.Y)
                'Dxkit
                drawDXkitImage(g, KitImg, _ds.DxKitImgX + offsetX, _ds.DxKitImgY)
                drawString(g, Dxkit.Value.Title, _ds.DxKitTxtX + offsetX, _ds.DxKitTxtY)
                offsetX += _ds.DxKitOffsetX
                offsetY -= _ds.BrOffsetY * 3
            Next

            ' The AHU image, frame and name are drawn last, as in the other layouts.
            Dim p As New Pen(Color.Black, 5)
            If _values.AhuImg Is Nothing Then
                g.DrawImage(.AhuImg, .AhuImgP.X, .AhuImgP.Y, .AhuImgSize.Width, .AhuImgSize.Height)
            Else
                g.DrawImage(_values.AhuImg, _values.AhuImgPt.X, _values.AhuImgPt.Y, _values.AhuImgSize.Width, _values.AhuImgSize.Height)
            End If
            g.DrawRectangle(p, .AhuImgP.X, .AhuImgP.Y, .AhuImgSize.Width, .AhuImgSize.Height)
            p.Dispose()
            'AHU名稱
            drawString(g, _values.AHUName, .AhuTxtP.X, .AhuTxtP.Y, .AhuTxtFont)
        End With
    End Sub
#End Region

End Class
