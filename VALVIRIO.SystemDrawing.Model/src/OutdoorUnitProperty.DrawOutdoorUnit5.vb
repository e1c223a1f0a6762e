' Renders the property-dialog diagram for a system of five outdoor units: five unit images with
' model-name labels along the top, then the refrigerant piping below them. The piping runs from a
' vertical main pipe at the bottom edge through a chain of four branch joints, each joint feeding
' one unit, with the fourth joint feeding both the fourth and fifth units. Any tube whose recorded
' length is zero or less is still drawn, but in the configured error colour. The Graphics
' transform is scaled for DPI at the start and restored at the end, so every coordinate in between
' is in 96-DPI units.
Option Explicit On

Imports System.Drawing.Drawing2D
Imports VALVIRIO.Utility
Imports System.Drawing.Printing
Partial Public Class OutdoorUnitProperty
    Inherits DialogBaseBase

    ''' <summary>
    ''' OU5台描画
    ''' </summary>
    ''' <param name="g">グラフィックス</param>
    ''' <param name="ts">配管系統オブジェクト</param>
    ''' <param name="labelFont">ラベル描画に使用するフォント</param>
    ''' <param name="imageManeger">描画に使用するイメージコレクション</param>
    ''' <remarks></remarks>
    Public Shared Sub DrawOutdoorUnit5(ByVal g As Graphics, ByVal ts As Model.TubingSystem, ByVal labelFont As Font, ByVal height As Double, ByVal imageManeger As ImageManager)

        Dim ouPoint As New Point(0, 0)
        Dim ouSystemMaster As Model.FixedOutdoorUnit = ts.GetSystemOuMaster()
        If ouSystemMaster Is Nothing Then
            Return
        End If
        ' Fixed coordinates are designed for 96 DPI. At 144 DPI the scale is 1.5, so a point at
        ' x=120 lands at device x=180.
        Dim dpiscale As Single = g.DpiX / 96
        ' Graphics.Transform returns a copy, so this holds the caller's original transform until
        ' it is restored and disposed at the end.
        Dim mtrx As Matrix = g.Transform
        g.ScaleTransform(dpiscale, dpiscale)
        Dim ouCount As Integer = 5
        Dim ouImage As Image = Nothing

        Dim p As New List(Of Point)
        g.Clear(Color.White)

        g.SmoothingMode = SmoothingMode.None
        'Images for drawing
        For ouCounter As Integer = 0 To 4
            ouPoint.Y = DrawOu5.StartY
            ouPoint.X = DrawOu5.StartX + (DrawOu5.ImageSpan * ouCounter)

            ' ouCount is fixed at 5, so this test passes for every iteration of the 0 to 4 loop.
            If ouCounter <= ouCount - 1 Then

                ' getOuImage is called without a tubing system, so its large-PAC branch is
                ' skipped. Without a unit-specific image it falls back to the standard outdoor
                ' unit image.
                ouImage = getOuImage(ouSystemMaster)

                Dim ouAc As String = String.Empty

                Dim ohterOuAc As String = String.Empty


                '防錆
                ouAc = ouSystemMaster.ModelName(ts.AntiCorrosion)
                ' SetOutdoorUnits is indexed from 1, hence ouCounter + 1. A missing entry leaves
                ' the label as an empty string.
                If ouSystemMaster IsNot Nothing AndAlso ouSystemMaster.SetOutdoorUnits IsNot Nothing AndAlso ouSystemMaster.SetOutdoorUnits((ouCounter + 1)) IsNot Nothing Then
                    ohterOuAc = CType(ouSystemMaster.SetOutdoorUnits((ouCounter + 1)), FixedOutdoorUnit).ModelName(ts.AntiCorrosion)
                End If
                Dim ouName As String = If(ouCount = 1, ouAc, ohterOuAc)
                ' The font size is divided by the DPI scale because the scale transform enlarges
                ' text too. A 9 pt label at scale 1.5 becomes 6 pt, and the transform renders it
                ' back at 9 pt.
                Using labelModelNameFont As New Font(labelFont.Name, labelFont.Size / dpiscale)
                    Dim measureLabelModelNamesizeString As SizeF = g.MeasureString(ouName, labelModelNameFont)
                    ' Centres the label on x + 34. The backslash converts the width to an integer
                    ' before halving: a width of 61 gives 30, so the label starts at x + 4.
                    Dim strpoint As New PointF(CSng(ouPoint.X + 34 - measureLabelModelNamesizeString.Width \ 2), ouPoint.Y - measureLabelModelNamesizeString.Height)
                    Dim defaultMargin As Single = 5

                    ' Only the outer labels are clamped. The first may start at most 5 units left
                    ' of its image, and the last may end at most 5 units right of its image's
                    ' right edge. This keeps long model names from running off the canvas.
                    Select Case ouCounter
                        Case 0
                            If strpoint.X < ouPoint.X - defaultMargin Then
                                strpoint = New PointF(ouPoint.X - defaultMargin, strpoint.Y)
                            End If
                        Case 4
                            If strpoint.X + measureLabelModelNamesizeString.Width > ouPoint.X + DrawOu5.ImageWidth + defaultMargin Then
                                strpoint = New PointF(ouPoint.X + DrawOu5.ImageWidth + defaultMargin - measureLabelModelNamesizeString.Width, strpoint.Y)
                            End If
                        Case Else
                    End Select
                    ' Labels of units 0, 2 and 4 are lifted one more text height, so neighbouring
                    ' long names sit on alternating rows instead of overlapping.
                    If ouCounter Mod 2 = 0 Then
                        strpoint.Y = ouPoint.Y - (measureLabelModelNamesizeString.Height * 2)
                    End If
                    strpoint.X -= 4
                    g.DrawString(ouName, labelModelNameFont, Brushes.Black, strpoint)
                End Using

                g.DrawImage(ouImage, ouPoint.X, ouPoint.Y, DrawOu5.ImageWidth, DrawOu5.ImageHeight)
                ' A fresh image is obtained on every iteration, so it is released right after
                ' drawing.
                ouImage.Dispose()

            End If
        Next

        'Pipes for drawing
        Dim pipeSrtY As Integer = DrawOu5.TubeTop 'OUの最下部の座標
        Dim pipeSrtX As Integer = DrawOu5.TubeLeft
        ' The rectangle is 5 units wide, matching the pipe pen width. It starts 2 units left of
        ' TubeLeft and 2 above TubeTop. It runs down to the requested height and fills the
        ' vertical main pipe solid black.
        Dim targetRect As New Rectangle(pipeSrtX - 2, pipeSrtY - 2, 5, CInt(height - pipeSrtY))
        g.FillRectangle(Brushes.Black, targetRect)

        Dim pipePen As New Pen(Color.Black, 5)
        Dim outlinePen As New Pen(Color.DarkGray, 2)
        ' This pen marks tubes whose length is zero or less. Keeping the 5-unit width means such a
        ' tube occupies the same space as a normal one and differs only in colour.
        Dim notDrawpen As New Pen(GlobalModule.SpgDrawingConfig.TubeError_LengthZero, 5)
        '改 配管描画
        Dim ouBranch As Model.Branch
        Dim branchRightImage As Image = imageManeger.GetImage("tc_branch_Right")
        Dim branchTopImage As Image = imageManeger.GetImage("BranchT_Top")
        Dim points As New List(Of PointF)
        '描画
        '左側枝管
        If ts.BalancePipeSize > 0 Then
            points.Clear()
            points.Add(New Point(30, 106))
            points.Add(New Point(30, 136))
            points.Add(New Point(120, 136))
            points.Add(New Point(120, 106))
            g.DrawLines(outlinePen, points.ToArray)
            points.Clear()
            points.Add(New Point(120, 136))
            points.Add(New Point(210, 136))
            points.Add(New Point(210, 106))
            g.DrawLines(outlinePen, points.ToArray)
            points.Clear()
            points.Add(New Point(120, 136))
            points.Add(New Point(300, 136))
            points.Add(New Point(300, 106))
            g.DrawLines(outlinePen, points.ToArray)
            points.Clear()
            points.Add(New Point(120, 136))
            points.Add(New Point(390, 136))
            points.Add(New Point(390, 106))
            g.DrawLines(outlinePen, points.ToArray)
            g.DrawImage(branchTopImage, 110, 126, 20, 20)
            g.DrawImage(branchTopImage, 200, 126, 20, 20)
            g.DrawImage(branchTopImage, 290, 126, 20, 20)
        End If

        points.Clear()
        ' The main pipe is traced from the bottom edge up to TubeTop and then right into the first
        ' branch joint, over the filled rectangle.
        points.Add(New Point(pipeSrtX, CInt(height)))
        pipeSrtY = DrawOu5.TubeTop
        points.Add(New Point(pipeSrtX, pipeSrtY))
        points.Add(New Point(DrawOu5.FirstBranchLeft, pipeSrtY))
        g.DrawLines(pipePen, points.ToArray)
        g.DrawImage(branchRightImage, DrawOu5.FirstBranchLeft, DrawOu5.FirstBranchTop, DrawOu5.BranchWidth, DrawOu5.BranchHeight)
        '左から1台目Outdoorへの枝管
        Dim targetModelName As String
        ' ItemAt(0) through ItemAt(3) are used below, so OuConnectBranches must hold at least four
        ' branches in left-to-right order.
        ouBranch = CType(ts.OuConnectBranches.ItemAt(0), Model.Branch)
        If ouBranch.Master IsNot Nothing Then
            targetModelName = ouBranch.Master.ModelName
            Using labelModelNameFont As New Font(labelFont.Name, labelFont.Size / dpiscale)
                Dim measureLabelModelNamesizeString As SizeF = g.MeasureString(targetModelName, labelModelNameFont)
                ' Only the first branch label uses its measured height: it is placed so its bottom
                ' sits 2 units above y=176. The later labels use fixed positions.
                If ts.Document.Properties.ShowBranchName = True Then
                    Dim strposX As Single = 5
                    Dim strposY As Single = 174 - measureLabelModelNamesizeString.Height + 2
                    Dim strpoint As New PointF(strposX, strposY)
                    g.DrawString(targetModelName, labelModelNameFont, Brushes.Black, strpoint)
                End If
            End Using
        End If
        points.Clear()
        ' The upper outlet of each branch joint runs right, then up to y=107 at the unit's tube x,
        ' just under the image bottom.
        points.Add(New Point(DrawOu5.FirstBranchRight, DrawOu5.FirstBranchTopTubeY))
        points.Add(New Point(DrawOu5.FirstOutdoorunitTubeX, DrawOu5.FirstBranchTopTubeY))
        points.Add(New Point(DrawOu5.FirstOutdoorunitTubeX, 107))
        ' The tube length is checked only to choose the pen. A zero-length tube is still drawn so
        ' the missing length is visible.
        If GetTube(ts, TubeLocationKeys.FirstOutdoorunit, LargePACSysPos.none).Length <= 0 Then
            '2010/04/01 長さが０でも描画する
            g.DrawLines(notDrawpen, points.ToArray)
        Else
            g.DrawLines(pipePen, points.ToArray)
        End If

        points.Clear()
        ' The lower outlet of each joint continues right into the next joint. Its length is stored
        ' under the BranchToBranch key for this segment.
        points.Add(New Point(DrawOu5.FirstBranchRight, DrawOu5.FirstBranchBottomTubeY))
        points.Add(New Point(DrawOu5.SecondBranchLeft, DrawOu5.FirstBranchBottomTubeY))
        If GetTube(ts, TubeLocationKeys.BranchToBranch, LargePACSysPos.none).Length <= 0 Then
            g.DrawLines(notDrawpen, points.ToArray)
        Else
            g.DrawLines(pipePen, points.ToArray)
        End If
        g.DrawImage(branchRightImage, DrawOu5.SecondBranchLeft, DrawOu5.SecondBranchTop, DrawOu5.BranchWidth, DrawOu5.BranchHeight)
        '左から2台目Outdoorへの枝管
        ouBranch = CType(ts.OuConnectBranches.ItemAt(1), Model.Branch)
        If ouBranch.Master IsNot Nothing Then
            targetModelName = ouBranch.Master.ModelName
            Using labelModelNameFont As New Font(labelFont.Name, labelFont.Size / dpiscale)

                Dim measureLabelModelNamesizeString As SizeF = g.MeasureString(targetModelName, labelModelNameFont)
                If ts.Document.Properties.ShowBranchName = True Then
                    ' Branch labels step 90 units to the right, the same spacing as the units.
                    ' Their y positions step down by 5 (199, 204, 209) so adjacent names do not
                    ' collide.
                    Dim strposX As Single = 95 '5 + 90
                    Dim strposY As Single = 190 + 9
                    Dim strpoint As New PointF(strposX, strposY)
                    g.DrawString(targetModelName, labelModelNameFont, Brushes.Black, strpoint)
                End If
            End Using
        End If
        points.Clear()
        points.Add(New Point(DrawOu5.SecondBranchRight, DrawOu5.SecondBranchTopTubeY))
        points.Add(New Point(DrawOu5.SecondOutdoorunitTubeX, DrawOu5.SecondBranchTopTubeY))
        points.Add(New Point(DrawOu5.SecondOutdoorunitTubeX, 107))
        If GetTube(ts, TubeLocationKeys.SecondOutdoorunit, LargePACSysPos.none).Length <= 0 Then
            g.DrawLines(notDrawpen, points.ToArray)
        Else
            g.DrawLines(pipePen, points.ToArray)
        End If
        points.Clear()
        points.Add(New Point(DrawOu5.SecondBranchRight, DrawOu5.SecondBranchBottomTubeY))
        points.Add(New Point(DrawOu5.ThirdBranchLeft, DrawOu5.SecondBranchBottomTubeY))
        If GetTube(ts, TubeLocationKeys.BranchToBranch2, LargePACSysPos.none).Length <= 0 Then
            g.DrawLines(notDrawpen, points.ToArray)
        Else
            g.DrawLines(pipePen, points.ToArray)
        End If

        g.DrawImage(branchRightImage, DrawOu5.ThirdBranchLeft, DrawOu5.ThirdBranchTop, DrawOu5.BranchWidth, DrawOu5.BranchHeight)
        '左から3台目Outdoorへの枝管
        ouBranch = CType(ts.OuConnectBranches.ItemAt(2), Model.Branch)
        If ouBranch.Master IsNot Nothing Then
            targetModelName = ouBranch.Master.ModelName
            Using labelModelNameFont As New Font(labelFont.Name, labelFont.Size / dpiscale)

                Dim measureLabelModelNamesizeString As SizeF = g.MeasureString(targetModelName, labelModelNameFont)
                If ts.Document.Properties.ShowBranchName = True Then
                    Dim strposX As Single = 185 '5 + 90 + 90
                    Dim strposY As Single = 190 + 14
                    Dim strpoint As New PointF(strposX, strposY)
                    g.DrawString(targetModelName, labelModelNameFont, Brushes.Black, strpoint)
                End If
            End Using
        End If
        points.Clear()
        points.Add(New Point(DrawOu5.ThirdBranchRight, DrawOu5.ThirdBranchTopTubeY))
        points.Add(New Point(DrawOu5.ThirdOutdoorunitTubeX, DrawOu5.ThirdBranchTopTubeY))
        points.Add(New Point(DrawOu5.ThirdOutdoorunitTubeX, 107))
        If GetTube(ts, TubeLocationKeys.ThirdOutdoorunit, LargePACSysPos.none).Length <= 0 Then
            g.DrawLines(notDrawpen, points.ToArray)
        Else
            g.DrawLines(pipePen, points.ToArray)
        End If
        points.Clear()
        points.Add(New Point(DrawOu5.ThirdBranchRight, DrawOu5.ThirdBranchBottomTubeY))
        points.Add(New Point(DrawOu5.ForthBranchLeft, DrawOu5.ThirdBranchBottomTubeY))
        If GetTube(ts, TubeLocationKeys.BranchToBranch3, LargePACSysPos.none).Length <= 0 Then
            g.DrawLines(notDrawpen, points.ToArray)
        Else
            g.DrawLines(pipePen, points.ToArray)
        End If

        g.DrawImage(branchRightImage, DrawOu5.ForthBranchLeft, DrawOu5.ForthBranchTop, DrawOu5.BranchWidth, DrawOu5.BranchHeight)
        '左から4台目Outdoorへの枝管
        ouBranch = CType(ts.OuConnectBranches.ItemAt(3), Model.Branch)
        If ouBranch.Master IsNot Nothing Then
            targetModelName = ouBranch.Master.ModelName
            Using labelModelNameFont As New Font(labelFont.Name, labelFont.Size / dpiscale)

                Dim measureLabelModelNamesizeString As SizeF = g.MeasureString(targetModelName, labelModelNameFont)
                If ts.Document.Properties.ShowBranchName = True Then
                    Dim strposX As Single = 275 '5 + 90 + 90 + 90
                    Dim strposY As Single = 190 + 19
                    Dim strpoint As New PointF(strposX, strposY)
                    g.DrawString(targetModelName, labelModelNameFont, Brushes.Black, strpoint)
                End If
            End Using
        End If
        points.Clear()
        points.Add(New Point(DrawOu5.ForthBranchRight, DrawOu5.ForthBranchTopTubeY))
        points.Add(New Point(DrawOu5.ForthOutdoorunitTubeX, DrawOu5.ForthBranchTopTubeY))
        points.Add(New Point(DrawOu5.ForthOutdoorunitTubeX, 107))
        If GetTube(ts, TubeLocationKeys.ForthOutdoorunit, LargePACSysPos.none).Length <= 0 Then
            g.DrawLines(notDrawpen, points.ToArray)
        Else
            g.DrawLines(pipePen, points.ToArray)
        End If
        points.Clear()
        ' There is no fifth joint: the fourth joint's lower outlet turns up directly into the
        ' fifth unit's tube.
        points.Add(New Point(DrawOu5.ForthBranchRight, DrawOu5.ForthBranchBottomTubeY))
        points.Add(New Point(DrawOu5.FifthOutdoorunitTubeX, DrawOu5.ForthBranchBottomTubeY))
        points.Add(New Point(DrawOu5.FifthOutdoorunitTubeX, 107))
        If GetTube(ts, TubeLocationKeys.FifthOutdoorunit, LargePACSysPos.none).Length <= 0 Then
            g.DrawLines(notDrawpen, points.ToArray)
        Else
            g.DrawLines(pipePen, points.ToArray)
        End If
        ' Restores the caller's transform so later drawing on this Graphics is not DPI-scaled
        ' twice.
        g.Transform = mtrx
        mtrx.Dispose()

        pipePen.Dispose()
        outlinePen.Dispose()
        notDrawpen.Dispose()
    End Sub
    ''' <summary>
    ''' 独自イメージが無い場合、標準UCイメージを取得する
    ''' </summary>
    ''' <param name="fou"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function getOuImage(ByVal fou As FixedOutdoorUnit, Optional ByVal ts As TubingSystem = Nothing) As Image

        ' Returns a unit image by trying three sources in turn: the unit's own resource name, then
        ' the large-PAC image, then a standard image. Each resource lookup is wrapped in an empty
        ' Catch. If a name yields a non-image object, the failing cast leaves ouImage as Nothing
        ' and the next fallback is tried.
        Dim ouImage As Image = Nothing
        If Not String.IsNullOrWhiteSpace(fou.PropertyImageName) Then
            Try
                ouImage = CType(My.Resources.ResourceManager.GetObject(fou.PropertyImageName), Image)
            Catch ex As Exception
            End Try
        End If
        ' 独自イメージが無い場合、標準UCイメージを取得する
        If ouImage Is Nothing AndAlso ts IsNot Nothing AndAlso ts.isLargePAC = True Then
            Try
                ouImage = CType(My.Resources.ResourceManager.GetObject("smmsu"), Image)
            Catch ex As Exception
            End Try
        End If
        If ouImage Is Nothing Then
            ' With no tubing system, or for VRF or FlexAir systems, the standard outdoor unit
            ' picture is used. Any other system type gets the LC variant.
            If ts Is Nothing OrElse ts.IsVRF = True OrElse ts.isFlexAir = True Then
                ouImage = My.Resources.outdoorunit_for_propertydialog
            Else
                ouImage = My.Resources.Outdoorunit_LC_for_propertydialog
            End If
        End If
        Return ouImage
    End Function
End Class
