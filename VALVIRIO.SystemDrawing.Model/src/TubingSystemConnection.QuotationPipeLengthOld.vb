' Assigns quotation lengths to the system's tubes. When the automatic farthest length is positive,
' the lengths are derived from it; otherwise the manual main, branch and indoor-unit lengths are
' copied in. Which tubes get which value depends on whether the system is 3-way, whether
' flow-selector units are used, and whether the system is custom. Afterwards, in automatic mode
' the main tube is stretched or shortened so the farthest real length matches the input.
' PMV-connected units then get a capped connection length, and all four inputs are reset to zero.
' IsInclude supports the LC type tests in the custom branch.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class TubingSystemConnection

    ''' <summary>見積長さを求める(旧方法)</summary>
    Public Sub SetQuotationPipeLengthOLD()
        ' The four inputs are read once into locals here because they are cleared at the end of
        ' the method.
        Dim GMLenght As Decimal = _tubingSystem.AutomaticFarthestPipeLength
        Dim MainPipeLength As Decimal = _tubingSystem.ManualMainPipeLength
        Dim BranchPipeLenght As Decimal = _tubingSystem.ManualBranchngPipeLength
        Dim UnitPipeLenght As Decimal = _tubingSystem.ManualIndoorUnitConnectPipeLength

        ' When all four inputs are zero, nothing runs at all: no tube lengths, no main tube
        ' correction and no PMV update.
        If GMLenght <> 0 OrElse _
           MainPipeLength <> 0 OrElse _
           BranchPipeLenght <> 0 OrElse _
           UnitPipeLenght <> 0 Then

            ' A positive automatic length takes precedence and the manual values are ignored; a
            ' zero or negative one falls through to the manual path.
            If GMLenght > 0 Then
                ' The 0.4 and 0.05 literals are Double, so these products are computed in Double
                ' before returning to Decimal. Example GMLenght=50: MT=20, IU=2.5, OS=1.25,
                ' EK=2.5, and BP starts as 50-(20+2.5)=27.5.
                Dim MT As Decimal = Math.Round((GMLenght * 0.4), 2, MidpointRounding.AwayFromZero)
                Dim IU As Decimal = Math.Round((GMLenght * 0.05), 2, MidpointRounding.AwayFromZero)
                Dim OS As Decimal = Math.Round((IU / 2), 2, MidpointRounding.AwayFromZero)
                Dim EK As Decimal = Math.Round((GMLenght * 0.05), 2, MidpointRounding.AwayFromZero)
                Dim BP As Decimal = (GMLenght - (MT + IU))

                If _tubingSystem.SystemDivision.Is3way Then
                    ' Without flow selectors, every non-main tube not feeding an indoor unit gets
                    ' the whole remainder BP rather than a share of it.
                    If _tubingSystem.UseFsUnit = UseFsUnits.None Then '分岐選択なし
                        BP = (GMLenght - (MT + EK))
                        For Each t As Tube In _tubingSystem.Tubes
                            If t.IsMainTube Then
                                t.Length = MT
                            Else
                                ' Only the first out item is inspected; a tube with no out items
                                ' is treated as a branch tube.
                                If t.OutItems.Count > 0 AndAlso TypeOf (t.OutItems(0)) Is IndoorUnit Then
                                    t.Length = EK
                                Else
                                    t.Length = BP
                                End If
                            End If
                        Next
                    Else
                        ' tl collects the branch tubes that will split the remainder BP between
                        ' them.
                        Dim tl As New List(Of Tube)
                        For Each t As Tube In _tubingSystem.Tubes
                            If t.IsMainTube Then
                                t.Length = MT
                            Else
                                If t.OutItems.Count > 0 AndAlso TypeOf (t.OutItems(0)) Is IndoorUnit Then
                                    t.Length = OS
                                ElseIf t.OutItems.Count > 0 AndAlso TypeOf (t.OutItems(0)) Is FlowSelector Then
                                    t.Length = OS
                                Else
                                    tl.Add(t)
                                End If
                            End If
                        Next
                        ' The remainder is shared evenly, e.g. 27.5 over 3 tubes gives 9.17 each,
                        ' so the rounded shares may not sum exactly to BP. The guard avoids
                        ' dividing by zero when there are no branch tubes.
                        If tl.Count > 0 Then
                            BP = Math.Round(BP / tl.Count, 2, MidpointRounding.AwayFromZero)
                        End If
                        For Each t As Tube In tl
                            t.Length = BP
                        Next
                    End If
                Else
                    ' Non-3-way systems follow the same split, but indoor-unit tubes get IU
                    ' instead of the halved OS.
                    Dim tl As New List(Of Tube)
                    For Each t As Tube In _tubingSystem.Tubes
                        If t.IsMainTube Then
                            t.Length = MT
                        Else
                            If t.OutItems.Count > 0 AndAlso TypeOf (t.OutItems(0)) Is IndoorUnit Then
                                t.Length = IU
                            Else
                                tl.Add(t)
                            End If
                        End If
                    Next
                    If tl.Count > 0 Then
                        BP = Math.Round(BP / tl.Count, 2, MidpointRounding.AwayFromZero)
                    End If
                    For Each t As Tube In tl
                        t.Length = BP
                    Next
                End If
            Else
                If _tubingSystem.SystemDivision.Is3way Then
                    If _tubingSystem.UseFsUnit = UseFsUnits.None Then '分岐選択なし
                        For Each t As Tube In _tubingSystem.Tubes
                            If t.IsMainTube Then
                                t.Length = MainPipeLength
                            Else
                                If t.OutItems.Count > 0 AndAlso TypeOf (t.OutItems(0)) Is IndoorUnit Then
                                    t.Length = UnitPipeLenght
                                Else
                                    t.Length = BranchPipeLenght
                                End If
                            End If
                        Next
                    Else
                        ' With flow selectors, tubes to indoor units and to flow selectors each
                        ' get half the manual unit length, e.g. 3.25 gives 1.625, which rounds
                        ' away from zero to 1.63.
                        For Each t As Tube In _tubingSystem.Tubes
                            If t.IsMainTube Then
                                t.Length = MainPipeLength
                            Else
                                If t.OutItems.Count > 0 AndAlso TypeOf (t.OutItems(0)) Is IndoorUnit Then
                                    t.Length = Math.Round(UnitPipeLenght / 2, 2, MidpointRounding.AwayFromZero)
                                ElseIf t.OutItems.Count > 0 AndAlso TypeOf (t.OutItems(0)) Is FlowSelector Then
                                    t.Length = Math.Round(UnitPipeLenght / 2, 2, MidpointRounding.AwayFromZero)
                                Else
                                    t.Length = BranchPipeLenght
                                End If
                            End If
                        Next
                    End If
                Else
                    ' Custom systems classify tubes by the object types at their ends instead of
                    ' IsMainTube. A tube matched by no list, or by a list whose LC type test
                    ' fails, keeps its previous length.
                    If _tubingSystem.IsCustom = True Then
                        ' Only tubes connected at both ends are kept, so the later InItems(0) and
                        ' OutItems(0) lookups have an element.
                        Dim TList As New List(Of Tube)(_tubingSystem.Tubes.Where(Function(tb) tb.InItems.Count > 0 AndAlso tb.OutItems.Count > 0))


                        Dim CheckedTubeList As New List(Of Tube)

                        ' aList holds tubes leaving the outdoor unit, or leaving a branch that is
                        ' connected to the outdoor unit.
                        Dim aList As IEnumerable(Of Tube) = TList.Where(Function(tb) GetObjectType(tb.InItems(0)) = ObjectTypeKeys.室外機 OrElse _
                                                                                     (GetObjectType(tb.InItems(0)) = ObjectTypeKeys.分岐菅 AndAlso CType(tb.InItems(0), Branch).IsOuConnect))
                        Dim bList As IEnumerable(Of Tube) = TList.Where(Function(tb) GetObjectType(tb.InItems(0)) = ObjectTypeKeys.分岐菅 AndAlso _
                                                                                     GetObjectType(tb.OutItems(0)) = ObjectTypeKeys.分岐菅)
                        Dim cList As IEnumerable(Of Tube) = TList.Where(Function(tb) GetObjectType(tb.OutItems(0)) = ObjectTypeKeys.室内機)

                        ' CheckedTubeList makes the first matching list win when a tube falls in
                        ' several lists, giving the priority main, then branch, then indoor unit.
                        If aList.Any = True Then
                            For Each tb As Tube In aList
                                If CheckedTubeList.Contains(tb) = False Then
                                    tb.Length = MainPipeLength
                                    CheckedTubeList.Add(tb)
                                End If
                            Next
                        End If
                        ' Branch-to-branch lengths are applied only for SplitDoubleTwin.
                        If bList.Any = True AndAlso IsInclude(_tubingSystem.LcType, LCType.SplitDoubleTwin) Then
                            For Each tb As Tube In bList
                                If CheckedTubeList.Contains(tb) = False Then
                                    tb.Length = BranchPipeLenght
                                    CheckedTubeList.Add(tb)
                                End If
                            Next
                        End If
                        If cList.Any = True AndAlso IsInclude(_tubingSystem.LcType, LCType.SplitTwin, _
                                                                                   LCType.SplitTriple, _
                                                                                   LCType.SplitDoubleTwin) Then
                            For Each tb As Tube In cList
                                If CheckedTubeList.Contains(tb) = False Then
                                    tb.Length = UnitPipeLenght
                                    CheckedTubeList.Add(tb)
                                End If
                            Next
                        End If
                    Else
                        For Each t As Tube In _tubingSystem.Tubes
                            If t.IsMainTube Then
                                t.Length = MainPipeLength
                            Else
                                If t.OutItems.Count > 0 AndAlso TypeOf (t.OutItems(0)) Is IndoorUnit Then
                                    t.Length = UnitPipeLenght
                                Else
                                    t.Length = BranchPipeLenght
                                End If
                            End If
                        Next
                    End If
                End If
            End If

            ' RealVL becomes the largest farthest real length over all indoor units, starting from
            ' 0 when there are none.
            Dim RealVL As Decimal = New Decimal
            For Each unit As IndoorUnit In _tubingSystem.IndoorUnits
                RealVL = Math.Max(RealVL, _tubingSystem.GetIndoorUnitFarthestRealLength(unit))
            Next

            ' This correction runs only in automatic mode. Example GMLenght=50: RealVL=53 shortens
            ' the main tube by 3, but only if the result stays above zero; otherwise the tube is
            ' left unchanged. RealVL=47 lengthens it by 3.
            If GMLenght > 0 Then
                If _tubingSystem.MainTube IsNot Nothing Then
                    If RealVL > GMLenght Then
                        If _tubingSystem.MainTube.Length - (RealVL - GMLenght) > 0 Then
                            _tubingSystem.MainTube.Length -= (RealVL - GMLenght)
                        End If
                    ElseIf RealVL < GMLenght Then
                        _tubingSystem.MainTube.Length += (GMLenght - RealVL)
                    End If
                End If
            End If

            ' PMVtoIULength stays 0 when no limit entry has ItemNo 1044, which caps every PMV
            ' connection length at 0.
            Dim PMVtoIULength As Decimal
            For Each lv As FixedLimitValue In FixedDatas.LimitValues
                If lv.ItemNo = 1044 Then
                    PMVtoIULength = lv.Limit1
                    Exit For
                End If
            Next

            ' Each PMV-connected unit gets the smaller of its connecting tube length and the
            ' limit; units without a connecting tube are skipped.
            For Each unit As IndoorUnit In _tubingSystem.IndoorUnits
                If unit.PMVConnect Then
                    Dim PMVConnectTube As Tube = unit.GetConnectTube
                    If PMVConnectTube IsNot Nothing Then
                        If PMVConnectTube.Length > PMVtoIULength Then
                            unit.PMVtoIULength = PMVtoIULength
                        Else
                            unit.PMVtoIULength = PMVConnectTube.Length
                        End If
                    End If
                End If
            Next

            '入力情報保持
            '------------------------
            _tubingSystem.AutomaticFarthestPipeLength = 0
            ' Clearing the inputs means a repeated call without new input hits the all-zero check
            ' and changes nothing.
            _tubingSystem.ManualMainPipeLength = 0
            _tubingSystem.ManualBranchngPipeLength = 0
            _tubingSystem.ManualIndoorUnitConnectPipeLength = 0
            '------------------------


        End If

    End Sub

    ''' <summary>
    ''' Returns True when value equals one of the candidates.
    ''' </summary>
    Private Function IsInclude(ByVal value As LCType, ByVal ParamArray candidates() As LCType) As Boolean
        ' Membership is tested with LINQ Contains, so an empty candidate list yields False.
        Return candidates.Contains(value)
    End Function

End Class
