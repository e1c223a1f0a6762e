' Keeps an ordered list of scale and print-value pairs. The list can be copied from another list,
' and it can be saved to and loaded from bytes or XML; each load clears the list first. The byte
' form is a count followed by the bytes of each pair, and the XML form is one Item element per
' pair.
Imports System.runtime.InteropServices
Imports System.Collections.Generic
Imports System.Xml
Imports Belnedex.DrawingObjects.Utilities

<Serializable()> Public Class SdoScalePrintValuePairCollection
    Inherits List(Of SdoScalePrintValuePair)

#Region "コンストラクタ"

    Public Sub New()

        '処理なし

    End Sub

    Public Sub New(ByVal source As SdoScalePrintValuePairCollection)

        Me.Import(source)

    End Sub

    Public Sub New(ByVal parent As XmlElement)

        Me.LoadXml(parent)

    End Sub

    Public Sub New(ByVal bytes As Byte(), ByRef startIndex As Integer)

        Me.FromBytes(bytes, startIndex)

    End Sub

#End Region

#Region "イニシャライズ"

    ''' <summary>
    ''' Each item is rebuilt with the pair's copy constructor, so the two lists hold different pair
    ''' objects.
    ''' </summary>
    Public Overridable Overloads Sub Import(ByVal source As SdoScalePrintValuePairCollection)

        Me.Clear()

        For Each item As SdoScalePrintValuePair In source

            Me.Add(New SdoScalePrintValuePair(item))

        Next

    End Sub

    ''' <summary>
    ''' The count goes first so that FromBytes knows how many pairs to read.
    ''' </summary>
    Public Function ToBytes() As Byte()

        Dim result As New List(Of Byte)

        result.AddRange(SerializeTools.ToBytes(Me.Count))

        For Each item As SdoScalePrintValuePair In Me

            result.AddRange(item.ToBytes())

        Next

        Return result.ToArray()

    End Function

    Public Sub FromBytes(ByVal bytes As Byte(), ByRef startIndex As Integer)

        Me.Clear()

        ' The end bound of a VB For loop is evaluated once on entry, so the count is read before
        ' the first pair. A count of 0 leaves the list empty.
        For itemIndex As Integer = 0 To SerializeTools.ToInteger(bytes, startIndex) - 1

            Me.Add(New SdoScalePrintValuePair(bytes, startIndex))

        Next

    End Sub

    Public Overridable Sub LoadXml(ByVal parent As XmlElement)

        Me.Clear()

        For Each childNode As XmlElement In parent.ChildNodes

            ' Children with any other name are skipped, so only the Item elements that WriteXml
            ' produces are read.
            If childNode.Name = "Item" Then
                Me.Add(New SdoScalePrintValuePair(childNode))
            End If

        Next

    End Sub

    Public Overridable Sub WriteXml(ByVal writer As XmlWriter, ByVal args As SdoWriteXmlIOArgs)

        For Each item As SdoScalePrintValuePair In Me

            writer.WriteStartElement("Item")
            item.WriteXml(writer, args)
            writer.WriteEndElement()

        Next

    End Sub

#End Region

End Class
