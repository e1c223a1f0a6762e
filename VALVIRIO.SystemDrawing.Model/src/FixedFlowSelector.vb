''' <summary>流量切換機構(素)のマスターデータ項目オブジェクトクラス</summary>
''' <remarks></remarks>
<Serializable()>
Public Class FixedFlowSelector
    Inherits DataFixedKeyObjectItemBase(Of FixedFlowSelectors, Integer, FixedFlowSelector)
#Region "変数領域"
#Region "CSV"
    ''' <summary>Multi/標準フラグ</summary>
    Protected _isMulti As Boolean = False
#End Region

#Region "XML"
    ''' <summary>分岐数</summary>
    Protected _branchCount As Integer = 0
    ''' <summary>能力(馬力)</summary>
    Protected _capacityHP As Decimal = Decimal.Zero
    ''' <summary>最大接続IU台数</summary>
    Protected _maxIUCount As Integer = 0
    ''' <summary>分岐タイプ</summary>
    Protected _typeName As String = ""
    ''' <summary>型式</summary>
    Protected _model As String = ""
    ''' <summary>型式シリーズキー</summary>
    Protected _seriesKey As Integer = 0
    ''' <summary>製品系</summary>
    Protected _secondRegions As New List(Of Integer)
    ''' <summary>冷暖フラグ(0:暖専、1:冷暖共、2:冷専)</summary>
    Protected _cycle As New List(Of Integer)
    ''' <summary>無効フラグ</summary>
    Protected _hideFlag As Boolean = False
    ''' <summary>図形ファイル名</summary>
    Protected _imageName As String = ""
    ''' <summary>説明用テキストID</summary>
    Protected _descriptionTextID As Integer = 0
    ''' <summary>説明</summary>
    Protected _description As String
#Region "システム、又はユーザー選択項目"
#End Region

    '----- kW追加項目(2012/10/25) -----'
    ''' <summary>冷房時定格能力[kW]</summary>
    Protected _coolCapacity As Decimal = Decimal.Zero
    ''' <summary>並び替え順</summary>
    Protected _order As Integer = 0

    ' 2014/12/10 メーカー統合対応 追加項目 -->
    ''' <summary>配管ループが分割される4ポート間隔をセットした一覧</summary>
    Protected _divisionKeys As List(Of Integer) = Nothing
    ' 2014/12/10 メーカー統合対応 追加項目 <--

    '----- kW追加項目 -END -----'
#End Region

    ''' <summary>流量選択器外径寸法(液)</summary>
    Protected _crossSectionLiquid As Decimal = Decimal.Zero
    ''' <summary>流量選択器外径寸法(ガス)</summary>
    Protected _crossSectionGas As Decimal = Decimal.Zero

#Region "リレーションXML"

    ''' <summary>
    ''' モデルに対して接続可能な流量切換器リスト
    ''' </summary>
    ''' <remarks></remarks>
    Protected _lds As Dictionary(Of Integer, FixedIndoorUnit_Option) = Nothing

#End Region

#End Region

