' Power wiring lines on a drawing; each PowerWire keeps two end pins, a colour, a wire type, a
' floor key and a polyline shape on the tubing system's page. PowerWires creates and owns them by
' key. The geometry helpers compare squared distances, so no square root is taken: GetLength2
' gives a wire's length, GetConnectWire finds touching ends, and IsNearPin1 picks the closer end.
' GetIsolatorWireVertex uses these helpers to turn a wire's single input or output neighbour,
' either an indoor unit or another wire, into an ordered vertex list. Pin1 and Pin2 are separate
' from the shape's vertexes; TakeInShapeParam copies the vertexes back into them, and the
' pin-based helpers and AppendXml use only the pins.
Imports System.Drawing
Imports Belnedex.DrawingObjects

<Serializable()> _
Public Class PowerWire
    Inherits SpgDocumentCountKeyObjectItemBase(Of PowerWires, PowerWire)

    Private _type As PowerWireTypeKeys = PowerWireTypeKeys.単相
    Private _shape As SdoPolylineShape = Nothing
    Private _floorKey As Integer = 0
    Private _pin1 As SdoPoint
    Private _pin2 As SdoPoint
    Private _lineColor As Color
    Private _drawColorType As TubingSystem.PowerBaseData.ColorType = TubingSystem.PowerBaseData.ColorType.未接続
    Private _setOrderBack As Boolean = False
    ''' <summary>
    ''' This field and the four that follow are not copied by Import and are not read or written by
    ''' the XML methods in this class.
    ''' </summary>
    Private _connectOUKey As Integer = 0
    Private _connectIUKey As Integer = 0
    Private _loopWires As Boolean = False
    Private _cadPin1 As SdoPoint
    Private _cadPin2 As SdoPoint

    Public Sub New(ByVal ownerCollection As PowerWires, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    Public Overloads Sub Import(ByVal item As PowerWire)
        Call Import(item, True)
    End Sub

    Public Overloads Sub Import(ByVal item As PowerWire, ByVal shapeImport As Boolean)
        MyBase.Import(item)

        ' Only the wire type, floor key, pins, colour, draw colour type and order flag are copied
        ' here; the shape is handled below.
        Me.Type = item.Type
        Me.FloorKey = item.FloorKey
        Me.Pin1 = item.Pin1
        Me.Pin2 = item.Pin2
        Me.LineColor = item.LineColor
        Me.DrawColorType = item.DrawColorType
        Me.SetOrderBack = item.SetOrderBack

        If shapeImport = True Then
            If Me._shape Is Nothing Then
                ' An empty polyline is created on the page only when none exists, and the source
                ' shape's data is then copied into it; item.Shape must not be Nothing.
                Me._shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddPolyline(-1)
            End If
            Me._shape.Import(item.Shape)
            Me.Shape.Refresh()
            Me.Shape.Tag = Me
        End If
    End Sub


    '''<summary>シェイプ</summary>
    Public Property Shape() As SdoPolylineShape
        Get
            Return _shape
        End Get
        Set(ByVal value As SdoPolylineShape)
            _shape = value
        End Set
    End Property
    '''<summary>配線種類</summary>
    Public Property Type() As PowerWireTypeKeys
        Get
            Return _type
        End Get
        Set(ByVal value As PowerWireTypeKeys)
            _type = value
        End Set
    End Property
    '''<summary>フロアキー（電源配線の場合、室外機が設置されているフロアキー）</summary>
    Public Property FloorKey() As Integer
        Get
            Return _floorKey
        End Get
        Set(ByVal value As Integer)
            _floorKey = value
        End Set
    End Property
    '''<summary>シェイプ端点1</summary>
    Public Property Pin1() As SdoPoint
        Get
            Return _pin1
        End Get
        Set(ByVal value As SdoPoint)
            _pin1 = value
        End Set
    End Property
    '''<summary>シェイプ端点2</summary>
    Public Property Pin2() As SdoPoint
        Get
            Return _pin2
        End Get
        Set(ByVal value As SdoPoint)
            _pin2 = value
        End Set
    End Property
    '''<summary>ラインカラー</summary>
    Public Property LineColor() As Color
        Get
            Return _lineColor
        End Get
        Set(ByVal value As Color)
            _lineColor = value
        End Set
    End Property
    '''<summary>描画色タイプ(室内機結線数別)</summary>
    Public Property DrawColorType() As TubingSystem.PowerBaseData.ColorType
        Get
            Return _drawColorType
        End Get
        Set(ByVal value As TubingSystem.PowerBaseData.ColorType)
            _drawColorType = value
        End Set
    End Property
    '''<summary>背景に回すフラグ</summary>
    Public Property SetOrderBack() As Boolean
        Get
            Return _setOrderBack
        End Get
        Set(ByVal value As Boolean)
            _setOrderBack = value
        End Set
    End Property
    '''<summary>接続している室外機モデルキー</summary>
    Public Property ConnectOUKey() As Integer
        Get
            Return _connectOUKey
        End Get
        Set(ByVal value As Integer)
            _connectOUKey = value
        End Set
    End Property
    '''<summary>接続している室内機モデルキー</summary>
    Public Property ConnectIUKey() As Integer
        Get
            Return _connectIUKey
        End Get
        Set(ByVal value As Integer)
            _connectIUKey = value
        End Set
    End Property
    '''<summary>ループ線フラグ</summary>
    Public Property LoopWires() As Boolean
        Get
            Return _loopWires
        End Get
        Set(ByVal value As Boolean)
            _loopWires = value
        End Set
    End Property
    '''<summary>CAD用ポイント1</summary>
    Public Property CadPin1() As SdoPoint
        Get
            Return _cadPin1
        End Get
        Set(ByVal value As SdoPoint)
            _cadPin1 = value
        End Set
    End Property
    '''<summary>CAD用ポイント2</summary>
    Public Property CadPin2() As SdoPoint
        Get
            Return _cadPin2
        End Get
        Set(ByVal value As SdoPoint)
            _cadPin2 = value
        End Set
    End Property

    ''' <summary>座標情報を取り込み</summary>
    Public Sub TakeInShapeParam()
        ' Only vertexes 0 and 1 are read, so the shape needs at least two vertexes, and any
        ' further ones are ignored. Without a shape, nothing changes.
        If Not Me.Shape Is Nothing Then
            Me.Pin1 = Me.Shape.Vertexes.Item(0)
            Me.Pin2 = Me.Shape.Vertexes.Item(1)
            Me.LineColor = Me.Shape.LineColor
        End If
    End Sub


    ''' <summary>チェック対象の電源配線と接続している座標を返す</summary>
    Public Function GetConnectionPoint(ByVal checkWire As PowerWire, ByRef connectPoint As SdoPoint) As Boolean
        ' Works on the live shape vertexes rather than Pin1 and Pin2, and needs an exact match
        ' (CompareTo = 0), with no tolerance. This wire's vertex 0 is tested first, so it wins
        ' when both ends match.
        If Me.Shape Is Nothing Then
            Return False
        End If

        If checkWire Is Nothing OrElse checkWire.Shape Is Nothing Then
            Return False
        End If

        If Me.Shape.Vertexes.Item(0).CompareTo(checkWire.Shape.Vertexes.Item(0)) = 0 OrElse Me.Shape.Vertexes.Item(0).CompareTo(checkWire.Shape.Vertexes.Item(1)) = 0 Then
            connectPoint = Me.Shape.Vertexes.Item(0)
            Return True
        ElseIf Me.Shape.Vertexes.Item(1).CompareTo(checkWire.Shape.Vertexes.Item(0)) = 0 OrElse Me.Shape.Vertexes.Item(1).CompareTo(checkWire.Shape.Vertexes.Item(1)) = 0 Then
            connectPoint = Me.Shape.Vertexes.Item(1)
            Return True
        End If

        Return False
    End Function

    Public Function GetIsolatorWireVertex(ByVal iuConnectWireOn As Boolean, Optional offsetX As Integer = 0, Optional offsetY As Integer = 0) As List(Of SdoPoint)
        ' The 50-unit minimum length is squared to compare with GetLength2. For example,
        ' (0,0)-(30,40) gives 2500, which is not below the limit, so the wire qualifies;
        ' (0,0)-(30,30) gives 1800, so the method returns Nothing.
        Dim permittedLimit As Integer = 50 * 50
        If GetLength2() < permittedLimit Then   'ある程度長さがあるか？
            Return Nothing
        End If

        ' Do ... Loop While False runs once; Exit Do skips straight to the output-side block
        ' below.
        Do
            If Me.InItems.Count = 1 Then
                If iuConnectWireOn Then
                    ' Case 1: the only input is an indoor unit and the first output is not. The
                    ' method returns this wire's two pins, with the pin nearer to the unit's
                    ' offset pin first.
                    Dim inIU = TryCast(InItems(0), IndoorUnit)  'まず、INアイテムを取得
                    If inIU IsNot Nothing Then  '入力がIUなら
                        If OutItems.Count >= 1 AndAlso (TypeOf (OutItems(0)) IsNot IndoorUnit) Then
                            Dim vLists = New List(Of SdoPoint)
                            ' IsNearPin1 returns -1, which is True, only when Pin1 is strictly
                            ' closer. A tie therefore puts Pin2 first.
                            If IsNearPin1(CInt(inIU.Shape.Pin.X + offsetX), CInt(inIU.Shape.Pin.Y + offsetY)) Then
                                vLists.Add(Me.Pin1)
                                vLists.Add(Me.Pin2)
                            Else
                                vLists.Add(Me.Pin2)
                                vLists.Add(Me.Pin1)
                            End If
                            Return vLists
                        End If
                    End If
                End If
                ' Case 2: the only input is another wire. The wires must list each other, the
                ' other wire must feed exactly one indoor unit, and when iuConnectWireOn is set
                ' that wire must be shorter than 50 units.
                Dim pw = TryCast(InItems(0), PowerWire)
                If pw IsNot Nothing Then
                    If pw.InItems.Contains(Me) Then
                        If pw.OutItems.Count = 1 AndAlso (TypeOf (pw.OutItems(0)) Is IndoorUnit) AndAlso (iuConnectWireOn = False OrElse pw.GetLength2 < permittedLimit) Then
                            Dim vLists = New List(Of SdoPoint)
                            ' A tolerance of 1 means the ends must lie within 1 unit.
                            ' GetConnectWire's result is ignored, so when no ends are that close,
                            ' an empty list is returned instead of Nothing.
                            GetConnectWire(pw, 1, vLists)
                            Return vLists
                        Else
                            Exit Do
                        End If
                    ElseIf pw.OutItems.Contains(Me) Then
                        ' This test is the same as the one above, written with the negation
                        ' outside: it fails only when iuConnectWireOn is set and the other wire is
                        ' at least 50 units long.
                        If pw.InItems.Count = 1 AndAlso (TypeOf (pw.InItems(0)) Is IndoorUnit) AndAlso (iuConnectWireOn = True AndAlso pw.GetLength2 >= permittedLimit) = False Then
                            Dim vLists = New List(Of SdoPoint)
                            GetConnectWire(pw, 1, vLists)
                            Return vLists
                        Else
                            Exit Do
                        End If
                    End If
                End If
            End If
        Loop While False

        Do
            ' Mirror of the block above for the single output item. It is reached when the input
            ' side had no single item or gave no result.
            If Me.OutItems.Count = 1 Then
                If iuConnectWireOn Then
                    Dim outIU = TryCast(OutItems(0), IndoorUnit)  'まず、OUTアイテムを取得
                    If outIU IsNot Nothing Then  '出力がIUなら
                        If InItems.Count >= 1 AndAlso (TypeOf (InItems(0)) IsNot IndoorUnit) Then
                            Dim vLists = New List(Of SdoPoint)
                            If IsNearPin1(CInt(outIU.Shape.Pin.X + offsetX), CInt(outIU.Shape.Pin.Y + offsetY)) Then
                                vLists.Add(Me.Pin1)
                                vLists.Add(Me.Pin2)
                            Else
                                vLists.Add(Me.Pin2)
                                vLists.Add(Me.Pin1)
                            End If
                            Return vLists
                        End If
                    End If
                End If
                Dim pw = TryCast(OutItems(0), PowerWire)
                If pw IsNot Nothing Then
                    If pw.InItems.Contains(Me) Then
                        If pw.OutItems.Count = 1 AndAlso (TypeOf (pw.OutItems(0)) Is IndoorUnit) AndAlso (iuConnectWireOn = False OrElse pw.GetLength2 < permittedLimit) Then
                            Dim vLists = New List(Of SdoPoint)
                            GetConnectWire(pw, 1, vLists)
                            Return vLists
                        Else
                            Exit Do
                        End If
                    ElseIf pw.OutItems.Contains(Me) Then
                        If pw.InItems.Count = 1 AndAlso (TypeOf (pw.InItems(0)) Is IndoorUnit) AndAlso (iuConnectWireOn = True AndAlso pw.GetLength2 >= permittedLimit) = False Then
                            Dim vLists = New List(Of SdoPoint)
                            GetConnectWire(pw, 1, vLists)
                            Return vLists
                        Else
                            Exit Do
                        End If
                    End If
                End If
            End If
        Loop While False
        ' Reached when neither side has a single indoor-unit or wire neighbour that qualifies.
        Return Nothing

    End Function

    ''' <summary>
    ''' Tests the ends in this order: Pin1-Pin1, Pin2-Pin1, Pin1-Pin2, Pin2-Pin2; the first pair
    ''' within permitted units wins. The list holds this wire's matched end, then its other end,
    ''' then checkWire's unmatched end. For example, this wire (0,0)-(100,0) and checkWire
    ''' (100,1)-(100,80) with permitted 1: the first test gives 10001, the second gives 1 ≤ 1, so
    ''' the list is (100,0),(0,0),(100,80). The default of 0 requires identical points.
    ''' </summary>
    Public Function GetConnectWire(ByVal checkWire As PowerWire, Optional ByVal permitted As Integer = 0, Optional ByVal vertexList As List(Of SdoPoint) = Nothing) As Boolean
        Dim permitted2 As Integer = permitted * permitted
        If vertexList IsNot Nothing Then
            vertexList.Clear()
        End If
        ' The ^ operator works in Double, so squaring large coordinates cannot overflow Integer.
        If (Me.Pin1.X - checkWire.Pin1.X) ^ 2 + (Me.Pin1.Y - checkWire.Pin1.Y) ^ 2 <= permitted2 Then
            If vertexList IsNot Nothing Then
                vertexList.Add(Me.Pin1)
                vertexList.Add(Me.Pin2)
                vertexList.Add(checkWire.Pin2)
            End If
            Return True
        End If
        If (Me.Pin2.X - checkWire.Pin1.X) ^ 2 + (Me.Pin2.Y - checkWire.Pin1.Y) ^ 2 <= permitted2 Then
            If vertexList IsNot Nothing Then
                vertexList.Add(Me.Pin2)
                vertexList.Add(Me.Pin1)
                vertexList.Add(checkWire.Pin2)
            End If
            Return True
        End If
        If (Me.Pin1.X - checkWire.Pin2.X) ^ 2 + (Me.Pin1.Y - checkWire.Pin2.Y) ^ 2 <= permitted2 Then
            If vertexList IsNot Nothing Then
                vertexList.Add(Me.Pin1)
                vertexList.Add(Me.Pin2)
                vertexList.Add(checkWire.Pin1)
            End If
            Return True
        End If
        If (Me.Pin2.X - checkWire.Pin2.X) ^ 2 + (Me.Pin2.Y - checkWire.Pin2.Y) ^ 2 <= permitted2 Then
            If vertexList IsNot Nothing Then
                vertexList.Add(Me.Pin2)
                vertexList.Add(Me.Pin1)
                vertexList.Add(checkWire.Pin1)
            End If
            Return True
        End If
        Return False
    End Function
    Public Function GetLength2() As Single
        ' Squared length from the stored pins, for example (0,0)-(30,40) gives 2500. Callers
        ' compare it against squared limits.
        Return CSng((Me.Pin2.X - Me.Pin1.X) ^ 2 + (Me.Pin2.Y - Me.Pin1.Y) ^ 2)
    End Function

    ''' <summary>
    ''' Returns -1 when the point is strictly closer to Pin1 and 0 otherwise, ties included, so
    ''' callers can use it directly as a Boolean condition.
    ''' </summary>
    Public Overloads Function IsNearPin1(ByVal checkX As Integer, ByVal checkY As Integer) As Single
        Dim lengthPin1 = (checkX - Me.Pin1.X) ^ 2 + (checkY - Me.Pin1.Y) ^ 2
        Dim lengthPin2 = (checkX - Me.Pin2.X) ^ 2 + (checkY - Me.Pin2.Y) ^ 2
        If lengthPin1 < lengthPin2 Then
            Return -1
        Else
            Return 0
        End If
    End Function

    '''<summary>XML読込</summary>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)
        Me._type = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "Type")), PowerWireTypeKeys)
        Me._floorKey = CInt(XmlTools.GetAttributeValue(parent, "FloorKey", 0))
        Dim x1 As Integer = CInt(XmlTools.GetAttributeValue(parent, "x1", 0))
        Dim y1 As Integer = CInt(XmlTools.GetAttributeValue(parent, "y1", 0))
        Dim x2 As Integer = CInt(XmlTools.GetAttributeValue(parent, "x2", 0))
        Dim y2 As Integer = CInt(XmlTools.GetAttributeValue(parent, "y2", 0))
        Dim r As Integer = CInt(XmlTools.GetAttributeValue(parent, "R", 0))
        Dim g As Integer = CInt(XmlTools.GetAttributeValue(parent, "G", 0))
        Dim b As Integer = CInt(XmlTools.GetAttributeValue(parent, "B", 0))
        Me._pin1 = New SdoPoint(x1, y1)
        Me._pin2 = New SdoPoint(x2, y2)
        ' FromArgb with three components always yields an opaque colour. It throws
        ' ArgumentException if a stored component is outside 0..255.
        Me._lineColor = Color.FromArgb(r, g, b)
        Me._drawColorType = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "DrawColorType")), TubingSystem.PowerBaseData.ColorType)

        Me._setOrderBack = ConvertValue.ToBool(XmlTools.GetValue(parent, "SetOrderBack"))
        ' The reference is cleared so that XML with no Shape leaves no shape. A loaded shape
        ' always gets a line width of 1, whatever was saved.
        Me._shape = Nothing
        If Not parent.Item("Shape") Is Nothing Then
            Me._shape = CType(Me._ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing), SdoPolylineShape)
            Me._shape.Tag = Me
            Me._shape.LineWidth = 1
        End If
    End Sub

    '''<summary>XML書込</summary>
    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)
        XmlTools.AppendValue(parent, "Type", CInt(Me._type).ToString)
        XmlTools.AppendValue(parent, "FloorKey", Me._floorKey.ToString)
        ' The coordinates come from Pin1 and Pin2, not from the shape vertexes, so edits made only
        ' to the shape are saved here as pins only after TakeInShapeParam.
        XmlTools.AppendValue(parent, "x1", CStr(Me.Pin1.X))
        XmlTools.AppendValue(parent, "y1", CStr(Me.Pin1.Y))
        XmlTools.AppendValue(parent, "x2", CStr(Me.Pin2.X))
        XmlTools.AppendValue(parent, "y2", CStr(Me.Pin2.Y))
        XmlTools.AppendValue(parent, "R", Me.LineColor.R.ToString)
        XmlTools.AppendValue(parent, "G", Me.LineColor.G.ToString)
        XmlTools.AppendValue(parent, "B", Me.LineColor.B.ToString)
        XmlTools.AppendValue(parent, "DrawColorType", CInt(Me._drawColorType).ToString)
        XmlTools.AppendValue(parent, "SetOrderBack", Me.SetOrderBack.ToString)
        If Not Me._shape Is Nothing Then
            Dim element As System.Xml.XmlElement = XmlTools.AppendElement(parent, "Shape")
            Me._shape.AppendXml(element)
        End If
    End Sub

End Class


<Serializable()> _
Public Class PowerWires
    Inherits SpgDocumentCountKeyCollectionBase(Of PowerWires, PowerWire)

    ''' <summary>
    ''' NonSerialized keeps the back-reference out of binary serialization; it is set only in the
    ''' constructor.
    ''' </summary>
    <NonSerialized()> _
    Private _ts As TubingSystem = Nothing

    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        Me._objectType = ObjectTypeKeys.電源配線
        Me._ts = ts
    End Sub


    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return Me._ts
        End Get
    End Property


    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New PowerWire(Me, key)
    End Function

    Public Sub DisposeItems()
        If Me.disposed = False Then
            ' Each shape reference is cleared before its item is disposed; nothing happens once
            ' the collection is disposed.
            For Each item As PowerWire In Me.items
                item.Shape = Nothing
                item.Dispose()    ' ﾘｽﾄから個別削除されるので必要になる。
            Next
        End If
    End Sub

End Class
