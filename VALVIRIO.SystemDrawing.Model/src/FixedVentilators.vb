''' <summary>
''' Holds one ventilator model's fixed master data, keyed by an integer inside its owning
''' FixedVentilators collection. FixedVentilators takes the "Ventilator" table from the
''' "02_IndoorUnit" DataSet, sorts its rows by division and order, creates one item per row and
''' fills it through ReadFieldXML. ReadFieldXML stores the scalar columns and turns comma-separated
''' key columns into lists, and into dictionaries whose values start as Nothing. A later
''' ReLinkRelation pass replaces those placeholders and the division key with objects from the
''' FixedDatas collections. After loading, callers only read the item, through its properties and
''' its image-name and 50/60 Hz electrical lookups.
''' </summary>
<Serializable()> _
Public Class FixedVentilator
    Inherits DataFixedKeyObjectItemBase(Of FixedVentilators, Integer, FixedVentilator) '' 連番キー、項目数

    '' 必用な情報　Key,（区分）、名称、モデル/サイズn


#Region "Field"
    ''' <summary>
    ''' Raw division key from the row. ReLinkRelation resolves it into _division, and _division
    ''' stays Nothing when VentilatorDivisions has no such key.
    ''' </summary>
    Protected _divisionKey As Integer = 0
    Protected _division As FixedVentilatorDivision = Nothing
    Protected _order As Integer = 0
    Protected _typeName As String = "" ''機種名称
    Protected _modelName As String = "" ''オモテ型式（型式1）
    Protected _hideFlag As Boolean = False '' 使用しない

    ''' <summary>
    ''' Nothing until ReadFieldXML runs. ReadFieldXML replaces it with a new list, which is empty
    ''' when the column is blank.
    ''' </summary>
    Protected _regionKeys As List(Of GlobalModule.SecondRegionKeys) = Nothing ''適用地域()
    Protected _cycle As New List(Of Integer) '' 周波数区分

    ''' <summary>
    ''' Has no initializer, so it is Nothing before ReadFieldXML. It works as a key set: values are
    ''' added as Nothing, and ReLinkRelation never fills them.
    ''' </summary>
    Protected _systemDivisions As Dictionary(Of Integer, Object) ''適用システム

    Protected _imageName As String = "" ''展開図名称 キー
    Protected _cadNameSys As String = ""
    Protected _cadNameFloor As String = ""

    Protected _airVolumeMin As Decimal = 0
    Protected _airVolumeMax As Decimal = 0

    ''' <summary>
    ''' These four dictionaries are Nothing until ReadFieldXML creates them, so ReLinkRelation must
    ''' not run first. After relinking, any key missing from its master collection still maps to
    ''' Nothing, so readers must check each value.
    ''' </summary>
    Protected _options As Dictionary(Of Integer, FixedIndoorUnit_Option) = Nothing
    Protected _connector As Dictionary(Of Integer, FixedIndoorUnit_Option) = Nothing
    Protected _localops As Dictionary(Of Integer, FixedIndoorUnit_Option) = Nothing
    Protected _remoteControllers As Dictionary(Of Integer, FixedRemoteController) = Nothing
    Protected _fanSpeeds As Integer = 0
    ''' <summary>
    ''' Electrical values kept as a 50 Hz pair and a 60 Hz pair; GetMOCPValue and GetMCAValue pick
    ''' one pair from the cycle.
    ''' </summary>
    Protected _mOCPValue50 As Decimal = 0
    Protected _mCAValue50 As Decimal = 0
    Protected _mOCPValue60 As Decimal = 0
    Protected _mCAValue60 As Decimal = 0
    '' 200V,240Vの容量定義は(4,200,50,13,5,IVの場合)

    Protected _ageNumber As GlobalModule.AgeNumber = GlobalModule.AgeNumber.TypeOld_1

#End Region


#Region "Property"

    Public ReadOnly Property DivisionKey() As Integer
        Get
            Return _divisionKey
        End Get
    End Property

    Public ReadOnly Property Division() As FixedVentilatorDivision
        Get
            Return _division
        End Get
    End Property

    Public ReadOnly Property Order() As Integer
        Get
            Return _order
        End Get
    End Property

    Public ReadOnly Property TypeName() As String
        Get
            Return _typeName
        End Get
    End Property

    Public ReadOnly Property ModelName() As String
        Get
            Return _modelName
        End Get
    End Property

    Public ReadOnly Property HideFlag() As Boolean
        Get
            Return _hideFlag
        End Get
    End Property


    Public ReadOnly Property RegionKeys() As List(Of GlobalModule.SecondRegionKeys)
        Get
            Return _regionKeys
        End Get
    End Property

    Public ReadOnly Property Cycle() As List(Of Integer)
        Get
            Return _cycle
        End Get
    End Property

    Public ReadOnly Property SystemDivisions() As Dictionary(Of Integer, Object)
        Get
            Return _systemDivisions
        End Get
    End Property

    Public ReadOnly Property ImageName() As String
        Get
            Return _imageName
        End Get
    End Property

    Public ReadOnly Property CadNameSys() As String
        Get
            Return _cadNameSys
        End Get
    End Property

    Public ReadOnly Property CadNameFloor() As String
        Get
            Return _cadNameFloor
        End Get
    End Property

    Public ReadOnly Property AirVolumeMin() As Decimal
        Get
            Return _airVolumeMin
        End Get
    End Property

    Public ReadOnly Property AirVolumeMax() As Decimal
        Get
            Return _airVolumeMax
        End Get
    End Property

    Public ReadOnly Property Options() As Dictionary(Of Integer, FixedIndoorUnit_Option)
        Get
            Return _options
        End Get
    End Property

    Public ReadOnly Property Connector() As Dictionary(Of Integer, FixedIndoorUnit_Option)
        Get
            Return _connector
        End Get
    End Property

    Public ReadOnly Property Localops() As Dictionary(Of Integer, FixedIndoorUnit_Option)
        Get
            Return _localops
        End Get
    End Property

    Public ReadOnly Property RemoteControllers() As Dictionary(Of Integer, FixedRemoteController)
        Get
            Return _remoteControllers
        End Get
    End Property

    Public ReadOnly Property FanSpeeds() As Integer
        Get
            Return _fanSpeeds
        End Get
    End Property

    Public ReadOnly Property MOCPValue50() As Decimal
        Get
            Return _mOCPValue50
        End Get
    End Property

    Public ReadOnly Property MCAValue50() As Decimal
        Get
            Return _mCAValue50
        End Get
    End Property

    Public ReadOnly Property MOCPValue60() As Decimal
        Get
            Return _mOCPValue60
        End Get
    End Property

    Public ReadOnly Property MCAValue60() As Decimal
        Get
            Return _mCAValue60
        End Get
    End Property

    Public ReadOnly Property AgeNumber() As GlobalModule.AgeNumber
        Get
            Return _ageNumber
        End Get
    End Property

#End Region

    Public Sub New(ByVal ownerCollection As FixedVentilators, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Overwrites every field from one row, passing a fallback of 0, "" or False for each column.
    ''' It must run before ReLinkRelation, which walks the dictionaries created here.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        '' Name
        _divisionKey = FixedDatas.ReadFixedDataInteger(dt, dr, "DivisionKey", 0)
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        _typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        _modelName = FixedDatas.ReadFixedDataString(dt, dr, "ModelName", "")
        _hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        ' AgeNumber is read only when the column exists; otherwise the field keeps TypeOld_1. When
        ' the column exists, the integer fallback 0 is cast to the enum.
        If dt.Columns.Contains("AgeNumber") Then
            _ageNumber = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "AgeNumber", 0), GlobalModule.AgeNumber)
        End If
        '' 適用地域keys．
        _regionKeys = New List(Of GlobalModule.SecondRegionKeys)
        ' A blank column splits into one empty element, which fails TryParse, so the list comes
        ' out empty. Non-numeric elements are skipped, so "1,,3" gives [1, 3].
        Dim keyElems As String() = Split(FixedDatas.ReadFixedDataString(dt, dr, "RegionKeys", ""), ",")
        Dim keyElem As String
        Dim rKey As Integer
        For Each keyElem In keyElems
            rKey = 0
            If Integer.TryParse(keyElem, rKey) Then
                _regionKeys.Add(CType(keyElem, GlobalModule.SecondRegionKeys))
            End If
        Next

        '' 周波数区分
        _cycle = New List(Of Integer)
        ' Parsed the same way; a repeated value such as "50,50" is kept twice because this is a
        ' list.
        keyElems = Split(FixedDatas.ReadFixedDataString(dt, dr, "Cycle", ""), ",")
        For Each keyElem In keyElems
            rKey = 0
            If Integer.TryParse(keyElem, rKey) Then
                _cycle.Add(CType(keyElem, Integer))
            End If
        Next

        '' システム区分
        _systemDivisions = New Dictionary(Of Integer, Object)
        ' Keys go into a dictionary, so a repeated key such as "2,2" makes Add throw an
        ' ArgumentException.
        keyElems = Split(FixedDatas.ReadFixedDataString(dt, dr, "SystemDivisionKeys", ""), ",")
        For Each keyElem In keyElems
            rKey = 0
            If Integer.TryParse(keyElem, rKey) Then
                _systemDivisions.Add(CType(keyElem, Integer), Nothing)
            End If
        Next

        _imageName = FixedDatas.ReadFixedDataString(dt, dr, "ImageName", "")
        _cadNameSys = FixedDatas.ReadFixedDataString(dt, dr, "CadNameSys", "")
        _cadNameFloor = FixedDatas.ReadFixedDataString(dt, dr, "CadNameFloor", "")
        _airVolumeMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "AirVolumeMin", 0)
        _airVolumeMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "AirVolumeMax", 0)

        ''オプション
        _options = New Dictionary(Of Integer, FixedIndoorUnit_Option)

        ' Only the option keys are stored here; ReLinkRelation swaps the Nothing values for
        ' FixedDatas.IndoorUnit_Options entries.
        keyElems = Split(FixedDatas.ReadFixedDataString(dt, dr, "OptionKeys", ""), ",")
        For Each keyElem In keyElems
            rKey = 0
            If Integer.TryParse(keyElem, rKey) Then
                _options.Add(CType(keyElem, Integer), Nothing)
            End If
        Next

        ''_options接続基板
        _connector = New Dictionary(Of Integer, FixedIndoorUnit_Option)
        keyElems = Split(FixedDatas.ReadFixedDataString(dt, dr, "ConnectKeys", ""), ",")
        For Each keyElem In keyElems
            rKey = 0
            If Integer.TryParse(keyElem, rKey) Then
                _connector.Add(CType(keyElem, Integer), Nothing)
            End If
        Next
        _localops = New Dictionary(Of Integer, FixedIndoorUnit_Option)
        keyElems = Split(FixedDatas.ReadFixedDataString(dt, dr, "LocalopKey", ""), ",")
        For Each keyElem In keyElems
            rKey = 0
            If Integer.TryParse(keyElem, rKey) Then
                _localops.Add(CType(keyElem, Integer), Nothing)
            End If
        Next


        ' Remote-controller keys are resolved later against FixedDatas.RemoteControllers, not
        ' against the option master used for the three dictionaries above.
        _remoteControllers = New Dictionary(Of Integer, FixedRemoteController)
        keyElems = Split(FixedDatas.ReadFixedDataString(dt, dr, "RemoteControllerKeys", ""), ",")
        For Each keyElem In keyElems
            rKey = 0
            If Integer.TryParse(keyElem, rKey) Then
                _remoteControllers.Add(CType(keyElem, Integer), Nothing)
            End If
        Next

        _fanSpeeds = FixedDatas.ReadFixedDataInteger(dt, dr, "FanSpeeds", 0)
        _mOCPValue50 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MOCPValue50", 0)
        _mCAValue50 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MCAValue50", 0)
        _mOCPValue60 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MOCPValue60", 0)
        _mCAValue60 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MCAValue60", 0)
    End Sub

    Public Sub ReadFieldXML_OLD(ByRef dt As DataTable, ByVal dr As DataRow)
    End Sub

    ''' <summary>
    ''' Run this after ReadFieldXML and after FixedDatas has loaded VentilatorDivisions,
    ''' IndoorUnit_Options and RemoteControllers; otherwise the lookups find nothing and the values
    ''' stay Nothing. Calling it again just reassigns the same entries.
    ''' </summary>
    Public Sub ReLinkRelation()
        If FixedDatas.VentilatorDivisions.Contains(_divisionKey) Then
            _division = FixedDatas.VentilatorDivisions.Item(_divisionKey)
        End If

        Dim pair As Integer
        ' Keys.ToList takes a snapshot of the keys, so the loop can write values into the same
        ' dictionary while it iterates.
        For Each pair In _options.Keys.ToList
            If FixedDatas.IndoorUnit_Options.Contains(pair) Then
                _options.Item(pair) = FixedDatas.IndoorUnit_Options.Item(pair)
            End If
        Next

        For Each pair In _connector.Keys.ToList
            If FixedDatas.IndoorUnit_Options.Contains(pair) Then
                _connector.Item(pair) = FixedDatas.IndoorUnit_Options.Item(pair)
            End If
        Next

        For Each pair In _localops.Keys.ToList
            If FixedDatas.IndoorUnit_Options.Contains(pair) Then
                _localops.Item(pair) = FixedDatas.IndoorUnit_Options.Item(pair)
            End If
        Next

        For Each pair In _remoteControllers.Keys.ToList
            If FixedDatas.RemoteControllers.Contains(pair) Then
                _remoteControllers.Item(pair) = FixedDatas.RemoteControllers.Item(pair)
            End If
        Next

    End Sub

    Public Sub ReLinkRelation_OLD()
    End Sub

    Public Function ImageViewName(ByVal isTopView As Boolean) As String
        If isTopView Then
            If CadNameFloor.Length > 0 Then
                ImageViewName = CadNameFloor + "@TopView"
            Else
                ImageViewName = ""
            End If
        Else
            ImageViewName = ImageName
        End If
    End Function

    ''周波数によるＯＣＰ/ＭＣＡを返す。
    Public Function GetMOCPValue(ByVal cycle As CycleKeys) As Decimal
        ' Only Hz50 selects the 50 Hz value; any other CycleKeys value falls through to the 60 Hz
        ' value.
        If cycle = CycleKeys.Hz50 Then
            GetMOCPValue = _mOCPValue50
        Else
            GetMOCPValue = _mOCPValue60
        End If
    End Function

    Public Function GetMCAValue(ByVal cycle As CycleKeys) As Decimal
        If cycle = CycleKeys.Hz50 Then
            GetMCAValue = _mCAValue50
        Else
            GetMCAValue = _mCAValue60
        End If
    End Function


End Class

''' <summary>
''' Collection of FixedVentilator items keyed by the row's Key column, filled from the XML DataSet
''' in division-then-order sequence.
''' </summary>
Public Class FixedVentilators
    Inherits DataFixedKeyCollectionBase(Of FixedVentilators, Integer, FixedVentilator)

    Private Const _xmlDataSetName As String = "02_IndoorUnit"
    Private Const _xmlTableName As String = "Ventilator"
    ''' <summary>
    ''' Reads nothing, so a collection built from a connection stays empty.
    ''' </summary>
    Public Sub New(ByVal cn As OleDb.OleDbConnection)
        '' EXCEL からの読込廃止
    End Sub

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' The DataSet name is compared case-insensitively. If the DataSet or the table is absent,
        ' the collection stays empty and no error is raised.
        Dim dataSet As DataSet = xmlDataSets.Find(Function(x) (x.DataSetName.ToUpper = _xmlDataSetName.ToUpper))
        If dataSet IsNot Nothing AndAlso dataSet.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = dataSet.Tables.Item(_xmlTableName)
            ' Adds integer expression columns to the shared DataTable so the sort is numeric ("10"
            ' after "9" rather than before it). Because the columns are added to the table itself,
            ' building a second collection from the same DataSet throws a DuplicateNameException.
            dt.Columns.Add("IDivisionKey", GetType(Integer), "Convert(DivisionKey, 'System.Int32')")
            dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")

            ' An empty filter selects every row, ordered by division and then by order; for
            ' example, (1,2), (1,10), (2,1).
            Dim rows As DataRow() = dt.Select("", "IDivisionKey ASC,IOrder ASC")

            Dim dr As DataRow
            For Each dr In rows
                ' Add creates the item for this key through CreateItem, and the returned item is
                ' filled from the same row.
                Me.Add(CInt(dr("Key"))).ReadFieldXML(dt, dr)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Relinks every ventilator. It depends on FixedDatas' related collections already being built.
    ''' </summary>
    Public Sub ReLinkRelation()
        For Each elem In Me
            elem.ReLinkRelation()
        Next
    End Sub
    ''' <summary>
    ''' Factory used by the base collection's Add, so every item is created already bound to this
    ''' collection.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedVentilator(Me, key)
    End Function
End Class
