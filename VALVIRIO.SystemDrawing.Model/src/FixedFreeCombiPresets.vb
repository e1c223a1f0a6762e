' Loads preset outdoor-unit combinations from the FreeCombiPreset table of the 01_OutdoorUnit XML
' data set. Each preset is added to FixedDatas.OutdoorUnits as a new unit built from the outdoor
' units its HP values select. The collection constructor creates one preset per row and fills it
' through ReadFieldXML. It then records which unit types each division offers and calls GetOuList
' to turn the preset's per-slot HP values into single outdoor units for SetFactor. GetOuList and
' the registration read FixedDatas.OutdoorUnits and FixedDatas.SystemDivisions, so both must be
' loaded before this collection is built. GetUnitTypes later answers from the per-division type
' lists gathered during construction.
Option Explicit On
''' <summary>型式データ</summary>
<Serializable()> _
Public Class FixedFreeCombiPreset
	Inherits DataFixedKeyObjectItemBase(Of FixedFreeCombiPresets, Integer, FixedFreeCombiPreset)

#Region "Field"
	'管理項目(Unit)
	Protected _divisionKey As Integer = 0				'ユニット区分KEY
	''' <summary>
	''' Set by casting the integer column directly, so a value with no matching UnitTypeKeys member
	''' is kept as that bare number.
	''' </summary>
	Protected _typeEnum As UnitTypeKeys = UnitTypeKeys.None	'型式区分
	''' <summary>
	''' Passed as the last argument of SetFactor when the preset is registered as an outdoor unit.
	''' </summary>
	Protected _order As Integer = 0
	'セット
	Protected _totalHP As Decimal = 0D					'総HP
	''' <summary>
	''' Per-slot capacities. A value of 0 marks an empty slot that GetOuList skips.
	''' </summary>
	Protected _hp1 As Decimal = 0D						'HP1
	Protected _hp2 As Decimal = 0D						'HP2
	Protected _hp3 As Decimal = 0D						'HP3
	Protected _hp4 As Decimal = 0D						'HP4
	Protected _hp5 As Decimal = 0D						'HP5
	Protected _modenName As String = ""					'型式
	Protected _hideFlag As Boolean = False				'非表示
	''' <summary>
	''' Filled by ReadFieldXML with HP1..HP5 under keys IU1..IU5. SortedList keeps them in UnitIndex
	''' order, which fixes the order in which GetOuList visits the slots.
	''' </summary>
	Protected _hpList As New SortedList(Of GlobalModule.UnitIndex, Decimal)
#End Region

#Region "Function"
	Public Overrides Function ToString() As String
		Return _modenName
	End Function
#End Region

#Region "Property"
	''' <summary>ユニット区分KEY</summary>
	Public ReadOnly Property DivisionKey() As Integer
		Get
			Return _divisionKey
		End Get
	End Property
	''' <summary>型式区分</summary>
	Public ReadOnly Property TypeEnum() As UnitTypeKeys
		Get
			Return _typeEnum
		End Get
	End Property
	Public ReadOnly Property Order() As Integer
		Get
			Return _order
		End Get
	End Property
	''' <summary>総HP</summary>
	Public ReadOnly Property TotalHP() As Decimal
		Get
			Return _totalHP
		End Get
       End Property
       ''' <summary>HP1</summary>
       Public ReadOnly Property HP1() As Decimal
           Get
               Return _hp1
           End Get
       End Property
       ''' <summary>HP2</summary>
       Public ReadOnly Property HP2() As Decimal
           Get
               Return _hp2
           End Get
       End Property
       ''' <summary>HP3</summary>
       Public ReadOnly Property HP3() As Decimal
           Get
               Return _hp3
           End Get
       End Property
       ''' <summary>HP4</summary>
       Public ReadOnly Property HP4() As Decimal
           Get
               Return _hp4
           End Get
       End Property
       ''' <summary>HP5</summary>
       Public ReadOnly Property HP5() As Decimal
           Get
               Return _hp5
           End Get
       End Property
	''' <summary>
	''' Returns the field itself, not a copy, so a caller that changes it also changes what
	''' GetOuList sees.
	''' </summary>
	Public ReadOnly Property HPList() As SortedList(Of GlobalModule.UnitIndex, Decimal)
		Get
			Return _hpList
		End Get
	End Property
	''' <summary>型式</summary>
	Public ReadOnly Property ModelName() As String
		Get
			Return _modenName
		End Get
	End Property
	''' <summary>非表示</summary>
	Public ReadOnly Property HideFlag() As Boolean
		Get
			Return _hideFlag
		End Get
	End Property
#End Region

#Region "SubNew"
	''' <summary>コンストラクタ</summary>
	Public Sub New(ByVal ownerCollection As FixedFreeCombiPresets, ByVal key As Integer)
		MyBase.New(ownerCollection, key)
	End Sub
