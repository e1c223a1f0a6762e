' Offers the quotation dialog's LC choices on its grid, built from one set of filter settings.
' DataManeger takes the settings in its constructor, loads the matching LC details and maps each
' outdoor-unit series to its text, then waits for DoQuery. DoQuery narrows the details to one
' series and wraps each as a CustomIdu. It groups them by indoor-unit division and makes one
' UCAttribute per division, LC type, indoor unit and unit class key. Those attributes are the
' state the grid handlers read: the tooltip handler takes one from a cell's UserData, and the
' image double-click handler focuses the attribute in use.
Imports C1.Win.C1FlexGrid

Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.FixedDatas

Partial Public Class LC_QuotationDialog
    Inherits DialogBase

#Region " Internal Class Definition "

    Partial Public Class DataManeger
        ' Grid Control
        Private _grid As C1FlexGrid = Nothing

        ' System Division
        Private _sysDiv As FixedSystemDivision = Nothing

        ' Second Region
        Private _secRgn As GlobalModule.SecondRegionKeys = Nothing

        ' Cycle
        Private _cycle As CycleKeys = Nothing

        ' Phase
        Private _phase As GlobalModule.PhaseKeys = GlobalModule.PhaseKeys.Single

        ' Anti Corrosion
        Private _stdAnti As Boolean = False

        ' Heavy Anti Corrosion
        Private _hvyAnti As Boolean = False

        ' Wireless
        Private _wireless As Boolean = False

        ' Different Combination
        Private _differCombi As Boolean = False

        ' UnitType
        Private _unitTypeKey As UnitTypeKeys = Nothing

        ' Usable All LCDetails
        Private _usableLCDetailAllList As List(Of FixedLCDetail_JP) = Nothing

        ' Series NameList
        Private _usableSeriesDic As Dictionary(Of Integer, String) = Nothing

        ' Series
        Private _series As Integer = 0

        ' Usable Attributes
        Private _seriesLCDetails As List(Of FixedLCDetail_JP) = Nothing
        ''' <summary>
        ''' One CustomIdu per entry of _seriesLCDetails, in the same order, created by DoQuery with
        ''' this manager as owner.
        ''' </summary>
        Private _seriesIdus As List(Of CustomIdu)
        ''' <summary>
        ''' The distinct indoor-unit divisions of _seriesIdus, sorted by their Key; each drives one
        ''' block of attributes in DoQuery.
        ''' </summary>
        Private _seriesIduDivs As List(Of FixedIndoorUnitDivision)

        ' All Attributes

        ' IsAlreadyQueried
        Private _isAlreadyQueried As Boolean = False

        ''' <summary>
        ''' Every LC detail that matches the constructor's filters, before any series narrowing;
        ''' DoQuery filters from this.
        ''' </summary>
        Private ReadOnly Property UsableLCDetailAllList As IEnumerable(Of FixedLCDetail_JP)
            Get
                Return _usableLCDetailAllList
            End Get
        End Property

        ''' <summary>
        ''' Maps each outdoor-unit series number found in the usable details to its text, so series
        ''' 3 maps to "3"; DoQuery looks up the text it is given here.
        ''' </summary>
        Public ReadOnly Property UsableSeriesList As Dictionary(Of Integer, String)
            Get
                Return _usableSeriesDic
            End Get
        End Property

        ''' <summary>
        ''' The series picked by the last DoQuery, or 0 when no series filter applies.
        ''' </summary>
        Public ReadOnly Property Series As Integer
            Get
                Return _series
            End Get
        End Property

        ''' <summary>
        ''' Returns the field itself rather than a copy, so ClearQuery and DoQuery empty and refill
        ''' the same list a caller holds.
        ''' </summary>
        Public Function GetIndoorunitDivisions() As List(Of FixedIndoorUnitDivision)
            Return _seriesIduDivs
        End Function

        ''' <summary>
        ''' Filled by DoQuery and emptied in place by ClearQuery; setting it replaces the list that
        ''' later queries add to.
        ''' </summary>
        Public Property AllAttributes As List(Of UCAttribute)
            Get
                Return _allAttributes
            End Get
            Set(value As List(Of UCAttribute))
                _allAttributes = value
            End Set
        End Property

        ''' <summary>
        ''' True from a DoQuery call until the next ClearQuery.
        ''' </summary>
        Public ReadOnly Property IsAlreadyQueried As Boolean
            Get
                Return _isAlreadyQueried
            End Get
        End Property

        ''' <summary>
        ''' Stores the filter settings and loads the usable data at once, so the series list and the
        ''' empty query lists are ready when construction returns.
        ''' </summary>
        Public Sub New(ByVal grid As C1FlexGrid, _
                       ByVal sysDiv As FixedSystemDivision, _
                       ByVal secRgn As GlobalModule.SecondRegionKeys, _
                       ByVal cycle As CycleKeys, _
                       ByVal phase As GlobalModule.PhaseKeys, _
                       ByVal anCorr As Boolean, _
                       ByVal hAnCorr As Boolean, _
                       ByVal unitType As UnitTypeKeys, _
                       ByVal wireless As Boolean, _
                       ByVal differCombi As Boolean)

            _grid = grid
            _sysDiv = sysDiv
            _secRgn = secRgn
            _cycle = cycle
            _phase = phase
            _stdAnti = anCorr
            _hvyAnti = hAnCorr
            _wireless = wireless
            _differCombi = differCombi
            _unitTypeKey = unitType
            ' Must run after every field is set, because the LC detail lookup reads all the filter
            ' settings.
            DataInitialize()

        End Sub

        ''' <summary>
        ''' Gives every LCType value except 0, in ascending order; for values 0, 1 and 2 it yields 1
        ''' then 2.
        ''' </summary>
        Private Function GetEnumSplicTypes() As IEnumerable(Of Object)
            Return [Enum].GetValues(GetType(GlobalModule.LCType)).Cast(Of Object)().Where( _
                Function(splitType) TypeOf splitType Is GlobalModule.LCType AndAlso CType(splitType, GlobalModule.LCType) <> 0).OrderBy(Function(splitType) splitType)
        End Function

        Private Sub DataInitialize()
            SetUsableLCDetailAllList()
            ' Must follow SetUsableLCDetailAllList, since the series are taken from the loaded
            ' details.
            SetUsableSeriesDic()
            ClearQuery()

        End Sub

        ''' <summary>
        ''' Reuses the list instance and refills it from the fixed LC detail data using all the
        ''' stored filters; the last argument to the lookup is always False.
        ''' </summary>
        Private Sub SetUsableLCDetailAllList()
            If _usableLCDetailAllList Is Nothing Then
                _usableLCDetailAllList = New List(Of FixedLCDetail_JP)
            End If
            _usableLCDetailAllList.Clear()

            Dim usableLCDetails As List(Of FixedLCDetail_JP) = FixedDatas.LCDetails_JP.GetUsableLCDetails(_sysDiv.Key, _
                                                                                                           _secRgn, _
                                                                                                           _cycle, _
                                                                                                           _phase, _
                                                                                                           _stdAnti, _
                                                                                                           _hvyAnti, _
                                                                                                           _unitTypeKey, _
                                                                                                           _wireless, _
                                                                                                           _differCombi, _
                                                                                                           False)

            If usableLCDetails.Any Then
                _usableLCDetailAllList.AddRange(usableLCDetails)
            End If

        End Sub

        ''' <summary>
        ''' The dictionary made by ToDictionary replaces the one created and cleared above.
        ''' </summary>
        Private Sub SetUsableSeriesDic()
            If _usableSeriesDic Is Nothing Then
                _usableSeriesDic = New Dictionary(Of Integer, String)
            End If
            _usableSeriesDic.Clear()


            ' Sorting before grouping gives one group per distinct OuSeries, in ascending order,
            ' so no key repeats when the dictionary is built.
            Dim group = _usableLCDetailAllList.OrderBy(Function(detail) detail.OuSeries).GroupBy( _
                Function(detail) detail.OuSeries,
                Function(OuSeries, a) New With {.OuSeries = OuSeries, .Group = a})

            Dim dataSource = group.Select( _
                Function(row) New With {.OuSeriesID = row.Group.First.OuSeries, .OuSeriesText = row.Group.First.OuSeries.ToString})

            If Not dataSource Is Nothing Then
                _usableSeriesDic = dataSource.ToDictionary( _
                    Function(row) row.OuSeriesID, _
                    Function(row) row.OuSeriesText)
            End If

        End Sub

        ''' <summary>
        ''' Empties each query list in place instead of replacing it, and creates any list still
        ''' Nothing; after this every list DoQuery fills is non-null.
        ''' </summary>
        Public Sub ClearQuery()
            ' IsAlreadyQueried
            _isAlreadyQueried = False

            ' Series
            _series = 0

            ' UsableLCDetailList
            If _seriesLCDetails Is Nothing Then
                _seriesLCDetails = New List(Of FixedLCDetail_JP)
            End If
            _seriesLCDetails.Clear()

            ' 室内機情報
            If _seriesIdus Is Nothing Then
                _seriesIdus = New List(Of CustomIdu)
            End If
            _seriesIdus.Clear()

            ' Indoorunitdivisions
            If _seriesIduDivs Is Nothing Then
                _seriesIduDivs = New List(Of FixedIndoorUnitDivision)
            End If
            _seriesIduDivs.Clear()

            ' UsableAttributes
            If _allAttributes Is Nothing Then
                _allAttributes = New List(Of UCAttribute)
            End If
            _allAttributes.Clear()

        End Sub

        ''' <summary>
        ''' Clears the earlier result first, so repeated queries do not pile up attributes; text
        ''' that matches no known series gives series 0 and keeps all usable details.
        ''' </summary>
        Public Sub DoQuery(ByVal seriesTxt As String)
            ClearQuery()

            ' IsAlreadyQueried
            _isAlreadyQueried = True

            Dim sources As IEnumerable(Of FixedLCDetail_JP)
            Dim series As IEnumerable(Of Integer)

            ' Series
            If _usableSeriesDic.ContainsValue(seriesTxt) Then
                ' Finds the series number whose text equals seriesTxt, so "3" resolves to 3.
                series = _usableSeriesDic.Where( _
                        Function(dic) dic.Value = seriesTxt).Select( _
                        Function(dic) dic.Key)
                If series.Any Then
                    _series = series.FirstOrDefault
                End If
            Else
                ' ２段目のSeriesが無い場合のデフォルト値
                _series = 0
            End If

            ' UsableLCDetailList
            sources = From detail In UsableLCDetailAllList _
                      Select detail
            ' Series 0 means no filter, so every usable detail is kept.
            If _series <> 0 Then
                sources = sources.Where(Function(lcDetail) lcDetail.OuSeries = _series)
            End If
            If sources.Any Then
                _seriesLCDetails.AddRange(sources)
            End If

            ' 各使用可能フォルダと属性を取得
            If _seriesLCDetails.Any Then
                ' ①まず、正しい室内機区分コードのリストを生成
                ' 出てきた室内機（正しいLC明細情報の室内機のみ）
                For Each detail In _seriesLCDetails
                    ' Each detail becomes its own CustomIdu, even when two details share an indoor
                    ' unit.
                    Dim idu As New CustomIdu(Me, detail)
                    _seriesIdus.Add(idu)
                Next

                ' Groups by division and keeps one division per group, which gives the distinct
                ' divisions of the queried units.
                Dim Divisinons = From idu In _seriesIdus _
                                Group By Division = idu.IndoorUnit.Division
                                Into Group _
                                Select _
                                    Division = Group.First.IndoorUnit.Division

                ' 第２段目でされた室内機の区分コードを表示する
                _seriesIduDivs.AddRange(Divisinons.OrderBy(Function(Key) Key.Key))

                ' Selects the kind of unit class keys fetched below; it is True only when the
                ' first queried detail has DivisionKey 10502.
                Dim getAttr As Boolean = False
                Dim first As FixedLCDetail_JP = _seriesLCDetails.First
                Select Case first.DivisionKey
                    Case 10502
                        getAttr = True
                End Select

                ' ②室内機区分毎に系統を生成（玉手箱形成……ハ～、疲れた）
                For Each iduDivision As FixedIndoorUnitDivision In _seriesIduDivs

                    ' 玉手箱状態で、分割タイプが一致するLCDetailの一覧
                    For Each lcType As GlobalModule.LCType In GetEnumSplicTypes()
                        ' Deferred query, evaluated again for each LC type, that picks the queried
                        ' units of the current division.
                        Dim idus = From idu In _seriesIdus _
                                   Where idu.IndoorUnit.Division.Key = iduDivision.Key

                        ' 第３段目の室内機（系統？）が分かる
                        If idus.Any Then
                            For Each idu In idus
                                'LC分離タイプに使用可能な室内機かどうか？
                                Dim isUsableLCType As Boolean = idu.IsUsableLCType(lcType)

                                'LC分離タイプとユニット種別を鑑みて、該当するユニットクラスキーをすべて取得
                                Dim ucKeys = FixedDatas.GetUnitClassKeys(lcType, getAttr)

                                ' Attributes are added in division, LC type, unit, then key order,
                                ' so each unit gets one attribute per key for every LC type.
                                For Each ucKey In ucKeys
                                    Dim isMatchedUCKey As Boolean = idu.UnitClassKey = ucKey
                                    ' Usable only when the unit supports this LC type and its own
                                    ' unit class key equals ucKey; any other combination is stored
                                    ' as Unusable.
                                    Dim ac As UCAvailability = UCAvailability.Unusable
                                    If isUsableLCType Then
                                        If isMatchedUCKey Then
                                            ac = UCAvailability.Usable
                                        End If
                                    End If
                                    Dim attr As New UCAttribute(_grid, idu, lcType, ucKey, ac)
                                    _allAttributes.Add(attr)
                                Next
                            Next
                        End If
                    Next

                Next
            End If

            ' Runs after every attribute is built, including when the query found no details.
            DeSelectAll(Nothing)

        End Sub

    End Class

#End Region

#Region " Fields "

    ' Grid表現対象の室内機（同一モデル別）毎の割り当て階層の状態

#End Region

#Region " Events & Event Hundlers "

    ''' <summary>
    ''' Shows a tooltip for the grid cell under the mouse, built from the UCAttribute stored in that
    ''' cell's UserData, if it holds one.
    ''' </summary>
    Private Sub _mainGrid_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _mainGrid.MouseMove
        Dim range As CellRange = _mainGrid.GetCellRange(_mainGrid.MouseRow, _mainGrid.MouseCol)
        Dim attr As DataManeger.UCAttribute = Nothing
        Dim tipText As String
        Dim tipLines As List(Of String)

        If range.IsValid Then
            Dim userData As Object = range.UserData
            If userData IsNot Nothing AndAlso TypeOf userData Is DataManeger.UCAttribute Then
                attr = CType(userData, DataManeger.UCAttribute)
            End If
        End If

        tipText = String.Empty
        tipLines = GetAttrTextInfo4Tip(attr)
        If tipLines.Any Then
            ' One tooltip line per text line, joined with carriage returns; with no lines the
            ' tooltip text stays empty.
            tipText = String.Join(vbCr, tipLines.ToArray())
        End If

        ' Sets the tooltip only when its text changes, since this runs on every mouse move.
        If tipText <> _toolTip.GetToolTip(_mainGrid) Then
            _toolTip.SetToolTip(_mainGrid, tipText)
        End If

    End Sub

    ''' <summary>
    ''' Moves focus to the cell of the attribute in use and then to the number panel.
    ''' </summary>
    Private Sub _setNumberImage_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles _setNumberImage.DoubleClick
        Dim attr As DataManeger.UCAttribute = _dataManeger.GetUsedAttribute()
        If attr IsNot Nothing Then
            ' Focus is set only when the attribute's cell range is valid.
            If attr.CellRange.IsValid Then
                attr.SetCellFocus()
                If _setNumberPanel.CanFocus Then
                    _setNumberPanel.Focus()
                End If
            End If
        End If

    End Sub

#End Region

End Class
