' Holds the predicates and key selectors that the tubing-system error check passes to filtering,
' grouping and sorting over indoor units, central controller images, control and power wires, flow
' selectors, piping rows and error items. UnitFilters keeps no state: each member takes one
' element and returns a Boolean or a key, so it can be handed straight to a Where, GroupBy or
' OrderBy delegate. The other classes carry public fields that the caller must assign before
' calling their predicate, because the predicates read those fields without checking them. Their
' constructors take another instance and copy some of its fields when it is not Nothing. Many
' predicates test Master with AndAlso so that units without one yield False, but several read
' Master directly, so a caller must filter with a Master check earlier in the chain.
Option Strict On
Option Explicit On
Option Infer On

Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports ST.ComfortableCollection.C1FlexGrid
Imports Belnedex.DrawingObjects
Imports ST.SystemDrawing.LinePattern
Imports System.Text.RegularExpressions
Imports VALVIRIO.SystemDrawing.Model.TubingSystem.OuiduLimitGroup

Partial Public Class TubingSystemErrorCheck
  Partial Friend NotInheritable Class UnitFilters

    ''' <summary>
    ''' AndAlso short-circuits, so an image with no Master yields False instead of reading
    ''' IsOldAgeNumber.
    ''' </summary>
    Friend Function HasOldAgeMaster(ByVal tgc As CentralControllerImage) As Boolean
      Return tgc.Master IsNot Nothing AndAlso tgc.Master.IsOldAgeNumber
    End Function

    Friend Function IsManagerImage(ByVal row As CentralControllerImage) As Boolean
      Return row.IsManager
    End Function

    ''' <summary>
    ''' CType throws an InvalidCastException when ImageShape is not an SdoShape, so only images
    ''' drawn with an SdoShape can be passed; the pin's Y value serves as a sort or grouping key.
    ''' </summary>
    Friend Function GetPinY(ByVal row As CentralControllerImage) As Double
      Return CType(row.ImageShape, SdoShape).Pin.Y
    End Function

    ''' <summary>
    ''' 床置き台数
    ''' </summary>
    Friend Function IsFloorStandingHotWaterModule(ByVal iu As IndoorUnit) As Boolean
      ' A non-hot-water unit returns False before Master is touched, but a hot water module must
      ' have a Master here, since DivisionKey is read without a Nothing check.
      Return iu.IsHotWaterModule AndAlso iu.Master.DivisionKey = 20
    End Function

    ''' <summary>
    ''' 吊り台数
    ''' </summary>
    Friend Function IsSuspendedHotWaterModule(ByVal iu As IndoorUnit) As Boolean
      ' The DivisionKey values differ between this test and the floor-standing one, so a unit
      ' passes at most one of the two.
      Return iu.IsHotWaterModule AndAlso iu.Master.DivisionKey = 26
    End Function

    ''' <summary>
    ''' コントローラー 新設
    ''' </summary>
    Friend Function HasHotWaterModuleController(ByVal row As IndoorUnit) As Boolean
      ' Any age except TypeNothing passes, so every unit accepted by the TypeNew-only variant
      ' below is also accepted here; the new-only set is a subset of this one.
      Return row.IsHotWaterModule AndAlso row.Master IsNot Nothing AndAlso row.Master.AgeNumber <> AgeNumber.TypeNothing
    End Function

    ''' <summary>
    ''' コントローラー 新設
    ''' </summary>
    Friend Function HasNewHotWaterModuleController(ByVal row As IndoorUnit) As Boolean
      ' Narrower than the test above: only AgeNumber.TypeNew passes, so a unit with any other set
      ' age is excluded here but still counted there.
      Return row.IsHotWaterModule AndAlso row.Master IsNot Nothing AndAlso row.Master.AgeNumber = AgeNumber.TypeNew
    End Function

    ''' <summary>
    ''' コントローラー 流用
    ''' </summary>
    Friend Function HasHotWaterModuleControllerForReuse(ByVal row As IndoorUnit) As Boolean
      ' Same condition as HasHotWaterModuleController: Master must be set and its age must be
      ' anything but TypeNothing.
      Return row.IsHotWaterModule AndAlso row.Master IsNot Nothing AndAlso row.Master.AgeNumber <> AgeNumber.TypeNothing
    End Function

    ''' <summary>
    ''' コントローラー 流用
    ''' </summary>
    Friend Function HasNewHotWaterModuleControllerForReuse(ByVal row As IndoorUnit) As Boolean
      ' Accepts only TypeNew ages, like HasNewHotWaterModuleController.
      Return row.IsHotWaterModule AndAlso row.Master IsNot Nothing AndAlso row.Master.AgeNumber = AgeNumber.TypeNew
    End Function

    ''' <summary>
    ''' 表示器 新設
    ''' </summary>
    Friend Function HasHotWaterModuleDisplay(ByVal row As IndoorUnit) As Boolean
      ' Master is guarded before AgeNumber is read, so a hot water module without Master yields
      ' False.
      Return row.IsHotWaterModule AndAlso row.Master IsNot Nothing AndAlso row.Master.AgeNumber <> AgeNumber.TypeNothing
    End Function

    ''' <summary>
    ''' 表示器 新設
    ''' </summary>
    Friend Function HasNewHotWaterModuleDisplay(ByVal row As IndoorUnit) As Boolean
      Return row.IsHotWaterModule AndAlso row.Master IsNot Nothing AndAlso row.Master.AgeNumber = AgeNumber.TypeNew
    End Function

    ''' <summary>
    ''' 集中配置概要項目 X軸をリスト化する
    ''' </summary>
    Friend Function GetPinX(ByVal cci As CentralControllerImage) As Double
      ' Same cast rule as GetPinY: ImageShape must be an SdoShape or the cast throws.
      Return CType(cci.ImageShape, SdoShape).Pin.X
    End Function

    ''' <summary>
    ''' 集中管理情報格納用比較クラスのグループキーをリスト化する
    ''' </summary>
    Private Function GetManagerInfoGroupKey(ByVal cmInfo As CompliantManagerInfo) As Integer
      ' Key selector that groups CompliantManagerInfo items by their GroupKey.
      Return cmInfo.GroupKey
    End Function

    ''' <summary>
    ''' 集中管理情報格納用比較クラスのグループキーをリスト化する
    ''' </summary>
    Private Function SelectFirstManagerInfo(ByVal GroupKey As Integer, ByVal groupItems As System.Collections.Generic.IEnumerable(Of CompliantManagerInfo)) As ManagerInfoGroup
      ' GroupBy result selector that keeps the key and only the first item of each group; GroupBy
      ' creates a group only for a key that occurs, so First always finds an element here.
      Return New ManagerInfoGroup(GroupKey, groupItems.First)
    End Function

    ''' <summary>
    ''' 集中管理情報格納用比較クラスのグループキーをリスト化する
    ''' </summary>
    Private Function GetGroupedGroupKey(ByVal grouped As ManagerInfoGroup) As Integer
      ' Reads the key back out of the reduced ManagerInfoGroup, for ordering or keying the grouped
      ' results.
      Return grouped.GroupKey
    End Function

    Friend Function IsManagerImage2(ByVal ccImg As CentralControllerImage) As Boolean
      Return ccImg.IsManager
    End Function

    Friend Function GetPinY2(ByVal ccImg As CentralControllerImage) As Double
      ' Fully qualified cast to the same SdoShape type used by GetPinY, so the same rule holds: a
      ' non-SdoShape shape throws.
      Return CType(ccImg.ImageShape, Belnedex.DrawingObjects.SdoShape).Pin.Y
    End Function

    Friend Function GetPinX2(ByVal cci As CentralControllerImage) As Double
      Return CType(cci.ImageShape, SdoShape).Pin.X
    End Function

    Friend Function IsOneLegManageImage(ByVal ccImg As CentralControllerImage) As Boolean
      Return ccImg.IsOneLegManage
    End Function

    ''' <summary>
    ''' Negation of IsHotWaterModule; Master is not read, so units without one are accepted.
    ''' </summary>
    Friend Function IsNotHotWaterModule(ByVal row As IndoorUnit) As Boolean
      Return Not row.IsHotWaterModule
    End Function

    Friend Function IsNotHotWaterModule2(ByVal row As IndoorUnit) As Boolean
      Return Not row.IsHotWaterModule
    End Function

    Friend Function IsNotHotWaterModule3(ByVal row As IndoorUnit) As Boolean
      Return Not row.IsHotWaterModule
    End Function

    Friend Function IsHotWaterModuleUnit(ByVal row As IndoorUnit) As Boolean
      Return row.IsHotWaterModule
    End Function

    Friend Function IsAllFreshAirUtype(ByVal iu As IndoorUnit) As Boolean
      Return iu.IsAllFreshAir_Utype
    End Function

    ''' <summary>
    ''' Only tests that Master is set. The capacity predicates such as IsCapacity3OrMore read Master
    ''' without a check, so a test like this must run before them in the chain.
    ''' </summary>
    Friend Function HasPiping(ByVal idu As IndoorUnit) As Boolean
      Return idu.Master IsNot Nothing
    End Function

    ''' <summary>
    ''' The bound is inclusive: a CapacityCode of 3 passes, 2.8 fails. Master must not be Nothing.
    ''' </summary>
    Friend Function IsCapacity3OrMore(ByVal idu As IndoorUnit) As Boolean
      Return idu.Master.CapacityCode >= 3D
    End Function

    ''' <summary>
    ''' Sort key taking the unit's Order value as it stands.
    ''' </summary>
    Friend Function GetOrder(ByVal row As IndoorUnit) As Integer
      Return row.Order
    End Function

    Friend Function IsHotWaterModuleUnit2(ByVal ts As IndoorUnit) As Boolean
      Return ts.IsHotWaterModule
    End Function

    ''' <summary>
    ''' Combines the hot-water exclusion with the Master guard, so a following GetCapacityCode can
    ''' read Master safely.
    ''' </summary>
    Friend Function IsNotHotWaterModuleWithPiping(ByVal row As IndoorUnit) As Boolean
      Return Not row.IsHotWaterModule AndAlso row.Master IsNot Nothing
    End Function

    Friend Function IsHotWaterModuleWithPiping(ByVal row As IndoorUnit) As Boolean
      Return row.IsHotWaterModule AndAlso row.Master IsNot Nothing
    End Function

    Friend Function HasSpecialAction10(ByVal x As IndoorUnit) As Boolean
      ' The Master check comes first, so units without a Master are excluded instead of throwing.
      Return x.Master IsNot Nothing AndAlso x.Master.SpecialActionKey = 10
    End Function

    Friend Function IsHotWaterModuleWithPiping2(ByVal row As IndoorUnit) As Boolean
      Return row.IsHotWaterModule AndAlso row.Master IsNot Nothing
    End Function

    Friend Function GetCapacityCode(ByVal row As IndoorUnit) As Decimal
      ' Reads Master directly, so the sequence must already be restricted to units whose Master is
      ' set.
      Return row.Master.CapacityCode
    End Function

    Friend Function IsNotHotWaterModuleWithPiping2(ByVal row As IndoorUnit) As Boolean
      Return Not row.IsHotWaterModule AndAlso row.Master IsNot Nothing
    End Function

    Friend Function GetCapacityCode2(ByVal row As IndoorUnit) As Decimal
      Return row.Master.CapacityCode
    End Function

    Friend Function IsSingleInTwoOut(ByVal cw As ControlWire) As Boolean
      ' The four wire tests split wires by their in and out counts: 1 in with 2 out, 1 in with 3
      ' or more out, 2 or more in, or 0 on either side. A wire with 1 in and 1 out matches none of
      ' them, and one with 2 in and 0 out matches both HasMultipleIn and IsUnconnectedWire.
      Return cw.InItems.Count = 1 AndAlso cw.OutItems.Count = 2
    End Function

    Friend Function IsSingleInMultiOut(ByVal cw As ControlWire) As Boolean
      ' Strictly more than two outputs, so a 1-in 2-out wire goes to IsSingleInTwoOut and not
      ' here.
      Return cw.InItems.Count = 1 AndAlso cw.OutItems.Count > 2
    End Function

    Friend Function HasMultipleIn(ByVal cw As ControlWire) As Boolean
      Return cw.InItems.Count > 1
    End Function

    Friend Function IsUnconnectedWire(ByVal cw As ControlWire) As Boolean
      ' OrElse makes a wire with no inputs count as unconnected even when it has outputs, and the
      ' reverse.
      Return cw.InItems.Count = 0 OrElse cw.OutItems.Count = 0
    End Function

    Friend Function HasPiping2(ByVal i As IndoorUnit) As Boolean
      Return i.Master IsNot Nothing
    End Function

    Friend Function IsTccDxKit(ByVal iu As IndoorUnit) As Boolean
      ' IsDxKit is tested first, and then either of the two DxType values is accepted.
      Return iu.IsDxKit AndAlso (iu.DxType = DxIFType.TCC OrElse iu.DxType = DxIFType.TCTC)
    End Function

    Friend Function IsFourBranchMultiSelector(ByVal fs As FlowSelector) As Boolean
      ' Only a branch count of exactly 4 passes; Master is checked before IsMulti and BranchCount
      ' are read.
      Return fs.Master IsNot Nothing AndAlso fs.Master.IsMulti AndAlso fs.Master.BranchCount = 4
    End Function

    Friend Function IsEightOrTwelveBranchMultiSelector(ByVal fs As FlowSelector) As Boolean
      ' Accepts 8 or 12 branches. A multi selector with 6 branches passes only IsMultiSelector.
      Return fs.Master IsNot Nothing AndAlso fs.Master.IsMulti AndAlso (fs.Master.BranchCount = 8 OrElse fs.Master.BranchCount = 12)
    End Function

    Friend Function IsMultiSelector(ByVal fs As FlowSelector) As Boolean
      Return fs.Master IsNot Nothing AndAlso fs.Master.IsMulti
    End Function

    Friend Function IsTccDxKit2(ByVal iu As IndoorUnit) As Boolean
      Return iu.IsDxKit AndAlso (iu.DxType = DxIFType.TCC OrElse iu.DxType = DxIFType.TCTC)
    End Function

    Friend Function HasPiping3(ByVal idu As IndoorUnit) As Boolean
      Return idu.Master IsNot Nothing
    End Function

    Friend Function IsCapacity3OrMore2(ByVal idu As IndoorUnit) As Boolean
      Return idu.Master.CapacityCode >= 3D
    End Function

    Friend Function IsCassetteOrFreshAirUtype(ByVal iu As IndoorUnit) As Boolean
      ' The cassette type test guards MasterDivision, but IsAllFreshAir_Utype is read in every
      ' case, so a unit without a division can still pass through the fresh-air flag.
      Return (iu.MasterDivision IsNot Nothing AndAlso iu.MasterDivision.TypeEnum = IndoorunitTypes.天井埋込カセット形) OrElse iu.IsAllFreshAir_Utype
    End Function

    Friend Function IsLargeDxKit(ByVal dx As IndoorUnit) As Boolean
      ' Strictly above 96: a CapacityCode of 96 fails and 96.5 passes; a unit without Master
      ' yields False.
      Return dx.IsDxKit AndAlso dx.Master IsNot Nothing AndAlso dx.Master.CapacityCode > 96
    End Function

    Friend Function HasPiping4(ByVal idu As IndoorUnit) As Boolean
      Return idu.Master IsNot Nothing
    End Function

    Friend Function IsCapacity27OrMore(ByVal idu As IndoorUnit) As Boolean
      ' Inclusive bound at 27, and Master must already be set because it is read without a check.
      Return idu.Master.CapacityCode >= 27D
    End Function

    Friend Function HasPiping5(ByVal idu As IndoorUnit) As Boolean
      Return idu.Master IsNot Nothing
    End Function

    Friend Function IsCapacity3OrMore3(ByVal idu As IndoorUnit) As Boolean
      Return idu.Master.CapacityCode >= 3D
    End Function

    Friend Function IsCassetteOrFreshAirUtype2(ByVal iu As IndoorUnit) As Boolean
      Return (iu.MasterDivision IsNot Nothing AndAlso iu.MasterDivision.TypeEnum = IndoorunitTypes.天井埋込カセット形) OrElse iu.IsAllFreshAir_Utype
    End Function

    Friend Function IsMultiSelector2(ByVal fs As FlowSelector) As Boolean
      Return fs.Master IsNot Nothing AndAlso fs.Master.IsMulti
    End Function

    Friend Function IsMultiSelector3(ByVal fs As FlowSelector) As Boolean
      Return fs.Master IsNot Nothing AndAlso fs.Master.IsMulti
    End Function

    Friend Function IsHotWaterModuleUnit3(ByVal iu As IndoorUnit) As Boolean
      Return iu.IsHotWaterModule
    End Function

    Friend Function HasPiping6(ByVal idu As IndoorUnit) As Boolean
      Return idu.Master IsNot Nothing
    End Function

    Friend Function IsCapacity3OrMore4(ByVal idu As IndoorUnit) As Boolean
      Return idu.Master.CapacityCode >= 3D
    End Function

    Friend Function HasPiping7(ByVal idu As IndoorUnit) As Boolean
      Return idu.Master IsNot Nothing
    End Function

    Friend Function IsCapacity3OrMore5(ByVal idu As IndoorUnit) As Boolean
      Return idu.Master.CapacityCode >= 3D
    End Function

    Friend Function HasPiping8(ByVal idu As IndoorUnit) As Boolean
      Return idu.Master IsNot Nothing
    End Function

    Friend Function IsCapacity3OrMore6(ByVal idu As IndoorUnit) As Boolean
      Return idu.Master.CapacityCode >= 3D
    End Function

    Friend Function HasNoRoom(ByVal iu As IndoorUnit) As Boolean
      ' Selects units that have no Room assigned.
      Return iu.Room Is Nothing
    End Function

    Friend Function IsLeakDetectorOption(ByVal ac As FixedIndoorUnit_Option) As Boolean
      Return ac.IsLeakDetector
    End Function

    Friend Function IsLeakDetectorOption2(ByVal ac As FixedIndoorUnit_Option) As Boolean
      Return ac.IsLeakDetector
    End Function

    Friend Function IsLeakDetectorOption3(ByVal ac As FixedIndoorUnit_Option) As Boolean
      Return ac.IsLeakDetector
    End Function

    Friend Function IsRoomUnchecked(ByVal kv As KeyValuePair(Of Room, Boolean)) As Boolean
      ' For a Room-to-flag dictionary, keeps the entries whose flag is False.
      Return Not kv.Value
    End Function

    Friend Function IsRoomUnchecked2(ByVal kv As KeyValuePair(Of Room, Boolean)) As Boolean
      Return Not kv.Value
    End Function

    Friend Function HasLeakDetector(ByVal iu As IndoorUnit) As Boolean
      Return iu.HasLeakDetector
    End Function

    Friend Function IsZeroLengthTube(ByVal tb As IndoorUnit.DxInnerTube) As Boolean
      ' Compares the length with exact decimal zero, so a tube of 0.001 does not pass.
      Return tb.Length = 0D
    End Function

    Friend Function IsAnyFreshAir(ByVal iu As IndoorUnit) As Boolean
      ' Either fresh-air flag qualifies, so a U-type all-fresh-air unit passes even when
      ' IsAllFreshAir is False.
      Return iu.IsAllFreshAir OrElse iu.IsAllFreshAir_Utype
    End Function

    Friend Function HasSpecialAction16(ByVal iu As IndoorUnit) As Boolean
      Return iu.Master IsNot Nothing AndAlso iu.Master.SpecialActionKey = 16
    End Function

    Friend Function GetDivisionOrder(ByVal param As FixedIndoorUnitDivision) As Integer
      ' Sort key that orders divisions by their Order value.
      Return param.Order
    End Function

    Friend Function GetDivisionOrder2(ByVal param As FixedIndoorUnitDivision) As Integer
      Return param.Order
    End Function

    Friend Function IsTctcWithTccPattern(ByVal iu As IndoorUnit) As Boolean
      ' Unlike the check below, IsDxKit is not tested; only the TCTC type combined with a TCC
      ' pattern is required.
      Return iu.DxType = DxIFType.TCTC AndAlso iu.DxPatternType = DxIFType.TCC
    End Function

    Friend Function IsTctcDxKitWithTctcPattern(ByVal iu As IndoorUnit) As Boolean
      Return iu.IsDxKit AndAlso iu.DxType = DxIFType.TCTC AndAlso iu.DxPatternType = DxIFType.TCTC
    End Function

    Friend Function IsTceuDxKit(ByVal iu As IndoorUnit) As Boolean
      Return iu.IsDxKit AndAlso iu.DxType = DxIFType.TCEU
    End Function

    Friend Function IsUnmasteredHeaderJoint90(ByVal item As HeaderJoint) As Boolean
      ' Requires no Master, a shape, and a width or height of exactly 90.0 on the SdoShape cast. A
      ' 90 by 40 shape passes, an 89.9 by 89.9 shape fails, and a shape that is not an SdoShape
      ' throws.
      Return item.Master Is Nothing AndAlso item.Shape IsNot Nothing AndAlso (CType(item.Shape, SdoShape).Width = 90.0 OrElse CType(item.Shape, SdoShape).Height = 90.0)
    End Function

    Friend Function HasNewOutdoorMaster(ByVal ou As OutdoorUnit) As Boolean
      ' Outdoor counterpart of the hot water age tests: only TypeNew, with Master guarded.
      Return ou.Master IsNot Nothing AndAlso ou.Master.AgeNumber = AgeNumber.TypeNew
    End Function

    Friend Function HasOutdoorMasterWithAge(ByVal ou As OutdoorUnit) As Boolean
      ' Every set age other than TypeNothing passes, so this selects a superset of
      ' HasNewOutdoorMaster.
      Return ou.Master IsNot Nothing AndAlso ou.Master.AgeNumber <> AgeNumber.TypeNothing
    End Function

    Friend Function IsNewRemoteController(ByVal rm As FixedRemoteController) As Boolean
      ' Reads AgeNumber from the remote controller itself, so no Master guard is involved.
      Return rm.AgeNumber = AgeNumber.TypeNew
    End Function

    Friend Function HasRemoteControllerAge(ByVal rm As FixedRemoteController) As Boolean
      Return rm.AgeNumber <> AgeNumber.TypeNothing
    End Function

    Friend Function IsSingleInTwoOut2(ByVal cw As ControlWire) As Boolean
      Return cw.InItems.Count = 1 AndAlso cw.OutItems.Count = 2
    End Function

    Friend Function IsSingleInMultiOut2(ByVal cw As ControlWire) As Boolean
      Return cw.InItems.Count = 1 AndAlso cw.OutItems.Count > 2
    End Function

    Friend Function HasMultipleIn2(ByVal cw As ControlWire) As Boolean
      Return cw.InItems.Count > 1
    End Function

    Friend Function IsUnconnectedWire2(ByVal cw As ControlWire) As Boolean
      Return cw.InItems.Count = 0 OrElse cw.OutItems.Count = 0
    End Function

    Friend Function IsUnconnectedPowerWire(ByVal pw As PowerWire) As Boolean
      ' Each of the four power-wire tests compares DrawColorType with a single ColorType member,
      ' so a wire passes at most one of them.
      Return pw.DrawColorType = TubingSystem.PowerBaseData.ColorType.未接続
    End Function

    Friend Function IsMixedPowerWire(ByVal pw As PowerWire) As Boolean
      Return pw.DrawColorType = TubingSystem.PowerBaseData.ColorType.混在
    End Function

    Friend Function IsMixedIndividualPowerWire(ByVal pw As PowerWire) As Boolean
      Return pw.DrawColorType = TubingSystem.PowerBaseData.ColorType.個別電源混在
    End Function

    Friend Function IsMixedOutdoorPowerWire(ByVal pw As PowerWire) As Boolean
      Return pw.DrawColorType = TubingSystem.PowerBaseData.ColorType.室外機混在
    End Function

    ''' <summary>
    ''' Immutable pair built by SelectFirstManagerInfo; its read-only auto-properties can be set
    ''' only in the constructor.
    ''' </summary>
    Private NotInheritable Class ManagerInfoGroup
      Public ReadOnly Property GroupKey As Integer
      Public ReadOnly Property First As CompliantManagerInfo

      Public Sub New(ByVal keyValue As Integer, ByVal firstItem As CompliantManagerInfo)
        Me.GroupKey = keyValue
        Me.First = firstItem
      End Sub
    End Class

  End Class

  ''' <summary>
  ''' Has no constructor: TableKey and Outdoor must be assigned before IsOverOutdoorCapacity is
  ''' called, and Outdoor must not be Nothing.
  ''' </summary>
  Friend NotInheritable Class OutdoorPipingFilter
    Public TableKey As Integer
    Public Outdoor As FixedOutdoorUnit

    Friend Function IsOverOutdoorCapacity(ByVal row As FixedPipingBase) As Boolean
      ' With TableKey 5 and an outdoor CapacityCode of 10, a row of table 5 with CapacityHP 12
      ' passes, while 10 or a row of another table fails; the comparison is strict.
      Return row.PipingTableKey = Me.TableKey AndAlso row.CapacityHP > Me.Outdoor.CapacityCode
    End Function

  End Class

  Friend NotInheritable Class PipingMainSearchCompare
    Public CapacityHP As Decimal
    Public SystemDivisionKey As Integer

    ''' <summary>
    ''' Stores the capacity to match and the piping table key; SystemDivisionKey is compared against
    ''' PipingTableKey.
    ''' </summary>
    Public Sub New(ByVal capacityHP As Decimal, ByVal systemDivisionKey As Integer)
      Me.CapacityHP = capacityHP
      Me.SystemDivisionKey = systemDivisionKey
    End Sub

    ''' <summary>A main-pipe row of the table with exactly this capacity.</summary>
    Friend Overloads Function Equals(ByVal row As FixedPipingBase) As Boolean
      ' This is an Overloads of Equals taking FixedPipingBase, not an override of Object.Equals,
      ' so GetHashCode and equality-based collections do not use it; decimal comparison makes 8.0
      ' equal to 8.
      Return row.PipingTableKey = Me.SystemDivisionKey AndAlso row.CapacityHP = Me.CapacityHP
    End Function
  End Class

  Friend NotInheritable Class IndoorTypeFilter
    Public IndoorType As IndoorunitTypes

    Friend Function IsIndoorType(ByVal row As IndoorUnit) As Boolean
      ' MasterDivision is guarded, so units without a division are excluded for any IndoorType.
      Return row.MasterDivision IsNot Nothing AndAlso row.MasterDivision.TypeEnum = IndoorType
    End Function

  End Class

  Friend NotInheritable Class ActionKeyFilter
    Public ActionKeys As Generic.List(Of Integer)

    Friend Function ContainsActionKey(ByVal iu As IndoorUnit) As Boolean
      ' Neither Master nor ActionKeys is checked, so the caller must assign ActionKeys and pass
      ' only units whose Master is set.
      Return ActionKeys.Contains(iu.Master.SpecialActionKey)
    End Function

  End Class

  Friend NotInheritable Class ActionKeyNameFilter
    Public ActionKeyNames As Generic.Dictionary(Of Integer, String)

    ''' <summary>
    ''' The dictionary reference is shared with the source instance, so later changes to either show
    ''' in both; with a Nothing argument the field stays Nothing until it is assigned.
    ''' </summary>
    Public Sub New(ByVal other As ActionKeyNameFilter)
      If other IsNot Nothing Then
        Me.ActionKeyNames = other.ActionKeyNames
      End If
    End Sub

    Friend Function HasNamedActionKey(ByVal row As IndoorUnit) As Boolean
      Return row.Master IsNot Nothing AndAlso ActionKeyNames.ContainsKey(row.Master.SpecialActionKey)
    End Function

  End Class

  Friend NotInheritable Class InterfaceRowFilter
    Public BaseImage As CentralControllerImage

    Public Sub New(ByVal other As InterfaceRowFilter)
      If other IsNot Nothing Then
        Me.BaseImage = other.BaseImage
      End If
    End Sub

    Friend Function IsAutoSwitchOnSameRow(ByVal row As CentralControllerImage) As Boolean
      ' A row matches when it shares the base group key, is drawn horizontally, has Master.Key 110
      ' and has a pin Y exactly equal to the base image's. Both shapes must be SdoShape, and
      ' row.Master is read without a check.
      Return row.GroupKey = BaseImage.GroupKey AndAlso row.IsInterfaceDrawHorizon AndAlso row.Master.Key = 110 AndAlso CType(row.ImageShape, SdoShape).Pin.Y = CType(BaseImage.ImageShape, SdoShape).Pin.Y
    End Function

    Friend Function IsMiuMasterOnSameRow(ByVal row As CentralControllerImage) As Boolean
      ' Identical to IsAutoSwitchOnSameRow except for the Master.Key value, 109.
      Return row.GroupKey = BaseImage.GroupKey AndAlso row.IsInterfaceDrawHorizon AndAlso row.Master.Key = 109 AndAlso CType(row.ImageShape, SdoShape).Pin.Y = CType(BaseImage.ImageShape, SdoShape).Pin.Y
    End Function

  End Class

  Friend NotInheritable Class SameMasterGroupFilter
    Public Target As CentralControllerImage

    Public Sub New(ByVal other As SameMasterGroupFilter)
      If other IsNot Nothing Then
        Me.Target = other.Target
      End If
    End Sub

    Friend Function IsSameMasterAndGroup(ByVal cci As CentralControllerImage) As Boolean
      ' Target must be set; a match needs both MasterKey and GroupKey equal to the target's.
      Return cci.MasterKey = Target.MasterKey AndAlso cci.GroupKey = Target.GroupKey
    End Function

  End Class

  Friend NotInheritable Class KeyValueLinkFilter
    Public Pair As KeyValuePair(Of Integer, Integer)
    Public Predicate As Func(Of KeyValuePair(Of Integer, Integer), Boolean)

    Public Sub New(ByVal other As KeyValueLinkFilter)
      If other IsNot Nothing Then
        Me.Pair = other.Pair
      End If
    End Sub

    Friend Function IsLinkedToPair(ByVal row As KeyValuePair(Of Integer, Integer)) As Boolean
      ' Keeps pairs whose Value points at Pair.Key. With Pair (3, 7), the entries (5, 3) and (9,
      ' 3) pass, while (3, 7) itself fails because its Value 7 is not 3.
      Return row.Value = Pair.Key
    End Function

  End Class

  Friend NotInheritable Class PipingActionKeyFilter
    Public ActionKeys As Generic.List(Of Integer)

    Public Sub New(ByVal other As PipingActionKeyFilter)
      If other IsNot Nothing Then
        Me.ActionKeys = other.ActionKeys
      End If
    End Sub

    Friend Function HasActionKey(ByVal iu As IndoorUnit) As Boolean
      ' Master is guarded, but ActionKeys must be assigned or Contains is called on Nothing.
      Return iu.Master IsNot Nothing AndAlso ActionKeys.Contains(iu.Master.SpecialActionKey)
    End Function

  End Class

  Friend NotInheritable Class PipingActionKeyFilter2
    Public ActionKeys As Generic.List(Of Integer)

    Public Sub New(ByVal other As PipingActionKeyFilter2)
      If other IsNot Nothing Then
        Me.ActionKeys = other.ActionKeys
      End If
    End Sub

    Friend Function HasActionKey(ByVal iu As IndoorUnit) As Boolean
      Return iu.Master IsNot Nothing AndAlso ActionKeys.Contains(iu.Master.SpecialActionKey)
    End Function

  End Class

  Friend NotInheritable Class PipingCapacityFilter
    Public TableKey As Integer
    Public Capacity As CapacityHolder

    ''' <summary>
    ''' Only TableKey is taken from the source; Capacity has to be assigned separately before
    ''' IsOverCapacity runs.
    ''' </summary>
    Public Sub New(ByVal other As PipingCapacityFilter)
      If other IsNot Nothing Then
        Me.TableKey = other.TableKey
      End If
    End Sub

    Friend Function IsOverCapacity(ByVal item As FixedPipingBase) As Boolean
      ' The limit is read through the CapacityHolder on every call, so changing the holder's
      ' Capacity after the filter is built changes the result, and several filters can share one
      ' holder.
      Return item.PipingTableKey = Me.TableKey AndAlso item.CapacityHP > Capacity.Capacity
    End Function

  End Class

  Friend NotInheritable Class CapacityHolder
    Public Capacity As Decimal

    Public Sub New(ByVal other As CapacityHolder)
      If other IsNot Nothing Then
        Me.Capacity = other.Capacity
      End If
    End Sub
  End Class

  Friend NotInheritable Class LineSettingGroupFilter
    Public ControllerImage As CentralControllerImage

    Public Sub New(ByVal other As LineSettingGroupFilter)
      If other IsNot Nothing Then
        Me.ControllerImage = other.ControllerImage
      End If
    End Sub

    Friend Function IsLineSettingGroup(ByVal th As ThumbnailImageGroup) As Boolean
      ' Reads GroupKeyLineSetting.Value without a check, so ControllerImage must carry a
      ' line-setting group key; ManagerGroupFilter below guards the same property.
      Return th.Key = ControllerImage.GroupKeyLineSetting.Value
    End Function

  End Class

  Friend NotInheritable Class RelatedImageHolder
    Public ControllerImage As CentralControllerImage

    Public Sub New(ByVal other As RelatedImageHolder)
      If other IsNot Nothing Then
        Me.ControllerImage = other.ControllerImage
      End If
    End Sub
  End Class

  Friend NotInheritable Class ErrorItemFilter
    Public MessageText As String
    Public SubMessageText As String
    ''' <summary>
    ''' Related is not copied by the constructor, and IsSameError dereferences it, so it must be
    ''' assigned before use.
    ''' </summary>
    Public Related As RelatedImageHolder

    Public Sub New(ByVal other As ErrorItemFilter)
      If other IsNot Nothing Then
        Me.MessageText = other.MessageText
        Me.SubMessageText = other.SubMessageText
      End If
    End Sub

    Friend Function IsSameError(ByVal row As ErrorListItem) As Boolean
      ' Rows without a RelatedObject are skipped; otherwise the related object must equal the
      ' controller image and both message strings must match.
      Return row.RelatedObject IsNot Nothing AndAlso row.RelatedObject.Equals(Related.ControllerImage) AndAlso row.ErrorMessage = MessageText AndAlso row.SubMessage = SubMessageText
    End Function

  End Class

  Friend NotInheritable Class OldIndoorCountFilter
    Public IsMultiple As Boolean

    Public Sub New(ByVal other As OldIndoorCountFilter)
      If other IsNot Nothing Then
        Me.IsMultiple = other.IsMultiple
      End If
    End Sub

    Friend Function MatchesOldIndoorCount(ByVal item As FixedControllerLimit) As Boolean
      ' In multiple mode an OldIDUCount of 2 or more passes; in single mode only exactly 1 passes,
      ' so a count of 0 matches neither mode.
      If IsMultiple Then
        Return item.OldIDUCount > 1
      Else
        Return item.OldIDUCount = 1
      End If
    End Function

  End Class

  Friend NotInheritable Class OldIndoorCountFilter2
    Public IsMultiple As Boolean

    Public Sub New(ByVal other As OldIndoorCountFilter2)
      If other IsNot Nothing Then
        Me.IsMultiple = other.IsMultiple
      End If
    End Sub

    Friend Function MatchesOldIndoorCount(ByVal item As FixedControllerLimit) As Boolean
      If IsMultiple Then
        Return item.OldIDUCount > 1
      Else
        Return item.OldIDUCount = 1
      End If
    End Function

  End Class

  Friend NotInheritable Class ManagerGroupFilter
    Public Group As ThumbnailImageGroup

    Public Sub New(ByVal other As ManagerGroupFilter)
      If other IsNot Nothing Then
        Me.Group = other.Group
      End If
    End Sub

    Friend Function IsManagerOfGroup(ByVal item2 As CentralControllerImage) As Boolean
      ' Unlike LineSettingGroupFilter, checks GroupKeyLineSetting for Nothing before reading
      ' Value, and only manager images are considered.
      Return item2.IsManager AndAlso item2.GroupKeyLineSetting IsNot Nothing AndAlso item2.GroupKeyLineSetting.Value = Group.Key
    End Function

  End Class

  Friend NotInheritable Class DivisionUnitFilter
    Public Division As FixedIndoorUnitDivision

    Public Sub New(ByVal other As DivisionUnitFilter)
      If other IsNot Nothing Then
        Me.Division = other.Division
      End If
    End Sub

    Friend Function IsVisibleInDivision(ByVal rcd As FixedIndoorUnit) As Boolean
      ' The unit must belong to the division and must not be hidden; Division must be assigned.
      Return rcd.DivisionKey = Division.Key AndAlso rcd.HideFlag = False
    End Function

  End Class

  Friend NotInheritable Class PipingCapacityFilter2
    Public TableKey As Integer
    Public Capacity As CapacityHolder2

    Public Sub New(ByVal other As PipingCapacityFilter2)
      If other IsNot Nothing Then
        Me.TableKey = other.TableKey
      End If
    End Sub

    Friend Function IsOverCapacity(ByVal item As FixedPipingBase) As Boolean
      ' Same rule as PipingCapacityFilter: the Capacity holder is not copied by the constructor
      ' and must be assigned before this is called.
      Return item.PipingTableKey = Me.TableKey AndAlso item.CapacityHP > Capacity.Capacity
    End Function

  End Class

  Friend NotInheritable Class CapacityHolder2
    Public Capacity As Decimal

    Public Sub New(ByVal other As CapacityHolder2)
      If other IsNot Nothing Then
        Me.Capacity = other.Capacity
      End If
    End Sub
  End Class

  Friend NotInheritable Class SingleActionKeyFilter
    Public ActionKey As Integer

    Public Sub New(ByVal other As SingleActionKeyFilter)
      If other IsNot Nothing Then
        Me.ActionKey = other.ActionKey
      End If
    End Sub

    Friend Function HasActionKey(ByVal iu As IndoorUnit) As Boolean
      ' Master is guarded; ActionKey defaults to 0 when no source is given to the constructor.
      Return iu.Master IsNot Nothing AndAlso iu.Master.SpecialActionKey = ActionKey
    End Function

  End Class

  Friend NotInheritable Class SingleActionKeyFilter2
    Public ActionKey As Integer

    Public Sub New(ByVal other As SingleActionKeyFilter2)
      If other IsNot Nothing Then
        Me.ActionKey = other.ActionKey
      End If
    End Sub

    Friend Function HasActionKey(ByVal ziu As IndoorUnit) As Boolean
      Return ziu.Master IsNot Nothing AndAlso ziu.Master.SpecialActionKey = ActionKey
    End Function

  End Class

  Friend NotInheritable Class OwnedThumbnailFilter
    Public Groups As ThumbnailImageGroups
    Public Predicate As Func(Of ThumbnailImage, Boolean)

    Public Sub New(ByVal other As OwnedThumbnailFilter)
      If other IsNot Nothing Then
        Me.Groups = other.Groups
      End If
    End Sub

    Friend Function IsOwnedSystem(ByVal thumbnail As ThumbnailImage) As Boolean
      ' IsNumeric drops non-numeric keys before CInt could throw; a key such as "12.6" is numeric
      ' and CInt rounds it to 13 before the owner lookup.
      Return IsNumeric(thumbnail.SystemKey) AndAlso Groups.TubingSystem.OwnerCollection.Contains(CInt(thumbnail.SystemKey))
    End Function

  End Class

  Friend NotInheritable Class CategoryFilter
    Public Categories() As Integer

    Public Sub New(ByVal other As CategoryFilter)
      If other IsNot Nothing Then
        Me.Categories = other.Categories
      End If
    End Sub

    Friend Function IsInCategory(ByVal cci As CentralControllerImage) As Boolean
      ' Linear search of the Categories array; Categories and cci.Master must both be set.
      Return Categories.Contains(cci.Master.Category)
    End Function

  End Class

  Friend NotInheritable Class MasterKeyFilter
    Public FirstMasterKeys() As Integer
    Public SecondMasterKeys() As Integer
    Public ActionKey As Integer
    Public Predicate As Func(Of IndoorUnit, Boolean)

    Public Sub New(ByVal other As MasterKeyFilter)
      If other IsNot Nothing Then
        Me.FirstMasterKeys = other.FirstMasterKeys
        Me.SecondMasterKeys = other.SecondMasterKeys
        Me.ActionKey = other.ActionKey
      End If
    End Sub

    Friend Function IsFirstMasterKey(ByVal tg As CentralControllerImage) As Boolean
      ' FirstMasterKeys and SecondMasterKeys are separate arrays, so an image can pass both tests
      ' when its key appears in both.
      Return FirstMasterKeys.Contains(tg.MasterKey)
    End Function

    Friend Function IsSecondMasterKey(ByVal tg As CentralControllerImage) As Boolean
      Return SecondMasterKeys.Contains(tg.MasterKey)
    End Function

    Friend Function HasOtherActionKey(ByVal hwmM As IndoorUnit) As Boolean
      ' Passes when the special action key differs from ActionKey; Master is read without a check,
      ' so units without one must be filtered out first.
      Return hwmM.Master.SpecialActionKey <> ActionKey
    End Function

  End Class

End Class
