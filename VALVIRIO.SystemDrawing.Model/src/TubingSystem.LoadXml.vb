' Rebuilds one tubing system from its XML element. The base class reads the shared properties
' first, then this method reads scalar settings, the child drawing collections, design conditions,
' unit preferences, and flags that depend on region and division. The order of steps matters. The
' outdoor units must be loaded before a manual composite unit is assembled from them. The system
' text is normalised before the ventilator check. Floors and indoor units must exist before
' elevations and floor layers are reset. Quotation-only users skip most piping elements. Several
' values are corrected after reading: EER/COP defaults, pipe-size-down flags and the renewal type.
Imports System.Windows.Forms
Imports System.Xml
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "インスタンス メソッド"

#Region "入出力メソッド"

    ''' <summary>
    ''' XMLから読み込む
    ''' </summary>
    ''' <param name="parent">読み込み元となるXML要素</param>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)

        '基本プロパティの読み込み
        MyBase.LoadXml(parent)
        '2020 12/15 追加 start
        If _text = "Heat Exchangers" Then _text = "Ventilators"
        '2020 12/15 追加 end

        '保持するデータの読み込み
        _canvasBlockCount = ConvertValue.ToInt(XmlTools.GetValue(parent, "CanvasBlockCount"))                   '対象データの配下にあるユニット数
        ' These scalars are written to backing fields rather than properties, so any logic in the
        ' matching property setters does not run during the load.
        _linkSystemNumber = ConvertValue.ToInt(XmlTools.GetValue(parent, "LinkSystemNumber"))                   'システムのリンク番号
        _canvasBlockCount_X = ConvertValue.ToInt(XmlTools.GetValue(parent, "CanvasBlockCount_X"))                 '横方向の配置個数
        _canvasBlockCount_Y = ConvertValue.ToInt(XmlTools.GetValue(parent, "CanvasBlockCount_Y"))                 '縦方向の配置個数
        ' CType from an integer to an enum does not check the range, so a number with no matching
        ' member is kept as is.
        _operationMode = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "OperationMode")), GlobalModule.OperationModeKeys)         '運転モード
        ' The code treats a key of -100 as a manual unit that is rebuilt from the loaded outdoor
        ' units. Any other key is looked up in the fixed outdoor unit table, and a key the table
        ' lacks leaves _setOutdoorUnit unchanged.
        Dim Key As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "SetOutdoorUnitMasterKey"))
        ' The rebuild is deferred through this flag because the composite unit needs the masters
        ' of the outdoor units, which are read from the OutdoorUnits element further down.
        Dim IsColctAdd = False
        '2014/09/25 追加 イミュテの手動ユニットの場合には強制設定させる start
        If Key = -100 Then
            IsColctAdd = True
        ElseIf FixedDatas.OutdoorUnits.Contains(Key) Then
            _setOutdoorUnit = FixedDatas.OutdoorUnits.Item(Key)
        End If
        '2014/09/25 追加 イミュテの手動ユニットの場合には強制設定させる end
        _powerSupplyWiringTypeKey = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "PowerSupplyWiringTypeKey")), GlobalModule.PowerSupplyWiringTypeKeys) '電源配線方式キー
        ' This is the elevation difference between the indoor and outdoor units. It is held as a
        ' Double, unlike the Decimal ratio below.
        _outDoorUnitBetweenElevation = ConvertValue.ToDouble(XmlTools.GetValue(parent, "OutDoorUnitBetweenElevation")) '室内外ユニット高低差

        '2015/09/01 追加 20-10947/20-10948 tube等相当距離設定を読み込む start
        _tubeEquivalentLengthCalcType = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "TubeEquivalentLengthCalcType")), TubingSystem.TubeEquivalentLengthCalcTypes)   'Tube等相当距離計算方式
        ' The ratio is parsed as a Decimal, so it keeps exact fractional values for the
        ' equivalent-length calculation.
        _equivalentLengthRatio = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "EquivalentLengthRatio"))   'Elbow相当長設定比率
        '2015/09/01 追加 20-10947/20-10948 tube等相当距離設定を読み込む end
        _isBendCountValid = ConvertValue.ToBool(XmlTools.GetValue(parent, "IsBendoCountValid"))

        '2017/01/12 追加 start
        _outdoorUnitZoom = ConvertValue.ToInt(XmlTools.GetValue(parent, "OutdoorUnitZoom"))
        _indoorUnitZoom = ConvertValue.ToInt(XmlTools.GetValue(parent, "IndoorUnitZoom"))
        '2017/01/12 追加 end

        '2018/06/15 追加 start
        CadDrawingNo = XmlTools.GetValue(parent, "CadDrawingNo")
        '2018/06/15 追加 end

        '2018/07/10 追加 start
        UseMaxCapacityByCustom = ConvertValue.ToBool(XmlTools.GetValue(parent, "UseMaxCapacityByCustom"))
        '2018/07/10 追加 End

        '2018/10/17 追加 start
        TubeSizeManualSelect = ConvertValue.ToBool(XmlTools.GetValue(parent, "TubeSizeManualSelect"))
        '2018/10/17 追加 end

        '2019/01/07 追加 start
        If parent.HasAttribute("AddressVisible") Then
            ' The value is overwritten only when the attribute exists. Documents without it keep
            ' whatever AddressVisible already holds.
            AddressVisible = ConvertValue.ToBool(XmlTools.GetValue(parent, "AddressVisible"))
        End If
        '2019/01/07 追加 End
        LC_UseWireless = ConvertValue.ToBool(XmlTools.GetValue(parent, "LC_UseWireless"))
        LC_DifferCombi = ConvertValue.ToBool(XmlTools.GetValue(parent, "LC_DifferCombi"))
        IsCustom = ConvertValue.ToBool(XmlTools.GetValue(parent, "IsCustom"))
        LCDetailsJPKey = ConvertValue.ToInt(XmlTools.GetValue(parent, "LCDetailsJPKey"))

        'フロア数の読み込み
        Dim ele As System.Xml.XmlElement = Nothing
        ' Each child collection is loaded only when its element exists. A missing element leaves
        ' the collection as it was; it is not cleared.
        ele = parent.Item("Floors")
        If ele IsNot Nothing Then _Floors.LoadXml(ele)

        'ルーム数の読み込み
        ele = parent.Item("Rooms")
        If ele IsNot Nothing Then _Rooms.LoadXml(ele)

        '室外機の読み込み
        ele = parent.Item("OutdoorUnits")
        If ele IsNot Nothing Then
            _outdoorUnits.LoadXml(ele)
        End If
        ' The manual unit is rebuilt as a FixedOutdoorUnit. Its display name sums the capacity
        ' codes of all loaded masters, and it keeps those masters keyed by position.
        If IsColctAdd Then
            Dim outUnits As New SortedDictionary(Of GlobalModule.UnitIndex, FixedOutdoorUnit)
            Dim over As Decimal = 0
            Dim Str As String = "("

            ' The loop builds the name from each master's capacity code. For example, masters with
            ' codes 8 and 10 give over = 18 and Str = "(8HP+10HP)". The step after the loop then
            ' makes this "18HP(8HP+10HP)". Units with no master add nothing to the sum or to the
            ' dictionary.
            For i As Integer = 0 To _outdoorUnits.Count - 1
                Dim FOutdoor As FixedOutdoorUnit = _outdoorUnits.ItemAt(i).Master
                If FOutdoor IsNot Nothing Then
                    over += FOutdoor.CapacityCode
                    Str += FOutdoor.CapacityCode.ToString() + "HP"
                    If i < _outdoorUnits.Count - 1 Then
                        Str += "+"
                    End If
                    ' The key is the one-based position cast to UnitIndex, so the first unit gets
                    ' the enum value 1.
                    outUnits.Add(CType((i + 1), GlobalModule.UnitIndex), _outdoorUnits.ItemAt(i).Master)
                End If
            Next

            Str += ")"

            ' The total is prefixed to the bracketed list, giving a name in the form
            ' "18HP(8HP+10HP)".
            Str = over.ToString() & "HP" & Str

            ' The unit is created with the original -100 key, so a later save writes the manual
            ' marker again.
            _setOutdoorUnit = New FixedOutdoorUnit(Nothing, Key)
            ' The corrosion flags are read directly here because the matching fields are only
            ' filled near the end of the method.
            Dim anti As Boolean = ConvertValue.ToBool(XmlTools.GetValue(parent, "AntiCorrosion"))
            Dim hAnti As Boolean = ConvertValue.ToBool(XmlTools.GetValue(parent, "HeavyAntiCorrosion"))
            ' The division is taken from the entry keyed IU1. The SortedDictionary indexer throws
            ' KeyNotFoundException if that key is absent, so this step requires that entry to
            ' exist.
            _setOutdoorUnit.SetFactor(Str, outUnits, outUnits(GlobalModule.UnitIndex.IU1).Division, anti, hAnti, UnitTypeKeys.None, 0)

            ' The image key depends on the document's top-view setting. The image is put on the
            ' first loaded outdoor unit's shape, so this step needs at least one outdoor unit and
            ' a set owner collection.
            Dim ImageKey As String = _setOutdoorUnit.ImageViewName(_ownerCollection.Document.Properties.ShowTopView)
            _outdoorUnits.ItemAt(0).Shape.Image = _ownerCollection.Document.ImageManager.GetImage(ImageKey)
            ' Refresh is called through the SdoShape cast so that the shape redraws with the new
            ' image.
            CType(_outdoorUnits.ItemAt(0).Shape, Belnedex.DrawingObjects.SdoShape).Refresh()
        End If


        '室内機の読み込み
        ele = parent.Item("IndoorUnits")
        If ele IsNot Nothing Then
            _indoorUnits.LoadXml(ele)

            ' Orders are renumbered only when no indoor unit carries a positive Order. For
            ' example, three units at indexes 0, 1 and 2 that all have Order 0 become 1, 2 and 3.
            ' If even one unit has a positive order, all loaded orders are kept.
            Dim FlagOrder As Boolean = True
            For Each item As IndoorUnit In _indoorUnits
                If item.Order > 0 Then
                    FlagOrder = False
                    Exit For
                End If
            Next
            If FlagOrder Then
                For Each item In _indoorUnits
                    item.Order = item.IndexOf + 1
                Next
            End If
        End If

        '換気扇の読み込み
        If _text = "Ventilators" Then
            ' Ventilators are read only for systems whose text is "Ventilators". This includes
            ' systems stored as "Heat Exchangers", because the text was renamed right after the
            ' base load.
            ele = parent.Item("Ventilators")
            If ele IsNot Nothing Then
                _ventilators.LoadXml(ele)
            End If
        End If

        '2020 Visual Design
        If RootConstants.IsQuotationOnlyUser = False Then
            'チューブの読み込み
            ele = parent.Item("Tubes")
            ' Tubes, connect tubes and vertical tubes are loaded only when the user is not
            ' quotation-only. For quotation-only users these collections keep their previous
            ' contents.
            If ele IsNot Nothing Then
                _tubes.LoadXml(ele)
                Dim i As Integer = 0
                ' The index moves forward only when a tube is kept, because RemoveAt shifts the
                ' next tube into the current slot. For example, [A without a shape, B, C with 0
                ' vertexes] becomes [B]: A is removed at index 0, B is kept at 0, and C is removed
                ' at 1.
                While i <= _tubes.Count - 1
                    Dim targetTube As Tube = _tubes.ItemAt(i)
                    Dim isRemove = False
                    ' A tube with no shape is checked first, so the SdoShape cast is never applied
                    ' to Nothing.
                    If targetTube.Shape Is Nothing Then
                        isRemove = True
                    Else
                        If CType(targetTube.Shape, SdoShape).Vertexes.Count = 0 Then
                            isRemove = True
                        End If
                    End If
                    If isRemove Then
                        _tubes.RemoveAt(i)
                    Else
                        i += 1
                    End If
                End While
            End If

            '室外機チューブの読み込み
            ele = parent.Item("OuConnectTubes")
            If ele IsNot Nothing Then
                _ouConnectTubes.LoadXml(ele)
            End If

            '垂直管の読み込み
            ele = parent.Item("VerticalTubes")
            If ele IsNot Nothing Then
                _verticalTubes.LoadXml(ele)
            End If
        End If

        '2015/07/06 追加 Start
        Dim pacDetailKey As Integer = 0
        ' The Large PAC block runs only when the attribute parses as an integer and the key exists
        ' in the fixed Large PAC detail table. Otherwise the three PAC slots are left untouched.
        If Integer.TryParse(XmlTools.GetAttributeValue(parent, "LargePACDetail"), pacDetailKey) Then
            If FixedDatas.LargePACDetails.Contains(pacDetailKey) Then
                ' Each position from System1 to System3 has its own group element. The element is
                ' named "PacUnit" followed by the integer value of the position.
                For posKey As LargePACSysPos = GlobalModule.LargePACSysPos.System1 To GlobalModule.LargePACSysPos.System3
                    _largePACDetail = FixedDatas.LargePACDetails.Item(pacDetailKey)
                    Dim uni = _largePACUnits(posKey)
                    ' Every slot takes its SetUnit from the outdoor unit of the chosen Large PAC
                    ' detail before its own outdoor units are read.
                    uni.SetUnit = _largePACDetail.OutdoorUnit
                    Dim groupName As String = "PacUnit" & (CInt(posKey).ToString)

                    ' Each position's group element is used without a Nothing check. Its child
                    ' lookups therefore require all three PacUnit elements to be present once a
                    ' valid detail key is given.
                    ele = parent.Item(groupName)

                    '室外機の読み込み
                    Dim elet As System.Xml.XmlElement = ele.Item("OutdoorUnits")
                    If elet IsNot Nothing Then
                        uni.Units.LoadXml(elet)

                        ' Only the first loaded unit's shape is refreshed, and only if the slot
                        ' loaded any unit with a shape.
                        If uni.Units.Any Then
                            If uni.Units.First.Shape IsNot Nothing Then

                                CType(uni.Units.First.Shape, SdoShape).Refresh()
                            End If
                        End If
                    End If

                    '室外機TubeData
                    elet = ele.Item("OuTubes")
                    If Not elet Is Nothing Then
                        uni.OuTubes.LoadXml(elet)
                    End If

                    '室外機Branch
                    elet = ele.Item("OuBranches")
                    If Not elet Is Nothing Then
                        uni.OuBranches.LoadXml(elet)
                    End If

                    ' Decimal.TryParse uses the current culture. Text that does not parse leaves
                    ' the slot's BalancePipeSize unchanged.
                    Dim bmp As String = XmlTools.GetAttributeValue(ele, "BalancePipeSize")
                    Dim decVal As Decimal = 0.0
                    If Decimal.TryParse(bmp, decVal) Then
                        uni.BalancePipeSize = decVal
                    End If

                    uni = Nothing

                Next

                ' After the loop, _largePACDetail is set once more to the same detail that the
                ' loop used.
                _largePACDetail = FixedDatas.LargePACDetails.Item(pacDetailKey)
            End If

        End If
        '2015/07/06 追加 End

        '2020 Visual Design
        If RootConstants.IsQuotationOnlyUser = False Then
            'ブランチの読み込み
            ele = parent.Item("Branches")
            ' These branch, joint, selector, kit and valve elements also load only for users who
            ' are not quotation-only.
            If ele IsNot Nothing Then
                _branches.LoadXml(ele)
            End If

            '室外機ブランチの読み込み
            ele = parent.Item("OuConnectBranches")
            If ele IsNot Nothing Then
                _ouConnectBranches.LoadXml(ele)
            End If

            '_product 2017 0828
            Product = CType(XmlTools.GetValue(parent, "Product"), GlobalModule.ProductEnum)

            'ジョイントの読み込み
            ele = parent.Item("HeaderJoints")
            If ele IsNot Nothing Then
                _headerJoints.LoadXml(ele)
            End If

            'フローセレクタの読み込み
            ele = parent.Item("FlowSelectors")
            If ele IsNot Nothing Then
                _flowSelectors.LoadXml(ele)
            End If

            '2021/03/22 NG6主張対応 3ブランチ追加 start
            '3ブランチの読み込み
            ele = parent.Item("TripleBranches")
            If Not ele Is Nothing Then
                _tripleBranches.LoadXml(ele)
            End If
            '2021/03/22 NG6主張対応 3ブランチ追加 end

            'PMVキットの読み込み
            ele = parent.Item("PMVKits")
            If ele IsNot Nothing Then
                _pmvKits.LoadXml(ele)
            End If


            'ボールバルブの読み込み
            ele = parent.Item("BallValves")
            If ele IsNot Nothing Then
                _ballValves.LoadXml(ele)
            End If

            'シャットオフバルブの読み込み
            ele = parent.Item("ShutoffValves")
            If ele IsNot Nothing Then
                _shutoffValves.LoadXml(ele)
            End If
            ' The loop runs backwards so that RemoveAt does not shift items that have not been
            ' visited yet. It prunes every shutoff valve without a shape, including any that were
            ' already held when no ShutoffValves element exists.
            For i As Integer = _shutoffValves.Count - 1 To 0 Step -1
                If _shutoffValves.ItemAt(i).Shape Is Nothing Then
                    _shutoffValves.RemoveAt(i)
                End If
            Next
        End If

        'リデューサーの読み込み
        ele = parent.Item("Reducers")
        ' From here, reducers, end caps, page breaks, risers, leak detector interfaces and wiring
        ' load for every user type.
        If ele IsNot Nothing Then
            _reducers.LoadXml(ele)
        End If

        'エンドキャップの読み込み
        ele = parent.Item("EndCaps")
        If ele IsNot Nothing Then
            _endCaps.LoadXml(ele)
        End If

        'ページブレークの読み込み
        ele = parent.Item("PageBreaks")
        If ele IsNot Nothing Then
            _pageBreaks.LoadXml(ele)
        End If

        'ライザーの読み込み
        ele = parent.Item("Risers")
        If ele IsNot Nothing Then
            _risers.LoadXml(ele)
        End If

        '2018/08/31 追加 Start
        'Leak Detector IFの読み込み
        ele = parent.Item("LeakDetectorIFs")
        If ele IsNot Nothing Then
            _leakDetectorIFs.LoadXml(ele)
        End If
        '2018/08/31 追加 End

        '制御配線の読み込み
        ele = parent.Item("ControlWires")
        If ele IsNot Nothing Then
            _controlWires.LoadXml(ele)
            ' Control wires get a dash-dot style for a custom division with three-wire power
            ' supply wiring. SystemDivision here is the value the object holds before the division
            ' key is read further down. The non-short-circuit And evaluates both comparisons.
            If SystemDivision IsNot Nothing AndAlso (SystemDivision.IsCustom And _powerSupplyWiringTypeKey = PowerSupplyWiringTypeKeys.電源配線3線式) Then
                For Each cw As ControlWire In _controlWires
                    If cw.Shape IsNot Nothing Then
                        CType(cw.Shape, SdoShape).LineStyle = Drawing2D.DashStyle.DashDot
                        CType(cw.Shape, SdoShape).Refresh()
                    End If
                Next
            End If
        End If

        'リンクシステムの読み込み
        ele = parent.Item("LinkSystems")
        If ele IsNot Nothing Then
            _linkSystems.LoadXml(ele)
        End If

        '動力配線の読み込み
        ele = parent.Item("PowerWires")
        If ele IsNot Nothing Then
            _powerWires.LoadXml(ele)
        End If

        '電源コードの読み込み
        ele = parent.Item("PowerSwitches")
        If ele IsNot Nothing Then
            _powerSwitches.LoadXml(ele)
        End If

        'フリーコメントの読み込み
        ele = parent.Item("FreeTexts")
        If Not ele Is Nothing Then
            _comments.LoadXml(ele)
        End If


        'Limit設定を上書きするための申請ID
        RequestIDforLimitOverride = XmlTools.GetValue(parent, "RequestIDforLimitOverride")


        'リミットオーバーの読み込み
        ele = parent.Item("LimitOverrides")
        If ele IsNot Nothing Then
            _limitOverrides.LoadXml(ele)
        End If

        '_product 2017 0828
        SystemName = _text
        ' SystemName takes the possibly renamed text. Product is read again here, so
        ' quotation-only users get it as well, since the earlier read sits inside their excluded
        ' block.
        Product = CType(XmlTools.GetValue(parent, "Product"), GlobalModule.ProductEnum)
        UnitType = CType(XmlTools.GetValue(parent, "UnitType"), UnitTypeKeys)

        '集合ヘッダー仮の設定
        MaximumBuildingDiversity = XmlTools.GetValue(parent, "MaximumBuildingDiversity")


        ' When the flag attribute exists, any conversion failure falls back to False. Without the
        ' attribute, the flag is inferred: for example, a stored MaximumBuildingDiversity of 100
        ' sets it True, while 0 sets it False.
        If XmlTools.ContainsAttribute(parent, "IsUseMaximumBuildingDiversity") Then
            Try
                IsUseMaximumBuildingDiversity = XmlTools.GetValue(parent, "IsUseMaximumBuildingDiversity")
            Catch ex As Exception
                IsUseMaximumBuildingDiversity = False
            End Try
        Else
            '定格優先が入っていない文書の場合、使うか使わないかを設定MaximumBuildingDiversityが０出ないなら、必ず使う設定の文書となる
            If Not MaximumBuildingDiversity = 0 Then
                'MaximumBuildingDiversity : 使う文書の定格優先 = 100 : 使わないの場合初期必ず0値で保存されていたので。
                IsUseMaximumBuildingDiversity = True
            Else
                '残りのケース(MaximumBuildingDiversity == 0は使わない。
                IsUseMaximumBuildingDiversity = False
            End If

        End If

        '2019 6 28 ギャラリー
        TempIUCoolSpecialFactor = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "TempIUCoolSpecialFactor"))
        TempIUHeatSpecialFactor = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "TempIUHeatSpecialFactor"))
        TempOUCoolSpecialFactor = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "TempOUCoolSpecialFactor"))
        TempOUHeatSpecialFactor = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "TempOUHeatSpecialFactor"))
        LiftIUCoolSpecialFactor = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "LiftIUCoolSpecialFactor"))
        LiftIUHeatSpecialFactor = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "LiftIUHeatSpecialFactor"))
        AutomaticFarthestPipeLength = XmlTools.GetValue(parent, "AutomaticFarthestPipeLength")
        ManualMainPipeLength = XmlTools.GetValue(parent, "ManualMainPipeLength")
        ManualBranchngPipeLength = XmlTools.GetValue(parent, "ManualBranchngPipeLength")
        ManualIndoorUnitConnectPipeLength = XmlTools.GetValue(parent, "ManualIndoorUnitConnectPipeLength")


        '2018/07/03 Add Start オートサイズ保持
        UnitPerLow = XmlTools.GetAttributeValue(parent, "UnitPerLow", CType(_unitPerLow, String))

        Dim recVal As Integer = 0
        ' The current PMVKitSeries, formatted as an integer, is the default, so a missing
        ' attribute keeps the present series. Non-integer text leaves it unchanged as well.
        If Integer.TryParse(XmlTools.GetAttributeValue(parent, "PMVKitSeries", CStr(CInt(PMVKitSeries))), recVal) Then
            PMVKitSeries = CType(recVal, GlobalModule.PmvSeriesKey)
        End If

        ' The current values are passed as defaults, so attributes missing from the document keep
        ' the values the object already holds.
        LoadSharing = XmlTools.GetAttributeValue(parent, "LoadSharing", LoadSharing)
        'IndoorunitAutoSize がValue勝手に変わったので設定に紐づく
        IndoorunitAutoSize = XmlTools.GetAttributeValue(parent, "IndoorunitAutoSize", IndoorunitAutoSize)
        _outdoorunitAutoSize = XmlTools.GetAttributeValue(parent, "OutdoorunitAutoSize", OutdoorunitAutoSize)
        _highHeating = XmlTools.GetAttributeValue(parent, "HighHeating", HighHeating)
        _autosizeOptionKey = CType(XmlTools.GetAttributeValue(parent, "AutosizeOptionKey", CStr(CInt(AutosizeOptionKey))), GlobalModule.AutoSizeOptionKey)
        _autoSizeCapacityRatio = XmlTools.GetValue(parent, "AutoSizeCapacityRatio")

        UseFsUnit = CType(XmlTools.GetValue(parent, "UseFsUnit"), GlobalModule.UseFsUnits)

        ' The inner and outer design conditions are first reset to Nothing. A document without
        ' these elements therefore ends with no condition, not with an earlier one.
        InnerDesignCondition = Nothing
        If parent.Item("DesignCondition") IsNot Nothing Then
            InnerDesignCondition = New TemperatureBase
            InnerDesignCondition.LoadXml(parent.Item("DesignCondition"))
        End If

        OuterDesignCondition = Nothing
        If parent.Item("OuterDesignCondition") IsNot Nothing Then
            OuterDesignCondition = New TemperatureOuter
            OuterDesignCondition.LoadXml(parent.Item("OuterDesignCondition"))
        End If


        ' When no fresh-air element exists, the condition is built from the application's
        ' fresh-air defaults. If an outer design condition is stored, its DB heating and WB
        ' cooling replace the matching defaults. Cooling RH is then calculated from the resulting
        ' DB and WB.
        If parent.Item("FreshAirCondition") Is Nothing Then
            FreshAirCondition = New TemperatureBase


            With FreshAirCondition

                .DB.Cooling = _ownerCollection.Document.AppConfig.FreshAir.DB.Cooling
                .WB.Cooling = _ownerCollection.Document.AppConfig.FreshAir.WB.Cooling
                .DB.Heating = _ownerCollection.Document.AppConfig.FreshAir.DB.Heating


                If parent.Item("OuterDesignCondition") IsNot Nothing Then
                    Dim tmp As New TemperatureBase
                    tmp.LoadXml(parent.Item("OuterDesignCondition"))
                    .DB.Heating = tmp.DB.Heating
                    .WB.Cooling = tmp.WB.Cooling
                    tmp = Nothing
                End If

                ' RH is calculated last because it depends on the final cooling DB and WB values
                ' set above.
                Dim calc As New CalcTemperature(_ownerCollection.Document.AppConfig)
                .RH.Cooling = calc.CalcRH(.DB.Cooling, .WB.Cooling, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)

            End With

        Else
            ' A stored fresh-air element is loaded as a whole, with no default values or RH
            ' calculation.
            FreshAirCondition = New TemperatureBase
            FreshAirCondition.LoadXml(parent.Item("FreshAirCondition"))
        End If

        '_product 2017 0828

        UseTemperatureImperial = XmlTools.GetValue(parent, "UseTemperatureImperial")
        UseCapacityImperial = XmlTools.GetValue(parent, "UseCapacityImperial")
        UseLengthImperial = XmlTools.GetValue(parent, "UseLengthImperial")
        UseDiameterImperial = XmlTools.GetValue(parent, "UseDiameterImperial")
        UseRefrigerantImperial = XmlTools.GetValue(parent, "UseRefrigerantImperial")

        UseAirFlowImperial = XmlTools.GetValue(parent, "UseAirFlowImperial")
        UsePressureImperial = XmlTools.GetValue(parent, "UsePressureImperial")
        UseTemperatureImperial = XmlTools.GetValue(parent, "UseTemperatureImperial")

        'システム区分の読み込み
        Dim divKey As Integer = XmlTools.GetValue(parent, "SystemDivisionKey")
        ' A negative key, or a key the fixed division table lacks, leaves SystemDivision
        ' unchanged.
        If divKey >= 0 AndAlso FixedDatas.SystemDivisions.Contains(divKey) Then
            SystemDivision = FixedDatas.SystemDivisions.Item(divKey)
        End If

        OutdoorUnits_ProtectionDevicesSize = XmlTools.GetValue(parent, "OutdoorUnits_ProtectionDevicesSize")  'Wire/cable sizing
        OutdoorUnits_Wirecablesize_AWG = XmlTools.GetValue(parent, "OutdoorUnits_Wirecablesize_AWG")          '配線規格
        IndoorUnits_ProtectionDevicesSize = XmlTools.GetValue(parent, "IndoorUnits_ProtectionDevicesSize")  'Wire/cable sizing
        IndoorUnits_Wirecablesize_AWG = XmlTools.GetValue(parent, "IndoorUnits_Wirecablesize_AWG")          '配線規格

        CoolingPowerInput = XmlTools.GetValue(parent, "CoolingPowerInput")    '冷房 Power input (kW)
        HeatingPowerInput = XmlTools.GetValue(parent, "HeatingPowerInput")    '暖房 Power input (kW)
        ' The current BalancePipeSize, formatted as text, is the default, so a missing attribute
        ' parses back to the same Double.
        BalancePipeSize = ConvertValue.ToDouble(XmlTools.GetAttributeValue(parent, "BalancePipeSize", BalancePipeSize.ToString())) 'Balance pipe size (in)

        '2017/1/26 SystemName set
        If SystemName = "Central Controls" AndAlso OwnerCollection.Document.IsImporting = False Then
            ' Extra data for Central Controls systems is loaded by the CentralControl instance
            ' from the same element. This is skipped while the document is importing.
            CentralControl.GetInstance(Me).LoadXml(parent)
        End If
        ' The current FloorStructure is the default when the attribute is missing.
        _floorStructure = CType(XmlTools.GetAttributeValue(parent, "FloorStructure", CStr(FloorStructure)), GlobalModule.FloorStructureKey)

        ' In building mode with floors, the active floor is the one with the highest elevation.
        ' Each indoor unit then recalculates its elevation against the loaded floors, so floors
        ' and indoor units must both be read before this step.
        If _floorStructure = FloorStructureKey.Building AndAlso Floors.Any Then
            _activeFloor = (From item In Me.Floors Order By item.Elevation Descending).First
            For Each ind In _indoorUnits
                ind.ResetLoadXmlElevation(Me.Floors)
            Next
        End If

        '適用COP/EER値設定
        _eerA = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "EER_A"))
        _eerB = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "EER_B"))
        _eerC = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "EER_C"))
        _eerD = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "EER_D"))
        _copA = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "COP_A"))
        _copB = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "COP_B"))
        _copC = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "COP_C"))
        _copD = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "COP_D"))

        ' Defaults replace the EER values only when all four are zero. For example, A = 0 and B =
        ' 3.2 keeps all four as loaded, zero included. The COP values follow the same rule.
        If _eerA = 0 AndAlso _eerB = 0 AndAlso _eerC = 0 AndAlso _eerD = 0 Then
            _eerA = FixedDatas.DefaultValues.Item(GlobalModule.DefaultValueKeys.AppliedEER_A).Value
            _eerB = FixedDatas.DefaultValues.Item(GlobalModule.DefaultValueKeys.AppliedEER_B).Value
            _eerC = FixedDatas.DefaultValues.Item(GlobalModule.DefaultValueKeys.AppliedEER_C).Value
            _eerD = FixedDatas.DefaultValues.Item(GlobalModule.DefaultValueKeys.AppliedEER_D).Value
        End If

        If _copA = 0 AndAlso _copB = 0 AndAlso _copC = 0 AndAlso _copD = 0 Then
            _copA = FixedDatas.DefaultValues.Item(GlobalModule.DefaultValueKeys.AppliedCOP_A).Value
            _copB = FixedDatas.DefaultValues.Item(GlobalModule.DefaultValueKeys.AppliedCOP_B).Value
            _copC = FixedDatas.DefaultValues.Item(GlobalModule.DefaultValueKeys.AppliedCOP_C).Value
            _copD = FixedDatas.DefaultValues.Item(GlobalModule.DefaultValueKeys.AppliedCOP_D).Value
        End If

        'Piping pattern
        'LoadXml(parent)で読み込まれなくなったのはなぜ？
        _pipingPattern = GlobalModule.PipingPattern.Straight
        ' The piping pattern is reset to Straight first. It is replaced only by non-empty numeric
        ' text, so a missing or non-numeric value gives Straight.
        Dim pVal As String = XmlTools.GetValue(parent, "PipingPattern")
        If pVal <> String.Empty AndAlso TextTools.IsNumberText(pVal) Then
            _pipingPattern = CType(pVal, GlobalModule.PipingPattern)
        End If

        ' The LC type and phase are replaced only by non-empty numeric text. Otherwise they keep
        ' their current values.
        Dim pLcVal As String = XmlTools.GetValue(parent, "LcType")
        If pLcVal <> String.Empty AndAlso TextTools.IsNumberText(pLcVal) Then
            LcType = CType(pLcVal, GlobalModule.LCType)
        End If

        'phase
        'LoadXml(parent)で読み込まれなくなったのはなぜ？
        Dim AcVal As String = XmlTools.GetValue(parent, "ACType")
        If AcVal <> String.Empty AndAlso TextTools.IsNumberText(AcVal) Then
            PhazeType = CType(AcVal, GlobalModule.PhaseKeys)
        End If

        _thermoMessegeIndicated = ConvertValue.ToBool(XmlTools.GetValue(parent, "ThermoMessegeIndicated"))
        _antiCorrosion = ConvertValue.ToBool(XmlTools.GetValue(parent, "AntiCorrosion"))
        _heavyAntiCorrosion = ConvertValue.ToBool(XmlTools.GetValue(parent, "HeavyAntiCorrosion"))

        _isHighAmbient = ConvertValue.ToBool(XmlTools.GetValue(parent, "HighAmbient"))
        ' DxIfType is handled only where the DX interface can be selected. A value of none after
        ' reading becomes TCEU in the Europe region and TCC in every other region.
        If SelectableDxRegion() Then
            Dim dxIfTypeStr As String = XmlTools.GetValue(parent, "DxIfType")
            If (dxIfTypeStr <> String.Empty) AndAlso (TextTools.IsNumberText(dxIfTypeStr)) Then
                DxIfType = CType(dxIfTypeStr, GlobalModule.DxIFType)
            End If
            If DxIfType = GlobalModule.DxIFType.none Then
                If GetBuildRegionKey() = GlobalModule.FirstRegionKeys.Europe Then
                    DxIfType = GlobalModule.DxIFType.TCEU
                Else
                    DxIfType = GlobalModule.DxIFType.TCC
                End If
            End If
        End If
        ' The IMS combination is looked up by its stored key only for IMS systems.
        If IsIMS Then
            Dim intrinsicKey As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "IMSCombiKey"))
            _imsCombination = FixedDatas.IMS_Combinations.GetItem(intrinsicKey)
        End If
        _refrigerantSaveForSHRMe = ConvertValue.ToBool(XmlTools.GetValue(parent, "RefrigerantSaveForSHRMe"))

        Dim value = XmlTools.GetValue(parent, "PacCategory")
        Dim v As Integer = 0
        ' A PacCategory value that is not an integer gives none.
        If Integer.TryParse(value, v) Then
            _pacCategory = CType(v, GlobalModule.PacCategories)
        Else
            _pacCategory = PacCategories.none
        End If
        PipeSizeDownSMMSeSTD = ConvertValue.ToBool(XmlTools.GetValue(parent, "PipeSizeDownSMMSeSTD"))
        '2016/02/15 Pipe Size Down – Ver.4 ユニ NG6 追加
        Dim Val As String = ""
        ' CType from String to Boolean accepts "True", "False" and numeric text, and throws
        ' InvalidCastException on other text. An empty value leaves the field unchanged.
        Val = XmlTools.GetValue(parent, "PipeSizedownSMMSu")
        If Val <> String.Empty Then
            _pipeSizedownSMMSu = CType(Val, Boolean)
        End If

        Val = XmlTools.GetValue(parent, "UseHeatMax")
        If Val <> String.Empty Then
            _useHeatMax = CType(Val, Boolean)
        End If

        Val = XmlTools.GetValue(parent, "PipeSizeDownR32JP")
        If Val <> String.Empty Then
            _pipeSizeDownR32JP = CType(Val, Boolean)
        End If

        Val = XmlTools.GetValue(parent, "PipeSizeDown_SHRM_u")
        If Val <> String.Empty Then
            _pipeSizeDown_SHRM_u = CType(Val, Boolean)
        End If

        ' For an SHRM_u division, the refrigerant-save flag is moved to the pipe-size-down flag.
        ' For example, a loaded True/False pair becomes False for refrigerant save and True for
        ' pipe size down.
        If Not _systemDivision Is Nothing AndAlso _systemDivision.IsSHRM_u AndAlso _refrigerantSaveForSHRMe Then
            _pipeSizeDown_SHRM_u = True
            _refrigerantSaveForSHRMe = False
        End If

        '2016/07/05 追加
        If parent.HasAttribute("ManualWiringFlag") Then
            _manualWiringFlag = ConvertValue.ToBool(XmlTools.GetValue(parent, "ManualWiringFlag"))
        End If

        ' In building mode with floors, each control wire shape is moved to the layer that
        ' ConvertToFloorLayerKey gives for category 2 and the wire's floor key.
        If FloorStructure = FloorStructureKey.Building AndAlso Me.Floors.Any Then
            For Each line As ControlWire In _controlWires
                If line.Shape IsNot Nothing Then
                    CType(line.Shape, SdoShape).LayerKey = ConvertToFloorLayerKey(2, line.FloorKey)
                End If
            Next

            ' The text list is cleared only when the element exists. Each entry defaults to
            ' position 0,0, not brown, text "u1,u2" and floor key 0. Its shape is put on the floor
            ' layer for that key.
            ele = parent.Item("u1u2TextData")
            If ele IsNot Nothing Then
                _u1u2TextDataList.Clear()
                For Each item As System.Xml.XmlElement In ele.ChildNodes
                    Dim X As Integer = XmlTools.GetAttributeValue(item, "x", 0)
                    Dim Y As Integer = XmlTools.GetAttributeValue(item, "y", 0)
                    Dim IsBrownColor As Boolean = XmlTools.GetAttributeValue(item, "IsBrownColor", False)
                    Dim Text As String = XmlTools.GetAttributeValue(item, "Text", "u1,u2")

                    Dim floorKey As Integer = XmlTools.GetAttributeValue(item, "FloorKey", 0)
                    Dim u1u2Text As New U1U2TextData(SdoPage, X, Y, IsBrownColor, Text, floorKey)
                    _u1u2TextDataList.Add(u1u2Text)
                    CType(u1u2Text.Shape, SdoShape).LayerKey = ConvertToFloorLayerKey(2, u1u2Text.FloorKey)
                Next
            End If

            ele = parent.Item("DecorationLineData")
            If ele IsNot Nothing Then
                _decorationLineDataList.Clear()
                For Each item As System.Xml.XmlElement In ele.ChildNodes
                    Dim X1 As Integer = XmlTools.GetAttributeValue(item, "x1", 0)
                    Dim Y1 As Integer = XmlTools.GetAttributeValue(item, "y1", 0)
                    Dim X2 As Integer = XmlTools.GetAttributeValue(item, "x2", 0)
                    Dim Y2 As Integer = XmlTools.GetAttributeValue(item, "y2", 0)
                    Dim IsBrownColor As Boolean = XmlTools.GetAttributeValue(item, "IsBrownColor", False)

                    Dim floorKey As Integer = XmlTools.GetAttributeValue(item, "FloorKey", 0)
                    Dim line As New DecorationLineData(SdoPage, X1, Y1, X2, Y2, IsBrownColor, floorKey)
                    _decorationLineDataList.Add(line)
                    CType(line.Shape, SdoShape).LayerKey = ConvertToFloorLayerKey(2, line.FloorKey)
                Next
            End If
        Else
            ele = parent.Item("u1u2TextData")
            If ele IsNot Nothing Then
                _u1u2TextDataList.Clear()
                For Each item As System.Xml.XmlElement In ele.ChildNodes
                    Dim X As Integer = XmlTools.GetAttributeValue(item, "x", 0)
                    Dim Y As Integer = XmlTools.GetAttributeValue(item, "y", 0)
                    Dim IsBrownColor As Boolean = XmlTools.GetAttributeValue(item, "IsBrownColor", False)
                    Dim Text As String = XmlTools.GetAttributeValue(item, "Text", "u1,u2")

                    Dim floorKey As Integer = XmlTools.GetAttributeValue(item, "FloorKey", 0)

                    'Warning [WRN032] in Large PAC Units should not display Uh
                    If Not isLargePAC OrElse Not (Text = "Uh") Then

                        ' In this branch, Large PAC systems drop "Uh" labels, and no floor layer
                        ' key is assigned, unlike in building mode.
                        Dim u1u2Text As New U1U2TextData(SdoPage, X, Y, IsBrownColor, Text, floorKey)
                        _u1u2TextDataList.Add(u1u2Text)
                    End If
                Next
            End If

            ele = parent.Item("DecorationLineData")
            If ele IsNot Nothing Then
                _decorationLineDataList.Clear()
                For Each item As System.Xml.XmlElement In ele.ChildNodes
                    Dim X1 As Integer = XmlTools.GetAttributeValue(item, "x1", 0)
                    Dim Y1 As Integer = XmlTools.GetAttributeValue(item, "y1", 0)
                    Dim X2 As Integer = XmlTools.GetAttributeValue(item, "x2", 0)
                    Dim Y2 As Integer = XmlTools.GetAttributeValue(item, "y2", 0)
                    Dim IsBrownColor As Boolean = XmlTools.GetAttributeValue(item, "IsBrownColor", False)

                    Dim floorKey As Integer = XmlTools.GetAttributeValue(item, "FloorKey", 0)
                    Dim line As New DecorationLineData(SdoPage, X1, Y1, X2, Y2, IsBrownColor, floorKey)
                    ' Decoration lines here also keep the layer that their constructor gives,
                    ' because no floor layer is set.
                    _decorationLineDataList.Add(line)

                Next
            End If
        End If

        ' This step applies only to an IMS first outdoor unit with at least two function points.
        ' For example, point Y values 100, 100, 100 are simple and trigger the IMS point setup.
        ' Values 100, 100, 140 stop the check and leave the points as loaded.
        If Me.OutdoorUnits.Count >= 1 Then
            If Me.OutdoorUnits.First.Master IsNot Nothing Then
                If Me.OutdoorUnits.First.Master.IsIMS Then
                    If Me.OutdoorUnits.First.Shape IsNot Nothing AndAlso CType(Me.OutdoorUnits.First.Shape, SdoShape).FunctionPoints.Count >= 2 Then
                        Dim isSimplePoints As Boolean = True
                        For i As Integer = 1 To CType(Me.OutdoorUnits.First.Shape, SdoShape).FunctionPoints.Count - 1
                            If CType(Me.OutdoorUnits.First.Shape, SdoShape).FunctionPoints(i).Location.Y <> CType(Me.OutdoorUnits.First.Shape, SdoShape).FunctionPoints(i - 1).Location.Y Then
                                'フローセレクタとか分岐があったり。単純に点が複数あるパターン。
                                isSimplePoints = False
                                Exit For
                            End If
                        Next

                        If isSimplePoints Then
                            'IMSの室外機の特殊処理を入れる。Imports後はかならず下記処理が走るようになる。
                            SetIMSOutdoorUnitFunctionPoint(Me.OutdoorUnits.First.Shape)
                        End If
                    End If
                End If
            End If
        End If

        '2016/07/14 追加
        If parent.HasAttribute("ManualPowerWiringFlag") Then
            _manualPowerWiringFlag = ConvertValue.ToBool(XmlTools.GetValue(parent, "ManualPowerWiringFlag"))
        End If
        '2017/10/17 追加 電力計算で結線作成の品番よう変数
        If parent.HasAttribute("PowerWiringCreateCount") Then

            ' The count is read only when the attribute exists, so documents without it keep the
            ' current count.
            _powerWiringCreateCount = ConvertValue.ToInt(XmlTools.GetValue(parent, "PowerWiringCreateCount"))
        End If





        ' Both branches read the circuit breaker, power supply text and power decoration lists the
        ' same way. Each list is cleared only when its element exists, and every child element
        ' loads into the page.
        If FloorStructure = FloorStructureKey.Building AndAlso Me.Floors.Any Then
            ele = parent.Item("CircuitBreakerData")
            If ele IsNot Nothing Then
                _circuitBreakerDataList.Clear()
                For Each item As System.Xml.XmlElement In ele.ChildNodes
                    Dim data As New CircuitBreakerData
                    data.LoadXml(SdoPage, item)
                    _circuitBreakerDataList.Add(data)
                Next
            End If

            ele = parent.Item("PowerSupplyTextData")
            If ele IsNot Nothing Then
                _powerSupplyTextDataList.Clear()
                For Each item As System.Xml.XmlElement In ele.ChildNodes
                    Dim data As New PowerSupplyTextData
                    data.LoadXml(SdoPage, item)
                    _powerSupplyTextDataList.Add(data)
                Next
            End If

            ele = parent.Item("PowerDecorationLineData")
            If ele IsNot Nothing Then
                _powerDecorationLineDataList.Clear()
                For Each item As System.Xml.XmlElement In ele.ChildNodes
                    Dim line As New PowerDecorationLineData
                    line.LoadXml(SdoPage, item)
                    _powerDecorationLineDataList.Add(line)
                Next
            End If
        Else
            ele = parent.Item("CircuitBreakerData")
            If ele IsNot Nothing Then
                _circuitBreakerDataList.Clear()
                For Each item As System.Xml.XmlElement In ele.ChildNodes
                    Dim data As New CircuitBreakerData
                    data.LoadXml(SdoPage, item)
                    _circuitBreakerDataList.Add(data)
                Next
            End If

            ele = parent.Item("PowerSupplyTextData")
            If ele IsNot Nothing Then
                _powerSupplyTextDataList.Clear()
                For Each item As System.Xml.XmlElement In ele.ChildNodes
                    Dim data As New PowerSupplyTextData
                    data.LoadXml(SdoPage, item)
                    _powerSupplyTextDataList.Add(data)
                Next
            End If

            ele = parent.Item("PowerDecorationLineData")
            If ele IsNot Nothing Then
                _powerDecorationLineDataList.Clear()
                For Each item As System.Xml.XmlElement In ele.ChildNodes
                    Dim line As New PowerDecorationLineData
                    line.LoadXml(SdoPage, item)
                    _powerDecorationLineDataList.Add(line)
                Next
            End If
        End If
        Val = XmlTools.GetValue(parent, "FreeCombination")
        If Val <> String.Empty Then
            _freeCombination = CType(Val, Boolean)
        End If

        'NS3 SEERMode読み込み
        Dim Val2 As String = XmlTools.GetValue(parent, "SEERMode")
        If Val2 <> String.Empty AndAlso TextTools.IsNumberText(Val2) Then
            ' SEERMode is replaced only by non-empty numeric text.
            SEERMode = CType(Val2, GlobalModule.SEERModes)
        End If

        '2017/08/30 追加 コントロール補正値読み込み
        Dim vc As String = XmlTools.GetAttributeValue(parent, "DxCorrect_Cool")
        ' The Dx correction flags change only when their attributes are non-empty.
        If vc <> String.Empty Then
            _dxCorrect_Cool = CType(vc, Boolean)
        End If

        vc = XmlTools.GetAttributeValue(parent, "DxCorrect_Heat")
        If vc <> String.Empty Then
            _dxCorrect_Heat = CType(vc, Boolean)
        End If

        '2020 RC pipe 1.1,1.2

        Dim recValPiping As Integer = 0

        Dim strPiping As String = XmlTools.GetAttributeValue(parent, "PipingFactor")
        ' A PipingFactor that is not an integer leaves the current factor unchanged.
        If Integer.TryParse(strPiping, recValPiping) Then
            _pipingFactor = CType(recValPiping, PipingFactors)
        End If
        'piping 1,3

        vc = XmlTools.GetAttributeValue(parent, "RenewalMode")
        If vc <> String.Empty Then
            _renewalMode = CType(vc, Boolean)
        End If
        ' A missing attribute is read as "True", so the IU count error check is cancelled by
        ' default.
        CancelIUCountErrorCheck = XmlTools.GetAttributeValue(parent, "CancelIUCountErrorCheck", "True")

        '2020 5 16 NG9主張対応
        Dim iVal As Integer = 0
        ' The zoning mode changes only when the attribute parses as an integer.
        If Integer.TryParse(XmlTools.GetAttributeValue(parent, "ZoningTempControl"), iVal) Then
            _zoningTempControl = CType(iVal, ZoningTempControls)
        End If

        '2020 5 25 NA2主張対応 Leak detector micom タブ デフォルトチェック
        _defaultSet_LeakDetector = XmlTools.GetAttributeValue(parent, "DefaultSet_LeakDetector", "True")

        '2020 6 13 ウインテース
        _defaultSet_BatteryKit = XmlTools.GetAttributeValue(parent, "DefaultSet_BatteryKit", "True")

        ' Both EN378 flags default to "False" when their attributes are missing. The first one is
        ' stored under the attribute name "LegistCompliance".
        _legislCompEN378 = XmlTools.GetAttributeValue(parent, "LegistCompliance", "False")
        _legislCompEN378_Tox = XmlTools.GetAttributeValue(parent, "EN378Tox", "False")


        '2020 9/28 NG追加要求 AHU(冷却・加熱)の入力
        If System.Linq.Enumerable.Any(Of FixedPerformanceData)(FixedDatas.PerformanceData) Then
            ' The AHU values are read only when the fixed performance data table has at least one
            ' entry. Each one changes only when its attribute is non-empty.
            Val = XmlTools.GetAttributeValue(parent, "AhuTevaTemperature")
            If Val <> String.Empty Then
                AhuTevaTemperature = ConvertValue.ToDecimal(Val)
            End If

            Val = XmlTools.GetAttributeValue(parent, "AhuRequireCooling")
            If Val <> String.Empty Then
                AhuRequireCooling = ConvertValue.ToDecimal(Val)
            End If

            Val = XmlTools.GetAttributeValue(parent, "AhuRequireHeating")
            If Val <> String.Empty Then
                AhuRequireHeating = ConvertValue.ToDecimal(Val)
            End If
        End If

        _calcPressureLoss = XmlTools.GetAttributeValue(parent, "CalcPressureLoss", "False")

        Dim loadVal As String = XmlTools.GetAttributeValue(parent, "OperationalLoad", "")
        If loadVal.Length > 0 Then
            ' An empty value keeps the current load. Int32.TryParse sets the field to 0 when
            ' non-empty text fails to parse.
            Int32.TryParse(loadVal, _operationalLoad)
        End If

        '20-14981 'Large PAC Difference 対象外 'PipeSizeDownU  
        GetBuildRegionKey()
        ' Pipe-size-down flags that are on are switched off when the current division does not
        ' allow them. The GetBuildRegionKey call before this check discards its result.
        If PipeSizedownSMMSu Then
            If Not AllowPipeSizeDown_Utype(_systemDivision) Then
                _pipeSizedownSMMSu = False
            End If
        End If


        If PipeSizeDownR32JP Then
            If Not AllowPipeSizeDown_R32JP(_systemDivision) Then
                _pipeSizeDownR32JP = False
            End If
        End If

        Dim rVal As String = ""

        rVal = XmlTools.GetAttributeValue(parent, "JPMini_RenewalType")
        Dim recValRenew As Integer = 0

        ' The renewal type changes only when the attribute parses as an integer.
        If Integer.TryParse(rVal, recValRenew) Then
            _jpmini_RenewalType = CType(recValRenew, JPMini_RenewalType)
        End If

        '2021 22736 静岡担当者)価格見積り　MiNi SMMSeUの再利用操作が連れるが、再利用をNew Pipeにしないと冷媒漏洩チェックがワーニングレベルで計算される。

        Select Case GetBuildRegionKey()
            ' In the Japanese region, a renewal type of none becomes NewPipe for SuperMultiMini
            ' divisions and OtherRef for SuperMultiMini_1fan divisions. Other divisions keep the
            ' loaded value.
            Case FirstRegionKeys.Japanese
                If Not _systemDivision Is Nothing Then
                    Select Case _systemDivision.SystemCategoryKey
                        Case GlobalModule.SystemTypeKeys.SuperMultiMini
                            If Not _jpmini_RenewalType = JPMini_RenewalType.none Then

                            Else
                                _jpmini_RenewalType = JPMini_RenewalType.NewPipe

                            End If
                        Case GlobalModule.SystemTypeKeys.SuperMultiMini_1fan
                            If _jpmini_RenewalType = JPMini_RenewalType.none Then
                                _jpmini_RenewalType = JPMini_RenewalType.OtherRef

                            End If
                        Case Else

                    End Select

                End If

        End Select

        ' A missing attribute is read as "False".
        _correctIuCapa = XmlTools.GetAttributeValue(parent, "CorrectIuCapa", "False")

        'R32 miniSMMSiのリーク対応。リモコンコネクターは接続機器としは許容して登録する。　20-19427 不具合質問対応
        If Not _systemDivision Is Nothing Then
            ' For MiNi_SMMS_R32 divisions, every shutoff valve's leak detector list is cleared
            ' after the load.
            If _systemDivision.SystemCategoryKey = SystemTypeKeys.MiNi_SMMS_R32 Then
                If Not _shutoffValves Is Nothing Then
                    For Each shov As ShutoffValve In _shutoffValves
                        If (Not shov.LeakDetectors Is Nothing) AndAlso shov.LeakDetectors.Any Then
                            shov.LeakDetectors.Clear()
                        End If
                    Next
                End If
            End If
        End If
    End Sub

#End Region

#End Region

End Class
