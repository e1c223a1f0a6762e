''' <summary>
''' 配管の接続方向
''' </summary>
Public Class SpgBasicLogic

    ''' <summary>入: 始点側が接続先 (0)、出: 終点側が接続先 (1)</summary>
    Public Enum ActionDirectionType
        入 = 0
        出 = 1
    End Enum

End Class
