' Draws one piping diagram sheet: gas and liquid lines run through a chain of five branch points,
' then on to an AHU box and to a row of DX kit images, with diameter and length labels along them.
' The main drawing method reads positions from `_ds.TCC`, pipe data from `_values.TCCPipes` and
' display switches from `_document.Properties`. It relies on the helpers below for pens, text,
' reducers and branch symbols. Pens are chosen from each pipe's length string, so zero-length runs
' get their own pen. Later draws cover earlier ones, so the branch images are drawn last, on top
' of the pipe ends. `getBranches` builds a numbered list of branch model names for a DX kit
' detail.
Imports System.Drawing

Imports VALVIRIO.SystemDrawing.Model

Partial Public Class ReportSheetOf_28
    Inherits ReportSheet

#Region "Definitions"

#End Region


    ''' <summary>
    ''' Draws the whole layout in a fixed order: title, inlet tubes, branch-to-branch runs, AHU
    ''' pipes and box, DX kit pipes and images, then branch symbols. The two loops share `offset_x`
    ''' stepping by `DxKitOffsetX`, so AHU connection i lines up with DX kit column i.
    ''' </summary>
    Private Sub DrawDXKitByV6TCTC(ByVal g As Graphics)

        ' A single DX kit image is fetched once and drawn at every column in the DX kit loop.
        Dim img As Image = _document.ImageManager.GetImage(_values.ImageName)

        Dim p As DrawPointsTCC = _ds.TCC

        Dim pipe As PipeInfo

        ' Title and inlet tubes use fixed pens, not length-based ones, because they carry no
        ' `PipeInfo`.
        drawString(g, _values.DrawingNumber, _ds.TitleX, _ds.TitleY)

        ' GAS Tube
        g.DrawLines(p.GasTubeLPen, New Point() {New Point(p.TCTC6_StartP.X, p.TCTC6_StartP.Y), _
                                           New Point(p.TCTC6_StartP.X + p.TCTC6_FirstTubeLen, p.TCTC6_StartP.Y)})
        drawString(g, _values.GasDiameter, p.TCTC6_InfoP.X, p.TCTC6_InfoP.Y)
        ' LIQUID Tube
        g.DrawLines(p.LiqTubePen, New Point() {New Point(p.TCTC6_StartP.X, p.TCTC6_StartP.Y + p.TCTC6_LiqOffsetY), _
                                           New Point(p.TCTC6_StartP.X + p.TCTC6_FirstTubeLen, p.TCTC6_StartP.Y + p.TCTC6_LiqOffsetY)})
        drawString(g, _values.LiqDiameter, p.TCTC6_InfoP.X, p.TCTC6_InfoP.Y + p.TCTC6_LiqOffsetY)

        ' ******** Br to Br horizontal pipe ********
        ' Gas col
        pipe = _values.TCCPipes.TCTC6_Br_to_Br_gas(0)
        ' Branch 0 feeds branch 1 from its upper outlet (`BrOffsetY` above centre); branch 1 feeds
        ' branch 2 the same way, so the top row runs 0, 1, 2.
        g.DrawLines(getTccGasLPen(pipe.Length), New Point() {New Point(p.TCTC6_BrPs(0).X, p.TCTC6_BrPs(0).Y - _ds.BrOffsetY), p.TCTC6_BrPs(1)})
        drawFarHzPipeInfo(g, pipe, p.TCTC6_GasInfoBrToBrPs(0).X, p.TCTC6_GasInfoBrToBrPs(0).Y)
        pipe = _values.TCCPipes.TCTC6_Br_to_Br_gas(1)
        g.DrawLines(getTccGasLPen(pipe.Length), New Point() {New Point(p.TCTC6_BrPs(1).X, p.TCTC6_BrPs(1).Y - _ds.BrOffsetY), p.TCTC6_BrPs(2)})
        drawFarHzPipeInfo(g, pipe, p.TCTC6_GasInfoBrToBrPs(1).X, p.TCTC6_GasInfoBrToBrPs(1).Y)

        ' Gas DOWN pipes
        pipe = _values.TCCPipes.TCTC6_Br_to_Br_gas(2)
        ' The lower outlet of branch 0 runs right by the elbow offset, drops to the height of
        ' branch 3, then goes into branch 3. Branch 1 likewise feeds branch 4 just below.
        g.DrawLines(getTccGasLPen(pipe.Length), New Point() {New Point(p.TCTC6_BrPs(0).X, p.TCTC6_BrPs(0).Y + _ds.BrOffsetY), _
                                           New Point(p.TCTC6_BrPs(0).X + p.TCTC6_GasBrToBrElboXs(0), p.TCTC6_BrPs(0).Y + _ds.BrOffsetY), _
                                           New Point(p.TCTC6_BrPs(0).X + p.TCTC6_GasBrToBrElboXs(0), p.TCTC6_BrPs(3).Y), _
                                           p.TCTC6_BrPs(3)})
        drawPipeInfo(g, pipe, p.TCTC6_GasInfoBrToBrPs(2).X, p.TCTC6_GasInfoBrToBrPs(2).Y)
        pipe = _values.TCCPipes.TCTC6_Br_to_Br_gas(3)
        g.DrawLines(getTccGasLPen(pipe.Length), New Point() {New Point(p.TCTC6_BrPs(1).X, p.TCTC6_BrPs(1).Y + _ds.BrOffsetY), _
                                           New Point(p.TCTC6_BrPs(1).X + p.TCTC6_GasBrToBrElboXs(1), p.TCTC6_BrPs(1).Y + _ds.BrOffsetY), _
                                           New Point(p.TCTC6_BrPs(1).X + p.TCTC6_GasBrToBrElboXs(1), p.TCTC6_BrPs(4).Y), _
                                           p.TCTC6_BrPs(4)})
        drawPipeInfo(g, pipe, p.TCTC6_GasInfoBrToBrPs(3).X, p.TCTC6_GasInfoBrToBrPs(3).Y)

        ' LIQUID Br to Br FIXED
        pipe = _values.TCCPipes.TCTC6_Br_to_Br_liq(0)
        ' Liquid runs repeat the gas shapes shifted down by `TCTC6_LiqOffsetY`, with length-based
        ' liquid pens; the end point is the branch centre plus that shift.
        g.DrawLines(getTccLiqPen(pipe.Length), New Point() {New Point(p.TCTC6_BrPs(0).X, p.TCTC6_BrPs(0).Y - _ds.BrOffsetY + p.TCTC6_LiqOffsetY), _
                                                       New Point(p.TCTC6_BrPs(1).X, p.TCTC6_BrPs(1).Y + p.TCTC6_LiqOffsetY)})
        drawFarHzPipeInfo(g, pipe, p.TCTC6_LiqInfoBrToBrPs(0).X, p.TCTC6_LiqInfoBrToBrPs(0).Y)
        pipe = _values.TCCPipes.TCTC6_Br_to_Br_liq(1)
        g.DrawLines(getTccLiqPen(pipe.Length), New Point() {New Point(p.TCTC6_BrPs(1).X, p.TCTC6_BrPs(1).Y - _ds.BrOffsetY + p.TCTC6_LiqOffsetY), _
                                                       New Point(p.TCTC6_BrPs(2).X, p.TCTC6_BrPs(2).Y + p.TCTC6_LiqOffsetY)})
        drawFarHzPipeInfo(g, pipe, p.TCTC6_LiqInfoBrToBrPs(1).X, p.TCTC6_LiqInfoBrToBrPs(1).Y)

        ' LIQUID Br to Br DOWN pipes
        pipe = _values.TCCPipes.TCTC6_Br_to_Br_liq(2)
        g.DrawLines(getTccLiqPen(pipe.Length), New Point() {New Point(p.TCTC6_BrPs(0).X, p.TCTC6_BrPs(0).Y + _ds.BrOffsetY + p.TCTC6_LiqOffsetY), _
                                                       New Point(p.TCTC6_BrPs(0).X + p.TCTC6_LiqBrToBrElboXs(0), p.TCTC6_BrPs(0).Y + _ds.BrOffsetY + p.TCTC6_LiqOffsetY), _
                                                       New Point(p.TCTC6_BrPs(0).X + p.TCTC6_LiqBrToBrElboXs(0), p.TCTC6_BrPs(3).Y + p.TCTC6_LiqOffsetY), _
                                                       New Point(p.TCTC6_BrPs(3).X, p.TCTC6_BrPs(3).Y + p.TCTC6_LiqOffsetY)})
        drawFarPipeInfo(g, pipe, p.TCTC6_LiqInfoBrToBrPs(2).X, p.TCTC6_LiqInfoBrToBrPs(2).Y)
        pipe = _values.TCCPipes.TCTC6_Br_to_Br_liq(3)
        g.DrawLines(getTccLiqPen(pipe.Length), New Point() {New Point(p.TCTC6_BrPs(1).X, p.TCTC6_BrPs(1).Y + _ds.BrOffsetY + p.TCTC6_LiqOffsetY), _
                                                       New Point(p.TCTC6_BrPs(1).X + p.TCTC6_LiqBrToBrElboXs(1), p.TCTC6_BrPs(1).Y + _ds.BrOffsetY + p.TCTC6_LiqOffsetY), _
                                                       New Point(p.TCTC6_BrPs(1).X + p.TCTC6_LiqBrToBrElboXs(1), p.TCTC6_BrPs(4).Y + p.TCTC6_LiqOffsetY), _
                                                       New Point(p.TCTC6_BrPs(4).X, p.TCTC6_BrPs(4).Y + p.TCTC6_LiqOffsetY)})
        drawFarPipeInfo(g, pipe, p.TCTC6_LiqInfoBrToBrPs(3).X, p.TCTC6_LiqInfoBrToBrPs(3).Y)

        ' Br to AHU pipes
        Dim pipes_index As Integer() = {3, -3, 4, -4, 2, -2}

        Dim pd As Pen
        Dim offset_x As Integer = 0
        Dim bottom_p As Point

        ' FIXED TO AHU GAS
        For i As Integer = 0 To _values.TCCPipes.TCTC6_Br_to_AHU.Count - 1      ' Pipes -   THIS Br to AHU
            ' Point the PIPE from Br to AHU
            Dim br_p2 As Point = p.TCTC6_BrPs(Math.Abs(pipes_index(i)))
            ' The sign of the table entry moves the start point by `BrOffsetY` down (positive) or
            ' up (negative) from the branch centre.
            br_p2.Y += _ds.BrOffsetY * If(pipes_index(i) < 0, -1, 1)
            ' The gas target is `TCTC6_AHUPipeLen` above the AHU rectangle's top edge, in column
            ' i. The pipe runs horizontally from the outlet to that column, then vertically to the
            ' target.
            bottom_p = New Point(_ds.DxKitImgX + p.TCTC6_AHUGasPipeOffsetX + offset_x, p.TCTC6_AHUDmP.Y - p.TCTC6_AHUPipeLen)

            pipe = _values.TCCPipes.TCTC6_Br_to_AHU(i)
            pd = getTccGasLPen(pipe.Length)

            g.DrawLines(pd, New Point() {br_p2, _
                                           New Point(bottom_p.X, br_p2.Y), _
                                           bottom_p})

            ' Only the last connection puts its labels beside its horizontal run, just above the
            ' outlet height. The others line up in a row at `TCTC6_GasInfoToAhuP`, shifted per
            ' column.
            If i = _values.TCCPipes.TCTC6_Br_to_AHU.Count - 1 Then
                ' Pipe last info
                drawFarHzPipeInfo(g, pipe, bottom_p.X, br_p2.Y - p.TCTC6_GasInfoOffsetY)
            Else
                drawPipeInfo(g, pipe, p.TCTC6_GasInfoToAhuP.X + offset_x, p.TCTC6_GasInfoToAhuP.Y)
            End If

            ' The short stub from the target point down to the AHU box always uses the plain gas
            ' pen, whatever the pipe's length. A reducer symbol is centred on the junction.
            g.DrawLines(p.GasTubeLPen, New Point() {bottom_p, New Point(bottom_p.X, p.TCTC6_AHUDmP.Y)})

            drawReducerUp(g, bottom_p.X, bottom_p.Y)

            ' The liquid side mirrors the gas side below the box: a stub from the rectangle's
            ' bottom edge down by `TCTC6_AHUPipeLen`, then the `Dx_to_AHU` pipe for the same
            ' index. That pipe runs vertically to the middle height of the DX kit image row.
            bottom_p = New Point(_ds.DxKitImgX + p.TCTC6_AHULiqPipeOffsetX + offset_x, p.TCTC6_AHUDmP.Y + p.TCTC6_AHUDmS.Height + p.TCTC6_AHUPipeLen)
            g.DrawLines(p.LiqTubePen, New Point() {New Point(bottom_p.X, bottom_p.Y - p.TCTC6_AHUPipeLen), bottom_p})

            pipe = _values.TCCPipes.TCTC6_Dx_to_AHU(i)
            pd = getTccLiqPen(pipe.Length)
            g.DrawLines(pd, New Point() {bottom_p, New Point(bottom_p.X, _ds.DxKitImgY + CInt(_ds.DxKitImgHeight / 2))})
            drawPipeInfo(g, pipe, p.TCTC6_LiqInfoDxToAhuP.X + offset_x, p.TCTC6_LiqInfoDxToAhuP.Y)

            drawReducerDw(g, bottom_p.X, bottom_p.Y)

            offset_x += _ds.DxKitOffsetX
        Next

        ' Draw AHU rect
        Dim ahu_rect As New Rectangle(p.TCTC6_AHUDmP, p.TCTC6_AHUDmS)
        Dim sf As New StringFormat With {.Alignment = StringAlignment.Center, _
                                         .LineAlignment = StringAlignment.Center}

        ' This pen is created here, so it is disposed here. Pens taken from `_ds` are shared
        ' settings and are not disposed.
        Dim pen_ahu As New Pen(Brushes.Black, 1)

        g.FillRectangle(Brushes.AliceBlue, ahu_rect)
        g.DrawRectangle(pen_ahu, ahu_rect)
        g.DrawString("AHU", _ds.DefaultFont, Brushes.Black, ahu_rect, sf)
        sf.Dispose()

        ' A connector at the AHU rectangle's mid height runs from the right edge of the half-size
        ' AHU image frame to the rectangle's left edge.
        g.DrawLines(pen_ahu, New Point() {New Point(p.TCTC6_StartP.X + p.AhuImgSize.Width \ 2, p.TCTC6_AHUDmP.Y + p.TCTC6_AHUDmS.Height \ 2), _
                                          New Point(p.TCTC6_AHUDmP.X, p.TCTC6_AHUDmP.Y + p.TCTC6_AHUDmS.Height \ 2)})
        pen_ahu.Dispose()

        Dim ahu_rect_txt As New Pen(Color.Black, 2)

        ' With no custom AHU image, the default image fills the half-size frame. A custom image is
        ' drawn at half its own size, centred in that frame. For example, default 200x160 and
        ' custom 120x80 give a 100x80 frame and a 60x40 image offset by (50-30, 40-20) = (20, 20).
        If _values.AhuImg Is Nothing Then
            g.DrawImage(p.AhuImg, _
                        p.TCTC6_StartP.X, _
                        p.TCTC6_AHUDmP.Y, _
                        p.AhuImgSize.Width \ 2, _
                        p.AhuImgSize.Height \ 2)
        Else
            g.DrawImage(_values.AhuImg, _
                        p.TCTC6_StartP.X + p.AhuImgSize.Width \ 4 - _values.AhuImgSize.Width \ 4, _
                        p.TCTC6_AHUDmP.Y + p.AhuImgSize.Height \ 4 - _values.AhuImgSize.Height \ 4, _
                        _values.AhuImgSize.Width \ 2, _
                        _values.AhuImgSize.Height \ 2)
        End If

        ' The 2-pixel border always uses the default image's half size, so it frames the same area
        ' whichever image was drawn.
        Dim ahu_rect_img As New Rectangle(p.TCTC6_StartP.X, p.TCTC6_AHUDmP.Y, p.AhuImgSize.Width \ 2, p.AhuImgSize.Height \ 2)
        g.DrawRectangle(ahu_rect_txt, ahu_rect_img)
        ahu_rect_txt.Dispose()

        ' Far/Far alignment puts the AHU name in the bottom-right corner of the image frame.
        sf = New StringFormat With {.Alignment = StringAlignment.Far, _
                                    .LineAlignment = StringAlignment.Far}

        g.DrawString(_values.AHUName, _ds.DefaultFont, Brushes.Black, ahu_rect_img, sf)
        sf.Dispose()

        ' LIQUID Branch to DxKit pipes
        offset_x = 0
        ' Each DX kit gets a liquid pipe from the same outlet as AHU connection i, shifted down to
        ' the liquid row. The pipe runs horizontally to the kit's column, then vertically to the
        ' kit's middle height.
        For i As Integer = 0 To _values.TCCPipes.TCTC6_Br_to_Dx.Count - 1
            ' Br point
            Dim br_p2 As Point = p.TCTC6_BrPs(Math.Abs(pipes_index(i)))
            br_p2.Y += p.TCTC6_LiqOffsetY + _ds.BrOffsetY * If(pipes_index(i) < 0, -1, 1)

            pipe = _values.TCCPipes.TCTC6_Br_to_Dx(i)
            pd = getTccLiqPen(pipe.Length)
            g.DrawLines(pd, New Point() {br_p2, New Point(_ds.DxKitImgX + p.TCTC6_DxLiqPipeOffsetX + offset_x, br_p2.Y), _
                                           New Point(_ds.DxKitImgX + p.TCTC6_DxLiqPipeOffsetX + offset_x, _ds.DxKitImgY + CInt(_ds.DxKitImgHeight / 2))})
            drawFarPipeInfo(g, pipe, p.TCTC6_LiqInfoToDxP.X + offset_x, p.TCTC6_LiqInfoToDxP.Y)

            drawDXkitImage(g, img, _ds.DxKitImgX + offset_x, _ds.DxKitImgY)
            ' The title comes from `DxkitList` entry i + 1 for loop index i.
            drawStringFar(g, _values.DxkitList(i + 1).Title, p.TCTC6_DxKitTxtP.X + offset_x, p.TCTC6_DxKitTxtP.Y)

            offset_x += _ds.DxKitOffsetX
        Next

        ' All branchs images and texts
        For i As Integer = 0 To _values.TCCPipes.TCTC6_Branch.Count - 1
            Dim br_p2 As Point = p.TCTC6_BrPs(i)
            drawBranchR(g, br_p2.X, br_p2.Y)
            drawBranchR(g, br_p2.X, br_p2.Y + p.TCTC6_LiqOffsetY)
            If _document.Properties.ShowBranchName Then
                If i = 0 Then
                    drawStringCenter(g, _values.TCCPipes.TCTC6_Branch(i), br_p2.X, br_p2.Y + p.TCTC6_BrTopTxtOffsetY)
                Else
                    drawString(g, _values.TCCPipes.TCTC6_Branch(i), br_p2.X, br_p2.Y + p.TCTC6_BrTopTxtOffsetY)
                End If
            End If
        Next

        p = Nothing

    End Sub

    ''' <summary>
    ''' Parses the length string after removing the unit text and returns the zero-length gas pen
    ''' when the value is 0. `CDec` uses the current culture, so the number must be in that format.
    ''' </summary>
    Private Function getTceuGasPen(ByVal pipeLen As String) As Pen

        Dim len As Decimal = CDec(pipeLen.Replace(_lngUnitStr, ""))
        If len = 0 Then
            Return _ds.TCEU.ZeroGasTubePen
        Else
            Return _ds.TCEU.GasTubePen
        End If
    End Function

#Region "TCC Pipe Pens"

    ''' <summary>
    ''' An empty or null length counts as a normal pipe. Otherwise a value such as "0" followed by
    ''' the unit text parses to 0 and selects the zero-length pen. Any non-zero value, negative
    ''' included, gets the normal pen.
    ''' </summary>
    Private Function getTccGasLPen(ByVal pipeLen As String) As Pen
        If String.IsNullOrEmpty(pipeLen) Then
            Return _ds.TCC.GasTubeLPen
        End If

        Dim len As Decimal = CDec(pipeLen.Replace(_lngUnitStr, ""))
        If len = 0 Then
            Return _ds.TCC.ZeroGasTubeLPen
        Else
            Return _ds.TCC.GasTubeLPen
        End If
    End Function

    ''' <summary>
    ''' Same rule as `getTccGasLPen`, but returns the `GasTubePen` pair instead of the `GasTubeLPen`
    ''' pair.
    ''' </summary>
    Private Function getTccGasPen(ByVal pipeLen As String) As Pen
        If String.IsNullOrEmpty(pipeLen) Then
            Return _ds.TCC.GasTubePen
        End If

        Dim len As Decimal = CDec(pipeLen.Replace(_lngUnitStr, ""))
        If len = 0 Then
            Return _ds.TCC.ZeroGasTubePen
        Else
            Return _ds.TCC.GasTubePen
        End If
    End Function

    ''' <summary>
    ''' Same rule for liquid pipes: empty input or a non-zero length gives `LiqTubePen`, and a
    ''' parsed 0 gives `ZeroLiqTubePen`.
    ''' </summary>
    Private Function getTccLiqPen(ByVal pipeLen As String) As Pen

        If String.IsNullOrEmpty(pipeLen) Then
            Return _ds.TCC.LiqTubePen
        End If

        Dim len As Decimal = CDec(pipeLen.Replace(_lngUnitStr, ""))
        If len = 0 Then
            Return _ds.TCC.ZeroLiqTubePen
        Else
            Return _ds.TCC.LiqTubePen
        End If
    End Function

