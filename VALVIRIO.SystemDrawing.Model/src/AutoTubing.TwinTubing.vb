' Draws refrigerant tubing from the first outdoor unit to either two indoor units (twin) or any
' other count, handled as two pairs (double twin). The method works out two return heights near
' the outdoor unit and orders the indoor units into pairs by X and Y. It places one branch at the
' midpoint of each pair, adds a main branch joining the pairs in the double case, and finally
' links everything back to the outdoor unit's riser. Every tube is built the same way: add a Tube,
' add a right-angle polyline, link each to the other through Tag and Shape, initialise it as
' refrigerant piping, then add vertices and refresh.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing

Partial Public Class AutoTubing
#Region "双子配管自動配管"
    ''' <summary>
    ''' Nothing is drawn if the indoor range's Top is greater than the outdoor range's Bottom; the
    ''' method warns and returns before any tube exists.
    ''' </summary>
    Protected Sub TwinAndDoubleTwinAutoTubing()
        Dim i As Integer
        Dim IUDouble As Integer '室内機の台数(0:twin,1:doubletwin)
        Dim IURightNo(1, 1) As Integer  '右側の室内機No(0,0:twin,0:doubletwin)
        Dim iuPoint(1) As SdoPoint     '室内機座標
        Dim p As SdoPoint
        Dim t As Tube   '配管オブジェクト
        Dim pls As SdoPolylineShape   '台座図ライン
        Dim ouTopReturn As Double   '上側のリターン高さ
        Dim ouBottomReturn As Double    '下側のリターン高さ
        Dim ou As OutdoorUnit   '室外機オブジェクト
        Dim YValue As SortedList(Of Double, Double) '主ブランチと液配管を重ねないためのリスト
        Dim iu As IndoorUnit    '左上の室内機オブジェクト
        Dim iuMiddleNo As Integer
        Dim iuLength As Double
        Dim tmpLength As Double
        Dim iuR As SdoRectRegion
        Dim branch As Branch
        Dim branchShape As SdoShape
        Dim Vertecies As List(Of SdoImageShape)
        Dim branchPoint As Double
        Dim branchPoint1 As Double
        '定数
        Const BranchOffset2 As Double = 200
        ' Passed to every AddRightAnglePolylineShape call in this method.
        Const TowShift As Integer = 1

        ' Row 0 of IURightNo holds the first pair and row 1 the second pair; 9 marks an index not
        ' yet assigned.
        IUDouble = 0
        IURightNo(0, 0) = 9
        IURightNo(0, 1) = 9
        IURightNo(1, 0) = 9
        IURightNo(1, 1) = 9

        ' Any count other than exactly 2 takes the double-twin path and reads a second pair from
        ' row 1.
        If _ts.IndoorUnits.GetIndoorUnits.Count <> 2 Then IUDouble = 1
        If _iuRangeRect.Top > _ouRangeRect.Bottom Then
            MessageBox.Show _
                ("室内機が室外機より上に配置されているので、自動配管を実行できません。", _
                 Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ou = _ts.OutdoorUnits.First
#Region "リターンの高さ"
        ' When the two ranges touch, the bottom return sits _returnOffset5 past the outdoor range.
        ' Otherwise both returns are measured from the outdoor unit's pin, with the top return a
        ' further _returnOffset10 below the bottom one.
        If _iuRangeRect.Top = _ouRangeRect.Bottom Then
            '室内機が2階、室外機が1階にある場合
            '上リターンのY座標
            ouTopReturn = ou.Shape.Pin.Y - _returnOffset10 + _ouOffsetY
            '下リターンのY座標
            ouBottomReturn = _ouRangeRect.Bottom + _returnOffset5
        Else
            ouBottomReturn = ou.Shape.Pin.Y - _returnOffset10 + _ouOffsetY
            ouTopReturn = ouBottomReturn - _returnOffset10
        End If
#End Region


        ' First tube: a vertical riser from the outdoor pin to the bottom return height. The final
        ' horizontal run of the method ends at this riser's lower vertex.
        t = _ts.Tubes.Add()
        pls = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(TowShift)
        pls.Tag = t

        t.Shape = pls
        _ts.InitializeSpgSdoPolylineShape(pls, GlobalModule.InputModeTypes.冷媒配管, 0)
        pls.Vertexes.Add(ou.Shape.Pin)
        p = New SdoPoint(ou.Shape.Pin.X, ouBottomReturn)
        pls.Vertexes.Add(p)
        pls.Refresh()
        ' Keyed by X. ContainsKey is checked before each Add because SortedList.Add throws on a
        ' duplicate key.
        YValue = New SortedList(Of Double, Double)
        With YValue
            YValue.Clear()
            If Not YValue.ContainsKey(p.X) Then
                .Add(p.X, p.Y)
            End If
        End With
        '室内機2台　縦置き布設のリターン配管の配置
#Region "2台ある室内機のの右上の座標及び左上と右上のY値を求める"
        ' Picks the unit with the smallest X, breaking ties by the larger Y, as the first unit of
        ' pair 0. Despite the comments, this is the leftmost unit.
        iu = _ts.IndoorUnits.GetIndoorUnits.Item(0)
        IURightNo(0, 0) = 0

        For i = 1 To _ts.IndoorUnits.GetIndoorUnits.Count - 1
            If _ts.IndoorUnits.GetIndoorUnits(i).Shape.Pin.X < _
               iu.Shape.Pin.X Or _
               (_ts.IndoorUnits.GetIndoorUnits(i).Shape.Pin.X = _
               iu.Shape.Pin.X And _
                _ts.IndoorUnits.GetIndoorUnits(i).Shape.Pin.Y > _
                iu.Shape.Pin.Y) Then

                iu = _ts.IndoorUnits.GetIndoorUnits(i)
                IURightNo(0, 0) = i
            End If
        Next
#End Region
#Region "室内機間で最短のm値を求める"
        ' The partner is the nearest other unit by point distance, with ties going to the larger
        ' Y. Zero distances are skipped, so a unit sharing the same pin is never chosen. If every
        ' other unit shares the pin, the partner index stays equal to the first.
        iuLength = Double.MaxValue
        tmpLength = 0
        IURightNo(0, 1) = IURightNo(0, 0)

        For Each targetIu As IndoorUnit In _ts.IndoorUnits.GetIndoorUnits
            tmpLength = SdoTools.GetPointDistance(iu.Shape.Pin, targetIu.Shape.Pin)
            If tmpLength > 0 Then   '2点間の距離がゼロより大きい場合
                If tmpLength < iuLength Then '短い
                    iuLength = tmpLength
                    IURightNo(0, 1) = _ts.IndoorUnits.GetIndoorUnits.IndexOf(targetIu)
                ElseIf tmpLength = iuLength AndAlso _
                       targetIu.Shape.Pin.Y > _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(0, 1)).Shape.Pin.Y Then    '同じ
                    IURightNo(0, 1) = _ts.IndoorUnits.GetIndoorUnits.IndexOf(targetIu)
                End If
            End If
        Next
