' Shows a dialog for editing a UserLocale's address and contact fields. The constructor fills the
' country list, copies the locale's values into the controls, then sets up the window and title.
' OK runs the input checks and closes with DialogResult.OK only when they pass. The caller then
' calls ReflectionInputData to copy the edited values onto a UserLocale. Close sets Cancel
' instead.
Imports Belnedex.ExBook.EC
Imports Belnedex.Win.Drawing

Imports VALVIRIO.Common


Public Class LocationData
  Inherits DialogBaseBase
  ''' <summary>
  ''' Set once by the constructor and read only by LoadData; edits are written back to whatever
  ''' object is passed to ReflectionInputData.
  ''' </summary>
  Private _userLocale As UserLocale = Nothing
  ''' <summary>
  ''' Index of the country selected before LoadData runs; it stays selected when the locale's
  ''' country is empty or matches no entry.
  ''' </summary>
  Private _defaultCountry As Integer = 232
  ''' <summary>
  ''' コンストラクタ
  ''' </summary>
  ''' <param name="userLocale"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal userLocale As UserLocale)

    ' この呼び出しは、Windows フォーム デザイナで必要です。
    InitializeComponent()

    ' InitializeComponent() 呼び出しの後で初期化を追加します。

    ''コンボボックス#8初期設定
    Call InitializeCountryComboBox()

    _userLocale = userLocale
    ' Must follow InitializeCountryComboBox, because LoadData matches the stored country against
    ' the combo's existing items.
    LoadData()

    Me.initializeWindow(CType(Me, Control))

    '表題設定
    Me.Text = getString("D0060F0000")
  End Sub

  ''' <summary>
  ''' 国名コンボボックス初期化
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub InitializeCountryComboBox()
    '''国情報コレクション取得
    Dim dataSource As New ArrayList
    Dim scale As Decimal = 13
    Dim maxSize As Size = System.Drawing.Size.Empty
    Dim countrycollection As New UserClientData.CountryCollectionClass


    ' Each entry's key is used as both display text and value, so a saved Country holds the key
    ' text itself.
    For Each Country As System.Collections.DictionaryEntry In countrycollection.Items

      ' Measured with the dialog's font so the drop-down can fit the widest name.
      Dim tmpSize As Size = TextRenderer.MeasureText(Country.Key.ToString(), Me.Font)
      If maxSize.Width < tmpSize.Width Then maxSize = tmpSize
      dataSource.Add(New DictionaryEntry(Country.Key.ToString, Country.Key.ToString))
    Next

    _countryComboBox.Items.Clear()
    _countryComboBox.DataSource = dataSource
    _countryComboBox.DisplayMember = "Key"
    _countryComboBox.ValueMember = "Value"
    ' The list must hold more than 232 entries; setting an index past its end throws, so this
    ' default only works with the full country collection.
    _countryComboBox.SelectedIndex = _defaultCountry
    ' Adds a 20 pixel margin; for example, a widest name of 130 pixels gives a drop-down 150
    ' pixels wide.
    _countryComboBox.DropDownWidth = maxSize.Width + 20
  End Sub
  ''' <summary>
  ''' データロード
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub LoadData()

    _descriptionTextBox.Text = _userLocale.Description
    _add1TextBox.Text = _userLocale.Add1
    _add2TextBox.Text = _userLocale.Add2
    _add3TextBox.Text = _userLocale.Add3
    _townCityTextBox.Text = _userLocale.TownCity
    _countyTextBox.Text = _userLocale.County
    _postCodeTextBox.Text = _userLocale.PostCode


    '国
    For Each item As System.Collections.DictionaryEntry In _countryComboBox.Items

      ' An empty stored country is skipped so the default stays selected; a match replaces it.
      If Not String.Empty.Equals(_userLocale.Country) AndAlso item.Value = _userLocale.Country Then
        '選択肢中で同じ値発見時
        _countryComboBox.SelectedItem = item
      End If
    Next
    _contactTextBox.Text = _userLocale.Contact
    _telNoTextBox.Text = _userLocale.TelNo
    _mailTextBox.Text = _userLocale.Email

  End Sub

  ''' <summary>
  ''' OKボタンClick
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
    ' On failure IsErrorInputData has already shown a message, and the dialog stays open for
    ' correction.
    If Not IsErrorInputData() Then
      Me.DialogResult = DialogResult.OK
      Me.Close()
    End If
  End Sub
  ''' <summary>
  ''' クローズボタンClick
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
    Me.DialogResult = DialogResult.Cancel
    Me.Close()
  End Sub



  ''' <summary>
  ''' 入力データの反映
  ''' </summary>
  ''' <param name="ul"></param>
  ''' <remarks></remarks>
  Public Sub ReflectionInputData(ByVal ul As UserLocale)
    ' Writes into the argument rather than _userLocale, so it should be called after the dialog
    ' returns OK.
    ul.Description = _descriptionTextBox.Text
    ul.Add1 = _add1TextBox.Text
    ul.Add2 = _add2TextBox.Text
    ul.Add3 = _add3TextBox.Text
    ul.TownCity = _townCityTextBox.Text
    ul.County = _countyTextBox.Text
    ul.PostCode = _postCodeTextBox.Text
    ' The selected value is the country key text, the same form LoadData matches on.
    ul.Country = CType(_countryComboBox.SelectedValue, String)
    ul.Contact = _contactTextBox.Text
    ul.TelNo = _telNoTextBox.Text
    ul.Email = _mailTextBox.Text

  End Sub

  ''' <summary>
  ''' OKボタン押下時、入力チェック
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function IsErrorInputData() As Boolean
    Dim strMessage As String = String.Empty
    Dim strTitle As String = String.Empty
    Dim ret As Boolean = False

    '空白チェック
    If strMessage = String.Empty Then
      ' Trimming makes a whitespace-only description count as empty.
      If String.IsNullOrEmpty(_descriptionTextBox.Text.Trim) Then
        strMessage = Me.getString("D0025M0002")
        strTitle = Me.getString("D0025F0018")
      End If
    End If
    If strMessage = String.Empty Then
      If String.IsNullOrEmpty(Me._countryComboBox.SelectedValue.Trim) Then
        strMessage = Me.getString("D0025M0002")
        strTitle = Me.getString("DO001O0029")
      End If
    End If


    If String.IsNullOrEmpty(strMessage) Then
      ret = False
    Else
      ret = True
      ' The message box text is the title in brackets, then a new line, then the message.
      MessageBox.Show(String.Format("[{0}]{1}{2}", strTitle, System.Environment.NewLine, strMessage))
    End If

    ' True means an error was found and the dialog must not close.
    Return ret
  End Function

End Class
