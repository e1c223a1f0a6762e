' Loads fixed outdoor-unit option rows from DataSets into a keyed collection, and formats
' part-load performance values as display text. FixedOutdoorUnit_Options2 creates one
' FixedOutdoorUnit_Option2 per row through Add and has each item parse its own columns with
' ReadFieldXML. It then records which unit counts from 1 to 5 occur and sets slot 0 only when all
' five occur. Each item holds up to five key/count pairs and exposes the leading filled ones by
' position. PartLoadTemperatureData turns one FixedPartLoadTable into text per temperature and
' capacity step, and AddValue sums further tables into the same positions.
Option Explicit On

Imports System.Linq

#Region "FixedDataオプション名称"
<Serializable()> _
Public Class FixedOutdoorUnit_Option2
    Inherits DataFixedKeyObjectItemBase(Of FixedOutdoorUnit_Options2, Integer, FixedOutdoorUnit_Option2)

    Protected _category As Integer = 0
    ''' <summary>
    ''' Filled by ReadFieldXML from a comma-separated column; created empty in the constructor so
    ''' the property is not Nothing before any read.
    ''' </summary>
    Protected _outdoorKeys As List(Of Integer)
    Protected _divisionKeys As List(Of Integer)
    Protected _unitCount As Integer = 0
    Protected _capacityMin As Decimal = 0
    Protected _capacityMax As Decimal = 0
    Protected _item1Key As Integer = 0
    Protected _item1Count As Integer = 0
    Protected _item2Key As Integer = 0
    Protected _item2Count As Integer = 0
    Protected _item3Key As Integer = 0
    Protected _item3Count As Integer = 0
    Protected _item4Key As Integer = 0
    Protected _item4Count As Integer = 0
    Protected _item5Key As Integer = 0
    Protected _item5Count As Integer = 0
    ''' <summary>
    ''' Number of leading item keys greater than zero; it bounds the index accepted by ItemKey and
    ''' ItemCount.
    ''' </summary>
    Protected _setItemCount As Integer = 0

    Public ReadOnly Property Category() As Integer
        Get
            Return _category
        End Get
    End Property
    Public ReadOnly Property OutdoorKeys() As List(Of Integer)
        Get
            Return _outdoorKeys
        End Get
    End Property
    Public ReadOnly Property DivisionKeys() As List(Of Integer)
        Get
            Return _divisionKeys
        End Get
    End Property
    Public ReadOnly Property UnitCount() As Integer
        Get
            Return _unitCount
        End Get
    End Property
    Public ReadOnly Property CapacityMin() As Decimal
        Get
            Return _capacityMin
        End Get
    End Property
    Public ReadOnly Property CapacityMax() As Decimal
        Get
            Return _capacityMax
        End Get
    End Property
    Public ReadOnly Property Item1Key() As Integer
        Get
            Return _item1Key
        End Get
    End Property
    Public ReadOnly Property Item1Count() As Integer
        Get
            Return _item1Count
        End Get
    End Property
    Public ReadOnly Property Item2Key() As Integer
        Get
            Return _item2Key
        End Get
    End Property
    Public ReadOnly Property Item2Count() As Integer
        Get
            Return _item2Count
        End Get
    End Property
    Public ReadOnly Property Item3Key() As Integer
        Get
            Return _item3Key
        End Get
    End Property
    Public ReadOnly Property Item3Count() As Integer
        Get
            Return _item3Count
        End Get
    End Property
    Public ReadOnly Property Item4Key() As Integer
        Get
            Return _item4Key
        End Get
    End Property
    Public ReadOnly Property Item4Count() As Integer
        Get
            Return _item4Count
        End Get
    End Property
    Public ReadOnly Property Item5Key() As Integer
        Get
            Return _item5Key
        End Get
    End Property
    Public ReadOnly Property Item5Count() As Integer
        Get
            Return _item5Count
        End Get
    End Property
    Public ReadOnly Property SetItemCount() As Integer
        Get
            Return _setItemCount
        End Get
    End Property

    ''' <summary>
    ''' Checks all five raw key fields without regard to SetItemCount, so a key in slot 4 still
    ''' matches when slot 2 is empty, and key 0 matches whenever any slot is 0.
    ''' </summary>
    Default Public ReadOnly Property ContainsItemKey(ByVal key As Integer) As Boolean
        Get
            If _item1Key = key OrElse _item2Key = key OrElse _item3Key = key OrElse _item4Key = key OrElse _item5Key = key Then
                Return True
            End If
            Return False
        End Get
    End Property
    Public ReadOnly Property ItemKey(ByVal index As Integer) As Integer
        Get
            ' Indexes outside 0 to SetItemCount-1 return -1; since SetItemCount is at most 5, the
            ' Else branch is reached only for index 4. With keys 3, 7, 0, 9, SetItemCount is 2 and
            ' ItemKey(3) returns -1 even though the fourth key is 9.
            If index < 0 OrElse _setItemCount <= index Then
                Return -1
            ElseIf index = 0 Then
                Return _item1Key
            ElseIf index = 1 Then
                Return _item2Key
            ElseIf index = 2 Then
                Return _item3Key
            ElseIf index = 3 Then
                Return _item4Key
            Else '4
                Return _item5Key
            End If
        End Get
    End Property
    Public ReadOnly Property ItemCount(ByVal index As Integer) As Integer
        Get
            ' Same bounds rule as ItemKey, so a count is returned only for a position whose key is
            ' counted in SetItemCount.
            If index < 0 OrElse _setItemCount <= index Then
                Return -1
            ElseIf index = 0 Then
                Return _item1Count
            ElseIf index = 1 Then
                Return _item2Count
            ElseIf index = 2 Then
                Return _item3Count
            ElseIf index = 3 Then
                Return _item4Count
            Else '4
                Return _item5Count
            End If
        End Get
    End Property

    Public Sub New(ByVal ownerCollection As FixedOutdoorUnit_Options2, ByVal key As Integer)
        MyBase.New(ownerCollection, key)

        _outdoorKeys = New List(Of Integer)
        _divisionKeys = New List(Of Integer)
    End Sub

    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        _category = FixedDatas.ReadFixedDataInteger(dt, dr, "Category")
        _unitCount = FixedDatas.ReadFixedDataInteger(dt, dr, "UnitCount")
        _capacityMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityMin")
        _capacityMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityMax")

        _item1Key = FixedDatas.ReadFixedDataInteger(dt, dr, "Item1Key")
        _item1Count = FixedDatas.ReadFixedDataInteger(dt, dr, "Item1Count")
        _item2Key = FixedDatas.ReadFixedDataInteger(dt, dr, "Item2Key")
        _item2Count = FixedDatas.ReadFixedDataInteger(dt, dr, "Item2Count")
        _item3Key = FixedDatas.ReadFixedDataInteger(dt, dr, "Item3Key")
        _item3Count = FixedDatas.ReadFixedDataInteger(dt, dr, "Item3Count")
        _item4Key = FixedDatas.ReadFixedDataInteger(dt, dr, "Item4Key")
        _item4Count = FixedDatas.ReadFixedDataInteger(dt, dr, "Item4Count")
        _item5Key = FixedDatas.ReadFixedDataInteger(dt, dr, "Item5Key")
        _item5Count = FixedDatas.ReadFixedDataInteger(dt, dr, "Item5Count")

        ' Clearing first makes a second call replace the list instead of appending to it.
        _outdoorKeys.Clear()
        Dim strOutdoorKeys As String = FixedDatas.ReadFixedDataString(dt, dr, "OutdoorKeys", "")
        If strOutdoorKeys <> "" Then
            ' Entries that Integer.TryParse rejects are skipped without error, so "1, 2,x" yields
            ' 1 and 2, because surrounding whitespace is accepted by the default integer style.
            Dim strOutdoorKeyList() As String = strOutdoorKeys.Split(","c)
            For Each strOutdoorKey In strOutdoorKeyList
                Dim intOutdoorKey As Integer = 0
                If Integer.TryParse(strOutdoorKey, intOutdoorKey) Then
                    _outdoorKeys.Add(intOutdoorKey)
                End If
            Next
        End If
        _divisionKeys.Clear()
        Dim strDivisionKeys As String = FixedDatas.ReadFixedDataString(dt, dr, "DivisionKeys", "")
        If strDivisionKeys <> "" Then
            Dim strDivisionKeyList() As String = strDivisionKeys.Split(","c)
            For Each strDivisionKey In strDivisionKeyList
                Dim intDivisionKey As Integer = 0
                If Integer.TryParse(strDivisionKey, intDivisionKey) Then
                    _divisionKeys.Add(intDivisionKey)
                End If
            Next
        End If

        ' Counting stops at the first key that is not greater than zero, so keys 5, 0, 8 give a
        ' count of 1 and the later key 8 is not reachable by position.
        If _item1Key > 0 Then
            _setItemCount = 1
            If _item2Key > 0 Then
                _setItemCount = 2
                If _item3Key > 0 Then
                    _setItemCount = 3
                    If _item4Key > 0 Then
                        _setItemCount = 4
                        If _item5Key > 0 Then
                            _setItemCount = 5
                        End If
                    End If
                End If
            End If
        Else
            _setItemCount = 0
        End If

    End Sub

    Public Function CheckCombined(ByVal product As GlobalModule.ProductEnum, ByVal region As GlobalModule.SecondRegionKeys, Optional ByVal withOutHide As Boolean = False) As Boolean
        ' Delegates the whole check to FixedDatas.CheckCombined, passing this item along with the
        ' caller's arguments.
        Return FixedDatas.CheckCombined(Me, product, region, withOutHide)
    End Function

    Public Sub SetLanguageText(ByVal lang As GlobalModule.LanguageKeys)
        Dim dict = FixedDatas.Text_Dictionary
    End Sub
