' Holds the output file's name and its target directory as two read-write string properties of the
' print dialog, each passing values straight to and from its backing field.
Partial Public Class PrintDialog
    Inherits VALVIRIO.SystemDrawing.DialogBase

#Region "Windows form designer"

#End Region

    ''' <summary>
    ''' 出力したファイルの名前を取得または設定します。
    ''' </summary>
    Public Property OutputFileTitle() As String
        Get
            Return outputFileTitleValue
        End Get
        Set(ByVal value As String)
            outputFileTitleValue = value
        End Set
    End Property

    ''' <summary>
    ''' 出力ファイル格納ディレクトリ
    ''' </summary>
    Public Property OutputDirPath() As String
        Get
            Return outputDirPathValue
        End Get
        Set(ByVal value As String)
            ' The path is kept exactly as given, with no check or normalization.
            outputDirPathValue = value
        End Set
    End Property

End Class
