' Fills a spreadsheet sheet with part-load data for one tubing system: a cooling table and a
' heating table, each giving capacity and input values at load steps from 100% down to 30%. Both
' public entry points go through updateExcelSheet, which validates the system, loads a
' PartLoadDispData into _values and then runs the section writers between InitializeSheet and
' FinalizeSheet. Mode sets the pass: in PageCnt mode only the row-reserving GetDetailOffsets calls
' run, and in Output mode cell values and borders are written too. GetPageCnt caches its result in
' PrePageCnt, so the layout pass is repeated only on request or after a failure.
Imports ExcelCreator6
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.FixedDatas.FixedDataHelpers

''' <summary>部分負荷試運転記録シート</summary>
Public Class ReportSheetOf_40
    Inherits ReportSheet

#Region "Constructor"

    ''' <summary>Constructor.</summary>
    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem, ByVal pageNumber As PageNumber)
        ' The base constructor receives the document and page number; the unit texts below are
        ' read from the document's unit setting once, so every cell on this sheet uses the same
        ' units.
        MyBase.New(document, pageNumber)
        Me._tempUnit = Me._document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Temperature, False)
        Me._capaUnit = Me._document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity, False)
        ' The system is added here, ahead of the lines below that read TubingSystem for the index
        ' and sheet names.
        Me._tsList.Add(ts)

        ' Template sheet and insertion point are chosen by numeric IDs; GetTitleName's return
        ' value is not kept here.
        Me.BaseSheetName = Me.GetSheetName(45) ' 部分負荷特性試験
        Me.GetTitleName(45, "")
        Me.InsertAfterSheetName = Me.GetSheetName(14) ' 運転記録データ
        Me.IndexName = Me.TubingSystem.DisplayText.Trim()
        ' SubIndexName and _sheetName combine the same two texts, one joined by a space and the
        ' other by an underscore.
        Me.SubIndexName = Me.TubingSystem.DisplayText.Trim() & " " & Me.GetString("D0122F0000").Trim()
        Me._sheetName = Me.TubingSystem.DisplayText.Trim() & "_" & Me.GetString("D0122F0000").Trim()
    End Sub

#End Region

#Region "Variables and Constants"

    ''' <summary>
    ''' Replaced on each updateExcelSheet run and read by every section writer; Nothing until the
    ''' first successful load.
    ''' </summary>
    Private _values As PartLoadDispData

    ''' <summary>
    ''' Suffix appended by getPerString to each load-step label.
    ''' </summary>
    Private Const _perUnit = "%"
    Private _tempUnit As String
    Private _capaUnit As String

    ''' <summary>
    ''' Page geometry handed to InitializeSheet: 62 rows per page, of which 5 are header rows.
    ''' </summary>
    Private Const _PageRowCnt As Integer = 62
    Private Const _HeadRowCnt As Integer = 5

#End Region

