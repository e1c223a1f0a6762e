' Backs the event handlers of an indoor-unit property dialog. One set of helpers converts
' capacity, temperature and length values between base units and displayed units. They use
' _unitSet when it is set, otherwise the unit setting of the calculation tubing system's document.
' The room, type and model combo handlers copy loads, design conditions, rated capacities and
' remote-controller choices from the model into the form's controls, and write the selected room
' and model back to _indoorUnit. The shared _dataLoading flag is checked before CallCalc and
' before other follow-up work, so values set in code do not start a recalculation. SuspendRedraw
' and ResumeRedraw are meant to be used as a pair around bulk updates.
Imports VALVIRIO.Common.Model
Imports VALVIRIO.Belnedex.Model
Imports Belnedex

Imports VALVIRIO.Belnedex.DrawingItem


Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase

#Region "Methods"
#Region "Utility"
    ''' <summary>
    ''' Convert basevalue to displayed capacity value
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BtoDCapa(value As Decimal) As Decimal
        ' Kept as Double because BaseUnitToUnit's result is rounded before it is narrowed to
        ' Decimal. _unitSet takes priority, and the document's UnitSetting is used only when
        ' _unitSet is Nothing.
        Dim ret As Double = 0.0
        If (Me._unitSet IsNot Nothing) Then
            ret = Me._unitSet.BaseUnitToUnit(PhysicalUnitType.Capacity, value)
        ElseIf (Me._calcTubingSystem IsNot Nothing) AndAlso (Me._calcTubingSystem.Document IsNot Nothing) Then
            ret = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, value)
        Else
            ' With neither unit source available the result is a plain 0, so a missing unit
            ' setting shows as zero capacity rather than raising an error.
            Return 0
        End If

        ' Rounds to two places with halves going away from zero, e.g. a converted 2.125 becomes
        ' 2.13 and -2.125 becomes -2.13.
        Return CDec(Math.Round(ret, 2, MidpointRounding.AwayFromZero))
    End Function

    ''' <summary>
    ''' convert basevalue(not converted value) to displayed capacity value with unit label
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BtoDCapaText(value As Decimal) As String
        ' The number comes from BtoDCapa, so it is already rounded to two places. The unit text is
        ' appended with no separator. If no unit source exists the result is just "0" with no unit
        ' text.
        Dim ret As String = BtoDCapa(value).ToString()
        If (Me._unitSet IsNot Nothing) Then
            ret = ret & Me._unitSet.GetUnitText(PhysicalUnitType.Capacity, False)
        ElseIf ((Me._calcTubingSystem IsNot Nothing) AndAlso (Me._calcTubingSystem.Document IsNot Nothing)) Then
            ret = ret & Me._calcTubingSystem.Document.UnitSetting.GetUnitText(PhysicalUnitType.Capacity, False)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Convert basevalue to displayed temperature value
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BtoDTemp(value As Decimal) As Decimal
        ' Uses the same source order as BtoDCapa but rounds temperatures to one place, e.g. a
        ' converted 26.25 becomes 26.3. It returns 0 when neither unit source exists.
        If (Me._unitSet IsNot Nothing) Then
            Return Math.Round(Me._unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, value), 1, MidpointRounding.AwayFromZero)
        ElseIf ((Me._calcTubingSystem IsNot Nothing) AndAlso (Me._calcTubingSystem.Document IsNot Nothing)) Then
            Return Math.Round(Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, value), 1, MidpointRounding.AwayFromZero)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Convert displayed Length value to basevalue
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DtoBLength(value As Decimal) As Decimal
        ' Runs the opposite way to the BtoD helpers: displayed length goes to base units and is
        ' rounded to two places. It falls back to 0 when there is no unit source.
        If (Me._unitSet IsNot Nothing) Then
            Return Math.Round(Me._unitSet.UnitToBaseUnit(PhysicalUnitType.Length, value), 2, MidpointRounding.AwayFromZero)
        ElseIf ((Me._calcTubingSystem IsNot Nothing) AndAlso (Me._calcTubingSystem.Document IsNot Nothing)) Then
            Return Math.Round(Me._calcTubingSystem.Document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Length, value), 2, MidpointRounding.AwayFromZero)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Convert displayed capacity value to basevalue
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DtoBCapa(value As Decimal) As Decimal
        ' Displayed capacity goes to base units and is rounded to two places, so a round trip
        ' through BtoDCapa and DtoBCapa can move a value by up to 0.01 in each direction.
        If (Me._unitSet IsNot Nothing) Then
            Return Math.Round(Me._unitSet.UnitToBaseUnit(PhysicalUnitType.Capacity, value), 2, MidpointRounding.AwayFromZero)
        ElseIf ((Me._calcTubingSystem IsNot Nothing) AndAlso (Me._calcTubingSystem.Document IsNot Nothing)) Then
            Return Math.Round(Me._calcTubingSystem.Document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Capacity, value), 2, MidpointRounding.AwayFromZero)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Convert displayed Temperature value to basevalue
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DtoBTemp(value As Decimal) As Decimal
        ' Displayed temperature goes to base units and is rounded to one place, matching
        ' BtoDTemp's precision. It returns 0 when no unit source exists.
        If (Me._unitSet IsNot Nothing) Then
            Return Math.Round(Me._unitSet.UnitToBaseUnit(PhysicalUnitType.Temperature, value), 1, MidpointRounding.AwayFromZero)
        ElseIf ((Me._calcTubingSystem IsNot Nothing) AndAlso (Me._calcTubingSystem.Document IsNot Nothing)) Then
            Return Math.Round(Me._calcTubingSystem.Document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, value), 1, MidpointRounding.AwayFromZero)
        End If
        Return 0
    End Function
#End Region
#End Region

