''' <summary>
''' テキスト情報のテンプレート
''' </summary>
<System.Serializable()> Public Class TextTempInfo
    ''' <summary>
    ''' Index fixes which of the template slots this is; it drives Text and decides whether LoadXml
    ''' reads anything.
    ''' </summary>
    Public Property Index As GlobalModule.TextTempIndex = GlobalModule.TextTempIndex.note1
    Public Property Caption As String = ""
    Public Property UseFont As Font = Nothing
    Public Property FontHeight As Single = 10
    Public Property ForeColor As Color = Color.Black
    Public Property BackColor As Color = Color.White
    Public Property TextAlign As Belnedex.DrawingObjects.SdoTextHAlignTypes = Belnedex.DrawingObjects.SdoTextHAlignTypes.左揃え
    Public Property ViewFrame As Boolean = False
    ''' <summary>キーの名称文字列を返却</summary>
    Public ReadOnly Property Text As String
        Get
            Dim name As String = ""
            Dim mlru As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
            ' Notes 1 to 3 each have their own resource string. Notes 4 to 8 share one string
            ' followed by the index's integer value minus 2, so an index whose value is 5 gets 3
            ' appended. Any other index gives an empty string.
            Select Case Me.Index
                Case GlobalModule.TextTempIndex.note1
                    name = mlru.GetString("D0121F0013")
                Case GlobalModule.TextTempIndex.note2
                    name = mlru.GetString("D0121F0014")
                Case GlobalModule.TextTempIndex.note3
                    name = mlru.GetString("D0121F0015")
            End Select
            If GlobalModule.TextTempIndex.note4 <= Me.Index AndAlso Me.Index <= GlobalModule.TextTempIndex.note8 Then
                name = mlru.GetString("D0121F0016") & (CType(Me.Index, Integer) - 2).ToString()
            End If
            Return name
        End Get
    End Property
    Public Sub New(ByVal idx As GlobalModule.TextTempIndex)
        Index = idx
        ' Each new template gets its own Arial 9-point font; FontHeight starts separately at 10
        ' and is not tied to the font size.
        UseFont = New Font("Arial", 9.0!)
    End Sub

    Public Overrides Function ToString() As String
        Return Text
    End Function

    ''' <summary>
    ''' Every display field is copied except Index, so the target keeps its slot. UseFont is
    ''' assigned by reference, so both templates then share one Font object.
    ''' </summary>
    Public Sub Import(item As TextTempInfo)
        Caption = item.Caption
        UseFont = item.UseFont
        FontHeight = item.FontHeight
        ForeColor = item.ForeColor
        BackColor = item.BackColor
        TextAlign = item.TextAlign
        ViewFrame = item.ViewFrame
    End Sub

    Public Sub LoadXml(parent As Xml.XmlElement, index As GlobalModule.TextTempIndex)
        Dim strValue As String = ""
        Dim fntSize As Single = 10
        Dim fntStyle As Integer = 0
        Dim wkCaption As String = XmlTools.GetValue(parent, "Caption")
        Select Case index
            ' The select compares the index's integer value, so only slots with value 0, 1 or 2
            ' take this branch and keep their current values.
            Case 0 To 2
                '先頭３データについてはXMLの保持情報をそのまま読み込むと最新の「空白・Null」を適用できない。
            Case Else
                Caption = wkCaption

                strValue = XmlTools.GetValue(parent, "FontHeight")
                fntSize = 10.0
                ' TryParse writes 0 on failure, so the fallback restores 10 when the stored text
                ' is missing or not a number.
                If Not Single.TryParse(strValue, fntSize) Then fntSize = 10.0
                FontHeight = fntSize

                ' Size, style and name are read separately and combined into one Font.
                strValue = XmlTools.GetValue(parent, "FontSize")
                fntSize = 10.0
                Single.TryParse(strValue, fntSize)
                strValue = XmlTools.GetValue(parent, "FontStyle")
                Integer.TryParse(strValue, fntStyle)
                strValue = XmlTools.GetValue(parent, "FontName")
                ' If no font can be built from the stored values, the existing UseFont is kept.
                Try
                    UseFont = New Font(strValue, fntSize, CType(fntStyle, FontStyle))
                Catch ex As Exception
                End Try

                '前景色
                Dim bytA As Byte = 0
                Dim bytR As Byte = 0
                Dim bytG As Byte = 0
                Dim bytB As Byte = 0
                Dim strR As String = ""
                Dim strG As String = ""
                Dim strB As String = ""
                Dim strA As String = XmlTools.GetValue(parent, "ForColorA")
                strR = XmlTools.GetValue(parent, "ForColorR")
                strG = XmlTools.GetValue(parent, "ForColorG")
                strB = XmlTools.GetValue(parent, "ForColorB")
                ' The color changes only when all four ARGB parts parse as bytes (0 to 255). If
                ' any part is missing or out of range, for example an alpha of 300, the previous
                ' color stays.
                If Byte.TryParse(strA, bytA) AndAlso Byte.TryParse(strR, bytR) AndAlso Byte.TryParse(strG, bytG) AndAlso Byte.TryParse(strB, bytB) Then ForeColor = Color.FromArgb(bytA, bytR, bytG, bytB)

                '背景色
                Dim strBackA As String = XmlTools.GetValue(parent, "BackColorA")
                strR = XmlTools.GetValue(parent, "BackColorR")
                strG = XmlTools.GetValue(parent, "BackColorG")
                strB = XmlTools.GetValue(parent, "BackColorB")
                ' The same all-or-nothing rule applies to the background; the byte variables left
                ' over from the foreground parse are reused and overwritten.
                If Byte.TryParse(strBackA, bytA) AndAlso Byte.TryParse(strR, bytR) AndAlso Byte.TryParse(strG, bytG) AndAlso Byte.TryParse(strB, bytB) Then BackColor = Color.FromArgb(bytA, bytR, bytG, bytB)

                ' fntStyle is reset and reused to hold the alignment number; a missing or
                ' unparsable value yields 0.
                fntStyle = 0
                strValue = XmlTools.GetValue(parent, "TextAlign")
                Integer.TryParse(strValue, fntStyle)
                TextAlign = CType(fntStyle, Belnedex.DrawingObjects.SdoTextHAlignTypes)

                ViewFrame = ConvertValue.ToBool(XmlTools.GetValue(parent, "ViewFrame"))
        End Select
    End Sub

    Public Sub AppendXml(parent As Xml.XmlElement)
        XmlTools.AppendValue(parent, "Caption", Caption)
        XmlTools.AppendValue(parent, "FontHeight", FontHeight.ToString())
        ' The font is stored as name, size and style number, the three parts LoadXml rebuilds it
        ' from; UseFont must not be Nothing here.
        XmlTools.AppendValue(parent, "FontName", UseFont.Name)
        XmlTools.AppendValue(parent, "FontSize", UseFont.Size.ToString())
        XmlTools.AppendValue(parent, "FontStyle", CType(UseFont.Style, Integer).ToString())
        XmlTools.AppendValue(parent, "ForColorA", ForeColor.A.ToString())
        XmlTools.AppendValue(parent, "ForColorR", ForeColor.R.ToString())
        XmlTools.AppendValue(parent, "ForColorG", ForeColor.G.ToString())
        XmlTools.AppendValue(parent, "ForColorB", ForeColor.B.ToString())
        XmlTools.AppendValue(parent, "BackColorA", BackColor.A.ToString())
        XmlTools.AppendValue(parent, "BackColorR", BackColor.R.ToString())
        XmlTools.AppendValue(parent, "BackColorG", BackColor.G.ToString())
        XmlTools.AppendValue(parent, "BackColorB", BackColor.B.ToString())
        XmlTools.AppendValue(parent, "TextAlign", CType(TextAlign, Integer).ToString())
        XmlTools.AppendValue(parent, "ViewFrame", ViewFrame.ToString())
    End Sub

