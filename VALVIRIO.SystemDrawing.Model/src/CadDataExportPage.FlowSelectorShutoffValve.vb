' Builds the shapes for reducers, flow selectors and shutoff valves on an SdoPage during CAD
' export. Each Add function creates a fixed-size rectangle at the origin and gives it two function
' points. It then sets its pin type and pin to place it at the requested point, and refreshes it
' so its WorkDatas region can be used to position labels, wiring polylines and icons. The branch
' variants put the model name in a text with a leader line to the rectangle's corner. The
' indoor-unit variants route power wiring to the indoor unit shape when ViewWiring is set and put
' the labels to the left. Every flow selector and shutoff valve routine ends by calling
' addFsSvOptionaIcon and addFsSvLeakDetector, passing False in the indoor-unit layouts.
Imports Belnedex.ExBook.Common.Setting
Imports Belnedex.Win.Drawing
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Partial Public Class CadDataExportPage

    ''' <summary>
    ''' 絞りインスタンスの生成
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="pt">配置するピン点</param>
    ''' <param name="layerKey">レイヤー名</param>
    ''' <param name="isBranch">分岐についてているか否か</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddReducer(page As SdoPage, pt As SdoPoint, layerKey As String, isBranch As Boolean) As SdoShape
        ' A 12 by 12 square whose function points sit 6 units in from one edge: on a branch they
        ' are (0,6) and (12,6), a horizontal pair across the square, and otherwise (6,12) and
        ' (6,0), a vertical pair.
        Dim size As New SdoSize(12, 12)
        Dim shape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(size.Width, size.Height))
        InitializeShape(shape, layerKey)
        If isBranch Then
            shape.FunctionPoints.Add(0, 0, size.Height - 6)
            shape.FunctionPoints.Add(0, size.Width, size.Height - 6)
        Else
            shape.FunctionPoints.Add(0, size.Width - 6, size.Height)
            shape.FunctionPoints.Add(0, size.Width - 6, 0)
        End If
        ' CenterMiddle makes pt the centre of the square, so the reducer is centred on the pin
        ' point it is given.
        shape.PinType = SdoShapePinTypes.CenterMiddle
        shape.Pin = pt
        shape.Refresh()

        Return shape
    End Function

    ''' <summary>
    ''' フローセレクターインスタンスの生成
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="pt">配置するピン点</param>
    ''' <param name="layerKey">レイヤー名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddFlowSelectorWithBranch(page As SdoPage, pt As SdoPoint, layerKey As String, sl As FlowSelector) As SdoShape
        ' A 24 by 24 square with function points at (0,18) and (24,18); CenterBottom puts pt at
        ' the middle of the bottom edge, unlike the reducer, which is centred on pt.
        Dim size As New SdoSize(24, 24)
        Dim shape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(size.Width, size.Height))
        InitializeShape(shape, layerKey)
        shape.FunctionPoints.Add(0, 0, size.Height - 6)
        shape.FunctionPoints.Add(0, size.Width, size.Height - 6)
        shape.PinType = SdoShapePinTypes.CenterBottom
        shape.Pin = pt
        ' Refresh comes before the label code because the label position and its leader line are
        ' read from shape.WorkDatas.GetRectRegion.
        shape.Refresh()

        Dim mt As SdoTextShape = Nothing
        ' Without a master record no model name label is drawn, but the option icons below are
        ' still handled.
        If sl.Master IsNot Nothing Then
            ' The text is placed at an offset of -100 in both X and Y from the square's centre,
            ' and its leader line has one point, the square's X1,Y1 corner.
            mt = page.Shapes.AddText(New SdoPoint(shape.WorkDatas.GetRectRegion.Center.X - 100,
                                                  shape.WorkDatas.GetRectRegion.Center.Y - 100), sl.Master.ModelName)
            InitializeShape(mt, layerKey)
            mt.PinType = SdoShapePinTypes.CenterMiddle
            mt.TextFontName = _textFontName
            mt.TextFontHeight = 15
            mt.Angle = 0
            mt.TextDrawerLineDraw = True
            mt.TextDrawerLineWidth = 0.1
            mt.TextDrawerLinePrintWidth.Items.Clear()
            mt.TextDrawerLinePoints = New SdoPointCollection
            With mt.TextDrawerLinePoints
                .Add(New SdoPoint(shape.WorkDatas.GetRectRegion.X1, shape.WorkDatas.GetRectRegion.Y1))
                mt.Refresh()
            End With
        End If

        ' The default isUpperSide of True puts the option icons in a row past the square's Y edge,
        ' starting at its left side.
        addFsSvOptionaIcon(page, shape, sl)
        addFsSvLeakDetector(page, shape, sl)

        Return shape
    End Function

    Private Function AddFlowSelectorWithInDoorUnits(page As SdoPage, pt As SdoPoint, layerKey As String, sl As FlowSelector, iuShape As SdoShape) As SdoShape
        ' A 38 by 46 rectangle centred on pt, with both function points on the line x = 8, one at
        ' each of the top and bottom edges.
        Dim size As New SdoSize(38, 46)
        Dim shape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(size.Width, size.Height))
        InitializeShape(shape, layerKey)
        shape.FunctionPoints.Add(0, 8, size.Height)
        shape.FunctionPoints.Add(0, 8, 0)
        shape.PinType = SdoShapePinTypes.CenterMiddle
        shape.Pin = pt
        shape.Refresh()

        Dim mt As SdoTextShape = Nothing

        '20170828
        Dim lineLayerName = AbLineLayerName
        ' For Series3 with wiring shown, a first polyline runs from the right edge at centre Y +
        ' 10 across to the indoor unit's pin X and then to its Y2, and gets a five-wire mark.
        ' lineLayerName stays switched after this block, so the second polyline below also goes on
        ' SingleFS3WireLayerName.
        If sl.Master.SeriesKey = FsSeriesKey.Series3 AndAlso ViewWiring Then
            '単独fs3機種のときは、電源AB線レイヤーはLAYER006ののレイヤーに描く。
            lineLayerName = SingleFS3WireLayerName
            Dim vWirePolyline = page.Shapes.AddPolyline()
            Dim listWirePt As New List(Of SdoPoint)
            listWirePt.Add(New SdoPoint(shape.WorkDatas.GetRectRegion.X2,
                                        shape.WorkDatas.GetRectRegion.Center.Y + 10))
            listWirePt.Add(New SdoPoint(iuShape.Pin.X,
                                        shape.WorkDatas.GetRectRegion.Center.Y + 10))
            listWirePt.Add(New SdoPoint(iuShape.Pin.X,
                                        iuShape.WorkDatas.GetRectRegion.Y2))
            ' ProcessPointList gets both shapes and the point list before the vertices are copied
            ' into the polyline, so the list as it stands after this call is what gets drawn.
            ProcessPointList(shape, iuShape, listWirePt)

            vWirePolyline.Vertexes.AddRange(listWirePt)
            InitializeShape(vWirePolyline, lineLayerName)
            vWirePolyline.Refresh()

            '電源AB線を書く//書く位置を変更する
            Dim wirekey As WireTypeKeys = WireTypeKeys.五本
            ' The five-wire mark sits at the polyline region's centre X, on the same Y + 10 line
            ' as the horizontal run.
            AddMarkForPowerSupplyWiring(page, New SdoPoint(vWirePolyline.WorkDatas.GetRectRegion.Center.X, shape.WorkDatas.GetRectRegion.Center.Y + 10), wirekey, lineLayerName, False)
        End If

        If ViewWiring Then
            Dim vWirePolyline = page.Shapes.AddPolyline()
            Dim listWirePt As New List(Of SdoPoint)

            ' Series1, Series4 and Series5 run the line from 3 units inside the left edge: (X1+3,
            ' Y2), then (X1+3, indoor Y1 - 10), then (indoor pin X + 26, indoor Y1). Every other
            ' series, Series3 included, runs from the right edge at centre Y - 10 across to indoor
            ' pin X - 15 and on to the indoor unit's Y2.
            If sl.Master.SeriesKey = FsSeriesKey.Series4 OrElse sl.Master.SeriesKey = FsSeriesKey.Series1 _
                OrElse sl.Master.SeriesKey = FsSeriesKey.Series5 Then
                'FS１，FS４，FS5ABの系は黄銅色レイヤ
                '電源AB線はFS位置から直接室内機位置に接続する。
                listWirePt.Add(New SdoPoint(shape.WorkDatas.GetRectRegion.X1 + 3,
                                            shape.WorkDatas.GetRectRegion.Y2))
                listWirePt.Add(New SdoPoint(shape.WorkDatas.GetRectRegion.X1 + 3,
                                            iuShape.WorkDatas.GetRectRegion.Y1 - 10))
                listWirePt.Add(New SdoPoint(iuShape.Pin.X + 26,
                                            iuShape.WorkDatas.GetRectRegion.Y1))
                ProcessPointList(shape, iuShape, listWirePt)

                vWirePolyline.Vertexes.AddRange(listWirePt)
                InitializeShape(vWirePolyline, lineLayerName)
            Else
                listWirePt.Add(New SdoPoint(shape.WorkDatas.GetRectRegion.X2,
                                            shape.WorkDatas.GetRectRegion.Center.Y - 10))
                listWirePt.Add(New SdoPoint(iuShape.Pin.X - 15,
                                            shape.WorkDatas.GetRectRegion.Center.Y - 10))
                listWirePt.Add(New SdoPoint(iuShape.Pin.X - 15,
                                            iuShape.WorkDatas.GetRectRegion.Y2))
                ProcessPointList(shape, iuShape, listWirePt)

                vWirePolyline.Vertexes.AddRange(listWirePt)
                InitializeShape(vWirePolyline, lineLayerName)
            End If

            vWirePolyline.Refresh()

            ' Series3 gets a three-wire mark on this Y - 10 line, so it ends up with both the
            ' five-wire and the three-wire lines; series other than 1, 3, 4 and 5 get the polyline
            ' but no mark or label.
            If sl.Master.SeriesKey = FsSeriesKey.Series3 Then
                Const wirekey As WireTypeKeys = WireTypeKeys.三本
                AddMarkForPowerSupplyWiring(page, New SdoPoint(vWirePolyline.WorkDatas.GetRectRegion.Center.X, shape.WorkDatas.GetRectRegion.Center.Y - 10), wirekey, lineLayerName, False)
            ElseIf sl.Master.SeriesKey = FsSeriesKey.Series4 OrElse sl.Master.SeriesKey = FsSeriesKey.Series1 _
                OrElse sl.Master.SeriesKey = FsSeriesKey.Series5 Then
                'FS１，FS４，FS5ABの系は黄銅色レイヤ
                'マーク位置計算
                Dim wsize As New SdoSize(5, 10)   'マーカーのデフォルトサイズ

                '20170828　マーカー位置をweb-exbookに合わせる。
                Dim ptMk As New SdoPoint(vWirePolyline.WorkDatas.GetRectRegion.Center.X,
                                         shape.WorkDatas.GetRectRegion.Center.Y - 10)          'マーカーの中心位置取得
                '20170828　マーカー位置をweb-exbookに合わせる。
                ptMk = New SdoPoint((listWirePt(0).X + listWirePt(1).X) / 2, (listWirePt(0).Y + listWirePt(1).Y) / 2)

                '電源AB線を書く//書く位置を変更する
                Const wirekey As WireTypeKeys = WireTypeKeys.二本
                ' The two-wire mark goes at the midpoint of the first wire segment; for example,
                ' points (103,146) and (103,290) give (103,218). The AB label is then centred 20
                ' units left of the first point in X and offset by -2 in Y.
                AddMarkForPowerSupplyWiring(page, ptMk, wirekey, lineLayerName, True)

                'ABラベルを書く。
                mt = CType(AddText(page, ABStr, lineLayerName, New SdoPoint(listWirePt(0).X - 20, listWirePt(0).Y - 2), SdoShapePinTypes.CenterMiddle), SdoTextShape)
                mt.Refresh()
            End If
        End If

        If sl.Master IsNot Nothing Then
            ' The model name is created at the origin and refreshed with font height 13, and only
            ' then pinned, because its pin uses its own Width and Height. With LeftMiddle at X1 -
            ' Width, the text ends at the rectangle's left edge, centred on Y2 - Height/2.
            mt = CType(AddText(page, sl.Master.ModelName, layerKey, New SdoPoint(0, 0), SdoShapePinTypes.LeftMiddle), SdoTextShape)
            mt.TextFontHeight = 13
            mt.Refresh()
            mt.Pin = New SdoPoint(shape.WorkDatas.GetRectRegion.X1 - mt.Width, shape.WorkDatas.GetRectRegion.Y2 - mt.Height / 2)
            mt.Refresh()

            '室内機選択の場合は、フロア名、部屋名を表示する
            If sl.RoomName.Length > 0 Then
                ' The room name shares the model name's left X and is offset by one model-name
                ' height in Y; it is skipped when RoomName is empty.
                With AddText(page, sl.RoomName, layerKey, New SdoPoint(0, 0), SdoShapePinTypes.LeftMiddle)
                    .TextFontHeight = 13
                    .Refresh()
                    .Pin = New SdoPoint(mt.Pin.X, mt.Pin.Y - mt.Height)
                    .Refresh()
                End With
            End If
        End If

        ' False places the icons to the left of the rectangle, at its centre height, instead of
        ' past its edge.
        addFsSvOptionaIcon(page, shape, sl, False)
        addFsSvLeakDetector(page, shape, sl, False)

        Return shape
    End Function

    ''' <summary>
    ''' Same geometry and label layout as AddFlowSelectorWithBranch, except that the label text
    ''' comes from Master.Model instead of ModelName.
    ''' </summary>
    Private Function AddShutoffValveWithBranch(page As SdoPage, pt As SdoPoint, layerKey As String, sv As ShutoffValve) As SdoShape
        Dim size As New SdoSize(24, 24)
        Dim shape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(size.Width, size.Height))
        InitializeShape(shape, layerKey)
        shape.FunctionPoints.Add(0, 0, size.Height - 6)
        shape.FunctionPoints.Add(0, size.Width, size.Height - 6)
        shape.PinType = SdoShapePinTypes.CenterBottom
        shape.Pin = pt
        shape.Refresh()

        If sv.Master IsNot Nothing Then
            Dim mt As SdoTextShape = Nothing
            mt = page.Shapes.AddText(New SdoPoint(shape.WorkDatas.GetRectRegion.Center.X - 100,
                                                  shape.WorkDatas.GetRectRegion.Center.Y - 100), sv.Master.Model)
            InitializeShape(mt, layerKey)
            mt.PinType = SdoShapePinTypes.CenterMiddle
            mt.TextFontName = _textFontName
            mt.TextFontHeight = 15
            mt.Angle = 0
            mt.TextDrawerLineDraw = True
            mt.TextDrawerLineWidth = 0.1
            mt.TextDrawerLinePrintWidth.Items.Clear()
            mt.TextDrawerLinePoints = New SdoPointCollection
            With mt.TextDrawerLinePoints
                .Add(New SdoPoint(shape.WorkDatas.GetRectRegion.X1, shape.WorkDatas.GetRectRegion.Y1))
                mt.Refresh()
            End With
        End If

        addFsSvOptionaIcon(page, shape, sv)
        addFsSvLeakDetector(page, shape, sv)

        Return shape
    End Function

    Private Function AddShutoffValveWithInDoorUnits(page As SdoPage, pt As SdoPoint, layerKey As String, sv As ShutoffValve, iuShape As SdoShape, lineShape As SdoShape) As SdoShape
        ' The same 38 by 46 box as the flow selector version, but with its function points on the
        ' line x = 7.
        Dim size As New SdoSize(38, 46)
        Dim shape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(size.Width, size.Height))
        InitializeShape(shape, layerKey)
        shape.FunctionPoints.Add(0, 7, size.Height)
        shape.FunctionPoints.Add(0, 7, 0)
        shape.PinType = SdoShapePinTypes.CenterMiddle
        shape.Pin = pt
        shape.Refresh()
        Dim mt As SdoTextShape = Nothing

        Dim lineLayerName = AbLineLayerName

        ' Wiring always takes the Series1/4/5 flow selector route: down from X1+3, then across to
        ' the indoor unit. It gets a two-wire mark at the midpoint of the first segment and the AB
        ' label beside the start point.
        If ViewWiring Then
            Dim vWirePolyline = page.Shapes.AddPolyline()
            Dim listWirePt As New List(Of SdoPoint)
            listWirePt.Add(New SdoPoint(shape.WorkDatas.GetRectRegion.X1 + 3,
                                        shape.WorkDatas.GetRectRegion.Y2))
            listWirePt.Add(New SdoPoint(shape.WorkDatas.GetRectRegion.X1 + 3,
                                        iuShape.WorkDatas.GetRectRegion.Y1 - 10))
            listWirePt.Add(New SdoPoint(iuShape.Pin.X + 26,
                                        iuShape.WorkDatas.GetRectRegion.Y1))
            ProcessPointList(shape, iuShape, listWirePt)

            vWirePolyline.Vertexes.AddRange(listWirePt)
            InitializeShape(vWirePolyline, lineLayerName)
            vWirePolyline.Refresh()


            'マーク位置計算
            Dim wsize As New SdoSize(5, 10)   'マーカーのデフォルトサイズ
            Dim ptMk = New SdoPoint(vWirePolyline.WorkDatas.GetRectRegion.Center.X,
                                    shape.WorkDatas.GetRectRegion.Center.Y - 10)    'マーカーの中心位置取得

            ptMk = New SdoPoint((listWirePt(0).X + listWirePt(1).X) / 2, (listWirePt(0).Y + listWirePt(1).Y) / 2)

            '電源AB線を書く
            Const wirekey As WireTypeKeys = WireTypeKeys.二本
            AddMarkForPowerSupplyWiring(page, ptMk, wirekey, lineLayerName, True)

            'ABラベルを書く。
            mt = CType(AddText(page, ABStr, lineLayerName, New SdoPoint(listWirePt(0).X - 20, listWirePt(0).Y - 2), SdoShapePinTypes.CenterMiddle), SdoTextShape)
            mt.Refresh()
        End If

        ' The model label is placed left of the rectangle in the same way as for the flow
        ' selector; no room name is drawn for valves.
        If sv.Master IsNot Nothing Then
            mt = CType(AddText(page, sv.Master.Model, layerKey, New SdoPoint(0, 0), SdoShapePinTypes.LeftMiddle), SdoTextShape)
            mt.TextFontHeight = 13
            mt.Refresh()
            mt.Pin = New SdoPoint(shape.WorkDatas.GetRectRegion.X1 - mt.Width, shape.WorkDatas.GetRectRegion.Y2 - mt.Height / 2)
            mt.Refresh()
        End If

        addFsSvOptionaIcon(page, shape, sv, False)
        addFsSvLeakDetector(page, shape, sv, False)

        Return shape
    End Function

    ''' <summary>
    ''' フローセレクタまたは止め弁のオプションアイコンを描く
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="unitInfo"></param>
    ''' <remarks></remarks>
    Private Sub addFsSvOptionaIcon(page As SdoPage, ownerShape As SdoShape, unitInfo As ISystemObject, Optional isUpperSide As Boolean = True)
        ' Icons always go on the indoor unit text layer, whatever layer the owner shape was drawn
        ' on.
        Dim layerKey = IndoorUnitTextLayerName
        Dim selectorInfo = TryCast(unitInfo, FlowSelector)
        Dim valveInfo = TryCast(unitInfo, ShutoffValve)

        ' Any object that is neither a FlowSelector nor a ShutoffValve draws nothing.
        If selectorInfo IsNot Nothing OrElse valveInfo IsNot Nothing Then

            Dim hasOptionBS = False
            Dim hasLeakDetectorInterface = False
            Dim hasLeakDetector = False
            If ViewWiring Then
                If selectorInfo IsNot Nothing Then
                    hasOptionBS = selectorInfo.Options.Any
                ElseIf valveInfo IsNot Nothing Then
                    hasOptionBS = valveInfo.Options.Any
                End If
            Else
                If selectorInfo IsNot Nothing Then
                    hasOptionBS = selectorInfo.Options.Any OrElse
                                          selectorInfo.HasLDIFBatteryKit
                    hasLeakDetectorInterface = selectorInfo.HasLeakDetectorInterface
                    hasLeakDetector = selectorInfo.HasLeakDetector
                ElseIf valveInfo IsNot Nothing Then
                    hasOptionBS = valveInfo.Options.Any OrElse
                                          valveInfo.HasLDIFBatteryKit
                    hasLeakDetectorInterface = valveInfo.HasLeakDetectorInterface
                    hasLeakDetector = valveInfo.HasLeakDetector
                End If

            End If

            ' Letters are collected in the fixed order B, I, L; when none apply, nothing is drawn.
            Dim itemNames = New List(Of String)
            If hasOptionBS Then
                itemNames.Add("B")
            End If
            If hasLeakDetectorInterface Then
                itemNames.Add("I")
            End If
            If hasLeakDetector Then
                itemNames.Add("L")
            End If

            If itemNames.Any Then
                Dim shapes As New SdoShapeList ':文字と丸オブジェクトをグルーピングする箱

                Dim mt As SdoTextShape = Nothing
                ' Radius 7 gives 14-unit circles, and the 16-unit step leaves a 2-unit gap between
                ' neighbouring icons.
                Dim r As Integer = 7            '丸オブジェクトの半径
                Dim [step] As Double = r * 2 + 2  '各オプションアイコン間ステップ値

                Dim ptMin As SdoPoint

                Dim wRect As SdoRectRegion = ownerShape.GetRegion.GetRectRegion
                Dim wPt = wRect.Center
                If isUpperSide Then
                    ptMin = New SdoPoint(wPt.X - ownerShape.Width / 2, wPt.Y + ownerShape.Height / 2 + r + 2)
                Else
                    ptMin = New SdoPoint(wPt.X - ownerShape.Width / 2 - 10, wPt.Y)
                    [step] = [step] * -1
                    itemNames.Reverse()
                End If

                For Each wstr In itemNames
                    Dim c As SdoShape = page.Shapes.AddCircle(ptMin,
                                                              r,
                                                              page.Layers.ItemOfText(layerKey).Key)

                    mt = CType(AddText(page,
                                  wstr,
                                  layerKey,
                                  ptMin,
                                  SdoShapePinTypes.CenterMiddle,
                                  0.8),
                               SdoTextShape)
                    mt.Refresh()

                    ' The same list is reused each pass, so it is cleared first to make every
                    ' group hold only one letter and its circle.
                    shapes.Clear()
                    shapes.Add(mt)
                    shapes.Add(c)
                    page.Shapes.AddGroup(shapes, page.Layers.ItemOfText(layerKey).Key).Refresh()

                    ' Moves the next icon along X by step: to the right in the upper row, to the
                    ' left in the lower one.
                    ptMin.X += [step]
                Next

            End If

        End If

    End Sub

End Class
