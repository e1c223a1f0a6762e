''' <summary>
''' 定数を格納するクラス
''' </summary>
Public Class RootConstants

    ' /////////////////////////////////////////////////////////////////////
    ' 定数定義
    ' /////////////////////////////////////////////////////////////////////
    'システム名称(フォルダー名)
    Public Shared ReadOnly ProgramSeriesNameFolder As String = "SOLVIMEX CORPORATION"

    'システム名称(Version,ApplicationName関連)
    Public Shared ReadOnly MovementDivisionName As String = "ZENROLIA"

    'レジストリ キー名
    Public Shared ReadOnly InstallFolderRegistryName As String = "InstallFolder"

    'ヘルプファイル名
    Public Shared ReadOnly HelpFileName As String = "None"

    ''' <summary>
    ''' Private constructor: the class exposes only shared members and cannot be instantiated.
    ''' </summary>
    Private Sub New()
    End Sub

    Private Shared _majorAndMinorVersion As String = Nothing
    Public Shared ReadOnly Property MajorAndMinorVersion As String
        Get
            If _majorAndMinorVersion Is Nothing Then
                '自身のアプリケーションのバージョンを取得　
                Dim aFromAssm As System.Version = My.Application.Info.Version
                'Revision及びBuildを取り除く
                _majorAndMinorVersion = aFromAssm.Major.ToString() & "." & aFromAssm.Minor.ToString()
            End If
            Return _majorAndMinorVersion
        End Get
    End Property

    Private Shared _localApplicationDataFolderPath As String = Nothing


    '========================================
    ' 制限機能のオープンパスワード
    Public Shared ReadOnly LimitFunctionOpenPassword As String = "LIMIT_FUNCTION_PASSWORD_PLACEHOLDER"
    '========================================

    '<summary>制限解除機能フラグ</summary>
    Public Shared IsLimitFunctionOpen As Boolean = False

    '<summary>見積のみユーザー判定フラグ</summary>
    Public Shared IsQuotationOnlyUser As Boolean = False


    ''' <summary>
    ''' These flags are shared and writable, so setting one affects every caller in the process at
    ''' once.
    ''' </summary>
    Public Shared IsProMode As Boolean = False

    Public Shared IsLcChecker As Boolean = False

    Public Shared IsSimpleMode As Boolean = False
    Public Shared IsSMode As Boolean = False

    Public Shared ReadOnly ExcelProtectPassword As String = "EXCEL_PROTECT_PASSWORD_PLACEHOLDER"


    Public Shared IsSingaporeSmmsInfinity As Boolean = False
#Region "Global対応用"
    ''' <summary>キャリアグローバル機能追加フラグ</summary>
    Public Shared IsUseCarrierGrobalReport As Boolean = False
    Public Shared IsJPStaff As Boolean = False

#End Region

    ''' <summary>
    '''  Eseer用。中東はプロモードの場合のみ Eseer とする
    ''' </summary>
    ''' <returns>Eseer用</returns>
    Public Shared Function IsEseerScop() As Boolean


        ' The Middle East region follows IsProMode, Europe and Africa always return True, and any
        ' other region returns False.
        Select Case GlobalModule.GetBuildRegionKey
            Case GlobalModule.FirstRegionKeys.MiddleEast
                Return IsProMode
            Case GlobalModule.FirstRegionKeys.Europe, GlobalModule.FirstRegionKeys.Africa
                Return True
        End Select
        Return False
    End Function


    ''' <summary>
    ''' パスワードダブルクリック処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Shared Sub passWord_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Only acts on a double-click made while Ctrl is held; otherwise nothing happens.
        If (Control.ModifierKeys And Keys.Control) = Keys.Control Then

            If IsLimitFunctionOpen = True Then
                System.Windows.Forms.MessageBox.Show("既に解除済です。", "制限解除のパスワード入力", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim TempStr As String = Nothing

            ' InputBox returns an empty string on cancel, which the check below treats as no input
            ' and answers with no message.
            TempStr = InputBox("制限解除のパスワードを入力してください。", "制限解除のパスワード入力")

            ' Input is converted to narrow characters and then to uppercase before comparing, so
            ' full-width or lowercase typing of the same text still matches.
            If StrConv(StrConv(TempStr, VbStrConv.Narrow), VbStrConv.Uppercase) = LimitFunctionOpenPassword Then
                ' Unlocking lasts for the rest of the process, since nothing here sets the flag
                ' back to False.
                IsLimitFunctionOpen = True
                System.Windows.Forms.MessageBox.Show("制限を解除しました。", "制限解除のパスワード入力", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Else
                If (TempStr.Length > 0) Then '入力した場合
                    System.Windows.Forms.MessageBox.Show("無効なパスワードです。", "制限解除のパスワード入力", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                End If
            End If

        End If

    End Sub

End Class
