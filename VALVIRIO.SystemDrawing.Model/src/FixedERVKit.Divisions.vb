' Loads ERV kit rows and ERV kit division rows from the indoor-unit XML data set into keyed
' collections, with one item per row. Each collection constructor finds its table by data set
' name, adds integer copies of the sort columns, walks the rows in that order and passes each row
' to the new item's ReadFieldXML. A division item then serves read-only values, choosing its
' electrical text by supply cycle and its drawing name by view.
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports ST.Common.Data

Public Class FixedERVKits
    Inherits DataFixedKeyCollectionBase(Of FixedERVKits, Integer, FixedERVKit)

    Private Const _xmlDataSetName As String = "02_IndoorUnit"
    Private Const _xmlTableName As String = "ERVKit"

    Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' Names are compared upper-cased, so any letter case matches. A missing data set or table
        ' leaves the collection empty instead of failing.
        Dim ds As DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)

        If ds Is Nothing = False AndAlso ds.Tables.Contains(_xmlTableName) = True Then
            Dim dt As DataTable = ds.Tables(_xmlTableName)

            ' The XML columns hold text, and sorting on text would put "10" before "2". These
            ' expression columns convert to Int32 so the Select orders numerically, by division
            ' and then by order within a division. They are added to the shared DataTable itself,
            ' so running this constructor twice over the same table fails on the duplicate column
            ' name.
            dt.Columns.Add("IDivisionKey", GetType(Integer), "Convert(DivisionKey, 'System.Int32')")
            dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")

            For Each dr As DataRow In dt.Select("", "IDivisionKey ASC,IOrder ASC")
                ' Key is converted implicitly from the row value, and a non-numeric Key throws
                ' here. The item is filled from its row as soon as it is added.
                Dim key As Integer = dr("Key")
                Me.Add(key).ReadFieldXML(dt, dr)
            Next
        End If
    End Sub
    ''' <summary>
    ''' 関連性を登録する
    ''' </summary>
    Public Sub ReLinkRelation()
        For Each item As FixedERVKit In Me
            item.ReLinkRelation()
        Next
    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedERVKit(Me, key)
    End Function
End Class
''' <summary>
''' Holds one division row. ReadFieldXML fills every field, and only getters expose them afterwards.
''' </summary>
<Serializable()> _
Public Class FixedERVKitDivision
    Inherits DataFixedKeyObjectItemBase(Of FixedERVKitDivisions, Integer, FixedERVKitDivision)

    Protected _order As Integer = 0
    Protected _textID As Integer = 0
    Protected _typeName As String = ""
    Protected _hideFlag As Boolean = False
    Protected _imageName As String = ""
    Protected _cadNameSys As String = ""
    Protected _cadNameFloor As String = ""
    ''' <summary>
    ''' The four electrical texts have no properties of their own. They are reached only through
    ''' ErectricalText and ErectricalTextReport, by cycle.
    ''' </summary>
    Protected _erectricalText50Hz As String = ""
    Protected _erectricalText60Hz As String = ""
    Protected _erectricalText50HzReport As String = ""
    Protected _erectricalText60HzReport As String = ""

    Public ReadOnly Property Order As Integer
        Get
            Return _order
        End Get
    End Property
    Public ReadOnly Property TextID As Integer
        Get
            Return _textID
        End Get
    End Property
    Public ReadOnly Property TypeName As String
        Get
            Return _typeName
        End Get
    End Property
    Public ReadOnly Property HideFlag As Boolean
        Get
            Return _hideFlag
        End Get
    End Property
    Public ReadOnly Property ImageName As String
        Get
            Return _imageName
        End Get
    End Property
    Public ReadOnly Property CadNameSys As String
        Get
            Return _cadNameSys
        End Get
    End Property
    Public ReadOnly Property CadNameFloor As String
        Get
            Return _cadNameFloor
        End Get
    End Property

    Public Sub New(ByVal ownerCollection As FixedERVKitDivisions, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub
    Public Sub ReadFieldXML(ByRef dt As System.Data.DataTable, ByVal dr As System.Data.DataRow)
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        _textID = FixedDatas.ReadFixedDataInteger(dt, dr, "TextID", 0)
        _typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        _hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        _imageName = FixedDatas.ReadFixedDataString(dt, dr, "ImageName", "")
        _cadNameSys = FixedDatas.ReadFixedDataString(dt, dr, "CadNameSys", "")
        _cadNameFloor = FixedDatas.ReadFixedDataString(dt, dr, "CadNameFloor", "")
        _erectricalText50Hz = FixedDatas.ReadFixedDataString(dt, dr, "ErectricalText50Hz", "")
        _erectricalText60Hz = FixedDatas.ReadFixedDataString(dt, dr, "ErectricalText60Hz", "")
        _erectricalText50HzReport = FixedDatas.ReadFixedDataString(dt, dr, "ErectricalText50HzReport", "")
        _erectricalText60HzReport = FixedDatas.ReadFixedDataString(dt, dr, "ErectricalText60HzReport", "")
    End Sub
    ''' <summary>
    ''' As the default property, division(CycleKeys.Hz60) returns the 60 Hz text. Any cycle other
    ''' than Hz50 or Hz60 gives an empty string.
    ''' </summary>
    Default Public ReadOnly Property ErectricalText(ByVal cycle As CycleKeys) As String
        Get
            If CycleKeys.Hz50 = cycle Then
                Return _erectricalText50Hz
            ElseIf CycleKeys.Hz60 = cycle Then
                Return _erectricalText60Hz
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property ErectricalTextReport(ByVal cycle As CycleKeys) As String
        Get
            If CycleKeys.Hz50 = cycle Then
                Return _erectricalText50HzReport
            ElseIf CycleKeys.Hz60 = cycle Then
                Return _erectricalText60HzReport
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' The result depends only on the tubing system. A SystemDivisionKey of 3 gives True, and 0 or
    ''' a negative key gives False, whatever this division holds.
    ''' </summary>
    Public Function Usable(ts As TubingSystem) As Boolean
        Dim ret As Boolean = False

        If ts.SystemDivisionKey > 0 Then
            ret = True
        End If

        Return ret
    End Function

    ''' <summary>
    ''' CAD図面名称を返す
    ''' </summary>
    Public Function ImageViewName(ByVal isTopView As Boolean) As String
        ' The top view uses the floor CAD name plus a suffix, so "ABC" becomes "ABC@TopView". An
        ' empty floor name gives an empty string rather than a bare suffix. Any other view returns
        ' ImageName, and CadNameSys is not used here.
        If isTopView = True Then
            If Me.CadNameFloor.Length > 0 Then
                Return Me.CadNameFloor & "@TopView"
            Else
                Return ""
            End If
        Else
            Return Me.ImageName
        End If
    End Function
End Class
Public Class FixedERVKitDivisions
    Inherits DataFixedKeyCollectionBase(Of FixedERVKitDivisions, Integer, FixedERVKitDivision)

    Private Const _xmlDataSetName As String = "02_IndoorUnit"
    Private Const _xmlTableName As String = "ERVKitDivision"

    Sub New(ByVal xmlDataSets As List(Of DataSet))
        Dim ds As DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)

        If ds Is Nothing = False AndAlso ds.Tables.Contains(_xmlTableName) = True Then
            Dim dt As DataTable = ds.Tables(_xmlTableName)

            ' Only Order is converted here, so divisions are sorted numerically by Order alone.
            ' The same rule about adding columns to the shared table applies.
            dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")

            For Each dr As DataRow In dt.Select("", "IOrder ASC")
                Dim key As Integer = dr("Key")
                Me.Add(key).ReadFieldXML(dt, dr)
            Next
        End If
    End Sub
    Public Sub ReLinkRelation()

    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedERVKitDivision(Me, key)
    End Function
End Class
