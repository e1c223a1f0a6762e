' Moves values between the open document and the client, unit, comment, system note and system
' check tab pages of the file property dialog. Each Load or Save routine first checks that its tab
' page is in _propertyTab, so a hidden tab neither reads from nor writes to the document. The
' system check tab combines the piping rule flag, the safety level radio buttons and the age
' combo. ResetSafetyLevel re-checks whether the safety group may be enabled whenever the outdoor
' cooling DB or the unit settings change. Resetting tube lengths writes to the document at once
' and sets _isResetAllTubeLength, which makes Cancel close the dialog with OK.
Imports System.Windows.Forms
Imports Belnedex.Windows.Drawing.Controls
Imports System.Text
Imports System.Xml
Imports Belnedex.Xml
Imports Belnedex.Webdk.SpgID
Imports Belnedex.DrawingObjects.SpgID
Imports Belnedex.CadDrawing.Win
Imports Belnedex.WinDrawing
Imports System.ComponentModel.Design
Imports SpgID.DrawingObjects
Imports Belnedex.Webdk.SpgID.PropertyDictionaryConverter
Imports System.ComponentModel
Imports Belnedex.Xml.XmlObjectDocument
Imports MultiLanguageUtility
Partial Public Class FileProperty
    Inherits DialogBaseBase

#Region "Client"

    ''' <summary>
    ''' クライアントタブページの内容を文書プロパティに保存
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveClient()
        ' With the client tab absent, the document's client and site fields are left as they are.
        ' Without this guard they would be overwritten with the unfilled text boxes.
        If _propertyTab.TabPages.Contains(_clientTabPage) = False Then Return
        With CurrentDocument.Properties
            .CustomerName = _clientNameTextBox.Text
            .ClientAddress1 = _clientAddress1TextBox.Text
            .ClientAddress2 = _clientAddress2TextBox.Text
            .ClientAddress3 = _clientAddress3TextBox.Text
            .ClientTownCity = _clientTownCityTextBox.Text
            .ClientCounty = _clientCountyTextBox.Text
            .ClientPostCode = _clientPostcodeTextBox.Text
            .ClientContact = _clientContactTextBox.Text
            .ClientTelNumber = _clientTelNoTextBox.Text
            .ClientEmail = _clientEmailTextBox.Text
            .SiteName = _siteNameTextBox.Text
            .SiteAddress1 = _siteAddress1TextBox.Text
            .SiteAddress2 = _siteAddress2TextBox.Text
            .SiteAddress3 = _siteAddress3TextBox.Text
            .SiteTownCity = _siteTownCityTextBox.Text
            .SiteCounty = _siteCountyTextBox.Text
            .SitePostCode = _sitePostcodeTextBox.Text
            .SiteContact = _siteContactTextBox.Text
            .SiteTelNumber = _siteTelNoTextBox.Text
            .SiteEmail = _siteEmailTextBox.Text
        End With
    End Sub

    ''' <summary>
    ''' クライアント検索ボタン押下
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _clientSelectButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _clientSelectButton.Click
        ' The client fields take the selected client's values only when the dialog returns OK. On
        ' any other result every box keeps its current text.
        Dim dialog As SelectClientDialog = New SelectClientDialog(CurrentDocument.AppConfig)
        dialog.StartPosition = FormStartPosition.CenterScreen
        If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim cData As ClientData = dialog.SelectCient
            _clientNameTextBox.Text = cData.CompanyName
            _clientAddress1TextBox.Text = cData.Add1
            _clientAddress2TextBox.Text = cData.Add2
            _clientAddress3TextBox.Text = cData.Add3
            _clientTownCityTextBox.Text = cData.TownCity
            _clientCountyTextBox.Text = cData.County
            _clientPostcodeTextBox.Text = cData.PostCode
            _clientContactTextBox.Text = cData.Contact
            _clientTelNoTextBox.Text = cData.TelNo
            _clientEmailTextBox.Text = cData.Email
            ' Site fields are filled from the first key of UserLocaleDict only. A client with no
            ' locales leaves the site boxes holding whatever they had before, so old site data can
            ' sit beside a newly chosen client.
            If cData.UserLocales.UserLocaleDict.Count > 0 Then
                _siteNameTextBox.Text = cData.UserLocales.UserLocaleDict.Keys(0).Description
                _siteAddress1TextBox.Text = cData.UserLocales.UserLocaleDict.Keys(0).Add1
                _siteAddress2TextBox.Text = cData.UserLocales.UserLocaleDict.Keys(0).Add2
                _siteAddress3TextBox.Text = cData.UserLocales.UserLocaleDict.Keys(0).Add3
                _siteTownCityTextBox.Text = cData.UserLocales.UserLocaleDict.Keys(0).TownCity
                _siteCountyTextBox.Text = cData.UserLocales.UserLocaleDict.Keys(0).County
                _sitePostcodeTextBox.Text = cData.UserLocales.UserLocaleDict.Keys(0).PostCode
                _siteContactTextBox.Text = cData.UserLocales.UserLocaleDict.Keys(0).Contact
                _siteTelNoTextBox.Text = cData.UserLocales.UserLocaleDict.Keys(0).TelNo
                _siteEmailTextBox.Text = cData.UserLocales.UserLocaleDict.Keys(0).Email
            End If
            cData = Nothing
        End If
        ' The dialog is disposed on both the OK path and the non-OK path.
        dialog.Dispose()
    End Sub

