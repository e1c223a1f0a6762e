' Judges whether a tube's gas, liquid and, for three-way tubes, discharge sizes fit the
' refrigerant piping master tables during a renewal check. It marks Tube.IsDiameterError and adds
' to oversize and undersize counters owned by the caller. The public function classifies the tube
' by the objects upstream and downstream of it, falling back to its riser when it touches neither.
' It then picks a table key and a demand figure in kW, rank or horsepower, and scans the master
' rows whose capacity exceeds that demand. A size match that passes the length and height limits
' clears the error; otherwise the sizes are compared with the tube's standard sizes and counted.
' DiamCheck tells whether the tube already equals a master row, which gates the extra limit
' checks, and earlier H1 and Li results are read from _results.
Imports System.Linq
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model.TubingSystemErrorCheck

Partial Public Class TubingSystemErrorCheck

    ''' <summary>
    ''' 配管径の判定
    ''' </summary>
    ''' <param name="tb"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JudgementPipeDiameterForRenewal(
        tb As Tube,
        ByRef gPipeDiaMaxErrorCount As Integer,
        ByRef gPipeDiaMinErrorCount As Integer,
        ByRef lPipeDiaMaxErrorCount As Integer,
        ByRef lPipeDiaMinErrorCount As Integer,
        ByRef dPipeDiaMaxErrorCount As Integer,
        ByRef dPipeDiaMinErrorCount As Integer) As Boolean
        ' The return value mirrors IsDiameterError in most exits: True means the tube is judged
        ' wrong, False means it is accepted. This initial True is only returned at the end, where
        ' IsDiameterError is also set True.
        Dim result As Boolean = True

        '↓2DS Mod Add 2009.09.01
        ' 主管からの分岐菅は径判定しない
        If (tb.InItems.Count > 1 OrElse tb.OutItems.Count > 1) Then
            tb.IsDiameterError = True
            Return True
        End If
        '↑2DS Mod Add 2009.09.01

        Dim upperType As ObjectTypeKeys = ObjectTypeKeys.None
        Dim downerType As ObjectTypeKeys = ObjectTypeKeys.None
        Dim upperObject As Object = Nothing
        Dim downerObject As Object = Nothing
        Dim diaMaster As SortedDictionary(Of Integer, FixedPipingBase) = Nothing ''ヘッダー、分岐管特性マスターデータ
        Dim rayOU As Decimal = 0
        ' Capacity lookups for downstream units start from lengthObject, so a riser tube can
        ' replace the tube itself further down.
        Dim lengthObject As Object = tb

        ''主管なら主管特性マスターデータ、それ以外は判定時に設定
        upperObject = _tubingSystem.Connection.GetUpperObjectUnitOrAccessory(tb, Nothing)
        downerObject = _tubingSystem.Connection.GetDownerObjectUnitOrAccessory(tb, Nothing)

        ' With nothing found on either side, the tube is assumed to belong to a riser. Without a
        ' riser, or with a riser that has no incoming item, it is flagged and returns True.
        If upperObject Is Nothing AndAlso downerObject Is Nothing Then
            Dim riser As Riser = Nothing
            Dim riserTube As Riser = Nothing
            riserTube = _tubingSystem.Risers.SearchRiserFromTube(tb.Key)
            If riserTube Is Nothing OrElse riserTube.InItems.Count = 0 Then
                tb.IsDiameterError = True
                Return True
            End If

            lengthObject = riserTube
            ' The first incoming item must be a Riser or the cast throws. The upstream object is
            ' found from that riser, while the downstream object and lengthObject come from the
            ' riser tube.
            riser = CType(riserTube.InItems(0), Riser)
            upperObject = _tubingSystem.Connection.GetUpperObjectUnitOrAccessory(riser, Nothing)
            downerObject = _tubingSystem.Connection.GetDownerObjectUnitOrAccessory(riserTube, Nothing)

        End If

        ' Risers are folded into ObjectTypeKeys.分岐菅 below, so the pair list in the second Case
        ' needs no riser entries.
        upperType = GetObjectType(upperObject)
        downerType = GetObjectType(downerObject)

        '以降の条件に立ち管の場合は分岐菅と扱う
        If upperType = ObjectTypeKeys.立ち管 Then
            upperType = ObjectTypeKeys.分岐菅
        End If
        If downerType = ObjectTypeKeys.立ち管 Then
            downerType = ObjectTypeKeys.分岐菅
        End If

        ' The default table key is replaced by the renewal key only in renewal mode, and only when
        ' the renewal key is non-zero.
        Dim searchTablekey As Integer = _tubingSystem.SystemDivision.PipingTableKey

        '2014/10/28 Tube.IsRenewalをやめて、System設定値のみ判定する
        If (_tubingSystem.RenewalMode AndAlso _tubingSystem.SystemDivision.PipingTableKey_Renewal <> 0) Then
            searchTablekey = _tubingSystem.SystemDivision.PipingTableKey_Renewal
        End If

        '2024/09/27
        With Me

            ' For OtherRef, tubes on the main run always use the renewal key, even when
            ' RenewalMode is off or that key is zero. The other renewal types leave the key as it
            ' was.
            Select Case Me._tubingSystem.JPMini_RenewalType
                Case GlobalModule.JPMini_RenewalType.OtherRef

                    Dim mainTubeList As New List(Of Tube)

                    ' mainTubeList is passed in empty and is expected to come back filled with the
                    ' tubes of the main run. Contains then tests tb by reference.
                    _tubingSystem.Connection.GetMainTubeLength(_tubingSystem.MainTube, False, Nothing, mainTubeList)

                    If mainTubeList.Contains(tb) = True Then
                        searchTablekey = _tubingSystem.SystemDivision.PipingTableKey_Renewal
                    End If

                Case GlobalModule.JPMini_RenewalType.SameRef
                Case GlobalModule.JPMini_RenewalType.Replace
                Case GlobalModule.JPMini_RenewalType.None
            End Select

        End With

        With tb

            ' The tube's current sizes are captured once; every later comparison, against master
            ' rows or standard sizes, uses these three values.
            Dim gasSize As Decimal = .BasePipes.Gaz
            Dim liquidSize As Decimal = .BasePipes.Liquid
            Dim dischargeSize As Decimal = .BasePipes.Discharge

            ' An automatically sized tube whose diameter is already standard is accepted without
            ' any table scan, and no counter changes.
            If .Renewal_ManualSized = False AndAlso .DiameterIsStandard = True Then
                .IsDiameterError = False
                Return False
            End If

            '判定対象となるマスターデータ
            Dim tubeDiameters As New List(Of FixedPipingBase)
            Dim tubeDiameters_kW As New List(Of FixedPiping_IndoorunitConnect)

            '処理用変数
            Dim refRayOu As Double = 0
            Dim flgRayOu As Boolean = False
            Dim isBtoB As Boolean = False
            Dim isMainToB As Boolean = False
            Dim isBtoBrenewal As Boolean = False
            Dim BtoBrenewalH1 As Decimal = 0

            ' For OtherRef and Replace the H1 actual length is read from the earlier results. If
            ' it is absent, BtoBrenewalH1 stays 0 and the RefrigerantSaveH1 limit can never
            ' exclude a row.
            If (_tubingSystem.JPMini_RenewalType = GlobalModule.JPMini_RenewalType.OtherRef) OrElse
               (_tubingSystem.JPMini_RenewalType = GlobalModule.JPMini_RenewalType.Replace) Then
                isBtoBrenewal = True
                Dim tmpCheckItem As New SystemCheckList.CheckItem
                If _results.GetItemByItemKey(SystemCheckKeys.H1実長, tmpCheckItem) = True Then
                    BtoBrenewalH1 = CType(tmpCheckItem.Value, Decimal)
                End If
            End If

            ' Select Case True takes the first Case whose condition is True, so the order matters.
            ' A main tube or a tube fed by an outdoor unit wins over the branch pairs, which win
            ' over indoor unit, end cap, any two known types, and the rest.
            Select Case True
                Case .IsMainTube OrElse upperType = ObjectTypeKeys.室外機

                    ''2021/10/20 Mod
                    If CBool(tb.IsSelectedByKW) Then

                        If FixedDatas.Piping_Mainpipe_kW.Values.Where(Function(t) t.PipingTableKey = searchTablekey).Any = True Then
                            flgRayOu = True
                        Else
                            flgRayOu = False
                        End If

                    Else

                        If FixedDatas.Piping_Mainpipe.Values.Where(Function(t) t.PipingTableKey = searchTablekey).Any = True Then
                            flgRayOu = False
                        Else
                            flgRayOu = True
                        End If

                    End If

                    ' Without an outdoor unit master the function returns False without setting
                    ' IsDiameterError, so the flag keeps whatever value it already had.
                    Dim ou As FixedOutdoorUnit = Me._tubingSystem.GetSystemOuMaster()
                    If ou Is Nothing Then
                        '室外機が存在しない場合
                        Return False
                    End If

                    ' The demand figure must be in the same unit as the chosen table: CoolCapacity
                    ' against the kW main table, CapacityCode against the horsepower one.
                    If flgRayOu = True Then
                        diaMaster = FixedDatas.Piping_Mainpipe_kW
                        rayOU = ou.CoolCapacity
                    Else
                        diaMaster = FixedDatas.Piping_Mainpipe
                        rayOU = ou.CapacityCode
                    End If

                    ' isMainToB makes the later row scan apply the main length and H1 limits
                    ' instead of the branch limits.
                    isMainToB = True

                ' Every pairing among ObjectTypeKeys.分岐菅 (risers included), ヘッダー, 電磁弁 and
                ' シャットオフバルブ lands here, except a pair of two valves. Only this Case can set
                ' isBtoB.
                Case (upperType = ObjectTypeKeys.分岐菅 AndAlso downerType = ObjectTypeKeys.分岐菅) OrElse
                        (upperType = ObjectTypeKeys.分岐菅 AndAlso downerType = ObjectTypeKeys.ヘッダー) OrElse
                        (upperType = ObjectTypeKeys.ヘッダー AndAlso downerType = ObjectTypeKeys.ヘッダー) OrElse
                        (upperType = ObjectTypeKeys.ヘッダー AndAlso downerType = ObjectTypeKeys.分岐菅) OrElse
                        (upperType = ObjectTypeKeys.分岐菅 AndAlso downerType = ObjectTypeKeys.電磁弁) OrElse
                        (upperType = ObjectTypeKeys.ヘッダー AndAlso downerType = ObjectTypeKeys.電磁弁) OrElse
                        (upperType = ObjectTypeKeys.電磁弁 AndAlso downerType = ObjectTypeKeys.分岐菅) OrElse
                        (upperType = ObjectTypeKeys.電磁弁 AndAlso downerType = ObjectTypeKeys.ヘッダー) OrElse
                        (upperType = ObjectTypeKeys.分岐菅 AndAlso downerType = ObjectTypeKeys.シャットオフバルブ) OrElse
                        (upperType = ObjectTypeKeys.ヘッダー AndAlso downerType = ObjectTypeKeys.シャットオフバルブ) OrElse
                        (upperType = ObjectTypeKeys.シャットオフバルブ AndAlso downerType = ObjectTypeKeys.分岐菅) OrElse
                        (upperType = ObjectTypeKeys.シャットオフバルブ AndAlso downerType = ObjectTypeKeys.ヘッダー)

                    '2012/04/27
                    '分岐菅でガス液が主管と同じ径の場合は、その径を優先する
                    If _tubingSystem.MainTube IsNot Nothing Then
                        ' When gas and liquid equal the main tube's sizes, and discharge too for a
                        ' three-way tube, isBtoB lets the first qualifying row that passes its
                        ' limits accept the tube whatever sizes that row lists.
                        If .BasePipes.Gaz = _tubingSystem.MainTube.BasePipes.Gaz AndAlso
                           .BasePipes.Liquid = _tubingSystem.MainTube.BasePipes.Liquid Then

                            If tb.Type = GlobalModule.TubeTypes._3Way Then
                                If tb.BasePipes.Discharge = _tubingSystem.MainTube.BasePipes.Discharge Then
                                    isBtoB = True
                                End If
                            Else
                                isBtoB = True
                            End If
                        End If
                    End If

                    '2021/10/20 Mod
                    If CBool(tb.IsSelectedByKW) Then
                        If FixedDatas.Piping_BranchToBranch_kW.Values.Where(Function(t) t.PipingTableKey = searchTablekey).Any = True Then
                            flgRayOu = True
                        Else
                            flgRayOu = False
                        End If
                    Else
                        If FixedDatas.Piping_BranchToBranch.Values.Where(Function(t) t.PipingTableKey = searchTablekey).Any = True Then
                            flgRayOu = False
                        Else
                            flgRayOu = True
                        End If
                    End If

                    If flgRayOu = True Then
                        diaMaster = FixedDatas.Piping_BranchToBranch_kW
                        ' Demand is the cooling capacity of every indoor unit below lengthObject,
                        ' summed in kW or horsepower to match the chosen table.
                        rayOU = _tubingSystem.Connection.GetBottomConnectedIndoorUnitsCapacity(lengthObject, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)
                    Else
                        diaMaster = FixedDatas.Piping_BranchToBranch
                        rayOU = _tubingSystem.Connection.GetBottomConnectedIndoorUnitsCapacity(lengthObject, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                    End If

                Case (downerType = ObjectTypeKeys.室内機)

                    ' The horsepower demand is the indoor unit's CapacityCode. When the rank table
                    ' is chosen below, it is replaced by CapacityRank, or 0 when the unit has no
                    ' master.
                    rayOU = CType(downerObject, IndoorUnit).Master(False).CapacityCode
                    Dim iu As IndoorUnit = CType(downerObject, IndoorUnit)

                    '2021/10/20 Mod
                    If CBool(tb.IsSelectedByKW) Then

                        If FixedDatas.Piping_IndoorunitConnect_Rank.Values.Where(Function(t) t.PipingTableKey = searchTablekey).Any = True Then
                            flgRayOu = True
                        Else
                            flgRayOu = False
                        End If

                    Else

                        If FixedDatas.Piping_IndoorunitConnect.Values.Where(Function(t) t.PipingTableKey = searchTablekey).Any = True Then
                            flgRayOu = False
                        Else
                            flgRayOu = True
                        End If

                    End If

                    If flgRayOu = True Then
                        rayOU = If(iu.Master(False) IsNot Nothing, iu.Master(False).CapacityRank, 0)
                    End If
                    If iu.IsDxKit Then
                    End If

                    ' This branch scans its own indoor connection table, decides the result itself
                    ' and never reaches the shared diaMaster scan below.
                    Dim targetTubeingDiameterMaster = FixedDatas.Piping_IndoorunitConnect
                    ''2023/03/08 
                    If flgRayOu = True Then
                        targetTubeingDiameterMaster = FixedDatas.Piping_IndoorunitConnect_Rank
                    End If

                    For Each ii As FixedPiping_IndoorunitConnect In targetTubeingDiameterMaster.Values

                        If ii.PipingTableKey = searchTablekey Then
                            Dim _CheckFlag As Boolean = False
                            ' The pipe length from the indoor unit up to the upstream object is
                            ' measured for each matching row. CheckLength and UsableLengthLimit
                            ' are compared against it.
                            Dim LineLength As Decimal = _tubingSystem.Connection.GetTopConnectedTubeLength(
                            downerObject,
                            upperObject, False, Nothing)
                            Dim Capacity As Decimal = ii.CapacityHP
                            If flgRayOu = True Then
                                Capacity = ii.CapacityRank
                            End If

                            ' FromFS rows never apply. With a non-zero CheckLength, a row with
                            ' CheckOver applies only when the line is longer than CheckLength, and
                            ' a row without CheckOver only when it is not. Both also need demand
                            ' below Capacity. For example, with CheckLength 10, CheckOver True,
                            ' demand 2 and Capacity 3, the row applies for a 15 m line but not for
                            ' an 8 m one.
                            If Not ii.FromFS Then
                                If ii.CheckLength <> 0 Then
                                    If ii.CheckLength < LineLength Then
                                        If ii.CheckOver AndAlso rayOU < Capacity Then
                                            _CheckFlag = True
                                        End If
                                    ElseIf Not ii.CheckOver AndAlso rayOU < Capacity Then
                                        _CheckFlag = True
                                    End If
                                ElseIf rayOU < Capacity Then
                                    _CheckFlag = True
                                End If
                            End If

                            If _CheckFlag Then
                                ' After the first applicable row fixes refRayOu, rows of any other
                                ' capacity are passed over, even if their sizes would match.
                                If refRayOu = 0 OrElse refRayOu = Capacity Then
                                    If ii.GasPipesize > 0 AndAlso ii.Liquidsize > 0 Then

                                        Dim checkRenewalGaz As Boolean = True

                                        ' A row whose UsableLengthLimit the line exceeds can still
                                        ' fix refRayOu, but a size match against it does not
                                        ' accept the tube.
                                        If ii.UsableLengthLimit > 0 AndAlso
                                            LineLength > ii.UsableLengthLimit Then
                                            checkRenewalGaz = False
                                        End If

                                        If gasSize = ii.GasPipesize AndAlso liquidSize = ii.Liquidsize Then

                                            If checkRenewalGaz = True Then
                                                .IsDiameterError = False
                                                Return False
                                            Else

                                            End If

                                        End If

                                        refRayOu = Capacity
                                    End If
                                End If
                            End If
                        End If
                    Next

                    '都合により判定不能だと青色表現となる。
                    If .Shape IsNot Nothing AndAlso
                    CType(.Shape, SdoShape).LineColor = Drawing.Color.Red Then
                        .IsDiameterError = False
                        Return False
                    End If

                    '当該配管の配管径規格にもマスターデータにもない配管径のときは、
                    '配管径が表現されていたとしても実際は配管径が細いという
                    '前提で位相比較する。(＝正しい配管径情報だと判断する。)
                    'マスターデータしかないので、ガス、液ともに判定する。
                    If liquidSize > .StandardLiquidPipeSise Then
                        lPipeDiaMaxErrorCount += 1
                    ElseIf liquidSize < .StandardLiquidPipeSise Then
                        lPipeDiaMinErrorCount += 1

                    End If

                    If gasSize > .StandardGasPipeSize Then
                        gPipeDiaMaxErrorCount += 1
                    ElseIf gasSize < .StandardGasPipeSize Then
                        gPipeDiaMinErrorCount += 1

                    End If

                    ' Reached when no row accepted the tube, whether or not a counter changed.
                    .IsDiameterError = True
                    Return True

                ' For an end cap the demand is 0, so every row with a positive capacity passes the
                ' capacity test, and the first such row in key order fixes refRayOu.
                Case (downerType = ObjectTypeKeys.エンドキャップ)

                    If CBool(tb.IsSelectedByKW) Then
                        If FixedDatas.Piping_BranchToBranch_kW.Values.Where(Function(t) t.PipingTableKey = searchTablekey).Any = True Then
                            flgRayOu = True
                        Else
                            flgRayOu = False
                        End If
                    Else
                        If FixedDatas.Piping_BranchToBranch.Values.Where(Function(t) t.PipingTableKey = searchTablekey).Any = True Then
                            flgRayOu = False
                        Else
                            flgRayOu = True
                        End If
                    End If

                    If flgRayOu = True Then
                        diaMaster = FixedDatas.Piping_BranchToBranch_kW
                        rayOU = 0
                    Else
                        diaMaster = FixedDatas.Piping_BranchToBranch
                        rayOU = 0
                    End If

                ' Two known object types that no earlier Case matched are judged on the
                ' branch-to-branch tables by downstream demand. isBtoB stays False here.
                Case (downerType <> ObjectTypeKeys.None AndAlso upperType <> ObjectTypeKeys.None)
                    If CBool(tb.IsSelectedByKW) Then
                        If FixedDatas.Piping_BranchToBranch_kW.Values.Where(Function(t) t.PipingTableKey = searchTablekey).Any = True Then
                            flgRayOu = True
                        Else
                            flgRayOu = False
                        End If
                    Else
                        If FixedDatas.Piping_BranchToBranch.Values.Where(Function(t) t.PipingTableKey = searchTablekey).Any = True Then
                            flgRayOu = False
                        Else
                            flgRayOu = True
                        End If
                    End If

                    If flgRayOu = True Then
                        diaMaster = FixedDatas.Piping_BranchToBranch_kW
                        rayOU = _tubingSystem.Connection.GetBottomConnectedIndoorUnitsCapacity(lengthObject, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)
                    Else
                        diaMaster = FixedDatas.Piping_BranchToBranch
                        rayOU = _tubingSystem.Connection.GetBottomConnectedIndoorUnitsCapacity(lengthObject, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                    End If

                ' At least one side is unknown here; the same branch-to-branch tables and
                ' downstream demand are used as in the Case above.
                Case Else

                    If CBool(tb.IsSelectedByKW) Then


                        If FixedDatas.Piping_BranchToBranch_kW.Values.Where(Function(t) t.PipingTableKey = searchTablekey).Any = True Then
                            flgRayOu = True
                        Else
                            flgRayOu = False
                        End If

                    Else

                        If FixedDatas.Piping_BranchToBranch.Values.Where(Function(t) t.PipingTableKey = searchTablekey).Any = True Then
                            flgRayOu = False
                        Else
                            flgRayOu = True
                        End If

                    End If

                    If flgRayOu = True Then
                        diaMaster = FixedDatas.Piping_BranchToBranch_kW
                        rayOU = _tubingSystem.Connection.GetBottomConnectedIndoorUnitsCapacity(lengthObject, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)
                    Else
                        diaMaster = FixedDatas.Piping_BranchToBranch
                        rayOU = _tubingSystem.Connection.GetBottomConnectedIndoorUnitsCapacity(lengthObject, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                    End If

            End Select

            '以下ガス、液の定格サイズともに判定、
            'マスターデータには無い配管径を判定では大きいものとして判定する
            If diaMaster IsNot Nothing Then
                '条件に該当する配管径について適格な物を求める。
                '今は両配管径が規格に縛られすぎている！(小から大へだけ許容する)
                For Each fd As FixedPipingBase In diaMaster.Values


                    ' Only rows of the chosen table key are considered. The capacity figure is
                    ' CoolCapacity for kW tables and CapacityHP otherwise, matching how rayOU was
                    ' computed.
                    If fd.PipingTableKey = searchTablekey Then

                        Dim CapacityHP As Double = 0
                        CapacityHP = CType(fd.CapacityHP, Double)
                        If flgRayOu = True Then
                            CapacityHP = CType(fd.CoolCapacity, Double)
                        End If
                        '以下を対象とする
                        '主管に代わる基準径・・・最小径
                        '本判定では対象外

                        '主管・・・最大２段階
                        '●主管からの分岐管に対する範囲は、物件に於ける主管の径と対象マスターデータの径の間
                        '(但し、その範囲に良いマスターデータがない場合はノーチェックとなる)
                        '主管より太い分岐管(部材)の接続下流側対象機器最大能力以上での相手側親管の基準径・・・最大１段階
                        'そのほかの場合の対象機器最大能力以上での基準径・・・最大２段階

                        '従管・・・最大１段階
                        '下記の４つに当てはまるなら対象機器(子)の最大能力以上での 基準径・・・全域
                        '対象機器が電磁弁
                        '対象機器が分岐管
                        '自身に接続する分岐管が主管と同径の主管から分岐する分岐管
                        '自身に接続する分岐管が主管より太い径の分岐管の下流に接続
                        'そのほかの場合の対象機器(子)の最大能力以上での 基準径・・・最大１段階

                        '配管接続迄の最堂長がマスターデータに設定されている場合はそれを計算した数値が設定されている時のみ判定を行う

                        If CapacityHP > 0 AndAlso rayOU < CapacityHP Then

                            ' A row qualifies when its capacity is positive and exceeds the
                            ' demand. For example, with demand 7.1 kW and rows visited at 5.6, 9.0
                            ' and 11.2, the 9.0 row fixes refRayOu and the 11.2 row is skipped.
                            Dim fdNext As FixedPipingBase = fd

                            If refRayOu = 0 OrElse refRayOu = CapacityHP Then

                                If fdNext.GasPipesize > 0 AndAlso fdNext.Liquidsize > 0 Then

                                    Dim chkFlg As Boolean = True

                                    ' On the main run the row is rejected when the total main
                                    ' length exceeds RefrigerantSaveLength. In OtherRef or Replace
                                    ' mode it is also rejected when H1 exceeds RefrigerantSaveH1;
                                    ' a zero limit disables either check.
                                    If isMainToB = True Then
                                        If fdNext.RefrigerantSaveLength > 0 AndAlso _tubingSystem.Connection.GetMainTubeLength(_tubingSystem.MainTube, False, Nothing, Nothing) > fdNext.RefrigerantSaveLength Then
                                            chkFlg = False
                                        End If
                                        If isBtoBrenewal = True Then
                                            If fdNext.RefrigerantSaveH1 > 0 AndAlso BtoBrenewalH1 > fdNext.RefrigerantSaveH1 Then
                                                chkFlg = False
                                            End If
                                        End If
                                    Else

                                        ' The Li and RealLimit checks apply only when the tube
                                        ' already has exactly this row's sizes. A row the tube
                                        ' does not match keeps chkFlg True.
                                        Dim retDiaChk As Boolean = DiamCheck(tb, fd)

                                        '第１分岐後の最遠相当長 Li  
                                        If fdNext.LiLimit > 0 Then
                                            If retDiaChk = True Then
                                                Dim tmpCheckItem As New SystemCheckList.CheckItem
                                                ' The farthest equivalent length after the first
                                                ' branch comes from the earlier check results;
                                                ' exceeding LiLimit rejects this row.
                                                GetValueSystemCheck(tmpCheckItem, SystemCheckKeys.第一分岐後の最遠相当長Li)
                                                If tmpCheckItem.Value > fdNext.LiLimit Then
                                                    chkFlg = False
                                                End If
                                            End If
                                        End If

                                        '(2)それ以降  L2, L2+L3
                                        If fdNext.RealLimit <> 0 Then


                                            If retDiaChk = True Then

                                                ' ItSelf limits the tube's own length and H1 limits
                                                ' the H1 actual length. A missing H1 result, or any
                                                ' other limit type, leaves the row usable.
                                                Select Case fdNext.RealLimitType
                                                    Case GlobalModule.BtoBLimitTypes.ItSelf
                                                        If tb.Length <= fdNext.RealLimit Then
                                                            '何もしない
                                                        Else
                                                            chkFlg = False
                                                        End If
                                                    Case GlobalModule.BtoBLimitTypes.H1
                                                        Dim tmpCheckItem As New SystemCheckList.CheckItem
                                                        If _results.GetItemByItemKey(SystemCheckKeys.H1実長, tmpCheckItem) = True Then
                                                            If tmpCheckItem.Value > fdNext.RealLimit Then
                                                                chkFlg = False
                                                            End If
                                                        End If
                                                    Case Else
                                                        '何もしない
                                                End Select


                                            End If

                                        End If

                                        If chkFlg = True Then
                                            '但し、主管との比較が条件に入っているのであればそれを流用する
                                            '条件に入っていなければ、ノーチェックとして大きなものから採用する
                                            If isBtoB = True Then
                                                .IsDiameterError = False
                                                Return False
                                            End If
                                        End If

                                    End If

                                    '対象線以外の場合
                                    If gasSize = fdNext.GasPipesize AndAlso liquidSize = fdNext.Liquidsize Then

                                        If chkFlg = True Then

                                            '3分岐の場合は径判定を行う
                                            If .Type = GlobalModule.TubeTypes._2Way Then
                                                .IsDiameterError = False
                                                Return False
                                            ElseIf .Type = GlobalModule.TubeTypes._3Way Then
                                                Dim dsFlag As Boolean = False
                                                dsFlag = True
                                                If dsFlag AndAlso dischargeSize = fdNext.DischargeSize Then
                                                    .IsDiameterError = False
                                                    Return False
                                                End If
                                            End If

                                        End If

                                    End If

                                    ' The capacity is recorded even when sizes did not match, so
                                    ' rows with a larger capacity are never tried.
                                    refRayOu = CapacityHP

                                End If

                            End If
                            fdNext = Nothing

                        End If

                    End If

                Next

                '都合により判定不能だと青色表現となる。
                If .Shape IsNot Nothing AndAlso
                        CType(.Shape, SdoShape).LineColor = Drawing.Color.Red Then
                    .IsDiameterError = False
                    Return False
                End If

                '当該配管の配管径規格にもマスターデータにもない配管径のときは、
                '配管径が表現されていたとしても実際は配管径が細いという
                '前提で位相比較する。(＝正しい配管径情報だと判断する。)
                'マスターデータしかないので、ガス、液ともに判定する。
                '2012/04/27
                '分岐菅でガス液が主管と同じ径の場合は、その径を優先する

                Dim targetMainTubeGaz As Decimal = 0
                Dim targetMainTubeLiquid As Decimal = 0
                Dim targetMainTubeDischarge As Decimal = 0
                If _tubingSystem.MainTube IsNot Nothing Then
                    targetMainTubeGaz = _tubingSystem.MainTube.BasePipes.Gaz
                    targetMainTubeLiquid = _tubingSystem.MainTube.BasePipes.Liquid
                    targetMainTubeDischarge = _tubingSystem.MainTube.BasePipes.Discharge
                End If

                ' An oversize is counted only when it does not exceed the main tube's size. For
                ' example, with standard 9.52 and main 12.7, a 12.7 tube counts but a 15.88 tube
                ' does not.
                If liquidSize > .StandardLiquidPipeSise Then
                    If (liquidSize > targetMainTubeLiquid) = False Then
                        lPipeDiaMaxErrorCount += 1
                    End If
                ElseIf liquidSize < .StandardLiquidPipeSise Then
                    ' An undersize on a non-main tube is ignored when its standard is larger than
                    ' the main tube and its size equals the main tube. For example, with standard
                    ' 12.7 and main 9.52, a 9.52 tube is not counted but a 6.35 tube is.
                    If .IsMainTube = False AndAlso
                       .StandardLiquidPipeSise > targetMainTubeLiquid AndAlso
                       liquidSize = targetMainTubeLiquid Then
                        '何もしない
                    Else
                        lPipeDiaMinErrorCount += 1
                    End If
                End If

                ' Gas follows the same oversize and undersize rules as liquid, using the main
                ' tube's gas size.
                If gasSize > .StandardGasPipeSize Then
                    If (gasSize > targetMainTubeGaz) = False Then
                        gPipeDiaMaxErrorCount += 1
                    End If

                ElseIf gasSize < .StandardGasPipeSize Then
                    If .IsMainTube = False AndAlso
                            .StandardGasPipeSize > targetMainTubeGaz AndAlso
                            gasSize = targetMainTubeGaz Then
                        '何もしない
                    Else
                        gPipeDiaMinErrorCount += 1
                    End If
                End If

                ' Discharge sizes are judged only for three-way tubes, under the same rules.
                If .Type = GlobalModule.TubeTypes._3Way Then


                    If dischargeSize > .StandardDisPipeSize Then
                        If (dischargeSize > targetMainTubeDischarge) = False Then
                            dPipeDiaMaxErrorCount += 1
                        End If
                    ElseIf dischargeSize < .StandardDisPipeSize Then
                        If .IsMainTube = False AndAlso
                                .StandardDisPipeSize > targetMainTubeDischarge AndAlso
                                dischargeSize = targetMainTubeDischarge Then
                            '主管と同じなので何もしない
                        Else
                            dPipeDiaMinErrorCount += 1
                        End If
                    End If
                End If

            End If

        End With

        ' Reached after the counting above, or when no table was chosen, in which case no counter
        ' changes.
        tb.IsDiameterError = True
        Return result

    End Function

    ''' <summary>
    ''' True when gas and liquid equal the row's sizes, and for a three-way tube when discharge also
    ''' matches. The public function uses this only to decide whether the Li and RealLimit checks
    ''' apply to a row.
    ''' </summary>
    Private Function DiamCheck(
            tb As Tube,
            fixdata As FixedPipingBase
        ) As Boolean

        Dim flg As Boolean = False
        flg = tb.BasePipes.Gaz = fixdata.GasPipesize AndAlso tb.BasePipes.Liquid = fixdata.Liquidsize
        If tb.Type = GlobalModule.TubeTypes._3Way Then
            flg = flg AndAlso tb.BasePipes.Discharge = fixdata.DischargeSize
        End If

        Return flg

    End Function

End Class
