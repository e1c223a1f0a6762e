''' <summary>
''' Holds the PMV kit division collection and several classes that each copy one DataRow's columns
''' into public fields for power-supply breaker and wiring tables. FixedPMVKitDivisions can be built
''' in two ways. From a single DataSet, it takes the rows of the FixedPMVKitDivisiones table in
''' stored order. From the shared list of data sets, it takes the PMVKitDivision table of
''' 05_Branches in ascending numeric Order. The breaker classes read numbered column series such as
''' ELBCapa1 onward into zero-based arrays. FixedPowerSupplyTableItem builds a composite string key
''' that MakePowerSupplyTableKey can reproduce for lookups.
''' </summary>
Public Class FixedPMVKitDivisions
    Inherits DataFixedKeyCollectionBase(Of FixedPMVKitDivisions, Integer, FixedPMVKitDivision)

    Private Const _tableName As String = "FixedPMVKitDivisiones"
    Private Const _xmlDataSetName As String = "05_Branches"
    Private Const _xmlTableName As String = "PMVKitDivision"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="ds">データ元となるデータセット</param>
    Public Sub New(ByRef ds As System.Data.DataSet)
        ' No sort column is added on this path, so items are added in the table's row order.
        If ds.Tables.Contains(_tableName) Then
            Dim dt As System.Data.DataTable = ds.Tables(_tableName)
            For Each dr As System.Data.DataRow In dt.Rows
                Add(CInt(dr("Key"))).ReadFieldXML(dt, dr)
            Next
        End If
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="xmlDataSets">CommonInformationクラスで保持しているdataTable</param>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' The data set name is compared after upper-casing both sides. If the data set or table is
        ' missing, the collection stays empty.
        Dim ds As System.Data.DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If ds Is Nothing = False AndAlso ds.Tables.Contains(_xmlTableName) Then
            Dim dt As System.Data.DataTable = ds.Tables(_xmlTableName)
            ' The numeric copy of Order makes "10" sort after "9" rather than before "2". Adding a
            ' column with this name a second time to the same table throws, so build from a given
            ' table only once.
            dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")
            For Each dr As DataRow In dt.Select("", "IOrder ASC")
                Add(CInt(dr("Key"))).ReadFieldXML(dt, dr)
            Next
        End If
    End Sub

    ''' <summary>
    ''' 全てのデータを読み込んだ後でコレクション内の各項目の別要素への参照を解決します
    ''' </summary>
    Public Sub ReLinkRelation()

    End Sub

    ''' <summary>
    ''' キーを指定して項目を新規作成します
    ''' </summary>
    ''' <param name="key">作成するオブジェクトのキー</param>
    Protected Overloads Overrides Function CreateItem(ByVal key As Integer) As Object
        ' Creates an empty division item bound to this collection. The caller fills it through
        ' ReadFieldXML.
        Return New FixedPMVKitDivision(Me, key)
    End Function

End Class

Public Class FixedPowerSupplyBreakerCapacity

    '【ブレーカー容量最大の列数】 
    Public ReadOnly MaxBreakerCapacityColumnCount As Integer
    '【キー】
    Public Key As Integer

    '【対象となる最大の電気容量】 
    Public MaxElectricCurrent As Integer

    'ELBブレーカー１～１２の容量 
    Public ELBCapa() As Integer
    'スイッチブレーカー１～１２の容量 
    Public SwitchCapa() As Integer

    Public Sub New(ByVal dr As System.Data.DataRow)
        MaxBreakerCapacityColumnCount = 12
        Key = 0
        MaxElectricCurrent = 0

        ' Both arrays get 12 entries, at indices 0 to 11, so column ELBCapa1 lands in ELBCapa(0)
        ' and ELBCapa12 in ELBCapa(11).
        ReDim ELBCapa(MaxBreakerCapacityColumnCount - 1)
        ReDim SwitchCapa(MaxBreakerCapacityColumnCount - 1)

        ' CInt throws on DBNull, and the DataRow indexer throws on a missing column. Key,
        ' MaxElectricCurrent and all 24 numbered columns must therefore be present and filled.
        Key = CInt(dr("Key"))
        MaxElectricCurrent = CInt(dr("MaxElectricCurrent"))

        For i As Integer = 1 To MaxBreakerCapacityColumnCount
            ELBCapa(i - 1) = CInt(dr("ELBCapa" & i.ToString))
            SwitchCapa(i - 1) = CInt(dr("SwitchCapa" & i.ToString))
        Next
    End Sub

End Class