#Region "Functions"

    ''' <summary>
    ''' Output pass: every section writer both reserves rows and writes values; returns False when
    ''' the system or its data is unusable.
    ''' </summary>
    Public Overrides Function UpdateSheet(ByVal exSheet As ExSheet) As Boolean
        Me.Mode = Modes.Output
        Return Me.updateExcelSheet(exSheet)
    End Function


    ''' <summary>
    ''' Runs the layout in PageCnt mode only when forced or when no count is cached (-1). For
    ''' example, the first call with PrePageCnt = -1 lays out the sheet and stores PageCnt, say 2,
    ''' and the next call returns 2 without touching the sheet.
    ''' </summary>
    Public Overrides Function GetPageCnt(ByVal exSheet As ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer
        If isReacquire OrElse Me.PrePageCnt = -1 Then
            Me.Mode = Modes.PageCnt
            If Me.updateExcelSheet(exSheet) Then
                Me.PrePageCnt = Me.PageCnt
                Return Me.PrePageCnt
            Else
                ' On failure the cache goes back to -1 and 0 is returned, so a later call tries
                ' the layout again.
                Me.PrePageCnt = -1
                Return 0
            End If
        Else
            Return Me.PrePageCnt
        End If
    End Function

    Private Function updateExcelSheet(ByVal exSheet As ExSheet) As Boolean
        ' Every early exit here returns before InitializeSheet, so a rejected system leaves the
        ' sheet untouched.
        If Not Me.checkTS(Me.TubingSystem, True) Then Return False

        Dim ouMaster = Me.TubingSystem.GetSystemOuMaster()
        If ouMaster Is Nothing Then Return False
        _values = FixedDatas.PartLoadTable.GetPartLoadDispData(Me.TubingSystem, Me._document.UnitSetting)
        If _values Is Nothing Then Return False

        ' The sheet is built if either list has rows; the empty side then reserves no detail rows,
        ' and its footer count Math.Min(1, 0) = 0 reserves none either.
        If _values.CoolingList.Count = 0 AndAlso _values.HeatingList.Count = 0 Then
            Return False
        End If

        ' The writers below reserve rows through GetDetailOffsets, so they run only after this
        ' initialisation and before FinalizeSheet.
        Me.InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)

        setSheetTitle(exSheet)
        setSystemInfo(exSheet, ouMaster)

        setCoolingDetails(exSheet)
        setCoolingFooter(exSheet)

        setHeatingDetails(exSheet)
        setHeatingFooter(exSheet)

        Me.FinalizeSheet(exSheet)
        Return True
    End Function


    ''' <summary>シートのタイトル設定</summary>
    Private Sub setSheetTitle(exSheet As ExSheet)
        ' Writes nothing in the page-count pass; titles are filled only in the output pass.
        If Mode <> Modes.Output Then Exit Sub

        Dim outdoor1 = GetString("D0122F0001")
        Dim cool1 = GetString("D0122F0002")
        Dim cool2 = GetString("D0122F0003")
        ' Unit texts are wrapped in parentheses once and reused across every header block.
        Dim temp = "(" + _tempUnit + ")"
        Dim capaUnit = "(" + _capaUnit + ")"
        With exSheet

            .SetValue(TitleCkey.Title100, GetString("D0122F0004"))
            .SetValue(TitleCkey.Title101, GetString("D0122F0006"))
            .SetValue(TitleCkey.Title102, temp)
            .SetValue(TitleCkey.Title103, GetString("D0122F0009"))
            .SetValue(TitleCkey.Title104, capaUnit)
            Dim exp = String.Format("{0} {1}", GetString("D0122F0011"), capaUnit)
            .SetValue(TitleCkey.Title105, exp)

            ' Each five-cell block keyed 110 to 180 in steps of 10 labels one load step, from
            ' getPerString(100, 0) = "100%" down to "30%", with the same two caption texts and
            ' capacity unit repeated.
            .SetValue(TitleCkey.Title110, getPerString(100, 0))
            .SetValue(TitleCkey.Title111, cool1)
            .SetValue(TitleCkey.Title112, capaUnit)
            .SetValue(TitleCkey.Title113, cool2)
            .SetValue(TitleCkey.Title114, capaUnit)

            .SetValue(TitleCkey.Title120, getPerString(90, 0))
            .SetValue(TitleCkey.Title121, cool1)
            .SetValue(TitleCkey.Title122, capaUnit)
            .SetValue(TitleCkey.Title123, cool2)
            .SetValue(TitleCkey.Title124, capaUnit)

            .SetValue(TitleCkey.Title130, getPerString(80, 0))
            .SetValue(TitleCkey.Title131, cool1)
            .SetValue(TitleCkey.Title132, capaUnit)
            .SetValue(TitleCkey.Title133, cool2)
            .SetValue(TitleCkey.Title134, capaUnit)

            .SetValue(TitleCkey.Title140, getPerString(70, 0))
            .SetValue(TitleCkey.Title141, cool1)
            .SetValue(TitleCkey.Title142, capaUnit)
            .SetValue(TitleCkey.Title143, cool2)
            .SetValue(TitleCkey.Title144, capaUnit)

            .SetValue(TitleCkey.Title150, getPerString(60, 0))
            .SetValue(TitleCkey.Title151, cool1)
            .SetValue(TitleCkey.Title152, capaUnit)
            .SetValue(TitleCkey.Title153, cool2)
            .SetValue(TitleCkey.Title154, capaUnit)

            .SetValue(TitleCkey.Title160, getPerString(50, 0))
            .SetValue(TitleCkey.Title161, cool1)
            .SetValue(TitleCkey.Title162, capaUnit)
            .SetValue(TitleCkey.Title163, cool2)
            .SetValue(TitleCkey.Title164, capaUnit)

            .SetValue(TitleCkey.Title170, getPerString(40, 0))
            .SetValue(TitleCkey.Title171, cool1)
            .SetValue(TitleCkey.Title172, capaUnit)
            .SetValue(TitleCkey.Title173, cool2)
            .SetValue(TitleCkey.Title174, capaUnit)

            .SetValue(TitleCkey.Title180, getPerString(30, 0))
            .SetValue(TitleCkey.Title181, cool1)
            .SetValue(TitleCkey.Title182, capaUnit)
            .SetValue(TitleCkey.Title183, cool2)
            .SetValue(TitleCkey.Title184, capaUnit)

            .SetValue(TitleCkey.Title190, GetString("D0122F0012"))
            .SetValue(TitleCkey.Title191, GetString("D0122F0013"))

            '2-3----

            .SetValue(TitleCkey.Title200, GetString("D0122F0005"))
            .SetValue(TitleCkey.Title201, GetString("D0122F0006"))
            .SetValue(TitleCkey.Title202, GetString("D0122F0007"))
            .SetValue(TitleCkey.Title203, temp)
            .SetValue(TitleCkey.Title204, GetString("D0122F0008"))
            .SetValue(TitleCkey.Title205, temp)
            .SetValue(TitleCkey.Title206, GetString("D0122F0010"))
            .SetValue(TitleCkey.Title207, capaUnit)
            Dim exp2 = String.Format("{0} {1}", GetString("D0122F0011"), capaUnit)
            .SetValue(TitleCkey.Title208, exp2)

            ' Compared with the first table, each load-step block here has one extra cell, filled
            ' with the outdoor1 text.
            .SetValue(TitleCkey.Title210, getPerString(100, 0))
            .SetValue(TitleCkey.Title211, outdoor1)
            .SetValue(TitleCkey.Title212, cool1)
            .SetValue(TitleCkey.Title213, capaUnit)
            .SetValue(TitleCkey.Title214, cool2)
            .SetValue(TitleCkey.Title215, capaUnit)

            .SetValue(TitleCkey.Title220, getPerString(90, 0))
            .SetValue(TitleCkey.Title221, outdoor1)
            .SetValue(TitleCkey.Title222, cool1)
            .SetValue(TitleCkey.Title223, capaUnit)
            .SetValue(TitleCkey.Title224, cool2)
            .SetValue(TitleCkey.Title225, capaUnit)

            .SetValue(TitleCkey.Title230, getPerString(80, 0))
            .SetValue(TitleCkey.Title231, outdoor1)
            .SetValue(TitleCkey.Title232, cool1)
            .SetValue(TitleCkey.Title233, capaUnit)
            .SetValue(TitleCkey.Title234, cool2)
            .SetValue(TitleCkey.Title235, capaUnit)

            .SetValue(TitleCkey.Title240, getPerString(70, 0))
            .SetValue(TitleCkey.Title241, outdoor1)
            .SetValue(TitleCkey.Title242, cool1)
            .SetValue(TitleCkey.Title243, capaUnit)
            .SetValue(TitleCkey.Title244, cool2)
            .SetValue(TitleCkey.Title245, capaUnit)

            .SetValue(TitleCkey.Title250, getPerString(60, 0))
            .SetValue(TitleCkey.Title251, outdoor1)
            .SetValue(TitleCkey.Title252, cool1)
            .SetValue(TitleCkey.Title253, capaUnit)
            .SetValue(TitleCkey.Title254, cool2)
            .SetValue(TitleCkey.Title255, capaUnit)

            .SetValue(TitleCkey.Title260, getPerString(50, 0))
            .SetValue(TitleCkey.Title261, outdoor1)
            .SetValue(TitleCkey.Title262, cool1)
            .SetValue(TitleCkey.Title263, capaUnit)
            .SetValue(TitleCkey.Title264, cool2)
            .SetValue(TitleCkey.Title265, capaUnit)

            .SetValue(TitleCkey.Title270, getPerString(40, 0))
            .SetValue(TitleCkey.Title271, outdoor1)
            .SetValue(TitleCkey.Title272, cool1)
            .SetValue(TitleCkey.Title273, capaUnit)
            .SetValue(TitleCkey.Title274, cool2)
            .SetValue(TitleCkey.Title275, capaUnit)

            .SetValue(TitleCkey.Title280, getPerString(30, 0))
            .SetValue(TitleCkey.Title281, outdoor1)
            .SetValue(TitleCkey.Title282, cool1)
            .SetValue(TitleCkey.Title283, capaUnit)
            .SetValue(TitleCkey.Title284, cool2)
            .SetValue(TitleCkey.Title285, capaUnit)

            .SetValue(TitleCkey.Title290, GetString("D0122F0012"))
            .SetValue(TitleCkey.Title291, GetString("D0122F0013"))

            ' The copy-forbidden flag cell is written only when simple mode is on and the output
            ' target is Excel.
            If (RootConstants.IsSimpleMode AndAlso Me.ProcessingMode = OutputMode.Excel) Then
                .SetValue(TitleCkey.Title10001, GetString("D0059F0022")) ' Forbidden to copy all contents of the Sheet
            End If
        End With
    End Sub

    ''' <summary>システム情報の設定</summary>
    Private Sub setSystemInfo(exSheet As ExSheet, ouMaster As FixedOutdoorUnit)
        ' Title, model text and the two explanation lines are output-only values.
        If Mode <> Modes.Output Then Exit Sub

        With exSheet
            .SetValue(Ckey.Title, Me.TitleName)
            .SetValue(Ckey.OuModel, Me._values.ModelCapacityText)
            ' The resource text is used as a format string filled with the cooling indoor DB and
            ' WB texts; the heating line below takes only the DB text.
            Dim caption = String.Format(GetString("D0122F0014"), _values.CoolIDBText, _values.CoolIWBText)
            .SetValue(Ckey.CoolExplainIU, caption)
            Dim caption2 = String.Format(GetString("D0122F0015"), _values.HeatIDBText)
            .SetValue(Ckey.HeatExplainIU, caption2)
        End With
    End Sub

    ''' <summary>明細部分の設定（冷房）</summary>
    Private Sub setCoolingDetails(exSheet As ExSheet)

        ' Called before the mode check so both passes reserve one slot per cooling item; each
        ' returned offset is added to the row of Ckey.CoolDB and is also passed to SetValue as the
        ' row offset.
        Dim detailOffsets = Me.GetDetailOffsets(exSheet, _values.CoolingList.Count, 1, 5, Ckey.CoolDB, 1)

        If Mode <> Modes.Output Then Exit Sub

        Dim ix As Integer = 0

        Dim zeroC As Integer = 0
        ' Borders span from column 0 to the last page column of the sheet.
        Dim maxC As Integer = exSheet.PageCols - 1
        Dim zeroR = exSheet.GetRow(Ckey.CoolDB)

        For Each item In _values.CoolingList
            ' The cooling temperature text gets the unit appended; the heating DB text below is
            ' written without one.
            Dim temp = item.GetText(1) + " " + _tempUnit
            exSheet.SetValue(Ckey.CoolDB, detailOffsets(ix), 0, temp)
            ' GetText(2) fills both the full-capacity cell and the 100% TC cell. Indices 2 to 9
            ' give the TC values for 100% down to 30%, and 10 to 17 give the PI values for the
            ' same steps.
            exSheet.SetValue(Ckey.CoolFullCapa, detailOffsets(ix), 0, item.GetText(2))

            exSheet.SetValue(Ckey.CoolTC100, detailOffsets(ix), 0, item.GetText(2))
            exSheet.SetValue(Ckey.CoolPI100, detailOffsets(ix), 0, item.GetText(10))

            exSheet.SetValue(Ckey.CoolTC090, detailOffsets(ix), 0, item.GetText(3))
            exSheet.SetValue(Ckey.CoolPI090, detailOffsets(ix), 0, item.GetText(11))

            exSheet.SetValue(Ckey.CoolTC080, detailOffsets(ix), 0, item.GetText(4))
            exSheet.SetValue(Ckey.CoolPI080, detailOffsets(ix), 0, item.GetText(12))

            exSheet.SetValue(Ckey.CoolTC070, detailOffsets(ix), 0, item.GetText(5))
            exSheet.SetValue(Ckey.CoolPI070, detailOffsets(ix), 0, item.GetText(13))

            exSheet.SetValue(Ckey.CoolTC060, detailOffsets(ix), 0, item.GetText(6))
            exSheet.SetValue(Ckey.CoolPI060, detailOffsets(ix), 0, item.GetText(14))

            exSheet.SetValue(Ckey.CoolTC050, detailOffsets(ix), 0, item.GetText(7))
            exSheet.SetValue(Ckey.CoolPI050, detailOffsets(ix), 0, item.GetText(15))

            exSheet.SetValue(Ckey.CoolTC040, detailOffsets(ix), 0, item.GetText(8))
            exSheet.SetValue(Ckey.CoolPI040, detailOffsets(ix), 0, item.GetText(16))

            exSheet.SetValue(Ckey.CoolTC030, detailOffsets(ix), 0, item.GetText(9))
            exSheet.SetValue(Ckey.CoolPI030, detailOffsets(ix), 0, item.GetText(17))

            ' Thin borders separate the item rows: a top line from the second row on and a bottom
            ' line on all rows except the last. With 3 items, row 0 gets a bottom line, row 1 gets
            ' both, and row 2 gets a top line, so the outer edges keep the template's borders.
            Dim attr = exSheet.XlBook.Pos(zeroC, zeroR + detailOffsets(ix), maxC, zeroR + detailOffsets(ix)).Attr
            If ix > 0 Then
                attr.LineTop(xlBorderStyle.xlLineThin, Color.Black)
            End If
            If ix < detailOffsets.Count - 1 Then
                attr.LineBottom(xlBorderStyle.xlLineThin, Color.Black)
            End If

            ix += 1
        Next

    End Sub


    ''' <summary>明細下部の設定（冷房）</summary>
    Private Sub setCoolingFooter(exSheet As ExSheet)
        ' Reserves the cooling explanation rows only when cooling has data: Math.Min(1, count)
        ' yields 1 for any non-empty list and 0 for an empty one.
        Me.GetDetailOffsets(exSheet, Math.Min(1, _values.CoolingList.Count), 1, 3, Ckey.CoolExplainIU, 1)
    End Sub


    ''' <summary>明細部分の設定（暖房）</summary>
    Private Sub setHeatingDetails(exSheet As ExSheet)

        ' Same reservation as the cooling section, keyed on Ckey.HeatDB, with 6 in place of 5 as
        ' the fourth argument.
        Dim detailOffsets = Me.GetDetailOffsets(exSheet, _values.HeatingList.Count, 1, 6, Ckey.HeatDB, 1)

        If Mode <> Modes.Output Then Exit Sub

        Dim ix As Integer = 0

        Dim zeroC As Integer = 0
        Dim maxC As Integer = exSheet.PageCols - 1
        Dim zeroR = exSheet.GetRow(Ckey.HeatDB)


        For Each item In _values.HeatingList
            ' Heating writes a WB cell from GetText(0) and a DB cell from GetText(1); the cooling
            ' section writes no WB cell.
            exSheet.SetValue(Ckey.HeatDB, detailOffsets(ix), 0, item.GetText(1))
            exSheet.SetValue(Ckey.HeatWB, detailOffsets(ix), 0, item.GetText(0))
            exSheet.SetValue(Ckey.HeatFullCapa, detailOffsets(ix), 0, item.GetText(2))

            exSheet.SetValue(Ckey.HeatTC100, detailOffsets(ix), 0, item.GetText(2))
            exSheet.SetValue(Ckey.HeatPI100, detailOffsets(ix), 0, item.GetText(10))

            exSheet.SetValue(Ckey.HeatTC090, detailOffsets(ix), 0, item.GetText(3))
            exSheet.SetValue(Ckey.HeatPI090, detailOffsets(ix), 0, item.GetText(11))

            exSheet.SetValue(Ckey.HeatTC080, detailOffsets(ix), 0, item.GetText(4))
            exSheet.SetValue(Ckey.HeatPI080, detailOffsets(ix), 0, item.GetText(12))

            exSheet.SetValue(Ckey.HeatTC070, detailOffsets(ix), 0, item.GetText(5))
            exSheet.SetValue(Ckey.HeatPI070, detailOffsets(ix), 0, item.GetText(13))

            exSheet.SetValue(Ckey.HeatTC060, detailOffsets(ix), 0, item.GetText(6))
            exSheet.SetValue(Ckey.HeatPI060, detailOffsets(ix), 0, item.GetText(14))

            exSheet.SetValue(Ckey.HeatTC050, detailOffsets(ix), 0, item.GetText(7))
            exSheet.SetValue(Ckey.HeatPI050, detailOffsets(ix), 0, item.GetText(15))

            exSheet.SetValue(Ckey.HeatTC040, detailOffsets(ix), 0, item.GetText(8))
            exSheet.SetValue(Ckey.HeatPI040, detailOffsets(ix), 0, item.GetText(16))

            exSheet.SetValue(Ckey.HeatTC030, detailOffsets(ix), 0, item.GetText(9))
            exSheet.SetValue(Ckey.HeatPI030, detailOffsets(ix), 0, item.GetText(17))

            ' Same border rule as the cooling rows, measured from the row of Ckey.HeatDB.
            Dim attr = exSheet.XlBook.Pos(zeroC, zeroR + detailOffsets(ix), maxC, zeroR + detailOffsets(ix)).Attr
            If ix > 0 Then
                attr.LineTop(xlBorderStyle.xlLineThin, Color.Black)
            End If
            If ix < detailOffsets.Count - 1 Then
                attr.LineBottom(xlBorderStyle.xlLineThin, Color.Black)
            End If

            ix += 1
        Next

    End Sub


    ''' <summary>明細下部の設定（暖房）</summary>
    Private Sub setHeatingFooter(exSheet As ExSheet)
        ' Same 1-or-0 reservation as the cooling footer, but with 1 as the fourth argument where
        ' the cooling footer passes 3.
        Me.GetDetailOffsets(exSheet, Math.Min(1, _values.HeatingList.Count), 1, 1, Ckey.HeatExplainIU, 1)
    End Sub


    ''' <summary>パーセント文字列を取得する</summary>
    Private Function getPerString(ByVal value As Decimal, Optional ByVal deci As Integer = 0) As String
        ' "#0" always keeps at least one integer digit. A positive deci appends that many fixed
        ' decimals, so 90 with deci 2 becomes "90.00%". Every caller here passes 0, giving "90%".
        Dim strFormat = "#0"
        If deci > 0 Then
            strFormat &= "." & New String("0"c, deci)
        End If
        Return value.ToString(strFormat) + _perUnit
    End Function


