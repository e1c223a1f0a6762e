' Defines one line-tip appearance: a list of template shapes plus settings that
' SdoLineTipPointStyleInfo reads when drawing a tip. These are the minimum size relative to line
' width, the cap kind and the arrow-cap flag. NoneKey 0 and PluralKey -1 match the placeholder
' keys that SdoLineTipPointStyleInfo.Text handles.
Imports Belnedex.DrawingObjects.BaseCollections
Imports Belnedex.DrawingObjects.Utilities


''' <summary>
''' 線分先端の見栄えの定義
''' </summary>
<Serializable()> _
Public Class SdoLineTipPointStyle
    Inherits DataCountKeyObjectItemBase(Of SdoLineTipPointStyleCollection, SdoLineTipPointStyle)

    ''' <summary>なしを示すKey値</summary>
    Public Const NoneKey As Integer = 0
    ''' <summary>複数の設定を示すKey値</summary>
    Public Const PluralKey As Integer = -1

#Region "フィールド"

    ''' <summary>線幅の最小倍率 : 線幅の何倍以上に設定できるか</summary>
    Public LineWidthMinScale As Double = 2.0

    ''' <summary>線先端の指定</summary>
    Public LineCap As Drawing2D.LineCap = Drawing2D.LineCap.Round

    ''' <summary>
    ''' 矢印のように移行を考慮したCap描画を行う場合はTrue／そうでない場合はFalse
    ''' </summary>
    ''' <remarks>
    ''' SdoLineShapeの描画のProviderクラス(例GdiPlusDrive.vb)で利用されます
    ''' Trueにすると、線チップ描画時の図形の長さを計算して描画を行います。
    ''' 例:矢印
    ''' </remarks>
    Public AdjustableArrowCapUse As Boolean = False

    ''' <summary>図形参照リスト</summary>
    Protected _shapeList As New SdoShapeList
#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="ownerCollection">所属コレクション</param>
    ''' <param name="key">このアイテムのキー値</param>
    Public Sub New(ByVal ownerCollection As SdoLineTipPointStyleCollection, ByVal key As Integer)
        ' The owning collection and the key are passed to the base item.
        MyBase.New(ownerCollection, key)
    End Sub

#End Region

    ''' <summary>
    ''' 図形参照リスト
    ''' </summary>
    Public ReadOnly Property ShapeList() As SdoShapeList
        Get
            Return _shapeList
        End Get
    End Property

    ''' <summary>
    ''' アイテムを複写する
    ''' </summary>
    ''' <param name="item">複写元アイテム</param>
    Public Overrides Sub Import(ByVal item As SdoLineTipPointStyle)
        MyBase.Import(item)
        ' The list is cleared before adding, so afterwards it holds exactly the source's entries
        ' instead of appending to old ones.
        _shapeList.Clear()
        _shapeList.AddRange(item._shapeList)
        ' LineWidthMinScale is read by SdoLineTipPointStyleInfo.SetDrawShape. At the default of
        ' 2.0, a tip's narrower side is enlarged to at least twice the line width.
        Me.LineWidthMinScale = item.LineWidthMinScale
        Me.LineCap = item.LineCap
        Me.AdjustableArrowCapUse = item.AdjustableArrowCapUse
    End Sub

End Class
