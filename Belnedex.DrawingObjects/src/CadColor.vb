''' <summary>
''' Maps between color index numbers and Color values through a 256-entry palette that is built
''' once, on first use, from a table of packed integers. GetColor turns an index into a Color,
''' GetColorIndex finds an exact palette match for a Color, and GetNearColorIndex falls back to the
''' closest entry when there is no exact match. Every lookup loads the palette if it is still
''' Nothing, so no setup call is needed first. GetColor treats index values outside the palette,
''' such as None and BYLAYER, as black.
''' </summary>
Public Class CadColor
    ''' <summary>
    ''' Shared palette indexed by color number 0 to 255; Nothing until the first lookup builds it,
    ''' then reused by every later call.
    ''' </summary>
    Private Shared _colorPalettes As Color() = Nothing

#Region "ENUMURATIONS"
    ''' <summary>
    ''' Named values for palette slots plus three special values: None marks no match, BYBLOCK
    ''' shares slot 0, and BYLAYER lies just past the end of the palette.
    ''' </summary>
    Public Enum ColorIndexes As Integer
        None = -1

        BYBLOCK = 0
        BYLAYER = 256

        Red = 1
        Yellow = 2
        Green = 3
        Cyan = 4
        Blue = 5
        Magenta = 6
        BlackOrWhite = 7
    End Enum
#End Region 'ENUMURATIONS 