Public Class FixedPowerSupplyELBCapacity

    '【ブレーカー容量最大の列数】 
    Public ReadOnly MaxPowerSupplyELBCapacityColumnCount As Integer

    '【キー】
    Public Key As Integer

    'ELBブレーカー１～１４の容量 
    Public ELBCapa() As Integer

    Public Sub New(ByVal dr As System.Data.DataRow)
        MaxPowerSupplyELBCapacityColumnCount = 14
        Key = 0

        ' The array gets 14 entries, with ELBCapa1 to ELBCapa14 mapped to indices 0 to 13. Each of
        ' these columns, and Key, must be present and non-null for CInt.
        ReDim ELBCapa(MaxPowerSupplyELBCapacityColumnCount - 1)

        Key = CInt(dr("Key"))

        For i As Integer = 1 To MaxPowerSupplyELBCapacityColumnCount
            ELBCapa(i - 1) = CInt(dr("ELBCapa" & i.ToString))
        Next
    End Sub

End Class

Public Class FixedPowerSupplyELBLeakCurrent

    '【キー】
    Public Key As Integer

    '【対象容量】
    Public Capacity As Integer

    '* 対応するELBの漏れ電流
    Public LeakElectricCurrent As Integer

    Public Sub New(ByVal dr As System.Data.DataRow)
        Key = 0
        Capacity = 0
        LeakElectricCurrent = 0

        ' All three columns are converted with CInt and no DBNull check, so a row with an empty
        ' value here throws.
        Key = CInt(dr("Key"))
        Capacity = CInt(dr("Capacity"))
        LeakElectricCurrent = CInt(dr("LeakElectricCurrent"))
    End Sub

End Class

Public Class FixedPowerSupplyTableItem

    Public Key As String
    Public IndoorUnitTypeID As Integer
    Public IndoorUnitCount As Integer
    Public ModelName As String
    Public PowerSwitchSizeText As String
    Public ELBSizeText As String
    Public OutMinWidth As String
    Public OutLength() As String
    Public InMinWidth As String
    Public InLength() As String

    Public Sub New(ByVal dr As System.Data.DataRow)
        Key = ""
        IndoorUnitTypeID = 0
        IndoorUnitCount = 0
        ModelName = ""
        PowerSwitchSizeText = ""
        ELBSizeText = ""
        OutMinWidth = ""
        ' ReDim with an upper bound of 5 gives six slots, at indices 0 to 5, for columns
        ' OutLength1 to OutLength6. A slot whose column is DBNull stays Nothing rather than
        ' becoming an empty string.
        ReDim OutLength(5)
        InMinWidth = ""
        ReDim InLength(5)

        IndoorUnitTypeID = CInt(dr("IndoorUnitTypeKey"))
        IndoorUnitCount = CInt(dr("IndoorUnitCount"))
        ModelName = dr("StockNumber").ToString
        ' The key combines the type, the StockNumber text and the count. For example, type 3,
        ' model "X-1" and count 2 give "3_X-1_2".
        Key = MakePowerSupplyTableKey(IndoorUnitTypeID, ModelName, IndoorUnitCount)

        ' Optional text columns are checked for DBNull and otherwise keep their empty-string
        ' defaults. The two count columns above are converted without a check and must be filled.
        If (TypeOf (dr("PowerSwitchSizeText")) Is System.DBNull) = False Then
            PowerSwitchSizeText = dr("PowerSwitchSizeText").ToString
        End If
        If (TypeOf (dr("ELBSizeText")) Is System.DBNull) = False Then
            ELBSizeText = dr("ELBSizeText").ToString
        End If
        If (TypeOf (dr("OutMinWidth")) Is System.DBNull) = False Then
            OutMinWidth = dr("OutMinWidth").ToString
        End If
        For i As Integer = 1 To 6
            If (TypeOf (dr("OutLength" & i.ToString)) Is System.DBNull) = False Then
                OutLength(i - 1) = dr("OutLength" & i.ToString).ToString
            End If
        Next
        If (TypeOf (dr("InMinWidth")) Is System.DBNull) = False Then
            InMinWidth = dr("InMinWidth").ToString
        End If
        For i As Integer = 1 To 6
            If (TypeOf (dr("InLength" & i.ToString)) Is System.DBNull) = False Then
                InLength(i - 1) = dr("InLength" & i.ToString).ToString
            End If
        Next
    End Sub

    ''' <summary>
    ''' PowerSupplyTable のキー: 室内機タイプ・形名・台数を並べた文字列
    ''' </summary>
    Public Shared Function MakePowerSupplyTableKey(ByVal indoorUnitTypeID As Integer, ByVal modelName As String, ByVal indoorUnitCount As Integer) As String
        ' Callers rebuild the same key from the same three values to find an item, so the model
        ' name must be passed exactly as read from StockNumber.
        Return String.Format("{0}_{1}_{2}", indoorUnitTypeID, modelName, indoorUnitCount)
    End Function

End Class
