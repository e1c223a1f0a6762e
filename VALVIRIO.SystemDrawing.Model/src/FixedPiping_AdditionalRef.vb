''' <summary>
''' Describes one additional refrigerant charge entry: pattern, pipe position, diameter, gas charge
''' and R32 coefficient. Entries are loaded from the Piping_AdditionalRefregient table of the
''' 04_Piping dataset. The shared Load creates one instance per row, fills it through ReadFieldXML
''' and stores it in a dictionary by ID, keeping the first row for each ID.
''' </summary>
<Serializable()> _
Public Class FixedPiping_AdditionalRef
#Region "Field"

    ' KEY
    Protected _iD As Integer = 0
    ' KEY
    Protected _pattern As GlobalModule.AddChargePatternKeys = GlobalModule.AddChargePatternKeys.SMMS_e
    Protected _position As GlobalModule.AddChargePipePosition = GlobalModule.AddChargePipePosition.none
    Protected _diameter As Decimal = Decimal.Zero
    Protected _gasCharge As Decimal = Decimal.Zero
    ''' <summary>
    ''' Declared as a public auto-property despite its field-style name, so outside code can
    ''' overwrite the coefficient after ReadFieldXML. R32Coef exposes it read-only.
    ''' </summary>
    Public Property _r32Coef As Decimal = Decimal.Zero

    ' XML情報（グローバル）
    Private Const _xmlDataSetName As String = "04_Piping"
    Private Const _xmlTableName As String = "Piping_AdditionalRefregient"

#End Region

#Region "Property"

    Public ReadOnly Property ID As Integer
        Get
            Return _iD
        End Get
    End Property
    Public ReadOnly Property Pattern As GlobalModule.AddChargePatternKeys
        Get
            Return _pattern
        End Get
    End Property

    Public ReadOnly Property Position As GlobalModule.AddChargePipePosition
        Get
            Return _position
        End Get
    End Property
    Public ReadOnly Property Diameter As Decimal
        Get
            Return _diameter
        End Get
    End Property
    Public ReadOnly Property GasCharge As Decimal
        Get
            Return _gasCharge
        End Get
    End Property

    Public ReadOnly Property R32Coef As Decimal
        Get
            Return _r32Coef
        End Get
    End Property
#End Region

#Region "Method"

    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        _iD = FixedDatas.ReadFixedDataInteger(dt, dr, "ID", 0)
        ' Pattern and Position are read as integers and cast to their enums without a range check.
        ' The SMMS_e initializer is always replaced here.
        _pattern = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "Pattern", 0), GlobalModule.AddChargePatternKeys)
        _position = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "Position", 0), GlobalModule.AddChargePipePosition)
        _diameter = FixedDatas.ReadFixedDataDecimal(dt, dr, "Diameter", Decimal.Zero)
        _gasCharge = FixedDatas.ReadFixedDataDecimal(dt, dr, "GasCharge", Decimal.Zero)
        _r32Coef = FixedDatas.ReadFixedDataDecimal(dt, dr, "R32Coef", Decimal.Zero)
    End Sub

    Public Shared Sub Load(ByRef dict As Dictionary(Of Integer, FixedPiping_AdditionalRef), ByVal xmlDataSets As List(Of DataSet))
        Dim ds As DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper())
        If (ds IsNot Nothing) Then
            If (ds.Tables.Contains(_xmlTableName)) Then
                Dim dt As DataTable = ds.Tables(_xmlTableName)
                For Each dr As DataRow In dt.Rows
                    Dim notice As New FixedPiping_AdditionalRef
                    notice.ReadFieldXML(dt, dr)
                    ' A repeated ID keeps the first row. The dictionary is not cleared, so entries
                    ' from earlier calls also stay.
                    If (Not dict.ContainsKey(notice._iD)) Then
                        dict.Add(notice._iD, notice)
                    End If
                Next
            End If
        End If
    End Sub
#End Region
End Class
