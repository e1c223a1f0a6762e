' Holds one row of free-combination limits per row of the FreeCombiProperty table in the
' 01_Outdoorunit XML data set, and finds the row that applies to an outdoor unit. The collection
' constructor creates each item by key and fills it through ReadFieldXML. Within this class only
' ReadFieldXML assigns the fields, and the properties expose them read-only. GetData matches a
' unit against each row's division, unit count and inclusive HP range and returns the first match.
' It only searches for key -100 or when the caller asks for the HP check.
Option Explicit On
''' <summary>フリーコンビネーションデータ</summary>
<Serializable()> _
Public Class FixedFreeCombiProperty
    Inherits DataFixedKeyObjectItemBase(Of FixedFreeCombiProperties, Integer, FixedFreeCombiProperty)

#Region "Field"
    '管理項目
    Protected _divisionKey As Integer = 0				'ユニット区分KEY
    ''' <summary>
    ''' Compared in GetData with the number of set outdoor units in the unit being checked.
    ''' </summary>
    Protected _unitCount As Integer = 0                 'ユニット台数
    ''' <summary>
    ''' Together with _hpMax, forms an inclusive range that GetData checks against the unit's
    ''' CapacityCode.
    ''' </summary>
    Protected _hpMin As Decimal = 0D					'馬力_MIN
    Protected _hpMax As Decimal = 0D					'馬力_MAX
Protected _outdoorKey As Integer = 0				'室外機KEY
Protected _systemCheckTableKey As Integer = 0		'システムチェックテーブルキー
Protected _imageName As String = ""					'イメージ名称
''' <summary>
''' Declared Decimal, while the second and third connection counts are Integer. Each is read with
''' the reader that matches its type.
''' </summary>
Protected _maxIndoorunits As Decimal = 0			'最大接続台数
Protected _capacityRatioMin As Decimal = 0			'容量比率_MIN
''' <summary>
''' The Less15 and Over15 values are kept as separate columns and returned unchanged.
''' </summary>
Protected _capacityRatioLess15 As Decimal = 0		'容量比率_Less15
Protected _capacityRatioOver15 As Decimal = 0		'容量比率_Over15
Protected _maxIndoorunits2 As Integer = 0			'最大接続台数2
''' <summary>
''' May come from either of two column spellings, as handled in ReadFieldXML.
''' </summary>
Protected _maxCapacityRatio2 As Decimal = 0			'容量比率2
Protected _maxIndoorunits3 As Integer = 0			'最大接続台数3
Protected _maxCapacityRatio3 As Decimal = 0			'容量比率3
''' <summary>
''' Pipe lengths, refrigerant limit and rank values all default to 0 until ReadFieldXML runs.
''' </summary>
Protected _maxRealLength As Decimal = 0				'最大実際の配管長
Protected _maxEquivalentLength As Decimal = 0		'最大相当配管長
Protected _limitRefregarant As Decimal = 0			'追加冷媒量上限
Protected _capacityRank As Decimal = 0				'容量ランク値
Protected _totalRankMin As Decimal = 0				'総合ランク値_Min
Protected _totalRankLess15_1 As Decimal = 0			'総合ランク値_Less15
Protected _totalRankLess15_2 As Decimal = 0			'総合ランク値_Less15_2
Protected _totalRankOver15 As Decimal = 0			'総合ランク値_Over15
#End Region

#Region "SubNew"
''' <summary>コンストラクタ</summary>
Public Sub New(ByVal ownerCollection As FixedFreeCombiProperties, ByVal key As Integer)
' The base receives the owning collection and key, and every data field keeps its default until
' ReadFieldXML is called.
MyBase.New(ownerCollection, key)
End Sub
#End Region

