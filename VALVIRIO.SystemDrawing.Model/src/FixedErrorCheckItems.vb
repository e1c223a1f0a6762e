''' <summary>
''' Collection of FixedErrorCheckItem objects keyed by integer and filled at construction from a
''' data table. Each row's Key column goes to the base Add, and the returned item reads its own
''' TextID and Name. CreateItem supplies new items owned by this collection.
''' </summary>
Public Class FixedErrorCheckItems
    Inherits DataFixedKeyCollectionBase(Of FixedErrorCheckItems, Integer, FixedErrorCheckItem)
    Public Sub New(ByRef ds As DataSet)
        Const tableName As String = "FixedErrorCheckItems"
        Dim dt As DataTable
        If ds.Tables.Contains(tableName) Then
            dt = ds.Tables(tableName)
            For Each drow As DataRow In dt.Rows
                Add(CInt(drow("Key"))).ReadFieldXML(dt, drow)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Finds data set "06_SystemCheck" case-insensitively and reads table "ErrorCheckItems", while
    ''' the DataSet overload reads table "FixedErrorCheckItems". A missing set or table adds
    ''' nothing.
    ''' </summary>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        Dim ds = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If ds IsNot Nothing AndAlso ds.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = ds.Tables(_xmlTableName)
            For Each dr In dt.Rows
                Dim item = Add(CInt(dr("Key")))
                item.ReadFieldXML(dt, dr)
            Next
        End If
    End Sub

    Private Const _xmlDataSetName As String = "06_SystemCheck"
    Private Const _xmlTableName As String = "ErrorCheckItems"

    Public Sub ReLinkRelation()
    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedErrorCheckItem(Me, key)
    End Function

End Class
