' Extends the tree view so that DoubleClickAction decides whether a left-button double-click is
' passed on, limited to labels and images, swallowed, or turned into editing the selected node's
' label. WndProc intercepts the message before the base control sees it, and LabelOnly relies on a
' flag that the MouseMove handler refreshes from a hit test.
Imports System.Windows.Forms

Partial Public Class TreeViewEx

    ''' <summary>
    ''' Accept keeps the normal behaviour, LabelOnly allows double-click only over a label or image,
    ''' Cancel blocks it, and openTextEditSelectedNode opens the label editor of the selected node
    ''' instead.
    ''' </summary>
    Public Enum dblClickActions
        Accept
        LabelOnly
        Cancel
        openTextEditSelectedNode
    End Enum

    Private _DoubleClickAction As dblClickActions = TreeViewEx.dblClickActions.Accept
    Public Property DoubleClickAction() As dblClickActions
        Get
            Return _DoubleClickAction
        End Get
        Set(ByVal Value As dblClickActions)
            _DoubleClickAction = Value
        End Set
    End Property

    ''' <summary>
    ''' Set by TreeViewEx_MouseMove; it is true only while the pointer last moved over a node's
    ''' label or image.
    ''' </summary>
    Private _doubleClickAcceptFlag As Boolean = False

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' &H203 is the left-button double-click window message; returning without calling
        ' MyBase.WndProc keeps the base control from handling it.
        If m.Msg = &H203 Then

            If Me.DoubleClickAction = dblClickActions.Cancel Then
                m.Result = IntPtr.Zero
                Return
            End If

            ' The check uses the position from the last mouse move rather than from the click
            ' itself.
            If Me.DoubleClickAction = dblClickActions.LabelOnly AndAlso Not _doubleClickAcceptFlag Then
                m.Result = IntPtr.Zero
                Return
            End If

            If Me.DoubleClickAction = dblClickActions.openTextEditSelectedNode Then
                ' BeginEdit needs LabelEdit; without it the double-click is only blocked.
                If Me.SelectedNode IsNot Nothing AndAlso Me.LabelEdit Then
                    Me.SelectedNode.BeginEdit()
                End If
                m.Result = IntPtr.Zero
                Return
            End If

        End If

        MyBase.WndProc(m)
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub TreeViewEx_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        Dim testInfo = Me.HitTest(e.Location)

        If (testInfo.Location = TreeViewHitTestLocations.Label OrElse testInfo.Location = TreeViewHitTestLocations.Image) Then
            _doubleClickAcceptFlag = True
        Else
            _doubleClickAcceptFlag = False
        End If

    End Sub

End Class
