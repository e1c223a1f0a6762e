''' <summary>
''' Builds the indoor-unit property records from table Indoorunit_Property of dataset
''' 07_UnitProperties, whose name is matched ignoring case, creating one FixedIndoorUnitProperty per
''' row in ascending numeric key order and letting each read its own row. A missing dataset or table
''' leaves the collection empty.
''' </summary>
<Serializable()>
Public Class FixedIndoorUnitProperties
    Inherits DataFixedKeyCollectionBase(Of FixedIndoorUnitProperties, Integer, FixedIndoorUnitProperty)

    Private Const _xmlDataSetName As String = "07_UnitProperties"
    Private Const _xmlTableName As String = "Indoorunit_Property"

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))

        Dim ds As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If ds IsNot Nothing AndAlso ds.Tables.Contains(_xmlTableName) Then

            Dim dt As DataTable = ds.Tables(_xmlTableName)
            ' The computed IKey column makes the sort numeric, so keys 9 and 10 come out as 9 then
            ' 10 rather than text order 10, 9. The column stays on the table, so the same DataSet
            ' cannot pass through this constructor twice.
            dt.Columns.Add("IKey", GetType(Integer), "Convert(Key, 'System.Int32')")

            For Each dr As DataRow In dt.Select("", "IKey ASC")
                Me.Add(CInt(dr.Item("Key"))).ReadFieldXML(dt, dr)
            Next

        End If

    End Sub

    Public Sub ReLinkRelation()
        For Each Item As FixedIndoorUnitProperty In Me
            Item.ReLinkRelation()
        Next
    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedIndoorUnitProperty(Me, key)
    End Function

End Class
