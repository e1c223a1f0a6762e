' Runs the pipe-diameter check for renewal systems, in two phases. In the first, it feeds every
' tube and then every vertical tube, in turn, through JudgementPipeDiameterForRenewal, which
' carries six running integer values from one element to the next; comparing each value before and
' after the call shows which element first raised it. In the second, it adds one Critical entry to
' ErrorLists for each element recorded that way, then may add a Critical entry for an oversized
' existing main tube and a Warning for an undersized main-tube gas pipe. Outside any renewal mode
' it only clears IsDiameterError on the tubes. Both branches end by redrawing the information
' layer.
Imports ST.Common.ExtensionMethods

Partial Public Class TubingSystemErrorCheck

    '---------------------------------------------------------------------------------------
    ' Method  : ErrorCheck_PipeDiameterErrorCheck
    ' Comments: 配管径エラーチェック
    '---------------------------------------------------------------------------------------
    Private Sub ErrorCheck_PipeDiameterErrorCheck()

        ' Running values handed to JudgementPipeDiameterForRenewal for every element; they start
        ' at 0, and that starting value is the baseline any rise is measured from.
        Dim firstTube3WayValue As Integer
        Dim firstTubeGas3WayValue As Integer
        Dim firstSupplyGas3WayValue As Integer
        Dim firstSupplyLq3WayValue As Integer

        ' Each holds the first Tube or Riser at which the matching running value rose, so it is
        ' typed Object; Nothing means no element has claimed it yet.
        Dim firstTubeValue As Object
        Dim firstPDCGasValue As Object
        Dim firstSupplyGasValue As Object
        Dim firstSupplyLqValue As Object

        ' This gas/liquid pair is tracked apart from the four values above, and an element is
        ' recorded against it only when that element is a 3-way tube.
        Dim firstTubeGas3WayValueForMain As Integer
        Dim firstTubeLq3WayValueForMain As Integer

        Dim firstSupplyGasValueForMain As Object
        Dim firstSupplyLqValueForMain As Object

        ' Any one of the three renewal flags enables the check; the third test, SystemDivision
        ' indexed by JPMini_RenewalType, also decides below whether tubes outside the main-tube
        ' list are skipped and whether the main-tube size check runs.
        If _tubingSystem.SystemDivision.IsRenewal OrElse _tubingSystem.RenewalMode OrElse _tubingSystem.SystemDivision(_tubingSystem.JPMini_RenewalType) Then

            ' The running values and recorded elements are reset to their empty state before the
            ' scan, so every comparison below starts from 0 and Nothing.
            firstTube3WayValue = 0
            firstTubeGas3WayValue = 0
            firstSupplyGas3WayValue = 0
            firstSupplyLq3WayValue = 0

            firstTubeValue = Nothing
            firstPDCGasValue = Nothing
            firstSupplyGasValue = Nothing
            firstSupplyLqValue = Nothing

            firstTubeGas3WayValueForMain = 0
            firstTubeLq3WayValueForMain = 0

            firstSupplyGasValueForMain = Nothing
            firstSupplyLqValueForMain = Nothing
            '-- 2015.10 Change
            '-- REASON: 前回分を残さず削除する
            _tubingSystem.ErrorLists.RemoveAtTypeKey(ErrorListTypeKeys.PipeDiameterForRenewal)

            '-- 2012.04.20 add for 本管から分岐している場合のみ本管から分岐している最初の配管をチェックする
            Dim tubes As New List(Of Tube)
            ' The length this call returns is discarded; the list passed in empty is used only for
            ' the Contains test in the loop, so the call is relied on to fill it.
            _tubingSystem.Connection.GetMainTubeLength(_tubingSystem.MainTube, False, Nothing, tubes)

            '-- 2013.03.22 Add Start
            '-- JudgementPipeDiameterForRenewalで第一配管の判断もするように修正
            For Each tube As Tube In _tubingSystem.Tubes
                '-- 2013.04.10 Add
                '-- REASON: 追設配管に対するエラーチェックは行わない
                If _tubingSystem.SystemDivision(_tubingSystem.JPMini_RenewalType) AndAlso tubes.Contains(tube) = False Then
                    '-- 2015.10 Change
                    '-- REASON: チェック不要な項目に対する無意味な代入を削除する
                    Continue For
                End If

                ' Snapshots taken before the call; if a value is strictly larger after the call,
                ' this tube raised it.
                Dim each3Way1 As Integer = firstTube3WayValue
                Dim each3Way2 As Integer = firstTubeGas3WayValue
                Dim each3Way3 As Integer = firstSupplyGas3WayValue
                Dim each3Way4 As Integer = firstSupplyLq3WayValue

                '-- 立ち上げの2色を含む判断
                Dim each3WayGas As Integer = firstTubeGas3WayValueForMain
                Dim each3WayLq As Integer = firstTubeLq3WayValueForMain

                ' The same variables carry over from tube to tube, so each call sees the values
                ' left by all earlier tubes.
                JudgementPipeDiameterForRenewal(tube, firstTube3WayValue, firstTubeGas3WayValue, firstSupplyGas3WayValue, firstSupplyLq3WayValue, _
                                                firstTubeGas3WayValueForMain, firstTubeLq3WayValueForMain)
                '-- 2013.03.22 Add
                '-- REASON: 追設配管の端末に接続している既設配管をエラーとする
                If each3Way1 < firstTube3WayValue AndAlso firstTubeValue Is Nothing Then
                    ' Only the first tube that raises the value is kept, but later rises still
                    ' update the value itself. For example, 0→2 at tube A and then 2→3 at tube B
                    ' records A, and the message reports 3.
                    firstTubeValue = tube

                End If

                If each3Way2 < firstTubeGas3WayValue AndAlso firstPDCGasValue Is Nothing Then
                    firstPDCGasValue = tube

                End If

                If each3Way3 < firstSupplyGas3WayValue AndAlso firstSupplyGasValue Is Nothing Then
                    firstSupplyGasValue = tube

                End If

                If each3Way4 < firstSupplyLq3WayValue AndAlso firstSupplyLqValue Is Nothing Then
                    firstSupplyLqValue = tube

                End If

                ' The ForMain values can rise on any tube, but a rise is recorded only on a 3-way
                ' tube; a rise on another tube just lifts the baseline, so a later 3-way tube must
                ' raise the value further to be recorded.
                If tube.Type = TubeTypes._3Way Then
                    If each3WayGas < firstTubeGas3WayValueForMain AndAlso firstSupplyGasValueForMain Is Nothing Then
                        firstSupplyGasValueForMain = tube

                    End If
                    If each3WayLq < firstTubeLq3WayValueForMain AndAlso firstSupplyLqValueForMain Is Nothing Then
                        firstSupplyLqValueForMain = tube

                    End If
                End If
            Next

            ' Vertical tubes reuse the running values left by the plain tubes and are not filtered
            ' by the main-tube list, so a vertical tube is recorded only if it raises a value
            ' beyond those left by the plain tubes and the slot is still empty.
            For Each vTube As Tube In _tubingSystem.VerticalTubes
                Dim each3Way1 As Integer = firstTube3WayValue
                Dim each3Way2 As Integer = firstTubeGas3WayValue
                Dim each3Way3 As Integer = firstSupplyGas3WayValue
                Dim each3Way4 As Integer = firstSupplyLq3WayValue

                '-- 立ち上げの2色を含む判断
                Dim each3WayGas As Integer = firstTubeGas3WayValueForMain
                Dim each3WayLq As Integer = firstTubeLq3WayValueForMain

                JudgementPipeDiameterForRenewal(vTube, firstTube3WayValue, firstTubeGas3WayValue, firstSupplyGas3WayValue, firstSupplyLq3WayValue, _
                                                firstTubeGas3WayValueForMain, firstTubeLq3WayValueForMain)

                ' A vertical tube is reported through the Riser whose Tube key matches it. If no
                ' riser matches, the slot stays Nothing and a later element can claim it; if
                ' several match, the last one wins, because the loop does not exit early.
                If each3Way1 < firstTube3WayValue AndAlso firstTubeValue Is Nothing Then
                    For Each r As Riser In _tubingSystem.Risers
                        If r.IsTube AndAlso r.Tube IsNot Nothing AndAlso r.Tube.Key = vTube.Key Then
                            firstTubeValue = r
                        End If
                    Next
                End If

                If each3Way2 < firstTubeGas3WayValue AndAlso firstPDCGasValue Is Nothing Then
                    For Each r As Riser In _tubingSystem.Risers
                        If r.IsTube AndAlso r.Tube IsNot Nothing AndAlso r.Tube.Key = vTube.Key Then
                            firstPDCGasValue = r
                        End If
                    Next
                End If

                If each3Way3 < firstSupplyGas3WayValue AndAlso firstSupplyGasValue Is Nothing Then
                    For Each r As Riser In _tubingSystem.Risers
                        If r.IsTube AndAlso r.Tube IsNot Nothing AndAlso r.Tube.Key = vTube.Key Then
                            firstSupplyGasValue = r
                        End If
                    Next
                End If

                If each3Way4 < firstSupplyLq3WayValue AndAlso firstSupplyLqValue Is Nothing Then
                    For Each r As Riser In _tubingSystem.Risers
                        If r.IsTube AndAlso r.Tube IsNot Nothing AndAlso r.Tube.Key = vTube.Key Then
                            firstSupplyLqValue = r
                        End If
                    Next
                End If

                If vTube.Type = TubeTypes._3Way Then
                    If each3WayGas < firstTubeGas3WayValueForMain AndAlso firstSupplyGasValueForMain Is Nothing Then
                        For Each r As Riser In _tubingSystem.Risers
                            If r.IsTube AndAlso r.Tube IsNot Nothing AndAlso r.Tube.Key = vTube.Key Then
                                firstSupplyGasValueForMain = r
                            End If
                        Next
                    End If

                    If each3WayLq < firstTubeLq3WayValueForMain AndAlso firstSupplyLqValueForMain Is Nothing Then
                        For Each r As Riser In _tubingSystem.Risers
                            If r.IsTube AndAlso r.Tube IsNot Nothing AndAlso r.Tube.Key = vTube.Key Then
                                firstSupplyLqValueForMain = r
                            End If
                        Next
                    End If
                End If
            Next

            '-- 第一配管
            If firstTubeValue IsNot Nothing Then
                ' The description gets the final running value in its first placeholder; the
                ' advice text goes into SubMessage.
                _descStr = _langUty.GetString("D0063M0291")
                _advStr = _langUty.GetString("D0063M0292")

                _descStr = ReplaceErrorText(_descStr, firstTube3WayValue.ToString, "", "")

                ' Add returns the new item, and the With block sets SubMessage on it.
                With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.PipeDiameterForRenewal, _descStr, ErrorLevelKeys.Critical, firstTubeValue)
                    .SubMessage = _advStr
                End With
            End If

            '-- 第一配管(GAS)
            If firstPDCGasValue IsNot Nothing Then
                _descStr = _langUty.GetString("D0063M0293")
                _advStr = _langUty.GetString("D0063M0294")

                _descStr = ReplaceErrorText(_descStr, firstTubeGas3WayValue.ToString, "", "")
                With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.PipeDiameterForRenewal, _descStr, ErrorLevelKeys.Critical, firstPDCGasValue)
                    .SubMessage = _advStr
                End With
            End If

            ' For the 3-way main checks, a shared label string fills the first placeholder and the
            ' running value the second; the advice text is the same one used for the first-tube
            ' message.
            If firstSupplyGasValueForMain IsNot Nothing Then
                Dim tubeThreeGas As String = _langUty.GetString("D0001F0180")
                _descStr = _langUty.GetString("D0063M0486")

                _descStr = ReplaceErrorText(_descStr, tubeThreeGas, firstTubeGas3WayValueForMain.ToString, "")
                Dim errorItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.PipeDiameterForRenewal, _descStr, ErrorLevelKeys.Critical, firstSupplyGasValueForMain)
                _advStr = _langUty.GetString("D0063M0292")
                errorItem.SubMessage = _advStr
            End If

            ' The liquid counterpart of the check above, paired with the same advice text as the
            ' first-tube gas message.
            If firstSupplyLqValueForMain IsNot Nothing Then
                Dim tubeThreeLq As String = _langUty.GetString("D0001F0180")
                _descStr = _langUty.GetString("D0063M0485")

                _descStr = ReplaceErrorText(_descStr, tubeThreeLq, firstTubeLq3WayValueForMain.ToString, "")
                Dim errorItemLq As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.PipeDiameterForRenewal, _descStr, ErrorLevelKeys.Critical, firstSupplyLqValueForMain)
                _advStr = _langUty.GetString("D0063M0294")
                errorItemLq.SubMessage = _advStr
            End If

            ' The supply gas and liquid entries follow the same pattern as the first-tube entry,
            ' each with its own message pair.
            If firstSupplyGasValue IsNot Nothing Then
                _descStr = _langUty.GetString("D0063M0295")
                _advStr = _langUty.GetString("D0063M0296")

                _descStr = ReplaceErrorText(_descStr, firstSupplyGas3WayValue.ToString, "", "")
                With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.PipeDiameterForRenewal, _descStr, ErrorLevelKeys.Critical, firstSupplyGasValue)
                    .SubMessage = _advStr
                End With
            End If

            If firstSupplyLqValue IsNot Nothing Then
                _descStr = _langUty.GetString("D0063M0297")
                _advStr = _langUty.GetString("D0063M0298")

                _descStr = ReplaceErrorText(_descStr, firstSupplyLq3WayValue.ToString, "", "")
                With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.PipeDiameterForRenewal, _descStr, ErrorLevelKeys.Critical, firstSupplyLqValue)
                    .SubMessage = _advStr
                End With
            End If

            '-- 2013.04.22 Add Start
            '-- REASON: 追設有りの場合に本管追設もしくは本管太さ替えが含まれる場合、細管の太さのチェックを行う
            If _tubingSystem.SystemDivision(_tubingSystem.JPMini_RenewalType) AndAlso _tubingSystem.MainTube IsNot Nothing Then
                ' Filled by GetItemByItemKey only when that call returns True; otherwise its Value
                ' is not read.
                Dim mainTubeDiamResult As New SystemCheckList.CheckItem

                Dim mainTube As Tube = _tubingSystem.MainTube
                ' Checked only when the main tube's base gas or liquid pipe differs from its
                ' standard size (the StandardLiquidPipeSise property as named).
                If mainTube.BasePipes.Gaz <> mainTube.StandardGasPipeSize OrElse mainTube.BasePipes.Liquid <> mainTube.StandardLiquidPipeSise Then
                    ' The limit is strict: a recorded value of 15 passes and 16 raises the error.
                    ' The value is inserted into the advice text, not the description.
                    If _results.GetItemByItemKey(ErrorCheckItem.MainTubeDiameter, mainTubeDiamResult) = True AndAlso mainTubeDiamResult.Value > 15 Then
                        '-- 既設本管が15φを超える場合は設計対象外とする。
                        _descStr = _langUty.GetString("D0063M0312")
                        _advStr = _langUty.GetString("D0063M0313")

                        _advStr = ReplaceErrorText(_advStr, mainTubeDiamResult.Value.ToString, "", "")

                        _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.PipeDiameterForRenewal, _descStr, ErrorLevelKeys.Critical, _tubingSystem.MainTube).SubMessage = _advStr
                    End If
                End If
            End If
            '-- 2013.04.22 Add End

            '-- 2014.01.15 Add
            '-- REASON: GASの太さの下限チェックを追加する
            If _tubingSystem.MainTube IsNot Nothing Then
                ' The gas lower-bound check applies only to the MainBeautification and GasInlet
                ' types, whether or not the indexed SystemDivision test above passed. It is
                ' skipped when the main tube already has IsDiameterError set, and it reuses the
                ' first-tube gas message with a fixed main-pipe label at Warning level.
                Select Case _tubingSystem.JPMini_RenewalType
                    Case GlobalModule.JPMini_RenewalType.MainBeautification, _
                         GlobalModule.JPMini_RenewalType.GasInlet
                        If _tubingSystem.MainTube.IsDiameterError = False Then
                            If _tubingSystem.MainTube.GetPipeSize.Gaz < _tubingSystem.MainTube.StandardGasPipeSize Then
                                _descStr = _langUty.GetString("D0063M0293")
                                _advStr = _langUty.GetString("D0063M0294")

                                _descStr = ReplaceErrorText(_descStr, "主配管", "", "")

                                _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.PipeDiameterForRenewal, _descStr, ErrorLevelKeys.Warning, _tubingSystem.MainTube).SubMessage = _advStr
                            End If
                        End If
                End Select
            End If
            '-- 2014.01.15 Add End
        Else
            '-- 更新の指定がない場合は、太さ替えエラーをリセットする
            For Each tube As Tube In _tubingSystem.Tubes
                ' In this branch only the IsDiameterError flag of each entry in Tubes is cleared;
                ' VerticalTubes and ErrorLists are left unchanged.
                tube.IsDiameterError = False

            Next

        End If

        '-- 再描画
        _tubingSystem.Drawing.RefreshInformationLayer(False, False)

    End Sub

End Class
