' Rebuilds the toolbox's unit list and accessory list from the active document and system on each
' call. Both lists are emptied first, and the image lists the previous call attached are disposed.
' The method returns early, leaving the lists empty, when no system is usable or one of four named
' tabs is selected. Unit entries are fixed outdoor and indoor masters chosen by product. Accessory
' entries, listed only for some system kinds, come from the FixedDatas.ListViewOrders table or
' from a built-in order. Each item's Tag holds its master record or accessory enum value. Finally
' the lists, panels and IMS button are enabled according to the input mode.
Imports C1.Win.C1Command
Imports MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.Common
Imports C1.C1Zip

Partial Public Class MainWindow : Inherits BaseMainWindow


#Region "ページ単位の処理"

    ''' <summary>
    ''' ListViewのItem更新
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshListViewItem()
        'ListView.ItemsはSuspendLayout/ResumeLayoutできないので、自前で排他
        Me._unitListView.Items.Clear()
        ' Items were cleared just above, so no item still points at the old images. The image list
        ' is detached from both image properties before Dispose. It is disposed only when
        ' LargeImageList and SmallImageList hold the same instance, which is how the end of this
        ' method attaches the list it builds. When the two properties hold different lists,
        ' LargeImageList is only detached and SmallImageList is left as it is.
        Dim oldUnitImages As ImageList = Me._unitListView.LargeImageList
        Me._unitListView.LargeImageList = Nothing
        If oldUnitImages IsNot Nothing AndAlso oldUnitImages Is Me._unitListView.SmallImageList Then
            Me._unitListView.SmallImageList = Nothing
            oldUnitImages.Dispose()
        End If
        Me._accessoryListView.Items.Clear()
        ' The accessory list gets the same detach-then-dispose step. Its shared image list is
        ' attached near the end only when accessories are filled. After a call that left the
        ' accessory list empty, both properties are already Nothing here and nothing is disposed.
        Dim oldAccessoryImages As ImageList = Me._accessoryListView.LargeImageList
        Me._accessoryListView.LargeImageList = Nothing
        If oldAccessoryImages IsNot Nothing AndAlso oldAccessoryImages Is Me._accessoryListView.SmallImageList Then
            Me._accessoryListView.SmallImageList = Nothing
            oldAccessoryImages.Dispose()
        End If
        ' The IMS button starts hidden on every refresh. It is shown again only by the IMS early
        ' return below or by the istest flag computed later for IMS systems.
        Me._callIMSButton.Hide()

        Call SetCtrlVisible(_customPanel, False)
        ' Without an active document, system or system division, the method returns with both
        ' lists empty and the custom panel hidden. The three exits differ only in that an IMS
        ' system still gets its IMS button enabled and shown. The list and panel Enabled states
        ' set at the end of the method are not touched on these paths.
        If _activeDocument Is Nothing OrElse _activeSystem Is Nothing OrElse _activeSystem.SystemDivision Is Nothing Then
            If _activeSystem IsNot Nothing Then
                If _activeSystem.IsIMS Then
                    Me._callIMSButton.Enabled = True
                    Me._callIMSButton.Visible = True
                    Exit Sub
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If
        'アクティブTabの判断。
        If _systemC1DockingTab.SelectedTab IsNot Nothing Then
            ' The selected tab's name from GetSelEnglishTabName is compared with fixed English
            ' strings. On the Central Controls, Ventilators, ERV and 3D View tabs the method
            ' returns here and both lists stay empty. Any other tab, or no selected tab, goes on
            ' to build the lists.
            Select Case GetSelEnglishTabName()
                Case "Central Controls"
                    ' CC:System Overview
                    Call SetCtrlVisible(_customPanel, False)
                    Exit Sub
                Case "Ventilators"
                    ' FA:System Overview
                    Call SetCtrlVisible(_customPanel, False)
                    Exit Sub
                Case "ERV"
                    ' HA:System Overview
                    Call SetCtrlVisible(_customPanel, False)
                    Exit Sub
                Case "3D View"
                    ' 3D View
                    Call SetCtrlVisible(_customPanel, False)
                    Exit Sub
            End Select
        End If
        ' One Font instance is shared by both lists. A new Arial 8 regular font is created only
        ' when the unit list's font differs in name, size or style, or when the accessory list
        ' does not hold that very same instance. Repeated refreshes therefore reuse the existing
        ' font instead of creating one each time.
        If Not (Me._unitListView.Font.Name = "Arial" AndAlso Me._unitListView.Font.Size = 8 AndAlso Me._unitListView.Font.Style = FontStyle.Regular AndAlso Me._accessoryListView.Font Is Me._unitListView.Font) Then
            Dim f As New Font("Arial", 8, FontStyle.Regular)
            Me._unitListView.Font = f
            Me._accessoryListView.Font = f
        End If

        ' ListViewプロパティ設定
        Me._unitListView.View = View.Details     '表示スタイルを詳細表示にする
        Me._unitListView.LabelEdit = False    ' ユーザーがアイテムのラベルを編集できるかどうかを指定する値
        ' Hot tracking and hover selection are off, so an item is selected only by clicking.
        ' Tooltips are on because each item's ToolTipText is set to its description further down.
        Me._unitListView.HotTracking = False
        Me._unitListView.HoverSelection = False
        Me._unitListView.ShowItemToolTips = True
        Me._unitListView.FullRowSelect = True
        Me._unitListView.GridLines = False
        Me._unitListView.HeaderStyle = ColumnHeaderStyle.None

        ' 欄なし
        Me._unitListView.Columns.Clear()
        ' A single header-less column holds the item text. Width -1 autosizes the column to its
        ' content, which is empty at this point because the items were cleared. The width is set
        ' again to -2 once items have been added.
        Me._unitListView.Columns.Add(String.Empty, -1, HorizontalAlignment.Left)

        ' 室外機検索
        Dim dic As New Dictionary(Of Object, String)
        ' drawSystem is the system division key and is passed to the VRF indoor unit query below.
        ' The early return above has already handled a missing SystemDivision, so Key can be read
        ' here.
        Dim drawSystem As Integer = _activeSystem.SystemDivision.Key

        ' isEnableOUEdit decides at Continue_OU_IU whether the unit tab page stays visible. It
        ' becomes False for large PAC VRF/FreshAir systems, custom Cooling/SplitPLFY systems and
        ' IMS products. It stays True for every other product, even when no units end up listed.
        Dim isEnableOUEdit As Boolean = True

        If Not _activeSystem Is Nothing Then
            ' The custom panel is shown only for LC and RAC systems; for all others it stays
            ' hidden from the call near the top. Its enabled state follows the input mode held by
            ' _sdoWrapper: Component and IMS modes disable it, and any other mode enables it with
            ' a white background. A large PAC whose detail has HideFlag set is disabled again,
            ' with the system Control color.
            If _activeSystem.IsLC OrElse _activeSystem.IsRAC Then
                ' LC|RAC時（Attachment Image表示）
                Call SetCtrlVisible(_customPanel, True)
                Dim isEnable As Boolean = False
                'update from design
                If _sdoWrapper.InputMode = InputModeTypes.Component OrElse _sdoWrapper.InputMode = InputModeTypes.IMS Then
                    ' 入力禁止
                    isEnable = False
                Else
                    ' 入力可
                    isEnable = True
                End If
                Dim isEnableColor As Color = System.Drawing.SystemColors.Control
                If isEnable Then
                    isEnableColor = Color.White

                    If _activeSystem.isLargePAC Then
                        If _activeSystem.LargePACDetail.HideFlag Then
                            isEnableColor = System.Drawing.SystemColors.Control
                            isEnable = False ' コントロールの非表示
                        End If
                    End If
                End If
                Call SetCtrlEnabled(_customPanel, isEnable, isEnableColor)
            End If
        End If

        ' The product decides which masters go into dic, whose keys are the master objects and
        ' whose values are image names. Two product groups jump to Continue_OU_IU with dic empty
        ' when unit editing is off. If no outdoor unit can be found, the method exits altogether,
        ' leaving both lists empty and the panels' Enabled states as they were.
        Select Case _activeSystem.Product
            Case ProductEnum.VRF, ProductEnum.FreshAir     ' VRF用
                'update from design
                If _activeSystem.isLargePAC = True Then
                    isEnableOUEdit = False
                    GoTo Continue_OU_IU
                End If
                ' For VRF and FreshAir, the outdoor entry is the first fixed outdoor unit that
                ' matches the document's second region, the cycle, the division key, the unit type
                ' and both anti-corrosion flags of the system.
                Dim outdoor As FixedOutdoorUnit = _
                    FixedDatas.OutdoorUnits.GetFirstFixedOutdootUnit(_activeDocument.Properties.SecondRegion, _activeSystem.Document.Properties.Cycle, _
                                                                _activeSystem.SystemDivision.Key, _activeSystem.UnitType, _activeSystem.AntiCorrosion, _activeSystem.HeavyAntiCorrosion)
                If outdoor Is Nothing Then Exit Sub

                Dim outdoorImageName As String = outdoor.Division.ImageName
                dic.Add(outdoor, outdoorImageName)

                ' Each indoor division that is not hidden contributes at most one unit. That unit
                ' is the first usable VRF indoor unit for this region, cycle, division key, DxIf
                ' type and document age, and divisions with no usable unit are left out. The age
                ' test skips a division only when the document is Heritage and the division is
                ' Current. For example, a Heritage document lists divisions of every other age,
                ' and a document of any other age lists all divisions.
                For Each indoorDivision As FixedIndoorUnitDivision In FixedDatas.IndoorUnitDivisions
                    If Not indoorDivision.HideFlag Then
                        '以下の判断を追加　Grnader 83-79
                        '日付による選択可否 
                        If Not _activeDocument.AgeNumber = AgeNumber.Heritage OrElse Not indoorDivision.AgeNumber = AgeNumber.Current Then
                            Dim fixedIndoorUnits As IOrderedEnumerable(Of FixedIndoorUnit) = FixedDatas.GetUsebleVRFIndoorUnits(indoorDivision.Key, _activeDocument.Properties.SecondRegion, _activeDocument.Properties.Cycle, drawSystem, _activeSystem.DxIfType, _activeDocument.AgeNumber, False)
                            If fixedIndoorUnits.Any Then
                                ' The query result is ordered, so FirstOrDefault takes the first
                                ' unit in that ordering; Any has already shown the sequence is not
                                ' empty.
                                Dim fixedIndoorUnit As FixedIndoorUnit = fixedIndoorUnits.FirstOrDefault()
                                dic.Add(fixedIndoorUnit, fixedIndoorUnit.ImageName)
                            End If
                        End If
                    End If
                Next

            Case ProductEnum.Cooling, ProductEnum.SplitPLFY   ' LC用
                ' Custom LC systems show no unit masters. Unit editing is switched off and control
                ' jumps past the unit collection with dic still empty.
                If _activeSystem.IsCustom = True Then
                    isEnableOUEdit = False
                    GoTo Continue_OU_IU
                End If

                ' The outdoor entry is the system's own outdoor master when the system has exactly
                ' one outdoor unit. With none or several, it falls back to the usable LC outdoor
                ' units for the division, region, cycle, phase, anti-corrosion setting, unit type
                ' and LC type. The code takes the entry with the lowest integer key, because a
                ' SortedList enumerates in key order. Heavy anti-corrosion is always passed as
                ' False here.
                Dim outdoor As FixedOutdoorUnit = Nothing
                If _activeSystem.OutdoorUnits.Count = 1 Then
                    outdoor = _activeSystem.OutdoorUnits.First.Master
                End If

                If outdoor Is Nothing Then
                    Dim isUseAntiCorrosion As Boolean = False
                    Dim isHeavyAntiCorrosion As Boolean = False
                    isUseAntiCorrosion = _activeSystem.AntiCorrosion
                    isHeavyAntiCorrosion = False
                    Dim outdoorDic As SortedList(Of Integer, FixedOutdoorUnit) = FixedDatas.GetUsableLCOutdoorUnits(_activeSystem.SystemDivision,
                                                                                                       _activeDocument.Properties.SecondRegion,
                                                                                                       _activeDocument.Properties.Cycle,
                                                                                                       _activeSystem.PhazeType,
                                                                                                       isUseAntiCorrosion, isHeavyAntiCorrosion,
                                                                                                       _activeSystem.UnitType, _activeSystem.LcType, False, False)
                    If outdoorDic.Any Then
                        outdoor = outdoorDic.Values.First
                    End If
                End If


                ' If neither the system nor the fixed data yields an outdoor unit, the method
                ' exits before Continue_OU_IU, so neither list is refilled.
                If outdoor Is Nothing Then Exit Sub
                '1kW,1.5kWは能力的にどの室内機接続でも0となる。(のでそのままの場合は0.5kWや2.0kW等もDelされるリスクが高そう)
                dic.Add(outdoor, outdoor.ImageName)
                'Grnader 83-85 to 83-91
                Dim availableLCIndoorUnits As SortedList(Of Integer, FixedIndoorUnit) =
                                                FixedDatas.LC_Details.GetUsableIndoorUnits(_activeSystem.SystemDivision,
                                                                                           _activeDocument.Properties.SecondRegion,
                                                                                           _activeDocument.Properties.Cycle,
                                                                                           outdoor.Key, _activeSystem.LcType, False, AgeNumber.New_Series)

                ' Indoor units come from LC_Details for the chosen outdoor key and LC type, always
                ' with AgeNumber.New_Series whatever the document's age. When that list is empty,
                ' dic is cleared, which also removes the outdoor entry added just above. The unit
                ' list then ends up entirely blank rather than holding only the outdoor unit.
                If availableLCIndoorUnits.Count = 0 Then
                    dic.Clear() 'show blank ODU Tri indoor unit List View 
                End If


                ' Indoor units follow the single outdoor entry in the SortedList's ascending key
                ' order.
                For Each availableIndoorUnit As FixedIndoorUnit In availableLCIndoorUnits.Values
                    dic.Add(availableIndoorUnit, availableIndoorUnit.ImageName)
                Next


            ' IMS products list no units and hide the unit tab; dic stays empty.
            Case ProductEnum.IMS
                isEnableOUEdit = False
        End Select
