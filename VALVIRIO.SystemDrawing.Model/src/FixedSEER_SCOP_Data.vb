''' <summary>
''' Holds one row of fixed seasonal cooling and heating performance data for an outdoor unit paired
''' with an indoor-unit group, and a collection that loads every such row from the "SEER_SCOP_Data"
''' table of an XML data set and keys it as OutdoorKey * 1000 + IudGroupKey. ReadFieldXML fills an
''' item from a DataRow, and GetData resolves a TubingSystem to one item. Normally it finds the
''' stored row whose OutdoorKey and IudGroupKey match the system's outdoor master and indoor group.
''' For free-combination or free-preset systems in Group05, it instead builds a new, unstored item
''' through CalcFreeCombiOu, which sums capacities over the system's outdoor units and averages
''' efficiencies weighted by capacity code. GetData also resets and exposes a majority indoor
''' division through MajorityType, so that value only makes sense when read after a GetData call.
''' </summary>
<Serializable>
Public Class FixedSEER_SCOP_Data
    Inherits DataFixedKeyObjectItemBase(Of FixedSEER_SCOP_Datas, Integer, FixedSEER_SCOP_Data)

    ''' <summary>
    ''' Together with _iudGroupKey this identifies the stored row; the collection's key is built
    ''' from these two values. CalcFreeCombiOu never sets it, so a computed item keeps 0 here.
    ''' </summary>
    Protected _outdoorKey As Integer = 0
    Protected _iudGroupKey As Integer = 0
    ''' <summary>
    ''' Capacity-type values (Pdesign, Prated, Pdc, Pdh, mode and backup values) are added up across
    ''' outdoor units in CalcFreeCombiOu, not averaged.
    ''' </summary>
    Protected _pdesign_C As Decimal = Decimal.Zero
    Protected _prated As Decimal = Decimal.Zero
    Protected _pdesign_HA As Decimal = Decimal.Zero
    ''' <summary>
    ''' The etasc and etash fields hold percentages: ReadFieldXML multiplies the stored fraction by
    ''' 100, and CalcFreeCombiOu produces the same scale.
    ''' </summary>
    Protected _etasc_A As Decimal = Decimal.Zero
    Protected _etasc_C As Decimal = Decimal.Zero
    Protected _etasc_W As Decimal = Decimal.Zero
    ''' <summary>
    ''' Of the SEER and SCOP variants, only SEER_A and SCOP_A are recomputed for free combinations;
    ''' the C, H and W values stay at zero on a computed item.
    ''' </summary>
    Protected _seer_A As Decimal = Decimal.Zero
    Protected _seer_C As Decimal = Decimal.Zero
    Protected _seer_H As Decimal = Decimal.Zero
    Protected _etash_A As Decimal = Decimal.Zero
    Protected _etash_C As Decimal = Decimal.Zero
    Protected _etash_W As Decimal = Decimal.Zero
    Protected _scop_A As Decimal = Decimal.Zero
    Protected _scop_C As Decimal = Decimal.Zero
    Protected _scop_W As Decimal = Decimal.Zero
    ''' <summary>
    ''' Cooling values at the four rating points are read per row; for free combinations the Pdc
    ''' values are summed and the EERd values are capacity-code weighted averages.
    ''' </summary>
    Protected _pdc_35 As Decimal = Decimal.Zero
    Protected _pdc_30 As Decimal = Decimal.Zero
    Protected _pdc_25 As Decimal = Decimal.Zero
    Protected _pdc_20 As Decimal = Decimal.Zero
    Protected _eerd_35 As Decimal = Decimal.Zero
    Protected _eerd_30 As Decimal = Decimal.Zero
    Protected _eerd_25 As Decimal = Decimal.Zero
    Protected _eerd_20 As Decimal = Decimal.Zero
    ''' <summary>
    ''' Heating values at the rating points. CalcFreeCombiOu aggregates every one except _pdhMinus15
    ''' and _copd_Minus15, which stay zero on a computed item.
    ''' </summary>
    Protected _pdh_Minus7 As Decimal = Decimal.Zero
    Protected _pdh_2 As Decimal = Decimal.Zero
    Protected _pdh_7 As Decimal = Decimal.Zero
    Protected _pdh_12 As Decimal = Decimal.Zero
    Protected _pdh_biv As Decimal = Decimal.Zero
    Protected _pdh_OL As Decimal = Decimal.Zero
    Protected _pdhMinus15 As Decimal = Decimal.Zero
    Protected _copd_Minus7 As Decimal = Decimal.Zero
    Protected _copd_2 As Decimal = Decimal.Zero
    Protected _copd_7 As Decimal = Decimal.Zero
    Protected _copd_12 As Decimal = Decimal.Zero
    Protected _copd_biv As Decimal = Decimal.Zero
    Protected _copd_OL As Decimal = Decimal.Zero
    Protected _copd_Minus15 As Decimal = Decimal.Zero
    Protected _mode_off As Decimal = Decimal.Zero
    Protected _mode_standby As Decimal = Decimal.Zero
    Protected _mode_thermo_off As Decimal = Decimal.Zero
    Protected _mode_crankcase As Decimal = Decimal.Zero
    Protected _backupHeat As Decimal = Decimal.Zero
    ''' <summary>
    ''' String and remaining decimal descriptors are only filled by ReadFieldXML; a computed
    ''' free-combination item leaves them at their empty or zero defaults.
    ''' </summary>
    Protected _ouHeatExchanger As String = ""
    Protected _iuHeatExchanger As String = ""
    Protected _type As String = ""
    Protected _compDriver As String = ""
    Protected _cdC_Cool As Decimal = Decimal.Zero
    Protected _energyInput As String = ""
    Protected _tbiv As Decimal = Decimal.Zero
    Protected _tol As Decimal = Decimal.Zero
    Protected _cdc_Heat As Decimal = Decimal.Zero
    Protected _capacityControl As String = ""
    Protected _nitrogenOxides As Decimal = Decimal.Zero
    Protected _fuelInputGCV As Decimal = Decimal.Zero
    Protected _contactDetails As String = ""
    Protected _waterFlowrate As Decimal = Decimal.Zero

    Public ReadOnly Property OutdoorKey As Integer
        Get
            Return _outdoorKey
        End Get
    End Property

    Public ReadOnly Property IudGroupKey As Integer
        Get
            Return _iudGroupKey
        End Get
    End Property

    Public ReadOnly Property Pdesign_C As Decimal
        Get
            Return _pdesign_C
        End Get
    End Property

    Public ReadOnly Property Prated As Decimal
        Get
            Return _prated
        End Get
    End Property

    Public ReadOnly Property Pdesign_HA As Decimal
        Get
            Return _pdesign_HA
        End Get
    End Property

    Public ReadOnly Property Etasc_A As Decimal
        Get
            Return _etasc_A
        End Get
    End Property

    Public ReadOnly Property Etasc_C As Decimal
        Get
            Return _etasc_C
        End Get
    End Property

    Public ReadOnly Property Etasc_W As Decimal
        Get
            Return _etasc_W
        End Get
    End Property

    Public ReadOnly Property SEER_A As Decimal
        Get
            Return _seer_A
        End Get
    End Property

    Public ReadOnly Property SEER_C As Decimal
        Get
            Return _seer_C
        End Get
    End Property

    Public ReadOnly Property SEER_H As Decimal
        Get
            Return _seer_H
        End Get
    End Property

    Public ReadOnly Property Etash_A As Decimal
        Get
            Return _etash_A
        End Get
    End Property

    Public ReadOnly Property Etash_C As Decimal
        Get
            Return _etash_C
        End Get
    End Property

    Public ReadOnly Property Etash_W As Decimal
        Get
            Return _etash_W
        End Get
    End Property

    Public ReadOnly Property SCOP_A As Decimal
        Get
            Return _scop_A
        End Get
    End Property

    Public ReadOnly Property SCOP_C As Decimal
        Get
            Return _scop_C
        End Get
    End Property

    Public ReadOnly Property SCOP_W As Decimal
        Get
            Return _scop_W
        End Get
    End Property

    Public ReadOnly Property Pdc_35 As Decimal
        Get
            Return _pdc_35
        End Get
    End Property

    Public ReadOnly Property Pdc_30 As Decimal
        Get
            Return _pdc_30
        End Get
    End Property

    Public ReadOnly Property Pdc_25 As Decimal
        Get
            Return _pdc_25
        End Get
    End Property

    Public ReadOnly Property Pdc_20 As Decimal
        Get
            Return _pdc_20
        End Get
    End Property

    Public ReadOnly Property EERd_35 As Decimal
        Get
            Return _eerd_35
        End Get
    End Property

    Public ReadOnly Property EERd_30 As Decimal
        Get
            Return _eerd_30
        End Get
    End Property

    Public ReadOnly Property EERd_25 As Decimal
        Get
            Return _eerd_25
        End Get
    End Property

    Public ReadOnly Property EERd_20 As Decimal
        Get
            Return _eerd_20
        End Get
    End Property

    Public ReadOnly Property Pdh_Minus7 As Decimal
        Get
            Return _pdh_Minus7
        End Get
    End Property

    Public ReadOnly Property Pdh_2 As Decimal
        Get
            Return _pdh_2
        End Get
    End Property

    Public ReadOnly Property Pdh_7 As Decimal
        Get
            Return _pdh_7
        End Get
    End Property

    Public ReadOnly Property Pdh_12 As Decimal
        Get
            Return _pdh_12
        End Get
    End Property

    Public ReadOnly Property Pdh_biv As Decimal
        Get
            Return _pdh_biv
        End Get
    End Property

    Public ReadOnly Property Pdh_OL As Decimal
        Get
            Return _pdh_OL
        End Get
    End Property

    Public ReadOnly Property PdhMinus15 As Decimal
        Get
            Return _pdhMinus15
        End Get
    End Property

    Public ReadOnly Property COPd_Minus7 As Decimal
        Get
            Return _copd_Minus7
        End Get
    End Property

    Public ReadOnly Property COPd_2 As Decimal
        Get
            Return _copd_2
        End Get
    End Property

    Public ReadOnly Property COPd_7 As Decimal
        Get
            Return _copd_7
        End Get
    End Property

    Public ReadOnly Property COPd_12 As Decimal
        Get
            Return _copd_12
        End Get
    End Property

    Public ReadOnly Property COPd_biv As Decimal
        Get
            Return _copd_biv
        End Get
    End Property

    Public ReadOnly Property COPd_OL As Decimal
        Get
            Return _copd_OL
        End Get
    End Property

    Public ReadOnly Property COPd_Minus15 As Decimal
        Get
            Return _copd_Minus15
        End Get
    End Property

    Public ReadOnly Property Mode_off As Decimal
        Get
            Return _mode_off
        End Get
    End Property

    Public ReadOnly Property Mode_standby As Decimal
        Get
            Return _mode_standby
        End Get
    End Property

    Public ReadOnly Property Mode_thermo_off As Decimal
        Get
            Return _mode_thermo_off
        End Get
    End Property

    Public ReadOnly Property Mode_crankcase As Decimal
        Get
            Return _mode_crankcase
        End Get
    End Property

    Public ReadOnly Property BackupHeat As Decimal
        Get
            Return _backupHeat
        End Get
    End Property

    Public ReadOnly Property OuHeatExchanger As String
        Get
            Return _ouHeatExchanger
        End Get
    End Property

    Public ReadOnly Property IuHeatExchanger As String
        Get
            Return _iuHeatExchanger
        End Get
    End Property

    Public ReadOnly Property type As String
        Get
            Return _type
        End Get
    End Property

    Public ReadOnly Property CompDriver As String
        Get
            Return _compDriver
        End Get
    End Property

    Public ReadOnly Property CdC_Cool As Decimal
        Get
            Return _cdC_Cool
        End Get
    End Property

    Public ReadOnly Property EnergyInput As String
        Get
            Return _energyInput
        End Get
    End Property

    Public ReadOnly Property Tbiv As Decimal
        Get
            Return _tbiv
        End Get
    End Property

    Public ReadOnly Property Tol As Decimal
        Get
            Return _tol
        End Get
    End Property

    Public ReadOnly Property Cdc_Heat As Decimal
        Get
            Return _cdc_Heat
        End Get
    End Property

    Public ReadOnly Property CapacityControl As String
        Get
            Return _capacityControl
        End Get
    End Property

    Public ReadOnly Property NitrogenOxides As Decimal
        Get
            Return _nitrogenOxides
        End Get
    End Property

    Public ReadOnly Property FuelInputGCV As Decimal
        Get
            Return _fuelInputGCV
        End Get
    End Property

    Public ReadOnly Property ContactDetails As String
        Get
            Return _contactDetails
        End Get
    End Property

    Public ReadOnly Property WaterFlowrate As Decimal
        Get
            Return _waterFlowrate
        End Get
    End Property

    ''' <summary>
    ''' GetData passes Nothing as the owner when it builds a free-combination item, so such an item
    ''' belongs to no collection.
    ''' </summary>
    Public Sub New(ownerCollection As FixedSEER_SCOP_Datas, key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Each column is read through a FixedDatas helper with a zero or empty fallback. Several
    ''' column names differ from the property names, such as "Pdh_-7", "Pdh-15" and "COPd_-15", so a
    ''' renamed column must be changed here and not only in the table.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, dr As DataRow)
        _outdoorKey = FixedDatas.ReadFixedDataInteger(dt, dr, "OutdoorKey", 0)
        _iudGroupKey = FixedDatas.ReadFixedDataInteger(dt, dr, "IudGroupKey", 0)
        _pdesign_C = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pdesign_C", Decimal.Zero)
        _prated = FixedDatas.ReadFixedDataDecimal(dt, dr, "Prated", Decimal.Zero)
        _pdesign_HA = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pdesign_HA", Decimal.Zero)
        ' The efficiency fractions are scaled by 100 on load. For example, a stored value of 2.41
        ' becomes 241, which matches what CalcFreeCombiOu computes.
        _etasc_A = FixedDatas.ReadFixedDataDecimal(dt, dr, "etasc_A", Decimal.Zero) * 100
        _etasc_C = FixedDatas.ReadFixedDataDecimal(dt, dr, "etasc_C", Decimal.Zero) * 100
        _etasc_W = FixedDatas.ReadFixedDataDecimal(dt, dr, "etasc_W", Decimal.Zero) * 100
        _seer_A = FixedDatas.ReadFixedDataDecimal(dt, dr, "SEER_A", Decimal.Zero)
        _seer_C = FixedDatas.ReadFixedDataDecimal(dt, dr, "SEER_C", Decimal.Zero)
        _seer_H = FixedDatas.ReadFixedDataDecimal(dt, dr, "SEER_H", Decimal.Zero)
        _etash_A = FixedDatas.ReadFixedDataDecimal(dt, dr, "etash_A", Decimal.Zero) * 100
        _etash_C = FixedDatas.ReadFixedDataDecimal(dt, dr, "etash_C", Decimal.Zero) * 100
        _etash_W = FixedDatas.ReadFixedDataDecimal(dt, dr, "etash_W", Decimal.Zero) * 100
        _scop_A = FixedDatas.ReadFixedDataDecimal(dt, dr, "SCOP_A", Decimal.Zero)
        _scop_C = FixedDatas.ReadFixedDataDecimal(dt, dr, "SCOP_C", Decimal.Zero)
        _scop_W = FixedDatas.ReadFixedDataDecimal(dt, dr, "SCOP_W", Decimal.Zero)
        _pdc_35 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pdc_35", Decimal.Zero)
        _pdc_30 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pdc_30", Decimal.Zero)
        _pdc_25 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pdc_25", Decimal.Zero)
        _pdc_20 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pdc_20", Decimal.Zero)
        _eerd_35 = FixedDatas.ReadFixedDataDecimal(dt, dr, "EERd_35", Decimal.Zero)
        _eerd_30 = FixedDatas.ReadFixedDataDecimal(dt, dr, "EERd_30", Decimal.Zero)
        _eerd_25 = FixedDatas.ReadFixedDataDecimal(dt, dr, "EERd_25", Decimal.Zero)
        _eerd_20 = FixedDatas.ReadFixedDataDecimal(dt, dr, "EERd_20", Decimal.Zero)
        _pdh_Minus7 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pdh_-7", Decimal.Zero)
        _pdh_2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pdh_2", Decimal.Zero)
        _pdh_7 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pdh_7", Decimal.Zero)
        _pdh_12 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pdh_12", Decimal.Zero)
        _pdh_biv = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pdh_biv", Decimal.Zero)
        _pdh_OL = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pdh_OL", Decimal.Zero)
        _pdhMinus15 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pdh-15", Decimal.Zero)
        _copd_Minus7 = FixedDatas.ReadFixedDataDecimal(dt, dr, "COPd_-7", Decimal.Zero)
        _copd_2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "COPd_2", Decimal.Zero)
        _copd_7 = FixedDatas.ReadFixedDataDecimal(dt, dr, "COPd_7", Decimal.Zero)
        _copd_12 = FixedDatas.ReadFixedDataDecimal(dt, dr, "COPd_12", Decimal.Zero)
        _copd_biv = FixedDatas.ReadFixedDataDecimal(dt, dr, "COPd_biv", Decimal.Zero)
        _copd_OL = FixedDatas.ReadFixedDataDecimal(dt, dr, "COPd_OL", Decimal.Zero)
        _copd_Minus15 = FixedDatas.ReadFixedDataDecimal(dt, dr, "COPd_-15", Decimal.Zero)
        _mode_off = FixedDatas.ReadFixedDataDecimal(dt, dr, "Mode_off", Decimal.Zero)
        _mode_standby = FixedDatas.ReadFixedDataDecimal(dt, dr, "Mode_standby", Decimal.Zero)
        _mode_thermo_off = FixedDatas.ReadFixedDataDecimal(dt, dr, "Mode_thermo_off", Decimal.Zero)
        _mode_crankcase = FixedDatas.ReadFixedDataDecimal(dt, dr, "Mode_crankcase", Decimal.Zero)
        _backupHeat = FixedDatas.ReadFixedDataDecimal(dt, dr, "BackupHeat", Decimal.Zero)
        _ouHeatExchanger = FixedDatas.ReadFixedDataString(dt, dr, "OuHeatExchanger", "")
        _iuHeatExchanger = FixedDatas.ReadFixedDataString(dt, dr, "IuHeatExchanger", "")
        _type = FixedDatas.ReadFixedDataString(dt, dr, "type", "")
        _compDriver = FixedDatas.ReadFixedDataString(dt, dr, "CompDriver", "")
        _cdC_Cool = FixedDatas.ReadFixedDataDecimal(dt, dr, "CdC_Cool", Decimal.Zero)
        _energyInput = FixedDatas.ReadFixedDataString(dt, dr, "EnergyInput", "")
        _tbiv = FixedDatas.ReadFixedDataDecimal(dt, dr, "Tbiv", Decimal.Zero)
        _tol = FixedDatas.ReadFixedDataDecimal(dt, dr, "Tol", Decimal.Zero)
        _cdc_Heat = FixedDatas.ReadFixedDataDecimal(dt, dr, "Cdc_Heat", Decimal.Zero)
        _capacityControl = FixedDatas.ReadFixedDataString(dt, dr, "CapacityControl", "")
        _nitrogenOxides = FixedDatas.ReadFixedDataDecimal(dt, dr, "NitrogenOxides", Decimal.Zero)
        _fuelInputGCV = FixedDatas.ReadFixedDataDecimal(dt, dr, "FuelInputGCV", Decimal.Zero)
        _contactDetails = FixedDatas.ReadFixedDataString(dt, dr, "ContactDetails", "")
        _waterFlowrate = FixedDatas.ReadFixedDataDecimal(dt, dr, "WaterFlowrate", Decimal.Zero)
    End Sub

    ''' <summary>
    ''' Builds the data for a system made of several outdoor units. Because every field is
    ''' accumulated with +=, it has to run on a freshly constructed item whose fields are all still
    ''' zero; calling it twice, or on a loaded row, would add to existing values.
    ''' </summary>
    Public Sub CalcFreeCombiOu(ts As TubingSystem, iGrp As GlobalModule.SEERIndoorGroups)
        ' Records the indoor group so that IudGroupKey on the computed item matches the group used
        ' for the lookup below.
        _iudGroupKey = iGrp
        ' sumCapCode is the total weight. Each coolCapWSum and heatCapWSum accumulator holds the
        ' sum of value × capacity code, which is divided by sumCapCode after the loop.
        Dim sumCapCode As Decimal = Decimal.Zero
        Dim coolCapWSumSeer As Decimal = Decimal.Zero
        Dim coolCapWSumScop As Decimal = Decimal.Zero
        Dim coolCapWSumEERd35 As Decimal = Decimal.Zero
        Dim coolCapWSumEERd30 As Decimal = Decimal.Zero
        Dim coolCapWSumEERd25 As Decimal = Decimal.Zero
        Dim coolCapWSumEERd20 As Decimal = Decimal.Zero
        Dim heatCapWSumCOPdMinus7 As Decimal = Decimal.Zero
        Dim heatCapWSumCOPd2 As Decimal = Decimal.Zero
        Dim heatCapWSumCOPd7 As Decimal = Decimal.Zero
        Dim heatCapWSumCOPd12 As Decimal = Decimal.Zero
        Dim heatCapWSumCOPdBiv As Decimal = Decimal.Zero
        Dim heatCapWSumCOPdOL As Decimal = Decimal.Zero

        ' Units without a Master, or without a fixed row for this master and group, are skipped
        ' entirely; they add neither capacity nor weight.
        For Each ouMst As OutdoorUnit In ts.OutdoorUnits

            If ouMst.Master IsNot Nothing Then
                ' This searches the global fixed collection, not the current item, and uses the
                ' same OutdoorKey and IudGroupKey match as GetData; only the first match is used.
                Dim hasData = FixedDatas.SEER_SCOP_Data.Where(Function(data) data.OutdoorKey = ouMst.Master.Key AndAlso data.IudGroupKey = CInt(iGrp))
                If hasData.Any Then
                    ' The master's capacity code is the weight applied to every efficiency value
                    ' taken from this unit's row.
                    Dim outCapCode = ouMst.Master.CapacityCode
                    Dim idata = hasData.First

                    '合算各容量代號(可能會超過國內銷售的容量代號)
                    sumCapCode += outCapCode
                    ' Design and rated capacities are simple sums. For example, units rated 10.0
                    ' and 14.0 give 24.0.
                    _pdesign_C += idata.Pdesign_C
                    _prated += idata.Prated
                    _pdesign_HA += idata.Pdesign_HA

                    _pdc_35 += idata.Pdc_35
                    _pdc_30 += idata.Pdc_30
                    _pdc_25 += idata.Pdc_25
                    _pdc_20 += idata.Pdc_20

                    _pdh_Minus7 += idata.Pdh_Minus7
                    _pdh_2 += idata.Pdh_2
                    _pdh_7 += idata.Pdh_7
                    _pdh_12 += idata.Pdh_12
                    _pdh_biv += idata.Pdh_biv
                    _pdh_OL += idata.Pdh_OL

                    _mode_off += idata.Mode_off
                    _mode_standby += idata.Mode_standby
                    _mode_thermo_off += idata.Mode_thermo_off
                    _mode_crankcase += idata.Mode_crankcase

                    _backupHeat += idata.BackupHeat

                    ' SEER_A and SCOP_A both use capacity code as the weight, even though the SCOP
                    ' accumulator carries a cooling name.
                    coolCapWSumSeer += idata.SEER_A * outCapCode
                    coolCapWSumScop += idata.SCOP_A * outCapCode
                    coolCapWSumEERd35 += idata.EERd_35 * outCapCode
                    coolCapWSumEERd30 += idata.EERd_30 * outCapCode
                    coolCapWSumEERd25 += idata.EERd_25 * outCapCode
                    coolCapWSumEERd20 += idata.EERd_20 * outCapCode

                    heatCapWSumCOPdMinus7 += idata.COPd_Minus7 * outCapCode
                    heatCapWSumCOPd2 += idata.COPd_2 * outCapCode
                    heatCapWSumCOPd7 += idata.COPd_7 * outCapCode
                    heatCapWSumCOPd12 += idata.COPd_12 * outCapCode
                    heatCapWSumCOPdBiv += idata.COPd_biv * outCapCode
                    heatCapWSumCOPdOL += idata.COPd_OL * outCapCode
                    idata = Nothing
                End If
            End If
        Next

        ' If no unit matched, sumCapCode stays zero. The division is skipped, and every efficiency
        ' field keeps its default of zero.
        If sumCapCode <> Decimal.Zero Then
            ' This is a weighted mean. For capacity codes 80 and 120 with SEER_A values of 6.0 and
            ' 7.0, the result is (480 + 840) / 200 = 6.60.
            _seer_A = Math.Round(coolCapWSumSeer / sumCapCode, 2, MidpointRounding.AwayFromZero)
            _scop_A = Math.Round(coolCapWSumScop / sumCapCode, 2, MidpointRounding.AwayFromZero)

            ' The zero guard keeps the percentage at 0. Without it, a zero SEER would give 0 / 2.5
            ' - 0.03 = -0.03, which would be stored as -3.
            If _seer_A <> Decimal.Zero Then
                ' Seasonal efficiency percent is SEER / 2.5 - 0.03, rounded to two decimals in
                ' Double and then scaled by 100. For example, 6.60 / 2.5 = 2.64, minus 0.03 gives
                ' 2.61, which is stored as 261.
                _etasc_A = CDec(Math.Round(CDbl(_seer_A) / 2.5 - 0.03, 2, MidpointRounding.AwayFromZero) * 100)
            End If

            If _scop_A <> Decimal.Zero Then
                _etash_A = CDec(Math.Round(CDbl(_scop_A) / 2.5 - 0.03, 2, MidpointRounding.AwayFromZero) * 100)
            End If

            ' Every averaged value is rounded to two decimals with midpoint away from zero, so a
            ' weighted result of 3.445 becomes 3.45.
            _eerd_35 = Math.Round(coolCapWSumEERd35 / sumCapCode, 2, MidpointRounding.AwayFromZero)
            _eerd_30 = Math.Round(coolCapWSumEERd30 / sumCapCode, 2, MidpointRounding.AwayFromZero)
            _eerd_25 = Math.Round(coolCapWSumEERd25 / sumCapCode, 2, MidpointRounding.AwayFromZero)
            _eerd_20 = Math.Round(coolCapWSumEERd20 / sumCapCode, 2, MidpointRounding.AwayFromZero)

            _copd_Minus7 = Math.Round(heatCapWSumCOPdMinus7 / sumCapCode, 2, MidpointRounding.AwayFromZero)
            _copd_2 = Math.Round(heatCapWSumCOPd2 / sumCapCode, 2, MidpointRounding.AwayFromZero)
            _copd_7 = Math.Round(heatCapWSumCOPd7 / sumCapCode, 2, MidpointRounding.AwayFromZero)
            _copd_12 = Math.Round(heatCapWSumCOPd12 / sumCapCode, 2, MidpointRounding.AwayFromZero)
            _copd_biv = Math.Round(heatCapWSumCOPdBiv / sumCapCode, 2, MidpointRounding.AwayFromZero)
            _copd_OL = Math.Round(heatCapWSumCOPdOL / sumCapCode, 2, MidpointRounding.AwayFromZero)
        End If
    End Sub

