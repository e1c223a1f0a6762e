' Dialog that picks the system type for one TubingSystem, together with its options: refrigerant
' saving, cooling only, anti-corrosion, pipe size down, flow selector unit, DX coil interface and
' high ambient mode. The constructor fills the type combo and the radio buttons from FixedDatas
' while _dataLoading is True, so the change handlers return early. From then on, every user change
' re-runs the refresh routines, and each of them resolves the current division through
' GetSystemDivision. Many checkbox states feed back into that resolution, so the order of the
' refresh calls matters. Nothing is written to the TubingSystem until the OK handler copies the
' control values into it and rebuilds its outdoor unit.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model

Public Class SelectDesignSystemDialog
    Inherits DialogBase

#Region "Structure:PipeSizeDownTypes"
    ''' <summary>
    ''' The two kinds of option that IsUsablePipeSizeDown is asked about. RefrigerantSaving decides
    ''' whether the refrigerant saving checkbox is offered. PipingSizeDown feeds CanPipeSizeDown,
    ''' which governs the pipe size down checkbox.
    ''' </summary>
    Public Enum PipeSizeDownTypes
        RefrigerantSaving
        PipingSizeDown
    End Enum
#End Region

#Region "Structure:ExistPipeSizeDownTypes"
    ''' <summary>
    ''' Result of GetExistPipeSizeDownType. It tells which of the Standard and RefrigerantSavingR2
    ''' sub-categories of a system category have at least one valid outdoor/indoor combination. The
    ''' value none covers both "neither found" and "division not applicable".
    ''' </summary>
    Public Enum ExistPipeSizeDownTypes
        none
        StandardOnly
        RefrigerantSavingOnly
        Both
    End Enum
#End Region

#Region " Structure "
    'Information for project and products in this window. 
    Public Structure PrjRegInformation
        ''' <summary>
        ''' Region1st is read only by the SHRMe branch of IsUsablePipeSizeDown. The other checks
        ''' filter on Region2nd and Frequency.
        ''' </summary>
        Dim Region1st As FirstRegionKeys        'Region locality
        Dim Region2nd As SecondRegionKeys       'Region Sub-locality
        Dim Frequency As Integer                'Frequency
        ''' <summary>
        ''' The object this dialog edits. It is assigned once in the constructor, and the OK handler
        ''' writes its results into it directly. A default SystemDivision assigned by the
        ''' constructor stays on it even if the dialog is cancelled.
        ''' </summary>
        Dim Ts As TubingSystem 'Tubing System selected and design on now.
        Dim Product As GlobalModule.ProductEnum
    End Structure
#End Region

#Region "Fields"
    ''' <summary>
    ''' A structure held in a field. Member assignments such as _prjRegionInfo.Ts = ts therefore
    ''' change the field itself rather than a copy. Region and frequency are taken once from
    ''' ts.Document.Properties and are not re-read later.
    ''' </summary>
    Private _prjRegionInfo As New PrjRegInformation

    Private _isHighAmbientVisible As Boolean = False
    ''' <summary>
    ''' _hAmbient and _hAmbientDivision are set by the DX kit DDC combo handler and cleared whenever
    ''' high ambient becomes unavailable. RefreshDxCoilIFCombo reads _hAmbient to narrow the indoor
    ''' units it considers.
    ''' </summary>
    Private _hAmbient As Boolean = False '選択されているモード
    Private _hAmbientDivision As FixedSystemDivision = Nothing
    Private _dxKitDDCMode As GlobalModule.DxkitDDCMode = Nothing
    ''' <summary>
    ''' Cached result of the last PipeSizeDownVisibleControl call. The OK handler uses it to decide
    ''' whether the pipe size down checkbox value is stored or the property is forced to False.
    ''' </summary>
    Private _pipeSizeDownVisible As Boolean = False

    ''' <summary>
    ''' Mirrors the refrigerant saving checkbox only while the resolved category is SHRMe. For any
    ''' other category it is kept False. The OK handler copies it into RefrigerantSaveForSHRMe.
    ''' </summary>
    Private _refrigerantSaveForSHRMe As Boolean = False
    ''' <summary>
    ''' Categories for which the OK handler writes RefrigerantSaveForSHRMe at all. For other
    ''' categories that property of the TubingSystem keeps whatever value it had.
    ''' </summary>
    Private _refrigerantSavingDiv() As Integer = {GlobalModule.SystemTypeKeys.SMMSi_1, GlobalModule.SystemTypeKeys.SMMSi_2, GlobalModule.SystemTypeKeys.SHRMe}

    ''' <summary>
    ''' The three system type radio buttons, in the fixed order built by the constructor.
    ''' RefreshSystemTypeRadio fills them in division Order and stores each division in Tag.
    ''' GetSystemDivision returns the Tag of the checked one.
    ''' </summary>
    Private _radioButtonList As List(Of RadioButton) = Nothing
    ''' <summary>
    ''' (-1, -1) marks that the panel's designer location has not been captured yet.
    ''' RefreshDxCoilIFCombo records the real location on its first run and always offsets from that
    ''' saved point, so repeated calls never accumulate the 3-way shift.
    ''' </summary>
    Private _pnlDXSelectDefaultPos As Point = New Point(-1, -1)

    ''' <summary>
    ''' True while code, rather than the user, is changing controls. Handlers that test it return at
    ''' once, which stops one programmatic change from cascading through every refresh routine. The
    ''' DX kit DDC and anti-corrosion handlers do not test it.
    ''' </summary>
    Private _dataLoading As Boolean = False

    ''' <summary>
    ''' Holds divisions that did not fit on the three radio buttons. It is cleared and refilled by
    ''' RefreshSystemTypeRadio only in regions where the DX interface is selectable.
    ''' </summary>
    Private _radioOverDivision As New List(Of Object)

    ''' <summary>
    ''' Reset on every type combo change and set from the division's RefrigerantType. It drives the
    ''' visibility of the safety device group.
    ''' </summary>
    Private _isR32VRF As Boolean = False

    Private _pwCombFormat As Boolean = False
#End Region

