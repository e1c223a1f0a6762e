' Holds an electricity tariff and converts it to and from XML: which of three rate schemes
' applies, the high, medium and low unit rates, a tariff band for each hour of each weekday, and a
' table of block charges. The constructor fills in defaults, with every hour of every day set to
' Low and one empty block-charge row at key 1. AppendXml writes the properties in a fixed layout
' and hands the weekday schedule to AppendXmlTypesToApply. LoadXml reads the same element and
' value names back and hands each day's hours to LoadXmlTypesToApply, so names on the writing side
' must match those on the reading side. Enums are stored as their integer values.
Imports System.Xml

Public Class ElectricityExpense

    ''' <summary>
    ''' With implicit numbering UniformRate is 0, TwoStageSetting 1 and ThreeStageSetting 2; these
    ''' integers are what the XML holds.
    ''' </summary>
    Public Enum RateChargeType
        UniformRate
        TwoStageSetting
        ThreeStageSetting
    End Enum

    ''' <summary>
    ''' Band assigned to one hour; High is 0, Medium 1 and Low 2, so a Low hour is saved as "2".
    ''' </summary>
    Public Enum TypesToApply
        High
        Medium
        Low
    End Enum

    ''' <summary>
    ''' One row of the block-charge table, keyed by row index in BlockChargeTypes; every field
    ''' starts at zero.
    ''' </summary>
    Public Structure BlockCharge
        Public EnergyCharge As Decimal
        Public Uniform As Decimal
        Public High As Decimal
        Public Medium As Decimal
        Public Low As Decimal
    End Structure

    Public Structure RateCharge
        Public High As Decimal
        Public Medium As Decimal
        Public Low As Decimal
    End Structure


    Public Property SelectRateChargeType As RateChargeType = RateChargeType.UniformRate
    Public Property Rate As RateCharge = New RateCharge()
    ''' <summary>
    ''' The outer key is a weekday and the inner key an hour from 0 to 23; AppendXmlTypesToApply
    ''' needs all 24 hour keys in every day's dictionary.
    ''' </summary>
    Public Property RateSetting As Dictionary(Of DataSPC.Weekly, Dictionary(Of Integer, TypesToApply)) = Nothing
    Public Property IsBlockRateApplied As Boolean = False
    ''' <summary>
    ''' Keyed by row index; the constructor seeds key 1 and LoadXml replaces the whole dictionary.
    ''' </summary>
    Public Property BlockChargeTypes As Dictionary(Of Integer, BlockCharge) = Nothing


    Sub New()
        Rate = New RateCharge()
        RateSetting = New Dictionary(Of DataSPC.Weekly, Dictionary(Of Integer, TypesToApply))
        BlockChargeTypes = New Dictionary(Of Integer, BlockCharge)

        SelectRateChargeType = RateChargeType.UniformRate
        ' Rate is a structure property, so its getter returns a copy; the field is set through the
        ' backing field so the change sticks.
        _Rate.High = 0
        ' Must run after RateSetting is created, since SetInitializeData adds to its backing
        ' field.
        Call SetInitializeData()
        BlockChargeTypes.Add(1, New BlockCharge)
    End Sub

