''' <summary>
''' スプラインシェイプデータを表します。
''' </summary>
<Serializable()> _
Public Class SdoSplineShape
    Inherits SdoShape

    Public Sub New(ByVal ownerCollection As SdoShapeCollection, ByVal key As Integer, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
    End Sub

    ''' <summary>
    ''' シェイプ種別を取得します。
    ''' </summary>
    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.スプライン
        End Get
    End Property

    ''' <summary>
    ''' シェイプ次元を取得します。
    ''' </summary>
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元1
        End Get
    End Property

    ''' <summary>
    ''' Drags the whole shape when the move handle is held. Otherwise it redraws the spline with one
    ''' vertex shifted by the offset, as a 25-step preview of what RefreshBefore builds at 50 steps.
    ''' </summary>
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
        If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
            Me.DrawMoving(d, offsetX, offsetY)
            Return
        End If
        Dim g As SdoDevice = d.Device

        ' The upper bound Count+1 gives Count+2 slots: vertex i sits at index i+1, and slots 0 and
        ' last are padding. For example, 3 vertices occupy indices 1..3 of 0..4, so every segment
        ' has a point before and after it.
        Dim vcvt(Me.Vertexes.Count + 1) As SdoPoint
        Dim i As Integer
        For i = 0 To Me.Vertexes.Count - 1
            vcvt(i + 1) = Me.Vertexes.Item(i)
        Next

        ' The start handle maps to vertex 0, the end handle to the last vertex, and any other
        ' handle to its own vertex index. The +1 below skips the padding slot.
        Dim pHndlIndex As Integer = 0
        Select Case editHandle.HandleType
            Case SdoShapeEditHandleTypes.始点
                pHndlIndex = 0
            Case SdoShapeEditHandleTypes.終点
                pHndlIndex = Me.Vertexes.Count - 1
            Case Else '頂点
                pHndlIndex = editHandle.VertexesPointIndex
        End Select
        With vcvt(pHndlIndex + 1)
            .X += offsetX
            .Y += offsetY
        End With

        ' The padding is copied only after the offset is applied, so a dragged start or end point
        ' is duplicated at its new position.
        vcvt(0) = vcvt(1)
        vcvt(vcvt.Length - 1) = vcvt(vcvt.Length - 2)

        ' Segment i runs between vcvt(i) and vcvt(i+1), with control points computed from its two
        ' neighbours. Count vertices therefore give Count-1 segments, and a single vertex draws
        ' nothing.
        For i = 1 To Me.Vertexes.Count - 1
            Dim cvs As SdoPoint4 = SdoTools.GetBezierCvt(vcvt(i - 1), vcvt(i), vcvt(i + 1), vcvt(i + 2))
            Dim p1 As New SdoPoint(cvs.X1, cvs.Y1)
            For j As Integer = 1 To 25
                ' t goes 0.04, 0.08, … 1.0, and p1 begins at the segment's first control point, so
                ' consecutive lines join end to end.
                Dim t As Double = j / 25
                Dim p2 As SdoPoint = SdoTools.GetBezierData(cvs, t)
                g.DrawLine(d.DrawPen, p1, p2)
                p1 = p2
            Next
        Next
    End Sub

    Public Overrides Sub MoveVertexePoint(ByVal vertexeIndex As Integer, ByVal newPoint As SdoPoint)
        ' Vertex editing reuses the shared routine of SdoLineShape on this shape's vertex list.
        SdoLineShape.MoveVertexePoint(Me.Vertexes, vertexeIndex, newPoint)
    End Sub

    ''' <summary>
    ''' Rebuilds WorkDatas, the sampled outline, from the vertices. With two or fewer points it
    ''' stores them unchanged as a straight line or a single point.
    ''' </summary>
    Protected Overrides Sub RefreshBefore()
        WorkDatas.Clear()
        Dim vc As Integer = Me.Vertexes.Count
        ' 点数が2つ以下の場合はそのまま作図対象とする
        If vc <= 2 Then
            For j As Integer = 0 To vc - 1
                Me.WorkDatas.Add(Me.Vertexes.Item(j).X, Me.Vertexes.Item(j).Y)
            Next
        Else
            '曲線の表示用描画点の作成
            Dim vcvt(vc + 1) As SdoPoint
            For i As Integer = 1 To vc
                vcvt(i) = New SdoPoint(Me.Vertexes.Item(i - 1).X, Me.Vertexes.Item(i - 1).Y)
            Next
            vcvt(0) = vcvt(1)
            vcvt(vc + 1) = vcvt(vc)
            For i As Integer = 1 To vc - 1
                Dim cvs As SdoPoint4 = SdoTools.GetBezierCvt(vcvt(i - 1), vcvt(i), vcvt(i + 1), vcvt(i + 2))
                ' Each segment adds its first point plus 50 samples, which is 51 points. For
                ' example, 3 vertices give 2 segments and 102 points before Optimize.
                Me.WorkDatas.Add(cvs.X1, cvs.Y1)
                For j As Integer = 1 To 50
                    Dim t As Double = j / 50
                    Dim p2 As SdoPoint = SdoTools.GetBezierData(cvs, t)
                    Me.WorkDatas.Add(p2.X, p2.Y)
                Next
            Next
        End If

        Me.WorkDatas.Optimize()

        ' Unless the pin is custom, it is re-centred on the bounding box of the freshly sampled
        ' outline.
        If _pinType <> SdoShapePinTypes.Custom Then
            _pin = Me.WorkDatas.GetRectRegion.Center
        End If
    End Sub
End Class
