''' <summary>
''' SPC算出計算式
''' </summary>
Public Class FixedCalcSpcData
    Inherits DataFixedKeyObjectItemBase(Of FixedCalcSpcDatas, Integer, FixedCalcSpcData)


#Region "定数定義"
    ''' <summary>
    ''' Member values 0 to 27 are the CSV column indexes that StoreData reads: Key is column 0,
    ''' FormulaText column 11 and Factor16 column 27, which gives the 28 columns the row check
    ''' demands. Inserting a member shifts every later column.
    ''' </summary>
    Public Enum CalcSpcDataPartNumbers
        '''<summary>
        '''キー
        '''</summary>  
        Key

        '''<summary>
        '''スペック対象地域
        '''</summary>  
        SpcRegionEnum

        '''<summary>
        '''システム区分
        '''</summary>  
        DivisionKey

        '''<summary>
        '''α、β実効区分
        '''</summary>  
        AlphaOrBeta

        '''<summary>
        '''スペック対象機器
        '''</summary>  
        HP

        '''<summary>
        '''冷房or暖房
        '''</summary>  
        CoolingOrHeating

        '''<summary>
        '''以上の場合
        '''</summary>  
        AndOverCondition

        '''<summary>
        '''未満の場合
        '''</summary>  
        LessCondision

        '''<summary>
        '''計算式設定項目
        '''</summary>  
        TypeEnum

        '''<summary>
        '''共通計算式
        '''</summary>  
        FormulaFlag

        '''<summary>
        '''式パターン
        '''</summary>  
        CalculationPattern

        '''<summary>
        '''計算式
        '''</summary>  
        FormulaText

        '''<summary>
        '''係数1
        '''</summary>  
        Factor1

        '''<summary>
        '''係数2
        '''</summary>  
        Factor2

        '''<summary>
        '''係数3
        '''</summary>  
        Factor3

        '''<summary>
        '''係数4
        '''</summary>  
        Factor4

        '''<summary>
        '''係数5
        '''</summary>  
        Factor5

        '''<summary>
        '''係数6
        '''</summary>  
        Factor6

        '''<summary>
        '''係数7
        '''</summary>  
        Factor7

        '''<summary>
        '''係数8
        '''</summary>  
        Factor8

        '''<summary>
        '''係数9
        '''</summary>  
        Factor9

        '''<summary>
        '''係数10
        '''</summary>  
        Factor10

        '''<summary>
        '''係数11
        '''</summary>  
        Factor11

        '''<summary>
        '''係数12
        '''</summary>  
        Factor12

        '''<summary>
        '''係数13
        '''</summary>  
        Factor13

        '''<summary>
        '''係数14
        '''</summary>  
        Factor14

        '''<summary>
        '''係数15
        '''</summary>  
        Factor15

        '''<summary>
        '''係数16
        '''</summary>  
        Factor16

    End Enum

    ''' <summary>
    ''' Values run 0 to 4 in declaration order, and _typeEnum holds the same numbers as a plain
    ''' Integer, so reordering members changes how stored rows are read.
    ''' </summary>
    Public Enum CalcSpcDataTypeEnums
        Standard
        CoolingOnly
        HighEfficiency
        CoolingOnlyAndHighEfficiency
        HighHeatingMode
    End Enum

    ''' <summary>
    ''' Cooling is 1 and heating is 2, so a _coolingOrHeating of 0 matches neither. That 0 is the
    ''' default and is also the result when the column is blank or not numeric.
    ''' </summary>
    Public Enum CoolingOrHeathingEnums
        Cooling = 1
        Hieating = 2
    End Enum

#End Region

