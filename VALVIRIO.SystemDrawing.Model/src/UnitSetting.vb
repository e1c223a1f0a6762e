' Keeps one set of display units and decimal digits for each physical quantity, chosen by region,
' and uses it to convert values between the base unit and the chosen unit and to format them as
' text with unit labels. The region-taking constructor fills the two dictionaries through
' Initialize. After that, Initialize(appConfig) or LoadXml can overwrite entries, and AppendXml
' writes them back as PhisicalUnitTypes elements in the layout LoadXml reads. Conversions go to
' ConvertValue with the region fixed at construction and the unit stored for the quantity, while
' density and rule-of-thumb values combine two stored units. The shared methods map units to and
' from localized labels through ResourceUtility.
Option Strict Off
Option Explicit On
Imports MultiLanguageUtility

Public Class UnitSetting

    ''' <summary>
    ''' Region given to the constructor and passed to every ConvertValue call. Neither Initialize
    ''' overload changes it, so a later Initialize with another region, or a copy from an AppConfig,
    ''' changes units and texts while conversions keep using the constructor's region.
    ''' </summary>
    Private _firstRegion As GlobalModule.FirstRegionKeys = GlobalModule.FirstRegionKeys.None
    ''' <summary>
    ''' Unit chosen for each quantity type. Methods that check ContainsKey fall back to the
    ''' unchanged value, NONE, or kg/metre/kW defaults. BaseUnitToUnitWithUnitText,
    ''' BaseUnitToUnitMaxDecWithUnitText and GetUnitText index it directly, so a missing key throws
    ''' KeyNotFoundException there.
    ''' </summary>
    Private _unitSettingDict As Dictionary(Of GlobalModule.PhysicalUnitType, GlobalModule.PhysicalUnit)
    ''' <summary>
    ''' Digit counts per quantity type, filled with the same eight keys as the unit dictionary. The
    ''' text methods read it only for Capacity and Length (when useAppDigit is set) and for
    ''' Pressure. The other entries are stored and written by AppendXml, but formatting uses fixed
    ''' digits for those types.
    ''' </summary>
    Private _unitDecimalDict As Dictionary(Of GlobalModule.PhysicalUnitType, Integer)
    ''' <summary>
    ''' Keyed by unit rather than by quantity type and shared by every instance, so an edit made
    ''' through UnitDecimalDefaultDict is seen by all UnitSetting objects. For example, mm gets 0
    ''' and inch gets 1, the same Dimension digits the two region branches of Initialize store.
    ''' </summary>
    Private Shared _unitDecimalDefaultDict As Dictionary(Of GlobalModule.PhysicalUnit, Integer) = New Dictionary(Of GlobalModule.PhysicalUnit, Integer)
    ''' <summary>
    ''' Gives the instance a currency label before Initialize runs; every branch of
    ''' Initialize(region) then sets it again.
    ''' </summary>
    Private _currencyUnitText As String = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0015F0058")
    ''' <summary>
    ''' CurrenyToUnitWithUnitText uses this both for Math.Round, which accepts only 0 to 28, and as
    ''' a count for New String, which rejects negative counts.
    ''' </summary>
    Private _currencyDecimal As Integer = 2
    ''' <summary>
    ''' In the shown code this text is only compared with kg/m³ in IsDensityMetric, which picks 3 or
    ''' 4 density digits. Density conversion itself uses the stored Weight and Length units, not
    ''' this label.
    ''' </summary>
    Private _limitDensityUnit As String = ""

    ''' <summary>
    ''' Returns the live dictionary, so callers that change it change this instance's conversions
    ''' and what AppendXml writes.
    ''' </summary>
    Public ReadOnly Property UnitSettingDict As Dictionary(Of GlobalModule.PhysicalUnitType, GlobalModule.PhysicalUnit)
        Get
            Return _unitSettingDict
        End Get
    End Property
    Public ReadOnly Property UnitDecimalDict As Dictionary(Of GlobalModule.PhysicalUnitType, Integer)
        Get
            Return _unitDecimalDict
        End Get
    End Property
    Public Shared ReadOnly Property UnitDecimalDefaultDict As Dictionary(Of GlobalModule.PhysicalUnit, Integer)
        Get
            Return _unitDecimalDefaultDict
        End Get
    End Property
    Public ReadOnly Property CurrencyUnitBracketedText(Optional ByVal foreBracketed As String = "(", Optional ByVal backBracketed As String = ")") As String
        Get
            Dim tmp As String = ""
            ' A blank or whitespace label gives an empty string instead of empty brackets. For
            ' example, the single space set for the Japanese region gives "" rather than "( )".
            If String.IsNullOrWhiteSpace(_currencyUnitText) Then
                Return ""
            Else
                tmp = foreBracketed & _currencyUnitText & backBracketed
            End If
            Return tmp
        End Get
    End Property
    Public Property CurrencyUnitText As String
        Get
            Return _currencyUnitText
        End Get
        Set(value As String)
            _currencyUnitText = value
        End Set
    End Property
    Public Property CurrencyDecimal As Integer
        Get
            Return _currencyDecimal
        End Get
        Set(value As Integer)
            _currencyDecimal = value
        End Set
    End Property
    Public Property LimitDensityUnit As String
        Get
            Return _limitDensityUnit
        End Get
        Set(value As String)
            _limitDensityUnit = value
        End Set
    End Property
    Public ReadOnly Property IsDensityMetric As Boolean
        Get
            ' True only when the label equals kg/m³ exactly, as the metric branch of Initialize
            ' sets it. The North America label lbs/feet³, or any other text read by LoadXml, gives
            ' False, which selects 4 density digits instead of 3.
            Return Me.LimitDensityUnit = "kg/m³"
        End Get
    End Property

    ''' <summary>
    ''' Runs once before the type is first used. The field initializer has already created the empty
    ''' dictionary, and Add would throw if a unit were listed twice.
    ''' </summary>
    Shared Sub New()
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.Celsius, 1)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.FahrenHeit, 1)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.metre, 2)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.feet, 2)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.mm, 0)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.inch, 1)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.m3_h, 0)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.m3_min, 0)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.l_sec, 0)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.cfh, 0)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.cfm, 0)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.kW, 2)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.kcal_h, 0)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.kBTU_h, 2)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.Ton, 1)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.Pa, 0)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.In_WG, 2)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.kg, 3)
        _unitDecimalDefaultDict.Add(GlobalModule.PhysicalUnit.lbs, 3)
    End Sub
    ''' <summary>
    ''' Fresh dictionaries must exist before Initialize runs, because Initialize fills them with Add
    ''' and would throw on a key that is already there.
    ''' </summary>
    Public Sub New(ByVal region As GlobalModule.FirstRegionKeys)
        Me._firstRegion = region
        _unitSettingDict = New Dictionary(Of GlobalModule.PhysicalUnitType, GlobalModule.PhysicalUnit)
        _unitDecimalDict = New Dictionary(Of GlobalModule.PhysicalUnitType, Integer)
        Initialize(region)
    End Sub
    ''' <summary>
    ''' Fills both dictionaries with eight quantity types and sets the currency and density labels
    ''' for a region. Because it uses Add, a second call on an instance that already has entries
    ''' throws ArgumentException. It does not change _firstRegion.
    ''' </summary>
    Public Sub Initialize(ByVal region As GlobalModule.FirstRegionKeys)
        Dim res As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
        ' NorthAmerica gets FahrenHeit, feet, inch, cfm, kBTU_h, In_WG and lbs. Every other value,
        ' including None, takes the metric branch.
        Select Case region
            Case GlobalModule.FirstRegionKeys.NorthAmerica
                '温度設定
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.Temperature, GlobalModule.PhysicalUnit.FahrenHeit)
                '長さ
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.Length, GlobalModule.PhysicalUnit.feet)
                '寸法
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.Dimension, GlobalModule.PhysicalUnit.inch)
                '径
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.Diameter, GlobalModule.PhysicalUnit.inch)
                '風量
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.AirFlow, GlobalModule.PhysicalUnit.cfm)
                '熱量
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.Capacity, GlobalModule.PhysicalUnit.kBTU_h)
                '圧力
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.Pressure, GlobalModule.PhysicalUnit.In_WG)
                '重量
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.Weight, GlobalModule.PhysicalUnit.lbs)

                '温度
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Temperature, 1)
                '長さ
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Length, 2)
                '寸法
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Dimension, 1)
                '径
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Diameter, 1)
                '風量
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.AirFlow, 0)
                '熱量
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Capacity, 2)
                '圧力
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Pressure, 2)
                '重量
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Weight, 3)

                '通貨単位(Price列見出し用)
                _currencyUnitText = res.GetString("D0015F0058")
                _currencyDecimal = 2
                '密度
                _limitDensityUnit = "lbs/feet³"
            ' Metric branch: Dimension digits are 0 for mm and Pressure digits are 0 for Pa, where
            ' North America uses 1 and 2. The other six digit counts are the same in both
            ' branches.
            Case Else

                '温度設定
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.Temperature, GlobalModule.PhysicalUnit.Celsius)
                '長さ
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.Length, GlobalModule.PhysicalUnit.metre)
                '寸法
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.Dimension, GlobalModule.PhysicalUnit.mm)
                '径
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.Diameter, GlobalModule.PhysicalUnit.mm)
                '風量
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.AirFlow, GlobalModule.PhysicalUnit.m3_h)
                '熱量
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.Capacity, GlobalModule.PhysicalUnit.kW)
                '圧力
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.Pressure, GlobalModule.PhysicalUnit.Pa)
                '重量
                _unitSettingDict.Add(GlobalModule.PhysicalUnitType.Weight, GlobalModule.PhysicalUnit.kg)

                '温度
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Temperature, 1)
                '長さ
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Length, 2)
                '寸法
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Dimension, 0)
                '径
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Diameter, 1)
                '風量
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.AirFlow, 0)
                '熱量
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Capacity, 2)
                '圧力
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Pressure, 0)
                '重量
                _unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Weight, 3)

                ' Only the currency differs among the metric regions. NorthAmerica never reaches
                ' this inner Select, so its Case Else covers None and any region not named here.
                Select Case region
                    Case GlobalModule.FirstRegionKeys.Europe
                        CurrencyUnitText = res.GetString("D0015F0057")
                        CurrencyDecimal = 2
                    Case GlobalModule.FirstRegionKeys.MiddleEast
                        CurrencyUnitText = res.GetString("D0015F0058")
                        CurrencyDecimal = 2
                    Case GlobalModule.FirstRegionKeys.Global
                        CurrencyUnitText = res.GetString("D0015F0058")
                        CurrencyDecimal = 2
                    Case GlobalModule.FirstRegionKeys.Japanese
                        ' The single space keeps a separator in CurrenyToUnitWithUnitText output,
                        ' while CurrencyUnitBracketedText treats it as blank and returns an empty
                        ' string. With 0 digits, prices round to whole numbers.
                        CurrencyUnitText = " " '空白 12/02/15
                        CurrencyDecimal = 0
                    Case Else
                        CurrencyUnitText = res.GetString("D0015F0058")
                        CurrencyDecimal = 2
                End Select
                '密度
                _limitDensityUnit = "kg/m³"
        End Select

    End Sub

    ''' <summary>AppConfig.xmlのテンプレート設定を読み込み</summary>
    Public Sub Initialize(ByRef appConfig As AppConfig)
        ' Nothing is a no-op. Otherwise the eight unit and digit entries are overwritten or added
        ' from appConfig.UnitSetting. The source dictionaries are indexed without a check, so each
        ' of the eight types must exist there; if one is missing, KeyNotFoundException is thrown
        ' partway through, with the earlier keys already copied.
        If appConfig IsNot Nothing Then
            If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Temperature) Then
                Me._unitSettingDict(GlobalModule.PhysicalUnitType.Temperature) = appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Temperature)
            Else
                Me._unitSettingDict.Add(GlobalModule.PhysicalUnitType.Temperature, appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Temperature))
            End If
            If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Length) Then
                Me._unitSettingDict(GlobalModule.PhysicalUnitType.Length) = appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Length)
            Else
                Me._unitSettingDict.Add(GlobalModule.PhysicalUnitType.Length, appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Length))
            End If
            If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Dimension) Then
                Me._unitSettingDict(GlobalModule.PhysicalUnitType.Dimension) = appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Dimension)
            Else
                Me._unitSettingDict.Add(GlobalModule.PhysicalUnitType.Dimension, appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Dimension))
            End If
            If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Diameter) Then
                Me._unitSettingDict(GlobalModule.PhysicalUnitType.Diameter) = appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Diameter)
            Else
                Me._unitSettingDict.Add(GlobalModule.PhysicalUnitType.Diameter, appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Diameter))
            End If
            If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.AirFlow) Then
                Me._unitSettingDict(GlobalModule.PhysicalUnitType.AirFlow) = appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.AirFlow)
            Else
                Me._unitSettingDict.Add(GlobalModule.PhysicalUnitType.AirFlow, appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.AirFlow))
            End If
            If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Capacity) Then
                Me._unitSettingDict(GlobalModule.PhysicalUnitType.Capacity) = appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Capacity)
            Else
                Me._unitSettingDict.Add(GlobalModule.PhysicalUnitType.Capacity, appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Capacity))
            End If
            If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Pressure) Then
                Me._unitSettingDict(GlobalModule.PhysicalUnitType.Pressure) = appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Pressure)
            Else
                Me._unitSettingDict.Add(GlobalModule.PhysicalUnitType.Pressure, appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Pressure))
            End If
            If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Weight) Then
                Me._unitSettingDict(GlobalModule.PhysicalUnitType.Weight) = appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Weight)
            Else
                Me._unitSettingDict.Add(GlobalModule.PhysicalUnitType.Weight, appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Weight))
            End If

            ' Digit counts follow the same pattern. Afterwards both dictionaries hold the source
            ' values for these eight types, and any other keys already present are kept.
            If Me._unitDecimalDict.ContainsKey(GlobalModule.PhysicalUnitType.Temperature) Then
                Me._unitDecimalDict(GlobalModule.PhysicalUnitType.Temperature) = appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Temperature)
            Else
                Me._unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Temperature, appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Temperature))
            End If
            If Me._unitDecimalDict.ContainsKey(GlobalModule.PhysicalUnitType.Length) Then
                Me._unitDecimalDict(GlobalModule.PhysicalUnitType.Length) = appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Length)
            Else
                Me._unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Length, appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Length))
            End If
            If Me._unitDecimalDict.ContainsKey(GlobalModule.PhysicalUnitType.Dimension) Then
                Me._unitDecimalDict(GlobalModule.PhysicalUnitType.Dimension) = appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Dimension)
            Else
                Me._unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Dimension, appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Dimension))
            End If
            If Me._unitDecimalDict.ContainsKey(GlobalModule.PhysicalUnitType.Diameter) Then
                Me._unitDecimalDict(GlobalModule.PhysicalUnitType.Diameter) = appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Diameter)
            Else
                Me._unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Diameter, appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Diameter))
            End If
            If Me._unitDecimalDict.ContainsKey(GlobalModule.PhysicalUnitType.AirFlow) Then
                Me._unitDecimalDict(GlobalModule.PhysicalUnitType.AirFlow) = appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.AirFlow)
            Else
                Me._unitDecimalDict.Add(GlobalModule.PhysicalUnitType.AirFlow, appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.AirFlow))
            End If
            If Me._unitDecimalDict.ContainsKey(GlobalModule.PhysicalUnitType.Capacity) Then
                Me._unitDecimalDict(GlobalModule.PhysicalUnitType.Capacity) = appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Capacity)
            Else
                Me._unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Capacity, appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Capacity))
            End If
            If Me._unitDecimalDict.ContainsKey(GlobalModule.PhysicalUnitType.Pressure) Then
                Me._unitDecimalDict(GlobalModule.PhysicalUnitType.Pressure) = appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Pressure)
            Else
                Me._unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Pressure, appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Pressure))
            End If
            If Me._unitDecimalDict.ContainsKey(GlobalModule.PhysicalUnitType.Weight) Then
                Me._unitDecimalDict(GlobalModule.PhysicalUnitType.Weight) = appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Weight)
            Else
                Me._unitDecimalDict.Add(GlobalModule.PhysicalUnitType.Weight, appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Weight))
            End If

            ' The density label is copied as text, so IsDensityMetric follows the source's label
            ' rather than this instance's weight and length units.
            Me.CurrencyUnitText = appConfig.UnitSetting.CurrencyUnitText
            Me.CurrencyDecimal = appConfig.UnitSetting.CurrencyDecimal
            Me.LimitDensityUnit = appConfig.UnitSetting.LimitDensityUnit
        End If
    End Sub

    ''' <summary>現在の設定から単位->基底単位へ変換</summary>
    Public Function UnitToBaseUnit(ByVal unitType As GlobalModule.PhysicalUnitType, ByVal value As Decimal) As Decimal
        ' Density and rule-of-thumb have no single stored unit. They are built from two stored
        ' quantities, defaulting to kg and metre or to kW and metre when those keys are missing,
        ' and the pair goes to a dedicated ConvertValue method.
        Select Case unitType
            Case GlobalModule.PhysicalUnitType.Dencity
                Dim weight As GlobalModule.PhysicalUnit = GlobalModule.PhysicalUnit.kg
                Dim len As GlobalModule.PhysicalUnit = GlobalModule.PhysicalUnit.metre
                If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Weight) Then
                    weight = Me._unitSettingDict(GlobalModule.PhysicalUnitType.Weight)
                End If
                If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Length) Then
                    len = Me._unitSettingDict(GlobalModule.PhysicalUnitType.Length)
                End If
                Return ConvertValue.DencityUnitToBaseUnit(value, Me._firstRegion, weight, len)
            Case GlobalModule.PhysicalUnitType.RuleOfThumb
                Dim cap As GlobalModule.PhysicalUnit = GlobalModule.PhysicalUnit.kW
                Dim len As GlobalModule.PhysicalUnit = GlobalModule.PhysicalUnit.metre
                If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Capacity) Then
                    cap = Me._unitSettingDict(GlobalModule.PhysicalUnitType.Capacity)
                End If
                If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Length) Then
                    len = Me._unitSettingDict(GlobalModule.PhysicalUnitType.Length)
                End If
                Return ConvertValue.RoTUnitToBaseUnit(value, Me._firstRegion, cap, len)
            Case Else
                ' Any other type without a stored unit is returned unchanged, so unknown types
                ' pass through instead of failing.
                If Me._unitSettingDict.ContainsKey(unitType) Then
                    Dim u As GlobalModule.PhysicalUnit = Me._unitSettingDict(unitType)
                    ' ConvertValue.UnitToBaseUnit takes the unit before the value, the reverse of
                    ' the argument order of ConvertValue.BaseUnitToUnit used in the inverse
                    ' method.
                    Return ConvertValue.UnitToBaseUnit(Me._firstRegion, u, value)
                Else
                    Return value
                End If
        End Select
    End Function

    ''' <summary>現在の設定から基底単位->単位へ変換</summary>
    Public Function BaseUnitToUnit(ByVal unitType As GlobalModule.PhysicalUnitType, ByVal value As Decimal) As Decimal
        ' Inverse of UnitToBaseUnit with the same lookups and defaults, so both directions use the
        ' same unit or unit pair for a type.
        Select Case unitType
            Case GlobalModule.PhysicalUnitType.Dencity
                Dim weight As GlobalModule.PhysicalUnit = GlobalModule.PhysicalUnit.kg
                Dim len As GlobalModule.PhysicalUnit = GlobalModule.PhysicalUnit.metre
                If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Weight) Then
                    weight = Me._unitSettingDict(GlobalModule.PhysicalUnitType.Weight)
                End If
                If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Length) Then
                    len = Me._unitSettingDict(GlobalModule.PhysicalUnitType.Length)
                End If
                Return ConvertValue.DencityBaseUnitToUnit(value, Me._firstRegion, weight, len)
            Case GlobalModule.PhysicalUnitType.RuleOfThumb
                Dim cap As GlobalModule.PhysicalUnit = GlobalModule.PhysicalUnit.kW
                Dim len As GlobalModule.PhysicalUnit = GlobalModule.PhysicalUnit.metre
                If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Capacity) Then
                    cap = Me._unitSettingDict(GlobalModule.PhysicalUnitType.Capacity)
                End If
                If Me._unitSettingDict.ContainsKey(GlobalModule.PhysicalUnitType.Length) Then
                    len = Me._unitSettingDict(GlobalModule.PhysicalUnitType.Length)
                End If
                Return ConvertValue.RoTBaseUnitToUnit(value, Me._firstRegion, cap, len)
            Case Else
                If Me._unitSettingDict.ContainsKey(unitType) Then
                    Dim u As GlobalModule.PhysicalUnit = Me._unitSettingDict(unitType)
                    Return ConvertValue.BaseUnitToUnit(Me._firstRegion, value, u)
                Else
                    Return value
                End If
        End Select
    End Function

    ''' <summary>
    ''' 表示の小数桁数 (BaseUnitToUnitText を useAppDigit で呼んだときと同じ桁数)
    ''' </summary>
    Public Function GetUnitDigit(ByVal unitType As GlobalModule.PhysicalUnitType) As Integer
        ' Matches the digits BaseUnitToUnitText uses with useAppDigit True, but only for types
        ' that have a stored unit; for other types that method returns value.ToString() unrounded.
        ' AirFlow, Dimension and any unlisted type reach the final Return 0, so Dimension gets 0
        ' whatever _unitDecimalDict holds.
        Select Case unitType
            Case GlobalModule.PhysicalUnitType.Dencity
                Return If(Me.IsDensityMetric, 3, 4)
            Case GlobalModule.PhysicalUnitType.RuleOfThumb
                Return 2
            Case GlobalModule.PhysicalUnitType.Capacity, GlobalModule.PhysicalUnitType.Length
                Return If(_unitDecimalDict.ContainsKey(unitType), _unitDecimalDict(unitType), 2)
            Case GlobalModule.PhysicalUnitType.Diameter, GlobalModule.PhysicalUnitType.Temperature
                Return 1
            Case GlobalModule.PhysicalUnitType.Weight
                Return 3
            Case GlobalModule.PhysicalUnitType.Pressure
                Return If(_unitDecimalDict.ContainsKey(unitType), _unitDecimalDict(unitType), 0)
        End Select
        Return 0
    End Function

    ''' <summary>現在の設定から基底単位->単位へ変換＋文字列に変換</summary>
    Public Function BaseUnitToUnitText(ByVal unitType As GlobalModule.PhysicalUnitType, ByVal value As Decimal, Optional ByVal useAppDigit As Boolean = False, Optional notConvert As Boolean = False) As String
        ' notConvert skips the conversion and only rounds and formats, for values already in the
        ' display unit. Math.Round on Decimal rounds halves to even, so 12.345 with 2 digits
        ' becomes 12.34, and the format "0.00" renders "12.34" with the current culture's decimal
        ' separator.
        Select Case unitType
            Case GlobalModule.PhysicalUnitType.Dencity
                ' Density goes through this instance's BaseUnitToUnit, so the kg and metre
                ' defaults apply when Weight or Length is missing.
                Dim outDecimal As Integer = If(Me.IsDensityMetric, 3, 4)
                If notConvert Then
                    Dim d2 As Decimal = Math.Round(value, outDecimal)
                    ' The format is "0." followed by outDecimal zeros, which pads with trailing
                    ' zeros; for example, 1.5 at 3 digits gives "1.500".
                    Return d2.ToString("0." & New String("0"c, outDecimal))
                Else
                    Dim d As Decimal = Math.Round(BaseUnitToUnit(GlobalModule.PhysicalUnitType.Dencity, value), outDecimal)
                    Return d.ToString("0." & New String("0"c, outDecimal))
                End If
            Case GlobalModule.PhysicalUnitType.RuleOfThumb
                Dim outDecimal As Integer = 2
                If notConvert Then
                    Dim d As Decimal = Math.Round(value, outDecimal)
                    Return d.ToString("0." & New String("0"c, outDecimal))
                Else
                    Dim d As Decimal = Math.Round(BaseUnitToUnit(GlobalModule.PhysicalUnitType.RuleOfThumb, value), outDecimal)
                    Return d.ToString("0." & New String("0"c, outDecimal))
                End If
            Case Else
                ' Starts at 0, which is what Dimension and any type without its own case below end
                ' up with.
                Dim outDecimal As Integer = 0
                Dim u As GlobalModule.PhysicalUnit
                ' A type with no stored unit skips rounding and reaches value.ToString() at the
                ' end, even when notConvert is set.
                If Me._unitSettingDict.ContainsKey(unitType) Then
                    u = Me._unitSettingDict(unitType)

                    Select Case unitType
                        Case GlobalModule.PhysicalUnitType.Capacity
                            outDecimal = 2
                            ' useAppDigit lets the stored count replace the default 2 only for
                            ' Capacity and Length. Both regions store 2 for these, so the flag
                            ' changes the result only after LoadXml, Initialize(appConfig) or an
                            ' edit through UnitDecimalDict.
                            If useAppDigit Then
                                If _unitDecimalDict.ContainsKey(unitType) Then
                                    outDecimal = _unitDecimalDict(unitType)
                                End If
                            End If
                        Case GlobalModule.PhysicalUnitType.Length
                            outDecimal = 2
                            If useAppDigit Then
                                If _unitDecimalDict.ContainsKey(unitType) Then
                                    outDecimal = _unitDecimalDict(unitType)
                                End If
                            End If
                        ' Diameter and Temperature ignore their _unitDecimalDict entries and
                        ' always use 1 digit.
                        Case GlobalModule.PhysicalUnitType.Diameter
                            outDecimal = 1
                        Case GlobalModule.PhysicalUnitType.Temperature
                            outDecimal = 1
                        Case GlobalModule.PhysicalUnitType.AirFlow
                            outDecimal = 0
                        Case GlobalModule.PhysicalUnitType.Weight
                            outDecimal = 3
                        ' Pressure reads its stored digits whether or not useAppDigit is set: 2
                        ' for In_WG and 0 for Pa after Initialize. Without an entry it stays at 0.
                        Case GlobalModule.PhysicalUnitType.Pressure
                            If _unitDecimalDict.ContainsKey(unitType) Then
                                outDecimal = _unitDecimalDict(unitType)
                            End If
                    End Select

                    If notConvert Then
                        Dim d2 As Decimal = Math.Round(value, outDecimal)
                        Return d2.ToString("0." & New String("0"c, outDecimal))
                    Else
                        ' Calls ConvertValue directly with the stored unit, the same call the Case
                        ' Else of BaseUnitToUnit makes.
                        Dim d As Decimal = Math.Round(ConvertValue.BaseUnitToUnit(Me._firstRegion, value, u), outDecimal)
                        Return d.ToString("0." & New String("0"c, outDecimal))
                    End If
                End If
        End Select
        ' Reached only when the type has no stored unit; no conversion or rounding is applied.
        Return value.ToString()
    End Function

    ''' <summary>現在の設定から基底単位->単位へ変換＋文字列に変換＋単位表記付き(ユーティリティ図表の計算結果用)</summary>
    Public Function BaseUnitToUnitWithUnitText(ByVal unitType As GlobalModule.PhysicalUnitType, ByVal value As Decimal, Optional ByVal useAppDigit As Boolean = False, Optional notConvert As Boolean = False) As String
        ' Appends a space and the unit label to BaseUnitToUnitText. The density and rule-of-thumb
        ' calls pass no useAppDigit, which those branches ignore anyway. The label lookups index
        ' _unitSettingDict directly, so Weight and Length, Capacity and Length, or the type itself
        ' must be stored.
        Select Case unitType
            Case GlobalModule.PhysicalUnitType.Dencity
                Return BaseUnitToUnitText(unitType, value, , notConvert) & " " & ConvertValue.DencityUnitText(_unitSettingDict(GlobalModule.PhysicalUnitType.Weight), _unitSettingDict(GlobalModule.PhysicalUnitType.Length))
            Case GlobalModule.PhysicalUnitType.RuleOfThumb
                Return BaseUnitToUnitText(unitType, value, , notConvert) & " " & ConvertValue.RoTUnitText(_unitSettingDict(GlobalModule.PhysicalUnitType.Capacity), _unitSettingDict(GlobalModule.PhysicalUnitType.Length))
            Case Else
                Return BaseUnitToUnitText(unitType, value, useAppDigit, notConvert) & " " & PhysicalUnitText(_unitSettingDict(unitType))
        End Select
    End Function

    ''' <summary>現在の設定から基底単位->単位へ変換＋文字列に変換</summary>
    Public Function BaseUnitToUnitMaxDecText(ByVal unitType As GlobalModule.PhysicalUnitType, ByVal value As Decimal) As String
        ' Rounds a converted value to five padded decimals; for example, 1.234567 becomes
        ' "1.23457" and 2 becomes "2.00000". Density and rule-of-thumb have no entry after
        ' Initialize, so they come back as value.ToString().
        If Me._unitSettingDict.ContainsKey(unitType) Then
            Dim u As GlobalModule.PhysicalUnit = Me._unitSettingDict(unitType)
            Dim d As Decimal = Math.Round(ConvertValue.BaseUnitToUnit(Me._firstRegion, value, u), 5)
            Return d.ToString("0." & New String("0"c, 5))
        Else
            Return value.ToString()
        End If
    End Function

    ''' <summary>現在の設定から基底単位->単位へ変換＋文字列に変換＋単位表記付き(帳票用)</summary>
    Public Function BaseUnitToUnitMaxDecWithUnitText(ByVal unitType As GlobalModule.PhysicalUnitType, ByVal value As Decimal) As String
        ' Density and rule-of-thumb keep their usual 3 or 4 and 2 digits here rather than five,
        ' because they go through BaseUnitToUnitText. Other types need a stored unit for the
        ' label, or the lookup throws.
        Select Case unitType
            Case GlobalModule.PhysicalUnitType.Dencity
                Return BaseUnitToUnitText(unitType, value, False, False) & " " & ConvertValue.DencityUnitText(_unitSettingDict(GlobalModule.PhysicalUnitType.Weight), _unitSettingDict(GlobalModule.PhysicalUnitType.Length))
            Case GlobalModule.PhysicalUnitType.RuleOfThumb
                Return BaseUnitToUnitText(unitType, value, False, False) & " " & ConvertValue.RoTUnitText(_unitSettingDict(GlobalModule.PhysicalUnitType.Capacity), _unitSettingDict(GlobalModule.PhysicalUnitType.Length))
            Case Else
                Return BaseUnitToUnitMaxDecText(unitType, value) & " " & PhysicalUnitText(_unitSettingDict(unitType))
        End Select
    End Function
    Public Function GetUnitText(ByVal unitType As GlobalModule.PhysicalUnitType, Optional IsLong As Boolean = False) As String
        ' IsLong applies only to single-unit types and changes the result only for feet and inch,
        ' since PhysicalUnitLongText hands every other unit to PhysicalUnitText. Every branch
        ' indexes _unitSettingDict without a check.
        Select Case unitType
            Case GlobalModule.PhysicalUnitType.Dencity
                Return ConvertValue.DencityUnitText(_unitSettingDict(GlobalModule.PhysicalUnitType.Weight), _unitSettingDict(GlobalModule.PhysicalUnitType.Length))
            Case GlobalModule.PhysicalUnitType.RuleOfThumb
                Return ConvertValue.RoTUnitText(_unitSettingDict(GlobalModule.PhysicalUnitType.Capacity), _unitSettingDict(GlobalModule.PhysicalUnitType.Length))
            Case Else
                If (IsLong) Then
                    Return PhysicalUnitLongText(_unitSettingDict(unitType))
                Else

                    Return PhysicalUnitText(_unitSettingDict(unitType))
                End If
        End Select
    End Function

    Public Function GetUnitType(ByVal unitType As GlobalModule.PhysicalUnitType) As GlobalModule.PhysicalUnit
        ' Gives NONE for a type with no stored unit, such as Dencity or RuleOfThumb after
        ' Initialize, where the indexer would throw.
        If Me._unitSettingDict.ContainsKey(unitType) Then
            Return Me._unitSettingDict(unitType)
        Else
            Return GlobalModule.PhysicalUnit.NONE
        End If
    End Function

    ''' <summary>現在の設定から通貨単位=>文字列へ(帳票用)</summary>
    Public Function CurrenyToUnitWithUnitText(ByVal value As Decimal) As String

        Dim c As String = Me.CurrencyUnitText
        ' With CurrencyDecimal 2 the format is "#,0.00", so 1234.5 becomes "1,234.50" with the
        ' current culture's separators, preceded by the label and a space.
        Dim f As String = "#,0." & New String("0"c, Me.CurrencyDecimal)
        ' Rounding first means the shown digits follow Math.Round's half-to-even rule; for
        ' example, with the Japanese 0 digits, 1234.5 becomes 1234. A CurrencyDecimal outside 0 to
        ' 28 makes Math.Round throw.
        Dim d As Decimal = Math.Round(value, Me.CurrencyDecimal)
        Return c & " " & d.ToString(f)
    End Function

    Public Shared Function PhysicalUnitText(ByVal u As GlobalModule.PhysicalUnit) As String
        ' Each label is fetched from ResourceUtility on every call. Units without a case,
        ' including NONE, give an empty string, so callers that append the label after a space end
        ' with a bare space.
        Dim res As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
        Select Case u
            Case GlobalModule.PhysicalUnit.Celsius
                Return res.GetString("D0005F0123")
            Case GlobalModule.PhysicalUnit.FahrenHeit
                Return res.GetString("D0005F0124")
            Case GlobalModule.PhysicalUnit.metre
                Return res.GetString("D0005F0129")
            Case GlobalModule.PhysicalUnit.feet
                Return res.GetString("D0015F0043")
            Case GlobalModule.PhysicalUnit.mm  '寸法単位追加
                Return res.GetString("D0005F0132")
            Case GlobalModule.PhysicalUnit.inch
                Return res.GetString("D0015F0044")
            Case GlobalModule.PhysicalUnit.m3_h
                Return res.GetString("D0015F0045")
            Case GlobalModule.PhysicalUnit.m3_min
                Return res.GetString("D0005F0138")
            Case GlobalModule.PhysicalUnit.l_sec
                Return res.GetString("D0015F0046")
            Case GlobalModule.PhysicalUnit.cfh
                Return res.GetString("D0015F0047")
            Case GlobalModule.PhysicalUnit.cfm
                Return res.GetString("D0005F0139")
            Case GlobalModule.PhysicalUnit.kW
                Return res.GetString("D0005F0126")
            Case GlobalModule.PhysicalUnit.kcal_h
                Return res.GetString("D0015F0048")
            Case GlobalModule.PhysicalUnit.kBTU_h
                Return res.GetString("D0015F0049")
            Case GlobalModule.PhysicalUnit.Ton
                Return res.GetString("D0015F0050")
            ' DBT_RH, DBT_WBT and WBT_RH have labels here, but neither region branch of Initialize
            ' stores them.
            Case GlobalModule.PhysicalUnit.DBT_RH
                Return res.GetString("D0015F0051")
            Case GlobalModule.PhysicalUnit.DBT_WBT
                Return res.GetString("D0015F0052")
            Case GlobalModule.PhysicalUnit.WBT_RH
                Return res.GetString("D0015F0053")
            Case GlobalModule.PhysicalUnit.Pa
                Return res.GetString("D0005F0141")
            Case GlobalModule.PhysicalUnit.In_WG
                Return res.GetString("D0015F0054")
            Case GlobalModule.PhysicalUnit.kg
                Return res.GetString("D0005F0135")
            Case GlobalModule.PhysicalUnit.lbs
                Return res.GetString("D0015F0055")
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' 入力ロングテキストを返す
    ''' </summary>
    Public Shared Function PhysicalUnitLongText(ByVal u As GlobalModule.PhysicalUnit) As String
        ' Only feet and inch have a separate long label. TextToPhysicalUnit accepts both the short
        ' and long forms for these two units.
        Dim res As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
        Select Case u
            Case GlobalModule.PhysicalUnit.feet '"feet"を長文字でも表示するため追加
                Return res.GetString("D0015F0056")
            Case GlobalModule.PhysicalUnit.inch
                Return res.GetString("D0005F0133")
            Case Else
                Return PhysicalUnitText(u)
        End Select
    End Function

    Public Shared Function TextToPhysicalUnit(ByVal text As String) As GlobalModule.PhysicalUnit
        Dim res As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
        ' Reverse of PhysicalUnitText and PhysicalUnitLongText: each case accepts the localized
        ' label plus fixed spellings. Select Case takes the first matching case from the top, so
        ' if two labels are equal the earlier unit wins. Unrecognized text gives NONE.
        Select Case text
            Case res.GetString("D0005F0123"), "˚C", "°C", "ﾟC"
                Return GlobalModule.PhysicalUnit.Celsius '摂氏

            Case res.GetString("D0005F0124"), "˚F", "°F", "ﾟF"
                Return GlobalModule.PhysicalUnit.FahrenHeit '華氏

            Case res.GetString("D0005F0129"), "m"
                Return GlobalModule.PhysicalUnit.metre

            ' A single apostrophe is read as feet, while two apostrophes further down are read as
            ' inch.
            Case res.GetString("D0015F0043"), "'"
                Return GlobalModule.PhysicalUnit.feet
            Case res.GetString("D0015F0056"), "feet"
                Return GlobalModule.PhysicalUnit.feet

            Case res.GetString("D0005F0132"), "mm"
                Return GlobalModule.PhysicalUnit.mm

            Case res.GetString("D0015F0044"), "''"
                Return GlobalModule.PhysicalUnit.inch 'インチ
            Case res.GetString("D0005F0133"), "inch"
                Return GlobalModule.PhysicalUnit.inch

            Case res.GetString("D0015F0045"), "m3/h", "m³/h"
                Return GlobalModule.PhysicalUnit.m3_h

            Case res.GetString("D0005F0138"), "m3/min", "m³/min"
                Return GlobalModule.PhysicalUnit.m3_min

            Case res.GetString("D0015F0046"), "l/s"
                Return GlobalModule.PhysicalUnit.l_sec

            Case res.GetString("D0015F0047"), "cfh"
                Return GlobalModule.PhysicalUnit.cfh

            Case res.GetString("D0005F0139"), "cfm"
                Return GlobalModule.PhysicalUnit.cfm

            Case res.GetString("D0005F0126"), "kW"
                Return GlobalModule.PhysicalUnit.kW

            Case res.GetString("D0015F0048"), "kcal/h"
                Return GlobalModule.PhysicalUnit.kcal_h

            Case res.GetString("D0015F0049"), "kBTU/h"
                Return GlobalModule.PhysicalUnit.kBTU_h

            Case res.GetString("D0015F0050"), "ton"
                Return GlobalModule.PhysicalUnit.Ton

            Case res.GetString("D0015F0051"), "˚/%", "°/%", "ﾟ/%"
                Return GlobalModule.PhysicalUnit.DBT_RH

            Case res.GetString("D0015F0052"), "˚/˚", "°/°", "ﾟ/ﾟ"
                Return GlobalModule.PhysicalUnit.DBT_WBT

            ' These literal spellings repeat those of DBT_RH, which is tested first, so they never
            ' return WBT_RH. WBT_RH is returned only for its own resource label, and only when
            ' that label differs from every earlier case.
            Case res.GetString("D0015F0053"), "˚/%", "°/%", "ﾟ/%"
                Return GlobalModule.PhysicalUnit.WBT_RH

            Case res.GetString("D0005F0141"), "Pa"
                Return GlobalModule.PhysicalUnit.Pa

            Case res.GetString("D0015F0054"), "in.wg."
                Return GlobalModule.PhysicalUnit.In_WG

            Case res.GetString("D0005F0135"), "kg"
                Return GlobalModule.PhysicalUnit.kg

            Case res.GetString("D0015F0055"), "lbs"
                Return GlobalModule.PhysicalUnit.lbs

            Case Else
                Return GlobalModule.PhysicalUnit.NONE

        End Select
    End Function

