''' <summary>
''' Extends the piping-table row with indoor unit connection checks: a formula length, an over-limit
''' flag, a capacity rank and a capacity range. Its ReadFieldXML fills the base columns first. Its
''' Load reads the Piping_IndoorunitConnect table, or the Piping_IndoorunitConnect_Rank table when
''' isRank is set. Rows go into a SortedDictionary keyed the same way as FixedPipingBase.Load,
''' PipingTableKey * 1000 + Order.
''' </summary>
Public Class FixedPiping_IndoorunitConnect
    Inherits FixedPipingBase

#Region "Field"
    '配管から取得したもの
    Protected _fromFS As Boolean = False
    ' 式で求めたLength
    Protected _checkLength As Decimal = Decimal.Zero
    ' Actual値がオーバーになったかのチェック
    Protected _checkOver As Boolean = False
    ' 容量ランク
    Protected _capacityRank As Decimal = Decimal.Zero
    ' 使用可能長さ(m)上限
    Protected _usableLengthLimit As Decimal = Decimal.Zero

    Private Const _xmlDataSetName As String = "04_Piping"
    Private Const _xmlTableName As String = "Piping_IndoorunitConnect"
    Private Const _xmlTableName_Rank As String = "Piping_IndoorunitConnect_Rank"

#End Region

#Region "Property"
    ''' <summary>
    ''' Declared over its own _fromFS, which hides the base FromFS. Both are read from the FromFS
    ''' column, so they hold the same value after ReadFieldXML.
    ''' </summary>
    Public ReadOnly Property FromFS() As Boolean
        Get
            Return _fromFS
        End Get
    End Property

    ''' <summary>
    ''' 式で求めたLengthを取得します
    ''' </summary>
    Public ReadOnly Property CheckLength() As Decimal
        Get
            Return _checkLength
        End Get
    End Property
    ''' <summary>
    ''' Actual値が規定内に収まったかのチェクを取得します
    ''' </summary>
    Public ReadOnly Property CheckOver() As Boolean
        Get
            Return _checkOver
        End Get
    End Property

    ''' <summary>
    ''' 容量ランクを取得します
    ''' </summary>
    Public ReadOnly Property CapacityRank() As Decimal
        Get
            Return _capacityRank
        End Get
    End Property

    ''' <summary>
    ''' 使用可能長さ(m)上限を取得します
    ''' </summary>
    Public ReadOnly Property UsableLengthLimit() As Decimal
        Get
            Return _usableLengthLimit
        End Get
    End Property

    ''' <summary>容量範囲 (not set by this program's data)</summary>
    Protected _capacityRange_0 As Decimal = Decimal.Zero
    Public ReadOnly Property CapacityRange_0() As Decimal
        Get
            Return _capacityRange_0
        End Get
    End Property
#End Region

#Region "Method"

    ''' <summary>
    ''' The base columns are read first. Only FromFS, CheckLength, CheckOver, CapacityRank and
    ''' CapacityRange_0 are added here.
    ''' </summary>
    Public Overrides Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        ' Must run first so that the shared columns and the key fields Load relies on are set.
        MyBase.ReadFieldXML(dt, dr)
        _fromFS = FixedDatas.ReadFixedDataBoolean(dt, dr, "FromFS", False)
        _checkLength = FixedDatas.ReadFixedDataDecimal(dt, dr, "CheckLength", Decimal.Zero)
        _checkOver = FixedDatas.ReadFixedDataBoolean(dt, dr, "CheckOver", False)
        _capacityRank = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityRank", Decimal.Zero)
        _capacityRange_0 = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityRange_0", Decimal.Zero)
    End Sub

    Public Shared Sub Load(ByRef dict As SortedDictionary(Of Integer, FixedPiping_IndoorunitConnect), ByVal xmlDataSets As List(Of DataSet), Optional ByVal isRank As Boolean = False)
        Dim ds As DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper())
        If (ds IsNot Nothing) Then
            ' isRank only selects which table is read; the dataset and the key scheme stay the
            ' same.
            If (ds.Tables.Contains(If(isRank, _xmlTableName_Rank, _xmlTableName))) Then
                Dim dt As DataTable = ds.Tables(If(isRank, _xmlTableName_Rank, _xmlTableName))
                ' Both sort keys get computed Int32 columns, so table keys and orders sort
                ' numerically, for example 2 before 10. Adding these columns again to the same
                ' table throws DuplicateNameException, so each table can be loaded only once.
                dt.Columns.Add("IPipingTableKey", GetType(Integer), "Convert(PipingTableKey, 'System.Int32')")
                dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")
                Dim rows() As DataRow = dt.Select("", "IPipingTableKey ASC,IOrder ASC")
                For Each dr As DataRow In rows
                    Dim pic As New FixedPiping_IndoorunitConnect
                    pic.ReadFieldXML(dt, dr)
                    ' アクセサリアイテムの連続番号で登録
                    If (Not dict.ContainsKey(pic.PipingTableKey * 1000 + pic.Order)) Then
                        ' As in FixedPipingBase, keys collide once Order reaches 1000, and the
                        ' first row in sort order is kept.
                        dict.Add((pic.PipingTableKey * 1000 + pic.Order), pic)
                    End If
                Next
            End If
        End If
    End Sub

#End Region

End Class
