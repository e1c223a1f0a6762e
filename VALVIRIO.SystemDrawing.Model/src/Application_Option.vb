Imports MELRERO.Common

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Application_Option
    Inherits DialogBaseBase

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

#Region "常数定義"
    ''' <summary>
    ''' v10_3_0 追加
    ''' 拡張子　定数
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _extension As String = ".xlsx"

    ''' <summary>
    ''' v10_3_0 追加
    ''' excel出力ファイル名　定数
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _exportFileName As String = "TemperatureProfiles_ExportData"

    ''' <summary>
    ''' v10_3_0 追加
    ''' excelプロセス名　定数
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _excelProcessName As String = "EXCEL"

    ''' <summary>
    ''' v10_3_0 追加
    ''' 条件値最小範囲
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _conditionMin As Integer = -999

    ''' <summary>
    ''' v10_3_0 追加
    ''' 条件値最大範囲
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _conditionMax As Integer = 999

    ''' <summary>
    ''' Declared with the other spreadsheet constants, so the start row is defined in one place for
    ''' every routine that uses it.
    ''' </summary>
    Private Const _excelRowStartIndex As Integer = 7

#End Region

#Region "Private Members"

    ''' <summary>
    ''' user下のregionデータパス
    ''' </summary>
    ''' <remarks></remarks>
    Private _userRegionDataDirectory As String

    Private _userDataDirectory As String

    ''' <summary>
    ''' Configurationから取得したCycle type
    ''' </summary>
    ''' <remarks></remarks>
    Private _cycleType As CycleTypeKey

    ''' <summary>
    ''' second region select 参照データ
    ''' </summary>
    ''' <remarks></remarks>
    Private _secondRegions As Dictionary(Of String, GlobalModule.SecondRegionKeys)

    ''' <summary>
    ''' 比較用のswitch config data
    ''' </summary>
    ''' <remarks></remarks>
    Private _sourceAppConfig As AppConfig

    ''' <summary>
    ''' unit setting
    ''' </summary>
    ''' <remarks></remarks>
    Private _activeUnitSetting As UnitSetting

    ''' <summary>
    ''' design condition data
    ''' </summary>
    ''' <remarks></remarks>
    Private _activeDesignConditions As DesignConditions

    ''' <summary>
    ''' unit情報
    ''' </summary>
    ''' <remarks></remarks>
    Private _valueUnitTypeKey As GlobalModule.PhysicalUnit

    ''' <summary>
    ''' 温度の小数点桁数
    ''' </summary>
    ''' <remarks></remarks>
    Private _decimalLength As Integer

    ''' <summary>
    ''' 再計算用の温度計算クラスのインスタンス
    ''' </summary>
    ''' <remarks></remarks>
    Private _calcTemp As CalcTemperature

    ''' <summary>
    ''' データロード中かどうか：ロード中はダーティフラグを立てない為の制御用変数
    ''' </summary>
    ''' <remarks></remarks>
    Private _dataLoading As Boolean

    ''' <summary>
    ''' 60Hz選択時のラジオボタンの位置
    ''' </summary>
    ''' <remarks></remarks>
    Private _save60HzLocation As Point

    Private _cancelFlag As Boolean

    ''' <summary>
    ''' v10_3_0 追加
    ''' kWサポート
    ''' </summary>
    ''' <remarks></remarks>
    Private _kWSupport As Boolean

    ''' <summary>
    ''' v10_3_0 追加
    ''' 初期表示かどうかのフラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private _initialize As Boolean

    ''' <summary>
    ''' v10_3_0 追加
    ''' 画面表示言語
    ''' </summary>
    ''' <remarks></remarks>
    Private _lang As String

    ''' <summary>
    ''' v10_3_0 追加
    ''' データタイプ
    ''' </summary>
    ''' <remarks></remarks>
    Private _dataType As MultiLanguageUtility.ResourceUtility.DataType

    ''' <summary>
    ''' v10_3_0 追加
    ''' テンプレートファイルネーム
    ''' </summary>
    ''' <remarks></remarks>
    Private _templateFileName As String

    ''' <summary>
    ''' v10_3_0 追加
    ''' import用インポートデータリスト(Imperial)
    ''' </summary>
    ''' <remarks></remarks>
    Private _imperialProfilesList As List(Of DesignCondition)

    ''' <summary>
    ''' v10_3_0 追加
    ''' import用インポートデータリスト(Metric)
    ''' </summary>
    ''' <remarks></remarks>
    Private _metricProfilesList As List(Of DesignCondition)

    ''' <summary>
    ''' v10_3_0 追加
    ''' 数値以外が存在しているか
    ''' </summary>
    ''' <remarks></remarks>
    Private _isExistNotNumeric As Boolean

    ''' <summary>
    ''' v10_3_0 追加
    ''' 再計算用の温度計算クラスのインスタンス
    ''' </summary>
    ''' <remarks></remarks>
    Private _calcSub As CalcTemperature


    ''' <summary>
    ''' Masterテナントかどうか
    ''' </summary>
    ''' <remarks></remarks>
    Private _isMasterMaintener As Boolean


    ''' <summary>
    '''   UT メンテナンス.2021/08/02 
    ''' </summary>
    ''' <remarks></remarks>
    Private _licenseManager As ST.Common.LicenseManager

    ''' <summary>
    '''   UT メンテナンス.2021/08/02 
    ''' </summary>
    ''' <remarks></remarks>
    Private _onlySeparateDraw As Boolean


    ''' <summary>
    ''' リモコン機能による編集中かどうか
    ''' </summary>
    ''' <remarks></remarks>
    Private _isRemoconUpdate As Boolean

#End Region

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try exists only to guarantee the Finally below. No exception is caught, so any
        ' failure still reaches the caller after the base cleanup runs.
        Try
            ' Managed objects are touched only when disposing is True. A False call comes from the
            ' finalizer, where the container may already have been finalized. The container is
            ' Nothing when the designer registered no components, which is why it is checked
            ' first.
            If disposing AndAlso components IsNot Nothing Then
                ' This releases only the components added to the container. Child controls on the
                ' form are disposed by the base Dispose, not here.
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form still releases its window handle and child
            ' controls even when disposing the container throws. Skipping it would leave the
            ' form's own resources undisposed.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
