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
                Dim menuText As String = getString(i.Tag)
                If Not String.IsNullOrEmpty(menuText) Then i.Text = menuText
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
    ' button with a DialogResult closes the form before its Click handlers run, and a cancelled
    ' close sets the result back to None. Windows only keeps the result and checks it once the
    ' message is done, in the form's own modal loop (not in the loop of a message box or dialog
    ' the Click shows): the result the form then holds closes it, None keeps it open. Here Mono
    ' takes the close as raised already, so a set only keeps the result, and a timer checks it
    ' between the messages of the form's own loop, as there.
    Private Shared ReadOnly CloseRaised As Reflection.FieldInfo = GetType(Form).GetField("close_raised", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
    Private _holding As Boolean = False
    Private _loops As Integer = 0

    Private Shared Function MessageLoops() As Integer
        Return New Diagnostics.StackTrace().GetFrames().Count(Function(f) f.GetMethod().DeclaringType Is GetType(Application) AndAlso (f.GetMethod().Name = "RunLoop" OrElse f.GetMethod().Name = "DoEvents"))
    End Function

    Private Sub Hold(ByVal holding As Boolean)
        _holding = holding
        CloseRaised.SetValue(Me, holding)
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        If Modal AndAlso CloseRaised IsNot Nothing AndAlso Not CBool(CloseRaised.GetValue(Me)) Then
            DialogResult = DialogResult.None ' left from an earlier show: ShowDialog starts without one there
            _loops = MessageLoops()
            Hold(True)
            Dim check As New Timer With {.Interval = 10}
            AddHandler check.Tick, Sub()
                                       If IsDisposed OrElse Not Modal Then
                                           check.Dispose()
                                       ElseIf _holding AndAlso DialogResult <> DialogResult.None AndAlso MessageLoops() = _loops Then
                                           Hold(False)
                                           DialogResult = DialogResult
                                           If DialogResult = DialogResult.None Then Hold(True)
                                       End If
                                   End Sub
            check.Start()
        End If
        MyBase.OnShown(e)
    End Sub

    ' Close (and the title bar's close) raises the closing events at once, as there.
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = &H10 AndAlso _holding Then
            Hold(False)
            MyBase.WndProc(m)
            If Visible Then Hold(True)
            Return
        End If
        MyBase.WndProc(m)
    End Sub

    ' Hidden by its code, the form closes once its loop ends, with the events Mono raises then.
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        If _holding AndAlso Not Visible Then Hold(False)
        MyBase.OnVisibleChanged(e)
    End Sub

#End Region

End Class
