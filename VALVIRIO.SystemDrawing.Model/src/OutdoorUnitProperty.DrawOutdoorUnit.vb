' Draws the outdoor-unit part of a tubing system's piping diagram onto a Graphics surface: up to
' four unit images with model labels, the vertical main tube, the branch fittings that split it
' toward each unit, and optional balance piping between units. DrawOutdoorUnit reads the master
' unit and its set members from the TubingSystem and passes five-unit sets to DrawOutdoorUnit5.
' Every other layout comes from fixed DrawSettings coordinates under a DPI scale transform. Each
' tube segment gets its color from the length that GetTube returns for a TubeLocationKeys value.
' The transform and pens are restored and released in a Finally block once the Try is entered.
Partial Public Class OutdoorUnitProperty
    Inherits DialogBaseBase

#Region "Shared Method"

    ''' <summary>
    ''' Clears g and redraws the diagram from scratch. height is the y coordinate where the main
    ''' tube leaves the drawing at the bottom. lpPos picks the large PAC unit whose branches are
    ''' used, and -1 means none. Large PAC systems need a valid lpPos, or the method stops after
    ''' drawing the first fitting.
    ''' </summary>
    Public Shared Sub DrawOutdoorUnit(ByVal g As Drawing.Graphics, ByVal ts As TubingSystem, ByVal labelFont As Font,
                                      ByVal height As Double, ByVal imageManeger As ImageManager, ByVal lpPos As GlobalModule.LargePACSysPos)

        ''描画するOutdoorUnitのlocationを確定
        Dim loc As New Point(0, 0)

        ' With no master unit the method returns at once, so the surface is neither cleared nor
        ' drawn.
        Dim ou As FixedOutdoorUnit = ts.GetSystemOuMaster()
        If ou Is Nothing Then Exit Sub

        ' Five-unit sets are passed on before any transform or clearing happens here, so
        ' DrawOutdoorUnit5 owns the whole drawing in that case.
        If ou.SetOutdoorUnits.Count = 5 Then
            DrawOutdoorUnit5(g, ts, labelFont, height, imageManeger)
            Exit Sub
        End If

        ' The scale is relative to 96 DPI. At 144 DPI, for example, zoomRatio is 1.5, and all
        ' DrawSettings coordinates below are multiplied by it.
        Dim zoomRatio As Single = g.DpiX / 96.0F
        ' The transform in place before scaling is kept so the Finally block can put it back.
        ' Without this, callers would inherit the zoom.
        Dim orgMatrx As System.Drawing.Drawing2D.Matrix = g.Transform
        g.ScaleTransform(zoomRatio, zoomRatio)

        ' An empty set is drawn as a single unit that takes its picture and label from the master.
        Dim count As Integer = ou.SetOutdoorUnits.Count
        If count = 0 Then
            count = 1
        End If

        Dim ouImg As Image = Nothing
        Dim vTubeLoc As New List(Of Point)

        ' Clear fills the whole surface no matter what the transform is, so clearing after scaling
        ' still wipes everything.
        g.Clear(Color.White)

        ' Antialiasing is switched off, so tubes and images are drawn with hard pixel edges.
        g.SmoothingMode = Drawing2D.SmoothingMode.None

        ' There are four fixed slots spaced ImageSpan apart. With StartX 20 and ImageSpan 150,
        ' slot 2 sits at x 320. Slots past count are skipped, so only the first count slots, at
        ' most four, get an image.
        For i As Integer = 0 To 3
            loc.Y = DrawSettings.StartY
            loc.X = DrawSettings.StartX + DrawSettings.ImageSpan * i
            If i > (count - 1) Then
                Continue For
            End If

            ouImg = getOuImage(ou, ts)

            Dim labelOU1 As String = String.Empty
            Dim labelOU2 As String = String.Empty
            labelOU1 = ou.ModelName(ts.AntiCorrosion)
            ' The member label reads SetOutdoorUnits at i + 1, not i. The check guards only
            ' against a missing member at that position.
            If ou IsNot Nothing AndAlso ou.SetOutdoorUnits IsNot Nothing AndAlso
                    ou.SetOutdoorUnits(i + 1) IsNot Nothing Then
                labelOU2 = CType(ou.SetOutdoorUnits(i + 1), FixedOutdoorUnit).ModelName(ts.AntiCorrosion)
            End If
            ' A single-unit diagram shows the master's model name. Otherwise each slot shows its
            ' own member's name.
            Dim targetLabel As String = If(count = 1, labelOU1, labelOU2)
            '' 表示はzoonRatioを有効にしたgraphics上に描画
            Using textFont As New Font(labelFont.Name, labelFont.Size / zoomRatio)
                '' 描画はzoonRatioを無効にする
                Dim textSize As System.Drawing.SizeF = g.MeasureString(targetLabel, textFont)
                ' The label is centered over the image. With ImageWidth 100 and a measured width
                ' of 41.6, CType rounds the width to 42, half of it is 21, and the label starts at
                ' loc.X + 50 - 21. By default it sits one text height above the image.
                Dim labelLoc As Point =
                    New Point(loc.X + DrawSettings.ImageWidth \ 2 - CType(textSize.Width, Long) \ 2,
                              loc.Y - textSize.Height)
                ' Even slots are raised by a second text height, so labels on neighboring slots
                ' are staggered and long names do not overlap.
                If i Mod 2 = 0 Then
                    labelLoc.Y = loc.Y - textSize.Height * 2
                End If
                g.DrawString(targetLabel, textFont, Brushes.Black, labelLoc)
            End Using

            g.DrawImage(ouImg, loc.X, loc.Y, DrawSettings.ImageWidth, DrawSettings.ImageHeight)
            ouImg.Dispose()

        Next

        ' startX holds a vertical coordinate here, the first branch's top plus half its height.
        ' The filled rectangle starts there.
        Dim startX As Integer = DrawSettings.FirstBranchTop + DrawSettings.BranchHalfHeight
        Dim vertTubeX As Integer = DrawSettings.TubeLeft

        ' This filled rectangle is the thick vertical main tube, TubeWidth wide and centered on
        ' TubeLeft. It runs from half a tube width above startX down to height.
        Dim rect As New Rectangle(
            vertTubeX - DrawSettings.TubeWidth \ 2,
            startX - DrawSettings.TubeWidth \ 2,
            DrawSettings.TubeWidth,
            height - startX)

        g.FillRectangle(Brushes.Black, rect)

        ' blackPen draws tubes that have a length, zeroPen draws them in the configured
        ' zero-length error color, and the 2-pixel gray gridPen draws the balance pipe.
        Dim blackPen As New Pen(Color.Black, DrawSettings.TubeWidth)
        Dim gridPen As New Pen(Color.DarkGray, 2)
        Dim zeroPen As New Pen(
            GlobalModule.SpgDrawingConfig.TubeError_LengthZero,
            DrawSettings.TubeWidth)
        ' From here on, any Exit Sub or exception still restores the transform and disposes the
        ' three pens in Finally.
        Try


        Dim branchImage As Image = imageManeger.GetImage("tc_branch_Right")
        Dim bpTeeImage As Image = imageManeger.GetImage("BranchT_Top")

        Dim pLoc As New List(Of PointF)

        ' A single unit needs no branch fitting. One polyline climbs from height to startX, turns
        ' across to the first unit's tube x, and rises to the bottom edge of the unit image.
        If count = 1 Then
            pLoc.Add(New Point(vertTubeX, CType(height, Integer)))
            pLoc.Add(New Point(vertTubeX, startX))
            pLoc.Add(New Point(DrawSettings.FirstOutdoorunitTubeX, startX))
            pLoc.Add(New Point(DrawSettings.FirstOutdoorunitTubeX, DrawSettings.StartY + DrawSettings.ImageHeight))
            g.DrawLines(blackPen, pLoc.ToArray())
        Else
            ''外接バランス管があった場合
            If ts.BalancePipeSize > 0 Then

                pLoc.Clear()
                pLoc.Add(New Point(DrawSettings.StartX + DrawSettings.BalancePipeOffsetX,
                                   DrawSettings.StartY + DrawSettings.BalancePipeOffsetY))
                pLoc.Add(New Point(DrawSettings.StartX + DrawSettings.BalancePipeOffsetX,
                                   DrawSettings.StartY + DrawSettings.BalancePipeOffsetY + 30))
                pLoc.Add(New Point(DrawSettings.StartX + DrawSettings.ImageSpan + DrawSettings.BalancePipeOffsetX,
                                   DrawSettings.StartY + DrawSettings.BalancePipeOffsetY + 30))
                pLoc.Add(New Point(DrawSettings.StartX + DrawSettings.ImageSpan + DrawSettings.BalancePipeOffsetX,
                                   DrawSettings.StartY + DrawSettings.BalancePipeOffsetY))

                g.DrawLines(gridPen, pLoc.ToArray)

            End If

            ' With several units, the main tube runs from height up to TubeTop and then across to
            ' the left side of the first branch fitting.
            pLoc.Clear()
            pLoc.Add(New Point(vertTubeX, CType(height, Integer)))
            startX = DrawSettings.TubeTop
            pLoc.Add(New Point(vertTubeX, startX))
            pLoc.Add(New Point(DrawSettings.FirstBranchLeft, startX))
            g.DrawLines(blackPen, pLoc.ToArray())

            ' The first fitting is drawn after the tube line, so its image covers the tube end.
            g.DrawImage(branchImage,
                                   DrawSettings.FirstBranchLeft, DrawSettings.FirstBranchTop,
                                   DrawSettings.BranchWidth, DrawSettings.BranchHeight)

            ' For a large PAC, the fitting name comes from the selected unit's first branch, and
            ' an invalid lpPos or an empty branch list ends the drawing here. Otherwise it comes
            ' from the system's first connect branch.
            Dim ouBranch As Branch = Nothing
            If ts.isLargePAC Then
                If lpPos > -1 AndAlso ts.LargePACUnits(lpPos).OuBranches.Count > 0 Then
                    ouBranch = ts.LargePACUnits(lpPos).OuBranches.ItemAt(0)
                End If
                If ouBranch Is Nothing Then
                    Exit Sub
                End If
            Else
                ouBranch = ts.OuConnectBranches.ItemAt(0)
            End If
            ' The first fitting's name is placed 10 left of the fitting, one text height above the
            ' point half a branch height over the bottom outlet. It is drawn only when the
            ' document's ShowBranchName property is on.
            If ouBranch.Master IsNot Nothing Then
                Dim branchName As String = String.Empty
                branchName = ouBranch.Master.ModelName
                '' 表示はzoonRatioを有効にしたgraphics上に描画
                Using textFont As Font = New Font(labelFont.Name, labelFont.Size / zoomRatio)

                    If ts.Document.Properties.ShowBranchName Then
                        '' 描画はzoonRatioを無効にする
                        Dim textSize As System.Drawing.SizeF = g.MeasureString(branchName, textFont)
                        g.DrawString(branchName, textFont, Brushes.Black,
                                     New PointF(CType(DrawSettings.FirstBranchLeft - 10, Single),
                                                CType(DrawSettings.FirstBranchBottomTubeY - DrawSettings.BranchHeight \ 2 - textSize.Height,
                                                      Single)))
                    End If

                End Using
            End If

            ' The first branch's top outlet goes across to the first unit and up. It ends 63 above
            ' the image bottom, so the tube reaches into the unit picture.
            pLoc.Clear()
            pLoc.Add(New Point(DrawSettings.FirstBranchRight, DrawSettings.FirstBranchTopTubeY))
            pLoc.Add(New Point(DrawSettings.FirstOutdoorunitTubeX, DrawSettings.FirstBranchTopTubeY))
            pLoc.Add(New Point(DrawSettings.FirstOutdoorunitTubeX, DrawSettings.StartY + DrawSettings.ImageHeight - 63))
            ' A stored length of zero or less draws the segment with zeroPen, so tubes without a
            ' length stand out in the error color.
            If GetTube(ts, TubeLocationKeys.FirstOutdoorunit, lpPos).Length <= 0 Then
                g.DrawLines(zeroPen, pLoc.ToArray())
            Else
                g.DrawLines(blackPen, pLoc.ToArray())
            End If

            pLoc.Clear()

            ' count picks the layout. Two units use the first fitting's bottom outlet directly.
            ' Three and four units chain more fittings from it. Any other count adds nothing past
            ' the first unit's tube.
            Select Case count
                Case 2
                    ' For two units, the bottom outlet of the first fitting feeds the second
                    ' unit's tube.
                    pLoc.Add(New Point(DrawSettings.FirstBranchRight, DrawSettings.FirstBranchBottomTubeY))
                    pLoc.Add(New Point(DrawSettings.SecondOutdoorunitTubeX, DrawSettings.FirstBranchBottomTubeY))
                    pLoc.Add(
                        New Point(DrawSettings.SecondOutdoorunitTubeX, DrawSettings.StartY + DrawSettings.ImageHeight - 63))
                    If GetTube(ts, TubeLocationKeys.SecondOutdoorunit, lpPos).Length <=
                            0 Then
                        g.DrawLines(zeroPen, pLoc.ToArray())
                    Else
                        g.DrawLines(blackPen, pLoc.ToArray())
                    End If
                Case 3
                    ''外接バランス管があった場合
                    If ts.BalancePipeSize > 0 Then

                        ' For three units, the balance pipe's bottom run continues from under unit
                        ' two to under unit three and rises there. Its start point is the end of
                        ' the first U's rail, so the two pieces join.
                        pLoc.Add(New Point(DrawSettings.StartX + DrawSettings.ImageSpan + DrawSettings.BalancePipeOffsetX,
                                           DrawSettings.StartY + DrawSettings.BalancePipeOffsetY + 30))
                        pLoc.Add(
                            New Point(DrawSettings.StartX + DrawSettings.ImageSpan * 2 + DrawSettings.BalancePipeOffsetX,
                                      DrawSettings.StartY + DrawSettings.BalancePipeOffsetY + 30))
                        pLoc.Add(
                            New Point(DrawSettings.StartX + DrawSettings.ImageSpan * 2 + DrawSettings.BalancePipeOffsetX,
                                      DrawSettings.StartY + DrawSettings.BalancePipeOffsetY))

                        g.DrawLines(gridPen, pLoc.ToArray)

                        ' A 20 by 20 tee image is centered on the junction under unit two, which
                        ' is why 10 is subtracted from both coordinates.
                        g.DrawImage(bpTeeImage,
                                  DrawSettings.StartX + DrawSettings.ImageSpan + DrawSettings.BalancePipeOffsetX - 10,
                                  DrawSettings.StartY + DrawSettings.BalancePipeOffsetY + 30 - 10, 20, 20)
                    End If

                    pLoc.Clear()
                    ' The bottom outlet of the first fitting runs straight across to the second
                    ' fitting. Its color comes from the BranchToBranch tube length.
                    pLoc.Add(New Point(DrawSettings.FirstBranchRight, DrawSettings.FirstBranchBottomTubeY))
                    pLoc.Add(New Point(DrawSettings.SecondBranchLeft, DrawSettings.FirstBranchBottomTubeY))

                    If GetTube(ts, TubeLocationKeys.BranchToBranch, lpPos).Length <= 0 Then
                        g.DrawLines(zeroPen, pLoc.ToArray())
                    Else
                        g.DrawLines(blackPen, pLoc.ToArray())
                    End If

                    g.DrawImage(branchImage,
                                       DrawSettings.SecondBranchLeft, DrawSettings.SecondBranchTop,
                                       DrawSettings.BranchWidth, DrawSettings.BranchHeight)

                    ' The second fitting's name is read from the branch at index 1 of the same
                    ' source that was used for the first fitting.
                    If ts.isLargePAC Then
                        If lpPos > -1 AndAlso ts.LargePACUnits(lpPos).OuBranches.Count > 0 Then
                            ouBranch = ts.LargePACUnits(lpPos).OuBranches.ItemAt(1)
                        End If
                        If ouBranch Is Nothing Then
                            Exit Sub
                        End If
                    Else
                        ouBranch = ts.OuConnectBranches.ItemAt(1)
                    End If
                    If ouBranch.Master IsNot Nothing Then
                        Dim branchName As String = String.Empty
                        branchName = ouBranch.Master.ModelName
                        '' 表示はzoonRatioを有効にしたgraphics上に描画
                        Using textFont As Font = New Font(labelFont.Name, labelFont.Size / zoomRatio)

                            If ts.Document.Properties.ShowBranchName Then
                                '' 描画はzoonRatioを無効にする
                                Dim textSize As System.Drawing.SizeF = g.MeasureString(branchName, textFont)
                                ' The second fitting's name is drawn 30 below the fitting's top,
                                ' unlike the first fitting's name, which sits above its outlet.
                                g.DrawString(branchName, textFont, Brushes.Black,
                                             New PointF(CType(DrawSettings.SecondBranchLeft, Single),
                                                        CType(DrawSettings.SecondBranchTop + 30, Single)))
                            End If

                        End Using
                    End If

                    pLoc.Clear()
                    ' The second fitting's top outlet feeds the second unit, and its bottom outlet
                    ' feeds the third unit, each with its own tube key.
                    pLoc.Add(New Point(DrawSettings.SecondBranchRight, DrawSettings.SecondBranchTopTubeY))
                    pLoc.Add(New Point(DrawSettings.SecondOutdoorunitTubeX, DrawSettings.SecondBranchTopTubeY))
                    pLoc.Add(
                        New Point(DrawSettings.SecondOutdoorunitTubeX, DrawSettings.StartY + DrawSettings.ImageHeight - 63))
                    If GetTube(ts, TubeLocationKeys.SecondOutdoorunit, lpPos).Length <=
                            0 Then
                        g.DrawLines(zeroPen, pLoc.ToArray())
                    Else
                        g.DrawLines(blackPen, pLoc.ToArray())
                    End If

                    pLoc.Clear()
                    pLoc.Add(New Point(DrawSettings.SecondBranchRight, DrawSettings.SecondBranchBottomTubeY))
                    pLoc.Add(New Point(DrawSettings.ThirdOutdoorunitTubeX, DrawSettings.SecondBranchBottomTubeY))
                    pLoc.Add(
                        New Point(DrawSettings.ThirdOutdoorunitTubeX, DrawSettings.StartY + DrawSettings.ImageHeight - 63))
                    If GetTube(ts, TubeLocationKeys.ThirdOutdoorunit, lpPos).Length <= 0 Then
                        g.DrawLines(zeroPen, pLoc.ToArray())
                    Else
                        g.DrawLines(blackPen, pLoc.ToArray())
                    End If

                Case 4
                    ''外接バランス管があった場合　（直管,T管ともに同一計算となる）
                    If ts.BalancePipeSize > 0 Then

                        ' For four units, two polylines are drawn. The first rises under unit
                        ' three, and the second overlaps it along the rail and continues to rise
                        ' under unit four. Both start at the end of the first U's rail under unit
                        ' two.
                        pLoc.Add(New Point(DrawSettings.StartX + DrawSettings.ImageSpan + DrawSettings.BalancePipeOffsetX,
                                           DrawSettings.StartY + DrawSettings.BalancePipeOffsetY + 30))
                        pLoc.Add(
                            New Point(DrawSettings.StartX + DrawSettings.ImageSpan * 2 + DrawSettings.BalancePipeOffsetX,
                                      DrawSettings.StartY + DrawSettings.BalancePipeOffsetY + 30))
                        pLoc.Add(
                            New Point(DrawSettings.StartX + DrawSettings.ImageSpan * 2 + DrawSettings.BalancePipeOffsetX,
                                      DrawSettings.StartY + DrawSettings.BalancePipeOffsetY))

                        g.DrawLines(gridPen, pLoc.ToArray)

                        pLoc.Clear()

                        pLoc.Add(New Point(DrawSettings.StartX + DrawSettings.ImageSpan + DrawSettings.BalancePipeOffsetX,
                                           DrawSettings.StartY + DrawSettings.BalancePipeOffsetY + 30))
                        pLoc.Add(
                            New Point(DrawSettings.StartX + DrawSettings.ImageSpan * 3 + DrawSettings.BalancePipeOffsetX,
                                      DrawSettings.StartY + DrawSettings.BalancePipeOffsetY + 30))
                        pLoc.Add(
                            New Point(DrawSettings.StartX + DrawSettings.ImageSpan * 3 + DrawSettings.BalancePipeOffsetX,
                                      DrawSettings.StartY + DrawSettings.BalancePipeOffsetY))

                        g.DrawLines(gridPen, pLoc.ToArray)

                        ' Tees mark the two junctions, under units two and three, where a rail
                        ' meets a riser. The far end under unit four is a plain corner.
                        g.DrawImage(bpTeeImage,
                                  DrawSettings.StartX + DrawSettings.ImageSpan + DrawSettings.BalancePipeOffsetX - 10,
                                  DrawSettings.StartY + DrawSettings.BalancePipeOffsetY + 30 - 10, 20, 20)

                        g.DrawImage(bpTeeImage,
                                  DrawSettings.StartX + DrawSettings.ImageSpan * 2 + DrawSettings.BalancePipeOffsetX - 10,
                                  DrawSettings.StartY + DrawSettings.BalancePipeOffsetY + 30 - 10, 20, 20)
                    End If

                    pLoc.Clear()
                    pLoc.Add(New Point(DrawSettings.FirstBranchRight, DrawSettings.FirstBranchBottomTubeY))
                    pLoc.Add(New Point(DrawSettings.SecondBranchLeft, DrawSettings.FirstBranchBottomTubeY))
                    If GetTube(ts, TubeLocationKeys.BranchToBranch, lpPos).Length <= 0 Then
                        g.DrawLines(zeroPen, pLoc.ToArray())
                    Else
                        g.DrawLines(blackPen, pLoc.ToArray())
                    End If

                    g.DrawImage(branchImage,
                                       DrawSettings.SecondBranchLeft, DrawSettings.SecondBranchTop,
                                       DrawSettings.BranchWidth, DrawSettings.BranchHeight)

                    If ts.isLargePAC Then
                        If lpPos > -1 AndAlso ts.LargePACUnits(lpPos).OuBranches.Count > 0 Then
                            ouBranch = ts.LargePACUnits(lpPos).OuBranches.ItemAt(1)
                        End If
                        If ouBranch Is Nothing Then
                            Exit Sub
                        End If
                    Else
                        ouBranch = ts.OuConnectBranches.ItemAt(1)
                    End If
                    If ouBranch.Master IsNot Nothing Then
                        Dim branchName As String = String.Empty
                        branchName = ouBranch.Master.ModelName
                        '' 表示はzoonRatioを有効にしたgraphics上に描画
                        Using textFont As Font = New Font(labelFont.Name, labelFont.Size / zoomRatio)

                            If ts.Document.Properties.ShowBranchName Then
                                '' 描画はzoonRatioを無効にする
                                Dim textSize As System.Drawing.SizeF = g.MeasureString(branchName, textFont)
                                g.DrawString(branchName, textFont, Brushes.Black,
                                             New PointF(CType(DrawSettings.SecondBranchLeft, Single),
                                                        CType(DrawSettings.SecondBranchTop + 30, Single)))
                            End If

                        End Using
                    End If

                    pLoc.Clear()
                    ' The second fitting's top outlet feeds the second unit. Its bottom outlet
                    ' continues to the third fitting instead of a unit.
                    pLoc.Add(New Point(DrawSettings.SecondBranchRight, DrawSettings.SecondBranchTopTubeY))
                    pLoc.Add(New Point(DrawSettings.SecondOutdoorunitTubeX, DrawSettings.SecondBranchTopTubeY))
                    pLoc.Add(
                        New Point(DrawSettings.SecondOutdoorunitTubeX, DrawSettings.StartY + DrawSettings.ImageHeight - 63))
                    If GetTube(ts, TubeLocationKeys.SecondOutdoorunit, lpPos).Length <=
                            0 Then
                        g.DrawLines(zeroPen, pLoc.ToArray())
                    Else
                        g.DrawLines(blackPen, pLoc.ToArray())
                    End If

                    pLoc.Clear()
                    pLoc.Add(New Point(DrawSettings.SecondBranchRight, DrawSettings.SecondBranchBottomTubeY))
                    pLoc.Add(New Point(DrawSettings.ThirdBranchLeft, DrawSettings.SecondBranchBottomTubeY))
                    If GetTube(ts, TubeLocationKeys.BranchToBranch2, lpPos).Length <= 0 Then
                        g.DrawLines(zeroPen, pLoc.ToArray())
                    Else
                        g.DrawLines(blackPen, pLoc.ToArray())
                    End If

                    g.DrawImage(branchImage,
                                       DrawSettings.ThirdBranchLeft, DrawSettings.ThirdBranchTop,
                                       DrawSettings.BranchWidth, DrawSettings.BranchHeight)

                    ' The third fitting's name comes from the third branch of the same large PAC
                    ' unit, or from the system's third connect branch.
                    If ts.isLargePAC Then
                        ' The third fitting's name is read from the branch at index 2. For a large
                        ' PAC, the list is first checked to have more than two entries.
                        If lpPos > -1 AndAlso ts.LargePACUnits(lpPos).OuBranches.Count > 2 Then
                            ouBranch = ts.LargePACUnits(lpPos).OuBranches.ItemAt(2)
                        End If
                    Else
                        ouBranch = ts.OuConnectBranches.ItemAt(2)
                    End If
                    If ouBranch.Master IsNot Nothing Then
                        Dim branchName As String = String.Empty
                        branchName = ouBranch.Master.ModelName
                        '' 表示はzoonRatioを有効にしたgraphics上に描画
                        Using textFont As Font = New Font(labelFont.Name, labelFont.Size / zoomRatio)

                            If ts.Document.Properties.ShowBranchName Then
                                '' 描画はzoonRatioを無効にする
                                Dim textSize As System.Drawing.SizeF = g.MeasureString(branchName, textFont)
                                g.DrawString(branchName, textFont, Brushes.Black,
                                             New PointF(CType(DrawSettings.ThirdBranchLeft, Single),
                                                        CType(DrawSettings.ThirdBranchTop + 30, Single)))
                            End If

                        End Using
                    End If

                    pLoc.Clear()
                    ' The third fitting splits into the third unit from its top outlet and the
                    ' fourth unit from its bottom outlet. Both tubes end 63 above the image bottom
                    ' like the others.
                    pLoc.Add(New Point(DrawSettings.ThirdBranchRight, DrawSettings.ThirdBranchTopTubeY))
                    pLoc.Add(New Point(DrawSettings.ThirdOutdoorunitTubeX, DrawSettings.ThirdBranchTopTubeY))
                    pLoc.Add(
                        New Point(DrawSettings.ThirdOutdoorunitTubeX, DrawSettings.StartY + DrawSettings.ImageHeight - 63))
                    If GetTube(ts, TubeLocationKeys.ThirdOutdoorunit, lpPos).Length <= 0 Then
                        g.DrawLines(zeroPen, pLoc.ToArray())
                    Else
                        g.DrawLines(blackPen, pLoc.ToArray())
                    End If

                    pLoc.Clear()
                    pLoc.Add(New Point(DrawSettings.ThirdBranchRight, DrawSettings.ThirdBranchBottomTubeY))
                    pLoc.Add(New Point(DrawSettings.ForthOutdoorunitTubeX, DrawSettings.ThirdBranchBottomTubeY))
                    pLoc.Add(
                        New Point(DrawSettings.ForthOutdoorunitTubeX, DrawSettings.StartY + DrawSettings.ImageHeight - 63))
                    If GetTube(ts, TubeLocationKeys.ForthOutdoorunit, lpPos).Length <= 0 Then
                        g.DrawLines(zeroPen, pLoc.ToArray())
                    Else
                        g.DrawLines(blackPen, pLoc.ToArray())
                    End If

            End Select

        End If

        Finally
        ' The caller's transform is restored before it is disposed here. g.Transform gives back a
        ' copy, so the restored copy stays valid on the Graphics. The pens are disposed even after
        ' an early Exit Sub.
        g.Transform = orgMatrx
        orgMatrx.Dispose()

        blackPen.Dispose()
        gridPen.Dispose()
        zeroPen.Dispose()
        End Try
    End Sub

#End Region

End Class
