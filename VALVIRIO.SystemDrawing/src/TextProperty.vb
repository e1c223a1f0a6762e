' Shows and edits the text, font, height, colour and diagram-type layer of either one comment text
' shape or a whole selection of them, then writes the edited values back. The single-shape
' constructor copies one shape's values into the controls. The selection constructor compares
' every comment shape and sets a per-property "various" flag wherever the values differ, leaving
' that control blank or at its default. The dialog pick buttons and change handlers clear those
' flags once the user sets a value, and the selection overload of RefrectionData writes back only
' properties whose flag is clear, also updating owner drawing numbers and asking the drawing to
' redraw comment fonts. A keypress handler caps the text's Shift_JIS byte length for some comment
' statuses.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Public Class TextProperty
    Inherits DialogBase

#Region " 変数定義 "

    ''' <summary>
    ''' 変更前の値
    ''' </summary>
    Private _comment As Model.Comment = Nothing
    ''' <summary>
    ''' 高さが複数か
    ''' </summary>
    Private _heightVarious As Boolean = False
    ''' <summary>
    ''' テキストが複数か
    ''' </summary>
    Private _textVarious As Boolean = False
    ''' <summary>
    ''' 色が複数か
    ''' </summary>
    Private _colorVarious As Boolean = False
    ''' <summary>
    ''' フォントが複数か
    ''' </summary>
    Private _fontVarious As Boolean = False
    ''' <summary>
    ''' 系統図種類が複数か
    ''' </summary>
    Private _schematicDiagramTypeVarious As Boolean = False
    ''' <summary>
    ''' 系統図の種類リスト
    ''' </summary>
    Private _schematicDiagramTypeList As SortedList(Of Integer, String) = Nothing

#End Region

#Region " コンストラクタ "

    ''' <summary>
    ''' コンストラクタ（単一選択コメント）
    ''' </summary>
    ''' <param name="root"></param>
    ''' <param name="shape"></param>
    Public Sub New(ByVal root As Root, Optional ByVal shape As Belnedex.DrawingObjects.SdoTextShape = Nothing)

        MyBase.New(root, False)

        InitializeComponent()
        Me.InitializeForm()

        ' 系統図種類の表示（手動によるコメント入力）
        InitializeSchematicDiagramTypeComboBox()

        ' Passing a shape selects edit mode; omitting it leaves new-mode defaults of empty text,
        ' the form's font, height 18, black and no diagram type.
        If Not shape Is Nothing Then
            ' 編集モード。設定されている値をデフォルト表示する。
            Me.commentTextBox.Text = shape.Text
            ' The label font keeps the form's font size and takes only the shape's name and style,
            ' because the height is shown in its own control.
            Me.fontNameLabel.Font = New Drawing.Font(shape.TextFontName, Me.Font.Size, shape.TextFontStyle)
            Me.fontNameLabel.Text = Me.fontNameLabel.Font.Name
            Me.textHeightNumericUpDown.Value = CDec(shape.TextFontHeight)
            Me.colorSamplePictureBox.BackColor = shape.TextColor
            ' IndexOfKey returns -1 for a layer key not in the list, which leaves the combo with
            ' no selection; combo positions match list positions because the items were added from
            ' the sorted list.
            Me.schematicDiagramTypeComboBox.SelectedIndex = _schematicDiagramTypeList.IndexOfKey(shape.LayerKey)
            ' The diagram type stays editable only for shapes already on one of the four listed
            ' keys; otherwise the combo is disabled, and with no selection RefrectionData keeps
            ' the shape's layer key.
            Select Case shape.LayerKey
                Case 106, 110, 111, 112
                    ' 何もしない
                Case Else
                    schematicDiagramTypeComboBox.Enabled = False
            End Select
        Else
            ' 新規モード。デフォルト値を設定する。
            Me.commentTextBox.Text = ""
            Me.fontNameLabel.Font = New Drawing.Font(Me.Font.Name, Me.Font.Size)
            Me.fontNameLabel.Text = Me.fontNameLabel.Font.Name
            Me.textHeightNumericUpDown.Value = CDec(18)
            Me.colorSamplePictureBox.BackColor = System.Drawing.Color.Black
            Me.schematicDiagramTypeComboBox.SelectedIndex = -1
        End If

        root.SetHelpTopic(Me, Model.HelpTopicIDs.コメント_プロパティ)

        Me.initializeWindow(Me)

        Me.Text = Me.getString("D0007F0000")


    End Sub

    ''' <summary>
    ''' コンストラクタ（複数選択コメント）
    ''' </summary>
    ''' <param name="root"></param>
    ''' <param name="SdoShapeCollectionelection"></param>
    Public Sub New(ByVal root As Root, ByVal SdoShapeCollectionelection As Belnedex.DrawingObjects.SdoShapeSelection)

        MyBase.New(root, False)

        InitializeComponent()
        Me.InitializeForm()

        ' 系統図種類の表示（手動によるコメント入力）
        InitializeSchematicDiagramTypeComboBox()

        ' These locals hold the first value seen for each property; Empty colour, zero height and
        ' a Nothing font act as "not yet seen" markers during the comparison.
        Dim commentText As String = ""
        Dim textColor As Drawing.Color = Drawing.Color.Empty
        Dim defaultFont As System.Drawing.Font = Nothing
        Dim heightText As Double = 0
        Dim dafaultFontStyle As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
        Dim _schematicDiagramTypeIndex As Integer = -1
        Dim _selectedLayer As ReservedLayerKeys = ReservedLayerKeys.None
        ' _comentFlagBase stays True only while every comment shape allows text editing;
        ' CommentFlagStatus keeps the last editable status seen, which later decides the byte
        ' limit.
        Dim _comentFlagBase As Boolean = True
        Dim CommentFlagStatus As Model.CommentStatusKeys = Model.CommentStatusKeys.Normal
        Dim _frontCommentFlag As Boolean = False
        ' Shapes whose Tag is not a Model.Comment are skipped entirely, so they affect neither the
        ' shown values nor any flag.
        For Each SdoShapeElection As Belnedex.DrawingObjects.SdoShape In SdoShapeCollectionelection
            If TypeOf SdoShapeElection.Tag Is Model.Comment Then
                Dim comment As Model.Comment = CType(SdoShapeElection.Tag, Model.Comment)
                Dim SdoTxtShapeElection As Belnedex.DrawingObjects.SdoTextShape = CType(SdoShapeElection, Belnedex.DrawingObjects.SdoTextShape)

                ' The layer decides editability: the four combo keys keep the text editable, 120
                ' and 102 lock it, and other layers lock it by comment status. Any layer outside
                ' the four keys is recorded in _selectedLayer, which later disables the combo.
                Select Case SdoTxtShapeElection.LayerKey
                    Case 106, 110, 111, 112
                    Case 120
                        _comentFlagBase = False
                        _selectedLayer = CType(SdoTxtShapeElection.LayerKey, ReservedLayerKeys)
                    Case Else
                        ' In this operation mode a comment owned by a Tube sets the flag that
                        ' disables the colour group after the loop.
                        If _document.ActiveSystem.OperationMode = OperationModeKeys.FromVisioExchange AndAlso
                            Not comment.OwnerObject Is Nothing AndAlso TypeOf comment.OwnerObject Is VALVIRIO.SystemDrawing.Model.Tube Then
                            _frontCommentFlag = True
                        End If
                        If SdoTxtShapeElection.LayerKey = 102 Then
                            _comentFlagBase = False
                        Else

                            ' Five statuses lock the text, three editable statuses are remembered
                            ' for the byte limit, and any other status changes nothing.
                            Select Case comment.Status
                                Case Model.CommentStatusKeys.Locked, Model.CommentStatusKeys.Input, Model.CommentStatusKeys.DefaultDefined, Model.CommentStatusKeys.DrawingNumber, Model.CommentStatusKeys.Notice
                                    _comentFlagBase = False


                                Case Model.CommentStatusKeys.UserDefined, Model.CommentStatusKeys.FromVisioExchange, Model.CommentStatusKeys.EditingMemoDefined
                                    CommentFlagStatus = comment.Status
                            End Select
                        End If

                        _selectedLayer = CType(SdoTxtShapeElection.LayerKey, ReservedLayerKeys)
                End Select

                ' コメント文字列の比較
                If Me._textVarious = False Then
                    ' An empty comparison text counts as not yet set, so for texts "", "A", "B"
                    ' the baseline becomes "A" and "B" then sets the various flag.
                    If commentText = "" Then
                        commentText = comment.Shape.Text
                    Else
                        If comment.Shape.Text <> commentText Then
                            Me._textVarious = True
                            commentText = ""
                        End If
                    End If
                End If

                ' 文字色の比較
                If Me._colorVarious = False Then
                    If textColor = Color.Empty Then
                        textColor = SdoTxtShapeElection.TextColor
                    Else
                        If SdoTxtShapeElection.TextColor <> textColor Then
                            textColor = Color.Empty
                            Me._colorVarious = True
                        End If
                    End If
                End If

                ' 文字の高さの比較
                If Me._heightVarious = False Then
                    ' A zero height likewise counts as not yet set, so the next shape's height
                    ' becomes the baseline.
                    If heightText = 0 Then
                        heightText = SdoTxtShapeElection.TextFontHeight
                    Else
                        If SdoTxtShapeElection.TextFontHeight <> heightText Then
                            Me._heightVarious = True
                        End If
                    End If
                End If

                ' フォントの比較
                If Me._fontVarious = False Then
                    If defaultFont Is Nothing Then
                        dafaultFontStyle = SdoTxtShapeElection.TextFontStyle  ' SystemFontStyle (本当はフォントの設定ファイルで行うべき、、、)
                        ' Size 9 is only for the label preview; just the name and style are
                        ' compared, and the height is compared separately.
                        defaultFont = New System.Drawing.Font(SdoTxtShapeElection.TextFontName, 9, dafaultFontStyle)
                    Else
                        If SdoTxtShapeElection.TextFontName <> defaultFont.Name Or SdoTxtShapeElection.TextFontStyle <> dafaultFontStyle Then
                            Me._fontVarious = True
                        End If
                    End If
                End If

                ' 系統図種類のリストを取得する
                If Me._schematicDiagramTypeVarious = False Then
                    Dim listIndex As Integer
                    ' The index uses the same combo position mapping; a layer outside the four
                    ' keys gives -1.
                    listIndex = _schematicDiagramTypeList.IndexOfKey(SdoTxtShapeElection.LayerKey)
                    If _schematicDiagramTypeIndex = -1 Then
                        '初回はそのままIndex番号を与える
                        _schematicDiagramTypeIndex = listIndex
                    Else
                        ' 2回目以後の処理
                        ' 前回までのIndex番号と比較して異なる場合は複数フラグを立てる。

                        If Not listIndex = _schematicDiagramTypeIndex Then
                            _schematicDiagramTypeVarious = True
                        End If
                    End If
                End If

            End If
        Next

        'コメント文字列の反映
        If Not _comentFlagBase Then
            Me._textVarious = True
            Me.commentTextBox.Text = ""
            Me.commentTextBox.Enabled = False
        Else

            If Me._textVarious = False Then
                Me.commentTextBox.Text = commentText

                ' The Tag receives the editable status, which turns on the byte limit in
                ' commentText_input; it is set only when all compared texts match.
                Select Case CommentFlagStatus
                    Case Model.CommentStatusKeys.UserDefined, Model.CommentStatusKeys.FromVisioExchange, Model.CommentStatusKeys.EditingMemoDefined
                        '編集するテキストボックスを変更
                        Me.commentTextBox.Tag = CommentFlagStatus

                End Select
            End If
        End If

        ' 文字色の反映
        If Me._colorVarious = False Then
            Me.colorSamplePictureBox.BackColor = textColor
            Me.fontNameLabel.ForeColor = textColor
        End If

        ' 文字の高さの反映
        If Me._heightVarious = False Then
            ' Setting Value raises ValueChanged, which clears _heightVarious; it is already False
            ' here, and in the various case Value is left untouched so the flag survives.
            Me.textHeightNumericUpDown.Value = CDec(heightText)
        End If

        ' フォントの反映
        If Me._fontVarious = False Then
            Me.fontNameLabel.Font = defaultFont
            Me.fontNameLabel.Text = defaultFont.Name
        Else
            Me.fontNameLabel.Text = ""
        End If

        ' 系統図種類の反映
        If Me._schematicDiagramTypeVarious = False Then
            ' Setting a real index raises SelectedIndexChanged, which clears the various flag;
            ' that flag is already False on this branch.
            Me.schematicDiagramTypeComboBox.SelectedIndex = _schematicDiagramTypeIndex
        Else
            Me.schematicDiagramTypeComboBox.SelectedIndex = -1
        End If
        ' One shape outside the four listed keys is enough to disable the combo for the whole
        ' selection.
        Select Case _selectedLayer
            Case ReservedLayerKeys.None
                ' なにもしない

            Case Else
                schematicDiagramTypeComboBox.Enabled = False
        End Select

        If _frontCommentFlag Then
            '管径元コメントなら色は編集不可
            Me._colorGroupBox.Enabled = False
        Else
            '　色選択ボタンは使用可能とする
            Me._colorGroupBox.Enabled = True
        End If

        root.SetHelpTopic(Me, Model.HelpTopicIDs.コメント_プロパティ)

        Me.initializeWindow(Me)

        Me.Text = Me.getString("D0007F0000")
    End Sub

#End Region

#Region " メソッド "

    ''' <summary>
    ''' フォント設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub chooseFontButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chooseFontButton.Click

        Dim fontDlg As New System.Windows.Forms.FontDialog

        ' The dialog opens on the label's current font, so confirming without changes keeps the
        ' shown name and style.
        fontDlg.Font = Me.fontNameLabel.Font
        fontDlg.AllowVerticalFonts = True
        fontDlg.FontMustExist = True

        ' Only OK applies the font and clears the various flag, so RefrectionData then writes it
        ' to every shape; Cancel leaves both unchanged.
        If fontDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' フォントの設定
            Me.fontNameLabel.Font = fontDlg.Font
            Me.fontNameLabel.Text = fontDlg.Font.Name
            ' フォントの複数設定フラグを解除
            Me._fontVarious = False

        End If

        ' The dialog is disposed on both outcomes.
        fontDlg.Dispose()

    End Sub

    ''' <summary>
    ''' 色設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub chooseColorButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chooseColorButton.Click

        Dim colorDlg As New System.Windows.Forms.ColorDialog

        ' The dialog opens on the current sample colour; on OK the label's text colour mirrors the
        ' choice as a preview.
        colorDlg.Color = Me.colorSamplePictureBox.BackColor

        If colorDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' 色の設定
            Me.colorSamplePictureBox.BackColor = colorDlg.Color
            Me.fontNameLabel.ForeColor = colorDlg.Color
            ' 色の複数表示フラグを解除
            Me._colorVarious = False

        End If

        colorDlg.Dispose()

    End Sub


    ''' <summary>
    ''' 文字の高さを変更した時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub textHeightNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles textHeightNumericUpDown.ValueChanged

        ' 文字の高さ複数の表示フラグを解除
        Me._heightVarious = False

    End Sub

    ''' <summary>
    ''' ダイアログの入力値をテキストシェイプに反映する（単一選択コメント）
    ''' </summary>
    ''' <param name="txtShape"></param>
    ''' <remarks>画面のデータをコメントオブジェクトに設定するためのメソッド。</remarks>
    Public Sub RefrectionData(ByVal txtShape As Belnedex.DrawingObjects.SdoTextShape)

        ' 画面上の値をShapeへ反映する
        txtShape.Text = Me.commentTextBox.Text
        ' The NumericUpDown holds a Decimal, converted here to the Single the shape expects.
        txtShape.TextFontHeight = System.Convert.ToSingle(Me.textHeightNumericUpDown.Value)
        txtShape.TextFontName = Me.fontNameLabel.Font.Name
        txtShape.TextFontStyle = Me.fontNameLabel.Font.Style
        txtShape.TextColor = Me.colorSamplePictureBox.BackColor

        ' 系統図種類＋コメントであれば種類の変更が伴う
        If Me.schematicDiagramTypeComboBox.SelectedIndex >= 0 Then
            ' Combo positions follow the sorted key order, so index 2 maps back to key 111.
            txtShape.LayerKey = _schematicDiagramTypeList.Keys(Me.schematicDiagramTypeComboBox.SelectedIndex)
        End If

        ' Refresh redraws the shape after all properties are set.
        txtShape.Refresh()

    End Sub

    ''' <summary>
    ''' ダイアログの入力値をテキストシェイプに反映する（複数選択コメント）
    ''' </summary>
    ''' <param name="selection"></param>
    ''' <remarks>画面のデータをコメントオブジェクトに設定するためのメソッド。</remarks>
    Public Sub RefrectionData(ByVal selection As Belnedex.DrawingObjects.SdoShapeSelection)
        ' These six flags record which owner object types had comments in the selection; they are
        ' passed to the drawing for its redraw.
        Dim _runTimeErrorFlagA As Boolean = False
        Dim _runTimeErrorFlagB As Boolean = False
        Dim _runTimeErrorFlagC As Boolean = False
        Dim _runTimeErrorFlagD As Boolean = False
        Dim _runTimeErrorFlagE As Boolean = False
        Dim _runTimeErrorFlag As Boolean = False
        ' These carry the dialog's values to RefrectionCommentFontHeight; each stays at 0, "",
        ' Regular or Transparent when its property is various.
        Dim fontSize As Single = 0.0
        Dim fontText As String = ""
        Dim textFontStyle As FontStyle = FontStyle.Regular
        Dim fontColor As Color = Color.Transparent

        ' Text typed into a box that showed differing texts counts as a new common text for all
        ' shapes.
        If Me._textVarious AndAlso Me.commentTextBox.Text.Length > 0 Then
            Me._textVarious = False
        End If
        ' Every SdoTextShape in the selection is styled, including ones without a comment tag;
        ' only comment-tagged ones update owners or set the type flags.
        For i As Integer = 0 To selection.Count - 1
            If TypeOf selection.ItemAt(i) Is Belnedex.DrawingObjects.SdoTextShape Then
                Dim shape As Belnedex.DrawingObjects.SdoTextShape = CType(selection.ItemAt(i), Belnedex.DrawingObjects.SdoTextShape)

                ' Empty or whitespace-only text writes nothing, so clearing the box keeps each
                ' shape's own text.
                If Me._textVarious = False AndAlso Trim(Me.commentTextBox.Text).Length > 0 Then
                    shape.Text = Me.commentTextBox.Text
                    If TypeOf shape.Tag Is Model.Comment Then
                        Dim commentObject As Model.Comment = CType(shape.Tag, Model.Comment)
                        ' For UserDefined the owner is cast to OutdoorUnit and for
                        ' FromVisioExchange to IndoorUnit, and its drawing number mirrors the new
                        ' text; EditingMemoDefined changes only the shape text.
                        Select Case commentObject.Status
                            Case Model.CommentStatusKeys.EditingMemoDefined

                            Case Model.CommentStatusKeys.UserDefined
                                CType(commentObject.OwnerObject, Model.OutdoorUnit).DrawingNumber = CType(shape, Belnedex.DrawingObjects.SdoTextShape).Text
                            Case Model.CommentStatusKeys.FromVisioExchange
                                CType(commentObject.OwnerObject, Model.IndoorUnit).DrawingNumber = CType(shape, Belnedex.DrawingObjects.SdoTextShape).Text

                        End Select
                    End If
                End If


                If Me._heightVarious = False Then
                    fontSize = CSng(Me.textHeightNumericUpDown.Value)
                    shape.TextFontHeight = fontSize
                End If

                If Me._fontVarious = False Then
                    shape.TextFontName = Me.fontNameLabel.Font.Name
                    shape.TextFontStyle = Me.fontNameLabel.Font.Style
                    fontText = Me.fontNameLabel.Font.Name
                    textFontStyle = Me.fontNameLabel.Font.Style
                End If

                If Me._colorVarious = False Then
                    shape.TextColor = Me.colorSamplePictureBox.BackColor
                    fontColor = Me.colorSamplePictureBox.BackColor
                End If

                If Me._schematicDiagramTypeVarious = False Then
                    If Me.schematicDiagramTypeComboBox.SelectedIndex >= 0 Then
                        ' With no selection in the combo each shape keeps its own layer key.
                        shape.LayerKey = _schematicDiagramTypeList.Keys(Me.schematicDiagramTypeComboBox.SelectedIndex)
                    End If
                End If

                shape.Refresh()

                ' Owner types are recorded only when at least one style property is being written.
                If Me._heightVarious = False OrElse Me._fontVarious = False OrElse Me._colorVarious = False Then
                    If Not shape.Tag Is Nothing AndAlso TypeOf shape.Tag Is VALVIRIO.SystemDrawing.Model.Comment Then
                        Select Case Model.GlobalModule.GetObjectType((CType(shape.Tag, VALVIRIO.SystemDrawing.Model.Comment)).OwnerObject)
                            Case Model.ObjectTypeKeys.室外機
                                _runTimeErrorFlagA = True
                            Case Model.ObjectTypeKeys.Refrigerant
                                _runTimeErrorFlagB = True
                            Case Model.ObjectTypeKeys.EnergyCharge
                                _runTimeErrorFlagC = True
                            Case Model.ObjectTypeKeys.室内機
                                _runTimeErrorFlagD = True
                            Case Model.ObjectTypeKeys.ExtendTube
                                _runTimeErrorFlagE = True
                            Case Model.ObjectTypeKeys.配管
                                _runTimeErrorFlag = True
                        End Select

                    End If
                End If

            End If
        Next

        ' This repeats the in-loop condition, so the drawing is refreshed once, after all shapes
        ' have been updated.
        If Me._heightVarious = False OrElse Me._fontVarious = False OrElse Me._colorVarious = False Then

            ' フォントサイズ、テキストの背景色、文字色からStringカウントが微妙に異なる
            ' そのため、ShapeではなくOwner(Unit等)を参照して反映を行っているが
            ' 仕方がないので強制的に画面上に再描画を行い、文字数を表示
            _document.ActiveSystem.Drawing.RefrectionCommentFontHeight(fontSize, fontText, textFontStyle, fontColor, _runTimeErrorFlagA, _runTimeErrorFlagB, _runTimeErrorFlagC, _runTimeErrorFlagD, _runTimeErrorFlagE, _runTimeErrorFlag)

        End If
    End Sub


#End Region

    Private Sub TextProperty_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' The window bounds are saved on close and restored by the Load handler below.
        Me._root.AppConfig.SetFormBounds(Me)

    End Sub
    Private Sub TextProperty_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Positions the form on screen from the saved configuration before it is shown.
        Me._root.AppConfig.SetFormPosInScreen(Me)
    End Sub

    Private Sub schematicDiagramTypeComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles schematicDiagramTypeComboBox.SelectedIndexChanged
        ' Any selection, including ones set by the constructors, makes the diagram type common for
        ' write-back.
        _schematicDiagramTypeVarious = False
    End Sub

    ''' <summary>
    ''' 系統図種類コンボボックスを初期化する
    ''' </summary>
    Private Sub InitializeSchematicDiagramTypeComboBox()

        ' リストを作成する
        _schematicDiagramTypeList = New SortedList(Of Integer, String)()

        ' SortedList keeps keys ascending, so the combo shows 106, 110, 111, 112 in that order and
        ' combo index i equals key index i; the constructors call this before any IndexOfKey
        ' lookup.
        _schematicDiagramTypeList.Add(106, Me.getString("D0007F0010"))
        _schematicDiagramTypeList.Add(110, Me.getString("D0007F0011"))
        _schematicDiagramTypeList.Add(111, Me.getString("D0007F0012"))
        _schematicDiagramTypeList.Add(112, Me.getString("D0007F0013"))

        For Each v As String In _schematicDiagramTypeList.Values
            Me.schematicDiagramTypeComboBox.Items.Add(v)
        Next

    End Sub

    Private Sub colorSamplePictureBox_DoubleClick(sender As Object, e As EventArgs) Handles colorSamplePictureBox.DoubleClick
        ' A double-click on the sample opens the same colour dialog as the button.
        Me.chooseColorButton.PerformClick()
    End Sub

    Private Sub commentText_input(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles commentTextBox.KeyPress

        ' Backspace is always allowed, and the limit applies only when the Tag holds a status,
        ' which only the selection constructor sets.
        If e.KeyChar <> ControlChars.Back AndAlso commentTextBox.Tag IsNot Nothing Then
            Dim _comentflag As Model.CommentStatusKeys = CType(commentTextBox.Tag, Model.CommentStatusKeys)
            Dim _commentMaxLenght As Integer = 0

            Select Case _comentflag
                Case Model.CommentStatusKeys.UserDefined, Model.CommentStatusKeys.FromVisioExchange
                    ' UserDefined and FromVisioExchange texts are capped at 16 bytes,
                    ' EditingMemoDefined texts at 32.
                    _commentMaxLenght = 16
                Case Model.CommentStatusKeys.EditingMemoDefined
                    _commentMaxLenght = 32
            End Select

            ' Builds the text as it would be after the key replaces the selection; for "ABC" with
            ' "B" selected and key "X" this gives "AXC".
            Dim _setText As String = commentTextBox.Text.Remove(commentTextBox.SelectionStart, commentTextBox.SelectionLength).Insert(commentTextBox.SelectionStart, CStr(e.KeyChar))

            ' Shift_JIS counts full-width Japanese characters as two bytes and ASCII as one, so a
            ' 16-byte limit holds eight full-width characters.
            If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(_setText) > _commentMaxLenght Then
                e.Handled = True '入力は無効

                Dim str As String = ""
                ' When the key would overflow, the key is refused and the current text is cut to
                ' the longest prefix that fits. For example, "ABCDEFGHIJKLMNOPQ" (17 bytes) under a
                ' limit of 16 becomes "ABCDEFGHIJKLMNOP".
                For i As Integer = commentTextBox.Text.Length To 1 Step -1
                    str = commentTextBox.Text.Substring(0, i)
                    If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(str) <= _commentMaxLenght Then
                        commentTextBox.Text = str
                        Return
                    End If
                Next
            End If
        End If

    End Sub

End Class
