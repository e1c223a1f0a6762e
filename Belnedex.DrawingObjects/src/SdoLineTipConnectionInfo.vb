' Records where one end of a line shape is attached: the key of the target shape and an index into
' that shape's FunctionPoints. ConnectedShapeKey -1 means no attachment. GetConnectedShape and
' GetConnectedLocation resolve the key against a caller-supplied SdoShapeCollection, so the stored
' data stays valid only as long as that key and index still exist. The same two integers are
' copied by Import, packed to bytes by ToBytes and FromBytes, and written to XML as attributes.
' IsLineTypeShape decides which shapes count as open lines that have tips.
Imports Belnedex.DrawingObjects.Utilities

''' <summary>
''' 線分図形の端点位置連結情報
''' </summary>
<Serializable()> _
Public Class SdoLineTipConnectionInfo

#Region "列挙型の定義"

    ''' <summary>
    ''' 端点の種類
    ''' </summary>
    Public Enum TipTypes As Integer
        ''' <summary>始点側</summary>
        始点
        ''' <summary>終点側</summary>
        終点
    End Enum

#End Region

#Region "フィールド"
    ''' <summary>連結先の図形キー</summary>
    Public ConnectedShapeKey As Integer = -1
    ''' <summary>連結先の図形の所属節点インデックス番号(ConnectedShape.FunctionPoints(Index)に該当)</summary>
    Public ConnectedFunctionPointIndex As Integer = 0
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
    ''' <param name="connectedShapeKey">連結先の図形キー</param>
    ''' <param name="connectedFunctionPointIndex">連結先の図形の所属節点インデックス番号</param>
    Public Sub New(ByVal connectedShapeKey As Integer, ByVal connectedFunctionPointIndex As Integer)
        Me.ConnectedShapeKey = connectedShapeKey
        Me.ConnectedFunctionPointIndex = connectedFunctionPointIndex
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="source">コピー元の端点位置連結情報</param>
    Public Sub New(ByVal source As SdoLineTipConnectionInfo)
        ' The copy constructor delegates to Import, so both copy paths stay identical. A Nothing
        ' source raises NullReferenceException.
        Me.Import(source)
    End Sub

