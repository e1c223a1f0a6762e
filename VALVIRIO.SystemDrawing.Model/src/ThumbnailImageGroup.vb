' Groups thumbnail images under a key in a ThumbnailImageGroups collection, alongside a left
' padding and weak references to central controller images. Layout members work on the images'
' BeforeX or X positions, and two ordering helpers convert between a thumbnail and its rank by X.
' TubingSystemKeys gathers the images' distinct system keys, and OutdoorUnits and LineAddresses
' each recompute it and resolve numeric keys through the document's tubing systems. LoadXml and
' AppendXml store the images as shapes under a "ThumbnailImage" element. Add and Remove keep each
' image's group back-reference in step with Items.
Imports System.Drawing

<Serializable()> Public Class ThumbnailImageGroup
    Inherits SpgDocumentCountKeyObjectItemBase(Of ThumbnailImageGroups, ThumbnailImageGroup)


    ''' <summary>
    ''' Use Add and Remove rather than changing this list directly, so that each image's group
    ''' back-reference is set or cleared.
    ''' </summary>
    Private _Items As New List(Of ThumbnailImage)
    Public ReadOnly Property Items As List(Of ThumbnailImage)
        Get
            Return _Items
        End Get
    End Property


    Private _LeftPadding As Double = 0
    Public Property LeftPadding As Double
        Get
            Return _LeftPadding
        End Get
        Set(ByVal value As Double)
            _LeftPadding = value
        End Set
    End Property


    ''' <summary>
    ''' Held as weak references, so this group does not keep controller images alive. Contains and
    ''' IsContains skip entries whose target has been collected.
    ''' </summary>
    Private _Controllers As New List(Of WeakReference(Of CentralControllerImage))
    Public Property Controllers As List(Of WeakReference(Of CentralControllerImage))
        Get
            Return _Controllers
        End Get
        Set(ByVal value As List(Of WeakReference(Of CentralControllerImage)))
            _Controllers = value
        End Set
    End Property


    ''' <summary>Controllers の中に controller があるか。</summary>
    Public Function Contains(ByVal controller As CentralControllerImage) As Boolean
        Dim target As CentralControllerImage = Nothing
        ' Each TryGetTarget call overwrites the shared target before the comparison, and the match
        ' is by reference, not by Key.
        Return _Controllers.Any(Function(wr) wr.TryGetTarget(target) AndAlso target Is controller)
    End Function

    ''' <summary>
    ''' The group's own connection type and lineup, which the line limit check compares to add TCC-LINK controllers
    ''' without a location: nothing gives a group either, so they stay -1 and match no controller (a controller
    ''' heading another line is not counted on this one).
    ''' </summary>
    Public ReadOnly Property DeviceKey As GlobalModule.ControlWireTypeKeys = CType(-1, GlobalModule.ControlWireTypeKeys)
    Public ReadOnly Property Lineup As Integer = -1

    Public ReadOnly Property MinX As Integer
        Get
            Return CInt(Items.Min(Function(item) item.BeforeX))
        End Get
    End Property

    Public ReadOnly Property MaxX As Integer
        Get
            Return CInt(Items.Max(Function(item) item.BeforeX))
        End Get
    End Property

    ''' <summary>
    ''' Needs at least one item, because First throws on an empty list. Y and Height come from the
    ''' first item in list order. The width spans left edges only: BeforeX values 100, 700 and 1300
    ''' give X=100 and Width=1200.
    ''' </summary>
    Public ReadOnly Property Rect As Rectangle
        Get
            Dim instance As ThumbnailImage = Items.First
            Dim min As Integer = MinX
            Return New Rectangle(min, instance.Y, MaxX - min, instance.Height)
        End Get
    End Property

    Public ReadOnly Property TubingSystemKeys As List(Of String)
        Get
            Dim result As New List(Of String)
            ' Groups are sorted by their untrimmed key, and trimming happens afterwards. Blank
            ' keys are dropped, and keys that become equal after trimming (such as "1" and " 1")
            ' are kept once. A numeric key survives only if a tubing system with that Key exists,
            ' while non-numeric keys pass through unchecked.
            For Each group As IGrouping(Of String, ThumbnailImage) In Items.GroupBy(Function(item) item.SystemKey).OrderBy(Function(grp) grp.Key)
                Dim systemKey As String = Trim(group.Key)
                If systemKey = String.Empty Then Continue For
                If result.Contains(systemKey) Then Continue For
                If IsNumeric(systemKey) Then
                    Dim tss = Document.TubingSystems.Where(Function(ts) ts.Key = systemKey)
                    If Not tss.Any OrElse tss.Count <= 0 Then Continue For
                End If
                result.Add(systemKey)
            Next
            ' Returns Nothing rather than an empty list, and the dependent properties test for
            ' Nothing.
            If result Is Nothing OrElse result.Count = 0 Then Return Nothing
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Accepts anything Double.TryParse accepts under the current culture, so decimal strings also
    ''' count as numeric here.
    ''' </summary>
    Private Function IsNumeric(strValue As String) As Boolean
        Dim val As Double
        Return Double.TryParse(strValue, val)
    End Function

    Public ReadOnly Property OutdoorUnits As List(Of OutdoorUnit)
        Get
            ' Each read of TubingSystemKeys rebuilds the list from Items and the document.
            If TubingSystemKeys Is Nothing Then Return Nothing
            Dim unitGroups = Document.IndoorUnitGroups
            Dim result As New List(Of OutdoorUnit)
            For Each systemKey As String In TubingSystemKeys
                If IsNumeric(systemKey) Then
                    Dim ts = Document.TubingSystems(CInt(systemKey))
                    'ヘッダー利用効率計算に参加するBCユニット
                    For Each headerGroupName As String In ts.IndoorUnits.Where(Function(unit) unit.TubingSystem.Key = ts.Key AndAlso unit.GroupControl = VALVIRIO.SystemDrawing.Model.GlobalModule.GroupControlStats.Header).GroupBy(Function(unit) unit.GroupName).Select(Function(grp) grp.Key)
                        ' The header group name is looked up across all indoor unit groups, so
                        ' outdoor units of other tubing systems whose units share this header
                        ' group are also collected. Each unit contributes the first outdoor unit
                        ' of its own tubing system.
                        Dim headerOutdoorUnits = unitGroups.GetIndoorUnitList(headerGroupName, 0) _
                        .Where(Function(unit) unit.GroupControl = VALVIRIO.SystemDrawing.Model.GlobalModule.GroupControlStats.Header AndAlso unit.Master(False) IsNot Nothing AndAlso Not unit.Master(False).IsTotalHeadExchangeUnit) _
                        .GroupBy(Function(unit) unit.TubingSystem.OutdoorUnits.FirstOrDefault).Where(Function(grp) grp.Key IsNot Nothing).Select(Function(grp) grp.Key)

                        For Each outdoor In headerOutdoorUnits
                            If result.Contains(outdoor) Then Continue For
                            result.Add(outdoor)
                        Next

                    Next
                    'Normalユニット
                    For Each outdoor In ts.IndoorUnits.Where(Function(unit) unit.GroupControl = GlobalModule.GroupControlStats.Normal AndAlso unit.Master(False) IsNot Nothing AndAlso Not unit.Master(False).IsTotalHeadExchangeUnit) _
                        .GroupBy(Function(unit) unit.TubingSystem.OutdoorUnits.FirstOrDefault).Where(Function(grp) grp.Key IsNot Nothing).Select(Function(grp) grp.Key)
                        ' An outdoor unit reached through both header and normal units is added
                        ' once, keeping first-found order.
                        If result.Contains(outdoor) Then Continue For
                        result.Add(outdoor)
                    Next
                End If


            Next

            If result Is Nothing OrElse result.Count = 0 Then Return Nothing
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Takes the first outdoor unit of each numeric tubing system and collects its trimmed
    ''' SystemAddress, skipping blank and repeated addresses.
    ''' </summary>
    Public ReadOnly Property LineAddresses As List(Of String)
        Get
            If TubingSystemKeys Is Nothing Then Return Nothing
            Dim result As New List(Of String)
            For Each systemKey As String In TubingSystemKeys
                If IsNumeric(systemKey) = False Then Continue For
                Dim outdoor = Document.TubingSystems(CInt(systemKey)).OutdoorUnits.FirstOrDefault
                If outdoor Is Nothing Then Continue For
                Dim lineAddress = Trim(outdoor.Address.SystemAddress)
                If lineAddress = String.Empty Then Continue For
                If result.Contains(lineAddress) Then Continue For
                result.Add(lineAddress)
            Next
            If result Is Nothing OrElse result.Count = 0 Then Return Nothing
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Base data loads first, and each child element then becomes an image shape on the page of the
    ''' owner collection's tubing system. The shape's tag is restored from the "tag" value, and the
    ''' image is added through Add, which sets its group.
    ''' </summary>
    Public Overrides Sub LoadXml(parent As Xml.XmlElement)
        Call MyBase.LoadXml(parent)
        Dim e As Xml.XmlElement
        e = parent.Item("ThumbnailImage")
        If e Is Nothing = False Then
            For Each node In e.ChildNodes
                Dim element = DirectCast(node, Xml.XmlElement)
                Dim s = DirectCast(Me._ownerCollection.TubingSystem.SdoPage.Shapes.Add(element, Nothing), Belnedex.DrawingObjects.SdoImageShape)
                s.Tag = XmlTools.GetValue(element, "tag")
                'サムネイルの基になった器具マークの子供のキーを登録している
                '基になった器具マークはテナント境界線を作る時には使わないため子供をクリアする
                s.ChildShapeKeys.Clear()
                Dim img As New ThumbnailImage(s)
                Me.Add(img)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Images are written in ascending BeforeX order, so a later LoadXml rebuilds Items in that
    ''' order.
    ''' </summary>
    Public Overrides Sub AppendXml(parent As Xml.XmlElement)
        Call MyBase.AppendXml(parent)
        Dim e As Xml.XmlElement
        e = XmlTools.AppendElement(parent, "ThumbnailImage")
        For Each img In Me.Items.OrderBy(Function(item) item.BeforeX)
            Dim element As Xml.XmlElement
            element = XmlTools.AppendElement(e, "Item")
            img.tagetObject.AppendXml(element)
            XmlTools.AppendValue(element, "tag", img.tagetObject.Tag.ToString)
        Next
    End Sub


    Sub New(ByVal ownerCollection As ThumbnailImageGroups, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub


    ''' <summary>
    ''' Duplicates are not checked, so adding the same image twice lists it twice.
    ''' </summary>
    Public Sub Add(ByRef instance As ThumbnailImage)
        Me.Items.Add(instance)
        instance.group = Me
    End Sub

    ''' <summary>
    ''' List.Remove drops only the first occurrence, and the back-reference is cleared even if the
    ''' image was not in this group.
    ''' </summary>
    Public Sub Remove(ByRef instance As ThumbnailImage)
        Me.Items.Remove(instance)
        instance.group = Nothing
    End Sub

    ''' <summary>
    ''' Unlike Contains, this matches live controllers by Key rather than by reference.
    ''' </summary>
    Public Function IsContains(ByVal controllerKey As Integer) As Boolean
        For Each controllerRef In Me.Controllers
            Dim controller As CentralControllerImage = Nothing
            If controllerRef.TryGetTarget(controller) AndAlso controller.Key = controllerKey Then Return True
        Next
        Return False
    End Function


    ''' <summary>
    ''' Places the images left to right in BeforeX order with a fixed step of 600 and sets X only.
    ''' With x=1000 and three images, X becomes 1000, 1600 and 2200.
    ''' </summary>
    Public Sub setMinX(ByVal x As Integer)
        Dim movedx As Integer = x
        Dim list As List(Of ThumbnailImage) = Me.Items.OrderBy(Function(item) item.BeforeX).ToList
        For i As Integer = 0 To list.Count - 1
            Dim instance As ThumbnailImage = list(i)
            instance.X = movedx
            movedx += 600
        Next
    End Sub

    ''' <summary>
    ''' Reads the shapes' RectRegion extents. An empty group returns {Double.MaxValue, 0}, and
    ''' because the maximum starts at 0, extents that are all negative report 0.
    ''' </summary>
    Public Function GetMinMaxX() As Double()
        Dim mm() As Double = {Double.MaxValue, 0.0#}
        For Each instance In Me.Items
            mm(0) = Math.Min(mm(0), instance.tagetObject.RectRegion.X1)
            mm(1) = Math.Max(mm(1), instance.tagetObject.RectRegion.X2)
        Next
        Return mm
    End Function

    ''' <summary>
    ''' True as soon as any image is hit; an empty group returns False.
    ''' </summary>
    Public Function isHit(ByVal pt As Belnedex.DrawingObjects.SdoPoint) As Boolean
        For Each instance In Me.Items
            If instance.isHit(pt) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Gives the 0-based rank by ascending X, with ties kept in list order because OrderBy is
    ''' stable. For X values 500, 100 and 300, the image at 300 gets 1. An image not in this group
    ''' gives -1.
    ''' </summary>
    Public Function GetIndexOfX(ByVal thumb As ThumbnailImage) As Integer
        Dim idx As Integer = -1
        If Me.Items.Contains(thumb) Then
            For Each instance In Me.Items.OrderBy(Function(item) item.X).ToList
                idx += 1
                If Object.ReferenceEquals(instance, thumb) Then Exit For
            Next
        End If
        Return idx
    End Function

    ''' <summary>
    ''' The inverse of GetIndexOfX: index 0 is the image with the smallest X. A negative index or
    ''' one of Count or more returns Nothing.
    ''' </summary>
    Public Function GetThumbOfXsort(ByVal index As Integer) As ThumbnailImage
        Dim thumb As ThumbnailImage = Nothing
        Dim i As Integer = 0
        For Each instance In Me.Items.OrderBy(Function(item) item.X).ToList
            If i = index Then
                thumb = instance
                Exit For
            End If
            i += 1
        Next
        Return thumb
    End Function

End Class
