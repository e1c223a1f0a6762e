' Holds the application's master data in module-wide fields and manages the versioned master-data
' folders those fields are read from. A version folder is a subfolder whose own name parses as a
' System.Version. getDataPath picks one folder by comparing the required application version in
' its 00_Region_Model.XML with the running product version, and by the production/test flags in
' DataTypeList. The GetMaterXML functions read that folder's XML files into DataSets named after
' each file. LoadFrst takes a named system mutex, fills the first tables and restores culture and
' mutex. DeleteOldMasterData removes every version folder missing from the list
' GetDontDeleteFilesPath builds, and does nothing when that list is empty.
Imports System.IO
Imports System.Xml.Serialization
Imports ST.Common.AppDeclare
Imports VALVIRIO.SystemDrawing.Model.InfraredMultipurposeSystem
Imports VALVIRIO.SystemDrawing.Model.LargeCentralControlSystem

''' <summary>固定情報(マスタデータ)の読込クラス</summary>
''' <remarks></remarks>
<Serializable()>
Partial Public Module FixedDatas

    ''' <summary>
    ''' Module-level fields form one store shared by the whole process: every reader sees the same
    ''' instances, so reassigning a field replaces that table for all callers at once.
    ''' </summary>
    Public SystemDivisions As FixedSystemDivisions
    Public OutdoorUnits As FixedOutdoorUnits
    Public ActualCapacityCalculations As FixedActualCapacityCalculations
    Public IndoorUnitDivisions As FixedIndoorUnitDivisions
    Public IndoorUnits As FixedIndoorUnits
    Public DuctCalclationFactors As FixedDuctCalclationFactors
    Public DXKit_Details As FixedDXKit_Details
    Public LC_Details As FixedLC_Details
    Public LCDetails_JP As FixedLCDetails_JP
    Public LCunit_Properties As FixedLCunit_Properties
    Public IMS_Combinations As FixedIMS_Combinations
    Public IMS_OuProperties As FixedIMS_OuProperties
    Public IMS_IuProperties As FixedIMS_IuProperties
    Public VentilatorDivisions As FixedVentilatorDivisions
    Public Ventilators As FixedVentilators
    Public ERVKitDivisions As FixedERVKitDivisions
    Public ERVKits As FixedERVKits
    Public TotalHeatExchangeUnits As FixedTotalHeatExchangeUnits
    Public Branches As FixedBranches
    Public HeaderBranches As FixedHeaderBranches
    Public FlowSelectors As FixedFlowSelectors
    Public PMVKitDivisions As FixedPMVKitDivisions
    Public PMVKits As FixedPMVKits
    Public ShutoffValves As FixedShutoffValves
    Public ErrorCheckItems As FixedErrorCheckItems
    Public LimitValues As FixedLimitValues
    Public ControllerLimits As FixedControllerLimits
    Public FlexAirConditionRanges As FixedFlexAirConditionRanges
    ''' <summary>
    ''' LoadFrst loads these keyed tables. ResetLanguageText walks DefaultValues.Values, so
    ''' DefaultValues must be loaded before any language switch.
    ''' </summary>
    Public Region_ModelEnums As SortedDictionary(Of Integer, FixedRegion_ModelEnum) = Nothing
    Public CategoriesEnum As SortedDictionary(Of Integer, FixedCategoriesEnum) = Nothing
    Public DefaultValues As SortedDictionary(Of Integer, FixedDefaultValue) = Nothing
    Public GasTypes As System.Collections.Specialized.NameValueCollection = Nothing
    Public RemoteControllersOld As System.Collections.Specialized.NameValueCollection = Nothing
    Public RemoteControllersOld2 As FixedControllers = Nothing
    Public RemoteControllers As FixedRemoteControllers = Nothing
    Public CentralControllers As FixedCentralControllers = Nothing
    Public OutdoorUnit_Options As FixedOutdoorUnit_Options = Nothing
    Public OutdoorUnit_Options2 As FixedOutdoorUnit_Options2 = Nothing
    Public IndoorUnit_Options As FixedIndoorUnit_Options = Nothing
    Public OutdoorUnitProperties2 As FixedOutdoorUnitProperties2 = Nothing
    Public IndoorUnitProperties2 As FixedIndoorUnitProperties2 = Nothing
    Public Text_Dictionary As SortedDictionary(Of Integer, FixedText_DictionaryItem) = Nothing
    Public ListViewOrders As FixedListViewOrders = Nothing
    Public LeakDetectorIFs As FixedLeakDetectorIFs = Nothing
    Public Piping_OutdoorunitConnects As SortedDictionary(Of Integer, FixedPipingBase) = Nothing
    Public Piping_BetweenOutdoorunits As SortedDictionary(Of Integer, FixedPipingBase) = Nothing
    Public Piping_Mainpipe As SortedDictionary(Of Integer, FixedPipingBase) = Nothing
    Public Piping_BranchToBranch As SortedDictionary(Of Integer, FixedPipingBase) = Nothing
    Public Piping_IndoorunitConnect As SortedDictionary(Of Integer, FixedPiping_IndoorunitConnect) = Nothing
    Public Piping_IMS As SortedDictionary(Of Integer, FixedPiping_IMS) = Nothing
    ''' <summary>
    ''' Unlike the piping tables around it, this is a plain Dictionary, so enumerating it does not
    ''' follow key order.
    ''' </summary>
    Public Piping_AdditionalRefs As Dictionary(Of Integer, FixedPiping_AdditionalRef) = Nothing
    Public Piping_Diameters As SortedDictionary(Of Integer, FixedPiping_Diameter) = Nothing
    Public Piping_DxValveConnect As SortedDictionary(Of Integer, FixedPipingBase) = Nothing
    Public Piping_DxBranchToBranch As SortedDictionary(Of Integer, FixedPipingBase) = Nothing
    Public Piping_OutdoorunitConnects_kW As SortedDictionary(Of Integer, FixedPipingBase) = Nothing
    Public Piping_BetweenOutdoorunits_kW As SortedDictionary(Of Integer, FixedPipingBase) = Nothing
    Public Piping_Mainpipe_kW As SortedDictionary(Of Integer, FixedPipingBase) = Nothing
    Public Piping_BranchToBranch_kW As SortedDictionary(Of Integer, FixedPipingBase) = Nothing
    Public Piping_IndoorunitConnect_Rank As SortedDictionary(Of Integer, FixedPiping_IndoorunitConnect) = Nothing
    Public IndoorUnitsAddRefs As SortedDictionary(Of Integer, FixedIndoorUnitsAddRef) = Nothing
    Public PowerSupplyTable As SortedDictionary(Of String, FixedPowerSupplyTableItem) = Nothing
    Public PowerSupplyWireCrossSection As SortedDictionary(Of Integer, Double) = Nothing
    Public PowerSupplyBreakerCompressorCapacity As SortedDictionary(Of Integer, Double) = Nothing
    Public PowerSupplyBreakerCapacity As SortedDictionary(Of Integer, FixedPowerSupplyBreakerCapacity) = Nothing
    Public PowerSupplyELBCompressorCapacity As SortedDictionary(Of Integer, Double) = Nothing
    Public PowerSupplyELBCapacity As SortedDictionary(Of Integer, FixedPowerSupplyELBCapacity) = Nothing
    Public PowerSupplyELBLeakCurrent As SortedDictionary(Of Integer, FixedPowerSupplyELBLeakCurrent) = Nothing
    ''' <summary>
    ''' Keyed by the LengthCheckValueKeys enum, with each value stored as a string.
    ''' </summary>
    Public LengthCheckValues As Dictionary(Of LengthCheckValueKeys, String) = Nothing
    Public WiringInforMations As FixedWiringInformations = Nothing
    Public TubeMarks As FixedTubeMarks = Nothing
    Public MaxAndChargelessLength As FixedMaxAndChargelessLength = Nothing
    Public CoolCapacityDecreaseCoefs As FixedCoolCapacityDecreaseCoefs = Nothing
    ''' <summary>
    ''' The version strings start empty. LoadFrst fills MasterDataVersion and
    ''' RequireApplicationVersion from the Version_Information table of the region model file.
    ''' </summary>
    Public DataVersion As String = ""
    Public MasterDataVersion As String = ""
    Public RequireApplicationVersion As String = ""
    Public SystemDrawingDescription As String = ""
    Public FloorDrawingDescription As String = ""
    ''' <summary>
    ''' LoadFrst sets this from its argument before it reads any master table.
    ''' </summary>
    Public Application_StartupPath As String = ""
    Public WeatherData As FixedWeatherData = Nothing
    Public FreeCombiProperties As FixedFreeCombiProperties = Nothing
    Public SEER_IndoorGroup As FixedSEER_IndoorGroups = Nothing
    Public SEER_SCOP_Data As FixedSEER_SCOP_Datas = Nothing
    Public PartLoadTable As FixedPartLoadTables = Nothing
    Public PerformanceData As FixedPerformanceDatas = Nothing
    Public PressureLosts As FixedPressureLosts = Nothing
    Public FreeCombiPresets As FixedFreeCombiPresets = Nothing
    Public LargePACDetails As FixedLargePACDetails = Nothing

    ''' <summary>各マスタデータの表示テキストを指定言語に切り替えます</summary>
    ''' <param name="lang"></param>
    Public Sub ResetLanguageText(ByVal lang As GlobalModule.LanguageKeys)

        ' Each loop passes the language to the SetLanguageText of every entry; the two
        ' SortedDictionary tables are walked through .Values. Every collection used here must
        ' already be assigned. If one is still Nothing, its For Each throws, and the entries of
        ' all later loops keep their old language.
        For Each defaultValue As FixedDefaultValue In DefaultValues.Values
            defaultValue.SetLanguageText(lang)
        Next
        For Each systemDivision As FixedSystemDivision In SystemDivisions
            systemDivision.SetLanguageText(lang)
        Next
        For Each indoorUnitDivision As FixedIndoorUnitDivision In IndoorUnitDivisions
            indoorUnitDivision.SetLanguageText(lang)
        Next
        For Each ventilatorDivision As FixedVentilatorDivision In VentilatorDivisions
            ventilatorDivision.SetLanguageText(lang)
        Next
        For Each remoteController As FixedRemoteController In RemoteControllers
            remoteController.SetLanguageText(lang)
        Next
        For Each centralController As FixedCentralController In CentralControllers
            centralController.SetLanguageText(lang)
        Next
        For Each indoorUnitOption As FixedIndoorUnit_Option In IndoorUnit_Options
            indoorUnitOption.SetLanguageText(lang)
        Next
        For Each outdoorUnitOption As FixedOutdoorUnit_Option In OutdoorUnit_Options
            outdoorUnitOption.SetLanguageText(lang)
        Next
        For Each outdoorUnitOption2 As FixedOutdoorUnit_Option2 In OutdoorUnit_Options2
            outdoorUnitOption2.SetLanguageText(lang)
        Next
        For Each pipingDiameter As FixedPiping_Diameter In Piping_Diameters.Values
            pipingDiameter.SetLanguageText(lang)
        Next
        For Each branch As FixedBranch In Branches
            branch.SetLanguageText(lang)
        Next
        For Each headerBranch As FixedHeaderBranch In HeaderBranches
            headerBranch.SetLanguageText(lang)
        Next
        For Each flowSelector As FixedFlowSelector In FlowSelectors
            flowSelector.SetLanguageText(lang)
        Next
        For Each pmvKit As FixedPMVKit In PMVKits
            pmvKit.SetLanguageText(lang)
        Next
        For Each pmvKitDivision As FixedPMVKitDivision In PMVKitDivisions
            pmvKitDivision.SetLanguageText(lang)
        Next
        For Each shutoffValve As FixedShutoffValve In ShutoffValves
            shutoffValve.SetLanguageText(lang)
        Next
        For Each leakDetectorIF As FixedLeakDetectorIF In LeakDetectorIFs
            leakDetectorIF.SetLanguageText(lang)
        Next
        For Each listViewOrder As FixedListViewOrder In ListViewOrders
            listViewOrder.SetLanguageText(lang)
        Next
        For Each errorCheckItem As FixedErrorCheckItem In ErrorCheckItems
            errorCheckItem.SetLanguageText(lang)
        Next

    End Sub

    ''' <summary>風量の名称IDを取得します</summary>
    ''' <param name="fanSpeed"></param>
    ''' <param name="spdNumber"></param>
    ''' <returns></returns>
    Public Function GetFanSpdNameID(ByVal fanSpeed As GlobalModule.FanSpeeds, Optional ByVal spdNumber As Integer = 0) As String

        ' The result stays empty when fanSpeed is zero. It also stays empty for any spdNumber and
        ' fanSpeed pair the Select blocks do not cover, such as spdNumber 2 with Medium, or
        ' spdNumber 1 or 4 with any speed.
        Dim nameID As String = String.Empty
        If fanSpeed = 0 Then
            Return nameID
        End If

        If spdNumber = 0 Then
            ' With spdNumber 0 the ID is computed from the enum value: the value plus 258, padded
            ' to four digits and appended to the fixed prefix. A fanSpeed whose value is 1 gives
            ' 259, and so "DO005O0259".
            Dim spdNo As String = String.Format("{0:D4}", 258 + CInt(fanSpeed))
            nameID = String.Format("DO005O{0}", spdNo)
        Else
            Dim highID As String = "DO005O0264"
            Dim middleID As String = String.Empty
            ' Only the middle ID depends on the UI language; the high and low IDs are fixed.
            If GlobalModule.IsJapanLanguage() Then
                middleID = "DO005O0261"
            Else
                middleID = "DO005O0259"
            End If
            Dim lowID As String = "DO005O0263"
            ' For spdNumber 2, High maps to the middle ID rather than the high one, so a two-speed
            ' unit reads middle and low. Only spdNumber 3 uses all three IDs.
            Select Case spdNumber
                Case 2
                    Select Case fanSpeed
                        Case GlobalModule.FanSpeeds.High
                            nameID = middleID
                        Case GlobalModule.FanSpeeds.Low
                            nameID = lowID
                    End Select
                Case 3
                    Select Case fanSpeed
                        Case GlobalModule.FanSpeeds.High
                            nameID = highID
                        Case GlobalModule.FanSpeeds.Medium
                            nameID = middleID
                        Case GlobalModule.FanSpeeds.Low
                            nameID = lowID
                    End Select
            End Select
        End If

        Return nameID

    End Function

    ''' <summary>読込対象のデータ種別</summary>
    Public Property TargetDataType As DataType = DataType.Production

    ''' <summary>バージョンフォルダ名ごとのデータ種別(True:本番)</summary>
    Public Property DataTypeList As Dictionary(Of String, Boolean) = New Dictionary(Of String, Boolean)

    ''' <summary>
    ''' Returns the version folder to load from masterDir. Candidates are subfolders at any depth
    ''' whose own name parses as a Version, ordered by VersionComparer. The first folder in that
    ''' order that passes every check below is returned. An empty string is returned only when no
    ''' candidate exists.
    ''' </summary>
    Private Function getDataPath(ByVal masterDir As String, ByVal targetDataType As DataType, Optional ByVal checkAppVer As Boolean = True) As String

        ' Directory.GetDirectories throws if masterDir does not exist. An existing folder with no
        ' subfolders gives an empty array and so an empty result.
        Dim verPaths() As String = System.IO.Directory.GetDirectories(masterDir, "*", System.IO.SearchOption.AllDirectories)
        If verPaths.Count <= 0 Then
            Return ""
        End If
        Dim pathList(verPaths.Count - 1) As String
        Dim pathCount As Integer = 0
        For Each verPath As String In verPaths
            Try
                ' Building the Version is the filter. A name that cannot be parsed throws, the
                ' empty Catch drops it, and its slot in pathList stays unused.
                Dim trVer As New Version(System.IO.Path.GetFileName(verPath))
                pathList(pathCount) = verPath
                pathCount += 1
            Catch ex As Exception
            End Try
        Next
        If pathCount <= 0 Then
            Return ""
        End If
        ' The array is cut down to the parsed entries, so the sort never meets Nothing slots left
        ' in pathList.
        ReDim verPaths(pathCount - 1)
        Array.Copy(pathList, verPaths, pathCount)

        Array.Sort(verPaths, New VersionComparer())
        Dim currentVer As New Version(System.Windows.Forms.Application.ProductVersion.ToString)
        currentVer = New Version(currentVer.Major, currentVer.Minor, currentVer.Build)
        For Each verPath As String In verPaths
            Dim reqAppVer As String = getReqAppVersion(verPath)
            ' The loop never picks a folder whose region model file, table, row or column gives no
            ' required application version.
            If Not String.IsNullOrEmpty(reqAppVer) Then
                If checkAppVer Then
                    Dim tempVer As New Version(reqAppVer)
                    tempVer = New Version(tempVer.Major, tempVer.Minor, tempVer.Build)
                    If currentVer.CompareTo(tempVer) < 0 Then
                        Continue For
                    End If
                End If

                ' DataType.All, or an empty DataTypeList, accepts the first compatible folder.
                ' Otherwise the folder name must be a key in DataTypeList: Production needs True,
                ' Test needs False, and unlisted folders are passed over.
                If targetDataType = DataType.All OrElse FixedDatas.DataTypeList.Count <= 0 Then
                    Return verPath
                Else
                    Dim verName As String = System.IO.Path.GetFileName(verPath)
                    If DataTypeList.ContainsKey(verName) Then
                        Select Case targetDataType
                            Case DataType.Production
                                If DataTypeList(verName) Then
                                    Return verPath
                                End If
                            Case DataType.Test
                                If Not DataTypeList(verName) Then
                                    Return verPath
                                End If
                        End Select
                    End If
                End If

            End If
        Next

        ' When no folder passes, the first folder in sorted order is returned anyway, even if it
        ' needs a newer application or has the wrong data type.
        Return verPaths(0)

    End Function


    ''' <summary>
    ''' 最新のマスターデータのバージョンを取得します
    ''' </summary>
    ''' <param name="masterDir"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLatestVersion(ByVal masterDir As String, ByVal targetDataType As DataType) As String

        ' Passes checkAppVer False, so folders that need a newer application still qualify, while
        ' the data-type rules and the fallback still apply. An empty path fails Directory.Exists,
        ' and the result is then "".
        Dim newVerPath As String = getDataPath(masterDir, targetDataType, False)
        If Directory.Exists(newVerPath) Then
            Return System.IO.Path.GetFileName(newVerPath)
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' 必要アプリケーションバージョンを取得します
    ''' </summary>
    ''' <param name="masterFolder"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getReqAppVersion(masterFolder As String) As String

        ' Only the top level of masterFolder is searched for the region model file, and only the
        ' first match is read.
        Const _File As String = "00_Region_Model.XML"
        Const _Infos As String = "Version_Information"
        Const _ReqAppVer As String = "RequireApplicationVersion"

        Dim vFiles() As String = System.IO.Directory.GetFiles(masterFolder, _File)
        If vFiles.Count <= 0 Then
            Return ""
        End If

        Dim vDs As New DataSet
        ' XmlReadMode.Auto builds the tables from the file's own content, so Version_Information
        ' exists only when the file supplies it.
        vDs.ReadXml(vFiles(0), XmlReadMode.Auto)
        If Not vDs.Tables.Contains(_Infos) Then
            Return ""
        End If
        Dim verDt As DataTable = vDs.Tables(_Infos)
        If verDt.Rows.Count <= 0 Then
            Return ""
        End If
        ' The result is an empty string when the column is missing. Otherwise the value of row 0
        ' is converted to String.
        Dim weathers As String = ""
        If verDt.Columns.Contains(_ReqAppVer) Then
            weathers = verDt.Rows(0).Item(_ReqAppVer)
        End If
        verDt.Dispose()
        vDs.Dispose()

        Return weathers

    End Function

    ''' <summary>
    ''' 初回起動時に読込を行うマスターデータ
    ''' </summary>
    ''' <returns></returns>
    Public Function GetMaterXMLFirst() As List(Of DataSet)

        Dim vDss As New List(Of DataSet)

        ' The master directory is built from the local application data folder, the company,
        ' series and user-data constants, the enum name of FirstRegions.jpn and the master data
        ' directory constant. getDataPath then chooses the version folder for the current
        ' TargetDataType.
        Dim newVerPath As String = getDataPath(IO.Path.Combine(IO.Path.Combine(IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Constants.CompanyName, Constants.ApplicationSeriesName, Constants.UserDataDirectory), System.Enum.GetName(GetType(FirstRegions), FirstRegions.jpn)), Constants.MasterDataDirectory), _TargetDataType)
        If Directory.Exists(newVerPath) Then
            ' Only the region model file is read at this first stage. The list comes back empty
            ' when no chosen folder exists.
            Dim VfileNames() As String = Directory.GetFiles(newVerPath, "00_Region_Model.XML")
            For Each fileName As String In VfileNames
                Dim vDs As New DataSet
                vDs.ReadXml(fileName, XmlReadMode.Auto)
                ' DataSetName becomes the file name without extension. LoadFrst later passes that
                ' same name, "00_Region_Model", when reading values.
                vDs.DataSetName = IO.Path.GetFileNameWithoutExtension(fileName)
                vDss.Add(vDs)
            Next fileName
        End If

        Return vDss

    End Function


    ''' <summary>
    ''' アプリケーション起動時に読込を行うマスターデータ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMaterXMLData() As List(Of DataSet)

        Dim vDss As New List(Of DataSet)

        ' The folder is chosen the same way as in GetMaterXMLFirst, but here every .XML file in it
        ' is read, one DataSet per file, each named after its file.
        Dim newVerPath As String = getDataPath(IO.Path.Combine(IO.Path.Combine(IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Constants.CompanyName, Constants.ApplicationSeriesName, Constants.UserDataDirectory), System.Enum.GetName(GetType(FirstRegions), FirstRegions.jpn)), Constants.MasterDataDirectory), _TargetDataType)
        If Directory.Exists(newVerPath) Then
            Dim VfileNames() As String = Directory.GetFiles(newVerPath, "*.XML")
            For Each fileName As String In VfileNames
                Dim vDs As New DataSet
                vDs.ReadXml(fileName, XmlReadMode.Auto)
                vDs.DataSetName = IO.Path.GetFileNameWithoutExtension(fileName)
                vDss.Add(vDs)
            Next fileName
        End If
        Return vDss

    End Function

    ''' <summary>マスタフォルダ内のバージョンフォルダをソート・check</summary>
    ''' <returns></returns>
    Public Function SortAndCheckVersionFolders(ByVal masterPath As String) As String()
        ' Applies the same version-name filter and VersionComparer order as getDataPath, but
        ' returns the whole ordered array instead of a single choice.
        Dim verPaths() As String = System.IO.Directory.GetDirectories(masterPath, "*", System.IO.SearchOption.AllDirectories)

        '検索対象フォルダにサブフォルダが存在するか？
        If verPaths.Count >= 1 Then
            Dim pathList(verPaths.Count - 1) As String
            Dim pathCount As Integer = 0
            For Each verPath As String In verPaths
                Try
                    Dim trVer As New Version(System.IO.Path.GetFileName(verPath))
                    pathList(pathCount) = verPath
                    pathCount += 1
                Catch ex As Exception
                End Try
            Next
            ' If subfolders exist but none parses as a Version, pathCount is 0 and ReDim to -1
            ' gives an empty array. With no subfolders at all, the empty GetDirectories result is
            ' returned unchanged.
            ReDim verPaths(pathCount - 1)
            Array.Copy(pathList, verPaths, pathCount)
            Array.Sort(verPaths, New VersionComparer())
        End If

        Return verPaths
    End Function

    ''' <summary>マスタデータ(フォルダ)の削除を行わないパスのリストを取得します</summary>
    ''' <param name="masterDataPath"></param>
    ''' <returns></returns>
    Public Function GetDontDeleteFilesPath(ByVal masterDataPath As String) As List(Of String)

        Dim resultList As New List(Of String)

        ' The single empty entry combines to masterDataPath itself, so the master root goes on the
        ' list first. When there are no version folders, the method returns just that path.
        Dim notDeleteFilesList As New List(Of String) From {""}
        ''AnalyzeEndListX.xml,CopySettingsListX.xmlは特殊ファイルのたゆ、ここは当該ファイルを判断の範囲に入れない

        'notDeleteFilesListに
        For Each localName As String In notDeleteFilesList
            Dim notDeleteFile As String = IO.Path.Combine(masterDataPath, localName)
            If Not resultList.Contains(notDeleteFile) Then
                resultList.Add(notDeleteFile)
            End If
        Next

        '.ver一覧を取得します
        Dim verPaths() As String = SortAndCheckVersionFolders(masterDataPath)

        '検索対象フォルダにサブフォルダが存在するか？
        If verPaths.Count <= 0 Then
            Return resultList
        End If

        '現在アプリケーションバージョンを取得します
        Dim currentVer As New Version(System.Windows.Forms.Application.ProductVersion.ToString)
        currentVer = New Version(currentVer.Major, currentVer.Minor, currentVer.Build)

        '必要なアプリケーションより新しいマスタがをあるかする
        Dim existSuitableData As Boolean = False
        ' Folders are walked in sorted order. A folder that needs a newer application is kept.
        ' Among compatible folders, the first one is kept as the usable data. When DataTypeList
        ' has entries, every folder flagged False is kept as well. Folders with no required
        ' version, and later compatible folders, stay off the list and can be deleted.
        For Each verPath As String In verPaths
            Dim reqAppVer As String = getReqAppVersion(verPath)
            If Not String.IsNullOrEmpty(reqAppVer) Then
                Dim tempVer As New Version(reqAppVer)
                tempVer = New Version(tempVer.Major, tempVer.Minor, tempVer.Build)

                '必要バージョンが読込み可能なバージョンより新しい場合は読込まない
                If currentVer.CompareTo(tempVer) < 0 Then
                    If Not resultList.Contains(verPath) Then
                        '必要なアプリケーションより新しい場合、削除しない
                        resultList.Add(verPath)
                    End If
                Else
                    ' With no type list, all compatible folders compete for the single kept slot
                    ' that existSuitableData guards.
                    If DataTypeList.Count <= 0 Then
                        If Not existSuitableData Then
                            '削除しない
                            If Not resultList.Contains(verPath) Then
                                resultList.Add(verPath)
                            End If
                            existSuitableData = True
                        End If
                    Else
                        Dim verName As String = IO.Path.GetFileName(verPath)
                        ' A listed folder flagged False is kept regardless of order. Folders
                        ' flagged True, and unlisted ones, share the first-compatible slot.
                        If DataTypeList.ContainsKey(verName) AndAlso Not DataTypeList(verName) Then
                            If Not resultList.Contains(verPath) Then
                                resultList.Add(verPath)
                            End If
                        Else
                            If Not existSuitableData Then
                                '削除しない
                                If Not resultList.Contains(verPath) Then
                                    resultList.Add(verPath)
                                End If
                                existSuitableData = True
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' If no compatible folder was found, the whole list, root included, is emptied.
        ' DeleteOldMasterData treats an empty list as a signal to delete nothing.
        If Not existSuitableData Then
            resultList.Clear()
        End If

        Return resultList

    End Function

    ''' <summary>指定されたリストにあるファイル以外の古いマスターのバージョンフォルダを削除します(do not delete)</summary>
    ''' <param name="dontDeleteList"></param>
    ''' <param name="masterDataPath"></param>
    Public Sub DeleteOldMasterData(ByVal dontDeleteList As List(Of String), ByVal masterDataPath As String)

        '.ver一覧を取得します
        Dim verPaths() As String = SortAndCheckVersionFolders(masterDataPath)

        '検索対象フォルダにサブフォルダが存在するか？
        If verPaths.Count <= 0 OrElse dontDeleteList.Count <= 0 Then
            ' Stopping on an empty keep list means the cleared result of GetDontDeleteFilesPath
            ' never leads to removing every version folder.
            Exit Sub
        End If

        For Each verPath As String In verPaths
            ' Matching is by exact path string, so the keep list must come from the same
            ' masterDataPath text passed here, as GetDontDeleteFilesPath builds it.
            If Not dontDeleteList.Contains(verPath) Then
                ' A folder that cannot be deleted is left in place without notice, and the loop
                ' goes on to the next one.
                Try
                    ''ディレクトリ以下のすべて削除する
                    System.IO.Directory.Delete(verPath, True)
                Catch ex As Exception
                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' Backing field for LoadEnd, which simply stores and returns it with no other effect.
    ''' </summary>
    Private _LoadEnd As Boolean = False
    ''' <summary>マスタデータの読み込みが完了しているか</summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property LoadEnd As Boolean
        Get
            Return _LoadEnd
        End Get
        Set
            _LoadEnd = Value
        End Set
    End Property

    ''' <summary>最初に読み込んでいくマスターデータ</summary>
    Public Sub LoadFrst(ByVal applicationStartupPath As String)

        Dim clsName As String = (New StackTrace).GetFrame(0).GetMethod.DeclaringType.FullName
        Dim mthName As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        Dim ctlCode As String = String.Format("▲ File I/O Exclusive control => {0}.{1} : ", clsName, mthName)
        Const noWait As Boolean = False
        Const waitInterval As Integer = 5000   '(millisecond)
        Const timeoverLimit As Integer = 30000  '(millisecond)
        ' The current culture is set to ja-JP while the tables are read and restored in Finally,
        ' so values parsed during the load follow that culture whatever the user's setting is.
        Dim backup As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        Dim enUS As New System.Globalization.CultureInfo("ja-JP")
        System.Globalization.CultureInfo.CurrentCulture = enUS
        Dim mtx As System.Threading.Mutex = Nothing
        Dim entered As Boolean = False
        ' Exceptions from loading are rethrown after the culture and the mutex are restored.
        ' Fields assigned before the failure keep their new values.
        Try
            ' The mutex name comes from the FirstRegions.jpn enum name. Every process that loads
            ' this region's master data therefore waits on the same system-wide lock.
            Dim grobalName As String = String.Format("MasterData({0})", FirstRegions.jpn)
            Dim enterTime As DateTime = DateTime.Now
            mtx = New System.Threading.Mutex(False, grobalName)
            ' Waits in 5-second slices. Once more than 30 seconds have passed since the first
            ' attempt, the mutex is closed and Environment.FailFast ends the process without
            ' running the Finally block.
            While Not entered
                If (DateTime.Now - enterTime).TotalMilliseconds > timeoverLimit Then
                    entered = False
                    mtx.Close()
                    Environment.FailFast(String.Format("{0},{1} The application was terminated.", DateTime.Now, grobalName))
                End If
                Try
                    entered = mtx.WaitOne(waitInterval, noWait)
                Catch ex As System.Threading.AbandonedMutexException
                    ' An abandoned mutex means its previous holder ended without releasing it.
                    ' Ownership still passes to this thread, so it counts as entered.
                    entered = True
                End Try
            End While

            Application_StartupPath = applicationStartupPath

            '初回起動時操作のマスタデータを取得し値をセット
            Dim datas As List(Of DataSet) = GetMaterXMLFirst()
            ' Only the region model file is read here. The two version strings come from its
            ' Version_Information table, and each dictionary is replaced by a new empty one before
            ' its Load call fills it.
            MasterDataVersion = ReadFixedDataString(datas, "00_Region_Model", "Version_Information", "MasterDataVersion")
            RequireApplicationVersion = ReadFixedDataString(datas, "00_Region_Model", "Version_Information", "RequireApplicationVersion")
            Region_ModelEnums = New SortedDictionary(Of Integer, FixedRegion_ModelEnum)
            FixedRegion_ModelEnum.Load(Region_ModelEnums, datas)
            CategoriesEnum = New SortedDictionary(Of Integer, FixedCategoriesEnum)
            FixedCategoriesEnum.Load(CategoriesEnum, datas)
            DefaultValues = New SortedDictionary(Of Integer, FixedDefaultValue)
            FixedDefaultValue.Load(DefaultValues, datas)

        Catch ex As Exception
            Throw
        Finally
            System.Globalization.CultureInfo.CurrentCulture = backup
            ' ReleaseMutex runs only after a successful wait, because releasing a mutex this
            ' thread does not own throws. Close runs whenever the mutex was created.
            If (entered) Then
                mtx.ReleaseMutex()
            End If
            If mtx IsNot Nothing Then mtx.Close()
        End Try

    End Sub

End Module
