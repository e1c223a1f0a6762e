' Validates a tubing system that mixes direct-expansion interface types and adds Critical system
' errors to _tubingSystem.ErrorLists. A first check, for selectable-region TCTC systems under DDC
' zoning, reports when some indoor unit's DxType is not TCC. When IsMixedDxInterFace is set, one
' pass over the indoor units fills capacity-code lists, counters and three CountChecker buckets,
' and the later checks only read these, so that pass must finish first. Selectable-region TCTC
' systems then get kit-type, controller, capacity-limit and inner-tube length checks; other
' systems get a TCC capacity-mix check and a TCEU kit tube-length check. Each error takes its text
' from _langUty into the shared _descStr and _advStr fields, which are overwritten before every
' Add.
Imports System.Text
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class TubingSystemErrorCheck
#Region "混合型DX"
    ''' <summary>
    ''' 混合型DXチェック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Errorcheck_MixedDxTA()

        '地域チェック
        If GlobalModule.SelectableDxRegion = True AndAlso _tubingSystem.DxIfType = DxIFType.TCTC AndAlso _tubingSystem.ZoningTemperatureControl = ZoningTempControls.DDC Then
            'TCTCだとすべてTCC
            If _tubingSystem.IndoorUnits.Where(Function(iu) iu.DxType = DxIFType.TCC).Count <> _tubingSystem.IndoorUnits.Count Then
                ' Reached only when the count of units with DxType TCC differs from the total unit
                ' count. The description is set here and the advice is built below, because the
                ' advice needs the list of offending division types.
                _descStr = _langUty.GetString("D0063M0072")
                ' Collects each distinct division that is neither TCC nor TCEU. Units with no
                ' MasterDivision are skipped, and Contains keeps a division from being listed
                ' twice when several units share it.
                Dim texts As New List(Of FixedIndoorUnitDivision)
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    If iu.MasterDivision Is Nothing Then
                        Continue For
                    End If
                    If texts.Contains(iu.MasterDivision) = True Then
                        Continue For
                    End If
                    If iu.MasterDivision.TypeEnum = VALVIRIO.SystemDrawing.Model.SystemTypeKeys.TCC OrElse iu.MasterDivision.TypeEnum = VALVIRIO.SystemDrawing.Model.SystemTypeKeys.TCEU Then
                        Continue For
                    End If

                    texts.Add(iu.MasterDivision)
                Next

                ' Sorting by Order makes the listed type names follow a fixed order instead of the
                ' order the units were placed in.
                Dim divisions = From text In texts Order By text.Order
                Dim typeText As String = ""
                For Each div As FixedIndoorUnitDivision In divisions
                    ' The first name gets no separator. For example, divisions "B" (Order 1) and
                    ' "A" (Order 2) produce "B, A". If no division qualifies, typeText stays empty
                    ' and is still passed to the message.
                    If typeText = "" Then
                        typeText &= div.TypeName
                    Else
                        typeText &= ", " & div.TypeName
                    End If
                Next

                ' ReplaceErrorText fills the placeholder in the advice message with the
                ' comma-separated type names.
                _advStr = _langUty.GetString("D0063M0410")
                _advStr = ReplaceErrorText(_advStr, typeText)

                ' The error is attached to the first unit that has no Master or whose
                ' Master.SpecialActionKey is not 16. If every unit has key 16, targetIU stays
                ' Nothing and the error is added with no unit.
                Dim targetIU As IndoorUnit = Nothing
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    If iu.Master IsNot Nothing AndAlso iu.Master.SpecialActionKey = 16 Then
                        Continue For
                    End If
                    targetIU = iu
                    Exit For
                Next

                ' Add returns the new error item, so SubMessage is set on that same item in one
                ' statement.
                _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, targetIU).SubMessage = _advStr
            End If
        End If

        'TCEU-TCC 混合型 TCEU側の配管長チェック
        If _tubingSystem.IsMixedDxInterFace Then
            ' These counters, lists and buckets are filled in the single loop below and read only
            ' after it. Units that fail TCC_Check or have a small capacity code never reach the
            ' capacity lists.
            Dim iuCount_Whole_TCEU As Integer = 0
            Dim iuCount_Whole_TCC As Integer = 0
            Dim masterIUWhole_TCC As IndoorUnit = Nothing
            Dim masterIUWhole_TCEU As IndoorUnit = Nothing
            Dim max_Whole_TCC As Decimal = 0
            Dim max_Whole_TCEU As Decimal = 0
            Dim MaxIus_Whole_TCC_10 As New List(Of IndoorUnit)
            Dim MaxIus_Whole_TCC_15 As New List(Of IndoorUnit)
            Dim MaxIus_Whole_TCC_20 As New List(Of IndoorUnit)
            Dim MaxIus_Whole_TCC_Over25 As New List(Of IndoorUnit)
            ' Each CountChecker gets the unit's capacity code as the value and the unit itself as
            ' the object. Later queries read totals, counts and a matching unit back from them.
            Dim MaxIusCC_TCTC_Base As New CountChecker
            Dim MaxIusCC_TCTC_Branch1 As New CountChecker
            Dim MaxIusCC_TCTC_Branch2_Over As New CountChecker
            ' Each unit is counted by its division type. TCC units with CapacityCode above 10 that
            ' pass TCC_Check are counted and bucketed. TCC units with a code of 10 or less add
            ' their code to max_Whole_TCC. Every non-TCC unit adds to the TCEU totals.
            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                'TCEU-TCC 混合型 TCEU側の配管長チェック
                If iu.MasterDivision.TypeEnum = VALVIRIO.SystemDrawing.Model.SystemTypeKeys.TCC Then
                    'TCC
                    If iu.Master.CapacityCode > 10 Then
                        '接続タイプによってキット能力が設定される為10以下だとZero
                        If TCC_Check() = True Then
                            '容量コード
                            Select Case iu.Master.CapacityCode
                                ' Codes 16, 18 and 20 each get their own list; any other code
                                ' above 10 goes to the Over25 list. These lists drive the "all the
                                ' same capacity" test in the non-TCTC branch.
                                Case 16
                                    MaxIus_Whole_TCC_10.Add(iu)
                                Case 18
                                    MaxIus_Whole_TCC_15.Add(iu)
                                Case 20
                                    MaxIus_Whole_TCC_20.Add(iu)
                                Case Else
                                    MaxIus_Whole_TCC_Over25.Add(iu)
                            End Select
                            ' Counted only inside the TCC_Check branch, so iuCount_Whole_TCC
                            ' always equals the sum of the four list counts.
                            iuCount_Whole_TCC += 1
                            If masterIUWhole_TCC Is Nothing Then
                                masterIUWhole_TCC = iu
                            End If
                        End If
                    Else
                        ' Small-code TCC units are summed here, and the first such unit is kept in
                        ' masterIUWhole_TCEU, not in masterIUWhole_TCC.
                        max_Whole_TCC += iu.Master.CapacityCode
                        If masterIUWhole_TCEU Is Nothing Then
                            masterIUWhole_TCEU = iu
                        End If
                    End If
                Else
                    'TCEU
                    max_Whole_TCEU += iu.Master.CapacityCode
                    iuCount_Whole_TCEU += 1
                End If
