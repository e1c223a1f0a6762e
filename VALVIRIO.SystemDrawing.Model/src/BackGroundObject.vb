' Holds the settings of one background image shown behind a drawing page, for either a tubing
' system or an instrument diagram chosen by ToolMode. The image shape itself is not serialized; it
' is found on the owning system's or diagram's page through _systemKey and _sdoImageShapeKey,
' either when the key is set or lazily on the first Shape read. SystemKey and ToolMode must
' therefore hold their final values before the key is set or Shape is read. A copy of the source
' image is kept in the owner collection's temporary folder under a name built from Key and
' ToolMode. AppendXmlBgObject and LoadXml/LoadXmlBackGround round-trip the settings, and the two
' Import overloads copy another instance.
Imports Belnedex.DrawingObjects
Imports System.Xml

''' <summary>
''' 背景クラス
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class BackGroundObject
    Inherits DocumentDataCountKeyObjectItemBase(Of BackGroundCollection, BackGroundObject)
    Implements IDisposable

    ''' <summary>
    ''' 背景図形のキー(ファイル保存用)
    ''' </summary>
    ''' <remarks></remarks>
    Private _sdoImageShapeKey As Integer = -1

    ''' <summary>
    ''' 背景図形の位置
    ''' </summary>
    ''' <remarks></remarks>
    Private _position As Position = New Position()

    ''' <summary>
    ''' 背景図形の拡大率
    ''' </summary>
    ''' <remarks></remarks>
    Private _magnificationRatio As MagnificationRatio = New MagnificationRatio()

    ''' <summary>
    ''' 背景を設定するシステムキー
    ''' </summary>
    ''' <remarks></remarks>
    Private _systemKey As Integer = 0

    ''' <summary>
    ''' 背景を設定するフロアーキー
    ''' </summary>
    ''' <remarks></remarks>
    Private _floorKey As Integer = 0

    ''' <summary>
    ''' 縦横比メンテフラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private _isMaintainAspectRatio As Boolean = False

    ''' <summary>
    ''' 図形
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized()>
    Private _shape As SdoImageShape = Nothing

    ''' <summary>
    ''' 元の背景ファイル名
    ''' ※ShapeCollection.GetTemporaryFileName(CounterKey)で生成されるファイル名
    ''' </summary>
    ''' <remarks></remarks>
    Private _originimageFileName As String = ""

    ''' <summary>
    ''' 明度
    ''' </summary>
    ''' <remarks></remarks>
    Private _brightness As Integer = 0

    ''' <summary>
    ''' ツールモード
    ''' </summary>
    ''' <remarks></remarks>
    Private _toolMode As GlobalModule.ToolMode = GlobalModule.ToolMode.TubingSystem

    ''' <summary>
    ''' 読込み後のピン（ファイル保存用）
    ''' </summary>
    ''' <remarks></remarks>
    Private _afterLoadShapePin As SdoPoint = New SdoPoint()

    ''' <summary>
    ''' 読込み後のサイズ（ファイル保存用）
    ''' </summary>
    ''' <remarks></remarks>
    Private _afterLoadShapeSize As SdoSize = New SdoSize()

    ''' <summary>
    ''' 報告書のシステム領域背景か？
    ''' </summary>
    ''' <remarks></remarks>
    Private _isReportBGOn As Boolean = False

    ''' <summary>
    ''' Persisted as its integer value, and LoadXml falls back to the number 2 when the attribute is
    ''' missing.
    ''' </summary>
    Private _reportBGDrawType As GlobalModule.ReportBGDrawType = GlobalModule.ReportBGDrawType.背景図全体

    ''' <summary>
    ''' Stored in XML as the four coordinates X1, Y1, X2 and Y2.
    ''' </summary>
    Private _reportBGRect As SdoRectRegion = New SdoRectRegion()

    ''' <summary>
    ''' 背景図形のキー(ファイル保存用)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SdoImageShapeKey() As Integer
        Get
            Return _sdoImageShapeKey
        End Get
        Set(ByVal value As Integer)
            ' Setting the key also looks up _shape again on the page chosen by _toolMode and
            ' _systemKey. A key that is not on that page leaves _shape Nothing. For a tool mode
            ' other than the two handled, the previous _shape is kept.
            _sdoImageShapeKey = value
            If _toolMode = GlobalModule.ToolMode.TubingSystem Then
                ' Both Contains checks run before indexing, so a missing system or shape yields
                ' Nothing instead of an indexer failure.
                If _ownerCollection.Document.TubingSystems.Contains(_systemKey) AndAlso _ownerCollection.Document.TubingSystems(_systemKey).SdoPage.Shapes.Contains(_sdoImageShapeKey) Then
                    _shape = CType(_ownerCollection.Document.TubingSystems(_systemKey).SdoPage.Shapes(_sdoImageShapeKey), SdoImageShape)
                Else
                    _shape = Nothing
                End If
            ElseIf _toolMode = GlobalModule.ToolMode.InstrumentationDiagram Then
                ' Diagram existence is tested by Key first, and SdoPage may still be Nothing, so
                ' all three conditions guard the final Shapes lookup.
                If (From item As InstrumentDiagram In _ownerCollection.Document.InstDiaglams Where item.Key = _systemKey).Any _
                AndAlso _ownerCollection.Document.InstDiaglams.GetItem(_systemKey).SdoPage IsNot Nothing _
                AndAlso _ownerCollection.Document.InstDiaglams.GetItem(_systemKey).SdoPage.Shapes.Contains(_sdoImageShapeKey) Then
                    _shape = CType(_ownerCollection.Document.InstDiaglams.GetItem(_systemKey).SdoPage.Shapes(_sdoImageShapeKey), SdoImageShape)
                Else
                    _shape = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' 背景図面の位置
    ''' </summary>
    ''' <value>位置(mm)</value>
    ''' <returns>位置(mm)</returns>
    ''' <remarks></remarks>
    Public Property ShapePosition() As Position
        Get
            Return _position
        End Get
        Set(ByVal value As Position)
            _position = value
        End Set
    End Property

    ''' <summary>
    ''' 図形の拡大率
    ''' </summary>
    ''' <value>図形の拡大率</value>
    ''' <returns>図形の拡大率</returns>
    ''' <remarks></remarks>
    Public Property ShapeMagnificationRatio() As MagnificationRatio
        Get
            Return _magnificationRatio
        End Get
        Set(ByVal value As MagnificationRatio)
            _magnificationRatio = value
        End Set
    End Property

    ''' <summary>
    ''' 背景を設定するシステムキー
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SystemKey() As Integer
        Get
            Return _systemKey
        End Get
        Set(ByVal value As Integer)
            _systemKey = value
        End Set
    End Property

    ''' <summary>
    ''' 背景を設定するフロアーキー
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FloorKey() As Integer
        Get
            Return _floorKey
        End Get
        Set(ByVal value As Integer)
            _floorKey = value
        End Set
    End Property

    ''' <summary>
    ''' 縦横比メンテフラグ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsMaintainAspectRatio() As Boolean
        Get
            Return _isMaintainAspectRatio
        End Get
        Set(ByVal value As Boolean)
            _isMaintainAspectRatio = value
        End Set
    End Property

    ''' <summary>
    ''' 図形
    ''' </summary>
    ''' <value>SDO図形</value>
    ''' <returns>SDO図形</returns>
    ''' <remarks></remarks>
    Public Property Shape() As SdoImageShape
        Get
            ' Lazy lookup: a Nothing cache is filled from the page, but a cached shape is never
            ' replaced here, even if SystemKey or ToolMode change later.
            If _shape Is Nothing Then
                If _toolMode = GlobalModule.ToolMode.TubingSystem Then
                    If _ownerCollection.Document.TubingSystems.Contains(_systemKey) AndAlso _ownerCollection.Document.TubingSystems(_systemKey).SdoPage.Shapes.Contains(_sdoImageShapeKey) Then
                        _shape = CType(_ownerCollection.Document.TubingSystems(_systemKey).SdoPage.Shapes(_sdoImageShapeKey), SdoImageShape)
                    End If
                ElseIf _toolMode = GlobalModule.ToolMode.InstrumentationDiagram Then
                    If (From item As InstrumentDiagram In _ownerCollection.Document.InstDiaglams Where item.Key = _systemKey).Any _
                    AndAlso _ownerCollection.Document.InstDiaglams.GetItem(_systemKey).SdoPage IsNot Nothing _
                    AndAlso _ownerCollection.Document.InstDiaglams.GetItem(_systemKey).SdoPage.Shapes.Contains(_sdoImageShapeKey) Then
                        _shape = CType(_ownerCollection.Document.InstDiaglams.GetItem(_systemKey).SdoPage.Shapes(_sdoImageShapeKey), SdoImageShape)
                    End If
                End If
            End If
            Return _shape
        End Get
        Set(ByVal value As SdoImageShape)
            ' Keeps the key in step with the shape; -1 is the "no shape" value used throughout
            ' (field default, LoadXml fallback, Import reset).
            _shape = value
            If value IsNot Nothing Then
                _sdoImageShapeKey = value.Key
            Else
                _sdoImageShapeKey = -1
            End If
        End Set
    End Property

    ''' <summary>
    ''' 元の背景ファイル名
    ''' ※ShapeCollection.GetTemporaryFileName(CounterKey)で生成されるファイル名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OriginImageFileName() As String
        Get
            Return _originimageFileName
        End Get
        Set(ByVal value As String)
            _originimageFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Base temporary-file name without extension. For Key 3 in TubingSystem mode it is
    ''' "BackgroundImage3"; in a mode whose integer value is 2 it is "BackgroundImage3_2". The
    ''' suffix keeps images of different modes from sharing a name.
    ''' </summary>
    Public ReadOnly Property GetOriginImageFileName() As String
        Get
            Dim origineFileName As String

            If ToolMode <> GlobalModule.ToolMode.TubingSystem Then
                origineFileName = "BackgroundImage" + Key.ToString() + "_" + CType(ToolMode, Integer).ToString()
            Else
                origineFileName = "BackgroundImage" + Key.ToString()
            End If
            Return origineFileName
        End Get
    End Property

    ''' <summary>
    ''' 明度
    ''' </summary>
    ''' <value>明度</value>
    ''' <returns>明度</returns>
    ''' <remarks></remarks>
    Public Property Brightness() As Integer
        Get
            Return _brightness
        End Get
        Set(ByVal value As Integer)
            ' Values outside 0 to 100 are ignored and the previous value stays. LoadXml goes
            ' through this setter, so a stored 150 leaves the brightness at its current value.
            If value >= 0 AndAlso value <= 100 Then
                _brightness = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' ツールモード
    ''' </summary>
    ''' <value>ツールモード</value>
    ''' <returns>ツールモード</returns>
    ''' <remarks></remarks>
    Public Property ToolMode() As GlobalModule.ToolMode
        Get
            Return _toolMode
        End Get
        Set(ByVal value As GlobalModule.ToolMode)
            _toolMode = value
        End Set
    End Property

    ''' <summary>
    ''' 読込み後のピン
    ''' </summary>
    ''' <value>読込み後のピン</value>
    ''' <returns>読込み後のピン</returns>
    ''' <remarks></remarks>
    Public Property AfterLoadShapePin() As SdoPoint
        Get
            Return _afterLoadShapePin
        End Get
        Set(ByVal value As SdoPoint)
            _afterLoadShapePin = value
        End Set
    End Property

    ''' <summary>
    ''' 読込み後のサイズ
    ''' </summary>
    ''' <value>読込み後のサイズ</value>
    ''' <returns>読込み後のサイズ</returns>
    ''' <remarks></remarks>
    Public Property AfterLoadShapeSize() As SdoSize
        Get
            Return _afterLoadShapeSize
        End Get
        Set(ByVal value As SdoSize)
            _afterLoadShapeSize = value
        End Set
    End Property

    ''' <summary>
    ''' 報告書のシステム領域背景か？
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsReportBGOn As Boolean
        Get
            Return _isReportBGOn
        End Get
        Set(value As Boolean)
            _isReportBGOn = value
        End Set
    End Property

    Public Property ReportBGDrawType() As GlobalModule.ReportBGDrawType
        Get
            Return _reportBGDrawType
        End Get
        Set(ByVal value As GlobalModule.ReportBGDrawType)
            _reportBGDrawType = value
        End Set
    End Property

    Public Property ReportBGRect() As SdoRectRegion
        Get
            Return _reportBGRect
        End Get
        Set(ByVal value As SdoRectRegion)
            _reportBGRect = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a file name from the document subject and the system (plus floor) or the diagram tab
    ''' name, keeping the temporary image's extension. For subject "A", system "S1", floor "2F" and
    ''' a temporary file "BackgroundImage3.png" it gives "A S1 2F.png". It gives "" for other tool
    ''' modes or when the diagram is not found.
    ''' </summary>
    Public ReadOnly Property GetExportFileName As String
        Get
            Dim exportFileName As String = ""
            Dim ext As String = System.IO.Path.GetExtension(_originimageFileName)

            If _toolMode = GlobalModule.ToolMode.TubingSystem Then
                Dim subjectName As String = _ownerCollection.Document.Properties.SubjectName
                Dim tsItem As TubingSystem = _ownerCollection.Document.TubingSystems(_systemKey)
                Dim floorItem As Floor = Nothing
                ' The floor name is added only for building-structured systems whose floor list
                ' contains _floorKey.
                If tsItem.FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso tsItem.Floors.Contains(_floorKey) Then
                    floorItem = tsItem.Floors(_floorKey)
                End If
                Dim fileName As String = subjectName + " " + tsItem.SystemName
                If floorItem IsNot Nothing Then
                    fileName += " " + floorItem.FloorName
                End If
                exportFileName = fileName + ext
            ElseIf _toolMode = GlobalModule.ToolMode.InstrumentationDiagram Then
                Dim subjectName As String = _ownerCollection.Document.Properties.SubjectName
                Dim instDiagram As InstrumentDiagram = _ownerCollection.Document.InstDiaglams.GetItem(_systemKey)
                If instDiagram IsNot Nothing Then
                    exportFileName = subjectName + " " + instDiagram.TabName + ext
                End If
            End If
            Return exportFileName
        End Get
    End Property

    ''' <summary>
    ''' _position and _magnificationRatio are given fresh values here as well as at their
    ''' declarations.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As BackGroundCollection, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
        '' 生成
        _position = New Position
        _magnificationRatio = New MagnificationRatio

    End Sub

    ''' <summary>
    ''' 背景を開放するため
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReleaseData(Optional ByVal isClear As Boolean = True)
        ' Disposes the shape and clears the cache, so a later Shape read looks the shape up on the
        ' page again.
        If _shape IsNot Nothing Then
            _shape.Dispose()
            _shape = Nothing
        End If
        ' Passing False keeps OriginImageFileName, so the temporary image copy can still be found
        ' afterwards.
        If isClear Then
            OriginImageFileName = ""
        End If
    End Sub

#Region "XML 入出力"
    ''' <summary>
    ''' XMLで出力する
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <param name="ioArgs"></param>
    ''' <remarks></remarks>
    Public Sub AppendXmlBgObject(ByVal parent As XmlElement, ByVal ioArgs As SdoWriteXmlIOArgs)
        ' Writes the base class data, such as the key, before this class's values.
        AppendXml(parent) 'ベースのキー等を書く

        XmlTools.AppendValue(parent, "SdoImageShapeKey", SdoImageShapeKey.ToString)
        XmlTools.AppendValue(parent, "XPosition", ShapePosition.XPosition.ToString)
        XmlTools.AppendValue(parent, "YPosition", ShapePosition.YPosition.ToString)
        XmlTools.AppendValue(parent, "Horizontal", ShapeMagnificationRatio.Horizontal.ToString)
        XmlTools.AppendValue(parent, "Vertical", ShapeMagnificationRatio.Vertical.ToString)
        XmlTools.AppendValue(parent, "SystemKey", SystemKey.ToString)
        XmlTools.AppendValue(parent, "FloorKey", FloorKey.ToString)
        XmlTools.AppendValue(parent, "IsMaintainAspectRatio", IsMaintainAspectRatio.ToString)
        XmlTools.AppendValue(parent, "OriginImageFileName", _originimageFileName) '直読み(アクセサリビリティ)を使用しない
        XmlTools.AppendValue(parent, "Brightness", CStr(Brightness))

        XmlTools.AppendValue(parent, "ToolMode", CType(ToolMode, Integer).ToString)

        XmlTools.AppendValue(parent, "AfterLoadShapePinX", AfterLoadShapePin.X.ToString)
        XmlTools.AppendValue(parent, "AfterLoadShapePinY", AfterLoadShapePin.Y.ToString)
        XmlTools.AppendValue(parent, "AfterLoadShapeSizeWidth", AfterLoadShapeSize.Width.ToString)
        XmlTools.AppendValue(parent, "AfterLoadShapeSizeHeight", AfterLoadShapeSize.Height.ToString)

        XmlTools.AppendValue(parent, "IsReportBGOn", IsReportBGOn.ToString)
        XmlTools.AppendValue(parent, "ReportBGDrawType", CStr(CInt(ReportBGDrawType)))
        XmlTools.AppendValue(parent, "ReportBGRectX1", ReportBGRect.X1.ToString)
        XmlTools.AppendValue(parent, "ReportBGRectY1", ReportBGRect.Y1.ToString)
        XmlTools.AppendValue(parent, "ReportBGRectX2", ReportBGRect.X2.ToString)
        XmlTools.AppendValue(parent, "ReportBGRectY2", ReportBGRect.Y2.ToString)

        ' The Shape getter may resolve the shape lazily here. The shape's own XML is written under
        ' a "Shape" child only when a shape is found.
        If Shape IsNot Nothing Then
            Dim child As XmlElement = XmlTools.AppendElement(parent, "Shape")
            Shape.AppendXml(child, ioArgs)
        End If
    End Sub

    ''' <summary>
    ''' XMLをLoadする
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <remarks></remarks>
    Public Overrides Sub LoadXml(ByVal parent As XmlElement)
        ' _sdoImageShapeKey is assigned to the field, not through the property, so no page lookup
        ' happens while SystemKey and ToolMode are still unread.
        MyBase.LoadXml(parent)

        _sdoImageShapeKey = CInt(XmlTools.GetAttributeValue(parent, "SdoImageShapeKey", CStr(-1)))

        Dim position_ As Position = New Position()
        position_.XPosition = CDec(XmlTools.GetAttributeValue(parent, "XPosition", CStr(0)))
        position_.YPosition = CDec(XmlTools.GetAttributeValue(parent, "YPosition", CStr(0)))
        ShapePosition = position_

        Dim magRatio As MagnificationRatio = New MagnificationRatio()
            magRatio.Horizontal = CDec(XmlTools.GetAttributeValue(parent, "Horizontal", CStr(0)))
            magRatio.Vertical = CDec(XmlTools.GetAttributeValue(parent, "Vertical", CStr(0)))
            ShapeMagnificationRatio = magRatio
        SystemKey = CInt(XmlTools.GetAttributeValue(parent, "SystemKey", CStr(0)))
        FloorKey = CInt(XmlTools.GetAttributeValue(parent, "FloorKey", CStr(0)))
        ' A missing attribute gives True, although a new instance starts with False.
        IsMaintainAspectRatio = CBool(XmlTools.GetAttributeValue(parent, "IsMaintainAspectRatio", CStr(True)))

        _originimageFileName = XmlTools.GetValue(parent, "OriginImageFileName")
        Brightness = CInt(XmlTools.GetAttributeValue(parent, "Brightness", CStr(0)))

        ' The stored number is converted to the enum. When the attribute is missing it falls back
        ' to the number 1.
        ToolMode = CType(XmlTools.GetAttributeValue(parent, "ToolMode", CStr(1)), GlobalModule.ToolMode)

        Dim pinX As Decimal = CDec(XmlTools.GetAttributeValue(parent, "AfterLoadShapePinX", CStr(0)))
        Dim pinY As Decimal = CDec(XmlTools.GetAttributeValue(parent, "AfterLoadShapePinY", CStr(0)))
        Dim width As Decimal = CDec(XmlTools.GetAttributeValue(parent, "AfterLoadShapeSizeWidth", CStr(0)))
        Dim height As Decimal = CDec(XmlTools.GetAttributeValue(parent, "AfterLoadShapeSizeHeight", CStr(0)))
        AfterLoadShapePin = New SdoPoint(pinX, pinY)
        AfterLoadShapeSize = New SdoSize(width, height)

        IsReportBGOn = CBool(XmlTools.GetAttributeValue(parent, "IsReportBGOn", CStr(False)))
        ReportBGDrawType = CType(XmlTools.GetAttributeValue(parent, "ReportBGDrawType", CStr(2)), GlobalModule.ReportBGDrawType)

        Dim reportBGRectX1 As Decimal = CDec(XmlTools.GetAttributeValue(parent, "ReportBGRectX1", CStr(0)))
        Dim reportBGRectY1 As Decimal = CDec(XmlTools.GetAttributeValue(parent, "ReportBGRectY1", CStr(0)))
        Dim reportBGRectX2 As Decimal = CDec(XmlTools.GetAttributeValue(parent, "ReportBGRectX2", CStr(0)))
        Dim reportBGRectY2 As Decimal = CDec(XmlTools.GetAttributeValue(parent, "ReportBGRectY2", CStr(0)))
        ReportBGRect = New SdoRectRegion(reportBGRectX1, reportBGRectY1, reportBGRectX2, reportBGRectY2)
    End Sub

    ''' <summary>
    ''' XMLをLoadする(拡張)
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <param name="ioArgs"></param>
    ''' <remarks></remarks>
    Public Sub LoadXmlBackGround(ByVal parent As XmlElement, ByVal ioArgs As SdoReadXmlIOArgs)
        ' Reads all scalar values, then rebuilds the shape from the "Shape" child element. Only
        ' tubing systems get a real shape added to their page. For instrument diagrams, only the
        ' pin and size inside that element are read, and they replace the AfterLoadShape values
        ' that LoadXml just set.
        MyBase.LoadXml(parent)

        Me.LoadXml(parent)

        Dim shapeEle As XmlElement = parent.Item("Shape")
        If shapeEle IsNot Nothing Then
            If ToolMode = GlobalModule.ToolMode.TubingSystem Then
                ' If the system is not in the document, no shape is created.
                If _ownerCollection.Document.TubingSystems.Contains(SystemKey) Then
                    _shape = CType(_ownerCollection.Document.TubingSystems(SystemKey).SdoPage.Shapes.Add(shapeEle, ioArgs), SdoImageShape)
                    'SystemPageはレイヤ構造を持っているため、画像を追加するにはレイヤを設定しておく必要がある
                    If _ownerCollection.Document.TubingSystems(SystemKey).SdoPage.Layers.Contains(Shape.LayerKey) Then
                        _ownerCollection.Document.TubingSystems(SystemKey).SdoPage.Layers(Shape.LayerKey).Visible = True
                    Else
                        Dim key As Integer = Shape.LayerKey
                        Dim sdoLayer As SdoLayer = _ownerCollection.Document.TubingSystems(SystemKey).SdoPage.Layers.Add(key, "BackGroundImage")
                        sdoLayer.Background = True
                        sdoLayer.Visible = True
                        sdoLayer.Enabled = True
                    End If
                End If
            ElseIf ToolMode = GlobalModule.ToolMode.InstrumentationDiagram Then
                Dim pin As XmlElement = shapeEle("Pin")
                _afterLoadShapePin.X = CDbl(XmlTools.GetAttributeValue(pin, "X", "0"))
                _afterLoadShapePin.Y = CDbl(XmlTools.GetAttributeValue(pin, "Y", "0"))
                _afterLoadShapeSize.Width = CDbl(XmlTools.GetAttributeValue(shapeEle, "Width", "0"))
                _afterLoadShapeSize.Height = CDbl(XmlTools.GetAttributeValue(shapeEle, "Height", "0"))
            End If
        End If
    End Sub
#End Region ''XML

#Region "コピー"
    ''' <summary>
    ''' 背景オブジェクトのコピー
    ''' </summary>
    ''' <param name="item">背景オブジェクト</param>
    ''' <param name="ts">TubingSystem</param>
    ''' <remarks></remarks>
    Public Overloads Sub Import(ByVal item As BackGroundObject, ByVal ts As TubingSystem)
        ' Copies item into the tubing system ts. The shape is recreated on ts's page from the
        ' source image, pin and layer, and the Shape setter records the new shape's key. Tag
        ' points back to this object.
        MyBase.Import(item)
        Me.SystemKey = ts.Key

        If item.Shape IsNot Nothing AndAlso _ownerCollection IsNot Nothing Then
            Me.Shape = CType(ts.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.DivideImage, item.Shape.LayerKey), SdoImageShape)
            Me.Shape.Import(item.Shape)
            Me.Shape.Refresh()
            Me.Shape.Tag = Me
        End If

        Dim position As Position = New Position()
            position.XPosition = item.ShapePosition.XPosition
            position.YPosition = item.ShapePosition.YPosition
            Me.ShapePosition = position
        Dim magRatio As MagnificationRatio = New MagnificationRatio()
            magRatio.Horizontal = item.ShapeMagnificationRatio.Horizontal
            magRatio.Vertical = item.ShapeMagnificationRatio.Vertical
            Me.ShapeMagnificationRatio = magRatio

        Me.FloorKey = item.FloorKey
        Me.IsMaintainAspectRatio = item.IsMaintainAspectRatio

        ' ToolMode is copied before GetOriginImageFileName is used, because the temporary name
        ' depends on it.
        _toolMode = item.ToolMode
        ' The source's temporary image is copied under this object's own name and overwrites any
        ' existing file of that name. If the source file is absent, or its name is rejected by
        ' GetTemporaryImagePath, _originimageFileName keeps its previous value.
        Dim targetBgFileName As String = GetTemporaryImagePath(item.OriginImageFileName)
        If System.IO.File.Exists(targetBgFileName) Then
            Dim extension As String = System.IO.Path.GetExtension(targetBgFileName)
            Dim newBgFileName As String = Me.GetOriginImageFileName + extension
            Dim path As String = System.IO.Path.Combine(_ownerCollection.TemporaryFolderPath.FullPath, newBgFileName)

            System.IO.File.Copy(targetBgFileName, path, True)
            _originimageFileName = System.IO.Path.GetFileName(path)
        End If

        _brightness = item.Brightness

        _afterLoadShapePin = item.AfterLoadShapePin

        _afterLoadShapeSize = item.AfterLoadShapeSize

        Me.IsReportBGOn = item.IsReportBGOn

        Me.ReportBGDrawType = item.ReportBGDrawType

        Me.ReportBGRect = item.ReportBGRect

    End Sub

    ''' <summary>
    ''' 背景オブジェクトのコピー
    ''' </summary>
    ''' <param name="item">背景オブジェクト</param>
    ''' <remarks></remarks>
    Public Overloads Sub Import(ByVal item As BackGroundObject)
        ' Copies values only: the shape is reset to Nothing and key -1, and the temporary file
        ' name is taken over as is, without copying the file.
        MyBase.Import(item)

        Me._shape = Nothing
        Me._sdoImageShapeKey = -1

        Dim position As Position = New Position()
            position.XPosition = item.ShapePosition.XPosition
            position.YPosition = item.ShapePosition.YPosition
            Me._position = position
        Dim magRatio As MagnificationRatio = New MagnificationRatio()
            magRatio.Horizontal = item.ShapeMagnificationRatio.Horizontal
            magRatio.Vertical = item.ShapeMagnificationRatio.Vertical
            Me._magnificationRatio = magRatio

        Me._systemKey = item.SystemKey
        Me._floorKey = item.FloorKey
        Me._isMaintainAspectRatio = item.IsMaintainAspectRatio
        Me._originimageFileName = item.OriginImageFileName
        Me._brightness = item.Brightness

        Me._toolMode = item.ToolMode

        Me._afterLoadShapePin = item.AfterLoadShapePin

        Me._afterLoadShapeSize = item.AfterLoadShapeSize

        Me.IsReportBGOn = item.IsReportBGOn

        Me.ReportBGDrawType = item.ReportBGDrawType

        Me.ReportBGRect = item.ReportBGRect

    End Sub
