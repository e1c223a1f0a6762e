Imports System.Text
Imports VALVIRIO.GlobalModule
Imports VALVIRIO.GlobalModule.TextHandle
Imports MultiLanguageUtility

Partial Public Class TubingSystemErrorCheck
#Region "Field"

#End Region

#Region "Private Field"

#End Region

#Region "System Error Check"

    ''' <summary>
    ''' DX使用的IP室內機總容量，必須要大於 96 (120、144、168、192、216、240、384)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Errorcheck_MixedDxTA_NA()
        'DX Interface Kit的冷媒系統組成IDU + IP模式
        If _tubingSystem.IsMixedDxInterFace() Then
            ' Only runs for systems that mix a DX interface kit with indoor units. Large units
            ' (capacity code above 96) are kept apart from small ones because this check
            ' treats them differently.
            Dim dxNa_Count As Integer = 0
            Dim dxTa_Count As Integer = 0
            Dim dxTaGtCap96_Count As Integer = 0
            Dim dxNa_Master As IndoorUnit = Nothing
            Dim dxTa_Master As IndoorUnit = Nothing

            Dim sum_dxTa_cap As Decimal = 0
            Dim sum_dxNa_cap As Decimal = 0

            'Pick up the possible IU quantity
            Dim possibleIUQty As New Dictionary(Of Integer, List(Of IndoorUnit))
            possibleIUQty.Add(120, New List(Of IndoorUnit))
            possibleIUQty.Add(144, New List(Of IndoorUnit))
            possibleIUQty.Add(168, New List(Of IndoorUnit))
            possibleIUQty.Add(192, New List(Of IndoorUnit))
            possibleIUQty.Add(216, New List(Of IndoorUnit))
            possibleIUQty.Add(240, New List(Of IndoorUnit))
            possibleIUQty.Add(264, New List(Of IndoorUnit))
            possibleIUQty.Add(288, New List(Of IndoorUnit))
            possibleIUQty.Add(336, New List(Of IndoorUnit))
            possibleIUQty.Add(384, New List(Of IndoorUnit))

            'staggered false
            For Each tmpIU As IndoorUnit In _tubingSystem.IndoorUnits
                ' The capacity is read with the false argument for every unit. This keeps the
                ' above-96 test the same for all unit types.
                Dim curIUChkCap As Decimal = tmpIU.Master(False).CapacityCode
                ' DxNa and constant volume units are classed together. The first large one
                ' becomes dxNa_Master, and the first small one becomes dxTa_Master.
                If tmpIU.MasterDivision.TypeEnum = ProductType.DxNa _
                    OrElse tmpIU.MasterDivision.TypeEnum = ProductType.ConstantVolumeUnit Then
                    If curIUChkCap > 96.0 Then
                        ' The Decimal capacity is converted to the Integer key type for this
                        ' lookup.
                        If possibleIUQty.ContainsKey(curIUChkCap) Then
                            possibleIUQty(curIUChkCap).Add(tmpIU)
                        End If
                        dxNa_Count += 1
                        dxTaGtCap96_Count += 1
                        If dxNa_Master Is Nothing Then dxNa_Master = tmpIU
                    Else
                        sum_dxNa_cap += curIUChkCap
                        If dxTa_Master Is Nothing Then dxTa_Master = tmpIU
                    End If
                Else
                    ' Any other unit type above 96 counts in dxTa_Count. Together with a large
                    ' DxNa unit, that count raises the mixing error below.
                    If curIUChkCap > 96.0 Then
                        dxTa_Count += 1
                    Else
                        sum_dxTa_cap += curIUChkCap
                        dxNa_Count += 1
                    End If
                End If
            Next


            If dxNa_Count > 0 Then
                ' The mixing error is attached to the first large DxNa unit. Without such a
                ' unit, no error is raised here, whatever dxTa_Count is.
                If dxTa_Count > 0 AndAlso dxNa_Master IsNot Nothing Then
                    _descStr = _langUty.GetString("D0063M0072")     '"Cooling System Error!"
                    Dim errListItem = _tubingSystem.ErrorLists.Add( _
                                                ErrorListTypeKeys.SystemError, _
                                                _descStr, _
                                                ErrorLevelKeys.Critical, _
                                                dxNa_Master)        '"An error has occurred in this refrigerant system."
                    _advStr = _langUty.GetString("D0063M0240")      '"IDUs: \nThere are one or more Cooling type IP unit in the system. Therefore the system cannot mix Cooling type IP and Cooling/heat type IP units, or Heat type (TA) units."
                    errListItem.SubMessage = _advStr

                    ' Returning here means a system reports at most one of these errors from
                    ' this method.
                    Return
                ElseIf sum_dxTa_cap > 0 AndAlso dxNa_Master IsNot Nothing Then
                    If dxTaGtCap96_Count > 0 Then

                        _descStr = _langUty.GetString("D0063M0076")     '"IDUs: There are one or more cooling IDUS over capacity (Cooling capacity above 96)"
                        Dim errListItem = _tubingSystem.ErrorLists.Add( _
                                                    ErrorListTypeKeys.SystemError, _
                                                    _descStr, _
                                                    ErrorLevelKeys.Critical, _
                                                    dxNa_Master)        '"An error has occurred in this refrigerant system."
                        _advStr = _langUty.GetString("D0063M0241")      '"The system cannot have a Cooling/heat type unit (60~64) larger than 8HP."
                        errListItem.SubMessage = _advStr

                    ElseIf sum_dxNa_cap > 0 Then

                    End If
                    Return
                End If
            End If
            If dxNa_Master IsNot Nothing Then
                If sum_dxTa_cap > 0 AndAlso dxNa_Count > 0 Then
                    _descStr = _langUty.GetString("D0063M0076")     '"IDUs: There are one or more cooling IDUS over capacity (Cooling capacity above 96)"
                    Dim errListItem = _tubingSystem.ErrorLists.Add( _
                                                ErrorListTypeKeys.SystemError, _
                                                _descStr, _
                                                ErrorLevelKeys.Critical, _
                                                dxNa_Master)    '"An error has occurred in this refrigerant system."
                    _advStr = _langUty.GetString("D0063M0241")  '"The system cannot have a Cooling/heat type unit (60~64) larger than 8HP."
                    errListItem.SubMessage = _advStr
                End If

                If dxNa_Count >= 2 Then
                    Dim isWaring As Boolean = False
                    For Each qty_Set As KeyValuePair(Of Integer, List(Of IndoorUnit)) In possibleIUQty
                        If qty_Set.Value.Count > 0 AndAlso qty_Set.Value.Count <> dxNa_Count Then
                            isWaring = True
                            dxNa_Master = qty_Set.Value(0)
                            Exit For
                        End If
                    Next

                    If isWaring Then
                        _descStr = _langUty.GetString("D0063M0080")     '"IDUs: Check the model name of IDU to ensure the correctness of these IDUs."
                        Dim errListItem = _tubingSystem.ErrorLists.Add( _
                                                    ErrorListTypeKeys.SystemError, _
                                                    _descStr, _
                                                    ErrorLevelKeys.Critical, _
                                                    dxNa_Master)        '"An error has occurred in this refrigerant system."
                        _advStr = _langUty.GetString("D0063M0081")      '"IDUs: Cooling type IP unit(s) has incorrect air flow type  or no air flow type assignment for an indoor circuit.\nCooling only type IP unit(s) can not mix with IP units that have other tonnage  for an indoor circuit."
                        errListItem.SubMessage = _advStr
                    End If
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Flags the system when units with the Dx/A2A mix special action key take too large a
    ''' share of the total indoor capacity. The share is stored as a percentage in check item
    ''' K10021. It is compared with a limit of 30, or with the upper limit of an override for
    ''' that key.
    ''' </summary>
    Private Sub Errorcheck_MixedA2AwithDx()
        ' Skipped when the system has no division, when the SP key does not mark it as mixed,
        ' or when every unit is A2A with a Dx coil.
        If (_tubingSystem.SystemDivision IsNot Nothing AndAlso _tubingSystem.IsMixedA2AirDx_bySPKey) _
            AndAlso (Not _tubingSystem.IsAllA2A_WithDxCoil) Then

            Dim isA2AUnit As Boolean = False
            Dim isDXUnit As Boolean = False
            Dim errTitle_Replace As String = ""

            ' Only the DC/AC Inverter, their Plus variants and City_Multi enable the share
            ' check. The SMMS_i_Flex, SMMS_i and AC_i_Flex categories leave it off.
            Select Case CType(_tubingSystem.SystemDivision.SystemCategoryKey, SystemTypeKeys)
                Case SystemTypeKeys.DC_Inverter, SystemTypeKeys.AC_Inverter
                    isA2AUnit = True
                Case SystemTypeKeys.DC_Inverter_Plus, SystemTypeKeys.AC_Inverter_Plus
                    isA2AUnit = True
                Case SystemTypeKeys.SMMS_i_Flex, SystemTypeKeys.SMMS_i, SystemTypeKeys.AC_i_Flex
                Case SystemTypeKeys.City_Multi
                    isA2AUnit = True
            End Select

            Dim chkSpecialActionKey As Integer = -1

            chkSpecialActionKey = SpActionKeys.DxCoil

            If isA2AUnit Then
                Dim a2a_Total_Cap_PerKind As Decimal = 0.0
                Dim idu_Total_Cap_PerKind As Decimal = 0.0
                Dim idu_MasterA2A As IndoorUnit = Nothing

                ' Units without a capacity add nothing to either total. The first unit that
                ' carries the mix key becomes the unit the error is attached to.
                For Each tempIDU As IndoorUnit In _tubingSystem.IndoorUnits
                    If tempIDU.Master(False) IsNot Nothing Then
                        idu_Total_Cap_PerKind += tempIDU.Master(False).CapacityCode
                        If tempIDU.Master(False).SpecialActionKey = chkSpecialActionKey Then
                            If idu_MasterA2A Is Nothing Then idu_MasterA2A = tempIDU
                            a2a_Total_Cap_PerKind += tempIDU.Master(False).CapacityCode
                        End If
                    End If
                Next
                ' Kept at 1.0 when the total capacity is zero, so the division below is never
                ' by zero.
                Dim iu_Qty_power As Decimal = 1.0
                If idu_Total_Cap_PerKind <> 0 Then
                    ' Rounded to two places, away from zero. Example: mix units of 36 in a
                    ' total of 112 give 0.3214, which rounds to 0.32. That is 32 percent,
                    ' above the default 30, so the error is raised.
                    iu_Qty_power = Math.Round(a2a_Total_Cap_PerKind / idu_Total_Cap_PerKind, 2, MidpointRounding.AwayFromZero)
                End If

                Dim chkItem As SystemCheckList.CheckItem = Nothing
                ' The check item may be absent from _results. In that case only the error list
                ' records the result.
                Dim hasItem As Boolean = _results.GetItemByItemKey(SystemCheckKeys.AFADxUnit_Ratio, chkItem)

                ' Stored as a percentage, with the same scale as the limit.
                If hasItem Then chkItem.Value = iu_Qty_power * 100.0

                ' Default limit in percent. An override replaces it only when it has an upper
                ' limit; its lower limit is not read.
                Dim idu_power_limit As Decimal = 30.0

                Dim overLimit As LimitOverride = _tubingSystem.LimitOverrides.Find(SystemCheckKeys.AFADxUnit_Ratio)
                If overLimit IsNot Nothing Then
                    If overLimit.UpperLimit.HasValue Then idu_power_limit = overLimit.UpperLimit.Value
                End If

                ' The comparison is strictly greater, so a share of exactly 30 percent passes.
                If iu_Qty_power * 100.0 > idu_power_limit Then
                    If hasItem Then
                        ' Limit is written only on failure. A passing item keeps whatever
                        ' limit it already had.
                        chkItem.IsError = True : chkItem.Limit = idu_power_limit
                    End If

                    _descStr = _langUty.GetString("D0063M0074")

                    If Not String.IsNullOrEmpty(errTitle_Replace) Then _descStr = errTitle_Replace

                    Dim errListItem = _tubingSystem.ErrorLists.Add( _
                                                ErrorListTypeKeys.SystemError, _
                                                _descStr, _
                                                ErrorLevelKeys.Critical, _
                                                idu_MasterA2A)    '"An error has occurred in this refrigerant system."

                    _advStr = _langUty.GetString("D0063M0075")      '"The maximum number of Cooling IP units allowed for your  Dx/Cooling only system is: "
                    ' The placeholders get the type name of the first mix unit and the share
                    ' formatted with "#.##". For example, 32.00 shows as "32".
                    _advStr = ReplaceErrorText(_advStr, _
                                               idu_MasterA2A.MasterDivision.TypeName, _
                                               (Math.Round(iu_Qty_power * 100, 2)).ToString("#.##"), _
                                               "")
                    errListItem.SubMessage = _advStr

                End If

                If hasItem Then
                    ' Writes the item back under the same key once it has been updated.
                    _results.Item(SystemCheckKeys.AFADxUnit_Ratio) = chkItem
                End If

            End If

            If isDXUnit Then
                Dim fou As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster

                If fou IsNot Nothing Then

                    Dim a2a_Total_Cap_PerKind As Decimal = 0.0
                    Dim dx_Total_Cap_PerKind As Decimal = 0.0
                    Dim idu_DxMaster As IndoorUnit = Nothing
                    Dim idu_A2AMaster As IndoorUnit = Nothing

                    For Each tempIDU As IndoorUnit In _tubingSystem.IndoorUnits
                        If tempIDU.Master(False) IsNot Nothing Then
                            If tempIDU.Master(False).SpecialActionKey = chkSpecialActionKey Then
                                dx_Total_Cap_PerKind += tempIDU.Master(False).CapacityCode
                                If idu_DxMaster Is Nothing Then idu_DxMaster = tempIDU
                            Else
                                a2a_Total_Cap_PerKind += tempIDU.Master(False).CapacityCode
                                If idu_A2AMaster Is Nothing Then idu_A2AMaster = tempIDU
                            End If
                        End If
                    Next

                    If dx_Total_Cap_PerKind > fou.CapacityCode Then
                        Dim iu_Qty_power As Decimal = dx_Total_Cap_PerKind / fou.CapacityCode * 100
                        _descStr = _langUty.GetString("D0063M0374")  '"The Dx capacity exceeds the Dx outdoor unit capacity"
                        Dim errListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, idu_DxMaster) '"An error has occurred in this refrigerant system."
                        _advStr = _langUty.GetString("D0063M0382")
                        _advStr = ReplaceErrorText(_advStr, idu_DxMaster.MasterDivision.TypeName, iu_Qty_power.ToString("#.##"), "100")
                        errListItem.SubMessage = _advStr
                    End If

                    If a2a_Total_Cap_PerKind > fou.CapacityCode Then
                        Dim iu_Qty_power As Decimal = a2a_Total_Cap_PerKind / fou.CapacityCode * 100
                        _descStr = _langUty.GetString("D0063M0374")  '"The Dx capacity exceeds the Dx outdoor unit capacity"
                        Dim errListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, idu_DxMaster) '"An error has occurred in this refrigerant system."
                        _advStr = _langUty.GetString("D0063M0383")
                        _advStr = ReplaceErrorText(_advStr, iu_Qty_power.ToString("#.##"), "100", "")
                        errListItem.SubMessage = _advStr
                    End If
                End If
            End If

        End If
    End Sub

    Private Sub Errorcheck_IuRemote_Special()
        '需求：#108 O.8 所有SMMS-i Flex / AC-I Flex系統 - 四向 CS-Free Piping IDU 連接鈕的設定
        '    When sets of four-way cassettes is mixed with other IDU types.
        '
        '前提：1. The system contain the following CS-Free Piping IDU type:
        '        1 – 30HP SPHZ IDU 300x600- 4 Way mode- Ceiling Suspend
        '        2 – 30HP SPHZ2 IDU 300x600- 4 Way mode- Ceiling Suspend
        '        3 – 30HP SPHA IDU 300x600- 4 Way mode- Ceiling Suspend
        '        5 – 48HP SPHZ IDU 300x600- 4 Way mode- Ceiling Suspend
        '        6 – 48HP SPHZ2 IDU 300x600- 4 Way mode- Ceiling Suspend
        '        10 – 60HP SPHA IDU 300x600 – 4 Way mode- Ceiling Suspend
        '        16 – 96HP SPHA IDU 300x600 – 4 Way mode- Ceiling Suspend
        '       Hi: K00124 (P4 - 4 Way cassette), K00128 (SPHA-450, CS-Free Center, 4 Way Cassette), K00129 (SPHA-600, CS-Free Center, 4 Way Cassette)
        '       Lo: K00117 (P8 – Wire Remote), K00119 (P10 - Main Remoter), K00120 (P11 - Wire Remote)

        'Check is applying the Errorcheck_IuRemote.
        Dim useOri As Boolean = True
        Dim chk_SpActionKeys() As Integer = CType(Array.CreateInstance(GetType(Integer), 1), Integer())
        Dim chk_RemoteKeys() As Integer = CType(Array.CreateInstance(GetType(Integer), 1), Integer())

        If useOri Then
            chk_SpActionKeys = {SpecialActionKeys.SA_CS_Free_Piping_4Way_Cassette, _
                                SpecialActionKeys.SA_CS_Free_Piping_4Way_Cassette_Plus, _
                                SpecialActionKeys.SA_CS_Free_Piping_4Way_Cassette_AC2, _
                                SpecialActionKeys.SA_CS_Free_Piping_4Way_Cassette_Plus_AC2, _
                                SpecialActionKeys.SA_CS_Free_Piping_4Way_Cassette_AC3, _
                                SpecialActionKeys.SA_CS_Free_Piping_4Way_Cassette_Plus_AC3, _
                                SpecialActionKeys.SA_CS_Free_Piping_4Way_Cassette_8H_16H}

            chk_RemoteKeys = {RemoteKeys.P4_4WayCassette, _
                              RemoteKeys.SPHA_CS_450, _
                              RemoteKeys.SPHA_CS_600}

        End If

        If useOri Then
            chk_RemoteKeys = {RemoteKeys.P8_WireRemote, _
                              RemoteKeys.P10_MainRemote, _
                              RemoteKeys.P11_SubRemote, _
                              RemoteKeys.PV7_MasterOdu_Wire, _
                              RemoteKeys.PV7_SlaveOdu_Wire}
        End If

        'Check进行
        If useOri Then
            'Define All of the condition keys.
            '34 SA_CS_Free_Piping_4Way_Cassette	(多端子四方 FM-35Natural Flow Cassette Type IDU ,SPHZ)
            '36 SA_CS_Free_Piping_4Way_Cassette_Plus	(多端子四方 FM-35Natural Flow Cassette Type IDU ,SPHZ-2)
            '37 SA_CS_Free_Piping_4Way_Cassette_AC2	(多端子四方 FM-35Natural Flow Cassette Type IDU ,SPHA)
            '38 SA_CS_Free_Piping_4Way_Cassette_Plus_AC2	(多端子四方 FM-35Natural Flow Cassette Type IDU ,SPHA-2)
            '39 SA_CS_Free_Piping_4Way_Cassette_AC3	(多端子四方 FM-35Natural Flow Cassette Type IDU ,SPHA-3)
            '40 SA_CS_Free_Piping_4Way_Cassette_Plus_AC3	(多端子四方 FM-35Natural Flow Cassette Type IDU ,SPHA-3)
            '45 SA_CS_Free_Piping_4Way_Cassette_8H_16H	(SPHA-450,600 Compact Cassette 4 Way)


            'Then, Define the allow additional type. like remote controller and Satellite IDU or other type IDU. it mean can be without other type IDU or remoter_type
            '117	P8 - wire remote	PRE-WDC-A	PRE-WDC-C with SPK-4WC-HPM-E	PRE-WDC-C with SPK-4WC-HPM-E & Tcb-PCLHD30SPA
            '118	P10 - Main Remoter	PRE-WSC - A	PRE-WSC - C with SPK - 4WC - HPM - E	PRE-WSC - C with SPK - 4WC - HPM - E & Tcb - PCLHD30SPA
            '119	P11 - sub Remote	PRE-WDC-B	PRE-WDC-E with SPK-4WC-HPM-E	PRE-WDC-E with SPK-4WC-HPM-E & Tcb-PCLHD30SPA
            '120	P15G - G-Function Remote controller for CS-Free Piping Cassette (Set with each product)	N/A	UTY-RG1BJ	UTY-RG1BJ with SPK-4WC-HPM-E & Tcb-PCLHD30SPA
            '128	Q6 Master Odu_Wire	N/A	N/A	Q6 Master Odu_Wire with SPK-4WC-HPM-F (for double piping ) & Family remote
            '129	Q6 Slave Odu_Wire	N/A	N/A	Q6 Slave Odu_Wire with SPK-4WC-HPM-F  (for double piping)

            'With Loop & condition then list IU & satellite IU to the Error message
        End If
        If useOri Then
            '"An Invalid Options. Field Installed Remote cannot be used in Loop Multi CS-Free piping System."

            Dim chk_IU_Master As IndoorUnit = Nothing
            Dim chk_Remote_Count As Integer = 0 'Will Show Remote Count.

            '0.0 Local Parameter Define
            Dim needSPRemoteKey As Integer = 124

            '111	PREMTi 1 Gang Multi Action Switch ***	N/A	SPK-4WC-HPM-E-S2	SPK-4WC-HPM-E-S2 & Tcb-PCLHD30SPA
            '112	PREMTi 2 Gang Multi Action Switch ***	N/A	SPK-4WC-HPM-E-D2	SPK-4WC-HPM-E-D2 & Tcb-PCLHD30SPA
            '113	PREMTiJ 1 Gang Multi Action Switch ***	N/A	SPK-4WC-HPM-E-J1	SPK-4WC-HPM-E-S2 & Tcb-PCLHD30SPA
            '114	PREMTiJ 2 Gang Multi Action Switch ***	N/A	SPK-4WC-HPM-E-J2	SPK-4WC-HPM-E-D2 & Tcb-PCLHD30SPA
            '125	Tcb-PCLHD30SPA	N/A	N/A	N/A
            '126	Tcb-B511SPA (Air Inlet Temperature Sensor)	N/A	N/A	Will apply special sign line with these kit.
            '191	Tcb-AXS	N/A	N/A	N/A
            'At the moment SP is 124.

            For Each tempIDU As IndoorUnit In _tubingSystem.IndoorUnits
                '0. Set More Local Variable
                Dim chk_HasSA_124 As Boolean = False
                Dim chk_Bool_Has_The_Options As Boolean = False
                '1. Check is Master IDU 
                If tempIDU.Master(False) IsNot Nothing AndAlso chk_SpActionKeys.Contains(tempIDU.Master(False).SpecialActionKey) Then
                    '1.1 Check is with SP 124 - 4 Way cassette
                    For Each tempRemote As FixedRemoteController In tempIDU.RemoteControllers
                        If tempRemote.Key = needSPRemoteKey Then
                            chk_HasSA_124 = True 'return the Flag - SA_124 is Found. 
                        End If
                        If chk_RemoteKeys.Contains(tempRemote.Key) Then
                            chk_Bool_Has_The_Options = True
                        End If
                    Next
                    '1.2. Check is SA_124 is with the remoter and Satellite.
                    If chk_HasSA_124 Then
                        If chk_Bool_Has_The_Options Then
                            If chk_IU_Master Is Nothing Then chk_IU_Master = tempIDU
                            chk_Remote_Count += 1
                        End If
                    End If
                End If
            Next

            If chk_IU_Master IsNot Nothing Then
                _descStr = _langUty.GetString("D0063M0226")     '"An Invalid Options. Field Installed remote cannot be used.
                Dim errListItem = _tubingSystem.ErrorLists.Add( _
                                            ErrorListTypeKeys.SystemError, _
                                            _descStr, _
                                            ErrorLevelKeys.Critical, _
                                            chk_IU_Master)        '"An error has occurred in this refrigerant system."
                '"Cassette and Slim IDU are installed together."
                _advStr = _langUty.GetString("D0063M0227")
                If chk_Remote_Count > 1 Then
                    _advStr &= "(x" & chk_Remote_Count.ToString & ")"
                End If
                errListItem.SubMessage = _advStr
            End If

        End If

    End Sub

    ''' <summary>
    ''' Counts the controllers flagged IsWireless on each indoor unit. Any unit with two or more
    ''' is invalid. RAC and IMS systems are not checked.
    ''' </summary>
    Private Sub Errorcheck_IuRemote()
        ' 當系統中仅存在 P8 – Wire Remote 時，在此系統中，不允許多於 1 個 P8 – Wire Remote 控制所有IDU. (每 IDU 需自帶 1個 P8 – Wire Remote)
        ' P8 & P10 - External RC can used to control IU from other circuit.
        If _tubingSystem.IsRAC OrElse _tubingSystem.IsIMS Then Return
        Dim iuWithMoreRc As IndoorUnit = Nothing
        Dim countIuWithMoreRc As Integer = 0
        ' A unit is counted once, however many extra wireless controllers it has. The first
        ' such unit is the one the error points to.
        For Each tempIDU As IndoorUnit In _tubingSystem.IndoorUnits
            Dim rcCount As Integer = 0
            For Each remoter As FixedRemoteController In tempIDU.RemoteControllers
                If remoter.IsWireless Then rcCount += 1
            Next
            If rcCount > 1 Then
                If iuWithMoreRc Is Nothing Then iuWithMoreRc = tempIDU
                countIuWithMoreRc += 1
            End If
        Next

        ' One error entry per system, not one per unit. The number of offending units is
        ' appended only when it is above one. Example: three units give "(x3)".
        If countIuWithMoreRc > 0 Then
            _descStr = _langUty.GetString("D0063M0212")
            Dim errListItem = _tubingSystem.ErrorLists.Add( _
                                        ErrorListTypeKeys.SystemError, _
                                        _descStr, _
                                        ErrorLevelKeys.Critical, _
                                        iuWithMoreRc)        '"An error has occurred in this refrigerant system."
            _advStr = _langUty.GetString("D0063M0213")  '"An Invalid Options. A indoor unit has more than one P8-Wire Remote."
            If countIuWithMoreRc > 1 Then
                _advStr &= "(x" & countIuWithMoreRc.ToString & ")"
            End If
            errListItem.SubMessage = _advStr

        End If
    End Sub

    ''' <summary>
    ''' Same rule as the indoor unit remote check, applied to ventilators with the same message
    ''' keys.
    ''' </summary>
    Private Sub Errorcheck_VentilatorRemote()
        ' 當系統中仅存在 P8 – Wire Remote 時，在此系統中，不允許多於 1 個 P8 – Wire Remote 控制所有IDU. (每 IDU 需自帶 1個 P8 – Wire Remote)
        ' P8 & P10 - External RC can used to control IU from other circuit.
        If _tubingSystem.Ventilators.Count = 0 Then Return
        Dim ventilatorWithMoreRc As Ventilator = Nothing
        Dim countVentilatorWithMoreRc As Integer = 0
        For Each tempVen As Ventilator In _tubingSystem.Ventilators
            Dim rcCount As Integer = 0
            For Each remoter As FixedRemoteController In tempVen.RemoteControllers
                If remoter.IsWireless Then rcCount += 1
            Next
            If rcCount > 1 Then
                If ventilatorWithMoreRc Is Nothing Then ventilatorWithMoreRc = tempVen
                countVentilatorWithMoreRc += 1
            End If
        Next

        If countVentilatorWithMoreRc > 0 Then
            _descStr = _langUty.GetString("D0063M0212")
            Dim errListItem = _tubingSystem.ErrorLists.Add( _
                                        ErrorListTypeKeys.SystemError, _
                                        _descStr, _
                                        ErrorLevelKeys.Critical, _
                                        ventilatorWithMoreRc)        '"An error has occurred in this refrigerant system."
            _advStr = _langUty.GetString("D0063M0213")  '"An Invalid Options. One of the ventilator units has more than one P8-Wire Remote."
            If countVentilatorWithMoreRc > 1 Then
                _advStr &= "(x" & countVentilatorWithMoreRc.ToString & ")"
            End If
            errListItem.SubMessage = _advStr

        End If
    End Sub

    ''' <summary>
    ''' Same rule applied to heat-recovery kits. There is no early exit, so an empty kit list
    ''' simply adds no error.
    ''' </summary>
    Private Sub Errorcheck_ERVRemote()
        ' 當系統中仅存在 P8 – Wire Remote 時，在此系統中，不允許多於 1 個 P8 – Wire Remote 控制所有IDU. (每 IDU 需自帶 1個 P8 – Wire Remote)
        ' P8 & P10 - External RC can used to control IU from other circuit.
        Dim ervKitWithMoreRc As ERVKit = Nothing
        Dim countErvKitWithMoreRc As Integer = 0
        For Each tempERV As ERVKit In _tubingSystem.ERVKits
            Dim rcCount As Integer = 0
            For Each remoter As FixedRemoteController In tempERV.RemoteControllers
                If remoter.IsWireless Then rcCount += 1
            Next
            If rcCount > 1 Then
                If rcCount > 1 Then
                    If ervKitWithMoreRc Is Nothing Then ervKitWithMoreRc = tempERV
                    countErvKitWithMoreRc += 1
                End If
            End If
        Next

        ' At most one error per system, pointing at the first kit that has more than one
        ' wireless controller.
        If countErvKitWithMoreRc > 0 Then
            _descStr = _langUty.GetString("D0063M0212")
            Dim errListItem = _tubingSystem.ErrorLists.Add(
                                        ErrorListTypeKeys.SystemError,
                                        _descStr,
                                        ErrorLevelKeys.Critical,
                                        ervKitWithMoreRc)        '"An error has occurred in this refrigerant system."
            _advStr = _langUty.GetString("D0063M0213")  '"An Invalid Options. One of the ventilator units has more than one P8-Wire Remote."
            If countErvKitWithMoreRc > 1 Then
                _advStr &= "(x" & countErvKitWithMoreRc.ToString & ")"
            End If
            errListItem.SubMessage = _advStr

        End If
    End Sub
#End Region

End Class
