' Holds the fixed master records for central controllers, one object per row of a DataTable that
' comes from an XML dataset or a database. Building the collection runs ReadFieldXML on every row,
' which stores plain values plus integer keys that point to other controllers. A second pass,
' ReLinkRelation on the collection, must follow once every key exists, because only then can it
' turn OutObj1, OutObj2, InsideIF and the connect keys into object references. The XML constructor
' also sorts rows numerically by Category and Order and keeps the largest MaxPerLine.
' SetLanguageText swaps the name for localized text, and GetAgeMergeAllModelNameText joins the
' model numbers that share an age merge key.
Imports MELRERO.Xml
Imports MELRERO.Base

<Serializable()> _
Public Class FixedCentralController
    Inherits DataFixedKeyObjectItemBase(Of FixedCentralControllers, Integer, FixedCentralController)
    '属性格納先
    Public Sub New(ByVal ownerCollection As FixedCentralControllers, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
        _combinedProducts = New List(Of ProductEnum)
        _combinedRegions = New List(Of SecondRegionKeys)
        _line2onLine1ConnectKeys = New List(Of Integer)
    End Sub
    '-----------------------------------------------------------------------
    '　Overridesプロパティはありません。
    '-----------------------------------------------------------------------

    '-----------------------------------------------------------------------
    '　フィールドデータの定義（機器毎に異なります）
    '-----------------------------------------------------------------------
    'DataTable CentralControllerフィールドとの対応（別名[]があるもの）
    'XmlTable　FixedDataフィールドとの対応（別名[]があるもの）
    Protected _category As Integer = 0
    Protected _order As Integer = 0
    Protected _textID As Integer = 0
    Protected _name As String = ""
    Protected _settingFileName As String = "" '制御設定ファイル名
    Protected _subText As String = ""
    Protected _typeName As String = ""
    Protected _modelNumber As String = ""
    Protected _imageName As String = ""
    Protected _hideFlag As Boolean = False
    Protected _isScheduleTimer As Boolean = False
    Protected _relayFlag As Boolean = False
    ''' <summary>
    ''' Each Key/reference pair below works the same way. The key comes from the row, with 0 meaning
    ''' no link. The reference stays Nothing until ReLinkRelation finds the key in the collection.
    ''' </summary>
    Protected _outObj1Key As Integer = 0
    Protected _outObj1 As FixedCentralController = Nothing
    Protected _outObj2Key As Integer = 0
    Protected _outObj2 As FixedCentralController = Nothing
    Protected _insideIFKey As Integer = 0
    Protected _insideIF As FixedCentralController = Nothing
    ''' <summary>
    ''' When True, ReLinkRelation discards the parsed keys and links every controller in the
    ''' collection, including this one.
    ''' </summary>
    Protected _isAllConnectControllerKeys As Boolean = False
    Protected _tccLinkUnits As Integer = 0
    Protected _outComLine As Integer = 0
    Protected _outUnitsByLine As Integer = 0
    Protected _inUnitsByLine As Integer = 0
    Protected _inUnitsByBMS As Integer = 0
    Protected _eneMonIFs As Integer = 0
    Protected _digiIOIFs As Integer = 0
    Protected _relayIFmax As Integer = 0
    Protected _modbusIFmaxConn As Integer = 0
    ''' <summary>
    ''' Keys are parsed from ConnectControllerKeys with Nothing as the value, and ReLinkRelation
    ''' fills in the values later.
    ''' </summary>
    Protected _connectControllers As New Dictionary(Of Integer, FixedCentralController)
    Protected _combinedProducts As List(Of ProductEnum)
    Protected _combinedRegions As List(Of SecondRegionKeys)

    Protected _maxPerLine As Integer = 0
    Protected _ageMergeKey As Integer = 0
    ''' <summary>
    ''' This default stays in place when the source table has no AgeNumber column.
    ''' </summary>
    Protected _ageNumber As GlobalModule.AgeNumber = GlobalModule.AgeNumber.TypeOld_1
    Protected _line2onLine1ConnectKeys As List(Of Integer)
    Protected _powerCaption As String = ""

    Public ReadOnly Property Category() As Integer
        Get
            Return Me._category
        End Get
    End Property
    Public ReadOnly Property Order() As Integer
        Get
            Return Me._order
        End Get
    End Property
    Public ReadOnly Property TextID() As Integer
        Get
            Return Me._textID
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return Me._name
        End Get
    End Property
    Public ReadOnly Property SettingFileName() As String
        Get
            Return Me._settingFileName
        End Get
    End Property
    Public ReadOnly Property SubText() As String
        Get
            Return Me._subText
        End Get
    End Property

    Public ReadOnly Property TypeName() As String
        Get
            Return Me._typeName
        End Get
    End Property

    Public ReadOnly Property ModelNumber() As String
        Get
            Return Me._modelNumber
        End Get
    End Property
    Public ReadOnly Property ImageName() As String
        Get
            Return Me._imageName
        End Get
    End Property
    Public ReadOnly Property HideFlag() As Boolean
        Get
            Return Me._hideFlag
        End Get
    End Property
    Public ReadOnly Property IsScheduleTimer() As Boolean
        Get
            Return Me._isScheduleTimer
        End Get
    End Property
    Public ReadOnly Property RelayFlag() As Boolean
        Get
            Return Me._relayFlag
        End Get
    End Property
    Public ReadOnly Property OutObj1Key() As Integer
        Get
            Return Me._outObj1Key
        End Get
    End Property
    Public ReadOnly Property OutObj1() As FixedCentralController
        Get
            Return Me._outObj1
        End Get
    End Property
    Public ReadOnly Property OutObj2Key() As Integer
        Get
            Return Me._outObj2Key
        End Get
    End Property
    Public ReadOnly Property OutObj2() As FixedCentralController
        Get
            Return Me._outObj2
        End Get
    End Property
    Public ReadOnly Property InsideIFKey() As Integer
        Get
            Return Me._insideIFKey
        End Get
    End Property
    Public ReadOnly Property InsideIF() As FixedCentralController
        Get
            Return Me._insideIF
        End Get
    End Property
    Public ReadOnly Property IsAllConnectControllerKeys() As Boolean
        Get
            Return Me._isAllConnectControllerKeys
        End Get
    End Property
    Public ReadOnly Property TccLinkUnits() As Integer
        Get
            Return Me._tccLinkUnits
        End Get
    End Property
    Public ReadOnly Property OutComLine() As Integer
        Get
            Return Me._outComLine
        End Get
    End Property
    Public ReadOnly Property OutUnitsByLine() As Integer
        Get
            Return Me._outUnitsByLine
        End Get
    End Property
    Public ReadOnly Property InUnitsByLine() As Integer
        Get
            Return Me._inUnitsByLine
        End Get
    End Property
    Public ReadOnly Property InUnitsByBMS() As Integer
        Get
            Return Me._inUnitsByBMS
        End Get
    End Property
    Public ReadOnly Property EneMonIFs() As Integer
        Get
            Return Me._eneMonIFs
        End Get
    End Property
    Public ReadOnly Property DigiIOIFs() As Integer
        Get
            Return Me._digiIOIFs
        End Get
    End Property
    Public ReadOnly Property RelayIFmax() As Integer
        Get
            Return Me._relayIFmax
        End Get
    End Property
    Public ReadOnly Property ModbusIFmaxConn() As Integer
        Get
            Return Me._modbusIFmaxConn
        End Get
    End Property
    ''' <summary>
    ''' Returns the live dictionary. A key whose controller was not found by ReLinkRelation still
    ''' maps to Nothing.
    ''' </summary>
    Public ReadOnly Property ConnectControllers() As Dictionary(Of Integer, FixedCentralController)
        Get
            Return Me._connectControllers
        End Get
    End Property
    Public ReadOnly Property MaxPerLine() As Integer
        Get
            Return Me._maxPerLine
        End Get
    End Property

    Public ReadOnly Property AgeNumber() As GlobalModule.AgeNumber
        Get
            Return Me._ageNumber
        End Get
    End Property
    Public ReadOnly Property AgeMergeKey() As Integer
        Get
            Return Me._ageMergeKey
        End Get
    End Property
    Public ReadOnly Property Line2onLine1ConnectKeys() As List(Of Integer)
        Get
            Return Me._line2onLine1ConnectKeys
        End Get
    End Property
    Public ReadOnly Property PowerCaption As String
        Get
            Return _powerCaption
        End Get
    End Property
    ''' <summary>
    ''' フィールドの読込み
    ''' </summary>
    ''' <param name="dt">読み込むデータテーブル</param>
    ''' <param name="dr">読み込むデータテーブルの１行分のデータを含むDataRow</param>
    ''' <remarks>読込み対象のデータにフィールドデータを含むフィールド、XMLファイル用</remarks>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        Me._category = FixedDatas.ReadFixedDataInteger(dt, dr, "Category", 0)
        Me._order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        Me._textID = FixedDatas.ReadFixedDataInteger(dt, dr, "TextID", 0)
        Me._name = FixedDatas.ReadFixedDataString(dt, dr, "Name", "")
        Me._settingFileName = FixedDatas.ReadFixedDataString(dt, dr, "SettingFileName", "")
        Me._subText = FixedDatas.ReadFixedDataString(dt, dr, "SubText", "")
        Me._typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        Me._modelNumber = FixedDatas.ReadFixedDataString(dt, dr, "ModelNumber", "")
        Me._imageName = FixedDatas.ReadFixedDataString(dt, dr, "ImageName", "")
        Me._hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        ' AgeNumber is read only when the column exists. Without the column, the value already
        ' held stays in place (TypeOld_1 on a fresh object).
        If dt.Columns.Contains("AgeNumber") Then
            Me._ageNumber = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "AgeNumber", 0), GlobalModule.AgeNumber)
        End If
        Me._isScheduleTimer = FixedDatas.ReadFixedDataBoolean(dt, dr, "IsScheduleTimer", False)
        Me._relayFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "RelayFlag", False)
        Me._outObj1Key = FixedDatas.ReadFixedDataInteger(dt, dr, "OutObj1", 0)
        ' Any earlier reference is dropped so it cannot point at a stale object. ReLinkRelation
        ' restores it.
        Me._outObj1 = Nothing
        Me._outObj2Key = FixedDatas.ReadFixedDataInteger(dt, dr, "OutObj2", 0)
        Me._outObj2 = Nothing
        Me._insideIFKey = FixedDatas.ReadFixedDataInteger(dt, dr, "InsideIF", 0)
        Me._insideIF = Nothing
        ' "ALL" matches in any letter case. Any other text is a comma list where non-numeric
        ' entries are skipped, e.g. "3,x,5" yields keys 3 and 5. Dictionary.Add throws on a
        ' repeated key, so "3,3" makes the read fail.
        Dim connectControllerKeys As String = FixedDatas.ReadFixedDataString(dt, dr, "ConnectControllerKeys", "")
        Me._isAllConnectControllerKeys = False
        If connectControllerKeys.ToUpper = "ALL" Then
            Me._isAllConnectControllerKeys = True
        ElseIf connectControllerKeys <> "" Then
            Dim texts() As String = connectControllerKeys.Split(","c)
            For Each text As String In texts
                If IsNumeric(text) Then
                    Me._connectControllers.Add(Integer.Parse(text), Nothing)
                End If
            Next
        End If
        Me._tccLinkUnits = FixedDatas.ReadFixedDataInteger(dt, dr, "TccLinkUnits", 0)
        Me._outComLine = FixedDatas.ReadFixedDataInteger(dt, dr, "OutComLine", 0)
        Me._outUnitsByLine = FixedDatas.ReadFixedDataInteger(dt, dr, "OutUnitsByLine", 0)
        Me._inUnitsByLine = FixedDatas.ReadFixedDataInteger(dt, dr, "InUnitsByLine", 0)
        Me._inUnitsByBMS = FixedDatas.ReadFixedDataInteger(dt, dr, "InUnitsByBMS", 0)
        Me._eneMonIFs = FixedDatas.ReadFixedDataInteger(dt, dr, "EneMonIFs", 0)
        Me._digiIOIFs = FixedDatas.ReadFixedDataInteger(dt, dr, "DigiIOIFs", 0)
        Me._relayIFmax = FixedDatas.ReadFixedDataInteger(dt, dr, "RelayIFmax", 0)
        Me._modbusIFmaxConn = FixedDatas.ReadFixedDataInteger(dt, dr, "ModbusIFmaxConn", 0)
        Me._maxPerLine = FixedDatas.ReadFixedDataInteger(dt, dr, "MaxPerLine", 0)

        Me._ageMergeKey = FixedDatas.ReadFixedDataInteger(dt, dr, "AgeMergeKey", 0)
        Me._powerCaption = FixedDatas.ReadFixedDataString(dt, dr, "PowerCaption", "")
        ' Clearing first makes each list reflect only this row. TryParse drops entries that are
        ' not integers, e.g. "1,,2" gives 1 and 2, and the numbers are cast to the enum without a
        ' range check.
        Me._combinedProducts.Clear()
        Dim types As String = FixedDatas.ReadFixedDataString(dt, dr, "CombinedProducts", "")
        If types <> "" Then
            Dim texts() As String = types.Split(","c)
            For Each text As String In texts
                Dim n As Integer = 0
                If Integer.TryParse(text, n) Then
                    Me._combinedProducts.Add(CType(n, ProductEnum))
                End If
            Next
        End If
        Me._combinedRegions.Clear()
        Dim regions As String = FixedDatas.ReadFixedDataString(dt, dr, "CombinedRegions", "")
        If regions <> "" Then
            Dim texts() As String = regions.Split(","c)
            For Each text As String In texts
                Dim n As Integer = 0
                If Integer.TryParse(text, n) Then
                    Me._combinedRegions.Add(CType(n, SecondRegionKeys))
                End If
            Next
        End If
        Me._line2onLine1ConnectKeys.Clear()
        Dim line2on1 As String = FixedDatas.ReadFixedDataString(dt, dr, "Line2on1ConnectKeys", "")
        If line2on1 <> "" Then
            Dim texts() As String = line2on1.Split(","c)
            For Each text As String In texts
                Dim n As Integer = 0
                If Integer.TryParse(text, n) Then
                    Me._line2onLine1ConnectKeys.Add(n)
                End If
            Next
        End If
    End Sub
    Public Sub ReadFieldXML_OLD(ByRef dt As DataTable, ByVal dr As DataRow)
    End Sub
    ''' <summary>
    ''' A key of 0 or a key missing from centrals leaves that reference unchanged, which after
    ''' ReadFieldXML means Nothing. The centrals argument is normally the complete collection.
    ''' </summary>
    Public Sub ReLinkRelation(ByVal centrals As FixedCentralControllers)
        If Me._outObj1Key <> 0 AndAlso centrals.Contains(Me._outObj1Key) Then
            Me._outObj1 = centrals(Me._outObj1Key)
        End If
        If Me._outObj2Key <> 0 AndAlso centrals.Contains(Me._outObj2Key) Then
            Me._outObj2 = centrals(Me._outObj2Key)
        End If
        If Me._insideIFKey <> 0 AndAlso centrals.Contains(Me._insideIFKey) Then
            Me._insideIF = centrals(Me._insideIFKey)
        End If
        If Me._isAllConnectControllerKeys Then
            ' The "ALL" case rebuilds the dictionary from every controller in centrals, this one
            ' included.
            Me._connectControllers.Clear()
            For Each central As FixedCentralController In centrals
                Me._connectControllers.Add(central.Key, central)
            Next
        Else
            ' The loop walks a ToList copy of the keys because assigning values while enumerating
            ' the live Keys collection would invalidate the enumerator.
            For Each conKey As Integer In Me._connectControllers.Keys.ToList
                If conKey <> 0 AndAlso centrals.Contains(conKey) Then
                    Me._connectControllers(conKey) = centrals(conKey)
                End If
            Next
        End If
    End Sub
    Public Sub ReLinkRelation_OLD(ByVal centrals As FixedCentralControllers)
    End Sub
    Public ReadOnly Property CombinedProducts() As List(Of ProductEnum)
        Get
            Return Me._combinedProducts
        End Get
    End Property
    Public ReadOnly Property CombinedRegions() As List(Of SecondRegionKeys)
        Get
            Return Me._combinedRegions
        End Get
    End Property
    Public Function CheckCombined(ByVal product As ProductEnum, ByVal region As SecondRegionKeys, Optional ByVal withOutHide As Boolean = False) As Boolean
        ' The combination rule lives in FixedDatas.CheckCombined, and this call only passes itself
        ' along with the arguments.
        Return FixedDatas.CheckCombined(Me, product, region, withOutHide)
    End Function

    ''' <summary>
    ''' The name is overwritten only when the shared text dictionary is loaded and holds this
    ''' TextID. Otherwise the name read from the row stays.
    ''' </summary>
    Public Sub SetLanguageText(ByVal lang As LanguageKeys)
        If FixedDatas.Text_Dictionary IsNot Nothing AndAlso FixedDatas.Text_Dictionary.ContainsKey(Me._textID) Then
            Me._name = FixedDatas.Text_Dictionary(Me._textID).Text(lang)
        End If

    End Sub

    Public ReadOnly Property IsNewAgeNumber As Boolean
        Get
            Dim ret As Boolean = False
            ' Only New_0 counts as new.
            If Me._ageNumber = GlobalModule.AgeNumber.New_0 Then
                ret = True
            End If
            Return ret
        End Get
    End Property

    Public ReadOnly Property IsOldAgeNumber As Boolean
        Get
            Dim ret As Boolean = False
            ' Every value except New_0 and OutScope counts as old. OutScope is therefore neither
            ' new nor old.
            If Me._ageNumber <> GlobalModule.AgeNumber.New_0 AndAlso _
                Me._ageNumber <> GlobalModule.AgeNumber.OutScope Then
                ret = True
            End If
            Return ret
        End Get
    End Property

End Class

''' <summary>
''' Collection of FixedCentralController keyed by the integer Key column. It is built from either a
''' database DataSet or a list of XML DataSets.
''' </summary>
Public Class FixedCentralControllers
    Inherits DataFixedKeyCollectionBase(Of FixedCentralControllers, Integer, FixedCentralController)

    Private Const _tableName As String = "CentralController" 'データベースのカラム
    Private Const _xmlDataSetName As String = "03_Accessories"
    Private Const _xmlTableName As String = "CentralControllers"

    ''' <summary>
    ''' Rows are added in table order. If the table is absent, the collection stays empty. This
    ''' constructor does not update _totalMaxPerLine, so TotalMaxPerLine stays 0 for a collection
    ''' built this way.
    ''' </summary>
    Public Sub New(ByRef ds As DataSet)
        MyBase.New()
        If ds.Tables.Contains(_tableName) Then
            Dim dt As DataTable = ds.Tables(_tableName)
            For Each dr As DataRow In dt.Rows
                Me.Add(CInt(dr("Key"))).ReadFieldXML(dt, dr)
            Next
        End If
    End Sub
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        MyBase.New()
        ' The dataset is chosen by a case-insensitive name match. If none matches, the collection
        ' stays empty.
        Dim ds As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If ds IsNot Nothing AndAlso ds.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = ds.Tables(_xmlTableName)
            ' XML values arrive as text, which would sort "10" before "2". The computed integer
            ' columns let Select order rows numerically by Category and then Order. The columns
            ' are added to the caller's table, so building twice from the same DataSet raises on
            ' the existing column names.
            dt.Columns.Add("ICategory", GetType(Integer), "Convert(Category, 'System.Int32')")
            dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")
            For Each dr As DataRow In dt.Select("", "ICategory ASC,IOrder ASC")
                Dim fc As FixedCentralController = Me.Add(CInt(dr("Key")))
                fc.ReadFieldXML(dt, dr)
                ' This keeps a running maximum, e.g. MaxPerLine values 4, 8 and 6 leave
                ' TotalMaxPerLine at 8.
                Me._totalMaxPerLine = Math.Max(Me._totalMaxPerLine, fc.MaxPerLine)
            Next

        End If

    End Sub

    Protected _totalMaxPerLine As Integer = 0
    Public ReadOnly Property TotalMaxPerLine As Integer
        Get
            Return _totalMaxPerLine
        End Get
    End Property
    ''' <summary>
    ''' Each controller resolves its own keys against the passed collection. Call this once all rows
    ''' are loaded.
    ''' </summary>
    Public Sub ReLinkRelation(ByVal centrals As FixedCentralControllers)
        For Each central As FixedCentralController In Me
            central.ReLinkRelation(centrals)
        Next
    End Sub
    ''' <summary>
    ''' Supplies the concrete item type whenever the base collection creates an entry for a new key.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedCentralController(Me, key)
    End Function
    ''' <summary>
    ''' Joins the distinct model numbers of controllers with the given AgeMergeKey, in collection
    ''' order, separated by the connect text with spaces around it. For example, models A, B and A
    ''' with "or" give "A or B". No match gives "".
    ''' </summary>
    Public Function GetAgeMergeAllModelNameText(ByVal ageMergeKey As Integer, ByVal connectText As String) As String
        Dim result As String = ""
        Dim modelNumbers As New List(Of String)
        For Each cen As FixedCentralController In Me
            If cen.AgeMergeKey = ageMergeKey AndAlso Not modelNumbers.Contains(cen.ModelNumber) Then
                If result = "" Then
                    result = cen.ModelNumber
                Else
                    result &= " " & connectText & " " & cen.ModelNumber
                End If
                modelNumbers.Add(cen.ModelNumber)
            End If
        Next
        Return result
    End Function
End Class
