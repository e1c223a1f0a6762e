' Holds per-indoor-unit operating limits for FlexAir checks. Each row of the system-check XML
' table becomes one range item with five numbered range groups, each holding temperature bounds, a
' maximum diversity and indoor-unit connection limits. While reading its row, an item also parses
' the outdoor unit keys it applies to and derives its data type from the outdoor blowing type.
' Callers look up an item for an indoor unit through the collection's GetItem overloads, then ask
' it for limits by a range index from 1 to 5, where 0 means outside every range.
Imports System.Data

''' <summary>
''' フレックスエアコン範囲定数クラス
''' </summary>
<Serializable()> _
Public Class FixedFlexAirConditionRange
    Inherits DataFixedKeyObjectItemBase(Of FixedFlexAirConditionRanges, Integer, FixedFlexAirConditionRange)

    ''' <summary>Indoorunitキー</summary>
    Protected _indoorunitKey As Integer = 0
    ''' <summary>Outdoor送風タイプ</summary>
    Protected _blowingType As OutdoorBlowingType = OutdoorBlowingType.Non
    ''' <summary>適用Outdoorキーリスト</summary>
    Protected _outdoorKeys As List(Of Integer)
    ''' <summary>データタイプ</summary>
    Protected _dataType As ConditionDataType = ConditionDataType.Non

    ''' <summary>
    ''' Range1 to Range5 each form one group read from the columns of the same name. The bounds and
    ''' diversity have getters, but the connection limits have none and are reached only through
    ''' GetMaxConnectIU.
    ''' </summary>
    Protected _range1Table1ODB As Decimal = 0.0
    Protected _range1Table1IDB As Decimal = 0.0
    Protected _range1Table2ODB As Decimal = 0.0
    Protected _range1Table2IWB As Decimal = 0.0
    Protected _range1MaxDiversity As Decimal = 0.0
    Protected _range1MaxConnectIU As Integer = 0
    Protected _range1MaxConnectIULow As Integer = 0

    Protected _range2Table1ODB As Decimal = 0.0
    Protected _range2Table1IDB As Decimal = 0.0
    Protected _range2Table2ODB As Decimal = 0.0
    Protected _range2Table2IWB As Decimal = 0.0
    Protected _range2MaxDiversity As Decimal = 0.0
    Protected _range2MaxConnectIU As Integer = 0
    Protected _range2MaxConnectIULow As Integer = 0

    Protected _range3Table1ODB As Decimal = 0.0
    Protected _range3Table1IDB As Decimal = 0.0
    Protected _range3Table2ODB As Decimal = 0.0
    Protected _range3Table2IWB As Decimal = 0.0
    Protected _range3MaxDiversity As Decimal = 0.0
    Protected _range3MaxConnectIU As Integer = 0
    Protected _range3MaxConnectIULow As Integer = 0

    Protected _range4Table1ODB As Decimal = 0.0
    Protected _range4Table1IDB As Decimal = 0.0
    Protected _range4Table2ODB As Decimal = 0.0
    Protected _range4Table2IWB As Decimal = 0.0
    Protected _range4MaxDiversity As Decimal = 0.0
    Protected _range4MaxConnectIU As Integer = 0
    Protected _range4MaxConnectIULow As Integer = 0

    Protected _range5Table1ODB As Decimal = 0.0
    Protected _range5Table1IDB As Decimal = 0.0
    Protected _range5Table2ODB As Decimal = 0.0
    Protected _range5Table2IWB As Decimal = 0.0
    Protected _range5MaxDiversity As Decimal = 0.0
    Protected _range5MaxConnectIU As Integer = 0
    Protected _range5MaxConnectIULow As Integer = 0

    Public ReadOnly Property IndoorunitKey As Integer
        Get
            Return _indoorunitKey
        End Get
    End Property
    Public ReadOnly Property BlowingType As OutdoorBlowingType
        Get
            Return _blowingType
        End Get
    End Property
    ''' <summary>
    ''' The getter hands out the field's own list, so a caller that changes it changes what GetItem
    ''' matches against.
    ''' </summary>
    Public ReadOnly Property OutdoorKeys As List(Of Integer)
        Get
            Return _outdoorKeys
        End Get
    End Property
    ''' <summary>
    ''' Set only inside ReadFieldXML from the blowing type, never read from a column.
    ''' </summary>
    Public ReadOnly Property DataType As ConditionDataType
        Get
            Return _dataType
        End Get
    End Property

    Public ReadOnly Property Range1Table1ODB As Decimal
        Get
            Return _range1Table1ODB
        End Get
    End Property
    Public ReadOnly Property Range1Table1IDB As Decimal
        Get
            Return _range1Table1IDB
        End Get
    End Property
    Public ReadOnly Property Range1Table2ODB As Decimal
        Get
            Return _range1Table2ODB
        End Get
    End Property
    Public ReadOnly Property Range1Table2IWB As Decimal
        Get
            Return _range1Table2IWB
        End Get
    End Property
    Public ReadOnly Property Range1MaxDiversity As Decimal
        Get
            Return _range1MaxDiversity
        End Get
    End Property

    Public ReadOnly Property Range2Table1ODB As Decimal
        Get
            Return _range2Table1ODB
        End Get
    End Property
    Public ReadOnly Property Range2Table1IDB As Decimal
        Get
            Return _range2Table1IDB
        End Get
    End Property
    Public ReadOnly Property Range2Table2ODB As Decimal
        Get
            Return _range2Table2ODB
        End Get
    End Property
    Public ReadOnly Property Range2Table2IWB As Decimal
        Get
            Return _range2Table2IWB
        End Get
    End Property
    Public ReadOnly Property Range2MaxDiversity As Decimal
        Get
            Return _range2MaxDiversity
        End Get
    End Property

    Public ReadOnly Property Range3Table1ODB As Decimal
        Get
            Return _range3Table1ODB
        End Get
    End Property
    Public ReadOnly Property Range3Table1IDB As Decimal
        Get
            Return _range3Table1IDB
        End Get
    End Property
    Public ReadOnly Property Range3Table2ODB As Decimal
        Get
            Return _range3Table2ODB
        End Get
    End Property
    Public ReadOnly Property Range3Table2IWB As Decimal
        Get
            Return _range3Table2IWB
        End Get
    End Property
    Public ReadOnly Property Range3MaxDiversity As Decimal
        Get
            Return _range3MaxDiversity
        End Get
    End Property

    Public ReadOnly Property Range4Table1ODB As Decimal
        Get
            Return _range4Table1ODB
        End Get
    End Property
    Public ReadOnly Property Range4Table1IDB As Decimal
        Get
            Return _range4Table1IDB
        End Get
    End Property
    Public ReadOnly Property Range4Table2ODB As Decimal
        Get
            Return _range4Table2ODB
        End Get
    End Property
    Public ReadOnly Property Range4Table2IWB As Decimal
        Get
            Return _range4Table2IWB
        End Get
    End Property
    Public ReadOnly Property Range4MaxDiversity As Decimal
        Get
            Return _range4MaxDiversity
        End Get
    End Property

    Public ReadOnly Property Range5Table1ODB As Decimal
        Get
            Return _range5Table1ODB
        End Get
    End Property
    Public ReadOnly Property Range5Table1IDB As Decimal
        Get
            Return _range5Table1IDB
        End Get
    End Property
    Public ReadOnly Property Range5Table2ODB As Decimal
        Get
            Return _range5Table2ODB
        End Get
    End Property
    Public ReadOnly Property Range5Table2IWB As Decimal
        Get
            Return _range5Table2IWB
        End Get
    End Property
    Public ReadOnly Property Range5MaxDiversity As Decimal
        Get
            Return _range5MaxDiversity
        End Get
    End Property

    ''' <summary>Outdoor送風タイプ</summary>
    Public Enum OutdoorBlowingType
        ''' <summary>なし</summary>
        Non
        ''' <summary>Topブロー型</summary>
        Top
        ''' <summary>Sideブロー型</summary>
        Side
        ''' <summary>シリーズ型2型</summary>
        Series2
        ''' <summary>シリーズU型</summary>
        SeriesU
    End Enum
    ''' <summary>データタイプ</summary>
    Public Enum ConditionDataType
        ''' <summary>なし</summary>
        Non
        ''' <summary>能力チェック</summary>
        Capacity
        ''' <summary>温度チェック</summary>
        TempCheck
        ''' <summary>接続台数チェック</summary>
        ConnectIU
    End Enum

    Sub New(ByVal ownerCollection As FixedFlexAirConditionRanges, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
        ' The list is created here rather than in ReadFieldXML, so it exists and is empty even for
        ' an item never filled from a row.
        _outdoorKeys = New List(Of System.Int32)
    End Sub

    Public Sub ReadFieldXML(ByRef dt As System.Data.DataTable, ByVal dr As System.Data.DataRow)
        _indoorunitKey = FixedDatas.ReadFixedDataInteger(dt, dr, "IndoorunitKey", 0)
        ' The stored integer maps by position onto the enum, 0 for Non through 4 for SeriesU. A
        ' number outside that range is kept as an undefined enum value and later matches no case
        ' in the data-type Select.
        _blowingType = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "BlowingType", 0), OutdoorBlowingType)
        ' Cleared first so that reading a row again replaces the keys instead of appending to
        ' them.
        _outdoorKeys.Clear()
        Dim ouKeys As String = FixedDatas.ReadFixedDataString(dt, dr, "OutdoorKeys", "")
        If ouKeys <> "" Then
            ' Keys are split on commas and parsed one by one, and entries that are not integers
            ' are dropped. "12, x,15" yields 12 and 15, because Integer.TryParse accepts
            ' surrounding spaces but not " x". An empty column leaves the list empty, which
            ' GetItem treats as applying to any outdoor unit.
            For Each self In ouKeys.Split(",")
                Dim wKey As Integer = 0
                If Integer.TryParse(self, wKey) = True Then
                    _outdoorKeys.Add(wKey)
                End If
            Next
        End If

        _range1Table1ODB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range1Table1ODB", 0.0)
        _range1Table1IDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range1Table1IDB", 0.0)
        _range1Table2ODB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range1Table2ODB", 0.0)
        _range1Table2IWB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range1Table2IWB", 0.0)
        _range1MaxDiversity = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range1MaxDiversity", 0.0)
        _range1MaxConnectIU = FixedDatas.ReadFixedDataInteger(dt, dr, "Range1MaxConnectIU", 0)
        _range1MaxConnectIULow = FixedDatas.ReadFixedDataInteger(dt, dr, "Range1MaxConnectIULow", 0)
        _range2Table1ODB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range2Table1ODB", 0.0)
        _range2Table1IDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range2Table1IDB", 0.0)
        _range2Table2ODB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range2Table2ODB", 0.0)
        _range2Table2IWB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range2Table2IWB", 0.0)
        _range2MaxDiversity = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range2MaxDiversity", 0.0)
        _range2MaxConnectIU = FixedDatas.ReadFixedDataInteger(dt, dr, "Range2MaxConnectIU", 0)
        _range2MaxConnectIULow = FixedDatas.ReadFixedDataInteger(dt, dr, "Range2MaxConnectIULow", 0)
        _range3Table1ODB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range3Table1ODB", 0.0)
        _range3Table1IDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range3Table1IDB", 0.0)
        _range3Table2ODB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range3Table2ODB", 0.0)
        _range3Table2IWB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range3Table2IWB", 0.0)
        _range3MaxDiversity = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range3MaxDiversity", 0.0)
        _range3MaxConnectIU = FixedDatas.ReadFixedDataInteger(dt, dr, "Range3MaxConnectIU", 0)
        _range3MaxConnectIULow = FixedDatas.ReadFixedDataInteger(dt, dr, "Range3MaxConnectIULow", 0)
        _range4Table1ODB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range4Table1ODB", 0.0)
        _range4Table1IDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range4Table1IDB", 0.0)
        _range4Table2ODB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range4Table2ODB", 0.0)
        _range4Table2IWB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range4Table2IWB", 0.0)
        _range4MaxDiversity = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range4MaxDiversity", 0.0)
        _range4MaxConnectIU = FixedDatas.ReadFixedDataInteger(dt, dr, "Range4MaxConnectIU", 0)
        _range4MaxConnectIULow = FixedDatas.ReadFixedDataInteger(dt, dr, "Range4MaxConnectIULow", 0)
        _range5Table1ODB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range5Table1ODB", 0.0)
        _range5Table1IDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range5Table1IDB", 0.0)
        _range5Table2ODB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range5Table2ODB", 0.0)
        _range5Table2IWB = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range5Table2IWB", 0.0)
        _range5MaxDiversity = FixedDatas.ReadFixedDataDecimal(dt, dr, "Range5MaxDiversity", 0.0)
        _range5MaxConnectIU = FixedDatas.ReadFixedDataInteger(dt, dr, "Range5MaxConnectIU", 0)
        _range5MaxConnectIULow = FixedDatas.ReadFixedDataInteger(dt, dr, "Range5MaxConnectIULow", 0)

        ' Top maps to Capacity and Side to TempCheck. Series2 becomes ConnectIU only when range 1
        ' has a connection limit of at least 1, and TempCheck otherwise. Non, SeriesU and
        ' undefined types have no case, so _dataType keeps its earlier value, which is Non on a
        ' new item.
        Select Case _blowingType
            Case OutdoorBlowingType.Top
                _dataType = ConditionDataType.Capacity
            Case OutdoorBlowingType.Side
                _dataType = ConditionDataType.TempCheck
            Case OutdoorBlowingType.Series2
                If _range1MaxConnectIU >= 1 Then
                    _dataType = ConditionDataType.ConnectIU
                Else
                    _dataType = ConditionDataType.TempCheck
                End If
        End Select
    End Sub
    Public Sub ReadFieldXML_OLD(ByRef dt As System.Data.DataTable, ByVal dr As System.Data.DataRow)
    End Sub
    Public Sub ReLinkRelation()

    End Sub

    ''' <summary>
    ''' 範囲設定にある最大ダイバーシティを返す
    ''' </summary>
    Public Function GetMaxDiversity(ByVal areaIndex As Integer) As Decimal
        ' Index 0, outside every range, returns the fixed 135 rather than a table value. Indexes 1
        ' to 5 return that range's diversity, and any other index gives 0.
        Select Case areaIndex
            Case 0
                Return 135
            Case 1
                Return _range1MaxDiversity
            Case 2
                Return _range2MaxDiversity
            Case 3
                Return _range3MaxDiversity
            Case 4
                Return _range4MaxDiversity
            Case 5
                Return _range5MaxDiversity
        End Select
        Return 0
    End Function
    ''' <summary>
    ''' 範囲設定にある最大接続台数を返す
    ''' </summary>
    ''' <param name="areaIndex">範囲設定の範囲IndexNo 0の場合は範囲外</param>
    ''' <param name="isFanSpeedLow">風速LowかどうかFlag</param>
    ''' <param name="defaultConnect">範囲外の場合設定されるデフォルト値</param>
    Public Function GetMaxConnectIU(ByVal areaIndex As Integer, ByVal isFanSpeedLow As Boolean, ByVal defaultConnect As Integer) As Integer
        ' Index 0 returns the caller's default. For indexes 1 to 5, the low fan-speed limit is
        ' used only when it is requested and set to at least 1, and the normal limit otherwise.
        ' With range 2 holding 8 and a low value of 6, low speed gives 6, but with a low value of
        ' 0 it gives 8. Negative indexes or those above 5 give 0.
        Select Case areaIndex
            Case 0
                Return defaultConnect
            Case 1
                Return If(isFanSpeedLow = True AndAlso _range1MaxConnectIULow >= 1, _range1MaxConnectIULow, _range1MaxConnectIU)
            Case 2
                Return If(isFanSpeedLow = True AndAlso _range2MaxConnectIULow >= 1, _range2MaxConnectIULow, _range2MaxConnectIU)
            Case 3
                Return If(isFanSpeedLow = True AndAlso _range3MaxConnectIULow >= 1, _range3MaxConnectIULow, _range3MaxConnectIU)
            Case 4
                Return If(isFanSpeedLow = True AndAlso _range4MaxConnectIULow >= 1, _range4MaxConnectIULow, _range4MaxConnectIU)
            Case 5
                Return If(isFanSpeedLow = True AndAlso _range5MaxConnectIULow >= 1, _range5MaxConnectIULow, _range5MaxConnectIU)
        End Select
        Return 0
    End Function
End Class
''' <summary>
''' フレックスエアコン範囲定数リストクラス
''' </summary>
Public Class FixedFlexAirConditionRanges
    Inherits DataFixedKeyCollectionBase(Of FixedFlexAirConditionRanges, Integer, FixedFlexAirConditionRange)

    ''' <summary>
    ''' Only the single-DataSet constructor reads _tableName. The other two names are used by the
    ''' constructor that takes a list of data sets.
    ''' </summary>
    Private Const _tableName As String = "FixedFlexAirConditionRanges"
    Private Const _xmlDataSetName As String = "06_SystemCheck"
    Private Const _xmlTableName As String = "FlexAirConditionRanges"

    Sub New(ByRef ds As System.Data.DataSet)
        If ds.Tables.Contains(_tableName) Then
            Dim dt As System.Data.DataTable = ds.Tables(_tableName)
            For Each dr As System.Data.DataRow In dt.Rows
                ' Items get keys 1, 2, 3 and so on from the running count, in row order, not from
                ' any column. Unlike the list constructor, this one does not check the data set
                ' for Nothing.
                Me.Add(Me.Count + 1).ReadFieldXML(dt, dr)
            Next
        End If
    End Sub
    Sub New(ByVal xmlDataSets As List(Of DataSet))
        Dim ds As DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)

        If ds Is Nothing = False AndAlso ds.Tables.Contains(_xmlTableName) = True Then
            Dim dt As DataTable = ds.Tables(_xmlTableName)
            ' The rows are not sorted, so collection order follows table row order. That order
            ' decides which row GetItem returns when several rows match.
            For Each dr In dt.Rows
                Me.Add(Me.Count + 1).ReadFieldXML(dt, dr)
            Next
        End If
    End Sub
    Sub ReLinkRelation()
        For Each item As FixedFlexAirConditionRange In Me
            item.ReLinkRelation()
        Next
    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedFlexAirConditionRange(Me, key)
    End Function
    ''' <summary>
    ''' 室内機に適した接続範囲を返す
    ''' </summary>
    Public Function GetItem(ByVal iu As IndoorUnit) As FixedFlexAirConditionRange
        ' Returns Nothing when the unit, its master record or its tubing system is absent, so
        ' callers must handle Nothing before asking for limits.
        If iu Is Nothing = True OrElse iu.Master(False) Is Nothing = True OrElse iu.TubingSystem Is Nothing = True Then
            Return Nothing
        End If
        Dim ts As TubingSystem = iu.TubingSystem
        If ts.isFlexAir = False Then
            ' Systems that are not FlexAir skip the key match and get the collection's Max result.
            Return Me.Max
        Else
            ' GetOutdoorBlowingType returns Non for every key, so this path matches only rows
            ' whose BlowingType is Non.
            Dim blowType As FixedFlexAirConditionRange.OutdoorBlowingType = FixedFlexAirConditionRanges.GetOutdoorBlowingType(ts.SystemDivisionKey)
            Dim ouKey As Integer = 0
            ' The outdoor key comes first from the unit set on the system, then from the master of
            ' the first outdoor unit. It stays 0 when neither exists, and then only rows without
            ' outdoor keys can match.
            If ts.SetOutdoorUnit Is Nothing = False Then
                ouKey = ts.SetOutdoorUnit.Key
            ElseIf ts.OutdoorUnits.Count >= 1 AndAlso ts.OutdoorUnits.First.Master Is Nothing = False Then
                ouKey = ts.OutdoorUnits.First.Master.Key
            End If
            Return GetItem(iu.Master(False).Key, blowType, ouKey)
        End If
    End Function
    ''' <summary>
    ''' キーに一致した範囲定数を返す
    ''' </summary>
    ''' <param name="iuKey">IndoorunitKey</param>
    ''' <param name="blowType">Outdoor吹出し口タイプ</param>
    ''' <param name="ouKey">OutdoorunitKey</param>
    Public Function GetItem(ByVal iuKey As Integer, ByVal blowType As FixedFlexAirConditionRange.OutdoorBlowingType, ByVal ouKey As Integer) As FixedFlexAirConditionRange
        ' The first matching item in collection order wins. A row with an empty key list matches
        ' any outdoor unit, including key 0, while a row with keys matches only a positive key in
        ' its list. If row 1 has no keys and row 2 lists 15 for the same indoor unit and type, key
        ' 15 still returns row 1.
        For Each item As FixedFlexAirConditionRange In Me
            If iuKey = item.IndoorunitKey AndAlso blowType = item.BlowingType Then
                If item.OutdoorKeys.Count < 1 OrElse (ouKey > 0 AndAlso item.OutdoorKeys.Contains(ouKey) = True) Then
                    Return item
                End If
            End If
        Next
        ' Nothing is returned when no row fits, including when the collection is empty.
        Return Nothing
    End Function
    ''' <summary>
    ''' 吹出し口タイプを返す
    ''' </summary>
    Public Shared Function GetOutdoorBlowingType(ByVal systemDivisionKey As Integer) As FixedFlexAirConditionRange.OutdoorBlowingType
        ' systemDivisionKey is ignored, and the result is Non for any input.
        Return FixedFlexAirConditionRange.OutdoorBlowingType.Non
    End Function
End Class