#Region "CONSTRUCTORS"
    ''' <summary>
    ''' Static Variables need holding palette data when created from this class.
    ''' Make Internal Color index list.
    ''' </summary>
    Private Shared Sub LoadColorPalettes()
        ' Holds one packed integer per palette slot, indexed the same way as _colorPalettes.
        Dim colorIndexList As Integer() = New Integer(0 To 255) {}

        colorIndexList(0) = 0
        colorIndexList(1) = 255
        colorIndexList(2) = 65535
        colorIndexList(3) = 65280
        colorIndexList(4) = 16776960
        colorIndexList(5) = 16711680
        colorIndexList(6) = 16711935
        colorIndexList(7) = 16777215
        colorIndexList(8) = 8421504
        colorIndexList(9) = 12632256
        colorIndexList(10) = 255
        colorIndexList(11) = 8355839
        colorIndexList(12) = 165
        colorIndexList(13) = 5395109
        colorIndexList(14) = 127
        colorIndexList(15) = 4145023
        colorIndexList(16) = 76
        colorIndexList(17) = 2500172
        colorIndexList(18) = 38
        colorIndexList(19) = 1250086
        colorIndexList(20) = 16383
        colorIndexList(21) = 8364031
        colorIndexList(22) = 10661
        colorIndexList(23) = 5400485
        colorIndexList(24) = 8063
        colorIndexList(25) = 4149119
        colorIndexList(26) = 4940
        colorIndexList(27) = 2502476
        colorIndexList(28) = 2342
        colorIndexList(29) = 1251110
        colorIndexList(30) = 32767
        colorIndexList(31) = 8372223
        colorIndexList(32) = 21157
        colorIndexList(33) = 5405861
        colorIndexList(34) = 16255
        colorIndexList(35) = 4153215
        colorIndexList(36) = 9804
        colorIndexList(37) = 2505036
        colorIndexList(38) = 4902
        colorIndexList(39) = 1252390
        colorIndexList(40) = 49151
        colorIndexList(41) = 8380415
        colorIndexList(42) = 31909
        colorIndexList(43) = 5411237
        colorIndexList(44) = 24447
        colorIndexList(45) = 4157311
        colorIndexList(46) = 14668
        colorIndexList(47) = 2507340
        colorIndexList(48) = 7206
        colorIndexList(49) = 1253670
        colorIndexList(50) = 65535
        colorIndexList(51) = 8388607
        colorIndexList(52) = 42405
        colorIndexList(53) = 5416357
        colorIndexList(54) = 32639
        colorIndexList(55) = 4161407
        colorIndexList(56) = 19532
        colorIndexList(57) = 2509900
        colorIndexList(58) = 9766
        colorIndexList(59) = 1254950
        colorIndexList(60) = 65471
        colorIndexList(61) = 8388575
        colorIndexList(62) = 42364
        colorIndexList(63) = 5416337
        colorIndexList(64) = 32607
        colorIndexList(65) = 4161391
        colorIndexList(66) = 19513
        colorIndexList(67) = 2509890
        colorIndexList(68) = 9756
        colorIndexList(69) = 1254945
        colorIndexList(70) = 65407
        colorIndexList(71) = 8388543
        colorIndexList(72) = 42322
        colorIndexList(73) = 5416316
        colorIndexList(74) = 32575
        colorIndexList(75) = 4161375
        colorIndexList(76) = 19494
        colorIndexList(77) = 2509881
        colorIndexList(78) = 9747
        colorIndexList(79) = 1254940
        colorIndexList(80) = 65343
        colorIndexList(81) = 8388511
        colorIndexList(82) = 42281
        colorIndexList(83) = 5416295
        colorIndexList(84) = 32543
        colorIndexList(85) = 4161359
        colorIndexList(86) = 19475
        colorIndexList(87) = 2509871
        colorIndexList(88) = 9737
        colorIndexList(89) = 1254935
        colorIndexList(90) = 65280
        colorIndexList(91) = 8388479
        colorIndexList(92) = 42240
        colorIndexList(93) = 5416274
        colorIndexList(94) = 32512
        colorIndexList(95) = 4161343
        colorIndexList(96) = 19456
        colorIndexList(97) = 2509862
        colorIndexList(98) = 9728
        colorIndexList(99) = 1254931
        colorIndexList(100) = 4194048
        colorIndexList(101) = 10485631
        colorIndexList(102) = 2729216
        colorIndexList(103) = 6792530
        colorIndexList(104) = 2064128
        colorIndexList(105) = 5209919
        colorIndexList(106) = 1264640
        colorIndexList(107) = 3099686
        colorIndexList(108) = 599552
        colorIndexList(109) = 1517075
        colorIndexList(110) = 8388352
        colorIndexList(111) = 12582783
        colorIndexList(112) = 5416192
        colorIndexList(113) = 8168786
        colorIndexList(114) = 4161280
        colorIndexList(115) = 6258495
        colorIndexList(116) = 2509824
        colorIndexList(117) = 3755046
        colorIndexList(118) = 1254912
        colorIndexList(119) = 1844755
        colorIndexList(120) = 12582656
        colorIndexList(121) = 14679935
        colorIndexList(122) = 8168704
        colorIndexList(123) = 9545042
        colorIndexList(124) = 6258432
        colorIndexList(125) = 7307071
        colorIndexList(126) = 3755008
        colorIndexList(127) = 4344870
        colorIndexList(128) = 1844736
        colorIndexList(129) = 2172435
        colorIndexList(130) = 16776960
        colorIndexList(131) = 16777087
        colorIndexList(132) = 10855680
        colorIndexList(133) = 10855762
        colorIndexList(134) = 8355584
        colorIndexList(135) = 8355647
        colorIndexList(136) = 5000192
        colorIndexList(137) = 5000230
        colorIndexList(138) = 2500096
        colorIndexList(139) = 2500115
        colorIndexList(140) = 16760576
        colorIndexList(141) = 16768895
        colorIndexList(142) = 10845184
        colorIndexList(143) = 10850642
        colorIndexList(144) = 8347392
        colorIndexList(145) = 8351551
        colorIndexList(146) = 4995328
        colorIndexList(147) = 4997670
        colorIndexList(148) = 2497536
        colorIndexList(149) = 2498835
        colorIndexList(150) = 16744192
        colorIndexList(151) = 16760703
        colorIndexList(152) = 10834432
        colorIndexList(153) = 10845266
        colorIndexList(154) = 8339200
        colorIndexList(155) = 8347455
        colorIndexList(156) = 4990464
        colorIndexList(157) = 4995366
        colorIndexList(158) = 2495232
        colorIndexList(159) = 2497555
        colorIndexList(160) = 16727808
        colorIndexList(161) = 16752511
        colorIndexList(162) = 10823936
        colorIndexList(163) = 10839890
        colorIndexList(164) = 8331008
        colorIndexList(165) = 8343359
        colorIndexList(166) = 4985600
        colorIndexList(167) = 4992806
        colorIndexList(168) = 2492672
        colorIndexList(169) = 2496275
        colorIndexList(170) = 16711680
        colorIndexList(171) = 16744319
        colorIndexList(172) = 10813440
        colorIndexList(173) = 10834514
        colorIndexList(174) = 8323072
        colorIndexList(175) = 8339263
        colorIndexList(176) = 4980736
        colorIndexList(177) = 4990502
        colorIndexList(178) = 2490368
        colorIndexList(179) = 2495251
        colorIndexList(180) = 16711743
        colorIndexList(181) = 16744351
        colorIndexList(182) = 10813481
        colorIndexList(183) = 10834535
        colorIndexList(184) = 8323103
        colorIndexList(185) = 8339279
        colorIndexList(186) = 4980755
        colorIndexList(187) = 4990511
        colorIndexList(188) = 2490377
        colorIndexList(189) = 2495255
        colorIndexList(190) = 16711807
        colorIndexList(191) = 16744383
        colorIndexList(192) = 10813522
        colorIndexList(193) = 10834556
        colorIndexList(194) = 8323135
        colorIndexList(195) = 8339295
        colorIndexList(196) = 4980774
        colorIndexList(197) = 4990521
        colorIndexList(198) = 2490387
        colorIndexList(199) = 2495260
        colorIndexList(200) = 16711871
        colorIndexList(201) = 16744415
        colorIndexList(202) = 10813564
        colorIndexList(203) = 10834577
        colorIndexList(204) = 8323167
        colorIndexList(205) = 8339311
        colorIndexList(206) = 4980793
        colorIndexList(207) = 4990530
        colorIndexList(208) = 2490396
        colorIndexList(209) = 2495265
        colorIndexList(210) = 16711935
        colorIndexList(211) = 16744447
        colorIndexList(212) = 10813605
        colorIndexList(213) = 10834597
        colorIndexList(214) = 8323199
        colorIndexList(215) = 8339327
        colorIndexList(216) = 4980812
        colorIndexList(217) = 4990540
        colorIndexList(218) = 2490406
        colorIndexList(219) = 2495270
        colorIndexList(220) = 12517631
        colorIndexList(221) = 14647295
        colorIndexList(222) = 8126629
        colorIndexList(223) = 9523877
        colorIndexList(224) = 6226047
        colorIndexList(225) = 7290751
        colorIndexList(226) = 3735628
        colorIndexList(227) = 4335180
        colorIndexList(228) = 1835046
        colorIndexList(229) = 2167590
        colorIndexList(230) = 8323327
        colorIndexList(231) = 12550143
        colorIndexList(232) = 5374117
        colorIndexList(233) = 8147621
        colorIndexList(234) = 4128895
        colorIndexList(235) = 6242175
        colorIndexList(236) = 2490444
        colorIndexList(237) = 3745356
        colorIndexList(238) = 1245222
        colorIndexList(239) = 1839910
        colorIndexList(240) = 4129023
        colorIndexList(241) = 10452991
        colorIndexList(242) = 2687141
        colorIndexList(243) = 6771365
        colorIndexList(244) = 2031743
        colorIndexList(245) = 5193599
        colorIndexList(246) = 1245260
        colorIndexList(247) = 3089996
        colorIndexList(248) = 589862
        colorIndexList(249) = 1512230
        colorIndexList(250) = 3355443
        colorIndexList(251) = 2960685
        colorIndexList(252) = 5987163
        colorIndexList(253) = 9013641
        colorIndexList(254) = 12040119
        colorIndexList(255) = 11776947

        ' Unpacks each integer into a Color: the low byte is red, the middle byte green and the
        ' high byte blue. Example: a value written in hex as 123456 gives R = &H56, G = &H34 and B
        ' = &H12.
        _colorPalettes = New Color(0 To 255) {}
        For i As Integer = 0 To colorIndexList.Length - 1
            ' Get RGB Color.
            Dim colorString As String = colorIndexList(i).ToString("X6")
            Dim R As Integer = Convert.ToInt32(colorString.Substring(4, 2), 16)
            Dim G As Integer = Convert.ToInt32(colorString.Substring(2, 2), 16)
            Dim B As Integer = Convert.ToInt32(colorString.Substring(0, 2), 16)
            ' Alpha is always fully opaque, so only input colors with alpha 255 can match a
            ' palette entry exactly in GetColorIndex.
            _colorPalettes(i) = Color.FromArgb(&HFF, R, G, B)
        Next 'colorIndexList.Count
    End Sub