#End Region

    ''' <summary>
    ''' 連結先の図形
    ''' </summary>
    ''' <param name="shapes">コレクション</param>
    ''' <returns>該当する図形／無い場合はNothing</returns>
    Public Function GetConnectedShape(ByVal shapes As SdoShapeCollection) As SdoShape
        Dim result As SdoShape = Nothing
        ' Contains is checked before Item, so an unknown key yields Nothing instead of reaching
        ' Item with a missing key.
        If shapes.Contains(Me.ConnectedShapeKey) = True Then
            result = shapes.Item(Me.ConnectedShapeKey)
        End If
        Return result
    End Function

    ''' <summary>
    ''' 連結先の図形の所属節点の座標値を返す
    ''' </summary>
    ''' <param name="shapes">コレクション</param>
    ''' <param name="isConnected">連結されている場合True／されていない場合False／該当する図形がない場合は未定義</param>
    ''' <returns>図形の位置座標値／連結図形が無い場合はNothing</returns>
    Public Function GetConnectedLocation(ByVal shapes As SdoShapeCollection, ByRef isConnected As Boolean) As SdoPoint
        ' A fresh SdoPoint is what comes back whenever the point cannot be resolved, so callers
        ' must check isConnected rather than the returned value.
        Dim result As New SdoPoint
        ' Reset up front, so isConnected is False on every path that does not reach a valid
        ' function point.
        isConnected = False
        Dim shape As SdoShape = Me.GetConnectedShape(shapes)
        If shape Is Nothing = False Then
            '連結先の図形があり
            If Me.ConnectedFunctionPointIndex >= 0 _
            AndAlso Me.ConnectedFunctionPointIndex < shape.FunctionPoints.Count Then
                '節点インデックス番号が正常範囲内にある場合
                result = shape.FunctionPoints.Item(Me.ConnectedFunctionPointIndex).Location
                ' Reached only for an index from 0 to Count - 1. With 4 function points, index 4
                ' or -1 leaves isConnected False.
                isConnected = True
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' 連結情報をコピーする
    ''' </summary>
    ''' <param name="source">コピー元の連結情報</param>
    Public Sub Import(ByVal source As SdoLineTipConnectionInfo)
        Me.ConnectedShapeKey = source.ConnectedShapeKey
        Me.ConnectedFunctionPointIndex = source.ConnectedFunctionPointIndex
    End Sub

    ''' <summary>
    ''' XMLファイルへ書込む
    ''' </summary>
    ''' <param name="writer">書込み装置</param>
    ''' <param name="args">書込み時の引数</param>
    Public Sub WriteXml(ByVal writer As Xml.XmlWriter, ByVal args As SdoWriteXmlIOArgs)
        ' Writes attributes only, so the caller must already have opened the element and not yet
        ' written any content into it.
        XmlTools.WriteAttribute(writer, "ConnectedShapeKey", Me.ConnectedShapeKey, True)
        XmlTools.WriteAttribute(writer, "ConnectedFunctionPointIndex", Me.ConnectedFunctionPointIndex, True)
    End Sub

    ''' <summary>
    ''' 線分型の図形か?
    ''' </summary>
    ''' <param name="shape">図形</param>
    ''' <returns>線分型の図形の場合はTrue／そうでない場合はFalse</returns>
    Public Shared Function IsLineTypeShape(ByVal shape As SdoShape) As Boolean
        ' SdoLineShape always qualifies. Polylines and splines qualify only while open, and every
        ' other shape type returns False.
        Dim result As Boolean = False
        If TypeOf shape Is SdoLineShape Then
            '直線図形の場合
            result = True
        ElseIf TypeOf shape Is SdoPolylineShape Then
            '多角線図形の場合
            If shape.Closed = False Then
                '閉じていないものに限る
                result = True
            End If
        ElseIf TypeOf shape Is SdoSplineShape Then
            'スプライン曲線の場合
            If shape.Closed = False Then
                '閉じていないものに限る
                result = True
            End If
        End If
        Return result
    End Function

#Region "独自のシリアライズ用メソッド"

    ''' <summary>
    ''' バイト配列へ変換する
    ''' </summary>
    ''' <param name="item">変換するアイテム</param>
    ''' <returns>バイト配列</returns>
    Public Shared Function ToBytes(ByVal item As SdoLineTipConnectionInfo) As Byte()
        ' ConnectedShapeKey is written first, then ConnectedFunctionPointIndex. FromBytes reads
        ' them in the same order. A Nothing item gives Nothing rather than an empty array.
        Dim bytes() As Byte = Nothing
        If item Is Nothing = False Then
            Dim array As New List(Of Byte)
            'ConnectedShapeKey As Integer = -1
            array.AddRange(SerializeTools.ToBytes(item.ConnectedShapeKey))
            'ConnectedFunctionPointIndex As Integer = 0
            array.AddRange(SerializeTools.ToBytes(item.ConnectedFunctionPointIndex))
            bytes = array.ToArray
        End If
        Return bytes
    End Function

    ''' <summary>
    ''' バイト配列から復元する
    ''' </summary>
    ''' <param name="bytes">バイト配列</param>
    ''' <param name="startIndex">開始位置</param>
    ''' <returns>復元されたアイテム</returns>
    Public Shared Function FromBytes(ByVal bytes() As Byte, ByRef startIndex As Integer) As SdoLineTipConnectionInfo
        Dim result As SdoLineTipConnectionInfo = Nothing
        If bytes Is Nothing = False Then
            ' Both reads share the ByRef startIndex, so their order must mirror ToBytes. When
            ' bytes is Nothing, nothing is read and Nothing is returned.
            result = New SdoLineTipConnectionInfo
            'ConnectedShapeKey As Integer = -1
            result.ConnectedShapeKey = SerializeTools.ToInteger(bytes, startIndex)
            'ConnectedFunctionPointIndex As Integer = 0
            result.ConnectedFunctionPointIndex = SerializeTools.ToInteger(bytes, startIndex)
        End If
        Return result
    End Function

#End Region

#Region "XMLファイルの書込み／読込み"

    ''' <summary>
    ''' XMLファイルから復元する
    ''' </summary>
    ''' <param name="parent">親要素</param>
    ''' <returns>復元されたアイテム</returns>
    Public Shared Function FromXml(ByVal parent As Xml.XmlElement) As SdoLineTipConnectionInfo
        Dim result As SdoLineTipConnectionInfo = Nothing
        If parent Is Nothing = False Then
            ' A missing attribute falls back to -1.
            Dim connectedShapeKey As Integer = XmlTools.GetAttributeValue(parent, "ConnectedShapeKey", -1)
            ' A key of -1, whether stored or defaulted, produces Nothing. An unconnected tip
            ' therefore comes back from XML as no object at all rather than an object holding -1.
            If connectedShapeKey <> -1 Then
                result = New SdoLineTipConnectionInfo
                result.ConnectedShapeKey = connectedShapeKey
                result.ConnectedFunctionPointIndex = XmlTools.GetAttributeValueInteger(parent, "ConnectedFunctionPointIndex")
            End If
        End If
        Return result
    End Function

#End Region

End Class
