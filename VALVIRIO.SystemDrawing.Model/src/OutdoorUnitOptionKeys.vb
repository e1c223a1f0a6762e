''' <summary>
''' 室外機のオプション製品番号（室外機設定で参照する）
''' </summary>
''' <remarks></remarks>
Public Enum OutdoorUnitOptionKeys
    ''' <summary>
    ''' none is -1. クリーンコンバータ is pinned at 1 and every later option counts up by one, so
    ''' 制御キット_応用制御用 is 13. The numbers follow declaration order, so inserting or reordering an
    ''' option renumbers every option after it. Add new options at the end.
    ''' </summary>
    none = -1

    ''' <summary>
    ''' クリーンコンバータ
    ''' </summary>
    ''' <remarks></remarks>
    クリーンコンバータ = 1

    ''' <summary>
    ''' デマンド制御PC板_1
    ''' </summary>
    ''' <remarks></remarks>
    デマンド制御PC板_1

    ''' <summary>
    ''' デマンド制御PC板_2
    ''' </summary>
    ''' <remarks></remarks>
    デマンド制御PC板_2

    ''' <summary>
    ''' 冷暖モード選択PC板_降雪ファン制御
    ''' </summary>
    ''' <remarks></remarks>
    冷暖モード選択PC板_降雪ファン制御

    ''' <summary>
    ''' 冷暖モード選択PC板__外部一括運転_停止制御
    ''' </summary>
    ''' <remarks></remarks>
    冷暖モード選択PC板__外部一括運転_停止制御

    ''' <summary>
    ''' 冷暖モード選択PC板__夜間低騒音制御
    ''' </summary>
    ''' <remarks></remarks>
    冷暖モード選択PC板__夜間低騒音制御

    ''' <summary>
    ''' 冷暖モード選択PC板_モード選択_許可強制制御
    ''' </summary>
    ''' <remarks></remarks>
    冷暖モード選択PC板_モード選択_許可強制制御

    ''' <summary>
    ''' 外部出力PC板_運転異常表示制御
    ''' </summary>
    ''' <remarks></remarks>
    外部出力PC板_運転異常表示制御

    ''' <summary>
    ''' 外部出力PC板_コンプ運転出力
    ''' </summary>
    ''' <remarks></remarks>
    外部出力PC板_コンプ運転出力

    ''' <summary>
    ''' 外部出力PC板_運転率表示
    ''' </summary>
    ''' <remarks></remarks>
    外部出力PC板_運転率表示

    ''' <summary>
    ''' 接続ケーブル_降雪ファン制御用
    ''' </summary>
    ''' <remarks></remarks>
    接続ケーブル_降雪ファン制御用

    ''' <summary>
    ''' 接続ケーブル_応用制御用
    ''' </summary>
    ''' <remarks></remarks>
    接続ケーブル_応用制御用

    ''' <summary>
    ''' 制御キット_応用制御用
    ''' </summary>
    ''' <remarks></remarks>
    制御キット_応用制御用


End Enum
