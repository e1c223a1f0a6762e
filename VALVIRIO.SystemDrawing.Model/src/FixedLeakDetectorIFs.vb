''' <summary>
''' Builds the leak-detector interface records from table LeakDetectorIF of dataset 03_Accessories,
''' one FixedLeakDetectorIF per row, each reading its own row; ReLinkRelation later has every item
''' resolve its links. A missing dataset or table leaves the collection empty.
''' </summary>
Public Class FixedLeakDetectorIFs
    Inherits DataFixedKeyCollectionBase(Of FixedLeakDetectorIFs, Integer, FixedLeakDetectorIF)

    Private Const _xmlDataSetName As String = "03_Accessories"
    Private Const _xmlTableName As String = "LeakDetectorIF"

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))

        Dim ds As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If ds IsNot Nothing AndAlso ds.Tables.Contains(_xmlTableName) Then

            Dim dt As DataTable = ds.Tables(_xmlTableName)
            ' Rows are taken in stored order without any key sort; dr is untyped, hence the CType
            ' before ReadFieldXML.
            For Each dr In dt.Rows
                Me.Add(CInt(dr.Item("Key"))).ReadFieldXML(dt, CType(dr, DataRow))
            Next

        End If

    End Sub

    Public Sub ReLinkRelation()

        For Each item As FixedLeakDetectorIF In Me
            item.ReLinkRelation()
        Next

    End Sub
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedLeakDetectorIF(Me, key)
    End Function

End Class
