' Holds one drawing document's settings: project, client and site text, output folders, region,
' supply cycle, refrigerant limit densities, altitude coefficients, top-view colors and display
' toggles, and moves them to and from XML. Several settings start at a sentinel (none, None, an
' empty string or -1). The first time one of them is read, it is filled from the owning document's
' AppConfig or save path and then cached. LoadXml reads the entries that AppendXml writes, under
' the same names, and Import copies them from another instance. The constructor needs a Document
' and runs Initialize, which creates the FanSpeedcoefficient and QuotationData objects that later
' calls expect to exist.
Imports System.Xml
Imports System.IO
Imports System.Drawing
Imports VALVIRIO.SystemDrawing.Office.Excel


''' <summary>
''' Marked serializable, but the owning document field is excluded. A deserialized instance
''' therefore starts with no document, and every lazy fallback that reads _document.AppConfig needs
''' one while its field still holds its sentinel.
''' </summary>
<Serializable()>
Public Class DocumentProperties
    Implements IDisposable

    <NonSerialized()>
    Protected _document As Document
    ''' <summary>
    ''' For all three folder fields, an empty string means "not chosen yet". The matching getter
    ''' replaces it with the folder of the document's default save path on first read.
    ''' </summary>
    Private _excelOutputFolderPath As String = ""
    Private _pdfOutputFolderPath As String = ""
    Private _cadOutputFolderPath As String = ""
    ''' <summary>
    ''' None means unresolved, and SecondRegion fills it from AppConfig on first read. Import copies
    ''' this raw field, so a None can carry over and be resolved later against this instance's own
    ''' document.
    ''' </summary>
    Protected _secondRegiron As GlobalModule.SecondRegionKeys = GlobalModule.SecondRegionKeys.None
    Protected _fanSpeedCoef As FanSpeedcoefficient
    Public Event BuildUseTypeChanged As EventHandler
    Public Property QuotationData As QuotationData = Nothing
    ''' <summary>
    ''' none is the sentinel that Cycle replaces with the AppConfig default frequency.
    ''' </summary>
    Protected _cycle As CycleKeys = CycleKeys.none
    ''' <summary>
    ''' None is the sentinel here; DocumentFirstRegion substitutes FirstRegion while it holds.
    ''' </summary>
    Private _documentFirtsRegion As GlobalModule.FirstRegionKeys = GlobalModule.FirstRegionKeys.None
    ''' <summary>
    ''' -1 marks "not set" for both densities, and the getters fetch the AppConfig value on first
    ''' read. A stored value of exactly -1 is therefore treated as unset and replaced.
    ''' </summary>
    Private _limitDensityR410 As Decimal = -1
    Private _limitDensityR32 As Decimal = -1

    ''' <summary>
    ''' These initial values are the display defaults for a new document. LoadXml restores some of
    ''' the same defaults when an entry fails to parse.
    ''' </summary>
    Protected _showEquivalentLength As Boolean = False
    Protected _showCorrectedCapacity As Boolean = True
    Protected _showRatedCapacity As Boolean = False
    Protected _showCapabillities As Boolean = False
    Protected _showRquiredCapacity As Boolean = False
    Protected _showBranchName As Boolean = True
    Protected _showPipeLength As Boolean = True
    Protected _showTopView As Boolean = False
    Protected _showBetweenOudWire As Boolean = False
    Protected _showSensible As Boolean = True
    Protected _showGrid As Boolean = False
    Protected _showIndoorCapability As Boolean = False

    ''' <summary>
    ''' The document must be non-null for IsNew and for any lazy getter used later. Initialize runs
    ''' here so a new instance already has FanSpeedCoef and QuotationData objects.
    ''' </summary>
    Public Sub New(document As Document)
        _document = document
        Call Initialize()
    End Sub

    ''' <summary>
    ''' Only drops the document reference. After this, IsNew dereferences Nothing, and so does any
    ''' lazy property whose field is still at its sentinel.
    ''' </summary>
    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        _document = Nothing
    End Sub

    ''' <summary>
    ''' Resets the header fields and replaces FanSpeedCoef and QuotationData with fresh instances.
    ''' Import needs QuotationData to be non-null because it imports into the existing object.
    ''' DefaultBlockCount becomes 8 here, overriding the field initializer's 0.
    ''' </summary>
    Public Overridable Sub Initialize()

        SubjectName = ""
        DefaultBlockCount = 8
        CustomerName = ""
        CadDrawingName = ""
        CadLogoVisible = True
        Dim fsc As New FanSpeedcoefficient(Nothing)
        FanSpeedCoef = fsc
        QuotationData = New QuotationData()

    End Sub
    Public Sub InitialDisplayOptions()

    End Sub


    Public Property SubjectName As String = Nothing
    Public Property DefaultBlockCount As Integer = 0
    Public Property CustomerName As String = Nothing
    Public Property CadDrawingName As String = ""
    Public Property CadLogoVisible As Boolean = True
    Public Property CadFileNamePrefix As String = ""
    Public Property DefaultFanSpeed As GlobalModule.FanSpeeds = GlobalModule.FanSpeeds.High

    ''' <summary>
    ''' While the field is none, reads AppConfig.DefaultFrequency, casts it to CycleKeys and caches
    ''' it, so a later AppConfig change does not affect this document. Setting none again re-enables
    ''' the fallback.
    ''' </summary>
    Public Property Cycle As CycleKeys
        Get
            If _cycle = CycleKeys.none Then
                _cycle = CType(_document.AppConfig.DefaultFrequency, CycleKeys)
            End If
            Return _cycle
        End Get
        Set(value As CycleKeys)
            _cycle = value
        End Set
    End Property

    ''' <summary>
    ''' エクセル出力現在フォルダパス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ExcelOutputFolderPath() As String
        Get
            ' On first read, takes the directory of the document's default save-as path. A
            ' PathTooLongException from that step falls back to AppConfig.DefaultSavePath; other
            ' exceptions propagate. The result is cached, and assigning an empty string makes the
            ' next read derive it again.
            If _excelOutputFolderPath = "" Then
                Try
                    _excelOutputFolderPath = System.IO.Path.GetDirectoryName(_document.GetSaveAsDefaultFilePath())
                Catch ex As System.IO.PathTooLongException
                    _excelOutputFolderPath = _document.AppConfig.DefaultSavePath
                End Try

            End If
            Return _excelOutputFolderPath
        End Get
        Set(value As String)
            _excelOutputFolderPath = value
        End Set
    End Property

    ''' <summary>
    ''' PDF出力現在フォルダパス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PdfOutputFolderPath() As String
        Get
            ' Follows the same lazy rule as the Excel folder but is cached separately, so PDF
            ' output keeps its own folder.
            If _pdfOutputFolderPath = "" Then
                Try
                    _pdfOutputFolderPath = System.IO.Path.GetDirectoryName(_document.GetSaveAsDefaultFilePath())
                Catch ex As System.IO.PathTooLongException
                    _pdfOutputFolderPath = _document.AppConfig.DefaultSavePath
                End Try
            End If
            Return _pdfOutputFolderPath
        End Get
        Set(value As String)
            _pdfOutputFolderPath = value
        End Set
    End Property

    ''' <summary>
    ''' CAD出力現在フォルダパス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CadOutputFolderPath() As String
        Get
            ' Follows the same lazy rule again, with its own cache for CAD output.
            If _cadOutputFolderPath = "" Then
                Try
                    _cadOutputFolderPath = System.IO.Path.GetDirectoryName(_document.GetSaveAsDefaultFilePath())
                Catch ex As System.IO.PathTooLongException
                    _cadOutputFolderPath = _document.AppConfig.DefaultSavePath
                End Try
            End If
            Return _cadOutputFolderPath
        End Get
        Set(value As String)
            _cadOutputFolderPath = value
        End Set
    End Property
    Public ReadOnly Property IsNew() As Boolean
        Get
            ' A document with an empty FilePath counts as new, so FilePath must not be Nothing
            ' here.
            Return _document.FilePath.Length = 0
        End Get
    End Property

    Public Property ShowEquivalentLength As Boolean
        Get
            Return _showEquivalentLength
        End Get
        Set(value As Boolean)
            _showEquivalentLength = value
        End Set
    End Property
    Public Property ShowCorrectedCapacity As Boolean
        Get
            Return _showCorrectedCapacity
        End Get
        Set(value As Boolean)
            _showCorrectedCapacity = value
        End Set
    End Property

    Public Property ShowRatedCapacity As Boolean
        Get
            Return _showRatedCapacity
        End Get
        Set(value As Boolean)
            _showRatedCapacity = value
        End Set
    End Property

    Public Property ShowCapabillities As Boolean
        Get
            Return _showCapabillities
        End Get
        Set(value As Boolean)
            _showCapabillities = value
        End Set
    End Property


    Public Property ShowRquiredCapacity As Boolean
        Get
            Return _showRquiredCapacity
        End Get
        Set(value As Boolean)
            _showRquiredCapacity = value
        End Set
    End Property


    Public Property ShowBranchName As Boolean
        Get
            Return _showBranchName
        End Get
        Set(value As Boolean)
            _showBranchName = value
        End Set
    End Property

    Public Property ShowPipeLength As Boolean
        Get
            Return _showPipeLength
        End Get
        Set(value As Boolean)
            _showPipeLength = value
        End Set
    End Property

    Public Property ShowTopView As Boolean
        Get
            Return _showTopView
        End Get
        Set(value As Boolean)
            _showTopView = value
        End Set
    End Property

    Public Property ShowBetweenOudWire As Boolean
        Get
            Return _showBetweenOudWire
        End Get
        Set(value As Boolean)
            _showBetweenOudWire = value
        End Set
    End Property

    Public Property ShowSensible As Boolean
        Get
            Return _showSensible
        End Get
        Set(value As Boolean)
            _showSensible = value
        End Set
    End Property

    Public Property ShowGrid As Boolean
        Get
            Return _showGrid
        End Get
        Set(value As Boolean)
            _showGrid = value
        End Set
    End Property
    Public Property ShowIndoorCapability As Boolean
        Get
            Return _showIndoorCapability
        End Get
        Set(value As Boolean)
            _showIndoorCapability = value
        End Set
    End Property

    ''' <summary>
    ''' Always Europe, whatever the document says. AppendXml writes this value under "FirstRegion"
    ''' rather than DocumentFirstRegion.
    ''' </summary>
    Public ReadOnly Property FirstRegion As GlobalModule.FirstRegionKeys
        Get
            Return GlobalModule.FirstRegionKeys.Europe
        End Get
    End Property

    Public Property DocumentFirstRegion As GlobalModule.FirstRegionKeys
        Get
            ' Returns FirstRegion while the stored value is None and caches it. LoadXml sets the
            ' field from the "FirstRegion" entry, whose default text is "0".
            If _documentFirtsRegion = GlobalModule.FirstRegionKeys.None Then
                _documentFirtsRegion = FirstRegion
            End If
            Return _documentFirtsRegion
        End Get
        Set(value As GlobalModule.FirstRegionKeys)
            _documentFirtsRegion = value
        End Set
    End Property


    Public Property SecondRegion As GlobalModule.SecondRegionKeys
        Get
            ' Lazy like Cycle: None is replaced by AppConfig.SecondRegion and then cached.
            If _secondRegiron = GlobalModule.SecondRegionKeys.None Then
                _secondRegiron = _document.AppConfig.SecondRegion
            End If
            Return _secondRegiron
        End Get
        Set(value As GlobalModule.SecondRegionKeys)
            _secondRegiron = value
        End Set
    End Property

    Public Property ReferenceNo As String = ""
    Public Property ReferenceText As String = ""
    Public Property PreparedByText As String = ""
    Public Property RevisionText As String = ""

    Private _projectSavePath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

    Public Property ClientAddress1 As String = ""
    Public Property ClientAddress2 As String = ""
    Public Property ClientAddress3 As String = ""
    Public Property ClientTownCity As String = ""
    Public Property ClientCounty As String = ""
    Public Property ClientPostCode As String = ""
    Public Property ClientContact As String = ""
    Public Property ClientTelNumber As String = ""
    Public Property ClientEmail As String = ""

    Public Property SiteName As String = ""
    Public Property SiteAddress1 As String = ""
    Public Property SiteAddress2 As String = ""
    Public Property SiteAddress3 As String = ""
    Public Property SiteTownCity As String = ""
    Public Property SiteCounty As String = ""
    Public Property SitePostCode As String = ""
    Public Property SiteEmail As String = ""
    Public Property SiteContact As String = ""
    Public Property SiteTelNumber As String = ""

    ''' <summary>
    ''' 風速コエフェクティブ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>新規追加</remarks>
    Public Property FanSpeedCoef() As FanSpeedcoefficient
        Get
            Return _fanSpeedCoef
        End Get
        Set(ByVal Value As FanSpeedcoefficient)
            _fanSpeedCoef = Value
        End Set
    End Property
    Public Property AltitudeCoefOutdoorCool As Decimal = 1
    Public Property AltitudeCoefOutdoorHeat As Decimal = 1
    Public Property AltitudeCoefIndoorCool As Decimal = 1
    Public Property AltitudeCoefIndoorHeat As Decimal = 1
    Public Property [Comment] As String = ""
    Public Property DrawingName As String = ""
    ''' <summary>
    ''' Defaults come from GlobalModule.SpgDrawingConfig. LoadXml falls back to the same values when
    ''' the stored color text is blank.
    ''' </summary>
    Public Property TopViewBackColor As Color = GlobalModule.SpgDrawingConfig.InitTopViewBackColor
    Public Property TopViewLineColor As Color = GlobalModule.SpgDrawingConfig.InitTopViewLineColor


    ''' <summary>
    ''' 許容密度 (kg/m3)Ver2.2.4
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LimitDensity() As Decimal
        Get
            ' While the field is -1, reads AppConfig.LimitDensity and caches it. LoadXml may
            ' already have filled the field from the file or from FixedDatas.DefaultValues.
            If (_limitDensityR410 = -1) Then
                _limitDensityR410 = _document.AppConfig.LimitDensity
            End If
            Return _limitDensityR410
        End Get
        Set(ByVal Value As Decimal)
            _limitDensityR410 = Value
        End Set
    End Property
    ''' <summary>
    ''' 許容密度 (kg/m3)Ver2.2.4
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LimitDensityR32() As Decimal
        Get
            ' Same rule for R32: a -1 field is replaced by AppConfig.LimitDensityR32 on first
            ' read.
            If (_limitDensityR32 = -1) Then
                _limitDensityR32 = _document.AppConfig.LimitDensityR32
            End If
            Return _limitDensityR32
        End Get
        Set(ByVal Value As Decimal)
            _limitDensityR32 = Value
        End Set
    End Property
    ''' <summary>
    ''' Has no declared return type, so it returns Object. R410A maps to LimitDensity and R32 to
    ''' LimitDensityR32, either of which may trigger its AppConfig fallback; any other refrigerant
    ''' gives 0. Example: GetLimitDensity(R32) on a fresh document returns
    ''' AppConfig.LimitDensityR32.
    ''' </summary>
    Public Function GetLimitDensity(GasType As RefrigerantTypeKeys)
        Select Case GasType
            Case RefrigerantTypeKeys.R410A
                Return LimitDensity
            Case RefrigerantTypeKeys.R32
                Return LimitDensityR32
        End Select
        Return 0
    End Function
    ''' <summary>
    ''' ThermoStatInterFaceを使用
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasThermoStatInterFace As Boolean
        Get
            ' A constant False; no state is consulted.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' DXパッケージTCEU
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsUseDxKitTCEU As Boolean
        Get
            ' A constant True; no state is consulted.
            Return True
        End Get
    End Property
    ''' <summary>
    ''' DXパッケージTCC
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsUseDxKitTCC As Boolean
        Get
            ' A constant False; no state is consulted.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Imports the specified item.
    ''' </summary>
    ''' <param name="item">The item.</param>
    Public Overridable Sub Import(item As DocumentProperties)
        ' Most values are read through the other instance's public getters, so its lazy fallbacks
        ' resolve against its own document first. For example, an item whose cycle is none copies
        ' its AppConfig default frequency. _documentFirtsRegion is not copied, so this instance
        ' keeps its own.
        SubjectName = item.SubjectName
        _cycle = item.Cycle
        _excelOutputFolderPath = item.ExcelOutputFolderPath
        _pdfOutputFolderPath = item.PdfOutputFolderPath
        _cadOutputFolderPath = item.CadOutputFolderPath
        CadFileNamePrefix = item.CadFileNamePrefix
        DefaultBlockCount = item.DefaultBlockCount
        CustomerName = item.CustomerName
        CadDrawingName = item.CadDrawingName
        CadLogoVisible = item.CadLogoVisible

        ' These are raw field copies: a None second region stays unresolved here, and the fan
        ' speed coefficient is assigned directly, including Nothing.
        _secondRegiron = item._secondRegiron
        _fanSpeedCoef = item._fanSpeedCoef

        ReferenceNo = item.ReferenceNo
        ReferenceText = item.ReferenceText
        PreparedByText = item.PreparedByText
        RevisionText = item.RevisionText

        ClientAddress1 = item.ClientAddress1
        ClientAddress2 = item.ClientAddress2
        ClientAddress3 = item.ClientAddress3
        ClientTownCity = item.ClientTownCity
        ClientCounty = item.ClientCounty
        ClientPostCode = item.ClientPostCode
        ClientContact = item.ClientContact
        ClientTelNumber = item.ClientTelNumber
        ClientEmail = item.ClientEmail

        SiteName = item.SiteName
        SiteAddress1 = item.SiteAddress1
        SiteAddress2 = item.SiteAddress2
        SiteAddress3 = item.SiteAddress3
        SiteTownCity = item.SiteTownCity
        SiteCounty = item.SiteCounty
        SitePostCode = item.SitePostCode
        SiteContact = item.SiteContact
        SiteTelNumber = item.SiteTelNumber
        SiteEmail = item.SiteEmail


        AltitudeCoefOutdoorCool = item.AltitudeCoefOutdoorCool
        AltitudeCoefOutdoorHeat = item.AltitudeCoefOutdoorHeat
        AltitudeCoefIndoorCool = item.AltitudeCoefIndoorCool
        AltitudeCoefIndoorHeat = item.AltitudeCoefIndoorHeat

        Comment = item.Comment
        DrawingName = item.DrawingName
        TopViewBackColor = item.TopViewBackColor
        TopViewLineColor = item.TopViewLineColor
        ' Imports into the existing QuotationData object instead of replacing it, so
        ' Me.QuotationData must be non-null at this point.
        Me.QuotationData.Import(item.QuotationData)
        ' Read through the getters, so an unset -1 on the item becomes that item's AppConfig value
        ' before it is stored here.
        _limitDensityR410 = item.LimitDensity
        _limitDensityR32 = item.LimitDensityR32
        DefaultFanSpeed = item.DefaultFanSpeed
        _showRatedCapacity = item.ShowRatedCapacity
        _showCorrectedCapacity = item.ShowCorrectedCapacity
        _showCapabillities = item.ShowCapabillities
        _showRquiredCapacity = item.ShowRquiredCapacity
        ' Reads the item's field directly; it holds the same value that ShowSensible returns.
        _showSensible = item._showSensible
        _showIndoorCapability = item.ShowIndoorCapability
        _showPipeLength = item.ShowPipeLength
        _showEquivalentLength = item.ShowEquivalentLength
        _showBranchName = item.ShowBranchName
        _showTopView = item.ShowTopView
        _showBetweenOudWire = item.ShowBetweenOudWire
        _showGrid = item.ShowGrid

    End Sub

    ''' <summary>
    ''' Entry names must match what AppendXml writes, including "SecondRegiron", and
    ''' "ClientAddress4", "ClientAddress5" and "SiteAddress4" for the town, county and site-town
    ''' fields. Most text fields pass their current value as the default, so a missing entry keeps
    ''' what Initialize or an earlier load set.
    ''' </summary>
    Public Overridable Sub LoadXml(parent As XmlElement)
        SubjectName = XmlTools.GetValue(parent, "SubjectName")
        ' Integer.Parse throws when the text is not an integer, so a valid "Cycle" entry is
        ' required. The value goes straight into the field, bypassing the getter.
        _cycle = CType(Integer.Parse(XmlTools.GetValue(parent, "Cycle")), CycleKeys)
        Dim sCapKind As String = XmlTools.GetValue(parent, "GetCapacityKind")
        If sCapKind.Length > 0 Then
            If IsNumeric(sCapKind) Then
            End If
        End If


        ' The default is passed as text, and the result is converted implicitly back to Integer.
        DefaultBlockCount = XmlTools.GetAttributeValue(parent, "DefaultBlockCount", DefaultBlockCount.ToString)
        CustomerName = XmlTools.GetAttributeValue(parent, "CustomerName", CustomerName)
        CadDrawingName = XmlTools.GetAttributeValue(parent, "CadDrawingName", CadDrawingName)

        sCapKind = XmlTools.GetValue(parent, "CadLogoVisible")
        If sCapKind.Length > 0 Then
            ' CBool accepts the "True"/"False" text that Boolean.ToString produces in AppendXml.
            ' The flag changes only when the entry is non-empty, and the sCapKind variable is
            ' reused for this.
            CadLogoVisible = CBool(sCapKind)
        End If
        ' Goes through the setter after CType converts the text to the enum. A stored value equal
        ' to None leaves the getter to fall back to AppConfig.
        SecondRegion = CType(XmlTools.GetValue(parent, "SecondRegiron"), GlobalModule.SecondRegionKeys)

        ' Cleared first, replacing the instance Initialize created. A file without a
        ' "FanSpeedCoef" element leaves it Nothing, and AppendXml then writes no element for it.
        _fanSpeedCoef = Nothing
        If Not parent("FanSpeedCoef") Is Nothing Then
            _fanSpeedCoef = New FanSpeedcoefficient(Nothing)
            _fanSpeedCoef.LoadXml(parent("FanSpeedCoef"))

        End If

        ReferenceNo = XmlTools.GetAttributeValue(parent, "ReferenceNo", ReferenceNo)
        ReferenceText = XmlTools.GetAttributeValue(parent, "ReferenceText", ReferenceText)
        PreparedByText = XmlTools.GetAttributeValue(parent, "PreparedByText", PreparedByText)
        RevisionText = XmlTools.GetAttributeValue(parent, "RevisionText", RevisionText)

        ClientAddress1 = XmlTools.GetAttributeValue(parent, "ClientAddress1", ClientAddress1)
        ClientAddress2 = XmlTools.GetAttributeValue(parent, "ClientAddress2", ClientAddress2)
        ClientAddress3 = XmlTools.GetAttributeValue(parent, "ClientAddress3", ClientAddress3)
        ClientTownCity = XmlTools.GetAttributeValue(parent, "ClientAddress4", ClientTownCity)
        ClientCounty = XmlTools.GetAttributeValue(parent, "ClientAddress5", ClientCounty)
        ClientPostCode = XmlTools.GetAttributeValue(parent, "ClientPostCode", ClientPostCode)
        ClientContact = XmlTools.GetAttributeValue(parent, "ClientContact", ClientContact)
        ClientTelNumber = XmlTools.GetAttributeValue(parent, "ClientTelNumber", ClientTelNumber)
        ClientEmail = XmlTools.GetAttributeValue(parent, "ClientEmail", ClientEmail)

        SiteName = XmlTools.GetAttributeValue(parent, "SiteName", SiteName)
        SiteAddress1 = XmlTools.GetAttributeValue(parent, "SiteAddress1", SiteAddress1)
        SiteAddress2 = XmlTools.GetAttributeValue(parent, "SiteAddress2", SiteAddress2)
        SiteAddress3 = XmlTools.GetAttributeValue(parent, "SiteAddress3", SiteAddress3)
        SiteTownCity = XmlTools.GetAttributeValue(parent, "SiteAddress4", SiteTownCity)
        SiteCounty = XmlTools.GetAttributeValue(parent, "SiteCounty", SiteCounty)
        SitePostCode = XmlTools.GetAttributeValue(parent, "SitePostCode", SitePostCode)
        SiteContact = XmlTools.GetAttributeValue(parent, "SiteContact", SiteContact)
        SiteTelNumber = XmlTools.GetAttributeValue(parent, "SiteTelNumber", SiteTelNumber)
        SiteEmail = XmlTools.GetAttributeValue(parent, "SiteEmail", SiteEmail)

        ' Each altitude coefficient is read as a Decimal; 0 becomes 1 and anything above 1 is
        ' capped at 1. For example, 0 gives 1, 1.25 gives 1 and 0.9 stays 0.9. Values below 0 pass
        ' through unchanged.
        Dim iCoef As Decimal = 1
        iCoef = XmlTools.GetAttributeValue(parent, "AltitudeCoefOutdoorCool", AltitudeCoefOutdoorCool.ToString())
        AltitudeCoefOutdoorCool = CType(If(iCoef = 0, 1D, Math.Min(iCoef, 1D)), Decimal)
        iCoef = XmlTools.GetAttributeValue(parent, "AltitudeCoefOutdoorHeat", AltitudeCoefOutdoorHeat.ToString())
        AltitudeCoefOutdoorHeat = CType(If(iCoef = 0, 1D, Math.Min(iCoef, 1D)), Decimal)
        iCoef = XmlTools.GetAttributeValue(parent, "AltitudeCoefIndoorCool", AltitudeCoefIndoorCool.ToString())
        AltitudeCoefIndoorCool = CType(If(iCoef = 0, 1D, Math.Min(iCoef, 1D)), Decimal)
        iCoef = XmlTools.GetAttributeValue(parent, "AltitudeCoefIndoorHeat", AltitudeCoefIndoorHeat.ToString())
        AltitudeCoefIndoorHeat = CType(If(iCoef = 0, 1D, Math.Min(iCoef, 1D)), Decimal)

        Comment = XmlTools.GetAttributeValue(parent, "Comment", Comment)
        DrawingName = XmlTools.GetAttributeValue(parent, "DrawingName", DrawingName)

        '2.1.6
        Dim backcolorString As String = XmlTools.GetAttributeValue(parent, "TopViewBackColor")
        ' Blank or whitespace text falls back to the SpgDrawingConfig default. Otherwise
        ' ColorConverter parses the text that its ConvertToString produced in AppendXml, and text
        ' it cannot parse throws.
        Dim backcolorObject As Object = If(String.IsNullOrWhiteSpace(backcolorString), GlobalModule.SpgDrawingConfig.InitTopViewBackColor, (New ColorConverter()).ConvertFromString(backcolorString))
        TopViewBackColor = CType(backcolorObject, System.Drawing.Color)
        Dim linecolorString As String = XmlTools.GetAttributeValue(parent, "TopViewLineColor")
        Dim linecolorObject As Object = If(String.IsNullOrWhiteSpace(linecolorString), GlobalModule.SpgDrawingConfig.InitTopViewLineColor, (New ColorConverter()).ConvertFromString(linecolorString))
        TopViewLineColor = CType(linecolorObject, System.Drawing.Color)

        CadFileNamePrefix = XmlTools.GetAttributeValue(parent, "CadFileNamePrefix", CadFileNamePrefix)
        CadFileNamePrefix = ""

        ' Replaced only when the element exists; otherwise the existing QuotationData and its
        ' values stay.
        If Not parent("QuotationData") Is Nothing Then
            Me.QuotationData = New QuotationData()
            Me.QuotationData.LoadXml(parent("QuotationData"))
        End If

        ' Stored straight into the field, and a missing entry casts "0" to the enum. If the result
        ' is None, DocumentFirstRegion later substitutes FirstRegion.
        _documentFirtsRegion = CType( _
              XmlTools.GetAttributeValue(parent, "FirstRegion", "0"), GlobalModule.FirstRegionKeys)

        Dim wdc As Decimal = 0

        ' Decimal.TryParse uses the current culture, matching Decimal.ToString in AppendXml. If
        ' parsing fails, FixedDatas.DefaultValues entry 28 is used when present. If neither works,
        ' the field keeps its value, normally -1, so the getter asks AppConfig later.
        If Decimal.TryParse(XmlTools.GetValue(parent, "LimitDensity"), wdc) Then
            _limitDensityR410 = wdc
        ElseIf (Not FixedDatas.DefaultValues Is Nothing) AndAlso (FixedDatas.DefaultValues.ContainsKey(28)) Then
            _limitDensityR410 = FixedDatas.DefaultValues(28).Value
        End If

        ' Same three-step order for R32: the parsed file value, then DefaultValues entry 133, then
        ' the existing field.
        If Decimal.TryParse(XmlTools.GetValue(parent, "LimitDensityR32"), wdc) Then
            _limitDensityR32 = wdc
        ElseIf (Not FixedDatas.DefaultValues Is Nothing) AndAlso (FixedDatas.DefaultValues.ContainsKey(133)) Then
            _limitDensityR32 = FixedDatas.DefaultValues(133).Value
        End If


        Dim iDefaultFanSpeed As Integer = 0

        ' Changed only when the text parses as an integer; otherwise the current default fan speed
        ' stays.
        If Integer.TryParse(XmlTools.GetValue(parent, "DefaultFanSpeed"), iDefaultFanSpeed) Then
            DefaultFanSpeed = CType(iDefaultFanSpeed, GlobalModule.FanSpeeds)
        End If
        ' These four flags use CBool directly, so their entries must hold text CBool accepts. The
        ' Boolean.TryParse entries below fall back to fixed defaults instead.
        _showRatedCapacity = CBool(XmlTools.GetValue(parent, "Display_ShowRatedCapacity"))
        _showCorrectedCapacity = CBool(XmlTools.GetValue(parent, "Display_ShowCorrectedCapacity"))
        _showCapabillities = CBool(XmlTools.GetValue(parent, "Display_ShowCapabillities"))
        _showRquiredCapacity = CBool(XmlTools.GetValue(parent, "Display_ShowRquiredCapacity"))
        ' Boolean.TryParse writes False into the field when parsing fails. Each failure branch
        ' therefore restores the intended default explicitly: True for sensible, pipe length and
        ' branch name, False for top view and wiring.
        If Not Boolean.TryParse(XmlTools.GetValue(parent, "ShowSensible"), _showSensible) Then
            _showSensible = True
        End If
        If Not Boolean.TryParse(XmlTools.GetValue(parent, "ViewPipeLength"), _showPipeLength) Then
            _showPipeLength = True
        End If

        ' Read with CBool, like the four capacity flags above.
        _showEquivalentLength = CBool(XmlTools.GetValue(parent, "Display_ShowEquivalentLength"))
        If Not Boolean.TryParse(XmlTools.GetValue(parent, "ViewBranchName"), _showBranchName) Then
            _showBranchName = True
        End If
        If Not Boolean.TryParse(XmlTools.GetValue(parent, "TopView"), _showTopView) Then
            _showTopView = False
        End If
        If Not Boolean.TryParse(XmlTools.GetValue(parent, "Display_ShowWiringBetweenOutdoorUnits"), _showBetweenOudWire) Then
            _showBetweenOudWire = False
        End If
        ' An existing attribute is converted; a missing one forces the grid off.
        If parent.HasAttribute("Display_GridLine") Then
            _showGrid = CBool(XmlTools.GetValue(parent, "Display_GridLine"))
        Else
            _showGrid = False
        End If


        ' A missing attribute leaves the current value in place, unlike the grid flag, which
        ' resets to off.
        If parent.HasAttribute("ShowIndoorCapability") Then
            _showIndoorCapability = CBool(XmlTools.GetValue(parent, "ShowIndoorCapability"))
        End If

    End Sub

    ''' <summary>
    ''' With forUsePublic set, the subject, customer, reference, client and site entries are
    ''' omitted. Values are written through getters, so unresolved Cycle, SecondRegion and limit
    ''' densities are resolved and saved as concrete values. The three output-folder paths and
    ''' DocumentFirstRegion are not written.
    ''' </summary>
    Public Overridable Sub AppendXml(parent As XmlElement, Optional forUsePublic As Boolean = False)
        If Not forUsePublic Then
            XmlTools.AppendValue(parent, "SubjectName", SubjectName)

        End If
        XmlTools.AppendValue(parent, "Cycle", CType(Cycle, Integer).ToString())

        XmlTools.AppendValue(parent, "DefaultBlockCount", DefaultBlockCount.ToString())
        If Not forUsePublic Then
            XmlTools.AppendValue(parent, "CustomerName", CustomerName)

        End If
        XmlTools.AppendValue(parent, "CadDrawingName", CadDrawingName)
        XmlTools.AppendValue(parent, "CadLogoVisible", CadLogoVisible.ToString())
        ' The name "SecondRegiron" must stay spelled this way because LoadXml reads it back by the
        ' same name.
        XmlTools.AppendValue(parent, "SecondRegiron", CType(SecondRegion, Integer).ToString())
        ' Skipped when the coefficient is Nothing; on reload, LoadXml then leaves it Nothing.
        If _fanSpeedCoef IsNot Nothing Then
            Dim fsc As XmlElement = XmlTools.AppendElement(parent, "FanSpeedCoef")
            _fanSpeedCoef.AppendXml(fsc)
        End If

        If Not forUsePublic Then
            XmlTools.AppendValue(parent, "ReferenceNo", ReferenceNo)
            XmlTools.AppendValue(parent, "ReferenceText", ReferenceText)
            XmlTools.AppendValue(parent, "PreparedByText", PreparedByText)
            XmlTools.AppendValue(parent, "RevisionText", RevisionText)

            XmlTools.AppendValue(parent, "ClientAddress1", ClientAddress1)
            XmlTools.AppendValue(parent, "ClientAddress2", ClientAddress2)
            XmlTools.AppendValue(parent, "ClientAddress3", ClientAddress3)
            ' Town or city and county go under ClientAddress4 and ClientAddress5, and the site
            ' town under SiteAddress4, the names LoadXml reads.
            XmlTools.AppendValue(parent, "ClientAddress4", ClientTownCity)
            XmlTools.AppendValue(parent, "ClientAddress5", ClientCounty)
            XmlTools.AppendValue(parent, "ClientPostCode", ClientPostCode)
            XmlTools.AppendValue(parent, "ClientContact", ClientContact)
            XmlTools.AppendValue(parent, "ClientTelNumber", ClientTelNumber)
            XmlTools.AppendValue(parent, "ClientEmail", ClientEmail)

            XmlTools.AppendValue(parent, "SiteName", SiteName)
            XmlTools.AppendValue(parent, "SiteAddress1", SiteAddress1)
            XmlTools.AppendValue(parent, "SiteAddress2", SiteAddress2)
            XmlTools.AppendValue(parent, "SiteAddress3", SiteAddress3)
            XmlTools.AppendValue(parent, "SiteAddress4", SiteTownCity)
            XmlTools.AppendValue(parent, "SiteCounty", SiteCounty)
            XmlTools.AppendValue(parent, "SitePostCode", SitePostCode)
            XmlTools.AppendValue(parent, "SiteContact", SiteContact)
            XmlTools.AppendValue(parent, "SiteTelNumber", SiteTelNumber)
            XmlTools.AppendValue(parent, "SiteEmail", SiteEmail)

        End If

        XmlTools.AppendValue(parent, "AltitudeCoefOutdoorCool", AltitudeCoefOutdoorCool.ToString())
        XmlTools.AppendValue(parent, "AltitudeCoefOutdoorHeat", AltitudeCoefOutdoorHeat.ToString())
        XmlTools.AppendValue(parent, "AltitudeCoefIndoorCool", AltitudeCoefIndoorCool.ToString())
        XmlTools.AppendValue(parent, "AltitudeCoefIndoorHeat", AltitudeCoefIndoorHeat.ToString())

        XmlTools.AppendValue(parent, "Comment", Comment)
        XmlTools.AppendValue(parent, "DrawingName", DrawingName)
        '2.1.6
        Dim backcolorString As String = (New ColorConverter()).ConvertToString(TopViewBackColor)
        XmlTools.AppendValue(parent, "TopViewBackColor", backcolorString)
        Dim linecolorString As String = (New ColorConverter()).ConvertToString(TopViewLineColor)
        XmlTools.AppendValue(parent, "TopViewLineColor", linecolorString)

        XmlTools.AppendValue(parent, "CadFileNamePrefix", CadFileNamePrefix)
        If Not Me.QuotationData Is Nothing Then
            Dim quotationData As XmlElement = XmlTools.AppendElement(parent, "QuotationData")
            Me.QuotationData.AppendXml(quotationData)
        End If
        ' Writes the fixed FirstRegion value (Europe), so a reload sets DocumentFirstRegion to
        ' Europe whatever it held before.
        XmlTools.AppendValue(parent, "FirstRegion", CType(FirstRegion, Integer).ToString())
        ' Decimal.ToString uses the current culture, the same one Decimal.TryParse uses in
        ' LoadXml.
        XmlTools.AppendValue(parent, "LimitDensity", (LimitDensity).ToString())
        XmlTools.AppendValue(parent, "LimitDensityR32", (LimitDensityR32).ToString())
        XmlTools.AppendValue(parent, "DefaultFanSpeed", CType(DefaultFanSpeed, Integer).ToString())
        ' Boolean.ToString writes "True" or "False", which both CBool and Boolean.TryParse accept
        ' on reload.
        XmlTools.AppendValue(parent, "Display_ShowRatedCapacity", ShowRatedCapacity.ToString())
        XmlTools.AppendValue(parent, "Display_ShowCorrectedCapacity", ShowCorrectedCapacity.ToString())
        XmlTools.AppendValue(parent, "Display_ShowCapabillities", ShowCapabillities.ToString())
        XmlTools.AppendValue(parent, "Display_ShowRquiredCapacity", ShowRquiredCapacity.ToString())
        XmlTools.AppendValue(parent, "ShowSensible", ShowSensible.ToString())
        XmlTools.AppendValue(parent, "ViewPipeLength", ShowPipeLength.ToString())
        XmlTools.AppendValue(parent, "Display_ShowEquivalentLength", ShowEquivalentLength.ToString())
        XmlTools.AppendValue(parent, "ViewBranchName", ShowBranchName.ToString())
        XmlTools.AppendValue(parent, "TopView", ShowTopView.ToString())
        XmlTools.AppendValue(parent, "Display_ShowWiringBetweenOutdoorUnits", ShowBetweenOudWire.ToString())
        XmlTools.AppendValue(parent, "Display_GridLine", ShowGrid.ToString())
        XmlTools.AppendValue(parent, "ShowIndoorCapability", ShowIndoorCapability.ToString())

    End Sub


End Class