#End Region
        If IUDouble = 1 Then
#Region "Double Twinの場合(最上段とそれ以外で分ける)"
            'twin type Doubleの時
            For i = 0 To _ts.IndoorUnits.GetIndoorUnits.Count - 1
                ' The two units not in pair 0 fill row 1 in list order. Any further units
                ' overwrite slot (1,1).
                If i <> IURightNo(0, 0) And i <> IURightNo(0, 1) Then
                    If IURightNo(1, 0) = 9 Then
                        IURightNo(1, 0) = i
                    Else
                        IURightNo(1, 1) = i
                    End If
                End If
            Next

            '上段の座標を求める
            If _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(1, 0)).Shape.Pin.X > _
               _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(1, 1)).Shape.Pin.X Or _
               (_ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(1, 0)).Shape.Pin.X = _
               _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(1, 1)).Shape.Pin.X And _
               _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(1, 0)).Shape.Pin.Y < _
               _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(1, 1)).Shape.Pin.Y) Then
                ' Swap so that slot (1,0) holds the smaller X, with ties going to the larger Y,
                ' matching the ordering of pair 0. For example, X=500 in (1,0) and X=300 in (1,1)
                ' are exchanged.
                iuMiddleNo = IURightNo(1, 0)
                IURightNo(1, 0) = IURightNo(1, 1)
                IURightNo(1, 1) = iuMiddleNo
            End If
