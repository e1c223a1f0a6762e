Public Class FixedIMS_Combinations
    Inherits DataFixedKeyCollectionBase(Of FixedIMS_Combinations, Integer, FixedIMS_Combination)

#Region "Constructor"
    ''' <summary>
    ''' Loads one combination per row of the Combination_IMS table in the 01_OutdoorUnit
    ''' dataset. The dataset name is matched case-insensitively through ToUpper. If the dataset
    ''' or table is absent, the collection stays empty and no error is raised.
    ''' </summary>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' Use dataset contains xml table
        Dim currentDataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If Not currentDataSet Is Nothing Then
            If currentDataSet.Tables.Contains(_xmlTableName) Then
                Dim dt As DataTable = CType(currentDataSet.Tables(_xmlTableName), DataTable)
                For Each dr As DataRow In dt.Rows
                    ' Each row's Key column must convert to Integer, otherwise CType throws
                    ' and loading stops.
                    Add(CType(dr.Item("Key"), Integer)).ReadFieldXML(dt, dr)
                Next
            End If
        End If

    End Sub
#End Region

#Region "Constant"
    Private Const _xmlDataSetName As String = "01_OutdoorUnit"
    Private Const _xmlTableName As String = "Combination_IMS"
#End Region

    ''' <summary>
    ''' Returns Nothing for an unknown key instead of throwing.
    ''' </summary>
    Public Function GetItem(ByVal Key As Integer) As FixedIMS_Combination
        Dim item As FixedIMS_Combination = Nothing
        If Me.Contains(Key) Then
            item = Me.Item(Key)
        End If
        Return item
    End Function

    ''' <summary>
    ''' Performs a linear scan. Returns True as soon as any combination uses this outdoor unit
    ''' key, and False for an empty collection.
    ''' </summary>
    Public Function UseableOutdoorUnit(ByVal key As Integer) As Boolean
        Dim retval As Boolean = False
        For Each combi As FixedIMS_Combination In Me
            If combi.OutdoorKey = key Then
                retval = True
                Exit For
            End If
        Next
        Return retval
    End Function

    ''' <summary>
    ''' Groups the IMS indoor units that can fill position pIdx of combination combiKey by their
    ''' division, ordered by division Order. An unknown combiKey gives an empty sequence, not
    ''' Nothing.
    ''' </summary>
    Public Function GetUsableIndoorUnits(ByVal combiKey As Integer, _
                                   ByVal region As SecondRegionKeys, _
                                   ByVal cycle As CycleKeys, _
                                   ByVal rank As Integer, _
                                   ByVal pIdx As UnitIndex) As IOrderedEnumerable(Of KeyValuePair(Of FixedIndoorUnitDivision, SortedList(Of Integer, FixedIndoorUnit)))
        Dim retval As New Dictionary(Of FixedIndoorUnitDivision, SortedList(Of Integer, FixedIndoorUnit))
        Dim combi As FixedIMS_Combination = GetItem(combiKey)
        If Not combi Is Nothing Then
            Dim sameCapa As Boolean = (combi.IuCapas(pIdx) = rank)
            ' This is a lazy query, so Any and the For Each below each run the filter.
            ' IuLimits(pIdx) is evaluated only after the earlier conditions pass. It throws
            ' KeyNotFoundException if pIdx is not one of the keys 1 to 5.
            Dim units As IEnumerable(Of FixedIndoorUnit) = FixedDatas.IndoorUnits.IMSUnits.Where(Function(fiu) fiu.HideFlag = False _
                                                                                                    AndAlso fiu.RegionKeys.Contains(region) _
                                                                                                    AndAlso fiu.Cycle.Contains(CInt(cycle)) _
                                                                                                    AndAlso fiu.OutdoorunitKeys.Contains(combi.OutdoorKey) _
                                                                                                    AndAlso fiu.CapacityRank = rank _
                                                                                                    AndAlso If(combi.IuLimits(pIdx).Any(), combi.IuLimits(pIdx).Contains(fiu.Key), True))
            If units.Any Then
                For Each unit As FixedIndoorUnit In units
                    ' Units whose division key is not in IndoorUnitDivisions are left out of
                    ' the result.
                    If FixedDatas.IndoorUnitDivisions.Contains(unit.DivisionKey) Then
                        Dim div As FixedIndoorUnitDivision = FixedDatas.IndoorUnitDivisions(unit.DivisionKey)
                        If Not retval.ContainsKey(div) Then
                            retval.Add(div, New SortedList(Of Integer, FixedIndoorUnit))
                        End If
                        ' Within a division, the first unit met for a given Order keeps that
                        ' slot and any later unit with the same Order is dropped.
                        If Not retval(div).ContainsKey(unit.Order) AndAlso Not retval(div).ContainsValue(unit) Then
                            retval(div).Add(unit.Order, unit)
                        End If
                    End If
                Next
            End If
        End If

        Return retval.OrderBy(Function(dv) dv.Key.Order)
    End Function


#Region "Implement abstract methods from DataFixedKeyCollectionBase"

    ''' <summary>
    ''' Factory used by the base collection when Add creates a new item for a key.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedIMS_Combination(Me, key)
    End Function

#End Region

End Class
