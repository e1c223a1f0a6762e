''' <summary>
''' Loads remote controller definitions from the RemoteControllers table of the 03_Accessories data
''' set into a keyed collection, one read-only record per row, in ascending numeric Order.
''' ReadFieldXML copies scalar values and splits comma-separated columns into key lists and key-only
''' dictionaries. ReLinkRelation then replaces the dictionary placeholders with the matching
''' controller and indoor-unit option objects, so it must run after every collection it looks into
''' has been loaded. CheckCombined decides whether a controller fits a product, region and supply
''' frequency by combining the shared FixedDatas check with the controller's own Cycle value.
''' </summary>
<Serializable()> _
Public Class FixedRemoteController
    Inherits DataFixedKeyObjectItemBase(Of FixedRemoteControllers, Integer, FixedRemoteController)

    Protected _order As Integer
    Public ReadOnly Property [Order]() As Integer
        Get
            Return _order
        End Get
    End Property

    ''' <summary>
    ''' 表示テキストID
    ''' </summary>
    ''' <remarks></remarks>
    Protected _textID As Integer
    ''' <summary>
    ''' 表示テキストID
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property TextID() As Integer
        Get
            Return _textID
        End Get
    End Property

    Protected _name As String
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Protected _typeName As String
    ''' <summary>
    ''' 種類または型式
    ''' </summary>
    Public ReadOnly Property TypeName() As String
        Get
            Return _typeName
        End Get
    End Property

    Protected _modelNumber As String
    Public ReadOnly Property ModelNumber() As String
        Get
            Return _modelNumber
        End Get
    End Property

    Protected _imageName As String
    Public ReadOnly Property ImageName() As String
        Get
            Return _imageName
        End Get
    End Property

    Protected _isWireless As Boolean
    Public ReadOnly Property IsWireless() As Boolean
        Get
            Return _isWireless
        End Get
    End Property

    ''' <summary>
    ''' 選択しない機種
    ''' </summary>
    Protected _exceptKey As Integer
    ''' <summary>
    ''' 選択しない機種
    ''' </summary>
    Public ReadOnly Property ExceptKey() As Integer
        Get
            Return _exceptKey
        End Get
    End Property

    ''' <summary>
    ''' 非表示
    ''' </summary>
    Protected _hideFlag As Boolean
    ''' <summary>
    ''' 非表示
    ''' </summary>
    Public ReadOnly Property HideFlag() As Boolean
        Get
            Return _hideFlag
        End Get
    End Property

    'ヘッダのみ
    Protected _headerOnly As Boolean
    Public ReadOnly Property HeaderOnly() As Boolean
        Get
            Return _headerOnly
        End Get
    End Property

    ''' <summary>
    ''' 最大接続台数
    ''' </summary>
    Protected _maxcount As Integer
    ''' <summary>
    ''' 最大接続台数
    ''' </summary>
    Public ReadOnly Property Maxcount() As Integer
        Get
            Return _maxcount
        End Get
    End Property

    ''' <summary>
    ''' This dictionary is filled in two passes. ReadFieldXML adds each key with a Nothing value,
    ''' and ReLinkRelation later sets the values. A key of 0, or one missing from the controller
    ''' collection, keeps Nothing, so readers must allow for null values.
    ''' </summary>
    Protected _notCombiRemocons As New Dictionary(Of Integer, FixedRemoteController)
    Public ReadOnly Property NotCombiRemocons() As Dictionary(Of Integer, FixedRemoteController)
        Get
            Return _notCombiRemocons
        End Get
    End Property

    ''' <summary>
    ''' Uses the same two-pass scheme as NotCombiRemocons, but keys are resolved against the
    ''' indoor-unit option collection.
    ''' </summary>
    Protected _notCombiOptions As New Dictionary(Of Integer, FixedIndoorUnit_Option)
    Public ReadOnly Property NotCombiOptions() As Dictionary(Of Integer, FixedIndoorUnit_Option)
        Get
            Return _notCombiOptions
        End Get
    End Property

    ''' <summary>
    ''' スケジュールタイマー対応
    ''' </summary>
    Protected _scheduleTimerSupport As Boolean = False
    ''' <summary>
    ''' スケジュールタイマー対応
    ''' </summary>
    Public ReadOnly Property ScheduleTimerSupport() As Boolean
        Get
            Return _scheduleTimerSupport
        End Get
    End Property

    ''' <summary>
    ''' 警報表示対応
    ''' </summary>
    Protected _include_Alarm As Boolean = False
    ''' <summary>
    ''' 警報表示対応
    ''' </summary>
    Public ReadOnly Property Include_Alarm() As Boolean
        Get
            Return _include_Alarm
        End Get
    End Property

    ''' <summary>配線方式 (not set by this program's data)</summary>
    Protected _wiringType As Integer = 0
    Public ReadOnly Property WiringType() As Integer
        Get
            Return _wiringType
        End Get
    End Property

    ''' <summary>
    ''' 内包するリモコンのキー (IncludeRemoteKeys 列、カンマ区切り)
    ''' </summary>
    Protected _includeRemoteKeys As New List(Of Integer)
    Public ReadOnly Property IncludeRemoteKeys() As List(Of Integer)
        Get
            Return _includeRemoteKeys
        End Get
    End Property

    '製品世代
    Protected _ageNumber As AgeNumber
    Public ReadOnly Property AgeNumber() As AgeNumber
        Get
            Return _ageNumber
        End Get
    End Property

    '''/////////////////////////////////////////////////////////////////////
    ''' <summary>
    ''' コンストラクタコンストラクタ
    ''' </summary>
    '''/////////////////////////////////////////////////////////////////////
    Public Sub New(ByVal ownerCollection As FixedRemoteControllers, ByVal key As Integer)
        MyBase.New(ownerCollection, key)

        _order = 0
        _textID = 0
        _name = ""
        _typeName = ""
        _modelNumber = ""
        _imageName = ""
        _isWireless = False
        _exceptKey = 0
        _hideFlag = False
        _headerOnly = False
        _maxcount = 0
        _scheduleTimerSupport = False
        _include_Alarm = False
        _cycle = 0
        ' This value is kept for rows from a table without an AgeNumber column, because
        ' ReadFieldXML only overwrites it when that column exists.
        _ageNumber = AgeNumber.TypeOld_1

        ' The lists are created here and cleared at the start of each parse in ReadFieldXML, so
        ' they are never Nothing for a constructed item.
        _combinedProducts = New List(Of ProductEnum)
        _combinedRegions = New List(Of SecondRegionKeys)

    End Sub

    '''/////////////////////////////////////////////////////////////////////
    ''' <summary>
    ''' XMLデータテーブルからデータを取得してフィールドに格納します
    ''' </summary>
    ''' <param name="dr">データ元となるデータ行</param>
    '''/////////////////////////////////////////////////////////////////////
    Public Sub ReadFieldXML(ByRef dt As System.Data.DataTable, ByVal dr As System.Data.DataRow)
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        _textID = FixedDatas.ReadFixedDataInteger(dt, dr, "TextID", 0)
        _name = FixedDatas.ReadFixedDataString(dt, dr, "Name", "")
        _typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        _modelNumber = FixedDatas.ReadFixedDataString(dt, dr, "ModelNumber", "")
        _imageName = FixedDatas.ReadFixedDataString(dt, dr, "ImageName", "")
        _isWireless = FixedDatas.ReadFixedDataBoolean(dt, dr, "IsWireless", False)
        _exceptKey = FixedDatas.ReadFixedDataInteger(dt, dr, "ExceptKey", 0)
        _hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        ' The column is checked explicitly so that tables lacking it keep TypeOld_1 instead of
        ' being set from the 0 default.
        If dt.Columns.Contains("AgeNumber") Then
            _ageNumber = FixedDatas.ReadFixedDataInteger(dt, dr, "AgeNumber", 0)
        End If
        _headerOnly = FixedDatas.ReadFixedDataBoolean(dt, dr, "HeaderOnly", False)
        _maxcount = FixedDatas.ReadFixedDataInteger(dt, dr, "MaxCount", 0)
        ' Tokens that IsNumeric rejects are dropped, including the single empty token that Split
        ' returns for a blank column.
        For Each data As String In FixedDatas.ReadFixedDataString(dt, dr, "IncludeRemoteKeys", "").Split(","c)
            If IsNumeric(data) Then _includeRemoteKeys.Add(Integer.Parse(data))
        Next

        Dim datas() As String = Nothing
        Dim text As String = FixedDatas.ReadFixedDataString(dt, dr, "NotCombiRemocons", "")
        ' Each numeric token becomes a key with a Nothing value for ReLinkRelation to fill.
        ' Dictionary.Add throws ArgumentException if a key repeats in the column, as in "3,3".
        If text <> "" Then

            'リモコン設定を読込
            datas = text.Split(","c)
            For Each data As String In datas
                If IsNumeric(data) Then
                    _notCombiRemocons.Add(Integer.Parse(data), Nothing)
                End If
            Next

        End If

        ' The same text variable is reused for the options column, which is parsed the same way
        ' into _notCombiOptions.
        text = FixedDatas.ReadFixedDataString(dt, dr, "NotCombiOptions", "")
        If text <> "" Then

            'リモコン設定を読込
            datas = text.Split(","c)
            For Each data As String In datas
                If IsNumeric(data) Then
                    _notCombiOptions.Add(Integer.Parse(data), Nothing)
                End If
            Next

        End If
        _scheduleTimerSupport = FixedDatas.ReadFixedDataBoolean(dt, dr, "ScheduleTimerSupport", False)
        _include_Alarm = FixedDatas.ReadFixedDataBoolean(dt, dr, "Include_Alarm", False)
        ' WiringType is read from the row, with 0 as its default.
        _wiringType = FixedDatas.ReadFixedDataInteger(dt, dr, "WiringType", 0)

        ' The list is cleared before parsing so it reflects only this row. Integer.TryParse skips
        ' tokens that are not integers, so "1,x,3" yields 1 and 3. Values are cast to ProductEnum
        ' without checking that they name a defined member.
        _combinedProducts.Clear()
        Dim products As String = FixedDatas.ReadFixedDataString(dt, dr, "CombinedProducts", "")
        If products <> "" Then
            Dim datas2() As String = products.Split(","c)
            For Each data As String In datas2
                Dim intData As Integer = 0
                If Integer.TryParse(data, intData) = True Then
                    _combinedProducts.Add(CType(intData, ProductEnum))
                End If
            Next
        End If

        ' Regions are parsed the same way: the list is cleared, non-integer tokens are skipped,
        ' and values are cast to SecondRegionKeys unchecked.
        _combinedRegions.Clear()
        Dim regions As String = FixedDatas.ReadFixedDataString(dt, dr, "CombinedRegions", "")
        If regions <> "" Then
            Dim datas3() As String = regions.Split(","c)
            For Each data As String In datas3
                Dim intData As Integer = 0
                If Integer.TryParse(data, intData) = True Then
                    _combinedRegions.Add(CType(intData, SecondRegionKeys))
                End If
            Next
        End If

        ' A value of 0 leaves the controller unrestricted by frequency. CheckCombinedCycle pairs 1
        ' with Hz50 and 2 with Hz60.
        _cycle = FixedDatas.ReadFixedDataInteger(dt, dr, "Cycle", 0)   '50/60Hz対応

    End Sub

    Public Sub ReadFieldXML_OLD(ByRef dt As System.Data.DataTable, ByVal dr As System.Data.DataRow)
        'Order List 移管用
    End Sub

    '''/////////////////////////////////////////////////////////////////////
    ''' <summary>
    ''' コレクション内の各項目の別要素への参照を解決します
    ''' </summary>
    '''/////////////////////////////////////////////////////////////////////
    Public Sub ReLinkRelation(ByVal remocons As FixedRemoteControllers, ByVal iuOutions As FixedIndoorUnit_Options)

        ' The loop runs over a copied key list because it writes values into the same dictionary,
        ' which could otherwise invalidate the enumeration of Keys.
        For Each Key As Integer In _notCombiRemocons.Keys.ToList
            ' Key 0, and any key absent from remocons, stays mapped to Nothing.
            If Key <> 0 AndAlso remocons.Contains(Key) = True Then
                _notCombiRemocons.Item(Key) = remocons.Item(Key)
            End If
        Next

        For Each Key As Integer In _notCombiOptions.Keys.ToList
            If Key <> 0 AndAlso iuOutions.Contains(Key) = True Then
                _notCombiOptions.Item(Key) = iuOutions.Item(Key)
            End If
        Next

    End Sub

    Protected _combinedProducts As List(Of ProductEnum)
    Public ReadOnly Property CombinedProducts() As List(Of ProductEnum)
        Get
            Return _combinedProducts
        End Get
    End Property
    Protected _combinedRegions As List(Of SecondRegionKeys)
    Public ReadOnly Property CombinedRegions() As List(Of SecondRegionKeys)
        Get
            Return _combinedRegions
        End Get
    End Property

    Protected _cycle As Integer
    Public ReadOnly Property Cycle() As Integer
        Get
            Return _cycle
        End Get
    End Property

    ''' <summary>
    ''' 指定された仕向け、地域に該当するか
    ''' </summary>
    ''' <param name="product"></param>
    ''' <param name="region"></param>
    ''' <returns></returns>
    Public Overloads Function CheckCombined(ByVal product As ProductEnum, ByVal region As SecondRegionKeys, Optional ByVal cycle As CycleKeys = CycleKeys.none, Optional ByVal withOutHide As Boolean = False) As Boolean
        ' 50/60Hz対応
        CheckCombined = FixedDatas.CheckCombined(Me, product, region, withOutHide)
        ' The frequency check runs only when FixedDatas.CheckCombined accepts this controller for
        ' the product and region, with withOutHide passed through. A False from that check is
        ' returned unchanged.
        If CheckCombined = True Then
            CheckCombined = CheckCombinedCycle(cycle)
        End If
        Return CheckCombined
    End Function

    Public Function CheckCombinedCycle(ByVal cycle As CycleKeys) As Boolean
        ' The result starts as True, so a controller with Cycle 0, or a requested cycle of 0,
        ' passes.
        CheckCombinedCycle = True
        If Me.Cycle <> 0 AndAlso cycle <> 0 Then

            ' Cycle 1 accepts only Hz50 and Cycle 2 accepts only Hz60, while any other nonzero
            ' Cycle passes every request. For example, Cycle 2 with a request for Hz50 returns
            ' False, and with Hz60 returns True.
            If (Me.Cycle = 1 AndAlso cycle <> CycleKeys.Hz50) OrElse
               (Me.Cycle = 2 AndAlso cycle <> CycleKeys.Hz60) Then
                CheckCombinedCycle = False
            End If
        End If
        Return CheckCombinedCycle
    End Function

    '''/////////////////////////////////////////////////////////////////////
    ''' <summary>
    ''' 辞書にある言語名称をプロパティにセットする
    ''' </summary>
    ''' <param name="lang">セットする言語</param>
    '''/////////////////////////////////////////////////////////////////////
    Public Sub SetLanguageText(ByVal lang As LanguageKeys)
        ' The name read from XML is kept when the dictionary is Nothing or has no entry for
        ' _textID, so this must run after ReadFieldXML.
        If FixedDatas.Text_Dictionary Is Nothing = False AndAlso FixedDatas.Text_Dictionary.ContainsKey(_textID) = True Then
            _name = FixedDatas.Text_Dictionary(_textID).Text(lang)
        End If
    End Sub

End Class

Public Class FixedRemoteControllers
    Inherits DataFixedKeyCollectionBase(Of FixedRemoteControllers, Integer, FixedRemoteController)

    Private Const _tableName As String = "FixedRemoteController"
    Private Const _xmlDataSetName As String = "03_Accessories"
    Private Const _xmlTableName As String = "RemoteControllers"

    ''' <summary>
    ''' コンストラクタコンストラクタ
    ''' </summary>
    ''' <param name="xmlDataSets">CommonInformationクラスで保持しているdataTable</param>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' The data set name is matched without regard to case. If no matching data set or table
        ' exists, the collection stays empty.
        Dim ds As System.Data.DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If ds Is Nothing = False AndAlso ds.Tables.Contains(_xmlTableName) Then
            Dim dt As System.Data.DataTable = ds.Tables(_xmlTableName)
            ' This numeric copy of Order makes the Select sort by number rather than by text.
            ' Adding it a second time to the same table throws on the duplicate column name.
            dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")
            For Each dr As DataRow In dt.Select("", "IOrder ASC")
                ' Add returns the new item for the row's Key, and ReadFieldXML fills it, so items
                ' are added in ascending Order.
                Add(CInt(dr("Key"))).ReadFieldXML(dt, dr)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Every item gets the full controller collection and the option collection; remocons may be
    ''' this very collection. Call this only after both collections are fully loaded, or later keys
    ''' stay mapped to Nothing.
    ''' </summary>
    Public Sub ReLinkRelation(ByVal remocons As FixedRemoteControllers, ByVal iuOptions As FixedIndoorUnit_Options)
        For Each remocon As FixedRemoteController In Me
            remocon.ReLinkRelation(remocons, iuOptions)
        Next
    End Sub

    '''/////////////////////////////////////////////////////////////////////
    ''' <summary>
    ''' キーを指定して項目を新規作成します
    ''' </summary>
    ''' <param name="key">作成するオブジェクトのキー</param>
    ''' <remarks>アイテムを新規作成する処理をここに記述します</remarks>
    '''/////////////////////////////////////////////////////////////////////
    Protected Overloads Overrides Function CreateItem(ByVal key As Integer) As Object
        ' Creates an empty controller bound to this collection. Its fields stay at the constructor
        ' defaults until ReadFieldXML fills them.
        Return New FixedRemoteController(Me, key)
    End Function

End Class
