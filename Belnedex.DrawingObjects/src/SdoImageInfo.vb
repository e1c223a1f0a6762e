' Pairs a drawable Image with the bytes it was decoded from, so the image can be shown and later
' written out again unchanged. Width and Height are fixed when an instance is constructed. The
' shared factories decode bytes into an Image through CreateImage and keep those bytes as
' FileBytes. ToImageBytes falls back to PNG encoding only when no bytes are held. Serialize writes
' the image bytes behind a length prefix, and Deserialize reads them back from a start position
' passed by reference.
Imports System.Drawing
Imports System.IO
Imports Belnedex.DrawingObjects.Utilities

<Serializable> _
Public Class SdoImageInfo
    Implements IDisposable

#Region " メンバー変数の定義 "

    ''' <summary>表示用のImageオブジェクト</summary>
    Public Image As Image = Nothing

    ''' <summary>ファイルコピー用のBytes(Nothingならば出力時に自動生成)</summary>
    Public FileBytes() As Byte = Nothing

    ''' <summary>幅</summary>
    Private _width As Integer = 0

    ''' <summary>高さ</summary>
    Private _height As Integer = 0

    ''' <summary>既に解放されているかを示すフラグ</summary>
    Private _isDisposed As Boolean = False

#End Region

#Region " コンストラクタの定義 "

    ''' <summary>
    ''' オブジェクトを生成します。
    ''' </summary>
    ''' <param name="image">イメージ</param>
    Public Sub New(ByVal image As Image)
        Me.New(image, Nothing)
    End Sub


    ''' <summary>
    ''' オブジェクトを生成します。
    ''' </summary>
    ''' <param name="image">イメージ。nullはセットされません。</param>
    ''' <param name="fileBytes">ファイルByte型配列。nullはセットされません。</param>
    Public Sub New(ByVal image As Image, ByVal fileBytes() As Byte)
        Me.Image = image
        Me.FileBytes = fileBytes
        ' Width and Height are captured once, here. Assigning the public Image field later does
        ' not update them, and a Nothing image gives 0 × 0.
        _width = If(Me.Image IsNot Nothing, Me.Image.Width, 0)
        _height = If(Me.Image IsNot Nothing, Me.Image.Height, 0)
    End Sub

#End Region

