' Wraps the Windows Forms clipboard in shared helpers that keep clipboard exceptions from reaching
' callers. A failed read falls back to False, to an empty string, or to the default value of the
' requested type. A failed write shows a warning box instead of throwing. Every write goes through
' the array overload of SetData, which places optional text and each data object into one
' DataObject. Data stored that way is keyed by its runtime type, and that is what Contains(Type)
' and GetData(Of T) later look up.
Imports System.Windows.Forms

''' <summary>
''' クリップボード関連の処理をまとめたユーティリティ クラス
''' </summary>
Friend Class SdoClipboard

    ''' <summary>
    ''' クリップボードにテキストが格納されている場合、True を返します。
    ''' </summary>
    ''' <returns>格納されている場合、True / その他、False</returns>
    Public Shared Function ContainsText() As Boolean
        Dim result As Boolean = False
        Try
            If Clipboard.ContainsText Then
                ' Text of zero length counts as no text, so a clipboard holding an empty string
                ' gives False.
                If Clipboard.GetText.Length > 0 Then
                    result = True
                End If
            End If
        Catch ex As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' クリップボードに指定された型のデータが格納されている場合、True を返します。
    ''' </summary>
    ''' <param name="dataType">格納されているか調べる型を表す、Type</param>
    ''' <returns>格納されている場合、True / その他、False</returns>
    Public Shared Function Contains(ByVal dataType As Type) As Boolean
        Dim result As Boolean = False
        Try
            Dim data As IDataObject = Clipboard.GetDataObject()
            ' GetDataObject can return Nothing, so that case is checked before asking for the
            ' format.
            If data IsNot Nothing AndAlso data.GetDataPresent(dataType) Then
                result = True
            End If
        Catch ex As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' クリップボードにデータ、または書式設定されたデータを取得します。
    ''' </summary>
    ''' <returns>取得した書式設定されたデータ</returns>
    Public Shared Function GetText() As String
        Dim result As String = ""
        Try
            result = Clipboard.GetText()
        Catch ex As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' クリップボードにデータ、または書式設定されたデータを取得します。
    ''' </summary>
    ''' <typeparam name="T">型</typeparam>
    ''' <returns>取得した書式設定されたデータ</returns>
    Public Shared Function GetData(Of T)() As T
        Dim result As T = Nothing
        Try
            Dim data As IDataObject = Clipboard.GetDataObject()
            If data IsNot Nothing Then
                ' When the format is absent, GetData gives Nothing, and CType turns that into the
                ' default of T: Nothing for reference types, zero for numeric types.
                result = CType(data.GetData(GetType(T)), T)
            End If
        Catch ex As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' テキスト データをクリップボードに設定します。
    ''' </summary>
    ''' <param name="text">クリップボードに設定するテキスト</param>
    Public Shared Sub SetText(ByVal text As String)
        ' Only text is placed; no data objects go with it.
        SetData(text, Nothing)
    End Sub

    ''' <summary>
    ''' 1 件のデータをクリップボードに書式なしで設定します。
    ''' </summary>
    ''' <param name="text">クリップボードに設定するテキスト</param>
    ''' <param name="data">クリップボードに設定するデータ</param>
    Public Shared Sub SetData(ByVal text As String, ByVal data As Object)
        ' Wraps the single object in a one-element array so that both overloads share one write
        ' path.
        SetData(text, New Object() {data})
    End Sub

    ''' <summary>
    ''' 複数件のデータをクリップボードに書式なしで設定します。
    ''' </summary>
    ''' <param name="text">クリップボードに設定するテキスト</param>
    ''' <param name="datas">クリップボードに設定する複数件のデータ</param>
    Public Shared Sub SetData(ByVal text As String, ByVal datas() As Object)
        Dim result As Boolean = True
        Try
            Dim data As New DataObject()
            If text IsNot Nothing Then
                data.SetText(text)
            End If
            If datas IsNot Nothing Then
                For Each dataObj As Object In datas
                    ' DataObject.SetData with a single argument stores the object under its own
                    ' type as the format, which is why readers later ask by Type.
                    data.SetData(dataObj)
                Next
            End If
            ' Passing True keeps the data on the clipboard after the application exits.
            Clipboard.SetDataObject(data, True)
        Catch ex As Exception
            result = False
        End Try

        ' The message is shown after the Try block, for any exception raised while building or
        ' placing the data.
        If result = False Then
            MessageBox.Show("クリップボードにデータを設定できませんでした。" & Environment.NewLine & "作業を再度行ってください。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

End Class
