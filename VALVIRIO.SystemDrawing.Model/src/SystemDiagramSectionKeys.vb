''' <summary>
''' Six diagram sections numbered 1 to 6. First and Last repeat the bounds 1 and 6.
''' </summary>
Public Enum SystemDiagramSectionKeys
    冷媒配管_配管サイズ = 1
    冷媒配管_配管長チェック = 2
    冷媒配管_継ぎ手一覧 = 3
    冷媒配管_機器一覧 = 4
    操作配線_線種 = 5
    操作配線_コントローラ一覧 = 6

    First = 1
    Last = 6
End Enum
