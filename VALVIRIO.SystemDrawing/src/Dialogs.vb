' Wraps the application's modal dialogs behind one service object that keeps the Root it was built
' with and passes it into each dialog. Each Show method builds its dialog, shows it modally,
' disposes it and returns the DialogResult. The print, Excel and PDF methods first need a
' non-empty active printer name; without one they show a warning and return Cancel. Dispose only
' clears the Root reference, so it should follow the last Show call.
Imports System.Windows.Forms
Imports System.Drawing
Imports MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

''' <summary>
''' ダイアログサービスクラス
''' </summary>
Public Class Dialogs
	Implements IDisposable

#Region "フィールド変数"
	''' <summary>
	''' Root handed to every dialog this service opens; set in the constructor and cleared by
	''' Dispose.
	''' </summary>
	Protected _root As Root = Nothing
	''' <summary>
	''' Supplies the localized warning text shown when no printer is active.
	''' </summary>
	Private resource As ResourceUtility = ResourceUtility.GetInstance
#End Region

#Region "コンストラクター、デストラクター"
	''' <summary>
	''' コンストラクター
	''' </summary>
	''' <param name="root">ルートオブジェクト</param>
	Public Sub New(ByVal root As Root)
		_root = root
	End Sub

	''' <summary>
	''' デストラクター
	''' </summary>
	Protected Overrides Sub Finalize()
		' Finalize reuses Dispose, which only drops the Root reference.
		Me.Dispose()
	End Sub

	''' <summary>
	''' ダイアログリソースを解放します。
	''' </summary>
	Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
		_root = Nothing
	End Sub
#End Region

#Region "公開メソッド"

	''' <summary>
	''' プロパティーダイアログを表示します。
	''' </summary>
	''' <remarks>未実装です。</remarks>
	Public Function ShowFilePropertyDialog() As System.Windows.Forms.DialogResult
		Return Windows.Forms.DialogResult.OK
	End Function

	''' <summary>
	''' ページ設定ダイアログを表示します。
	''' </summary>
	''' <param name="imagePath">図面ヘッダーの利用時に使用する画像ファイルへのパス</param>
	''' <returns>ダイアログの戻り値</returns>
	Public Function ShowHeaderSetting(ByRef imagePath As String) As System.Windows.Forms.DialogResult
		Dim dlg As PrintHeaderSettingDialog = New PrintHeaderSettingDialog(_root)
		Dim result As DialogResult

		' imagePath is ByRef: the caller's value seeds the dialog and is overwritten only on OK,
		' so on any other result the caller keeps its original path.
		dlg.ImagePath = imagePath
		result = dlg.ShowDialog()
		If result = System.Windows.Forms.DialogResult.OK Then
			imagePath = dlg.ImagePath
		End If
		' Disposed explicitly because closing a form shown with ShowDialog does not dispose it.
		dlg.Dispose()
		dlg = Nothing

		Return result
	End Function

	''' <summary>
	''' 印刷ダイアログを表示します。
	''' </summary>
	''' <returns>ダイアログの戻り値</returns>
	Public Function ShowPrintDialog() As System.Windows.Forms.DialogResult

		Dim result As System.Windows.Forms.DialogResult
		Dim dlg As PrintDialog

		' Cancel is the default, so both the no-printer path and a dialog that is never shown
		' return Cancel.
		result = System.Windows.Forms.DialogResult.Cancel
		If _root.ActivePrinterName.Length <> 0 Then
			dlg = New PrintDialog(_root, 0)
			' The constructor may already have set DialogResult to Cancel; then the dialog is not
			' shown, Cancel is returned, and it is still disposed below.
			If dlg.DialogResult <> DialogResult.Cancel Then
				result = dlg.ShowDialog()
			End If
			dlg.Dispose()
			dlg = Nothing
		Else
			MessageBox.Show(resource.GetString("D0013M0016"), Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
		End If

		Return result
	End Function

	''' <summary>
	''' Excelパレット一覧表作成ダイアログを表示します。
	''' </summary>
	''' <returns>ダイアログの戻り値</returns>
	Public Function ShowOutputExcelDialog() As DialogResult
		Dim result As DialogResult
		Dim dlg As PrintDialog

		result = DialogResult.Cancel
		If _root.ActivePrinterName.Length <> 0 Then
			' Same flow as ShowPrintDialog; only the second constructor argument differs (1 here,
			' 0 there, 2 for PDF).
			dlg = New PrintDialog(_root, 1)
			If dlg.DialogResult <> DialogResult.Cancel Then
				result = dlg.ShowDialog()
			End If
			dlg.Dispose()
			dlg = Nothing
		Else
			MessageBox.Show(resource.GetString("D0013M0016"), Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
		End If

		Return result
	End Function

	''' <summary>
	''' PDF一覧作成・出力ダイアログを表示します。
	''' </summary>
	''' <returns>ダイアログの戻り値</returns>
	Public Function ShowOutputPDFDialog() As DialogResult
		Dim result As DialogResult
		Dim dlg As PrintDialog

		result = DialogResult.Cancel
		If _root.ActivePrinterName.Length <> 0 Then
			dlg = New PrintDialog(_root, 2)
			If dlg.DialogResult <> DialogResult.Cancel Then
				result = dlg.ShowDialog()
			End If
			dlg.Dispose()
			dlg = Nothing
		Else
			MessageBox.Show(resource.GetString("D0013M0016"), Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
		End If

		Return result
	End Function


	''' <summary>
	''' 実容量計算書一覧表画面を表示します。
	''' </summary>
	''' <returns>ダイアログの戻り値</returns>
	Public Function ShowActualCapacityDialog() As DialogResult
		Dim result As System.Windows.Forms.DialogResult
		' Built from the active document with Nothing as the third argument, and shown without any
		' check for an active printer.
		Dim dlg As New actualCapacity_Dialog(_root, _root.ActiveDocument, Nothing)
		result = dlg.ShowDialog()
		dlg.Dispose()
		dlg = Nothing

		Return result
	End Function
#End Region


End Class
