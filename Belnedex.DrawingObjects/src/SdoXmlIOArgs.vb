''' <summary>
''' XmlIOArgsの抽象クラス
''' </summary>
''' <remarks></remarks>
Public MustInherit Class SdoXmlIOArgs

#Region " プロパティ "

    ''' <summary>xmlファイルがあるフォルダ</summary>
    Public ReadOnly FolderPath As String = Nothing

    ''' <summary>xmlファイルを除く、ファイルのフォルダ名</summary>
    Public ReadOnly DataSubFolderPath As String = Nothing

    ''' <summary>エラー発生しているか？</summary>
    Public HasError As Boolean = False

#End Region

#Region " 初期化 "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="folderPath">xmlファイルがあるフォルダ</param>
    ''' <param name="dataSubFolderName">xmlファイルを除く、ファイルのフォルダ名</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal folderPath As String, ByVal dataSubFolderName As String)
        ' folderPath is kept as given. When no sub-folder name is passed, ShapeData.Files is used,
        ' and DataSubFolderPath is the two joined with Path.Combine. Example: folderPath "out"
        ' with Nothing gives "out\ShapeData.Files" on Windows. Path.Combine throws if folderPath
        ' is Nothing.
        Me.FolderPath = folderPath

        If (dataSubFolderName Is Nothing) Then
            dataSubFolderName = "ShapeData.Files"
        End If
        Me.DataSubFolderPath = System.IO.Path.Combine(folderPath, dataSubFolderName)
    End Sub

#End Region

End Class

#Region " 読込専用 "

''' <summary>
''' 読込専用のXmlIOArgs
''' </summary>
''' <remarks></remarks>
Public Class SdoReadXmlIOArgs
    Inherits SdoXmlIOArgs

#Region " プロパティ "

    ''' <summary>Key値(String)とオブジェクトの対応ディクショナリ</summary>
    Public ReadOnly StringToObjectDic As Generic.Dictionary(Of String, Object) = Nothing

#End Region

#Region " 初期化 "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="folderPath">xmlファイルがあるフォルダパス</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal folderPath As String)
        ' Both shorter overloads pass through to the three-argument constructor, supplying Nothing
        ' for the arguments they omit.
        Me.New(folderPath, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="folderPath">xmlファイルがあるフォルダパス</param>
    ''' <param name="stringToObjectDic">Key値(String)とオブジェクトの対応ディクショナリ</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal folderPath As String, _
                   ByVal stringToObjectDic As Generic.Dictionary(Of String, Object))
        Me.New(folderPath, stringToObjectDic, Nothing)
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="folderPath">xmlファイルがあるフォルダパス</param>
    ''' <param name="stringToObjectDic">Key値(String)とオブジェクトの対応ディクショナリ</param>
    ''' <param name="dataSubFolderName">xmlファイルを除く、ファイルのフォルダパス</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal folderPath As String, _
                   ByVal stringToObjectDic As Generic.Dictionary(Of String, Object), _
                   ByVal dataSubFolderName As String)
        MyBase.New(folderPath, dataSubFolderName)

        Me.StringToObjectDic = stringToObjectDic
        ' A Nothing dictionary is replaced by a new empty one, so readers can look up keys without
        ' a null check.
        If (Me.StringToObjectDic Is Nothing) Then
            Me.StringToObjectDic = New Generic.Dictionary(Of String, Object)()
        End If
    End Sub

#End Region

End Class

#End Region

#Region " 書込専用 "

''' <summary>
''' 書込専用のXmlIOArgs
''' </summary>
''' <remarks></remarks>
Public Class SdoWriteXmlIOArgs
    Inherits SdoXmlIOArgs

#Region " プロパティ "

    ''' <summary>オブジェクトと、文字列キーの対応辞書</summary>
    Public ReadOnly ObjectToStringDic As Generic.Dictionary(Of Object, String) = Nothing

#End Region

#Region " 初期化 "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="folderPath">xmlファイルが作成されるフォルダパス</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal folderPath As String)
        Me.New(folderPath, Nothing)
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="folderPath">xmlファイルが作成されるフォルダパス</param>
    ''' <param name="objectToStringDic">オブジェクトと、文字列キーの対応辞書</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal folderPath As String, _
                   ByVal objectToStringDic As Generic.Dictionary(Of Object, String))
        ' Writer arguments always pass Nothing for the sub-folder, so DataSubFolderPath is
        ' folderPath joined with ShapeData.Files.
        MyBase.New(folderPath, Nothing)

        Me.ObjectToStringDic = objectToStringDic
        ' As with the reader, a Nothing map is replaced by a new empty dictionary held by this
        ' instance.
        If (Me.ObjectToStringDic Is Nothing) Then
            Me.ObjectToStringDic = New Generic.Dictionary(Of Object, String)()
        End If
    End Sub

#End Region

End Class

#End Region
