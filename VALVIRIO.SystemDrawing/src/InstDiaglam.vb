Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports C1.Win.C1Command
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports ST.SystemDrawing.Model.My.Resources
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.BackGroundObject
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

''' <summary>
''' インストダイアグラムダイアログクラス
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class InstDiaglam
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The save, add and delete buttons and their separator are Private, unlike most controls here.
    ''' Code outside this form in the same assembly cannot reach them.
    ''' </summary>
    Private WithEvents _saveButton As ToolStripButton
    Private WithEvents ToolStripSeparator1 As ToolStripSeparator
    Private WithEvents _addButton As ToolStripButton
    Private WithEvents _deleteButton As ToolStripButton
    Private WithEvents ToolStripSeparator2 As ToolStripSeparator
    Private WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents _RotationLeft45MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationLeft60MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationLeft75MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationLeft90MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationLeft105MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationLeft120MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationLeft135MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationLeft150MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationLeft165MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationLeft180MenuItem As ToolStripMenuItem
    ''' <summary>
    ''' The right-rotation items mirror the left list one for one. Adding or removing a step on one
    ''' side without the other makes the menu asymmetric.
    ''' </summary>
    Friend WithEvents _RotationRightMenuItem As ToolStripMenuItem
    Friend WithEvents _RotationRight15MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationRight30MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationRight45MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationRight60MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationRight75MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationRight90MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationRight105MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationRight120MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationRight135MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationRight150MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationRight165MenuItem As ToolStripMenuItem
    Friend WithEvents _RotationRight180MenuItem As ToolStripMenuItem
    Friend WithEvents _pipeLabel As Label
    Friend WithEvents _pipeCheck As CheckBox
    Friend WithEvents _brunchBtn As Button
    Friend WithEvents _textCombo As ComboBox
    Friend WithEvents _textBtn As Button
    Friend WithEvents _moveMenuSeparator As ToolStripSeparator
    Friend WithEvents _moveFrontMenuItem As ToolStripMenuItem
    Friend WithEvents _moveBackMenuItem As ToolStripMenuItem
    Friend WithEvents _showAllPanel As Panel
    Friend WithEvents _showAllCheckBox As CheckBox

    ''' <summary>
    ''' モデルのレイヤーグループに定義する背景レイヤー名
    ''' </summary>
    Private Const _layerGroupNameOfBackground As String = "画像"

    ''' <summary>
    ''' テンプレート用背景の一時保存ディレクトリの名前
    ''' </summary>
    Private Const _tempInstBGDirName As String = "tempInstBG"

    ''' <summary>
    ''' 文字列の拡大倍率
    ''' </summary>
    Private Const TextZoomCoef As Single = 4

    ''' <summary>
    ''' 追加時のデフォルトテキスト
    ''' </summary>
    Private _editAdd As String

