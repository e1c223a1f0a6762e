Partial Class ImageTempViewer
	Inherits System.Windows.Forms.UserControl

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub 'Dispose

	Private components As System.ComponentModel.IContainer

	'注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更してください。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		'
		'ImageTempViewer
		'
		Me.Name = "ImageTempViewer"

	End Sub

End Class
