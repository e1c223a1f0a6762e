' Keeps one record per key from the Region_ModelEnum table of the 00_Region_Model XML data set:
' short and full model text, a list of cycle integers and four Boolean flags. Load finds the data
' set by name without regard to case. It builds one instance per row in table order, fills it
' through ReadFieldXML, and keeps the first row for each key. For a fixed set of keys,
' SystemModelShort returns a resource string in place of the stored short text.
Imports System.Collections.Generic
Imports MultiLanguageUtility
''' <summary>
''' [TubeModel].[Region_ModelEnum]Fixed用データ管理クラス
''' </summary>
<Serializable()> _
Public Class FixedRegion_ModelEnum

#Region "フィールド"
    Protected _key As Integer = 0
    Protected _systemModelShort As String = ""
    Protected _systemModelFull As String = ""
    ''' <summary>
    ''' Starts as an empty list, so Cycle is not Nothing even before ReadFieldXML runs. ReadFieldXML
    ''' replaces it with a new list.
    ''' </summary>
    Protected _cycle As List(Of Integer) = New List(Of Integer)
    Protected _dxKitLess As Boolean = False
    Protected _ventilatorLess As Boolean = False
    ''' <summary>
    ''' Unlike the other three flags, this one starts as True, and ReadFieldXML also passes True as
    ''' the default for its column.
    ''' </summary>
    Protected _eRVLess As Boolean = True
    Protected _pMVLess As Boolean = False

    Private Const _xmlDataSetName As String = "00_Region_Model"
    Private Const _xmlTableName As String = "Region_ModelEnum"
#End Region

#Region "プロパティ"
    Public ReadOnly Property Key() As Integer
        Get
            Return _key
        End Get
    End Property
    Public ReadOnly Property SystemModelShort() As String
        Get
            ' Keys 101 to 107 and 10502 to 10504 take their text from ResourceUtility. Every other
            ' key returns the SystemModelShort column as read.
            Select Case _key
                Case 101 : Return ResourceUtility.GetInstance().GetString("D0081F0048") '<D0081F0048>
                Case 102 : Return ResourceUtility.GetInstance().GetString("D0081F0049") '<D0081F0049>
                Case 103 : Return ResourceUtility.GetInstance().GetString("D0081F0050") '<D0081F0050>
                Case 104 : Return ResourceUtility.GetInstance().GetString("D0081F0051") '<D0081F0051>
                Case 105 : Return ResourceUtility.GetInstance().GetString("D0081F0052") '<D0081F0052>
                Case 106 : Return ResourceUtility.GetInstance().GetString("D0081F0053") '<D0081F0053>
                Case 107 : Return ResourceUtility.GetInstance().GetString("D0081F0054") '<D0081F0054>

                Case 10502 : Return ResourceUtility.GetInstance().GetString("D0001F1332")
                Case 10503 : Return ResourceUtility.GetInstance().GetString("D0001F1333")
                Case 10504 : Return ResourceUtility.GetInstance().GetString("D0001F1405")
                Case Else : Return _systemModelShort
            End Select
        End Get
    End Property
    Public ReadOnly Property SystemModelFull() As String
        Get
            Return _systemModelFull
        End Get
    End Property
    ''' <summary>
    ''' Returns the list itself, not a copy.
    ''' </summary>
    Public ReadOnly Property Cycle() As List(Of Integer)
        Get
            Return _cycle
        End Get
    End Property
    Public ReadOnly Property DxKitLess() As Boolean
        Get
            Return _dxKitLess
        End Get
    End Property
    Public ReadOnly Property VentilatorLess() As Boolean
        Get
            Return _ventilatorLess
        End Get
    End Property
    Public ReadOnly Property ERVLess() As Boolean
        Get
            Return _eRVLess
        End Get
    End Property
    Public ReadOnly Property PMVLess() As Boolean
        Get
            Return _pMVLess
        End Get
    End Property
#End Region

#Region "XML操作"
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        _key = FixedDatas.ReadFixedDataInteger(dt, dr, "Key", 0)
        _systemModelShort = FixedDatas.ReadFixedDataString(dt, dr, "SystemModelShort", "")
        _systemModelFull = FixedDatas.ReadFixedDataString(dt, dr, "SystemModelFull", "")
        _cycle = New List(Of Integer)
        ' A value such as "1,2,a" gives 1 and 2, because entries that are not integers are
        ' skipped. An empty column leaves the list empty.
        For Each valuestr In Split(FixedDatas.ReadFixedDataString(dt, dr, "Cycle", ""), ",")

            Dim value As Integer = 0
            If Integer.TryParse(valuestr, value) Then
                _cycle.Add(CInt(valuestr))
            End If
        Next valuestr
        _dxKitLess = FixedDatas.ReadFixedDataBoolean(dt, dr, "DxKitLess", False)
        _ventilatorLess = FixedDatas.ReadFixedDataBoolean(dt, dr, "VentilatorLess", False)
        _eRVLess = FixedDatas.ReadFixedDataBoolean(dt, dr, "ERVLess", True)
        _pMVLess = FixedDatas.ReadFixedDataBoolean(dt, dr, "PMVLess", False)
    End Sub

    Public Sub ReadFieldXML_OLD(ByRef dt As DataTable, ByVal dr As DataRow)
    End Sub

    ''' <summary>
    ''' XMLデータから読み込んでいる
    ''' </summary>
    Public Shared Sub Load(ByRef dict As System.Collections.Generic.SortedDictionary(Of Integer, FixedRegion_ModelEnum), ByVal xmlDataSets As List(Of DataSet))
        Dim ds As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If (ds IsNot Nothing) AndAlso ds.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = ds.Tables(_xmlTableName)
            ' Rows are taken in table order with no sort. When two rows share a Key, the earlier
            ' row is kept, and entries already in the dictionary are never replaced.
            For Each dr In dt.Rows
                Dim n As New FixedRegion_ModelEnum()
                n.ReadFieldXML(dt, dr)
                If dict.ContainsKey(n._key) = False Then
                    dict.Add(n._key, n)
                End If
            Next
        End If
    End Sub
#End Region

End Class
