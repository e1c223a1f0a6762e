' Builds the tube buttons and tube-size labels on _outdoorPicturebox, along with the per-unit text
' boxes and numeric up-downs, and keeps the label texts in step with the tube data.
' InitializeTubeButtonAndLabelsAndTextsAndNumericUpDown first disposes every control held in the
' four keyed collections. It then picks a layout from the outdoor unit count: one unit, five units
' through InitializeTubeButton_Label_Text_Numeric_OU5, or the shared DrawSettings layout for other
' counts. Finally it scales sizes and positions by the DPI factor and adds the controls to the
' picture box. Each tube goes through InitTubeLengthControl, which registers its button and label
' under a TubeLocationKeys value and writes the first label text; RefreshTubeSize later rewrites
' those texts using the same line-break rule.
Imports System.Drawing.Imaging
Imports VALVIRIO.Dialog
Imports VALVIRIO.SystemDrawing.Dialog
Imports ST.CadDrawing
Imports Belnedex.CanvasModeling
Imports Belnedex.DrawingObjects
Partial Public Class OutdoorUnitProperty
    Inherits DialogBaseBase

    '収納機器数が5のときの初期化処理
    Private Sub InitializeTubeButton_Label_Text_Numeric_OU5()

        ' Lays out the five-unit case with fixed pixel coordinates at 96 DPI; the caller applies
        ' DPI scaling afterwards. index is the unit column and sets the text box x as 20 + 90 *
        ' index - 1, giving 19, 109, 199, 289 and 379. It is advanced only after each
        ' InitOutDoorUnitControl call, so tube blocks without a text box share the current column.
        Dim index As Integer = 0
        '----------------------------MainTube
        '--------------------------------------------------
        Dim lbl As New Label()
        'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
        Call InitTubeLengthControl(Nothing, lbl, TubeLocationKeys.MainTube)
        ' The main tube has no button, only a label placed 14 px from the left and 23 px above the
        ' picture box bottom.
        lbl.Location = New Point(20 - 6, _outdoorPicturebox.Height - 20 - 3)

        '----------------------------No.1 BranchKit
        '--------------------------------------------------
        Dim btn As New Button()
        lbl = New Label()
        'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
        Call InitTubeLengthControl(btn, lbl, TubeLocationKeys.FirstOutdoorunit)
        ' InitTubeLengthControl has already made the button 20x20, so this gives x = 71 - 20 - 2 =
        ' 49 and y = 180 - 20 - 18 = 142.
        btn.Location = New Point(53 + 18 - btn.Width - 2, 180 - btn.Height - 18)
        btn.TabIndex = 30

        ' Centres the label vertically on the button, then drops it 5 px. The resulting Y is
        ' reused by the second, third and fourth unit labels, so all four sit on one row.
        Dim labelLocation As New Point(53 + 23, btn.Top + (btn.Height \ 2) - (lbl.Height \ 2))
        labelLocation.Y += 5
        lbl.Location = labelLocation

        Dim txt As New TextBox()
        ' The first unit gets only a text box and no NumericUpDown; each later unit column gets
        ' both.
        Call InitOutDoorUnitControl(txt, Nothing, index, True)
        txt.Location = New Point(20 + 90 * index - 1, 40)
        txt.TabIndex = 10

        index += 1

        '----------------------------No.2 BranchKit
        '--------------------------------------------------
        'btn.image must be initialize first, otherwise btn.width is 0
        btn = New Button()
        lbl = New Label()
        'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
        Call InitTubeLengthControl(btn, lbl, TubeLocationKeys.SecondOutdoorunit)
        ' The Double result is converted to Integer when the Point is built; with a 20 px button
        ' this is 161 - 22 = 139, and y stays 142.
        Dim bx As Double = 101 + 60 - btn.Width - 2
        Dim by As Double = 180 - btn.Height - 18
        btn.Location = New Point(bx, by)

        btn.TabIndex = 31

        lbl.Location = New Point(101 + 63 + 2, labelLocation.Y)

        txt = New TextBox()
        Dim numUpDown As New NumericUpDown()
        Call InitOutDoorUnitControl(txt, numUpDown, index, True)
        txt.Location = New Point(20 + 90 * index - 1, 40)
        txt.TabIndex = 11
        ' Up-downs sit 6 px right of their text box column at y = 85; for index 1 that is x = 115.
        numUpDown.Location = New Point(20 + 90 * index + 5, 85)
        numUpDown.TabIndex = 20

        index += 1

        '----------------------------No.3 BranchKit
        '--------------------------------------------------
        btn = New Button()
        lbl = New Label()
        'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
        Call InitTubeLengthControl(btn, lbl, TubeLocationKeys.ThirdOutdoorunit)
        ' Gives x = 251 - 22 = 229, on the same y of 142.
        bx = 151 + 100 - btn.Width - 2
        by = 180 - btn.Height - 18
        btn.Location = New Point(bx, by)

        btn.TabIndex = 32

        lbl.Location = New Point(151 + 105, labelLocation.Y)

        '----------------------------third no BranchKit
        '--------------------------------------------------

        btn = New Button()
        lbl = New Label()
        'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
        Call InitTubeLengthControl(btn, lbl, TubeLocationKeys.BranchToBranch)

        ' The BranchToBranch button is centred on x = 72 (left edge 62 for a 20 px button) at y =
        ' 193, below the unit button row.
        btn.Location = New Point(72.0 - (btn.Width / 2), 160 + 33)

        btn.TabIndex = 40

        ' Centres the label under its button: x is the button centre minus half the auto-sized
        ' label width, and y is one pixel below the button bottom (214 here).
        lbl.Location = New Point(btn.Location.X + (btn.Width / 2) - (lbl.Width / 2), btn.Bottom + 1)

        txt = New TextBox()
        numUpDown = New NumericUpDown()
        ' This text box and up-down pair is the third unit's column (index 2), created after the
        ' BranchToBranch tube controls.
        Call InitOutDoorUnitControl(txt, numUpDown, index, True)
        txt.Location = New Point(20 + 90 * index - 1, 40)
        txt.TabIndex = 12
        numUpDown.Location = New Point(20 + 90 * index + 5, 85)
        numUpDown.TabIndex = 21

        index += 1

        '----------------------------No.4 BranchKit
        '--------------------------------------------------
        btn = New Button()
        lbl = New Label()
        'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
        Call InitTubeLengthControl(btn, lbl, TubeLocationKeys.ForthOutdoorunit)
        ' x = 341 - 22 = 319 for the fourth unit button.
        bx = 241 + 100 - btn.Width - 2
        by = 180 - btn.Height - 18
        btn.Location = New Point(bx, by)

        btn.TabIndex = 33

        lbl.Location = New Point(241 + 105, labelLocation.Y)

        '----------------------previous no BranchKit
        '--------------------------------------------------
        btn = New Button()
        lbl = New Label()
        'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
        Call InitTubeLengthControl(btn, lbl, TubeLocationKeys.BranchToBranch2)

        ' BranchToBranch2 is centred on x = 162 (left edge 152) at y = 198, 5 px lower than
        ' BranchToBranch.
        btn.Location = New Point(162.0 - (btn.Width / 2), 133 + 65)

        btn.TabIndex = 41

        lbl.Location = New Point(btn.Location.X + (btn.Width / 2) - (lbl.Width / 2), btn.Bottom + 1)

        txt = New TextBox()
        numUpDown = New NumericUpDown()
        ' Fourth unit column: index 3, text box at x = 289.
        Call InitOutDoorUnitControl(txt, numUpDown, index, True)
        txt.Location = New Point(20 + 90 * index - 1, 40)
        txt.TabIndex = 12
        numUpDown.Location = New Point(20 + 90 * index + 5, 85)
        numUpDown.TabIndex = 21

        index += 1

        '----------------------------No.5 BranchKit
        '--------------------------------------------------
        btn = New Button()
        lbl = New Label()
        'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
        Call InitTubeLengthControl(btn, lbl, TubeLocationKeys.FifthOutdoorunit)
        ' The fifth unit button is centred on x = 370 at y = 208. Unlike units one to four, it
        ' sits below the button row, and its label goes under it rather than on the shared row.
        btn.Location = New Point(370.0 - (btn.Width / 2), 160 + 33 + 15)

        btn.TabIndex = 43

        lbl.Location = New Point(btn.Location.X + (btn.Width / 2) - (lbl.Width / 2), btn.Bottom + 1)


        '----------------------------previous previous BranchKit
        '--------------------------------------------------
        btn = New Button()
        lbl = New Label()
        'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
        Call InitTubeLengthControl(btn, lbl, TubeLocationKeys.BranchToBranch3)
        ' BranchToBranch3 is centred on x = 252 at y = 203.
        btn.Location = New Point(252.0 - (btn.Width / 2), 160 + 33 + 10)

        btn.TabIndex = 42

        lbl.Location = New Point(btn.Location.X + (btn.Width / 2) - (lbl.Width / 2), btn.Bottom + 1)

        txt = New TextBox()
        numUpDown = New NumericUpDown()
        ' Fifth unit column: index 4, text box at x = 379, up-down at x = 385.
        Call InitOutDoorUnitControl(txt, numUpDown, index, True)
        txt.Location = New Point(20 + 90 * index - 1, 40)
        txt.TabIndex = 13
        numUpDown.Location = New Point(20 + 90 * index + 5, 85)
        numUpDown.TabIndex = 22

        index += 1
        '-----------------------------------------------------
    End Sub

    Private Sub InitializeTubeButtonAndLabelsAndTextsAndNumericUpDown()

        ' Clearing removes the labels, which InitTubeLengthControl added directly, together with
        ' the controls batch-added by the previous call.
        _outdoorPicturebox.Controls.Clear()
        _outdoorPicturebox.Refresh()

        ' Handlers are detached before Dispose so the disposed controls stop referencing this
        ' form's handlers.
        For Each btn As Button In _tubeButtons.Values
            RemoveHandler btn.Click, AddressOf TubeLengthButtonClicked
        Next

        For Each txt As TextBox In _outDoorUnitTexts.Values
            RemoveHandler txt.Validated, AddressOf OutDoorUnitControlValidated
        Next

        For Each numUpDown As NumericUpDown In _outDoorUnitNumericUpDowns.Values
            RemoveHandler numUpDown.ValueChanged, AddressOf OutDoorUnitControlValidated
        Next

        For Each btn As Button In _tubeButtons.Values
            btn.Dispose()
        Next

        For Each lbl As Label In _tubeLabels.Values
            lbl.Dispose()
        Next

        For Each txt As TextBox In _outDoorUnitTexts.Values
            txt.Dispose()
        Next

        For Each numUpDown As NumericUpDown In _outDoorUnitNumericUpDowns.Values
            numUpDown.Dispose()
        Next

        ' The collections are emptied only after disposal has iterated them. They must be empty
        ' before the same keys are registered again below.
        _tubeButtons.Clear()
        _tubeLabels.Clear()
        _outDoorUnitTexts.Clear()
        _outDoorUnitNumericUpDowns.Clear()


        Dim outdoorUnit As FixedOutdoorUnit = _calcTubingSystem.GetSystemOuMaster()
        ' Without a master unit, or with SetFlag off, the system counts as one unit. For example,
        ' SetFlag True with three set units gives 3, which takes the generic branch.
        Dim outDoorUnitCount As Integer = 1
        If outdoorUnit IsNot Nothing AndAlso True = outdoorUnit.SetFlag Then
            outDoorUnitCount = outdoorUnit.SetOutdoorUnits.Count
        End If

        ' With no master unit nothing is created, but the DPI and AddRange steps still run on the
        ' empty collections.
        If outdoorUnit IsNot Nothing Then

            ' Single unit: only the main tube label and one text box, with no tube buttons and no
            ' up-down.
            If outDoorUnitCount = 1 Then
                Dim index As Integer = 0
                '----------------------------MainTube
                '--------------------------------------------------
                Dim lbl As New Label()
                'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
                Call InitTubeLengthControl(Nothing, lbl, TubeLocationKeys.MainTube)
                lbl.Location = New Point(DrawSettings.TubeLeft + DrawSettings.TubeWidth \ 2, _outdoorPicturebox.Height - (DrawSettings.TubeOffset \ 2 - DrawSettings.TubeWidth \ 2))

                '-----------------------------------------------------

                '----------------------------OutDoorUnit01
                '--------------------------------------------------
                Dim txt As New TextBox()
                Call InitOutDoorUnitControl(txt, Nothing, index, False)
                txt.Location = New Point(DrawSettings.StartX + DrawSettings.ImageSpan * index + DrawSettings.ImageOffsetX, DrawSettings.StartY + DrawSettings.ImageOffsetY)

                '-----------------------------------------------------

            ElseIf outDoorUnitCount = 5 Then
                ' Five units use fixed coordinates instead of DrawSettings.
                Call InitializeTubeButton_Label_Text_Numeric_OU5()

            Else


                ' Every other count takes this branch. Units one and two are always built, unit
                ' three is added for counts above 2 and unit four for counts above 3, so this
                ' branch never builds more than four unit columns.
                Dim index As Integer = 0
                '----------------------------MainTube
                '--------------------------------------------------
                Dim lbl As New Label()
                'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
                Call InitTubeLengthControl(Nothing, lbl, TubeLocationKeys.MainTube)
                lbl.Location = New Point(DrawSettings.TubeLeft + DrawSettings.TubeWidth \ 2, _outdoorPicturebox.Height - (DrawSettings.TubeOffset \ 2 - DrawSettings.TubeWidth \ 2))

                '-----------------------------------------------------

                '----------------------------OutDoorUnit01
                '--------------------------------------------------
                Dim btn As New Button()
                lbl = New Label()
                'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
                Call InitTubeLengthControl(btn, lbl, TubeLocationKeys.FirstOutdoorunit)
                btn.Location = New Point(DrawSettings.FirstOutdoorunitTubeX - btn.Width - DrawSettings.TubeWidth, DrawSettings.FirstBranchTopTubeY - btn.Height - 18)
                btn.TabIndex = 30
                Dim labelLocation As New Point(DrawSettings.FirstOutdoorunitTubeX + DrawSettings.TubeWidth \ 2, (btn.Top + (btn.Height \ 2) - (lbl.Height \ 2)))
                ' With four units the label drops 5 px; units two and three reuse this Y in the
                ' four-unit case.
                If outDoorUnitCount > 3 Then
                    labelLocation.Y += 5
                End If
                lbl.Location = labelLocation

                Dim txt As New TextBox()
                Call InitOutDoorUnitControl(txt, Nothing, index, False)
                txt.Location = New Point(DrawSettings.StartX + DrawSettings.ImageSpan * index + DrawSettings.ImageOffsetX, DrawSettings.StartY + DrawSettings.ImageOffsetY)
                txt.TabIndex = 10

                index += 1
                '-----------------------------------------------------

                '----------------------------OutDoorUnit02
                '--------------------------------------------------
                'btn.image must be initialize first, otherwise btn.width is 0
                btn = New Button()
                lbl = New Label()
                'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
                Call InitTubeLengthControl(btn, lbl, TubeLocationKeys.SecondOutdoorunit)
                Dim bx As Double = DrawSettings.SecondOutdoorunitTubeX - btn.Width - DrawSettings.TubeWidth
                Dim by As Double = DrawSettings.FirstBranchBottomTubeY - btn.Height - 6
                ' The button height depends on the count. It is offset from the first branch
                ' bottom tube for 2 units and from the second branch top tube for 3. For 4 units
                ' it sits on the first branch top row, the same row as unit one.
                If outDoorUnitCount = 3 Then
                    by = DrawSettings.SecondBranchTopTubeY - btn.Height - 6
                ElseIf outDoorUnitCount = 4 Then
                    by = DrawSettings.FirstBranchTopTubeY - btn.Height - 18
                End If
                btn.Location = New Point(bx, by)
                btn.TabIndex = 31
                ' With four units the label reuses unit one's Y so the labels line up; otherwise
                ' it is centred on the button and lifted 4 px.
                If outDoorUnitCount = 4 Then
                    lbl.Location = New Point(DrawSettings.SecondOutdoorunitTubeX + DrawSettings.TubeWidth \ 2, labelLocation.Y)
                Else
                    lbl.Location = New Point(DrawSettings.SecondOutdoorunitTubeX + DrawSettings.TubeWidth \ 2, (btn.Top + (btn.Height \ 2) - (lbl.Height \ 2)) - 4)
                End If

                txt = New TextBox()
                Dim numUpDown As New NumericUpDown()
                Call InitOutDoorUnitControl(txt, numUpDown, index, False)
                txt.Location = New Point(DrawSettings.StartX + DrawSettings.ImageSpan * index + DrawSettings.ImageOffsetX, DrawSettings.StartY + DrawSettings.ImageOffsetY)
                txt.TabIndex = 11
                ' Up-downs share the text box x and take their y from ImageElevationOffset.
                numUpDown.Location = New Point(DrawSettings.StartX + DrawSettings.ImageSpan * index + DrawSettings.ImageOffsetX, DrawSettings.StartY + DrawSettings.ImageElevationOffset)
                numUpDown.TabIndex = 20

                index += 1

                '-----------------------------------------------------
                If outDoorUnitCount > 2 Then
                    '----------------------------OutDoorUnit03
                    '--------------------------------------------------
                    btn = New Button()
                    lbl = New Label()
                    'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
                    Call InitTubeLengthControl(btn, lbl, TubeLocationKeys.ThirdOutdoorunit)
                    bx = DrawSettings.ThirdOutdoorunitTubeX - btn.Width - DrawSettings.TubeWidth
                    by = DrawSettings.SecondBranchBottomTubeY - btn.Height - 4
                    ' As for unit two, four units put this button on the first branch top row and
                    ' its label on the shared labelLocation row.
                    If outDoorUnitCount = 4 Then
                        by = DrawSettings.FirstBranchTopTubeY - btn.Height - 18
                    End If
                    btn.Location = New Point(bx, by)
                    btn.TabIndex = 32
                    If outDoorUnitCount = 4 Then
                        lbl.Location = New Point(DrawSettings.ThirdOutdoorunitTubeX + DrawSettings.TubeWidth \ 2, labelLocation.Y)
                    Else
                        lbl.Location = New Point(DrawSettings.ThirdOutdoorunitTubeX + DrawSettings.TubeWidth \ 2, (btn.Top + (btn.Height \ 2) - (lbl.Height \ 2)))
                    End If

                    btn = New Button()
                    lbl = New Label()
                    'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
                    Call InitTubeLengthControl(btn, lbl, TubeLocationKeys.BranchToBranch)

                    ' The BranchToBranch button is centred between the first branch's right edge
                    ' and the second branch's left edge, just under the first branch bottom tube.
                    btn.Location = New Point((DrawSettings.FirstBranchRight + DrawSettings.SecondBranchLeft) / 2 - (btn.Width / 2), DrawSettings.FirstBranchBottomTubeY + DrawSettings.TubeWidth \ 2 + 1)

                    btn.TabIndex = 33

                    lbl.Location = New Point(btn.Location.X + (btn.Width / 2) - (lbl.Width / 2), btn.Bottom + 1)

                    ' The unit three column (index 2) is created here, after both of its tube
                    ' controls.
                    txt = New TextBox()
                    numUpDown = New NumericUpDown()
                    Call InitOutDoorUnitControl(txt, numUpDown, index, False)
                    txt.Location = New Point(DrawSettings.StartX + DrawSettings.ImageSpan * index + DrawSettings.ImageOffsetX, DrawSettings.StartY + DrawSettings.ImageOffsetY)
                    txt.TabIndex = 12
                    numUpDown.Location = New Point(DrawSettings.StartX + DrawSettings.ImageSpan * index + DrawSettings.ImageOffsetX, DrawSettings.StartY + DrawSettings.ImageElevationOffset)
                    numUpDown.TabIndex = 21

                    index += 1
                End If
                '-----------------------------------------------------

                '----------------------------OutDoorUnit04
                '--------------------------------------------------
                If outDoorUnitCount > 3 Then
                    btn = New Button()
                    lbl = New Label()
                    'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
                    Call InitTubeLengthControl(btn, lbl, TubeLocationKeys.ForthOutdoorunit)

                    ' The fourth unit's button is centred between the third branch's right edge
                    ' and the fourth unit tube, under the third branch, with its label beneath.
                    btn.Location = New Point((DrawSettings.ThirdBranchRight + DrawSettings.ForthOutdoorunitTubeX) / 2 - (btn.Width / 2), DrawSettings.ThirdBranchBottomTubeY + DrawSettings.TubeWidth \ 2 + 1)

                    btn.TabIndex = 34

                    lbl.Location = New Point(btn.Location.X + (btn.Width / 2) - (lbl.Width / 2), btn.Bottom + 1)

                    '----------------------previous no BranchKit
                    '--------------------------------------------------
                    btn = New Button()
                    lbl = New Label()
                    'pack sys pipe part is changed. ref PackSysTubeLengthControl. _tubeLabels.Add and _tubeButtons.Add is needed
                    Call InitTubeLengthControl(btn, lbl, TubeLocationKeys.BranchToBranch2)

                    ' BranchToBranch2 is centred between the second branch's right edge and the
                    ' third branch's left edge.
                    btn.Location = New Point((DrawSettings.SecondBranchRight + DrawSettings.ThirdBranchLeft) / 2 - (btn.Width / 2), DrawSettings.SecondBranchBottomTubeY + DrawSettings.TubeWidth \ 2 + 1)

                    btn.TabIndex = 35

                    lbl.Location = New Point(btn.Location.X + (btn.Width / 2) - (lbl.Width / 2), btn.Bottom + 1)

                    txt = New TextBox()
                    numUpDown = New NumericUpDown()
                    Call InitOutDoorUnitControl(txt, numUpDown, index, False)
                    txt.Location = New Point(DrawSettings.StartX + DrawSettings.ImageSpan * index + DrawSettings.ImageOffsetX, DrawSettings.StartY + DrawSettings.ImageOffsetY)
                    txt.TabIndex = 12
                    numUpDown.Location = New Point(DrawSettings.StartX + DrawSettings.ImageSpan * index + DrawSettings.ImageOffsetX, DrawSettings.StartY + DrawSettings.ImageElevationOffset)
                    numUpDown.TabIndex = 21

                    index += 1
                End If
            End If
        End If

        ' The layout above is in 96 DPI pixels. Positions, and the sizes of buttons, text boxes
        ' and up-downs, are multiplied by this factor. For example, with 1.5 a 20x20 button at
        ' (49, 142) becomes 30x30 at (74, 213) after Integer conversion.
        Dim dpi As Double = HighDpiInitialize.EnvDpiPar96Dpi
        If dpi <> 1.0 Then
            For Each btn As Button In _tubeButtons.Values
                btn.Size = New Size((btn.Size.Width * dpi), (btn.Size.Height * dpi))
                btn.Location = New Point(btn.Location.X * dpi, btn.Location.Y * dpi)
            Next
            ' Labels keep their auto size and are only moved.
            For Each pair As KeyValuePair(Of OutdoorUnitProperty.TubeLocationKeys, Label) In _tubeLabels
                Dim lbl As Label = pair.Value

                Dim tubeKey As TubeLocationKeys = pair.Key
                If tubeKey = TubeLocationKeys.FirstOutdoorunit Then
                    ' The first unit label is nudged 2 px right and down before scaling, so at a
                    ' factor of 1.5 it moves 3 px.
                    lbl.Location = New Point((lbl.Location.X + 2) * dpi, (lbl.Location.Y + 2) * dpi)
                Else
                    lbl.Location = New Point(lbl.Location.X * dpi, lbl.Location.Y * dpi)
                End If
            Next
            For Each txt As TextBox In _outDoorUnitTexts.Values
                txt.Size = New Size((txt.Size.Width * dpi), (txt.Size.Height * dpi))
                txt.Location = New Point(txt.Location.X * dpi, txt.Location.Y * dpi)
            Next
            For Each numeric As NumericUpDown In _outDoorUnitNumericUpDowns.Values
                numeric.Size = New Size((numeric.Size.Width * dpi), (numeric.Size.Height * dpi))
                numeric.Location = New Point(numeric.Location.X * dpi, numeric.Location.Y * dpi)
            Next
        End If
        '----------------------------------------------
        _outdoorPicturebox.Controls.AddRange(_outDoorUnitTexts.Values.ToArray())
        ' Labels are left out of these AddRange calls because InitTubeLengthControl already added
        ' them to the picture box.
        _outdoorPicturebox.Controls.AddRange(_outDoorUnitNumericUpDowns.Values.ToArray())
        _outdoorPicturebox.Controls.AddRange(_tubeButtons.Values.ToArray())
        _outdoorPicturebox.Refresh()
    End Sub

    ''' <summary>
    ''' Rewrites every registered tube label from the current tube data without recreating any
    ''' controls. A label whose tube is not found keeps its old text.
    ''' </summary>
    Private Sub RefreshTubeSize()
        Dim lengthStr As String
        For Each locationKey As OutdoorUnitProperty.TubeLocationKeys In _tubeLabels.Keys
            Dim targetTube As Tube = GetTube(_calcTubingSystem, locationKey, _largePacPos)
            If targetTube IsNot Nothing Then

                Dim isNeedLineFead As Boolean = False
                Dim outdoorUnit As FixedOutdoorUnit = _calcTubingSystem.GetSystemOuMaster()
                If outdoorUnit IsNot Nothing Then
                    Select Case locationKey
                        Case TubeLocationKeys.FirstOutdoorunit, TubeLocationKeys.SecondOutdoorunit, TubeLocationKeys.ThirdOutdoorunit
                            ' Unlike the layout code, this count ignores SetFlag. With four or
                            ' more set units, the first three unit labels put the length on a
                            ' second line; the fourth unit label does so only with exactly five.
                            If 4 <= outdoorUnit.SetOutdoorUnits.Count Then
                                isNeedLineFead = True
                            End If

                        Case TubeLocationKeys.ForthOutdoorunit
                            If 5 = outdoorUnit.SetOutdoorUnits.Count Then
                                isNeedLineFead = True
                            End If

                    End Select
                End If

                ' lengthStr is reset for each label so that, with ShowPipeLength off, a length
                ' from the previous tube is never carried over.
                lengthStr = ""
                If CurrentDocument.Properties.ShowPipeLength = True Then
                    ' The tube length is held in base units and converted to the document's
                    ' display unit, with its unit text.
                    lengthStr = CurrentDocument.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, targetTube.Length, False, False)
                End If

                If isNeedLineFead = True Then
                    ' The text is the tubing sizes merged with "/", then a CRLF or a space, then
                    ' the length text.
                    _tubeLabels(locationKey).Text = targetTube.GetTubingSizeMergedText("/") & vbCrLf & lengthStr
                Else
                    _tubeLabels(locationKey).Text = targetTube.GetTubingSizeMergedText("/") & " " & lengthStr
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Creates one tube's label and, when btn is given, its button, registers both under
    ''' locationKey and writes the label's first text. Callers position btn and lbl only after this
    ''' returns, because their coordinates are computed from the 20x20 button size and from the
    ''' label's text, font and AutoSize set here.
    ''' </summary>
    Private Sub InitTubeLengthControl(ByVal btn As Button, ByVal lbl As Label, ByVal locationKey As OutdoorUnitProperty.TubeLocationKeys)

        ' btn is Nothing for the main tube, which gets only a label.
        If btn IsNot Nothing Then
            btn.Size = New Size(20, 20)
            btn.Image = My.Resources.toolbox_drawline
            btn.Text = ""
            btn.Visible = True

            ' All buttons share one Click handler; the key stored in Tag below is what ties each
            ' button to its tube.
            AddHandler btn.Click, AddressOf TubeLengthButtonClicked
            _tubeButtons.Add(locationKey, btn)
        End If

        ' The label joins the picture box at once, unlike buttons, text boxes and up-downs, which
        ' the caller adds in one batch later.
        _outdoorPicturebox.Controls.Add(lbl)

        Dim targetTube As Tube = GetTube(_calcTubingSystem, locationKey, _largePacPos)
        If targetTube IsNot Nothing Then 'emty at the installation procedure.
            ' Same rule as RefreshTubeSize: with four or more units the first three unit labels
            ' split size and length onto two lines, and the fourth unit label does so only with
            ' exactly five units.
            Dim isNeedLineFead As Boolean = False
            Dim outdoorUnit As FixedOutdoorUnit = _calcTubingSystem.GetSystemOuMaster()

            If outdoorUnit IsNot Nothing Then
                Select Case locationKey
                    Case TubeLocationKeys.FirstOutdoorunit, TubeLocationKeys.SecondOutdoorunit, TubeLocationKeys.ThirdOutdoorunit
                        If 4 <= outdoorUnit.SetOutdoorUnits.Count Then
                            isNeedLineFead = True
                        End If

                    Case TubeLocationKeys.ForthOutdoorunit
                        If 5 = outdoorUnit.SetOutdoorUnits.Count Then
                            isNeedLineFead = True
                        End If

                End Select
            End If

            Dim lengthStr As String = ""
            If CurrentDocument.Properties.ShowPipeLength = True Then
                lengthStr = CurrentDocument.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, targetTube.Length, False, False)
            End If

            If isNeedLineFead = True Then
                lbl.Text = targetTube.GetTubingSizeMergedText("/") & vbCrLf & lengthStr
            Else
                lbl.Text = targetTube.GetTubingSizeMergedText("/") & " " & lengthStr
            End If

        End If


        ' Copies _tubeLabel1's font. AutoSize then sizes the label to its text, and the callers'
        ' centring arithmetic uses the resulting Width and Height.
        lbl.Font = _tubeLabel1.Font
        lbl.AutoSize = True
        lbl.Visible = True
        _tubeLabels.Add(locationKey, lbl)

        If btn IsNot Nothing Then
            btn.Tag = locationKey
        End If


        ' Runs once for each tube registered.
        Call SetButtonToopTip()
    End Sub

End Class
