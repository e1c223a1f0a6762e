' Sizes refrigerant pipes for one tubing system, and holds that system's units, fittings, wiring,
' drawing objects and design settings. SetTubeSize is the entry point. When kW support is on,
' PipingFactor decides which sizer leads. HP leads with a kW fallback, CoolKW leads with kW and
' falls back to HP, and MoreThin keeps the thinner of both results. Without kW support, only HP
' sizing runs. The HP result is read back from the tube's BasePipes, and the kW result is read
' from a PipeSize that SetTubeSize passes in. After a main tube is sized, connection tubes that
' run between outdoor-unit branches can be capped to the main tube's sizes.
Imports Belnedex.DrawingObjects
Imports JWC = Belnedex.Win.Drawing
Imports System.Linq
Imports System.Drawing
Imports System.Windows.Forms
Imports Belnedex.ExBook.EC.Components
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports System.ComponentModel
<Serializable()>
Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "メンバー変数"
    ''' <summary>
    ''' Shared, so one value serves every TubingSystem instance in the process. Assigning it from
    ''' one system changes what all the others see.
    ''' </summary>
    Public Shared CustomSdoRoot As SdoRoot = Nothing

    ' 2010.11.07 自社向け標準配管へ対応　追加 ---------
    ' 社向けブロック数　X軸, Y軸
    ' 2010.11.07 自社向け標準配管へ対応　追加　ここまで -----------------

    Private Shared ReadOnly _singleCoef As Decimal = 35.6D
    Private Shared ReadOnly _tripleCoef As Decimal = 30.8D

    Private Shared ReadOnly _customMargin As Decimal = 1.2D

    Private Shared ReadOnly _routeLength As Decimal = 20

    Private Shared ReadOnly _voltage As Decimal = 4

    ' 2015.01.28
    Private Shared ReadOnly _1000 As Decimal = 1000D

    ' INSERT START 2019.06.26 W/D分割対応
    ' INSERT START 2019.06.26 W/D分割対応
    Private _sdoPage As SdoPage
    ''' <summary>
    ''' WithEvents lets Handles clauses in this partial class subscribe to whatever instance is
    ''' assigned here. Assigning a new instance moves the subscription, and Nothing drops it.
    ''' </summary>
    Private WithEvents _tabPage As C1.Win.C1Command.C1DockingTabPage
    Private WithEvents _panel As Panel
    Private WithEvents _errorLists As VALVIRIO.SystemDrawing.Model.ErrorListItems
    ' INSERT END 2019.06.26 W/D分割対応

    ' INSERT START 2019.11.19 query-26468　入力SYSタブを複数表示
    ''' <summary>
    ''' SDO.Root 部分クラス
    ''' </summary>
    Protected _connection As TubingSystemConnection
    ''' <summary>
    ''' SDO.Root 部分クラス
    ''' </summary>
    Protected _drawing As TubingSystemDrawing
    ''' <summary>
    ''' SDO.Root 部分クラス
    ''' </summary>
    Protected _errorCheck As TubingSystemErrorCheck
    ' INSERT END 2019.11.19

    ' 2009.11.30 過去の改造履歴 追加 ------------------
    ' 2009.11.30 過去の改造履歴 追加　ここまで --------------

    ' 2010.11.07 自社向け標準配管へ対応　追加 ---------
    ' 社向けブロック数
    ' 2010.11.07 自社向け標準配管へ対応　追加　ここまで -----------------



    ' 2010.08.05 リース向け室外機固定対応　追加 --------------
    Private _setOutdoorUnit As FixedOutdoorUnit

    ' 2010.08.05 リース向け室外機固定対応　追加　ここまで -----------

#Region "伝票項目"
    ' 2016.03.07) Gaps Ⅱ r-009 INS Start
    Private _outdoorUnits As OutdoorUnits
    ' 2016.03.07 INS End

    ''' <summary>LimitOverride</summary>
    Private _limitOverrides As LimitOverrides

    Private _indoorUnits As IndoorUnits
    Private _ventilators As Ventilators
    Private _ervKits As ERVKits

    Private _tubes As Tubes
    Private _branches As Branches
    Private _headerJoints As HeaderJoints
    Private _tripleBranches As TripleBranches
    Private _ballValves As BallValves
    Private _reducers As Reducers
    Private _flowSelectors As FlowSelectors
    Private _pmvKits As PmvKits
    Private _endCaps As EndCaps
    Private _pageBreaks As PageBreaks
    Private _shutoffValves As ShutoffValves
    Private _leakDetectorIFs As LeakDetectorIFs