#Region "プロパティ領域"
    ''' <summary>Multi/標準フラグ</summary>
    Public ReadOnly Property IsMulti() As Boolean
        Get
            ' Comes from the "isMulti" column in ReadFieldXML and stays False when the row gives
            ' no value, because False is the fallback passed to the reader.
            Return _isMulti
        End Get
    End Property

    ''' <summary>分岐数</summary>
    Public ReadOnly Property BranchCount() As Integer
        Get
            ' Comes from the "BranchCount" column and falls back to 0. Is5SeriesKey compares its
            ' argument against this value.
            Return _branchCount
        End Get
    End Property

    ''' <summary>能力(馬力)</summary>
    Public ReadOnly Property CapacityHP() As Decimal
        Get
            ' The horsepower capacity of the selector, read from "CapacityHP"; it is Decimal.Zero
            ' when the column gives nothing.
            Return _capacityHP
        End Get
    End Property

    ''' <summary> 最大接続IU台数 </summary>
    Public ReadOnly Property MaxIUCount() As Integer
        Get
            ' Read from the "MaxIUcount" column, whose name differs in case from the property.
            Return _maxIUCount
        End Get
    End Property

    ''' <summary>分岐タイプ</summary>
    Public ReadOnly Property TypeName() As String
        Get
            Return _typeName
        End Get
    End Property

    ''' <summary>型式</summary>
    Public ReadOnly Property Model() As String
        Get
            ' Holds the same field that ModelName returns, so the two properties always agree.
            Return _model
        End Get
    End Property

    ''' <summary>型式シリーズキー</summary>
    Public ReadOnly Property SeriesKey() As Integer
        Get
            ' Integer read from "SeriesKey"; Is1SeriesKey tests it against an FsSeriesKey value.
            Return _seriesKey
        End Get
    End Property

    ''' <summary>3管フラグ (not set by this program's data)</summary>
    Protected _is3way As Integer = 0
    ''' <summary>
    ''' Filled by ReadFieldXML from the "is3way" column as an Integer, with 0 when absent.
    ''' </summary>
    Public ReadOnly Property is3way() As Integer
        Get
            Return _is3way
        End Get
    End Property

    ''' <summary>True when the selector belongs to the given series.</summary>
    Public Function Is1SeriesKey(ByVal series As FsSeriesKey) As Boolean
        ' The enum argument is compared to the stored integer key by value. For example, a stored
        ' key of 2 matches any FsSeriesKey member whose underlying value is 2.
        Return _seriesKey = series
    End Function

    ''' <summary>True when the multi selector has the given number of branches (4, 6, 8 or 12).</summary>
    Public Function Is5SeriesKey(ByVal kind As Integer) As Boolean
        ' Plain equality on the stored branch count. For example, a selector read with BranchCount
        ' 6 returns True only for kind = 6.
        Return _branchCount = kind
    End Function

    ''' <summary>製品系</summary>
    Public ReadOnly Property SecondRegions() As List(Of Integer)
        Get
            ' Returns the list object itself, so callers that modify it change this item.
            ' ReadFieldXML replaces it with a new list, so a reference taken before a reload keeps
            ' the old contents.
            Return _secondRegions
        End Get
    End Property

    ''' <summary>冷暖フラグ(0:暖専、1:冷暖共、2:冷専)</summary>
    Public ReadOnly Property Cycle() As List(Of Integer)
        Get
            ' Same sharing rule as SecondRegions. Each reload builds a fresh list, so older
            ' references do not see new values.
            Return _cycle
        End Get
    End Property

    ''' <summary>無効フラグ</summary>
    Public ReadOnly Property HideFlag() As Boolean
        Get
            Return _hideFlag
        End Get
    End Property

    ''' <summary>図形ファイル名</summary>
    Public ReadOnly Property ImageName() As String
        Get
            Return _imageName
        End Get
    End Property

    ''' <summary>型式テキストID[システム]</summary>
    Public ReadOnly Property DescriptionTextID() As Integer
        Get
            Return _descriptionTextID
        End Get
    End Property

    ''' <summary>型式テキスト[システム]</summary>
    Public ReadOnly Property Description() As String
        Get
            Return _description
        End Get
    End Property

    '----- kW追加項目(2012/10/25) -----'
    ''' <summary>
    ''' 容量切替フラグ(False:馬力モード, True:kWモード)
    ''' </summary>
    ''' <value></value>
    ''' <returns>容量切替フラグ</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IskW() As Boolean
        Get
            ' kW mode is decided from the key alone, not from which table the row was loaded from.
            ' A key of 10001 gives True, and 10000 or below gives False.
            If _key > 10000 Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>冷房時定格能力 [kW]</summary>
    Public ReadOnly Property CoolCapacity() As Decimal
        Get
            Return _coolCapacity
        End Get
    End Property

    ''' <summary>並び替え順</summary>
    Public ReadOnly Property Order() As Integer
        Get
            Return _order
        End Get
    End Property
    '----- kW追加項目 -END -----'

    ' 2014/12/10 メーカー統合対応 [プロパティ]追加 -->
    ''' <summary>
    ''' 配管ループが分割される4ポート間隔をセットした一覧
    ''' </summary>
    Public ReadOnly Property DivisionKeys() As List(Of Integer)
        Get
            ' This list is created once in the constructor and cleared and refilled in place on
            ' each load. References held by callers therefore see reloaded contents, unlike
            ' SecondRegions and Cycle.
            Return _divisionKeys
        End Get
    End Property
    ' 2014/12/10 メーカー統合対応 [プロパティ]追加 <--

    ''' <summary>流量選択器外径寸法(液)</summary>
    Public ReadOnly Property CrossSectionLiquid() As Decimal
        Get
            Return _crossSectionLiquid
        End Get
    End Property

    ''' <summary>流量選択器外径寸法(ガス)</summary>
    Public ReadOnly Property CrossSectionGas() As Decimal
        Get
            Return _crossSectionGas
        End Get
    End Property

#Region "リレーションXML"
    ''' <summary>
    ''' モデルに対して接続可能な流量切換器リスト
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property LDs() As Dictionary(Of Integer, FixedIndoorUnit_Option)
        Get
            ' Keys come from the "LDKeys" column, but every value is Nothing until ReLinkRelation
            ' fills it. Keys with no matching indoor-unit option stay Nothing afterwards.
            Return _lds
        End Get
    End Property
#End Region
#End Region

#Region "コンストラクタ領域"


    ''' <summary>
    ''' Called through CreateItem with the owning collection and the row key. The key ends up in the
    ''' base class's _key, which IskW reads.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As FixedFlowSelectors, ByVal key As Integer)
        MyBase.New(ownerCollection, key)

        ' Must exist before ReadFieldXML runs, because that method calls Clear on it rather than
        ' creating a new list.
        _divisionKeys = New List(Of Integer)
    End Sub


#End Region

#Region "メソッド領域"

    ' 2013/03/01 排他制御修正 -->
    Public ReadOnly Property ModelName() As String
        Get
            ' Returns the same field as Model.
            Return _model
        End Get

    End Property
    ' 2013/03/01 排他制御修正 <--

#Region "XMLローディング"


    ''' <summary>
    ''' 該当データテーブルの該当レコードからデータ復元[XML]
    ''' </summary>
    ''' <param name="dt">データテーブル</param>
    ''' <param name="dr">データレコード</param>
    ''' <remarks></remarks>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        ' 排他制御項目
        Me._isMulti = ReadFixedDataBoolean(dt, dr, "isMulti", False)         '  0:Multi以外、-1:Multi

        ' XML項目
        _branchCount = ReadFixedDataInteger(dt, dr, "BranchCount", 0)       ' 0:99 = 1:n分岐
        ' Each reader call takes the table, the row, a column name and a fallback value. The
        ' trailing comments note typical column contents.
        _capacityHP = ReadFixedDataDecimal(dt, dr, "CapacityHP", Decimal.Zero) ' 8:22:26:0.0[HP]
        _maxIUCount = ReadFixedDataInteger(dt, dr, "MaxIUcount", 0)       '  3:4:5:6[台]  ※2014/10/02
        _typeName = ReadFixedDataString(dt, dr, "TypeName", "")             ' "30CAMERA"など
        _model = ReadFixedDataString(dt, dr, "Model", "")                   ' "FS80AA"など
        _seriesKey = ReadFixedDataInteger(dt, dr, "SeriesKey", 0)           ' 型式シリーズキー Ver3.9
        ' Stores the column as an Integer in the 3-way field, which the is3way property exposes.
        _is3way = ReadFixedDataInteger(dt, dr, "is3way", 0)
        '----- kW追加項目 -----'
        _coolCapacity = ReadFixedDataDecimal(dt, dr, "CoolCapacity", Decimal.Zero) ' 冷房時定格能力 [kW]
        ' Sort order for the selector, read from "Order" with 0 as fallback.
        _order = ReadFixedDataInteger(dt, dr, "Order", 0)                       ' 順序

        '----- Ver3.9 冷暖共自動判定対応 -----From-----'
        _secondRegions = New List(Of Integer)
        ' An empty string skips the split entirely, leaving the list empty. Otherwise each
        ' comma-separated field that IsNumeric accepts is parsed and added.
        Dim s As String = ReadFixedDataString(dt, dr, "SecondRegion", "")
        If (s <> "") Then
            Dim SecondRegions() As String = s.Split(",")
            For Each fld As String In SecondRegions
                If IsNumeric(fld) Then _secondRegions.Add(Integer.Parse(fld))
            Next
        End If
        ' A new list is built on every call, so values from an earlier read do not carry over.
        _cycle = New List(Of Integer)
        ' VB Split on an empty string yields one empty field, which TryParse rejects. For example,
        ' "0,1,x" gives the list [0, 1], and "" gives an empty list.
        Dim fields As String() = Split(ReadFixedDataString(dt, dr, "Cycle", ""), ",")
        For Each fld As String In fields
            Dim NewCycleID As Integer = 0
            If Integer.TryParse(fld, NewCycleID) Then
                ' The string field is converted to Integer on add. TryParse has already shown that
                ' it parses.
                _cycle.Add(fld)
            End If
        Next
        '----- Ver3.9 冷暖共自動判定対応 -----To-----'

        _hideFlag = ReadFixedDataBoolean(dt, dr, "HideFlag", False)         '  0:False(表示),  1:True(非表示)
        ' The drawing file name, read as-is with an empty string as fallback.
        _imageName = ReadFixedDataString(dt, dr, "ImageName", "")           ' 次期図形ファイル名  2013/03/04
        _descriptionTextID = ReadFixedDataInteger(dt, dr, "DescriptionTextID", 0)       ' 0:99:テキストID({言語})
        ' Placeholder text from the row. SetLanguageText later overwrites it when the text
        ' dictionary holds DescriptionTextID.
        _description = ReadFixedDataString(dt, dr, "Description", "")                   ' テキストID

        ' 2014/12/10 メーカー統合対応 追加項目 -->
        ' 流量切替器によって分割される4ポート間隔を格納
        _divisionKeys.Clear()
        ' The list was cleared just before this loop, so a reread replaces rather than appends.
        ' For example, "4,8,,z" yields [4, 8].
        For Each divKey As String In Split(ReadFixedDataString(dt, dr, "DivisionKeys", ""), ",")
            Dim NewDivKey As Integer = 0
            If Integer.TryParse(divKey, NewDivKey) Then
                _divisionKeys.Add(divKey)
            End If
        Next
        ' 2014/12/10 メーカー統合対応 追加項目 <--
        '----- kW追加項目 -END -----'

        '----- 流量TD基本処理 From -----'
        _crossSectionLiquid = ReadFixedDataDecimal(dt, dr, "CrossSectionLiquid", Decimal.Zero)  ' 流量選択器外径寸法(液)
        ' Both outer-diameter values fall back to Decimal.Zero when their columns are missing.
        _crossSectionGas = ReadFixedDataDecimal(dt, dr, "CrossSectionGas", Decimal.Zero)        ' 流量選択器外径寸法(ガス)
        '----- 流量TD基本処理 To -----'

        '------------------------------------------
        ' アイテム関連データ集約XML
        '------------------------------------------

        '----- Ver3.9(0906モデル対応) 机上モード追加に伴うFlowSelector(液)追加 -----From-----'
        _lds = New Dictionary(Of Integer, FixedIndoorUnit_Option)

        ' Only keys are collected here; values are left as Nothing for ReLinkRelation to resolve
        ' once the indoor-unit options exist.
        Dim LDKeys As String() = Split(ReadFixedDataString(dt, dr, "LDKeys", ""), ",")
        For Each LDKey As String In LDKeys
            Dim NewLDKey As Integer = 0
            ' Duplicate and non-integer keys are skipped, so "3,5,3,a" produces the keys 3 and 5.
            ' Dictionary.Add would throw on a repeated key, which the ContainsKey test prevents.
            If Integer.TryParse(LDKey, NewLDKey) AndAlso Not _lds.ContainsKey(NewLDKey) Then
                _lds.Add(NewLDKey, Nothing)
            End If
        Next
        '----- Ver3.9(0906モデル対応) 机上モード追加に伴うFlowSelector(液)追加 -----To-----'
    End Sub

    ''' <summary>
    ''' 該当データテーブルの該当レコードからデータ復元[XML]
    ''' </summary>
    ''' <param name="dt">データテーブル</param>
    ''' <param name="dr">データレコード</param>
    ''' <remarks></remarks>
    Public Sub ReadFieldXML_OLD(ByRef dt As DataTable, ByVal dr As DataRow)
    End Sub

    ''' <summary>
    ''' リレーション要素入替え後のデータリレーションを再構築
    ''' </summary>
    ''' <remarks>流量切換機構(分岐)のデータ要素[_lds]は流量切換器モデルキーで参照するため、リレーション要素の入れ替えは不要</remarks>
    Public Sub ReLinkRelation()

        ' 接続可能流量切換機構リストキーが存在するならば
        ' ※接続可能流量切換機構は[キー]のため、リレーション要素入替え後も参照先は変わらない
        '   よって、参照先データオブジェクトは再構築するのみで良い。
        For Each LDKey As Integer In _lds.Keys.ToList
            ' 参照先データオブジェクトを再構築
            If FixedDatas.IndoorUnit_Options.Contains(LDKey) Then
                ' The loop runs over a ToList copy of the keys because assigning a dictionary
                ' entry while enumerating its live Keys collection would invalidate the
                ' enumerator. Keys not found in FixedDatas.IndoorUnit_Options keep their current
                ' value.
                _lds(LDKey) = FixedDatas.IndoorUnit_Options.Item(LDKey)
            End If
        Next

    End Sub

#End Region

#Region "言語テキスト切り替え関連"
    ''' <summary>
    ''' 選択されている言語で言語テキストを変更
    ''' </summary>
    ''' <param name="lang">変更後の言語</param>
    ''' <remarks></remarks>
    Public Sub SetLanguageText(ByVal lang As GlobalModule.LanguageKeys)
        '型式の名称が存在する場合
        If FixedDatas.Text_Dictionary IsNot Nothing AndAlso FixedDatas.Text_Dictionary.ContainsKey(Me._descriptionTextID) Then
            ' 選択されている言語で言語テキストを変更
            Me._description = FixedDatas.Text_Dictionary.Item(Me._descriptionTextID).Text(lang)
        End If

    End Sub

#End Region

#End Region

End Class

''' <summary>流量切換機構(素)のマスターデータコレクションクラス</summary>
''' <remarks></remarks>
Public Class FixedFlowSelectors
    Inherits DataFixedKeyCollectionBase(Of FixedFlowSelectors, Integer, FixedFlowSelector)

#Region "定数領域"
    ''' <summary>
    ''' Table name used only by the single-DataSet constructor. The list-based constructor uses the
    ''' dataset and table names below instead.
    ''' </summary>
    Private Const _tableName As String = "FixedFlowSelectores"
    Private Const _xmlDataSetName As String = "05_Branches"
    Private Const _xmlTableName As String = "FlowSelectors"
    Private Const _xmlTableNamekW As String = "FlowSelectors_kW"
#End Region

#Region "コンストラクタ領域"
    ''' <summary>
    ''' コンストラクタ[XML]
    ''' </summary>
    ''' <param name="ds">XML取込データセット</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef ds As DataSet)

        ' テーブルが存在するときのみ読込み
        If ds.Tables.Contains(_tableName) Then

            ' アイテムオブジェクト取り出し
            Dim dt As DataTable = ds.Tables(_tableName)
            ' For each row, Add returns the item for that row's "Key" value, and ReadFieldXML then
            ' fills that item from the row.
            For Each dr As DataRow In dt.Rows
                ' コレクション生成
                Add(dr("Key")).ReadFieldXML(dt, dr)
            Next

        End If
    End Sub
