''' <summary>
''' Holds the FixedIndoorUnit_Option records, keyed by each row's integer Key column, and can build
''' them from a plain DataSet table or from the IndoorUnit_Options table of the 03_Accessories XML
''' set. Each row goes through Add and then ReadFieldXML. ReLinkRelation should run after every row
''' is loaded, so that use-with keys can find their partner records.
''' </summary>
Public Class FixedIndoorUnit_Options
    Inherits DataFixedKeyCollectionBase(Of FixedIndoorUnit_Options, Integer, FixedIndoorUnit_Option)
    Private Const _tableName As String = "FixedIndoorUnit_Options"
    Private Const _xmlDataSetName As String = "03_Accessories"
    Private Const _xmlTableName As String = "IndoorUnit_Options"

    Public Sub New(ByRef ds As DataSet)
        Dim dt As DataTable
        ' If the table is missing, the collection stays empty.
        If ds.Tables.Contains(_tableName) Then
            dt = ds.Tables(_tableName)
            For Each dr As DataRow In dt.Rows
                With Me.Add(CInt(dr("Key")))
                    .ReadFieldXML(dt, dr)
                End With
            Next
        End If
    End Sub

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' Matches the data set name without regard to case and takes the first match; if there is
        ' none, the collection stays empty.
        Dim ds As DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If ds IsNot Nothing Then
            If ds.Tables.Contains(_xmlTableName) Then
                Dim dt As DataTable = ds.Tables(_xmlTableName)
                ' These computed columns turn the text CategoryKey and Order into integers so that
                ' the sort is numeric, putting "10" after "9". Adding them a second time to the
                ' same table would make Columns.Add throw.
                dt.Columns.Add("ICategoryKey", GetType(Integer), "Convert(CategoryKey, 'System.Int32')")
                dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")
                For Each dr As DataRow In dt.Select("", "ICategoryKey ASC,IOrder ASC")
                    With Me.Add(CInt(dr("Key")))
                        .ReadFieldXML(dt, dr)
                    End With
                Next
            End If
        End If
    End Sub
    Public Sub ReLinkRelation(ByVal aIndoorUnit_Options As FixedIndoorUnit_Options)
        For Each item As FixedIndoorUnit_Option In Me
            item.ReLinkRelation(aIndoorUnit_Options)
        Next
    End Sub

    ''' <summary>
    ''' The base collection's factory, overridden so that each new item is built with this
    ''' collection as its owner.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedIndoorUnit_Option(Me, key)
    End Function
End Class
