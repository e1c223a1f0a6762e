''' <summary>
''' Holds one row of a piping-size table: for each capacity, the gas, discharge, liquid and balance
''' pipe sizes, refrigerant-charge lookup values, PMV flags, connection pipe sizes and limit
''' settings. ReadFieldXML copies a DataRow into these fields. The shared Load reads a named table
''' from a named DataSet, sorts its rows by table key and numeric order, and stores each new
''' instance in a SortedDictionary under PipingTableKey * 1000 + Order. Derived classes override
''' ReadFieldXML to add columns after calling this one, but Load itself always builds plain
''' FixedPipingBase instances.
''' </summary>
Public Class FixedPipingBase

#Region "Field"

    ' CoolDirect Iの組み合わせ配管径の表のKey
    Protected _pipingTableKey As Integer = 0
    ' 並び順
    Protected _order As Integer = 0
    ' 容量 [HP]
    Protected _capacityHP As Decimal = Decimal.Zero
    ' ガス管寸法
    Protected _gasPipesize As Decimal = Decimal.Zero
    ' 吐出(SUCTION)管寸法
    Protected _dischargeSize As Decimal = Decimal.Zero
    ' 液管寸法
    Protected _liquidsize As Decimal = Decimal.Zero
    ' 均油管寸法
    Protected _balancesize As Decimal = Decimal.Zero
    ' 冷媒量簡易選定表長さ
    Protected _refrigerantSaveLength As Decimal = Decimal.Zero
    ' 冷媒量簡易選定表高さ差
    Protected _refrigerantSaveH1 As Decimal = Decimal.Zero
    ' 冷媒量簡易選定表液管寸法
    Protected _refrigerantSaveLiquidSize As Decimal = Decimal.Zero
    ' PMV
    Protected _pmv As Boolean = False
    ' PMV逆
    Protected _reverseUP As Boolean = False
    ' PMV→DX、CoolDirect Ⅰユニット～PMV間配管（均油管）
    Protected _tCCPiping_ToDx_In As Decimal = Decimal.Zero
    ' PMV→DX、PMV～DX間配管（均油管）
    Protected _tCCPiping_ToDx_Out As Decimal = Decimal.Zero
    ' PMV→AHU、PMV～AHU間配管（均油管）
    Protected _tCCPiping_ToAHU As Decimal = Decimal.Zero
    ' AHU→PMV、AHU～PMV間配管（ガス管）
    Protected _tCCPiping_GasFromAHU As Decimal = Decimal.Zero
    ' PMVキット拡張機カバレッジ
    Protected _tCCPiping_Expander As Decimal = Decimal.Zero
    ' 配管テーブルのデフォルト
    Protected _isDefault As Boolean = False
    ' 液管サイズUP加算
    Protected _sizeupLiquid As Decimal = Decimal.Zero
    ' 室外機の容量(kW値)
    Protected _coolCapacity As Decimal = Decimal.Zero
    ' Lの数値（Lの値より室内機全体相当管長が長い場合に稼働率検討画面にてエラーをかける）
    Protected _liLimit As Decimal = Decimal.Zero
    ' 本来の数値（室内機全体相当管長が表から取得して設定されている場合）
    Protected _realLimit As Decimal = Decimal.Zero
    ' 設定された課すべき制限事項のタイプ
    Protected _realLimitType As Integer = 0
    ' ガス管計算にて、ダウンサイジングを行うための長さ
    Protected _sizedownGasLength As Decimal = Decimal.Zero
    ' ダウンサイジング対象の口径
    Protected _sizedownGas As Decimal = Decimal.Zero

#End Region

#Region "Property"

    ''' <summary>
    ''' CoolDirect Iの配管テーブルキーを取得します
    ''' </summary>
    Public ReadOnly Property PipingTableKey() As Integer
        Get
            Return _pipingTableKey
        End Get
    End Property

    ''' <summary>
    ''' 並び順を取得します
    ''' </summary>
    Public ReadOnly Property Order() As Integer
        Get
            Return _order
        End Get
    End Property

    ''' <summary>
    ''' 容量 [HP]を取得します
    ''' </summary>
    Public ReadOnly Property CapacityHP() As Decimal
        Get
            Return _capacityHP
        End Get
    End Property

    ''' <summary>
    ''' 室外機の容量(kW値)を取得します
    ''' </summary>
    Public ReadOnly Property CoolCapacity() As Decimal
        Get
            Return _coolCapacity
        End Get
    End Property

    ''' <summary>
    ''' ガス管寸法を取得します
    ''' </summary>
    Public ReadOnly Property GasPipesize() As Decimal
        Get
            Return _gasPipesize
        End Get
    End Property

    ''' <summary>
    ''' 吐出(SUCTION)管寸法を取得します
    ''' </summary>
    Public ReadOnly Property DischargeSize() As Decimal
        Get
            Return _dischargeSize
        End Get
    End Property

    ''' <summary>
    ''' 液管寸法を取得します
    ''' </summary>
    Public ReadOnly Property Liquidsize() As Decimal
        Get
            Return _liquidsize
        End Get
    End Property

    ''' <summary>
    ''' 均油管寸法を取得します
    ''' </summary>
    Public ReadOnly Property Balancesize() As Decimal
        Get
            Return _balancesize
        End Get
    End Property

    ''' <summary>
    ''' 冷媒量簡易選定表長さを取得します
    ''' </summary>
    Public ReadOnly Property RefrigerantSaveLength() As Decimal
        Get
            Return _refrigerantSaveLength
        End Get
    End Property

    ''' <summary>
    ''' 冷媒量簡易選定表高さ差を取得します
    ''' </summary>
    Public ReadOnly Property RefrigerantSaveH1() As Decimal
        Get
            Return _refrigerantSaveH1
        End Get
    End Property

    ''' <summary>
    ''' 冷媒量簡易選定表液管寸法を取得します
    ''' </summary>
    Public ReadOnly Property RefrigerantSaveLiquidSize() As Decimal
        Get
            Return _refrigerantSaveLiquidSize
        End Get
    End Property

    ''' <summary>
    ''' PMVであるかを取得します
    ''' </summary>
    Public ReadOnly Property PMV() As Boolean
        Get
            Return _pmv
        End Get
    End Property

    ''' <summary>
    ''' PMV逆であるかを取得します
    ''' </summary>
    Public ReadOnly Property ReverseUP() As Boolean
        Get
            Return _reverseUP
        End Get
    End Property

    Public ReadOnly Property TCCPiping_ToDx_In() As Decimal
        Get
            Return _tCCPiping_ToDx_In
        End Get
    End Property

    Public ReadOnly Property TCCPiping_ToDx_Out() As Decimal
        Get
            Return _tCCPiping_ToDx_Out
        End Get
    End Property

    Public ReadOnly Property TCCPiping_ToAHU() As Decimal
        Get
            Return _tCCPiping_ToAHU
        End Get
    End Property

    Public ReadOnly Property TCCPiping_GasFromAHU() As Decimal
        Get
            Return _tCCPiping_GasFromAHU
        End Get
    End Property

    Public ReadOnly Property TCCPiping_Expander() As Decimal
        Get
            Return _tCCPiping_Expander
        End Get
    End Property

    Public ReadOnly Property IsDefault() As Boolean
        Get
            Return _isDefault
        End Get
    End Property

    Public ReadOnly Property SizeupLiquid() As Decimal
        Get
            Return _sizeupLiquid
        End Get
    End Property

    Public ReadOnly Property LiLimit() As Decimal
        Get
            Return _liLimit
        End Get
    End Property

    Public ReadOnly Property RealLimit() As Decimal
        Get
            Return _realLimit
        End Get
    End Property

    Public ReadOnly Property RealLimitType() As GlobalModule.BtoBLimitTypes
        Get
            ' The stored integer is cast without a range check. A value that matches no
            ' BtoBLimitTypes member is returned as that raw number in enum form. 0 is the value
            ' before loading and the default passed to the reader.
            Return CType(_realLimitType, GlobalModule.BtoBLimitTypes)
        End Get
    End Property

    Public ReadOnly Property SizedownGasLength() As Decimal
        Get
            Return _sizedownGasLength
        End Get
    End Property

    Public ReadOnly Property SizedownGas() As Decimal
        Get
            Return _sizedownGas
        End Get
    End Property

    ' FromFS and IsSizeup columns: not set by this program's data.
    Protected _baseFromFS As Boolean = False
    ''' <summary>
    ''' Filled from the FromFS column by ReadFieldXML. FixedPiping_IndoorunitConnect declares its
    ''' own FromFS over a separate field read from the same column, so which property runs depends
    ''' on the static type of the reference.
    ''' </summary>
    Public ReadOnly Property FromFS() As Boolean
        Get
            Return _baseFromFS
        End Get
    End Property

    Protected _isSizeup As Boolean = False
    ''' <summary>
    ''' Filled from the IsSizeup column by ReadFieldXML.
    ''' </summary>
    Public ReadOnly Property IsSizeup() As Boolean
        Get
            Return _isSizeup
        End Get
    End Property