#Region "室外が複数台ある場合（伝票には含まれない項目）"
    Private _ouConnectTubes As Tubes
    Private _ouConnectBranches As Branches

#End Region
    Private _verticalTubes As Tubes

    '  追加 2010.02.22 配線の伝票を作成 ------------------
    Private _controlWires As ControlWires
    Private _linkSystems As LinkSystems
    Private _powerWires As PowerWires
    Private _powerSwitches As PowerSwitches

    Private _comments As Comments
    ' 追加　2010.02.22 ---------------------------------------------
#End Region

    ''' <summary>base connect pipe</summary>
    Private _mainTube As Tube

#Region "Sdo Object"
    Private _borderRect As SdoRectRegion

    Private _risers As Risers

    Private _nameComment As Comment
#End Region

    Private _eerA As Decimal
    Private _eerB As Decimal
    Private _eerC As Decimal
    Private _eerD As Decimal
    Private _copA As Decimal
    Private _copB As Decimal
    Private _copC As Decimal
    Private _copD As Decimal
    Protected _systemDivision As FixedSystemDivision
    Protected _imsCombination As FixedIMS_Combination
    Private _jointIMS As JointIMS()
    Protected _largePACDetail As FixedLargePACDetail
    Protected _largePACUnits As SortedList(Of LargePACSysPos, LargePACunit)

#Region "【電源伝票】動作確認部品の払い出し画面・マニピュレータを変更"
#End Region

    ' 2013.11.02 サーキットブレーカーの表示について-----------------
    ' 2013.11.02 サーキットブレーカーの表示について　ここまで-----------------

    ' 2017.08.07) Gaps Ⅴ r-013 MMTHS26-2 INS Start

    ' 2017.08.07 INS End

    ' INSERT 2017.09.13) Gaps Ⅴ r-023 MRP-116

    ' INSERT END 2017.09.13

    ' INSERT 2018.01.10) MMTHS26-3 Gaps Ⅴ r-028
    ' INSERT START 2019.01.08) MM18-44
    ' INSERT END 2019.01.08

    ' INSERT 2018.02.07) A-009 Start --------------------------------------------------------------------------------------
    ' INSERT 2018.02.07) A-009 End ----------------------------------------------------------------------------------------

    ' INSERT START 2021.04.02 GAPS-77
    ' INSERT END 2021.04.02 GAPS-77


    ' INSERT START 2022.01.01 GAPS-83 R454B確認タスク
    ' INSERT END 2022.01.01 GAPS-83 R454B確認タスク

    ' 2022.03.08 CAP-299　【配管】Pc1、Pc2 補正計算の追加

#Region "Event"
    Public Event ErrorListChanged As ErrorListChangedEventHandler
    Public Event ResultChanged As ResultChangedEventHandler

    Public Event SystemNameChanged As SystemNameChangedEventHandler

#End Region

    Private _CorrectedOUCapacityCool As Decimal
    Private _CorrectedOUCapacityHeat As Decimal
    Private _IURequiredSumCool As Decimal
    Private _IURequiredSumHeat As Decimal
    Private _StdDiversityValue As Decimal
    Private _TotalElevation As Dictionary(Of String, Decimal)
    Private _RequestIDforLimitOverride As String
    Private _IsApprovalLimitOverride As Boolean
    Private _ReceivedLimitOverrides As LimitOverrides

#Region "Sdo Object"
    Public LastGridShape As SdoShape

    ''' <remarks>作業場所</remarks>
    Public WorkValue As Double

    ''' <summary> Setting </summary>
    Private _CadDrawingNo As String

    ''' <summary>61417 キャリブーション法対応</summary>
    '''   <remarks>[ture]:カスタムの容量を配管計算時に使用、[false]:カスタムの容量を表示に使用</remarks>
    Private _UseMaxCapacityByCustom As Boolean



#End Region

    ''' <summary> TubingSystem ツリービューの展開ノード名を移動先で再現 </summary>
    Public SaveExpandPathList As Dictionary(Of String, String)
    Public TopNodeFullPath As String
    Public SelectedNodeFullPath As String

    ''' <summary> SDO IMS Combination Pipe Mark のインスタンスリスト </summary>
    Public IMSPipeMarkList As List(Of SdoShape)

#Region "Setting"

    ' 2012.09.11 PSFP(2013)No.29 進捗管理No.122 Gatではaddress表示なし(stdと共用)オプション対応 ----------
    Private _AddressVisible As Boolean
    ' 2012.09.11 PSFP(2013)No.29 進捗管理No.122　ここまで --------------------------------------

    ' 2013.11.06 PSFP(2015)No.17 進捗管理No.16 mmth AHU Air Flow のインペリアル単位対応（追加）
    ' 前の保存値が単位に依存せず同じ値になるよう,一旦変数を追加
    ''' <summary>MMTHXA テキスト表示用 単位保存(changeされない場合でも 以前の単位にして保存しないと order は原点に戻る）</summary>
    Private _UseFsUnit As UseFsUnits


#End Region

#Region "追加 WireTypeByMainWindow"
    Private _BalancePipeSize As Decimal
    Private _WireTypeByMainWindow As ControlWireTypeKeys
    ' 2015.06.29 SMMSi追加対応 --------
    Private _PowerSupplyWireTypeByMainWindow As PowerWireTypeKeys
    ' 2015.06.29 SMMSi追加対応　ここまで --------

    Private _OutdoorUnits_ProtectionDevicesSize As String
    ' 変更 2010.06.10 EC名称をM(密着)Hで始まる物から始まる物に変更 ------------------
    Private _OutdoorUnits_Wirecablesize_AWG As String

    Private _IndoorUnits_ProtectionDevicesSize As String

    ' 2010.10.25 No.28 em追加対応 ------------
    Private _CoolingPowerInput As String
    Private _HeatingPowerInput As String

    Private _IndoorUnits_Wirecablesize_AWG As String

    Private _LC_UseWireless As Boolean

    Private _LC_DifferCombi As Boolean

    ' 2010.10.25 No.28 em追加対応　ここまで ------------------------------

    Private _Product As GlobalModule.ProductEnum = GlobalModule.ProductEnum.VRF
    Private _UnitType As UnitTypeKeys
    Private _LcType As LCType
    Private _PhazeType As PhaseKeys
#End Region

#Region "追加 setting"
    Private _PMVKitSeries As PmvSeriesKey

    ' 々水タイプのマルチ対応 ------------------
    Private _LoadSharing As Boolean

    Private _IndoorunitAutoSize As Boolean
    Private _Floors As Floors
    Private _Rooms As Rooms

    Private _InnerDesignCondition As TemperatureBase

    Private _OuterDesignCondition As TemperatureOuter

    Private _FreshAirCondition As TemperatureBase

    Private _UseTemperatureImperial As Boolean

    Private _UseCapacityImperial As Boolean

    Private _UseLengthImperial As Boolean

    Private _UseDiameterImperial As Boolean

    Private _UseRefrigerantImperial As Boolean

    Private _UseAirFlowImperial As Boolean

    Private _UsePressureImperial As Boolean

#End Region

#Region "変数"
    Private _activeFloor As Floor
#End Region

#Region "【配管伝票】フロア構成を考慮する"

#End Region
    Private _iu As Object

    ' 2021.08.04 Gaps 17 ：計算書MWA20追加 ----------  

    ' 2021.08.04 Gaps 17 ：計算書MWA20追加　ここまで ----------

#Region "追加　2020.03.02 SmartGW接続対応"
#End Region

#Region "0721172002"
    Protected _pwCalc_Ou As SortedList(Of Integer, CalData)

    Protected _pwCalc_Iu As SortedList(Of Integer, CalData)

    Protected _pwCalc_CeilDuct As SortedList(Of Integer, CalData)
#End Region

#End Region

    ''' <summary>PipingFactor</summary>
    Public Property PipingFactor As PipingFactors
        Get
            ' With kW support off, HP is reported whatever value is stored. SetTubeSize reads this
            ' property only inside its kW branch, so that branch sees the stored factor.
            If _kWSupport Then
                Return _pipingFactor
            Else
                Return PipingFactors.HP
            End If
        End Get
        Set(ByVal value As PipingFactors)
            ' Stored even while kW support is off, so the chosen factor takes effect again once
            ' _kWSupport becomes true.
            _pipingFactor = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the gas, liquid and discharge sizes in tb.BasePipes, and tb.IsSelectedByKW records
    ''' whether the kW sizer supplied them. isBetweenOu is passed unchanged to both sizers. When tb
    ''' is the main tube, the call can also shrink some outdoor-unit connection tubes afterwards.
    ''' </summary>
    Public Sub SetTubeSize(ByVal tb As Tube, Optional ByVal isBetweenOu As Boolean = False)
        If _kWSupport Then
            ' A new PipeSize on each call, so kW values from an earlier tube cannot carry into
            ' this one. Its fields are copied into the tube only when they are nonzero.
            Dim kwSize As New Tube.PipeSize
            Dim sizeSelected As Boolean = False
            Select Case PipingFactor
                Case PipingFactors.HP
                    ' The flag is set before HP sizing. The renewal test below accepts the HP
                    ' result only if the flag is False afterwards, which means it was cleared
                    ' during SetTubeSizeHP.
                    tb.IsSelectedByKW = True
                    SetTubeSizeHP(tb, isBetweenOu)
                    ' AndAlso binds tighter than OrElse. The test is therefore IsRenewal, or
                    ' _renewalMode, or (the indexed _jpmini_RenewalType value together with
                    ' tb.IsMainTube), all guarded by the Nothing check. The same grouping is used
                    ' in each case below.
                    If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse _systemDivision(_jpmini_RenewalType) AndAlso tb.IsMainTube) Then
                        If tb.StandardGasPipeSize <> 0 AndAlso tb.StandardLiquidPipeSise <> 0 AndAlso tb.IsSelectedByKW = False Then
                            sizeSelected = True
                        End If
                    Else
                        ' Outside renewal, the HP result is accepted when gas and liquid are both
                        ' nonzero, and a 3-way tube also needs a nonzero discharge. Example: a
                        ' 3-way tube with gas 22, liquid 12 and discharge 0 is rejected and falls
                        ' through to kW sizing.
                        If tb.BasePipes.Gaz <> 0 AndAlso tb.BasePipes.Liquid <> 0 Then
                            If tb.Type = TubeTypes._3Way Then
                                If tb.BasePipes.Discharge <> 0 Then
                                    sizeSelected = True
                                End If
                            Else
                                sizeSelected = True
                            End If
                        End If
                    End If
                    ' Fallback to kW. Only nonzero kW sizes overwrite BasePipes, so a zero kW gas
                    ' size leaves the HP gas value in place. Discharge is forced to 0 on tubes
                    ' that are not 3-way, and the flag marks the sizes as kW-sourced.
                    If Not sizeSelected Then
                        SetTubeSizeKW(tb, kwSize, isBetweenOu)
                        If kwSize.Gaz <> 0 Then
                            tb.BasePipes.Gaz = kwSize.Gaz
                        End If
                        If kwSize.Liquid <> 0 Then
                            tb.BasePipes.Liquid = kwSize.Liquid
                        End If
                        If tb.Type = TubeTypes._3Way Then
                            If kwSize.Discharge <> 0 Then
                                tb.BasePipes.Discharge = kwSize.Discharge
                            End If
                        Else
                            tb.BasePipes.Discharge = 0
                        End If
                        tb.IsSelectedByKW = True
                    End If

                Case PipingFactors.CoolKW
                    ' Cleared first, because in the renewal test the kW result counts only if
                    ' SetTubeSizeKW sets the flag back to True.
                    tb.IsSelectedByKW = False
                    SetTubeSizeKW(tb, kwSize, isBetweenOu)
                    If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse _systemDivision(_jpmini_RenewalType) AndAlso tb.IsMainTube) Then
                        If tb.StandardGasPipeSize <> 0 AndAlso tb.StandardLiquidPipeSise <> 0 AndAlso tb.IsSelectedByKW = True Then
                            sizeSelected = True
                        End If
                    Else
                        ' This is the same completeness rule as the HP case, applied here to the
                        ' kW result instead of the tube's BasePipes.
                        If kwSize.Gaz <> 0 AndAlso kwSize.Liquid <> 0 Then
                            If tb.Type = TubeTypes._3Way Then
                                If kwSize.Discharge <> 0 Then
                                    sizeSelected = True
                                End If
                            Else
                                sizeSelected = True
                            End If
                        End If
                    End If
                    ' This mirrors the HP case with the roles swapped. An accepted kW result is
                    ' copied field by field, and a rejected one hands the whole tube to HP sizing.
                    If sizeSelected Then
                        If kwSize.Gaz <> 0 Then
                            tb.BasePipes.Gaz = kwSize.Gaz
                        End If
                        If kwSize.Liquid <> 0 Then
                            tb.BasePipes.Liquid = kwSize.Liquid
                        End If
                        If tb.Type = TubeTypes._3Way Then
                            If kwSize.Discharge <> 0 Then
                                tb.BasePipes.Discharge = kwSize.Discharge
                            End If
                        Else
                            tb.BasePipes.Discharge = 0
                        End If
                        tb.IsSelectedByKW = True
                    Else
                        ' HP sizing runs only here, so a kW result that is accepted never triggers
                        ' an HP pass for this tube.
                        SetTubeSizeHP(tb, isBetweenOu)
                    End If

                Case PipingFactors.MoreThin
                    tb.IsSelectedByKW = False
                    ' The kW result is always computed first. Under renewal the case then behaves
                    ' exactly like CoolKW; otherwise HP also runs, and the two are merged.
                    SetTubeSizeKW(tb, kwSize, isBetweenOu)
                    If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse _systemDivision(_jpmini_RenewalType) AndAlso tb.IsMainTube) Then
                        If tb.StandardGasPipeSize <> 0 AndAlso tb.StandardLiquidPipeSise <> 0 AndAlso tb.IsSelectedByKW = True Then
                            sizeSelected = True
                        End If
                    Else
                        If kwSize.Gaz <> 0 AndAlso kwSize.Liquid <> 0 Then
                            If tb.Type = TubeTypes._3Way Then
                                If kwSize.Discharge <> 0 Then
                                    sizeSelected = True
                                End If
                            Else
                                sizeSelected = True
                            End If
                        End If
                    End If
                    ' Renewal condition: kW is used if accepted, otherwise HP. There is no
                    ' thinner-of-both merge on this path.
                    If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse _systemDivision(_jpmini_RenewalType) AndAlso tb.IsMainTube) Then
                        If sizeSelected Then
                            If kwSize.Gaz <> 0 Then
                                tb.BasePipes.Gaz = kwSize.Gaz
                            End If
                            If kwSize.Liquid <> 0 Then
                                tb.BasePipes.Liquid = kwSize.Liquid
                            End If
                            If tb.Type = TubeTypes._3Way Then
                                If kwSize.Discharge <> 0 Then
                                    tb.BasePipes.Discharge = kwSize.Discharge
                                End If
                            Else
                                tb.BasePipes.Discharge = 0
                            End If
                            tb.IsSelectedByKW = True
                        Else
                            SetTubeSizeHP(tb, isBetweenOu)
                        End If
                    Else
                        ' Standard sizes and the balance size are captured before SetTubeSizeHP,
                        ' so that after it runs the smaller of the before and after values can be
                        ' kept. Example: standard gas 28 before and 35 after ends as 28.
                        Dim stdGasSize As Decimal = tb.StandardGasPipeSize
                        Dim stdLiquidSize As Decimal = tb.StandardLiquidPipeSise
                        Dim balanceSize As Decimal = BalancePipeSize
                        SetTubeSizeHP(tb, isBetweenOu)
                        ' Without a complete kW result, the HP sizes stand unchanged, including
                        ' any standard or balance sizes that SetTubeSizeHP changed.
                        If sizeSelected Then
                            ' Each size takes the thinner result. Example: HP gas 28 and kW gas 22
                            ' give 22. HP liquid 12 and kW liquid 15 give 12.
                            ' A size HP could not give (zero) takes the kW size.
                            tb.BasePipes.Gaz = If(tb.BasePipes.Gaz = 0, kwSize.Gaz, Math.Min(tb.BasePipes.Gaz, kwSize.Gaz))
                            tb.BasePipes.Liquid = If(tb.BasePipes.Liquid = 0, kwSize.Liquid, Math.Min(tb.BasePipes.Liquid, kwSize.Liquid))
                            ' A 3-way tube whose HP discharge is 0 takes the kW discharge. Every
                            ' other tube keeps the smaller of the two discharge values, so a tube
                            ' that is not 3-way ends with the smaller of HP's and kW's values.
                            tb.BasePipes.Discharge = If(tb.Type = TubeTypes._3Way AndAlso tb.BasePipes.Discharge = 0, kwSize.Discharge, Math.Min(tb.BasePipes.Discharge, kwSize.Discharge))
                            tb.StandardGasPipeSize = Math.Min(tb.StandardGasPipeSize, stdGasSize)
                            tb.StandardLiquidPipeSise = Math.Min(tb.StandardLiquidPipeSise, stdLiquidSize)
                            ' Compares the value left by SetTubeSizeHP with the one captured
                            ' before it, keeping whichever is thinner.
                            BalancePipeSize = Math.Min(BalancePipeSize, balanceSize)
                        End If
                    End If
            End Select
        Else
            ' Without kW support the factor is ignored, and IsSelectedByKW is not touched here.
            SetTubeSizeHP(tb, isBetweenOu)
        End If

        ' This step runs after sizing, so the caps below use the main tube's final BasePipes
        ' whichever path produced them.
        If tb.IsMainTube Then
            If PipeSizedownSMMSu OrElse PipeSizeDownR32JP Then
                ' With two or fewer outdoor units, no connection tube is capped.
                If Me.OutdoorUnits.Count > 2 Then
                    For Each ouTube As Tube In OuConnectTubes
                        ' Only tubes whose first In item and first Out item are both branch-type
                        ' objects are capped. The Count checks come first, so with AndAlso
                        ' short-circuiting a tube with an empty item list is skipped before either
                        ' list is indexed.
                        If ouTube.InItems.Count > 0 AndAlso ouTube.OutItems.Count > 0 AndAlso GlobalModule.GetObjectType(ouTube.InItems(0)) = ObjectTypeKeys.分岐菅 AndAlso GlobalModule.GetObjectType(ouTube.OutItems(0)) = ObjectTypeKeys.分岐菅 Then
                            ' Each size is capped to the main tube's, never raised. Example:
                            ' connection gas 28 with main gas 25 becomes 25, while connection gas
                            ' 22 stays 22.
                            If ouTube.BasePipes.Gaz > tb.BasePipes.Gaz Then
                                ouTube.BasePipes.Gaz = tb.BasePipes.Gaz
                            End If
                            If ouTube.BasePipes.Liquid > tb.BasePipes.Liquid Then
                                ouTube.BasePipes.Liquid = tb.BasePipes.Liquid
                            End If
                            ' Discharge is capped only on 3-way connection tubes. On other tubes
                            ' it is left as it is.
                            If ouTube.Type = TubeTypes._3Way AndAlso ouTube.BasePipes.Discharge > tb.BasePipes.Discharge Then
                                ouTube.BasePipes.Discharge = tb.BasePipes.Discharge
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

End Class
