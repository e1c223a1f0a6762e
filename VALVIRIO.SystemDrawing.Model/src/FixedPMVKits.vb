''' <summary>
''' Loads PMV kit master rows from XML-backed DataSets into a keyed collection and exposes each row
''' as a read-only item. A FixedPMVKits constructor walks the rows, asks the base collection to Add
''' an item for each Key, and lets that item copy its columns through ReadFieldXML. Two steps must
''' follow loading. ReLinkRelation resolves each kit's division from FixedDatas.PMVKitDivisions, so
''' those divisions must already be loaded. SetLanguageText swaps the loaded description for the
''' text found under DescriptionTextID in FixedDatas.Text_Dictionary.
''' </summary>
<Serializable()> _
Public Class FixedPMVKit
    Inherits DataFixedKeyObjectItemBase(Of FixedPMVKits, Integer, FixedPMVKit)

#Region "Field"

    Protected _divisionKey As Integer = 0
    ''' <summary>
    ''' Stays Nothing until ReLinkRelation finds DivisionKey in FixedDatas.PMVKitDivisions, because
    ''' ReadFieldXML only sets the key.
    ''' </summary>
    Protected _division As FixedPMVKitDivision = Nothing
    Protected _seriesKey As Integer = 0
    Protected _capacity As Decimal = Decimal.Zero
    Protected _typeName As String = ""
    Protected _model As String = ""
    Protected _hideFlag As Boolean = False
    Protected _imageName As String = ""
    ' 説明のテキストID
    Protected _descriptionTextID As Integer = 0
    ' 説明テキスト
    Protected _description As String
    ' PMVキットの容量(0.25単位の数値)
    Protected _coolCapacity As Decimal = Decimal.Zero
    ' 表示順
    Protected _order As Integer = 0

#End Region

#Region "Property"

    Public ReadOnly Property DivisionKey As Integer
        Get
            Return _divisionKey
        End Get
    End Property

    Public ReadOnly Property Division As FixedPMVKitDivision
        Get
            Return _division
        End Get
    End Property

    Public ReadOnly Property SeriesKey As Integer
        Get
            Return _seriesKey
        End Get
    End Property

    Public ReadOnly Property Capacity As Decimal
        Get
            Return _capacity
        End Get
    End Property

    Public ReadOnly Property TypeName As String
        Get
            Return _typeName
        End Get
    End Property

    Public ReadOnly Property Model As String
        Get
            Return _model
        End Get
    End Property

    Public ReadOnly Property HideFlag As Boolean
        Get
            Return _hideFlag
        End Get
    End Property

    ''' <summary>
    ''' 画像名を取得します
    ''' </summary>
    ''' <returns>画像名</returns>
    Public ReadOnly Property ImageName() As String
        Get
            Return _imageName
        End Get
    End Property

    ''' <summary>
    ''' 説明テキストIDを取得します
    ''' </summary>
    Public ReadOnly Property DescriptionTextID() As Integer
        Get
            Return _descriptionTextID
        End Get
    End Property

    ''' <summary>
    ''' 説明を取得します
    ''' </summary>
    Public ReadOnly Property Description() As String
        Get
            Return _description
        End Get
    End Property

    ''' <summary>
    ''' kWのデータであるかのフラグを取得します
    ''' </summary>
    ''' <returns>フラグ</returns>
    Public ReadOnly Property IskW() As Boolean
        Get
            ' The kW flag comes from the key alone: 10001 gives True and 10000 gives False. Rows
            ' from either table are therefore treated as kW only when their keys exceed 10000.
            Return Key > 10000
        End Get
    End Property

    ''' <summary>PMVキットの容量(0.25単位の数値)を取得します</summary>
    ''' <returns>PMVプレートの容量(0.25単位の数値)</returns>
    Public ReadOnly Property CoolCapacity() As Decimal
        Get
            Return _coolCapacity
        End Get
    End Property

    ''' <summary>表示順を取得します</summary>
    ''' <returns>表示順</returns>
    Public ReadOnly Property Order() As Integer
        Get
            Return _order
        End Get
    End Property

#End Region

