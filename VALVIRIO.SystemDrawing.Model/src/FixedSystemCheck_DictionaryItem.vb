''' --------------------------------------------------
''' <summary>
'''     固定データベース汎用辞書管理クラス
''' </summary>
''' <remarks></remarks>
''' --------------------------------------------------
Public Class FixedSystemCheck_DictionaryItem

    ''' <summary>辞書キー</summary>
    Protected _key As Integer = 0
    Public ReadOnly Property Key As Integer
        Get
            Return _key
        End Get
    End Property


    ''' <summary>テキスト</summary>
    Private _text As String = ""

    ''' <summary>テキスト(日本語)</summary>
    Private _text_JP As String = ""

    ''' <summary>テキスト(北米向け)</summary>
    Private _text_NA As String = ""


    ''' ----------------------------------------
    ''' <summary>
    '''     言語別テキストの取得
    ''' </summary>
    ''' <param name="lang"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' ----------------------------------------
    Public Function Text(ByVal lang As GlobalModule.LanguageKeys) As String
        ' Japanese and North American English return their own text, and any other language
        ' returns the base Text column. After ReadFieldXML, a language text is empty only when its
        ' own column and Text are both blank.
        Select Case lang
            Case GlobalModule.LanguageKeys.Japanese
                Return _text_JP
            Case GlobalModule.LanguageKeys.English_NorthAmerica
                Return _text_NA
            Case Else
                Return _text
        End Select
    End Function

    ''' <summary>
    ''' dtからデータを読み込む
    ''' </summary>
    ''' <param name="dt">読み込むデータが格納されているDataTable</param>
    ''' <param name="dr">読み込むデータが格納されているDataRow</param>
    ''' <remarks></remarks>
    Public Overridable Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        _key = FixedDatas.ReadFixedDataInteger(dt, dr, "Key", 0)
        _text = FixedDatas.ReadFixedDataString(dt, dr, "Text", "")
        _text_JP = FixedDatas.ReadFixedDataString(dt, dr, "Text_JP", "")
        ' A missing or whitespace-only Text_JP falls back to Text. For example, Text "Valve" with
        ' Text_JP " " gives "Valve" for Japanese.
        If String.IsNullOrWhiteSpace(_text_JP) Then _text_JP = _text
        _text_NA = FixedDatas.ReadFixedDataString(dt, dr, "Text_NA", "")
        ' Text_NA falls back the same way, independently of Text_JP.
        If String.IsNullOrWhiteSpace(_text_NA) Then _text_NA = _text
    End Sub

    ''' <summary>
    ''' データセットを指定して読み込む
    ''' <para>"Key"をキーと指定する</para>
    ''' </summary>
    ''' <param name="dict">読み込み先</param>
    ''' <param name="xmlDataSets">データセットのリスト</param>
    ''' <param name="dataSetName">対象データセット名</param>
    ''' <param name="tableName">対象テーブル名</param>
    ''' <remarks></remarks>
    Public Shared Sub Load(ByRef dict As SortedDictionary(Of Integer, FixedSystemCheck_DictionaryItem), ByVal xmlDataSets As List(Of DataSet), _
                                                                                        ByVal dataSetName As String, ByVal tableName As String)
        ' Data set names are compared ignoring case. A missing data set or table leaves dict
        ' unchanged.
        Dim fixedDataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = dataSetName.ToUpper)
        If fixedDataSet Is Nothing Then Exit Sub
        If fixedDataSet.Tables.Contains(tableName) Then
            Dim dt As DataTable = fixedDataSet.Tables(tableName)
            For Each dr In dt.Rows
                ' Each row gets a fresh item. A row without a Key value is read with 0 as the
                ' default.
                Dim item As New FixedSystemCheck_DictionaryItem
                item.ReadFieldXML(dt, dr)
                ' When two rows share a key, the first row read is kept and later ones are
                ' dropped. Entries already in dict are never replaced, so the caller must create
                ' dict before calling this.
                If Not dict.ContainsKey(item.Key) Then dict.Add(item.Key, item)
            Next
        End If
    End Sub

End Class