#Region "TCTC混合型 TCEU情報設定"
                ' Runs for each unit in the same loop, so the buckets see exactly the same units
                ' as the counters above.
                If _tubingSystem.DxIfType = DxIFType.TCTC Then
                    '混合型TCTCの場合、TCEU情報も設定する
                    If iu.MasterDivision.TypeEnum = VALVIRIO.SystemDrawing.Model.SystemTypeKeys.TCC Then
                        ' TCC divisions with Key 29 or 32 go to the Base bucket and other TCC
                        ' divisions go to Branch1. Non-TCC divisions other than TCEU go to
                        ' Branch2_Over, and TCEU divisions are not bucketed at all.
                        If iu.MasterDivision.Key = 29 OrElse iu.MasterDivision.Key = 32 Then
                            MaxIusCC_TCTC_Base.AddItem(iu.Master.CapacityCode, iu)
                        Else
                            MaxIusCC_TCTC_Branch1.AddItem(iu.Master.CapacityCode, iu)
                        End If
                    ElseIf iu.MasterDivision.TypeEnum <> VALVIRIO.SystemDrawing.Model.SystemTypeKeys.TCEU Then
                        MaxIusCC_TCTC_Branch2_Over.AddItem(iu.Master.CapacityCode, iu)
                    End If
                End If
