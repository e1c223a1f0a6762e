' Handles the FlexAir side of an indoor unit: it keeps up to four internal sub-units, the internal
' tubes keyed by tube position, and the internal Y-branches or header chosen from the fixed data
' tables by capacity. SetFlexAirUnits grows or shrinks the sub-unit list to match the master's
' ControlBoardCount and removes groups headed by dropped sub-units. SetFlexAirInnerTubeSize and
' SetFlexAirInnerBranches size tubes and branches from the per-board capacity (CapacityCode
' divided by ControlBoardCount). The length functions read the tube map, and the remaining members
' resolve model name, capacity, motor size, control-wiring addresses and remote controller limits
' from the master and the owning document.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class IndoorUnit
    Inherits SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)

#Region "メンバー"
#Region "プライベートメンバー"

#End Region
#Region "プロパティ"
    ''' <summary>
    ''' FlexAir配管情報
    ''' </summary>
    Public Property FlexAirInnerTubes As Dictionary(Of FlexAirTubePos, FlexAirTube)
        Get
            Return _flexAirInnerTubes
        End Get
        Set(value As Dictionary(Of FlexAirTubePos, FlexAirTube))
            _flexAirInnerTubes = value
        End Set
    End Property
    ''' <summary>
    ''' FlexAir内部接続分岐器
    ''' </summary>
    Public Property FlexAirInnerBranch As List(Of FixedBranch)
        Get
            Return _flexAirInnerBranch
        End Get
        Set(value As List(Of FixedBranch))
            _flexAirInnerBranch = value
        End Set
    End Property

    ''' <summary>
    ''' FlexAir内部ヘッダー分岐器
    ''' </summary>
    Public Property FlexAirInnerHeader As FixedHeaderBranch
        Get
            Return _flexAirInnerHeader
        End Get
        Set(value As FixedHeaderBranch)
            _flexAirInnerHeader = value
        End Set
    End Property

    ''' <summary>
    ''' FlexAir配管情報フィールド
    ''' </summary>
    Public Property FlexAirUnits As SortedList(Of FlexAirUnitPos, FlexAirUnit)
        Get
            Return _flexAirUnits
        End Get
        Set(value As SortedList(Of FlexAirUnitPos, FlexAirUnit))
            _flexAirUnits = value
        End Set
    End Property
