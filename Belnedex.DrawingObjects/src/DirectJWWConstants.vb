''' <summary>
''' Holds the format definitions and helper routines for in-memory drawing data. It defines angle
''' multiples, element type codes and layer status codes, and the structures for a file: a header of
''' layer, pen, line type and text presets, plus drawing data split into per-type element arrays, a
''' DrawOrder list and nested ListData sets. Its routines append, merge, copy, clear and delete
''' elements and remap pen colors. Every element array and DrawOrder keeps slot 0 as a placeholder,
''' so real items run from 1 to UBound and UBound is the item count. Each DrawOrder entry pairs a
''' DATA_ type code with an index into that type's array, and the add, clear, delete and combine
''' routines rewrite both sides together. Arrays are Nothing until the Initialize methods run, and
''' every helper expects initialized sets.
''' </summary>
Public Class DirectJWWConstants
    ''' <summary>
    ''' A full turn, a quarter turn and three quarters of a turn in radians; the arc and block angle
    ''' fields below state their allowed ranges in terms of PAI2.
    ''' </summary>
    Public Const PAI2 As Double = Math.PI * 2
    Public Const PAI0R5 As Double = Math.PI * 0.5
    Public Const PAI1R5 As Double = Math.PI * 1.5
    ''' <summary>
    ''' Despite the name it holds 0.00001, not 0, so any comparison against it is a tolerance check
    ''' rather than an exact zero test.
    ''' </summary>
    Public Const ZERO As Double = 0.00001

    ''' <summary>
    ''' Type codes 1 to 7 are stored in DrawOrder.DataType and choose which per-type array of a
    ''' DataSet the paired DataTypeOrder indexes. No code here uses 0, so a zeroed DrawOrder entry
    ''' matches none of the Select Case branches in the routines below.
    ''' </summary>
    Public Const DATA_LINE As Integer = 1 '線データ
    Public Const DATA_ARC_CIRCLE As Integer = 2 '円やアークデータ
    Public Const DATA_POINT As Integer = 3 '点データ
    Public Const DATA_TEXT As Integer = 4 '文字データ
    Public Const DATA_SUNPOU As Integer = 5 '寸法データ
    Public Const DATA_SOLID As Integer = 6 '白黒ソリッドデータ
    Public Const DATA_BLOCK As Integer = 7 'ブロックデータ

    ''' <summary>
    ''' ClearLayer writes 3 (the value of LAYER_STATUS_WRITE) for group 0 and for layer 0 of every
    ''' group, and 2 (LAYER_STATUS_EDIT) everywhere else.
    ''' </summary>
    Public Const LAYER_STATUS_HIDE As Integer = 0
    Public Const LAYER_STATUS_READONLY As Integer = 1
    Public Const LAYER_STATUS_EDIT As Integer = 2
    Public Const LAYER_STATUS_WRITE As Integer = 3

    ''' <summary>
    ''' Top-level container of a header and its drawing data. Assigning this structure copies its
    ''' fields, but the arrays inside stay shared by reference between both copies, which the color
    ''' routines below rely on.
    ''' </summary>
    Public Structure JwwDataFile
        '' <summary>データのファイル名。新規作成の場合、空にしなければならない。</summary>
        Public FileName As String
        '' <summary>ヘッダー。レイヤとヘッダ両方を含む</summary>
        Public Header As DirectJWWHeader
        '' <summary>図面データ本体。</summary>
        Public DrawData As DrawData
        ''' <summary>
        ''' Must run before any member is read. Header.Initialize sizes every header array and
        ''' DrawData.Initialize creates placeholder-only element arrays; skipped, those arrays stay
        ''' Nothing and the first index or UBound call throws.
        ''' </summary>
        Public Sub Initialize()
            FileName = ""
            Header.Initialize()
            DrawData.Initialize()
        End Sub
    End Structure

    ''' <summary>
    ''' Settings block of a drawing: 16 layer groups of 16 layers each, plus pen, line type, print
    ''' and text presets. None of its arrays exist until Initialize runs.
    ''' </summary>
    Public Structure DirectJWWHeader
        Public JwwFile As String '（バージョン８のみ）
        Public JwDataVersion As Integer '（バージョン８以降）

        Public strMemo As String '（メモ長が０の場合空）
        Public ZumenSize As Integer '(A0=0,A1=1,A2=2,A3=3,A4=4)
        Public WriteGLay As Integer '図面保存時のレイヤグループ （現在編集領域）

        ''' <summary>
        ''' One status per layer group, index 0 to 15, filled by ClearLayer with the LAYER_STATUS
        ''' values and copied by CopyLayer.
        ''' </summary>
        Public Glay() As Integer
        Public WriteLay() As Integer '保存図面でのレイヤグループにおける書き込みレイヤ
        Public Scale() As Double '（尺度判定はJWW_LAYER_IS_SCALE for ０−１５）
        Public GlayProtect() As Integer
        ''' <summary>
        ''' Indexed (group, layer), both 0 to 15; ClearLayer fills it with the same status codes as
        ''' Glay, and CopyLayer copies all 256 entries.
        ''' </summary>
        Public Lay(,) As Integer '（0 以外で表示、非表示属性あり）
        Public LayProtect(,) As Integer '（0 以外でプロテクト属性あり）
        Public Sunpou1 As Integer '寸法関連設定−−−−−−−−−−
        Public Sunpou2 As Integer
        Public Sunpou3 As Integer
        Public Sunpou4 As Integer
        Public Sunpou5 As Integer
        Public MaxDrawWid As Integer '（Jw_cadでは未使用）円弧始点と終点が同じと判断する長さ
        '' <summary>印刷原点のX座標。印刷原点とは、用紙の左下を(0,0)とするコーナーからの距離。単位ミリメートル。通常、初期化状態（0,0）</summary>
        Public PrtGentenX As Double
        '' <summary>印刷原点のY座標</summary>
        Public PrtGentenY As Double
        Public PrtBairitsu As Double '印刷時の倍率
        Public PrtSet As Integer '使用する用紙のサイズを１に設定する。
        Public MemoriMode As Integer '単位表示をどうするのか（現在のところ無関係）

        '本来はdoubleだが演算に使われていないので、すべてintだった
        Public MemoriHyoujiMin As Double
        '寸法幅設定　用紙上のサイズ
        Public MemoriX As Double '寸法幅設定　用紙上のサイズ
        Public MemoriY As Double '寸法高さ設定　用紙上のサイズ
        Public MemoriKijunTenX As Double '（共通長さ）
        Public MemoriKijunTenY As Double '（共通長さ）
        '１３パラメータ・−−−−−−−−−−
        Public StrLayName(,) As String
        Public StrGLayName() As String

        '天空の図面を作る時のパラメータ
        Public KageLevel As Double
        '天空の図面を作る時のパラメータ
        Public KageSdo As Double
        Public Kage9_15JiFlg As Integer '9-15時縮小モード
        Public KabeKageLevel As Double '壁面の影１
        Public TenkuuZuLeve As Double '壁面の影１ 1.5版追加
        Public TenkuuZuEnkoR As Double '円柱形展開図半径 1.5版追加
        Public MMTani3D As Integer

        '天空の図面を作る時のパラメータ
        Public Bairitsu As Double
        '天空の図面を作る時のパラメータ
        Public DPGentenX As Double
        '天空の図面を作る時のパラメータ
        Public DPGentenY As Double

        '天空の図面を作る時のパラメータ
        Public HanniBairitsu As Double
        '天空の図面を作る時のパラメータ
        Public DPHanniGentenX As Double
        '天空の図面を作る時のパラメータ
        Public DPHanniGentenY As Double

        ''' <summary>
        ''' ClearHeader fills indexes 1 to 8 of these four arrays; slot 0 is allocated but keeps its
        ''' default of 0.
        ''' </summary>
        Public ZoomJumpBairitsu() As Double 'バージョン１，４用追加 RVer1.51
        Public DPZoomJumpGentenX() As Double 'バージョン１，４用追加
        Public DPZoomJumpGentenY() As Double 'バージョン１，４用追加
        Public ZoomJumpGLay() As Integer '登録レイヤグループ バージョン１，４用追加

        Public MojiBGDbl As Double
        Public MojiBGInt As Integer 'MojiBG,MojiBGKara可影文字（0無し１あり）

        'unsigned char Fukusen[10]; 使用バージョン不明（使われていない）
        Public FukusenSuuchi() As Double
        '複線設定複線数値(ver3.51対応でFuksenが倍精度実数になる）
        Public RyoygawaFukusenTomeDe As Double  '両側複線フラグ(ver3.51対応で追加 )取り敢えずdouble型　変わっているかも

        ''' <summary>
        ''' The pen tables here and below are sized 0 to 356. ClearHeader fills 0 to 9 and 100 to
        ''' 356 and leaves 10 to 99 at 0. GetStandardPenColor indexes PenColor directly with a pen
        ''' number.
        ''' </summary>
        Public PenColor() As Integer '（ペン色の設定）
        Public PenWidth() As Integer '（福線幅の設定）（単位１／１００ｍｍ）
        Public UDColorName() As String
        Public PrtPenColor() As Integer '印刷時のペン色等の設定（+FDｵﾌｾｯﾄ）（バージョン２以降）
        Public PrtPenWidth() As Integer '印刷時のペン幅（単位１／１００ｍｍ）（バージョン２以降）
        Public PrtTenHankei() As Double '（単位ｍｍ）（バージョン２以降）
        ''' <summary>
        ''' These four arrays share the 0 to 62 index. ClearHeader sets LType at 2 to 9, 11 to 19
        ''' and 30 to 62, leaving 0, 1, 10 and 20 to 29 at 0; TokushuSenUintDot is additionally left
        ''' 0 at 11 to 15.
        ''' </summary>
        Public LType() As Integer '（線の種別の判定 LType[i]）
        Public TokushuSenUintDot() As Integer '（0-32）
        Public TokushuSenPich() As Integer ' {  Min 1:Max 180 }
        Public PrtTokushuSenPich() As Integer ' 印刷時の線種ピッチ Min 0:Max 64000 単位0.1mm単位 バージョン3.0から有効
        Public RandSenWide() As Integer ' 2011/3/5 データ構造変更 バージョン1.76から有効
        Public PrtRandSenWide() As Integer ' 印刷時の縁線の幅Min 0:Max 64000 単位0.1mm単位 バージョン3.0から有効
        Public UDLTypeName() As String ' ユーザー定義実線名称 バージョン3.42から有効
        Public UDLTypeSegment() As Integer ' ユーザー定義実線分割数 バージョン3.42から有効
        ''' <summary>
        ''' Indexed (type, segment). ClearHeader writes only columns 1 to 10, so column 0 of every
        ''' row stays at its default.
        ''' </summary>
        Public UDLTypePitch(,) As Double '[2] ユーザー定義実線ピッチ バージョン3.42から有効

        'enum DP_TENBUN,DP_KUKAN,DP_HOKAN (1,0,2)
        Public DrawGamenTen As Integer '画面作図時の点描画の際に面積分のA間隔複製にするか否かのフラグ ver3.75から有効 2011/4/14
        Public DrawPrtTen As Integer '画面印刷時の点描画の際に面積分のA間隔複製にするか否かのフラグ ver3.75から有効 2011/4/14
        Public BitMapFirstDraw As Integer 'ビットマップ画像を再描画時に最初に描画するか否かのフラグ ver3.75から有効 2011/5/12
        Public GyakuDraw As Integer 'ver2より追加
        Public GyakuSearch As Integer 'ver2より追加
        Public ColorPrint As Integer '1.51版追加 BOOL
        Public LayJunPrint As Integer '1.51版追加 BOOL
        Public ColJunPrint As Integer '1.51版追加 BOOL
        Public PrtRenzoku As Integer
        Public PrtKyoutuuGray As Integer
        Public PrtDispOnlyNonDraw As Integer '非表示設定の図形を印刷するか否かのフラグ バージョン3.75から
        Public DrawTime As Integer
        Public EyeInit As Integer
        Public Eye_H_Ichi_1 As Integer
        Public Eye_H_Ichi_2 As Integer
        Public Eye_H_Ichi_3 As Integer
        Public Eye_Z_Ichi_1 As Double
        Public Eye_Y_Ichi_1 As Double
        Public Eye_Z_Ichi_2 As Double
        Public Eye_Y_Ichi_2 As Double
        Public Eye_V_Ichi_3 As Double

        Public SenNagasaSnpou As Double  '寸法長さ単位表示（倍率表示）寸法長さ　MemoriHyoujiMin[0]が未使用なため、バージョン2の時までMinMM0 0,
        Public BoxSunpouX As Double '文字枠X寸法（バージョン２以降追加） バージョン2の時までMemoriHyoujiMin1 0,
        Public BoxSunpouY As Double '文字枠Y寸法（バージョン２以降追加） バージョン2の時までMemoriHyoujiMin2 0,
        Public EnHankeiSunpou As Double 'Jw_cadでは円柱形展開図半径（バージョン２以降追加）バージョン2の時までMemoriHyoujiMin3 0.0,

        Public SolidNinniColor As Integer 'バージョン2.00からバージョン3.43まではソリッドの任意色、バージョン3.44からは背景色を設定
        Public SolidColor As Integer 'ソリッドの色（0のとき白黒）
        'effライブラリー内数字無関連 '文字高関連バージョン2.00から有効
        Public MojiX() As Double 'ver2
        Public MojiY() As Double 'ver2
        Public MojiD() As Double 'ver2 bakuatu
        Public MojiCol() As Integer 'ver2

        Public MojiSizeX As Double
        Public MojiSizeY As Double
        Public MojiKankaku As Double
        Public MojiColor As Integer
        Public MojiShu As Integer
        Public MojiSeiriGyouKan As Double '８５パラメ−タ−から文字列高さ設定画面にて追加 行間
        Public MojiSeiriSuu As Double '整理行数
        Public MojiKijunZureOn As Integer '8５パラメ−タ−から追加 0 = Off ,1 = On
        Public MojiKijunZureX() As Double '８５パラメ−タ−から追加
        Public MojiKijunZureY() As Double '８５パラメ−タ−から追加 " "+"

        Public DummyInt() As Integer
        Public DummyDbl() As Double

        ''' <summary>
        ''' Allocates every array with ReDim, whose bound is inclusive (ReDim Glay(15) gives 16
        ''' entries, 0 to 15), then fills defaults. The order matters: ClearHeader and ClearLayer
        ''' index these arrays and would throw on Nothing if run first. Calling Initialize again
        ''' discards all previous contents because ReDim is used without Preserve.
        ''' </summary>
        Public Sub Initialize()
            ReDim Glay(15)
            ReDim WriteLay(15)
            ReDim Scale(15)
            ReDim GlayProtect(15)
            ReDim Lay(15, 15)
            ReDim LayProtect(15, 15)
            ReDim StrLayName(15, 15)
            ReDim StrGLayName(15)
            ReDim ZoomJumpBairitsu(8)
            ReDim DPZoomJumpGentenX(8)
            ReDim DPZoomJumpGentenY(8)
            ReDim ZoomJumpGLay(8)
            ReDim FukusenSuuchi(9)
            ReDim PenColor(356)
            ReDim PenWidth(356)
            ReDim UDColorName(256)
            ReDim PrtPenColor(356)
            ReDim PrtPenWidth(356)
            ReDim PrtTenHankei(356)
            ReDim LType(62)
            ReDim TokushuSenUintDot(62)
            ReDim TokushuSenPich(62)
            ReDim PrtTokushuSenPich(62)
            ReDim RandSenWide(19)
            ReDim PrtRandSenWide(19)
            ReDim UDLTypeName(32)
            ReDim UDLTypeSegment(32)
            ReDim UDLTypePitch(32, 10)
            ReDim MojiX(10)
            ReDim MojiY(10)
            ReDim MojiD(10)
            ReDim MojiCol(10)
            ReDim MojiKijunZureX(2)
            ReDim MojiKijunZureY(2)
            ReDim DummyInt(15)
            ReDim DummyDbl(4)
            ClearHeader()
            ClearLayer()
        End Sub


        ''' <summary>
        ''' Resets every non-layer setting to fixed defaults. It writes indexes up to 356, so it
        ''' needs the arrays sized by Initialize. Entries it never names keep whatever they held,
        ''' which right after Initialize is 0.
        ''' </summary>
        Public Sub ClearHeader()
            JwwFile = "JwwData."
            JwDataVersion = 600
            strMemo = ""
            ZumenSize = 1
            Sunpou1 = 2002111
            Sunpou2 = 5
            Sunpou3 = 50150030
            Sunpou4 = 11000000
            Sunpou5 = 4100
            MaxDrawWid = 100
            PrtGentenX = 0
            PrtGentenY = 0
            PrtBairitsu = 1
            PrtSet = 0
            MemoriMode = 0
            MemoriHyoujiMin = 15
            MemoriX = 5
            MemoriY = 5
            MemoriKijunTenX = 0
            MemoriKijunTenY = 0
            KageLevel = 1.5
            KageSdo = 36.0
            Kage9_15JiFlg = 0
            KabeKageLevel = 0
            TenkuuZuLeve = 0
            TenkuuZuEnkoR = 50
            MMTani3D = 0
            Bairitsu = 1.0
            DPGentenX = 1.0
            DPGentenY = 0
            HanniBairitsu = 1.0
            DPHanniGentenX = 0
            DPHanniGentenY = 0
            ' Starts at 1, so slot 0 of the four zoom jump arrays stays 0, and ZoomJumpGLay(0) is
            ' 0 rather than -1.
            For i As Integer = 1 To 8
                ZoomJumpBairitsu(i) = 1.0
                DPZoomJumpGentenX(i) = 0
                DPZoomJumpGentenY(i) = 0
                ZoomJumpGLay(i) = -1
            Next
            MojiBGDbl = 1.0
            MojiBGInt = 1
            FukusenSuuchi(0) = 100
            FukusenSuuchi(1) = 200
            FukusenSuuchi(2) = 300
            FukusenSuuchi(3) = 400
            FukusenSuuchi(4) = 500
            FukusenSuuchi(5) = 1000
            FukusenSuuchi(6) = 2000
            FukusenSuuchi(7) = 3000
            FukusenSuuchi(8) = 4000
            FukusenSuuchi(9) = 5000
            RyoygawaFukusenTomeDe = 0
            ' Only pens 0 to 9 get width 1 here; 10 to 99 stay 0, and 100 to 356 are set by the
            ' loop further down.
            For i As Integer = 0 To 9
                PenWidth(i) = 1
            Next i
            PenColor(0) = &HFFFFFF
            PenColor(1) = 12632064
            PenColor(2) = 0
            PenColor(3) = 49512
            PenColor(4) = 49344
            PenColor(5) = 12583104
            PenColor(6) = 16711680
            PenColor(7) = 8421376
            PenColor(8) = 8388863
            PenColor(9) = 12632256

            ' 14 + 4 evaluates to 18, so every pen from 100 to 356 gets width 18; PrtPenWidth gets
            ' the same value for the same range below.
            For i As Integer = 100 To 356
                PenWidth(i) = 14 + 4
            Next i
            PenColor(100) = 0
            PenColor(101) = 0
            PenColor(102) = 255
            PenColor(103) = 65280
            PenColor(104) = 16711680
            PenColor(105) = 65535
            PenColor(106) = 16711935
            PenColor(107) = 16776960
            PenColor(108) = 16777215
            PenColor(109) = &H8000C0
            PenColor(110) = &H4080C0
            PenColor(111) = &H80FF
            PenColor(112) = &H80C080
            PenColor(113) = &HFF8000
            PenColor(114) = &HFF4080
            PenColor(115) = 12632256
            PenColor(116) = &H808080
            PenColor(117) = 12632256
            PenColor(118) = 12632256
            PenColor(119) = 12632256
            PenColor(120) = 12632256
            PenColor(121) = 12632256
            PenColor(122) = 12632256
            PenColor(123) = 12632256
            PenColor(124) = 12632256
            PenColor(125) = 12632256
            PenColor(126) = 12632256
            PenColor(127) = 12632256
            PenColor(128) = 12632256
            PenColor(129) = 12632256
            PenColor(130) = 12632256
            PenColor(131) = 12632256
            PenColor(132) = 12632256
            ' Every pen from 133 to 356 ends with color 0 after the individual assignments above.
            For i As Integer = 133 To 356
                PenColor(i) = 0
            Next i

            ' Print pens 0 to 9 get a color, a width and a point radius each; 10 to 99 stay 0 in
            ' all three print arrays.
            PrtPenColor(0) = &HFFFFFF
            PrtPenWidth(0) = 1
            PrtTenHankei(0) = 1.0
            PrtPenColor(1) = 16776960
            PrtPenWidth(1) = 1
            PrtTenHankei(1) = 0.2
            PrtPenColor(2) = 0
            PrtPenWidth(2) = 2
            PrtTenHankei(2) = 0.3
            PrtPenColor(3) = 65280
            PrtPenWidth(3) = 3
            PrtTenHankei(3) = 0.4
            PrtPenColor(4) = 65535
            PrtPenWidth(4) = 4
            PrtTenHankei(4) = 0.5
            PrtPenColor(5) = 16711935
            PrtPenWidth(5) = 5
            PrtTenHankei(5) = 0.5
            PrtPenColor(6) = 16711680
            PrtPenWidth(6) = 6
            PrtTenHankei(6) = 0.5
            PrtPenColor(7) = 8421376
            PrtPenWidth(7) = 7
            PrtTenHankei(7) = 0.5
            PrtPenColor(8) = 255
            PrtPenWidth(8) = 8
            PrtTenHankei(8) = 0.5
            PrtPenColor(9) = 12632256
            PrtPenWidth(9) = 1
            PrtTenHankei(9) = 1.0

            ' Names cover slots 1 to 16; slot 0 and slots 17 to 256 are empty strings, not
            ' Nothing, so string calls on them do not throw.
            UDColorName(0) = ""
            UDColorName(1) = "black"
            UDColorName(2) = "red"
            UDColorName(3) = "green"
            UDColorName(4) = "blue"
            UDColorName(5) = "yellow"
            UDColorName(6) = "magenta"
            UDColorName(7) = "cyan"
            UDColorName(8) = "white"
            UDColorName(9) = "deeppink"
            UDColorName(10) = "brown"
            UDColorName(11) = "orange"
            UDColorName(12) = "lightgreen"
            UDColorName(13) = "lightblue"
            UDColorName(14) = "lavender"
            UDColorName(15) = "lightgray"
            UDColorName(16) = "darkgray"
            For i As Integer = 17 To 256
                UDColorName(i) = ""
            Next i

            ' Width and point radius for print pens 100 to 356 are set before the individual
            ' colors that follow.
            For i As Integer = 100 To 356
                PrtPenWidth(i) = 14 + 4
                PrtTenHankei(i) = 0.18
            Next i

            PrtPenColor(100) = 0
            PrtPenColor(101) = 0
            PrtPenColor(102) = 255
            PrtPenColor(103) = 65280
            PrtPenColor(104) = 16711680
            PrtPenColor(105) = 65535
            PrtPenColor(106) = 16711935
            PrtPenColor(107) = 16776960
            PrtPenColor(108) = 16777215
            PrtPenColor(109) = &H8000C0
            PrtPenColor(110) = &H4080C0
            PrtPenColor(111) = &H80FF
            PrtPenColor(112) = &H80C080
            PrtPenColor(113) = &HFF8000
            PrtPenColor(114) = &HFF4080
            PrtPenColor(115) = 12632256
            PrtPenColor(116) = &H808080
            For i As Integer = 117 To 132
                PrtPenColor(i) = 12632256
            Next i
            For i As Integer = 133 To 356
                PrtPenColor(i) = 0
            Next i

            ' Line type bit values are stored as Integer. A &H literal above &H7FFFFFFF is typed
            ' Integer in Visual Basic and lands as a negative number, so decimal negatives and hex
            ' literals here hold the same kind of value.
            LType(2) = -1717986919
            TokushuSenUintDot(2) = 4
            TokushuSenPich(2) = 1
            PrtTokushuSenPich(2) = 10
            LType(3) = &HC3C3C3C3
            TokushuSenUintDot(3) = 8
            TokushuSenPich(3) = 1
            PrtTokushuSenPich(3) = 10
            LType(4) = &HE7E7E7E7
            TokushuSenUintDot(4) = 8
            TokushuSenPich(4) = 1
            PrtTokushuSenPich(4) = 10
            LType(5) = &HF99FF99F
            TokushuSenUintDot(5) = 16
            TokushuSenPich(5) = 1
            PrtTokushuSenPich(5) = 10
            LType(6) = -417793
            TokushuSenUintDot(6) = 32
            TokushuSenPich(6) = 1
            PrtTokushuSenPich(6) = 10
            LType(7) = &HF24FF24F
            TokushuSenUintDot(7) = 16
            TokushuSenPich(7) = 1
            PrtTokushuSenPich(7) = 10
            LType(8) = -897025
            TokushuSenUintDot(8) = 32
            TokushuSenPich(8) = 1
            PrtTokushuSenPich(8) = 10
            LType(9) = &H22222222
            TokushuSenUintDot(9) = 4
            TokushuSenPich(9) = 1
            PrtTokushuSenPich(9) = 10
            ' Entries 11 to 15 share one LType value and differ only in RandSenWide and the two
            ' pitch settings; their TokushuSenUintDot stays 0.
            LType(11) = &HCCB2B32A
            RandSenWide(11) = 1
            TokushuSenPich(11) = 3
            PrtRandSenWide(11) = 1
            PrtTokushuSenPich(11) = 5
            LType(12) = &HCCB2B32A
            RandSenWide(12) = 1
            TokushuSenPich(12) = 4
            PrtRandSenWide(12) = 1
            PrtTokushuSenPich(12) = 10
            LType(13) = &HCCB2B32A
            RandSenWide(13) = 2
            TokushuSenPich(13) = 5
            PrtRandSenWide(13) = 2
            PrtTokushuSenPich(13) = 15
            LType(14) = &HCCB2B32A
            RandSenWide(14) = 2
            TokushuSenPich(14) = 6
            PrtRandSenWide(14) = 2
            PrtTokushuSenPich(14) = 20
            LType(15) = &HCCB2B32A
            RandSenWide(15) = 2
            TokushuSenPich(15) = 7
            PrtRandSenWide(15) = 2
            PrtTokushuSenPich(15) = 25
            LType(16) = -417793
            TokushuSenUintDot(16) = 32
            TokushuSenPich(16) = 2
            PrtTokushuSenPich(16) = 20
            LType(17) = -897025
            TokushuSenUintDot(17) = 32
            TokushuSenPich(17) = 2
            PrtTokushuSenPich(17) = 20
            LType(18) = -98305
            TokushuSenUintDot(18) = 32
            TokushuSenPich(18) = 2
            PrtTokushuSenPich(18) = 20
            LType(19) = -98305
            TokushuSenUintDot(19) = 32
            TokushuSenPich(19) = 4
            PrtTokushuSenPich(19) = 40
            ' Writes defaults for 30 to 62 first, so the individual assignments after it override
            ' single entries; swapping the order would overwrite them with these defaults.
            For i As Integer = 30 To 62
                LType(i) = 0
                TokushuSenUintDot(i) = 32
                TokushuSenPich(i) = 1
                PrtTokushuSenPich(i) = 10
            Next

            LType(31) = -1
            LType(32) = -29360577
            LType(33) = -267390961
            LType(34) = -278529
            LType(35) = &HFFEEEFFF
            LType(36) = -4473857
            LType(37) = 269488144
            LType(38) = &HFFFDBFFF
            LType(39) = &HFFF6DFFF
            LType(40) = -2063361
            LType(41) = -58724065
            LType(42) = -8117761
            LType(43) = -117471089
            LType(44) = -32472001
            LType(45) = -100719457
            LType(46) = -1

            ' Overrides the 32 written by the loop; index 30 ends with dot count 0 and, two lines
            ' further down, both of its pitches at 0.
            TokushuSenUintDot(30) = 0
            TokushuSenUintDot(32) = 16
            TokushuSenUintDot(33) = 16
            TokushuSenUintDot(37) = 8
            TokushuSenUintDot(48) = 16
            TokushuSenUintDot(49) = 16
            TokushuSenUintDot(53) = 8


            TokushuSenPich(30) = 0
            PrtTokushuSenPich(30) = 0
            PrtTokushuSenPich(32) = 15
            PrtTokushuSenPich(33) = 24
            PrtTokushuSenPich(34) = 15
            PrtTokushuSenPich(35) = 17
            PrtTokushuSenPich(36) = 19
            PrtTokushuSenPich(37) = 7
            PrtTokushuSenPich(38) = 19
            PrtTokushuSenPich(39) = 24
            PrtTokushuSenPich(40) = 9
            PrtTokushuSenPich(41) = 17
            PrtTokushuSenPich(42) = 11
            PrtTokushuSenPich(43) = 19
            PrtTokushuSenPich(44) = 13
            PrtTokushuSenPich(45) = 20

            ' Blanks all 33 names and counts before the presets are written. The inner loop starts
            ' at 1, so column 0 of UDLTypePitch is never touched.
            For i As Integer = 0 To 32
                UDLTypeName(i) = ""
                UDLTypeSegment(i) = 0
                For j As Integer = 1 To 10
                    UDLTypePitch(i, j) = 0
                Next
            Next

            UDLTypeName(1) = "continuous"
            UDLTypeName(2) = "dashed"
            UDLTypeName(3) = "dashed spaced"
            UDLTypeName(4) = "long dashed dotted"
            UDLTypeName(5) = "long dashed double-dotted"
            UDLTypeName(6) = "long dashed triplicate-dotted"
            UDLTypeName(7) = "dotted"
            UDLTypeName(8) = "chain"
            UDLTypeName(9) = "chain double dash"
            UDLTypeName(10) = "dashed dotted"
            UDLTypeName(11) = "double-dashed dotted"
            UDLTypeName(12) = "dashed double-dotted"
            UDLTypeName(13) = "double-dashed double-dotted"
            UDLTypeName(14) = "dashed triplicate-dotted"
            UDLTypeName(15) = "double-dashed triplicate-dotted"
            UDLTypeName(16) = "undefined"

            ' Segment counts are set for types 2 to 15; types 0, 1, 16 and 17 to 32 keep the 0
            ' written by the loop above.
            UDLTypeSegment(2) = 2   ' types
            UDLTypeSegment(3) = 2
            UDLTypeSegment(4) = 4
            UDLTypeSegment(5) = 6
            UDLTypeSegment(6) = 8
            UDLTypeSegment(7) = 2
            UDLTypeSegment(8) = 4
            UDLTypeSegment(9) = 6
            UDLTypeSegment(10) = 4
            UDLTypeSegment(11) = 6
            UDLTypeSegment(12) = 6
            UDLTypeSegment(13) = 8
            UDLTypeSegment(14) = 8
            UDLTypeSegment(15) = 10

            ' Only the listed (type, segment) cells get pitches; rows 0 to 2 and 17 to 32, and any
            ' cell not named, keep the 0 from the reset loop.
            UDLTypePitch(3, 1) = 6
            UDLTypePitch(3, 2) = 1.5
            UDLTypePitch(4, 1) = 6
            UDLTypePitch(4, 2) = 6
            UDLTypePitch(5, 1) = 12
            UDLTypePitch(5, 2) = 1.5
            UDLTypePitch(5, 3) = 0.25
            UDLTypePitch(5, 4) = 1.5
            UDLTypePitch(6, 1) = 12
            UDLTypePitch(6, 2) = 1.5
            UDLTypePitch(6, 3) = 0.25
            UDLTypePitch(6, 4) = 1.5
            UDLTypePitch(6, 5) = 0.25
            UDLTypePitch(6, 6) = 1.5
            UDLTypePitch(7, 1) = 12
            UDLTypePitch(7, 2) = 1.5
            UDLTypePitch(7, 3) = 0.25
            UDLTypePitch(7, 4) = 1.5
            UDLTypePitch(7, 5) = 0.25
            UDLTypePitch(7, 6) = 1.5
            UDLTypePitch(7, 7) = 0.25
            UDLTypePitch(7, 8) = 1.5
            UDLTypePitch(8, 1) = 0.25
            UDLTypePitch(8, 2) = 1.5

            UDLTypePitch(9, 1) = 12
            UDLTypePitch(9, 2) = 1.5
            UDLTypePitch(9, 3) = 3.5
            UDLTypePitch(9, 4) = 1.5

            UDLTypePitch(10, 1) = 12
            UDLTypePitch(10, 2) = 1.5
            UDLTypePitch(10, 3) = 3.5
            UDLTypePitch(10, 4) = 1.5
            UDLTypePitch(10, 5) = 3.5
            UDLTypePitch(10, 6) = 1.5

            UDLTypePitch(11, 1) = 6
            UDLTypePitch(11, 2) = 1.5
            UDLTypePitch(11, 3) = 0.25
            UDLTypePitch(11, 4) = 1.5

            UDLTypePitch(12, 1) = 6
            UDLTypePitch(12, 2) = 1.5
            UDLTypePitch(12, 3) = 6
            UDLTypePitch(12, 4) = 1.5
            UDLTypePitch(12, 5) = 0.25
            UDLTypePitch(12, 6) = 1.5

            UDLTypePitch(13, 1) = 6
            UDLTypePitch(13, 2) = 1.5
            UDLTypePitch(13, 3) = 0.25
            UDLTypePitch(13, 4) = 1.5
            UDLTypePitch(13, 5) = 0.25
            UDLTypePitch(13, 6) = 1.5

            UDLTypePitch(14, 1) = 6
            UDLTypePitch(14, 2) = 1.5
            UDLTypePitch(14, 3) = 6
            UDLTypePitch(14, 4) = 1.5
            UDLTypePitch(14, 5) = 0.25
            UDLTypePitch(14, 6) = 1.5
            UDLTypePitch(14, 7) = 0.25
            UDLTypePitch(14, 8) = 1.5

            UDLTypePitch(15, 1) = 6
            UDLTypePitch(15, 2) = 1.5
            UDLTypePitch(15, 3) = 0.25
            UDLTypePitch(15, 4) = 1.5
            UDLTypePitch(15, 5) = 0.25
            UDLTypePitch(15, 6) = 1.5
            UDLTypePitch(15, 7) = 0.25
            UDLTypePitch(15, 8) = 1.5

            UDLTypePitch(16, 1) = 6
            UDLTypePitch(16, 2) = 1.5
            UDLTypePitch(16, 3) = 6
            UDLTypePitch(16, 4) = 1.5
            UDLTypePitch(16, 5) = 0.25
            UDLTypePitch(16, 6) = 1.5
            UDLTypePitch(16, 7) = 0.25
            UDLTypePitch(16, 8) = 1.5
            UDLTypePitch(16, 9) = 0.25
            UDLTypePitch(16, 10) = 1.5

            DrawGamenTen = 0
            DrawPrtTen = 0
            BitMapFirstDraw = 0
            GyakuDraw = 0
            GyakuSearch = 0
            ColorPrint = 0
            LayJunPrint = 0
            ColJunPrint = 0
            PrtRenzoku = 0
            PrtKyoutuuGray = 0
            PrtDispOnlyNonDraw = 0
            DrawTime = 0
            EyeInit = 0
            Eye_H_Ichi_1 = -4500
            Eye_H_Ichi_2 = -4500
            Eye_H_Ichi_3 = -4500
            Eye_Z_Ichi_1 = 2000
            Eye_Y_Ichi_1 = 1000000
            Eye_Z_Ichi_2 = 1000000
            Eye_Y_Ichi_2 = 1000000
            Eye_V_Ichi_3 = 35.2643896827547

            SenNagasaSnpou = 0
            BoxSunpouX = 0
            BoxSunpouY = 0
            EnHankeiSunpou = 0


            SolidNinniColor = 0
            SolidColor = &H808080

            ' Presets 1 to 10 pair a size, a spacing and a color number; MojiCol values here run
            ' from 1 to 5.
            MojiX(1) = 2
            MojiY(1) = 2
            MojiD(1) = 0
            MojiCol(1) = 1
            MojiX(2) = 2.5
            MojiY(2) = 2.5
            MojiD(2) = 0
            MojiCol(2) = 1
            MojiX(3) = 3
            MojiY(3) = 3
            MojiD(3) = 0.5
            MojiCol(3) = 2
            MojiX(4) = 4
            MojiY(4) = 4
            MojiD(4) = 0.5
            MojiCol(4) = 2
            MojiX(5) = 5
            MojiY(5) = 5
            MojiD(5) = 0.5
            MojiCol(5) = 3
            MojiX(6) = 6
            MojiY(6) = 6
            MojiD(6) = 0.5
            MojiCol(6) = 3
            MojiX(7) = 7
            MojiY(7) = 7
            MojiD(7) = 1
            MojiCol(7) = 4
            MojiX(8) = 8
            MojiY(8) = 8
            MojiD(8) = 1
            MojiCol(8) = 4
            MojiX(9) = 9
            MojiY(9) = 9
            MojiD(9) = 1
            MojiCol(9) = 5
            MojiX(10) = 10
            MojiY(10) = 10
            MojiD(10) = 1
            MojiCol(10) = 5

            MojiSizeX = 3
            MojiSizeY = 3
            MojiKankaku = 0.5
            MojiColor = 2
            MojiShu = 3

            MojiSeiriGyouKan = 0
            MojiSeiriSuu = 0
            MojiKijunZureOn = 0
            MojiKijunZureX(0) = -1
            MojiKijunZureX(1) = 0
            MojiKijunZureX(2) = 1
            MojiKijunZureY(0) = -1
            MojiKijunZureY(1) = 0
            MojiKijunZureY(2) = 1

            For i As Integer = 0 To 15
                DummyInt(i) = 0
            Next
            For i As Integer = 0 To 4
                DummyDbl(i) = 0
            Next
        End Sub


        ''' <summary>
        ''' Resets only layer state: write group 0, status 3 for group 0 and for layer 0 of every
        ''' group, 2 for the rest, blank names, scale 1 and no protection. It touches 16 by 16
        ''' entries, so the arrays must already be sized by Initialize.
        ''' </summary>
        Public Sub ClearLayer()
            WriteGLay = 0
            For i = 0 To 15
                StrGLayName(i) = ""
                If i = 0 Then Glay(i) = 3 Else Glay(i) = 2
                WriteLay(i) = 0
                Scale(i) = 1
                GlayProtect(i) = 0
                For j = 0 To 15
                    StrLayName(i, j) = ""
                    If j = 0 Then Lay(i, j) = 3 Else Lay(i, j) = 2
                    LayProtect(i, j) = 0
                Next j
            Next
        End Sub
    End Structure
    ''' <summary> Jwwの図面データクラス</summary>
    Public Structure DrawData
        ''' <summary>
        ''' DataSet holds the top-level elements, while each ListData entry carries its own nested
        ''' DataSet; ListIndex is only sized here.
        ''' </summary>
        Public DataSet As DataSet
        Public ListData() As ListData
        Public ListIndex() As Integer
        ''' <summary>
        ''' Leaves each array with one placeholder at index 0, the state every helper below expects:
        ''' real items start at 1, and loops over ListData also start at 1.
        ''' </summary>
        Public Sub Initialize()
            DataSet.Initialize(0)
            ReDim ListData(0)
            ReDim ListIndex(0)
        End Sub
    End Structure

    ''' <summary> 図面データ領域 </summary>
    Public Structure DataSet
        ''' <summary>
        ''' Per-type element arrays with a placeholder at 0; real items occupy 1 to UBound, so
        ''' UBound is the item count and an empty list has UBound 0.
        ''' </summary>
        Public LineData() As LineData '線データ
        Public CircleArcData() As CircleArcData '円やアークデータ
        Public PointData() As PointData '点データ
        Public TextData() As TextData '文字データ
        Public SunpouData() As SunpouData '寸法データ
        Public SolidData() As SolidData '白黒ソリッドデータ
        Public BlockData() As BlockData 'ブロックデータ
        ''' <summary> 描画順番データ </summary>
        Public DrawOrder() As DrawOrder

        ''' <summary>
        ''' The count getters return UBound, which equals the number of real items because of slot
        ''' 0. The setters resize with Preserve, so lowering a count drops items from the end. They
        ''' leave DrawOrder alone, so callers must adjust its entries themselves. Getters throw if
        ''' the array is still Nothing.
        ''' </summary>
        Public Property LineDataCount() As Integer
            Get
                Return UBound(LineData)
            End Get
            Set(ByVal Value As Integer)
                ReDim Preserve LineData(Value)
            End Set
        End Property
        Public Property CircleArcDataCount() As Integer
            Get
                Return UBound(CircleArcData)
            End Get
            Set(ByVal Value As Integer)
                ReDim Preserve CircleArcData(Value)
            End Set
        End Property
        Public Property PointDataCount() As Integer
            Get
                Return UBound(PointData)
            End Get
            Set(ByVal Value As Integer)
                ReDim Preserve PointData(Value)
            End Set
        End Property
        Public Property TextDataCount() As Integer
            Get
                Return UBound(TextData)
            End Get
            Set(ByVal Value As Integer)
                ReDim Preserve TextData(Value)
            End Set
        End Property
        Public Property SunpouDataCount() As Integer
            Get
                Return UBound(SunpouData)
            End Get
            Set(ByVal Value As Integer)
                ReDim Preserve SunpouData(Value)
            End Set
        End Property
        Public Property SolidDataCount() As Integer
            Get
                Return UBound(SolidData)
            End Get
            Set(ByVal Value As Integer)
                ReDim Preserve SolidData(Value)
            End Set
        End Property
        Public Property BlockDataCount() As Integer
            Get
                Return UBound(BlockData)
            End Get
            Set(ByVal Value As Integer)
                ReDim Preserve BlockData(Value)
            End Set
        End Property
        ''' <summary>
        ''' No setter; DrawOrder is resized by the add, clear, delete and combine routines of this
        ''' class.
        ''' </summary>
        Public ReadOnly Property DrawOrderCount() As Integer
            Get
                Return UBound(DrawOrder)
            End Get
        End Property
        ''' <summary>
        ''' Uses ReDim without Preserve, so existing items are discarded and each array, DrawOrder
        ''' included, gets Value + 1 zeroed slots; Value 0 gives the empty state.
        ''' </summary>
        Public Sub Initialize(ByVal Value As Integer)
            ReDim LineData(Value)
            ReDim CircleArcData(Value)
            ReDim PointData(Value)
            ReDim TextData(Value)
            ReDim SunpouData(Value)
            ReDim SolidData(Value)
            ReDim BlockData(Value)
            ReDim DrawOrder(Value)
        End Sub
        ''' <summary>
        ''' The seven counts sum to the total item count, so DrawOrder ends with one slot per item
        ''' plus slot 0. Preserve keeps existing entries, and any added ones start as type 0, index
        ''' 0.
        ''' </summary>
        Private Sub SetDrawOrderNumber()
            ReDim Preserve DrawOrder(LineDataCount + CircleArcDataCount + PointDataCount + TextDataCount + SunpouDataCount + SolidDataCount + BlockDataCount)
        End Sub
    End Structure

    ''' <summary> 線データ </summary>
    Public Structure LineData
        Public GroupNo As Integer '不使用
        Public PenStyle As Byte
        ''' <summary>
        ''' Every element structure opens with the same attribute fields. PenColor is a pen number
        ''' that GetStandardPenColor uses as an index into the header's PenColor table.
        ''' </summary>
        Public PenColor As Short
        Public PenWidth As Short
        Public Layer As Short
        Public GLayer As Short
        Public Flg As Short
        Public StartX As Double
        Public StartY As Double
        Public EndX As Double
        Public EndY As Double
    End Structure

    Public Structure CircleArcData
        Public GroupNo As Integer '不使用
        Public PenStyle As Byte
        Public PenColor As Short
        Public PenWidth As Short
        Public Layer As Short
        Public GLayer As Short
        Public Flg As Short
        Public StartX As Double
        Public StartY As Double
        Public Hankei As Double
        Public KaishiKaku As Double '(-PAI2<=x<=PAI2)
        Public EnkoKaku As Double '(-PAI2<=x<=PAI2)

        Public KatamukiKaku As Double '(0<=x<PAI2)
        Public Henpeiritsu As Double

        Public ZenEnFlg As Integer 'EnkoKaku==PAI2の時も全円フラグが0の場合があるのでフラグ作成(1:全円でなく0:全回)バージョン4.0から有効
    End Structure

    Public Structure PointData
        Public GroupNo As Integer '不使用
        Public PenStyle As Byte
        Public PenColor As Short
        Public PenWidth As Short
        Public Layer As Short
        Public GLayer As Short
        Public Flg As Short
        Public StartX As Double
        Public StartY As Double
        Public Kariten As Integer 'Always 1
        Public Code As Integer 'JWC_CHARACTER (＝2) or JWC_SYMBOL (＝1)
        Public KaitenKaku As Double
        Public Bairitsu As Double
    End Structure

    Public Structure TextData
        Public GroupNo As Integer '不使用
        Public PenStyle As Byte
        Public PenColor As Short
        Public PenWidth As Short
        Public Layer As Short
        Public GLayer As Short
        Public Flg As Short
        Public StartX As Double
        Public StartY As Double
        Public EndX As Double
        Public EndY As Double
        Public MojiShu As Integer
        Public SizeX As Double
        Public SizeY As Double
        Public Kankaku As Double
        Public Kakudo As Double
        Public FontName As String '6桁
        Public Text As String
    End Structure

    Public Structure SunpouData
        Public GroupNo As Integer '不使用
        Public PenStyle As Byte
        Public PenColor As Short
        Public PenWidth As Short
        Public Layer As Short
        Public GLayer As Short
        Public Flg As Short
        ''' <summary>
        ''' A SunpouData item bundles a line, a text and two extra lines and four points as nested
        ''' structures. Each nested part carries its own PenColor, which ChangeDataSetStandardColor
        ''' converts separately from the outer one.
        ''' </summary>
        Public LineMember As LineData
        Public TextMember As TextData
        Public SxfMode As Short

        Public SenHo1 As LineData
        Public SenHo2 As LineData
        Public Ten1 As PointData
        Public Ten2 As PointData
        Public TenHo1 As PointData
        Public TenHo2 As PointData
    End Structure

    Public Structure SolidData
        Public GroupNo As Integer '不使用
        Public PenStyle As Byte
        Public PenColor As Short
        Public PenWidth As Short
        Public Layer As Short
        Public GLayer As Short
        Public Flg As Short
        Public StartX As Double
        Public StartY As Double
        Public EndX As Double
        Public EndY As Double
        Public X2 As Double
        Public Y2 As Double
        Public X3 As Double
        Public Y3 As Double
        Public PaintColor As Integer
    End Structure

    Public Structure BlockData
        Public GroupNo As Integer '不使用
        Public PenStyle As Byte
        Public PenColor As Short
        Public PenWidth As Short
        Public Layer As Short
        Public GLayer As Short
        Public Flg As Short
        Public BaseX As Double
        Public BaseY As Double
        Public ScaleX As Double
        Public ScaleY As Double
        Public Rotation As Double '(0<=x<PAI2)
        Public DataListNumber As Integer
    End Structure
    Public Structure DrawOrder
        ''' <summary>
        ''' DataType is one of the DATA_ codes and DataTypeOrder is the 1-based index of the item in
        ''' that type's array. Together the entries list every item in the order it was added.
        ''' </summary>
        Public DataType As Integer
        Public DataTypeOrder As Long '（数値の定義用）
    End Structure

    Public Structure ListData
        ''' <summary>
        ''' A list entry has its own attributes plus a complete DataSet in DataSetList.
        ''' ChangeJwwDataStandardColor converts this entry's PenColor and every color inside that
        ''' nested set.
        ''' </summary>
        Public GroupNo As Integer '不使用
        Public PenStyle As Byte
        Public PenColor As Short
        Public PenWidth As Short
        Public Layer As Short
        Public GLayer As Short
        Public Flg As Short
        Public Number As Integer
        Public Reffered As Integer
        Public Time As Integer

        '21バイトデータ（ＪＷ＿ｃａｄと書かれたあと１Ｂｙｔｅ&H19)
        Public Name As String
        'ListData
        Public DataSetList As DataSet
    End Structure

    Public Structure JWWPoint
        Public X As Double
        Public Y As Double
        Public Infomation As Short
    End Structure

    ''' <summary>
    ''' Appends one line and its DrawOrder entry. AddDataOrder runs first and receives the current
    ''' Length, which is the index the new item will occupy once the array grows by one. Example:
    ''' with 2 lines (UBound 2, Length 3) the entry records index 3 and the line is stored at
    ''' LineData(3). These add routines are instance methods, and the ByRef dataSet lets the
    ''' caller's structure receive the new arrays.
    ''' </summary>
    Public Sub AddLineData(ByRef dataSet As DataSet, ByRef lineData As LineData)
        AddDataOrder(dataSet, DATA_LINE, dataSet.LineData.Length)
        ReDim Preserve dataSet.LineData(dataSet.LineData.Length)
        dataSet.LineData(UBound(dataSet.LineData)) = lineData
    End Sub

    ''' <summary>
    ''' Same append pattern as AddLineData, tagged DATA_ARC_CIRCLE.
    ''' </summary>
    Public Sub AddCircleData(ByRef dataSet As DataSet, ByRef circleArcData As CircleArcData)
        AddDataOrder(dataSet, DATA_ARC_CIRCLE, dataSet.CircleArcData.Length)
        ReDim Preserve dataSet.CircleArcData(dataSet.CircleArcData.Length)
        dataSet.CircleArcData(UBound(dataSet.CircleArcData)) = circleArcData
    End Sub

    Public Sub AddDotData(ByRef dataSet As DataSet, ByRef pointData As PointData)
        AddDataOrder(dataSet, DATA_POINT, dataSet.PointData.Length)
        ReDim Preserve dataSet.PointData(dataSet.PointData.Length)
        dataSet.PointData(UBound(dataSet.PointData)) = pointData
    End Sub

    Public Sub AddTextData(ByRef dataSet As DataSet, ByRef textData As TextData)
        AddDataOrder(dataSet, DATA_TEXT, dataSet.TextData.Length)
        ReDim Preserve dataSet.TextData(dataSet.TextData.Length)
        dataSet.TextData(UBound(dataSet.TextData)) = textData
    End Sub

    ''' <summary>
    ''' A whole SunpouData item, nested parts included, counts as one item with one DrawOrder entry.
    ''' </summary>
    Public Sub AddMeasureData(ByRef dataSet As DataSet, ByRef sunpouData As SunpouData)
        AddDataOrder(dataSet, DATA_SUNPOU, dataSet.SunpouData.Length)
        ReDim Preserve dataSet.SunpouData(dataSet.SunpouData.Length)
        dataSet.SunpouData(UBound(dataSet.SunpouData)) = sunpouData
    End Sub

    Public Sub AddSolidData(ByRef dataSet As DataSet, ByRef solidData As SolidData)
        AddDataOrder(dataSet, DATA_SOLID, dataSet.SolidData.Length)
        ReDim Preserve dataSet.SolidData(dataSet.SolidData.Length)
        dataSet.SolidData(UBound(dataSet.SolidData)) = solidData
    End Sub

    ''' <summary>
    ''' Blocks are appended like the other types; DeleteBlockData removes one and renumbers their
    ''' DrawOrder entries.
    ''' </summary>
    Public Sub AddBlockData(ByRef dataSet As DataSet, ByRef blockData As BlockData)
        AddDataOrder(dataSet, DATA_BLOCK, dataSet.BlockData.Length)
        ReDim Preserve dataSet.BlockData(dataSet.BlockData.Length)
        dataSet.BlockData(UBound(dataSet.BlockData)) = blockData
    End Sub

    ''' <summary>
    ''' Grows DrawOrder by one and fills the new last slot; because of the placeholder, the first
    ''' entry added to an empty set lands at index 1. DrawOrder must not be Nothing.
    ''' </summary>
    Public Sub AddDataOrder(ByRef dataSet As DataSet, ByRef dataType As Integer, ByRef dataOrder As Long)
        ReDim Preserve dataSet.DrawOrder(dataSet.DrawOrder.Length)
        dataSet.DrawOrder(UBound(dataSet.DrawOrder)).DataType = dataType
        dataSet.DrawOrder(UBound(dataSet.DrawOrder)).DataTypeOrder = dataOrder
    End Sub

    Public Shared Function CombineDataSet(ByRef dataSet1 As DataSet, ByRef dataSet2 As DataSet) As DataSet
        ' The structure copy shares dataSet1's arrays, but each ReDim Preserve below assigns a new
        ' array to resultDataSet before anything is written, so dataSet1's arrays are not changed.
        Dim resultDataSet As DataSet = dataSet1
        Dim head1LineData As Integer = UBound(dataSet1.LineData)
        Dim head1CircleArcData As Integer = UBound(dataSet1.CircleArcData)
        Dim head1PointData As Integer = UBound(dataSet1.PointData)
        Dim head1TextData As Integer = UBound(dataSet1.TextData)
        Dim head1SolidData As Integer = UBound(dataSet1.SolidData)
        Dim head1SunpouData As Integer = UBound(dataSet1.SunpouData)
        Dim head1BlockData As Integer = UBound(dataSet1.BlockData)
        ' Each head1 value is dataSet1's item count for that type and serves as the offset added
        ' to dataSet2's indexes.
        Dim head1DrawOrder As Integer = UBound(dataSet1.DrawOrder)

        ReDim Preserve resultDataSet.LineData(head1LineData + UBound(dataSet2.LineData))
        ReDim Preserve resultDataSet.CircleArcData(head1CircleArcData + UBound(dataSet2.CircleArcData))
        ReDim Preserve resultDataSet.PointData(head1PointData + UBound(dataSet2.PointData))
        ReDim Preserve resultDataSet.TextData(head1TextData + UBound(dataSet2.TextData))
        ReDim Preserve resultDataSet.SolidData(head1SolidData + UBound(dataSet2.SolidData))
        ReDim Preserve resultDataSet.SunpouData(head1SunpouData + UBound(dataSet2.SunpouData))
        ReDim Preserve resultDataSet.BlockData(head1BlockData + UBound(dataSet2.BlockData))
        ReDim Preserve resultDataSet.DrawOrder(head1DrawOrder + UBound(dataSet2.DrawOrder))

        ' Skips dataSet2's placeholder: the source index i - head1DrawOrder runs from 1 to
        ' dataSet2's last entry while i walks the new tail slots of the result.
        For i As Integer = head1DrawOrder + 1 To head1DrawOrder + UBound(dataSet2.DrawOrder)
            resultDataSet.DrawOrder(i) = dataSet2.DrawOrder(i - head1DrawOrder)
            Select Case dataSet2.DrawOrder(i - head1DrawOrder).DataType
                Case DATA_LINE
                    ' The index is shifted before the copy, so the item goes to the slot the new
                    ' entry names, while the source item is read through dataSet2's unshifted
                    ' entry.
                    resultDataSet.DrawOrder(i).DataTypeOrder += head1LineData
                    resultDataSet.LineData(resultDataSet.DrawOrder(i).DataTypeOrder) = dataSet2.LineData(dataSet2.DrawOrder(i - head1DrawOrder).DataTypeOrder)
                Case DATA_ARC_CIRCLE
                    resultDataSet.DrawOrder(i).DataTypeOrder += head1CircleArcData
                    resultDataSet.CircleArcData(resultDataSet.DrawOrder(i).DataTypeOrder) = dataSet2.CircleArcData(dataSet2.DrawOrder(i - head1DrawOrder).DataTypeOrder)
                Case DATA_POINT
                    resultDataSet.DrawOrder(i).DataTypeOrder += head1PointData
                    resultDataSet.PointData(resultDataSet.DrawOrder(i).DataTypeOrder) = dataSet2.PointData(dataSet2.DrawOrder(i - head1DrawOrder).DataTypeOrder)
                Case DATA_TEXT
                    resultDataSet.DrawOrder(i).DataTypeOrder += head1TextData
                    resultDataSet.TextData(resultDataSet.DrawOrder(i).DataTypeOrder) = dataSet2.TextData(dataSet2.DrawOrder(i - head1DrawOrder).DataTypeOrder)
                Case DATA_SUNPOU
                    resultDataSet.DrawOrder(i).DataTypeOrder += head1SunpouData
                    resultDataSet.SunpouData(resultDataSet.DrawOrder(i).DataTypeOrder) = dataSet2.SunpouData(dataSet2.DrawOrder(i - head1DrawOrder).DataTypeOrder)
                Case DATA_SOLID
                    resultDataSet.DrawOrder(i).DataTypeOrder += head1SolidData
                    resultDataSet.SolidData(resultDataSet.DrawOrder(i).DataTypeOrder) = dataSet2.SolidData(dataSet2.DrawOrder(i - head1DrawOrder).DataTypeOrder)
                Case DATA_BLOCK
                    resultDataSet.DrawOrder(i).DataTypeOrder += head1BlockData
                    resultDataSet.BlockData(resultDataSet.DrawOrder(i).DataTypeOrder) = dataSet2.BlockData(dataSet2.DrawOrder(i - head1DrawOrder).DataTypeOrder)
                ' An entry with an unknown type keeps its place and its original index, but no
                ' item is copied for it.
                Case Else
            End Select
        Next
        Return resultDataSet
    End Function


    ''' <summary>
    ''' Copies the structure, then gives each of the eight arrays a new allocation with the same
    ''' bounds. Changes to the result's arrays therefore do not reach the source's arrays. The
    ''' elements are structures, so CopyTo duplicates their fields. UBound and CopyTo fail if any
    ''' source array is Nothing.
    ''' </summary>
    Public Shared Function CopyToDataSet(ByRef dataSet As DataSet) As DataSet
        Dim result As DataSet = dataSet

        ReDim result.LineData(UBound(dataSet.LineData))
        ReDim result.CircleArcData(UBound(dataSet.CircleArcData))
        ReDim result.PointData(UBound(dataSet.PointData))
        ReDim result.TextData(UBound(dataSet.TextData))
        ReDim result.SunpouData(UBound(dataSet.SunpouData))
        ReDim result.SolidData(UBound(dataSet.SolidData))
        ReDim result.BlockData(UBound(dataSet.BlockData))
        ReDim result.DrawOrder(UBound(dataSet.DrawOrder))
        dataSet.LineData.CopyTo(result.LineData, 0)
        dataSet.CircleArcData.CopyTo(result.CircleArcData, 0)
        dataSet.PointData.CopyTo(result.PointData, 0)
        dataSet.TextData.CopyTo(result.TextData, 0)
        dataSet.SunpouData.CopyTo(result.SunpouData, 0)
        dataSet.SolidData.CopyTo(result.SolidData, 0)
        dataSet.BlockData.CopyTo(result.BlockData, 0)
        dataSet.DrawOrder.CopyTo(result.DrawOrder, 0)
        Return result
    End Function

    ''' <summary>　引数のConstantsモジュール内の定数値に指定データのデータ配列を初期化する。</summary>
    Public Shared Function ClearTypeData(ByRef dataSet As DataSet, ByRef dataType As Integer) As DataSet
        ' Works on a copy, so the caller's dataSet keeps its items. The chosen type's array is
        ' reset to its placeholder, and deleteDataCount records its old item count. A dataType
        ' outside the DATA_ codes resets nothing and leaves the count at 0.
        Dim result As DataSet = CopyToDataSet(dataSet)
        Dim deleteDataCount As Integer = 0
        Dim i As Integer
        Select Case dataType
            Case DATA_LINE
                deleteDataCount = UBound(result.LineData)
                ReDim result.LineData(0)
            Case DATA_ARC_CIRCLE
                deleteDataCount = UBound(result.CircleArcData)
                ReDim result.CircleArcData(0)
            Case DATA_POINT
                deleteDataCount = UBound(result.PointData)
                ReDim result.PointData(0)
            Case DATA_TEXT
                deleteDataCount = UBound(result.TextData)
                ReDim result.TextData(0)
            Case DATA_SOLID
                deleteDataCount = UBound(result.SolidData)
                ReDim result.SolidData(0)
            Case DATA_SUNPOU
                deleteDataCount = UBound(result.SunpouData)
                ReDim result.SunpouData(0)
            Case DATA_BLOCK
                deleteDataCount = UBound(result.BlockData)
                ReDim result.BlockData(0)
        End Select
        ' Compacts DrawOrder: entries of other types move forward from slot 1 in their original
        ' order, and the tail is then trimmed by the number of removed items. This assumes each
        ' removed item had exactly one entry. Example: line, arc, line, line, arc with DATA_LINE
        ' gives a count of 3, the two arcs move to slots 1 and 2, and the trim leaves UBound 5 - 3
        ' = 2.
        i = 1
        For j As Integer = 1 To UBound(dataSet.DrawOrder)
            If dataSet.DrawOrder(j).DataType <> dataType Then
                result.DrawOrder(i) = dataSet.DrawOrder(j)
                i += 1
            End If
        Next
        ReDim Preserve result.DrawOrder(UBound(dataSet.DrawOrder) - deleteDataCount)
        Return result
    End Function

    ''' <summary>　寸法データの時不使用</summary>
    Public Shared Function DeleteBlockData(ByRef dataSet As DataSet, ByRef dataNumber As Integer) As Object
        ' Returns True boxed in Object on success, or Nothing when dataNumber is 0 (the
        ' placeholder) or larger than the block count. Changes are made to the caller's dataSet
        ' through ByRef.
        Dim result As Object = True
        Dim blockDataCount As Integer = dataSet.BlockDataCount
        If dataNumber = 0 OrElse blockDataCount < dataNumber Then
            Return Nothing
        End If
        ' Shifts later blocks down one slot to close the gap, then drops the last slot. Example:
        ' with 4 blocks and dataNumber 2, blocks 3 and 4 move to slots 2 and 3 and the array ends
        ' at UBound 3.
        For j As Integer = dataNumber To blockDataCount - 1
            dataSet.BlockData(j) = dataSet.BlockData(j + 1)
        Next
        ReDim Preserve dataSet.BlockData(blockDataCount - 1)
        ' Removes the matching DrawOrder entry and renumbers later block entries so they still
        ' point at the shifted blocks; its Boolean result is not passed on.
        DeleteDrawOrder(dataSet, DATA_BLOCK, dataNumber)
        Return result
    End Function

    ''' <summary>
    ''' Finds the DrawOrder entry with this type and index, removes it, and lowers by one the index
    ''' of every later entry of the same type, matching an element array shifted down by one.
    ''' Returns False, with nothing changed, when no entry matches.
    ''' </summary>
    Public Shared Function DeleteDrawOrder(ByRef dataSet As DataSet, ByRef dataType As Integer, ByRef dataNumber As Integer) As Boolean
        Dim result As Boolean = True
        Dim i As Integer = 0
        ' The search starts at dataNumber. When entries were added through the add routines, the
        ' entry for item n of a type sits at slot n or later, because the n - 1 earlier items of
        ' that type each take an earlier slot. If no entry matches, the loop ends with i at UBound
        ' + 1, which the next check catches.
        For i = dataNumber To UBound(dataSet.DrawOrder)
            If dataNumber = dataSet.DrawOrder(i).DataTypeOrder AndAlso dataSet.DrawOrder(i).DataType = dataType Then
                Exit For
            End If
        Next
        If UBound(dataSet.DrawOrder) < i Then
            result = False
            Return result
        End If
        For j As Integer = i To UBound(dataSet.DrawOrder) - 1
            dataSet.DrawOrder(j) = dataSet.DrawOrder(j + 1)
            If dataSet.DrawOrder(j).DataType = dataType Then dataSet.DrawOrder(j).DataTypeOrder -= 1
        Next
        ReDim Preserve dataSet.DrawOrder(UBound(dataSet.DrawOrder) - 1)
        Return result
    End Function

#Region "DL変換データ"
    ''' <summary>データ読込用クラス</summary>
    Public Structure SerialValueData
        ''' <summary>
        ''' Counter pair: DataSht counts upward through negative Short values first, then stays at
        ''' 32767 while DataInt does the counting; CountSerialNumber applies the steps.
        ''' </summary>
        Public DataSht As Short
        Public DataInt As Integer

        ''' <summary>
        ''' Starting state: DataSht at the smallest Short value, so the first CountSerialNumber step
        ''' gives -32767, with DataInt at its fixed start value.
        ''' </summary>
        Public Sub Initialize()
            DataSht = -32768 'JWC_NEW_CLASS
            DataInt = -2147450882
        End Sub
    End Structure

    ''' <summary>DL用データセットデータ</summary>
    Public Structure SerialValueDataSet
        ''' <summary>
        ''' One independent counter per element type plus one for lists; Initialize resets all eight
        ''' to the same start state.
        ''' </summary>
        Public Line As SerialValueData
        Public CircleArc As SerialValueData
        Public Point As SerialValueData
        Public Text As SerialValueData
        Public Sunpou As SerialValueData
        Public Solid As SerialValueData
        Public Block As SerialValueData
        Public DataList As SerialValueData

        Public Sub Initialize()
            Line.Initialize()
            CircleArc.Initialize()
            Point.Initialize()
            Text.Initialize()
            Sunpou.Initialize()
            Solid.Initialize()
            Block.Initialize()
            DataList.Initialize()
        End Sub
    End Structure

    ''' <summary>
    ''' DL用通し番号を返す
    ''' </summary>
    ''' <param name="serialValueData"></param>
    ''' <returns></returns>
    Public Shared Function CountSerialNumber(ByVal serialValueData As SerialValueData) As SerialValueData
        ' Takes its input ByVal and returns a changed copy, so callers must store the result to
        ' advance the counter. From -32768 to -3 only DataSht rises by 1. At -2 the counter
        ' switches mode, setting DataSht to 32767 and raising DataInt, and at 32767 it keeps
        ' raising DataInt. Example: -3 becomes -2, and the next call gives 32767 with DataInt + 1.
        ' Any other DataSht (-1 or 0 to 32766) matches no case and comes back unchanged.
        Dim result As SerialValueData = serialValueData

        'SerialValueData型に通し番号をセットして返す
        Select Case serialValueData.DataSht
            Case -32768 To -3
                result.DataSht = serialValueData.DataSht + 1
                result.DataInt = serialValueData.DataInt
            Case -2, 32767 '('Shortデータのとき
                result.DataSht = 32767
                result.DataInt = serialValueData.DataInt + 1
        End Select

        Return result
    End Function
#End Region

#Region "レイヤ操作"
    ''' <summary>JWWDataFile互換型　ヘッダーの初期化</summary>
    Public Shared Function CopyLayer(ByVal header As DirectJWWHeader) As DirectJWWHeader
        ' Builds a header with every default from Initialize, then copies only the layer state:
        ' write group, group and layer names, statuses, write layers, scales and protection. Pen,
        ' line type and all other settings of the source are not carried over. The source's layer
        ' arrays must hold at least 16 by 16 entries.
        Dim result As New DirectJWWHeader()
        result.Initialize()
        result.WriteGLay = header.WriteGLay
        For i As Integer = 0 To 15
            result.StrGLayName(i) = header.StrGLayName(i)
            result.Glay(i) = header.Glay(i)
            result.WriteLay(i) = header.WriteLay(i)
            result.Scale(i) = header.Scale(i)
            result.GlayProtect(i) = header.GlayProtect(i)
            For j As Integer = 0 To 15
                result.StrLayName(i, j) = header.StrLayName(i, j)
                result.Lay(i, j) = header.Lay(i, j)
                result.LayProtect(i, j) = header.LayProtect(i, j)
            Next j
        Next i
        Return result
    End Function


#End Region ' End Of Layer

#Region "色関連"
    ''' <summary>
    ''' Maps a pen number to the nearest of the header's low pens by color distance. With jwc False,
    ''' pens 0 to 9, and any negative number, come back unchanged. Otherwise the candidates are pens
    ''' 1 to 6 when jwc is True and 1 to 8 when it is False, and the result always falls in that
    ''' range. penColor indexes header.PenColor directly, so it must lie within that table's bounds.
    ''' </summary>
    Public Shared Function GetStandardPenColor(ByRef header As DirectJWWHeader, ByRef penColor As Short, ByRef jwc As Boolean) As Short
        ' Slots 1 to 8 hold the distance of each candidate pen; slot 0 is never filled.
        Dim struColorData(8) As Integer
        Dim result As Short = 0
        Dim resultColorData As Integer

        If penColor <= 9 AndAlso (jwc = False) Then
            result = penColor '等しければ、何もすることない
            Return result
        End If

        Dim searchRange As Short = 0
        If jwc Then
            searchRange = 6
        Else
            searchRange = 8
        End If

        Dim targetPenColor As Integer = header.PenColor(penColor)

        'サーチしたカラーが白だった場合、反転カラーをセットする
        If targetPenColor = header.PenColor(0) AndAlso (jwc = False) Then
            targetPenColor = &HFFFFFF - targetPenColor
        End If

        For colorNumber As Short = 1 To searchRange
            ' The distance is the sum of absolute differences of the low, middle and high bytes.
            ' Masking before subtracting keeps each term to one byte, and the middle and high
            ' differences are exact multiples of 256 and 65536, so the integer division loses
            ' nothing. Example: &H102030 against &H112233 gives 3 + 2 + 1 = 6.
            struColorData(colorNumber) = Math.Abs((header.PenColor(colorNumber) And 255) - (targetPenColor And 255)) + _
                                       Math.Abs(((header.PenColor(colorNumber) And 65280) - (targetPenColor And 65280)) \ 256) + _
                                       Math.Abs(((header.PenColor(colorNumber) And 16711680) - (targetPenColor And 16711680)) \ 65536)

        Next

        resultColorData = struColorData(1)
        result = 1
        ' Strict less-than keeps the lowest pen number when two candidates tie.
        For colorNumber As Short = 2 To searchRange
            If struColorData(colorNumber) < resultColorData Then
                resultColorData = struColorData(colorNumber)
                result = colorNumber

            End If
        Next
        Return result
    End Function

    ''' <summary>　引数の図面データが持つ色データを、データセットが持つヘッダーの色の中で最も近い色に変換する。</summary>
    Public Shared Function ChangeDataSetStandardColor(ByRef header As DirectJWWHeader, ByRef dataSet As DataSet, ByRef jwc As Boolean) As DataSet
        ' The structure copy shares dataSet's arrays, so the PenColor writes below also change the
        ' caller's arrays, and the returned set points at the same arrays as the input. Loops
        ' start at 1 to skip each placeholder.
        Dim result As DataSet = dataSet
        For i As Integer = 1 To UBound(dataSet.LineData)
            result.LineData(i).PenColor = GetStandardPenColor(header, dataSet.LineData(i).PenColor, jwc)
        Next
        For i As Integer = 1 To UBound(dataSet.CircleArcData)
            result.CircleArcData(i).PenColor = GetStandardPenColor(header, dataSet.CircleArcData(i).PenColor, jwc)
        Next
        For i As Integer = 1 To UBound(dataSet.PointData)
            result.PointData(i).PenColor = GetStandardPenColor(header, dataSet.PointData(i).PenColor, jwc)
        Next
        For i As Integer = 1 To UBound(dataSet.TextData)
            result.TextData(i).PenColor = GetStandardPenColor(header, dataSet.TextData(i).PenColor, jwc)
        Next
        ' A SunpouData item has nine pen colors: its own plus those of its eight nested line, text
        ' and point parts, each mapped on its own.
        For i As Integer = 1 To UBound(dataSet.SunpouData)
            result.SunpouData(i).PenColor = GetStandardPenColor(header, dataSet.SunpouData(i).PenColor, jwc)
            result.SunpouData(i).LineMember.PenColor = GetStandardPenColor(header, dataSet.SunpouData(i).LineMember.PenColor, jwc)
            result.SunpouData(i).TextMember.PenColor = GetStandardPenColor(header, dataSet.SunpouData(i).TextMember.PenColor, jwc)
            result.SunpouData(i).SenHo1.PenColor = GetStandardPenColor(header, dataSet.SunpouData(i).SenHo1.PenColor, jwc)
            result.SunpouData(i).SenHo2.PenColor = GetStandardPenColor(header, dataSet.SunpouData(i).SenHo2.PenColor, jwc)
            result.SunpouData(i).Ten1.PenColor = GetStandardPenColor(header, dataSet.SunpouData(i).Ten1.PenColor, jwc)
            result.SunpouData(i).Ten2.PenColor = GetStandardPenColor(header, dataSet.SunpouData(i).Ten2.PenColor, jwc)
            result.SunpouData(i).TenHo1.PenColor = GetStandardPenColor(header, dataSet.SunpouData(i).TenHo1.PenColor, jwc)
            result.SunpouData(i).TenHo2.PenColor = GetStandardPenColor(header, dataSet.SunpouData(i).TenHo2.PenColor, jwc)
        Next
        For i As Integer = 1 To UBound(dataSet.BlockData)
            result.BlockData(i).PenColor = GetStandardPenColor(header, dataSet.BlockData(i).PenColor, jwc)
        Next
        Return result
    End Function

    ''' <summary>　引数のデータが持つ色データを最も近い色に変換する。</summary>
    Public Shared Function ChangeJwwDataStandardColor(ByRef jwwData As JwwDataFile, Optional ByRef jwc As Boolean = False) As JwwDataFile
        ' Maps the top-level set and then every list entry using the file's own header and jwc,
        ' which defaults to False. The copy shares arrays with jwwData, so the input's elements
        ' are updated as well.
        Dim result As JwwDataFile = jwwData
        result.DrawData.DataSet = ChangeDataSetStandardColor(jwwData.Header, jwwData.DrawData.DataSet, jwc)
        ' Starts at 1, skipping the placeholder list entry that DrawData.Initialize creates; each
        ' entry's nested DataSetList is converted by the same routine as the top-level set.
        For i As Integer = 1 To UBound(jwwData.DrawData.ListData)
            result.DrawData.ListData(i).PenColor = GetStandardPenColor(jwwData.Header, jwwData.DrawData.ListData(i).PenColor, jwc)
            result.DrawData.ListData(i).DataSetList = ChangeDataSetStandardColor(jwwData.Header, jwwData.DrawData.ListData(i).DataSetList, jwc)
        Next

        Return result
    End Function

#End Region ' End Of 色関連

End Class