#End Region

#Region "メソッド領域"

#Region "XML読込み"

    ''' <summary>
    ''' コンストラクタ[XML]
    ''' </summary>
    ''' <param name="xmlDataSets">XMLデータセットリスト</param>
    ''' <remarks>Ver3.0.0 追加</remarks>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' XMLデータセットリストから取得したいデータセットを取り出し
        Dim ds As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper())

        ' The dataset is matched by name without regard to case, and Find returns Nothing when
        ' none matches. In that case the collection stays empty and neither table is read.
        If Not ds Is Nothing Then
            If ds.Tables.Contains(_xmlTableName) Then
                Dim dt As DataTable = ds.Tables(_xmlTableName)
                ' Standard rows are loaded first, into the same collection as the kW rows read
                ' below. Rows are not tagged by their source table; items tell the two apart only
                ' through IskW's key test.
                For Each dr In dt.Rows
                    Add(dr("Key")).ReadFieldXML(dt, dr)
                Next
            End If

            '----- kW追加項目 -----'
            ' テーブルが存在しないとき
            If (ds.Tables.Contains(_xmlTableNamekW) = False) Then
            Else
                ' The kW table is optional and is read only when present. Its rows go through the
                ' same ReadFieldXML as the standard rows.
                Dim dt As DataTable = ds.Tables(_xmlTableNamekW)
                For Each dr In dt.Rows
                    Add(dr("Key")).ReadFieldXML(dt, dr)
                Next
            End If
            '----- kW追加項目 -END -----'

        End If

    End Sub

    ''' <summary>
    ''' リレーション要素入替え後のデータリレーションを再構築
    ''' </summary>
    ''' <remarks>全てのアイテムに対しデータリレーションの再構築を行う</remarks>
    Public Sub ReLinkRelation()
        ' 各アイテムでデータリレーションの再構築を行う
        For Each FlowSelector As FixedFlowSelector In Me
            ' Delegates to each item in turn. Call it only after FixedDatas.IndoorUnit_Options is
            ' loaded, otherwise the LD entries stay Nothing.
            FlowSelector.ReLinkRelation()
        Next
    End Sub

#End Region

    ''' <summary>
    ''' アイテムオブジェクト生成
    ''' </summary>
    ''' <param name="key">キー値</param>
    ''' <remarks></remarks>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        ' Builds each item with this collection as owner. The item's constructor also allocates
        ' the list that ReadFieldXML clears.
        Return New FixedFlowSelector(Me, key)
    End Function

#End Region

End Class
