' Declares the nested enums and structures that the CalSPC partial class uses to classify a
' calculation and to carry its coefficients, paired heating and cooling values, and intermediate
' results. The enums name the calculation period, the error outcome, the MiNi outdoor unit and HP
' band, and the outdoor unit division. The structures only group Decimal fields, which default to
' 0 until set. SpcDebugItem repeats the field names of spcDebugData in the same order.
Option Strict Off

Partial Public Class CalSPC

    ''' <summary>
    ''' 算出時間帯
    ''' </summary>
    Public Enum IsWithinThePeriod
        ''' <summary>
        ''' なし
        ''' </summary>
        None
        ''' <summary>
        ''' 暖房
        ''' </summary>
        Heating
        ''' <summary>
        ''' 冷房
        ''' </summary>
        Cooling
    End Enum

    ''' <summary>
    ''' エラー種類
    ''' </summary>
    Public Enum ErrorType
        ''' <summary>
        ''' エラーなし
        ''' </summary>
        None

        ''' <summary>
        ''' エラーあり
        ''' </summary>
        CalculationError

        ''' <summary>
        ''' 設定可能定格能力比率エラー
        ''' </summary>
        BlockRateError
    End Enum

    ''' <summary>
    ''' MiNi 室外機種別
    ''' </summary>
    Public Enum MiNiOutdoorType
        '''<summary>
        '''14形
        '''</summary>  
        HS8E = 0

        '''<summary>
        '''12形
        '''</summary>  
        HSE = 1

        '''<summary>
        '''10形
        '''</summary>  
        HTE = 2
    End Enum

    ''' <summary>
    ''' MiNi マルチ HP
    ''' </summary>
    Public Enum MiNiHP
        '''<summary>
        '''28形
        '''</summary>  
        FourHP = 4
        '''<summary>
        '''36形
        '''</summary>  
        FiveHP = 5

        ''' <summary>
        ''' As with the other members, the value equals the horsepower number, so an Integer of 4, 5
        ''' or 6 casts straight to its member; any other Integer casts to a value with no name here.
        ''' </summary>
        SixHP = 6
    End Enum

    ''' <summary>
    ''' 室外機区分
    ''' </summary>
    Public Enum OutdoorDivisionType
        ''' <summary>
        ''' These members have no explicit values, so they take 0 to 3 in declaration order;
        ''' inserting or reordering members changes the Integer each one stands for.
        ''' </summary>
        SMMSe
        SHRMe
        MiNiSMMSe
        Sideblow
    End Enum
    ''' <summary>
    ''' Heating carries the H and J terms, each with a second value in its Morethan6Degrees field;
    ''' cooling has only the A2, A, B and C terms.
    ''' </summary>
    Public Structure Coefficient
        Dim HeatingA2 As Decimal
        Dim HeatingA As Decimal
        Dim HeatingB As Decimal
        Dim HeatingC As Decimal
        Dim HeatingH As Decimal
        Dim HeatingJ As Decimal
        Dim HeatingHMorethan6Degrees As Decimal
        Dim HeatingJMorethan6Degrees As Decimal
        Dim CoolingA2 As Decimal
        Dim CoolingA As Decimal
        Dim CoolingB As Decimal
        Dim CoolingC As Decimal
    End Structure

    ''' <summary>
    ''' Heating and cooling each hold fifteen terms: A to G, a second set A2 to G2, and H.
    ''' </summary>
    Public Structure MiNiCoefficient
        Dim HeatingA As Decimal
        Dim HeatingB As Decimal
        Dim HeatingC As Decimal
        Dim HeatingD As Decimal
        Dim HeatingE As Decimal
        Dim HeatingF As Decimal
        Dim HeatingG As Decimal
        Dim HeatingA2 As Decimal
        Dim HeatingB2 As Decimal
        Dim HeatingC2 As Decimal
        Dim HeatingD2 As Decimal
        Dim HeatingE2 As Decimal
        Dim HeatingF2 As Decimal
        Dim HeatingG2 As Decimal
        Dim HeatingH As Decimal
        Dim CoolingA As Decimal
        Dim CoolingB As Decimal
        Dim CoolingC As Decimal
        Dim CoolingD As Decimal
        Dim CoolingE As Decimal
        Dim CoolingF As Decimal
        Dim CoolingG As Decimal
        Dim CoolingA2 As Decimal
        Dim CoolingB2 As Decimal
        Dim CoolingC2 As Decimal
        Dim CoolingD2 As Decimal
        Dim CoolingE2 As Decimal
        Dim CoolingF2 As Decimal
        Dim CoolingG2 As Decimal
        Dim CoolingH As Decimal
    End Structure

    ''' <summary>
    ''' Holds one heating value and one cooling value side by side, so a result for both modes can
    ''' travel as a single value.
    ''' </summary>
    Public Structure DecimalValueSet
        Dim Heating As Decimal
        Dim Cooling As Decimal
    End Structure

    Public Structure CapacityTrend
        '''<summary>
        '''システムとしての必要能力
        '''</summary>
        Dim SystemCapacity As Decimal

        '''<summary>
        '''建物負荷
        '''</summary>
        Dim BuildingLoad As Decimal
    End Structure

    ''' <summary>
    ''' Holds one row of intermediate calculation values. The title is the only String and n the
    ''' only Integer; every other field is Decimal.
    ''' </summary>
    Public Structure spcDebugData
        Dim title As String
        Dim alpha As Decimal
        Dim beta As Decimal
        Dim t_o As Decimal
        Dim BL As Decimal
        Dim CC As Decimal
        Dim PI As Decimal
        Dim PR As Decimal
        Dim LR As Decimal
        Dim CCd As Decimal
        Dim NC As Decimal
        Dim TWB As Decimal
        Dim AP As Decimal
        Dim n As Integer
    End Structure

    ''' <summary>
    ''' Members take 0 to 13 in the same order as the spcDebugData fields, so title is 0 and n is
    ''' 13; the two must change together to stay aligned.
    ''' </summary>
    Public Enum SpcDebugItem
        title
        alpha
        beta
        t_o
        BL
        CC
        PI
        PR
        LR
        CCd
        NC
        TWB
        AP
        n
    End Enum

End Class
