''' <summary>投影線クリックポイント</summary>
Public Enum RISER_CLICK_POSITION
    ''' <summary>上限</summary>
    Top
    ''' <summary>中間</summary>
    Middle
    ''' <summary>下限</summary>
    Bottom
End Enum
