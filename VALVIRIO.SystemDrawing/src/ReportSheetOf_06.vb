' Builds a check sheet that shows, for each qualifying tubing system of the document, one block
' with the project title, the system name, a list of compliance rows, and an overall ✔/✖ verdict
' with a warning. GetPageCnt runs updateExcelSheet in PageCnt mode to measure the output and
' caches the result in PrePageCnt. UpdateSheet writes the fixed title cells and then runs the same
' routine in Output mode. For each system, getValues (with AddDesignConditions and
' SetTempListValue) fills the shared _values structure. updateCompliance and updateOverall then
' read it, so getValues must run first every time.
Imports Belnedex.ExBook
Imports VALVIRIO.SystemDrawing.Model

''' <summary>
'''  システム構成条件チェックシート
''' </summary>
''' <remarks></remarks>
Public Class ReportSheetOf_06
    Inherits ReportSheet

#Region "変数"

    ''' <summary>
    ''' Holds the values of the system being processed. getValues replaces it for every system, and
    ''' updateCompliance and updateOverall read it straight afterwards, so it carries no data from
    ''' one system to the next.
    ''' </summary>
    Private _values As OutputValues
#End Region

#Region "定数"

    ' 1ページ最大行数
    Private Const _PageRowCnt As Integer = 62
    ' ヘッダー行数
    Private Const _HeadRowCnt As Integer = 5

    '適合／不適合用記号
    Private Const _OKsymbol As String = "✔"
    ''' <summary>
    ''' These symbols go into the Ok and Overall cells. In quotation mode a dash is written there
    ''' instead.
    ''' </summary>
    Private Const _NGsymbol As String = "✖"
    Private Const _NoCHKsymbol As String = "－"

    ''' <summary>見積書モードフラグ</summary>
    Private _isQuotationMode As Boolean = False

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' The base constructor runs first, so GetString and GetSheetName are available when the sheet
    ''' identity is set below.
    ''' </summary>
    Public Sub New(document As Document, pageNumber As Belnedex.ExBook.EC.PageNumber)
        MyBase.New(document, pageNumber)
        '= = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
        '= シート管理情報を設定する
        '= = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =

        '= シート固有の情報を設定する
        Me.IndexName = Me.GetString("D0053F0008").Trim()
        ' The template sheet is looked up by index 6. The new sheet is inserted right after that
        ' template, and the sheet takes its display name from the same resource string as
        ' IndexName.
        Me.BaseSheetName = GetSheetName(6)

        Me.InsertAfterSheetName = Me.BaseSheetName

        Me._sheetName = Me.IndexName
    End Sub

#End Region

