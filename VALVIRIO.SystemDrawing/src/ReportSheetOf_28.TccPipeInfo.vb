' Fills the TCC pipe section of `_values` for one indoor unit. The section filled depends on
' `_values.DrawPattern`, which picks the inner-tube marks to read and whether results go into
' single fields, numbered dictionaries or ordered lists. `getTCCPipesInfo` drives the work: it
' calls `getTCCPipeInfo` once per mark, and that method turns the mark into diameter and length
' text through the unit's tube data and `_document`. `getLengthStr` formats each length in the
' document's small length unit. Branch model names come from the fixed kit detail master found by
' the unit's master key, using its branch keys and counts. Only the fields of the matching pattern
' are rebuilt; fields of other patterns keep whatever they held before.
Option Strict On
Imports C1.C1Zip
Imports C1.C1Pdf
Imports VALVIRIO.SystemDrawing.Model

''' <summary>
''' 帳票出力シートのクラス
''' </summary>
Partial Public Class ReportSheetOf_28
    Inherits ReportSheet


#Region "メンバー変数"

#End Region

    ''' <summary>
    ''' TCCの室内機情報を取得します。
    ''' </summary>
    ''' <param name="dxIF">室内機</param>
    Private Sub getTCCPipesInfo(ByVal dxIF As IndoorUnit)
        ' Draw patterns without a Case here leave `TCCPipes` unchanged, because there is no Case
        ' Else.
        Select Case _values.DrawPattern

            Case GlobalModule.DxDrawPatterns.Pattern1
                ' Pattern1 has a single pipe, from the unit to the kit, stored as one `PipeInfo`.
                _values.TCCPipes.Pt1_AhuToKit = getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt1_AhuToKit)

            Case GlobalModule.DxDrawPatterns.Pattern2
                _values.TCCPipes.Pt2_AhuToBranch = getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt2_AhuToBranch)
                Dim kitFixedMaster As FixedDXKit_Detail
                ' Pattern2 looks up the kit detail by the unit's master key and uses only
                ' `Branch1Key`. The same branch model name goes into both the gas and the liquid
                ' branch fields.
                kitFixedMaster = FixedDatas.DXKit_Details.GetItem(dxIF.Master.Key)
                Dim branchModelName As String = FixedDatas.Branches(kitFixedMaster.Branch1Key).ModelName
                _values.TCCPipes.Pt2_GasBranch = branchModelName
                ' A new dictionary is created on each call, so the later `Add` calls with keys 1
                ' and 2 never meet keys left from an earlier run.
                _values.TCCPipes.Pt2_GasToKit = New Dictionary(Of Integer, PipeInfo)
                _values.TCCPipes.Pt2_GasToKit.Add(1, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt2_GasToKit1))
                _values.TCCPipes.Pt2_GasToKit.Add(2, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt2_GasToKit2))
                _values.TCCPipes.Pt2_LiqBranch = branchModelName
                _values.TCCPipes.Pt2_LiqToKit = New Dictionary(Of Integer, PipeInfo)
                _values.TCCPipes.Pt2_LiqToKit.Add(1, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt2_LiqToKit1))
                _values.TCCPipes.Pt2_LiqToKit.Add(2, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt2_LiqToKit2))

            Case GlobalModule.DxDrawPatterns.Pattern3
                ' Pattern3 has the same layout as Pattern2: two branch-to-AHU pipes, one branch
                ' model name shared by gas and liquid, and two numbered kit pipes on each side.
                _values.TCCPipes.Pt3_BranchToAhu1 = getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt3_BranchToAhu1)
                _values.TCCPipes.Pt3_BranchToAhu2 = getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt3_BranchToAhu2)
                Dim kitFixedMaster As FixedDXKit_Detail
                ' As in Pattern2, only the first branch group of the kit detail supplies the model
                ' name here.
                kitFixedMaster = FixedDatas.DXKit_Details.GetItem(dxIF.Master.Key)
                Dim branchModelName As String = FixedDatas.Branches(kitFixedMaster.Branch1Key).ModelName
                _values.TCCPipes.Pt3_GasBranch = branchModelName
                _values.TCCPipes.Pt3_GasToKit = New Dictionary(Of Integer, PipeInfo)
                _values.TCCPipes.Pt3_GasToKit.Add(1, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt3_GasToKit1))
                _values.TCCPipes.Pt3_GasToKit.Add(2, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt3_GasToKit2))
                _values.TCCPipes.Pt3_LiqBranch = branchModelName
                _values.TCCPipes.Pt3_LiqToKit = New Dictionary(Of Integer, PipeInfo)
                _values.TCCPipes.Pt3_LiqToKit.Add(1, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt3_LiqToKit1))
                _values.TCCPipes.Pt3_LiqToKit.Add(2, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt3_LiqToKit2))

            Case GlobalModule.DxDrawPatterns.Pattern4
                ' Pattern4 first stores its five single pipe runs. Four are on the gas side, and
                ' one links the upper and lower liquid branches.
                _values.TCCPipes.Pt4_GasBranchUpToAhu1 = getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt4_GasBranchUpToAhu1)
                _values.TCCPipes.Pt4_GasBranchUpToBranchDown = getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt4_GasBranchUpToBranchDown)
                _values.TCCPipes.Pt4_GasBranchDownToAhu2 = getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt4_GasBranchDownToAhu2)
                _values.TCCPipes.Pt4_GasBranchDownToAhu3 = getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt4_GasBranchDownToAhu3)
                _values.TCCPipes.Pt4_LiqBranchUpToLiqBranchDown = getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt4_LiqBranchUpToLiqBranchDown)
                'ガス分岐
                Dim kitFixedMaster As FixedDXKit_Detail
                kitFixedMaster = FixedDatas.DXKit_Details.GetItem(dxIF.Master.Key)
                ' The gas and liquid branch dictionaries are filled side by side with the same key
                ' and name each time, so they always end up with identical contents.
                _values.TCCPipes.Pt4_GasBranch = New Dictionary(Of Integer, String)
                _values.TCCPipes.Pt4_LiqBranch = New Dictionary(Of Integer, String)
                ' `cnt` is the running key shared by both dictionaries, and `bound` caps how many
                ' branch slots the first two groups can fill.
                Dim cnt As Integer = 0
                Dim bound As Integer = 2
                Dim branchModelName As String
                branchModelName = FixedDatas.Branches(kitFixedMaster.Branch1Key).ModelName
                ' Branch1 entries come first. A count of 0 skips this loop, and a count above 2 is
                ' cut off at key 2.
                For i As Integer = 1 To kitFixedMaster.Branch1Count
                    cnt += 1
                    _values.TCCPipes.Pt4_GasBranch.Add(cnt, branchModelName)
                    _values.TCCPipes.Pt4_LiqBranch.Add(cnt, branchModelName)
                    If cnt >= bound Then Exit For
                Next
                ' Branch2 is looked up only when Branch1 did not fill both slots. For example,
                ' Branch1Count 1 and Branch2Count 3 give key 1 the Branch1 name and key 2 the
                ' Branch2 name, and then the loop exits.
                If cnt < bound Then
                    branchModelName = FixedDatas.Branches(kitFixedMaster.Branch2Key).ModelName
                    For i As Integer = 1 To kitFixedMaster.Branch2Count
                        cnt += 1
                        _values.TCCPipes.Pt4_GasBranch.Add(cnt, branchModelName)
                        _values.TCCPipes.Pt4_LiqBranch.Add(cnt, branchModelName)
                        If cnt >= bound Then Exit For
                    Next
                End If
                ' Slots the groups left open get an empty model name. For example, with one
                ' Branch1 entry `cnt` is 1, so this loop adds key 2 with "" and stops.
                branchModelName = ""
                For i As Integer = 1 To bound
                    cnt += 1
                    _values.TCCPipes.Pt4_GasBranch.Add(cnt, branchModelName)
                    _values.TCCPipes.Pt4_LiqBranch.Add(cnt, branchModelName)
                    If cnt >= bound Then Exit For
                Next
                ' The kit pipes are read in mark order and keyed 1 to 3, on the gas side and then
                ' the liquid side.
                _values.TCCPipes.Pt4_GasToKit = New Dictionary(Of Integer, PipeInfo)
                _values.TCCPipes.Pt4_GasToKit.Add(1, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt4_GasToKit1))
                _values.TCCPipes.Pt4_GasToKit.Add(2, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt4_GasToKit2))
                _values.TCCPipes.Pt4_GasToKit.Add(3, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt4_GasToKit3))
                _values.TCCPipes.Pt4_LiqToKit = New Dictionary(Of Integer, PipeInfo)
                _values.TCCPipes.Pt4_LiqToKit.Add(1, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt4_LiqToKit1))
                _values.TCCPipes.Pt4_LiqToKit.Add(2, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt4_LiqToKit2))
                _values.TCCPipes.Pt4_LiqToKit.Add(3, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.Pt4_LiqToKit3))

            Case GlobalModule.DxDrawPatterns.PatternV4_TCTC
                ' PatternV4_TCTC stores four branch-to-AHU pipes keyed 1 to 4. It also stores the
                ' two gas branch-to-branch links as single fields.
                _values.TCCPipes.V4TCTC_Br_to_AHU = New Dictionary(Of Integer, PipeInfo)
                _values.TCCPipes.V4TCTC_Br_to_AHU.Add(1, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_Br_to_AHU1))
                _values.TCCPipes.V4TCTC_Br_to_AHU.Add(2, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_Br_to_AHU2))
                _values.TCCPipes.V4TCTC_Br_to_AHU.Add(3, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_Br_to_AHU3))
                _values.TCCPipes.V4TCTC_Br_to_AHU.Add(4, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_Br_to_AHU4))
                _values.TCCPipes.V4TCTC_Br1_to_Br2_gas = getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_Br1_to_Br2_gas)
                _values.TCCPipes.V4TCTC_Br2_to_Br3_gas = getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_Br2_to_Br3_gas)
                ' The branch-to-Dx pipes mirror the AHU side, with four keyed entries followed by
                ' the two liquid branch-to-branch links.
                _values.TCCPipes.V4TCTC_Br_to_Dx = New Dictionary(Of Integer, PipeInfo)
                _values.TCCPipes.V4TCTC_Br_to_Dx.Add(1, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_Br_to_Dx1))
                _values.TCCPipes.V4TCTC_Br_to_Dx.Add(2, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_Br_to_Dx2))
                _values.TCCPipes.V4TCTC_Br_to_Dx.Add(3, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_Br_to_Dx3))
                _values.TCCPipes.V4TCTC_Br_to_Dx.Add(4, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_Br_to_Dx4))
                _values.TCCPipes.V4TCTC_Br1_to_Br2_liq = getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_Br1_to_Br2_liq)
                _values.TCCPipes.V4TCTC_Br2_to_Br3_liq = getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_Br2_to_Br3_liq)

                _values.TCCPipes.V4TCTC_GasBranch = New Dictionary(Of Integer, String)
                _values.TCCPipes.V4TCTC_LiqBranch = New Dictionary(Of Integer, String)
                ' Here `bound` does two jobs: the outer loop visits branch groups 1 to 3, and
                ' `bound` also caps the total number of branch entries at 3.
                Dim bound As Integer = 3
                Dim gstart As Integer = 0
                Dim gsize As Integer = 0
                Dim branchModelName As String
                Dim cnt As Integer = 0
                Dim kitFixedMaster As FixedDXKit_Detail
                kitFixedMaster = FixedDatas.DXKit_Details.GetItem(dxIF.Master.Key)
                ' Groups are used in order until three entries exist. For example, counts 2, 2 and
                ' 0 give keys 1 and 2 the Branch1 name and key 3 the Branch2 name, and then both
                ' loops exit. No padding follows, so the total counts decide how many keys exist,
                ' up to 3.
                For j As Integer = 1 To bound
                    Select Case j
                        Case 1
                            gstart = kitFixedMaster.Branch1Key
                            gsize = kitFixedMaster.Branch1Count
                        Case 2
                            gstart = kitFixedMaster.Branch2Key
                            gsize = kitFixedMaster.Branch2Count
                        Case 3
                            gstart = kitFixedMaster.Branch3Key
                            gsize = kitFixedMaster.Branch3Count
                    End Select
                    ' The model name lookup runs for each group the loop visits, even when that
                    ' group's count is 0. So the group's key is used in `Branches` before its
                    ' count is checked.
                    branchModelName = FixedDatas.Branches(gstart).ModelName
                    For i As Integer = 1 To gsize
                        cnt += 1
                        _values.TCCPipes.V4TCTC_GasBranch.Add(cnt, branchModelName)
                        _values.TCCPipes.V4TCTC_LiqBranch.Add(cnt, branchModelName)
                        If cnt >= bound Then Exit For
                    Next
                    ' This second exit stops the group loop once the inner loop has hit the cap,
                    ' so no later group is looked up.
                    If cnt >= bound Then Exit For
                Next
                ' The AHU-to-Dx pipes finish this pattern with four more entries keyed 1 to 4.
                _values.TCCPipes.V4TCTC_AHU_to_Dx = New Dictionary(Of Integer, PipeInfo)
                _values.TCCPipes.V4TCTC_AHU_to_Dx.Add(1, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_AHU_to_Dx1))
                _values.TCCPipes.V4TCTC_AHU_to_Dx.Add(2, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_AHU_to_Dx2))
                _values.TCCPipes.V4TCTC_AHU_to_Dx.Add(3, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_AHU_to_Dx3))
                _values.TCCPipes.V4TCTC_AHU_to_Dx.Add(4, getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.V4TCTC_AHU_to_Dx4))

            Case GlobalModule.DxDrawPatterns.PatternTCTC6
                ' PatternTCTC6 uses lists instead of dictionaries, so the order of `Add` calls
                ' sets each entry's index. It stores five branch-to-AHU pipes here.
                _values.TCCPipes.TCTC6_Br_to_AHU = New List(Of PipeInfo)
                _values.TCCPipes.TCTC6_Br_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_AHU1))
                _values.TCCPipes.TCTC6_Br_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_AHU2))
                _values.TCCPipes.TCTC6_Br_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_AHU3))
                _values.TCCPipes.TCTC6_Br_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_AHU4))
                _values.TCCPipes.TCTC6_Br_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_AHU5))

                ' Three gas branch-to-branch pipes come next, then five branch-to-Dx pipes and
                ' three liquid branch-to-branch pipes.
                _values.TCCPipes.TCTC6_Br_to_Br_gas = New List(Of PipeInfo)
                _values.TCCPipes.TCTC6_Br_to_Br_gas.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_Br_gas1))
                _values.TCCPipes.TCTC6_Br_to_Br_gas.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_Br_gas2))
                _values.TCCPipes.TCTC6_Br_to_Br_gas.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_Br_gas3))

                _values.TCCPipes.TCTC6_Br_to_Dx = New List(Of PipeInfo)
                _values.TCCPipes.TCTC6_Br_to_Dx.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_Dx1))
                _values.TCCPipes.TCTC6_Br_to_Dx.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_Dx2))
                _values.TCCPipes.TCTC6_Br_to_Dx.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_Dx3))
                _values.TCCPipes.TCTC6_Br_to_Dx.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_Dx4))
                _values.TCCPipes.TCTC6_Br_to_Dx.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_Dx5))

                _values.TCCPipes.TCTC6_Br_to_Br_liq = New List(Of PipeInfo)
                _values.TCCPipes.TCTC6_Br_to_Br_liq.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_Br_liq1))
                _values.TCCPipes.TCTC6_Br_to_Br_liq.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_Br_liq2))
                _values.TCCPipes.TCTC6_Br_to_Br_liq.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Br_to_Br_liq3))

                ' This pattern has a single branch name list with no gas or liquid split. The
                ' group loop is fixed at 1 to 3, while `bound` = 4 caps the number of names.
                _values.TCCPipes.TCTC6_Branch = New List(Of String)
                Dim bound As Integer = 4
                Dim gstart As Integer = 0
                Dim gsize As Integer = 0
                Dim branchModelName As String
                Dim cnt As Integer = 0
                Dim kitFixedMaster As FixedDXKit_Detail
                kitFixedMaster = FixedDatas.DXKit_Details.GetItem(dxIF.Master.Key)
                For j As Integer = 1 To 3
                    Select Case j
                        Case 1
                            gstart = kitFixedMaster.Branch1Key
                            gsize = kitFixedMaster.Branch1Count
                        Case 2
                            gstart = kitFixedMaster.Branch2Key
                            gsize = kitFixedMaster.Branch2Count
                        Case 3
                            gstart = kitFixedMaster.Branch3Key
                            gsize = kitFixedMaster.Branch3Count
                    End Select
                    branchModelName = FixedDatas.Branches(gstart).ModelName
                    For i As Integer = 1 To gsize
                        ' The name is added before the count is checked, so the list ends with the
                        ' smaller of 4 and the sum of the counts. For example, counts 3, 2 and 1
                        ' give three Branch1 names and one Branch2 name.
                        _values.TCCPipes.TCTC6_Branch.Add(branchModelName)
                        cnt += 1
                        If cnt >= bound Then Exit For
                    Next
                    ' Leaving the outer loop here stops later groups from being looked up once
                    ' four names exist.
                    If cnt >= bound Then Exit For
                Next

                ' Five Dx-to-AHU pipes are stored in mark order to finish the pattern.
                _values.TCCPipes.TCTC6_Dx_to_AHU = New List(Of PipeInfo)
                _values.TCCPipes.TCTC6_Dx_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Dx_to_AHU1))
                _values.TCCPipes.TCTC6_Dx_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Dx_to_AHU2))
                _values.TCCPipes.TCTC6_Dx_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Dx_to_AHU3))
                _values.TCCPipes.TCTC6_Dx_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Dx_to_AHU4))
                _values.TCCPipes.TCTC6_Dx_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Dx_to_AHU5))

            Case GlobalModule.DxDrawPatterns.PatternTCTC6_Bl
                ' PatternTCTC6_Bl writes into the same TCTC6 fields with its own marks. Its lists
                ' therefore hold six, four, six and four pipes, where PatternTCTC6 holds five,
                ' three, five and three.
                _values.TCCPipes.TCTC6_Br_to_AHU = New List(Of PipeInfo)
                _values.TCCPipes.TCTC6_Br_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_AHU1))
                _values.TCCPipes.TCTC6_Br_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_AHU2))
                _values.TCCPipes.TCTC6_Br_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_AHU3))
                _values.TCCPipes.TCTC6_Br_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_AHU4))
                _values.TCCPipes.TCTC6_Br_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_AHU5))
                _values.TCCPipes.TCTC6_Br_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_AHU6))

                ' Four gas branch-to-branch pipes are stored here, one more than in PatternTCTC6.
                _values.TCCPipes.TCTC6_Br_to_Br_gas = New List(Of PipeInfo)
                _values.TCCPipes.TCTC6_Br_to_Br_gas.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_Br_gas1))
                _values.TCCPipes.TCTC6_Br_to_Br_gas.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_Br_gas2))
                _values.TCCPipes.TCTC6_Br_to_Br_gas.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_Br_gas3))
                _values.TCCPipes.TCTC6_Br_to_Br_gas.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_Br_gas4))

                _values.TCCPipes.TCTC6_Br_to_Dx = New List(Of PipeInfo)
                _values.TCCPipes.TCTC6_Br_to_Dx.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_Dx1))
                _values.TCCPipes.TCTC6_Br_to_Dx.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_Dx2))
                _values.TCCPipes.TCTC6_Br_to_Dx.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_Dx3))
                _values.TCCPipes.TCTC6_Br_to_Dx.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_Dx4))
                _values.TCCPipes.TCTC6_Br_to_Dx.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_Dx5))
                _values.TCCPipes.TCTC6_Br_to_Dx.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_Dx6))

                ' Four liquid branch-to-branch pipes are stored here, matching the gas side of
                ' this pattern.
                _values.TCCPipes.TCTC6_Br_to_Br_liq = New List(Of PipeInfo)
                _values.TCCPipes.TCTC6_Br_to_Br_liq.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_Br_liq1))
                _values.TCCPipes.TCTC6_Br_to_Br_liq.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_Br_liq2))
                _values.TCCPipes.TCTC6_Br_to_Br_liq.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_Br_liq3))
                _values.TCCPipes.TCTC6_Br_to_Br_liq.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Br_to_Br_liq4))

                _values.TCCPipes.TCTC6_Branch = New List(Of String)
                ' The branch name list is capped at 5 here, against 4 in PatternTCTC6, and the
                ' same three groups are walked.
                Dim bound As Integer = 5
                Dim gstart As Integer = 0
                Dim gsize As Integer = 0
                Dim branchModelName As String
                Dim cnt As Integer = 0
                Dim kitFixedMaster As FixedDXKit_Detail
                kitFixedMaster = FixedDatas.DXKit_Details.GetItem(dxIF.Master.Key)
                ' For example, counts 2, 2 and 2 give two Branch1 names, two Branch2 names and one
                ' Branch3 name, and the loop stops at five.
                For j As Integer = 1 To 3
                    Select Case j
                        Case 1
                            gstart = kitFixedMaster.Branch1Key
                            gsize = kitFixedMaster.Branch1Count
                        Case 2
                            gstart = kitFixedMaster.Branch2Key
                            gsize = kitFixedMaster.Branch2Count
                        Case 3
                            gstart = kitFixedMaster.Branch3Key
                            gsize = kitFixedMaster.Branch3Count
                    End Select
                    branchModelName = FixedDatas.Branches(gstart).ModelName
                    For i As Integer = 1 To gsize
                        _values.TCCPipes.TCTC6_Branch.Add(branchModelName)
                        cnt += 1
                        If cnt >= bound Then Exit For
                    Next
                    If cnt >= bound Then Exit For
                Next

                ' Six Dx-to-AHU pipes are stored in mark order.
                _values.TCCPipes.TCTC6_Dx_to_AHU = New List(Of PipeInfo)
                _values.TCCPipes.TCTC6_Dx_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Dx_to_AHU1))
                _values.TCCPipes.TCTC6_Dx_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Dx_to_AHU2))
                _values.TCCPipes.TCTC6_Dx_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Dx_to_AHU3))
                _values.TCCPipes.TCTC6_Dx_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Dx_to_AHU4))
                _values.TCCPipes.TCTC6_Dx_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Dx_to_AHU5))
                _values.TCCPipes.TCTC6_Dx_to_AHU.Add(getTCCPipeInfo(dxIF, GlobalModule.DxInnerMark.TCTC6_Bl_Dx_to_AHU6))

        End Select

    End Sub

    ''' <summary>
    ''' TCCの室内機のパイプ情報を取得します。
    ''' </summary>
    ''' <param name="dxIF">室内機</param>
    ''' <param name="mark">室内記号</param>
    ''' <returns>パイプ情報</returns>
    Private Function getTCCPipeInfo(ByVal dxIF As IndoorUnit, ByVal mark As GlobalModule.DxInnerMark) As PipeInfo
        getTCCPipeInfo = Nothing
        ' Each call returns a new `PipeInfo`, so every slot in the dictionaries and lists is a
        ' separate object that is never Nothing.
        getTCCPipeInfo = New PipeInfo
        ' `NonDefineMark` yields empty diameter and length text without reading the unit's tube
        ' data.
        If mark = GlobalModule.DxInnerMark.NonDefineMark Then
            getTCCPipeInfo.Diameter = ""
            getTCCPipeInfo.Length = ""
        Else
            ' The diameter text comes from the unit for this mark, using the document and the " /
            ' " separator passed here.
            getTCCPipeInfo.Diameter = dxIF.GetDxInnerTubeText(mark, _document, " / ", True)
            ' The length comes from the tube stored for the same mark and is formatted by
            ' `getLengthStr`, so both strings describe the same tube.
            getTCCPipeInfo.Length = getLengthStr(dxIF.GetDxInnerTube(mark).Length)
        End If
    End Function

#Region "長さ関連"

    ''' <summary>
    ''' 長さの文字列取得
    ''' </summary>
    ''' <returns>長さの文字列</returns>
    Private Function getLengthStr(ByVal length As Decimal) As String
        ' The base-unit length is converted to the document's small length unit and formatted with
        ' at least one integer digit and two decimals, then the unit text is appended. For
        ' example, 1.5 becomes "1.50" and 12 becomes "12.00", each followed by `_lngUnitStr`.
        Return _document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.LengthSmall, length).ToString("#0.00") + _lngUnitStr
    End Function

#End Region

End Class
