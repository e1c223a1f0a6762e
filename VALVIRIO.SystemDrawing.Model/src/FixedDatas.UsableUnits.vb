' Picks default temperatures for tubing-system kits and filters the fixed indoor and outdoor unit
' catalogs down to those a given region, cycle and system division can use. The temperature lookup
' reads six entries from DefaultValues and can convert them from the base unit. The indoor filter,
' GetUsebleVRFIndoorUnits, is the building block for the three outdoor filters. Each outdoor
' filter first screens OutdoorUnits on its own attributes and then keeps a unit only when some
' visible indoor division still has a usable indoor unit that lists the unit's key. The results
' depend on the module's shared catalogs IndoorUnits, OutdoorUnits, SystemDivisions and
' IndoorUnitDivisions.
Option Infer On

Imports ST.SystemDrawing.Model
Imports ST.Utility
Imports VALVIRIO.SystemDrawing.Model.ZoningModule

Partial Public Module FixedDatas

#Region "アイテム"

#End Region

    ''' <summary>
    ''' Get TUBINGSYSTEMUSERIES DX KIT TEMPERATURE 温度の初期値を取得する
    ''' </summary>
    ''' <param name="temperatureControl">温度制御</param>
    ''' <param name="highAmbient">高外気温</param>
    ''' <param name="unitSetting">単位設定</param>
    Public Function GetTubingSystemUSeriesDxKitTemperature(temperatureControl As GlobalModule.ZoningTempControls, highAmbient As Boolean, Optional unitSetting As UnitSetting = Nothing) As Decimal()
        '初期値　℃
        Dim defTemp(5) As Decimal

        ' TF and DDC_TF take keys 161 to 166 whatever highAmbient is. For example, TF with
        ' highAmbient True still reads 161 to 166. Otherwise highAmbient picks 155 to 160, and the
        ' standard case reads 143 to 148.
        If temperatureControl = GlobalModule.ZoningTempControls.TF OrElse
            temperatureControl = GlobalModule.ZoningTempControls.DDC_TF Then
            ' Each ContainsKey guard leaves its slot at the array default of 0 when the key is
            ' absent, so a missing entry never throws but quietly yields 0.
            If DefaultValues.ContainsKey(161) Then defTemp(0) = DefaultValues(161).Value
            If DefaultValues.ContainsKey(162) Then defTemp(1) = DefaultValues(162).Value
            If DefaultValues.ContainsKey(163) Then defTemp(2) = DefaultValues(163).Value
            If DefaultValues.ContainsKey(164) Then defTemp(3) = DefaultValues(164).Value
            If DefaultValues.ContainsKey(165) Then defTemp(4) = DefaultValues(165).Value
            If DefaultValues.ContainsKey(166) Then defTemp(5) = DefaultValues(166).Value
        Else
            ' highAmbient matters only in this branch, for controls other than TF and DDC_TF.
            If highAmbient Then
                If DefaultValues.ContainsKey(155) Then defTemp(0) = DefaultValues(155).Value
                If DefaultValues.ContainsKey(156) Then defTemp(1) = DefaultValues(156).Value
                If DefaultValues.ContainsKey(157) Then defTemp(2) = DefaultValues(157).Value
                If DefaultValues.ContainsKey(158) Then defTemp(3) = DefaultValues(158).Value
                If DefaultValues.ContainsKey(159) Then defTemp(4) = DefaultValues(159).Value
                If DefaultValues.ContainsKey(160) Then defTemp(5) = DefaultValues(160).Value
            Else
                '標準外気温
                If DefaultValues.ContainsKey(143) Then defTemp(0) = DefaultValues(143).Value
                ' The six keys map in order onto slots 0 to 5, so the caller can rely on the slot
                ' positions but not on any of them being filled.
                If DefaultValues.ContainsKey(144) Then defTemp(1) = DefaultValues(144).Value
                If DefaultValues.ContainsKey(145) Then defTemp(2) = DefaultValues(145).Value
                If DefaultValues.ContainsKey(146) Then defTemp(3) = DefaultValues(146).Value
                If DefaultValues.ContainsKey(147) Then defTemp(4) = DefaultValues(147).Value
                If DefaultValues.ContainsKey(148) Then defTemp(5) = DefaultValues(148).Value
            End If
        End If

        ' With no unitSetting the values stay in the base unit, which is the Celsius the local
        ' comment names. The array is converted in place, so slots that held a default 0 are
        ' passed through the conversion as well.
        If unitSetting IsNot Nothing Then
            '単位変換
            For i = 0 To defTemp.Length - 1
                ' Each slot goes through BaseUnitToUnit as a Temperature value, one element at a
                ' time.
                defTemp(i) = unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, defTemp(i))
            Next
        End If

        ' The array always has exactly six elements (indices 0 to 5), whichever branch ran.
        Return defTemp
    End Function

    ''' <summary>
    ''' Get Usable VRF IndoorUnits
    ''' </summary>
    Public Function GetUsebleVRFIndoorUnits(iuDivKey As Integer, regionKey As GlobalModule.SecondRegionKeys, cycle As Integer, sysDivKey As Integer, dxType As GlobalModule.DxIFType, Optional ageNum As GlobalModule.AgeNumber = GlobalModule.AgeNumber.Mixed0and1, Optional noIuDivChk As Boolean = False) As IOrderedEnumerable(Of FixedIndoorUnit)
        ' The flag is computed once per call from the build region, before any unit is tested. The
        ' query below reads it as a captured local.
        Dim fxCassetteType As Boolean = False
        ' Only these five build regions allow cassette indoor units without the Rtu exemption. Any
        ' other region leaves the flag False.
        Select Case GlobalModule.GetBuildRegionKey()
            Case GlobalModule.FirstRegionKeys.Europe,
                    GlobalModule.FirstRegionKeys.MiddleEast,
                    GlobalModule.FirstRegionKeys.Global,
                    GlobalModule.FirstRegionKeys.India,
                    GlobalModule.FirstRegionKeys.Africa
                fxCassetteType = True
        End Select

        ' The query is deferred: Where and OrderBy run only when the caller enumerates, and they
        ' run again on each enumeration. A caller that calls Any() twice therefore scans
        ' IndoorUnits twice.
        Return IndoorUnits.Where(Function(fxIdu)
                                     ' A unit passes only when every test holds. noIuDivChk=True
                                     ' skips the division match, ageNum Mixed0and1 skips the age
                                     ' test, and regionKey Global skips the region test. Cassette
                                     ' units pass only when the build region allows them or dxType
                                     ' is Rtu. For example, with iuDivKey 3 and noIuDivChk False,
                                     ' a unit whose Division is Nothing is rejected even if all
                                     ' other tests pass.
                                     Return (noIuDivChk OrElse (fxIdu.Division IsNot Nothing AndAlso fxIdu.Division.Key = iuDivKey)) AndAlso '室内機区分が対象室内機区分と同じか
                                         fxIdu.HideFlag = False AndAlso
                                         fxIdu.HideFlg = False AndAlso
                                         fxIdu.SystemDivisions IsNot Nothing AndAlso
                                         fxIdu.SystemDivisions.ContainsKey(sysDivKey) AndAlso
                                         (ageNum = GlobalModule.AgeNumber.Mixed0and1 OrElse
                                            fxIdu.AgeNumber = ageNum) AndAlso
                                         (regionKey = GlobalModule.SecondRegionKeys.Global OrElse fxIdu.RegionKeys.Contains(regionKey)) AndAlso
                                         (fxIdu.Cycle.Contains(cycle)) AndAlso
                                         (fxIdu.IndoorType <> GlobalModule.IduType.Cassette OrElse
                                            fxCassetteType OrElse
                                            dxType = GlobalModule.DxIFType.Rtu)
                                 End Function).
                                 OrderBy(Of Integer)(Function(fxIdu)
                                                         ' The result is sorted ascending by Order. OrderBy
                                                         ' is stable, so units with equal Order keep their
                                                         ' catalog sequence.
                                                         Return fxIdu.Order
                                                     End Function)
    End Function

    ''' <summary>
    ''' A Nothing list is treated as not containing the key, so the method returns False instead of
    ''' throwing.
    ''' </summary>
    Public Function IsIncludeSystemTypeKey(keys As List(Of GlobalModule.SystemTypeKeys), key As GlobalModule.SystemTypeKeys) As Boolean
        Return keys IsNot Nothing AndAlso keys.Contains(key)
    End Function

    ''' <summary>
    ''' Get Usable VRFOutdoor Units
    ''' </summary>
    Public Function GetUsableVRFOutdoorUnit(secRegionKeys As GlobalModule.SecondRegionKeys, cycleKey As Integer, sysDivisionKey As Integer, dxKitIFType As GlobalModule.DxIFType, Optional ageNum As GlobalModule.AgeNumber = GlobalModule.AgeNumber.Mixed0and1) As List(Of FixedOutdoorUnit)
        ' Units are appended in the sorted order of the query below, so the returned list is
        ' ordered by DivisionKey and then Order.
        Dim outdoors As New List(Of FixedOutdoorUnit)
        ' The first Where tests Division.Key against sysDivisionKey, while the Join matches on
        ' DivisionKey. A unit must satisfy both to survive. Units with no
        ' StandardConnectionCapacity are always excluded.
        For Each fxOdu In OutdoorUnits.Where(Function(fxIdu)
                                                 Return fxIdu.HideFlag = False AndAlso
                                                        fxIdu.Division IsNot Nothing AndAlso
                                                        fxIdu.Division.Key = sysDivisionKey AndAlso
                                                         fxIdu.StandardConnectionCapacity IsNot Nothing AndAlso
                                                        (ageNum = GlobalModule.AgeNumber.Mixed0and1 OrElse fxIdu.AgeNumber = ageNum) AndAlso
                                                         (secRegionKeys = GlobalModule.SecondRegionKeys.Global OrElse fxIdu.RegionKeys.Contains(secRegionKeys)) AndAlso
                                                         (fxIdu.Cycle.Contains(cycleKey))
                                             End Function).
                                            OrderBy(Function(odu)
                                                        Return odu.DivisionKey
                                                    End Function).ThenBy(
                                                    Function(odu)
                                                        Return odu.Order
                                                    End Function).
                                            Join(SystemDivisions.Where(Function(fxOduDiv)
                                                                           Return fxOduDiv.HideFlag = False
                                                                       End Function),
                                                 Function(odu)
                                                     Return odu.DivisionKey
                                                 End Function,
                                                 Function(fxOduDiv)
                                                     Return fxOduDiv.Key
                                                 End Function,
                                                 Function(odu, fxOduDiv)
                                                     Return odu
                                                 End Function).
                                            OrderBy(Function(odu)
                                                        Return odu.DivisionKey
                                                    End Function).ThenBy(
                                                    Function(odu)
                                                        Return odu.Order
                                                    End Function)

            '確認中の室内機区分に組込可能な室内機が存在するか確認し，存在する場合，その室内機区分に対応する室外機があることを確認しているので，対象の室外機を利用できる
            Dim inbool As Boolean = False

            ' For each candidate outdoor unit, every visible indoor division is tried in turn.
            ' Each try runs a full indoor filter, so the cost grows with outdoor units times
            ' indoor divisions times indoor units.
            For Each fxIduDiv In IndoorUnitDivisions.Where(Function(iduDiv)
                                                                   Return iduDiv.HideFlag = False
                                                               End Function)

                ' The indoor units are filtered with the same region, cycle, system division, DX
                ' type and age as the outdoor unit. They are then narrowed to those whose
                ' OutdoorunitKeys contain this outdoor unit's Key. A Nothing key list counts as no
                ' match.
                Dim usableIdus = GetUsebleVRFIndoorUnits(fxIduDiv.Key, secRegionKeys, cycleKey, sysDivisionKey, dxKitIFType, ageNum, False).
                        Where(Function(fxIdu)
                                  Return fxIdu.OutdoorunitKeys IsNot Nothing AndAlso
                                             fxIdu.OutdoorunitKeys.Any(
                                        Function(sc)
                                            Return sc = fxOdu.Key
                                        End Function)
                              End Function)

                ' The first indoor division with at least one matching indoor unit is enough. Exit
                ' For stops the scan, so later divisions are never evaluated for this outdoor
                ' unit.
                If usableIdus IsNot Nothing AndAlso usableIdus.Any() Then
                    inbool = True
                    Exit For
                End If

            Next

            ' An outdoor unit with no compatible visible indoor unit in any visible division is
            ' silently left out rather than reported.
            If inbool Then outdoors.Add(fxOdu)

        Next

        ' The result is a new list on every call and may be empty. It is never Nothing.
        Return outdoors
    End Function


    ''' <summary>
    ''' Get Usable IMS Outdoor Units
    ''' </summary>
    Public Function GetUsableIMSOutdoorUnit(secRegionKeys As GlobalModule.SecondRegionKeys, cycleKey As Integer, sysDivisionKey As Integer, dxKitIFType As GlobalModule.DxIFType) As List(Of FixedOutdoorUnit)
        ' This works like GetUsableVRFOutdoorUnit but takes no age number, so neither the outdoor
        ' nor the indoor screen filters by age.
        Dim outdoors As New List(Of FixedOutdoorUnit)
        ' The outdoor screen is the same as the VRF version minus the age test: visible, matching
        ' Division.Key, non-null StandardConnectionCapacity, then region and cycle.
        For Each fxOdu In OutdoorUnits.Where(Function(fxIdu)
                                                 Return fxIdu.HideFlag = False AndAlso
                                                        fxIdu.Division IsNot Nothing AndAlso
                                                        fxIdu.Division.Key = sysDivisionKey AndAlso
                                                         fxIdu.StandardConnectionCapacity IsNot Nothing AndAlso
                                                         (secRegionKeys = GlobalModule.SecondRegionKeys.Global OrElse fxIdu.RegionKeys.Contains(secRegionKeys)) AndAlso
                                                         (fxIdu.Cycle.Contains(cycleKey))
                                             End Function).
                                               OrderBy(Function(odu)
                                                           Return odu.DivisionKey
                                                       End Function).ThenBy(
                                                       Function(odu)
                                                           Return odu.Order
                                                       End Function).
                                               Join(SystemDivisions.Where(Function(fxOduDiv)
                                                                              Return fxOduDiv.HideFlag = False
                                                                          End Function),
                                                    Function(odu)
                                                        Return odu.DivisionKey
                                                    End Function,
                                                    Function(fxOduDiv)
                                                        Return fxOduDiv.Key
                                                    End Function,
                                                    Function(odu, fxOduDiv)
                                                        Return odu
                                                    End Function).
                                               OrderBy(Function(odu)
                                                           Return odu.DivisionKey
                                                       End Function).ThenBy(
                                                       Function(odu)
                                                           Return odu.Order
                                                       End Function)

            '確認中の室内機区分に組込可能な室内機が存在するか確認し，存在する場合，その室内機区分に対応する室外機があることを確認しているので，対象の室外機を利用できる
            Dim inbool As Boolean = False

            ' Visible indoor divisions are tried in catalog order, and the loop stops at the first
            ' division with a match.
            For Each fxIduDiv In IndoorUnitDivisions.Where(Function(iduDiv)
                                                                   Return iduDiv.HideFlag = False
                                                               End Function)

                ' Mixed0and1 is passed explicitly so the indoor side applies no age filter,
                ' matching the outdoor side.
                Dim usableIdus = GetUsebleVRFIndoorUnits(fxIduDiv.Key, secRegionKeys, cycleKey, sysDivisionKey, dxKitIFType, GlobalModule.AgeNumber.Mixed0and1, False).
                        Where(Function(fxIdu)
                                  Return fxIdu.OutdoorunitKeys IsNot Nothing AndAlso
                                             fxIdu.OutdoorunitKeys.Any(
                                        Function(sc)
                                            Return sc = fxOdu.Key
                                        End Function)
                              End Function)

                If usableIdus IsNot Nothing AndAlso usableIdus.Any() Then
                    inbool = True
                    Exit For
                End If

            Next

            ' The unit is added at most once per outer iteration, because inbool is reset for each
            ' outdoor unit.
            If inbool Then outdoors.Add(fxOdu)

        Next

        Return outdoors

    End Function


    ''' <summary>
    ''' Get Usable Package Outdoor Units
    ''' </summary>
    Public Function GetUsablePackageOutdoorUnit(secRegionKeys As GlobalModule.SecondRegionKeys, cycleKey As Integer, sysDivisionKey As Integer) As List(Of FixedOutdoorUnit)
        ' This is the package variant. It has neither an age parameter nor a DX interface
        ' parameter, and otherwise follows the same screen, join, sort and indoor-compatibility
        ' steps.
        Dim outdoors As New List(Of FixedOutdoorUnit)
        ' The outdoor screen tests visibility, division, StandardConnectionCapacity, region and
        ' cycle, with no age test.
        For Each fxOdu In OutdoorUnits.Where(Function(fxIdu)
                                                 Return fxIdu.HideFlag = False AndAlso
                                                        fxIdu.Division IsNot Nothing AndAlso
                                                        fxIdu.Division.Key = sysDivisionKey AndAlso
                                                         fxIdu.StandardConnectionCapacity IsNot Nothing AndAlso
                                                         (secRegionKeys = GlobalModule.SecondRegionKeys.Global OrElse fxIdu.RegionKeys.Contains(secRegionKeys)) AndAlso
                                                         (fxIdu.Cycle.Contains(cycleKey))
                                             End Function).
                                               OrderBy(Function(odu)
                                                           Return odu.DivisionKey
                                                       End Function).ThenBy(
                                                       Function(odu)
                                                           Return odu.Order
                                                       End Function).
                                               Join(SystemDivisions.Where(Function(fxOduDiv)
                                                                              Return fxOduDiv.HideFlag = False
                                                                          End Function),
                                                    Function(odu)
                                                        Return odu.DivisionKey
                                                    End Function,
                                                    Function(fxOduDiv)
                                                        Return fxOduDiv.Key
                                                    End Function,
                                                    Function(odu, fxOduDiv)
                                                        Return odu
                                                    End Function).
                                               OrderBy(Function(odu)
                                                           Return odu.DivisionKey
                                                       End Function).ThenBy(
                                                       Function(odu)
                                                           Return odu.Order
                                                       End Function)

            '確認中の室内機区分に組込可能な室内機が存在するか確認し，存在する場合，その室内機区分に対応する室外機があることを確認しているので，対象の室外機を利用できる
            Dim inbool As Boolean = False

            For Each fxIduDiv In IndoorUnitDivisions.Where(Function(iduDiv)
                                                                   Return iduDiv.HideFlag = False
                                                               End Function)

                ' DxIFType.none is passed in place of a caller value. Whether a cassette indoor
                ' unit counts therefore depends on the build-region flag and on how that fixed
                ' value compares with Rtu.
                Dim usableIdus = GetUsebleVRFIndoorUnits(fxIduDiv.Key, secRegionKeys, cycleKey, sysDivisionKey, GlobalModule.DxIFType.none, GlobalModule.AgeNumber.Mixed0and1, False).
                        Where(Function(fxIdu)
                                  Return fxIdu.OutdoorunitKeys IsNot Nothing AndAlso
                                             fxIdu.OutdoorunitKeys.Any(
                                        Function(sc)
                                            Return sc = fxOdu.Key
                                        End Function)
                              End Function)

                If usableIdus IsNot Nothing AndAlso usableIdus.Any() Then
                    inbool = True
                    Exit For
                End If

            Next

            ' As in the other filters, the outdoor unit is kept only if some visible indoor
            ' division produced a usable indoor unit naming its key.
            If inbool Then outdoors.Add(fxOdu)

        Next

        ' The list keeps the DivisionKey then Order sequence and is empty when nothing qualifies.
        Return outdoors

    End Function

End Module
