' Declares the named integer values the FileProperty dialog uses for its tabs, floor and room grid
' columns, pipe size-down choices and Excel import checks, plus a region structure and a refresh
' delegate. A separate TypingR32Info class carries one room's R32 check inputs, starting from
' false, zero and none defaults.
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class FileProperty
    Inherits DialogBaseBase

#Region "Enum"
    ''' <summary>
    ''' Members take 0 through 10 in declaration order, so inserting one shifts the index of every
    ''' tab after it, including Garage at 10.
    ''' </summary>
    Private Enum TabIndexes As Integer
        General
        Client
        Advanced
        Floors
        Rooms
        DesignCondition
        UnitMeasurement
        Comment
        SystemNote
        SystemCheck
        Garage 'ガレージタブ追加（エラー一覧用）
    End Enum
#End Region

    Public Enum ExistPipeSizeDownTypes As Integer
        none
        StandardOnly
        RefrigerantSavingOnly
        Both
    End Enum

    Public Enum PipeSizeDownTypes As Integer
        RefrigerantSaving
        PipingSizeDown
    End Enum
#Region "地域"

    ''' <summary>
    ''' ファイルプロパティで使用する地域のサイズ
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure PrjRegInformation
        ''' <summary>
        ''' 地域
        ''' </summary>
        Public Region1st As FirstRegionKeys
        ''' <summary>
        ''' 地域
        ''' </summary>
        Public Region2nd As SecondRegionKeys
        ''' <summary>
        ''' 周波数
        ''' </summary>
        Public Frequency As Integer
    End Structure

#End Region

#Region "標準・冷媒削減配管スケール"

    ''' <summary>
    ''' 配管径を落としたことを知らせるイベントのデリゲート
    ''' </summary>
    ''' <remarks></remarks>
    Public Delegate Sub RefreshInfoEventHandler()

#End Region

#Region "床"
    ''' <summary>
    ''' No, Name and Elevation take 0, 1 and 2 in that order.
    ''' </summary>
    Private Enum FloorsCols As Integer
        No
        Name
        Elevation
    End Enum
#End Region


#Region "空調室"
    ''' <summary>
    ''' Numbering starts at 1 with button, so Room is 2, Area 12, InstallHeight 13, RoomHeight 15
    ''' and Last 34; moving any member renumbers everything after it.
    ''' </summary>
    Private Enum RoomCols As Integer
        button = 1
        Room
        Floor
        DB
        WB
        RH
        DBHeat
        AFADB_C
        AFAWB
        AFARH
        AFADB_H
        Area
        InstallHeight
        Volume
        RoomHeight
        LessThan2_2m
        RoomLocation
        RoomLoc_Check
        MoveOfPeple
        MoveRestricted
        Ventilation
        Venti_Check
        Area_A
        Area_B
        Area_C
        GraphArea
        SafetyEquipment
        SafetyMeasurement
        RoomDensity
        LoadCool
        LoadSens
        LoadHeat
        ROT
        Last
    End Enum

    ''' <summary>
    ''' These values mirror RoomCols: InstallHeight 13, RoomHeight 15, then LessThan2_2m 16 through
    ''' SafetyMeasurement 28, with Volume (14) skipped, so any change to RoomCols numbering must be
    ''' matched here.
    ''' </summary>
    Private Enum R32Cols As Integer
        InstallHeight = 13
        RoomHeight = 15
        LessThan2_2m
        RoomLocation
        RoomLoc_Check
        MoveOfPeple
        MoveRestricted
        Ventilation
        Venti_Check
        Area_A
        Area_B
        Area_C
        GraphArea
        SafetyEquipment
        SafetyMeasurement
    End Enum

#Region "空調室の計算-ROT 単位"
#End Region

#End Region

#Region "Excel Import"
    ''' <summary>
    ''' Each member is a standalone limit, not a sequence: lengths of 6, 3 and 2, a period count of
    ''' 1, and the values 0 and -1 for the hyphen and comma cases.
    ''' </summary>
    Private Enum InCheckLength As Integer
        HyphenFound = 0
        TextMaxLength = 6
        CommaFound = -1
        PeriodCount = 1
        PeriodBeforMaxLength = 3
        PeriodAfterMaxLength = 2
    End Enum
#End Region


End Class

Public Class TypingR32Info
    Public Property SystemDivision As FixedSystemDivision
    Public Property ChkEN378Flam As Boolean '引火性
    Public Property ChkEN378Tox As Boolean '毒性
    Public Property RoomName As String 'B2ロケーション
    Public Property Area As Integer '床面積
    Public Property Volume As Decimal  '容積
    Public Property Height As Decimal '設置高さ
    Public Property HeightLessThan2_2m As Boolean '設置高さ 2.2m以下
    Public Property LowestChk As Boolean '1.8m以下
    Public Property MoveRestrictedChk As Boolean '1.8m以下
    Public Property Ventilation As Boolean
    Public Property R32Safety As GlobalModule.R32SafetyMeasurements
    Public Property IsOverRoomDencity As Boolean '冷媒充填量が上限超過

    ''' <summary>
    ''' RoomName is left unassigned, so it stays Nothing until a caller sets it.
    ''' </summary>
    Public Sub New()
        SystemDivision = Nothing
        ChkEN378Flam = False
        ChkEN378Tox = False
        Area = 0
        Volume = 0D
        Height = 0D
        HeightLessThan2_2m = False
        LowestChk = False
        MoveRestrictedChk = False
        Ventilation = False
        R32Safety = GlobalModule.R32SafetyMeasurements.none
        IsOverRoomDencity = False
    End Sub
End Class
