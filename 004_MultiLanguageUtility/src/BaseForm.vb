Public Class BaseForm
    Inherits Form


    ''' <summary>
    ''' リソースの取得できない項目に設定する値。
    ''' </summary>
    Public Const RESOURCE_VALUE_NONE As String = "----"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' 言語リソースを切り替えます。
    ''' </summary>
    Protected Sub setResource(ByVal languageName As String)
        ' Texts already on screen change only after initializeWindow or initializeControl runs
        ' again.
        Dim eval As ResourceUtility.LanguageResources
        eval = ResourceUtility.GetInstance().ConvertStringToResourceEnum(languageName)
        ResourceUtility.GetInstance().LoadLanguageResource(eval)
    End Sub

    ''' <summary>
    ''' 言語リソースファイルを更新します。
    ''' </summary>
    Protected Sub writeLanguageFile()
        ResourceUtility.GetInstance().WriteLanguageFile("")
    End Sub

    ''' <summary>
    ''' ソースコード作成のため、言語リソースファイルを開きます。
    ''' </summary>
    Protected Function readLanguageFile() As String
        Return ResourceUtility.GetInstance().ReadLanguageFile("")
    End Function


    ''' <summary>
    ''' Resourceから文字列を取得します。
    ''' </summary>
    ''' <param name="id">ID</param>
    ''' <returns>読み込まれた文字列。</returns>
    Protected Function getString(ByVal id As String) As String
        Dim tmp As String

        ' An empty or missing tag yields an empty string, which callers treat as a signal to leave
        ' the element's text alone.
        If String.IsNullOrEmpty(id) Then
            Return String.Empty
        End If

        tmp = ResourceUtility.GetInstance().GetString(id)

        ' A tag with no resource yields the "----" marker rather than an empty string, so that
        ' element shows "----" instead of keeping its designer text.
        If String.IsNullOrEmpty(tmp) Then
            Return RESOURCE_VALUE_NONE
        Else
            Return tmp
        End If
    End Function


#Region "初期化"

    ''' <summary>
    ''' フォーム内の全てのコントロールにResourceの値を設定します。
    ''' 対象コントロールは、Control.Tagに対象のResourceのIDを設定する必要があり
    ''' ます。
    ''' </summary>
    Protected Sub initializeWindow(ByVal container As Control)
        ' Any exception ends the whole walk, so controls after the failing one keep their previous
        ' text.
        Try
            initializeControl(container)

            For Each control As Control In container.Controls
                initializeControl(control)
                If control.Controls.Count > 0 Then
                    ' The child is initialized in the loop and again at the start of the nested
                    ' call, with the same string both times.
                    initializeWindow(control)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' コントロールにResourceの値を設定します。
    ''' 対象コントロールは、Control.Tagに対象のResourceのIDを設定する必要があり
    ''' ます。
    ''' </summary>
    Public Sub initializeControl(ByVal ctrl As Object)
        Dim str As String = getString(ctrl.Tag)

        ' Strip items are visited even when the strip itself has no tag; each item is filtered by
        ' its own tag.
        If TypeOf ctrl Is ToolStrip Then
            For Each item In ctrl.Items
                initializeToolStripItem(item)
            Next
        End If

        If Not String.IsNullOrEmpty(str) Then
            If TypeOf ctrl Is Form Then
                setControl(CType(ctrl, Form), str)
            ElseIf TypeOf ctrl Is Label Then
                setControl(CType(ctrl, Label), str)
            ElseIf TypeOf ctrl Is Button Then
                setControl(CType(ctrl, Button), str)
            ElseIf TypeOf ctrl Is Control Then
                setControl(CType(ctrl, Control), str)
            End If
        End If
    End Sub

    Private Sub setControl(ByVal ctrl As Form, ByVal text As String)
        ctrl.Text = text
    End Sub

    Private Sub setControl(ByVal ctrl As Label, ByVal text As String)
        ctrl.Text = text
    End Sub

    Private Sub setControl(ByVal ctrl As Button, ByVal text As String)
        ctrl.Text = text
    End Sub


    Private Sub setControl(ByVal ctrl As Control, ByVal text As String)
        ' A NumericUpDown's Text is its displayed value, so a resource string must not be written
        ' there.
        If TypeOf ctrl Is NumericUpDown Then
            Return
        Else
            ctrl.Text = text
        End If
    End Sub

#End Region


#Region "ToolStripItem"

    Private Sub initializeToolStripItem(ByVal item As Object)
        If TypeOf item Is ToolStripButton Then
            setControl(CType(item, ToolStripButton))
        End If

        If TypeOf item Is ToolStripDropDownButton Then
            setControl(CType(item, ToolStripDropDownButton))
        End If

        If TypeOf item Is ToolStripLabel Then
            setControl(CType(item, ToolStripLabel))
        End If
    End Sub

    Private Sub setControl(ByVal item As ToolStripButton)
        Dim str As String = getString(CType(item.Tag, String))

        If String.IsNullOrEmpty(str) Then
            Return
        End If

        item.Text = str
    End Sub

    Private Sub setControl(ByVal item As ToolStripDropDownButton)
        Dim str As String = getString(CType(item.Tag, String))

        ' Only an untagged button returns here, since getString turns a missing resource into
        ' "----".
        If String.IsNullOrEmpty(str) Then
            Return
        End If

        item.Text = str

        ' Menu items are translated only when the drop-down button itself carries a tag.
        For Each i In item.DropDownItems
            If TypeOf i Is ToolStripMenuItem Then
                i.Text = getString(i.Tag)
            End If
        Next
    End Sub

    Private Sub setControl(ByVal item As ToolStripLabel)
        Dim str As String = getString(CType(item.Tag, String))

        If String.IsNullOrEmpty(str) Then
            Return
        End If

        item.Text = str
    End Sub

#End Region

#Region "Closing a modal form after the click"

    ' Mono raises the close events of a modal form as soon as its DialogResult is set, so a
    ' button with a DialogResult closes the form before its Click handlers run. Windows closes
    ' the form when the message is done: such a close is held until then here, as there.
    Private _heldResult As DialogResult = DialogResult.None
    Private _holding As Boolean = False
    Private _closingHeld As Boolean = False

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not _closingHeld AndAlso Modal AndAlso DialogResult <> DialogResult.None AndAlso
            New Diagnostics.StackTrace().GetFrames().Any(Function(f) f.GetMethod().DeclaringType Is GetType(Form) AndAlso f.GetMethod().Name = "set_DialogResult") Then
            If _heldResult = DialogResult.None Then BeginInvoke(New MethodInvoker(AddressOf CloseHeld))
            _heldResult = DialogResult
            _holding = True
            e.Cancel = True
            Return
        End If
        ' Closed another way meanwhile (Close in the same Click): the result set stays, as there.
        If _heldResult <> DialogResult.None AndAlso DialogResult = DialogResult.None Then
            DialogResult = _heldResult
        End If
        _heldResult = DialogResult.None
        MyBase.OnClosing(e)
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If _holding Then
            _holding = False
            Return
        End If
        MyBase.OnFormClosing(e)
    End Sub

    Private Sub CloseHeld()
        Dim result As DialogResult = _heldResult
        _heldResult = DialogResult.None
        If result = DialogResult.None OrElse IsDisposed OrElse Not Modal Then
            Return
        End If
        _closingHeld = True
        Try
            DialogResult = result
        Finally
            _closingHeld = False
        End Try
    End Sub

#End Region

End Class
