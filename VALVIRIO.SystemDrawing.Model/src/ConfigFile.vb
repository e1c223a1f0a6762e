' Keeps an XML settings file in memory as a root holding key elements, each holding named value
' elements with text and optional attributes. The constructor loads the file, or starts a new
' document with a "configuration" root when XmlTools.LoadXml returns Nothing. It then hooks the
' document's change events so that every change, insertion or removal clears the saved flag.
' Readers take the first matching element at each level and fall back to caller defaults, while
' SetValue and SetAttr create missing levels. Save writes only while that flag is cleared, under a
' named system mutex, and Dispose runs one last Save.
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports ST.Common

''' <summary>
''' アプリケーション環境設定ファイルアクセス(XMLファイル)
''' </summary>
Public Class ConfigFile
    Implements IDisposable

    Protected _folderPath As String = ""
    Protected _fileName As String = ""
    Protected _filePath As String = ""
    Protected _xmlDocument As XmlDocument = Nothing
    Protected _xmlRoot As XmlElement = Nothing
    ''' <summary>
    ''' True when the in-memory document matches the file. The three node event handlers clear it,
    ''' and Load or a successful write in Save sets it again.
    ''' </summary>
    Protected seved As Boolean = True
    ''' <summary>
    ''' Makes Dispose run its Save only once, even when it is called both directly and from
    ''' Finalize.
    ''' </summary>
    Protected disposed As Boolean = False

    Public ReadOnly Property XmlRoot As XmlElement
        Get
            Return _xmlRoot
        End Get
    End Property

    Public ReadOnly Property XmlDocument As XmlDocument
        Get
            Return _xmlDocument
        End Get
    End Property

#Region "Constructor"

    ''' <summary>
    ''' アプリケーション環境設定ファイルアクセス(XMLファイル)のインスタンスの初期化
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <remarks></remarks>
    Public Sub New(filePath As String)

        ' A Nothing or empty path leaves no document, no root and no event handlers. Every reader
        ' then returns its default, the setters and deletes do nothing, and Save writes nothing.
        If (filePath Is Nothing) OrElse (filePath.Length = 0) Then Return

        _filePath = filePath
        '
        _folderPath = Path.GetDirectoryName(filePath)
        _fileName = Path.GetFileName(filePath)
        '
        Load()
        ' Handlers are attached only after Load, so building or reading the initial document does
        ' not mark it unsaved.
        AddHandler _xmlDocument.NodeChanged, AddressOf xmlDocument_NodeChanged
        AddHandler _xmlDocument.NodeInserted, AddressOf xmlDocument_NodeInserted
        AddHandler _xmlDocument.NodeRemoved, AddressOf xmlDocument_NodeRemoved

    End Sub

    ''' <summary>
    ''' デストラクタ
    ''' </summary>
    Protected Overrides Sub Finalize()
        Dispose()
    End Sub

#End Region

