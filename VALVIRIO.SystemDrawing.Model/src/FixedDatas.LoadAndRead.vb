' Fills the shared master-data members of the FixedDatas module and offers lookups over them. Load
' holds a named mutex while it reads the XML data sets once through GetMaterXMLData and hands that
' same list to every table wrapper and piping loader. Only after all tables exist does it run the
' ReLinkRelation calls and InitObjectRelations, so cross-references can resolve. The
' ReadFixedData* functions turn one DataRow column into a typed value, falling back to a default
' when the column is missing or unusable. The remaining functions search the loaded piping and
' diameter tables, or decide whether an option or controller may be combined with a product,
' region and system division.
Option Strict On

Imports System.Data.OleDb
Imports Belnedex.ExBook.EC
Imports ST.Common
Imports ST.Common.File_

Partial Public Module FixedDatas



  ''' <summary>
  ''' 初期化（マスターデータの読み込み）
  ''' </summary>
  ''' <param name="applicationStartupPath"></param>
  ''' <param name="lang"></param>
  ''' <remarks></remarks>
  Public Sub Load(applicationStartupPath As String, Optional lang As LanguageKeys = LanguageKeys.English)

    ' LoadEnd stays False from here until after the Finally block, so it marks the whole span in
    ' which the shared members are being replaced.
    LoadEnd = False
    Dim nowkey = New StackTrace().GetFrame(0).GetMethod().DeclaringType.FullName
    Dim nowMethodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
    Dim okeyName As String = String.Format("▲ File I/O Exclusive control => {0}.{1} : ", nowkey, nowMethodName)
    Dim InitialOwner As Boolean = False
    ' MutexLockTimeout is the length of each WaitOne attempt, and MutexForceReleaseTimeout bounds
    ' the total wait: with 5000 and 30000, about six five-second attempts fit before the process
    ' is ended.
    Dim MutexLockTimeout As Integer = 5000
    Dim MutexForceReleaseTimeout As Integer = 30000
    Dim currentCulture = System.Globalization.CultureInfo.CurrentCulture
    ' The caller's culture is saved and ja-JP is set for the whole load, so culture-sensitive
    ' parsing during the load, such as Decimal.TryParse in ReadFixedDataDecimal, reads a period as
    ' the decimal separator; Finally restores the saved culture.
    System.Globalization.CultureInfo.CurrentCulture = New System.Globalization.CultureInfo("ja-JP")

    Dim mtx As System.Threading.Mutex = Nothing
    Dim mtxHasHandle As Boolean = False
    Try
      ' Because the mutex is named, every process that opens the same name shares one lock, so
      ' loads with the same BelnedexJpTh value run one at a time.
      Dim MutexName As String = String.Format("MasterData({0})", AppDeclare.FirstRegions.BelnedexJpTh)
      Dim startTime As DateTime = DateTime.Now

      ' InitialOwner is False, so creating the mutex takes no ownership; ownership comes only from
      ' a successful WaitOne in the loop below.
      mtx = New System.Threading.Mutex(InitialOwner, MutexName)

      While mtxHasHandle = False
        Dim fileTimeout = DateTime.Now - startTime
        ' The elapsed time is measured from startTime, not per attempt. Once it passes 30 seconds,
        ' the handle is closed and FailFast ends the process at once, without running the Finally
        ' block below.
        If fileTimeout.TotalMilliseconds > MutexForceReleaseTimeout Then
          'タイムアウト（強制Myutex解放）
          mtxHasHandle = False
          mtx.Close() 'ミューテックスを手放す。
          System.Environment.FailFast(String.Format("{0},{1} The application was terminated.", DateTime.Now, MutexName))
        End If
        Try
          ' The second argument is exitContext, here False; a True result means this thread now
          ' owns the mutex and must release it.
          mtxHasHandle = mtx.WaitOne(MutexLockTimeout, InitialOwner)
        Catch ex As System.Threading.AbandonedMutexException
          ' AbandonedMutexException means the previous owner ended without releasing the mutex;
          ' the wait still grants ownership to this thread, so the loop treats it as acquired.
          mtxHasHandle = True '制御流出
        End Try
      End While

      '読み込み開始
      Application_StartupPath = applicationStartupPath
      ' Application_StartupPath is assigned before any data is read. The returned list is the only
      ' source passed to the constructors and Load calls that follow.
      Dim xmlDataSets = GetMaterXMLData()

      ' Each Fixed* constructor gets the same list of DataSets. None of these objects is linked to
      ' the others until the ReLinkRelation section further down.
      SystemDivisions = New FixedSystemDivisions(xmlDataSets)
      OutdoorUnits = New FixedOutdoorUnits(xmlDataSets)
      ActualCapacityCalculations = New FixedActualCapacityCalculations(xmlDataSets)
      IMS_Combinations = New FixedIMS_Combinations(xmlDataSets)
      IndoorUnitDivisions = New FixedIndoorUnitDivisions(xmlDataSets)
      IndoorUnits = New FixedIndoorUnits(xmlDataSets)
      DXKit_Details = New FixedDXKit_Details(xmlDataSets)
      DuctCalclationFactors = New FixedDuctCalclationFactors(xmlDataSets)
      LC_Details = New FixedLC_Details(xmlDataSets)
      LCDetails_JP = New FixedLCDetails_JP(xmlDataSets)
      IMS_OuProperties = New FixedIMS_OuProperties(xmlDataSets)
      IMS_IuProperties = New FixedIMS_IuProperties(xmlDataSets)
      VentilatorDivisions = New FixedVentilatorDivisions(xmlDataSets)
      Ventilators = New FixedVentilators(xmlDataSets)
      ERVKitDivisions = New FixedERVKitDivisions(xmlDataSets)
      ERVKits = New FixedERVKits(xmlDataSets)
      RemoteControllers = New FixedRemoteControllers(xmlDataSets)
      CentralControllers = New FixedCentralControllers(xmlDataSets)
      IndoorUnit_Options = New FixedIndoorUnit_Options(xmlDataSets)
      OutdoorUnit_Options = New FixedOutdoorUnit_Options(xmlDataSets)
      OutdoorUnit_Options2 = New FixedOutdoorUnit_Options2(xmlDataSets)
      ListViewOrders = New FixedListViewOrders(xmlDataSets)
      LeakDetectorIFs = New FixedLeakDetectorIFs(xmlDataSets)


      'IndoorUnitDivisions用のパイピングデータ読込
      Piping_OutdoorunitConnects = New SortedDictionary(Of Integer, FixedPipingBase)
      ' Each piping dictionary is created empty just before its Load call, so a second call to
      ' Load replaces the earlier contents instead of merging with them. The strings name the data
      ' set and the table inside it.
      FixedPipingBase.Load(Piping_OutdoorunitConnects, xmlDataSets, "04_Piping", "Piping_OutdoorunitConnect")

      'OutdoorUnitDivisions用のパイピングデータ読込
      Piping_BetweenOutdoorunits = New SortedDictionary(Of Integer, FixedPipingBase)
      FixedPipingBase.Load(Piping_BetweenOutdoorunits, xmlDataSets, "04_Piping", "Piping_BetweenOutdoorunits")

      'OutdoorUnits用のパイピングデータ読込
      Piping_Mainpipe = New SortedDictionary(Of Integer, FixedPipingBase)
      FixedPipingBase.Load(Piping_Mainpipe, xmlDataSets, "04_Piping", "Piping_Mainpipe")

      'BranchToBranch用のパイピングデータ読込
      Piping_BranchToBranch = New SortedDictionary(Of Integer, FixedPipingBase)
      FixedPipingBase.Load(Piping_BranchToBranch, xmlDataSets, "04_Piping", "Piping_BranchToBranch")

      'IndoorUnitConnect用のパイピングデータ読込
      Piping_IndoorunitConnect = New SortedDictionary(Of Integer, FixedPiping_IndoorunitConnect)
      ' The same loader is called again for Piping_IndoorunitConnect_Rank with True, so the flag
      ' decides which variant of the indoor-connect data fills the dictionary.
      FixedPiping_IndoorunitConnect.Load(Piping_IndoorunitConnect, xmlDataSets, False)

      'IMS設置時パイピングデータ読込
      Piping_IMS = New SortedDictionary(Of Integer, FixedPiping_IMS)
      FixedPiping_IMS.Load(Piping_IMS, xmlDataSets)

      '追加ガス量データ読込
      Piping_AdditionalRefs = New Dictionary(Of Integer, FixedPiping_AdditionalRef)
      ' Unlike its neighbours this is a plain Dictionary. GetAddRefByLiquidDiameter returns the
      ' first match found while enumerating its Values.
      FixedPiping_AdditionalRef.Load(Piping_AdditionalRefs, xmlDataSets)

      '口径データ読込
      Piping_Diameters = New SortedDictionary(Of Integer, FixedPiping_Diameter)
      ' GetPipeDiameterText and GetPipeDiameterDescription both search this table by exact
      ' diameter.
      FixedPiping_Diameter.Load(Piping_Diameters, xmlDataSets)

      'DXモデル用のパイピング定数読込
      Piping_DxValveConnect = New SortedDictionary(Of Integer, FixedPipingBase)
      FixedPipingBase.Load(Piping_DxValveConnect, xmlDataSets, "04_Piping", "Piping_DxValveConnect")
      Piping_DxBranchToBranch = New SortedDictionary(Of Integer, FixedPipingBase)
      FixedPipingBase.Load(Piping_DxBranchToBranch, xmlDataSets, "04_Piping", "Piping_DxBranchToBranch")

      ' The _kW dictionaries are filled from tables whose names end in _kW in the same "04_Piping"
      ' data set, alongside the tables loaded above.
      Piping_OutdoorunitConnects_kW = New SortedDictionary(Of Integer, FixedPipingBase)
      FixedPipingBase.Load(Piping_OutdoorunitConnects_kW, xmlDataSets, "04_Piping", "Piping_OutdoorunitConnect_kW")
      Piping_BetweenOutdoorunits_kW = New SortedDictionary(Of Integer, FixedPipingBase)
      FixedPipingBase.Load(Piping_BetweenOutdoorunits_kW, xmlDataSets, "04_Piping", "Piping_BetweenOutdoorunits_kW")
      Piping_Mainpipe_kW = New SortedDictionary(Of Integer, FixedPipingBase)
      FixedPipingBase.Load(Piping_Mainpipe_kW, xmlDataSets, "04_Piping", "Piping_Mainpipe_kW")
      Piping_BranchToBranch_kW = New SortedDictionary(Of Integer, FixedPipingBase)
      FixedPipingBase.Load(Piping_BranchToBranch_kW, xmlDataSets, "04_Piping", "Piping_BranchToBranch_kW")
      Piping_IndoorunitConnect_Rank = New SortedDictionary(Of Integer, FixedPiping_IndoorunitConnect)
      FixedPiping_IndoorunitConnect.Load(Piping_IndoorunitConnect_Rank, xmlDataSets, True)

      IndoorUnitsAddRefs = New SortedDictionary(Of Integer, FixedIndoorUnitsAddRef)
      FixedIndoorUnitsAddRef.Load(IndoorUnitsAddRefs, xmlDataSets)

      Branches = New FixedBranches(xmlDataSets)
      HeaderBranches = New FixedHeaderBranches(xmlDataSets)
      FlowSelectors = New FixedFlowSelectors(xmlDataSets)
      PMVKitDivisions = New FixedPMVKitDivisions(xmlDataSets)
      PMVKits = New FixedPMVKits(xmlDataSets)
      ShutoffValves = New FixedShutoffValves(xmlDataSets)
      ErrorCheckItems = New FixedErrorCheckItems(xmlDataSets)
      LimitValues = New FixedLimitValues(xmlDataSets)
      ControllerLimits = New FixedControllerLimits(xmlDataSets)
      FlexAirConditionRanges = New FixedFlexAirConditionRanges(xmlDataSets)

      LCunit_Properties = New FixedLCunit_Properties(xmlDataSets)
      OutdoorUnitProperties2 = New FixedOutdoorUnitProperties2(xmlDataSets)
      IndoorUnitProperties2 = New FixedIndoorUnitProperties2(xmlDataSets)

      FreeCombiProperties = New FixedFreeCombiProperties(xmlDataSets)
      FreeCombiPresets = New FixedFreeCombiPresets(xmlDataSets)
      LargePACDetails = New FixedLargePACDetails(xmlDataSets)
      SEER_IndoorGroup = New FixedSEER_IndoorGroups(xmlDataSets)
      SEER_SCOP_Data = New FixedSEER_SCOP_Datas(xmlDataSets)
      PartLoadTable = New FixedPartLoadTables(xmlDataSets)
      PerformanceData = New FixedPerformanceDatas(xmlDataSets)
      PressureLosts = New FixedPressureLosts(xmlDataSets)

      Text_Dictionary = New SortedDictionary(Of Integer, FixedText_DictionaryItem)
      ' The text dictionary is loaded without the XML list. ResetLanguageText runs right after it,
      ' using lang, which is English when the caller omits it.
      FixedText_DictionaryItem.Load(Text_Dictionary)
      ResetLanguageText(lang)

      'Relationを設定
      OutdoorUnits.ReLinkRelation()
      SystemDivisions.ReLinkRelation()
      ActualCapacityCalculations.ReLinkRelation()
      IndoorUnitDivisions.ReLinkRelation()
      IndoorUnits.ReLinkRelation()
      DXKit_Details.ReLinkRelation()
      VentilatorDivisions.ReLinkRelation()
      Ventilators.ReLinkRelation()
      ERVKitDivisions.ReLinkRelation()
      ERVKits.ReLinkRelation()
      FlowSelectors.ReLinkRelation()
      ShutoffValves.ReLinkRelation()
      RemoteControllers.ReLinkRelation(RemoteControllers, IndoorUnit_Options)
      CentralControllers.ReLinkRelation(CentralControllers)
      IndoorUnit_Options.ReLinkRelation(IndoorUnit_Options)
      OutdoorUnit_Options.ReLinkRelation()
      LeakDetectorIFs.ReLinkRelation()
      LimitValues.ReLinkRelation()

      ' InitObjectRelations relies on OutdoorUnits and SystemDivisions being filled; it sets
      ' DivisionOld on the outdoor and IMS units.
      InitObjectRelations()

      WeatherData = New FixedWeatherData

    Catch ex As Exception
    Finally
      ' The Finally block runs after success and after a caught exception alike, so the caller's
      ' culture is always restored on those paths.
      System.Globalization.CultureInfo.CurrentCulture = currentCulture
      ' ReleaseMutex is called only when this thread actually holds the mutex; releasing one that
      ' is not owned throws.
      If mtxHasHandle = True Then
        mtx.ReleaseMutex()  'ミューテックスを手放す。
      End If
      ' Close frees the handle whether or not ownership was obtained.
      If mtx IsNot Nothing Then mtx.Close() 'ミューテックスを手放す。
    End Try

    ' This line is reached both after a successful load and after an exception caught above.
    LoadEnd = True

  End Sub

  ''' <summary>
  ''' Rows are read in Key order. Each "." in Value is replaced by the current culture's decimal
  ''' separator so that later culture-aware parsing accepts it; for example "2.5" becomes "2,5"
  ''' under a comma culture. A repeated Key makes Add throw.
  ''' </summary>
  Private Sub ReadLengthCheckValues(cn As OleDbConnection)
    LengthCheckValues = New Dictionary(Of LengthCheckValueKeys, String)

    Dim adapter As New OleDbDataAdapter("SELECT * FROM [冷媒配管の許容長さと許容高低差] ORDER BY [Key]", cn)
    Dim ds As New DataSet
    adapter.Fill(ds)
    Dim dt As DataTable = ds.Tables(0)
    Dim nfi As System.Globalization.NumberFormatInfo = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat
    For Each dr As DataRow In dt.Rows
      Dim value As String = dr("Value").ToString()
      If nfi.NumberDecimalSeparator <> "." Then
        value = value.Replace(".", nfi.NumberDecimalSeparator)
      End If
      LengthCheckValues.Add(CType(dr("Key"), LengthCheckValueKeys), value)
    Next
  End Sub

  ''' <summary>
  ''' NameValueCollection keeps the insertion order given by [Order]. A repeated Key adds a second
  ''' value under the same name instead of throwing.
  ''' </summary>
  Private Sub ReadGasTypes(cn As OleDbConnection)
    GasTypes = New Collections.Specialized.NameValueCollection

    Dim adapter As New OleDbDataAdapter("SELECT * FROM [Gas Type] ORDER BY [Order]", cn)
    Dim ds As New DataSet
    adapter.Fill(ds)
    Dim dt As DataTable = ds.Tables(0)

    For Each dr As DataRow In dt.Rows
      GasTypes.Add(dr("Key").ToString, dr("Value").ToString)
    Next
  End Sub

  ''' <summary>
  ''' The first DataSet whose DataSetName matches is used, and only the first row of the named table
  ''' is read. A missing data set, missing table or empty table all yield "".
  ''' </summary>
  Public Function ReadFixedDataString(xmlDataSets As List(Of DataSet), xmlDataSetName As String, xmlTableName As String, colName As String) As String
    Dim ds As DataSet = xmlDataSets.Find(Function(x) x.DataSetName = xmlDataSetName)
    If ds Is Nothing Then Return ""
    If ds.Tables.Contains(xmlTableName) Then
      Dim dt As DataTable = ds.Tables(xmlTableName)
      If dt.Rows.Count > 0 Then
        Return ReadFixedDataString(dt, dt.Rows(0), colName, "")
      End If
    End If
    Return ""
  End Function

  ''' <summary>
  ''' The default is returned when the column is absent or IsNumeric rejects the value, which
  ''' includes DBNull; for example "12" gives 12 and "" gives defaultValue.
  ''' </summary>
  Public Function ReadFixedDataInteger(dt As DataTable, dr As DataRow, colName As String, Optional defaultValue As Integer = 0) As Integer
    If dt.Columns.Contains(colName) AndAlso IsNumeric(dr(colName)) Then
      Return Integer.Parse(CStr(dr(colName)))
    End If
    Return defaultValue
  End Function

  ''' <summary>
  ''' defaultValue is used only when the column does not exist. An existing column holding Nothing
  ''' or DBNull returns String.Empty instead.
  ''' </summary>
  Public Function ReadFixedDataString(dt As DataTable, dr As DataRow, colName As String, Optional defaultValue As String = "") As String
    If dt.Columns.Contains(colName) Then
      If dr(colName) Is Nothing OrElse IsDBNull(dr(colName)) Then
        Return String.Empty
      Else
        Return CStr(dr(colName))
      End If
    End If
    Return defaultValue
  End Function

  ''' <summary>
  ''' The comparison ignores case, so "true" and "False" are accepted. Any other text, such as "1"
  ''' or "yes", and DBNull all return defaultValue.
  ''' </summary>
  Public Function ReadFixedDataBoolean(dt As DataTable, dr As DataRow, colName As String, Optional defaultValue As Boolean = False) As Boolean
    If dt.Columns.Contains(colName) Then
      If IsDBNull(dr(colName)) Then
        Return defaultValue
      ElseIf CStr(dr(colName)).ToUpper() = "TRUE" Then
        Return True
      ElseIf CStr(dr(colName)).ToUpper() = "FALSE" Then
        Return False
      End If
    End If
    Return defaultValue
  End Function

  Public Function ReadFixedDataDecimal(dt As DataTable, dr As DataRow, colName As String, Optional defaultValue As Decimal = 0D) As Decimal
    If dt.Columns.Contains(colName) AndAlso Not IsDBNull(dr(colName)) Then
      Dim value As String = CStr(dr(colName))
      ' Spaces, CR and LF are removed before the IsNumeric check, so "12.5 " followed by a line
      ' break becomes "12.5". CDec is tried only when TryParse fails on text that IsNumeric still
      ' accepted.
      value = value.Replace(" ", "").Replace(vbCr, "").Replace(vbLf, "")
      Dim result As Decimal = defaultValue
      If IsNumeric(value) Then
        If Not Decimal.TryParse(value, result) Then
          result = CDec(value)
        End If
        Return result
      End If
    End If
    Return defaultValue
  End Function


  ''' <summary>
  ''' すべてのオブジェクトの相関を初期化
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub InitObjectRelations()
    Dim outdoorUnit As FixedOutdoorUnit

    ' An outdoor unit whose DivisionKey is not in SystemDivisions keeps its current DivisionOld.
    ' IMS units are handled in a separate loop because they are enumerated through
    ' OutdoorUnits.IMSUnits.
    For Each outdoorUnit In OutdoorUnits
      'Division
      If SystemDivisions.Contains(outdoorUnit.DivisionKey) Then
        outdoorUnit.DivisionOld = SystemDivisions(outdoorUnit.DivisionKey)
      End If

    Next

    'IMSユニットの区分けを設定
    For Each outdoorUnit In OutdoorUnits.IMSUnits
      'Division
      If SystemDivisions.Contains(outdoorUnit.DivisionKey) Then
        outdoorUnit.DivisionOld = SystemDivisions(outdoorUnit.DivisionKey)
      End If
    Next

  End Sub

  ''' <summary>
  ''' 液管口径から追加ガス量を取得する
  ''' </summary>
  ''' <param name="diameter"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetAddRefByLiquidDiameter(diameter As Decimal, pattern As AddChargePatternKeys, position As AddChargePipePosition) As Decimal
    ' The result is 0 when the table is not loaded or nothing matches. A pattern other than
    ' Nothing that appears in no row is replaced by SMMS_e before the search.
    GetAddRefByLiquidDiameter = 0
    If Piping_AdditionalRefs Is Nothing Then Return 0
    If pattern <> AddChargePatternKeys.[Nothing] Then
      '存在するパターンキーか確認する
      Dim existPattern As Boolean = False
      For Each item In Piping_AdditionalRefs.Values
        If item.Pattern = pattern Then
          existPattern = True
          Exit For
        End If
      Next
      '存在しない場合、SMMS_eにする
      If existPattern = False Then
        pattern = AddChargePatternKeys.SMMS_e
      End If
    End If

    ' With position None, a row matches on pattern and equal diameter. With any other position,
    ' the first row with the same pattern and position is returned, and its diameter is not
    ' compared.
    For Each item In Piping_AdditionalRefs.Values
      If item.Pattern = pattern Then
        If position = AddChargePipePosition.None Then
          If item.Diameter = diameter Then
            '追加ガス量発生ポジション条件を無視した場合は口径が一致すればOK
            Return item.GasCharge
          End If
        Else
          '追加ガス量発生ポジションの条件があてはまる場合のみ有効
          If item.Position <> position Then Continue For
          Return item.GasCharge
        End If
      End If
    Next

  End Function

  Public Function GetPipeDiameterText(document As Document, diameter As Decimal, Optional withoutUnit As Boolean = False) As String
    ' " ? " remains the result in inch mode when no row in Piping_Diameters has an equal diameter.
    GetPipeDiameterText = " ? "
    If document IsNot Nothing AndAlso document.UnitSetting.UnitSettingDict(PhysicalUnitType.Diameter) = PhysicalUnit.inch Then
      For Each item In Piping_Diameters.Values
        If item.Diameter = diameter Then
          GetPipeDiameterText = item.DiameterInch
          ' With withoutUnit, the loop exits and DiameterInch is returned alone. Otherwise a
          ' double-quote inch mark is appended.
          If withoutUnit Then Exit For
          GetPipeDiameterText &= """"
          Exit Function
        End If
      Next
    Else
      GetPipeDiameterText = diameter.ToString()
      ' A value with no fractional part gets one decimal place: 12D gives "12.0", while 12.70D
      ' keeps ToString's "12.70". Zero is excluded and stays "0".
      If diameter <> 0 AndAlso (diameter Mod 1D) = 0D Then
        GetPipeDiameterText = diameter.ToString("0.0")
      End If
      If withoutUnit = False Then
        GetPipeDiameterText &= "mm"
      End If
    End If
  End Function

  Public Function GetPipeDiameterDescription(diameter As Decimal) As String
    ' The Description of the first row whose Diameter equals the argument is returned, and "" when
    ' no row matches.
    For Each item In Piping_Diameters.Values
      If item.Diameter = diameter Then
        Return item.Description
      End If
    Next
    Return ""
  End Function

  ''' <summary>
  ''' 指定プロダクト・地域にコンバインを許可するかを判定します
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="product"></param>
  ''' <param name="secondRegion"></param>
  ''' <param name="withOutHide">非表示データも含める場合はTrue</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function CheckCombined(sender As Object, product As ProductEnum, secondRegion As SecondRegionKeys, Optional withOutHide As Boolean = False) As Boolean
    ' result starts True, and empty product or region lists leave it unrestricted. A hidden item
    ' is rejected unless withOutHide is True, and FixedIndoorUnit_Option always returns False
    ' here.
    Dim result As Boolean = True
    Dim products As New List(Of ProductEnum)
    Dim regions As New List(Of SecondRegionKeys)

    Select Case True
      Case TypeOf sender Is FixedRemoteController
        Dim src As FixedRemoteController = DirectCast(sender, FixedRemoteController)
        If Not withOutHide AndAlso src.HideFlag Then Return False
        products = src.CombinedProducts
        regions = src.CombinedRegions
      Case TypeOf sender Is FixedCentralController
        Dim src As FixedCentralController = DirectCast(sender, FixedCentralController)
        If Not withOutHide AndAlso src.HideFlag Then Return False
        products = src.CombinedProducts
        regions = src.CombinedRegions
      Case TypeOf sender Is FixedIndoorUnit_Option
        Return False
      Case TypeOf sender Is FixedOutdoorUnit_Option
        Dim src As FixedOutdoorUnit_Option = DirectCast(sender, FixedOutdoorUnit_Option)
        If Not withOutHide AndAlso src.HideFlag Then Return False
        products = src.CombinedProducts
        regions = src.CombinedRegions
      Case TypeOf sender Is FixedOutdoorUnit_Option2
      Case Else
        Return False
    End Select

    ' The product check applies only when the item lists products and a product was given; for
    ' example, lists {A, B} with product C give False.
    If products.Any AndAlso product <> ProductEnum.[Nothing] Then
      result = products.Contains(product)
    End If
    ' For an enum, Nothing is its zero value, so a zero secondRegion skips the region check.
    If result AndAlso regions.Any AndAlso secondRegion <> Nothing Then
      result = regions.Contains(secondRegion)
    End If
    Return result
  End Function

  ''' <summary>
  ''' 指定プロダクト・地域・systemDevision にコンバインを許可するかを判定します
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="product"></param>
  ''' <param name="secondRegion"></param>
  ''' <param name="withOutHide">非表示データも含める場合はTrue</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function CheckCombined(sender As Object, product As ProductEnum, secondRegion As SecondRegionKeys, systemDevisionKey As Integer, Optional withOutHide As Boolean = False) As Boolean
    Dim result As Boolean = True
    Dim products As New List(Of ProductEnum)
    Dim regions As New List(Of SecondRegionKeys)
    ' This overload accepts only FixedIndoorUnit_Option and adds a check on its system-division
    ' keys after the product and region checks.
    Dim systemDevision As New Dictionary(Of Integer, Object)

    Select Case True
      Case TypeOf sender Is FixedIndoorUnit_Option
        Dim src As FixedIndoorUnit_Option = DirectCast(sender, FixedIndoorUnit_Option)
        If Not withOutHide AndAlso src.HideFlag Then Return False
        products = src.CombinedProducts
        regions = src.CombinedRegions
        systemDevision = src.SystemDivisions
      Case Else
        Return False
    End Select

    If products.Any AndAlso product <> ProductEnum.[Nothing] Then
      result = products.Contains(product)
    End If
    If result AndAlso regions.Any AndAlso secondRegion <> Nothing Then
      result = regions.Contains(secondRegion)
    End If
    ' A systemDevisionKey of 0 equals Nothing, so it skips the division check; any other key must
    ' be present in the option's SystemDivisions.
    If result AndAlso systemDevision.Any AndAlso systemDevisionKey <> Nothing Then
      result = systemDevision.ContainsKey(systemDevisionKey)
    End If
    Return result
  End Function

End Module