#Region "デコレーション用定数"
    ''' <summary>
    ''' デコレーション　1本の長さ
    ''' </summary>
    Private Const _decorationLineLength As Double = 20

    ''' <summary>
    ''' UVデコレーション用　線の太さ
    ''' </summary>
    ''' <remarks>AB線デコレーションとの違いを分かり易くするため、UVデコレーションの太さを大きめに設定できるようにする</remarks>
    Private Const _uvDecorationLineThickness As Single = 5.0F

    ''' <summary>
    ''' ABデコレーション用　線の太さ
    ''' </summary>
    ''' <remarks>デフォルトフォントの影響を緩和するため、ABデコレーションの太さを大きめに設定できるようにする</remarks>
    Private Const _abDecorationLineThickness As Single = 3.0F

    ''' <summary>
    ''' デコレーション線同士の間隔
    ''' </summary>
    Private Const _decorationLineSpace As Double = 8

    ''' <summary>
    ''' デコレーション線の角度
    ''' </summary>
    Private Const _decorationLineAngle As Double = 70
#End Region

    ''' <summary>
    ''' ルートオブジェクト
    ''' </summary>
    Private _root As Root

    ''' <summary>
    ''' ドキュメントオブジェクト
    ''' </summary>
    Private _doc As Document

    ''' <summary>
    ''' SDOルートオブジェクト
    ''' </summary>
    Private _sdoRoot As SdoRoot

    ''' <summary>
    ''' SDOツール
    ''' </summary>
    Private _sdoTool As InstDiagSdoTool

    ''' <summary>
    ''' 処理キャンセルフラグ
    ''' </summary>
    ''' <remarks>
    ''' ペン、画像一覧をキー操作した時の選択イベント、
    ''' ペン、画像一覧をクリックした時のアイテムチェンジイベントが
    ''' 同時に発生してしまって、意図した動作にならない（ボタンからのペンの作成ができない）ので
    ''' 考え方的には セマフォ に似ているが、マルチスレッドではないため single thread の Re-Entrant 対応
    ''' をおこなう。
    ''' </remarks>
    Private _eventCancel As Boolean

    ''' <summary>
    ''' SDOページのアクティブプロパティ
    ''' </summary>
    Private WithEvents _sdoActivePage As SdoPage

    ''' <summary>
    ''' チェックボックスオブジェクトのコレクション
    ''' </summary>
    Private _chkBoxes As List(Of CheckBox)

    ''' <summary>
    ''' 枠を表示するフラグ
    ''' </summary>
    Private _dispRmc As Boolean

    ''' <summary>
    ''' 枠を表示するフラグ
    ''' </summary>
    Private _dispAB As Boolean

    ''' <summary>
    ''' グリッド表示フラグ
    ''' </summary>
    Private _dispGrid As Boolean

    ''' <summary>
    ''' 凡例表示フラグ
    ''' </summary>
    Private _outLegned As Boolean

    ''' <summary>
    ''' 枠表示フラグ
    ''' </summary>
    Private _outFrame As Boolean

    ''' <summary>
    ''' ワイヤーの種類
    ''' </summary>
    Private _wireKind As WireKinds

    ''' <summary>
    ''' 言語リソース（メッセージ）
    ''' </summary>
    Private _langUty As ResourceUtility

    ''' <summary>
    ''' ダイアグラム申請時のダイアグラムテキスト(UV)一時保存先
    ''' </summary>
    Private _diagramTxt As String

    ''' <summary>
    ''' ドロー中のレイヤーリスト
    ''' </summary>
    Private _drawLayers As List(Of Integer)

    ''' <summary>
    ''' 編集コンテキストメニュー テキスト
    ''' </summary>
    ''' <remarks>
    ''' 上下左右移動時にセレクションの状態を判定してメニューテキストに反映させるため、項目名称のリストを作成する。
    ''' </remarks>
    Private _editContextMenuItemsText As New Dictionary(Of String, String)

    ''' <summary>
    ''' テキストテンプレート一覧
    ''' </summary>
    Private _textTempList As List(Of TextTempInfo)

    ''' <summary>
    ''' 全表示状態かを判定する
    ''' </summary>
    Private _showAllsys As Boolean

    ''' <summary>
    ''' 画像読み込み時の初期ディレクトリ
    ''' </summary>
    Private _fileInitialDirectory As String

    ''' <summary>
    ''' 読込ファイルパス
    ''' </summary>
    Private _loadFilePath As String

    ''' <summary>
    ''' 画像分割オブジェクト
    ''' </summary>
    ''' <remarks>目的毎に一時取得して保持する</remarks>
    Private _divideImage As SdoDivideImage

    ''' <summary>
    ''' レイヤーキー
    ''' </summary>
    Private _layerKey As Integer

    ''' <summary>読込画像幅</summary>
    Private _imageWidth As Decimal

    ''' <summary>読込画像高さ</summary>
    Private _imageHeight As Decimal

    ''' <summary>
    ''' 背景調整位置初期値(X,Y,Z,回転角,Matrix,調整ポジション,調整拡大率
    ''' </summary>
    Private _adjustValuePosition As Position

    ''' <summary>
    ''' 背景調整拡大率初期値
    ''' </summary>
    Private _adjustMagnificationRatio As MagnificationRatio

    ''' <summary>
    ''' 背景挿入時のイメージデータ初期値
    ''' </summary>
    Private _initializeInsertImageData As InitializeImageData

    ''' <summary>
    ''' タブ切り替え中
    ''' </summary>
    Private _actTabChangeProc As Boolean

    ''' <summary>
    ''' キャンセル復帰用の一時背景データリスト
    ''' </summary>
    Private _tempSaveBGList As New List(Of BackGroundObject)

    ''' <summary>
    ''' 背景データ編集中
    ''' </summary>
    Private _editBackGroundData As Boolean

#Region "読込時にイベントを動作させない"
    ''' <summary>
    ''' ロード中フラグ
    ''' </summary>
    Private _loadaing As Boolean
#End Region

#Region "ドラッグ・中フラグ"



#End Region


End Class