#Region "メンバー変数"

    '' スペック対象地域
    Protected _spcRegionEnumList As List(Of GlobalModule.SpcRegionEnum)

    ''' <summary>
    ''' システム区分
    ''' </summary>
    Private _divisionKey As Integer = 0

    ''' <summary>
    ''' α、β実効区分
    ''' </summary>
    Private _alphaOrBeta As Integer = 0

    ''' <summary>
    ''' スペック対象機器
    ''' </summary>
    Private _hp As Integer = 0

    ''' <summary>
    ''' 冷房or暖房
    ''' </summary>
    Private _coolingOrHeating As Integer = 0

    ''' <summary>
    ''' 以上の場合
    ''' </summary>
    Private _andOverCondition As String = ""

    ''' <summary>
    ''' 未満の場合
    ''' </summary>
    Private _lessCondition As String = ""

    ''' <summary>
    ''' 式パターン
    ''' </summary>
    Private _culcPattern As Integer

    ''' <summary>
    ''' 計算式
    ''' </summary>
    Private _formulaText As String

    ''' <summary>
    ''' 係数1
    ''' </summary>
    Private _factor1 As Decimal = 0D

    ''' <summary>
    ''' 係数2
    ''' </summary>
    Private _factor2 As Decimal = 0D

    ''' <summary>
    ''' 係数3
    ''' </summary>
    Private _factor3 As Decimal = 0D

    ''' <summary>
    ''' 係数4
    ''' </summary>
    Private _factor4 As Decimal = 0D

    ''' <summary>
    ''' 係数5
    ''' </summary>
    Private _factor5 As Decimal = 0D

    ''' <summary>
    ''' 係数6
    ''' </summary>
    Private _factor6 As Decimal = 0D

    ''' <summary>
    ''' 係数7
    ''' </summary>
    Private _factor7 As Decimal = 0D

    ''' <summary>
    ''' 係数8
    ''' </summary>
    Private _factor8 As Decimal = 0D

    ''' <summary>
    ''' 係数9
    ''' </summary>
    Private _factor9 As Decimal = 0D

    ''' <summary>
    ''' 係数10
    ''' </summary>
    Private _factor10 As Decimal = 0D

    ''' <summary>
    ''' 係数11
    ''' </summary>
    Private _factor11 As Decimal = 0D

    ''' <summary>
    ''' 係数12
    ''' </summary>
    Private _factor12 As Decimal = 0D

    ''' <summary>
    ''' 係数13
    ''' </summary>
    Private _factor13 As Decimal = 0D

    ''' <summary>
    ''' 係数14
    ''' </summary>
    Private _factor14 As Decimal = 0D

    ''' <summary>
    ''' 係数15
    ''' </summary>
    Private _factor15 As Decimal = 0D

    ''' <summary>
    ''' 係数16
    ''' </summary>
    Private _factor16 As Decimal = 0D

    ''' <summary>
    ''' 計算式設定項目
    ''' </summary>
    Private _typeEnum As Integer = 0

    ''' <summary>
    ''' 共通計算式
    ''' </summary>
    Private _formulaFlag As Integer = 0


#End Region