#Region "IDisposable 実装"

    ''' <summary>
    ''' アプリケーション環境設定ファイルアクセス(XMLファイル)インスタンス解放
    ''' </summary>
    Public Sub Dispose()
        If disposed = False Then
            disposed = True

            ' Writes pending changes before the document is dropped. Afterwards Save finds no
            ' document and writes nothing.
            Me.Save()

            _xmlDocument = Nothing
        End If
    End Sub

    Public Sub Dispose1() Implements IDisposable.Dispose
    End Sub

#End Region

#Region "Load Save"

    Protected Sub Load()
        If _filePath.Length = 0 Then
            ' Nothing
        Else
            ' Read
            _xmlDocument = XmlTools.LoadXml(_filePath, True)
            ' When LoadXml returns Nothing, a new document gets a single root element named
            ' "configuration", so later SetValue calls have a root to add keys under.
            If _xmlDocument Is Nothing Then
                _xmlDocument = XmlTools.CreateXmlDocument()
                _xmlRoot = _xmlDocument.CreateElement("configuration")
                _xmlDocument.AppendChild(_xmlRoot)
            Else
                ' An existing file keeps whatever its document element is named; none of the key
                ' lookups check that name.
                _xmlRoot = _xmlDocument.DocumentElement
            End If

            ' Load resets the flag because the document now mirrors what was read.
            seved = True
        End If
    End Sub
    Public Sub Save()
        '-----------
        'デバック用
        '-----------
        Dim classNm = New StackTrace().GetFrame(0).GetMethod().DeclaringType.FullName
        Dim methodNm As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        Dim debugMessage As String = String.Format("● File I/O Exclusive control => {0}.{1} : ", classNm, methodNm)
        '-----------
        Dim createdNew As Boolean = False
        ' The wait is done in 5-second slices so that the 30-second overall limit can be checked
        ' between them.
        Dim mutextWaitTime As Integer = 5000        'ミューテックス解放待機時間(単位:ミリ秒)
        Dim mutextTimeoutTime As Integer = 30000    'ミューテックスタイムアウト時間(単位:ミリ秒)
        Dim m As System.Threading.Mutex = Nothing
        Dim hasHandle As Boolean = False

        Try
            '複数のアプリケーション言語間でミューテックスによる排他制御
            'ミューテックス名の作成

            Dim mutextName As String = String.Format("ApplicationConfig({0})", CType(1, AppDeclare.FirstRegions))
            Dim startTime As DateTime = DateTime.Now
            ' A named mutex is shared by all processes that open the same name. Since the name
            ' does not depend on the file path, saves from every ConfigFile instance and process
            ' take turns.
            m = New System.Threading.Mutex(False, mutextName)
            Do While hasHandle = False
                ' Once more than 30 seconds pass without ownership, the handle is closed and
                ' Environment.FailFast ends the process at once, so neither the Finally block nor
                ' any later code runs.
                If (DateTime.Now - startTime).TotalMilliseconds > mutextTimeoutTime Then
                    hasHandle = False
                    m.Close()
                    System.Environment.FailFast(String.Format("{0},{1} The application was terminated.", DateTime.Now, mutextName))
                End If
                Try
                    ' WaitOne returns False after each 5-second timeout, which sends the loop back
                    ' to the deadline check.
                    hasHandle = m.WaitOne(mutextWaitTime, createdNew)
                Catch ex As System.Threading.AbandonedMutexException
                    ' AbandonedMutexException means a previous owner ended without releasing the
                    ' mutex. The calling thread still receives ownership, so the mutex is treated
                    ' as acquired.
                    hasHandle = True
                End Try
            Loop
            '完成したかどうかを問わず書き込む
            If (_filePath.Length <> 0) AndAlso (seved = False) AndAlso (_xmlDocument IsNot Nothing) AndAlso XmlTools.SaveXml(_xmlDocument, _filePath, True) Then
                ' The flag is set only when SaveXml reports success, so a failed write keeps the
                ' changes pending for the next Save or Dispose. The AndAlso chain calls SaveXml
                ' only when there is a path, unsaved changes and a document.
                seved = True
            End If

        Finally
            ' ReleaseMutex is called only when the mutex is owned, because releasing an unowned
            ' mutex throws. Close then frees the handle whenever one was created.
            If hasHandle = True Then m.ReleaseMutex()
            If m IsNot Nothing Then m.Close()
        End Try
    End Sub

#End Region

#Region "FolderPath / FileName / FilePath"

    Public ReadOnly Property FolderPath() As String
        Get
            Return _folderPath
        End Get
    End Property

    Public ReadOnly Property FileName() As String
        Get
            Return _fileName
        End Get
    End Property

    Public ReadOnly Property FilePath() As String
        Get
            Return _filePath
        End Get
    End Property

#End Region

#Region "GetKey GetValue GetAttr SetValue SetAttr"

    ''' <summary>
    ''' Returns the first child element named keyName, because the XmlElement indexer picks the
    ''' first match. It returns Nothing when parentElement is Nothing or ContainsChildElement finds
    ''' no such child. SetValue and SetAttr also use it one level down to find value elements.
    ''' </summary>
    Protected Function GetKey(ByVal parentElement As XmlElement, ByVal keyName As String) As XmlElement
        Dim key As XmlElement = Nothing

        If (parentElement IsNot Nothing) AndAlso XmlTools.ContainsChildElement(parentElement, keyName) Then
            key = parentElement(keyName)
        End If

        Return key
    End Function
    Public Function ContainKey(keyName As String) As Boolean
        Dim flg As Boolean = False

        If GetKey(_xmlRoot, keyName) IsNot Nothing Then flg = True

        Return flg
    End Function
    Public Function ContainValueName(keyName As String, valueName As String) As Boolean
        Dim flg As Boolean = False
        Dim key As XmlElement = GetKey(_xmlRoot, keyName)

        If (key IsNot Nothing) AndAlso XmlTools.ContainsChildElement(key, valueName) Then flg = True

        Return flg
    End Function
    ''' <summary>
    ''' Compares the first value element's InnerText with exact, case-sensitive equality, so "True"
    ''' and "true" differ.
    ''' </summary>
    Public Function ContainValue(keyName As String, valueName As String, value As String) As Boolean
        Dim flg As Boolean = False
        Dim key As XmlElement = GetKey(_xmlRoot, keyName)

        If (key IsNot Nothing) AndAlso XmlTools.ContainsChildElement(key, valueName) AndAlso _
           (key(valueName).InnerText = value) Then flg = True

        Return flg
    End Function
    Public Function ContainAttr(keyName As String, valueName As String, attrName As String) As Boolean
        Dim flg As Boolean = False
        Dim key As XmlElement = GetKey(_xmlRoot, keyName)

        If (key IsNot Nothing) AndAlso XmlTools.ContainsChildElement(key, valueName) AndAlso _
           XmlTools.ContainsAttribute(key(valueName), attrName) Then flg = True

        Return flg
    End Function

    Public Sub DeleteKey(keyName As String)
        If _xmlRoot IsNot Nothing Then
            Dim key As XmlNode = GetKey(_xmlRoot, keyName)
            If key IsNot Nothing Then _xmlRoot.RemoveChild(key)
        End If
    End Sub
    Public Sub DeleteValue(keyName As String, valueName As String)
        If ContainValueName(keyName, valueName) Then
            Dim key As XmlElement = GetKey(_xmlRoot, keyName)
            ' Removes only the first value element of that name, so a value written several times
            ' with add = True needs one call per copy.
            key.RemoveChild(key(valueName))
        End If
    End Sub

    Public Function GetValue(ByVal keyName As String, ByVal valueName As String, ByVal defaultValue As String) As String
        Dim value As String = defaultValue
        ' ContainValueName already looks the key up, which makes the ContainKey test redundant.
        ' The indexer chain then reads the same first key and first value element that GetKey
        ' found.
        If (_xmlRoot IsNot Nothing) AndAlso ContainKey(keyName) AndAlso ContainValueName(keyName, valueName) Then
            value = _xmlRoot(keyName)(valueName).InnerText
        End If
        Return value
    End Function
    Public Function GetValue(ByVal keyName As String, ByVal valueName As String, ByVal defaultValue As Integer) As Integer
        ' The default goes through ToString and back through Integer.Parse, so a missing value
        ' yields the default. Stored text that is not an integer, such as "12.5" or an empty
        ' element's "", throws FormatException instead of falling back.
        Return Integer.Parse(GetValue(keyName, valueName, defaultValue.ToString))
    End Function
    Public Function GetValue(ByVal keyName As String, ByVal valueName As String, ByVal defaultValue As Boolean) As Boolean
        ' Boolean.Parse accepts "True" or "False" in any letter case, which matches what the
        ' Boolean SetValue writes; any other text throws FormatException.
        Return Boolean.Parse(GetValue(keyName, valueName, defaultValue.ToString))
    End Function

    Public Function GetAttr(ByVal keyName As String, ByVal valueName As String, ByVal attrName As String, ByVal defaultAttr As String) As String
        Dim attr As String = defaultAttr
        If (_xmlRoot IsNot Nothing) AndAlso ContainAttr(keyName, valueName, attrName) Then
            ' Reads the attribute that ContainAttr just confirmed on the first matching value
            ' element.
            attr = _xmlRoot(keyName)(valueName).Attributes(attrName).Value
        End If
        Return attr
    End Function
    Public Function GetAttr(ByVal keyName As String, ByVal valueName As String, ByVal attrName As String, ByVal defaultAttr As Integer) As Integer
        Return Integer.Parse(GetAttr(keyName, valueName, attrName, defaultAttr.ToString))
    End Function
    Public Function GetAttr(ByVal keyName As String, ByVal valueName As String, ByVal attrName As String, ByVal defaultAttr As Boolean) As Boolean
        Return Boolean.Parse(GetAttr(keyName, valueName, attrName, defaultAttr.ToString))
    End Function

    ''' <summary>
    ''' Creates the key element when it is missing. With add = True a new value element is always
    ''' appended, even if one of that name exists, so a key can hold a list of same-named values.
    ''' With add = False the first one's text is overwritten. Example: SetValue("Recent", "File",
    ''' "a", True) followed by SetValue("Recent", "File", "b", True) leaves two File elements, and
    ''' GetValue then returns "a".
    ''' </summary>
    Public Sub SetValue(ByVal keyName As String, ByVal valueName As String, ByVal value As String, ByVal add As Boolean)
        If (_xmlRoot IsNot Nothing) Then
            Dim key As XmlElement
            key = GetKey(_xmlRoot, keyName)
            If (key Is Nothing) Then
                key = _xmlDocument.CreateElement(keyName)
                _xmlRoot.AppendChild(key)
            End If

            Dim tmpValue As XmlElement
            tmpValue = GetKey(key, valueName)
            If (tmpValue Is Nothing) OrElse (add = True) Then
                tmpValue = _xmlDocument.CreateElement(valueName)
                tmpValue.InnerText = value
                key.AppendChild(tmpValue)
            Else
                tmpValue.InnerText = value
            End If
        End If
    End Sub
    Public Sub SetValue(ByVal keyName As String, ByVal valueName As String, ByVal value As String)
        SetValue(keyName, valueName, value, False)
    End Sub
    Public Sub SetValue(ByVal keyName As String, ByVal valueName As String, ByVal value As Integer)
        SetValue(keyName, valueName, value.ToString())
    End Sub
    Public Sub SetValue(ByVal keyName As String, ByVal valueName As String, ByVal value As Boolean)
        ' Boolean.ToString writes "True" or "False", which the Boolean GetValue overload parses
        ' back.
        SetValue(keyName, valueName, value.ToString())
    End Sub

    ''' <summary>
    ''' Follows SetValue's creation rules, but the value element is never duplicated. The first
    ''' element named valueName receives the attribute, which is created if absent and overwritten
    ''' otherwise.
    ''' </summary>
    Public Sub SetAttr(ByVal keyName As String, ByVal valueName As String, ByVal attrName As String, ByVal attr As String)
        If (_xmlRoot IsNot Nothing) Then
            Dim key As XmlElement
            key = GetKey(_xmlRoot, keyName)
            If (key Is Nothing) Then
                key = _xmlDocument.CreateElement(keyName)
                _xmlRoot.AppendChild(key)
            End If

            Dim tmpValue As XmlElement
            tmpValue = GetKey(key, valueName)
            If (tmpValue Is Nothing) Then
                tmpValue = _xmlDocument.CreateElement(valueName)
                key.AppendChild(tmpValue)
            End If

            Dim tmpAttr As XmlAttribute
            tmpAttr = tmpValue.GetAttributeNode(attrName)
            If (tmpAttr Is Nothing) Then
                tmpAttr = _xmlDocument.CreateAttribute(attrName)
                tmpValue.Attributes.Append(tmpAttr)
            End If
            tmpAttr.Value = attr
        End If
    End Sub
    Public Sub SetAttr(ByVal keyName As String, ByVal valueName As String, ByVal attrName As String, ByVal attr As Integer)
        SetAttr(keyName, valueName, attrName, attr.ToString())
    End Sub
    Public Sub SetAttr(ByVal keyName As String, ByVal valueName As String, ByVal attrName As String, ByVal attr As Boolean)
        SetAttr(keyName, valueName, attrName, attr.ToString())
    End Sub

#End Region

    ''' <summary>
    ''' Any node change anywhere in the document marks it as needing a save, including changes made
    ''' directly through the XmlDocument or XmlRoot properties.
    ''' </summary>
    Private Sub xmlDocument_NodeChanged(ByVal sender As Object, ByVal e As System.Xml.XmlNodeChangedEventArgs)
        seved = False
    End Sub

    Private Sub xmlDocument_NodeInserted(ByVal sender As Object, ByVal e As System.Xml.XmlNodeChangedEventArgs)
        seved = False
    End Sub

    Private Sub xmlDocument_NodeRemoved(ByVal sender As Object, ByVal e As System.Xml.XmlNodeChangedEventArgs)
        seved = False
    End Sub

End Class
