' Highlights the selection and keeps drawing data in step with page shapes, and holds check
' results and error-list entries. RefreshFreeEffect clears the free-effect layer, then draws a
' coloured frame around the text tied to each selected shape's Tag object. OptimizeManualWiring
' drops control-wire and decoration-line records whose shape is gone from the page, and makes
' records for tagged shapes that lack one. SystemCheckList keeps CheckItem values sorted by an
' integer key and can also be searched by ItemKey. ErrorListItems builds ErrorListItem entries
' that carry messages, a level and related objects, and finds them by message text or removes them
' by type key.
Imports System.ComponentModel
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystemDrawing


    Public Enum UnitCommentKeys
        BasicComment = 0
        RatedCapacity = 1
        RequiredCapacity = 2
        CorrectedCapacity = 3
        Capabilities = 4
    End Enum


    ''' <summary>
    ''' Clearing the reserved layer first means frames from an earlier selection do not pile up when
    ''' this runs on each selection change.
    ''' </summary>
    Public Sub RefreshFreeEffect()
        Me._tubingSystem.Drawing.RemoveShapesByLayerKey(Me._tubingSystem.SdoPage, GlobalModule.ReservedLayerKeys.FreeEffect)
        'select shapeとちゃんとひもづいているのはtext系のみ。

        For Each shp As SdoShape In Me._tubingSystem.SdoPage.Selection

            ' Untagged shapes have no owning object to find text for, so they get no frame.
            If shp.Tag Is Nothing Then
                Continue For
            End If
            Dim relateTextShape As SdoTextShape = Nothing

            ' The Tag type tests come before the image test, so an image whose Tag is one of these
            ' types uses that object's own text and never reaches the page search below.
            If TypeOf shp.Tag Is Tube Then
                Dim t As Tube = DirectCast(shp.Tag, Tube)
                If Not t.SizeText Is Nothing Then
                    relateTextShape = t.SizeText.Shape
                End If
            ElseIf TypeOf shp.Tag Is Branch Then
                Dim br As Branch = DirectCast(shp.Tag, Branch)
                If Not br.NameText Is Nothing Then
                    relateTextShape = br.NameText.Shape
                End If
            ElseIf TypeOf shp.Tag Is HeaderJoint Then
                Dim br As HeaderJoint = DirectCast(shp.Tag, HeaderJoint)
                If Not br.NameText Is Nothing Then
                    relateTextShape = br.NameText.Shape
                End If
            ElseIf TypeOf shp.Tag Is FlowSelector Then
                Dim fs As FlowSelector = DirectCast(shp.Tag, FlowSelector)
                If Not fs.NameText Is Nothing Then
                    relateTextShape = fs.NameText.Shape
                End If
            ElseIf TypeOf shp.Tag Is OutdoorUnit OrElse TypeOf shp.Tag Is IndoorUnit OrElse TypeOf shp.Tag Is Ventilator Then
                ' A unit gets a frame only when its comment has one of the three model-number
                ' statuses; any other status, or no comment, leaves relateTextShape as Nothing and
                ' nothing is drawn.
                Dim c As Comment = Me._tubingSystem.Comments.FindByOwnerObject(shp.Tag)
                If Not c Is Nothing Then
                    Select Case c.Status
                        Case CommentStatusKeys.OU_ModelNumber, CommentStatusKeys.IU_ModelNumber, CommentStatusKeys.TotalHeatExchangeUnitNumber
                            relateTextShape = c.Shape
                    End Select
                End If
            ElseIf TypeOf shp Is SdoImageShape AndAlso Not shp.Tag Is Nothing Then
                '画像(マーク)の場合、紐づくテキストを対象に。
                For Each textShp As SdoShape In Me._tubingSystem.SdoPage.Shapes
                    ' The match is by reference to the same Tag object, and the first text shape
                    ' found in page order wins.
                    If TypeOf textShp Is SdoTextShape AndAlso textShp.Tag Is shp.Tag Then
                        relateTextShape = DirectCast(textShp, SdoTextShape)
                        Exit For
                    End If
                Next
            End If
            '紐づくテキスト関連の処理

            If Not relateTextShape Is Nothing Then
                '枠を作る 
                If relateTextShape.Text.Length > 0 Then
                    'ポイントのあるテキスト
                    Dim sd As SdoShape
                    ' The frame takes both corners of the text's RectRegion, so it sits exactly on
                    ' the text bounds.
                    sd = DirectCast(Me._tubingSystem.SdoPage.Shapes.AddRectangle(relateTextShape.RectRegion.X1, relateTextShape.RectRegion.Y1, _
                            relateTextShape.RectRegion.X2, relateTextShape.RectRegion.Y2, -1), SdoShape)
                    sd.LayerKey = 160
                    sd.LineDraw = True
                    ' The frame uses the text's colour, and because LineWidthIsPixel is set, the
                    ' width of 3 is read as pixels.
                    sd.LineColor = relateTextShape.TextColor
                    sd.LineWidthIsPixel = True
                    sd.LineWidth = 3
                    sd.Refresh()
                End If

            End If
        Next
    End Sub


