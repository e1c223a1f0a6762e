''' <summary>
''' AHU 之相關影像圖片
''' </summary>
<Serializable()>
Public Class AHUImages2
    Implements IDisposable

#Region "Fields"

    ''' <summary>
    ''' Document whose tubing systems' indoor units name their AHU images through AhuImageName;
    ''' SeveCheck compares files against these names.
    ''' </summary>
    Private _doc As Document = Nothing
    Protected _tempFolder As TemporaryFile = Nothing
#End Region

    Public Sub New(document As Document)
        _doc = document
        ' Each instance gets its own temporary folder from the document's TemporaryFiles.
        _tempFolder = _doc.TemporaryFiles.AddFolder
    End Sub

    Public ReadOnly Property TempFolder() As TemporaryFile
        Get
            Return _tempFolder
        End Get
    End Property

    ''' <summary>
    ''' Scans every file in the temp folder and its subfolders, keeps files whose name equals some
    ''' indoor unit's AhuImageName, and deletes the rest. Returns True when at least one file is
    ''' kept. For example, with a.png and b.png present and one unit naming a.png, b.png is deleted
    ''' and the result is True. A missing or empty folder returns False.
    ''' </summary>
    Public Function SeveCheck() As Boolean
        Dim result As Boolean = False
        If _doc IsNot Nothing AndAlso _doc.TubingSystems IsNot Nothing Then
            If IO.Directory.Exists(_tempFolder.FullPath) Then
                Dim dirInfo As New IO.DirectoryInfo(_tempFolder.FullPath)
                Dim allFiles() As IO.FileInfo = dirInfo.GetFiles("*", IO.SearchOption.AllDirectories)

                Dim needDelFiles As New List(Of IO.FileInfo)
                For Each fInfo In allFiles
                    ' Only the file name is compared, so same-named files in different subfolders
                    ' are all kept.
                    Dim ImgName As String = IO.Path.GetFileName(fInfo.FullName)

                    Dim deleteFlag As Boolean = True
                    For Each tubingSystem In _doc.TubingSystems
                        If tubingSystem.IndoorUnits IsNot Nothing Then
                            If tubingSystem.IndoorUnits.Where(Function(iu As IndoorUnit) (iu.AhuImageName = ImgName)).Any Then
                                result = True
                                deleteFlag = False
                                ' This exits only the tubing-system loop; scanning moves on to the
                                ' next file.
                                Exit For
                            End If
                        End If
                    Next

                    If deleteFlag Then
                        needDelFiles.Add(fInfo)
                    End If

                Next

                If needDelFiles.Any Then
                    For Each needDelFile In needDelFiles
                        ' A file that cannot be deleted is skipped silently and stays in the
                        ' folder.
                        Try
                            IO.File.Delete(needDelFile.FullName)
                        Catch ex As Exception

                        End Try
                    Next
                End If
            End If
        End If

        Return result
    End Function

#Region "IDisposable Support"

    Private disposedValue As Boolean ' 偵測多餘的呼叫

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' The null check and the reset below let Dispose be called more than once.
        If _tempFolder IsNot Nothing Then
            _tempFolder.Dispose()
        End If

        _tempFolder = Nothing
    End Sub

#End Region

End Class
