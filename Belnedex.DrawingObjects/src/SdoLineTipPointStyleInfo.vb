' Refers to a registered line-tip style by key and adds per-use width and height scale factors.
' Draw resolves the style through SdoRoot.LineTipPointStyles. It clones each template shape,
' recolors it from the pen and hands it to SetDrawShape, which positions, scales, enforces the
' minimum size and rotates it before drawing. Text names the style, or falls back to placeholder
' text for keys that are not registered. The same three fields are copied by Import and persisted
' by ToBytes, FromBytes, LoadXml and WriteXml.
Imports Belnedex.DrawingObjects.Utilities

''' <summary>
''' 線分先端の見栄えの定義を参照し, カスタム図形用に微調整を行うクラス
''' </summary>
<Serializable()> _
Public Class SdoLineTipPointStyleInfo

#Region "フィールド"

    ''' <summary>キー</summary>
    Public Key As Integer = 0

    ''' <summary>幅倍率</summary>
    Public ScaleWidth As Double = 1.0

    ''' <summary>高さ倍率</summary>
    Public ScaleHeight As Double = 1.0

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="key">キー</param>
    Public Sub New(ByVal key As Integer)
        Me.Key = key
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="scaleWidth">幅倍率</param>
    ''' <param name="scaleHeight">高さ倍率</param>
    Public Sub New(ByVal key As Integer, ByVal scaleWidth As Double, ByVal scaleHeight As Double)
        Me.Key = key
        Me.ScaleWidth = scaleWidth
        Me.ScaleHeight = scaleHeight
    End Sub

#End Region

    ''' <summary>
    ''' 線分先端の見栄えの説明
    ''' </summary>
    Public ReadOnly Property Text() As String
        Get
            Dim value As String = ""
            Dim item As SdoLineTipPointStyle = Me.LineTipPointStyle
            ' The placeholder texts are used only when the key is not registered. A registered
            ' style always supplies its own Text.
            If item Is Nothing = False Then
                value = item.Text
            Else
                ' -1 and 0 match SdoLineTipPointStyle.PluralKey and NoneKey. Any other
                ' unregistered key reads as undetermined.
                Select Case Me.Key
                    Case -1
                        value = "(複数の設定)"
                    Case 0
                        value = "(なし)"
                    Case Else
                        value = "(不定)"
                End Select
            End If
            Return value
        End Get
    End Property

    ''' <summary>
    ''' 比較
    ''' </summary>
    ''' <param name="item">比較アイテム</param>
    ''' <returns>内容が一致している場合はTrue／そうでない場合はFalse</returns>
    Public Function Compare(ByVal item As SdoLineTipPointStyleInfo) As Boolean
        Dim result As Boolean = False
        If item Is Nothing = False Then
            ' The scale factors are compared with exact Double equality, so values that differ
            ' only by rounding count as different.
            If Me.Key = item.Key AndAlso Me.ScaleWidth = item.ScaleWidth AndAlso Me.ScaleHeight = item.ScaleHeight Then
                result = True
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' 線分の先端の見栄え定義
    ''' </summary>
    Public ReadOnly Property LineTipPointStyle() As SdoLineTipPointStyle
        Get
            ' Looked up again on every access, so it always reflects the current contents of the
            ' root collection.
            If SdoRoot.LineTipPointStyles.Contains(Me.Key) = False Then
                Return Nothing
            Else
                Return SdoRoot.LineTipPointStyles.Item(Me.Key)
            End If
        End Get
    End Property

    ''' <summary>
    ''' カスタム線分の先端の見栄え図形を描画する
    ''' </summary>
    ''' <param name="d">描画の引数</param>
    ''' <param name="drawPen">カスタム線分の見栄え色を指定するペン</param>
    ''' <param name="lineWidth">カスタム線分の線幅</param>
    ''' <param name="tipPoint">先端位置座標</param>
    ''' <param name="anglePoint">線の角度計算用座標</param>
    ''' <remarks>
    ''' Belnedex.DrawingObjects.SdoLineShapeに利用されています
    ''' </remarks>
    Public Sub Draw(ByVal d As SdoShapeDrawArgs, ByVal drawPen As System.Drawing.Pen, ByVal lineWidth As Single _
        , ByVal tipPoint As SdoPoint, ByVal anglePoint As SdoPoint)
        '先端形状の図形参照リスト
        Dim tipList As SdoLineTipPointStyle = Me.LineTipPointStyle
        ' An unregistered key draws nothing.
        If tipList Is Nothing = False Then
            For Each item As SdoShape In tipList.ShapeList
                ' Each template is deep-cloned first, so the recoloring and scaling below never
                ' alter the shared style shapes.
                Dim shape As SdoShape = item.DeepClone
                shape.LineColor = drawPen.Color
                ' Fill color is replaced only for filled shapes, which keeps unfilled templates
                ' unfilled.
                If shape.FillDraw = True Then
                    shape.FillColor = drawPen.Color
                End If
                Call Me.SetDrawShape(shape, lineWidth, tipPoint, anglePoint)
                shape.Draw(d)
            Next item
        End If
    End Sub

    ''' <summary>
    ''' 描画(算出)用の図形情報を設定する
    ''' </summary>
    ''' <param name="shape">図形情報</param>
    ''' <param name="lineWidth">カスタム線分の線幅</param>
    ''' <param name="tipPoint">先端位置座標</param>
    ''' <param name="anglePoint">線の角度計算用座標</param>
    Public Sub SetDrawShape(ByRef shape As SdoShape, ByVal lineWidth As Single _
        , ByVal tipPoint As SdoPoint, ByVal anglePoint As SdoPoint)
        'ピン座標位置を設定
        shape.Pin = tipPoint
        '指定されたスケール倍率で図形を伸張する
        If Me.ScaleWidth <> 1.0 _
        OrElse Me.ScaleHeight <> 1.0 Then
            ' The scale is applied around the tip so that the pin stays on the line end. It is
            ' skipped entirely when both factors are 1.0.
            shape.ChangeScale(tipPoint, Me.ScaleHeight, Me.ScaleWidth)
        End If
        'Belnedex.DrawingObjects.SdoLineShapeに設定されているLineTip線分先端規定情報の
        '線幅対図形幅の割合(縦横のいずれか小さい割合)を求める
        Dim widthY As Double = Math.Min(shape.RectRegion.Width, shape.RectRegion.Height)
        ' A lineWidth of 0 makes this ratio infinite, or NaN when widthY is also 0. Both fail the
        ' < test, so no enlargement happens.
        Dim rateWidthY As Double = widthY / lineWidth
        If rateWidthY < Me.LineTipPointStyle.LineWidthMinScale Then
            'カスタム線分形状の線幅に対して, 先端形状図形が設定最小倍率に満たな場合
            '倍率に応じて拡大する
            rateWidthY = lineWidth * Me.LineTipPointStyle.LineWidthMinScale / widthY
            shape.ChangeScale(tipPoint, rateWidthY, rateWidthY)
        End If
        '図形角度を線分の角度に合わせる
        shape.Angle += SdoMath.Degrees(Belnedex.DrawingObjects.SdoTools.GetLineAngle(anglePoint, tipPoint))
        shape.Refresh()
    End Sub

    ''' <summary>
    ''' カスタム線分の先端の見栄え情報をコピーする
    ''' </summary>
    ''' <param name="source">コピー元情報</param>
    Public Sub Import(ByRef source As SdoLineTipPointStyleInfo)
        ' Copies all three fields. A Nothing source raises NullReferenceException.
        Me.Key = source.Key
        Me.ScaleWidth = source.ScaleWidth
        Me.ScaleHeight = source.ScaleHeight
    End Sub

