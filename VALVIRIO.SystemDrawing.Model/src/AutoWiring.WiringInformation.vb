' Holds per-point wiring data and the geometry helpers AutoWiring uses for layout: a segment
' intersection test, its extension to a polyline, and two overloads that choose the master indoor
' unit. IsCrossLineList walks consecutive point pairs and hands each pair to IsCrossLine. Both
' GetMaster overloads read the first outdoor unit from _ts, filter indoor units through
' IsHeadderLC, and then choose by how many units matched. They differ only in taking plain shapes
' or IndoorUnit wrappers, and the wrapper overload returns the wrapped Shape.
Imports System.Math
Imports Belnedex.DrawingObjects


Imports C1.Win.C1Command
Imports VALVIRIO.SystemDrawing.Model.UnitHeight_Default

Partial Public Class AutoWiring

    ''' <summary>
    ''' かんたん配管ブロックの中で、かんたん配管用ブロック配線情報とかんたん配管用ブロックをの中で、セットとして配線のためのクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class WiringInformation

        Public X As Double

        Public Y As Double
        Public Direction As RootingTypes

        Public IsOutdoor As Boolean

        ''' <summary>
        ''' Set only by SetMaster below; nothing in this class clears it.
        ''' </summary>
        Public IsMaster As Boolean

        ''' <summary>
        ''' 垂直主管((屋内機ヘッダー最左端)用
        ''' </summary>
        ''' <remarks></remarks>
        Public Vertical As Double


        Public Sub SetMaster()
            Me.IsMaster = True
        End Sub
    End Class

    ''' <summary>
    ''' 線分が交差するか確認する
    ''' </summary>
    ''' <param name="a0"></param>
    ''' <param name="a1"></param>
    ''' <param name="b0"></param>
    ''' <param name="b1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsCrossLine(ByVal a0 As Point, ByVal a1 As Point, ByVal b0 As Point, ByVal b1 As Point) As Boolean

        ' Each value is a 2D cross product giving the side of one segment's line an endpoint lies
        ' on: nAn and nAeb place a0 and a1 against line b0-b1, and nBn and nBeb place b0 and b1
        ' against line a0-a1. Opposite signs mean opposite sides, and zero means on the line.
        Dim nAn As Long = (b0.X - b1.X) * (a0.Y - b0.Y) + (b0.Y - b1.Y) * (b0.X - a0.X)
        Dim nAeb As Long = (b0.X - b1.X) * (a1.Y - b0.Y) + (b0.Y - b1.Y) * (b0.X - a1.X)
        Dim nBn As Long = (a0.X - a1.X) * (b0.Y - a0.Y) + (a0.Y - a1.Y) * (a0.X - b0.X)
        Dim nBeb As Long = (a0.X - a1.X) * (b1.Y - a0.Y) + (a0.Y - a1.Y) * (a0.X - b1.X)

        ' A proper crossing needs both products negative. Example: a=(0,0)-(10,0) and
        ' b=(5,-5)-(5,5) give nAn=-50, nAeb=50, nBn=50, nBeb=-50, so True. If some value is zero
        ' but the segments are not collinear, as when an endpoint only touches, neither branch
        ' matches and False is returned.
        If nBn * nBeb < 0 AndAlso nAn * nAeb < 0 Then
            Return True
        ElseIf nAn = 0 AndAlso nAeb = 0 AndAlso nBn = 0 AndAlso nBeb = 0 Then
            If a0.X - a1.X = 0 Then
                If a0.Y >= a1.Y Then
                    If (a0.Y <= b0.Y AndAlso a0.Y <= b1.y) OrElse (a1.Y >= b0.Y AndAlso a1.Y >= b1.y) Then
                        Return False
                    End If
                Else
                    If (a1.Y <= b0.Y AndAlso a1.Y <= b1.y) OrElse (a0.Y >= b0.Y AndAlso a0.Y >= b1.y) Then
                        Return False
                    End If
                End If

            Else
                If a0.X >= a1.X Then
                    If (a0.X <= b0.X AndAlso a0.X <= b1.X) OrElse (a1.X >= b0.X AndAlso a1.X >= b1.X) Then
                        Return False
                    End If

                Else
                    ' Example: a=(0,0)-(10,0) and b=(10,0)-(20,0) give a1.X <= both b X values, so
                    ' the segments only meet end to end and False is returned.
                    If (a1.X <= b0.X AndAlso a1.X <= b1.X) OrElse (a0.X >= b0.X AndAlso a0.X >= b1.X) Then
                        Return False
                    End If

                End If


            End If

            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' 線分が折れている複数の線分のいずれかと交差するか確認する
    ''' </summary>
    ''' <param name="p0"></param>
    ''' <param name="p1"></param>
    ''' <param name="posList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsCrossLineList(ByVal p0 As Point, ByVal p1 As Point, ByRef posList As List(Of Point)) As Boolean
        Dim flg As Boolean = False

        ' Stops at the first crossing pair. With fewer than two points the loop never runs and the
        ' result is False. posList is only read even though it is passed ByRef.
        For index = 0 To posList.Count - 2
            If Me.IsCrossLine(p0, p1, posList(index), posList(index + 1)) Then
                flg = True
                Exit For
            End If
        Next
        Return flg
    End Function

    ''' <summary>
    ''' マスター機の取得
    ''' </summary>
    ''' <param name="baseIndoorUnits"></param>
    ''' <remarks></remarks>
    Public Function GetMaster(ByVal baseIndoorUnits As List(Of Belnedex.DrawingObjects.SdoShape)) As Belnedex.DrawingObjects.SdoShape

        '室外機ブロックの座標を取得します
        Dim outdoorBlockPoint = Me._ts.OutdoorUnits.First.Shape.Pin

        Dim master As Belnedex.DrawingObjects.SdoShape = Nothing
        ' An empty input returns Nothing, but only after the first outdoor unit has been read
        ' above.
        If baseIndoorUnits.Count = 0 Then
            Return Nothing
        End If

        '室内機の左端で、かつ下位にあるブロックを取得します
        Dim orderItemsHeader = From i As Belnedex.DrawingObjects.SdoShape In baseIndoorUnits Where Me.IsHeadderLC(i)
        Dim headerCount = orderItemsHeader.Count

        '下位に左端があるもので、Ｙ最大のマスター機ブロックを取得します

        Select Case headerCount

            Case 0
                ' Only units whose Pin.Y is at most the outdoor pin Y times GRID_SIZE count, and
                ' the lowest Y among them is taken. At least one unit must pass that limit,
                ' because Min over an empty sequence throws.
                Dim minY As Double = baseIndoorUnits.Where(Function(inner) inner.Pin.Y <= (outdoorBlockPoint.Y) * GRID_SIZE).Min(Function(inner) inner.Pin.Y)
                ' Several units can share minY. Their order is kept, so the first one in input
                ' order wins. Only units within the outdoor limit are considered.
                master = (From i As Belnedex.DrawingObjects.SdoShape In baseIndoorUnits Where i.Pin.Y = minY AndAlso i.Pin.Y <= (outdoorBlockPoint.Y) * GRID_SIZE Order By i.Pin.Y Descending).First()
            Case 1 '下位に左端が一個でも、Ｙ最大のマスター機ブロックを取得します
                ' A single header unit is returned without the Y limit check used in the other
                ' cases.
                master = orderItemsHeader.First
            Case Else
                '（複数ある場合）室外機より上で、下位に左端があるもので、Ｙ最大のマスター機ブロックを取得します
                Dim minY As Double = orderItemsHeader.Where(Function(inner) inner.Pin.Y <= (outdoorBlockPoint.Y) * GRID_SIZE).Min(Function(inner) inner.Pin.Y)
                ' Uses the same rule as the zero-header case, but only over header units, so ties
                ' on minY go to the first header in input order.
                master = (From i As Belnedex.DrawingObjects.SdoShape In orderItemsHeader Where i.Pin.Y = minY AndAlso i.Pin.Y <= (outdoorBlockPoint.Y) * GRID_SIZE Order By i.Pin.Y Descending).First()
        End Select

        Return master

    End Function


    ''' <summary>
    ''' マスター機の取得
    ''' </summary>
    ''' <param name="baseIndoorUnits"></param>
    ''' <remarks></remarks>
    Public Function GetMaster(ByVal baseIndoorUnits As List(Of IndoorUnit)) As Belnedex.DrawingObjects.SdoShape

        '室外機を取得します
        Dim outdoorUnit = Me._ts.OutdoorUnits.First

        If baseIndoorUnits.Count = 0 Then
            Return Nothing
        End If

        '室内機の左端で、かつ下位にあるブロックを取得します
        Dim orderItemsHeader = From i As IndoorUnit In baseIndoorUnits Where Me.IsHeadderLC(i.Shape)
        Dim headerCount = orderItemsHeader.Count

        '下位に左端があるもので、Ｙ最大のマスター機ブロックを取得します

        Select Case headerCount

            Case 0
                Dim minY As Double = baseIndoorUnits.Where(Function(inner) inner.Shape.Pin.Y <= (outdoorUnit.Shape.Pin.Y) * GRID_SIZE).Min(Function(inner) inner.Shape.Pin.Y)
                ' Selects the same way as the overload above.
                Return (From i As IndoorUnit In baseIndoorUnits Where i.Shape.Pin.Y = minY AndAlso i.Shape.Pin.Y <= (outdoorUnit.Shape.Pin.Y) * GRID_SIZE Order By i.Shape.Pin.Y Descending).First().Shape
            Case 1 '下位に左端が一個でも、Ｙ最大のマスター機ブロックを取得します
                Return orderItemsHeader.First.Shape
            Case Else
                '（複数ある場合）室外機より上で、下位に左端があるもので、Ｙ最大のマスター機ブロックを取得します
                Dim minY As Double = orderItemsHeader.Where(Function(inner) inner.Shape.Pin.Y <= (outdoorUnit.Shape.Pin.Y) * GRID_SIZE).Min(Function(inner) inner.Shape.Pin.Y)
                Return (From i As IndoorUnit In orderItemsHeader Where i.Shape.Pin.Y = minY AndAlso i.Shape.Pin.Y <= (outdoorUnit.Shape.Pin.Y) * GRID_SIZE Order By i.Shape.Pin.Y Descending).First().Shape

        End Select

    End Function


End Class
