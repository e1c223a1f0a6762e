' Builds the option subtrees shown under each report in the print dialog, applies a saved output
' profile to the report list, and keeps the active profile in step with the full set of report
' numbers. Option nodes are created through AddProfileReportOptionNode, which resolves a string
' code into display text, sets the default check and colours the node by its parent's check state.
' Profiles hold an output flag per report number in IsOutput and a list of option check states in
' OptionState, and those states are matched to options by position. The recursive helpers flatten
' a node tree depth first, so check states and labels line up by index.
Imports ACET.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.Collections.Generic
Imports Belnedex.CadDrawing
Imports VALVIRIO.SystemDrawing.Model.GlobalModule.ReportExtendGroup
Imports Aspose
Imports VALVIRIO.SystemDrawing.ExController

Partial Public Class PrintDialog
    Inherits DialogBase

    ''' <summary>
    ''' Clearing first means a report whose number has no case ends with no option nodes, and
    ''' repeated calls never duplicate nodes. Only the No_4 branch replaces rpt.Options; every other
    ''' branch adds tree nodes and leaves rpt.Options as it was.
    ''' </summary>
    Private Sub AddProfileReportOptionNodes(ByRef rptNode As TreeNode, ByRef rpt As ReportObject)
        rptNode.Nodes.Clear()
        Select Case rpt.No
            Case GlobalModule.ReportNo.No_4
                ' グラビティラックの形状図
                rpt.Options = New List(Of OptionCheckBox)
                ' The gravity rack report gets one OptionCheckBox built around a Nothing CheckBox
                ' and no tree node, so it carries an option entry without a visible child.
                rpt.Options.Add(New OptionCheckBox(CType(Nothing, CheckBox)))
            Case GlobalModule.ReportNo.No_5
                ' スティフィナーラベル
                AddProfileReportOptionNode(rptNode, "D0053F0028", False)
                ' 組立用帳票
                AddProfileReportOptionNode(rptNode, "D0053F0036", False)
            Case GlobalModule.ReportNo.No_7
                ' 個別部品表オプション
                AddProfileReportOptionNode(rptNode, "D0053F0028", False)


            Case GlobalModule.ReportNo.No_8
                ' 構成集計表オプション
                If RootConstants.IsEseerScop Then
                    AddProfileReportOptionNode(rptNode, "D0053F0061", False)
                    AddProfileReportOptionNode(rptNode, "D0053F0030", False)
                End If
                AddProfileReportOptionNode(rptNode, "D0053F0051", False)
                AddProfileReportOptionNode(rptNode, "D0053F0062", False)
            Case GlobalModule.ReportNo.No_23
                '表紙オプション
                AddProfileReportOptionNode(rptNode, "D0066F0020", True)
                AddProfileReportOptionNode(rptNode, "D0066F0021", True)
                AddProfileReportOptionNode(rptNode, "D0066F0022", True)
                AddProfileReportOptionNode(rptNode, "D0066F0023", True)
                AddProfileReportOptionNode(rptNode, "D0066F0024", True)
                AddProfileReportOptionNode(rptNode, "D0066F0025", True)
                AddProfileReportOptionNode(rptNode, "D0066F0026", True)
                AddProfileReportOptionNode(rptNode, "D0066F0027", True)
            Case GlobalModule.ReportNo.No_9, GlobalModule.ReportNo.No_12
                ' 製品図オプション
                AddProfileReportOptionNode(rptNode, "D0053F0037", False)
                AddProfileReportOptionNode(rptNode, "D0053F0038", False)
            Case GlobalModule.ReportNo.No_11
                ' オーダー作成 オプション
                AddProfileReportOptionNode(rptNode, "D0053F0039", False)
                AddProfileReportOptionNode(rptNode, "D0053F0060", False)
            Case GlobalModule.ReportNo.No_37
                AddProfileReportOptionNode(rptNode, "D0053F0039", False)
                AddProfileReportOptionNode(rptNode, "D0053F0060", False)
            Case GlobalModule.ReportNo.No_14
                ' 下請図検図オプション
                AddProfileReportOptionNode(rptNode, "D0053F0039", False)
                AddProfileReportOptionNode(rptNode, "D0053F0037", False)
                AddProfileReportOptionNode(rptNode, "D0053F0060", False)
            Case GlobalModule.ReportNo.No_15
                ' 請求書オプション
                AddProfileReportOptionNode(rptNode, "D0053F0040", False)
            Case GlobalModule.ReportNo.No_32
                ' スティフィナー出図オプション
                AddProfileReportOptionNode(rptNode, "D0002F0078", False)
            Case GlobalModule.ReportNo.No_33, GlobalModule.ReportNo.No_34
                ' 製品図オプション
                AddProfileReportOptionNode(rptNode, "D0053F0037", False)

                ' スティフィナー出図オプション
                AddProfileReportOptionNode(rptNode, "D0002F0078", False)

                ' 帳票33の場合、オプションが一つ追加
                If rpt.No = GlobalModule.ReportNo.No_33 Then
                    ' No_33 gets a third option after the two it shares with No_34.
                    AddProfileReportOptionNode(rptNode, "D0053F0060", False)
                End If
            Case GlobalModule.ReportNo.No_38
                ' 設置図
                For Each sheet As ReportSheet In _instrumentDiagramReport.Reports
                    ' One node per sheet, labelled with the sheet's InstDiagName as it stands
                    ' (convertCode False), so the number of options follows the number of sheets
                    ' in _instrumentDiagramReport.Reports.
                    AddProfileReportOptionNode(rptNode, sheet.InstDiagName, False, False)
                Next sheet
                ' 追加帳票SDOページ図面データ
                SetInstDiagSdoPage(_instrumentDiagramReport)
            Case GlobalModule.ReportNo.No_41
                ' Builds a nested tree by reaching into children by index, so the order of these
                ' calls is part of the structure: each Nodes(n) must already exist when it is
                ' used, and inserting or moving a call shifts every later index.
                AddProfileReportOptionNode(rptNode, "D0104F0032", True)
                AddProfileReportOptionNode(rptNode.Nodes(0), "D0104F0033", True)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0), "D0004F0007", True)
                ' Combined labels are built from several getString results joined with one space
                ' and passed with convertCode False because they are already display text.
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0), getString("D0005F0089") & Space(1) & getString("D0104F0034"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0), getString("D0005F0088") & Space(1) & getString("D0104F0034"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0), getString("D0004F0008") & Space(1) & getString("D0104F0035"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0), getString("D0005F0089") & Space(1) & getString("D0014F0039"), True, False)
                ' Calls from D0004F0007 down to here add indices 0 to 5 under
                ' rptNode.Nodes(0).Nodes(0), so this sixth child is the Nodes(5) that receives its
                ' own children below.
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0), "D0104F0036", True)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5), "D0104F0037", True)
                ' This and the D0005F0088 call become indices 0 and 1 under Nodes(5).Nodes(0),
                ' which the Nodes(0) and Nodes(1) calls that follow address.
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5).Nodes(0), "D0005F0089", True)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0), "D0104F0038", True)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0), "D0104F0039", True)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5).Nodes(0), "D0005F0088", True)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1), "D0104F0038", True)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1), "D0104F0039", True)

                ' Becomes index 1 under Nodes(5), after D0104F0037 at index 0, hence
                ' Nodes(5).Nodes(1) in the next two calls.
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5), "D0024F0007", True)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5).Nodes(1), "D0122F0002", True)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5).Nodes(1), "D0104F0078", True)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5), getString("D0024F0008") & Space(1) & getString("D0122F0002"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5), getString("D0104F0048") & Space(1) & getString("D0104F0049"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5), getString("D0104F0040") & Space(1) & getString("D0104F0041") & Space(1) & getString("D0104F0042"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5), "D0104F0044", True)
                AddProfileReportOptionNode(rptNode.Nodes(0).Nodes(0).Nodes(5), getString("D0005F0089") & Space(1) & getString("D0037F0049") & Space(1) & getString("D0001F1140"), True, False)
                ' Second top-level child, index 1 after D0104F0032 at index 0, and parent of the
                ' remaining branches.
                AddProfileReportOptionNode(rptNode, "D0104F0046", True)
                AddProfileReportOptionNode(rptNode.Nodes(1), getString("D0104F0047") & Space(1) & getString("D0001F0222"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0005F0089") & Space(1) & getString("D0014F0039"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0001F1139") & Space(1) & getString("D0104F0035"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0097F0013") & Space(1) & getString("D0097F0016"), True, False)
                ' ToLower lowercases only the middle part, so the label keeps the first part's
                ' casing.
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0024F0007") & Space(1) & getString("D0097F0013").ToLower() & Space(1) & "(" & getString("D0019F0098") & ")", True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0005F0156") & Space(1) & getString("D0097F0013") & Space(1) & "(" & getString("D0019F0098") & ")", True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0024F0007") & Space(1) & getString("D0097F0013").ToLower() & Space(1) & "(" & getString("D0039F0039") & ")", True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0005F0156") & Space(1) & getString("D0097F0013") & Space(1) & "(" & getString("D0039F0039") & ")", True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0104F0048") & Space(1) & getString("D0104F0049"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), "D0001F0367", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), "D0104F0044", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0104F0053") & Space(1) & getString("D0066F0002"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0104F0054") & Space(1) & getString("D0066F0002"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0104F0056") & Space(1) & getString("D0104F0057") & Space(1) & getString("D0104F0058"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0001F0367") & Space(1) & getString("D0104F0059").ToLower() & Space(1) & getString("D0104F0056").ToLower(), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0104F0061") & Space(1) & getString("D0104F0062"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0104F0064") & Space(1) & getString("D0104F0065"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), getString("D0104F0064") & Space(1) & getString("D0104F0032"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), "D0104F0067", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(0), "D0104F0069", True)
                ' Becomes rptNode.Nodes(1).Nodes(1), after the child added at the start of this
                ' branch.
                AddProfileReportOptionNode(rptNode.Nodes(1), "D0001F0221", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1), getString("D0001F1139") & Space(1) & getString("D0104F0035"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1), getString("D0097F0013") & Space(1) & getString("D0097F0016"), True, False)
                ' Children of Nodes(1).Nodes(1) are indexed in call order: this is index 2, then
                ' D0020F0011 index 3, the next combined label index 4, another combined label
                ' index 5 and D0104F0073 index 6, which the Nodes(2), Nodes(3), Nodes(4) and
                ' Nodes(6) calls below rely on.
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1), getString("D0104F0070") & Space(1) & getString("D0033F0010"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1).Nodes(2), "D0021F0005", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1).Nodes(2), "D0103F0005", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1), "D0020F0011", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1).Nodes(3), "D0039F0039", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1).Nodes(3), getString("D0019F0098") & Space(1) & getString("D0104F0071"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1).Nodes(3), getString("D0019F0098") & Space(1) & getString("D0104F0072"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1), getString("D0104F0064") & Space(1) & getString("D0104F0032"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1).Nodes(4), "D0039F0039", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1).Nodes(4), getString("D0019F0098") & Space(1) & getString("D0104F0071"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1).Nodes(4), getString("D0019F0098") & Space(1) & getString("D0104F0072"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1), getString("D0104F0064") & Space(1) & getString("D0104F0065"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1), "D0104F0073", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1).Nodes(6), "D0001F0473", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1).Nodes(6), "D0001F0474", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1).Nodes(6), "D0104F0074", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1), "D0104F0067", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1), "D0104F0069", True)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1), getString("D0001F0268") & Space(1) & getString("D0033F0010") & Space(1) & getString("D0104F0079"), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1), getString("D0081F0048") & Space(1) & getString("D0001F0268").ToLower() & Space(1) & getString("D0001F1140").ToLower(), True, False)
                AddProfileReportOptionNode(rptNode.Nodes(1).Nodes(1), getString("D0033F0021") & Space(1) & getString("D0104F0076") & Space(1) & getString("D0104F0077"), True, False)
        End Select
    End Sub

    ''' <summary>
    ''' Keys are "Opt" plus one more than the current child count, so they restart at Opt1 in every
    ''' parent collection and are unique only among siblings; a third child, for example, gets
    ''' "Opt3". rptNode is passed ByRef but only read.
    ''' </summary>
    Private Sub AddProfileReportOptionNode(ByRef rptNode As TreeNode, _
                                           ByVal stringCode As String, _
                                           Optional ByVal defaultValue As Boolean = False, _
                                           Optional ByVal convertCode As Boolean = True)
        Dim coll As TreeNodeCollection = rptNode.Nodes
        Dim option1 As TreeNode = Nothing
        ' convertCode True treats stringCode as a code resolved by getString; False uses it
        ' verbatim as the label.
        If (convertCode = True) Then
            option1 = coll.Add("Opt" + (coll.Count + 1).ToString, getString(stringCode))
        Else
            option1 = coll.Add("Opt" + (coll.Count + 1).ToString, stringCode)
        End If
        option1.Checked = defaultValue
        ' Every option node gets the same light-yellow background (255, 255, 192), while its text
        ' colour follows the parent.
        option1.BackColor = Color.FromArgb(255, 255, 192)
        ' The text colour follows the parent report node's check state at creation time, not the
        ' option's own default.
        SetOptionColor(option1, rptNode.Checked)

        ' Tag keeps the default value on the node alongside Checked.
        option1.Tag = defaultValue
    End Sub

    ''' <summary>
    ''' True gives the active caption text colour and False the border colour; only ForeColor
    ''' changes, and the check state is left alone.
    ''' </summary>
    Private Sub SetOptionColor(ByRef node As TreeNode, ByVal input As Boolean)
        If input = True Then
            ' 有効な時の文字色
            node.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Else
            ' 無効な時の文字色
            node.ForeColor = System.Drawing.SystemColors.ActiveBorder
        End If
    End Sub


    ''' <summary>出力プロファイルを引数で指定されたプロファイルに一括選択設定</summary>
    ''' <param name="profile">設定するプロファイル</param>
    Private Sub SetOutputProfile(ByVal profile As OutputProfile)
        Dim chkOutputLst As CheckedListBox = Me.printItemSelectList
        Dim itemList As ListBox = Me.printItemList

        ' BeginUpdate on both lists suspends redrawing while every item is changed, and the
        ' matching EndUpdate calls below resume it, so the calls must stay paired.
        chkOutputLst.BeginUpdate()
        itemList.BeginUpdate()

        ' isOutputCover turns True at the No_1 item and stays True for every later item, so items
        ' listed before the cover get False in SetReportInfo; with the cover at index 3, items 0
        ' to 2 see False and items 3 onward see True.
        Dim isOutputCover As Boolean = False

        'チェックボックスの設定
        For listIndex As Integer = 0 To chkOutputLst.Items.Count - 1

            '通常帳票設定
            Dim rptObject As ReportObject = TryCast(chkOutputLst.Items(listIndex), ReportObject)
            ' Items that are not ReportObject, such as SubReportObject entries, are passed over
            ' and keep their current check state.
            If rptObject Is Nothing Then
                '接続帳票設定
                If TypeOf chkOutputLst.Items(listIndex) Is SubReportObject Then
                    'わざと何もしない
                End If
            Else
                If rptObject.No = ReportNo.No_1 Then 'No.1 表紙の場合
                    isOutputCover = True
                End If

                '表紙非活性項目以外の場合
                If rptObject.FixedChecked Is Nothing Then
                    ' Only reports with FixedChecked Nothing follow the profile, and a report
                    ' missing from IsOutput keeps whatever check state it had.
                    If profile.IsOutput.ContainsKey(CInt(rptObject.No)) Then
                        chkOutputLst.SetItemChecked(listIndex, profile.IsOutput.Item(CInt(rptObject.No)))
                    End If
                Else
                    'わざと何もしない
                End If

                'オプションのEnabled設定
                Dim checkStateList As List(Of Boolean)
                ' A report without an OptionState entry gets an empty list, which sends every
                ' option to its default below.
                If profile.OptionState.ContainsKey(CInt(rptObject.No)) Then
                    checkStateList = profile.OptionState.Item(CInt(rptObject.No))
                Else
                    checkStateList = New List(Of Boolean)
                End If

                Dim optionIndex As Integer = 0
                For Each option1 As OptionCheckBox In rptObject.Options
                    ' States are matched by position: with 2 stored states and 3 options, options
                    ' 0 and 1 take the stored values and option 2 falls back to its DefaultValue;
                    ' stored states beyond the option count are ignored.
                    If (checkStateList.Count - 1) >= optionIndex Then
                        option1.Checked = checkStateList.Item(optionIndex)
                        ' For No_38 the state is also pushed to the option's CheckBox.
                        If rptObject.No = ReportNo.No_38 Then
                            option1.CheckBox.Checked = checkStateList.Item(optionIndex)
                        End If
                    Else
                        option1.Checked = option1.DefaultValue
                    End If
                    optionIndex += 1
                Next

                ' Called for each report inside the loop, with the cover flag as it stands at that
                ' item.
                SetReportInfo(rptObject, isOutputCover)
            End If
        Next

        ' Clearing both selections before EndUpdate leaves no item selected once the profile is
        ' applied.
        chkOutputLst.SelectedIndex = -1
        chkOutputLst.EndUpdate()

        itemList.SelectedIndex = -1
        itemList.EndUpdate()

        ' These three calls run once, after every item has been applied and both lists are
        ' redrawn.
        getOutputSystemKeys()
        getTotalPageCnt()

        '倉庫様向け設定
        reacquireSubmittalDatas()
    End Sub

    ''' <summary>
    ''' Applies a profile with the same steps and order as SetOutputProfile: output flags for
    ''' non-fixed reports, positional option states with defaults, the running cover flag, then the
    ''' same follow-up calls.
    ''' </summary>
    Private Sub SetOutputProfile_Old(ByVal profile As OutputProfile)
        Dim chkOutputLst As CheckedListBox = Me.printItemSelectList
        Dim itemList As ListBox = Me.printItemList

        chkOutputLst.BeginUpdate()
        itemList.BeginUpdate()

        Dim isOutputCover As Boolean = False

        'チェックボックスの設定
        For listIndex As Integer = 0 To chkOutputLst.Items.Count - 1

            '通常帳票設定
            Dim rptObject As ReportObject = TryCast(chkOutputLst.Items(listIndex), ReportObject)
            If rptObject Is Nothing Then
                '接続帳票設定
                If TypeOf chkOutputLst.Items(listIndex) Is SubReportObject Then
                    'わざと何もしない
                End If
            Else
                If rptObject.No = ReportNo.No_1 Then 'No.1 表紙の場合
                    isOutputCover = True
                End If

                '表紙非活性項目以外の場合
                If rptObject.FixedChecked Is Nothing Then
                    If profile.IsOutput.ContainsKey(CInt(rptObject.No)) Then
                        chkOutputLst.SetItemChecked(listIndex, profile.IsOutput.Item(CInt(rptObject.No)))
                    End If
                Else
                    'わざと何もしない
                End If

                'オプションのEnabled設定
                Dim checkStateList As List(Of Boolean)
                If profile.OptionState.ContainsKey(CInt(rptObject.No)) Then
                    checkStateList = profile.OptionState.Item(CInt(rptObject.No))
                Else
                    checkStateList = New List(Of Boolean)
                End If

                Dim optionIndex As Integer = 0
                For Each option1 As OptionCheckBox In rptObject.Options
                    If (checkStateList.Count - 1) >= optionIndex Then
                        option1.Checked = checkStateList.Item(optionIndex)
                        If rptObject.No = ReportNo.No_38 Then
                            option1.CheckBox.Checked = checkStateList.Item(optionIndex)
                        End If
                    Else
                        option1.Checked = option1.DefaultValue
                    End If
                    optionIndex += 1
                Next

                SetReportInfo(rptObject, isOutputCover)
            End If
        Next

        chkOutputLst.SelectedIndex = -1
        chkOutputLst.EndUpdate()

        itemList.SelectedIndex = -1
        itemList.EndUpdate()

        getOutputSystemKeys()
        getTotalPageCnt()

        '倉庫様向け設定
        reacquireSubmittalDatas()
    End Sub
    ''' <summary>
    ''' Assigning a new OutputProfiles drops whatever AppConfig held before, so the saved set is
    ''' exactly what Import takes from _activeProfiles.
    ''' </summary>
    Private Sub WriteProfiles()
        _document.AppConfig.OutputProfiles = New OutputProfiles
        _document.AppConfig.OutputProfiles.Import(_activeProfiles)
    End Sub

    ''' <summary>システムで制御している既存帳票を許容して全ての帳票をアクティブプロファイルに追加する　プロファイル表示更新はしない</summary>
    Private Sub AddExcluded()

        '全ての帳票をプロファイルに追加する
        If _activeProfile IsNot Nothing Then
            ' Runs only when _activeProfile is set, and checks every ReportNo value except No_25;
            ' existing entries are left as they are, so repeated calls add nothing new and never
            ' overwrite stored states.
            For Each rptNoEnum As GlobalModule.ReportNo In System.Enum.GetValues(GetType(GlobalModule.ReportNo))

                '帳票No.25は除外
                Dim needTarget As Boolean = True
                If rptNoEnum = ReportNo.No_25 Then
                    needTarget = False
                End If

                If needTarget = True Then

                    '存在しなければアクティブプロファイルに追加
                    If IsExistProfiles(rptNoEnum) = False Then
                        AddToProfile(rptNoEnum)
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>アクティブプロファイルに指定された帳票No.が存在するか</summary>
    ''' <param name="rptNo">存在を調べる帳票No.</param>
    ''' <returns>指定された帳票No.が存在した場合、True</returns>
    Private Function IsExistProfiles(ByVal rptNo As ReportNo) As Boolean
        ' The enum is compared by its integer value, matching the CInt keys used when entries are
        ' added; _activeProfile must be set before this is called.
        Return _activeProfile.IsOutput.ContainsKey(rptNo)
    End Function

    ''' <summary>アクティブプロファイルに指定された帳票を追加</summary>
    ''' <param name="rptNo">追加する帳票No.</param>
    Private Sub AddToProfile(ByVal rptNo As ReportNo)
        ' Callers must check IsExistProfiles first, because Dictionary.Add throws when the key
        ' already exists. New reports start with output off and every option at its DefaultValue.
        Dim rptObj As ReportObject = GetProfileReport(rptNo, 0, Nothing)

        '出力情報
        _activeProfile.IsOutput.Add(CInt(rptObj.No), False)

        'オプション情報
        Dim optionStateList As New List(Of Boolean)
        For Each option1 As OptionCheckBox In rptObj.Options
            optionStateList.Add(option1.DefaultValue)
        Next

        ' Reports with no options get no OptionState entry, and SetOutputProfile then treats them
        ' as having an empty list.
        If optionStateList.Count > 0 Then
            _activeProfile.OptionState.Add(CInt(rptObj.No), optionStateList)
        End If
    End Sub

    ''' <summary>
    ''' Removes No_25, the report AddExcluded skips, from both dictionaries; Dictionary.Remove
    ''' returns False rather than failing when OptionState has no entry for it.
    ''' </summary>
    Private Sub ExcludReport()
        'ＳＣＯＰ用帳票の除外
        If IsExistProfiles(ReportNo.No_25) Then
            _activeProfile.IsOutput.Remove(ReportNo.No_25)
            _activeProfile.OptionState.Remove(ReportNo.No_25)
        End If

    End Sub

    ''' <summary>
    ''' Walks the tree depth first in pre-order, adding each node's Checked before its children's; A
    ''' with children A1 and A2, then B, gives [A, A1, A2, B]. The same list is passed down and
    ''' filled in place, which is why the recursive call's return value is not used.
    ''' </summary>
    Private Function GetCheckStatusNestNode(ByVal collecion As TreeNodeCollection, Optional ByVal list As List(Of Boolean) = Nothing) As List(Of Boolean)

        Dim rtnList As List(Of Boolean) = Nothing

        ' An empty collection returns an empty new list, or the passed list unchanged.
        If list Is Nothing Then
            rtnList = New List(Of Boolean)
        Else
            rtnList = list
        End If

        For Each node As TreeNode In collecion
            rtnList.Add(node.Checked)

            If node.Nodes.Count > 0 Then
                GetCheckStatusNestNode(node.Nodes, rtnList)
            End If
        Next

        Return rtnList
    End Function

    ''' <summary>
    ''' Same walk and order as GetCheckStatusNestNode but collecting Text, so entry i of both lists
    ''' refers to the same node as long as the tree does not change between the calls.
    ''' </summary>
    Private Function GetCheckStatusNestNodeName(ByVal collecion As TreeNodeCollection, Optional ByVal list As List(Of String) = Nothing) As List(Of String)

        Dim rtnList As List(Of String) = Nothing

        If list Is Nothing Then
            rtnList = New List(Of String)
        Else
            rtnList = list
        End If

        For Each node As TreeNode In collecion
            rtnList.Add(node.Text)

            If node.Nodes.Count > 0 Then
                GetCheckStatusNestNodeName(node.Nodes, rtnList)
            End If
        Next

        Return rtnList
    End Function

    ''' <summary>
    ''' Climbs Parent recursively until it reaches a node with no parent; a top-level node is
    ''' returned as itself. node must not be Nothing.
    ''' </summary>
    Private Function GetRootNode(ByVal node As TreeNode) As TreeNode
        Dim rootNode As TreeNode = node

        If node.Parent IsNot Nothing Then
            rootNode = GetRootNode(node.Parent)
        End If

        Return rootNode
    End Function

End Class
