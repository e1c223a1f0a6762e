''' <summary>
''' Holds one row of the Piping_IMS table from the 04_Piping XML data set, and loads all of its rows
''' into a sorted dictionary. Load finds the data set by name without regard to case. It sorts the
''' rows numerically by table key and then by order, and builds one instance per row. ReadFieldXML
''' is the only code that sets the fields; the properties only read them. Each entry is keyed as
''' PipingTableKey * 1000 + Order, and when two rows share that key, the row sorted first is kept.
''' </summary>
Public Class FixedPiping_IMS

#Region "フィールド"

    ''' <summary>PipingTable.Key_PipingTable</summary>
    Protected _pipingTableKey As Integer = 0
    ''' <summary>PipingTable.Order</summary>
    Protected _order As Integer = 0
    ''' <summary>位置区分（A-E）</summary>
    Protected _pipePosition As String = ""
    ''' <summary>位置区分ID 5分類</summary>
    Protected _positionEnum As UnitIndex = UnitIndex.OU
    ''' <summary>馬力ベースのランク</summary>
    Protected _capacityRank As Integer = 0
    '''<summary>配管サイズ</summary>
    Protected _gasPipesize As Decimal = 0.0
    Protected _liquidsize As Decimal = 0.0
    '''<summary>エキパン</summary>
    Protected _addExpander As Boolean = False
    '''<summary>レジューサー</summary>
    Protected _addReducer As Boolean = False

    Private Const _xmlDataSetName As String = "04_Piping"
    Private Const _xmlTableName As String = "Piping_IMS"
#End Region

#Region "プロパティ"
    Public ReadOnly Property PipingTableKey() As Integer
        Get
            PipingTableKey = _pipingTableKey
        End Get
    End Property
    Public ReadOnly Property Order() As Integer
        Get
            Order = _order
        End Get
    End Property
    Public ReadOnly Property CapacityRank() As Integer
        Get
            Return _capacityRank
        End Get
    End Property
    Public ReadOnly Property PipePosition() As String
        Get
            Return _pipePosition
        End Get
    End Property

    Public ReadOnly Property PositionEnum() As UnitIndex
        Get
            Return _positionEnum
        End Get
    End Property
    Public ReadOnly Property GasPipesize() As Decimal
        Get
            Return _gasPipesize
        End Get
    End Property
    Public ReadOnly Property Liquidsize() As Decimal
        Get
            Return _liquidsize
        End Get
    End Property
    Public ReadOnly Property AddExpander() As Boolean
        Get
            Return _addExpander
        End Get
    End Property
    Public ReadOnly Property AddReducer() As Boolean
        Get
            Return _addReducer
        End Get
    End Property

#End Region

#Region "XML操作"
    Public Overridable Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        _pipingTableKey = FixedDatas.ReadFixedDataInteger(dt, dr, "PipingTableKey", 0)
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        _pipePosition = FixedDatas.ReadFixedDataString(dt, dr, "PipePosition", "")
        ' Letters A to E map to IU1 to IU5. Any other value, including an empty string, leaves
        ' _positionEnum as it was, which is OU on a fresh instance.
        Select Case _pipePosition
            Case "A" : _positionEnum = UnitIndex.IU1
            Case "B" : _positionEnum = UnitIndex.IU2
            Case "C" : _positionEnum = UnitIndex.IU3
            Case "D" : _positionEnum = UnitIndex.IU4
            Case "E" : _positionEnum = UnitIndex.IU5
        End Select
        _capacityRank = FixedDatas.ReadFixedDataInteger(dt, dr, "CapacityRank", 0)
        _gasPipesize = FixedDatas.ReadFixedDataDecimal(dt, dr, "GasPipesize", 0.0)
        _liquidsize = FixedDatas.ReadFixedDataDecimal(dt, dr, "Liquidsize", 0.0)
        _addExpander = FixedDatas.ReadFixedDataBoolean(dt, dr, "AddExpander", False)
        _addReducer = FixedDatas.ReadFixedDataBoolean(dt, dr, "AddReducer", False)
    End Sub

    ''' <summary>
    ''' XMLデータから読み込んでいる
    ''' </summary>
    Public Shared Sub Load(ByRef dict As System.Collections.Generic.SortedDictionary(Of Integer, FixedPiping_IMS), ByVal xmlDataSets As List(Of DataSet))
        ' If the data set or the table is missing, the dictionary is left unchanged.
        Dim ds As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If (ds IsNot Nothing) AndAlso ds.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = ds.Tables(_xmlTableName)
            ' These computed Int32 copies of the key and order columns let the Select below sort
            ' by number. If the source columns hold text, sorting them directly would put 10
            ' before 9.
            dt.Columns.Add("IPipingTableKey", GetType(Global.System.Int32), "Convert(PipingTableKey, 'System.Int32')")
            dt.Columns.Add("IOrder", GetType(Global.System.Int32), "Convert(Order, 'System.Int32')")
            ' The empty filter selects every row. The sort order decides which row wins when two
            ' rows share a composite key.
            Dim drs() As DataRow = dt.Select("", "IPipingTableKey ASC,IOrder ASC")
            For Each dr As DataRow In drs
                Dim n As New FixedPiping_IMS()
                n.ReadFieldXML(dt, dr)
                ' For example, table key 12 with order 3 gives 12003. The ContainsKey check keeps
                ' the first row in sort order and skips later duplicates without notice. Entries
                ' already in the passed dictionary are never replaced.
                If dict.ContainsKey(n.PipingTableKey * 1000 + n.Order) = False Then
                    dict.Add(n.PipingTableKey * 1000 + n.Order, n)
                End If
            Next dr
        End If
    End Sub
#End Region

End Class