#Region "独自のシリアライズ用メソッド"

    ''' <summary>
    ''' バイト配列へ変換する
    ''' </summary>
    ''' <returns>バイト配列</returns>
    Public Function ToBytes() As Byte()
        ' Field order is Key, then ScaleWidth, then ScaleHeight. FromBytes reads through the
        ' shared ByRef startIndex in exactly this order, so the two must change together.
        Dim bytes As New List(Of Byte)
        '参照キー
        bytes.AddRange(SerializeTools.ToBytes(Me.Key))
        '幅倍率
        bytes.AddRange(SerializeTools.ToBytes(Me.ScaleWidth))
        '高さ倍率
        bytes.AddRange(SerializeTools.ToBytes(Me.ScaleHeight))
        Return bytes.ToArray
    End Function

    ''' <summary>
    ''' バイト配列から復元する
    ''' </summary>
    ''' <param name="bytes">バイト配列</param>
    ''' <param name="startIndex">開始位置</param>
    Public Sub FromBytes(ByVal bytes() As Byte, ByRef startIndex As Integer)
        '参照キー
        Me.Key = SerializeTools.ToInteger(bytes, startIndex)
        '幅倍率
        Me.ScaleWidth = SerializeTools.ToDouble(bytes, startIndex)
        '高さ倍率
        Me.ScaleHeight = SerializeTools.ToDouble(bytes, startIndex)
    End Sub

#End Region

#Region "XMLファイルへのシリアライズ"

    ''' <summary>
    ''' XMLファイルから読込む
    ''' </summary>
    ''' <param name="parent">親要素</param>
    Public Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        '参照キー
        Me.Key = XmlTools.GetAttributeValueInteger(parent, "Key")
        '幅倍率
        Me.ScaleWidth = XmlTools.GetAttributeValueDouble(parent, "ScaleWidth")
        '高さ倍率
        Me.ScaleHeight = XmlTools.GetAttributeValueDouble(parent, "ScaleHeight")
    End Sub

    ''' <summary>
    ''' XMLファイルへ書込む
    ''' </summary>
    ''' <param name="writer">書込み装置</param>
    ''' <param name="args">書込み時の引数</param>
    Public Sub WriteXml(ByVal writer As Xml.XmlWriter, ByVal args As SdoWriteXmlIOArgs)
        '参照キー
        XmlTools.WriteAttribute(writer, "Key", Me.Key)
        '幅倍率
        XmlTools.WriteAttribute(writer, "ScaleWidth", Me.ScaleWidth, True)
        '高さ倍率
        XmlTools.WriteAttribute(writer, "ScaleHeight", Me.ScaleHeight, True)
    End Sub

#End Region

End Class
