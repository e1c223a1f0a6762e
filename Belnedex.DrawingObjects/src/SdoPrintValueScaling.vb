' Maps a drawing scale to a print size in millimetres by piecewise-linear interpolation over a set
' of scale/print-value pairs, and converts that size to a drawing value by multiplying by the
' scale. Value is computed lazily for the scale last given to Refresh and cached until the next
' Refresh. The byte form saves the pairs, the scale and the cache. The XML form saves only the
' pairs.
Option Strict On
Imports System.Xml

<Serializable()> _
Public Class SdoPrintValueScaling
    Implements IDisposable

    ''' <summary>
    ''' MinPrintValue is what GetPrintValue returns when no pairs exist, and in that case it is not
    ''' rounded.
    ''' </summary>
    Public Const MinPrintValue As Double = 0.01 '最小値
    Public Const MaxPrintValue As Double = 999.99 '最大値

    Private _items As New SdoScalePrintValuePairCollection
    ''' <summary>
    ''' Holds the scale last passed to Refresh, which Value and PrintValue use.
    ''' </summary>
    Private _scale As Double = 1 '対象とする図面の尺度
    ''' <summary>
    ''' _value is valid only while _valueCalced is True. Refresh clears the flag; editing Items does
    ''' not.
    ''' </summary>
    Private _value As Single = 0
    Private _valueCalced As Boolean = False
    Private _isDisposed As Boolean = False

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal source As SdoPrintValueScaling)
        MyBase.New()
        Me.Import(source)
    End Sub

    Public Sub New(ByVal parent As XmlElement, ByVal args As SdoReadXmlIOArgs)
        MyBase.New()
        Me.LoadXml(parent, args)
    End Sub

    Public Sub New(ByVal bytes As Byte(), ByRef startIndex As Integer)
        MyBase.New()
        Me.FromBytes(bytes, startIndex)
    End Sub

    ''' <summary>
    ''' Disposal only releases the pair collection, so Items returns Nothing afterwards.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Me._isDisposed = False Then
            Me._items = Nothing
            Me._isDisposed = True
        End If
    End Sub
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Equality compares the display Text, so the pairs and their order decide it, while _scale and
    ''' the cache are ignored. Any other kind of object falls back to reference equality.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim ret As Boolean = False
        Dim other As SdoPrintValueScaling = TryCast(obj, SdoPrintValueScaling)
        If other Is Nothing = False Then
            If Me.Text = other.Text Then
                ret = True
            End If
        Else
            ret = MyBase.Equals(obj)
        End If
        Return ret
    End Function

    Public ReadOnly Property Items() As SdoScalePrintValuePairCollection
        Get
            Return Me._items
        End Get
    End Property
    Public Function IsValue() As Boolean
        If Me.Items.Count = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' With one pair, only its print value is shown and the scale is omitted. With several, they
    ''' are listed in collection order, for example "1/100=1.5mm, 1/200=2mm", and Substring(2)
    ''' strips the leading ", ".
    ''' </summary>
    Public ReadOnly Property Text() As String
        Get
            Dim ret As String = ""
            If Me.Items.Count = 0 Then
                ret = "(設定値なし)"
            ElseIf Me.Items.Count = 1 Then
                ret = Me.Items(0).PrintValue.ToString & "mm"
            Else
                Dim i As SdoScalePrintValuePair
                For Each i In Me.Items
                    ret &= ", 1/" & i.Scale.ToString & "=" & i.PrintValue.ToString & "mm"
                Next
                ret = ret.Substring(2)
            End If
            Return ret
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return "印刷時: " & Me.Text
    End Function

    ''' <summary>
    ''' The value is computed once per Refresh. Changes made to Items after the first read are not
    ''' reflected until Refresh is called again.
    ''' </summary>
    Public ReadOnly Property Value() As Single
        Get
            If Me._valueCalced = False Then
                Me._valueCalced = True
                Me._value = Me.GetValue(Me._scale)
            End If
            Return Me._value
        End Get
    End Property

    Public ReadOnly Property PrintValue() As Double
        Get
            Return Me.GetPrintValue(Me._scale)
        End Get
    End Property
    ''' <summary>
    ''' Sorts a copy so that Items keeps its order. The code relies on Sort ordering the pairs by
    ''' ascending Scale. Scales outside the range clamp to the end values, and scales in between
    ''' interpolate. Example: pairs (100, 1) and (200, 3) at scale 150 give 1 + 2 × 50 / 100 = 2,
    ''' scale 50 gives 1, and scale 300 gives 3. The result is then rounded to two decimals.
    ''' </summary>
    Public Function GetPrintValue(ByVal scale As Double) As Double
        Dim ret As Double = SdoPrintValueScaling.MinPrintValue
        Dim its As New SdoScalePrintValuePairCollection(Me.Items)
        If its.Count <> 0 Then
            its.Sort()
            If scale <= its(0).Scale Then
                ret = its(0).PrintValue
            ElseIf scale >= its(its.Count - 1).Scale Then
                ret = its(its.Count - 1).PrintValue
            Else
                Dim i As Integer
                For i = 0 To its.Count - 2
                    Dim p1 As SdoScalePrintValuePair = its(i)
                    Dim p2 As SdoScalePrintValuePair = its(i + 1)
                    If scale = p1.Scale Then
                        ret = p1.PrintValue
                        Exit For
                    ElseIf scale = p2.Scale Then
                        ret = p2.PrintValue
                        Exit For
                    ElseIf scale > p1.Scale AndAlso scale < p2.Scale Then
                        ret = (p2.PrintValue - p1.PrintValue) * (scale - p1.Scale) / (p2.Scale - p1.Scale) + p1.PrintValue
                        Exit For
                    End If
                Next i
            End If
            ret = Math.Round(ret, 2, MidpointRounding.AwayFromZero)
        End If
        Return ret
    End Function

    Public Function GetValue(ByVal scale As Double) As Single
        Return SdoPrintValueScaling.PrintValueToValue(scale, Me.GetPrintValue(scale))
    End Function
    ''' <summary>
    ''' Example: a print value of 2 at scale 100 gives 200.0, rounded to one decimal.
    ''' ValueToPrintValue reverses this, giving 200 / 100 = 2 rounded to two decimals.
    ''' </summary>
    Public Shared Function PrintValueToValue(ByVal scale As Double, ByVal printValue As Double) As Single
        Return CSng(Math.Round(printValue * scale, 1, MidpointRounding.AwayFromZero))
    End Function
    Public Shared Function ValueToPrintValue(ByVal scale As Double, ByVal value As Single) As Double
        Return Math.Round(value / scale, 2, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' Only invalidates the cache; Value recomputes on its next read.
    ''' </summary>
    Public Sub Refresh(ByVal scale As Double)
        Me._scale = scale
        Me._valueCalced = False
    End Sub

    ''' <summary>
    ''' Copies the cached value and its flag as well, so the copy returns the same Value without
    ''' recomputing.
    ''' </summary>
    Public Overridable Sub Import(ByVal source As SdoPrintValueScaling)
        Me.Items.Import(source.Items)
        Me._scale = source._scale
        Me._value = source._value
        Me._valueCalced = source._valueCalced
    End Sub

    ''' <summary>
    ''' The order is pairs, scale, cached value, cache flag, and FromBytes reads back in exactly
    ''' this order.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Dim buf As New List(Of Byte)
        buf.AddRange(Me.Items.ToBytes)
        buf.AddRange(Utilities.SerializeTools.ToBytes(Me._scale))
        buf.AddRange(Utilities.SerializeTools.ToBytes(Me._value))
        buf.AddRange(Utilities.SerializeTools.ToBytes(Me._valueCalced))
        Return buf.ToArray
    End Function
    Public Sub FromBytes(ByVal bytes As Byte(), ByRef startIndex As Integer)
        Me.Items.FromBytes(bytes, startIndex)
        Me._scale = Utilities.SerializeTools.ToDouble(bytes, startIndex)
        Me._value = Utilities.SerializeTools.ToSingle(bytes, startIndex)
        Me._valueCalced = Utilities.SerializeTools.ToBoolean(bytes, startIndex)
    End Sub

    ''' <summary>
    ''' Only the pairs are restored, while _scale and the cached Value keep their previous state. A
    ''' missing Items element leaves the list empty.
    ''' </summary>
    Public Overridable Sub LoadXml(ByVal parent As XmlElement, ByVal args As SdoReadXmlIOArgs)
        Me.Items.Clear()
        If Utilities.XmlTools.ContainsChildElement(parent, "Items") Then
            Me.Items.LoadXml(parent("Items"))
        End If
    End Sub
    ''' <summary>
    ''' No Items element is written for an empty list, which LoadXml reads back as an empty list.
    ''' </summary>
    Public Overridable Sub WriteXml(ByVal writer As Xml.XmlWriter, ByVal args As SdoWriteXmlIOArgs)
        If Me.Items.Count <> 0 Then
            writer.WriteStartElement("Items")
            Me.Items.WriteXml(writer, args)
            writer.WriteEndElement()
        End If
    End Sub

End Class