#End Region

#Region "Method"

    ''' <summary>
    ''' Overridable so derived tables can read extra columns. Overrides must call this first so the
    ''' shared columns are filled. Each reader gets a default equal to the field's initializer.
    ''' </summary>
    Public Overridable Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        ' PipingTableKey and Order together form the dictionary key that Load builds.
        _pipingTableKey = FixedDatas.ReadFixedDataInteger(dt, dr, "PipingTableKey", 0)
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        _capacityHP = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityHP", Decimal.Zero)
        _coolCapacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolCapacity", Decimal.Zero)
        _gasPipesize = FixedDatas.ReadFixedDataDecimal(dt, dr, "GasPipesize", Decimal.Zero)
        _dischargeSize = FixedDatas.ReadFixedDataDecimal(dt, dr, "DischargeSize", Decimal.Zero)
        _liquidsize = FixedDatas.ReadFixedDataDecimal(dt, dr, "Liquidsize", Decimal.Zero)
        _balancesize = FixedDatas.ReadFixedDataDecimal(dt, dr, "Balancesize", Decimal.Zero)
        _refrigerantSaveLength = FixedDatas.ReadFixedDataDecimal(dt, dr, "RefrigerantSaveLength", Decimal.Zero)
        _refrigerantSaveH1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "RefrigerantSaveH1", Decimal.Zero)
        _refrigerantSaveLiquidSize = FixedDatas.ReadFixedDataDecimal(dt, dr, "RefrigerantSaveLiquidSize", Decimal.Zero)
        _pmv = FixedDatas.ReadFixedDataBoolean(dt, dr, "PMV", False)
        _reverseUP = FixedDatas.ReadFixedDataBoolean(dt, dr, "ReverseUP", False)
        _tCCPiping_ToDx_In = FixedDatas.ReadFixedDataDecimal(dt, dr, "TCCPiping_ToDx_In", Decimal.Zero)
        _tCCPiping_ToDx_Out = FixedDatas.ReadFixedDataDecimal(dt, dr, "TCCPiping_ToDx_Out", Decimal.Zero)
        _tCCPiping_ToAHU = FixedDatas.ReadFixedDataDecimal(dt, dr, "TCCPiping_ToAHU", Decimal.Zero)
        _tCCPiping_GasFromAHU = FixedDatas.ReadFixedDataDecimal(dt, dr, "TCCPiping_GasFromAHU", Decimal.Zero)
        _tCCPiping_Expander = FixedDatas.ReadFixedDataDecimal(dt, dr, "TCCPiping_Expander", Decimal.Zero)
        _isDefault = FixedDatas.ReadFixedDataBoolean(dt, dr, "IsDefault", False)
        _sizeupLiquid = FixedDatas.ReadFixedDataDecimal(dt, dr, "SizeupLiquid", Decimal.Zero)
        _realLimit = FixedDatas.ReadFixedDataDecimal(dt, dr, "RealLimit", Decimal.Zero)
        ' Stored as a raw integer and turned into BtoBLimitTypes only by RealLimitType.
        _realLimitType = FixedDatas.ReadFixedDataInteger(dt, dr, "RealLimitType", 0)
        _sizedownGasLength = FixedDatas.ReadFixedDataDecimal(dt, dr, "SizedownGasLength", Decimal.Zero)
        _sizedownGas = FixedDatas.ReadFixedDataDecimal(dt, dr, "SizedownGas", Decimal.Zero)
        _baseFromFS = FixedDatas.ReadFixedDataBoolean(dt, dr, "FromFS", False)
        _isSizeup = FixedDatas.ReadFixedDataBoolean(dt, dr, "IsSizeup", False)
    End Sub

    ''' <summary>
    ''' dict is filled in place. Existing entries are kept and a key already present is skipped, so
    ''' the first row for a table key and order wins, across calls as well.
    ''' </summary>
    Public Shared Sub Load(ByRef dict As SortedDictionary(Of Integer, FixedPipingBase), ByVal xmlDataSets As List(Of DataSet), ByVal dataSetName As String, ByVal tableName As String)
        ' The dataset name is compared in upper case on both sides, so the match ignores case. A
        ' missing dataset or table leaves dict untouched.
        Dim ds As DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper() = dataSetName.ToUpper())
        If (ds IsNot Nothing) Then
            If (ds.Tables.Contains(tableName)) Then
                Dim dt As DataTable = ds.Tables(tableName)
                ' A computed Int32 copy of Order makes the sort numeric; as text, orders 2 and 10
                ' would sort as 10, 2. The column is added to the table itself. A second Load
                ' against the same DataTable would try to add IOrder again, and
                ' DataColumnCollection rejects duplicate names.
                dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")
                ' The empty filter selects every row. Rows sort on PipingTableKey in that column's
                ' own type, then on IOrder.
                Dim rows() As DataRow = dt.Select("", "PipingTableKey ASC,IOrder ASC")
                For Each dr As DataRow In rows
                    ' A fresh instance is needed for each row, since the dictionary keeps a
                    ' reference to each one.
                    Dim fpidc As New FixedPipingBase
                    fpidc.ReadFieldXML(dt, dr)
                    ' アクセサリアイテムの連続番号で登録
                    If (Not dict.ContainsKey(fpidc._pipingTableKey * 1000 + fpidc._order)) Then
                        ' The composite key keeps tables apart only while Order stays within
                        ' 0..999. Table 3 order 12 gives 3012, but table 3 order 1005 and table 4
                        ' order 5 both give 4005, and the second of those rows in sort order is
                        ' dropped.
                        dict.Add((fpidc._pipingTableKey * 1000 + fpidc._order), fpidc)
                    End If
                Next
            End If
        End If
    End Sub

#End Region

End Class