#Region "スーパークラスから継承したメソッド"

    ''' <summary>
    ''' ワークシートを更新する
    ''' </summary>
    ''' <param name="exSheet">この帳票クラスに対応するシート</param>
    ''' <returns>更新した場合にTrue</returns>
    ''' <remarks>スーパークラスから継承したメソッド</remarks>
    Public Overrides Function UpdateSheet(exSheet As EC.ExSheet) As Boolean

        ' The mode must be set before updateExcelSheet runs, because every write in that method
        ' and its helpers happens only when Mode is Output.
        Me.Mode = ReportSheet.Modes.Output

        '= タイトル部の出力
        Me.setSheetTitle(exSheet)

        '= シートの記載項目を設定する
        Return Me.updateExcelSheet(exSheet)

    End Function

    ''' <summary>
    ''' シートの出力に必要なページ数を取得する
    ''' </summary>
    ''' <param name="exSheet"></param>
    Public Overrides Function GetPageCnt(exSheet As EC.ExSheet, Optional isReacquire As Boolean = False) As Integer

        ' PrePageCnt = -1 means no count is cached. Passing isReacquire forces the count to be
        ' measured again, for example after the document has changed.
        If isReacquire OrElse Me.PrePageCnt = -1 Then
            Me.Mode = ReportSheet.Modes.PageCnt

            '項目設定実行
            If Me.updateExcelSheet(exSheet) Then
                ' PageCnt is read after updateExcelSheet has run in PageCnt mode. The result is
                ' cached so later calls return it without scanning the systems again.
                Me.PrePageCnt = Me.PageCnt
                Return Me.PrePageCnt
            End If
            ' When no system qualifies, updateExcelSheet returns False. The cache stays invalid
            ' and 0 pages are reported, so the next call measures again.
            Me.PrePageCnt = -1
            Return 0
        End If
        Return Me.PrePageCnt
    End Function

    ''' <summary>
    ''' ワークシートを更新する
    ''' </summary>
    ''' <param name="exSheet">この帳票クラスに対応するシート</param>
    ''' <returns>更新した場合にTrue</returns>
    ''' <remarks>スーパークラスから継承したメソッド</remarks>
    Private Function updateExcelSheet(exSheet As EC.ExSheet) As Boolean

        Dim recordCount As Integer = 0
        ' The first pass only counts the qualifying systems. In Output mode it also copies the
        ' template block once for every system after the first. The block starting at row 5 is
        ' copied to row 5 + 9 × n, so the third system (n = 2) gets a copy at row 23.
        For Each ts In _document.TubingSystems
            If checkTS(ts, False) Then
                '2シート目以降をコピー
                If recordCount > 0 AndAlso Me.Mode = Modes.Output Then
                    CopyRow(exSheet, _HeadRowCnt, 9, _HeadRowCnt + 9 * recordCount)

                End If
                recordCount += 1

            End If
        Next

        ' With no qualifying systems, lastIndex is -1. The method then returns False before
        ' InitializeSheet, so the sheet is left untouched.
        Dim lastIndex As Integer = recordCount - 1
        If lastIndex < 0 Then
            Return False
        End If

        '初期化
        InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)
        recordCount = 0
        ' The second pass must test the systems in the same order with the same checkTS call as
        ' the first pass. That way recordCount and lastIndex match the blocks that were copied.
        For Each ts In _document.TubingSystems
            If checkTS(ts, False) = True Then

                ' The quotation flag is set per system before getValues. getValues uses it to
                ' decide whether to add the central-control row, and updateCompliance and
                ' updateOverall use it to blank cells.
                Me._isQuotationMode = (ts.OperationMode = GlobalModule.OperationModeKeys.Quotation)

                '項目値の抽出
                Me.getValues(ts)

                '項目値の設定
                If Me.Mode = Modes.Output Then

                    'シート名
                    Dim title As String = _document.Properties.SubjectName.Trim() & " " & Me.GetString("D0059F0006")

                    'Rev2.0.7
                    exSheet.SetValue(Ckey.Project, OffsetRow, 0, title)
                    ' Title and system name are written at OffsetRow, so each system's block gets
                    ' its own header.
                    exSheet.SetValue(Ckey.System, OffsetRow, 0, _values.SystemName)
                End If

                ' Both routines run in PageCnt mode as well. This lets their offset lookups take
                ' part in page counting, while cell writes stay limited to Output mode.
                Me.updateCompliance(exSheet)

                Me.updateOverall(exSheet)
                '次ページの処理
                If recordCount < lastIndex Then
                    ' Every system except the last one gets a new page. The last one finalizes the
                    ' sheet instead, so FinalizeSheet runs exactly once per output.
                    OffsetRow += AddNewPage(exSheet, exSheet.PageRows + Me.OffsetRow, False)

                Else
                    FinalizeSheet(exSheet)

                End If

                recordCount += 1
                ' This rounds OffsetRow up to the next multiple of 62 so the next system starts on
                ' a page boundary. For example, 70 mod 62 = 8, so 54 is added and OffsetRow
                ' becomes 124. A value that is already a multiple, such as 0, moves forward a full
                ' 62 rows.
                OffsetRow += _PageRowCnt - (OffsetRow Mod _PageRowCnt)
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Compliance To Management Standards出力
    ''' </summary>
    ''' <param name="exSheet"></param>
    ''' <remarks></remarks>
    Private Sub updateCompliance(exSheet As EC.ExSheet)

        'ヘッダと出力値の行の位置を求める
        Dim rowOffsets As List(Of Integer) = Me.GetDetailOffsets(exSheet, Me._values.CList.Count, 0, 1, Ckey.Rules, 1)

        If Me.Mode = Modes.Output Then

            ' rowOffsets was computed for CList.Count entries, so its index no matches the
            ' position of each entry in CList.
            Dim no As Integer = 0
            For Each vals In Me._values.CList
                exSheet.SetValue(Ckey.Rules, rowOffsets(no), 0, vals.Rules)

                If Me._isQuotationMode Then
                    ' In quotation mode only the rule text is shown. Specification, design value
                    ' and verdict are replaced by a dash for every row.
                    exSheet.SetValue(Ckey.Specification, rowOffsets(no), 0, "－")
                    exSheet.SetValue(Ckey.Design, rowOffsets(no), 0, "－")
                    exSheet.SetValue(Ckey.Ok, rowOffsets(no), 0, "－")

                Else
                    exSheet.SetValue(Ckey.Specification, rowOffsets(no), 0, vals.Specification)
                    exSheet.SetValue(Ckey.Design, rowOffsets(no), 0, vals.Design)
                    ' IIf returns Object, and the symbol picked by vals.Ok is written as the cell
                    ' value.
                    exSheet.SetValue(Ckey.Ok, rowOffsets(no), 0, IIf(vals.Ok, _OKsymbol, _NGsymbol))

                End If
                no = no + 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Writes the warning text and the overall verdict below the compliance list. The two cells are
    ''' found through GetFixedOffsets, starting from the Warning key.
    ''' </summary>
    Private Sub updateOverall(exSheet As EC.ExSheet)

        '加工
        Dim warn As Integer = 3

        'ヘッダと出力値の行の位置を求める
        '列コードは、見やすさの都合上row(行)に対して連番としている(2009/04/03)
        Dim rowOffests As List(Of Integer) = GetFixedOffsets(exSheet, warn, 0, 0, Ckey.Warning, 3)
        ' The method stops here outside Output mode, or when warn is 0 or less after
        ' GetFixedOffsets, so the warning and verdict cells are not written.
        If Me.Mode <> Modes.Output OrElse warn <= 0 Then Return

        If Me._isQuotationMode Then
            ' In quotation mode only the verdict cell is blanked and the warning cell is left
            ' untouched.
            exSheet.SetValue(Ckey.Overall, rowOffests(1), 0, "－")
        Else

            exSheet.SetValue(Ckey.Warning, rowOffests(0), 0, Me._values.Warning)
            exSheet.SetValue(Ckey.Overall, rowOffests(1), 0, IIf(Me._values.Overall, _OKsymbol, _NGsymbol))

        End If


    End Sub

    ''' <summary>
    ''' Cell keys that SetValue pairs with a row offset. Project and System are the block header,
    ''' Rules to Ok make up one compliance row, and Warning and Overall are the closing cells.
    ''' </summary>
    Private Enum Ckey

        '標題部
        Project = 1001
        System = 1002

        Rules = 1101
        Specification = 1102
        Design = 1103
        Ok = 1104
        Warning = 1201
        Overall = 1301

    End Enum

    ''' <summary>
    ''' Fixed title cells that setSheetTitle writes once without a row offset. Title10001 is filled
    ''' only in simple mode with Excel output.
    ''' </summary>
    Private Enum TitleCkey
        Title001 = 1
        Title011 = 11
        Title012 = 12
        Title013 = 13
        Title014 = 14
        Title021 = 21
        Title10001 = 10001
    End Enum

#Region "構造体"

    ''' <summary>
    ''' One compliance row. For the rows added from the error list, only Rules and Ok are set, so
    ''' Specification and Design stay Nothing.
    ''' </summary>
    Public Structure ListValue
        Public Rules As String          '基準項目
        Public Specification As String  '規定値（テキスト）
        Public Design As String         '設計値（テキスト）
        Public Ok As Boolean            '適合フラグ
    End Structure

    ''' <summary>
    ''' Everything needed to print one system. Overall starts as True and is cleared by any failing
    ''' check except density.
    ''' </summary>
    Public Structure OutputValues
        Public SystemName As String         'システム名
        Public CList As List(Of ListValue)  'ルール値（遵守基準）
        Public Warning As String            '警告メッセージ
        Public Overall As Boolean           '総合評価
    End Structure

#End Region

#End Region

#Region "プライベートメソッド"

    ''' <summary>
    '''     タイトル部のテキスト設定
    ''' </summary>
    ''' <param name="exSheet"></param>
    ''' <remarks></remarks>
    Private Sub setSheetTitle(exSheet As EC.ExSheet)

        ' The sheet heading uses the same resource string as IndexName in the constructor, so the
        ' tab name and the heading match.
        exSheet.SetValue(TitleCkey.Title001, Me.GetString("D0053F0008"))

        exSheet.SetValue(TitleCkey.Title011, Me.GetString("D0095F0000"))
        exSheet.SetValue(TitleCkey.Title012, Me.GetString("D0095F0001"))
        exSheet.SetValue(TitleCkey.Title013, Me.GetString("D0095F0002"))
        exSheet.SetValue(TitleCkey.Title014, Me.GetString("D0095F0003"))
        exSheet.SetValue(TitleCkey.Title021, Me.GetString("D0095F0004"))

        ' The extra quotation wording is written only in simple mode and only when the output is
        ' Excel.
        If RootConstants.IsSimpleMode AndAlso Me.ProcessingMode = OutputMode.Excel Then
            '見積書用文言設定
            exSheet.SetValue(TitleCkey.Title10001, Me.GetString("D0059F0022"))
        End If

    End Sub

