' Models a dividing line by its two end points, each with its own invalid flag, addressed by
' index. Index 0 selects the first end and any other index selects the second.
' SdoRegionDivideLinePosition points to one end of such a line by reference and index, reads that
' point live, and orders positions by X only. GetPointKey is direction independent, so a line and
' its reverse share one key.
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' 領域の分割線を表すオブジェクト
''' </summary>
<Serializable()> _
Public Class SdoRegionDivideLine
    Private _point0 As SdoPoint
    Private _point1 As SdoPoint
    ''' <summary>
    ''' Both invalid flags start False and change only through the Invalid property.
    ''' </summary>
    Private _invalid0 As Boolean
    Private _invalid1 As Boolean

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="point0">ポイント</param>
    ''' <param name="point1">ポイント</param>
    Public Sub New(ByVal point0 As SdoPoint, ByVal point1 As SdoPoint)
        _point0 = point0
        _point1 = point1
    End Sub

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="line">線分</param>
    Public Sub New(ByVal line As SdoLine)
        ' The ends are copied through the SdoPoint constructor, not stored from the SdoLine
        ' directly.
        _point0 = New SdoPoint(line.P1)
        _point1 = New SdoPoint(line.P2)
    End Sub

    ''' <summary>
    ''' 指定された位置のポイントを取得します。
    ''' </summary>
    ''' <param name="index">位置</param>
    ''' <value>ポイント</value>
    ''' <returns>ポイント</returns>
    Default Public Property Point(ByVal index As Integer) As SdoPoint
        Get
            ' Any index other than 0, including negative values or 2, selects the second point.
            If index = 0 Then
                Return _point0
            Else
                Return _point1
            End If
        End Get
        Set(ByVal Value As SdoPoint)
            If index = 0 Then
                _point0 = Value
            Else
                _point1 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' 指定された位置のポイントが無効かを取得します。
    ''' </summary>
    ''' <param name="index">位置</param>
    Property Invalid(ByVal index As Integer) As Boolean
        Get
            If index = 0 Then
                Return _invalid0
            Else
                Return _invalid1
            End If
        End Get
        Set(ByVal Value As Boolean)
            If index = 0 Then
                _invalid0 = Value
            Else
                _invalid1 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' 指定されたポイントを一意に識別するキーを取得する
    ''' </summary>
    ''' <returns>キー</returns>
    Public Function GetPointKey() As String
        Dim key As String = Nothing
        Dim u0 As String = SdoPoint.GetRoundPoint(_point0).ToString
        Dim u1 As String = SdoPoint.GetRoundPoint(_point1).ToString
        ' The smaller rounded text goes first, joined by a colon, so swapping the two ends gives
        ' the same key.
        If u0 <= u1 Then
            key = u0 & ":" & u1
        Else
            key = u1 & ":" & u0
        End If
        Return key
    End Function

End Class

''' <summary>
''' 領域の分割線のポジション情報を表すオブジェクト
''' </summary>
<Serializable()> _
Public Class SdoRegionDivideLinePosition
    Implements IComparable(Of SdoRegionDivideLinePosition)

    ''' <summary>
    ''' Holds the line by reference, so later changes to the line's points show up through Point.
    ''' </summary>
    Public DivideLine As SdoRegionDivideLine = Nothing
    Public PointIndex As Integer = 0

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="divideLine">分割線</param>
    ''' <param name="pointIndex">ポジション位置</param>
    Public Sub New(ByVal divideLine As SdoRegionDivideLine, _
                   ByVal pointIndex As Integer)
        Me.DivideLine = divideLine
        Me.PointIndex = pointIndex
    End Sub

    ''' <summary>
    ''' ポジションの座標値を取得します。
    ''' </summary>
    ''' <value>座標値</value>
    ''' <returns>座標値</returns>
    ReadOnly Property Point() As SdoPoint
        Get
            ' Reads through the line's default property on every call rather than storing a copy.
            Return DivideLine(PointIndex)
        End Get
    End Property

    ''' <summary>
    ''' 任意の線オブジェクトを比較し、指定されたオブジェクトが小さい場合、負の値を、等しい場合ゼロを、大きい場合正の数を返します。
    ''' </summary>
    ''' <param name="other">比較する線オブジェクト</param>
    ''' <returns>比較結果</returns>
    Public Function CompareTo(ByVal other As SdoRegionDivideLinePosition) As Integer Implements IComparable(Of SdoRegionDivideLinePosition).CompareTo
        Dim result As Integer = 0
        ' Only X is compared. Positions with equal X return 0 whatever their Y, so their relative
        ' order after a sort is not defined.
        If Point.X < other.Point.X Then
            result = -1
        ElseIf Point.X > other.Point.X Then
            result = 1
        End If
        Return result
    End Function

End Class
