' Models an arc as a circle given by Center and Radius plus StartAngle and EndAngle in radians,
' with Vertexes(0) and Vertexes(1) holding the arc's two endpoints. Editing uses three handles
' that CreateEditHandles builds: start, end, and a 中心点 handle placed on the arc at its mid angle.
' DrawEditHandleMoving previews a drag of those handles and MoveHandleOffset commits it by
' computing Center and Radius from the three points, so CreateEditHandles must run before either
' of them. Rotation, mirroring and handle edits re-derive the angles from Center and the endpoint
' vertexes, and LoadXml does the same when an angle attribute is absent; RefreshVertex works the
' other way, from the angles to the vertexes. A Radius of 0 marks a degenerate arc, which
' RefreshBefore turns into a straight two-point segment.
Imports Belnedex.DrawingObjects.Utilities

''' <summary>
''' 円弧図形クラス
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class SdoArcShape
    Inherits SdoShape

#Region " メンバー "

    ''' <summary>開始角度(ラジアン, X軸0,Y軸90°)</summary>
    Public StartAngle As Double = 0

    ''' <summary>終了角度(ラジアン, X軸0,Y軸90°)</summary>
    Public EndAngle As Double = 0

#End Region

#Region " 初期化 "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="ownerCollection">所有者のコレクション</param>
    ''' <param name="key">キー</param>
    ''' <param name="layerKey">Layerのキー</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ownerCollection As SdoShapeCollection, _
                   ByVal key As Integer, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
    End Sub

#End Region

