''' <summary>
''' 初期値保持クラス
''' </summary>
''' <remarks></remarks>
Public Class FixedInitialValues
    Inherits DataFixedKeyCollectionBase(Of FixedInitialValues, Integer, FixedInitialValue)
    Private Const _tableName As String = "FixedInitialValues"

    ''' <summary>
    ''' Adds one item per row of the FixedInitialValues table, keyed by its Key column and filled by
    ''' ReadField; a DataSet without that table gives an empty collection.
    ''' </summary>
    Public Sub New(ByRef ds As DataSet)
        Dim dt As DataTable
        If ds.Tables.Contains(_tableName) Then
            dt = ds.Tables(_tableName)
            For Each dr As DataRow In dt.Rows
                With Me.Add(CInt(dr("Key")))
                    .ReadField(dt, dr)
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' Has nothing to resolve, because FixedInitialValue keeps no references to other records.
    ''' </summary>
    Public Sub ReLinkRelation()
    End Sub

    ''' <summary>
    ''' Creates each item with this collection as its owner.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedInitialValue(Me, key)
    End Function
End Class
