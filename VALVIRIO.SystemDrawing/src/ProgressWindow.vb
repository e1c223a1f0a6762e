''' <summary>
''' Shows a progress form with an optional cancel panel. The constructor stores the progress text
''' and the cancel flag, shows or hides the function panel, and picks the cursor. The stored text
''' reaches the label only in the Load handler, so it has to be given to the constructor rather than
''' set earlier through the property. Clicking cancel disables the button and raises Cancel for the
''' caller to act on. Closing the form resets the cursor to the default.
''' </summary>
Public Class ProgressWindow

#Region "----- 独自のイベント定義 ----------------------------------------------------"

    Public Event Cancel(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region "----- コンストラクタ --------------------------------------------------------"

    Public Sub New(ByVal title As String, ByVal textProgress As String, ByVal isCancelSupport As Boolean)

        ' このメソッド呼び出しはデザイナーで必要です。
        Me.InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        If title IsNot Nothing Then
            Me.Text = title
        End If
        _textProgress = textProgress
        _isCancelSupport = isCancelSupport

        _functionPanel.Visible = _isCancelSupport

        ' With cancel support the cursor is AppStarting, otherwise WaitCursor; me_FormClosed
        ' restores Default.
        Me.Cursor = If(isCancelSupport, Cursors.AppStarting, Cursors.WaitCursor)
    End Sub 'New

    Private Sub me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TextProgress = _textProgress
    End Sub 'me_Load

    Private Sub me_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        Refresh()
    End Sub 'me_Shown

    Private Sub me_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Cursor = Cursors.Default
    End Sub

#End Region

#Region "----- 読み取り・書き込み可能プロパティ --------------------------------------"

    Public Property TextProgress() As String
        ' プログレスバーの進捗状況を表すテキスト。
        Get
            Return _progressLabel.Text
        End Get
        Set(ByVal value As String)
            ' Null or empty text is stored as a single space. Together with the equality check
            ' below, repeating the same text skips both the label write and the progress bar
            ' repaint.
            If value Is Nothing OrElse value.Length = 0 Then
                value = " "
            End If
            If value = _progressLabel.Text Then
                Exit Property
            End If

            _progressLabel.Text = value
            _progressBar.Refresh()
        End Set
    End Property

#End Region

#Region "----- 非公開プロパティ ------------------------------------------------------"

    Private _textProgress As String = Nothing
    Private _isCancelSupport As Boolean = True

#End Region

#Region "----- 非公開イベント --------------------------------------------------------"

    '-- Private Events ---------------------------------------------------------'

    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        ' キャンセルボタンのクリックイベント。
        _cancelButton.Enabled = False
        RaiseEvent Cancel(Me, New System.EventArgs())
    End Sub '_cancelButton_Click

#End Region
End Class
