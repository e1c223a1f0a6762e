''' <summary>
''' Lets the user choose a header image, previews it, and hands the path back through ImagePath.
''' ImagePath changes only when OK is pressed.
''' </summary>
Public Class PrintHeaderSettingDialog
    Inherits DialogBase

    ''' <summary>
    ''' 画像ファイルのパス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ImagePath() As String
        Get
            Return imagePathValue
        End Get
        Set(ByVal value As String)
            imagePathValue = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to an empty string, so the dialog opens with a blank path and no preview unless the
    ''' caller sets ImagePath first.
    ''' </summary>
    Private imagePathValue As String = ""


    ''' <summary>
    ''' 現在ロード中
    ''' </summary>
    ''' <remarks></remarks>
    Private _nowLoading As Boolean = False


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal root As Root)
        MyBase.New(root)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        MyBase.InitializeForm()
        Me._document = root.ActiveDocument

        _nowLoading = True

        Me.initializeWindow(Me)

        Me.Text = Me.getString("D0058F0000")

        ' Size and location are applied before SetFormPosInScreen, so that call works on the
        ' restored values.
        Me.Size = Me._root.AppConfig.GetFormSize(Me)
        Me.Location = Me._root.AppConfig.GetFormLocation(Me)
        Me._root.AppConfig.SetFormPosInScreen(Me)

        _nowLoading = False
    End Sub


    ''' <summary>
    ''' ロード時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PrintHeaderSettingDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This runs on Load rather than in the constructor, so it picks up an ImagePath the caller
        ' set after construction.
        Me.headerImagePathTextBox.Text = Me.ImagePath
        Me.SetImage(Me.ImagePath)
    End Sub


    ''' <summary>
    ''' 画像パス入力欄からフォーカスが外れた時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub headerImageFile_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles headerImagePathTextBox.Leave
        'Text変更後イメージセットしようとすると画像表示できない場合があるため、ボタンクリック時処理を使う
        Me.SetImage(Me.headerImagePathTextBox.Text)
    End Sub


    ''' <summary>
    ''' 画像を選択する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub SelectImage()

        Dim dlg As New OpenFileDialog()

        If String.IsNullOrWhiteSpace(Me.headerImagePathTextBox.Text) = False Then
            dlg.InitialDirectory = System.IO.Path.GetDirectoryName(Me.headerImagePathTextBox.Text)
            dlg.FileName = System.IO.Path.GetFileName(Me.headerImagePathTextBox.Text)
        End If

        ' On cancel, the text box and preview keep their previous contents.
        If dlg.ShowDialog() = DialogResult.OK Then
            Me.headerImagePathTextBox.Text = dlg.FileName

            'Text変更後イメージセットしようとすると画像表示できない場合があるため、ボタンクリック時処理を使う
            Me.SetImage(Me.headerImagePathTextBox.Text)
        End If
        ' Runs whether or not a file was chosen, so the dialog is disposed in both cases.
        dlg.Dispose()
        dlg = Nothing
    End Sub


    ''' <summary>
    ''' ファイル選択ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub headerImageSearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles headerImageSearchButton.Click
        SelectImage()
    End Sub


    ''' <summary>
    ''' Okボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okButton.Click

        ' The typed text is returned as is, without checking that the file exists, so a missing
        ' path can still be returned.
        Me.ImagePath = Me.headerImagePathTextBox.Text

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub


    ''' <summary>
    ''' Closeボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' 画像のセット処理
    ''' </summary>
    ''' <param name="imagePath">画像パスの文字列</param>
    ''' <remarks>画像が存在しない場合，エラーにならないよう，確認してセットする</remarks>
    Private Sub SetImage(ByVal imagePath As String)

        ' A blank or missing path clears the preview instead of letting Image.FromFile throw.
        Me.ClearImage()
        If String.IsNullOrWhiteSpace(imagePath) OrElse System.IO.File.Exists(imagePath) = False Then
            Return
        End If

        ' Only absence is checked above. An existing file that GDI+ cannot read as an image leaves
        ' the preview cleared, and the file stays open while the image is in use.
        Dim headImage As Image
        Try
            headImage = Image.FromFile(imagePath)
        Catch ex As OutOfMemoryException
            Return
        End Try
        Me.headerPrintImagePictureBox.Image = headImage

    End Sub


    ''' <summary>
    ''' 表示中の画像を外して破棄する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearImage()
        Dim oldImage As Image = Me.headerPrintImagePictureBox.Image
        Me.headerPrintImagePictureBox.Image = Nothing
        If oldImage IsNot Nothing Then
            oldImage.Dispose()
        End If
    End Sub


End Class
