' Builds a one-page equipment list sheet for the whole document. getValues walks every tubing
' system that IsOutputTS accepts and totals each unit, option, branch and controller by its model
' text into the dictionaries held in _values; each Add helper either creates an entry or adds to
' the quantity of an existing one. UpdateSheet then writes the titles, the numbered setting
' comments, the footer and the project name. After that it writes one row per dictionary entry
' below the ProductName row, growing the sheet by copying a template row ahead of each write.
' getValues has to run before any Add helper or output loop, because it is what creates the
' dictionaries.
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
    ''' <summary>
    ''' Sheet built from sheet 20's template. Its only state between calls is _values, which each
    ''' UpdateSheet call replaces in full.
    ''' </summary>
    Public Class ReportSheetOf_20
        Inherits ReportSheet
        ''' <summary>
        ''' Filled by getValues and read by UpdateSheet. Its dictionary fields stay Nothing until
        ''' getValues has run at least once.
        ''' </summary>
        Private _values As OutputValues
#Region " Private Enums "
        '----------------------------------------------------------
        ' 列名
        ' Excel 機器能力表 は列位置をセルボックス結合したエリアとして扱うため、同じ列番号が自動で複数存在するため、
        ' 設定用キーの列番号は各シートでユニークな番号としている
        '----------------------------------------------------------
        Private Enum TitleCkey
            Title001 = 1
            Title011 = 11
            Title012 = 12
            Title013 = 13
            ''' <summary>
            ''' Written only when the simple-mode and OutputMode.Excel check in setSheetTitle
            ''' passes. In other modes that title cell keeps whatever the template holds.
            ''' </summary>
            Title10001 = 10001
        End Enum
        '----------------------------------------------------------
        ' 列名
        '----------------------------------------------------------
        Private Enum Ckey
            Building = 1001
            ''' <summary>
            ''' The row that GetRow returns for this key is the base row. Every list row is copied
            ''' from it and written relative to it.
            ''' </summary>
            ProductName = 1101
            ModelName = 1102
            Qty = 1103
            Comment = 1201
        End Enum
