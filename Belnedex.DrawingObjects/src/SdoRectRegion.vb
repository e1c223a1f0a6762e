''' <summary>
''' 四角領域を表すための構造体
''' </summary>
<Serializable()> _
Public Structure SdoRectRegion
    ''' <summary>
    ''' 領域始点のX座標値
    ''' </summary>
    Public X1 As Double
    ''' <summary>
    ''' 領域始点のY座標値
    ''' </summary>
    Public Y1 As Double
    ''' <summary>
    ''' 領域終点のX座標値
    ''' </summary>
    Public X2 As Double
    ''' <summary>
    ''' 領域終点のY座標値
    ''' </summary>
    Public Y2 As Double

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="p1">始点座標値</param>
    ''' <param name="p2">終点座標値</param>
    Public Sub New(ByVal p1 As SdoPoint, _
                   ByVal p2 As SdoPoint)
        ' Starts from zero values before the corners are copied in.
        MyClass.New()
        X1 = p1.X
        Y1 = p1.Y
        X2 = p2.X
        Y2 = p2.Y
        ' Normalizes the corners so that X1 <= X2 and Y1 <= Y2; points (5,2) and (1,4) give 1, 2,
        ' 5, 4.
        Optimize()
    End Sub

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="x1">領域始点のX座標値</param>
    ''' <param name="y1">領域始点のY座標値</param>
    ''' <param name="x2">領域終点のX座標値</param>
    ''' <param name="y2">領域終点のY座標値</param>
    Public Sub New(ByVal x1 As Double, _
                   ByVal y1 As Double, _
                   ByVal x2 As Double, _
                   ByVal y2 As Double)
        MyClass.New()
        Me.X1 = x1
        Me.Y1 = y1
        Me.X2 = x2
        Me.Y2 = y2
        Optimize()
    End Sub

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="sourceRect">コピー範囲</param>
    Public Sub New(ByVal sourceRect As SdoRectRegion)
        ' The copy constructor does not call Optimize, so a source with inverted corners, such as
        ' one just set by InitMaxMin, is copied as it is.
        MyClass.New()
        Me.X1 = sourceRect.X1
        Me.Y1 = sourceRect.Y1
        Me.X2 = sourceRect.X2
        Me.Y2 = sourceRect.Y2
    End Sub

    ''' <summary>
    ''' 領域情報が有効な値ではない場合、Trueを返します。
    ''' </summary>
    ''' <value>結果</value>
    ''' <returns>結果</returns>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            ' Only all four coordinates being zero counts as empty. A zero-size region at
            ' (3,3,3,3) is not empty.
            If X1 <> 0 OrElse Y1 <> 0 OrElse X2 <> 0 OrElse Y2 <> 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' 領域情報を、幅、高さがプラスの値になるよう再設定します。
    ''' </summary>
    Public Sub Optimize()
        ' Each axis is swapped independently, so a region inverted on only one axis gets only that
        ' axis fixed.
        If X1 > X2 Then
            Dim wk As Double = X1
            X1 = X2
            X2 = wk
        End If
        If Y1 > Y2 Then
            Dim wk As Double = Y1
            Y1 = Y2
            Y2 = wk
        End If
    End Sub

    ''' <summary>
    ''' 領域オブジェクトが有効な最適な状態である新しい領域オブジェクトを取得します。
    ''' </summary>
    ''' <returns>最適な領域オブジェクト</returns>
    Public Function ToOptimize() As SdoRectRegion
        ' Works on a copy; since the region is a Structure, the instance it is called on keeps its
        ' order.
        Dim result As New SdoRectRegion(Me)
        result.Optimize()
        Return result
    End Function

    ''' <summary>
    ''' 範囲を初期化します。
    ''' </summary>
    Public Sub InitMaxMin()
        ' Sets the corners to inverted extremes so that the first AddMaxMin takes the added values
        ' outright. Calling InitMaxMin and then adding point (3,4) gives 3, 4, 3, 4. It must be
        ' called before accumulating.
        X1 = Double.MaxValue
        Y1 = Double.MaxValue
        X2 = Double.MinValue
        Y2 = Double.MinValue
    End Sub

    ''' <summary>
    ''' 範囲を指定された範囲の結合状態にします。
    ''' </summary>
    ''' <param name="sourceRect">結合する範囲</param>
    Public Sub AddMaxMin(ByVal sourceRect As SdoRectRegion)
        ' Compares minimum with minimum and maximum with maximum, so the source is expected to be
        ' normalized.
        If sourceRect.X1 < X1 Then
            X1 = sourceRect.X1
        End If
        If sourceRect.Y1 < Y1 Then
            Y1 = sourceRect.Y1
        End If
        If sourceRect.X2 > X2 Then
            X2 = sourceRect.X2
        End If
        If sourceRect.Y2 > Y2 Then
            Y2 = sourceRect.Y2
        End If
    End Sub

    ''' <summary>
    ''' 範囲を指定されたポイントの結合状態にします。
    ''' </summary>
    ''' <param name="sourcePoint">結合する範囲</param>
    Public Sub AddMaxMin(ByVal sourcePoint As SdoPoint)
        ' Grows the region just enough to include the point; a point already inside leaves it
        ' unchanged.
        If sourcePoint.X < Me.X1 Then
            X1 = sourcePoint.X
        End If
        If sourcePoint.Y < Me.Y1 Then
            Y1 = sourcePoint.Y
        End If
        If sourcePoint.X > Me.X2 Then
            X2 = sourcePoint.X
        End If
        If sourcePoint.Y > Me.Y2 Then
            Y2 = sourcePoint.Y
        End If
    End Sub

    ''' <summary>
    ''' 範囲の幅を取得します。
    ''' </summary>
    ReadOnly Property Width() As Double
        Get
            ' Math.Abs keeps the width non-negative even when the corners are inverted.
            Return Math.Abs(X2 - X1)
        End Get
    End Property

    ''' <summary>
    ''' 範囲の高さを取得します。
    ''' </summary>
    ReadOnly Property Height() As Double
        Get
            Return Math.Abs(Y2 - Y1)
        End Get
    End Property

    ''' <summary>
    ''' 範囲の中央の座標値を取得します。
    ''' </summary>
    ReadOnly Property Center() As SdoPoint
        Get
            ' The midpoint of the corners, correct whether or not they are normalized.
            Return New SdoPoint((X1 + X2) / 2, (Y1 + Y2) / 2)
        End Get
    End Property

    ''' <summary>
    ''' 四角領域を中心点基準に回転させた場合に生じる四角領域へ変更する
    ''' </summary>
    ''' <param name="pin">中心位置</param>
    ''' <param name="angle">移動角度</param>
    ''' <remarks>
    ''' 値を変更するのは、自らの四角領域オブジェクトです。
    ''' </remarks>
    Public Sub Rotation(ByVal pin As SdoPoint, _
                        ByVal angle As Double)
        ' Only the two stored corners are rotated, and the result is not passed through Optimize.
        ' Afterward the corners can come out in either order, so X1 may exceed X2.
        Dim p1 As SdoPoint = SdoTools.GetRotationPoint(ToPoint1, pin, angle)
        Dim p2 As SdoPoint = SdoTools.GetRotationPoint(ToPoint2, pin, angle)
        X1 = p1.X : Y1 = p1.Y : X2 = p2.X : Y2 = p2.Y
    End Sub

    ''' <summary>
    ''' 四角領域をオフセット量だけ移動させた場合に生じる四角領域へ変更する
    ''' </summary>
    ''' <param name="dp">オフセット量</param>
    ''' <remarks>
    ''' 値を変更するのは、自らの四角領域オブジェクトです。
    ''' </remarks>
    Public Sub Offset(ByVal dp As SdoPoint)
        Offset(dp.X, dp.Y)
    End Sub

    ''' <summary>
    ''' 四角領域をオフセット量だけ移動させた場合に生じる四角領域へ変更する
    ''' </summary>
    ''' <param name="dx">オフセット量 X 座標</param>
    ''' <param name="dy">オフセット量 Y 座標</param>
    Public Sub Offset(ByVal dx As Double, ByVal dy As Double)
        ' Every coordinate moves by the same amount, so the width and height stay the same.
        X1 += dx
        Y1 += dy
        X2 += dx
        Y2 += dy
    End Sub

    ''' <summary>
    ''' 四角領域をオフセット量だけ逆向きに移動させた場合に生じる四角領域へ変更する
    ''' </summary>
    ''' <param name="dp">オフセット量</param>
    ''' <remarks>
    ''' 値を変更するのは、自らの四角領域オブジェクトです。
    ''' </remarks>
    Public Sub Subtract(ByVal dp As SdoPoint)
        Subtract(dp.X, dp.Y)
    End Sub

    ''' <summary>
    ''' 四角領域をオフセット量だけ逆向きに移動させた場合に生じる四角領域へ変更する
    ''' </summary>
    ''' <param name="dx">オフセット量 X 座標</param>
    ''' <param name="dy">オフセット量 Y 座標</param>
    Public Sub Subtract(ByVal dx As Double, ByVal dy As Double)
        ' The exact inverse of Offset: Offset(2,3) followed by Subtract(2,3) restores the original
        ' values.
        X1 -= dx
        Y1 -= dy
        X2 -= dx
        Y2 -= dy
    End Sub

    ''' <summary>
    ''' 編集有効単位に丸めます。
    ''' </summary>
    Public Sub Round()
        ' Each coordinate is rounded separately with the same rule SdoPoint uses.
        X1 = SdoPoint.GetRoundPointValue(X1)
        Y1 = SdoPoint.GetRoundPointValue(Y1)
        X2 = SdoPoint.GetRoundPointValue(X2)
        Y2 = SdoPoint.GetRoundPointValue(Y2)
    End Sub

    ''' <summary>
    ''' 現在の値を表す文字列を返します。
    ''' </summary>
    ''' <returns>文字列表現</returns>
    Public Overrides Function ToString() As String
        Return X1.ToString & ", " & _
               Y1.ToString & ", " & _
               X2.ToString & ", " & _
               Y2.ToString
    End Function

    ''' <summary>
    ''' X1, Y1の座標値オブジェクトを生成します。
    ''' </summary>
    ''' <returns>座標値オブジェクト</returns>
    Public Function ToPoint1() As SdoPoint
        ' In a normalized region this is the corner with the smaller X and Y.
        Return New SdoPoint(X1, Y1)
    End Function

    ''' <summary>
    ''' X2, Y2の座標値オブジェクトを生成します。
    ''' </summary>
    ''' <returns>座標値オブジェクト</returns>
    Public Function ToPoint2() As SdoPoint
        Return New SdoPoint(X2, Y2)
    End Function

    ''' <summary>
    ''' サイズオブジェクトを生成します。
    ''' </summary>
    ''' <returns>サイズオブジェクト</returns>
    Public Function ToSize() As SdoSize
        ' Width and Height use Math.Abs, so the size is non-negative.
        Return New SdoSize(Width, Height)
    End Function

    ''' <summary>
    ''' 指定されたX座標値が、領域内にあれば、Trueを返します。
    ''' </summary>
    ''' <param name="x">X座標値</param>
    ''' <returns>結果</returns>
    Public Function InPointX(ByVal x As Double) As Boolean
        Dim result As Boolean = False
        ' The bounds are inclusive, and a value just outside a bound still counts when
        ' IdenticalPointValue treats it as equal to that bound. This assumes X1 <= X2.
        If x >= X1 OrElse SdoPoint.IdenticalPointValue(X1, x) Then
            If x <= X2 OrElse SdoPoint.IdenticalPointValue(X2, x) Then
                result = True
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' 指定されたY座標値が、領域内にあれば、Trueを返します。
    ''' </summary>
    ''' <param name="y">Y座標値</param>
    ''' <returns>結果</returns>
    Public Function InPointY(ByVal y As Double) As Boolean
        Dim result As Boolean = False
        If y >= Y1 OrElse SdoPoint.IdenticalPointValue(y, Y1) Then
            If y <= Y2 OrElse SdoPoint.IdenticalPointValue(y, Y2) Then
                result = True
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' 指定された座標オブジェクトが、領域内にあれば、Trueを返します。
    ''' </summary>
    ''' <param name="p">座標オブジェクト</param>
    ''' <returns>結果</returns>
    Public Function InPoint(ByVal p As SdoPoint) As Boolean
        ' A point is inside only when both axis tests pass.
        If InPointX(p.X) = False OrElse InPointY(p.Y) = False Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 指定された領域と接触しているか否かを返します。
    ''' </summary>
    ''' <param name="other">領域</param>
    ''' <returns>結果</returns>
    Public Function IsContact(ByVal other As SdoRectRegion) As Boolean
        Dim result As Boolean = True
        ' Two regions are apart only when one lies fully beyond the other on some axis. Shared
        ' edges count as contact: for X ranges 0..10 and 10..20, the test 10 < 10 fails, so the
        ' result stays True.
        If X2 < other.X1 AndAlso Not SdoPoint.IdenticalPointValue(X2, other.X1) Then
            result = False
        ElseIf other.X2 < X1 AndAlso Not SdoPoint.IdenticalPointValue(other.X2, X1) Then
            result = False
        ElseIf Y2 < other.Y1 AndAlso Not SdoPoint.IdenticalPointValue(Y2, other.Y1) Then
            result = False
        ElseIf other.Y2 < Y1 AndAlso Not SdoPoint.IdenticalPointValue(other.Y2, Y1) Then
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' 四角領域の頂点の座標値を取得します。
    ''' </summary>
    ''' <returns>頂点の座標値</returns>
    Public Function GetTipPoints() As SdoPointCollection
        ' The corners are listed in the order (X1,Y1), (X2,Y1), (X2,Y2), (X1,Y2).
        Dim p As New SdoPointCollection(4)
        p.Add(X1, Y1)
        p.Add(X2, Y1)
        p.Add(X2, Y2)
        p.Add(X1, Y2)
        Return p
    End Function

    ''' <summary>
    ''' 四角領域の中点の座標値を取得します。
    ''' </summary>
    ''' <returns>中点の座標値</returns>
    Public Function GetMiddlePoints() As SdoPointCollection
        Dim p As New SdoPointCollection(4)
        Dim mx As Double = (X1 + X2) / 2
        Dim my As Double = (Y1 + Y2) / 2
        ' The midpoints of the edges at Y1, X2, Y2 and X1, in that order. For region 0, 0, 4, 2
        ' this gives (2,0), (4,1), (2,2), (0,1).
        p.Add(mx, Y1)
        p.Add(X2, my)
        p.Add(mx, Y2)
        p.Add(X1, my)
        Return p
    End Function

    ''' <summary>
    ''' 四角領域の全ての座標値を取得します。
    ''' </summary>
    ''' <returns>全ての座標値</returns>
    Public Function GetAroundPoints() As SdoPointCollection
        Dim p As New SdoPointCollection(8)
        Dim mx As Double = (X1 + X2) / 2
        Dim my As Double = (Y1 + Y2) / 2
        ' Goes around the region, alternating corner and edge midpoint, starting at (X1,Y1).
        p.Add(X1, Y1)
        p.Add(mx, Y1)
        p.Add(X2, Y1)
        p.Add(X2, my)
        p.Add(X2, Y2)
        p.Add(mx, Y2)
        p.Add(X1, Y2)
        p.Add(X1, my)
        Return p
    End Function

    ''' <summary>
    ''' 四角領域の全ての座標値を取得します。
    ''' </summary>
    ''' <returns>全ての座標値</returns>
    Public Function GetAllPoints() As SdoPointCollection
        Dim p As New SdoPointCollection(9)
        Dim mx As Double = (X1 + X2) / 2
        Dim my As Double = (Y1 + Y2) / 2
        ' The same eight points as GetAroundPoints, with the center added last at index 8.
        p.Add(X1, Y1)
        p.Add(mx, Y1)
        p.Add(X2, Y1)
        p.Add(X2, my)
        p.Add(X2, Y2)
        p.Add(mx, Y2)
        p.Add(X1, Y2)
        p.Add(X1, my)
        p.Add(mx, my)
        Return p
    End Function

End Structure
