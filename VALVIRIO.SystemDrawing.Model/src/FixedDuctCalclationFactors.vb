' Loads duct calculation factor rows from the DuctCalclationFactors table of the 02_IndoorUnit
' data set into a keyed collection. For each row, Add creates an item through CreateItem using the
' row's Key, and that item then reads its own fields from the row.
Imports System.Data

''' <summary>
''' FixedDuctCalclationFactors Collection Class.
''' </summary>
Public Class FixedDuctCalclationFactors
    Inherits DataFixedKeyCollectionBase(Of FixedDuctCalclationFactors, Integer, FixedDuctCalclationFactor)

#Region "Constant/Field"
    ''' <summary>XmlTableName</summary>
    Private Const _xmlTableName As String = "DuctCalclationFactors"
    ''' <summary>XmlDataSetName</summary>
    Private Const _xmlDataSetName As String = "02_IndoorUnit"
#End Region

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="xmlDataSets"></param>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        Dim xmlDataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If xmlDataSet IsNot Nothing AndAlso xmlDataSet.Tables.Contains(_xmlTableName) Then
            Dim xmlDataTable As DataTable = xmlDataSet.Tables(_xmlTableName)
            For Each dr In xmlDataTable.Rows
                ' CInt converts the Key column directly, so a row whose Key is DBNull or not
                ' numeric throws here and stops the load.
                Me.Add(CInt(dr.Item("Key"))).ReadFieldXML(xmlDataTable, dr)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Create new DuctCalclationFactor Item.
    ''' </summary>
    ''' <param name="key"></param>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedDuctCalclationFactor(Me, key)
    End Function

    Public Function GetData(ByVal iu As IndoorUnit, ByVal SPsetting As Integer) As FixedDuctCalclationFactor
        Return Nothing
    End Function
End Class
