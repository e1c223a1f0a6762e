' Designer-side part of a dialog derived from DialogBase: disposal of the component container, the
' next button and tooltip fields, and constants plus the selected-unit list used elsewhere in the
' class.
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.User


    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Public Class SelectIndoorUnitDialog
        Inherits DialogBase

        'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Try/Finally makes the base class disposal run even if disposing the components
            ' throws.
            Try
                ' Components are released only on explicit disposal, not from a finalizer; the
                ' container stays Nothing when the designer added none.
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Windows フォーム デザイナーで必要です。
        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' WithEvents lets handlers elsewhere in the class attach through Handles clauses.
        ''' </summary>
        Friend WithEvents _nextButton As System.Windows.Forms.Button
        Friend WithEvents _toolTip As ToolTip

#Region "フィールド"

        ''' <summary>
        ''' Indoor IUグリッドの折返しが開始する列Index
        ''' </summary>
        Private Const GridStartColumnIndex As Integer = 5

        ''' <summary>
        ''' IUグリッドのユニットタイプ列Index
        ''' </summary>
        Private Const UnitTypeCol As Integer = 2



        ''' <summary>
        ''' 選択されたIndoorUnitモデル情報
        ''' </summary>
        Private _selectIu As List(Of FixedIndoorUnit)

        ''' <summary>
        ''' IDコード
        ''' </summary>
        Private Const constUiId As String = "ID_0004"







        ''' <summary>
        ''' 能力列の標準幅
        ''' </summary>
        Private Const _widthCapacity As Integer = 40







#End Region
    End Class
