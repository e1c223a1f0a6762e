''' <summary>
''' Builds the system-division list from the SystemDivision table of the "01_OutdoorUnit" XML data
''' set, adding items in ascending numeric Order. It also maps divisions to their standard-operation
''' counterpart. If the data set or table is absent, the collection stays empty.
''' </summary>
Public Class FixedSystemDivisions
    Inherits DataFixedKeyCollectionBase(Of FixedSystemDivisions, Integer, FixedSystemDivision)

    Private Const _tableName As String = "室外機区分"
#Region "■XML定数"
    '    11,SystemDivision,nvarchar(16)
    Private Const _xmlDataSetName As String = "01_OutdoorUnit"
    Private Const _xmlTableName As String = "SystemDivision"
#End Region

#Region " Public Constructors "
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))

        '■XML
        Dim findDataSet = xmlDataSets.Find(Function(x As DataSet) As Boolean
                                               ' Names are compared after upper-casing both sides,
                                               ' so the match ignores case. Find returns the first
                                               ' match, or Nothing.
                                               Return x.DataSetName.ToUpper = _xmlDataSetName.ToUpper
                                           End Function)
        '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        If Not findDataSet Is Nothing Then
            If findDataSet.Tables.Contains(_xmlTableName) Then
                Dim dt As DataTable = findDataSet.Tables(_xmlTableName)
                ' This adds a computed integer copy of Order so that sorting is numeric, not
                ' textual. For example, "9" sorts before "10" instead of after it. The column is
                ' added to the caller's table, so that table must not already contain IOrder.
                dt.Columns.Add("IOrder", GetType(Int32), "Convert(Order, 'System.Int32')")

                ' An empty filter selects every row, and the rows come back sorted by IOrder.
                For Each dr As DataRow In dt.Select("", "IOrder ASC")
                    Me.Add(CInt(dr("Key"))).ReadFieldXML(dt, dr)
                Next
            End If
        End If

        '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－


    End Sub
#End Region

    Public Sub ReLinkRelation()
    End Sub
#Region " DataFixedKeyCollectionBase Members "

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedSystemDivision(Me, key)
    End Function
#End Region

    Public Function GetSystemTypeStandardList() As List(Of FixedSystemDivision)
        Dim l As New List(Of FixedSystemDivision)

        For Each def In FixedDatas.SystemDivisions
            ' This reads the shared FixedDatas.SystemDivisions, not this instance, and it skips
            ' hidden entries.
            If Not def.HideFlag AndAlso def.SystemSubCategoryKey = SystemSubCategoryKeys.Standard Then
                l.Add(def)
            End If
        Next

        Return l

    End Function

    Public Function GetSystemTypeStandard(ByVal fsd As FixedSystemDivision) As FixedSystemDivision
        ' A division that is already standard is returned unchanged. fsd must not be Nothing.
        If fsd.SystemSubCategoryKey = SystemSubCategoryKeys.Standard Then
            Return fsd
        Else
            '元の運転状態区分と同じ系統区分で、運転状態区分が標準運転のものを取得
            Dim g As FixedSystemDivision = Nothing
            ' The first standard division with the same SystemCategoryKey wins. If there is none,
            ' the result is Nothing.
            For Each def As FixedSystemDivision In Me
                If def.SystemCategoryKey = fsd.SystemCategoryKey AndAlso def.SystemSubCategoryKey = SystemSubCategoryKeys.Standard Then
                    g = def
                    Exit For
                End If
            Next
            Return g
        End If

    End Function

End Class