#End Region
        End If

        ' Rectangle spanning pair 0 horizontally, padded by _returnOffset10. Both Y bounds are
        ' taken from the smaller pin Y of the pair.
        iuR = New SdoRectRegion(0, 0, Double.MaxValue, Double.MaxValue)
        iuR.X1 = _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(0, 0)).Shape.Pin.X - _returnOffset10
        iuR.Y1 = If(_ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(0, 0)).Shape.Pin.Y < _
                    _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(0, 1)).Shape.Pin.Y, _
                    _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(0, 0)).Shape.Pin.Y, _
                    _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(0, 1)).Shape.Pin.Y) - _
                 _returnOffset10
        iuR.X2 = _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(0, 1)).Shape.Pin.X + _returnOffset10
        iuR.Y2 = If(_ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(0, 0)).Shape.Pin.Y < _
                    _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(0, 1)).Shape.Pin.Y, _
                    _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(0, 0)).Shape.Pin.Y, _
                    _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(0, 1)).Shape.Pin.Y) + _
                 _returnOffset10
        iuR.Optimize()
        branch = Nothing
        branchShape = Nothing
        Vertecies = New List(Of SdoImageShape)
        ' One pass per pair: a single pass for twin, two passes for double twin. Each pair branch
        ' is appended to Vertecies, so pair 0 is item 0 and pair 1 is item 1.
        For i = 0 To IUDouble
            ' The branch sits midway between the pair at the larger pin Y plus _returnOffset10
            ' minus _iuOffsetY. For example, pins at (1000,2000) and (1600,2200) give X=1300 and
            ' Y=2200+_returnOffset10-_iuOffsetY.
            branchPoint1 = Math.Max(_ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(i, 0)).Shape.Pin.Y, _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(i, 1)).Shape.Pin.Y)
            iuPoint(i) = New SdoPoint((_ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(i, 0)).Shape.Pin.X + _
                               _ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(i, 1)).Shape.Pin.X) / 2, branchPoint1 + _returnOffset10 - _iuOffsetY)

            ' InitialBranch is expected to assign branchShape, which was Nothing before the first
            ' pass; the next line refreshes it.
            InitialBranch(True, New SdoPoint(iuPoint(i).X, iuPoint(i).Y), branch,
                          branchShape, _ts.OutdoorUnits.Typical.MasterDivision.BranchSeriesKeyForOther, False)
            branchShape.Refresh()
            Vertecies.Add(branchShape)
            t = _ts.Tubes.Add()
            pls = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(TowShift)
            pls.Tag = t

            t.Shape = pls
            _ts.InitializeSpgSdoPolylineShape(pls, GlobalModule.InputModeTypes.冷媒配管, 0)
            ' First unit's tube: down from its pin to the branch height, then across to the
            ' branch's first function point.
            pls.Vertexes.Add(_ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(i, 0)).Shape.Pin)
            pls.Vertexes.Add(_ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(i, 0)).Shape.Pin.X, _
                             branchPoint1 + _returnOffset10 - _iuOffsetY)
            pls.Vertexes.Add(branchShape.FunctionPoints.Item(0).Location)
            pls.Refresh()

            t = _ts.Tubes.Add()
            pls = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(TowShift)
            pls.Tag = t

            t.Shape = pls
            _ts.InitializeSpgSdoPolylineShape(pls, GlobalModule.InputModeTypes.冷媒配管, 0)
            ' Second unit's tube mirrors the first, running from the branch across to the unit's X
            ' and then up to its pin.
            pls.Vertexes.Add(branchShape.FunctionPoints.Item(0).Location)
            pls.Vertexes.Add(_ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(i, 1)).Shape.Pin.X, _
                             branchPoint1 + _returnOffset10 - _iuOffsetY)
            pls.Vertexes.Add(_ts.IndoorUnits.GetIndoorUnits.Item(IURightNo(i, 1)).Shape.Pin)
            pls.Refresh()
        Next
