''' <summary>
''' IMS室内機製品仕様クラス
''' </summary>
<Serializable()> _
Public Class FixedIMS_IuProperty
    Inherits DataFixedKeyObjectItemBase(Of FixedIMS_IuProperties, Integer, FixedIMS_IuProperty)

    ''' <summary>管理コード</summary>
    Protected _unitKey As Integer = 0
    ''' <summary>基本機名</summary>
    Protected _mainUnit As String = ""
    ''' <summary>Panel Model NoからPanel Nameまでを含めた文字列</summary>
    Protected _panelModel As String = ""
    ''' <summary>パネル色</summary>
    Protected _panelColor As String = ""
    ''' <summary>ユニットの高さ [cm]</summary>
    Protected _height As Integer = 0
    ''' <summary>ユニットの幅 [cm]</summary>
    Protected _width As Integer = 0
    ''' <summary>ユニットの奥行 [cm]</summary>
    Protected _depth As Integer = 0
    ''' <summary>パネルの高さ [cm]</summary>
    Protected _panelHeight As Integer = 0
    ''' <summary>パネルの幅 [cm]</summary>
    Protected _panelWidth As Integer = 0
    ''' <summary>パネルの奥行 [cm]</summary>
    Protected _panelDepth As Integer = 0
    ''' <summary>重量（本体のみ） [kg]</summary>
    Protected _unitWeight As Decimal = Decimal.Zero
    ''' <summary>重量（パネルケースのみ） [kg]</summary>
    Protected _panelWeight As Decimal = Decimal.Zero
    ''' <summary>熱交換器</summary>
    Protected _heatExchanger As String = ""
    ''' <summary>防音対策</summary>
    Protected _soundproof As String = ""
    ''' <summary>送風機構造</summary>
    Protected _fanType As String = ""
    ''' <summary>風量 (Hコード) [m3/min]</summary>
    Protected _airflowH As Decimal = Decimal.Zero
    ''' <summary>風量 (MHコード) [m3/min]</summary>
    Protected _airflowMH As Decimal = Decimal.Zero
    ''' <summary>風量 (Mコード) [m3/min]</summary>
    Protected _airflowM As Decimal = Decimal.Zero
    ''' <summary>風量 (MLコード) [m3/min]</summary>
    Protected _airflowML As Decimal = Decimal.Zero
    ''' <summary>風量 (Lコード) [m3/min]</summary>
    Protected _airflowL As Decimal = Decimal.Zero
    ''' <summary>送風機モータ</summary>
    Protected _fanMotor As String = ""
    ''' <summary>出荷時機外静圧 [Pa]</summary>
    Protected _pressureFactory As Decimal = Decimal.Zero
    ''' <summary>最大機外静圧 [Pa]</summary>
    Protected _staticPressure As Decimal = Decimal.Zero
    ''' <summary>空気清浄装置</summary>
    Protected _airFilter As String = ""
    ''' <summary>制御ボックス</summary>
    Protected _controller As String = ""
    ''' <summary>ドレーン管径　[mm]</summary>
    Protected _drainDiameter As String = ""
    ''' <summary>ドレーン揚程　[cm]</summary>
    Protected _drainLift As Decimal = Decimal.Zero
    ''' <summary>圧力（冷房）H[Pa]（サイレント中エネルギー）</summary>
    Protected _pressureH As String = ""
    ''' <summary>圧力（冷房）MH[Pa]（中エネルギー）</summary>
    Protected _pressureMH As String = ""
    ''' <summary>圧力（冷房）M[Pa]（サイレント中／小エネルギー）</summary>
    Protected _pressureM As String = ""
    ''' <summary>圧力（冷房）ML[Pa]（サイレント小エネルギー）</summary>
    Protected _pressureML As String = ""
    ''' <summary>圧力（冷房）L[Pa]（超サイレント小エネルギー）</summary>
    Protected _pressureL As String = ""
    ''' <summary>消費電力（冷房）H[Watt]（サイレント中エネルギー）</summary>
    Protected _powerH As String = ""
    ''' <summary>消費電力（冷房）MH[Watt]（中エネルギー）</summary>
    Protected _powerMH As String = ""
    ''' <summary>消費電力（冷房）M[Watt]（サイレント中／小エネルギー）</summary>
    Protected _powerM As String = ""
    ''' <summary>消費電力（冷房）ML[Watt]（サイレント小エネルギー）</summary>
    Protected _powerML As String = ""
    ''' <summary>消費電力（冷房）L[Watt]（超サイレント小エネルギー）</summary>
    Protected _powerL As String = ""
    ''' <summary>系列</summary>
    Protected _series As String = ""

    'コンストラクタ
    Public Sub New(ByVal ownerCollection As FixedIMS_IuProperties, ByVal key As Integer)
        ' The base item receives the owning collection and the row's Key. All spec fields stay at
        ' their initial values until ReadFieldXML is called.
        Call MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>管理コード</summary>
    Public ReadOnly Property UnitKey() As Integer
        Get
            ' Read from the UnitKey column. This is separate from the item key, which the
            ' collection takes from the Key column, and the shown code does not require the two to
            ' match.
            Return _unitKey
        End Get
    End Property

    ''' <summary>基本機名</summary>
    Public ReadOnly Property MainUnit() As String
        Get
            Return _mainUnit
        End Get
    End Property

    ''' <summary>Panel Model NoからPanel Nameまでを含めた文字列</summary>
    Public ReadOnly Property PanelModel() As String
        Get
            Return _panelModel
        End Get
    End Property

    ''' <summary>パネル色</summary>
    Public ReadOnly Property PanelColor() As String
        Get
            Return _panelColor
        End Get
    End Property

    ''' <summary>ユニットの高さ [cm]</summary>
    Public ReadOnly Property Height() As Integer
        Get
            ' The dimensions are whole numbers; a row that leaves them out reads as 0, the
            ' fallback passed in ReadFieldXML.
            Return _height
        End Get
    End Property

    ''' <summary>ユニットの幅 [cm]</summary>
    Public ReadOnly Property Width() As Integer
        Get
            Return _width
        End Get
    End Property

    ''' <summary>ユニットの奥行 [cm]</summary>
    Public ReadOnly Property Depth() As Integer
        Get
            Return _depth
        End Get
    End Property

    ''' <summary>パネルの高さ [cm]</summary>
    Public ReadOnly Property PanelHeight() As Integer
        Get
            Return _panelHeight
        End Get
    End Property

    ''' <summary>パネルの幅 [cm]</summary>
    Public ReadOnly Property PanelWidth() As Integer
        Get
            Return _panelWidth
        End Get
    End Property

    ''' <summary>パネルの奥行 [cm]</summary>
    Public ReadOnly Property PanelDepth() As Integer
        Get
            Return _panelDepth
        End Get
    End Property

    ''' <summary>重量（本体のみ） [kg]</summary>
    Public ReadOnly Property UnitWeight() As Decimal
        Get
            ' Weights are Decimal, so fractional kilograms from the XML are kept without binary
            ' rounding.
            Return _unitWeight
        End Get
    End Property

    ''' <summary>重量（パネルケースのみ） [kg]</summary>
    Public ReadOnly Property PanelWeight() As Decimal
        Get
            Return _panelWeight
        End Get
    End Property

    ''' <summary>熱交換器</summary>
    Public ReadOnly Property HeatExchanger() As String
        Get
            Return _heatExchanger
        End Get
    End Property

    ''' <summary>防音対策</summary>
    Public ReadOnly Property Soundproof() As String
        Get
            Return _soundproof
        End Get
    End Property

    ''' <summary>送風機構造</summary>
    Public ReadOnly Property FanType() As String
        Get
            Return _fanType
        End Get
    End Property

    ''' <summary>風量 (Hコード) [m3/min]</summary>
    Public ReadOnly Property AirflowH() As Decimal
        Get
            ' The five airflow steps, H, MH, M, ML and L, are stored as separate Decimals. Nothing
            ' here checks that they are in descending order.
            Return _airflowH
        End Get
    End Property

    ''' <summary>風量 (MHコード) [m3/min]</summary>
    Public ReadOnly Property AirflowMH() As Decimal
        Get
            Return _airflowMH
        End Get
    End Property

    ''' <summary>風量 (Mコード) [m3/min]</summary>
    Public ReadOnly Property AirflowM() As Decimal
        Get
            Return _airflowM
        End Get
    End Property

    ''' <summary>風量 (MLコード) [m3/min]</summary>
    Public ReadOnly Property AirflowML() As Decimal
        Get
            Return _airflowML
        End Get
    End Property

    ''' <summary>風量 (Lコード) [m3/min]</summary>
    Public ReadOnly Property AirflowL() As Decimal
        Get
            Return _airflowL
        End Get
    End Property

    ''' <summary>送風機モータ</summary>
    Public ReadOnly Property FanMotor() As String
        Get
            Return _fanMotor
        End Get
    End Property

    ''' <summary>出荷時機外静圧 [Pa]</summary>
    Public ReadOnly Property PressureFactory() As Decimal
        Get
            ' Both static pressure values are numeric and read with Decimal.Zero as fallback,
            ' unlike the per-step pressures below, which are kept as text.
            Return _pressureFactory
        End Get
    End Property

    ''' <summary>最大機外静圧 [Pa]</summary>
    Public ReadOnly Property StaticPressure() As Decimal
        Get
            Return _staticPressure
        End Get
    End Property

    ''' <summary>空気清浄装置</summary>
    Public ReadOnly Property AirFilter() As String
        Get
            Return _airFilter
        End Get
    End Property

    ''' <summary>制御ボックス</summary>
    Public ReadOnly Property Controller() As String
        Get
            Return _controller
        End Get
    End Property

    ''' <summary>ドレーン管径 [mm]</summary>
    Public ReadOnly Property DrainDiameter() As String
        Get
            ' The drain diameter is kept as the stored text, even though its summary gives a unit.
            ' Any numeric use needs the caller to parse it and to handle the "" fallback.
            Return _drainDiameter
        End Get
    End Property

    ''' <summary>ドレーン揚程 [cm]</summary>
    Public ReadOnly Property DrainLift() As Decimal
        Get
            Return _drainLift
        End Get
    End Property

    ''' <summary>圧力（冷房）H[Pa]（サイレント中エネルギー）</summary>
    Public ReadOnly Property PressureH() As String
        Get
            ' The per-step pressure and power values are strings returned exactly as read. No
            ' parsing or unit conversion happens in this class, so an empty string means the
            ' column gave no value.
            Return _pressureH
        End Get
    End Property

    ''' <summary>圧力（冷房）MH[Pa]（中エネルギー）</summary>
    Public ReadOnly Property PressureMH() As String
        Get
            Return _pressureMH
        End Get
    End Property

    ''' <summary>圧力（冷房）M[Pa]（サイレント中／小エネルギー）</summary>
    Public ReadOnly Property PressureM() As String
        Get
            Return _pressureM
        End Get
    End Property

    ''' <summary>圧力（冷房）ML[Pa]（サイレント小エネルギー）</summary>
    Public ReadOnly Property PressureML() As String
        Get
            Return _pressureML
        End Get
    End Property

    ''' <summary>圧力（冷房）L[Pa]（超サイレント小エネルギー）</summary>
    Public ReadOnly Property PressureL() As String
        Get
            Return _pressureL
        End Get
    End Property

    ''' <summary>消費電力（冷房）H[Watt]（サイレント中エネルギー）</summary>
    Public ReadOnly Property PowerH() As String
        Get
            Return _powerH
        End Get
    End Property

    ''' <summary>消費電力（冷房）MH[Watt]（中エネルギー）</summary>
    Public ReadOnly Property PowerMH() As String
        Get
            Return _powerMH
        End Get
    End Property

    ''' <summary>消費電力（冷房）M[Watt]（サイレント中／小エネルギー）</summary>
    Public ReadOnly Property PowerM() As String
        Get
            Return _powerM
        End Get
    End Property

    ''' <summary>消費電力（冷房）ML[Watt]（サイレント小エネルギー）</summary>
    Public ReadOnly Property PowerML() As String
        Get
            Return _powerML
        End Get
    End Property

    ''' <summary>消費電力（冷房）L[Watt]（超サイレント小エネルギー）</summary>
    Public ReadOnly Property PowerL() As String
        Get
            Return _powerL
        End Get
    End Property

    ''' <summary>系列</summary>
    Public ReadOnly Property Series() As String
        Get
            ' Series is plain text read last in ReadFieldXML. No lookup or grouping on it happens
            ' in this class.
            Return _series
        End Get
    End Property

    ''' <summary>
    ''' XMLのDataSet(DataTable)の読込み
    ''' </summary>
    ''' <param name="dt">読込むDataSet(DataTable)</param>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        'Propertyの設定
        _unitKey = FixedDatas.ReadFixedDataInteger(dt, dr, "UnitKey", 0)
        ' Each field is read through a FixedDatas helper with a typed fallback: "" for text, 0 for
        ' integers and Decimal.Zero for decimals. The order of these calls has no effect, because
        ' each one sets one field independently.
        _mainUnit = FixedDatas.ReadFixedDataString(dt, dr, "MainUnit", "")
        _panelModel = FixedDatas.ReadFixedDataString(dt, dr, "PanelModel", "")
        _panelColor = FixedDatas.ReadFixedDataString(dt, dr, "PanelColor", "")
        ' The unit and panel sizes are read as integers, so the XML must hold whole numbers for
        ' these columns.
        _height = FixedDatas.ReadFixedDataInteger(dt, dr, "Height", 0)
        _width = FixedDatas.ReadFixedDataInteger(dt, dr, "Width", 0)
        _depth = FixedDatas.ReadFixedDataInteger(dt, dr, "Depth", 0)
        _panelHeight = FixedDatas.ReadFixedDataInteger(dt, dr, "PanelHeight", 0)
        _panelWidth = FixedDatas.ReadFixedDataInteger(dt, dr, "PanelWidth", 0)
        _panelDepth = FixedDatas.ReadFixedDataInteger(dt, dr, "PanelDepth", 0)
        ' The unit body and panel weights are read separately, so a total weight needs the caller
        ' to add them.
        _unitWeight = FixedDatas.ReadFixedDataDecimal(dt, dr, "UnitWeight", Decimal.Zero)
        _panelWeight = FixedDatas.ReadFixedDataDecimal(dt, dr, "PanelWeight", Decimal.Zero)
        _heatExchanger = FixedDatas.ReadFixedDataString(dt, dr, "HeatExchanger", "")
        _soundproof = FixedDatas.ReadFixedDataString(dt, dr, "Soundproof", "")
        _fanType = FixedDatas.ReadFixedDataString(dt, dr, "FanType", "")
        ' The airflow steps are numeric, while the matching pressure and power steps later in this
        ' method are read as strings.
        _airflowH = FixedDatas.ReadFixedDataDecimal(dt, dr, "AirflowH", Decimal.Zero)
        _airflowMH = FixedDatas.ReadFixedDataDecimal(dt, dr, "AirflowMH", Decimal.Zero)
        _airflowM = FixedDatas.ReadFixedDataDecimal(dt, dr, "AirflowM", Decimal.Zero)
        _airflowML = FixedDatas.ReadFixedDataDecimal(dt, dr, "AirflowML", Decimal.Zero)
        _airflowL = FixedDatas.ReadFixedDataDecimal(dt, dr, "AirflowL", Decimal.Zero)
        _fanMotor = FixedDatas.ReadFixedDataString(dt, dr, "FanMotor", "")
        ' These two are the only pressure values parsed as Decimal in this class.
        _pressureFactory = FixedDatas.ReadFixedDataDecimal(dt, dr, "PressureFactory", Decimal.Zero)
        _staticPressure = FixedDatas.ReadFixedDataDecimal(dt, dr, "StaticPressure", Decimal.Zero)
        _airFilter = FixedDatas.ReadFixedDataString(dt, dr, "AirFilter", "")
        _controller = FixedDatas.ReadFixedDataString(dt, dr, "Controller", "")
        ' The drain diameter is read as text, while the drain lift on the next line is read as a
        ' Decimal.
        _drainDiameter = FixedDatas.ReadFixedDataString(dt, dr, "DrainDiameter", "")
        _drainLift = FixedDatas.ReadFixedDataDecimal(dt, dr, "DrainLift", Decimal.Zero)
        ' The five cooling pressures are read as strings, so they are stored without validation.
        _pressureH = FixedDatas.ReadFixedDataString(dt, dr, "PressureH", "")
        _pressureMH = FixedDatas.ReadFixedDataString(dt, dr, "PressureMH", "")
        _pressureM = FixedDatas.ReadFixedDataString(dt, dr, "PressureM", "")
        _pressureML = FixedDatas.ReadFixedDataString(dt, dr, "PressureML", "")
        _pressureL = FixedDatas.ReadFixedDataString(dt, dr, "PressureL", "")
        ' The five cooling power values are read as strings as well, in the same H to L order as
        ' the pressures.
        _powerH = FixedDatas.ReadFixedDataString(dt, dr, "PowerH", "")
        _powerMH = FixedDatas.ReadFixedDataString(dt, dr, "PowerMH", "")
        _powerM = FixedDatas.ReadFixedDataString(dt, dr, "PowerM", "")
        _powerML = FixedDatas.ReadFixedDataString(dt, dr, "PowerML", "")
        _powerL = FixedDatas.ReadFixedDataString(dt, dr, "PowerL", "")
        _series = FixedDatas.ReadFixedDataString(dt, dr, "Series", "")
    End Sub

