''' <summary>
''' A modal dialog for display and output options. The caller sets the six properties, shows the
''' form, and reads them back afterwards. On load, LoadData copies the properties into the check
''' boxes and the orientation combo. OK runs SaveData to write the controls back before closing with
''' an OK result, while Cancel closes without changing any property. The combo holds enum values,
''' and its Format handler turns each one into localized text.
''' </summary>
Public Class InstdiagDisplays
    Inherits DialogBase

    ''' <summary>
    ''' Both view flags start as True, so a caller that never sets them gets those boxes checked.
    ''' </summary>
    Private _ViewRemote As Boolean = True
    Public Property ViewRemote() As Boolean
        Set(ByVal Value As Boolean)
            _ViewRemote = Value
        End Set
        Get
            Return _ViewRemote
        End Get
    End Property

    Private _ViewABwire As Boolean = True
    Public Property ViewABwire() As Boolean
        Set(ByVal Value As Boolean)
            _ViewABwire = Value
        End Set
        Get
            Return _ViewABwire
        End Get
    End Property

    ''' <summary>
    ''' New Boolean yields False, so the three output flags start unchecked unless the caller sets
    ''' them before showing the dialog.
    ''' </summary>
    Private _OutLegend As New Boolean
    Public Property OutLegend() As Boolean
        Set(ByVal Value As Boolean)
            _OutLegend = Value
        End Set
        Get
            Return _OutLegend
        End Get
    End Property

    Private _OutUnitList As New Boolean
    Public Property OutUnitList() As Boolean
        Set(ByVal Value As Boolean)
            _OutUnitList = Value
        End Set
        Get
            Return _OutUnitList
        End Get
    End Property

    Private _OutFrame As New Boolean
    Public Property OutFrame() As Boolean
        Set(ByVal Value As Boolean)
            _OutFrame = Value
        End Set
        Get
            Return _OutFrame
        End Get
    End Property

    ''' <summary>
    ''' Landscape is the default orientation and the value that is kept when no combo item is
    ''' selected at OK time.
    ''' </summary>
    Private _Orientation As Belnedex.DrawingObjects.SdoPaperOrientations = Belnedex.DrawingObjects.SdoPaperOrientations.Landscape
    Public Property Orientation() As Belnedex.DrawingObjects.SdoPaperOrientations
        Set(ByVal Value As Belnedex.DrawingObjects.SdoPaperOrientations)
            _Orientation = Value
        End Set
        Get
            Return _Orientation
        End Get
    End Property

#Region "コンストラクタ"
    Public Sub New(ByVal root As Root)
        MyBase.New(root)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        Me.StartPosition = FormStartPosition.CenterScreen
        ' The root and its active document are kept so other members of the dialog can reach them
        ' after construction.
        _root = root
        _document = root.ActiveDocument

        ''フォントの設定
        SetFont(Me)

        ''文字列の設定
        MyBase.initializeWindow(Me)

    End Sub

    ''' <summary>
    ''' フォントの設定
    ''' </summary>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Private Sub SetFont(ByVal item As Control)
        ' One Arial 9 font instance is shared by every control. The method recurses into any
        ' control with children, so a check box inside a group box is reached too.
        Dim FontDataObj As New System.Drawing.Font("Arial", 9)
        Dim obj As Object
        For Each obj In item.Controls
            DirectCast(obj, Control).Font = FontDataObj
            If DirectCast(obj, Control).HasChildren Then
                SetFont(DirectCast(obj, Control))
            End If
        Next
    End Sub
#End Region


    '/********************************/'
    '/* ユーザー操作関数群           */'
    '/********************************/'


    ''' <summary>
    ''' ロード時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadData()
    End Sub

    Private Sub LoadData()
        Dim doc As Model.Document = _document

        _remoteCheck.Checked = ViewRemote
        _abCheck.Checked = ViewABwire

        ' The list is cleared first so that running LoadData again does not add duplicate entries.
        _orientationCombo.Items.Clear()
        _orientationCombo.Items.Add(Belnedex.DrawingObjects.SdoPaperOrientations.Landscape)
        _orientationCombo.Items.Add(Belnedex.DrawingObjects.SdoPaperOrientations.Portrait)
        ' Selection matches by value, so the stored enum picks the matching item. A value not in
        ' the list leaves nothing selected.
        _orientationCombo.SelectedItem = Orientation

        _legendCheck.Checked = OutLegend
        _unitlistCheck.Checked = OutUnitList
        _frameCheck.Checked = OutFrame

    End Sub

    Private Sub SaveData()
        ViewRemote = _remoteCheck.Checked
        ViewABwire = _abCheck.Checked
        ' Without a selection, the existing Orientation is kept.
        If _orientationCombo.SelectedItem IsNot Nothing Then
            ' The item is a boxed enum, converted through Integer back to SdoPaperOrientations.
            Orientation = CType(CInt(_orientationCombo.SelectedItem), Belnedex.DrawingObjects.SdoPaperOrientations)
        End If

        OutLegend = _legendCheck.Checked
        OutUnitList = _unitlistCheck.Checked
        OutFrame = _frameCheck.Checked
    End Sub

    Private Sub orientComboFormat(ByVal sender As Object, ByVal e As System.Windows.Forms.ListControlConvertEventArgs) Handles _orientationCombo.Format
        If Not e.ListItem Is Nothing Then
            ' Only Portrait and Landscape get localized text. Any other value keeps its default
            ' display string.
            Select Case CType(CInt(e.ListItem), Belnedex.DrawingObjects.SdoPaperOrientations)
                Case Belnedex.DrawingObjects.SdoPaperOrientations.Portrait
                    e.Value = getString("D0076F0024")
                Case Belnedex.DrawingObjects.SdoPaperOrientations.Landscape
                    e.Value = getString("D0076F0025")
            End Select
        End If
    End Sub

    Private Sub _okBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okBtn.Click
        ' The properties are updated only on this path, before the result is set and the form
        ' closes.
        SaveData()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub _cancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelBtn.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
