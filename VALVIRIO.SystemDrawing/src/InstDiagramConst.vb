''' <summary>
''' GridSize 10 divides BlockSize 200 into 20 steps, and BlockHalfSize must stay BlockSize / 2, here
''' 100. BlockX and BlockY give 10 × 200 = 2000 by 7 × 200 = 1400 units.
''' </summary>
Public Class InstDiagramConst


#Region "定数"

    ''' <summary>
    ''' グリッド間隔
    ''' </summary>
    ''' <remarks></remarks>
    Public Const GridSize As Integer = 10


    ''' <summary>
    ''' ブロックの大きさ
    ''' </summary>
    ''' <remarks></remarks>
    Public Const BlockSize As Integer = 200


    ''' <summary>
    ''' ブロックの半分
    ''' </summary>
    ''' <remarks></remarks>
    Public Const BlockHalfSize As Integer = 100


    ''' <summary>
    ''' X軸のブロック数
    ''' </summary>
    ''' <remarks></remarks>
    Public Const BlockX As Integer = 10

    ''' <summary>
    ''' Y軸のブロック数
    ''' </summary>
    ''' <remarks></remarks>
    Public Const BlockY As Integer = 7

    ''' <summary>
    ''' Zoom(最小倍率)%
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ZoomMin As Integer = 10


    ''' <summary>
    ''' Zoom(最大倍率)%
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ZoomMax As Integer = 300


    ''' <summary>
    ''' ツールボックス→ビューのDragDrop用の文字列キー
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ToolBoxDropMode As String = "ToolBoxInput"


    ''' <summary>
    ''' 並行線の幅
    ''' </summary>
    ''' <remarks></remarks>
    Public Const PolyWidth As Single = 1.0F


    ''' <summary>
    ''' 文字高さ最小、最大
    ''' </summary>
    ''' <remarks></remarks>
    Public Const FontHeightMin As Single = 2.0F
    Public Const FontHeightMax As Single = 300.0F


    ''' <summary>
    ''' none is 0, so an unset InputMode field starts as none.
    ''' </summary>
    Public Enum InputMode
        none
        Controller
        Wiring
    End Enum

    ''' <summary>
    ''' レイヤーKey
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum LayerKeys
        Grid = 10
        System = 20
        Controller = 30
        Wire = 40
        UserShape = 50
        RemoteController = 60
        ABWire = 70
        Legend = 80
        TextTemp = 90
        Image = 100
        BackGroundImage = 500
    End Enum

    Public Enum LegendCol
        CWiring
        Label
        Size
    End Enum


    ''' <summary>
    ''' SDOWrapper用ActionModeKey
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SdoWrapperActionModeKeys
        ''' <summary>
        ''' Normal is 1, so an unset field holds 0, which matches no member.
        ''' </summary>
        Normal = 1
    End Enum


#End Region '定数

End Class