End Class

''' <summary>
''' IMS室内機製品仕様コレクション
''' </summary>
Public Class FixedIMS_IuProperties
    Inherits DataFixedKeyCollectionBase(Of FixedIMS_IuProperties, Integer, FixedIMS_IuProperty)

    'FixedData.XMLの構成名
    Private Const _xmlDataSetName As String = "07_UnitProperties"
    ''' <summary>
    ''' Table inside the "07_UnitProperties" data set, which FixedIMS_OuProperties also uses for its
    ''' own table.
    ''' </summary>
    Private Const _xmlTableName As String = "IMS_IndoorUnit_Property"

    ''' <summary>
    ''' Builds the collection from the XML data sets. If the data set or table is missing, the
    ''' constructor returns early and leaves the collection empty.
    ''' </summary>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' The names are compared upper-cased, so the data set name matches regardless of case.
        Dim xmlDataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper())
        If xmlDataSet Is Nothing Then Exit Sub

        If xmlDataSet.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = xmlDataSet.Tables(_xmlTableName)

            ' Adds a computed Int32 copy of the text Key column so rows sort by number. Keys
            ' "9","10","100" sort as 9, 10, 100 and not as the text order "10","100","9". This
            ' changes the shared DataTable: adding IKey a second time to the same table throws
            ' DuplicateNameException, and a Key that cannot convert to Int32 makes the expression
            ' fail.
            dt.Columns.Add("IKey", GetType(Integer), "Convert(Key, 'System.Int32')")

            ' An empty filter selects every row; the sort string puts them in ascending IKey order
            ' before they are added.
            Dim dr() As DataRow = dt.Select("", "IKey ASC")
            For Each r As DataRow In dr
                ' Items are added in ascending key order. Each item that Add returns is filled
                ' from its row, and CInt converts the text Key to the integer key.
                Add(CInt(r("Key"))).ReadFieldXML(dt, r)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Factory override that gives the base collection a new item bound to this collection and key.
    ''' It returns Object to match the base signature.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedIMS_IuProperty(Me, key)
    End Function

