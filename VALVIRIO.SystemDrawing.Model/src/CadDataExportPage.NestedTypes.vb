' Holds the nested types that the CAD export page uses to lay out a system diagram on a grid of
' blocks. DiagramParam picks one of two sets of row heights and x positions (CAD or Report) and
' exposes them through read-only properties; its CAD set copies shared settings from
' CadDataExportPage, so Setup must run after those settings are assigned. BlockCollection maps
' grid points to BlockObject cells, and its shadowed Add and Remove keep the _sysItemPointDic
' index from item to grid point in step with the dictionary. ArrangeBlocks walks the columns,
' pushes indoor units down to extra rows when a block has many branch entries, and records
' per-line row depth in _mRowBottomRow. CadNodeSimple and FlexAirUnitGroupData are plain data
' holders.
Imports Belnedex.Base
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports VALVIRIO.SystemDrawing.CadExport.CadUnitLinkTree
Imports Belnedex.ExBook.EC
Imports System.ComponentModel

Partial Public Class CadDataExportPage


    ''' <summary>
    ''' Members take the implicit values 0, 1 and 2 in declared order.
    ''' </summary>
    Private Enum TeesPointTypes
        TopIn
        LeftOut
        RightIn
    End Enum

    Private Enum BranchYAndTriPointTypes
        RightUpOut
        RightDownOut
        LeftIn
    End Enum

    ''' <summary>
    ''' none is -1, outside the range of the others, which continue from 二本 = 1 as 2, 3 and 4.
    ''' </summary>
    Private Enum WireTypeKeys
        none = -1
        二本 = 1
        三本
        四本
        五本
    End Enum

    ''' <summary>
    ''' DiagramParam.Setup fills layout values only for CAD and Report; Installation and
    ''' ConstructionList change only the stored type and keep whatever layout values were already
    ''' there.
    ''' </summary>
    Public Enum DiagramTypes
        CAD
        Report
        Installation
        ConstructionList
    End Enum

    ''' <summary>
    ''' Values run 0 to 5 in declared order; FlexAirUnitGroupData.DrawLineType starts at None.
    ''' </summary>
    Public Enum GroupLineType
        None
        NextJump
        NextConnect
        PrevJump
        PrevJumpNextJump
        PrevJumpNextConnect
    End Enum

    ''' <summary>
    ''' Vertical positions for the CAD layout, read by DiagramParam.Setup; they ascend in declared
    ''' order from 121 to 2169.
    ''' </summary>
    Private Enum RowHeightType
        PowerBrakerOutDootUnit = 121
        OutDoorUnitStartHeight = 314
        TBranchStartHeight = 511
        BranchStartHeight = 636
        IndoorUnitStartHeight = 1012
        OneRowHeight = 1385
        NewLineHeight = 1413
        BranchStartHeight2 = 1786
        IndoorUnitStartHeight2 = 2169
    End Enum

    ''' <summary>
    ''' Report counterpart of RowHeightType: the first three values match, the rest are smaller,
    ''' e.g. OneRowHeight 1035 against 1385, so report rows sit closer together.
    ''' </summary>
    Private Enum RowHeightTypeReport
        PowerBrakerOutDootUnit = 121
        OutDoorUnitStartHeight = 314
        TBranchStartHeight = 511
        BranchStartHeight = 606
        IndoorUnitStartHeight = 962
        OneRowHeight = 1035
        NewLineHeight = 1113
        BranchStartHeight2 = 1366
        IndoorUnitStartHeight2 = 1769
    End Enum

    ''' <summary>
    ''' Layout values for one diagram type. The fields are Public and can also be written directly;
    ''' the ReadOnly properties only read them back, and Setup is what fills them as a consistent
    ''' set.
    ''' </summary>
    Public Class DiagramParam

        ''' <summary>
        ''' Stores the DiagramTypes value as an Integer, so callers compare it against the enum's
        ''' numeric value.
        ''' </summary>
        Public _diagramTypes As Integer
        Public _powerBrakerOutDootUnit As Integer
        Public _outDoorUnitStartHeight As Integer
        Public _tBranchStartHeight As Integer
        Public _branchStartHeight As Integer
        Public _indoorUnitStartHeight As Integer
        Public _oneRowHeight As Integer
        Public _newLineHeight As Integer
        Public _branchStartHeight2 As Integer
        Public _indoorUnitStartHeight2 As Integer
        ''' <summary>
        ''' Setup always derives _lineIndoorUnitCount as _blockCount - 2; keep the two in step if
        ''' either field is written by hand.
        ''' </summary>
        Public _blockCount As Integer
        ''' <summary>
        ''' Used by ArrangeBlocks (through ConstructionParam) as the divisor that turns a column
        ''' index into a line number.
        ''' </summary>
        Public _lineIndoorUnitCount As Integer
        Public _xOffset As Integer
        Public _pipeStartX As Integer
        Public _pipeRightStartX As Integer
        Public _controlWiringStartX As Integer
        Public _controlWiringRightStartX As Integer
        ''' <summary>
        ''' Point offsets added to the position of unit text; CAD and Report use different offsets.
        ''' </summary>
        Public _indoorUnitTextOffset As Point
        Public _ventilatorTextOffset As Point
        Public _controllerX As Integer

        Public ReadOnly Property DiagramTypes As Integer
            Get
                Return _diagramTypes
            End Get
        End Property

        Public ReadOnly Property PowerBrakerOutDootUnit As Integer
            Get
                Return _powerBrakerOutDootUnit
            End Get
        End Property

        Public ReadOnly Property OutDoorUnitStartHeight As Integer
            Get
                Return _outDoorUnitStartHeight
            End Get
        End Property

        Public ReadOnly Property TBranchStartHeight As Integer
            Get
                Return _tBranchStartHeight
            End Get
        End Property

        Public ReadOnly Property BranchStartHeight As Integer
            Get
                Return _branchStartHeight
            End Get
        End Property

        Public ReadOnly Property IndoorUnitStartHeight As Integer
            Get
                Return _indoorUnitStartHeight
            End Get
        End Property

        Public ReadOnly Property OneRowHeight As Integer
            Get
                Return _oneRowHeight
            End Get
        End Property

        Public ReadOnly Property NewLineHeight As Integer
            Get
                Return _newLineHeight
            End Get
        End Property

        Public ReadOnly Property BranchStartHeight2 As Integer
            Get
                Return _branchStartHeight2
            End Get
        End Property

        Public ReadOnly Property IndoorUnitStartHeight2 As Integer
            Get
                Return _indoorUnitStartHeight2
            End Get
        End Property

        Public ReadOnly Property BlockCount As Integer
            Get
                Return _blockCount
            End Get
        End Property

        Public ReadOnly Property LineIndoorUnitCount As Integer
            Get
                Return _lineIndoorUnitCount
            End Get
        End Property

        Public ReadOnly Property XOffset As Integer
            Get
                Return _xOffset
            End Get
        End Property

        Public ReadOnly Property PipeStartX As Integer
            Get
                Return _pipeStartX
            End Get
        End Property

        Public ReadOnly Property PipeRightStartX As Integer
            Get
                Return _pipeRightStartX
            End Get
        End Property

        Public ReadOnly Property ControlWiringStartX As Integer
            Get
                Return _controlWiringStartX
            End Get
        End Property

        Public ReadOnly Property ControlWiringRightStartX As Integer
            Get
                Return _controlWiringRightStartX
            End Get
        End Property

        Public ReadOnly Property IndoorUnitTextOffset As Point
            Get
                Return _indoorUnitTextOffset
            End Get
        End Property

        Public ReadOnly Property VentilatorTextOffset As Point
            Get
                Return _ventilatorTextOffset
            End Get
        End Property

        Public ReadOnly Property ControllerX As Integer
            Get
                Return _controllerX
            End Get
        End Property

        ''' <summary>
        ''' Starts with the CAD layout, so a new instance already carries CAD values before any
        ''' other Setup call.
        ''' </summary>
        Public Sub New()
            Setup(CadDataExportPage.DiagramTypes.CAD)
        End Sub

        ''' <summary>
        ''' Overwrites every layout field from the chosen table; calling it again with another type
        ''' fully replaces the previous layout for CAD and Report.
        ''' </summary>
        Public Sub Setup(type As CadDataExportPage.DiagramTypes)
            _diagramTypes = type

            Select Case type
                Case CadDataExportPage.DiagramTypes.CAD
                    _powerBrakerOutDootUnit = RowHeightType.PowerBrakerOutDootUnit
                    _outDoorUnitStartHeight = RowHeightType.OutDoorUnitStartHeight
                    _tBranchStartHeight = RowHeightType.TBranchStartHeight
                    _branchStartHeight = RowHeightType.BranchStartHeight
                    _indoorUnitStartHeight = RowHeightType.IndoorUnitStartHeight
                    _oneRowHeight = RowHeightType.OneRowHeight
                    _newLineHeight = RowHeightType.NewLineHeight
                    _branchStartHeight2 = RowHeightType.BranchStartHeight2
                    _indoorUnitStartHeight2 = RowHeightType.IndoorUnitStartHeight2
                    ' These values are copied from CadDataExportPage's shared settings at the
                    ' moment Setup runs; later changes there are not seen until Setup is called
                    ' again.
                    _blockCount = CadDataExportPage._blockCount
                    _lineIndoorUnitCount = _blockCount - 2
                    _xOffset = CadDataExportPage._xOffset
                    _pipeStartX = _pipexStart
                    _pipeRightStartX = CadDataExportPage._pipeRightStartX
                    _controlWiringStartX = _controlWiringxStart
                    _controlWiringRightStartX = CadDataExportPage._controlWiringRightStartX
                    _indoorUnitTextOffset = New Point(0, -80)
                    _ventilatorTextOffset = New Point(10, -80)
                    _controllerX = 92

                Case CadDataExportPage.DiagramTypes.Report
                    _powerBrakerOutDootUnit = RowHeightTypeReport.PowerBrakerOutDootUnit
                    _outDoorUnitStartHeight = RowHeightTypeReport.OutDoorUnitStartHeight
                    _tBranchStartHeight = RowHeightTypeReport.TBranchStartHeight
                    _branchStartHeight = RowHeightTypeReport.BranchStartHeight
                    _indoorUnitStartHeight = RowHeightTypeReport.IndoorUnitStartHeight
                    _oneRowHeight = RowHeightTypeReport.OneRowHeight
                    _newLineHeight = RowHeightTypeReport.NewLineHeight
                    _branchStartHeight2 = RowHeightTypeReport.BranchStartHeight2
                    _indoorUnitStartHeight2 = RowHeightTypeReport.IndoorUnitStartHeight2
                    ' With _blockCount fixed at 10 the (10 - _blockCount) term is zero, so
                    ' _pipeRightStartX is 3246 and _controlWiringRightStartX is 3156; a
                    ' _blockCount of 8 would pull both left by 2 * 350 = 700.
                    _blockCount = 10
                    _lineIndoorUnitCount = _blockCount - 2
                    _xOffset = 350
                    _pipeStartX = 150
                    _pipeRightStartX = 3246 - (10 - _blockCount) * _xOffset
                    _controlWiringStartX = 122
                    _controlWiringRightStartX = 3156 - (10 - _blockCount) * _xOffset
                    _indoorUnitTextOffset = New Point(-213, -11)
                    _ventilatorTextOffset = New Point(-140, 110)
                    _controllerX = 32

            End Select
        End Sub
    End Class