End Class

Public Class FixedSEER_SCOP_Datas
    Inherits DataFixedKeyCollectionBase(Of FixedSEER_SCOP_Datas, Integer, FixedSEER_SCOP_Data)

    ''' <summary>
    ''' The data set name is compared case-insensitively in the constructor, but the table name is
    ''' passed as written to Tables.Contains.
    ''' </summary>
    Private Const _xmlDataSetName As String = "08_SeerScopData"
    Private Const _xmlTableName As String = "SEER_SCOP_Data"

    ''' <summary>
    ''' This is the majority indoor division from the latest GetData call. It is cleared at the
    ''' start of every call, so a value from an earlier system cannot leak into the next one.
    ''' </summary>
    Protected _majorityType As FixedIndoorUnitDivision = Nothing

    ''' <summary>
    ''' If the named data set or its table is absent, the collection stays empty, and GetData then
    ''' only returns computed free-combination items or Nothing.
    ''' </summary>
    Public Sub New(xmlDataSets As List(Of DataSet))
        Dim ds = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If ds IsNot Nothing AndAlso ds.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = ds.Tables(_xmlTableName)
            For Each dr In dt.Rows
                ' The composite key packs both identifiers into one integer. OutdoorKey 12 with
                ' IudGroupKey 5 gives 12005, so the two parts stay distinct only while IudGroupKey
                ' is below 1000.
                Dim key As Integer = CInt(dr.Item("OutdoorKey")) * 1000 + CInt(dr.Item("IudGroupKey"))
                Add(key).ReadFieldXML(dt, dr)
            Next
        End If
    End Sub

    Protected Overrides Function CreateItem(key As Integer) As Object
        Return New FixedSEER_SCOP_Data(Me, key)
    End Function

    ''' <summary>
    ''' GetData returns Nothing when the system has no division, when no indoor group or outdoor
    ''' master is found, when a free combination is not in Group05, or when no fixed row matches.
    ''' </summary>
    Public Function GetData(ts As TubingSystem) As FixedSEER_SCOP_Data
        Dim result As FixedSEER_SCOP_Data = Nothing

        _majorityType = Nothing

        If ts.SystemDivision Is Nothing Then
            Return result
        End If

        ' The indoor group definition is looked up by the system's division key. The outdoor
        ' master decides which stored row applies to non-free systems.
        Dim seer_scopIndoorGroup As FixedSEER_IndoorGroup = FixedDatas.SEER_IndoorGroup.GetDataBySystemDivision(ts.SystemDivisionKey)
        Dim ouMaster = ts.GetSystemOuMaster()

        If seer_scopIndoorGroup IsNot Nothing AndAlso ouMaster IsNot Nothing Then
            ' _majorityType is passed into GetSEERGroup together with the system, and whatever it
            ' holds afterwards is what MajorityType reports.
            Dim iudGrp As GlobalModule.SEERIndoorGroups = seer_scopIndoorGroup.GetSEERGroup(ts, _majorityType)

            ' Both flags are evaluated, because Or does not short-circuit. Either one sends the
            ' system down the computed path, and it never falls back to the stored-row lookup.
            If ts.FreeCombination Or ts.UseFreePreset Then
                If iudGrp = GlobalModule.SEERIndoorGroups.Group05 Then
                    ' A new item is created on every call and is not added to the collection. Its
                    ' key is the tubing system's key, not the OutdoorKey * 1000 + IudGroupKey form
                    ' used for stored rows.
                    result = New FixedSEER_SCOP_Data(Nothing, ts.Key)
                    result.CalcFreeCombiOu(ts, iudGrp)
                End If

                ' For free combinations in any group other than Group05, this returns Nothing
                ' while leaving _majorityType as GetSEERGroup set it.
                Return result
            End If

            ' Rows are matched by their OutdoorKey and IudGroupKey properties rather than by the
            ' composite key. If several rows matched, the first one in enumeration order would
            ' win.
            Dim found = Me.Where(Function(data) data.OutdoorKey = ouMaster.Key AndAlso data.IudGroupKey = CInt(iudGrp))
            If found.Any Then
                result = found.First
            Else
                ' When no row matches, MajorityType is cleared, so callers see no majority
                ' division alongside a Nothing result.
                _majorityType = Nothing
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' The value reflects only the most recent GetData call, so read it after calling GetData for
    ''' the system of interest.
    ''' </summary>
    Public ReadOnly Property MajorityType As FixedIndoorUnitDivision
        Get
            Return _majorityType
        End Get
    End Property


End Class
