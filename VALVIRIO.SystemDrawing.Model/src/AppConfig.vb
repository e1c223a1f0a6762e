' Holds the application's user settings and moves them between a ConfigFile and memory. The
' constructor opens the ConfigFile in the user region data directory and loads each group of
' settings, one Get or Load method per group, into fields, nested helper objects or the shared
' SpgDrawingConfig colors. Dispose writes every group back with the matching Set methods and then
' saves the file. Some properties skip the fields and read or write the ConfigFile on every
' access, so they change the file contents at once. Both load and save run with the current
' culture switched to ja-JP, and the nested name classes supply the section, element and value
' names that key every entry.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Xml

Imports MELRERO.Common
Imports ST.Common.AppDeclare

Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

''' <summary>
''' Callers must Dispose an instance for in-memory changes to reach the saved file. After Dispose
''' the ConfigFile reference is Nothing, so any member that touches _configFile will then fail with
''' a null reference. That includes the file-backed properties, the file history methods and the
''' form helpers.
''' </summary>
Public Class AppConfig
    Implements IDisposable


    ''' <summary>
    ''' GUID text that GetDownloadFolderPath turns into a Guid and passes to SHGetKnownFolderPath to
    ''' choose the folder it resolves.
    ''' </summary>
    Private Const FOLDERID_Downloads As String = "{374DE290-123F-4565-9164-39C4925E467B}"


    ''' <summary>
    ''' Section name and item prefix for the recent-file list. Each entry is stored under the value
    ''' name BaseValue followed by its number, for example Item1, Item2.
    ''' </summary>
    Protected Class FileAccessHistryNames
        Public Shared ReadOnly Key As String = "DocumentFileAccessHistrys"
        Public Shared ReadOnly BaseValue As String = "Item"

        Private Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Value names under the GeneralOption section. Properties such as CurrentFolderPath,
    ''' DefaultFrequency and CompanyName read and write these directly in the ConfigFile instead of
    ''' caching them in fields.
    ''' </summary>
    Protected Class GeneralOptionNames
        Public Shared ReadOnly Key As String = "GeneralOption"
        Public Shared ReadOnly AppModeValue As String = "AppMode"
        Public Shared ReadOnly SystemDiagramPrintModeValue As String = "SystemDiagramPrintMode"
        Public Shared ReadOnly DefaultFrequencyValue As String = "DefaultFrequency"
        Public Shared ReadOnly DefaultGasTypeValue As String = "DefaultGasType"
        Public Shared ReadOnly DefaultVoltageValue As String = "DefaultVoltage"
        Public Shared ReadOnly CompanyNameValue As String = "CompanyName"
        Public Shared ReadOnly CurrentFolderPathValue As String = "CurrentFolderPath"
        Public Shared ReadOnly TextExportFolderPathValue As String = "TextExportFolderPath"
        Public Shared ReadOnly DXFExportFolderPathValue As String = "DXFExportFolderPath"
        Public Shared ReadOnly OutputExcelFileNameAddTextValue As String = "OutputExcelFileNameAddText"
        Public Shared ReadOnly ControlConfigSaveValue As String = "ControlConfigSave"
        Public Shared ReadOnly NotShowRenewalInfo As String = "NotShowRenewalInfo"

        Private Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Value names under the EnvironmentColors section. Colors are stored as hexadecimal ARGB text
    ''' by SetEnvironmentColors and parsed back by GetEnvironmentColors.
    ''' </summary>
    Protected Class EnvironmentColorNames
        Public Shared ReadOnly Key As String = "EnvironmentColors"
        Public Shared ReadOnly BackGroundColorValue As String = "BackGround"
        Public Shared ReadOnly MarginColorValue As String = "Margin"
        Public Shared ReadOnly GridColorValue As String = "Grid"
        Public Shared ReadOnly BlockBorderColorValue As String = "BlockBorderColor"
        Public Shared ReadOnly SystemBorderColorValue As String = "SystemBorderColor"
        Public Shared ReadOnly PageCenterColorValue As String = "PageCenterColor"
        Public Shared ReadOnly RefrigerantTube2WayColorValue As String = "RefrigerantTube2WayColor"
        Public Shared ReadOnly RefrigerantTube3WayColorValue As String = "RefrigerantTube3WayColor"
        Public Shared ReadOnly ControlWireColorValue As String = "ControlWireColor"
        Public Shared ReadOnly GroupingWireColorValue As String = "GroupingWireColor"
        Public Shared ReadOnly PowerSupplyWireSingleColorValue As String = "PowerSupplyWireSingleColor"
        Public Shared ReadOnly PowerSupplyWireMultipleColorValue As String = "PowerSupplyWireMultipleColor"
        Public Shared ReadOnly PowerSupplyWireOutInColorValue As String = "PowerSupplyWireOutInColor"
        Public Shared ReadOnly PowerSupplyWireIndoorUnitsColorValue As String = "PowerSupplyWireIndoorUnitsColor"

        Public Shared ReadOnly NonEditCellBackColorValue As String = "NonEditCellBackColor"
        Public Shared ReadOnly PointTableChoiceBorderColorValue As String = "PointTableChoiceBorderColor"
        Public Shared ReadOnly PointsGoodForeColorValue As String = "PointsGoodForeColor"
        Public Shared ReadOnly PointsBadForeColorValue As String = "PointsBadForeColor"

        Private Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Internal, OutDoor and FreshAir are separate sections that share the CoolingDB/WB/RH and
    ''' HeatingDB/WB/RH value names. DesignConditionsParentKey names a child element of the XML root
    ''' that holds the serialized DesignConditions object.
    ''' </summary>
    Protected Class DesignConditionsNames
        Public Shared ReadOnly InternalKey As String = "Internal"
        Public Shared ReadOnly OutDoorKey As String = "OutDoor"
        Public Shared ReadOnly CoolingDBValue As String = "CoolingDB"
        Public Shared ReadOnly CoolingWBValue As String = "CoolingWB"
        Public Shared ReadOnly CoolingRHValue As String = "CoolingRH"
        Public Shared ReadOnly HeatingDBValue As String = "HeatingDB"
        Public Shared ReadOnly HeatingWBValue As String = "HeatingWB"
        Public Shared ReadOnly HeatingRHValue As String = "HeatingRH"
        Public Shared ReadOnly DesignConditionsParentKey As String = "DesignConditions"
        Public Shared ReadOnly FreshAirKey As String = "FreshAir"

        Private Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Attribute names stored on a FormBounds element inside an element named after each form, so
    ''' two forms with the same Name share one set of bounds.
    ''' </summary>
    Protected Class FormBoundNames
        Public Shared ReadOnly Key As String = "FormBounds"
        Public Shared ReadOnly XValue As String = "X"
        Public Shared ReadOnly YValue As String = "Y"
        Public Shared ReadOnly WidthValue As String = "Width"
        Public Shared ReadOnly HeightValue As String = "Height"
        Public Shared ReadOnly WindowStateValue As String = "WindowState"

        Private Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Section name for splitter positions; each SplitContainer's distance is stored as an
    ''' attribute named after the container itself.
    ''' </summary>
    Protected Class MainWindowSplitterNames
        Public Shared ReadOnly Key As String = "SplitterState"
        Public Shared ReadOnly ToolboxAndGraph As String = "ToolAndGraph"
        Public Shared ReadOnly GraphAndErrorList As String = "GraphAndErrorlist"
        Public Shared ReadOnly MainAndInfomation As String = "MainAndInformation"

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Each label key names an element under TextOffsetSettings, and the X and Y names are the
    ''' attributes holding that label's offset.
    ''' </summary>
    Protected Class TextOffsetNames
        Public Shared ReadOnly Key As String = "TextOffsetSettings"
        Public Shared ReadOnly OutdoorUnit_DrawingNumber As String = "OutdoorUnit_DrawingNumber"
        Public Shared ReadOnly OutdoorUnit_ModelName As String = "OutdoorUnit_ModelName"
        Public Shared ReadOnly OutdoorUnit_Comment As String = "OutdoorUnit_Comment"
        Public Shared ReadOnly IndoorUnit_DrawingNumber As String = "IndoorUnit_DrawingNumber"
        Public Shared ReadOnly IndoorUnit_ModelName As String = "IndoorUnit_ModelName"
        Public Shared ReadOnly IndoorUnit_RoomName As String = "IndoorUnit_RoomName"
        Public Shared ReadOnly IndoorUnit_Comment As String = "IndoorUnit_Comment"
        Public Shared ReadOnly XValue As String = "X"
        Public Shared ReadOnly YValue As String = "Y"

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Element names under SystemDiagramSectionSettings, one per diagram section flag, with Value
    ''' naming the attribute read back by GetSystemDiagramSectionSettings.
    ''' </summary>
    Protected Class SystemDiagramSectionNames
        Public Shared ReadOnly Key As String = "SystemDiagramSectionSettings"
        Public Shared ReadOnly TubingSize As String = "TubingSize"
        Public Shared ReadOnly TubingLengthCheck As String = "TubingLengthCheck"
        Public Shared ReadOnly BranchList As String = "BranchList"
        Public Shared ReadOnly UnitList As String = "UnitList"
        Public Shared ReadOnly WireList As String = "WireList"
        Public Shared ReadOnly ControllerList As String = "ControllerList"
        Public Shared ReadOnly Value As String = "Value"

        Public Sub New()
        End Sub
    End Class


    Protected Class PrintDialogSettingNames
        Public Shared ReadOnly Key As String = "PrintDialogSettings"
        Public Shared ReadOnly PrinterName As String = "PrinterName"
        Public Shared ReadOnly PaperSize As String = "PaperSize"
        Public Shared ReadOnly ColorMode As String = "ColorMode"
        Public Shared ReadOnly Quality As String = "Quality"

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Every tool option below lives in the single SelectionToolSetting section. SetTCATOptions
    ''' writes them and LoadTCATOptions reads them, so a new option needs a matching line in both
    ''' methods.
    ''' </summary>
    Protected Class TCToolSettingNames
        Public Shared ReadOnly Key As String = "SelectionToolSetting"
        Public Shared ReadOnly AutoSaving As String = "AutoSaving"
        Public Shared ReadOnly AutoSavingMinutes As String = "AutoSavingMinutes"
        Public Shared ReadOnly LimitOverride As String = "LimitOverride"
        Public Shared ReadOnly IuIndividual As String = "IuIndividual"
        Public Shared ReadOnly LoadShareMargin As String = "LoadShareMargin"
        Public Shared ReadOnly CalcESSR As String = "CalcESSR"
        Public Shared ReadOnly FirstRegion As String = "FirstRegion"          '現在固定
        Public Shared ReadOnly SecondRegion As String = "SecondRegion"
        Public Shared ReadOnly Frequency As String = "Frequency"
        Public Shared ReadOnly Product As String = "Product"
        Public Shared ReadOnly SystemType As String = "SystemType"
        Public Shared ReadOnly RemoteController As String = "RemoteController"

        Public Shared ReadOnly PreparedBy As String = "PreparedBy"
        Public Shared ReadOnly Reference As String = "Reference"
        Public Shared ReadOnly UserLogoPath As String = "UserLogoPath"

        Public Shared ReadOnly DefaultSavaPath As String = "DefaultSavaPath"
        Public Shared ReadOnly LimitDensity As String = "LimitDensity"
        Public Shared ReadOnly LimitDensityR32 As String = "LimitDensityR32"
        Public Shared ReadOnly Refrigerant As String = "Refrigerant"
        Public Shared ReadOnly AcPowerPhase As String = "ACPowerPhase"

        Public Shared ReadOnly AutoNamingIU As String = "AutoNamingIU"
        Public Shared ReadOnly DefaultIUName As String = "DefaultIUName"
        Public Shared ReadOnly AutoNumberIU As String = "AutoNumberIU"
        Public Shared ReadOnly DrawingMode As String = "DrawingMode"

        Public Shared ReadOnly QATItems As String = "QATItems"

        Public Shared ReadOnly AutoNamingPreparedBy As String = "AutoNamingPreparedBy"

        Public Shared ReadOnly PipingFactor As String = "PipingFactor"

        Public Shared ReadOnly ShowEquivalentLength As String = "ShowEquivalentLength"

        Public Shared ReadOnly ShowCorrectedCapacity As String = "ShowCorrectedCapacity"

        Public Shared ReadOnly ShowRatedCapacity As String = "ShowRatedCapacity"

        Public Shared ReadOnly ShowCapabillities As String = "ShowCapabillities"

        Public Shared ReadOnly ShowRquiredCapacity As String = "ShowRquiredCapacity"

        Public Shared ReadOnly ShowBranchName As String = "ShowBranchName"

        Public Shared ReadOnly ShowPipeLength As String = "ShowPipeLength"
        Public Shared ReadOnly ShowTopView As String = "ShowTopView"
        Public Shared ReadOnly ShowBetweenOudWire As String = "ShowBetweenOudWire"
        Public Shared ReadOnly ShowSensible As String = "ShowSensible"

        Public Shared ReadOnly ShowGrid As String = "ShowGrid"

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Section and value names for the CAD export folder, file format and target application
    ''' properties, all of which read the ConfigFile on each access.
    ''' </summary>
    Protected Class CadDataExportNames
        Public Shared ReadOnly Key As String = "CadDataExport"
        Public Shared ReadOnly CadExportFolderPathName As String = "CadExportFolderPath"
        Public Shared ReadOnly CadExportFileFormatName As String = "CadExportFileFormat"
        Public Shared ReadOnly CadExportTargetApplicationName As String = "CadExportTargetApplication"

        Private Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Value names under the CreatorInfomation section, read and written directly by the
    ''' CreatorCompany, CreatorPosition and CreatorName properties.
    ''' </summary>
    Protected Class CreatorInfomationNames
        Public Shared ReadOnly Key As String = "CreatorInfomation"
        Public Shared ReadOnly CreatorCompany As String = "CreatorCompany"
        Public Shared ReadOnly CreatorPosition As String = "CreatorPosition"
        Public Shared ReadOnly CreatorName As String = "CreatorName"

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' In-memory table of label offsets, one SdoPoint per TextOffsetKeys value. The constructor
    ''' gives every key its built-in default. GetTextOffsets then overwrites them from the file, and
    ''' the defaults also serve as fallbacks when an attribute is missing.
    ''' </summary>
    Protected Class TextOffsets
        Private _points As SortedList(Of TextOffsetKeys, Belnedex.DrawingObjects.SdoPoint) = Nothing
        Public Sub New()
            _points = New SortedList(Of TextOffsetKeys, Belnedex.DrawingObjects.SdoPoint)


            ' min and max are aliases of the first and last members, so the loop runs over the
            ' integer values 0 to 6 and adds seven entries.
            For keynum As Integer = TextOffsetKeys.min To TextOffsetKeys.max
                Dim point As New Belnedex.DrawingObjects.SdoPoint

                ' Sets the built-in default for each key. For example, IndoorUnit_ModelName starts
                ' at (-95, 40) and IndoorUnit_Comment starts at (20, -80).
                Select Case keynum
                    Case TextOffsetKeys.OutdoorUnit_DrawingNumber
                        point = New Belnedex.DrawingObjects.SdoPoint(40, -70)
                    Case TextOffsetKeys.OutdoorUnit_ModelName
                        point = New Belnedex.DrawingObjects.SdoPoint(-40, 40)
                    Case TextOffsetKeys.OutdoorUnit_Comment
                        point = New Belnedex.DrawingObjects.SdoPoint(30, -40)
                    Case TextOffsetKeys.IndoorUnit_DrawingNumber
                        point = New Belnedex.DrawingObjects.SdoPoint(40, -30)
                    Case TextOffsetKeys.IndoorUnit_RoomName
                        point = New Belnedex.DrawingObjects.SdoPoint(40, -10)
                    Case TextOffsetKeys.IndoorUnit_ModelName
                        point = New Belnedex.DrawingObjects.SdoPoint(-95, 40)
                    Case TextOffsetKeys.IndoorUnit_Comment
                        point = New Belnedex.DrawingObjects.SdoPoint(20, -80)
                End Select

                ' Add throws on a duplicate key. Each integer in the range is visited once, so
                ' every key is added exactly once.
                _points.Add(CType(keynum, TextOffsetKeys), point)
            Next

        End Sub

        ''' <summary>
        ''' Returns the live list, so code that assigns through Points changes the offsets that
        ''' SetTextOffsets will save.
        ''' </summary>
        Public ReadOnly Property Points() As SortedList(Of TextOffsetKeys, Belnedex.DrawingObjects.SdoPoint)
            Get
                Return _points
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Holds one Boolean per system diagram section, all True until GetSystemDiagramSectionSettings
    ''' loads the stored flags.
    ''' </summary>
    Protected Class SystemDiagramSections
        Private _flags As SortedList(Of SystemDiagramSectionKeys, Boolean) = Nothing
        Public Sub New()
            _flags = New SortedList(Of SystemDiagramSectionKeys, Boolean)

            ' Walks the enum's integer values from 冷媒配管_配管サイズ up to the value 6, adding each one
            ' as a key with True. The indexers used later need every key they touch to be present.
            For section As SystemDiagramSectionKeys = SystemDiagramSectionKeys.冷媒配管_配管サイズ To CType(6, SystemDiagramSectionKeys)
                _flags.Add(section, True)
            Next
        End Sub

        Public ReadOnly Property Flags() As SortedList(Of SystemDiagramSectionKeys, Boolean)
            Get
                Return _flags
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Key names the element under the XML root that GetOutputProfiles hands to
    ''' OutputProfiles.LoadXml and that SetOutputProfiles rebuilds on save.
    ''' </summary>
    Public Class OutputProfilesNames
        Public Shared ReadOnly Key As String = "OutputProfiles"

        Public Shared ReadOnly NameValue As String = "Name"

        Public Shared ReadOnly ReportsKey As String = "Reports"
        Public Shared ReadOnly ReportKey As String = "Report"
        Public Shared ReadOnly ReportNoValue As String = "No"
        Public Shared ReadOnly IsOutputValue As String = "IsOutput"

        Public Shared ReadOnly OptionKey As String = "Option"
        Public Shared ReadOnly IsStateValue As String = "IsState"

        Public Shared ReadOnly AddPdfPosValue As String = "AddPdfPosition"
        Public Shared ReadOnly AddPdfsKey As String = "AddPDFs"
        Public Shared ReadOnly PdfKey As String = "PDF"
        Public Shared ReadOnly PdfPathValue As String = "Path"
    End Class

    ''' <summary>
    ''' Section and item prefix for the numbered custom color list used by the CustomColors
    ''' property. Items start at Item1.
    ''' </summary>
    Private Class CustomColorNames
        Public Shared ReadOnly Key As String = "CustomColors"
        Public Shared ReadOnly Item As String = "Item"
        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Identifies each movable label on outdoor and indoor units. The TextOffsets constructor
    ''' iterates from min to max, so a new member added after IndoorUnit_Comment also needs max
    ''' moved to it.
    ''' </summary>
    Public Enum TextOffsetKeys
        OutdoorUnit_DrawingNumber
        OutdoorUnit_ModelName
        OutdoorUnit_Comment

        IndoorUnit_DrawingNumber
        IndoorUnit_RoomName
        IndoorUnit_ModelName
        IndoorUnit_Comment

        min = OutdoorUnit_DrawingNumber
        max = IndoorUnit_Comment
    End Enum

    Protected Structure POINT    ' ウィンドウの座標をやり取りするための構造体です
        Public x As Integer
        Public y As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Protected Structure RECT    ' ウィンドウの四辺をやり取りするための構体です
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    ''' <summary>
    ''' Mirrors the native window placement structure field by field. Sequential layout keeps the
    ''' field order intact for the user32 calls, and length must hold the structure size before the
    ''' call.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Protected Structure WINDOWPLACEMENT    ' ウィンドウのすべてのデータをやり取りするための構体です
        Public length As UInt32
        Public flags As UInt32
        Public showCmd As UInt32
        Public ptMinPosition As POINT
        Public ptMaxPosition As POINT
        Public rcNormalPosition As RECT
    End Structure

    ' 外部参照でユーザウィンドウのデータを取得する関数
    <DllImport("user32.dll")>
    Protected Shared Function GetWindowPlacement(ByVal hWnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As Boolean
    End Function

    ' 外部参照でユーザウィンドウへのデータを設定する関数
    <DllImport("user32.dll")>
    Protected Shared Function SetWindowPlacement(ByVal hWnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As Boolean
    End Function

    Protected Readonly _printDialogName As String = "printDialog"

    ''' <summary>
    ''' File name only; the constructor combines it with the user region data directory to form
    ''' _layoutFilePath.
    ''' </summary>
    Protected Readonly _layoutFileName As String = "WindowLayouts.xml"
    Protected _configFile As ConfigFile = Nothing
    Protected _environmentColors As EnvironmentColors = Nothing
    Protected _textOffsets As TextOffsets = Nothing
    Protected _systemDiagramSections As SystemDiagramSections = Nothing

    Protected _layoutFilePath As String = Nothing

    Protected _firstRegion As FirstRegionKeys = FirstRegionKeys.None
    Protected _secondRegion As SecondRegionKeys = SecondRegionKeys.None
    ''' <summary>
    ''' Plain in-memory value exposed by Language. Nothing in this class loads it from or saves it
    ''' to the ConfigFile.
    ''' </summary>
    Protected _language As LanguageKeys = LanguageKeys.English
    ''' <summary>
    ''' Overwritten on every read of CapacityUnit, so its initial None is never returned.
    ''' </summary>
    Protected _capacityUnit As CapacityUnits = CapacityUnits.None

    Protected _defaultProduct As ProductEnum = ProductEnum.None
    Protected _defaultSystem As SystemTypeKeys = SystemTypeKeys.None
    Protected _designConditions As DesignConditions = Nothing
    ''' <summary>
    ''' A value of -1 means no default remote controller. DefaultRemoteController only searches when
    ''' the key is zero or above.
    ''' </summary>
    Protected _defaultRemoconKey As Integer = -1
    Protected _defaultRemocon As FixedRemoteController = Nothing
    Protected _unitSetting As UnitSetting = Nothing
    Protected ReadOnly _unitSettingKey As String = "UnitSetting"

    Protected _userClientDatas As ClientDatas = Nothing
    Protected ReadOnly _userClientKey As String = "UserClient"

    Protected _outputProfiles As OutputProfiles = Nothing
    Protected _defaultSavePath As String = ""
    ''' <summary>
    ''' These stay 0 unless LoadTCATOptions finds matching default entries in
    ''' FixedDatas.DefaultValues. Only then is the stored limit density read.
    ''' </summary>
    Protected _limitDensityR410 As Decimal = 0
    Protected _limitDensityR32 As Decimal = 0
    Protected _refrigerant As RefrigerantTypeKeys = RefrigerantTypeKeys.None
    Protected _acPowerPhase As PhaseKeys = PhaseKeys.SinglePhase
    Protected _qatItems As String = ""

    ''' <summary>
    ''' Field default CoolKW is replaced at load by the stored value, which falls back to HP when
    ''' the file has no entry.
    ''' </summary>
    Protected _pipingFactor As PipingFactors = PipingFactors.CoolKW

    ''' <summary>
    ''' These initial values match the defaults used in LoadTCATOptions. A missing file entry
    ''' therefore leaves each display flag at the value shown here.
    ''' </summary>
    Protected _showEquivalentLength As Boolean = False
    Protected _showCorrectedCapacity As Boolean = False
    Protected _showRatedCapacity As Boolean = True
    Protected _showCapabillities As Boolean = False
    Protected _showRquiredCapacity As Boolean = False
    Protected _showBranchName As Boolean = True
    Protected _showPipeLength As Boolean = True
    Protected _showTopView As Boolean = False
    Protected _showBetweenOudWire As Boolean = True
    Protected _showSensible As Boolean = True
    Protected _showGrid As Boolean = True


    ''' <summary>
    ''' Resolves the known folder whose GUID is FOLDERID_Downloads. The shell allocates the path
    ''' buffer, the text is copied into a managed string, and the native buffer is then released.
    ''' </summary>
    Public Shared Function GetDownloadFolderPath() As String
        Dim pPath As IntPtr = Nothing
        Dim g As Guid = New Guid(FOLDERID_Downloads)

        ' The Integer result of the shell call is not examined. The method goes straight on to
        ' read pPath.
        SHGetKnownFolderPath(g, 0, IntPtr.Zero, pPath)
        Dim str As String = Marshal.PtrToStringUni(pPath)
        ' The buffer from SHGetKnownFolderPath is allocated with the COM task allocator. It must
        ' be freed with FreeCoTaskMem after the string has been copied out.
        Marshal.FreeCoTaskMem(pPath)
        Return str

    End Function

    ''' <summary>
    ''' rfid is passed ByRef because the native function takes a pointer to the GUID. np receives
    ''' the pointer to the allocated path string.
    ''' </summary>
    <DllImport("Shell32.dll")>
    Protected Shared Function SHGetKnownFolderPath(
ByRef rfid As Guid,
ByVal dwFlags As UInt32,
ByVal hToken As IntPtr,
ByRef np As IntPtr) As Integer
    End Function


    ''' <summary>
    ''' Builds the settings by opening the ConfigFile and then loading each group in turn. Each
    ''' helper object is created with its defaults before its Get method runs, so a group missing
    ''' from the file keeps those defaults.
    ''' </summary>
    Public Sub New(ByVal appDeclare As ST.Common.AppDeclare)
        ' Saves the caller's culture so the Finally block can restore it even if loading throws
        ' partway through.
        Dim culture = CultureInfo.CurrentCulture
        ' Loading runs under ja-JP, and Dispose saves under ja-JP too. Decimal text written by
        ' ToString therefore parses back with Decimal.Parse whatever culture the machine uses.
        CultureInfo.CurrentCulture = New CultureInfo("ja-JP")
        Try


            ' The ConfigFile and the layout file both live in the user region data directory. Only
            ' the layout path is stored, and no file is opened for it here.
            Dim fileDir As String = appDeclare.UserRegionDataDirectory.ToString
            Dim configFilePath As String = System.IO.Path.Combine(fileDir, appDeclare.ApplicationConfigFileName)
            _configFile = New Model.ConfigFile(configFilePath)

            _layoutFilePath = System.IO.Path.Combine(fileDir, _layoutFileName)

            _environmentColors = New Model.EnvironmentColors
            ' Reads the stored colors into the shared SpgDrawingConfig, so constructing an
            ' AppConfig changes drawing colors for the whole process.
            GetEnvironmentColors()

            _textOffsets = New TextOffsets
            GetTextOffsets()

            _systemDiagramSections = New SystemDiagramSections
            GetSystemDiagramSectionSettings()

            _designConditions = New DesignConditions
            ' Runs before LoadTCATOptions, so CalcTemperature, which is handed this instance, sees
            ' the tool options still at their field initial values.
            GetDesiginConditions()

            LoadTCATOptions()

            ' FirstRegiron always returns Europe, so the UnitSetting is always built for that
            ' region before its stored XML is applied.
            _unitSetting = New UnitSetting(FirstRegiron)
            GetUnitSetting()

            _userClientDatas = New ClientDatas
            GetClientData()

            _outputProfiles = New OutputProfiles
            GetOutputProfiles()

            ' Builds the picture folder path from LocalApplicationData, the company and series
            ' names, and the user data and picture directory names. The folder is only named here,
            ' not created or checked.
            PicturePath = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            PicturePath = IO.Path.Combine(PicturePath, ST.Common.AppDeclare.Constants.CompanyName,
                                             ST.Common.AppDeclare.Constants.ApplicationSeriesName)
            PicturePath = IO.Path.Combine(PicturePath, ST.Common.AppDeclare.Constants.UserDataDirectory,
                                             ST.Common.AppDeclare.Constants.PictureDirectory)



        Finally
            ' Restores the culture saved at the start, whether loading succeeded or threw.
            CultureInfo.CurrentCulture = culture
        End Try

    End Sub

    ''' <summary>
    ''' Writes every in-memory group back into the ConfigFile, saves it, and clears the reference. A
    ''' second call finds _configFile as Nothing and does nothing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If _configFile IsNot Nothing Then
            Dim culture = CultureInfo.CurrentCulture
            CultureInfo.CurrentCulture = New CultureInfo("ja-JP")
            Try

                ' Each Set method only updates the ConfigFile contents. Save must come after all
                ' of them so every group ends up in the written file.
                SetSystemDiagramSectionSettings()

                SetTextOffsets()
                SetEnvironmentColors()
                SetDesiginConditions()
                SetTCATOptions()
                SetUnitSetting()
                SetOutputProfiles()
                SetClientData()
                _configFile.Save()
                ' Clearing the reference is what makes repeated Dispose calls a no-op, but it also
                ' breaks every later member that reads _configFile.
                _configFile = Nothing
            Finally
                CultureInfo.CurrentCulture = culture
            End Try

        End If
    End Sub

    Public ReadOnly Property File() As ConfigFile
        Get
            Return _configFile
        End Get
    End Property

    Public ReadOnly Property EnvironmentColors() As EnvironmentColors
        Get
            Return _environmentColors
        End Get
    End Property


    ''' <summary>
    ''' Default indexer over the label offsets. Every TextOffsetKeys value is present from
    ''' construction, so any defined key can be read. The setter stores a new SdoPoint built from
    ''' the given X and Y rather than the passed instance.
    ''' </summary>
    Default Public Property TextOffset(ByVal key As TextOffsetKeys) As Belnedex.DrawingObjects.SdoPoint
        Get
            Return _textOffsets.Points(key)
        End Get

        Set(ByVal value As Belnedex.DrawingObjects.SdoPoint)
            _textOffsets.Points(key) = New Belnedex.DrawingObjects.SdoPoint(value.X, value.Y)
        End Set
    End Property

    ''' <summary>
    ''' Read straight from the ConfigFile on each access. When no entry exists, it falls back to the
    ''' user's Personal (documents) folder.
    ''' </summary>
    Public Property CurrentFolderPath() As String
        Get
            Return _configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.CurrentFolderPathValue, System.Environment.GetFolderPath(Environment.SpecialFolder.Personal))
        End Get
        Set(ByVal value As String)
            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.CurrentFolderPathValue, value)
        End Set
    End Property

    Public Property DXFExportFolderPath() As String
        Get
            Return _configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.DXFExportFolderPathValue, System.Environment.GetFolderPath(Environment.SpecialFolder.Personal))
        End Get
        Set(ByVal value As String)
            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.DXFExportFolderPathValue, value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as the enum's integer text in the GeneralOption section. When the entry is missing,
    ''' the default text is CInt(FrequencyKeys.Hz50).ToString, which converts back to Hz50.
    ''' LoadTCATOptions also assigns this property at startup, overwriting the entry with the
    ''' tool-section value.
    ''' </summary>
    Public Property DefaultFrequency() As FrequencyKeys
        Get
            Return CInt(_configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.DefaultFrequencyValue, CInt(FrequencyKeys.Hz50).ToString))
        End Get
        Set(ByVal value As FrequencyKeys)
            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.DefaultFrequencyValue, CInt(value).ToString)
        End Set
    End Property

    Public Property CompanyName() As String
        Get
            Return _configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.CompanyNameValue, "")
        End Get
        Set(ByVal value As String)
            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.CompanyNameValue, value)
        End Set
    End Property

    ''' <summary>
    ''' Boolean read directly from the ConfigFile, defaulting to True when the entry is absent.
    ''' </summary>
    Public Property ControlConfigSave() As Boolean
        Get
            Return _configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.ControlConfigSaveValue, True)
        End Get
        Set(ByVal value As Boolean)
            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.ControlConfigSaveValue, value)
        End Set
    End Property

    Public ReadOnly Property LayoutFilePath() As String
        Get
            Return _layoutFilePath
        End Get
    End Property

    ''' <summary>
    ''' Indexes the section flags. Only keys added by the SystemDiagramSections constructor can be
    ''' read, and setting a key the list lacks adds it.
    ''' </summary>
    Public Property PrintSystemDiagramSection(ByVal key As SystemDiagramSectionKeys) As Boolean
        Get
            Return _systemDiagramSections.Flags(key)
        End Get

        Set(ByVal value As Boolean)
            _systemDiagramSections.Flags(key) = value
        End Set
    End Property


    Public Property CadExportFolderPath() As String
        Get
            Return _configFile.GetValue(CadDataExportNames.Key, CadDataExportNames.CadExportFolderPathName, System.Environment.GetFolderPath(Environment.SpecialFolder.Personal))
        End Get
        Set(ByVal value As String)
            _configFile.SetValue(CadDataExportNames.Key, CadDataExportNames.CadExportFolderPathName, value)
        End Set
    End Property

    ''' <summary>
    ''' Format is kept as the enum's integer in the CadDataExport section and cast back on read,
    ''' with Dxf as the fallback.
    ''' </summary>
    Public Property CadDataExportFileFormat() As CadPageData.FileFormats
        Get
            Return CType(_configFile.GetValue(CadDataExportNames.Key, CadDataExportNames.CadExportFileFormatName, CInt(CadPageData.FileFormats.Dxf)), CadPageData.FileFormats)
        End Get
        Set(ByVal value As CadPageData.FileFormats)
            _configFile.SetValue(CadDataExportNames.Key, CadDataExportNames.CadExportFileFormatName, CInt(value))
        End Set
    End Property

    ''' <summary>
    ''' Stored and typed with the same FileFormats enum and Dxf fallback as CadDataExportFileFormat,
    ''' but under its own value name.
    ''' </summary>
    Public Property CadDataExportTargetApplication() As CadPageData.FileFormats
        Get
            Return CType(_configFile.GetValue(CadDataExportNames.Key, CadDataExportNames.CadExportTargetApplicationName, CInt(CadPageData.FileFormats.Dxf)), CadPageData.FileFormats)
        End Get
        Set(ByVal value As CadPageData.FileFormats)
            _configFile.SetValue(CadDataExportNames.Key, CadDataExportNames.CadExportTargetApplicationName, CInt(value))
        End Set
    End Property

    ''' <summary>
    ''' Reads Item1, Item2 and so on until the first empty or missing value, so the array length is
    ''' the count of consecutive entries. For example, Item1 = "255" and Item2 = "0" with no Item3
    ''' gives {255, 0}, and a missing Item2 would stop at {255} even if Item3 exists.
    ''' </summary>
    Public Property CustomColors() As Integer()
        Get
            Dim index As Integer = 1
            Dim colors As New List(Of Integer)
            While True
                Dim colorValue As String = _configFile.GetValue(CustomColorNames.Key, CustomColorNames.Item + index.ToString, "")
                If colorValue.Length = 0 Then
                    Exit While
                End If
                colors.Add(ConvertValue.ToInt(colorValue))
                index += 1
            End While

            Return colors.ToArray
        End Get

        Set(ByVal value As Integer())
            ' Deletes the whole section first so no leftover higher-numbered items remain after a
            ' shorter list is saved. Items are then renumbered from 1. An empty array leaves the
            ' section with no items, which the getter reads as an empty array.
            _configFile.DeleteKey(CustomColorNames.Key)
            Dim index As Integer = 1
            For Each color As Integer In value
                _configFile.SetValue(CustomColorNames.Key, CustomColorNames.Item + index.ToString, color.ToString)
                index += 1
            Next
        End Set
    End Property

    Public Property CreatorCompany() As String
        Get
            Return _configFile.GetValue(CreatorInfomationNames.Key, CreatorInfomationNames.CreatorCompany, "")
        End Get
        Set(ByVal value As String)
            _configFile.SetValue(CreatorInfomationNames.Key, CreatorInfomationNames.CreatorCompany, value)
        End Set
    End Property

    Public Property CreatorPosition() As String
        Get
            Return _configFile.GetValue(CreatorInfomationNames.Key, CreatorInfomationNames.CreatorPosition, "")
        End Get
        Set(ByVal value As String)
            _configFile.SetValue(CreatorInfomationNames.Key, CreatorInfomationNames.CreatorPosition, value)
        End Set
    End Property

    Public Property CreatorName() As String
        Get
            Return _configFile.GetValue(CreatorInfomationNames.Key, CreatorInfomationNames.CreatorName, "")
        End Get
        Set(ByVal value As String)
            _configFile.SetValue(CreatorInfomationNames.Key, CreatorInfomationNames.CreatorName, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns Europe regardless of the _firstRegion field or any stored value. The UnitSetting
    ''' construction in the constructor depends on this.
    ''' </summary>
    Public ReadOnly Property FirstRegiron() As FirstRegionKeys
        Get
            Return FirstRegionKeys.Europe
        End Get
    End Property

    Public Property SecondRegion() As SecondRegionKeys
        Get
            Return _secondRegion
        End Get
        Set(ByVal value As SecondRegionKeys)
            _secondRegion = value
        End Set
    End Property

    Public Property Language() As LanguageKeys
        Get
            Return _language
        End Get
        Set(ByVal value As LanguageKeys)
            _language = value
        End Set
    End Property

    ''' <summary>
    ''' Derived from SecondRegion on every read: Turkey gives BTU and every other region gives kW.
    ''' The result is also written into _capacityUnit.
    ''' </summary>
    Public ReadOnly Property CapacityUnit() As CapacityUnits
        Get
            If SecondRegion = SecondRegionKeys.Turkey Then
                _capacityUnit = CapacityUnits.BTU
            Else
                _capacityUnit = CapacityUnits.kW
            End If

            Return _capacityUnit
        End Get
    End Property

    ''' <summary>
    ''' A stored value of 0 is replaced by VRF on the first read and cached. Later reads and
    ''' SetTCATOptions then see VRF rather than 0.
    ''' </summary>
    Public Property DefaultProDuct() As ProductEnum
        Get
            If _defaultProduct = 0 Then
                _defaultProduct = ProductEnum.VRF
            End If
            Return _defaultProduct
        End Get
        Set(ByVal value As ProductEnum)
            _defaultProduct = value
        End Set
    End Property

    ''' <summary>
    ''' When no system type is set and the product is VRF, picks the first entry of the usable
    ''' system list for the current region, product and frequency. The choice is cached only when it
    ''' matches a defined SystemTypeKeys member other than 0; otherwise the getter keeps returning 0
    ''' and retries on the next read.
    ''' </summary>
    Public Property DefaultSystem() As SystemTypeKeys
        Get
            If (_defaultSystem = 0) AndAlso (DefaultProDuct = ProductEnum.VRF) Then
                Dim sysDivList = FixedDatas.GetUsableSysDivList(SecondRegion, DefaultProDuct, DefaultFrequency)
                If sysDivList IsNot Nothing Then
                    Dim systemType As SystemTypeKeys = SystemTypeKeys.None
                    ' Only the first entry's Key is used; the loop below checks that this code is
                    ' a defined SystemTypeKeys value.
                    Dim code = sysDivList.FirstOrDefault.Key

                    For Each item As SystemTypeKeys In [Enum].GetValues(GetType(SystemTypeKeys))
                        If item = code Then
                            systemType = item
                            Exit For
                        End If
                    Next

                    If systemType <> 0 Then
                        _defaultSystem = systemType
                    End If
                End If
            End If

            Return _defaultSystem
        End Get


        Set(ByVal value As SystemTypeKeys)
            _defaultSystem = value
        End Set
    End Property

    Public Property DefaultRemoconKey() As Integer
        Get
            Return _defaultRemoconKey
        End Get
        Set(ByVal value As Integer)
            _defaultRemoconKey = value
        End Set
    End Property

    ''' <summary>
    ''' Looks up FixedDatas.RemoteControllers for the entry whose Key equals DefaultRemoconKey on
    ''' every read. It returns Nothing when the key is negative, the list is missing, or no entry
    ''' matches, and the cache field is reset first so a stale match is not returned.
    ''' </summary>
    Public ReadOnly Property DefaultRemoteController() As FixedRemoteController
        Get
            _defaultRemocon = Nothing
            If _defaultRemoconKey >= 0 Then

                If FixedDatas.RemoteControllers IsNot Nothing Then
                    For Each rc In FixedDatas.RemoteControllers
                        If rc.Key = _defaultRemoconKey Then
                            _defaultRemocon = rc
                            Exit For
                        End If
                    Next
                End If
            End If
            Return _defaultRemocon
        End Get
    End Property

    Private _AutoSave As Boolean = False
    Public Property AutoSave() As Boolean
        Get
            Return _AutoSave
        End Get
        Set(value As Boolean)
            _AutoSave = value
        End Set
    End Property


    Private _AutoSaveMinutes As Integer = 10
    ''' <summary>
    ''' Initial 10 minutes. LoadTCATOptions replaces any stored value below 2 with 10.
    ''' </summary>
    Public Property AutoSaveMinutes() As Integer
        Get
            Return _AutoSaveMinutes
        End Get
        Set(value As Integer)
            _AutoSaveMinutes = value
        End Set
    End Property


    Protected _limitOverride As Boolean = False
    Public Property LimitOverride() As Boolean
        Get
            Return _limitOverride
        End Get
        Set(value As Boolean)
            _limitOverride = value
        End Set
    End Property

    Private _RoomLoadMargin As Integer = 0
    Public Property RoomLoadMargin() As Integer
        Get
            Return _RoomLoadMargin
        End Get
        Set(value As Integer)
            _RoomLoadMargin = value
        End Set
    End Property

    Private _PasteIUIndividual As Boolean = False
    Public Property PasteIUIndividual() As Boolean
        Get
            Return _PasteIUIndividual
        End Get
        Set(value As Boolean)
            _PasteIUIndividual = value
        End Set
    End Property

    Private _UseESSR As Boolean = False
    Public Property UseESSR() As Boolean
        Get
            Return _UseESSR
        End Get
        Set(value As Boolean)
            _UseESSR = value
        End Set
    End Property

    Private _PreparedByText As String = ""
    Public Property PreparedByText() As String
        Get
            Return _PreparedByText
        End Get
        Set(value As String)
            _PreparedByText = value
        End Set
    End Property


    Private _ReferenceText As String = ""
    Public Property ReferenceText() As String
        Get
            Return _ReferenceText
        End Get
        Set(value As String)
            _ReferenceText = value
        End Set
    End Property


    Private _UserLogoPath As String = ""
    Public Property UserLogoPath() As String
        Get
            Return _UserLogoPath
        End Get
        Set(value As String)
            _UserLogoPath = value
        End Set
    End Property

    Private _UseImperialUnit As Boolean = False
    Public Property UseImperialUnit() As Boolean
        Get
            Return _UseImperialUnit
        End Get
        Set(value As Boolean)
            _UseImperialUnit = value
        End Set
    End Property

    ''' <summary>
    ''' Internal, Outdoor and FreshAir hold the design temperatures filled in by
    ''' GetDesiginConditions and written back by SetDesiginConditions. Assigning a new object here
    ''' replaces what will be saved.
    ''' </summary>
    Private _Internal As New TemperatureBase
    Public Property Internal() As TemperatureBase
        Get
            Return _Internal
        End Get
        Set(value As TemperatureBase)
            _Internal = value
        End Set
    End Property

    Private _Outdoor As New TemperatureOuter
    Public Property Outdoor() As TemperatureOuter
        Get
            Return _Outdoor
        End Get
        Set(value As TemperatureOuter)
            _Outdoor = value
        End Set
    End Property

    Private _FreshAir As New TemperatureBase
    Public Property FreshAir() As TemperatureBase
        Get
            Return _FreshAir
        End Get
        Set(value As TemperatureBase)
            _FreshAir = value
        End Set
    End Property

    Public Property DesignConditions() As DesignConditions
        Get
            Return _designConditions
        End Get
        Set(ByVal value As DesignConditions)
            _designConditions = value
        End Set
    End Property

    Public ReadOnly Property UnitSetting() As UnitSetting
        Get
            Return _unitSetting
        End Get
    End Property


    Private _PicturePath As String = ""
    Public Property PicturePath() As String
        Get
            Return _PicturePath
        End Get
        Set(value As String)
            _PicturePath = value
        End Set
    End Property
    Public Property OutputProfiles() As OutputProfiles
        Get
            Return _outputProfiles
        End Get
        Set(ByVal value As OutputProfiles)
            _outputProfiles = value
        End Set
    End Property

    ''' <summary>
    ''' An empty path is replaced by the Personal folder on first read and cached. SetTCATOptions,
    ''' however, saves the raw field, so an unread empty value is saved as empty.
    ''' </summary>
    Public Property DefaultSavePath() As String
        Get
            If _defaultSavePath = "" Then
                _defaultSavePath = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            End If
            Return _defaultSavePath
        End Get
        Set(ByVal value As String)
            _defaultSavePath = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the R410 limit density field under the generic name LimitDensity, and it is saved
    ''' under the LimitDensity value name.
    ''' </summary>
    Public Property LimitDensity() As Decimal
        Get
            Return _limitDensityR410
        End Get
        Set(ByVal value As Decimal)
            _limitDensityR410 = value
        End Set
    End Property


    Public Property LimitDensityR32() As Decimal
        Get
            Return _limitDensityR32
        End Get
        Set(value As Decimal)
            _limitDensityR32 = value
        End Set
    End Property

    ''' <summary>
    ''' When no refrigerant is set, LC and SingleSplit products default to R32 and that choice is
    ''' cached. Every other product leaves it None. A value assigned through the setter is returned
    ''' unchanged.
    ''' </summary>
    Public Property Refrigerant() As RefrigerantTypeKeys
        Get
            If _refrigerant = RefrigerantTypeKeys.None Then
                Select Case DefaultProDuct
                    Case ProductEnum.LC, ProductEnum.SingleSplit
                        If _refrigerant = RefrigerantTypeKeys.None Then
                            _refrigerant = RefrigerantTypeKeys.R32
                        End If
                    Case Else
                        _refrigerant = RefrigerantTypeKeys.None
                End Select

            End If
            Return _refrigerant
        End Get
        Set(ByVal value As RefrigerantTypeKeys)
            _refrigerant = value
        End Set
    End Property

    ''' <summary>
    ''' For products other than LC and SingleSplit, the stored phase is forced to SinglePhase on
    ''' every read. Only those two products keep a phase set through the setter.
    ''' </summary>
    Public Property AcPowerPhase() As PhaseKeys
        Get
            Select Case DefaultProDuct
                Case ProductEnum.LC, ProductEnum.SingleSplit
                Case Else
                    _acPowerPhase = PhaseKeys.SinglePhase
            End Select
            Return _acPowerPhase
        End Get
        Set(ByVal value As PhaseKeys)
            _acPowerPhase = value
        End Set
    End Property

    Private _AutoNamingIU As Boolean = False
    Public Property AutoNamingIU() As Boolean
        Get
            Return _AutoNamingIU
        End Get
        Set(value As Boolean)
            _AutoNamingIU = value
        End Set
    End Property

    Private _DefaultIUName As String = ""
    Public Property DefaultIUName() As String
        Get
            Return _DefaultIUName
        End Get
        Set(value As String)
            _DefaultIUName = value
        End Set
    End Property

    Private _AutoNumberIU As Boolean = False
    Public Property AutoNumberIU() As Boolean
        Get
            Return _AutoNumberIU
        End Get
        Set(value As Boolean)
            _AutoNumberIU = value
        End Set
    End Property

    ''' <summary>
    ''' Field starts as Single, but LoadTCATOptions uses Multi when the file has no entry, so a
    ''' fresh config ends up Multi.
    ''' </summary>
    Private _DrawingMode As FloorStructureKey = FloorStructureKey.Single
    Public Property DrawingMode() As FloorStructureKey
        Get
            Return _DrawingMode
        End Get
        Set(value As FloorStructureKey)
            _DrawingMode = value
        End Set
    End Property


    ''' <summary>
    ''' Opaque text loaded and saved as is in the tool section, with an empty string when absent.
    ''' </summary>
    Public Property QatItems() As String
        Get
            Return _qatItems
        End Get
        Set(value As String)
            _qatItems = value
        End Set
    End Property

    Private _AutoNamingPreparedBy As Boolean = True
    Public Property AutoNamingPreparedBy() As Boolean
        Get
            Return _AutoNamingPreparedBy
        End Get
        Set(value As Boolean)
            _AutoNamingPreparedBy = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the stored factor only when KWSelectSupport() is true and HP otherwise. The setter
    ''' always stores the value even when the getter would not return it.
    ''' </summary>
    Public Property PipingFactor() As PipingFactors
        Get
            If KWSelectSupport() Then
                Return _pipingFactor
            Else
                Return PipingFactors.HP
            End If
        End Get
        Set(ByVal value As PipingFactors)
            _pipingFactor = value
        End Set
    End Property

    Public Property ShowEquivalentLength() As Boolean
        Get
            Return _showEquivalentLength
        End Get
        Set(ByVal value As Boolean)
            _showEquivalentLength = value
        End Set
    End Property


    Public Property ShowCorrectedCapacity() As Boolean
        Get
            Return _showCorrectedCapacity
        End Get
        Set(ByVal value As Boolean)
            _showCorrectedCapacity = value
        End Set
    End Property

    Public Property ShowRatedCapacity() As Boolean
        Get
            Return _showRatedCapacity
        End Get
        Set(ByVal value As Boolean)
            _showRatedCapacity = value
        End Set
    End Property

    Public Property ShowCapabillities() As Boolean
        Get
            Return _showCapabillities
        End Get
        Set(ByVal value As Boolean)
            _showCapabillities = value
        End Set
    End Property

    Public Property ShowRquiredCapacity() As Boolean
        Get
            Return _showRquiredCapacity
        End Get
        Set(ByVal value As Boolean)
            _showRquiredCapacity = value
        End Set
    End Property

    Public Property ShowBranchName() As Boolean
        Get
            Return _showBranchName
        End Get
        Set(ByVal value As Boolean)
            _showBranchName = value
        End Set
    End Property

    Public Property ShowPipeLength() As Boolean
        Get
            Return _showPipeLength
        End Get
        Set(ByVal value As Boolean)
            _showPipeLength = value
        End Set
    End Property


    Public Property ShowTopView() As Boolean
        Get
            Return _showTopView
        End Get
        Set(ByVal value As Boolean)
            _showTopView = value
        End Set
    End Property

    Public Property ShowBetweenOudWire() As Boolean
        Get
            Return _showBetweenOudWire
        End Get
        Set(ByVal value As Boolean)
            _showBetweenOudWire = value
        End Set
    End Property

    Public Property ShowSensible() As Boolean
        Get
            Return _showSensible
        End Get
        Set(ByVal value As Boolean)
            _showSensible = value
        End Set
    End Property


    Public Property ShowGrid() As Boolean
        Get
            Return _showGrid
        End Get
        Set(ByVal value As Boolean)
            _showGrid = value
        End Set
    End Property

    ''' <summary>
    ''' Removes the whole history section, so every GetFileAccessHistry call afterwards returns an
    ''' empty string until entries are set again.
    ''' </summary>
    Public Sub ClearFileAccessHistrys()
        _configFile.DeleteKey(FileAccessHistryNames.Key)
    End Sub

    ''' <summary>
    ''' Looks up the entry named BaseValue plus the number, for example number 3 reads Item3. It
    ''' returns an empty string when that entry does not exist.
    ''' </summary>
    Public Function GetFileAccessHistry(ByVal number As Integer) As String
        Return _configFile.GetValue(FileAccessHistryNames.Key, FileAccessHistryNames.BaseValue & number.ToString(), "")
    End Function

    ''' <summary>
    ''' Writes or overwrites the numbered entry. Numbering and the order of entries are left to the
    ''' caller.
    ''' </summary>
    Public Sub SetFileAccessHistry(ByVal number As Integer, ByVal filePath As String)
        _configFile.SetValue(FileAccessHistryNames.Key, FileAccessHistryNames.BaseValue & number.ToString(), filePath)
    End Sub

    ''' <summary>
    ''' For each section, reads the Value attribute of its element. The flag's current value (True
    ''' from the constructor) is the fallback text, and ConvertValue.ToBool turns the text into the
    ''' flag.
    ''' </summary>
    Protected Sub GetSystemDiagramSectionSettings()
        _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_配管サイズ) = ConvertValue.ToBool(_configFile.GetAttr(SystemDiagramSectionNames.Key,
                                                                                                    SystemDiagramSectionNames.TubingSize,
                                                                                                    SystemDiagramSectionNames.Value,
                                                                                                    _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_配管サイズ).ToString))

        _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_配管長チェック) = ConvertValue.ToBool(_configFile.GetAttr(SystemDiagramSectionNames.Key,
                                                                                                    SystemDiagramSectionNames.TubingLengthCheck,
                                                                                                    SystemDiagramSectionNames.Value,
                                                                                                    _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_配管長チェック).ToString))

        _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_継ぎ手一覧) = ConvertValue.ToBool(_configFile.GetAttr(SystemDiagramSectionNames.Key,
                                                                                                    SystemDiagramSectionNames.BranchList,
                                                                                                    SystemDiagramSectionNames.Value,
                                                                                                    _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_継ぎ手一覧).ToString))
        _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_機器一覧) = ConvertValue.ToBool(_configFile.GetAttr(SystemDiagramSectionNames.Key,
                                                                                                    SystemDiagramSectionNames.UnitList,
                                                                                                    SystemDiagramSectionNames.Value,
                                                                                                    _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_機器一覧).ToString))
        _systemDiagramSections.Flags(SystemDiagramSectionKeys.操作配線_線種) = ConvertValue.ToBool(_configFile.GetAttr(SystemDiagramSectionNames.Key,
                                                                                                    SystemDiagramSectionNames.WireList,
                                                                                                    SystemDiagramSectionNames.Value,
                                                                                                    _systemDiagramSections.Flags(SystemDiagramSectionKeys.操作配線_線種).ToString))

        _systemDiagramSections.Flags(SystemDiagramSectionKeys.操作配線_コントローラ一覧) = ConvertValue.ToBool(_configFile.GetAttr(SystemDiagramSectionNames.Key,
                                                                                                    SystemDiagramSectionNames.ControllerList,
                                                                                                    SystemDiagramSectionNames.Value,
                                                                                                    _systemDiagramSections.Flags(SystemDiagramSectionKeys.操作配線_コントローラ一覧).ToString))

    End Sub

    ''' <summary>
    ''' Writes each flag as "True" or "False" text under the section name, one value per diagram
    ''' section.
    ''' </summary>
    Protected Sub SetSystemDiagramSectionSettings()
        _configFile.SetValue(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.TubingSize, _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_配管サイズ).ToString)
        _configFile.SetValue(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.TubingLengthCheck, _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_配管長チェック).ToString)
        _configFile.SetValue(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.BranchList, _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_継ぎ手一覧).ToString)
        _configFile.SetValue(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.UnitList, _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_機器一覧).ToString)
        _configFile.SetValue(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.WireList, _systemDiagramSections.Flags(SystemDiagramSectionKeys.操作配線_線種).ToString)
        _configFile.SetValue(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.ControllerList, _systemDiagramSections.Flags(SystemDiagramSectionKeys.操作配線_コントローラ一覧).ToString)
    End Sub

    ''' <summary>
    ''' Reads X and Y for each label from the attributes of its element, using the current in-memory
    ''' offset as the fallback. It then stores a new SdoPoint per key.
    ''' </summary>
    Protected Sub GetTextOffsets()
        Dim xValue As Integer = 0
        Dim yValue As Integer = 0

        ' OutdoorUnit
        xValue = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key,
                                       TextOffsetNames.OutdoorUnit_ModelName,
                                       TextOffsetNames.XValue,
                                       _textOffsets.Points(TextOffsetKeys.OutdoorUnit_ModelName).X.ToString))
        yValue = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key,
                                           TextOffsetNames.OutdoorUnit_ModelName,
                                           TextOffsetNames.YValue,
                                           _textOffsets.Points(TextOffsetKeys.OutdoorUnit_ModelName).Y.ToString))
        ' The outdoor model name label's Y offset is capped at 40, its default. A stored Y of 55
        ' loads as 40, while -10 loads unchanged.
        If yValue > 40 Then
            yValue = 40
        End If
        _textOffsets.Points(TextOffsetKeys.OutdoorUnit_ModelName) = New Belnedex.DrawingObjects.SdoPoint(xValue, yValue)



        xValue = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key,
                                       TextOffsetNames.OutdoorUnit_DrawingNumber,
                                       TextOffsetNames.XValue,
                                       _textOffsets.Points(TextOffsetKeys.OutdoorUnit_DrawingNumber).X.ToString))
        yValue = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key,
                                           TextOffsetNames.OutdoorUnit_DrawingNumber,
                                           TextOffsetNames.YValue,
                                           _textOffsets.Points(TextOffsetKeys.OutdoorUnit_DrawingNumber).Y.ToString))
        _textOffsets.Points(TextOffsetKeys.OutdoorUnit_DrawingNumber) = New Belnedex.DrawingObjects.SdoPoint(xValue, yValue)

        xValue = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key,
                                       TextOffsetNames.OutdoorUnit_Comment,
                                       TextOffsetNames.XValue,
                                       _textOffsets.Points(TextOffsetKeys.OutdoorUnit_Comment).X.ToString))
        yValue = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key,
                                           TextOffsetNames.OutdoorUnit_Comment,
                                           TextOffsetNames.YValue,
                                           _textOffsets.Points(TextOffsetKeys.OutdoorUnit_Comment).Y.ToString))
        _textOffsets.Points(TextOffsetKeys.OutdoorUnit_Comment) = New Belnedex.DrawingObjects.SdoPoint(xValue, yValue)

        ' IndoorUnit
        xValue = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key,
                                       TextOffsetNames.IndoorUnit_ModelName,
                                       TextOffsetNames.XValue,
                                       _textOffsets.Points(TextOffsetKeys.IndoorUnit_ModelName).X.ToString))
        yValue = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key,
                                           TextOffsetNames.IndoorUnit_ModelName,
                                           TextOffsetNames.YValue,
                                           _textOffsets.Points(TextOffsetKeys.IndoorUnit_ModelName).Y.ToString))
        _textOffsets.Points(TextOffsetKeys.IndoorUnit_ModelName) = New Belnedex.DrawingObjects.SdoPoint(xValue, yValue)

        xValue = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key,
                                       TextOffsetNames.IndoorUnit_DrawingNumber,
                                       TextOffsetNames.XValue,
                                       _textOffsets.Points(TextOffsetKeys.IndoorUnit_DrawingNumber).X.ToString))
        yValue = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key,
                                           TextOffsetNames.IndoorUnit_DrawingNumber,
                                           TextOffsetNames.YValue,
                                           _textOffsets.Points(TextOffsetKeys.IndoorUnit_DrawingNumber).Y.ToString))
        _textOffsets.Points(TextOffsetKeys.IndoorUnit_DrawingNumber) = New Belnedex.DrawingObjects.SdoPoint(xValue, yValue)

        xValue = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key,
                                       TextOffsetNames.IndoorUnit_RoomName,
                                       TextOffsetNames.XValue,
                                       _textOffsets.Points(TextOffsetKeys.IndoorUnit_RoomName).X.ToString))
        yValue = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key,
                                           TextOffsetNames.IndoorUnit_RoomName,
                                           TextOffsetNames.YValue,
                                           _textOffsets.Points(TextOffsetKeys.IndoorUnit_RoomName).Y.ToString))
        _textOffsets.Points(TextOffsetKeys.IndoorUnit_RoomName) = New Belnedex.DrawingObjects.SdoPoint(xValue, yValue)

        xValue = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key,
                                       TextOffsetNames.IndoorUnit_Comment,
                                       TextOffsetNames.XValue,
                                       _textOffsets.Points(TextOffsetKeys.IndoorUnit_Comment).X.ToString))
        yValue = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key,
                                           TextOffsetNames.IndoorUnit_Comment,
                                           TextOffsetNames.YValue,
                                           _textOffsets.Points(TextOffsetKeys.IndoorUnit_Comment).Y.ToString))
        _textOffsets.Points(TextOffsetKeys.IndoorUnit_Comment) = New Belnedex.DrawingObjects.SdoPoint(xValue, yValue)
    End Sub

    ''' <summary>
    ''' Writes X and Y for all seven labels as attributes, the mirror of GetTextOffsets. The Y cap
    ''' applied on load is not applied here.
    ''' </summary>
    Protected Sub SetTextOffsets()
        ' OutdoorUnit
        _configFile.SetAttr(TextOffsetNames.Key,
                            TextOffsetNames.OutdoorUnit_ModelName,
                            TextOffsetNames.XValue,
                            _textOffsets.Points(TextOffsetKeys.OutdoorUnit_ModelName).X.ToString)
        _configFile.SetAttr(TextOffsetNames.Key,
                            TextOffsetNames.OutdoorUnit_ModelName,
                            TextOffsetNames.YValue,
                            _textOffsets.Points(TextOffsetKeys.OutdoorUnit_ModelName).Y.ToString)

        _configFile.SetAttr(TextOffsetNames.Key,
                            TextOffsetNames.OutdoorUnit_DrawingNumber,
                            TextOffsetNames.XValue,
                            _textOffsets.Points(TextOffsetKeys.OutdoorUnit_DrawingNumber).X.ToString)
        _configFile.SetAttr(TextOffsetNames.Key,
                            TextOffsetNames.OutdoorUnit_DrawingNumber,
                            TextOffsetNames.YValue,
                            _textOffsets.Points(TextOffsetKeys.OutdoorUnit_DrawingNumber).Y.ToString)

        _configFile.SetAttr(TextOffsetNames.Key,
                            TextOffsetNames.OutdoorUnit_Comment,
                            TextOffsetNames.XValue,
                            _textOffsets.Points(TextOffsetKeys.OutdoorUnit_Comment).X.ToString)
        _configFile.SetAttr(TextOffsetNames.Key,
                            TextOffsetNames.OutdoorUnit_Comment,
                            TextOffsetNames.YValue,
                            _textOffsets.Points(TextOffsetKeys.OutdoorUnit_Comment).Y.ToString)

        ' IndoorUnit
        _configFile.SetAttr(TextOffsetNames.Key,
                            TextOffsetNames.IndoorUnit_ModelName,
                            TextOffsetNames.XValue,
                            _textOffsets.Points(TextOffsetKeys.IndoorUnit_ModelName).X.ToString)
        _configFile.SetAttr(TextOffsetNames.Key,
                            TextOffsetNames.IndoorUnit_ModelName,
                            TextOffsetNames.YValue,
                            _textOffsets.Points(TextOffsetKeys.IndoorUnit_ModelName).Y.ToString)

        _configFile.SetAttr(TextOffsetNames.Key,
                            TextOffsetNames.IndoorUnit_DrawingNumber,
                            TextOffsetNames.XValue,
                            _textOffsets.Points(TextOffsetKeys.IndoorUnit_DrawingNumber).X.ToString)
        _configFile.SetAttr(TextOffsetNames.Key,
                            TextOffsetNames.IndoorUnit_DrawingNumber,
                            TextOffsetNames.YValue,
                            _textOffsets.Points(TextOffsetKeys.IndoorUnit_DrawingNumber).Y.ToString)

        _configFile.SetAttr(TextOffsetNames.Key,
                            TextOffsetNames.IndoorUnit_RoomName,
                            TextOffsetNames.XValue,
                            _textOffsets.Points(TextOffsetKeys.IndoorUnit_RoomName).X.ToString)
        _configFile.SetAttr(TextOffsetNames.Key,
                            TextOffsetNames.IndoorUnit_RoomName,
                            TextOffsetNames.YValue,
                            _textOffsets.Points(TextOffsetKeys.IndoorUnit_RoomName).Y.ToString)

        _configFile.SetAttr(TextOffsetNames.Key,
                            TextOffsetNames.IndoorUnit_Comment,
                            TextOffsetNames.XValue,
                            _textOffsets.Points(TextOffsetKeys.IndoorUnit_Comment).X.ToString)
        _configFile.SetAttr(TextOffsetNames.Key,
                            TextOffsetNames.IndoorUnit_Comment,
                            TextOffsetNames.YValue,
                            _textOffsets.Points(TextOffsetKeys.IndoorUnit_Comment).Y.ToString)
    End Sub

    ''' <summary>
    ''' Resets the EnvironmentColors object and then loads five colors into the shared
    ''' SpgDrawingConfig. Each fallback is the current color, so a missing entry keeps it.
    ''' </summary>
    Protected Sub GetEnvironmentColors()
        _environmentColors.Reset()

        ' Colors round-trip as hexadecimal ARGB text. For example, opaque white has ToArgb -1,
        ' which formats as "FFFFFFFF" and parses back with AllowHexSpecifier to -1, giving the
        ' same color.
        SpgDrawingConfig.PaperColor = Color.FromArgb(Integer.Parse(_configFile.GetValue(EnvironmentColorNames.Key,
                                           EnvironmentColorNames.BackGroundColorValue,
                                           SpgDrawingConfig.PaperColor.ToArgb().ToString("X")), NumberStyles.AllowHexSpecifier))

        ' Grid
        SpgDrawingConfig.GridLightColor = Color.FromArgb(Integer.Parse(_configFile.GetValue(EnvironmentColorNames.Key,
                                           EnvironmentColorNames.GridColorValue,
                                           SpgDrawingConfig.GridLightColor.ToArgb().ToString("X")), NumberStyles.AllowHexSpecifier))

        ' The BlockBorderColor entry feeds SpgDrawingConfig.GridColor, while the Grid entry above
        ' feeds GridLightColor. SetEnvironmentColors uses the same pairing, so the two stay
        ' consistent.
        SpgDrawingConfig.GridColor = Color.FromArgb(Integer.Parse(_configFile.GetValue(EnvironmentColorNames.Key,
                                           EnvironmentColorNames.BlockBorderColorValue,
                                           SpgDrawingConfig.GridColor.ToArgb().ToString("X")), NumberStyles.AllowHexSpecifier))

        SpgDrawingConfig.SystemBorderColor = Color.FromArgb(Integer.Parse(_configFile.GetValue(EnvironmentColorNames.Key,
                                           EnvironmentColorNames.SystemBorderColorValue,
                                           SpgDrawingConfig.SystemBorderColor.ToArgb().ToString("X")), NumberStyles.AllowHexSpecifier))

        SpgDrawingConfig.PageCenterColor = Color.FromArgb(Integer.Parse(_configFile.GetValue(EnvironmentColorNames.Key,
                                           EnvironmentColorNames.PageCenterColorValue,
                                           SpgDrawingConfig.PageCenterColor.ToArgb().ToString("X")), NumberStyles.AllowHexSpecifier))


        ' Marks the colors as matching what was just loaded.
        _environmentColors.Saved = True
    End Sub

    ''' <summary>
    ''' Writes the five SpgDrawingConfig colors back as hexadecimal ARGB, using the same value names
    ''' and pairings as GetEnvironmentColors.
    ''' </summary>
    Protected Sub SetEnvironmentColors()

        _configFile.SetValue(EnvironmentColorNames.Key,
                           EnvironmentColorNames.BackGroundColorValue,
                           SpgDrawingConfig.PaperColor.ToArgb().ToString("X"))

        ' Grid
        _configFile.SetValue(EnvironmentColorNames.Key,
                           EnvironmentColorNames.GridColorValue,
                           SpgDrawingConfig.GridLightColor.ToArgb().ToString("X"))

        ' BlockBorder
        _configFile.SetValue(EnvironmentColorNames.Key,
                           EnvironmentColorNames.BlockBorderColorValue,
                           SpgDrawingConfig.GridColor.ToArgb().ToString("X"))

        ' SystemBorder
        _configFile.SetValue(EnvironmentColorNames.Key,
                           EnvironmentColorNames.SystemBorderColorValue,
                           SpgDrawingConfig.SystemBorderColor.ToArgb().ToString("X"))

        ' Center
        _configFile.SetValue(EnvironmentColorNames.Key,
                           EnvironmentColorNames.PageCenterColorValue,
                           SpgDrawingConfig.PageCenterColor.ToArgb().ToString("X"))
    End Sub

    ''' <summary>
    ''' Loads the design temperatures into Internal, Outdoor and FreshAir. Every fallback comes from
    ''' FixedDatas.DefaultValues, and relative humidity fallbacks are computed from the default dry
    ''' and wet bulb pair. It then loads the DesignConditions object from its own XML element when
    ''' one exists.
    ''' </summary>
    Protected Sub GetDesiginConditions()


        ' CalcTemperature receives this instance while the constructor is still running; the tool
        ' options are not yet loaded at that point.
        Dim calcTemp As New CalcTemperature(Me)
        Dim coolDB As Decimal = 0
        Dim coolWB As Decimal = 0
        Dim heatDB As Decimal = 0
        Dim heatWB As Decimal = 0
        Dim fa_coolDB As Decimal = 0
        Dim fa_coolWB As Decimal = 0
        Dim fa_heatDB As Decimal = 0

        ' Each default is fetched into a local first so that the humidity fallback below can be
        ' computed from the same default pair.
        coolDB = FixedDatas.DefaultValues(DefaultValueKeys.室内設計温度_冷房O_DB).Value
        Internal.DB.Cooling = Decimal.Parse(_configFile.GetValue(DesignConditionsNames.InternalKey,
                                                               DesignConditionsNames.CoolingDBValue,
                                                               coolDB.ToString))
        coolWB = FixedDatas.DefaultValues(DefaultValueKeys.室内設計温度_冷房O_WB).Value
        Internal.WB.Cooling = Decimal.Parse(_configFile.GetValue(DesignConditionsNames.InternalKey,
                                           DesignConditionsNames.CoolingWBValue,
                                           coolWB.ToString))
        ' The fallback RH is calculated from the default DB and WB, not from the values just read
        ' from the file. A stored DB paired with a missing RH still gets the RH of the defaults.
        Internal.RH.Cooling = Decimal.Parse(_configFile.GetValue(DesignConditionsNames.InternalKey,
                                           DesignConditionsNames.CoolingRHValue,
                                           calcTemp.CalcRH(coolDB, coolWB, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False).ToString))

        heatDB = FixedDatas.DefaultValues(DefaultValueKeys.室内設計温度_暖房O_DB).Value
        Internal.DB.Heating = Decimal.Parse(_configFile.GetValue(DesignConditionsNames.InternalKey,
                                           DesignConditionsNames.HeatingDBValue,
                                           heatDB.ToString))

        ' coolDB is reused here for the outdoor default; the internal RH that needed the earlier
        ' value has already been computed.
        coolDB = FixedDatas.DefaultValues(DefaultValueKeys.外気設計温度_冷房O_DB).Value
        Outdoor.DB.Cooling = Decimal.Parse(_configFile.GetValue(DesignConditionsNames.OutDoorKey,
                                           DesignConditionsNames.CoolingDBValue,
                                           coolDB.ToString))

        heatWB = FixedDatas.DefaultValues(DefaultValueKeys.外気設計温度_暖房O_WB).Value
        Outdoor.WB.Heating = Decimal.Parse(_configFile.GetValue(DesignConditionsNames.OutDoorKey,
                                           DesignConditionsNames.HeatingWBValue,
                                           heatWB.ToString))


        fa_coolDB = FixedDatas.DefaultValues(DefaultValueKeys.通風_全熱交換機_冷房_DB).Value
        FreshAir.DB.Cooling = Decimal.Parse(_configFile.GetValue(DesignConditionsNames.FreshAirKey,
                                           DesignConditionsNames.CoolingDBValue,
                                           fa_coolDB.ToString))

        fa_coolWB = FixedDatas.DefaultValues(DefaultValueKeys.通風_全熱交換機_冷房_WB).Value
        ' A CoolingWB still present under OutDoor takes precedence over the FreshAir entry.
        ' SetDesiginConditions then deletes it from OutDoor and writes the value under FreshAir,
        ' so after one save only the FreshAir entry remains.
        If _configFile.ContainValueName(DesignConditionsNames.OutDoorKey, DesignConditionsNames.CoolingWBValue) Then
            FreshAir.WB.Cooling = Decimal.Parse(_configFile.GetValue(DesignConditionsNames.OutDoorKey,
                                               DesignConditionsNames.CoolingWBValue,
                                               fa_coolWB.ToString))
        Else
            FreshAir.WB.Cooling = Decimal.Parse(_configFile.GetValue(DesignConditionsNames.FreshAirKey,
                                              DesignConditionsNames.CoolingWBValue,
                                              fa_coolWB.ToString))
        End If

        FreshAir.RH.Cooling = Decimal.Parse(_configFile.GetValue(DesignConditionsNames.FreshAirKey,
                                           DesignConditionsNames.CoolingRHValue,
                                           calcTemp.CalcRH(fa_coolDB, fa_coolWB, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False).ToString))

        fa_heatDB = FixedDatas.DefaultValues(DefaultValueKeys.通風_全熱交換機_暖房_DB).Value
        ' Same precedence for heating DB: an OutDoor entry wins over FreshAir, and saving moves it
        ' to the FreshAir section.
        If _configFile.ContainValueName(DesignConditionsNames.OutDoorKey, DesignConditionsNames.HeatingDBValue) Then
            FreshAir.DB.Heating = Decimal.Parse(_configFile.GetValue(DesignConditionsNames.OutDoorKey,
                                                DesignConditionsNames.HeatingDBValue,
                                                fa_heatDB.ToString))
        Else
            FreshAir.DB.Heating = Decimal.Parse(_configFile.GetValue(DesignConditionsNames.FreshAirKey,
                                                DesignConditionsNames.HeatingDBValue,
                                                fa_heatDB.ToString))
        End If


        ' Without the element the DesignConditions object keeps the state its constructor gave it.
        If _configFile.ContainKey(DesignConditionsNames.DesignConditionsParentKey) Then
            _designConditions.LoadXml(_configFile.XmlRoot.Item(DesignConditionsNames.DesignConditionsParentKey))
        End If

    End Sub

    ''' <summary>
    ''' Writes the temperatures back under their sections. It then rebuilds the DesignConditions
    ''' element from scratch so its XML reflects only the current object.
    ''' </summary>
    Protected Sub SetDesiginConditions()
        _configFile.SetValue(DesignConditionsNames.InternalKey, DesignConditionsNames.CoolingDBValue, Internal.DB.Cooling.ToString)
        _configFile.SetValue(DesignConditionsNames.InternalKey, DesignConditionsNames.CoolingWBValue, Internal.WB.Cooling.ToString)
        _configFile.SetValue(DesignConditionsNames.InternalKey, DesignConditionsNames.CoolingRHValue, Internal.RH.Cooling.ToString)
        _configFile.SetValue(DesignConditionsNames.InternalKey, DesignConditionsNames.HeatingDBValue, Internal.DB.Heating.ToString)

        _configFile.SetValue(DesignConditionsNames.OutDoorKey, DesignConditionsNames.CoolingDBValue, Outdoor.DB.Cooling.ToString)
        _configFile.SetValue(DesignConditionsNames.OutDoorKey, DesignConditionsNames.HeatingWBValue, Outdoor.WB.Heating.ToString)
        ' Removes the two OutDoor entries that GetDesiginConditions prefers over FreshAir.
        ' Otherwise a stale OutDoor value would override the FreshAir value saved below on the
        ' next load.
        _configFile.DeleteValue(DesignConditionsNames.OutDoorKey, DesignConditionsNames.HeatingDBValue)
        _configFile.DeleteValue(DesignConditionsNames.OutDoorKey, DesignConditionsNames.CoolingWBValue)

        _configFile.SetValue(DesignConditionsNames.FreshAirKey, DesignConditionsNames.CoolingDBValue, FreshAir.DB.Cooling.ToString)
        _configFile.SetValue(DesignConditionsNames.FreshAirKey, DesignConditionsNames.HeatingDBValue, FreshAir.DB.Heating.ToString)
        _configFile.SetValue(DesignConditionsNames.FreshAirKey, DesignConditionsNames.CoolingWBValue, FreshAir.WB.Cooling.ToString)
        _configFile.SetValue(DesignConditionsNames.FreshAirKey, DesignConditionsNames.CoolingRHValue, FreshAir.RH.Cooling.ToString)

        ' The XML element is only written when the ConfigFile has a root; otherwise the
        ' DesignConditions object is not saved.
        If _configFile.XmlRoot IsNot Nothing Then
            Dim designConditionsElement As XmlElement = Nothing

            If _configFile.ContainKey(DesignConditionsNames.DesignConditionsParentKey) Then
                designConditionsElement = _configFile.XmlRoot.Item(DesignConditionsNames.DesignConditionsParentKey)
            Else
                designConditionsElement = _configFile.XmlDocument.CreateElement(DesignConditionsNames.DesignConditionsParentKey)
                _configFile.XmlRoot.AppendChild(designConditionsElement)
            End If

            ' RemoveAll clears the element's existing children and attributes so AppendXml does
            ' not add a second copy beside the old content.
            designConditionsElement.RemoveAll()
            _designConditions.AppendXml(designConditionsElement)
        End If
    End Sub

    ''' <summary>
    ''' Same find-or-create, clear and append pattern as the design conditions, applied to the
    ''' UnitSetting element.
    ''' </summary>
    Protected Sub SetUnitSetting()
        If _configFile.XmlRoot IsNot Nothing Then
            Dim designConditionsElement As XmlElement = Nothing

            If _configFile.ContainKey(_unitSettingKey) Then
                designConditionsElement = _configFile.XmlRoot.Item(_unitSettingKey)
            Else
                designConditionsElement = _configFile.XmlDocument.CreateElement(_unitSettingKey)
                _configFile.XmlRoot.AppendChild(designConditionsElement)
            End If

            designConditionsElement.RemoveAll()
            _unitSetting.AppendXml(designConditionsElement)
        End If
    End Sub

    ''' <summary>
    ''' When the element is missing, the UnitSetting keeps what its constructor set up for the
    ''' region.
    ''' </summary>
    Protected Sub GetUnitSetting()
        If _configFile.ContainKey(_unitSettingKey) Then
            _unitSetting.LoadXml(_configFile.XmlRoot.Item(_unitSettingKey))
        End If
    End Sub

    ''' <summary>
    ''' Writes every tool option into the SelectionToolSetting section. Several values go through
    ''' their property getters, so any defaults those getters apply are what gets saved.
    ''' </summary>
    Protected Sub SetTCATOptions()

        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.AutoSaving, AutoSave)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.AutoSavingMinutes, AutoSaveMinutes)

        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.IuIndividual, PasteIUIndividual)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.LimitOverride, _limitOverride)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.CalcESSR, UseESSR)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.LoadShareMargin, RoomLoadMargin)

        ' Region, frequency, product and system are saved as enum integers. DefaultProDuct and
        ' DefaultSystem may fill in and cache derived values here, so a stored 0 can be saved as a
        ' concrete product or system.
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.SecondRegion, CInt(SecondRegion).ToString)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.Frequency, CInt(DefaultFrequency).ToString)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.Product, CInt(DefaultProDuct).ToString)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.SystemType, CInt(DefaultSystem).ToString)

        ' Saves the key of the controller actually found in FixedDatas. A key with no match is
        ' saved as -1, so the next load starts with no default controller.
        Dim rcKey As Integer = -1
        If DefaultRemoteController IsNot Nothing Then
            rcKey = DefaultRemoteController.Key
        End If
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.RemoteController, rcKey.ToString)

        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.PreparedBy, PreparedByText)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.Reference, ReferenceText)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.UserLogoPath, UserLogoPath)

        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.DefaultSavaPath, _defaultSavePath)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.LimitDensity, _limitDensityR410.ToString)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.LimitDensityR32, _limitDensityR32.ToString)

        ' Refrigerant and AcPowerPhase go through their getters, so the saved values already
        ' reflect the product-based rules rather than the raw fields.
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.Refrigerant, CInt(Refrigerant).ToString)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.AcPowerPhase, CInt(AcPowerPhase).ToString)

        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.AutoNamingIU, AutoNamingIU)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.DefaultIUName, DefaultIUName)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.AutoNumberIU, AutoNumberIU)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.DrawingMode, CInt(DrawingMode))

        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.QATItems, _qatItems)

        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.AutoNamingPreparedBy, AutoNamingPreparedBy)

        ' The piping factor is written only when both piping tables are loaded; otherwise the
        ' entry already in the file is left as it is.
        If FixedDatas.Piping_Mainpipe_kW IsNot Nothing AndAlso FixedDatas.Branches IsNot Nothing Then
            _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.PipingFactor, CInt(PipingFactor).ToString)
        End If

        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowEquivalentLength, _showEquivalentLength.ToString)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowCorrectedCapacity, _showCorrectedCapacity.ToString)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowRatedCapacity, _showRatedCapacity.ToString)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowCapabillities, _showCapabillities.ToString)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowRquiredCapacity, _showRquiredCapacity.ToString)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowBranchName, _showBranchName.ToString)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowPipeLength, _showPipeLength.ToString)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowTopView, _showTopView.ToString)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowBetweenOudWire, _showBetweenOudWire.ToString)
        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowSensible, _showSensible.ToString)

        _configFile.SetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowGrid, _showGrid.ToString)
    End Sub

    ''' <summary>
    ''' Reads every tool option with a fallback default. Fields and properties are assigned in an
    ''' order that puts region, frequency and product before the system type, whose getter depends
    ''' on them.
    ''' </summary>
    Protected Sub LoadTCATOptions()

        AutoSave = ConvertValue.ToBool(_configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.AutoSaving, "False"))
        AutoSaveMinutes = ConvertValue.ToInt(_configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.AutoSavingMinutes, "10"))
        ' Intervals under 2 minutes, including 0 or a value that converted to 0, are replaced by
        ' 10; 2 and above are kept.
        If AutoSaveMinutes < 2 Then
            AutoSaveMinutes = 10
        End If

        PasteIUIndividual = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.IuIndividual, False)
        _limitOverride = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.LimitOverride, False)
        UseESSR = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.CalcESSR, False)
        RoomLoadMargin = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.LoadShareMargin, 0)

        ' Northeurope is the region when nothing is stored; CapacityUnit and the DefaultSystem
        ' lookup read this value.
        SecondRegion = CType(_configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.SecondRegion, CInt(SecondRegionKeys.Northeurope)), SecondRegionKeys)
        ' Assigning through DefaultFrequency writes the value into the GeneralOption section as
        ' well. The tool-section value, or Hz50 when absent, replaces whatever GeneralOption held.
        DefaultFrequency = CType(_configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.Frequency, CInt(FrequencyKeys.Hz50)), FrequencyKeys)
        ' A missing product loads as None, and the DefaultProDuct getter later turns 0 into VRF.
        DefaultProDuct = CType(_configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.Product, CInt(ProductEnum.None)), ProductEnum)
        DefaultSystem = CType(_configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.SystemType, CInt(SystemTypeKeys.None)), SystemTypeKeys)

        ' -1 when absent, which DefaultRemoteController treats as no controller.
        DefaultRemoconKey = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.RemoteController, -1)


        PreparedByText = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.PreparedBy, "")
        ReferenceText = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.Reference, "")
        UserLogoPath = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.UserLogoPath, "")

        _defaultSavePath = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.DefaultSavaPath, "")
        ' Each limit density is read only when FixedDatas supplies its default. Without that
        ' default the field stays 0 and any stored value is ignored.
        If FixedDatas.DefaultValues IsNot Nothing AndAlso
            FixedDatas.DefaultValues.ContainsKey(DefaultValueKeys.LimitDensity) Then
            Dim val As Decimal = FixedDatas.DefaultValues(DefaultValueKeys.LimitDensity).Value
            _limitDensityR410 = CDec(_configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.LimitDensity, val.ToString))

        End If
        If FixedDatas.DefaultValues IsNot Nothing AndAlso
            FixedDatas.DefaultValues.ContainsKey(DefaultValueKeys.LimitDensityR32) Then
            Dim val As Decimal = FixedDatas.DefaultValues(DefaultValueKeys.LimitDensityR32).Value
            _limitDensityR32 = CDec(_configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.LimitDensityR32, val.ToString))
        End If
        Refrigerant = CType(_configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.Refrigerant, CInt(RefrigerantTypeKeys.None)), RefrigerantTypeKeys)
        AcPowerPhase = CType(_configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.AcPowerPhase, CInt(PhaseKeys.SinglePhase)), PhaseKeys)

        AutoNamingIU = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.AutoNamingIU, False)
        DefaultIUName = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.DefaultIUName, "IDU")
        AutoNumberIU = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.AutoNumberIU, False)
        ' Falls back to Multi, not the field's initial Single, when the file has no drawing mode.
        DrawingMode = CType(_configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.DrawingMode, CInt(FloorStructureKey.Multi)), FloorStructureKey)

        _qatItems = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.QATItems, String.Empty)

        AutoNamingPreparedBy = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.AutoNamingPreparedBy, True)

        ' Read into the field directly, bypassing the setter. The PipingFactor getter still
        ' decides whether this value or HP is returned.
        _pipingFactor = CType(_configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.PipingFactor, CInt(PipingFactors.HP)), PipingFactors)

        _showEquivalentLength = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowEquivalentLength, False)
        _showCorrectedCapacity = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowCorrectedCapacity, False)
        _showRatedCapacity = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowRatedCapacity, True)
        _showCapabillities = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowCapabillities, False)
        _showRquiredCapacity = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowRquiredCapacity, False)
        _showBranchName = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowBranchName, True)
        _showPipeLength = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowPipeLength, True)
        _showTopView = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowTopView, False)
        _showBetweenOudWire = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowBetweenOudWire, True)
        _showSensible = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowSensible, True)
        _showGrid = _configFile.GetValue(TCToolSettingNames.Key, TCToolSettingNames.ShowGrid, True)
    End Sub

    ''' <summary>
    ''' Loads output profiles only when their element exists; otherwise the freshly constructed
    ''' OutputProfiles is kept.
    ''' </summary>
    Protected Sub GetOutputProfiles()
        If _configFile.ContainKey(OutputProfilesNames.Key) Then
            _outputProfiles.LoadXml(_configFile.XmlRoot.Item(OutputProfilesNames.Key))
        End If
    End Sub

    ''' <summary>
    ''' Finds or creates the OutputProfiles element under the root, clears it, and lets the profiles
    ''' write their current content into it.
    ''' </summary>
    Protected Sub SetOutputProfiles()
        If _configFile.XmlRoot IsNot Nothing Then
            Dim element As XmlElement = Nothing

            If _configFile.ContainKey(OutputProfilesNames.Key) Then
                element = _configFile.XmlRoot.Item(OutputProfilesNames.Key)
            Else
                element = _configFile.XmlDocument.CreateElement(OutputProfilesNames.Key)
                _configFile.XmlRoot.AppendChild(element)
            End If

            element.RemoveAll()
            _outputProfiles.AppendXml(element)
        End If
    End Sub

    ''' <summary>
    ''' Reads the X and Y attributes stored for this form's name, falling back to the form's current
    ''' location for each missing coordinate.
    ''' </summary>
    Public Function GetFormLocation(ByVal form As Form) As System.Drawing.Point
        Dim left As Integer = _configFile.GetAttr(form.Name, FormBoundNames.Key, FormBoundNames.XValue, form.Location.X)
        Dim top As Integer = _configFile.GetAttr(form.Name, FormBoundNames.Key, FormBoundNames.YValue, form.Location.Y)
        Return New System.Drawing.Point(left, top)
    End Function

    ''' <summary>
    ''' Same per-form lookup for width and height, with the form's current size as the fallback.
    ''' </summary>
    Public Function GetFormSize(ByVal form As Form) As Size
        Dim width As Integer = _configFile.GetAttr(form.Name, FormBoundNames.Key, FormBoundNames.WidthValue, form.Size.Width)
        Dim height As Integer = _configFile.GetAttr(form.Name, FormBoundNames.Key, FormBoundNames.HeightValue, form.Size.Height)
        Return New Size(width, height)
    End Function

    ''' <summary>
    ''' Returns the stored state cast back to FormWindowState, or the caller's default when none is
    ''' stored.
    ''' </summary>
    Public Function GetFormWindowState(ByVal form As Form, ByVal defaultFormWindowState As FormWindowState) As FormWindowState
        Return CType(_configFile.GetAttr(form.Name, FormBoundNames.Key, FormBoundNames.WindowStateValue, CInt(defaultFormWindowState)), FormWindowState)
    End Function

    ''' <summary>
    ''' Records the form's normal (restored) rectangle from the native window placement rather than
    ''' Location and Size. A maximized or minimized form therefore still saves the bounds it returns
    ''' to, and the window state is stored separately.
    ''' </summary>
    Public Sub SetFormBounds(ByVal form As Form)
        Dim lpwndpl As New WINDOWPLACEMENT
        ' The native call checks length, so it is set to the structure's marshalled size before
        ' the call.
        lpwndpl.length = CType(Marshal.SizeOf(Of WINDOWPLACEMENT)(lpwndpl), UInt32)
        GetWindowPlacement(form.Handle, lpwndpl)

        _configFile.SetAttr(form.Name, FormBoundNames.Key, FormBoundNames.XValue, lpwndpl.rcNormalPosition.left)
        _configFile.SetAttr(form.Name, FormBoundNames.Key, FormBoundNames.YValue, lpwndpl.rcNormalPosition.top)

        ' Width and height come from the rectangle edges. For example, left 100 and right 900
        ' store a width of 800.
        _configFile.SetAttr(form.Name, FormBoundNames.Key, FormBoundNames.WidthValue, lpwndpl.rcNormalPosition.right - lpwndpl.rcNormalPosition.left)
        _configFile.SetAttr(form.Name, FormBoundNames.Key, FormBoundNames.HeightValue, lpwndpl.rcNormalPosition.bottom - lpwndpl.rcNormalPosition.top)

        _configFile.SetAttr(form.Name, FormBoundNames.Key, FormBoundNames.WindowStateValue, CInt(form.WindowState))
    End Sub

    ''' <summary>
    ''' Applies the stored splitter distance for this form and container, keeping the current
    ''' distance when none is stored.
    ''' </summary>
    Public Sub GetMainWindowSplitterState(ByVal form As Form, ByVal splitContainer As SplitContainer)
        splitContainer.SplitterDistance = _configFile.GetAttr(form.Name, MainWindowSplitterNames.Key, splitContainer.Name, splitContainer.SplitterDistance)
    End Sub

    ''' <summary>
    ''' Stores the distance as text in an attribute named after the container, under this form's
    ''' element.
    ''' </summary>
    Public Sub SetMainWindowSplitterState(ByVal form As Form, ByVal splitContainer As SplitContainer)
        _configFile.SetAttr(form.Name, MainWindowSplitterNames.Key, splitContainer.Name, splitContainer.SplitterDistance.ToString)
    End Sub

    ''' <summary>
    ''' Moves a form that extends past its screen's working area back inside, shifting it left or up
    ''' as needed. Size is never changed.
    ''' </summary>
    Public Sub SetFormPosInScreen(ByVal form As Form)
        Dim screenArea As Rectangle = Screen.GetWorkingArea(form)

        ' Only acts when some edge is outside the working area; a fully visible form is left where
        ' it is.
        If (form.Left < screenArea.Left) OrElse (form.Right > screenArea.Right) OrElse (form.Top < screenArea.Top) OrElse (form.Bottom > screenArea.Bottom) Then


            Dim newFormLeft As Integer = form.Left
            ' Keeps the width and moves the left edge so the right edge meets the screen. For
            ' example, with a working area 0 to 1920, a form at left 1500 with width 600 (right
            ' 2100) moves to left 1320.
            If form.Right > screenArea.Right Then
                ' window right side is over the screen right side
                newFormLeft = screenArea.Right - (form.Right - form.Left)
            End If
            ' A form wider than the working area would get a negative left edge. Clamping keeps
            ' its left side on screen, so its right side still extends past the edge.
            If newFormLeft < screenArea.Left Then
                newFormLeft = screenArea.Left
            End If

            ' Vertical placement follows the same rule as the horizontal one: bottom edge pulled
            ' up first, then the top edge clamped to the working area.
            Dim newFormtop As Integer = form.Top
            If form.Bottom > screenArea.Bottom Then
                ' window bottom side is over the screen bottom side
                newFormtop = screenArea.Bottom - (form.Bottom - form.Top)
            End If
            If newFormtop < screenArea.Top Then
                newFormtop = screenArea.Top
            End If

            form.Left = newFormLeft
            form.Top = newFormtop
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the UserClient element from the current client data, using the same find-or-create
    ''' and clear steps as the other XML-backed groups.
    ''' </summary>
    Protected Sub SetClientData()
        If _configFile.XmlRoot IsNot Nothing Then
            Dim element As XmlElement = Nothing

            If _configFile.ContainKey(_userClientKey) Then
                element = _configFile.XmlRoot.Item(_userClientKey)
            Else
                element = _configFile.XmlDocument.CreateElement(_userClientKey)
                _configFile.XmlRoot.AppendChild(element)
            End If

            element.RemoveAll()
            _userClientDatas.AppendXml(element)
        End If
    End Sub

    ''' <summary>
    ''' Loads client data only when the UserClient element exists, leaving the empty ClientDatas
    ''' from the constructor otherwise.
    ''' </summary>
    Protected Sub GetClientData()
        If _configFile.ContainKey(_userClientKey) Then
            _userClientDatas.LoadXml(_configFile.XmlRoot.Item(_userClientKey))
        End If
    End Sub

    ''' <summary>
    ''' Returns the live ClientDatas object, so changes made through it are saved by SetClientData
    ''' during Dispose.
    ''' </summary>
    Public ReadOnly Property UserClientData() As ClientDatas
        Get
            Return _userClientDatas
        End Get
    End Property
End Class
