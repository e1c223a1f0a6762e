' Part of the file property dialog: it works out which system division the dialog's controls
' select, and which auto-size option follows from the outdoor units available for that division.
' It also keeps the system name from matching reserved labels or other systems' names by toggling
' the OK button, and keeps the R454B option check boxes consistent depending on the build region.
' GetSystemDivision reads the product selection, type controls, the active system and the
' refrigerant-saving check box. GetAutosizeOption reads the current document's region and cycle.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

''' <summary>
''' ファイルのプロパティダイアログボックス
''' </summary>
''' <remarks></remarks>
Partial Public Class FileProperty
    Inherits DialogBaseBase

    'Windows フォーム デザイナで必要です。

    'アクティブな系統（３D立ち上げ時の系統）

    ''' <summary>
    ''' アクティブなシステム区分取得
    ''' </summary>
    ''' <returns>アクティブなシステム区分</returns>
    ''' <remarks></remarks>
    Private Function GetSystemDivision() As FixedSystemDivision

        Dim selectedProduct As GlobalModule.ProductEnum
        Dim sysDiv As FixedSystemDivision = Nothing

        ' The selected product decides which controls supply the division; a product not listed
        ' below leaves sysDiv as Nothing.
        selectedProduct = GetSelectProdct()

        Select Case selectedProduct
            Case GlobalModule.ProductEnum.VRF
                ' When the system type group is enabled, the first checked radio button's Tag is
                ' used; TryCast gives Nothing if that Tag is not a FixedSystemDivision.
                If _systemTypeGroupBox.Enabled Then
                    For Each radBtn As System.Windows.Forms.RadioButton In _radioButtonList
                        If radBtn.Checked Then
                            sysDiv = TryCast(radBtn.Tag, FixedSystemDivision)
                            Exit For
                        End If
                    Next
                Else
                    sysDiv = TryCast(_typeComboBox.SelectedItem, FixedSystemDivision)
                End If
                ' Falls back to the active system's own division when no control yields one.
                If sysDiv Is Nothing Then sysDiv = _activeSystem.SystemDivision
            Case GlobalModule.ProductEnum.LC
                sysDiv = TryCast(_typeComboBox.SelectedItem, FixedSystemDivision)
            Case GlobalModule.ProductEnum.SingleSplit
                '日本向けでなくかつ見積表入力モードであれば
                If CurrentDocument IsNot Nothing AndAlso CurrentDocument.Properties.FirstRegion <> GlobalModule.FirstRegionKeys.Japanese AndAlso _mode = PropertyMode.Quotation Then
                    Return Nothing
                Else
                    sysDiv = TryCast(_typeComboBox.SelectedItem, FixedSystemDivision)
                End If
            Case GlobalModule.ProductEnum.MultiSplit
                ' A multi split only returns the active system's division when its SystemModelKey
                ' is 103; otherwise the result is Nothing.
                If _activeSystem IsNot Nothing AndAlso _activeSystem.SystemDivision IsNot Nothing AndAlso _activeSystem.SystemDivision.SystemModelKey = 103 Then
                    Return _activeSystem.SystemDivision
                Else
                    Return Nothing
                End If
            Case GlobalModule.ProductEnum.PACKAGE
                sysDiv = TryCast(_typeComboBox.SelectedItem, FixedSystemDivision)
        End Select

        '冷媒削減対象機種区分を選択した場合
        If GlobalModule.IsRefrigerantSavingRegion() Then
            ' The check box counts only while _refrigerantSavingCheckBoxVisible is true; a hidden
            ' but checked box is ignored.
            If If(_refrigerantSavingCheckBoxVisible, _RefrigerantSavingCheckBox.Checked, False) Then
                Dim sysModelKey As Integer = sysDiv.SystemModelKey
                Dim sysCateKey As Integer = CInt(sysDiv.SystemCategoryKey)
                Dim syssScateKey As GlobalModule.SystemSubCategoryKeys = GlobalModule.SystemSubCategoryKeys.RefrigerantSave
                ' Looks for a division with the same model and category keys but the
                ' RefrigerantSave subcategory; if none exists, the original division is kept.
                Dim newSysDiv As FixedSystemDivision = FixedDatas.SystemDivisions.Where(Function(c) c.SystemModelKey = sysModelKey AndAlso
                                                                                                    c.SystemCategoryKey = sysCateKey AndAlso
                                                                                                    c.SystemSubCategoryKey = syssScateKey).FirstOrDefault()

                If newSysDiv IsNot Nothing Then
                    sysDiv = newSysDiv
                End If
            End If
        End If

        Return sysDiv
    End Function

    ''' <summary>
    ''' オートサイズオプションのチェック
    ''' </summary>
    ''' <param name="sysDiv">システム種類</param>
    ''' <returns>オートサイズオプション</returns>
    ''' <remarks></remarks>
    Private Function GetAutosizeOption(ByVal sysDiv As FixedSystemDivision) As GlobalModule.AutoSizeOptionKey
        Dim result As GlobalModule.AutoSizeOptionKey = GlobalModule.AutoSizeOptionKey.None
        Dim has208v3P As Boolean = False
        Dim has208v1P As Boolean = False
        Dim has115v1P As Boolean = False

        ' Only outdoor units whose region list holds the document's second region, whose division
        ' matches sysDiv.Key and whose cycles include the document's cycle set the flags.
        For Each outdoor As FixedOutdoorUnit In FixedDatas.OutdoorUnits
            If outdoor.RegionKeys.Contains(CInt(CurrentDocument.Properties.SecondRegion)) AndAlso
                outdoor.DivisionKey = sysDiv.Key AndAlso outdoor.Cycle.Contains(CInt(CurrentDocument.Properties.Cycle)) Then

                If outdoor.Voltage = 2 Then
                    If outdoor.Phase = 0 Then
                        has208v3P = True
                    ElseIf outdoor.Phase = 1 Then
                        has208v1P = True
                    End If
                ElseIf outdoor.Voltage = 1 Then
                    has115v1P = True
                End If
            End If
        Next

        ' Example: units flagged 208v3P and 115v1P give V208_230; 208v1P plus 115v1P without 3P
        ' gives V208_230_Single; 208v3P alone or 208v1P alone stays None.
        If (has208v3P AndAlso has208v1P) OrElse (has208v3P AndAlso has115v1P) Then
            result = GlobalModule.AutoSizeOptionKey.V208_230
        ElseIf has208v1P Then
            If has115v1P Then
                result = GlobalModule.AutoSizeOptionKey.V208_230_Single
            End If
        End If

        Return result
    End Function

    Private Sub _systemName_TextChanged(sender As Object, e As EventArgs) Handles _systemNameTextBox.TextChanged

        ' Comparison is case-insensitive because both the list and the typed text are lowercased,
        ' so "erv" matches "ERV".
        Dim constantNames As New List(Of String) From
            {
                "Central Controls".ToLower(),
                "Ventilators".ToLower(),
                "ERV".ToLower(),
                "3D View".ToLower()
            }

        If _activeSystem IsNot Nothing Then
            For Each ts As TubingSystem In _activeSystem.OwnerCollection
                ' The active system is skipped so it may keep its current name; only names of its
                ' sibling systems in OwnerCollection block OK.
                If ts IsNot _activeSystem Then
                    constantNames.Add(ts.SystemName.ToLower)
                End If
            Next
        End If

        ' Unlike the Validating handler, this runs on every keystroke and only disables OK without
        ' any message.
        If constantNames.Contains(_systemNameTextBox.Text.ToLower()) Then
            _okButton.Enabled = False
            Return
        End If

        _okButton.Enabled = True

    End Sub

    ''' <summary>
    ''' システム名のバリデーション
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _systemNameTextBox_validation(sender As Object, e As EventArgs) Handles _systemNameTextBox.Validating

        'キャンセルボタンがフォーカスされた場合、チェック処理をせず終了する
        If _cancelButton.Focused Then
            ' Skipping the check when Cancel has focus lets the user leave the dialog without a
            ' warning about a bad name.
            Return
        End If

        Dim constantNames As New List(Of String) From
            {
                "Central Controls".ToLower(),
                "Ventilators".ToLower(),
                "ERV".ToLower(),
                "3D View".ToLower()
            }

        ' Reserved labels are checked first with message D0001M0141; a match stops here, so the
        ' duplicate-name message is never shown for the same text.
        If constantNames.Contains(_systemNameTextBox.Text.ToLower) Then
            MessageBox.Show(String.Format(MyBase.getString("D0001M0141"), _systemNameTextBox.Text),
                            Application.ProductName,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)
            _okButton.Enabled = False
            Return
        End If

        ' The list is reused for the sibling-system names, which get the separate message
        ' D0001M0142.
        constantNames.Clear()
        If _activeSystem IsNot Nothing Then
            For Each ts As TubingSystem In _activeSystem.OwnerCollection
                If ts IsNot _activeSystem Then
                    constantNames.Add(ts.SystemName.ToLower)
                End If
            Next
        End If

        If constantNames.Contains(_systemNameTextBox.Text.ToLower) Then
            MessageBox.Show(String.Format(MyBase.getString("D0001M0142"), _systemNameTextBox.Text),
                            Application.ProductName,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)
            _okButton.Enabled = False

            'システム名を選択状態にする
            _systemNameTextBox.SelectionStart = 0
            _systemNameTextBox.SelectionLength = _systemNameTextBox.Text.Length
            _systemNameTextBox.Focus()

            Return
        End If

        _okButton.Enabled = True
    End Sub

    Private Sub _legEN378Check_CheckedChanged(sender As Object, e As EventArgs) Handles _legEN378Check.CheckedChanged
        ' Outside North America, checking EN378 forces the toxicity option on and locks it;
        ' unchecking unlocks it but leaves it checked.
        If GetBuildRegionKey() <> FirstRegionKeys.NorthAmerica Then
            _legEN378ToxCheck.Enabled = Not _legEN378Check.Checked
            If _legEN378Check.Checked Then
                _legEN378ToxCheck.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' R454B用オプション（LEGIO、LEG378）チェックボックスが変更された時の処理
    ''' </summary>
    ''' <remarks>仕向け：北米の時のみ処理を行う。</remarks>
    Private Sub r454B_OptionCheck(sender As Object, e As EventArgs) Handles _legEN378Check.CheckedChanged, _legICECheck.CheckedChanged
        ' Both handlers run on EN378 changes, but their region tests exclude each other, so only
        ' one acts. In North America EN378 and ICE are mutually exclusive. Clearing the other box
        ' raises this handler again, but that box is now unchecked, so nothing more happens.
        If GetBuildRegionKey() = FirstRegionKeys.NorthAmerica Then
            If sender Is _legEN378Check AndAlso _legEN378Check.Checked = True Then
                _legICECheck.Checked = False
            End If

            If sender Is _legICECheck AndAlso _legICECheck.Checked = True Then
                _legEN378Check.Checked = False
            End If
        End If
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure base disposal still runs if disposing the components
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
