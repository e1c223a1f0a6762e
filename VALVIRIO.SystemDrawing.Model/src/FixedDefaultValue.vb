' Holds one numeric default or limit read from a data row, along with the integer keys used to
' look such values up. Load scans the "DefaultValues" table of the "00_Region_Model" data set. It
' builds one FixedDefaultValue per row through ReadFieldXML and files each under its Key. GetValue
' reads FixedDatas.DefaultValues and substitutes hard-coded fallbacks when a key is absent, and
' SetLanguageText can later swap the row's name for a translated text found by TextID. Within this
' class, only ReadFieldXML and SetLanguageText assign the fields.
Imports VALVIRIO.GlobalModule

''' <summary>
''' Marked serializable so instances and their four Protected fields can go through .NET
''' serialization together with the objects that hold them.
''' </summary>
<Serializable()> _
Public Class FixedDefaultValue

#Region "Const Values"
    ''' <summary>
    ''' Equivalent Coef of Indoor Unit Type Type AP
    ''' </summary>
    ''' <remarks></remarks>
    Public Const EquivalentCoef As Integer = 1

    ''' <summary>
    ''' Limit Density same as DB Field name of FixedTextItem.Key
    ''' </summary>
    ''' <remarks></remarks>
    Public Const LIMIT_DENSITY As Integer = 28

    ''' <summary>
    ''' Limit Density for R32 refeigerant same as DB Field name of FixedTextItem.Key
    ''' </summary>
    ''' <remarks></remarks>
    Public Const LIMIT_DENSITY_R32 As Integer = 133

    ''' <summary>
    ''' A constant of maximum Line Address for a VRF
    ''' </summary>
    ''' <remarks></remarks>
    Public Const MaxLineAddress_VRF As Integer = 131

    ''' <summary>
    ''' A constant of maximum Line Address for a LC
    ''' </summary>
    ''' <remarks></remarks>
    Public Const MaxLineAddress_LC As Integer = 132

    ''' <summary>
    ''' A constant of maximum units for a TCC
    ''' </summary>
    ''' <remarks></remarks>
    Public Const MaxUnits_TCC As Integer = 134
#End Region

#Region "Property"
    ''' <summary>
    ''' Zero until ReadFieldXML runs; Load uses it as the dictionary key, so a row whose Key repeats
    ''' an earlier one is dropped.
    ''' </summary>
    Protected _key As Integer = 0
    ''' <summary>
    ''' Primary Key, must be same as DB Record Key
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Key() As Integer
        Get
            Return Me._key
        End Get
    End Property

    ''' <summary>
    ''' Zero until ReadFieldXML runs; SetLanguageText uses it as the lookup key into
    ''' FixedDatas.Text_Dictionary.
    ''' </summary>
    Protected _textID As Integer = 0
    ''' <summary>
    ''' Text ID For get text item with other language (Used for Refrigurant, ....)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TextID() As Integer
        Get
            Return Me._textID
        End Get
    End Property

    ''' <summary>
    ''' Filled from the row's "Text" column and possibly overwritten later by SetLanguageText, so
    ''' its content depends on whether that call has run.
    ''' </summary>
    Protected _name As String = ""
    ''' <summary>
    ''' Name of Item
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Name() As String
        Get
            Return Me._name
        End Get
    End Property

    ''' <summary>
    ''' Decimal keeps values such as 1.15 exact; GetValue returns this field unchanged whenever the
    ''' key is present in FixedDatas.DefaultValues.
    ''' </summary>
    Protected _value As Decimal = 0
    ''' <summary>
    ''' Value
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Value() As Decimal
        Get
            Return Me._value
        End Get
    End Property
#End Region

