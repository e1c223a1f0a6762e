' Holds a mutable two-coordinate point as a value type and gives it tolerance-based comparison,
' four-decimal rounding, offsetting, rotation and text, XML and byte conversions. IsZero,
' Identical, IdenticalX and IdenticalY all go through IdenticalPointValue, which compares against
' SdoConstants.EqualPointPermitRange by default. Every rounding helper goes through
' GetRoundPointValue. ToBytes and FromBytes must keep the same X-then-Y order because both reads
' in FromBytes share the caller's ByRef startIndex.
Imports System.Xml
Imports System.Windows

<Serializable()> _
Public Structure SdoPoint
    Implements IComparable(Of SdoPoint)

    Public X As Double
    Public Y As Double

    Public Sub New(ByVal x As Double, ByVal y As Double)
        Me.X = x
        Me.Y = y
    End Sub

    Public Sub New(ByVal p As SdoPoint)
        Me.X = p.X
        Me.Y = p.Y
    End Sub

    Public Sub New(ByVal p As System.Drawing.Point)
        Me.X = p.X
        Me.Y = p.Y
    End Sub

    Public Sub New(ByVal parent As XmlElement)
        LoadXml(parent)
    End Sub

    ''' <summary>
    ''' An empty string returns at once and leaves both coordinates at the structure default of 0. A
    ''' comma is appended before splitting so that ns always has at least two entries. For example,
    ''' "3.5, 2" splits into {"3.5", " 2", ""}, and "5" splits into {"5", ""}.
    ''' </summary>
    Public Sub New(ByVal text As String)
        If text.Length = 0 Then
            Exit Sub
        End If
        Dim ns() As String = Split(text & ",", ",")
        Me.X = Utilities.ConvertValue.ToDouble(ns(0))
        Me.Y = Utilities.ConvertValue.ToDouble(ns(1))
    End Sub

    ''' <summary>
    ''' startIndex is passed by reference into FromBytes, so the caller's reading position goes
    ''' wherever FromBytes leaves it.
    ''' </summary>
    Public Sub New(ByVal bytes As Byte(), ByRef startIndex As Integer)
        Me.FromBytes(bytes, startIndex)
    End Sub

#If WPF Then
    Public Sub New(ByVal p As System.Windows.Point)
        MyBase.New()
        Me.X = p.X
        Me.Y = p.Y
    End Sub
#End If

    Public Function IsZero() As Boolean
        Return SdoPoint.IsZero(Me)
    End Function

    ''' <summary>
    ''' Returns True only when both coordinates lie within the default tolerance of 0, so a tiny
    ''' residue left by rotation still counts as zero.
    ''' </summary>
    Public Shared Function IsZero(ByVal p As SdoPoint) As Boolean
        Dim ret As Boolean = True
        If ret = True AndAlso SdoPoint.IdenticalPointValue(p.X, 0) = False Then ret = False
        If ret = True AndAlso SdoPoint.IdenticalPointValue(p.Y, 0) = False Then ret = False
        Return ret
    End Function

    Public Function Identical(ByRef p As SdoPoint) As Boolean
        Return Identical(p.X, p.Y)
    End Function

    Public Function Identical(ByVal x As Double, ByVal y As Double) As Boolean
        Dim ret As Boolean = False
        If SdoPoint.IdenticalPointValue(Me.X, x) = True AndAlso _
           SdoPoint.IdenticalPointValue(Me.Y, y) = True Then
            ret = True
        End If
        Return ret
    End Function

    Public Function IdenticalX(ByVal x As Double) As Boolean
        Return SdoPoint.IdenticalPointValue(Me.X, x)
    End Function
    Public Function IdenticalY(ByVal y As Double) As Boolean
        Return SdoPoint.IdenticalPointValue(Me.Y, y)
    End Function

    Public Shared Function IdenticalPointValue(ByVal pv1 As Double, ByVal pv2 As Double) As Boolean
        Return SdoPoint.IdenticalPointValue(pv1, pv2, SdoConstants.EqualPointPermitRange)
    End Function
    ''' <summary>
    ''' The comparison is strict. A difference exactly equal to errorRange is not identical, and an
    ''' errorRange of 0 makes even equal values fail. A NaN on either side also gives False.
    ''' </summary>
    Public Shared Function IdenticalPointValue(ByVal pv1 As Double, ByVal pv2 As Double, ByVal errorRange As Double) As Boolean
        Return (System.Math.Abs(pv1 - pv2) < errorRange)
    End Function

    ''' <summary>
    ''' Normalises two corners in place, per axis, so that Me ends up holding the minimum and maxP
    ''' the maximum. Example: Me=(5,1), maxP=(2,3) becomes Me=(2,1), maxP=(5,3).
    ''' </summary>
    Public Sub Optimize(ByRef maxP As SdoPoint)
        If Me.X > maxP.X Then
            Dim x As Double = Me.X
            Me.X = maxP.X
            maxP.X = x
        End If
        If Me.Y > maxP.Y Then
            Dim y As Double = Me.Y
            Me.Y = maxP.Y
            maxP.Y = y
        End If
    End Sub

    Public Sub RoundPoint()
        Me.X = GetRoundPointValue(Me.X)
        Me.Y = GetRoundPointValue(Me.Y)
    End Sub
    Public Function ToRoundPoint() As SdoPoint
        Return New SdoPoint(GetRoundPointValue(Me.X), GetRoundPointValue(Me.Y))
    End Function
    Public Function ToRoundX() As Double
        Return GetRoundPointValue(Me.X)
    End Function
    Public Function ToRoundY() As Double
        Return GetRoundPointValue(Me.Y)
    End Function
    Public Shared Function GetFormatString(ByVal value As String) As String
        Return GetFormatString(Utilities.ConvertValue.ToDouble(value))
    End Function
    ''' <summary>
    ''' Always prints four decimals after rounding, so 2 becomes "2.0000". The decimal separator
    ''' comes from the current culture.
    ''' </summary>
    Public Shared Function GetFormatString(ByVal value As Double) As String
        Return GetRoundPointValue(value).ToString("0." & New String("0"c, 4))
    End Function
    Public Shared Function GetRoundPoint(ByRef p As SdoPoint) As SdoPoint
        Return New SdoPoint(GetRoundPointValue(p.X), GetRoundPointValue(p.Y))
    End Function
    ''' <summary>
    ''' AwayFromZero makes a negative value round to the mirror image of its positive counterpart,
    ''' instead of using banker's rounding.
    ''' </summary>
    Public Shared Function GetRoundPointValue(ByVal pValue As Double) As Double
        Return Math.Round(pValue, 4, MidpointRounding.AwayFromZero)
    End Function

    Public Sub Offset(ByVal dp As SdoPoint)
        Me.X += dp.X
        Me.Y += dp.Y
    End Sub
    Public Sub Offset(ByVal dx As Double, ByVal dy As Double)
        Me.X += dx
        Me.Y += dy
    End Sub
    Public Function ToOffset(ByVal dp As SdoPoint) As SdoPoint
        Return New SdoPoint(Me.X + dp.X, Me.Y + dp.Y)
    End Function
    Public Function ToOffset(ByVal dx As Double, ByVal dy As Double) As SdoPoint
        Return New SdoPoint(Me.X + dx, Me.Y + dy)
    End Function

    Public Sub Subtract(ByVal dp As SdoPoint)
        Me.X -= dp.X
        Me.Y -= dp.Y
    End Sub
    Public Sub Subtract(ByVal dx As Double, ByVal dy As Double)
        Me.X -= dx
        Me.Y -= dy
    End Sub
    Public Function ToSubtract(ByVal dp As SdoPoint) As SdoPoint
        Return New SdoPoint(Me.X - dp.X, Me.Y - dp.Y)
    End Function
    Public Function ToSubtract(ByVal dx As Double, ByVal dy As Double) As SdoPoint
        Return New SdoPoint(Me.X - dx, Me.Y - dy)
    End Function

    ''' <summary>
    ''' A zero angle returns before calling SdoTools, so the point is left bit-for-bit unchanged.
    ''' </summary>
    Public Sub Rotation(ByVal centerPoint As SdoPoint, ByVal angle As Double)
        If angle = 0 Then
            Exit Sub
        End If
        Dim p As SdoPoint = SdoTools.GetRotationPoint(Me, centerPoint, angle)
        Me.X = p.X
        Me.Y = p.Y
    End Sub
    ''' <summary>
    ''' With a zero angle this returns a copy of this point.
    ''' </summary>
    Public Function ToRotation(ByVal centerPoint As SdoPoint, ByVal angle As Double) As SdoPoint
        If angle = 0 Then
            Return Me
        End If
        Return SdoTools.GetRotationPoint(Me, centerPoint, angle)
    End Function

    ''' <summary>
    ''' CInt rounds to the nearest even integer on a tie, so 2.5 gives 2 and 3.5 gives 4. A
    ''' coordinate outside the Integer range throws OverflowException.
    ''' </summary>
    Public Function ToPoint() As System.Drawing.Point
        Return New System.Drawing.Point(CInt(Me.X), CInt(Me.Y))
    End Function

    ''' <summary>
    ''' The ", " separator matches the comma split of the text constructor, provided the current
    ''' culture's number format contains no comma.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.X.ToString & ", " & Me.Y.ToString
    End Function

    ''' <summary>
    ''' The layout is X and then Y, which is the order FromBytes reads back.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Dim buf As New List(Of Byte)
        buf.AddRange(Utilities.SerializeTools.ToBytes(Me.X))
        buf.AddRange(Utilities.SerializeTools.ToBytes(Me.Y))
        Return buf.ToArray
    End Function
    Public Sub FromBytes(ByVal bytes As Byte(), ByRef startIndex As Integer)
        Me.X = Utilities.SerializeTools.ToDouble(bytes, startIndex)
        Me.Y = Utilities.SerializeTools.ToDouble(bytes, startIndex)
    End Sub

    Public Sub LoadXml(ByVal parent As XmlElement)
        Me.X = Utilities.XmlTools.GetAttributeValueDouble(parent, "X")
        Me.Y = Utilities.XmlTools.GetAttributeValueDouble(parent, "Y")
    End Sub
    Public Sub WriteXml(ByVal writer As System.Xml.XmlWriter, ByVal args As SdoWriteXmlIOArgs)
        Utilities.XmlTools.WriteAttribute(writer, "X", Me.X)
        Utilities.XmlTools.WriteAttribute(writer, "Y", Me.Y)
    End Sub

#If WPF Then
    Public Function ToMediaPoint() As System.Windows.Point
        Return New System.Windows.Point(Me.X, Me.Y)
    End Function
#End If

    ''' <summary>
    ''' Orders points lexicographically, by X and then by Y, using exact comparison with no
    ''' tolerance. Two points that Identical treats as equal can therefore still compare as unequal.
    ''' SdoPointCollection.Sort() relies on this ordering.
    ''' </summary>
    Public Function CompareTo(ByVal other As SdoPoint) As Integer Implements System.IComparable(Of SdoPoint).CompareTo
        Dim ret As Integer = 0
        If Me.X < other.X Then
            ret = -1
        ElseIf Me.X > other.X Then
            ret = 1
        ElseIf Me.Y < other.Y Then
            ret = -1
        ElseIf Me.Y > other.Y Then
            ret = 1
        End If
        Return ret
    End Function

End Structure