#End Region

#Region "Unit"

    ''' <summary>
    ''' Unit loading and saving are handed to the unit settings control, which reads and writes
    ''' CurrentDocument itself.
    ''' </summary>
    Private Sub LoadUnits()
        If _propertyTab.TabPages.Contains(_unitMeasurementTabPage) = False Then Return
        _unitSettiongControl1.LoadData(CurrentDocument)
    End Sub

    Private Sub SaveUnits()
        If _propertyTab.TabPages.Contains(_unitMeasurementTabPage) = False Then Return
        _unitSettiongControl1.SaveData(CurrentDocument)
    End Sub

    ''' <summary>
    ''' The document's unit settings are appended under a new ForConfirmation element. Only that
    ''' element's outer XML is returned, and the XmlDocument serves only to create the element.
    ''' </summary>
    Private Function GetXmlForClearingLimitOverride(ByVal doc As Document) As String
        Dim xmlDoc As XmlDocument = XmlTools.CreateXmlDocument()
        Dim xEle As XmlElement = xmlDoc.CreateElement("ForConfirmation")
        doc.UnitSetting.AppendXml(xEle)

        Return xEle.OuterXml
    End Function

#End Region
#Region "Comment"
    ''' <summary>
    ''' The top-view colours are kept in the picture boxes' BackColor. SaveComments and
    ''' checkTopViewSettings read them back from there, so the picture boxes are the only holder of
    ''' unsaved colour choices.
    ''' </summary>
    Private Sub LoadComments()
        If _propertyTab.TabPages.Contains(_commentTabPage) = False Then Return
        _commentTextBox.Text = CurrentDocument.Properties.Comment
        _drawingNameTextBox.Text = CurrentDocument.Properties.DrawingName
        _topviewBackColorPictureBox.BackColor = CurrentDocument.Properties.TopViewBackColor
        _topviewLineColorPictureBox.BackColor = CurrentDocument.Properties.TopViewLineColor
    End Sub

    Private Sub SaveComments()
        If _propertyTab.TabPages.Contains(_commentTabPage) = False Then Return
        CurrentDocument.Properties.Comment = _commentTextBox.Text
        CurrentDocument.Properties.DrawingName = _drawingNameTextBox.Text
        CurrentDocument.Properties.TopViewBackColor = _topviewBackColorPictureBox.BackColor
        CurrentDocument.Properties.TopViewLineColor = _topviewLineColorPictureBox.BackColor
    End Sub



    ''' <summary>
    ''' The result is True only when the top-view group is visible and at least one picked colour
    ''' differs from the document's stored colour. A hidden group always gives False. If this runs
    ''' after SaveComments, the colours already match and it reports False.
    ''' </summary>
    Private Sub checkTopViewSettings()
        Dim result As Boolean = False
        If _topviewGroupBox.Visible = True Then
            If CurrentDocument.Properties.TopViewBackColor <> _topviewBackColorPictureBox.BackColor OrElse
    CurrentDocument.Properties.TopViewLineColor <> _topviewLineColorPictureBox.BackColor Then
                result = True
            End If
        End If

        Me.ChangedTopViewSettings = result

    End Sub

    ''' <summary>
    ''' The colour dialog opens on the current back colour. Cancelling leaves the picture box, and
    ''' so the value that will be saved, unchanged.
    ''' </summary>
    Private Sub _selectTopviewBackColorButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _selectTopviewBackColorButton.Click
        Dim backColorDlg As ColorDialog = New ColorDialog
        backColorDlg.Color = _topviewBackColorPictureBox.BackColor
        If backColorDlg.ShowDialog = DialogResult.OK Then
            _topviewBackColorPictureBox.BackColor = backColorDlg.Color
        End If
        backColorDlg.Dispose()
    End Sub

    ''' <summary>
    ''' Same flow as the back colour button, applied to the line colour picture box.
    ''' </summary>
    Private Sub _selectTopviewLineColorButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _selectTopviewLineColorButton.Click
        Dim backColorDlg As ColorDialog = New ColorDialog
        backColorDlg.Color = _topviewLineColorPictureBox.BackColor
        If backColorDlg.ShowDialog = DialogResult.OK Then
            _topviewLineColorPictureBox.BackColor = backColorDlg.Color
        End If
        backColorDlg.Dispose()
    End Sub

    ''' <summary>
    ''' Only the picture boxes get the configured initial colours. The document changes when
    ''' SaveComments runs.
    ''' </summary>
    Private Sub _resetTopviewButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _resetTopviewButton.Click
        _topviewBackColorPictureBox.BackColor = GlobalModule.SpgDrawingConfig.InitTopViewBackColor
        _topviewLineColorPictureBox.BackColor = GlobalModule.SpgDrawingConfig.InitTopViewLineColor
    End Sub

#End Region

#Region "System Note"
    ''' <summary>
    ''' Notes need both the tab and an active system. With _activeSystem Nothing, the note is
    ''' neither loaded nor saved.
    ''' </summary>
    Private Sub LoadSystemNotes()
        If _propertyTab.TabPages.Contains(_systemNoteTabPage) = False OrElse Me._activeSystem Is Nothing Then Return
        _systemNoteTextBox.Text = _activeSystem.Note
    End Sub

    Private Sub SaveSystemNotes()
        If _propertyTab.TabPages.Contains(_systemNoteTabPage) = False OrElse Me._activeSystem Is Nothing Then Return
        _activeSystem.Note = _systemNoteTextBox.Text
    End Sub
#End Region
    Private Sub LoadSystemCheck()
        If _propertyTab.TabPages.Contains(_systemCheckTabPage) = False Then Return
        ' Each load forces level 1 and disables the safety group. Only ResetSafetyLevel can enable
        ' the group again.
        IsPipingRuleCheckedCheckBox.Checked = Me.CurrentDocument.IsPipingRuleChecked
        '絶対に安全率１にする
        _safetyLevel1RadioButton.Checked = True
        _safetyGroupBox.Enabled = False

        CreatAgeComboItem()
    End Sub

    ''' <summary>
    ''' _ageComboCreate is True while the combo items are being rebuilt and is cleared at the end of
    ''' the full path.
    ''' </summary>
    Private Sub CreatAgeComboItem()
        _ageComboCreate = True
        Dim Pro As Boolean = Global.VALVIRIO.SystemDrawing.Model.RootConstants.IsProMode
        Dim Has8kWSystemDivision As Boolean
        ' A division qualifies when Pro mode is on and its key is PP, or when it enables age
        ' numbers and its capacity range holds 8000. For example, Min 5600 and Max 11200 qualifies
        ' because 5600 ≤ 8000 ≤ 11200, while Max 7100 does not.
        Has8kWSystemDivision = FixedDatas.SystemDivisions.Where(
      Function(x)
          Return (Pro AndAlso x.PropertyKey = SystemDivisionPropertyKey.PP) OrElse
     (x.EnableAgeNumber AndAlso x.MinCoolCapacity <= 8000 AndAlso x.MaxCoolCapacity >= 8000)
      End Function).Any()

        ' With no qualifying division, the age group is hidden and the combo keeps its old items.
        If Not Has8kWSystemDivision Then
            _ageGroup.Hide()
            Return
        End If

        _ageGroup.Show()
        _ageCombo.Items.Clear()
        ' Mixed0and1 is always the first item and the default selection, before the document's
        ' value is applied.
        _ageCombo.Items.Add(AgeNumber.Mixed0and1)
        _ageCombo.SelectedIndex = 0

        'Pro And Has8kWSystemDivisionのときはtrue
        If Has8kWSystemDivision Then
            _ageCombo.Items.Add(AgeNumber.TypeNew)
        End If

        ' The document's AgeNumber is chosen by matching it against the enum items just added.
        If CurrentDocument IsNot Nothing Then
            _ageCombo.SelectedItem = CurrentDocument.AgeNumber
        End If
        ' The age can be edited only for a new document. SaveSystemCheck likewise writes AgeNumber
        ' back only when IsNew.
        _ageCombo.Enabled = IsNew

        _ageComboCreate = False
    End Sub

    ''' <summary>
    ''' Shows localized text for the two AgeNumber values. Any other list item keeps its default
    ''' formatted text.
    ''' </summary>
    Private Sub AgeCombo_Format(sender As Object, e As ListControlConvertEventArgs) Handles _ageCombo.Format
        If TypeOf e.ListItem Is AgeNumber Then

            Select Case CType(e.ListItem, AgeNumber)
                Case AgeNumber.TypeNew
                    e.Value = getString("D0081F0046")
                Case AgeNumber.Mixed0and1
                    e.Value = getString("D0081F0047")
            End Select
        End If
    End Sub

    ''' <summary>
    ''' When the safety group is visible, radio 2 maps to Softing2Level 2, radio 3 to 3, and
    ''' anything else to 1. When it is hidden the level is always 1.
    ''' </summary>
    Private Sub SaveSystemCheck()
        If _propertyTab.TabPages.Contains(_systemCheckTabPage) = False Then Return
        CurrentDocument.IsPipingRuleChecked = IsPipingRuleCheckedCheckBox.Checked
        If _isSafetyVisible Then
            If _safetyLevel2RadioButton.Checked Then
                CurrentDocument.Softing2Level = 2
            ElseIf _safetyLevel3RadioButton.Checked Then
                CurrentDocument.Softing2Level = 3
            Else
                CurrentDocument.Softing2Level = 1
            End If
        Else
            CurrentDocument.Softing2Level = 1
        End If
        ' A hidden correction value checkbox leaves the document's IsOutputCorrectionValue
        ' untouched.
        If IsOutputCorrectionValueCheckBox.Visible Then
            CurrentDocument.IsOutputCorrectionValue = IsOutputCorrectionValueCheckBox.Checked
        End If
        If Me.IsNew AndAlso _ageCombo.SelectedItem IsNot Nothing Then
            CurrentDocument.AgeNumber = _ageCombo.SelectedItem
        End If
    End Sub

    ''' <summary>
    ''' When Click is handled, Checked already holds the new state. Unchecking asks for
    ''' confirmation. OK zeroes every tube length and raises RefreshInfo, leaving the box unchecked,
    ''' while Cancel ticks it again. Ticking it keeps it ticked.
    ''' </summary>
    Private Sub IsPipingRuleCheckedCheckBox_Clicked(sender As Object, e As EventArgs) Handles IsPipingRuleCheckedCheckBox.Click
        If Not IsPipingRuleCheckedCheckBox.Checked Then
             Dim dlgResult As Windows.Forms.DialogResult = MessageBox.Show(ResourceUtility.GetInstance.GetString("D0081M0007"), Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
            If dlgResult = Windows.Forms.DialogResult.OK Then
                ResetAllTubeLength(Me.CurrentDocument)
                RaiseEvent RefreshInfo()
                Return
            Else
                IsPipingRuleCheckedCheckBox.Checked = True
            End If

        Else
            IsPipingRuleCheckedCheckBox.Checked = True
        End If
    End Sub

    Private Sub _resetPipingLengthButton_Click(sender As Object, e As EventArgs) Handles _resetPipingLengthButton.Click
        ' Uses the same confirmation as unchecking the piping rule box. It raises no RefreshInfo
        ' and does not touch the checkbox.
        Dim dlgResult As Windows.Forms.DialogResult = MessageBox.Show(ResourceUtility.GetInstance.GetString("D0081M0007"), Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
        If dlgResult = Windows.Forms.DialogResult.OK Then ResetAllTubeLength(Me.CurrentDocument)
    End Sub

    ''' <summary>
    ''' Zeroes the system tubes, outdoor-unit connecting tubes, DX kit inner tubes and PMV-to-indoor
    ''' lengths directly on the document, not on dialog controls. That is why Cancel cannot undo it.
    ''' </summary>
    Private Sub ResetAllTubeLength(ByVal targetDocument As Document)
        For Each sys As TubingSystem In targetDocument.TubingSystems
            For Each tubeItem As Tube In sys.Tubes
                tubeItem.Length = 0D
            Next
        Next
        For Each sys As TubingSystem In targetDocument.TubingSystems
            For Each tubeItem As Tube In sys.OuConnectTubes
                tubeItem.Length = 0D
            Next
        Next

        For Each sys As TubingSystem In targetDocument.TubingSystems
            For Each iu As IndoorUnit In sys.IndoorUnits
                If iu.IsDxKit Then
                    Dim dxInnertube As IndoorUnit.DxInnerTube
                    ' The keys are copied to a list first, so the loop does not enumerate the
                    ' dictionary while its entries are being replaced.
                    For Each key As DxInnerMark In iu.DxDetailTubes.Keys.ToList
                        dxInnertube = iu.GetDxInnerTube(key)
                        dxInnertube.Length = 0D
                        ' The changed inner tube is assigned back through the keyed property. That
                        ' assignment is what stores the zero length on the indoor unit.
                        iu.GetDxInnerTube(key) = dxInnertube
                    Next
                End If
                If iu.PMVConnect Then
                    iu.PMVtoIULength = 0D
                End If
            Next
        Next

        ' Read by cancel_Button_Click to return OK after lengths have been reset.
        _isResetAllTubeLength = True
    End Sub

    ''' <summary>
    ''' One handler serves all three radios. Unchecked events return early, so each switch is
    ''' handled once, by the newly checked button.
    ''' </summary>
    Private Sub _safetyLevel3RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles _
        _safetyLevel3RadioButton.CheckedChanged, _
        _safetyLevel2RadioButton.CheckedChanged, _
        _safetyLevel1RadioButton.CheckedChanged
        Dim radioBtn As RadioButton = sender
        If radioBtn Is Nothing OrElse radioBtn.Checked = False Then
            Return
        End If
        Dim newLevel As Integer = 1
        If sender Is _safetyLevel1RadioButton Then
            newLevel = 1
        ElseIf sender Is Me._safetyLevel2RadioButton Then
            newLevel = 2
        ElseIf sender Is Me._safetyLevel3RadioButton Then
            newLevel = 3
        End If

        ' Confirmation appears only for a user-focused switch to level 2 or 3 that differs from
        ' _safetyLevel. Programmatic checks, such as on load, in ResetSafetyLevel or in the revert
        ' below, do not hold focus and skip it. For example, with _safetyLevel 1, picking 3 and
        ' cancelling re-checks radio 1. Its event gives newLevel 1, which equals _safetyLevel, so
        ' no new prompt appears.
        If newLevel <> Me._safetyLevel _
          AndAlso radioBtn.Focused _
          AndAlso (newLevel = 2 Or newLevel = 3) _
          Then
            Dim caption As String = Me.getString("D0005F0184") '機種選択
            Dim dlgResult As Windows.Forms.DialogResult = MessageBox.Show(Me.getString("D0005F0179"), caption, MessageBoxButtons.OKCancel, MessageBoxIcon.None)
            If dlgResult = Windows.Forms.DialogResult.Cancel Then
                Select Case Me._safetyLevel
                    Case 1 : _safetyLevel1RadioButton.Checked = True
                    Case 2 : _safetyLevel2RadioButton.Checked = True
                    Case 3 : _safetyLevel3RadioButton.Checked = True
                End Select
                Return
            End If
        End If
        ' Only a confirmed or unprompted switch updates the stored level.
        Me._safetyLevel = newLevel
    End Sub

    ''' <summary>
    ''' Any change to the outdoor cooling DB value may enable or disable the safety group.
    ''' </summary>
    Private Sub _outCoolDBNumeric_ValueChanged(sender As Object, e As System.EventArgs) Handles _outCoolDBNumeric.ValueChanged
        ResetSafetyLevel()
    End Sub

    ''' <summary>
    ''' A pending unit change can switch the temperature unit away from Celsius, which disables the
    ''' safety group.
    ''' </summary>
    Private Sub UnitSettingChanging(sender As Object, e As UnitSettiongControl.ValueChangingEventArgs) Handles _unitSettiongControl1.ValueChanging
        ResetSafetyLevel()
    End Sub

    ''' <summary>
    ''' Stops when there is no active system, when safety is hidden, or when the system check tab is
    ''' absent.
    ''' </summary>
    Private Sub ResetSafetyLevel()
        If Me._activeSystem Is Nothing _
            OrElse Not _isSafetyVisible _
            OrElse Not Me._propertyTab.TabPages.Contains(_systemCheckTabPage) _
           Then Return

        Dim isEnable As Boolean = True
        Dim tempUnit As PhysicalUnitType
        ' Every system with a division must accept its cooling DB through CME_SafeFactorEnable.
        ' The first refusal disables safety and stops the loop, and systems without a division are
        ' skipped.
        For Each sys As TubingSystem In CurrentDocument.TubingSystems
            If sys.SystemDivision IsNot Nothing Then
                Dim temp As Decimal = sys.OuterDesignCondition.DB.Cooling
                ' For the active system, the unsaved numeric value replaces the stored DB, but
                ' only when the condition tab is shown.
                If sys.Key = Me._activeSystem.Key AndAlso Me._propertyTab.TabPages.Contains(_conditionTabPage) Then
                    temp = Me._outCoolDBNumeric.Value
                End If
                If Not sys.CME_SafeFactorEnable(temp) Then
                    isEnable = False
                    Exit For
                End If
            End If
        Next
        tempUnit = CType(CurrentDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Temperature), PhysicalUnitType)
        If Me._propertyTab.TabPages.Contains(_unitMeasurementTabPage) Then
            'タブページ表示中の場合は、タブページコントロールから取得する
            tempUnit = Me._unitSettiongControl1.GetTempUnit
        End If
        ' Any temperature unit other than Celsius disables safety, whatever the systems returned.
        If tempUnit <> PhysicalUnitType.Celsius Then
            isEnable = False
        End If
        If isEnable Then
            If Me._safetyGroupBox IsNot Nothing Then Me._safetyGroupBox.Enabled = True
        Else
            ' Disabling also forces level 1 and records it in _safetyLevel, so SaveSystemCheck
            ' then writes 1.
            If Me._safetyGroupBox IsNot Nothing Then Me._safetyGroupBox.Enabled = False
            If Me._safetyLevel1RadioButton IsNot Nothing Then
                Me._safetyLevel1RadioButton.Checked = True
                Me._safetyLevel = 1
            End If
        End If

    End Sub
#Region "DetectFunction"

    Private Sub LoadDetectFunction()
    End Sub

    Private Sub SaveDetectFunction()
    End Sub
#End Region

#Region "System"


#End Region

#Region "Event"

    ''' <summary>
    ''' ロード時処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FilePropertyDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' _inithalizing is True only around InitializeDialog. RefreshLimitTemp runs after it is
        ' cleared. Finally ensures EndControlUpdate pairs with BeginControlUpdate even if
        ' initialization throws.
        Try
            BeginControlUpdate(Me)
            _inithalizing = True
            InitializeDialog()
            _inithalizing = False
            RefreshLimitTemp()
        Finally
            EndControlUpdate(Me)
        End Try
    End Sub


    ''' <summary>
    ''' キャンセルボタン押下時（ResetAllTubeLength実行済みの場合はOKを返す）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        ' After tube lengths have been reset, Cancel reports OK because the document has already
        ' changed.
        DialogResult = Windows.Forms.DialogResult.Cancel
        If Me._isResetAllTubeLength Then
            DialogResult = Windows.Forms.DialogResult.OK
        End If
        Close()
    End Sub

#End Region
End Class
