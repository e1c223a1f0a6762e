' Keeps a document's background images, each described by a BackGroundObject whose image file
' lives in one temporary folder that the collection owns. The folder is created in the constructor
' and released in Dispose, so every path that reads or deletes image files depends on the
' collection not yet being disposed. XML loading clears the collection and rebuilds items from
' child elements, and saving writes each item under its own "Datas" element. Export first shows a
' folder dialog, then copies image files out of the temporary folder. DeleteUnusedImages compares
' items with the document's tubing systems and instrumentation diagrams and removes files that no
' longer belong to any of them.
Option Strict On
Imports Belnedex.DrawingObjects.Primitive
Imports Belnedex.DrawingObjects
Imports Belnedex.Win.Drawing
Imports System.Xml
Imports MultiLanguageUtility

''' <summary>
''' Items are keyed by count and belong to the document given to the constructor; image files are
''' shared through TemporaryFolderPath rather than held by each item.
''' </summary>
<Serializable()> _
Public Class BackGroundCollection
    Inherits DocumentDataCountKeyCollectionBase(Of BackGroundCollection, BackGroundObject)
    ''' <summary>保持済みファイルフォルダー</summary>
    Private _TemporaryFolderPath As TemporaryFile = Nothing
    ''' <summary>
    ''' The temporary folder comes from the document's TemporaryFiles, so one folder exists for the
    ''' whole life of this collection.
    ''' </summary>
    Public Sub New(ByVal document As Document)
        MyBase.New(document)
        '一時ファイル用フォルダー作成
        _TemporaryFolderPath = document.TemporaryFiles.AddFolder
    End Sub

    ''' <summary>保持済みファイルフォルダー</summary>
    Public ReadOnly Property TemporaryFolderPath() As TemporaryFile
        Get
            TemporaryFolderPath = _TemporaryFolderPath
        End Get

    End Property
    ''' <summary>
    ''' バックグラウンド画像の有無
    ''' </summary>
    ReadOnly Property ExistBackgroundImage() As Boolean
        Get
            Dim ret As Boolean = False
            ' Returns True at the first item whose OriginImageFileName exists as a file in the
            ' temporary folder. An empty collection, or one where no such file exists, gives
            ' False.
            For Each item As BackGroundObject In Me
                If System.IO.File.Exists(System.IO.Path.Combine(TemporaryFolderPath.FullPath, item.OriginImageFileName)) = True Then
                    ret = True
                    Exit For
                End If
            Next

            Return ret
        End Get
    End Property

    ''' <summary>
    ''' The base collection is disposed first, then the temporary folder; the field is cleared so a
    ''' second Dispose call skips the folder.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        If Not _TemporaryFolderPath Is Nothing Then
            _TemporaryFolderPath.Dispose()
        End If
        _TemporaryFolderPath = Nothing
    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New BackGroundObject(Me, key)
    End Function

    ''' <summary>
    ''' Each item gets a fresh "Datas" child under parent, which gives LoadXmlBackGround one child
    ''' element per item to read back.
    ''' </summary>
    Public Sub AppendXmlBgCollection(ByVal parent As System.Xml.XmlElement, ByVal ioArgs As Belnedex.DrawingObjects.SdoWriteXmlIOArgs)
        Dim Element As XmlElement = Nothing

        For Each ObjPage As BackGroundObject In Me
            Element = XmlTools.AppendElement(parent, "Datas")
            ObjPage.AppendXmlBgObject(Element, ioArgs)
        Next
    End Sub

    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        ' Existing items are removed first, so loading replaces the collection rather than merging
        ' into it.
        Clear()
        Dim item As System.Xml.XmlElement
        Dim elem As BackGroundObject
        For Each item In parent.ChildNodes
            ' Items are created with key 0; the key and the rest of the state are expected to come
            ' from the item's own LoadXml.
            elem = DirectCast(CreateItem(0), BackGroundObject)
            elem.LoadXml(item)
            Add(elem)
        Next
    End Sub

    Public Sub LoadXmlBackGround(ByVal parent As System.Xml.XmlElement, ByVal ioArgs As Belnedex.DrawingObjects.SdoReadXmlIOArgs)
        Clear()
        Dim item As System.Xml.XmlElement
        Dim elem As BackGroundObject
        For Each item In parent.ChildNodes
            elem = DirectCast(CreateItem(0), BackGroundObject)
            elem.LoadXmlBackGround(item, ioArgs)
            Add(elem)
        Next
    End Sub

    ''' <summary>
    ''' Creates an item bound to this collection without adding it, so the caller decides when to
    ''' call Add.
    ''' </summary>
    Public Function CreateNewObject(key As Integer) As BackGroundObject
        Return DirectCast(CreateItem(key), BackGroundObject)
    End Function

    ''' <summary>
    ''' バックグラウンド画像のエクスポート
    ''' </summary>
    Public Function ExportBackGroundImage() As Boolean
        Dim Result As Boolean = False


        ' With no image file in the temporary folder, a warning is shown and False is returned
        ' before any dialog opens.
        If ExistBackgroundImage = False Then
            '画像がない
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0001M0147"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Return Result
        End If

        Dim dlg As New FolderBrowserDialog
        Dim defaultDir As String = ""

        ' The starting folder is chosen in order: the saved document's folder, then the configured
        ' default save path, then My Documents, each used only if it exists. An unsaved document
        ' with an empty FilePath skips the first choice.
        If _document.FilePath.Length > 0 Then
            defaultDir = System.IO.Path.GetDirectoryName(_document.FilePath)
        End If

        If defaultDir.Length > 0 AndAlso System.IO.Directory.Exists(defaultDir) = True Then
            dlg.SelectedPath = defaultDir
        Else
            If _document.AppConfig.DefaultSavePath <> "" AndAlso System.IO.Directory.Exists(_document.AppConfig.DefaultSavePath) = True Then
                dlg.SelectedPath = _document.AppConfig.DefaultSavePath
            Else
                dlg.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            End If
        End If

        dlg.ShowNewFolderButton = True

        ' Cancelling the dialog leaves Result False, and the private overload is never called.
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Result = ExportBackGroundImage(dlg.SelectedPath)
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Returns True once the copy loop and the open-folder prompt finish, even when no file was
    ''' copied; it returns False if the folder is missing, the user declines to overwrite, or an
    ''' exception is caught and shown.
    ''' </summary>
    Private Function ExportBackGroundImage(ByVal outputPath As String) As Boolean
        Dim Result As Boolean = False
        Dim res As ResourceUtility = ResourceUtility.GetInstance()


        Try

            If System.IO.Directory.Exists(outputPath) = False Then
                System.Windows.Forms.MessageBox.Show(res.GetString("D0002M0000"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Return Result
            End If

            ' File names already present in the destination are collected into one list joined by
            ' "、" so the user confirms all overwrites in one prompt.
            Dim existsData As New System.Text.StringBuilder

            For Each item As BackGroundObject In Me
                ' Only items that could be exported are checked: a tubing-system item with a
                ' Shape, or an instrumentation-diagram item with a file name. For example, items
                ' exporting "A.png" and "B.png" that both exist give "A.png、B.png".
                If ((item.Shape IsNot Nothing AndAlso item.ToolMode = GlobalModule.ToolMode.TubingSystem) OrElse (item.ToolMode = GlobalModule.ToolMode.InstrumentationDiagram AndAlso item.OriginImageFileName <> "")) AndAlso _
                System.IO.File.Exists(System.IO.Path.Combine(outputPath, item.GetExportFileName)) = True Then
                    If existsData.Length = 0 Then
                        existsData.Append(item.GetExportFileName)
                    Else
                        existsData.Append("、").Append(item.GetExportFileName)
                    End If
                End If
            Next

            ' Any answer other than OK stops the export before any file is copied.
            If existsData.Length <> 0 Then
                '強制上書き確認メッセージ
                If MessageBox.Show(res.GetString("D0054M0001") + Environment.NewLine + Environment.NewLine + existsData.ToString(), Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) <> Windows.Forms.DialogResult.OK Then
                    Return Result
                End If
            End If

            For Each item As BackGroundObject In Me


                ' A tubing-system image is copied when the item has a Shape and a file name; the
                ' source must still exist in the temporary folder, and File.Copy overwrites the
                ' target because the user has already confirmed.
                If (item.Shape IsNot Nothing AndAlso item.OriginImageFileName.Length > 0) Then
                    '配管系統・・・
                    Dim originFilePath As String = System.IO.Path.Combine(_TemporaryFolderPath.FullPath, item.OriginImageFileName)
                    Dim exportFilePath As String = System.IO.Path.Combine(outputPath, item.GetExportFileName)

                    If System.IO.File.Exists(originFilePath) = True Then
                        System.IO.File.Copy(originFilePath, exportFilePath, True)
                    End If
                ElseIf item.ToolMode = GlobalModule.ToolMode.InstrumentationDiagram AndAlso item.OriginImageFileName <> "" Then
                    '計装図・・・
                    Dim originFilePath As String = System.IO.Path.Combine(_TemporaryFolderPath.FullPath, item.OriginImageFileName)
                    Dim exportFilePath As String = System.IO.Path.Combine(outputPath, item.GetExportFileName)

                    If System.IO.File.Exists(originFilePath) = True Then
                        System.IO.File.Copy(originFilePath, exportFilePath, True)
                    End If
                End If
            Next

            ' If the user answers Yes, the destination folder is opened; a failure to open it is
            ' ignored and the export still counts as successful.
            If MessageBox.Show(res.GetString("D0001M0146"), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                'エクスプローラを開く
                Try
                    System.Diagnostics.Process.Start(outputPath)
                Catch ex As Exception

                End Try

            End If

            '成功！
            Result = True

        Catch ex As Exception
            ' Any I/O failure during checking or copying is shown as its message, and the method
            ' returns False.
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try


        Return Result
    End Function

    ''' <summary>
    ''' Each item is disposed but stays in items; this does nothing once the collection itself is
    ''' disposed.
    ''' </summary>
    Public Sub DisposeItems()
        If disposed = False Then
            For Each item As BackGroundObject In items
                item.Dispose()
            Next
        End If
    End Sub

    ''' <summary>
    ''' 使用されていない（=コレクション内のオブジェクトが0となっている）画像を削除する
    ''' </summary>
    Public Sub DeleteUnusedImages()
        ' Pass one deletes the file of each item judged unused and records the file names of the
        ' rest; pass two deletes every file in the temporary folder that is not recorded.
        Dim usedImageList As New List(Of String)
        For Each item As BackGroundObject In items
            Dim bp As BackGroundObject = DirectCast(item, BackGroundObject)
            Dim isUnused As Boolean = False
            ' A tubing-system item is kept only if its system exists and its floor still fits. For
            ' a single-floor system FloorKey must be 0, so FloorKey 2 there counts as unused.
            ' Otherwise the floor must exist, or be 0 when the system has no floors.
            If bp.ToolMode = GlobalModule.ToolMode.TubingSystem Then
                If MyBase.Document.TubingSystems.Contains(bp.SystemKey) = True Then
                    Dim ts As TubingSystem = MyBase.Document.TubingSystems(bp.SystemKey)
                    If ts.FloorStructure = FloorStructureKey.Single Then
                        If bp.FloorKey = 0 Then
                            isUnused = False
                        Else
                            '階が一つの時に0以外の階はおかしい
                            isUnused = True
                        End If
                    Else
                        If ts.Floors.Contains(bp.FloorKey) = True Then
                            isUnused = False
                        Else
                            If bp.FloorKey = 0 AndAlso ts.Floors.Count = 0 Then
                                isUnused = False
                            Else
                                isUnused = True
                            End If
                        End If
                    End If
                Else
                    isUnused = True
                End If
            ElseIf bp.ToolMode = GlobalModule.ToolMode.InstrumentationDiagram Then
                ' An instrumentation-diagram item is unused when no diagram in the document has a
                ' Key equal to its SystemKey; items in any other tool mode are always kept.
                If (From checkItem As InstrumentDiagram In MyBase.Document.InstDiaglams Where checkItem.Key = bp.SystemKey).Any = False Then
                    ' 対応する計装図が見つからない
                    isUnused = True
                End If
            End If

            If isUnused Then
                Dim filePath As String = System.IO.Path.Combine(TemporaryFolderPath.FullPath, bp.OriginImageFileName)
                If System.IO.File.Exists(filePath) = True Then
                    System.IO.File.Delete(filePath)
                End If
                Continue For
            End If
            ' A kept item's name is recorded even when its file is missing, so a file with that
            ' name is not deleted in pass two.
            usedImageList.Add(bp.OriginImageFileName)
        Next

        Try
            ' Pass two also deletes files that no item refers to; any failure here is swallowed,
            ' so cleanup can stop partway without an error.
            Dim createImagePaths() As String = System.IO.Directory.GetFiles(TemporaryFolderPath.FullPath)
            For Each cip As String In createImagePaths
                If usedImageList.Contains(System.IO.Path.GetFileName(cip)) = False Then
                    System.IO.File.Delete(cip)
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the first item matching all three keys, or Nothing, so callers must check for
    ''' Nothing.
    ''' </summary>
    Public Function GetItem(toolMode As ToolMode, systemKey As Integer, floorKey As Integer) As BackGroundObject
        For Each BgObj As BackGroundObject In Me
            If BgObj.ToolMode = toolMode AndAlso BgObj.SystemKey = systemKey AndAlso BgObj.FloorKey = floorKey Then
                Return BgObj
            End If
        Next
        Return Nothing

    End Function

End Class
