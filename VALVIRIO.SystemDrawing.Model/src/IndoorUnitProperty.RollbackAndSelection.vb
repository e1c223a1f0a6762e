' Restores edited indoor units from a saved copy of the tubing system, checks the entered required
' capacities against corrected or rated values, reads the dialog's current selections and shows
' debug values. RollbackData calls PrepareRevertTubingSystem first, so a unit's position in the
' active system's list can be used to find its original in _tubingSystemCopy. showErrorLabel reads
' capacity labels that must already hold numbers. It writes the shared flags _coolErr, _sensErr
' and _heatErr, and these drive the error labels and the unit image. setNumericDisplay and
' calcEquivalentLength raise the _txtChangeCancel flag while they change controls, then restore
' it.
Imports VALVIRIO.SystemDrawing.Koyuki
Imports VALVIRIO.ExtendResources
Imports Belnedex.DrawingObjects
Imports System.Drawing
Imports System.Windows.Forms
Imports Belnedex.Resources.Resources
Imports VALVIRIO.ExtendWindows
Imports Belnedex.Win.Drawing
Imports System.Linq
Imports Belnedex.Collections
Imports Belnedex.DxModel
Imports Belnedex.Win.Forms

Imports System.Collections.Generic
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid

Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase

    ''' <summary>
    ''' 変更のキャンセル
    ''' </summary>
    ''' <param name="selection"></param>
    ''' <remarks></remarks>
    Public Sub RollbackData(ByVal selection As List(Of IndoorUnit))
        '建物以外で追加で選択した屋内がOKボタン後に変更されてしまう対策
        If _activeSystem.FloorStructure = FloorStructureKey.Building Then
            Dim selectionIndex As New List(Of Integer)
            ' The loop walks a ToList copy, so removing items from selection during the loop does
            ' not break the enumeration. The caller's list itself is changed in place. This
            ' filtering only happens for building floor structures.
            For Each su In selection.ToList()
                If Not _activeSystem.IndoorUnits.Contains(su) Then
                    selection.Remove(su)
                End If
            Next su
            '全部解除されたらOK処理を抜ける
            If Not selection.Any Then
                ' If every selected unit was dropped, nothing is restored, and the LC step and the
                ' _calcActual step below are skipped too.
                Exit Sub
            End If
        End If
        'RefineResultDialog_OkButtonClickInDocSub_Triggeredのインデックスずれ対策
        Call PrepareRevertTubingSystem()
        Dim _editIndex As Integer = -1
        For index = 0 To selection.Count - 1
            Dim targetIu As IndoorUnit = selection(index)
            ' The original is found by the target's position in the active list, so the copy must
            ' have the same units in the same order. A target that is not in the active list gives
            ' IndexOf a result of -1.
            Dim oriIu As IndoorUnit = _tubingSystemCopy.IndoorUnits.ItemAt(_activeSystem.IndoorUnits.IndexOf(targetIu))
            ' After the loop, this holds the active-list position of the last unit in selection
            ' only. The LC block below excludes just that position.
            _editIndex = _activeSystem.IndoorUnits.IndexOf(targetIu)
            ' The room is restored before RefreshR32Info is called, so the refresh works on the
            ' original room and not the edited one.
            targetIu.Room = oriIu.Room
            If Not targetIu.Room Is Nothing Then
                targetIu.Room.RefreshR32Info(_activeSystem, False)
            End If
            targetIu.MasterDivision = oriIu.MasterDivision
            targetIu.Master = oriIu.Master
            targetIu.UnitName = oriIu.UnitName
            targetIu.FanSpeed = oriIu.FanSpeed
            targetIu.FanSpeedDetail = oriIu.FanSpeedDetail
            targetIu.RequiredCooling = oriIu.RequiredCooling
            targetIu.RequiredSensible = oriIu.RequiredSensible
            targetIu.RequiredHeating = oriIu.RequiredHeating
            targetIu.ExclideAutoSize = oriIu.ExclideAutoSize

            targetIu.Temperature.DB.Cooling = oriIu.Temperature.DB.Cooling
            targetIu.Temperature.WB.Cooling = oriIu.Temperature.WB.Cooling
            targetIu.Temperature.DB.Heating = oriIu.Temperature.DB.Heating
            targetIu.Temperature.RH.Cooling = oriIu.Temperature.RH.Cooling


            ' When both the unit and its original have a connecting tube, the piping values are
            ' copied tube to tube. Otherwise they are restored into the unit's ForDesign fields
            ' instead.
            Dim iuTube = targetIu.GetConnectTube
            Dim oriTube = oriIu.GetConnectTube
            If Not iuTube Is Nothing AndAlso Not oriTube Is Nothing Then
                iuTube.Length = oriTube.Length
                iuTube.EquivalentCoef = oriTube.EquivalentCoef
                iuTube.BendCountNormal = oriTube.BendCountNormal
                iuTube.BendCountLong = oriTube.BendCountLong
                iuTube.EquivalentLength = oriTube.EquivalentLength
            Else
                targetIu.ForDesignPipeLength = oriIu.ForDesignPipeLength
                targetIu.ForDesignBendCount = oriIu.ForDesignBendCount
                targetIu.ForDesignEquivalentRatio = oriIu.ForDesignEquivalentRatio
                targetIu.ForDesignLongBendCount = oriIu.ForDesignLongBendCount
                targetIu.ForDesignEquivalentLength = oriIu.ForDesignEquivalentLength
            End If
            ' In a building that has floors, an original marked with automatic elevation takes the
            ' active floor's elevation rather than its stored value, so it follows the current
            ' floor.
            If _activeSystem.Floors.Any AndAlso _activeSystem.FloorStructure = FloorStructureKey.Building AndAlso oriIu.IsAutomaticElevation Then
                targetIu.Elevation = _activeSystem.ActiveFloor.Elevation
            Else
                targetIu.Elevation = oriIu.Elevation
            End If

            targetIu.Highsensible = oriIu.Highsensible

            targetIu.RequireAirVolume = oriIu.RequireAirVolume
            targetIu.RequireStaticPressure = oriIu.RequireStaticPressure
            targetIu.DuctResult = oriIu.DuctResult
            targetIu.DxCorrect_Cool = oriIu.DxCorrect_Cool
            targetIu.DxCorrect_Heat = oriIu.DxCorrect_Heat

            'グループデータ取得
            If oriIu IsNot Nothing Then
                ' The collection is cleared and refilled, not reassigned. The target keeps its own
                ' collection object but ends up holding the same items as the original.
                targetIu.Accessories.Clear()
                For Each acckvp As FixedIndoorUnit_Option In oriIu.Accessories
                    targetIu.Accessories.Add(acckvp)
                Next
            End If
            'オリジナル機種の場合でもデータが存在しない場合は設定更新を飛ばす
            If Not oriIu Is Nothing Then
                targetIu.DxDetailTubes.Clear()
                For Each ductInfo2 In oriIu.DxDetailTubes
                    ' Entries are copied key by key. The target's dictionary is emptied first, so
                    ' duplicate keys from earlier content cannot collide.
                    targetIu.DxDetailTubes.Add(ductInfo2.Key, ductInfo2.Value)
                Next
                targetIu.RemoteControllers.Clear()
                For Each rm In oriIu.RemoteControllers
                    targetIu.RemoteControllers.Add(rm)
                Next

                targetIu.ScheduleTimer = oriIu.ScheduleTimer
                targetIu.WirelessSender = oriIu.WirelessSender
            End If
            targetIu.CeilingPanel = oriIu.CeilingPanel

            targetIu.RotateAngle = oriIu.RotateAngle
            ' The shape angle is set together with RotateAngle, so the drawn shape matches the
            ' restored rotation.
            targetIu.Shape.Angle = oriIu.RotateAngle

            targetIu.CorrectedCooling = oriIu.CorrectedCooling
            targetIu.CorrectedSensible = oriIu.CorrectedSensible
            targetIu.CorrectedHeating = oriIu.CorrectedHeating
            targetIu.SensibleMargin = oriIu.SensibleMargin
            targetIu.CoolingCapasityMargin = oriIu.CoolingCapasityMargin
        Next index
        'switch前のシステムがLC、switch後がLC以外の場合にCustomシステム時のキャパシティ編集データを戻す
        If _activeSystem.IsLC Then
            If _editIndex > -1 Then
                For i As Integer = 0 To _activeSystem.IndoorUnits.Count - 1
                    If i <> _editIndex Then
                        Dim targetIu As IndoorUnit = _tubingSystemCopy.IndoorUnits.ItemAt(i)
                        Dim nextIu As IndoorUnit = _activeSystem.IndoorUnits.ItemAt(i)
                        nextIu.Room = targetIu.Room
                        nextIu.Elevation = targetIu.Elevation

                    End If
                Next i
            End If
        End If
        ' After the units are restored, _calcTubingSystem is handed to SideOverWriteOuTubeInfo on
        ' the actual-capacity calculator, if one exists.
        If _calcActual IsNot Nothing Then
            _calcActual.SideOverWriteOuTubeInfo(_calcTubingSystem)
        End If
    End Sub

    ''' <summary>
    ''' 元に戻す前に、アクティブ系統とコピーの室内機を表示順に並べ、インデックスを揃える
    ''' </summary>
    Private Sub PrepareRevertTubingSystem()
        ' The copy may be Nothing and is then left alone. The active system is always sorted.
        _activeSystem.IndoorUnits.SortByOrder()
        If _tubingSystemCopy IsNot Nothing Then
            _tubingSystemCopy.IndoorUnits.SortByOrder()
        End If
    End Sub

    ''' <summary>
    ''' _txtChangeCancel is raised while Value, Text and the button image change. It is then
    ''' restored to its saved value rather than set to False, so a caller that already raised it
    ''' keeps it raised.
    ''' </summary>
    Private Sub setNumericDisplay(ByRef targetControl As NumericUpDown, ByVal isGrayOut As Boolean, ByVal isHideText As Boolean, ByVal autoCheck As Boolean)
        Dim _tempCancelBk As Boolean = _txtChangeCancel
        _txtChangeCancel = True
        If isGrayOut Then
            targetControl.ForeColor = Color.Gray
        Else
            targetControl.ForeColor = Color.Black
        End If
        ' The two bend-count controls stay black even when isGrayOut is True.
        If targetControl Is _bendCountLongUpDown OrElse targetControl Is _bendCountNormalUpDown Then
            targetControl.ForeColor = Color.Black
        End If
        If isHideText Then
            ' Setting Value to 0 and then clearing Text makes the box show blank while holding
            ' zero.
            targetControl.Value = 0
            targetControl.Text = String.Empty
        End If
        ' Only the equivalent-ratio control has an auto button, so autoCheck is ignored for the
        ' other controls.
        If targetControl Is _equivalentRatioUpDown Then
            If autoCheck Then
                _ratioAutoButton.BackgroundImage = My.Resources.autocheck_btn
            Else
                _ratioAutoButton.BackgroundImage = Nothing
            End If
        End If
        _txtChangeCancel = _tempCancelBk
    End Sub
#Region "相当長さ手入力"
    ''' <summary>
    ''' Builds a temporary Tube from the current texts, lets it compute EquivalentLength, and shows
    ''' the result. Both _dataLoading and _txtChangeCancel are raised while this runs.
    ''' </summary>
    Private Sub calcEquivalentLength()
        Me._dataLoading = True
        Dim _tempCancelBk As Boolean = _txtChangeCancel
        _txtChangeCancel = True
        Dim equTube = New Tube(Nothing, 1)
        ' Pipe sizes and the document are given to the tube only when _tempTube exists. Otherwise
        ' the tube computes without them.
        If Not _tempTube Is Nothing Then
            equTube.BasePipes = _tempTube.GetPipeSize
            equTube.DummyDocument = CurrentDocument
        End If
        ' A failed parse writes 0 back into the property. For example, a blank length box gives a
        ' length of 0, not the tube's previous value.
        Decimal.TryParse(_pipeLengthNumUpDown.Text, equTube.Length)
        Decimal.TryParse(_equivalentRatioUpDown.Text, equTube.EquivalentCoef)
        Integer.TryParse(_bendCountNormalUpDown.Text, equTube.BendCountNormal)
        Integer.TryParse(_bendCountLongUpDown.Text, equTube.BendCountLong)
        TextTools.SetNumValue(_equivalentLengthUpDown, equTube.EquivalentLength)
        _txtChangeCancel = _tempCancelBk
        Me._dataLoading = False
    End Sub
#End Region
#Region ""

    ''' <summary>
    ''' パネル無し機種の場合、グループ情報のパネル項目を空へ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveGroup()
        Call VALVIRIO.SystemDrawing.Model.AutoWiring.RemoveNousedGroupNames(CurrentDocument, _isDesign)
    End Sub

    ''' <summary>
    ''' Rounds to two decimals, with halves going away from zero. For example, 1.235 becomes 1.24
    ''' and -1.235 becomes -1.24. The result is a Double, which the callers store back into Decimal
    ''' variables.
    ''' </summary>
    Private Function RoundDigit(ByVal value As Decimal) As Double
        Dim result As Double
        result = Math.Round(value, 2, MidpointRounding.AwayFromZero)
        Return result
    End Function

    ''' <summary>
    ''' Sets _coolErr, _sensErr and _heatErr by comparing the entered required values with the
    ''' allowed values. It then shows the matching error labels and the unit image. Layout is
    ''' suspended while the image changes.
    ''' </summary>
    Private Sub showErrorLabel(ByVal iu As IndoorUnit)
        Dim imgId As String = "noerror"

        _pictPanel.SuspendLayout()
        '20110914 Load Sharingならば合計能力表示
        Dim LoadSharingFlg As Boolean = False
        ' Load sharing is False when the unit or its tubing system is Nothing.
        If Not iu Is Nothing AndAlso Not iu.TubingSystem Is Nothing Then LoadSharingFlg = iu.TubingSystem.LoadSharing
        Dim requireCool As Decimal = 0
        Dim requireSensible As Decimal = 0
        Dim requireHeat As Decimal = 0
        Dim maxCool As Decimal = 0
        Dim maxSensible As Decimal = 0
        Dim maxHeat As Decimal = 0

        Dim inputCool As Decimal = TextTools.GetNumValue(Me._requiredCoolingNumericUpDown, False)
        Dim inputSensilbe As Decimal = TextTools.GetNumValue(Me._requiredSebsibleNumericUpDown, False)
        Dim inputHeat As Decimal = TextTools.GetNumValue(Me._requiredHeatingNumericUpDown, False)
        ' With a calculation system, the allowed values come from the corrected labels; without
        ' one, they come from the rated labels. The maximum values are read only under load
        ' sharing and otherwise stay 0.
        If Not _calcTubingSystem Is Nothing Then
            Decimal.TryParse(_correctedCoolingLabel.Text, requireCool)
            Decimal.TryParse(_correctedSensibleLabel.Text, requireSensible)
            Decimal.TryParse(_correctedHeatingLabel.Text, requireHeat)
            '20110914 Load Sharingならば合計能力にする
            If LoadSharingFlg Then
                Decimal.TryParse(Me._coolingCapabillityLabel.Text, maxCool)
                Decimal.TryParse(Me._sensibleCapabillityLabel.Text, maxSensible)
                Decimal.TryParse(_heatingCapabillityLabel.Text, maxHeat)
            End If
        Else
            Decimal.TryParse(_ratedCoolingLabel.Text, requireCool)
            Decimal.TryParse(_ratedSensibleLabel.Text, requireSensible)
            Decimal.TryParse(_ratedHeatingLabel.Text, requireHeat)
        End If
        '同じ部屋 Start
        If Not iu Is Nothing Then
            If Not iu.Room Is Nothing Then
                For Each tempIu As IndoorUnit In iu.TubingSystem.IndoorUnits
                    If Not tempIu Is iu Then
                        If Not tempIu.Room Is Nothing Then
                            If tempIu.Room Is iu.Room Then
                                requireCool = requireCool + BtoDCapa(tempIu.CorrectedCooling)
                                requireSensible = requireSensible + BtoDCapa(tempIu.CorrectedSensible)
                                requireHeat = requireHeat + BtoDCapa(tempIu.CorrectedHeating)
                            End If
                        End If
                    End If
                Next
                requireCool = RoundDigit(requireCool)
                requireSensible = RoundDigit(requireSensible)
                requireHeat = RoundDigit(requireHeat)
            End If
        End If
        '同じ部屋 End
        If LoadSharingFlg Then
            _coolErr = False
            _sensErr = False
            _heatErr = False
            If inputCool > maxCool Then
                _coolErr = True
            ElseIf inputCool > requireCool Then ' '[20110802]
                '容量ブレーク
                Dim equipmentcapabillitySum As Decimal
                Dim currentcapabillitySum As Decimal = 0
                Dim capabillitySystemSum As Decimal = 0
                Dim target1 As Decimal = 0
                Dim target2 As Decimal = 0
                Dim targetValue As Decimal = 0

                ' The share is this unit's master cooling capacity divided by the system total,
                ' and stays 0 if the total is 0. The surplus adds, for each other unit,
                ' CorrectedCooling minus RequiredCooling, using Cool.Low when RequiredCooling is
                ' 0, and counts only positive results. For example, 5/20 gives 0.25, and surpluses
                ' of 2 and 1 give 3. That makes the allowance requireCool plus BtoDCapa(0.75).
                equipmentcapabillitySum = Me._calcTubingSystem.GetTotalInDoorUnitCapacity(TubingSystem.GetCapacityKinds.冷房kW) 'システムkW
                '機器容量のパーセント
                If equipmentcapabillitySum <> 0 Then
                    target1 = iu.Master.CoolCapacity / equipmentcapabillitySum
                End If
                '他の補正後を足す
                For Each targetIU In _calcTubingSystem.IndoorUnits
                    If targetIU IsNot iu Then
                        targetValue = targetIU.RequiredCooling
                        If targetValue = 0 Then targetValue = targetIU.FanSpeedDetail.Cool.Low
                        If targetIU.CorrectedCooling - targetValue > 0 Then currentcapabillitySum = currentcapabillitySum + targetIU.CorrectedCooling - targetValue


                    End If
                Next
                'システムkWを足す
                target2 = target1 * currentcapabillitySum
                capabillitySystemSum = requireCool + BtoDCapa(target2)
                If inputCool > RoundDigit(capabillitySystemSum) Then
                    _coolErr = True
                End If
            End If
            ' When _noCheckSens is set, the sensible check is skipped entirely in load-sharing
            ' mode.
            If _noCheckSens Then
                _sensErr = False
            Else
                If inputSensilbe > maxSensible Then
                    _sensErr = True
                ElseIf inputSensilbe > requireSensible Then
                    Dim tempDbcDouble As Decimal = DtoBTemp(TextTools.GetNumValue(_dbCoolingUpDown, True))
                    Dim tempWbcDouble As Decimal = DtoBTemp(TextTools.GetNumValue(_wbCoolingUpDown, True))
                    ' Ratio converts the cooling allowance into a sensible one. It is the master
                    ' sensible capacity times ShcFactor, divided by the master cooling capacity
                    ' times a quadratic in the converted wet-bulb value.
                    Dim fanWbcDefault As Decimal = -0.0005833333 * tempWbcDouble * tempWbcDouble + 0.0530833333 * tempWbcDouble + 0.202
                    Dim shcFactorDouble As Decimal = ConvertValue.ShcFactor(_calcTubingSystem.Document.Properties.FirstRegion, tempWbcDouble, tempDbcDouble)
                    Dim Ratio As Decimal = (iu.Master.SenesibleCapacity * shcFactorDouble) / (iu.Master.CoolCapacity * fanWbcDefault)
                    Dim tempSen As Decimal = requireCool * Ratio
                    Dim equipmentcapabillitySum As Decimal
                    Dim currentcapabillitySum As Decimal = 0
                    Dim capabillitySystemSum As Decimal = 0
                    Dim target1 As Decimal = 0
                    Dim target2 As Decimal = 0
                    Dim targetValue As Decimal = 0

                    equipmentcapabillitySum = Me._calcTubingSystem.GetTotalInDoorUnitCapacity(TubingSystem.GetCapacityKinds.冷房kW) 'システムkW
                    '機器容量のパーセント
                    If equipmentcapabillitySum <> 0 Then
                        target1 = iu.Master.CoolCapacity / equipmentcapabillitySum
                    End If
                    '他の補正後を足す
                    For Each targetIU In _calcTubingSystem.IndoorUnits
                        If targetIU IsNot iu Then
                            targetValue = targetIU.RequiredCooling
                            If targetValue = 0 Then targetValue = targetIU.FanSpeedDetail.Cool.Low
                            If targetIU.CorrectedCooling - targetValue > 0 Then currentcapabillitySum = currentcapabillitySum + targetIU.CorrectedCooling - targetValue
                        End If
                    Next
                    'システムkWを足す
                    target2 = target1 * currentcapabillitySum
                    ' Unlike the cooling check, the whole allowance, required value plus share, is
                    ' multiplied by Ratio before it is compared.
                    capabillitySystemSum = (requireCool + BtoDCapa(target2)) * Ratio
                    If RoundDigit(capabillitySystemSum) < inputSensilbe Then
                        _sensErr = True
                    End If
                End If
            End If

            ' A cooling-only unit with no room skips the heating check.
            If _isCoolingOnly AndAlso _noRoom Then
                _heatErr = False
            Else
                If inputHeat > maxHeat Then
                    _heatErr = True
                ElseIf inputHeat > requireHeat Then ' '[20110802]
                    '容量ブレーク
                    Dim equipmentHeatcapabillitySum As Decimal
                    Dim currentcapabillitySum As Decimal = 0
                    Dim capabillitySystemSum As Decimal = 0
                    Dim target1 As Decimal = 0
                    Dim target2 As Decimal = 0
                    Dim targetValue As Decimal = 0

                    equipmentHeatcapabillitySum = Me._calcTubingSystem.GetTotalInDoorUnitCapacity(TubingSystem.GetCapacityKinds.暖房Kw) 'システムkW
                    '機器容量のパーセント
                    If equipmentHeatcapabillitySum <> 0 Then
                        ' The share uses the master heating capacity, selected by the system's
                        ' UseHeatMax. The surplus works the same way as for cooling, using the
                        ' heating fields and Heat.Low.
                        target1 = iu.Master.HeatCapacity(_calcTubingSystem.UseHeatMax) / equipmentHeatcapabillitySum
                    End If
                    '他の補正後を足す
                    For Each targetIU In _calcTubingSystem.IndoorUnits
                        If targetIU IsNot iu Then
                            targetValue = targetIU.RequiredHeating
                            If targetValue = 0 Then targetValue = targetIU.FanSpeedDetail.Heat.Low
                            If targetIU.CorrectedHeating - targetValue > 0 Then currentcapabillitySum = currentcapabillitySum + targetIU.CorrectedHeating - targetValue
                        End If
                    Next
                    'システムkWを足す
                    target2 = target1 * currentcapabillitySum
                    capabillitySystemSum = requireHeat + BtoDCapa(target2)
                    If inputHeat > RoundDigit(capabillitySystemSum) Then
                        _heatErr = True
                    End If
                End If
            End If
        Else
            ' Without load sharing, only the required values count and the maximum values are
            ' ignored. An input equal to the required value is not an error.
            _coolErr = (requireCool < inputCool)
            _sensErr = (requireSensible < inputSensilbe)
            _heatErr = (requireHeat < inputHeat)
        End If
        ' These overrides apply after both branches, so they hold whether or not load sharing is
        ' on.
        If _noCheckSens AndAlso _noRoom Then
            _sensErr = False
        End If
        If _isCoolingOnly AndAlso _noRoom Then
            _heatErr = False
        End If

        If _isHeatOnly AndAlso _noRoom Then
            _coolErr = False
            _sensErr = False
        End If
        _coolingErrLabel.Visible = _coolErr
        _sensibleErrLabel.Visible = _sensErr
        _heatingErrLabel.Visible = _heatErr

        ' Each case matches exactly one combination of the three flags. When no flag is set, the
        ' image ID stays "noerror".
        Select Case True
            Case _coolErr AndAlso Not _sensErr AndAlso Not _heatErr
                imgId = "coolerror"
            Case _sensErr AndAlso Not _coolErr AndAlso Not _heatErr
                imgId = "senserror"
            Case _heatErr AndAlso Not _coolErr AndAlso Not _sensErr
                imgId = "heaterror"
            Case _coolErr AndAlso _sensErr AndAlso Not _heatErr
                imgId = "cserror"
            Case _coolErr AndAlso Not _sensErr AndAlso _heatErr
                imgId = "cherror"
            Case Not _coolErr AndAlso _sensErr AndAlso _heatErr
                imgId = "sherror"
            Case _coolErr AndAlso _sensErr AndAlso _heatErr
                imgId = "csherror"
        End Select
        ' The image is looked up by its ID in the current document's image manager.
        _indoorUnitImagePictureBox.Image = CurrentDocument.ImageManager.GetImage(imgId)
        _pictPanel.ResumeLayout()
    End Sub

    Private Sub _indoorUnitImagePictureBox_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _indoorUnitImagePictureBox.Paint
        ' The panel behind the picture box is painted white each time the picture box paints.
        _pictPanel.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Returns False when the header settings conflict, and True otherwise. The check only runs for
    ''' the header radio button, and only when the unit is not already the header of the same group
    ''' name. The follower radio button always passes.
    ''' </summary>
    Private Function isGroupCheck(ByVal isOkButton As Boolean) As Boolean
        If _ctlHeaderRadioButton.Checked Then
            If (_indoorUnit.GroupControl = GroupControlStats.Header And Not _indoorUnit.GroupName = _groupComboBox.Text) Or Not (_indoorUnit.GroupControl = GroupControlStats.Header) Then
                If CurrentDocument.IndoorUnitGroups.ContaintsName(_groupComboBox.Text) Then
                    ' The system key stays -1 when there is no calculation system, and is passed
                    ' as is to the group list lookups.
                    Dim _systemKey As Integer = -1
                    If _calcTubingSystem IsNot Nothing Then
                        _systemKey = _calcTubingSystem.Key
                    End If
                    Dim iul As List(Of IndoorUnit) = CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(_groupComboBox.Text, _systemKey)
                    Dim vtl As List(Of Ventilator) = CurrentDocument.IndoorUnitGroups.GetVentilatorList(_groupComboBox.Text, _systemKey)
                    Dim ervl As List(Of ERVKit) = CurrentDocument.IndoorUnitGroups.GetERVKitList(_groupComboBox.Text, _systemKey)
                    Dim HeaderCount As Integer = 0
                    For Each iu As IndoorUnit In iul
                        If iu.GroupControl = GroupControlStats.Header Then
                            HeaderCount += 1
                        End If
                    Next iu
                    For Each vt As Ventilator In vtl
                        If vt.GroupControl = GroupControlStats.Header Then
                            HeaderCount += 1
                        End If
                    Next
                    For Each erv As ERVKit In ervl
                        If erv.GroupControl = GroupControlStats.Header Then
                            HeaderCount += 1
                        End If
                    Next

                    ' A group that already has a header among its indoor units, ventilators or ERV
                    ' kits cannot take another one, so a warning is shown and the check fails.
                    If HeaderCount > 0 Then
                        MessageBox.Show(getString("D0020M0006"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                Else
                    If Not String.IsNullOrEmpty(_groupComboBox.Text) Then
                        ' A new group name passes without being added when the OK button did not
                        ' call this. The name is added to the document only on OK.
                        If isOkButton = False Then Return True
                        CurrentDocument.IndoorUnitGroups.AddNewName(_groupComboBox.Text)
                    Else
                        MessageBox.Show(getString("D0020M0007"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                End If

            End If
        ElseIf _ctlFollowerRadioButton.Checked Then

        End If

        Return True
    End Function
#End Region 'system method ""

#Region "GetSelectValue 2010.5.13 Selection"
    ''' <summary>
    ''' 選択された室を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSelectRoom() As Room
        Dim _targetRoom As Room = Nothing

        If Not _roomComboBox.SelectedItem Is Nothing Then
            ' TryCast returns Nothing when the selected item is not a Room.
            _targetRoom = TryCast(_roomComboBox.SelectedItem, Room)
        End If

        Return _targetRoom
    End Function
    ''' <summary>
    ''' 選択された分類を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSelectType() As FixedIndoorUnitDivision
        Dim _targetType As FixedIndoorUnitDivision = Nothing
        With _typeComboBox
            ' The selected item's text is the key into _typeList. An item whose text is not a key
            ' gives Nothing.
            If Not .SelectedItem Is Nothing AndAlso _typeList.ContainsKey(CStr(.SelectedItem)) Then
                _targetType = _typeList(CStr(.SelectedItem))
            End If
        End With

        Return _targetType
    End Function

    ''' <summary>
    ''' 選択された機種を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSelectModel() As FixedIndoorUnit
        Dim _targetModel As FixedIndoorUnit = Nothing

        With _modelComboBox
            If Not .SelectedItem Is Nothing AndAlso _modelList.ContainsKey(CStr(.SelectedItem)) Then
                _targetModel = _modelList(CStr(.SelectedItem))
            End If
        End With
        Return _targetModel
    End Function

    ''' <summary>
    ''' 選択された基準リモコンを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSelect1stRm() As FixedRemoteController
        Dim _targetRm As FixedRemoteController = Nothing

        With _rmHeaderC1Combo
            ' The remote controller is looked up by the combo's Text rather than SelectedItem, so
            ' typed text that matches a key also selects a controller.
            If Not .Text Is Nothing AndAlso _1stRmList.ContainsKey(.Text) Then
                _targetRm = _1stRmList(.Text)
            End If
        End With
        Return _targetRm
    End Function

    ''' <summary>
    ''' 選択された従属リモコンを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSelect2ndRm() As FixedRemoteController
        Dim _targetRm As FixedRemoteController = Nothing

        With _rmFollwerC1Combo
            If Not .Text Is Nothing AndAlso _2ndRmList.ContainsKey(.Text) Then
                _targetRm = _2ndRmList(.Text)
            End If
        End With
        Return _targetRm
    End Function

    ''' <summary>
    ''' 選択されたスケジュールタイマーを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSelectTimer() As FixedCentralController
        ' A follower, or an unchecked schedule box, returns Nothing before the combo is read.
        If _ctlFollowerRadioButton.Checked Then Return Nothing

        Dim _targetTimer As FixedCentralController = Nothing

        If Not _scheduleCheckBox.Checked Then Return Nothing

        With _scheduleComboBox
            If Not .SelectedItem Is Nothing AndAlso _timerList.ContainsKey(CType(.SelectedItem, String)) Then
                _targetTimer = _timerList(CType(.SelectedItem, String))
            End If
        End With

        Return _targetTimer
    End Function
#End Region

#Region "GetSelectValue 2010.5.13 IU Property"
    ''' <summary>
    ''' 選択された風量を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSelectFanSpeed() As FanSpeeds
        Dim _targetSpeed As FanSpeeds = Nothing

        With _fanSpeedComboBox
            ' If nothing is selected but items exist, the first item is selected as a side effect
            ' and returned. With no items, the value stays Nothing.
            If Not .SelectedItem Is Nothing Then
                _targetSpeed = CType(.SelectedItem, FanSpeeds)
            ElseIf _fanSpeedComboBox.Items.Count > 0 Then
                _fanSpeedComboBox.SelectedIndex = 0
                _targetSpeed = CType(_fanSpeedComboBox.Items(0), FanSpeeds)
            End If
        End With
        Return _targetSpeed
    End Function

    ''' <summary>
    ''' 選択されたパネルを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSelectPanel() As FixedIndoorUnit_Option
        Dim _targetPanel As FixedIndoorUnit_Option = Nothing

        With _panelComboBox
            If Not .SelectedItem Is Nothing AndAlso _panelList.ContainsKey(CStr(.SelectedItem)) Then
                _targetPanel = _panelList(CStr(.SelectedItem))
            End If
        End With

        Return _targetPanel
    End Function

#End Region

    Private Sub _accGrid_MouseEnterCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _accGrid.MouseEnterCell
        ' Tooltips are shown only for columns 1 and 2, and an empty cell leaves the current
        ' tooltip in place. Leaving a cell clears the tooltip.
        If e.Col = 1 OrElse e.Col = 2 Then
            Dim tipValue As String = CType(_accGrid(e.Row, e.Col), String)
            If tipValue <> "" Then
                _toolTip.SetToolTip(_accGrid, tipValue)
            End If
        End If
    End Sub

    Private Sub _accGrid_MouseLeaveCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _accGrid.MouseLeaveCell
        _toolTip.SetToolTip(_accGrid, "")
    End Sub

    Private Sub _rotateDefaultButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _rotateDefaultButton.Click
        ' The rotation box is reset to zero.
        _rotationUpDown.Value = 0
    End Sub

    ''' <summary>
    ''' FlexA
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SelectedFlexairStand() As Boolean
        Return False
    End Function

    Private Sub FlexAirControl()

    End Sub
#Region "Debug Panel"

    ''' <summary>
    ''' With no calculation, every label shows "-". Otherwise the labels take values from the
    ''' cooling and heating results whose unit is Iu. A label with no matching entry keeps its
    ''' previous text.
    ''' </summary>
    Private Sub refreshDebugBox(ByVal calc As CalculationActualCapacity, Optional ByVal Iu As IndoorUnit = Nothing)
        If calc Is Nothing Then
            _refSensValueLabel.Text = "-"
            _fanCorrectValueLabel.Text = "-"
            _lengthCorrectValueLabel.Text = "-"
            _tempCoolValueLabel.Text = "-"
            _tempHeatValueLabel.Text = "-"
            _lengthCoolValueLabel.Text = "-"
            _lengthHeatValueLabel.Text = "-"
            _distCoolValueLabel.Text = "-"
            _distHeatValueLabel.Text = "-"
            Exit Sub
        End If
        For Each kvp In calc.Result_Cool
            If kvp.Value.iu Is Iu Then
                If _utype.LC OrElse _utype.RAC Then
                    _refSensValueLabel.Text = kvp.Value.SH算出_冷房顕熱負荷.ToString(_debugFormat)
                Else
                    _refSensValueLabel.Text = kvp.Value.SH算出_冷房顕熱負荷.ToString(_debugFormat)
                End If
                _fanCorrectValueLabel.Text = kvp.Value.FanSensibleFactor.ToString(_debugFormat)
                _lengthCorrectValueLabel.Text = kvp.Value.配管Factor.ToString(_debugFormat)
                _tempCoolValueLabel.Text = kvp.Value.室内温度Factor.ToString(_debugFormat)
                _lengthCoolValueLabel.Text = kvp.Value.配管Factor.ToString(_debugFormat)
                If kvp.Value.iu.CorrectedCooling <> 0 Then
                    ' The distribution value is the corrected capacity divided by the capability,
                    ' capped at 1. For example, 4.5/5.0 gives 0.9, and 5.5/5.0 gives 1. A
                    ' corrected value of zero shows "-".
                    _distCoolValueLabel.Text = Math.Min(1, kvp.Value.iu.CorrectedCooling / kvp.Value.iu.CapabilityCooling).ToString(_debugFormat)
                Else
                    _distCoolValueLabel.Text = "-"
                End If
            End If
        Next
        For Each kvp In calc.Result_Heat
            If kvp.Value.iu Is Iu Then
                _tempHeatValueLabel.Text = kvp.Value.室内温度Factor.ToString(_debugFormat)
                _lengthHeatValueLabel.Text = kvp.Value.配管Factor.ToString(_debugFormat)
                If kvp.Value.iu.CorrectedHeating <> 0 Then
                    _distHeatValueLabel.Text = Math.Min(1, kvp.Value.iu.CorrectedHeating / kvp.Value.iu.CapabilityHeating).ToString(_debugFormat)
                Else
                    _distHeatValueLabel.Text = "-"
                End If
            End If
        Next
    End Sub

#End Region

    Private Sub me_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Pressing Ctrl+Alt+F10 outside simple mode hides the image panel and shows the debug box
        ' in its place.
        If Not RootConstants.IsSimpleMode AndAlso e.Alt AndAlso e.Control AndAlso e.KeyCode = Keys.F10 Then
            _pictPanel.Visible = False
            _debugBox.Visible = True
        End If
    End Sub
End Class
