' Loads a fixed lookup table of indoor-unit group rules from an XML DataSet and uses it to choose
' a SEER indoor group for a tubing system. The collection constructor reads each table row in
' ascending Key order into one item. For each row the item keeps a system division key, a
' mixed-outdoor pattern flag and twenty lists of indoor division keys. GetDataBySystemDivision
' returns the item for a system division. That item's GetSEERGroup then totals the cooling
' capacity of the system's indoor units per division and group. It picks a group by a majority
' share, by a single group, or by the mixing rules, and it also returns the division with the
' largest share in that group.
#Region "FixedSEER_IndoorGroup"
<Serializable()>
Public Class FixedSEER_IndoorGroup
    Inherits DataFixedKeyObjectItemBase(Of FixedSEER_IndoorGroups, Integer, FixedSEER_IndoorGroup)

    ''' <summary>
    ''' Matched by FixedSEER_IndoorGroups.GetDataBySystemDivision; 0 is the default passed to the
    ''' reader when the row gives no value.
    ''' </summary>
    Protected _systemDivisionKey As Integer = 0
    ''' <summary>
    ''' Only the value 1 turns on the mixing rules in GetSEERGroup; with any other value, a system
    ''' spanning several groups and lacking a majority division resolves to None.
    ''' </summary>
    Protected _mixedOutPattern As Integer = 0

    ''' <summary>
    ''' List N holds the division keys read from column IndoorDivisionGroupN (no zero padding in the
    ''' column name). ContaintsGroup scans the lists from 01 to 20, so their numbering sets
    ''' priority.
    ''' </summary>
    Protected _indoorDivisionGroup01 As New List(Of Integer)
    Protected _indoorDivisionGroup02 As New List(Of Integer)
    Protected _indoorDivisionGroup03 As New List(Of Integer)
    Protected _indoorDivisionGroup04 As New List(Of Integer)
    Protected _indoorDivisionGroup05 As New List(Of Integer)
    Protected _indoorDivisionGroup06 As New List(Of Integer)
    Protected _indoorDivisionGroup07 As New List(Of Integer)
    Protected _indoorDivisionGroup08 As New List(Of Integer)
    Protected _indoorDivisionGroup09 As New List(Of Integer)
    Protected _indoorDivisionGroup10 As New List(Of Integer)
    Protected _indoorDivisionGroup11 As New List(Of Integer)
    Protected _indoorDivisionGroup12 As New List(Of Integer)
    Protected _indoorDivisionGroup13 As New List(Of Integer)
    Protected _indoorDivisionGroup14 As New List(Of Integer)
    Protected _indoorDivisionGroup15 As New List(Of Integer)
    Protected _indoorDivisionGroup16 As New List(Of Integer)
    Protected _indoorDivisionGroup17 As New List(Of Integer)
    Protected _indoorDivisionGroup18 As New List(Of Integer)
    Protected _indoorDivisionGroup19 As New List(Of Integer)
    Protected _indoorDivisionGroup20 As New List(Of Integer)

    Public ReadOnly Property SystemDivisionKey As Integer
        Get
            Return Me._systemDivisionKey
        End Get
    End Property
    Public ReadOnly Property MixedOutPattern As Integer
        Get
            Return Me._mixedOutPattern
        End Get
    End Property

    ''' <summary>
    ''' Each group property returns the field list itself, so anything a caller adds to or removes
    ''' from it changes what ContaintsGroup and GetSEERGroup see.
    ''' </summary>
    Public ReadOnly Property IndoorDivisionGroup01 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup01
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup02 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup02
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup03 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup03
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup04 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup04
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup05 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup05
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup06 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup06
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup07 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup07
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup08 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup08
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup09 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup09
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup10 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup10
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup11 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup11
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup12 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup12
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup13 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup13
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup14 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup14
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup15 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup15
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup16 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup16
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup17 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup17
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup18 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup18
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup19 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup19
        End Get
    End Property
    Public ReadOnly Property IndoorDivisionGroup20 As List(Of Integer)
        Get
            Return Me._indoorDivisionGroup20
        End Get
    End Property

    ''' <summary>
    ''' The owner collection and the row key are passed straight to the base item; all other state
    ''' comes from ReadFieldXML.
    ''' </summary>
    Public Sub New(ownerCollection As FixedSEER_IndoorGroups, key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub
    ''' <summary>
    ''' Fills the fields from one row of the SEER_IndoorunitGroup table. The group lists are only
    ''' appended to and never cleared, so this is meant to run once per item, right after creation
    ''' in the collection constructor.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)

        Me._systemDivisionKey = FixedDatas.ReadFixedDataInteger(dt, dr, "SystemDivisionKey", 0)
        Me._mixedOutPattern = FixedDatas.ReadFixedDataInteger(dt, dr, "MixedOutPattern", 0)

        ' Each group column is a comma-separated list of division keys; an empty value leaves that
        ' group's list empty.
        Dim val As String = ""
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup1", "")
        If val <> "" Then


            ' Tokens that Integer.TryParse rejects are skipped, not turned into 0. For example "3,
            ' 5,,x,7" gives [3, 5, 7]: the leading space is allowed, while the empty token and "x"
            ' fail.
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup01.Add(output)
                End If
            Next

        End If

        ' Groups 2 to 20 repeat the group 1 parsing, each column feeding the list with the same
        ' number.
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup2", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup02.Add(output)
                End If
            Next
        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup3", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup03.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup4", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup04.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup5", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup05.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup6", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup06.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup7", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup07.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup8", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup08.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup9", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup09.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup10", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup10.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup11", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup11.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup12", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup12.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup13", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup13.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup14", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup14.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup15", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup15.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup16", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup16.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup17", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup17.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup18", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup18.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup19", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup19.Add(output)
                End If
            Next

        End If
        val = FixedDatas.ReadFixedDataString(dt, dr, "IndoorDivisionGroup20", "")
        If val <> "" Then
            For Each v In val.Split(","c)
                Dim output As Integer = 0
                If Integer.TryParse(v, output) Then
                    Me._indoorDivisionGroup20.Add(output)
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Returns the group of the first list, from 01 upward, that contains the key. A key listed in
    ''' several groups therefore always maps to the lowest-numbered one, and a key in no list gives
    ''' None.
    ''' </summary>
    Public Function ContaintsGroup(IndoorDivisionKey As Integer) As SEERIndoorGroups
        If Me._indoorDivisionGroup01.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group01
        If Me._indoorDivisionGroup02.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group02
        If Me._indoorDivisionGroup03.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group03
        If Me._indoorDivisionGroup04.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group04
        If Me._indoorDivisionGroup05.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group05
        If Me._indoorDivisionGroup06.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group06
        If Me._indoorDivisionGroup07.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group07
        If Me._indoorDivisionGroup08.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group08
        If Me._indoorDivisionGroup09.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group09
        If Me._indoorDivisionGroup10.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group10
        If Me._indoorDivisionGroup11.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group11
        If Me._indoorDivisionGroup12.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group12
        If Me._indoorDivisionGroup13.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group13
        If Me._indoorDivisionGroup14.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group14
        If Me._indoorDivisionGroup15.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group15
        If Me._indoorDivisionGroup16.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group16
        If Me._indoorDivisionGroup17.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group17
        If Me._indoorDivisionGroup18.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group18
        If Me._indoorDivisionGroup19.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group19
        If Me._indoorDivisionGroup20.Contains(IndoorDivisionKey) Then Return SEERIndoorGroups.Group20

        Return SEERIndoorGroups.None
    End Function

    ''' <summary>
    ''' Chooses one SEER group for all indoor units of the system and returns, through majIuDivison,
    ''' the division that decides it. Both results start as None and Nothing and keep those values
    ''' when no group can be settled.
    ''' </summary>
    Public Function GetSEERGroup(ts As TubingSystem, ByRef majIuDivison As FixedIndoorUnitDivision) As SEERIndoorGroups
        Dim rtnGroup As SEERIndoorGroups = SEERIndoorGroups.None
        Dim rtnDivison As FixedIndoorUnitDivision = Nothing

        ' containGroups holds each distinct group seen once. containDivCap sums cooling capacity
        ' per division object, so its keys follow that type's equality.
        Dim containGroups As List(Of SEERIndoorGroups) = New List(Of SEERIndoorGroups)
        '室内機区分毎CoolCapa加算値
        Dim containDivCap As New Dictionary(Of FixedIndoorUnitDivision, Decimal)

        '合計値を求める
        Dim totalCoolCapa As Decimal = 0
        ' A single unknown unit voids the whole system. The loop stops at the first unit with no
        ' division, or with a division in no group, and discards what was gathered so far.
        For Each indoorUnit As IndoorUnit In ts.IndoorUnits

            ' 区分情報なし or 区分不一致の場合、再計算
            If indoorUnit.MasterDivision Is Nothing Then
                ' With both collections empty, the guard below fails, so the method returns None
                ' and sets majIuDivison to Nothing, even though totalCoolCapa may already be
                ' non-zero.
                containGroups.Clear()
                containDivCap.Clear()
                Exit For
            Else
                Dim containGroup As SEERIndoorGroups = Me.ContaintsGroup(indoorUnit.MasterDivision.Key)

                If containGroup = SEERIndoorGroups.None Then
                    containGroups.Clear()
                    containDivCap.Clear()
                    Exit For
                End If

                ' Units with no master record are passed over silently. They add no capacity and
                ' do not add their group, but they also do not void the system.
                If indoorUnit.Master(False) IsNot Nothing Then
                    totalCoolCapa += indoorUnit.Master(False).CoolCapacity

                    If Not containGroups.Contains(containGroup) Then containGroups.Add(containGroup)

                    If Not containDivCap.ContainsKey(indoorUnit.MasterDivision) Then containDivCap.Add(indoorUnit.MasterDivision, 0)

                    ' Per-division totals let a division be compared with the whole system. For
                    ' example, units of division A at 60 and 20 and of division B at 20 give A =
                    ' 80 and B = 20 out of 100.
                    containDivCap(indoorUnit.MasterDivision) += indoorUnit.Master(False).CoolCapacity

                End If


            End If

        Next

        ' A zero total would make the shares divide by zero, so a system whose masters all report
        ' zero capacity resolves to None.
        If containDivCap.Any AndAlso totalCoolCapa <> 0 Then
            '外気処理ユニット比
            For Each divCap As KeyValuePair(Of FixedIndoorUnitDivision, Decimal) In containDivCap
                ' A division with strictly more than half of the total wins outright, along with
                ' its group. In the example, A at 80/100 = 0.8 wins, while an even 50/50 split has
                ' no winner and falls to the rules below.
                If Convert.ToDouble(divCap.Value / totalCoolCapa) > 0.5 Then
                    rtnDivison = divCap.Key
                    rtnGroup = Me.ContaintsGroup(rtnDivison.Key)
                    Exit For
                End If
            Next

            If rtnDivison Is Nothing AndAlso containGroups.Any Then
                ' Sorting orders the groups by their enum values, so First() below is the
                ' lowest-ranked group present.
                containGroups.Sort()
                ' A single group needs no mixing, whatever the shares of its divisions.
                If containGroups.Count = 1 Then
                    rtnGroup = containGroups.First()
                ElseIf Me.MixedOutPattern = 1 Then

                    Dim isMatch As Boolean = True
                    ' Any group from Group06 through Group20 in a mixed system blocks mixing, and
                    ' the result stays None.
                    For value As Integer = SEERIndoorGroups.Group06 To SEERIndoorGroups.Group20

                        If containGroups.Contains(CType(value, SEERIndoorGroups)) Then
                            rtnGroup = SEERIndoorGroups.None
                            isMatch = False
                            Exit For
                        End If

                    Next

                    If isMatch Then
                        ' Group04 takes precedence over every other group below Group06 it is
                        ' mixed with.
                        If containGroups.Contains(SEERIndoorGroups.Group04) Then
                            rtnGroup = SEERIndoorGroups.Group04
                        Else

                            ' By this point every group present sorts below Group06 and none is
                            ' Group04. A single group was already resolved above.
                            If containGroups.Count = 2 Then

                                ' Pairs resolve to the higher of the two ranked groups among
                                ' Group01 to Group03. For example, {Group01, Group03} gives
                                ' Group03, while {Group01, Group05} keeps Group01 and {Group02,
                                ' Group05} keeps Group02. A lowest group outside these cases
                                ' leaves None.
                                Select Case containGroups.First()
                                    'H列「MIXED OUTDOOR PATTERN」欄が1の場合、マスター器種が以下の組み合わせの時、 両方の器種を混合対象とする （G列「適用対象Gr」と対象器種）
                                    Case SEERIndoorGroups.Group01
                                        rtnGroup = SEERIndoorGroups.Group01
                                        If containGroups.Contains(SEERIndoorGroups.Group02) Then
                                            rtnGroup = SEERIndoorGroups.Group02
                                        ElseIf containGroups.Contains(SEERIndoorGroups.Group03) Then
                                            rtnGroup = SEERIndoorGroups.Group03
                                        End If
                                    Case SEERIndoorGroups.Group02
                                        rtnGroup = SEERIndoorGroups.Group02
                                        If containGroups.Contains(SEERIndoorGroups.Group03) Then
                                            rtnGroup = SEERIndoorGroups.Group03
                                        End If
                                    Case SEERIndoorGroups.Group03
                                        rtnGroup = SEERIndoorGroups.Group03
                                End Select
                            ElseIf containGroups.Count = 3 Then


                                ' For three groups, Group03 wins if present; otherwise the result
                                ' is Group02. For example, {Group01, Group02, Group05} gives
                                ' Group02.
                                If containGroups.Contains(SEERIndoorGroups.Group03) Then
                                    rtnGroup = SEERIndoorGroups.Group03
                                Else
                                    rtnGroup = SEERIndoorGroups.Group02
                                End If

                            ElseIf containGroups.Count = 4 Then
                                ' Four groups always give Group03; five or more fall through with
                                ' None.
                                rtnGroup = SEERIndoorGroups.Group03
                            End If
                        End If

                    End If
                End If
            End If

            '共通円で表示する明細でCOOL合計容量が最も大きい明細の区分の室内機がマスター室内機に選ばれます。
            Dim maxContainPer As Double = 0
            ' Picks the division with the largest share among those in the chosen group. It also
            ' recomputes a majority division found above, which still wins because no other
            ' division can exceed half. When the group is None no division matches, because every
            ' stored division maps to a real group, so majIuDivison stays Nothing.
            For Each divCap As KeyValuePair(Of FixedIndoorUnitDivision, Decimal) In containDivCap
                If Me.ContaintsGroup(divCap.Key.Key) <> rtnGroup Then Continue For

                Dim per As Double = Convert.ToDouble(divCap.Value / totalCoolCapa)
                ' Strictly smaller shares are skipped, so only shares equal to or above the best
                ' so far reach the replacement test.
                If maxContainPer > per Then Continue For

                ' A later division replaces the current one if its share is larger, or on an equal
                ' share if its Order is lower. For
                ' example, two Group03 divisions at 30% each resolve to the one with the lower
                ' Order, whatever the loop order.
                If rtnDivison Is Nothing OrElse per > maxContainPer OrElse divCap.Key.Order < rtnDivison.Order Then
                    rtnDivison = divCap.Key
                End If
                ' This is updated even when the division was not replaced, which is harmless,
                ' because reaching this line means per is at least the old maximum.
                maxContainPer = per
            Next

        End If

        ' The ByRef output is always written, so a caller's earlier value is overwritten even when
        ' the result is None.
        majIuDivison = rtnDivison

        Return rtnGroup
    End Function

End Class
#End Region

#Region "FixedSEER_IndoorGroups"
''' <summary>
''' Keyed collection of the rule rows, built once from the supplied DataSets. It stays empty when
''' the DataSet or table is absent.
''' </summary>
Public Class FixedSEER_IndoorGroups
    Inherits DataFixedKeyCollectionBase(Of FixedSEER_IndoorGroups, Integer, FixedSEER_IndoorGroup)

    ''' <summary>
    ''' The DataSet name is compared without regard to case, while the table name is passed to
    ''' Tables.Contains as written.
    ''' </summary>
    Private Const _xmlDataSetName As String = "08_SeerScopData"
    Private Const _xmlTableName As String = "SEER_IndoorunitGroup"

    ''' <summary>
    ''' Distinct SystemDivisionKey values, in the order first met while rows are read in ascending
    ''' Key order.
    ''' </summary>
    Private systemDivisonKeys As New List(Of Integer)
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        MyBase.New()


        ' Only the first DataSet whose name matches is used; any later one with the same name is
        ' ignored.
        Dim xmlSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper())

        If Not xmlSet Is Nothing Then
            If xmlSet.Tables.Contains(_xmlTableName) Then
                Dim dt As DataTable = xmlSet.Tables(_xmlTableName)
                ' An empty filter selects every row, and the sort makes items get added, and keys
                ' recorded, in ascending Key order.
                For Each dr As DataRow In dt.Select("", "Key ASC")
                    ' The Key column is converted with CInt, so a row with a missing or
                    ' non-numeric Key raises an error here and stops the load.
                    Dim pt = Me.Add(CInt(dr("Key")))
                    pt.ReadFieldXML(dt, dr)

                    If Not systemDivisonKeys.Contains(pt.SystemDivisionKey) Then
                        systemDivisonKeys.Add(pt.SystemDivisionKey)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds each item for the base collection with this collection as owner and the given key;
    ''' the item stays empty until ReadFieldXML fills it.
    ''' </summary>
    Protected Overrides Function CreateItem(key As Integer) As Object
        Return New FixedSEER_IndoorGroup(Me, key)
    End Function

    ''' <summary>
    ''' Several rows may share a system division key; only the first in this collection's
    ''' enumeration order is returned, and Nothing if none matches.
    ''' </summary>
    Public Function GetDataBySystemDivision(key As Integer) As FixedSEER_IndoorGroup

        Dim items As IEnumerable(Of FixedSEER_IndoorGroup) = Me.Where(Function(item) item.SystemDivisionKey = key)

        If items.Any Then
            Return items.First
        End If
        Return Nothing
    End Function
End Class
#End Region
