' Supplies shared behaviour for the property dialogs: hiding the icon and taskbar entry, restoring
' a saved size for resizable forms, and wiring input helpers onto every child control. Call
' InitializeForm before the form loads, because the Load handler uses the size captured there as
' the minimum size. On load, handlers are attached recursively through the whole control tree, and
' panels and combo boxes are recoloured unless the dialog keeps its designed colours. On close,
' the same tree is walked again to detach the handlers.
Option Strict On
Imports System.Windows.Forms

Public Class DialogBaseBase : Inherits MultiLanguageUtility.BaseForm

    Protected _idlgArgs As IDialogArgs = Nothing
    Protected _adoc As Document = Nothing
    ''' <summary>The document the property dialogs work on; shared by every dialog.</summary>
    Public Shared CurrentDocument As Document = Nothing

    ''' <summary>
    ''' When True, the dialog keeps its designer colours and the Load handler does not recolour the
    ''' form, panels or combo boxes.
    ''' </summary>
    Protected _colorDesigned As Boolean = False

#Region "Constructor"
    Sub New()
        DisableIcon()
    End Sub

    ''' <summary>
    ''' Takes the active document from the dialog arguments, so idlgArgs must not be Nothing.
    ''' </summary>
    Sub New(ByVal idlgArgs As IDialogArgs)
        _idlgArgs = idlgArgs
        _adoc = idlgArgs.ActiveDocument
        DisableIcon()
    End Sub

    Sub New(ByVal idlgArgs As IDialogArgs, Optional ByVal colorDesigned As Boolean = False)
        _idlgArgs = idlgArgs
        _adoc = idlgArgs.ActiveDocument
        _colorDesigned = colorDesigned
        DisableIcon()
    End Sub
#End Region

    Private Sub DisableIcon()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
    End Sub

#Region "アクション"

    ''' <summary>
    ''' Walks the control tree depth-first, so controls nested inside panels or group boxes are also
    ''' covered.
    ''' </summary>
    Private Sub AddHandlerControl(ctr As Control)
        'テキストボックスに対しては、フォーカスを取得した時に全選択するイベントを登録
        If TypeOf (ctr) Is TextBox OrElse TypeOf (ctr) Is NumericUpDown Then
            AddHandler ctr.GotFocus, AddressOf ControlEnter
            If TypeOf (ctr) Is NumericUpDown Then
                AddHandler ctr.Click, AddressOf ControlEnter
                AddHandler ctr.MouseWheel, AddressOf NumericUD_Mousewheel
            End If
        ElseIf TypeOf (ctr) Is Panel Then
            If _colorDesigned = False Then
                ctr.BackColor = SpgDrawingConfig.DialogFormColor
            End If
        ElseIf TypeOf (ctr) Is ComboBox Then
            If _colorDesigned = False Then
                ctr.BackColor = SystemColors.Window
            End If
        End If

        For Each c As Control In ctr.Controls
            AddHandlerControl(c)
        Next
    End Sub

    ''' <summary>
    ''' Mirrors AddHandlerControl so that each handler attached on load is detached on close.
    ''' </summary>
    Private Sub RemoveHandlerControl(ctr As Control)
        If TypeOf (ctr) Is TextBox OrElse TypeOf (ctr) Is NumericUpDown Then
            RemoveHandler ctr.GotFocus, AddressOf ControlEnter
            RemoveHandler ctr.Click, AddressOf ControlEnter
            If TypeOf (ctr) Is NumericUpDown Then
                RemoveHandler ctr.MouseWheel, AddressOf NumericUD_Mousewheel
            End If
        End If

        For Each c As Control In ctr.Controls
            RemoveHandlerControl(c)
        Next
    End Sub

    Public Sub ControlEnter(ByVal sender As Object, ByVal e As EventArgs)
        Dim tbx = TryCast(sender, TextBox)
        If tbx IsNot Nothing Then
            If tbx.Enabled = True AndAlso tbx.ReadOnly = False Then
                tbx.SelectAll()
            End If
        Else
            Dim nud = TryCast(sender, NumericUpDown)
            If nud IsNot Nothing Then
                If nud.Enabled = True AndAlso nud.ReadOnly = False Then
                    ' Selecting from 0 with Integer.MaxValue as the length selects all the text,
                    ' whatever its length.
                    nud.Select(0, Integer.MaxValue)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves exactly one step per event, whatever the size of Delta: a Delta of 120 or 360 gives
    ''' one UpButton, and -240 gives one DownButton. Setting Handled stops the default wheel
    ''' handling from applying its own steps as well.
    ''' </summary>
    Public Sub NumericUD_Mousewheel(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim ee = TryCast(e, HandledMouseEventArgs)
        If ee IsNot Nothing Then
            Dim nud As NumericUpDown = DirectCast(sender, NumericUpDown)
            If ee.Delta > 0 Then
                nud.UpButton()
            ElseIf ee.Delta < 0 Then
                nud.DownButton()
            End If
            ee.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' An empty box becomes 0 and unparsable text reverts to the current Value. A number outside
    ''' the range is clamped, so with a Maximum of 100, typing 150 gives 100.
    ''' </summary>
    Public Sub NumericUD_Leave(ByVal sender As Object, ByVal e As EventArgs)

        Dim nud As NumericUpDown = DirectCast(sender, NumericUpDown)

        If nud.Text Is Nothing OrElse nud.Text.Length = 0 Then
            nud.Text = CStr(0)
        End If

        Dim dVal As Decimal = 0D
        If System.Decimal.TryParse(nud.Text, dVal) = True Then
            If dVal <> nud.Value Then
                ' Reading Value takes typed text into the box's range on Windows, not on Mono.
                nud.Value = Math.Min(Math.Max(dVal, nud.Minimum), nud.Maximum)
            End If
        Else
            nud.Text = CStr(nud.Value)
        End If

    End Sub

#End Region

    Private _saveSize As Size = Nothing
    ''' <summary>
    ''' The size is captured before any saved size is applied, so the designer size becomes the
    ''' minimum. The saved-size path dereferences _idlgArgs, so sizable forms need a constructor
    ''' that was given dialog arguments.
    ''' </summary>
    Public Sub InitializeForm()
        _saveSize = New Size(Me.Size.Width, Me.Size.Height)
        If MyBase.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable OrElse MyBase.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow Then
            Me.Size = Me._idlgArgs.AppConfig.GetFormSize(DirectCast(Me, MultiLanguageUtility.BaseForm))
            Me._idlgArgs.AppConfig.SetFormPosInScreen(DirectCast(Me, MultiLanguageUtility.BaseForm))
        End If
    End Sub

    Private Sub this_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' If InitializeForm was not called, _saveSize is still an empty Size, so there is no
        ' minimum size.
        MyBase.MinimumSize = _saveSize

        AddHandlerControl(Me)

        If _colorDesigned = False Then
            Me.BackColor = SpgDrawingConfig.DialogFormColor
        End If

        MyBase.MaximizeBox = False
        MyBase.MinimizeBox = False

    End Sub

    Private Sub this_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        RemoveHandlerControl(Me)

    End Sub

End Class