#Region " プロパティ等 "

    ''' <summary>図形種類を表す</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return Belnedex.DrawingObjects.SdoShapeTypes.円弧
        End Get
    End Property

    ''' <summary>
    ''' 図形の次元
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元1
        End Get
    End Property

#End Region

#Region " 描画等 "

    ''' <summary>
    ''' 編集ハンドルの移動による描画(移動中)
    ''' </summary>
    ''' <param name="d">描画対象のデバイス等</param>
    ''' <param name="editHandle">編集中の編集ハンドル</param>
    ''' <param name="offsetX">移動距離(X)</param>
    ''' <param name="offsetY">移動距離(Y)</param>
    ''' <remarks></remarks>
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
        ' The 移動 handle drags the whole shape, so the preview is the ordinary move preview rather
        ' than a reshaped arc.
        If (editHandle.HandleType = SdoShapeEditHandleTypes.移動) Then
            Me.DrawMoving(d, offsetX, offsetY)
        Else
            ' Handle indexes 0, 1 and 2 are the start, end and 中心点 handles, in the order
            ' CreateEditHandles adds them. With fewer than three handles nothing is previewed for
            ' a reshaping drag.
            If (Me._editHandles.Count >= 3) Then
                Dim pt0 As SdoPoint = Me._editHandles.Item(0).Point
                Dim pt1 As SdoPoint = Me._editHandles.Item(1).Point
                Dim pt2 As SdoPoint = Me._editHandles.Item(2).Point

                ' Only the dragged handle's point is offset; the other two stay where they are, so
                ' the preview arc still passes through the two untouched handles.
                Select Case editHandle.HandleType
                    Case SdoShapeEditHandleTypes.始点
                        pt0.X += offsetX
                        pt0.Y += offsetY
                    Case SdoShapeEditHandleTypes.終点
                        pt1.X += offsetX
                        pt1.Y += offsetY
                    Case SdoShapeEditHandleTypes.中心点
                        pt2.X += offsetX
                        pt2.Y += offsetY
                End Select

                Dim center As SdoPoint = New SdoPoint()
                Dim radius As Double = 0
                ' The points go in as start, middle handle, end, the same order MoveHandleOffset
                ' uses, so the preview matches the arc that is committed on release. When
                ' GetCircleData returns False, nothing is drawn for this frame.
                If (SdoTools.GetCircleData(pt0, pt2, pt1, center, radius) = True) Then
                    Dim points As SdoPointCollection = Nothing
                    ' When CCW returns 1 for start, end, middle, the endpoints are swapped before
                    ' points are generated. MoveHandleOffset makes the same swap before it stores
                    ' Vertexes.
                    If (SdoTools.CCW(pt0, pt1, pt2) = 1) Then
                        points = SdoTools.CreateArcPoints(center, radius, pt1, pt0, Me.CircleDivMinCount, Me.CircleDivMaxLineLength)
                    Else
                        points = SdoTools.CreateArcPoints(center, radius, pt0, pt1, Me.CircleDivMinCount, Me.CircleDivMaxLineLength)
                    End If
                    d.Device.DrawLines(d.DrawPen, points)
                End If
            End If
        End If
    End Sub

#End Region

#Region " 編集ハンドル等 "

    ''' <summary>
    ''' 編集ハンドルの生成
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CreateEditHandles()
        ' The collection is reused and cleared, so the handle order is rebuilt each time: start at
        ' index 0, end at 1, 中心点 at 2. DrawEditHandleMoving and MoveHandleOffset read exactly
        ' these indexes.
        If Me._editHandles Is Nothing Then
            Me._editHandles = New SdoShapeEditHandleCollection()
        End If
        Me._editHandles.Clear()

        Me._editHandles.Add(SdoShapeEditHandleTypes.始点, Me.Vertexes.Item(0), Me.MoveLocked, Me.SizeLocked, False)
        Me._editHandles.Add(SdoShapeEditHandleTypes.終点, Me.Vertexes.Item(1), Me.MoveLocked, Me.SizeLocked, False)

        '中心点座標
        Dim angleStart As Double = Me.StartAngle
        Dim angleEnd As Double = Me.EndAngle
        ' The arc runs from StartAngle to EndAngle; when End is numerically smaller, the arc wraps
        ' through angle 0, so 2π is added before averaging. Example: Start 3π/2 (4.712) and End
        ' π/2 (1.571) give End 7.854 and a mid angle of 6.283 = 2π, pointing along +X. Without the
        ' wrap the mean would be π, on the opposite side of the circle.
        If (angleEnd < angleStart) Then
            angleEnd += Math.PI * 2
        End If
        Dim angleCenter As Double = (angleStart + angleEnd) / 2

        ' The 中心点 handle lies on the circumference at the mid angle: the point Radius to the right
        ' of Center is rotated about Center by angleCenter.
        Dim pt0 As SdoPoint = New SdoPoint(Me.Center.X + Me.Radius, Me.Center.Y)
        Dim pt1 As SdoPoint = SdoTools.GetRotationPoint(pt0, Me.Center, angleCenter)
        Me._editHandles.Add(SdoShapeEditHandleTypes.中心点, pt1, Me.MoveLocked, Me.SizeLocked, False)

        ' No 移動 handle is added when Radius is 0.
        If (Me.Radius <> 0) Then
            Me._editHandles.Add(SdoShapeEditHandleTypes.移動, Me._pin, Me.MoveLocked, Me.SizeLocked, False)
        End If

        '接続点
        If (Me._parentShapeKey = -1 OrElse Me.ParentAsync = True) Then
            ' Connection-point handles are added only for shapes with no parent (key -1) or whose
            ' ParentAsync is True.
            Me.AddConnectPointEditHandle(Me._editHandles)
        End If

        '子要素
        For Each key As Integer In Me.ChildShapeKeys
            ' Child keys no longer present in the owner collection are skipped; each existing
            ' child rebuilds its own handles.
            If (Me._ownerCollection.Contains(key) = True) Then
                Me._ownerCollection.Item(key).CreateEditHandles()
            End If
        Next

    End Sub

    ''' <summary>
    ''' 編集ハンドルの指定距離だけの移動
    ''' </summary>
    ''' <param name="editHandle">移動する編集ハンドル</param>
    ''' <param name="offsetX">移動距離(X)</param>
    ''' <param name="offsetY">移動距離(Y)</param>
    ''' <remarks></remarks>
    Public Overrides Sub MoveHandleOffset(ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
        ' The 移動 handle translates the shape through MoveOffset; every other handle type reshapes
        ' the arc from the three handle points.
        If (editHandle.HandleType = SdoShapeEditHandleTypes.移動) Then

            Me.MoveOffset(offsetX, offsetY)

        Else
            ' Handles 0 to 2 are read without a count check, so CreateEditHandles must already
            ' have produced them.
            Dim pt0 As SdoPoint = Me._editHandles.Item(0).Point
            Dim pt1 As SdoPoint = Me._editHandles.Item(1).Point
            Dim pt2 As SdoPoint = Me._editHandles.Item(2).Point

            Select Case editHandle.HandleType
                Case SdoShapeEditHandleTypes.始点
                    pt0.X += offsetX
                    pt0.Y += offsetY
                Case SdoShapeEditHandleTypes.終点
                    pt1.X += offsetX
                    pt1.Y += offsetY
                Case SdoShapeEditHandleTypes.中心点
                    pt2.X += offsetX
                    pt2.Y += offsetY
            End Select

            ' If CCW returns 1 for start, end, middle, start and end are swapped so that the
            ' stored endpoint order matches what the preview drew.
            If (SdoTools.CCW(pt0, pt1, pt2) = 1) Then
                Dim temp As SdoPoint = pt0
                pt0 = pt1
                pt1 = temp
            End If

            '中心点、半径設定
            If (SdoTools.GetCircleData(pt0, pt2, pt1, Me.Center, Me.Radius) = True) Then

                '回転があれば逆回し
                If (Me._angleRadians <> 0) Then
                    ' For a rotated shape (_angleRadians ≠ 0), the endpoints are rotated back by
                    ' −_angleRadians about the new Center. Vertexes and the angles derived from
                    ' them are therefore kept in the unrotated frame.
                    Dim angle As Double = 0
                    If (Me._angleRadians <> 0) Then
                        angle = -Me._angleRadians
                    End If
                    pt0 = SdoTools.GetRotationPoint(pt0, Me.Center, angle)
                    pt1 = SdoTools.GetRotationPoint(pt1, Me.Center, angle)
                End If

                Me.Vertexes.Item(0) = pt0
                Me.Vertexes.Item(1) = pt1

                ' Each angle is taken from Center toward its stored endpoint, so the angles stay
                ' consistent with Vertexes when RefreshBefore generates points.
                Me.StartAngle = SdoTools.GetLineAngle(Me.Center, pt0)
                Me.EndAngle = SdoTools.GetLineAngle(Me.Center, pt1)
            Else
                ' This branch runs when GetCircleData returned False, and the arc degrades to a
                ' straight segment. If start and end coincide, the middle handle's point becomes
                ' the end.
                If (pt0.Identical(pt1) = True) Then
                    pt1 = pt2
                End If

                Me.Vertexes.Item(0) = pt0
                Me.Vertexes.Item(1) = pt1
                ' Radius 0 is the marker RefreshBefore checks in order to draw the two vertexes as
                ' a line. With Center at their midpoint, the two angles point in opposite
                ' directions.
                Me.Radius = 0
                Me.Center = SdoTools.GetMiddlePoint(pt0, pt1)
                Me.StartAngle = SdoTools.GetLineAngle(Me.Center, pt0)
                Me.EndAngle = SdoTools.GetLineAngle(Me.Center, pt1)
            End If
        End If
    End Sub

#End Region

#Region " Import/ Serialize / Deserialize"

    ''' <summary>
    ''' インポート
    ''' </summary>
    ''' <param name="sourceItem">インポートする図形</param>
    ''' <remarks></remarks>
    Public Overrides Sub Import(ByVal sourceItem As SdoShape)
        ' Base fields are copied first. The angles are copied only when the source is also an
        ' SdoArcShape; otherwise this arc keeps its current angles.
        MyBase.Import(sourceItem)

        Dim source As SdoArcShape = TryCast(sourceItem, SdoArcShape)
        If (source IsNot Nothing) Then

            Me.StartAngle = source.StartAngle
            Me.EndAngle = source.EndAngle

        End If
    End Sub

    ''' <summary>
    ''' シリアライズデータを返す
    ''' </summary>
    ''' <param name="isClipboardCopy">クリップボードへの複製か？</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Serialize(ByVal isClipboardCopy As Boolean) As SdoSerializeData
        Dim datas As SdoSerializeData = MyBase.Serialize(isClipboardCopy)

        ' These keys must match the names Deserialize looks up.
        datas.Add("StartAngle", SerializeTools.ToBytes(Me.StartAngle))
        datas.Add("EndAngle", SerializeTools.ToBytes(Me.EndAngle))

        Return datas
    End Function

    ''' <summary>
    ''' シリアライズデータから図形を構築する
    ''' </summary>
    ''' <param name="datas">データ</param>
    ''' <remarks></remarks>
    Protected Overrides Sub Deserialize(ByVal datas As SdoSerializeData)
        MyBase.Deserialize(datas)

        ' An entry that is Nothing or not a byte array leaves the current angle unchanged (0 on a
        ' new shape). Each value is read from offset 0 of its own array.
        Dim dataStartAngle As Byte() = TryCast(datas("StartAngle"), Byte())
        Dim indexStartAngle As Integer = 0
        If (dataStartAngle IsNot Nothing) Then
            Me.StartAngle = SerializeTools.ToDouble(dataStartAngle, indexStartAngle)
        End If

        Dim dataEndAngle As Byte() = TryCast(datas("EndAngle"), Byte())
        Dim indexEndAngle As Integer = 0
        If (dataEndAngle IsNot Nothing) Then
            Me.EndAngle = SerializeTools.ToDouble(dataEndAngle, indexEndAngle)
        End If
    End Sub

#End Region

#Region " 図形の変形等 "

    ''' <summary>
    ''' リフレッシュ処理(前処理)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub RefreshBefore()
        ' The pin follows Center unless its type is Custom; the zero-radius branch below moves it
        ' to the recomputed Center regardless.
        If (Me._pinType <> SdoShapePinTypes.Custom) Then
            Me._pin = Me.Center
        End If

        ' Both angles are normalized with RepairRadians before any points are generated from them.
        Me.StartAngle = SdoMath.RepairRadians(Me.StartAngle)
        Me.EndAngle = SdoMath.RepairRadians(Me.EndAngle)

        Dim points As SdoPointCollection = Nothing
        ' With Radius 0, WorkDatas gets only the two endpoint vertexes, and Center is recomputed
        ' as their midpoint.
        If (Me.Radius = 0) Then
            points = New SdoPointCollection()
            points.Add(Me.Vertexes.Item(0))
            points.Add(Me.Vertexes.Item(1))

            Me.Center = SdoTools.GetMiddlePoint(Me.Vertexes.Item(0), Me.Vertexes.Item(1))
            Me._pin = Me.Center
        Else
            ' Otherwise the arc is approximated by points from StartAngle to EndAngle, subdivided
            ' according to CircleDivMinCount and CircleDivMaxLineLength.
            points = SdoTools.CreateArcPoints(Me.Center, Me.Radius, Me.StartAngle, Me.EndAngle, Me.CircleDivMinCount, Me.CircleDivMaxLineLength)
        End If

        '作業用ジオメトリデータに保持
        Me.WorkDatas.Import(points)
    End Sub

    ''' <summary>
    ''' 相対的に回転する(RotationRelativeの具体的な処理を行う)
    ''' </summary>
    ''' <param name="center">回転中心</param>
    ''' <param name="relativeAngleRadians">相対角度(ラジアン)</param>
    ''' <remarks></remarks>
    Friend Overrides Sub RotationRelative(ByVal center As SdoPoint, ByVal relativeAngleRadians As Double)
        ' After the base rotation, the angles are re-derived from Center toward the first and last
        ' vertex as they stand, keeping them in step with the endpoints.
        MyBase.RotationRelative(center, relativeAngleRadians)

        Me.StartAngle = SdoTools.GetLineAngle(Me.Center, Me.Vertexes.Item(0))
        Me.EndAngle = SdoTools.GetLineAngle(Me.Center, Me.Vertexes.Item(Me.Vertexes.Count - 1))
    End Sub

    ''' <summary>
    ''' 水平反転する
    ''' </summary>
    ''' <param name="pinX">反転軸のX座標</param>
    ''' <param name="ignoreSync">スレーブの同期を無視するか？(スレーブによる呼び出し時に使用)</param>
    ''' <remarks></remarks>
    Public Overrides Sub ReverseHorizon(ByVal pinX As Double, Optional ByVal ignoreSync As Boolean = False)
        ' As in RotationRelative, the angles are recomputed from the mirrored endpoints rather
        ' than transformed arithmetically.
        MyBase.ReverseHorizon(pinX, ignoreSync)

        Me.StartAngle = SdoTools.GetLineAngle(Me.Center, Me.Vertexes.Item(0))
        Me.EndAngle = SdoTools.GetLineAngle(Me.Center, Me.Vertexes.Item(Me.Vertexes.Count - 1))
    End Sub

    ''' <summary>
    ''' 垂直反転する
    ''' </summary>
    ''' <param name="pinY">反転軸のY座標</param>
    ''' <param name="ignoreSync">スレーブの同期を無視するか？(スレーブによる呼び出し時に使用)</param>
    ''' <remarks></remarks>
    Public Overrides Sub ReverseVertical(ByVal pinY As Double, Optional ByVal ignoreSync As Boolean = False)
        MyBase.ReverseVertical(pinY, ignoreSync)

        Me.StartAngle = SdoTools.GetLineAngle(Me.Center, Me.Vertexes.Item(0))
        Me.EndAngle = SdoTools.GetLineAngle(Me.Center, Me.Vertexes.Item(Me.Vertexes.Count - 1))
    End Sub

#End Region

#Region " Xml入出力 "

    ''' <summary>
    ''' Xmlから読込
    ''' </summary>
    ''' <param name="parent">読込対象のXmlNode</param>
    ''' <param name="args">読込時に必要なデータ</param>
    ''' <remarks></remarks>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement, ByVal args As SdoReadXmlIOArgs)
        ' Base LoadXml runs first, so Center and Vertexes are already loaded for the fallbacks
        ' below.
        MyBase.LoadXml(parent, args)

        '開始角度
        If (XmlTools.ContainsAttribute(parent, "StartAngle") = True) Then
            Me.StartAngle = XmlTools.GetAttributeValueDouble(parent, "StartAngle")
        Else
            ' Without the attribute, the start angle is derived from Center toward the start
            ' vertex.
            Me.StartAngle = SdoTools.GetLineAngle(Me.Center, Me.Vertexes.Item(0))
        End If

        '終了角度
        If (XmlTools.ContainsAttribute(parent, "EndAngle") = True) Then
            Me.EndAngle = XmlTools.GetAttributeValueDouble(parent, "EndAngle")
        Else
            ' This fallback uses Vertexes(1) as the end point, while the transform methods use the
            ' last vertex; the two agree when the arc has exactly two vertexes.
            Me.EndAngle = SdoTools.GetLineAngle(Me.Center, Me.Vertexes.Item(1))
        End If
    End Sub

    ''' <summary>
    ''' Xmlへ書込を行う
    ''' </summary>
    ''' <param name="writer">書込先</param>
    ''' <param name="args">書込時に必要なデータ</param>
    ''' <remarks></remarks>
    Public Overrides Sub WriteXmlAttribute(ByVal writer As System.Xml.XmlWriter, ByVal args As SdoWriteXmlIOArgs)
        MyBase.WriteXmlAttribute(writer, args)

        ' These attribute names match the ones LoadXml checks for.
        XmlTools.WriteAttribute(writer, "StartAngle", Me.StartAngle)
        XmlTools.WriteAttribute(writer, "EndAngle", Me.EndAngle)
    End Sub

#End Region

#Region " Extra管理 "

    ''' <summary>頂点を更新する</summary>
    ''' <remarks></remarks>
    Public Sub RefreshVertex()
        ' This is the inverse of the angle derivation: each endpoint is the point Radius to the
        ' right of Center, rotated about Center by its angle. Example: Center (10,0), Radius 5 and
        ' StartAngle π/2 turn (15,0) a quarter turn to (10,5), with 0 on the X axis and π/2 on the
        ' Y axis.
        Dim v0 As New SdoPoint(Me.Center)
        v0.Offset(Me.Radius, 0)
        v0.Rotation(Me.Center, Me.StartAngle)
        Me.Vertexes.Item(0) = v0

        Dim v1 As New SdoPoint(Me.Center)
        v1.Offset(Me.Radius, 0)
        v1.Rotation(Me.Center, Me.EndAngle)
        Me.Vertexes.Item(1) = v1
    End Sub

#End Region

End Class
