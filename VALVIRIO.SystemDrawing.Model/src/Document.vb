' Holds one system-drawing project in memory (tubing systems, document properties, print items and
' settings, unit settings, indoor unit groups, background and AHU images, instrument diagrams) and
' moves it to and from disk. Open first copies the file to a temporary location. If the copy is a
' zip with Data.xml at its root, Open extracts it. LoadFile then validates the root attributes,
' and LoadDocument hands each Datas child to the collection that owns it and then tidies and
' recalculates every system. SaveDocument runs the same path in reverse: it builds the XML and
' image folders in a scratch folder, and SaveDocumentZip packs that folder over the target.
' Unsaved changes are found by saving again to a temporary file and comparing it with the snapshot
' that SaveLoadedFile writes after Save and SaveAs. A usable document must be built with the
' five-argument constructor before any open, save or dispose.
Imports System.IO.Compression
Imports Belnedex.CadDrawing
Imports Belnedex.ExBook
Imports Belnedex.DrawingObjects
Imports System.IO
Imports System.ComponentModel
Imports Belnedex.ArrayUtillity
Imports System.Xml
Imports System.Drawing
Imports System.Windows.Forms

<Serializable()> _
Public Class Document
    Implements IDisposable
    ''' <summary>
    ''' Raised after a successful Open when isFileHistryAdd is True, and after SaveDocument writes
    ''' with cancelAddHistry False. It passes the document and the full path just used.
    ''' </summary>
    Public Event AddFileHistry(ByVal doc As Document, ByVal path As String)

    ''' <summary>
    ''' 再描画先を元に戻す際は True。(旧、透視図上目線のソースが残っているのでコメントアウトにしないこと)
    ''' </summary>
    Public Const REDRAW_MAINWIN_ACTUAL_ON_PROPERTY As Boolean = True

    ''' <summary>
    ''' Names and fixed values of the attributes on the Data.xml root element. SaveDocument writes
    ''' them. GetFileDataInfo reads them back. CanLoad accepts a file only when the root is named
    ''' RootName and its DataID equals ID or OldID.
    ''' </summary>
    Protected Class FileTypes
        Public Shared ReadOnly RootName As String = "Document"
        Public Shared ReadOnly IDName As String = "DataID"
        Public Shared ReadOnly ID As String = "ST.SystemDrawing"
        Public Shared ReadOnly OldID As String = "VALVIRIO.SystemDrawing"
        Public Shared ReadOnly VersionName As String = "DataVersion"
        ''' <summary>
        ''' Written as DataVersion on every save, whatever version the file was read from.
        ''' </summary>
        Public Shared ReadOnly Version As String = "1.01.0000"
        Public Shared ReadOnly DataSetName As String = "DataSet"
        Public Shared ReadOnly DataSet As String = "Japanese"
        Public Shared ReadOnly IsQuatationOnlyModeName As String = "IsQuatationMode"
        Public Shared ReadOnly IsCarrierFile As String = "IsCarrierFile"
        Public Shared ReadOnly MasterDataVersionName As String = "MasterDataVersion"
        Public Shared ReadOnly LastSavedAppVersionName As String = "LastSavedAppVersion"
        Public Shared ReadOnly CreateAppVersionName As String = "CreateAppVersion"
        Public Shared ReadOnly Title As String = "空調エンジニアリングツール 系統図ファイル"
        Private Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Element names under the Datas node. SaveDocument writes one child per name, some only under
    ''' conditions, and LoadDocument dispatches on the same strings. Changing a value here stops
    ''' files written with the old value from being read.
    ''' </summary>
    Public Class XmlNodeName
        Public Shared ReadOnly Datas As String = "Datas"
        Public Shared ReadOnly ControlConfigs As String = "ControlConfigs"
        Public Shared ReadOnly UnitConfigs As String = "UnitConfigs"
        Public Shared ReadOnly プロパティ As String = "Property"
        Public Shared ReadOnly 系統 As String = "System"
        Public Shared ReadOnly 系統図印刷項目 As String = "SystemDiagramPrintItem"
        Public Shared ReadOnly 印刷 As String = "PrintSetting"
        Public Shared ReadOnly コントローラ As String = "Controller"
        Public Shared ReadOnly Rooms As String = "Rooms"
        Public Shared ReadOnly Floors As String = "Floors"
        Public Shared ReadOnly IndoorUnitGroups As String = "IndoorUnitGroups"
        Public Shared ReadOnly ForDesignIndoorUnit As String = "ForDesignIndoorUnit"
        Public Shared ReadOnly SPC As String = "SeasonalPowerConsumption"
        Public Shared ReadOnly BackGroundCollection As String = "BackGroundCollection"
        Public Shared ReadOnly IsometricDataCollection As String = "IsometricDataCollection"
        Public Shared ReadOnly IsProMode As String = "IsProMode"
        Public Shared ReadOnly IsSMode As String = "IsSMode"
        Public Shared ReadOnly IsPipingRuleChecked As String = "IsPipingRuleChecked"
        Public Shared ReadOnly Softing2Level As String = "Softing2Level"
        Public Shared ReadOnly AgeNumber As String = "AgeNumber"
        Public Shared ReadOnly IsSimpleMode As String = "IsSimpleMode"
        Public Shared ReadOnly IsOutputCorrectionValue As String = "IsOutputCorrectionValue"
        Public Shared ReadOnly InstrumentDiaglams As String = "InstrumentDiaglams"
        Private Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Shared and writable. Save, SaveBackup, CheckExtension, CanLoadUser, GetFilePath and
    ''' SaveUsePublic all compare against this value or append it, so changing it at run time
    ''' changes which paths count as project files for every document.
    ''' </summary>
    Public Shared DefaultFileExtension As String = ".tcst"

    Public Shared DefaultFileExtensionForNomarl As String = ".tcst"
    ''' <summary>
    ''' Accepted by CheckExtension only for users who are not quotation-only. Nothing in this class
    ''' writes files with this extension.
    ''' </summary>
    Public Shared DefaultFileExtensionForQuatationOnly As String = ".tcstq"

    Public Shared ReadOnly ProjectFileName As String = "Selection Tool Project Files"
    Public Shared ReadOnly ProjectFileNaemForQuatationOnly As String = "Selection Tool Project QuotationOnly Files"
    ''' <summary>
    ''' Written into every saved file as the IsCarrierFile attribute and compared in LoadFile. A
    ''' file whose flag differs is refused with CarrierFileError.
    ''' </summary>
    Public Shared ReadOnly IsCarrierFile As Boolean = False
    ''' <summary>
    ''' Entry name of the XML payload at the archive root. OpenZipFile treats an archive without
    ''' this entry as not a project. SaveDocument writes the XML under this name before zipping.
    ''' </summary>
    Public Shared ReadOnly XmlDataFileName As String = "Data.xml"
    ''' <summary>
    ''' Subfolder holding the tile images of divided backgrounds. Its presence in an extracted
    ''' archive sets _isExistImageFile, and RemakeDevideBGToOriginalPictureFile reads tiles from it.
    ''' </summary>
    Public Shared ReadOnly ImageFolderName As String = "ShapeData.Files"
    ''' <summary>
    ''' Subfolder for whole background images. Open copies it into the background collection's
    ''' temporary folder after loading, and SaveDocument copies that temporary folder back out under
    ''' this name.
    ''' </summary>
    Public Shared ReadOnly BackgroundFolderName As String = "BackgroungImage.Files"
    ''' <summary>
    ''' Subfolder for AHU images. It moves between the archive and the AHU image collection's
    ''' temporary folder in the same way as the background folder.
    ''' </summary>
    Public Shared ReadOnly AHUFolderName As String = "AHUimage.files"
    ''' <summary>
    ''' Subfolder for instrument-diagram images. Open copies it into the diagrams' image temporary
    ''' folder before LoadFile runs.
    ''' </summary>
    Public Shared ReadOnly InstDiagImageFolderName As String = "InstDiagImage.Files"

    Public Shared NowShowProperty As Boolean = False


    Protected _title As String = ""
    Protected _versionNum As String = ""
    Protected _text As String = ""
    ''' <summary>
    ''' _filePath and _text move together. Setting FilePath also sets _text to the file name, while
    ''' setting Text clears _filePath, which sends the next Save to SaveAs.
    ''' </summary>
    Protected _filePath As String = ""
    ''' <summary>
    ''' Read-only state of the last opened file, taken in LoadFile from the user's path. Save and
    ''' SaveBackup refuse to write while it is True. A successful SaveDocument with cancelAddHistry
    ''' False resets it.
    ''' </summary>
    Protected _fileReadOnly As Boolean = False
    Protected _calced As Boolean = False
    Protected _isProMode As Boolean = False
    Protected _isSMode As Boolean = False
    Protected _isSimpleMode As Boolean = False
    ''' <summary>
    ''' Dirty flag read through Saved. It starts True. Only SaveDocument with cancelAddHistry False
    ''' sets it back to True; the Saved getter can only turn it False.
    ''' </summary>
    Protected _saved As Boolean = True
    ''' <summary>
    ''' Supplies the scratch files and folders used by Open, SaveDocument, SaveUsePublic and the
    ''' Saved check. Each caller removes its own entry from OwnerCollection and disposes it when
    ''' done.
    ''' </summary>
    Protected _temporaryFiles As TemporaryFiles = Nothing
    Protected _properties As DocumentProperties = Nothing
    ''' <summary>
    ''' WithEvents, so that _tubingSystems_ActiveTubingSystemChanged runs whenever the collection
    ''' switches its active system.
    ''' </summary>
    Protected WithEvents _tubingSystems As TubingSystems = Nothing
    ''' <summary>
    ''' WithEvents, so assigning a different system moves the SystemNameChanged subscription from
    ''' the old system to the new one.
    ''' </summary>
    Protected WithEvents _activeSystem As TubingSystem = Nothing
    Protected _seasonalPowerConsumption As SeasonalPowerConsumption = Nothing
    Protected _backGroundCollection As BackGroundCollection = Nothing
    Protected _isometricDataCollection As IsometricDataCollection = Nothing
    Protected _appConfig As AppConfig = Nothing
    Protected _printItems As SystemDiaglamPrintItems = Nothing
    Protected _printSetting As PrintSetting = Nothing
    ''' <summary>
    ''' Created only in the five-argument constructor, from the configuration's first region.
    ''' LoadDocument and SaveDocument use it without a null check.
    ''' </summary>
    Private _unitSetting As UnitSetting = Nothing
    Protected _imageManager As ImageManager = Nothing
    Protected _sdoRoot As SdoRoot = Nothing
    ''' <summary>
    ''' Default 1, which Dispose also restores. LoadDocument overwrites it only when the file has a
    ''' Softing2Level element.
    ''' </summary>
    Protected _Softing2Level As Integer = 1
    ''' <summary>
    ''' Default True for a new document. A file without the matching element leaves this flag, and
    ''' the one below, at whatever value they already hold.
    ''' </summary>
    Protected _IsPipingRuleChecked As Boolean = True
    Protected _IsOutputCorrectionValue As Boolean = True
    Public ReadOnly Property SdoRoot() As SdoRoot
        Get
            Return _sdoRoot
        End Get
    End Property

    Public Property Softing2Level() As Integer
        Get
            Return _Softing2Level
        End Get
        Set(ByVal value As Integer)
            _Softing2Level = value
        End Set
    End Property

    Public Property IsPipingRuleChecked() As Boolean
        Get
            Return _IsPipingRuleChecked
        End Get
        Set(ByVal value As Boolean)

            _IsPipingRuleChecked = value

        End Set
    End Property

    Public Property IsOutputCorrectionValue() As Boolean
        Get
            Return _IsOutputCorrectionValue
        End Get
        Set(ByVal value As Boolean)

            _IsOutputCorrectionValue = value
        End Set
    End Property

    Public ReadOnly Property ImageManager() As ImageManager
        Get
            Return _imageManager
        End Get
    End Property

    Public ReadOnly Property AppConfig() As AppConfig
        Get
            Return _appConfig
        End Get
    End Property

    ''' <summary>
    ''' Created in New(key) with the document as its owner, and dropped in Dispose.
    ''' </summary>
    Private _groupNumberManager As DocumentGroupNumberManager = Nothing

    Protected _indoorUnitGroups As IndoorUnitGroups

    ''' <summary>
    ''' Used by Import, LoadDocument and SaveDocument. Every import or load rebuilds it from scratch
    ''' instead of merging into it.
    ''' </summary>
    Protected _forDesignIndoorUnits As System.Collections.Generic.List(Of IndoorUnit)

    ''' <summary>
    ''' Set by Open when the extracted archive contains the shape, background or instrument image
    ''' folder. LoadDocument then reads backgrounds through the extracted folder instead of from
    ''' plain XML.
    ''' </summary>
    Protected _isExistImageFile As Boolean = False
    ''' <summary>
    ''' Folder the archive was extracted into. A non-empty value makes LoadFile parse Data.xml from
    ''' this folder instead of the opened file. RemakeDevideBGToOriginalPictureFile also reads image
    ''' folders beneath it.
    ''' </summary>
    Protected _tempFolderPath As String = ""
    ''' <summary>
    ''' Set when the extracted archive has a background folder. It decides whether Open copies that
    ''' folder into the background collection after loading.
    ''' </summary>
    Protected _isExistBackgroundImageFile As Boolean = False
    ''' <summary>
    ''' Path of the snapshot that SaveLoadedFile writes under the system temp folder. The Saved
    ''' getter compares a fresh save against it. SaveLoadedFile and Dispose delete it.
    ''' </summary>
    Private _loadedSrcFilePath As String = Nothing
    ''' <summary>
    ''' Starts as the running application version. GetFileDataInfo replaces it with the file's
    ''' CreateAppVersion when the file has one, so the version a project was first created with is
    ''' written back unchanged on every later save.
    ''' </summary>
    Private _createAppVer As String = My.Application.Info.Version.ToString()
    Public Property IndoorUnitGroups() As IndoorUnitGroups
        Get
            Return Me._indoorUnitGroups
        End Get
        Set(ByVal value As IndoorUnitGroups)
            Me._indoorUnitGroups = value
        End Set
    End Property

    Public Property ForDesignIndoorUnits() As System.Collections.Generic.List(Of IndoorUnit)
        Get
            Return Me._forDesignIndoorUnits
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of IndoorUnit))
            Me._forDesignIndoorUnits = value
        End Set
    End Property

    ''' <summary>
    ''' LoadDocument keeps only Zero or Mixed0and1 here; any other stored value becomes Mixed0and1.
    ''' </summary>
    Protected _ageNumber As GlobalModule.AgeNumber = GlobalModule.AgeNumber.Mixed0and1
    Protected _powerWiring As Boolean = False

    Private _isDisposed As Boolean = False

    'ファイルを読込中かどうか
    Private _IsImporting As Boolean = False
    Public Property IsImporting() As Boolean
        Get
            Return _IsImporting
        End Get
        Set(ByVal value As Boolean)
            _IsImporting = value
        End Set
    End Property

    Public Property AgeNumber() As GlobalModule.AgeNumber
        Get
            Return _ageNumber
        End Get
        Set(ByVal value As GlobalModule.AgeNumber)
            _ageNumber = value
        End Set
    End Property

    'For InstimentDrawing
    Protected _instrumentDiagrams As InstrumentDiagrams
    Public Property InstDiaglams() As InstrumentDiagrams
        Get
            Return _instrumentDiagrams
        End Get
        Set(ByVal value As InstrumentDiagrams)
            _instrumentDiagrams = value
        End Set
    End Property
    Protected _activeInstrumentKey As Integer
    Public Property ActiveInstrumentKey() As Integer
        Get
            Return _activeInstrumentKey
        End Get
        Set(ByVal value As Integer)
            _activeInstrumentKey = value
        End Set
    End Property


    Protected _ahuImages As AHUImages2




    ''' <summary>
    ''' Cleared at the start of every Open.
    ''' </summary>
    Protected _isVersion1File As Boolean = False
    ''' <summary>
    ''' Last-saved application version of the most recently read file. GetFileDataInfo sets it, and
    ''' it is empty when the file lacks the attribute.
    ''' </summary>
    Protected _lastSaveVer As String = ""

    ''' <summary>
    ''' Builds the collections that take the document as owner. The temporary-file, image,
    ''' background, AHU, instrument-diagram and unit-setting members stay Nothing. A document fit
    ''' for Open, SaveDocument or Dispose therefore needs the five-argument overload, which chains
    ''' here first.
    ''' </summary>
    Public Sub New(ByVal key As Integer)
        _properties = New DocumentProperties(Me)
        _tubingSystems = New TubingSystems(Me)
        _printItems = New SystemDiaglamPrintItems(Me)
        _printSetting = New PrintSetting(Me)
        _groupNumberManager = New DocumentGroupNumberManager(Me)
        _indoorUnitGroups = New IndoorUnitGroups(Me)
        _forDesignIndoorUnits = New System.Collections.Generic.List(Of IndoorUnit)
        _seasonalPowerConsumption = New SeasonalPowerConsumption(Me)
        _isometricDataCollection = New IsometricDataCollection(Me)
        ' The text comes from the resource table by key. It follows whatever language the resource
        ' utility is set to when the document is created.
        _isometricDataCollection.WhileNSysteName = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0075F0001")
    End Sub

    ''' <summary>
    ''' Chains to New(key), then wires in the shared services. The background, AHU and
    ''' instrument-diagram collections exist only on this path. UnitSetting is created from
    ''' appConfig's first region and then initialised from the same configuration.
    ''' </summary>
    Public Sub New(ByVal key As Integer, ByVal temporalyFiles As TemporaryFiles, ByVal imageManager As ImageManager, ByVal appConfig As AppConfig, ByVal sdoRoot As SdoRoot)
        Me.New(key)
        _sdoRoot = sdoRoot
        _temporaryFiles = temporalyFiles
        _imageManager = imageManager
        _appConfig = appConfig
        ' Replaces the list New(key) already created; the result is again an empty list.
        _forDesignIndoorUnits = New System.Collections.Generic.List(Of IndoorUnit)
        'Add UnitSetting Initialliztion
        _unitSetting = New UnitSetting(_appConfig.FirstRegiron)
        _unitSetting.Initialize(_appConfig)

        _backGroundCollection = New BackGroundCollection(Me)
        _ahuImages = New AHUImages2(Me)

        _instrumentDiagrams = New InstrumentDiagrams(Me)

        ' Seeds a new document's prepared-by and reference texts from the application
        ' configuration and resets the display options. A loaded file's Properties element later
        ' overwrites these values.
        If _appConfig IsNot Nothing Then
            If _properties IsNot Nothing Then
                _properties.PreparedByText = _appConfig.PreparedByText
                _properties.ReferenceText = _appConfig.ReferenceText
                _properties.InitialDisplayOptions()
            End If


        End If
        _powerWiring = False
    End Sub

    ''' <summary>
    ''' Runs its body once only. _isDisposed makes every later call do nothing, so Close followed by
    ''' Dispose does not dispose members twice.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me._isDisposed Then
            ' Deletes the comparison snapshot from the temp folder so it does not outlive the
            ' document.
            If _loadedSrcFilePath IsNot Nothing Then
                File.Delete(_loadedSrcFilePath)
            End If

            _properties.Dispose()
            _properties = Nothing

            ' Tubing systems and backgrounds dispose their items before the collection itself, so
            ' each system and background releases its own resources.
            _tubingSystems.DisposeItems()
            _tubingSystems.Dispose()
            _tubingSystems = Nothing

            _printItems.Dispose()
            _printItems = Nothing

            _printSetting = Nothing
            _groupNumberManager = Nothing
            _indoorUnitGroups = Nothing

            _forDesignIndoorUnits.Clear()
            _forDesignIndoorUnits = Nothing

            _seasonalPowerConsumption = Nothing

            _backGroundCollection.DisposeItems()
            _backGroundCollection.Dispose()
            _backGroundCollection = Nothing

            _isometricDataCollection = Nothing

            _ahuImages.Dispose()
            _ahuImages = Nothing

            ' Instrument diagrams only get TemplateDispose and keep their reference, unlike the
            ' other members cleared here.
            _instrumentDiagrams.TemplateDispose()

            _loadedSrcFilePath = Nothing

            _temporaryFiles = Nothing
            _properties = Nothing
            _tubingSystems = Nothing
            _activeSystem = Nothing
            _appConfig = Nothing

            _printItems = Nothing
            _printSetting = Nothing
            _imageManager = Nothing
            _sdoRoot = Nothing
            _IsPipingRuleChecked = False
            _Softing2Level = 1
            _groupNumberManager = Nothing
            _isDisposed = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Copies another document's content into this one: scalar settings, for-design units, indoor
    ''' unit groups, properties, tubing systems and print items. Backgrounds, AHU images, instrument
    ''' diagrams, unit settings and the simple-mode flag are not copied.
    ''' </summary>
    Public Overridable Sub Import(ByVal item As Document)
        _title = item._title
        _versionNum = item._versionNum
        _text = item.Text
        _filePath = item.FilePath
        _isProMode = item._isProMode
        _isSMode = item.IsSMode
        _ageNumber = item.AgeNumber
        Me._forDesignIndoorUnits.Clear()
        For Each oldIndoorUnit As IndoorUnit In item.ForDesignIndoorUnits
            ' Each copied unit gets no owner and keeps its source key, so keys match those in the
            ' source document.
            Dim newIndoorUnit As New IndoorUnit(Nothing, oldIndoorUnit.Key)
            newIndoorUnit.Import(oldIndoorUnit, False, False)
            Me._forDesignIndoorUnits.Add(newIndoorUnit)
        Next
        Me._indoorUnitGroups.Import(item.IndoorUnitGroups)

        _properties.Import(item.Properties)

        ' Clearing first leaves exactly the source's systems. Each one is added under the source
        ' key, so system keys stay the same as in the source document.
        _tubingSystems.Clear()
        For Each sourceSystem As TubingSystem In item.TubingSystems
            _tubingSystems.Add(sourceSystem.Key).Import(sourceSystem, False, True)
        Next

        _printItems.Import(item.SystemDiagramPrintItems)
    End Sub

    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal value As String)
            ' A different path also renames the document to the file name. For example,
            ' C:\Work\Plant.tcst gives Text Plant.tcst. Assigning the same value changes nothing.
            If _filePath <> value Then
                _filePath = value
                _text = Path.GetFileName(_filePath)
            End If
        End Set
    End Property

    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            ' Renaming detaches the document from its file. _filePath is cleared, so the next Save
            ' goes through SaveAs.
            If _text <> value Then
                _text = value
                _filePath = ""
            End If
        End Set
    End Property

    Public ReadOnly Property FileReadOnly() As Boolean
        Get
            Return _fileReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Detects unsaved edits by serialising again. While _saved is True, it saves the current state
    ''' to a temporary file without touching FilePath or history. It then compares that file line by
    ''' line with the snapshot from SaveLoadedFile. A differing line, or either file missing (for
    ''' example before any snapshot exists), sets _saved False. Once False, it stays False and the
    ''' comparison is skipped until the next real save.
    ''' </summary>
    Public ReadOnly Property Saved() As Boolean
        Get
            If _saved Then
                Dim tf As TemporaryFile = _temporaryFiles.AddFile
                If tf IsNot Nothing Then
                    ' cancelAddHistry True keeps FilePath, _saved and the history event untouched.
                    ' forUsePublic False writes images too, the same way SaveLoadedFile writes the
                    ' snapshot.
                    SaveDocument(tf.FullPath, True, False)
                    If File.Exists(tf.FullPath) And File.Exists(_loadedSrcFilePath) Then
                        Dim areEqual As Boolean = True

                        Using savedFile As StreamReader = File.OpenText(tf.FullPath),
                            loadedFile As StreamReader = File.OpenText(_loadedSrcFilePath)

                            ' Stops reading at the first mismatching line.
                            While Not savedFile.EndOfStream AndAlso areEqual <> False
                                If savedFile.ReadLine() <> loadedFile.ReadLine() Then
                                    areEqual = False
                                End If
                            End While
                        End Using

                        If Not areEqual Then
                            _saved = False
                        End If
                    Else
                        _saved = False
                    End If

                    ' The temporary entry is released on every outcome, so repeated reads of Saved
                    ' do not pile up files.
                    tf.Dispose()
                    _temporaryFiles.Remove(tf)
                End If
            End If
            Return _saved
        End Get
    End Property

    Public Property IsProMode() As Boolean
        Get
            Return _isProMode
        End Get
        Set(ByVal value As Boolean)
            _isProMode = value
        End Set
    End Property

    Public Property IsSMode() As Boolean
        Get
            Return _isSMode
        End Get
        Set(ByVal value As Boolean)
            _isSMode = value
        End Set
    End Property

    Public Property IsSimpleMode() As Boolean
        Get
            Return _isSimpleMode
        End Get
        Set(ByVal value As Boolean)
            _isSimpleMode = value
        End Set
    End Property

    Public ReadOnly Property IsVersion1File() As Boolean
        Get
            Return _isVersion1File
        End Get
    End Property

    ''' <summary>
    ''' Clears limit overrides from every system when currentTs is Nothing; otherwise only from the
    ''' system whose key matches. Systems without overrides are left as they are and do not count
    ''' toward the message.
    ''' </summary>
    Public Sub ClearLimitOverride(Optional ByVal currentTs As TubingSystem = Nothing, Optional ByVal reCheck As Boolean = True)
        Dim bClear As Boolean = False

        For Each system1 As TubingSystem In Me._tubingSystems
            If currentTs Is Nothing OrElse system1.Key = currentTs.Key Then
                If system1.LimitOverrides.Count > 0 Then
                    bClear = True
                    system1.LimitOverrides.Clear()
                    system1.ReceivedLimitOverrides.Clear()
                    system1.RequestIDforLimitOverride = String.Empty
                    system1.IsApprovalLimitOverride = False
                    ' Inside the key filter above, this condition is True only when currentTs is
                    ' Nothing. A single-system clear therefore never refreshes results here. A
                    ' clear-all refreshes each cleared system when reCheck is True.
                    If reCheck AndAlso (currentTs Is Nothing OrElse system1.Key <> currentTs.Key) Then
                        system1.ErrorCheckClass.RefreshSystemResult(False)
                    End If
                End If
            End If
        Next

        ' Shown once, however many systems were cleared.
        If bClear Then
            MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0001M0149"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub


    Public ReadOnly Property TemporaryFiles() As TemporaryFiles
        Get
            Return Me._temporaryFiles
        End Get
    End Property

    Public ReadOnly Property LastSaveVer() As String
        Get
            Return Me._lastSaveVer
        End Get
    End Property

    ''' <summary>
    ''' Outcome codes from Open and LoadFile; Open maps each one to a localized warning. LoadFile's
    ''' checks run in a fixed order, so the first failing check decides the code. The exception is
    ''' the mode checks, where a later failure overwrites an earlier one.
    ''' </summary>
    Public Enum OpenErrorType As Integer
        Success
        NonFileError
        TemporaryCopyError
        FileTypeError
        DataSetUnmutchError
        QuatationOnlyError
        FirstRegionError
        CarrierFileError
        IsProModeError
        IsSimpleModeError
        IsSModeError
        NotSupportVersion
    End Enum

    ''' <summary>
    ''' Root attributes collected by GetFileDataInfo. LoadFile uses them for the carrier, ID and
    ''' quotation-only decisions and passes DataVersion to LoadDocument.
    ''' </summary>
    Protected Structure FileTypeInfo
        Public RootName As String
        Public DataID As String
        Public DataVersion As String
        Public DataSet As String
        Public IsQuatationOnlyMode As Boolean
        Public IsCarrierFile As Boolean
        Public MasterDataVersion As String
        Public LastSavedAppVersion As String
        Public CreateAppVersion As String

    End Structure

    ''' <summary>
    ''' Opens a project file and returns the first failure found, or Success. The file is copied to
    ''' a temporary file and extracted if it is a zip holding Data.xml. It is then loaded through
    ''' LoadFile and checked for a region mismatch. On success the document takes the path. On
    ''' failure a warning is shown, except for a temporary-copy failure when opened from a link.
    ''' Both temporary items are then removed.
    ''' </summary>
    Public Function Open(ByVal filePath As String, Optional ByVal isFileHistryAdd As Boolean = True, Optional ByVal isClickLink As Boolean = False) As OpenErrorType

        BeginWaitCursor()
        Dim conclusion As OpenErrorType = OpenErrorType.Success

        Dim openTemporaryFolder As TemporaryFile = Nothing
        Dim openTemporaryFile As TemporaryFile = Nothing
        Dim fileDataInfo As FileTypeInfo = Nothing

        Dim oldCultureInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        ' Pins the culture to ja-JP for the whole open, so culture-dependent conversions during
        ' parsing use one fixed culture whatever the user's setting. The Finally block restores
        ' the original culture even after an exception.
        System.Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("ja-JP")

        Try
            _isVersion1File = False

            'Make TemporaryFile
            openTemporaryFile = CopyTemporaryFile(filePath)
            ' Working on a copy keeps the user's file out of the parsing steps. A failed copy
            ' gives NonFileError when the source no longer exists and TemporaryCopyError
            ' otherwise.
            If openTemporaryFile Is Nothing Then
                conclusion = If(File.Exists(filePath), OpenErrorType.TemporaryCopyError, OpenErrorType.NonFileError)
            End If

            If conclusion = OpenErrorType.Success Then
                ''Try Opening CompressedFile
                ' OpenZipFile returns Nothing when the file is not a zip or has no Data.xml at
                ' its root; the Else branch then loads the temp copy as plain XML.
                openTemporaryFolder = OpenZipFile(openTemporaryFile.FullPath)

                If openTemporaryFolder IsNot Nothing Then

                    'ファイル分岐
                    If IO.Directory.Exists(System.IO.Path.Combine(openTemporaryFolder.FullPath, ImageFolderName)) Then
                        ' Any of the three image folders sets _isExistImageFile. That switches
                        ' LoadDocument to the background reader, which resolves image files under
                        ' the extracted folder.
                        _isExistImageFile = True
                    End If

                    'if exist BackGround Image Folder, backup image
                    Dim backGroundImagefoldername As String = System.IO.Path.Combine(openTemporaryFolder.FullPath, BackgroundFolderName)
                    ' Remembered so the folder can be copied after LoadFile. By then the
                    ' background collection's temporary folder may already hold images rebuilt
                    ' during loading.
                    If IO.Directory.Exists(backGroundImagefoldername) Then
                        _isExistBackgroundImageFile = True
                        _isExistImageFile = True
                    End If

                    'if exist instrument diag image folder, save file
                    Dim instDiagImageFolderPath As String = System.IO.Path.Combine(openTemporaryFolder.FullPath, InstDiagImageFolderName)
                    If IO.Directory.Exists(instDiagImageFolderPath) Then
                        _isExistImageFile = True
                        ' Instrument-diagram images are copied before LoadFile, while background
                        ' and AHU images are copied after it.
                        CopyDirectory(instDiagImageFolderPath, _instrumentDiagrams.ImageTemporary.FullPath)
                    End If

                    ' Must be set before LoadFile runs, because LoadFile reads Data.xml from this
                    ' folder when it is non-empty.
                    _tempFolderPath = openTemporaryFolder.FullPath

                    If conclusion = OpenErrorType.Success Then
                        conclusion = Me.LoadFile(filePath, openTemporaryFile, fileDataInfo)
                    End If


                    'if exist BackGroundImage File then Move TempFolder
                    If _isExistBackgroundImageFile Then
                        ' CopyDirectory overwrites same-named files already present in the target
                        ' folder.
                        CopyDirectory(backGroundImagefoldername, _backGroundCollection.TemporaryFolderPath.FullPath)
                    End If

                    Dim ahuImageFolderName As String = System.IO.Path.Combine(openTemporaryFolder.FullPath, AHUFolderName)
                    If IO.Directory.Exists(ahuImageFolderName) Then

                        CopyDirectory(ahuImageFolderName, _ahuImages.TempFolder.FullPath)

                    End If

                Else
                    ' Reached only when the temporary copy is not a usable archive, so the copy is
                    ' loaded as plain XML. _tempFolderPath is not assigned on this path.
                    If openTemporaryFolder Is Nothing AndAlso File.Exists(filePath) Then
                        conclusion = Me.LoadFile(filePath, openTemporaryFile, fileDataInfo)
                    Else
                        conclusion = OpenErrorType.NonFileError
                    End If
                End If
            End If


            If conclusion = OpenErrorType.Success Then
                ' Repeated here because LoadDocument stops early on a region mismatch, and
                ' LoadFile does not turn that into an error code.
                If _properties.DocumentFirstRegion <> _properties.FirstRegion Then
                    conclusion = OpenErrorType.FirstRegionError
                End If
            End If

            EndWaitCursor()

            ' FilePath also sets Text to the file name. Excel and PDF output then default to the
            ' file's folder.
            If conclusion = OpenErrorType.Success Then
                Me.FilePath = filePath
                _properties.ExcelOutputFolderPath = Path.GetDirectoryName(filePath)
                _properties.PdfOutputFolderPath = Path.GetDirectoryName(filePath)
                If isFileHistryAdd Then RaiseEvent AddFileHistry(Me, filePath)
            Else
                Dim resource As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
                Dim message As String = Nothing

                Select Case conclusion
                    Case OpenErrorType.NonFileError
                        message = String.Format(resource.GetString("D0001M0000"), filePath)
                    Case OpenErrorType.TemporaryCopyError
                        message = String.Format(resource.GetString("D0001M0001"), "")
                    Case OpenErrorType.FileTypeError
                        message = String.Format(resource.GetString("D0001M0002"), filePath)
                    Case OpenErrorType.DataSetUnmutchError
                        message = String.Format(resource.GetString("D0001M0003"), fileDataInfo.DataSet, filePath)
                    Case OpenErrorType.QuatationOnlyError
                        message = String.Format(resource.GetString("D0001M0125"), filePath)
                    Case OpenErrorType.CarrierFileError
                        message = String.Format(resource.GetString("D0001M0129"), filePath)
                    Case OpenErrorType.FirstRegionError
                        message = String.Format(resource.GetString("D0001M0132"), filePath)
                    Case OpenErrorType.IsProModeError
                        message = String.Format(resource.GetString("D0001M0135"), filePath)
                    Case OpenErrorType.IsSimpleModeError
                        message = String.Format(resource.GetString("D0001M0125"), filePath)
                    Case OpenErrorType.IsSModeError
                        message = String.Format(resource.GetString("D0001M0178"), filePath)
                End Select

                ' A link click suppresses only the temporary-copy warning; every other failure is
                ' still shown.
                If isClickLink Then
                    If conclusion <> OpenErrorType.TemporaryCopyError Then
                        MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Else
                    MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If


            End If

            ' openTemporaryFile may no longer be the object created above. LoadFile replaces it
            ' through ByRef with a copy of Data.xml, and this block releases whichever one is
            ' current.
            If openTemporaryFolder IsNot Nothing Then
                openTemporaryFolder.OwnerCollection.Remove(openTemporaryFolder)
                openTemporaryFolder.Dispose()
                openTemporaryFolder = Nothing
            End If
            If openTemporaryFile IsNot Nothing Then
                openTemporaryFile.OwnerCollection.Remove(openTemporaryFile)
                openTemporaryFile.Dispose()
                openTemporaryFile = Nothing
            End If

        Finally
            ' Restores the caller's culture on every exit path.
            System.Globalization.CultureInfo.CurrentCulture = oldCultureInfo
        End Try

        Return conclusion
    End Function


    ''' <summary>
    ''' Validates and loads the copied file. The checks run in this order: the user may open this
    ''' extension, Data.xml copies to a temporary file, the copy parses, the root attributes read,
    ''' the carrier flag matches, the root name and ID are accepted, and the quotation-only rule
    ''' holds. The document is then loaded and the mode checks compare the loaded flags with the
    ''' application's.
    ''' </summary>
    Private Function LoadFile(ByVal sourcePath As String, ByRef tempFile As TemporaryFile, ByVal fileDataInfo As FileTypeInfo) As OpenErrorType
        Dim conclusion As OpenErrorType = OpenErrorType.Success


        ' Taken from the user's path before sourcePath is redirected to the extraction folder.
        _fileReadOnly = XmlTools.IsFileReadOnly(sourcePath)

        ' GetFileTypeID
        If conclusion = OpenErrorType.Success Then
            If Me.CanLoadUser(sourcePath) Then

                ''check CompressedFile
                If Me._tempFolderPath.Length > 0 Then
                    ' For an archive, sourcePath becomes the extraction folder, and the file
                    ' parsed is the Data.xml inside it.
                    sourcePath = Me._tempFolderPath      '解凍先に切り替え
                End If


                ' The incoming temporary copy is released and replaced. Because tempFile is ByRef,
                ' Open sees the replacement and later releases it.
                If tempFile IsNot Nothing Then
                    tempFile.OwnerCollection.Remove(tempFile)
                    tempFile.Dispose()
                End If
                If Me._tempFolderPath.Length > 0 Then
                    'if exist CompressedFile, XmlFile Copy Temp Folder
                    tempFile = Me.CopyTemporaryFile(System.IO.Path.Combine(sourcePath, XmlDataFileName))
                Else
                    tempFile = Me.CopyTemporaryFile(sourcePath)
                End If

                '  convert xmlDocument from temporaryFile
                If tempFile IsNot Nothing Then

                    Dim xmlDatas As System.Xml.XmlDocument = Nothing
                    xmlDatas = XmlTools.LoadXml(tempFile.FullPath, False)
                    If xmlDatas IsNot Nothing Then

                        If Me.GetFileDataInfo(xmlDatas, fileDataInfo, sourcePath) Then
                            ' Files with a missing carrier attribute get a flag inferred from
                            ' their extension in GetFileDataInfo, so they reach this test too.
                            If fileDataInfo.IsCarrierFile = Document.IsCarrierFile Then

                                If Me.CanLoad(fileDataInfo) Then
                                    ' Quotation-only users may open only files saved in
                                    ' quotation-only mode; other users may open any file.
                                    If Not RootConstants.IsQuotationOnlyUser OrElse fileDataInfo.IsQuatationOnlyMode Then
                                        ' Loading happens before the mode checks because those
                                        ' checks read flags the file itself sets. A mode error
                                        ' therefore leaves the document already populated.
                                        Me.LoadDocument(fileDataInfo.DataVersion, xmlDatas)

                                        ' Each mode check overwrites conclusion, so when several
                                        ' fail the last one wins. For example, a Pro-mode file
                                        ' opened outside Pro mode while the application is in
                                        ' simple mode and the file is not returns
                                        ' IsSimpleModeError.
                                        If IsProMode AndAlso RootConstants.IsProMode = False Then
                                            conclusion = OpenErrorType.IsProModeError
                                        End If


                                        If IsSMode AndAlso RootConstants.IsSMode = False Then
                                            conclusion = OpenErrorType.IsSModeError
                                        End If

                                        ' The direction is reversed from the two checks above.
                                        ' Here the application is in simple mode and the file was
                                        ' not saved in simple mode.
                                        If RootConstants.IsSimpleMode AndAlso IsSimpleMode = False Then
                                            conclusion = OpenErrorType.IsSimpleModeError
                                        End If

                                    Else
                                        conclusion = OpenErrorType.QuatationOnlyError
                                    End If
                                Else
                                    conclusion = OpenErrorType.FileTypeError
                                End If
                            Else
                                conclusion = OpenErrorType.CarrierFileError
                            End If

                        Else
                            conclusion = OpenErrorType.FileTypeError
                        End If
                    Else
                        conclusion = OpenErrorType.FileTypeError
                    End If
                Else
                    conclusion = OpenErrorType.TemporaryCopyError
                End If
            Else
                ' A quotation-only user opening a file whose extension is not DefaultFileExtension
                ' stops here, before any copy or parse.
                conclusion = OpenErrorType.QuatationOnlyError

            End If
        End If

        Return conclusion
    End Function


    ''' <summary>
    ''' Returns a temporary folder holding the extracted archive, or Nothing. A valid zip without
    ''' Data.xml at its root is rejected before any folder is created. A file that ZipFile cannot
    ''' open goes on to extraction, which then throws and also yields Nothing.
    ''' </summary>
    Private Function OpenZipFile(ByVal zipFilePath As String) As TemporaryFile
        Dim openTemporaryFolder As TemporaryFile = Nothing
        Dim zip As ZipArchive = Nothing
        Dim zipValidate As Boolean = True

        Try
            zip = ZipFile.OpenRead(zipFilePath)
        Catch ex As Exception
        End Try

        If zip IsNot Nothing Then
            'Data.xmlの存在確認
            If zip.GetEntry(XmlDataFileName) Is Nothing Then
                zipValidate = False
            End If

            ' The archive is closed before extraction, which opens the file again on its own.
            zip.Dispose()
            zip = Nothing
        End If

        If zipValidate Then
            '圧縮先フォルダの作成
            openTemporaryFolder = _temporaryFiles.AddFolder()
            If openTemporaryFolder Is Nothing Then
                zipValidate = False
            End If
        End If

        If zipValidate Then
            '解凍
            Try
                ' Any extraction failure is swallowed here and turned into a Nothing result below.
                ZipFile.ExtractToDirectory(zipFilePath, openTemporaryFolder.FullPath)
            Catch
                zipValidate = False
            End Try
        End If

        If Not zipValidate Then
            If openTemporaryFolder IsNot Nothing Then
                openTemporaryFolder.Dispose()
                openTemporaryFolder = Nothing
            End If
        End If

        Return openTemporaryFolder
    End Function

    ''' <summary>
    ''' Writes the comparison snapshot used by the Saved getter. It deletes the previous snapshot,
    ''' then saves the current state into the system temp folder under the document's file name. It
    ''' returns False without saving when the document has no path.
    ''' </summary>
    Public Function SaveLoadedFile() As Boolean

        If _loadedSrcFilePath IsNot Nothing Then
            File.Delete(_loadedSrcFilePath)
        End If

        If String.IsNullOrEmpty(_filePath) Then
            Return False
        Else
            Dim savePath As String = String.Format("{0}\\{1}", Path.GetTempPath(),
                Path.GetFileName(_filePath))

            ' Recorded before saving, so Dispose and the next call delete this file even if the
            ' save fails.
            _loadedSrcFilePath = savePath

            ' No history or FilePath change. The snapshot is written with the same flags the Saved
            ' getter uses, so the two files compare line by line.
            Return Me.SaveDocument(savePath, True, False)
        End If
    End Function

    ''' <summary>
    ''' Copies a file into a fresh temporary file and clears its attributes, so a read-only source
    ''' gives a writable copy. Any failure removes the half-made temporary entry and returns
    ''' Nothing.
    ''' </summary>
    Protected Function CopyTemporaryFile(ByVal sourceFilePath As String) As TemporaryFile
        Dim temPlate As TemporaryFile = Nothing
        Try
            temPlate = _temporaryFiles.AddFile()

            File.Copy(sourceFilePath, temPlate.FullPath, True)
            File.SetAttributes(temPlate.FullPath, FileAttributes.Normal)

        Catch
            If temPlate IsNot Nothing Then
                temPlate.OwnerCollection.Remove(temPlate)
                temPlate.Dispose()
                temPlate = Nothing
            End If
        End Try

        Return temPlate
    End Function


    ''' <summary>
    ''' Reads the root element's attributes into fileDataInfo and reports whether the required ones
    ''' were present.
    ''' </summary>
    Protected Function GetFileDataInfo(ByVal xmlDocument As System.Xml.XmlDocument, ByRef fileDataInfo As FileTypeInfo, ByVal filePath As String) As Boolean
        Dim wk As Boolean = True

        ' RootName, DataID and DataVersion are required. If one is missing, the attribute indexer
        ' returns Nothing and .Value throws. The outer Catch then resets fileDataInfo and returns
        ' False.
        Try
            ' RootNameを取得
            fileDataInfo.RootName = xmlDocument.DocumentElement.Name
            ' DataIDを取得
            fileDataInfo.DataID = xmlDocument.DocumentElement.Attributes(FileTypes.IDName).Value
            ' DataVerを取得
            fileDataInfo.DataVersion = xmlDocument.DocumentElement.Attributes(FileTypes.VersionName).Value

            ' The remaining attributes are read as a block. One missing or unparsable value among
            ' DataSet, the quotation flag, the carrier flag or MasterDataVersion sends all of them
            ' to the defaults in the Catch below, including those already read.
            Try
                ' DataSetを取得
                fileDataInfo.DataSet = xmlDocument.DocumentElement.Attributes(FileTypes.DataSetName).Value
                ' DataQuatationを取得
                fileDataInfo.IsQuatationOnlyMode = CType(xmlDocument.DocumentElement.Attributes(FileTypes.IsQuatationOnlyModeName).Value, Boolean)
                ' DataCarrierFileを取得
                fileDataInfo.IsCarrierFile = CType(xmlDocument.DocumentElement.Attributes(FileTypes.IsCarrierFile).Value, Boolean)
                ' MasterDataVersionを取得
                fileDataInfo.MasterDataVersion = xmlDocument.DocumentElement.Attributes(FileTypes.MasterDataVersionName).Value
                ' LastSavedAppVersionを取得
                If xmlDocument.DocumentElement.Attributes.GetNamedItem(FileTypes.LastSavedAppVersionName) IsNot Nothing Then
                    fileDataInfo.LastSavedAppVersion = xmlDocument.DocumentElement.Attributes(FileTypes.LastSavedAppVersionName).Value
                Else
                    fileDataInfo.LastSavedAppVersion = ""
                End If
                ' Kept for LastSaveVer even when the value is empty.
                Me._lastSaveVer = fileDataInfo.LastSavedAppVersion
                ' CreateAppVersionを取得
                If xmlDocument.DocumentElement.Attributes.GetNamedItem(FileTypes.CreateAppVersionName) IsNot Nothing Then
                    fileDataInfo.CreateAppVersion = xmlDocument.DocumentElement.Attributes(FileTypes.CreateAppVersionName).Value
                    ' Only a file that carries the attribute replaces the running version.
                    ' Otherwise the creation version written on the next save is the current
                    ' application's.
                    Me._createAppVer = fileDataInfo.CreateAppVersion
                Else
                    fileDataInfo.CreateAppVersion = ""
                End If
            Catch
                ' Files without these attributes count as quotation-only, and their carrier flag
                ' comes from the extension. An extension that CheckExtension accepts means not a
                ' carrier file, so with IsCarrierFile False such files pass LoadFile's carrier
                ' test only when their extension is accepted.
                fileDataInfo.DataSet = "unknown"
                fileDataInfo.IsQuatationOnlyMode = True
                Dim extension As String = Path.GetExtension(filePath)

                If Me.CheckExtension(extension) Then
                    fileDataInfo.IsCarrierFile = False
                Else
                    fileDataInfo.IsCarrierFile = True
                End If

                fileDataInfo.MasterDataVersion = ""
                fileDataInfo.LastSavedAppVersion = ""
                fileDataInfo.CreateAppVersion = ""
            End Try

        Catch
            ' Resets every field, so a caller never sees a half-filled result on failure.
            fileDataInfo = Nothing
            wk = False
        End Try

        Return wk
    End Function
    ''' <summary>
    ''' Decides which extensions count as ordinary project files for GetFileDataInfo's fallback.
    ''' </summary>
    Protected Function CheckExtension(ByVal extension As String) As Boolean
        Dim quatationOnly As Boolean = True

        Dim checkBool As Boolean = False
        ' Equals is ordinal and case-sensitive. A quotation-only user accepts only .tcst. Other
        ' users accept .tcst and .tcstq, while .TCST or .xml fail.
        Select Case RootConstants.IsQuotationOnlyUser
            Case True
                If extension.Equals(DefaultFileExtension) Then
                    checkBool = True
                End If
            Case False
                If extension.Equals(DefaultFileExtension) OrElse extension.Equals(DefaultFileExtensionForQuatationOnly) Then
                    checkBool = True
                End If
        End Select

        Return checkBool
    End Function

    Protected Function CanLoad(ByVal fileDataInfo As FileTypeInfo) As Boolean
        Dim success As Boolean = False


        ' Accepts the current DataID and the older one, so files written under either identifier
        ' load.
        If fileDataInfo.RootName = FileTypes.RootName Then
            ' 旧バージョンIDとの互換性を確保
            If fileDataInfo.DataID = FileTypes.ID OrElse fileDataInfo.DataID = FileTypes.OldID Then
                success = True
            End If
        End If

        Return success
    End Function
    Protected Function CanLoadUser(ByVal filePath As String) As Boolean

        Dim success As Boolean = False
        Dim fileExtension As String = Path.GetExtension(filePath)
        ' Quotation-only users are limited to DefaultFileExtension; everyone else passes. The
        ' second operand runs only for quotation-only users, so its IsQuotationOnlyUser test
        ' always holds there.
        If Not RootConstants.IsQuotationOnlyUser OrElse
            (RootConstants.IsQuotationOnlyUser AndAlso fileExtension = Document.DefaultFileExtension) Then

            success = True
        End If


        Return success
    End Function


    ''' <summary>
    ''' This method and EndWaitCursor have empty bodies, so the calls wrapped around opening and
    ''' saving have no effect in this class.
    ''' </summary>
    Protected Sub BeginWaitCursor()
    End Sub

    Protected Sub EndWaitCursor()
    End Sub

    ''' <summary>
    ''' Writes to the current path when one exists, is not read-only and ends in
    ''' DefaultFileExtension; otherwise it goes through SaveAs.
    ''' </summary>
    Public Function Save() As Boolean
        Dim success As Boolean = False

        If _filePath.Length = 0 Then
            success = SaveAs()
        Else
            If Not _fileReadOnly Then
                ' Compares the lower-cased last five characters. plan.TCST is saved in place,
                ' while plan.tcstq gives tcstq and goes to SaveAs.
                If _filePath.Length >= DefaultFileExtension.Length AndAlso _
                _filePath.Substring(_filePath.Length - DefaultFileExtension.Length, _
                DefaultFileExtension.Length).ToLower = DefaultFileExtension Then
                    BeginWaitCursor()
                    success = SaveDocument(_filePath, False, False)
                    ' Refreshes the Saved snapshot, so later reads of Saved compare against what
                    ' was just written. Its result does not affect the return value.
                    SaveLoadedFile()
                    EndWaitCursor()
                Else
                    success = SaveAs()
                End If
            Else
                ' A read-only document is only warned about, and Save returns False.
                MessageBox.Show(String.Format(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0001M0004"), FilePath), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If

        Return success
    End Function

    ''' <summary>
    ''' Asks for a path and saves there. A cancelled dialog returns False without a message.
    ''' Exceptions from the dialog or the save are reported, and a too-long path gets its own
    ''' message.
    ''' </summary>
    Public Function SaveAs() As Boolean
        Dim success As Boolean = False

        Try
            Dim savePath As String = GetFilePath()
            If savePath.Length <> 0 Then
                BeginWaitCursor()
                success = SaveDocument(savePath, False, False)
                SaveLoadedFile()
                EndWaitCursor()
            End If
        Catch ex As PathTooLongException
            MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0001M0127"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            MessageBox.Show(String.Format(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0001M0006"), FilePath), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Shows a save dialog seeded with GetSaveAsDefaultFilePath and filtered to
    ''' DefaultFileExtension. It returns the chosen path, or an empty string when the user cancels.
    ''' </summary>
    Public Function GetFilePath() As String
        Dim selectedPath As String = GetSaveAsDefaultFilePath()

        Dim sfd As New SaveFileDialog()
        ' The handler can reject a read-only target and keep the dialog open.
        AddHandler sfd.FileOk, AddressOf SaveFileDialog_FileOk
        sfd.InitialDirectory = Path.GetDirectoryName(selectedPath)
        sfd.FileName = Path.GetFileName(selectedPath)
        sfd.FileName.EndsWith("")
        sfd.DefaultExt = DefaultFileExtension
        sfd.Filter = ProjectFileName & " (*" & DefaultFileExtension & ")|*" & DefaultFileExtension
        If sfd.ShowDialog() = DialogResult.OK Then
            selectedPath = sfd.FileName
        Else
            selectedPath = ""
        End If

        sfd.Dispose()
        sfd = Nothing

        Return selectedPath
    End Function

    ''' <summary>
    ''' Saves a copy without images and returns its path, or an empty string on failure. FilePath,
    ''' _saved and the file history are left alone.
    ''' </summary>
    Public Function SaveUsePublic(Optional ByVal filePath As String = "") As String
        Dim SaveFilePath As String
        Dim tempFile As TemporaryFile = Nothing
        Dim tempFilePath As String = filePath
        ' With no path given, it reserves a temporary file and renames it to DefaultFileExtension.
        ' The copy returned is therefore not the temporary entry released below, and it stays on
        ' disk for the caller.
        If String.IsNullOrWhiteSpace(filePath) Then
            tempFile = _temporaryFiles.AddFile()
            tempFilePath = Path.ChangeExtension(tempFile.FullPath, DefaultFileExtension)
            ' After the move the saved file lives at tempFilePath, a different name from
            ' tempFile.FullPath.
            File.Move(tempFile.FullPath, tempFilePath)
        End If
        BeginWaitCursor()

        ' forUsePublic True skips image cleanup and every image folder, and passes the flag to the
        ' properties' XML writer.
        Dim check As Boolean = SaveDocument(tempFilePath, True, True)

        EndWaitCursor()
        If tempFile IsNot Nothing Then
            tempFile.OwnerCollection.Remove(tempFile)
            tempFile.Dispose()
            tempFile = Nothing
        End If
        If check = True Then
            SaveFilePath = tempFilePath
        Else
            ' On failure the target is deleted, including a path the caller supplied.
            File.Delete(tempFilePath)
            SaveFilePath = ""
        End If

        Return SaveFilePath
    End Function

    ''' <summary>
    ''' Writes an extra copy next to the document; for example, C:\Work\Plant.tcst gives
    ''' C:\Work\Plant_autobackup.tcst. A document without a path uses GetSaveAsDefaultFilePath
    ''' instead. Nothing is written for read-only files or for paths not ending in
    ''' DefaultFileExtension. Exceptions give False instead of propagating.
    ''' </summary>
    Public Function SaveBackup() As Boolean
        Dim success As Boolean = False


        If Not _fileReadOnly Then
            Dim targetPath As String = ""

            If _filePath.Length <> 0 Then
                targetPath = _filePath
            Else
                targetPath = GetSaveAsDefaultFilePath()
            End If

            If targetPath.Length >= DefaultFileExtension.Length AndAlso targetPath.Substring(targetPath.Length - DefaultFileExtension.Length, DefaultFileExtension.Length).ToLower = DefaultFileExtension Then

                BeginWaitCursor()

                ' Removes the five-character extension and appends the suffix, then the extension
                ' again.
                Dim backFilePath As String = targetPath.Substring(0, targetPath.Length - DefaultFileExtension.Length) & "_autobackup" & DefaultFileExtension
                Try
                    ' cancelAddHistry True, so the backup never becomes FilePath and never marks
                    ' the document saved.
                    success = SaveDocument(backFilePath, True, False)
                Catch ex As Exception
                End Try

                EndWaitCursor()
            End If

        End If

        Return success
    End Function

    ''' <summary>
    ''' Returns the current path when there is one. Otherwise it uses the trimmed subject name after
    ''' TextTools.GetValidateFileName, or Text when that leaves nothing, placed in the configured
    ''' save folder with DefaultFileExtension. For example, an empty subject and Text Plan1 give
    ''' DefaultSavePath\Plan1.tcst.
    ''' </summary>
    Public Function GetSaveAsDefaultFilePath() As String
        Dim defaultPath As String = ""

        If _filePath.Length = 0 Then
            Dim subjectName As String = TextTools.GetValidateFileName(_properties.SubjectName.Trim())

            If subjectName.Length = 0 Then
                subjectName = _text
            End If

            defaultPath = Path.Combine(_appConfig.DefaultSavePath, subjectName & DefaultFileExtension)
        Else

            defaultPath = _filePath
        End If

        Return defaultPath
    End Function

    ''' <summary>
    ''' Setting e.Cancel keeps the dialog open so another file can be chosen. A too-long path also
    ''' clears the file-name box.
    ''' </summary>
    Private Sub SaveFileDialog_FileOk(ByVal sender As Object, ByVal e As CancelEventArgs)
        Try
            Dim selectedPath As String = DirectCast(sender, SaveFileDialog).FileName
            If XmlTools.IsFileReadOnly(selectedPath) Then
                e.Cancel = True
                MessageBox.Show(String.Format(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0001M0004"), selectedPath), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As PathTooLongException
            MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0001M0127"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            DirectCast(sender, SaveFileDialog).FileName = String.Empty
        Catch ex As Exception
            MessageBox.Show(String.Format(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0001M0006"), FilePath), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the document from parsed XML. It reads AgeNumber first, dispatches each child of the
    ''' Datas element to its owner, activates the first system, and then normalises and recalculates
    ''' every system. It returns False when the Properties element names a different region than the
    ''' application; elements after Properties are then not read.
    ''' </summary>
    Protected Function LoadDocument(ByVal version As String, ByVal xmlDocument As System.Xml.XmlDocument) As Boolean
        Dim notExistTubingSystemNames As New System.Collections.Generic.List(Of String)
        ' Found by tag name anywhere in the document; the first match wins. Text that is not an
        ' integer leaves the current value. Any parsed number other than Zero or Mixed0and1
        ' becomes Mixed0and1.
        Dim agenumberList As XmlNodeList = xmlDocument.GetElementsByTagName("AgeNumber")
        If agenumberList IsNot Nothing AndAlso agenumberList.Count > 0 Then
            Dim xe As XmlElement = DirectCast(agenumberList.Item(0), XmlElement)
            Dim anValue As Integer = -1
            If Integer.TryParse(xe.InnerText, anValue) Then
                _ageNumber = CType(anValue, GlobalModule.AgeNumber)
                If _ageNumber <> GlobalModule.AgeNumber.Zero And _ageNumber <> GlobalModule.AgeNumber.Mixed0and1 Then
                    _ageNumber = GlobalModule.AgeNumber.Mixed0and1
                End If
            End If
        End If

        ' Only the Datas child is processed. ControlConfigs is matched but ignored, and so is any
        ' other name.
        For Each ParentElement As System.Xml.XmlElement In xmlDocument.DocumentElement.ChildNodes

            Select Case ParentElement.Name
                Case XmlNodeName.Datas
                    For Each childElement As System.Xml.XmlElement In ParentElement.ChildNodes
                        Select Case childElement.Name
                            Case XmlNodeName.プロパティ
                                _properties.LoadXml(childElement)
                                ' A region mismatch stops loading at once, and Open reports it
                                ' afterwards as FirstRegionError. Elements written before
                                ' Properties (indoor unit groups and for-design units) are already
                                ' loaded by then.
                                If _properties.DocumentFirstRegion <> _properties.FirstRegion Then
                                    Return False
                                End If
                            Case XmlNodeName.系統
                                _tubingSystems.LoadXml(childElement)

                                ' A file with an empty system list still gets one system, named by
                                ' GetUniqueText from a base name.
                                If _tubingSystems.Count = 0 Then

                                    _tubingSystems.Add(_tubingSystems.GetUniqueText("系統"))
                                End If

                                _tubingSystems.DisposeDummySystemLoad()
                                CentralControl.LoadXmlControllerAddress()

                            Case XmlNodeName.IndoorUnitGroups
                                _indoorUnitGroups.LoadXml(childElement)


                            Case XmlNodeName.系統図印刷項目
                                _printItems.LoadXml(childElement)
                                '印刷範囲を変更後、Case XmlNodeName.系統図印刷設定 が、  _printSetting.AreaTubingSystemKey にキーを設定するので、
                                '_printItems.LoadXml の後にある必要があります。
                                For Each printItem As SystemDiaglamPrintItem In _printItems
                                    ' Print details store system keys. Each key is resolved to the
                                    ' loaded system object, and keys with no matching system stay
                                    ' unresolved. This relies on System coming before
                                    ' SystemDiagramPrintItem in the file, which is the order
                                    ' SaveDocument writes.
                                    For Each detail As PrintItemDetail In printItem.Details
                                        If _tubingSystems.Contains(detail.TubingSystemKey) Then
                                            detail.TubingSystem = _tubingSystems.Item(detail.TubingSystemKey)
                                        End If
                                    Next
                                Next
                            Case XmlNodeName.印刷
                                _printSetting.LoadXml(childElement)
                            Case XmlNodeName.UnitConfigs
                                _unitSetting.LoadXml(childElement)
                            Case XmlNodeName.ForDesignIndoorUnit
                                ' The list is replaced, not merged. Keys count up from 0. A unit
                                ' whose LoadXml throws is skipped without using a key, while a
                                ' unit equal to one already present is dropped but still uses one.
                                ' For example, units A, bad, B get keys 0 and 1.
                                Me._forDesignIndoorUnits.Clear()
                                Dim i As Integer = 0
                                For Each xmlIndoorUnit As System.Xml.XmlElement In childElement.ChildNodes
                                    Try
                                        Dim newIndoorUnit As New IndoorUnit(Nothing, i)
                                        newIndoorUnit.LoadXml(xmlIndoorUnit)
                                        If newIndoorUnit IsNot Nothing AndAlso Not Me._forDesignIndoorUnits.Contains(newIndoorUnit) Then
                                            Me._forDesignIndoorUnits.Add(newIndoorUnit)
                                        End If
                                        i += 1
                                    Catch ex As Exception
                                    End Try
                                Next

                            Case XmlNodeName.SPC
                                _seasonalPowerConsumption.LoadXml(childElement)

                            Case XmlNodeName.BackGroundCollection
                                ' With image folders extracted, backgrounds resolve their files
                                ' under _tempFolderPath and divided backgrounds are reassembled.
                                ' Plain XML files load backgrounds without images.
                                If _isExistImageFile Then
                                    Dim readXmlIOArgs As New SdoReadXmlIOArgs(_tempFolderPath, Nothing)
                                    _backGroundCollection.LoadXmlBackGround(childElement, readXmlIOArgs)
                                    RemakeDevideBGToOriginalPictureFile(childElement)

                                Else
                                    _backGroundCollection.LoadXml(childElement)
                                End If
                            ' A missing mode element leaves its flag at its current value.
                            ' SaveDocument writes IsProMode and IsSMode only when the application
                            ' is in that mode, so a file saved outside it loads into a fresh
                            ' document with the flag False.
                            Case XmlNodeName.IsProMode
                                Me.IsProMode = ConvertValue.ToBool(childElement.InnerText)
                            Case XmlNodeName.IsSMode
                                _isSMode = ConvertValue.ToBool(childElement.InnerText)
                            Case XmlNodeName.IsSimpleMode
                                Me.IsSimpleMode = ConvertValue.ToBool(childElement.InnerText)
                            Case XmlNodeName.Softing2Level
                                _Softing2Level = ConvertValue.ToInt(childElement.InnerText)
                            Case XmlNodeName.IsPipingRuleChecked
                                _IsPipingRuleChecked = ConvertValue.ToBool(childElement.InnerText)
                            Case XmlNodeName.IsOutputCorrectionValue
                                _IsOutputCorrectionValue = ConvertValue.ToBool(childElement.InnerText)
                            Case XmlNodeName.IsometricDataCollection
                                ' Skipped in simple mode, matching SaveDocument, which does not
                                ' write this element then.
                                If Not RootConstants.IsSimpleMode Then
                                    _isometricDataCollection.LoadXml(childElement)
                                End If
                            Case XmlNodeName.InstrumentDiaglams
                                _instrumentDiagrams.LoadXml(childElement)
                        End Select
                    Next
                Case XmlNodeName.ControlConfigs
            End Select
        Next

        ' Activate raises ActiveTubingSystemChanged, whose handler sets _activeSystem. The
        ' RiseErrorChange call after the loop depends on that.
        If _tubingSystems.Count > 0 Then
            _tubingSystems.ItemAt(0).Activate()
        End If

        For Each ts As TubingSystem In _tubingSystems
            ConvertToNewVersion(ts)
            For Each idu As IndoorUnit In ts.IndoorUnits
                'Delete Comment model object is setnumber 
                For Each ownerComment As Comment In ts.Comments.Where(Function(cmnt) cmnt.OwnerObject IsNot Nothing AndAlso cmnt.OwnerObject.Equals(idu))
                    ' Comments owned by this indoor unit are detached from their parent shape when
                    ' that parent is tagged with an OU_ModelNumber comment.
                    Dim sdo As SdoShape = DirectCast(ownerComment.Shape, SdoShape).ParentShape
                    If sdo IsNot Nothing Then
                        Dim detailInfo As Comment = TryCast(sdo.Tag, Comment)
                        If detailInfo IsNot Nothing Then
                            Dim status As CommentStatusKeys = detailInfo.Status
                            If status = CommentStatusKeys.OU_ModelNumber Then
                                DirectCast(ownerComment.Shape, SdoShape).ParentShape = Nothing
                            End If
                        End If
                    End If
                Next
                ' Walks backwards so RemoveAt does not shift items not yet visited; with three
                ' accessories, removing index 2 still leaves 1 and 0 to check. Leak detectors,
                ' their interfaces and battery kits are dropped when CheckLeakDetectorOption fails
                ' for the room's EN378 requirement.
                For iAcs As Integer = idu.Accessories.Count - 1 To 0 Step -1
                    'delete Duplicate LeakDetectorOption Exit Diag
                    Dim fAcs As FixedIndoorUnit_Option = idu.Accessories(iAcs)
                    If fAcs.IsLeakDetector OrElse fAcs.IsLeakDetectorInterface OrElse fAcs.IsBatteryKit Then
                        If fAcs.CheckLeakDetectorOption(ts.NeedCheckEN378Safety(idu.Room)) = False Then
                            idu.Accessories.RemoveAt(iAcs)
                        End If
                    End If
                Next
            Next

            'Delete wire not search Floor 
            Dim controlWiresAddressFloor As New List(Of ControlWire)()

            ' Wires with a positive FloorKey that names no floor of this system are collected
            ' first and removed afterwards, so the wire list is not changed while it is being
            ' enumerated. A FloorKey of 0 or less is always kept.
            For Each cw As ControlWire In ts.ControlWires
                If cw.FloorKey > 0 AndAlso Not ts.Floors.Contains(cw.FloorKey) Then
                    controlWiresAddressFloor.Add(cw)
                End If
            Next

            For Each cw As ControlWire In controlWiresAddressFloor
                If cw.Shape IsNot Nothing Then
                    If ts.SdoPage.Shapes.Contains(cw.Shape) Then
                        ts.SdoPage.Shapes.Remove(cw.Shape)
                    End If
                    cw.Shape = Nothing
                End If
                ts.ControlWires.Remove(cw)
            Next

            Dim powerWaresAddressFloor As New List(Of PowerWire)()


            ' Same rule for power wires: collect the ones pointing at an absent floor, then remove
            ' them with their shapes.
            For Each pW As PowerWire In ts.PowerWires
                If pW.FloorKey > 0 AndAlso Not ts.Floors.Contains(pW.FloorKey) Then
                    powerWaresAddressFloor.Add(pW)
                End If
            Next

            For Each pW As PowerWire In powerWaresAddressFloor
                If pW.Shape IsNot Nothing Then
                    If ts.SdoPage.Shapes.Contains(pW.Shape) Then
                        ts.SdoPage.Shapes.Remove(pW.Shape)
                    End If
                    pW.Shape = Nothing
                End If
                ts.PowerWires.Remove(pW)
            Next


            ' Every OU_SetNumber comment is removed along with its shape and image shape. The
            ' query is copied into a list first because removing items changes ts.Comments, which
            ' the query reads lazily.
            Dim collectionSetnumberShape As IEnumerable(Of Comment) = ts.Comments.Where(Function(cmnt) cmnt.Status = CommentStatusKeys.OU_SetNumber)
            Dim listComment As New List(Of Comment)()
            listComment.AddRange(collectionSetnumberShape)
            For Each deltail As Comment In listComment
                ts.SdoPage.Shapes.Remove(deltail.Shape)
                SafelyRemoveShape(ts.SdoPage.Shapes, deltail.Shape)
                If deltail.ImageShape IsNot Nothing Then
                    SafelyRemoveShape(ts.SdoPage.Shapes, deltail.ImageShape)
                End If
                ts.Comments.Remove(deltail)
            Next

            Dim collectIdu As IEnumerable(Of IndoorUnit) = ts.IndoorUnits
            ' Only the first group-control header is considered. If it has a wireless receiver and
            ' a sender, every follower loses its sender. Otherwise a follower loses its sender
            ' only if it has no receiver of its own.
            Dim idu_Header As IndoorUnit = collectIdu.Where(Function(idu) idu IsNot Nothing AndAlso idu.GroupControl = GlobalModule.GroupControlStats.Header).FirstOrDefault()
            Dim idu_Follower As IEnumerable(Of IndoorUnit) = ts.IndoorUnits.Where(Function(idu) idu IsNot Nothing AndAlso idu.GroupControl = GlobalModule.GroupControlStats.Follwer)
            If idu_Header IsNot Nothing Then
                If idu_Header.HasWirelessReceiver AndAlso idu_Header.WirelessSender IsNot Nothing Then
                    For Each followerIdu As IndoorUnit In idu_Follower
                        followerIdu.WirelessSender = Nothing
                    Next
                Else
                    For Each followerIdu As IndoorUnit In idu_Follower
                        If followerIdu.HasWirelessReceiver = False AndAlso followerIdu.WirelessSender IsNot Nothing Then
                            followerIdu.WirelessSender = Nothing
                        End If
                    Next
                End If
            End If
            Dim listComment_Diff As New List(Of Comment)()
            ' cmentStat holds every defined CommentStatusKeys value, so the query selects
            ' ownerless comments with any defined status. An ownerless comment with an undefined
            ' numeric status is kept.
            Dim cmentStat As CommentStatusKeys() = DirectCast(System.Enum.GetValues(GetType(CommentStatusKeys)), CommentStatusKeys())
            Dim collectionShape_Diff As IEnumerable(Of Comment) = _
                From cmnt As Comment In ts.Comments
                Where cmnt.OwnerObject Is Nothing _
                    AndAlso cmentStat.Contains(cmnt.Status)
            For Each deltail As Comment In collectionShape_Diff
                listComment_Diff.Add(deltail)
            Next

            For Each deltailAll As Comment In listComment_Diff
                ' Each ownerless comment's shape and image shape are taken off the page before the
                ' comment itself is removed.
                If ts.SdoPage IsNot Nothing AndAlso ts.SdoPage.Shapes IsNot Nothing AndAlso ts.Comments IsNot Nothing Then
                    ts.SdoPage.Shapes.Remove(deltailAll.Shape)
                    If deltailAll.ImageShape IsNot Nothing Then
                        ts.SdoPage.Shapes.Remove(deltailAll.ImageShape)
                    End If
                    ts.Comments.Remove(deltailAll)
                End If
            Next
            ts.RefreshDrawArea()
            ' Each system starts at 100% zoom, scrolled to the origin.
            ts.SdoPage.SetZoom(100, New Point(0, 0))
            ts.SdoPage.Shapes.RefreshAll()


            ' Links resolve against the keys of the systems loaded above. A missing key leaves
            ' that link's TubingSystem unset, and EnumLinkedTubingSystems then ignores the link.
            For Each linkSys As LinkSystem In ts.LinkSystems
                If _tubingSystems.Contains(linkSys.TubingSystemKey) Then
                    linkSys.TubingSystem = _tubingSystems.Item(linkSys.TubingSystemKey)
                End If
            Next

            ' Calculation runs after connections and model numbers are refreshed, and the
            ' information layer is redrawn from its results.
            ts.Connection.RefreshConnections()
            ts.RefreshModelNumbers()

            ts.Drawing.RefreshControlWiringDecoration()
            ts.Drawing.UpdateSystemBorder()
            ts.Calculation()
            ts.Drawing.RefreshInformationLayer()

            DataCheck(ts)
        Next

        ' Error checking covers all systems once each has been recalculated. Link numbers are then
        ' recomputed from the resolved links.
        _tubingSystems.ErrorCheck()
        _activeSystem.RiseErrorChange()

        RefreshLinkSystemNumbers()

        If notExistTubingSystemNames.Count <> 0 Then
            Dim resource As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
            Dim concatSystemNames As String = String.Empty

            For Each systemName As String In notExistTubingSystemNames
                concatSystemNames = concatSystemNames & "'" & systemName & "'" & System.Environment.NewLine

            Next

            MessageBox.Show(String.Format(resource.GetString("D0001M0005"), concatSystemNames),
                Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)


        End If

        Return CBool(notExistTubingSystemNames.Count = 0)
    End Function

    ''' <summary>
    ''' Reassembles divided backgrounds whose original image is missing from the extracted
    ''' background folder. Index i pairs XML child i with background i, so this runs only when the
    ''' two counts match and the target folder exists. Each Items entry names a tile in the shape
    ''' image folder. The tiles are drawn onto a Width by Height canvas at their offsets, and the
    ''' canvas is saved into the collection's temporary folder as GetOriginImageFileName plus the
    ''' original extension.
    ''' </summary>
    Private Sub RemakeDevideBGToOriginalPictureFile(ByVal parent As XmlElement)
        Dim imageFolderPath As String = Path.Combine(_tempFolderPath, ImageFolderName)
        Dim bgFolderPath As String = Path.Combine(_tempFolderPath, BackgroundFolderName)
        Dim targetBgFolderPath As String = _backGroundCollection.TemporaryFolderPath.FullPath
        If Directory.Exists(targetBgFolderPath) AndAlso parent.ChildNodes.Count = _backGroundCollection.Count Then
            For i As Integer = 0 To _backGroundCollection.Count - 1
                Dim bg As BackGroundObject = _backGroundCollection.ItemAt(i)
                Dim element As XmlElement = DirectCast(parent.ChildNodes(i), XmlElement)

                Dim videBGpath As String = bgFolderPath & "\" & bg.OriginImageFileName
                If bg.OriginImageFileName <> "" AndAlso Not File.Exists(videBGpath) Then
                    Dim shapeElement As XmlElement = element("Shape")
                    If shapeElement IsNot Nothing Then
                        Dim divImage As XmlElement = shapeElement("DivideImage")
                        If divImage IsNot Nothing Then

                            Dim items As XmlElement = divImage("Items")
                            If items IsNot Nothing Then

                                Dim w As Integer = ConvertValue.ToInt(XmlTools.GetValue(divImage, "Width"))
                                Dim h As Integer = ConvertValue.ToInt(XmlTools.GetValue(divImage, "Height"))
                                Dim newBg As New Bitmap(w, h)
                                Dim g As Graphics = Graphics.FromImage(newBg)

                                For Each itemElement As XmlElement In items.ChildNodes
                                    Dim fileName As String = XmlTools.GetValue(itemElement, "ImageFileName")
                                    Dim imageFilePath As String = imageFolderPath & "\" & fileName
                                    ' Tiles whose path resolves outside the image folder, such as
                                    ' a name containing ..\, are skipped, as are tiles that do not
                                    ' exist.
                                    If IsPathInFolder(imageFolderPath, imageFilePath) AndAlso File.Exists(imageFilePath) Then
                                        Dim x As Integer = ConvertValue.ToInt(XmlTools.GetAttributeValue(itemElement, "OffsetX", 0))
                                        Dim y As Integer = ConvertValue.ToInt(XmlTools.GetAttributeValue(itemElement, "OffsetY", 0))
                                        Dim newImage As New Bitmap(imageFilePath)

                                        Dim offSetX As Integer = 0
                                        Dim offSetY As Integer = 0
                                        ' Offsets of 1024 or more are moved back by 8 pixels. A
                                        ' tile at OffsetX 2048 is drawn at x 2040; one at 512
                                        ' stays at 512.
                                        If x >= 1024 Then
                                            offSetX = 8
                                        End If
                                        If y >= 1024 Then
                                            offSetY = 8
                                        End If


                                        g.DrawImage(newImage, x - offSetX, y - offSetY)
                                        newImage.Dispose()
                                        newImage = Nothing

                                    End If
                                Next
                                Dim extension As String = Path.GetExtension(videBGpath)
                                Dim originFilePath As String = targetBgFolderPath & "\" & bg.GetOriginImageFileName & extension
                                ' The rebuilt image is written only if its name keeps it inside
                                ' the background temporary folder.
                                If IsPathInFolder(targetBgFolderPath, originFilePath) Then
                                    newBg.Save(originFilePath)
                                End If
                                g.Dispose()
                                newBg.Dispose()
                                g = Nothing
                                newBg = Nothing

                            End If
                        End If
                    End If

                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Resolves both paths to full form and compares prefixes, ignoring case. The base is
    ''' normalised to end in exactly one separator, so C:\tmp\img does not accept C:\tmp\img2\a.png.
    ''' Any path error gives False.
    ''' </summary>
    Private Shared Function IsPathInFolder(ByVal folderPath As String, ByVal targetPath As String) As Boolean
        Try
            Dim baseFull As String = Path.GetFullPath(folderPath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim targetFull As String = Path.GetFullPath(targetPath)
            Return targetFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function

#Region "Data Conversion"

    ''' <summary>
    ''' This method and DataCheck below have empty bodies; LoadDocument calls each once per system.
    ''' </summary>
    Private Sub ConvertToNewVersion(ByVal ts As TubingSystem)

    End Sub

    Private Sub DataCheck(ByVal ts As TubingSystem)

    End Sub



#End Region

    ''' <summary>
    ''' Serialises the document and writes it to filePath as a zip holding Data.xml and the image
    ''' folders. It returns False and shows a warning on failure. Only a success with
    ''' cancelAddHistry False changes FilePath, clears read-only, marks the document saved and
    ''' raises AddFileHistry.
    ''' </summary>
    Public Function SaveDocument(ByVal filePath As String, Optional ByVal cancelAddHistry As Boolean = False, Optional ByVal forUsePublic As Boolean = False) As Boolean
        Dim resource As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
        Dim ex As Exception = Nothing

        Dim oldCultureInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        ' Same fixed culture as Open, so values are formatted the way they will later be parsed.
        System.Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("ja-JP")

        Try
            ' Without a scratch folder nothing is written, and the call fails with a warning.
            Dim saveTemporaryFolder As TemporaryFile = _temporaryFiles.AddFolder()

            If saveTemporaryFolder IsNot Nothing Then

                ' XmlDocument を生成
                Dim xmlDoc As System.Xml.XmlDocument = XmlTools.CreateXmlDocument()

                Dim RootE As System.Xml.XmlElement = xmlDoc.CreateElement(FileTypes.RootName)
                xmlDoc.AppendChild(RootE)

                ' DataIDを追加
                Dim idAttribute As System.Xml.XmlAttribute = xmlDoc.CreateAttribute(FileTypes.IDName)
                idAttribute.Value = FileTypes.ID
                RootE.Attributes.Append(idAttribute)
                ' DataVerを追加
                Dim versionAttribute As System.Xml.XmlAttribute = xmlDoc.CreateAttribute(FileTypes.VersionName)
                versionAttribute.Value = FileTypes.Version
                RootE.Attributes.Append(versionAttribute)
                ' DataSetを追加
                Dim dataSetAttribute As System.Xml.XmlAttribute = xmlDoc.CreateAttribute(FileTypes.DataSetName)
                dataSetAttribute.Value = FileTypes.DataSet
                RootE.Attributes.Append(dataSetAttribute)
                ' Quatationフラグを追加
                Dim quatationOnlyAttribute As System.Xml.XmlAttribute = xmlDoc.CreateAttribute(FileTypes.IsQuatationOnlyModeName)
                ' Records the current user's mode, not the mode of the file that was opened.
                ' LoadFile checks this flag for quotation-only users.
                quatationOnlyAttribute.Value = CStr(RootConstants.IsQuotationOnlyUser)
                RootE.Attributes.Append(quatationOnlyAttribute)
                ' CarrierFileフラグを追加
                Dim carrierFileAttribute As System.Xml.XmlAttribute = xmlDoc.CreateAttribute(FileTypes.IsCarrierFile)
                carrierFileAttribute.Value = CStr(Document.IsCarrierFile)
                RootE.Attributes.Append(carrierFileAttribute)
                ' MasterDataVersionを追加
                Dim masterDataVerAttribute As System.Xml.XmlAttribute = xmlDoc.CreateAttribute(FileTypes.MasterDataVersionName)
                masterDataVerAttribute.Value = FixedDatas.MasterDataVersion
                RootE.Attributes.Append(masterDataVerAttribute)
                ' LastSavedAppVersionを追加 (このファイルを最後に保存したときのプログラムのバージョン)
                Dim lastSavedAppVersion As System.Xml.XmlAttribute = xmlDoc.CreateAttribute(FileTypes.LastSavedAppVersionName)
                lastSavedAppVersion.Value = My.Application.Info.Version.ToString()
                RootE.Attributes.Append(lastSavedAppVersion)
                'CreateAppVersionを追加 (このファイルを初めて作ったときのプログラムのバージョン)
                Dim createAppVersion As System.Xml.XmlAttribute = xmlDoc.CreateAttribute(FileTypes.CreateAppVersionName)
                ' Writes back the creation version kept from the opened file, or the running
                ' version for a new document.
                createAppVersion.Value = Me._createAppVer
                RootE.Attributes.Append(createAppVersion)
                ' Data コレクション ノードを作成
                Dim datas As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.Datas)


                ' The order of elements below is the order LoadDocument meets them. System must
                ' come before SystemDiagramPrintItem so that print details can be linked to loaded
                ' systems.
                Dim xeIndoorUnitGroups As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.IndoorUnitGroups)
                Me._indoorUnitGroups.AppendXml(xeIndoorUnitGroups)
                'Add xeIndoorUnitGroups in Datas
                XmlTools.AppendElementIsChild(datas, xeIndoorUnitGroups)


                Dim xeForDesignIndoorUnits As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.ForDesignIndoorUnit)
                For Each designUnit As IndoorUnit In Me._forDesignIndoorUnits
                    ' Each for-design unit gets its own unit element, which LoadDocument reads
                    ' back in order and numbers from 0.
                    Dim xeForDesignIndoorUnit As System.Xml.XmlElement = xmlDoc.CreateElement("unit")
                    xeForDesignIndoorUnits.AppendChild(xeForDesignIndoorUnit)
                    designUnit.AppendXml(xeForDesignIndoorUnit)
                Next
                'Add xeForDesignIndoorUnits in datas 
                XmlTools.AppendElementIsChild(datas, xeForDesignIndoorUnits)


                Dim xePrpperty As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.プロパティ)
                _properties.AppendXml(xePrpperty, forUsePublic)
                XmlTools.AppendElementIsChild(datas, xePrpperty)


                Dim xeTubingSystems As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.系統)
                _tubingSystems.DisposeDummySystemSave()

                _tubingSystems.AppendXml(xeTubingSystems)
                XmlTools.AppendElementIsChild(datas, xeTubingSystems)

                Dim xeSystemDiaglamPrintItem As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.系統図印刷項目)
                _printItems.AppendXml(xeSystemDiaglamPrintItem)
                XmlTools.AppendElementIsChild(datas, xeSystemDiaglamPrintItem)

                Dim xePrintSetting As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.印刷)
                _printSetting.AppendXml(xePrintSetting)
                XmlTools.AppendElementIsChild(datas, xePrintSetting)

                Dim xeUnitConfigs As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.UnitConfigs)
                _unitSetting.AppendXml(xeUnitConfigs)
                XmlTools.AppendElementIsChild(datas, xeUnitConfigs)

                Dim xeSPC As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.SPC)
                _seasonalPowerConsumption.AppendXml(xeSPC)
                XmlTools.AppendElementIsChild(datas, xeSPC)

                'Remove unused image files
                If Not forUsePublic Then
                    ' Images no longer used are pruned before the background folder is copied into
                    ' the archive.
                    _backGroundCollection.DeleteUnusedImages()
                End If
                'Save xeBackGroundCollection
                If Not forUsePublic Then
                    ' A public copy has no BackGroundCollection element at all and carries no
                    ' image folders.
                    Dim writeXmlIOArgs As New SdoWriteXmlIOArgs(saveTemporaryFolder.FullPath, Nothing)
                    Dim xeBackGroundCollection As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.BackGroundCollection)
                    _backGroundCollection.AppendXmlBgCollection(xeBackGroundCollection, writeXmlIOArgs)
                    XmlTools.AppendElementIsChild(datas, xeBackGroundCollection)
                    ' Background images are copied only when the collection reports some and its
                    ' temporary folder exists.
                    If _backGroundCollection.ExistBackgroundImage AndAlso _backGroundCollection.TemporaryFolderPath IsNot Nothing AndAlso Directory.Exists(_backGroundCollection.TemporaryFolderPath.FullPath) Then
                        'if exist backGroundTemporaryForlder , folder copy
                        Dim backGroundDestPath As String = Path.Combine(saveTemporaryFolder.FullPath, BackgroundFolderName)
                        CopyDirectory(_backGroundCollection.TemporaryFolderPath.FullPath, backGroundDestPath)

                    End If

                    If _ahuImages.SeveCheck() AndAlso _ahuImages.TempFolder IsNot Nothing AndAlso Directory.Exists(_ahuImages.TempFolder.FullPath) Then
                        Dim ahuDestPath As String = Path.Combine(saveTemporaryFolder.FullPath, AHUFolderName)
                        CopyDirectory(_ahuImages.TempFolder.FullPath, ahuDestPath)
                    End If

                    'save Instrumetdiag image file in zip file
                    If _instrumentDiagrams.Any() Then
                        ' Instrument-diagram images are copied only when diagrams exist and their
                        ' folder holds at least one file.
                        Dim instDiagmTempFolderPath As String = _instrumentDiagrams.ImageTemporary.FullPath
                        If Directory.Exists(instDiagmTempFolderPath) AndAlso Directory.GetFiles(instDiagmTempFolderPath, "*").Length > 0 Then
                            Dim instDiagmDestPath As String = Path.Combine(saveTemporaryFolder.FullPath, InstDiagImageFolderName)
                            CopyDirectory(instDiagmTempFolderPath, instDiagmDestPath)
                        End If

                    End If
                End If
                ' IsProMode and IsSMode are written only when True. IsSimpleMode is always
                ' written, so LoadDocument can tell a file saved outside simple mode from one
                ' saved in it.
                If RootConstants.IsProMode Then
                    Dim xeIsProMode As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.IsProMode)
                    xeIsProMode.InnerText = RootConstants.IsProMode.ToString()
                    XmlTools.AppendElementIsChild(datas, xeIsProMode)
                End If

                If RootConstants.IsSMode Then
                    Dim xeIsSMode As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.IsSMode)
                    xeIsSMode.InnerText = RootConstants.IsSMode.ToString()
                    XmlTools.AppendElementIsChild(datas, xeIsSMode)
                End If

                Dim xeIsSimpleMode As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.IsSimpleMode)
                xeIsSimpleMode.InnerText = RootConstants.IsSimpleMode.ToString()
                XmlTools.AppendElementIsChild(datas, xeIsSimpleMode)

                Dim xeSoftingLevel As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.Softing2Level)
                xeSoftingLevel.InnerText = _Softing2Level.ToString()
                XmlTools.AppendElementIsChild(datas, xeSoftingLevel)

                Dim xeIsPipingRuleChecked As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.IsPipingRuleChecked)
                xeIsPipingRuleChecked.InnerText = _IsPipingRuleChecked.ToString()
                XmlTools.AppendElementIsChild(datas, xeIsPipingRuleChecked)

                Dim xeIsCorrectionValueChecked As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.IsOutputCorrectionValue)
                xeIsCorrectionValueChecked.InnerText = _IsOutputCorrectionValue.ToString()
                XmlTools.AppendElementIsChild(datas, xeIsCorrectionValueChecked)

                Dim xeAgenumber As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.AgeNumber)
                ' Stored as the enum's integer, which LoadDocument reads back with
                ' Integer.TryParse.
                xeAgenumber.InnerText = CInt(_ageNumber).ToString()
                XmlTools.AppendElementIsChild(datas, xeAgenumber)

                If Not RootConstants.IsSimpleMode Then
                    Dim xeIsometricDataCollection As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.IsometricDataCollection)
                    _isometricDataCollection.AppendXml(xeIsometricDataCollection)
                    XmlTools.AppendElementIsChild(datas, xeIsometricDataCollection)
                End If

                Dim xeInstrument As System.Xml.XmlElement = xmlDoc.CreateElement(XmlNodeName.InstrumentDiaglams)

                _instrumentDiagrams.AppendXml(xeInstrument)
                XmlTools.AppendElementIsChild(datas, xeInstrument)

                '******** Data End ********
                XmlTools.AppendElementIsChild(RootE, datas)

                Dim xmlFileName As String = Path.Combine(saveTemporaryFolder.FullPath, XmlDataFileName)
                Try
                    ' Data.xml is saved in the scratch folder and also copied to filePath as plain
                    ' XML. Attributes are cleared and then restored so an existing read-only file
                    ' can be overwritten. SaveDocumentZip then replaces the file with the archive.
                    ' If zipping throws, filePath keeps the plain XML, which Open can still read,
                    ' but the call returns False.
                    xmlDoc.Save(xmlFileName)
                    If File.Exists(filePath) Then
                        Dim fileAttr As FileAttributes = File.GetAttributes(filePath)
                        File.SetAttributes(filePath, FileAttributes.Normal)
                        File.Copy(xmlFileName, filePath, True)
                        File.SetAttributes(filePath, fileAttr)
                    Else
                        File.Copy(xmlFileName, filePath, True)
                    End If

                    SaveDocumentZip(saveTemporaryFolder.FullPath, filePath)

                Catch ex2 As Exception
                    ex = ex2
                End Try

                ' A save with cancelAddHistry True (the Saved check, snapshots, backups and public
                ' copies) leaves FilePath, _fileReadOnly and _saved untouched.
                If ex Is Nothing AndAlso Not cancelAddHistry Then
                    Me.FilePath = filePath
                    _fileReadOnly = False
                    _saved = True
                    RaiseEvent AddFileHistry(Me, filePath)
                End If


                ' The scratch folder is released whether or not writing succeeded.
                If saveTemporaryFolder IsNot Nothing Then
                    saveTemporaryFolder.OwnerCollection.Remove(saveTemporaryFolder)
                    saveTemporaryFolder.Dispose()
                    saveTemporaryFolder = Nothing
                End If
            Else
                ex = New Exception(resource.GetString("D0001M0007"))
            End If

            If ex IsNot Nothing Then
                EndWaitCursor()
                MessageBox.Show(String.Format(resource.GetString("D0001M0006"), filePath, ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Finally
            System.Globalization.CultureInfo.CurrentCulture = oldCultureInfo
        End Try

        Return CBool(ex Is Nothing)
    End Function
    ''' <summary>
    ''' Zips sourceFolderPath into a temporary file, then copies it over destFilePath. Top-level
    ''' .xml files become root entries, and files in each subfolder keep their path relative to the
    ''' source folder. An existing destination must first open for read/write; its attributes are
    ''' saved, cleared for the copy and restored afterwards. Any failure is rethrown after the
    ''' temporary file is released.
    ''' </summary>
    Private Sub SaveDocumentZip(ByVal sourceFolderPath As String, ByVal destFilePath As String)
        Dim ex As Exception = Nothing
        Dim tempFile As TemporaryFile = _temporaryFiles.AddFile()
        If tempFile IsNot Nothing Then
            Dim zip As ZipArchive = Nothing
            Try
                ' Update mode lets entries be added to the reserved temporary file.
                zip = ZipFile.Open(tempFile.FullPath, ZipArchiveMode.Update)


                Dim saveFiles As String() = GetSaveFilePaths(sourceFolderPath)

                For Each saveFilePath As String In saveFiles
                    Dim name As String = Path.GetFileName(saveFilePath)
                    zip.CreateEntryFromFile(saveFilePath, name)
                Next

                Dim saveFolders As String() = GetSaveFolderPaths(sourceFolderPath)

                For Each folderPath As String In saveFolders
                    For Each childFilePath As String In IO.Directory.EnumerateFiles(folderPath, "*", IO.SearchOption.AllDirectories)
                        ' The relative name is the child path minus the source folder and its
                        ' separator. For source C:\T\F (6 characters) and child C:\T\F\Img\a.png
                        ' (16 characters), 16-6-1 = 9 characters remain, giving Img\a.png.
                        Dim fileNameLength As Integer = childFilePath.Length - sourceFolderPath.Length - 1
                        Dim name As String = childFilePath.Substring(childFilePath.Length - fileNameLength, fileNameLength)
                        zip.CreateEntryFromFile(childFilePath, name)
                    Next
                Next
            Catch ex2 As Exception
                ex = ex2
            End Try

            If zip IsNot Nothing Then
                Try
                    zip.Dispose()
                    zip = Nothing
                Catch
                End Try
            End If

            '既存ファイルを読み取り専用に変更していたら戻す
            Dim destAttributes As FileAttributes = FileAttributes.Normal

            '保存先ファイルが開けるか確認
            If ex Is Nothing Then
                Try
                    If File.Exists(destFilePath) Then
                        Try
                            ' A failed open, for example because the file is locked, aborts before
                            ' the destination is touched.
                            Dim fs As New FileStream(destFilePath, FileMode.Open, FileAccess.ReadWrite)
                            fs.Close()
                        Catch ex2 As Exception
                            ex = ex2
                        End Try

                        If ex Is Nothing Then
                            '既存ファイルの読み取り専用を解除してたら元に戻すので取得
                            destAttributes = File.GetAttributes(destFilePath)
                            ' Cleared so the copy can overwrite a read-only file. The attributes
                            ' saved just above are put back after the copy.
                            File.SetAttributes(destFilePath, FileAttributes.Normal)
                        End If
                    End If
                Catch
                End Try
            End If

            '保存
            If ex Is Nothing Then
                Try
                    File.Copy(tempFile.FullPath, destFilePath, True)
                Catch ex2 As Exception
                    ex = ex2
                End Try
            End If

            '属性復元
            If ex Is Nothing Then
                Try
                    File.SetAttributes(destFilePath, destAttributes)
                Catch
                End Try
            End If

            ' The temporary archive is released on every path before any error is rethrown.
            tempFile.OwnerCollection.Remove(tempFile)
            tempFile.Dispose()
        End If

        ' SaveDocument catches this and reports it.
        If ex IsNot Nothing Then
            Throw ex
        End If
    End Sub

    ''' <summary>
    ''' Only .xml files directly in the folder. Enumeration errors give an empty array.
    ''' </summary>
    Private Function GetSaveFilePaths(ByVal folderPath As String) As String()
        Dim filePaths As New List(Of String)

        Try
            For Each xmlFilePath As String In IO.Directory.EnumerateFiles(folderPath, "*.xml")
                filePaths.Add(xmlFilePath)
            Next
        Catch ex As Exception
        End Try

        Return filePaths.ToArray()
    End Function
    ''' <summary>
    ''' Immediate subdirectories only; SaveDocumentZip walks each one recursively.
    ''' </summary>
    Private Function GetSaveFolderPaths(ByVal folderPath As String) As String()
        Dim folderPaths As New List(Of String)

        For Each folder As String In Directory.GetDirectories(folderPath)
            folderPaths.Add(folder)
        Next

        Return folderPaths.ToArray()
    End Function

    ''' <summary>
    ''' Same as Close(True, Nothing): changes are saved before the document is disposed.
    ''' </summary>
    Public Function Close() As Boolean
        Return Close(True, Nothing)
    End Function

    ''' <summary>
    ''' Saves first when saveChanges is True and Saved reports changes. Reading Saved can itself run
    ''' a comparison save. A failed or cancelled save keeps the document open and returns False;
    ''' otherwise the document is disposed.
    ''' </summary>
    Public Function Close(ByVal saveChanges As Boolean, ByVal ownerForm As Form) As Boolean
        Dim success As Boolean = True

        If saveChanges AndAlso Not Saved Then
            success = Save()
        End If

        If success Then
            Dispose()
        End If

        Return success
    End Function

    Public ReadOnly Property Properties() As DocumentProperties
        Get
            Return _properties
        End Get
    End Property

    Public ReadOnly Property SeasonalPowerConsumption() As SeasonalPowerConsumption
        Get
            Return _seasonalPowerConsumption
        End Get
    End Property

    Public ReadOnly Property BackGroundCollection() As BackGroundCollection
        Get
            Return _backGroundCollection
        End Get
    End Property

    Public ReadOnly Property AHUImages() As AHUImages2
        Get
            Return _ahuImages
        End Get
    End Property

    Public ReadOnly Property IsometricDataCollection() As IsometricDataCollection
        Get
            Return _isometricDataCollection
        End Get
    End Property

    Public ReadOnly Property TubingSystems() As TubingSystems
        Get
            Return _tubingSystems
        End Get
    End Property

    ''' <summary>
    ''' Reads the active system from the collection, not from _activeSystem; the handler below keeps
    ''' the two in step.
    ''' </summary>
    Public ReadOnly Property ActiveSystem() As TubingSystem
        Get
            Return _tubingSystems.ActiveSystem
        End Get
    End Property

    Public ReadOnly Property SystemDiagramPrintItems() As SystemDiaglamPrintItems
        Get
            Return _printItems
        End Get
    End Property

    Public ReadOnly Property PrintSetting() As PrintSetting
        Get
            Return _printSetting
        End Get
    End Property
    'UnitSetting which in the Help/Setting
    Public ReadOnly Property UnitSetting() As UnitSetting
        Get
            Return _unitSetting
        End Get
    End Property

    Public ReadOnly Property GroupNumberManager() As DocumentGroupNumberManager
        Get
            Return _groupNumberManager
        End Get
    End Property

    Public Property PowerWiring() As Boolean
        Get
            Return _powerWiring
        End Get
        Set(ByVal value As Boolean)
            _powerWiring = value
        End Set
    End Property

    Private Sub buildingFloors_Changed(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Besides keeping the field current, the WithEvents assignment moves the SystemNameChanged
    ''' handler to the new active system.
    ''' </summary>
    Private Sub _tubingSystems_ActiveTubingSystemChanged(ByVal newActiveSystem As TubingSystem) Handles _tubingSystems.ActiveTubingSystemChanged
        _activeSystem = newActiveSystem
    End Sub

    ''' <summary>
    ''' Numbers outdoor units with UnitNumber 1 across each linked group. For every system, the
    ''' whole group is rebuilt and sorted by IndexOf. In a group of two or more, those units get
    ''' SystemAddress 1, 2 and so on in system order; in a lone system they get 0. For example,
    ''' systems at index 0 and 3 linked, each with one such unit, get 1 and 2.
    ''' </summary>
    Public Sub RefreshSystemAddress()
        For Each linkedSystems As TubingSystem In _tubingSystems
            Dim systemList As New System.Collections.Generic.SortedList(Of Integer, TubingSystem)
            systemList.Add(linkedSystems.IndexOf, linkedSystems)
            EnumLinkedTubingSystems(systemList)

            ' A group is renumbered once for each member, with the same result each time because
            ' the SortedList order is fixed.
            If systemList.Count >= 2 Then
                Dim systemAddress As Integer = 1

                For Each ts As TubingSystem In systemList.Values
                    For Each ou As OutdoorUnit In ts.OutdoorUnits
                        If ou.UnitNumber = 1 Then
                            ou.Address.SystemAddress = CStr(systemAddress)
                            systemAddress += 1
                        End If
                    Next
                Next
            Else
                For Each ou As OutdoorUnit In linkedSystems.OutdoorUnits
                    If ou.UnitNumber = 1 Then
                        ou.Address.SystemAddress = CStr(0)
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gives each linked group of two or more systems a shared number from 1 upward, in the order
    ''' of each group's first system. Lone systems keep 0. For example, A–B linked, C alone and D–E
    ''' linked gives 1, 1, 0, 2, 2.
    ''' </summary>
    Public Sub RefreshLinkSystemNumbers()
        Dim linkSystemNumber As Integer = 1

        For Each ts As TubingSystem In _tubingSystems
            ' Reset first, so the 0 test below marks systems not yet placed in a group.
            ts.LinkSystemNumber = 0
        Next

        For Each ts As TubingSystem In _tubingSystems

            ' Systems already numbered in an earlier group are skipped. A lone system stays 0, but
            ' this loop visits it only once.
            If ts.LinkSystemNumber = 0 Then
                Dim systemList As SortedList(Of Integer, TubingSystem) = New SortedList(Of Integer, TubingSystem)

                systemList.Add(ts.IndexOf, ts)
                EnumLinkedTubingSystems(systemList)

                If systemList.Count >= 2 Then
                    For Each linkedTubingSystem As TubingSystem In systemList.Values
                        linkedTubingSystem.LinkSystemNumber = linkSystemNumber
                    Next

                    linkSystemNumber += 1
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Grows tsList, keyed by IndexOf, to every system reachable through links in either direction.
    ''' It returns at once when the list already holds every system.
    ''' </summary>
    Private Sub EnumLinkedTubingSystems(ByVal tsList As SortedList(Of Integer, TubingSystem))
        If _tubingSystems.Count <> tsList.Count Then
            Dim linked As Boolean = False
            Dim findNewSystem As Boolean = False

            ' Follows forward links until a full pass adds nothing. Links whose target is
            ' unresolved are ignored.
            Do
                findNewSystem = False

                For Each systemKey As TubingSystem In tsList.Values
                    For Each linkedSystem As LinkSystem In systemKey.LinkSystems
                        If linkedSystem.TubingSystem IsNot Nothing AndAlso Not tsList.ContainsValue(linkedSystem.TubingSystem) Then
                            tsList.Add(linkedSystem.TubingSystem.IndexOf, linkedSystem.TubingSystem)
                            findNewSystem = True
                            linked = True
                            ' Adding to tsList invalidates the enumeration of its Values, so both
                            ' loops exit and the Do loop rescans from the start.
                            Exit For
                        End If
                    Next

                    If findNewSystem Then
                        Exit For
                    End If
                Next
            Loop While findNewSystem

            ' Adds systems that link into the group even though the group does not link back to
            ' them.
            For Each system1 As TubingSystem In _tubingSystems
                If Not tsList.ContainsValue(system1) Then
                    For Each linkedSystem As LinkSystem In system1.LinkSystems
                        If tsList.ContainsValue(linkedSystem.TubingSystem) Then
                            tsList.Add(system1.IndexOf, system1)
                            linked = True
                            Exit For
                        End If
                    Next
                End If
            Next

            ' Recursion repeats both passes while anything new was added, so links that reach the
            ' group only through a newly added system are also followed.
            If linked Then
                EnumLinkedTubingSystems(tsList)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renames print items that mention the old name and include the active system among their
    ''' details.
    ''' </summary>
    Private Sub _activeSystem_SystemNameChanged(ByVal newName As String, ByVal oldName As String) Handles _activeSystem.SystemNameChanged
        For Each item As SystemDiaglamPrintItem In SystemDiagramPrintItems
            If item.Text.IndexOf(oldName) >= 0 Then
                Dim numStr As String = ""
                If item.Text.Length > item.Text.IndexOf(oldName) + oldName.Length Then
                    numStr = item.Text.Substring(item.Text.IndexOf(oldName) + oldName.Length, 1)
                End If
                ' The character right after the first occurrence must not be a digit. Renaming S1
                ' to A turns S1 plan into A plan but leaves S12 alone. Replace then changes every
                ' occurrence in the text.
                If numStr = "" OrElse Not IsNumeric(numStr) Then
                    Dim include As Boolean = False
                    For Each detail As PrintItemDetail In item.Details
                        If detail.TubingSystem Is _activeSystem Then
                            include = True
                            Exit For
                        End If

                    Next
                    If include Then
                        item.Text = item.Text.Replace(oldName, newName)
                    End If

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mixed frequency is always usable; 50 Hz or 60 Hz only when it matches the project's cycle
    ''' setting.
    ''' </summary>
    Public Function UsableCycle(ByVal key As GlobalModule.FrequencyKeys) As Boolean
        Dim usable As Boolean = False
        If key = GlobalModule.FrequencyKeys._Mix Then
            usable = True
        ElseIf key = GlobalModule.FrequencyKeys.Hz50 AndAlso _properties.Cycle = CycleKeys.Hz50 Then
            usable = True
        ElseIf key = GlobalModule.FrequencyKeys.Hz60 AndAlso _properties.Cycle = CycleKeys.Hz60 Then
            usable = True
        End If
        Return usable
    End Function

    ''' <summary>
    ''' if directory does not exist, will makeDir
    ''' </summary>
    ''' <param name="sourceDirName"></param>
    ''' <param name="destDirName"></param>
    Public Shared Sub CopyDirectory(ByVal sourceDirName As String, ByVal destDirName As String)

        ' A new destination folder takes the source folder's attributes; an existing one keeps its
        ' own. Files are copied with overwrite and subfolders recurse, so the whole tree is merged
        ' into the destination.
        If Not Directory.Exists(destDirName) Then
            Directory.CreateDirectory(destDirName)
            File.SetAttributes(destDirName, File.GetAttributes(sourceDirName))
        End If

        ' Ensures a trailing separator so file and folder names can be appended directly.
        If destDirName(destDirName.Length - 1) <> Path.DirectorySeparatorChar Then destDirName = destDirName & Path.DirectorySeparatorChar

        Dim fileName As String
        For Each fileName In Directory.GetFiles(sourceDirName)
            File.Copy(fileName, destDirName & Path.GetFileName(fileName), True)
        Next
        Dim pathName As String
        For Each pathName In Directory.GetDirectories(sourceDirName)
            CopyDirectory(pathName, destDirName & Path.GetFileName(pathName))
        Next

    End Sub

    ''' <summary>
    ''' Maps the number of fan speeds a master unit supports to the project default it may use. 1
    ''' forces High. 2 keeps the default only when it is High or Low. 3 replaces MediumPlus or
    ''' LowPlus with High. 5 keeps any default, and any other count gives High. For example, count 2
    ''' with default Medium gives High.
    ''' </summary>
    Public Function GetProjectDefaultFanSpeed(ByVal masterFanSpeeds As Integer) As GlobalModule.FanSpeeds
        Dim projectFanSpeed As GlobalModule.FanSpeeds = GlobalModule.FanSpeeds.High
        Select Case masterFanSpeeds
            Case 1 'supports High only
                projectFanSpeed = GlobalModule.FanSpeeds.High
            Case 2 ' supports High and Low
                Select Case Properties.DefaultFanSpeed
                    Case GlobalModule.FanSpeeds.High, GlobalModule.FanSpeeds.Low
                        projectFanSpeed = Properties.DefaultFanSpeed
                    Case Else
                        projectFanSpeed = GlobalModule.FanSpeeds.High
                End Select
            Case 3 'supports 3 or 2 kind fan speeds.
                Select Case Properties.DefaultFanSpeed
                    Case GlobalModule.FanSpeeds.MediumPlus, GlobalModule.FanSpeeds.LowPlus
                        projectFanSpeed = GlobalModule.FanSpeeds.High
                    Case Else
                        projectFanSpeed = Properties.DefaultFanSpeed
                End Select
            Case 5 'Support All kind of fan speeds
                projectFanSpeed = Properties.DefaultFanSpeed
            Case Else
                projectFanSpeed = GlobalModule.FanSpeeds.High
        End Select

        Return projectFanSpeed
    End Function
End Class
