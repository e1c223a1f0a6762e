' Paints the schematic for a TCC type 4 DX kit layout: two gas branches and two liquid branches
' fed from the left, stub lines into an AHU image on the right, vertical pipes down to one DX kit
' image per valve, branch fittings and text labels. Geometry is computed in 96-dpi logical units
' under a scale transform, while the clickable tube buttons in _tubeButtons are placed in device
' pixels and tagged with their DxInnerMark. Each pipe is drawn with the zero-colour pen when its
' entry in _lengths is zero, otherwise in the gas or liquid colour. The incoming transform is
' saved first and restored at the end.
Imports VALVIRIO.Windows.Drawing
Imports Belnedex.CadDrawing
Imports Belnedex.CadDrawing.DrawingObj
Imports System.Drawing.Drawing2D

Partial Public Class DxKitProperty3
    Inherits Form

#Region "Member"
#End Region

#Region "Member Tube"

#End Region

#Region "Draw TCC Type4 Picture"

    ''' <summary>
    ''' Needs _tubeButtons and _lengths to hold an entry for every TCC4 mark used below, and a DX
    ''' kit master image the ImageManager can supply.
    ''' </summary>
    Private Sub picLoadTCC_p4(g As Graphics)
        'Elements preparation
        Dim scalefactor As Single = g.DpiX / 96.0F  '96dpi = 100%
        ' Graphics.Transform returns a copy, so this keeps the caller's transform intact for
        ' restoring after ScaleTransform changes it.
        Dim matrix As System.Drawing.Drawing2D.Matrix = g.Transform
        g.ScaleTransform(scalefactor, scalefactor)

        'Background
        g.Clear(Color.White)
        g.SmoothingMode = SmoothingMode.None

        'Basic position
        Dim zero As New Point(0, 0)

        ' One entry per DX kit, indexed by kit number: the kit image's left X, and the X of its
        ' liquid and gas vertical pipes.
        Dim toAhuXs As New List(Of Integer)      'all elements are matched with each ahu kit.
        Dim liqBranchXs As New List(Of Integer)      'temp liq branch left and right X of liq.
        Dim gasBranchXs As New List(Of Integer)      'temp gas branch left and right X of gas.
        Dim points(4) As Point

        ' Zero-colour pens draw pipes whose length is zero; the gas and liquid colours draw pipes
        ' that have a length.
        Dim ltPipeSize As Pen = New Pen(DrawConst.ColorZero, 4) 'Build Pen
        Dim ltGasKitMain As Pen = New Pen(DrawConst.ColorGas, 4) 'Build Pen
        Dim toAhu As Pen = New Pen(DrawConst.ColorZero, 3) 'Build Pen
        Dim toAhuSize As Pen = New Pen(DrawConst.ColorZero, 3) 'Build Pen
        Dim toAhuGas As Pen = New Pen(DrawConst.ColorGas, 3) 'Build Pen
        Dim toAhuLiq As Pen = New Pen(DrawConst.ColorLiq, 3) 'Build Pen

        ' Reused for every polyline, so it is cleared before each one is built.
        Dim lines As New List(Of PointF)
        Dim brush As Brush = Brushes.Black
        Dim sf As New StringFormat With {
        .Alignment = StringAlignment.Center,
        .LineAlignment = StringAlignment.Center
    }
        Dim sfNear As New StringFormat With {
        .Alignment = StringAlignment.Near,
        .LineAlignment = StringAlignment.Center
    }

        Dim X As Integer = 0
        Dim Y As Integer = 0
        Dim meaText As String = ""
        Dim meaSize As SizeF = Nothing
        Dim meaPoint As Point = Nothing
        Dim nameText As String = ""
        Dim nameLocation As Point = Nothing
        Dim innerMark As DxInnerMark

        'Clear tube button tags (pictureBox_Paint shows or hides them)
        For Each dxbutton As Button In _tubeButtons.Values
            ' Buttons repositioned below get their mark back as Tag, so any button this layout
            ' does not use stays untagged.
            dxbutton.Tag = Nothing
        Next

        'Prepare collection to store in and out connection points
        Dim inConnectPoints As New List(Of Point)    'temp connect points of gas and liq.
        Dim outConnectPoints As New List(Of Point)

        'Init parameters
        Dim DxKitImage As Image = _document.ImageManager.GetImage(_dxKit.Master(False).ImageName)
        Dim image45ElbowTypeDown As Image = My.Resources.Reducer
        ' Turned 90 degrees so the reducer lies along the horizontal gas stubs; the image is
        ' disposed at the end of the method.
        image45ElbowTypeDown.RotateFlip(RotateFlipType.Rotate90FlipNone)
        ' Kit images are drawn 110 units tall, so the width keeps the aspect ratio: a 200x100
        ' image gives ratio 2 and a width of 220.
        Dim dxkitImageScale As Double = DxKitImage.Width / DxKitImage.Height
        Dim DxKitImageWidth As Integer = CInt(110 * dxkitImageScale)
        Dim mainBranchImage As Image = _document.ImageManager.GetImage("branch_Right_Dx")
        Dim dxValveCount As Integer = _dxKit.GetDxValveCount()

        ' Grid position and column width are device pixels, so they are divided by scalefactor;
        ' e.g. (10 + 90) / 1.5 + 18 = 84.67, stored as 85.
        Dim leftX As Integer = (_dataGrid.Location.X + _colmunWidth) / scalefactor + 18
        Dim bottomY As Integer = _pictBox.Bottom / scalefactor - 115
        Dim imageY As Integer = bottomY

        ' Kits are spaced one grid column apart. With leftX 85, a 100-unit column and kit width
        ' 110, kit 2 sits at 185, its liquid pipe at 185 + 55 - 12 = 228 and its gas pipe 25 to
        ' the right at 253.
        For i As Integer = 0 To dxValveCount - 1
            toAhuXs.Add(leftX + _colmunWidth / scalefactor * i)
            liqBranchXs.Add(toAhuXs(i) + DxKitImageWidth \ 2 - 12)
            gasBranchXs.Add(liqBranchXs(i) + 25)
        Next

        ' The AHU is drawn 250 units in from the right edge; every gas stub ends at its left side.
        Dim ahuLeft As Integer = _pictBox.Width / scalefactor - 250
        DrawAHUImage(ahuLeft, g, toAhuGas, brush)

        ' Six stub heights: 35, 70 and 105 serve the branch outlets, and 135, 149 and 163 serve
        ' the kit gas pipes.
        Dim gasBranchToAhuX As Integer = ahuLeft - 60
        Dim gasBranchesY As New List(Of Integer)
        Dim BaseY As Integer = 35
        gasBranchesY.Add(BaseY)
        gasBranchesY.Add(BaseY * 2)
        gasBranchesY.Add(BaseY * 3)

        Dim gasMainBranchY As Integer = 163

        gasBranchesY.Add(gasMainBranchY - 26 - 2)
        gasBranchesY.Add(gasMainBranchY - 13 - 1)
        gasBranchesY.Add(gasMainBranchY)


        'Draw gas pipe between main branch to ahu node
        For Each jobY As Integer In gasBranchesY
            lines.Clear()
            lines.Add(New PointF(gasBranchToAhuX, jobY))
            lines.Add(New PointF(ahuLeft, jobY))
            g.DrawLines(ltGasKitMain, lines.ToArray())
        Next

        'Draw Gas branchs horizontal line and pipe size between branchs
        Dim gasBranchNodeToAHU1Length As Decimal = _lengths(DxInnerMark.TCC4_GasBranchUpToAhu1)
        ' The pipe from the upper gas branch to the first AHU stub, at Y 35.
        Dim gasPipeLtGasToAhu1 As Pen = If(gasBranchNodeToAHU1Length = 0, ltPipeSize, ltGasKitMain)
        lines.Clear()
        lines.Add(New PointF(gasBranchToAhuX - 240, gasBranchesY(0)))
        lines.Add(New PointF(gasBranchToAhuX, gasBranchesY(0)))
        g.DrawLines(gasPipeLtGasToAhu1, lines.ToArray())

        Dim gasBranchNodeWithDownBranchLength As Decimal = _lengths(DxInnerMark.TCC4_GasBranchUpToBranchDown)
        Dim gasPipeUpToDown As Pen = If(gasBranchNodeWithDownBranchLength = 0, ltPipeSize, ltGasKitMain)
        lines.Clear()
        ' Step line from the upper branch down to the lower branch node 120 units left of the
        ' stubs, going from Y 48 to Y 77.
        lines.Add(New PointF(gasBranchToAhuX - 240, gasBranchesY(0) + 11 + 2))
        lines.Add(New PointF(gasBranchToAhuX - 220, gasBranchesY(0) + 11 + 2))
        lines.Add(New PointF(gasBranchToAhuX - 220, gasBranchesY(1) + 11 - 4))
        lines.Add(New PointF(gasBranchToAhuX - 120, gasBranchesY(1) + 11 - 4))
        g.DrawLines(gasPipeUpToDown, lines.ToArray())


        Dim gasBranchNodeToAHU2Length As Decimal = _lengths(DxInnerMark.TCC4_GasBranchDownToAhu2)
        Dim gasPipeDnToAhu As Pen = If(gasBranchNodeToAHU2Length = 0, ltPipeSize, ltGasKitMain)
        lines.Clear()
        ' From the lower branch node along Y 70 to the second stub.
        lines.Add(New PointF(gasBranchToAhuX - 120, gasBranchesY(1)))
        lines.Add(New PointF(gasBranchToAhuX, gasBranchesY(1)))
        g.DrawLines(gasPipeDnToAhu, lines.ToArray())

        Dim gasBranchNodeToAHU3Length As Decimal = _lengths(DxInnerMark.TCC4_GasBranchDownToAhu3)
        Dim gasPipeDnToAhu3 As Pen = If(gasBranchNodeToAHU3Length = 0, ltPipeSize, ltGasKitMain)
        lines.Clear()
        ' From the lower branch's side outlet down to the third stub at Y 105.
        lines.Add(New PointF(gasBranchToAhuX - 120, gasBranchesY(1) + 11 + 2))
        lines.Add(New PointF(gasBranchToAhuX - 100, gasBranchesY(1) + 11 + 2))
        lines.Add(New PointF(gasBranchToAhuX - 100, gasBranchesY(2)))
        lines.Add(New PointF(gasBranchToAhuX, gasBranchesY(2)))
        g.DrawLines(gasPipeDnToAhu3, lines.ToArray())

        lines.Clear()
        ' Gas inlet from X 20 into the upper branch at Y 42.
        lines.Add(New PointF(20, gasBranchesY(0) - 4 + 11))
        lines.Add(New PointF(gasBranchToAhuX - 240, gasBranchesY(0) - 4 + 11))
        g.DrawLines(ltGasKitMain, lines.ToArray())

        ' Fitting positions for the upper and lower gas branches; they become the first two
        ' entries matched against the branch list.
        outConnectPoints.Add(New Point(gasBranchToAhuX - 240 - 12, gasBranchesY(0) - 4))
        outConnectPoints.Add(New Point(gasBranchToAhuX - 135, gasBranchesY(1) - 4))

        'Draw gas pipe buttons and size label
        For tubeMark As DxInnerMark = DxInnerMark.TCC4_GasBranchUpToAhu1 To DxInnerMark.TCC4_GasBranchDownToAhu3
            ' Default position is 35 left of the stubs and 21 above the pipe; each case moves it
            ' onto its own pipe.
            X = gasBranchToAhuX - 35
            Y = -21
            Select Case tubeMark
                Case DxInnerMark.TCC4_GasBranchUpToAhu1
                    X -= 70
                    Y += gasBranchesY(0)

                Case DxInnerMark.TCC4_GasBranchUpToBranchDown
                    X -= 120
                    Y += (gasBranchesY(1) + 11 - 4)

                Case DxInnerMark.TCC4_GasBranchDownToAhu2
                    Y += gasBranchesY(1)

                Case DxInnerMark.TCC4_GasBranchDownToAhu3
                    Y += gasBranchesY(2)
            End Select

            ' Controls are not affected by the Graphics transform, so logical coordinates are
            ' multiplied back to device pixels.
            _tubeButtons(tubeMark).Location = New Point(X * scalefactor, Y * scalefactor)
            _tubeButtons(tubeMark).Tag = tubeMark
            'Pipe length
            meaText = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(tubeMark), False, False)
            meaSize = g.MeasureString(meaText, _dxFont, Me._pictBox.Width, sfNear)
            meaPoint = New Point(X - meaSize.Width, Y + 10)
            If Not _document.Properties.ShowPipeLength Then meaText = ""
            g.DrawString(meaText, _dxFont, brush, meaPoint, sfNear)

            'Pipe name
            nameText = _dxKit.GetDxInnerTubeText(tubeMark, _document, "", True)
            meaSize = g.MeasureString(nameText, _dxFont, Me._pictBox.Width, sfNear)
            ' Button width is in device pixels, so it is divided by scalefactor before it is
            ' combined with the measured name width.
            nameLocation = New Point(X + _tubeButtons(tubeMark).Width / scalefactor - (meaSize.Width + 2), Y - 4)
            g.DrawString(nameText, _dxFont, System.Drawing.Brushes.Black, nameLocation, sf)
        Next

        'Liq pipes
        Dim iX As Integer = 20
        ' The liquid inlet runs from X 20 to X 120 along Y 120.
        Dim branchY As Integer = 120
        Dim branchFromHz As Integer = gasBranchesY(0)
        Dim diameterY As Integer = _pictBox.Bottom / scalefactor - 57
        Dim kitCapacityX As Integer = liqBranchXs(0)
        Dim kitConnectPointX As Integer = gasBranchXs(0)
        Dim branchX2 As Integer = iX + 100


        lines.Clear()
        lines.Add(New Point(iX, branchY))
        lines.Add(New Point(branchX2, branchY))
        g.DrawLines(toAhuLiq, lines.ToArray())


        ' The first kit's liquid pipe leaves the lower side of the first liquid branch at (120,
        ' 126); the upper outlet at Y 112 carries on to the second branch at X 120 + 117 - 20 =
        ' 217.
        inConnectPoints.Add(New Point(branchX2, branchY + 7 - 1))
        Dim branchX20 As New Point(branchX2, branchY - 7 - 1)
        Dim downX20 As Integer = branchX20.X + 117 - iX

        Dim liqBranchToBranchLength As Decimal = _lengths(DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown)
        Dim toAhuLiqLength As Pen = If(liqBranchToBranchLength = 0, toAhuSize, toAhuLiq)

        lines.Clear()
        lines.Add(branchX20)
        lines.Add(New Point(downX20, branchX20.Y))
        g.DrawLines(toAhuLiqLength, lines.ToArray())

        ' Outlets of the second liquid branch at Y 118 and Y 104 become the start points for kits
        ' 2 and 3.
        inConnectPoints.Add(New Point(downX20, branchX20.Y + 7 - 1))
        inConnectPoints.Add(New Point(downX20, branchX20.Y - 7 - 1))

        'Draw liq branch button and length and name
        X = downX20 - 35
        Y = branchX20.Y - 21
        _tubeButtons(DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown).Location = New Point(X * scalefactor, Y * scalefactor)
        _tubeButtons(DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown).Tag = DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown
        'Pipe length
        meaText = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown), False, False)
        meaSize = g.MeasureString(meaText, _dxFont, Me._pictBox.Width, sfNear)
        meaPoint = New Point(X - meaSize.Width, Y + 10)
        If Not _document.Properties.ShowPipeLength Then meaText = ""
        g.DrawString(meaText, _dxFont, brush, meaPoint, sfNear)
        'Pipe name
        nameText = _dxKit.GetDxInnerTubeText(DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown, _document, "", True)
        meaSize = g.MeasureString(nameText, _dxFont, Me._pictBox.Width, sfNear)
        nameLocation = New Point(X + _tubeButtons(DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown).Width - (meaSize.Width + 2), Y - 4)
        g.DrawString(nameText, _dxFont, System.Drawing.Brushes.Black, nameLocation, sf)

        'Draw pipe size between main branch to ahu node
        Dim meaTextPoint As New Point(53, gasBranchesY(0) - 3)
        Dim meaTextDiameterPoint As New Point(53, branchY - 9)

        'Draw pipe diameter
        If _inTube IsNot Nothing Then
            Dim gaz As String = FixedDatas.GetPipeDiameterText(_document, _inTube.GetPipeSize().Gaz, False)
            Dim txt As String = FixedDatas.GetPipeDiameterText(_document, _inTube.GetPipeSize().Liquid, False)

            g.DrawString(gaz, _dxFont, brush, meaTextPoint, sf)
            g.DrawString(txt, _dxFont, brush, meaTextDiameterPoint, sf)
        Else
            ' With no inlet tube only the liquid slot gets text, a localized string looked up by
            ' resource key.
            Dim txt As String = _languageUty.GetString("DO001O0023")
            g.DrawString(txt, _dxFont, brush, meaTextDiameterPoint, sf)
        End If

        ' Liquid pipe buttons go 180 units above the pipe ends at diameterY.
        Y = diameterY - 180            'draw liq pipddes from liq branch node to AHU

        ' Three kit slots exist: the Select maps indices 0 to 2, and inConnectPoints holds three
        ' start points.
        For i As Integer = 0 To dxValveCount - 1
            Select Case i
                Case 0
                    innerMark = DxInnerMark.TCC4_LiqConnect_Kit1
                Case 1
                    innerMark = DxInnerMark.TCC4_LiqConnect_Kit2
                Case 2
                    innerMark = DxInnerMark.TCC4_LiqConnect_Kit3
            End Select

            lines.Clear()
            lines.Add(inConnectPoints(i))

            ' L-shaped pipe: across from the branch outlet to the kit's liquid X, then down to
            ' diameterY.
            lines.Add(New PointF(liqBranchXs(i), inConnectPoints(i).Y))
            lines.Add(New PointF(liqBranchXs(i), CSng(diameterY)))
            g.DrawLines(If(_lengths(innerMark) = 0, toAhuSize, toAhuLiq), lines.ToArray())

            ' Liquid buttons sit 21 left of the vertical pipe, with the length text drawn further
            ' left.
            X = liqBranchXs(i) - 21
            Dim connectPoint As Point = New Point(X * scalefactor, Y * scalefactor)

            _tubeButtons(innerMark).Location = connectPoint
            _tubeButtons(innerMark).Tag = innerMark

            'Pipe length
            meaText = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(innerMark), False, False)
            meaSize = g.MeasureString(meaText, _dxFont, Me._pictBox.Width, sfNear)
            meaPoint = New Point(X - meaSize.Width, Y + 8)
            If Not _document.Properties.ShowPipeLength Then meaText = ""

            g.DrawString(meaText, _dxFont, brush, meaPoint, sfNear)
            'Pipe name
            nameText = _dxKit.GetDxInnerTubeText(innerMark, _document, "", True)


            meaSize = g.MeasureString(nameText, _dxFont, Me._pictBox.Width, sfNear)
            nameLocation = New Point(X + _tubeButtons(innerMark).Width / scalefactor - (meaSize.Width + 2), Y - 8)
            g.DrawString(nameText, _dxFont, System.Drawing.Brushes.Black, nameLocation, sfNear)
        Next

        ' Gas buttons are placed 50 units lower so they do not overlap the liquid ones.
        Y = Y + 50

        For i As Integer = 0 To dxValveCount - 1

            'draw gas pipes from gas branch node to AHU
            Select Case i
                Case 0
                    innerMark = DxInnerMark.TCC4_GasConnect_Kit1
                Case 1
                    innerMark = DxInnerMark.TCC4_GasConnect_Kit2
                Case 2
                    innerMark = DxInnerMark.TCC4_GasConnect_Kit3
            End Select

            lines.Clear()
            ' Kit i uses stub height index 5 - i, so kit 1 runs at Y 163, kit 2 at 149 and kit 3
            ' at 135, each joining its AHU stub at the same height.
            lines.Add(New PointF(gasBranchToAhuX, gasBranchesY(5 - i)))
            lines.Add(New PointF(gasBranchXs(i), gasBranchesY(5 - i)))
            lines.Add(New PointF(gasBranchXs(i), CSng(diameterY)))
            g.DrawLines(If(_lengths(innerMark) = 0, toAhuSize, toAhuGas), lines.ToArray())

            ' Gas buttons sit right of the vertical pipe, and their length and name text go right
            ' of the button.
            X = gasBranchXs(i) + 5

            Dim connectPoint As Point = New Point(X * scalefactor, Y * scalefactor)
            _tubeButtons(innerMark).Location = connectPoint
            _tubeButtons(innerMark).Tag = innerMark

            'Pipe length
            meaText = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _lengths(innerMark), False, False)
            meaPoint = New Point(X + _tubeButtons(innerMark).Width / scalefactor, Y + 8)
            If Not _document.Properties.ShowPipeLength Then meaText = ""
            g.DrawString(meaText, _dxFont, brush, meaPoint, sfNear)

            'Pipe name
            nameText = _dxKit.GetDxInnerTubeText(innerMark, _document, "", True)
            nameLocation = New Point(X + _tubeButtons(innerMark).Width / scalefactor, Y - 8)
            g.DrawString(nameText, _dxFont, System.Drawing.Brushes.Black, nameLocation, sf)
        Next

        'DX kit
        For i As Integer = 0 To dxValveCount - 1

            ' Drawn after the pipes so each image covers the pipe ends at diameterY, which falls
            ' inside the image's height.
            g.DrawImage(DxKitImage, toAhuXs(i), imageY, DxKitImageWidth, 110)

            ' Label "DX1", "DX2" and so on, placed 25 left of and 20 above the kit image.
            Dim kitName As String = "DX" & (i + 1).ToString()
            Dim namePoints As New Point(toAhuXs(i) - 25, imageY - 20)
            g.DrawString(kitName, _dxFontDx, brush, namePoints)
        Next

        'Draw elbow image45ElbowTypeDown
        For Each jobY In gasBranchesY
            ' A reducer image is drawn at each of the six stub junctions.
            g.DrawImage(image45ElbowTypeDown, gasBranchToAhuX - 10, jobY - 6, 24, 13)
        Next

        'Draw main branch image
        outConnectPoints.Add(New Point(branchX2 - 12, branchY - 11))
        outConnectPoints.Add(New Point(downX20 - 12, branchX20.Y - 11))

        Dim branches As List(Of FixedBranch) = getTCCBranches()
        'Draw main branch images and names
        If outConnectPoints.Count = branches.Count Then
            For i As Integer = 0 To outConnectPoints.Count - 1
                g.DrawImage(mainBranchImage, outConnectPoints(i).X, outConnectPoints(i).Y, 24, 22)
                If _document.Properties.ShowBranchName Then
                    Dim branchName As String = branches(i).ModelName
                    Dim pt As Point = New Point(outConnectPoints(i).X, outConnectPoints(i).Y + 22 + 6)
                    ' The two gas branch names shift 10 left and the two liquid names 20 right.
                    If i < 2 Then
                        pt.X -= 10
                    Else
                        pt.X += 20
                    End If
                    g.DrawString(branchName, _dxFont, Brushes.Black, pt, sf)
                End If
            Next
        End If

        ' Pens, the rotated image and the string formats created here are disposed; the stock
        ' Brushes and the images from the ImageManager are not.
        ltPipeSize.Dispose()
        ltGasKitMain.Dispose()
        toAhu.Dispose()
        toAhuSize.Dispose()
        toAhuGas.Dispose()
        toAhuLiq.Dispose()
        image45ElbowTypeDown.Dispose()
        sf.Dispose()
        sfNear.Dispose()

        'Clear transform
        g.Transform = matrix
        matrix.Dispose()
    End Sub
#End Region


End Class
