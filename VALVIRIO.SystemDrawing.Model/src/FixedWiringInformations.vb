' Loads the power-wiring table from an OLE DB connection and answers breaker, earth-wire,
' wire-size and route-length lookups from it. The constructor reads every row into
' FixedWiringInformation items and then sorts them by Group into key-ordered lists, keeping the
' Order-1 row of some groups apart as a header row whose values are column thresholds. Each lookup
' walks its list in ascending Key order and takes the first row whose threshold covers the input,
' so keys must rise with the thresholds. When nothing matches, the numeric lookups return 0 and
' the string lookups return "".
Imports System.Data.OleDb

Public Class FixedWiringInformations
    Inherits DataFixedKeyCollectionBase(Of FixedWiringInformations, Integer, FixedWiringInformation)

    Private Const _tableName As String = "電源配線情報"

    ''' <summary>
    ''' The connection must already be open for ExecuteReader. Items are created through CreateItem,
    ''' and each one reads its own fields from the current reader row.
    ''' </summary>
    Public Sub New(ByVal cn As OleDbConnection)
        Dim cmd As New OleDbCommand("SELECT * FROM [" & _tableName & "]", cn)
        Using dr As OleDbDataReader = cmd.ExecuteReader
        While dr.Read
            Me.Add(CInt(dr("Key"))).ReadField(dr)
        End While
        End Using

        '' 配線径に関する情報を分類しておく。
        Dim elem As FixedWiringInformation
        ' The classification only fills the private lists below; rows whose group matches no Case
        ' stay in the collection but are used by none of the lookups.
        For Each elem In Me
            Select Case elem.Group
                Case FixedWiringInformation.GroupKey.ヒューズNB容量仕様
                    ''最低配線太さ
                    _earthGauges.Add(elem.Key, elem)
                ' The Order-1 row is the header that maps a wire-core count to a value column.
                ' Solid rows with Order 2 or 3 also join the mixed _wireGauges list.
                Case FixedWiringInformation.GroupKey.配線最小太さ_単線
                    If elem.Order = 1 Then ''電源線心線数
                        _wireGaugeSearchItem = elem
                    Else
                        _wireGauges_Single.Add(elem.Key, elem)
                        If elem.Order < 4 Then _wireGauges.Add(elem.Key, elem)
                    End If
                Case FixedWiringInformation.GroupKey.配線最小太さ_より線
                    ' The stranded Order-1 row is not kept anywhere; every other stranded row goes
                    ' to both the stranded list and the mixed list.
                    If elem.Order > 1 Then
                        _wireGauges_Stranded.Add(elem.Key, elem)
                        _wireGauges.Add(elem.Key, elem)
                    End If

                Case FixedWiringInformation.GroupKey.最大こう長_単線
                    If elem.Order = 1 Then ''電源線心線数
                        _routeLengthSingleItem = elem
                    Else
                        _routeLength_Single.Add(elem.Key, elem)
                    End If

                Case FixedWiringInformation.GroupKey.最大こう長_より線
                    If elem.Order = 1 Then ''電源線心線数
                        _routeLengthStrandItem = elem
                    Else
                        _routeLength_Stranded.Add(elem.Key, elem)
                    End If

            End Select
        Next

    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedWiringInformation(Me, key)
    End Function

    ''' <summary>
    ''' Takes the first breaker row whose Capacity is at least the given capacity. For example, with
    ''' rows 15, 20 and 30 and a capacity of 12.5, the row is 15: 5 units returns 15, 15 units is
    ''' raised to 20, and 25 units returns 15. CType rounds a fractional Capacity to the nearest
    ''' integer, with ties going to the even number.
    ''' </summary>
    Public Function GetAmpare(ByVal capacity As Decimal, ByVal iuCount As Integer) As Integer
        For Each wgi As FixedWiringInformation In _earthGauges.Values
            If capacity <= wgi.Capacity Then
                '' 10台以下は7A　11台以上20台は20A 21以上は電源線一覧表示
                GetAmpare = CType(wgi.Capacity, Integer)
                If iuCount <= 10 Then
                    Exit For
                ElseIf iuCount > 20 OrElse GetAmpare >= 20 Then
                    Exit For
                Else
                    GetAmpare = 20
                    Exit For
                End If
            End If
        Next
    End Function

    Public Function GetEarthWireGauge_OLD(ByVal capacity As Decimal, Optional ByVal isStranded As Boolean = False) As Decimal
        For Each wgi As FixedWiringInformation In _earthGauges.Values
            If capacity <= wgi.Capacity Then
                If isStranded Then
                    GetEarthWireGauge_OLD = wgi.Value(2)
                Else
                    GetEarthWireGauge_OLD = wgi.Value(1)
                End If
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns "φ" plus Value(1) when Value(1) equals 1.6, otherwise Value(2) as text, from the
    ''' first breaker row that covers the capacity.
    ''' </summary>
    Public Function GetEarthWireGauge(ByVal capacity As Decimal) As String
        GetEarthWireGauge = ""
        For Each wgi As FixedWiringInformation In _earthGauges.Values
            If capacity <= wgi.Capacity Then
                Dim val1 As Decimal = wgi.Value(1)
                If CDbl(val1) = 1.6 Then
                    GetEarthWireGauge = "φ" + val1.ToString
                Else
                    GetEarthWireGauge = wgi.Value(2).ToString
                End If

                '' vVF以外はφ1.6 IVとCV
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Walks the mixed solid and stranded list in key order. With isMulti, the result is the
    ''' Capacity of the first row whose Value(1) covers chkValue. Without it, chkValue is compared
    ''' with the size itself, after solid diameters have been converted to areas.
    ''' </summary>
    Public Function GetMinimumWireGauge(ByVal chkValue As Decimal, ByVal isMulti As Boolean) As Decimal
        For Each pair As KeyValuePair(Of Integer, FixedWiringInformation) In _wireGauges
            If isMulti Then
                If chkValue <= pair.Value.Value(1) Then
                    GetMinimumWireGauge = pair.Value.Capacity
                    If pair.Value.Group = FixedWiringInformation.GroupKey.配線最小太さ_単線 Then
                        ' Converts a solid diameter into an area truncated to two decimals: a
                        ' diameter of 1.6 gives 0.8² × 3.14 = 2.0096, which becomes 2.00.
                        GetMinimumWireGauge = Math.Truncate(Math.Pow(CDbl(GetMinimumWireGauge / 2), 2) * 3.14 * 100) / 100
                    End If
                    Exit For
                End If
            Else
                Dim wireGauge As Decimal = pair.Value.Capacity
                If pair.Value.Group = FixedWiringInformation.GroupKey.配線最小太さ_単線 Then
                    wireGauge = Math.Truncate(Math.Pow(CDbl(wireGauge / 2), 2) * 3.14 * 100) / 100
                End If
                If chkValue <= wireGauge Then
                    GetMinimumWireGauge = wireGauge
                    Exit For
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Selects a row the same way as GetMinimumWireGauge but returns the row's Capacity text,
    ''' prefixed with φ for solid rows. For example, without isMulti, a chkValue of 2.0 against
    ''' solid 1.6 (area 2.00) gives "φ1.6".
    ''' </summary>
    Public Function GetMinimumWireGaugeStr(ByVal chkValue As Decimal, ByVal isMulti As Boolean) As String
        GetMinimumWireGaugeStr = ""
        Dim isShowPhi As Boolean = False
        For Each pair As KeyValuePair(Of Integer, FixedWiringInformation) In _wireGauges
            If isMulti Then
                If chkValue <= pair.Value.Value(1) Then
                    GetMinimumWireGaugeStr = pair.Value.Capacity.ToString
                    If pair.Value.Group = FixedWiringInformation.GroupKey.配線最小太さ_単線 Then
                        ''単線
                        isShowPhi = True
                    End If
                    Exit For
                End If
            Else
                Dim wireGauge As Decimal = pair.Value.Capacity
                If pair.Value.Group = FixedWiringInformation.GroupKey.配線最小太さ_単線 Then
                    wireGauge = Math.Truncate(Math.Pow(CDbl(wireGauge / 2), 2) * 3.14 * 100) / 100
                End If
                If chkValue <= wireGauge Then
                    GetMinimumWireGaugeStr = pair.Value.Capacity.ToString
                    If pair.Value.Group = FixedWiringInformation.GroupKey.配線最小太さ_単線 Then
                        ''単線
                        isShowPhi = True
                    End If
                    Exit For
                End If
            End If
        Next
        If isShowPhi Then
            GetMinimumWireGaugeStr = "φ" + GetMinimumWireGaugeStr
        End If
    End Function

    ''' <summary>
    ''' Applies a 1.25 margin, so a capacity of 16 needs 20. The header row turns wireCount into the
    ''' first column whose value is at least that count, with 0 meaning column 1; the first row
    ''' whose value in that column reaches 20 supplies the Capacity.
    ''' </summary>
    Public Function GetMinimumWireGauge_OLD(ByVal capacity As Decimal, Optional ByVal isStranded As Boolean = False, Optional ByVal wireCount As Integer = 3) As Decimal
        Dim chkValue As Decimal = capacity * 1.25D
        '' 電源線心線数の検査
        Dim columnNo As Integer = 0
        If wireCount = 0 Then
            columnNo = 1
        Else
            Dim wgcnt As Integer
            For wgcnt = 1 To _wireGaugeSearchItem.ValueCount Step 1
                If New Decimal(wireCount) <= _wireGaugeSearchItem.Value(wgcnt) Then
                    columnNo = wgcnt
                    Exit For
                End If
            Next
        End If

        If isStranded Then
            For Each wgi As FixedWiringInformation In _wireGauges_Stranded.Values
                If chkValue <= wgi.Value(columnNo) Then
                    GetMinimumWireGauge_OLD = wgi.Capacity
                    Exit For
                End If
            Next
        Else
            For Each wgi As FixedWiringInformation In _wireGauges_Single.Values
                If chkValue <= wgi.Value(columnNo) Then
                    GetMinimumWireGauge_OLD = wgi.Capacity
                    Exit For
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' The column is the first header value at least minGauge; the row is the first whose Capacity
    ''' is at least capacity × 1.25, so 8 requires 10. The groups must have Order-1 header rows,
    ''' because the header fields are dereferenced without a check.
    ''' </summary>
    Public Function GetMaxRouteLength(ByVal capacity As Decimal, ByVal minGauge As Decimal, Optional ByVal isStranded As Boolean = False) As Decimal
        Dim chkValue As Decimal = capacity * 1.25D
        '' 電源線心線数の検査
        Dim columnNo As Integer = 0
        If isStranded Then
            For wgcnt As Integer = 1 To _routeLengthStrandItem.ValueCount
                If minGauge <= _routeLengthStrandItem.Value(wgcnt) Then
                    columnNo = wgcnt
                    Exit For
                End If
            Next
            For Each wgi As FixedWiringInformation In _routeLength_Stranded.Values
                If chkValue <= wgi.Capacity Then
                    GetMaxRouteLength = wgi.Value(columnNo)
                    Exit For
                End If
            Next
        Else
            '' 単線
            For wgcnt As Integer = 1 To _routeLengthSingleItem.ValueCount
                If minGauge <= _routeLengthSingleItem.Value(wgcnt) Then
                    columnNo = wgcnt
                    Exit For
                End If
            Next
            For Each wgi As FixedWiringInformation In _routeLength_Single.Values
                If chkValue <= wgi.Capacity Then
                    GetMaxRouteLength = wgi.Value(columnNo)
                    Exit For
                End If
            Next
        End If
        ' The table length is multiplied by 4 before it is returned, so a table value of 25 comes
        ' back as 100; a miss still returns 0.
        GetMaxRouteLength = GetMaxRouteLength * 4 ''4倍して返す。
    End Function

    ''' <summary>
    ''' SortedLists keyed by row Key give the lookups their ascending walk order.
    ''' </summary>
    Private _earthGauges As New SortedList(Of Integer, FixedWiringInformation)
    Private _wireGauges_Single As New SortedList(Of Integer, FixedWiringInformation)
    Private _wireGauges_Stranded As New SortedList(Of Integer, FixedWiringInformation)

    Private _routeLength_Single As New SortedList(Of Integer, FixedWiringInformation)
    Private _routeLength_Stranded As New SortedList(Of Integer, FixedWiringInformation)

    '' 単線/ヨリ線を問わず使われる情報.
    Private _wireGaugeSearchItem As FixedWiringInformation = Nothing '' 電源線心線数 Order = 1
    Private _routeLengthSingleItem As FixedWiringInformation = Nothing '' 単線こう長　Order=1
    Private _routeLengthStrandItem As FixedWiringInformation = Nothing '' より線こう長　Order=1

    ''' <summary>
    ''' Solid rows with Order 2 or 3 and stranded rows with Order above 1, merged in key order, so
    ''' the key sequence decides whether a solid or a stranded row matches first.
    ''' </summary>
    Private _wireGauges As New SortedDictionary(Of Integer, FixedWiringInformation)
End Class
