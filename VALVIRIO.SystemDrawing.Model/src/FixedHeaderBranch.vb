''' <summary>ヘッダー分岐(素)のマスターデータ項目オブジェクトクラス</summary>
''' <remarks></remarks>
<Serializable()>
Public Class FixedHeaderBranch
    Inherits DataFixedKeyObjectItemBase(Of FixedHeaderBranches, Integer, FixedHeaderBranch)

#Region "変数領域"
#Region "XML"
    ''' <summary>3方分岐フラグ</summary>
    Protected _is3way As Boolean = False
    ''' <summary>分岐数</summary>
    Protected _branchCount As Integer = 0
    ''' <summary>能力(馬力)</summary>
    Protected _capacityHP As Decimal = Decimal.Zero
    ''' <summary>1番目室内機台数switch能力上限(馬力)</summary>
    Protected _useFirstOUHPLimit As Decimal = Decimal.Zero
    ''' <summary>ポート最大能力</summary>
    Protected _portMaxCapacity As Decimal = Decimal.Zero
    ''' <summary>分岐タイプ</summary>
    Protected _typeName As String = ""
    ''' <summary>型式</summary>
    Protected _model As String = ""
    ''' <summary>無効フラグ</summary>
    Protected _hideFlag As Boolean = False
    ''' <summary>図形ファイル名</summary>
    Protected _imageName As String = ""
    ''' <summary>説明用テキストID</summary>
    Protected _descriptionTextID As Integer = 0
    ''' <summary>説明</summary>
    Protected _description As String
#Region "システム、又はユーザー選択項目"

    ' ''' <summary>使用不可Division</summary>
    ' ''' <remarks>Keyをセットするのはいうまでもない</remarks>
    Protected _unusableDivisionkeys As List(Of Integer) = Nothing

#End Region


    '----- kW追加項目(2012/10/25) -----'
    ''' <summary>冷房時定格能力[kW]</summary>
    Protected _coolCapacity As Decimal = Decimal.Zero
    ''' <summary>1番目室内機台数switch能力上限[kW]</summary>
    Protected _useFirstOUkWLimit As Decimal = Decimal.Zero
    ''' <summary>ポート最大能力[kW]</summary>
    Protected _portMaxCapacitykW As Decimal = Decimal.Zero
    ''' <summary>並び替え順</summary>
    Protected _order As Integer = 0
    '----- kW追加項目 -END -----'
#End Region

