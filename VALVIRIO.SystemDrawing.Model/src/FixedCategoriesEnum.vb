''' <summary>
''' FixedCategoriesEnum Class.
''' </summary>
<Serializable()> _
Public Class FixedCategoriesEnum

#Region "Constant/Field"
    ''' <summary>XmlDataSetName</summary>
    Private Const _xmlDataSetName As String = "00_Region_Model"
    ''' <summary>XmlTableName</summary>
    Private Const _xmlTableName As String = "CategoriesEnum"
#End Region

#Region "Field/Property"
    ''' <summary>Field.Key</summary>
    Protected _key As Integer
    ''' <summary>Property.Key</summary>
    Public ReadOnly Property Key() As Integer
        Get
            Return _key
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

    ''' <summary>Field.TextID</summary>
    Protected _textID As Integer
    ''' <summary>Property.TextID</summary>
    Public ReadOnly Property TextID() As Integer
        Get
            Return _textID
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
#End Region

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    Public Sub New()
        ' These zero and empty defaults last only until ReadFieldXML overwrites every field; Load
        ' always reads a row into an item before storing it.
        _key = 0
        _order = 0
        _textID = 0
        _typeName = ""
    End Sub

    ''' <summary>
    ''' Read field value from Xml.
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="dr"></param>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        ' Each column is read through a FixedDatas helper whose last argument is the fallback
        ' value: 0 for the integer fields and an empty string for TypeName.
        _key = FixedDatas.ReadFixedDataInteger(dt, dr, "Key", 0)
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        _textID = FixedDatas.ReadFixedDataInteger(dt, dr, "TextID", 0)
        _typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
    End Sub

    ''' <summary>
    ''' Load items from Xml into the dictionary.
    ''' </summary>
    ''' <param name="dict"></param>
    ''' <param name="xmlDataSets"></param>
    Public Shared Sub Load(ByRef dict As SortedDictionary(Of Integer, FixedCategoriesEnum), ByVal xmlDataSets As List(Of DataSet))
        ' Finds the data set by name without regard to case, by upper-casing both sides; List.Find
        ' returns the first match. If there is no such data set, or it has no CategoriesEnum
        ' table, dict is left unchanged.
        Dim xmlDataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        Dim xmlDataTable As DataTable
        If xmlDataSet IsNot Nothing AndAlso xmlDataSet.Tables.Contains(_xmlTableName) Then
            xmlDataTable = xmlDataSet.Tables(_xmlTableName)
            ' Each row becomes a fresh item, which is filled by ReadFieldXML before its Key is
            ' used.
            For Each dr In xmlDataTable.Rows
                Dim item As New FixedCategoriesEnum()
                item.ReadFieldXML(xmlDataTable, dr)
                ' Rows are keyed by Key, not by Order. The first row seen for a key wins and later
                ' rows with the same key are dropped silently. Any key that dict already held
                ' before the call also keeps its existing entry. The SortedDictionary keeps
                ' entries in ascending Key order, so callers wanting Order must sort again.
                If Not dict.ContainsKey(item._key) Then dict.Add(item._key, item)
            Next
        End If
    End Sub
End Class