#End Region
#End Region
#Region "メソッド"
#Region "パブリックメソッド"
    ''' <summary>
    ''' Empties the tube map, the sub-unit list and the internal branch list, drops the header, and
    ''' resets the branch kind to BranchY. It fills nothing back in, so afterwards the tube map has
    ''' no entries and the length readers see no tubes until something else adds them.
    ''' </summary>
    Public Sub SetFlexAirInnerTubes(_doc As Document)
        _flexAirInnerTubes.Clear()
        _flexAirUnits.Clear()
        _flexAirInnerBranch.Clear()
        _flexAirInnerHeader = Nothing
        _flexAirUseBranch = FlexAirInternalBranch.BranchY
    End Sub
    ''' <summary>
    ''' 機器により配管を再設定
    ''' </summary>
    ''' <param name="_doc"></param>
    ''' <remarks></remarks>
    Public Sub SetFlexAirUnits(_doc As Document)
        Dim newUnit As FlexAirUnit
        ' The system key for new sub-units comes from this unit's own tubing system, else the
        ' document's active system, else stays -1.
        Dim sysKey As Integer = -1
        If Me.TubingSystem IsNot Nothing Then
            sysKey = Me.TubingSystem.Key
        Else
            If _doc IsNot Nothing AndAlso _doc.ActiveSystem IsNot Nothing Then
                sysKey = _doc.ActiveSystem.Key
            End If
        End If
        ' Unit1 and Unit2 are created whenever they are missing, whatever the board count, so
        ' every unit ends up with at least these two positions.
        If Not _flexAirUnits.ContainsKey(FlexAirUnitPos.Unit1) Then
            newUnit = New FlexAirUnit(sysKey, Me.Key, FlexAirUnitPos.Unit1)
            _flexAirUnits.Add(FlexAirUnitPos.Unit1, newUnit)
        End If
        If Not _flexAirUnits.ContainsKey(FlexAirUnitPos.Unit2) Then
            newUnit = New FlexAirUnit(sysKey, Me.Key, FlexAirUnitPos.Unit2)
            _flexAirUnits.Add(FlexAirUnitPos.Unit2, newUnit)
        End If
        Dim lstDelGroup = New List(Of String)
        ' Board count 3 keeps Unit1 to Unit3, 4 keeps Unit1 to Unit4, and any other value keeps
        ' only Unit1 and Unit2. Sub-units that already exist are kept as they are, so their group
        ' settings survive the call.
        Select Case _master.ControlBoardCount
            Case 3
                'Unit3追加,Unit4を削除
                If _flexAirUnits.ContainsKey(FlexAirUnitPos.Unit4) Then
                    ' The group is noted before the sub-unit is removed, because ChkDeleteGroup
                    ' reads the sub-unit's group state and name.
                    ChkDeleteGroup(_flexAirUnits(FlexAirUnitPos.Unit4), lstDelGroup)
                    _flexAirUnits.Remove(FlexAirUnitPos.Unit4)
                End If
                If Not _flexAirUnits.ContainsKey(FlexAirUnitPos.Unit3) Then
                    newUnit = New FlexAirUnit(sysKey, Me.Key, FlexAirUnitPos.Unit3)
                    _flexAirUnits.Add(FlexAirUnitPos.Unit3, newUnit)
                End If
            Case 4
                'Unit3,4追加
                If Not _flexAirUnits.ContainsKey(FlexAirUnitPos.Unit3) Then
                    newUnit = New FlexAirUnit(sysKey, Me.Key, FlexAirUnitPos.Unit3)
                    _flexAirUnits.Add(FlexAirUnitPos.Unit3, newUnit)

                End If
                If Not _flexAirUnits.ContainsKey(FlexAirUnitPos.Unit4) Then
                    newUnit = New FlexAirUnit(sysKey, Me.Key, FlexAirUnitPos.Unit4)
                    _flexAirUnits.Add(FlexAirUnitPos.Unit4, newUnit)
                End If
            Case Else
                'Unit3,4 を削除
                If _flexAirUnits.ContainsKey(FlexAirUnitPos.Unit4) Then
                    ChkDeleteGroup(_flexAirUnits(FlexAirUnitPos.Unit4), lstDelGroup)
                    _flexAirUnits.Remove(FlexAirUnitPos.Unit4)
                End If
                If _flexAirUnits.ContainsKey(FlexAirUnitPos.Unit3) Then
                    ChkDeleteGroup(_flexAirUnits(FlexAirUnitPos.Unit3), lstDelGroup)
                    _flexAirUnits.Remove(FlexAirUnitPos.Unit3)
                End If
        End Select
        ' Groups are deleted only when a document is given. Remove runs before ResetGroupControl
        ' for each collected name, and each name appears at most once.
        If _doc IsNot Nothing AndAlso lstDelGroup.Any Then
            For Each grn In lstDelGroup
                _doc.IndoorUnitGroups.Remove(grn)
                _doc.IndoorUnitGroups.ResetGroupControl(grn)
            Next
        End If
    End Sub
    ''' <summary>
    ''' 削除予定のグループが存在する場合はリストに追加する
    ''' </summary>
    ''' <param name="unit"></param>
    ''' <param name="lst"></param>
    ''' <remarks></remarks>
    Private Sub ChkDeleteGroup(unit As FlexAirUnit, ByRef lst As List(Of String))
        ' A name is collected only when the sub-unit is the group header, the name is non-empty,
        ' and the name is not already listed. Groups in which the sub-unit was only a member are
        ' left alone.
        If unit.GroupState = GroupControlStats.Header AndAlso Not String.IsNullOrEmpty(unit.GroupName) _
            AndAlso Not lst.Contains(unit.GroupName) Then
            lst.Add(unit.GroupName)
        End If
    End Sub
    ''' <summary>
    ''' 規格に応じた接続配管を返す
    ''' </summary>
    ''' <param name="tb"></param>
    ''' <param name="pos"></param>
    ''' <remarks></remarks>
    Private Sub SetFlexAirInnerTubeSize(ByRef tb As FlexAirTube, pos As FlexAirTubePos)
        ' With no master there is no capacity to size from, so the tube keeps its current sizes.
        If _master Is Nothing Then Exit Sub '室内機未設定
        Dim table As Integer = 0
        If table = 0 Then
            ' The piping table key comes from the owning collection's tubing system division. If
            ' any link in that chain is missing, it stays 0 and only rows whose table key is 0 can
            ' match.
            If _ownerCollection IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing AndAlso _ownerCollection.TubingSystem.SystemDivision IsNot Nothing Then
                table = _ownerCollection.TubingSystem.SystemDivision.PipingTableKey
            End If
        End If
        ' Capacity per control board. For example, CapacityCode 12 with 4 boards gives hp 3.
        Dim hp As Decimal = _master.CapacityCode / _master.ControlBoardCount
        Dim totalHp As Decimal = hp
        Dim pips As SortedDictionary(Of Integer, FixedPipingBase) = FixedDatas.Piping_BranchToBranch
        Dim bounds As Boolean = False

        Select Case pos
            ' The first connect-piping row for this table whose CapacityHP exceeds hp supplies
            ' both sizes. A row with a nonzero CheckLength applies only if the tube length is over
            ' CheckLength and the row's CheckOver is set, or the length is at or under CheckLength
            ' and CheckOver is clear. Otherwise the search moves on to the next row.
            Case FlexAirTubePos.ConnectUnit1 To FlexAirTubePos.ConnectUnit4
                For Each pip As FixedPiping_IndoorunitConnect In FixedDatas.Piping_IndoorunitConnect.Values
                    If pip.PipingTableKey = table AndAlso hp < pip.CapacityHP Then
                        If pip.CheckLength <> 0 Then
                            If tb.Length > pip.CheckLength Then
                                If pip.CheckOver Then
                                    tb.SuctionSize = pip.GasPipesize
                                    tb.LiquidSize = pip.Liquidsize
                                    Exit For
                                End If
                            Else
                                If Not pip.CheckOver Then
                                    tb.SuctionSize = pip.GasPipesize
                                    tb.LiquidSize = pip.Liquidsize
                                    Exit For
                                End If
                            End If
                        Else
                            tb.SuctionSize = pip.GasPipesize
                            tb.LiquidSize = pip.Liquidsize
                            Exit For
                        End If
                    End If
                Next
            ' The upper branch-to-branch tube carries every board except the first. With 12 and 4
            ' boards that is 3 × 3 = 9, and with 12 and 3 boards it is 4 × 2 = 8. Any other board
            ' count leaves a single board's hp.
            Case FlexAirTubePos.BrabchToBranchUpper
                If _master.ControlBoardCount = 3 Then
                    totalHp = hp * 2
                ElseIf _master.ControlBoardCount = 4 Then
                    totalHp = hp * 3
                End If
                bounds = True
            ' The lower branch-to-branch tube feeds the last two boards, so hp 3 gives 6.
            Case FlexAirTubePos.BrabchToBranchLower
                totalHp = hp * 2
                bounds = True
        End Select
        ' Sizes come from the first branch-to-branch row, in sorted-key order, that has a matching
        ' table and a CapacityHP above the carried capacity. If no row fits, the tube keeps its
        ' old sizes.
        If bounds AndAlso pips IsNot Nothing AndAlso totalHp <> 0 Then
            For Each pip As FixedPipingBase In pips.Values
                If pip.PipingTableKey = table AndAlso totalHp < pip.CapacityHP Then
                    tb.SuctionSize = pip.GasPipesize
                    tb.LiquidSize = pip.Liquidsize
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' FlexAirの内部分岐配管を用意する
    ''' </summary>
    ''' <param name="_doc"></param>
    ''' <remarks></remarks>
    Private Sub SetFlexAirInnerBranches(_doc As Document)
        ' The branch list and header are cleared first, so an early exit leaves no internal branch
        ' selected.
        _flexAirInnerBranch.Clear()
        _flexAirInnerHeader = Nothing
        If _master Is Nothing Then Exit Sub  '室内機が未設定の場合は配管を用意する必要がない
        Dim connectTube As Tube = GetConnectTube()
        Dim ouHP As Decimal = 0
        ' The outdoor unit capacity is used only when the single incoming item is a main tube.
        ' Otherwise ouHP stays 0 and the indoor capacity drives the choice.
        If connectTube IsNot Nothing AndAlso connectTube.IsMainTube AndAlso TubingSystem IsNot Nothing Then '主管に接続している＝中間管に接続していない
            Dim ou As FixedOutdoorUnit = TubingSystem.GetSystemOuMaster
            If ou IsNot Nothing Then ouHP = ou.CapacityCode
        End If
        ' The division key comes from this unit's tubing system when it has a division, else from
        ' the document's active system. It stays -1 when neither is available, and then only
        ' branches listing -1 can match.
        Dim tableKey As Integer = -1
        If TubingSystem Is Nothing OrElse TubingSystem.SystemDivision Is Nothing Then
            If _doc IsNot Nothing AndAlso _doc.ActiveSystem IsNot Nothing AndAlso _doc.ActiveSystem.SystemDivision IsNot Nothing Then
                tableKey = _doc.ActiveSystem.SystemDivisionKey
            End If
        Else
            tableKey = TubingSystem.SystemDivisionKey
        End If
        Select Case _flexAirUseBranch
            Case FlexAirInternalBranch.BranchY
                ' Three slots hold the capacities seen by successive Y-branches. For CapacityCode
                ' 16 on 4 boards, halfHp is 4 and the slots are 16 (or ouHP), 12 and 8. On 3
                ' boards they are 16, then about 10.67, then 0.
                Dim hps(2) As Decimal
                Dim halfHp As Decimal = _master.CapacityCode / _master.ControlBoardCount
                hps(0) = _master.CapacityCode
                If ouHP <> 0 Then hps(0) = ouHP
                Select Case _master.ControlBoardCount
                    Case 3
                        hps(1) = halfHp * 2
                    Case 4
                        hps(1) = halfHp * 3
                        hps(2) = halfHp * 2
                End Select
                For i As Integer = 0 To hps.Count - 1
                    Dim hpLoop As Decimal = hps(i)
                    ' A zero slot needs no branch. For each other slot, the first visible,
                    ' non-outdoor, two-way branch for the division whose CapacityHP exceeds the
                    ' slot is added. A slot with no match adds nothing, which shifts the later
                    ' entries forward in the list.
                    If hpLoop <> 0 Then
                        For Each fb As FixedBranch In FixedDatas.Branches
                            If Not fb.HideFlag AndAlso Not fb.ouconnect AndAlso Not fb.is3way AndAlso
                                fb.DivisionKeys.Contains(tableKey) AndAlso hpLoop < fb.CapacityHP Then
                                _flexAirInnerBranch.Add(fb)
                                Exit For
                            End If

                        Next

                    End If
                Next
            Case FlexAirInternalBranch.Header4way, FlexAirInternalBranch.Header8way
                ' Header4way looks for headers with 4 outlets, and every other header kind here
                ' looks for 8.
                Dim brCnt As Integer = If(_flexAirUseBranch = FlexAirInternalBranch.Header4way, 4, 8)
                For Each fh As FixedHeaderBranch In FixedDatas.HeaderBranches
                    If fh.IsUsable(tableKey) AndAlso fh.BranchCount = brCnt AndAlso Not fh.is3way Then
                        ' Without an outdoor capacity, the first suitable header must exceed the
                        ' indoor CapacityCode. With one, the outdoor capacity must be below the
                        ' header's UseFirstOUHPLimit.
                        If ouHP = 0 Then
                            If _master.CapacityCode < fh.CapacityHP Then
                                _flexAirInnerHeader = fh
                                Exit For
                            End If
                        Else
                            If ouHP < fh.UseFirstOUHPLimit Then
                                _flexAirInnerHeader = fh
                                Exit For
                            End If
                        End If
                    End If
                Next
        End Select
    End Sub
    ''' <summary>
    ''' FlexAir配管長合計
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFlexAirTubeTotalLength() As Decimal
        ' Sums the length of every tube in the map. Units that are not FlexAir stands report 0.
        GetFlexAirTubeTotalLength = 0
        If Not Me.IsFlexAirStand Then Exit Function
        For Each tb As FlexAirTube In _flexAirInnerTubes.Values
            GetFlexAirTubeTotalLength += tb.Length
        Next
    End Function
    ''' <summary>
    ''' FlexAir最遠配管長
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFlexAirTubeFarthestLength(_doc As Document, equivalent As Boolean, Optional coef As Decimal = 0) As Decimal
        GetFlexAirTubeFarthestLength = 0
        If _master Is Nothing Then Exit Function
        If Me.IsFlexAirStand Then
            ' When the map has no entry at the position whose enum value equals ControlBoardCount,
            ' SetFlexAirInnerTubes is called, which clears the FlexAir state.
            If Not _flexAirInnerTubes.ContainsKey(CType(_master.ControlBoardCount, FlexAirTubePos)) Then SetFlexAirInnerTubes(_doc)
            ' A missing branch-to-branch tube counts as length 0 in the path sums below.
            Dim lenBTB1st As Decimal = 0
            If _flexAirInnerTubes.ContainsKey(FlexAirTubePos.BrabchToBranchUpper) Then
                lenBTB1st = _flexAirInnerTubes(FlexAirTubePos.BrabchToBranchUpper).Length
            End If
            Dim lenBTB2nd As Decimal = 0
            If _flexAirInnerTubes.ContainsKey(FlexAirTubePos.BrabchToBranchLower) Then
                lenBTB2nd = _flexAirInnerTubes(FlexAirTubePos.BrabchToBranchLower).Length
            End If
            ' Each path runs from the inlet to one board: board 1 directly, board 2 through the
            ' upper tube, and boards 3 and 4 through both branch tubes. For example, upper 2,
            ' lower 1.5 and connects 3, 1, 2 and 2.5 give paths 3, 3, 5.5 and 6, so the result is
            ' 6. Board counts other than 2 to 4 give 0.
            Select Case _master.ControlBoardCount
                Case 2
                    GetFlexAirTubeFarthestLength = Math.Max(GetFlexAirTubeFarthestLength, _flexAirInnerTubes(FlexAirTubePos.ConnectUnit1).Length)
                    GetFlexAirTubeFarthestLength = Math.Max(GetFlexAirTubeFarthestLength, _flexAirInnerTubes(FlexAirTubePos.ConnectUnit2).Length)
                Case 3
                    GetFlexAirTubeFarthestLength = Math.Max(GetFlexAirTubeFarthestLength, _flexAirInnerTubes(FlexAirTubePos.ConnectUnit1).Length)
                    GetFlexAirTubeFarthestLength = Math.Max(GetFlexAirTubeFarthestLength, lenBTB1st + _flexAirInnerTubes(FlexAirTubePos.ConnectUnit2).Length)
                    GetFlexAirTubeFarthestLength = Math.Max(GetFlexAirTubeFarthestLength, lenBTB1st + _flexAirInnerTubes(FlexAirTubePos.ConnectUnit3).Length)
                Case 4
                    GetFlexAirTubeFarthestLength = Math.Max(GetFlexAirTubeFarthestLength, _flexAirInnerTubes(FlexAirTubePos.ConnectUnit1).Length)
                    GetFlexAirTubeFarthestLength = Math.Max(GetFlexAirTubeFarthestLength, lenBTB1st + _flexAirInnerTubes(FlexAirTubePos.ConnectUnit2).Length)
                    GetFlexAirTubeFarthestLength = Math.Max(GetFlexAirTubeFarthestLength, lenBTB1st + lenBTB2nd + _flexAirInnerTubes(FlexAirTubePos.ConnectUnit3).Length)
                    GetFlexAirTubeFarthestLength = Math.Max(GetFlexAirTubeFarthestLength, lenBTB1st + lenBTB2nd + _flexAirInnerTubes(FlexAirTubePos.ConnectUnit4).Length)
            End Select
        End If
        ' The equivalent length is the farthest length times coef, so 6 with coef 1.2 gives 7.2. A
        ' coef of 0 leaves the plain length.
        If equivalent AndAlso coef <> 0 Then
            GetFlexAirTubeFarthestLength *= coef
        End If
    End Function
    ''' <summary>
    ''' FlexAir定格機からControlPanel = 0の室内機とその内部配管長を返す
    ''' </summary>
    ''' <param name="_doc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFlexAirFarthestIndoorLength(_doc As Document)
        Dim rtn As Decimal = 0
        If Me.IsFlexAirStand Then
            ' Only the connect tubes are compared, not the branch-to-branch tubes, so the result
            ' is the longest single board connection. Absent positions are skipped.
            For pos As FlexAirTubePos = FlexAirTubePos.ConnectUnit1 To FlexAirTubePos.ConnectUnit4
                If _flexAirInnerTubes.ContainsKey(pos) Then
                    rtn = Math.Max(rtn, _flexAirInnerTubes(pos).Length)
                End If
            Next
        End If
        Return rtn
    End Function
    ''' <summary>
    ''' FlexAir分岐間配管長の最大値を返す
    ''' </summary>
    ''' <param name="_doc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFlexAirFarthestBetweenBranchLength(_doc As Document)
        Dim rtn As Decimal = 0

        '接続先制限超過の自動チェックができない（一度手動でサイズを入力すると自動チェックが動作するようになる）
        Me.SetFlexAirInnerTubes(_doc)

        If Me.IsFlexAirStand Then
            ' Walks every position value from BrabchToBranchUpper through BrabchToBranchLower,
            ' skips absent ones, and keeps the longest length.
            For pos As FlexAirTubePos = FlexAirTubePos.BrabchToBranchUpper To FlexAirTubePos.BrabchToBranchLower
                If _flexAirInnerTubes.ContainsKey(pos) Then
                    rtn = Math.Max(rtn, _flexAirInnerTubes(pos).Length)
                End If
            Next
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' A targetGroupControl from 0 to 2 requires both the group name and the control state to
    ''' match. Any other value, including the default -1, matches on name alone. The unit itself is
    ''' checked before its sub-units.
    ''' </summary>
    Public Overloads Function IsCheckGroupStatus(targetGroupName As String, Optional targetGroupControl As GroupControlStats = -1) As Boolean
        If targetGroupControl >= 0 AndAlso targetGroupControl <= 2 Then
            If GroupName = targetGroupName AndAlso GroupControl = targetGroupControl Then Return True
            If IsFlexAirStand Then
                ' Sub-units are looked up by key values 1 up to the sub-unit count, so this relies
                ' on the stored positions being numbered consecutively from 1.
                For c As Integer = 0 To Me.FlexAirUnits.Count - 1
                    Dim i As Integer = 1 + c
                    If Me.FlexAirUnits(i).GroupName = targetGroupName AndAlso Me.FlexAirUnits(i).GroupState = targetGroupControl Then Return True
                Next
            End If
        Else
            If GroupName = targetGroupName Then Return True
            If IsFlexAirStand Then
                For c As Integer = 0 To Me.FlexAirUnits.Count - 1
                    Dim i As Integer = 1 + c
                    If Me.FlexAirUnits(i).GroupName = targetGroupName Then Return True
                Next
            End If
        End If
        Return False
    End Function
    ''' <summary>True when the document has a header (indoor unit, ventilator or ERV kit) for this unit's group.</summary>
    Public Function HasGroupMaster() As Boolean
        Return _ownerCollection.Document.IndoorUnitGroups.GetHeaderUnit(GroupName) IsNot Nothing
    End Function
    ''' <summary>
    ''' True as soon as any sub-unit has a first or second remote controller. False when there are
    ''' no sub-units or none has one.
    ''' </summary>
    Public Function IsFlexAirUseRemocon() As Boolean
        Dim rtn As Boolean = False
        If Me.FlexAirUnits.Count > 0 Then
            For Each kp As KeyValuePair(Of FlexAirUnitPos, FlexAirUnit) In Me.FlexAirUnits
                Dim faUnits As FlexAirUnit = kp.Value
                If faUnits.Remocon1st IsNot Nothing OrElse faUnits.Remocon2nd IsNot Nothing Then
                    Return True
                End If
            Next
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' 基本型式に対する使用可能なオプション
    ''' </summary>
    ''' <param name="acc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UsebleOptionCheck(acc As FixedIndoorUnit_Option) As Boolean
        ' An option is usable when it appears among the master's Options or Connects values.
        ' Without a master the result is False.
        UsebleOptionCheck = False
        If _master IsNot Nothing Then
            If _master.Options.ContainsValue(acc) OrElse _master.Connects.ContainsValue(acc) Then
                UsebleOptionCheck = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the incoming tube only when exactly one item feeds this unit and that item is a
    ''' Tube. SetFlexAirInnerBranches uses it to decide whether the outdoor capacity applies.
    ''' </summary>
    Public Function GetConnectTube() As Tube
        GetConnectTube = Nothing
        If Me.InItems IsNot Nothing AndAlso Me.InItems.Count = 1 AndAlso TypeOf Me.InItems(0) Is Tube Then
            GetConnectTube = CType(Me.InItems(0), Tube)
        End If
    End Function
    ''' <summary>
    ''' モデル名称を取得します.
    ''' </summary>
    ''' <param name="getMaster"></param>
    ''' <param name="withoutMotorText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetModelName(Optional getMaster As Boolean = False, Optional withoutMotorText As Boolean = False) As String
        GetModelName = ""
        ' A non-empty temporary model name wins unless getMaster is True. Otherwise the name comes
        ' from the master, or is empty when there is no master.
        If getMaster = False AndAlso TemporaryModelName.Length > 0 Then
            GetModelName = TemporaryModelName
        Else
            If Me.Master(False) IsNot Nothing Then
                GetModelName = Me.Master(False).ModelName(withoutMotorText)
            Else
                GetModelName = ""
            End If
        End If
    End Function
    ''' <summary>
    ''' 能力を取得します
    ''' </summary>
    ''' <param name="reiDan"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCapacity(reiDan As CoolHeatKeys) As Decimal
        ' Cooling reads the master's CoolCapacity. Every other key reads HeatCapacity, using the
        ' tubing system's UseHeatMax setting. Without a master the result is 0.
        GetCapacity = 0
        If _master IsNot Nothing Then
            If reiDan = CoolHeatKeys.冷房 Then
                GetCapacity = _master.CoolCapacity
            Else
                GetCapacity = _master.HeatCapacity(TubingSystem.UseHeatMax)
            End If
        End If
    End Function
    ''' <summary>
    ''' 所要動力
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMotorSize() As Decimal
        GetMotorSize = 0
        If _master IsNot Nothing Then
            ' The document's power cycle selects the motor size: 50 Hz reads MotorSize50 and
            ' anything else reads MotorSize60.
            GetMotorSize = If(_ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, _master.MotorSize50, _master.MotorSize60)
        End If
    End Function
    ''' <summary>
    ''' 最大能力を取得します。
    ''' </summary>
    ''' <param name="reiDan"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCapacityMax(reiDan As CoolHeatKeys) As Decimal
        ' A maximum capacity of 0 or less falls back to the rated value for the same cycle. For
        ' example, CoolMax50Hz 0 with Cool50Hz 5.6 gives 5.6.
        GetCapacityMax = 0
        If _master IsNot Nothing Then
            If reiDan = CoolHeatKeys.冷房 Then
                If _ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50 Then
                    GetCapacityMax = If(_master.CoolMax50Hz > 0, _master.CoolMax50Hz, _master.Cool50Hz)
                Else
                    GetCapacityMax = If(_master.CoolMax60Hz > 0, _master.CoolMax60Hz, _master.Cool60Hz)
                End If
            Else
                If _ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50 Then
                    GetCapacityMax = If(_master.HotMax50Hz > 0, _master.HotMax50Hz, _master.Hot50Hz)
                Else
                    GetCapacityMax = If(_master.HotMax60Hz > 0, _master.HotMax60Hz, _master.Hot60Hz)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Resets the address to no parent and group address "0". It then sets "1" for a control-wiring
    ''' parent, or "2" for a child together with the parent's system text and order. A unit with no
    ''' tubing system or a wiring group key of 0 or less keeps the defaults.
    ''' </summary>
    Public Overridable Sub RefreshAddresses()
        Address.LinkedObject = Me
        Address.ParentIndoorUnitNumber = "-"
        Address.GroupAddress = "0"
        If Me.TubingSystem Is Nothing OrElse ControlWiringGroupKey <= 0 Then Exit Sub

        If IsControlWiringParent Then
            '親
            Address.GroupAddress = "1"
        Else
            Address.GroupAddress = "2"
            '親IUを探す
            Dim parenInnerFound As Boolean = False
            ' The parent is looked for first among the units in this collection and then in the
            ' other tubing systems. The first parent with the same wiring group key wins. If none
            ' is found, the parent number stays "-".
            For Each isr In _ownerCollection
                If isr.ControlWiringGroupKey = ControlWiringGroupKey AndAlso Not isr Is Me AndAlso isr.IsControlWiringParent Then
                    Address.ParentIndoorUnitNumber = isr.TubingSystem.Text & "－" & isr.Order.ToString
                    parenInnerFound = True
                    Exit For
                End If
            Next

            If parenInnerFound = False Then
                For Each ts In Me.TubingSystem.OwnerCollection
                    If Not ts Is Me.TubingSystem Then
                        For Each isr In ts.IndoorUnits
                            If isr.ControlWiringGroupKey = ControlWiringGroupKey AndAlso isr.IsControlWiringParent Then
                                Address.ParentIndoorUnitNumber = isr.TubingSystem.Text & "－" & isr.Order.ToString
                                parenInnerFound = True
                                Exit For
                            End If
                        Next
                        If parenInnerFound Then Exit For
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' 設定されているリモコンが表示可能なリモコンリストに存在していなければリストをクリアする
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CheckRemoteControllers()
        ' Allowed remote controller keys are pooled from the ceiling panel and every accessory. An
        ' empty pool means no restriction.
        Dim limitRemos As New List(Of Integer)
        If CeilingPanel IsNot Nothing Then limitRemos.AddRange(CeilingPanel.LimitedRemocons)
        If _accessories.Any Then
            For Each acc In _accessories
                limitRemos.AddRange(acc.LimitedRemocons)
            Next
        End If
        ' Only the first assigned controller is checked. If its key is not in the pool, the whole
        ' controller list is cleared.
        If limitRemos.Any AndAlso Me.RemoteControllers.Any Then
            Dim rc = Me.RemoteControllers(0)
            If Not limitRemos.Contains(rc.Key) Then
                Me.RemoteControllers.Clear()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blowoffの使用可否
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>排気口変更</remarks>
    Public Property ShowBlowoff() As Boolean
        Get
            Return _showBlowoff
        End Get
        Set(ByVal value As Boolean)
            _showBlowoff = value
        End Set
    End Property

    ''' <summary>
    ''' 高顕熱判定フラグの取得と設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Highsensible() As Boolean
        Get
            Return _highSensible
        End Get
        Set(ByVal value As Boolean)
            _highSensible = value
        End Set
    End Property

    ''' <summary>
    ''' 必要風量の取得と設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RequireAirVolume() As Decimal
        Get
            Return _requireAirVolume
        End Get
        Set(ByVal value As Decimal)
            _requireAirVolume = value
        End Set
    End Property

    ''' <summary>
    ''' 必要静圧の取得と設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RequireStaticPressure() As Decimal
        Get
            Return _requireStaticPressure
        End Get
        Set(ByVal value As Decimal)
            _requireStaticPressure = value
        End Set
    End Property

    ''' <summary>
    ''' ダクト計算結果
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DuctResult() As DuctCalcResult
        Get
            Return _ductResult
        End Get
        Set(ByVal value As DuctCalcResult)
            _ductResult = value
        End Set
    End Property

    ''' <summary>
    ''' 見積エラー発生
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DuctCalc() As Boolean
        Get
            ' Reports the master's DuctCalc flag, or False when no master is set.
            If _master IsNot Nothing Then
                DuctCalc = _master.DuctCalc
            Else
                DuctCalc = False
            End If

        End Get
    End Property

#End Region
#End Region
End Class