#Region "コンストラクタ領域"

    ''' <summary>
    ''' コンストラクタ[XML]
    ''' </summary>
    Public Sub New(ByVal ownerCollection As FixedHeaderBranches, ByVal key As Integer)
        ' The owner and key are passed to the base class. The key is later read as _key by IskW.
        MyBase.New(ownerCollection, key)

        ' Created here because ReadFieldXML clears and refills this list instead of replacing it,
        ' and IsUsable reads it.
        _unusableDivisionkeys = New List(Of Integer)
    End Sub

#End Region

#Region "プロパティ領域"
#Region "XML"

    ''' <summary>3方分岐フラグ</summary>
    Public ReadOnly Property is3way() As Boolean
        Get
            ' Read as a Boolean from the "is3way" column with False as fallback.
            Return _is3way
        End Get
    End Property

    ''' <summary>分岐数</summary>
    Public ReadOnly Property BranchCount() As Integer
        Get
            ' Branch count read from "BranchCount", 0 when absent.
            Return _branchCount
        End Get
    End Property

    ''' <summary>能力(馬力)</summary>
    Public ReadOnly Property CapacityHP() As Decimal
        Get
            ' Horsepower capacity read from "CapacityHP". Its kW counterpart is CoolCapacity.
            Return _capacityHP
        End Get
    End Property

    ''' <summary>1番目室内機台数switch能力上限(馬力)</summary>
    Public ReadOnly Property UseFirstOUHPLimit() As Decimal
        Get
            ' Loaded from "UseFirstOUHPLimit". The matching kW limit is kept separately in
            ' UseFirstOUkWLimit.
            Return _useFirstOUHPLimit
        End Get
    End Property

    ''' <summary>ポート最大能力([HP] or [kW])</summary>
    Public ReadOnly Property PortMaxCapacity() As Decimal
        Get
            ' Read from "PortMaxCapacity". The kW figure comes from the separate
            ' "PortMaxCapacitykW" column and PortMaxCapacitykW property.
            Return _portMaxCapacity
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
            ' Same field as ModelName, so the two always match.
            Return _model
        End Get
    End Property

    ''' <summary>無効フラグ</summary>
    Public ReadOnly Property HideFlag() As Boolean
        Get
            ' When True, IsUsable returns False for every division key.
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


    ''' <summary>
    ''' 使用不可案時一覧Key一覧
    ''' </summary>
    ''' <returns>使用不可案時一覧Key一覧</returns>
    ''' <remarks></remarks>
    Private ReadOnly Property UnusableDivisionKeys() As List(Of Integer)
        Get
            ' Private, and within this class read only by IsUsable. Its contents come from the
            ' "UnusableDivisionKeys" column.
            Return _unusableDivisionkeys
        End Get
    End Property

    ''' <summary>使用地域(SecondRegion)Key一覧。空ならすべての地域</summary>
    Public ReadOnly Property SecondRegionKeys As New List(Of Integer)

#End Region

    '----- kW追加項目(2012/10/25) -----'
    ''' <summary>
    ''' 容量切替フラグ(False:馬力モード, True:kWモード)
    ''' </summary>
    ''' <value></value>
    ''' <returns>容量切替フラグ</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IskW() As Boolean
        Get
            ' Judged by key alone: 10001 gives kW mode, and 10000 or any lower key gives
            ' horsepower mode.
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


    ''' <summary>1番目室内機台数switch能力上限[kW]</summary>
    Public ReadOnly Property UseFirstOUkWLimit() As Decimal
        Get
            ' Read from "UseFirstOUkWLimit", Decimal.Zero when missing.
            Return _useFirstOUkWLimit
        End Get
    End Property

    ''' <summary>ポート最大能力[kW]</summary>
    Public ReadOnly Property PortMaxCapacitykW() As Decimal
        Get
            ' Read from "PortMaxCapacitykW", independent of the horsepower PortMaxCapacity.
            Return _portMaxCapacitykW
        End Get
    End Property

    ''' <summary>並び替え順</summary>
    Public ReadOnly Property Order() As Integer
        Get
            ' Sort order read from "Order", 0 by default.
            Return _order
        End Get
    End Property
    '----- kW追加項目 -END -----'

#End Region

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
    ''' コンストラクタ[XML]
    ''' </summary>
    ''' <param name="dt">XMLに該当するデータテーブル</param>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        ' 排他制御項目
        Me._is3way = ReadFixedDataBoolean(dt, dr, "is3way", False)           '  0:False(2方,1方),  1:True(2回流し)

        ' アイテム項目
        _branchCount = ReadFixedDataInteger(dt, dr, "BranchCount", 0)       ' 0:99 = 1:n分岐
        ' Every reader call takes a column name and a fallback, so a missing column leaves the
        ' default shown.
        _capacityHP = ReadFixedDataDecimal(dt, dr, "CapacityHP", Decimal.Zero) '  8:22[HP]
        _useFirstOUHPLimit = ReadFixedDataDecimal(dt, dr, "UseFirstOUHPLimit", Decimal.Zero) ' 2014.01.23 追加
        _portMaxCapacity = ReadFixedDataDecimal(dt, dr, "PortMaxCapacity", Decimal.Zero)    '  8:22[HP]
        _typeName = ReadFixedDataString(dt, dr, "TypeName", "")             ' "60CAMERA-P"など
        ' The model string is stored as read, with an empty string when absent.
        _model = ReadFixedDataString(dt, dr, "Model", "")                   ' "FHCH30BA"など

        _hideFlag = ReadFixedDataBoolean(dt, dr, "HideFlag", False)         '  0:False(表示),  1:True(非表示)
        _imageName = ReadFixedDataString(dt, dr, "ImageName", "")           ' 次期図形ファイル名  2013/03/04
        _descriptionTextID = ReadFixedDataInteger(dt, dr, "DescriptionTextID", 0)       ' 0:99:テキストID({言語})
        ' Later replaced by SetLanguageText when a dictionary entry exists for DescriptionTextID.
        _description = ReadFixedDataString(dt, dr, "Description", "")                   ' テキスト

        ' 2014/07/03 STEP3.5-1 ヘッダー冷媒配管長さチェック追加に伴う修正 -------<<<<<

        '2019/08/09 ヘッダー分岐選択の中から１ポート当たり最大能力を超過する室内機が接続された場合に、そのヘッダー分岐選択を行うことができなかったのを、行えるように修正 ↓↓↓

        ' 選択不可の分割案DivisionKey(複数可)の取得
        _unusableDivisionkeys.Clear()

        ' The list is cleared just before this loop, so each call replaces the previous keys.
        ' Splitting an empty column yields one empty field, which TryParse rejects. For example,
        ' "3,x,7" gives [3, 7].
        For Each unusableDivKey As String In Split(ReadFixedDataString(dt, dr, "UnusableDivisionKeys", ""), ",")
            Dim newUnusableDivKey As Integer = 0
            If Integer.TryParse(unusableDivKey, newUnusableDivKey) Then
                ' The string is converted to Integer on add, which is safe here only because
                ' TryParse succeeded first.
                _unusableDivisionkeys.Add(unusableDivKey)
            End If
        Next

        '2019/08/09 ヘッダー分岐の中から１ポート当たり最大能力を超過する室内機が接続された場合に、そのヘッダー分岐を行うことができなかったのを行えるように修正 ↑↑↑

        ' 2014/07/03 STEP3.5-1 ヘッダー冷媒配管長さチェック追加に伴う修正 -------<<<<<

        '----- kW追加項目 -----'
        _coolCapacity = ReadFixedDataDecimal(dt, dr, "CoolCapacity", Decimal.Zero) ' 冷房時定格能力 [kW]
        ' The kW limits are loaded after the horsepower fields and stored in separate variables,
        ' so both units stay available.
        _useFirstOUkWLimit = ReadFixedDataDecimal(dt, dr, "UseFirstOUkWLimit", Decimal.Zero) ' 1番目室内機台数switch能力上限 [kW]
        _portMaxCapacitykW = ReadFixedDataDecimal(dt, dr, "PortMaxCapacitykW", Decimal.Zero) ' 8:18.0:22.4[kW]
        _order = ReadFixedDataInteger(dt, dr, "Order", 0)                       ' 順序
        '----- kW追加項目 -END -----'
    End Sub

