' Writes the dialog's choices into the document's active tubing system, replacing its outdoor and
' indoor units rather than merging with them. The outdoor model comes from the Tag of the outdoor
' grid. The indoor models and their quantities come from every enabled grid in grids, read in
' blocks of _unitRows rows. Pipe-length, sizing and row settings are then copied from the dialog
' controls.
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports MultiLanguageUtility
Imports C1.Win.C1FlexGrid

Partial Public Class SelectIndoorUnitDialog
    Inherits DialogBase

    ''' <summary>
    ''' Save the selected model/qty to the system
    ''' </summary>
    Private Sub SaveData(Optional ByVal ptn As PipingPattern = PipingPattern.Periferal)

        ' Leaves the system untouched when no outdoor model has been chosen, because nothing has
        ' been cleared yet at this point.
        If _outdoorunitC1FlexGrid.Tag Is Nothing OrElse Not TypeOf _outdoorunitC1FlexGrid.Tag Is FixedOutdoorUnit Then
            Return
        End If

        Dim tbs As TubingSystem = MyBase._document.ActiveSystem
        tbs.PipingPattern = ptn

        'Delete existing OC
        tbs.OutdoorUnits.Clear()

        'Add selected OC
        Dim ouModel As FixedOutdoorUnit = CType(_outdoorunitC1FlexGrid.Tag, FixedOutdoorUnit)

        ' A set model expands into one outdoor unit for each non-null SetUnit1 to SetUnit5. Every
        ' unit takes the set's Division, and the set itself is kept on the system.
        If ouModel.SetFlag = True Then

            tbs.SetOutdoorUnit = ouModel

            If ouModel.SetUnit1 IsNot Nothing Then
                Dim ouNewModel As OutdoorUnit = tbs.OutdoorUnits.Add
                ouNewModel.Master = ouModel.SetUnit1
                ouNewModel.MasterDivision = ouModel.Division
                ' Only the unit from SetUnit1 is marked as primary.
                ouNewModel.IsPrimary = True
            End If

            If ouModel.SetUnit2 IsNot Nothing Then
                Dim ouNewModel As OutdoorUnit = tbs.OutdoorUnits.Add
                ouNewModel.Master = ouModel.SetUnit2
                ouNewModel.MasterDivision = ouModel.Division

            End If

            If ouModel.SetUnit3 IsNot Nothing Then
                Dim ouNewModel As OutdoorUnit = tbs.OutdoorUnits.Add
                ouNewModel.Master = ouModel.SetUnit3
                ouNewModel.MasterDivision = ouModel.Division
            End If

            If ouModel.SetUnit4 IsNot Nothing Then
                Dim ouNewModel As OutdoorUnit = tbs.OutdoorUnits.Add
                ouNewModel.Master = ouModel.SetUnit4
                ouNewModel.MasterDivision = ouModel.Division
            End If

            If ouModel.SetUnit5 IsNot Nothing Then
                Dim ouNewModel As OutdoorUnit = tbs.OutdoorUnits.Add
                ouNewModel.Master = ouModel.SetUnit5
                ouNewModel.MasterDivision = ouModel.Division
            End If

            'connection already calc
            tbs.Connection.RefreshOutdoorUnitConnectionTubes()
        Else
            ' A model that is not a set becomes a single outdoor unit.
            Dim ouNewModel As OutdoorUnit = tbs.OutdoorUnits.Add
            ouNewModel.Master = ouModel
            ouNewModel.MasterDivision = ouModel.Division
        End If

        'Delete existing IC
        tbs.IndoorUnits.Clear()

        'Add selected ICs
        'Add only ICs that has Qty
        For Each flexGrid As C1.Win.C1FlexGrid.C1FlexGrid In grids

            'continue that grid whichis disabled
            If Not flexGrid.Enabled Then Continue For

            ' Each product takes up _unitRows rows, and i is the first row of each block. For
            ' example, with Rows.Fixed = 1 and _unitRows = 3, i is 1, 4, 7 and the quantities are
            ' read from rows 3, 6, 9.
            For i As Integer = flexGrid.Rows.Fixed To flexGrid.Rows.Count - 1 Step _unitRows

                'Is check PMV included
                Dim IsIncludePMV As Boolean = False

                ' The PMV check on a block's first row applies to every model column in that
                ' block.
                If flexGrid.GetCellCheck(i, ColKeys.PMV) = CheckEnum.Checked Then
                    IsIncludePMV = True
                End If

                For z As Integer = ColKeys.Capacity To flexGrid.Cols.Count - 1

                    ' The model for each column is stored as user data on the block's first row.
                    ' Cells without a FixedIndoorUnit are skipped.
                    Dim icModel As Object = flexGrid.GetUserData(i, z)

                    If icModel Is Nothing OrElse Not TypeOf icModel Is FixedIndoorUnit Then
                        Continue For
                    End If

                    Dim QtyValue As Integer = 0
                    Dim qtyText As String = ""
                    If flexGrid(i + _unitRows - 1, z) IsNot Nothing Then
                        qtyText = flexGrid(i + _unitRows - 1, z).ToString
                    End If

                    ' Blank, non-numeric, zero or negative quantities add nothing. A quantity of 3
                    ' adds three separate indoor units of the same model.
                    If Integer.TryParse(qtyText, QtyValue) = True AndAlso
                       QtyValue > 0 Then

                        For p As Integer = 1 To QtyValue
                            Dim icNewModel As IndoorUnit = tbs.IndoorUnits.Add
                            icNewModel.Master = CType(icModel, FixedIndoorUnit)
                            icNewModel.MasterDivision = CType(icModel, FixedIndoorUnit).Division
                            ' The order is the collection count after the add, so units are
                            ' numbered 1, 2, 3 across all grids in the order they were added.
                            icNewModel.Order = tbs.IndoorUnits.Count
                            icNewModel.IsAutomaticElevation = True

                            If IsIncludePMV Then
                                ' A kit is created only when the model reports it can take a PMV
                                ' for the outdoor model's division. The kit and the unit are
                                ' linked in both directions.
                                If icNewModel.Master.ConnectablePMV(ouModel.Division) Then
                                    Dim newPmvKit As PmvKit = tbs.PMVKits.Add
                                    newPmvKit.OwnerIndoorUnit = icNewModel
                                    icNewModel.PMVConnect = True
                                End If
                            End If

                        Next

                    End If


                Next
            Next
        Next

        tbs.UnitType = Me._changeEfficiency

        tbs.AutosizeOptionKey = _autoSizeOptionKey
        ' CInt rounds the control's value to the nearest integer.
        tbs.UnitPerLow = CInt(TextTools.GetNumValue(_unitPerRowNumericUpDown, False))

        ' Lengths are converted from the display unit to the base unit. The mode that is not
        ' selected is zeroed, and if neither button is checked the stored lengths are left as they
        ' were.
        If _pipeLengthAutoRadioButton.Checked Then

            tbs.AutomaticFarthestPipeLength = _unitSet.UnitToBaseUnit(PhysicalUnitType.Length, TextTools.GetNumValue(_autoFarthestNumericUpDown, False))
            tbs.ManualMainPipeLength = 0
            tbs.ManualBranchngPipeLength = 0
            tbs.ManualIndoorUnitConnectPipeLength = 0

        ElseIf _pipeLengthManualRadioButton.Checked Then

            tbs.AutomaticFarthestPipeLength = 0
            tbs.ManualMainPipeLength = _unitSet.UnitToBaseUnit(PhysicalUnitType.Length, TextTools.GetNumValue(_manualMainNumericUpDown, False))
            tbs.ManualBranchngPipeLength = _unitSet.UnitToBaseUnit(PhysicalUnitType.Length, TextTools.GetNumValue(_manualBranchingNumericUpDown, False))
            tbs.ManualIndoorUnitConnectPipeLength = _unitSet.UnitToBaseUnit(PhysicalUnitType.Length, TextTools.GetNumValue(_manualIndoorunitNumericUpDown, False))

        End If

        ' The operation mode is set to the same fixed key whatever the dialog shows.
        tbs.OperationMode = OperationModeKeys.OperationModeTypeAllRefrigerationTotalHeatExchange

    End Sub

End Class
