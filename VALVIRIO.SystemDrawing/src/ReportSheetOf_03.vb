' Builds a table-of-contents worksheet from a list of entries, each holding a main item, an
' optional sub item and a page count. UpdateSheet and GetPageCnt both run the same pass through
' updateExcelSheet and updateIndexs, and the shared Mode decides what that pass does. In Output
' mode it writes values, formats cells and finalizes the sheet. In PageCnt mode it only walks the
' rows and adds pages, and GetPageCnt caches the resulting count in PrePageCnt. SetIndexPageCnt
' stores this sheet's own page count into its matching entry before output.
Imports ExcelCreator6
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model

''' <summary>
''' 目次
''' </summary>
Public Class ReportSheetOf_03
    Inherits ReportSheet

    ''' <summary>
    ''' Backs Indexs; the setter swaps the whole list, so SetIndexPageCnt edits whichever list was
    ''' assigned last.
    ''' </summary>
    Private indexsValue As New List(Of IndexValue)

    Public Property Indexs As List(Of IndexValue)
        Get
            Return indexsValue
        End Get
        Set(ByVal value As List(Of IndexValue))
            indexsValue = value
        End Set
    End Property

    ''' <summary>ヘッダー以外の行数(目次)</summary>
    Private Const _PageRowCnt As Integer = 62

    ''' <summary>ヘッダーの行数(目次)</summary>
    Private Const _HeadRowCnt As Integer = 8

    '''' <summary>セル位置列挙</summary>
    Private Enum Ckey
        ''' <summary>
        ''' Keys that GetRow/GetCol resolve to template cell positions; SubItem, PageNumber and
        ''' Space follow MainItem as 102, 103 and 104.
        ''' </summary>
        ProjectName = 1
        MainItem = 101
        SubItem
        PageNumber
        Space
        BtmItem = 201
    End Enum

    '''<summary>0001シートタイトル情報 位置(目次)</summary>
    Private Enum TitleCkey
        Title002 = 2
        Title10001 = 10001
    End Enum

    ''' <summary>目次情報</summary>
    Public Structure IndexValue

        ''' <summary>主項目名</summary>
        Dim mainItem As String

        ''' <summary>副項目名</summary>
        Dim subItem As String

        ''' <summary>書き込みページ数</summary>
        Dim pageCnt As Integer

        ''' <param name="mainItem">主項目名</param>
        ''' <param name="subItem">副項目名</param>
        ''' <param name="pageCnt">書き込みページ数</param>
        Public Sub New(ByVal mainItem As String, ByVal subItem As String, ByVal pageCnt As Integer)

            Me.mainItem = mainItem
            Me.subItem = subItem
            Me.pageCnt = pageCnt

        End Sub

    End Structure

    ''' <param name="document">印刷ドキュメント</param>
    ''' <param name="pageNumber">ページ採番</param>
    Public Sub New(ByVal document As Document, ByVal pageNumber As PageNumber)

        MyBase.New(document, pageNumber)

        '目次
        IndexName = GetString("D0053F0005").Trim
        ' The template and the insert-after position both come from sheet 3, while the output
        ' sheet takes the trimmed index title as its name.
        BaseSheetName = GetSheetName(3)
        InsertAfterSheetName = BaseSheetName
        _sheetName = IndexName

    End Sub

    ''' <summary>ExcelBook：シート整形</summary>
    ''' <param name="exSheet">エクセルシート</param>
    ''' <returns>True:成功/False:中止</returns>
    Public Overrides Function UpdateSheet(ByVal exSheet As ExSheet) As Boolean

        Mode = Modes.Output

        Return updateExcelSheet(exSheet)

    End Function

    ''' <summary>ExcelBook：ページ数取得</summary>
    ''' <param name="exSheet">エクセルシート</param>
    ''' <param name="isReacquire">再取得フラグ</param>
    ''' <returns>ページ数</returns>
    Public Overrides Function GetPageCnt(ByVal exSheet As ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer

        ' A cached count is reused unless re-acquisition is forced or nothing has been cached yet
        ' (-1).
        If isReacquire OrElse PrePageCnt = -1 Then

            '参照：常に再取得する

            Mode = Modes.PageCnt
            If updateExcelSheet(exSheet) Then

                PrePageCnt = PageCnt

                Return PrePageCnt
                '印刷中止
            Else

                PrePageCnt = -1

                Return 0

            End If

        Else

            Return PrePageCnt

        End If

    End Function

    ''' <summary>Excel目次を(1シート分)更新する</summary>
    ''' <param name="exSheet">エクセルシート</param>
    ''' <returns>True:成功/False:中止</returns>
    Private Function updateExcelSheet(ByVal exSheet As ExSheet) As Boolean

        'シートタイトル
        setSheetTitle(exSheet)

        ' The title is written first, then the sheet is prepared with 62 body rows and 8 header
        ' rows before entries are laid out.
        InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)

        '目次
        updateIndexs(exSheet)

        Return True

    End Function

    ''' <summary>目次を更新</summary>
    ''' <param name="exSheet">エクセルシート</param>
    Private Sub updateIndexs(ByVal exSheet As ExSheet)

        'プロジェクト名
        Dim projectRow As Integer = exSheet.GetRow(Ckey.ProjectName)
        Dim projectCol As Integer = exSheet.GetCol(Ckey.ProjectName)

        '目次
        Dim indexRow As Integer = exSheet.GetRow(Ckey.MainItem)
        Dim indexSidePageCol As Integer = exSheet.GetCol(Ckey.MainItem)
        Dim indexSubCol As Integer = exSheet.GetCol(Ckey.SubItem)
        Dim indexPageCol As Integer = exSheet.GetCol(Ckey.PageNumber)
        Dim indexSpaceCol As Integer = exSheet.GetCol(Ckey.Space)

        Dim bottomRow As Integer = exSheet.GetRow(Ckey.BtmItem)

        '目次が書き込まれている件数
        Dim nextCnt As Integer = CInt((bottomRow - indexRow + 2) / 2)

        ' OffsetRow is the running row offset from the first entry row and grows by 2 per written
        ' row pair plus any rows a new page adds.
        OffsetRow = 0

        'ページ件数
        Dim pageTmpCnt As Integer = 0

        '前回の主項目
        Dim preMainItem As String = ""

        '現在のページ番号
        Dim currentPageNumber As Integer = 1

        '■プロジェクト件名
        If Mode = Modes.Output Then exSheet.SetValueByAddress(projectRow, projectCol, _document.Properties.SubjectName.Trim)

        For dataCnt As Integer = 0 To Indexs.Count - 1 Step 1

            ' Once the current page holds nextCnt entries, a page is added and the returned row
            ' count shifts every following write down.
            If pageTmpCnt >= nextCnt Then
                '次のページ目次作成
                OffsetRow += AddNewPage(exSheet, indexRow + OffsetRow, False)
                pageTmpCnt = 0
            End If

            If Mode = Modes.Output Then

                ' Copies the current two-row template block to the next slot, so the following
                ' entry always has formatted rows to write into.
                Call CopyRow(exSheet, indexRow + OffsetRow, 2, indexRow + OffsetRow + 2)

                ' Heading rows (no sub item, or the first row of a new main item) are red and
                ' bold, with the main and sub columns merged into one cell. Sub-item rows are
                ' black and normal, with each column merged separately.
                If String.IsNullOrWhiteSpace(Indexs(dataCnt).subItem) OrElse preMainItem <> Indexs(dataCnt).mainItem Then

                    Dim attr As XlsCellAttr = exSheet.XlBook.Pos(indexSidePageCol, indexRow + OffsetRow, indexSpaceCol, indexRow + OffsetRow + 1).Attr
                    attr.FontColor() = Color.Red
                    attr.FontStyle() = xlFontStyle.fsBold
                    attr.LineBottom(xlBorderStyle.xlLineThin, Color.Black)
                    Call exSheet.JointCell(indexSidePageCol, indexRow + OffsetRow, indexSubCol, indexRow + OffsetRow + 1)

                Else

                    Dim attr As XlsCellAttr = exSheet.XlBook.Pos(indexSubCol, indexRow + OffsetRow, indexSpaceCol, indexRow + OffsetRow + 1).Attr
                    attr.FontColor() = Color.Black
                    attr.FontStyle() = xlFontStyle.fsNormal
                    attr.LineBottom(xlBorderStyle.xlLineThin, Color.Black)

                    Call exSheet.JointCell(indexSidePageCol, indexRow + OffsetRow, indexSidePageCol, indexRow + OffsetRow + 1)
                    Call exSheet.JointCell(indexSubCol, indexRow + OffsetRow, indexSubCol, indexRow + OffsetRow + 1)

                End If

                '右半分を結合
                Call exSheet.JointCell(indexPageCol, indexRow + OffsetRow, indexPageCol, indexRow + OffsetRow + 1)
                Call exSheet.JointCell(indexSpaceCol, indexRow + OffsetRow, indexSpaceCol, indexRow + OffsetRow + 1)

            End If

            ' A blank sub item marks a standalone main item: its name and start page are written,
            ' and the page counter then advances by its pageCnt.
            If String.IsNullOrWhiteSpace(Indexs(dataCnt).subItem) Then

                If Mode = Modes.Output Then

                    exSheet.SetValueByAddress(indexRow + OffsetRow, indexSidePageCol, Indexs(dataCnt).mainItem)
                    exSheet.SetValueByAddress(indexRow + OffsetRow, indexPageCol, currentPageNumber)

                    currentPageNumber += Indexs(dataCnt).pageCnt

                End If

                preMainItem = Indexs(dataCnt).mainItem

            ElseIf preMainItem <> Indexs(dataCnt).mainItem Then

                If Mode = Modes.Output Then

                    ' A new main item that has sub items gets its own heading row showing the
                    ' current page, without advancing the counter.
                    exSheet.SetValueByAddress(indexRow + OffsetRow, indexSidePageCol, Indexs(dataCnt).mainItem)
                    exSheet.SetValueByAddress(indexRow + OffsetRow, indexPageCol, currentPageNumber)

                End If

                preMainItem = Indexs(dataCnt).mainItem
                ' Steps the loop back so the same entry is handled again on the next pass as a
                ' sub-item row, now that preMainItem matches. E.g. ("B","b1",3) at page 3 yields a
                ' "B" row at page 3, then a "b1" row at page 3, and the counter moves to 6.
                dataCnt -= 1

            Else

                If Mode = Modes.Output Then

                    exSheet.SetValueByAddress(indexRow + OffsetRow, indexSidePageCol, "")
                    exSheet.SetValueByAddress(indexRow + OffsetRow, indexSubCol, Indexs(dataCnt).subItem)
                    exSheet.SetValueByAddress(indexRow + OffsetRow, indexPageCol, currentPageNumber)

                    currentPageNumber += Indexs(dataCnt).pageCnt

                End If

            End If

            ' Every pass, including a heading-only pass, uses two rows and one slot of the page's
            ' capacity.
            OffsetRow += 2
            pageTmpCnt += 1

        Next

        If Mode = Modes.Output Then

            'Ver.1.0.5.3 帳票確認修正No.20：目次右側が反映されていない対応--->>>
            '最終ページ
            exSheet.DeleteRow(PageRowCnt * PageCnt, PageRowCnt)
            OffsetRow -= (PageRowCnt - indexRow)
            'Ver.1.0.5.3 帳票確認修正No.20：目次右側が反映されていない対応<<<----

            FinalizeSheet(exSheet)

        End If


    End Sub

    ''' <summary>指定した項目のページ表示数を追加する</summary>
    ''' <param name="cnt">表示数</param>
    Public Sub SetIndexPageCnt(ByVal cnt As Integer)

        For index As Integer = 0 To indexsValue.Count - 1

            If indexsValue(index).mainItem = IndexName Then

                ' IndexValue is a Structure, so the list indexer returns a copy; it is changed and
                ' written back, and only the first entry whose mainItem equals IndexName is
                ' updated.
                Dim buf = indexsValue(index)
                buf.pageCnt = cnt
                indexsValue(index) = buf
                Exit For

            End If

        Next

    End Sub

    Private Sub setSheetTitle(ByVal exSheet As ExSheet)

        'シートタイトル
        exSheet.SetValue(TitleCkey.Title002, GetString("D0053F0005"))
        'Ver.1.0.8.6：簡易モード時に0001、タイトル表示
        If RootConstants.IsSimpleMode AndAlso ProcessingMode = OutputMode.Excel Then
            ' The second title cell is filled only in simple mode with Excel output.
            exSheet.SetValue(TitleCkey.Title10001, GetString("D0059F0022"))
        End If

    End Sub

End Class