#Region "ConnectPointの描画"

    Public Shared Sub DrawConnectPoint(e As SdoDrawConnectPointArgs)
    End Sub

#End Region


    ''' <summary>
    ''' Clips a lead line so it ends where it first meets the outline of targetShape. Only vertexes
    ''' 0 and 1 are used. Each outline edge is tested against that segment, and vertex 1 moves to
    ''' the crossing nearest vertex 0. When targetShape is Nothing or no edge is crossed, the line
    ''' is left unchanged.
    ''' </summary>
    Private Sub RefreshLeadLineEndPoint(ByRef lineShape As SdoLineShape, targetShape As SdoShape)
        ' Distances are never negative, so -1 marks that no crossing has been found yet.
        Dim minLength As Decimal = -1
        Dim intersectPoint2 As New SdoPoint
        If Not targetShape Is Nothing Then
            For Each ln As SdoLine In targetShape.GetRegion.Points.ToLineList(True)
                Dim intersectPoint As New SdoPoint
                If SdoTools.GetLineIntersectPoint(ln.P1, ln.P2, lineShape.Vertexes.Item(0), lineShape.Vertexes.Item(1), intersectPoint) = True Then
                    Dim l As Decimal = CDec(SdoTools.GetPointDistance(intersectPoint, lineShape.Vertexes.Item(0)))
                    ' This keeps the intersection nearest to vertex 0. For example, edges
                    ' crossed at distances 4 and 10 move the end vertex to the point at
                    ' distance 4.
                    If minLength = -1 OrElse l < minLength Then
                        intersectPoint2 = intersectPoint
                        minLength = l
                    End If
                End If

            Next
            ' The shape is refreshed only when a crossing was found.
            If minLength <> -1 Then
                lineShape.Vertexes.Item(1) = intersectPoint2
                lineShape.Refresh()

            End If
        End If
    End Sub


    Public Sub RefreshPowerSupplyWiringDecoration()

    End Sub


    Public Sub OptimizeManualWiring()
        '電線が紐づいているが、Shapeが消えている電線を消す。
        '電線が紐づいていないShapeについては、新しく配線を作る。
        '実際に設置されている電線のみに絞る。
        Dim validShape = From shp In Me._tubingSystem.SdoPage.Shapes Where shp.LayerKey Mod 1000 = 2 _
                                            AndAlso {4, 5}.Contains(CInt(shp.ShapeType))

        '合った電線から消去する。    
        Dim temp As New List(Of ControlWire)
        ' Records are gathered first and removed afterwards, because removing from ControlWires
        ' while enumerating it would break the enumeration.
        For Each c In Me._tubingSystem.ControlWires
            Dim shape = c.Shape
            If shape Is Nothing Then
                temp.Add(c)
            ElseIf Not validShape.Contains(shape) Then
                temp.Add(c)
            End If
        Next
        For Each c In temp
            Me._tubingSystem.ControlWires.Remove(c)
        Next

        ' This query is deferred, so each use reads ControlWires as it is then, after the removals
        ' above.
        Dim validLineRow = From row In Me._tubingSystem.ControlWires Where Not row.Shape Is Nothing
        For Each shp In From s In validShape Where Not s.Tag Is Nothing AndAlso TypeOf s.Tag Is ControlWire
            Dim c As ControlWire = validLineRow.Where(Function(row) row.Shape.Key = shp.Key).FirstOrDefault
            If c Is Nothing Then
                c = Me._tubingSystem.AddControlWireByShape(shp)
            End If
            ' Integer division drops the layer kind. For example, 3002 \ 1000 gives floor 3.
            c.FloorKey = shp.LayerKey \ 1000
            ' The DirectCast throws an InvalidCastException if the shape is not an
            ' SdoPolylineShape.
            c.Shape = DirectCast(shp, Belnedex.DrawingObjects.SdoPolylineShape)
            shp.Tag = c
            ' This is called last, after Shape and FloorKey are assigned.
            c.TakeInShapeParam()
        Next

        '**********装飾線の場合
        Dim dlList As New List(Of TubingSystem.DecorationLineData)
        ' Decoration lines are reconciled in the same two steps as control wires: stale records
        ' are dropped first, then shapes are matched by Key.
        For Each dl In Me._tubingSystem.DecorationLineDataList
            Dim shape = dl.Shape
            If shape Is Nothing Then
                dlList.Add(dl)
            ElseIf Not validShape.Contains(shape) Then
                dlList.Add(dl)
            End If
        Next
        For Each dl In dlList
            Me._tubingSystem.DecorationLineDataList.Remove(dl)
        Next


        Dim validLineRow2 = From row In Me._tubingSystem.DecorationLineDataList Where Not row.Shape Is Nothing
        For Each shp In From s In validShape Where Not s.Tag Is Nothing AndAlso TypeOf s.Tag Is TubingSystem.DecorationLineData
            Dim dl As TubingSystem.DecorationLineData = validLineRow2.Where(Function(row) row.Shape.Key = shp.Key).FirstOrDefault
            If dl Is Nothing Then
                ' A new record is added to the list straight away, so the deferred validLineRow2
                ' sees it on later passes.
                dl = New TubingSystem.DecorationLineData
                Me._tubingSystem.DecorationLineDataList.Add(dl)
            End If


            shp.Tag = dl
            dl.Shape = DirectCast(shp, Belnedex.DrawingObjects.SdoPolylineShape)
            dl.FloorKey = shp.LayerKey \ 1000
            shp.Tag = dl
            dl.TakeInShapeParam()

        Next
    End Sub
