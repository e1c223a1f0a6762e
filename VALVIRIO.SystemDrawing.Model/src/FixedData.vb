''' <summary>
''' 室内機で使用するオプションクラス
''' </summary>
<Serializable()> _
Public Class FixedIndoorUnitsAddRef

    'IndoorUnits_AddRefrigerantの構成名
    Private Const _xmlDataSetName As String = "04_Piping"
    ''' <summary>
    ''' Table read from the "04_Piping" data set; Load matches the data set name without regard to
    ''' case, but this table name is passed to Tables.Contains and Tables(...) exactly as written.
    ''' </summary>
    Private Const _xmlTableName As String = "IndoorUnitsAddRefrigerant"

    ''' <summary>追加チャージパターン</summary>
    Protected _addChargePattern As GlobalModule.AddChargePatternKeys
    ''' <summary>順番</summary>
    Protected _order As Integer = 0
    ''' <summary>定格冷房能力なので必ずcode</summary>
    Protected _totalCapacityCode As Decimal = Decimal.Zero
    ''' <summary>定格冷房能力なので必ずcode</summary>
    Protected _totalCapacityRank As Integer = 0
    ''' <summary>最小接続台数</summary>
    Protected _minUnits As Integer = 0
    ''' <summary>最大接続台数</summary>
    Protected _maxUnits As Integer = 0
    ''' <summary>追加チャージ量</summary>
    Protected _addChargeRefrigerant As Decimal = Decimal.Zero

    '追加チャージパターン
    Public ReadOnly Property AddChargePattern() As GlobalModule.AddChargePatternKeys
        Get
            Return _addChargePattern
        End Get
    End Property

    '順番
    Public ReadOnly Property Order() As Integer
        Get
            Return _order
        End Get
    End Property

    '定格冷房能力なので必ずcode
    Public ReadOnly Property TotalCapacityCode() As Decimal
        Get
            Return _totalCapacityCode
        End Get
    End Property

    '定格冷房能力なので必ずcode
    Public ReadOnly Property TotalCapacityRank() As Integer
        Get
            Return _totalCapacityRank
        End Get
    End Property

    '最小接続台数
    Public ReadOnly Property MinUnits() As Integer
        Get
            Return _minUnits
        End Get
    End Property

    '最大接続台数
    Public ReadOnly Property MaxUnits() As Integer
        Get
            Return _maxUnits
        End Get
    End Property

    '追加チャージ量
    Public ReadOnly Property AddChargeRefrigerant() As Decimal
        Get
            Return _addChargeRefrigerant
        End Get
    End Property

    ''' <summary>
    ''' XMLのDataSet(DataTable)の読込み
    ''' </summary>
    ''' <param name="dt">読込むDataSet(DataTable)</param>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        'Propertyの設定
        _addChargePattern = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "AddChargePattern", 0), GlobalModule.AddChargePatternKeys)
        ' Each column is read through the FixedDatas helpers with an explicit fallback (0 or
        ' Decimal.Zero). A zero in any of these fields therefore cannot be told apart from a value
        ' that was stored as zero.
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        _totalCapacityCode = FixedDatas.ReadFixedDataDecimal(dt, dr, "TotalCapacityCode", Decimal.Zero)
        _totalCapacityRank = FixedDatas.ReadFixedDataInteger(dt, dr, "TotalCapacityRank", 0)
        _minUnits = FixedDatas.ReadFixedDataInteger(dt, dr, "MinUnits", 0)
        _maxUnits = FixedDatas.ReadFixedDataInteger(dt, dr, "MaxUnits", 0)
        _addChargeRefrigerant = FixedDatas.ReadFixedDataDecimal(dt, dr, "AddChargeRefrigerant", Decimal.Zero)
    End Sub

    ''' <summary>
    ''' XMLのDataSet(DataTable)の読込み
    ''' </summary>
    Public Shared Sub Load(ByRef dict As SortedDictionary(Of Integer, FixedIndoorUnitsAddRef), ByVal xmlDataSets As List(Of DataSet))
        ' Both names are upper-cased before comparing, so "04_piping" also matches. Find returns
        ' Nothing when no data set matches, and the method then leaves dict exactly as it was.
        Dim xmlDataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper())
        If xmlDataSet Is Nothing Then Exit Sub

        ' If the table is absent, nothing is added and no error is raised.
        If xmlDataSet.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = xmlDataSet.Tables(_xmlTableName)
            For Each r As DataRow In dt.Rows    'Select()じゃ無理
                ' A fresh instance is made for each row, so entries already in dict are never
                ' overwritten by later rows.
                Dim item As FixedIndoorUnitsAddRef = New FixedIndoorUnitsAddRef
                item.ReadFieldXML(dt, r)
                ' The key packs pattern and order into one integer: pattern 2 with order 5 gives
                ' 2*1000+5 = 2005. Because dict is a SortedDictionary, entries iterate by pattern
                ' first and then by order. Pairs stay distinct only while Order is between 0 and
                ' 999; for example, pattern 1 with order 1000 also gives 2000, the same as pattern
                ' 2 with order 0.
                Dim key As Integer = CInt(item._addChargePattern) * 1000 + item._order
                ' The first row with a given key wins, and later duplicates are dropped silently.
                ' dict is appended to and not cleared, so entries from an earlier Load call also
                ' take precedence over new rows.
                If Not dict.ContainsKey(key) Then
                    dict.Add(key, item)
                End If
            Next
        End If
    End Sub

End Class

''' <summary>
''' リーク検知器インターフェイスクラス
''' </summary>
Public Class FixedLeakDetectorIF
    Inherits DataFixedKeyObjectItemBase(Of FixedLeakDetectorIFs, Integer, FixedLeakDetectorIF)

    ''' <summary>リーク検知器インターフェイス種別名</summary>
    Protected _typeName As String = ""
    ''' <summary>リーク検知器インターフェイスのモデル名</summary>
    Protected _modelName As String = ""
    ''' <summary>リーク検知器インターフェイス本体キー</summary>
    Protected _ldKey As Integer
    ''' <summary>リーク検知器インターフェイス本体オプション</summary>
    Protected _ld As FixedIndoorUnit_Option
    ''' <summary>attach可能オプション</summary>
    Protected _options As Dictionary(Of Integer, FixedIndoorUnit_Option) = Nothing
    ''' <summary>非表示フラグ</summary>
    Protected _hideFlag As Boolean = False
    ''' <summary>対応システムデータコレクション</summary>
    Protected _systemDivisions As Dictionary(Of Integer, Object)
    ''' <summary>図面取込み時の付加使用品イメージ名</summary>
    Protected _imageName As String
    ''' <summary>旧Cad図面作成時に付加使用品を回す必要がある場合、Cad図面の接続管に記載する文字列</summary>
    Protected _cadNameSys As String
    ''' <summary>説明テキストID</summary>
    Protected _descriptionTextID As Integer = 0
    ''' <summary>説明</summary>
    Protected _description As String

    'コンストラクタ
    Public Sub New(ByVal ownerCollection As FixedLeakDetectorIFs, ByVal key As Integer)
        ' The owner collection and key are handed to the base item. All other fields keep their
        ' initial values until ReadFieldXML runs.
        Call MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>リーク検知器インターフェイス種別名称</summary>
    Public ReadOnly Property TypeName() As String
        Get
            Return _typeName
        End Get
    End Property

    ''' <summary>リーク検知器インターフェイスのモデル名</summary>
    Public ReadOnly Property ModelName() As String
        Get
            Return _modelName
        End Get
    End Property

    ''' <summary>リーク検知器インターフェイス本体</summary>
    Public ReadOnly Property LDKey() As String
        Get
            ' Returns the integer key as text, for example 12 gives "12". Before ReadFieldXML
            ' runs, it returns "0".
            Return CStr(_ldKey)
        End Get
    End Property

    ''' <summary>リーク検知器インターフェイス本体</summary>
    Public ReadOnly Property LeakDetector() As FixedIndoorUnit_Option
        Get
            ' Stays Nothing until ReLinkRelation finds an option with this key whose
            ' IsLeakDetector is true.
            Return _ld
        End Get
    End Property

    ''' <summary>attach可能オプション</summary>
    Public ReadOnly Property Options() As Dictionary(Of Integer, FixedIndoorUnit_Option)
        Get
            ' Is Nothing before ReadFieldXML. After it, the keys are set but each value is Nothing
            ' until ReLinkRelation fills the ones it can resolve.
            Return _options
        End Get
    End Property

    ''' <summary>非表示フラグ</summary>
    Public ReadOnly Property HideFlag() As Boolean
        Get
            Return _hideFlag
        End Get
    End Property

    ''' <summary>対応システムデータコレクション</summary>
    Public ReadOnly Property SystemDivisions() As Dictionary(Of Integer, Object)
        Get
            ' Values are typed Object. They are Nothing until ReLinkRelation replaces them with
            ' entries from FixedDatas.SystemDivisions.
            Return _systemDivisions
        End Get
    End Property

    ''' <summary>図面取込み時の付加使用品イメージ名</summary>
    Public ReadOnly Property ImageName() As String
        Get
            Return _imageName
        End Get
    End Property

    ''' <summary>旧Cad図面作成時に付加使用品を回す必要がある場合、Cad図面の接続管に記載する文字列</summary>
    Public ReadOnly Property CadNameSys() As String
        Get
            Return _cadNameSys
        End Get
    End Property

    ''' <summary>説明テキストID</summary>
    Public ReadOnly Property DescriptionTextID() As Integer
        Get
            Return _descriptionTextID
        End Get
    End Property

    ''' <summary>説明</summary>
    Public ReadOnly Property Description() As String
        Get
            Return _description
        End Get
    End Property

    ''' <summary>
    ''' XMLのDataSet(DataTable)の読込み
    ''' </summary>
    ''' <param name="dt">読込むDataSet(DataTable)</param>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        'Propertyの設定
        _typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        _modelName = FixedDatas.ReadFixedDataString(dt, dr, "ModelName", "")
        ' CInt converts the column text directly, so every row needs an LDKey that converts to an
        ' integer. CInt of the empty fallback string throws InvalidCastException.
        _ldKey = CInt(FixedDatas.ReadFixedDataString(dt, dr, "LDKey", ""))
        ' A new dictionary replaces any previous one, so reading a row twice does not merge option
        ' lists.
        _options = New Dictionary(Of Integer, FixedIndoorUnit_Option)()
        ' Split on commas, for example "3,7,,7,x" gives "3","7","","7","x". The loop keeps 3 and
        ' 7, skips the second 7, and drops the blank and the non-numeric entry. An empty column
        ' splits to a single empty string, which leaves _options empty.
        Dim splitOptionKeys() As String = Split(FixedDatas.ReadFixedDataString(dt, dr, "OptionKeys", ""), ",")
        For Each s As String In splitOptionKeys
            Dim i As Integer = 0
            If Integer.TryParse(s, i) Then
                ' Duplicate numbers in the list are skipped, so the first occurrence decides
                ' membership.
                If _options.ContainsKey(i) = False Then _options.Add(i, Nothing)
            End If
        Next
        _hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        _systemDivisions = New Dictionary(Of Integer, Object)()
        Dim splitSystemDivisionKeys() As String = Split(FixedDatas.ReadFixedDataString(dt, dr, "SystemDivisionKeys", ""), ",")
        For Each s As String In splitSystemDivisionKeys
            Dim i As Integer = 0
            If Integer.TryParse(s, i) Then
                ' Blanks and non-numbers are skipped just as in the option list. Dictionary.Add
                ' throws ArgumentException if the same division number appears twice in
                ' SystemDivisionKeys. CInt(s) yields the same value that TryParse put in i.
                _systemDivisions.Add(CInt(s), Nothing)
            End If
        Next
        _imageName = FixedDatas.ReadFixedDataString(dt, dr, "ImageName", "")
        _cadNameSys = FixedDatas.ReadFixedDataString(dt, dr, "CadNameSys", "")
        _descriptionTextID = FixedDatas.ReadFixedDataInteger(dt, dr, "DescriptionTextID", 0)
        _description = FixedDatas.ReadFixedDataString(dt, dr, "Description", "")
    End Sub

    ''' <summary>
    ''' Resolves the keys stored by ReadFieldXML into shared objects, so it must run after
    ''' ReadFieldXML has created _options and _systemDivisions. It must also run after
    ''' FixedDatas.IndoorUnit_Options and FixedDatas.SystemDivisions have been loaded, or every
    ''' lookup misses.
    ''' </summary>
    Public Sub ReLinkRelation()
        Dim t As FixedIndoorUnit_Option
        ' If the key is unknown or the option is not flagged as a leak detector, _ld keeps its
        ' previous value, which is Nothing on a first call.
        If FixedDatas.IndoorUnit_Options.Contains(_ldKey) Then
            t = FixedDatas.IndoorUnit_Options.Item(_ldKey)
            If t.IsLeakDetector Then
                _ld = t
            End If
        End If

        ' ToList copies the keys first, so the loop walks a fixed list while values in the same
        ' dictionary are overwritten.
        For Each k As Integer In _options.Keys.ToList
            If FixedDatas.IndoorUnit_Options.Contains(k) Then
                ' Keys with no matching option keep a Nothing value, so callers iterating Options
                ' must allow for Nothing entries.
                _options(k) = FixedDatas.IndoorUnit_Options.Item(k)
            End If
        Next

        For Each k As Integer In _systemDivisions.Keys.ToList
            If FixedDatas.SystemDivisions.Contains(k) Then
                ' Unresolved division keys likewise keep Nothing as their value.
                _systemDivisions(k) = FixedDatas.SystemDivisions.Item(k)
            End If
        Next

    End Sub

    ' 多言語対応テキスト情報の設定
    Public Sub SetLanguageText(ByVal lang As GlobalModule.LanguageKeys)
        ' When the text dictionary has not been loaded, Description keeps the text read from the
        ' Description column.
        If FixedDatas.Text_Dictionary Is Nothing Then Exit Sub
        ' An ID not present in the dictionary leaves the column text in place. This includes the
        ' fallback ID 0, unless the dictionary holds an entry for 0.
        If FixedDatas.Text_Dictionary.ContainsKey(_descriptionTextID) Then _
            _description = FixedDatas.Text_Dictionary.Item(_descriptionTextID).Text(lang)
    End Sub

End Class
