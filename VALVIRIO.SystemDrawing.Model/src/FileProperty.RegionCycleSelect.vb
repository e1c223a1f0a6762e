' Works out the region, power frequency and DX data file type chosen on the property dialog, sets
' up the frequency radio buttons, and checks the project and system names before they are
' accepted. CheckCycle rebuilds _secondRegions, a map from each region's full model name to its
' key, and GetSelectRegion looks the combo box text up in that map, so CheckCycle has to run first
' for a selection to match. GetSelectCycle and GetSelectRegion fall back to the current document's
' saved values when the dialog offers no choice. checkName stops at the first rejected name, moves
' focus to that field and shows a message.
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model.FixedDatas

Partial Public Class FileProperty
    Inherits DialogBaseBase

#Region "Field"

#End Region ' Field

#Region "Private Method"

    ''' <summary>選択された地域を返す</summary>
    ''' <returns></returns>
    Private Function GetSelectRegion() As SecondRegionKeys

        ' Stays None when the combo text is not in the map or no fallback applies.
        Dim ret = SecondRegionKeys.None

        If _regionComboBox.SelectedItem IsNot Nothing Then
            ' With no combo selection, the saved region is used only if it is one of the map's
            ' values.
            If _secondRegions.ContainsKey(CStr(_regionComboBox.SelectedItem)) Then
                ret = _secondRegions(CStr(_regionComboBox.SelectedItem))
            End If
        ElseIf Not (CurrentDocument Is Nothing) AndAlso Not (CurrentDocument.Properties Is Nothing) AndAlso _secondRegions.ContainsValue(CurrentDocument.Properties.SecondRegion) Then
            ret = CurrentDocument.Properties.SecondRegion
        End If

        Return ret

    End Function ' GetSelectRegion As SecondRegionKeys

    ''' <summary>選択された電源周波数を返す</summary>
    ''' <returns></returns>
    Private Function GetSelectCycle() As CycleKeys

        Dim ret = CycleKeys.none
        If _freqGroupBox.Visible Then
            If _50HzRadioBtn.Checked Then
                ret = CycleKeys.Hz50
            ElseIf _60HzRadioBtn.Checked Then
                ret = CycleKeys.Hz60
            End If
        Else
            ' When the frequency group is hidden, the document's stored cycle is used; unlike
            ' GetSelectRegion, this branch does not check CurrentDocument or Properties for
            ' Nothing.
            ret = CurrentDocument.Properties.Cycle
        End If

        Return ret

    End Function ' GetSelectCycle As CycleKeys

    ''' <summary>選択されたデータファイル（DX）を返す</summary>
    ''' <returns></returns>
    Private Function GetSelectDxIfType() As DxIFType

        Dim ret = DxIFType.none
        ' Regions where SelectableDxRegion is False give none; otherwise a hidden, empty or
        ' unselected combo defaults to TCEU.
        If SelectableDxRegion() Then
            If _dxSelectCombo.Visible AndAlso _dxSelectCombo.Items.Count >= 1 AndAlso _dxSelectCombo.SelectedItem IsNot Nothing Then
                ' DirectCast requires the combo items to be DxIFType values.
                ret = DirectCast(_dxSelectCombo.SelectedItem, DxIFType)
            Else
                ret = DxIFType.TCEU
            End If
        End If

        Return ret

    End Function ' GetSelectDxIfType As DxIFType

    ''' <summary>データを読み込んで周波数を表示するかチェックする</summary>
    Private Sub CheckCycle()

        ' データの読込中は処理しない
        If _dataLoading Then
            ' Skipped while data is loading so the map and buttons are not rebuilt midway.
            Return
        End If

        ' コンボボックスの選択項目と仮選択する項目を検索する
        _secondRegions = New Dictionary(Of String, SecondRegionKeys)
        For Each region As SecondRegionKeys In [Enum].GetValues(GetType(SecondRegionKeys))
            ' Key zero is left out, and so is any region without an entry in Region_ModelEnums;
            ' Add throws if two regions share a full name.
            If CInt(region) <> 0 AndAlso Region_ModelEnums.ContainsKey(CInt(region)) = True Then
                Dim fullname As String = Region_ModelEnums(CInt(region)).SystemModelFull
                _secondRegions.Add(fullname, region)
            End If
        Next region

        ' 周波数50Hz, 60Hzの有無を確認する
        ' 両方あるなら50Hzと60Hzのラジオボタンを表示する
        ' 50Hzだけなら60Hzのラジオボタンを表示しない
        ' 60Hzだけなら50Hzの位置に60Hzのラジオボタンを描画する
        Dim freq50, freq60 As Boolean
        freq50 = False
        freq60 = False
        For Each region As SecondRegionKeys In _secondRegions.Values
            Dim Model As FixedRegion_ModelEnum = Region_ModelEnums(CInt(region))

            ' Cycle code 1 marks 50Hz and code 2 marks 60Hz; for example, regions with cycles {1}
            ' and {1,2} set both flags.
            If Model.Cycle.Contains(1) Then
                freq50 = True
            End If

            If Model.Cycle.Contains(2) Then
                freq60 = True
            End If

        Next region

        ' 表示制御
        ' 2015年10月(REV.28 or 29)目次・表示内容の仕様の確認メール後に仕様更新
        ' 仕様：全地域一覧
        '(1)50/60Hz
        '(2)60Hzのみ
        '(3)50Hzのみ
        Select Case True
            ' Select Case True runs only the first matching case; if neither flag is set, the
            ' buttons are left unchanged.
            Case (freq50 AndAlso freq60)
                _50HzRadioBtn.Visible = True
                ' Restores the saved 60Hz position, because the 60Hz-only case moves that button.
                _60HzRadioBtn.Location = _save60HzLocation
                _60HzRadioBtn.Visible = True

            Case (freq50 AndAlso Not freq60)
                _50HzRadioBtn.Visible = True
                _60HzRadioBtn.Location = _save60HzLocation
                _60HzRadioBtn.Visible = False

            Case (freq60 AndAlso Not freq50)
                '50Hzの位置に60Hzを表示する
                _50HzRadioBtn.Visible = False
                ' The 60Hz button takes the 50Hz slot and is checked, since it is the only choice.
                _60HzRadioBtn.Location = _50HzRadioBtn.Location
                _60HzRadioBtn.Visible = True
                _60HzRadioBtn.Checked = True

        End Select

    End Sub ' CheckCycle()

    ''' <summary>
    ''' プロジェクト、システム名称の確認
    ''' </summary>
    ''' <returns></returns>
    Private Function checkName() As Boolean
        '入力した文字列チェック
        If _projectNameInput = True Then
            Dim txt As String = _projectTitleTextBox.Text
            Dim invalid As Boolean = TextTools.CheckFileName(txt)

            ' A False result from CheckFileName marks the name as rejected.
            If invalid = False Then

                'タブのフォーカスを変える
                _propertyTab.SelectedTab = _generalTabPage
                _projectTitleTextBox.SelectAll()
                _projectTitleTextBox.Focus()

                Dim projectErr As String = String.Format(MyBase.getString("D0005F0042") & " '{0}'", txt)
                ' The message takes the label plus the name as its first argument and the
                ' disallowed characters, joined by spaces, as its second.
                Dim invalidChars As String = String.Join(" ", TextTools.InvalidFileChars)

                ' A character is used by the system or not permitted
                ' プロジェクト ''{0}'' に空白，フォワードスラッシュ，バックスラッシュ，コロン，セミコロン，アスタリスク，クエスチョンマーク，ダブルコート，小なり，大なり，パイプを使用することはできません．
                MessageBox.Show(String.Format(MyBase.getString("D0053M0009"), projectErr, invalidChars), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Return False
            End If
        End If

        If _systemNameInput = True Then
            Dim txt As String = _systemNameTextBox.Text
            ' The system name is checked against the sheet-name rules, and only after the project
            ' name has passed.
            Dim invalid As Boolean = TextTools.CheckExSheetName(txt)

            If invalid = False Then

                'タブのフォーカスを変える
                _propertyTab.SelectedTab = _generalTabPage
                _systemNameTextBox.SelectAll()
                _systemNameTextBox.Focus()

                Dim systemErr As String = String.Format(MyBase.getString("D0005F0051") & " '{0}'", txt)
                Dim invalidChars As String = String.Join(" ", TextTools.InvalidExSheetChars)

                ' A character is used by the system or not permitted
                '' システム名称 ''{0}'' に空白，フォワードスラッシュ，バックスラッシュ，コロン，セミコロン，アスタリスク，クエスチョンマーク，ダブルコート，小なり，大なり，パイプを使用することはできません．
                MessageBox.Show(String.Format(MyBase.getString("D0053M0009"), systemErr, invalidChars), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Return False
            End If
        End If

        ' Also reached when neither name is flagged for input.
        Return True
    End Function

#End Region ' Private Method

End Class
