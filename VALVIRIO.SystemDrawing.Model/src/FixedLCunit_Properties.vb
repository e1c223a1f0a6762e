Option Explicit On

''' <summary>
''' Keyed collection of FixedLCunit_Property entries, loaded once from the LCunit_Property table of
''' the "07_UnitProperties" data set.
''' </summary>
<Serializable()> _
Public Class FixedLCunit_Properties
    Inherits DataFixedKeyCollectionBase(Of FixedLCunit_Properties, Integer, FixedLCunit_Property)

#Region "Declarations"

    Private Const _xmlDataSetName As String = "07_UnitProperties"
    Private Const _xmlTableName As String = "LCunit_Property"

#End Region

#Region "Constructor"

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        MyBase.New()

        ' The data set name is compared case-insensitively, and the first match wins. If there is
        ' no such data set or table, the collection stays empty rather than failing.
        Dim xmlDataSet As DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)

        If xmlDataSet IsNot Nothing Then
            If xmlDataSet.Tables.Contains(_xmlTableName) Then
                ' The IKey column is added to the shared table itself. Building a second
                ' collection over the same DataSet would therefore fail on the duplicate column
                ' name.
                Dim dt As DataTable = xmlDataSet.Tables(_xmlTableName)

                'Key’s Datatype in XML file is VARCHAR, but we need to sort TableView by Integer value because ‘10’ < ’3’ in compare Sort Varchar, but ‘10’ > ’3’ in compare sort Integer

                dt.Columns.Add("IKey", GetType(Integer), "Convert(Key, 'System.Int32')")
                ' An empty filter selects every row, so items are added in ascending numeric key
                ' order. A Key that cannot convert to Int32 makes the expression column throw.
                For Each dr As DataRow In dt.Select("", "IKey ASC")
                    ' The string Key is converted to Integer to become the collection key. The new
                    ' item is filled from the same row.
                    Add(CType(dr.Item("Key"), Integer)).ReadFieldXML(dt, dr)
                Next

            End If
        End If
    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Each item created here is bound to this collection as its owner.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedLCunit_Property(Me, key)
    End Function


#End Region

End Class