#Region "Form"
    ''' <summary>衝uブルツールチップ解放</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub IndoorUnitProperty_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs on every close of the form, whatever the dialog result.
        TextTools.FinalizeToolTip()
    End Sub
#End Region

#Region "ComboBox"
    ''' <summary>
    ''' 設置場所選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _locatRoomComboBox_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles _roomComboBox.SelectedIndexChanged
        ' Only reacts while the combo is enabled, so a selection made in code while the combo is
        ' disabled leaves the unit's room and all dependent fields untouched.
        If Me._roomComboBox.Enabled = True Then
            '201903/28 TMS-1185 追加修正 (1):开始
            'Room選択変更
            Me._indoorUnit.Room = GetSelectRoom()
            '201903/28 TMS-1185 追加修正 (1):終了
            '201709/13 DUTドア開放事象関連修正：追加
            If _noRoom Then
                ' When the unit already had no room and the new selection is still no room, the
                ' handler stops here. The manually entered loads and conditions are kept and no
                ' recalculation runs.
                If _indoorUnit.Room Is Nothing Then
                    Return
                End If
            End If
            '201709/13 DUTドア開放事象関連修正：追加

            Dim oldDataLoading As Boolean = Me._dataLoading

            ' The incoming flag is saved and then forced to True, so the value assignments below
            ' do not trigger the handlers and recalculations that check the flag. It is restored
            ' near the end of this method.
            If Me._dataLoading = False Then
                Me._dataLoading = True

            End If

            '20180124 負荷計算周り一部修正 START
            '外気処理空調機の選択時に、室側の処理をしないよう制御
            '20180124 負荷計算周り一部修正 END

            '"Enable proccess of exchange for each room condition
            Dim FAflg As Boolean = False

            ' FAflg ends up True in these cases: a fresh-air system division with an all-fresh-air
            ' unit; or, for the listed system categories, a selected FreshAirUnit type; or no type
            ' selected on a U-type all-fresh-air unit; or a Japanese-region model whose
            ' SpecialActionKey is Hub.
            If Not Me._calcTubingSystem Is Nothing AndAlso Not Me._calcTubingSystem.SystemDivision Is Nothing Then
                '外気処理空調機以外を処理させない
                If Me._calcTubingSystem.SystemDivision.IsFreshAir Then
                    If Me._indoorUnit.IsAllFreshAir OrElse Me._indoorUnit.IsAllFreshAir_Utype Then
                        FAflg = True
                    End If
                End If

                If Not FAflg Then
                    Select Case Me._calcTubingSystem.SystemDivision.SystemCategoryKey
                        Case GlobalModule.SystemTypeKeys.SHRM_Advance_3pipe, GlobalModule.SystemTypeKeys.SHRM_Advance_2pipe,
                        GlobalModule.SystemTypeKeys.SMMS_Infinity_SystemCategory, GlobalModule.SystemTypeKeys.XCT_CoolingOnly, GlobalModule.SystemTypeKeys.XCT_HeatPump,
                        GlobalModule.SystemTypeKeys.SMMS_u_SystemCategory, GlobalModule.SystemTypeKeys.SMMS_u_Classic_SystemCategory, GlobalModule.SystemTypeKeys.SHRM_u
                            Dim targetFiud = Me.GetSelectType()
                            ' With no type selected, the decision falls back to the unit's own
                            ' IsAllFreshAir_Utype flag.
                            If targetFiud Is Nothing Then
                                If Me._indoorUnit.IsAllFreshAir_Utype Then
                                    FAflg = True
                                End If
                            Else
                                '上記のシステムタイプであれば外気処理空調機以外を処理させない
                                If targetFiud.TypeEnum = IndoorunitTypes.FreshAirUnit Then
                                    FAflg = True
                                End If

                                ' This check is independent of the type check above, so either one
                                ' alone is enough to set FAflg.
                                Dim selectFiuModel As FixedIndoorUnit = Me.GetSelectModel()
                                If selectFiuModel IsNot Nothing AndAlso
                                    GetBuildRegionKey() = FirstRegionKeys.Japanese AndAlso
                                    selectFiuModel.SpecialActionKey = AirConditionerKinds.Hub Then
                                    FAflg = True
                                End If
                            End If

                        ' Other system categories keep FAflg as set by the fresh-air division
                        ' check.
                        Case Else
                    End Select


                End If
            End If

            '20180124 負荷計算周り一部修正 START
            If Me._indoorUnit.Room IsNot Nothing Then

                ' 必要能力の設定
                Me._requiredCoolingNumericUpDown.Value = BtoDCapa(Me._indoorUnit.Room.LoadCooling)
                ' Room loads are stored in base units and converted for display. Each conversion
                ' is rounded to two places.
                Me._requiredSebsibleNumericUpDown.Value = BtoDCapa(Me._indoorUnit.Room.LoadSensible)
                Me._requiredHeatingNumericUpDown.Value = BtoDCapa(Me._indoorUnit.Room.LoadHeating)

                ' With a room, the required-capacity fields are editable only for a fresh-air
                ' unit. For a normal unit they stay locked to the room's loads.
                If FAflg Then
                    Me._requiredCoolingNumericUpDown.Enabled = True
                    Me._requiredSebsibleNumericUpDown.Enabled = True
                    Me._requiredHeatingNumericUpDown.Enabled = True
                Else
                    ' 2013/08/06 ADD START
                    Me._requiredCoolingNumericUpDown.Enabled = False
                    Me._requiredSebsibleNumericUpDown.Enabled = False
                    Me._requiredHeatingNumericUpDown.Enabled = False
                    ' 2013/08/06 ADD END
                End If

                ' 設計条件の設定
                If FAflg = True Then
                    ' 外調機：Room⇒AFAC
                    If GetBuildRegionKey() = FirstRegionKeys.ASEAN OrElse GetBuildRegionKey() = FirstRegionKeys.China Then
                        ' Only ASEAN and China regions use the room's AFA values for a fresh-air
                        ' unit. RH is copied without unit conversion because it is a relative
                        ' value.
                        Me._dbCoolingUpDown.Value = BtoDTemp(Me._indoorUnit.Room.AFACDB)
                        Me._wbCoolingUpDown.Value = BtoDTemp(Me._indoorUnit.Room.AFACWB)
                        Me._rhCoolingUpDown.Value = Me._indoorUnit.Room.AFARH
                        Me._dbHeatingUpDown.Value = BtoDTemp(Me._indoorUnit.Room.AFAHDB)
                    Else
                        ' Outside those regions a fresh-air unit takes the same room values as a
                        ' normal unit.
                        Me._dbCoolingUpDown.Value = BtoDTemp(Me._indoorUnit.Room.CoolDB)
                        Me._rhCoolingUpDown.Value = Me._indoorUnit.Room.CoolRH
                        Me._wbCoolingUpDown.Value = BtoDTemp(Me._indoorUnit.Room.CoolWB)
                        Me._dbHeatingUpDown.Value = BtoDTemp(Me._indoorUnit.Room.HeatDB)
                    End If
                Else
                    ' 通常：Room⇒Room
                    Me._dbCoolingUpDown.Value = BtoDTemp(Me._indoorUnit.Room.CoolDB)
                    Me._rhCoolingUpDown.Value = Me._indoorUnit.Room.CoolRH
                    Me._wbCoolingUpDown.Value = BtoDTemp(Me._indoorUnit.Room.CoolWB)
                    Me._dbHeatingUpDown.Value = BtoDTemp(Me._indoorUnit.Room.HeatDB)
                End If
                ' The error colouring is cleared because these values now come from the room. The
                ' design condition fields are then always locked while a room is selected.
                Me.SuspendLayout()
                ClearNumError(Me._dbCoolingUpDown)
                ClearNumError(Me._wbCoolingUpDown)
                ClearNumError(Me._rhCoolingUpDown)
                ClearNumError(Me._dbHeatingUpDown)
                Me._dbCoolingUpDown.Enabled = False
                Me._wbCoolingUpDown.Enabled = False
                Me._rhCoolingUpDown.Enabled = False
                Me._dbHeatingUpDown.Enabled = False
                Me.ResumeLayout()
                ' With automatic elevation the unit follows its room's floor elevation, and a room
                ' with no floor gives 0.
                If Me._indoorUnit.IsAutomaticElevation Then
                    If Me._indoorUnit.Room.Floor IsNot Nothing Then
                        Me._elevationNumericUpDown.Value = BtoDLength(Me._indoorUnit.Room.Floor.Elevation)
                    Else
                        Me._elevationNumericUpDown.Value = 0
                    End If
                End If
                ' Clearing _noRoom means that a later switch back to no room is fully processed
                ' instead of returning early.
                Me._noRoom = False
                Me._indoorUnit.Room.RefreshR32Info(Me._activeSystem, False, Nothing)
            Else
                ' Without a room, the loads are reset to 0 and the fields are unlocked so the user
                ' can type the required capacities directly.
                Me._requiredCoolingNumericUpDown.Value = 0
                Me._requiredSebsibleNumericUpDown.Value = 0
                Me._requiredHeatingNumericUpDown.Value = 0
                ' 2013/08/06 ADD START
                ' 必要能力をUnelectableにする
                Me._requiredCoolingNumericUpDown.Enabled = True
                Me._requiredSebsibleNumericUpDown.Enabled = True
                Me._requiredHeatingNumericUpDown.Enabled = True
                ' 2013/08/06 ADD END

                ' 設計条件の設定
                If FAflg = True Then
                    ' 外調機：System⇒Fresh air condition
                    Me._dbCoolingUpDown.Value = BtoDTemp(Me._calcTubingSystem.FreshAirCondition.DB.Cooling)
                    ' A fresh-air unit without a room takes the system's fresh-air condition. A
                    ' normal unit takes the system's inner design condition.
                    Me._wbCoolingUpDown.Value = BtoDTemp(Me._calcTubingSystem.FreshAirCondition.WB.Cooling)
                    Me._rhCoolingUpDown.Value = Me._calcTubingSystem.FreshAirCondition.RH.Cooling
                    Me._dbHeatingUpDown.Value = BtoDTemp(Me._calcTubingSystem.FreshAirCondition.DB.Heating)
                    ' The fresh-air condition values are always locked here.
                    Me._dbCoolingUpDown.Enabled = False
                    Me._wbCoolingUpDown.Enabled = False
                    Me._rhCoolingUpDown.Enabled = False
                    Me._dbHeatingUpDown.Enabled = False
                Else
                    ' 通常：System⇒System
                    Me._dbCoolingUpDown.Value = BtoDTemp(Me._calcTubingSystem.InnerDesignCondition.DB.Cooling)
                    Me._wbCoolingUpDown.Value = BtoDTemp(Me._calcTubingSystem.InnerDesignCondition.WB.Cooling)
                    Me._rhCoolingUpDown.Value = Me._calcTubingSystem.InnerDesignCondition.RH.Cooling
                    Me._dbHeatingUpDown.Value = BtoDTemp(Me._calcTubingSystem.InnerDesignCondition.DB.Heating)
                    '2015/09/18 TMS(520)対応 再修正  ADD START --------------------------------------------------
                    If (Me._utype.LC OrElse Me._utype.RAC OrElse Me._utype.IMS OrElse Me._templessDDC) Then
                        'LC＆RAC＆IMSの場合は非活性を設定
                        'MelやSRKなどの機種の場合、開始可能とする
                        Me._dbCoolingUpDown.Enabled = False
                        ' For LC, RAC, IMS or _templessDDC units the system conditions are locked.
                        ' Every other unit type may edit them.
                        Me._wbCoolingUpDown.Enabled = False
                        Me._rhCoolingUpDown.Enabled = False
                        Me._dbHeatingUpDown.Enabled = False
                    Else
                        Me._dbCoolingUpDown.Enabled = True
                        Me._wbCoolingUpDown.Enabled = True
                        Me._rhCoolingUpDown.Enabled = True
                        Me._dbHeatingUpDown.Enabled = True
                    End If
                End If
                If Me._indoorUnit.IsAutomaticElevation Then
                    ' Elevation comes from the active floor only when floors exist and the floor
                    ' structure is Building. Otherwise it is 0.
                    If Me._activeSystem.Floors.Any AndAlso Me._activeSystem.FloorStructure = FloorStructureKey.Building Then
                        Me._elevationNumericUpDown.Value = BtoDLength(Me._activeSystem.ActiveFloor.Elevation)
                    Else
                        Me._elevationNumericUpDown.Value = 0
                    End If
                End If
                ' Marks the no-room state that the early return near the top of this method
                ' checks.
                Me._noRoom = True
            End If
            '20180124 負荷計算周り一部修正 END

            Me.initializeUnitLabels(Me, False)
            ' The original flag is restored before deciding on recalculation. If the handler fired
            ' while data was loading, for example while the form was being filled, CallCalc is
            ' skipped.
            Me._dataLoading = oldDataLoading
            If (Me._dataLoading = False) Then
                Me.CallCalc()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Error表示を削除
    ''' </summary>
    ''' <param name="num"></param>
    ''' <remarks></remarks>
    Private Sub ClearNumError(ByVal num As NumericUpDown)
        ' Acts only when the control is in the red error state. It restores the normal colours and
        ' removes the marker control named after the numeric control plus "Pic", e.g.
        ' "_dbCoolingUpDownPic".
        If (num.BackColor = Color.Red) Then
            num.BackColor = SystemColors.Window
            num.ForeColor = SystemColors.WindowText
            Dim tName As String = num.Name & "Pic"
            If (num.Parent.Controls.Find(tName, True).Length > 0) Then
                num.Parent.Controls.RemoveByKey(tName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' For change room list selected room.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _locatRoomsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _locatRoomsButton.Click
        ' Opens the file property dialog in Room mode and passes the active system only when there
        ' is one.
        Dim frm As FileProperty = Nothing
        If (Me._activeSystem IsNot Nothing) Then
            ' Tab index 4 is the room data page, and it is chosen before the dialog is shown.
            frm = New FileProperty(Me._root, PropertyMode.Room, CurrentDocument, Me._activeSystem, Nothing)
        Else
            frm = New FileProperty(Me._root, PropertyMode.Room, CurrentDocument, Nothing, Nothing)
        End If
        '表示する画面を設定（Room Data画面）
        frm._propertyTab.SelectedIndex = 4
        'Room Listダイアログを表示
        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            'Room Dataのリストを更新
            Me.RefreshRoomCombo()
            ' After OK, the room list is rebuilt and the unit's room is selected again if it still
            ' exists; otherwise the selection falls back to Item_None. The selection change can
            ' fire the room handler above, which reloads the loads and conditions.
            If Me._indoorUnit.Room IsNot Nothing _
                AndAlso Me._roomComboBox.Items.Contains(Me._indoorUnit.Room) Then
                Me._roomComboBox.SelectedItem = Me._indoorUnit.Room
            Else
                Me._roomComboBox.SelectedItem = Item_None
            End If
        End If
        ' The dialog is disposed whether it was confirmed or cancelled.
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' 可変型空調機選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _iuTypeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _typeComboBox.SelectedIndexChanged
        ' In Japanese custom mode, type selection is handled entirely by TypeSelect_JpCustom and
        ' none of the logic below runs.
        If Me._jpCustom Then
            Me.TypeSelect_JpCustom(sender, e)
            Return
        End If
        Dim iuType As IndoorunitTypes = IndoorunitTypes.none
        ' The image and control-type radio buttons change only when a type is selected. With no
        ' selection, iuType stays none and the model list is still refreshed below.
        If (Me._typeComboBox.SelectedItem IsNot Nothing) Then
            '制御タイプ選択
            Dim fiud As FixedIndoorUnitDivision = Me.GetSelectType()
            Me._indoorUnitImagePictureBox.BackgroundImage = Me.CurrentDocument.ImageManager.GetImage(fiud.ImageName)
            '20151127 IndoorUnitProperty改修 ADD START
            '空調機種類に依って、「室内機コントロールタイプ」の選択を行う
            If fiud.TypeEnum = IndoorunitTypes.RemoteControllerSensor Then
                '制御タイプがIndoor unit remote controller sensorの場合、選択行う
                Me._ctlHeaderRadioButton.Visible = False
                ' A remote controller sensor type cannot be a header or follower, so those options
                ' are hidden and Individual is forced. For IMS units of other types, the current
                ' visibility is left unchanged.
                Me._ctlFollowerRadioButton.Visible = False
                Me._ctlIndividualRadioButton.Checked = True
            ElseIf Not Me._utype.IMS Then
                '制御タイプIndoor unit remote controller sensor以外
                Me._ctlHeaderRadioButton.Visible = True
                Me._ctlFollowerRadioButton.Visible = True
            End If
            '20151127 IndoorUnitProperty改修 ADD END
            '選択可能型式のアップデート
            iuType = fiud.TypeEnum

        End If

        ' The model list is rebuilt on every type change, and this can fire the model combo
        ' handler.
        Me.RefreshModelCombo()
        Me._dxDetailButton.Visible = False
        ' The detail button appears only outside simple mode, with an active system, and for
        ' cassette or duct-concealed types.
        If (RootConstants.IsSimpleMode = False) AndAlso (Me._activeSystem IsNot Nothing) AndAlso
           ((iuType = IndoorunitTypes.AC_Indoor_Cassette) OrElse (iuType = IndoorunitTypes.AC_Indoor_DuctConcealed)) Then
            Me._dxDetailButton.Visible = True
            Me._dxDetailButton.BringToFront()
        End If
        ' 起動条件
        If (Me._dataLoading = False) Then
            ' Temperature setup and recalculation run only for user changes, inside a layout
            ' suspension so the controls update in one pass.
            Me.SuspendLayout()
            Me.SetTemperature(True)
            Me.CallCalc()
            Me.ResumeLayout()
        End If
        ' FlexAirControl runs even while loading and even when no type is selected.
        Me.FlexAirControl()

    End Sub

    ''' <summary>
    ''' IndoorunitModel選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _iuModelComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _modelComboBox.SelectedIndexChanged
        ' In Japanese custom mode, model selection is handled entirely by ModelSelect_JpCustom.
        If Me._jpCustom Then
            Me.ModelSelect_JpCustom(sender, e)
            Return
        End If
        ' The current fan speed and item count are captured before RefreshFanCombo replaces the
        ' list, so the previous speed can be restored and a change in list size can be detected.
        Dim backFanSpeed As FanSpeeds = Me.GetSelectFanSpeed()
        Dim fanSpeedCount As Integer = Me._fanSpeedComboBox.Items.Count
        Dim ctlCheck As Boolean, followerCheck As Boolean

        Me.RefreshFanCombo()
        If (Me._fanSpeedComboBox.Items.Contains(backFanSpeed)) Then
            ' Priority is the previous speed if it is still offered, then the document's default
            ' fan speed if offered, then High. An empty list leaves the selection untouched.
            Me._fanSpeedComboBox.SelectedItem = backFanSpeed
        ElseIf (0 < Me._fanSpeedComboBox.Items.Count) Then
            If Me._fanSpeedComboBox.Items.Contains(CurrentDocument.Properties.DefaultFanSpeed) Then
                Me._fanSpeedComboBox.SelectedItem = CurrentDocument.Properties.DefaultFanSpeed
            Else
                Me._fanSpeedComboBox.SelectedItem = FanSpeeds.High
            End If
        End If

        If Me._dataLoading = False Then
            ' When the number of offered speeds changes, e.g. from 3 to 4, the fan speed settings
            ' are reset to their defaults. This happens only for user changes.
            If Not fanSpeedCount = Me._fanSpeedComboBox.Items.Count Then
                If Not Me._fanSpeed Is Nothing Then
                    Me._fanSpeed.GetDefaultValues()
                End If
            End If
        End If

        ctlCheck = False
        followerCheck = False
        ''2015/04/14 Refresh2ndRemoteCombo追加--------START-------
        Select Case True
            ' Select Case True takes the first matching case: individual or header control
            ' refreshes the first remote. A follower refreshes the second remote only when group
            ' second remotes are not in use.
            Case Me._ctlIndividualRadioButton.Checked Or Me._ctlHeaderRadioButton.Checked
                ctlCheck = True
            Case Me._ctlFollowerRadioButton.Checked AndAlso Not Me._useGroupRm2nd
                followerCheck = True
        End Select

        If Me._initialized = False Then
            ' Before the form is initialized, the first remote list is always refreshed regardless
            ' of the radio buttons.
            ctlCheck = True
        End If

        '1st remocon Refresh
        If ctlCheck Then
            ' The header text is remembered before the list is rebuilt, so an existing choice can
            ' survive a model change.
            Dim backstr As String = Me._rmHeaderC1Combo.Text
            Me.Refresh1stRemoteCombo()

            If backstr = String.Empty Then
                ' An empty previous choice is resolved by the model's included remote if there is
                ' one; otherwise the first entry is selected.
                If Not checkIncludedRemocon(backstr) Then
                    Me._rmHeaderC1Combo.SelectedIndex = 0
                End If
            Else
                ' When the included remote is applied, the follower list is also refreshed.
                ' Otherwise the previous choice is kept if the new list still offers it.
                If checkIncludedRemocon(backstr) Then
                    followerCheck = True
                ElseIf Me._1stRmList.ContainsKey(backstr) Then
                    Me._rmHeaderC1Combo.Text = backstr
                Else
                    '「既定のリモコンタイプを表示させるか」
                    'Yes：IndoorUnit作成直後 and 
                    '   初期設定されたモデルにて、アプリケーションオプションの「標準リモコン」が存在
                    '   対象リモコンがリモコンリスト内に存在
                    If Me._isDesign Then
                        ' The application's default remote is tried only once, on the first model
                        ' selection in design mode. isDefaultRemoteFirst is cleared even when no
                        ' default is configured, so later changes fall back to the first entry.
                        If Me.isDefaultRemoteFirst Then
                            Dim defaultRM As FixedRemoteController
                            defaultRM = Me.CurrentDocument.AppConfig.DefaultRemoteController

                            '標準モデルを選択状態に設定
                            If defaultRM IsNot Nothing Then
                                If Me._1stRmList.ContainsValue(defaultRM) Then
                                    Me._rmHeaderC1Combo.Text = defaultRM.ModelNumber
                                Else
                                    Me._rmHeaderC1Combo.SelectedIndex = 0
                                End If
                            End If
                            Me.isDefaultRemoteFirst = False
                        Else
                            Me._rmHeaderC1Combo.SelectedIndex = 0
                        End If
                    Else
                        Me._rmHeaderC1Combo.SelectedIndex = 0
                    End If
                End If
                ' Records that the header remote changed while group second remotes are used, so
                ' later code can react to the new header.
                If Me._useGroupRm2nd AndAlso Me._rmHeaderC1Combo.Text <> backstr Then
                    Me._changeHeadRm2nd = True
                End If
            End If

            If followerCheck Then
                '2nd remocon Refresh
                backstr = Me._rmFollwerC1Combo.Text
                ' The follower choice is kept if the rebuilt second remote list still contains it;
                ' otherwise the first entry is selected.
                Me.Refresh2ndRemoteCombo()
                If Me._2ndRmList.ContainsKey(backstr) Then
                    Me._rmFollwerC1Combo.Text = backstr
                Else
                    Me._rmFollwerC1Combo.SelectedIndex = 0
                End If
            End If
        End If


        ' This is the follower-only path, taken when the header list was not refreshed above.
        If ctlCheck = False Then
            If followerCheck Then
                Dim backstr As String = Me._rmFollwerC1Combo.Text
                Me.Refresh2ndRemoteCombo()
                If Me._2ndRmList.ContainsKey(backstr) Then
                    Me._rmFollwerC1Combo.Text = backstr
                Else
                    Me._rmFollwerC1Combo.SelectedIndex = 0
                End If
            End If
        End If
        ''2015/04/14 Refresh2ndRemoteCombo追加--------END-------

        ' Check selected model.
        Dim selectModel As FixedIndoorUnit = Me.GetSelectModel()
        ' Everything below needs a selected model. With no model, only GroupIndividualCheck runs.
        If (selectModel IsNot Nothing) Then
            ' Set Indoor unit image.
            Me._indoorUnitImagePictureBox.BackgroundImage = Me.CurrentDocument.ImageManager.GetImage(selectModel.ImageName)
            Dim pmvVisible As Boolean = False
            If Me._calcTubingSystem IsNot Nothing _
                AndAlso Me._calcTubingSystem.SystemDivision IsNot Nothing Then
                ' The PMV group is offered only when the model can connect PMV to the current
                ' system division.
                pmvVisible = selectModel.ConnectablePMV(Me._calcTubingSystem.SystemDivision)
            End If
            If pmvVisible = True Then
                Me._pmvKitGroupBox.Visible = True
                Me._pmvKitGroupBox.Enabled = True

                ' A mandatory PMV model forces the box checked and locks it. Leaving a mandatory
                ' model for an optional one, tracked by _mandatoryPMVBack, unchecks it and zeroes
                ' the PMV values. Otherwise the user's choice is kept.
                If selectModel.MandatoryPMV Then
                    Me._pmvKitConnectCheckBox.Enabled = False
                    Me._pmvKitConnectCheckBox.Checked = True
                Else
                    If (Me._mandatoryPMVBack) Then
                        Me._pmvKitConnectCheckBox.Enabled = True
                        Me._pmvKitConnectCheckBox.Checked = False

                        ' clear PMV information
                        Me._pmvKitPipeNumericUpDown.Value = 0
                        Me._pmvKitElevationNumericUpDown.Value = 0
                    Else
                        Me._pmvKitConnectCheckBox.Enabled = True
                    End If
                End If
                Me.SetDxCorrectVisible()
            Else
                ' When PMV is not connectable the group is disabled but not hidden, and the
                ' checkbox and values are reset.
                Me._pmvKitGroupBox.Enabled = False
                Me._pmvKitConnectCheckBox.Checked = False

                ' clear PMV information
                Me._pmvKitPipeNumericUpDown.Value = 0
                Me._pmvKitElevationNumericUpDown.Value = 0

                Me.SetDxCorrectVisible()
            End If

            Me.SetPMVElevationLabel()

            ' Rated labels are filled according to the unit family. Heating shows 0 for
            ' cooling-only units. VRF and FlexAIR pass the system's UseHeatMax to HeatCapacity,
            ' while LargePAC always passes False.
            Select Case True
                Case Me._utype.VRF, Me._utype.FlexAIR
                    Me._capacityCodeLabel.Text = selectModel.CapacityCode
                    Me._ratedCoolingLabel.Text = BtoDCapa(selectModel.CoolCapacity).ToString(Me._strFormat)
                    Me._ratedSensibleLabel.Text = BtoDCapa(selectModel.SenesibleCapacity).ToString(Me._strFormat)
                    If Me._isCoolingOnly Then
                        Me._ratedHeatingLabel.Text = (0).ToString(Me._strFormat)
                    Else
                        Dim withoutDX As Boolean
                        withoutDX = If(Not Me._calcTubingSystem Is Nothing, Me._calcTubingSystem.UseHeatMax, False)
                        Me._ratedHeatingLabel.Text = Me.BtoDCapa(selectModel.HeatCapacity(withoutDX)).ToString(Me._strFormat)
                    End If
                Case Me._utype.LC, Me._utype.RAC
                    If Me._utype.LC Then
                        Me._capacityCodeLabel.Text = selectModel.CapacityinHP
                    End If
                    Dim lcDt As FixedDatas.LCDetailData = Nothing
                    ' LC and RAC ratings come from LC detail data looked up by model key. If the
                    ' lookup fails, the labels keep their previous text.
                    If Me._activeSystem.GetLCDetailData(lcDt, -1, selectModel.Key) Then
                        Me._ratedCoolingLabel.Text = BtoDCapa(lcDt.CoolRated).ToString(Me._strFormat)
                        Me._ratedSensibleLabel.Text = BtoDCapa(lcDt.SensibleRated).ToString(Me._strFormat)
                        Me._ratedHeatingLabel.Text = Me.BtoDCapa(lcDt.HeatRated).ToString(Me._strFormat)
                    End If
                Case Me._utype.IMS
                    ' IMS ratings are looked up by this unit's key in the combination. The
                    ' sensible label is not updated for IMS.
                    Dim ims = Me._activeSystem.IMSCombination
                    If ims IsNot Nothing Then
                        Me._ratedCoolingLabel.Text = BtoDCapa(ims.IuRatedCools(Me._thisUnitKey)).ToString(Me._strFormat)
                        Me._ratedHeatingLabel.Text = Me.BtoDCapa(ims.IuRatedHeats(Me._thisUnitKey)).ToString(Me._strFormat)
                    End If
                    ' Added from here 2014/06/05
                Case Me._utype.LargePAC
                    Me._capacityCodeLabel.Text = selectModel.CapacityCode
                    Me._ratedCoolingLabel.Text = BtoDCapa(selectModel.CoolCapacity).ToString(Me._strFormat)
                    Me._ratedSensibleLabel.Text = BtoDCapa(selectModel.SenesibleCapacity).ToString(Me._strFormat)
                    If Me._isCoolingOnly Then
                        Me._ratedHeatingLabel.Text = (0).ToString(Me._strFormat)
                    Else
                        Dim withoutDX As Boolean = False
                        Me._ratedHeatingLabel.Text = Me.BtoDCapa(selectModel.HeatCapacity(withoutDX)).ToString(Me._strFormat)
                    End If
                    ' Added until here 2014/06/05
                Case Else
            End Select

            ' DX-coil
            Dim indoor3PipeFlag As Boolean = selectModel.Division.TypeEnum = IndoorunitTypes.AC_Indoor_ModuleSP
            ' These comparisons read the previous master, so they must run before the master is
            ' replaced below. Selecting the same model key again makes canAsignStdValue False,
            ' which keeps the panel and design conditions.
            Dim canAsignStdValue As Boolean = True
            If (Me._indoorUnit.Master(False) IsNot Nothing) Then
                canAsignStdValue = Not (Me._indoorUnit.Master(False).Key = selectModel.Key)
                If (Not indoor3PipeFlag) Then
                    indoor3PipeFlag = (Me._indoorUnit.Master(False).Division.TypeEnum = IndoorunitTypes.AC_Indoor_ModuleSP)
                End If
            End If

            ' Hi-Ambient モデル判定
            Dim hiAmbientChange As Boolean = False
            ' A Hi-Ambient system forces the design conditions to be recomputed when the new
            ' model's IsDxKit differs from the old one's.
            If Not Me._activeSystem Is Nothing _
                AndAlso Me._activeSystem.SelectHiAmbient _
                AndAlso Not Me._indoorUnit.Master(False) Is Nothing _
                AndAlso Not Me._indoorUnit.Master(False).IsDxKit = selectModel.IsDxKit Then
                hiAmbientChange = True
            End If

            ' Set Indoor selectModel.
            Me._indoorUnit.Master(False) = selectModel
            '20150618 ダクト計算対象判定変更（Koolnet計算対象判定を設ける場合の対応）
            Me._isDuctCalc = selectModel.DuctCalc()
            'ダクト計算ボタン制御
            Me.DuctControll()

            ' In a new-age document, the model change removes all of the unit's remote
            ' controllers, its schedule timer and its wireless sender if any existing remote is
            ' not of the new age.
            Me.chkNewAgeRemocons(selectModel)

            ' Change of the Model by the change in the model category requires initialization of ceiling panel
            If canAsignStdValue Then
                ' The ceiling panel is reset to the model default only on a real model change.
                ' TryCast gives Nothing if the default is not a FixedIndoorUnit_Option.
                Me._indoorUnit.CeilingPanel = TryCast(selectModel.DefaultPanel, FixedIndoorUnit_Option)
            End If

            ' The design condition handler is called directly for the cooling DB and WB fields
            ' with redraw suspended. The Hi-Ambient case takes precedence; otherwise this runs
            ' only on a model change involving a ModuleSP type.
            If hiAmbientChange Then
                ' コントロール外観デザインの一時中断
                SuspendRedraw(Me._designCondiGroupBox)
                ' 設計条件更新処理を強制呼び出し
                _designConditionsNumericUpDown_ValueChanged(Me._dbCoolingUpDown, Nothing)
                _designConditionsNumericUpDown_ValueChanged(Me._wbCoolingUpDown, Nothing)
                ' コントロール外観デザインの再開
                ResumeRedraw(Me._designCondiGroupBox)
            ElseIf canAsignStdValue Then
                ' Initialize DX temperature only if indoor trype was changed to from the type, whose categories are different.
                If indoor3PipeFlag Then
                    ' コントロール外観デザインの一時中断
                    SuspendRedraw(Me._designCondiGroupBox)
                    ' 設計条件更新処理を強制呼び出し
                    _designConditionsNumericUpDown_ValueChanged(Me._dbCoolingUpDown, Nothing)
                    _designConditionsNumericUpDown_ValueChanged(Me._wbCoolingUpDown, Nothing)
                    ' コントロール外観デザインの再開
                    ResumeRedraw(Me._designCondiGroupBox)
                End If
            End If

            ' The division is taken from the type combo and not from the model.
            Me._indoorUnit.MasterDivision = Me.GetSelectType()

            ' Inner tubes are rebuilt only when an active system with a division exists.
            If Not Me._activeSystem Is Nothing AndAlso Not Me._activeSystem.SystemDivision Is Nothing Then
                ' DX Retubeing for Fll3(Cool) and 3Pipe(DxReheat=3pipe mode)
                Me._indoorUnit.SetDxInnerTubes(Me.isDx3pipeForDummy(), Me._activeSystem.SystemDivision.PipingTableKey)
                ' FlexAir Retubeing for 2pipe flexair and 3Pipe flexair
                Me._indoorUnit.SetFlexAirInnerTubes(Me.CurrentDocument)
            End If

            Me.RefreshAccGrid()

            If Me._dataLoading = False Then
                Me.CallCalc()
            End If
            ' Remembers whether this model requires PMV, so the next model change can detect a
            ' switch from mandatory to optional.
            Me._mandatoryPMVBack = selectModel.MandatoryPMV


        End If
        ' Runs whether or not a model is selected.
        Me.GroupIndividualCheck()
    End Sub
    '-----------------------------------------
    'Improve pfc drawing performance
    Public Shared Sub SuspendRedraw(ByVal control As Control)
        ' Does nothing before the handle exists. Otherwise WM_SETREDRAW with wParam 0 goes
        ' straight to the default window procedure, which stops painting until ResumeRedraw is
        ' called.
        If Not control.IsHandleCreated Then
            Return
        End If
        Dim msgSuspendUpdate As Message = Message.Create(control.Handle, WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)
        Dim window As NativeWindow = NativeWindow.FromHandle(control.Handle)
        window.DefWndProc(msgSuspendUpdate)
    End Sub
    Public Shared Sub ResumeRedraw(ByVal control As Control)
        If Not control.IsHandleCreated Then
            Return
        End If
        ' wParam 1 turns painting back on. Invalidate and Refresh then repaint at once, because
        ' changes made while painting was off were never drawn.
        Dim wpar As New IntPtr(1)
        Dim msgResumeUpdate As Message = Message.Create(control.Handle, WM_SETREDRAW, wpar, IntPtr.Zero)
        Dim window As NativeWindow = NativeWindow.FromHandle(control.Handle)
        window.DefWndProc(msgResumeUpdate)
        control.Invalidate()
        control.Refresh()
    End Sub
    '----------------------------------------
    Private Function isDx3pipeForDummy() As Boolean
        ' True only for an AUTO DX unit with no inputs of its own whose temporary tube has exactly
        ' one input, that input being a FlowSelector whose master series is one of the three
        ' listed keys.
        Dim ret As Boolean = False

        If Me._indoorUnit.DxType = DxTypeKeys.AUTO AndAlso Me._indoorUnit.InItems.Count = 0 AndAlso
            Not Me._tempTube Is Nothing AndAlso Me._tempTube.InItems.Count = 1 Then
            Dim tmpFlowSelector = TryCast(Me._tempTube.InItems(0), FlowSelector)

            If Not tmpFlowSelector Is Nothing AndAlso Not tmpFlowSelector.Master Is Nothing Then
                ret = tmpFlowSelector.Master.SeriesKey = SeriesKeys.SC_M2O_2pipe OrElse _
                    tmpFlowSelector.Master.SeriesKey = SeriesKeys.FXMQ_On_Off_Constant_Volume OrElse _
                    tmpFlowSelector.Master.SeriesKey = SeriesKeys.SRR_35
            End If
        End If

        Return ret
    End Function

    Private Sub chkNewAgeRemocons(selectModel As FixedIndoorUnit)
        ' Applies only to new-age documents with existing remotes. A single remote of another age
        ' clears them all, together with the schedule timer and wireless sender.
        If Not Me.CurrentDocument Is Nothing AndAlso Me.CurrentDocument.AgeNumber = AgeNumber.TypeNew AndAlso Me._indoorUnit.RemoteControllers.Any Then
            If Me._indoorUnit.RemoteControllers.Where(Function(rm) rm.AgeNumber <> AgeNumber.TypeNew).Any Then

                Me._indoorUnit.RemoteControllers.Clear()
                Me._indoorUnit.ScheduleTimer = Nothing
                Me._indoorUnit.WirelessSender = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False when no type or model is selected. As a side effect, it sets the header text
    ''' and enables or disables the header combo.
    ''' </summary>
    Private Function checkIncludedRemocon(ByVal rmBack As String) As Boolean
        Dim ret As Boolean = False
        Dim fiud As FixedIndoorUnitDivision = Me.GetSelectType()
        Dim selectModel As FixedIndoorUnit = Me.GetSelectModel()
        If fiud Is Nothing OrElse selectModel Is Nothing Then
            Return ret
        End If


        '2nd選択可否判定
        Dim flwUckCtrlFlg As Boolean = False
        ' Only fresh-air, every-type and VRF indoor unit types use a model's included remote
        ' controller as a fixed header choice.
        Select Case fiud.TypeEnum
            Case IndoorunitTypes.FreshAirUnit, IndoorunitTypes.everyTypeUnits, GlobalModule.IndoorunitTypes.VRFIndoorUnit
                'Header、Follower否
                flwUckCtrlFlg = True
        End Select

        If Not selectModel.IncludeRemoteController Is Nothing _
           AndAlso flwUckCtrlFlg Then

            ' The included remote is applied only if the first remote list offers it. It is then
            ' locked, because Not flwUckCtrlFlg is False on this path. If the list does not offer
            ' it, nothing changes and False is returned.
            If Me._1stRmList.ContainsKey(selectModel.IncludeRemoteController.ModelNumber) Then
                Me._rmHeaderC1Combo.Text = selectModel.IncludeRemoteController.ModelNumber
                Me.SetC1ComboEnabled(Me._rmHeaderC1Combo, Not flwUckCtrlFlg)
                ret = True
            End If
        Else
            ' Without an included remote, or for other types, the header combo is unlocked.
            Me.SetC1ComboEnabled(Me._rmHeaderC1Combo, True)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Previews the rotation on the drawing while the user edits. It runs only when not loading and
    ''' when the page and this unit exist in the calculation system.
    ''' </summary>
    Private Sub _rotationUpDown_TextChanged(sender As Object, e As System.EventArgs) Handles _rotationUpDown.TextChanged
        If Not Me._dataLoading _
            AndAlso Not Me._calcTubingSystem Is Nothing _
            AndAlso Not Me._calcTubingSystem.SdoPage Is Nothing AndAlso Me._calcTubingSystem.IndoorUnits.Contains(Me._thisUnitKey) Then
            Dim calcIU As IndoorUnit = Me._calcTubingSystem.IndoorUnits(Me._thisUnitKey)
            If Not calcIU.Shape Is Nothing Then
                ' The entered value is negated for the shape, e.g. 90 in the dialog becomes an
                ' angle of -90.
                calcIU.Shape.Angle = TextTools.GetNumValue(Me._rotationUpDown, False) * -1 '2015/03/16 TMS(421)に伴う修正 -1をかけて、符号逆転
                calcIU.Shape.Refresh()
                Me._calcTubingSystem.SdoPage.Draw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the given model to the calculation-system unit that has this dialog's key, saves
    ''' only that unit, then redraws the page. It does nothing when fiu is Nothing or no unit
    ''' matches.
    ''' </summary>
    Public Sub RefreshCalcRotation(ByVal fiu As FixedIndoorUnit)
        If Not fiu Is Nothing Then
            Dim calcIU As IndoorUnit = Nothing
            Dim tmpSaveCalcIUList As New List(Of IndoorUnit)
            If Not Me._calcTubingSystem Is Nothing Then
                For Each iu In Me._calcTubingSystem.IndoorUnits
                    If iu.Key = Me._thisUnitKey Then
                        iu.Master(False) = fiu
                        calcIU = iu
                        tmpSaveCalcIUList.Add(iu)
                        Exit For
                    End If
                Next
            End If
            If Not calcIU Is Nothing Then
                ' Save the model
                Me.SaveData(tmpSaveCalcIUList, False)
                If Not Me._calcTubingSystem.SdoPage Is Nothing Then
                    Me._calcTubingSystem.SdoPage.Draw()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' 風速変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _iuFanSpeedComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _fanSpeedComboBox.SelectedValueChanged
        ' A fan speed change recalculates the unit and then the duct. Both are skipped while
        ' loading.
        If Not Me._dataLoading Then
            Me.CallCalc()
            Me.DuctCalculation(False)
        End If
    End Sub

    ''' <summary>
    ''' Set Fan speed button.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _fanSpeedButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _fanSpeedButton.Click
        ' Falls back to the unit's current master when no model is selected, and does nothing when
        ' neither exists.
        Dim selecteModel As FixedIndoorUnit = Me.GetSelectModel()
        If (selecteModel Is Nothing) Then
            selecteModel = Me._indoorUnit.Master(False)
        End If
        If (selecteModel IsNot Nothing) Then
            '風速/風量設定
            Dim setFanSpeedDialog As New FanRotationSettingDialog(Me._root, Me._fanSpeed, selecteModel.FanSpeeds)
            setFanSpeedDialog.StartPosition = FormStartPosition.CenterParent
            ' Only OK writes the dialog's values back into _fanSpeed and recalculates. The dialog
            ' is disposed either way.
            If setFanSpeedDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                ' Reflect to the setting values
                setFanSpeedDialog.ReflectionInputData(Me._fanSpeed)
                Me.CallCalc()
            End If
            setFanSpeedDialog.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' 1CH_OFF_AUTO_ON入力切替(Individual)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub individualRadio_CheckedChanged(sender As Object, e As System.EventArgs) Handles _ctlIndividualRadioButton.CheckedChanged
        ' CheckedChanged fires on both the button that loses the check and the button that gains
        ' it. Forwarding only when checked means the shared handler runs once per switch.
        If Not Me._dataLoading AndAlso Me._ctlIndividualRadioButton.Checked Then
            Me.RadioButton_CheckedChanged(sender, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' 1CH_OFF_AUTO_ON入力切替(Header)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub headerRadio_CheckedChanged(sender As Object, e As System.EventArgs) Handles _ctlHeaderRadioButton.CheckedChanged
        If Not Me._dataLoading _
            AndAlso Me._ctlHeaderRadioButton.Checked Then
            Me.RadioButton_CheckedChanged(sender, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' 1CH_OFF_AUTO_ON入力切替(Follower)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub followerRadio_CheckedChanged(sender As Object, e As System.EventArgs) Handles _ctlFollowerRadioButton.CheckedChanged
        If Not Me._dataLoading _
            Then
            ' Unchecking the follower option is recorded in _followerUnchek instead of being
            ' forwarded. This happens only outside data loading.
            If Me._ctlFollowerRadioButton.Checked Then
                Me.RadioButton_CheckedChanged(sender, Nothing)
            Else
                _followerUnchek = True
            End If
        End If

    End Sub

#End Region

End Class
