''' <summary>
''' 図形キーを定義するクラス
''' </summary>
''' <history>
'''      2001.05.11     作成
''' </history>
<Serializable()> Public Class SdoShapeKey

    Public Const HitTestInit As Integer = -2
    Public Const None As Integer = -1

End Class
