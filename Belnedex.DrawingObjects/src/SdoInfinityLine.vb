''' <summary>
''' Represents an unbounded straight line through two points as the coefficients of a·x + b·y + c =
''' 0, and finds where two such lines cross. Point1 and Point2 return the points given to the
''' constructor and are not updated if a, b or c are assigned directly.
''' </summary>
<Serializable()> _
Public Structure SdoInfinityLine
    Public a As Double
    Public b As Double
    Public c As Double
    Private _p1 As SdoPoint
    Private _p2 As SdoPoint

    Public Sub New(ByVal p1 As SdoPoint, ByVal p2 As SdoPoint)
        Me._p1 = p1
        Me._p2 = p2
        ' The coefficients make a*x + b*y + c zero for both points; for example, (0,0) and (1,1)
        ' give a = 1, b = -1 and c = 0.
        Me.a = p2.Y - p1.Y
        Me.b = -(p2.X - p1.X)
        Me.c = -Me.b * p1.Y - Me.a * p1.X
    End Sub

    Public ReadOnly Property Point1() As SdoPoint
        Get
            Return Me._p1
        End Get
    End Property

    Public ReadOnly Property Point2() As SdoPoint
        Get
            Return Me._p2
        End Get
    End Property

    Public Function GetIntersectPoint(ByRef lp1 As SdoPoint, ByRef lp2 As SdoPoint, ByRef intersectPoint As SdoPoint) As Boolean
        Return Me.GetIntersectPoint(New SdoInfinityLine(lp1, lp2), intersectPoint)
    End Function

    Public Function GetIntersectPoint(ByRef infinityLine As SdoInfinityLine, ByRef intersectPoint As SdoPoint) As Boolean
        Dim isCross As Boolean = False
        ' del is the determinant of the two coefficient pairs and is zero for parallel or
        ' coincident lines. In that case False is returned and intersectPoint keeps whatever it
        ' held.
        Dim del As Double = Me.a * infinityLine.b - infinityLine.a * Me.b
        If SdoPoint.IdenticalPointValue(del, 0.0) = False Then
            ' Cramer's rule: the line above, with the line through (0,2) and (2,0) (a = -2, b =
            ' -2, c = 4), gives del = -4 and the point (1,1).
            intersectPoint.X = (Me.b * infinityLine.c - infinityLine.b * Me.c) / del
            intersectPoint.Y = (infinityLine.a * Me.c - Me.a * infinityLine.c) / del
            isCross = True
        End If
        Return isCross
    End Function
End Structure
