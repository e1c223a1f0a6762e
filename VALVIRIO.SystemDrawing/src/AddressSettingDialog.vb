' Lays out the address-setting dialog and runs its construction. Each constructor builds the
' designer layout, then calls InitializeForm, then applies localized captions. The root-only
' constructor also records the captions of the main window's system docking tabs, which
' GetSystemTabIndex later searches. The outdoor-unit constructor skips that list and passes the
' unit to Initialize instead. Dispose releases the designer components before the base dialog.
Imports VALVIRIO.SystemDrawing.Model

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AddressSettingDialog
    Inherits DialogBase
    Implements IAddressSettingDialog
#Region "Const"
    ''' <summary>
    ''' 空白
    ''' </summary>
    ''' <remarks></remarks>
    Const BrankTxt As String = "-"
#End Region
#Region "Field"
    ''' <summary>コントローラーの種類</summary>
    Protected _controllerType As ControllerTypeKeys = CType(-1, ControllerTypeKeys)
    ''' <summary>グリッドの列定義辞書</summary>
    Protected _cols As Dictionary(Of ColumnKeys, CellInformation) = Nothing
    ''' <summary>対象の室外機</summary>
    Private _outdoorUnit As OutdoorUnit = Nothing
    ''' <summary>対象の換気（システム換気）</summary>
    Private _ventilator As Ventilator = Nothing
    ''' <summary>対象の換気ERVキット</summary>
    Private _ervKit As ERVKit = Nothing
    ''' <summary>設定するアドレスのデータ</summary>
    Private _controllerAddressItems As ControllerAddressItems = Nothing
    ''' <summary>ダイアログの種類</summary>
    Private _dialogMode As DialogModeKeys = DialogModeKeys.None
    ''' <summary>値変更前に退避しておく辞書</summary>
    Private _preValueDic As New Dictionary(Of String, Object)
    ''' <summary>初期化処理中か</summary>
    Private _loading As Boolean = False
    ''' <summary>ダイアログに表示する制御対象データ</summary>
    Private _dataList As List(Of addresData)
    ''' <summary>ダイアログ上で制御対象室内機とされた一覧、unit値変更チェック時に使用</summary>
    Private _addedIu As List(Of IndoorUnit)
    ''' <summary>
    ''' システムタブのリスト
    ''' </summary>
    ''' <remarks></remarks>
    Private _systemTabTextList As List(Of String) = Nothing
    Private _controller As CentralControllerImage

    Private _canNotInputCellColor As System.Drawing.Color = Drawing.Color.PaleGoldenrod

    '' 2024/01/19 ↓中央制御アドレス範囲外追加時のカラム設定(IUタイプ) BCで添え字にあたるコード値を格納
    Private _centralAddressColumnIndex As Integer = -1
    Public Property isSystemAddressInput As Boolean = False

    '' 2024/01/19 ↑中央制御アドレス範囲外追加時のカラム設定(IUタイプ)
#End Region
    Public Sub New(ByVal root As Root)
        MyBase.New(root, False)

        '     この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '     InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.InitializeForm()
        Me.setMultiLanguage()
        Me._systemTabTextList = Me.GetSystemTabTextList(root)
    End Sub
    ''' <summary>
    ''' Copies each tab caption once, in tab order, so later changes to the docking tab are not
    ''' reflected in the list.
    ''' </summary>
    Private Function GetSystemTabTextList(ByVal root As Root) As List(Of String)
        Dim result As New List(Of String)()
        Dim dockTab As C1.Win.C1Command.C1DockingTab = root.MainWindow._systemC1DockingTab
        For Each page As C1.Win.C1Command.C1DockingTabPage In dockTab.TabPages
            result.Add(page.Text)
        Next
        Return result
    End Function
    ''' <summary>
    ''' Scans linearly and returns the position of the first matching caption. If nothing matches,
    ''' it returns the list's count, so with three tabs an unknown caption gives 3. The list is only
    ''' filled by the root-only constructor.
    ''' </summary>
    Public Function GetSystemTabIndex(ByVal tabText As String) As Integer
        Dim result As Integer = 0
        For Each itemText As String In Me._systemTabTextList
            If itemText = tabText Then
                Exit For
            End If
            result = result + 1
        Next
        Return result
    End Function

    Public Sub New(ByVal root As Root, ByVal outdoorUnit As OutdoorUnit)
        MyBase.New(root, False)

        '     この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '     InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.InitializeForm()
        Me.setMultiLanguage()
        Me.Initialize(outdoorUnit)
    End Sub
    ''' <summary>
    ''' Runs after InitializeComponent, so the designer's default caption is replaced by the string
    ''' looked up for key D0004F0000.
    ''' </summary>
    Private Sub setMultiLanguage()
        Me.initializeWindow(Me)
        Me.Text = Me.getString("D0004F0000")
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally ensures the base dialog is disposed even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddressSettingDialog))
        Me._okButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._autoAddressButton = New System.Windows.Forms.Button()
        Me._mainGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnDEBUG = New System.Windows.Forms.Button()
        CType(Me._mainGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._okButton.Location = New System.Drawing.Point(325, 363)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 2
        Me._okButton.Tag = "D0004F0002"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._cancelButton.Location = New System.Drawing.Point(406, 363)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 3
        Me._cancelButton.Tag = "D0004F0003"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_autoAddressButton
        '
        Me._autoAddressButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._autoAddressButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._autoAddressButton.Location = New System.Drawing.Point(10, 363)
        Me._autoAddressButton.Margin = New System.Windows.Forms.Padding(3, 3, 12, 3)
        Me._autoAddressButton.Name = "_autoAddressButton"
        Me._autoAddressButton.Size = New System.Drawing.Size(134, 23)
        Me._autoAddressButton.TabIndex = 1
        Me._autoAddressButton.Tag = "D0004F0001"
        Me._autoAddressButton.Text = "Auto Setting"
        Me._autoAddressButton.UseVisualStyleBackColor = True
        '
        '_mainGrid
        '
        Me._mainGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me._mainGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._mainGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._mainGrid.AutoClipboard = True
        Me._mainGrid.ColumnInfo = resources.GetString("_mainGrid.ColumnInfo")
        Me._mainGrid.EditOptions = CType(32, C1.Win.C1FlexGrid.EditFlags)
        Me._mainGrid.Font = New System.Drawing.Font("Meiryo UI", 8.0!)
        Me._mainGrid.Location = New System.Drawing.Point(10, 9)
        Me._mainGrid.Name = "_mainGrid"
        Me._mainGrid.Rows.DefaultSize = 20
        Me._mainGrid.Size = New System.Drawing.Size(471, 343)
        Me._mainGrid.TabIndex = 0
        '
        'btnDEBUG
        '
        Me.btnDEBUG.Location = New System.Drawing.Point(219, 363)
        Me.btnDEBUG.Name = "btnDEBUG"
        Me.btnDEBUG.Size = New System.Drawing.Size(75, 23)
        Me.btnDEBUG.TabIndex = 4
        Me.btnDEBUG.Text = "DEBUG"
        Me.btnDEBUG.UseVisualStyleBackColor = True
        Me.btnDEBUG.Visible = False
        '
        'AddressSettingDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(491, 395)
        Me.Controls.Add(Me.btnDEBUG)
        Me.Controls.Add(Me._mainGrid)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._autoAddressButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1280, 720)
        Me.MinimizeBox = False
        Me.Name = "AddressSettingDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "アドレス設定"
        CType(Me._mainGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' The OK button is the form's AcceptButton, and Cancel is its CancelButton with
    ''' DialogResult.Cancel, so Enter and Esc map to them. The debug button is created hidden.
    ''' </summary>
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _autoAddressButton As System.Windows.Forms.Button
    Friend WithEvents btnDEBUG As System.Windows.Forms.Button
End Class