#End Region

#Region "Draw String"

    ''' <summary>
    ''' Draws text with its top-left corner at (X, Y). A missing font falls back to the sheet
    ''' default, and a missing brush to black.
    ''' </summary>
    Private Sub drawString(ByVal g As Graphics, ByVal value As String, ByVal X As Integer, ByVal Y As Integer, _
                           Optional ByVal font As Font = Nothing, Optional ByVal brush As Brush = Nothing)
        If font Is Nothing Then
            font = _ds.DefaultFont
        End If
        If brush Is Nothing Then
            brush = Brushes.Black
        End If

        g.DrawString(value, font, brush, X, Y)
    End Sub

    ''' <summary>
    ''' Same defaults as `drawString`, but aligned by the shared `StringFar` format, so (X, Y) is
    ''' the far anchor of the text rather than its start.
    ''' </summary>
    Private Sub drawStringFar(ByVal g As Graphics, ByVal value As String, ByVal X As Integer, ByVal Y As Integer, _
                              Optional ByVal font As Font = Nothing, Optional ByVal brush As Brush = Nothing)
        If font Is Nothing Then
            font = _ds.DefaultFont
        End If
        If brush Is Nothing Then
            brush = Brushes.Black
        End If

        g.DrawString(value, font, brush, X, Y, _ds.StringFar)
    End Sub

    ''' <summary>
    ''' Same defaults, aligned by the shared `StringCenter` format around (X, Y).
    ''' </summary>
    Private Sub drawStringCenter(ByVal g As Graphics, ByVal value As String, ByVal X As Integer, ByVal Y As Integer, _
                                 Optional ByVal font As Font = Nothing, Optional ByVal brush As Brush = Nothing)
        If font Is Nothing Then
            font = _ds.DefaultFont
        End If
        If brush Is Nothing Then
            brush = Brushes.Black
        End If

        g.DrawString(value, font, brush, X, Y, _ds.StringCenter)
    End Sub

#End Region

#Region "Draw Pipes"

    ''' <summary>
    ''' Draws one straight segment; `DrawLines` with two points is a single line.
    ''' </summary>
    Private Sub drawPipe(ByVal g As Graphics, ByVal pen As Pen, ByVal X1 As Integer, ByVal Y1 As Integer, _
                         ByVal X2 As Integer, ByVal Y2 As Integer)
        Dim list As New List(Of Point)
        list.Add(New Point(X1, Y1))
        list.Add(New Point(X2, Y2))

        g.DrawLines(pen, list.ToArray)
    End Sub

    ''' <summary>
    ''' With lengths shown, the diameter goes one text line (`TxtLineY`) above Y and the length sits
    ''' at Y. Otherwise only the diameter is drawn, at Y. All text uses far alignment.
    ''' </summary>
    Private Sub drawFarPipeInfo(ByVal g As Graphics, ByVal pipe As PipeInfo, ByVal X As Integer, ByVal Y As Integer)
        If _document.Properties.ShowPipeLength Then
            drawStringFar(g, pipe.Diameter, X, Y - _ds.TCC.TxtLineY)
            drawStringFar(g, pipe.Length, X, Y)
        Else
            drawStringFar(g, pipe.Diameter, X, Y)
        End If
    End Sub

    ''' <summary>
    ''' Same layout as `drawFarPipeInfo`, but with near alignment.
    ''' </summary>
    Private Sub drawPipeInfo(ByVal g As Graphics, ByVal pipe As PipeInfo, ByVal X As Integer, ByVal Y As Integer)
        If _document.Properties.ShowPipeLength Then
            drawString(g, pipe.Diameter, X, Y - _ds.TCC.TxtLineY)
            drawString(g, pipe.Length, X, Y)
        Else
            drawString(g, pipe.Diameter, X, Y)
        End If
    End Sub

    ' SCRITTE a SX (invece che a Dx) del tubo
    Private Sub drawFarHzPipeInfo(ByVal g As Graphics, ByVal pipe As PipeInfo, ByVal X As Integer, ByVal Y As Integer)
        If _document.Properties.ShowPipeLength Then
            drawStringFar(g, pipe.Diameter, X - 160, Y)
            drawStringFar(g, pipe.Length, X, Y)
        Else
            drawStringFar(g, pipe.Diameter, X, Y)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Scales the image to exactly `DxKitImgHeight` while keeping its aspect ratio. For example, a
    ''' 200x100 image at height 50 becomes 100 wide. With `DxKitImgWidth` 120, X moves right by 10
    ''' to centre it. Wider images are not shrunk or shifted.
    ''' </summary>
    Private Sub drawDXkitImage(ByVal g As Graphics, ByVal dxkitImg As Image, ByVal X As Integer, ByVal Y As Integer)
        Dim ratio As Double = dxkitImg.Width / dxkitImg.Height
        Dim img_w As Integer = CInt(_ds.DxKitImgHeight * ratio)
        Dim img_h As Integer = _ds.DxKitImgHeight

        If img_w < _ds.DxKitImgWidth Then
            X += CInt((_ds.DxKitImgWidth - img_w) / 2)
        End If

        g.DrawImage(dxkitImg, X, Y, img_w, img_h)
    End Sub

