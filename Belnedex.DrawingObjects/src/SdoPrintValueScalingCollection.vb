' Keeps a list of SdoPrintValueScaling items that can be filled from another list or loaded from
' XML, and saved back to XML with each item in its own Item element. Import and LoadXml clear the
' list first, so they replace the contents rather than append. The non-empty constructors just
' delegate to them.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports Belnedex.DrawingObjects.Utilities
Imports System.Xml

<Serializable()> Public Class SdoPrintValueScalingCollection
    Inherits List(Of SdoPrintValueScaling)

#Region "コンストラクタ"

    Public Sub New()

        '処理なし

    End Sub

    Public Sub New(ByVal source As SdoPrintValueScalingCollection)

        Me.Import(source)

    End Sub

    Public Sub New(ByVal parent As XmlElement, ByVal args As SdoReadXmlIOArgs)

        Me.LoadXml(parent, args)

    End Sub

#End Region

#Region "イニシャライズ"

    Public Overridable Overloads Sub Import(ByVal source As SdoPrintValueScalingCollection)

        Me.Clear()

        For Each item As SdoPrintValueScaling In source

            ' Each source item is passed to the item constructor and the new object is added, so
            ' the two lists hold different item objects.
            Me.Add(New SdoPrintValueScaling(item))

        Next

    End Sub

    Public Overridable Sub LoadXml(ByVal parent As XmlElement, ByVal args As SdoReadXmlIOArgs)

        Me.Clear()

        For Each childNode As XmlElement In parent.ChildNodes
            ' Elements with any other name are skipped, so LoadXml reads back exactly the Item
            ' elements that WriteXml writes.
            If childNode.Name = "Item" Then
                Me.Add(New SdoPrintValueScaling(childNode, args))
            End If
        Next

    End Sub

    Public Overridable Sub WriteXml(ByVal writer As XmlWriter, ByVal args As SdoWriteXmlIOArgs)

        For Each item As SdoPrintValueScaling In Me

            writer.WriteStartElement("Item")
            item.WriteXml(writer, args)
            writer.WriteEndElement()

        Next

    End Sub

#End Region

End Class