#End Region
        ''' <summary>CSVに入れる沖縄用データ構造体</summary>
        Public Structure ItemValue
            ''' <summary>
            ''' Also used as the dictionary key, so two items with the same model text become one
            ''' row.
            ''' </summary>
            Dim model As String
            ''' <summary>
            ''' Starts at 1 (or at the quantity passed in) and grows each time the same model is
            ''' added again.
            ''' </summary>
            Dim quantity As Integer
            Dim description As String
        End Structure
        ''' <summary>
        ''' Held by value inside the _values field. Assigning its fields through Me._values updates
        ''' the field itself, not a copy.
        ''' </summary>
        Public Structure OutputValues
            Public ProjectName As String
            ''' <summary>
            ''' Each list maps model text to one ItemValue. The output order is fixed by list: OU,
            ''' IU, YJ, MFS, LDIF, AC, then CCD, and each list gives one sheet row per distinct
            ''' model.
            ''' </summary>
            Public OuList As Dictionary(Of String, ItemValue)
            Public IuList As Dictionary(Of String, ItemValue)
            Public YjList As Dictionary(Of String, ItemValue)
            Public MfsList As Dictionary(Of String, ItemValue)
            Public LdIFList As Dictionary(Of String, ItemValue)
            Public AcList As Dictionary(Of String, ItemValue)
            Public CcdList As Dictionary(Of String, ItemValue)
            ''' <summary> 基本設定コメント一覧 </summary>
            Public Comment As Dictionary(Of Integer, String)
        End Structure

        ''' <summary>
        ''' The sheet's index name comes from GetString and is trimmed. It is also used as
        ''' _sheetName, so the generated sheet carries that text as its name.
        ''' </summary>
        Public Sub New(document As VALVIRIO.SystemDrawing.Model.Document,
                pageNumber As Belnedex.ExBook.EC.PageNumber)
            MyBase.New(document, pageNumber)
            IndexName = Me.GetString("D0053F0022").Trim()
            ' The same base sheet is used as the template and as the insertion anchor, so the new
            ' sheet is placed right after the sheet it copies.
            BaseSheetName = MyBase.GetSheetName(20)
            InsertAfterSheetName = BaseSheetName
            Me._sheetName = Me.IndexName
        End Sub

#Region "【出力】"

        ''' <summary>
        ''' Runs the whole output for one sheet. It sets the mode, writes the titles, gathers the
        ''' data, writes the comments and footer, then expands the list rows. It returns True on
        ''' every path that completes.
        ''' </summary>
        Public Overrides Function UpdateSheet(exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean
            'Firstデータは元に戻す（ Mode = ReportSheet.Modes.Edit は不要）
            MyBase.Mode = ReportSheet.Modes.Output

            Call Me.setSheetTitle(exSheet) ' シートタイトル設定処理
            ' Must come before the comment loop and the list loops. It replaces every dictionary
            ' in _values, so running UpdateSheet again never doubles the quantities.
            Call Me.getValues()

            '--基本設定コメントを出力
            For Each comment As KeyValuePair(Of Integer, String) In Me._values.Comment
                ' The comment position goes in the same argument slot that rowShift fills for list
                ' rows. The key from getValues (0 for setting 103, 1 for 104, and so on) therefore
                ' picks the line.
                exSheet.SetValue(Ckey.Comment, comment.Key, Nothing, comment.Value)
            Next
            ' Written before any list rows are copied in.
            Me.SetFooter(exSheet)
            '出力データ表示開始位置
            Dim rowShift = 0
            With exSheet
                ' The list rows are written at offsets 0, 1, 2 and so on from this row, counted by
                ' rowShift across all seven lists in turn.
                Dim baseRow As Integer = .GetRow(Ckey.ProductName)
                Dim baseColumn As Integer = 1
                '工事名称                
                .SetValue(Ckey.Building, rowShift, Nothing, Me._values.ProjectName)
                'リストデータ出力
                ' OU List
                For Each ou As ItemValue In Me._values.OuList.Values
                    ' Before each write, the current row is copied one row down, so an unwritten
                    ' copy of the template always sits just below the last filled row. With
                    ' baseRow 10 and three items: copy 10 to 11 and write row 10, copy 11 to 12
                    ' and write row 11, copy 12 to 13 and write row 12. That leaves rowShift at 3.
                    .CopyRow(baseRow + rowShift, baseColumn, baseRow + rowShift + 1, True)
                    ' The description goes in the ProductName column and the model in ModelName.
                    ' For IU rows this is the text built in getValues, such as the HP form.
                    .SetValue(Ckey.ProductName, rowShift, Nothing, ou.description)
                    .SetValue(Ckey.ModelName, rowShift, Nothing, ou.model)
                    .SetValue(Ckey.Qty, rowShift, Nothing, ou.quantity)
                    rowShift += 1
                Next
                '" IU List"
                For Each iu As ItemValue In Me._values.IuList.Values
                    .CopyRow(baseRow + rowShift, baseColumn, baseRow + rowShift + 1, True)
                    .SetValue(Ckey.ProductName, rowShift, Nothing, iu.description)
                    .SetValue(Ckey.ModelName, rowShift, Nothing, iu.model)
                    .SetValue(Ckey.Qty, rowShift, Nothing, iu.quantity)
                    rowShift += 1
                Next
                '" YJ List"
                For Each yj As ItemValue In Me._values.YjList.Values
                    .CopyRow(baseRow + rowShift, baseColumn, baseRow + rowShift + 1, True)
                    .SetValue(Ckey.ProductName, rowShift, Nothing, yj.description)
                    .SetValue(Ckey.ModelName, rowShift, Nothing, yj.model)
                    .SetValue(Ckey.Qty, rowShift, Nothing, yj.quantity)
                    rowShift += 1
                Next
                '" MFS List"
                For Each mfs As ItemValue In Me._values.MfsList.Values
                    .CopyRow(baseRow + rowShift, baseColumn, baseRow + rowShift + 1, True)
                    .SetValue(Ckey.ProductName, rowShift, Nothing, mfs.description)
                    .SetValue(Ckey.ModelName, rowShift, Nothing, mfs.model)
                    .SetValue(Ckey.Qty, rowShift, Nothing, mfs.quantity)
                    rowShift += 1
                Next
                ' "LDIF List"
                For Each ldIf As ItemValue In Me._values.LdIFList.Values
                    .CopyRow(baseRow + rowShift, baseColumn, baseRow + rowShift + 1, True)
                    .SetValue(Ckey.ProductName, rowShift, Nothing, ldIf.description)
                    .SetValue(Ckey.ModelName, rowShift, Nothing, ldIf.model)
                    .SetValue(Ckey.Qty, rowShift, Nothing, ldIf.quantity)
                    rowShift += 1
                Next
                ' AC List
                For Each ac As ItemValue In Me._values.AcList.Values
                    .CopyRow(baseRow + rowShift, baseColumn, baseRow + rowShift + 1, True)
                    .SetValue(Ckey.ProductName, rowShift, Nothing, ac.description)
                    .SetValue(Ckey.ModelName, rowShift, Nothing, ac.model)
                    .SetValue(Ckey.Qty, rowShift, Nothing, ac.quantity)
                    rowShift += 1
                Next
                ' CCD List
                For Each ccd As ItemValue In Me._values.CcdList.Values
                    .CopyRow(baseRow + rowShift, baseColumn, baseRow + rowShift + 1, True)
                    .SetValue(Ckey.ProductName, rowShift, Nothing, ccd.description)
                    .SetValue(Ckey.ModelName, rowShift, Nothing, ccd.model)
                    .SetValue(Ckey.Qty, rowShift, Nothing, ccd.quantity)
                    rowShift += 1
                Next
                ' Removes the spare copy left below the last written row (row 13 in the example
                ' above). When every list is empty nothing was copied, so the template row stays
                ' as it is.
                If rowShift > 0 Then
                    .DeleteRow(baseRow + rowShift, baseColumn)
                End If
            End With
            Return True

        End Function

        ''' <summary>
        ''' 総ページ数取得
        '''  ※シート単位のページ数を設定してください。
        '''    ただし、内部でExSheet毎のGetPageCnt処理を呼ぶ場合にはExBookに対する出力ページ数を設定してください。
        ''' </summary>
        ''' <param name="exSheet"></param>
        ''' <returns></returns>
        Public Overrides Function GetPageCnt(ByVal exSheet As ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer
            ' The page count is fixed at 1 whatever the sheet holds and whatever isReacquire says.
            ' The value is also stored in PrePageCnt.
            Me.PrePageCnt = 1
            Return Me.PrePageCnt
        End Function

#End Region

        ''' <summary>シートタイトル設定処理</summary>
        ''' <param name="exSheet">EXシートオブジェクト</param>
        Private Sub setSheetTitle(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)

            ' Each title cell gets its text from GetString, addressed by the sheet-unique
            ' TitleCkey numbers.
            With exSheet
#Region "タイトル部出力"
                ' 機器構成表
                .SetValue(TitleCkey.Title001, Me.GetString("D0102F0000"))
                ' 機器構成表の終わり
                .SetValue(TitleCkey.Title011, Me.GetString("D0102F0001"))
                ' 作成日：令和　年　月　日
                ' 使用ファンクションが異なるため、使用するライブラリもカテゴリーを変更
                .SetValue(TitleCkey.Title012, Me.GetString("D0097F0002"))
                ' Designer's Load Calculation Sheet PURY
                .SetValue(TitleCkey.Title013, Me.GetString("D0102F0002"))

                ' Both conditions are needed: simple mode alone, or Excel output alone, leaves the
                ' extra heading unwritten.
                If RootConstants.IsSimpleMode AndAlso MyBase.ProcessingMode = OutputMode.Excel Then
                    '簡易設定　エクセル出力時のみシートタイトルにシート名＋個別名を記載する
                    '見出し    
                    .SetValue(TitleCkey.Title10001, Me.GetString("D0059F0022"))
                End If

#End Region
            End With
        End Sub
        Private Function IsCustomStd(ts As TubingSystem) As Boolean
            Return False
        End Function
        ''' <summary>
        ''' Resets _values, then for each accepted tubing system adds outdoor units, their boards
        ''' and options, indoor units, ventilators, ERV kits and their accessories, joints and
        ''' branches, flow selectors, and leak, PMV, shutoff and ball valve items. After the loop it
        ''' adds the central controllers once for the whole document and builds the comment lines.
        ''' </summary>
        Private Sub getValues()
            Me._values.ProjectName = _document.Properties.SubjectName.Trim()
            ' New dictionaries on every call, so totals never carry over from an earlier output.
            Me._values.OuList = New Dictionary(Of String, ItemValue)
            Me._values.IuList = New Dictionary(Of String, ItemValue)
            Me._values.YjList = New Dictionary(Of String, ItemValue)
            Me._values.MfsList = New Dictionary(Of String, ItemValue)
            Me._values.LdIFList = New Dictionary(Of String, ItemValue)
            Me._values.AcList = New Dictionary(Of String, ItemValue)
            Me._values.CcdList = New Dictionary(Of String, ItemValue)
            Me._values.Comment = New Dictionary(Of Integer, String)
            '--ODU
            For Each ts As TubingSystem In _document.TubingSystems
                ' A system that IsOutputTS rejects adds nothing to any list.
                If IsOutputTS(ts) Then
                    '12	Outdoor Unit の出力 
                    Dim mOu As FixedOutdoorUnit = Nothing
                    ' Picks one master outdoor unit per system, in this order: the set unit, then
                    ' the Master of the first entry in OutdoorUnits, then the large PAC detail's
                    ' unit. If none of these applies, no OU row comes from this system.
                    If ts.SetOutdoorUnit IsNot Nothing Then
                        mOu = ts.SetOutdoorUnit
                    ElseIf ts.OutdoorUnits IsNot Nothing AndAlso ts.OutdoorUnits.Count > 0 Then
                        mOu = ts.OutdoorUnits.ItemAt(0).Master
                    ElseIf (ts.isLargePAC = True) Then
                        mOu = ts.LargePACDetail.OutdoorUnit
                    End If
                    If mOu IsNot Nothing Then
                        Dim mName = String.Empty
                        ' The model name depends on the system's AntiCorrosion setting, so the
                        ' same unit with and without it can become two separate rows.
                        mName = mOu.ModelName(ts.AntiCorrosion)
                        AddOuList(mName, mOu.Division.DivisionName)
                        ' A large PAC system counts its master unit once per system. With
                        ' SystemCount 3 the loop runs for 2 and 3, so that model gains 3 in OuList
                        ' from this system.
                        If ts.isLargePAC = True AndAlso ts.LargePACDetail.SystemCount > 1 Then
                            For systemcount As Integer = 2 To ts.LargePACDetail.SystemCount
                                AddOuList(mName, mOu.Division.DivisionName)
                            Next
                        End If
                    End If
                    ' Collects the actual outdoor unit objects for boards and options. It uses
                    ' OutdoorUnits when present; otherwise, for large PAC, it uses the units in
                    ' positions 0 through 2 that have any.
                    Dim ouList As New List(Of OutdoorUnit)
                    If ts.OutdoorUnits IsNot Nothing AndAlso ts.OutdoorUnits.Count > 0 Then
                        ouList.AddRange(ts.OutdoorUnits)
                    ElseIf (ts.isLargePAC = True) Then
                        For pos As LargePACSysPos = 0 To 2
                            If ts.LargePACUnits(pos).Units.Count > 0 Then
                                ouList.AddRange(ts.LargePACUnits(pos).Units)
                            End If
                        Next
                    End If
                    If ouList.Any Then
                        ' Bords
                        For Each ou As OutdoorUnit In ouList
                            ' Each installed board adds 1 to AcList under its model number. Boards
                            ' with the same model number across units are summed.
                            For Each bord As KeyValuePair(Of Integer, FixedOutdoorUnit_Option) In ou.OptionBords
                                AddAcList(bord.Value.ModelNumber, bord.Value.Name)
                            Next
                        Next
                        ' Options
                        For Each ou As OutdoorUnit In ouList
                            For Each opt1 In ou.Options
                                For Each opt2 In opt1.Value
                                    ' Each inner entry maps an option key to a quantity. The key
                                    ' is looked up in FixedDatas.OutdoorUnit_Options to get the
                                    ' model number and name.
                                    Dim op As FixedOutdoorUnit_Option = FixedDatas.OutdoorUnit_Options(opt2.Key)
                                    Dim quantity As Integer = opt2.Value
                                    ' Zero or negative quantities are skipped. A quantity of 2
                                    ' adds 2 to that model's total in one call.
                                    If quantity > 0 Then
                                        AddAcList(op.ModelNumber, op.Name, quantity)
                                    End If
                                Next
                            Next
                        Next
                    End If
                    '13	Indoor Unit の出力
                    If ts.IndoorUnits IsNot Nothing Then
                        'ITで返されるワイヤレスリモコンの適切な数を把握中に記録してください
                        '統一コントローラー付き空気清浄機が使用されている場合は統中アクセスリモートコントローラーをカウントしています
                        Dim hasCountWlessRemocon As Boolean = False
                        Dim prWless As New List(Of Object)
                        If Me.IsCustomStd(ts) = True Then
                            Dim lc As FixedLCDetail_JP = ts.LCDetailsJP
                            If lc IsNot Nothing Then
                                Dim rmcGroupWire As FixedRemoteController = Nothing
                                Dim rmcGroupWless As FixedRemoteController = Nothing
                                Dim prRmcGroupWless As FixedRemoteController = Nothing
                                rmcGroupWire = lc.GetRMCWired
                                rmcGroupWless = lc.GetRMCWlessSend
                                prRmcGroupWless = lc.GetRMCWlessRecv
                                If ts.LC_UseWireless = True Then
                                    If rmcGroupWless IsNot Nothing Then
                                        prWless.Add(rmcGroupWless)
                                    End If
                                    If prRmcGroupWless IsNot Nothing Then
                                        prWless.Add(prRmcGroupWless)
                                    End If
                                Else
                                    If rmcGroupWire IsNot Nothing Then
                                        prWless.Add(rmcGroupWire)
                                    End If
                                End If
                            End If
                            '空気清浄機　追加対応
                            Dim ipOpKey As Integer = lc.PanelKey
                            If FixedDatas.IndoorUnit_Options.Contains(ipOpKey) Then
                                Dim masterPanel As FixedIndoorUnit_Option = FixedDatas.IndoorUnit_Options(ipOpKey)
                                If masterPanel IsNot Nothing Then
                                    prWless.Add(masterPanel)
                                End If
                            End If
                        End If
                        For Each iu As IndoorUnit In ts.IndoorUnits.GetIndoorUnits
                            ' A unit lacking either Master or MasterDivision is skipped entirely,
                            ' including its accessories, controllers, timer and panel.
                            If iu.Master IsNot Nothing AndAlso iu.MasterDivision IsNot Nothing Then
                                '13	Indoor Unit の出力
                                'Excelで出力するIU一覧情報には次の項目を設定してください：
                                'IU	Hp	Model Number
                                '銅管材質の場合はIUのサブシリーズ部分が	Nomillを含まないでください
                                '出力形式は「{(5「Hp」+4.5「1文字ONLY表示」)「形式情報」}」です
                                'TSが産業用チラーの場合は「Condensing Unit/Chiller」という形式情報を出力してください。
                                'それ以外の場合は「Multi Split」を出力してください。

                                If ts.IsLC OrElse ts.IsRAC OrElse ts.IsIMS Then
                                    ' For LC, RAC or IMS systems the description is only the
                                    ' division type name. All other systems prefix the capacity
                                    ' code; for example, code 8 and type "Ceiling" give "8HP
                                    ' Ceiling". When one model appears again, the description from
                                    ' the latest call replaces the earlier one.
                                    Dim typeName = iu.MasterDivision.TypeName
                                    AddIuList(iu.Master.ModelName, typeName)
                                Else
                                    Dim capa = iu.Master.CapacityCode
                                    Dim IUname As String = capa.ToString & "HP " & iu.MasterDivision.TypeName
                                    AddIuList(iu.Master.ModelName, IUname)
                                End If
                                ' Flex air units list up to two controllers each. Any slot that is
                                ' Nothing adds nothing.
                                If iu.IsFlexAirStand Then
                                    For Each fu As IndoorUnit.FlexAirUnit In iu.FlexAirUnits.Values
                                        If fu.Remocon1st IsNot Nothing Then
                                            AddAcList(fu.Remocon1st.ModelNumber, fu.Remocon1st.Name)
                                        End If
                                        If fu.Remocon2nd IsNot Nothing Then
                                            AddAcList(fu.Remocon2nd.ModelNumber, fu.Remocon2nd.Name)
                                        End If
                                    Next
                                End If
                                ' Accessories for which IsJpCustomAccPanel reports True for this
                                ' system are left out of AcList. Every other accessory adds 1.
                                For Each acc As FixedIndoorUnit_Option In iu.Accessories
                                    'Panel追加
                                    If (Not acc.IsJpCustomAccPanel(ts)) Then
                                        AddAcList(acc.ModelNumber, acc.Name)
                                    End If
                                Next
                                Dim isCntr As Boolean = False
                                Dim isRemCntr As Boolean = False
                                ' At most one controller per unit is left out as the unit's own
                                ' controller. That is the one that is the same object as
                                ' Master.IncludeRemoteController, when the system is not custom or
                                ' the unit's GroupControl is not Controlled. isRemCntr makes later
                                ' matches count normally. For example, included R with list R, R,
                                ' S on a non-custom system adds one R and one S.
                                For Each rmc As FixedRemoteController In iu.RemoteControllers
                                    ' Wirelessを除いていたが、Wire, Wirelessを重複カウントしないための考慮
                                    If isCntr = False Then
                                        If iu.Master?.IncludeRemoteController Is Nothing AndAlso prWless.Contains(rmc) AndAlso iu.GroupControl <> GroupControlStats.Controlled Then
                                            isCntr = True
                                            If rmc Is iu.Master?.IncludeRemoteController Then
                                                isRemCntr = True
                                            End If
                                            Continue For
                                        End If
                                    End If
                                    If isRemCntr = False Then
                                        If rmc Is iu.Master?.IncludeRemoteController Then
                                            If ts.IsCustom = False OrElse iu.GroupControl <> GroupControlStats.Controlled Then
                                                isRemCntr = True
                                                Continue For
                                            End If
                                        End If
                                    End If
                                    AddAcList(rmc.ModelNumber, rmc.Name)
                                Next
                                ' A wireless sender outside the custom path is added once for each
                                ' unit that has one.
                                If iu.WirelessSender IsNot Nothing Then
                                    If Me.IsCustomStd(ts) = True Then
                                        If prWless.Contains(iu.WirelessSender) = False Then
                                            AddAcList(iu.WirelessSender.ModelNumber, iu.WirelessSender.Name)
                                        Else
                                            If iu.GroupControl = GroupControlStats.Controlled Then
                                                hasCountWlessRemocon = True
                                            End If
                                            If hasCountWlessRemocon = True Then
                                                AddAcList(iu.WirelessSender.ModelNumber, iu.WirelessSender.Name)
                                            Else
                                                hasCountWlessRemocon = True
                                            End If
                                        End If
                                    Else
                                        AddAcList(iu.WirelessSender.ModelNumber, iu.WirelessSender.Name)
                                    End If
                                End If
                                ' One schedule timer per unit, summed by model number across units
                                ' and systems.
                                If iu.ScheduleTimer IsNot Nothing Then
                                    AddAcList(iu.ScheduleTimer.ModelNumber, iu.ScheduleTimer.Name)
                                End If
                                '天埋パネル追加
                                If iu.Master.Panels IsNot Nothing AndAlso iu.Master.Panels.Count > 0 Then
                                    ' One ceiling panel per unit, and only when the master offers
                                    ' panels. The unit's chosen panel comes first, then the
                                    ' master's default, then the first non-Nothing entry in
                                    ' Panels; if all are Nothing, no panel is added.
                                    Dim useCeilingPanel As FixedIndoorUnit_Option = iu.CeilingPanel
                                    If useCeilingPanel Is Nothing Then
                                        useCeilingPanel = iu.Master.DefaultPanel
                                    End If

                                    If useCeilingPanel Is Nothing Then
                                        useCeilingPanel = (From rcd In (From row In iu.Master.Panels Select row.Value) Where rcd IsNot Nothing).FirstOrDefault
                                    End If
                                    If useCeilingPanel IsNot Nothing Then
                                        Dim addPanel As Boolean = True
                                        If (ts.IsLC) AndAlso Me.IsCustomStd(ts) = True AndAlso prWless.Contains(useCeilingPanel) Then
                                            addPanel = False
                                        End If
                                        If addPanel = True Then
                                            AddAcList(useCeilingPanel.ModelNumber, useCeilingPanel.Name)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                    '14	Ventilator の出力
                    If ts.Ventilators IsNot Nothing Then
                        ' Ventilators go into IuList under their plain type name, with no HP
                        ' prefix. Their accessories, controllers and timer are added to AcList
                        ' without the exclusions used for indoor units.
                        For Each vent As Ventilator In ts.Ventilators
                            AddIuList(vent.Master.ModelName, vent.MasterDivision.TypeName)
                            For Each acc As FixedIndoorUnit_Option In vent.Accessories
                                AddAcList(acc.ModelNumber, acc.Name)
                            Next
                            For Each rmc As FixedRemoteController In vent.RemoteControllers
                                AddAcList(rmc.ModelNumber, rmc.Name)
                            Next
                            If vent.ScheduleTimer IsNot Nothing Then
                                AddAcList(vent.ScheduleTimer.ModelNumber, vent.ScheduleTimer.Name)
                            End If
                        Next
                    End If
                    '오키나와 추가
                    '18 - ERV Kit出力
                    If Not ts.ERVKits Is Nothing Then
                        For Each ks As ERVKit In ts.ERVKits
                            ' ERV kits are listed in IuList using the master's own TypeName. Their
                            ' controllers and timer go to AcList.
                            Call Me.AddIuList(ks.Master.ModelName, ks.Master.TypeName)
                            For Each rc As FixedRemoteController In ks.RemoteControllers
                                Call Me.AddAcList(rc.ModelNumber, rc.Name)
                            Next
                            'タイマーの出力
                            If ks.ScheduleTimer IsNot Nothing Then
                                Call Me.AddAcList(ks.ScheduleTimer.ModelNumber, ks.ScheduleTimer.Name)
                            End If
                        Next
                    End If

                    '15	JointEtc の出力
                    If ts.HeaderJoints IsNot Nothing Then
                        ' Header joints, OU connection branches, large PAC OU branches and DX kit
                        ' branches all feed YjList keyed by branch model. Entries whose Master is
                        ' Nothing are skipped.
                        For Each hj As HeaderJoint In ts.HeaderJoints
                            If hj.Master IsNot Nothing Then
                                AddYjList(hj.Master.Model, hj.Master.Description)
                            End If
                        Next
                    End If

                    If ts.OuConnectBranches IsNot Nothing Then
                        For Each bc As Branch In ts.OuConnectBranches
                            If bc.Master IsNot Nothing Then
                                AddYjList(bc.Master.Model, bc.Master.Description)
                            End If
                        Next
                    End If

                    ' Checks all three large PAC positions (0 through 2) for OU branches,
                    ' separately from the OU-connection branches above.
                    If ts.isLargePAC = True Then
                        For pos As LargePACSysPos = 0 To 2
                            If ts.LargePACUnits(pos).OuBranches.Count > 0 Then
                                For Each bc As Branch In ts.LargePACUnits(pos).OuBranches
                                    If bc.Master IsNot Nothing Then
                                        AddYjList(bc.Master.Model, bc.Master.Description)
                                    End If
                                Next
                            End If
                        Next
                    End If

                    If ts.GetDxKitBranches IsNot Nothing Then
                        For Each dx As KeyValuePair(Of FixedBranch, Integer) In ts.GetDxKitBranches
                            ' The DX kit branch map already holds a count per branch model, so
                            ' that count is added in one call instead of 1 per item.
                            AddYjList(dx.Key.Model, dx.Key.Description, dx.Value)
                        Next
                    End If

                    If ts.Branches IsNot Nothing Then
                        ' When the system uses an LC branch kit, only the first branch that has a
                        ' Master is counted, and the loop then exits. For example, with four
                        ' branches where the first has no Master, only the second is added.
                        Dim usedLcBranchKit As Boolean = ts.IsLCBranchKit
                        For Each dx As Branch In ts.Branches
                            If dx.Master IsNot Nothing Then
                                AddYjList(dx.Master.Model, dx.Master.Description)
                                'For PURY, LC
                                If usedLcBranchKit Then
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    ''under　dx 
                    If ts.FlowSelectors IsNot Nothing Then
                        For Each fs As FlowSelector In ts.FlowSelectors
                            ' A selector with no downstream DX unit is listed under its own
                            ' master. Otherwise each inner selector unit of that DX unit is listed
                            ' instead, and the outer selector's master is not added.
                            Dim iu As IndoorUnit = fs.GetDownStreamDx
                            If iu Is Nothing Then
                                AddMfsList(fs.Master.Model, fs.Master.Description)
                            Else
                                For Each fsunits As FixedFlowSelector In iu.GetDxInnerFsUnits
                                    AddMfsList(fsunits.Model, fsunits.Description)
                                Next
                            End If
                        Next
                    End If

                    If ts.LeakDetectorIFs IsNot Nothing Then
                        For Each ldiF As LeakDetectorIF In ts.LeakDetectorIFs
                            ' Interfaces with no master or a blank model name are skipped,
                            ' together with their detector and options. The model name serves as
                            ' the AcList key here.
                            If ldiF.Master IsNot Nothing AndAlso (Not String.IsNullOrWhiteSpace(ldiF.Master.ModelName)) Then
                                AddAcList(ldiF.Master.ModelName, ldiF.Master.Description)
                                'ldif_	Leak Detector
                                If ldiF.Master.LeakDetector IsNot Nothing AndAlso (Not String.IsNullOrWhiteSpace(ldiF.Master.LeakDetector.ModelNumber)) Then
                                    Dim detector As FixedIndoorUnit_Option = ldiF.Master.LeakDetector
                                    AddAcList(detector.ModelNumber, detector.Name)
                                End If
                                For Each optLdIf As FixedIndoorUnit_Option In ldiF.Options
                                    AddAcList(optLdIf.ModelNumber, optLdIf.Name)
                                Next
                            End If
                        Next
                    End If
                    ' PMV kits are keyed by master model name and skipped when it is blank.
                    If ts.PMVKits IsNot Nothing Then
                        For Each pmv As PmvKit In ts.PMVKits
                            If pmv.Master IsNot Nothing AndAlso (Not String.IsNullOrWhiteSpace(pmv.Master.ModelName)) Then
                                AddAcList(pmv.Master.ModelName, pmv.Master.Description)
                            End If
                        Next
                    End If
                    ' A shutoff valve's options and leak detectors are added only when the valve
                    ' itself has a master with a non-blank model.
                    If ts.ShutoffValves IsNot Nothing Then
                        For Each sov As ShutoffValve In ts.ShutoffValves
                            If sov.Master IsNot Nothing AndAlso (Not String.IsNullOrWhiteSpace(sov.Master.Model)) Then
                                AddAcList(sov.Master.Model, sov.Master.Description)
                                For Each opt As FixedIndoorUnit_Option In sov.Options
                                    AddAcList(opt.ModelNumber, opt.Name)
                                Next
                                For Each detector As FixedIndoorUnit_Option In sov.LeakDetectors
                                    AddAcList(detector.ModelNumber, detector.Name)
                                Next
                            End If
                        Next
                    End If
                    ' This second pass over the flow selectors adds their options and detectors to
                    ' AcList. It runs whichever branch the MFS pass above took for each selector.
                    If ts.FlowSelectors IsNot Nothing Then
                        For Each mfc As FlowSelector In ts.FlowSelectors
                            For Each opt As FixedIndoorUnit_Option In mfc.Options
                                AddAcList(opt.ModelNumber, opt.Name)
                            Next
                            For Each detector As FixedIndoorUnit_Option In mfc.LeakDetectors
                                AddAcList(detector.ModelNumber, detector.Name)
                            Next
                        Next
                    End If
                    If ts.BallValves IsNot Nothing Then
                        ' The same looked-up text serves as both key and description, so N ball
                        ' valves across all systems become one row with quantity N.
                        Dim bvName As String = Me.GetString("D0001F0230")
                        For Each bv As BallValve In ts.BallValves
                            AddAcList(bvName, bvName)
                        Next
                    End If
                End If
            Next
            ' Central controllers come from the whole document, not from each system, so this runs
            ' once after the system loop.
            Dim controllerCollections As List(Of FixedCentralController) = VALVIRIO.SystemDrawing.Model.CentralControl.GetReportControllerData(Me._document)
            For Each cc In controllerCollections
                AddCcdList(cc.ModelNumber, cc.Name)
            Next
            '--基本設定コメント文字列配列
            Dim commentPos As Integer = 0
            ' Scans default-value keys 103 through 130. The position always advances, so key 103
            ' maps to comment 0 and key 110 to comment 7. Missing keys or blank names leave gaps,
            ' not shifted lines.
            For key As Integer = 103 To 130
                If VALVIRIO.SystemDrawing.Model.FixedDatas.DefaultValues.ContainsKey(key) Then
                    Dim message As String = (VALVIRIO.SystemDrawing.Model.FixedDatas.DefaultValues(key).Name)
                    If String.IsNullOrWhiteSpace(message) = False Then
                        ' Each stored line is prefixed with "- ". UpdateSheet writes it at the
                        ' offset given by this position.
                        Me._values.Comment(commentPos) = ("- " & message)
                    End If
                End If
                commentPos += 1
            Next
        End Sub

        ''' <summary>
        ''' Adds one unit of the model to OuList. A repeated model keeps a running total, and its
        ''' description becomes the one from the latest call.
        ''' </summary>
        Private Sub AddOuList(ByVal model As String, ByVal description As String)
            Dim data As New ItemValue()
            data.model = model
            data.quantity = 1
            data.description = description
            With Me._values
                If .OuList.ContainsKey(data.model) Then
                    ' ItemValue is a structure, so the value read from the dictionary is a copy.
                    ' The merged total is therefore built in a new value and stored back under the
                    ' same key.
                    data.quantity += .OuList(data.model).quantity
                    .OuList(data.model) = data
                Else
                    .OuList.Add(data.model, data)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Same merge rule as AddOuList, applied to IuList. The description text (the HP form or a
        ''' type name) follows the most recent add for that model.
        ''' </summary>
        Private Sub AddIuList(ByVal model As String, ByVal description As String)
            Dim data As New ItemValue()
            data.model = model
            data.quantity = 1
            data.description = description
            With Me._values
                If .IuList.ContainsKey(data.model) Then
                    data.quantity += .IuList(data.model).quantity
                    .IuList(data.model) = data
                Else
                    .IuList.Add(data.model, data)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Takes an optional quantity so callers such as the DX kit branch loop can add a counted
        ''' amount. Existing totals are increased by that amount.
        ''' </summary>
        Private Sub AddYjList(ByVal model As String, ByVal description As String, Optional quantity As Integer = 1)
            Dim data As New ItemValue()
            data.model = model
            data.quantity = quantity
            data.description = description
            With Me._values
                If .YjList.ContainsKey(data.model) Then
                    data.quantity += .YjList(data.model).quantity
                    .YjList(data.model) = data
                Else
                    .YjList.Add(data.model, data)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Adds one unit per call to MfsList. Equal model text from the outer selectors and the
        ''' inner selector units merges into a single row.
        ''' </summary>
        Private Sub AddMfsList(ByVal model As String, ByVal description As String)
            Dim data As New ItemValue()
            data.model = model
            data.quantity = 1
            data.description = description
            With Me._values
                If .MfsList.ContainsKey(data.model) Then
                    data.quantity += .MfsList(data.model).quantity
                    .MfsList(data.model) = data
                Else
                    .MfsList.Add(data.model, data)
                End If
            End With
        End Sub
        ''' <summary>
        ''' AcList collects items from many sources (boards, options, accessories, controllers,
        ''' timers, panels, valves, detectors). Any two with equal model text merge into one row,
        ''' and the latest description wins.
        ''' </summary>
        Private Sub AddAcList(ByVal model As String, ByVal description As String, Optional quantity As Integer = 1)
            Dim data As New ItemValue()
            data.model = model
            data.quantity = quantity
            data.description = description
            With Me._values
                If .AcList.ContainsKey(data.model) Then
                    ' For example, adding "X" with quantity 1 and then "X" with quantity 2 leaves
                    ' X at 3, described by the second call.
                    data.quantity += .AcList(data.model).quantity
                    .AcList(data.model) = data
                Else
                    .AcList.Add(data.model, data)
                End If
            End With
        End Sub
        ''' <summary>
        ''' Adds one unit per central controller to CcdList. Controllers with the same model number
        ''' are summed into one row.
        ''' </summary>
        Private Sub AddCcdList(ByVal model As String, ByVal description As String)
            Dim data As New ItemValue()
            data.model = model
            data.quantity = 1
            data.description = description
            With Me._values
                If .CcdList.ContainsKey(data.model) Then
                    data.quantity += .CcdList(data.model).quantity
                    .CcdList(data.model) = data
                Else
                    .CcdList.Add(data.model, data)
                End If
            End With
        End Sub

    End Class

