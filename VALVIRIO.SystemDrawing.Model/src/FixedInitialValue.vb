''' <summary>
''' Holds one keyed initial value in four typed public fields. ReadField fills all four from one
''' row, using 0, an empty string, False and 0 as the fallbacks it passes to the FixedDatas readers.
''' </summary>
<Serializable()> _
Public Class FixedInitialValue
    Inherits DataFixedKeyObjectItemBase(Of FixedInitialValues, Integer, FixedInitialValue)
    Public IntegerValue As Integer = 0
    Public StringValue As String = ""
    Public BooleanValue As Boolean = False
    Public DecimalValue As Decimal = 0

    Public Sub New(ByVal ownerCollection As FixedInitialValues, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub
    ''' <summary>
    ''' Every call overwrites all four fields, including those whose columns the row leaves without
    ''' a value.
    ''' </summary>
    Public Sub ReadField(ByRef dt As DataTable, ByVal dr As DataRow)
        IntegerValue = FixedDatas.ReadFixedDataInteger(dt, dr, "IntegerValue", 0)
        StringValue = FixedDatas.ReadFixedDataString(dt, dr, "StringValue", "")
        BooleanValue = FixedDatas.ReadFixedDataBoolean(dt, dr, "BooleanValue", False)
        DecimalValue = FixedDatas.ReadFixedDataDecimal(dt, dr, "DecimalValue", 0)
    End Sub
End Class
