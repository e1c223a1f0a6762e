''' <summary>
''' '室内機区分のデータクラス。
''' </summary>
<Serializable()> _
Public Class FixedIndoorUnitDivision
  Inherits DataFixedKeyObjectItemBase(Of FixedIndoorUnitDivisions, Integer, FixedIndoorUnitDivision)

#Region "コンストラクタ"
  ''' <summary>
  ''' Passes the owning collection and the integer key to the base item. All other fields keep their
  ''' declared defaults until ReadFieldXML fills them.
  ''' </summary>
  Public Sub New(ByVal ownerCollection As FixedIndoorUnitDivisions, ByVal key As Integer)
    MyBase.New(ownerCollection, key)
  End Sub
#End Region

#Region "メンバー変数"

  '順番
  Protected _order As Integer = 0
  '名称(textID)
  Protected _textID As Integer = 0
  'タイプ名称
  Protected _typeName As String = ""
  ' Hot-water type code: not set by this program's data.
  Public TypeCode As String = ""
  'タイプ区分enum 0:室内機 1:室内機 2:全熱交 3:V-dx キット　4:ユニットタイプ
  Protected _typeEnum As Integer = 0
  'TCC/XCC改では使用停止フラグ
  Protected _hideFlag As Boolean = False
  '画像
  Public _imageName As String = ""

  'CADシンボル名
  Protected _cadNameSys As String = ""
  Protected _cadNameFloor As String = ""

  '外気関連
  Protected _isOutsideAir As Boolean = False
  ''' <summary>
  ''' The outside-air cooling WB and heating DB values are read from the OutsideCoolWB and
  ''' OutsideHeatDB columns, with Decimal.Zero as the read default.
  ''' </summary>
  Protected _outsideCoolWB As Decimal = Decimal.Zero
  Protected _outsideHeatDB As Decimal = Decimal.Zero

  'リモコン関連
  Protected _remoteControllersNew As Dictionary(Of Integer, FixedRemoteController) = Nothing '新 FixedDatasから設定するため先にnothing

  '計算時の管路摩擦抵抗値
  Protected _r32Coef As Decimal = Decimal.Zero

  'R32管路換算長計算必須のためGG104用の管路摩擦抵抗値
  Protected _r32CoefGG104 As Decimal = Decimal.Zero

  '顕熱比用補正式
  Protected _sensibleFactor As String = ""

  '圧力損失を算出しない 0:する 1:しない
  Protected _excludePressureCalc As Boolean = False

  ''' <summary>
  ''' ReadFieldXML does not read this field or ShortDivisionName, so both keep their declared
  ''' defaults unless they are assigned from outside this class.
  ''' </summary>
  Public IsOldProducts As Boolean = False '旧製品フラグ
  Public ShortDivisionName As String = "" '専用短名称 ※設備機器表向け

  '無線用リモコン付属可能 0:不可 1:可
  Public AllowWirelessRemocon As Boolean = False

  '設備500対応
  Public CategoryKey As IndoorUnitCategoryKeys = IndoorUnitCategoryKeys.None

  'ツインユニット 0:no 1:Yes
  Public TwinOutdoorUnit As Boolean = False

  'セミセンフラグ 0:no 1:Yes
  Public SemisenFlg As Boolean = False

  '高外気フラグ 0:no 1:Yes
  Public HighFreshFlg As Boolean = False

  '能力上乗せのキャンセルフラグ 0:無視 1:キャンセル
  Public ActualCapacityCancelFlg As Boolean = False

  '外気処理で利用するフラグ
  Public IsFreshAirProcessing As Boolean = False

  '電源線配線方法区分.ログNo
  Public PowerSupplyWiringTypeID As Integer = 0

  '表示用イメージキー
  Public ImageKey As String = ""

  'カタログ選択用型式イメージヘッダー
  Public ModelNameHeader As String = ""

  ' 差し替え・追加でコマンドコンボの選択が可能になる室機区分キー
  Public ReplaceableCategoryKeys As List(Of Integer) = Nothing

  '配管引込:指定なしで選択した時にTCC-LINK同封。TCC-LINKがグレーアウトになることは無い
  Public TCCLinkIncluded As Boolean = False

  Public SeparatePowerSource As Boolean = False

  '施工区分のKEY
  Public Property InstallationTypeKey As InstallationTypeKeys = InstallationTypeKeys.None

  '文字列Hyo(500)用CADシンボル
  Public CadExportDxfFileName As String = ""

  ''' <summary>コントローラを含むか否か（系統Gないし機器表でリモコン数量で分割するため）</summary>
  Public IncludedRemoteController As Boolean = False
  ''' <summary>天井カセットダクトタイプ</summary>
  Public IsCeilingDuct As Boolean = False

  ' アクセサリ一覧
  Public _accessories As Dictionary(Of Integer, FixedControllerBase) = Nothing

  ' 標準システムリモコン一覧
  Protected _defaultRemoteControllers As Dictionary(Of Integer, FixedControllerBase) = Nothing

#End Region

#Region "プロパティー"

  ''' <summary>順番</summary>
  Public ReadOnly Property Order As Integer
    Get
      Return _order
    End Get
  End Property

  ''' <summary>textID</summary>
  Public ReadOnly Property TextID As Integer
    Get
      Return _textID
    End Get
  End Property

  ''' <summary>タイプ名称</summary>
  Public ReadOnly Property TypeName As String
    Get
      ' Starts as the XML TypeName. SetLanguageText replaces it with the localized text when it
      ' finds this division's TextID.
      Return _typeName
    End Get
  End Property

  ''' <summary>タイプ区分enum 0:室内機 1:室内機 2:全熱交 3:V-dx キット　4:ユニットタイプ</summary>
  Public ReadOnly Property TypeEnum As Integer
    Get
      Return _typeEnum
    End Get
  End Property

  ''' <summary>TypeEnum の値 (2:全熱交)</summary>
  Public Enum Types
    全熱交換器 = 2
    温水 = 6
    エアカーテン = 7
  End Enum

  ''' <summary>TypeEnum of the outdoor unit row the indoor unit list shows; no division of this program's data has it.</summary>
  Public Enum IndoorUnitDivisionType
    OutdoorUnit = -1
  End Enum

  ''' <summary>TypeEnum の値 (1:U形 3,4,8:DX キット, FixedIndoorUnit.IsDxKit と同じ)</summary>
  Public Enum CassetTypes
    天吊自動首振り形 = 1
    天井カセットパッケージ形 = 3
    天吊形 = 4
    角型カセット形 = 8
  End Enum

  ''' <summary>温水ユニット (HWM) の室内機区分キー</summary>
  Public Enum [Type]
    ''' <summary>
    ''' HWM_FLOOR has the implicit value 0 and HWM_HIGH_WALL has 1.
    ''' </summary>
    HWM_FLOOR
    HWM_HIGH_WALL
  End Enum

  ''' <summary>TypeEnum の値 (1:外気 2:全熱交)</summary>
  Public Enum TypeEnums
    Fresh = 1
    Ventilation = 2
    チャンバー付DXコイル
    チャンバーなしDXコイル
    ''' <summary>
    ''' The two unnumbered members above take 3 and 4 by implicit increment from Ventilation = 2.
    ''' These are the same TypeEnum values that HasUtypeDxKit tests for DX kits.
    ''' </summary>
    VentilationWithHeater = 8
    Carryins = 9
    ExceptPools = 10
    HeatpumpEliminationOfMainSpaceHeatingLoad = 12
    HeatpumpHeatingPurpose = 13
    ''' <summary>
    ''' Implicitly 14, one more than HeatpumpHeatingPurpose.
    ''' </summary>
    Concealed_Floor_Standig
  End Enum

  ''' <summary>TCC/XCC改では使用停止フラグ</summary>
  Public ReadOnly Property HideFlag As Boolean
    Get
      Return _hideFlag
    End Get
  End Property

  ''' <summary>画像</summary>
  Public ReadOnly Property ImageName As String
    Get
      Return _imageName
    End Get
  End Property
  ''' <summary>文字CADシンボル</summary>
  Public ReadOnly Property CadNameSys As String
    Get
      Return _cadNameSys
    End Get
  End Property

  Public ReadOnly Property CadNameFloor As String
    Get
      Return _cadNameFloor
    End Get
  End Property

  ''' <summary>
  ''' Nothing until ReadFieldXML runs. After that, the keys are the parsed controller keys, and each
  ''' value stays Nothing until ReLinkRelation resolves it.
  ''' </summary>
  Public ReadOnly Property RemoteControllersNew() As Dictionary(Of Integer, FixedRemoteController)
    Get
      Return _remoteControllersNew
    End Get
  End Property

  Public ReadOnly Property AgeNumber() As GlobalModule.AgeNumber
    Get
      ' Computed on every access from the non-hidden indoor units in FixedDatas.IndoorUnits whose
      ' DivisionKey equals this division's key. TypeOld_1 is the fallback when no such unit
      ' exists.
      Dim retVal As GlobalModule.AgeNumber = GlobalModule.AgeNumber.TypeOld_1

      Dim units = FixedDatas.IndoorUnits.Where(Function(item) Not item.HideFlag AndAlso item.DivisionKey = _key)

      ' Only the presence of TypeNew changes the result. New units alone give TypeNew, and new
      ' plus TypeOld_1 give Mixed0and1; without a new unit the result stays TypeOld_1. For
      ' example, ages {New, Old_1} give Mixed0and1, while {New, New} give TypeNew.
      If units.Any Then
        Dim hasNew = units.Where(Function(item) item.AgeNumber = GlobalModule.AgeNumber.TypeNew).Any
        Dim hasOld = units.Where(Function(item) item.AgeNumber = GlobalModule.AgeNumber.TypeOld_1).Any
        If hasNew Then
          If hasOld Then
            retVal = GlobalModule.AgeNumber.Mixed0and1
          Else
            retVal = GlobalModule.AgeNumber.TypeNew
          End If
        End If
      End If

      Return retVal
    End Get
  End Property

  ''' <summary>
  ''' Pipe friction factor read from the R32Coefficient column. R32CoefGG104 below comes from
  ''' R32CoefficientGG104, and both are zero until ReadFieldXML sets them.
  ''' </summary>
  Public ReadOnly Property R32Coef() As Decimal
    Get
      Return _r32Coef
    End Get
  End Property
  Public ReadOnly Property R32CoefGG104() As Decimal
    Get
      Return _r32CoefGG104
    End Get
  End Property
  ''' <summary>顕熱比用補正式</summary>
  Public ReadOnly Property SensibleFactor As String
    Get
      Return _sensibleFactor
    End Get
  End Property
  ''' <summary>VRFかどうか</summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property IsVRF As Boolean
    Get
      ' Keys 0 through 1000 inclusive count as VRF. For example, key 1000 gives True, while 1001
      ' and -1 give False.
      Return (_key >= 0 AndAlso _key <= 1000)
    End Get
  End Property

  ''' <summary>
  ''' 圧力損失を算出しない
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property ExcludePressureCalc As Boolean
    Get
      Return _excludePressureCalc
    End Get
  End Property

  ''' <summary>
  ''' アクセサリー一覧
  ''' </summary>
  ''' <remarks></remarks>
  Public ReadOnly Property Accessories As Dictionary(Of Integer, FixedControllerBase)
    Get
      ' Returns the public _accessories field as it is. ReadFieldXML does not fill it, so it is
      ' Nothing until something assigns it.
      Return Me._accessories
    End Get
  End Property

  ''' <summary>
  ''' 標準システムリモコン一覧
  ''' </summary>
  ''' <remarks></remarks>
  Public ReadOnly Property DefaultRemoteControllers As Dictionary(Of Integer, FixedControllerBase)
    Get
      ' ReadFieldXML does not fill this dictionary, so it stays Nothing until something else
      ' assigns it.
      Return _defaultRemoteControllers
    End Get
  End Property

#End Region

#Region "DataStrage用"
  ''' <summary>
  ''' Xmlデータ用
  ''' </summary>
  ''' <param name="dt"></param>
  ''' <param name="dr"></param>
  ''' <remarks></remarks>
  Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
    '順番
    _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
    'textID
    _textID = FixedDatas.ReadFixedDataInteger(dt, dr, "TextID", 0)
    'タイプ名称
    _typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
    ' TypeName is read before the _text assignment below, so the base text starts as the XML type
    ' name. SetLanguageText later changes only _typeName.
    TypeCode = FixedDatas.ReadFixedDataString(dt, dr, "TypeCode", "")
    'TextBase用
    _text = TypeName
    'タイプ区分enum
    _typeEnum = FixedDatas.ReadFixedDataInteger(dt, dr, "TypeEnum", 0)
    'TCC/XCC改では使用停止フラグ
    _hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
    '画像
    _imageName = FixedDatas.ReadFixedDataString(dt, dr, "ImageName", "")

    'CADシンボル名
    _cadNameSys = FixedDatas.ReadFixedDataString(dt, dr, "CadNameSys", "")
    _cadNameFloor = FixedDatas.ReadFixedDataString(dt, dr, "CadNameFloor", "")

    '外気関連
    _isOutsideAir = FixedDatas.ReadFixedDataBoolean(dt, dr, "IsOutsideAir", False)
    _outsideCoolWB = FixedDatas.ReadFixedDataDecimal(dt, dr, "OutsideCoolWB", Decimal.Zero)
    _outsideHeatDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "OutsideHeatDB", Decimal.Zero)

    'リモコン関連
    _remoteControllersNew = New Dictionary(Of Integer, FixedRemoteController)

    ' The comma-separated RemoteControllerKeys string is split into tokens. An empty column yields
    ' one empty token, which TryParse rejects, leaving the dictionary empty.
    Dim remoteKeyStrings() As String = Split(FixedDatas.ReadFixedDataString(dt, dr, "RemoteControllerKeys", ""), ",")
    For Each keyString As String In remoteKeyStrings
      Dim remoteKey As Integer = 0
      ' Non-numeric tokens are skipped. Each accepted key is added with a Nothing value for
      ' ReLinkRelation to fill, and a key listed twice makes Dictionary.Add throw. Example:
      ' "5,abc,7" gives keys 5 and 7.
      If Integer.TryParse(keyString, remoteKey) Then
        _remoteControllersNew.Add(CInt(keyString), Nothing)
      End If
    Next

    '管路摩擦抵抗値
    _r32Coef = FixedDatas.ReadFixedDataDecimal(dt, dr, "R32Coefficient", Decimal.Zero)
    _r32CoefGG104 = FixedDatas.ReadFixedDataDecimal(dt, dr, "R32CoefficientGG104", Decimal.Zero)
    '顕熱比用補正式
    _sensibleFactor = FixedDatas.ReadFixedDataString(dt, dr, "SensibleFactor", "")
    '圧力損失を算出しない
    _excludePressureCalc = FixedDatas.ReadFixedDataBoolean(dt, dr, "ExcludePressureCalc", False)

  End Sub

  ''' <summary>
  ''' リンク再構築(リモコン)
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub ReLinkRelation()
    'リモコン
    For Each controllerKey As Integer In RemoteControllersNew.Keys.ToList
      ' The keys were copied to a list, so writing values back does not change the dictionary
      ' being enumerated. Key 0 is skipped, and keys missing from FixedDatas.RemoteControllers
      ' keep their Nothing value. ReadFieldXML must run first, because RemoteControllersNew is
      ' Nothing before it.
      If controllerKey <> 0 Then
        If FixedDatas.RemoteControllers.Contains(controllerKey) Then
          _remoteControllersNew(controllerKey) = FixedDatas.RemoteControllers(controllerKey)
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' 言語別テキスト
  ''' </summary>
  ''' <param name="lang">0:日本語 1:英語</param>
  ''' <remarks></remarks>
  Public Sub SetLanguageText(ByVal lang As GlobalModule.LanguageKeys)
    ' When the text dictionary is absent or has no entry for _textID, _typeName keeps its current
    ' value. Only _typeName changes here, not the _text set during ReadFieldXML.
    If Not (FixedDatas.Text_Dictionary Is Nothing) AndAlso FixedDatas.Text_Dictionary.ContainsKey(_textID) Then
      '名称
      _typeName = FixedDatas.Text_Dictionary.Item(_textID).Text(lang)
    End If
  End Sub
#End Region

#Region "機能メソッド"

  ''' <summary>画像表示用文字CAD形状</summary>
  ''' <param name="isTopView"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ImageViewName(ByVal isTopView As Boolean) As String
    ' For the top view, returns the floor CAD name with "@TopView" appended, so "ABC" becomes
    ' "ABC@TopView", or an empty string when there is no floor name. Otherwise it returns the
    ' image name, not CadNameSys.
    If isTopView Then
      'CADTOPVIEW
      If CadNameFloor.Length > 0 Then
        Return CadNameFloor & "@TopView"
      Else
        Return ""
      End If

    Else
      'CADSYS
      Return ImageName
    End If
  End Function

#End Region

End Class
