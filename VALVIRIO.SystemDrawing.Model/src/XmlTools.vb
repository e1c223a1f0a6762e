' Small helpers over System.Xml load, save, build and query documents. Load and save catch every
' exception and show it in an error message box (optional for loads), so callers get Nothing or
' False instead of an exception. The append helpers skip an attribute or element whose text is
' Nothing or empty. The read helpers return a default when the attribute or child is absent, so a
' value that was skipped on write reads back as that default.
Imports System.Windows.Forms
Imports System.Xml


Public Module XmlTools

    ''' <summary>
    ''' XmlDocumentを生成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateXmlDocument() As XmlDocument
        Dim xmlDoc As New XmlDocument
        ' The declaration becomes the first child, so a root element appended later goes after it,
        ' and Save writes it as version 1.0 with UTF-8 encoding.
        xmlDoc.AppendChild(xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing))
        Return xmlDoc
    End Function

    Public Function IsFileReadOnly(ByVal filePath As String) As Boolean

        ' A missing file counts as not read-only rather than raising an error.
        If IO.File.Exists(filePath) Then
            ' And isolates the ReadOnly flag, so any nonzero result means the bit is set; for
            ' example, ReadOnly plus Archive is 33, and 33 And 1 gives 1.
            If (IO.File.GetAttributes(filePath) And IO.FileAttributes.ReadOnly) > 0 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Xmlファイルを読み込み、XmlDocumentを生成する
    ''' </summary>
    ''' <param name="filePath">ファイルパス</param>
    ''' <param name="isMessageShow">メッセージ表示フラグ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadXml(ByVal filePath As String,
                            Optional ByVal isMessageShow As Boolean = True) As XmlDocument
        ' Stays Nothing when the file is missing or fails to parse, so callers must test the
        ' result before using it.
        Dim xmlDoc As XmlDocument = Nothing

        ' A missing file returns Nothing quietly, while a parse failure can show a message.
        If IO.File.Exists(filePath) Then
            xmlDoc = New XmlDocument
            Try
                xmlDoc.Load(filePath)
            Catch exp As Exception
                ' Discards the partly loaded document so a failed load returns Nothing.
                xmlDoc = Nothing

                If isMessageShow Then
                    Dim message As String = ""
                    Dim caption As String = ""
                    ' With message and caption empty, the box text is the exception message
                    ' followed by two line breaks, titled with the product name.
                    MessageBox.Show(exp.Message & Environment.NewLine & Environment.NewLine & message & caption,
                                    Application.ProductName,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                End If
            End Try

        End If

        Return xmlDoc

    End Function

    ''' <summary>
    ''' XmlDocumentをファイルに保存する
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveXml(ByVal document As XmlDocument,
                            ByVal filePath As String) As Boolean
        ' Passes createFolder as False, so a missing folder makes Save throw, and the failure is
        ' reported through the message box.
        Return SaveXml(document, filePath, False)
    End Function

    ''' <summary>
    ''' XmlDocumentをファイルに保存する
    ''' </summary>
    ''' <param name="document">XmlDocument</param>
    ''' <param name="filePath">ファイルパス</param>
    ''' <param name="createFolder">フォルダがない場合には作成するか</param>
    ''' <returns>[True]保存に成功、[False]保存に失敗</returns>
    ''' <remarks></remarks>
    Public Function SaveXml(ByVal document As XmlDocument,
                            ByVal filePath As String,
                            ByVal createFolder As Boolean) As Boolean
        ' Starts True and turns False only in the catch, so the result tells whether Save
        ' completed.
        Dim state As Boolean = True
        Try
            ' Creating the folder first lets Save write into a path whose folders don't exist yet;
            ' CreateDirectory also makes any missing parent folders.
            If createFolder Then
                Dim folderPath = IO.Path.GetDirectoryName(filePath)
                If Not IO.Directory.Exists(folderPath) Then
                    IO.Directory.CreateDirectory(folderPath)
                End If
            End If

            document.Save(filePath)
        Catch exp As Exception
            Dim message As String = ""
            Dim caption As String = ""
            ' Unlike LoadXml, there is no flag here, so every save failure shows this box.
            MessageBox.Show(exp.Message & Environment.NewLine & Environment.NewLine & message & caption,
                                Application.ProductName,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
            state = False
        End Try

        Return state
    End Function

    Public Function GetValue(ByVal parent As XmlElement,
                             ByVal name As String) As String
        ' Reads an attribute, not a child element, so a missing attribute yields the empty
        ' default.
        Return GetAttributeValue(parent, name)
    End Function

    Public Function AppendValue(ByVal parent As XmlElement,
                                 ByVal name As String,
                                 ByVal value As String) As XmlAttribute
        ' Same as AppendAttribute, so a Nothing or empty value adds nothing and returns Nothing.
        Return AppendAttribute(parent, name, value)
    End Function
    ''' <summary>
    ''' 指定された子要素が存在するかを返す
    ''' </summary>
    ''' <param name="parent">親要素</param>
    ''' <param name="name">子要素名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ContainsChildElement(ByVal parent As XmlElement,
                                         ByVal name As String) As Boolean
        Dim isContain As Boolean = False
        ' Each child node is cast to XmlElement, so the parent must hold only element children; a
        ' text or comment node would throw InvalidCastException. Only direct children are checked,
        ' matched by Name (prefix included) with exact case.
        For Each child As XmlElement In parent.ChildNodes
            If child.Name = name Then
                isContain = True
                Exit For
            End If
        Next child

        Return isContain
    End Function

    ''' <summary>
    ''' 指定された属性が存在するかを返す
    ''' </summary>
    ''' <param name="element"></param>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ContainsAttribute(ByVal element As XmlElement,
                                      ByVal name As String) As Boolean
        ' GetAttributeNode gives Nothing only when the attribute is absent, so an attribute with
        ' an empty value still counts as present.
        Return element.GetAttributeNode(name) IsNot Nothing
    End Function

    ''' <summary>
    ''' 指定された子要素を取得する
    ''' </summary>
    ''' <param name="parent">親要素</param>
    ''' <param name="name">子要素名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetChildElement(ByVal parent As XmlElement,
                                    ByVal name As String) As XmlElement
        Dim result As XmlElement = Nothing
        ' Returns the first direct child with the name, or Nothing, and needs element-only
        ' children just as ContainsChildElement does.
        For Each child As XmlElement In parent.ChildNodes
            If child.Name = name Then
                result = child
                Exit For
            End If
        Next child

        Return result
    End Function

    ''' <summary>
    ''' 指定された子要素のテキストを取得する
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetElementInnerText(ByVal parent As XmlElement,
                                        ByVal name As String) As String
        ' A missing child yields an empty string through the three-argument overload.
        Return GetElementInnerText(parent, name, "")
    End Function

    ''' <summary>
    ''' 指定された子要素のテキストを取得する
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <param name="name"></param>
    ''' <param name="defaultInnerText">標準テキスト</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetElementInnerText(ByVal parent As XmlElement,
                                        ByVal name As String,
                                        ByVal defaultInnerText As String) As String

        Dim result As String = defaultInnerText
        ' The default applies only when the child is absent; a child that is present but empty
        ' returns an empty string.
        If ContainsChildElement(parent, name) Then
            ' Item returns the first child element of that name, the same one the check found.
            ' InnerText joins all descendant text, so for an element a holding x and a child b
            ' holding y, the result is xy.
            result = parent.Item(name).InnerText
        End If

        Return result
    End Function

    ''' <summary>
    ''' 指定された属性値を取得する
    ''' </summary>
    ''' <param name="element">要素</param>
    ''' <param name="name">属性名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAttributeValue(ByVal element As XmlElement,
                                      ByVal name As String) As String

        ' An absent attribute reads as an empty string through the three-argument overload.
        Return GetAttributeValue(element, name, "")

    End Function

    ''' <summary>
    ''' 指定された属性値を取得する
    ''' </summary>
    ''' <param name="element">要素</param>
    ''' <param name="name">属性名</param>
    ''' <param name="defaultValue">標準値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAttributeValue(ByVal element As XmlElement,
                                      ByVal name As String,
                                      ByVal defaultValue As String) As String

        Dim value As String = defaultValue

        Dim attribute = element.GetAttributeNode(name)
        ' Only absence brings the default; an attribute present with an empty value returns that
        ' empty value.
        If attribute IsNot Nothing Then
            value = attribute.Value
        End If
        Return value
    End Function

    ''' <summary>
    ''' 指定された名前の子要素を設定する
    ''' </summary>
    ''' <param name="parent">親要素</param>
    ''' <param name="name">子要素名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AppendElement(ByVal parent As XmlElement,
                                  ByVal name As String) As XmlElement
        ' The element is created by the parent's own document because a node from another document
        ' cannot be appended, and it goes last among the children.
        Dim element As XmlElement = parent.OwnerDocument.CreateElement(name)
        parent.AppendChild(element)
        Return element
    End Function
    ''' <summary>
    ''' 指定された名前とテキストの子要素を設定する
    ''' </summary>
    ''' <param name="parent">親要素</param>
    ''' <param name="name">子要素名</param>
    ''' <param name="innerText">テキスト</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AppendElement(ByVal parent As XmlElement,
                                  ByVal name As String,
                                  ByVal innerText As String) As XmlElement
        Dim element As XmlElement = Nothing
        ' Nothing or empty text creates no element and returns Nothing, so callers must check the
        ' result before setting attributes on it.
        If Not innerText Is Nothing AndAlso innerText.Length <> 0 Then
            ' The qualified two-argument call creates and appends the element before its text is
            ' set.
            element = XmlTools.AppendElement(parent, name)
            element.InnerText = innerText
        End If
        Return element
    End Function

    ''' <summary>
    ''' 指定された子要素を追加する
    ''' </summary>
    ''' <param name="parent">親要素</param>
    ''' <param name="child">子要素</param>
    ''' <remarks></remarks>
    Public Sub AppendElementIsChild(ByVal parent As XmlElement, ByVal child As XmlElement)
        ' The child is added only if it has at least one attribute or child node, and text set
        ' through InnerText counts as a child node. An element that was built and stayed empty is
        ' therefore left out of the document.
        If child.Attributes.Count <> 0 OrElse child.ChildNodes.Count <> 0 Then
            parent.AppendChild(child)
        End If
    End Sub

    ''' <summary>
    ''' 指定された名前の属性を設定する
    ''' </summary>
    ''' <param name="element">要素</param>
    ''' <param name="name">属性名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AppendAttribute(ByVal element As XmlElement,
                                  ByVal name As String) As XmlAttribute
        Dim attribute As XmlAttribute = element.OwnerDocument.CreateAttribute(name)
        ' Append replaces any existing attribute with the same name, so appending a name twice
        ' leaves one attribute holding the later value.
        element.Attributes.Append(attribute)
        Return attribute
    End Function
    ''' <summary>
    ''' 指定された名前と値の属性を設定する
    ''' </summary>
    ''' <param name="element">要素</param>
    ''' <param name="name">属性名</param>
    ''' <param name="value">値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AppendAttribute(ByVal element As XmlElement,
                                  ByVal name As String,
                                  ByVal value As String) As XmlAttribute
        Dim attribute As XmlAttribute = Nothing
        ' Nothing or empty values add no attribute and return Nothing, so reading back through
        ' GetAttributeValue gives the caller's default.
        If Not value Is Nothing AndAlso value.Length <> 0 Then
            attribute = AppendAttribute(element, name)
            attribute.Value = value
        End If
        Return attribute
    End Function
End Module
