' Pairs a scale with a print value and orders pairs by scale alone. Pairs can be stored as XML
' attributes or as a byte sequence of two doubles, and Value turns a pair into a single value
' through SdoPrintValueScaling.PrintValueToValue.
Imports System.Xml
Imports Belnedex.DrawingObjects.Utilities

<Serializable()> Public Class SdoScalePrintValuePair
    Implements IComparable(Of SdoScalePrintValuePair)

#Region "コンストラクタ"

    Public Sub New()

        '処理なし

    End Sub

    Public Sub New(ByVal scale As Double, ByVal printValue As Double)

        Me.Scale = scale

        Me.PrintValue = printValue

    End Sub

    Public Sub New(ByVal source As SdoScalePrintValuePair)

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
    ''' Recomputed from the current fields on every read; nothing is cached.
    ''' </summary>
    Public ReadOnly Property Value() As Single
        Get
            Return SdoPrintValueScaling.PrintValueToValue(Me.Scale, Me.PrintValue)
        End Get
    End Property

    Public Scale As Double = 1

    Public PrintValue As Double = 1

    Public Sub Import(ByVal item As SdoScalePrintValuePair)

        Me.Scale = item.Scale

        Me.PrintValue = item.PrintValue

    End Sub

    ''' <summary>
    ''' Writes Scale and then PrintValue; FromBytes must read them in the same order.
    ''' </summary>
    Public Function ToBytes() As Byte()

        Dim result As New List(Of Byte)

        result.AddRange(SerializeTools.ToBytes(Me.Scale))
        result.AddRange(SerializeTools.ToBytes(Me.PrintValue))

        Return result.ToArray()

    End Function

    ''' <summary>
    ''' Both reads share the ByRef startIndex, so the caller's read position is carried past this
    ''' pair for the next read.
    ''' </summary>
    Public Sub FromBytes(ByVal bytes As Byte(), ByRef startIndex As Integer)

        Me.Scale = SerializeTools.ToDouble(bytes, startIndex)
        Me.PrintValue = SerializeTools.ToDouble(bytes, startIndex)

    End Sub

    ''' <summary>
    ''' Compares Scale only. For example, (2, 5) against (3, 1) gives -1, and two pairs with equal
    ''' Scale give 0 whatever their PrintValue. Passing Nothing throws when other.Scale is read.
    ''' </summary>
    Public Function CompareTo(ByVal other As SdoScalePrintValuePair) As Integer Implements System.IComparable(Of SdoScalePrintValuePair).CompareTo

        Dim result As Integer = 0

        If Me.Scale < other.Scale Then
            result = -1
        ElseIf Me.Scale > other.Scale Then
            result = 1
        End If

        Return result

    End Function

    Public Overridable Sub LoadXml(ByVal parent As XmlElement)

        Me.Scale = XmlTools.GetAttributeValue(parent, "Scale", Me.Scale)
        Me.PrintValue = XmlTools.GetAttributeValue(parent, "PrintValue", Me.PrintValue)

    End Sub

    Public Overridable Sub WriteXml(ByVal writer As XmlWriter, ByVal args As SdoWriteXmlIOArgs)

        XmlTools.WriteAttribute(writer, "Scale", Me.Scale, True)
        XmlTools.WriteAttribute(writer, "PrintValue", Me.PrintValue, True)

    End Sub

#End Region

End Class