#End Region

#Region "XMLデータの読み込み"
	''' <summary>フィールド情報取り出し(XML)</summary>
	Public Overridable Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
		Dim typeValue As Integer = 0

		_divisionKey = FixedDatas.ReadFixedDataInteger(dt, dr, "DivisionKey", 0)
		typeValue = FixedDatas.ReadFixedDataInteger(dt, dr, "TypeEnum", 0)
		_typeEnum = CType(typeValue, UnitTypeKeys)
		_order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
		'セット
		_totalHP = FixedDatas.ReadFixedDataDecimal(dt, dr, "TotalHP", 0D)
		_hp1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "HP1", 0D)
		_hp2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "HP2", 0D)
		_hp3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "HP3", 0D)
		_hp4 = FixedDatas.ReadFixedDataDecimal(dt, dr, "HP4", 0D)
		_hp5 = FixedDatas.ReadFixedDataDecimal(dt, dr, "HP5", 0D)
		_modenName = FixedDatas.ReadFixedDataString(dt, dr, "ModelName", "")
		_hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)

		' SortedList.Add throws if the key is already present, so ReadFieldXML may run only once
		' per instance. The collection constructor calls it exactly once, right after Add.
		_hpList.Add(GlobalModule.UnitIndex.IU1, _hp1)
		_hpList.Add(GlobalModule.UnitIndex.IU2, _hp2)
		_hpList.Add(GlobalModule.UnitIndex.IU3, _hp3)
		_hpList.Add(GlobalModule.UnitIndex.IU4, _hp4)
		_hpList.Add(GlobalModule.UnitIndex.IU5, _hp5)
	End Sub

	''' <summary>
	''' Maps each nonzero slot to the first outdoor unit that is visible, is not a set unit, is in
	''' the same division and has a CapacityCode equal to the slot's HP. For example, with HP1=10,
	''' HP2=8 and the rest 0, the result has at most IU1 and IU2 entries.
	''' </summary>
	Public Function GetOuList() As SortedDictionary(Of GlobalModule.UnitIndex, FixedOutdoorUnit)
		Dim dic As New SortedDictionary(Of GlobalModule.UnitIndex, FixedOutdoorUnit)
		For Each item In Me._hpList
			If item.Value <> 0 Then
				Dim q = From ou As FixedOutdoorUnit In FixedDatas.OutdoorUnits
						Where Not ou.HideFlag AndAlso
						ou.DivisionKey = Me._divisionKey AndAlso
						Not ou.SetFlag AndAlso
						ou.CapacityCode = item.Value
				' A slot with no matching unit is skipped without error, so the result can have
				' fewer entries than there are nonzero slots.
				If q.Any Then
					dic.Add(item.Key, q.FirstOrDefault)
				End If
			End If
		Next
		Return dic
	End Function
#End Region

End Class

