''' -------------------------------------------------
''' <summary>
'''     止水弁 FIxedテーブルデータ管理クラス
''' </summary>
''' <remarks></remarks>
''' -------------------------------------------------
<Serializable()> _
Public Class FixedShutoffValve
    Inherits DataFixedKeyObjectItemBase(Of FixedShutoffValves, Integer, FixedShutoffValve)

    ''' <summary> 非表示フラグ </summary>
    Protected _hideFlag As Boolean = False
    ''' <summary>
    ''' Reports the HideFlag column read by ReadFieldXML; it stays False until a row is read.
    ''' </summary>
    Public ReadOnly Property HideFlag As Boolean
        Get
            Return _hideFlag
        End Get
    End Property
    ''' <summary> 同時使用可否分類キー </summary>
    Protected _divisionKeys As List(Of Integer)
    ''' <summary>
    ''' Returns the same list instance the item holds, so a caller that changes the list changes
    ''' this item's data.
    ''' </summary>
    Public ReadOnly Property DivisionKeys As List(Of Integer)
        Get
            Return _divisionKeys
        End Get
    End Property
    ''' <summary>HP</summary>
    Protected _capacityHP As Decimal = 0D
    Public ReadOnly Property CapacityHP() As Decimal
        Get
            Return _capacityHP
        End Get
    End Property
    ''' <summary>冷房能力[kW]</summary>
    Protected _coolCapacity As Decimal = 0D
    Public ReadOnly Property CoolCapacity() As Decimal
        Get
            Return _coolCapacity
        End Get
    End Property
    ''' <summary>能力制を返す(True:kW制 False:HP制)</summary>
    Public ReadOnly Property IskW() As Boolean
        Get
            ' The choice depends only on the key, whatever table the row came from: key 10001
            ' gives True (kW basis), and key 10000 or lower gives False (HP basis).
            Return (_key > 10000)
        End Get
    End Property
    ''' <summary>タイプ名称</summary>
    Protected _typeName As String = ""
    Public ReadOnly Property TypeName As String
        Get
            Return _typeName
        End Get
    End Property
    ''' <summary>型式名称</summary>
    Protected _model As String = ""
    Public ReadOnly Property Model As String
        Get
            Return _model
        End Get
    End Property
    ''' <summary>表示順序</summary>
    Protected _order As Integer = 0
    Public ReadOnly Property [Order] As Integer
        Get
            Return _order
        End Get
    End Property
    ''' <summary>説明TextID</summary>
    Protected _descriptionTextID As Integer = 0
    Public ReadOnly Property DescriptionTextID As Integer
        Get
            Return _descriptionTextID
        End Get
    End Property
    ''' <summary>説明</summary>
    Protected _description As String = ""
    Public ReadOnly Property Description As String
        Get
            Return _description
        End Get
    End Property
    ''' <summary>液管断面積</summary>
    Protected _crossSectionLiquid As Decimal = 0D
    Public ReadOnly Property CrossSectionLiquid As Decimal
        Get
            Return _crossSectionLiquid
        End Get
    End Property
    ''' <summary>ガス管断面積</summary>
    Protected _crossSectionGas As Decimal = 0D
    Public ReadOnly Property CrossSectionGas As Decimal
        Get
            Return _crossSectionGas
        End Get
    End Property
    ''' <summary>最大室内台数</summary>
    Protected _maxIUcount As Integer = 0
    Public ReadOnly Property MaxIUcount() As Integer
        Get
            Return _maxIUcount
        End Get
    End Property
    ''' <summary>接続可能室内機情報Dictionary</summary>
    Protected _lds As Dictionary(Of Integer, FixedIndoorUnit_Option) = Nothing
    ''' <summary>
    ''' Keys come from the LDKeys column. Each value stays Nothing until ReLinkRelation finds a
    ''' matching entry in FixedDatas.IndoorUnit_Options.
    ''' </summary>
    Public ReadOnly Property LDs As Dictionary(Of Integer, FixedIndoorUnit_Option)
        Get
            Return _lds
        End Get
    End Property


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="ownerCollection">所有するコレクション</param>
    Public Sub New(ByVal ownerCollection As FixedShutoffValves, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
        ' The list is created here rather than in ReadFieldXML, so DivisionKeys is an empty list,
        ' not Nothing, even before any row has been read.
        _divisionKeys = New List(Of Integer)
    End Sub

    ''' <summary>
    ''' dtからデータを読み込む
    ''' </summary>
    ''' <param name="dt">読み込むデータが格納されているData.DataTable</param>
    ''' <param name="dr">読み込むデータが格納されているData.DataRow</param>
    ''' <remarks></remarks>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        '非表示フラグ
        _hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)

        '同時使用可否分類キーリスト
        Dim keysStr() As String = FixedDatas.ReadFixedDataString(dt, dr, "DivisionKeys", "").Split(CChar(","))
        ' Each comma-separated piece is parsed on its own and pieces that are not integers are
        ' dropped. Integer.TryParse accepts surrounding spaces, so "1, 2,x" gives [1, 2]. An empty
        ' column splits into one empty piece, which gives an empty list. Duplicates are kept.
        Dim tmpKey As Integer
        For Each keyStr As String In keysStr
            tmpKey = 0
            If Integer.TryParse(keyStr, tmpKey) Then _divisionKeys.Add(tmpKey)
        Next
        '能力[HP]
        _capacityHP = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityHP", 0)
        '冷房能力[kW]
        _coolCapacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolCapacity", 0)
        'タイプ名称
        _typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        '型式名称
        _model = FixedDatas.ReadFixedDataString(dt, dr, "Model", "")
        '表示順序
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        '説明TextID
        _descriptionTextID = FixedDatas.ReadFixedDataInteger(dt, dr, "DescriptionTextID", 0)
        '説明
        _description = FixedDatas.ReadFixedDataString(dt, dr, "Description", "")
        '液管断面積
        _crossSectionLiquid = FixedDatas.ReadFixedDataDecimal(dt, dr, "CrossSectionLiquid", 0)
        'ガス管断面積
        _crossSectionGas = FixedDatas.ReadFixedDataDecimal(dt, dr, "CrossSectionGas", 0)
        '最大台数
        _maxIUcount = FixedDatas.ReadFixedDataInteger(dt, dr, "MaxIUcount", 0)

        '接続可能室内機キーリスト
        _lds = New Dictionary(Of Integer, FixedIndoorUnit_Option)
        ' Unlike DivisionKeys, these keys go into a new dictionary each time this runs. An empty
        ' column yields a single empty piece, which adds no key.
        Dim keysStr_x2() As String = Split(FixedDatas.ReadFixedDataString(dt, dr, "LDKeys", ""), ",")
        Dim tmpKey_x2 As Integer
        For Each keyStr As String In keysStr_x2
            tmpKey_x2 = 0
            ' Only the first occurrence of a key is added, so "3,5,3" gives keys 3 and 5. The
            ' values are left Nothing for ReLinkRelation to fill in.
            If Integer.TryParse(keyStr, tmpKey_x2) AndAlso (Not _lds.ContainsKey(tmpKey_x2)) Then _lds.Add(tmpKey_x2, Nothing)
        Next
    End Sub

    ''' <summary>
    ''' 関連データ再リンク
    ''' </summary>
    Public Sub ReLinkRelation()
        ' This loops over a snapshot of the keys, so the dictionary is not enumerated while its
        ' values are being replaced. ReadFieldXML must run first, because _lds is Nothing until
        ' then.
        For Each ldKey As Integer In _lds.Keys.ToList
            ' A key with no matching indoor-unit option keeps its Nothing value and is not
            ' removed.
            If FixedDatas.IndoorUnit_Options.Contains(ldKey) Then _lds(ldKey) = FixedDatas.IndoorUnit_Options(ldKey)
        Next
    End Sub

    ''' ----------------------------------------------
    ''' <summary>
    '''     言語別テキストのセット
    ''' </summary>
    ''' <param name="lang"></param>
    ''' <remarks></remarks>
    ''' ----------------------------------------------
    Public Sub SetLanguageText(ByVal lang As GlobalModule.LanguageKeys)
        ' When no text dictionary is loaded, or it lacks this TextID, the Description read from
        ' the row is kept. Otherwise it is overwritten, and a later call with another language
        ' overwrites it again, because the text is looked up by ID each time.
        If FixedDatas.Text_Dictionary IsNot Nothing AndAlso FixedDatas.Text_Dictionary.ContainsKey(_descriptionTextID) Then
            _description = FixedDatas.Text_Dictionary.Item(_descriptionTextID).Text(lang)
        End If
    End Sub
End Class