End Class

<System.SerializableAttribute()>
Public Class InstrumentDiagrams
    Inherits List(Of InstrumentDiagram)
    Protected _doc As Document = Nothing
    ''' <summary>
    ''' Next key to give a copied image. It starts at 1, is reset on load, is raised by
    ''' CountupImageKey and moves on by one for each copy.
    ''' </summary>
    Private _lastImageKey As Integer = 1

    Public Property ViewRemote As Boolean = True
    Public Property ViewABwire As Boolean = True
    Public Property ViewGrid As Boolean = True

    ''' <summary>
    ''' 凡例の出力
    ''' </summary>
    Public Property OutLegend As Boolean = True

    ''' <summary>
    ''' 枠の出力
    ''' </summary>
    Public Property OutFrame As Boolean = True

    ''' <summary>
    ''' テキストテンプレート
    ''' </summary>
    Public Property TextTemps As List(Of TextTempInfo)

    ''' <summary>
    ''' Temporary folder that holds the copied images. It is created in the constructor from the
    ''' document's temporary files and released by TemplateDispose.
    ''' </summary>
    Private _ImageTemporary As Model.TemporaryFile = Nothing
    Public ReadOnly Property ImageTemporary As Model.TemporaryFile
        Get
            Return _ImageTemporary
        End Get
    End Property

    ''' <summary>
    ''' 部屋配置図・情報の出力.全系統を表示するかのフラグ
    ''' </summary>
    Public Property ShowAllsystems As Boolean = False

    Public Sub New(ByVal doc As Document)
        _doc = doc
        TextTemps = New List(Of TextTempInfo)
        ' One template is made per index from note1 through note8 in enum order; LoadXml indexes
        ' this list directly with the enum value.
        For idx As GlobalModule.TextTempIndex = GlobalModule.TextTempIndex.note1 To GlobalModule.TextTempIndex.note8
            TextTemps.Add(New TextTempInfo(idx))
        Next

        _ImageTemporary = doc.TemporaryFiles.AddFolder()
    End Sub

    ''' <summary>
    ''' 開放処理
    ''' </summary>
    Public Sub TemplateDispose()
        If _ImageTemporary IsNot Nothing Then
            _ImageTemporary.Dispose()
        End If
        ' CopyImage and LoadXml both use this folder's path, so they need it to still be set.
        _ImageTemporary = Nothing
    End Sub

    ''' <summary>
    ''' XmlElement から値を取得して設定
    ''' </summary>
    ''' <param name="parent"></param>
    Public Sub LoadXml(ByVal parent As Xml.XmlElement)
        ' Loading replaces every diagram and restarts image keys at 1.
        Me.Clear()
        _lastImageKey = 1
        ViewRemote = ConvertValue.ToBool(XmlTools.GetValue(parent, "ViewRemote"))
        ViewABwire = ConvertValue.ToBool(XmlTools.GetValue(parent, "ViewABwire"))
        ' ViewGrid and ShowAllsystems are read only when present as attributes and otherwise keep
        ' their current values; the other flags are always overwritten.
        If parent.HasAttribute("ViewGrid") Then ViewGrid = ConvertValue.ToBool(XmlTools.GetValue(parent, "ViewGrid"))
        OutLegend = ConvertValue.ToBool(XmlTools.GetValue(parent, "OutRegend"))
        OutFrame = ConvertValue.ToBool(XmlTools.GetValue(parent, "OutFrame"))
        If parent.HasAttribute("ShowAllsystems") Then
            ShowAllsystems = ConvertValue.ToBool(XmlTools.GetValue(parent, "ShowAllsystems"))
        End If

        Dim txtIdx As GlobalModule.TextTempIndex = GlobalModule.TextTempIndex.note1
        For Each elmChild As Xml.XmlElement In parent.ChildNodes
            If elmChild.Name = "item" Then
                Dim item As New InstrumentDiagram
                item.LoadXml(elmChild, _doc)
                ' A diagram with no blocks in either direction is not added.
                If item.BlockCountX > 0 AndAlso item.BlockCountY > 0 Then MyBase.Add(item)
            ElseIf elmChild.Name = "Text" Then
                ' Text elements fill the templates in document order: the first goes to note1, the
                ' second to the next slot, and so on.
                Me.TextTemps.Item(txtIdx).LoadXml(elmChild, txtIdx)
                txtIdx += 1
            End If
        Next

        '保存されていないディレクトリへコピーした画像ファイルを temporary ディレクトリへコピーする
        For Each instDiag As InstrumentDiagram In Me
            For Each imgItem As ImageItem In instDiag.ImageItems
                ' Only images with no key yet (-1) and at least one shape are handled. The first
                ' shape's Tag holds the source file path. Each such image gets the next key and is
                ' copied into the temporary folder under its ImageName, and Tag is then pointed at
                ' the copy.
                If imgItem.ImegeKey = -1 AndAlso imgItem.Shapes.Any Then
                    Dim shape As Belnedex.DrawingObjects.SdoImageShape = imgItem.Shapes.First
                    Dim tag As Object = shape.Tag
                    If String.IsNullOrWhiteSpace(CStr(tag)) = False Then
                        imgItem.ImegeKey = _lastImageKey
                        _lastImageKey += 1
                        Dim dst As String = IO.Path.Combine(_ImageTemporary.FullPath, imgItem.ImageName)
                        ' The copy happens only when the combined path still resolves inside the
                        ' temporary folder. An ImageName that is rooted or climbs out with ".."
                        ' fails this check; the key is still assigned, but Tag keeps the original
                        ' path.
                        If IsInFolder(dst, _ImageTemporary.FullPath) Then
                            IO.File.Copy(CStr(tag), dst, True)
                            shape.Tag = dst
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    Private Shared Function IsInFolder(ByVal path As String, ByVal folder As String) As Boolean
        ' The folder is made to end in exactly one separator so a sibling folder with a longer
        ' name cannot match, and case is ignored. For example, folder C:\t\a gives C:\t\a\, and
        ' C:\t\ab\x does not start with it.
        Dim baseFull As String = IO.Path.GetFullPath(folder).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Return IO.Path.GetFullPath(path).StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' XmlElement に値を設定
    ''' </summary>
    ''' <param name="parent"></param>
    Public Sub AppendXml(ByVal parent As Xml.XmlElement)
        XmlTools.AppendValue(parent, "ViewRemote", ViewRemote.ToString())
        XmlTools.AppendValue(parent, "ViewABwire", ViewABwire.ToString())
        XmlTools.AppendValue(parent, "ViewGrid", ViewGrid.ToString())
        XmlTools.AppendValue(parent, "OutRegend", OutLegend.ToString())
        XmlTools.AppendValue(parent, "OutFrame", OutFrame.ToString())
        XmlTools.AppendValue(parent, "ShowAllsystems", ShowAllsystems.ToString())
        ' Diagrams are written before the Text elements; LoadXml accepts them in any order but
        ' depends on the order among Text elements.
        For Each item As InstrumentDiagram In Me
            Dim elmItem As Xml.XmlElement = XmlTools.AppendElement(parent, "item")
            item.AppendXml(elmItem)
        Next
        For Each txtTemp As TextTempInfo In Me.TextTemps
            Dim txtElm As Xml.XmlElement = XmlTools.AppendElement(parent, "Text")
            txtTemp.AppendXml(txtElm)
        Next
    End Sub

    ''' <summary>
    ''' キー比較用画像キーを更新する。
    ''' </summary>
    ''' <param name="usedImageKey"></param>
    Public Sub CountupImageKey(ByVal usedImageKey As Integer)
        ' This keeps _lastImageKey above every key in use. With the counter at 4, a used key of 6
        ' raises it to 7, while a used key of 2 changes nothing.
        If usedImageKey >= _lastImageKey Then _lastImageKey = usedImageKey + 1
    End Sub

    Public Function GetItem(ByVal key As Integer) As InstrumentDiagram
        For Each item As InstrumentDiagram In Me
            ' The first diagram with the key wins; if none matches, Nothing is returned.
            If item.Key = key Then Return item
        Next
        Return Nothing
    End Function

    Public Overloads Function Add(ByVal key As Integer) As InstrumentDiagram
        Dim item As New InstrumentDiagram
        item.Key = key
        ' The key is not checked for duplicates, so two diagrams can share one; GetItem and Remove
        ' then act on the first of them.
        MyBase.Add(item)
        Return item
    End Function

    Public Overloads Sub Remove(ByVal Key As Integer)
        Dim enmItem = From item In Me Where item.Key = Key
        ' Only the first match is removed; a key with no match does nothing.
        If enmItem.Any() Then MyBase.Remove(enmItem.First())
    End Sub

    ''' <summary>
    ''' 機器仕様図に画像をコピーする
    ''' </summary>
    ''' <param name="instDiag">機器仕様図</param>
    ''' <param name="sourcePath">コピー元</param>
    ''' <param name="shape">キーとタグを保存する図形</param>
    ''' <returns>コピー先パス</returns>
    Public Function CopyImage(instDiag As InstrumentDiagram, sourcePath As String, shape As Belnedex.DrawingObjects.SdoShape) As String
        If instDiag Is Nothing Then
            ' With no diagram, nothing is copied and no key is used.
            Return String.Empty
        End If

        Dim extension As String = IO.Path.GetExtension(sourcePath)
        ' The new image item takes the current key and the source file's extension, and the
        ' counter moves on so the next copy gets a new key. A file of the same name already in the
        ' folder is overwritten.
        Dim imgItem As ImageItem = instDiag.AddImageItem(shape, _lastImageKey, extension)
        _lastImageKey += 1
        Dim destinationPath As String = IO.Path.Combine(_ImageTemporary.FullPath, imgItem.ImageName)
        IO.File.Copy(sourcePath, destinationPath, True)

        Return destinationPath
    End Function
End Class
