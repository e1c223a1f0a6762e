' Tracks a set of indoor/outdoor unit combinations laid out in a C1FlexGrid, each wrapped in a
' UCAttribute that records its grid cell range, its availability and whether it is currently in
' use. DataManeger holds these in _allAttributes, and every query reads from that list, so it must
' be filled before any query runs. DeSelectAll keeps at most one entry in use and clears the other
' checkboxes. Each GetUsed method starts from GetUsedAttribute, which takes the first in-use valid
' entry. From it they read the units, split type and detail, then resolve remote controller and
' panel keys against the FixedDatas lookup tables.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model.FixedDatas
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class LC_QuotationDialog
    Inherits DialogBase

    Partial Public Class DataManeger

        ''' <summary>
        ''' Empty marker class with no members.
        ''' </summary>
        Public Class NoUCAttribute
        End Class

        ''' <summary>
        ''' One selectable combination of indoor and outdoor units. Its unit class, split type,
        ''' availability and key are fixed at construction, while Use and CellRange change as the
        ''' grid is edited.
        ''' </summary>
        Public Class UCAttribute
            ''' <summary>
            ''' Grid the entry focuses itself in; SetCellFocus returns False when it is Nothing.
            ''' </summary>
            Private _grid As C1.Win.C1FlexGrid.C1FlexGrid = Nothing
            Private _unitClassKey As FixedDatas.UnitClassKeys
            Private _availability As UCAvailability
            Private _use As Boolean
            Private _customSySDiv As FixedIndoorUnitDivision
            Private _splitType As LCType
            Private _gridCellRange As C1.Win.C1FlexGrid.CellRange
            ''' <summary>
            ''' Fresh Guid per instance, so DeSelectAll can tell the kept entry from the others even
            ''' if two entries share the same units.
            ''' </summary>
            Private _uniqKey As Guid

            Private _customIdu As CustomIdu

            Public ReadOnly Property UnitClassKey As FixedDatas.UnitClassKeys
                Get
                    Return _unitClassKey
                End Get
            End Property

            Public ReadOnly Property Availability As UCAvailability
                Get
                    Return _availability
                End Get
            End Property

            Public Property Use As Boolean
                Get
                    Return _use
                End Get
                Set(value As Boolean)
                    ' An Unusable entry can never be switched on, since any assignment stores
                    ' False. An Unselected entry matches neither case, so assignments are ignored
                    ' and _use keeps its value, which is False from the constructor.
                    Select Case Availability
                        Case UCAvailability.Unusable
                            _use = False
                            Exit Select
                        Case UCAvailability.Usable
                            _use = value
                            Exit Select
                    End Select
                End Set
            End Property

            Public ReadOnly Property CustomSysDiv As FixedIndoorUnitDivision
                Get
                    Return _customSySDiv
                End Get
            End Property

            Public ReadOnly Property SplitType As LCType
                Get
                    Return _splitType
                End Get
            End Property

            Public ReadOnly Property UniqKey As Guid
                Get
                    Return _uniqKey
                End Get
            End Property

            Public ReadOnly Property CustomIdu As CustomIdu
                Get
                    Return _customIdu
                End Get
            End Property

            ''' <summary>
            ''' True only when the wrapped CustomIdu has a division and both an indoor and an
            ''' outdoor unit. GetUsedAttribute uses this to reject a checked but incomplete entry.
            ''' </summary>
            Public ReadOnly Property IsValid As Boolean
                Get
                    Dim accept As Boolean = CustomIdu IsNot Nothing
                    Dim edvSys As Boolean = CustomSysDiv IsNot Nothing

                    Dim existIdu As Boolean = CustomIdu.IndoorUnit IsNot Nothing
                    Dim existOdu As Boolean = CustomIdu.OutdoorUnit IsNot Nothing

                    If accept AndAlso edvSys AndAlso (existIdu AndAlso existOdu) Then
                        Return True
                    Else
                        Return False
                    End If
                End Get
            End Property

            '------------------------------
            '   グリッドに表示するときのセルロケーション
            '------------------------------
            Public Property CellRange As C1.Win.C1FlexGrid.CellRange
                Get
                    Return _gridCellRange
                End Get
                Set(value As C1.Win.C1FlexGrid.CellRange)
                    _gridCellRange = value
                End Set
            End Property

            ''' <summary>
            ''' The constructor reads cstmIdu.IndoorUnit.Division at once, so cstmIdu and its
            ''' IndoorUnit must already be set. Every entry starts unused.
            ''' </summary>
            Public Sub New(grid As C1.Win.C1FlexGrid.C1FlexGrid, cstmIdu As CustomIdu, splType As LCType, unitClass As FixedDatas.UnitClassKeys, availability As UCAvailability)
                _grid = grid
                _customIdu = cstmIdu
                _customSySDiv = cstmIdu.IndoorUnit.Division
                _splitType = splType
                _unitClassKey = unitClass
                _availability = availability
                _use = False
                _uniqKey = Guid.NewGuid
            End Sub

            ''' <summary>
            ''' Selects and scrolls to the entry's cell range, returning True only when it actually
            ''' did so.
            ''' </summary>
            Public Function SetCellFocus() As Boolean
                Dim cRange As C1.Win.C1FlexGrid.CellRange = CellRange
                If _grid Is Nothing Then
                    Return False
                End If
                If Not cRange.IsValid Then
                    Return False
                End If
                ' Only Unusable stops here. Usable and Unselected both fall through to the
                ' selection below.
                Select Case Availability
                    Case UCAvailability.Unusable
                        Return False
                    Case UCAvailability.Usable

                End Select

                ' The True argument lets the grid show the selected cell. ShowCell then scrolls to
                ' the top-left cell, but only while the grid can take focus and selection.
                _grid.Select(cRange, True)
                If _grid.CanFocus AndAlso _grid.CanSelect Then
                    _grid.ShowCell(cRange.TopRow, cRange.LeftCol)
                End If
                Return True
            End Function
        End Class

        '----------------------------------------------
        '   データ操作関連
        '---------------------------------------------
        Public Enum UCAvailability
            Unusable = 0
            Usable = 1
            ''' <summary>
            ''' Gets the implicit value 2, one more than Usable.
            ''' </summary>
            Unselected
        End Enum

        Private _allAttributes As List(Of UCAttribute)

        ''' <summary>
        ''' Clears Use and the grid checkbox on other entries so a single choice stays checked. With
        ''' value Nothing, every entry is cleared, including unused ones. Otherwise only entries now
        ''' in use whose UniqKey differs from value are touched, so value itself keeps its state.
        ''' </summary>
        Public Sub DeSelectAll(value As UCAttribute)
            Dim tmp As IEnumerable(Of UCAttribute) = From attr As UCAttribute In _allAttributes
            If value IsNot Nothing Then
                tmp = From attr As UCAttribute In _allAttributes Where attr.Use AndAlso attr.UniqKey <> value.UniqKey
            End If
            If tmp.Any Then
                For Each attr As UCAttribute In (From rowAttr As UCAttribute In tmp)
                    attr.Use = False
                    ' Entries not yet placed in the grid have an invalid range and only have their
                    ' Use flag cleared.
                    If attr.CellRange.IsValid Then
                        Dim attrRange As C1.Win.C1FlexGrid.CellRange = attr.CellRange
                        attrRange.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Unchecked
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns Nothing if no entry is in use, or if the first in-use entry (in list order)
        ''' fails IsValid. A later valid in-use entry is not tried.
        ''' </summary>
        Public Function GetUsedAttribute() As UCAttribute
            Dim tmp As IEnumerable(Of UCAttribute) = From rowAttr As UCAttribute In _allAttributes Where rowAttr.Use
            If Not tmp.Any Then
                Return Nothing
            End If
            Dim attr As UCAttribute = tmp.FirstOrDefault
            If attr.IsValid Then
                Return attr
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' GetUsedAttribute already checks for an indoor unit, so the nested checks here are
        ''' defensive repeats of that rule.
        ''' </summary>
        Public Function GetUsedIndoorunit() As FixedIndoorUnit
            Dim ucAttribute As UCAttribute = GetUsedAttribute()
            If ucAttribute Is Nothing Then
                Return Nothing
            End If

            Dim idu As FixedIndoorUnit = Nothing
            If ucAttribute.CustomIdu IsNot Nothing Then
                If ucAttribute.CustomIdu.IndoorUnit IsNot Nothing Then
                    idu = ucAttribute.CustomIdu.IndoorUnit
                End If
            End If

            Return idu
        End Function

        Public Function GetUsedOutdoorunit() As FixedOutdoorUnit
            Dim ucAttribute As UCAttribute = GetUsedAttribute()
            If ucAttribute Is Nothing Then
                Return Nothing
            End If

            Dim odu As FixedOutdoorUnit = Nothing
            If ucAttribute.CustomIdu IsNot Nothing Then
                If ucAttribute.CustomIdu.OutdoorUnit IsNot Nothing Then
                    odu = ucAttribute.CustomIdu.OutdoorUnit
                End If
            End If

            Return odu
        End Function

        ''' <summary>
        ''' Because LCType is an enum, returning Nothing gives its zero value, which callers cannot
        ''' tell apart from a real zero member.
        ''' </summary>
        Public Function GetUsedSplitType() As LCType
            Dim ucAtt = GetUsedAttribute()
            If ucAtt Is Nothing Then
                Return Nothing
            End If

            Return ucAtt.SplitType
        End Function

        ''' <summary>
        ''' Shared source for the remote controller and panel lookups below; yields Nothing when
        ''' there is no valid used entry.
        ''' </summary>
        Public Function GetUsedLCDetail() As FixedLCDetail_JP
            Dim ucAtt = GetUsedAttribute()
            If ucAtt Is Nothing Then
                Return Nothing
            End If

            If ucAtt.CustomIdu Is Nothing Then
                Return Nothing
            End If

            Return ucAtt.CustomIdu.Detail

        End Function

        ''' <summary>
        ''' Returns the first RemoteControllers row whose Key matches. By default, rows with
        ''' HideFlag set are skipped, so a hidden controller gives Nothing rather than a match.
        ''' </summary>
        Private Function GetFixedRemoteController(key As Integer, Optional forceHideflag As Boolean = True) As FixedRemoteController
            Dim resultList = From rowRmc As FixedRemoteController In FixedDatas.RemoteControllers Where rowRmc.Key = key

            If forceHideflag Then
                ' Applied as a further filter on the key query. For example, key 5 with only a
                ' hidden row gives an empty result and FirstOrDefault returns Nothing.
                resultList = From rmc As FixedRemoteController In resultList Where rmc.HideFlag = False
            End If

            Return resultList.FirstOrDefault
        End Function

        ''' <summary>
        ''' Same lookup for IndoorUnit_Options, but hidden rows are always excluded.
        ''' </summary>
        Private Function GetFixedIduOption(key As Integer) As FixedIndoorUnit_Option
            Return (From rowRmc As FixedIndoorUnit_Option In FixedDatas.IndoorUnit_Options Where rowRmc.Key = key AndAlso Not rowRmc.HideFlag).FirstOrDefault
        End Function

        ''' <summary>
        ''' The three controller getters differ only in which detail key they pass: WiredRC,
        ''' WirelessSender or WirelessReceiver. Each gives Nothing when no detail exists or the key
        ''' has no visible row.
        ''' </summary>
        Public Function GetUsedWiredRMC() As FixedRemoteController
            Dim rmc As FixedRemoteController = Nothing
            Dim detail As FixedLCDetail_JP = GetUsedLCDetail()
            If detail IsNot Nothing Then
                rmc = GetFixedRemoteController(detail.WiredRC, True)
            End If
            Return rmc
        End Function

        Public Function GetUsedWirelessSender() As FixedRemoteController
            Dim rmc As FixedRemoteController = Nothing
            Dim detail As FixedLCDetail_JP = GetUsedLCDetail()
            If detail IsNot Nothing Then
                rmc = GetFixedRemoteController(detail.WirelessSender, True)
            End If
            Return rmc
        End Function

        Public Function GetUsedWirelessReceiver() As FixedRemoteController
            Dim rmc As FixedRemoteController = Nothing
            Dim detail As FixedLCDetail_JP = GetUsedLCDetail()
            If detail IsNot Nothing Then
                rmc = GetFixedRemoteController(detail.WirelessReceiver, True)
            End If
            Return rmc
        End Function

        ''' <summary>
        ''' Resolves the detail's PanelKey through the option table, so a hidden or unknown panel
        ''' key gives Nothing.
        ''' </summary>
        Public Function GetUsedCeilingPanel() As FixedIndoorUnit_Option
            Dim detail As FixedLCDetail_JP = GetUsedLCDetail()
            Dim [option] As FixedIndoorUnit_Option = Nothing

            If detail IsNot Nothing Then
                [option] = GetFixedIduOption(detail.PanelKey)
            End If

            Return [option]
        End Function

    End Class

End Class
