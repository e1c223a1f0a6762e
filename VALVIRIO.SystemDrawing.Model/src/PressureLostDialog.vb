''' <summary>
''' 圧損計算ダイアログクラス
''' </summary>
Public Class PressureLostDialog
    Inherits DialogBaseBase

#Region "Constructor"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks>
    ''' 初期化を行う
    ''' </remarks>
    Public Sub New(ts As TubingSystem, mainTube As Decimal,
                   betweenBranches As Decimal, indoorUnitConnection As Decimal)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        ' Iniアクセサクラスを初期化する
        ' または、画面情報設定ファイルに、自身の画面への定義を追記してください
        initializeWindow(Me)

        ' Each tube value is formatted with Decimal.ToString, which keeps the scale the caller
        ' passed (1.50 shows as "1.50") and uses the current culture's decimal separator.
        _mainTubeLabel.Text = mainTube.ToString()
        _betweenBranchesTubeLabel.Text = betweenBranches.ToString()
        _indoorUnitConnectionTubeLabel.Text = indoorUnitConnection.ToString()
        ' Summing in Decimal before formatting keeps the total exact: 1.2 + 0.3 + 0.5 gives 2.0,
        ' with no binary rounding error.
        _totalLabel.Text = (mainTube + betweenBranches + indoorUnitConnection).ToString()
        ' Nothing in this class makes the comment label visible again.
        _commentLabel.Visible = False

    End Sub
#End Region


#Region "Event Listener"
    ''' <summary>
    ''' 閉じるボタン押下
    ''' </summary>
    ''' <remarks>
    ''' ダイアログを閉じる
    ''' </remarks>
    Private Sub _closeButton_Click(sender As System.Object, e As System.EventArgs) Handles _closeButton.Click

        Me.Close()

    End Sub
#End Region

End Class