#Region "Property"
''' <summary>ユニット区分KEY</summary>
Public ReadOnly Property DivisionKey() As Integer
Get
Return _divisionKey
End Get
End Property
''' <summary>ユニット台数</summary>
Public ReadOnly Property UnitCount() As Integer
Get
Return _unitCount
End Get
End Property
''' <summary>馬力_MIN</summary>
Public ReadOnly Property HpMin() As Decimal
Get
Return _hpMin
End Get
End Property
''' <summary>馬力_MAX</summary>
Public ReadOnly Property HpMax() As Decimal
Get
Return _hpMax
End Get
End Property
''' <summary>室外機KEY</summary>
Public ReadOnly Property OutdoorKey() As Integer
Get
Return _outdoorKey
End Get
End Property
''' <summary>システムチェックテーブルキー</summary>
Public ReadOnly Property SystemCheckTableKey() As Integer
Get
Return _systemCheckTableKey
End Get
End Property
''' <summary>イメージ名称</summary>
Public ReadOnly Property ImageName() As String
Get
Return _imageName
End Get
End Property
''' <summary>最大接続台数</summary>
Public ReadOnly Property MaxIndoorunits() As Decimal
Get
Return _maxIndoorunits
End Get
End Property
''' <summary>容量比率_MIN</summary>
Public ReadOnly Property CapacityRatioMin() As Decimal
Get
Return _capacityRatioMin
End Get
End Property
''' <summary>容量比率_Less15</summary>
Public ReadOnly Property CapacityRatioLess15() As Decimal
Get
Return _capacityRatioLess15
End Get
End Property
''' <summary>容量比率_Over15</summary>
Public ReadOnly Property CapacityRatioOver15() As Decimal
Get
Return _capacityRatioOver15
End Get
End Property
''' <summary>最大接続台数2</summary>
Public ReadOnly Property MaxIndoorunits2() As Integer
Get
Return _maxIndoorunits2
End Get
End Property
''' <summary>容量比率2</summary>
Public ReadOnly Property MaxCapacityRatio2() As Decimal
Get
Return _maxCapacityRatio2
End Get
End Property
''' <summary>最大接続台数3</summary>
Public ReadOnly Property MaxIndoorunits3() As Integer
Get
Return _maxIndoorunits3
End Get
End Property
''' <summary>容量比率3</summary>
Public ReadOnly Property MaxCapacityRatio3() As Decimal
Get
Return _maxCapacityRatio3
End Get
End Property
''' <summary>最大実際の配管長</summary>
Public ReadOnly Property MaxRealLength() As Decimal
Get
Return _maxRealLength
End Get
End Property
''' <summary>最大相当配管長</summary>
Public ReadOnly Property MaxEquivalentLength() As Decimal
Get
Return _maxEquivalentLength
End Get
End Property
''' <summary>追加冷媒量上限</summary>
Public ReadOnly Property LimitRefregarant() As Decimal
Get
Return _limitRefregarant
End Get
End Property
''' <summary>容量ランク値</summary>
Public ReadOnly Property CapacityRank() As Decimal
Get
Return _capacityRank
End Get
End Property
''' <summary>総合ランク値_Min</summary>
Public ReadOnly Property TotalRankMin() As Decimal
Get
Return _totalRankMin
End Get
End Property
''' <summary>総合ランク値_Less15</summary>
Public ReadOnly Property TotalRankLess15_1() As Decimal
Get
Return _totalRankLess15_1
End Get
End Property
''' <summary>総合ランク値_Less15_2</summary>
Public ReadOnly Property TotalRankLess15_2() As Decimal
Get
Return _totalRankLess15_2
End Get
End Property
''' <summary>総合ランク値_Over15</summary>
Public ReadOnly Property TotalRankOver15() As Decimal
Get
Return _totalRankOver15
End Get
End Property
#End Region

#Region "XMLデータの読み込み"
''' <summary>フィールド情報取り出し(XML)</summary>
Public Overloads Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
' Each column is read by name from the same row, with the table passed alongside.
' MaxCapacityRatio2 is the only value with a second column to fall back on.
_divisionKey = FixedDatas.ReadFixedDataInteger(dt, dr, "DivisionKey", 0)
_unitCount = FixedDatas.ReadFixedDataInteger(dt, dr, "UnitCount", 0)
_hpMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "HpMin", 0D)
_hpMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "HpMax", 0D)
_outdoorKey = FixedDatas.ReadFixedDataInteger(dt, dr, "OutdoorKey", 0)
_systemCheckTableKey = FixedDatas.ReadFixedDataInteger(dt, dr, "SystemCheckTableKey", 0)
_imageName = FixedDatas.ReadFixedDataString(dt, dr, "ImageName", "")
_maxIndoorunits = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxIndoorunits", 0D)
_capacityRatioMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityRatioMin", 0D)
_capacityRatioLess15 = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityRatioLess15", 0D)
_capacityRatioOver15 = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityRatioOver15", 0D)
_maxIndoorunits2 = FixedDatas.ReadFixedDataInteger(dt, dr, "MaxIndoorunits2", 0)
_maxCapacityRatio2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxCapacityRatio2", 0D)

        ' 濁点抜け登録
        If _maxCapacityRatio2 = 0D Then
            ' Runs whenever the first column yields 0, whether the column is absent or really
            ' holds 0. For example, MaxCapacityRatio2 = 0 with MaxCapasityRatio2 = 1.3 ends as
            ' 1.3, and both 0 ends as 0.
            _maxCapacityRatio2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxCapasityRatio2", 0D)
        End If

        _maxIndoorunits3 = FixedDatas.ReadFixedDataInteger(dt, dr, "MaxIndoorunits3", 0)
