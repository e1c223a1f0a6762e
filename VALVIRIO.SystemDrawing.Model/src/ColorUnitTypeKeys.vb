''' <summary>
''' 操作配線の初期化オプション (InitializeSpgSdoPolylineShape の optionData。ほかの呼び出しと同じ 0)
''' </summary>
Public Enum ColorUnitTypeKeys
    基本単位 = 0
End Enum
