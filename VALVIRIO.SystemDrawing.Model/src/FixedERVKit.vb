''' <summary>
''' FixedERVKit Class.
''' </summary>
<Serializable()> _
Public Class FixedERVKit
    Inherits DataFixedKeyObjectItemBase(Of FixedERVKits, Integer, FixedERVKit)

#Region "Field/Property"
    ''' <summary>Field.DivisionKey</summary>
    Protected _divisionKey As Integer
    ''' <summary>Property.DivisionKey</summary>
    Public ReadOnly Property DivisionKey() As Integer
        Get
            Return _divisionKey
        End Get
    End Property

    ''' <summary>Field.Division</summary>
    Protected _division As FixedERVKitDivision
    ''' <summary>Property.Division</summary>
    Public ReadOnly Property Division() As FixedERVKitDivision
        Get
            ' Stays Nothing until ReLinkRelation finds DivisionKey in FixedDatas.ERVKitDivisions.
            Return _division
        End Get
    End Property

    ''' <summary>Field.Order</summary>
    Protected _order As Integer
    ''' <summary>Property.Order</summary>
    Public ReadOnly Property Order() As Integer
        Get
            Return _order
        End Get
    End Property

    ''' <summary>Field.TypeName</summary>
    Protected _typeName As String
    ''' <summary>Property.TypeName</summary>
    Public ReadOnly Property TypeName() As String
        Get
            Return _typeName
        End Get
    End Property

    ''' <summary>Field.ModelName</summary>
    Protected _modelName As String
    ''' <summary>Property.ModelName</summary>
    Public ReadOnly Property ModelName() As String
        Get
            Return _modelName
        End Get
    End Property

    ''' <summary>Field.HideFlag</summary>
    Protected _hideFlag As Boolean
    ''' <summary>Property.HideFlag</summary>
    Public ReadOnly Property HideFlag() As Boolean
        Get
            Return _hideFlag
        End Get
    End Property

    ''' <summary>Field.RegionKey</summary>
    Protected _regionKeys As List(Of GlobalModule.SecondRegionKeys)
    ''' <summary>Property.RegionKey</summary>
    Public ReadOnly Property RegionKeys() As List(Of GlobalModule.SecondRegionKeys)
        Get
            ' Nothing after construction; ReadFieldXML replaces it with a list, which may be
            ' empty. Cycle, by contrast, starts as an empty list.
            Return _regionKeys
        End Get
    End Property

    ''' <summary>Field.Cycle</summary>
    Protected _cycle As List(Of Integer)
    ''' <summary>Property.Cycle</summary>
    Public ReadOnly Property Cycle() As List(Of Integer)
        Get
            Return _cycle
        End Get
    End Property

    ''' <summary>Field.ImageName</summary>
    Protected _imageName As String
    ''' <summary>Property.ImageName</summary>
    Public ReadOnly Property ImageName() As String
        Get
            Return _imageName
        End Get
    End Property

    ''' <summary>Field.CadNameSys</summary>
    Protected _cadNameSys As String
    ''' <summary>Property.CadNameSys</summary>
    Public ReadOnly Property CadNameSys() As String
        Get
            Return _cadNameSys
        End Get
    End Property

    ''' <summary>Field.CadNameFloor</summary>
    Protected _cadNameFloor As String
    ''' <summary>Property.CadNameFloor</summary>
    Public ReadOnly Property CadNameFloor() As String
        Get
            Return _cadNameFloor
        End Get
    End Property

    ''' <summary>Field.RemoteControllers</summary>
    Protected _remoteControllers As Dictionary(Of Integer, FixedRemoteController)
    ''' <summary>Property.RemoteControllers</summary>
    Public ReadOnly Property RemoteControllers() As Dictionary(Of Integer, FixedRemoteController)
        Get
            ' Nothing after construction. ReadFieldXML adds keys with Nothing values, and
            ' ReLinkRelation fills in only those keys found in FixedDatas.RemoteControllers, so
            ' unmatched keys keep a Nothing value.
            Return _remoteControllers
        End Get
    End Property

    ''' <summary>Field.FanSpeeds</summary>
    Protected _fanSpeeds As Integer
    ''' <summary>Property.FanSpeeds</summary>
    Public ReadOnly Property FanSpeeds() As Integer
        Get
            Return _fanSpeeds
        End Get
    End Property

    ''' <summary>Field.HeaterConnectable</summary>
    Protected _heaterConnectable As Boolean
    ''' <summary>Property.HeaterConnectable</summary>
    Public ReadOnly Property HeaterConnectable() As Boolean
        Get
            Return _heaterConnectable
        End Get
    End Property

    ''' <summary>Field.MOCPValue50</summary>
    Protected _mOCPValue50 As Decimal
    ''' <summary>Property.MOCPValue50</summary>
    Public ReadOnly Property MOCPValue50() As Decimal
        Get
            Return _mOCPValue50
        End Get
    End Property

    ''' <summary>Field.MCAValue50</summary>
    Protected _mCAValue50 As Decimal
    ''' <summary>Property.MCAValue50</summary>
    Public ReadOnly Property MCAValue50() As Decimal
        Get
            Return _mCAValue50
        End Get
    End Property

    ''' <summary>Field.MOCPValue60</summary>
    Protected _mOCPValue60 As Decimal
    ''' <summary>Property.MOCPValue60</summary>
    Public ReadOnly Property MOCPValue60() As Decimal
        Get
            Return _mOCPValue60
        End Get
    End Property

    ''' <summary>Field.MCAValue60</summary>
    Protected _mCAValue60 As Decimal
    ''' <summary>Property.MCAValue60</summary>
    Public ReadOnly Property MCAValue60() As Decimal
        Get
            Return _mCAValue60
        End Get
    End Property

    ''' <summary>Field.AgeNumber</summary>
    Protected _ageNumber As GlobalModule.AgeNumber
    ''' <summary>Property.AgeNumber</summary>
    Public ReadOnly Property AgeNumber() As GlobalModule.AgeNumber
        Get
            ' Keeps TypeOld_1 from the constructor unless the source table has an AgeNumber
            ' column.
            Return _ageNumber
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="ownerCollection"></param>
    ''' <param name="key"></param>
    Public Sub New(ByVal ownerCollection As FixedERVKits, ByVal key As Integer)
        ' Defaults that stand until ReadFieldXML and then ReLinkRelation are called, in that
        ' order.
        MyBase.New(ownerCollection, key)
        _divisionKey = 0
        _division = Nothing
        _order = 0
        _typeName = ""
        _modelName = ""
        _hideFlag = False
        _regionKeys = Nothing
        _cycle = New List(Of Integer)
        _imageName = ""
        _cadNameSys = ""
        _cadNameFloor = ""
        _remoteControllers = Nothing
        _fanSpeeds = 0
        _heaterConnectable = False
        _mOCPValue50 = 0
        _mCAValue50 = 0
        _mOCPValue60 = 0
        _mCAValue60 = 0
        _ageNumber = GlobalModule.AgeNumber.TypeOld_1
    End Sub

    ''' <summary>
    ''' Read field value from Xml.
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="dr"></param>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        _divisionKey = FixedDatas.ReadFixedDataInteger(dt, dr, "DivisionKey", 0)
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        _typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        _modelName = FixedDatas.ReadFixedDataString(dt, dr, "ModelName", "")
        _hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        ' Splits the comma-separated column and keeps only fragments that parse as integers. For
        ' example, "1, 3,x" yields 1 and 3, and an empty column yields an empty list. Each kept
        ' fragment is converted to SecondRegionKeys without checking that the enum defines it.
        _regionKeys = New List(Of GlobalModule.SecondRegionKeys)
        For Each k In Split(FixedDatas.ReadFixedDataString(dt, dr, "RegionKeys", ""), ",")
            Dim v As Integer = 0
            If Integer.TryParse(k, v) Then _regionKeys.Add(CType(k, GlobalModule.SecondRegionKeys))
        Next
        _cycle = New List(Of Integer)
        ' Same parsing as RegionKeys, so non-numeric fragments are skipped rather than raising an
        ' error.
        For Each c In Split(FixedDatas.ReadFixedDataString(dt, dr, "Cycle", ""), ",")
            Dim v As Integer = 0
            If Integer.TryParse(c, v) Then _cycle.Add(CInt(c))
        Next
        _imageName = FixedDatas.ReadFixedDataString(dt, dr, "ImageName", "")
        _cadNameSys = FixedDatas.ReadFixedDataString(dt, dr, "CadNameSys", "")
        _cadNameFloor = FixedDatas.ReadFixedDataString(dt, dr, "CadNameFloor", "")
        ' A new dictionary is built on every read. A repeated key such as "3,3" makes
        ' Dictionary.Add throw ArgumentException.
        _remoteControllers = New Dictionary(Of Integer, FixedRemoteController)
        For Each v In Split(FixedDatas.ReadFixedDataString(dt, dr, "RemoteControllerKeys", ""), ",")
            Dim n As Integer = 0
            If Integer.TryParse(v, n) Then _remoteControllers.Add(CInt(v), Nothing)
        Next
        _fanSpeeds = FixedDatas.ReadFixedDataInteger(dt, dr, "FanSpeeds", 0)
        _heaterConnectable = FixedDatas.ReadFixedDataBoolean(dt, dr, "HeaterConnectable", False)
        _mOCPValue50 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MOCPValue50", 0)
        _mCAValue50 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MCAValue50", 0)
        _mOCPValue60 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MOCPValue60", 0)
        _mCAValue60 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MCAValue60", 0)
        ' Assigned only when the column exists; otherwise the value already in the field is kept.
        If dt.Columns.Contains("AgeNumber") Then _ageNumber = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "AgeNumber", 0), GlobalModule.AgeNumber)
    End Sub

    Public Sub ReadFieldXML_OLD(ByRef dt As DataTable, ByVal dr As DataRow)
    End Sub

    ''' <summary>
    ''' Create link to other Xml.(ex.FixedRemoteController List)
    ''' </summary>
    Public Sub ReLinkRelation()
        ' Must run after ReadFieldXML, because _remoteControllers is Nothing before then, and
        ' after FixedDatas has loaded its divisions and remote controllers. An empty ImageName or
        ' CadNameFloor is filled from the division, while CadNameSys is never inherited. A missing
        ' division key leaves Division as Nothing.
        If FixedDatas.ERVKitDivisions.Contains(_divisionKey) Then
            _division = FixedDatas.ERVKitDivisions(_divisionKey)
            If String.IsNullOrEmpty(_imageName) Then _imageName = _division.ImageName
            If String.IsNullOrEmpty(_cadNameFloor) Then _cadNameFloor = _division.CadNameFloor
        End If

        ' The loop iterates over a copied key list so it can overwrite dictionary values;
        ' assigning through the indexer while enumerating Keys directly can invalidate the
        ' enumerator.
        For Each pair In _remoteControllers.Keys.ToList
            If FixedDatas.RemoteControllers.Contains(pair) Then
                _remoteControllers.Item(pair) = FixedDatas.RemoteControllers.Item(pair)
            End If
        Next
    End Sub

    Public Sub ReLinkRelation_OLD()
    End Sub

    ''' <summary>
    ''' Return ImageViewName for change View.
    ''' </summary>
    ''' <param name="isTopView"></param>
    Public Function ImageViewName(ByVal isTopView As Boolean) As String
        ' For a top view, returns CadNameFloor with "@TopView" appended, for example "X" becomes
        ' "X@TopView". If CadNameFloor is empty, it returns an empty string rather than falling
        ' back to ImageName. For any other view it returns ImageName.
        Dim result As String
        If isTopView Then
            If CadNameFloor.Length > 0 Then
                result = CadNameFloor & "@TopView"
            Else
                result = ""
            End If
        Else
            result = ImageName
        End If
        Return result
    End Function

    ''' <summary>
    ''' Get MOCP value. (MOCP = Unit MaximumFuseCapacity)
    ''' </summary>
    Public Function GetMOCPValue(ByVal cycle As CycleKeys) As Decimal
        ' Only Hz50 selects the 50 value; every other CycleKeys value returns the 60 value.
        Dim result As Decimal
        If cycle = CycleKeys.Hz50 Then
            result = _mOCPValue50
        Else
            result = _mOCPValue60
        End If
        Return result
    End Function

    ''' <summary>
    ''' Get MCA value for MOCP.(MCA = Unit FuseCapacity)
    ''' </summary>
    Public Function GetMCAValue(ByVal cycle As CycleKeys) As Decimal
        ' Uses the same selection as GetMOCPValue: Hz50 returns the 50 value and any other cycle
        ' returns the 60 value.
        Dim result As Decimal
        If cycle = CycleKeys.Hz50 Then
            result = _mCAValue50
        Else
            result = _mCAValue60
        End If
        Return result
    End Function
End Class
