' Evaluates how mixed a tubing system's indoor units are (DX kit, TCC and TCTC interfaces, air
' converters, fresh-air units, hot water modules) and runs the error-check entry points that raise
' ErrorListChanged. Most predicates scan the shared _indoorUnits collection, and several also read
' _systemDivision, _dxIfType and SelectableDxRegion(), so their answers change as units or the
' division change. ErrorCheck refreshes the system result before any check starts, and it runs the
' document-wide checks only when it is not an owner call. The HWM helpers count hot water modules
' by Master.DivisionKey and classify them with GetHWMCombination. The capacity-ratio functions
' then use that classification, plus the height-difference results, to pick a limit value, and the
' wiring routine uses it to prune its unit list.
Imports System.Drawing
Imports Belnedex.CadDrawing
Imports Belnedex.CadDrawing.Utility
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms
Imports Belnedex.ExBook

Partial Public Class TubingSystem
	Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "#Variables#"

#End Region


#Region "#Events#"

	''' <summary>Update error evaluation</summary>
	''' <param name="isOwnerCall">Owner call flag. If called by TubingSystem, I’ll call other issue evaluation</param>
	''' <remarks></remarks>
	Public Sub ErrorCheck(Optional isOwnerCall As Boolean = False)
		' System Graph Initialization
		Me.ErrorCheckClass.RefreshSystemResult(False)
		' In Quotation mode only the refresh above runs: no check starts and no event is raised.
		If Me.OperationMode <> OperationModeKeys.Quotation Then
			Me.ErrorCheckClass.StartErrorCheck()
			'All Tubing Evaluation
			If Not isOwnerCall Then
				' When isOwnerCall is True, only this system's own check runs; the indoor unit
				' group, central control and total checks, and the event, are skipped.
				Me.Document.IndoorUnitGroups.ErrorCheck()
				CentralControl.ErrorCheckCentralControls()
				Me.ErrorCheckClass.TotalErrorCheck()
				' Error Event Raise
				RiseErrorChange()
			End If
		End If
	End Sub

	''' <summary>
	''' First clears isErrorCentralControl on every system in the owner collection except the one
	''' whose Text is "Central Controls", then runs the central control check from this system with
	''' the supplied images.
	''' </summary>
	Public Sub ErrorCheckCentralControls(ByVal thumbnailImageGroups As ThumbnailImageGroups, ByVal centralControllerImages As CentralControllerImages, Optional ByVal isRaiseEvent As Boolean = True)

		If Me._ownerCollection IsNot Nothing Then
			For Each ts As TubingSystem In Me._ownerCollection
				If ts.Text <> "Central Controls" Then
					'Reset Flag 
					ts.ErrorCheckClass.isErrorCentralControl = False
				End If
			Next
		End If
		Me.ErrorCheckClass.StartErrorCheckCentralControls(thumbnailImageGroups, centralControllerImages)

		' With isRaiseEvent False no event fires here, and RiseErrorChange can raise it later.
		If isRaiseEvent = True Then
			RaiseEvent ErrorListChanged()
		End If
	End Sub

	''' <summary>
	''' Public wrapper because VB only allows RaiseEvent inside the declaring type, so outside code
	''' needs this to signal ErrorListChanged.
	''' </summary>
	Public Sub RiseErrorChange()
		RaiseEvent ErrorListChanged()
	End Sub

	''' <summary>Whether or not the system contains a DX kit unit</summary>
	''' <remarks></remarks>
	Public Function IsMixedDxInterFace() As Boolean
		' True only when a division is set, its subcategory is not DxKit, and at least one unit
		' reports IsDxKit; a Nothing division yields False.
		Dim returnValue As Boolean = False
		If _systemDivision IsNot Nothing Then
			If _systemDivision.SystemSubCategoryKey <> SystemSubCategoryKeys.DxKit Then
				For Each iu As IndoorUnit In _indoorUnits
					If iu.IsDxKit Then
						returnValue = True
						Exit For
					End If
				Next
			End If
		End If
		Return returnValue
	End Function

	''' <summary>Returns true when DxKit and TCC are mixed</summary>
	''' <remarks></remarks>
	Public Function IsMixedTCCDxInterFace() As Boolean
		Dim returnValue As Boolean = False
		If _systemDivision IsNot Nothing Then
			If _systemDivision.SystemSubCategoryKey <> SystemSubCategoryKeys.DxKit Then
				' In a selectable DX region the check continues only when _dxIfType is TCC;
				' outside such regions the interface type is not consulted at all.
				If SelectableDxRegion() = True Then
					If _dxIfType <> DxIFType.TCC Then Return returnValue
				End If
				' Looks for any unit whose master division type is DXMaster; units without a
				' MasterDivision are skipped.
				For Each iu As IndoorUnit In _indoorUnits
					If iu.MasterDivision IsNot Nothing AndAlso iu.MasterDivision.TypeEnum = IndoorunitTypes.DXMaster Then
						returnValue = True
						Exit For
					End If
				Next
			End If
		End If
		Return returnValue
	End Function


	''' <summary>
	''' Unlike the TCC variant, this requires SelectableDxRegion first and does not exclude the
	''' DxKit subcategory; it is True when _dxIfType is TCTC and any unit's master division is
	''' DX20_50Master or DX60_80Master.
	''' </summary>
	Public Function IsMixedTCTCDxInterFace() As Boolean
		Dim returnValue As Boolean = False
		If SelectableDxRegion() = True Then
			If _systemDivision IsNot Nothing Then
				If _dxIfType <> DxIFType.TCTC Then Return returnValue
				For Each iu As IndoorUnit In _indoorUnits
					If iu.MasterDivision IsNot Nothing Then
						Select Case iu.MasterDivision.TypeEnum
							Case IndoorunitTypes.DX20_50Master, IndoorunitTypes.DX60_80Master
								returnValue = True
								Exit For
						End Select
					End If
				Next
			End If
		End If
		Return returnValue

	End Function

	Public ReadOnly Property ZoningTemperatureControlTCTC As ZoningTempControls
		Get
			Dim returnValue As ZoningTempControls = ZoningTempControls.None
			If SelectableDxRegion() = True Then
				' Reads the DxIfType property, not the _dxIfType field used by the predicates
				' above.
				If DxIfType <> DxIFType.TCTC Then Return returnValue
				' Values at or below -1 are reported as None rather than passed through.
				If ZoningTemperatureControl <= -1 Then Return returnValue
				returnValue = ZoningTemperatureControl
			End If
			Return returnValue
		End Get
	End Property


	Public Function IsMixedDxInterFaceNA() As Boolean
		Return False
	End Function

	Public Function IsMixedDxInterFaceStandardTCC() As Boolean
		Return False
	End Function

	''' <summary>Returns the number and type of each branch kit when creating system data from control software</summary>
	''' <remarks></remarks>
	Public Function GetDxKitBranches() As Dictionary(Of FixedBranch, Integer)
		' Sums branch counts over all DX kit units, keyed by the FixedBranch looked up from each
		' key, so repeated keys accumulate; for example, two kits both listing key 5 with count 2
		' give that branch 4.
		Dim retDictionary As New Dictionary(Of FixedBranch, Integer)
		For Each iu As IndoorUnit In _indoorUnits
			If iu.IsDxKit Then
				Dim dkit As FixedDXKit_Detail = FixedDatas.DXKit_Details.GetItem(iu.Master.Key)
				' A unit whose master key has no kit detail contributes nothing.
				If dkit Is Nothing Then
					Continue For
				Else
					With FixedDatas.Branches

						Dim ks() As Integer = {dkit.Branch1Key, dkit.Branch2Key, dkit.Branch3Key}
						Dim cnts() As Integer = {dkit.Branch1Count, dkit.Branch2Count, dkit.Branch3Count}
						' With AboveConnectSingleFS the Flex key/count triple replaces the
						' standard triple as a whole.
						If iu.AboveConnectSingleFS Then
							ks = {dkit.FlexBranch1Key, dkit.FlexBranch2Key, dkit.FlexBranch3Key}
							cnts = {dkit.FlexBranch1Count, dkit.FlexBranch2Count, dkit.FlexBranch3Count}
						End If
						For i As Integer = 0 To 2
							Dim bk As Integer = ks(i)
							' Keys missing from FixedDatas.Branches are ignored, together with
							' their counts.
							If .Contains(bk) = True Then
								Dim bb As FixedBranch = .Item(bk)
								If retDictionary.ContainsKey(bb) = True Then
									retDictionary(bb) += cnts(i)
								Else
									retDictionary.Add(bb, cnts(i))
								End If
							End If
						Next
					End With
				End If
			End If
		Next
		Return retDictionary
	End Function


	''' <summary>
	''' Does not look at the system division; any unit with HasDxKitSpecialActionKey makes this
	''' True.
	''' </summary>
	Public Function IsMixedDxCoilInterface() As Boolean
		Dim returnValue As Boolean = False
		For Each iu As IndoorUnit In _indoorUnits
			If iu.HasDxKitSpecialActionKey Then
				returnValue = True
				Exit For
			End If
		Next
		Return returnValue
	End Function

	''' <summary>SMail Seamless Judgment of TEMP DDC</summary>
	''' <returns>Boolean</returns>
	''' <remarks></remarks>
	Public Function SeamlessTempDDC() As Boolean
		Return False
	End Function

	Public Function IsMixedAirToAirDxCoil() As Boolean
		Dim returnValue As Boolean = False
		For Each iu As IndoorUnit In _indoorUnits
			' Matches only the AirconverterMaster master division type; units without a
			' MasterDivision are skipped.
			If iu.MasterDivision IsNot Nothing AndAlso iu.MasterDivision.TypeEnum = GlobalModule.IndoorunitTypes.AirconverterMaster Then
				returnValue = True
				Exit For
			End If
		Next
		Return returnValue
	End Function


	Public Function IsMixedA2AirDx_bySPKey() As Boolean
		' IsAllA2A_WithDxCoil as shown returns False, so the scan below always runs.
		If IsAllA2A_WithDxCoil() = True Then Return False

		Dim targetSPKey As Integer = -1
		targetSPKey = GlobalModule.SpActionKeys.DxCoil
		Dim iRet As Boolean = False
		For Each iu As IndoorUnit In _indoorUnits
			' Units without a Master are skipped before SpecialActionKey is compared with
			' SpActionKeys.DxCoil.
			If iu.Master IsNot Nothing Then
				If iu.Master.SpecialActionKey = targetSPKey Then
					iRet = True
					Exit For
				End If
			End If
		Next
		Return iRet
	End Function

	Public Function IsAllA2A_WithDxCoil() As Boolean
		Return False

	End Function

	Public Function IsMixedFreshAirIndoorUnit() As Boolean
		Dim returnValue As Boolean = False
		If _systemDivision IsNot Nothing Then
			' Fresh-air units count as mixed only in a system whose subcategory is not
			' AllFreshAir; a Nothing division gives False.
			If _systemDivision.SystemSubCategoryKey <> SystemSubCategoryKeys.AllFreshAir Then
				returnValue = _indoorUnits.Where(Function(iu As IndoorUnit) iu.IsAllFreshAir = True).Any
			End If
		End If
		Return returnValue
	End Function

	Public Function MixedFreshAirIndoorUnitCount() As Integer
		Dim returnValue As Integer = 0
		' Counts over all units regardless of the division; it returns 0 when there are none.
		Dim itemlist As IEnumerable(Of IndoorUnit) = _indoorUnits.Where(Function(iu As IndoorUnit) iu.IsAllFreshAir = True)
		If itemlist.Any Then
			returnValue = itemlist.Count
		End If
		Return returnValue
	End Function

	Public Function MixedFreshAirIndoorUnitCount_Utype() As Integer
		Dim returnValue As Integer = 0
		' Same count, using the IsAllFreshAir_Utype flag.
		Dim itemlist As IEnumerable(Of IndoorUnit) = _indoorUnits.Where(Function(iu As IndoorUnit) iu.IsAllFreshAir_Utype = True)
		If itemlist.Any Then
			returnValue = itemlist.Count
		End If
		Return returnValue
	End Function

	''' <summary>Returns the ratio of all-type FRESH AIR indoor unit system </summary>
	''' <returns></returns>
	Public Function MixedFreshAirIndoorUnitRatio() As Decimal
		' Percentage of fresh-air CapacityCode against the total, rounded to two places away from
		' zero; for example, 4 out of 12 gives 33.33.
		Dim returnValue As Decimal = 0
		Dim targetCapaCity As Decimal = 0
		Dim totalCapacity As Decimal = 0
		For Each iu As IndoorUnit In _indoorUnits
			' Units without a Master are left out of both sums, so they do not dilute the ratio.
			If iu.Master Is Nothing = True Then
				Continue For
			End If
			If iu.IsAllFreshAir = True Then
				targetCapaCity += iu.Master.CapacityCode
			End If
			totalCapacity += iu.Master.CapacityCode
		Next
		' With no usable capacity the ratio stays 0 instead of dividing by zero.
		If totalCapacity <> 0 Then
			returnValue = Math.Round(targetCapaCity / totalCapacity * 100, 2, MidpointRounding.AwayFromZero)
		End If

		Return returnValue
	End Function

	Public Function MixedFreshAirIndoorUnitRatio_Utype() As Decimal
		' Same calculation as MixedFreshAirIndoorUnitRatio, selecting units by
		' IsAllFreshAir_Utype.
		Dim returnValue As Decimal = 0
		Dim targetCapaCity As Decimal = 0
		Dim totalCapacity As Decimal = 0
		For Each iu As IndoorUnit In _indoorUnits
			If iu.Master Is Nothing = True Then
				Continue For
			End If
			If iu.IsAllFreshAir_Utype = True Then
				targetCapaCity += iu.Master.CapacityCode
			End If
			totalCapacity += iu.Master.CapacityCode
		Next
		If totalCapacity <> 0 Then
			returnValue = Math.Round(targetCapaCity / totalCapacity * 100, 2, MidpointRounding.AwayFromZero)
		End If

		Return returnValue
	End Function

	''' <summary>Returns the elevation difference between the highest and lowest indoor units among the FRESH AIR indoor units in the system</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function MixedFreshAirIndoorUnitElevation() As Decimal
		' Sentinels stay unchanged when no unit matches, and the function then returns 0; a single
		' matching unit also gives 0. Elevations 2.5, -1.0 and 4.0 give 5.0.
		Dim minValue As Decimal = Decimal.MaxValue
		Dim maxValue As Decimal = Decimal.MinValue
		For Each iu As IndoorUnit In _indoorUnits
			If iu.IsAllFreshAir = True Then
				minValue = Math.Min(iu.Elevation, minValue)
				maxValue = Math.Max(iu.Elevation, maxValue)
			End If
		Next
		If minValue <> Decimal.MaxValue AndAlso maxValue <> Decimal.MinValue Then
			Return maxValue - minValue
		Else
			Return 0
		End If
	End Function

	''' <summary>Returns the elevation difference between the highest and lowest indoor units among the FRESH AIR indoor units in the system</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function MixedFreshAirIndoorUnitElevation_Utype() As Decimal
		' Same spread calculation, selecting units by IsAllFreshAir_Utype.
		Dim minValue As Decimal = Decimal.MaxValue
		Dim maxValue As Decimal = Decimal.MinValue
		For Each iu As IndoorUnit In _indoorUnits
			If iu.IsAllFreshAir_Utype = True Then
				minValue = Math.Min(iu.Elevation, minValue)
				maxValue = Math.Max(iu.Elevation, maxValue)
			End If
		Next
		If minValue <> Decimal.MaxValue AndAlso maxValue <> Decimal.MinValue Then
			Return maxValue - minValue
		Else
			Return 0
		End If
	End Function

	Public Function LargeFreshAirState(Optional ByRef errUnit As IndoorUnit = Nothing) As FreshAirMixState
		Return FreshAirMixState.none
	End Function

	''' <summary>Check if the system is a HWM system whicht contains only one HWM</summary>
	''' <returns>Boolean</returns>
	''' <remarks></remarks>
	Public Function IsExistHWM() As Boolean
		' True as soon as one hot water module exists; it does not check that there is exactly
		' one.
		Return _indoorUnits.Where(Function(x As IndoorUnit) x.IsHotWaterModule = True).Count > 0
	End Function

	Public Function GetHWMCount() As Integer
		Dim cnt As Integer = 0
		Dim hmIndoorUnits As IEnumerable(Of IndoorUnit) = _indoorUnits.Where(Function(x As IndoorUnit) x.IsHotWaterModule = True)
		If hmIndoorUnits Is Nothing = True Then Return cnt
		cnt = hmIndoorUnits.Count
		Return cnt
	End Function

	Public Function GetHWMCount(ByVal hmDivisionKey As Integer) As Integer
		Dim cnt As Integer = 0
		' Every indoor unit is filtered by Master.DivisionKey, not only hot water modules.
		Dim hmIndoorUnits As IEnumerable(Of IndoorUnit) = Me._indoorUnits.Where(Function(hm As IndoorUnit) hm.Master.DivisionKey = hmDivisionKey)
		If hmIndoorUnits Is Nothing = True Then Return cnt
		cnt = hmIndoorUnits.Count
		Return cnt
	End Function

	Public Function GetHWMCount(ByVal hmIndoorUnits As List(Of IndoorUnit), ByVal hmDivisionKey As Integer) As Integer
		Dim cnt As Integer = 0
		' Same division-key filter, applied to a list supplied by the caller; the wiring routine
		' passes the list it is about to prune.
		Dim hmIUsByDivisionKey As IEnumerable(Of IndoorUnit) = hmIndoorUnits.Where(Function(hm As IndoorUnit) hm.Master.DivisionKey = hmDivisionKey)
		If hmIUsByDivisionKey Is Nothing = True Then Return cnt
		cnt = hmIUsByDivisionKey.Count
		Return cnt
	End Function

	''' <summary>
	''' Classifies the middle and high counts and returns their total through hmCount; for example,
	''' M=2, H=0 gives MiddleOnly with 2, and M=1, H=3 gives Mixed with 4.
	''' </summary>
	Public Function GetHWMCombination(ByVal hmCount_M As Integer, ByVal hmCount_H As Integer, ByRef hmCount As Integer) As HWMCombinationState
		hmCount = 0
		Dim retHWCombi As HWMCombinationState = HWMCombinationState.None
		If hmCount_M = 0 Then
			If hmCount_H = 0 Then
				retHWCombi = HWMCombinationState.None
				hmCount = 0
			Else
				retHWCombi = HWMCombinationState.HighOnly
				hmCount = hmCount_H
			End If
		Else
			If hmCount_H = 0 Then
				retHWCombi = HWMCombinationState.MiddleOnly
				hmCount = hmCount_M
			Else
				retHWCombi = HWMCombinationState.Mixed
				hmCount = hmCount_M + hmCount_H
			End If
		End If
		Return retHWCombi
	End Function

	''' <summary>
	''' Returns Object, and the callers test it directly in If statements, so they depend on VB's
	''' implicit conversion from Object to Boolean.
	''' </summary>
	Public Function IsHWMErrorHeightDifference(ByVal hmLimit As Decimal, ByVal hmHeightDifference As HWMHeightDifferences) As Object
		Return _errorCheck.GetHWMError_HeightDiff_CommonCaller(hmLimit, hmHeightDifference)

	End Function
	''' <summary>
	''' Reports through its return value whether a minimum ratio rule applies, and writes the limit
	''' to value; without a Division or outside the HWM target region it returns False and leaves
	''' value untouched.
	''' </summary>
	Private Function GetCapacityRatioMin_ForHWM(ByVal fixedOu As FixedOutdoorUnit, ByRef value As Decimal) As Boolean
		Dim hasRule As Boolean = False
		If fixedOu.Division Is Nothing Then Return hasRule
		If ErrorCheckClass.IsHWMTargetRegion = False Then Return hasRule

		Dim countZero As Integer = 0
		Dim countM As Integer = GetHWMCount(GlobalModule.HeatSources.HeatMaster1TypeMid)
		Dim countH As Integer = GetHWMCount(GlobalModule.HeatSources.HeatMaster1TypeHigh)
		Dim combiState As HWMCombinationState = GetHWMCombination(countM, countH, countZero)

		Select Case fixedOu.Division.SystemCategoryKey
			Case SystemTypeKeys.SMMS_e
				' For SMMS_e the limit is 65 only when all HWMs are middle type; any high-type HWM
				' sets 0.
				If combiState = HWMCombinationState.MiddleOnly Then
					value = 65
				Else
					value = 0
				End If
				hasRule = True
			Case SystemTypeKeys.SHRM_e, SystemTypeKeys.SHRM_Advance_3pipe, SystemTypeKeys.SHRM_Advance_2pipe
				value = 90
				hasRule = True
			Case SystemTypeKeys.SMMS_i
				' IFの規定はSMMS-Siと同じ
				value = 65
				hasRule = True
			Case SystemTypeKeys.XCT_HeatPump, SystemTypeKeys.SMMS_u_SystemCategory, SystemTypeKeys.SMMS_u_Classic_SystemCategory, SystemTypeKeys.SHRM_u
				value = 65
				hasRule = True
			Case Else
				' OK
		End Select

		' MiNi categories do not appear in the Select above, so a unit with SystemTypeDivisionKey
		' 69 or 70 is the only way they get a rule (70).
		If _indoorUnits.Where(Function(x As IndoorUnit) x.SystemTypeDivisionKey = 69 OrElse
								   x.SystemTypeDivisionKey = 70).Any Then
			Select Case fixedOu.Division.SystemCategoryKey
				Case SystemTypeKeys.MiNi_SMMS, SystemTypeKeys.MiNi_SMMS_R32_2series

					value = 70
					hasRule = True
				Case Else
			End Select
		End If

		Return hasRule
	End Function


	''' <summary>
	''' Returns False for a Nothing or empty key list; otherwise it is True when any unit of ts has
	''' a master SpecialActionKey in values. Each unit needs a Master.
	''' </summary>
	Private Function IsExistSpActKey(ByVal ts As TubingSystem, ByVal ParamArray values() As Integer) As Boolean
		Dim iRet As Boolean = False

		If values Is Nothing = True Then
			Return iRet
		End If

		If values.Length = 0 Then
			Return iRet
		End If

		Dim cnt As Integer = ts.IndoorUnits.Where(Function(iu As IndoorUnit) values.Contains(iu.Master.SpecialActionKey)).Count

		If cnt > 0 Then
			iRet = True
		End If
		Return iRet

	End Function


	Private Function GetOduSetFlag() As Boolean
		Dim iRetFlag As Boolean = False

		' A missing outdoor master gives False; GetSystemOuMaster is called again for the flag.
		If GetSystemOuMaster() Is Nothing = True Then
			Return iRetFlag
		End If

		If GetSystemOuMaster().SetFlag = True Then
			iRetFlag = True
		End If
		Return iRetFlag

	End Function

	''' <summary>
	''' 熱源機上限の規定
	''' </summary>
	''' <param name="fixedOu"></param>
	''' <param name="value"></param>
	''' <returns></returns>
	Private Function GetCapacityRatioMax_ForHWM(ByVal fixedOu As FixedOutdoorUnit, ByRef value As Decimal) As Boolean
		' Maximum counterpart. Region and category rules return early; everything else falls
		' through to the combination-based helpers. Once past the two guards the function always
		' returns True.
		Dim hasRule As Boolean = False
		If fixedOu.Division Is Nothing Then Return hasRule
		If ErrorCheckClass.IsHWMTargetRegion = False Then Return hasRule


		' The three height-difference results, all with limit 15, are computed once and reused by
		' every branch below.
		Dim is2M5HmDiff5 As Object = IsHWMErrorHeightDifference(15, HWMHeightDifferences.H2)
		Dim is5HmDiff5 As Object = IsHWMErrorHeightDifference(15, HWMHeightDifferences.H4)
		Dim is5HmDiff8 As Object = IsHWMErrorHeightDifference(15, HWMHeightDifferences.H5)

		Select Case GetBuildRegionKey()
			Case FirstRegionKeys.Europe, FirstRegionKeys.Global, FirstRegionKeys.Africa
				'シンガポール、Bruneiと同一 ルールも追加
				Select Case fixedOu.Division.SystemCategoryKey
					Case SystemTypeKeys.MiNi_SMMS_e_08_10HP, SystemTypeKeys.XCT_Mini2FAN_3ph
						'- 8HP, 10HP大容量タイプの時はHWM増設時、熱源機上限比率は0.5
						If IsSolvimexBrand = True Then
							' Only capacity codes 8 and 10 of the brand return here; other codes
							' fall through to the general path.
							Select Case fixedOu.CapacityCode
								Case 8, 10
									value = 200
									hasRule = True
									Return hasRule
							End Select
						End If
					Case SystemTypeKeys.XCT_HeatPump, SystemTypeKeys.SMMS_u_SystemCategory, SystemTypeKeys.SMMS_u_Classic_SystemCategory, SystemTypeKeys.SHRM_u

						' 105 when the H2 height check flags, otherwise 115.
						If is2M5HmDiff5 Then
							value = 105
						Else
							value = 115
						End If
						hasRule = True
						Return hasRule
					Case SystemTypeKeys.MiNi_SMMS_R32_2series
						value = 200
						hasRule = True
						Return hasRule
				End Select
			Case FirstRegionKeys.China
				' In China the outdoor SetFlag chooses between two limits: without it 200, with it
				' 115, and in both cases 105 when the H2 check flags.
				Dim oduSetflag As Boolean = fixedOu.SetFlag
				Select Case fixedOu.Division.SystemCategoryKey
					Case SystemTypeKeys.SMMS_i
						' 中国カレントのSMMS-Siのルール
						If Not oduSetflag Then

							If is2M5HmDiff5 Then
								value = 105
							Else
								value = 200
							End If
						Else
							If is2M5HmDiff5 Then
								value = 105
							Else
								value = 115
							End If
						End If
						hasRule = True
						Return hasRule
					Case SystemTypeKeys.Side_blow_VRF ' Side Blow VRF
						' 側吹は全部0.5

						value = 200
						hasRule = True
						Return hasRule
					Case SystemTypeKeys.MiNi_SMMS

						value = 200
						hasRule = True
						Return hasRule

					Case SystemTypeKeys.SMMS_u_SystemCategory, SystemTypeKeys.SMMS_u_Classic_SystemCategory
						If Not oduSetflag Then

							If is2M5HmDiff5 Then
								value = 105
							Else
								value = 200
							End If
						Else
							If is2M5HmDiff5 Then
								value = 105
							Else
								value = 115
							End If
						End If
						hasRule = True
						Return hasRule
					Case Else
				End Select
			' MiddleEast, NorthAmerica and unmatched categories fall through to the general path
			' below.
			Case FirstRegionKeys.MiddleEast
			Case FirstRegionKeys.NorthAmerica

		End Select


		Dim countZero As Integer = 0

		countZero = 0

		Dim countM As Integer = GetHWMCount(GlobalModule.HeatSources.HeatMaster1TypeMid)
		Dim countH As Integer = GetHWMCount(GlobalModule.HeatSources.HeatMaster1TypeHigh)
		Dim combiState As HWMCombinationState = GetHWMCombination(countM, countH, countZero)

		' The helpers run in sequence, and the second receives the first's result, so the
		' capacity-code rule can override the height-difference rule.
		value = GetHWMCapacityRatioMax_HeightDiff(fixedOu, combiState, value, is2M5HmDiff5, is5HmDiff5, is5HmDiff8)
		value = GetHWMCapacityRatioMax_CapacityCode(fixedOu, combiState, value, is2M5HmDiff5, is5HmDiff5, is5HmDiff8)

		' Any hot water module with division key 55 in a MiNi category overrides the value: 125 if
		' any of the three height checks flags, otherwise 135.
		If _indoorUnits.Where(Function(x As IndoorUnit) x.IsHotWaterModule = True AndAlso
								   x.Master.DivisionKey = 55).Any Then
			Select Case fixedOu.Division.SystemCategoryKey
				Case SystemTypeKeys.MiNi_SMMS, SystemTypeKeys.MiNi_SMMS_R32_2series

					If is2M5HmDiff5 OrElse is5HmDiff5 OrElse is5HmDiff8 Then
						value = 125
					Else
						value = 135
					End If

				Case Else
					' OK
			End Select

		End If

		hasRule = True
		Return hasRule

	End Function
	''' <summary>HWM時の指定ポートの設定</summary>
	Private Sub SetControlWiringGroupKey_ForHWM(ByRef selectedTargets As List(Of IAutoWiringTarget), ByVal indoorUnits As List(Of IndoorUnit))
		' Builds the list of HWM division keys to keep and removes the other hot water modules
		' from indoorUnits, which changes the caller's list. The remaining units become
		' auto-wiring targets.
		Dim baseList As List(Of Integer)

		Dim middleRange As Integer = 0
		Dim middleCount As Integer = GetHWMCount(indoorUnits, GlobalModule.HeatSources.HeatMaster1TypeMid)
		Dim highCount As Integer = GetHWMCount(indoorUnits, GlobalModule.HeatSources.HeatMaster1TypeHigh)
		' Units whose division key is neither middle nor high type; if any exist, only middle-type
		' HWMs are kept.
		Dim nonHWMCount As Integer = indoorUnits.Count - middleCount - highCount
		Dim combiState As HWMCombinationState = GetHWMCombination(middleCount, highCount, middleRange)

		baseList = New List(Of Integer)

		If nonHWMCount > 0 Then
			baseList.Add(GlobalModule.HeatSources.HeatMaster1TypeMid)
			baseList.Add(GlobalModule.HeatSources.HeatMaster1TypeMid)
		Else
			' With no other units, None and MiddleOnly keep no keys, so all their HWMs are
			' removed. HighOnly keeps high type only on SMMS_e, and Mixed keeps both types.
			Select Case combiState
				Case HWMCombinationState.None
				Case HWMCombinationState.MiddleOnly
				Case HWMCombinationState.HighOnly
					Select Case Me.SystemDivision.SystemCategoryKey
						Case SystemTypeKeys.SMMS_e
							baseList.Add(GlobalModule.HeatSources.HeatMaster1TypeHigh)
						Case SystemTypeKeys.SMMS_i, SystemTypeKeys.Side_blow_VRF, SystemTypeKeys.MiNi_SMMS, SystemTypeKeys.MiNi_SMMS_R32_2series ' Side Blow VRF
						Case Else
					End Select
				Case HWMCombinationState.Mixed
					baseList.Add(GlobalModule.HeatSources.HeatMaster1TypeMid)
					baseList.Add(GlobalModule.HeatSources.HeatMaster1TypeHigh)
			End Select
		End If

		' ToList takes a snapshot first, because removing items from the list while enumerating a
		' deferred Where over it would throw.
		Dim selectedHWM As List(Of IndoorUnit) = indoorUnits.Where(Function(iu As IndoorUnit) iu.IsHotWaterModule AndAlso Not baseList.Contains(iu.Master.DivisionKey)).ToList
		For Each hwmpairs As IndoorUnit In selectedHWM
			indoorUnits.Remove(hwmpairs)

		Next

		' Non-HWM units are never removed, so they are always added as targets.
		For Each iu As IndoorUnit In indoorUnits
			selectedTargets.Add(New AutoWiringTarget(Of IndoorUnit)(iu))
		Next

	End Sub


#End Region

End Class