#Region "プロパティ"

    ''' <summary>
    ''' Like the other read-only properties here, it only exposes the value StoreData parsed. It
    ''' stays 0 when StoreData is not called or the row is rejected.
    ''' </summary>
    Public ReadOnly Property DivisionKey As Integer
        Get
            Return _divisionKey
        End Get
    End Property

    Public ReadOnly Property AlphaOrBeta As Integer
        Get
            Return _alphaOrBeta
        End Get
    End Property

    Public ReadOnly Property Hp As Integer
        Get
            Return _hp
        End Get
    End Property

    Public ReadOnly Property CoolingOrHeating As Integer
        Get
            Return _coolingOrHeating
        End Get
    End Property

    ''' <summary>
    ''' Returns the cell text as written; nothing here parses or checks it. It starts as an empty
    ''' string rather than Nothing.
    ''' </summary>
    Public ReadOnly Property AndOverCondition As String
        Get
            Return _andOverCondition
        End Get
    End Property

    ''' <summary>
    ''' Like AndOverCondition, it returns the raw column 7 text and starts as an empty string.
    ''' </summary>
    Public ReadOnly Property LessConditon As String
        Get
            Return _lessCondition
        End Get
    End Property

    ''' <summary>
    ''' The backing field has no initializer, so it reads 0 until a 28-column row is stored.
    ''' </summary>
    Public ReadOnly Property CalculationPattern As Integer
        Get
            Return _culcPattern
        End Get
    End Property

    ''' <summary>
    ''' Unlike the two condition strings, this is Nothing until StoreData accepts a row.
    ''' </summary>
    Public ReadOnly Property FormulaText As String
        Get
            Return _formulaText
        End Get
    End Property

    ''' <summary>
    ''' Factor1 to Factor16 read 0D when their cell is blank or not numeric, because
    ''' Decimal.TryParse writes zero on failure.
    ''' </summary>
    Public ReadOnly Property Factor1 As Decimal
        Get
            Return _factor1
        End Get
    End Property

    Public ReadOnly Property Factor2 As Decimal
        Get
            Return _factor2
        End Get
    End Property

    Public ReadOnly Property Factor3 As Decimal
        Get
            Return _factor3
        End Get
    End Property

    Public ReadOnly Property Factor4 As Decimal
        Get
            Return _factor4
        End Get
    End Property

    Public ReadOnly Property Factor5 As Decimal
        Get
            Return _factor5
        End Get
    End Property

    Public ReadOnly Property Factor6 As Decimal
        Get
            Return _factor6
        End Get
    End Property

    Public ReadOnly Property Factor7 As Decimal
        Get
            Return _factor7
        End Get
    End Property

    Public ReadOnly Property Factor8 As Decimal
        Get
            Return _factor8
        End Get
    End Property

    Public ReadOnly Property Factor9 As Decimal
        Get
            Return _factor9
        End Get
    End Property

    Public ReadOnly Property Factor10 As Decimal
        Get
            Return _factor10
        End Get
    End Property

    Public ReadOnly Property Factor11 As Decimal
        Get
            Return _factor11
        End Get
    End Property

    Public ReadOnly Property Factor12 As Decimal
        Get
            Return _factor12
        End Get
    End Property

    Public ReadOnly Property Factor13 As Decimal
        Get
            Return _factor13
        End Get
    End Property

    Public ReadOnly Property Factor14 As Decimal
        Get
            Return _factor14
        End Get
    End Property

    Public ReadOnly Property Factor15 As Decimal
        Get
            Return _factor15
        End Get
    End Property

    Public ReadOnly Property Factor16 As Decimal
        Get
            Return _factor16
        End Get
    End Property

    ''' <summary>
    ''' Holds one of the CalcSpcDataTypeEnums values as an Integer; 0 corresponds to Standard.
    ''' </summary>
    Public ReadOnly Property TypeEnum As Integer
        Get
            Return _typeEnum
        End Get
    End Property

    Public ReadOnly Property FormulaFlag As Integer
        Get
            Return _formulaFlag
        End Get
    End Property

    ''' <summary>
    ''' Returns the list instance itself, so whatever a caller adds to or removes from it changes
    ''' this item.
    ''' </summary>
    Public ReadOnly Property SpcRegionEnumList As List(Of GlobalModule.SpcRegionEnum)
        Get
            Return _spcRegionEnumList
        End Get
    End Property

#End Region

