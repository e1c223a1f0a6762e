' Edits the net relay name and address of a central controller image. The controller constructor
' sets up the window, title and a Leave handler, then loads the controller's values; each address
' text change revalidates and toggles OK, and OK writes both values back and closes.
Imports VALVIRIO.SystemDrawing.Model.CommonImageObject
Imports VALVIRIO.SystemDrawing.Model.CommonModule


Partial Public Class RelayInterfaceDialog
	Inherits DialogBaseBase

	Private _controller As CentralControllerImage = Nothing

	''' <summary>
	''' Leaves _controller as Nothing and skips window setup and loading.
	''' </summary>
	Public Sub New()
		InitializeComponent()
	End Sub

	Public Sub New(ByVal controller As CentralControllerImage)

		' この呼び出しはデザイナで必要です。
		InitializeComponent()

		' InitializeComponent() 呼び出しの後で初期化を追加します。
		_controller = controller
		'初期化
		initializeWindow(Me)
		'Fromタイトル変更
		Me.Text = getString("D0001F0156")
		'イベントの追加
		AddHandler _netRelayAddress.Leave, AddressOf NumericUD_Leave
		'初期値設定
		Me.loadData()

	End Sub

	Private Sub loadData()

		' Without a controller, the inputs and OK are disabled so nothing can be written back.
		If _controller Is Nothing Then
			Me._okButton.Enabled = False
			Me._netRelayNameTextBox.Enabled = False
			Me._netRelayAddress.Enabled = False
			Return
		End If

		Me._netRelayNameTextBox.Text = _controller.NetRelayName
		Me._netRelayAddress.Value = _controller.NetRelayAddress

	End Sub

	''' <summary>
	''' Fails on non-numeric or out-of-range text; passes 0 without checks, and passes any address
	''' when the controller has no JoinRs485Setting entry.
	''' </summary>
	Private Function checkInputData() As Boolean
		'エラーメッセージ
		Me._errorLabel.Visible = False
		'パラメータ
		If Not CheckNumericUpDown(Me._netRelayAddress) Then Return False '値を検証
		Dim _value As Integer = CInt(Me._netRelayAddress.Value)
		If _value = 0 Then Return True

		With _controller
			With .OwnerCollection
				'自身と同じNet Relay Interface Addressが登録されていたらエラー
				Dim _joinCentralSetting As Dictionary(Of Integer, Integer) = .JoinRs485Setting
				If Not _joinCentralSetting.ContainsKey(_controller.Key) Then Return True
				Dim _subKey As Integer = _joinCentralSetting(_controller.Key)
				' Entries sharing the controller's value form its group: with {1→7, 2→7, 3→9},
				' controller 1 and address 4, a match on controller 2 fails while controller 3 is
				' ignored.
				Dim _netRelayList = _joinCentralSetting.Where(Function(item) item.Value = _subKey)
				For Each _netRelay In _netRelayList
					If .Item(_netRelay.Key).NetRelayAddress = _value AndAlso _netRelay.Key <> _controller.Key Then
						Me._errorLabel.Visible = True
						Return False
					End If
				Next
			End With
		End With

		Return True

	End Function

	''' <summary>
	''' 入力中の文字列が数値で、num の Minimum から Maximum の範囲にあるか
	''' </summary>
	Private Function CheckNumericUpDown(ByVal num As NumericUpDown) As Boolean
		Dim value As Decimal
		' Reads Text rather than Value, so typed characters are checked before the control commits
		' them.
		If Not Decimal.TryParse(num.Text, value) Then Return False
		Return value >= num.Minimum AndAlso value <= num.Maximum
	End Function

	Private Sub _netRelayAddress_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _netRelayAddress.TextChanged

		Dim dialogOK As Boolean = Me.checkInputData()
		Me._okButton.Enabled = dialogOK

	End Sub

	Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click

		'一次データ更新
		_controller.NetRelayName = Me._netRelayNameTextBox.Text
		' Writes straight into the controller; Cancel leaves it untouched.
		_controller.NetRelayAddress = CInt(Me._netRelayAddress.Value)

		'ダイアログを閉じる
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()

	End Sub

	Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click

		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()

	End Sub

End Class