#Region "Method"

    Public Sub New(ByVal ownerCollection As FixedPMVKits, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Copies one row into the fields, passing each FixedDatas reader a default equal to the
    ''' field's initial value. Description here is the raw column text, and SetLanguageText replaces
    ''' it later when a translation exists.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        _divisionKey = FixedDatas.ReadFixedDataInteger(dt, dr, "DivisionKey", 0)
        _seriesKey = FixedDatas.ReadFixedDataInteger(dt, dr, "SeriesKey", 0)
        _capacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "Capacity", Decimal.Zero)
        _typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        _model = FixedDatas.ReadFixedDataString(dt, dr, "Model", "")
        _hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        _imageName = FixedDatas.ReadFixedDataString(dt, dr, "ImageName", "")
        _descriptionTextID = FixedDatas.ReadFixedDataInteger(dt, dr, "DescriptionTextID", 0)
        _description = FixedDatas.ReadFixedDataString(dt, dr, "Description", "")
        _coolCapacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolCapacity", Decimal.Zero)
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
    End Sub

    Public Sub ReLinkRelation()
        ' A zero key, or a key missing from PMVKitDivisions, leaves _division unchanged. It stays
        ' Nothing on the first link, or keeps any division linked before.
        If (_divisionKey <> 0) AndAlso (FixedDatas.PMVKitDivisions.Contains(_divisionKey)) Then
            _division = FixedDatas.PMVKitDivisions(_divisionKey)
        End If
    End Sub


    ''' <summary>
    ''' PMVキットのモデル名を取得します
    ''' </summary>
    ''' <returns>PMVキットのモデル名</returns>
    Public ReadOnly Property ModelName() As String
        Get
            ' Returns the same field as Model.
            Return _model
        End Get
    End Property

    ''' <summary>言語に応じたテキストを設定します</summary>
    ''' <param name="lang">言語</param>
    Public Sub SetLanguageText(ByVal lang As GlobalModule.LanguageKeys)
        ' With no dictionary, or no entry for _descriptionTextID, the description read from XML is
        ' kept.
        If (FixedDatas.Text_Dictionary IsNot Nothing) Then
            If (FixedDatas.Text_Dictionary.ContainsKey(_descriptionTextID)) Then
                _description = FixedDatas.Text_Dictionary(_descriptionTextID).Text(lang)
            End If
        End If
    End Sub

#End Region

End Class


''' <summary>
''' Collection of FixedPMVKit keyed by integer. It is built once from a DataSet and then relinked as
''' a whole.
''' </summary>
Public Class FixedPMVKits
    Inherits DataFixedKeyCollectionBase(Of FixedPMVKits, Integer, FixedPMVKit)

#Region "Field"

    Private Const _tableName As String = "FixedPMVKits"
    Private Const _xmlDataSetName As String = "05_Branches"
    Private Const _xmlTableName As String = "PMVKits"
    Private Const _xmlTableNamekW As String = "PMVKits_kW"

#End Region

#Region "Method"

    Public Sub New(ByRef ds As DataSet)
        ' A DataSet without the FixedPMVKits table yields an empty collection rather than an
        ' error.
        If ds.Tables.Contains(_tableName) Then
            Dim dt As DataTable = ds.Tables(_tableName)

            For Each dr As DataRow In dt.Rows
                ' The Key column value is handed to the base Add, which returns the new item so
                ' its remaining columns can be read in the same statement.
                Add(dr.Item("Key")).ReadFieldXML(dt, dr)
            Next

        End If

    End Sub

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' The dataset name is matched with both sides in upper case, so the comparison ignores
        ' case. With no match, the collection stays empty.
        Dim ds As DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper())
        If (ds IsNot Nothing) Then
            If ds.Tables.Contains(_xmlTableName) Then
                Dim dt As DataTable = ds.Tables(_xmlTableName)
                For Each dr As DataRow In dt.Rows
                    Add(dr.Item("Key")).ReadFieldXML(dt, dr)
                Next
            End If
            ' kW rows go into the same collection after the standard rows, so both tables share
            ' one key space.
            If ds.Tables.Contains(_xmlTableNamekW) Then
                Dim dt As DataTable = ds.Tables(_xmlTableNamekW)
                For Each dr As DataRow In dt.Rows
                    Add(dr.Item("Key")).ReadFieldXML(dt, dr)
                Next
            End If
        End If
    End Sub

    Public Sub ReLinkRelation()
        ' Relinks every kit. Call this after PMVKitDivisions is loaded, otherwise divisions remain
        ' unresolved.
        For Each fpmvc As FixedPMVKit In Me
            fpmvc.ReLinkRelation()
        Next
    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        ' Factory override for the base collection. Each new item gets this collection as its
        ' owner.
        Return New FixedPMVKit(Me, key)
    End Function

#End Region

End Class