#Region "シート出力値の取得"

    ''' <summary>
    ''' 出力すべき値を編集する
    ''' </summary>
    ''' <param name="ts">出力対象のシステム</param>
    ''' <remarks></remarks>
    Private Sub getValues(ts As TubingSystem)

        '変数初期化
        Me._values = New OutputValues

        ' Values are reset for every system. Overall starts True and only failing checks can clear
        ' it, so a system with no failing checks ends with a ✔ verdict.
        With Me._values
            .SystemName = ts.SystemName
            .Warning = ""
            .Overall = True

            .CList = New List(Of ListValue)

            Dim clVal As ListValue

            ' Without check results, no rows are built and Overall stays True. The central-control
            ' row, which is added inside this block, is then left out as well.
            If ts.ErrorCheckClass.Results IsNot Nothing Then
                For Each cid As SystemCheckList.CheckItem In ts.ErrorCheckClass.Results.Values

                    ' Item 1001 produces no row of its own. It only clears the overall verdict,
                    ' and only when the item is an error that is not excused by the margin flag.
                    If cid.ItemKey = 1001 Then

                        '適合/不適合
                        If cid.IsError = True And cid.IsNotErrorWithMargin = False Then
                            .Overall = False
                        End If

                    ElseIf cid.ItemKey <= 10000 Then

                        ' Items 1008 and 1010 are skipped entirely, with no row and no effect on
                        ' Overall, unless the document asks for correction values to be output.
                        If (Me._document.IsOutputCorrectionValue = False) AndAlso (cid.ItemKey = 1008 OrElse cid.ItemKey = 1010) Then
                            Continue For
                        End If

                        '背景温度設定
                        If cid.ItemKey = 1013 OrElse cid.ItemKey = 1078 Then
                            ' The design-condition rows are appended to CList just before this
                            ' item's own row, so they appear directly above it on the sheet.
                            Me.AddDesignConditions(ts, Me._values)
                        End If

                        '項目
                        clVal = New ListValue
                        ' Up to here the row's values come from the check item itself. The Select
                        ' Case below may then replace Specification for specific keys.
                        clVal.Rules = cid.ItemText

                        '規定値,設計値
                        If cid.UnitType > GlobalModule.PhysicalUnitType.none Then

                            '単位変換が必要なもの
                            If cid.ItemKey = 1038 Then
                                'Rev2.0.7
                                ''密度はメートルか、フィート単位以外は NoUnit になる 
                                ''だからフィート以外の場合は必ず＝mとなる
                                Dim designValue As String = ""
                                Dim limitValue As String = ""
                                ' Density is handled separately. Metric values are shown with 3
                                ' decimals. Otherwise the kg/m value is converted to lb/ft and
                                ' shown with 4 decimals, and the document's density unit label is
                                ' appended. A Limit of 0 prints "-" as the specification.
                                If Me._document.UnitSetting.IsDensityMetric Then
                                    designValue = cid.Value.ToString("0.000")
                                    limitValue = cid.Limit.ToString("0.000")
                                Else
                                    Dim m As Decimal = ConvertValue.DensityKgmeter_to_LbFeet(cid.Value)
                                    designValue = m.ToString("0.0000")
                                    m = ConvertValue.DensityKgmeter_to_LbFeet(cid.Limit)
                                    limitValue = m.ToString("0.0000")
                                End If
                                '単位表記
                                Dim unit = Me._document.UnitSetting.LimitDensityUnit
                                '設計値
                                clVal.Design = designValue & " " & unit
                                '規定値
                                clVal.Specification = If(cid.Limit = 0, "-", limitValue & " " & unit)
                            Else '密度以外はアイテムのタイプから取得
                                ' For other unit types, both value and limit are converted from
                                ' the base unit into display text through the document's unit
                                ' setting, and the matching unit label is appended.
                                Dim designValue As String = Me._document.UnitSetting.BaseUnitToUnitText(cid.UnitType, cid.Value, False, False)
                                Dim limitValue As String = Me._document.UnitSetting.BaseUnitToUnitText(cid.UnitType, cid.Limit, False, False)
                                Dim unit = Me._document.UnitSetting.GetUnitText(cid.UnitType, False)
                                '設計値
                                clVal.Design = designValue & " " & unit
                                '規定値
                                clVal.Specification = If(cid.Limit = 0, "-", limitValue & " " & unit)
                            End If

                        Else
                            '単位変換が不要なもの
                            clVal.Design = cid.Value.ToString("F" & cid.DecimalDigits.ToString()) & If(cid.Unit = "", "", " " & cid.Unit)
                            ' Without a unit type, the value is formatted with the item's own
                            ' decimal digits. For example, DecimalDigits 2 turns 3.456 into
                            ' "3.46". A unit is appended only when it is not empty, and a Limit of
                            ' 0 again prints "-".
                            clVal.Specification = If(cid.Limit = 0, "-", cid.Limit & If(cid.Unit = "", "", " " & cid.Unit))

                        End If

                        ' For these keys the specification is rebuilt as a "min - max" range. The
                        ' unit is appended without a space.
                        Select Case cid.ItemKey
                            Case 1013, 1078
                                '容量比率
                                Dim maxValue As Decimal
                                Dim minValue As Decimal
                                ' The capacity-ratio range comes from the system's own minimum and
                                ' maximum ratio, not from the check item's Limit.
                                minValue = ts.GetCapacityRatioMin(Nothing, False)
                                maxValue = ts.GetCapacityRatioMax(Nothing, -99999D, False)

                                '規定値
                                clVal.Specification = minValue.ToString() & " - " & maxValue.ToString() & cid.Unit

                            ' Total rank: the lower bound starts at the outdoor unit's
                            ' TotalRankMin and is replaced by a percentage rank when isCalcZero
                            ' comes back True. If the system has no outdoor master, the
                            ' specification built above is kept.
                            Case 1079
                                '合計ランク番
                                ' 上限下限
                                Dim minValue As Decimal = Nothing
                                Dim maxValue As Decimal = Nothing
                                Dim ou = ts.GetSystemOuMaster()

                                If ou IsNot Nothing Then
                                    '下限取得
                                    minValue = ou.TotalRankMin
                                    Dim isCalcZero As Boolean = False
                                    Dim ceratioMin As Decimal = ts.GetCapacityRatioMin(Nothing, isCalcZero)
                                    If isCalcZero Then
                                        minValue = ou.GetRankParcent(ceratioMin, False)
                                    End If
                                    '上限
                                    maxValue = ts.GetCapacityRankMax(Nothing, -99999D)

                                    '規定値
                                    clVal.Specification = minValue.ToString() & " - " & maxValue.ToString()

                                End If

                            ' Without a main tube, the charge-pressure items are cleared of their
                            ' error flag before Ok is derived below, so they print as passing.
                            Case 1046, 1047
                                'チャージ圧
                                If ts.MainTube Is Nothing Then
                                    cid.IsError = False     '管長0m
                                End If

                            ' These keys take their range from the item's limit pair, Limit1 as
                            ' the lower and Limit2 as the upper bound.
                            Case 1089, 1090

                                Dim minValue As Decimal = cid.LimitItem.Limit1
                                Dim maxValue As Decimal = cid.LimitItem.Limit2

                                '規定値
                                clVal.Specification = minValue.ToString() & " - " & maxValue.ToString() & cid.Unit

                            Case 1003

                                ' The range replaces the earlier specification only when both
                                ' bounds are non-zero. If either bound is 0, the single-limit text
                                ' built above stays.
                                Dim minValue As Decimal = CDec(cid.LowerLimit)
                                Dim maxValue As Decimal = CDec(cid.UpperLimit)
                                If minValue <> Decimal.Zero AndAlso
                                   maxValue <> Decimal.Zero Then
                                    clVal.Specification = minValue.ToString() & " - " & maxValue.ToString() & cid.Unit
                                End If

                        End Select

                        ' The verdict follows the item's error flag, after any change made in the
                        ' Select Case above.
                        clVal.Ok = Not cid.IsError

                        '室内機接続基準
                        If cid.ItemKey = 1077 Then
                            ' Items 1077 and 1083 always print as passing, whatever their error
                            ' flag says.
                            clVal.Ok = True
                        End If

                        'RAC Assy
                        If cid.ItemKey = 1083 Then
                            clVal.Ok = True
                        End If

                        .CList.Add(clVal)

                        '密度以外
                        If cid.ItemKey <> 1038 AndAlso
                            clVal.Ok = False Then

                            .Overall = False

                        End If
                    End If
                Next

                ' The central-control row exists only outside simple mode and outside quotation
                ' mode. Its failure clears Overall like any other row.
                If RootConstants.IsSimpleMode = False AndAlso Me._isQuotationMode = False Then
                    Dim clValControl As New ListValue
                    clValControl.Rules = Me.GetString("D0001F0546")
                    clValControl.Ok = True '被制御ユニット数上限

                    If ts.ErrorCheckClass.isErrorCentralControl Then
                        clValControl.Ok = False
                    End If

                    .CList.Add(clValControl)
                    If clValControl.Ok = False Then .Overall = False

                End If
            End If

            '警告で出力するエラー一覧
            Dim isPipeSize As Boolean = False '管径
            Dim isRatio As Boolean = False     '容量比

            ' The warning-list scan runs only when the overall verdict already failed. A passing
            ' system therefore never gets these extra rows or a warning text.
            If .Overall = False Then

                For Each er As ErrorListItem In ts.ErrorLists
                    ' Only warning-level and LMT-level entries are considered. Several matching
                    ' entries still add at most one pipe-size row and one ratio row, because the
                    ' flags only record presence.
                    If er.ErrorLevel = ErrorLevelKeys.Warning Or er.ErrorLevel = ErrorLevelKeys.LMT Then

                        Select Case er.ErrorTypeKey
                            Case ErrorListTypeKeys.SuctionGas, ErrorListTypeKeys.DischargeGas,
                                 ErrorListTypeKeys.LiquidGas, ErrorListTypeKeys.IsolationGas,
                                 ErrorListTypeKeys.CollectiveHeaderPortToUnit,
                                 ErrorListTypeKeys.CollectiveHeaderPortToHeader
                                isPipeSize = True

                            Case ErrorListTypeKeys.CapacityRatio,
                                 ErrorListTypeKeys.BranchCapacityRatio,
                                 ErrorListTypeKeys.SystemCapacityRatio,
                                 ErrorListTypeKeys.IndoorUnitCapacityRatio
                                isRatio = True

                            Case ErrorListTypeKeys.RefrigerantTypeViolation
                                ' A refrigerant-type violation counts as a ratio problem only when
                                ' its message equals the resource string that is also used as the
                                ' ratio row's label.
                                If er.ErrorMessage = Me.GetString("D0063M0030") Then
                                    'バルブの場合（薄膜流量制御ユニットの追加)
                                    isRatio = True
                                End If

                            Case Else
                        End Select
                    End If
                Next

                If isPipeSize Then
                    '管径違いあり (警告より)
                    .CList.Add(New ListValue With {
                        .Rules = Me.GetString("D0095F0005"),
                        .Ok = False})
                End If

                If isRatio Then
                    '容量比率の指定未入力あり (警告より)
                    .CList.Add(New ListValue With {
                        .Rules = Me.GetString("D0063M0030"),
                        .Ok = False})
                End If


                ' The warning text is the formatted resource string with the system name inserted.
                ' It is set only on this failing path, so passing systems keep an empty warning.
                .Warning = String.Format(Me.GetString("D0059F0002"), ts.SystemName)

            End If

        End With

    End Sub

    ''' <summary>
    ''' 一時設定項目編集
    ''' </summary>
    ''' <param name="title">項目名</param>
    ''' <param name="value">設計値（単位込み）</param>
    ''' <param name="min">下限値</param>
    ''' <param name="max">上限値</param>
    ''' <param name="unit">単位</param>
    ''' <returns>一時設定項目</returns>
    ''' <remarks></remarks>
    Private Function SetTempListValue(title As String, value As Nullable(Of Decimal), min As Decimal, max As Decimal, Optional unit As String = "") As ListValue

        ' Builds one design-condition row. The range is shown as "min - max", and the design value
        ' is checked against that range inclusively.
        Dim clVal As New ListValue

        Dim decimalDigit As Integer = 0
        ' When no unit is given, the row is treated as a temperature: the document's
        ' absolute-temperature unit label is used with 1 decimal. With an explicit unit such as
        ' "%", no decimals are kept.
        If String.IsNullOrEmpty(unit) Then
            unit = Me._document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.absolute_temperature, False)
            decimalDigit = 1
        End If

        clVal.Rules = title
        ' For example, a temperature min of 10.04 and a max of 43 are rounded to 10.0 and 43.0,
        ' and the unit label is appended to each bound.
        clVal.Specification = String.Format("{0} - {1}", Math.Round(min, decimalDigit).ToString("0." & New String("0"c, decimalDigit)) & unit,
                                                         Math.Round(max, decimalDigit).ToString("0." & New String("0"c, decimalDigit)) & unit)

        clVal.Ok = True
        If value.HasValue Then
            clVal.Design = Math.Round(value.Value, decimalDigit).ToString("0." & New String("0"c, decimalDigit)) & unit
            ' The unrounded value is compared with the bounds, so a value just outside a bound
            ' fails even when its rounded text equals that bound.
            If value.Value < min OrElse max < value.Value Then
                '差があれば エラー
                clVal.Ok = False
            End If
        Else
            ' Without a value, only the unit label is shown and the row stays passing.
            clVal.Design = unit
        End If

        Return clVal
    End Function

    Private Sub SetTempListValue(item As ListValue, value As Decimal, min As Decimal, max As Decimal, Optional unit As String = "")
        Dim decimalDigit = 0
        If value < min OrElse max < value Then
            '差があれば エラー
            item.Ok = False

            If String.IsNullOrEmpty(unit) Then
                unit = Me._document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.absolute_temperature, False)
                decimalDigit = 1
            End If

            item.Design = Math.Round(value, decimalDigit).ToString("0." & New String("0"c, decimalDigit)) & unit
        End If

    End Sub

    ''' <summary>
    ''' 背景温度出力
    ''' </summary>
    ''' <param name="ts"></param>
    ''' <param name="values"></param>
    ''' <remarks></remarks>
    Private Sub AddDesignConditions(ts As TubingSystem, values As OutputValues)

        ' sysClass stays Nothing when the system has no division. That also rules out the
        ' fresh-air branch below.
        Dim sysClass As FixedSystemDivision = Nothing
        If ts.SystemDivision IsNot Nothing Then
            sysClass = ts.SystemDivision
        End If
        Dim ouMaster As FixedOutdoorUnit
        ' The outdoor master comes from the large-unit detail when the system is a large PAC.
        ' Otherwise it is the first outdoor unit's master, replaced by SetOutdoorUnit when that is
        ' set.
        If ts.isLargePAC Then
            ouMaster = ts.LargePACDetail.OutdoorUnit
        Else
            ouMaster = ts.OutdoorUnits.First.Master

            If ts.SetOutdoorUnit IsNot Nothing Then
                ouMaster = ts.SetOutdoorUnit
            End If
        End If
        Dim OverrideLimit = ts.LimitOverrides
        ' values is a structure passed by value, but its CList points to the same list as
        ' Me._values.CList, so the rows added here reach the caller.
        Dim docUnitSetting = ts.Document.UnitSetting
        Dim limitDB_min, limitDB_max As Decimal
        Dim title As String = ""
        Dim designValue As Decimal = 0
        limitDB_min = 0
        limitDB_max = 0
        title = Me.GetString("D0059F0011")
        designValue = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, ts.OuterDesignCondition.DB.Cooling)

        'IDU吸込WB Rev3.0.13 ts.InnerDesignCondition.WB.Cooling
        Dim ideWBC = ts.InnerDesignCondition.WB.Cooling
        ' The loop keeps the lowest indoor wet-bulb cooling value of the system condition and all
        ' indoor units. For example, a system value of 19 and units at 18 and 20 give 18. That
        ' value selects the outdoor cooling limits.
        For Each unit As IndoorUnit In ts.IndoorUnits
            If Not (unit.Temperature.WB.Cooling < ideWBC) Then
                Continue For
            End If
            ideWBC = unit.Temperature.WB.Cooling
        Next
        'テーブル設定値取得
        FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.OUTemperatureCelsiusCoolingMax, ideWBC,
                                            sysClass, ouMaster, OverrideLimit,
                                            docUnitSetting, limitDB_min, limitDB_max, ts.IsHighAmbient, 0, Nothing, False)

        ' The lookup fills limitDB_min and limitDB_max in base units. They are converted to the
        ' display temperature unit so they match designValue before the comparison.
        limitDB_min = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, limitDB_min)
        limitDB_max = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, limitDB_max)

        values.CList.Add(SetTempListValue(title, designValue, limitDB_min, limitDB_max))

        title = Me.GetString("D0059F0012")
        ' The heating limits are looked up with the same lowest wet-bulb value and outdoor master
        ' as the cooling row. The two limit variables are reused, so each lookup overwrites the
        ' previous one.
        designValue = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, ts.OuterDesignCondition.WB.Heating)
        'ouがどのOUか不明(ts.OutdoorUnits.First.Master)

        'テーブル設定値取得
        FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.OUTemperatureCelsiusWBHeatingMax, ideWBC,
                                            sysClass, ouMaster, OverrideLimit,
                                            docUnitSetting, limitDB_min, limitDB_max, ts.IsHighAmbient, 0, Nothing, False)

        limitDB_min = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, limitDB_min)
        limitDB_max = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, limitDB_max)

        values.CList.Add(SetTempListValue(title, designValue, limitDB_min, limitDB_max))

        Dim isFreshAirTFA As Boolean = False
        If sysClass IsNot Nothing Then
            ' Only the SC subcategory switches the rows from indoor design conditions to fresh-air
            ' conditions.
            If sysClass.SystemSubCategoryKey = CInt(GlobalModule.SystemDivisionSubCategoryKeys.SC) Then
                isFreshAirTFA = True
            End If
        End If
        If isFreshAirTFA Then

            ' The fresh-air row is labelled with the same resource string as the indoor wet-bulb
            ' row, but its value comes from the fresh-air wet-bulb cooling condition.
            title = Me.GetString("D0059F0008")
            designValue = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, ts.FreshAirCondition.WB.Cooling)

            FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.FreshAirTemperatureCelsiusDBCoolingMax, 0,
                                                sysClass, ouMaster, OverrideLimit,
                                                docUnitSetting, limitDB_min, limitDB_max, ts.IsHighAmbient, 0, Nothing, False)

            limitDB_min = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, limitDB_min)
            limitDB_max = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, limitDB_max)

            values.CList.Add(SetTempListValue(title, designValue, limitDB_min, limitDB_max))

            title = Me.GetString("D0059F0010")
            designValue = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, ts.FreshAirCondition.DB.Heating)
            FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.FreshAirTemperatureCelsiusDBHeatingMax, 0,
                                                sysClass, ouMaster, OverrideLimit,
                                                docUnitSetting, limitDB_min, limitDB_max, ts.IsHighAmbient, 0, Nothing, False)
            'Rev4.20 追加 Ts全体Unit数を渡し、制御基板選択で値を変える処理に対応。
            If ts.ApplyUTypeAFA_NewLogic Then
                ' When the new logic applies, the limits are fetched again with the system's
                ' control-board count. This overwrites the first lookup's result before the
                ' conversion below.
                FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.FreshAirTemperatureCelsiusDBHeatingMax, 0,
                                                sysClass, ouMaster, OverrideLimit,
                                                docUnitSetting, limitDB_min, limitDB_max, ts.IsHighAmbient, ts.ControlBoardCount(False), Nothing, False)
            End If

            limitDB_min = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, limitDB_min)
            limitDB_max = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, limitDB_max)

            values.CList.Add(SetTempListValue(title, designValue, limitDB_min, limitDB_max))

        Else

            title = Me.GetString("D0059F0007")
            designValue = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, ts.InnerDesignCondition.DB.Cooling)

            FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.IndoorTemperatureCelsiusCooling, 0,
                                                sysClass, ouMaster, OverrideLimit,
                                                docUnitSetting, limitDB_min, limitDB_max, ts.IsHighAmbient, 0, Nothing, False)

            limitDB_min = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, limitDB_min)
            limitDB_max = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, limitDB_max)

            values.CList.Add(SetTempListValue(title, designValue, limitDB_min, limitDB_max))

            title = Me.GetString("D0059F0008")
            designValue = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, ts.InnerDesignCondition.WB.Cooling)
            ' The outdoor dry-bulb cooling value is passed in base units, not converted, as the
            ' key for the indoor wet-bulb limits.
            Dim OutDesignValue As Decimal = ts.OuterDesignCondition.DB.Cooling
            FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.IndoorTemperatureCelsiusWBCooling, OutDesignValue,
                                                  sysClass, ouMaster, OverrideLimit,
                                                  docUnitSetting, limitDB_min, limitDB_max, ts.IsHighAmbient, 0, Nothing, False)

            limitDB_min = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, limitDB_min)
            limitDB_max = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, limitDB_max)

            values.CList.Add(SetTempListValue(title, designValue, limitDB_min, limitDB_max))

            title = Me.GetString("D0059F0009")

            ' Humidity is neither converted nor given a temperature unit. Its limits stay as
            ' returned, and the row gets "%" with no decimals.
            designValue = ts.InnerDesignCondition.RH.Cooling
            FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.IndoorHum,
                                                  0,
                                                  sysClass, ouMaster, OverrideLimit,
                                                  docUnitSetting, limitDB_min, limitDB_max, ts.IsHighAmbient, 0, Nothing, False)

            values.CList.Add(SetTempListValue(title, designValue, limitDB_min, limitDB_max, "%"))

            title = Me.GetString("D0059F0010")
            designValue = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, ts.InnerDesignCondition.DB.Heating)
            ' Only the indoor heating lookup also receives the tubing system itself.
            FixedDatas.GetDesignConditionMinMax(GlobalModule.DesignConditionTypes.IndoorTemperatureCelsiusHeating, 0,
                                                  sysClass, ouMaster, OverrideLimit,
                                                  docUnitSetting, limitDB_min, limitDB_max, ts.IsHighAmbient, 0, ts, False)

            limitDB_min = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, limitDB_min)
            limitDB_max = Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.absolute_temperature, limitDB_max)

            values.CList.Add(SetTempListValue(title, designValue, limitDB_min, limitDB_max))


        End If

    End Sub


#End Region


#End Region
End Class