#End Region

#Region "IBackGroundObjectの処理"
    ''' <summary>
    ''' 読込んだ画像をTempフォルダにコピーする
    ''' </summary>
    ''' <param name="fileName">画像ファイル名（FullPath）</param>
    ''' <remarks></remarks>
    Public Sub SetOriginImage(ByVal fileName As String)
        ' The previous temporary copy is deleted first, so an old image with a different extension
        ' does not stay behind.
        Dim oldBgFileName As String = GetTemporaryImagePath(Me.OriginImageFileName)
        If System.IO.File.Exists(oldBgFileName) Then
            System.IO.File.Delete(oldBgFileName)
        End If

        'Tempにコピーする(倍率を変えた時に使うため)
        Dim bgExtension As String = System.IO.Path.GetExtension(fileName)
        ' For Key 3 in TubingSystem mode and a source "plan.png", the copy is named
        ' "BackgroundImage3.png" and that name is stored.
        Dim originFileName As String = Me.GetOriginImageFileName + bgExtension
        Dim path As String = System.IO.Path.Combine(Me._ownerCollection.TemporaryFolderPath.FullPath, originFileName)
        System.IO.File.Copy(fileName, path, True)
        Me.OriginImageFileName = originFileName
    End Sub

    ''' <summary>
    ''' Tempフォルダコピーした原本ファイルを消す
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearOriginImage()
        ' Deletes only a file directly inside the temporary folder and then forgets the name.
        Dim path As String = GetTemporaryImagePath(Me.OriginImageFileName)
        If System.IO.File.Exists(path) Then
            System.IO.File.Delete(path)
        End If
        Me.OriginImageFileName = ""
    End Sub

    ''' <summary>
    ''' Tempフォルダ直下のファイルパスを取得する（フォルダ外を指す名前はNothing）
    ''' </summary>
    ''' <param name="fileName">ファイル名</param>
    ''' <returns>ファイルパス</returns>
    ''' <remarks></remarks>
    Private Function GetTemporaryImagePath(ByVal fileName As String) As String
        Dim path As String = System.IO.Path.Combine(Me._ownerCollection.TemporaryFolderPath.FullPath, fileName)
        ' Only bare file names are accepted. For example, "..\x.png" differs from its GetFileName
        ' result "x.png", so it returns Nothing. File.Exists(Nothing) is False, so callers then
        ' skip copying or deleting.
        If fileName <> System.IO.Path.GetFileName(fileName) OrElse fileName = "." OrElse fileName = ".." Then
            Return Nothing
        End If
        Return path
    End Function
#End Region
#Region "IDisposableの処理"
    Public Overrides Sub Dispose() Implements IDisposable.Dispose
        ' The shape reference is only dropped here; unlike ReleaseData, the shape is not disposed.
        If Not _disposed Then
            If _shape IsNot Nothing Then
                _shape = Nothing
            End If
        End If
        MyBase.Dispose()
    End Sub
#End Region
    ''' <summary>
    ''' Being a structure, a Position is copied on assignment, so the value read from ShapePosition
    ''' cannot be changed in place; a new Position must be assigned.
    ''' </summary>
    Public Structure Position
        Public XPosition As [Decimal]
        Public YPosition As [Decimal]
    End Structure

    ''' <summary>
    ''' Copied on assignment like Position; LoadXml and Import build a new value and assign it
    ''' whole.
    ''' </summary>
    Public Structure MagnificationRatio
        Public Horizontal As [Decimal]
        Public Vertical As [Decimal]
    End Structure

End Class