#End Region 'CONSTRUCTORS 

#Region "PUBLIC FUNCTIONS"
    ''' <summary>
    ''' Loads the palette on first use, then returns the entry for any index from 0 to 255.
    ''' </summary>
    Public Shared Function GetColor(colorIndex As ColorIndexes) As Color
        If _colorPalettes Is Nothing Then
            LoadColorPalettes()
        End If
        Dim operationColor As Color = Color.Empty
        '====================================================================
        ' Load Color From internal color index dictionary.
        '====================================================================
        If (colorIndex >= 0) AndAlso (colorIndex <= (_colorPalettes.Length - 1)) Then
            operationColor = _colorPalettes(colorIndex)
        Else
            operationColor = Color.Black
        End If
        '====================================================================
        Return operationColor
    End Function
    ''' <summary>
    ''' Returns the first palette slot whose ARGB matches exactly, searching upward from 1, so slot
    ''' 0 is never returned and a color stored in more than one slot gives the lowest index. None
    ''' comes back when nothing matches.
    ''' </summary>
    Public Shared Function GetColorIndex(targetColor As Color) As ColorIndexes
        If _colorPalettes Is Nothing Then
            LoadColorPalettes()
        End If
        Dim colorIndex As ColorIndexes = ColorIndexes.None
        '====================================================================
        ' Pick Near Color Index from target color.
        '====================================================================
        Select Case targetColor
            ' Color equality compares the name and known-color state as well as ARGB, so only the
            ' named White and Black and the Empty value land here; a white built with FromArgb
            ' falls through to the ARGB search.
            Case Color.White, Color.Black, Color.Empty
                colorIndex = ColorIndexes.BlackOrWhite
            Case Else
                For i As Integer = 1 To _colorPalettes.Length - 1
                    ' ToArgb includes alpha, so a translucent color never equals an opaque palette
                    ' entry.
                    If _colorPalettes(i).ToArgb = targetColor.ToArgb Then
                        colorIndex = CType(i, ColorIndexes)
                        Exit For
                    End If
                Next
        End Select
        '====================================================================
        Return colorIndex
    End Function
    Public Shared Function GetNearColorIndex(targetColor As Color) As ColorIndexes
        ' Calling GetColorIndex first also makes sure the palette has been built before this
        ' method reads _colorPalettes directly.
        Dim colorIndex As ColorIndexes = GetColorIndex(targetColor)
        ' Only colors without an exact match reach the search; named White, Black and Empty were
        ' already mapped to BlackOrWhite by GetColorIndex.
        If colorIndex = ColorIndexes.None Then

            ' Only a starting value: the first palette entry always scores below Integer.MaxValue
            ' and replaces it.
            colorIndex = ColorIndexes.BlackOrWhite
            Dim nearPoint As Integer = Integer.MaxValue
            Dim targetR As Integer = targetColor.R
            Dim targetG As Integer = targetColor.G
            Dim targetB As Integer = targetColor.B
            ' Slot 0 is skipped, as in GetColorIndex. The score is the doubled sum of the channel
            ' differences, and doubling does not change which entry is closest. Example: target
            ' (10, 20, 30) against an entry (12, 18, 30) scores 2*2 + 2*2 + 0 = 8. Alpha is
            ' ignored here.
            For i As Integer = 1 To _colorPalettes.Length - 1
                Dim colorR As Integer = _colorPalettes(i).R
                Dim colorG As Integer = _colorPalettes(i).G
                Dim colorB As Integer = _colorPalettes(i).B
                '====================================================================
                ' Doubling eyes color recognized.
                '====================================================================
                Dim points As Integer = Math.Abs(targetR - colorR) * 2 + _
                                        Math.Abs(targetG - colorG) * 2 + _
                                        Math.Abs(targetB - colorB) * 2
                '====================================================================
                If points < nearPoint Then
                    colorIndex = CType(i, ColorIndexes)
                    nearPoint = points
                End If
            Next
        End If
        Return colorIndex
    End Function
#End Region 'PUBLIC FUNCTIONS 
End Class 'CadColor
