' Derives the boundary coordinates used to route wiring around the units of a drawing: extents of
' the indoor points, the outdoor unit position, the master unit chosen by AutoWiring.GetMaster,
' and padded edges built from these. Every property is computed again on each get from
' _BaseShapeList, _IndoorSdoPoints, _BaseSdoPoints and the owning _AutoWiring, so results follow
' later changes to those collections. Edges are built in layers: Base_ properties find a raw
' extreme or round it up to the next multiple of 200, and the other properties shift that by the
' fixed horizontal or vertical margin, often with a further 1.
Partial Public Class AutoWiring
    ''' <summary>
    ''' かんたん配管ブロックの中で、かんたん配管用ブロック配線情報とかんたん配管用ブロックをの中で、セットとして配線のためのクラス
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class AutoWiringInformation


        ''' <summary>
        ''' 入力された(ドラッグ中の)座標リスト
        ''' </summary>
        ''' <remarks></remarks>
        Public Property LineItems As List(Of Point)
            Get
                Return Me._LineItems
            End Get
            Set(value As List(Of Point))
                Me._LineItems = value
            End Set
        End Property
        Private _LineItems As List(Of Point)

        ''' <summary>
        ''' 室外機ブロックのシェイプ情報(Sdo)を保有します。
        ''' </summary>
        ''' <value>室外機ブロックのシェイプ情報(Sdo)</value>
        ''' <returns>室外機ブロックのシェイプ情報(Sdo)を返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property OutdoorUnitShape As Belnedex.DrawingObjects.SdoShape
            Get
                ' Takes the first shape whose Tag is an OutdoorUnit. First throws if there is
                ' none, and every outdoor-based property below depends on this.
                Return (From i As Belnedex.DrawingObjects.SdoShape In Me._BaseShapeList Where TypeOf i.Tag Is OutdoorUnit).First
            End Get
        End Property

        ''' <summary>
        ''' 室外機ブロックの原点座標(Block)を保有します。
        ''' </summary>
        ''' <value>室外機ブロックの原点座標(Block)</value>
        ''' <returns>室外機ブロックの原点座標(Block)を返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property OutdoorBlockPoint As Belnedex.DrawingObjects.SdoPoint
            Get
                Return GetConvertBlockLineSdoPoint(OutdoorUnitShape.Pin, True)
            End Get
        End Property

        ''' <summary>
        ''' 室内機ブロックのシェイプ情報(Sdo)を保有します。
        ''' </summary>
        ''' <value>室内機ブロックのシェイプ情報(Sdo)</value>
        ''' <returns>室内機ブロックのシェイプ情報(Sdo)を返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IndoorShapes As List(Of Belnedex.DrawingObjects.SdoShape)
            Get
                ' Builds a new list on each call, so adding to or removing from the result does
                ' not change _BaseShapeList.
                Return (From i As Belnedex.DrawingObjects.SdoShape In Me._BaseShapeList Where TypeOf i.Tag Is IndoorUnit).ToList()
            End Get
        End Property

        ''' <summary>
        ''' かんたん配管用ブロックの配管誘導ポイント(Sdo)用リスト(室内機のみ)(Block)を保有します。
        ''' </summary>
        ''' <value>かんたん配管用ブロックの配管誘導ポイント(Sdo)用リスト(室内機のみ)(Block)</value>
        ''' <returns>かんたん配管用ブロックの配管誘導ポイント(Sdo)用リスト(室内機のみ)(Block)を返します。</returns>
        ''' <remarks></remarks>
        ReadOnly Property IndoorBlockPoints As List(Of Belnedex.DrawingObjects.SdoPoint)
            Get
                Return Me._IndoorSdoPoints
            End Get
        End Property


        ''' <summary>
        ''' 全室内機ブロックにおける右端を取得します。
        ''' </summary>
        ''' <value>全室内機ブロックにおける右端</value>
        ''' <returns>設定されている全室内機ブロックにおける右端を返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Base_RightEnd_Indoor As Double
            Get
                ' The four Base_ extents read _IndoorSdoPoints directly, and Max and Min throw
                ' when it is empty. Top is the largest Y and bottom the smallest, so Y grows
                ' upward in these coordinates.
                Return Me._IndoorSdoPoints.Max(Function(x) x.X)
            End Get
        End Property

        ''' <summary>
        ''' 全室内機ブロックにおける左端を取得します。
        ''' </summary>
        ''' <value>全室内機ブロックにおける左端</value>
        ''' <returns>設定されている全室内機ブロックにおける左端を返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Base_LeftEnd_Indoor As Double
            Get
                Return Me._IndoorSdoPoints.Min(Function(x) x.X)
            End Get
        End Property

        ''' <summary>
        ''' 本来の上端
        ''' </summary>
        ''' <value>全室内機ブロックにおける上端</value>
        ''' <returns>現状の全室内機ブロックにおける上端を返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Base_TopEnd_Indoor As Double
            Get
                Return Me._IndoorSdoPoints.Max(Function(x) x.Y)
            End Get
        End Property

        ''' <summary>
        ''' 全室内機ブロックにおける下端を取得します。
        ''' </summary>
        ''' <value>全室内機ブロックにおける下端</value>
        ''' <returns>設定されている全室内機ブロックにおける下端を返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Base_BottomEnd_Indoor As Double
            Get
                Return Me._IndoorSdoPoints.Min(Function(x) x.Y)
            End Get
        End Property

        ''' <summary>
        ''' オフセット値を取得します。
        ''' </summary>
        ''' <value>オフセット値</value>
        ''' <returns>オフセット値を返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property OffsetValue As Double
            Get
                Return Me._OffsetValue
            End Get
        End Property

        ''' <summary>
        ''' ４グリッドのマージンを取得します。
        ''' </summary>
        ''' <value>４グリッドのマージン</value>
        ''' <returns>４グリッドのマージンを返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Margin As Double
            Get
                Return Me._Margin
            End Get
        End Property


        ''' <summary>
        ''' マスター機ブロックの原点座標を取得します。
        ''' </summary>
        ''' <value>マスター機ブロックの原点座標</value>
        ''' <returns>設定されているマスター機ブロックの原点座標を返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MasterBlockPoint As Belnedex.DrawingObjects.SdoPoint
            Get
                ' GetMaster runs again on every access. Nothing is returned when no indoor shape
                ' exists.
                Dim master = Me._AutoWiring.GetMaster(Me.IndoorShapes)
                If master Is Nothing Then
                    Return Nothing
                End If

                Return GetConvertBlockLineSdoPoint(master.Pin, True)

            End Get
        End Property

        ''' <summary>
        ''' 室外機ブロックにおける横マージンを取得します。
        ''' </summary>
        ''' <value>室外機ブロックにおけるマージン</value>
        ''' <returns>室外機ブロックにおけるマージンを返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property OutdoorHorizontalMargin As Double
            Get
                ' Fixed at 50. The left side properties below subtract it and the right side
                ' properties add it, while OutdoorVerticalMargin, fixed at 35, plays the same part
                ' for the UpSide properties.
                Return 50
            End Get
        End Property

        ''' <summary>
        ''' 室外機ブロックにおける縦マージンを取得します。
        ''' </summary>
        ''' <value>室外機ブロックにおけるマージン</value>
        ''' <returns>室外機ブロックにおけるマージンを返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property OutdoorVerticalMargin As Double
            Get
                Return 35
            End Get
        End Property

        ''' <summary>
        ''' マスター機ブロックのシェイプを直結する場合の垂直方向座標を取得します。
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MasterDirectConnection_Vertical As Double
            Get
                Dim shape = Me._AutoWiring.GetMaster(Me.IndoorShapes)
                ' Vertical middle of the master shape: the height is converted with CLng and then
                ' halved by integer division. Example: Pin.Y 400 and Height 75 give 400 + 37 =
                ' 437.
                Return shape.Pin.Y + (CLng(shape.Height) \ 2)
            End Get
        End Property

        ''' <summary>
        ''' マスター機ブロックのシェイプに直結する場合の水平方向座標を取得します。
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MasterDirectConnection_Horizontal As Double
            Get
                Dim shape = Me._AutoWiring.GetMaster(Me.IndoorShapes)
                ' Lies OffsetValue to the left of the master pin. AllUnit_TopEnd_LeftEnd uses it
                ' as its fallback edge.
                Return shape.Pin.X - Me.OffsetValue
            End Get
        End Property

        ''' <summary>
        ''' 全室内機ブロックにおける右端を取得します。ただし、右端に室外機ブロックがかかる場合は
        ''' 室外機ブロックの分だけオフセットした座標を返します。
        ''' </summary>
        ''' <value>全室内機ブロックにおける右端</value>
        ''' <returns>設定されている全室内機ブロックにおける右端を返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Base_RightEnd_Indoor_RightSide As Double
            Get
                ' Rounds up to the next multiple of 200 strictly above the value: 350 gives
                ' Truncate(1.75) = 1 and so 400, while an exact 400 gives 600. The three Base_
                ' properties below round the same way.
                Dim number = Math.Truncate(Me.Base_RightEnd_Indoor / 200)
                Return (number + 1) * 200
            End Get
        End Property

        ''' <summary>
        ''' 本来の上端
        ''' </summary>
        ''' <value> 上端</value>
        ''' <returns>設定されている上端を返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Base_TopEnd_Indoor_UpSide As Double
            Get

                Dim number = Math.Truncate(Me.Base_TopEnd_Indoor / 200)
                Return (number + 1) * 200
            End Get
        End Property


        ''' <summary>
        ''' 本来の右端
        ''' </summary>
        ''' <value>本来の右端</value>
        ''' <returns>本来の右端を返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Base_Outdoor_RightSide As Double
            Get
                Dim number = Math.Truncate(Me.OutdoorBlockPoint.X / 200)
                Return (number + 1) * 200
            End Get
        End Property

        ''' <summary>
        ''' 本来の上端
        ''' </summary>
        ''' <value>本来の上端</value>
        ''' <returns>本来の上端を返します。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Base_Outdoor_UpSide As Double
            Get
                Dim number = Math.Truncate(Me.OutdoorBlockPoint.Y / 200)

                Return (number + 1) * 200

            End Get
        End Property


        ''' <summary>
        ''' マスター機の１番上のエンドを取得する
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Base_Master_UpSide As Double
            Get
                ' One 200 step above the master point, taken directly instead of through the
                ' rounding the other Base_ UpSide values use.
                Return Me.MasterBlockPoint.Y + 200
            End Get
        End Property

        ''' <summary>
        ''' 室外機ブロックの左側マージン
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Outdoor_LeftSide As Double
            Get
                ' Example: outdoor X 1000 gives 1000 - 1 - 50 = 949.
                Return Me.OutdoorBlockPoint.X - 1 - Me.OutdoorHorizontalMargin
            End Get
        End Property

        ''' <summary>
        ''' 室外機ブロックの右側マージン
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Outdoor_RightSide As Double
            Get
                ' Starts from the rounded right edge: outdoor X 1000 rounds to 1200, giving 1200 -
                ' 1 + 50 = 1249.
                Return Me.Base_Outdoor_RightSide - 1 + Me.OutdoorHorizontalMargin
            End Get
        End Property

        Public ReadOnly Property LeftEnd_Indoor_LeftSide As Double
            Get
                ' Applies the same left padding as Outdoor_LeftSide, but to the leftmost indoor
                ' point.
                Return Me.Base_LeftEnd_Indoor - 1 - Me.OutdoorHorizontalMargin
            End Get
        End Property

        ''' <summary>
        ''' 室内機ブロックの右側調整
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property RightEnd_Indoor_RightSide As Double
            Get
                ' Unlike Outdoor_RightSide, no 1 is subtracted before the margin is added.
                Return Me.Base_RightEnd_Indoor_RightSide + Me.OutdoorHorizontalMargin
            End Get
        End Property

        ''' <summary>
        ''' 室内機ブロックの上端に合わせる
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TopEnd_Indoor_UpSide As Double
            Get
                ' The vertical margin is subtracted here, so the result sits below the rounded top
                ' line. With a top of 350 it is 400 - 35 = 365.
                Return Me.Base_TopEnd_Indoor_UpSide - Me.OutdoorVerticalMargin
            End Get
        End Property


        ''' <summary>
        ''' マスター機ブロックの上端に合わせる
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Master_UpSide As Double
            Get
                ' Master Y plus 200 minus 35, which is 165 above the master point.
                Return Me.Base_Master_UpSide - Me.OutdoorVerticalMargin
            End Get
        End Property

        ''' <summary>
        ''' 室外機ブロックの上側調整
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Outdoor_UpSide As Double
            Get
                ' Unlike the indoor and master UpSide values, this adds the margin: outdoor Y 1000
                ' gives 1200 - 1 + 35 = 1234.
                Return Me.Base_Outdoor_UpSide - 1 + Me.OutdoorVerticalMargin
            End Get
        End Property

        Public ReadOnly Property AllUnit_BottomEnd_LeftEnd As Double
            Get
                ' Considers points at or below the master Y. The query is deferred, so Count and
                ' Min each run it again, and MasterBlockPoint, with its GetMaster call, is
                ' evaluated for every point.
                Dim items = From item In Me._BaseSdoPoints Where item.Y <= Me.MasterBlockPoint.Y
                Dim minPoint As Double = 0
                If items.Count = 0 Then
                    ' When no point lies at or below the master, the leftmost X of the lowest row
                    ' is used instead.
                    Dim minY As Double = Me._BaseSdoPoints.Min(Function(x) x.Y)
                    minPoint = (From item In Me._BaseSdoPoints Where item.Y = minY).Min(Function(x) x.X)
                Else
                    minPoint = items.Min(Function(x) x.X)

                End If
                ' The chosen X goes through GetBlockNumber first and then gets the same 1 plus
                ' horizontal margin offset as the other left edges.
                Dim blockPoint = GetBlockNumber(minPoint)

                Return blockPoint - 1 - Me.OutdoorHorizontalMargin
            End Get
        End Property


        Public ReadOnly Property AllUnit_TopEnd_LeftEnd As Double
            Get
                ' When IsTopEnd_Mu is set, this short-circuits to the direct connection X left of
                ' the master.
                If IsTopEnd_Mu Then
                    Return Me.MasterDirectConnection_Horizontal
                Else
                    ' Mirrors AllUnit_BottomEnd_LeftEnd for points strictly above the master Y.
                    ' When there are none, it falls back to the leftmost X of the highest row.
                    Dim items = From item In Me._BaseSdoPoints Where item.Y > Me.MasterBlockPoint.Y
                    Dim minPoint As Double = 0
                    If items.Count = 0 Then
                        Dim maxY As Double = Me._BaseSdoPoints.Max(Function(x) x.Y)
                        minPoint = (From item In Me._BaseSdoPoints Where item.Y = maxY).Min(Function(x) x.X)
                    Else
                        minPoint = items.Min(Function(x) x.X)

                    End If
                    Dim returnpoint As Double = 0
                    ' A leftmost X of exactly 0, or one lying right of the master X, gives the
                    ' direct connection X instead of a padded block edge. Example: with master X
                    ' 800 and a leftmost upper X of 600, the result is GetBlockNumber(600) - 1 -
                    ' 50.
                    If minPoint = 0 Then
                        returnpoint = Me.MasterDirectConnection_Horizontal
                    Else
                        If minPoint > Me.MasterBlockPoint.X Then
                            returnpoint = Me.MasterDirectConnection_Horizontal
                        Else
                            returnpoint = GetBlockNumber(minPoint) - 1 - Me.OutdoorHorizontalMargin
                        End If
                    End If
                    Return returnpoint
                End If

            End Get
        End Property

    End Class

End Class
