' Represents a line segment as a value type holding two SdoPoint ends, and leaves most geometry to
' SdoTools and SdoMath. Equality and keys ignore direction: Identical accepts the ends in either
' order, and GetKey returns the smaller of two rounded keys, so a line and its reverse share one
' key. As a Structure it is copied on assignment, so changing P1 or P2 on a copy leaves the
' original untouched.
Imports System.Drawing

''' <summary>
''' 線分を表現するための構造体
''' </summary>
<Serializable()> _
Public Structure SdoLine
    ''' <summary>
    ''' 線分の始まり点
    ''' </summary>
    Public P1 As SdoPoint
    ''' <summary>
    ''' 線分の終わり点
    ''' </summary>
    Public P2 As SdoPoint

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="x1">始まり点 X 座標値</param>
    ''' <param name="y1">始まり点 Y 座標値</param>
    ''' <param name="x2">終わり点 X 座標値</param>
    ''' <param name="y2">終わり点 Y 座標値</param>
    Public Sub New(ByVal x1 As Double, _
                   ByVal y1 As Double, _
                   ByVal x2 As Double, _
                   ByVal y2 As Double)
        ' Starts from the default value, so both points are zero before the coordinates are
        ' written.
        MyClass.New()
        P1.X = x1
        P1.Y = y1
        P2.X = x2
        P2.Y = y2
    End Sub

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="p1">始まり点</param>
    ''' <param name="p2">終わり点</param>
    Public Sub New(ByVal p1 As SdoPoint, _
                   ByVal p2 As SdoPoint)
        MyClass.New()
        Me.P1 = p1
        Me.P2 = p2
    End Sub

    ''' <summary>
    ''' 指定された線分属性の様式がありえない場合、True を返します。
    ''' </summary>
    ''' <returns>有効データではない場合、True / その他、False</returns>
    Public Function IsEmpty() As Boolean
        ' Empty means the two ends coincide under SdoPoint.Identical. A zero-length line is empty
        ' wherever it lies.
        Return P1.Identical(P2)
    End Function

    ''' <summary>
    ''' 指定された線分属性の様式がありえない場合、True を返します。
    ''' </summary>
    ''' <returns>有効データではない場合、True / その他、False</returns>
    Public Shared Function IsEmpty(ByVal p1 As SdoPoint, ByVal p2 As SdoPoint) As Boolean
        Return p1.Identical(p2)
    End Function

    ''' <summary>
    ''' 指定された線分属性の様式がありえない場合、True を返します。
    ''' </summary>
    ''' <returns>有効データではない場合、True / その他、False</returns>
    Public Shared Function IsEmpty(ByVal line As SdoLine) As Boolean
        Return line.P1.Identical(line.P2)
    End Function

    ''' <summary>
    ''' 指定された線分オブジェクトと同一かを確認します。
    ''' </summary>
    ''' <param name="line">調査する線分オブジェクト</param>
    ''' <returns>同一の場合、True / その他、False</returns>
    Public Function Identical(ByVal line As SdoLine) As Boolean
        ' Both pairings are tried, so (0,0)-(1,1) is identical to (1,1)-(0,0).
        Return (Me.P1.Identical(line.P1) AndAlso Me.P2.Identical(line.P2)) OrElse (Me.P1.Identical(line.P2) AndAlso Me.P2.Identical(line.P1))
    End Function

    ''' <summary>
    ''' 指定された線分オブジェクトを一意に識別するキーを文字列で取得する。
    ''' </summary>
    ''' <returns>指定された線分オブジェクトを一意に識別するキー</returns>
    Public Function GetKey1() As String
        ' Uses rounded points, so lines whose ends differ only below the rounding unit produce the
        ' same key.
        Return SdoPoint.GetRoundPoint(P1).ToString & ", " & SdoPoint.GetRoundPoint(P2).ToString
    End Function

    ''' <summary>
    ''' 指定された線分オブジェクトを一意に識別するキーを文字列で取得する。
    ''' </summary>
    ''' <returns>指定された線分オブジェクトを一意に識別するキー</returns>
    Public Function GetKey2() As String
        Return SdoPoint.GetRoundPoint(P2).ToString & ", " & SdoPoint.GetRoundPoint(P1).ToString
    End Function

    ''' <summary>
    ''' 指定された線分オブジェクトを一意に識別するキーを文字列で取得する。
    ''' </summary>
    ''' <returns>指定された線分オブジェクトを一意に識別するキー</returns>
    Public Function GetKey() As String
        Dim key1 As String = GetKey1()
        Dim key2 As String = GetKey2()
        ' Whichever string sorts lower is kept. Reversing the line swaps key1 and key2 but returns
        ' the same text.
        If key1 > key2 Then
            Return key2
        Else
            Return key1
        End If
    End Function

    ''' <summary>
    ''' 線分の長さを取得します。
    ''' </summary>
    ''' <returns>長さ</returns>
    Public Function Length() As Double
        Return SdoTools.GetPointDistance(P1, P2)
    End Function

    ''' <summary>
    ''' 指定したポイントが、線分上に存在する場合、Trueを返します。
    ''' </summary>
    ''' <param name="p">ポイント</param>
    ''' <returns>結果</returns>
    Public Function PointOnLine(ByVal p As SdoPoint) As Boolean
        Return SdoTools.PointOnLine(p, Me.P1, Me.P2)
    End Function

    ''' <summary>
    ''' 指定した線分との交点を取得します。
    ''' </summary>
    ''' <param name="otherLine">線分</param>
    ''' <param name="intersectPoint">交点</param>
    ''' <returns>結果</returns>
    Public Function IntersectLine(ByVal otherLine As SdoLine, _
                                  ByRef intersectPoint As SdoPoint) As Boolean
        Dim result As Boolean = False
        ' Reset first so that the ByRef output is defined even when no intersection is found.
        intersectPoint = Nothing

        ' 線分同士の交点を取得する
        If SdoTools.GetLineIntersectPoint(P1, P2, _
                                         otherLine.P1, otherLine.P2, _
                                         intersectPoint) = True Then
            ' 結果がこの線分の始点、もしくは終点と等しくないか？
            If intersectPoint.Identical(P1) = False AndAlso _
               intersectPoint.Identical(P2) = False AndAlso _
               intersectPoint.Identical(otherLine.P1) = False AndAlso _
               intersectPoint.Identical(otherLine.P2) = False Then
                ' Only a crossing away from all four ends counts. A T-junction, where one line's
                ' end lies on the other's interior, gives False. In that case intersectPoint still
                ' holds the computed point.
                result = True
            End If
        End If

        Return result
    End Function


    ''' <summary>
    ''' 線分の角度を取得します。
    ''' </summary>
    ''' <returns>角度</returns>
    Public Function GetAngle() As Double
        Return SdoTools.GetLineAngle(P1, P2)
    End Function

    ''' <summary>
    ''' 線分の中点を取得します。
    ''' </summary>
    ''' <returns>中点</returns>
    Public Function GetMiddlePoint() As SdoPoint
        Return SdoTools.GetMiddlePoint(P1, P2)
    End Function

    ''' <summary>
    ''' 線分が画面の垂直方向に近いか否かを返します。
    ''' </summary>
    ''' <returns>垂直に近い場合、True / その他、False</returns>
    Public Function IsVerticalForScreen() As Boolean
        ' An empty line has no angle and is reported as vertical.
        Dim result As Boolean = True
        If Me.IsEmpty = False Then
            SdoMath.Degrees(Me.GetAngle)
            Dim degrees As Double = SdoMath.Degrees(Me.GetAngle)
            ' Only the bands 45 to 135 and 225 to 315 degrees, bounds included, keep True. For
            ' example, 45 or 315 stays True, while 30 or 180 becomes False.
            If degrees >= 45 AndAlso degrees <= 135 Then
            ElseIf degrees >= 225 AndAlso degrees <= 315 Then
            Else
                result = False
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' 線分を比較し、長い線分を先にソートする値を返す
    ''' </summary>
    ''' <param name="x">比較する線分</param>
    ''' <param name="y">比較する線分</param>
    Public Shared Function CompareLongLength(ByVal x As SdoLine, _
                                             ByVal y As SdoLine) As Integer
        ' Sorts in descending order of length: lengths 5 and 3 give -1, so the longer line comes
        ' first. Equal lengths give 0. The signature fits a Comparison delegate for List.Sort.
        Dim result As Integer = 0
        Dim lenx As Double = x.Length
        Dim leny As Double = y.Length
        If lenx > leny Then
            result = -1
        ElseIf lenx < leny Then
            result = 1
        End If
        Return result
    End Function

#Region "Common"

    ''' <summary>
    ''' 現在のインスタンスを表す文字列を返します。
    ''' </summary>
    ''' <returns>文字列表現</returns>
    Public Overrides Function ToString() As String
        ' Prints the raw coordinates, unlike the keys, which round them.
        Return P1.ToString & ", " & P2.ToString
    End Function

#End Region

#Region "Convert"

    Public Function ToRectRegion() As SdoRectRegion
        ' The SdoRectRegion constructor normalizes the corners, so ends (5,2) and (1,4) become the
        ' region 1, 2, 5, 4.
        Return New SdoRectRegion(P1, P2)
    End Function

#End Region

End Structure