' Every product path that does not exit joins here. Products not named in the Select Case arrive
' with dic empty and isEnableOUEdit still True.
Continue_OU_IU:

        ' The unit tab page is hidden only when it is already among the toolbox tab pages and unit
        ' editing is off. It stays in TabPages and only TabVisible changes. In every other case,
        ' including when the page is not in TabPages, TabVisible is set to True.
        If _toolBoxC1DockingTab.TabPages.Contains(Me._unitTabPage) AndAlso Not isEnableOUEdit Then
            'Tabページは更新すると位置が変わるので更新しない
            Me._unitTabPage.TabVisible = isEnableOUEdit
        Else
            Me._unitTabPage.TabVisible = True
        End If

        Dim img As Image = Nothing
        ' A fresh 48x36, 32-bit image list is built on every refresh; the one built by the
        ' previous call was disposed at the top of this method.
        Dim unitListView As New ImageList
        Dim width As Integer = 48
        Dim height As Integer = 36
        unitListView.ImageSize = New Size(width, height)
        unitListView.ColorDepth = ColorDepth.Depth32Bit

        ' Items are collected in an array that grows by one slot per entry through ReDim Preserve,
        ' then added in one AddRange call. index and imageIndex advance together with each
        ' Images.Add, so item n always points at image n.
        Dim itemArray As ListViewItem() = Nothing
        Dim index = 0
        Dim imageIndex = 0
        For Each unit As KeyValuePair(Of Object, String) In dic
            Dim lvi As ListViewItem

            Dim Description As String = ""
            Dim _imageName As String = String.Empty

            ' Image and text are derived from the key object, not from the dictionary value.
            ' Indoor units use their division's image name, with the division's type name as text.
            ' Outdoor units use their own ImageName for SplitPLFY and their division's image name
            ' otherwise, and they all share the localized text from resource key D0001F0221. A key
            ' of any other type would keep an empty image name and text.
            If TypeOf (unit.Key) Is FixedIndoorUnit Then
                _imageName = _imageName & DirectCast(unit.Key, FixedIndoorUnit).Division.ImageName
                Description = CType(unit.Key, FixedIndoorUnit).Division.TypeName
            ElseIf TypeOf (unit.Key) Is FixedOutdoorUnit Then
                If _activeSystem.Product = ProductEnum.SplitPLFY Then
                    _imageName = _imageName & DirectCast(unit.Key, FixedOutdoorUnit).ImageName
                Else
                    _imageName = _imageName & DirectCast(unit.Key, FixedOutdoorUnit).Division.ImageName
                End If

                Description = getString("D0001F0221")
            End If

            ' Image names are lowercased before the toolbox image lookup, and each image is stored
            ' in the list under its description as key.
            img = getImageToolBoxItem(_imageName.ToLower)
            unitListView.Images.Add(Description, img)
            lvi = New ListViewItem
            lvi.Text = Description
            lvi.ImageIndex = imageIndex
            lvi.ToolTipText = Description

            lvi.Tag = unit.Key

            ReDim Preserve itemArray(index)
            itemArray(index) = lvi
            index += 1

            imageIndex += 1
        Next

        ' itemArray is still Nothing when dic was empty, so AddRange and the column resize run
        ' only when at least one item exists. Width -2 autosizes the column now that items are
        ' present.
        If Not itemArray Is Nothing AndAlso itemArray.Count > 0 Then
            Me._unitListView.Items.AddRange(itemArray)
            For Each col As ColumnHeader In Me._unitListView.Columns
                col.Width = -2
            Next
        End If

        ' The same ImageList instance goes into both LargeImageList and SmallImageList, and the
        ' next call recognizes it by that sameness and disposes it. The list is attached even when
        ' it holds no images, so the next call always finds this pair.
        Me._unitListView.LargeImageList = unitListView
        Me._unitListView.SmallImageList = unitListView
        SettingToolTip(Me._unitListView)

        Dim _imageLsitAcssory As New ImageList
        ' Accessory images are 58x40 and use the ImageList's default color depth, unlike the
        ' 32-bit unit images. This list is attached to the accessory view only if the accessory
        ' branch below runs.
        Dim widthW As Integer = 58
        Dim heightW As Integer = 40
        _imageLsitAcssory.ImageSize = New Size(widthW, heightW)

        ' prepare the listView
        Me._accessoryListView.View = View.Details     '表示スタイルを詳細表示にする
        Me._accessoryListView.LabelEdit = False    ' ユーザーがアイテムのラベルを編集できるかどうかを指定する値
        Me._accessoryListView.HotTracking = False
        Me._accessoryListView.HoverSelection = False
        Me._accessoryListView.ShowItemToolTips = True
        Me._accessoryListView.FullRowSelect = True
        Me._accessoryListView.GridLines = False
        Me._accessoryListView.HeaderStyle = ColumnHeaderStyle.None

        ' 欄なし
        Me._accessoryListView.Columns.Clear()
        Me._accessoryListView.Columns.Add(String.Empty, -2, HorizontalAlignment.Left)
        ' pmvless hides the PMV Kit entry. It starts True when the region's model settings mark
        ' PMVLess, unless the system is a one-fan JP mini. It is then forced True for LC and RAC
        ' systems and in simple mode. For example, a PMVLess region with a one-fan JP mini VRF
        ' system outside simple mode ends False, so the PMV Kit is listed.
        Dim pmvless As Boolean = False
        If FixedDatas.Region_ModelEnums.ContainsKey(Me._activeDocument.Properties.SecondRegion) AndAlso
          (FixedDatas.Region_ModelEnums(CInt(Me._activeDocument.Properties.SecondRegion)).PMVLess = True) Then
            pmvless = True
            If _activeSystem.IsJPmini_1fan Then
                pmvless = False
            End If
        End If

        If _activeSystem.IsLC OrElse _activeSystem.IsRAC Then
            ' LC,RACはPMV不要
            ' Grnader 27-151 入荷検査項目
            pmvless = True
        End If
        ' Simple mode is read from RootConstants, not from the active system, so it applies to
        ' every system alike.
        If VALVIRIO.SystemDrawing.Model.RootConstants.IsSimpleMode Then
            'Simple modeでは不要
            pmvless = True
        End If

        ' istest becomes True only for IMS systems in the Select Case below. It then drives both
        ' Enabled and Visible of the IMS button.
        Dim istest As Boolean = False

        Dim isDisabledHB As Boolean = True
        ' Select Case True takes the first case whose condition is True, so IsLC is tested before
        ' IsRAC, IsIMS and isLargePAC. When isDisabledHB ends True the accessory list is filled;
        ' when it ends False the list stays empty. A large PAC system therefore reaches the
        ' accessory cases only when it is also LC of a type other than MRFAN, and only then do the
        ' isLargePAC checks inside the loop take effect.
        Select Case True
            Case _activeSystem.IsLC
                ' LC systems get accessories unless their type is MRFAN.
                isDisabledHB = Not _activeSystem.LcType = LCType.MRFAN
            Case _activeSystem.IsRAC
                isDisabledHB = False
            ' IMS systems get no accessory entries, but they turn on istest, which shows the IMS
            ' button.
            Case _activeSystem.IsIMS
                isDisabledHB = False
                istest = True
            Case _activeSystem.isLargePAC
                isDisabledHB = False
            Case Else
                ' This branch covers systems that are none of LC, RAC, IMS or large PAC. Division
                ' key -10002 or -10001 leaves the accessory list empty. Any other division fills
                ' it only when the division is neither fresh air nor DDC.
                Select Case _activeSystem.SystemDivisionKey
                    Case -10002
                        isDisabledHB = False
                    Case -10001
                        isDisabledHB = False
                    Case Else
                        isDisabledHB = _activeSystem.SystemDivision.IsFreshAir = False AndAlso _activeSystem.SystemDivision.IsDDC() = False
                End Select
        End Select

        ' The button set here can still be disabled near the end of the method for Component and
        ' IMS input modes, while staying visible.
        Me._callIMSButton.Enabled = istest
        Me._callIMSButton.Visible = istest


        ' When isDisabledHB is False, nothing is added and the accessory view keeps no image list,
        ' since the old one was detached at the top. When it is True, entries come from the
        ' FixedDatas.ListViewOrders table if that collection contains _histryFileShowCount, and
        ' from the built-in order in the Else branch otherwise.
        If isDisabledHB Then
            Dim imageIndex1 = 0


            If FixedDatas.ListViewOrders.Contains(_histryFileShowCount) Then
                ' Table entries are taken in the collection's own order, and those with Order 0
                ' are skipped. Text comes from each entry's Name rather than from resource
                ' strings. BallValve, EndCap and both header branch kits are left out for large
                ' PAC systems, a filter the built-in branch does not apply.
                For Each listViewOrder As FixedListViewOrder In FixedDatas.ListViewOrders
                    If listViewOrder.Order = 0 Then
                        Continue For
                    End If
                    Dim img1 As Image = Nothing
                    Dim Description As String = ""

                    Dim lvi As New ListViewItem

                    ' Each case either fills Description, img1 and lvi, or jumps to Continue_ACC
                    ' with Description still empty, which drops the entry. Some cases use Continue
                    ' For instead. Either way imageIndex1 does not advance, so the next added item
                    ' reuses that image index. Enum values without a case also leave Description
                    ' empty and are dropped.
                    Select Case CType(listViewOrder.Key, GlobalModule.AccessoriesEnum)
                        Case AccessoriesEnum.PMVKit
                            ' PMV Kitは入力可能である場合表示
                            If pmvless Then
                                GoTo Continue_ACC
                            End If

                            img1 = getImageToolBoxItem("tc_PMVKit_tb".ToLower)
                            Description = listViewOrder.Name
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            ' The PMV kit series comes from the system, and -1 is replaced by
                            ' series key 3. The Tag is the first visible FixedPMVKit with that
                            ' series key. If none matches, the item is still added with a Nothing
                            ' Tag.
                            Dim ks As Integer = CInt(_activeSystem.PMVKitSeries)
                            If ks = -1 Then
                                ks = 3
                            End If
                            For Each pmvKit As VALVIRIO.SystemDrawing.Model.FixedPMVKit In FixedDatas.PMVKits
                                If pmvKit.HideFlag = False AndAlso pmvKit.SeriesKey = ks Then
                                    lvi.Tag = pmvKit
                                    Exit For
                                End If
                            Next

                        Case AccessoriesEnum.BallValve
                            If _activeSystem.isLargePAC = True Then
                                GoTo Continue_ACC
                            End If
                            '"D0001F0230","Ball Valve"
                            img1 = getImageToolBoxItem("tc_BallValve_tb".ToLower)
                            Description = listViewOrder.Name
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            ' Ball valve, end cap, riser and page break items carry the accessory
                            ' enum value itself as Tag instead of a master record.
                            lvi.Tag = CType(listViewOrder.Key, GlobalModule.AccessoriesEnum)

                        Case AccessoriesEnum.EndCap

                            If (_activeSystem.isLargePAC = True) Then
                                GoTo Continue_ACC
                            End If

                            img1 = getImageToolBoxItem("tc_EndCap_tb".ToLower)
                            Description = listViewOrder.Name
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = CType(listViewOrder.Key, GlobalModule.AccessoriesEnum)


                        Case AccessoriesEnum.HeaderBranch_1branch_4tubes
                            ' The kit used is the first one in FixedDatas.HeaderBranches that
                            ' IsUsable accepts for the division key, whose 3-way flag matches the
                            ' system division and that has 4 branches. Its image becomes the item
                            ' image and the record becomes its Tag. With no match, Continue For
                            ' drops the entry.
                            If _activeSystem.IsLC OrElse _activeSystem.IsRAC OrElse _activeSystem.isLargePAC Then
                                ' LC,RACは配管類非表示
                                GoTo Continue_ACC
                            End If
                            ' HBは入力可能である場合に表示

                            Description = listViewOrder.Name
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1

                            For Each headerBranch As FixedHeaderBranch In FixedDatas.HeaderBranches
                                If headerBranch.IsUsable(_activeSystem.SystemDivisionKey) AndAlso headerBranch.is3way = _activeSystem.SystemDivision.Is3way AndAlso
                                    headerBranch.BranchCount = 4 Then
                                    img1 = getImageToolBoxItem(headerBranch.ImageName.ToLower)

                                    lvi.Tag = headerBranch
                                    Exit For
                                End If
                            Next
                            If lvi.Tag Is Nothing Then Continue For

                        Case AccessoriesEnum.HeaderBranch_1branch_8tubes
                            ' This uses the same selection as the 4-tube kit, but with a branch
                            ' count of 8.
                            If _activeSystem.IsLC OrElse _activeSystem.IsRAC OrElse _activeSystem.isLargePAC Then
                                ' LC,RACは配管類非表示
                                GoTo Continue_ACC
                            End If

                            Description = listViewOrder.Name
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1

                            For Each headerBranch As FixedHeaderBranch In FixedDatas.HeaderBranches
                                If headerBranch.IsUsable(_activeSystem.SystemDivisionKey) AndAlso headerBranch.is3way = _activeSystem.SystemDivision.Is3way AndAlso
                                    headerBranch.BranchCount = 8 Then
                                    img1 = getImageToolBoxItem(headerBranch.ImageName.ToLower)

                                    lvi.Tag = headerBranch
                                    Exit For
                                End If
                            Next
                            If lvi.Tag Is Nothing Then Continue For

                        Case AccessoriesEnum.FlowSelectorBallValve_Straight,
                             AccessoriesEnum.FlowSelectorBallValve_Elbow45,
                             AccessoriesEnum.FlowSelectorBallValve_Elbow90,
                             AccessoriesEnum.FlowSelectorBallValve_Puffy,
                             AccessoriesEnum.FlowSelectorMaster_Straight,
                             AccessoriesEnum.FlowSelectorMaster_Elbow45,
                             AccessoriesEnum.FlowSelectorMaster_Elbow90,
                             AccessoriesEnum.FlowSelectorMaster_Puffy,
                             AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Straight,
                             AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow45,
                             AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow90,
                             AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Puffy,
                             AccessoriesEnum.FlowSelectorMaster_MULTI_Straight,
                             AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow45,
                             AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow90,
                             AccessoriesEnum.FlowSelectorMaster_MULTI_Puffy

                            ' Flow selector entries are offered only for 3-way divisions. The
                            ' candidates start as every FixedFlowSelector and are narrowed by each
                            ' UnusedFSSeries flag of the division. ContainsSeries1 removes multi
                            ' selectors, ContainsSeries2 removes series key 3, ContainsSeries3
                            ' removes 4, ContainsSingleModule removes 1 and ContainsSPfanExtended
                            ' removes 5. The Where calls only compose the query; filtering runs
                            ' when Count or First is evaluated.
                            If _activeSystem.SystemDivision.Is3way = False Then
                                '2way -> FlowSelectorでは追加できるのでないことにする。
                                GoTo Continue_ACC
                            End If

                            Dim secondRegion = _activeDocument.Properties.SecondRegion
                            Dim cycle = _activeSystem.Document.Properties.Cycle
                            Dim systemDivisionKey = _activeSystem.SystemDivisionKey
                            Dim linqFS As IEnumerable(Of FixedFlowSelector) =
                                         From flowSelector In FixedDatas.FlowSelectors
                                         Select flowSelector

                            If _activeSystem.SystemDivision.UnusedFSSeries(UseFsUnits.ContainsSeries1) Then
                                linqFS = linqFS.Where(Function(flowSelector) Not flowSelector.IsMulti)
                            End If
                            If _activeSystem.SystemDivision.UnusedFSSeries(UseFsUnits.ContainsSeries2) Then
                                linqFS = linqFS.Where(Function(flowSelector) Not flowSelector.SeriesKey = 3)
                            End If
                            If _activeSystem.SystemDivision.UnusedFSSeries(UseFsUnits.ContainsSeries3) Then
                                linqFS = linqFS.Where(Function(flowSelector) Not flowSelector.SeriesKey = 4)
                            End If
                            If _activeSystem.SystemDivision.UnusedFSSeries(UseFsUnits.ContainsSingleModule) Then
                                linqFS = linqFS.Where(Function(flowSelector) Not flowSelector.SeriesKey = 1)
                            End If
                            If _activeSystem.SystemDivision.UnusedFSSeries(UseFsUnits.ContainsSPfanExtended) Then
                                linqFS = linqFS.Where(Function(flowSelector) Not flowSelector.SeriesKey = 5)
                            End If

                            Dim linqFsResult As IEnumerable(Of FixedFlowSelector) = Nothing
                            Description = listViewOrder.Name
                            Select Case CType(listViewOrder.Key, GlobalModule.AccessoriesEnum)
                                Case AccessoriesEnum.FlowSelectorBallValve_Straight,
                                    AccessoriesEnum.FlowSelectorBallValve_Elbow45,
                                    AccessoriesEnum.FlowSelectorMaster_Straight,
                                    AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Straight

                                    ' The four single-module entries search only non-multi
                                    ' selectors, each tied to one FsSeriesKey through
                                    ' Is1SeriesKey. For example, FlowSelectorBallValve_Elbow45
                                    ' looks for Series3. fsSeries starts as -1 cast to
                                    ' FsSeriesKey, but every enum value reaching this case assigns
                                    ' it.
                                    Dim FC As IEnumerable(Of FixedFlowSelector) = linqFS.Where(Function(flowSelector) Not flowSelector.IsMulti)
                                    Dim fsSeries = CType(-1, FsSeriesKey)
                                    Select Case CType(listViewOrder.Key, GlobalModule.AccessoriesEnum)
                                        Case AccessoriesEnum.FlowSelectorBallValve_Straight 'FlowSelectorBallValveLL
                                            fsSeries = FsSeriesKey.Series2
                                        Case AccessoriesEnum.FlowSelectorBallValve_Elbow45
                                            fsSeries = FsSeriesKey.Series3
                                        Case AccessoriesEnum.FlowSelectorMaster_Straight 'FlowSelector_StandardMaster
                                            fsSeries = FsSeriesKey.Series1
                                        Case AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Straight
                                            fsSeries = FsSeriesKey.Series5
                                    End Select

                                    linqFsResult = FC.Where(Function(flowSelector) flowSelector.Is1SeriesKey(fsSeries))

                                Case AccessoriesEnum.FlowSelectorBallValve_Elbow90,
                                    AccessoriesEnum.FlowSelectorBallValve_Puffy,
                                    AccessoriesEnum.FlowSelectorMaster_Elbow45,
                                    AccessoriesEnum.FlowSelectorMaster_Elbow90,
                                    AccessoriesEnum.FlowSelectorMaster_Puffy,
                                    AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow45,
                                    AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow90,
                                    AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Puffy,
                                    AccessoriesEnum.FlowSelectorMaster_MULTI_Straight,
                                    AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow45,
                                    AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow90,
                                    AccessoriesEnum.FlowSelectorMaster_MULTI_Puffy

                                    ' The remaining twelve entries search multi selectors.
                                    ' fsSeries fixes the required series key, 5 or 1, for the
                                    ' MULTI entries and for FlowSelectorMaster_Elbow45. For the
                                    ' other four entries it stays 0, meaning any series.
                                    Dim fsM As IEnumerable(Of FixedFlowSelector) = linqFS.Where(Function(flowSelector) flowSelector.IsMulti)

                                    Dim fsSeries As Integer = 0
                                    Select Case CType(listViewOrder.Key, GlobalModule.AccessoriesEnum)
                                        Case AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow90,
                                            AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Puffy,
                                            AccessoriesEnum.FlowSelectorMaster_MULTI_Straight,
                                            AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow45
                                            fsSeries = 5
                                        Case AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow45,
                                            AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow90,
                                            AccessoriesEnum.FlowSelectorMaster_MULTI_Puffy,
                                            AccessoriesEnum.FlowSelectorMaster_Elbow45
                                            fsSeries = 1
                                    End Select

                                    Dim seriesKeys As IEnumerable(Of Integer) = fsM.Select(Function(flowSelector) flowSelector.SeriesKey)
                                    ' With fsSeries 0, if every multi selector shares one series
                                    ' key, that key is adopted. For example, keys {5, 5} give
                                    ' fsSeries 5, while {1, 5} leave it 0 so that any series
                                    ' matches. With a fixed fsSeries and no multi selector of that
                                    ' series, Continue For drops the entry.
                                    If fsSeries = 0 Then
                                        Dim otherSeriesKeys As IEnumerable(Of Integer) = seriesKeys.Where(Function(seriesKey) seriesKey <> fsSeries)
                                        If otherSeriesKeys.Any Then
                                            Dim firstSeriesKey As Integer = otherSeriesKeys.First
                                            If seriesKeys.All(Function(seriesKey) seriesKey = firstSeriesKey) Then
                                                fsSeries = firstSeriesKey
                                            End If
                                        End If
                                    ElseIf seriesKeys.All(Function(seriesKey) seriesKey <> fsSeries) Then
                                        Continue For
                                    End If

                                    ' kind is passed to Is5SeriesKey. Each of 4, 6, 8 and 12 is
                                    ' shared by three entries, which fsSeries then tells apart.
                                    ' For example, FlowSelectorMaster_MULTI_Elbow90 uses kind 8
                                    ' with series 1, FlowSelectorBallValveMaster_MULTI_Puffy uses
                                    ' kind 8 with series 5, and FlowSelectorMaster_Elbow90 uses
                                    ' kind 8 with whatever series was derived above.
                                    Dim kind As Integer = 0
                                    Select Case CType(listViewOrder.Key, GlobalModule.AccessoriesEnum)
                                        Case AccessoriesEnum.FlowSelectorBallValve_Elbow90,
                                            AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow90,
                                            AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow45
                                            kind = 4
                                        Case AccessoriesEnum.FlowSelectorBallValve_Puffy,
                                            AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow45,
                                            AccessoriesEnum.FlowSelectorMaster_Elbow45
                                            kind = 6
                                        Case AccessoriesEnum.FlowSelectorMaster_Elbow90,
                                            AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Puffy,
                                            AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow90
                                            kind = 8
                                        Case AccessoriesEnum.FlowSelectorMaster_Puffy,
                                            AccessoriesEnum.FlowSelectorMaster_MULTI_Straight,
                                            AccessoriesEnum.FlowSelectorMaster_MULTI_Puffy
                                            kind = 12
                                    End Select

                                    linqFsResult = fsM.Where(Function(flowSelector) (fsSeries = 0 OrElse flowSelector.SeriesKey = fsSeries) AndAlso flowSelector.Is5SeriesKey(kind))

                            End Select


                            ' An empty result drops the entry through Continue For, even though
                            ' Description was already set from the table. Otherwise the first
                            ' matching selector, in FixedDatas.FlowSelectors order, supplies the
                            ' image and becomes the Tag.
                            If linqFsResult Is Nothing OrElse linqFsResult.Count = 0 Then
                                Continue For
                            End If
                            Dim flowSelectorData As FixedFlowSelector = linqFsResult.First()
                            img1 = getImageToolBoxItem(flowSelectorData.ImageName.ToLower)

                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = flowSelectorData

                        Case AccessoriesEnum.Riser_Up


                            ' Riser entries need the Vertical_VRF floor structure. Up and down
                            ' need at least 2 floors, and through needs at least 3, so a two-floor
                            ' system gets Riser_Up and Riser_Down only.
                            If Not _activeSystem.FloorStructure = FloorStructureKey.Vertical_VRF Then
                                GoTo Continue_ACC
                            End If

                            If _activeSystem.Floors.Count < 2 Then
                                GoTo Continue_ACC
                            End If

                            img1 = getImageToolBoxItem("RiserUp".ToLower)
                            Description = listViewOrder.Name
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = CType(listViewOrder.Key, GlobalModule.AccessoriesEnum)

                        Case AccessoriesEnum.Riser_Down
                            If Not _activeSystem.FloorStructure = FloorStructureKey.Vertical_VRF Then
                                GoTo Continue_ACC
                            End If

                            If _activeSystem.Floors.Count < 2 Then
                                GoTo Continue_ACC
                            End If

                            img1 = getImageToolBoxItem("RiserDown".ToLower)
                            Description = listViewOrder.Name
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = CType(listViewOrder.Key, GlobalModule.AccessoriesEnum)


                        Case AccessoriesEnum.Riser_Through
                            If Not _activeSystem.FloorStructure = FloorStructureKey.Vertical_VRF Then
                                GoTo Continue_ACC
                            End If

                            If _activeSystem.Floors.Count < 3 Then
                                GoTo Continue_ACC
                            End If

                            img1 = getImageToolBoxItem("RiserThrough".ToLower)
                            Description = listViewOrder.Name
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = CType(listViewOrder.Key, GlobalModule.AccessoriesEnum)


                        Case AccessoriesEnum.PageBreak

                            ' Page break has no condition and is listed whenever the table
                            ' includes it.
                            img1 = getImageToolBoxItem("PageBreak".ToLower)
                            Description = listViewOrder.Name
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = CType(listViewOrder.Key, GlobalModule.AccessoriesEnum)

                        Case AccessoriesEnum.shutoffValve

                            ' The shutoff valve entry appears only when some visible shutoff valve
                            ' lists the system's division key, and a division key of 0 skips it.
                            ' It borrows the PMV kit toolbox image, takes its text from the table
                            ' entry and carries the first matching valve as Tag. When nothing
                            ' matches, Description stays empty and the entry is dropped.
                            If FixedDatas.ShutoffValves.Any Then
                                If (_activeSystem IsNot Nothing) AndAlso (_activeSystem.SystemDivisionKey <> 0) Then

                                    Dim shutoffValves = From shv In FixedDatas.ShutoffValves
                                                        Where Not shv.HideFlag AndAlso (shv.DivisionKeys.Contains(_activeSystem.SystemDivisionKey))
                                                        Select shv


                                    If shutoffValves.Any Then
                                        img1 = getImageToolBoxItem("tc_PMVKit_tb".ToLower)
                                        Description = listViewOrder.Name
                                        lvi.Text = Description
                                        lvi.ImageIndex = imageIndex1
                                        lvi.Tag = shutoffValves.First()
                                    End If
                                End If


                            End If

                        Case AccessoriesEnum.LeakDetectorIF
                            '１.R32チェッキ
                            If _activeSystem.isR32VRF = False Then
                                GoTo Continue_ACC
                            End If

                            ' Leak detector interfaces are offered only for R32 VRF systems. The
                            ' first visible detector whose SystemDivisions contain the division
                            ' key is used, and with no match the entry is dropped. The detector's
                            ' ImageName selects the toolbox image when it is not blank; otherwise
                            ' the fixed model-name literal is used as the image name.
                            Dim lDetector As FixedLeakDetectorIF = Nothing
                            For Each item As FixedLeakDetectorIF In FixedDatas.LeakDetectorIFs
                                If Not item.HideFlag AndAlso item.SystemDivisions.ContainsKey(_activeSystem.SystemDivisionKey) Then
                                    lDetector = item
                                    Exit For
                                End If
                            Next

                            If IsNothing(lDetector) Then GoTo Continue_ACC
                            Dim _description = "TCB-LDA1UPE"

                            If Not String.IsNullOrWhiteSpace(lDetector.ImageName) Then
                                _description = lDetector.ImageName
                            End If
                            img1 = getImageToolBoxItem(_description.ToLower)
                            Description = listViewOrder.Name
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = lDetector

                    End Select
