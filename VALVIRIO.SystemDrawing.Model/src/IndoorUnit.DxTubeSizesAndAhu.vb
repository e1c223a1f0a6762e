' Sizes the refrigerant pipes inside a direct-expansion kit attached to an indoor unit, and
' exposes the kit's tube sizes, flow-selector units and AHU drawing values. Each sizing routine
' looks up the kit detail record by the master's key, works out a capacity to compare against, and
' scans the piping table rows whose PipingTableKey equals the kit's PipingKey. The first row, in
' the table's enumeration order, whose CapacityHP is strictly greater than that capacity supplies
' the size, which is written into the DxInnerTube passed by reference. Per-position tubes are held
' in _dxDetailTubes, which GetDxInnerTube and GetDxInnerTubeText read. The AHU properties and
' IsDxKitTccMultiUnit report values only when IsDxKit is true.
Imports ST.DrawingObjects
Imports ST.Utility
Imports ST.Utility.Calculator
Imports ST.Data.ExBook

Partial Public Class IndoorUnit
    Inherits SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)

    ''' <summary>
    ''' To set values into DxInner parameters by Master-IsDxKit is true.
    ''' </summary>
    Private Sub SetDxInnerTubeSizeTCC(ByRef tb As DxInnerTube, ByVal pos As DxInnerMark)
        ' Without a master there is no kit key, so the tube is left exactly as the caller passed
        ' it, not zeroed.
        If _master Is Nothing Then
            Return
        End If
        ' A master key with no kit detail record also returns before zeroing, so earlier sizes
        ' survive.
        Dim Kit As FixedDXKit_Detail = FixedDatas.DXKit_Details.GetItem(_master.Key)
        If Kit Is Nothing Then
            Return
        End If
        ' The master's CapacityCode is the value compared against each row's CapacityHP; it is the
        ' same for every position.
        Dim capacity As Decimal = _master.CapacityCode
        Dim refrigeratingFluid As Integer = Kit.PipingKey

        ' All three sizes are cleared first, because each position sets at most one of them. If no
        ' row matches, the tube ends with zero sizes, and GetDxInnerTubeText then treats them as
        ' unset.
        tb.SuctionSize = 0
        tb.LiquidSize = 0
        tb.DischargeSize = 0


        ' Rows for other piping keys are skipped, so only the refrigerant table belonging to this
        ' kit is searched.
        For Each p As FixedPipingBase In FixedDatas.Piping_DxBranchToBranch.Values
            If p.PipingTableKey = refrigeratingFluid Then
                ' Each group of positions reads its own column. A row whose column is 0 is passed
                ' over even when its capacity fits, so the next larger row is tried. Example:
                ' capacity 8 with rows of CapacityHP 6, 10 and 14 rejects 6 (8 < 6 is false) and
                ' takes 10 if its column is non-zero. Positions not listed in any case keep zero
                ' sizes.
                Select Case pos
                    ' These positions write LiquidSize from TCCPiping_ToDx_Out, even though some
                    ' of them carry gas-connect names.
                    Case GlobalModule.DxInnerMark.TCC1_AhuToKit, GlobalModule.DxInnerMark.TCC2_GasConnect_Kit1, GlobalModule.DxInnerMark.TCC2_GasConnect_Kit2
                        If p.TCCPiping_ToDx_Out > 0 AndAlso capacity < p.CapacityHP Then
                            tb.LiquidSize = p.TCCPiping_ToDx_Out
                            Exit Sub
                        End If
                    Case GlobalModule.DxInnerMark.TCC2_AhuToBranch, GlobalModule.DxInnerMark.TCC3_GasConnect_Kit1, DxInnerMark.TCC3_GasConnect_Kit2, DxInnerMark.TCC4_GasConnect_Kit1, DxInnerMark.TCC4_GasConnect_Kit2, DxInnerMark.TCC4_GasConnect_Kit3
                        If p.TCCPiping_ToAHU > 0 AndAlso capacity < p.CapacityHP Then
                            tb.LiquidSize = p.TCCPiping_ToAHU
                            Exit Sub
                        End If

                    Case GlobalModule.DxInnerMark.TCC2_LiqConnect_Kit1, GlobalModule.DxInnerMark.TCC2_LiqConnect_Kit2, GlobalModule.DxInnerMark.TCC3_LiqConnect_Kit1, DxInnerMark.TCC3_LiqConnect_Kit2, DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown, GlobalModule.DxInnerMark.TCC4_LiqConnect_Kit1, DxInnerMark.TCC4_LiqConnect_Kit2, DxInnerMark.TCC4_LiqConnect_Kit3
                        If p.TCCPiping_ToDx_In > 0 AndAlso capacity < p.CapacityHP Then
                            tb.LiquidSize = p.TCCPiping_ToDx_In
                            Exit Sub
                        End If

                    ' Only this group and the next one write SuctionSize; every other group writes
                    ' LiquidSize.
                    Case GlobalModule.DxInnerMark.TCC4_GasBranchUpToAhu1, GlobalModule.DxInnerMark.TCC4_GasBranchDownToAhu2, DxInnerMark.TCC4_GasBranchDownToAhu3
                        If p.TCCPiping_Expander > 0 AndAlso capacity < p.CapacityHP Then
                            tb.SuctionSize = p.TCCPiping_Expander
                            Exit Sub
                        End If

                    Case GlobalModule.DxInnerMark.TCC3_BranchToAhu1, GlobalModule.DxInnerMark.TCC3_BranchToAhu2, DxInnerMark.TCC4_GasBranchUpToBranchDown
                        If p.TCCPiping_GasFromAHU > 0 AndAlso capacity < p.CapacityHP Then
                            tb.SuctionSize = p.TCCPiping_GasFromAHU
                            Exit Sub
                        End If


                End Select

            End If
        Next
    End Sub

    ''' <summary>
    ''' The target capacity is the sum of the kit's per-AHU capacities served downstream of the
    ''' segment. Gas segments search the branch-to-branch table and liquid segments search the
    ''' valve-connect table, and both suction and liquid sizes are taken from the matching row.
    ''' </summary>
    Private Sub SetDxInnerTubeSizeTCTC4_6(ByRef tb As DxInnerTube, ByVal pos As DxInnerMark)
        Dim Kit As FixedDXKit_Detail = FixedDatas.DXKit_Details.GetItem(_master.Key)
        If Kit Is Nothing Then
            Return
        End If
        Dim capacity As Decimal = _master.CapacityCode

        Dim refrigeratingFluid As Integer = Kit.PipingKey

        tb.SuctionSize = 0
        tb.LiquidSize = 0
        tb.DischargeSize = 0

        Dim isGas As Boolean = False
        Dim targetValue As Decimal = 0

        ' Example: for TCTC4_Br1_to_Br2 with Capacity1 = 5 and Capacity2 = 3, the target is 8, and
        ' that segment is sized as gas.
        Select Case pos
            Case DxInnerMark.TCTC4_Br1_to_Br2
                isGas = True
                targetValue = Kit.Capacity1 + Kit.Capacity2
            Case DxInnerMark.TCTC4_Br1_to_Br3
                isGas = True
                targetValue = Kit.Capacity3 + Kit.Capacity4
            Case DxInnerMark.TCTC4_Br2_to_Dx1_Liq
                targetValue = Kit.Capacity1
            Case DxInnerMark.TCTC4_Br2_to_Dx2_Liq
                targetValue = Kit.Capacity2
            Case DxInnerMark.TCTC4_Br3_to_Dx3_Liq
                targetValue = Kit.Capacity3
            Case DxInnerMark.TCTC4_Br3_to_Dx4_Liq
                targetValue = Kit.Capacity4

            Case DxInnerMark.TCTC5_Br1_to_Br2_Gas
                isGas = True
                targetValue = Kit.Capacity3 + Kit.Capacity4 + Kit.Capacity5 + Kit.Capacity6
            Case DxInnerMark.TCTC5_Br1_to_Br3_Gas
                isGas = True
                targetValue = Kit.Capacity1 + Kit.Capacity2
            Case DxInnerMark.TCTC5_Br2_to_Br4_Gas
                isGas = True
                targetValue = Kit.Capacity3 + Kit.Capacity4
            Case DxInnerMark.TCTC5_Br3_to_Dx1_Liq
                targetValue = Kit.Capacity1
            Case DxInnerMark.TCTC5_Br3_to_Dx2_Liq
                targetValue = Kit.Capacity2
            Case DxInnerMark.TCTC5_Br4_to_Dx3_Liq
                targetValue = Kit.Capacity3
            Case DxInnerMark.TCTC5_Br4_to_Dx4_Liq
                targetValue = Kit.Capacity4
            Case DxInnerMark.TCTC5_Br2_to_Dx5_Liq
                targetValue = Kit.Capacity5

            Case DxInnerMark.TCTC6_Br1_to_Br2_Gas
                isGas = True
                targetValue = Kit.Capacity3 + Kit.Capacity4 + Kit.Capacity5 + Kit.Capacity6
            Case DxInnerMark.TCTC6_Br2_to_Br3_Gas
                isGas = True
                targetValue = Kit.Capacity5 + Kit.Capacity6
            Case DxInnerMark.TCTC6_Br1_to_Br4_Gas
                isGas = True
                targetValue = Kit.Capacity1 + Kit.Capacity2
            Case DxInnerMark.TCTC6_Br2_to_Br5_Gas
                isGas = True
                targetValue = Kit.Capacity3 + Kit.Capacity4
            Case DxInnerMark.TCTC6_Br4_to_Dx1_Liq
                targetValue = Kit.Capacity1
            Case DxInnerMark.TCTC6_Br4_to_Dx2_Liq
                targetValue = Kit.Capacity2
            Case DxInnerMark.TCTC6_Br5_to_Dx3_Liq
                targetValue = Kit.Capacity3
            Case DxInnerMark.TCTC6_Br5_to_Dx4_Liq
                targetValue = Kit.Capacity4
            Case DxInnerMark.TCTC6_Br3_to_Dx5_Liq
                targetValue = Kit.Capacity5
            Case DxInnerMark.TCTC6_Br3_to_Dx6_Liq
                targetValue = Kit.Capacity6
            ' Positions outside this mapping return after the zeroing above, so their tube is left
            ' with all sizes at 0.
            Case Else
                Return
        End Select

        ' isGas only decides which table is searched; both branches write the same two fields.
        If isGas Then
            For Each p As FixedPipingBase In From p0 As FixedPipingBase In FixedDatas.Piping_DxBranchToBranch.Values
                                             Where p0.PipingTableKey = refrigeratingFluid
                ' The comparison is strict, so a target equal to a row's CapacityHP moves on to
                ' the next row. For example, target 8 against rows 8 and 12 takes the 12 row. If
                ' no row qualifies, the sizes stay 0.
                If targetValue < p.CapacityHP Then
                    tb.SuctionSize = p.GasPipesize
                    tb.LiquidSize = p.Liquidsize
                    Exit Sub
                End If
            Next
        Else
            For Each p As FixedPipingBase In From p0 As FixedPipingBase In FixedDatas.Piping_DxValveConnect.Values
                                             Where p0.PipingTableKey = refrigeratingFluid
                If targetValue < p.CapacityHP Then
                    tb.SuctionSize = p.GasPipesize
                    tb.LiquidSize = p.Liquidsize
                    Exit Sub
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Regions other than Global are delegated to SetDxInnerTubeSizeTCTC4_6. The Global region
    ''' picks a TCC column per segment kind and then caps the result at the unit's main tube base
    ''' pipe sizes.
    ''' </summary>
    Private Sub SetDxInnerTubeSizeTCTC4_6_New(ByRef tb As DxInnerTube, ByVal pos As DxInnerMark)
        If _master Is Nothing Then
            Return
        End If
        '20240229 Model by BuildRegion for LCAC
        Dim isCalcBuildRegion As Boolean = True
        ' GetBuildRegionKey decides the path. Only FirstRegionKeys.Global continues into the code
        ' below.
        If GetBuildRegionKey() = FirstRegionKeys.Global Then
            isCalcBuildRegion = False
        End If

        If isCalcBuildRegion Then
            SetDxInnerTubeSizeTCTC4_6(tb, pos)
            Return
        End If

        Dim Kit As FixedDXKit_Detail = FixedDatas.DXKit_Details.GetItem(_master.Key)
        If Kit Is Nothing Then
            Return
        End If
        Dim refrigeratingFluid As Integer = Kit.PipingKey
        tb.SuctionSize = 0
        tb.LiquidSize = 0
        tb.DischargeSize = 0
        ' The main tube is optional. When it is absent, the capping step at the end is skipped and
        ' the table sizes are kept as found.
        Dim tube As Tube = Nothing
        If Me.TubingSystem IsNot Nothing Then
            If Me.TubingSystem.MainTube IsNot Nothing Then
                tube = Me.TubingSystem.MainTube
            End If
        End If
        ' At most one of these four flags ends up true, because each case sets a single flag, or a
        ' gas/liquid pair where pos can equal only one. A position matching no case leaves all
        ' four false with target 0, so no row writes anything.
        Dim isBr1ToBr2 As Boolean = False
        Dim isBr1ToAHU1Gas As Boolean = False
        Dim isDx1ToAHU4Liq As Boolean = False
        Dim isBr2_Br3_Liq As Boolean = False '20231013 LC-1554 For LCAC 
        Dim targetValue As Decimal = 0
        Select Case pos
            ' Gas and liquid positions of the same segment share one target capacity. The position
            ' decides which flag is set: the gas one reads TCCPiping_GasFromAHU and the liquid one
            ' reads TCCPiping_ToDx_In.
            Case DxInnerMark.V4TCTC_Br1_to_Br2_gas, DxInnerMark.V4TCTC_Br1_to_Br2_liq
                targetValue = Kit.Capacity2 + Kit.Capacity3 + Kit.Capacity4
                isBr1ToBr2 = (pos = DxInnerMark.V4TCTC_Br1_to_Br2_gas)
                isBr2_Br3_Liq = (pos = DxInnerMark.V4TCTC_Br1_to_Br2_liq)
            Case DxInnerMark.V4TCTC_Br2_to_Br3_gas, DxInnerMark.V4TCTC_Br2_to_Br3_liq
                targetValue = Kit.Capacity3 + Kit.Capacity4
                isBr1ToBr2 = (pos = DxInnerMark.V4TCTC_Br2_to_Br3_gas)
                isBr2_Br3_Liq = (pos = DxInnerMark.V4TCTC_Br2_to_Br3_liq)

            Case DxInnerMark.TCTC5_Br1_to_Br2_Gas, DxInnerMark.TCTC5_Br1_to_Br2_Liq
                targetValue = Kit.Capacity3 + Kit.Capacity4 + Kit.Capacity5
                isBr1ToBr2 = (pos = GlobalModule.DxInnerMark.TCTC5_Br1_to_Br2_Gas)
                isBr2_Br3_Liq = (pos = DxInnerMark.TCTC5_Br1_to_Br2_Liq)
            Case DxInnerMark.TCTC5_Br1_to_Br3_Gas, DxInnerMark.TCTC5_Br1_to_Br3_Liq
                targetValue = Kit.Capacity1 + Kit.Capacity2
                isBr1ToBr2 = (pos = DxInnerMark.TCTC5_Br1_to_Br3_Gas)
                isBr2_Br3_Liq = (pos = DxInnerMark.TCTC5_Br1_to_Br3_Liq)
            Case DxInnerMark.TCTC5_Br2_to_Br4_Gas, DxInnerMark.TCTC5_Br2_to_Br4_Liq
                targetValue = Kit.Capacity3 + Kit.Capacity4
                isBr1ToBr2 = (pos = DxInnerMark.TCTC5_Br2_to_Br4_Gas)
                isBr2_Br3_Liq = (pos = DxInnerMark.TCTC5_Br2_to_Br4_Liq)

            Case DxInnerMark.TCTC6_Br1_to_Br2_Gas, DxInnerMark.TCTC6_Br1_to_Br2_Liq
                targetValue = Kit.Capacity3 + Kit.Capacity4 + Kit.Capacity5 + Kit.Capacity6
                isBr1ToBr2 = (pos = DxInnerMark.TCTC6_Br1_to_Br2_Gas)
                isBr2_Br3_Liq = (pos = DxInnerMark.TCTC6_Br1_to_Br2_Liq)
            Case DxInnerMark.TCTC6_Br1_to_Br4_Gas, DxInnerMark.TCTC6_Br1_to_Br4_Liq
                targetValue = Kit.Capacity1 + Kit.Capacity2
                isBr1ToBr2 = (pos = DxInnerMark.TCTC6_Br1_to_Br4_Gas)
                isBr2_Br3_Liq = (pos = DxInnerMark.TCTC6_Br1_to_Br4_Liq)
            Case DxInnerMark.TCTC6_Br2_to_Br3_Gas, DxInnerMark.TCTC6_Br2_to_Br3_Liq
                targetValue = Kit.Capacity5 + Kit.Capacity6
                isBr1ToBr2 = (pos = DxInnerMark.TCTC6_Br2_to_Br3_Gas)
                isBr2_Br3_Liq = (pos = DxInnerMark.TCTC6_Br2_to_Br3_Liq)
            Case DxInnerMark.TCTC6_Br2_to_Br5_Gas, DxInnerMark.TCTC6_Br2_to_Br5_Liq
                targetValue = Kit.Capacity3 + Kit.Capacity4
                isBr1ToBr2 = (pos = DxInnerMark.TCTC6_Br2_to_Br5_Gas)
                isBr2_Br3_Liq = (pos = DxInnerMark.TCTC6_Br2_to_Br5_Liq)

            ' A line to a single AHU uses that AHU's own capacity instead of a sum, and is sized
            ' from TCCPiping_Expander.
            Case GlobalModule.DxInnerMark.TCTC5_Br3_to_AHU1_Gas, DxInnerMark.TCTC6_Br4_to_AHU1_Gas, DxInnerMark.V4TCTC_Br1_to_AHU1
                isBr1ToAHU1Gas = True
                targetValue = Kit.Capacity1
            Case DxInnerMark.TCTC5_Br3_to_AHU2_Gas, DxInnerMark.TCTC6_Br4_to_AHU2_Gas, DxInnerMark.V4TCTC_Br2_to_AHU2
                isBr1ToAHU1Gas = True
                targetValue = Kit.Capacity2
            Case DxInnerMark.TCTC5_Br4_to_AHU3_Gas, DxInnerMark.TCTC6_Br5_to_AHU3_Gas, DxInnerMark.V4TCTC_Br3_to_AHU3
                isBr1ToAHU1Gas = True
                targetValue = Kit.Capacity3
            Case DxInnerMark.TCTC5_Br4_to_AHU4_Gas, DxInnerMark.TCTC6_Br5_to_AHU4_Gas, DxInnerMark.V4TCTC_Br3_to_AHU4
                isBr1ToAHU1Gas = True
                targetValue = Kit.Capacity4
            Case DxInnerMark.TCTC5_Br2_to_AHU5_Gas, DxInnerMark.TCTC6_Br3_to_AHU5_Gas
                isBr1ToAHU1Gas = True
                targetValue = Kit.Capacity5
            Case DxInnerMark.TCTC6_Br3_to_AHU6_Gas
                isBr1ToAHU1Gas = True
                targetValue = Kit.Capacity6

            ' Both the branch-to-Dx and Dx-to-AHU liquid positions of one AHU share that AHU's
            ' capacity and are sized from TCCPiping_ToAHU.
            Case DxInnerMark.TCTC5_Br3_to_Dx1_Liq, DxInnerMark.TCTC5_Dx1_to_AHU1_Liq, DxInnerMark.TCTC6_Br4_to_Dx1_Liq, DxInnerMark.TCTC6_Dx1_to_AHU1_Liq, DxInnerMark.V4TCTC_Br1_to_Dx1, DxInnerMark.V4TCTC_AHU4_to_Dx1
                isDx1ToAHU4Liq = True
                targetValue = Kit.Capacity1
            Case DxInnerMark.TCTC5_Br3_to_Dx2_Liq, DxInnerMark.TCTC5_Dx2_to_AHU2_Liq, DxInnerMark.TCTC6_Br4_to_Dx2_Liq, DxInnerMark.TCTC6_Dx2_to_AHU2_Liq, DxInnerMark.V4TCTC_Br2_to_Dx2, DxInnerMark.V4TCTC_AHU3_to_Dx2
                isDx1ToAHU4Liq = True
                targetValue = Kit.Capacity2
            Case DxInnerMark.TCTC5_Br4_to_Dx3_Liq, DxInnerMark.TCTC5_Dx3_to_AHU3_Liq, DxInnerMark.TCTC6_Br5_to_Dx3_Liq, DxInnerMark.TCTC6_Dx3_to_AHU3_Liq, DxInnerMark.V4TCTC_Br3_to_DX3, DxInnerMark.V4TCTC_AHU2_to_Dx3
                isDx1ToAHU4Liq = True
                targetValue = Kit.Capacity3
            Case DxInnerMark.TCTC5_Br4_to_Dx4_Liq, DxInnerMark.TCTC5_Dx4_to_AHU4_Liq, DxInnerMark.TCTC6_Br5_to_Dx4_Liq, DxInnerMark.TCTC6_Dx4_to_AHU4_Liq, DxInnerMark.V4TCTC_Br3_to_Dx4, DxInnerMark.V4TCTC_AHU1_to_Dx4
                isDx1ToAHU4Liq = True
                targetValue = Kit.Capacity4
            Case DxInnerMark.TCTC5_Br2_to_Dx5_Liq, DxInnerMark.TCTC5_Dx5_to_AHU5_Liq, DxInnerMark.TCTC6_Br3_to_Dx5_Liq, DxInnerMark.TCTC6_Dx5_to_AHU5_Liq
                isDx1ToAHU4Liq = True
                targetValue = Kit.Capacity5
            Case DxInnerMark.TCTC6_Br3_to_Dx6_Liq, DxInnerMark.TCTC6_Dx6_to_AHU6_Liq
                isDx1ToAHU4Liq = True
                targetValue = Kit.Capacity6

        End Select
        ' Only rows of this kit's piping key are scanned. Exit For stops at the first row that
        ' both fits the capacity and has a non-zero value in the column chosen by the flag.
        For Each p As FixedPipingBase In From p0 As FixedPipingBase In FixedDatas.Piping_DxBranchToBranch.Values
                                         Where p0.PipingTableKey = refrigeratingFluid
            If targetValue < p.CapacityHP Then
                ' flag is always True, so each test passes only when its parenthesised condition
                ' is true. A fitting row whose chosen column is 0 falls through every branch, and
                ' the loop tries the next row.
                Dim flag As Boolean = True
                If flag = (isBr1ToBr2 AndAlso p.TCCPiping_GasFromAHU <> 0) Then
                    tb.SuctionSize = p.TCCPiping_GasFromAHU
                    Exit For
                ElseIf flag = (isBr2_Br3_Liq AndAlso p.TCCPiping_ToDx_In <> 0) Then
                    tb.LiquidSize = p.TCCPiping_ToDx_In
                    Exit For
                ElseIf flag = (isBr1ToAHU1Gas AndAlso p.TCCPiping_Expander <> 0) Then
                    tb.SuctionSize = p.TCCPiping_Expander
                    Exit For
                ElseIf flag = (isDx1ToAHU4Liq AndAlso p.TCCPiping_ToAHU <> 0) Then
                    tb.LiquidSize = p.TCCPiping_ToAHU
                    Exit For
                End If

            End If
        Next
        ' Gas segments are capped at BasePipes.Gaz and every other position at BasePipes.Liquid.
        ' For example, a computed suction size of 22 against a base gas size of 19 becomes 19,
        ' while 16 is kept.
        If tube IsNot Nothing Then
            '20231013 LC-1554 For LCAC 
            If isBr1ToBr2 OrElse isBr1ToAHU1Gas Then
                If tb.SuctionSize > tube.BasePipes.Gaz Then
                    tb.SuctionSize = tube.BasePipes.Gaz
                End If
            Else
                If tb.LiquidSize > tube.BasePipes.Liquid Then
                    tb.LiquidSize = tube.BasePipes.Liquid
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The getter returns Nothing for a position with no entry. The setter ignores such positions,
    ''' so entries must already exist in _dxDetailTubes before a value can be stored.
    ''' </summary>
    Public Property GetDxInnerTube(ByVal position As DxInnerMark) As DxInnerTube
        Get
            If _dxDetailTubes.ContainsKey(position) Then
                Return _dxDetailTubes(position)
            Else
                Return Nothing
            End If
        End Get
        Set(value As DxInnerTube)
            If _dxDetailTubes.ContainsKey(position) Then
                _dxDetailTubes(position) = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Builds the display text for one position. In TCC mode it returns a single size, with suction
    ''' preferred over liquid. Otherwise it joins liquid, optionally discharge, and gas with the
    ''' delimiter.
    ''' </summary>
    Public Function GetDxInnerTubeText(ByVal position As DxInnerMark, ByVal doc As Document, Optional ByVal delimiter As String = " / ", Optional ByVal isTCC As Boolean = False) As String
        Dim res As String
        Dim Liquid As String = ""
        ' These defaults show through when a size is not filled: " - " for discharge and " -" for
        ' gas.
        Dim Discharge As String = " - "
        Dim Gas As String = " -"
        If _dxDetailTubes.ContainsKey(position) Then
            Dim catchItem As DxInnerTube = GetDxInnerTube(position)
            If isTCC Then
                ' Comparing a numeric size with Nothing compares it with the type's default, so a
                ' size of 0 counts as unset. When both sizes are 0, the result is an empty string.
                If catchItem.SuctionSize <> Nothing Then
                    res = FixedDatas.GetPipeDiameterText(doc, catchItem.SuctionSize, False)
                ElseIf catchItem.LiquidSize <> Nothing Then
                    res = (FixedDatas.GetPipeDiameterText(doc, catchItem.LiquidSize, False))
                Else
                    res = String.Empty
                End If

            Else
                ' Liquid is always formatted, even when it is 0, while gas falls back to " -" when
                ' the suction size is unset.
                Liquid = (FixedDatas.GetPipeDiameterText(doc, catchItem.LiquidSize, True))
                If catchItem.SuctionSize <> Nothing Then Gas = (FixedDatas.GetPipeDiameterText(doc, catchItem.SuctionSize, True))

                ' Only three-way tubes include the discharge size, placed between liquid and gas.
                ' For example, with the default delimiter the text reads "liquid / discharge /
                ' gas".
                If catchItem.WayType = GlobalModule.TubeTypes._3Way Then
                    Discharge = (FixedDatas.GetPipeDiameterText(doc, catchItem.DischargeSize, True))
                    res = Liquid & delimiter & Discharge & delimiter & Gas
                Else
                    res = Liquid & delimiter & Gas
                End If
            End If
        Else
            ' A position with no entry always yields "- / -", whatever delimiter the caller
            ' passed.
            res = "- / -"
        End If
        Return res
    End Function

    ''' <summary>
    ''' This function return the size of Fs-unit collected about Direct Expansion K-it.
    ''' </summary>
    Public Function GetDxInnerFsUnits() As List(Of FixedFlowSelector)
        ' Returns an empty list, not Nothing, when the master or the kit detail is missing, so
        ' callers can iterate the result directly.
        Dim results As New List(Of FixedFlowSelector)
        If _master Is Nothing Then
            Return results
        End If

        Dim KitDetail As FixedDXKit_Detail = FixedDatas.DXKit_Details.GetItem(_master.Key)
        If KitDetail Is Nothing Then
            Return results
        End If
        ' The kit has three flow-selector slots, each given by a key and a count at the same
        ' index.
        Dim targetKey() As Integer = {KitDetail.FSunit1Key, KitDetail.FSunit2Key, KitDetail.FSunit3Key}
        Dim targetCount() As Integer = {KitDetail.FSunit1Count, KitDetail.FSunit2Count, KitDetail.FSunit3Count}

        For i As Integer = 0 To 2
            Dim key As Integer = targetKey(i)
            ' A slot is skipped when its key is not in FlowSelectors or its count is 0 or less.
            ' Each selector is added once per unit of count. Example: counts 2, 0 and 1 give three
            ' entries: slot 1's selector twice, then slot 3's selector once.
            If FixedDatas.FlowSelectors.Contains(key) Then
                Dim count As Integer = targetCount(i)
                If count > 0 Then
                    For j As Integer = 1 To count Step 1
                        results.Add(FixedDatas.FlowSelectors(key))
                    Next
                End If

            End If
        Next

        Return results
    End Function
    ''' <summary>
    ''' Each setter stores its value unconditionally, while the getter hides it unless the unit is a
    ''' DX kit, returning an empty name. A stored value reappears once IsDxKit becomes true.
    ''' </summary>
    Public Property AhuImageName As String
        Get
            Return If(IsDxKit, _ahuImageName, "")
        End Get
        Set(value As String)
            _ahuImageName = value
        End Set
    End Property
    ''' <summary>
    ''' Reads 0 while the unit is not a DX kit, so drawing code gets no AHU size for ordinary units.
    ''' </summary>
    Public Property AhuWidth As Single
        Get
            Return If(IsDxKit, _ahuWidth, 0)
        End Get
        Set(value As Single)
            _ahuWidth = value
        End Set
    End Property

    Public Property AhuHeight As Single
        Get
            Return If(IsDxKit, _ahuHeight, 0)
        End Get
        Set(value As Single)
            _ahuHeight = value
        End Set
    End Property

    ''' <summary>
    ''' True only for a DX kit whose detail record has a TCC2, TCC3 or TCC4 linked-AHU draw pattern.
    ''' It returns False when the unit is not a DX kit, has no master, or has no kit detail.
    ''' </summary>
    Public Function IsDxKitTccMultiUnit() As Boolean
        Dim res As Boolean = False
        If Not IsDxKit Then Return res
        If _master Is Nothing Then
            Return res
        End If
        Dim KitDetail As FixedDXKit_Detail = FixedDatas.DXKit_Details.GetItem(_master.Key)
        If KitDetail Is Nothing Then
            Return res
        End If

        Select Case KitDetail.DrawPattern
            Case DxDrawPatterns.TCC2_Linked_Ahu, DxDrawPatterns.TCC3_Linked_Ahu, DxDrawPatterns.TCC4_Linked_Ahu
                res = True
        End Select
        Return res
    End Function
End Class
