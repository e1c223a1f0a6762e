' Builds the keyed collection of outdoor-unit options from one of two sources. The first is a
' table named FixedOutdoorUnit_Options in a single DataSet, read in row order. The second is the
' "Outdoorunit_Options" table of the XML DataSet named "03_Accessories", read in numeric Order.
' For each row, Add(key) yields a new item, which then fills itself from the row through
' ReadFieldXML. CreateItem supplies those items bound to this collection.
Option Explicit On

''' <summary>
''' 室外機Optionコレクション
''' </summary>
''' <remarks></remarks>
Public Class FixedOutdoorUnit_Options
    Inherits DataFixedKeyCollectionBase(Of FixedOutdoorUnit_Options, Integer, FixedOutdoorUnit_Option)

    Private Const _tableName As String = "FixedOutdoorUnit_Options"
    Private Const _xmlDataSetName As String = "03_Accessories"
    Private Const _xmlTableName As String = "Outdoorunit_Options"

    Public Sub New(ByRef ds As DataSet)
        '固定値値格納
        If ds.Tables.Contains(_tableName) Then
            Dim table As DataTable = ds.Tables(_tableName)
            With table
                For Each dr As DataRow In .Rows
                    Dim key As Integer = CType(dr("Key"), Integer)
                    Add(key).ReadFieldXML(table, dr)
                Next
            End With
        End If
    End Sub

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' The DataSet name is matched without regard to case. If no DataSet matches, the
        ' collection stays empty.
        Dim xmlds As DataSet = xmlDataSets.Find(Function(x)
                                                    Return x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper()
                                                End Function)

        If xmlds IsNot Nothing Then
            If xmlds.Tables.Contains(_xmlTableName) Then
                Dim table As DataTable = xmlds.Tables(_xmlTableName)
                With table
                    ' Adds a computed column to the caller's table that turns the Order text into
                    ' an integer. This makes sorting numeric, so "10" comes after "9" rather than
                    ' before "2".
                    .Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")
                    For Each dr As DataRow In .Select("", "IOrder ASC")
                        Dim key As Integer = CType(dr("Key"), Integer)
                        Add(key).ReadFieldXML(table, dr)
                    Next
                End With
            End If
        End If
    End Sub

    Public Sub ReLinkRelation()
    End Sub

    ''' <summary>
    ''' The factory the base class uses for new keys. Each item receives this collection as its
    ''' owner.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedOutdoorUnit_Option(Me, key)
    End Function

End Class