End Class

Public Class FixedOutdoorUnit_Options2
    Inherits DataFixedKeyCollectionBase(Of FixedOutdoorUnit_Options2, Integer, FixedOutdoorUnit_Option2)

    Private Const _tableName As String = "FixedOutdoorUnit_Options2"

    ''' <summary>
    ''' Highest unit count tracked; the flag array below is sized with it, giving indexes 0 to 5,
    ''' where 0 is the combined flag.
    ''' </summary>
    Private Const _maxOutdoorUnitCount As Integer = 5

    Private _enableOutdoorUnitFlag(_maxOutdoorUnitCount) As Boolean

    Private Const _xmlDataSetName As String = "03_Accessories"
    Private Const _xmlTableName As String = "Outdoorunit_Options2"

    ''' <summary>
    ''' The index goes straight into the array, so values outside 0 to 5 raise an
    ''' IndexOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property EnableOutdoorUnitFlag(ByVal index As Integer) As Boolean
        Get
            Return _enableOutdoorUnitFlag(index)
        End Get
    End Property

    Public Sub New(ByRef ds As DataSet)
        'OutdoorUnit台数を初期化
        For i As Integer = 0 To _maxOutdoorUnitCount
            _enableOutdoorUnitFlag(i) = False
        Next

        ' If the table is missing, no items are added and every per-count flag stays False, so the
        ' loop below leaves slot 0 False as well.
        If ds.Tables.Contains(_tableName) Then
            Dim dt As DataTable = ds.Tables(_tableName)
            Dim item As FixedOutdoorUnit_Option2
            For Each dr As DataRow In dt.Rows
                ' CInt on the Key column throws if the cell is DBNull or not numeric; rows are
                ' added in table order, and each item is filled right after it is created.
                item = Me.Add(CInt(dr("Key")))
                item.ReadFieldXML(dt, dr)
                '台数を設定
                If 1 <= item.UnitCount AndAlso item.UnitCount <= _maxOutdoorUnitCount Then _enableOutdoorUnitFlag(item.UnitCount) = True
            Next

        End If
        'オールマルチが存在してなければマルチは作らない
        _enableOutdoorUnitFlag(0) = True
        ' Slot 0 ends True only if every count from 1 to 5 was seen; with counts 1, 2, 3 and 5
        ' present but 4 absent, it ends False.
        For i As Integer = 1 To _maxOutdoorUnitCount
            _enableOutdoorUnitFlag(0) = _enableOutdoorUnitFlag(0) And _enableOutdoorUnitFlag(i)
        Next

    End Sub

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        'OutdoorUnit台数を初期化
        For i As Integer = 0 To _maxOutdoorUnitCount
            _enableOutdoorUnitFlag(i) = False
        Next

        ' The DataSet name is compared case-insensitively; only the first match is used.
        Dim ds As DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        ' Unlike the DataSet constructor, the slot 0 computation sits inside this check, so when
        ' no matching DataSet exists all flags, including slot 0, stay False.
        If ds IsNot Nothing Then
            If ds.Tables.Contains(_xmlTableName) Then
                Dim dt As DataTable = ds.Tables(_xmlTableName)
                Dim item As FixedOutdoorUnit_Option2
                ' Select() with no filter returns every row of the table.
                For Each dr In dt.Select()
                    item = Me.Add(CInt(dr("Key")))
                    item.ReadFieldXML(dt, dr)
                    '台数を設定
                    If 1 <= item.UnitCount AndAlso item.UnitCount <= _maxOutdoorUnitCount Then _enableOutdoorUnitFlag(item.UnitCount) = True
                Next

            End If
            'オールマルチが存在してなければマルチは作らない
            _enableOutdoorUnitFlag(0) = True
            For i As Integer = 1 To _maxOutdoorUnitCount
                _enableOutdoorUnitFlag(0) = _enableOutdoorUnitFlag(0) And _enableOutdoorUnitFlag(i)
            Next

        End If

    End Sub

    Public Sub ReLinkRelation()
    End Sub

    ''' <summary>
    ''' Overrides the base factory so that each new item is bound to this collection with the given
    ''' key.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedOutdoorUnit_Option2(Me, key)
    End Function
