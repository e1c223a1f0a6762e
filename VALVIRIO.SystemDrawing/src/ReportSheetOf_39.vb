' Builds one worksheet of SEER/SCOP seasonal figures for a single tubing system. The constructor
' loads the system's seasonal data and sets the sheet names. GetPageCnt reports one page only when
' that data exists. UpdateSheet switches to output mode and runs updateExcelSheet, which
' initialises the sheet, writes label cells through setSheetTitle and then value cells through
' setSheetDetail, and finalises it. The two writing steps share _offsetRow: with several outdoor
' units, setSheetTitle copies a row per extra unit and shifts the later block down, and
' setSheetDetail must repeat the same offsets so that values land beside their labels.
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model

Public Class ReportSheetOf_39
    Inherits ReportSheet
    'ASPID:0037
    'FORM  :Main
    'NAME  :SEER/SCOP σp‚μ‚Fuo—p’p

    Private _sEER_SCOP_Data As FixedSEER_SCOP_Data = Nothing  'SEER/SCOP
    ''' <summary>
    ''' Read in the constructor; when it is Nothing, setSheetDetail passes an empty string, so the
    ''' system-type cell gets the "-" placeholder instead of a type name.
    ''' </summary>
    Private _majorityType As FixedIndoorUnitDivision = Nothing  'Šp‰„Œ^•Ê

    ''' <summary>
    ''' Unit captions are resolved once, when the object is built, from the program's unit setting.
    ''' They are written as label cells and also inside the temperature captions built by
    ''' getTempTitle.
    ''' </summary>
    Private _tempUnit As String = UnitSetting.PhysicalUnitText( _
                                        GlobalModule.PhysicalUnit.Temperature)
    Private _kWUnit As String = UnitSetting.PhysicalUnitText( _
                                        GlobalModule.PhysicalUnit.PowerConsumption)
    Private _m3hUnit As String = UnitSetting.PhysicalUnitText( _
                                        GlobalModule.PhysicalUnit.AirFlowRateHour)
    Private Const _perUnit As String = "%"
    Private Const _dbUnit As String = "dB"
    Private Const _blankChar As String = "-"

    ''' <summary>
    ''' Passed to InitializeSheet together with _HeadRowCnt, as the page row count and the header
    ''' row count.
    ''' </summary>
    Private Const _PageRowCnt As Integer = 68
    Private Const _HeadRowCnt As Integer = 5

    ''' <summary>
    ''' Target sheet for the setValue overloads, assigned at the start of setSheetDetail; the string
    ''' overload writes nothing while it is still Nothing.
    ''' </summary>
    Private _exSheet As ExSheet = Nothing
    ''' <summary>
    ''' Extra row offset applied by every setValue write and by the offset SetValue calls in
    ''' setSheetTitle. A value of 0 means the template row itself, and it is reset to 0 after each
    ''' shifted block.
    ''' </summary>
    Private _offsetRow As Integer = 0


    ''' <summary>
    ''' Registers the given system as this sheet's tubing system, loads its seasonal data and sets
    ''' the template, insertion, index and sheet names.
    ''' </summary>
    Public Sub New(ByVal document As Document, _
                   ByVal ts As TubingSystem, _
                   ByVal pageNumber As PageNumber)

        MyBase.New(document, pageNumber)

        _tsList.Add(ts)
        ' A Nothing result here is what later makes GetPageCnt return 0 and reset its cache.
        _sEER_SCOP_Data = FixedDatas.SEER_SCOP_Data.GetData(ts)
        _majorityType = FixedDatas.SEER_SCOP_Data.MajorityType

        BaseSheetName = GetSheetName(44) ' SEER/SCOP V
        GetTitleName(44, "") 'ASPID:0037
        InsertAfterSheetName = GetSheetName(14) 'ŽèŽZ•\ X
        IndexName = TubingSystem.DisplayText.Trim '•Ï”(System) Name
        SubIndexName = TubingSystem.DisplayText.Trim & " " & GetString("D0037F0031").Trim 'Title

        ' The sheet name is the trimmed display text, an underscore, then the trimmed title label
        ' with each "/" turned into "_", because Excel sheet names cannot contain "/". For
        ' example, text "S1" with a label "A/B" gives "S1_A_B".
        _sheetName = TubingSystem.DisplayText.Trim & "_" & _
            GetString("D0037F0031").Trim.Replace("/", "_")

    End Sub


    ''' <summary>
    ''' Output mode is forced first because updateExcelSheet writes labels and values only in that
    ''' mode.
    ''' </summary>
    Public Overrides Function UpdateSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean
        Me.Mode = ReportSheet.Modes.Output
        Return Me.updateExcelSheet(exSheet)
    End Function

    ''' <summary>
    ''' The count is cached in PrePageCnt, where -1 means not yet computed; passing isReacquire as
    ''' True recomputes it.
    ''' </summary>
    Public Overrides Function GetPageCnt(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, _
                                         Optional ByVal isReacquire As Boolean = False) As Integer
        ' A system that fails checkTS yields 0 pages and leaves the cache untouched.
        If checkTS(TubingSystem, True) = False Then
            Return 0
        End If

        ' Missing data keeps the cache at -1, so the next call checks again; otherwise the count
        ' is fixed at 1.
        If isReacquire OrElse PrePageCnt = -1 Then
            If _sEER_SCOP_Data Is Nothing Then
                PrePageCnt = -1
                Return 0
            End If
            PrePageCnt = 1
        End If

        Return PrePageCnt
    End Function