#Region "Enum list"
    ''' <summary>
    ''' Members after VALUE_A take the next integers, so VALUE_B, VALUE_C and VALUE_D are 25, 26 and
    ''' 27.
    ''' </summary>
    Public Enum SCOP_WEIGHTINGs
        VALUE_A = 24
        VALUE_B
        VALUE_C
        VALUE_D
    End Enum

    ''' <summary>
    ''' Implicit numbering gives VALUE_B to VALUE_D the values 21 to 23, just below the 24 to 27 of
    ''' SCOP_WEIGHTINGs.
    ''' </summary>
    Public Enum ESEER_WEIGHTINGs
        VALUE_A = 20
        VALUE_B
        VALUE_C
        VALUE_D
    End Enum

    ''' <summary>
    ''' GetValue looks these values up as integer keys in FixedDatas.DefaultValues. Every member
    ''' carries an explicit number, so reordering or inserting members does not shift existing keys,
    ''' but the number chosen for a new member must match the Key of its data row.
    ''' </summary>
    Public Enum AppSetTempLimits
        InternalCoolingDryBulbMinValue = 29
        InternalCoolingDryBulbMaxValue = 30
        InternalCoolingWetBulbMinValue = 31
        InternalCoolingWetBulbMaxValue = 32
        InternalCoolingRelativeHumidityMinVaue = 33
        InternalCoolingRelativeHumidityMaxValue = 34

        InternalHeatingDryBulbMinValue = 35
        InternalHeatingDryBulbMaxValue = 36
        InternalHeatingWetBulbMinValue = 37
        InternalHeatingWetBulbMaxValue = 38
        InternalHeatingRelativeHumidityMinVaue = 39
        InternalHeatingRelativeHumidityMaxValue = 40

        OutdoorCoolingDryBulbMinValue = 41
        OutdoorCoolingDryBulbMaxValue = 42
        OutdoorCoolingWetBulbMinValue = 43
        OutdoorCoolingWetBulbMaxValue = 44
        OutdoorCoolingRelativeHumidityMinVaue = 45
        OutdoorCoolingRelativeHumidityMaxValue = 46

        OutdoorHeatingDryBulbMinValue = 47
        OutdoorHeatingDryBulbMaxValue = 48
        OutdoorHeatingWetBulbMinValue = 49
        OutdoorHeatingWetBulbMaxValue = 50
        OutdoorHeatingRelativeHumidityMinVaue = 51
        OutdoorHeatingRelativeHumidityMaxValue = 52

        DefaultInternalCoolDB = 53    'デフォルト設定 冷房時吸込温度設定
        DefaultInternalCoolWB = 54    '  -//- 　　　　　 　　　　　 　　 湿球 
        DefaultInternalCoolRH = 55    '  -//- 　　　　　 　　　　　 　　 湿度 
        DefaultInternalHeatDB = 56   'デフォルト設定 暖房時吸込温度設定 
        DefaultInternalHeatWB = 57    '  -//- 　　　　　 　　　　　 　　 湿球 
        DefaultInternalHeatRH = 58    '  -//- 　　　　　 　　　　　 　　 湿度 
        DefaultOutdoorCoolDB = 59    'デフォルト設定 冷房時屋外孔気温度 
        DefaultOutdoorCoolWB = 60    '  -//- 　　　　　 　　　　　 　　 湿球 
        DefaultOutdoorCoolRH = 61    '  -//- 　　　　　 　　　　　 　　 湿度 
        DefaultOutdoorHeatDB = 62    'デフォルト設定 暖房時屋外孔気温度 
        DefaultOutdoorHeatWB = 63    '  -//- 　　　　　 　　　　　 　　 湿球 
        DefaultOutdoorHeatRH = 64    '  -//- 　　　　　 　　　　　 　　 湿度 
        'temporary values in 1_C_Initial_Data TopHeader sheet
        DefaultAllFreshAirCoolDB = 65
        DefaultAllFreshAirCoolWB = 66
        'temporary values in 1_C_Initial_Data TopHeader sheet
        DefaultAllFreshAirHeatDB = 67
        DefaultAllFreshAirHeatWB = 68

        'Rooftop
        FanCoefHighCoolMax = 69
        FanCoefHighCoolMax_Pro = 70
        FanCoefLowCoolMin = 71
        FanCoefLowCoolMin_Pro = 72

        FanCoefHighSensMax = 73
        FanCoefHighSensMax_Pro = 74
        FanCoefLowSensMin = 75
        FanCoefLowSensMin_Pro = 76

        FanCoefHighHeatMax = 77
        FanCoefHighHeatMax_Pro = 78
        FanCoefLowHeatMin = 79
        FanCoefLowHeatMin_Pro = 80

        ProModeNoteText1 = 81
        PromodeNoteText2 = 82
        ''' <summary>
        ''' When the data has no row for them, these three keys fall back to 30 in GetValue instead
        ''' of the general fallback of 1.
        ''' </summary>
        ReverseCorrectIUTemp = 83
        ReverseCorrectOUTemp = 84
        ReverseCorrectLift = 85

        ' TevaTan
        FreshAirCoolDBMin = 86
        FreshAirCoolDBMax = 87
        FreshAirCoolWBMin = 88
        FreshAirCoolWBMax = 89
        FreshAirCoolRHMin = 90
        FreshAirCoolRHMax = 91
        FreshAirHeatDBMin = 92
        FreshAirHeatDBMax = 93

        'TevaTan outdoor
        TevaCoolingMinValue = 94
        TevaCoolingMaxValue = 95

        ' R454B calculation constants: not set by this program's data, so GetValue returns its
        ' fallback for them.
        Area_eh = 96
        heat_loss_ms = 97
        heating_capacity_qh = 98
        coef = 99
        居住域最小相当床面積係数 = 100
        冷媒循環量に乗じる係数 = 101
        カールリング長さ = 102
        カール中径 = 103
        カールの隙間間隔 = 104
        冷媒流通断面 = 105
        冷媒流通断面周長_R407C = 106
        冷媒流通断面周長_R410A = 107
        冷媒流通断面周長_R453a = 108
        位置係数 = 109
        熱交換器容量 = 110
        室内機容量 = 111
        液体冷媒円管換算長 = 112
        ガス冷媒円管換算長 = 113

        'U series dx kit
        USeriesDxKitTACoolingDryBulbMinValue = 143
        USeriesDxKitTACoolingDryBulbMaxValue = 144
        USeriesDxKitTACoolingWetBulbMinValue = 145
        USeriesDxKitTACoolingWetBulbMaxValue = 146
        USeriesDxKitTAHeatingDryBulbMinValue = 147
        USeriesDxKitTAHeatingDryBulbMaxValue = 148
        USeriesDxKitCoolingOnlyCoolingDryBulbMinValue = 149
        USeriesDxKitCoolingOnlyCoolingDryBulbMaxValue = 150
        USeriesDxKitCoolingOnlyCoolingWetBulbMinValue = 151
        USeriesDxKitCoolingOnlyCoolingWetBulbMaxValue = 152
        USeriesDxKitCoolingOnlyHeatingDryBulbMinValue = 153
        USeriesDxKitCoolingOnlyHeatingDryBulbMaxValue = 154
        USeriesDxKitHighAmbientCoolingDryBulbMinValue = 155
        USeriesDxKitHighAmbientCoolingDryBulbMaxValue = 156
        USeriesDxKitHighAmbientCoolingWetBulbMinValue = 157
        USeriesDxKitHighAmbientCoolingWetBulbMaxValue = 158
        USeriesDxKitHighAmbientHeatingDryBulbMinValue = 159
        USeriesDxKitHighAmbientHeatingDryBulbMaxValue = 160
        USeriesDxKitTFCoolingDryBulbMinValue = 161
        USeriesDxKitTFCoolingDryBulbMaxValue = 162
        USeriesDxKitTFCoolingWetBulbMinValue = 163
        USeriesDxKitTFCoolingWetBulbMaxValue = 164
        USeriesDxKitTFHeatingDryBulbMinValue = 165
        USeriesDxKitTFHeatingDryBulbMaxValue = 166

        ' SodaTan outdoor
        DuctSensibleCoolingDryBulbMinValue = 170
        DuctSensibleCoolingDryBulbMaxValue = 171
        DuctSensibleCoolingRelativeHumidityMinVaue = 172
        DuctSensibleCoolingRelativeHumidityMaxValue = 173

    End Enum

    ''' <summary>
    ''' Counting on from 135, Density_Idu is 138 and Density_Convert is 142; inserting a member in
    ''' the middle would shift every later value.
    ''' </summary>
    Public Enum R32_Const
        LeakSpeed = 135
        DetectDelay
        ShutoffTime
        Density_Idu        '(X_ref_Value3)
        Density_Liq        '(Density_Liquid / X_ref_Value3)
        Density_Gas        '(Density_Gas / X_ref_Value3)
        LeakAmount
        Density_Convert
    End Enum

    ''' <summary>
    ''' Implicit numbering runs from 167 to 172, so LeakAmount is 171 and Shutoff_Conc is 172.
    ''' </summary>
    Public Enum R32_Const_JP
        MaxRefrigerant = 167
        LFL
        LFL_dev4
        LFL_dev2
        LeakAmount
        Shutoff_Conc
    End Enum
    ''' <summary>
    ''' Numbered 401 to 419 by implicit increments, so for example LFL is 417 and Idu_Height is 419;
    ''' GetValue does not accept this type.
    ''' </summary>
    Public Enum R454_Const
        Time_Tr1 = 401
        Leakage_Rate
        Leakage_Amount
        Shutoff_Time
        FillRate_Ppart_i_Liquid
        FillRate_Ppart_i_Gas
        FillRate_Ppart_i_Indoor
        LiquidPipe_Volume
        GasPipe_Volume
        Density_Heat_PvapH_Gas
        Density_Heat_PvapH_Liquid
        Density_Heat_PmixH_Indoor
        Density_Cool_PvapCLP_Gas
        Density_Cool_PvapCLP_Liquid
        Density_Cool_PmixC_Indoor
        Density_Poff        'Emergency Ventilation – Maximum admissible concentration
        LFL
        Cset
        Idu_Height '(mm)
    End Enum

    ''' <summary>
    ''' Copies the Key, TextID, Text and Value columns of one row into the fields through the
    ''' FixedDatas readers, with 0, an empty string and 0D as defaults. The name comes from the
    ''' "Text" column, not from "Name".
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        Me._key = FixedDatas.ReadFixedDataInteger(dt, dr, "Key", 0)
        Me._textID = FixedDatas.ReadFixedDataInteger(dt, dr, "TextID", 0)
        Me._name = FixedDatas.ReadFixedDataString(dt, dr, "Text", "")
        Me._value = FixedDatas.ReadFixedDataDecimal(dt, dr, "Value", 0D)
    End Sub

    ''' <summary>
    ''' Adds one item per row to the caller's dictionary without clearing it. Entries already
    ''' present survive, and the first row with a given Key wins over later duplicates. If the data
    ''' set or the table is missing, the dictionary is left as it was.
    ''' </summary>
    Public Shared Sub Load(ByRef dict As SortedDictionary(Of Integer, FixedDefaultValue), ByVal xmlDataSets As List(Of DataSet))
        ' Both names are upper-cased before comparing, so a data set called "00_region_model" also
        ' matches; Find returns Nothing when no data set matches.
        Dim ds As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If ds IsNot Nothing AndAlso ds.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = ds.Tables(_xmlTableName)
            For Each dr In dt.Rows
                Dim item As New FixedDefaultValue()
                item.ReadFieldXML(dt, dr)
                If Not dict.ContainsKey(item._key) Then dict.Add(item._key, item)
            Next dr
        End If
    End Sub

    Private Const _xmlDataSetName As String = "00_Region_Model"
    Private Const _xmlTableName As String = "DefaultValues"

    ''' <summary>
    ''' Uses the enum value as the integer key, and the Select supplies a constant only when
    ''' FixedDatas.DefaultValues lacks that key. For example, with no row for FanCoefHighCoolMax_Pro
    ''' the result is 1.15, for FanCoefLowHeatMin it is 0, and for InternalCoolingDryBulbMinValue it
    ''' is 1.
    ''' </summary>
    Public Shared Function GetValue(ByVal key As AppSetTempLimits) As Decimal
        Dim value As Decimal
        If FixedDatas.DefaultValues.ContainsKey(key) Then
            value = FixedDatas.DefaultValues(key)._value
        Else
            Select Case key
                Case AppSetTempLimits.FanCoefHighCoolMax : value = 1
                Case AppSetTempLimits.FanCoefHighCoolMax_Pro : value = 1.15D
                Case AppSetTempLimits.FanCoefLowCoolMin : value = 0
                Case AppSetTempLimits.FanCoefLowCoolMin_Pro : value = 0

                Case AppSetTempLimits.FanCoefHighSensMax : value = 1
                Case AppSetTempLimits.FanCoefHighSensMax_Pro : value = 1.15D
                Case AppSetTempLimits.FanCoefLowSensMin : value = 0
                Case AppSetTempLimits.FanCoefLowSensMin_Pro : value = 0

                Case AppSetTempLimits.FanCoefHighHeatMax : value = 1
                Case AppSetTempLimits.FanCoefHighHeatMax_Pro : value = 1.15D
                Case AppSetTempLimits.FanCoefLowHeatMin : value = 0
                Case AppSetTempLimits.FanCoefLowHeatMin_Pro : value = 0

                Case AppSetTempLimits.ReverseCorrectIUTemp, AppSetTempLimits.ReverseCorrectOUTemp, AppSetTempLimits.ReverseCorrectLift
                    value = 30
                ' Every other key without a row, including all temperature limits and defaults,
                ' yields 1, so a missing row never raises an exception here.
                Case Else
                    value = 1

            End Select
        End If
        Return value
    End Function

#End Region


#Region "Language text dependent part"
    ''' <summary>
    ''' Replaces Name with the text for TextID in the given language when FixedDatas.Text_Dictionary
    ''' exists and holds that ID. Otherwise the name read from the row stays.
    ''' </summary>
    Public Sub SetLanguageText(ByVal lang As LanguageKeys)
        If FixedDatas.Text_Dictionary IsNot Nothing AndAlso FixedDatas.Text_Dictionary.ContainsKey(_textID) Then
            Me._name = FixedDatas.Text_Dictionary(_textID).Text(lang)
        End If
    End Sub
#End Region

End Class
