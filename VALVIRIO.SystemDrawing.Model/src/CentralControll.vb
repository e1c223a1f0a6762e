' Builds the address-report rows for one central controller and resolves thumbnail system keys
' into tubing systems, ventilators and ERV kits. getReportData walks the interface entries
' connected to the controller image. It turns each thumbnail of each connected group into
' ReportAddressData rows: numeric keys go through getReportDataTs, and prefixed keys through
' getERVKitInstance or getVentilatorInstance. It then links group followers to their leader row
' and stamps controller details on every row. The running row number no is passed ByRef and raised
' once per row built, so numbering carries on across calls. getCADTCCLinkDataMain turns a group's
' thumbnails into address-key and kind pairs, and RefreshVentiERVThumbnails redraws wiring
' decoration on the ventilator and ERV systems.
Option Explicit On

Imports ST.Common.Messages
Imports ST.Common
Imports Belnedex.CadDrawing

Partial Public Class CentralControl

#Region "Fileds"
#End Region

#Region "メソッド"

    ''' <summary>
    ''' 換気扇のアドレスキーを返す
    ''' </summary>
    ''' <param name = "systemKey" ></ param >
    ''' < returns ></ returns >
    Public Function getVentilatorInstance(ByVal systemKey As String) As Tuple(Of TubingSystem, Ventilator)
        ' Returns Nothing when the key holds no digits, when its first digit run does not fit an
        ' Integer, when no system named "Ventilators" exists, or when that system has no
        ' ventilator under the number.
        Dim re As Tuple(Of TubingSystem, Ventilator) = Nothing
        ' Only the first run of digits is used, so a key such as "V12-3" matches "12" and "3" and
        ' looks up 12.
        Dim regex As Text.RegularExpressions.MatchCollection = Text.RegularExpressions.Regex.Matches(systemKey, "\d+")
        If regex.Count < 1 Then
            Return re
        End If
        Dim x As Integer = Nothing
        ' TryParse fails for a digit run too long for an Integer, such as "99999999999", and the
        ' method then returns Nothing.
        If Not Integer.TryParse(regex(0).Value, x) Then
            Return re
        End If
        ' If several systems carry the name "Ventilators", only the first one found is searched.
        Dim colls As IEnumerable(Of TubingSystem) = (From item As TubingSystem In _thumbnailGroups.TubingSystem.OwnerCollection Where item.SystemName = "Ventilators")
        If Not colls.Any Then
            Return re
        End If
        If Not colls.First.Ventilators.Contains(x) Then
            Return re
        End If
        Dim v As Ventilator = colls.First.Ventilators.Item(x)
        re = New Tuple(Of TubingSystem, Ventilator)(colls.First, v)
        Return re
    End Function

    ''' <summary>
    ''' ERV化気キットのアドレスキーを返す
    ''' </summary>
    ''' <param name = "systemKey" ></ param >
    ''' < returns ></ returns >
    Private Function getERVKitInstance(ByVal systemKey As String) As Tuple(Of TubingSystem, ERVKit)
        ' Follows the same steps as getVentilatorInstance but searches the ERVKits of the first
        ' system named "ERV".
        Dim re As Tuple(Of TubingSystem, ERVKit) = Nothing
        Dim regex As Text.RegularExpressions.MatchCollection = Text.RegularExpressions.Regex.Matches(systemKey, "\d+")
        If regex.Count < 1 Then
            Return re
        End If
        Dim x As Integer = Nothing
        If Not Integer.TryParse(regex(0).Value, x) Then
            Return re
        End If
        Dim colls As IEnumerable(Of TubingSystem) = (From item As TubingSystem In _thumbnailGroups.TubingSystem.OwnerCollection Where item.SystemName = "ERV")
        If Not colls.Any Then
            Return re
        End If
        If Not colls.First.ERVKits.Contains(x) Then
            Return re
        End If
        Dim v As ERVKit = colls.First.ERVKits.Item(x)
        re = New Tuple(Of TubingSystem, ERVKit)(colls.First, v)
        Return re
    End Function

    ''' <summary>
    ''' Redraws the control wiring decoration of every tubing system whose SystemName is
    ''' "Ventilators" or "ERV".
    ''' </summary>
    Private Sub RefreshVentiERVThumbnails()
        Dim t As List(Of String) = New List(Of String)({"Ventilators", "ERV"})
        Dim colls As IEnumerable(Of TubingSystem) = (From item As TubingSystem In _thumbnailGroups.TubingSystem.OwnerCollection Where t.Contains(item.SystemName))
        For Each ts As TubingSystem In colls
            ts.Drawing.RefreshControlWiringDecoration()
        Next
    End Sub

    ''' <summary>
    ''' レポートの集中コントローラデータを返す
    ''' </summary>
    ''' <param name="controller"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getReportData(ByRef controller As CentralControllerImage, ByRef no As Integer) As List(Of ReportAddressData)
        Dim re As New List(Of ReportAddressData)
        ' Each dictionary key is an interface number and becomes InterfaceNo on the rows built for
        ' that entry; its value lists the connection lines that lead to thumbnail groups.
        Dim tkeys As Dictionary(Of Integer, List(Of CentralControllerImages.ConnectLineNoInfo)) = _controllerImages.GetGroupKeysConnectController(controller.ImageShape)
        Dim tsList As New List(Of Object)

        Dim controllerKey As Integer = controller.Key
        ' i numbers the dictionary entries from 1 and becomes LineNo on their rows; it advances
        ' once per entry even when the inner loop is left early.
        Dim i As Integer = 1
        For Each item As KeyValuePair(Of Integer, List(Of CentralControllerImages.ConnectLineNoInfo)) In tkeys
            For Each lineInfo In item.Value
                ' From the second entry on, isReportDataLine1 can stop the rest of this entry's
                ' line infos; Exit For leaves only the lineInfo loop, and the next entry still
                ' runs.
                If i > 1 Then
                    If isReportDataLine1(lineInfo.GroupKey, controllerKey) Then
                        Exit For
                    End If
                End If

                ' A group key that is not found also abandons this entry's remaining line infos,
                ' not just the current one.
                Dim g As ThumbnailImageGroup = _thumbnailGroups.Item(lineInfo.GroupKey)
                If g Is Nothing Then
                    Exit For
                End If

                For Each image As ThumbnailImage In g.Items
                    Dim x As Integer = Nothing
                    ' A purely numeric SystemKey names a tubing system. Other keys are ERV kits
                    ' when they start with _thumbnailERVKitTagKey; any remaining key is treated as
                    ' a ventilator.
                    If Integer.TryParse(image.SystemKey, x) Then
                        '全熱
                        Dim colls As TubingSystems = _thumbnailGroups.TubingSystem.OwnerCollection
                        If colls.Contains(x) Then
                            Dim ts As TubingSystem = colls.Item(x)
                            For Each data As ReportAddressData In getReportDataTs(ts, controller.AddressKey, no, i, item.Key)
                                ' Tubing-system rows are kept once per unit object and outdoor
                                ' name, so a unit reached through two groups is listed once; rows
                                ' dropped here have already advanced no inside getReportDataTs.
                                If Not re.Where(Function(rp) rp.AddressObject Is data.AddressObject AndAlso rp.OutdoorName = data.OutdoorName).Any Then
                                    re.Add(data)
                                End If
                            Next
                        End If
                    Else
                        If image.SystemKey.StartsWith(_thumbnailERVKitTagKey) Then
                            'ERVKit
                            Dim erv = getERVKitInstance(image.SystemKey)
                            ' A key that does not resolve skips only this thumbnail and moves on
                            ' to the next image.
                            If erv Is Nothing Then
                                Continue For
                            End If
                            ' An ERV kit is listed at most once, and the first line that reaches
                            ' it keeps its LineNo and InterfaceNo.
                            If Not re.Where(Function(rp) rp.AddressObject Is erv.Item2).Any Then
                                Dim line As New ReportAddressData
                                line.AddressObject = erv.Item2
                                line.No = no.ToString
                                line.LineNo = i

                                line.InterfaceNo = item.Key
                                line.SystemName = erv.Item1.SystemName
                                line.OutdoorUnitCombinationModelName = String.Empty
                                line.IndoorUnitModelName = erv.Item2.Master.ModelName
                                ' ERV and ventilator rows take the fixed TCC-Link adapter system
                                ' address and leave the outdoor unit fields empty, because no
                                ' outdoor unit belongs to them.
                                line.SystemAddress = ControllerAddressItem.TCC_LINK_Adapter_SystemAddress.ToString
                                line.IndoorUnitAddress = erv.Item2.Address.IndoorUnitAddress
                                ' GroupAddress is the numeric value of GroupControl written as
                                ' text; the parent-linking step below relies on the values "1" and
                                ' "2".
                                line.GroupAddress = CInt(erv.Item2.GroupControl).ToString
                                line.FloorName = erv.Item2.FloorName
                                line.RoomName = erv.Item2.RoomName
                                line.OutdoorName = String.Empty
                                line.RCgroupIndoorName = String.Empty
                                ' Grouped units get "GroupName/UnitName", while independent units
                                ' get UnitName alone and leave GroupName unset.
                                If erv.Item2.GroupControl <> GroupControlStats.Independent Then
                                    line.RCgroupIndoorName = erv.Item2.GroupName + "/"
                                    line.GroupName = erv.Item2.GroupName
                                End If
                                line.RCgroupIndoorName += erv.Item2.UnitName

                                '集中ユーザーアドレスを取得
                                If controller.AddressKey >= 0 Then
                                    Dim coll = (From item1 As ControllerAddressItem In _controllerAddress(controller.AddressKey)
                                                Where item1.IndoorUnitAddress = erv.Item2.Address.IndoorUnitAddress)
                                    If coll.Any Then
                                        Dim item2 = coll.First
                                        line.CentralAddress = item2.CentralizationAddress
                                        line.TenantName = item2.TenantName
                                    End If
                                End If

                                re.Add(line)
                                ' no is ByRef, so the caller and later iterations see the next
                                ' free number.
                                no += 1
                            End If
                        Else
                            '天井カセット換気扇
                            Dim ventiIns = getVentilatorInstance(image.SystemKey)
                            If ventiIns Is Nothing Then
                                Continue For
                            End If
                            If Not re.Where(Function(rp) rp.AddressObject Is ventiIns.Item2).Any Then
                                Dim line As New ReportAddressData
                                line.AddressObject = ventiIns.Item2
                                line.No = no.ToString
                                line.LineNo = i

                                line.InterfaceNo = item.Key
                                line.SystemName = ventiIns.Item1.SystemName
                                line.OutdoorUnitCombinationModelName = String.Empty
                                line.IndoorUnitModelName = ventiIns.Item2.Master.ModelName
                                line.SystemAddress = ControllerAddressItem.TCC_LINK_Adapter_SystemAddress.ToString
                                line.IndoorUnitAddress = ventiIns.Item2.Address.IndoorUnitAddress
                                line.GroupAddress = CInt(ventiIns.Item2.GroupControl).ToString
                                line.FloorName = ventiIns.Item2.FloorName
                                line.RoomName = ventiIns.Item2.RoomName
                                line.OutdoorName = String.Empty
                                line.RCgroupIndoorName = String.Empty
                                If ventiIns.Item2.GroupControl <> GroupControlStats.Independent Then
                                    line.RCgroupIndoorName = ventiIns.Item2.GroupName + "/"
                                    line.GroupName = ventiIns.Item2.GroupName
                                End If
                                line.RCgroupIndoorName += ventiIns.Item2.UnitName

                                '集中ユーザーアドレスを取得
                                If controller.AddressKey >= 0 Then
                                    Dim coll = (From item1 As ControllerAddressItem In _controllerAddress(controller.AddressKey)
                                                Where item1.IndoorUnitAddress = ventiIns.Item2.Address.IndoorUnitAddress)
                                    If coll.Any Then
                                        Dim item2 = coll.First
                                        line.CentralAddress = item2.CentralizationAddress
                                        line.TenantName = item2.TenantName
                                    End If
                                End If

                                re.Add(line)
                                no += 1
                            End If
                        End If
                    End If
                Next
            Next
            i += 1
        Next

        ' IndoorUnit「Parent indoor No.」をセットする
        'Parent indoor No data setting
        Dim indoorNoDatas = (From item As ReportAddressData In re Where item.GroupAddress = "1")
        ' Each row with GroupAddress "2" takes the No, central address, tenant, block and area of
        ' the first "1" row with the same group name; for example a follower in group "A" whose
        ' leader has No "5" gets ParentIndoorUnitNo "5".
        For Each child In (From item As ReportAddressData In re Where item.GroupAddress = "2")
            Dim parent = (From item As ReportAddressData In indoorNoDatas Where DirectCast(item.AddressObject, IndoorUnit).GroupName = DirectCast(child.AddressObject, IndoorUnit).GroupName)
            If parent.Any Then
                child.ParentIndoorUnitNo = parent.First.No

                Dim parentIndoorAddressData As ReportAddressData = parent.First
                child.CentralAddress = parentIndoorAddressData.CentralAddress
                child.TenantName = parentIndoorAddressData.TenantName
                child.BlockName = parentIndoorAddressData.BlockName
                child.AreaName = parentIndoorAddressData.AreaName
            End If
        Next

        ' Controller setting file, model number, key and master are copied onto every row,
        ' including rows built by getReportDataTs.
        Dim setFileName As String = controller.Master.SettingFileName
        Dim modelNo As String = controller.Master.ModelNumber
        For Each subs In re
            subs.ControllerSettingFileName = setFileName
            subs.ModelNumber = modelNo
            subs.ControllerKey = controller.Key
            subs.ControllerMaster = controller.Master
        Next

        Return re
    End Function
    ''' <summary>
    ''' ラインNoが１ならトゥルー
    ''' </summary>
    ''' <param name="groupKey"></param>
    ''' <param name="controllerKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isReportDataLine1(ByVal groupKey As Integer, ByVal controllerKey As Integer) As Boolean
        ' Takes the controllers returned for groupKey whose Key is lower than controllerKey,
        ' ordered by pin Y from largest to smallest. The first of these with an address type other
        ' than None decides the result: True only if its GroupKey equals groupKey. The result is
        ' False when none qualify.
        Dim colls As IEnumerable(Of CentralControllerImage) = (From item As CentralControllerImage In _instance._controllerImages.GetControllers(groupKey)
                                                               Where item.Key < controllerKey).
                                                               OrderByDescending(Function(item) item.ImageShape.Pin.Y)
        For Each controllerImage In colls

            ' Skipping ungrouped controllers makes the decision rest on the first grouped
            ' controller in that order.
            If controllerImage.GetAddressType(True) = ControllerTypeKeys.None Then
                'グルーピングされていないコントローラーデータは除外する
                Continue For
            End If

            If controllerImage.GroupKey = groupKey Then
                Return True
            Else
                Return False
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' レポートの室内機のデータを返す
    ''' </summary>
    ''' <param name="ts"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getReportDataTs(ByRef ts As TubingSystem,
                                     ByVal addressKey As Integer, ByRef no As Integer,
                                     ByVal lineIndex As Integer, ByVal interfaceAddress As Integer) As List(Of ReportAddressData)
        Dim re As New List(Of ReportAddressData)
        ' A missing tubing system yields an empty list and leaves no unchanged.
        If ts Is Nothing Then
            Return re
        End If
        ' Only outdoor units that have a shape count. For a large-PAC system the drawn units of
        ' System1 replace them, and the first of these supplies the system address, drawing number
        ' and model name for every row.
        Dim orters As IEnumerable(Of OutdoorUnit) = (From item As OutdoorUnit In ts.OutdoorUnits
                                                     Where Not item.Shape() Is Nothing)
        '大容量換気扇
        If ts.isLargePAC Then
            '大容量は最初の室外機のaddressで判断する
            orters = (From item As OutdoorUnit In ts.LargePACUnits.Item(GlobalModule.LargePACSysPos.System1).Units
                      Where Not item.Shape() Is Nothing)
        End If

        ' With no drawn outdoor unit, no rows are produced, not even for drawn indoor units or
        ' leak detectors.
        If Not orters.Any Then
            Return re
        End If

        Dim outerUnit As OutdoorUnit = orters.First
        Dim outerUnitName As String = String.Empty
        ' When SetOutdoorUnit is present its model name is used instead of the first unit's master
        ' model name; both use that unit's AntiCorrosion flag.
        If ts.SetOutdoorUnit IsNot Nothing Then
            outerUnitName = ts.SetOutdoorUnit.ModelName(outerUnit.AntiCorrosion)
        Else
            outerUnitName = outerUnit.Master.ModelName(outerUnit.AntiCorrosion)
        End If
        Dim colls As IEnumerable(Of IndoorUnit) = (From item As IndoorUnit In ts.IndoorUnits
                                                   Where Not item.Shape() Is Nothing)
        If colls.Any Then
            For Each item As IndoorUnit In colls
                ' In LC systems, follower units get no row of their own and do not consume a
                ' number.
                If ts.IsLC = True AndAlso item.GroupControl = GroupControlStats.Follwer Then Continue For '子機は除く(LC)
                Dim line As New ReportAddressData
                line.No = no.ToString
                line.LineNo = lineIndex
                line.InterfaceNo = interfaceAddress
                line.SystemName = ts.SystemName
                line.OutdoorUnitCombinationModelName = outerUnitName
                line.IndoorUnitModelName = item.Master(False).ModelName
                line.SystemAddress = outerUnit.Address.SystemAddress
                line.IndoorUnitAddress = item.Address.IndoorUnitAddress
                line.GroupAddress = CInt(item.GroupControl).ToString
                line.FloorName = item.FloorName
                line.RoomName = item.RoomName
                line.OutdoorName = outerUnit.DrawingNumber
                line.AddressObject = item

                '-----------------------Start 2014.5.22 for Release255------------------------------------
                ' LCの場合はレポート用の機種と区分を取得して格納
                If ts.IsLC Then
                    line.SplitTypeInfo = ""
                    ' LC区分 (FMT)
                    '   Twin/Triple/W-Twin
                    Dim strSplitTypeInfoTemplate As String = " {0}"
                    Dim strSplitTypeInfo As String = String.Empty
                    Select Case ts.LcType
                        Case LCType.SplitTwin
                            strSplitTypeInfo = "Twin"
                        Case LCType.SplitTriple
                            strSplitTypeInfo = "Triple"
                        Case LCType.SplitDoubleTwin
                            strSplitTypeInfo = "W-Twin"
                        Case Else
                            strSplitTypeInfo = String.Empty
                    End Select
                    ' The template is applied only for a known split type. For example SplitTwin
                    ' gives " Twin" with a leading space, while any other type gives "".
                    line.SplitTypeInfo = String.Format(If(strSplitTypeInfo = String.Empty, "", strSplitTypeInfoTemplate), strSplitTypeInfo)

                End If
                '-----------------------End 2014.5.22 for Release255------------------------------------

                line.RCgroupIndoorName = String.Empty
                ' The same naming rule as the ERV and ventilator rows: "GroupName/UnitName" for
                ' grouped units, UnitName alone for independent ones.
                If item.GroupControl <> GroupControlStats.Independent Then
                    line.RCgroupIndoorName = item.GroupName + "/"
                    line.GroupName = item.GroupName
                End If
                line.RCgroupIndoorName += item.UnitName

                '集中ユーザーアドレスを取得
                If addressKey >= 0 Then
                    Dim tenantNameColls = (From item1 As ControllerAddressItem In _controllerAddress(addressKey)
                                           Where item1.IndoorUnitAddress = item.Address.IndoorUnitAddress)
                    If tenantNameColls.Any Then
                        Dim item2 = tenantNameColls.First
                        line.CentralAddress = item2.CentralizationAddress
                        line.TenantName = item2.TenantName
                    End If
                End If

                re.Add(line)
                no += 1
            Next
        End If

        'hcc204 レポート出力項目(リークディテクタ)
        Dim CLeakDetectors = (From item As LeakDetectorIF In ts.LeakDetectorIFs
                              Where Not item.Shape() Is Nothing)
        If CLeakDetectors.Any Then
            For Each item As LeakDetectorIF In CLeakDetectors
                Dim line As New ReportAddressData
                line.No = no.ToString
                line.LineNo = lineIndex
                line.InterfaceNo = interfaceAddress
                line.SystemName = ts.SystemName
                line.OutdoorUnitCombinationModelName = outerUnitName
                line.IndoorUnitModelName = item.Master.ModelName
                line.SystemAddress = outerUnit.Address.SystemAddress
                line.IndoorUnitAddress = item.Address.IndoorUnitAddress
                line.FloorName = item.FloorName
                line.RoomName = item.RoomName
                line.OutdoorName = outerUnit.DrawingNumber
                line.AddressObject = item
                line.RCgroupIndoorName = String.Empty

                '集中ユーザーアドレスを取得
                If addressKey >= 0 Then
                    Dim tenantNameColls = (From item1 As ControllerAddressItem In _controllerAddress(addressKey)
                                           Where item1.IndoorUnitAddress = item.Address.IndoorUnitAddress)
                    If tenantNameColls.Any Then
                        Dim item2 = tenantNameColls.First
                        line.CentralAddress = item2.CentralizationAddress
                        line.TenantName = item2.TenantName
                    End If
                End If

                re.Add(line)
                no += 1
            Next
        End If
        Return re
    End Function

    ''' <summary>
    ''' CADRからCADへの変換コード
    ''' </summary>
    ''' <param name="groupInstance"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getCADTCCLinkDataMain(groupInstance As ThumbnailImageGroup, Optional sortLeft As Boolean = False) As List(Of KeyValuePair(Of Integer, CADTCCLinkType))
        Dim re As New List(Of KeyValuePair(Of Integer, CADTCCLinkType))
        Dim items = groupInstance.Items
        If sortLeft Then
            items = groupInstance.Items.OrderBy(Function(item) item.X).ToList
        End If
        For Each item As ThumbnailImage In items
            Dim key As String = item.SystemKey

            'Sub-routine(GetSystemClassificationForKey)
            Dim systemEnumType As CADTCCLinkType
            ' The heat-exchanger tag prefix maps to Ventilator and the ERV kit prefix maps to
            ' ERVKit; every other key is taken as a tubing system whose key must be a whole
            ' number.
            If key.StartsWith(_thumbnailHeatExchangerTagKey) Then
                systemEnumType = CADTCCLinkType.Ventilator
            ElseIf key.StartsWith(_thumbnailERVKitTagKey) Then
                systemEnumType = CADTCCLinkType.ERVKit
            Else
                systemEnumType = CADTCCLinkType.TubingSystem
            End If

            Dim addressKey As Integer = 0    'Address key(Duct,HE,ERV ...)
            If systemEnumType = CADTCCLinkType.TubingSystem Then
                ' Integer.Parse throws for an unprefixed key that is not a whole number, and that
                ' ends the whole conversion.
                addressKey = Integer.Parse(key)
            Else
                Dim regex As Text.RegularExpressions.MatchCollection = Text.RegularExpressions.Regex.Matches(key, "\d+")
                If regex.Count < 1 Then
                    ' A prefixed key without usable digits ends the conversion and returns only
                    ' the pairs gathered so far; keys that are not found are merely skipped
                    ' instead.
                    Return re
                End If
                If Not Integer.TryParse(regex(0).Value, addressKey) Then
                    Return re
                End If
            End If

            Dim tubingSystems As TubingSystems = Me._thumbnailGroups.TubingSystem.OwnerCollection
            Select Case systemEnumType

                Case CADTCCLinkType.TubingSystem
                    ' ダクト系統の場合
                    If Not tubingSystems.Contains(addressKey) Then
                        Continue For
                    End If

                Case CADTCCLinkType.Ventilator
                    ' 換気扇の場合
                    Dim coll = (From ts As TubingSystem In tubingSystems Where ts.Text = "Ventilators")
                    If coll.Any Then
                        If Not coll.First.Ventilators.Contains(addressKey) Then
                            Continue For
                        End If
                    End If

                Case CADTCCLinkType.ERVKit
                    ' ERVキットの場合
                    Dim coll = (From ts As TubingSystem In tubingSystems Where ts.Text = "ERV")
                    If coll.Any Then
                        If Not coll.First.ERVKits.Contains(addressKey) Then
                            Continue For
                        End If
                    End If
            End Select

            ' The pair carries the numeric key found above together with the kind decided from the
            ' key prefix.
            re.Add(New KeyValuePair(Of Integer, CADTCCLinkType)(addressKey, systemEnumType))
        Next
        Return re
    End Function
#End Region

End Class
