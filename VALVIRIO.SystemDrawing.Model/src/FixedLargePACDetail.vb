' Loads large packaged air-conditioner detail rows and links each one to outdoor and indoor unit
' objects found in the FixedDatas collections. FixedLargePACDetails finds the "01_OutdoorUnit"
' data set and orders its "LargePACDetails" rows by integer key. For each row it adds an item and
' calls ReadFieldXML, which reads the columns and then looks up OutdoorKey and IndoorKey. The
' constructor then removes each item whose indoor or outdoor unit was not found, so properties
' that dereference those units can rely on them for the items it keeps.
Imports VALVIRIO.Models

''' <summary>
''' 大型PAC情報
''' </summary>
<Serializable()> _
Public Class FixedLargePACDetail
    Inherits DataFixedKeyObjectItemBase(Of FixedLargePACDetails, Integer, FixedLargePACDetail) 'KEY:LargePACDetailKey

#Region " メンバー変数 "

    '----------------------------------------
    'メンバー変数
    '----------------------------------------
    Protected _divisionKey As Integer = 0
    Protected _pacModelName As String = ""           '機種名
    Protected _pacType As LargePACTypes = LargePACTypes.none    'モデルタイプ
    Protected _systemCount As Integer = 0
    Protected _outdoorKey As Integer = 0            '室外ユニット（親）
    ''' <summary>
    ''' _outdoorunit and _indoorunit are set only by the key lookups at the end of ReadFieldXML and
    ''' stay Nothing when a key is not found.
    ''' </summary>
    Protected _outdoorunit As FixedOutdoorUnit = Nothing
    Protected _indoorKey As Integer = 0             '室内ユニット（子）
    Protected _indoorunit As FixedIndoorUnit = Nothing
    Protected _coolmax As Decimal = Decimal.Zero
    Protected _HeatMax_LowTemp As Decimal = Decimal.Zero
    Protected _systemCheckKey As Integer = 0
    Protected _maxRealLength As Decimal = Decimal.Zero
    Protected _capacityHP As Decimal = Decimal.Zero           '能力(HP表記)
    ''' <summary>
    ''' A zero in any of the three capacity fields makes the matching property read the value from
    ''' the linked indoor unit instead.
    ''' </summary>
    Protected _coolRated As Decimal = Decimal.Zero           '能力(冷房出力)
    Protected _heatRated As Decimal = Decimal.Zero           '能力(暖房出力)
    Protected _hideFlag As Boolean = False

#End Region

#Region " コンストラクタ "

    '----------------------------------------
    'コンストラクタ
    '----------------------------------------
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal ownerCollection As FixedLargePACDetails, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

#End Region

#Region " プロパティー "
    '----------------------------------------
    'プロパティー
    '----------------------------------------

    Public ReadOnly Property HideFlag As Boolean
        Get
            Return Me._hideFlag
        End Get
    End Property

    Public ReadOnly Property SystemDivisonKey() As Integer
        Get
            Return Me._divisionKey
        End Get
    End Property
    Public ReadOnly Property PACModelName As String
        Get
            Return Me._pacModelName
        End Get
    End Property
    Public ReadOnly Property LargePACType As LargePACTypes
        Get
            Return Me._pacType
        End Get
    End Property
    Public ReadOnly Property OutdoorKey As Integer
        Get
            Return Me._outdoorKey
        End Get
    End Property
    Public ReadOnly Property OutdoorUnit As FixedOutdoorUnit
        Get
            Return Me._outdoorunit
        End Get
    End Property
    Public ReadOnly Property SystemCount As Integer
        Get
            Return Me._systemCount
        End Get
    End Property
    Public ReadOnly Property IndoorKey As Integer
        Get
            Return Me._indoorKey
        End Get
    End Property
    Public ReadOnly Property Indoorunit As FixedIndoorUnit
        Get
            Return Me._indoorunit
        End Get
    End Property

    ''' <summary>
    ''' Delegates entirely to the linked indoor unit, so it needs _indoorunit to be set, which holds
    ''' for every item the collection constructor keeps.
    ''' </summary>
    Public ReadOnly Property CapacityRank() As Integer
        Get
            Return _indoorunit.CapacityRank
        End Get
    End Property

    Public ReadOnly Property CapacityHP() As Decimal
        Get
            ' For example, a row with CapacityHP 0 returns the indoor unit's CapacityCode, while a
            ' row with 10 returns 10.
            If Me._capacityHP = 0 Then
                Return Me._indoorunit.CapacityCode
            End If
            Return Me._capacityHP
        End Get
    End Property
    Public ReadOnly Property CoolRated As Decimal
        Get
            If Me._coolRated = 0 Then
                Return Me._indoorunit.CoolCapacity
            End If
            Return Me._coolRated
        End Get
    End Property
    Public ReadOnly Property CoolMax As Decimal
        Get
            Return Me._coolmax
        End Get
    End Property
    Public ReadOnly Property HeatRated As Decimal
        Get
            If Me._heatRated = 0 Then
                Return Me._indoorunit.HeatCapacity
            End If
            Return Me._heatRated
        End Get
    End Property
    Public ReadOnly Property HeatMax As Decimal
        Get
            ' Unlike CoolMax and HeatMax_LowTemp, which come from the row, this value always comes
            ' from the indoor unit's HeatCapacity called with True.
            Return Me._indoorunit.HeatCapacity(True)
        End Get
    End Property

    Public ReadOnly Property HeatMax_LowTemp As Decimal
        Get
            Return Me._HeatMax_LowTemp
        End Get
    End Property

    Public ReadOnly Property SystemCheckKey As Integer
        Get
            Return Me._systemCheckKey
        End Get
    End Property
    Public ReadOnly Property MaxRealLength As Decimal
        Get
            Return Me._maxRealLength
        End Get
    End Property

    Public ReadOnly Property OutdoorCount As Integer
        Get
            ' Each system counts one outdoor unit, or the size of the set when the outdoor unit is
            ' a set; for example, SystemCount 2 with a set of 3 units gives 6, and without a set
            ' it gives 2.
            Dim mCount As Integer = 1
            If Me._outdoorunit.SetFlag Then
                mCount = Me._outdoorunit.SetOutdoorUnits.Count
            End If
            Return (mCount * Me._systemCount)
        End Get
    End Property

#End Region

#Region " Publicメソッド "


    ''' <summary>
    ''' Fills the scalar fields first and then resolves the units from the keys just read, so an
    ''' override has to keep the key reads ahead of the lookups.
    ''' </summary>
    Public Overridable Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        Me._divisionKey = FixedDatas.ReadFixedDataInteger(dt, dr, "SystemDivisonKey", 0)
        Me._pacModelName = FixedDatas.ReadFixedDataString(dt, dr, "PACModelName", "")
        Dim resLargePACType As Integer = -1
        ' The integer read goes through Integer.TryParse before the cast to LargePACTypes; if
        ' parsing fails, _pacType keeps its none default.
        If Integer.TryParse(FixedDatas.ReadFixedDataInteger(dt, dr, "LargePACType", 0), resLargePACType) Then
            Me._pacType = CType(resLargePACType, LargePACTypes)
        End If
        Me._outdoorKey = FixedDatas.ReadFixedDataInteger(dt, dr, "OutdoorKey", 0)
        Me._systemCount = FixedDatas.ReadFixedDataInteger(dt, dr, "SystemCount", 0)
        Me._indoorKey = FixedDatas.ReadFixedDataInteger(dt, dr, "IndoorKey", 0)
        Me._coolmax = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolMax", Decimal.Zero)
        Me._HeatMax_LowTemp = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatMax_LowTemp", Decimal.Zero)
        Me._systemCheckKey = FixedDatas.ReadFixedDataInteger(dt, dr, "SystemCheckKey", 0)
        Me._maxRealLength = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxRealLength", Decimal.Zero)
        Me._capacityHP = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityHP", Decimal.Zero)
        Me._coolRated = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolRated", Decimal.Zero)
        Me._heatRated = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatRated", Decimal.Zero)
        Me._hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)

        ' FixedDatas.OutdoorUnits and IndoorUnits must already be loaded when this runs; a key
        ' missing from them leaves the unit Nothing, and the collection constructor then drops the
        ' item.
        If FixedDatas.OutdoorUnits.Contains(Me._outdoorKey) Then
            Me._outdoorunit = FixedDatas.OutdoorUnits.Item(Me._outdoorKey)
        End If
        If FixedDatas.IndoorUnits.Contains(Me._indoorKey) Then
            Me._indoorunit = FixedDatas.IndoorUnits.Item(Me._indoorKey)
        End If
    End Sub

#End Region

End Class

''' <summary>
''' 大型PAC情報コレクション
''' </summary>
Public Class FixedLargePACDetails
    Inherits DataFixedKeyCollectionBase(Of FixedLargePACDetails, Integer, FixedLargePACDetail) 'Ikey:LargePACDetails.LargePACDetailKey

