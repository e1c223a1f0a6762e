' Computes a refrigerant mass in kg for a TubingSystem, using one of three formulas chosen by an
' R454B_CalcType. Every formula reads its coefficients through FixedDefaultValue.GetValue and uses
' two shared terms. The first is Calc_mREL_IU_FSSV, built from indoor-unit volumes and
' shutoff-valve values. The second is a pipe term, built by walking the tubes below each shutoff
' valve and looking up cross areas in FixedDatas.Piping_Diameters. The tr1 not 120 formula starts
' from the tr1 = 120 result and repeats Calc_Amin until the Amin value stops changing. All members
' are Shared and keep no state between calls.
Imports VALVIRIO.SystemDrawing.GlobalModule

Public Class CalcR454Refrigerant

    ''' <summary>Mass of Refrigerant (kg)</summary>
    Public Shared Function Calc_mREL(ts As TubingSystem, Optional calcType As R454B_CalcType = GlobalModule.R454B_CalcType.none) As Decimal

        Dim result As Decimal = 0

        ' Passing none, or omitting the argument, defers to ts.R454BCalcType. If that is also none
        ' or any value the Select does not handle, result stays 0 and 0 is returned.
        If calcType = GlobalModule.R454B_CalcType.none Then
            calcType = ts.R454BCalcType
        End If

        Select Case calcType
            Case GlobalModule.R454B_CalcType.ASHRE150_tr1_120
                ' Calc_mREL15_tr120 declares no return type, so its sum comes back as Object and
                ' is converted to Decimal here.
                result = CType(Calc_mREL15_tr120(ts), Decimal)
            Case GlobalModule.R454B_CalcType.ASHRE150_tr1_not120
                result = Calc_mREL15_trXX(ts)
            Case GlobalModule.R454B_CalcType.ASHRE152
                result = Calc_mREL152(ts)
        End Select

        ' Rounds away from zero to 4 places, so 1.23455 becomes 1.2346 rather than the banker's
        ' 1.2346/1.2345 choice.
        Return Math.Round(result, 4, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>Calculate Mass of Refrigerant where tr1 = 120 (ASHRE-s150)</summary>
    Public Shared Function Calc_mREL15_tr120(ts As TubingSystem)

        ' The result is Area_eh plus heat_loss_ms times heating_capacity_qh, plus the unit/valve
        ' mass and the pipe mass of ts.
        Dim Area_eh As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.Area_eh) '(m2/kW)
        Dim heat_loss_ms As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.heat_loss_ms) '(W/m2)
        Dim heating_capacity_qh As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.heating_capacity_qh) '(kW)

        Dim AreaQh As Decimal = heat_loss_ms * heating_capacity_qh

        Dim mREL_IU_FSSV As Decimal = Calc_mREL_IU_FSSV(ts)
        Dim mREL_Pipe As Decimal = Calc_mREL_Pipe(ts)

        Dim mREL_other As Decimal = mREL_IU_FSSV + mREL_Pipe

        Return Area_eh + AreaQh + mREL_other

    End Function

    ''' <summary>Calculate Mass of Refrigerant where tr1 != 120 (ASHRE-s150)</summary>
    Public Shared Function Calc_mREL15_trXX(ts As TubingSystem) As Decimal

        Dim result As Decimal = 0

        ' Seeds the search with the tr1 = 120 mass turned into an Amin value.
        Dim Area_eh_536_8 As Decimal = Calc_mREL15_tr120(ts)
        Dim Amin_eh_536_8 = Calc_Amin(Area_eh_536_8)

        Dim dyampingFactor_f_536_9_m4 As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.居住域最小相当床面積係数)
        Dim laminarFlowFactor_FL_536_10_b2 As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.冷媒循環量に乗じる係数)
        Dim coef As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.coef)
        Dim heatingCapacity As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.heating_capacity_qh)

        ' The inner term is f × Amin × FL × coef / qh. A zero heating_capacity_qh makes this
        ' Decimal division throw DivideByZeroException.
        Dim NumeratorInner As Decimal = dyampingFactor_f_536_9_m4 * Amin_eh_536_8 * laminarFlowFactor_FL_536_10_b2 * coef
        Dim DenominatorInner As Decimal = heatingCapacity

        Dim 第1項CountInner As Decimal = NumeratorInner / DenominatorInner

        ' heat_loss_ms is read again here and used as the coefficient bx, giving 第1項 = (inner +
        ' bx) × qh.
        Dim 係数bx As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.heat_loss_ms)
        Dim 第1項 As Decimal = (第1項CountInner + 係数bx) * heatingCapacity


        ' 第2項 and 第3項 do not depend on Amin, so their sum 第2項第3項 is computed once and reused
        ' unchanged in every loop pass.
        Dim 第2項 As Decimal = 係数bx * heatingCapacity

        Dim mREL_IU_FSSV As Decimal = Calc_mREL_IU_FSSV(ts)
        Dim mREL_Pipe As Decimal = Calc_mREL_Pipe(ts)
        Dim 第3項 As Decimal = mREL_IU_FSSV + mREL_Pipe
        Dim 第2項第3項 As Decimal = 第2項 + 第3項

        Dim mREL_536_9 As Decimal = 第1項 + 第2項第3項 '(kg)
        Dim Amin_mREL_536_9 As Decimal = 0

        Dim temp As Decimal = 0

        temp = mREL_536_9

        Dim i As Integer = 0

        ' Fixed-point search: each pass computes Amin from the current mass, then rebuilds the
        ' mass from that Amin. It stops once the Amin of the new mass equals the Amin used to
        ' build it. After 100 passes without that, a message box is shown and the last
        ' estimate is returned.
        Do
            Amin_mREL_536_9 = Calc_Amin(temp)

            ' Recomputes 第1項 with the new Amin and adds the constant 第2項第3項, so each pass has the
            ' same shape as the starting mREL_536_9.
            temp = (dyampingFactor_f_536_9_m4 * Amin_mREL_536_9 * laminarFlowFactor_FL_536_10_b2 * coef / heatingCapacity + 係数bx) * heatingCapacity + 第2項第3項

            Dim Amin_mREL_536_9_temp As Decimal = Calc_Amin(temp)

            ' Exact Decimal equality can succeed because Calc_Amin rounds to 4 places. Mass
            ' changes too small to move the rounded Amin therefore end the loop.
            If Amin_mREL_536_9_temp = Amin_mREL_536_9 Then
                result = temp
                Exit Do
            Else
                Amin_mREL_536_9 = Amin_mREL_536_9_temp
            End If

            i += 1
            If i = 100 Then
                ' Shows a modal message box from inside the calculation, then falls through to
                ' return the unconverged estimate.
                MsgBox("Amin逆算失敗")
                result = temp
                Exit Do
            End If
        Loop


        Return result
    End Function

    ''' <summary>Calculate Mass of Refrigerant (ASHRE-s152)</summary>
    Public Shared Function Calc_mREL152(ts As TubingSystem) As Decimal
        ' Eight fixed values are read. Kl, Kr, Kz and kA–kD weight the pipe areas, and k1 feeds
        ' the fixed addition below.
        Dim Kl As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.カールリング長さ) '(m)
        Dim Kr As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.カール中径) '(m)
        Dim Kz As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.カールの隙間間隔) '(m)
        Dim kA As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.冷媒流通断面) '(m2)
        Dim kB As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.冷媒流通断面周長_R407C) '(m)
        Dim kC As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.冷媒流通断面周長_R410A) '(m)
        Dim kD As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.冷媒流通断面周長_R453a) '(m)
        Dim k1 As Decimal = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.heat_loss_ms)

        ' With isASHRE_152 True, the unit/valve volumes are summed without the 位置係数 factor.
        Dim mRE As Decimal = Calc_mREL_IU_FSSV(ts, True)

        ' Three candidate masses start as mRE scaled by kB, kC and kD. Pipe terms are added to
        ' each, and the largest candidate wins.
        Dim mReL_FLAR_R407C As Decimal = mRE * kB
        Dim mReL_FLAR_R410A As Decimal = mRE * kC
        Dim mReL_FLAR_R453a As Decimal = mRE * kD

        Dim mReL_FLAR As Decimal = 0
        Dim tempmReL_FLAR_R407C As Decimal = 0
        Dim tempmReL_FLAR_R410A As Decimal = 0
        Dim tempmReL_FLAR_R453a As Decimal = 0

        For Each shutovalve In ts.ShutoffValves
            Dim shutENDs = New List(Of Tube)
            ' GetBottomConnectedTubes fills shutENDs with the tubes it finds for this valve. Each
            ' tube found contributes once per valve that reaches it.
            ts.Connection.GetBottomConnectedTubes(shutovalve, shutENDs, Nothing)

            For Each shutENDTube As Tube In shutENDs
                Dim liquidDiameter = shutENDTube.BasePipes.Liquid
                Dim gasDiameter = shutENDTube.BasePipes.Gaz

                ' The length is rounded to 2 places, converted from feet to the base unit, and
                ' rounded to 2 places again.
                Dim tubeLen = ConvertValue.UnitToBaseUnit(FirstRegionKeys.Global, PhysicalUnit.feet, Math.Round(shutENDTube.Length, 2, MidpointRounding.AwayFromZero))
                tubeLen = Math.Round(tubeLen, 2, MidpointRounding.AwayFromZero)
                Dim face_R407C = CType(0, Decimal)
                ' Takes the first Piping_Diameters entry whose Diameter equals the liquid size.
                ' With no match the lookup yields Nothing, the area stays 0, and that side adds no
                ' mass.
                Dim gc As FixedPiping_Diameter = FixedDatas.Piping_Diameters.Where(Function(dm) dm.Value.Diameter = liquidDiameter).FirstOrDefault.Value
                If gc IsNot Nothing Then
                    face_R407C = gc.CrossArea
                End If

                Dim face_R410A_R453a = CType(0, Decimal)
                Dim gc2 As FixedPiping_Diameter = FixedDatas.Piping_Diameters.Where(Function(dm) dm.Value.Diameter = gasDiameter).FirstOrDefault.Value
                If gc2 IsNot Nothing Then
                    face_R410A_R453a = gc2.CrossArea
                End If

                ' Each candidate adds liquid area × length × one factor plus gas area × length ×
                ' another factor. The factor pair differs per candidate.
                tempmReL_FLAR_R407C += face_R407C * tubeLen * Kr + (face_R410A_R453a * tubeLen * Kl)
                tempmReL_FLAR_R410A += face_R407C * tubeLen * kA + (face_R410A_R453a * tubeLen * Kz)
                tempmReL_FLAR_R453a += (face_R407C * tubeLen * kD) + (face_R410A_R453a * tubeLen * kD)

            Next

        Next

        ' 6.8 × k1 / 1000 is computed in Double and converted back to Decimal. The same amount is
        ' added to all three candidates.
        Dim fixedAddition As Decimal = 6.8 * CType(k1, Double) / 1000

        mReL_FLAR_R407C += (tempmReL_FLAR_R407C + fixedAddition)
        mReL_FLAR_R410A += (tempmReL_FLAR_R410A + fixedAddition)
        mReL_FLAR_R453a += (tempmReL_FLAR_R453a + fixedAddition)

        ' Returns the largest candidate. For example, 0.5, 0.7 and 0.6 give 0.7.
        mReL_FLAR = Math.Max(Math.Max(mReL_FLAR_R407C, mReL_FLAR_R410A), mReL_FLAR_R453a)

        Return mReL_FLAR
    End Function

    ''' <summary>Calculate Mass of Refrigerant of Indoor Unit and FSSV (536.8)</summary>
    Public Shared Function Calc_mREL_IU_FSSV(ts As TubingSystem, Optional isASHRE_152 As Boolean = False) As Decimal
        Dim 位置係数 = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.位置係数) '(kg/m3)
        Dim 熱交換器容量 = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.熱交換器容量) '(kg/m3)
        Dim 室内機容量 = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.室内機容量) '(kg/m3)

        Dim muL_電子膨張弁 As Decimal = 0
        Dim valveLiq As Decimal = 0
        Dim valveGas As Decimal = 0

        ' Indoor units whose Master(False) is Nothing add no volume and cannot supply valve
        ' values.
        For Each iu In ts.IndoorUnits
            If iu.Master(False) IsNot Nothing Then
                ' The two fixed volumes are added once per indoor unit, not once per system.
                Dim volume = 熱交換器容量 + iu.Master(False).Hex_Volume + iu.Master(False).Indoor_Volume + 室内機容量 '(m3)
                If Not isASHRE_152 Then
                    muL_電子膨張弁 += 位置係数 * volume
                Else
                    muL_電子膨張弁 += volume
                End If

                ' valveLiq and valveGas keep the first nonzero FSSV value met. Later units do not
                ' change them.
                If valveLiq = 0 Then
                    valveLiq = iu.Master(False).FSSV_Liquid
                End If
                If valveGas = 0 Then
                    valveGas = iu.Master(False).FSSV_Gas
                End If

            End If
        Next
        Dim muL_制御用電磁弁 As Decimal = 0
        ' The valve term is (valveLiq + valveGas) times the number of shutoff valves. It is scaled
        ' by 位置係数 except in the 152 case. For example, 0.1 + 0.2 with 3 valves and a factor of 2
        ' gives 1.8.
        If ts.ShutoffValves.Count > 0 Then

            If Not isASHRE_152 Then
                muL_制御用電磁弁 = (位置係数 * (valveLiq + valveGas)) * ts.ShutoffValves.Count
            Else
                muL_制御用電磁弁 = (valveLiq + valveGas) * ts.ShutoffValves.Count
            End If

        End If

        Return muL_電子膨張弁 + muL_制御用電磁弁
    End Function

    ''' <summary>Calculate Mass of Refrigerant of tubing system (I end) (536.9())</summary>
    Public Shared Function Calc_mREL_Pipe(ts As TubingSystem) As Decimal
        Dim outer As Decimal = 0
        Dim 液体冷媒円管換算長 = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.液体冷媒円管換算長) '(m)
        Dim ガス冷媒円管換算長 = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.ガス冷媒円管換算長)  '(m)

        For Each shutovalve In ts.ShutoffValves
            Dim shutENDs = New List(Of Tube)
            ' Uses the same valve-to-tube walk and diameter lookup as Calc_mREL152.
            ts.Connection.GetBottomConnectedTubes(shutovalve, shutENDs, Nothing)

            For Each shutENDTube As Tube In shutENDs
                Dim liquidDiameter = shutENDTube.BasePipes.Liquid
                Dim gasDiameter = shutENDTube.BasePipes.Gaz

                Dim tubeLen = ConvertValue.UnitToBaseUnit(FirstRegionKeys.Global, PhysicalUnit.feet, Math.Round(shutENDTube.Length, 2, MidpointRounding.AwayFromZero))
                tubeLen = Math.Round(tubeLen, 2, MidpointRounding.AwayFromZero)
                Dim liquidArea = CType(0, Decimal)
                Dim gc As FixedPiping_Diameter = FixedDatas.Piping_Diameters.Where(Function(dm) dm.Value.Diameter = liquidDiameter).FirstOrDefault.Value
                If gc IsNot Nothing Then
                    liquidArea = gc.CrossArea
                End If

                Dim gasArea = CType(0, Decimal)
                Dim gc2 As FixedPiping_Diameter = FixedDatas.Piping_Diameters.Where(Function(dm) dm.Value.Diameter = gasDiameter).FirstOrDefault.Value
                If gc2 IsNot Nothing Then
                    gasArea = gc2.CrossArea
                End If

                ' For example, a liquid area of 0.0001, a gas area of 0.0003, a length of 10 and
                ' both factors 100 add 0.1 + 0.3 = 0.4.
                outer += (liquidArea * tubeLen * 液体冷媒円管換算長) + (gasArea * tubeLen * ガス冷媒円管換算長)
            Next
        Next

        Return outer
    End Function

    ''' <summary>Calculate Amin (ASHRE-s150.536.10)</summary>
    Public Shared Function Calc_Amin(mREL As Decimal) As Decimal
        Dim 居住域最小相当床面積係数 = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.居住域最小相当床面積係数)
        Dim 冷媒循環量に乗じる係数 = FixedDefaultValue.GetValue(FixedDefaultValue.AppSetTempLimits.冷媒循環量に乗じる係数)

        Dim coutner As Decimal = 0
        ' When either coefficient is 0 the division is skipped and Amin is 0, so no
        ' DivideByZeroException is raised.
        If 居住域最小相当床面積係数 <> 0 AndAlso 冷媒循環量に乗じる係数 <> 0 Then
            ' Amin = mREL / a / b × 2. For example, mREL 10 with a = 2 and b = 5 gives 10 / 2 / 5
            ' × 2 = 2.
            coutner = (mREL / 居住域最小相当床面積係数) / 冷媒循環量に乗じる係数 * 2
        End If

        ' The 4-place rounding is what lets the loop in Calc_mREL15_trXX detect a stable Amin by
        ' equality.
        Return Math.Round(coutner, 4, MidpointRounding.AwayFromZero)

    End Function

End Class
