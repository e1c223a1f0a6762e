' 自動容量選定部分
Imports System.Math
Imports System.Collections.Generic

Imports VALVIRIO.SystemDrawingModel.Global
Imports VALVIRIO.SystemDrawingModel.Performance.MasterData

Partial Public Class CalculationActualCapacity

#Region "Static定数"

#End Region

#Region "内部変数"

    ''' <summary>
    ''' Sizes the outdoor unit of a tubing system. It tries candidate outdoor unit masters in turn,
    ''' recalculates indoor and outdoor capacities for each, and keeps the first one that passes.
    ''' The constructor snapshots outdoor connection tube values and outdoor unit elevations before
    ''' any trial changes them. Each trial in CalculationVRF rebuilds the tubes and connections, so
    ''' OverWriteOuTubeInfo writes the snapshot back before recalculating. Calculation picks a
    ''' per-type routine from the system flags, and the read-only properties expose the results.
    ''' SideOverWriteOuTubeInfo copies the same snapshot onto another tubing system.
    ''' </summary>
    Private _resultOuCool As calcOUResult = New calcOUResult
    Private _resultOuHeat As calcOUResult = New calcOUResult
    ''' <summary>
    ''' Snapshot slots for indices 0 to 7, one per outdoor connection tube position; a slot stays
    ''' Nothing where that tube position is empty.
    ''' </summary>
    Private _ouTubeInfo(7) As OUTubeInfo
    ''' <summary>
    ''' Elevation snapshot indexed by the unit's position in the OutdoorUnits list;
    ''' OverWriteOuTubeInfo restores only positions 1 to 3.
    ''' </summary>
    Private _ouElevations(5) As Decimal
    ''' <summary>
    ''' When True, CalculationVRF hands the whole job to CalcAHU_1on1 and skips the candidate loop.
    ''' </summary>
    Private _ahu1on1 As Boolean = False
    Private _roomGroups As List(Of RoomGroup) = New List(Of RoomGroup)

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' Softening, the 2023 logic and indoor capacity correction are switched on only for the Middle
    ''' East build region, and only when both the S and Pro modes are active.
    ''' </summary>
    Sub New(ByVal ts As TubingSystem)
        If (GetBuildRegionKey() = GlobalModule.FirstRegionKeys.MiddleEast) Then
            Me._calcSoftening = (RootConstants.IsSMode AndAlso RootConstants.IsProMode)
            Me._calcLogic2023 = Me._calcSoftening
            Me._correctIuCapa = (Me._calcSoftening AndAlso ts.CorrectIuCapa)
        End If
        ' The AHU flag is read only when performance data is loaded; otherwise it stays False and
        ' the normal sizing path runs.
        If FixedDatas.PerformanceData.Any Then
            Me._ahu1on1 = ts.IsAHU1on1Connect
        End If

        Me._ts = ts
        Me._resultCool_SOLVIMEX = New Dictionary(Of String, calcIUResult)()
        Me._resultHeat_SOLVIMEX = New Dictionary(Of String, calcIUResult)

        ' The first pass allocates a snapshot object for each existing tube, and the second pass
        ' fills in its length, coefficient, bend counts and equivalent length.
        For i As Integer = 0 To Me._ts.OuConnectTubes.Count - 1
            If Not Me._ts.OuConnectTubes.ItemAt(i) Is Nothing Then
                Me._ouTubeInfo(i) = New OUTubeInfo
            Else
                Me._ouTubeInfo(i) = Nothing
            End If
        Next

        For i As Integer = 0 To Me._ts.OuConnectTubes.Count - 1
            If Not Me._ts.OuConnectTubes.ItemAt(i) Is Nothing Then
                Dim outubeinfo As OUTubeInfo = Me._ouTubeInfo(i)
                If (Not outubeinfo Is Nothing) Then
                    outubeinfo.Length = Me._ts.OuConnectTubes.ItemAt(i).Length
                    outubeinfo.EquivalentRatio = Me._ts.OuConnectTubes.ItemAt(i).EquivalentCoef
                    outubeinfo.BendCountNormal = Me._ts.OuConnectTubes.ItemAt(i).BendCountNormal
                    outubeinfo.BendCountLong = Me._ts.OuConnectTubes.ItemAt(i).BendCountLong
                    outubeinfo.EquivalentLength = Me._ts.OuConnectTubes.ItemAt(i).EquivalentLength
                End If
            Else
                Me._ouTubeInfo(i) = Nothing
            End If
        Next

        ' Positions 0 to 3 start at zero, so a position with no unit restores an elevation of 0.
        For index As Integer = 0 To 3
            Me._ouElevations(index) = 0
        Next

        ' Each unit's elevation is stored at its list position, except the unit whose Key is 1,
        ' whose position keeps 0.
        For Each ou As OutdoorUnit In Me._ts.OutdoorUnits
            If ou.Key <> 1 Then
                Me._ouElevations(Me._ts.OutdoorUnits.IndexOf(ou)) = ou.Elevation
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs after the refresh calls in each CalculationVRF trial, so that the trial's capacity
    ''' calculation uses the snapshot tube values and elevations rather than the values the refresh
    ''' left.
    ''' </summary>
    Private Sub OverWriteOuTubeInfo()
        For index As Integer = 1 To 3
            If (index < Me._ts.OutdoorUnits.Count) AndAlso (Not Me._ts.OutdoorUnits.ItemAt(index) Is Nothing) Then
                Me._ts.OutdoorUnits.ItemAt(index).Elevation = Me._ouElevations(index)
            End If
        Next

        For i As Integer = 0 To Me._ts.OuConnectTubes.Count - 1
            Dim tube As Tube = Me._ts.OuConnectTubes.ItemAt(i)
            If Not tube Is Nothing AndAlso Not Me._ouTubeInfo(i) Is Nothing Then
                tube.Length = Me._ouTubeInfo(i).Length
                tube.EquivalentCoef = Me._ouTubeInfo(i).EquivalentRatio
                tube.BendCountNormal = Me._ouTubeInfo(i).BendCountNormal
                tube.BendCountLong = Me._ouTubeInfo(i).BendCountLong
                tube.EquivalentLength = Me._ouTubeInfo(i).EquivalentLength
            End If
        Next
    End Sub

    '非表示モデルの場合にOU関連の情報を反映させる
    Public Sub SideOverWriteOuTubeInfo(ByRef ts As TubingSystem)
        ' Positions missing in the target system get a new unit. Its master is the first entry of
        ' GetNextMinimumCapacityNew(0, 0), the lookup made with no capacity or piping requirement.
        For i = 1 To Me._ts.OutdoorUnits.Count - 1
            If (i < ts.OutdoorUnits.Count) AndAlso (Not ts.OutdoorUnits.ItemAt(i) Is Nothing) Then
                ts.OutdoorUnits.ItemAt(i).Elevation = Me._ouElevations(i)
            Else
                ts.OutdoorUnits.Add()
                Dim fouList As List(Of FixedOutdoorUnit) = Me._ts.GetNextMinimumCapacityNew(0, 0)
                ts.OutdoorUnits.ItemAt(i).Master = fouList(0)
                ts.OutdoorUnits.ItemAt(i).Elevation = Me._ouElevations(i)
            End If
        Next
        ' Rebuilds the target's connection tubes for any units just added, before the tube values
        ' are copied.
        ts.Connection.RefreshOutdoorUnitConnectionTubes()

        ' All eight snapshot slots are visited. When the target has no tube at that position, a
        ' new tube is appended and receives the values.
        For i = 0 To Me._ouTubeInfo.Count - 1
            If Not Me._ouTubeInfo(i) Is Nothing Then
                Dim tube As Tube = Nothing
                If ts.OuConnectTubes.Count <= i OrElse ts.OuConnectTubes.ItemAt(i) Is Nothing Then
                    tube = ts.OuConnectTubes.Add
                Else
                    tube = ts.OuConnectTubes.ItemAt(i)
                End If
                tube.Length = Me._ouTubeInfo(i).Length
                tube.EquivalentCoef = Me._ouTubeInfo(i).EquivalentRatio
                tube.BendCountNormal = Me._ouTubeInfo(i).BendCountNormal
                tube.BendCountLong = Me._ouTubeInfo(i).BendCountLong
                tube.EquivalentLength = Me._ouTubeInfo(i).EquivalentLength
            End If
        Next
    End Sub
#End Region

#Region "公開変数"

    Public ReadOnly Property Result_Cool() As Dictionary(Of String, calcIUResult)
        Get
            Return Me._resultCool_SOLVIMEX
        End Get
    End Property

    Public ReadOnly Property Result_Heat() As Dictionary(Of String, calcIUResult)
        Get
            Return Me._resultHeat_SOLVIMEX
        End Get
    End Property

    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return Me._ts
        End Get
    End Property

    Public ReadOnly Property ResultOU_Cool() As calcOUResult
        Get
            Return Me._resultOuCool
        End Get
    End Property

    Public ReadOnly Property ResultOU_Heat() As calcOUResult
        Get
            Return Me._resultOuHeat
        End Get
    End Property

    ''' <summary>
    ''' Cleared at the start of every CalculationVRF run and read from there to decide whether
    ''' candidate selection uses capacity.
    ''' </summary>
    Public ReadOnly Property IsRequiredOverMaxIuCapacity As Boolean
        Get
            Return Me._isRequiredOverMaxIuCapacity
        End Get
    End Property

    Public ReadOnly Property RoomGroups As List(Of RoomGroup)
        Get
            Return Me._roomGroups
        End Get
    End Property

#End Region

#Region "計算処理"

    ''' <summary>
    ''' Each test compares True with a flag, so it is a plain check of that flag, and the first flag
    ''' that is set decides the routine. SMMS u or Infinity standard systems go to CalculationSMMSu
    ''' only when mixed with A type fresh air; otherwise they use CalculationVRF. If no flag is set,
    ''' nothing runs.
    ''' </summary>
    Public Sub Calculation()

#If DEBUG Then
        ' Both build configurations set the constant to True, so the branch selection is the same
        ' in debug and release.
        Const IsConvertedToV5 As Boolean = True
#Else
        Const IsConvertedToV5 As Boolean = True
#End If

        If IsConvertedToV5 = Me.TubingSystem.IsSMMS_u_Standard _
            OrElse IsConvertedToV5 = Me.TubingSystem.IsSMMS_Infinity_Standard _
            OrElse IsConvertedToV5 = Me.TubingSystem.IsSMMS_u_FA_SameProcOtherSystem Then
            If Me.TubingSystem.IsMixedUtypeAFA Then
                Me.CalculationSMMSu()
            Else
                Me.CalculationVRF()
            End If
        ElseIf IsConvertedToV5 = Me.TubingSystem.IsVRF OrElse IsConvertedToV5 = Me.TubingSystem.isFlexAir Then
            Me.CalculationVRF()
        ElseIf IsConvertedToV5 = Me.TubingSystem.IsLC Then
            Me.CalculationLC()
        ElseIf IsConvertedToV5 = Me.TubingSystem.IsRAC Then
            Me.CalculationRAC()
        ElseIf IsConvertedToV5 = Me.TubingSystem.IsIMS Then
            Me.CalculationIMS()
        ElseIf IsConvertedToV5 = Me.TubingSystem.isLargePAC Then
            Me.CalculationLargePAC()
        End If
    End Sub

    ''' <summary>
    ''' Returns without doing anything when a run is already in progress, or when the system has no
    ''' division or no outdoor master.
    ''' </summary>
    Public Sub CalculationVRF()

        If Me._isBusy Then Return
        If Me.TubingSystem.SystemDivision Is Nothing Then Return
        If Me.TubingSystem.GetSystemOuMaster Is Nothing Then Return

        ' Every return path below sets _isBusy back to False, so a later call can run again.
        Me._isBusy = True
        Me._isRequiredOverMaxIuCapacity = False

        If Me._ahu1on1 Then
            Me.CalcAHU_1on1()
        Else
            ' FixOM is True only for the two cool-only unit types; the correction and check steps
            ' receive it.
            Dim FixOM As Boolean = False
            Select Case Me._ts.UnitType
                Case UnitTypeKeys.CoolOnly
                    FixOM = True
                Case UnitTypeKeys.CoolOnly_with_HighEfficiency
                    FixOM = True
                Case UnitTypeKeys.HighHeatingMode
                Case UnitTypeKeys.ColdRegionSpec
                Case UnitTypeKeys.SpaceSaving
            End Select

            Dim fou As FixedOutdoorUnit = Nothing
            Dim fouKey As Integer = -1
            Dim fouList As List(Of FixedOutdoorUnit) = Nothing
            Dim requiredPiping As Decimal = 0
            Dim gerrItem As SystemCheckList.CheckItem = Nothing
            ' The value of check item 1035 is the required piping passed to every capacity lookup;
            ' it stays 0 when that item is absent.
            If Me._ts.ErrorCheckClass.Results.GetItemByItemKey(1035, gerrItem) Then
                requiredPiping = gerrItem.Value
            End If
            ' This first choice exists only to give the first CalcIndoorUnits call an outdoor
            ' unit. Fresh air systems use the default AFA unit and keep its key; other auto-size
            ' systems use the smallest piping-only candidate; manual systems use the system
            ' master.
            If Me._ts.OutdoorunitAutoSize Then
                If Me._ts.SystemDivision IsNot Nothing AndAlso Me._ts.SystemDivision.IsFreshAir() Then
                    fou = Me.FindDefaultOu_AFA()
                    If fou Is Nothing Then
                        Me._isBusy = False
                        Return
                    End If
                    fouKey = fou.Key
                Else
                    fouList = Me._ts.GetNextMinimumCapacityNew(0, requiredPiping)
                    If fouList Is Nothing OrElse fouList.Count = 0 Then
                        Me._isBusy = False
                        Return
                    End If
                    fou = fouList.First
                End If
            Else
                fou = Me._ts.GetSystemOuMaster
                If fou Is Nothing Then
                    Me._isBusy = False
                    Return
                End If
            End If

            Me.CalcIndoorUnits(Me._ts, fou, fouKey)
            Dim IuCapacity_cool As Decimal = 0
            Dim SumOfRequiredCooling As Decimal = 0
            Dim SumOfRequiredHeating As Decimal = 0
            Dim roomList As List(Of Room) = New List(Of Room)
            ' Header branch kits add no capacity code. Required loads are counted once per room,
            ' so two units sharing a room add only the first unit's load, while units without a
            ' room each add their own.
            For Each iu As IndoorUnit In Me._ts.IndoorUnits
                If Not iu.IsHeaderBranchKit(False) Then
                    IuCapacity_cool += iu.Master(False).CapacityCode
                End If
                If iu.Room Is Nothing Then
                    SumOfRequiredCooling += iu.RequiredCooling
                    SumOfRequiredHeating += iu.RequiredHeating
                Else
                    If Not roomList.Contains(iu.Room) Then
                        roomList.Add(iu.Room)
                        SumOfRequiredCooling += iu.RequiredCooling
                        SumOfRequiredHeating += iu.RequiredHeating
                    End If
                End If
            Next
            ' Scales the loads by the operational load percentage; for example, a cooling sum of
            ' 10 at 80 becomes 10 × 0.8 = 8.
            SumOfRequiredCooling = CDec(SumOfRequiredCooling * (Me._ts.OperationalLoad / 100))
            SumOfRequiredHeating = CDec(SumOfRequiredHeating * (Me._ts.OperationalLoad / 100))

            If Me._ts.OutdoorunitAutoSize Then
                ' When the first indoor calculation exceeded the maximum indoor capacity, fouList
                ' is left as set above. For a fresh air system it is Nothing, so the trial loop is
                ' skipped entirely.
                If Me._isRequiredOverMaxIuCapacity Then
                ElseIf Me._ts.SystemDivision IsNot Nothing AndAlso Me._ts.SystemDivision.IsFreshAir() Then
                    fouList = New List(Of FixedOutdoorUnit) From {
                        FixedDatas.OutdoorUnits(fouKey)
                    }
                Else
                    ' For SMMS u or Infinity standard systems with a mixed DX interface and a
                    ' CTSR600r header branch, the search capacity is capped at 60; for example, a
                    ' total of 72 is searched as 60.
                    Dim reqCapa As Double = IuCapacity_cool
                    If Me._ts.IsMixedDxInterFace() Then
                        If Me._ts.IsSMMS_u_Standard OrElse Me._ts.IsSMMS_Infinity_Standard Then
                            If Me._ts.IndoorUnits.Where(Function(hu) hu.Master(False).IsHeaderBranchCTSR600r).Any() AndAlso IuCapacity_cool > 60 Then
                                reqCapa = 60
                            End If
                        End If
                    End If

                    fouList = Me._ts.GetNextMinimumCapacityNew(reqCapa, requiredPiping)
                    If fouList.Count = 0 Then
                        Me._isBusy = False
                        Return
                    End If
                End If
            Else
                ' A manual system tries only its own master; the piping-only list is used only if
                ' that master is missing.
                fouList = New List(Of FixedOutdoorUnit)
                fou = Me._ts.GetSystemOuMaster
                If fou Is Nothing Then
                    fouList = Me._ts.GetNextMinimumCapacityNew(0, requiredPiping)
                    If fouList Is Nothing OrElse fouList.Count = 0 Then
                        Me._isBusy = False
                        Return
                    End If
                Else
                    fouList.Add(fou)
                End If
            End If

            ' Both results start as over capacity and are cleared only when a candidate passes, so
            ' running out of candidates leaves them True.
            Me.ResultOU_Cool.IsOverCapacity = True
            Me.ResultOU_Heat.IsOverCapacity = True

            If Not fouList Is Nothing Then
                ' For each candidate, the unit is set as typical and the riser, shapes, tubes,
                ' connections and model numbers are refreshed before the snapshot is restored.
                ' fouKey is reset to -1, so the fresh air key is used only in the first indoor
                ' calculation.
                For i As Integer = 0 To fouList.Count - 1
                    fou = fouList(i)
                    Me._ts.SetTypicalFixedOutdoorUnit(fou)
                    Me._ts.RefreshRiser()
                    Me._ts.CollectPolygonShapes(Me._ts.SdoPage.Shapes, GlobalModule.ReservedLayerKeys.RefrigerantTubing, Nothing, GlobalModule.InputModeTypes.None)
                    Me._ts.Connection.RefreshOutdoorUnitConnectionTubes()
                    Me._ts.Connection.RefreshConnections()
                    Me._ts.RefreshRiser()
                    Me._ts.RefreshModelNumbers()
                    Me.OverWriteOuTubeInfo()
                    fouKey = -1
                    Me.CalcIndoorUnits(Me._ts, fou, fouKey)
                    Me.CalcOutdoorUnit(Me._ts, fou)

                    Me.CalcIndoorUnitsCorrect(FixOM)

                    Dim necessaryOU As Boolean = False
                    If Me._ts.OutdoorunitAutoSize Then
                        necessaryOU = Me._isRequiredOverMaxIuCapacity
                    End If
                    ' A candidate passes when the corrected indoor check succeeds and the capacity
                    ' ratio stays within both limits. For example, an indoor total of 56 on a unit
                    ' coded 45 gives 56 / 45 × 100 ≈ 124.4, which passes if the smaller of the
                    ' auto-size ratio and the unit's maximum ratio is 130.
                    If Me.CheckIndoorUnitsCorrect(FixOM) AndAlso fou IsNot Nothing AndAlso fou.CapacityCode <> 0 _
                            AndAlso IuCapacity_cool / fou.CapacityCode * 100 <= Math.Min(Me._ts.AutoSizeCapacityRatio, Me.TubingSystem.GetCapacityRatioMax(fou, requiredPiping, False)) Then
                        ' Under the 2023 logic, the corrected outdoor capacities must also cover
                        ' the scaled required cooling and heating loads.
                        If Me._calcLogic2023 Then
                            If Me._resultOuCool.Corrected >= SumOfRequiredCooling AndAlso Me._resultOuHeat.Corrected >= SumOfRequiredHeating Then
                                Me.ResultOU_Cool.IsOverCapacity = False
                                Me.ResultOU_Heat.IsOverCapacity = False
                                Me._isBusy = False
                                Return
                            End If
                        Else
                            Me.ResultOU_Cool.IsOverCapacity = False
                            Me.ResultOU_Heat.IsOverCapacity = False
                            Me._isBusy = False
                            Return
                        End If
                    End If

                    ' A manual system gets a single trial and returns after it whether or not it
                    ' passed.
                    If Not Me._ts.OutdoorunitAutoSize Then
                        Me._isBusy = False
                        Return
                    Else
                        ' In the CTS case with an indoor total above 60, the loop stops after the
                        ' first candidate instead of trying larger units.
                        If Me._ts.OutdoorunitAutoSize AndAlso Not Me._isRequiredOverMaxIuCapacity AndAlso Me._ts.IsMixedDxInterFace() Then
                            If Me._ts.IsSMMS_u_Standard OrElse Me._ts.IsSMMS_Infinity_Standard Then
                                If Me._ts.IndoorUnits.Where(Function(hu) hu.Master(False).IsHeaderBranchCTSR600r).Any() AndAlso IuCapacity_cool > 60 Then
                                    Me._isBusy = False
                                    Return ' 60を超える場合、CTSは非対応
                                End If
                            End If
                        End If

                    End If
                Next
            End If
        End If

        ' Reached after the AHU 1-on-1 path, or after every candidate has failed.
        Me._isBusy = False
    End Sub

#End Region

End Class
