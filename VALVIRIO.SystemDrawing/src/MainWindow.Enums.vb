' Defines the constant sets and a small helper type used by the partial MainWindow form, which
' inherits BaseMainWindow. The enums fix the numeric values behind the editor's mode states, main
' tab positions, move directions, scale steps, and the property panel kinds. Others give row and
' column indexes for the room, floor and error grids, and the device kinds used to build context
' menus. A nested class bundles a floor key, two riser keys and a pin point into one record.
' Because most members are auto-numbered, their order determines their values.
Imports System.Drawing.Color
Imports System.Windows.Forms
Imports C1.Win.Input
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports System.Net.Mail
Imports MultiLanguageUtility
Imports MultiLanguageUtility.GlobalModule
Imports ST.Common.CommonFunctions
Imports ST.Common.UpdateInfoClass
Imports ST.Common.FileProcess
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports System
Imports Belnedex.CadDrawing.CadModule
Imports Belnedex.DrawingObjects
Imports Belnedex.ExBook.EC
Imports Belnedex.Win.Drawing
Imports VALVIRIO.SystemDrawing.Model
Imports Aspose.Cells

''' <summary>
''' Mainwindow
''' </summary>
Partial Public Class MainWindow
    Inherits BaseMainWindow

#Region "定数"

    ''' <summary>モードの種類</summary>
    Public Enum DesignModeStateKeys
        ''' <summary>
        ''' 通常
        ''' </summary>
        None = 0
        ''' <summary>
        ''' 物件情報
        ''' </summary>
        FileProperty = 1
        ''' <summary>
        ''' 室内機を選択
        ''' </summary>
        SelectIndoorUnit = 2
        ''' <summary>
        ''' 複数選択
        ''' </summary>
        Combination = 3
    End Enum


    ''' <summary>見積モードの種類</summary>
    Private Enum QuotationModeStateKeys
        ''' <summary>
        ''' These values equal the first three DesignModeStateKeys members numerically, and there is
        ''' no Combination counterpart.
        ''' </summary>
        None = 0
        FileProperty = 1
        SelectIndoorUnit = 2
    End Enum

    ''' <summary>メインウインドウ選択タブ種類、上から順番</summary>
    Private Enum MainwindowTabType
        ''' <summary>
        ''' The values are zero-based positions listed from the top tab down, so they must stay in
        ''' step with the tab order.
        ''' </summary>
        TubingSystem = 0 'TubingSystem
        Ventilator = 1 'Ventilator
        CentralControl = 2 'CentralControl
        Isometric = 3 'Isometric
    End Enum


    ''' <summary>選択している画像を移動する方向の種類</summary>
    Private Enum moveDirectionKeys
        ''' <summary>上</summary>
        Up = 0
        ''' <summary>下</summary>
        Down = Up + 1
        ''' <summary>左</summary>
        Left = Down + 1
        ''' <summary>右</summary>
        Right = Left + 1
    End Enum

    ''' <summary>選択している画像を縦列にそろえる縮める大きさ。</summary>
    Private Enum scaleUpDownKeys
        ''' <summary>
        ''' The values are the signed unit steps -1 and +1, so a member's numeric value carries its
        ''' direction.
        ''' </summary>
        Down = -1
        Up = 1
    End Enum

    ''' <summary>表示中のプロパティ</summary>
    Private Enum propertyWindow
        ''' <summary>
        ''' None gets 0 implicitly and each following member is one higher, so OutdoorUnit is 1 and
        ''' ERVKit is 5.
        ''' </summary>
        None
        OutdoorUnit           '室外機プロパティ
        IndoorUnit           '室内機プロパティ
        Ventilator        '換気扇プロパティ
        BranchSeries      '選択部材プロパティ
        ERVKit        '選択ERVKitプロパティ
    End Enum

#End Region

#Region "列挙値"

    ''' <summary>室情報の行インデックス</summary>
    Private Enum RoomRow
        ''' <summary>室名称</summary>
        Name
        ''' <summary>必要能力</summary>
        Capacity
        ''' <summary>必要能力計</summary>
        Required
        ''' <summary>室内機能力計</summary>
        Total
        ''' <summary>負荷比率</summary>
        LoadMargin
    End Enum
    ''' <summary>室情報の列インデックス</summary>
    Private Enum RoomCol
        ''' <summary>見出し</summary>
        Capacity
        ''' <summary>冷房</summary>
        Cooling
        ''' <summary>顕熱</summary>
        Sensible
        ''' <summary>暖房</summary>
        Heating
    End Enum
    ''' <summary>部屋情報の行インデックス</summary>
    Private Enum FloorRow
        ''' <summary>名前</summary>
        Name
        ''' <summary>高さ</summary>
        Elevation
    End Enum
    ''' <summary>部屋情報の列インデックス</summary>
    Private Enum FloorCol
        ''' <summary>見出し</summary>
        Label
        ''' <summary>データ</summary>
        Data
        ''' <summary>単位</summary>
        Unit
        ''' <summary>フロア画像</summary>
        Image
        ''' <summary>塗りつぶし</summary>
        Fill
    End Enum

    ''' <summary>エラーリストの列インデックス</summary>
    Private Enum EroorCols
        ''' <summary>系統</summary>
        System
        ''' <summary>レベル</summary>
        Level
        ''' <summary>内容</summary>
        Discript
        ''' <summary>対処方法</summary>
        Advice
    End Enum

    ''' <summary>対象機器の種類(ContextMenuの生成に使用)</summary>
    Private Enum contextMenuKbn
        ''' <summary>
        ''' After None = 0 the members are auto-numbered, from SelectNone = 1 up to LeakDetectorIF =
        ''' 24. Inserting a member in the middle shifts every later value by one.
        ''' </summary>
        None = 0
        SelectNone
        OutdoorUnit   '室外機
        UnitComment   'コメント
        IndoorUnit    '室内機
        Branch        'Branch
        HeaderBranch  '分岐管
        SingleFsUnit  'FlowSelector
        MultiFsUnit
        IndoorUnits
        IndoorUnit_Head
        IndoorUnit_Multi
        Ventilator          '換気扇
        Ventilators         '換気扇(複数選択)
        CentralControl      '集中コントローラー
        ERVKit
        ERVKits
        Riser
        Tube        'Tube
        Wire          'ワイヤー
        PowerWire     '電源ワイヤー
        ShutoffValve
        BatteryKit    'バックアップ電源
        PMVKit        'PMVキット
        LeakDetectorIF    'Leak Detector
        ''' <summary>
        ''' Other, Others and OtherNone are pinned at 9998, 9999 and 10000, well above the
        ''' auto-numbered range. New device kinds can be added before them without changing these
        ''' three values.
        ''' </summary>
        Other = 9998  'その他
        Others = 9999 'その他(複数選択)
        OtherNone = 10000

    End Enum

#End Region

#Region "Private Class"

    ''' <summary>
    ''' Groups the data for one riser on one floor: the floor key, the keys of the lower and upper
    ''' risers, and the pin position as an SdoPoint.
    ''' </summary>
    Private Class tempRiserData
        Public floorKey As Integer
        Public lowRiserKey As Integer
        Public upRiserKey As Integer
        Public riserPin As SdoPoint
        ''' <summary>
        ''' Assigns each argument to its field unchanged, with no checks. The fields stay public and
        ''' writable after construction.
        ''' </summary>
        Public Sub New(ByVal floor As Integer, ByVal lowRiser As Integer, ByVal upRiser As Integer, ByVal pin As SdoPoint)
            Me.floorKey = floor
            Me.lowRiserKey = lowRiser
            Me.upRiserKey = upRiser
            Me.riserPin = pin
        End Sub
    End Class

#End Region

End Class
