' Declares the event handler delegates, the enumerations and a data structure that are nested in
' TubingSystem. The enumerations cover the overall system kind, how equivalent tube length is
' calculated, which comparison a capacity check uses, which capacity figure to fetch, and the
' SHRMu conditions. CalData collects per-unit electrical wiring and breaker values. None of these
' types holds behaviour or shared state of its own.
Imports Belnedex.DrawingObjects
Imports C1.Win.C1FlexGrid
Imports System.IO.Compression
Imports System.Math
Imports VALVIRIO.SystemDrawing.Model.BOM
Imports VALVIRIO.SystemDrawing.Model.Communication
Imports VALVIRIO.SystemDrawing.Model.ConstDefinitions
Imports Belnedex.Win.Drawing
Imports SharedPackage.Private
Imports VALVIRIO.SystemDrawing.Model.INDBase

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "イベント"
    ''' <summary>
    ''' Takes no arguments, so a handler is told only that the result changed and must read the new
    ''' state back from the system itself.
    ''' </summary>
    Public Delegate Sub ResultChangedEventHandler()
    ''' <summary>
    ''' The new name is passed before the old one, so handlers must take the arguments in that
    ''' order.
    ''' </summary>
    Public Delegate Sub SystemNameChangedEventHandler(ByVal newName As String, ByVal oldName As String)
    ''' <summary>
    ''' Like the result handler, it passes no data, and handlers re-read the error list themselves.
    ''' </summary>
    Public Delegate Sub ErrorListChangedEventHandler()
#End Region

#Region "列挙体"

#Region "全体システムタイプ"
    ''' <summary>
    ''' 全体システムタイプ
    ''' </summary>
    Public Enum SysKind

        ''' <summary>
        ''' 空
        ''' </summary>
        none = 0

        ''' <summary>
        ''' VRFシステム
        ''' </summary>
        VRF = 1

        ''' <summary>
        ''' カスタムシステム
        ''' </summary>
        カスタム = 2

    End Enum
#End Region

#Region "配管相当長計算種別列挙体"
    ''' <summary>
    ''' 配管相当長計算種別
    ''' </summary>
    Public Enum TubeEquivalentLengthCalcTypes

        ''' <summary>
        ''' 計算無し
        ''' </summary>
        None = 0

        ''' <summary>
        ''' 係数を乗算
        ''' </summary>
        係数を乗算 = 1

        ''' <summary>
        ''' ベンドを相当長に加算 
        ''' </summary>
        ベンド相当長加算 = 2

    End Enum
#End Region

#Region "容量判定方式 列挙体"
    ''' <summary>
    ''' 容量判定方式
    ''' </summary>
    Public Enum CapacityCheckMethod

        ''' <summary>
        ''' 未満
        ''' </summary>
        未満 = 0

        ''' <summary>
        ''' 以下
        ''' </summary>
        以下 = 1

        ''' <summary>
        ''' イコール
        ''' </summary>
        イコール = 2

    End Enum
#End Region

#Region "能力取得種別 列挙体"
    ''' <summary>
    ''' 能力取得種別
    ''' </summary>
    Public Enum GetCapacityKinds

        ''' <summary>
        ''' 冷房kW
        ''' </summary>
        冷房kW = 1

        ''' <summary>
        ''' 暖房Kw
        ''' </summary>
        暖房Kw = 2

        ''' <summary>
        ''' 相当馬力
        ''' </summary>
        相当馬力 = 3

        ''' <summary>
        ''' 能力ランク
        ''' </summary>
        能力ランク = 4

    End Enum
#End Region

#Region "SHRMuの使用条件"
    ''' <summary>
    ''' Each non-zero member names the system variant it applies to, as given in the member
    ''' comments.
    ''' </summary>
    Public Enum SHRMu_Conditions

        ''' <summary>
        ''' Zero is the default value, so a field of this type that is never assigned reads as none.
        ''' </summary>
        none = 0
        ''' <summary>
        ''' 標準（CPL、XCT8以降）
        ''' </summary>
        Global_CPL_XCT8 = 1

        ''' <summary>
        ''' Global_Australia（使用するシステムはGlobal_Austraria）
        ''' </summary>
        Global_Australia = 2

        ''' <summary>
        ''' BrandT_Europe（使用するシステムはFX_G2_Europe）
        ''' </summary>
        BrandT_Europe = 3

        ''' <summary>
        ''' Carrier_Europe（使用するシステムはCPL_Europe）
        ''' </summary>
        Carrier_Europe = 4

    End Enum
#End Region

#End Region

#Region "構造体 Critical Bug #1129 (1) (2) (3) (4) (5) (CalData)"
    ''' <summary>
    ''' All fields are public and it is a value type, so assigning or passing a CalData copies every
    ''' field rather than sharing one instance.
    ''' </summary>
    Public Structure CalData
        Public 番号 As String
        Public 配線記号 As String
        Public 形名 As String
        Public 電動機容量 As Decimal
        Public 相当馬力 As Decimal
        Public 室内ユニット接続台数 As Integer
        Public 内線規程規約電流 As Decimal
        Public 最大電流 As Decimal
        Public 配線許容電流 As Decimal
        Public 配線断面積 As Decimal
        ''' <summary>
        ''' The minimum power wire size is held both as a number and, in the next field, as text,
        ''' and nothing here keeps the two in step.
        ''' </summary>
        Public 電源配線最小太さ As Decimal
        Public 電源配線最小太さ_Str As String
        Public 電源配線こう長 As Decimal
        Public 手元開閉器_容量 As Decimal
        Public 手元開閉器_ヒューズ As Decimal
        Public 手元開閉器_アース線 As String
        Public 漏電遮断器_定格電流 As Decimal
        ''' <summary>
        ''' The rated sensitivity current is an Integer, unlike the Decimal rated current above it,
        ''' so fractional values cannot be stored.
        ''' </summary>
        Public 漏電遮断機_定格感度電流 As Integer
        Public 漏電遮断機_動作時間 As String
        Public アース線 As String
    End Structure
#End Region

End Class