#End Region
            Next
            '室内機単体台数と合計容量
            If SelectableDxRegion() = True AndAlso _tubingSystem.DxIfType = DxIFType.TCTC Then
                ' Sums the Base and Branch1 totals queried with threshold 0. This total, together
                ' with the Branch2_Over total on the next line, decides the TF/DDC_TF
                ' division-type error further down.
                Dim TCTC_MixIU_C10_TotalCount As Integer = _
                    MaxIusCC_TCTC_Base.GetTotalValueOrOver(0) + MaxIusCC_TCTC_Branch1.GetTotalValueOrOver(0)
                Dim TCTC_MixIU_C0_Over_TotalCount As Integer = MaxIusCC_TCTC_Branch2_Over.GetTotalValueOrOver(0)
                ' The kit-type conflict checks below run only under DDC zoning. The TF/DDC_TF
                ' checks follow in a separate If, so exactly one of the two zoning paths can
                ' report controller errors.
                If _tubingSystem.ZoningTemperatureControl = ZoningTempControls.DDC Then
                    Dim TCTC_MixIU_C10_Under_TotalCount As Integer = _
                        MaxIusCC_TCTC_Base.GetTotalValueOrUnder(10) + MaxIusCC_TCTC_Branch1.GetTotalValueOrUnder(10)
                    Dim TCTC_MixIU_C0_Under10_TotalCount As Integer = MaxIusCC_TCTC_Branch2_Over.GetTotalValueOrUnder(10)
                    Dim TCTC_MixIU_C16_Over_TotalCount As Integer = _
                        MaxIusCC_TCTC_Base.GetTotalValueOrOver(16) + MaxIusCC_TCTC_Branch1.GetTotalValueOrOver(16)
                    Dim TCTC_MixIU_Over10_TotalCount As Integer = MaxIusCC_TCTC_Branch2_Over.GetTotalValueOver(10)
                    Dim TCTC_MixIU_C1016_TotalCount As Integer =
                                     MaxIusCC_TCTC_Base.GetTotalValueOrOver(0) + MaxIusCC_TCTC_Branch1.GetTotalValueOrOver(0)
                    Dim TCTC_MixIU_C1016_Count As Integer =
                                     MaxIusCC_TCTC_Base.GetCountOrOver(0)
                    Dim TCTC_MixIU_C0_Over_Key As Integer = Convert.ToInt32(MaxIusCC_TCTC_Branch2_Over.GetTotalKeyOrOver(0))
                    Dim Normal3CCont As Integer = 0 'SSU-120

                    'SSX-40
                    Dim DoubleFlow5CCont As Integer = 0
                    'SSU-160
                    Dim DoubleFlow3CCont As Integer = 0
                    Dim DoubleFlow4CSSV As String = ""
                    ' Counts the DX kit detail types used by units whose Master.SpecialActionKey
                    ' is 16, using the first valve kit code of each kit detail.
                    For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                        If iu.Master IsNot Nothing AndAlso iu.Master.SpecialActionKey = 16 Then
                            ' The kit detail is looked up by Master.Key. Units with no matching
                            ' detail are skipped, so they count toward none of the three totals.
                            Dim dxKitDetail As FixedDXKit_Detail = FixedDatas.DXKit_Details.GetItem(iu.Master.Key)
                            If dxKitDetail Is Nothing Then
                                Continue For
                            End If
                            Select Case dxKitDetail.ValveKit1
                                Case 203, 205 'SSU-120 SSU-120C
                                    Normal3CCont += 1
                                ' When several kits in this group carry valves, each one
                                ' overwrites DoubleFlow4CSSV, so the advice shows the valve model
                                ' of the last such kit in unit order.
                                Case 204, 206 'SSU-160 SSU-160C
                                    DoubleFlow3CCont += 1
                                    If dxKitDetail.Valves.Any = True Then
                                        DoubleFlow4CSSV = dxKitDetail.Valves(0).ModelName
                                    End If
                                ' Every valve kit code other than the four listed falls here,
                                ' including codes this loop has never seen.
                                Case Else
                                    DoubleFlow5CCont += 1
                            End Select
                        End If
                    Next
                    Dim existTypeCount As Integer = 0
                    If Normal3CCont >= 1 Then
                        existTypeCount += 1
                    End If
                    If DoubleFlow3CCont >= 1 Then
                        existTypeCount += 1
                    End If
                    ' An error is raised when both kit groups appear in the same system. One unit
                    ' of each is enough.
                    If Normal3CCont > 0 AndAlso DoubleFlow3CCont > 0 Then
                        _descStr = _langUty.GetString("D0063M0078")
                        _advStr = _langUty.GetString("D0063M0438")
                        ' The error is pinned on a Base unit above capacity 10, or on a Branch1
                        ' unit if Base returns nothing. If neither bucket has such a unit, the
                        ' error is added with no unit.
                        Dim targetIU As Object = MaxIusCC_TCTC_Base.GetObjectOver(10)
                        'SSU-120はTCEは接続できません。SSVのみになります。

                        masterIUWhole_TCC = TryCast(targetIU, IndoorUnit)
                        If targetIU Is Nothing Then
                            masterIUWhole_TCC = TryCast(MaxIusCC_TCTC_Branch1.GetObjectOver(10), IndoorUnit)
                        End If
                        _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError,
                                                     _descStr, ErrorLevelKeys.Critical, masterIUWhole_TCC).SubMessage = _advStr

                    End If

                    ' Raised when the second kit group is present and the Branch2_Over bucket
                    ' reports a positive total. The advice text gets the valve model name found
                    ' above, which is empty if no such kit had valves.
                    If DoubleFlow3CCont > 0 AndAlso TCTC_MixIU_C0_Over_TotalCount > 0 Then
                        _descStr = _langUty.GetString("D0063M0190")
                        _advStr = _langUty.GetString("D0063M0439")
                        _advStr = ReplaceErrorText(_advStr, DoubleFlow4CSSV)
                        masterIUWhole_TCC = TryCast(MaxIusCC_TCTC_Branch2_Over.GetObjectOver(10), IndoorUnit)
                        _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError,
                                                     _descStr, ErrorLevelKeys.Critical, masterIUWhole_TCC).SubMessage = _advStr
                    End If

                End If
                ' Under TF or DDC_TF zoning, a system with a positive Base/Branch1 total and a
                ' positive Branch2_Over total gets the division-type error. It uses the same
                ' name-list builder as the first check, but a different advice message.
                If _tubingSystem.ZoningTemperatureControl = ZoningTempControls.TF OrElse _tubingSystem.ZoningTemperatureControl = ZoningTempControls.DDC_TF Then
                    If TCTC_MixIU_C10_TotalCount > 0 AndAlso TCTC_MixIU_C0_Over_TotalCount > 0 Then
                        'MPU不足
                        _descStr = _langUty.GetString("D0063M0072")

                        ' Same rules as the first list: skip units with no division, skip
                        ' duplicates, skip TCC and TCEU divisions.
                        Dim texts As New List(Of FixedIndoorUnitDivision)
                        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                            If iu.MasterDivision Is Nothing Then
                                Continue For
                            End If
                            If texts.Contains(iu.MasterDivision) = True Then
                                Continue For
                            End If
                            If iu.MasterDivision.TypeEnum = VALVIRIO.SystemDrawing.Model.SystemTypeKeys.TCC OrElse
                                iu.MasterDivision.TypeEnum = VALVIRIO.SystemDrawing.Model.SystemTypeKeys.TCEU Then
                                Continue For
                            End If
                            texts.Add(iu.MasterDivision)
                        Next

                        Dim divisions = From text In texts Order By text.Order
                        Dim typeText As String = ""
                        For Each div As FixedIndoorUnitDivision In divisions
                            If typeText = "" Then
                                typeText &= div.TypeName
                            Else
                                typeText &= ", " & div.TypeName
                            End If
                        Next

                        _advStr = _langUty.GetString("D0063M0409")
                        _advStr = ReplaceErrorText(_advStr, typeText)
                        ' The error is attached to whatever unit the Branch2_Over bucket returns
                        ' for threshold 0.
                        masterIUWhole_TCC = TryCast(MaxIusCC_TCTC_Branch2_Over.GetObject(0), IndoorUnit)
                        _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError,
                                                     _descStr, ErrorLevelKeys.Critical, masterIUWhole_TCC).SubMessage = _advStr
                    End If
                    '制御器個数チェック
                    For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                        ' Only the first qualifying unit whose kit detail lists two or more
                        ' controllers is reported, because Exit For stops the scan. A system with
                        ' several such units therefore gets one error.
                        If iu.Master IsNot Nothing AndAlso iu.Master.SpecialActionKey = 16 Then
                            '制御配管が2個以上ある場合
                            If FixedDatas.DXKit_Details.GetItem(iu.Master.Key).Controllers.Count >= 2 Then
                                _descStr = _langUty.GetString("D0063M0086")
                                _advStr = _langUty.GetString("D0063M0087")
                                _advStr = ReplaceErrorText(_advStr, "", "1")
                                _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, iu).SubMessage = _advStr
                                Exit For
                            End If
                        End If
                    Next
                ElseIf _tubingSystem.ZoningTemperatureControl = ZoningTempControls.DDC Then
                    '制御器個数チェック
                    For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                        ' Same controller check as the TF branch, repeated for DDC zoning. Other
                        ' zoning values get no controller check.
                        If iu.Master IsNot Nothing AndAlso iu.Master.SpecialActionKey = 16 Then
                            '制御配管が2個以上ある場合
                            If FixedDatas.DXKit_Details.GetItem(iu.Master.Key).Controllers.Count >= 2 Then
                                _descStr = _langUty.GetString("D0063M0086")
                                _advStr = _langUty.GetString("D0063M0087")
                                _advStr = ReplaceErrorText(_advStr, "", "1")
                                _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, iu).SubMessage = _advStr
                                Exit For
                            End If
                        End If
                    Next
                End If

                ' A value of -1 means no limit applies. It stays -1 when SystemDivision is
                ' Nothing, when the category is not listed, or when a listed category uses a
                ' zoning value other than DDC, TF or DDC_TF. In those cases the check below is
                ' skipped.
                Dim LiqPipeSize_RestrictionMix As Decimal = -1
                ' The isUtypeDxKit0to10 flag takes precedence over the category table and sets the
                ' limit to 40 whatever the category.
                If _tubingSystem.isUtypeDxKit0to10 Then
                    LiqPipeSize_RestrictionMix = 40
                Else
                    If _tubingSystem.SystemDivision IsNot Nothing _
                        Then
                        Select Case _tubingSystem.SystemDivision.SystemCategoryKey
                            Case SystemTypeKeys.SMMS_Infinity_SystemCategory, SystemTypeKeys.XCT_CoolingOnly,
                                 SystemTypeKeys.XCT_HeatPump, SystemTypeKeys.SMMS_u_SystemCategory,
                                 SystemTypeKeys.SMMS_u_Classic_SystemCategory
                                ' For these categories the limit depends on zoning: 120 for DDC
                                ' and 40 for TF or DDC_TF.
                                If _tubingSystem.ZoningTemperatureControl = ZoningTempControls.DDC Then
                                    LiqPipeSize_RestrictionMix = 120
                                ElseIf _tubingSystem.ZoningTemperatureControl = ZoningTempControls.TF _
                                    OrElse _tubingSystem.ZoningTemperatureControl = ZoningTempControls.DDC_TF Then
                                    LiqPipeSize_RestrictionMix = 40
                                End If
                            Case SystemTypeKeys.SMMS_e, SystemTypeKeys.SMMS_7
                                LiqPipeSize_RestrictionMix = 60
                            Case SystemTypeKeys.SHRM_e, SystemTypeKeys.XCT_HeatRecovery
                                LiqPipeSize_RestrictionMix = 10
                        End Select

                    End If
                End If
                ' Example: an SMMS_e system gets a limit of 60. A Base or Branch1 unit whose
                ' capacity code is above 60 makes that bucket's total above 60 positive, which
                ' raises the error with "60" in the advice text.
                If LiqPipeSize_RestrictionMix > Decimal.Zero Then

                    If MaxIusCC_TCTC_Base.GetTotalValueOver(LiqPipeSize_RestrictionMix) > 0 OrElse MaxIusCC_TCTC_Branch1.GetTotalValueOver(LiqPipeSize_RestrictionMix) > 0 Then
                        _descStr = _langUty.GetString("D0063M0281")
                        _advStr = _langUty.GetString("D0063M0282")
                        _advStr = ReplaceErrorText(_advStr, LiqPipeSize_RestrictionMix.ToString)
                        ' As in the kit-type check, the Base bucket is tried first and Branch1 is
                        ' the fallback for choosing which unit the error points at.
                        masterIUWhole_TCC = TryCast(MaxIusCC_TCTC_Base.GetObjectOver(LiqPipeSize_RestrictionMix), IndoorUnit)
                        If masterIUWhole_TCC Is Nothing Then
                            masterIUWhole_TCC = TryCast(MaxIusCC_TCTC_Branch1.GetObjectOver(LiqPipeSize_RestrictionMix), IndoorUnit)
                        End If
                        _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError,
                                                     _descStr, ErrorLevelKeys.Critical, masterIUWhole_TCC).SubMessage = _advStr
                    End If
                End If

                'TCTC 混合型 TCEU側の配管長チェック
                For Each iu As IndoorUnit In (From iu2 In _tubingSystem.IndoorUnits Where iu2.DxType = DxIFType.TCTC AndAlso iu2.DxPatternType = DxIFType.TCC)
                    'TCC側のDxTubeケーシングの配管長が10m以下
                    Dim length_TubeOver As Boolean = False
                    Dim length_Value As Decimal = Decimal.Zero

                    ' Kept as Double, so each Decimal tube length is converted with CDbl before
                    ' the comparison.
                    Dim length_DefaultValue As Double = 10.0


                    For Each mark As DxInnerMark In iu.DxDetailTubes.Keys
                        Select Case mark
                            Case DxInnerMark.TCC1_AhuToKit, DxInnerMark.TCC2_AhuToBranch, _
                                 DxInnerMark.TCC2_GasConnect_Kit1, DxInnerMark.TCC2_GasConnect_Kit2, _
                                 DxInnerMark.TCC3_BranchToAhu1, DxInnerMark.TCC3_BranchToAhu2, _
                                 DxInnerMark.TCC3_GasConnect_Kit1, DxInnerMark.TCC3_GasConnect_Kit2, _
                                 DxInnerMark.TCC4_GasBranchUpToAhu1, DxInnerMark.TCC4_GasBranchUpToBranchDown, _
                                 DxInnerMark.TCC4_GasBranchDownToAhu2, DxInnerMark.TCC4_GasBranchDownToAhu3, _
                                 DxInnerMark.TCC4_GasConnect_Kit1, DxInnerMark.TCC4_GasConnect_Kit2, DxInnerMark.TCC4_GasConnect_Kit3
                                Dim tube As IndoorUnit.DxInnerTube = iu.DxDetailTubes(mark)
                                If CDbl(tube.Length) > length_DefaultValue Then
                                    length_TubeOver = True
                                    length_Value = tube.Length
                                    ' Exit For inside Select Case leaves the For Each loop, so
                                    ' only the first over-length tube is reported for each unit.
                                    Exit For
                                End If
                            Case DxInnerMark.TCC2_LiqConnect_Kit1, DxInnerMark.TCC2_LiqConnect_Kit2, _
                                DxInnerMark.TCC3_LiqConnect_Kit1, DxInnerMark.TCC3_LiqConnect_Kit2, _
                                DxInnerMark.TCC4_LiqBranchUp_AhuToBranchDown, DxInnerMark.TCC4_LiqBranchDown_ToAhu2, _
                                DxInnerMark.TCC4_LiqBranchDown_ToAhu3, DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown, _
                                DxInnerMark.TCC4_LiqConnect_Kit1, DxInnerMark.TCC4_LiqConnect_Kit2, _
                                DxInnerMark.TCC4_LiqConnect_Kit3
                                Continue For
                        End Select
                    Next
                    If length_TubeOver = True Then
                        _descStr = _langUty.GetString("D0063M0316")
                        ' Both lengths are held in base units and converted to the user's display
                        ' unit, with the unit text, before they are put into the message.
                        Dim value1 As String = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, length_Value)
                        Dim value2 As String = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, length_DefaultValue)
                        Dim uValueText = _unitSet.GetUnitText(PhysicalUnitType.Length)
                        _advStr = ReplaceErrorText(_langUty.GetString("D0063M0317"), value1, value2)
                        _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError,
                                                     _descStr, ErrorLevelKeys.Critical, iu).SubMessage = _advStr
                    End If
                Next

                ' For TCTC-pattern kit units, up to three scans check inner tubes against 10. Each
                ' later scan runs only if the earlier ones found nothing, so each unit gets at
                ' most one error.
                For Each iu As IndoorUnit In (From iu2 In _tubingSystem.IndoorUnits Where iu2.IsDxKit = True AndAlso iu2.DxType = DxIFType.TCTC AndAlso iu2.DxPatternType = DxIFType.TCTC)
                    Dim length_TubeOver As Boolean = False
                    Dim length_Value As Decimal = Decimal.Zero

                    Dim length_DefaultValue As Double = 10.0
                    '親管下流(①)(TCTC-5内径が25mm以上)
                    If iu.DxDetailTubes.ContainsKey(DxInnerMark.V4TCTC_Br1_to_AHU1) Then
                        For Each mark As KeyValuePair(Of GlobalModule.DxInnerMark, IndoorUnit.DxInnerTube) In iu.DxDetailTubes
                            Select Case mark.Key
                                'Exlude TCTC5
                                Case GlobalModule.DxInnerMark.TCTC5_Br1_to_Br2_Gas To GlobalModule.DxInnerMark.TCTC5_Br4_to_Dx5_Liq
                                    Continue For
                            End Select

                            If CDbl(mark.Value.Length) > length_DefaultValue Then
                                length_TubeOver = True
                                length_Value = mark.Value.Length
                                Exit For
                            End If
                        Next
                    End If
                    If length_TubeOver = False Then
                        ' Second scan, for TCTC5 layouts. Case branches holding Continue For skip
                        ' those tubes. In VB an empty Case body does not fall through, so marks
                        ' with empty bodies (such as TCTC5_Br1_to_Br3_Gas) are checked, and so is
                        ' any mark not listed at all.
                        If iu.DxDetailTubes.ContainsKey(DxInnerMark.TCTC5_Br1_to_Br2_Gas) Then
                            For Each mark As KeyValuePair(Of GlobalModule.DxInnerMark, IndoorUnit.DxInnerTube) In iu.DxDetailTubes
                                Select Case mark.Key
                                    'TCTC5 親管下流(①)(TCTC-5内径が25mm以上)
                                    Case DxInnerMark.TCTC5_Br1_to_Br2_Liq
                                        Continue For
                                        'TCTC5
                                    Case DxInnerMark.TCTC5_Br1_to_Br3_Gas
                                    Case DxInnerMark.TCTC5_Br1_to_Br3_Liq
                                        Continue For
                                    Case DxInnerMark.TCTC5_Br2_to_Br4_Gas
                                    Case DxInnerMark.TCTC5_Br2_to_Br4_Liq
                                        Continue For
                                    Case DxInnerMark.TCTC5_Br3_to_Dx1_Liq
                                        Continue For
                                    Case DxInnerMark.TCTC5_Br3_to_AHU1_Gas
                                    Case DxInnerMark.TCTC5_Dx1_to_AHU1_Liq
                                    Case DxInnerMark.TCTC5_Br3_to_Dx2_Liq
                                        Continue For
                                    Case DxInnerMark.TCTC5_Br4_to_Dx3_Liq
                                        Continue For

                                    Case DxInnerMark.TCTC5_Br4_to_Dx4_Liq
                                        Continue For
                                    Case DxInnerMark.TCTC5_Br2_to_Dx5_Liq
                                        Continue For
                                End Select

                                If CDbl(mark.Value.Length) > length_DefaultValue Then
                                    length_TubeOver = True
                                    length_Value = mark.Value.Length
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    If length_TubeOver = False Then
                        ' Third scan, for TCTC6 layouts, uses the same pattern: listed liquid
                        ' marks are skipped, while empty-bodied Case marks and unlisted marks go
                        ' on to the length comparison.
                        If iu.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br1_to_Br2_Gas) Then
                            For Each mark As KeyValuePair(Of GlobalModule.DxInnerMark, IndoorUnit.DxInnerTube) In iu.DxDetailTubes
                                Select Case mark.Key
                                    'TCTC6 親管下流(①)(TCTC-6内径が28.58mm以上) Br①かつ各TCTC-6にのみチェック
                                    Case DxInnerMark.TCTC6_Br1_to_Br2_Liq
                                        Continue For
                                    Case DxInnerMark.TCTC6_Br2_to_Br3_Gas
                                    Case DxInnerMark.TCTC6_Br2_to_Br3_Liq
                                        Continue For
                                    Case DxInnerMark.TCTC6_Br1_to_Br4_Gas
                                    Case DxInnerMark.TCTC6_Br1_to_Br4_Liq
                                        Continue For

                                    Case DxInnerMark.TCTC6_Br2_to_Br5_Gas
                                    Case DxInnerMark.TCTC6_Br2_to_Br5_Liq
                                        Continue For
                                    Case DxInnerMark.TCTC6_Br4_to_Dx1_Liq
                                        Continue For
                                    Case DxInnerMark.TCTC6_Br4_to_AHU1_Gas
                                    Case DxInnerMark.TCTC6_Dx1_to_AHU1_Liq
                                    Case DxInnerMark.TCTC6_Br4_to_Dx2_Liq
                                        Continue For
                                    Case DxInnerMark.TCTC6_Br5_to_Dx3_Liq
                                        Continue For

                                    Case DxInnerMark.TCTC6_Br5_to_Dx4_Liq
                                        Continue For

                                    Case DxInnerMark.TCTC6_Br3_to_Dx5_Liq
                                        Continue For
                                    Case DxInnerMark.TCTC6_Br3_to_Dx6_Liq
                                        Continue For
                                End Select

                                If CDbl(mark.Value.Length) > length_DefaultValue Then
                                    length_TubeOver = True
                                    length_Value = mark.Value.Length
                                    Exit For
                                End If
                            Next
                        End If

                    End If
                    ' Same message building as the TCC-pattern loop: the found length and the 10
                    ' limit, both converted to display units.
                    If length_TubeOver = True Then
                        _descStr = _langUty.GetString("D0063M0316")
                        Dim value1 As String = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, length_Value)
                        Dim value2 As String = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, length_DefaultValue)
                        Dim uValueText = _unitSet.GetUnitText(PhysicalUnitType.Length)
                        _advStr = ReplaceErrorText(_langUty.GetString("D0063M0317"), value1, value2)
                        _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError,
                                                     _descStr, ErrorLevelKeys.Critical, iu).SubMessage = _advStr
                    End If
                Next


            Else
                ' Reached when the region is not selectable or the interface is not TCTC. If any
                ' TCEU unit was counted, the capacity-mix check is skipped entirely; otherwise it
                ' needs at least two qualifying TCC units.
                If iuCount_Whole_TCEU > 0 Then
                ElseIf iuCount_Whole_TCC >= 2 Then
                    ' Europe has no capacity-mix rule. The listed regions apply it, and any other
                    ' region key matches no Case and is not checked.
                    Select Case GetBuildRegionKey()
                        Case FirstRegionKeys.Europe
                        Case FirstRegionKeys.MiddleEast, FirstRegionKeys.Global, FirstRegionKeys.Japanese, FirstRegionKeys.India, FirstRegionKeys.Africa
                            ' No error when every qualifying TCC unit falls in the same one of the
                            ' 16, 18 or 20 lists. When Over25 holds two or more units, the error
                            ' is pinned on its first unit.
                            If MaxIus_Whole_TCC_10.Count = iuCount_Whole_TCC _
                                OrElse MaxIus_Whole_TCC_15.Count = iuCount_Whole_TCC _
                                OrElse MaxIus_Whole_TCC_20.Count = iuCount_Whole_TCC Then
                                'TCCが全て同じならとくにエラーにしない
                            ElseIf MaxIus_Whole_TCC_Over25.Count >= 2 Then
                                'TCC 容量コード以外すべて同じ
                                _descStr = _langUty.GetString("D0063M0078")
                                Dim errorListItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError,
                                                                                                 _descStr, ErrorLevelKeys.Critical, MaxIus_Whole_TCC_Over25(0))
                                _advStr = _langUty.GetString("D0063M0079")
                                errorListItem.SubMessage = _advStr
                            Else
                                ' Pins the mixed-capacity error on the first unit of a list that
                                ' holds some but not all units, trying Over25, then 20, 15 and 10.
                                ' Example: codes 16, 16 and 18 give counts 2/1/0/0, so the code-18
                                ' unit is chosen.
                                If MaxIus_Whole_TCC_Over25.Count > 0 AndAlso MaxIus_Whole_TCC_Over25.Count < iuCount_Whole_TCC Then
                                    masterIUWhole_TCC = MaxIus_Whole_TCC_Over25(0)
                                ElseIf MaxIus_Whole_TCC_20.Count > 0 AndAlso MaxIus_Whole_TCC_20.Count < iuCount_Whole_TCC Then
                                    masterIUWhole_TCC = MaxIus_Whole_TCC_20(0)
                                ElseIf MaxIus_Whole_TCC_15.Count > 0 AndAlso MaxIus_Whole_TCC_15.Count < iuCount_Whole_TCC Then
                                    masterIUWhole_TCC = MaxIus_Whole_TCC_15(0)
                                ElseIf MaxIus_Whole_TCC_10.Count > 0 AndAlso MaxIus_Whole_TCC_10.Count < iuCount_Whole_TCC Then
                                    masterIUWhole_TCC = MaxIus_Whole_TCC_10(0)
                                End If

                                _descStr = _langUty.GetString("D0063M0080")
                                Dim errorListItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError,
                                                                                                 _descStr, ErrorLevelKeys.Critical, masterIUWhole_TCC)
                                _advStr = _langUty.GetString("D0063M0081")
                                errorListItem.SubMessage = _advStr
                            End If
                    End Select
                End If

                ' TCEU kit units are checked against a limit of 5. Unlike the TCC checks, every
                ' inner tube is compared, with no mark filtering, and the comparison is done in
                ' Decimal.
                Dim tceuKitUnits = From iu2 In _tubingSystem.IndoorUnits Where iu2.IsDxKit = True AndAlso iu2.DxType = DxIFType.TCEU
                If tceuKitUnits.Any Then
                    For Each iu As IndoorUnit In tceuKitUnits
                        Dim length_TubeOver As Boolean = False
                        Dim length_Value As Decimal = Decimal.Zero

                        Dim length_DefaultValue As Decimal = 5

                        For Each tube As IndoorUnit.DxInnerTube In iu.DxDetailTubes.Values
                            If tube.Length > length_DefaultValue Then
                                length_TubeOver = True
                                length_Value = tube.Length
                                Exit For
                            End If
                        Next
                        If length_TubeOver = True Then
                            _descStr = _langUty.GetString("D0063M0316")
                            ' Here the error item is added first and its SubMessage is filled
                            ' after the lengths are converted for display.
                            Dim errorListItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, iu)
                            Dim value1 = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, length_Value)
                            Dim value2 = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, length_DefaultValue)
                            Dim uValueText = _unitSet.GetUnitText(PhysicalUnitType.Length)
                            _advStr = ReplaceErrorText(_langUty.GetString("D0063M0317"), value1, value2)
                            errorListItem.SubMessage = _advStr
                        End If
                    Next
                End If
            End If
        End If
    End Sub
#End Region

End Class
