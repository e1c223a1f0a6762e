' Validates sheet and file names, assembles the report sheets into an output book, backs up and
' restores the report selection and profile option states, and totals the estimated page count.
' GetOutputReportBook takes its sheets from GetOutputReportSheets, which walks printItemList three
' times and uses addReportItems to regroup runs of multi reports by tubing system.
' BackupNowSetting and BackupNowProfile fill a CheckedListBox and an OutputProfile that
' ResetNowSetting later reads back by position and report number. Page counting shares
' _outputSystemKeys, _pageCntReport, _indexReport and _toalPageCnt, so getOutputSystemKeys must
' run before any count, as ResetNowSetting does.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms.ListBox
Imports System.Windows.Forms.CheckedListBox
Imports System.ComponentModel
Imports System.Drawing
Imports Belnedex.ExBook.EC
Imports System.IO
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Partial Public Class PrintDialog
    Inherits DialogBase

#Region "Local variables"

#End Region

#Region "Search in folder, check validity, reset, load user settings"

    ''' <summary>
    ''' With a non-empty name only that name is checked; with the empty default each system's
    ''' FullName is checked, from all items when allSystem is set or else from the checked items,
    ''' stopping at the first failure. An explicit empty name behaves exactly like the omitted one,
    ''' and with no systems to check the result is True.
    ''' </summary>
    Private Function checkExSheetName(Optional name As String = "", Optional allSystem As Boolean = False) As Boolean
        ' Starts as the given name for the single-name case; in the loops it holds the last name
        ' checked, which is the failing one because the loop exits on failure.
        Dim exName As String = name
        Dim isOk As Boolean = True
        Select Case name
            Case ""
                If allSystem Then
                    For Each system As OutputTubingSystem In systemSelectList.Items
                        exName = system.FullName
                        isOk = TextTools.CheckExSheetName(exName)
                        If Not isOk Then Exit For
                    Next
                Else
                    For Each system As OutputTubingSystem In systemSelectList.CheckedItems
                        exName = system.FullName
                        isOk = TextTools.CheckExSheetName(exName)
                        If Not isOk Then Exit For
                    Next
                End If
            Case Else
                isOk = TextTools.CheckExSheetName(name)
        End Select

        If Not isOk Then
            ' The quoted failing name and the space-joined list of invalid characters become the
            ' two format arguments of the warning text.
            Dim title As String = String.Format(Me.getString("D0004F0024") + " '{0}'", exName)
            Dim illegalChars As String = String.Join(" ", TextTools.InvalidExSheetChars)
            MessageBox.Show(String.Format(Me.getString("D0053M0009"), title, illegalChars), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same pattern as checkExSheetName, using the file-name rules and invalid character set.
    ''' </summary>
    Private Function checkFileName(ByVal name As String) As Boolean
        If Not TextTools.CheckFileName(name) Then
            Dim title As String = String.Format(Me.getString("D0001F0009") + " '{0}'", name)
            Dim illegalChars As String = String.Join(" ", TextTools.InvalidFileChars)
            MessageBox.Show(String.Format(Me.getString("D0053M0009"), title, illegalChars), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the key list as a new instance from the checked systems in list order, skipping
    ''' Nothing entries; sheets that were given the previous list keep that old instance.
    ''' </summary>
    Private Sub getOutputSystemKeys()
        _outputSystemKeys = New List(Of Integer)
        For Each system As OutputTubingSystem In systemSelectList.CheckedItems
            If system IsNot Nothing Then
                _outputSystemKeys.Add(system.Key)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens the template from the application's startup folder, then adds the sheets in the order
    ''' GetOutputReportSheets returns them, leaving out any sheet of type ReportSheetOf_19 whichever
    ''' report it came from.
    ''' </summary>
    Private Function GetOutputReportBook(outFileName As String) As ReportBook

        Me.Refresh()
        Dim templateFile As String = Path.Combine(Application.StartupPath, _templateFileName)
        Dim rptBook As ReportBook = New ReportBook(templateFile, outFileName)
        Dim sheets As List(Of ReportSheet) = GetOutputReportSheets()
        For Each sheet As ReportSheet In sheets
            If TypeOf (sheet) Is ReportSheetOf_19 Then Continue For
            rptBook.Add(sheet)
        Next
        Return rptBook

    End Function

    ''' <summary>
    ''' Orders sheets in three passes over printItemList: non-CAD reports other than 25, then the
    ''' reports isCADReport flags, then the output-flagged sheets of report 25. In the first two
    ''' passes consecutive IsMulti items are buffered and merged by addReportItems when a single
    ''' item or the pass end arrives. Example: multi A, multi B, single C gives the sheets of A and
    ''' B regrouped by system, then C's sheets.
    ''' </summary>
    Private Function GetOutputReportSheets() As List(Of ReportSheet)

        Dim Sheets As New List(Of ReportSheet)
        Dim sortRpts As New List(Of List(Of ReportSheet))

        Dim isOutputSubmittalIndex As Boolean = False
        With printItemList.Items
            For i As Integer = 0 To .Count - 1

                Dim rptObj As ReportObject = TryCast(.Item(i), ReportObject)
                If rptObj Is Nothing Then Continue For
                ' Once item 1 is reached the flag stays True for it and every later item; items
                ' before it get False.
                If rptObj.No = 1 Then isOutputSubmittalIndex = True
                If rptObj.No = 19 Then Continue For

                ' Runs for every item except 19, including the CAD and 25 items skipped next, so
                ' their sheets are already prepared when the later passes, which do not call
                ' SetReportInfo, pick them up.
                SetReportInfo(rptObj, isOutputSubmittalIndex)
                If isCADReport(rptObj.No) OrElse rptObj.No = 25 Then Continue For
                'CAD図面以外の報告書
                If rptObj.IsMulti Then
                    sortRpts.Add(rptObj.Reports)
                Else
                    If sortRpts.Count > 0 Then
                        Sheets.AddRange(addReportItems(sortRpts))
                        sortRpts = New List(Of List(Of ReportSheet))
                    End If
                    Sheets.AddRange(rptObj.Reports)
                End If
            Next

            'CAD図面の追加
            If sortRpts.Count > 0 Then
                ' Flushes a run of multi reports still buffered at the end of the first pass and
                ' starts the CAD pass with an empty buffer.
                Sheets.AddRange(addReportItems(sortRpts))
                sortRpts = New List(Of List(Of ReportSheet))
            End If

            ' The CAD pass reuses the same buffering and flushing rules, in item order.
            For i As Integer = 0 To .Count - 1
                Dim rptObj As ReportObject = TryCast(.Item(i), ReportObject)
                If rptObj Is Nothing Then Continue For
                If isCADReport(rptObj.No) = False Then Continue For
                If rptObj.IsMulti Then
                    sortRpts.Add(rptObj.Reports)
                Else
                    If sortRpts.Count > 0 Then
                        Sheets.AddRange(addReportItems(sortRpts))
                        sortRpts = New List(Of List(Of ReportSheet))
                    End If
                    Sheets.AddRange(rptObj.Reports)
                End If
            Next
            'CAD図面の追加
            If sortRpts.Count > 0 Then
                Sheets.AddRange(addReportItems(sortRpts))
                sortRpts = New List(Of List(Of ReportSheet))
            End If

            ' The last pass expects every sheet of report 25 to be a ReportSheetOf_25, since the
            ' loop variable casts each element; sheets without IsOutput are dropped and these
            ' sheets are not regrouped.
            For i As Integer = 0 To .Count - 1
                Dim rptObj As ReportObject = TryCast(.Item(i), ReportObject)
                If rptObj Is Nothing Then Continue For
                If rptObj.No <> 25 Then Continue For
                For Each sheet As ReportSheetOf_25 In rptObj.Reports
                    If sheet.IsOutput Then
                        Sheets.Add(sheet)
                    End If
                Next
            Next
        End With
        Return Sheets

    End Function

    ''' <summary>
    ''' True only for 32, 33 and 34; every other number, including 25, counts as non-CAD.
    ''' </summary>
    Private Function isCADReport(ByVal reportNo As ReportNo) As Boolean
        Select Case reportNo
            Case 32, 33, 34
                Return True
            Case Else
                Return False
        End Select
    End Function


    ''' <summary>
    ''' #Ref.3720 出力する配管システムの並び順を配管システムの並び順に揃える
    ''' </summary>
    Private Function addReportItems(sortRpts As List(Of List(Of ReportSheet))) As List(Of ReportSheet)
        ' Buckets every buffered sheet by its tubing system's IndexOf in a SortedList, so output
        ' follows ascending index while sheets with equal index keep arrival order. Example: A1
        ' (index 2), A2 (0), then B1 (2), B2 (0) yields A2, B2, A1, B1.
        Dim Sheets As New List(Of ReportSheet)
        Dim lists As New SortedList(Of Integer, List(Of ReportSheet))
        For Each sortList As List(Of ReportSheet) In sortRpts
            For Each sheet As ReportSheet In sortList
                ' The cast requires each sheet's TubingSystem to derive from this
                ' FixedKeyObjectItemBase type; any other type throws.
                Dim key As Integer = CType(sheet.TubingSystem, FixedKeyObjectItemBase(Of TubingSystems, Integer, TubingSystem)).IndexOf
                If Not lists.ContainsKey(key) Then lists(key) = New List(Of ReportSheet)
                lists.Item(key).Add(sheet)
            Next
        Next
        For Each sortList As List(Of ReportSheet) In lists.Values
            Sheets.AddRange(sortList)
        Next
        Return Sheets

    End Function

    ''' <summary>
    ''' Tabs are matched by Name; only the profile tab disables and greys the item list and
    ''' select-all and sets _OutputFrom to FromProfile, while any other tab restores them and
    ''' FromElse.
    ''' </summary>
    Private Sub ControlTemplatesList(ByVal SelectedTabPage As TabPage)
        Dim rptEnable As Boolean = True
        Dim BackColor As Color = SystemColors.Window
        _OutputFrom = OutputFrom.FromElse

        If SelectedTabPage.Name = outputProfileTabPage.Name Then
            rptEnable = False
            BackColor = Color.LightGray
            _OutputFrom = OutputFrom.FromProfile
        End If

        With printItemSelectList
            .Enabled = rptEnable
            .BackColor = BackColor
        End With
        Me.selectAllCheck.Enabled = rptEnable
    End Sub

    '============================================================
    'Backup&Reset now info
    '============================================================
    Private Sub BackupNowSetting(ByRef bkSelList As CheckedListBox, ByRef bkNowProfile As OutputProfile)

        ' Copies each entry into bkSelList as a new object whose index is ii and copies its check
        ' state to index ii, which assumes bkSelList starts empty and every entry is a
        ' ReportObject or SubReportObject so positions line up.
        With bkSelList
            .BeginUpdate()
            For ii As Integer = 0 To printItemSelectList.Items.Count - 1

                Dim rptItem As ReportObject = TryCast(printItemSelectList.Items(ii), ReportObject)
                If rptItem Is Nothing Then
                    Dim subRptItem As SubReportObject = TryCast(printItemSelectList.Items(ii), SubReportObject)
                    If subRptItem Is Nothing = False Then
                        .Items.Add(New SubReportObject(subRptItem.MainNo, ii, subRptItem.OptionIndex, subRptItem.Name))
                        .SetItemCheckState(ii, printItemSelectList.GetItemCheckState(ii))
                    End If
                Else
                    Dim newRptItem As New ReportObject(rptItem.No, ii, rptItem.Name)
                    newRptItem.FixedChecked = rptItem.FixedChecked
                    newRptItem.IsMulti = rptItem.IsMulti
                    newRptItem.OptionPanel = rptItem.OptionPanel
                    newRptItem.Reports = rptItem.Reports
                    newRptItem.Options = rptItem.Options
                    .Items.Add(newRptItem)
                    .SetItemCheckState(ii, printItemSelectList.GetItemCheckState(ii))

                    ' Option states are saved positionally under the report number, replacing any
                    ' earlier snapshot; ResetNowSetting reads them back by the same position.
                    Dim backupChecked As New List(Of Boolean)
                    For Each op As OptionCheckBox In newRptItem.Options
                        backupChecked.Add(op.Checked)
                    Next

                    If bkNowProfile.OptionState.ContainsKey(rptItem.No) Then
                        bkNowProfile.OptionState.Item(rptItem.No) = backupChecked
                    Else
                        bkNowProfile.OptionState.Add(rptItem.No, backupChecked)
                    End If
                End If
            Next
            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds IsOutput and OptionState from the top-level tree nodes. A report node records its
    ''' check state and, when checked, its children's states; a sub-report node writes its check
    ''' state into its main report's option list at OptionIndex. Unchecked reports store no option
    ''' list, so a restore falls back to defaults for them.
    ''' </summary>
    Private Sub BackupNowProfile(ByRef bkNowProfile As OutputProfile)

        bkNowProfile.IsOutput = New Dictionary(Of Integer, Boolean)
        bkNowProfile.OptionState = New Dictionary(Of Integer, List(Of Boolean))

        For Each treeNode As TreeNode In profileTreeView.Nodes
            Dim rptItem As ReportObject = TryCast(treeNode.Tag, ReportObject)
            If rptItem Is Nothing Then
                Dim subItem As SubReportObject = TryCast(treeNode.Tag, SubReportObject)
                If subItem Is Nothing Then
                Else
                    Dim mainRptItem As ReportObject = Nothing
                    For Each mainNode As TreeNode In profileTreeView.Nodes
                        Dim mainCheck As ReportObject = TryCast(mainNode.Tag, ReportObject)
                        If mainCheck Is Nothing = False AndAlso mainCheck.No = subItem.MainNo Then
                            mainRptItem = mainCheck
                            Exit For
                        End If
                    Next

                    ' A sub-report with no matching main report node ends the whole backup here,
                    ' so nodes after it are not recorded.
                    If mainRptItem Is Nothing Then Exit Sub
                    Dim checkList As List(Of Boolean) = Nothing
                    If Not bkNowProfile.OptionState.TryGetValue(mainRptItem.No, checkList) Then checkList = New List(Of Boolean)
                    ' Extends the main report's option list to OptionIndex + 1 entries and sets
                    ' this sub-report's entry. Example: OptionIndex 2 checked on an empty list gives
                    ' [False, False, True]. Entries set by earlier sub-reports are kept.
                    For i As Integer = checkList.Count To subItem.OptionIndex
                        If i = subItem.OptionIndex Then
                            checkList.Add(treeNode.Checked)
                        Else
                            checkList.Add(False)
                        End If
                    Next
                    ' Covers the case where the list already reaches OptionIndex and the loop adds
                    ' nothing. Example: [True, False, False] with OptionIndex 1 checked becomes
                    ' [True, True, False].
                    checkList(subItem.OptionIndex) = treeNode.Checked

                    bkNowProfile.OptionState.Item(mainRptItem.No) = checkList
                End If
            Else
                Dim isOutput As Boolean = treeNode.Checked
                ' Dictionary.Add throws if the same report number appears twice among the
                ' top-level report nodes.
                bkNowProfile.IsOutput.Add(rptItem.No, isOutput)
                If isOutput Then
                    Select Case rptItem.No
                        Case 41
                            ' Report 41's options come from its nested nodes through
                            ' GetCheckStatusNestNode rather than from direct children only.
                            Dim checkList As List(Of Boolean) = GetCheckStatusNestNode(treeNode.Nodes, Nothing)
                            If checkList.Count > 0 Then bkNowProfile.OptionState.Add(rptItem.No, checkList)
                        Case Else
                            Dim checkList As New List(Of Boolean)
                            For Each chNode As TreeNode In treeNode.Nodes
                                checkList.Add(chNode.Checked)
                            Next
                            ' A list is stored only when the node has at least one child.
                            If checkList.Count > 0 Then bkNowProfile.OptionState.Add(rptItem.No, checkList)

                            If bkNowProfile.OptionState.ContainsKey(rptItem.No) Then
                                For Each chNode2 As TreeNode In treeNode.Nodes
                                    bkNowProfile.OptionState.Item(rptItem.No) = checkList
                                Next
                            End If
                    End Select
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Works like BackupNowProfile except that report 41 gets no nested handling and each
    ''' sub-report starts from a new list. Example: two sub-reports at OptionIndex 0 and 2 leave
    ''' only [False, False, state of the second].
    ''' </summary>
    Private Sub BackupNowProfile_Old(ByRef bkNowProfile As OutputProfile)

        bkNowProfile.IsOutput = New Dictionary(Of Integer, Boolean)
        bkNowProfile.OptionState = New Dictionary(Of Integer, List(Of Boolean))

        For Each treeNode As TreeNode In profileTreeView.Nodes
            Dim rptItem As ReportObject = TryCast(treeNode.Tag, ReportObject)
            If rptItem Is Nothing Then
                Dim subItem As SubReportObject = TryCast(treeNode.Tag, SubReportObject)
                If subItem Is Nothing Then
                Else
                    Dim mainRptItem As ReportObject = Nothing
                    For Each mainNode As TreeNode In profileTreeView.Nodes
                        Dim mainCheck As ReportObject = TryCast(mainNode.Tag, ReportObject)
                        If mainCheck Is Nothing = False AndAlso mainCheck.No = subItem.MainNo Then
                            mainRptItem = mainCheck
                            Exit For
                        End If
                    Next

                    If mainRptItem Is Nothing Then Exit Sub
                    Dim checkList As New List(Of Boolean)
                    For i As Integer = checkList.Count To subItem.OptionIndex
                        If i = subItem.OptionIndex Then
                            checkList.Add(treeNode.Checked)
                        Else
                            checkList.Add(False)
                        End If
                    Next
                    checkList(subItem.OptionIndex) = treeNode.Checked

                    bkNowProfile.OptionState.Item(mainRptItem.No) = checkList
                End If
            Else
                Dim isOutput As Boolean = treeNode.Checked
                bkNowProfile.IsOutput.Add(rptItem.No, isOutput)
                If isOutput Then
                    Dim checkList As New List(Of Boolean)
                    For Each chNode As TreeNode In treeNode.Nodes
                        checkList.Add(chNode.Checked)
                    Next
                    If checkList.Count > 0 Then bkNowProfile.OptionState.Add(rptItem.No, checkList)

                    If bkNowProfile.OptionState.ContainsKey(rptItem.No) Then
                        For Each chNode2 As TreeNode In treeNode.Nodes
                            bkNowProfile.OptionState.Item(rptItem.No) = checkList
                        Next
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Restores check states and option values from the backups by index, then recomputes system
    ''' keys, page total and submittal data. bkSelList must have the same length and order as
    ''' printItemSelectList because both are addressed by ii.
    ''' </summary>
    Private Sub ResetNowSetting(ByRef bkSelList As CheckedListBox, ByRef bkNowProfile As OutputProfile)

        printItemSelectList.BeginUpdate()

        Dim isOutputSubmittalIndex As Boolean = False

        For ii As Integer = 0 To bkSelList.Items.Count - 1
            printItemSelectList.SetItemCheckState(ii, bkSelList.GetItemCheckState(ii))

            Dim rptItem As ReportObject = TryCast(bkSelList.Items(ii), ReportObject)
            If rptItem Is Nothing Then
                Dim subRptItem As SubReportObject = TryCast(bkSelList.Items(ii), SubReportObject)
                If subRptItem Is Nothing Then
                Else
                End If
            Else

                ' Same cover-page flag rule as GetOutputReportSheets: True for item 1 and
                ' everything after it.
                If rptItem.No = 1 Then isOutputSubmittalIndex = True

                Dim backupChecked As List(Of Boolean)
                If bkNowProfile.OptionState.ContainsKey(rptItem.No) = False Then
                    backupChecked = New List(Of Boolean)
                Else
                    backupChecked = bkNowProfile.OptionState.Item(rptItem.No)
                End If

                ' Options are restored by position, and any option beyond the saved list gets its
                ' DefaultValue. Example: saved [True] with three options gives True, default,
                ' default; a report with no saved entry gets all defaults.
                Dim optI As Integer = 0
                For Each op As OptionCheckBox In rptItem.Options
                    If (backupChecked.Count - 1) >= optI Then
                        op.Checked = backupChecked(optI)
                    Else
                        op.Checked = op.DefaultValue
                    End If
                    optI += 1
                Next
                SetReportInfo(rptItem, isOutputSubmittalIndex)
            End If

        Next
        ' Keys are rebuilt before the page total because GetPageCntFluctuation hands
        ' _outputSystemKeys to each sheet before counting.
        getOutputSystemKeys()
        getTotalPageCnt()
        reacquireSubmittalDatas()
        printItemSelectList.EndUpdate()

    End Sub

#End Region

#Region "Report sheet methods"

    ''' <summary>
    ''' Adds the Total-mode count of each selected ReportObject that is also in printItemList, but
    ''' only positive counts; report 3 is skipped here. The index report's count is then added
    ''' whenever it is in printItemList, with no sign check, and the total is shown in
    ''' approxPagesLabel.
    ''' </summary>
    Private Sub getTotalPageCnt()
        _toalPageCnt = 0
        For i As Integer = 0 To printItemSelectList.Items.Count - 1
            Dim rptObj As ReportObject = TryCast(printItemSelectList.Items.Item(i), ReportObject)
            If rptObj Is Nothing OrElse rptObj.No = 3 Then Continue For
            Dim cnt As Integer = GetPageCntFluctuation(rptObj, GetPageCntMode.Total)
            If printItemList.Items.Contains(rptObj) AndAlso cnt > 0 Then _toalPageCnt += cnt
        Next
        Dim idxCnt As Integer = GetPageCntFluctuation(_indexReport, GetPageCntMode.AddReport)
        If printItemList.Items.Contains(_indexReport) Then _toalPageCnt += idxCnt

        approxPagesLabel.Text = _toalPageCnt.ToString()
    End Sub


    ''' <summary>
    ''' Reports 16, 17 and 19 always give 0. Report 3 uses GetIndexPageCnt when mode has value 0 or
    ''' is RemoveReport (negated); its other modes fall through to the sheet loop. ChangeOption on a
    ''' report without options gives 0; otherwise the result is the change in pages. Example: a
    ''' sheet going from 4 to 6 pages contributes −4 + 6 = +2.
    ''' </summary>
    Private Function GetPageCntFluctuation(currentRpt As ReportObject, mode As GetPageCntMode) As Integer
        Select Case currentRpt.No
            Case 16, 17, 19
                Return 0
            Case 3
                If mode = 0 Then
                    Return GetIndexPageCnt(mode)
                ElseIf mode = GetPageCntMode.RemoveReport Then
                    Return -GetIndexPageCnt(mode)
                End If
        End Select

        If mode = GetPageCntMode.ChangeOption AndAlso currentRpt.Options.Count <= 0 Then
            Return 0
        ElseIf mode = GetPageCntMode.ChangeOption Then
            'フッダー情報は型が変わった場合にしか設定されない
            getFooterInfo(False)
        End If

        Dim pageCnt As Integer = 0
        For Each sheet In currentRpt.Reports
            ' Only sheets whose BaseSheetName exists in the page-count workbook are counted; the
            ' sheet is then looked up by BaseSheetName unless that is blank.
            If _pageCntReport.ExBook.Sheets.Contains(sheet.BaseSheetName) Then
                Dim pageSheet As ExSheet
                If Not String.IsNullOrWhiteSpace(sheet.BaseSheetName) Then
                    pageSheet = _pageCntReport.ExBook.Sheets.Item(sheet.BaseSheetName)
                Else
                    pageSheet = _pageCntReport.ExBook.Sheets.Item(sheet.SheetName)
                End If

                ' Each counted sheet receives the shared key list instance before GetPageCnt runs.
                sheet.OutputSystemKeys = _outputSystemKeys
                Select Case mode
                    Case GetPageCntMode.AddReport
                        pageCnt += sheet.GetPageCnt(pageSheet, False)
                    Case GetPageCntMode.RemoveReport
                        pageCnt -= sheet.GetPageCnt(pageSheet, False)
                    Case GetPageCntMode.ChangeOption
                        ' The old count is taken before SetReportInfo applies the new options and
                        ' the new count after, so the order of these three steps produces the
                        ' difference.
                        pageCnt -= sheet.GetPageCnt(pageSheet, False)
                        SetReportInfo(currentRpt, sheet, False)
                        pageCnt += sheet.GetPageCnt(pageSheet, True) 'このシートのページ数
                    Case GetPageCntMode.Total
                        pageCnt += sheet.GetPageCnt(pageSheet, True)
                    Case Else
                End Select
            End If
        Next
        ' For every mode except Total, when the index report is output the result also carries the
        ' index report's AddReport count minus its RemoveReport count.
        If mode <> GetPageCntMode.Total AndAlso printItemList.Items.Contains(_indexReport) Then
            pageCnt = pageCnt - GetIndexPageCnt(GetPageCntMode.RemoveReport) 'サブレポートの場合には総ページ数も変動する
            pageCnt = pageCnt + GetIndexPageCnt(GetPageCntMode.AddReport) 'サブレポートの場合には総ページ数も変動する
        End If
        Return pageCnt

    End Function

    ''' <summary>
    ''' Footer information is refreshed once with the cover-page flag, then the three-argument
    ''' overload is applied to each sheet with the same flag.
    ''' </summary>
    Private Sub SetReportInfo(currentRpt As ReportObject, Optional existsCoverPage As Boolean = False)

        'フッダー情報設定
        getFooterInfo(existsCoverPage)

        For Each sheet In currentRpt.Reports
            SetReportInfo(currentRpt, sheet, existsCoverPage)
        Next
    End Sub


#End Region

End Class
