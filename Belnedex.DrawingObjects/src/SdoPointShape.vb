' Represents a single point that is drawn as a one-pixel horizontal line at its center in device
' coordinates. Normal drawing, selection and move previews all use the same two-pixel mark, with a
' different pen and a shifted center. Every edit-handle drag is treated as a whole-shape move.
' RefreshBefore always sets the pin to the center, regardless of pin type.
Imports System
Imports System.Drawing

''' <summary>
''' 点形状クラス
''' </summary>
<Serializable()> _
Public Class SdoPointShape
    Inherits SdoShape

    ''' <summary>
    ''' 点形状クラス新規作成
    ''' </summary>
    ''' <param name="ownerCollection">所有コレクション</param>
    ''' <param name="key">キー</param>
    ''' <param name="layerKey">レイヤーキー</param>
    Public Sub New(ByVal ownerCollection As SdoShapeCollection, ByVal key As Integer, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
        Return
    End Sub

    ''' <summary>
    ''' 形状タイプ
    ''' </summary>
    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.点
        End Get
    End Property

    ''' <summary>
    ''' 形状次元
    ''' </summary>
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元0
        End Get
    End Property

    ''' <summary>
    ''' 図形描画処理
    ''' </summary>
    ''' <param name="shape">描画図形</param>
    ''' <param name="d">描画引数</param>
    Public Overrides Sub StandardDrawShape(ByVal shape As SdoShape, ByVal d As SdoShapeDrawArgs)

        With shape
            If .LineDraw = True Then

                Dim localD As SdoDevice = d.Device
                Dim drawPens As SdoDrawPen = .CreateDrawPen(d)

                ' Drawing from x to x+1 gives a visible mark the size of a pixel.
                Dim cPoint As Drawing.Point = localD.GetDevicePoint(shape.Center)
                ' 通常描画
                localD.Graph.DrawLine(drawPens.Pen, cPoint.X, cPoint.Y, cPoint.X + 1, cPoint.Y)
                drawPens.Dispose()
            End If
        End With

    End Sub

    ''' <summary>
    ''' 選択状態の図形を描画します。
    ''' </summary>
    ''' <param name="d">作図デバイス</param>
    Public Overrides Sub DrawSelection(ByVal d As SdoShapeSelectionDrawArgs)

        Dim localD As SdoDevice = d.Device
        Dim cPoint As Drawing.Point = localD.GetDevicePoint(Me.Center)
        ' Uses the selection pen in place of the shape's own pen. No LineDraw check is made here.
        localD.Graph.DrawLine(d.DrawPen, cPoint.X, cPoint.Y, cPoint.X + 1, cPoint.Y)

    End Sub

    ''' <summary>
    ''' 移動状態の作図図形を描画します。
    ''' </summary>
    ''' <param name="d">描画引数</param>
    ''' <param name="offsetX">移動先（デバイス位置）までのデバイスオフセット値</param>
    ''' <param name="offsetY">移動先（デバイス位置）までのデバイスオフセット値</param>
    Protected Overrides Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)

        Dim localD As SdoDevice = d.Device
        ' The offsets are added in shape coordinates before conversion to a device point.
        Dim cPoint As Drawing.Point = localD.GetDevicePoint(Me.Center.X + offsetX, Me.Center.Y + offsetY)
        localD.Graph.DrawLine(d.DrawPen, cPoint.X, cPoint.Y, cPoint.X + 1, cPoint.Y)

    End Sub

    ''' <summary>
    ''' 図形編集ハンドル移動状態の作図図形を描画します。
    ''' </summary>
    ''' <param name="editHandle">移動する編集ハンドル</param>
    ''' <param name="d">描画引数</param>
    ''' <param name="offsetX">移動先（デバイス位置）までのデバイスオフセット値</param>
    ''' <param name="offsetY">移動先（デバイス位置）までのデバイスオフセット値</param>
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)

        ' A point has no vertex handles, so any handle drag previews as a move of the whole point.
        DrawMoving(d, offsetX, offsetY)

    End Sub

    ''' <summary>
    ''' ワークデータ更新前処理
    ''' </summary>
    Protected Overrides Sub RefreshBefore()
        ' The pin always follows the center, even when a custom pin type is set.
        _pin = Me.Center
    End Sub

End Class