#End Region

#Region "Enumurations"


    ''' <summary>タイトルセルキー</summary>
    Private Enum TitleCkey
        ''' <summary>
        ''' Keys of the fixed header cells. In each block the tens digit picks the load step (10 for
        ''' 100% through 80 for 30%, with 90 for the closing captions) and the units digit picks the
        ''' cell within the block.
        ''' </summary>
        Title100 = 100
        Title101 = 101
        Title102 = 102
        Title103 = 103
        Title104 = 104
        Title105 = 105
        Title110 = 110
        Title111 = 111
        Title112 = 112
        Title113 = 113
        Title114 = 114
        Title120 = 120
        Title121 = 121
        Title122 = 122
        Title123 = 123
        Title124 = 124
        Title130 = 130
        Title131 = 131
        Title132 = 132
        Title133 = 133
        Title134 = 134
        Title140 = 140
        Title141 = 141
        Title142 = 142
        Title143 = 143
        Title144 = 144
        Title150 = 150
        Title151 = 151
        Title152 = 152
        Title153 = 153
        Title154 = 154
        Title160 = 160
        Title161 = 161
        Title162 = 162
        Title163 = 163
        Title164 = 164
        Title170 = 170
        Title171 = 171
        Title172 = 172
        Title173 = 173
        Title174 = 174
        Title180 = 180
        Title181 = 181
        Title182 = 182
        Title183 = 183
        Title184 = 184
        Title190 = 190
        Title191 = 191
        '2-3----
        Title200 = 200
        Title201 = 201
        Title202 = 202
        Title203 = 203
        Title204 = 204
        Title205 = 205
        Title206 = 206
        Title207 = 207
        Title208 = 208
        Title210 = 210
        Title211 = 211
        Title212 = 212
        Title213 = 213
        Title214 = 214
        Title215 = 215
        Title220 = 220
        Title221 = 221
        Title222 = 222
        Title223 = 223
        Title224 = 224
        Title225 = 225
        Title230 = 230
        Title231 = 231
        Title232 = 232
        Title233 = 233
        Title234 = 234
        Title235 = 235
        Title240 = 240
        Title241 = 241
        Title242 = 242
        Title243 = 243
        Title244 = 244
        Title245 = 245
        Title250 = 250
        Title251 = 251
        Title252 = 252
        Title253 = 253
        Title254 = 254
        Title255 = 255
        Title260 = 260
        Title261 = 261
        Title262 = 262
        Title263 = 263
        Title264 = 264
        Title265 = 265
        Title270 = 270
        Title271 = 271
        Title272 = 272
        Title273 = 273
        Title274 = 274
        Title275 = 275
        Title280 = 280
        Title281 = 281
        Title282 = 282
        Title283 = 283
        Title284 = 284
        Title285 = 285
        Title290 = 290
        Title291 = 291
        '-----
        Title10001 = 10001 '保護シートコピー禁止フラグ（簡易版）
    End Enum


    ''' <summary>データセルキー</summary>
    Private Enum Ckey
        ''' <summary>
        ''' Keys of the data cells. The explanation keys 192 and 292 continue the TitleCkey
        ''' numbering after 191 and 291. Each detail key pair xx0/xx1 holds the TC and PI cells of
        ''' one load step, in the 11xx range for cooling and the 12xx range for heating.
        ''' </summary>
        Title = 1000
        OuModel = 1001

        CoolExplainIU = 192
        HeatExplainIU = 292

        CoolDB = 1101
        CoolFullCapa = 1102
        CoolTC100 = 1110
        CoolPI100 = 1111
        CoolTC090 = 1120
        CoolPI090 = 1121
        CoolTC080 = 1130
        CoolPI080 = 1131
        CoolTC070 = 1140
        CoolPI070 = 1141
        CoolTC060 = 1150
        CoolPI060 = 1151
        CoolTC050 = 1160
        CoolPI050 = 1161
        CoolTC040 = 1170
        CoolPI040 = 1171
        CoolTC030 = 1180
        CoolPI030 = 1181

        HeatDB = 1201
        HeatWB = 1202
        HeatFullCapa = 1203
        HeatTC100 = 1210
        HeatPI100 = 1211
        HeatTC090 = 1220
        HeatPI090 = 1221
        HeatTC080 = 1230
        HeatPI080 = 1231
        HeatTC070 = 1240
        HeatPI070 = 1241
        HeatTC060 = 1250
        HeatPI060 = 1251
        HeatTC050 = 1260
        HeatPI050 = 1261
        HeatTC040 = 1270
        HeatPI040 = 1271
        HeatTC030 = 1280
        HeatPI030 = 1281
    End Enum

#End Region

End Class