#End Region

#Region "言語テキスト切り替え関連"

    ''' <summary>型式の説明テキスト言語切り替え</summary>
    ''' <param name="lang">変更後の言語</param>
    Public Sub SetLanguageText(ByVal lang As GlobalModule.LanguageKeys)
        ' Skipped when the dictionary is Nothing or lacks the ID, leaving the current description
        ' unchanged.
        If FixedDatas.Text_Dictionary IsNot Nothing AndAlso FixedDatas.Text_Dictionary.ContainsKey(Me._descriptionTextID) Then
            Me._description = FixedDatas.Text_Dictionary.Item(Me._descriptionTextID).Text(lang)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' キーオブジェクト[分割案]が使用可能であるかを返す
    ''' </summary>
    ''' <param name="divisionKey">対象のキーオブジェクト</param>
    ''' <returns>使用可能ならTrue</returns>
    ''' <remarks></remarks>
    Public Function IsUsable(ByVal divisionKey As Integer) As Boolean
        ' A hidden header branch rejects every division, before the unusable list is even checked.
        If HideFlag Then
            Return False
        End If

        ' 使用不可能リストに含まれていなければすべての案が使用可能
        If UnusableDivisionKeys IsNot Nothing AndAlso divisionKey > 0 AndAlso UnusableDivisionKeys.Contains(divisionKey) Then
            Return False

        Else
            Return True

        End If
    End Function

#End Region

End Class

''' <summary>ヘッダー分岐(素)のマスターデータコレクションクラス</summary>
''' <remarks></remarks>
Public Class FixedHeaderBranches
    Inherits DataFixedKeyCollectionBase(Of FixedHeaderBranches, Integer, FixedHeaderBranch)

#Region "定数領域"
    ''' <summary>
    ''' The dataset and table names are compared with the loaded DataSet names, the dataset without
    ''' regard to case.
    ''' </summary>
    Private Const _xmlDataSetName As String = "05_Branches"
    Private Const _xmlTableName As String = "HeaderBranches"
    Private Const _xmlTableNamekW As String = "HeaderBranches_kW"
#End Region

#Region "コンストラクタ領域"

    ''' <summary>
    ''' コンストラクタ[XML]
    ''' </summary>
    ''' <param name="xmlDataSets">XMLデータセットリスト</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' XMLデータセットリストから取得したいデータセットを取り出し
        Dim ds As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper())
        ' When no dataset matches, Find returns Nothing and the collection is left empty.
        If Not ds Is Nothing Then
            If ds.Tables.Contains(_xmlTableName) Then
                Dim dt As DataTable = ds.Tables(_xmlTableName)
                For Each dr In dt.Rows
                    ' Add returns the item for each row's "Key", and ReadFieldXML fills it.
                    ' Standard rows are read before the kW table.
                    Add(dr("Key")).ReadFieldXML(dt, dr)
                Next
            End If

            '----- kW追加項目 -----'
            ' テーブルが存在しないとき
            If (ds.Tables.Contains(_xmlTableNamekW) = False) Then
            Else
                Dim dt As DataTable = ds.Tables(_xmlTableNamekW)
                For Each dr In dt.Rows
                    ' kW rows join the same collection. Items distinguish them only through IskW's
                    ' key threshold of 10000.
                    Add(dr("Key")).ReadFieldXML(dt, dr)
                Next
            End If
            '----- kW追加項目 -END -----'

        End If
    End Sub

#End Region

#Region "XML読込み"

    ''' <summary>
    ''' リレーション要素入替え後のデータリレーションを再構築
    ''' </summary>
    ''' <remarks>データ要素変数を持たないため、データリレーションの再構築はなし</remarks>
    Public Sub ReLinkRelation()

    End Sub

#End Region

    ''' <summary>
    ''' アイテムオブジェクト生成
    ''' </summary>
    ''' <param name="key">キー値</param>
    ''' <remarks></remarks>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        ' Creates the item with this collection as owner. Its constructor prepares the
        ' unusable-division list before ReadFieldXML uses it.
        Return New FixedHeaderBranch(Me, key)
    End Function

End Class
