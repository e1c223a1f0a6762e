'室内機のオプション製品番号（一覧・室内機設定・コントローラアドレス選択画面で参照する）
''' <summary>
''' none is -1 and the options have explicit numbers from 1 to 8.
''' </summary>
Public Enum IndoorUnitOptionKeys
    none = -1

    遠方制御IF = 1
    床置サイド用補助電気ヒータ = 2
    リレーユニット = 3
    TCC_LINKアダプタ = 4
    TCC_LINK接続ケーブル = 5
    接点入出力用接続ケーブルセット = 6

    夜間低騒音用拡張入出力基板 = 7
    オプション入出力基板 = 8

End Enum
