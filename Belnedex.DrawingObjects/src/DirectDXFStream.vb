''' <summary>
''' Reads a DXF drawing as a flat list of items and writes it back. Each item starts at a group code
''' 0 line, and every later code/value pair up to the next code 0 is attached to that item. Loading
''' and saving both use the encoding held in ActiveEncoding. When no encoding is given on load, the
''' file is first read as Shift_JIS and its $ACADVER header value is checked; for AC1021 or later
''' the whole input is read again as UTF-8. Progress events report 0 to 100 percent as the reader or
''' writer advances.
''' </summary>
Public Class DirectDXFStream
    '//=====================================================================================================
    ' 定義
    '//=====================================================================================================
    Public Delegate Sub ProgressEventHandler(ByVal sender As Object, ByVal e As SdoProgressEventArgs)
    Public Event Progress As ProgressEventHandler

    '//=====================================================================================================
    ' メンバー変数の定義
    '//=====================================================================================================
    Private _shiftJisEncoding As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
    Private _utf8Encoding As Text.Encoding = Text.Encoding.UTF8
    ''' <summary>
    ''' Both LoadItems and SaveItems read or write with this encoding, so every public load or save
    ''' sets it before calling them.
    ''' </summary>
    Private _activeEncoding As Text.Encoding = Nothing
    Private _loadFileName As String = ""
    Private _loadFileTitle As String = ""
    ''' <summary>
    ''' Created once in the constructor and cleared at the start of each load, so a load replaces
    ''' the previous contents instead of adding to them.
    ''' </summary>
    Protected _items As DirectDXFStreamItems = Nothing

    '//=====================================================================================================
    ' コンストラクタ
    '//=====================================================================================================
    Public Sub New()
        _items = New DirectDXFStreamItems(Me)

        _loadFileName = ""
        _loadFileTitle = ""
    End Sub

    '//=====================================================================================================
    ' デストラクタ
    '//=====================================================================================================
    Public Sub Dispose()
        ' After this, Items returns Nothing and any further load or save on this instance fails.
        _items.Dispose()
        _items = Nothing

        _loadFileName = ""
    End Sub

    '//=====================================================================================================
    ' プロパティー
    '//=====================================================================================================
    ''' <summary>
    ''' アクティブな文字エンコード
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ActiveEncoding As Text.Encoding
        Get
            Return _activeEncoding
        End Get
        Set(value As Text.Encoding)
            _activeEncoding = value
        End Set
    End Property

    ''' <summary>
    ''' 読み込んだファイル名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LoadFileName As String
        Get
            Return _loadFileName
        End Get
    End Property

    ''' <summary>
    ''' 読み込んだファイル名titleの取得
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LoadFileTitle As String
        Get
            Return _loadFileTitle
        End Get
    End Property

    ''' <summary>
    ''' アイテム配列
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Items As DirectDXFStreamItems
        Get
            Return _items
        End Get
    End Property

    '//=====================================================================================================
    ' メソッド
    '//=====================================================================================================
    ''' <summary>
    ''' ファイル読込
    ''' </summary>
    ''' <param name="fileName">読込む図面ファイル名</param>
    ''' <returns>成功の場合Trueを返す。</returns>
    ''' <remarks></remarks>
    Public Function LoadFile(fileName As String) As Boolean
        ' Because a non-null encoding is passed, no version detection happens here; to get
        ' detection, call the two-argument overload with Nothing.
        Return LoadFile(fileName, _shiftJisEncoding)
    End Function

    ''' <summary>
    ''' ファイル読込
    ''' </summary>
    ''' <param name="fileName">読込む図面ファイル名</param>
    ''' <param name="encoding">文字エンコード</param>
    ''' <returns>成功の場合Trueを返す。</returns>
    ''' <remarks></remarks>
    Public Function LoadFile(fileName As String, encoding As Text.Encoding) As Boolean
        Dim result As Boolean = False

        ActiveEncoding = encoding
        _loadFileName = ""
        _loadFileTitle = ""

        ' Nothing means detect: parse once as Shift_JIS, then decide from the header whether a
        ' UTF-8 reparse is needed.
        If (ActiveEncoding Is Nothing) Then
            'ACADVERの確認
            ActiveEncoding = _shiftJisEncoding
            result = LoadItems(fileName)
            If (result = False) Then
                ActiveEncoding = _utf8Encoding
            Else
                ' This is a string comparison of version codes, so "AC1024" selects UTF-8 and
                ' "AC1018" keeps Shift_JIS. When no $ACADVER is found, the empty result sorts
                ' below "AC1021" and the Shift_JIS parse is kept.
                If (GetHeaderACADVER(Items) >= "AC1021") Then  '2007以降
                    ActiveEncoding = _utf8Encoding
                    result = False
                End If
            End If
        End If

        ' Runs when an encoding was supplied or when detection asked for a reparse; LoadItems
        ' clears the items first, so the UTF-8 pass fully replaces the Shift_JIS one.
        If (result = False) Then
            result = LoadItems(fileName)
        End If

        ' LoadFileName and LoadFileTitle are set only after a successful load; the title is the
        ' name without its directory, e.g. "C:\dwg\a.dxf" gives "a.dxf".
        If (result = True) Then
            _loadFileName = fileName
            _loadFileTitle = System.IO.Path.GetFileName(fileName)
        End If

        Return result
    End Function

    ''' <summary>
    ''' ファイル読込
    ''' </summary>
    ''' <param name="fs">読込むストリーム</param>
    ''' <param name="encoding">文字エンコード</param>
    ''' <returns>成功の場合Trueを返す。</returns>
    ''' <remarks></remarks>
    Public Function LoadFile(fs As System.IO.Stream, encoding As Text.Encoding) As Boolean
        Dim result As Boolean = False

        ' The stream overload never sets LoadFileName or LoadFileTitle, so both stay empty after
        ' loading from a stream.
        ActiveEncoding = encoding
        _loadFileName = ""
        _loadFileTitle = ""

        If (ActiveEncoding Is Nothing) Then
            'ACADVERの確認
            ActiveEncoding = _shiftJisEncoding
            result = LoadItems(fs)
            If (result = False) Then
                ActiveEncoding = _utf8Encoding
            Else
                If (GetHeaderACADVER(Items) >= "AC1021") Then  '2007以降
                    ActiveEncoding = _utf8Encoding
                    ' The first pass read to the end, so the stream has to be seekable and rewound
                    ' before the UTF-8 pass, which then starts from byte 0.
                    fs.Position = 0
                    result = False
                End If
            End If
        End If

        If (result = False) Then
            result = LoadItems(fs)
        End If

        Return result
    End Function

    ''' <summary>
    ''' HEADER セクションACADVER取得
    ''' </summary>
    ''' <param name="targetItems">DXF文書の配列</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHeaderACADVER(targetItems As DirectDXFStreamItems) As String
        Dim result As String = ""
        ' The header variables of a DXF HEADER section come after "0 SECTION" and before the next
        ' code 0, so the parser stores them in the values of the SECTION item.
        Dim itemList As List(Of DirectDXFItem) = Items.GetItemListOfName("SECTION")
        Dim isFind As Boolean = False

        For Each item As DirectDXFItem In itemList
            For index As Integer = 0 To item.Values.Count - 1
                If (item.Values(index).Data = "$ACADVER") Then
                    ' The version is the value that follows the "$ACADVER" entry; if that entry is
                    ' the last value, the result stays empty but the search still stops.
                    If (index + 1 < item.Values.Count) Then
                        result = item.Values(index + 1).Data
                    End If

                    isFind = True
                    Exit For
                End If
            Next

            If (isFind = True) Then
                Exit For
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' ファイル保存
    ''' </summary>
    ''' <param name="fileName">図面ファイル名</param>
    ''' <returns>成功の場合Trueを返す。</returns>
    ''' <remarks></remarks>
    Public Function SaveFile(fileName As String) As Boolean
        ' Saves with Shift_JIS whatever encoding was used to load.
        Return SaveFile(fileName, _shiftJisEncoding)
    End Function

    ''' <summary>
    ''' ファイル保存
    ''' </summary>
    ''' <param name="fileName">図面ファイル名</param>
    ''' <param name="encoding">文字エンコード</param>
    ''' <returns>成功の場合Trueを返す。</returns>
    ''' <remarks></remarks>
    Public Function SaveFile(fileName As String, encoding As Text.Encoding) As Boolean
        Dim result As Boolean = False

        ActiveEncoding = encoding

        ' SaveItems either returns True or throws, so this overload returns True or lets the
        ' exception propagate.
        If (SaveItems(fileName) = True) Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' ファイル読込
    ''' </summary>
    ''' <param name="fileName">読込む図面ファイル名</param>
    ''' <returns>成功の場合Trueを返す。</returns>
    ''' <remarks></remarks>
    Protected Function LoadItems(fileName As String) As Boolean
        Dim result As Boolean = False

        Dim fs As System.IO.FileStream = Nothing
        Try
            ' The file is opened read-only with read sharing, so other readers can keep it open;
            ' any exception closes the stream and is rethrown.
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            result = LoadItems(fs)

            fs.Close()
        Catch ex As Exception
            If (fs IsNot Nothing) Then
                fs.Close()
            End If

            Throw ex
        End Try

        Return result
    End Function

    ''' <summary>
    ''' ファイル読込
    ''' </summary>
    ''' <param name="fs">読込むストリーム</param>
    ''' <returns>成功の場合Trueを返す。</returns>
    ''' <remarks></remarks>
    Protected Function LoadItems(fs As System.IO.Stream) As Boolean
        Dim result As Boolean = False

        Dim sr As System.IO.StreamReader = Nothing
        Try
            Dim val As Integer = 0
            ' Listeners always get 0 first and 100 only after a successful parse.
            RaiseEvent Progress(Me, New SdoProgressEventArgs(val))

            ' A byte order mark in the data overrides ActiveEncoding. The last argument keeps the
            ' underlying stream open, so the caller can rewind it for a second pass.
            sr = New System.IO.StreamReader(fs, ActiveEncoding, True, 1024, True)

            Dim streamFileSize As Long = 0
            streamFileSize = fs.Length

            'アイテムの破棄
            _items.Clear()
            Dim isEndCode As Boolean = False
            Dim item As DirectDXFItem = Nothing
            While (True)
                Dim valText As String = ""
                Dim valCode As Short = 0
                Dim num As Long = 0

                'データ読込
                If (sr.EndOfStream = True) Then
                    isEndCode = True
                Else
                    valText = sr.ReadLine()
                    valCode = Utilities.ConvertValue.ToShort(valText)
                End If

                ' The reader fills its buffer ahead of the lines returned, so the percentage moves
                ' in buffer-sized steps. For example, position 512 of 2048 bytes gives 25, and an
                ' event fires only when the value changes.
                num = (Convert.ToInt64(fs.Position) * CLng(100)) \ streamFileSize
                If (num <> val) Then
                    val = CInt(num)
                    RaiseEvent Progress(Me, New SdoProgressEventArgs(val))
                End If

                'アイテムへの追加
                If (valCode = 0 OrElse isEndCode = True) Then
                    If (isEndCode = True) Then
                        'データ終端
                        Exit While
                    End If

                    ' A code line with no value line after it means the data is cut short, so the
                    ' load fails with an exception instead of returning False.
                    If (sr.EndOfStream = True) Then
                        Throw New Exception("DXFファイルとして読み込めません。")
                    End If

                    'アイテムの新規追加
                    valText = sr.ReadLine()
                    item = _items.Add(valText)
                Else
                    If (sr.EndOfStream = True) Then
                        Throw New Exception("DXFファイルとして読み込めません。")
                    End If

                    '制御グループコードの追加
                    valText = sr.ReadLine()
                    ' Any other code appends its pair to the most recent item. Pairs before the
                    ' first item are skipped.
                    If (item IsNot Nothing) Then
                        item.Values.Add(valCode, valText)
                    End If
                End If
            End While

            ' Closing the reader leaves the stream it wraps open. The caller of this method closes it.
            sr.Close()

            result = True
        Catch ex As Exception
            If (sr IsNot Nothing) Then
                sr.Close()
            End If

            Throw ex
        End Try

        ' Reached only when no exception was thrown.
        RaiseEvent Progress(Me, New SdoProgressEventArgs(100))

        Return result
    End Function

    Protected Function SaveItems(fileName As String) As Boolean
        Dim result As Boolean = False
        Dim val As Integer = 0
        ' For an empty list this is a Double division by zero, which gives infinity rather than an
        ' error; the loop does not run and an empty file is written.
        Dim ratio As Double = CDbl(100) / _items.Count
        RaiseEvent Progress(Me, New SdoProgressEventArgs(val))

        Dim sw As System.IO.StreamWriter = Nothing
        Try
            ' False overwrites any existing file at this path.
            sw = New System.IO.StreamWriter(fileName, False, ActiveEncoding)

            Dim groupCodeText As String = ""
            Dim index As Integer = 0
            For Each item As DirectDXFItem In _items
                Dim num As Long
                ' With 400 items the ratio is 0.25, so the fourth item (index 3) gives 1 percent.
                num = CLng((index + 1) * ratio)
                If (num <> val) Then
                    val = CInt(num)
                    RaiseEvent Progress(Me, New SdoProgressEventArgs(val))
                End If

                'セクションの開始を行、アイテム名を行として書込む
                sw.WriteLine("  0")
                sw.WriteLine(item.Name)

                'セクション内のアイテムを出力
                For Each value As DirectDXFItemValue In item.Values
                    'グループコード行を作成
                    If (value.GroupCode < 1000) Then
                        ' Codes below 1000 are right-aligned to three characters, e.g. 8 becomes "
                        ' 8" and 330 stays "330"; codes of 1000 or more are written as they are.
                        groupCodeText = Right(Space(2) + CStr(value.GroupCode), 3)
                    Else
                        groupCodeText = CStr(value.GroupCode)
                    End If

                    'グループコードとデータを行として書込む
                    sw.WriteLine(groupCodeText)
                    sw.WriteLine(value.Data)
                Next

                index += 1
            Next

            sw.Close()

            result = True
        Catch ex As Exception
            If (sw IsNot Nothing) Then
                sw.Close()
            End If

            ' The original exception is replaced by a plain Exception whose message has the file
            ' name appended after a blank line, so its type and stack are not kept.
            Throw New Exception(ex.Message & Environment.NewLine & Environment.NewLine & fileName)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' アイテムのテキスト出力
    ''' </summary>
    ''' <param name="fileName">出力ファイル名</param>
    ''' <remarks></remarks>
    Public Sub SaveDebugText(fileName As String)
        Dim num As Integer = 0

        ' Uses the Visual Basic file-number I/O; Print adds no line break, so each item and all
        ' its values end up on one line.
        num = FreeFile()
        FileOpen(num, fileName, OpenMode.Output)
        For Each item As DirectDXFItem In _items
            'アイテム開始
            Print(num, item.Name)

            For Each value As DirectDXFItemValue In item.Values
                'グループコードとデータの出力
                Print(num, "," & CStr(value.GroupCode) & ":" & value.Data)
            Next

            PrintLine(num, "")
        Next

        FileClose(num)
    End Sub
End Class
