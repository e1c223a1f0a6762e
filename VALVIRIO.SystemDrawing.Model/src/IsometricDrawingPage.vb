' Hosts a Teigha-backed drawing control inside a parent WinForms control and rebuilds an isometric
' piping drawing from an IsometricData item. The constructor creates the control disabled, wires
' its orbit, zoom, dolly and mouse events plus the parent's Resize, and makes a private temporary
' folder. RefreshPage resets per-build state (risers, text style ids, legend dictionaries),
' reinitializes the database and layers, then picks colors and font heights by output mode. It
' then creates the text styles, rebuilds the drawing, and either restores the item's saved camera
' or sets a default isometric one and stores it back. Orbiting also writes the camera into
' ActiveItem, so a later refresh starts from it.
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports MELRERO.Common.Geometry.BasicGeometry
Imports Teigha.GraphicsSystem
Imports System.Collections.Generic
Imports QuadTree
Imports System.Drawing
Imports SyreTor.SystemDrawing.Model
Imports System.IO
Imports System.Math
Imports MultiLanguageUtility
Imports C1.Win.C1Spell

Partial Public Class IsometricDrawingPage
    Implements IDisposable

    Public Const UseIsometric As Boolean = True
    Private _DrawingPage As Belnedex.Win.Drawing.DrawingPage = Nothing
    ''' <summary>
    ''' Passed as both angle arguments of SetView in RefreshPage when the item has no saved field
    ''' size.
    ''' </summary>
    Private Const _isometricRadians As Double = 45.0
    Private Const DefaultTextFontHeight As Single = 7.0F
    ''' <summary>
    ''' These starting heights hold only until the first RefreshPage, because
    ''' InitializeColorAndTextFontHeight reassigns all three before the text styles are created.
    ''' </summary>
    Private _defaultTextFontHeight As Single = DefaultTextFontHeight
    Private _maximumTextScale As Single = 2.0F
    Private _defaultLegendMarkTextFontHeight As Single = DefaultTextFontHeight
    Private _defaultLegendAndSystemDetailTextFontHeight As Single = DefaultTextFontHeight

    Private _dedaultTextHeightFieldWidth As Double = 1500.0
    Private _dedaultFixedTextHeightFieldWidth As Double = DedaultTextHeightFieldWidth
    Private _dedaultLegendTextHeightFieldWidth As Double = 1200.0

    Private _extents As Extents3d = New Extents3d()

    ''' <summary>
    ''' These color initializers only matter before the first refresh;
    ''' InitializeColorAndTextFontHeight reassigns every color field except _frameColor and
    ''' _whiteBackColor in both of its branches.
    ''' </summary>
    Private _ouIuColor As Color = Color.Gray

    Private _pipeLineColor As Color = Color.Brown

    Private _verticalPipeLineColor As Color = Color.Blue

    Private _branchColor As Color = Color.Brown
    Private _headerColor As Color = Color.Brown

    'multi system dia 6-12
    Private _flowSelector3SeriesColor As Color = Color.Cyan
    'dia 9-23
    Private _flowSelector4SeriesColor As Color = Color.SkyBlue
    'dia 6
    Private _flowSelectorMultiColor As Color = Color.Gray
    Private _pmvKitColor As Color = Color.Red

    Private _ballBalveColor As Color = Color.LightGray

    Private _endCapColor As Color = Color.Brown

    Private _textColor As Color = Color.Navy
    Private _markColor As Color = Color.Navy

    Private _pipeLengthtextColor As Color = Color.Navy
    Private _pipeDiameterTextColor As Color = Color.Navy


    Private _frameColor As Color = Color.White
    ''' <summary>
    ''' Set only in RefreshPage and only for a white or black background, so despite the name it
    ''' holds Black after a black refresh and keeps its previous value for any other color.
    ''' </summary>
    Private _whiteBackColor As Color = Color.White

    ''' <summary>
    ''' The two unit names end with an underscore and are named as prefixes, while the other names
    ''' here are complete strings.
    ''' </summary>
    Private Const _btrNameOuPrefix As String = "BtrOutdoorUnit_"
    Private Const _btrNameIuPrefix As String = "BtrIndoorUnit_"
    Private Const _btrNameBranch As String = "BtrBranch"
    Private Const _btrNameTeesBranch As String = "BtrTeesBranch"
    Private Const _btrNameHeader4 As String = "BtrHeader4"
    Private Const _btrNameHeader8 As String = "BtrHeader8"

    Private Const _btrNameTriple As String = "BtrTriple"
    Private Const _btrNameFlowSelector3 As String = "BtrFlowSelector3"
    Private Const _btrNameFlowSelector4 As String = "BtrFlowSelector4"
    Private Const _btrNameFlowSelectorMulti4 As String = "BtrFlowSelectorMulti4"
    Private Const _btrNameFlowSelectorMulti6 As String = "BtrFlowSelectorMulti6"
    Private Const _btrNameFlowSelectorU As String = "BtrFlowSelectorU"
    Private Const _btrNameFlowSelectorMulti8 As String = "BtrFlowSelectorMulti8"
    Private Const _btrNameFlowSelectorMulti12 As String = "BtrFlowSelectorMulti12"

    Private Const _btrNameShutoffValve As String = "BtrShutoffValve"
    Private Const _btrNamePmvKit As String = "BtrPmvKit"

    Private Const _btrNameBallBalve As String = "BtrBallBalve"
    Private Const _btrNameEndCap As String = "BtrEndCap"

    Private Const _btrNameLeakDetectorForOu As String = "BtrLeakDetectorOu"
    Private Const _btrNameLeakDetectorForIu As String = "BtrLeakDetectorIu"
    ''' <summary>
    ''' These two text names end with a hyphen, unlike the block names above.
    ''' </summary>
    Private Const _btrTextNameLeakDetectorOu As String = "LeakDetectorOu-"
    Private Const _btrTextNameLeakDetectorIu As String = "LeakDetectorIu-"

    Private _isPageCreated As Boolean = False
    ''' <summary>
    ''' Recreated empty by both RefreshPage and ChangePositionPage before the drawing is built, so
    ''' riser points from an earlier build never carry over.
    ''' </summary>
    Private _riserKeyDic As Dictionary(Of Integer, Point3d) = Nothing
    Private _baseValue As Decimal = -1
    ''' <summary>
    ''' Copied from the owning document's properties on each refresh that has units.
    ''' </summary>
    Private _showEquivalentsLength As Boolean = False

    Private _mouseDownShape As ObjectIdCollection = New ObjectIdCollection()

    Public ReadOnly Property DrawingPage() As Belnedex.Win.Drawing.DrawingPage
        Get
            Return _DrawingPage
        End Get
    End Property

    Private Const LegendName As String = "Legends"
    Private _legendWidth As Integer = 160
    Private _legendHeight As Integer = 0
    ''' <summary>
    ''' Replaced on each refresh: Z*5 on screen, and in output mode Z*10 for LabelsFaceCamera or Z*5
    ''' for LabelsOnFloorPlane; any other option keeps the previous value.
    ''' </summary>
    Private _legendVector As Teigha.Geometry.Vector3d = Teigha.Geometry.Vector3d.ZAxis * 1

    Private Const SystemDetailName As String = "SystemDetail"
    Private _systemDetailWidth As Integer = 220
    Private _systemDetailHeight As Integer = 0

    Private Const FrameName As String = "Frame"

    ''' <summary>
    ''' Assigned at the very start of RefreshPage, so it changes even when that refresh later fails;
    ''' ChangePositionPage works on whatever item it last received.
    ''' </summary>
    Private _ActiveItem As IsometricData = Nothing
    ''' <summary>
    ''' When True, ShapeOrbiting ignores orbit events and InitializeColorAndTextFontHeight uses the
    ''' output palette.
    ''' </summary>
    Private _isOutput As Boolean = False

    ''' <summary>
    ''' One random folder per instance, created in the constructor under the system temporary path.
    ''' </summary>
    Private _TemporaryFolderPath As String = ""

    Private _MaxElevation As Decimal = 0

    ''' <summary>
    ''' Set to "Arial" on each refresh and passed as the font name to all three AddTextStyle calls.
    ''' </summary>
    Private _textStyle As String = ""
    Private _targetLocation As Point3d = Nothing
    Private _pipeTextCheckPosList As List(Of Point3d) = New List(Of Point3d)

    Public ReadOnly Property ActiveItem() As IsometricData
        Get
            Return _ActiveItem
        End Get
    End Property

    Public ReadOnly Property TemporaryFolderPath() As String
        Get
            Return _TemporaryFolderPath
        End Get
    End Property

    Public ReadOnly Property MaxElevation() As Decimal
        Get
            Return _MaxElevation
        End Get
    End Property

    Private _floorSpacingCalc As Decimal = 0

    ''' <summary>
    ''' These style ids are reset to Nothing at the start of every refresh and recreated only when
    ''' the item has units, so after a refresh with no units they stay Nothing.
    ''' </summary>
    Private _textStyleId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _legendTextStyleId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _legendMarkStyleId As Teigha.DatabaseServices.ObjectId = Nothing

    ''' <summary>
    ''' Each layer id below has a matching name constant with the same stem in the block that
    ''' follows.
    ''' </summary>
    Private _ouLayerId As Teigha.DatabaseServices.ObjectId = Nothing

    Private _iuLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _pipeLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _verticalPipeLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _branchLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _headerLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _sfsLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _mfsLayerId As Teigha.DatabaseServices.ObjectId = Nothing

    Private _ballValveLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _riserLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _pmvkitLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _endCapLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _pipeLengthTextLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _ouIuModelTextLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _textLineLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _legendLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _systemDetailLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _legendMarkPipingDiameterLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _legendMarkComponentModelLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _backGroundTextLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _frameLayerId As Teigha.DatabaseServices.ObjectId = Nothing
    Private _ouIuModelMarkLayerId As Teigha.DatabaseServices.ObjectId = Nothing

    Private Const _ouLayerText As String = "OutdoorUnitLayer"
    Private Const _iuLayerText As String = "IndoorUnitLayer"
    Private Const _pipeLayerText As String = "PipeLayer"
    Private Const _verticalPipeLayerText As String = "VertualPipeLayer"
    Private Const _branchLayerText As String = "BranchLayer"
    Private Const _headerLayerText As String = "HeaderLayer"
    Private Const _sfsLayerText As String = "SingleFlowSelecterLayer"
    Private Const _mfsLayerText As String = "MultiFlowSelecterLayer"

    Private Const _ballValveLayerText As String = "BallValveLayer"
    Private Const _riserLayerText As String = "RiserLayer"
    Private Const _pmvkitLayerText As String = "PmbkitLayer"
    Private Const _endCapLayerText As String = "EndcapLayer"
    Private Const _pipeLengthTextLayerText As String = "DiameterTextLayer"
    Private Const _ouIuModelTextLayerText As String = "OuIuTextLayer"
    Private Const _textLineLayerText As String = "TextLineLayer"
    Private Const _legendLayerText As String = "LegendLayer"
    Private Const _systemDetailLayerText As String = "SystemDetailLayer"
    Private Const _legendMarkPipingDiameterLayerText As String = "LegendMarkPipingDiameterLayerId"
    Private Const _legendMarkComponentModelLayerText As String = "LegendMarkComponentModelLayerId"
    Private Const _backGroundTextLayerText As String = "BackGroundTextLayerId"
    Private Const _frameLayerText As String = "FrameLayerId"
    Private Const _ouIuModelMarkLayerText As String = "OuIuModelMarkLayerId"
    Private _isDisposed As Boolean = False

    ''' <summary>
    ''' Keyed by string and recreated empty on every refresh, so legends reflect only the current
    ''' build; they are Nothing until the first RefreshPage.
    ''' </summary>
    Private _branchLegends As Dictionary(Of String, LegendItem)
    Private _componentLegends As Dictionary(Of String, LegendItem)
    Private _pipeDiameterLegends As Dictionary(Of String, LegendItem)

    ' <summary>
    ' Instantiates a Isometric Drawing Page
    ' </summary>
    Public Sub New(ByVal parent As Control)
        ' The control starts disabled; callers must use Enabled(True) before it takes input.
        _DrawingPage = New Belnedex.Win.Drawing.DrawingPage()
        _DrawingPage.Dock = DockStyle.Fill
        _DrawingPage.Enabled = False

        ' Handlers are attached through the DrawingPage property, which returns the same
        ' _DrawingPage instance; Resize is taken from the parent, not the page.
        AddHandler DrawingPage.ShapeOrbiting, AddressOf ShapeOrbiting
        AddHandler DrawingPage.ZoomChanged, AddressOf ZoomChanged
        AddHandler DrawingPage.Dolling, AddressOf Dolling

        AddHandler DrawingPage.MouseDown, AddressOf DrawingPage_MouseDown
        AddHandler DrawingPage.MouseUp, AddressOf DrawingPage_MouseUp
        AddHandler parent.Resize, AddressOf DrawingPage_Resize

        parent.Controls.Add(_DrawingPage)
        _DrawingPage.SetAxisMode(Belnedex.Win.Drawing.OrbitTracker.Axis.Any)
        _DrawingPage.IsSetTarget = True

        ' GetRandomFileName gives a fresh name, so each instance gets its own folder under the
        ' temporary path.
        _TemporaryFolderPath = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        If Not Directory.Exists(_TemporaryFolderPath) Then Directory.CreateDirectory(_TemporaryFolderPath)
    End Sub

    ' <summary>
    ' Gets the flag of a Isometric page is created or not.
    ' </summary>
    Public ReadOnly Property IsPageCreated() As Boolean
        Get
            Return _isPageCreated
        End Get
    End Property

    ' <summary>
    ' Enables/disables the drawingPage
    ' </summary>
    ' <param name="enabled">The flag that Enables/disables the drawingPage.</param>
    Public Sub Enabled(ByVal enabled As Boolean)
        _DrawingPage.Enabled = enabled
    End Sub

    ' <summary>
    ' Saves a drawing page.
    ' </summary>
    ' <param name="filePath">The path of a folder to save a drawing page.</param>
    ' <param name="fileFormat">The format of a file to save a drawing page.</param>
    Public Sub Save(ByVal filePath As String, ByVal fileFormat As Belnedex.Win.Drawing.DrawingPage.FileFormats)
        ' The file version is fixed at AC2013 whatever format is requested.
        _DrawingPage.SaveFile(filePath, fileFormat, Belnedex.Win.Drawing.DrawingPage.FileVersions.AC2013, True)
    End Sub

    ' <summary>
    ' Refresh a isometric drawing page.
    ' </summary>
    ' <param name="item">The source IsometricData for updating.</param>
    Public Function RefreshPage(ByVal item As IsometricData, ByVal isSaved As Boolean, ByVal isOutput As Boolean, ByVal backColor As Color) As Boolean
        ' Returns False when an exception is swallowed below or when the item is Nothing or has no
        ' outdoor and no indoor units; True only after the full rebuild.
        RefreshPage = False
        Try
            _ActiveItem = item

            ' Only white or black update _whiteBackColor, but the page background is set to
            ' backColor in any case a few lines below.
            If backColor = Color.White Then
                _whiteBackColor = Color.White
            ElseIf backColor = Color.Black Then
                _whiteBackColor = Color.Black
            End If

            ' Runs before InitializeDatabase, so SaveView or ClearTarget acts on the drawing and
            ' view from the previous build.
            If isSaved Then SaveView() Else ClearTarget(DrawingPage)

            _riserKeyDic = New Dictionary(Of Integer, Point3d)
            _textStyleId = Nothing
            _legendMarkStyleId = Nothing
            _legendTextStyleId = Nothing

            _branchLegends = New Dictionary(Of String, LegendItem)
            _componentLegends = New Dictionary(Of String, LegendItem)
            _pipeDiameterLegends = New Dictionary(Of String, LegendItem)
            _DrawingPage.BackGroundColor = backColor
            ' The database must be reinitialized before InitializeLayer and the AddTextStyle
            ' calls, which all work on _DrawingPage.Database.
            _DrawingPage.InitializeDatabase()
            InitializeLayer()
            ' Must be set before InitializeColorAndTextFontHeight, which branches on it; moving it
            ' later would apply the previous refresh's palette.
            _isOutput = isOutput

            InitializeColorAndTextFontHeight()
            GC.Collect()

            If _ActiveItem IsNot Nothing Then
                ' Example: 0 outdoor and 2 indoor units continues; 0 and 0 skips the rebuild and
                ' returns False with a reinitialized database.
                If ActiveItem.TubingSystem.OutdoorUnits.Count > 0 OrElse ActiveItem.TubingSystem.IndoorUnits.Count > 0 Then

                    _showEquivalentsLength = ActiveItem.TubingSystem.OwnerCollection.Document.Properties.ShowEquivalentLength

                    _textStyle = "Arial"


                    ' The three styles share every argument except name and height, and their
                    ' heights come from the values set by InitializeColorAndTextFontHeight above.
                    _textStyleId = AddTextStyle(_DrawingPage.Database, "textStyle", _defaultTextFontHeight, 1.0, 0.2, 0.0, "", False, _textStyle, False, False, 0, 34)


                    _legendMarkStyleId = AddTextStyle(_DrawingPage.Database, "legendMark", _defaultLegendMarkTextFontHeight, 1.0, 0.2, 0.0, "", False, _textStyle, False, False, 0, 34)
                    _legendTextStyleId = AddTextStyle(_DrawingPage.Database, "legendText", _defaultLegendAndSystemDetailTextFontHeight, 1.0, 0.2, 0.0, "", False, _textStyle, False, False, 0, 34)

                    ' Called before RecreatePage.
                    SetMaxElevation()

                    RecreatePage(_DrawingPage.Database)

                    ' Example: a stored field width of 150000 triggers ResetView, and the next
                    ' check then sees whatever width ResetView left.
                    If ActiveItem.ViewFieldWidth > 100000 Then
                        ActiveItem.ResetView()
                    End If

                    ' With both stored sizes non-zero the saved camera is used; otherwise the
                    ' default view is set and captured by SaveIsometricView, so the next refresh
                    ' takes the first branch.
                    If ActiveItem.ViewFieldWidth <> 0 AndAlso ActiveItem.ViewFieldHeight <> 0 Then
                        SetView()
                    Else
                        SetView(0, _isometricRadians, _isometricRadians)
                        SaveIsometricView(ActiveItem)
                    End If
                    ClearTarget(DrawingPage)

                    ' The frame is added only in output mode and only when the item asks for
                    ' border and project details, after the view has been set.
                    If _isOutput AndAlso ActiveItem.IncludeBorderAndProjectsSystemDetails Then
                        ' Deal Frame
                        AddFrame(_DrawingPage.Database)
                    End If

                    RefreshPage = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Calls SaveView even when there is no item, then rebuilds positions on the existing database
    ''' without reinitializing it; returns False on no units or any swallowed exception.
    ''' </summary>
    Public Function ChangePositionPage() As Boolean
        ChangePositionPage = False
        Try
            SaveView()
            _riserKeyDic = New Dictionary(Of Integer, Point3d)
            If _ActiveItem IsNot Nothing Then
                If ActiveItem.TubingSystem.OutdoorUnits.Count > 0 OrElse ActiveItem.TubingSystem.IndoorUnits.Count > 0 Then
                    ChangePosition(_DrawingPage.Database)
                    SetView()
                    ChangePositionPage = True
                End If
            End If
        Catch ex As Exception
        End Try

    End Function

    Private Sub InitializeColorAndTextFontHeight()
        ' Both branches assign the same set of fields; they differ in vertical pipe color (Blue vs
        ' Brown), text and mark colors (Black vs White), pipe length and diameter text (Black vs
        ' Magenta/Yellow) and legend mark height (6 vs 7).
        If _isOutput = False Then
            _ouIuColor = Color.Gray

            _pipeLineColor = Color.Brown

            _verticalPipeLineColor = Color.Blue

            _branchColor = Color.Brown
            _headerColor = Color.Brown

            'multi system dia 6-12
            _flowSelector3SeriesColor = Color.Cyan
            'dia 9-23
            _flowSelector4SeriesColor = Color.SkyBlue
            'dia 6
            _flowSelectorMultiColor = Color.Gray
            _pmvKitColor = Color.Red

            _ballBalveColor = Color.LightGray

            _endCapColor = Color.Brown

            _textColor = Color.Black
            _markColor = Color.Black

            _pipeLengthtextColor = Color.Black
            _pipeDiameterTextColor = Color.Black

            _defaultTextFontHeight = 7.0F
            _defaultLegendMarkTextFontHeight = 6.0F
            _defaultLegendAndSystemDetailTextFontHeight = 7.0F
            _legendVector = Vector3d.ZAxis * 5
        Else
            _ouIuColor = Color.Gray

            _pipeLineColor = Color.Brown

            _verticalPipeLineColor = Color.Brown

            _branchColor = Color.Brown
            _headerColor = Color.Brown

            'multi system dia 6-12
            _flowSelector3SeriesColor = Color.Cyan
            'dia 9-23
            _flowSelector4SeriesColor = Color.SkyBlue
            'dia 6
            _flowSelectorMultiColor = Color.Gray

            _pmvKitColor = Color.Red

            _ballBalveColor = Color.LightGray

            _endCapColor = Color.Brown

            _textColor = Color.White
            _markColor = Color.White

            _pipeLengthtextColor = Color.Magenta
            _pipeDiameterTextColor = Color.Yellow

            _defaultTextFontHeight = 7.0F
            _defaultLegendMarkTextFontHeight = 7.0F
            _defaultLegendAndSystemDetailTextFontHeight = 7.0F

            ' ActiveItem is read only in output mode; RefreshPage calls this before its null
            ' check, so an output refresh with no item throws here and ends in its catch,
            ' returning False.
            If ActiveItem.TextOrientationOptions = TextOrientationOptionKeys.LabelsFaceCamera Then
                _legendVector = Vector3d.ZAxis * 10
            ElseIf ActiveItem.TextOrientationOptions = TextOrientationOptionKeys.LabelsOnFloorPlane Then
                _legendVector = Vector3d.ZAxis * 5
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the active view's position, target, up vector, field size and perspective flag into
    ''' the item; RefreshPage tests the stored field width and height to decide whether to restore a
    ''' saved camera.
    ''' </summary>
    Public Sub SaveIsometricView(ByVal item As IsometricData)
        Dim v As Teigha.GraphicsSystem.View = _DrawingPage.HelperDevice.ActiveView

        item.ViewPositionX = v.Position.X
        item.ViewPositionY = v.Position.Y
        item.ViewPositionZ = v.Position.Z

        item.ViewTargetX = v.Target.X
        item.ViewTargetY = v.Target.Y
        item.ViewTargetZ = v.Target.Z

        item.ViewUpVectorX = v.UpVector.X
        item.ViewUpVectorY = v.UpVector.Y
        item.ViewUpVectorZ = v.UpVector.Z

        item.ViewFieldWidth = v.FieldWidth
        item.ViewFieldHeight = v.FieldHeight
        item.IsPerspective = v.IsPerspective
    End Sub

    ' <summary>
    ' Rotates a drawingPage.
    ' </summary>
    ' <param name="sender">The rotated drawingPage object.</param>
    ' <param name="e">The location of a MouseEventHander Event.</param>
    Private Sub ShapeOrbiting(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Orbiting is handled only on screen and only when sender is a DrawingPage; any exception,
        ' including a Nothing ActiveItem inside SaveIsometricView, is swallowed and skips the
        ' refresh.
        Try
            If _isOutput = False Then
                Dim page As Belnedex.Win.Drawing.DrawingPage = TryCast(sender, Belnedex.Win.Drawing.DrawingPage)
                If page IsNot Nothing Then
                    ShapeOrbiting(page)
                    ' Saving after each orbit step keeps ActiveItem's camera in line with what the
                    ' user sees, so the next RefreshPage restores the rotated view.
                    SaveIsometricView(ActiveItem)
                    page.Refresh()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


End Class
