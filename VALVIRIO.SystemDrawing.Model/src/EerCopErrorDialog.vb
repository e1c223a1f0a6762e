''' <summary>
''' ESEER/SCOP の係数の合計が 1 にならないシステムを知らせ、既定値に戻すか確かめるダイアログ。
''' OK で既定値に戻す、キャンセルで戻さない。
''' </summary>
Public Class EerCopErrorDialog
    Inherits DialogBaseBase

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>表示するエラー文</summary>
    Public Property ErrorMessage As String
        Get
            ' The message is kept only in the label, so reading returns whatever text the label
            ' shows.
            Return _messageLabel.Text
        End Get
        Set(value As String)
            _messageLabel.Text = value
        End Set
    End Property

End Class
