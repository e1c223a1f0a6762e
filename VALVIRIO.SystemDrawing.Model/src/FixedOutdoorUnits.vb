' Builds the fixed outdoor-unit catalogue from the DataSet named "01_OutdoorUnit", reading up to
' three tables in sorted order. Rows from the main and LC tables become members of the keyed
' collection, with LC keys offset so the two never collide. Rows from the IMS table are built the
' same way but kept in a separate list that enumeration of the collection does not reach. After
' loading, every unit resolves its stock number, and ReLinkRelation later ties units to the shared
' division and option tables. The two GetFirstFixedOutdootUnit overloads pick one unit for given
' region, cycle, division and type criteria.
Option Explicit On
Option Strict Off

Imports System
Imports System.Linq
Public Class FixedOutdoorUnits
    Inherits DataFixedKeyCollectionBase(Of FixedOutdoorUnits, Integer, FixedOutdoorUnit)
    Private Const _xmlDataSetName As String = "01_OutdoorUnit"
    Private Const _xmlTableName As String = "OutdoorUnit"
    Private Const _xmlTableNameLC As String = "OutdoorUnit_LC"
    Private Const _xmlTableNameIMS As String = "OutdoorUnit_IMS"
    ''' <summary>
    ''' Holds IMS units only; they are created through CreateItem but never added to the collection,
    ''' so they are reachable only through IMSUnits and GetIMSUnit.
    ''' </summary>
    Private _imsUntis As New List(Of FixedOutdoorUnit)
#Region "Constractor"

    ''' <summary>
    ''' When no DataSet matches the name (compared case-insensitively), nothing is loaded and the
    ''' collection stays empty.
    ''' </summary>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        MyBase.New()
        Dim xmlDs As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper())
        If (xmlDs IsNot Nothing) Then
            If (xmlDs.Tables.Contains(_xmlTableName)) Then
                Dim xmlTable As DataTable = xmlDs.Tables(_xmlTableName)
                ' The computed columns are added to the caller's table, so building twice from the
                ' same DataSet throws a DuplicateNameException. As strings "10" sorts before "9";
                ' converted to Int32, 9 sorts first as intended.
                xmlTable.Columns.Add("IDivisionKey", GetType(Integer), "Convert(DivisionKey, 'System.Int32')") '文字列を数値化
                xmlTable.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')") '文字列を数値化
                xmlTable.Columns.Add("IRegionKeys", GetType(String), "SUBSTRING(RegionKeys, 1, 1)")
                ' An empty filter selects every row, so only the sort applies: division, then
                ' cycle, type and order. This fixes the enumeration order the lookup methods later
                ' rely on.
                Dim dataRows As DataRow() = xmlTable.Select("", "IDivisionKey ASC,Cycle ASC,TypeEnum ASC,IOrder ASC")
                For Each dtRow As DataRow In dataRows
                    ' Each key must be unique within the table, and the unit that Add returns is
                    ' filled from its own row.
                    Add(CInt(dtRow!Key)).ReadFieldXML(xmlTable, dtRow, False, False)
                Next
            End If
            '------------------------------------------------------------
            If (xmlDs.Tables.Contains(_xmlTableNameLC)) Then
                Dim xmlTable As DataTable = xmlDs.Tables(_xmlTableNameLC)
                xmlTable.Columns.Add("IDivisionKey", GetType(Integer), "Convert(DivisionKey, 'System.Int32')") '文字列を数値化
                xmlTable.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')") '文字列を数値化
                xmlTable.Columns.Add("IRegionKeys", GetType(String), "SUBSTRING(RegionKeys, 1, 1)")
                Dim dataRows As DataRow() = xmlTable.Select("", "IDivisionKey ASC,Cycle ASC,TypeEnum ASC,IOrder ASC")
                For Each dtRow As DataRow In dataRows
                    ' The offset keeps LC keys apart from main keys: an LC row with Key 5 is
                    ' stored under 10000005, so both can coexist with a main row keyed 5.
                    Dim key As Integer = CInt(dtRow!Key) + 10000000
                    Add(key).ReadFieldXML(xmlTable, dtRow, True, False)
                Next
            End If
            '------------------------------------------------------------
            If (xmlDs.Tables.Contains(_xmlTableNameIMS)) Then
                Dim xmlTable As DataTable = xmlDs.Tables(_xmlTableNameIMS)
                xmlTable.Columns.Add("IDivisionKey", GetType(Integer), "Convert(DivisionKey, 'System.Int32')") '文字列を数値化
                xmlTable.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')") '文字列を数値化
                xmlTable.Columns.Add("IRegionKeys", GetType(String), "SUBSTRING(RegionKeys, 1, 1)")
                Dim dataRows As DataRow() = xmlTable.Select("", "IDivisionKey ASC,Cycle ASC,TypeEnum ASC,IOrder ASC")
                For Each dtRow As DataRow In dataRows
                    Dim key As Integer = CInt(dtRow!Key)
                    ' IMS keys are not offset because these units stay outside the keyed
                    ' collection.
                    Dim item As FixedOutdoorUnit = CreateItem(key)
                    item.ReadFieldXML(xmlTable, dtRow, False, True)
                    _imsUntis.Add(item)
                Next
            End If
            ' Stock numbers are set only after all three tables are read, and the IMS list is
            ' covered separately because enumerating Me skips it.
            For Each item As FixedOutdoorUnit In Me
                item.RelationSetStockNumber()
            Next
            For Each item As FixedOutdoorUnit In _imsUntis
                item.RelationSetStockNumber()
            Next
        End If
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property IMSUnits As List(Of FixedOutdoorUnit)
        Get
            Return _imsUntis
        End Get
    End Property

    ''' <summary>
    ''' Linear search over the IMS list; returns the first unit with the key, or Nothing when none
    ''' matches.
    ''' </summary>
    Public Function GetIMSUnit(key As Integer) As FixedOutdoorUnit
        For Each fixedOutdootUnit As FixedOutdoorUnit In _imsUntis
            If (fixedOutdootUnit.Key = key) Then Return fixedOutdootUnit
        Next
        Return Nothing
    End Function