End Class

''' <summary>
''' IMS室外機製品仕様クラス
''' </summary>
<Serializable()> _
Public Class FixedIMS_OuProperty
    Inherits DataFixedKeyObjectItemBase(Of FixedIMS_OuProperties, Integer, FixedIMS_OuProperty)

    ''' <summary>管理コード</summary>
    Protected _unitKey As Integer = 0
    ''' <summary>ユニット種別</summary>
    Protected _unitType As String = ""
    ''' <summary>起動電流</summary>
    Protected _startingCurrent As String = ""
    ''' <summary>名称</summary>
    Protected _description As String = ""
    ''' <summary>地域コード</summary>
    Protected _regionCode As String = ""
    ''' <summary>梱包サイズ　奥行 (D) [cm]</summary>
    Protected _packingDepth As Integer = 0
    ''' <summary>梱包サイズ　幅 (W) [cm]</summary>
    Protected _packingWidth As Integer = 0
    ''' <summary>梱包サイズ　高さ (H) [cm]</summary>
    Protected _packingHeight As Integer = 0
    ''' <summary>ユニットサイズ　奥行 (D) [cm]</summary>
    Protected _unitDepth As Integer = 0
    ''' <summary>ユニットサイズ　幅 (W) [cm]</summary>
    Protected _unitWidth As Integer = 0
    ''' <summary>ユニットサイズ　高さ (H) [cm]</summary>
    Protected _unitHeight As Integer = 0
    ''' <summary>重量（梱包） [kg]</summary>
    Protected _weightPacking As Decimal = Decimal.Zero
    ''' <summary>重量（本体） [kg]</summary>
    Protected _weightUnit As Decimal = Decimal.Zero
    ''' <summary>本体色</summary>
    Protected _color As String = ""
    ''' <summary>圧縮機種類</summary>
    Protected _compType As String = ""
    ''' <summary>圧縮機モータ種類</summary>
    Protected _compMotor As String = ""
    ''' <summary>プロペラファン構造</summary>
    Protected _fanType As String = ""
    ''' <summary>プロペラファンモータ</summary>
    Protected _fanMotor As String = ""
    ''' <summary>プロペラファン風量 [m3/min]</summary>
    Protected _fanAir As Decimal = Decimal.Zero
    ''' <summary>熱交換器</summary>
    Protected _heatExchanger As String = ""
    ''' <summary>冷媒制御方式</summary>
    Protected _gasType As String = ""
    ''' <summary>冷媒チャージ量 [kg]</summary>
    Protected _preCharge As Decimal = Decimal.Zero
    ''' <summary>高圧圧力スイッチ [MPa]</summary>
    Protected _highPressureSwitch As String = ""
    ''' <summary>室内外制御配線長さ(1000) [m]</summary>
    Protected _wiring1000 As String = ""
    ''' <summary>室内外制御配線長さ(2000) [m]</summary>
    Protected _wiring2000 As String = ""
    ''' <summary>冷媒配管接続方法(ガス側)</summary>
    Protected _gasConnect As String = ""
    ''' <summary>冷媒配管接続方法(液側)</summary>
    Protected _liquidConnect As String = ""
    ''' <summary>圧力（冷房）</summary>
    Protected _pressureCool As String = ""
    ''' <summary>圧力（暖房）</summary>
    Protected _pressureHeat As String = ""
    ''' <summary>消費電力（冷房）</summary>
    Protected _powerCool As String = ""
    ''' <summary>消費電力（暖房）</summary>
    Protected _powerHeat As String = ""
    ''' <summary>接続可能室内機台数</summary>
    Protected _noUnits As String = ""
    ''' <summary>系列</summary>
    Protected _series As String = ""

    'コンストラクタ
    Public Sub New(ByVal ownerCollection As FixedIMS_OuProperties, ByVal key As Integer)
        ' Hands the owning collection and key to the base item; the remaining fields are filled
        ' only by ReadFieldXML.
        Call MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>管理コード</summary>
    Public ReadOnly Property UnitKey() As Integer
        Get
            ' Read from the UnitKey column, separately from the item key, which comes from the Key
            ' column.
            Return _unitKey
        End Get
    End Property

    ''' <summary>ユニット種別</summary>
    Public ReadOnly Property UnitType() As String
        Get
            Return _unitType
        End Get
    End Property

    ''' <summary>起動電流</summary>
    Public ReadOnly Property StartingCurrent() As String
        Get
            Return _startingCurrent
        End Get
    End Property

    ''' <summary>名称</summary>
    Public ReadOnly Property Description() As String
        Get
            ' Holds the Description column text as read. Unlike FixedLeakDetectorIF, this class
            ' has no SetLanguageText step that replaces it with translated text.
            Return _description
        End Get
    End Property

    ''' <summary>地域コード</summary>
    Public ReadOnly Property RegionCode() As String
        Get
            Return _regionCode
        End Get
    End Property

    ''' <summary>梱包サイズ　奥行 (D) [cm]</summary>
    Public ReadOnly Property PackingDepth() As Integer
        Get
            ' The packing and unit dimensions are whole numbers, with 0 when the column gave none.
            Return _packingDepth
        End Get
    End Property

    ''' <summary>梱包サイズ　幅 (W) [cm]</summary>
    Public ReadOnly Property PackingWidth() As Integer
        Get
            Return _packingWidth
        End Get
    End Property

    ''' <summary>梱包サイズ　高さ (H) [cm]</summary>
    Public ReadOnly Property PackingHeight() As Integer
        Get
            Return _packingHeight
        End Get
    End Property

    ''' <summary>ユニットサイズ　奥行 (D) [cm]</summary>
    Public ReadOnly Property UnitDepth() As Integer
        Get
            Return _unitDepth
        End Get
    End Property

    ''' <summary>ユニットサイズ　幅 (W) [cm]</summary>
    Public ReadOnly Property UnitWidth() As Integer
        Get
            Return _unitWidth
        End Get
    End Property

    ''' <summary>ユニットサイズ　高さ (H) [cm]</summary>
    Public ReadOnly Property UnitHeight() As Integer
        Get
            Return _unitHeight
        End Get
    End Property

    ''' <summary>重量（梱包） [kg]</summary>
    Public ReadOnly Property WeightPacking() As Decimal
        Get
            ' The packed and unit weights are separate Decimals, so the difference between them is
            ' left to the caller.
            Return _weightPacking
        End Get
    End Property

    ''' <summary>重量（本体） [kg]</summary>
    Public ReadOnly Property WeightUnit() As Decimal
        Get
            Return _weightUnit
        End Get
    End Property

    ''' <summary>本体色</summary>
    Public ReadOnly Property Color() As String
        Get
            Return _color
        End Get
    End Property

    ''' <summary>圧縮機種類</summary>
    Public ReadOnly Property CompType() As String
        Get
            Return _compType
        End Get
    End Property

    ''' <summary>圧縮機モータ種類</summary>
    Public ReadOnly Property CompMotor() As String
        Get
            Return _compMotor
        End Get
    End Property

    ''' <summary>プロペラファン構造</summary>
    Public ReadOnly Property FanType() As String
        Get
            Return _fanType
        End Get
    End Property

    ''' <summary>プロペラファンモータ</summary>
    Public ReadOnly Property FanMotor() As String
        Get
            Return _fanMotor
        End Get
    End Property

    ''' <summary>プロペラファン風量 [m3/min]</summary>
    Public ReadOnly Property FanAir() As Decimal
        Get
            ' The fan airflow is numeric. Most other technical values in this class, such as
            ' wiring lengths, pressures and power, are kept as text.
            Return _fanAir
        End Get
    End Property

    ''' <summary>熱交換器</summary>
    Public ReadOnly Property HeatExchanger() As String
        Get
            Return _heatExchanger
        End Get
    End Property

    ''' <summary>冷媒制御方式</summary>
    Public ReadOnly Property GasType() As String
        Get
            Return _gasType
        End Get
    End Property

    ''' <summary>冷媒チャージ量 [kg]</summary>
    Public ReadOnly Property PreCharge() As Decimal
        Get
            ' The pre-charge amount is a Decimal read with Decimal.Zero as fallback, so a missing
            ' value reads as zero kilograms.
            Return _preCharge
        End Get
    End Property

    ''' <summary>高圧圧力スイッチ [MPa]</summary>
    Public ReadOnly Property HighPressureSwitch() As String
        Get
            ' The pressure switch rating is kept as the stored text, even though its summary gives
            ' a unit.
            Return _highPressureSwitch
        End Get
    End Property

    ''' <summary>室内外制御配線長さ(1000) [m]</summary>
    Public ReadOnly Property Wiring1000() As String
        Get
            ' The two wiring lengths are separate text fields, returned as read.
            Return _wiring1000
        End Get
    End Property

    ''' <summary>室内外制御配線長さ(2000) [m]</summary>
    Public ReadOnly Property Wiring2000() As String
        Get
            Return _wiring2000
        End Get
    End Property

    ''' <summary>冷媒配管接続方法(ガス側)</summary>
    Public ReadOnly Property GasConnect() As String
        Get
            Return _gasConnect
        End Get
    End Property

    ''' <summary>冷媒配管接続方法(液側)</summary>
    Public ReadOnly Property LiquidConnect() As String
        Get
            Return _liquidConnect
        End Get
    End Property

    ''' <summary>圧力（冷房）</summary>
    Public ReadOnly Property PressureCool() As String
        Get
            Return _pressureCool
        End Get
    End Property

    ''' <summary>圧力（暖房）</summary>
    Public ReadOnly Property PressureHeat() As String
        Get
            Return _pressureHeat
        End Get
    End Property

    ''' <summary>消費電力（冷房）</summary>
    Public ReadOnly Property PowerCool() As String
        Get
            Return _powerCool
        End Get
    End Property

    ''' <summary>消費電力（暖房）</summary>
    Public ReadOnly Property PowerHeat() As String
        Get
            Return _powerHeat
        End Get
    End Property

    ''' <summary>接続可能室内機台数</summary>
    Public ReadOnly Property NoUnits() As String
        Get
            ' The connectable indoor unit count is text, not a number, so it may hold whatever
            ' notation the XML uses. Callers needing a count must parse it.
            Return _noUnits
        End Get
    End Property

    ''' <summary>系列</summary>
    Public ReadOnly Property Series() As String
        Get
            Return _series
        End Get
    End Property

    ''' <summary>
    ''' XMLのDataSet(DataTable)の読込み
    ''' </summary>
    ''' <param name="dt">読込むDataSet(DataTable)</param>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        'Propertyの設定
        _unitKey = FixedDatas.ReadFixedDataInteger(dt, dr, "UnitKey", 0)
        ' Each column is read with a typed fallback of "", 0 or Decimal.Zero. The calls are
        ' independent, so their order does not matter.
        _unitType = FixedDatas.ReadFixedDataString(dt, dr, "UnitType", "")
        _startingCurrent = FixedDatas.ReadFixedDataString(dt, dr, "StartingCurrent", "")
        _description = FixedDatas.ReadFixedDataString(dt, dr, "Description", "")
        _regionCode = FixedDatas.ReadFixedDataString(dt, dr, "RegionCode", "")
        ' The packing sizes come before the unit sizes, and each is read as an integer in D, W, H
        ' order.
        _packingDepth = FixedDatas.ReadFixedDataInteger(dt, dr, "PackingDepth", 0)
        _packingWidth = FixedDatas.ReadFixedDataInteger(dt, dr, "PackingWidth", 0)
        _packingHeight = FixedDatas.ReadFixedDataInteger(dt, dr, "PackingHeight", 0)
        _unitDepth = FixedDatas.ReadFixedDataInteger(dt, dr, "UnitDepth", 0)
        _unitWidth = FixedDatas.ReadFixedDataInteger(dt, dr, "UnitWidth", 0)
        _unitHeight = FixedDatas.ReadFixedDataInteger(dt, dr, "UnitHeight", 0)
        ' Weights are read as Decimal so fractional kilograms are kept.
        _weightPacking = FixedDatas.ReadFixedDataDecimal(dt, dr, "WeightPacking", Decimal.Zero)
        _weightUnit = FixedDatas.ReadFixedDataDecimal(dt, dr, "WeightUnit", Decimal.Zero)
        _color = FixedDatas.ReadFixedDataString(dt, dr, "Color", "")
        _compType = FixedDatas.ReadFixedDataString(dt, dr, "CompType", "")
        _compMotor = FixedDatas.ReadFixedDataString(dt, dr, "CompMotor", "")
        _fanType = FixedDatas.ReadFixedDataString(dt, dr, "FanType", "")
        _fanMotor = FixedDatas.ReadFixedDataString(dt, dr, "FanMotor", "")
        ' FanAir is the only airflow value for the outdoor unit, unlike the five airflow steps in
        ' the indoor class.
        _fanAir = FixedDatas.ReadFixedDataDecimal(dt, dr, "FanAir", Decimal.Zero)
        _heatExchanger = FixedDatas.ReadFixedDataString(dt, dr, "HeatExchanger", "")
        _gasType = FixedDatas.ReadFixedDataString(dt, dr, "GasType", "")
        ' The refrigerant pre-charge is the other numeric technical value here; the connection and
        ' pressure values that follow are text.
        _preCharge = FixedDatas.ReadFixedDataDecimal(dt, dr, "PreCharge", Decimal.Zero)
        _highPressureSwitch = FixedDatas.ReadFixedDataString(dt, dr, "HighPressureSwitch", "")
        _wiring1000 = FixedDatas.ReadFixedDataString(dt, dr, "Wiring1000", "")
        _wiring2000 = FixedDatas.ReadFixedDataString(dt, dr, "Wiring2000", "")
        _gasConnect = FixedDatas.ReadFixedDataString(dt, dr, "GasConnect", "")
        _liquidConnect = FixedDatas.ReadFixedDataString(dt, dr, "LiquidConnect", "")
        ' The cooling and heating pressure and power values are read as strings without parsing.
        _pressureCool = FixedDatas.ReadFixedDataString(dt, dr, "PressureCool", "")
        _pressureHeat = FixedDatas.ReadFixedDataString(dt, dr, "PressureHeat", "")
        _powerCool = FixedDatas.ReadFixedDataString(dt, dr, "PowerCool", "")
        _powerHeat = FixedDatas.ReadFixedDataString(dt, dr, "PowerHeat", "")
        ' The connectable unit count is read as text, so a value that is not numeric is stored
        ' unchanged.
        _noUnits = FixedDatas.ReadFixedDataString(dt, dr, "NoUnits", "")
        _series = FixedDatas.ReadFixedDataString(dt, dr, "Series", "")
    End Sub

