' Moves output-profile choices between OutputProfile objects and the dialog's controls: the grid
' of named profiles, the report/option check tree, and a list of PDF files under SalesData.
' SetProfiles lists the active profiles in the grid and keeps each profile object as cell user
' data. LoadProfile pushes one profile's report flags into the tree and hands each report's option
' children to LoadProfileOption. SaveProfile reads the tree back into _activeProfile. Top-level
' tree nodes are tagged with either a ReportObject or a SubReportObject, and a sub-report's check
' is kept as slot OptionIndex in its main report's option list.
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports C1.Win.C1FlexGrid

Partial Public Class PrintDialog
    Inherits DialogBase

    ''' <summary>
    ''' LoadProfileOption uses this to recognise a Lighting option list. The list matches only when
    ''' it has exactly one more entry than this enum value.
    ''' </summary>
    Private ReadOnly _outdoorIndoorProfileItemCnt As Integer = OutdoorIndoorProfileItems.Ou_NumberOfIndoorUnits


    ''' <summary>
    ''' Refills the sales-data list with the full paths of .pdf files directly under the SalesData
    ''' folder beside the startup path. If the folder does not exist, the list is left empty.
    ''' GetFiles is not recursive here, so subfolders are ignored, and its order is not guaranteed
    ''' to be sorted.
    ''' </summary>
    Private Sub ReadSalesData()
        salesDataList.Items.Clear()
        Dim path As String = FixedDatas.Application_StartupPath & "\SalesData"
        If IO.Directory.Exists(path) Then
            For Each file As String In IO.Directory.GetFiles(path, "*.pdf")
                salesDataList.Items.Add(file)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the profile grid from _activeProfiles. Each profile with a non-blank name gets one
    ''' row, with the name in column 0 and the OutputProfile object as that cell's user data, so the
    ''' object can be read back from the row. _profileNotProcess stays True for the whole rebuild,
    ''' including the row reselection.
    ''' </summary>
    Private Sub SetProfiles()
        With profilesGrid
            _profileNotProcess = True
            ' The selected row is remembered before the grid is cut back to its fixed rows, and it
            ' is restored only if it still exists. For example, with one fixed row, row 4 selected
            ' and two profiles left (rows 1–2, Count 3), the old selection is dropped.
            Dim currentRow As Integer = .Row
            .Rows.Count = .Rows.Fixed
            For Each profile As OutputProfile In _activeProfiles
                ' Blank or whitespace names get no row, so grid row positions can differ from
                ' indexes in _activeProfiles.
                If String.IsNullOrWhiteSpace(profile.Name) Then Continue For
                Dim gridRow As Row = .Rows.Add()
                .SetData(gridRow.Index, 0, profile.Name)
                .SetUserData(gridRow.Index, 0, profile)
            Next
            If currentRow >= 0 AndAlso currentRow < .Rows.Count Then
                .Row = currentRow
            End If
            _profileNotProcess = False
        End With
    End Sub

    ''' <summary>
    ''' Applies one profile to the report tree while updates are suspended. Profile may be Nothing.
    ''' Then reports take FixedChecked or stay unchecked, options fall back to their Tag defaults,
    ''' sub-report nodes keep their current check, and the tree and the select-all box are hidden at
    ''' the end.
    ''' </summary>
    Private Sub LoadProfile(ByVal profile As OutputProfile)
        With profileTreeView
            _profileNotProcess = True
            .BeginUpdate()
            ' result becomes the AND of every report node's check and drives the select-all box.
            ' Sub-report nodes do not count toward it. With no report nodes, it stays True.
            Dim result As Boolean = True
            For Each tn As TreeNode In .Nodes
                Dim ro As ReportObject = TryCast(tn.Tag, ReportObject)
                If ro Is Nothing Then
                    ' A sub-report node has no options of its own. Its state lives in the option
                    ' list of the top-level report whose No equals MainNo, so that node is looked
                    ' up first.
                    Dim srptObj As SubReportObject = TryCast(tn.Tag, SubReportObject)
                    If srptObj IsNot Nothing Then
                        Dim mainRo As ReportObject = Nothing
                        For Each rtn As TreeNode In .Nodes
                            Dim _ro As ReportObject = TryCast(rtn.Tag, ReportObject)
                            If _ro IsNot Nothing AndAlso _ro.No = srptObj.MainNo Then
                                mainRo = _ro
                                Exit For
                            End If
                        Next
                        ' If the main report is not in the tree, loading stops here. Later nodes
                        ' are left as they were, and the select-all box and visibility are not
                        ' updated, but tree updating is resumed and the flag is cleared first.
                        If mainRo Is Nothing Then
                            .EndUpdate()
                            _profileNotProcess = False
                            Exit Sub
                        End If
                        ' With no profile, or no entry for the main report, an empty list is used,
                        ' so the slot check below falls to the node's current state.
                        Dim isOutput As List(Of Boolean)
                        If profile IsNot Nothing AndAlso profile.OptionState.ContainsKey(mainRo.No) Then
                            isOutput = profile.OptionState(mainRo.No)
                        Else
                            isOutput = New List(Of Boolean)
                        End If
                        ' The sub-report check comes from slot OptionIndex of the stored list. If
                        ' the list is shorter, for example OptionIndex 3 with 2 stored flags, the
                        ' node keeps its current check. Either way, the main report's option
                        ' object and the node end with the same value, so Options must have an
                        ' entry at OptionIndex.
                        If srptObj.OptionIndex <= isOutput.Count - 1 Then
                            mainRo.Options(srptObj.OptionIndex).Checked = isOutput(srptObj.OptionIndex)
                        Else
                            mainRo.Options(srptObj.OptionIndex).Checked = tn.Checked
                        End If
                        tn.Checked = mainRo.Options(srptObj.OptionIndex).Checked
                    End If
                Else
                    Dim isOutput As Boolean = False
                    ' A fixed check state on the report overrides the profile. Otherwise a report
                    ' missing from the profile's IsOutput is shown unchecked.
                    If ro.FixedChecked.HasValue Then
                        isOutput = ro.FixedChecked
                    ElseIf profile IsNot Nothing AndAlso profile.IsOutput.ContainsKey(ro.No) Then
                        isOutput = profile.IsOutput(ro.No)
                    End If
                    tn.Checked = isOutput
                    result = result And isOutput
                    ' Option children are loaded for every report node, whether or not the report
                    ' itself is checked.
                    LoadProfileOption(profile, ro.No, tn.Nodes)
                End If
            Next
            ' The tree must already hold at least one node when this runs, because Nodes(0) is
            ' selected and scrolled into view.
            .SelectedNode = .Nodes(0)
            .Nodes(0).EnsureVisible()
            .EndUpdate()
            selectAllProfileCheck.Checked = result
            _profileNotProcess = False
            ' The flag is cleared before the visibility changes, so only the loading steps above
            ' run with it set.
            selectAllProfileCheck.Visible = profile IsNot Nothing
            .Visible = profile IsNot Nothing
        End With
    End Sub

    ''' <summary>
    ''' Sets the check state of one report's option nodes from the profile. There are three layouts.
    ''' InstrumentationDiagram options are matched by node text. Lighting options are read from
    ''' fixed positions in a nested tree. Every other report is matched by child index, with the
    ''' node's Tag converted to Boolean as the default.
    ''' </summary>
    Private Sub LoadProfileOption(ByVal profile As OutputProfile, ByVal reportNo As GlobalModule.ReportNo, ByVal optionNode As TreeNodeCollection)
        Dim isOutput As List(Of Boolean) = Nothing
        If profile IsNot Nothing AndAlso profile.OptionState.ContainsKey(reportNo) Then
            isOutput = profile.OptionState(reportNo)
        End If
        ' For InstrumentationDiagram, the text-keyed dictionary lets a saved choice follow its
        ' option name rather than its position. When a name is found, the value is also written
        ' into the positional list at the node's index. That list is the profile's own list, so
        ' the profile data itself is updated.
        If reportNo = GlobalModule.ReportNo.InstrumentationDiagram Then
            Dim instrumentationDiagramOptionIsOutput As Dictionary(Of String, Boolean) = Nothing
            If profile IsNot Nothing AndAlso profile.InstrumentationDiagramOptionState.ContainsKey(reportNo) Then
                instrumentationDiagramOptionIsOutput = profile.InstrumentationDiagramOptionState(reportNo)
            End If
            For Each tn As TreeNode In optionNode
                If instrumentationDiagramOptionIsOutput IsNot Nothing AndAlso instrumentationDiagramOptionIsOutput.ContainsKey(tn.Text) Then
                    tn.Checked = instrumentationDiagramOptionIsOutput(tn.Text)
                    If isOutput IsNot Nothing AndAlso tn.Index < isOutput.Count Then isOutput(tn.Index) = instrumentationDiagramOptionIsOutput(tn.Text)
                Else
                    ' Options with no saved entry for their text take the default held in the
                    ' node's Tag.
                    tn.Checked = CBool(tn.Tag)
                End If
            Next
        Else
            ' ParamDataSheet handles stored lists whose length differs from its option count. Only
            ' the specific pairs below are mapped. Any other mismatch falls through to the index
            ' loop at the end, because the Lighting test cannot match this report.
            If isOutput IsNot Nothing AndAlso optionNode.Count <> isOutput.Count AndAlso reportNo = GlobalModule.ReportNo.ParamDataSheet Then
                ' For the IA_METRIC region, 3 nodes with 2 stored flags means node 0 takes its Tag
                ' default and nodes 1–2 take flags 0–1. 2 nodes with 3 stored flags means stored
                ' flag 0 is dropped and flags 1–2 go to nodes 0–1.
                If GetBuildRegionKey() = GlobalModule.FirstRegionKeys.IA_METRIC Then
                    If optionNode.Count = 3 AndAlso isOutput.Count = 2 Then
                        optionNode(0).Checked = CBool(optionNode(0).Tag)
                        optionNode(1).Checked = isOutput(0)
                        optionNode(2).Checked = isOutput(1)
                        Exit Sub
                    ElseIf optionNode.Count = 2 AndAlso isOutput.Count = 3 Then
                        optionNode(0).Checked = isOutput(1)
                        optionNode(1).Checked = isOutput(2)
                        Exit Sub
                    End If
                End If
                ' In other regions, or when the region pairs did not match, the last node lines up
                ' with the last stored flag. For example, 3 nodes with 1 flag gives Tag defaults
                ' for nodes 0–1 and flag 0 for node 2. 1 node with 3 flags gives node 0 flag 2.
                If optionNode.Count = 3 AndAlso isOutput.Count = 1 Then
                    optionNode(0).Checked = CBool(optionNode(0).Tag)
                    optionNode(1).Checked = CBool(optionNode(1).Tag)
                    optionNode(2).Checked = isOutput(0)
                    Exit Sub
                ElseIf optionNode.Count = 1 AndAlso isOutput.Count = 3 Then
                    optionNode(0).Checked = isOutput(2)
                    Exit Sub
                End If
            End If
            ' Lighting is restored by position only when the stored list has the expected length.
            ' Otherwise it falls to the index loop below. This branch reads indexes up to 67, so
            ' that list must hold at least 68 entries.
            If isOutput IsNot Nothing AndAlso _outdoorIndoorProfileItemCnt = isOutput.Count - 1 AndAlso reportNo = GlobalModule.ReportNo.Lighting Then
                ' Flags are stored in tree-walk order, with a parent before its children. When a
                ' parent flag is False, the stored flags of its descendants are skipped and all of
                ' them are set checked instead, while the parent itself shows unchecked.
                optionNode(0).Checked = isOutput(0)
                If isOutput(0) Then
                    optionNode(0).Nodes(0).Checked = isOutput(1)
                    If isOutput(1) Then
                        optionNode(0).Nodes(0).Nodes(0).Checked = isOutput(2)
                        optionNode(0).Nodes(0).Nodes(1).Checked = isOutput(3)
                        optionNode(0).Nodes(0).Nodes(2).Checked = isOutput(4)
                        optionNode(0).Nodes(0).Nodes(3).Checked = isOutput(5)
                        optionNode(0).Nodes(0).Nodes(4).Checked = isOutput(6)
                        optionNode(0).Nodes(0).Nodes(5).Checked = isOutput(7)
                        ' Node 5 of the first group has its own subtree. Flag 7 gates flags 8–22,
                        ' and flag 8 gates flags 9–14 of its first child.
                        If isOutput(7) Then
                            optionNode(0).Nodes(0).Nodes(5).Nodes(0).Checked = isOutput(8)
                            If isOutput(8) Then
                                optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Checked = isOutput(9)
                                optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Nodes(0).Checked = isOutput(10)
                                optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Nodes(1).Checked = isOutput(11)
                                optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Checked = isOutput(12)
                                optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Nodes(0).Checked = isOutput(13)
                                optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Nodes(1).Checked = isOutput(14)
                            Else
                                ' Flag 8 is False, so flags 9–14 are skipped and that whole
                                ' sub-branch is shown checked.
                                optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Checked = True
                                optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Nodes(0).Checked = True
                                optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Nodes(1).Checked = True
                                optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Checked = True
                                optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Nodes(0).Checked = True
                                optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Nodes(1).Checked = True
                            End If
                            ' Flags 15–22 are read whenever flag 7 is True, even if flag 8 was
                            ' False.
                            optionNode(0).Nodes(0).Nodes(5).Nodes(1).Checked = isOutput(15)
                            optionNode(0).Nodes(0).Nodes(5).Nodes(1).Nodes(0).Checked = isOutput(16)
                            optionNode(0).Nodes(0).Nodes(5).Nodes(1).Nodes(1).Checked = isOutput(17)
                            optionNode(0).Nodes(0).Nodes(5).Nodes(2).Checked = isOutput(18)
                            optionNode(0).Nodes(0).Nodes(5).Nodes(3).Checked = isOutput(19)
                            optionNode(0).Nodes(0).Nodes(5).Nodes(4).Checked = isOutput(20)
                            optionNode(0).Nodes(0).Nodes(5).Nodes(5).Checked = isOutput(21)
                            optionNode(0).Nodes(0).Nodes(5).Nodes(6).Checked = isOutput(22)
                        Else
                            ' Flag 7 is False, so flags 8–22 are skipped and every descendant of
                            ' node 5 is checked.
                            optionNode(0).Nodes(0).Nodes(5).Nodes(0).Checked = True
                            optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Checked = True
                            optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Nodes(0).Checked = True
                            optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Nodes(1).Checked = True
                            optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Checked = True
                            optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Nodes(0).Checked = True
                            optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Nodes(1).Checked = True
                            optionNode(0).Nodes(0).Nodes(5).Nodes(1).Checked = True
                            optionNode(0).Nodes(0).Nodes(5).Nodes(1).Nodes(0).Checked = True
                            optionNode(0).Nodes(0).Nodes(5).Nodes(1).Nodes(1).Checked = True
                            optionNode(0).Nodes(0).Nodes(5).Nodes(2).Checked = True
                            optionNode(0).Nodes(0).Nodes(5).Nodes(3).Checked = True
                            optionNode(0).Nodes(0).Nodes(5).Nodes(4).Checked = True
                            optionNode(0).Nodes(0).Nodes(5).Nodes(5).Checked = True
                            optionNode(0).Nodes(0).Nodes(5).Nodes(6).Checked = True
                        End If
                    Else
                        ' Flag 1 is False, so flags 2–22 are skipped and the group's whole subtree
                        ' is checked.
                        optionNode(0).Nodes(0).Nodes(0).Checked = True
                        optionNode(0).Nodes(0).Nodes(1).Checked = True
                        optionNode(0).Nodes(0).Nodes(2).Checked = True
                        optionNode(0).Nodes(0).Nodes(3).Checked = True
                        optionNode(0).Nodes(0).Nodes(4).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(0).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Nodes(0).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Nodes(1).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Nodes(0).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Nodes(1).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(1).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(1).Nodes(0).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(1).Nodes(1).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(2).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(3).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(4).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(5).Checked = True
                        optionNode(0).Nodes(0).Nodes(5).Nodes(6).Checked = True
                    End If
                Else
                    ' Flag 0 is False, so flags 1–22 are skipped. Everything under optionNode(0)
                    ' is checked, while optionNode(0) itself was already set unchecked.
                    optionNode(0).Nodes(0).Checked = True
                    optionNode(0).Nodes(0).Nodes(0).Checked = True
                    optionNode(0).Nodes(0).Nodes(1).Checked = True
                    optionNode(0).Nodes(0).Nodes(2).Checked = True
                    optionNode(0).Nodes(0).Nodes(3).Checked = True
                    optionNode(0).Nodes(0).Nodes(4).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(0).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Nodes(0).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Nodes(1).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Nodes(0).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Nodes(1).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(1).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(1).Nodes(0).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(1).Nodes(1).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(2).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(3).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(4).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(5).Checked = True
                    optionNode(0).Nodes(0).Nodes(5).Nodes(6).Checked = True
                End If
                ' The second branch uses indexes 23–67 under the same rules. Flag 23 is
                ' optionNode(1). Flag 24 is its first child, whose 19 children take 25–43. Flag 44
                ' is its second child, whose 23-node subtree takes 45–67.
                optionNode(1).Checked = isOutput(23)
                If isOutput(23) Then
                    optionNode(1).Nodes(0).Checked = isOutput(24)
                    ' For example, with flags 23 True and 24 False, the 19 children of Nodes(0)
                    ' are all checked and flags 25–43 are skipped, but flag 44 is still read
                    ' below.
                    If isOutput(24) Then
                        optionNode(1).Nodes(0).Nodes(0).Checked = isOutput(25)
                        optionNode(1).Nodes(0).Nodes(1).Checked = isOutput(26)
                        optionNode(1).Nodes(0).Nodes(2).Checked = isOutput(27)
                        optionNode(1).Nodes(0).Nodes(3).Checked = isOutput(28)
                        optionNode(1).Nodes(0).Nodes(4).Checked = isOutput(29)
                        optionNode(1).Nodes(0).Nodes(5).Checked = isOutput(30)
                        optionNode(1).Nodes(0).Nodes(6).Checked = isOutput(31)
                        optionNode(1).Nodes(0).Nodes(7).Checked = isOutput(32)
                        optionNode(1).Nodes(0).Nodes(8).Checked = isOutput(33)
                        optionNode(1).Nodes(0).Nodes(9).Checked = isOutput(34)
                        optionNode(1).Nodes(0).Nodes(10).Checked = isOutput(35)
                        optionNode(1).Nodes(0).Nodes(11).Checked = isOutput(36)
                        optionNode(1).Nodes(0).Nodes(12).Checked = isOutput(37)
                        optionNode(1).Nodes(0).Nodes(13).Checked = isOutput(38)
                        optionNode(1).Nodes(0).Nodes(14).Checked = isOutput(39)
                        optionNode(1).Nodes(0).Nodes(15).Checked = isOutput(40)
                        optionNode(1).Nodes(0).Nodes(16).Checked = isOutput(41)
                        optionNode(1).Nodes(0).Nodes(17).Checked = isOutput(42)
                        optionNode(1).Nodes(0).Nodes(18).Checked = isOutput(43)
                    Else
                        optionNode(1).Nodes(0).Nodes(0).Checked = True
                        optionNode(1).Nodes(0).Nodes(1).Checked = True
                        optionNode(1).Nodes(0).Nodes(2).Checked = True
                        optionNode(1).Nodes(0).Nodes(3).Checked = True
                        optionNode(1).Nodes(0).Nodes(4).Checked = True
                        optionNode(1).Nodes(0).Nodes(5).Checked = True
                        optionNode(1).Nodes(0).Nodes(6).Checked = True
                        optionNode(1).Nodes(0).Nodes(7).Checked = True
                        optionNode(1).Nodes(0).Nodes(8).Checked = True
                        optionNode(1).Nodes(0).Nodes(9).Checked = True
                        optionNode(1).Nodes(0).Nodes(10).Checked = True
                        optionNode(1).Nodes(0).Nodes(11).Checked = True
                        optionNode(1).Nodes(0).Nodes(12).Checked = True
                        optionNode(1).Nodes(0).Nodes(13).Checked = True
                        optionNode(1).Nodes(0).Nodes(14).Checked = True
                        optionNode(1).Nodes(0).Nodes(15).Checked = True
                        optionNode(1).Nodes(0).Nodes(16).Checked = True
                        optionNode(1).Nodes(0).Nodes(17).Checked = True
                        optionNode(1).Nodes(0).Nodes(18).Checked = True
                    End If
                    optionNode(1).Nodes(1).Checked = isOutput(44)
                    ' Nested nodes here keep parent-before-child order, for example 47 for
                    ' Nodes(2) and then 48–49 for its two children. Unlike the upper levels, a
                    ' False flag on one of these inner parents does not skip its children.
                    If isOutput(44) Then
                        optionNode(1).Nodes(1).Nodes(0).Checked = isOutput(45)
                        optionNode(1).Nodes(1).Nodes(1).Checked = isOutput(46)
                        optionNode(1).Nodes(1).Nodes(2).Checked = isOutput(47)
                        optionNode(1).Nodes(1).Nodes(2).Nodes(0).Checked = isOutput(48)
                        optionNode(1).Nodes(1).Nodes(2).Nodes(1).Checked = isOutput(49)
                        optionNode(1).Nodes(1).Nodes(3).Checked = isOutput(50)
                        optionNode(1).Nodes(1).Nodes(3).Nodes(0).Checked = isOutput(51)
                        optionNode(1).Nodes(1).Nodes(3).Nodes(1).Checked = isOutput(52)
                        optionNode(1).Nodes(1).Nodes(3).Nodes(2).Checked = isOutput(53)
                        optionNode(1).Nodes(1).Nodes(4).Checked = isOutput(54)
                        optionNode(1).Nodes(1).Nodes(4).Nodes(0).Checked = isOutput(55)
                        optionNode(1).Nodes(1).Nodes(4).Nodes(1).Checked = isOutput(56)
                        optionNode(1).Nodes(1).Nodes(4).Nodes(2).Checked = isOutput(57)
                        optionNode(1).Nodes(1).Nodes(5).Checked = isOutput(58)
                        optionNode(1).Nodes(1).Nodes(6).Checked = isOutput(59)
                        optionNode(1).Nodes(1).Nodes(6).Nodes(0).Checked = isOutput(60)
                        optionNode(1).Nodes(1).Nodes(6).Nodes(1).Checked = isOutput(61)
                        optionNode(1).Nodes(1).Nodes(6).Nodes(2).Checked = isOutput(62)
                        optionNode(1).Nodes(1).Nodes(7).Checked = isOutput(63)
                        optionNode(1).Nodes(1).Nodes(8).Checked = isOutput(64)
                        optionNode(1).Nodes(1).Nodes(9).Checked = isOutput(65)
                        optionNode(1).Nodes(1).Nodes(10).Checked = isOutput(66)
                        optionNode(1).Nodes(1).Nodes(11).Checked = isOutput(67)
                    Else
                        optionNode(1).Nodes(1).Nodes(0).Checked = True
                        optionNode(1).Nodes(1).Nodes(1).Checked = True
                        optionNode(1).Nodes(1).Nodes(2).Checked = True
                        optionNode(1).Nodes(1).Nodes(2).Nodes(0).Checked = True
                        optionNode(1).Nodes(1).Nodes(2).Nodes(1).Checked = True
                        optionNode(1).Nodes(1).Nodes(3).Checked = True
                        optionNode(1).Nodes(1).Nodes(3).Nodes(0).Checked = True
                        optionNode(1).Nodes(1).Nodes(3).Nodes(1).Checked = True
                        optionNode(1).Nodes(1).Nodes(3).Nodes(2).Checked = True
                        optionNode(1).Nodes(1).Nodes(4).Checked = True
                        optionNode(1).Nodes(1).Nodes(4).Nodes(0).Checked = True
                        optionNode(1).Nodes(1).Nodes(4).Nodes(1).Checked = True
                        optionNode(1).Nodes(1).Nodes(4).Nodes(2).Checked = True
                        optionNode(1).Nodes(1).Nodes(5).Checked = True
                        optionNode(1).Nodes(1).Nodes(6).Checked = True
                        optionNode(1).Nodes(1).Nodes(6).Nodes(0).Checked = True
                        optionNode(1).Nodes(1).Nodes(6).Nodes(1).Checked = True
                        optionNode(1).Nodes(1).Nodes(6).Nodes(2).Checked = True
                        optionNode(1).Nodes(1).Nodes(7).Checked = True
                        optionNode(1).Nodes(1).Nodes(8).Checked = True
                        optionNode(1).Nodes(1).Nodes(9).Checked = True
                        optionNode(1).Nodes(1).Nodes(10).Checked = True
                        optionNode(1).Nodes(1).Nodes(11).Checked = True
                    End If
                Else
                    ' Flag 23 is False, so flags 24–67 are skipped and both children of
                    ' optionNode(1), with all their descendants, are checked.
                    optionNode(1).Nodes(0).Checked = True
                    optionNode(1).Nodes(0).Nodes(0).Checked = True
                    optionNode(1).Nodes(0).Nodes(1).Checked = True
                    optionNode(1).Nodes(0).Nodes(2).Checked = True
                    optionNode(1).Nodes(0).Nodes(3).Checked = True
                    optionNode(1).Nodes(0).Nodes(4).Checked = True
                    optionNode(1).Nodes(0).Nodes(5).Checked = True
                    optionNode(1).Nodes(0).Nodes(6).Checked = True
                    optionNode(1).Nodes(0).Nodes(7).Checked = True
                    optionNode(1).Nodes(0).Nodes(8).Checked = True
                    optionNode(1).Nodes(0).Nodes(9).Checked = True
                    optionNode(1).Nodes(0).Nodes(10).Checked = True
                    optionNode(1).Nodes(0).Nodes(11).Checked = True
                    optionNode(1).Nodes(0).Nodes(12).Checked = True
                    optionNode(1).Nodes(0).Nodes(13).Checked = True
                    optionNode(1).Nodes(0).Nodes(14).Checked = True
                    optionNode(1).Nodes(0).Nodes(15).Checked = True
                    optionNode(1).Nodes(0).Nodes(16).Checked = True
                    optionNode(1).Nodes(0).Nodes(17).Checked = True
                    optionNode(1).Nodes(0).Nodes(18).Checked = True
                    optionNode(1).Nodes(1).Checked = True
                    optionNode(1).Nodes(1).Nodes(0).Checked = True
                    optionNode(1).Nodes(1).Nodes(1).Checked = True
                    optionNode(1).Nodes(1).Nodes(2).Checked = True
                    optionNode(1).Nodes(1).Nodes(2).Nodes(0).Checked = True
                    optionNode(1).Nodes(1).Nodes(2).Nodes(1).Checked = True
                    optionNode(1).Nodes(1).Nodes(3).Checked = True
                    optionNode(1).Nodes(1).Nodes(3).Nodes(0).Checked = True
                    optionNode(1).Nodes(1).Nodes(3).Nodes(1).Checked = True
                    optionNode(1).Nodes(1).Nodes(3).Nodes(2).Checked = True
                    optionNode(1).Nodes(1).Nodes(4).Checked = True
                    optionNode(1).Nodes(1).Nodes(4).Nodes(0).Checked = True
                    optionNode(1).Nodes(1).Nodes(4).Nodes(1).Checked = True
                    optionNode(1).Nodes(1).Nodes(4).Nodes(2).Checked = True
                    optionNode(1).Nodes(1).Nodes(5).Checked = True
                    optionNode(1).Nodes(1).Nodes(6).Checked = True
                    optionNode(1).Nodes(1).Nodes(6).Nodes(0).Checked = True
                    optionNode(1).Nodes(1).Nodes(6).Nodes(1).Checked = True
                    optionNode(1).Nodes(1).Nodes(6).Nodes(2).Checked = True
                    optionNode(1).Nodes(1).Nodes(7).Checked = True
                    optionNode(1).Nodes(1).Nodes(8).Checked = True
                    optionNode(1).Nodes(1).Nodes(9).Checked = True
                    optionNode(1).Nodes(1).Nodes(10).Checked = True
                    optionNode(1).Nodes(1).Nodes(11).Checked = True
                End If
            Else
                ' This is the default positional mapping. Stored flag i goes to child i. Children
                ' beyond the stored list, or all of them when nothing is stored, use their Tag as
                ' a Boolean. For example, with 4 children and 2 flags, children 0–1 come from the
                ' profile and 2–3 from their tags. Extra stored flags are ignored.
                For Each tn As TreeNode In optionNode
                    If isOutput IsNot Nothing AndAlso isOutput.Count - 1 >= tn.Index Then
                        tn.Checked = isOutput(tn.Index)
                    Else
                        tn.Checked = CBool(tn.Tag)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the tree's check states back into _activeProfile, mirroring LoadProfile. Entries in
    ''' OptionState and InstrumentationDiagramOptionState are only replaced, never added. A report's
    ''' own flag is written only when IsExistProfiles(ro.No) returns True. For ordinary reports,
    ''' only direct option children are saved.
    ''' </summary>
    Private Sub SaveProfile()
        For Each tn As TreeNode In profileTreeView.Nodes
            Dim ro As ReportObject = TryCast(tn.Tag, ReportObject)
            If ro Is Nothing Then
                Dim srptObj As SubReportObject = TryCast(tn.Tag, SubReportObject)
                If srptObj IsNot Nothing Then
                    ' The main report is found the same way as when loading. If it is missing, the
                    ' whole save stops here and later nodes are not saved.
                    Dim mainRo As ReportObject = Nothing
                    For Each rtn As TreeNode In profileTreeView.Nodes
                        Dim _ro As ReportObject = TryCast(rtn.Tag, ReportObject)
                        If _ro IsNot Nothing AndAlso _ro.No = srptObj.MainNo Then
                            mainRo = _ro
                            Exit For
                        End If
                    Next
                    If mainRo Is Nothing Then
                        Exit Sub
                    End If
                    ' The main report's list is copied and padded with False up to OptionIndex,
                    ' and the sub-report check goes into that slot. For example, a stored list [a,
                    ' b] with OptionIndex 4 becomes [a, b, False, False, checked]. The main report
                    ' must already have an OptionState entry, since it is read before any key
                    ' check.
                    Dim isOutput As New List(Of Boolean)
                    For Each b As Boolean In _activeProfile.OptionState(mainRo.No)
                        isOutput.Add(b)
                    Next
                    For i As Integer = isOutput.Count To srptObj.OptionIndex
                        If i = srptObj.OptionIndex Then
                            isOutput.Add(tn.Checked)
                        Else
                            isOutput.Add(False)
                        End If
                    Next
                    ' This assignment matters when the list was already long enough and the
                    ' padding loop added nothing. For example, with Count 5 and OptionIndex 2, the
                    ' loop runs from 5 to 2, which does nothing.
                    isOutput(srptObj.OptionIndex) = tn.Checked
                    If _activeProfile.OptionState.ContainsKey(mainRo.No) Then
                        _activeProfile.OptionState(mainRo.No) = isOutput
                    End If
                End If
            Else
                Dim isCheck As Boolean = tn.Checked
                If IsExistProfiles(ro.No) Then
                    _activeProfile.IsOutput(ro.No) = isCheck
                End If
                ' Options of an unchecked report are not saved, so its previous option state stays
                ' in the profile.
                If isCheck Then
                    ' InstrumentationDiagram options are saved twice: by text in this dictionary,
                    ' and by position in the list below. Option texts must be unique, because
                    ' Dictionary.Add throws on a duplicate key.
                    If ro.No = GlobalModule.ReportNo.InstrumentationDiagram Then
                        Dim instrumentationDiagramOptionIsOutput As New Dictionary(Of String, Boolean)
                        For Each tn2 As TreeNode In tn.Nodes
                            instrumentationDiagramOptionIsOutput.Add(tn2.Text, tn2.Checked)
                        Next
                        If _activeProfile.InstrumentationDiagramOptionState.ContainsKey(ro.No) Then
                            _activeProfile.InstrumentationDiagramOptionState(ro.No) = instrumentationDiagramOptionIsOutput
                        End If
                    End If
                    ' Lighting options are not written back here, so its stored list keeps
                    ' whatever it held, including any values LoadProfileOption set. Every other
                    ' checked report gets a list of its direct children's checks, in child order.
                    If ro.No <> GlobalModule.ReportNo.Lighting Then
                        Dim isOutput As New List(Of Boolean)
                        For Each tn2 As TreeNode In tn.Nodes
                            isOutput.Add(tn2.Checked)
                        Next
                        If _activeProfile.OptionState.ContainsKey(ro.No) Then
                            _activeProfile.OptionState(ro.No) = isOutput
                        End If
                    End If
                End If
            End If
        Next
    End Sub

End Class