#Region "BlockCollection"

    Partial Public Class BlockCollection
        Inherits Dictionary(Of Point, BlockObject)


        ''' <summary>
        ''' Directions for MoveBlockPoint; Up lowers Y by one and Down raises it by one.
        ''' </summary>
        Public Enum BlockMoveTypes
            Up
            Down
            Left
            Right
        End Enum

        ''' <summary>
        ''' Scans columns 0 to _maxX in row 1, moving indoor units to lower rows where a block
        ''' carries many branch entries and raising _mRowBottomRow for that line. When isNewLine is
        ''' True it also counts, per line, the linked nodes whose recorded column falls on another
        ''' line, and returns those counts; otherwise the returned dictionary stays empty. Columns
        ''' are walked by index rather than by enumerating the dictionary, so the Me.Add calls below
        ''' can insert blocks during the scan.
        ''' </summary>
        Private Function ArrangeBlocks(isNewLine As Boolean, branchBrankDic As Dictionary(Of Integer, List(Of Integer)())) As Dictionary(Of Integer, Integer)
            Dim result As New Dictionary(Of Integer, Integer)
            For i As Integer = 0 To _maxX
                ' Groups columns into lines by dividing the column by LineIndoorUnitCount and
                ' rounding with ConvertValue.RoundUp, so consecutive columns share one line
                ' number.
                Dim lineNum As Integer = ConvertValue.RoundUp(i / CadDataExportPage.ConstructionParam.LineIndoorUnitCount, 0)

                ' Every line met starts with a bottom row of 1; later steps only raise it, to 2 or
                ' 3 or to a moved unit's row.
                If Not CadDataExportPage._mRowBottomRow.ContainsKey(lineNum) Then
                    CadDataExportPage._mRowBottomRow.Add(lineNum, 1)
                End If

                ' Seeding the key here lets the result(lineNum) += 1 lines below run without a
                ' missing-key error, since they too run only when isNewLine is True.
                If isNewLine Then
                    If Not result.ContainsKey(lineNum) Then
                        result.Add(lineNum, 0)
                    End If
                End If

                If ContainsKey(New Point(i, 1)) Then
                    Dim b As BlockObject = Me(New Point(i, 1))    'ブロック

                    ' On lines after the first, looks up this block's 1-based column (i + 1) in
                    ' branchBrankDic to find which slot its branch entries belong in.
                    If isNewLine AndAlso lineNum > 1 Then

                        Dim brankNum As Integer = 0
                        Dim isFind As Boolean = False
                        If branchBrankDic.ContainsKey(lineNum) Then
                            ' Takes the first list of this line that contains the column; its
                            ' array index becomes brankNum. Nothing lists are passed over.
                            For bl As Integer = 0 To branchBrankDic(lineNum).Length - 1
                                If branchBrankDic(lineNum)(bl) IsNot Nothing Then
                                    If branchBrankDic(lineNum)(bl).Contains(i + 1) Then
                                        brankNum = bl
                                        Dim branckIndex As Integer = branchBrankDic(lineNum)(bl).IndexOf(i + 1)
                                        isFind = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        If isFind Then
                            ' Only the first non-Nothing branch entry is examined, as the Exit For
                            ' after it ends the loop; if it already sits at brankNum nothing
                            ' moves.
                            For bc As Integer = 0 To b.BranchItems.Length - 1
                                If b.BranchItems(bc) IsNot Nothing Then
                                    If brankNum = bc Then
                                        Exit For
                                    Else
                                        For Each node In CadUnitLinkTree.GetNonTubeInItemList(b.BranchItems(bc))
                                            ' A 61-slot array (0 to 60); the copy places the
                                            ' entries from bc onward starting at brankNum, leaving
                                            ' slots before brankNum as Nothing. If
                                            ' GetNonTubeInItemList returns no nodes, no copy is
                                            ' made.
                                            Dim list(60) As CadUnitLinkTree.CadNode

                                            Array.Copy(b.BranchItems, bc, list, brankNum, b.BranchItems.Length - bc)
                                            b.BranchItems = list
                                        Next
                                    End If
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    ' Only blocks whose unit is an indoor unit are counted or rearranged; other
                    ' blocks are left as they are.
                    If b.UnitItem IsNot Nothing Then
                        If b.UnitItem.ObjectType = ObjectTypeKeys.室内機 Then


                            Dim len As Integer = b.BranchItems.Length - 1
                            ' A node counts toward its line's total when _sysItemPointDic already
                            ' holds a point for it and that point's column rounds to a different
                            ' line number.
                            If isNewLine Then
                                For Each node In CadUnitLinkTree.GetNonTubeInItemList(b.UnitItem)
                                    If _sysItemPointDic.ContainsKey(node) Then
                                        Dim p = _sysItemPointDic(node)
                                        If ConvertValue.RoundUp(p.X / CadDataExportPage.ConstructionParam.LineIndoorUnitCount, 0) <> lineNum Then
                                            result(lineNum) += 1
                                        End If
                                    End If
                                Next
                            End If

                            ' Walks every branch slot; the index i2 doubles as the depth that
                            ' decides whether the unit must move down.
                            For i2 As Integer = 0 To len

                                If b.BranchItems(i2) IsNot Nothing Then
                                    If isNewLine Then
                                        For Each node In CadUnitLinkTree.GetNonTubeInItemList(b.BranchItems(i2))
                                            If _sysItemPointDic.ContainsKey(node) Then
                                                Dim p = _sysItemPointDic(node)
                                                If ConvertValue.RoundUp(p.X / CadDataExportPage.ConstructionParam.LineIndoorUnitCount, 0) <> lineNum Then
                                                    result(lineNum) += 1
                                                End If
                                            End If
                                        Next
                                    End If

                                    ' For a branch pipe the limit is 11 on both paths below;
                                    ' beyond it the unit is moved.
                                    If b.BranchItems(i2).ObjectType = ObjectTypeKeys.分岐菅 Then

                                        Dim branchLimit As Integer = 11
                                        Dim br As Branch = b.BranchItems(i2).SystemObject
                                        Dim fsuChild As FlowSelector = br.OwnerCollection.TubingSystem.Connection.FindUpperFSUnit(br, Nothing)
                                        If fsuChild IsNot Nothing Then
                                            If Not fsuChild.Master Is Nothing Then
                                                If fsuChild.Master.BranchCount = _intervals Then
                                                    branchLimit = 11
                                                End If
                                            End If
                                        End If

                                        ' newY grows by one for each 20 slots past the limit; the
                                        ' unit moves out of row 1 into a new block at (i, newY +
                                        ' 1), and row 1 keeps only the branch items.
                                        If i2 > branchLimit Then
                                            Dim newY As Integer = ConvertValue.RoundUp((i2 - branchLimit) / 20, 0)

                                            Dim bt As New BlockObject
                                            bt.UnitItem = b.UnitItem
                                            b.UnitItem = Nothing
                                            ' Goes through the shadowed Add, so the unit's entry
                                            ' in _sysItemPointDic is updated to the new point;
                                            ' Dictionary.Add throws if a block already occupies
                                            ' that point.
                                            Me.Add(New Point(i, newY + 1), bt)
                                            If CadDataExportPage._mRowBottomRow(lineNum) < newY + 1 Then
                                                CadDataExportPage._mRowBottomRow(lineNum) = newY + 1
                                            End If

                                            ' Either way the slot scan ends here; the check only
                                            ' decides whether an even line after the first also
                                            ' pushes the previous line's bottom from 1 to 3.
                                            If Not (lineNum > 1 AndAlso lineNum Mod 2 = 0 AndAlso CadDataExportPage._mRowBottomRow(lineNum - 1) = 1) Then
                                                Exit For
                                            End If
                                            CadDataExportPage._mRowBottomRow(lineNum - 1) = 3
                                            Exit For
                                        End If
                                    ElseIf b.BranchItems(i2).ObjectType = ObjectTypeKeys.ヘッダー Then
                                        Dim br As HeaderJoint = b.BranchItems(i2).SystemObject
                                        ' Headers without a shape are skipped rather than failing
                                        ' on the cast below.
                                        If br.Shape Is Nothing Then
                                            Continue For
                                        End If

                                        ' Only header shapes with 6 or 10 function points use the
                                        ' slot limit of 9; any other count never moves the unit.
                                        If CType(br.Shape, SdoShape).FunctionPoints.Count = 6 Then

                                            If i2 > 9 Then
                                                Dim newY As Integer = ConvertValue.RoundUp((i2 - 9) / 20, 0)

                                                Dim bt As New BlockObject
                                                bt.UnitItem = b.UnitItem
                                                b.UnitItem = Nothing
                                                Me.Add(New Point(i, newY + 1), bt)
                                                If CadDataExportPage._mRowBottomRow(lineNum) < newY + 1 Then
                                                    CadDataExportPage._mRowBottomRow(lineNum) = newY + 1
                                                End If

                                                If Not (lineNum > 1 AndAlso lineNum Mod 2 = 0 AndAlso CadDataExportPage._mRowBottomRow(lineNum - 1) = 1) Then
                                                    Exit For
                                                End If
                                                CadDataExportPage._mRowBottomRow(lineNum - 1) = 3
                                                Exit For
                                            End If
                                        ElseIf CType(br.Shape, SdoShape).FunctionPoints.Count = 10 Then
                                            If i2 > 9 Then
                                                Dim newY As Integer = ConvertValue.RoundUp((i2 - 9) / 20, 0)

                                                Dim bt As New BlockObject
                                                bt.UnitItem = b.UnitItem
                                                b.UnitItem = Nothing
                                                Me.Add(New Point(i, newY + 1), bt)
                                                If CadDataExportPage._mRowBottomRow(lineNum) < newY + 1 Then
                                                    CadDataExportPage._mRowBottomRow(lineNum) = newY + 1
                                                End If

                                                If Not (lineNum > 1 AndAlso lineNum Mod 2 = 0 AndAlso CadDataExportPage._mRowBottomRow(lineNum - 1) = 1) Then
                                                    Exit For
                                                End If
                                                CadDataExportPage._mRowBottomRow(lineNum - 1) = 3
                                                Exit For
                                            End If
                                        End If
                                    ElseIf b.BranchItems(i2).ObjectType = ObjectTypeKeys.電磁弁 Then
                                        Dim fs As FlowSelector = b.BranchItems(i2).SystemObject

                                        Dim l As Integer = 0
                                        ' Branch counts 4, 6, 8 and 12 give a limit of 11; 5, 7
                                        ' and every other count leave l at 0, so the unit is never
                                        ' moved for them.
                                        Select Case fs.Master.BranchCount
                                            Case 4, 6, 8
                                                l = 11
                                            Case 12
                                                l = 11
                                            Case 5
                                            Case 7
                                        End Select
                                        If l > 0 Then
                                            If i2 > l Then
                                                Dim newY As Integer = ConvertValue.RoundUp((i2 - l) / 20, 0)

                                                Dim bt As New BlockObject
                                                bt.UnitItem = b.UnitItem
                                                b.UnitItem = Nothing
                                                Me.Add(New Point(i, newY + 1), bt)
                                                If CadDataExportPage._mRowBottomRow(lineNum) < newY + 1 Then
                                                    CadDataExportPage._mRowBottomRow(lineNum) = newY + 1
                                                End If

                                                If Not (lineNum > 1 AndAlso lineNum Mod 2 = 0 AndAlso CadDataExportPage._mRowBottomRow(lineNum - 1) = 1) Then
                                                    Exit For
                                                End If
                                                CadDataExportPage._mRowBottomRow(lineNum - 1) = 3
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                        End If
                    End If

                End If
            Next

            ' Any line with more than 10 counted nodes gets a deeper bottom row: an even line
            ' after the first raises the previous line from 1 to 3, any other line raises itself
            ' from 1 to 2. Values already above 1 are kept.
            For Each linenum In result.Keys
                If result(linenum) > 10 Then

                    If linenum > 1 AndAlso linenum Mod 2 = 0 Then
                        If CadDataExportPage._mRowBottomRow(linenum - 1) = 1 Then
                            CadDataExportPage._mRowBottomRow(linenum - 1) = 3
                        End If
                    Else
                        If CadDataExportPage._mRowBottomRow(linenum) = 1 Then
                            CadDataExportPage._mRowBottomRow(linenum) = 2
                        End If
                    End If
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' ブロック位置の移動
        ''' </summary>
        ''' <param name="type"></param>
        Private Sub MoveBlockPoint(type As BlockMoveTypes)
            ' Point is a structure, so each step builds a new Point and replaces
            ' _currentBlockPoint instead of changing one coordinate in place.
            Select Case type
                Case BlockMoveTypes.Up
                    _currentBlockPoint = New Point(_currentBlockPoint.X, _currentBlockPoint.Y - 1)
                Case BlockMoveTypes.Down
                    _currentBlockPoint = New Point(_currentBlockPoint.X, _currentBlockPoint.Y + 1)
                Case BlockMoveTypes.Left
                    _currentBlockPoint = New Point(_currentBlockPoint.X - 1, _currentBlockPoint.Y)
                Case BlockMoveTypes.Right
                    _currentBlockPoint = New Point(_currentBlockPoint.X + 1, _currentBlockPoint.Y)
            End Select
        End Sub


        ''' <summary>
        ''' Records the key as the grid point of the unit and of each non-Nothing branch item before
        ''' storing the block; an item added again under another key has its point overwritten.
        ''' Being Shadows, this runs only when called through a BlockCollection reference, not
        ''' through a Dictionary reference. value.BranchItems must not be Nothing.
        ''' </summary>
        Protected Shadows Sub Add(key As Point, value As BlockObject)
            If value.UnitItem IsNot Nothing Then
                If Not _sysItemPointDic.ContainsKey(value.UnitItem) Then
                    _sysItemPointDic.Add(value.UnitItem, key)
                Else
                    _sysItemPointDic(value.UnitItem) = key
                End If
            End If
            ' Every non-Nothing branch item is mapped to the same point as its block.
            For bc As Integer = 0 To value.BranchItems.Length - 1
                If value.BranchItems(bc) IsNot Nothing Then

                    If Not _sysItemPointDic.ContainsKey(value.BranchItems(bc)) Then
                        _sysItemPointDic.Add(value.BranchItems(bc), key)
                    Else
                        _sysItemPointDic(value.BranchItems(bc)) = key
                    End If
                End If
            Next
            MyBase.Add(key, value)
        End Sub

        ''' <summary>
        ''' Drops the index entries of the block's unit and branch items by item, whatever point
        ''' they were last mapped to, so an item re-added under another key loses that newer mapping
        ''' too.
        ''' </summary>
        Protected Shadows Sub Remove(key As Point)
            If ContainsKey(key) Then
                Dim v As BlockObject = Me.Item(key)
                If v.UnitItem IsNot Nothing Then
                    If _sysItemPointDic.ContainsKey(v.UnitItem) Then
                        _sysItemPointDic.Remove(v.UnitItem)
                    End If
                End If
                For bc As Integer = 0 To v.BranchItems.Length - 1
                    If v.BranchItems(bc) IsNot Nothing Then
                        If _sysItemPointDic.ContainsKey(v.BranchItems(bc)) Then
                            _sysItemPointDic.Remove(v.BranchItems(bc))
                        End If
                    End If
                Next
            End If
            ' Runs even when the key is absent; Dictionary.Remove then returns False without
            ' throwing.
            MyBase.Remove(key)
        End Sub
    End Class
