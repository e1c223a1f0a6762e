''' <summary>
''' エラーレベル
''' </summary>
Public Enum ErrorLevelKeys As Integer

    ''' <summary>
    ''' The values come from declaration order. Information is 0 and the default, and Note is 5.
    ''' Reordering changes the stored levels.
    ''' </summary>
    Information

    ''' <summary>
    ''' アラート
    ''' </summary>
    Alert

    ''' <summary>
    ''' クリティコール
    ''' </summary>
    Critical

    ''' <summary>
    ''' チェック
    ''' </summary>
    Check

    ''' <summary>
    ''' ワーニング
    ''' </summary>
    Warning

    ''' <summary>
    ''' ExBook出力時、エラーとしてみなさない
    ''' </summary>
    Note
    LMT
End Enum
