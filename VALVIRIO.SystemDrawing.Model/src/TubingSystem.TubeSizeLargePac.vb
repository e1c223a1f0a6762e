' Sizes the gas, liquid and discharge pipes of a tubing system's tubes, either from fixed piping
' tables chosen by a piping-table key or by weighing horsepower-based against kW-based sizing.
' SetVerticalTubeSize is the public entry point: with kW support on, PipingFactor decides whether
' SetVerticalTubeSizeHP or SetVerticalTubeSizeKW is tried first, whether the other serves as a
' fallback, and whether (for MoreThin) the two results are merged by taking the smaller size. A
' renewal condition, built from the system division, the renewal mode and the main-tube flag,
' changes which result counts as usable. SetTubeSizeLargePAC looks sizes up in the main-pipe,
' outdoor-connection or between-outdoor-unit tables, and chkTmpisDefault tests a candidate size
' against a tube's standard sizes and the main tube.
Partial Public Class TubingSystem
	Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "システムから取得するプロパティ"
#End Region
    ''' <summary>
    ''' 全てのフラグ（状態）を使用して目標サイズと判断する
    ''' </summary>
    ''' <param name="tempSize">検討するサイズ</param>
    ''' <param name="tb">検討用の配管</param>
    ''' <returns></returns>
    Private Function chkTmpisDefault(ByVal tempSize As Tube.PipeSize, ByVal tb As Tube) As Boolean
        ' Returns True only when gas, liquid and (for 3-way tubes) discharge each pass. A
        ' candidate equal to the standard size passes. A smaller one passes only if a main tube
        ' exists and the candidate equals that tube's base size. A larger one always fails. For
        ' example, with standard gas 15.88, candidate 12.7 and main gas 12.7, gas passes; with no
        ' main tube it fails.
        Dim res = False

        Dim flgG = False
        Dim flgL = False
        ' flgD starts True for any tube that is not 3-way, so the discharge check below is skipped
        ' and discharge cannot block the result for those tubes.
        Dim flgD = False

        ''D管 Default優先
        flgD = (tb.Type <> GlobalModule.TubeTypes._3Way)

        ' main is read only when hasMain is True, so a missing MainTube leaves any
        ' smaller-than-standard flag False.
        Dim hasMain As Boolean = (MainTube IsNot Nothing)
        Dim main As Tube = Nothing
        If hasMain Then
            main = MainTube
        End If

        ''G管
        If tempSize.Gaz = tb.StandardGasPipeSize Then    'Default優先
            flgG = True
        ElseIf tempSize.Gaz < tb.StandardGasPipeSize Then    'Defaultより小さい場合は、主管がある場合は主管と同じであること
            If hasMain Then
                flgG = (tempSize.Gaz = main.BasePipes.Gaz)
            End If
        End If

        ''L管
        If tempSize.Liquid = tb.StandardLiquidPipeSise Then    'Default優先
            flgL = True
        ElseIf tempSize.Liquid < tb.StandardLiquidPipeSise Then    'Defaultより小さい場合は、主管がある場合は主管と同じであること
            If hasMain Then
                flgL = (tempSize.Liquid = main.BasePipes.Liquid)
            End If
        End If

        ''D管
        If flgD Then
        ElseIf tempSize.Discharge = tb.StandardDisPipeSize Then    'Default優先
            flgD = True
        ElseIf tempSize.Discharge < tb.StandardDisPipeSize Then    'Defaultより小さい場合は、主管がある場合は主管と同じであること
            If hasMain Then
                flgD = (tempSize.Discharge = main.BasePipes.Discharge)
            End If
        End If

        If flgG Then
            If flgL Then
                If flgD Then
                    res = True
                End If
            End If
        End If

        Return res

    End Function

    ''' <summary>
    ''' Gas and liquid are cleared first, so a tube with no input or output item, or matching no
    ''' table row, ends with both at 0; discharge is left as it was. The three lookups run in order,
    ''' and the first that sets a size ends the method.
    ''' </summary>
    Private Sub SetTubeSizeLargePAC(ByVal tb As Tube)
        tb.BasePipes.Gaz = 0
        tb.BasePipes.Liquid = 0

        If tb.InItems.Count = 0 Then Exit Sub
        If tb.OutItems.Count = 0 Then Exit Sub

        ' A non-zero key on the outdoor unit overrides the system division's key; when neither
        ' supplies a key, 0 is used.
        Dim epi As Integer = 0  'PipingTable検索キー
        If _systemDivision IsNot Nothing Then
            epi = _systemDivision.PipingTableKey
        End If
        If _largePACDetail.OutdoorUnit.PipingTableKey <> 0 Then
            epi = _largePACDetail.OutdoorUnit.PipingTableKey
        End If

        ''主管
        If tb.IsMainTube Then
            ' Takes the first row, in the table's enumeration order, whose CapacityHP is strictly
            ' above the large PAC's capacity and whose RefrigerantSaveLength is either 0 (accepted
            ' whatever the length) or at least the tube length. If no row qualifies, the main tube
            ' falls through to the lookups below.
            For Each p In FixedDatas.Piping_Mainpipe.Values.Where(Function(i) i.PipingTableKey = epi)
                Dim ptr = False
				If p.CapacityHP > _largePACDetail.CapacityHP Then
                    If p.RefrigerantSaveLength = 0 Then
                        ptr = True
                    ElseIf tb.Length <= p.RefrigerantSaveLength Then
                        ptr = True
                    End If
                End If
                If ptr Then
                    tb.BasePipes.Gaz = p.GasPipesize
                    tb.BasePipes.Liquid = p.Liquidsize
                    Exit Sub
                End If
            Next
        End If

        ''大型PACとの連結管
        Dim outdoor = TryCast(tb.InItems(0), OutdoorUnit)
        ' Applies when the tube's first input item is an outdoor unit with a master. The master's
        ' CapacityCode must be strictly below CapacityHP, so a row equal to the capacity is
        ' skipped.
        If outdoor IsNot Nothing Then
            If outdoor.Master IsNot Nothing Then
                Dim masterCpc = outdoor.Master.CapacityCode

                For Each p In FixedDatas.Piping_OutdoorunitConnects.Values.Where(Function(i) i.PipingTableKey = epi)
                    If p.CapacityHP > masterCpc Then
                        tb.BasePipes.Gaz = p.GasPipesize
                        tb.BasePipes.Liquid = p.Liquidsize
                        Exit Sub
                    End If
                Next
            End If
        End If

        ''室外機間連絡管
        Dim inBranch = TryCast(tb.InItems(0), Branch)
        If inBranch IsNot Nothing Then
            ' For a branch-fed tube, the cooling horsepower of the outdoor units connected above
            ' the branch selects the first row with a larger CapacityHP. For example, a total of
            ' 20 skips a row of 20 and can take one of 24.
            Dim thisAbove As Decimal = _connection.GetTopConnectedOutdoorUnitsCapacity(inBranch, GlobalModule.CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing)
            For Each p In FixedDatas.Piping_BetweenOutdoorunits.Values.Where(Function(i) i.PipingTableKey = epi)
                If p.CapacityHP > thisAbove Then
                    tb.BasePipes.Gaz = p.GasPipesize
                    tb.BasePipes.Liquid = p.Liquidsize
                    Exit For
                End If
            Next
            ' A branch-fed tube always stops here, whether or not a row was found, and keeps 0
            ' sizes when no row is larger.
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' 垂直管のサイズを設定する
    ''' </summary>
    ''' <param name="tb">設定する対象</param>
    ''' <remarks></remarks>
    Public Sub SetVerticalTubeSize(ByVal tb As Tube)

        '判定基準となるサイズ
        Dim baseSize As New Tube.PipeSize

        If _kWSupport Then
            baseSize = New Tube.PipeSize

            Dim SetSize As Boolean = False
            Select Case Me.PipingFactor
                Case GlobalModule.PipingFactors.HP
                    ' The flag is set True before the HP call; under the renewal condition, the HP
                    ' result is kept only when the flag is False after that call.
                    tb.IsSelectedByKW = True

                    SetVerticalTubeSizeHP(tb)

                    ''空調設計時配管条件を採用する場合
                    If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse (_systemDivision(_jpmini_RenewalType) AndAlso tb.IsMainTube)) Then
                        If tb.StandardGasPipeSize <> 0 AndAlso tb.StandardLiquidPipeSise <> 0 AndAlso tb.IsSelectedByKW = False Then
                            SetSize = True
                        End If
                    Else
                        ' Outside the renewal condition, the HP result is kept when gas and liquid
                        ' are non-zero, and for a 3-way tube discharge as well.
                        If tb.BasePipes.Gaz <> 0 AndAlso tb.BasePipes.Liquid <> 0 Then
                            If tb.Type = GlobalModule.TubeTypes._3Way Then
                                If tb.BasePipes.Discharge <> 0 Then SetSize = True
                            Else
                                SetSize = True
                            End If
                        End If
                    End If

                    ' In the kW fallback, only non-zero kW sizes overwrite the HP ones, a
                    ' non-3-way tube gets discharge 0, and the tube is marked as kW-selected.
                    If Not SetSize Then
                        SetVerticalTubeSizeKW(tb, baseSize)
                        If baseSize.Gaz <> 0 Then tb.BasePipes.Gaz = baseSize.Gaz
                        If baseSize.Liquid <> 0 Then tb.BasePipes.Liquid = baseSize.Liquid
                        If tb.Type = GlobalModule.TubeTypes._3Way Then
                            If baseSize.Discharge <> 0 Then tb.BasePipes.Discharge = baseSize.Discharge
                        Else
                            tb.BasePipes.Discharge = 0
                        End If
                        tb.IsSelectedByKW = True
                        Return
                    End If

                Case GlobalModule.PipingFactors.CoolKW

                    ' kW is tried first. Its result is applied only when complete, or, under the
                    ' renewal condition, when the standard gas and liquid sizes are non-zero and
                    ' IsSelectedByKW is True after the kW call.
                    tb.IsSelectedByKW = False
                    SetVerticalTubeSizeKW(tb, baseSize)
                    ''空調設計時配管条件を採用する場合
                    If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse (_systemDivision(_jpmini_RenewalType) AndAlso tb.IsMainTube)) Then
                        If tb.StandardGasPipeSize <> 0 AndAlso tb.StandardLiquidPipeSise <> 0 AndAlso tb.IsSelectedByKW = True Then
                            SetSize = True
                        End If
                    Else
                        If baseSize.Gaz <> 0 AndAlso baseSize.Liquid <> 0 Then
                            If tb.Type = GlobalModule.TubeTypes._3Way Then
                                If baseSize.Discharge <> 0 Then SetSize = True
                            Else
                                SetSize = True
                            End If
                        End If
                    End If

                    If SetSize Then
                        If baseSize.Gaz <> 0 Then tb.BasePipes.Gaz = baseSize.Gaz
                        If baseSize.Liquid <> 0 Then tb.BasePipes.Liquid = baseSize.Liquid
                        If tb.Type = GlobalModule.TubeTypes._3Way Then
                            If baseSize.Discharge <> 0 Then tb.BasePipes.Discharge = baseSize.Discharge
                        Else
                            tb.BasePipes.Discharge = 0
                        End If
                        tb.IsSelectedByKW = True
                        Return
                    End If

                    ' Reached only when the kW result was not applied, so the HP sizing decides
                    ' the tube.
                    SetVerticalTubeSizeHP(tb)

                Case GlobalModule.PipingFactors.MoreThin
                    '2012/6  能力大きいモノへの接続管『小さい方に小さい方』
                    tb.IsSelectedByKW = False
                    ' SetSize is worked out as for CoolKW, but it is applied directly only under
                    ' the renewal condition.
                    SetVerticalTubeSizeKW(tb, baseSize)

                    ''空調設計時配管条件を採用する場合
                    If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse (_systemDivision(_jpmini_RenewalType) AndAlso tb.IsMainTube)) Then
                        If tb.StandardGasPipeSize <> 0 AndAlso tb.StandardLiquidPipeSise <> 0 AndAlso tb.IsSelectedByKW = True Then
                            SetSize = True
                        End If
                    Else

                        If baseSize.Gaz <> 0 AndAlso baseSize.Liquid <> 0 Then
                            If tb.Type = GlobalModule.TubeTypes._3Way Then
                                If baseSize.Discharge <> 0 Then SetSize = True
                            Else
                                SetSize = True
                            End If
                        End If
                    End If

                    ' Under the renewal condition, MoreThin acts like CoolKW with an HP fallback
                    ' and returns without any merging.
                    If _systemDivision IsNot Nothing Then
                        If _systemDivision.IsRenewal OrElse _renewalMode OrElse (_systemDivision(_jpmini_RenewalType) AndAlso tb.IsMainTube) Then
                            If SetSize Then
                                If baseSize.Gaz <> 0 Then tb.BasePipes.Gaz = baseSize.Gaz
                                If baseSize.Liquid <> 0 Then tb.BasePipes.Liquid = baseSize.Liquid
                                If tb.Type = GlobalModule.TubeTypes._3Way Then
                                    If baseSize.Discharge <> 0 Then tb.BasePipes.Discharge = baseSize.Discharge
                                Else
                                    tb.BasePipes.Discharge = 0
                                End If
                                tb.IsSelectedByKW = True
                                Return
                            Else
                                SetVerticalTubeSizeHP(tb)
                                Return
                            End If
                        End If
                    End If
                    ' The standard sizes and the balance pipe size are saved before the HP call.
                    ' Afterwards each is reset to the smaller of its before and after values, so
                    ' the HP call can lower them but never raise them.
                    Dim defG As Decimal = tb.StandardGasPipeSize
                    Dim defL As Decimal = tb.StandardLiquidPipeSise
                    Dim defS As Decimal = Me.BalancePipeSize

                    SetVerticalTubeSizeHP(tb)

                    ' With an incomplete kW result, the HP sizes stand unchanged, and so do any
                    ' standard or balance sizes the HP call raised.
                    If Not SetSize Then
                        Exit Sub
                    End If

                    ' Each size becomes the smaller of the HP and kW results, e.g. HP gas 22.22
                    ' and kW gas 19.05 give 19.05. For a non-3-way tube a zero kW discharge size
                    ' gives 0.
                    ' A size HP could not give (zero) takes the kW size.
                    tb.BasePipes.Gaz = If(tb.BasePipes.Gaz = 0, baseSize.Gaz, Math.Min(tb.BasePipes.Gaz, baseSize.Gaz))
                    tb.BasePipes.Liquid = If(tb.BasePipes.Liquid = 0, baseSize.Liquid, Math.Min(tb.BasePipes.Liquid, baseSize.Liquid))
                    tb.BasePipes.Discharge = If(tb.Type = GlobalModule.TubeTypes._3Way AndAlso tb.BasePipes.Discharge = 0, baseSize.Discharge, Math.Min(tb.BasePipes.Discharge, baseSize.Discharge))

                    tb.StandardGasPipeSize = Math.Min(tb.StandardGasPipeSize, defG)
                    tb.StandardLiquidPipeSise = Math.Min(tb.StandardLiquidPipeSise, defL)
                    Me.BalancePipeSize = Math.Min(Me.BalancePipeSize, defS)
            End Select
        Else
            ' Without kW support there is no merging and no kW flag handling; the HP sizing alone
            ' sets the tube.
            SetVerticalTubeSizeHP(tb)
        End If
    End Sub

End Class