#Region "XML"
    Public Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        ' Each child must be an XmlElement, because the loop variable has that type and a comment
        ' or text node would fail the cast. Entries overwrite or add keys, and types absent from
        ' the file keep the values Initialize gave, so this belongs after construction.
        For Each node As System.Xml.XmlElement In parent.ChildNodes
            ' The Integer from ToInt is assigned to the enum implicitly, which compiles because
            ' Option Strict is Off.
            Dim unitType As GlobalModule.PhysicalUnitType = ConvertValue.ToInt(XmlTools.GetElementInnerText(node, "PhisicalUnitType"))
            Dim unit As GlobalModule.PhysicalUnit = ConvertValue.ToInt(XmlTools.GetElementInnerText(node, "PhisicalUnit"))
            Dim XUnitDecimal As Integer = ConvertValue.ToInt(XmlTools.GetElementInnerText(node, "UnitDecimal"))
            ' The currency and density entries only set their unit texts and never enter either
            ' dictionary. A file without a density entry keeps what Initialize set.
            If unitType = GlobalModule.PhysicalUnitType.Currency Then
                _currencyUnitText = XmlTools.GetElementInnerText(node, "PhisicalUnitText")
                _currencyDecimal = XUnitDecimal
            ElseIf unitType = GlobalModule.PhysicalUnitType.Dencity Then
                _limitDensityUnit = XmlTools.GetElementInnerText(node, "PhisicalUnitText")
            Else
                ' Other entries set both the unit and the digit count; for example, a Pressure
                ' entry with UnitDecimal 2 sets the digits BaseUnitToUnitText then uses for
                ' Pressure.
                If Not Me._unitSettingDict.ContainsKey(unitType) Then
                    Me._unitSettingDict.Add(unitType, unit)
                Else
                    Me._unitSettingDict(unitType) = unit
                End If
                If Not Me._unitDecimalDict.ContainsKey(unitType) Then
                    Me._unitDecimalDict.Add(unitType, XUnitDecimal)
                Else
                    Me._unitDecimalDict(unitType) = XUnitDecimal
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 単位保存(通貨単位を含む全ての単位)
    ''' </summary>
    ''' <param name="parent"></param>
    Public Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        ' Writes one PhisicalUnitTypes element for each stored unit, with type number, unit number
        ' and digits (0 when the digit dictionary lacks the type). One currency element and one
        ' density element always follow, giving the layout LoadXml reads back.
        For Each unitType As GlobalModule.PhysicalUnitType In Me._unitSettingDict.Keys
            ' Neither Initialize nor LoadXml puts Currency in the dictionary, but UnitSettingDict
            ' exposes it. Such an entry is written with text and digits but no type number, and
            ' the separate currency element below is still added.
            If unitType = GlobalModule.PhysicalUnitType.Currency Then
                Dim item As System.Xml.XmlElement
                item = XmlTools.AppendElement(parent, "PhisicalUnitTypes")
                XmlTools.AppendElement(item, "PhisicalUnitText", _currencyUnitText)
                XmlTools.AppendElement(item, "UnitDecimal", _currencyDecimal.ToString)
            Else
                Dim item As System.Xml.XmlElement
                item = XmlTools.AppendElement(parent, "PhisicalUnitTypes")
                XmlTools.AppendElement(item, "PhisicalUnitType", CInt(unitType).ToString)
                XmlTools.AppendElement(item, "PhisicalUnit", CInt(Me._unitSettingDict.Item(unitType)).ToString)
                If _unitDecimalDict.ContainsKey(unitType) Then
                    XmlTools.AppendElement(item, "UnitDecimal", _unitDecimalDict(unitType).ToString)
                Else
                    XmlTools.AppendElement(item, "UnitDecimal", "0")
                End If
            End If
        Next
        Dim currency As System.Xml.XmlElement
        currency = XmlTools.AppendElement(parent, "PhisicalUnitTypes")
        XmlTools.AppendElement(currency, "PhisicalUnitType", CInt(GlobalModule.PhysicalUnitType.Currency).ToString)
        XmlTools.AppendElement(currency, "PhisicalUnitText", _currencyUnitText)
        XmlTools.AppendElement(currency, "UnitDecimal", _currencyDecimal.ToString)
        ' Carries only the label, which LoadXml restores into _limitDensityUnit. It has no
        ' UnitDecimal because density digits come from IsDensityMetric.
        Dim density As System.Xml.XmlElement = XmlTools.AppendElement(parent, "PhisicalUnitTypes")
        XmlTools.AppendElement(density, "PhisicalUnitType", CInt(GlobalModule.PhysicalUnitType.Dencity).ToString)
        XmlTools.AppendElement(density, "PhisicalUnitText", _limitDensityUnit)
    End Sub
#End Region

End Class
