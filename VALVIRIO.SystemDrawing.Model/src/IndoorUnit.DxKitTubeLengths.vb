' Computes tube lengths for an indoor unit fitted as a DX kit. It reads per-segment tubes from
' DxDetailTubes and picks which segments count from the draw pattern of the kit's DXKit_Details
' entry, found through the master key. Each length function runs the same guards first and returns
' zero when the unit is not a DX kit, has no master or has no matching entry; it also returns zero
' for any draw pattern its Select Case does not list. One function sums segments, the other three
' take a maximum over single tubes or over summed branch-to-unit paths, and two of them can scale
' their result by a coefficient. FlexAirUseBranch passes a value straight through to a backing
' field of the partial class.
Partial Public Class IndoorUnit
    Inherits SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)

#Region "変数"

#End Region

#Region "プロパティ"

    ''' <summary>DX室内機で、パターン別部材合計長さ取得</summary>
    Function GetDxKitTubeTotalLength()
        ' The running sum starts at zero, and that zero is also what every early exit and every
        ' unlisted draw pattern returns.
        Dim totlaLength As Decimal = 0
        ' Both the DX-kit flag and a master are required, because the master's Key drives the
        ' fixed-data lookup on the next line.
        If Me.IsDxKit = False OrElse (Me._master IsNot Nothing) = False Then Return totlaLength

        ' Looks up the kit's fixed definition by the master key; the draw pattern it carries
        ' decides which tube marks are summed.
        Dim dx = FixedDatas.DXKit_Details.GetItem(Me._master.Key)

        ' If no fixed entry exists for this key, the method returns zero rather than raising an
        ' error.
        If dx Is Nothing Then Return totlaLength

        Dim drawPattern As DxDrawPatterns = dx.DrawPattern

        Select Case drawPattern
            Case DxDrawPatterns.TCEU '5-1.TCEU接続(3mm用)
                ' TCEU kits are summed only when the interface type is TCTC; any other type leaves
                ' the total at zero.
                If (Me.DxType = DxIFType.TCTC) Then
                    ' Iterates the underlying enum values from Connect_Kit1 through
                    ' BranchToBranchBD. Every mark declared between them in DxInnerMark counts, so
                    ' reordering or inserting enum members changes the sum. Marks with no tube are
                    ' skipped.
                    For i = DxInnerMark.Connect_Kit1 To DxInnerMark.BranchToBranchBD
                        If (Me.DxDetailTubes.ContainsKey(i)) Then
                            Dim tube = Me.DxDetailTubes(i)
                            totlaLength += tube.Length
                        End If
                    Next
                End If
                Exit Select
            Case DxDrawPatterns.Pt2_Normal32to40 '2-1,マルチ用(32～40)
                ' The two-tube pattern is all-or-nothing: if either kit tube is missing, the total
                ' stays zero instead of becoming a partial sum.
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC2_LiqConnect_Kit1) AndAlso Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC2_LiqConnect_Kit2)) Then

                    Dim tube1 = Me.DxDetailTubes(DxInnerMark.TCC2_LiqConnect_Kit1)
                    Dim tube2 = Me.DxDetailTubes(DxInnerMark.TCC2_LiqConnect_Kit2)

                    ' Example: kit tubes of 1.5 and 2.0 give a total of 3.5.
                    totlaLength = tube1.Length + tube2.Length

                End If
                Exit Select
            Case DxDrawPatterns.Pt3_Split16to40 '2-1,マルチ用(16～40)
                ' Same all-or-nothing rule as the previous pattern, keyed on the TCC3 marks.
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC3_LiqConnect_Kit1) AndAlso Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC3_LiqConnect_Kit2)) Then

                    Dim tube1 = Me.DxDetailTubes(DxInnerMark.TCC3_LiqConnect_Kit1)
                    Dim tube2 = Me.DxDetailTubes(DxInnerMark.TCC3_LiqConnect_Kit2)

                    totlaLength = tube1.Length + tube2.Length


                End If
                Exit Select
            Case DxDrawPatterns.Pt4_Split48to60 '2-1,マルチ用(48～60)
                ' All four TCC4 tubes must exist, including the segment between the upper and
                ' lower liquid branches; if any one is missing, the total stays zero.
                If ( _
                            Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC4_LiqConnect_Kit1) AndAlso
                            Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC4_LiqConnect_Kit2) AndAlso
                            Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC4_LiqConnect_Kit3) AndAlso
                            Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown)) Then

                    Dim tube1 = Me.DxDetailTubes(DxInnerMark.TCC4_LiqConnect_Kit1)
                    Dim tube2 = Me.DxDetailTubes(DxInnerMark.TCC4_LiqConnect_Kit2)
                    Dim tube3 = Me.DxDetailTubes(DxInnerMark.TCC4_LiqConnect_Kit3)
                    Dim tube4 = Me.DxDetailTubes(DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown)

                    totlaLength = tube1.Length + tube2.Length + tube3.Length + tube4.Length

                End If
                Exit Select
            Case DxDrawPatterns.Utype_4Valve

                ' Adds every present tube whose mark lies in the V4TCTC range by enum order, with
                ' no per-mark filter, whereas the five- and six-valve cases below filter by mark.
                For i = DxInnerMark.V4TCTC_Br1_to_Br2_liq To DxInnerMark.V4TCTC_Br3_to_Dx4
                    If (Me.DxDetailTubes.ContainsKey(i) = True) Then
                        totlaLength += Me.DxDetailTubes(i).Length
                    End If
                Next


            Case DxDrawPatterns.Utype_5Valve

                ' Walks the enum range but adds only the eight liquid segments named in the inner
                ' Case; any other mark met in the range is skipped by Continue For.
                For i = DxInnerMark.TCTC5_Br1_to_Br2_Liq To DxInnerMark.TCTC5_Br2_to_Dx5_Liq
                    Select Case (i)
                        Case DxInnerMark.TCTC5_Br1_to_Br2_Liq, DxInnerMark.TCTC5_Br1_to_Br3_Liq,
                             DxInnerMark.TCTC5_Br2_to_Br4_Liq, DxInnerMark.TCTC5_Br3_to_Dx1_Liq,
                             DxInnerMark.TCTC5_Br3_to_Dx2_Liq, DxInnerMark.TCTC5_Br4_to_Dx3_Liq,
                             DxInnerMark.TCTC5_Br4_to_Dx4_Liq, DxInnerMark.TCTC5_Br2_to_Dx5_Liq

                            ' Example: if only segments of 1, 2 and 0.5 are present, the total is
                            ' 3.5; absent segments add nothing.
                            If (Me.DxDetailTubes.ContainsKey(i) = True) Then
                                totlaLength += Me.DxDetailTubes(i).Length
                            End If

                            Exit Select
                        Case Else
                            Continue For
                    End Select
                Next

            Case DxDrawPatterns.Utype_6Valve

                ' Same filtering as the five-valve case, using the ten TCTC6 liquid segments.
                For i = DxInnerMark.TCTC6_Br1_to_Br2_Liq To DxInnerMark.TCTC6_Br3_to_Dx6_Liq
                    Select Case (i)
                        Case DxInnerMark.TCTC6_Br1_to_Br2_Liq, DxInnerMark.TCTC6_Br2_to_Br3_Liq,
                             DxInnerMark.TCTC6_Br1_to_Br4_Liq, DxInnerMark.TCTC6_Br2_to_Br5_Liq,
                             DxInnerMark.TCTC6_Br4_to_Dx1_Liq, DxInnerMark.TCTC6_Br4_to_Dx2_Liq,
                             DxInnerMark.TCTC6_Br5_to_Dx3_Liq, DxInnerMark.TCTC6_Br5_to_Dx4_Liq,
                             DxInnerMark.TCTC6_Br3_to_Dx5_Liq, DxInnerMark.TCTC6_Br3_to_Dx6_Liq

                            If (Me.DxDetailTubes.ContainsKey(i) = True) Then
                                totlaLength += Me.DxDetailTubes(i).Length
                            End If

                            Exit Select
                        Case Else
                            Continue For
                    End Select
                Next
        End Select

        Return totlaLength

    End Function

    ''' <summary>DX室内機で、一番遠い部材長さ取得</summary>
    Function GetDxKitTubeFarthestLength(equivalent As Boolean, Optional coef As Decimal = 0)
        ' Holds the result, which stays zero after the guards and for unlisted patterns; it is
        ' scaled only at the very end.
        Dim farthestLength As Decimal = 0
        If Me.IsDxKit = False OrElse (Me._master IsNot Nothing) = False Then Return farthestLength

        Dim dx = FixedDatas.DXKit_Details.GetItem(Me._master.Key)

        If dx Is Nothing Then Return farthestLength

        Dim drawPattern As DxDrawPatterns = dx.DrawPattern

        Select Case drawPattern

            Case DxDrawPatterns.TCEU '5-1.接続キット(TCEU-TCTC)

                ' For TCTC TCEU kits the farthest length is the single longest tube in the range,
                ' not a sum along a path.
                If (Me.DxType = DxIFType.TCTC) Then
                    ' Uses the same enum range as the total, so the candidates are exactly the
                    ' tubes the total would add.
                    For i = DxInnerMark.Connect_Kit1 To DxInnerMark.BranchToBranchBD
                        If (Me.DxDetailTubes.ContainsKey(i) = True) Then
                            Dim tube = Me.DxDetailTubes(i)
                            farthestLength = Math.Max(farthestLength, tube.Length)
                        End If

                    Next
                End If

                Exit Select
            Case DxDrawPatterns.Pt2_Normal32to40 '2-1,マルチ用(32～40)
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC2_LiqConnect_Kit1) _
                        AndAlso Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC2_LiqConnect_Kit2)) Then

                    Dim tube1 = Me.DxDetailTubes(DxInnerMark.TCC2_LiqConnect_Kit1)
                    Dim tube2 = Me.DxDetailTubes(DxInnerMark.TCC2_LiqConnect_Kit2)

                    ' With two kit tubes the farthest is simply the longer one; for example, 1.5
                    ' and 2.0 give 2.0.
                    farthestLength = Math.Max(tube1.Length, tube2.Length)

                End If
                Exit Select
            Case DxDrawPatterns.Pt3_Split16to40 '2-1,マルチ用(16～40)


                ' Both TCC3 tubes must be present, otherwise the result stays zero.
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC3_LiqConnect_Kit1) _
                        AndAlso Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC3_LiqConnect_Kit2)) Then

                    Dim tube1 = Me.DxDetailTubes(DxInnerMark.TCC3_LiqConnect_Kit1)
                    Dim tube2 = Me.DxDetailTubes(DxInnerMark.TCC3_LiqConnect_Kit2)

                    farthestLength = Math.Max(tube1.Length, tube2.Length)

                End If

                Exit Select
            Case DxDrawPatterns.Pt4_Split48to60 '2-1,マルチ用(48～60)
                If ( _
                            Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC4_LiqConnect_Kit1) _
                            AndAlso Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC4_LiqConnect_Kit2) _
                            AndAlso Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC4_LiqConnect_Kit3) _
                            AndAlso Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown)) Then

                    Dim tube1 = Me.DxDetailTubes(DxInnerMark.TCC4_LiqConnect_Kit1)
                    Dim tube2 = Me.DxDetailTubes(DxInnerMark.TCC4_LiqConnect_Kit2)
                    Dim tube3 = Me.DxDetailTubes(DxInnerMark.TCC4_LiqConnect_Kit3)
                    Dim tube4 = Me.DxDetailTubes(DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown)

                    ' Kit1 stands alone, while Kit2 and Kit3 each also pass through the segment
                    ' between the liquid branches, so the result is the longest of three paths.
                    ' Example: Kit1 3, Kit2 2, Kit3 4 and a branch segment of 1.5 give max(3, 3.5,
                    ' 5.5) = 5.5.
                    farthestLength = Math.Max( _
                                                    Math.Max(tube1.Length, tube2.Length + tube4.Length), tube3.Length + tube4.Length)

                End If
                Exit Select
            Case DxDrawPatterns.Utype_4Valve
                ' Each distance defaults to zero, so a missing tube contributes nothing to the
                ' path sums below instead of stopping the calculation.
                Dim dstnc_Br1_to_DX1 As Decimal = 0
                Dim dstnc_Br2_to_DX2 As Decimal = 0
                Dim dstnc_Br3_to_DX3 As Decimal = 0
                Dim dstnc_Br3_to_DX4 As Decimal = 0
                Dim dstnc_Br1_to_Br2 As Decimal = 0
                Dim dstnc_Br2_to_Br3 As Decimal = 0
                Dim lenghts = New List(Of Decimal)

                ' Copies each present tube in the range into its named distance; any mark in the
                ' range other than these six is skipped.
                For i = DxInnerMark.V4TCTC_Br1_to_Br2_liq To DxInnerMark.V4TCTC_Br3_to_Dx4
                    If Me.DxDetailTubes.ContainsKey(i) Then
                        Select Case i
                            Case DxInnerMark.V4TCTC_Br1_to_Br2_liq
                                dstnc_Br1_to_Br2 = Me.DxDetailTubes(i).Length
                                Exit Select
                            Case DxInnerMark.V4TCTC_Br2_to_Br3_liq
                                dstnc_Br2_to_Br3 = Me.DxDetailTubes(i).Length
                                Exit Select
                            Case DxInnerMark.V4TCTC_Br1_to_Dx1
                                dstnc_Br1_to_DX1 = Me.DxDetailTubes(i).Length
                                Exit Select
                            Case DxInnerMark.V4TCTC_Br2_to_Dx2
                                dstnc_Br2_to_DX2 = Me.DxDetailTubes(i).Length
                                Exit Select
                            Case DxInnerMark.V4TCTC_Br3_to_DX3
                                dstnc_Br3_to_DX3 = Me.DxDetailTubes(i).Length
                                Exit Select
                            Case DxInnerMark.V4TCTC_Br3_to_Dx4
                                dstnc_Br3_to_DX4 = Me.DxDetailTubes(i).Length
                                Exit Select
                            Case Else
                                Continue For
                        End Select
                    End If
                Next

                ' Builds one path per unit: Dx1 hangs off Br1, Dx2 off Br2, and Dx3 and Dx4 off
                ' Br3, each path adding the branch-to-branch segments on the way. Example: Br1-Br2
                ' 1, Br2-Br3 2, Dx1 3, Dx2 1, Dx3 0.5 and Dx4 1 give paths of 3, 2, 3.5 and 4, so
                ' 4 is returned.
                lenghts.Add(dstnc_Br1_to_DX1)
                lenghts.Add(dstnc_Br1_to_Br2 + dstnc_Br2_to_DX2)
                lenghts.Add(dstnc_Br1_to_Br2 + dstnc_Br2_to_Br3 + dstnc_Br3_to_DX3)
                lenghts.Add(dstnc_Br1_to_Br2 + dstnc_Br2_to_Br3 + dstnc_Br3_to_DX4)

                If lenghts.Count > 0 Then
                    farthestLength = lenghts.Max
                End If

            Case DxDrawPatterns.Utype_5Valve

                ' Zero defaults stand in for absent tubes, so a path with a missing segment is
                ' shortened rather than dropped.
                Dim TCTC5_Br1_to_Br2_Liq As Decimal = 0
                Dim TCTC5_Br1_to_Br3_Liq As Decimal = 0
                Dim TCTC5_Br2_to_Br4_Liq As Decimal = 0
                Dim TCTC5_Br3_to_Dx1_Liq As Decimal = 0
                Dim TCTC5_Br3_to_Dx2_Liq As Decimal = 0
                Dim TCTC5_Br4_to_Dx3_Liq As Decimal = 0
                Dim TCTC5_Br4_to_Dx4_Liq As Decimal = 0
                Dim TCTC5_Br2_to_Dx5_Liq As Decimal = 0

                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC5_Br1_to_Br2_Liq) = True) Then
                    TCTC5_Br1_to_Br2_Liq = Me.DxDetailTubes(DxInnerMark.TCTC5_Br1_to_Br2_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC5_Br1_to_Br3_Liq)) = True Then
                    TCTC5_Br1_to_Br3_Liq = Me.DxDetailTubes(DxInnerMark.TCTC5_Br1_to_Br3_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC5_Br2_to_Br4_Liq)) = True Then
                    TCTC5_Br2_to_Br4_Liq = Me.DxDetailTubes(DxInnerMark.TCTC5_Br2_to_Br4_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC5_Br3_to_Dx1_Liq)) = True Then
                    TCTC5_Br3_to_Dx1_Liq = Me.DxDetailTubes(DxInnerMark.TCTC5_Br3_to_Dx1_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC5_Br3_to_Dx2_Liq)) = True Then
                    TCTC5_Br3_to_Dx2_Liq = Me.DxDetailTubes(DxInnerMark.TCTC5_Br3_to_Dx2_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC5_Br4_to_Dx3_Liq)) = True Then
                    TCTC5_Br4_to_Dx3_Liq = Me.DxDetailTubes(DxInnerMark.TCTC5_Br4_to_Dx3_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC5_Br4_to_Dx4_Liq)) = True Then
                    TCTC5_Br4_to_Dx4_Liq = Me.DxDetailTubes(DxInnerMark.TCTC5_Br4_to_Dx4_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC5_Br2_to_Dx5_Liq)) = True Then
                    TCTC5_Br2_to_Dx5_Liq = Me.DxDetailTubes(DxInnerMark.TCTC5_Br2_to_Dx5_Liq).Length
                End If

                Dim lenghts = New List(Of Decimal)


                ' Five paths: Dx1 and Dx2 reach Br3 from Br1; Dx3 and Dx4 go through Br2 and then
                ' Br4; Dx5 hangs directly off Br2. Example: Br1-Br3 2 plus Br3-Dx1 1 gives 3,
                ' while Br1-Br2 1 plus Br2-Br4 1 plus Br4-Dx3 2 gives 4, so 4 wins.
                lenghts.Add(TCTC5_Br1_to_Br3_Liq + TCTC5_Br3_to_Dx1_Liq)
                lenghts.Add(TCTC5_Br1_to_Br3_Liq + TCTC5_Br3_to_Dx2_Liq)
                lenghts.Add(TCTC5_Br1_to_Br2_Liq + TCTC5_Br2_to_Br4_Liq + TCTC5_Br4_to_Dx3_Liq)
                lenghts.Add(TCTC5_Br1_to_Br2_Liq + TCTC5_Br2_to_Br4_Liq + TCTC5_Br4_to_Dx4_Liq)
                lenghts.Add(TCTC5_Br1_to_Br2_Liq + TCTC5_Br2_to_Dx5_Liq)

                If lenghts.Count > 0 Then
                    farthestLength = lenghts.Max
                End If

            Case DxDrawPatterns.Utype_6Valve

                Dim TCTC6_Br1_to_Br2_Liq As Decimal = 0
                Dim TCTC6_Br2_to_Br3_Liq As Decimal = 0
                Dim TCTC6_Br1_to_Br4_Liq As Decimal = 0
                Dim TCTC6_Br2_to_Br5_Liq As Decimal = 0
                Dim TCTC6_Br4_to_Dx1_Liq As Decimal = 0
                Dim TCTC6_Br4_to_Dx2_Liq As Decimal = 0
                Dim TCTC6_Br5_to_Dx3_Liq As Decimal = 0
                Dim TCTC6_Br5_to_Dx4_Liq As Decimal = 0
                Dim TCTC6_Br3_to_Dx5_Liq As Decimal = 0
                Dim TCTC6_Br3_to_Dx6_Liq As Decimal = 0

                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br1_to_Br2_Liq) = True) Then
                    TCTC6_Br1_to_Br2_Liq = Me.DxDetailTubes(DxInnerMark.TCTC6_Br1_to_Br2_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br2_to_Br3_Liq)) = True Then
                    TCTC6_Br2_to_Br3_Liq = Me.DxDetailTubes(DxInnerMark.TCTC6_Br2_to_Br3_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br1_to_Br4_Liq)) = True Then
                    TCTC6_Br1_to_Br4_Liq = Me.DxDetailTubes(DxInnerMark.TCTC6_Br1_to_Br4_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br2_to_Br5_Liq)) = True Then
                    TCTC6_Br2_to_Br5_Liq = Me.DxDetailTubes(DxInnerMark.TCTC6_Br2_to_Br5_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br4_to_Dx1_Liq)) = True Then
                    TCTC6_Br4_to_Dx1_Liq = Me.DxDetailTubes(DxInnerMark.TCTC6_Br4_to_Dx1_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br4_to_Dx2_Liq)) = True Then
                    TCTC6_Br4_to_Dx2_Liq = Me.DxDetailTubes(DxInnerMark.TCTC6_Br4_to_Dx2_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br5_to_Dx3_Liq)) = True Then
                    TCTC6_Br5_to_Dx3_Liq = Me.DxDetailTubes(DxInnerMark.TCTC6_Br5_to_Dx3_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br5_to_Dx4_Liq)) = True Then
                    TCTC6_Br5_to_Dx4_Liq = Me.DxDetailTubes(DxInnerMark.TCTC6_Br5_to_Dx4_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br3_to_Dx5_Liq)) = True Then
                    TCTC6_Br3_to_Dx5_Liq = Me.DxDetailTubes(DxInnerMark.TCTC6_Br3_to_Dx5_Liq).Length
                End If
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br3_to_Dx6_Liq)) = True Then
                    TCTC6_Br3_to_Dx6_Liq = Me.DxDetailTubes(DxInnerMark.TCTC6_Br3_to_Dx6_Liq).Length
                End If

                Dim lenghts = New List(Of Decimal)

                ' Six paths: Dx1 and Dx2 go through Br4 from Br1; Dx3 and Dx4 go through Br2 and
                ' then Br5; Dx5 and Dx6 go through Br2 and then Br3. The largest sum is the
                ' farthest length.
                lenghts.Add(TCTC6_Br1_to_Br4_Liq + TCTC6_Br4_to_Dx1_Liq)
                lenghts.Add(TCTC6_Br1_to_Br4_Liq + TCTC6_Br4_to_Dx2_Liq)
                lenghts.Add(TCTC6_Br1_to_Br2_Liq + TCTC6_Br2_to_Br5_Liq + TCTC6_Br5_to_Dx3_Liq)
                lenghts.Add(TCTC6_Br1_to_Br2_Liq + TCTC6_Br2_to_Br5_Liq + TCTC6_Br5_to_Dx4_Liq)
                lenghts.Add(TCTC6_Br1_to_Br2_Liq + TCTC6_Br2_to_Br3_Liq + TCTC6_Br3_to_Dx5_Liq)
                lenghts.Add(TCTC6_Br1_to_Br2_Liq + TCTC6_Br2_to_Br3_Liq + TCTC6_Br3_to_Dx6_Liq)

                If lenghts.Count > 0 Then
                    farthestLength = lenghts.Max
                End If

        End Select

        ' Scaling happens only when equivalent is True and coef is nonzero, so with the default
        ' coef of 0 the raw length is returned even when equivalent is requested. Example: 5.5
        ' with coef 1.2 gives 6.6.
        If equivalent = True AndAlso coef <> 0 Then
            farthestLength = farthestLength * coef
        End If

        Return farthestLength

    End Function

    ''' <summary>DX室内機で、一番遠いBranch間部材長さ取得</summary>
    Function GetDxKitFarthestBetweenBranchLength(equivalent As Boolean, Optional coef As Decimal = 0)
        ' The result stays zero after the guards, for unlisted patterns, and for the two- and
        ' three-tube patterns, which have no case here.
        Dim farthestLength As Decimal = 0
        If Me.IsDxKit = False OrElse (Me._master IsNot Nothing) = False Then Return farthestLength

        Dim dx = FixedDatas.DXKit_Details.GetItem(Me._master.Key)

        If dx Is Nothing Then Return farthestLength

        Dim drawPattern As DxDrawPatterns = dx.DrawPattern

        Select Case drawPattern

            Case DxDrawPatterns.TCEU '5-1.TCEU接続(3mm用)

                If (Me.DxType = DxIFType.TCTC) Then
                    ' Starts at BranchToBranch1 rather than Connect_Kit1, so kit connection tubes
                    ' declared before it in enum order are excluded.
                    For i = DxInnerMark.BranchToBranch1 To DxInnerMark.BranchToBranchBD
                        If (Me.DxDetailTubes.ContainsKey(i) = True) Then
                            Dim tube = Me.DxDetailTubes(i)
                            farthestLength = Math.Max(farthestLength, tube.Length)
                        End If
                    Next
                End If
                Exit Select

            Case DxDrawPatterns.Pt4_Split48to60 '2-1,マルチ用(48～60)
                ' This pattern has only one segment between branches, so its length is the result
                ' whenever it is present.
                If Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown) = True Then
                    farthestLength = Me.DxDetailTubes(DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown).Length
                End If

            Case DxDrawPatterns.Utype_4Valve
                ' Both branch segments must exist or the result stays zero; the five- and
                ' six-valve cases instead use whichever segments are present.
                If Me.DxDetailTubes.ContainsKey(DxInnerMark.V4TCTC_Br1_to_Br2_liq) AndAlso Me.DxDetailTubes.ContainsKey(DxInnerMark.V4TCTC_Br2_to_Br3_liq) Then
                    farthestLength = Math.Max( _
                                                Me.DxDetailTubes(DxInnerMark.V4TCTC_Br1_to_Br2_liq).Length, Me.DxDetailTubes(DxInnerMark.V4TCTC_Br2_to_Br3_liq).Length)
                End If

            Case DxDrawPatterns.Utype_5Valve

                ' Collects only the branch-to-branch segments that are present. The Count check
                ' keeps Max from being called on an empty list, which would throw.
                Dim lenghts = New List(Of Decimal)

                If Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC5_Br1_to_Br2_Liq) Then
                    lenghts.Add(Me.DxDetailTubes(DxInnerMark.TCTC5_Br1_to_Br2_Liq).Length)
                End If

                If Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC5_Br1_to_Br3_Liq) Then
                    lenghts.Add(Me.DxDetailTubes(DxInnerMark.TCTC5_Br1_to_Br3_Liq).Length)
                End If

                If Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC5_Br2_to_Br4_Liq) Then
                    lenghts.Add(Me.DxDetailTubes(DxInnerMark.TCTC5_Br2_to_Br4_Liq).Length)
                End If

                If lenghts.Count > 0 Then
                    farthestLength = lenghts.Max
                End If

            Case DxDrawPatterns.Utype_6Valve

                ' Four branch-to-branch candidates, and the longest present one wins; for example,
                ' 1, 2.5 and 0.8 give 2.5.
                Dim lenghts = New List(Of Decimal)
                If Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br1_to_Br2_Liq) Then
                    lenghts.Add(Me.DxDetailTubes(DxInnerMark.TCTC6_Br1_to_Br2_Liq).Length)
                End If

                If Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br2_to_Br3_Liq) Then
                    lenghts.Add(Me.DxDetailTubes(DxInnerMark.TCTC6_Br2_to_Br3_Liq).Length)
                End If

                If Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br1_to_Br4_Liq) Then
                    lenghts.Add(Me.DxDetailTubes(DxInnerMark.TCTC6_Br1_to_Br4_Liq).Length)
                End If

                If Me.DxDetailTubes.ContainsKey(DxInnerMark.TCTC6_Br2_to_Br5_Liq) Then
                    lenghts.Add(Me.DxDetailTubes(DxInnerMark.TCTC6_Br2_to_Br5_Liq).Length)
                End If

                If lenghts.Count > 0 Then
                    farthestLength = lenghts.Max()
                End If

        End Select

        ' Same scaling rule as the farthest tube length: only when equivalent is True and coef is
        ' nonzero.
        If equivalent = True AndAlso coef <> 0 Then
            farthestLength = farthestLength * coef
        End If

        Return farthestLength

    End Function

    ''' <summary>DX室内機で、一番遠い室内機部材長さ取得</summary>
    Function GetDxKitFarthestIndoorLength()

        ' Finds the longest single tube toward an indoor unit, with no path sums and no scaling
        ' option.
        Dim farthestLength As Decimal = 0

        If Me.IsDxKit = False OrElse (Me._master IsNot Nothing) = False Then Return farthestLength

        Dim dx = FixedDatas.DXKit_Details.GetItem(Me._master.Key)

        If dx Is Nothing Then Return farthestLength

        Dim drawPattern As DxDrawPatterns = dx.DrawPattern

        Select Case drawPattern

            Case DxDrawPatterns.TCEU '5-1.TCEU接続(3mm用)

                If (Me.DxType = DxIFType.TCTC) Then
                    ' The range ends at Line_Seal rather than BranchToBranchBD, so which marks
                    ' count depends on DxInnerMark's declaration order.
                    For i = DxInnerMark.Connect_Kit1 To DxInnerMark.Line_Seal
                        If (Me.DxDetailTubes.ContainsKey(i) = True) Then
                            Dim tube = Me.DxDetailTubes(i)
                            farthestLength = Math.Max(farthestLength, tube.Length)
                        End If
                    Next
                End If
                Exit Select

            Case DxDrawPatterns.Pt2_Normal32to40
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC2_LiqConnect_Kit1) _
                    AndAlso Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC2_LiqConnect_Kit2)) Then
                    Dim tube1 = Me.DxDetailTubes(DxInnerMark.TCC2_LiqConnect_Kit1)
                    Dim tube2 = Me.DxDetailTubes(DxInnerMark.TCC2_LiqConnect_Kit2)
                    farthestLength = Math.Max(tube1.Length, tube2.Length)
                End If
                Exit Select

            Case DxDrawPatterns.Pt3_Split16to40

                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC3_LiqConnect_Kit1) _
                    AndAlso Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC3_LiqConnect_Kit2)) Then
                    Dim tube1 = Me.DxDetailTubes(DxInnerMark.TCC3_LiqConnect_Kit1)
                    Dim tube2 = Me.DxDetailTubes(DxInnerMark.TCC3_LiqConnect_Kit2)
                    farthestLength = Math.Max(tube1.Length, tube2.Length)
                End If

                Exit Select
            Case DxDrawPatterns.Pt4_Split48to60

                ' Only the three kit tubes are required; the branch-to-branch segment used by the
                ' other functions is neither needed nor counted. Example: 3, 2 and 4 give 4.
                If (Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC4_LiqConnect_Kit1) _
                    AndAlso Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC4_LiqConnect_Kit2) _
                    AndAlso Me.DxDetailTubes.ContainsKey(DxInnerMark.TCC4_LiqConnect_Kit3)) Then
                    Dim tube1 = Me.DxDetailTubes(DxInnerMark.TCC4_LiqConnect_Kit1)
                    Dim tube2 = Me.DxDetailTubes(DxInnerMark.TCC4_LiqConnect_Kit2)
                    Dim tube3 = Me.DxDetailTubes(DxInnerMark.TCC4_LiqConnect_Kit3)
                    farthestLength = Math.Max(Math.Max(tube1.Length, tube2.Length), tube3.Length)
                End If
                Exit Select
            Case DxDrawPatterns.Utype_4Valve
                ' Walks the enum range from Br1_to_Dx1 to Br3_to_Dx4 and explicitly excludes
                ' Br2_to_Br3_liq, so that branch segment is never taken as a unit tube if it falls
                ' inside the range.
                For i = DxInnerMark.V4TCTC_Br1_to_Dx1 To DxInnerMark.V4TCTC_Br3_to_Dx4
                    If i <> DxInnerMark.V4TCTC_Br2_to_Br3_liq AndAlso Me.DxDetailTubes.ContainsKey(i) Then
                        farthestLength = Math.Max(farthestLength, Me.DxDetailTubes(i).Length)
                    End If
                Next

            Case DxDrawPatterns.Utype_5Valve
                ' Lists the five unit-side liquid segments explicitly instead of relying on enum
                ' order; absent ones are skipped.
                Dim lstMark = New List(Of DxInnerMark) From {DxInnerMark.TCTC5_Br3_to_Dx1_Liq, DxInnerMark.TCTC5_Br3_to_Dx2_Liq, DxInnerMark.TCTC5_Br4_to_Dx3_Liq, DxInnerMark.TCTC5_Br4_to_Dx4_Liq,
                                             DxInnerMark.TCTC5_Br2_to_Dx5_Liq}
                For Each mark In lstMark
                    If Me.DxDetailTubes.ContainsKey(mark) Then
                        farthestLength = Math.Max(farthestLength, Me.DxDetailTubes(mark).Length)
                    End If
                Next
            Case DxDrawPatterns.Utype_6Valve
                ' Same approach, using the six TCTC6 unit-side segments.
                Dim lstMark = New List(Of DxInnerMark) From {DxInnerMark.TCTC6_Br4_to_Dx1_Liq, DxInnerMark.TCTC6_Br4_to_Dx2_Liq, DxInnerMark.TCTC6_Br5_to_Dx3_Liq, DxInnerMark.TCTC6_Br5_to_Dx4_Liq,
                                             DxInnerMark.TCTC6_Br3_to_Dx5_Liq, DxInnerMark.TCTC6_Br3_to_Dx6_Liq}

                For Each mark In lstMark
                    If Me.DxDetailTubes.ContainsKey(mark) Then
                        farthestLength = Math.Max(farthestLength, Me.DxDetailTubes(mark).Length)
                    End If
                Next
        End Select

        ' Returned unscaled, in the same unit as the tube lengths.
        Return farthestLength

    End Function

    ''' <summary>
    ''' Passes straight through to the backing field; the setter accepts Nothing and performs no
    ''' checks.
    ''' </summary>
    Public Property FlexAirUseBranch As FlexAirInternalBranch
        Get
            Return _flexAirUseBranch
        End Get
        Set(value As FlexAirInternalBranch)
            _flexAirUseBranch = value
        End Set
    End Property

#End Region 'プロパティ

End Class
