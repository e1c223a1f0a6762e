' Creates uniquely named temporary files and folders on disk and deletes them when they are
' disposed. A TemporaryFiles collection builds each TemporaryFile through CreateItem with its next
' key, and the item's constructor creates the file or folder at once, under the system temp path
' or inside a parent entry of folder type. Names come from a prefix plus a counter, or from a
' random name, and are retried until one can be created that did not exist. An empty FullPath
' means creation failed. Disposing the collection disposes every item, which removes its file, or
' its folder with all its contents.
Imports System
Imports System.IO
Imports Belnedex.DrawingObjects

Public Class TemporaryFile : Inherits CountKeyObjectItemBase(Of TemporaryFiles, TemporaryFile)

    '=========================================================================
    '  定数
    '=========================================================================
    Protected Const createTryCount As Integer = 1024

    '=========================================================================
    '  変数
    '=========================================================================
    Protected _type As TemporaryType = 0
    Protected _fullPath As String = ""

    '=========================================================================
    '  構築/消去
    '=========================================================================
    Public Sub New(ByVal ownerCollection As TemporaryFiles, ByVal key As Integer, ByVal type As TemporaryType, ByVal parentFolder As TemporaryFile, ByVal namePrefix As String)
        MyBase.New(ownerCollection, key)
        _type = type

        ' A parent that is a file cannot hold entries, so it is dropped and the system temp folder
        ' is used instead.
        If parentFolder IsNot Nothing AndAlso parentFolder.Type <> TemporaryType.Folder Then
            parentFolder = Nothing
        End If

        If type = TemporaryType.File Then
            _fullPath = CreateTempFile(parentFolder, namePrefix)
        Else
            _fullPath = CreateTempFolder(parentFolder, namePrefix)
        End If
    End Sub

    Public Overrides Sub Dispose()

        If Not _disposed Then
            ' An empty path means creation failed, so there is nothing on disk to remove.
            If _fullPath.Length Then
                Try
                    If _type = TemporaryType.File Then
                        File.Delete(_fullPath)
                    Else
                        ' Recursive delete, so files created inside this folder by child entries
                        ' are removed with it.
                        Directory.Delete(_fullPath, True)
                    End If
                Catch
                End Try

                ' Cleared so FullPath reports "" once the entry is gone.
                _fullPath = ""
            End If

            MyBase.Dispose()
        End If
    End Sub

    '=========================================================================
    '  メソッド
    '=========================================================================
    Protected Overridable Function CreateTempFile(ByVal parentFolder As TemporaryFile, ByVal namePrefix As String) As String
        Dim tempPath As String = ""

        ' With no parent and no prefix, GetTempFileName both picks the name and creates the empty
        ' file in one call; failure leaves "".
        If parentFolder Is Nothing AndAlso namePrefix.Length = 0 Then
            Try
                tempPath = System.IO.Path.GetTempFileName()
            Catch
                tempPath = ""
            End Try
        Else
            Dim folder As String = Nothing
            If parentFolder Is Nothing Then
                folder = System.IO.Path.GetTempPath()
            Else
                folder = parentFolder.FullPath
            End If

            Dim filename As String = Nothing
            Dim num As Integer = 1

            Dim fileStream As FileStream = Nothing

            Do
                If namePrefix.Length = 0 Then
                    filename = Path.GetFileNameWithoutExtension(Path.GetRandomFileName()) & ".tmp"
                Else
                    filename = namePrefix & num.ToString() & ".tmp"
                End If

                tempPath = Path.Combine(folder, filename)

                Try
                    ' CreateNew fails if the name already exists, so a successful open both claims
                    ' the name and creates the file.
                    fileStream = File.Open(tempPath, FileMode.CreateNew)
                Catch
                    fileStream = Nothing
                    ' Reset so that running out of attempts returns "" rather than the last name
                    ' tried.
                    tempPath = ""
                End Try

                num += 1
            Loop While fileStream Is Nothing AndAlso num <= createTryCount

            If fileStream IsNot Nothing Then
                ' The stream is only used to create the file; closing it leaves an empty file for
                ' the caller to open later.
                fileStream.Close()
            End If
        End If

        Return tempPath
    End Function

    Protected Overridable Function CreateTempFolder(ByVal parentFolder As TemporaryFile, ByVal namePrefix As String) As String
        Dim tempPath As String = ""

        Dim folder As String = Nothing
        If parentFolder Is Nothing Then
            folder = Path.GetTempPath()
        Else
            folder = parentFolder.FullPath
        End If

        Dim filename As String = Nothing
        Dim num As Integer = 1

        Dim dirInfo As DirectoryInfo = Nothing

        Do
            If namePrefix.Length = 0 Then
                filename = Path.GetFileNameWithoutExtension(Path.GetRandomFileName())
            Else
                filename = namePrefix & num.ToString()
            End If

            tempPath = Path.Combine(folder, filename)

            Try
                ' An existing folder leaves dirInfo as Nothing, so the loop moves on to the next
                ' name.
                If Not Directory.Exists(tempPath) Then
                    dirInfo = Directory.CreateDirectory(tempPath)
                End If
            Catch
                dirInfo = Nothing
                tempPath = ""
            End Try

            num += 1
        Loop While dirInfo Is Nothing AndAlso num <= createTryCount

        If dirInfo Is Nothing Then
            ' Covers the case where every candidate already existed and tempPath still holds the
            ' last name tried.
            tempPath = ""
        End If

        Return tempPath
    End Function

    '=========================================================================
    '  プロパティ
    '=========================================================================
    Public ReadOnly Property Type() As TemporaryType
        Get
            Return _type
        End Get
    End Property
    Public ReadOnly Property FullPath() As String
        Get
            Return _fullPath
        End Get
    End Property

