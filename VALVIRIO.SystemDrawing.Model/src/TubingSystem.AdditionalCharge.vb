' Computes additional refrigerant charge amounts in kg for a tubing system, as Decimals, from the
' outdoor unit master, the indoor unit masters and the system's cooling capacity ratio. The
' outdoor functions take the master's CorrectRefrigerant, with fixed negative values for some
' China side-blow models. The indoor functions add up per-unit values, either from master data key
' lists or from capacity-code tables chosen by charge pattern. The Table functions return a
' negative correction from ratio bands. With Option Strict Off, Double literals such as -1.7 are
' converted implicitly when assigned to Decimal variables.
Option Strict Off

Imports Belnedex.DrawingObjects

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

    ''' <summary>
    ''' Returns the CorrectRefrigerant of the system's outdoor unit master, or 0 when
    ''' GetSystemOuMaster returns Nothing.
    ''' </summary>
    Private Function AdditionalChargeAmountOutdoorUnit() As Decimal
        Dim val As Decimal = 0

        Dim oum As FixedOutdoorUnit = GetSystemOuMaster()
        If Not oum Is Nothing Then
            val = oum.CorrectRefrigerant
        End If

        Return val

    End Function

    ''' <summary>
    ''' Returns a fixed rate for certain side-blow outdoor units, or otherwise the normal outdoor
    ''' unit amount. The am flag records whether a fixed rate was chosen. Without it, the fallback
    ''' would overwrite that rate.
    ''' </summary>
    Private Function AdditionalChargeAmountOdu_Sideblow() As Decimal
        Dim rate As Decimal = 0

        Dim am As Boolean = False
        Dim fk = GlobalModule.GetBuildRegionKey()
        ' The override is only possible when the build region is China and IsExistHWM is true. In
        ' every other case the method returns AdditionalChargeAmountOutdoorUnit unchanged.
        If fk = GlobalModule.FirstRegionKeys.China Then
            If IsExistHWM() Then
                '''''''''''''''''''''''''
                ' 旁吹き
                ' China ---- BEGIN
                '''''''''''''''''''''''''
                Dim odu = Me.GetSystemOuMaster()
                ' These defaults mean a missing master can never match the side-blow check, so the
                ' method falls back to the standard amount.
                Dim duType = GlobalModule.SystemTypeKeys.None
                Dim oukey = 0
                If Not odu Is Nothing Then
                    duType = CType(odu.DivisionKey, GlobalModule.SystemTypeKeys)
                    oukey = odu.Key
                End If

                If duType = GlobalModule.SystemTypeKeys.Side_blow_VRF Then
                    ' Example: a side-blow master with key 45 returns -1.7 and ignores
                    ' CorrectRefrigerant. Key 48 gives -2.1. Key 49 matches no case, so am stays
                    ' False and the fallback applies.
                    Select Case oukey
                        Case 44 To 46 '04:90HP, 06:120HP
                            rate = -1.7
                            am = True
                        Case 47 To 48 '08:150HP, 10:180HP
                            rate = -2.1
                            am = True
                    End Select
                End If
                ' China ---- END
            End If
        End If

        If Not am Then
            rate = Me.AdditionalChargeAmountOutdoorUnit()
        End If

        Return rate
    End Function

    ''' <summary>室内機冷媒追加充填量(kg)の計算'</summary>
    Private Function AdditionalChargeAmountIndoorUnit(Optional ByVal mini As Boolean = False) As Decimal
        Dim r As Decimal = 0

        ' In mini mode each unit starts from AddChargeRefrigerantMini. An exception value replaces
        ' it when it is non-zero and its pattern key list contains the outdoor master's key. Ex1
        ' is tested before Ex2, so Ex1 wins if both match. With no outdoor master, the base mini
        ' value is always used.
        If mini Then
            Dim oum As FixedOutdoorUnit = GetSystemOuMaster()
            For Each iu As IndoorUnit In Me._indoorUnits
                '明細を取り出す
                If Not iu.Master(0) Is Nothing Then
                    Dim iudf = iu.Master(0)
                    Dim val As Decimal = iudf.AddChargeRefrigerantMini

                    If Not oum Is Nothing Then
                        If iudf.AddChargeRefrigerantEx1 <> 0 AndAlso iudf.AddChargePatternKeyEx1.Contains(oum.Key) Then
                            val = iudf.AddChargeRefrigerantEx1
                        ElseIf iudf.AddChargeRefrigerantEx2 <> 0 AndAlso iudf.AddChargePatternKeyEx2.Contains(oum.Key) Then
                            val = iudf.AddChargeRefrigerantEx2
                        End If
                    End If

                    ' Units whose Master(0) is Nothing add nothing in either mode.
                    r += val

                    iudf = Nothing
                End If
            Next

        Else
            ' In normal mode the per-unit charge is scaled by capacity code. For example, a unit
            ' with AddChargeRefrigerant 0.1 and CapacityCode 4 adds 0.4.
            For Each iu As IndoorUnit In Me._indoorUnits
                '明細を取り出す
                If Not iu.Master(0) Is Nothing Then
                    r += iu.Master(0).AddChargeRefrigerant * iu.Master(0).CapacityCode
                End If
            Next
        End If

        Return r

    End Function

    ''' <summary>
    ''' Sums indoor unit charges for the given pattern from the master data key lists. If no fixed
    ''' indoor unit master has any AddChargeKeys1 entry, it hands off to the table-based methods
    ''' below.
    ''' </summary>
    Private Function AddChargeIndoorUnit_New(ByVal pattern As GlobalModule.AddChargePatternKeys) As Decimal
        Dim r As Decimal = 0D

        'SMMS-u以外は新ロジック対応前のものを使う
        If Not FixedDatas.IndoorUnits.Where(Function(iu) iu.AddChargeKeys1.Any).Any Then
            ' Only SMMS_7, RefrigerantSaving and the SMMS_u and SHRM_A pipe patterns are handed
            ' off. Any other pattern falls through to the key-list loop below.
            Select Case pattern
                Case GlobalModule.AddChargePatternKeys.SMMS_7
                    Return Me.AdditionalChargeAmountIU_SMMS7()
                Case GlobalModule.AddChargePatternKeys.RefrigerantSaving
                    Return Me.AdditionalChargeAmountIU_RefrigerantSave()
                Case GlobalModule.AddChargePatternKeys.SMMS_u,
                     GlobalModule.AddChargePatternKeys.SHRM_A_2pipe,
                     GlobalModule.AddChargePatternKeys.SHRM_A_3pipe
                    Return Me.AdditionalChargeAmountIU_SMMSu()
            End Select
        End If


        For Each iu As IndoorUnit In Me._indoorUnits
            'SMMS_u 都合上、同一冷媒配管の同一室内機の比較の場合はカットする
            If iu.Master(0) Is Nothing Then
                Continue For
            End If

            Dim r32 As Decimal = 0
            ' Lists 1 to 5 are checked in order and the first list containing the pattern decides
            ' the gas value. A unit that matches no list adds 0.
            If iu.Master(0).AddChargeKeys1.Contains(pattern) = True Then
                r32 = iu.Master(0).AddChargeGas1
            ElseIf iu.Master(0).AddChargeKeys2.Contains(pattern) = True Then
                r32 = iu.Master(0).AddChargeGas2
            ElseIf iu.Master(0).AddChargeKeys3.Contains(pattern) = True Then
                r32 = iu.Master(0).AddChargeGas3
            ElseIf iu.Master(0).AddChargeKeys4.Contains(pattern) = True Then
                r32 = iu.Master(0).AddChargeGas4
            ElseIf iu.Master(0).AddChargeKeys5.Contains(pattern) = True Then
                r32 = iu.Master(0).AddChargeGas5
            End If

            If r32 <> 0 Then
                ' Under TF or DDC_TF zoning control, units with the temperature-fix special action
                ' add 0 even when a key list matched.
                If Me.ZoningTemperatureControl = GlobalModule.ZoningTempControls.TF OrElse
               Me.ZoningTemperatureControl = GlobalModule.ZoningTempControls.DDC_TF Then

                    If Not iu.Master(0) Is Nothing AndAlso
                   iu.Master(0).SpecialActionKey = SpcialAction.TempratureFix Then
                        '温度固定は追加冷媒を0にする
                        r32 = 0
                    End If
                End If
                r += r32
            End If
        Next

        Return r

    End Function

    ''' <summary>
    ''' Adds a table value for each unit that has a MasterDivision. Fresh-air and outer-air
    ''' simultaneous-series units use exact capacity codes, and all other units use ranges.
    ''' </summary>
    Private Function AdditionalChargeAmountIU_SMMS7() As Decimal
        Dim r As Decimal = 0

        For Each iu As IndoorUnit In Me._indoorUnits
            'master
            If Not iu.MasterDivision Is Nothing Then

                Dim rt As Decimal = 0
                If iu.MasterDivision.TypeEnum = GlobalModule.SystemTypeKeys.Simultaneous_series_AllFreshAir OrElse
               iu.MasterDivision.TypeEnum = GlobalModule.SystemTypeKeys.Simultaneous_series_OuterAir Then
                    ''''''''''''''''''''''''
                    '全外・同時系
                    Select Case iu.Master(0).CapacityCode
                        Case 8 '全熱1台
                            rt = 1.4
                        Case 10 '全熱2台
                            rt = 1.8
                        Case 16 '全熱4台
                            rt = 2.9
                        Case 18 '全熱5台
                            rt = 3.2
                        Case 20 '全熱6台
                            rt = 3.6
                        Case 32 '全熱8台
                            rt = 5.8
                        Case 36 '全熱9台
                            rt = 6.5
                        Case 40 '全熱10台
                            rt = 7.2
                        Case 48 '全熱12台
                            rt = 8.6
                        Case 54 '全熱13台
                            rt = 9.7
                        Case 60 '全熱14台
                            rt = 10.8
                    End Select
                Else
                    ''''''''''''''''''''''''
                    '全外・同時系以外
                    Select Case iu.Master(0).CapacityCode
                        Case 0.6D To 1.4D
                            rt = 0.2
                        Case 1.7D To 3.2D
                            rt = 0.4
                        Case 4 To 6
                            rt = 0.6
                        Case 8 To 10
                            rt = 1
                        Case 16 To 20
                            rt = 2
                    End Select
                End If


                r += rt
            End If

        Next

        Return r

    End Function

    ''' <summary>
    ''' Same range table as the SMMS-7 method but without the 16 to 20 band. Fresh-air and outer-air
    ''' simultaneous-series units add 0 here, while the SMMS-7 method uses a table for them.
    ''' </summary>
    Private Function AdditionalChargeAmountIU_RefrigerantSave() As Decimal
        Dim r As Decimal = 0

        For Each iu As IndoorUnit In Me._indoorUnits
            'master
            If Not iu.MasterDivision Is Nothing Then

                Dim rt As Decimal = 0
                If Not iu.MasterDivision.TypeEnum = GlobalModule.SystemTypeKeys.Simultaneous_series_AllFreshAir AndAlso
               Not iu.MasterDivision.TypeEnum = GlobalModule.SystemTypeKeys.Simultaneous_series_OuterAir Then
                    ''''''''''''''''''''''''
                    '全外・同時系以外
                    Select Case iu.Master(0).CapacityCode
                        Case 0.6D To 1.4D
                            rt = 0.2
                        Case 1.7D To 3.2D
                            rt = 0.4
                        Case 4 To 6
                            rt = 0.6
                        Case 8 To 10
                            rt = 1
                    End Select
                End If

                r += rt
            End If

        Next

        Return r

    End Function
    ''' <summary>
    ''' Two separate paths. When ApplyUTypeAFA_NewLogic is set, the result comes only from the
    ''' control board count and the indoor units are not read. Otherwise it is a per-unit table sum.
    ''' </summary>
    Private Function AdditionalChargeAmountIU_SMMSu() As Decimal
        Dim oua As Decimal

        If Me.ApplyUTypeAFA_NewLogic Then
            ' Charges 0.3 kg for each board beyond four, with a floor of 0. For example, 6 boards
            ' gives 0.3 × 2 = 0.6, and 3 boards gives max(-0.3, 0) = 0.
            oua = Math.Max(0.3D * (Me.ControlBoardCount(False) - 4), 0D)
            Return oua
            '
            '1． 全外気制御基盤以外を設置時： 0.3kg
            '2． 全外気制御基盤の台数 が ４台以下： 変更なし
            '3． 全外気制御基盤の台数 が  ５台以上： 0.3kg × （台数－４台） を加算
            '4． BZ台（標準適用の全熱制御基盤）： 0.3kg
        End If

        '全外以外を設置マークがない場合は計算式対象外
        '2011/08/11 SMMS-u 室内機計算追加
        Dim r As Decimal = 0

        For Each iu As IndoorUnit In Me._indoorUnits
            ' Smart cassette units are priced by capacity rank alone and skip every table below.
            ' Rank 12 adds 0.2 and rank 14 adds 0.6.
            If iu.IsSmartCassete4way Then
                ''''''''''''''''''''''''''''
                '2011/4/28 追加
                '新4way(スマートキャセッテ)のCRとCHについてはそれぞれ0.2、0.6加算
                ''''''''''''''''''''''''''''
                If iu.Master(0).CapacityRank <= 12 Then
                    r += 0.2
                Else
                    r += 0.6
                End If
                Continue For

            End If

            'master
            If Not iu.MasterDivision Is Nothing Then
                Dim rt As Decimal = 0

                If iu.MasterDivision.TypeEnum = GlobalModule.SystemTypeKeys.Cassette_4way Then
                    'KRC
                    Select Case iu.Master(0).CapacityRank
                        Case 24, 48
                            r += 0.2
                            Continue For
                    End Select
                End If

                If iu.MasterDivision.TypeEnum = GlobalModule.SystemTypeKeys.Simultaneous_series_AllFreshAir OrElse
            iu.MasterDivision.TypeEnum = GlobalModule.SystemTypeKeys.Simultaneous_series_OuterAir Then
                    ''''''''''''''''''''''''
                    '全外・同時系
                    Select Case iu.Master(0).CapacityCode
                        Case 2 '全熱0.5台
                            rt = 0.4
                        Case 2.5D, 3 '全熱0.8台
                            rt = 0.5
                        Case 4 '全熱1台
                            rt = 0.7
                        Case 5 '全熱1.3台
                            rt = 0.9
                        Case 6 '全熱1.5台
                            rt = 1.1
                        Case 8 '全熱2台
                            rt = 1.4
                        Case 10 '全熱3台
                            rt = 1.8
                        Case 12 '全熱3台
                            rt = 2.2
                        Case 14 '全熱3.5台
                            rt = 2.5
                        Case 16 '全熱4台
                            rt = 2.9
                        Case 18 '全熱4.6台
                            rt = 3.2
                        Case 20 '全熱5台
                            rt = 3.6
                        Case 22 '全熱4台
                            rt = 4
                        Case 24 '全熱6台
                            rt = 4.3
                        Case 26 '全熱7台
                            rt = 4.7
                        Case 28 '全熱7台
                            rt = 5
                        Case 30 '全熱7台
                            rt = 5.4
                        Case 32 '全熱8.2台
                            rt = 5.8
                        Case 34 '全熱8.5台
                            rt = 6.1
                        Case 36 '全熱9台
                            rt = 6.5
                        Case 38 '全熱10台
                            rt = 6.8
                        Case 40 '全熱10台
                            rt = 7.2
                        Case 42 '全熱10台
                            rt = 7.6
                        Case 44 '全熱11台
                            rt = 7.9
                        Case 46 '全熱11台
                            rt = 8.3
                        Case 48 '全熱12台
                            rt = 8.6
                        Case 50 '全熱14台
                            rt = 9
                        Case 52 '全熱13台
                            rt = 9.4
                        Case 54 '全熱13台
                            rt = 9.7
                        Case 56 '全熱13台
                            rt = 10.1
                        Case 58 '全熱13台
                            rt = 10.4
                        Case 60 '全熱14台
                            rt = 10.8
                    End Select
                Else
                    ''============================================================================
                    '全外気以外
                    ''============================================================================
                    Select Case iu.Master(0).CapacityCode '全熱1.5台のデータはfix
                        ' This range table is wider than the SMMS-7 one, covering up to 1.5 and up
                        ' to 3.6. Its 16 to 20 band adds 1.4 instead of 2.
                        Case 0.6D To 1.5D '全熱1.5台
                            rt = 0.2
                        Case 1.7D To 3.6D '全熱4.5台
                            rt = 0.4
                        Case 4 To 6 '全熱6台
                            rt = 0.6
                        Case 8 To 10 '全熱9台
                            rt = 1
                        Case 16 To 20 '全熱14台
                            rt = 1.4
                    End Select
                End If


                r += rt
            End If
        Next

        Return r

    End Function

    ' SMMS-uΣ≦22、SHRM-A～が該当
    ' Table4 全外気処理ユニット 設置時冷媒量(kg) r32rechargetable
    Private Function AdditionalChargeAmount_SMMS_u_Table4() As Decimal
        ' Returns a negative correction that grows as the cooling capacity ratio falls. A ratio of
        ' 95 percent or more gives 0.
        Dim rt As Decimal = 0

        ' The cooling capacity ratio is converted to a percentage. For example, a ratio of 0.85
        ' becomes rs = 85.
        Dim rs As Decimal = CType(Me.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) * 100, Decimal)
        Dim wk As Boolean = True ' True
        ' Select Case True runs the first Case whose condition is True. For example, rs = 85 falls
        ' in the 80 to 90 band and gives -1. Anything below 60 gives -2.5.
        Select Case wk
            Case rs < 60
                rt = -2.5
            Case (rs >= 60) AndAlso (rs < 70)
                rt = -2
            Case (rs >= 70) AndAlso (rs < 80)
                rt = -1.5
            Case (rs >= 80) AndAlso (rs < 90)
                rt = -1
            Case (rs >= 90) AndAlso (rs < 95)
                rt = -0.5
        End Select

        Return rt
    End Function
    ' SHRM-u~
    Private Function AdditionalChargeAmount_SHRM_u_Table4(Optional isEuro As Boolean = False) As Decimal
        Dim rt As Decimal = 0

        Dim rs As Decimal = CType(Me.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) * 100, Decimal)
        If isEuro Then
            Dim wk As Boolean = True ' True
            ' Euro values, for example rs = 72 gives -2.5.
            Select Case wk
                Case (rs >= 50) AndAlso (rs < 60)
                    rt = -4.5
                Case (rs >= 60) AndAlso (rs < 70)
                    rt = -3.5
                Case (rs >= 70) AndAlso (rs < 80)
                    rt = -2.5
                Case (rs >= 80) AndAlso (rs < 90)
                    rt = -1.5
                Case (rs >= 90) AndAlso (rs < 95)
                    rt = -0.5
            End Select
        Else
            Dim wk As Boolean = True ' True
            ' Non-Euro values are larger for each band, for example rs = 72 gives -5.51.
            Select Case wk
                Case (rs >= 50) AndAlso (rs < 60)
                    rt = -9.92
                Case (rs >= 60) AndAlso (rs < 70)
                    rt = -7.72
                Case (rs >= 70) AndAlso (rs < 80)
                    rt = -5.51
                Case (rs >= 80) AndAlso (rs < 90)
                    rt = -3.31
                Case (rs >= 90) AndAlso (rs < 95)
                    rt = -1.1
            End Select
        End If

        Return rt
    End Function

    ''' <summary>
    ''' Applies a correction only from 80 to 95 percent. Below 80 no Case matches, so the result is
    ''' 0, and 95 or more explicitly gives 0.
    ''' </summary>
    Private Function AdditionalChargeAmount_SMMS_Flexi_Table3() As Decimal
        Dim rt As Decimal = 0

        Dim rs As Decimal = CType(Me.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) * 100, Decimal)

        Dim wk As Boolean = True ' True
        Select Case wk
            Case (rs >= 80) AndAlso (rs < 90)
                rt = -1
            Case (rs >= 90) AndAlso (rs < 95)
                rt = -0.5
            Case rs >= 95
                rt = 0
        End Select
        Return rt
    End Function

    ''' <summary>
    ''' A single threshold: any ratio below 95 percent, however low, gives -0.5, and anything else
    ''' gives 0.
    ''' </summary>
    Private Function AddCharge_SM_uR32JP_Table4() As Decimal
        Dim rt As Decimal = 0

        If CType(Me.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) * 100, Decimal) < 95 Then
            rt = -0.5
        End If
        Return rt
    End Function

    ''' <summary>
    ''' Corrections apply from 80 to 95 percent, for example rs = 92 gives -0.2. Below 80, and at
    ''' 130 or more, no Case matches, so the result stays 0.
    ''' </summary>
    Private Function AddCharge_SMminiR32_Table4() As Decimal
        Dim rt As Decimal = 0

        Dim rs As Decimal = CType(Me.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) * 100, Decimal)

        Dim wk As Boolean = True ' True
        Select Case wk
            Case (rs >= 80) AndAlso (rs < 90)
                rt = -0.4
            Case (rs >= 90) AndAlso (rs < 95)
                rt = -0.2
            Case (rs >= 95) AndAlso (rs < 130)
                rt = 0
        End Select
        Return rt
    End Function

End Class