#Region "update sheet"
    'ExcelŠÂ‹«‚ÌA•ñ‘‚Ìì¬
    Private Function updateExcelSheet(ByVal exSheet As ExSheet) As Boolean

        ' This is the same check GetPageCnt applies, so a rejected system gets no sheet content
        ' and the call returns False.
        If checkTS(TubingSystem, True) = False Then
            Return False
        End If

        ' Sets the page layout of 68 rows per page and 5 header rows before any cell is written.
        InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)

        If Me.Mode = Modes.Output Then
            'sheetƒ^ƒCƒgƒ‹
            setSheetTitle(exSheet)
            'sheet Detail
            setSheetDetail(exSheet)
        End If

        ' This runs in every mode, so the sheet is finalised even when nothing was written.
        FinalizeSheet(exSheet)

        Return True
    End Function

    ''' <summary>
    ''' Returns the localized season suffix for a SEER mode, or for the system's own mode when no
    ''' argument is given. Because the default is Nothing, which for an enum is zero, an argument
    ''' whose value is zero is also replaced by the system's mode. Any mode outside the three cases
    ''' yields an empty string.
    ''' </summary>
    Private Function getSeasonSymbol(Optional ByVal sEERMode As GlobalModule.SEERModes = Nothing) As String
        If sEERMode = Nothing Then
            sEERMode = TubingSystem.SEERMode
        End If
        Select Case sEERMode
            Case GlobalModule.SEERModes.Average
                Return GetString("D0037F0041") '(Average)
            Case GlobalModule.SEERModes.Cold
                Return GetString("D0037F0042") '(‘ÎŒõ)
            Case GlobalModule.SEERModes.Warm
                Return GetString("D0037F0043") '(No-õ)
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Produces the Tj label, " = ", then the formatted temperature. For example, 35 gives the
    ''' label followed by " = + 35 " and the temperature unit.
    ''' </summary>
    Private Function getTjTempTitle(ByVal temp As Integer) As String
        Dim tj As String = GetString("D0037F0058") '(Tj)
        Return String.Format("{0} = {1}", tj, getTempTitle(temp))
    End Function
    ''' <summary>
    ''' Two-temperature form used for the -15/-20 rows: the localized pattern receives both
    ''' formatted temperatures as {0} and {1}.
    ''' </summary>
    Private Function getTjTempTitle(ByVal tjTemp As Integer, ByVal tolTemp As Integer) As String
        Return String.Format(GetString("D0037F0068"), getTempTitle(tjTemp), getTempTitle(tolTemp)) '"Tjbiv,Tjol={0},{1}
    End Function

    ''' <summary>
    ''' Formats a whole-degree temperature with an explicit sign, a space and then the unit. For
    ''' example, -7 gives "- 7 " plus the unit and 12 gives "+ 12 " plus the unit, while 0 gets no
    ''' sign and gives "0 " plus the unit.
    ''' </summary>
    Private Function getTempTitle(ByVal temp As Integer) As String
        Dim str As String = Math.Abs(temp).ToString()
        If temp <> 0 Then
            str = If(temp >= 0, "+", "-") & " " & str
        End If
        Return str & " " & _tempUnit
    End Function

    ''' <summary>
    ''' Writes every label cell, using the numeric keys listed in TitleCkey, and then lays out the
    ''' extra rows needed when the system has more than one outdoor unit.
    ''' </summary>
    Private Sub setSheetTitle(ByVal exSheet As ExSheet)

        'Season
        Dim seerS As String = getSeasonSymbol()
        ' seerS follows the system's own mode and suffixes the SEER and SCOP captions. These three
        ' fix the mode so that the cooling and heating efficiency rows always show all three
        ' seasons, whatever the system's mode.
        Dim scopA As String = getSeasonSymbol(GlobalModule.SEERModes.Average)
        Dim scopC As String = getSeasonSymbol(GlobalModule.SEERModes.Cold)
        Dim scopW As String = getSeasonSymbol(GlobalModule.SEERModes.Warm)

        With exSheet

            ' Header labels; cells 23 and 24 append the suffix of the system's current season.
            .SetValue(11, GetString("D0037F0033"))  'Model–¼
            .SetValue(12, GetString("D0037F0034"))  '‘ºŠO‰„Œô—¦
            .SetValue(13, GetString("D0037F0035"))  'Šp‰„Œô—¦
            .SetValue(14, GetString("D0037F0036"))  '	‘Ì
            .SetValue(15, GetString("D0037F0037"))  'isK“®ŽÒ
            .SetValue(16, GetString("D0037F0038"))  '“ÁÛ—P–Ê–Ú
            .SetValue(21, GetString("D0037F0039"))  'Šp‰„’—Ê
            .SetValue(22, GetString("D0037F0040"))  'SEER
            .SetValue(23, GetString("D0001F1002") & seerS)  'Etascv‚x‚d‚d‚qv
            .SetValue(24, GetString("D0001F1005") & seerS)  'Etasc(SCOP)

            '‰¡Œü‚«
            'Šp‰„’—Ê
            .SetValue(100, GetString("D0037F0044"))  'Šp‰„’—Ê
            .SetValue(111, GetString("D0037F0046"))  'Šp‰„’—Ê
            .SetValue(112, GetString("D0037F0047"))  '  Ž©“®
            .SetValue(113, GetString("D0037F0048"))  '    G‰KŽÒ
            .SetValue(114, GetString("D0037F0049"))  '      “Œü‚«
            .SetValue(115, GetString("D0037F0050"))  '        Šp‰„’—Ê
            .SetValue(116, GetString("D0037F0052"))  '        ’†ŠÔ’l
            ' Unit cells take the captions from the fields directly rather than localized strings.
            .SetValue(117, _kWUnit)  'kW
            'Etasc‚y, ‚u, ‚s</sup> (%)
            .SetValue(121, GetString("D0037F0046"))  'Šp‰„’—Ê
            .SetValue(122, GetString("D0037F0047"))  '  Ž©“®
            .SetValue(123, GetString("D0037F0048"))  '    G‰KŽÒ
            .SetValue(124, GetString("D0037F0049"))  '      “Œü‚«
            .SetValue(125, GetString("D0037F0053"))  'Etasc
            .SetValue(126, GetString("D0037F0055") & " " & scopA)  'Etasc‚`
            .SetValue(127, _perUnit)  '%
            .SetValue(128, GetString("D0037F0055") & " " & scopC)  'Etasc‚b
            .SetValue(129, _perUnit)  '%
            .SetValue(130, GetString("D0037F0055") & " " & scopW)  'Etasc‚v
            .SetValue(131, _perUnit)  '%
            'PdcA–‚‚v‚b (kW)
            .SetValue(141, GetString("D0037F0057"))  'PdcA‚o‚c‚b
            ' Captions for the cooling temperatures 35, 30, 25 and 20 come from getTjTempTitle,
            ' each followed by a label cell and a kW unit cell.
            .SetValue(142, getTjTempTitle(35))  'Tj = + 35 ‹C–Šò ‚©‚ç PdcA‚o‚d‚q‚c‚b
            .SetValue(143, GetString("D0037F0059"))  'e‚rd‚
            .SetValue(144, _kWUnit)  'kW
            .SetValue(145, getTjTempTitle(30))  'Tj = + 30 ‹C–Šò ‚©‚ç PdcA‚o‚d‚q‚c‚b
            .SetValue(146, GetString("D0037F0059"))  'e‚rd‚
            .SetValue(147, _kWUnit)  'kW
            .SetValue(148, getTjTempTitle(25))  'Tj = + 25 ‹C–Šò ‚©‚ç PdcA‚o‚d‚q‚c‚b
            .SetValue(149, GetString("D0037F0059"))  'e‚rd‚
            .SetValue(150, _kWUnit)  'kW
            .SetValue(151, getTjTempTitle(20))  'Tj = + 20 ‹C–Šò ‚©‚ç PdcA‚o‚d‚q‚c‚b
            .SetValue(152, GetString("D0037F0059"))  'e‚rd‚
            .SetValue(153, _kWUnit)  'kW
            'EERd‚b‚p‚q N/A (-)
            .SetValue(161, GetString("D0037F0060"))  'EERd‚b‚p‚q
            .SetValue(162, getTjTempTitle(35))  'Tj = + 35 ‹C–Šò ‚©‚ç EERd‚b‚p‚q
            .SetValue(163, GetString("D0037F0061"))  'd‚
            ' These value cells hold the "-" placeholder written here; setSheetDetail only writes
            ' keys from 1000 up, so it never overwrites them.
            .SetValue(164, _blankChar)  'd‚d d‚r‚® d‚d‚q‚h
            .SetValue(165, getTjTempTitle(30))  'Tj = + 30 ‹C–Šò ‚©‚ç EERd‚b‚p‚q
            .SetValue(166, GetString("D0037F0061"))  'd‚
            .SetValue(167, _blankChar)  'd‚d d‚r‚® d‚d‚q‚h
            .SetValue(168, getTjTempTitle(25))  'Tj = + 25 ‹C–Šò ‚©‚ç EERd‚b‚p‚q
            .SetValue(169, GetString("D0037F0061"))  'd‚
            .SetValue(170, _blankChar)  'd‚d d‚r‚® d‚d‚q‚h
            .SetValue(171, getTjTempTitle(20))  'Tj = + 20 ‹C–Šò ‚©‚ç EERd‚b‚p‚q
            .SetValue(172, GetString("D0037F0061"))  'd‚
            .SetValue(173, _blankChar)  'd‚d d‚r‚® d‚d‚q‚h
            '‰st“®ŠÔ—¦ N/A (-)
            .SetValue(181, GetString("D0037F0062"))  '‰st“®ŠÔ—¦
            .SetValue(182, GetString("D0037F0063"))  'Cdc
            .SetValue(183, _blankChar)  'CdcA‚b‚p‚q @ N/A

            'ó’”‚
            'ó’”’—Ê
            .SetValue(200, GetString("D0037F0045"))  'ó’”’—Ê
            .SetValue(211, GetString("D0037F0046"))  'Šp‰„’—Ê
            .SetValue(212, GetString("D0037F0047"))  '  Ž©“®
            .SetValue(213, GetString("D0037F0048"))  '    G‰KŽÒ
            .SetValue(214, GetString("D0037F0049"))  '      “Œü‚«
            .SetValue(215, GetString("D0037F0051"))  '        ’†ŠÔ’l
            .SetValue(216, GetString("D0037F0098"))  '        ”÷”­’—Ê
            .SetValue(217, _kWUnit)  'kW
            'Etash‚y, ‚u, ‚s</sup>(%)
            .SetValue(221, GetString("D0037F0046"))  'Šp‰„’—Ê
            .SetValue(222, GetString("D0037F0047"))  '  Ž©“®
            .SetValue(223, GetString("D0037F0048"))  '    G‰KŽÒ
            .SetValue(224, GetString("D0037F0049"))  '      “Œü‚«
            .SetValue(225, GetString("D0037F0054"))  'Etash
            .SetValue(226, GetString("D0037F0056") & " " & scopA)  'Etash‚`
            .SetValue(227, _perUnit)  '%
            .SetValue(228, GetString("D0037F0056") & " " & scopC)  'Etash‚b
            .SetValue(229, _perUnit)  '%
            .SetValue(230, GetString("D0037F0056") & " " & scopW)  'Etash‚v
            .SetValue(231, _perUnit)  '%
            'PdhA –‚‘"cA –‚‚h‚b (N/A)
            .SetValue(241, GetString("D0037F0064"))  'PdhA –‚‘"cA –‚‚h‚b
            ' Heating captions for -7, 2, 7 and 12 come first, then two fixed labels and a
            ' combined caption built by the two-temperature overload.
            .SetValue(242, getTjTempTitle(-7))  'Tj = -7 ‹C–Šò ‚©‚ç PdhA –‚‘"cA –‚‚h‚b
            .SetValue(243, GetString("D0037F0065"))  'e‚đ‚c‚g
            .SetValue(244, _kWUnit)  'kW
            .SetValue(245, getTjTempTitle(2))  'Tj = +2 ‹C–Šò ‚©‚ç PdhA –‚‘"cA –‚‚h‚b
            .SetValue(246, GetString("D0037F0065"))  'e‚đ‚c‚g
            .SetValue(247, _kWUnit)  'kW
            .SetValue(248, getTjTempTitle(7))  'Tj = +7 ‹C–Šò ‚©‚ç PdhA –‚‘"cA –‚‚h‚b
            .SetValue(249, GetString("D0037F0065"))  'e‚đ‚c‚g
            .SetValue(250, _kWUnit)  'kW
            .SetValue(251, getTjTempTitle(12))  'Tj = +12 ‹C–Šò ‚©‚ç PdhA –‚‘"cA –‚‚h‚b
            .SetValue(252, GetString("D0037F0065"))  'e‚đ‚c‚g
            .SetValue(253, _kWUnit)  'kW
            .SetValue(254, GetString("D0037F0066"))  'A A A A –‚‘"cA –‚‚h‚b (N/A)
            .SetValue(255, GetString("D0037F0065"))  'e‚đ‚c‚g
            .SetValue(256, _kWUnit)  'kW
            .SetValue(257, GetString("D0037F0067"))  'A A A A –‚‘"cA –‚‚h‚b (N/A)
            .SetValue(258, GetString("D0037F0065"))  'e‚đ‚c‚g
            .SetValue(259, _kWUnit)  'kW
            .SetValue(260, getTjTempTitle(-15, -20))  'Tj = -15 AA A T = -20 T ‹C–Šò ‚©‚ç PdhA –‚‘"cA –‚‚h‚b (N/A)
            .SetValue(261, GetString("D0037F0065"))  'e‚đ‚c‚g
            .SetValue(262, _kWUnit)  'kW
            .SetValue(263, GetString("D0037F0069"))  'dòÅ›cA–‚‚‚‚‚‚‚‚‚‚‚‚‚‚Fuo—p (Tj)
            .SetValue(264, GetString("D0037F0070"))  'e‚đ‚c‚g
            .SetValue(265, _tempUnit)
            'AdhA–‚Å‚b‚n‚pA –‚‘"cA –‚‚h‚b N/A (-)
            .SetValue(271, GetString("D0037F0060"))  'A dhA–‚Å‚b‚n‚pA –‚‘"cA –‚‚h‚b
            .SetValue(272, getTjTempTitle(-7))  'Tj = -7 ‹C–Šò ‚©‚ç AdhA–‚Å‚b‚n‚pA –‚‘"cA –‚‚h‚b
            .SetValue(273, GetString("D0037F0071"))  'd‚
            .SetValue(274, _blankChar)  'd‚d d‚r‚® d‚d‚q‚h
            .SetValue(275, getTjTempTitle(2))  'Tj = 2 ‹C–Šò ‚©‚ç AdhA–‚Å‚b‚n‚pA –‚‘"cA –‚‚h‚b
            .SetValue(276, GetString("D0037F0071"))  'd‚
            .SetValue(277, _blankChar)  'd‚d d‚r‚® d‚d‚q‚h
            .SetValue(278, getTjTempTitle(7))  'Tj = +7 ‹C–Šò ‚©‚ç AdhA–‚Å‚b‚n‚pA –‚‘"cA –‚‚h‚b
            .SetValue(279, GetString("D0037F0071"))  'd‚
            .SetValue(280, _blankChar)  'd‚d d‚r‚® d‚d‚q‚h
            .SetValue(281, getTjTempTitle(12))  'Tj = +12 ‹C–Šò ‚©‚ç AdhA–‚Å‚b‚n‚pA –‚‘"cA –‚‚h‚b
            .SetValue(282, GetString("D0037F0071"))  'd‚
            .SetValue(283, _blankChar)  'd‚d d‚r‚® d‚d‚q‚h
            .SetValue(284, GetString("D0037F0066"))  'A A A Ad‚đA –‚‘"cA –‚‚h‚b N/A (-)
            .SetValue(285, GetString("D0037F0071"))  'd‚
            .SetValue(286, _blankChar)  'd‚d d‚r‚® d‚d‚q‚h
            .SetValue(287, GetString("D0037F0067"))  'A A A Ad‚đA –‚‘"cA –‚‚h‚b N/A (-)
            .SetValue(288, GetString("D0037F0071"))  'd‚
            .SetValue(289, _blankChar)  'd‚d d‚r‚® d‚d‚q‚h
            .SetValue(290, getTjTempTitle(-15, -20))  'A A A AA A T = -20 T ‹C–Šò ‚©‚ç AdhA–‚Å‚b‚n‚pA –‚‘"cA –‚‚h‚b (N/A)
            .SetValue(291, GetString("D0037F0071"))  'd‚
            .SetValue(292, _blankChar)  'd‚d d‚r‚® d‚d‚q‚h
            .SetValue(293, GetString("D0037F0072"))  'Cdh
            .SetValue(294, GetString("D0037F0073"))  'CdcA‚b‚p‚q @ N/A
            .SetValue(295, _tempUnit)
            'dòÅ›c‚o‚›PTUA dòÅ›I
            .SetValue(301, GetString("D0037F0062"))  '‰st“®ŠÔ—¦
            .SetValue(302, GetString("D0037F0063"))  'Cdc
            .SetValue(303, _blankChar)  'CdcA‚b‚p‚q @ N/A

            'ˆÄ’č‰^“®
            .SetValue(400, GetString("D0037F0074"))  'ˆÄ’č‰^“®
            .SetValue(411, GetString("D0037F0075"))  'PTOï
            .SetValue(412, GetString("D0037F0076"))  '(Poff^Œv‘"¸‘ˆÄ)
            .SetValue(413, _kWUnit)  'kW
            .SetValue(414, GetString("D0037F0077"))  'PTO
            .SetValue(415, GetString("D0037F0078"))  '(Pto^Œv‘"¸‘ˆÄj
            .SetValue(416, _kWUnit)  'kW
            .SetValue(417, GetString("D0037F0079"))  'PCK ï
            .SetValue(418, GetString("D0037F0080"))  '(·Œ“Š)
            .SetValue(419, _kWUnit)  'kW
            .SetValue(420, GetString("D0037F0081"))  'PCK ï
            .SetValue(421, GetString("D0037F0080"))  '(·Œ“Š)
            .SetValue(422, _kWUnit)  'kW
            .SetValue(423, GetString("D0037F0082"))  'PSB (Psb)
            .SetValue(424, GetString("D0037F0083"))  'QHÐ‰ñˆÍÁÔÁC(‹‹‰ýÁˆÍÁout)
            .SetValue(425, GetString("D0037F0084"))  '‰^“®Á“p‰Á‘Ì
            .SetValue(426, _kWUnit)  'kW
            'Á“p‰Á‘Ì
            .SetValue(500, GetString("D0037F0085"))  'Á“p‰Á‘Ì
            .SetValue(511, GetString("D0037F0086"))  '’lƒÂƒZƒOƒEƒFƒC

            'Á”}'‰ðW
            .SetValue(521, GetString("D0037F0087"))  'Á‚‚p‚‚U
            .SetValue(522, GetString("D0037F0089"))  'Lp‚b@‚c‚d‚v‚h‚d‚h-@‚p‚h‚i‚l@‚d‚™‚‚‚c@@IrH
            .SetValue(523, _dbUnit)  'dB
            .SetValue(531, GetString("D0037F0090"))  'Œ‡‹@'‰ðL n ²ËOCW SS†ó‚h‚d‚c
            .SetValue(532, _blankChar)  'Œ‡‹@'‰ðL n ²ËOCW SS†ó‚h‚d‚c
            .SetValue(533, _m3hUnit)  'm3/h

            '@@ó’—~’—Ê
            '@@‰^“®ZnkWŠÂ‹«Zn‚P.‚O•xXVffl  S
            Dim ouCnt As Integer = TubingSystem.OutdoorUnits.Count

            ' With one outdoor unit nothing is copied. For each extra unit i, from 1 to ouCnt - 1,
            ' the row holding key 521 is copied to offset i + 1 below it, so three units give
            ' copies at offsets 2 and 3. Each copy gets a new label in its 521 and 531 cells and
            ' an empty 532 cell.
            If ouCnt > 1 Then
                '@@‚΂ç‚‚˜A‚Y‚k
                Dim srcRow As Integer = .GetRow(521)

                '@@”÷”­‰¹
                For i As Integer = 1 To ouCnt - 1
                    ' Offset 1 is never used by a copy; the second unit starts at offset 2, and
                    ' setSheetDetail uses the same numbering when writing each unit's values.
                    _offsetRow = i + 1 'Œ³s‚©‚ç‚Ì‹——£
                    '2s–Ú
                    CopyRow(exSheet, srcRow, 1, srcRow + _offsetRow)

                    .SetValue(521, _offsetRow, 0, GetString("D0037F0088"))
                    .SetValue(531, _offsetRow, 0, GetString("D0037F0088"))
                    .SetValue(532, _offsetRow, 0, String.Empty)
                Next
                ' Reset so that the following writes start again from the template rows.
                _offsetRow = 0
            End If


            '@@“Á‹LŽ–€@‹oˆÄ·(dB®dA¯)
            _offsetRow = ouCnt - 1

            '@-----------------------------------------------------------------
            '@NitrogenOxides
            '@WaterFlowrate 
            '@FuelInputGCV 
            '@ContactDetails 
            '@-----------------------------------------------------------------
            '@@“Á‹LŽ–€Œ‹@‹Y‚ÑŠÂ‹«Šì‚…²ó‚ÆŠÂ‹«
            .SetValue(541, _offsetRow, 0, GetString("D0037F0091"))  'Ì—lsÌŒÂ‹«Æğ‚â
            ' Like 541 just above, this block is shifted by ouCnt - 1, which is 2 for three
            ' outdoor units and 0 for one. setSheetDetail ends with the same offset, so the values
            ' keyed 1541 to 1544 stay beside these labels.
            .SetValue(542, _offsetRow, 0, GetString("D0037F0092"))  'Œ‡‹@'‰ðL n ²ËOŽê
            .SetValue(543, _offsetRow, 0, GetString("D0037F0093"))  'CW SS†ó‚h‚d‚c
            .SetValue(544, _offsetRow, 0, GetString("D0037F0094"))  'ŒÂA ƒ¬ ’P
            .SetValue(545, _offsetRow, 0, _blankChar)
            .SetValue(546, _offsetRow, 0, _m3hUnit)  'm3/h
            .SetValue(547, _offsetRow, 0, GetString("D0037F0095"))  'A A A AA A A ²ËOŽêl ²ËOŒ‹@´ŽÒ Ž¾
            .SetValue(548, _offsetRow, 0, GetString("D0037F0096"))  '‹@j ÍŠ€®È»â k ŠÂ‹«Ž¾
            .SetValue(549, _offsetRow, 0, GetString("D0037F0097"))
            ' Reset after the shifted block so that no later write inherits the shift.
            _offsetRow = 0

            ' The extra label in cell 10001 is written only when the program runs in simple mode
            ' and the output is Excel.
            If RootConstants.IsSimpleMode AndAlso _
                ProcessingMode = OutputMode.Excel Then
                .SetValue(TitleCkey.Title10001, GetString("D0059F0022"))       '‘È—ª•\Ž¦
            End If

        End With
    End Sub

    ''' <summary>
    ''' Writes the value cells. _exSheet and _offsetRow are set first because every setValue
    ''' overload writes through them. The outdoor-unit loop is the only part that moves _offsetRow
    ''' before the final block.
    ''' </summary>
    Private Sub setSheetDetail(ByVal exSheet As ExSheet)
        ' The system's outdoor master supplies the model name and the rated cooling and heating
        ' capacities. All other values except the per-unit sound power and airflow come from
        ' _sEER_SCOP_Data.
        Dim ouMaster As FixedOutdoorUnit = TubingSystem.GetSystemOuMaster()

        ' Title and system name go straight to the sheet, bypassing the placeholder handling in
        ' setValue.
        exSheet.SetValue(Ckey.Title, TitleName)
        exSheet.SetValue(Ckey.System, TubingSystem.SystemName)

        _exSheet = exSheet
        _offsetRow = 0
        '•Ï”Ý’è
        setValue(Ckey.Model, TubingSystem.SystemName)
        setValue(Ckey.ModelName, ouMaster.ModelName)
        setValue(Ckey.OuHeatExchanger, _sEER_SCOP_Data.OuHeatExchanger)
        setValue(Ckey.IuHeatExchanger, _sEER_SCOP_Data.IuHeatExchanger)
        setValue(Ckey.Type, _sEER_SCOP_Data.type)
        setValue(Ckey.CompDriver, _sEER_SCOP_Data.CompDriver)

        If _majorityType Is Nothing Then
            setValue(Ckey.SystemType, String.Empty)
        Else
            setValue(Ckey.SystemType, _majorityType.TypeName)
        End If


        ' The season cell gets fixed English text rather than a localized string. SEER and SCOP
        ' pass "" as the placeholder, so a zero or missing value leaves those cells empty instead
        ' of showing "-". A mode outside the three cases leaves all three cells unwritten.
        Select Case TubingSystem.SEERMode
            Case GlobalModule.SEERModes.Average
                setValue(Ckey.Season, "Average")
                setValue(Ckey.SEER, _sEER_SCOP_Data.SEER_A, "")
                setValue(Ckey.SCOP, _sEER_SCOP_Data.SCOP_A, "")
            Case GlobalModule.SEERModes.Cold
                setValue(Ckey.Season, "Cold")
                setValue(Ckey.SEER, _sEER_SCOP_Data.SEER_C, "")
                setValue(Ckey.SCOP, _sEER_SCOP_Data.SCOP_C, "")
            Case GlobalModule.SEERModes.Warm
                setValue(Ckey.Season, "Warm")
                setValue(Ckey.SEER, _sEER_SCOP_Data.SEER_H, "")
                setValue(Ckey.SCOP, _sEER_SCOP_Data.SCOP_W, "")
        End Select

        '1111	Šp‰„’—Ê		‰^“®ZnkWŠÂ‹«Zn‚P.‚O•xXVL 2674 AA A A
        setValue(Ckey.RatedCoolingCapacity, ouMaster.CoolCapacity)
        setValue(Ckey.Etasc_A, _sEER_SCOP_Data.Etasc_A)
        setValue(Ckey.Etasc_C, _sEER_SCOP_Data.Etasc_C)
        setValue(Ckey.Etasc_W, _sEER_SCOP_Data.Etasc_W)
        setValue(Ckey.Pdc_35, _sEER_SCOP_Data.Pdc_35)
        setValue(Ckey.Pdc_30, _sEER_SCOP_Data.Pdc_30)
        setValue(Ckey.Pdc_25, _sEER_SCOP_Data.Pdc_25)
        setValue(Ckey.Pdc_20, _sEER_SCOP_Data.Pdc_20)
        setValue(Ckey.EERd_35, _sEER_SCOP_Data.EERd_35)
        setValue(Ckey.EERd_30, _sEER_SCOP_Data.EERd_30)
        setValue(Ckey.EERd_25, _sEER_SCOP_Data.EERd_25)
        setValue(Ckey.EERd_20, _sEER_SCOP_Data.EERd_20)
        setValue(Ckey.CdC_Cool, _sEER_SCOP_Data.CdC_Cool)

        '1211	Šp‰„’—Ê		‰^“®ZnkWŠÂ‹«Zn‚P.‚O•xXVL 2674 AA A
        setValue(Ckey.RatedHeatingCapacity, ouMaster.HeatCapacity(False))
        setValue(Ckey.etash_A, _sEER_SCOP_Data.Etash_A)
        setValue(Ckey.etash_C, _sEER_SCOP_Data.Etash_C)
        setValue(Ckey.etash_W, _sEER_SCOP_Data.Etash_W)
        setValue(Ckey.Pdh_Minus7, _sEER_SCOP_Data.Pdh_Minus7)
        setValue(Ckey.Pdh_2, _sEER_SCOP_Data.Pdh_2)
        setValue(Ckey.Pdh_7, _sEER_SCOP_Data.Pdh_7)
        setValue(Ckey.Pdh_12, _sEER_SCOP_Data.Pdh_12)
        setValue(Ckey.Pdh_biv, _sEER_SCOP_Data.Pdh_biv)
        setValue(Ckey.Pdh_OL, _sEER_SCOP_Data.Pdh_OL)
        setValue(Ckey.PdhMinus15, _sEER_SCOP_Data.PdhMinus15)
        setValue(Ckey.Tbiv, _sEER_SCOP_Data.Tbiv)
        setValue(Ckey.COPd_Minus7, _sEER_SCOP_Data.COPd_Minus7)
        setValue(Ckey.COPd_2, _sEER_SCOP_Data.COPd_2)
        setValue(Ckey.COPd_7, _sEER_SCOP_Data.COPd_7)
        setValue(Ckey.COPd_12, _sEER_SCOP_Data.COPd_12)
        setValue(Ckey.COPd_biv, _sEER_SCOP_Data.COPd_biv)
        setValue(Ckey.COPd_OL, _sEER_SCOP_Data.COPd_OL)
        setValue(Ckey.COPd_Minus15, _sEER_SCOP_Data.COPd_Minus15)
        setValue(Ckey.Tol, _sEER_SCOP_Data.Tol)
        setValue(Ckey.Cdc_Heat, _sEER_SCOP_Data.Cdc_Heat)
        ' Operating-mode power figures and CapacityControl follow the same zero-to-"-" rule as the
        ' cooling and heating blocks.
        setValue(Ckey.Mode_off, _sEER_SCOP_Data.Mode_off)
        setValue(Ckey.Mode_thermo_off, _sEER_SCOP_Data.Mode_thermo_off)
        setValue(Ckey.Mode_crankcase, _sEER_SCOP_Data.Mode_crankcase)
        setValue(Ckey.BackupHeat, _sEER_SCOP_Data.BackupHeat)
        setValue(Ckey.EnergyInput, _sEER_SCOP_Data.EnergyInput)
        setValue(Ckey.Mode_standby, _sEER_SCOP_Data.Mode_standby)
        setValue(Ckey.CapacityControl, _sEER_SCOP_Data.CapacityControl)

        ' cnt starts at -1, so the first unit gets index 0 and writes at offset 0. Each later unit
        ' writes at its index plus 1, matching the rows copied in setSheetTitle; three units write
        ' at offsets 0, 2 and 3.
        Dim cnt As Integer = -1
        For Each ou As OutdoorUnit In TubingSystem.OutdoorUnits
            cnt += 1
            If cnt > 0 Then
                _offsetRow = cnt + 1
            End If
            ' A unit without a master writes neither sound power nor airflow, so those cells keep
            ' whatever the template or copied row holds.
            If ou.Master IsNot Nothing Then
                setValue(Ckey.SoundPowerLevel, ou.Master.SoundPowerH)
            End If
            ' Airflow comes from the first property record whose OutdoorUnitKey matches the unit's
            ' master key; when no record matches, the airflow cell is not written.
            Dim oup As FixedOutdoorUnitProperty2 = _
                FixedDatas.OutdoorUnitProperties2.Where(Function(item) ou.Master IsNot Nothing AndAlso item.OutdoorUnitKey = ou.Master.Key). _
                               FirstOrDefault
            If oup IsNot Nothing Then
                setValue(Ckey.AirflowRate, oup.AirVolume)
            End If
        Next

        ' After the loop, cnt equals the unit count minus one, the same shift setSheetTitle used
        ' for the 541 block; for example, three units give 2.
        _offsetRow = cnt

        setValue(Ckey.NitrogenOxides, _sEER_SCOP_Data.NitrogenOxides)
        setValue(Ckey.WaterFlowrate, _sEER_SCOP_Data.WaterFlowrate)
        setValue(Ckey.FuelInputGCV, _sEER_SCOP_Data.FuelInputGCV)
        setValue(Ckey.ContactDetails, _sEER_SCOP_Data.ContactDetails)
    End Sub

    ''' <summary>
    ''' Null is treated as zero, so missing and zero values both take the placeholder path of the
    ''' Decimal overload.
    ''' </summary>
    Private Sub setValue(ByVal cellKey As Integer, ByVal sourceValue As Decimal?, Optional ByVal blankChar As String = _blankChar)
        setValue(cellKey, If(sourceValue, 0D), blankChar)
    End Sub

    ''' <summary>
    ''' Non-zero numbers are written as numbers at the current _offsetRow. Zero is routed to the
    ''' string overload as an empty string, which writes blankChar instead: 0D with the default
    ''' gives "-", and with "" gives an empty cell.
    ''' </summary>
    Private Sub setValue(ByVal cellKey As Integer, ByVal sourceValue As Decimal, Optional ByVal blankChar As String = _blankChar)
        If sourceValue <> 0D Then
            _exSheet.SetValue(cellKey, _offsetRow, 0, sourceValue)
        Else
            setValue(cellKey, String.Empty, blankChar)
        End If
    End Sub

    ''' <summary>
    ''' Null, empty or whitespace-only text is replaced by blankChar before writing at the current
    ''' _offsetRow.
    ''' </summary>
    Private Sub setValue(ByVal cellKey As Integer, ByVal sourceValue As String, Optional ByVal blankChar As String = _blankChar)
        If _exSheet IsNot Nothing Then
            Dim str As String = If(String.IsNullOrWhiteSpace(sourceValue), _
                                 blankChar, sourceValue)
            _exSheet.SetValue(cellKey, _offsetRow, 0, str)
        End If
    End Sub

#End Region

#Region "CellKeys"
    ''' <summary>
    ''' Cell keys for the value cells written by setSheetDetail: header values use 1000 to 1024,
    ''' cooling 1111 to 1151, heating 1211 to 1251, mode power 1411 to 1416, and the rest 1511 to
    ''' 1544. For 1521, 1531 and 1541 to 1544, each key is 1000 above a label key that setSheetTitle
    ''' shifts by the same offset.
    ''' </summary>
    Private Enum Ckey
        Title = 1000
        System = 1001
        Model = 1011
        ModelName = 1012
        OuHeatExchanger = 1013
        IuHeatExchanger = 1014
        Type = 1015
        CompDriver = 1016
        SystemType = 1021
        Season = 1022
        SEER = 1023
        SCOP = 1024
        RatedCoolingCapacity = 1111
        Etasc_A = 1121
        Etasc_C = 1122
        Etasc_W = 1123
        Pdc_35 = 1131
        Pdc_30 = 1132
        Pdc_25 = 1133
        Pdc_20 = 1134
        EERd_35 = 1141
        EERd_30 = 1142
        EERd_25 = 1143
        EERd_20 = 1144
        CdC_Cool = 1151
        RatedHeatingCapacity = 1211
        etash_A = 1221
        etash_C = 1222
        etash_W = 1223
        Pdh_Minus7 = 1231
        Pdh_2 = 1232
        Pdh_7 = 1233
        Pdh_12 = 1234
        Pdh_biv = 1235
        Pdh_OL = 1236
        PdhMinus15 = 1237
        Tbiv = 1238
        COPd_Minus7 = 1241
        COPd_2 = 1242
        COPd_7 = 1243
        COPd_12 = 1244
        COPd_biv = 1245
        COPd_OL = 1246
        COPd_Minus15 = 1247
        Tol = 1248
        Cdc_Heat = 1251
        Mode_off = 1411
        Mode_thermo_off = 1412
        Mode_crankcase = 1413
        BackupHeat = 1414
        EnergyInput = 1415
        Mode_standby = 1416
        CapacityControl = 1511
        SoundPowerLevel = 1521
        AirflowRate = 1531
        NitrogenOxides = 1541
        WaterFlowrate = 1542
        FuelInputGCV = 1543
        ContactDetails = 1544
        CopyRow = 1600
    End Enum
    ''' <summary>
    ''' Label keys matching the literal numbers written in setSheetTitle; only Title10001 is
    ''' referenced by name there.
    ''' </summary>
    Private Enum TitleCkey
        Title011 = 11
        Title012 = 12
        Title013 = 13
        Title014 = 14
        Title015 = 15
        Title016 = 16
        Title021 = 21
        Title022 = 22
        Title023 = 23
        Title024 = 24
        Title100 = 100
        Title111 = 111
        Title112 = 112
        Title113 = 113
        Title114 = 114
        Title115 = 115
        Title116 = 116
        Title117 = 117
        Title121 = 121
        Title122 = 122
        Title123 = 123
        Title124 = 124
        Title125 = 125
        Title126 = 126
        Title127 = 127
        Title128 = 128
        Title129 = 129
        Title130 = 130
        Title131 = 131
        Title141 = 141
        Title142 = 142
        Title143 = 143
        Title144 = 144
        Title145 = 145
        Title146 = 146
        Title147 = 147
        Title148 = 148
        Title149 = 149
        Title150 = 150
        Title151 = 151
        Title152 = 152
        Title153 = 153
        Title161 = 161
        Title162 = 162
        Title163 = 163
        Title164 = 164
        Title165 = 165
        Title166 = 166
        Title167 = 167
        Title168 = 168
        Title169 = 169
        Title170 = 170
        Title171 = 171
        Title172 = 172
        Title173 = 173
        Title181 = 181
        Title182 = 182
        Title183 = 183
        Title200 = 200
        Title211 = 211
        Title212 = 212
        Title213 = 213
        Title214 = 214
        Title215 = 215
        Title216 = 216
        Title217 = 217
        Title221 = 221
        Title222 = 222
        Title223 = 223
        Title224 = 224
        Title225 = 225
        Title226 = 226
        Title227 = 227
        Title228 = 228
        Title229 = 229
        Title230 = 230
        Title231 = 231
        Title241 = 241
        Title242 = 242
        Title243 = 243
        Title244 = 244
        Title245 = 245
        Title246 = 246
        Title247 = 247
        Title248 = 248
        Title249 = 249
        Title250 = 250
        Title251 = 251
        Title252 = 252
        Title253 = 253
        Title254 = 254
        Title255 = 255
        Title256 = 256
        Title257 = 257
        Title258 = 258
        Title259 = 259
        Title260 = 260
        Title261 = 261
        Title262 = 262
        Title263 = 263
        Title264 = 264
        Title265 = 265
        Title271 = 271
        Title272 = 272
        Title273 = 273
        Title274 = 274
        Title275 = 275
        Title276 = 276
        Title277 = 277
        Title278 = 278
        Title279 = 279
        Title280 = 280
        Title281 = 281
        Title282 = 282
        Title283 = 283
        Title284 = 284
        Title285 = 285
        Title286 = 286
        Title287 = 287
        Title288 = 288
        Title289 = 289
        Title290 = 290
        Title291 = 291
        Title292 = 292
        Title293 = 293
        Title294 = 294
        Title295 = 295
        Title301 = 301
        Title302 = 302
        Title303 = 303
        Title400 = 400
        Title411 = 411
        Title412 = 412
        Title413 = 413
        Title414 = 414
        Title415 = 415
        Title416 = 416
        Title417 = 417
        Title418 = 418
        Title419 = 419
        Title420 = 420
        Title421 = 421
        Title422 = 422
        Title423 = 423
        Title424 = 424
        Title425 = 425
        Title426 = 426
        Title500 = 500
        Title511 = 511
        Title521 = 521
        Title522 = 522
        Title523 = 523
        Title531 = 531
        Title532 = 532
        Title533 = 533
        Title541 = 541
        Title542 = 542
        Title543 = 543
        Title544 = 544
        Title545 = 545
        Title546 = 546
        Title547 = 547
        Title548 = 548
        Title549 = 549

        ''' <summary>
        ''' Written only in simple mode with Excel output.
        ''' </summary>
        Title10001 = 10001      '‘È—ª•\Ž¦
    End Enum
#End Region

End Class
