' Represents a filled area made of an outer boundary and any number of inner boundaries. By
' default it is closed, has no outline and is filled with a half-transparent blue. RefreshBefore
' copies Vertexes and each VertexesChilds entry into WorkDatas and WorkDataChilds, then centers
' the pin unless it is custom. Selection draws the fill region with the selection brush, and any
' handle drag previews as a whole-shape move. CompareRegion tests equality against another region
' using the work data. This means it reflects the last refresh, and the inner boundaries may match
' in any order.
Imports System
Imports System.Drawing

''' <summary>
''' 領域形状クラス
''' </summary>
<Serializable()> _
Public Class SdoRegionShape
    Inherits SdoShape

    ''' <summary>
    ''' 領域クラス新規作成
    ''' </summary>
    ''' <param name="ownerCollection">所有コレクション</param>
    ''' <param name="key">キー</param>
    ''' <param name="layerKey">レイヤーキー</param>
    Public Sub New(ByVal ownerCollection As SdoShapeCollection, ByVal key As Integer, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
        ' Sets the defaults: a closed shape, fill only, and blue at alpha 128.
        Me.Closed = True
        Me.LineDraw = False
        Me.FillDraw = True

        Me.FillColor = Color.FromArgb(128, Color.Blue)
        Return
    End Sub

    ''' <summary>
    ''' 形状タイプ
    ''' </summary>
    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.領域
        End Get
    End Property

    ''' <summary>
    ''' 形状次元
    ''' </summary>
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元1
        End Get
    End Property

    ''' <summary>
    ''' 選択状態の図形を描画します。
    ''' </summary>
    ''' <param name="d">作図デバイス</param>
    Public Overrides Sub DrawSelection(ByVal d As SdoShapeSelectionDrawArgs)

        ' An empty outer boundary draws nothing, and no region is created for it.
        If WorkDatas.Count > 0 Then

            ' 領域描画
            Dim localD As SdoDevice = d.Device
            Dim area As Region = CreateFillRegion(localD)

            If area IsNot Nothing Then
                localD.Graph.FillRegion(d.RegionBrush, area)
                area.Dispose()
                area = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' 図形編集ハンドル移動状態の作図図形を描画します。
    ''' </summary>
    ''' <param name="editHandle">移動する編集ハンドル</param>
    ''' <param name="d">描画引数</param>
    ''' <param name="offsetX">移動先（デバイス位置）までのデバイスオフセット値</param>
    ''' <param name="offsetY">移動先（デバイス位置）までのデバイスオフセット値</param>
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)

        ' There are no per-vertex previews here. Every handle previews a move of the whole region.
        DrawMoving(d, offsetX, offsetY)

    End Sub

    ''' <summary>
    ''' ワークデータ更新前処理
    ''' </summary>
    Protected Overrides Sub RefreshBefore()

        ' --- 外枠領域表示座標 ---
        WorkDatas.Import(Me.Vertexes)

        ' --- 内枠領域表示座標 ---
        Me.WorkDataChildCount = Me.VertexesChildCount
        ' Resizing keeps the existing child collections and adds empty slots, which are filled
        ' with new collections. Each child is then refilled from the matching VertexesChilds
        ' entry. The count is copied separately from the array length.
        Array.Resize(Me.WorkDataChilds, Me.VertexesChilds.Length)
        For i As Integer = 0 To Me.WorkDataChilds.Length - 1
            If Me.WorkDataChilds(i) Is Nothing Then
                WorkDataChilds(i) = New SdoPointCollection
            End If
            WorkDataChilds(i).Import(VertexesChilds(i))
        Next i

        If _pinType <> SdoShapePinTypes.Custom Then
            _pin = WorkDatas.GetRectRegion.Center
        End If

    End Sub

    ''' <summary>
    ''' 指定領域と同じかどうかを比較します。
    ''' </summary>
    ''' <param name="regionPoints">比較対象領域パスとなる座標</param>
    ''' <param name="regionChildPoints">内枠図形</param>
    Public Overloads Function CompareRegion(ByVal regionPoints As SdoPointCollection, ByVal regionChildPoints As SdoPointCollection(), ByVal regionChildPointCount As Integer) As Boolean

        ' The outer boundaries must match first through ShiftCompare, then the inner counts. Each
        ' own inner boundary is then matched to a candidate not yet claimed, with the control keys
        ' recording the claimed candidate indices. If inner boundary i finds no match, the count
        ' stays behind i and the result is False. Example: own inner boundaries A,B and candidates
        ' B',A' give A→1 and B→0, so the result is True. With no inner boundaries, only the outer
        ' comparison decides.
        Dim equalsFlag As Boolean = False
        If WorkDatas.ShiftCompare(regionPoints) = True Then
            If regionChildPointCount = Me.WorkDataChildCount Then

                equalsFlag = True

                ' 内枠の比較
                Dim control As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
                For i As Integer = 0 To Me.WorkDataChildCount - 1
                    For ri As Integer = 0 To regionChildPointCount - 1
                        If control.ContainsKey(ri) = False Then
                            If Me.WorkDataChilds(i).ShiftCompare(regionChildPoints(ri)) = True Then
                                control.Add(ri, Nothing)
                                Exit For
                            End If
                        End If
                    Next ri

                    ' 比較できない
                    If (i <> control.Count - 1) Then
                        equalsFlag = False
                        Exit For
                    End If
                Next i
            End If
        End If

        Return equalsFlag

    End Function

End Class
