' Dialog that, when constructed, stores the root's active document and builds a print-item edit
' wrapper from the same root.
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model

Public Class InstrumentationDialog
    Inherits DialogBase

    Private WithEvents _sdoPage As SdoPage = Nothing

    Private _doc As VALVIRIO.SystemDrawing.Model.Document = Nothing

    Private WithEvents _sdoWrapper As PrintItemEditSdoWrapper = Nothing

    Public Sub New(root As Root)
        MyBase.New(root, False)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _doc = _root.ActiveDocument
        ' Assigning to a WithEvents field attaches any Handles-declared handlers to this wrapper's
        ' events.
        _sdoWrapper = New PrintItemEditSdoWrapper(root)
    End Sub

    Private Sub _saveButton_Click(sender As Object, e As EventArgs) Handles _saveButton.Click

    End Sub
End Class
