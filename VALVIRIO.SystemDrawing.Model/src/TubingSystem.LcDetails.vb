' The TubingSystem members here switch which drawing layers show for the current input mode and
' floor, lock layers, and prune undo entries for a shape. They also resolve the system's master
' outdoor unit, look up LC detail rows through a small cache, total unit capacities, step font
' sizes, work out added refrigerant charge and group tubes by size. GetLCDetailData asks
' GetCashLCDetailsDt first, calls GetLCDetailDatas only on a miss, and stores the row it finds.
' GetSystemOuMaster feeds GetLCDetailGeneral and GetLCOutdoorUnitControlWireCount, and
' GetTotalInDoorUnitCapacity feeds IndoorUnitsAddRfrigerant.
Imports VALVIRIO.GlobalModule.FixedDatas
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.BaseCollections
Imports Belnedex.CadDrawing
Imports Belnedex.CadDrawing.Rectangles
Imports Belnedex.CadDrawing.FunctionRectangles
Imports Belnedex.Win.Drawing
Imports VALVIRIO.GlobalModule
Imports Belnedex.DrawingObjects.SdoStandard
Imports VALVIRIO.Resources.Messages.Names

Partial Public Class TubingSystem
	Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

	''' <summary>
	''' 表示レイヤーの増減
	''' </summary>
	''' <param name="inputMode"></param>
	''' <remarks>2013-09-09 トレ対応配線描画</remarks>
	Public Sub ChangeVisibleLayer(ByVal inputMode As InputModeTypes)

		' Power-wiring layers show in power wiring mode. They also show in operation wiring mode
		' when the system is editable and the document has PowerWiring set, so both wiring kinds
		' can be seen together.
		Dim powerLineFlag As Boolean = inputMode = InputModeTypes.電源配線
		If Me.IsEditable AndAlso inputMode = InputModeTypes.操作配線 AndAlso Me.Document.PowerWiring Then
			powerLineFlag = True
		End If

		With Me.SdoPage
			' Every listed layer's visibility is recomputed from the mode on each call, so
			' switching modes hides the previous mode's layers. Layers not listed here keep
			' whatever state they had.
			.Layers(1).Visible = inputMode = InputModeTypes.冷媒配管
			.Layers(11).Visible = inputMode = InputModeTypes.冷媒配管
			.Layers(102).Visible = inputMode = InputModeTypes.冷媒配管
			.Layers(13).Visible = inputMode = InputModeTypes.冷媒配管
			.Layers(14).Visible = inputMode = InputModeTypes.冷媒配管
			.Layers(15).Visible = inputMode = InputModeTypes.冷媒配管
			.Layers(110).Visible = inputMode = InputModeTypes.冷媒配管
			.Layers(2).Visible = inputMode = InputModeTypes.操作配線
			.Layers(3).Visible = inputMode = InputModeTypes.操作配線
			.Layers(104).Visible = inputMode = InputModeTypes.操作配線
			.Layers(111).Visible = inputMode = InputModeTypes.操作配線
			.Layers(4).Visible = powerLineFlag
			.Layers(5).Visible = powerLineFlag
			.Layers(112).Visible = powerLineFlag
			.Layers(120).Visible = inputMode = InputModeTypes.冷媒配管
			.Layers(500).Visible = inputMode = InputModeTypes.冷媒配管
		End With

		' Per-floor layers are only handled for a building structure with at least one floor. A
		' floor's layers show only when it is the active floor, and layers 10 and 270 for that
		' floor follow the active floor regardless of mode.
		If FloorStructure = FloorStructureKey.Building AndAlso Floors.Count > 0 Then
			For Each Floor As Floor In Floors
				Dim showFloorFlag As Boolean = Me.ActiveFloorKey = Floor.Key
				With Me.SdoPage
					.Layers(ConvertToFloorLayerKey(1, Floor.Key)).Visible = inputMode = InputModeTypes.冷媒配管 AndAlso showFloorFlag
					.Layers(ConvertToFloorLayerKey(10, Floor.Key)).Visible = showFloorFlag
					.Layers(ConvertToFloorLayerKey(11, Floor.Key)).Visible = inputMode = InputModeTypes.冷媒配管 AndAlso showFloorFlag
					.Layers(ConvertToFloorLayerKey(102, Floor.Key)).Visible = inputMode = InputModeTypes.冷媒配管 AndAlso showFloorFlag
					.Layers(ConvertToFloorLayerKey(2, Floor.Key)).Visible = inputMode = InputModeTypes.操作配線 AndAlso showFloorFlag
					.Layers(ConvertToFloorLayerKey(3, Floor.Key)).Visible = inputMode = InputModeTypes.操作配線 AndAlso showFloorFlag
					.Layers(ConvertToFloorLayerKey(4, Floor.Key)).Visible = powerLineFlag AndAlso showFloorFlag
					.Layers(ConvertToFloorLayerKey(5, Floor.Key)).Visible = powerLineFlag AndAlso showFloorFlag
					.Layers(ConvertToFloorLayerKey(120, Floor.Key)).Visible = inputMode = InputModeTypes.冷媒配管 AndAlso showFloorFlag
					.Layers(ConvertToFloorLayerKey(108, Floor.Key)).Visible = inputMode = InputModeTypes.冷媒配管 AndAlso showFloorFlag
					.Layers(ConvertToFloorLayerKey(270, Floor.Key)).Visible = showFloorFlag
					.Layers(ConvertToFloorLayerKey(500, Floor.Key)).Visible = inputMode = InputModeTypes.冷媒配管 AndAlso showFloorFlag
				End With
			Next
		End If

	End Sub
	''' <summary>
	''' Removes every shape-type undo entry for the given shape key from all of the page's undo
	''' buffers, leaving other object types untouched.
	''' </summary>
	Public Sub RemoveUndoBuffer(ByVal page As Belnedex.DrawingObjects.SdoPage, ByVal shapeKey As Integer)
		For Each buffer As SdoUndoBuffer In page.UndoBuffers
			' Walks each buffer from the end so that removing an item does not shift the positions
			' still to be visited.
			For pos As Integer = buffer.Count - 1 To 0 Step -1
				Dim item As SdoUndoBufferItem = buffer(pos)
				If item.ObjectType = SdoUndoObjectTypes.Shape AndAlso item.ShapeKey = shapeKey Then
					buffer.Remove(item)
				End If
			Next
		Next
	End Sub
       ''' <summary>
       ''' Disables layers 10, 1, 11, 108, 14 and 120 on the page and leaves all other layers as
       ''' they are. Nothing in this code re-enables them.
       ''' </summary>
       Public Sub SetReadOnly()
           With Me._sdoPage
               .Layers.Item(10).Enabled = False
               .Layers.Item(1).Enabled = False
               .Layers.Item(11).Enabled = False
               .Layers.Item(108).Enabled = False
               .Layers.Item(14).Enabled = False
               .Layers.Item(120).Enabled = False
           End With
       End Sub
	''' <summary>
	''' An explicitly set outdoor unit wins over the typical unit's master. Both give way to the
	''' large PAC detail's outdoor unit when the system is a large PAC with detail present. The
	''' result may be Nothing.
	''' </summary>
	Public Function GetSystemOuMaster() As FixedOutdoorUnit
           Dim ret As FixedOutdoorUnit = _setOutdoorUnit
           If _setOutdoorUnit Is Nothing AndAlso Me._outdoorUnits.Typical IsNot Nothing _
               AndAlso Me._outdoorUnits.Typical.Master IsNot Nothing Then
               ret = Me._outdoorUnits.Typical.Master
           End If
           If Me.isLargePAC AndAlso Me.LargePACDetail IsNot Nothing Then
               ret = Me.LargePACDetail.OutdoorUnit
           End If
           Return ret
       End Function