#End Region
    ''' <summary>
    ''' Both the collection and the IMS list are relinked against the same shared FixedDatas tables.
    ''' </summary>
    Public Sub ReLinkRelation()
        For Each fixedOutdootUnit As FixedOutdoorUnit In Me
            fixedOutdootUnit.ReLinkRelation(FixedDatas.SystemDivisions, FixedDatas.OutdoorUnit_Options)
        Next
        For Each fixedOutdootUnit As FixedOutdoorUnit In _imsUntis
            fixedOutdootUnit.ReLinkRelation(FixedDatas.SystemDivisions, FixedDatas.OutdoorUnit_Options)
        Next
    End Sub
    Protected Overrides Function CreateItem(key As Integer) As Object
        Return New FixedOutdoorUnit(Me, key)
    End Function

    ''' <summary>
    ''' Walks units in collection order and returns the first one that EnableOu accepts and whose
    ''' corrosion flags satisfy the requested ones; returns Nothing when none qualifies.
    ''' </summary>
    Public Function GetFirstFixedOutdootUnit(secondRegion As Integer, cycle As Integer, systemDivisionKey As Integer,
                                        typeEnum As Integer, ByVal isAntiCorrosion As Boolean,
                                        ByVal isHeavyAntiCorrosion As Boolean) As FixedOutdoorUnit
        Dim firstOutdootUnit As FixedOutdoorUnit = Nothing
        isHeavyAntiCorrosion = False
        For Each fixedOutdootUnit As FixedOutdoorUnit In Me
            ' The integer criteria are turned into strings because EnableOu takes the same string
            ' form the other overload passes through.
            If (fixedOutdootUnit.EnableOu(CStr(secondRegion), CStr(cycle), CStr(systemDivisionKey), CStr(typeEnum))) Then
                If (isHeavyAntiCorrosion AndAlso fixedOutdootUnit.IsHeavyAntiCorrosion) Then
                    firstOutdootUnit = fixedOutdootUnit
                    Exit For
                ElseIf (isAntiCorrosion AndAlso fixedOutdootUnit.IsAntiCorrosion) Then
                    firstOutdootUnit = fixedOutdootUnit
                    Exit For
                ElseIf (isHeavyAntiCorrosion = False AndAlso isAntiCorrosion = False) Then
                    firstOutdootUnit = fixedOutdootUnit
                    Exit For
                End If
            End If
        Next
        Return firstOutdootUnit
    End Function
    ''' <summary>
    ''' Null or empty region, cycle and division key act as wildcards; any non-empty value must be
    ''' numeric, or CInt throws.
    ''' </summary>
    Public Function GetFirstFixedOutdootUnit(secondRegion As String, cycle As String,
                                             systemDivisionKey As String,
                                             typeEnum As String,
                                             ageNumberValue As AgeNumber,
                                             Optional modelKey As ProductEnum = ProductEnum.None) As FixedOutdoorUnit
        Dim firstOutdootUnit As FixedOutdoorUnit = Nothing
        ' When ageNumberValue is left at its default, only divisions of AgeNumber.TypeNew are
        ' considered. Hidden divisions are always excluded, and the rest are tried by ascending
        ' Order.
        Dim fixedDivisions As IOrderedEnumerable(Of FixedSystemDivision) = From fxDiv In FixedDatas.SystemDivisions
                                                                      Where ((String.IsNullOrEmpty(systemDivisionKey) OrElse
                                                                             fxDiv.Key = CInt(systemDivisionKey)) AndAlso
                                                                             (modelKey = Nothing OrElse
                                                                             fxDiv.SystemModelKey = modelKey) AndAlso
                                                                             fxDiv.HideFlag = False AndAlso
                                                                             (ageNumberValue <> Nothing OrElse
                                                                             fxDiv.AgeNumber = AgeNumber.TypeNew))
                                                                       Order By fxDiv.Order
        For Each fxDiv As FixedSystemDivision In fixedDivisions
            ' For one division, this collects its visible units that match region and cycle,
            ' ordered by division order and then unit order.
            Dim fixedOutdootUnits As IOrderedEnumerable(Of FixedOutdoorUnit) = From fxOdu In Me
                                                                             Where (fxOdu.DivisionKey = fxDiv.Key AndAlso
                                                                                (String.IsNullOrEmpty(secondRegion) OrElse
                                                                                fxOdu.RegionKeys.Contains(CInt(secondRegion))) AndAlso
                                                                                (String.IsNullOrEmpty(cycle) OrElse
                                                                                fxOdu.Cycle.Contains(CInt(cycle))) AndAlso
                                                                                fxOdu.HideFlag = False)
                                                                             Order By fxOdu.Division.Order Ascending, fxOdu.Order Ascending
            If (fixedOutdootUnits.Any) Then
                Dim fixedOutdootUnit As FixedOutdoorUnit = fixedOutdootUnits.FirstOrDefault()
                ' Only the first candidate of each division is checked: if division A's first unit
                ' fails EnableOu, the search moves to the next division even when A's second unit
                ' would pass.
                If (fixedOutdootUnit.EnableOu(secondRegion, cycle, systemDivisionKey, typeEnum)) Then
                    firstOutdootUnit = fixedOutdootUnit
                    Exit For
                End If
            End If
        Next
        ' Returns Nothing when no division yields an accepted unit.
        Return firstOutdootUnit
    End Function
End Class
