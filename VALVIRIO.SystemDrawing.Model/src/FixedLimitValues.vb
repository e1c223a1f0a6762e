''' <summary>
''' Holds the FixedLimitValue records, keyed by a composite of system check table key and item
''' number. Records can be loaded from a plain DataSet table or from the LimitValues table of the
''' 06_SystemCheck XML set. ReLinkRelation then lets each item resolve its own references once every
''' row is present.
''' </summary>
Public Class FixedLimitValues
    Inherits DataFixedKeyCollectionBase(Of FixedLimitValues, Integer, FixedLimitValue)
    Private Const _tableName As String = "FixedLimitValues"
    Private Const _xmlDataSetName As String = "06_SystemCheck"
    Private Const _xmlTableName As String = "LimitValues"

    Public Sub New(ByRef ds As DataSet)
        Dim dt As DataTable
        If ds.Tables.Contains(_tableName) Then
            dt = ds.Tables(_tableName)
            For Each dr As DataRow In dt.Rows
                ' The key is SystemCheckTableKey × 10000 + ItemNo, so table 3 item 12 becomes
                ' 30012. ItemNo has to stay below 10000, because table 1 item 10000 and table 2
                ' item 0 would both give 20000.
                With Me.Add(CInt(dr("SystemCheckTableKey")) * 10000 + CInt(dr("ItemNo")))
                    .ReadFieldXML(dt, dr)
                End With
            Next
        End If
    End Sub

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        Dim ds As DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If ds IsNot Nothing Then
            If ds.Tables.Contains(_xmlTableName) Then
                Dim dt As DataTable = ds.Tables(_xmlTableName)
                ' The computed columns make the sort numeric by table key and then by Order, while
                ' the item key still comes from ItemNo.
                dt.Columns.Add("ISystemCheckTableKey", GetType(Integer), "Convert(SystemCheckTableKey, 'System.Int32')")
                dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")
                For Each dr As DataRow In dt.Select("", "ISystemCheckTableKey ASC,IOrder ASC")
                    With Me.Add(CInt(dr("SystemCheckTableKey")) * 10000 + CInt(dr("ItemNo")))
                        .ReadFieldXML(dt, dr)
                    End With
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Call only after both constructors have loaded every row, so that each item can reach the
    ''' full collection.
    ''' </summary>
    Public Sub ReLinkRelation()
        For Each item As FixedLimitValue In Me
            item.ReLinkRelation()
        Next
    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedLimitValue(Me, key)
    End Function
End Class