#Region "主ブランチの配管ルート1(斜め配管)2本"
        branchPoint = 0
        ' For double twin, the main branch sits 200 to the right of pair 0's midpoint on the top
        ' return line and becomes Vertecies item 2. For twin, no main branch is made and the drop
        ' to the bottom return starts straight at pair 0's midpoint X.
        If IUDouble <> 0 Then
            branchPoint = iuPoint(0).X + BranchOffset2
            InitialBranch(True, _
                          New SdoPoint(branchPoint, ouTopReturn), _
                          branch, branchShape, _ts.OutdoorUnits.Typical.MasterDivision.BranchSeriesKeyForOther, False)

            Vertecies.Add(branchShape)
        Else
            branchPoint = iuPoint(0).X
        End If


        If IUDouble <> 0 Then
            ' Each pair branch gets a vertical tube down to the top return line at its own
            ' midpoint X.
            For i = 0 To IUDouble

                t = _ts.Tubes.Add()
                pls = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(TowShift)
                pls.Tag = t

                t.Shape = pls
                _ts.InitializeSpgSdoPolylineShape(pls, GlobalModule.InputModeTypes.冷媒配管, 0)
                pls.Vertexes.Add(Vertecies.Item(i).FunctionPoints.Item(0).Location)
                p = New SdoPoint(iuPoint(i).X, ouTopReturn)
                pls.Vertexes.Add(p)
                pls.Refresh()

                With YValue
                    If Not .ContainsKey(p.X) Then
                        .Add(p.X, p.Y)
                    End If
                End With
            Next

            t = _ts.Tubes.Add()
            pls = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(TowShift)
            pls.Tag = t


            t.Shape = pls
            _ts.InitializeSpgSdoPolylineShape(pls, GlobalModule.InputModeTypes.冷媒配管, 0)
            ' These two tubes join pair 0's drop point and pair 1's drop point through the main
            ' branch along the top return line.
            pls.Vertexes.Add(iuPoint(0).X, ouTopReturn)
            pls.Vertexes.Add(Vertecies.Item(2).FunctionPoints.Item(0).Location)
            pls.Refresh()
            t = _ts.Tubes.Add()     '水平配管
            pls = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(TowShift)
            pls.Tag = t


            t.Shape = pls
            _ts.InitializeSpgSdoPolylineShape(pls, GlobalModule.InputModeTypes.冷媒配管, 0)

            pls.Vertexes.Add(Vertecies.Item(2).FunctionPoints.Item(0).Location)
            pls.Vertexes.Add(iuPoint(1).X, ouTopReturn)
            pls.Refresh()
        End If

        t = _ts.Tubes.Add()
        pls = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(TowShift)
        pls.Tag = t

        t.Shape = pls
        _ts.InitializeSpgSdoPolylineShape(pls, GlobalModule.InputModeTypes.冷媒配管, 0)

        ' The drop to the bottom return starts at the main branch for double twin and at the only
        ' pair branch for twin, landing at branchPoint. For example, a pair 0 midpoint of 1300
        ' gives a landing at X=1500 for double twin and X=1300 for twin.
        If IUDouble <> 0 Then
            pls.Vertexes.Add(Vertecies.Item(2).FunctionPoints.Item(0).Location)
        Else
            pls.Vertexes.Add(Vertecies.Item(0).FunctionPoints.Item(0).Location)
        End If

        pls.Vertexes.Add(branchPoint, ouBottomReturn)
        pls.Refresh()
#End Region

#Region "主ブランチへ縦方向に立ち上がる部分"
        ' The horizontal run along the bottom return from branchPoint to the outdoor unit's X
        ' closes the route by meeting the lower end of the first riser.
        t = _ts.Tubes.Add()
        pls = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(TowShift)
        pls.Tag = t

        t.Shape = pls
        _ts.InitializeSpgSdoPolylineShape(pls, GlobalModule.InputModeTypes.冷媒配管, 0)
        pls.Vertexes.Add(branchPoint, ouBottomReturn)
        pls.Vertexes.Add(ou.Shape.Pin.X, ouBottomReturn)
        pls.Refresh()
#End Region

    End Sub
#End Region

End Class