' Every entry that reaches this label with text is added, and its tooltip mirrors its text. The
' image is added right after the item, so the image's position matches the imageIndex1 stored in
' the item. imageIndex1 advances only here, so skipped entries leave no gaps.
Continue_ACC:
                    If Description = "" Then Continue For

                    lvi.ToolTipText = lvi.Text
                    _accessoryListView.Items.Add(lvi)
                    _imageLsitAcssory.Images.Add(Description, img1)
                    imageIndex1 = imageIndex1 + 1

                Next

            Else
                ' In this built-in order, text comes from localized resource strings instead of
                ' table names. Entries are filtered by the same rules as the table branch, except
                ' that large PAC systems do not remove ball valve, end cap or header branch
                ' entries.
                Dim itemArray1 = New List(Of AccessoriesEnum)
                itemArray1.Add(AccessoriesEnum.PMVKit)
                itemArray1.Add(AccessoriesEnum.BallValve)
                itemArray1.Add(AccessoriesEnum.EndCap)
                itemArray1.Add(AccessoriesEnum.HeaderBranch_1branch_4tubes)
                itemArray1.Add(AccessoriesEnum.HeaderBranch_1branch_8tubes)
                itemArray1.Add(AccessoriesEnum.FlowSelectorBallValve_Straight)
                itemArray1.Add(AccessoriesEnum.FlowSelectorBallValve_Elbow45)
                itemArray1.Add(AccessoriesEnum.FlowSelectorMaster_Straight)
                itemArray1.Add(AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Straight)

                itemArray1.Add(AccessoriesEnum.FlowSelectorBallValve_Elbow90)
                itemArray1.Add(AccessoriesEnum.FlowSelectorBallValve_Puffy)
                itemArray1.Add(AccessoriesEnum.FlowSelectorMaster_Elbow90)
                itemArray1.Add(AccessoriesEnum.FlowSelectorMaster_Puffy)

                itemArray1.Add(AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow90)
                itemArray1.Add(AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow45)
                itemArray1.Add(AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Puffy)
                itemArray1.Add(AccessoriesEnum.FlowSelectorMaster_MULTI_Straight)

                itemArray1.Add(AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow45)
                itemArray1.Add(AccessoriesEnum.FlowSelectorMaster_Elbow45)
                itemArray1.Add(AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow90)
                itemArray1.Add(AccessoriesEnum.FlowSelectorMaster_MULTI_Puffy)

                itemArray1.Add(AccessoriesEnum.Riser_Up)
                itemArray1.Add(AccessoriesEnum.Riser_Down)
                itemArray1.Add(AccessoriesEnum.Riser_Through)
                itemArray1.Add(AccessoriesEnum.PageBreak)
                itemArray1.Add(AccessoriesEnum.shutoffValve)
                itemArray1.Add(AccessoriesEnum.LeakDetectorIF)

                For Each acce As AccessoriesEnum In itemArray1
                    Dim img1 As Image = Nothing
                    Dim Description As String = ""

                    Dim lvi As New ListViewItem

                    Select Case CType(acce, GlobalModule.AccessoriesEnum)
                        Case AccessoriesEnum.PMVKit
                            ' PMV Kitは入力可能である場合表示
                            If pmvless Then
                                GoTo Continue_ACC2
                            End If

                            img1 = getImageToolBoxItem("tc_PMVKit_tb".ToLower)
                            Description = getString("D0033F0045") '"D0033F0045","PMV Kit"
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            ' This is the same series lookup as in the table branch: -1 becomes
                            ' series key 3, and the first visible kit of that series becomes the
                            ' Tag, which may be Nothing.
                            Dim ks As Integer = CInt(_activeSystem.PMVKitSeries)
                            If ks = -1 Then
                                ks = 3
                            End If
                            For Each pmvKit As VALVIRIO.SystemDrawing.Model.FixedPMVKit In FixedDatas.PMVKits
                                If pmvKit.HideFlag = False AndAlso pmvKit.SeriesKey = ks Then
                                    lvi.Tag = pmvKit
                                    Exit For
                                End If
                            Next

                        Case AccessoriesEnum.BallValve
                            img1 = getImageToolBoxItem("tc_BallValve_tb".ToLower)
                            Description = getString("D0001F0230") '"D0001F0230","Ball Valve"
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = acce

                        Case AccessoriesEnum.EndCap
                            img1 = getImageToolBoxItem("tc_EndCap_tb".ToLower)
                            Description = getString("DO001O0014") '"DO001O0014","End Cap"
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = acce

                        Case AccessoriesEnum.HeaderBranch_1branch_4tubes
                            ' Header branch kits are hidden for LC and RAC systems here. The
                            ' branch count and 3-way matching work as in the table branch, and a
                            ' missing kit drops the entry through Continue For.
                            If _activeSystem.IsLC OrElse _activeSystem.IsRAC Then
                                ' LC,RACは配管類非表示
                                GoTo Continue_ACC2
                            End If

                            Description = getString("DO001O0015") '"DO001O0015","Header Branch Kit"
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1

                            For Each headerBranch As FixedHeaderBranch In FixedDatas.HeaderBranches
                                If headerBranch.IsUsable(_activeSystem.SystemDivisionKey) AndAlso headerBranch.is3way = _activeSystem.SystemDivision.Is3way AndAlso
                                    headerBranch.BranchCount = 4 Then
                                    img1 = getImageToolBoxItem(headerBranch.ImageName.ToLower)

                                    lvi.Tag = headerBranch
                                    Exit For
                                End If
                            Next
                            If lvi.Tag Is Nothing Then Continue For


                        Case AccessoriesEnum.HeaderBranch_1branch_8tubes
                            If _activeSystem.IsLC OrElse _activeSystem.IsRAC Then
                                ' LC,RACは配管類非表示
                                GoTo Continue_ACC2
                            End If

                            Description = getString("DO001O0016") '"DO001O0016","Header Branch Kit (1 branch x 8 tubes)"
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1

                            For Each headerBranch As FixedHeaderBranch In FixedDatas.HeaderBranches
                                If headerBranch.IsUsable(_activeSystem.SystemDivisionKey) AndAlso headerBranch.is3way = _activeSystem.SystemDivision.Is3way AndAlso
                                    headerBranch.BranchCount = 8 Then
                                    img1 = getImageToolBoxItem(headerBranch.ImageName.ToLower)

                                    lvi.Tag = headerBranch
                                    Exit For
                                End If
                            Next
                            If lvi.Tag Is Nothing Then Continue For


                        Case AccessoriesEnum.FlowSelectorBallValve_Straight,
                                AccessoriesEnum.FlowSelectorBallValve_Elbow45,
                                AccessoriesEnum.FlowSelectorBallValve_Elbow90,
                                AccessoriesEnum.FlowSelectorBallValve_Puffy,
                                AccessoriesEnum.FlowSelectorMaster_Straight,
                                AccessoriesEnum.FlowSelectorMaster_Elbow45,
                                AccessoriesEnum.FlowSelectorMaster_Elbow90,
                                AccessoriesEnum.FlowSelectorMaster_Puffy,
                                AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Straight,
                                AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow45,
                                AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow90,
                                AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Puffy,
                                AccessoriesEnum.FlowSelectorMaster_MULTI_Straight,
                                AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow45,
                                AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow90,
                                AccessoriesEnum.FlowSelectorMaster_MULTI_Puffy

                            If _activeSystem.SystemDivision.Is3way = False Then
                                '2way -> FlowSelectorでは追加できるのでないことにする。
                                GoTo Continue_ACC2
                            End If

                            Dim secondRegion = _activeDocument.Properties.SecondRegion
                            Dim cycle = _activeSystem.Document.Properties.Cycle
                            Dim systemDivisionKey = _activeSystem.SystemDivisionKey
                            Dim linqFS As IEnumerable(Of FixedFlowSelector) =
                                         From flowSelector In FixedDatas.FlowSelectors
                                         Select flowSelector

                            If _activeSystem.SystemDivision.UnusedFSSeries(UseFsUnits.ContainsSeries1) Then
                                linqFS = linqFS.Where(Function(flowSelector) Not flowSelector.IsMulti)
                            End If
                            If _activeSystem.SystemDivision.UnusedFSSeries(UseFsUnits.ContainsSeries2) Then
                                linqFS = linqFS.Where(Function(flowSelector) Not flowSelector.SeriesKey = 3)
                            End If
                            If _activeSystem.SystemDivision.UnusedFSSeries(UseFsUnits.ContainsSeries3) Then
                                linqFS = linqFS.Where(Function(flowSelector) Not flowSelector.SeriesKey = 4)
                            End If
                            If _activeSystem.SystemDivision.UnusedFSSeries(UseFsUnits.ContainsSingleModule) Then
                                linqFS = linqFS.Where(Function(flowSelector) Not flowSelector.SeriesKey = 1)
                            End If
                            If _activeSystem.SystemDivision.UnusedFSSeries(UseFsUnits.ContainsSPfanExtended) Then
                                linqFS = linqFS.Where(Function(flowSelector) Not flowSelector.SeriesKey = 5)
                            End If

                            Dim linqFsResult As IEnumerable(Of FixedFlowSelector) = Nothing
                            Dim _str = ""
                            ' Description is reset so that the empty-result jump to Continue_ACC2
                            ' drops the entry. _str holds the resource key for the entry, and
                            ' getString is called only after a selector was found. Unlike the
                            ' table branch, the multi entries do not derive a series from the
                            ' available selectors. fsSeries stays 0 for the four entries that do
                            ' not set it, and a fixed series with no match simply yields an empty
                            ' result.
                            Description = ""
                            Select Case CType(acce, GlobalModule.AccessoriesEnum)
                                Case AccessoriesEnum.FlowSelectorBallValve_Straight,
                                    AccessoriesEnum.FlowSelectorBallValve_Elbow45,
                                    AccessoriesEnum.FlowSelectorMaster_Straight,
                                    AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Straight

                                    Dim FC As IEnumerable(Of FixedFlowSelector) = linqFS.Where(Function(flowSelector) Not flowSelector.IsMulti)
                                    Dim fsSeries = CType(-1, FsSeriesKey)
                                    Select Case CType(acce, GlobalModule.AccessoriesEnum)
                                        Case AccessoriesEnum.FlowSelectorBallValve_Straight 'FlowSelectorBallValveLL
                                            fsSeries = FsSeriesKey.Series2
                                            _str = "DO001O0017" '"DO001O0017","Flow Selector Ball Valve LL"

                                        Case AccessoriesEnum.FlowSelectorBallValve_Elbow45
                                            fsSeries = FsSeriesKey.Series3
                                            _str = "DO001O0018" '"DO001O0018","Flow Selector Ball Valve LS"

                                        Case AccessoriesEnum.FlowSelectorMaster_Straight 'FlowSelector_StandardMaster
                                            fsSeries = FsSeriesKey.Series1
                                            _str = "D0001F1351" '"D0001F1351","Flow Selector Master (Straight)"

                                        Case AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Straight
                                            fsSeries = FsSeriesKey.Series5
                                            ' This entry reuses the text key of
                                            ' FlowSelectorBallValve_Straight, while its search
                                            ' looks for Series5.
                                            _str = "DO001O0017"

                                    End Select

                                    linqFsResult = FC.Where(Function(flowSelector) flowSelector.Is1SeriesKey(fsSeries))
                                Case AccessoriesEnum.FlowSelectorBallValve_Elbow90,
                                         AccessoriesEnum.FlowSelectorBallValve_Puffy,
                                         AccessoriesEnum.FlowSelectorMaster_Elbow45,
                                         AccessoriesEnum.FlowSelectorMaster_Elbow90,
                                         AccessoriesEnum.FlowSelectorMaster_Puffy,
                                         AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow45,
                                         AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow90,
                                         AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Puffy,
                                         AccessoriesEnum.FlowSelectorMaster_MULTI_Straight,
                                         AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow45,
                                         AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow90,
                                         AccessoriesEnum.FlowSelectorMaster_MULTI_Puffy

                                    Dim fsM As IEnumerable(Of FixedFlowSelector) = linqFS.Where(Function(flowSelector) flowSelector.IsMulti)

                                    Dim kind As Integer = 0
                                    Dim fsSeries As Integer = 0
                                    Select Case CType(acce, GlobalModule.AccessoriesEnum)
                                        Case AccessoriesEnum.FlowSelectorBallValve_Elbow90
                                            kind = 4
                                            _str = "DO001O0019" '"DO001O0019","Flow Selector Ball Valve RL"

                                        Case AccessoriesEnum.FlowSelectorBallValve_Puffy
                                            kind = 6
                                            _str = "DO001O0020" '"DO001O0020","Flow Selector Ball Valve RS"

                                        Case AccessoriesEnum.FlowSelectorMaster_Elbow90
                                            kind = 8
                                            _str = "D0001F1352" '"D0001F1352","Flow Selector Master (Elbow 90°)S"

                                        Case AccessoriesEnum.FlowSelectorMaster_Puffy
                                            kind = 12
                                            _str = "D0001F1353" '"D0001F1353","Flow Selector Master (Gradual Reducer)"

                                        Case AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow90
                                            kind = 4
                                            fsSeries = 5
                                            _str = "D0001F1572"

                                        Case AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Elbow45
                                            kind = 6
                                            fsSeries = 5
                                            _str = "D0001F1578"

                                        Case AccessoriesEnum.FlowSelectorBallValveMaster_MULTI_Puffy
                                            kind = 8
                                            fsSeries = 5
                                            _str = "D0001F1573"

                                        Case AccessoriesEnum.FlowSelectorMaster_MULTI_Straight
                                            kind = 12
                                            fsSeries = 5
                                            _str = "D0001F1574"

                                        Case AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow45
                                            kind = 4
                                            fsSeries = 1
                                            _str = "D0001F1575"

                                        Case AccessoriesEnum.FlowSelectorMaster_Elbow45
                                            kind = 6
                                            fsSeries = 1
                                            _str = "D0001F1579"

                                        Case AccessoriesEnum.FlowSelectorMaster_MULTI_Elbow90
                                            kind = 8
                                            fsSeries = 1
                                            _str = "D0001F1576"

                                        Case AccessoriesEnum.FlowSelectorMaster_MULTI_Puffy
                                            kind = 12
                                            fsSeries = 1
                                            _str = "D0001F1577"

                                    End Select
                                    ' The kind and series pairs are the same as in the table
                                    ' branch. For example, FlowSelectorMaster_MULTI_Puffy needs a
                                    ' multi selector with series key 1 that Is5SeriesKey accepts
                                    ' for kind 12.
                                    linqFsResult = fsM.Where(Function(flowSelector) (fsSeries = 0 OrElse flowSelector.SeriesKey = fsSeries) AndAlso flowSelector.Is5SeriesKey(kind))

                            End Select


                            If linqFsResult Is Nothing OrElse linqFsResult.Count = 0 Then
                                GoTo Continue_ACC2
                            End If

                            Dim flowSelectorData As FixedFlowSelector = linqFsResult.First()

                            Description = getString(_str)
                            img1 = getImageToolBoxItem(flowSelectorData.ImageName.ToLower)
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = flowSelectorData


                        Case AccessoriesEnum.Riser_Up


                            ' The riser rules match the table branch: Vertical_VRF floor
                            ' structure, at least 2 floors for up and down, and at least 3 for
                            ' through.
                            If Not _activeSystem.FloorStructure = FloorStructureKey.Vertical_VRF Then
                                GoTo Continue_ACC2
                            End If

                            If _activeSystem.Floors.Count < 2 Then
                                GoTo Continue_ACC2
                            End If

                            img1 = getImageToolBoxItem("RiserUp".ToLower)
                            Description = getString("DO001O0035") '"DO001O0035","Pipe Riser Up"
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = acce


                        Case AccessoriesEnum.Riser_Down
                            If Not _activeSystem.FloorStructure = FloorStructureKey.Vertical_VRF Then
                                GoTo Continue_ACC2
                            End If

                            If _activeSystem.Floors.Count < 2 Then
                                GoTo Continue_ACC2
                            End If

                            img1 = getImageToolBoxItem("RiserDown".ToLower)

                            Description = getString("DO001O0036") '"DO001O0036","Pipe Riser Down"
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = acce


                        Case AccessoriesEnum.Riser_Through
                            If Not _activeSystem.FloorStructure = FloorStructureKey.Vertical_VRF Then
                                GoTo Continue_ACC2
                            End If

                            If _activeSystem.Floors.Count < 3 Then
                                GoTo Continue_ACC2
                            End If

                            img1 = getImageToolBoxItem("RiserThrough".ToLower)
                            Description = getString("DO001O0037") '"DO001O0037","Pipe Riser Through"
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = acce

                        Case AccessoriesEnum.PageBreak

                            img1 = getImageToolBoxItem("PageBreak".ToLower)
                            Description = getString("DO001O0008")
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = acce

                        Case AccessoriesEnum.shutoffValve

                            ' The text here is the matched valve's own Description rather than a
                            ' resource string. shutoffValves is a deferred query, so each read of
                            ' First runs the filter again.
                            If FixedDatas.ShutoffValves.Any Then
                                If (_activeSystem IsNot Nothing) AndAlso (_activeSystem.SystemDivisionKey <> 0) Then

                                    Dim shutoffValves = From shv In FixedDatas.ShutoffValves
                                                        Where Not shv.HideFlag AndAlso (shv.DivisionKeys.Contains(_activeSystem.SystemDivisionKey))
                                                        Select shv


                                    If shutoffValves.Any Then
                                        img1 = getImageToolBoxItem("tc_PMVKit_tb".ToLower)
                                        Description = shutoffValves.First.Description
                                        lvi.Text = Description
                                        lvi.ImageIndex = imageIndex1
                                        lvi.Tag = shutoffValves.First
                                    End If
                                End If


                            End If


                        Case AccessoriesEnum.LeakDetectorIF
                            '１.R32チェッキ
                            If _activeSystem.isR32VRF = False Then
                                GoTo Continue_ACC2
                            End If


                            ' The detector lookup matches the table branch, but the image and text
                            ' here are fixed: the LeakDetectorIF toolbox image and a resource
                            ' string.
                            Dim lDetector As FixedLeakDetectorIF = Nothing
                            For Each item As FixedLeakDetectorIF In FixedDatas.LeakDetectorIFs
                                If Not item.HideFlag AndAlso item.SystemDivisions.ContainsKey(_activeSystem.SystemDivisionKey) Then
                                    lDetector = item
                                    Exit For
                                End If
                            Next
                            If lDetector Is Nothing Then GoTo Continue_ACC2


                            img1 = getImageToolBoxItem("LeakDetectorIF".ToLower)
                            Description = getString("D0001F1489")
                            lvi.Text = Description
                            lvi.ImageIndex = imageIndex1
                            lvi.Tag = lDetector


                    End Select