#Region "LC_D_Mas/Det Update対応"

	''' <summary>
	''' キャッシュされた検索結果からLC_Detailsを返す
	''' </summary>
	Private Function GetCashLCDetailsDt(ByVal sysDivKey As Integer, ByVal splitType As LCType, ByVal oduKey As Integer, ByVal iduKey As Integer, Optional ByVal unitClass As Integer = -1) As LCDetailData
		' The cache list is created lazily here as well as in GetLCDetailData, so either method
		' may run first.
		If _lcDetailDtDic Is Nothing Then _lcDetailDtDic = New List(Of LCDetailData)
		' Matches on system division, split type and the keys the row was queried with, not the
		' row's own unit keys. A unitClass of -1 acts as a wildcard.
		Dim resultData As IEnumerable(Of LCDetailData) = _lcDetailDtDic.Where(
		Function(data)
			Return sysDivKey = data.DivisionKey AndAlso
			data.QueryOduKey = oduKey AndAlso
			data.QueryIduKey = iduKey AndAlso
			splitType = CType(data.SplitType, LCType) AndAlso
			(unitClass = -1 OrElse data.UnitClass = unitClass)
		End Function
	   )
		Dim dt As LCDetailData = Nothing
		' Returns the first matching cached row, or Nothing on a miss.
		If resultData.Any Then
			dt = resultData.FirstOrDefault
		End If
		Return dt
	End Function

#End Region
       ''' <summary>
       ''' Returns True with result filled from the cache or from a fresh GetLCDetailDatas lookup.
       ''' Early False returns leave result as the caller passed it. False returns after the cache
       ''' miss leave result as a new empty LCDetailData.
       ''' </summary>
       Public Function GetLCDetailData(ByRef result As LCDetailData, ByVal oduKey As Integer, ByVal iduKey As Integer) As Boolean
           Dim ret As Boolean = False
           If Not Me.IsLC AndAlso Not Me.IsRAC Then
               Return ret
           End If
           If Me._outdoorUnits Is Nothing Then
               Return ret
           End If
           If Me._outdoorUnits.Any = False Then
               Return ret
           End If
           If Me._indoorUnits Is Nothing Then
               Return ret
           End If
           If Me._indoorUnits.Any = False Then
               Return ret
           End If
           If Me._indoorUnits.First.MasterDivision Is Nothing Then
               Return ret
           End If
           If oduKey = -1 AndAlso Me._outdoorUnits.Typical.Master Is Nothing Then
               Return ret
           End If
           ' A key of -1 means use the default: the typical outdoor unit's master key, or the
           ' first indoor unit's master key.
           oduKey = If(oduKey <> -1, oduKey, Me._outdoorUnits.Typical.Master.Key)
           iduKey = If(iduKey <> -1, iduKey, Me._indoorUnits.First.Master.Key)

           Dim datas As List(Of LCDetailData)
		' Japanese builds narrow the match by UnitClassKey; other regions pass no unit class, so
		' any class matches.
		Select Case GetBuildRegionKey()
			Case FirstRegionKeys.Japanese
				result = GetCashLCDetailsDt(Me._systemDivision.Key, _LcType, oduKey, iduKey, Me.UnitClassKey)
			Case Else
				result = GetCashLCDetailsDt(Me._systemDivision.Key, _LcType, oduKey, iduKey)
		End Select


		If result IsNot Nothing Then
			Return True
		End If
		result = New LCDetailData

		Dim splitFlg As Boolean = False

		' Only JP custom PAC systems and LC or SingleSplit products go on to the table lookup; all
		' others report False.
		If Me.IsJPCustomPAC OrElse IsInclude(Me.Product, ProductEnum.LC, ProductEnum.SingleSplit) Then
			splitFlg = True
		End If
		If splitFlg = False Then
			Return ret
		End If
		If Me._outdoorUnits.Any = False Then
			Return ret
		End If
		If Me._indoorUnits.Any = False Then
			Return ret
		End If
		If Me._indoorUnits.First.MasterDivision Is Nothing Then
			Return ret
		End If
		' Comparing an Integer with Nothing tests for 0, so an indoor key of 0 is rejected here.
		If iduKey = Nothing Then
			Return False
		End If

		datas = Nothing
		Select Case GetBuildRegionKey()
			Case FirstRegionKeys.Japanese
				datas = GetLCDetailDatas(Me._systemDivision.Key, Me._LcType, oduKey, iduKey, Me.UnitClassKey, True)
			Case Else
				datas = GetLCDetailDatas(Me._systemDivision.Key, Me._LcType, oduKey, iduKey, -1, True)
		End Select


		If datas.Any Then
			ret = True
			result = datas.FirstOrDefault
			' When several rows match and a positive LCDetailsJPKey is set, the row with that key
			' is preferred. If none carries it, the first row stays.
			If datas.Count > 1 AndAlso Me.LCDetailsJPKey > 0 Then
				Dim selects As IEnumerable(Of LCDetailData) = datas.Where(Function(lc As LCDetailData)
																			  Return lc.Key = Me.LCDetailsJPKey
																		  End Function
																		).Select(Function(lc As LCDetailData)
																					 Return lc
																				 End Function
																				 )
				If selects.Any Then
                       result = selects.First
                   End If
               End If
               If Me._lcDetailDtDic Is Nothing Then
                   Me._lcDetailDtDic = New List(Of LCDetailData)
               End If
               ' Evicts the oldest entry once the list holds more than 50. With one add per call,
               ' the list never exceeds 51 entries.
               If _lcDetailDtDic.Count > 50 Then
                   _lcDetailDtDic.RemoveAt(0)
               End If
               ' Stamps the row with the keys used for this query so GetCashLCDetailsDt can find
               ' it next time. The cached object is the same instance handed back through result.
               result.QueryOduKey = oduKey
               result.QueryIduKey = iduKey
               result.SplitType = _LcType
               _lcDetailDtDic.Add(result)

           End If

           Return ret
       End Function
       ''' <summary>
       ''' Queries the fixed LC_Details table directly, without the cache, using the system
       ''' division, LC type, the unit from GetSystemOuMaster and the first indoor unit's master. It
       ''' returns Nothing when there are no indoor units, the division key is 0, a master is
       ''' missing, or the item is not a FixedLC_Detail.
       ''' </summary>
       Public Function GetLCDetailGeneral() As FixedLC_Detail
           Dim ret As FixedLC_Detail = Nothing
           Dim sysDivKey As Integer = Me.SystemDivisionKey
           Dim masterUnit As FixedOutdoorUnit = GetSystemOuMaster()
           Dim fixedFirstIndoorUnit As FixedIndoorUnit = Nothing
           If Me._indoorUnits.Any Then
               fixedFirstIndoorUnit = Me._indoorUnits.First().Master
           Else
               Return ret
           End If

           If sysDivKey <> Nothing AndAlso masterUnit IsNot Nothing AndAlso fixedFirstIndoorUnit IsNot Nothing Then
               ret = TryCast(FixedDatas.LC_Details.GetItem(sysDivKey, _LcType, masterUnit.Key, fixedFirstIndoorUnit.Key), FixedLC_Detail)
           End If
           Return ret

       End Function

       ''' <summary>
       ''' Non-LC systems give 0 and LC systems default to 3. The count becomes 4 when the master
       ''' outdoor unit's key minus 10000000 is in the list; for example, key 10000148 gives 148,
       ''' which is listed, so the result is 4.
       ''' </summary>
       Public Function GetLCOutdoorUnitControlWireCount() As Integer
           Dim ret As Integer = 0
           If Me.IsLC = False Then
               Return ret
           End If
           ret = 3
           Dim dciUnitNames As New List(Of Integer)
           dciUnitNames.AddRange(New Integer() {148, 149, 150, 157, 158, 159})
           If dciUnitNames.Any = False Then
               Return ret
           End If
           Dim masterUnit As FixedOutdoorUnit = GetSystemOuMaster()
           If masterUnit IsNot Nothing Then
               If dciUnitNames.Contains(masterUnit.Key - 10000000) Then
                   ret = 4
               End If
           End If
           Return ret
       End Function

	''' <summary>
	''' フォントサイズ
	''' </summary>
	Public Function GetUpDownFontHeight(ByVal pt As Single, ByVal up As Boolean) As Single
		' Steps through the size ladder 6, 8, 9, 10, 11, 12, 14, 16, 18, 20, 22, 24, 26, 28, 36,
		' 48, 72. A value falls into the first bucket it does not exceed, so 9.5 goes up to 11 or
		' down to 9. At 6 or below, stepping down keeps pt. Above 72, stepping up keeps pt and
		' stepping down gives 72, and 72 steps up to 72.
		Dim updown As Single = pt

		Select Case pt
			Case Is <= 6
				updown = If(up, 8, pt)
			Case Is <= 8
				updown = If(up, 9, 6)
			Case Is <= 9
				updown = If(up, 10, 8)
			Case Is <= 10
				updown = If(up, 11, 9)
			Case Is <= 11
				updown = If(up, 12, 10)
			Case Is <= 12
				updown = If(up, 14, 11)
			Case Is <= 14
				updown = If(up, 16, 12)
			Case Is <= 16
				updown = If(up, 18, 14)
			Case Is <= 18
				updown = If(up, 20, 16)
			Case Is <= 20
				updown = If(up, 22, 18)
			Case Is <= 22
				updown = If(up, 24, 20)
			Case Is <= 24
				updown = If(up, 26, 22)
			Case Is <= 26
				updown = If(up, 28, 24)
			Case Is <= 28
				updown = If(up, 36, 26)
			Case Is <= 36
				updown = If(up, 48, 28)
			Case Is <= 48
				updown = If(up, 72, 36)
			Case Is <= 72
				updown = If(up, 72, 48)
			Case Else
				updown = If(up, pt, 72)
		End Select

		Return updown
	End Function

	''' <summary>
	''' True when value equals any of the candidates.
	''' </summary>
	Private Function IsInclude(ByVal value As ProductEnum, ByVal ParamArray candidates() As ProductEnum) As Boolean
		Return candidates.Contains(value)
	End Function

	''' <summary>
	''' トータル馬力の取得、または冷房・暖房能力の取得
	''' </summary>
	''' <param name="kind"></param>
	Public Function GetTotalOutDoorUnitCapacity(ByVal kind As GetCapacityKinds) As Double
		' With no set outdoor unit, the requested figure is summed over every outdoor unit.
		' Otherwise the set unit's figure is used alone, picking the 50 Hz or 60 Hz column from
		' the document cycle. The result is 0 when there are no outdoor units.
		Dim ret As Double = 0
		If Me.OutdoorUnits.Count > 0 Then
               If Me.SetOutdoorUnit Is Nothing Then
                   For Each outUnit As OutdoorUnit In Me.OutdoorUnits
                       Select Case kind
                           Case GetCapacityKinds.冷房kW
                               ret += CDbl(outUnit.GetCapacity(CoolHeatKeys.冷房))
                           Case GetCapacityKinds.暖房Kw
                               ret += CDbl(outUnit.GetCapacity(CoolHeatKeys.暖房))
                           Case GetCapacityKinds.相当馬力
                               ret += outUnit.Master.HorsePower
                           Case GetCapacityKinds.能力ランク
                               ret += outUnit.Master.UnitSize
                       End Select
                   Next
               Else
                   Select Case kind
                       Case GetCapacityKinds.冷房kW
                           If Me.OwnerCollection.Document.Properties.Cycle = CycleKeys.Hz50 Then
                               ret = CDbl(Me.SetOutdoorUnit.Cool50Hz)
                           Else
                               ret = CDbl(Me.SetOutdoorUnit.Cool60Hz)
                           End If
                       Case GetCapacityKinds.暖房Kw
                           If Me.OwnerCollection.Document.Properties.Cycle = CycleKeys.Hz50 Then
                               ret = CDbl(Me.SetOutdoorUnit.Hot50Hz)
                           Else
                               ret = CDbl(Me.SetOutdoorUnit.Hot60Hz)
                           End If
                       Case GetCapacityKinds.相当馬力
                           ret = Me.SetOutdoorUnit.HorsePower
                       Case GetCapacityKinds.能力ランク
                           ret = Me.SetOutdoorUnit.UnitSize
                   End Select
               End If
           End If
		Return ret
	End Function
	''' <summary> 
	''' トータル馬力の取得、または冷房・暖房能力の取得 
	''' </summary> 
	''' <param name="kind"></param> 
	Public Function GetTotalInDoorUnitCapacity(ByVal kind As GetCapacityKinds) As Double
		' Sums the requested figure over the units from GetIndoorUnits; for the horsepower kind
		' this adds each master's CapacityCode. The result is 0 when the list is empty.
		Dim ret As Double = 0
		If Me.IndoorUnits.GetIndoorUnits().Count > 0 Then
			For Each IndUnit As IndoorUnit In Me.IndoorUnits.GetIndoorUnits()
				Select Case kind
					Case GetCapacityKinds.冷房kW
                           ret += CDbl(IndUnit.GetCapacity(CoolHeatKeys.冷房))
					Case GetCapacityKinds.暖房Kw
                           ret += CDbl(IndUnit.GetCapacity(CoolHeatKeys.暖房))
					Case GetCapacityKinds.相当馬力
						ret += CDbl(IndUnit.Master.CapacityCode)
					Case GetCapacityKinds.能力ランク
						ret += IndUnit.Master.CapacityRank
				End Select
			Next
		End If
		Return ret
	End Function
       ''' <summary>
       ''' Returns the charge of the first qualifying row, taken in Order, whose capacity threshold
       ''' reaches the indoor total. It returns 0 when no row qualifies or there are no indoor
       ''' units. For example, with 3 units and sorted rows of ranks 10 and 20 under CoolKW, a total
       ''' rank of 15 picks the second row.
       ''' </summary>
       Private Function IndoorUnitsAddRfrigerant(ByVal pattern As AddChargePatternKeys) As Decimal
           Dim ret As Decimal = 0D
           If Me._indoorUnits Is Nothing = False AndAlso Me._indoorUnits.Any Then
               Dim unitCount As Integer = Me._indoorUnits.Count
               Dim query As IEnumerable(Of FixedIndoorUnitsAddRef)
               Dim querySort As IOrderedEnumerable(Of FixedIndoorUnitsAddRef)
               ' Only rows whose unit range holds this indoor unit count are used, walked in their Order.
               query = FixedDatas.IndoorUnitsAddRefs.Values.Where(Function(item As FixedIndoorUnitsAddRef)
                                                                      Return item.MinUnits <= unitCount AndAlso unitCount <= item.MaxUnits
                                                                  End Function)
               querySort = query.OrderBy(Function(item As FixedIndoorUnitsAddRef)
                                             Return item.Order
                                         End Function)
               If querySort Is Nothing = False AndAlso querySort.Any Then
                   Dim factor As PipingFactors = Me.PipingFactor
                   If pattern = AddChargePatternKeys.SideblowR32VRF Then
                       '冷媒部選択がHPに固定
                       factor = PipingFactors.HP
                   End If
                   ' The CoolKW factor compares against summed capacity ranks; every other factor
                   ' compares against summed capacity codes.
                   If factor = PipingFactors.CoolKW Then
                       '能力ランク
                       Dim capacity As Double = Me.GetTotalInDoorUnitCapacity(GetCapacityKinds.能力ランク)
                       For Each item As FixedIndoorUnitsAddRef In querySort
                           If item.TotalCapacityRank >= capacity Then
                               Return item.AddChargeRefrigerant
                           End If
                       Next
                   Else
                       '相当馬力
                       Dim capacity As Double = Me.GetTotalInDoorUnitCapacity(GetCapacityKinds.相当馬力)
                       For Each item As FixedIndoorUnitsAddRef In querySort
                           If CDbl(item.TotalCapacityCode) >= capacity Then
                               Return item.AddChargeRefrigerant
                           End If
                       Next
                   End If
               End If
           End If
           Return ret
       End Function
       ''' <summary>
       ''' 配管情報を取得する
       ''' </summary>
       Public Function GetUsedTubeList() As SortedList(Of Double, List(Of Tube))
           ' Each key is the tube's gas, liquid and discharge sizes added together, plus 20000 for
           ' 2-way or 30000 for 3-way tubes. The SortedList therefore orders the type groups first
           ' and then size within each group. For example, a 2-way tube of 15.88 gas and 9.52
           ' liquid keys at 20025.4.
           Dim tubeSizeList As New SortedList(Of Double, List(Of Tube))
           If Me.Tubes.Count > 0 Then
               'ガス管優先での並び替えをするため
               '管の小さい順番に作成
               For Each tubeItem As Tube In Me.Tubes
                   Dim typeDouble As Double = Convert.ToDouble(tubeItem.GetPipeSize.Gaz + tubeItem.GetPipeSize.Liquid + tubeItem.GetPipeSize.Discharge)
                   If tubeItem.Type = TubeTypes._2Way Then
                       typeDouble += 20000
                   ElseIf tubeItem.Type = TubeTypes._3Way Then
                       typeDouble += 30000
                   End If
                   ' Tubes with an equal key share one list in their original order; an empty
                   ' Tubes collection yields an empty list.
                   If Not tubeSizeList.ContainsKey(typeDouble) Then
                       tubeSizeList.Add(typeDouble, New List(Of Tube))
                   End If
                   tubeSizeList(typeDouble).Add(tubeItem)
               Next
           End If
           Return tubeSizeList
       End Function

   End Class