#Region " デストラクタの定義 "

    ''' <summary>
    ''' このアプリケーションで使用したすべてのリソースを解放します。
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Only references are dropped, and Image.Dispose is not called. Import shares the same
        ' Image and array between instances, so disposing one instance leaves the other's image in
        ' place.
        If Me._isDisposed = False Then
            Me.Image = Nothing
            Me.FileBytes = Nothing
        End If
        Me._isDisposed = True
    End Sub

    ''' <summary>
    ''' このアプリケーションで使用したすべてのリソースを解放します。
    ''' </summary>
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region " 静的メソッドの定義 "

#End Region

#Region " メンバー関数の定義 "

    ''' <summary>
    ''' イメージの幅を取得します。
    ''' </summary>
    Public ReadOnly Property Width() As Integer
        Get
            Return Me._width
        End Get
    End Property

    ''' <summary>
    ''' イメージの高さを取得します。
    ''' </summary>
    Public ReadOnly Property Height() As Integer
        Get
            Return Me._height
        End Get
    End Property

    ''' <summary>
    ''' イメージのサイズを取得します。
    ''' </summary>
    Public ReadOnly Property Size() As Size
        Get
            Return New Size(Me.Width, Me.Height)
        End Get
    End Property

    ''' <summary>
    ''' Image型からByte型配列に変換します。ファイルインポートで生成した後はそのbytesプロパティを返します。
    ''' </summary>
    ''' <returns>['PNG']の規約に準拠したByte型配列</returns>
    ''' <remarks>
    ''' Image型をコピーする場合、PNGでしか出来ない透過情報のコピーはあきらめる。
    ''' ただし、PNGにされた後のコピーでは画像は完全にコピー出来る。
    ''' </remarks>
    Public Function ToImageBytes() As Byte()
        ' Held file bytes take priority, so an image that came from bytes is returned byte for
        ' byte. The result is Nothing when there are no bytes and no PNG encoding can be made.
        Dim bytes() As Byte = Me.FileBytes
        If bytes Is Nothing Then
            bytes = ToPngImageBytes(Me.Image)
        End If
        Return bytes
    End Function

    ''' <summary>
    ''' 他のインスタンスの内容をコピーします。
    ''' </summary>
    ''' <param name="source">コピー元オブジェクト</param>
    Public Sub Import(ByVal source As SdoImageInfo)
        ' The copy shares the source's Image and byte array instead of duplicating them.
        Me.Image = source.Image
        Me.FileBytes = source.FileBytes
        Me._width = source.Width
        Me._height = source.Height
    End Sub

    ''' <summary>
    ''' ファイルイメージを取得します。
    ''' </summary>
    ''' <param name="filePath">対象ファイルパス</param>
    ''' <returns>イメージ情報</returns>
    Public Shared Function FromFile(ByVal filePath As String) As SdoImageInfo
        Dim bytes() As Byte = Nothing
        Dim ex As Exception = Nothing
        ' Decoding is tried only after the read succeeds. An exception from either step is
        ' rethrown to the caller once both attempts are over.
        Try
            bytes = File.ReadAllBytes(filePath)
        Catch ex2 As System.Exception
            ex = ex2
        End Try
        Dim ret As SdoImageInfo = Nothing
        If ex Is Nothing Then
            Try
                ret = FromImageBytes(bytes)
            Catch ex3 As Exception
                ex = ex3
            End Try
        End If

        If ex IsNot Nothing Then Throw ex

        Return ret
    End Function

    ''' <summary>
    ''' 指定されたイメージをByte型配列に変換します。
    ''' </summary>
    ''' <param name="sourceImage">PNGにするイメージ</param>
    ''' <returns>['PNG']の規約に準拠したByte型配列</returns>
    Public Shared Function ToPngImageBytes(ByVal sourceImage As Image) As Byte()
        Dim ret() As Byte = Nothing

        If sourceImage IsNot Nothing Then
            Using ms As New MemoryStream
                Try
                    ' An encoding exception is swallowed here. The result is Nothing when nothing
                    ' was written to the stream.
                    sourceImage.Save(ms, Imaging.ImageFormat.Png)
                Catch ex As Exception
                    'saveに失敗する場合、保存されているstreamが不正であるためNothingのままにしておく
                End Try

                If ms.Length <> 0 Then ret = ms.ToArray
                ms.Close()
            End Using
        End If

        Return ret
    End Function


    ''' <summary>
    ''' イメージからイメージ情報を生成します。
    ''' </summary>
    ''' <param name="sourceImage">元となるイメージ</param>
    ''' <returns>イメージ情報</returns>
    ''' <remarks>
    ''' Image型をコピーする場合、PNGでしか出来ない透過情報のコピーはあきらめる
    ''' </remarks>
    Public Shared Function FromImage(ByVal sourceImage As Image) As SdoImageInfo
        ' The image is re-encoded as PNG and decoded again, so the result holds a new Image and
        ' PNG bytes rather than the source. A Nothing source gives an info with no image and size
        ' 0 × 0.
        Return FromImageBytes(ToPngImageBytes(sourceImage))
    End Function


    ''' <summary>
    ''' Byte型配列からIMageを生成します。
    ''' </summary>
    ''' <param name="imageBytes">'PNG'の規約に準拠したByte型配列</param>
    ''' <param name="startIndex">開始位置</param>
    ''' <param name="length">有効な長さ</param>
    ''' <returns>イメージ情報</returns>
    ''' <exception cref="System.ArgumentException"></exception>
    Public Shared Function FromImageBytes _
        (ByVal imageBytes() As Byte, ByVal startIndex As Integer, ByVal length As Integer) As SdoImageInfo
        Dim bytes(-1) As Byte
        Array.Resize(bytes, length)
        ' Array.Copy throws an ArgumentException when startIndex plus length runs past the end of
        ' imageBytes.
        Array.Copy(imageBytes, startIndex, bytes, 0, length)
        Return FromImageBytes(bytes)
    End Function

    ''' <summary>
    ''' IMageに変換します。
    ''' </summary>
    ''' <param name="imageBytes">['PNG']の規約に準拠したByte型配列</param>
    ''' <returns>イメージ情報</returns>
    Public Shared Function FromImageBytes(ByVal imageBytes() As Byte) As SdoImageInfo
        ' The given array itself becomes FileBytes, so later changes to it by the caller show
        ' through ToImageBytes.
        Return New SdoImageInfo(CreateImage(imageBytes), imageBytes)
    End Function

    ''' <summary>
    ''' 指定されたByte型配列からImageオブジェクトを取得します。
    ''' </summary>
    ''' <param name="imageBytes">['PNG']の規約に準拠したByte型配列</param>
    ''' <returns>イメージオブジェクト</returns>
    Public Shared Function CreateImage(ByVal imageBytes() As Byte) As Image
        Dim image As Image = Nothing
        ' A Nothing array returns Nothing without raising an error.
        If imageBytes IsNot Nothing Then

            Dim ms As MemoryStream = Nothing
            Dim exAfter As Exception = Nothing

            Try
                ms = New MemoryStream(imageBytes)
                image = Image.FromStream(ms)
            Catch ex2 As Exception
                exAfter = ex2
            End Try

            'Imageはストリームに依存するため、取得に失敗した場合のみ解放
            If exAfter IsNot Nothing AndAlso ms IsNot Nothing Then
                ms.Close()
                ms.Dispose()
            End If

            '例外が発生した場合、上位に通知する
            If exAfter IsNot Nothing Then Throw exAfter

        End If

        Return image
    End Function

    ''' <summary>
    ''' シリアライズされたそれに該当するクラスオブジェクトをバイト配列として返します。
    ''' </summary>
    ''' <param name="source">シリアライズ元イメージオブジェクト</param>
    ''' <returns>イメージオブジェクトのシリアライズ値</returns>
    Public Shared Function Serialize(ByVal source As SdoImageInfo) As Byte()
        Dim list As New List(Of Byte)
        If source Is Nothing OrElse source.Image Is Nothing Then
            ' A zero length prefix means no image, and Deserialize returns Nothing for any length
            ' of 0 or less.
            list.AddRange(BitConverter.GetBytes(0))
        Else
            Dim bytes() As Byte = source.ToImageBytes()
            list.AddRange(BitConverter.GetBytes(bytes.Length))
            list.AddRange(bytes)
        End If
        Return list.ToArray()
    End Function

    ''' <summary>
    ''' バイト配列からイメージオブジェクトを生成します。
    ''' </summary>
    ''' <param name="bytes">元となるバイト配列</param>
    ''' <param name="startIndex">バイト配列の位置</param>
    ''' <returns>生成されたイメージオブジェクト</returns>
    Public Shared Function Deserialize _
        (ByVal bytes() As Byte, ByRef startIndex As Integer) As SdoImageInfo
        Dim info As SdoImageInfo = Nothing
        ' The length prefix is read first and the image bytes start at the resulting startIndex.
        ' startIndex is then moved past those bytes so the caller can keep reading.
        Dim len As Integer = SerializeTools.ToInteger(bytes, startIndex)
        If 0 < len Then
            info = FromImageBytes(bytes, startIndex, len)
            startIndex += len
        End If
        Return info
    End Function

#End Region

End Class