End Class

''' <summary>
''' Systemごとにチェックしてエラーチェックに載せる結果を保持する項目
''' </summary>
''' <remarks>エラーチェックアイテムの順番はこのリストの順番にする</remarks>
Public Class SystemCheckList
    Inherits SortedList(Of Integer, CheckItem)

    ''' <summary>Check item keys; no check here records them.</summary>
    Public Enum SystemCheckKeys
        SHRM_u_RefrigerantSaving = -1
    End Enum

    ''' <summary>
    ''' Performs a linear search of Values in sorted-key order for the first item whose ItemKey
    ''' matches; ItemKey is separate from the list key. CheckItem is a Structure, so refItem
    ''' receives a copy, and edits to it do not reach the stored item. When nothing matches, the
    ''' function returns False and leaves refItem as it was.
    ''' </summary>
    Public Function GetItemByItemKey(ByVal ItemKey As Integer, ByRef refItem As CheckItem) As Boolean
        GetItemByItemKey = False
        For Each item As CheckItem In Me.Values
            If item.ItemKey = ItemKey Then
                GetItemByItemKey = True
                refItem = item
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' As a value type, a CheckItem is copied on each assignment or read from the list. To change a
    ''' stored item, write it back by its key.
    ''' </summary>
    Public Structure CheckItem
        Public ItemKey As Integer
        Public ItemText As String
        Public LimitItem As FixedLimitValue
        Public Value As Decimal
        Public Limit As Decimal
        Public IsError As Boolean
        Public IsNotErrorWithMargin As Boolean

        Public Unit As String
        Public IsLimitMinus As Boolean
        Public DecimalDigits As Integer
        Public IsGreater As Boolean
        Public UnitType As GlobalModule.PhysicalUnitType
        Public Name As String
        Public SystemTypeKey As GlobalModule.SystemTypeKeys
        Public LowerLimit As Integer
        Public UpperLimit As Integer

        Public Identifier As Object

        Public TempLowerLimit As Decimal
        Public TempUpperLimit As Decimal
        Public WarnigLimit As Decimal
        ''' <summary>
        ''' Copies field by field. Identifier is an Object, so the clone refers to the same object
        ''' as the source.
        ''' </summary>
        Public Function GetClone() As CheckItem
            Return New CheckItem() With {.ItemKey = Me.ItemKey, .ItemText = Me.ItemText, .LimitItem = Me.LimitItem, _
                .Value = Me.Value, .Limit = Me.Limit, .IsError = Me.IsError, _
                .IsNotErrorWithMargin = Me.IsNotErrorWithMargin, _
                .Unit = Me.Unit, .IsLimitMinus = Me.IsLimitMinus, .DecimalDigits = Me.DecimalDigits, .IsGreater = Me.IsGreater, _
                .UnitType = Me.UnitType, .Name = Me.Name, .SystemTypeKey = Me.SystemTypeKey, _
                .LowerLimit = Me.LowerLimit, .UpperLimit = Me.UpperLimit, .Identifier = Me.Identifier, _
                .TempLowerLimit = Me.TempLowerLimit, .TempUpperLimit = Me.TempUpperLimit, .WarnigLimit = Me.WarnigLimit}

        End Function

    End Structure

    Public Sub New()
        MyBase.New()
    End Sub


End Class

#Region "Error List"
''' <summary>
''' Error List
''' </summary>
''' <remarks></remarks>
Public Class ErrorListItem
    Inherits DocumentDataCountKeyObjectItemBase(Of ErrorListItems, ErrorListItem)


    ''' <summary>
    ''' When obj is given, it becomes both RelatedObject and the only element of RelatedObjects.
    ''' Otherwise RelatedObjects stays the empty list from its initializer.
    ''' </summary>
    Public Sub New(ownerCollection As ErrorListItems, key As Integer, Optional obj As Object = Nothing)
        MyBase.New(ownerCollection, key)
        If Not obj Is Nothing Then
            Me._relatedObject = obj
            Me._relatedObjects = New List(Of Object)(New Object() {obj})
        End If
        Me._subMessage = ""
        Me._subMessage2 = ""
    End Sub

    Private _errorTypeKey As ErrorListTypeKeys
    Public Property ErrorTypeKey() As ErrorListTypeKeys
        Get
            Return _errorTypeKey
        End Get
        Set(ByVal value As ErrorListTypeKeys)
            _errorTypeKey = value
        End Set
    End Property

    Private _isNotErrorWithMargin As Boolean = False
    ''' <summary>
    ''' System checkの中で、このアイテムの警告がError扱いされなかった場合にTrue
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsNotErrorWithMargin() As Boolean
        Get
            Return _isNotErrorWithMargin
        End Get
        Set(ByVal value As Boolean)
            _isNotErrorWithMargin = value
        End Set
    End Property

    Private _errorMessage As String = ""
    Public Property ErrorMessage() As String
        Get
            Return _errorMessage
        End Get
        Set(ByVal value As String)
            _errorMessage = value
        End Set
    End Property

    Private _subMessage As String = ""
    Public Property SubMessage() As String
        Get
            Return _subMessage
        End Get
        Set(ByVal value As String)
            _subMessage = value
        End Set
    End Property

    Private _subMessage2 As String = ""
    Public Property SubMessage2() As String
        Get
            Return _subMessage2
        End Get
        Set(ByVal value As String)
            _subMessage2 = value
        End Set
    End Property

    Private _errorLevel As ErrorLevelKeys
    Public Property ErrorLevel() As ErrorLevelKeys
        Get
            Return _errorLevel
        End Get
        Set(ByVal value As ErrorLevelKeys)
            _errorLevel = value
        End Set
    End Property

    Private _relatedObject As Object = Nothing
    Public Property RelatedObject() As Object
        Get
            Return _relatedObject
        End Get
        Set(ByVal value As Object)
            _relatedObject = value
        End Set
    End Property

    Private _relatedObjects As New List(Of Object)
    Public Property RelatedObjects() As List(Of Object)
        Get
            Return _relatedObjects
        End Get
        Set(ByVal value As List(Of Object))
            _relatedObjects = value
        End Set
    End Property

    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            ' An item with no owner collection returns Nothing here instead of throwing.
            If Not Me._ownerCollection Is Nothing Then
                Return Me._ownerCollection.TubingSystem
            Else
                Return Nothing
            End If
        End Get
    End Property

End Class

Public Class ErrorListItems
    Inherits DocumentDataCountKeyCollectionBase(Of ErrorListItems, ErrorListItem)

    Private _tubingSystem As TubingSystem = Nothing
    Public Sub New(document As Document, ts As TubingSystem)
        MyBase.New(document)
        Me._tubingSystem = ts
    End Sub

    ''' <summary>
    ''' Both strings must match exactly. The function returns False through its name when no item
    ''' matches.
    ''' </summary>
    Public Function ContaintsItem(message As String, subMessage As String) As Boolean
        ContaintsItem = False
        For Each item As ErrorListItem In Me
            If item.ErrorMessage = message AndAlso item.SubMessage = subMessage Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' With startWith, an item also matches when both of its texts begin with the given strings.
    ''' For example, message "Tube" with subMessage "A" finds an item with texts "Tube length" and
    ''' "AB". The exact test runs for each item too, so the first item that passes either test is
    ''' returned. The function returns Nothing when no item matches.
    ''' </summary>
    Public Function FindItem(message As String, subMessage As String, Optional startWith As Boolean = False) As ErrorListItem
        For Each item As ErrorListItem In Me
            If startWith AndAlso item.ErrorMessage.StartsWith(message) AndAlso item.SubMessage.StartsWith(subMessage) Then
                Return item
            End If
            If item.ErrorMessage = message AndAlso item.SubMessage = subMessage Then
                Return item
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike the constructor, this always sets RelatedObjects to a one-element list, so a Nothing
    ''' obj gives a list holding Nothing. The level defaults to Alert.
    ''' </summary>
    Public Overloads Function Add(errorTypeKey As ErrorListTypeKeys, message As String, Optional errorLevel As ErrorLevelKeys = ErrorLevelKeys.Alert, _
            Optional obj As Object = Nothing) As ErrorListItem
        Dim it As ErrorListItem = Me.Add()
        it.ErrorTypeKey = errorTypeKey
        it.ErrorMessage = message
        it.ErrorLevel = errorLevel
        it.RelatedObject = obj
        it.RelatedObjects = New List(Of Object)(New Object() {obj})
        Return it
    End Function

    Protected Overrides Function CreateItem(key As Integer) As Object
        ' Items made here have no related object, and their messages are empty until a caller such
        ' as Add fills them in.
        Return New ErrorListItem(Me, key)
    End Function

    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return Me._tubingSystem
        End Get
    End Property

    ''' <summary>
    ''' 指定したエラータイプキーのError Listアイテムを削除する
    ''' </summary>
    ''' <param name="TypeKey">エラーのタイプキー</param>
    ''' <remarks></remarks>
    Public Sub RemoveAtTypeKey(ByVal TypeKey As ErrorListTypeKeys)

        '削除リストの作成
        Dim delList As New List(Of ErrorListItem)
        ' Matches are collected before removal, because Remove cannot run while the collection is
        ' being enumerated.
        For Each rl As ErrorListItem In Me
            If rl.ErrorTypeKey = TypeKey Then
                delList.Add(rl)
            End If
        Next

        For Each rl As ErrorListItem In delList
            Me.Remove(rl)
        Next
    End Sub

End Class
#End Region