End Class
#End Region

#Region "部分負荷データテーブル取得"
Public Class PartLoadTemperatureData

    Public Enum CapacityTypes As Integer
        kW_100 = 0
        kW_90
        kW_80
        kW_70
        kW_60
        kW_50
        kW_40
        kW_30
        MAX
    End Enum

    ''' <summary>
    ''' GetText maps these values onto positions: the TC and PI ranges must each stay contiguous and
    ''' in the same descending order as the Import loop.
    ''' </summary>
    Public Enum DataTypes As Integer
        '部分負荷テーブルデータ列挙体
        '※ModelDb.mdb_FixedPartLoadTable_100のインデックスに合わせること！
        WET_BULB = 0
        DRY_BULB
        TC_kW_100       '100%
        TC_kW_090
        TC_kW_080
        TC_kW_070
        TC_kW_060
        TC_kW_050
        TC_kW_040
        TC_kW_030       '30%
        PI_kW_100
        PI_kW_090
        PI_kW_080
        PI_kW_070
        PI_kW_060
        PI_kW_050
        PI_kW_040
        PI_kW_030
        MAX
    End Enum

    Private _db As String = ""
    Private _wb As String = ""
    Private _tc As New List(Of String)
    ''' <summary>
    ''' Parallel to _tc: holds the unformatted numbers so AddValue can keep summing without
    ''' re-parsing text; _piValue does the same for _pi.
    ''' </summary>
    Private _tcValue As New List(Of Decimal)
    Private _pi As New List(Of String)
    Private _piValue As New List(Of Decimal)

    Public ReadOnly Property DB As String
        Get
            Return _db
        End Get
    End Property

    Public ReadOnly Property WB As String
        Get
            Return _wb
        End Get
    End Property

    Public ReadOnly Property TC As List(Of String)
        Get
            Return _tc
        End Get
    End Property

    Public ReadOnly Property PI As List(Of String)
        Get
            Return _pi
        End Get
    End Property

    Public Sub New(ByVal fplt As FixedPartLoadTable,
                   Optional ByVal unitSetting As UnitSetting = Nothing)

        Import(fplt, unitSetting)

    End Sub

    Private Sub Import(ByVal fplt As FixedPartLoadTable,
                   Optional ByVal unitSetting As UnitSetting = Nothing)
        '乾球温度だけは計算対象にしない
        Dim dbValue As Decimal = If(unitSetting Is Nothing,
                                    fplt.DB,
                                    unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temperature, fplt.DB, False, False))
        ' The dry-bulb and wet-bulb values are formatted once here; AddValue never changes them,
        ' so they stay those of the first table.
        _db = ConvertValueText(dbValue)
        Dim wbValue As Decimal = If(unitSetting Is Nothing,
                                    fplt.WB,
                                    unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temperature, fplt.WB, False, False))
        _wb = ConvertValueText(wbValue)

        ' One entry per step from kW_100 down to kW_030, so list position 0 is the highest
        ' capacity step and later positions are the lower ones.
        For i As Integer = CInt(Model.FixedPartLoadTable.CapKwTypes.kW_100) To CInt(Model.FixedPartLoadTable.CapKwTypes.kW_030) Step -10
            Dim tc As Decimal = If(unitSetting Is Nothing,
                                   fplt(i),
                                   unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, fplt(i)))
            _tc.Add(ConvertValueText(tc))
            _tcValue.Add(tc)
            Dim pi As Decimal = If(unitSetting Is Nothing,
                                   fplt.PI(i),
                                   unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, fplt.PI(i)))
            _pi.Add(ConvertValueText(pi))
            _piValue.Add(pi)
        Next

    End Sub

    ''' <summary>
    ''' Chooses precision by magnitude: 123.6 becomes "124" through Convert.ToInt32, 12.34 becomes
    ''' "12.3", and 3.14159 becomes "3.14". Rounding is to even, so 100.5 gives "100". A value near
    ''' a boundary may round across it, as 99.96 gives "100.0" and 9.996 gives "10.00". The decimal
    ''' separator follows the current culture.
    ''' </summary>
    Private Function ConvertValueText(ByVal value As Decimal) As String
        Dim valueText As String = ""
        If 100 <= value OrElse value <= -100 Then
            valueText = Convert.ToInt32(value).ToString()
        ElseIf 10 <= value OrElse value <= -10 Then
            value = Math.Round(value, 1)
            valueText = value.ToString("00.0")
        Else
            value = Math.Round(value, 2)
            valueText = value.ToString("0.00")
        End If

        Return valueText
    End Function

    ''' <summary>
    ''' An index outside the enum ranges, or a step past the filled list, returns an empty string
    ''' instead of throwing.
    ''' </summary>
    Public Function GetText(ByVal index As Integer) As String
        Select Case index
            Case CInt(DataTypes.WET_BULB)
                Return _wb
            Case CInt(DataTypes.DRY_BULB)
                Return _db
            ' The OBDALIA and PI ranges map onto list positions 0 to 7 in the same 100% to
            ' 30% order that Import filled.
            Case CInt(DataTypes.TC_kW_100) To CInt(DataTypes.TC_kW_030)
                Dim capKwIndex As Integer = index - CInt(DataTypes.TC_kW_100)
                If capKwIndex >= _tc.Count Then Return ""
                Return _tc(capKwIndex)
            Case CInt(DataTypes.PI_kW_100) To CInt(DataTypes.PI_kW_030)
                Dim capKwIndex As Integer = index - CInt(DataTypes.PI_kW_100)
                If capKwIndex >= _pi.Count Then Return ""
                Return _pi(capKwIndex)
        End Select

        Return ""
    End Function

    ''' <summary>
    ''' Adds another table's values onto the running totals and reformats from the sums, so rounding
    ''' is applied once to the total and not to each addend. The loop relies on Import having filled
    ''' the lists with the same step sequence, so positions line up.
    ''' </summary>
    Public Sub AddValue(ByVal fplt As FixedPartLoadTable,
                        Optional ByVal unitSetting As UnitSetting = Nothing)
        Dim index As Integer = 0
        For i As Integer = CInt(Model.FixedPartLoadTable.CapKwTypes.kW_100) To CInt(Model.FixedPartLoadTable.CapKwTypes.kW_030) Step -10
            Dim tc As Decimal = If(unitSetting Is Nothing,
                                   fplt(i),
                                   unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, fplt(i)))
            ' Summing is done in the converted unit when unitSetting is given, so every call for
            ' the same object should use the same setting as the constructor.
            _tcValue(index) += tc
            _tc(index) = ConvertValueText(_tcValue(index))
            Dim pi As Decimal = If(unitSetting Is Nothing,
                                   fplt.PI(i),
                                   unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, fplt.PI(i)))
            _piValue(index) += pi
            _pi(index) = ConvertValueText(_piValue(index))
            index += 1
        Next
    End Sub
End Class
#End Region
