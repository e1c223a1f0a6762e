' Loads part-load rows from the "PartLoadTable" table of a named XML DataSet into keyed items.
' Each item holds one outdoor-unit row: dry- and wet-bulb temperatures, a capacity value at 100%,
' and power values from 100% down to 30% in 10% steps. The collection constructor sorts the rows
' numerically by outdoor key, then by the cooling/heating flag, then by order. It creates one item
' per row through Add and fills that item with ReadFieldXML. The collection also reports whether
' outdoor units have rows and builds a PartLoadDispData for a tubing system.
Imports System.Data
Imports Belnedex.DrawingObjects
Imports MELRERO.SystemDrawing.Model
Imports MELRERO.Common

''' <summary>
''' PartLoadTableデータ項目クラス
''' </summary>
<Serializable()>
Public Class FixedPartLoadTable
  Inherits DataFixedKeyObjectItemBase(Of FixedPartLoadTables, Integer, FixedPartLoadTable)

  ''' <summary>
  ''' These fields are set only by ReadFieldXML; until it runs, every value is zero.
  ''' </summary>
  Protected _outdoorKey As Integer = 0
  ''' <summary>
  ''' PartLoadDispData compares this flag with PerformanceTemperatureData.DataTypes: 0 (WET_BULB)
  ''' selects cooling rows and 1 (DRY_BULB) selects heating rows.
  ''' </summary>
  Protected _cool_Heat As Integer = 0
  ''' <summary>
  ''' Third sort key in the collection constructor, giving the row order within one outdoor key and
  ''' cooling/heating group.
  ''' </summary>
  Protected _order As Integer = 0
  Protected _db As Decimal = Decimal.Zero
  Protected _wb As Decimal = Decimal.Zero
  ''' <summary>
  ''' Only the 100% capacity is stored; the default indexer scales it linearly for lower rates.
  ''' </summary>
  Protected _tc_100 As Decimal = Decimal.Zero
  ''' <summary>
  ''' Power is stored as one field per 10% step and read through PI(rate).
  ''' </summary>
  Protected _pi_100 As Decimal = Decimal.Zero
  Protected _pi_90 As Decimal = Decimal.Zero
  Protected _pi_80 As Decimal = Decimal.Zero
  Protected _pi_70 As Decimal = Decimal.Zero
  Protected _pi_60 As Decimal = Decimal.Zero
  Protected _pi_50 As Decimal = Decimal.Zero
  Protected _pi_40 As Decimal = Decimal.Zero
  Protected _pi_30 As Decimal = Decimal.Zero

  ''' <summary>OutdoorKeyプロパティ</summary>
  Public ReadOnly Property OutdoorKey As Integer
    Get
      Return _outdoorKey
    End Get
  End Property

  ''' <summary>Cool_Heatプロパティ</summary>
  Public ReadOnly Property Cool_Heat As Integer
    Get
      Return _cool_Heat
    End Get
  End Property

  ''' <summary>Orderプロパティ</summary>
  Public ReadOnly Property Order As Integer
    Get
      Return _order
    End Get
  End Property

  Public ReadOnly Property DB As Decimal
    Get
      Return _db
    End Get
  End Property

  Public ReadOnly Property WB As Decimal
    Get
      Return _wb
    End Get
  End Property

  Public ReadOnly Property TC_100 As Decimal
    Get
      Return _tc_100
    End Get
  End Property

  Public ReadOnly Property PI_100 As Decimal
    Get
      Return _pi_100
    End Get
  End Property

  Public ReadOnly Property PI_90 As Decimal
    Get
      Return _pi_90
    End Get
  End Property

  Public ReadOnly Property PI_80 As Decimal
    Get
      Return _pi_80
    End Get
  End Property

  Public ReadOnly Property PI_70 As Decimal
    Get
      Return _pi_70
    End Get
  End Property

  Public ReadOnly Property PI_60 As Decimal
    Get
      Return _pi_60
    End Get
  End Property

  Public ReadOnly Property PI_50 As Decimal
    Get
      Return _pi_50
    End Get
  End Property

  Public ReadOnly Property PI_40 As Decimal
    Get
      Return _pi_40
    End Get
  End Property

  Public ReadOnly Property PI_30 As Decimal
    Get
      Return _pi_30
    End Get
  End Property

  ''' <summary>
  ''' Its two values equal the highest and lowest rates the indexers accept.
  ''' </summary>
  Public Enum CapKwTypes
    kW_100 = 100
    kW_030 = 30
  End Enum

  ''' <summary>
  ''' Scales the 100% capacity linearly to the load rate; rate must be a multiple of 10 from 30 to
  ''' 100, and anything else yields zero. Example: TC_100 = 12.5 at rate 70 gives 12.5 × 70 / 100 =
  ''' 8.75, while rate 75 or 20 gives 0.
  ''' </summary>
  Default Public ReadOnly Property OBDALIA(ByVal rate As Integer) As Decimal
    Get
      If rate < 30 OrElse rate > 100 Then
        Return Decimal.Zero
      ElseIf rate Mod 10 <> 0 Then
        Return Decimal.Zero
      End If
      Return Decimal.Divide(Decimal.Multiply(_tc_100, rate), 100)
    End Get
  End Property

  ''' <summary>
  ''' Unlike capacity, power is not scaled: each of the eight rates 100, 90, …, 30 returns its own
  ''' stored field, and any other rate falls through to zero.
  ''' </summary>
  Public ReadOnly Property PI(ByVal rate As Integer) As Decimal
    Get
      Select Case rate
        Case 100
          Return _pi_100
        Case 90
          Return _pi_90
        Case 80
          Return _pi_80
        Case 70
          Return _pi_70
        Case 60
          Return _pi_60
        Case 50
          Return _pi_50
        Case 40
          Return _pi_40
        Case 30
          Return _pi_30
        Case Else
      End Select
      Return Decimal.Zero
    End Get
  End Property

  Public Sub New(ByVal ownerCollection As FixedPartLoadTables, ByVal key As Integer)
    MyBase.New(ownerCollection, key)
  End Sub

#Region "Read/Write XML"
  ''' <summary>
  ''' Copies one DataRow into the fields, passing 0 as the fallback for every integer and decimal
  ''' column; dt is handed on to the FixedDatas readers and is not reassigned here.
  ''' </summary>
  Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)

    _outdoorKey = FixedDatas.ReadFixedDataInteger(dt, dr, "OutdoorKey", 0)
    _cool_Heat = FixedDatas.ReadFixedDataInteger(dt, dr, "Cool_Heat", 0)
    _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)

    _db = FixedDatas.ReadFixedDataDecimal(dt, dr, "DB", 0.0)
    _wb = FixedDatas.ReadFixedDataDecimal(dt, dr, "WB", 0.0)
    _tc_100 = FixedDatas.ReadFixedDataDecimal(dt, dr, "TC_100", 0.0)
    _pi_100 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_100", 0.0)
    _pi_90 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_90", 0.0)
    _pi_80 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_80", 0.0)
    _pi_70 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_70", 0.0)
    _pi_60 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_60", 0.0)
    _pi_50 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_50", 0.0)
    _pi_40 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_40", 0.0)
    _pi_30 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_30", 0.0)

  End Sub

#End Region

End Class

''' <summary>
''' PartLoadTableデータコレクションクラス
''' </summary>
Public Class FixedPartLoadTables
  Inherits DataFixedKeyCollectionBase(Of FixedPartLoadTables, Integer, FixedPartLoadTable)

  Private Const _xmlDataSetName As String = "08_SeerScopData" '格納DataSet名
  Private Const _xmlTableName As String = "PartLoadTable" '格納Table名

  ' 2012/05/17 Windows7/XP 家庭用マルチエアコン暖房 フリー設定 --- START
  Private systemDivisonKeys As New List(Of Integer)

  ''' <summary>
  ''' Uses the first DataSet whose name matches _xmlDataSetName, ignoring case; if none matches or
  ''' it lacks the table, the collection stays empty.
  ''' </summary>
  Public Sub New(ByVal xmlDataSets As List(Of DataSet))
    Dim ds As DataSet
    ds = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
    If ds IsNot Nothing AndAlso ds.Tables.Contains(_xmlTableName) Then
      'サブクラスの設定
      Dim dt As DataTable = ds.Tables(_xmlTableName)

      ' OutdoorKey昇順, Cool_Heat昇順, Order昇順 のインスタンスを生成する

      dt.Columns.Add("IOutdoorKey", GetType(Integer), "Convert(OutdoorKey, 'System.Int32')")
      ' The Int32 expression columns make the Select below sort numerically, so 10 sorts after 2.
      ' They are added to the shared table itself, so running this constructor twice on the same
      ' DataSet would fail on duplicate column names.
      dt.Columns.Add("ICool_Heat", GetType(Integer), "Convert(Cool_Heat, 'System.Int32')")
      dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")

      ' An empty filter returns all rows, sorted by outdoor key, then cooling/heating flag, then
      ' order; items are added in this order.
      Dim dr() As DataRow = dt.Select("", "IOutdoorKey ASC,ICool_Heat ASC,IOrder ASC")

      Dim i As Integer
      For i = 0 To dr.Length - 1
        ' The row's Key column becomes the item key, and the item returned by Add is filled from
        ' the same row at once.
        Add(CInt(dr(i).Item("Key"))).ReadFieldXML(dt, dr(i))
      Next
    End If
  End Sub

  ''' <summary>新しい部品構成要素を作成します</summary>
  Protected Overrides Function CreateItem(ByVal key As Integer) As Object
    ' Creates the item with this collection as its owner.
    Return New FixedPartLoadTable(Me, key)
  End Function

#Region "GetPartLoadDispData"
  ''' <summary>
  ''' Returns Nothing for a null or IMS system, and for a non-free system without an outdoor master.
  ''' Free-combination and free-preset systems get the multi-unit aggregate; other systems get the
  ''' single-unit view of the system's master outdoor unit.
  ''' </summary>
  Public Function GetPartLoadDispData(ByVal ts As TubingSystem,
                                      Optional ByVal unitSetting As UnitSetting = Nothing) As PartLoadDispData
    Dim ret As PartLoadDispData = Nothing
    If ts IsNot Nothing AndAlso ts.IsIMS Then
      Return ret
    End If
    If ts IsNot Nothing Then
      If ts.FreeCombination OrElse ts.UseFreePreset Then
        ret = New PartLoadDispData(ts, unitSetting)
      Else
        Dim ou As FixedOutdoorUnit = ts.GetSystemOuMaster
        Dim detail As FixedDatas.LCDetailData = Nothing
        If ou IsNot Nothing Then
          If ts.IsLC Then
            ' 何もしない
          End If
          ' detail is still Nothing here, so PartLoadDispData takes its single-unit Import path
          ' rather than ImportLC.
          ret = New PartLoadDispData(ou.Key, detail, unitSetting)
        End If
      End If
    End If
    Return ret
  End Function
