' Holds one floor's routing parameters: start, end, up and down points, each paired with an
' integer key, plus riser flags, link lists and in/out link counts. Each Set*Param method writes
' one point and its key together. All fields are public and can be changed directly as well.
Imports System
Imports System.Xml.Serialization
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.MultiLanguage
Partial Public Class AutoWiring

#Region "Nested Classes"
    ''' <summary>
    ''' フロア位置パラメータクラス
    ''' </summary>
    Partial Public Class FloorPositionParam

        Public _floorKey As Integer = 0
        ''' <summary>
        ''' -1 means no floor index has been assigned, while the floor key starts at 0.
        ''' </summary>
        Public _floorIndex As Integer = -1

        Public _setOutdoorUnit As Boolean = False
        Public _useMiddleRiser As Boolean = False
        Public _middleRiserNum As Integer = 0
        Public _useTwoRiserFloor As Boolean = False

        Public _startPos As SdoPoint = New SdoPoint(0, 0)
        Public _endPos As SdoPoint = New SdoPoint(0, 0)
        Public _upPos As SdoPoint = New SdoPoint(0, 0)
        Public _downPos As SdoPoint = New SdoPoint(0, 0)
        Public _startKey As Integer = 0
        Public _endKey As Integer = 0
        Public _upKey As Integer = 0
        Public _downKey As Integer = 0

        ''' <summary>
        ''' Each starts as its own empty list, so callers can add to it without first creating it.
        ''' </summary>
        Public _startPLinkList As New List(Of Integer)
        Public _endPLinkList As New List(Of Integer)

        Public _inLinkCount As Integer = 0
        Public _outLinkCount As Integer = 0

        ''' <summary>
        ''' Overwrites both values; omitting key resets it to 0 rather than keeping the previous
        ''' key.
        ''' </summary>
        Public Sub SetStartParam(pos As SdoPoint, Optional key As Integer = 0)
            _startPos = pos
            _startKey = key
        End Sub

        Public Sub SetEndParam(pos As SdoPoint, Optional key As Integer = 0)
            _endPos = pos
            _endKey = key
        End Sub

        Public Sub SetUpParam(pos As SdoPoint, Optional key As Integer = 0)
            _upPos = pos
            _upKey = key
        End Sub

        Public Sub SetDownParam(pos As SdoPoint, Optional key As Integer = 0)
            _downPos = pos
            _downKey = key
        End Sub

        ''' <summary>この階に指定されたリザーか (not set by this program's data)</summary>
        Public Function IsDefinedFloor(riser As Riser) As Boolean
            ' Returns False for any riser argument, so no riser is reported as defined on this
            ' floor.
            Return False
        End Function

    End Class

#End Region

End Class
