''' <summary>
''' Loads the rows of the ListViewOrders table in the 03_Accessories data set into a keyed
''' collection of read-only records, one record per row. FixedListViewOrders finds the data set by
''' name, ignoring case, and adds a numeric sort column. It then walks the rows in ascending Order,
''' and each new item returned by Add is filled by its own ReadFieldXML. SetLanguageText can later
''' replace an item's name with localized text looked up by its text ID, so it must run after
''' ReadFieldXML has set that ID.
''' </summary>
<Serializable()> _
Public Class FixedListViewOrder
    Inherits DataFixedKeyObjectItemBase(Of FixedListViewOrders, Integer, FixedListViewOrder)

    Protected _order As Integer
    Public ReadOnly Property [Order]() As Integer
        Get
            Return _order
        End Get
    End Property

    ''' <summary>
    ''' 表示テキストコード
    ''' </summary>
    ''' <remarks></remarks>
    Protected _textID As Integer
    ''' <summary>
    ''' 表示テキストコード
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property TextID() As Integer
        Get
            Return _textID
        End Get
    End Property

    ''' <summary>
    ''' 種類または型式漢字文字列
    ''' </summary>
    ''' <remarks></remarks>
    Protected _name As String
    ''' <summary>
    ''' 種類または型式漢字文字列
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    ''' <summary>
    ''' 種類
    ''' </summary>
    ''' <remarks></remarks>
    Protected _typeKey As Integer
    ''' <summary>
    ''' 種類
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property TypeKey() As Integer
        Get
            Return _typeKey
        End Get
    End Property

    ''' <summary>
    ''' 分岐数
    ''' </summary>
    ''' <remarks></remarks>
    Protected _branchCount As Integer
    ''' <summary>
    ''' 分岐数
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property BranchCount() As Integer
        Get
            Return _branchCount
        End Get
    End Property

    ''' <summary>
    ''' FS制御マルチ室内機フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Protected _fSSeriesKey As Integer
    ''' <summary>
    ''' FS制御マルチ室内機フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property FSSeriesKey() As Integer
        Get
            Return _fSSeriesKey
        End Get
    End Property

    '''/////////////////////////////////////////////////////////////////////
    ''' <summary>
    ''' コンストラクタコンストラクタ
    ''' </summary>
    '''/////////////////////////////////////////////////////////////////////
    Public Sub New(ByVal ownerCollection As FixedListViewOrders, ByVal key As Integer)
        MyBase.New(ownerCollection, key)

        ' These defaults hold until ReadFieldXML runs, so an item created only by key reports
        ' zeros and an empty name.
        _order = 0
        _textID = 0
        _name = ""
        _typeKey = 0
        _branchCount = 0
        _fSSeriesKey = 0
    End Sub

    '''/////////////////////////////////////////////////////////////////////
    ''' <summary>
    ''' XMLデータテーブルからデータを取得してフィールドに格納します
    ''' </summary>
    ''' <param name="dr">データ元となるデータ行</param>
    '''/////////////////////////////////////////////////////////////////////
    Public Sub ReadFieldXML(ByRef dt As System.Data.DataTable, ByVal dr As System.Data.DataRow)
        ' Each column is read with a default of 0 or an empty string through the FixedDatas
        ' helpers. The Name read here is the fallback text, which SetLanguageText replaces only
        ' when the dictionary has an entry for this item's text ID.
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        _textID = FixedDatas.ReadFixedDataInteger(dt, dr, "TextID", 0)
        _name = FixedDatas.ReadFixedDataString(dt, dr, "Name", "")
        _typeKey = FixedDatas.ReadFixedDataInteger(dt, dr, "TypeKey", 0)
        _branchCount = FixedDatas.ReadFixedDataInteger(dt, dr, "BranchCount", 0)
        _fSSeriesKey = FixedDatas.ReadFixedDataInteger(dt, dr, "FSSeriesKey", 0)
    End Sub

    '''/////////////////////////////////////////////////////////////////////
    ''' <summary>
    ''' 辞書にある言語名称をプロパティにセットする
    ''' </summary>
    ''' <param name="lang">セットする言語</param>
    '''/////////////////////////////////////////////////////////////////////
    Public Sub SetLanguageText(ByVal lang As LanguageKeys)
        ' The XML name stays in place when the shared dictionary is Nothing or lacks this text ID.
        ' For example, a TextID of 0 keeps the Name column's text unless the dictionary also holds
        ' key 0.
        If FixedDatas.Text_Dictionary Is Nothing = False AndAlso FixedDatas.Text_Dictionary.ContainsKey(_textID) = True Then
            _name = FixedDatas.Text_Dictionary(_textID).Text(lang)
        End If
    End Sub

End Class

Public Class FixedListViewOrders
    Inherits DataFixedKeyCollectionBase(Of FixedListViewOrders, Integer, FixedListViewOrder)

    Private Const _xmlDataSetName As String = "03_Accessories"
    Private Const _xmlTableName As String = "ListViewOrders"

    ''' <summary>
    ''' コンストラクタコンストラクタ
    ''' </summary>
    ''' <param name="xmlDataSets">CommonInformationクラスで保持しているdataTable</param>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' The data set name is matched by upper-casing both sides. When no data set or table
        ' matches, the collection is left empty.
        Dim ds As System.Data.DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If ds Is Nothing = False AndAlso ds.Tables.Contains(_xmlTableName) Then
            Dim dt As System.Data.DataTable = ds.Tables(_xmlTableName)
            ' Order is converted to Int32 in a computed column so that the Select below sorts by
            ' number. If Order holds text, "2" and "10" come out as 2 then 10, whereas a string
            ' sort would put "10" first. Adding a column with this name twice to the same
            ' DataTable throws, so this constructor can run only once per loaded table.
            dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")
            For Each dr As DataRow In dt.Select("", "IOrder ASC")
                ' Add returns the new item for the Key column, and the row's fields are read into
                ' it. Items therefore enter the collection in ascending Order.
                Add(CInt(dr("Key"))).ReadFieldXML(dt, dr)
            Next
        End If
    End Sub

    ''' <summary>
    ''' 全てのデータを読み込んだ後でコレクション内の各項目の別要素への参照を解決します
    ''' </summary>
    Public Sub ReLinkRelation()

    End Sub

    '''/////////////////////////////////////////////////////////////////////
    ''' <summary>
    ''' キーを指定して項目を新規作成します
    ''' </summary>
    ''' <param name="key">作成するオブジェクトのキー</param>
    ''' <remarks>アイテムを新規作成する処理をここに記述します</remarks>
    '''/////////////////////////////////////////////////////////////////////
    Protected Overloads Overrides Function CreateItem(ByVal key As Integer) As Object
        ' Builds an empty item bound to this collection and key. Its fields stay at the
        ' constructor defaults until ReadFieldXML runs.
        Return New FixedListViewOrder(Me, key)
    End Function

End Class