''' <summary>型式一覧</summary>
   Public Class FixedFreeCombiPresets
       Inherits DataFixedKeyCollectionBase(Of FixedFreeCombiPresets, Integer, FixedFreeCombiPreset)

#Region "元となるXMLタグの設定"
       ''' <summary>
       ''' Compared case-insensitively, so it finds the same data set that FixedFreeCombiProperties
       ''' looks up as 01_Outdoorunit.
       ''' </summary>
       Private Const _xmlDataSetName As String = "01_OutdoorUnit"
       Private Const _xmlTableName As String = "FreeCombiPreset"
#End Region

#Region "Field"
	''' <summary>
	''' Maps a division key to the distinct unit types of its visible presets. It is filled only in
	''' the constructor.
	''' </summary>
	Private _unitTypes As SortedDictionary(Of Integer, List(Of UnitTypeKeys)) = Nothing
#End Region

#Region "Sub New"
	''' <summary>コンストラクタ</summary>
	Public Sub New(ByVal xmlDataSets As List(Of DataSet))
		' データセットの中から必要なデータセットのみを引き出し、項目を設定する
		_unitTypes = New SortedDictionary(Of Integer, List(Of UnitTypeKeys))
		Dim xmlIndexDataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper)
		' If the data set or table is missing, the collection stays empty and no outdoor units are
		' registered.
		If xmlIndexDataSet IsNot Nothing AndAlso xmlIndexDataSet.Tables.Contains(_xmlTableName) Then
			Dim dt As DataTable = xmlIndexDataSet.Tables(_xmlTableName)
			For Each dr As Object In dt.Rows
				' The Key column must convert to Integer, or the conversion throws here.
				Dim item As FixedFreeCombiPreset = Add(CType(dr("Key"), Integer))
				item.ReadFieldXML(dt, CType(dr, DataRow))

				' Hidden presets add no unit type, but they still reach the outdoor-unit
				' registration below.
				If Not item.HideFlag Then
					If Not _unitTypes.ContainsKey(item.DivisionKey) Then
						_unitTypes.Add(item.DivisionKey, New List(Of UnitTypeKeys))
					End If
					If Not _unitTypes(item.DivisionKey).Contains(item.TypeEnum) Then
						_unitTypes(item.DivisionKey).Add(item.TypeEnum)
					End If
				End If

				' Skipped when the division is unknown or an outdoor unit already uses this
				' preset's key, so the first holder of a key keeps it.
				If FixedDatas.SystemDivisions.Contains(item.DivisionKey) AndAlso Not FixedDatas.OutdoorUnits.Contains(item.Key) Then
					Dim SystemDivision As FixedSystemDivision = FixedDatas.SystemDivisions(item.DivisionKey)
                       ' GetOuList runs at this moment, so it only sees units already in
                       ' FixedDatas.OutdoorUnits, including any added by earlier rows.
                       FixedDatas.OutdoorUnits.Add(item.Key).SetFactor(item.ModelName, item.GetOuList(), SystemDivision, False, False, item.TypeEnum, item.Order)
                   End If
               Next
		End If
	End Sub
#End Region

#Region "Overrides"
	''' <summary>アイテムの新しいインスタンスを作成</summary>
	Protected Overrides Function CreateItem(ByVal key As Integer) As Object
		Return New FixedFreeCombiPreset(Me, key)
	End Function
#End Region

#Region "Function"
	''' <summary>
	''' For a known division, returns the stored list itself after sorting it in place, so callers
	''' share it. An unknown division gets a new empty list. For example, stored types C, A come
	''' back as A, C in enum order.
	''' </summary>
	Public Function GetUnitTypes(ByVal divisionKey As Integer) As List(Of UnitTypeKeys)
		Dim unitType As New List(Of UnitTypeKeys)
		If _unitTypes.ContainsKey(divisionKey) Then
			unitType = _unitTypes(divisionKey)
		End If
		unitType.Sort()
		Return unitType
	End Function
#End Region

   End Class
