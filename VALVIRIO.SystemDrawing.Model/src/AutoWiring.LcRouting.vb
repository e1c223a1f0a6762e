' Orders the controller-wiring route for one floor as a list of shapes: the floor's first outdoor
' unit, then the floor's indoor units row by row. The routing function filters units by floor and
' finds the master through GetMaster. It then asks GetDeadEndLineNo which row numbers are dead
' ends. Finally it walks the rows from highest Y to lowest in a serpentine order. IsHeadderLC
' classifies an indoor unit by its group-control setting.
Imports Belnedex.DrawingObjects

Partial Public Class AutoWiring

#Region "LCのルーティング"
    ''' <summary>
    ''' Returns an empty list whenever routing cannot proceed: there are no outdoor or indoor units
    ''' on the floor, or no master is found, or alwayStartLeft is set and either drawMode is nonzero
    ''' or the master's fan power text for the document cycle is empty.
    ''' </summary>
    Private Function GetRootingListForLC(ByVal floorKey As Integer, Optional ByVal alwayStartLeft As Boolean = False, Optional ByVal drawMode As Integer = 0, Optional ByVal includeRiserAtIndoors As Boolean = False) As List(Of SdoShape)
        '室内機が全て上にあるか下にあるかでuターンの場所を決定する
        Dim IduTopRight As Boolean
        ' Each flag is true only when the outdoor unit lies strictly beyond every indoor unit in
        ' Y, above or below; their Or is passed to GetDeadEndLineNo.
        Dim IduBottomRight As Boolean

        '戻り値のリスト
        Dim res As New List(Of SdoShape)

        '室内機接続のLCを分けておく
        Dim iduLc As New List(Of SdoShape)

        '室外機群の取得
        Dim odus As List(Of OutdoorUnit) = _ts.OutdoorUnits.Where(Function(o) o.FloorKey = floorKey).ToList()
        If odus.Count = 0 Then Return res

        '室外機LCはすべて同じ場所にあるからシェイプを返してあげればいい
        Dim StartPointOduLc As SdoShape = odus.First().Shape

        Dim iduLcs As List(Of SdoShape) = (From query In _ts.IndoorUnits
                                           Where query.FloorKey = floorKey
                                           Select CType(query.Shape, SdoShape)).ToList()
        If iduLcs.Count = 0 Then Return res

        If alwayStartLeft Then
            If drawMode <> 0 Then Return res
            Dim firstIdu As IndoorUnit = CType(iduLcs.First().Tag, IndoorUnit)
            If firstIdu.Master(False) IsNot Nothing AndAlso String.IsNullOrEmpty(firstIdu.Master(False).FanPowerText(_ts.Document.Properties.Cycle)) Then Return res
        End If

        'UターンするY座標を決定する
        'LCが下の場合
        IduBottomRight = StartPointOduLc.Pin.Y > iduLcs.Max(Function(shape) shape.Pin.Y)
        'LCが上の場合
        IduTopRight = StartPointOduLc.Pin.Y < iduLcs.Min(Function(shape) shape.Pin.Y)

        'とりあえず、親機の探索
        Dim masterOdu As SdoShape = GetMaster(iduLcs)
        If masterOdu Is Nothing Then Return res

        '室外機と室内機のシェイプを保管
        res.Add(StartPointOduLc)
        iduLc.AddRange(iduLcs)
        ' Pairs each indoor shape with its converted pin. The query is lazy, so the conversion
        ' runs again each time it is enumerated, including once per row in rowPoints.
        Dim iduLcPoints = From query In iduLc
                          Select Shape = query, Location = GetConvertBlockLineSdoPoint(query.Pin, False)

        'スタートポイント
        Dim firstLcPin As SdoPoint = GetConvertBlockLineSdoPoint(StartPointOduLc.Pin, True)
        Dim MasterLcPin As SdoPoint = GetConvertBlockLineSdoPoint(masterOdu.Pin, True)

        '行き止まり配管は最初から左からスタートすることを基本とする
        'まずは便宜上、左からスタート
        '行き止まり配管の段番号を取得する
        Dim DeadEndNos As List(Of Integer) = GetDeadEndLineNo(firstLcPin, MasterLcPin, IduBottomRight Or IduTopRight)

        'グルーピングして上下の座標をリストアップする
        Dim ys As List(Of Double) = iduLcPoints.GroupBy(Function(pair) pair.Location.Y) _
                                               .OrderByDescending(Function(grp) grp.Key) _
                                               .Select(Function(grp) grp.Key).ToList()

        '親機が含まれる列を確認する
        Dim MasterIndex As Integer = 0
        ' IndexOf gives the master's position in ys, where 0 is the highest row, or -1 when its
        ' converted Y matches no indoor row.
        MasterIndex = ys.IndexOf(MasterLcPin.Y)

        '行き止まりかどうか
        Dim DeadEndCheck As Boolean = DeadEndNos.Contains(MasterIndex)

        Dim newLines As New List(Of System.Drawing.Point)

        '上下を考慮してルーティング 
        Dim i As Integer = 0
        For Each s In iduLcPoints.GroupBy(Function(pair) pair.Location.Y) _
                                 .OrderByDescending(Function(grp) grp.Key)

            Dim location_sdotbWizShape As List(Of SdoShape) = Nothing
            Dim rowPoints = From value In iduLcPoints Where value.Location.Y = s.Key

            ' Even rows run by ascending X and odd rows by descending X, so three rows go
            ' left-to-right, right-to-left, left-to-right. DeadEndCheck is fixed before the loop,
            ' so when it is set it inverts every row.
            Dim LeftStart As Boolean = (i Mod 2 = 0)
            '親機がある段かつ行き止まりの場合反転
            If DeadEndCheck = True Then
                If LeftStart = True Then
                    LeftStart = False
                Else
                    LeftStart = True
                End If
            End If

            If LeftStart = True Then
                location_sdotbWizShape = (From value In rowPoints
                                          Order By value.Location.X
                                          Select value.Shape).ToList()
            Else
                location_sdotbWizShape = (From value In rowPoints
                                          Order By value.Location.X Descending
                                          Select value.Shape).ToList()
            End If

            For Each shape In location_sdotbWizShape
                res.Add(shape)
            Next
            i += 1
        Next

        'Return Results
        Return res
    End Function

#End Region

#Region "便宜上"

    ''' <summary>
    ''' 室内機LCがヘッダーまたは個別制御の室内機かどうかを判定する
    ''' </summary>
    Private Function IsHeadderLC(ByVal shape As SdoShape) As Boolean
        ' True for Header or Individual group control; the Tag must hold an IndoorUnit or the cast
        ' throws.
        Return CType(shape.Tag, IndoorUnit).GroupControl = GlobalModule.GroupControlStats.Header OrElse
                CType(shape.Tag, IndoorUnit).GroupControl = GlobalModule.GroupControlStats.Individual
    End Function

#End Region

End Class
