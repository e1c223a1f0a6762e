' Imports indoor units for the design dialog from the first sheet of an Excel workbook, one unit
' per row below the header row, and either appends them to the units already in the grid or
' replaces those units. Each row becomes an IndoorUnit: numeric cells are converted from the
' document's display units to base units, a model is either matched by name or auto-sized from
' capacity, and fan speed, PMV and controller settings are adjusted to what that model supports.
' Rows without a model or with inconsistent group settings are then dropped with one warning. The
' remaining units go into both _documentCopy.ForDesignIndoorUnits and _iuList, and then the grid,
' combo and tree views are refreshed.
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class DesignDialog
    Inherits DialogBase

#Region "Init Object - Indoor Unit Tab"

    ''' <summary>
    ''' The user first chooses whether to keep or replace the existing units, and only then picks
    ''' the file. The whole file is read before anything in _documentCopy changes, so cancelling at
    ''' either prompt or in the file dialog leaves the document untouched.
    ''' </summary>
    Private Sub _importButton_Click(sender As Object, e As EventArgs) Handles _importButton.Click

        Dim xlsxExt As String = ".xlsx"
        Dim needCheckMultiVRF As Boolean = False
        Dim overWriteOK As Boolean = False

        ' When overWriteOK is True, the imported units are appended and nothing is cleared. If the
        ' grid holds only its fixed header rows, there is nothing to keep, so the question is
        ' skipped.
        If _iuGrid.Rows.Count = _iuGrid.Rows.Fixed Then
            overWriteOK = True
        Else
            ' Only VRF tubing systems that already hold indoor units matter here, because
            ' replacing would strip those units and so needs a second confirmation.
            For Each tubing As TubingSystem In _documentCopy.TubingSystems
                If tubing.IsVRF AndAlso tubing.IndoorUnits.Count > 0 Then
                    needCheckMultiVRF = True
                    Exit For
                End If
            Next
            ' No keeps the existing units (append). Yes replaces them, because overWriteOK stays
            ' False. Cancel aborts before any file is chosen.
            Select Case MessageBox.Show(getString("D0061M0000"), Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                Case Windows.Forms.DialogResult.No
                    overWriteOK = True
                Case Windows.Forms.DialogResult.Yes
                    ' Cancelling this second confirmation exits without changing anything.
                    If needCheckMultiVRF Then
                        If MessageBox.Show(getString("D0061M0001"), Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    End If
                Case DialogResult.Cancel
                    Exit Sub
            End Select
        End If

        Using dialog As New OpenFileDialog()
            dialog.Title = getString("D0033F0006") 'Open file dialog.
            dialog.DefaultExt = xlsxExt 'Excel
            dialog.Filter = String.Format("Excel Files (*{0})|*{0}", xlsxExt)
            If dialog.ShowDialog() = DialogResult.OK Then
                ' Parsed units are kept in sheet-row order, because the list index is turned into
                ' the row number shown in warnings.
                Dim importIUList As New List(Of IndoorUnit) 'order is index
                Dim ErrorListIndex As New List(Of Integer)
                ' The workbook must be opened before Sheets is read. The Finally block closes it
                ' even if a cell read throws partway through.
                Dim reportBook As New Belnedex.ExBook.EC.ReportBook(dialog.FileName, "")
                reportBook.Open()
                Try
                    Dim excelSheet As Belnedex.ExBook.EC.ExSheet = reportBook.ExBook.Sheets(0)
                    ' Row 0 is skipped as the header. Columns are read by zero-based index: 0 is
                    ' the division name, 1 the auto-size mark, 2 the model name, 3 the unit name
                    ' and 6 to 8 the capacities. If PageRows is 1 or less, no rows are read.
                    For j As Integer = 1 To excelSheet.PageRows - 1
                        Dim pIU As New IndoorUnit(Nothing, 0)
                        Dim modelName As String = "" '(model)
                        ' Defaults are applied before any cell is read, so fields that are left
                        ' blank or skipped for this row keep their default values.
                        SetDefaultAppConfigTemp(pIU)
                        ' Capacities are converted from the display unit to the base unit and
                        ' rounded to two decimals away from zero; for example, a converted 3.125
                        ' becomes 3.13.
                        pIU.RequiredCooling = Math.Round(_document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Capacity, GetValueDecimal(excelSheet, j, 6)), 2, MidpointRounding.AwayFromZero)
                        pIU.RequiredSensible = Math.Round(_document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Capacity, GetValueDecimal(excelSheet, j, 7)), 2, MidpointRounding.AwayFromZero)
                        pIU.RequiredHeating = Math.Round(_document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Capacity, GetValueDecimal(excelSheet, j, 8)), 2, MidpointRounding.AwayFromZero)

                        modelName = excelSheet.GetValueByAddress(j, 1).ToString()
                        ' A check mark in column 1 means the model is auto-sized from capacity.
                        ' Any other content, including an empty cell, means the model name in
                        ' column 2 is used as given.
                        pIU.ExclideAutoSize = modelName <> "✓"

                        If pIU.ExclideAutoSize Then
                            modelName = excelSheet.GetValueByAddress(j, 2).ToString()
                            For Each fIU As FixedIndoorUnit In FixedDatas.IndoorUnits
                                ' Only the first visible, non-ERV VRF model whose region list
                                ' contains the project's second region and whose name matches
                                ' exactly is taken. If none matches, Master stays Nothing and the
                                ' row is rejected later under columns 1,2,3.
                                If fIU.Division IsNot Nothing AndAlso Not fIU.Division.HideFlag _
                                    AndAlso fIU.Division.CategoryKey <> IndoorUnitCategoryKeys.ERV _
                                    AndAlso fIU.Division.IsVRF AndAlso fIU.RegionKeys.Contains(_documentCopy.Properties.SecondRegion) _
                                    AndAlso fIU.ModelName = modelName Then
                                    pIU.Master(False) = fIU
                                    pIU.MasterDivision = fIU.Division
                                    pIU.SetProjectDefaultFanSpeed(_document)
                                    Exit For
                                End If
                            Next
                        Else
                            'SHC factor is calculated by WB temperature (cooling) and DB temperature (cooling).
                            Dim shcFactor As Decimal = Model.ConvertValue.ShcFactor(_documentCopy.AppConfig.FirstRegiron, pIU.Temperature.WB.Cooling, pIU.Temperature.DB.Cooling)

                            'Automatically select the minimum capacity model name that satisfies the conditions (capacity and temperature).
                            modelName = excelSheet.GetValueByAddress(j, 0).ToString()

                            ' With no active system, the search runs with Nothing as the system
                            ' division.
                            Dim vSystemDivision As FixedSystemDivision = Nothing
                            If _documentCopy.ActiveSystem IsNot Nothing Then
                                vSystemDivision = _documentCopy.ActiveSystem.SystemDivision
                            End If
                            ' Column 0 is compared with each division's ToString text. Only the
                            ' first visible, non-ERV VRF division that matches is searched, and
                            ' the loop ends there whether or not a model was found.
                            For Each fDivision As FixedIndoorUnitDivision In FixedDatas.IndoorUnitDivisions
                                If Not fDivision.HideFlag AndAlso fDivision.CategoryKey <> IndoorUnitCategoryKeys.ERV AndAlso _
                                   fDivision.IsVRF AndAlso fDivision.ToString = modelName Then
                                    ' The three converted capacities and the SHC factor are passed
                                    ' to the search. The SHC factor was computed from the
                                    ' temperatures pIU holds at this point, which are those left
                                    ' by SetDefaultAppConfigTemp, because the row's own
                                    ' temperatures in columns 17 to 19 are applied further down.
                                    Dim listIU As List(Of FixedIndoorUnit) = FixedIndoorUnits.GetNextMinimumCapacity(_documentCopy.AppConfig.SecondRegion, fDivision.Key, CInt(_documentCopy.Properties.Cycle), _
                                                                                                                     pIU.RequiredCooling, pIU.RequiredSensible, pIU.RequiredHeating, shcFactor, vSystemDivision, False, 0, 0)
                                    ' An empty result leaves Master as Nothing, and the row is
                                    ' rejected during validation.
                                    If listIU.Count <= 0 Then
                                        Exit For
                                    Else
                                        pIU.Master(False) = listIU(0)
                                        pIU.MasterDivision = fDivision
                                        pIU.SetProjectDefaultFanSpeed(_document)
                                    End If
                                    Exit For
                                End If
                            Next
                        End If
                        ' An empty unit name is filled in later by auto-naming when AutoNamingIU
                        ' is on.
                        pIU.UnitName = excelSheet.GetValueByAddress(j, 3).ToString()
                        pIU.GroupName = excelSheet.GetValueByAddress(j, 9).ToString()
                        pIU.GroupControl = GroupControlStats.NONE
                        ' modelName is reused as a scratch string for column 10. The group control
                        ' is set only when the text exactly matches an enum member name; otherwise
                        ' it stays NONE.
                        modelName = excelSheet.GetValueByAddress(j, 10).ToString()
                        For Each rValue As GroupControlStats In [Enum].GetValues(GetType(GroupControlStats))
                            If modelName = [Enum].GetName(GetType(GroupControlStats), rValue) Then
                                pIU.GroupControl = rValue
                                Exit For
                            End If
                        Next

                        ' At this point _iuList still holds the units that were in the grid before
                        ' this import. ONOFFANDFAN is downgraded to FAN when the group name equals
                        ' the unit name of one of those existing units.
                        If pIU.GroupControl = GroupControlStats.ONOFFANDFAN AndAlso _iuList.Where(Function(iu) iu.UnitName = pIU.GroupName).Any Then
                            pIU.GroupControl = GroupControlStats.FAN
                        End If
                        ' Pipe length, equivalent length and elevation (columns 11 to 13) use the
                        ' length conversion and the same two-decimal rounding as the capacities.
                        pIU.ForDesignPipeLength = Math.Round(_document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Length, GetValueDecimal(excelSheet, j, 11)), 2, MidpointRounding.AwayFromZero)
                        pIU.ForDesignEquivalentLength = Math.Round(_document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Length, GetValueDecimal(excelSheet, j, 12)), 2, MidpointRounding.AwayFromZero)
                        pIU.Elevation = Math.Round(_document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Length, GetValueDecimal(excelSheet, j, 13)), 2, MidpointRounding.AwayFromZero)

                        ' Column 14 uses the same check-mark test as column 1.
                        modelName = excelSheet.GetValueByAddress(j, 14).ToString()
                        pIU.PMVConnect = modelName = "✓"

                        pIU.PMVElevation = Math.Round(_document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Length, GetValueDecimal(excelSheet, j, 15)), 2, MidpointRounding.AwayFromZero)
                        ' Once a model is known, its PMV capability overrides the sheet. A
                        ' connectable model always gets PMVConnect set to True. A model that
                        ' cannot connect gets False, and its PMV elevation is reset to 0.
                        If pIU.Master(False) IsNot Nothing Then
                            If pIU.Master(False).ConnectablePMV(Nothing) Then
                                If pIU.PMVConnect = False Then
                                    pIU.PMVConnect = True
                                End If
                            Else
                                pIU.PMVConnect = False
                                pIU.PMVElevation = 0
                            End If
                        End If


                        ' Column 16 is read unless the model reports zero fan speeds. A name that
                        ' matches no enum member leaves the fan speed set earlier by
                        ' SetProjectDefaultFanSpeed or by the defaults.
                        If pIU.Master(False) Is Nothing OrElse pIU.Master(False).FanSpeeds <> 0 Then
                            modelName = excelSheet.GetValueByAddress(j, 16).ToString()
                            For Each rValue As FanSpeeds In [Enum].GetValues(GetType(FanSpeeds))
                                If modelName = [Enum].GetName(GetType(FanSpeeds), rValue) Then
                                    pIU.FanSpeed = rValue
                                    Exit For
                                End If
                            Next
                            ' The chosen speed is clamped to the model's number of speeds. For
                            ' example, a 3-speed model turns MEDIUM2 into MEDIUM1 and HIGH into
                            ' MEDIUM3, and a 2-speed model turns MEDIUM2, MEDIUM3 or HIGH into
                            ' MEDIUM1.
                            If pIU.Master(False) IsNot Nothing Then
                                If pIU.Master(False).FanSpeeds = 3 Then
                                    If pIU.FanSpeed = FanSpeeds.MEDIUM2 Then
                                        pIU.FanSpeed = FanSpeeds.MEDIUM1
                                    ElseIf pIU.FanSpeed = FanSpeeds.HIGH Then
                                        pIU.FanSpeed = FanSpeeds.MEDIUM3
                                    End If
                                Else
                                    If pIU.Master(False).FanSpeeds = 2 Then
                                        If pIU.FanSpeed = FanSpeeds.MEDIUM2 OrElse pIU.FanSpeed = FanSpeeds.MEDIUM3 OrElse pIU.FanSpeed = FanSpeeds.HIGH Then
                                            pIU.FanSpeed = FanSpeeds.MEDIUM1
                                        End If
                                    ElseIf pIU.Master(False).FanSpeeds = 1 OrElse pIU.Master(False).FanSpeeds = 0 Then
                                        pIU.FanSpeed = FanSpeeds.MEDIUM1
                                    End If
                                End If
                            End If
                        End If
                        ' Blank temperature cells keep their defaults. DB (column 17) and WB
                        ' (column 18) are converted from the display temperature unit, while RH
                        ' (column 19) is only rounded. All three are stored as text with one
                        ' decimal; for example, 26.35 becomes "26.4".
                        If Not String.IsNullOrWhiteSpace(excelSheet.GetValueByAddress(j, 17).ToString()) Then
                            Dim temp As Decimal = Math.Round(_document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, GetValueDecimal(excelSheet, j, 17)), 1, MidpointRounding.AwayFromZero)
                            pIU.Temperature.DB.Cooling = temp.ToString("0.0")
                        End If
                        If Not String.IsNullOrWhiteSpace(excelSheet.GetValueByAddress(j, 19).ToString()) Then
                            Dim temp As Decimal = Math.Round(GetValueDecimal(excelSheet, j, 19), 1, MidpointRounding.AwayFromZero)
                            pIU.Temperature.RH.Cooling = temp.ToString("0.0")
                        End If

                        If Not String.IsNullOrWhiteSpace(excelSheet.GetValueByAddress(j, 18).ToString()) Then
                            Dim temp As Decimal = Math.Round(_document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, GetValueDecimal(excelSheet, j, 18)), 1, MidpointRounding.AwayFromZero)
                            pIU.Temperature.WB.Cooling = temp.ToString("0.0")
                        End If
                        ' Air volume (column 20) and static pressure (column 21) are read only for
                        ' duct-calculation units, and they are stored without rounding.
                        If pIU.DuctCalc Then
                            Dim rq As Decimal = 0
                            rq = _document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.AirVolume, GetValueDecimal(excelSheet, j, 20))
                            pIU.RequireAirVolume = rq

                            rq = _document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.StaticPressure, GetValueDecimal(excelSheet, j, 21))
                            pIU.RequireStaticPressure = rq
                        End If
                        'controller
                        If _document.AppConfig.DefaultRemoteController IsNot Nothing Then
                            ' The default remote controller is attached only when the model lists
                            ' it. If the model lists no controllers at all, the division's
                            ' RemoteControllersNew list decides instead.
                            Dim rc As FixedRemoteController = _document.AppConfig.DefaultRemoteController
                            If pIU.Master(False) IsNot Nothing AndAlso pIU.MasterDivision IsNot Nothing Then
                                If pIU.Master(False).RemoteControllers(Nothing).Any Then
                                    If pIU.Master(False).RemoteControllers(Nothing).ContainsValue(rc) Then
                                        pIU.RemoteControllers.Add(rc)
                                    End If
                                ElseIf pIU.MasterDivision.RemoteControllersNew.Any AndAlso pIU.MasterDivision.RemoteControllersNew.ContainsValue(rc) Then
                                    pIU.RemoteControllers.Add(rc)
                                End If
                            End If
                        End If
                        ' Every row is added, even one without a model, because filtering happens
                        ' after the workbook is closed.
                        importIUList.Add(pIU)
                    Next
                Finally
                    reportBook.Close()
                End Try
                ' This count still includes rows that will fail validation, so the else branch
                ' runs only when the sheet had no data rows.
                If importIUList.Count > 0 Then
                    Dim warningdata As New List(Of String)
                    Dim message5ForUtility As String = "Line {0} Of {1} line"
                    Dim indexMessage As Integer = 0
                    Dim getDataLowIndex As New List(Of IndoorUnit)
                    For i As Integer = 0 To importIUList.Count - 1
                        Dim evalue As IndoorUnit = importIUList(i)
                        indexMessage = i + 2
                        ' A unit is rejected when no model or division could be resolved from
                        ' columns 1 to 3.
                        If evalue.Master(False) Is Nothing OrElse evalue.MasterDivision Is Nothing Then
                            warningdata.Add(String.Format(message5ForUtility, indexMessage.ToString(), "1,2,3"))
                            getDataLowIndex.Add(evalue)
                        Else
                            Dim checkData As Boolean = False
                            If ErrorListIndex.Contains(i) Then
                                warningdata.Add(String.Format(message5ForUtility, indexMessage.ToString(), "5,6"))
                                checkData = True
                            End If
                            ' A group control without a group name, or a group name without a
                            ' group control, causes the row to be rejected.
                            If evalue.GroupControl <> GroupControlStats.NONE AndAlso evalue.GroupName.Length = 0 Then
                                warningdata.Add(String.Format(message5ForUtility, indexMessage.ToString(), "10,11"))
                                checkData = True
                            End If
                            If evalue.GroupControl = GroupControlStats.NONE AndAlso evalue.GroupName.Length > 0 Then
                                warningdata.Add(String.Format(message5ForUtility, indexMessage.ToString(), "10,11"))
                                checkData = True
                            End If
                            If Not evalue.Master(False).ConnectablePMV(Nothing) AndAlso evalue.PMVConnect Then
                                warningdata.Add(String.Format(message5ForUtility, indexMessage.ToString(), "15"))
                                checkData = True
                            End If
                            If Not evalue.PMVConnect AndAlso evalue.PMVElevation > 0 Then
                                warningdata.Add(String.Format(message5ForUtility, indexMessage.ToString(), "15,16"))
                                checkData = True
                            End If
                            If checkData Then
                                getDataLowIndex.Add(evalue)
                            End If
                        End If
                    Next
                    ' Rejected units are removed only after the indexed loop, so the indices used
                    ' for line numbers do not shift while it runs.
                    For Each dv As IndoorUnit In getDataLowIndex
                        importIUList.Remove(dv)
                    Next
                    ' A single fixed message is shown when any row was rejected.
                    If warningdata.Count > 0 Then
                        Dim sbWarning As New System.Text.StringBuilder

                        sbWarning.Append(getString("D0061M0002"))
                        MessageBox.Show(sbWarning.ToString(), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    ' Each group name used by a kept unit is added to the document's group list if
                    ' it is not there yet.
                    For Each iuValue As IndoorUnit In importIUList
                        If Not String.IsNullOrEmpty(iuValue.GroupName) Then
                            If Not _documentCopy.IndoorUnitGroups.ContaintsName(iuValue.GroupName) Then
                                _documentCopy.IndoorUnitGroups.AddNewName(iuValue.GroupName)
                            End If
                        End If
                    Next
                    ' In replace mode, the existing units are removed from the grid list, from the
                    ' design list and from every VRF tubing system before the imported units are
                    ' added.
                    If Not overWriteOK Then
                        _iuList.Clear()
                        _documentCopy.ForDesignIndoorUnits.Clear()

                        For Each tubing As TubingSystem In _documentCopy.TubingSystems
                            If tubing.IsVRF Then
                                ' The loop runs backwards so that each removal does not shift the
                                ' indices still to be visited.
                                For i As Integer = tubing.IndoorUnits.Count - 1 To 0 Step -1
                                    Dim iu As IndoorUnit = tubing.IndoorUnits.ItemAt(i)
                                    tubing.IndoorUnits.Remove(iu)
                                Next
                            End If
                        Next
                    End If
                    ' Each kept unit is added to both the document copy and the grid's list.
                    For Each iuValue As IndoorUnit In importIUList
                        _documentCopy.ForDesignIndoorUnits.Add(iuValue)
                        _iuList.Add(iuValue)
                    Next

                    ' Auto-naming runs over the whole _iuList, so every unit with an empty name
                    ' gets one, whether it was imported or kept.
                    If _document IsNot Nothing AndAlso _document.AppConfig.AutoNamingIU Then
                        For Each item As IndoorUnit In _iuList
                            If item.UnitName = "" Then
                                item.UnitName = item.AutoNaming(True, "", _document.AppConfig, _iuList)
                            End If
                        Next
                    End If

                    ' The views are refreshed only after both lists are final.
                    RefreshIuGrid(False)
                    RefreshComboIuGrid()
                    RefreshComboTree()
                Else
                    ' This message is shown when the sheet has no data rows below the header.
                    MessageBox.Show(getString("D0061M0003"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        End Using
    End Sub


#End Region

End Class