#Region "XML"
    Public Sub AppendXml(parent As System.Xml.XmlElement)
        Dim element As XmlElement = Nothing
        ' CStr on an enum yields its integer, for example "0" for UniformRate, which LoadXml
        ' parses back with CInt.
        XmlTools.AppendElement(parent, "SelectRateChargeType", CStr(SelectRateChargeType))

        Dim xmlRetChargeBaseElement As XmlElement = Nothing
        ' The layout is a RateCharge element holding one Rete child with the three rates; LoadXml
        ' reads every child of RateCharge under these value names.
        xmlRetChargeBaseElement = XmlTools.AppendElement(parent, "RateCharge")
        Dim xmlRetChargeElement As XmlElement = Nothing
        xmlRetChargeElement = XmlTools.AppendElement(xmlRetChargeBaseElement, "Rete")

        XmlTools.AppendValue(xmlRetChargeElement, "High", Rate.High.ToString())
        XmlTools.AppendValue(xmlRetChargeElement, "Medium", Rate.Medium.ToString())
        XmlTools.AppendValue(xmlRetChargeElement, "Low", Rate.Low.ToString())

        ' The element is written even when RateSetting is Nothing, so loading that output gives an
        ' empty schedule rather than Nothing.
        element = XmlTools.AppendElement(parent, "RateSetting")
        If RateSetting IsNot Nothing Then
            AppendXmlTypesToApply(element, RateSetting)
        End If
        ' Boolean.ToString gives "True" or "False", which CBool in LoadXml accepts.
        XmlTools.AppendElement(parent, "IsBlockRateApplied", IsBlockRateApplied.ToString())

        Dim xmlBlockCarge As XmlElement = Nothing
        element = XmlTools.AppendElement(parent, "BlockChargeTypes")

        ' Writes one Types element per row and carries the row's key as RowIndex so LoadXml can
        ' rebuild the same keys.
        For Each item As KeyValuePair(Of Integer, BlockCharge) In BlockChargeTypes
            xmlBlockCarge = XmlTools.AppendElement(element, "Types")
            XmlTools.AppendValue(xmlBlockCarge, "RowIndex", item.Key.ToString)
            XmlTools.AppendValue(xmlBlockCarge, "EnergyCharge", item.Value.EnergyCharge.ToString())
            XmlTools.AppendValue(xmlBlockCarge, "Uniform", item.Value.Uniform.ToString())
            XmlTools.AppendValue(xmlBlockCarge, "High", item.Value.High.ToString())
            XmlTools.AppendValue(xmlBlockCarge, "Medium", item.Value.Medium.ToString())
            XmlTools.AppendValue(xmlBlockCarge, "Low", item.Value.Low.ToString())
        Next

    End Sub

    ''' <summary>
    ''' Writes one Weekly element per day with the day's integer and the band of each hour, named by
    ''' the spelled-out hour; these names must stay identical to those in LoadXmlTypesToApply. Each
    ''' hour is looked up directly, so a day missing any of hours 0 to 23 throws
    ''' KeyNotFoundException, and keys above 23 are not written.
    ''' </summary>
    Public Sub AppendXmlTypesToApply(parent As XmlElement, values As Dictionary(Of DataSPC.Weekly, Dictionary(Of Integer, ElectricityExpense.TypesToApply)))
        Dim xmlWeekly As XmlElement = Nothing

        For Each weekItem As KeyValuePair(Of DataSPC.Weekly, Dictionary(Of Integer, ElectricityExpense.TypesToApply)) In values
            xmlWeekly = XmlTools.AppendElement(parent, "Weekly")
            XmlTools.AppendValue(xmlWeekly, "DayName", CStr(weekItem.Key))
            XmlTools.AppendValue(xmlWeekly, "Zero", CStr(weekItem.Value(0)))
            XmlTools.AppendValue(xmlWeekly, "One", CStr(weekItem.Value(1)))
            XmlTools.AppendValue(xmlWeekly, "Two", CStr(weekItem.Value(2)))
            XmlTools.AppendValue(xmlWeekly, "Three", CStr(weekItem.Value(3)))
            XmlTools.AppendValue(xmlWeekly, "Four", CStr(weekItem.Value(4)))
            XmlTools.AppendValue(xmlWeekly, "Five", CStr(weekItem.Value(5)))
            XmlTools.AppendValue(xmlWeekly, "Six", CStr(weekItem.Value(6)))
            XmlTools.AppendValue(xmlWeekly, "Seven", CStr(weekItem.Value(7)))
            XmlTools.AppendValue(xmlWeekly, "Eight", CStr(weekItem.Value(8)))
            XmlTools.AppendValue(xmlWeekly, "Nine", CStr(weekItem.Value(9)))
            XmlTools.AppendValue(xmlWeekly, "Ten", CStr(weekItem.Value(10)))
            XmlTools.AppendValue(xmlWeekly, "Eleven", CStr(weekItem.Value(11)))
            XmlTools.AppendValue(xmlWeekly, "Twelve", CStr(weekItem.Value(12)))
            XmlTools.AppendValue(xmlWeekly, "Thirteen", CStr(weekItem.Value(13)))
            XmlTools.AppendValue(xmlWeekly, "Fourteen", CStr(weekItem.Value(14)))
            XmlTools.AppendValue(xmlWeekly, "Fifteen", CStr(weekItem.Value(15)))
            XmlTools.AppendValue(xmlWeekly, "Sixteen", CStr(weekItem.Value(16)))
            XmlTools.AppendValue(xmlWeekly, "Seventeen", CStr(weekItem.Value(17)))
            XmlTools.AppendValue(xmlWeekly, "Eighteen", CStr(weekItem.Value(18)))
            XmlTools.AppendValue(xmlWeekly, "Nineteen", CStr(weekItem.Value(19)))
            XmlTools.AppendValue(xmlWeekly, "Twenty", CStr(weekItem.Value(20)))
            XmlTools.AppendValue(xmlWeekly, "TwentyOne", CStr(weekItem.Value(21)))
            XmlTools.AppendValue(xmlWeekly, "TwentyTwo", CStr(weekItem.Value(22)))
            XmlTools.AppendValue(xmlWeekly, "TwentyThree", CStr(weekItem.Value(23)))
        Next
    End Sub

    ''' <summary>
    ''' Each section is applied only if its element exists; a missing RateCharge, RateSetting or
    ''' BlockChargeTypes element leaves the current value, which after construction is the default.
    ''' </summary>
    Public Sub LoadXml(parent As XmlElement)
        Dim xmlReteBaseElement As XmlElement = Nothing
        Dim reteCharge As ElectricityExpense.RateCharge = Nothing


        ' A missing element falls back to "0", which is UniformRate.
        SelectRateChargeType = CType(CInt(XmlTools.GetElementInnerText(parent, "SelectRateChargeType", "0")), RateChargeType)

        reteCharge = New ElectricityExpense.RateCharge
        xmlReteBaseElement = parent.Item("RateCharge")
        If xmlReteBaseElement IsNot Nothing Then
            ' Each child overwrites all three rates, so when there are several children the last
            ' one wins; missing values become 0.
            For Each xmlRete As XmlElement In xmlReteBaseElement.ChildNodes
                reteCharge.High = CDec(XmlTools.GetAttributeValue(xmlRete, "High", "0"))
                reteCharge.Medium = CDec(XmlTools.GetAttributeValue(xmlRete, "Medium", "0"))
                reteCharge.Low = CDec(XmlTools.GetAttributeValue(xmlRete, "Low", "0"))
                Rate = reteCharge
            Next
        End If

        Dim applyTypes As Dictionary(Of Integer, ElectricityExpense.TypesToApply) = Nothing
        Dim weekDay As DataSPC.Weekly
        Dim xmlRateBaseElement As XmlElement = Nothing
        xmlRateBaseElement = parent.Item("RateSetting")
        If xmlRateBaseElement IsNot Nothing Then
            Dim weeklies As Dictionary(Of DataSPC.Weekly, Dictionary(Of Integer, ElectricityExpense.TypesToApply)) = New Dictionary(Of DataSPC.Weekly, Dictionary(Of Integer, ElectricityExpense.TypesToApply))
            For Each xmlTypesToApply As XmlElement In xmlRateBaseElement.ChildNodes
                ' Unlike the other reads, no fallback is given for DayName, so the day value must
                ' be present for CInt to succeed.
                weekDay = CType(CInt(XmlTools.GetAttributeValue(xmlTypesToApply, "DayName")), DataSPC.Weekly)
                applyTypes = LoadXmlTypesToApply(xmlTypesToApply)
                ' Dictionary.Add throws ArgumentException if the same day appears twice.
                weeklies.Add(weekDay, applyTypes)
            Next
            ' The schedule is replaced only after every day has been parsed, so a failure part way
            ' leaves the previous RateSetting in place.
            RateSetting = weeklies
        End If

        IsBlockRateApplied = CBool(XmlTools.GetElementInnerText(parent, "IsBlockRateApplied", "False"))
        Dim xmlBlockChargeBaseElement As XmlElement = Nothing
        xmlBlockChargeBaseElement = parent.Item("BlockChargeTypes")

        If xmlBlockChargeBaseElement IsNot Nothing Then
            Dim blockCharges As Dictionary(Of Integer, ElectricityExpense.BlockCharge) = New Dictionary(Of Integer, ElectricityExpense.BlockCharge)
            ' One structure is reused for every row; Add stores a copy of the value type, so later
            ' rows do not change earlier entries.
            Dim charge As ElectricityExpense.BlockCharge = New ElectricityExpense.BlockCharge
            Dim index As Integer
            For Each xmlTypes As XmlElement In xmlBlockChargeBaseElement.ChildNodes
                ' A missing RowIndex becomes 0; two rows with the same index make Add throw.
                index = CInt(XmlTools.GetAttributeValue(xmlTypes, "RowIndex", "0"))
                charge.EnergyCharge = CDec(XmlTools.GetAttributeValue(xmlTypes, "EnergyCharge", "0"))
                charge.Uniform = CDec(XmlTools.GetAttributeValue(xmlTypes, "Uniform", "0"))
                charge.High = CDec(XmlTools.GetAttributeValue(xmlTypes, "High", "0"))
                charge.Medium = CDec(XmlTools.GetAttributeValue(xmlTypes, "Medium", "0"))
                charge.Low = CDec(XmlTools.GetAttributeValue(xmlTypes, "Low", "0"))
                blockCharges.Add(index, charge)
            Next
            ' The dictionary is replaced, not merged, so the row at key 1 seeded by the
            ' constructor is dropped unless the XML contains it.
            BlockChargeTypes = blockCharges
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds hours 0 to 23 from the spelled-out names written by AppendXmlTypesToApply; for
    ''' example, Zero="2" becomes hour 0 mapped to Low. No fallback is given for any hour.
    ''' </summary>
    Public Function LoadXmlTypesToApply(parent As XmlElement) As Dictionary(Of Integer, ElectricityExpense.TypesToApply)
        Dim hourTypes As Dictionary(Of Integer, ElectricityExpense.TypesToApply) = New Dictionary(Of Integer, ElectricityExpense.TypesToApply)
        Return New Dictionary(Of Integer, ElectricityExpense.TypesToApply) From {
            {0, CType(CInt(XmlTools.GetAttributeValue(parent, "Zero")), TypesToApply)},
            {1, CType(CInt(XmlTools.GetAttributeValue(parent, "One")), TypesToApply)},
            {2, CType(CInt(XmlTools.GetAttributeValue(parent, "Two")), TypesToApply)},
            {3, CType(CInt(XmlTools.GetAttributeValue(parent, "Three")), TypesToApply)},
            {4, CType(CInt(XmlTools.GetAttributeValue(parent, "Four")), TypesToApply)},
            {5, CType(CInt(XmlTools.GetAttributeValue(parent, "Five")), TypesToApply)},
            {6, CType(CInt(XmlTools.GetAttributeValue(parent, "Six")), TypesToApply)},
            {7, CType(CInt(XmlTools.GetAttributeValue(parent, "Seven")), TypesToApply)},
            {8, CType(CInt(XmlTools.GetAttributeValue(parent, "Eight")), TypesToApply)},
            {9, CType(CInt(XmlTools.GetAttributeValue(parent, "Nine")), TypesToApply)},
            {10, CType(CInt(XmlTools.GetAttributeValue(parent, "Ten")), TypesToApply)},
            {11, CType(CInt(XmlTools.GetAttributeValue(parent, "Eleven")), TypesToApply)},
            {12, CType(CInt(XmlTools.GetAttributeValue(parent, "Twelve")), TypesToApply)},
            {13, CType(CInt(XmlTools.GetAttributeValue(parent, "Thirteen")), TypesToApply)},
            {14, CType(CInt(XmlTools.GetAttributeValue(parent, "Fourteen")), TypesToApply)},
            {15, CType(CInt(XmlTools.GetAttributeValue(parent, "Fifteen")), TypesToApply)},
            {16, CType(CInt(XmlTools.GetAttributeValue(parent, "Sixteen")), TypesToApply)},
            {17, CType(CInt(XmlTools.GetAttributeValue(parent, "Seventeen")), TypesToApply)},
            {18, CType(CInt(XmlTools.GetAttributeValue(parent, "Eighteen")), TypesToApply)},
            {19, CType(CInt(XmlTools.GetAttributeValue(parent, "Nineteen")), TypesToApply)},
            {20, CType(CInt(XmlTools.GetAttributeValue(parent, "Twenty")), TypesToApply)},
            {21, CType(CInt(XmlTools.GetAttributeValue(parent, "TwentyOne")), TypesToApply)},
            {22, CType(CInt(XmlTools.GetAttributeValue(parent, "TwentyTwo")), TypesToApply)},
            {23, CType(CInt(XmlTools.GetAttributeValue(parent, "TwentyThree")), TypesToApply)}
        }
    End Function

#End Region
    ''' <summary>
    ''' Gives every day 24 hours, all set to Low, so the schedule saved by AppendXmlTypesToApply is
    ''' complete from the start.
    ''' </summary>
    Private Sub SetInitializeData()

        Dim typeToApply As Dictionary(Of Integer, ElectricityExpense.TypesToApply)
        ' The loop steps through each integer value from Monday to Sunday inclusive, so it covers
        ' whatever Weekly values lie numerically between them.
        For weeklyType As DataSPC.Weekly = DataSPC.Weekly.Monday To DataSPC.Weekly.Sunday
            typeToApply = New Dictionary(Of Integer, ElectricityExpense.TypesToApply)
            For count As Integer = 0 To 23
                typeToApply.Add(count, ElectricityExpense.TypesToApply.Low)
            Next
            ' Writes through the backing field; the constructor calls this only after the
            ' dictionary exists.
            _RateSetting.Add(weeklyType, typeToApply)
        Next
    End Sub
End Class