End Class

Public Class TemporaryFiles : Inherits CountKeyCollectionBase(Of TemporaryFiles, TemporaryFile)

#Region "データ登録"
    Public Function AddFile() As TemporaryFile
        Return Add(TemporaryType.File, Nothing, "")
    End Function

    Public Function AddFile(ByVal namePrefix As String) As TemporaryFile
        Return Add(TemporaryType.File, Nothing, namePrefix)
    End Function

    Public Function AddFile(ByVal parentFolder As TemporaryFile, ByVal namePrefix As String) As TemporaryFile
        Return Add(TemporaryType.File, parentFolder, namePrefix)
    End Function

    Public Function AddFolder() As TemporaryFile
        Return Add(TemporaryType.Folder, Nothing, "")
    End Function

    Public Function AddFolder(ByVal namePrefix As String) As TemporaryFile
        Return Add(TemporaryType.Folder, Nothing, namePrefix)
    End Function

    Public Overloads Function Add(ByVal Type As TemporaryType, ByVal parentFolder As TemporaryFile, ByVal namePrefix As String) As TemporaryFile
        ' The key comes from the collection's _newKey, and the file or folder exists on disk
        ' before the item is added.
        Dim newItem As TemporaryFile = CreateItem(_newKey, Type, parentFolder, namePrefix)
        Add(newItem)
        Return newItem
    End Function

    ''' <summary>
    ''' Base factory path; without arguments it yields a plain temp file in the system temp folder.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return CreateItem(key, TemporaryType.File, Nothing, "")
    End Function

    Protected Overloads Function CreateItem(ByVal key As Integer, ByVal Type As TemporaryType, ByVal parentFolder As TemporaryFile, ByVal namePrefix As String) As TemporaryFile
        Return New TemporaryFile(Me, key, Type, parentFolder, namePrefix)
    End Function

#End Region

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ' Each item is disposed first so its file or folder is deleted before the base collection
        ' releases its items.
        For Each dataItem As TemporaryFile In Me
            dataItem.Dispose()
        Next

        MyBase.Dispose(disposing)
    End Sub
End Class
