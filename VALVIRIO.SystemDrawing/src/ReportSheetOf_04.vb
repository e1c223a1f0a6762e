' Builds the notes report sheet: it gathers the note texts and the per-system notes from the
' document, works out how many template rows each note needs, and lays them out on the sheet,
' adding pages when a block would pass the page end. The same layout runs in two modes: GetPageCnt
' runs it in PageCnt mode only to count and cache the pages, and UpdateSheet runs it in Output
' mode, where the values and borders are written. Inside updateExcelSheet the order matters:
' getValues fills _values before any rows are copied, and outputNotes runs before
' outputSystemNotes because both advance the shared OffsetRow.
Option Strict Off

Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.ExBook.EC
Imports ST.Common
Imports MultiLanguageUtility.ResourceUtility
Imports System.Text
Imports Aspose.Cells

Public Class ReportSheetOf_04
    Inherits ReportSheet

    ''' <summary>
    ''' One note text plus its measured wrapped height and the number of template rows it spans; New
    ''' starts it at one row with zero height, and getNotes overwrites both.
    ''' </summary>
    Public Structure Note
        Public Value As String
        Public Height As Double
        Public RowCount As Integer
        Public Sub New(ByVal value As String)
            Me.Value = value
            Me.Height = 0
            Me.RowCount = 1
        End Sub
        Public Sub sett(ByVal height As Double, ByVal rowCount As Integer)
            Me.Height = height
            Me.RowCount = rowCount
        End Sub

    End Structure

    ''' <summary>
    ''' Backing field for IsSystemNote; when False, getValues leaves SystemNotes empty and
    ''' getSystemNotesOffsets deletes the whole system-note block.
    ''' </summary>
    Private isSystemNoteValue As Boolean

    Public Property IsSystemNote As Boolean
        Get
            Return isSystemNoteValue
        End Get
        Set(value As Boolean)
            isSystemNoteValue = value
        End Set
    End Property

    Private _root As Root = Nothing

    ''' <summary>
    ''' Rows per page and header rows, handed to InitializeSheet.
    ''' </summary>
    Private Const _PageRowCnt As Integer = 62

    Private Const _HeadRowCnt As Integer = 5

    ''' <summary>
    ''' The localized index name becomes the sheet name, and template sheet 4 is both the base sheet
    ''' and the sheet new copies are inserted after.
    ''' </summary>
    Public Sub New(ByVal root As Root, ByVal document As Document, ByVal pageNumber As PageNumber)

        MyBase.New(document, pageNumber)

        _root = root

        Me.IndexName = Me.GetString("D0053F0006").Trim
        Me.BaseSheetName = Me.GetSheetName(4)
        Me.InsertAfterSheetName = Me.BaseSheetName
        _sheetName = Me.IndexName

    End Sub

    ''' <summary>
    ''' Mode must be set before updateExcelSheet, because every value and border write in the layout
    ''' code is guarded by Mode = Output.
    ''' </summary>
    Public Overrides Function UpdateSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean

        Me.Mode = ReportSheet.Modes.Output

        Me.setSheetTitle(exSheet)

        Return updateExcelSheet(exSheet)

    End Function

    ''' <summary>
    ''' PrePageCnt = -1 means no count is cached yet; isReacquire forces a full layout pass in
    ''' PageCnt mode, and otherwise the cached count is returned without touching the sheet.
    ''' </summary>
    Public Overrides Function GetPageCnt(ByVal exSheet As ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer

        If isReacquire OrElse Me.PrePageCnt = -1 Then

            Me.Mode = ReportSheet.Modes.PageCnt

            If Me.updateExcelSheet(exSheet) Then

                Me.PrePageCnt = Me.PageCnt

                Return Me.PrePageCnt
            Else
                Me.PrePageCnt = -1

                Return 0
            End If
        Else

            Return Me.PrePageCnt
        End If

    End Function

    Private Function updateExcelSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean

        ' Row counts come from getValues, so it must run before InitializeSheet and before any
        ' rows are copied.
        getValues(exSheet)

        Me.InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)

        '注明1 of 2。
        If Mode = Modes.Output Then

            exSheet.SetValue(Ckey.ProjectName, Me._values.ProjectName)

        End If

        Me.outputNotes(exSheet)

        ' The system-note start is captured here because outputSystemNotes moves OffsetRow past
        ' the blocks.
        Dim systemNoteTopOffsetRow As Integer = OffsetRow + exSheet.GetRow(Ckey.SystemNote)

        Me.outputSystemNotes(exSheet)

        'Page調整
        exSheet.DeleteRow(PageRowCnt * PageCnt, PageRowCnt)

        ' Recomputes the rows the system notes take, using the same sizing as
        ' getSystemNotesOffsets: max(lines + 1, 4) per note; e.g. notes of 2 and 5 lines give 4 +
        ' 6 = 10, and preRowCnt ends at 6, the last block's size.
        Dim rowSum As Integer = 0
        Dim preRowCnt As Integer = 4
        For Each text As String In Me._values.SystemNotes.Values

            Dim rows As String() = text.Split(Char.ConvertFromUtf32(&HA))

            If rows.Length > 3 Then

                rowSum = rowSum + rows.Length + 1
                preRowCnt = rows.Length + 1
            Else

                rowSum = rowSum + 4
                preRowCnt = 4
            End If

        Next

        ' Single page: OffsetRow becomes the notes' end measured from the page bottom, e.g. top
        ' 40, rowSum 10, PageRowCnt 62 gives -12; with more pages, the space left on the page
        ' below the last block is subtracted instead.
        If PageCnt = 1 Then
            OffsetRow = systemNoteTopOffsetRow + rowSum - PageRowCnt
        Else
            OffsetRow -= PageRowCnt - (exSheet.GetRow(Ckey.SystemNote) + preRowCnt)
        End If

        ' FinalizeSheet runs only after OffsetRow has its final value.
        Me.FinalizeSheet(exSheet)

        Return True
    End Function

    ''' <summary>
    ''' Each note gets one copied template row per row it needs, merged vertically in the note
    ''' column so the wrapped text shows as one cell; the heading is written once, beside the first
    ''' note.
    ''' </summary>
    Private Sub outputNotes(ByVal exSheet As ExSheet)

        Dim dtlRowCnt As Integer = exSheet.GetRow(Ckey.Notes)
        Dim linePosiInd As Integer = OffsetRow + dtlRowCnt
        Dim outputInd As Boolean = False

        For Each noteItem As Note In _values.Notes

            ' The note's last row must be at most LastBreakRow + PageRowCnt - 2, so one row at the
            ' page bottom stays free; e.g. with LastBreakRow 0 and PageRowCnt 62, a 3-row note
            ' starting at row 59 ends at 61, past 60, so it moves to a new page.
            If linePosiInd + (noteItem.RowCount - 1) > Me.LastBreakRow + (PageRowCnt - 1) - 1 Then
                '次のページを追加します。
                OffsetRow += Me.AddNewPage(exSheet, linePosiInd, True)
                linePosiInd = OffsetRow + dtlRowCnt
            End If

            ' Copying the row to the one below pushes the template row down each time, so a fresh
            ' template row is always left under the note for the next one.
            For j As Integer = 1 To noteItem.RowCount
                '行をコピーします。
                Me.CopyRow(exSheet, linePosiInd, 1, linePosiInd + 1)
            Next

            If Mode = Modes.Output Then
                If Not outputInd Then
                    '項目を出力します。
                    exSheet.SetValue(CType(TitleCkey.Title021, Integer), OffsetRow, 0, Me.GetString("D0093F0002"))
                    outputInd = True
                End If

                Dim noteCol As Integer = exSheet.GetCol(Ckey.Notes)
                exSheet.JointCell(noteCol, linePosiInd, noteCol, linePosiInd + noteItem.RowCount - 1)
                '値を出力します。
                exSheet.SetValue(Ckey.Notes, OffsetRow, 0, noteItem.Value)

            End If
            ' OffsetRow advances by the rows used and linePosiInd is derived from it again, so the
            ' two stay in step across page breaks.
            OffsetRow += noteItem.RowCount
            linePosiInd = OffsetRow + dtlRowCnt
        Next
        '余計な行を削除します。
        OffsetRow -= Me.DeleteRow(exSheet, linePosiInd, 1)

    End Sub

    ''' <summary>
    ''' Block offsets come from getSystemNotesOffsets, which also copies rows and adds pages in both
    ''' modes; only in Output mode are the "name:" title, the lines and a thin black frame drawn,
    ''' and with blocks of max(lines + 1, 4) rows the frame always leaves the block's last row
    ''' unframed.
    ''' </summary>
    Private Sub outputSystemNotes(ByVal exSheet As ExSheet)

        ' One blank row, no header rows and a 4-row detail template per system note.
        Dim rowOffsets As List(Of Integer) = Me.getSystemNotesOffsets(exSheet, Me._values.SystemNotes.Count, 1, 0, Ckey.SystemNote, 4)

        If Mode = Modes.Output Then

            Dim ind As Integer = 0
            For Each keyValue As KeyValuePair(Of String, String) In Me._values.SystemNotes

                exSheet.SetValue(CType(TitleCkey.Title031, Integer), rowOffsets(ind), 0, keyValue.Key & ":")

                ' Each line feed starts a new row, so a note's line count decides its row count
                ' here and in the block sizing.
                Dim rows As String() = keyValue.Value.Split(Char.ConvertFromUtf32(&HA))
                Dim rowCnt As Integer = rows.Length

                For i As Integer = 0 To rowCnt - 1

                    Dim valueRow As Integer = rowOffsets(ind) + i

                    exSheet.SetValue(Ckey.SystemNote, valueRow, 0, rows(i))
                Next

                ' rowOffsets hold offsets, so the template row of the system-note cell is added to
                ' get the absolute row that SetLineStyle needs.
                Dim valueStartRow As Integer = exSheet.GetRow(Ckey.SystemNote) + rowOffsets(ind)
                Dim valueCol As Integer = exSheet.GetCol(Ckey.SystemNote)

                ' Notes over three lines are framed on every line; shorter notes get a fixed
                ' three-row frame so all blocks look alike.
                If rowCnt > 3 Then
                    For i As Integer = 0 To rowCnt - 1
                        Dim valueRow As Integer = valueStartRow + i

                        If i = 0 Then
                            '第２行省略可能です。
                            exSheet.SetLineStyle(valueRow, valueCol, ExSheet.Borders.Top, ExSheet.BorderStyles.Thin, Color.Black)
                        End If

                        '第1，3行省略可能です。
                        exSheet.SetLineStyle(valueRow, valueCol, ExSheet.Borders.Left, ExSheet.BorderStyles.Thin, Color.Black)
                        exSheet.SetLineStyle(valueRow, valueCol, ExSheet.Borders.Right, ExSheet.BorderStyles.Thin, Color.Black)

                        If i = rowCnt - 1 Then
                            '最終行下線を描画します。
                            exSheet.SetLineStyle(valueRow, valueCol, ExSheet.Borders.Bottom, ExSheet.BorderStyles.Thin, Color.Black)
                        End If
                    Next
                Else
                    For i As Integer = 0 To 2
                        If i = 0 Then
                            exSheet.SetLineStyle(valueStartRow + i, valueCol, ExSheet.Borders.Top, ExSheet.BorderStyles.Thin, Color.Black)
                        End If

                        exSheet.SetLineStyle(valueStartRow + i, valueCol, ExSheet.Borders.Left, ExSheet.BorderStyles.Thin, Color.Black)
                        exSheet.SetLineStyle(valueStartRow + i, valueCol, ExSheet.Borders.Right, ExSheet.BorderStyles.Thin, Color.Black)
                        If i = 2 Then
                            exSheet.SetLineStyle(valueStartRow + i, valueCol, ExSheet.Borders.Bottom, ExSheet.BorderStyles.Thin, Color.Black)
                        End If
                    Next
                End If

                ind += 1
            Next

        End If

    End Sub

    ''' <summary>
    ''' Returns the offset of each system-note block. Blank rows and header rows sit above the
    ''' detail template, so their start positions are derived upward from the detail start. With
    ''' nothing to output, the whole group is deleted; otherwise each entry copies the template
    ''' below itself, is resized, moves to a new page if needed, and the leftover template is
    ''' deleted at the end.
    ''' </summary>
    Private Function getSystemNotesOffsets(ByVal exSheet As ExSheet, ByVal outputCnt As Integer, ByVal nulRowCnt As Integer, ByVal hedRowCnt As Integer, ByVal dtlCkey As Integer, ByVal dtlRowCnt As Integer) As List(Of Integer)

        Dim rowOffsets As New List(Of Integer)

        Dim dtlRowCntVal As Integer = exSheet.GetRow(dtlCkey)
        Dim dtlStartPosi As Integer = Me.OffsetRow + dtlRowCntVal
        Dim hedStartPosi As Integer = dtlStartPosi - Math.Max(hedRowCnt, 0)
        Dim nulStartPosi As Integer = hedStartPosi - Math.Max(nulRowCnt, 0)

        ' With the arguments from outputSystemNotes, this deletes 1 blank + 0 header + 4 detail =
        ' 5 rows starting at the blank row.
        If outputCnt <= 0 Then
            '改行を出力しない場合

            '不要な行を削除します。
            OffsetRow -= Me.DeleteRow(exSheet, nulStartPosi, dtlStartPosi + (dtlRowCnt - 1) - nulStartPosi + 1)
        Else

            ' When even the first block does not fit, the blank separator row is dropped and the
            ' group starts on a new page; unlike outputNotes, this check lets a block reach the
            ' page's last row.
            If dtlStartPosi + (dtlRowCnt - 1) > Me.LastBreakRow + (PageRowCnt - 1) Then

                OffsetRow -= Me.DeleteRow(exSheet, nulStartPosi, nulRowCnt)
                OffsetRow += Me.AddNewPage(exSheet, nulStartPosi, True)

                dtlStartPosi = OffsetRow + dtlRowCntVal
                hedStartPosi = dtlStartPosi - Math.Max(hedRowCnt, 0)
            End If

            Dim rowCntList As List(Of Integer)

            rowCntList = New List(Of Integer)

            For Each text As String In Me._values.SystemNotes.Values

                Dim rows As String() = text.Split(Char.ConvertFromUtf32(&HA))
                rowCntList.Add(rows.Length)
            Next


            For i As Integer = 0 To outputCnt - 1

                ' The copy uses the block size from the previous entry (4 on the first pass),
                ' before this entry's size is set below.
                Me.CopyRow(exSheet, dtlStartPosi, dtlRowCnt, dtlStartPosi + (dtlRowCnt - 1) + 1)

                ' The list is built from the same dictionary as outputCnt, so each entry has a
                ' count; e.g. 5 lines give 6 rows, and 2 lines give 4.
                If rowCntList.Count > i Then
                    If rowCntList(i) > 3 Then
                        dtlRowCnt = rowCntList(i) + 1
                    Else
                        dtlRowCnt = 4
                    End If
                End If

                ' After a page break, the header rows are copied onto the new page, and OffsetRow
                ' moves by what CopyRow returns.
                If dtlStartPosi + (dtlRowCnt - 1) > Me.LastBreakRow + (PageRowCnt - 1) Then

                    OffsetRow += Me.AddNewPage(exSheet, dtlStartPosi, True)

                    OffsetRow += Me.CopyRow(exSheet, hedStartPosi, hedRowCnt, OffsetRow + dtlRowCntVal)

                End If

                If Mode = Modes.Output Then

                    ' Offsets are kept only in Output mode; in PageCnt mode the list stays empty,
                    ' and outputSystemNotes does not read it then.
                    rowOffsets.Add(OffsetRow)

                End If

                OffsetRow += dtlRowCnt
                dtlStartPosi = OffsetRow + dtlRowCntVal
            Next

            '不要行を削除します。
            OffsetRow -= Me.DeleteRow(exSheet, dtlStartPosi, dtlRowCnt)
        End If

        Return rowOffsets
    End Function

    ''' <summary>
    ''' The notes are measured against the notes cell's width and row height, so changing the
    ''' template cell changes how many rows every note gets.
    ''' </summary>
    Private Sub getValues(ByVal exSheet As ExSheet)

        With Me._values
            '案件名
            .ProjectName = _document.Properties.SubjectName.Trim

            Dim width As Double = exSheet.Cell(Ckey.Notes).ColWidth
            Dim height As Double = exSheet.Cell(Ckey.Notes).RowHeight
            ' A slightly narrower measuring column makes text wrap a little earlier, erring toward
            ' one row too many rather than clipped text.
            width -= 0.1

            Dim values As List(Of String) = getNotesValue()

            .Notes = Me.getNotes(width, height, values)

            .SystemNotes = New Dictionary(Of String, String)
            If IsSystemNote Then
                '系统附记
                For Each ts As TubingSystem In _document.TubingSystems
                    If checkTS(ts) Then
                        ' Systems are keyed by name, so a later system with the same name
                        ' overwrites the earlier note.
                        .SystemNotes(ts.SystemName) = ts.Note
                    End If
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' The order here is the printed order: defaults 101 to 130 (with 102 and 104 computed), the
    ''' pro-mode entries, the conditional messages, density advice with its footer, the first
    ''' critical custom-modify error, the overflow title and remark, and then the distinct overflow
    ''' sub-messages.
    ''' </summary>
    Private Function getNotesValue() As List(Of String)

        Dim allValus As New List(Of String)

        '注意事項より
        For key As Integer = 101 To 130
            Select Case key
                Case 102
                    allValus.Add(Me.getSystemEquivalentLengthRatio)
                Case 104
                    allValus.Add(Me.getSystemNameLists)
                Case Else
                    ' Missing keys and blank defaults are skipped, while the computed entries for
                    ' 102 and 104 are added even when empty.
                    If FixedDatas.DefaultValues.ContainsKey(key) Then
                        Dim txt As String = FixedDatas.DefaultValues(key).Name
                        If Not String.IsNullOrWhiteSpace(txt) Then
                            allValus.Add(txt)
                        End If
                    End If
            End Select
        Next

        'PRO_STD
        If RootConstants.IsProMode Then
            ' Keys 81 and 82 are read without a ContainsKey check, so both must exist when pro
            ' mode is on.
            If Not FixedDatas.DefaultValues(81).Name = "" Then
                allValus.Add(FixedDatas.DefaultValues(81).Name)
            End If
            If Not FixedDatas.DefaultValues(82).Name = "" Then
                allValus.Add(FixedDatas.DefaultValues(82).Name)
            End If
        End If

        If Not Me._document.IsPipingRuleChecked Then
            allValus.Add(Me.GetString("D0059M0000"))
        End If

        If Me._document.Softing2Level = 2 OrElse Me._document.Softing2Level = 3 Then
            allValus.Add(Me.GetString("D0059M0001"))
        End If

        If Me._document.Properties.HasThermoStatInterFace Then
            ' The empty entry becomes a blank spacer note above the message; it is still measured
            ' and takes at least one row.
            allValus.Add("")
            allValus.Add(Me.GetString("D0059F0017"))
        End If

        If RootConstants.IsSimpleMode Then
            allValus.Add("")
            allValus.Add(Me.GetString("D0093F0008"))
        End If

        ' Room densities must be refreshed before getLimitDensityAdvice compares them with the
        ' limit.
        Me.UpdateRoomDensityColumn()

        '密度上限値の報告

        Dim lmitDensityAdvice As List(Of String) = Me.getLimitDensityAdvice()

        If lmitDensityAdvice.Count > 0 Then
            allValus.AddRange(lmitDensityAdvice)
            allValus.Add(Me.GetString("D0093F0009")) '※：エラーが発生しなかった系统
        End If

        '各系統より配管制煩等
        Dim isBreak As Boolean = False
        Dim allMessage As String = ""
        ' Only the first critical custom-modify error across all systems is used; isBreak carries
        ' the inner Exit For out of the outer loop.
        For Each ts As TubingSystem In Me._document.TubingSystems
            For Each el As ErrorListItem In ts.ErrorLists
                If el.ErrorTypeKey = ErrorListTypeKeys.SystemCustomModify AndAlso el.ErrorLevel = ErrorLevelKeys.Critical Then
                    allMessage = Me.getTextAddPeriod(el.ErrorMessage) & " " & Me.getTextAddPeriod(el.SubMessage)
                    isBreak = True
                    Exit For
                End If
            Next
            If isBreak Then Exit For
        Next
        If isBreak Then
            allValus.Add(allMessage)
        End If

        Dim densityTitle As String = String.Empty
        Dim densityRemark As String = String.Empty

        Dim OverflowDescriptionList As New List(Of String)
        Dim isWriteOverflowInN1 = False

        For Each ts As TubingSystem In Me._document.TubingSystems

            ' Check item 1077 is read only until one system reports an error, so the title and
            ' remark describe that first system; Replace swaps every "$1", matched
            ' case-sensitively.
            If Not isWriteOverflowInN1 Then
                ' 20230524
                Dim csItem As New SystemCheckList.CheckItem
                If ts.ErrorCheckClass.Results.GetItemByItemKey(1077, csItem) Then
                    ' 溢液
                    If csItem.IsError Then
                        Dim presentValue As String = Me._document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Volume, csItem.Value, False, False)
                        Dim limit As String = Me._document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Volume, csItem.Limit, False, False)

                        densityTitle = Replace(Me.GetString("D0001F1431"), "$1", presentValue, 1, -1, CompareMethod.Binary)
                        densityRemark = Replace(Me.GetString("D0001F1432"), "$1", limit, 1, -1, CompareMethod.Binary)

                        isWriteOverflowInN1 = True
                    End If

                End If
            End If
            ' Sub-messages from all systems are collected without duplicates, in order of first
            ' appearance.
            For Each el As ErrorListItem In ts.ErrorLists.Where(Function(item) item.ErrorTypeKey = ErrorListTypeKeys.SystemOverflow AndAlso item.ErrorLevel = ErrorLevelKeys.Critical)
                If Not OverflowDescriptionList.Contains(el.SubMessage) Then
                    OverflowDescriptionList.Add(el.SubMessage)
                End If
            Next
        Next
        If Not String.IsNullOrEmpty(densityTitle) AndAlso Not String.IsNullOrEmpty(densityRemark) Then
            allValus.Add(densityTitle)
            allValus.Add(densityRemark)
        End If

        ' エラー不執行説明 
        If OverflowDescriptionList.Any() Then
            Dim outputText As String = ""
            For Each descriptionText In OverflowDescriptionList
                ' Each line, the last included, ends in CRLF, and getNotes measures the text with
                ' those breaks.
                outputText += descriptionText + vbCrLf
            Next
            allValus.Add(outputText)
        End If

        Return allValus
    End Function

    ''' <summary>
    ''' Appends a full-width 。 for Japanese or "." otherwise, after trimming trailing spaces, unless
    ''' the trimmed text already ends with it; e.g. "Pipe too long " becomes "Pipe too long.".
    ''' </summary>
    Private Function getTextAddPeriod(ByVal text As String) As String

        Dim period As String = "."

        If Me._root.Language = LanguageResources.Japanese Then
            period = "。"
        End If

        If text.TrimEnd.EndsWith(period) Then
            Return text
        Else
            Return text.TrimEnd & period
        End If

    End Function

    ''' <summary>
    ''' Each text is measured in a scratch one-cell workbook (Arial 9, wrapped, column set to the
    ''' given width); AutoFitRow gives the height, which is rounded up to whole template rows. E.g.
    ''' row height 12 and measured 30: 30 mod 12 = 6, so the height becomes 3 × 12 = 36 and RowCount
    ''' 3, while a measured 24 gives 2.
    ''' </summary>
    Private Function getNotes(ByVal colWidth As Double, ByVal rowHeight As Double, ByVal values As List(Of String)) As List(Of Note)

        Dim notes As New List(Of Note)

        Dim book As Workbook = Nothing
        Dim sheetN1 As Worksheet = Nothing
        Try

            book = New Workbook
            sheetN1 = book.Worksheets(0)

            sheetN1.Cells.SetColumnWidth(0, colWidth)

            Dim noteCell As Cell = sheetN1.Cells(0, 0)

            Dim cellStyle As Style = noteCell.GetStyle
            cellStyle.Font.Size = 9 ' フォントサイズ
            cellStyle.Font.Name = "Arial"
            cellStyle.IsTextWrapped = True

            noteCell.SetStyle(cellStyle)

            ' The underscores are added only to the measured text, not to Note.Value, so every
            ' note is measured a little longer than it prints.
            Dim masuu As String = New String("_"c, 5)

            For Each value As String In values

                Dim noteItem As New Note(value)
                noteCell.Value = value & masuu
                sheetN1.AutoFitRow(0)

                noteItem.Height = sheetN1.Cells.GetRowHeight(0)

                Dim height As Double = noteItem.Height
                If height Mod rowHeight > 0 Then
                    height = (Math.Floor(height / rowHeight) + 1) * rowHeight
                End If
                noteItem.RowCount = CInt(height / rowHeight)
                notes.Add(noteItem)
            Next

        Catch ex As Exception
            Throw
        Finally
            sheetN1.Dispose()
            book.Dispose()
        End Try

        Return notes

    End Function

    ''' <summary>
    ''' Groups system names by equivalent-length ratio as "ratio:names", with groups joined by ", ".
    ''' Inside a group the second name follows ", " and later names follow " And ", so ratio 1.2
    ''' with systems A, B and C gives "1.2:A, B And C".
    ''' </summary>
    Private Function getSystemEquivalentLengthRatio() As String

        '系統名毎の相当長比例
        Dim related As New Dictionary(Of Decimal, List(Of String))

        For Each ts As TubingSystem In _document.TubingSystems
            If checkTS(ts) Then
                If related.ContainsKey(ts.EquivalentLengthRatio) Then
                    Dim systems As List(Of String) = related(ts.EquivalentLengthRatio)
                    systems.Add(ts.SystemName)
                    related(ts.EquivalentLengthRatio) = systems
                Else
                    Dim ts2 As New List(Of String)
                    ts2.Add(ts.SystemName)
                    related.Add(ts.EquivalentLengthRatio, ts2)
                End If
            End If
        Next

        Dim reVal As New StringBuilder

        For Each kvp As KeyValuePair(Of Decimal, List(Of String)) In related

            Dim sn As New StringBuilder
            Dim f As Boolean = False

            For Each txt As String In kvp.Value
                If sn.Length > 0 Then
                    sn.Append(If(f, " And ", ", "))
                    f = True
                End If
                sn.Append(txt)
            Next

            If reVal.Length > 0 Then
                reVal.Append(", ")
            End If
            reVal.AppendFormat("{0}:{1}", kvp.Key, sn)
        Next

        Return reVal.ToString

    End Function

    ''' <summary>
    ''' Fills "$1" in the template text with a region-specific string, falling back to key
    ''' D0001F1437 for regions not listed; Mideast with the global-report flag returns a different
    ''' text whole, and without it uses the fallback.
    ''' </summary>
    Private Function getSystemNameLists() As String

        Dim ts As String = Me.GetString("D0001F1436")
        Dim dict As String = "D0001F1437"

        Select Case GetBuildRegionKey()
            Case FirstRegionKeys.Norway
                dict = "D0001F1438"
            Case FirstRegionKeys.Unknow
                dict = "D0001F1439"
            Case FirstRegionKeys.Sweden
                dict = "D0001F1440"
            Case FirstRegionKeys.Finland
                dict = "D0001F1441"
            Case FirstRegionKeys.Singapore
                dict = "D0001F1442"
            Case FirstRegionKeys.Mideast
                '/* Carrier Spec Start */
                If RootConstants.IsUseCarrierGrobalReport Then
                    Return Me.GetString("D0001F0988")
                End If
                '/* Carrier Spec End */
        End Select

        Dim ds As String = Me.GetString(dict)

        Return ts.Replace("$1", ds)

    End Function

    ''' <summary>
    ''' Writes density = additional charge / room volume, rounded to 3 decimals away from zero, into
    ''' every room of each checked system that has an outdoor unit; e.g. 5.0 / 40 = 0.125. A room
    ''' with zero volume gets 0.
    ''' </summary>
    Private Sub UpdateRoomDensityColumn()
        For Each ts As TubingSystem In _document.TubingSystems
            If checkTS(ts) AndAlso 0 < ts.OutdoorUnits.Count Then
                Dim ch As Double = ts.AdditionalChargeAmount(True)
                For Each rm As Room In ts.Rooms
                    If rm.Volume <> 0 Then
                        rm.RoomDensity = Math.Round(CType(ch / rm.Volume, Decimal), 3, MidpointRounding.AwayFromZero)
                    Else
                        rm.RoomDensity = 0
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each checked system whose check item 1038 is in error, each error item with the exact
    ''' density message adds one line: the system text, the rooms strictly above the limit, and the
    ''' message with "$2" set to the limit in 3 decimals plus the unit (e.g. 0.3 gives "0.300").
    ''' </summary>
    Private Function getLimitDensityAdvice() As List(Of String)

        Dim rst As New List(Of String)

        Dim EL1631 As String = Me.GetString("D0063M0156")

        For Each ts As TubingSystem In Me._document.TubingSystems

            If checkTS(ts) Then
                Dim ci As SystemCheckList.CheckItem = Nothing
                '密度
                If ts.ErrorCheckClass.Results.GetItemByItemKey(1038, ci) Then
                    If ci.IsError Then

                        For Each el As ErrorListItem In ts.ErrorLists
                            If el.ErrorMessage = EL1631 Then
                                Dim rt As String = ts.DisplayText
                                Dim limit As Double = CDbl(ts.OwnerCollection.Document.Properties.GetLimitDensity(ts.SystemDivision.RefrigerantType))
                                For Each rm As Room In ts.Rooms
                                    If limit < CDbl(rm.RoomDensity) Then
                                        rt += ", " & rm.RoomName
                                    End If
                                Next
                                Dim rmm As String = Me.GetString("D0063M0304")
                                Dim rms As String = Math.Round(limit, 3).ToString("0." & New String("0"c, 3)) & " " & ci.Unit
                                rmm = rmm.Replace("$2", rms)
                                rt = rt & " " & rmm
                                rst.Add(rt)
                            End If
                        Next
                    End If
                End If
            End If
        Next

        Return rst

    End Function

    ''' <summary>
    ''' The third title is written only in simple mode when the output is Excel.
    ''' </summary>
    Private Sub setSheetTitle(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)

        exSheet.SetValue(TitleCkey.Title001, Me.GetString("D0093F0000"))

        exSheet.SetValue(TitleCkey.Title011, Me.GetString("D0093F0001"))

        If RootConstants.IsSimpleMode AndAlso ProcessingMode = OutputMode.Excel Then
            exSheet.SetValue(TitleCkey.Title10001, Me.GetString("D0059F0022"))
        End If

    End Sub

    ''' <summary>
    ''' Filled again by getValues on every layout pass and then read by the output methods of that
    ''' pass.
    ''' </summary>
    Private _values As OutputValues

    Public Structure OutputValues

        Public ProjectName As String

        Public Notes As List(Of Note)

        Public NotesHeight As Double

        Public SystemNotes As Dictionary(Of String, String)

    End Structure

    ''' <summary>
    ''' Keys of the template cells; the code adds OffsetRow to GetRow for absolute rows, and passes
    ''' offsets to SetValue.
    ''' </summary>
    Private Enum Ckey As Integer

        ProjectName = 1001

        Notes = 1002

        SystemNote = 1003

    End Enum

    Private Enum TitleCkey As Integer

        Title001 = 1

        Title011 = 11

        Title021 = 21

        Title031 = 31

        Title10001 = 10001

    End Enum

End Class