#Region "Draw Reducers"

    ''' <summary>
    ''' Draws the reducer image centred on (X, Y): a 20x30 size at (100, 200) is drawn from (90,
    ''' 185). `CInt` rounds halves to even, so odd sizes may land one unit off.
    ''' </summary>
    Private Sub drawReducer(ByVal g As Graphics, ByVal X As Integer, ByVal Y As Integer)
        Dim p As DrawPointsTCC = _ds.TCC

        g.DrawImage(p.RedImg, _
                    X - CInt(p.RedImgSize.Width / 2), Y - CInt(p.RedImgSize.Height / 2), _
                    p.RedImgSize.Width, p.RedImgSize.Height)

        p = Nothing
    End Sub

    ''' <summary>
    ''' Centres the upward vertical reducer on (X, Y) using `RedVertImgSize`; used where a gas pipe
    ''' meets its AHU stub.
    ''' </summary>
    Private Sub drawReducerUp(ByVal g As Graphics, ByVal X As Integer, ByVal Y As Integer)
        Dim p As DrawPointsTCC = _ds.TCC

        g.DrawImage(p.RedUpImg, _
                    X - CInt(p.RedVertImgSize.Width / 2), Y - CInt(p.RedVertImgSize.Height / 2), _
                    p.RedVertImgSize.Width, p.RedVertImgSize.Height)

        p = Nothing
    End Sub

    ''' <summary>
    ''' Centres the downward vertical reducer on (X, Y), sharing `RedVertImgSize` with the upward
    ''' one; used at the liquid stub's end.
    ''' </summary>
    Private Sub drawReducerDw(ByVal g As Graphics, ByVal X As Integer, ByVal Y As Integer)
        Dim p As DrawPointsTCC = _ds.TCC

        g.DrawImage(p.RedDwImg, _
                    X - CInt(p.RedVertImgSize.Width / 2), Y - CInt(p.RedVertImgSize.Height / 2), _
                    p.RedVertImgSize.Width, p.RedVertImgSize.Height)

        p = Nothing
    End Sub

#End Region

#Region "Draw Branches"

    ''' <summary>
    ''' Draws the right-facing branch symbol centred on (X, Y) at `BrWidth` x `BrHeight`.
    ''' </summary>
    Private Sub drawBranchR(ByVal g As Graphics, ByVal X As Integer, ByVal Y As Integer)
        Dim p As DrawSettings = _ds
        g.DrawImage(p.BrRImg, _
                    X - CInt(p.BrWidth / 2), Y - CInt(p.BrHeight / 2), _
                    p.BrWidth, p.BrHeight)
        p = Nothing
    End Sub

    ''' <summary>
    ''' Left-facing counterpart of `drawBranchR`, with the same centring.
    ''' </summary>
    Private Sub drawBranchL(ByVal g As Graphics, ByVal X As Integer, ByVal Y As Integer)
        Dim p As DrawSettings = _ds
        g.DrawImage(p.BrLImg, _
                    X - CInt(p.BrWidth / 2), Y - CInt(p.BrHeight / 2), _
                    p.BrWidth, p.BrHeight)
        p = Nothing
    End Sub

    ''' <summary>
    ''' Draws the incoming pipe up to the near edge of the branch symbol, then the symbol facing
    ''' away from the pipe. For example, with X1 = 0, Xbr = 100 and `BrWidth` 20, the pipe ends at
    ''' 90 and the symbol faces right. X1 equal to Xbr takes the right-facing case.
    ''' </summary>
    Private Sub drawBranch(ByVal g As Graphics, ByVal pen As Pen, ByVal Y As Integer, ByVal X1 As Integer, ByVal Xbr As Integer)
        Dim p As DrawSettings = _ds

        If X1 <= Xbr Then
            drawPipe(g, pen, X1, Y, Xbr - CInt(p.BrWidth / 2), Y)
            drawBranchR(g, Xbr, Y)
        ElseIf Xbr <= X1 Then
            drawPipe(g, pen, X1, Y, Xbr + CInt(p.BrWidth / 2), Y)
            drawBranchL(g, Xbr, Y)
        End If

        p = Nothing

    End Sub

    ''' <summary>
    ''' Draws the inlet up to the symbol's edge and two parallel outlets at Y ± `BrOffsetY` from the
    ''' other edge to X2. Example: X1 = 0, Xbr = 100, X2 = 300 and `BrWidth` 20 give an inlet 0 to
    ''' 90 and outlets 110 to 300. Nothing is drawn if X1 and X2 are closer than `BrWidth`, or if
    ''' Xbr is not between them.
    ''' </summary>
    Private Sub drawBranch(ByVal g As Graphics, ByVal pen As Pen, ByVal Y As Integer, _
                           ByVal X1 As Integer, ByVal Xbr As Integer, ByVal X2 As Integer)
        Dim p As DrawSettings = _ds

        If Math.Abs(X1 - X2) >= p.BrWidth Then
            If X1 <= Xbr AndAlso Xbr <= X2 Then
                drawPipe(g, pen, X1, Y, Xbr - CInt(p.BrWidth / 2), Y)
                drawPipe(g, pen, Xbr + CInt(p.BrWidth / 2), Y - p.BrOffsetY, X2, Y - p.BrOffsetY)
                drawPipe(g, pen, Xbr + CInt(p.BrWidth / 2), Y + p.BrOffsetY, X2, Y + p.BrOffsetY)
                g.DrawImage(p.BrRImg, _
                            Xbr - CInt(p.BrWidth / 2), Y - CInt(p.BrHeight / 2), _
                            p.BrWidth, p.BrHeight)
            ElseIf X2 <= Xbr AndAlso Xbr <= X1 Then
                drawPipe(g, pen, X1, Y, Xbr + CInt(p.BrWidth / 2), Y)
                drawPipe(g, pen, Xbr - CInt(p.BrWidth / 2), Y - p.BrOffsetY, X2, Y - p.BrOffsetY)
                drawPipe(g, pen, Xbr - CInt(p.BrWidth / 2), Y + p.BrOffsetY, X2, Y + p.BrOffsetY)
                g.DrawImage(p.BrLImg, _
                            Xbr - CInt(p.BrWidth / 2), Y - CInt(p.BrHeight / 2), _
                            p.BrWidth, p.BrHeight)
            End If

            p = Nothing
        End If

    End Sub

#End Region

#Region "Get Branches"

    ''' <summary>
    ''' Returns branch model names keyed 1, 2, 3 and so on, in the order branch 1, branch 2, branch
    ''' 3. Each name repeats once per unit of its count. `_is3Pipe` selects the Flex keys instead of
    ''' the plain ones. For example, counts 2, 1, 0 give {1: name1, 2: name1, 3: name2}.
    ''' </summary>
    Private Function getBranches(ByVal dxDetail As FixedDXKit_Detail) As Dictionary(Of Integer, String)
        Dim listBranches As New Dictionary(Of Integer, String)

        Dim j As Integer = 0

        If dxDetail.Branch1Count > 0 Then
            Dim keyBranch1 As Integer
            keyBranch1 = If(_is3Pipe, dxDetail.FlexBranch1Key, dxDetail.Branch1Key)

            For i As Integer = 1 To dxDetail.Branch1Count
                ' A key missing from `FixedDatas.Branches` adds nothing, and `j` does not advance,
                ' so the numbering stays consecutive.
                If FixedDatas.Branches.Contains(keyBranch1) Then
                    j += 1
                    listBranches.Add(j, FixedDatas.Branches(keyBranch1).ModelName)
                End If
            Next
        End If

        If dxDetail.Branch2Count > 0 Then
            Dim keyBranch2 As Integer
            keyBranch2 = If(_is3Pipe, dxDetail.FlexBranch2Key, dxDetail.Branch2Key)

            For i As Integer = 1 To dxDetail.Branch2Count
                If FixedDatas.Branches.Contains(keyBranch2) Then
                    j += 1
                    listBranches.Add(j, FixedDatas.Branches(keyBranch2).ModelName)
                End If
            Next
        End If

        If dxDetail.Branch3Count > 0 Then
            Dim keyBranch3 As Integer

            keyBranch3 = If(_is3Pipe, dxDetail.FlexBranch3Key, dxDetail.Branch3Key)

            For i As Integer = 1 To dxDetail.Branch3Count
                If FixedDatas.Branches.Contains(keyBranch3) Then
                    j += 1
                    listBranches.Add(j, FixedDatas.Branches(keyBranch3).ModelName)
                End If
            Next
        End If

        Return listBranches
    End Function

#End Region

End Class
