''' <summary>
''' Loads performance rows, keyed by integer, from the PerformanceData table and turns them into TC
''' and PI values for a requested mode, Teva, outdoor DB and load percent. GetPerformanceDataValue
''' first expands an outdoor unit, or the member units of a set, into outdoor keys. For each key it
''' interpolates rows linearly on Teva and sums units that share a DB. It then interpolates those
''' sums on DB, and finally interpolates between 10 percent capacity bands. The nested
''' PeformanceDBData holds one point's nine-slot TC and PI arrays and does the copying, summing and
''' interpolation. IsExistData and IsExistsOutdoorData only test whether matching rows exist.
''' </summary>
Public Class FixedPerformanceDatas
    Inherits DataFixedKeyCollectionBase(Of FixedPerformanceDatas, Integer, FixedPerformanceData)

    Private Const CapacityPercentageMax As Integer = 100
    Private Const CapacityPercentageMin As Integer = 30
    Private Const CapacityPercentageArea As Integer = 10

#Region " constructor "
    ''' <summary>
    ''' Matched against DataSetName ignoring case, because both sides are upper-cased in the lookup
    ''' below.
    ''' </summary>
    Private Const _xmlDataSetName As String = "08_SeerScopData"
    Private Const _xmlTableName As String = "PerformanceData"

    Private systemDivisonKeys As List(Of Integer) = New List(Of Integer)

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' Find returns the first matching DataSet. When none matches, or it lacks the table, the
        ' collection stays empty: every value query then returns Nothing and every existence query
        ' returns False.
        Dim xmlDataSet As DataSet = xmlDataSets.Find(Function(x) (x.DataSetName.ToUpper = _xmlDataSetName.ToUpper))

        If (xmlDataSet IsNot Nothing) Then
            If (xmlDataSet.Tables.Contains(_xmlTableName)) Then
                Dim xmlTable As DataTable = xmlDataSet.Tables.Item(_xmlTableName)
                ' These expression columns let the three keys sort as integers rather than as
                ' text, so 2 sorts before 10. The columns are added to the caller's table, so that
                ' table must not already contain them; building a second instance from the same
                ' DataSet throws a DuplicateNameException.
                xmlTable.Columns.Add("IOutdoorKey", GetType(Integer), "Convert(OutdoorKey, 'System.Int32')")
                xmlTable.Columns.Add("ICool_Heat", GetType(Integer), "Convert(Cool_Heat, 'System.Int32')")
                xmlTable.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")
                ' An empty filter selects every row, so rows are added ordered by OutdoorKey, then
                ' Cool_Heat, then Order.
                For Each xmlRow In xmlTable.Select("", "IOutdoorKey ASC,ICool_Heat ASC,IOrder ASC")
                    ' The row's Key column becomes the collection key, and the item returned by
                    ' Add then reads its own fields from the row.
                    Add(CType(xmlRow.Item("Key"), Integer)).ReadFieldXML(xmlTable, xmlRow)
                Next
            End If
        End If
    End Sub
#End Region 'constructor

    ''' <summary>
    ''' Supplies the item type for this keyed collection. Each item is given its owning collection
    ''' and its key.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedPerformanceData(Me, key)
    End Function

    ''' <summary>
    ''' Resolves fouKey through FixedDatas.OutdoorUnits and then delegates to the list overload.
    ''' When the unit is unknown, it returns Nothing without searching any rows.
    ''' </summary>
    Public Function GetPerformanceDataValue(ByVal coolHeat As Integer, ByVal fouKey As Integer, ByVal teva As Decimal, ByVal odb As Decimal, ByVal percent As Decimal) As Decimal()
        Dim foukeys As List(Of Integer) = New List(Of Integer)
        Dim ou As FixedOutdoorUnit = Nothing

        If (FixedDatas.OutdoorUnits.Contains(fouKey)) Then
            ou = FixedDatas.OutdoorUnits(fouKey)
            ' For a set, SetUnitKey1 and SetUnitKey2 are always taken and keys 3 to 5 follow
            ' UnitCount, so UnitCount 4 yields keys 1 to 4. Keys are not deduplicated here, unlike
            ' IsExistData, so a key listed twice has its rows summed twice.
            If ou.SetFlag Then
                foukeys.Add(ou.SetUnitKey1)
                foukeys.Add(ou.SetUnitKey2)
                If ou.UnitCount >= 3 Then
                    foukeys.Add(ou.SetUnitKey3)
                    If ou.UnitCount >= 4 Then
                        foukeys.Add(ou.SetUnitKey4)
                        If ou.UnitCount >= 5 Then
                            foukeys.Add(ou.SetUnitKey5)
                        End If
                    End If
                End If
            Else
                ' A unit that is not a set is looked up by its own key only.
                foukeys.Add(fouKey)
            End If
            Return GetPerformanceDataValue(coolHeat, foukeys, teva, odb, percent)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a three-element array, where element 0 is TC and element 1 is PI at the requested
    ''' percent, and element 2 stays zero. It returns Nothing when no key brackets teva, or when odb
    ''' lies outside the summed DB range. The databases dictionary collects one point per DB across
    ''' all keys. teva is rounded to a whole number away from zero before matching (6.5 becomes 7,
    ''' -6.5 becomes -7), while odb is used unrounded.
    ''' </summary>
    Public Function GetPerformanceDataValue(ByVal coolHeat As Integer, ByVal fouKeys As List(Of Integer), ByVal teva As Decimal, ByVal odb As Decimal, ByVal percent As Decimal) As Decimal()

        Dim index As Integer

        '=================================================================
        Dim databases As Dictionary(Of Decimal, PeformanceDBData) = New Dictionary(Of Decimal, PeformanceDBData)
        '=================================================================

        teva = Math.Round(teva, 0, MidpointRounding.AwayFromZero)

        ' Each key is handled on its own. A key with no rows, no rows for coolHeat, or a Teva
        ' range that excludes teva adds nothing to the dictionary, while the other keys still
        ' contribute.
        For Each fk As Integer In fouKeys
            '----------------------------------------------------------
            ' 全件検索 - 外気熱交換器Key一致
            '----------------------------------------------------------
            Dim vals As IEnumerable(Of FixedPerformanceData) = Me.Where(Function(itm) itm.OutdoorKey = fk)

            '----------------------------------------------------------
            ' 有効な選択データがない場合ラインを飛ばす
            '----------------------------------------------------------
            If vals.Count <= 0 Then
                Continue For
            End If

            '----------------------------------------------------------
            ' 運転モードに該当する有効Tevaの選択
            ' - Cool_Heatで検索する
            ' - 有効Teva 存在判定
            '----------------------------------------------------------
            Dim tevas As List(Of Decimal) = New List(Of Decimal)
            ' Only rows of the requested mode supply Teva values, so rows of the other mode never
            ' define the bracket.
            For Each perData As FixedPerformanceData In vals
                If perData.Cool_Heat <> coolHeat Then
                    Continue For
                End If
                If tevas.Contains(perData.Teva) = False Then
                    tevas.Add(perData.Teva)
                End If
            Next

            If tevas.Count > 0 Then
                '----------------------------------------------------------
                ' 特性値に基づく処理を行う
                '----------------------------------------------------------
                'Teva characteristic value
                tevas.Sort()
                ' There is no extrapolation: with table Teva values 0 to 10, a teva of 12 skips
                ' this key entirely.
                If (teva >= tevas.First) AndAlso (teva <= tevas.Last) Then

                    Dim data As PeformanceDBData

                    ' With an exact Teva match, each matching row becomes a point, and rows from
                    ' different keys that share a DB are merged into a single point.
                    If tevas.Contains(teva) Then
                        '================================================================================
                        '○
                        ' - 選択されたTevaの値に対し特性値が確実に存在する場合
                        ' 
                        For Each perData As FixedPerformanceData In vals.Where(Function(itm) itm.Teva = teva AndAlso itm.Cool_Heat = coolHeat)
                            '============================================================================
                            data = New PeformanceDBData(perData)
                            '============================================================================
                            ' 同じDBのデータが存在する場合
                            ' - データに加算する
                            '============================================================================
                            If databases.ContainsKey(data.DB) = True Then
                                ' AddData sums only the TC and PI arrays, so the merged point
                                ' keeps the DB, WB, Teva and Key of whichever point arrived first.
                                ' For example, two units each with TC_100 of 12 at the same DB
                                ' give 24.
                                databases(data.DB).AddData(data)
                            Else
                                databases.Add(data.DB, data)
                            End If
                            '============================================================================
                        Next
                        '================================================================================

                    Else
                        '================================================================================
                        '○
                        ' - 選択されたTevaの値に対し特性値が確実に存在しない場合
                        ' - 特性値を補間処理により割り出す
                        Dim retUpTeva As Decimal = 0
                        Dim retDownTeva As Decimal = 0
                        ' This finds the first Teva above teva, starting at index 1 so that i - 1
                        ' is valid. With Teva values 0, 5 and 10 and teva 7, it picks upper 10 and
                        ' lower 5. Because teva lies inside the range and is not listed, a bracket
                        ' is always found.
                        For i As Integer = 1 To tevas.Count - 1
                            If tevas(i) > teva Then
                                retUpTeva = tevas(i)
                                retDownTeva = tevas(i - 1)
                                Exit For
                            End If
                        Next
                        Dim valsUp As IEnumerable(Of FixedPerformanceData) = vals.Where(Function(itm) itm.Teva = retUpTeva AndAlso itm.Cool_Heat = coolHeat)
                        Dim valsDown As IEnumerable(Of FixedPerformanceData) = vals.Where(Function(itm) itm.Teva = retDownTeva AndAlso itm.Cool_Heat = coolHeat)
                        ' The upper-Teva rows drive the pairing, so a DB present only at the lower
                        ' Teva is dropped. When an upper row has no lower row with the same DB,
                        ' Nothing is passed and the constructor copies the upper row unchanged,
                        ' including its Teva.
                        For Each perData As FixedPerformanceData In valsUp
                            Dim valsDB As IEnumerable(Of FixedPerformanceData) = valsDown.Where(Function(itm) itm.DB = perData.DB)
                            '============================================================================
                            data = New PeformanceDBData(perData, If(valsDB.Count <= 0, Nothing, valsDB.First), teva)
                            '============================================================================
                            ' 同じDBのデータが存在する場合
                            ' - データに加算する
                            '============================================================================
                            If databases.ContainsKey(data.DB) = True Then
                                databases(data.DB).AddData(data)
                            Else
                                databases.Add(data.DB, data)
                            End If
                            '============================================================================
                        Next
                    End If
                End If
            End If
        Next

        ' If no key contributed a point, the method returns Nothing.
        If databases.Count > 0 Then
            '-----------------------------------------------------------------
            ' 外気DBを昇順にsortする
            ' - 範囲外の場合処理を中断する
            '-----------------------------------------------------------------
            Dim dbs As List(Of Decimal) = New List(Of Decimal)
            ' Collects the DB values of the summed points and sorts them so they can be bracketed
            ' in ascending order.
            For Each db As Decimal In databases.Keys
                If dbs.Contains(db) = False Then
                    dbs.Add(db)
                End If
            Next
            dbs.Sort()
            ' odb outside the summed DB range returns Nothing; there is no extrapolation.
            If (odb >= dbs.First) AndAlso (odb <= dbs.Last) Then
                '-------------------------------------------------------------
                '
                ' "外気DBにて検索
                Dim data As PeformanceDBData
                If dbs.Contains(odb) Then
                    ' Copies the summed point element by element, so the dictionary entry and the
                    ' working point do not share arrays.
                    data = New PeformanceDBData(databases(odb))
                Else
                    '----------------------------------------------------------
                    ' 補間処理を行う
                    '----------------------------------------------------------
                    Dim upDB As Decimal = 0
                    Dim downDB As Decimal = 0
                    ' Same bracketing as for Teva. With DB values 25, 35 and 43 and odb 30, it
                    ' picks upper 35 and lower 25.
                    For i As Integer = 1 To dbs.Count - 1
                        If dbs(i) > odb Then
                            upDB = dbs(i)
                            downDB = dbs(i - 1)
                            Exit For
                        End If
                    Next
                    ' Interpolates every TC and PI band between the two summed points. With odb 30
                    ' between 25 and 35, the rate is 0.5.
                    data = New PeformanceDBData(databases.Values.Where(Function(itm) itm.DB = upDB).First,
                                                databases.Values.Where(Function(itm) itm.DB = downDB).First,
                                                odb)
                End If

                '-------------------------------------------------------------
                ' 能力Percentの該当indexを求める
                '-------------------------------------------------------------
                If percent > 100 Then
                    ' The percent is clamped to 30 through 100, the span covered by bands 0 to 7.
                    percent = 100
                ElseIf percent < 30 Then
                    percent = 30
                End If

                ' After the loop, index is the band at or just above percent, cap100 is that
                ' band's percent and nextCap100 is the band below.
                index = 0

                Dim cap100 As Decimal = 100
                Dim nextCap100 As Decimal = 100
'-----------------------------------------------------------------'

                For i As Integer = 0 To 8

                    ' Trace for 85: at i 0 the next band is 90, and 85 is not above it, so cap100
                    ' becomes 90. At i 1 the next band is 80, and 85 is above it, so index is 1
                    ' with bounds 90 and 80. A percent of 100 gives index 0, and 30 gives index 7
                    ' with bounds 30 and 20.
                    nextCap100 -= 10

                    If percent > nextCap100 Then
                        index = i
                        Exit For
                    End If

                    cap100 = nextCap100
                Next

'-----------------------------------------------------------------'

                '----------------------------------------------------------
                ' 値補正計算を行う
                '----------------------------------------------------------
                Dim percent100Rate As Decimal = (percent - cap100) / (nextCap100 - cap100)

                ' percent100Rate measures how far percent has moved from cap100 toward nextCap100,
                ' and lies from 0 up to but not including 1. For 85 it is (85 - 90) / (80 - 90) =
                ' 0.5.
                Dim result(2) As Decimal
                result(0) = data.TC(index)
                result(1) = data.PI(index)

                ' The rate is zero whenever percent falls exactly on a band, including 30, so
                ' index + 1 is read only inside a band and never goes past slot 7. With TC(1) 18,
                ' TC(2) 16 and rate 0.5, the result is 17.
                If (percent100Rate > 0) Then
                    result(0) += (data.TC(index + 1) - data.TC(index)) * percent100Rate
                    result(1) += (data.PI(index + 1) - data.PI(index)) * percent100Rate
                End If

                Return result
                '-------------------------------------------------------------

            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Tests whether any row exists for the unit, or for the set's member keys. A negative coolHeat
    ''' or teva acts as a wildcard. teva is compared exactly, without the rounding that
    ''' GetPerformanceDataValue applies.
    ''' </summary>
    Public Function IsExistData(ByVal fouKey As Integer, Optional ByVal coolHeat As Decimal = -1, Optional ByVal teva As Decimal = -1) As Boolean
        Dim fouKeys As List(Of Integer) = New List(Of Integer)
        Dim ou As FixedOutdoorUnit = Nothing

        ' An unknown fouKey leaves the key list empty, so the scan finds nothing and the result is
        ' False.
        If (FixedDatas.OutdoorUnits.Contains(fouKey)) Then
            ou = FixedDatas.OutdoorUnits(fouKey)
            If (ou.SetFlag = True) Then
                fouKeys.Add(ou.SetUnitKey1)
                ' Here duplicate member keys are skipped, although that does not change the
                ' result, because any single match is enough.
                If (fouKeys.Contains(ou.SetUnitKey2) = False) Then fouKeys.Add(ou.SetUnitKey2)
                If (ou.UnitCount >= 3) Then
                    If (fouKeys.Contains(ou.SetUnitKey3) = False) Then fouKeys.Add(ou.SetUnitKey3)
                    If (ou.UnitCount >= 4) Then
                        If (fouKeys.Contains(ou.SetUnitKey4) = False) Then fouKeys.Add(ou.SetUnitKey4)
                        If (ou.UnitCount >= 5) Then
                            If (fouKeys.Contains(ou.SetUnitKey5) = False) Then fouKeys.Add(ou.SetUnitKey5)
                        End If
                    End If
                End If
            Else
                fouKeys.Add(fouKey)
            End If
        End If

        ' A linear scan over all rows that stops at the first match.
        For Each perData In Me
            If (fouKeys.Contains(perData.OutdoorKey) = True) Then

                If (coolHeat < 0 OrElse perData.Cool_Heat = coolHeat) Then

                    If (teva < 0 OrElse perData.Teva = teva) Then
                        Return True
                    End If
                End If
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Counts outdoor units whose Master has any data, without checking mode or Teva. With isAll
    ''' every unit must count; otherwise one is enough. For example, three units with two matches
    ''' give False under isAll and True without it.
    ''' </summary>
    Public Function IsExistsOutdoorData(ByVal ts As TubingSystem, Optional ByVal isAll As Boolean = False) As Boolean
        Dim existCount As Integer = 0

        ' A missing system, a missing list or an empty list returns False whatever isAll is.
        If (Not ts Is Nothing AndAlso Not ts.OutdoorUnits Is Nothing AndAlso ts.OutdoorUnits.Count >= 1) Then
            For Each outdoorUnit As OutdoorUnit In ts.OutdoorUnits
                ' A unit without a Master is counted as having no data.
                If (Not outdoorUnit.Master Is Nothing AndAlso IsExistData(outdoorUnit.Master.Key)) Then
                    existCount += 1
                End If
            Next

            If (isAll) Then
                'すべてのユニットにデータが存在するかを判定
                If (existCount < ts.OutdoorUnits.Count) Then Return False
                Return True
            Else
                '一つのユニットでもデータが存在していれば有効として判定
                If (existCount >= 1) Then Return True
            End If
        End If

        Return False
    End Function

#Region "PeformanceDBDataクラス"

    ''' <summary>
    ''' This is the index of each capacity band in OBDALIA and PI, from 100% down in steps of
    ''' 10. Max is the array upper bound, so the arrays have nine slots.
    ''' </summary>
    Public Enum PeformanceTempType
        Percent100 = 0
        Percent090 = 1
        Percent080 = 2
        Percent070 = 3
        Percent060 = 4
        Percent050 = 5
        Percent040 = 6
        Percent030 = 7
        Max = 8
    End Enum

    ''' <summary>
    ''' Represents one point: Teva, DB and WB, with TC and PI arrays indexed by PeformanceTempType.
    ''' A point is copied from a table row, interpolated between two rows or points, or accumulated
    ''' from several units through AddData.
    ''' </summary>
    Public Class PeformanceDBData
        ''' <summary>
        ''' Holds the source row key for a copied point, and 0 when the point was interpolated
        ''' between two inputs.
        ''' </summary>
        Public Key As Integer
        ''' <summary>
        ''' The array has three slots. Slots 0 and 1 receive the upper and lower source keys when a
        ''' point is interpolated and are zero otherwise. Slot 2 is never written by this class.
        ''' </summary>
        Public InterpolationRateKey(2) As Integer
        Public Teva As Decimal
        Public DB As Decimal
        Public WB As Decimal
        ''' <summary>
        ''' Both arrays have nine slots because Max is 8, but slot 8 is never written by this class
        ''' and stays zero.
        ''' </summary>
        Public TC(PeformanceTempType.Max) As Decimal
        Public PI(PeformanceTempType.Max) As Decimal

        Public Sub New()
            ClearData()
        End Sub

        Public Sub New(ByVal data As FixedPerformanceData)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Interpolates on Teva between two table rows. If only one row is given, it is copied as
        ''' is; if neither is given, every field stays zero.
        ''' </summary>
        Public Sub New(ByVal dataUp As FixedPerformanceData, ByVal dataDown As FixedPerformanceData, ByVal teva As Decimal)
            If (dataDown Is Nothing OrElse dataUp Is Nothing) Then
                If Not dataDown Is Nothing Then
                    SetData(dataDown)
                    Exit Sub
                End If
                If Not dataUp Is Nothing Then
                    SetData(dataUp)
                    Exit Sub
                End If
                Exit Sub
            End If

            '内分比
            Dim interpolationRate As Decimal = GetInterpolationRate(dataUp.Teva, dataDown.Teva, teva)

            ' Both rows are present from here on, so the final branch applies: Key becomes 0 and
            ' both source keys are recorded. The rate was computed from Teva, so upper 10, lower 5
            ' and teva 7 give 0.4.
            If (dataDown Is Nothing AndAlso Not dataUp Is Nothing) Then
                Key = dataUp.Key
                InterpolationRateKey(0) = 0
                InterpolationRateKey(1) = 0
            ElseIf Not dataDown Is Nothing AndAlso dataUp Is Nothing Then
                Key = dataDown.Key
                InterpolationRateKey(0) = 0
                InterpolationRateKey(1) = 0
            Else
                Key = 0
                InterpolationRateKey(0) = dataUp.Key
                InterpolationRateKey(1) = dataDown.Key
            End If

            Me.Teva = teva
            ' Me.DB is still zero at this point, so the rate argument is zero and the result
            ' equals dataDown.DB. The caller pairs rows by DB, so this is also dataUp.DB.
            Me.DB = GetInterpolationValue(dataUp.Teva, dataDown.DB, Me.DB)
            Me.WB = GetInterpolationValue(dataUp.WB, dataDown.WB, interpolationRate)

            ' Only the 100 percent TC is interpolated, and the lower bands are rescaled from it
            ' through Double. For example, 20 and 15 at rate 0.4 give 17, so the 90 percent band
            ' is 15.3.
            Me.TC(PeformanceTempType.Percent100) = GetInterpolationValue(dataUp.TC_100, dataDown.TC_100, interpolationRate)
            Me.TC(PeformanceTempType.Percent090) = CType(Me.TC(PeformanceTempType.Percent100), Double) * 0.9
            Me.TC(PeformanceTempType.Percent080) = CType(Me.TC(PeformanceTempType.Percent100), Double) * 0.8
            Me.TC(PeformanceTempType.Percent070) = CType(Me.TC(PeformanceTempType.Percent100), Double) * 0.7
            Me.TC(PeformanceTempType.Percent060) = CType(Me.TC(PeformanceTempType.Percent100), Double) * 0.6
            Me.TC(PeformanceTempType.Percent050) = CType(Me.TC(PeformanceTempType.Percent100), Double) * 0.5
            Me.TC(PeformanceTempType.Percent040) = CType(Me.TC(PeformanceTempType.Percent100), Double) * 0.4
            Me.TC(PeformanceTempType.Percent030) = CType(Me.TC(PeformanceTempType.Percent100), Double) * 0.3

            ' PI has its own value for each band, so every band is interpolated separately.
            Me.PI(PeformanceTempType.Percent100) = GetInterpolationValue(dataUp.PI_100, dataDown.PI_100, interpolationRate)
            Me.PI(PeformanceTempType.Percent090) = GetInterpolationValue(dataUp.PI_90, dataDown.PI_90, interpolationRate)
            Me.PI(PeformanceTempType.Percent080) = GetInterpolationValue(dataUp.PI_80, dataDown.PI_80, interpolationRate)
            Me.PI(PeformanceTempType.Percent070) = GetInterpolationValue(dataUp.PI_70, dataDown.PI_70, interpolationRate)
            Me.PI(PeformanceTempType.Percent060) = GetInterpolationValue(dataUp.PI_60, dataDown.PI_60, interpolationRate)
            Me.PI(PeformanceTempType.Percent050) = GetInterpolationValue(dataUp.PI_50, dataDown.PI_50, interpolationRate)
            Me.PI(PeformanceTempType.Percent040) = GetInterpolationValue(dataUp.PI_40, dataDown.PI_40, interpolationRate)
            Me.PI(PeformanceTempType.Percent030) = GetInterpolationValue(dataUp.PI_30, dataDown.PI_30, interpolationRate)

        End Sub

        Public Sub New(ByVal data As PeformanceDBData)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Interpolates on DB between two points that are already summed. A single point is copied
        ''' as is, and a missing pair leaves every field zero. Teva is taken from the upper point.
        ''' </summary>
        Public Sub New(ByVal dataUp As PeformanceDBData, ByVal dataDown As PeformanceDBData, ByVal db As Decimal)
            If (dataDown Is Nothing OrElse dataUp Is Nothing) Then
                If Not dataDown Is Nothing Then
                    SetData(dataDown)
                    Exit Sub
                End If
                If Not dataUp Is Nothing Then
                    SetData(dataUp)
                    Exit Sub
                End If
                Exit Sub
            End If

            '内分比
            Dim interpolationRate As Decimal = GetInterpolationRate(dataUp.DB, dataDown.DB, db)

            'Key setting
            Me.Teva = dataUp.Teva
            ' Both points are present here, so Key becomes 0 and the two source keys are recorded.
            If (dataDown Is Nothing AndAlso Not dataUp Is Nothing) Then
                Key = dataUp.Key
                InterpolationRateKey(0) = 0
                InterpolationRateKey(1) = 0
            ElseIf Not dataDown Is Nothing AndAlso dataUp Is Nothing Then
                Key = dataDown.Key
                InterpolationRateKey(0) = 0
                InterpolationRateKey(1) = 0
            Else
                Key = 0
                InterpolationRateKey(0) = dataUp.Key
                InterpolationRateKey(1) = dataDown.Key
            End If

            'Primary value setting.
            Me.DB = db
            ' WB is interpolated from each point's WB. For summed points, that is the WB of the
            ' first unit merged.
            Me.WB = GetInterpolationValue(dataUp.WB, dataDown.WB, interpolationRate)

            'data setting.
            Me.TC(PeformanceTempType.Percent100) = GetInterpolationValue(dataUp.TC(PeformanceTempType.Percent100), dataDown.TC(PeformanceTempType.Percent100), interpolationRate)
            ' Each TC band is interpolated from its own value. Because the inputs were built by
            ' scaling slot 0 and linear interpolation keeps those ratios, the bands stay
            ' proportional apart from Double rounding.
            Me.TC(PeformanceTempType.Percent090) = GetInterpolationValue(dataUp.TC(PeformanceTempType.Percent090), dataDown.TC(PeformanceTempType.Percent090), interpolationRate)
            Me.TC(PeformanceTempType.Percent080) = GetInterpolationValue(dataUp.TC(PeformanceTempType.Percent080), dataDown.TC(PeformanceTempType.Percent080), interpolationRate)
            Me.TC(PeformanceTempType.Percent070) = GetInterpolationValue(dataUp.TC(PeformanceTempType.Percent070), dataDown.TC(PeformanceTempType.Percent070), interpolationRate)
            Me.TC(PeformanceTempType.Percent060) = GetInterpolationValue(dataUp.TC(PeformanceTempType.Percent060), dataDown.TC(PeformanceTempType.Percent060), interpolationRate)
            Me.TC(PeformanceTempType.Percent050) = GetInterpolationValue(dataUp.TC(PeformanceTempType.Percent050), dataDown.TC(PeformanceTempType.Percent050), interpolationRate)
            Me.TC(PeformanceTempType.Percent040) = GetInterpolationValue(dataUp.TC(PeformanceTempType.Percent040), dataDown.TC(PeformanceTempType.Percent040), interpolationRate)
            Me.TC(PeformanceTempType.Percent030) = GetInterpolationValue(dataUp.TC(PeformanceTempType.Percent030), dataDown.TC(PeformanceTempType.Percent030), interpolationRate)

            Me.PI(PeformanceTempType.Percent100) = GetInterpolationValue(dataUp.PI(PeformanceTempType.Percent100), dataDown.PI(PeformanceTempType.Percent100), interpolationRate)
            Me.PI(PeformanceTempType.Percent090) = GetInterpolationValue(dataUp.PI(PeformanceTempType.Percent090), dataDown.PI(PeformanceTempType.Percent090), interpolationRate)
            Me.PI(PeformanceTempType.Percent080) = GetInterpolationValue(dataUp.PI(PeformanceTempType.Percent080), dataDown.PI(PeformanceTempType.Percent080), interpolationRate)
            Me.PI(PeformanceTempType.Percent070) = GetInterpolationValue(dataUp.PI(PeformanceTempType.Percent070), dataDown.PI(PeformanceTempType.Percent070), interpolationRate)
            Me.PI(PeformanceTempType.Percent060) = GetInterpolationValue(dataUp.PI(PeformanceTempType.Percent060), dataDown.PI(PeformanceTempType.Percent060), interpolationRate)
            Me.PI(PeformanceTempType.Percent050) = GetInterpolationValue(dataUp.PI(PeformanceTempType.Percent050), dataDown.PI(PeformanceTempType.Percent050), interpolationRate)
            Me.PI(PeformanceTempType.Percent040) = GetInterpolationValue(dataUp.PI(PeformanceTempType.Percent040), dataDown.PI(PeformanceTempType.Percent040), interpolationRate)
            Me.PI(PeformanceTempType.Percent030) = GetInterpolationValue(dataUp.PI(PeformanceTempType.Percent030), dataDown.PI(PeformanceTempType.Percent030), interpolationRate)
        End Sub


        ''' <summary>
        ''' The loop covers slots 0 to 7, leaving slot 8 untouched, though it is already zero on a
        ''' new instance.
        ''' </summary>
        Private Sub ClearData()
            Key = 0
            For i As Integer = 0 To 1
                InterpolationRateKey(i) = 0
            Next
            Teva = 0
            DB = 0
            WB = 0
            For i As Integer = 0 To PeformanceTempType.Max - 1
                TC(i) = 0
                PI(i) = 0
            Next
        End Sub

        ''' <summary>
        ''' Copies a table row and clears the interpolation keys. The TC bands are derived by
        ''' scaling TC_100 through Double, so 20 gives 18, 16 and so on down to 6, while PI is taken
        ''' from the row's own band columns.
        ''' </summary>
        Public Sub SetData(ByVal data As FixedPerformanceData)
            Key = data.Key
            For i As Integer = 0 To 1
                InterpolationRateKey(i) = 0
            Next
            Teva = data.Teva
            DB = data.DB
            WB = data.WB
            Me.TC(PeformanceTempType.Percent100) = data.TC_100
            Me.TC(PeformanceTempType.Percent090) = CType(data.TC_100, Double) * 0.9
            Me.TC(PeformanceTempType.Percent080) = CType(data.TC_100, Double) * 0.8
            Me.TC(PeformanceTempType.Percent070) = CType(data.TC_100, Double) * 0.7
            Me.TC(PeformanceTempType.Percent060) = CType(data.TC_100, Double) * 0.6
            Me.TC(PeformanceTempType.Percent050) = CType(data.TC_100, Double) * 0.5
            Me.TC(PeformanceTempType.Percent040) = CType(data.TC_100, Double) * 0.4
            Me.TC(PeformanceTempType.Percent030) = CType(data.TC_100, Double) * 0.3

            Me.PI(PeformanceTempType.Percent100) = data.PI_100
            Me.PI(PeformanceTempType.Percent090) = data.PI_90
            Me.PI(PeformanceTempType.Percent080) = data.PI_80
            Me.PI(PeformanceTempType.Percent070) = data.PI_70
            Me.PI(PeformanceTempType.Percent060) = data.PI_60
            Me.PI(PeformanceTempType.Percent050) = data.PI_50
            Me.PI(PeformanceTempType.Percent040) = data.PI_40
            Me.PI(PeformanceTempType.Percent030) = data.PI_30
        End Sub

        ''' <summary>
        ''' Copies element by element, so this point never shares arrays with the source. Array slot
        ''' 8 and InterpolationRateKey slot 2 are not copied.
        ''' </summary>
        Public Sub SetData(ByVal data As PeformanceDBData)
            Key = data.Key
            For i As Integer = 0 To 1
                InterpolationRateKey(i) = data.InterpolationRateKey(i)
            Next
            Teva = data.Teva
            DB = data.DB
            WB = data.WB
            Me.TC(PeformanceTempType.Percent100) = data.TC(PeformanceTempType.Percent100)
            Me.TC(PeformanceTempType.Percent090) = data.TC(PeformanceTempType.Percent090)
            Me.TC(PeformanceTempType.Percent080) = data.TC(PeformanceTempType.Percent080)
            Me.TC(PeformanceTempType.Percent070) = data.TC(PeformanceTempType.Percent070)
            Me.TC(PeformanceTempType.Percent060) = data.TC(PeformanceTempType.Percent060)
            Me.TC(PeformanceTempType.Percent050) = data.TC(PeformanceTempType.Percent050)
            Me.TC(PeformanceTempType.Percent040) = data.TC(PeformanceTempType.Percent040)
            Me.TC(PeformanceTempType.Percent030) = data.TC(PeformanceTempType.Percent030)

            Me.PI(PeformanceTempType.Percent100) = data.PI(PeformanceTempType.Percent100)
            Me.PI(PeformanceTempType.Percent090) = data.PI(PeformanceTempType.Percent090)
            Me.PI(PeformanceTempType.Percent080) = data.PI(PeformanceTempType.Percent080)
            Me.PI(PeformanceTempType.Percent070) = data.PI(PeformanceTempType.Percent070)
            Me.PI(PeformanceTempType.Percent060) = data.PI(PeformanceTempType.Percent060)
            Me.PI(PeformanceTempType.Percent050) = data.PI(PeformanceTempType.Percent050)
            Me.PI(PeformanceTempType.Percent040) = data.PI(PeformanceTempType.Percent040)
            Me.PI(PeformanceTempType.Percent030) = data.PI(PeformanceTempType.Percent030)
        End Sub


        ''' <summary>
        ''' Adds one row's TC and PI to the running totals using the same scaling as SetData. Key,
        ''' Teva, DB and WB are left unchanged.
        ''' </summary>
        Public Sub AddData(ByVal data As FixedPerformanceData)
            Me.TC(PeformanceTempType.Percent100) += data.TC_100
            Me.TC(PeformanceTempType.Percent090) += CType(data.TC_100, Double) * 0.9
            Me.TC(PeformanceTempType.Percent080) += CType(data.TC_100, Double) * 0.8
            Me.TC(PeformanceTempType.Percent070) += CType(data.TC_100, Double) * 0.7
            Me.TC(PeformanceTempType.Percent060) += CType(data.TC_100, Double) * 0.6
            Me.TC(PeformanceTempType.Percent050) += CType(data.TC_100, Double) * 0.5
            Me.TC(PeformanceTempType.Percent040) += CType(data.TC_100, Double) * 0.4
            Me.TC(PeformanceTempType.Percent030) += CType(data.TC_100, Double) * 0.3

            Me.PI(PeformanceTempType.Percent100) += data.PI_100
            Me.PI(PeformanceTempType.Percent090) += data.PI_90
            Me.PI(PeformanceTempType.Percent080) += data.PI_80
            Me.PI(PeformanceTempType.Percent070) += data.PI_70
            Me.PI(PeformanceTempType.Percent060) += data.PI_60
            Me.PI(PeformanceTempType.Percent050) += data.PI_50
            Me.PI(PeformanceTempType.Percent040) += data.PI_40
            Me.PI(PeformanceTempType.Percent030) += data.PI_30
        End Sub

        ''' <summary>
        ''' Adds another point band by band. GetPerformanceDataValue uses this to sum units that
        ''' report the same DB.
        ''' </summary>
        Public Sub AddData(ByVal data As PeformanceDBData)
            Me.TC(PeformanceTempType.Percent100) += data.TC(PeformanceTempType.Percent100)
            Me.TC(PeformanceTempType.Percent090) += data.TC(PeformanceTempType.Percent090)
            Me.TC(PeformanceTempType.Percent080) += data.TC(PeformanceTempType.Percent080)
            Me.TC(PeformanceTempType.Percent070) += data.TC(PeformanceTempType.Percent070)
            Me.TC(PeformanceTempType.Percent060) += data.TC(PeformanceTempType.Percent060)
            Me.TC(PeformanceTempType.Percent050) += data.TC(PeformanceTempType.Percent050)
            Me.TC(PeformanceTempType.Percent040) += data.TC(PeformanceTempType.Percent040)
            Me.TC(PeformanceTempType.Percent030) += data.TC(PeformanceTempType.Percent030)

            Me.PI(PeformanceTempType.Percent100) += data.PI(PeformanceTempType.Percent100)
            Me.PI(PeformanceTempType.Percent090) += data.PI(PeformanceTempType.Percent090)
            Me.PI(PeformanceTempType.Percent080) += data.PI(PeformanceTempType.Percent080)
            Me.PI(PeformanceTempType.Percent070) += data.PI(PeformanceTempType.Percent070)
            Me.PI(PeformanceTempType.Percent060) += data.PI(PeformanceTempType.Percent060)
            Me.PI(PeformanceTempType.Percent050) += data.PI(PeformanceTempType.Percent050)
            Me.PI(PeformanceTempType.Percent040) += data.PI(PeformanceTempType.Percent040)
            Me.PI(PeformanceTempType.Percent030) += data.PI(PeformanceTempType.Percent030)
        End Sub

        ''' <summary>
        ''' Returns the fraction of the way point lies from min to max. For max 10, min 5 and point
        ''' 7, the result is 0.4. Equal max and min would make the Decimal division throw
        ''' DivideByZeroException, but the callers always pass two distinct bracket values.
        ''' </summary>
        Private Function GetInterpolationRate(ByVal max As Decimal, ByVal min As Decimal, ByVal point As Decimal) As Decimal
            '内分比
            GetInterpolationRate = (point - min) / (max - min)
        End Function

        ''' <summary>
        ''' Linear interpolation from min toward max. With max 20, min 15 and rate 0.4, the result
        ''' is 15 + 5 × 0.4 = 17, and a rate of 0 returns min.
        ''' </summary>
        Private Function GetInterpolationValue(ByVal max As Decimal, ByVal min As Decimal, ByVal rate As Decimal) As Decimal
            GetInterpolationValue = (max - min) * rate + min
        End Function
    End Class

#End Region 'PeformanceDBDataクラス

End Class