#Region " 定数 "
    '----------------------------------------
    '定数
    '----------------------------------------
    Private Const _xmlDataSetName As String = "01_OutdoorUnit"       'XMLデータセット名
    ''' <summary>
    ''' This table is read from the outdoor-unit data set rather than a data set of its own.
    ''' </summary>
    Private Const _xmlTableName As String = "LargePACDetails"         'テーブル名
#End Region

#Region " コンストラクタ "
    '----------------------------------------
    'コンストラクタ
    '----------------------------------------
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        'GUID変換機能なし

        'xmlDataSetsからXMLデータセットを生成する
        Dim dataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        'KeyがInteger型ではないため特殊な評価を行う
        If Not dataSet Is Nothing Then
            If dataSet.Tables.Contains(_xmlTableName) Then
                With dataSet.Tables(_xmlTableName)
                    ' Adds the computed IKey column to the shared table so rows can be ordered
                    ' numerically, for example 2 before 10; the table must not already have an
                    ' IKey column.
                    .Columns.Add("IKey", GetType(Integer), "Convert(Key, 'System.Int32')")
                    For Each dataRow As DataRow In .Select("", "IKey ASC")
                        With Add(CInt(dataRow.Item("Key")))
                            .ReadFieldXML(dataSet.Tables(_xmlTableName), dataRow)
                        End With
                    Next
                End With
            End If
            'Indoorunit、OutdoorUnitがないものを削除
            For i As Integer = Count - 1 To 0 Step -1
                ' Walks from the end so that RemoveAt does not shift items not yet checked; the
                ' sweep runs whenever the data set exists, even if the table was missing.
                If IsNothing(ItemAt(i).Indoorunit) OrElse IsNothing(ItemAt(i).OutdoorUnit) Then
                    RemoveAt(i)
                End If
            Next
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Called by the base collection to create an empty detail item bound to this collection and
    ''' key, which ReadFieldXML then fills.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedLargePACDetail(Me, key)
    End Function
End Class