#End Region


#Region "ツリー構造への変換"
    ''' <summary>
    ''' CadNodeのシンプル版
    ''' </summary>
    Public Class CadNodeSimple
        ''' <summary>
        ''' Node type from ObjectTypeKeys, used alongside Shape to identify the drawn object.
        ''' </summary>
        Public Property ObjectType As ObjectTypeKeys
        Public Property Shape As Belnedex.DrawingObjects.SdoShape
        ''' <summary>
        ''' InItems and OutItems hold the neighbouring nodes, giving a graph that can be walked in
        ''' both directions.
        ''' </summary>
        Public Property InItems As List(Of CadNodeSimple)
        Public Property OutItems As List(Of CadNodeSimple)

        Public Sub New(objectType As ObjectTypeKeys, shape As SdoShape)

            Me.ObjectType = objectType
            Me.Shape = shape
            ' Both lists start empty, so callers can add links at once without a Nothing check.
            InItems = New List(Of CadNodeSimple)
            OutItems = New List(Of CadNodeSimple)

        End Sub

    End Class

#End Region


#Region "FlexAirUnitGroupData"


    ''' <summary>
    ''' Per-group settings with defaults of individual control, an empty name and no connecting
    ''' line.
    ''' </summary>
    Public Class FlexAirUnitGroupData
        Public Property State As GroupControlStats = GroupControlStats.Individual
        Public Property Name As String = ""
        Public Property DrawLineType As GroupLineType = GroupLineType.None
        Public Sub New()

        End Sub
    End Class
#End Region
End Class