#End Region

#Region "IsExistsOutdoorData"

  ''' <summary>
  ''' True when at least one row carries the given outdoor key.
  ''' </summary>
  Public Function IsExistsOutdoorData(ByVal fouKey As Integer) As Boolean
    If Me.Where(Function(item) item.OutdoorKey = fouKey).Count() <= 0 Then
      Return False
    End If
    Return True
  End Function

  '2020/05/14 経過時間(Bマルチ個別設定対応) ---- START

  ''' <summary>室外機の機種に、部分負荷特性データが無い場合、データ無しと判断する処理を追加</summary>
  ''' <param name="ts">システムデータ</param>
  Public Function IsExistsOutdoorData(ByVal ts As TubingSystem, ByVal Optional isAll As Boolean = False) As Boolean
    ' Counts outdoor units whose master has at least one row, and returns True only when that
    ' count reaches the number of outdoor units, whatever isAll is. One unit without a master or
    ' without rows makes the result False. Null systems, empty unit lists and IMS systems also
    ' give False.
    Dim cnt As Integer = 0
    If ts IsNot Nothing AndAlso ts.OutdoorUnits IsNot Nothing AndAlso ts.OutdoorUnits.Count >= 1 Then
      If ts.IsIMS Then
        Return (cnt <> 0)
      End If
      For Each ou In ts.OutdoorUnits
        If ou.Master IsNot Nothing Then
          If Me.Where(Function(item) item.OutdoorKey = ou.Master.Key).Count() > 0 Then
            cnt += 1
          End If
        End If
      Next
      If isAll Then
        If cnt >= ts.OutdoorUnits.Count Then Return True
      Else
        If cnt >= ts.OutdoorUnits.Count Then Return True
      End If
    End If
    Return False
  End Function

  '2020/05/14 ---- END


#End Region

End Class
