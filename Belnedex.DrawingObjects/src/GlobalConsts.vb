''' <summary>
''' Defines the shared enums and small structures of the drawing library: snap kinds, text alignment
''' and orientation, tool modes, shape kinds, edit handles, undo records and paper settings. Most
''' enums are Serializable, so their numeric values travel with serialized data. Changing or
''' reordering values would misread stored data. Tool modes and shape types both group members in
''' bands of ten.
''' </summary>
<Serializable>
Public Enum SdoSnapTypes As Integer
    None = 0
    交点
    端点
    中点
    中心点
    接続点
    指標点
    線上点_直角
    線上点
    水平垂直先の接続点
    極点
    グリッド交点
    グリッド線上点
    円弧2角度スナップ
    ''' <summary>
    ''' Falls one past the last snap kind, so its value, 14, counts every member including None and
    ''' can bound arrays or loops.
    ''' </summary>
    MaxValue
End Enum

<Serializable>
Public Enum SdoTextHAlignTypes As Byte
    左揃え = 0
    中央揃え
    右揃え
End Enum

<Serializable>
Public Enum SdoTextVAlignTypes As Byte
    上詰め = 0
    中央揃え
    下詰め
End Enum

Public Enum SdoAlignTypes As Integer
    Left
    Right
    Top
    Bottom
End Enum


<Serializable>
Public Enum SdoTextDrawerLineTipTypes As Byte
    None
    OpenArrow
    FillArrow
End Enum


<Serializable>
Public Enum SdoTextDrawerLineTypes As Byte
    UnderLine
    Center
End Enum

<Serializable>
Public Enum SdoIntervalBaseTypes As Integer
    Left
    Right
    Top
    Bottom
End Enum

<Serializable>
Public Enum SdoTextOrientationTypes As Byte
    Horizontal
    Vertical
End Enum

<Serializable>
Public Enum SdoColorRightDarkModes As Integer
    Light
    Dark
End Enum

<Serializable>
Public Enum SdoFillTypes As Byte
    Solid
    Hatch
End Enum


<Serializable>
Public Enum SdoFunctionPointTypes As Byte

    ConnectPoint
    LocationPoint
    LineTipPoint
End Enum


''' <summary>
''' Members without an explicit value continue from the previous one, so 円=12, 楕円=13, スプライン=22 and
''' 所在ポイント=102.
''' </summary>
<Serializable>
Public Enum SdoActionModes As Integer
    選択
    折線
    長方形の線分
    円弧
    単線
    円弧2

    長方形 = 11
    円
    楕円

    ポリライン = 21
    スプライン
    直角ポリライン

    点 = 31
    図面間表示位置同期点

    領域 = 41

    テキスト = 51

    貼り付け = 91

    接続ポイント = 101
    所在ポイント

    計測 = 201
End Enum


<Serializable>
Public Enum SdoVertexCornerTypes As Byte
    角
    丸
End Enum


''' <summary>
''' The eight box handles run from 左下 (5) to 下中 (12), going around the box in that order.
''' </summary>
<Serializable>
Public Enum SdoShapeEditHandleTypes As Integer
    None
    移動
    始点
    終点
    中心点
    左下
    左中
    左上
    上中
    右上
    右中
    右下
    下中
    結合点
    調整点
End Enum


Public Enum SdoOperationModes As Integer
    Shape
    HandScroll
    AreaZoom
    CustomShape
End Enum


<Serializable>
Public Enum SdoUndoActionTypes As Integer

    None
    Add
    Delete
    Edit

End Enum


<Serializable>
Public Enum SdoUndoObjectTypes As Integer

    None
    Shape   ' 図形
    Layer   ' レイヤ
End Enum


''' <summary>
''' Values are not sequential. A1 and B2 are negative and Original is zero, so keys must be compared
''' by member, not by range or order.
''' </summary>
Public Enum SdoPaperKeys As Integer
    Original = 0
    A1 = -1
    A2 = 66
    A3 = 8
    A4 = 9
    B2 = -2
End Enum


''' <summary>
''' Starts at 1, so 0 matches no orientation.
''' </summary>
Public Enum SdoPaperOrientations As Integer
    Portrait = 1
    Landscape
End Enum


<Serializable>
Public Structure SdoPoint4
    Public X1 As Double
    Public Y1 As Double
    Public X2 As Double
    Public Y2 As Double
    Public X3 As Double
    Public Y3 As Double
    Public X4 As Double
    Public Y4 As Double
End Structure


Public Structure SdoPageReferenceView
    Public PageKey As Integer
    Public LayerKey As Integer
End Structure


<Serializable>
Public Enum SdoShapePinTypes As Byte
    LeftTop
    LeftMiddle
    LeftBottom
    CenterTop
    CenterMiddle
    CenterBottom
    RightTop
    RightMiddle
    RightBottom
    Custom
End Enum

Public Structure SdoPageLoadDataTextPropertys
    Public ShapeKey As Integer
    Public Height As Double
End Structure


''' <summary>
''' Members combine with Or; for example, 端点 Or 中心点 is 10, and None allows every snap kind.
''' </summary>
<Serializable>
<Flags>
Public Enum SdoShapeNonSnapFlags As Short
    None = 0
    交点 = 1
    端点 = 2
    中点 = 4
    中心点 = 8

    接続点 = 16

    ''' <summary>
    ''' As a Short, -1 sets all 16 bits, so it includes every flag.
    ''' </summary>
    All = -1
End Enum


''' <summary>
''' スプライン is 3 here but 22 in SdoActionModes, so values cannot be cast between the two enums.
''' </summary>
<Serializable>
Public Enum SdoShapeTypes As Integer
    [None] = 0
    線分 = 1
    円弧
    スプライン
    ポリライン
    直角ポリライン

    長方形 = 11
    円
    楕円

    点 = 31
    図面間表示位置同期点

    領域 = 41

    テキスト = 51

    イメージ = 61
    CADページ = 71

    グループ = 91

    カスタム図形1 = 101
    カスタム図形2
    カスタム図形3
    カスタム図形4
    カスタム図形5
    カスタム図形6
    カスタム図形7
    カスタム図形8
    カスタム図形9
    カスタム図形10
End Enum


''' <summary>
''' Each value equals the dimension number it names: 0, 1 or 2.
''' </summary>
<Serializable>
Public Enum SdoShapeDimensions As Integer
    次元0 = 0
    次元1
    次元2
End Enum

<Serializable>
Public Enum ShapeEventActionTypes As Integer

    None

    Input
    Paste
    Delete
    Change
    Add
    Move
    EditHandleDelete
    EditHandleAdd
    EditHandleMove
    UndoRedo
    Group

End Enum

<Serializable>
Public Enum SdoShapeActionExceptionTypes As Integer
    None
    NonCreateRegion
    ExistRegion
End Enum

Public Enum GridStartingPointTypes As Integer
    Zero = 0 'Shapeオブジェクトの「AbsoluteOriginPoint」を基点とする。
    StartingPointShape = 1 'Shapeオブジェクトの「P1」を基点とする。
End Enum
