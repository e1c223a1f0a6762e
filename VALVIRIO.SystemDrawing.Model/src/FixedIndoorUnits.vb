''' <summary>
''' Builds the indoor-unit catalogue from loaded XML DataSets and offers shared queries that choose
''' catalogue units by capacity. The constructor reads up to three tables of the "02_IndoorUnit"
''' DataSet. Main-table rows go into the keyed collection under their own Key. LC rows go in under
''' Key plus 10000000. IMS rows are kept in a separate list outside the keyed collection, so
''' ReLinkRelation walks both the collection and that list. The shared methods filter
''' FixedDatas.IndoorUnits by division, hide flag, region, cycle and optionally system division,
''' then sort by CapacityCode, Order and capacities to return candidates or one smallest or largest
''' unit.
''' </summary>
Public Class FixedIndoorUnits
    Inherits DataFixedKeyCollectionBase(Of FixedIndoorUnits, Integer, FixedIndoorUnit)

#Region " Member Variables "

    ''' <summary>
    ''' Matched against each DataSet's DataSetName after upper-casing both sides; when no DataSet
    ''' matches, the constructor adds nothing and IMSUnits stays empty.
    ''' </summary>
    Private Const _xmlDataSetName As String = "02_IndoorUnit"
    Private Const _xmlTableName As String = "IndoorUnit"
    Private Const _xmlTableNameLC As String = "IndoorUnit_LC"
    Private Const _xmlTableNameIMS As String = "IndoorUnit_IMS"

    ''' <summary>
    ''' Holds units built from the IMS table; they are created with this collection as parent but
    ''' never added to the keyed collection, so they are reachable only through IMSUnits and
    ''' GetIMSUnit.
    ''' </summary>
    Private _imsUntis As New List(Of FixedIndoorUnit)
#End Region

#Region " Constructors and Destructors "

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        Dim ds As DataSet

        ' List.Find returns the first DataSet whose upper-cased name equals the upper-cased
        ' constant, so a name such as "02_indoorunit" also matches.
        ds = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper())

        If ds IsNot Nothing Then
            If ds.Tables.Contains(_xmlTableName) Then
                Dim dt As DataTable = ds.Tables(_xmlTableName)
                ' Expression columns convert DivisionKey and Order to integers so the sort below
                ' is numeric; compared as strings, "10" would come before "9".
                ' DataColumnCollection.Add rejects a duplicate name, so a table can go through
                ' this constructor only once.
                dt.Columns.Add("IDivisionKey", GetType(Integer), "Convert(DivisionKey, 'System.Int32')")
                dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")
                ' An empty filter selects every row, and the sort by division and then order sets
                ' the order in which units are added to the collection.
                Dim rows() As DataRow = dt.Select("", "IDivisionKey ASC,IOrder ASC")
                For Each dr As DataRow In rows

                    ' Key must convert with CInt; a row whose Key is missing or not numeric makes
                    ' the conversion throw and stops the load.
                    Dim key As Integer = CInt(dr("Key"))

                    Dim iu As FixedIndoorUnit = Me.Add(key)
                    ' The two flags tell ReadFieldXML which table the row came from: (False,
                    ' False) for the main table, (True, False) for the LC table and (False, True)
                    ' for the IMS table.
                    iu.ReadFieldXML(dt, dr, False, False)
                Next
            End If
            If ds.Tables.Contains(_xmlTableNameLC) Then
                Dim dt As DataTable = ds.Tables(_xmlTableNameLC)
                dt.Columns.Add("IDivisionKey", GetType(Integer), "Convert(DivisionKey, 'System.Int32')")
                dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")
                Dim rows() As DataRow = dt.Select("", "IDivisionKey ASC,IOrder ASC")
                For Each dr As DataRow In rows

                    ' Offsetting LC keys keeps them apart from main-table keys, for example LC Key
                    ' 25 is stored as 10000025 while main Key 25 stays 25, as long as main keys
                    ' stay below 10000000.
                    Dim key As Integer = CInt(dr("Key")) + 10000000
                    Dim iu As FixedIndoorUnit = Me.Add(key)
                    iu.ReadFieldXML(dt, dr, True, False)
                Next
                ' The dummy item under key 0 is added only when the LC table exists, and only
                ' after all LC rows have been read.
                Add(0).MakeDummyItem()
            End If
            If ds.Tables.Contains(_xmlTableNameIMS) Then
                Dim dt As DataTable = ds.Tables(_xmlTableNameIMS)
                dt.Columns.Add("IDivisionKey", GetType(Integer), "Convert(DivisionKey, 'System.Int32')")
                dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")
                Dim rows() As DataRow = dt.Select("", "IDivisionKey ASC,IOrder ASC")
                For Each dr As DataRow In rows

                    ' IMS keys get no offset; because these units live in their own list, they may
                    ' share a key with a unit in the keyed collection.
                    Dim key As Integer = CInt(dr("Key"))
                    ' CreateItem builds the unit without registering it, unlike Me.Add, so the
                    ' keyed collection is left unchanged.
                    Dim iu As FixedIndoorUnit = CType(Me.CreateItem(key), FixedIndoorUnit)
                    iu.ReadFieldXML(dt, dr, False, True)
                    _imsUntis.Add(iu)
                Next
            End If
        End If
    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Returns the field itself rather than a copy, so a caller that changes this list also changes
    ''' what GetIMSUnit and ReLinkRelation see.
    ''' </summary>
    Public ReadOnly Property IMSUnits() As List(Of FixedIndoorUnit)
        Get
            Return _imsUntis
        End Get
    End Property

    ''' <summary>
    ''' Linear search in load order that returns the first IMS unit with the key, or Nothing when
    ''' none matches; the shown code does not keep IMS keys unique.
    ''' </summary>
    Public Function GetIMSUnit(key As Integer) As FixedIndoorUnit
        For Each iu As FixedIndoorUnit In _imsUntis
            If iu.Key = key Then
                Return iu
            End If
        Next
        Return Nothing
    End Function
#End Region

#Region " Public Methods "

    ''' <summary>
    ''' The For Each over Me covers only the keyed collection, so the IMS list needs its own loop to
    ''' be relinked as well.
    ''' </summary>
    Public Sub ReLinkRelation()
        For Each iu As FixedIndoorUnit In Me
            iu.ReLinkRelation()
        Next
        For Each iu As FixedIndoorUnit In _imsUntis
            iu.ReLinkRelation()
        Next
    End Sub

#End Region

#Region " Protected Methods "

    ''' <summary>
    ''' Supplies the item type for the keyed collection; the constructor also calls it directly to
    ''' build IMS units that stay outside the collection.
    ''' </summary>
    Protected Overrides Function CreateItem(key As Integer) As Object
        Return New FixedIndoorUnit(Me, key)
    End Function
#End Region

#Region " Shared methods "

    ''' <summary>
    ''' Returns every catalogue unit whose scaled capacities meet the requirements, sorted ascending
    ''' so the first element is the smallest fit. A unit must match the division, be visible, list
    ''' the region and the cycle, and, when sdv is given, contain sdv.Key in its SystemDivisions. A
    ''' capacity of zero skips that check, and an empty list means nothing fits.
    ''' </summary>
    Public Shared Function GetNextMinimumCapacity(ByVal secondRegion As GlobalModule.SecondRegionKeys, _
                                                  ByVal iuDivisionKey As Integer, _
                                                  ByVal cycle As Integer, _
                                                  ByVal sdv As FixedSystemDivision, _
                                                  ByVal isCoolingOnly As Boolean, _
                                                  ByVal requiredCool As Decimal, _
                                                  ByVal requiredSensible As Decimal, ByVal requiredHeat As Decimal, _
                                                  ByVal coolFactor As Decimal, ByVal sensibleFactor As Decimal, ByVal heatFactor As Decimal, ByVal shc As Decimal, _
                                                  Optional ByVal isUseHeatMax As Boolean = False, Optional ByVal sensibleMarginRaito As Integer = 0, _
                                                  Optional ByVal coolingMarginRaito As Integer = 0) As List(Of FixedIndoorUnit)

        If FixedDatas.Region_ModelEnums.ContainsKey(secondRegion) Then
            Dim pmvLEss As Boolean = FixedDatas.Region_ModelEnums(secondRegion).PMVLess
        End If

        If sdv Is Nothing = False Then
            Dim isJPmini1fan As Boolean = sdv.IsJPmini_1fan
        End If

        Dim normalIU As List(Of FixedIndoorUnit) = FixedDatas.IndoorUnits.Where(Function(fiu As FixedIndoorUnit)
                                                                                      If fiu Is Nothing OrElse fiu.DivisionKey <> iuDivisionKey Then
                                                                                          Return False
                                                                                      ElseIf fiu.HideFlag Then
                                                                                          Return False
                                                                                      ElseIf Not fiu.RegionKeys.Contains(secondRegion) Then
                                                                                          Return False
                                                                                      ElseIf Not fiu.Cycle.Contains(cycle) Then
                                                                                          Return False
                                                                                      End If
                                                                                      If sdv Is Nothing OrElse fiu.SystemDivisions.ContainsKey(sdv.Key) Then
                                                                                          ' The sensible capacity is scaled by shc, then by
                                                                                          ' sensibleFactor, then raised by the margin percent;
                                                                                          ' VB "/" divides as Double, so 10 gives 0.1. For
                                                                                          ' example, 4.0 × 0.8 × 1 = 3.2, and with a 10 margin
                                                                                          ' this becomes 3.52, so a required 3.5 passes and
                                                                                          ' 3.6 fails.
                                                                                          Dim sensible As Decimal = fiu.SenesibleCapacity * shc * sensibleFactor
                                                                                          sensible = CDec(CDbl(sensible) * (1 + sensibleMarginRaito / 100))
                                                                                          Dim cool As Decimal = fiu.CoolCapacity * coolFactor
                                                                                          cool = CDec(CDbl(cool) * (1 + coolingMarginRaito / 100))
                                                                                          ' In cooling-only mode heat is ignored; a zero cool
                                                                                          ' or sensible capacity skips that check, so a unit
                                                                                          ' with both at zero is accepted.
                                                                                          If isCoolingOnly Then
                                                                                              If (fiu.CoolCapacity <> 0 AndAlso requiredCool > cool) OrElse (fiu.SenesibleCapacity <> 0 AndAlso requiredSensible > sensible) Then
                                                                                                  Return False
                                                                                              End If
                                                                                              Return True
                                                                                          End If
                                                                                          ' Otherwise all three checks must hold. Heat uses
                                                                                          ' HeatCapacity(isUseHeatMax) times heatFactor and,
                                                                                          ' unlike cool and sensible, gets no margin.
                                                                                          If (fiu.CoolCapacity = 0 OrElse requiredCool <= cool) _
                                                                                              AndAlso (fiu.SenesibleCapacity = 0 OrElse requiredSensible <= sensible) _
                                                                                              AndAlso (fiu.HeatCapacity(isUseHeatMax) = 0 OrElse requiredHeat <= fiu.HeatCapacity(isUseHeatMax) * heatFactor) Then
                                                                                              Return True
                                                                                          End If
                                                                                      End If
                                                                                      Return False
                                                                                  End Function).ToList()

        ' Sorts by CapacityCode, then Order, then cool, sensible and heat capacity, all ascending;
        ' LINQ ordering is stable, so full ties keep catalogue order.
        Dim retIus As List(Of FixedIndoorUnit) = normalIU.OrderBy(Function(o) o.CapacityCode).ThenBy(Function(o) o.Order).ThenBy(Function(o) o.CoolCapacity).ThenBy(Function(o) o.SenesibleCapacity).ThenBy(Function(o) o.HeatCapacity(isUseHeatMax)).ToList()

        Return retIus

    End Function

    ''' <summary>
    ''' Unlike the overload above, sdv is not used to filter by system division, and the cool,
    ''' sensible and heat factors are fixed at 1. With those factors the sensible value is
    ''' SenesibleCapacity × shc, raised by the margin, and every unit is checked for all three
    ''' capacities with no cooling-only branch.
    ''' </summary>
    Public Shared Function GetNextMinimumCapacity(ByVal secondRegion As GlobalModule.SecondRegionKeys, _
                                                  ByVal iuDivisionKey As Integer, _
                                                  ByVal cycle As Integer, _
                                                  ByVal requiredCool As Decimal, _
                                                  ByVal requiredSensible As Decimal, ByVal requiredHeat As Decimal, _
                                                  ByVal shc As Decimal, _
                                                  ByVal sdv As FixedSystemDivision, _
                                                  Optional ByVal isUseHeatMax As Boolean = False, Optional ByVal sensibleMarginRaito As Integer = 0, _
                                                  Optional ByVal coolingMarginRaito As Integer = 0) As List(Of FixedIndoorUnit)

        Dim coolFactor As Decimal = 1
        Dim sensibleFactor As Decimal = 1
        Dim heatFactor As Decimal = 1

        Dim normalIU As New List(Of FixedIndoorUnit)

        If FixedDatas.Region_ModelEnums.ContainsKey(secondRegion) Then
            Dim pmvLEss As Boolean = FixedDatas.Region_ModelEnums(secondRegion).PMVLess
        End If

        If sdv Is Nothing = False Then
            Dim isJPmini1fan As Boolean = sdv.IsJPmini_1fan
        End If

        ' If filtering throws, the initial empty list is returned. If only the sort throws, the
        ' filtered but unsorted list is returned, so callers must not rely on the order in that
        ' case.
        Try
            normalIU = FixedDatas.IndoorUnits.Where(Function(fiu As FixedIndoorUnit)
                                                        If fiu Is Nothing OrElse fiu.DivisionKey <> iuDivisionKey Then
                                                            Return False
                                                        ElseIf fiu.HideFlag Then
                                                            Return False
                                                        ElseIf Not fiu.RegionKeys.Contains(secondRegion) Then
                                                            Return False
                                                        ElseIf Not fiu.Cycle.Contains(cycle) Then
                                                            Return False
                                                        End If
                                                        ' With all factors at 1, a unit with
                                                        ' SenesibleCapacity 5 and shc 0.7 gives 3.5, or 3.85
                                                        ' with a sensibleMarginRaito of 10.
                                                        Dim sensible As Decimal = fiu.SenesibleCapacity * shc / sensibleFactor * coolFactor
                                                        sensible = CDec(CDbl(sensible) * (1 + sensibleMarginRaito / 100))
                                                        Dim cool As Decimal = fiu.CoolCapacity * coolFactor
                                                        cool = CDec(CDbl(cool) * (1 + coolingMarginRaito / 100))
                                                        If (fiu.CoolCapacity = 0 OrElse requiredCool <= cool) _
                                                            AndAlso (fiu.SenesibleCapacity = 0 OrElse requiredSensible <= sensible) _
                                                            AndAlso (fiu.HeatCapacity(isUseHeatMax) = 0 OrElse requiredHeat <= fiu.HeatCapacity(isUseHeatMax) * heatFactor) Then
                                                            Return True
                                                        End If
                                                        Return False
                                                    End Function).ToList()
            Dim ius As List(Of FixedIndoorUnit) = normalIU.OrderBy(Function(o) o.CapacityCode).ThenBy(Function(o) o.Order).ThenBy(Function(o) o.CoolCapacity).ThenBy(Function(o) o.SenesibleCapacity).ThenBy(Function(o) o.HeatCapacity(isUseHeatMax)).ToList()
            Return ius
        Catch ex As Exception
            GoTo RET
        End Try

RET:
        Return normalIU
    End Function

    ''' <summary>
    ''' Returns the first unit, in ascending capacity order, that passes the same division, hide,
    ''' region, cycle and system-division filter and has some positive capacity, or Nothing when
    ''' none qualifies.
    ''' </summary>
    Public Shared Function GetSmallestCapacity(ByVal secondRegion As GlobalModule.SecondRegionKeys, _
                                               ByVal iuDivisionKey As Integer, _
                                               ByVal cycle As Integer, _
                                               ByVal sdv As FixedSystemDivision, _
                                               ByVal isCoolingOnly As Boolean, _
                                               Optional ByVal isUseHeatMax As Boolean = False) As FixedIndoorUnit

        Dim retIus As List(Of FixedIndoorUnit) = Nothing

        If FixedDatas.Region_ModelEnums.ContainsKey(secondRegion) Then
            Dim pmvLEss As Boolean = FixedDatas.Region_ModelEnums(secondRegion).PMVLess
        End If

        If sdv Is Nothing = False Then
            Select Case sdv.SystemCategoryKey

                Case GlobalModule.SystemTypeKeys.SuperMultiMini_1fan

            End Select
        End If

        Dim normalIU As List(Of FixedIndoorUnit) = FixedDatas.IndoorUnits.Where(Function(fiu As FixedIndoorUnit)
                                                                                      If fiu Is Nothing OrElse fiu.DivisionKey <> iuDivisionKey Then
                                                                                          Return False
                                                                                      ElseIf fiu.HideFlag Then
                                                                                          Return False
                                                                                      ElseIf Not fiu.RegionKeys.Contains(secondRegion) Then
                                                                                          Return False
                                                                                      ElseIf Not fiu.Cycle.Contains(cycle) Then
                                                                                          Return False
                                                                                      End If
                                                                                      If sdv Is Nothing OrElse fiu.SystemDivisions.ContainsKey(sdv.Key) Then
                                                                                          If isCoolingOnly Then
                                                                                              ' In cooling-only mode a unit needs a positive cool
                                                                                              ' or sensible capacity, and a positive heat capacity
                                                                                              ' alone is not enough; in other modes any one
                                                                                              ' positive capacity qualifies.
                                                                                              If fiu.CoolCapacity <= 0 AndAlso fiu.SenesibleCapacity <= 0 Then
                                                                                                  Return False
                                                                                              End If
                                                                                              Return True
                                                                                          End If
                                                                                          If fiu.CoolCapacity > 0 OrElse fiu.SenesibleCapacity > 0 OrElse fiu.HeatCapacity(isUseHeatMax) > 0 Then
                                                                                              Return True
                                                                                          End If
                                                                                      End If
                                                                                      Return False
                                                                                  End Function).ToList()

        retIus = normalIU.OrderBy(Function(o) o.CapacityCode).ThenBy(Function(o) o.Order).ThenBy(Function(o) o.CoolCapacity).ThenBy(Function(o) o.SenesibleCapacity).ThenBy(Function(o) o.HeatCapacity(isUseHeatMax)).ToList()

        ' ToList never yields Nothing, so in practice only the empty list leads to the Nothing
        ' return.
        If retIus Is Nothing OrElse retIus.Count = 0 Then
            Return Nothing
        Else

            Return retIus.First

        End If
    End Function

    ''' <summary>
    ''' Picks the largest unit that passes the division, hide, region, cycle and optional
    ''' system-division filter, with no capacity requirement. Enumerable.First throws
    ''' InvalidOperationException when no unit matches, so callers need at least one matching unit.
    ''' </summary>
    Public Shared Function GetMaxCapacity(ByVal secondRegion As GlobalModule.SecondRegionKeys, _
                                          ByVal iuDivisionKey As Integer, _
                                          ByVal cycle As Integer, _
                                          ByVal sdv As FixedSystemDivision, _
                                          Optional ByVal isUseHeatMax As Boolean = False) As FixedIndoorUnit

        If FixedDatas.Region_ModelEnums.ContainsKey(secondRegion) Then
            Dim pmvLEss As Boolean = FixedDatas.Region_ModelEnums(secondRegion).PMVLess
        End If

        If sdv Is Nothing = False Then
            Dim isJPmini1fan As Boolean = sdv.IsJPmini_1fan
        End If

        Dim normalIU As List(Of FixedIndoorUnit) = FixedDatas.IndoorUnits.Where(Function(fiu As FixedIndoorUnit) fiu IsNot Nothing _
                                                AndAlso fiu.DivisionKey = iuDivisionKey _
                                                AndAlso Not fiu.HideFlag _
                                                AndAlso fiu.RegionKeys.Contains(secondRegion) _
                                                AndAlso fiu.Cycle.Contains(cycle) _
                                                AndAlso (sdv Is Nothing OrElse fiu.SystemDivisions.ContainsKey(sdv.Key))).ToList()


        ' CapacityCode and the three capacities sort descending, but Order sorts ascending, so
        ' among equal capacity codes the lowest Order is chosen first.
        Dim ius As IOrderedEnumerable(Of FixedIndoorUnit) = normalIU.OrderByDescending(Function(o) o.CapacityCode).ThenBy(Function(o) o.Order).ThenByDescending(Function(o) o.CoolCapacity).ThenByDescending(Function(o) o.SenesibleCapacity).ThenByDescending(Function(o) o.HeatCapacity(isUseHeatMax))

        Return ius.First

    End Function

    ''' <summary>
    ''' Plain result holder whose constructor assigns its arguments to the five public fields in the
    ''' order they are given.
    ''' </summary>
    Public Class SelectIUResult
        Public IsIUOverCapacity As Boolean = False
        Public fiu1 As FixedIndoorUnit = Nothing
        Public fiu2 As FixedIndoorUnit = Nothing
        Public fiu3 As FixedIndoorUnit = Nothing
        Public fou As FixedOutdoorUnit = Nothing
        Public Sub New(ByVal PisOverCapacity As Boolean, _
                       ByVal Pfiu1 As FixedIndoorUnit, _
                       ByVal Pfiu2 As FixedIndoorUnit, _
                       ByVal Pfiu3 As FixedIndoorUnit, _
                       ByVal Pfou As FixedOutdoorUnit)

            IsIUOverCapacity = PisOverCapacity
            fiu1 = Pfiu1
            fiu2 = Pfiu2
            fiu3 = Pfiu3
            fou = Pfou
        End Sub
    End Class
#End Region

End Class
