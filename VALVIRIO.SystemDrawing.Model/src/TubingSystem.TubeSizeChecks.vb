' Private topology checks on Tube connections that feed tube-size decisions. Each check walks the
' InItems/OutItems lists of tubes, ShutoffValve, FlowSelector, Branch and IndoorUnit objects,
' mostly taking the first entry and often requiring an exact count of one. Length checks rely on
' Connection helpers and FixedDatas piping tables. Results come back either as a Boolean or
' through ByRef outputs. The ByRef outputs are only written on a match, so callers must initialise
' them before the call.
Imports VALVIRIO.GlobalModule
Imports Belnedex.CadDrawing
Imports VALVIRIO.SystemDrawing.GlobalModule
Imports System.Drawing
Imports VALVIRIO.SystemDrawing.Model.SystemDrawingGlobalModule
Imports Belnedex.DrawingObjects
Imports C1.Win.C1FlexGrid
Imports System.Linq

Partial Public Class TubingSystem
	Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "接続関係"

#End Region

#Region "プロパティ"

#End Region

#Region "内部関数"

    ''' <summary>
    ''' SV配下が個別接続(IU1台接続)であればIUの接続があるかをチェック
    ''' </summary>
    ''' <param name="tb">調査するチューブ</param>
    ''' <param name="inObj">チューブの入力オブジェクト</param>
    ''' <param name="outObj">チューブの出力オブジェクト</param>
    ''' <param name="outType">チューブの出力オブジェクトの種類キー</param>
    ''' <param name="isConnectIU_SV">IUの接続があればTrue</param>
    ''' <param name="underSVIu">SV配下のIU</param>
    ''' <param name="branchtoIuLength">接続分岐管からIUまでの距離</param>
    Private Sub CheckSVconnectIU_1on1(ByVal tb As Tube, ByVal inObj As Object, ByVal outObj As Object, ByVal outType As ObjectTypeKeys, ByRef isConnectIU_SV As Boolean, ByRef underSVIu As IndoorUnit, ByRef branchtoIuLength As Decimal)
        ' This is the object from which the length to the IndoorUnit is measured. It stays Nothing
        ' when no pattern matches, which skips the length calculation below.
        Dim conectObject As Object = Nothing
        ' Downstream case: tb feeds a ShutoffValve. The code follows the first output through
        ' ShutoffValve, Tube and IndoorUnit, and measures from inObj, the upstream end of tb.
        If (outType = ObjectTypeKeys.シャットオフバルブ) Then
            Dim underSV As ShutoffValve = TryCast(tb.OutItems(0), ShutoffValve)
            If Not (underSV Is Nothing) AndAlso underSV.OutItems.Count > 0 Then
                Dim svTube As Tube = TryCast(underSV.OutItems(0), Tube)
                If Not (svTube Is Nothing) AndAlso svTube.OutItems.Count > 0 Then
                    ' The caller's underSVIu is overwritten by the cast result, so a
                    ' non-IndoorUnit at this point leaves it Nothing.
                    underSVIu = TryCast(svTube.OutItems(0), IndoorUnit)
                    If Not (underSVIu Is Nothing) Then
                        isConnectIU_SV = True
                        conectObject = inObj
                    End If
                End If
            End If
        ElseIf (outType = ObjectTypeKeys.室内機) Then
            ' Upstream case: tb ends at an IndoorUnit. The code walks back through Tube,
            ' ShutoffValve and Tube, requiring exactly one input at every step. Measurement starts
            ' at whatever feeds the tube above the ShutoffValve.
            Dim targetIU As IndoorUnit = TryCast(outObj, IndoorUnit)
            If Not (targetIU Is Nothing) AndAlso targetIU.InItems.Count = 1 Then
                Dim targetTubeIn As Tube = TryCast(targetIU.InItems(0), Tube)
                If Not (targetTubeIn Is Nothing) AndAlso targetTubeIn.InItems.Count = 1 Then
                    Dim underSV As ShutoffValve = TryCast(targetTubeIn.InItems(0), ShutoffValve)
                    If Not (underSV Is Nothing) AndAlso underSV.InItems.Count = 1 Then
                        Dim svTube As Tube = TryCast(underSV.InItems(0), Tube)
                        If Not (svTube Is Nothing) AndAlso svTube.InItems.Count = 1 Then
                            isConnectIU_SV = True
                            conectObject = svTube.InItems(0)
                            underSVIu = targetIU
                        End If
                    End If
                End If
            End If
        End If
        ' Both values must be found before measuring. If either is missing, branchtoIuLength keeps
        ' the caller's value.
        If Not (underSVIu Is Nothing) AndAlso Not (conectObject Is Nothing) Then
            ' The length comes from the helper, walking from the IndoorUnit up to conectObject.
            branchtoIuLength = Connection.GetTopConnectedTubeLength(underSVIu, conectObject, False, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' SHRM-u用　選択された配管に対してBtoBサイズダウンが可能かチェック(IU1台接続のみでFS直結の上流にあるチューブだけを考慮)
    ''' </summary>
    ''' <param name="tb">調査するチューブ</param>
    ''' <param name="tblKey">対象チューブキー</param>
    ''' <param name="iskW">kWランクを適用するモデルならTrue</param>
    ''' <returns>変更可能ならTRUE</returns>
    ''' <remarks>Btoｂのサイズ違反が即時反映される。</remarks>
    Private Function CheckBtoBSizedown_SHRMu(ByVal tb As Tube, ByVal tblKey As Integer, ByVal iskW As Boolean) As Boolean

        ' Carries tblKey into the lookup lambdas below. It is matched against each piping entry's
        ' CapacityRange_0.
        Dim lNewKey = New With {.tblKey = tblKey}
        '単独接続時
        If _systemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_u Then
            ' Applies only when tb feeds a non-multi FlowSelector directly.
            Dim fs = TryCast(tb.OutItems(0), FlowSelector)
            If Not (fs Is Nothing) AndAlso Not (fs.Master Is Nothing) AndAlso Not fs.Master.IsMulti Then
                Dim iuList = Connection.GetBottomConnectedIndoorUnits(fs)
                Dim lTubeList = New List(Of Tube)
                Connection.GetBottomConnectedTubes(fs, lTubeList)
                ' Requires the FlowSelector to have exactly one IndoorUnit with a master and
                ' exactly one tube below it, i.e. a single FlowSelector to Tube to IndoorUnit run.
                If iuList.Count = 1 AndAlso Not iuList.Item(0).Master(False) Is Nothing AndAlso lTubeList.Count = 1 Then
                    Dim lNewKey2 = New With {.lNewKey = lNewKey}
                    Dim firstIu = iuList.Item(0).Master(False)
                    Dim val1 = If(iskW = True, CDec(firstIu.CapacityRank), firstIu.CapacityCode)
                    ' Takes the first entry whose CapacityRange_0 equals tblKey, from the rank
                    ' table when iskW is set and from the code table otherwise. With no match, the
                    ' default pair's Value is Nothing and the check fails.
                    Dim pc = If(iskW = True, FixedDatas.Piping_IndoorunitConnect_Rank.Where(Function(keyType) keyType.Value.CapacityRange_0 = lNewKey2.lNewKey.tblKey).FirstOrDefault.Value, FixedDatas.Piping_IndoorunitConnect.Where(Function(keyType) keyType.Value.CapacityRange_0 = lNewKey2.lNewKey.tblKey).FirstOrDefault.Value)
                    If Not pc Is Nothing Then
                        ' The measured length starts with the single tube below the FlowSelector.
                        Dim tubLength As Decimal = lTubeList.First.Length
                        If Not tb.InItems Is Nothing AndAlso tb.InItems.Count = 1 Then
                            Dim inobjType = GetObjectType(tb.InItems(0))
                            ' tb's own length counts only when tb is fed by a ヘッダー or 分岐菅 object.
                            If inobjType = ObjectTypeKeys.ヘッダー OrElse inobjType = ObjectTypeKeys.分岐菅 Then tubLength += tb.Length
                        End If
                        ' A CheckLength of 0 never allows the size-down. Example: 3.0 below the
                        ' FlowSelector plus 2.5 for tb gives 5.5. This passes against a
                        ' CheckLength of 6 and fails against 5.
                        If pc.CheckLength <> 0 AndAlso tubLength <= pc.CheckLength Then
                            Return True
                        End If
                    End If
                End If
            End If
        End If
        ' Any other system category or topology refuses the size-down.
        Return False
    End Function

    ''' <summary>
    ''' SHRM-u用　選択された配管に対してBtoBサイズアップが不可能(同サイズ)かチェック
    ''' </summary>
    ''' <param name="tb">調査するチューブ</param>
    ''' <returns>変更不可ならTRUE</returns>
    ''' <remarks>Btoｂのサイズ違反が即時反映される。</remarks>
    Private Function CheckBtoBSizeup_SHRMu(ByVal tb As Tube) As Boolean

        '単独接続時
        If _systemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_u Then
            Dim iduMaster As FixedOutdoorUnit
            ' A non-multi FlowSelector with one output tube ending directly at an IndoorUnit means
            ' the size-up is not blocked, so the function returns False at once.
            If tb.OutItems.Count > 0 Then
                Dim fs = TryCast(tb.OutItems(0), FlowSelector)
                If Not (fs Is Nothing) AndAlso fs.Master.IsMulti = False AndAlso fs.OutItems.Count = 1 Then
                    Dim fsTube = TryCast(fs.OutItems(0), Tube)
                    If Not (fsTube Is Nothing) AndAlso fsTube.OutItems.Count = 1 AndAlso TypeOf fsTube.OutItems(0) Is IndoorUnit Then
                        Return False
                    End If
                End If
            End If
            ' Otherwise, with an outdoor master whose SetFlag is False, the size-up is blocked
            ' when tb leaves a Branch fed only by the main tube.
            iduMaster = Me.GetSystemOuMaster
            If Not iduMaster Is Nothing AndAlso iduMaster.SetFlag = False AndAlso tb.InItems.Count > 0 Then
                Dim br = TryCast(tb.InItems(0), Branch)
                If Not (br Is Nothing) AndAlso br.InItems.Count = 1 Then
                    Dim branchtube = TryCast(br.InItems(0), Tube)
                    If Not (branchtube Is Nothing) AndAlso branchtube.IsMainTube Then
                        Return True
                    End If
                End If
            End If
        End If
        ' Other categories and topologies do not block the size-up.
        Return False

    End Function

    ''' <summary>
    ''' SHRM-u用　FSからIU直結かつブランチからFSへの管長が指定以内であればTrue
    ''' </summary>
    ''' <param name="inObj">入力オブジェクト</param>
    ''' <param name="outObj">出力オブジェクト</param>
    ''' <param name="isBrToFsToIu">ブランチ-FS-IUであればTrue</param>
    ''' <param name="brToFsToIuLength">ブランチからIUまでの距離</param>
    Private Sub CheckFsToIu_1on1_SHRMu(ByVal inObj As Object, ByVal outObj As Object, ByRef isBrToFsToIu As Boolean, ByRef brToFsToIuLength As Decimal)
        ' Outputs are left untouched outside SHRM_u or when any step of the pattern fails.
        If _systemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_u Then
            Dim iFS As FlowSelector = TryCast(inObj, FlowSelector)
            If Not (iFS Is Nothing) AndAlso Not iFS.Master.IsMulti AndAlso iFS.InItems.Count = 1 Then
                Dim outIU As IndoorUnit = TryCast(outObj, IndoorUnit)
                If Not (outIU Is Nothing) AndAlso outIU.InItems.Count = 1 Then
                    ' The FlowSelector's single input tube must itself have one input, and that
                    ' input must be a ヘッダー or 分岐菅 object.
                    Dim branchTubeIn As Tube = TryCast(iFS.InItems(0), Tube)
                    If Not (branchTubeIn Is Nothing) AndAlso branchTubeIn.InItems.Count = 1 Then
                        Dim tubeInItem As Object = branchTubeIn.InItems(0)
                        Dim tubType As ObjectTypeKeys = GetObjectType(tubeInItem)
                        If tubType = ObjectTypeKeys.ヘッダー OrElse tubType = ObjectTypeKeys.分岐菅 Then
                            isBrToFsToIu = True
                            ' The length is measured from the IndoorUnit up to that header or
                            ' branch object, so it spans both tubes around the FlowSelector.
                            brToFsToIuLength = Connection.GetTopConnectedTubeLength(outIU, tubeInItem, False, Nothing)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' SHRM-uの場合、メイン配管が流れる配管の長さを計算
    ''' </summary>
    Private Function GetMainLength_R32JP() As Decimal
        ' The result is 0 when there is no main tube.
        GetMainLength_R32JP = 0
        If Not (MainTube Is Nothing) Then

            GetMainLength_R32JP = MainTube.Length

            ' Only one further tube is added: the one right after a ShutoffValve that is the main
            ' tube's sole output. Example: a main tube of 10.0 followed by a 1.5 tube past the
            ' valve gives 11.5.
            If MainTube.OutItems.Count = 1 Then
                Dim sv = TryCast(MainTube.OutItems(0), ShutoffValve)

                If Not IsNothing(sv) Then

                    If sv.OutItems.Count = 1 Then

                        Dim svTub = TryCast(sv.OutItems(0), Tube)

                        If Not IsNothing(svTub) Then

                            ' Both the ShutoffValve and this tube must have exactly one output for
                            ' the extra length to count.
                            GetMainLength_R32JP += svTub.Length

                        End If

                    End If

                End If
            End If

        End If
    End Function

#End Region

End Class
