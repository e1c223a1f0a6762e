' Partial class portion holding a back button field and read-only access to a localized select-all
' label and the current processing change state.
Partial Public Class LC_QuotationDialog
    Inherits DialogBase

    Private WithEvents _backButton As System.Windows.Forms.Button

#Region " Private Member "

#End Region

#Region " Public Property "

    ''' <summary>
    ''' すべて選択を表すUI表記
    ''' </summary>
    Private ReadOnly Property GetTextSelectAll() As String
        Get
            ' The text is looked up on every read and is never cached.
            Return getString("D0026F0004")
        End Get
    End Property

    ''' <summary>
    ''' 処理選択時のチェンジイベント用
    ''' </summary>
    Public ReadOnly Property ChangeState() As ChangeStates
        Get
            ' Read-only, so callers cannot set the state through this property.
            Return _changeState

        End Get
    End Property

#End Region

End Class
