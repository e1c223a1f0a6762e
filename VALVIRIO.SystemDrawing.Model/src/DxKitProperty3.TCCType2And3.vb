' Two routines draw a piping schematic onto a supplied Graphics: an AHU symbol on the right,
' branch fittings and reducers, and one DX image per valve along the bottom, joined by coloured
' pipes. They also move the form's pipe buttons over those pipes. Both share the same form state.
' _tubeButtons is cleared of tags, and only the buttons placed get a DxInnerMark tag again.
' _lengths, keyed by that mark, chooses a grey pen when a length is 0 and supplies the length
' text, and the document properties switch the length and branch-name texts. Each routine scales
' to 96-DPI units first and restores the transform last. Pipes are drawn before the images so the
' images cover the joints.
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Drawing2D
Imports C1.Win.C1List
Imports VALVIRIO.Excel

Partial Public Class DxKitProperty3
    Inherits System.Windows.Forms.Form

    '明細.


    '言語情報.

    '列幅.

    '3管かを設定.


#Region "TCC設定"
    ''' <summary>
    ''' Draws the layout with two AHU connection heights and one branch fitting on each side, then
    ''' places the buttons for TCC2_AhuToBranch and the TCC2_DxToBranch marks. Layout values come
    ''' from _pictBox and _dataGrid in device pixels and are divided by dpiScale. Pens, string
    ''' formats and the rotated reducer image are created here and disposed at the end. imgDX and
    ''' the branch images from the image manager are not disposed here.
    ''' </summary>
    Private Sub picLoadTCC_p2(ByVal g As Graphics)
        ' dpiScale is 1 at 96 DPI and 1.5 at 144 DPI. After ScaleTransform, all drawing is in
        ' 96-DPI units while controls stay in device pixels, so pixel values are divided by
        ' dpiScale and button locations multiplied by it.
        Dim dpiScale As Single = g.DpiX / 96.0F
        ' The transform is saved so it can be put back at the end, leaving the Graphics as the
        ' caller passed it.
        Dim oldTransform As Matrix = g.Transform
        g.ScaleTransform(dpiScale, dpiScale)

        g.Clear(Color.White)
        g.SmoothingMode = SmoothingMode.None
        Dim GRID_WIDTH As Integer = PanelFixedDxDiagram.GRID_WIDTH
        Dim PAGE_HEIGHT As Integer = PanelFixedDxDiagram.PAGE_HEIGHT
        Dim TITLE_HEIGHT As Integer = PanelFixedDxDiagram.TITLE_HEIGHT

        Dim startPoint As New Point(0, 0)

        Dim DxConnectPos As New List(Of Integer)
        Dim DxConnectPosLeft As New List(Of Integer)
        Dim DxConnectPosRight As New List(Of Integer)

        Dim dxUnitPoints(4) As Point

        ' gasPen (width 4) draws the AHU stubs and the upper feed line. noGasPen replaces liqPen3
        ' on any pipe whose _lengths entry is 0.
        Dim gasPen As New Pen(DrawConst.ColorGas, 4)
        Dim zeroPen As New Pen(DrawConst.ColorZero, 3)

        Dim noGasPen As New Pen(DrawConst.ColorZero, 3)

        Dim gasPen3 As New Pen(DrawConst.ColorGas, 3)
        Dim liqPen3 As New Pen(DrawConst.ColorLiq, 3)

        Dim PointList As New List(Of PointF)
        Dim TextBrush As Brush = Brushes.Black

        Dim fmtRightHalf As New System.Drawing.StringFormat()
        fmtRightHalf.Alignment = StringAlignment.Center
        fmtRightHalf.LineAlignment = StringAlignment.Center

        Dim fmtOld As New System.Drawing.StringFormat()
        fmtOld.Alignment = StringAlignment.Near
        fmtOld.LineAlignment = StringAlignment.Center


        Dim btnTemp As Button
        ' Every pipe button's tag is cleared. Only the buttons placed below
        ' receive a position and a tag again.
        For Each tubeBtn In _tubeButtons.Values
            btnTemp = CType(tubeBtn, Button)
            btnTemp.Tag = Nothing
        Next
        Dim imgDX As Image = _document.ImageManager.GetImage(_dxKit.Master(False).ImageName)
        Dim imgReducer As Image = My.Resources.Reducer
        ' The reducer is turned a quarter turn before it is drawn 24 wide by 13 high at each
        ' connection height.
        imgReducer.RotateFlip(RotateFlipType.Rotate90FlipNone)
        ' The DX image keeps its aspect ratio at a drawn height of 110: a 220x110 image gives
        ' dxaspect 2 and dxWidth 220.
        Dim dxaspect As Double = imgDX.Width / imgDX.Height
        Dim dxWidth As Integer = 110 * dxaspect
        Dim imgDxBranchRight As Image = _document.ImageManager.GetImage("branch_Right_Dx")
        Dim imgDxBranchLeft As Image = _document.ImageManager.GetImage("branch_Left_Dx")
        ' numDxCount drives every per-DX loop. The pipe loops index two-point start lists, so they
        ' cover at most two DX units.
        Dim numDxCount As Integer = CInt(_dxKit.GetDxValveCount)
        ' The first DX starts 18 units right of the grid's first column. For example, grid X 10
        ' and _colmunWidth 120 at dpiScale 1 give startX 148, and each further DX is one column
        ' width to the right.
        Dim startX = CInt((_dataGrid.Location.X + _colmunWidth) / dpiScale + 18)
        Dim dxTopPosY As Integer = CInt(_pictBox.Bottom / dpiScale - 115)

        For n As Integer = 0 To numDxCount - 1
            DxConnectPos.Add(CInt(startX + (_colmunWidth / dpiScale) * n))
            ' With dxWidth 110 and DxConnectPos 148, the left pipe x is 148 + 55 - 12 = 191 and
            ' the right pipe x is 216. The two vertical pipes of a DX therefore run 25 units apart
            ' near its centre.
            DxConnectPosLeft.Add(DxConnectPos(n) + (dxWidth \ 2) - 12)
            DxConnectPosRight.Add(DxConnectPosLeft(n) + 25)

        Next

        ' The AHU symbol sits 250 units from the right edge. Its stubs start 60 units to its left
        ' at MaxbottomAjus, where every horizontal AHU-side pipe ends.
        Dim ajusPos As Integer = CInt(_pictBox.Width / dpiScale - 250)
        DrawAHUImage(ajusPos, g, gasPen3, TextBrush)

        Dim IntubeMarkWidth = 60
        Dim MaxbottomAjus = ajusPos - IntubeMarkWidth

        ' The two connection heights are 50 for the upper pipe and 130 for the lower one. The
        ' stubs here and the reducers at the end are drawn at both.
        Dim AvgHeight = {50, 130}

        For Each yPoss As Integer In AvgHeight

            PointList.Clear()
            PointList.Add(New Point(MaxbottomAjus, yPoss))
            PointList.Add(New Point(ajusPos, yPoss))
            g.DrawLines(gasPen, PointList.ToArray)
        Next


        Dim tccButtom As DxInnerMark
        Dim lineStartX As Integer = 20
        Dim LeftupPointy As Integer = 90
        Dim BottomaHalfERJ As Integer = AvgHeight(0)
        ' Every vertical DX pipe ends 57 units above the box bottom. Each DX image spans from 115
        ' to 5 units above the bottom, so it covers those pipe ends.
        Dim BottomaAMode As Integer = CInt(_pictBox.Bottom / dpiScale - 57)


        tccButtom = DxInnerMark.TCC2_AhuToBranch
        Dim startpointAhu_Branch As New List(Of Point)
        Dim EndpointAhu_Branch As New List(Of Point)

        PointList.Clear()
        PointList.Add(New Point(lineStartX, BottomaHalfERJ))
        PointList.Add(New Point(MaxbottomAjus, BottomaHalfERJ))
        ' The upper feed from x 20 to the stubs is always drawn with gasPen. Only the lower
        ' segment switches to the grey pen when the TCC2_AhuToBranch length is 0.
        g.DrawLines(gasPen, PointList.ToArray)

        ' The lower segment starts 120 units left of the stubs, where the left-hand branch fitting
        ' is drawn at the end.
        Dim lineStartBottom As Integer = MaxbottomAjus - 120
        BottomaHalfERJ = AvgHeight(1)
        PointList.Clear()
        PointList.Add(New Point(lineStartBottom, BottomaHalfERJ))
        PointList.Add(New Point(MaxbottomAjus, BottomaHalfERJ))

        g.DrawLines(If(_lengths(tccButtom) = 0, noGasPen, liqPen3), PointList.ToArray)

        ' These points lie 8 below and 7 above the lower segment's left end. They are the starts
        ' of the right-hand pipes of DX index 0 and index 1, in that order.
        EndpointAhu_Branch.Add(New Point(lineStartBottom, BottomaHalfERJ + 7 + 1))
        EndpointAhu_Branch.Add(New Point(lineStartBottom, BottomaHalfERJ - 7))

        Dim tubeX = MaxbottomAjus - 40
        Dim tubeY = BottomaHalfERJ - 22
        Dim btn = _tubeButtons(tccButtom)
        ' The Graphics transform does not move controls, so the location is scaled back to device
        ' pixels. Setting Tag marks the button as used in this layout.
        btn.Location = New Point(tubeX * dpiScale, tubeY * dpiScale)
        btn.Tag = DxInnerMark.TCC2_AhuToBranch

        'Deploy text.
        Dim pipeText As String = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(tccButtom))
        ' The length text is measured before it may be blanked, so it is right-aligned to end at
        ' tubeX. With ShowPipeLength off, an empty string is drawn there.
        Dim textSize As SizeF = g.MeasureString(pipeText, _dxFont, _pictBox.Width, fmtOld)
        Dim textPos As New Point(tubeX - textSize.Width, tubeY + 8)
        If _document.Properties.ShowPipeLength = False Then
            pipeText = ""
        End If

        g.DrawString(pipeText, _dxFont, TextBrush, textPos, fmtOld)

        Dim btnText As String = _dxKit.GetDxInnerTubeText(tccButtom, _document)
        textSize = g.MeasureString(btnText, _dxFont, _pictBox.Width, fmtOld)
        ' The caption x is the button's right edge, in 96-DPI units, less the caption width and 2.
        ' fmtRightHalf centres the text on that point, 8 units above the button top.
        Dim btnTextPos As New Point(tubeX + btn.Width / dpiScale - (textSize.Width + 2), tubeY - 8)
        g.DrawString(btnText, _dxFont, Brushes.Black, btnTextPos, fmtRightHalf)

        ' The upper-left liquid line ends at x 120, the centre of the right-branch fitting drawn
        ' at the end.
        Dim branchAhuStartX As Integer = lineStartX + 100
        PointList.Clear()
        PointList.Add(New Point(lineStartX, LeftupPointy))
        PointList.Add(New Point(branchAhuStartX, LeftupPointy))

        g.DrawLines(liqPen3, PointList.ToArray)
        ' These are the left-hand DX pipe starts: index 0 is 6 below line y 90 and index 1 is 8
        ' above it, so the two pipes run parallel without overlapping.
        startpointAhu_Branch.Add(New Point(branchAhuStartX, LeftupPointy + 7 - 1))
        startpointAhu_Branch.Add(New Point(branchAhuStartX, LeftupPointy - 7 - 1))

        'Image connect Pipes
        'Ahu
        Dim AhuItemEriaPointStart_1 As New Point(53, AvgHeight(0) - 9)
        Dim AhuItemEriaPointStart_2 As New Point(53, LeftupPointy - 9)
        ' With an inner tube, the gas and liquid diameters are centred at x 53 above each feed
        ' line. Without one, a single language text takes the lower place.
        If _inTube IsNot Nothing Then
            Dim AhuItemerialdText As String = FixedDatas.GetPipeDiameterText(_document, _inTube.GetPipeSize.Gaz)
            Dim AhuItemerialpText As String = FixedDatas.GetPipeDiameterText(_document, _inTube.GetPipeSize.Liquid)
            g.DrawString(AhuItemerialdText, _dxFont, TextBrush, AhuItemEriaPointStart_1, fmtRightHalf)
            g.DrawString(AhuItemerialpText, _dxFont, TextBrush, AhuItemEriaPointStart_2, fmtRightHalf)
        Else
            Dim AhuItemerialuiText As String = _languageUty.GetString("DO001O0023")
            g.DrawString(AhuItemerialuiText, _dxFont, TextBrush, AhuItemEriaPointStart_2, fmtRightHalf)
        End If


        ' The left-hand DX buttons sit 200 units above the pipe ends, and the right-hand row is 50
        ' units lower so the two rows do not collide.
        BottomaHalfERJ = CInt(BottomaAMode - 200)
        For n As Integer = 0 To numDxCount - 1
            ' Index 0 maps to TCC2_DxToBranch1 and every later index to TCC2_DxToBranch3. The pipe
            ' runs across to the DX's left x, then down to the pipe-end height.
            tccButtom = If(n = 0, DxInnerMark.TCC2_DxToBranch1, DxInnerMark.TCC2_DxToBranch3)
            PointList.Clear()
            PointList.Add(startpointAhu_Branch(n))
            PointList.Add(New PointF(DxConnectPosLeft(n), startpointAhu_Branch(n).Y))
            PointList.Add(New PointF(DxConnectPosLeft(n), BottomaAMode))
            g.DrawLines(If(_lengths(tccButtom) = 0, noGasPen, liqPen3), PointList.ToArray)

            ' The button sits 21 units left of the vertical pipe so it overlaps the pipe. The
            ' measured length text ends at the button's left edge.
            tubeX = DxConnectPosLeft(n) - 21
            tubeY = CInt(BottomaHalfERJ)
            Dim locationTmp As New Point(tubeX * dpiScale, tubeY * dpiScale)
            btn = _tubeButtons(tccButtom)
            btn.Location = locationTmp
            btn.Tag = tccButtom

            'Deploy text.
            pipeText = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(tccButtom))
            textSize = g.MeasureString(pipeText, _dxFont, _pictBox.Width, fmtOld)
            textPos = New Point(tubeX - textSize.Width, tubeY + 8)
            If _document.Properties.ShowPipeLength = False Then
                pipeText = ""
            End If

            g.DrawString(pipeText, _dxFont, TextBrush, textPos, fmtOld)

            btnText = _dxKit.GetDxInnerTubeText(tccButtom, _document)
            textSize = g.MeasureString(btnText, _dxFont, _pictBox.Width, fmtOld)
            btnTextPos = New Point(tubeX + btn.Width / dpiScale - (textSize.Width + 2), tubeY - 8)
            g.DrawString(btnText, _dxFont, Brushes.Black, btnTextPos, fmtOld)

        Next

        BottomaHalfERJ += 50
        For n As Integer = 0 To numDxCount - 1
            ' Index 0 maps to TCC2_DxToBranch2 and later indexes to TCC2_DxToBranch4. These pipes
            ' start at the lower segment's left end.
            tccButtom = If(n = 0, DxInnerMark.TCC2_DxToBranch2, DxInnerMark.TCC2_DxToBranch4)
            PointList.Clear()
            PointList.Add(EndpointAhu_Branch(n))
            PointList.Add(New PointF(DxConnectPosRight(n), EndpointAhu_Branch(n).Y))
            PointList.Add(New PointF(DxConnectPosRight(n), BottomaAMode))
            g.DrawLines(If(_lengths(tccButtom) = 0, noGasPen, liqPen3), PointList.ToArray)

            ' Right-hand buttons sit 5 units right of the pipe. Both texts start at the button's
            ' right edge and extend rightwards, so no measuring is needed.
            tubeX = DxConnectPosRight(n) + 5
            tubeY = CInt(BottomaHalfERJ)
            Dim locationTmp As New Point(tubeX * dpiScale, tubeY * dpiScale)
            btn = _tubeButtons(tccButtom)
            btn.Location = locationTmp
            btn.Tag = tccButtom

            'Deploy text.
            pipeText = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(tccButtom))
            textPos = New Point(tubeX + btn.Width / dpiScale, tubeY + 8)

            If _document.Properties.ShowPipeLength = False Then
                pipeText = ""
            End If

            g.DrawString(pipeText, _dxFont, TextBrush, textPos, fmtOld)

            btnText = _dxKit.GetDxInnerTubeText(tccButtom, _document)
            btnTextPos = New Point(tubeX + btn.Width / dpiScale, tubeY - 8)
            g.DrawString(btnText, _dxFont, Brushes.Black, btnTextPos, fmtRightHalf)

        Next

        ' DXの描画
        For n As Integer = 0 To numDxCount - 1
            ' DX images are drawn after all pipes so they cover the pipe ends. Labels DX1, DX2 and
            ' so on sit 25 units left of and 20 above each image.
            g.DrawImage(imgDX, DxConnectPos(n), dxTopPosY, dxWidth, 110)

            ' --- DXラベルの出力処理（DX描画の直後に繰り返し描画する形） ---
            Dim labelText As String = "DX" & (n + 1).ToString()
            Dim labelPos As New Point(DxConnectPos(n) - 25, dxTopPosY - 20)
            g.DrawString(labelText, _dxFontDx, TextBrush, labelPos)
        Next

        ' Each image is offset by about half its size to centre on its joint. For example, the
        ' fitting at x 120 - 12 and y 90 - 11 centres its 24x22 image on (120, 90).
        g.DrawImage(imgReducer, MaxbottomAjus - 10, AvgHeight(0) - 6, 24, 13)
        g.DrawImage(imgReducer, MaxbottomAjus - 10, AvgHeight(1) - 6, 24, 13)
        g.DrawImage(imgDxBranchRight, branchAhuStartX - 12, LeftupPointy - 11, 24, 22)
        g.DrawImage(imgDxBranchLeft, lineStartBottom - 12, AvgHeight(1) - 11 + 1, 24, 22)

        '枝配管No.を表示.
        If _document.Properties.ShowBranchName Then

            ' Names appear only when the branch list count equals GetAllBranchCount(_is3pipe) and
            ' is above 1. Item 0 labels the upper-left fitting and item 1 the lower one, 20 units
            ' below each.
            Dim TCCBranches = getTCCBranches()
            Dim tccscount = _dxDetail.GetAllBranchCount(_is3pipe)
            Dim Point As Point
            If TCCBranches.Count = tccscount Then

                If TCCBranches.Count > 1 Then

                    Dim strBranchA = TCCBranches.Item(0).ModelName
                    Point = New Point(branchAhuStartX, LeftupPointy + 20)
                    g.DrawString(strBranchA, _dxFont, Brushes.Black, Point, fmtRightHalf)

                    Dim strBranchB = TCCBranches.Item(1).ModelName
                    Point = New Point(lineStartBottom, AvgHeight(1) + 20)
                    g.DrawString(strBranchB, _dxFont, Brushes.Black, Point, fmtRightHalf)

                End If

            End If

        End If
        ' The saved transform is restored before only the objects created in this routine are
        ' disposed.
        g.Transform = oldTransform
        oldTransform.Dispose()
        gasPen.Dispose()
        zeroPen.Dispose()
        noGasPen.Dispose()
        gasPen3.Dispose()
        liqPen3.Dispose()
        fmtRightHalf.Dispose()
        fmtOld.Dispose()
        imgReducer.Dispose()

    End Sub
#End Region

#Region "TCC3設定"
    ''' <summary>
    ''' Follows the scheme of picLoadTCC_p2 with four AHU connection heights and a separate gas
    ''' fitting. It places the buttons for TCC3_BranchToAhu1, TCC3_BranchToAhu2 and the TCC3_Dx
    ''' marks. Here the branch fittings themselves, not only their names, depend on the branch count
    ''' check at the end.
    ''' </summary>
    Private Sub picLoadTCC_p3(ByVal g As Graphics)
        Dim dpiScale As Single = g.DpiX / 96.0F
        Dim oldTransform As Matrix = g.Transform
        g.ScaleTransform(dpiScale, dpiScale)

        g.Clear(Color.White)
        g.SmoothingMode = SmoothingMode.None
        Dim GRID_WIDTH As Integer = PanelFixedDxDiagram.GRID_WIDTH
        Dim PAGE_HEIGHT As Integer = PanelFixedDxDiagram.PAGE_HEIGHT
        Dim TITLE_HEIGHT As Integer = PanelFixedDxDiagram.TITLE_HEIGHT

        Dim startPoint As New Point(0, 0)

        Dim DxConnectPos As New List(Of Integer)
        Dim DxConnectPosLeft As New List(Of Integer)
        Dim DxConnectPosRight As New List(Of Integer)

        Dim dxUnitPoints(4) As Point

        Dim gasPen As New Pen(DrawConst.ColorGas, 4)
        ' gasPen2 is the width-4 grey pen that replaces gasPen on a branch-to-AHU pipe of length
        ' 0. DX pipes use noGasPen as in the two-height layout.
        Dim gasPen2 As New Pen(DrawConst.ColorZero, 4)
        Dim zeroPen As New Pen(DrawConst.ColorZero, 3)

        Dim noGasPen As New Pen(DrawConst.ColorZero, 3)

        Dim gasPen3 As New Pen(DrawConst.ColorGas, 3)
        Dim liqPen3 As New Pen(DrawConst.ColorLiq, 3)

        Dim PointList As New List(Of PointF)
        Dim TextBrush As Brush = Brushes.Black

        Dim fmtRightHalf As New System.Drawing.StringFormat()
        fmtRightHalf.Alignment = StringAlignment.Center
        fmtRightHalf.LineAlignment = StringAlignment.Center

        Dim fmtOld As New System.Drawing.StringFormat()
        fmtOld.Alignment = StringAlignment.Near
        fmtOld.LineAlignment = StringAlignment.Center

        Dim btnTemp As Button
        ' All tags are cleared, so buttons not placed below carry no mark afterwards.
        For Each tubeBtn In _tubeButtons.Values
            btnTemp = CType(tubeBtn, Button)
            btnTemp.Tag = Nothing
        Next

        ' The branch list is read once here and used only at the end, where it decides whether
        ' fittings and names are drawn.
        Dim TCCBranches As List(Of FixedBranch) = getTCCBranches()

        Dim imgDX As Image = _document.ImageManager.GetImage(_dxKit.Master(False).ImageName)
        Dim imgReducer As Image = My.Resources.Reducer
        imgReducer.RotateFlip(RotateFlipType.Rotate90FlipNone)
        Dim dxaspect As Double = imgDX.Width / imgDX.Height
        Dim dxWidth As Integer = 110 * dxaspect
        Dim imgDxBranchRight As Image = _document.ImageManager.GetImage("branch_Right_Dx")

        Dim numDxCount As Integer = CInt(_dxKit.GetDxValveCount)
        Dim startX = CInt((_dataGrid.Location.X + _colmunWidth) / dpiScale + 18)
        Dim dxTopPosY As Integer = CInt(_pictBox.Bottom / dpiScale - 115)

        For n As Integer = 0 To numDxCount - 1
            DxConnectPos.Add(CInt(startX + (_colmunWidth / dpiScale) * n))
            DxConnectPosLeft.Add(DxConnectPos(n) + (dxWidth \ 2) - 12)
            DxConnectPosRight.Add(DxConnectPosLeft(n) + 25)

        Next

        Dim ajusPos As Integer = CInt(_pictBox.Width / dpiScale - 250)
        DrawAHUImage(ajusPos, g, gasPen3, TextBrush)

        Dim IntubeMarkWidth = 60
        Dim MaxbottomAjus = ajusPos - IntubeMarkWidth

        ' The four heights are 35, 70, 10 + 26 * 4 + 10 = 124 and 10 + 26 * 5 + 10 = 150. Stubs
        ' and reducers are drawn at each.
        Dim AvgHeight = New List(Of Integer)

        Dim EriaAhuHeight As Integer = 26

        AvgHeight.Add(35)
        AvgHeight.Add(70)
        AvgHeight.Add(10 + (EriaAhuHeight * 4) + 10)
        AvgHeight.Add(10 + (EriaAhuHeight * 5) + 10)

        For Each yPoss As Integer In AvgHeight
            PointList.Clear()
            PointList.Add(New Point(MaxbottomAjus, yPoss))
            PointList.Add(New Point(ajusPos, yPoss))
            g.DrawLines(gasPen, PointList.ToArray)
        Next


        Dim tccButtom As DxInnerMark
        Dim lineStartX As Integer = 20
        Dim LeftupPointy As Integer = 90
        Dim BottomaHalfERJ As Integer = AvgHeight(0)
        Dim BottomaAMode As Integer = CInt(_pictBox.Bottom / dpiScale - 57)


        Dim Branchtoaho1 As List(Of Point) = New List(Of Point)

        Dim Branchtoaho2 As List(Of Point) = New List(Of Point)

        tccButtom = DxInnerMark.TCC3_BranchToAhu1
        PointList.Clear()

        PointList.Add(New Point(MaxbottomAjus - 180, BottomaHalfERJ))
        PointList.Add(New Point(MaxbottomAjus, BottomaHalfERJ))
        ' The TCC3_BranchToAhu1 pipe starts 180 units left of the stubs at y 35.
        g.DrawLines(If(_lengths(tccButtom) = 0, gasPen2, gasPen), PointList.ToArray)

        ' Branchtoaho1 holds the right-hand DX pipe starts at the stub x: index 0 at y 150 and,
        ' from the next add, index 1 at y 124.
        Branchtoaho1.Add(New Point(MaxbottomAjus, AvgHeight(3)))

        Dim tubeX = MaxbottomAjus - 60
        Dim tubeY = BottomaHalfERJ - 21
        Dim btn = _tubeButtons(tccButtom)
        btn.Location = New Point(tubeX * dpiScale, tubeY * dpiScale)
        btn.Tag = DxInnerMark.TCC3_BranchToAhu1

        'Deploy text.
        Dim pipeText As String = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(tccButtom))
        Dim textSize As SizeF = g.MeasureString(pipeText, _dxFont, _pictBox.Width, fmtOld)
        ' In this section the length text sits 10 units below the button top and the caption 4
        ' units above it.
        Dim textPos As New Point(tubeX - textSize.Width, tubeY + 10)
        If _document.Properties.ShowPipeLength = False Then
            pipeText = ""
        End If
        g.DrawString(pipeText, _dxFont, TextBrush, textPos, fmtOld)

        Dim btnText As String = _dxKit.GetDxInnerTubeText(tccButtom, _document)
        textSize = g.MeasureString(btnText, _dxFont, _pictBox.Width, fmtOld)
        Dim btnTextPos As New Point(tubeX + btn.Width / dpiScale - (textSize.Width + 2), tubeY - 4)
        g.DrawString(btnText, _dxFont, Brushes.Black, btnTextPos, fmtRightHalf)

        'Image connect Pipes
        'Ahu
        Dim AhuItemEriaPointStartY As Integer = CInt((AvgHeight(0) - 11) + 7)
        Dim AhuItemEriaPointMiddleY As Integer = AhuItemEriaPointStartY + 7 + 11

        tccButtom = DxInnerMark.TCC3_BranchToAhu2
        PointList.Clear()
        BottomaHalfERJ = AvgHeight(1)

        PointList.Clear()
        ' From the fitting at y 49, the pipe goes 30 units right, steps down to y 70 and runs to
        ' the stubs.
        PointList.Add(New Point(MaxbottomAjus - 180, AhuItemEriaPointMiddleY))
        PointList.Add(New Point(MaxbottomAjus - 150, AhuItemEriaPointMiddleY))
        PointList.Add(New Point(MaxbottomAjus - 150, BottomaHalfERJ))
        PointList.Add(New Point(MaxbottomAjus, BottomaHalfERJ))
        g.DrawLines(If(_lengths(tccButtom) = 0, gasPen2, gasPen), PointList.ToArray)
        Branchtoaho1.Add(New Point(MaxbottomAjus, AvgHeight(2)))

        tubeX = MaxbottomAjus - 60
        tubeY = BottomaHalfERJ - 21
        btn = _tubeButtons(tccButtom)
        btn.Location = New Point(tubeX * dpiScale, tubeY * dpiScale)
        btn.Tag = DxInnerMark.TCC3_BranchToAhu2

        'Deploy text.
        pipeText = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(tccButtom))
        textSize = g.MeasureString(pipeText, _dxFont, _pictBox.Width, fmtOld)
        textPos = New Point(tubeX - textSize.Width, tubeY + 10)
        If _document.Properties.ShowPipeLength = False Then
            pipeText = ""
        End If
        g.DrawString(pipeText, _dxFont, TextBrush, textPos, fmtOld)

        btnText = _dxKit.GetDxInnerTubeText(tccButtom, _document)
        textSize = g.MeasureString(btnText, _dxFont, _pictBox.Width, fmtOld)
        btnTextPos = New Point(tubeX + btn.Width / dpiScale - (textSize.Width + 2), tubeY - 4)
        g.DrawString(btnText, _dxFont, Brushes.Black, btnTextPos, fmtRightHalf)

        tccButtom = DxInnerMark.TCC3_inToBranchGas
        PointList.Clear()
        ' The gas feed from x 20 to the fitting at y 42 is always drawn with gasPen and gets no
        ' button or length text.
        PointList.Add(New Point(lineStartX, AhuItemEriaPointStartY + 12 - 1))
        PointList.Add(New Point(MaxbottomAjus - 180, AhuItemEriaPointStartY + 12 - 1))
        g.DrawLines(gasPen, PointList.ToArray)

        'RightItemEria

        Dim branchAhuStartX As Integer = lineStartX + 100
        PointList.Clear()
        PointList.Add(New Point(lineStartX, LeftupPointy))
        PointList.Add(New Point(branchAhuStartX, LeftupPointy))
        g.DrawLines(liqPen3, PointList.ToArray)
        ' As in the two-height layout, index 0 starts 6 units below the liquid line and index 1
        ' starts 8 units above it, at x 120.
        Branchtoaho2.Add(New Point(branchAhuStartX, LeftupPointy + 7 - 1))
        Branchtoaho2.Add(New Point(branchAhuStartX, LeftupPointy - 7 - 1))

        'Image connect Pipes
        'Ahu
        Dim AhuItemEriaPointStart_1 As New Point(53, AvgHeight(0) - 3)
        Dim AhuItemEriaPointStart_2 As New Point(53, LeftupPointy - 9)
        If _inTube IsNot Nothing Then
            Dim AhuItemerialdText As String = FixedDatas.GetPipeDiameterText(_document, _inTube.GetPipeSize.Gaz)
            Dim AhuItemerialpText As String = FixedDatas.GetPipeDiameterText(_document, _inTube.GetPipeSize.Liquid)
            g.DrawString(AhuItemerialdText, _dxFont, TextBrush, AhuItemEriaPointStart_1, fmtRightHalf)
            g.DrawString(AhuItemerialpText, _dxFont, TextBrush, AhuItemEriaPointStart_2, fmtRightHalf)
        Else
            Dim AhuItemerialuiText As String = _languageUty.GetString("DO001O0023")
            g.DrawString(AhuItemerialuiText, _dxFont, TextBrush, AhuItemEriaPointStart_2, fmtRightHalf)
        End If

        'DXConnect

        BottomaHalfERJ = CInt(BottomaAMode - 200)
        For n As Integer = 0 To numDxCount - 1
            ' Index 0 maps to TCC3_DxGasToBranchGas1 and later indexes to TCC3_DxLiqToBranchLiq1.
            ' Both start from the liquid fitting points in Branchtoaho2.
            tccButtom = If(n = 0, DxInnerMark.TCC3_DxGasToBranchGas1, DxInnerMark.TCC3_DxLiqToBranchLiq1)
            PointList.Clear()
            PointList.Add(Branchtoaho2(n))
            PointList.Add(New PointF(DxConnectPosLeft(n), Branchtoaho2(n).Y))
            PointList.Add(New PointF(DxConnectPosLeft(n), BottomaAMode))
            g.DrawLines(If(_lengths(tccButtom) = 0, noGasPen, liqPen3), PointList.ToArray)

            tubeX = DxConnectPosLeft(n) - 21
            tubeY = CInt(BottomaHalfERJ)
            Dim locationTmp As New Point(tubeX * dpiScale, tubeY * dpiScale)
            btn = _tubeButtons(tccButtom)
            btn.Location = locationTmp
            btn.Tag = tccButtom

            'Deploy text.
            pipeText = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(tccButtom))
            textSize = g.MeasureString(pipeText, _dxFont, _pictBox.Width, fmtOld)
            textPos = New Point(tubeX - textSize.Width, tubeY + 8)
            If _document.Properties.ShowPipeLength = False Then
                pipeText = ""
            End If
            g.DrawString(pipeText, _dxFont, TextBrush, textPos, fmtOld)

            btnText = _dxKit.GetDxInnerTubeText(tccButtom, _document)
            textSize = g.MeasureString(btnText, _dxFont, _pictBox.Width, fmtOld)
            btnTextPos = New Point(tubeX + btn.Width / dpiScale - (textSize.Width + 2), tubeY - 8)
            g.DrawString(btnText, _dxFont, Brushes.Black, btnTextPos, fmtOld)

        Next

        BottomaHalfERJ += 50
        For n As Integer = 0 To numDxCount - 1
            ' These pipes start at the stub x on y 150 or 124, run left to the DX's right x, then
            ' go down. Index 0 maps to TCC3_DxGasToBranchGas2 and later indexes to
            ' TCC3_DxLiqToBranchLiq2.
            tccButtom = If(n = 0, DxInnerMark.TCC3_DxGasToBranchGas2, DxInnerMark.TCC3_DxLiqToBranchLiq2)
            PointList.Clear()
            PointList.Add(Branchtoaho1(n))

            PointList.Add(New PointF(DxConnectPosRight(n), Branchtoaho1(n).Y))
            PointList.Add(New PointF(DxConnectPosRight(n), BottomaAMode))

            g.DrawLines(If(_lengths(tccButtom) = 0, noGasPen, liqPen3), PointList.ToArray)

            tubeX = DxConnectPosRight(n) + 5
            tubeY = CInt(BottomaHalfERJ)

            Dim locationTmp As New Point(tubeX * dpiScale, tubeY * dpiScale)
            btn = _tubeButtons(tccButtom)
            btn.Location = locationTmp
            btn.Tag = tccButtom

            'Deploy text.
            pipeText = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(tccButtom))
            textPos = New Point(tubeX + btn.Width / dpiScale, tubeY + 8)

            If _document.Properties.ShowPipeLength = False Then
                pipeText = ""
            End If
            g.DrawString(pipeText, _dxFont, TextBrush, textPos, fmtOld)

            btnText = _dxKit.GetDxInnerTubeText(tccButtom, _document)
            btnTextPos = New Point(tubeX + btn.Width / dpiScale, tubeY - 8)
            g.DrawString(btnText, _dxFont, Brushes.Black, btnTextPos, fmtRightHalf)
        Next

        ' DXの描画
        For n As Integer = 0 To numDxCount - 1
            g.DrawImage(imgDX, DxConnectPos(n), dxTopPosY, dxWidth, 110)

            ' --- DXラベルの出力処理（DX描画の直後に繰り返し描画する形） ---
            Dim labelText As String = "DX" & (n + 1).ToString()
            Dim labelPos As New Point(DxConnectPos(n) - 25, dxTopPosY - 20)
            g.DrawString(labelText, _dxFontDx, TextBrush, labelPos)
        Next


        For Each aa In AvgHeight
            ' One reducer is centred on each of the four stubs.
            g.DrawImage(imgReducer, MaxbottomAjus - 10, aa - 6, 24, 13)
        Next

        ' The expected count is twice GetAllBranchCount(_is3pipe), whereas the two-height layout
        ' compares against the count itself.
        Dim DxBranchCount = _dxDetail.GetAllBranchCount(_is3pipe) * 2

        If TCCBranches.Count = DxBranchCount Then
            If TCCBranches.Count > 1 Then

                ' nResult is MaxbottomAjus - 192, so the 24-wide image spans -192 to -168 with its
                ' centre at -180, where the gas feed ends. Its top at 31 puts its centre on y 42.
                Dim nResult As Integer = MaxbottomAjus - 32 - 160

                g.DrawImage(imgDxBranchRight, nResult, AhuItemEriaPointStartY, 24, 22)

                If _document.Properties.ShowBranchName = True Then
                    Dim strBranchBottomAjus_Reducer_left As String = TCCBranches.Item(1).ModelName
                    ' Item 1's name is centred on the fitting's left edge, 20 units below the feed
                    ' line at y 62.
                    Dim PointnBottomAjus_Reducer_left As New Point(nResult, AhuItemEriaPointStartY + 12 - 1 + 20)
                    g.DrawString(strBranchBottomAjus_Reducer_left, _dxFont, Brushes.Black, PointnBottomAjus_Reducer_left, fmtRightHalf)
                End If


                ' The liquid fitting uses the same right-branch image, centred on (120, 90), and
                ' is labelled with item 0.
                g.DrawImage(imgDxBranchRight, branchAhuStartX - 12, LeftupPointy - 11, 24, 22)

                If _document.Properties.ShowBranchName = True Then
                    Dim strBranchAhuStart_Branchright As String = TCCBranches.Item(0).ModelName
                    Dim PointnAhuStart_Branchright As New Point(branchAhuStartX, LeftupPointy + 20)
                    g.DrawString(strBranchAhuStart_Branchright, _dxFont, Brushes.Black, PointnAhuStart_Branchright, fmtRightHalf)

                End If

            End If

        End If

        ' The caller's transform is restored before only the objects created here are disposed.
        g.Transform = oldTransform
        oldTransform.Dispose()
        gasPen.Dispose()
        gasPen2.Dispose()
        zeroPen.Dispose()
        noGasPen.Dispose()
        gasPen3.Dispose()
        liqPen3.Dispose()
        fmtRightHalf.Dispose()
        fmtOld.Dispose()
        imgReducer.Dispose()

    End Sub

#End Region

End Class
