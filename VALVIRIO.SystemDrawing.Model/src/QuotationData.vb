' Holds a quotation's header values and its unit price lines, and copies them from another
' quotation or to and from XML. Import copies each price line into this quotation's own list.
' LoadXml and AppendXml use the same names, so a saved quotation reads back with the same values.
Imports System.Xml
Imports System.Windows.Forms
Imports Belnedex.ExBook.EC
Imports System.Collections.Generic
Imports System.Xml.Serialization

Public Class QuotationData
    Public Property QuoteNumber As Integer = 0
    Public Property Revision As Integer = 0
    Public Property QuoteReference As String = Nothing
    Public Property MarkUp As Decimal = 0D
    Public Property Notes As String = Nothing

    ''' <summary>
    ''' The constructor creates this list empty. LoadXml replaces it only when an UnitPricingDatas
    ''' element exists and otherwise keeps the previous lines.
    ''' </summary>
    Public Property UnitPricingDatas As List(Of UnitPricingData) = Nothing

    Public Sub New()
        Me.UnitPricingDatas = New List(Of UnitPricingData)()
    End Sub

    ''' <summary>
    ''' Refills this quotation's own list instead of sharing item's list, so later edits to one
    ''' quotation's lines leave the other unchanged.
    ''' </summary>
    Public Sub Import(ByVal item As QuotationData)
        Me.QuoteNumber = item.QuoteNumber
        Me.Revision = item.Revision
        Me.QuoteReference = item.QuoteReference
        Me.MarkUp = item.MarkUp
        Me.Notes = item.Notes

        Me.UnitPricingDatas.Clear()
        For Each temp As UnitPricingData In item.UnitPricingDatas
            Dim up = New UnitPricingData()
            up.masterDataKey = temp.masterDataKey
            up.objectKey = temp.objectKey
            up.price = temp.price
            up.description = temp.description
            up.quantity = temp.quantity
            up.tubingSystemKey = temp.tubingSystemKey
            up.antiCorrosionPrice = temp.antiCorrosionPrice
            Me.UnitPricingDatas.Add(up)
        Next
    End Sub

    Public Sub LoadXml(ByVal parent As XmlElement)
        ' Missing attributes fall back to "0" or "", so a bare element loads as quote 0, revision
        ' 0, no markup, and empty reference and notes.
        Me.QuoteNumber = CInt(XmlTools.GetAttributeValue(parent, "QuoteNumber", "0"))
        Me.Revision = CInt(XmlTools.GetAttributeValue(parent, "Revision", "0"))
        Me.QuoteReference = XmlTools.GetAttributeValue(parent, "QuoteReference", "")
        Me.MarkUp = CDec(XmlTools.GetAttributeValue(parent, "MarkUp", "0"))
        Me.Notes = XmlTools.GetAttributeValue(parent, "Notes", "")

        Dim user As XmlElement = parent.Item("UnitPricingDatas")
        If user IsNot Nothing Then
            Me.UnitPricingDatas = New List(Of UnitPricingData)()
            For Each childNode As XmlElement In user.ChildNodes
                Dim u = New UnitPricingData()
                u.LoadXml(childNode)
                Me.UnitPricingDatas.Add(u)
            Next
        End If
    End Sub

    Public Sub AppendXml(ByVal parent As XmlElement)
        XmlTools.AppendValue(parent, "QuoteNumber", Me.QuoteNumber.ToString)
        XmlTools.AppendValue(parent, "Revision", Me.Revision.ToString)
        XmlTools.AppendValue(parent, "QuoteReference", Me.QuoteReference)
        XmlTools.AppendValue(parent, "MarkUp", Me.MarkUp.ToString)
        XmlTools.AppendValue(parent, "Notes", Me.Notes)

        ' The UnitPricingDatas element is always written, even when empty. The null check covers a
        ' list set to Nothing through the public property.
        Dim quotation As XmlElement = XmlTools.AppendElement(parent, "UnitPricingDatas")
        If Me.UnitPricingDatas IsNot Nothing Then
            For Each u As UnitPricingData In Me.UnitPricingDatas
                Dim user As XmlElement = XmlTools.AppendElement(quotation, "UnitPricingData")
                u.AppendXml(user)
            Next
        End If
    End Sub
End Class