#Region " Methods "

    ''' <summary>
    ''' Rebuilds the flow selector unit combo for the current division. A first pass over the
    ''' non-hidden FixedDatas.FlowSelectors sets one flag per series. A second pass lets the
    ''' division veto series through UnusedFSSeries. The combo then receives the multi entries
    ''' first, then A, B, PW and C. Example: a multi selector with SeriesKey 5 and a single one with
    ''' SeriesKey 3, in a division whose PW series is unused, yield only A.
    ''' </summary>
    Private Sub FSUnitCombo_Refresh()
        Dim selested = _fsUnitComboBox.SelectedItem
        _fsUnitComboBox.Items.Clear()
        Dim multiAdd As Boolean = False
        Dim singleMulti As Boolean = False
        Dim singleA As Boolean = False
        Dim singleB As Boolean = False
        Dim singleC As Boolean = False
        Dim singlePW As Boolean = False
        Dim multiPW As Boolean = False

        Dim sysDiv As FixedSystemDivision = Me.GetSystemDivision

        For Each fsRec As FixedFlowSelector In FixedDatas.FlowSelectors
            If Not fsRec.HideFlag Then
                ' A selector with an empty DivisionKeys list applies to every division. Otherwise
                ' it must list the current division's key.
                If (fsRec.DivisionKeys.Count = 0 OrElse fsRec.DivisionKeys.Contains(sysDiv.Key)) Then
                    If (fsRec.IsMulti) Then
                        ' Multi selectors map SeriesKey 5 to DUC, 1 to PWC and any other key to
                        ' AMulti. Single selectors map 3 to A, 4 to B, 1 to PW and 5 to C. Single
                        ' keys outside these values add nothing.
                        If fsRec.SeriesKey = 5 Then
                            multiAdd = True
                        ElseIf fsRec.SeriesKey = 1 Then
                            multiPW = True
                        Else
                            singleMulti = True
                        End If
                    Else
                        If fsRec.SeriesKey = 3 Then
                            singleA = True
                        End If
                        If fsRec.SeriesKey = 4 Then
                            singleB = True
                        End If
                        If fsRec.SeriesKey = 1 Then
                            singlePW = True
                        End If
                        If fsRec.SeriesKey = 5 Then
                            singleC = True
                        End If
                    End If

                End If
            End If
        Next

        ' Combined multi entries need every series they are built from. DUC is dropped when either
        ' AMulti or PW is unused, and PWC is dropped when either AMulti or C is unused.
        If sysDiv IsNot Nothing Then
            If multiAdd Then
                If sysDiv.UnusedFSSeries(GlobalModule.UseFsUnits.AMulti) _
                OrElse sysDiv.UnusedFSSeries(GlobalModule.UseFsUnits.PW) Then
                    multiAdd = False
                End If
            End If

            If multiPW Then
                If sysDiv.UnusedFSSeries(GlobalModule.UseFsUnits.AMulti) _
                OrElse sysDiv.UnusedFSSeries(GlobalModule.UseFsUnits.C) Then
                    multiPW = False
                End If
            End If

            If singleMulti Then
                If sysDiv.UnusedFSSeries(GlobalModule.UseFsUnits.AMulti) Then
                    singleMulti = False
                End If
            End If

            If singleA Then
                If sysDiv.UnusedFSSeries(GlobalModule.UseFsUnits.A) Then
                    singleA = False
                End If
            End If

            If singleB Then
                If sysDiv.UnusedFSSeries(GlobalModule.UseFsUnits.B) Then
                    singleB = False
                End If
            End If

            If singlePW Then
                If sysDiv.UnusedFSSeries(GlobalModule.UseFsUnits.PW) Then
                    singlePW = False
                End If
            End If

            If singleC Then
                If sysDiv.UnusedFSSeries(GlobalModule.UseFsUnits.C) Then
                    singleC = False
                End If
            End If
        End If

        'マルチ系のコンボ追加
        _addMltSeries = New List(Of Object)
        If multiAdd Then
            _addMltSeries.Add(GlobalModule.UseFsUnits.DUC)
        End If
        If multiPW Then
            _addMltSeries.Add(GlobalModule.UseFsUnits.PWC)
        End If

        If singleMulti Then
            _addMltSeries.Add(GlobalModule.UseFsUnits.AMulti)
        End If
        ' The multi entries are kept in _addMltSeries as well as in the combo, because
        ' fsCombo_Format uses their count to choose between the short label and the combined
        ' label.
        _fsUnitComboBox.Items.AddRange(_addMltSeries.ToArray)
        If singleA Then
            _fsUnitComboBox.Items.Add(GlobalModule.UseFsUnits.A)
        End If
        If singleB Then
            _fsUnitComboBox.Items.Add(GlobalModule.UseFsUnits.B)
        End If
        If singlePW Then
            _fsUnitComboBox.Items.Add(GlobalModule.UseFsUnits.PW)
        End If
        If singleC Then
            _fsUnitComboBox.Items.Add(GlobalModule.UseFsUnits.C)
        End If

        If _fsUnitComboBox.Items.Count > 0 Then
            Dim selIdx As Integer = 0

            If selested IsNot Nothing Then
                ' IndexOf returns -1 when the earlier selection no longer exists. Math.Max turns
                ' that into 0, so the first entry is selected instead of leaving the combo empty.
                selIdx = Math.Max(0, _fsUnitComboBox.Items.IndexOf(selested))
            End If

            _fsUnitComboBox.SelectedIndex = selIdx
        End If
    End Sub

    ''' <summary>
    ''' Refrigerant Saving event checked change
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _RefrigerantSavingCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RefrigerantSavingCheckBox.CheckedChanged

        ' In refrigerant saving regions, refrigerant saving and cooling only exclude each other.
        ' Checking this box clears cooling only, which fires that box's own handler as well.
        If _dataLoading Then Exit Sub

        If GlobalModule.IsRefrigerantSavingRegion Then
            If _RefrigerantSavingCheckBox.Checked Then
                _coolOnlyCheckBox.Checked = False 'Can not select Cooling only if it Refrigerant Saving.
            End If

            Dim sysdiv As FixedSystemDivision = GetSystemDivision()
            Dim div As GlobalModule.SystemTypeKeys = sysdiv.SystemCategoryKey
            Select Case div
                Case GlobalModule.SystemTypeKeys.SHRMe
                    ' Only an SHRMe division keeps its own refrigerant saving flag. Switching to
                    ' another category drops it to False.
                    _refrigerantSaveForSHRMe = Me._RefrigerantSavingCheckBox.Checked
                Case Else
                    _refrigerantSaveForSHRMe = False
            End Select
        End If

        ' Anti-corrosion availability depends on the resolved division. GetSystemDivision swaps in
        ' the RefrigerantSavingR2 division while this box is checked, so availability is
        ' recomputed after every change.
        SetAntiCorrosionEnabled()
        'PipeSizeDown
        If sender.Equals(_RefrigerantSavingCheckBox) Then
            ' CanPipeSizeDown refuses pipe size down while refrigerant saving is visibly checked,
            ' so the pipe size down checkbox is re-evaluated here.
            PipeSizeDownVisibleControl()
        End If
    End Sub

    Private Sub _coolOnlyCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _coolOnlyCheckBox.CheckedChanged

        If _dataLoading Then Exit Sub

        If GlobalModule.IsRefrigerantSavingRegion Then
            If _coolOnlyCheckBox.Checked Then
                ' The mirror of the rule in the refrigerant saving handler: checking cooling only
                ' clears refrigerant saving.
                _RefrigerantSavingCheckBox.Checked = False
            End If
        End If

        If sender.Equals(_coolOnlyCheckBox) Then
            ' Cooling only and cold region spec are also exclusive. ManageCoolCold clears the
            ' other box.
            ManageCoolCold(_coolOnlyCheckBox)
        End If

        SetAntiCorrosionEnabled()

        'ハイアンビエント
        Me.HighAmbientVisibleControl()
        PipeSizeDownVisibleControl()

    End Sub


    'DxKit Selection for tAMSA SystemDivision
    Private Sub _cmbDxKitDDC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cmbDxKitDDC.SelectedIndexChanged
        ' The mode is re-derived on every selection. High ambient is recorded only while the panel
        ' is offered, and the division current at that moment is remembered with it. This handler
        ' does not test _dataLoading, so the Basic selection made by HighAmbientVisibleControl
        ' also passes through here and leaves _hAmbient False.
        _hAmbient = False
        _hAmbientDivision = Nothing
        If _isHighAmbientVisible AndAlso _cmbDxKitDDC.SelectedItem.Equals(GlobalModule.DxkitDDCMode.HighAmbient) Then
            _hAmbient = True
            _hAmbientDivision = GetSystemDivision()
        End If

    End Sub

    ''' <summary>
    ''' The combo holds UseFsUnits values, and this Format handler supplies their display text from
    ''' the language resources. DUC and PWC show the plain multi label when they are the only multi
    ''' entry, and a combined label when several multi entries exist. A and C share one label.
    ''' </summary>
    Private Sub fsCombo_Format(sender As Object, e As System.Windows.Forms.ListControlConvertEventArgs) Handles _fsUnitComboBox.Format
        If TypeOf e.ListItem Is GlobalModule.UseFsUnits Then
            Dim resource As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance
            Select Case CType(e.ListItem, GlobalModule.UseFsUnits)
                Case GlobalModule.UseFsUnits.DUC
                    If _addMltSeries IsNot Nothing AndAlso _addMltSeries.Count = 1 Then
                        e.Value = resource.GetString("D0081F0023")
                    Else
                        e.Value = resource.GetString("D0081F0078") '"AMulti + ADUC"
                    End If
                Case GlobalModule.UseFsUnits.PWC
                    If _addMltSeries IsNot Nothing AndAlso _addMltSeries.Count = 1 Then
                        e.Value = resource.GetString("D0081F0023")
                    Else
                        e.Value = resource.GetString("D0081F0079") '"AMulti + AWC"
                    End If
                Case GlobalModule.UseFsUnits.AMulti
                    e.Value = resource.GetString("D0081F0023") 'A Multi
                Case GlobalModule.UseFsUnits.A, GlobalModule.UseFsUnits.C
                    e.Value = resource.GetString("D0081F0024")
                Case GlobalModule.UseFsUnits.B
                    e.Value = resource.GetString("D0081F0025")
                Case GlobalModule.UseFsUnits.PW
                    e.Value = resource.GetString("D0081F0063")
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Choise System Type event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _typeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles _typeComboBox.SelectedIndexChanged

        ' Ignores selection changes made during loading or while the combo is hidden. _isR32VRF is
        ' cleared first so that only a VRF division can set it again.
        If _dataLoading OrElse _typeComboBox.Visible = False Then Exit Sub
        _isR32VRF = False

        'VRFのみ
        Dim selectedProduct As GlobalModule.ProductEnum = GetSelectProdct()
        ' GetSelectProdct always returns VRF, so this branch always runs.
        If selectedProduct = GlobalModule.ProductEnum.VRF Then
            _typeComboBox_Changed_VRF()
        End If

        ' Must follow the VRF refresh. FSUnitCombo_Refresh reads GetSystemDivision, which depends
        ' on the radio panel just rebuilt.
        Me.FSUnitCombo_Refresh()

        'HighAmbient
        HighAmbientVisibleControl()
        PipeSizeDownVisibleControl()
    End Sub

    Private Sub _typeComboBox_Changed_VRF()
        ' The radios are rebuilt first because GetSystemDivision prefers a checked visible radio.
        ' Everything after this call depends on that choice.
        RefreshSystemTypeRadio()
        RefreshDxCoilIFCombo()

        Dim sys As FixedSystemDivision = GetSystemDivision()

        If sys IsNot Nothing Then
            ' The flow selector panel appears only for 3-way divisions. With no division at all it
            ' is hidden.
            _fsPnl.Visible = sys.Is3way
            _isR32VRF = (sys.RefrigerantType = RefrigerantTypeKeys.R32)
        Else
            _fsPnl.Hide()
        End If

        _safetyDeviceGroup.Visible = _isR32VRF

        SetVisible_CoolColdAntiCorr()
    End Sub

    ''' <summary>
    ''' One handler serves all three radios. A click raises CheckedChanged on both the radio being
    ''' cleared and the one being checked, so these refreshes run twice per user choice.
    ''' </summary>
    Private Sub _systemTypeStandard_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles _systemTypeStandard.CheckedChanged, _systemType2ndRadio.CheckedChanged, _systemType3rdRadio.CheckedChanged

        If _dataLoading Then Exit Sub
        If _prjRegionInfo.Ts Is Nothing Then Exit Sub

        ' Cooling only and anti-corrosion are recomputed before the DX interface and high ambient
        ' checks, because both of those read the cooling only state.
        SetVisible_CoolColdAntiCorr()

        'DxCoilI/F
        RefreshDxCoilIFCombo()

        'HighAmbient
        HighAmbientVisibleControl()
        PipeSizeDownVisibleControl()
    End Sub

    ''' <summary>
    ''' Validating for System Name
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _systemNameTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles _systemNameTextBox.Validating
        ' Skips validation when focus went to Cancel, so the user can always leave the dialog.
        If _cancelButton.Focused Then Exit Sub

        'it check whether the name of system you input has same name of page tab
        Dim names As New List(Of String)(New String() {"Central Controls".ToLower, "Ventilators".ToLower, "ERV".ToLower, "3D View".ToLower})
        ' Names are compared in lower case against the reserved page tab names. A match cancels
        ' validation and disables OK until a valid name is entered.
        If names.Contains(_systemNameTextBox.Text.ToLower) Then
            MessageBox.Show(String.Format(getString("D0001M0141"), _systemNameTextBox.Text), _
            Application.ProductName, _
            MessageBoxButtons.OK, _
            MessageBoxIcon.Exclamation)
            e.Cancel = True
            _okButton.Enabled = False
            Exit Sub
        End If
        names.Clear()
        'it check whether same System name already exists.
        If _prjRegionInfo.Ts IsNot Nothing Then
            ' Every other system in the same OwnerCollection counts as a clash, compared without
            ' case. The system being edited is skipped so that its own unchanged name is accepted.
            For Each ts As TubingSystem In _prjRegionInfo.Ts.OwnerCollection
                If ts Is _prjRegionInfo.Ts Then Continue For
                names.Add(ts.SystemName.ToLower)
            Next
        End If
        If names.Contains(_systemNameTextBox.Text.ToLower) Then
            MessageBox.Show(String.Format(getString("D0001M0142"), _systemNameTextBox.Text), _
            Application.ProductName, _
            MessageBoxButtons.OK, _
            MessageBoxIcon.Exclamation)
            e.Cancel = True
            _okButton.Enabled = False
            _systemNameTextBox.SelectionStart = 0
            _systemNameTextBox.SelectionLength = _systemNameTextBox.Text.Length
            _systemNameTextBox.Focus()
            Exit Sub
        Else
            ' OK is re-enabled only by a name that passes both checks.
            _okButton.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Clicked the OK Buttom event.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click
        ' An empty name keeps the dialog open. No DialogResult is set and the TubingSystem is not
        ' touched.
        If _systemNameTextBox.Text.Length = 0 Then
            MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0061M0011"), _
                 Application.ProductName, _
                 MessageBoxButtons.OK, _
                 MessageBoxIcon.Information)
            Exit Sub
        End If

        'Get "System Name" and it check whether it is usable as a sheet name.
        Dim nameStr As String = _systemNameTextBox.Text
        ' The system name must also be valid as a worksheet name. The message lists
        ' TextTools.InvalidExSheetChars joined with spaces.
        If Not TextTools.CheckExSheetName(nameStr) Then
            _systemNameTextBox.SelectAll()
            _systemNameTextBox.Focus()
            Dim targetStr As String = String.Format(Me.getString("D0005F0051") + " '{0}'", nameStr)
            Dim invalidChars As String = String.Join(" ", TextTools.InvalidExSheetChars)
            MessageBox.Show(String.Format(Me.getString("D0053M0009"), targetStr, invalidChars), _
            Application.ProductName, _
            MessageBoxButtons.OK, _
            MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' From here on the TubingSystem is changed. Every earlier exit left it untouched.
        _prjRegionInfo.Ts.SystemName = _systemNameTextBox.Text

        'Get "Unit Type". 
        If _coolOnlyCheckBox.Checked Then
            _prjRegionInfo.Ts.UnitType = UnitTypeKeys.CoolOnly
        Else
            _prjRegionInfo.Ts.UnitType = UnitTypeKeys.None
        End If

        'Get AntiCorrosion,HeavyAntiCorrosiion
        If (_antiCorrosionCheckBox.Visible AndAlso _antiCorrosionCheckBox.Enabled) Then
            _prjRegionInfo.Ts.AntiCorrosion = _antiCorrosionCheckBox.Checked
        Else
            _prjRegionInfo.Ts.AntiCorrosion = False
        End If

        If (_heavyAntiCorrosionCheck.Visible AndAlso _heavyAntiCorrosionCheck.Enabled) Then
            _prjRegionInfo.Ts.HeavyAntiCorrosion = _heavyAntiCorrosionCheck.Checked
        Else
            _prjRegionInfo.Ts.HeavyAntiCorrosion = False
        End If


        _prjRegionInfo.Ts.UnitType = GetCoolColdUnitType()

        'Get "System Type" and create Outdoorunit.
        Dim sysDiv As FixedSystemDivision = GetSystemDivision()
        ' Any outdoor units already on the system are discarded. Exactly one new unit is added,
        ' with the division resolved by GetSystemDivision, which includes the refrigerant saving
        ' substitution.
        _prjRegionInfo.Ts.OutdoorUnits.Clear()
        Dim odu As OutdoorUnit = _prjRegionInfo.Ts.OutdoorUnits.Add
        odu.MasterDivision = sysDiv 'Select "SystemType" for OutdoorUnit.

        'DXCoil Select
        If GlobalModule.SelectableDxRegion Then
            ' DxIfType is written only where the DX interface is selectable, and it falls back to
            ' TCC when the combo is empty.
            If _dxSelectCombo.Items.Count >= 1 Then
                _prjRegionInfo.Ts.DxIfType = _dxSelectCombo.SelectedItem
            Else
                _prjRegionInfo.Ts.DxIfType = GlobalModule.DxIFType.TCC
            End If
        End If

        If sysDiv IsNot Nothing Then
            'Select Master for OutdoorUnit.
            Dim aac As Boolean = _prjRegionInfo.Ts.AntiCorrosion
            ' The master outdoor unit is the first fixed unit that matches region, frequency,
            ' division, the unit type chosen above and both anti-corrosion flags. Those flags are
            ' therefore assigned before this call.
            odu.Master = FixedDatas.OutdoorUnits.GetFirstFixedOutdootUnit(_prjRegionInfo.Region2nd, _
                                                                         _prjRegionInfo.Frequency, _
                                                                         sysDiv.Key, _
                                                                         _prjRegionInfo.Ts.UnitType, _
                                                                         _prjRegionInfo.Ts.AntiCorrosion, _
                                                                         _prjRegionInfo.Ts.HeavyAntiCorrosion _
                                                                         )

            'Flow selector 用単位
            If sysDiv.Is3way Then
                ' The flow selector unit is stored only for 3-way divisions. Otherwise UseFsUnit
                ' keeps its previous value.
                _prjRegionInfo.Ts.UseFsUnit = _fsUnitComboBox.SelectedItem
            End If

            ' AQHV and AERV_F2 sub-categories switch outdoor unit auto size on. Other
            ' sub-categories leave the flag as it was.
            Select Case sysDiv.SystemSubCategoryKey
                Case GlobalModule.SystemSubCategoryKeys.AQHV, GlobalModule.SystemSubCategoryKeys.AERV_F2 'AQHV
                    'Select Autosize option
                    _prjRegionInfo.Ts.OutdoorunitAutoSize = True
            End Select

            If GlobalModule.IsRefrigerantSavingRegion Then
                Dim sysType As GlobalModule.SystemTypeKeys = sysDiv.SystemCategoryKey
                'Check if the selected system uses refrigerant saving(Dependence system) to set the fields of the structure
                If _refrigerantSavingDiv.Contains(sysType) Then
                    Select Case sysType
                        Case GlobalModule.SystemTypeKeys.SHRMe
                            If _refrigerantSaveForSHRMe Then
                                _prjRegionInfo.Ts.RefrigerantSaveForSHRMe = True
                            Else
                                _prjRegionInfo.Ts.RefrigerantSaveForSHRMe = False
                            End If
                        Case Else
                            _prjRegionInfo.Ts.RefrigerantSaveForSHRMe = False
                    End Select
                End If
            End If

            ' Only one of the three pipe size down properties is written, chosen in the same order
            ' as PipeSizeDownVisibleControl uses: U-type, then R32JP, then the standard case. The
            ' other two keep their earlier values. A hidden checkbox stores False.
            If Me.PipeSizeDownVisible_Utype() Then
                If _pipeSizeDownVisible Then
                    _prjRegionInfo.Ts.PipeSizedownSMMSu = _pipeSizeDownCheckBox.Checked
                Else
                    _prjRegionInfo.Ts.PipeSizedownSMMSu = False
                End If
            ElseIf GlobalModule.AllowPipeSizeDown_R32JP(sysDiv) Then
                If _pipeSizeDownVisible Then
                    _prjRegionInfo.Ts.PipeSizeDownR32JP = _pipeSizeDownCheckBox.Checked
                Else
                    _prjRegionInfo.Ts.PipeSizeDownR32JP = False
                End If
            Else
                ' standery PipeSizedown
                If _pipeSizeDownVisible Then
                    _prjRegionInfo.Ts.PipeSizeDownSMMSeSTD = _pipeSizeDownCheckBox.Checked
                Else
                    _prjRegionInfo.Ts.PipeSizeDownSMMSeSTD = False
                End If
            End If
        End If

        ' Scans the indoor units for one that is visible, belongs to the combo's division, is sold
        ' in the project's second region and can take a PMV for that division. Any hit stops the
        ' scan.
        Dim withPMV As Boolean = False
        If _typeComboBox.SelectedItem IsNot Nothing Then
            Dim div As FixedSystemDivision = TryCast(_typeComboBox.SelectedItem, FixedSystemDivision)
            If div IsNot Nothing Then
                For Each idu As FixedIndoorUnit In FixedDatas.IndoorUnits
                    If Not idu.HideFlag AndAlso
                        idu.SystemDivisions.ContainsValue(div) AndAlso
                        idu.RegionKeys.Contains(_document.Properties.SecondRegion) AndAlso
                        idu.ConnectablePMV(div) Then
                        withPMV = True
                        Exit For
                    End If
                Next
            End If
        End If
        ' An existing VRFBDisable setting is preserved. Otherwise Dual is set only when such an
        ' indoor unit exists, and the setting is left unchanged when none does.
        If withPMV AndAlso _prjRegionInfo.Ts.PMVKitSeries <> GlobalModule.PmvSeriesKey.VRFBDisable Then
            _prjRegionInfo.Ts.PMVKitSeries = GlobalModule.PmvSeriesKey.Dual
        End If

        ' The auto size option key is reset on every OK.
        _prjRegionInfo.Ts.AutosizeOptionKey = GlobalModule.AutoSizeOptionKey.None

        ' The constructor checks exactly one of the two drawing options, depending on isDesign, so
        ' one of these branches is normally taken.
        If _singleDrawing.Checked Then
            _prjRegionInfo.Ts.FloorStructure = GlobalModule.FloorStructureKey.CommonDrawing
        ElseIf _separateDrawing.Checked Then
            _prjRegionInfo.Ts.FloorStructure = GlobalModule.FloorStructureKey.SeparateDrawing
        End If

        _prjRegionInfo.Ts.DefaultSet_LeakDetector = _leakDetectorCheck.Checked
        _prjRegionInfo.Ts.DefaultSet_BattryKit = _batteryKitCheck.Checked

        '<<<<<Rework #1457 >>>>>
        'For higt ambient Modeの選択をセット
        _prjRegionInfo.Ts.SelectHiAmbient = Me.IsHighAmbient

        ' DialogResult is set before Close so the caller sees OK. The Cancel handler uses the same
        ' order.
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Clicked the Cancel Button event.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Anti Corrosion Form CheckChanged Event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _antiCorrosionCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles _antiCorrosionCheckBox.CheckedChanged

        If sender.Equals(_antiCorrosionCheckBox) Then
            Me.ManageAntiCorrosion(Me._antiCorrosionCheckBox)
        End If

    End Sub

    ''' <summary>
    ''' DxCoil SelectedIndexChanged Event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _dxSelectCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles _dxSelectCombo.SelectedIndexChanged
        ' Changing the DX interface can change which pipe size down kinds exist, because
        ' GetSelectDxIfType feeds GetExistPipeSizeDownType. The cooling only and refrigerant
        ' saving state is therefore recomputed.
        If _dataLoading Then Exit Sub

        SetCoolingOnlyEnabled()
        HighAmbientVisibleControl()

    End Sub

    ''' <summary>
    ''' Derives an auto size option from the outdoor units sold for this division, region and cycle.
    ''' Voltage 2 splits into three-phase and single-phase flags, and voltage 1 sets pw1wo. Example:
    ''' units with voltage 2 three-phase plus voltage 1 give Three_One. Voltage 2 single-phase plus
    ''' voltage 1, with no three-phase, give One_PW1. Three-phase alone gives None.
    ''' </summary>
    Private Function GetAutosizeOption(ByVal sysDiv As FixedSystemDivision) As GlobalModule.AutoSizeOptionKey

        Dim autosizeOpt As GlobalModule.AutoSizeOptionKey = GlobalModule.AutoSizeOptionKey.None
        'Check ODU data
        Dim ext3w As Boolean = False
        Dim ext1w As Boolean = False
        Dim pw1wo As Boolean = False

        For Each odu As FixedOutdoorUnit In FixedDatas.OutdoorUnits
            If odu.RegionKeys.Contains(_document.Properties.SecondRegion) Then
                If odu.DivisionKey = sysDiv.Key AndAlso odu.Cycle.Contains(_document.Properties.Cycle) Then

                    If odu.Voltage = 2 Then '2=C200V
                        If odu.Phase = PhaseKeys.TriplePhase Then
                            ext3w = True
                        ElseIf odu.Phase = PhaseKeys.SinglePhase Then
                            ext1w = True
                        End If
                    ElseIf odu.Voltage = 1 Then
                        pw1wo = True
                    End If

                End If
            End If
        Next

        ' AndAlso binds tighter than OrElse. This reads as (ext3w And ext1w) Or (ext3w And pw1wo).
        If ext3w AndAlso ext1w OrElse ext3w AndAlso pw1wo Then
            autosizeOpt = GlobalModule.AutoSizeOptionKey.Three_One
        ElseIf ext1w Then
            If pw1wo Then
                autosizeOpt = GlobalModule.AutoSizeOptionKey.One_PW1
            End If
        End If
        Return autosizeOpt

    End Function


    Private Sub SetVisible_CoolColdAntiCorr()

        ' Both callees read the TubingSystem's data through GetSystemDivision, so nothing is done
        ' before Ts is set.
        If _prjRegionInfo.Ts IsNot Nothing Then
            SetCoolingOnlyEnabled()
            SetAntiCorrosionEnabled()
        End If
    End Sub

    ''' <summary>
    ''' Always VRF. Every product test in this class compares against this value.
    ''' </summary>
    Private Function GetSelectProdct() As GlobalModule.ProductEnum
        '本機種削除
        Return GlobalModule.ProductEnum.VRF
    End Function

    ''' <summary>
    ''' Fills the system type radios with the divisions that share the selected division's product
    ''' model and category. A division counts only when at least one visible outdoor unit and one
    ''' visible indoor unit exist for the project's frequency and second region. They are sorted by
    ''' Order. With more than one candidate the radio panel is shown. With one or none it is hidden
    ''' and all tags are cleared, so GetSystemDivision falls back to the combo.
    ''' </summary>
    Private Sub RefreshSystemTypeRadio()
        Dim selectedDiv As FixedSystemDivision = Nothing
        Dim selectedProduct As Integer = 0
        If _typeComboBox.SelectedItem IsNot Nothing Then
            If TypeOf _typeComboBox.SelectedItem Is FixedSystemDivision Then
                selectedDiv = CType(_typeComboBox.SelectedItem, FixedSystemDivision)
            Else
                selectedDiv = Nothing
            End If
        Else
            ' With nothing selected in the combo, the division already stored on the TubingSystem
            ' gives the category.
            selectedDiv = _prjRegionInfo.Ts.SystemDivision
        End If

        selectedProduct = _prjRegionInfo.Product

        ' Keyed by Order. SortedList.Add throws if two candidate divisions share an Order value.
        Dim ordList As New SortedList(Of Integer, FixedSystemDivision)
        For Each fixSys As FixedSystemDivision In FixedDatas.SystemDivisions
            If fixSys.HideFlag = False AndAlso _
               fixSys.SystemModelKey = selectedProduct AndAlso _
               fixSys.SystemCategoryKey = selectedDiv.SystemCategoryKey Then

                Dim ouaHit As Boolean = False
                For Each ou As FixedOutdoorUnit In FixedDatas.OutdoorUnits
                    If ou.HideFlag = False AndAlso _
                       ou.DivisionKey = fixSys.Key AndAlso _
                       ou.Cycle.Contains(_prjRegionInfo.Frequency) AndAlso _
                       ou.RegionKeys.Contains(_prjRegionInfo.Region2nd) Then
                        ouaHit = True
                        Exit For
                    End If
                Next

                Dim iduHit As Boolean = False
                For Each idu As FixedIndoorUnit In FixedDatas.IndoorUnits
                    ' Indoor unit key 0 is excluded, as is any unit whose own division is hidden.
                    If idu.Key <> 0 AndAlso _
                      (idu.Division.HideFlag = False AndAlso _
                       idu.HideFlag = False AndAlso _
                       idu.SystemDivisions.ContainsKey(fixSys.Key) AndAlso _
                       idu.Cycle.Contains(_prjRegionInfo.Frequency) AndAlso _
                       idu.RegionKeys.Contains(_prjRegionInfo.Region2nd) _
                       ) Then
                        iduHit = True
                        Exit For
                    End If
                Next
                If ouaHit AndAlso iduHit Then
                    ordList.Add(fixSys.Order, fixSys)
                End If
            End If
        Next

        If GlobalModule.SelectableDxRegion Then
            _radioOverDivision.Clear()
        End If

        If ordList.Count > 1 Then
            _pnlSystemType.Visible = True
            Dim idx As Integer = 0
            For Each sysdiv As FixedSystemDivision In ordList.Values
                If _radioButtonList.Count > idx Then
                    ' Each visible radio is placed 25 pixels to the right of the previous one, so
                    ' the labels can differ in width.
                    _radioButtonList(idx).Text = GlobalModule.GetSysSubCateName(sysdiv.SystemSubCategoryKey, sysdiv.SystemCategoryKey)
                    _radioButtonList(idx).Visible = True
                    _radioButtonList(idx).Tag = sysdiv

                    If idx > 0 Then
                        _radioButtonList(idx).Left = _radioButtonList(idx - 1).Right + 25
                    End If
                End If

                If GlobalModule.SelectableDxRegion AndAlso _
                   _radioButtonList.Count <= idx Then
                    _radioOverDivision.Add(sysdiv)
                End If
                idx += 1
            Next

            For i As Integer = idx To _radioButtonList.Count - 1
                _radioButtonList(idx).Tag = Nothing
                _radioButtonList(idx).Visible = False
            Next
            ' Checking the first radio raises the radio handler, which returns at once while
            ' _dataLoading is set.
            _radioButtonList(0).Checked = True
        Else
            _pnlSystemType.Visible = False

            For Each rdo As RadioButton In _radioButtonList
                rdo.Tag = Nothing
            Next
        End If

        If GlobalModule.IsRefrigerantSavingRegion Then
            ' The checkbox caption is the RefrigerantSavingR2 sub-category name for this category.
            ' For SMMSi_1 the box starts checked whenever refrigerant saving is usable there.
            _RefrigerantSavingCheckBox.Text = GlobalModule.GetSysSubCateName(GlobalModule.SystemSubCategoryKeys.RefrigerantSavingR2, selectedDiv.SystemCategoryKey)
            Dim usable As Boolean = Me.IsUsablePipeSizeDown(PipeSizeDownTypes.RefrigerantSaving)
            SetRefrigerantSavingVisible(usable)
            Select Case selectedDiv.SystemCategoryKey
                Case GlobalModule.SystemTypeKeys.SMMSi_1
                    _RefrigerantSavingCheckBox.Checked = usable
                    _refrigerantSaveForSHRMe = False
            End Select
        Else
            SetRefrigerantSavingVisible(False)
        End If
    End Sub

    ''' <summary>
    ''' Resolves the division the dialog is working on. It takes the checked radio while the radio
    ''' panel is visible, else the combo selection, else the one stored on the TubingSystem. In
    ''' refrigerant saving regions a checked refrigerant saving box then swaps the result for the
    ''' first visible division with the same model and category and sub-category
    ''' RefrigerantSavingR2. If no such division exists, the base division is kept.
    ''' </summary>
    Private Function GetSystemDivision() As FixedSystemDivision
        Dim selectedDiv As FixedSystemDivision = Nothing
        If _pnlSystemType.Visible Then
            For Each rdo As RadioButton In _radioButtonList
                If rdo.Checked Then
                    selectedDiv = TryCast(rdo.Tag, FixedSystemDivision)
                    Exit For
                End If
            Next
        Else
            selectedDiv = TryCast(_typeComboBox.SelectedItem, FixedSystemDivision)
        End If

        If selectedDiv Is Nothing Then
            selectedDiv = _prjRegionInfo.Ts.SystemDivision
        End If

        'Refrigerant Saving
        If GlobalModule.IsRefrigerantSavingRegion AndAlso _
           _RefrigerantSavingCheckBox.Checked Then
            With selectedDiv
                Dim appliedDiv As FixedSystemDivision = FixedDatas.SystemDivisions.Where( _
                Function(x As FixedSystemDivision) Not x.HideFlag _
                        AndAlso x.SystemModelKey = .SystemModelKey _
                        AndAlso x.SystemCategoryKey = .SystemCategoryKey _
                        AndAlso x.SystemSubCategoryKey = GlobalModule.SystemSubCategoryKeys.RefrigerantSavingR2).FirstOrDefault()
                If appliedDiv IsNot Nothing Then
                    selectedDiv = appliedDiv
                End If
            End With
        End If

        Return selectedDiv
    End Function

    Private Sub SetDxKitSelectVisible(ByVal vis As Boolean)
        ' Outside regions where the DX interface is selectable the panel is left as it is.
        If GlobalModule.SelectableDxRegion Then
            _pnlDXSelect.Visible = vis
            If vis Then
                'DX-Coil I/F
                RefreshDxCoilIFCombo()
            End If
        End If
    End Sub

    Private Sub InitializeSelectDxKitCombo()
        If _dxSelectCombo.Items.Count >= 1 Then
            ' A stored DxIfType of -1 means none was chosen yet, and TCC is used instead.
            If _prjRegionInfo.Ts.DxIfType = -1 Then
                _dxSelectCombo.SelectedItem = GlobalModule.DxIFType.TCC
            Else
                _dxSelectCombo.SelectedItem = _prjRegionInfo.Ts.DxIfType
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the DX interface combo. It starts from R2, TCC and TCCN and keeps a type only if
    ''' some visible indoor unit in the candidate list fits the region, frequency and current
    ''' division and accepts that DX coil. Afterwards TCC is preferred, then R2, then TCCN. The
    ''' panel is hidden when nothing remains. In high ambient mode the candidates are limited to
    ''' indoor units connectable to the high ambient outdoor divisions.
    ''' </summary>
    Private Sub RefreshDxCoilIFCombo()
        If GlobalModule.SelectableDxRegion Then
            Dim freq As Integer = _document.Properties.Cycle
            Dim area As GlobalModule.SecondRegionKeys = _document.Properties.SecondRegion
            Dim prod As GlobalModule.ProductEnum = Me.GetSelectProdct()
            Dim sysDiv As FixedSystemDivision = Me.GetSystemDivision

            If sysDiv IsNot Nothing Then
                Dim DXKit() As GlobalModule.DxIFType = {GlobalModule.DxIFType.R2, GlobalModule.DxIFType.TCC, GlobalModule.DxIFType.TCCN}
                Dim dxCount As Integer = DXKit.Length
                If FixedDatas.IndoorUnitDivisions Is Nothing OrElse _
                   FixedDatas.IndoorUnits Is Nothing OrElse _
                   prod <> GlobalModule.ProductEnum.VRF Then
                    _pnlDXSelect.Visible = False
                Else
                    _dxSelectCombo.Items.Clear()
                    _dxSelectCombo.Items.Add(GlobalModule.DxIFType.R2)
                    _dxSelectCombo.Items.Add(GlobalModule.DxIFType.TCC)
                    _dxSelectCombo.Items.Add(GlobalModule.DxIFType.TCCN)
                    ' A provisional selection at the last entry. It is stepped down while the loop
                    ' runs and replaced by the preferred type at the end. Each change raises the
                    ' DX combo handler unless loading is in progress.
                    _dxSelectCombo.SelectedIndex = dxCount - 1


                    Dim dpi As Double = HighDpiInitialize.EnvDpiPar96Dpi
                    If _pnlDXSelectDefaultPos.X < 0 AndAlso _pnlDXSelectDefaultPos.Y < 0 Then
                        _pnlDXSelectDefaultPos = _pnlDXSelect.Location
                    End If
                    If sysDiv.Is3way Then
                        ' 3-way divisions move the panel up by 45 pixels at 96 dpi, scaled by the
                        ' current dpi ratio. At 144 dpi the ratio is 1.5 and the shift is
                        ' CInt(67.5) = 68 pixels.
                        _pnlDXSelect.Location = New Point(_pnlDXSelectDefaultPos.X, _pnlDXSelectDefaultPos.Y - CInt(45.0 * dpi))
                    Else
                        _pnlDXSelect.Location = New Point(_pnlDXSelectDefaultPos.X, _pnlDXSelectDefaultPos.Y)

                    End If

                    '<<<<<Rework #1457 2019/08/16 >>>>>
                    'if selected high-ambient mode, change select order of DxkitDdc.
                    Dim haIduResult As IEnumerable(Of FixedIndoorUnit) = Nothing
                    If CanSelectHighAmbient() AndAlso _hAmbient Then
                        Dim ou As IEnumerable(Of FixedOutdoorUnit) = GetHighAmbientFixedOUList()
                        If ou IsNot Nothing AndAlso ou.Count > 0 Then

                            '<<<<<Rework #1457 2019/08/26 >>>>>
                            Dim row As List(Of FixedIndoorUnit) = New List(Of FixedIndoorUnit)

                            'OUの能力コードが１つのグループとする
                            Dim divCodeList = From odu In ou _
                            Group odu By odu.DivisionKey _
                            Into Group _
                            Select DivisionKey _
                            Order By DivisionKey

                            '能力コードでグループ分けされたODUグループ単位で繰り返し
                            For Each odDivCode As Integer In divCodeList
                                Dim groupedByCode = From fxIu As FixedIndoorUnit In FixedDatas.IndoorUnits _
                                                      Where Not fxIu.HideFlag _
                                                            AndAlso Not fxIu.SystemDivisions Is Nothing _
                                                            AndAlso Not fxIu.Division Is Nothing _
                                                            AndAlso fxIu.SystemDivisions.ContainsKey(odDivCode)

                                For Each iduItem In (From iduItem2 In groupedByCode Order By iduItem2.Key)
                                    ' An indoor unit connectable to several high ambient divisions
                                    ' is added only once.
                                    If Not row.Contains(iduItem) Then
                                        row.Add(iduItem)
                                    End If
                                Next

                            Next

                            haIduResult = From collect As FixedIndoorUnit In row Order By collect.Key
                        End If
                    End If

                    Dim iduResult As IEnumerable(Of FixedIndoorUnit) = haIduResult
                    If iduResult Is Nothing Then
                        ' Without high ambient every fixed indoor unit is considered, ordered by
                        ' Key.
                        iduResult = From collect As FixedIndoorUnit In FixedDatas.IndoorUnits Order By collect.Key
                    End If

                    ' Walks from the last type to the first so that RemoveAt(i) never shifts an
                    ' entry the loop has yet to visit.
                    For i As Integer = dxCount - 1 To 0 Step -1
                        Dim fitHit As Boolean = False
                        sysDiv = Me.GetSystemDivision
                        For Each rec As FixedIndoorUnit In iduResult
                            If Not rec.HideFlag _
                            AndAlso rec.RegionKeys.Contains(area) _
                            AndAlso rec.SystemDivisions.ContainsKey(sysDiv.Key) _
                            AndAlso rec.Cycle.Contains(freq) _
                            AndAlso rec.IsAbleDxCoil(DXKit(i), area, True) Then
                                fitHit = True
                                If _dxSelectCombo.SelectedIndex - 1 >= 0 Then
                                    _dxSelectCombo.SelectedIndex -= 1
                                Else
                                    'nop
                                End If
                                Exit For
                            End If
                        Next

                        If Not fitHit Then
                            ' After a removal the selection moves down one place, or to the first
                            ' remaining item. Example: removing TCCN while index 2 is selected
                            ' leaves index 1.
                            Dim selIdx As Integer = _dxSelectCombo.SelectedIndex
                            _dxSelectCombo.Items.RemoveAt(i)
                            If selIdx - 1 >= 0 Then
                                _dxSelectCombo.SelectedIndex = selIdx - 1
                            ElseIf _dxSelectCombo.Items.Count > 0 Then
                                _dxSelectCombo.SelectedIndex = 0
                            End If
                        End If
                    Next

                    ' With two or more kinds left, TCC wins over R2, which wins over TCCN. A
                    ' single kind is simply selected.
                    If _dxSelectCombo.Items.Count >= 2 Then
                        If _dxSelectCombo.Items.Contains(GlobalModule.DxIFType.TCC) Then
                            _dxSelectCombo.SelectedItem = GlobalModule.DxIFType.TCC
                        ElseIf _dxSelectCombo.Items.Contains(GlobalModule.DxIFType.R2) Then
                            _dxSelectCombo.SelectedItem = GlobalModule.DxIFType.R2
                        ElseIf _dxSelectCombo.Items.Contains(GlobalModule.DxIFType.TCCN) Then
                            _dxSelectCombo.SelectedItem = GlobalModule.DxIFType.TCCN
                        End If
                        _pnlDXSelect.Visible = True
                    ElseIf _dxSelectCombo.Items.Count = 1 Then
                        _dxSelectCombo.SelectedIndex = 0
                        _pnlDXSelect.Visible = True
                    ElseIf _dxSelectCombo.Items.Count <= 0 Then
                        _pnlDXSelect.Visible = False
                    End If
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns -1 where the DX interface is not selectable. Otherwise it returns TCC unless the
    ''' combo is visible, non-empty and has a selection. Control.Visible reads False while the
    ''' containing panel is hidden.
    ''' </summary>
    Private Function GetSelectDxIfType() As GlobalModule.DxIFType
        Dim dxTyp As GlobalModule.DxIFType = -1

        If GlobalModule.SelectableDxRegion Then
            If _dxSelectCombo.Visible AndAlso _
               _dxSelectCombo.Items.Count >= 1 AndAlso _
               _dxSelectCombo.SelectedItem IsNot Nothing Then
                dxTyp = _dxSelectCombo.SelectedItem
            Else
                dxTyp = GlobalModule.DxIFType.TCC 'Default
            End If
        End If

        Return dxTyp
    End Function

    ''' <summary>
    ''' 与えられたダウンタイプが使用可能かを取得
    ''' </summary>
    ''' <param name="pipeSizeDownType"></param>
    ''' <remarks></remarks>
    Private Function IsUsablePipeSizeDown(ByVal pipeSizeDownType As PipeSizeDownTypes) As Boolean

        ' Each check fails fast. Outside refrigerant saving regions, for non-VRF products or with
        ' no division, nothing is usable.
        If Not GlobalModule.IsRefrigerantSavingRegion Then Return False

        Dim prod As GlobalModule.ProductEnum = GetSelectProdct()
        If prod <> GlobalModule.ProductEnum.VRF Then Return False

        Dim diva As FixedSystemDivision = GetSystemDivision()
        If diva Is Nothing Then Return False

        Dim result As Boolean = False

        Select Case diva.SystemCategoryKey
            Case GlobalModule.SystemTypeKeys.SMMSi_1
                Dim dxType As GlobalModule.DxIFType = GetSelectDxIfType()
                ' Only SMMSi_1 asks the fixed data which sub-categories exist for the current
                ' region, frequency and DX interface.
                Dim existDiv As ExistPipeSizeDownTypes = Me.GetExistPipeSizeDownType(_prjRegionInfo.Region2nd, _prjRegionInfo.Frequency, diva, dxType)

                Select Case pipeSizeDownType
                    Case PipeSizeDownTypes.RefrigerantSaving
                        If existDiv = ExistPipeSizeDownTypes.Both Then
                            result = True
                            ' Refrigerant saving on SMMSi_1 needs both standard and refrigerant
                            ' saving combinations, and is never offered in the UK second region.
                            If _prjRegionInfo.Region2nd = GlobalModule.SecondRegionKeys.UK Then
                                result = False
                            End If
                        Else
                            result = False
                        End If
                    Case PipeSizeDownTypes.PipingSizeDown
                        Select Case existDiv
                            ' Piping size down on SMMSi_1 needs at least one kind to exist.
                            Case ExistPipeSizeDownTypes.StandardOnly, ExistPipeSizeDownTypes.RefrigerantSavingOnly, ExistPipeSizeDownTypes.Both
                                result = True
                            Case Else
                                result = False
                        End Select
                End Select

            Case GlobalModule.SystemTypeKeys.SHRMe
                Select Case pipeSizeDownType
                    Case PipeSizeDownTypes.RefrigerantSaving
                        Select Case _prjRegionInfo.Region1st
                            Case GlobalModule.FirstRegionKeys.Europe
                                Select Case _prjRegionInfo.Region2nd
                                    ' The range test uses the enum's underlying values, so it
                                    ' depends on the declaration order of SecondRegionKeys between
                                    ' GeneralEurope and Turkey.
                                    Case GlobalModule.SecondRegionKeys.GeneralEurope To GlobalModule.SecondRegionKeys.Turkey
                                        result = True
                                End Select
                            Case GlobalModule.FirstRegionKeys.Oceania
                                result = True
                            Case Else
                                result = False
                        End Select
                    Case PipeSizeDownTypes.PipingSizeDown
                        ' SHRMe never offers piping size down. Any category other than SMMSi_1 and
                        ' SHRMe leaves result False.
                        result = False
                End Select
        End Select

        Return result

    End Function

    Private Sub SetRefrigerantSavingVisible(value As Boolean)
        _RefrigerantSavingCheckBox.Visible = value
    End Sub

    ''' <summary>
    ''' Reports whether the Standard and RefrigerantSavingR2 divisions of sysdiv's category each
    ''' have a working combination. A division counts once one of its outdoor units for the region
    ''' and frequency has a usable VRF indoor unit, for any indoor division key below 1000, and that
    ''' indoor unit also lists the outdoor unit's division. Example: only the standard division has
    ''' such a pair, so the result is StandardOnly.
    ''' </summary>
    Public Function GetExistPipeSizeDownType(ByVal secRegionKey As GlobalModule.SecondRegionKeys _
        , ByVal frequencyKey As Integer, ByVal sysdiv As FixedSystemDivision _
        , ByVal dxKitIFType As GlobalModule.DxIFType) As ExistPipeSizeDownTypes

        Dim result As ExistPipeSizeDownTypes = ExistPipeSizeDownTypes.none

        If sysdiv Is Nothing Then Return result

        ' Any other sub-category returns none without scanning, even if its category has both
        ' kinds.
        Select Case sysdiv.SystemSubCategoryKey
            Case GlobalModule.SystemSubCategoryKeys.Standard, GlobalModule.SystemSubCategoryKeys.RefrigerantSavingR2
                'nop
            Case Else
                Return result
        End Select

        'シリーズ（A,B,Cコード, R1,R2シリーズ)が、標準かRSかを判断する
        Dim fxSds As IEnumerable(Of FixedSystemDivision) = FixedDatas.SystemDivisions.Where( _
                Function(fxOduDiv) fxOduDiv.SystemCategoryKey = sysdiv.SystemCategoryKey _
                                AndAlso (fxOduDiv.SystemSubCategoryKey = GlobalModule.SystemSubCategoryKeys.RefrigerantSavingR2 _
                                    OrElse fxOduDiv.SystemSubCategoryKey = GlobalModule.SystemSubCategoryKeys.Standard) _
                                AndAlso Not fxOduDiv.HideFlag)

        If fxSds Is Nothing OrElse fxSds.Count = 0 Then Return result

        Dim fxIuCodes As IEnumerable(Of FixedIndoorUnitDivision) = (From fxIuDiv As FixedIndoorUnitDivision _
                                                                    In FixedDatas.IndoorUnitDivisions _
                                                                    Where fxIuDiv.Key < 1000 _
                                                                    AndAlso Not fxIuDiv.HideFlag)

        Dim hitStandard As Boolean = False
        Dim hitRefrigerantSaving As Boolean = False

        For Each fxSd As FixedSystemDivision In fxSds
            Dim hit As Boolean = False

            Select Case fxSd.SystemSubCategoryKey
                Case GlobalModule.SystemSubCategoryKeys.Standard
                    ' Once a sub-category has been found, its remaining divisions are skipped.
                    ' When both have been found the loop stops early.
                    If hitStandard Then
                        Continue For
                    End If
                Case GlobalModule.SystemSubCategoryKeys.RefrigerantSavingR2
                    If hitRefrigerantSaving Then
                        Continue For
                    End If
            End Select

            For Each odu As FixedOutdoorUnit In FixedDatas.OutdoorUnits.Where( _
                                                Function(fxOdu) fxOdu.DivisionKey = fxSd.Key _
                                                    AndAlso fxOdu.RegionKeys.Contains(secRegionKey) _
                                                    AndAlso fxOdu.Cycle.Contains(frequencyKey) _
                                                    AndAlso Not fxOdu.HideFlag)

                For Each fxIuCode As FixedIndoorUnitDivision In fxIuCodes
                    ' The indoor unit query is fixed to AgeNumber.AW with False as its last
                    ' argument, whatever the project's age.
                    Dim ableIdus As IEnumerable(Of FixedIndoorUnit) = FixedDatas.GetUsebleVRFIndoorUnits(fxIuCode.Key, secRegionKey, frequencyKey, fxSd.Key _
                                                   , dxKitIFType, GlobalModule.AgeNumber.AW, False) _
                                                   .Where(Function(idu As FixedIndoorUnit) idu.SystemDivisions IsNot Nothing _
                                                                                           AndAlso idu.SystemDivisions.ContainsKey(odu.DivisionKey))
                    If ableIdus IsNot Nothing AndAlso ableIdus.Count <> 0 Then
                        hit = True
                        Exit For
                    End If
                Next

                If hit Then
                    Exit For
                End If
            Next

            If hit Then
                Select Case fxSd.SystemSubCategoryKey
                    Case GlobalModule.SystemSubCategoryKeys.Standard
                        hitStandard = True
                    Case GlobalModule.SystemSubCategoryKeys.RefrigerantSavingR2
                        hitRefrigerantSaving = True
                End Select
            End If

            If hitStandard And hitRefrigerantSaving Then
                Exit For
            End If
        Next

        Select Case True
            Case (Not hitStandard AndAlso Not hitRefrigerantSaving)
                result = ExistPipeSizeDownTypes.none
            Case hitStandard AndAlso hitRefrigerantSaving
                result = ExistPipeSizeDownTypes.Both
            Case hitStandard AndAlso Not hitRefrigerantSaving
                result = ExistPipeSizeDownTypes.StandardOnly
            Case Not hitStandard AndAlso hitRefrigerantSaving
                result = ExistPipeSizeDownTypes.RefrigerantSavingOnly
            Case Else
                result = ExistPipeSizeDownTypes.none
        End Select

        Return result

    End Function

    ''' <summary>
    ''' Coolingonlyチェックの表示・非表示
    ''' </summary>
    ''' <param name="isForcedExecution">読み込みフラグを無視するか</param>
    ''' <remarks></remarks>
    Private Sub SetCoolingOnlyEnabled(Optional isForcedExecution As Boolean = False)

        If isForcedExecution OrElse Not _dataLoading Then

            Dim useRsuOnly As Boolean = False

            If GlobalModule.IsRefrigerantSavingRegion Then
                Dim wasLoading As Boolean = _dataLoading
                _dataLoading = True '読み込み中のフラグをセット
                ' The refrigerant saving box is cleared before IsUsablePipeSizeDown runs.
                ' GetSystemDivision then resolves the base division instead of its
                ' RefrigerantSavingR2 variant, so usability is judged on the base division.
                _RefrigerantSavingCheckBox.Checked = False

                useRsuOnly = Me.IsUsablePipeSizeDown(PipeSizeDownTypes.RefrigerantSaving)

                ' _dataLoading is put back to the value it had on entry, so a constructor call
                ' with isForcedExecution keeps the event handlers suppressed.
                _dataLoading = wasLoading '読み込み中のフラグを戻す
            End If

            ' The user's cooling only choice is kept so it can be restored when both unit kinds
            ' exist.
            Dim isCooly = _coolOnlyCheckBox.Checked
            Dim hasCools As Boolean = False
            Dim hasHpus As Boolean = False
            If _typeComboBox.SelectedItem IsNot Nothing Then
                Dim sysDiv As FixedSystemDivision = GetSystemDivision()
                Dim prod As GlobalModule.ProductEnum = GetSelectProdct()
                If sysDiv IsNot Nothing Then
                    Dim fosQuery = From fos As FixedOutdoorUnit In FixedDatas.OutdoorUnits _
                                  Where fos.DivisionKey = sysDiv.Key _
                                    AndAlso fos.RegionKeys.Contains(_prjRegionInfo.Region2nd) _
                                    AndAlso fos.Cycle.Contains(_prjRegionInfo.Frequency) _
                                    AndAlso Not fos.HideFlag
                    If fosQuery IsNot Nothing AndAlso fosQuery.Count > 0 Then
                        Dim acOuFos = From fos As FixedOutdoorUnit In fosQuery _
                                      Where Not fos.IsLC AndAlso Not fos.IsRAC And Not fos.IsIMS
                        If acOuFos IsNot Nothing AndAlso acOuFos.Count > 0 Then
                            For Each row As FixedOutdoorUnit In acOuFos
                                ' CoolOnly and CoolOnly_with_HighEfficiency count as cooling-only units, and
                                ' every other type counts as a heat-pump unit. LC, RAC and IMS
                                ' units are ignored.
                                Select Case row.TypeEnum
                                    Case UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency
                                        hasCools = True
                                    Case UnitTypeKeys.None, UnitTypeKeys.HighHeatingMode, UnitTypeKeys.HeatRecovery
                                        hasHpus = True
                                    Case Else
                                        hasHpus = True
                                End Select
                                If hasCools AndAlso hasHpus Then
                                    Exit For
                                End If
                            Next
                        End If

                        'is Exists Cold area connectable IDU
                        Dim ColdareaIdus = From idu As FixedIndoorUnit In FixedDatas.IndoorUnits _
                                           Where idu.SystemDivisions.ContainsValue(sysDiv) _
                                             AndAlso idu.RegionKeys.Contains(_prjRegionInfo.Region2nd) _
                                             AndAlso idu.Cycle.Contains(_prjRegionInfo.Frequency) _
                                             AndAlso Not idu.HideFlag

                        For Each coldIdu As FixedIndoorUnit In ColdareaIdus
                            If coldIdu.ConnectablePMV(sysDiv) Then
                                Exit For
                            End If
                        Next
                    End If

                    ' Unlike the earlier clear, these assignments run without setting
                    ' _dataLoading. Outside loading they therefore raise the refrigerant saving
                    ' handler.
                    If GlobalModule.IsRefrigerantSavingRegion Then
                        If Not useRsuOnly Then
                            _RefrigerantSavingCheckBox.Checked = False
                            _refrigerantSaveForSHRMe = False
                            SetRefrigerantSavingVisible(False)
                        Else
                            SetRefrigerantSavingVisible(True)

                            Select Case sysDiv.SystemCategoryKey
                                Case GlobalModule.SystemTypeKeys.SMMSi_1
                                    _RefrigerantSavingCheckBox.Checked = useRsuOnly
                                    _refrigerantSaveForSHRMe = False
                                Case GlobalModule.SystemTypeKeys.SHRMe
                                    _RefrigerantSavingCheckBox.Checked = False
                                    _refrigerantSaveForSHRMe = _RefrigerantSavingCheckBox.Checked
                            End Select

                            ' When refrigerant saving is usable the category counts as having a
                            ' heat-pump option, so cooling only is never forced on.
                            If useRsuOnly Then hasHpus = True
                        End If
                    End If

                End If
            End If

            ' No cooling-only outdoor unit hides and unchecks the box. Only cooling-only units
            ' show it disabled and forced on. A mix shows it enabled with the previous state
            ' restored. Example: one CoolOnly and one HeatRecovery unit leave the box enabled and
            ' unchanged.
            If hasCools Then
                _coolOnlyCheckBox.Visible = True

                If Not hasHpus Then
                    _coolOnlyCheckBox.Enabled = False
                    _coolOnlyCheckBox.Checked = True
                Else
                    _coolOnlyCheckBox.Enabled = True
                    _coolOnlyCheckBox.Checked = isCooly
                End If

            Else
                _coolOnlyCheckBox.Visible = False
                _coolOnlyCheckBox.Checked = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets the pipe size down checkbox for the current division and returns whether it is offered.
    ''' U-type divisions always show it checked, except AQ Aero and Aero_Multi, which are shown
    ''' unchecked. Divisions allowed by AllowPipeSizeDown_R32JP show it checked. Every call resets
    ''' these two cases, and the constructor then restores the stored value. Otherwise it is shown
    ''' only in refrigerant saving regions when CanPipeSizeDown agrees.
    ''' </summary>
    Private Function PipeSizeDownVisibleControl() As Boolean


        _pipeSizeDownVisible = True

        If PipeSizeDownVisible_Utype() Then
            _pipeSizeDownCheckBox.Checked = _pipeSizeDownVisible
            _pipeSizeDownCheckBox.Visible = _pipeSizeDownVisible

            Dim sysDiv As FixedSystemDivision = Me.GetSystemDivision
            If sysDiv IsNot Nothing Then
                If sysDiv.AgeNumber = GlobalModule.AgeNumber.AQ Then
                    Select Case sysDiv.SystemCategoryKey
                        Case GlobalModule.SystemTypeKeys.Aero, GlobalModule.SystemTypeKeys.Aero_Multi
                            _pipeSizeDownCheckBox.Checked = False
                    End Select
                End If
            End If

            Return _pipeSizeDownVisible

        ElseIf GlobalModule.AllowPipeSizeDown_R32JP(GetSystemDivision()) Then
            _pipeSizeDownCheckBox.Checked = _pipeSizeDownVisible
            _pipeSizeDownCheckBox.Visible = _pipeSizeDownVisible
            Return _pipeSizeDownVisible
        Else
            'Conv  ＢＲＩＮ，Ｈ-ｓｅｒｉｅｓなど
            If Not GlobalModule.IsRefrigerantSavingRegion() Then
                _pipeSizeDownCheckBox.Hide()
            ElseIf Me.CanPipeSizeDown Then

                ' Compares visibility before and after Show. The box is unchecked only when it has
                ' just appeared, and a box that was already shown keeps its state.
                Dim boVis As Boolean = _pipeSizeDownCheckBox.Visible
                _pipeSizeDownCheckBox.Show()
                If boVis <> _pipeSizeDownCheckBox.Visible Then
                    _pipeSizeDownCheckBox.Checked = False
                End If

            Else
                _pipeSizeDownCheckBox.Hide()
            End If

            ' In this branch the cached flag follows the checkbox's actual Visible state.
            _pipeSizeDownVisible = _pipeSizeDownCheckBox.Visible

            Return _pipeSizeDownVisible
        End If

    End Function

    ''' <summary>
    ''' PipeSizeDownを設定できるか
    ''' </summary>
    ''' 
    Private Function CanPipeSizeDown() As Boolean

        If Not GlobalModule.IsRefrigerantSavingRegion() Then Return False

        Dim canDown As Boolean = False

        ' Pipe size down needs piping size down to be usable, and it is refused while refrigerant
        ' saving is visibly checked.
        If Not Me.IsUsablePipeSizeDown(PipeSizeDownTypes.PipingSizeDown) Then
            'nop
        ElseIf _RefrigerantSavingCheckBox.Visible AndAlso _RefrigerantSavingCheckBox.Checked Then
            'nop 
        Else
            canDown = True
        End If

        Return canDown

    End Function

    ''' <summary>
    ''' U-type PipeSisedown Validate
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PipeSizeDownVisible_Utype() As Boolean

        'Ref: alpha32769_cr12389 - Import simple design
        Dim sysDiv As FixedSystemDivision = Me.GetSystemDivision
        ' True only for AQ-age divisions whose category is one of the listed AERV, AHU, Aero and
        ' Aero_Multi keys. Any other age or category is not U-type.
        If sysDiv IsNot Nothing Then
            If sysDiv.AgeNumber = GlobalModule.AgeNumber.AQ Then
                Select Case sysDiv.SystemCategoryKey
                    Case GlobalModule.SystemTypeKeys.AERV, _
                         GlobalModule.SystemTypeKeys.AHU_A1, GlobalModule.SystemTypeKeys.AHU_A2, _
                         GlobalModule.SystemTypeKeys.AHU_HWS, _
                         GlobalModule.SystemTypeKeys.AHU_RZ, GlobalModule.SystemTypeKeys.AHU_SA, _
                         GlobalModule.SystemTypeKeys.AHU_SW, GlobalModule.SystemTypeKeys.Aero, GlobalModule.SystemTypeKeys.Aero_Multi
                        Return True
                End Select
            End If
        End If

        Return False

    End Function

#Region "HighAmbient"
    ''' <summary>
    ''' High Ambient Initialise
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HighAmbientInitialize()
        ' The list is cleared before adding, so it always holds exactly Basic and HighAmbient, in
        ' that order.
        _cmbDxKitDDC.Items.Clear()

        _cmbDxKitDDC.Items.Add(GlobalModule.DxkitDDCMode.Basic)
        _cmbDxKitDDC.Items.Add(GlobalModule.DxkitDDCMode.HighAmbient)
    End Sub

    ''' <summary>
    ''' HighAmbient Mode Formatの事前設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HiambientComboFormat(ByVal sender As Object, ByVal e As ListControlConvertEventArgs) Handles _cmbDxKitDDC.Format
        ' The combo holds DxkitDDCMode values, and this handler supplies their localized display
        ' text. Other values keep their default text.
        If TypeOf e.ListItem Is GlobalModule.DxkitDDCMode Then
            '名称のModeに統一
            Dim haMode As GlobalModule.DxkitDDCMode = CType(e.ListItem, GlobalModule.DxkitDDCMode)
            Select Case haMode
                Case GlobalModule.DxkitDDCMode.Basic
                    e.Value = getString("D0081F0058") 'Basicモード
                Case GlobalModule.DxkitDDCMode.HighAmbient
                    e.Value = getString("D0081F0057") 'HighAmbientモード
                Case Else

            End Select
        End If
    End Sub

    ''' <summary>
    ''' HighAmbientモード コントロールの表示を設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HighAmbientVisibleControl()
        Dim beforeVis As Boolean = _pnlDxKitDDC.Visible
        If CanSelectHighAmbient() Then
            _isHighAmbientVisible = True
        Else
            _pnlDxKitDDC.Visible = False
            _hAmbient = False
            _hAmbientDivision = Nothing
            _isHighAmbientVisible = False 'HighAmbientは表示されない
        End If

        _pnlDxKitDDC.Visible = _isHighAmbientVisible

        'Basicを自動選択
        If Not beforeVis AndAlso _isHighAmbientVisible Then
            If _cmbDxKitDDC.Items.Count = 0 Then
                HighAmbientInitialize()
            End If

            ' The flag marks the Basic selection as programmatic for handlers that test it. It is
            ' set back to False afterwards.
            _dataLoading = True 'ロード中にする
            _dxKitDDCMode = GlobalModule.DxkitDDCMode.Basic
            _cmbDxKitDDC.SelectedItem = _dxKitDDCMode
            _hAmbient = False
            _hAmbientDivision = Nothing
            _dataLoading = False

        End If
    End Sub

    ''' <summary>
    ''' High Ambient 選択が可能かを取る
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CanSelectHighAmbient() As Boolean
        ' A Nothing result and an empty result both mean high ambient cannot be chosen.
        Dim fixedOduList As IEnumerable(Of FixedOutdoorUnit) = GetHighAmbientFixedOUList()
        If fixedOduList IsNot Nothing Then
            Return fixedOduList.Count > 0
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the visible outdoor units of the current division that are sold for the project's
    ''' region and frequency and can run in high ambient mode. Their unit type must match the
    ''' cooling only checkbox. The result is Nothing rather than empty when no division or no unit
    ''' is found. The returned query is deferred, so each enumeration re-reads FixedDatas.
    ''' </summary>
    Private Function GetHighAmbientFixedOUList() As IEnumerable(Of FixedOutdoorUnit)

        'リスト作成
        Dim HaFixedOduList As New List(Of FixedOutdoorUnit)
        Dim sysDiv As FixedSystemDivision = GetSystemDivision()
        If sysDiv Is Nothing Then

            Return Nothing
        Else
            'ODUのUnitTypeを設定
            Dim unitKeyList As New List(Of UnitTypeKeys)
            ' Cooling only counts here only when its box is both visible and checked.
            If _coolOnlyCheckBox.Visible AndAlso _coolOnlyCheckBox.Checked Then
                ' Cooling only covers CoolOnly and CoolOnly_with_HighEfficiency. The heat-pump case matches the
                ' HeatPump type only, not the other heat types counted in SetCoolingOnlyEnabled.
                unitKeyList.AddRange({UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency}) '冷房のみ
            Else
                unitKeyList.Add(UnitTypeKeys.None) 'ヒートポンプ
            End If

            Dim allODU As IEnumerable(Of FixedOutdoorUnit) = (From fxODU As FixedOutdoorUnit In FixedDatas.OutdoorUnits _
                    Where Not fxODU.HideFlag _
                    AndAlso fxODU.DivisionKey = sysDiv.Key _
                    AndAlso unitKeyList.Contains(fxODU.TypeEnum) _
                    AndAlso fxODU.RegionKeys.Contains(_prjRegionInfo.Region2nd) _
                    AndAlso fxODU.Cycle.Contains(_prjRegionInfo.Frequency) _
                    AndAlso fxODU.CanSelectHighAmbient)

            If allODU Is Nothing Then
                Return Nothing
            ElseIf allODU.Count = 0 Then
                Return Nothing
            Else
                Return allODU
            End If

        End If

    End Function
    ''' <summary>
    ''' ハイアンビエント選択されたか
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsHighAmbient() As Boolean
        Dim retHaAmb As Boolean = False
        ' High ambient counts only while the panel is offered and its combo shows HighAmbient. The
        ' OK handler stores this value in SelectHiAmbient.
        If _isHighAmbientVisible Then
            If CType(_cmbDxKitDDC.SelectedItem, GlobalModule.DxkitDDCMode) = GlobalModule.DxkitDDCMode.HighAmbient Then
                retHaAmb = True
            End If
        End If
        Return retHaAmb
    End Function
#End Region

#Region "Anti Corrosion"

    '' 9560 レビュー打ち合わせにて 2017/06 にて 処理削除
    ''' <summary>
    ''' AntiCorrosion Checkboxの動作
    ''' </summary>
    ''' <param name="chkBox"></param>
    ''' <remarks></remarks>
    Private Sub ManageAntiCorrosion(ByVal chkBox As CheckBox)

    End Sub

    ''' <summary>
    ''' AntiCorrosion Formの表示制御
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetAntiCorrosionEnabled(Optional isForcedExecution As Boolean = False)

        If isForcedExecution OrElse Not _dataLoading Then

            Dim div As FixedSystemDivision = Me.GetSystemDivision

            If div Is Nothing Then
                _antiCorrosionCheckBox.Visible = False
                _antiCorrosionCheckBox.Checked = False
                Exit Sub
            End If

            If _typeComboBox.SelectedItem IsNot Nothing Then

                '現在の値を保持(選択が解除される場合があるため)
                Dim onCheck As Boolean = _antiCorrosionCheckBox.Visible AndAlso _antiCorrosionCheckBox.Checked

                Dim odus As IEnumerable(Of FixedOutdoorUnit) = Nothing

                Dim usableOdus As IEnumerable(Of FixedOutdoorUnit) = From oduFx As FixedOutdoorUnit In FixedDatas.OutdoorUnits _
                        Where oduFx.DivisionKey = div.Key _
                        AndAlso oduFx.RegionKeys.Contains(_prjRegionInfo.Region2nd) _
                        AndAlso oduFx.Cycle.Contains(_prjRegionInfo.Frequency) _
                        AndAlso Not oduFx.HideFlag

                If usableOdus IsNot Nothing AndAlso usableOdus.Count > 0 Then
                    odus = From oduFx As FixedOutdoorUnit In usableOdus _
                           Where Not oduFx.IsLC AndAlso Not oduFx.IsRAC
                End If

                Dim chkEnable As Boolean = False

                If odus IsNot Nothing Then

                    Dim res As IEnumerable(Of FixedOutdoorUnit) = Nothing

                    Dim unitKeys As New List(Of Integer) From {UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency}

                    ' A checked cooling only box keeps only CoolOnly and
                    ' CoolOnly_with_HighEfficiency units. An unchecked box keeps every other type.
                    If _coolOnlyCheckBox.Checked Then
                        If _coolOnlyCheckBox.Checked Then
                            res = odus.Where(Function(ou As FixedOutdoorUnit) unitKeys.Contains(ou.TypeEnum))
                        Else
                            res = odus
                        End If
                    Else
                        res = odus.Where(Function(ou As FixedOutdoorUnit) Not (unitKeys.Contains(ou.TypeEnum)))

                    End If

                    If res IsNot Nothing Then
                        'anti corrosion
                        chkEnable = res.Where(Function(ou As FixedOutdoorUnit) _
                                            ou.IsAntiCorrosion).Count > 0
                    End If

                End If

                If chkEnable Then
                    _antiCorrosionCheckBox.Visible = True
                    '値を代入(選択が解除される場合があるため)
                    _antiCorrosionCheckBox.Checked = onCheck

                Else
                    _antiCorrosionCheckBox.Visible = False
                    _antiCorrosionCheckBox.Checked = False
                End If
            Else
                _antiCorrosionCheckBox.Visible = False
                _antiCorrosionCheckBox.Checked = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' 冷房専用・寒冷地仕様チェックのバリデート
    ''' </summary>
    ''' <param name="chkBox"></param>
    ''' <remarks></remarks>
    Private Sub ManageCoolCold(ByVal chkBox As CheckBox)
        ' Cooling only and cold region spec exclude each other. Checking either one clears the
        ' other, and unchecking changes nothing.
        If chkBox IsNot Nothing Then
            Select Case True
                Case chkBox.Equals(_coolOnlyCheckBox)
                    If chkBox.Checked Then
                        _coldRegionSpecCheckBox.Checked = False
                    End If
                Case chkBox.Equals(_coldRegionSpecCheckBox)
                    If chkBox.Checked Then
                        _coolOnlyCheckBox.Checked = False
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' UnitTypeを取る
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCoolColdUnitType() As UnitTypeKeys

        ' Cooling only takes precedence over cold region spec. A box counts only when it is
        ' visible and checked, and None is returned otherwise.
        Dim unitT As UnitTypeKeys = UnitTypeKeys.None

        Select Case True
            Case _coolOnlyCheckBox.Visible AndAlso _coolOnlyCheckBox.Checked
                unitT = UnitTypeKeys.CoolOnly
            Case _coldRegionSpecCheckBox.Visible AndAlso _coldRegionSpecCheckBox.Checked
                unitT = UnitTypeKeys.ColdRegionSpec
            Case Else
                'nop
        End Select

        Return unitT
    End Function
#End Region

#End Region
    ''' <summary>
    ''' Consructor
    ''' </summary>
    ''' <param name="root"></param>
    ''' <param name="ts"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal root As Root, ByVal ts As TubingSystem, ByVal isDesign As Boolean)
        ' _dataLoading is raised at once so every handler fired by InitializeComponent and by the
        ' setup below returns early. It is lowered only at the end.
        MyBase.New(root, False)
        Me.StartPosition = FormStartPosition.CenterParent
        _dataLoading = True

        ' Without a document from the base dialog, the TubingSystem's own document is used.
        ' Without either, the dialog is aborted.
        If Me._document Is Nothing Then
            If ts IsNot Nothing AndAlso ts.Document IsNot Nothing Then
                Me._document = ts.Document
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Abort
                Me.Close()
            End If
        End If

        'Initialize product and region values.
        _prjRegionInfo.Ts = ts
        ' The product is fixed to VRF, matching GetSelectProdct. Region and frequency are taken
        ' once from the document's properties.
        _prjRegionInfo.Product = GlobalModule.ProductEnum.VRF
        With _prjRegionInfo
            .Region1st = ts.Document.Properties.FirstRegion
            .Region2nd = ts.Document.Properties.SecondRegion
            .Frequency = CInt(ts.Document.Properties.Cycle)
        End With


        InitializeComponent()

        'Localize for Language Resource
        initializeWindow(Me)

        ' The radio order set here is the order RefreshSystemTypeRadio fills them in. All tags
        ' start empty so GetSystemDivision ignores the radios until they are filled.
        _radioButtonList = New List(Of RadioButton)
        _radioButtonList.Add(_systemTypeStandard)
        _radioButtonList.Add(_systemType2ndRadio)
        _radioButtonList.Add(_systemType3rdRadio)
        For Each rdo As RadioButton In _radioButtonList
            rdo.Tag = Nothing
        Next

        'Initialize Dialog Status
        _pnlFloorGroupBox.Enabled = True
        ' In design mode the layout group is hidden and single drawing is chosen. Otherwise the
        ' single drawing option is hidden and separate drawing is chosen.
        If isDesign Then
            _layoutGroupBox.Hide()
            _singleDrawing.Checked = True
        Else
            _singleDrawing.Hide()
            _separateDrawing.Checked = True
        End If

        _systemNameTextBox.Text = _prjRegionInfo.Ts.SystemName


        'Initialize System Divisions
        If _prjRegionInfo.Ts.SystemDivision Is Nothing Then
            ' A TubingSystem with no division gets the configured default system key. This change
            ' stays on the object even when the dialog is cancelled.
            _prjRegionInfo.Ts.SystemDivision = FixedDatas.SystemDivisions(_prjRegionInfo.Ts.Document.AppConfig.DefaultSystem)
        End If

        Dim bProExist As Boolean = False
        Dim bScategoryExist As Boolean = False

        bScategoryExist = True

        ' Type combo candidates are the visible Standard sub-category divisions of the standard
        ' list for this product. A division is kept only when GetUsableVRFOutdoorUnit returns
        ' outdoor units. The DX type passed here comes from a combo not yet filled, so it is TCC
        ' where the DX interface is selectable and -1 otherwise.
        Dim hasPmvSysDivs = From fsd As FixedSystemDivision In FixedDatas.SystemDivisions.GetSystemTypeStandardList _
                            Where fsd.SystemModelKey = _prjRegionInfo.Product _
                            AndAlso fsd.SystemSubCategoryKey = GlobalModule.SystemSubCategoryKeys.Standard _
                            AndAlso Not fsd.HideFlag

        Dim pmvSysDivs As New List(Of FixedSystemDivision)
        For Each sysdiv As FixedSystemDivision In hasPmvSysDivs
            If bProExist AndAlso Not RootConstants.IsProMode AndAlso sysdiv.PromodeOnly Then
                Continue For
            End If
            ' With bScategoryExist set, a PromodeOnly division is skipped unless
            ' RootConstants.IsSMode is True.
            If bScategoryExist AndAlso Not RootConstants.IsSMode AndAlso sysdiv.PromodeOnly Then
                'ProMde外では表示しない
                Continue For
            End If
            Dim ous As List(Of FixedOutdoorUnit) = FixedDatas.GetUsableVRFOutdoorUnit(_prjRegionInfo.Region2nd, _
                                                                              _prjRegionInfo.Frequency, _
                                                                              sysdiv.Key, _
                                                                              Me.GetSelectDxIfType, _
                                                                              _document.AgeNumber)
            If ous IsNot Nothing AndAlso ous.Count > 0 Then
                pmvSysDivs.Add(sysdiv)
            End If

        Next

        ' When no candidate survives, the combo keeps the items it already held.
        If pmvSysDivs IsNot Nothing AndAlso pmvSysDivs.Count > 0 Then
            _typeComboBox.Items.Clear()
            _typeComboBox.Items.AddRange(pmvSysDivs.ToArray)

        End If

        If _typeComboBox.SelectedItem Is Nothing Then
            If _typeComboBox.Items.Count > 0 Then
                ' The first candidate is selected. The type combo handler returns early because
                ' loading is still in progress.
                _typeComboBox.SelectedItem = _typeComboBox.Items(0)
            Else
                _typeComboBox.SelectedIndex = -1
            End If
        End If

        'System Type Radio
        RefreshSystemTypeRadio()

        ' Forced execution is needed because _dataLoading is still True. Cooling only is settled
        ' before anti-corrosion, which filters outdoor units by the cooling only state.
        SetCoolingOnlyEnabled(True)

        SetAntiCorrosionEnabled(True)

        'Place Refrigerant Saving Control
        PipeSizeDownVisibleControl()
        ' PipeSizeDownVisibleControl has just overwritten the checkbox. The stored TubingSystem
        ' value is restored here, using the same U-type, R32JP and standard order as the OK
        ' handler.
        If PipeSizeDownVisible_Utype() Then
            _pipeSizeDownCheckBox.Checked = _prjRegionInfo.Ts.PipeSizedownSMMSu
        ElseIf GlobalModule.AllowPipeSizeDown_R32JP(GetSystemDivision()) Then
            _pipeSizeDownCheckBox.Checked = _prjRegionInfo.Ts.PipeSizeDownR32JP
        Else
            _pipeSizeDownCheckBox.Checked = _prjRegionInfo.Ts.PipeSizeDownSMMSeSTD
        End If

        'flowSelector
        FSUnitCombo_Refresh()
        ' Flow selector visibility is set after the radios, so it reflects the final resolved
        ' division.
        Dim selectedDiv As FixedSystemDivision = GetSystemDivision()

        If selectedDiv IsNot Nothing Then
            _fsPnl.Visible = selectedDiv.Is3way
        Else
            _fsPnl.Hide()
        End If

        If GlobalModule.SelectableDxRegion Then
            _dxSelectCombo.Items.Clear()
            _dxSelectCombo.Items.Add(GlobalModule.DxIFType.R2)
            _dxSelectCombo.Items.Add(GlobalModule.DxIFType.TCC)
            _dxSelectCombo.Items.Add(GlobalModule.DxIFType.TCCN)
            ' TCC, at index 1, is selected first. RefreshDxCoilIFCombo then removes unsupported
            ' kinds, and InitializeSelectDxKitCombo applies the stored DxIfType when the combo
            ' still has entries.
            _dxSelectCombo.SelectedIndex = 1

            RefreshDxCoilIFCombo()
            InitializeSelectDxKitCombo()
        End If

        '========================================================================
        'Alpha32769_【ACETool】シンプル設計(その2) PCR0012389
        'AWes1:マルチ接続可能室内機をもつ系統に対し、PMVキットを選択できるように
        Me.SetDxKitSelectVisible(True)
        'PMVまたは室内機のDDCコネクタ用アドレス(ODU)設定対象連系を出力するかの設定欄を表示するか
        HighAmbientVisibleControl()
        '==================================================================
        If ts IsNot Nothing Then
            ' The leak detector and battery kit defaults come back from the TubingSystem. The
            ' safety device group follows ts.isR32VRF rather than _isR32VRF.
            Me._leakDetectorCheck.Checked = ts.DefaultSet_LeakDetector
            Me._batteryKitCheck.Checked = ts.DefaultSet_BattryKit
            Me._safetyDeviceGroup.Visible = ts.isR32VRF
        End If


        ' From here on, user changes reach the handlers.
        _dataLoading = False
    End Sub

#Region "Member Variables"

    ''' <summary>
    ''' Nothing until the first FSUnitCombo_Refresh, which rebuilds it on each call. fsCombo_Format
    ''' tests it for Nothing before using its count.
    ''' </summary>
    Private _addMltSeries As List(Of Object)
#End Region

End Class
