' Holds one row of duct fan data for an indoor unit and converts between air volume and static
' pressure. Items are created empty by the FixedDuctCalclationFactors collection through
' CreateItem, then filled once by ReadFieldXML; every property is read-only, so the row is the
' only source of values afterwards. MinimumQ, MaximumQ and MinimumP use the stored fan speed to
' choose one pair of columns, either the two Q columns or the two P columns for that speed, and
' return their smaller or larger value. Calculation evaluates a sixth-degree polynomial in air
' volume from Factor1 to Factor7, and ReverseCalc inverts only its linear part.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

''' <summary>
''' FixedDuctCalclationFactor Class.(ThreadSafeEnable=True)
''' </summary>
<Serializable()> _
Public Class FixedDuctCalclationFactor
    Inherits DataFixedKeyObjectItemBase(Of FixedDuctCalclationFactors, Integer, FixedDuctCalclationFactor)

#Region "Field/Property"
    ''' <summary>Field.FormulaID</summary>
    Protected _formulaID As String
    ''' <summary>Property.FormulaID</summary>
    Public ReadOnly Property FormulaID() As String
        Get
            Return _formulaID
        End Get
    End Property

    ''' <summary>Field.PressureSetting</summary>
    Protected _pressureSetting As Integer
    ''' <summary>Property.PressureSetting</summary>
    Public ReadOnly Property PressureSetting() As Integer
        Get
            Return _pressureSetting
        End Get
    End Property

    ''' <summary>Field.FanSpeed</summary>
    Protected _fanSpeed As Object
    ''' <summary>Property.FanSpeed</summary>
    Public ReadOnly Property FanSpeed() As FanSpeeds
        Get
            ' The field is declared As Object, so CInt converts the boxed fan-speed value to an
            ' integer before it is returned as FanSpeeds.
            Return CInt(_fanSpeed)
        End Get
    End Property

    ''' <summary>Field.DNCode</summary>
    Protected _dNCode As String
    ''' <summary>Property.DNCode</summary>
    Public ReadOnly Property DNCode() As String
        Get
            Return _dNCode
        End Get
    End Property

    ''' <summary>Field.JumperSetting</summary>
    Protected _jumperSetting As String
    ''' <summary>Property.JumperSetting</summary>
    Public ReadOnly Property JumperSetting() As String
        Get
            Return _jumperSetting
        End Get
    End Property

    ''' <summary>Field.Pmax_Q</summary>
    Protected _pmax_Q As Decimal
    ''' <summary>Property.Pmax_Q</summary>
    Public ReadOnly Property Pmax_Q() As Decimal
        Get
            Return _pmax_Q
        End Get
    End Property

    ''' <summary>Field.Pmax_P</summary>
    Protected _pmax_P As Decimal
    ''' <summary>Property.Pmax_P</summary>
    Public ReadOnly Property Pmax_P() As Decimal
        Get
            Return _pmax_P
        End Get
    End Property

    ''' <summary>Field.Qmax_Q</summary>
    Protected _qmax_Q As Decimal
    ''' <summary>Property.Qmax_Q</summary>
    Public ReadOnly Property Qmax_Q() As Decimal
        Get
            Return _qmax_Q
        End Get
    End Property

    ''' <summary>Field.Qmax_P</summary>
    Protected _qmax_P As Decimal
    ''' <summary>Property.Qmax_P</summary>
    Public ReadOnly Property Qmax_P() As Decimal
        Get
            Return _qmax_P
        End Get
    End Property

    ''' <summary>Field.PmidH_Q</summary>
    Protected _pmidH_Q As Decimal
    ''' <summary>Property.PmidH_Q</summary>
    Public ReadOnly Property PmidH_Q() As Decimal
        Get
            Return _pmidH_Q
        End Get
    End Property

    ''' <summary>Field.PmidH_P</summary>
    Protected _pmidH_P As Decimal
    ''' <summary>Property.PmidH_P</summary>
    Public ReadOnly Property PmidH_P() As Decimal
        Get
            Return _pmidH_P
        End Get
    End Property

    ''' <summary>Field.QmidH_Q</summary>
    Protected _qmidH_Q As Decimal
    ''' <summary>Property.QmidH_Q</summary>
    Public ReadOnly Property QmidH_Q() As Decimal
        Get
            Return _qmidH_Q
        End Get
    End Property

    ''' <summary>Field.QmidH_P</summary>
    Protected _qmidH_P As Decimal
    ''' <summary>Property.QmidH_P</summary>
    Public ReadOnly Property QmidH_P() As Decimal
        Get
            Return _qmidH_P
        End Get
    End Property

    ''' <summary>Field.Qmid_Q</summary>
    Protected _qmid_Q As Decimal
    ''' <summary>Property.Qmid_Q</summary>
    Public ReadOnly Property Qmid_Q() As Decimal
        Get
            Return _qmid_Q
        End Get
    End Property

    ''' <summary>Field.Qmid_P</summary>
    Protected _qmid_P As Decimal
    ''' <summary>Property.Qmid_P</summary>
    Public ReadOnly Property Qmid_P() As Decimal
        Get
            Return _qmid_P
        End Get
    End Property

    ''' <summary>Field.Pmid_Q</summary>
    Protected _pmid_Q As Decimal
    ''' <summary>Property.Pmid_Q</summary>
    Public ReadOnly Property Pmid_Q() As Decimal
        Get
            Return _pmid_Q
        End Get
    End Property

    ''' <summary>Field.Pmid_P</summary>
    Protected _pmid_P As Decimal
    ''' <summary>Property.Pmid_P</summary>
    Public ReadOnly Property Pmid_P() As Decimal
        Get
            Return _pmid_P
        End Get
    End Property

    ''' <summary>Field.PmidL_Q</summary>
    Protected _pmidL_Q As Decimal
    ''' <summary>Property.PmidL_Q</summary>
    Public ReadOnly Property PmidL_Q() As Decimal
        Get
            Return _pmidL_Q
        End Get
    End Property

    ''' <summary>Field.PmidL_P</summary>
    Protected _pmidL_P As Decimal
    ''' <summary>Property.PmidL_P</summary>
    Public ReadOnly Property PmidL_P() As Decimal
        Get
            Return _pmidL_P
        End Get
    End Property

    ''' <summary>Field.QmidL_Q</summary>
    Protected _qmidL_Q As Decimal
    ''' <summary>Property.QmidL_Q</summary>
    Public ReadOnly Property QmidL_Q() As Decimal
        Get
            Return _qmidL_Q
        End Get
    End Property

    ''' <summary>Field.QmidL_P</summary>
    Protected _qmidL_P As Decimal
    ''' <summary>Property.QmidL_P</summary>
    Public ReadOnly Property QmidL_P() As Decimal
        Get
            Return _qmidL_P
        End Get
    End Property

    ''' <summary>Field.Qmin_Q</summary>
    Protected _qmin_Q As Decimal
    ''' <summary>Property.Qmin_Q</summary>
    Public ReadOnly Property Qmin_Q() As Decimal
        Get
            Return _qmin_Q
        End Get
    End Property

    ''' <summary>Field.Qmin_P</summary>
    Protected _qmin_P As Decimal
    ''' <summary>Property.Qmin_P</summary>
    Public ReadOnly Property Qmin_P() As Decimal
        Get
            Return _qmin_P
        End Get
    End Property

    ''' <summary>Field.Pmin_Q</summary>
    Protected _pmin_Q As Decimal
    ''' <summary>Property.Pmin_Q</summary>
    Public ReadOnly Property Pmin_Q() As Decimal
        Get
            Return _pmin_Q
        End Get
    End Property

    ''' <summary>Field.Pmin_P</summary>
    Protected _pmin_P As Decimal
    ''' <summary>Property.Pmin_P</summary>
    Public ReadOnly Property Pmin_P() As Decimal
        Get
            Return _pmin_P
        End Get
    End Property

    ''' <summary>
    ''' For the stored fan speed, returns the smaller of that speed's two air-volume columns, one
    ''' P-prefixed and one Q-prefixed. For example, with High, Pmax_Q = 10 and Qmax_Q = 14, the
    ''' result is 10.
    ''' </summary>
    Public ReadOnly Property MinimumQ() As Decimal
        Get
            Dim qq As Decimal = 0
            ' A fan speed that matches none of the five cases leaves qq at 0, so the property
            ' returns 0.
            Select Case _fanSpeed
            Case FanSpeeds.High
                qq = Math.Min(_pmax_Q, _qmax_Q)
            Case FanSpeeds.MediumPlus
                qq = Math.Min(_pmidH_Q, _qmidH_Q)
            Case FanSpeeds.Medium
                qq = Math.Min(_pmid_Q, _qmid_Q)
            Case FanSpeeds.LowPlus
                qq = Math.Min(_pmidL_Q, _qmidL_Q)
            Case FanSpeeds.Low
                qq = Math.Min(_pmin_Q, _qmin_Q)
            End Select
            Return qq
        End Get
    End Property

    ''' <summary>
    ''' Uses a fixed order of priority. In pro mode, a nonzero DuctSensible_Qmax_Pro wins.
    ''' Otherwise, if hisensible is True, HighSensible_Q is returned regardless of fan speed.
    ''' Otherwise the result is the larger of the two air-volume columns for the stored speed; for
    ''' example, with High, Pmax_Q = 10 and Qmax_Q = 14, the result is 14.
    ''' </summary>
    Public ReadOnly Property MaximumQ(ByVal hisensible As Boolean) As Decimal
        Get
            Dim qq As Decimal = 0
            ' A zero pro value counts as unset, so in pro mode the code falls through to the
            ' hisensible and fan-speed branches.
            If RootConstants.IsProMode AndAlso DuctSensible_Qmax_Pro <> 0 Then
                Return DuctSensible_Qmax_Pro
            ElseIf hisensible Then
                Return _highSensible_Q
            Else
                ' An unmatched fan speed returns 0, as in MinimumQ.
                Select Case _fanSpeed
                Case FanSpeeds.High
                    qq = Math.Max(_pmax_Q, _qmax_Q)
                Case FanSpeeds.MediumPlus
                    qq = Math.Max(_pmidH_Q, _qmidH_Q)
                Case FanSpeeds.Medium
                    qq = Math.Max(_pmid_Q, _qmid_Q)
                Case FanSpeeds.LowPlus
                    qq = Math.Max(_pmidL_Q, _qmidL_Q)
                Case FanSpeeds.Low
                    qq = Math.Max(_pmin_Q, _qmin_Q)
                End Select
                Return qq
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same selection as MinimumQ but over the pressure columns. For example, with High, Pmax_P =
    ''' 50 and Qmax_P = 120, the result is 50. An unmatched fan speed returns 0.
    ''' </summary>
    Public ReadOnly Property MinimumP() As Decimal
        Get
            Dim pp As Decimal = 0
            Select Case _fanSpeed
            Case FanSpeeds.High
                pp = Math.Min(_pmax_P, _qmax_P)
            Case FanSpeeds.MediumPlus
                pp = Math.Min(_pmidH_P, _qmidH_P)
            Case FanSpeeds.Medium
                pp = Math.Min(_pmid_P, _qmid_P)
            Case FanSpeeds.LowPlus
                pp = Math.Min(_pmidL_P, _qmidL_P)
            Case FanSpeeds.Low
                pp = Math.Min(_pmin_P, _qmin_P)
            End Select
            Return pp
        End Get
    End Property

    ''' <summary>Field.HighSensible_Q</summary>
    Protected _highSensible_Q As Decimal
    ''' <summary>Property.HighSensible_Q</summary>
    Public ReadOnly Property HighSensible_Q() As Decimal
        Get
            Return _highSensible_Q
        End Get
    End Property

    ''' <summary>Field.DuctSensible_Qmax_Pro</summary>
    Protected _ductSensible_Qmax_Pro As Decimal
    ''' <summary>Property.DuctSensible_Qmax_Pro</summary>
    Public ReadOnly Property DuctSensible_Qmax_Pro() As Decimal
        Get
            Return _ductSensible_Qmax_Pro
        End Get
    End Property

    ''' <summary>Field.StandardAirVolume</summary>
    Protected _standardAirVolume As Decimal
    ''' <summary>Property.StandardAirVolume</summary>
    Public ReadOnly Property StandardAirVolume() As Decimal
        Get
            Return _standardAirVolume
        End Get
    End Property

    ''' <summary>Field.Ftype</summary>
    Protected _ftype As Integer
    ''' <summary>Property.Ftype</summary>
    Public ReadOnly Property FType() As Integer
        Get
            Return _ftype
        End Get
    End Property

    ''' <summary>Field.Factor1</summary>
    Protected _factor1 As Decimal
    ''' <summary>Property.Factor1</summary>
    Public ReadOnly Property Factor1() As Decimal
        Get
            Return _factor1
        End Get
    End Property

    ''' <summary>Field.Factor2</summary>
    Protected _factor2 As Decimal
    ''' <summary>Property.Factor2</summary>
    Public ReadOnly Property Factor2() As Decimal
        Get
            Return _factor2
        End Get
    End Property

    ''' <summary>Field.Factor3</summary>
    Protected _factor3 As Decimal
    ''' <summary>Property.Factor3</summary>
    Public ReadOnly Property Factor3() As Decimal
        Get
            Return _factor3
        End Get
    End Property

    ''' <summary>Field.Factor4</summary>
    Protected _factor4 As Decimal
    ''' <summary>Property.Factor4</summary>
    Public ReadOnly Property Factor4() As Decimal
        Get
            Return _factor4
        End Get
    End Property

    ''' <summary>Field.Factor5</summary>
    Protected _factor5 As Decimal
    ''' <summary>Property.Factor5</summary>
    Public ReadOnly Property Factor5() As Decimal
        Get
            Return _factor5
        End Get
    End Property

    ''' <summary>Field.Factor6</summary>
    Protected _factor6 As Decimal
    ''' <summary>Property.Factor6</summary>
    Public ReadOnly Property Factor6() As Decimal
        Get
            Return _factor6
        End Get
    End Property

    ''' <summary>Field.Factor7</summary>
    Protected _factor7 As Decimal
    ''' <summary>Property.Factor7</summary>
    Public ReadOnly Property Factor7() As Decimal
        Get
            Return _factor7
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="ownerCollection"></param>
    ''' <param name="key"></param>
    Public Sub New(ByVal ownerCollection As FixedDuctCalclationFactors, ByVal key As Integer)
        ' Until ReadFieldXML runs, FType is 0, so Calculation and ReverseCalc both return 0 and
        ' the fan-speed properties read zero columns.
        MyBase.New(ownerCollection, key)
        _formulaID = ""
        _pressureSetting = 0
        _dNCode = ""
        _jumperSetting = ""
        _fanSpeed = FanSpeeds.High
        _pmax_Q = 0
        _pmax_P = 0
        _qmax_Q = 0
        _qmax_P = 0
        _pmidH_Q = 0
        _pmidH_P = 0
        _qmidH_Q = 0
        _qmidH_P = 0
        _qmid_Q = 0
        _qmid_P = 0
        _pmid_Q = 0
        _pmid_P = 0
        _pmidL_Q = 0
        _pmidL_P = 0
        _qmidL_Q = 0
        _qmidL_P = 0
        _qmin_Q = 0
        _qmin_P = 0
        _pmin_Q = 0
        _pmin_P = 0
        _highSensible_Q = 0
        _ductSensible_Qmax_Pro = 0
        _standardAirVolume = 0
        _ftype = 0
        _factor1 = 0
        _factor2 = 0
        _factor3 = 0
        _factor4 = 0
        _factor5 = 0
        _factor6 = 0
        _factor7 = 0
    End Sub

    ''' <summary>
    ''' Read field value form XML.
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="dr"></param>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        _formulaID = FixedDatas.ReadFixedDataString(dt, dr, "FormulaID", "")
        _pressureSetting = FixedDatas.ReadFixedDataInteger(dt, dr, "PressureSetting", 0)
        _dNCode = FixedDatas.ReadFixedDataString(dt, dr, "DNCode", "")
        _jumperSetting = FixedDatas.ReadFixedDataString(dt, dr, "JumperSetting", "")
        ' The fallback here is the integer 1 cast to FanSpeeds, not the FanSpeeds.High set by the
        ' constructor, so a row with no value gets whatever speed 1 maps to.
        _fanSpeed = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "FanSpeed", 1), FanSpeeds)
        _pmax_Q = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pmax_Q", 0)
        _pmax_P = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pmax_P", 0)
        _qmax_Q = FixedDatas.ReadFixedDataDecimal(dt, dr, "Qmax_Q", 0)
        _qmax_P = FixedDatas.ReadFixedDataDecimal(dt, dr, "Qmax_P", 0)
        _pmidH_Q = FixedDatas.ReadFixedDataDecimal(dt, dr, "PmidH_Q", 0)
        _pmidH_P = FixedDatas.ReadFixedDataDecimal(dt, dr, "PmidH_P", 0)
        _qmidH_Q = FixedDatas.ReadFixedDataDecimal(dt, dr, "QmidH_Q", 0)
        _qmidH_P = FixedDatas.ReadFixedDataDecimal(dt, dr, "QmidH_P", 0)
        _qmid_Q = FixedDatas.ReadFixedDataDecimal(dt, dr, "Qmid_Q", 0)
        _qmid_P = FixedDatas.ReadFixedDataDecimal(dt, dr, "Qmid_P", 0)
        _pmid_Q = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pmid_Q", 0)
        _pmid_P = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pmid_P", 0)
        _qmin_Q = FixedDatas.ReadFixedDataDecimal(dt, dr, "Qmin_Q", 0)
        _pmidL_Q = FixedDatas.ReadFixedDataDecimal(dt, dr, "PmidL_Q", 0)
        _pmidL_P = FixedDatas.ReadFixedDataDecimal(dt, dr, "PmidL_P", 0)
        _qmidL_Q = FixedDatas.ReadFixedDataDecimal(dt, dr, "QmidL_Q", 0)
        _qmidL_P = FixedDatas.ReadFixedDataDecimal(dt, dr, "QmidL_P", 0)
        _qmin_P = FixedDatas.ReadFixedDataDecimal(dt, dr, "Qmin_P", 0)
        _pmin_Q = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pmin_Q", 0)
        _pmin_P = FixedDatas.ReadFixedDataDecimal(dt, dr, "Pmin_P", 0)
        ' The column is named HighSensible_Qmax even though the field and property are named
        ' HighSensible_Q.
        _highSensible_Q = FixedDatas.ReadFixedDataDecimal(dt, dr, "HighSensible_Qmax", 0)
        _ductSensible_Qmax_Pro = FixedDatas.ReadFixedDataDecimal(dt, dr, "DuctSensible_Qmax_Pro", 0)
        _standardAirVolume = FixedDatas.ReadFixedDataDecimal(dt, dr, "StandardAirVolume", 0)
        _ftype = FixedDatas.ReadFixedDataInteger(dt, dr, "Ftype", 0)
        _factor1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Factor1", 0)
        _factor2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Factor2", 0)
        _factor3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Factor3", 0)
        _factor4 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Factor4", 0)
        _factor5 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Factor5", 0)
        _factor6 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Factor6", 0)
        _factor7 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Factor7", 0)
    End Sub

    ''' <summary>
    ''' StaticPressure Calculation Pressure
    ''' </summary>
    ''' <param name="airVolume"></param>
    Public Function Calculation(ByVal airVolume As Decimal) As Decimal
        ' Only FType 1 has a formula; any other FType leaves pressure at 0 and returns 0.00.
        Dim pressure As Decimal = 0
        Select Case FType
        Case 1
            ' Computes Factor1·v^6 + … + Factor6·v + Factor7. The ^ operator works in Double, so
            ' each power term is computed in Double and converted back to Decimal when assigned.
            ' For example, with only Factor6 = 2 and Factor7 = 10 nonzero, an airVolume of 5 gives
            ' 20.
            pressure = Factor1 * airVolume ^ 6
            pressure = pressure + Factor2 * airVolume ^ 5
            pressure = pressure + Factor3 * airVolume ^ 4
            pressure = pressure + Factor4 * airVolume ^ 3
            pressure = pressure + Factor5 * airVolume ^ 2
            pressure = pressure + Factor6 * airVolume
            pressure = pressure + Factor7
        End Select
        ' Rounds to two decimals with midpoints going away from zero, so 12.345 becomes 12.35 and
        ' -12.345 becomes -12.35.
        Return Math.Round(pressure, 2, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' Reverse Clacuration for airVolume.
    ''' </summary>
    ''' <param name="pressure"></param>
    Public Function ReverseCalc(ByVal pressure As Decimal) As Decimal
        ' Solves pressure = Factor6·v + Factor7 for v and ignores Factor1 to Factor5. The result
        ' is therefore the exact inverse of Calculation only when those five factors are zero. For
        ' example, a pressure of 20 with Factor7 = 10 and Factor6 = 2 gives 5.00.
        Dim airVolume As Decimal = 0
        Select Case FType
        Case 1
            airVolume = pressure - Factor7
            ' Decimal division, so a Factor6 of 0 with FType 1 raises DivideByZeroException. Any
            ' other FType skips the division and returns 0.00.
            airVolume = airVolume / Factor6
        End Select
        Return Math.Round(airVolume, 2, MidpointRounding.AwayFromZero)
    End Function

End Class
