' Shows a company-name grid: after designer and base window setup, it sets the form title and the
' grid's only named column caption from localized strings, then applies high-DPI grid adjustments.
Imports System.Windows.Forms

Public Class ClientList

#Region "変数定義"
    ''' <summary>
    ''' 列挙型
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum Cols
        CompanyName
    End Enum
#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        MyBase.initializeWindow(Me)

        Dim s As String = getString("D0043F0000")
        Me.Text = s
        _companyNameFlexGrid.Cols(Cols.CompanyName).Caption = getString("D0043F0003")

        HighDpiInitialize.InitFlexGrid(_companyNameFlexGrid)

    End Sub

#End Region

End Class
