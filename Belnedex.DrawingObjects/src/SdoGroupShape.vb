' Keeps a group shape whose outline comes from its children: it draws no line or fill of its own,
' and its size and aspect are locked. RefreshBefore rebuilds WorkDatas as the bounding rectangle
' of the non-group children that move with the group, measured in the group's unrotated frame.
' When that rectangle's rounded size differs from Width and Height, it also updates the size and
' moves the pin according to the pin type. Handle drags become MoveOffset for the move handle, or
' Resize followed by setting Pin for any other handle. Resize turns the target size into scale
' factors and applies ChangeScale while Angle is temporarily 0.
Option Strict On
Option Explicit On
Option Infer Off

Imports System

''' <summary>
''' グループシェイプクラスです。
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoGroupShape
    Inherits SdoShape

    ''' <summary>
    ''' SdoGroupShapeオブジェクトを初期化します。
    ''' </summary>
    ''' <param name="ownerCollection">所有元のシェイプコレクション</param>
    ''' <param name="key">シェイプキー</param>
    ''' <param name="layerKey">レイヤーキー</param>
    ''' <remarks></remarks>
    Public Sub New(ownerCollection As SdoShapeCollection, _
                   key As Integer, layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)

        ' Size and aspect are locked when the group is created.
        Me.SizeLocked = True
        Me.AspectLocked = True

        ' A group draws no outline or fill of its own.
        Me.LineDraw = False
        Me.FillDraw = False
    End Sub


    Public Overrides ReadOnly Property ShapeType As SdoShapeTypes
        Get
            Return SdoShapeTypes.グループ
        End Get
    End Property

    Public Overrides ReadOnly Property ShapeDimension As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元2
        End Get
    End Property


    ''' <summary>
    ''' シェイプ単体をオフセット指定で移動中に作画します。
    ''' </summary>
    ''' <param name="d">マウス操作時の作画への入力値</param>
    ''' <param name="offsetX">X座標のオフセット量</param>
    ''' <param name="offsetY">Y座標のオフセット量</param>
    ''' <remarks></remarks>
    Protected Overrides Sub DrawMovingMe(d As SdoMouseActionDrawArgs, _
             offsetX As Double, offsetY As Double)

        ' A moving preview is drawn only for a top-level group (ParentShapeKey -1) or when
        ' ParentAsync is set. Otherwise nothing is drawn here.
        If Me.ParentAsync OrElse _
           Me.ParentShapeKey = -1 Then
            MyBase.DrawMovingMe(d, offsetX, offsetY)
        End If
    End Sub

    ''' <summary>
    ''' 指定された座標が線上にあるかを検索します。
    ''' </summary>
    ''' <param name="searchPoint">検索座標</param>
    ''' <param name="foundPoint">一番近い線と検索座標を結ぶ点</param>
    ''' <param name="foundLinePoint1">一番近い線の始点</param>
    ''' <param name="foundLinePoint2">一番近い線の終点</param>
    ''' <returns>結果（True:線上にある False:線上にない）</returns>
    ''' <remarks></remarks>
    Public Overrides Function SearchPointOnLine(ByRef searchPoint As SdoPoint, _
            ByRef foundPoint As SdoPoint, _
            ByRef foundLinePoint1 As SdoPoint, _
            ByRef foundLinePoint2 As SdoPoint) As Boolean

        ' This always returns False, so a line search never lands on the group itself.
        Return False
    End Function

    ''' <summary>
    ''' 編集ハンドルの移動中に変形したシェイプを作画します。
    ''' </summary>
    ''' <param name="d">マウス操作時の作画への入力値</param>
    ''' <param name="editHandle">変形中の編集ハンドルの上に
    ''' マウスカーソルがある編集ハンドル</param>
    ''' <param name="offsetX">X座標のオフセット量</param>
    ''' <param name="offsetY">Y座標のオフセット量</param>
    ''' <remarks></remarks>
    Public Overrides Sub DrawEditHandleMoving(d As SdoMouseActionDrawArgs, _
            ByRef editHandle As SdoShapeEditHandle, _
            offsetX As Double, offsetY As Double)

        Me.DrawEditHandleMovingOfRectType(d, editHandle, offsetX, offsetY)
    End Sub

    ''' <summary>
    ''' 編集ハンドルを指定されたオフセット量移動します。
    ''' </summary>
    ''' <param name="editHandle">検索座標の対象となる編集ハンドル</param>
    ''' <param name="offsetX">X座標のオフセット量</param>
    ''' <param name="offsetY">Y座標のオフセット量</param>
    ''' <remarks></remarks>
    Public Overrides Sub MoveHandleOffset(ByRef editHandle As SdoShapeEditHandle, _
             offsetX As Double, offsetY As Double)

        ' The move handle shifts the whole group and stops. Every other handle resizes it.
        If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
            '移動ハンドルのとき、シェイプを移動
            MoveOffset(offsetX, offsetY)
            Return
        End If

        ' The returned values give a fixed point, a new size and a new pin. Pin is assigned after
        ' Resize, so it replaces whatever pin ChangeScale computed.
        Dim v As SdoRectangleShape.EditHandleMovedValues = _
            Me.GetEditHandleMovedValuesOfRectType(editHandle, offsetX, offsetY)

        Resize(v.FixedPoint, v.Width, v.Height)
        Me.Pin = v.Pin
    End Sub


    ''' <summary>
    ''' シェイプの大きさを変えます。
    ''' </summary>
    ''' <param name="pin">既定点</param>
    ''' <param name="width">幅</param>
    ''' <param name="height">高さ</param>
    ''' <remarks>ArcGISのメソッドに準拠。</remarks>
    Public Overridable Sub Resize(pin As SdoPoint, width As Double, height As Double)
        ' The factors default to 1, so a current width or height of 0 leaves that axis unscaled.
        ' For example, Width 20 with a requested width of 30 gives 1.5.
        Dim scaleXValue As Double = 1.0!
        Dim scaleYValue As Double = 1.0!

        If Me.Width <> 0 Then
            scaleXValue = width / Me.Width
        End If

        If Me.Height <> 0 Then
            scaleYValue = height / Me.Height
        End If

        ' ChangeScale runs with Angle set to 0, and the original angle is put back afterwards.
        Dim angle2 As Double = Me.Angle
        Me.Angle = 0

        Me.ChangeScale(pin, scaleXValue, scaleYValue)

        Me.Angle = angle2
    End Sub


    ''' <summary>
    ''' ワーク座標のリフレッシュ処理で、座標のリフレッシュ前処理です。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub RefreshBefore()
        ' WorkDatas starts empty. If no child qualifies, it stays empty and the size and pin are
        ' left unchanged.
        WorkDatas.Clear()

        Dim childs As SdoShapeList = GetAllChildShapeList()
        Dim mxSet As Boolean = False
        Dim rect As SdoRectRegion = Nothing

        If childs.Count <> 0 Then
            mxSet = False
            rect = New SdoRectRegion()
            rect.InitMaxMin()

            For Each child As SdoShape In childs
                ' Nested groups and children with ParentAsync set do not contribute to the bounds.
                If child.ShapeType <> SdoShapeTypes.グループ AndAlso _
                   child.ParentAsync = False Then
                    '子シェイプがグループシェイプでない 且つ
                    '親と一緒に変形する

                    Dim copyPoints As New SdoPointCollection(child.WorkDatas)
                    ' Rotating the child's points about the group pin by minus the group angle
                    ' measures the bounds in the group's own unrotated frame.
                    copyPoints.Rotation(_pin, -Me.AngleRadians)
                    rect.AddMaxMin(copyPoints.GetRectRegion())


                    mxSet = True
                End If
            Next

            If mxSet Then
                ' The corners are stored as (X1,Y1), (X2,Y1), (X2,Y2) and (X1,Y2). The pin cases
                ' below treat Y1 as the bottom and X1 as the left.
                WorkDatas.Add(rect.X1, rect.Y1)
                WorkDatas.Add(rect.X2, rect.Y1)
                WorkDatas.Add(rect.X2, rect.Y2)
                WorkDatas.Add(rect.X1, rect.Y2)

                ' Rounding both sides before comparing keeps tiny differences from resizing the
                ' group and moving its pin.
                Dim ww As Double = SdoPoint.GetRoundPointValue(rect.Width)
                Dim wh As Double = SdoPoint.GetRoundPointValue(rect.Height)

                If SdoPoint.GetRoundPointValue(Width) <> ww OrElse _
                   SdoPoint.GetRoundPointValue(Height) <> wh Then

                    Width = ww
                    Height = wh

                    Dim oldPin As SdoPoint = _pin
                    Dim newPin As New SdoPoint()

                    ' The pin is placed on the rectangle by pin type. With X1 0, X2 10, Y1 0 and
                    ' Y2 4, CenterMiddle gives (5,2) and LeftTop gives (0,4). A pin type not
                    ' listed leaves the default point.
                    Select Case _pinType
                        Case SdoShapePinTypes.LeftTop
                            newPin = New SdoPoint(rect.X1, rect.Y2)

                        Case SdoShapePinTypes.LeftMiddle
                            newPin = New SdoPoint( _
                                rect.X1, (rect.Y1 + rect.Y2) / 2.0!)

                        Case SdoShapePinTypes.LeftBottom
                            newPin = New SdoPoint(rect.X1, rect.Y1)

                        Case SdoShapePinTypes.CenterTop
                            newPin = New SdoPoint( _
                                (rect.X1 + rect.X2) / 2.0!, rect.Y2)

                        Case SdoShapePinTypes.CenterMiddle
                            newPin = New SdoPoint( _
                                (rect.X1 + rect.X2) / 2.0!, (rect.Y1 + rect.Y2) / 2.0!)

                        Case SdoShapePinTypes.CenterBottom
                            newPin = New SdoPoint( _
                                (rect.X1 + rect.X2) / 2.0!, rect.Y1)

                        Case SdoShapePinTypes.RightTop
                            newPin = New SdoPoint(rect.X2, rect.Y2)

                        Case SdoShapePinTypes.RightMiddle
                            newPin = New SdoPoint( _
                                rect.X2, (rect.Y1 + rect.Y2) / 2.0!)

                        Case SdoShapePinTypes.RightBottom
                            newPin = New SdoPoint(rect.X2, rect.Y1)
                    End Select

                    ' When rotated, the rectangle was measured in a frame turned about oldPin. So
                    ' the new pin is rotated back about oldPin, and WorkDatas is shifted by the
                    ' same amount the pin moved.
                    If Me.Angle <> 0 Then
                        'Pinを求める
                        _pin = SdoTools.GetRotationPoint(newPin, oldPin, Me.AngleRadians)

                        'ワーク座標を移動
                        WorkDatas.Offset(_pin.X - newPin.X, _pin.Y - newPin.Y)
                    Else
                        _pin = newPin
                    End If
                End If
            End If
        End If
    End Sub
End Class