End Class

''' <summary>
''' IMS室外機製品仕様コレクション
''' </summary>
<Serializable()> _
Public Class FixedIMS_OuProperties
    Inherits DataFixedKeyCollectionBase(Of FixedIMS_OuProperties, Integer, FixedIMS_OuProperty)

    'FixedData.XMLの構成名
    Private Const _xmlDataSetName As String = "07_UnitProperties"
    ''' <summary>
    ''' Separate table in the same "07_UnitProperties" data set, so the IKey column added here does
    ''' not clash with the one added to the indoor table.
    ''' </summary>
    Private Const _xmlTableName As String = "IMS_OutdoorUnit_Property"

    ''' <summary>
    ''' Fills the collection from the outdoor table. If the data set or table is missing, the
    ''' constructor returns early and leaves the collection empty.
    ''' </summary>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' The data set name is matched upper-cased, so its case does not matter.
        Dim xmlDataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper())
        If xmlDataSet Is Nothing Then Exit Sub

        If xmlDataSet.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = xmlDataSet.Tables(_xmlTableName)

            ' The computed Int32 IKey column lets rows sort numerically, for example 9, 10, 100.
            ' Running this on the same table twice throws DuplicateNameException, and a
            ' non-numeric Key makes the conversion expression fail.
            dt.Columns.Add("IKey", GetType(Integer), "Convert(Key, 'System.Int32')")

            ' An empty filter selects every row, sorted by IKey ascending.
            Dim dr() As DataRow = dt.Select("", "IKey ASC")
            For Each r As DataRow In dr
                ' Items are added in ascending numeric key order, and each is filled from its row.
                Add(CInt(r("Key"))).ReadFieldXML(dt, r)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Factory override that supplies the base collection with outdoor items bound to this
    ''' collection and key.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedIMS_OuProperty(Me, key)
    End Function

End Class