#Region "コンストラクタ"


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="ownerCollection">当アイテムを所有するコレクション</param>
    ''' <param name="key">キー</param>
    Public Sub New(ownerCollection As FixedCalcSpcDatas, key As Integer)
        ' The owner collection and key go to the base class.
        MyBase.New(ownerCollection, key)
        ' The region list is created here so that StoreData can add to it without checking for
        ' Nothing.
        _spcRegionEnumList = New List(Of GlobalModule.SpcRegionEnum)
    End Sub
#End Region

    ''' <summary>
    ''' データセット処理
    ''' </summary>
    ''' <param name="CalcSpcData">パラメータデータ</param>
    Public Sub StoreData(CalcSpcData() As String)
        ' A row with any other column count is ignored without error, and every field keeps its
        ' default.
        If CalcSpcData.Count = 28 Then
            ' Column 0 is parsed again into the inherited key; a non-numeric cell leaves the key
            ' at 0, since TryParse writes 0 on failure.
            Integer.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Key), Me._key)
            ' Column 1 may list several regions joined by '&'. For example, "1&3" adds regions 1
            ' and 3.
            Dim targetStr As String = CalcSpcData(CalcSpcDataPartNumbers.SpcRegionEnum)
            If targetStr <> "" Then

                ' Pieces that are not integers are skipped, so "1&x" adds only region 1. A cell
                ' such as "x" adds nothing and leaves the list empty rather than holding None.
                For Each enumStr As String In targetStr.Split("&"c)
                    Dim spcRegionEnum As Integer = 0
                    If Integer.TryParse(enumStr, spcRegionEnum) = True Then
                        ' CType accepts any Integer, including one with no named SpcRegionEnum
                        ' member. Entries are appended to whatever the list already holds.
                        Me.SpcRegionEnumList.Add(CType(spcRegionEnum, GlobalModule.SpcRegionEnum))
                    End If
                Next
            Else
                ' An empty region cell stands for the single entry None, so the list is never
                ' empty in this case.
                Me.SpcRegionEnumList.Add(GlobalModule.SpcRegionEnum.None)
            End If

            ' Each Integer.TryParse writes 0 when its cell is blank or not numeric, so bad input
            ' becomes 0 without raising an error.
            Integer.TryParse(CalcSpcData(CalcSpcDataPartNumbers.DivisionKey), Me._divisionKey)
            Integer.TryParse(CalcSpcData(CalcSpcDataPartNumbers.AlphaOrBeta), Me._alphaOrBeta)
            Integer.TryParse(CalcSpcData(CalcSpcDataPartNumbers.HP), Me._hp)
            Integer.TryParse(CalcSpcData(CalcSpcDataPartNumbers.CoolingOrHeating), Me._coolingOrHeating)
            ' The two condition cells are kept as raw text and not parsed here.
            Me._andOverCondition = CalcSpcData(CalcSpcDataPartNumbers.AndOverCondition)
            Me._lessCondition = CalcSpcData(CalcSpcDataPartNumbers.LessCondision)
            ' These columns are read in enum order: TypeEnum is column 8 and FormulaFlag column 9,
            ' before CalculationPattern at 10 and FormulaText at 11. This is not the order the
            ' fields are declared in.
            Integer.TryParse(CalcSpcData(CalcSpcDataPartNumbers.TypeEnum), Me._typeEnum)
            Integer.TryParse(CalcSpcData(CalcSpcDataPartNumbers.FormulaFlag), Me._formulaFlag)
            Integer.TryParse(CalcSpcData(CalcSpcDataPartNumbers.CalculationPattern), Me._culcPattern)
            ' LoadData splits each line on commas, so this cell can never contain a comma.
            Me._formulaText = CalcSpcData(CalcSpcDataPartNumbers.FormulaText)

            ' Decimal.TryParse uses the current culture, which LoadData sets to ja-JP, so "0.85"
            ' parses to 0.85 and "" gives 0.
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor1), Me._factor1)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor2), Me._factor2)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor3), Me._factor3)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor4), Me._factor4)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor5), Me._factor5)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor6), Me._factor6)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor7), Me._factor7)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor8), Me._factor8)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor9), Me._factor9)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor10), Me._factor10)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor11), Me._factor11)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor12), Me._factor12)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor13), Me._factor13)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor14), Me._factor14)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor15), Me._factor15)
            Decimal.TryParse(CalcSpcData(CalcSpcDataPartNumbers.Factor16), Me._factor16)
        End If
    End Sub


End Class