' This is the same add step as Continue_ACC. Entries with an empty Description are dropped, and
' the image index advances only for added items.
Continue_ACC2:
                    If Description = "" Then Continue For

                    lvi.ToolTipText = lvi.Text
                    _accessoryListView.Items.Add(lvi)
                    _imageLsitAcssory.Images.Add(Description, img1)
                    imageIndex1 = imageIndex1 + 1

                Next


            End If

            ' Both image properties share one list, which lets the next call recognize and dispose
            ' it. Column 0 exists because it was re-added above, and -2 autosizes it now that the
            ' items are in.
            _accessoryListView.LargeImageList = _imageLsitAcssory
            _accessoryListView.SmallImageList = _imageLsitAcssory
            SettingToolTip(_accessoryListView)

            _accessoryListView.Columns(0).Width = -2
        End If

        ' All four controls are re-enabled first and then narrowed. Systems whose Text is Central
        ' Controls, Ventilators or ERV disable piping and wiring, then return before the
        ' input-mode checks.
        Me._unitListView.Enabled = True
        Me._accessoryListView.Enabled = True
        Me._pipngPanel.Enabled = True
        Me._wiringPanel.Enabled = True
        If _activeSystem.Text = "Central Controls" OrElse
           _activeSystem.Text = "Ventilators" OrElse
           _activeSystem.Text = "ERV" Then
            Me._pipngPanel.Enabled = False
            Me._wiringPanel.Enabled = False
            Exit Sub
        End If

        ' Component and IMS input modes of the system disable both lists, the piping panel and the
        ' IMS button, while the IMS button may stay visible. The wiring panel is then enabled in
        ' every mode.
        If _activeSystem.InputMode = InputModeTypes.Component OrElse _activeSystem.InputMode = InputModeTypes.IMS Then
            ' 入力不可
            Me._unitListView.Enabled = False
            Me._accessoryListView.Enabled = False
            Me._pipngPanel.Enabled = False
            Me._callIMSButton.Enabled = False
        Else
            Me._pipngPanel.Enabled = True
        End If
        Me._wiringPanel.Enabled = True
        ' Large PAC systems keep wiring disabled whatever the input mode.
        If _activeSystem.isLargePAC Then
            Me._wiringPanel.Enabled = False
        End If


    End Sub

    ''' <summary>コントロールの表示・非表示</summary>
    Private Sub SetCtrlVisible(ByVal ctrl As Control, ByVal visible As Boolean)
        ' Only Visible changes; the control's Enabled state is left as it was.
        ctrl.Visible = visible
    End Sub

#End Region

End Class