_maxCapacityRatio3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxCapacityRatio3", 0D)
_maxRealLength = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxRealLength", 0D)
_maxEquivalentLength = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxEquivalentLength", 0D)
_limitRefregarant = FixedDatas.ReadFixedDataDecimal(dt, dr, "LimitRefregarant", 0D)
_capacityRank = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityRank", 0D)
_totalRankMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "TotalRankMin", 0D)
_totalRankLess15_1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "TotalRankLess15_1", 0D)
_totalRankLess15_2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "TotalRankLess15_2", 0D)
_totalRankOver15 = FixedDatas.ReadFixedDataDecimal(dt, dr, "TotalRankOver15", 0D)
End Sub
#End Region

End Class

''' <summary>フリーコンビネーションが存在しうる組み合わせの基底クラス</summary>
Public Class FixedFreeCombiProperties
    Inherits DataFixedKeyCollectionBase(Of FixedFreeCombiProperties, Integer, FixedFreeCombiProperty)

#Region "元となるXMLタグの設定"
    ''' <summary>
    ''' Differs in case from the preset collection's constant, but both sides are upper-cased before
    ''' comparing, so the two collections read the same data set.
    ''' </summary>
    Private Const _xmlDataSetName As String = "01_Outdoorunit"
    Private Const _xmlTableName As String = "FreeCombiProperty"
#End Region

#Region "Sub New"
''' <summary>コンストラクタ</summary>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' データセットの中から必要なデータセットのみを引き出し、項目を設定する
        Dim xmlIndexDataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper)
        ' If the data set or table is missing, the collection stays empty and GetData returns
        ' Nothing for every unit.
        If xmlIndexDataSet IsNot Nothing AndAlso xmlIndexDataSet.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = xmlIndexDataSet.Tables(_xmlTableName)
            For Each dr As Object In dt.Rows
                ' Keyed by the row's Key column, which must convert to Integer or the conversion
                ' throws.
                Dim item As FixedFreeCombiProperty = Add(CType(dr("Key"), Integer))
                item.ReadFieldXML(dt, CType(dr, DataRow))
            Next
        End If
    End Sub
#End Region

#Region "Overrides"
''' <summary>アイテムの新しいインスタンスを作成</summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        ' Called with each key to create the item, with this collection as its owner.
        Return New FixedFreeCombiProperty(Me, key)
    End Function
#End Region

#Region "Function"
''' <summary>データを取得(型式が変わらない場合のみ)</summary>
    Public Function GetData(ByVal ou As FixedOutdoorUnit, Optional ByVal isChkHP As Boolean = False) As FixedFreeCombiProperty
        Dim item As FixedFreeCombiProperty = Nothing
        ' ou must not be Nothing, because its Key is read first. For any other key with isChkHP
        ' False, the method returns Nothing without searching.
        If ou.Key = -100 OrElse isChkHP Then
            ' A row matches when its division equals ou.DivisionKey, its UnitCount equals the
            ' count of ou.SetOutdoorUnits, and HpMin <= CapacityCode <= HpMax. For example, a
            ' division-3 unit with 2 set units and CapacityCode 24 matches a row with division 3,
            ' UnitCount 2 and range 20–30, but not one with range 20–22.
            Dim q = From FixedFreeCombiProperty In Me
                        Where FixedFreeCombiProperty.DivisionKey = ou.DivisionKey AndAlso
                                                         FixedFreeCombiProperty.UnitCount = ou.SetOutdoorUnits.Count AndAlso
                                                         FixedFreeCombiProperty.HpMin <= ou.CapacityCode AndAlso
                                                         FixedFreeCombiProperty.HpMax >= ou.CapacityCode

            ' With overlapping ranges such as 20–30 and 30–40 and a CapacityCode of 30, the first
            ' row the collection enumerates wins. Any and then First enumerate the query twice.
            If q.Any Then
                item = q.First
            End If
        End If
        ' Nothing when the guard fails or no row matches.
        Return item
    End Function
#End Region

End Class
