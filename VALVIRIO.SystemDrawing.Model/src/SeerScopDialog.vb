' Shows a modal dialog with one tab page for each editable tubing system, in output order. Each
' page shows that system's SEER value, SCOP value and majority type name, plus a combo box for
' changing the system's SEER mode. The constructor builds a SEERSCOPS list. That list records the
' tabs already on the docking tab, then creates a SEERSCOP for each system, and each SEERSCOP adds
' its own page to the shared docking tab. Only if at least one system was found does the list
' remove the recorded tabs and select the first new page. Changing the combo writes the mode back
' to the TubingSystem and redraws the labels, and DoModal can preselect the page whose system Key
' matches before the dialog is shown.
Option Strict On
Option Explicit On


Imports C1.Win.C1Command


Public Class SeerScopDialog

#Region "Inner classes"
    ''' <summary>
    ''' Building this list fills the shared docking tab as a side effect, so it must be created
    ''' after the docking tab exists and only once per dialog.
    ''' </summary>
    Private Class SEERSCOPS
        Inherits List(Of SEERSCOP)

        Private _myTubingSystems As TubingSystems = Nothing
        Private _myDockingTab As C1DockingTab = Nothing

        Public Sub New(ByVal tss As TubingSystems, ByVal dockingTab As C1DockingTab)
            _myTubingSystems = tss
            _myDockingTab = dockingTab
            Initialize()

        End Sub

        Private Sub Initialize()

            '現在のタブを記憶する
            Dim _excTabs As New List(Of C1DockingTabPage)
            ' The snapshot is taken before any SEERSCOP is created, so it holds only the pages
            ' that existed beforehand; the pages added by the SEERSCOP constructors below are
            ' never removed.
            For Each _tab As C1DockingTabPage In _myDockingTab.TabPages
                _excTabs.Add(_tab)
            Next

            '出力順で並べられた系統を取得する.
            Dim _sortedTSs = From tsrow In _myTubingSystems
                             Where tsrow.IsEditable
                             Order By tsrow.Order

            'SeerScopのタブ情報の作成
            For Each target As TubingSystem In _sortedTSs
                ' noData is True when GetData finds nothing for the system; that page then shows
                ' only a message label, with no combo box or values.
                Dim myData As FixedSEER_SCOP_Data = FixedDatas.SEER_SCOP_Data.GetData(target)
                Dim shin As New SEERSCOP(target, _myDockingTab, (myData Is Nothing))
                Me.Add(shin)
            Next

            ' With no editable systems nothing is added, and the original pages are kept so the
            ' docking tab is not left empty.
            If Me.Count > 0 Then
                'もともとのタブを削除する
                For Each myTab As C1DockingTabPage In _excTabs
                    ' The Contains check stops Remove from acting on a page that is no longer in
                    ' the collection.
                    If _myDockingTab.TabPages.Contains(myTab) Then
                        _myDockingTab.TabPages.Remove(myTab)
                    End If
                Next

                'Firstタブに切り替える
                Dim _firstPage = Me.FirstOrDefault.MyTabPage
                If _firstPage IsNot Nothing Then
                    _myDockingTab.SelectedTab = _firstPage
                End If
            End If
        End Sub

    End Class
    ''' <summary>
    ''' タブページ用クラス
    ''' </summary>
    Private Class SEERSCOP
        Private _myTubingSystem As TubingSystem = Nothing
        Private _myDockingTab As C1DockingTab = Nothing
        '各タブに載っているlabel,value,panel
        Private _tabPage As New C1.Win.C1Command.C1DockingTabPage
        ''' <summary>
        ''' These controls are created with the instance; InitCtrls lays them out, and the noData
        ''' path uses only _tabPage and _seerLabel.
        ''' </summary>
        Private _seerLabel As New Label
        Private _seerValue As New Label
        Private _scopLabel As New Label
        Private _scopValue As New Label
        Private _pnlSeerScop As New TableLayoutPanel
        Private _seerModeCbx As New ComboBox
        Private _pnlSeerMode As New TableLayoutPanel
        Private _mjTypeLabel As New Label
        Private _mjTypeValue As New Label
        Private _pnlMjType As New TableLayoutPanel


#Region "プロパティ"

        ''' <summary>
        ''' 系統
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MyTubingSystem() As TubingSystem
            Get
                Return Me._myTubingSystem
            End Get
        End Property

        ''' <summary>
        ''' このクラスに割り当てられているタブページ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MyTabPage() As C1DockingTabPage
            Get
                Return Me._tabPage
            End Get
        End Property


        ''' <summary>
        ''' 現在のSEERModeプロパティ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private ReadOnly Property MySEERMode() As GlobalModule.SEERModes
            Get
                ' The mode is read live from the TubingSystem on every access, so once PostData
                ' stores a new mode, all the value getters follow it.
                Return Me.MyTubingSystem.SEERMode
            End Get
        End Property


        ''' <summary>
        ''' 代表機種区分テーブル
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private ReadOnly Property MyMajorityType() As FixedIndoorUnitDivision
            Get
                'FixedSEER_SCOP_Dataは内部で検索時に代表機があればマスタから取り込む
                Dim _dummy = Me.MySeerScopData
                ' MajorityType is read from the shared SEER_SCOP_Data, not per system, so its
                ' value follows the most recent GetData call; the MySeerScopData read just above
                ' ties it to this page's system.
                Return FixedDatas.SEER_SCOP_Data.MajorityType
            End Get
        End Property


        Private ReadOnly Property MyMajorityTypeName As String
            Get
                Dim _majorityTypeName As String
                Dim _mjType As FixedIndoorUnitDivision = Me.MyMajorityType
                ' With no majority type the label becomes blank rather than keeping its initial
                ' "---".
                If _mjType Is Nothing Then
                    _majorityTypeName = String.Empty
                Else
                    _majorityTypeName = _mjType.TypeName
                End If
                Return _majorityTypeName
            End Get
        End Property


        ''' <summary>
        ''' DataClassを取得する
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private ReadOnly Property MySeerScopData() As FixedSEER_SCOP_Data
            Get
                ' Each access queries again; MySEER can query up to twice per call.
                Return FixedDatas.SEER_SCOP_Data.GetData(Me.MyTubingSystem)
            End Get
        End Property


        ''' <summary>
        ''' SEER
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private ReadOnly Property MySEER() As Double
            Get
                ' A missing record or an unlisted mode such as Non gives 0, which GetFormatNumText
                ' shows as blank. Example: mode Cool with SEER_C = 5.6 returns 5.6, shown as
                ' "5.60".
                Dim _val As Decimal = 0D
                If MySeerScopData Is Nothing Then
                    Return _val
                End If

                'SEER 
                Select Case Me.MySEERMode
                    Case GlobalModule.SEERModes.Average
                        _val = Me.MySeerScopData.SEER_A
                    Case GlobalModule.SEERModes.Cool
                        _val = Me.MySeerScopData.SEER_C
                    Case GlobalModule.SEERModes.Warm
                        _val = Me.MySeerScopData.SEER_H
                    Case Else
                        _val = 0D
                End Select

                Return CDbl(_val)
            End Get
        End Property


        ''' <summary>
        ''' SCOP
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private ReadOnly Property MySCOP() As Double
            Get
                ' Warm mode takes SCOP_W here, matching the SCOP_W/SEER_H pair that
                ' IsExistMasterData uses.
                Dim _val As Decimal = 0D
                'SCOP
                Select Case Me.MySEERMode
                    Case GlobalModule.SEERModes.Average
                        _val = Me.MySeerScopData.SCOP_A
                    Case GlobalModule.SEERModes.Cool
                        _val = Me.MySeerScopData.SCOP_C
                    Case GlobalModule.SEERModes.Warm
                        _val = Me.MySeerScopData.SCOP_W
                    Case Else
                        _val = 0D
                End Select
                Return CDbl(_val)
            End Get
        End Property


        ''' <summary>
        ''' 表示しようとしているマスタが存在しているかどうか
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsExistMasterData() As Boolean
            Get
                ' The result is True if either value is non-zero. SEER 0 with SCOP 3.8 gives True,
                ' and any mode outside the three listed gives False.
                Dim _val As Boolean = False
                Dim _seerVal As Decimal = 0D
                Dim _scopVal As Decimal = 0D
                'SCOP
                Select Case Me.MySEERMode
                    Case GlobalModule.SEERModes.Average
                        _seerVal = Me.MySeerScopData.SEER_A
                        _scopVal = Me.MySeerScopData.SCOP_A
                    Case GlobalModule.SEERModes.Cool
                        _seerVal = Me.MySeerScopData.SEER_C
                        _scopVal = Me.MySeerScopData.SCOP_C
                    Case GlobalModule.SEERModes.Warm
                        _seerVal = Me.MySeerScopData.SEER_H
                        _scopVal = Me.MySeerScopData.SCOP_W
                    Case Else
                        _seerVal = 0D
                        _scopVal = 0D
                End Select

                If _seerVal <> 0D OrElse _scopVal <> 0D Then _val = True
                Return _val
            End Get
        End Property

#End Region

#Region "生成/閉じる"

        ''' <summary>
        ''' 通常用のインスタンス生成
        ''' </summary>
        ''' <param name="tab">対象のTab用コントロール</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal ts As TubingSystem, ByVal tab As C1DockingTab, ByVal noData As Boolean)
            ' Both fields must be set before InitCtrls, which reads DisplayText from the system
            ' and adds the page to the docking tab.
            _myTubingSystem = ts
            _myDockingTab = tab

            'Controlの初期化を行う
            InitCtrls(noData)

        End Sub

#End Region

#Region "コントロール関係"
        ''' <summary>
        ''' SEERモードの変更イベント
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub _seerMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' The order matters: the getters that RefreshLabelValues uses read the mode from the
            ' TubingSystem, so it must be stored first.
            PostData()
            RefreshLabelValues()
        End Sub

        ''' <summary>
        ''' 指定したidに一致したリソースキーの文字列を返す
        ''' </summary>
        ''' <param name="id">メッセージId</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetMLangString(ByVal id As String) As Object
            ' A Static local in an instance method is kept for each SEERSCOP instance, so
            ' GetInstance runs once per page, on that page's first lookup.
            Static mLangServ As MultiLanguageUtility.ResourceUtility = Nothing
            If mLangServ Is Nothing Then
                mLangServ = MultiLanguageUtility.ResourceUtility.GetInstance()
            End If
            Return mLangServ.GetString(id)
        End Function

        ''' <summary>
        ''' 対象の値に対応するテキストを生成する
        ''' </summary>
        ''' <param name="val">値</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetFormatNumText(ByVal val As Double) As String
            Dim _rtn As String = String.Empty
            ' Zero becomes an empty string rather than "0.00", so missing data shows as blank.
            ' Other values use _numForm from the outer class; 5.6 becomes "5.60".
            If val = 0 Then Return _rtn
            _rtn = val.ToString(_numForm)
            Return _rtn
        End Function

        ''' <summary>
        ''' ラベル系の値全てを設定
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub RefreshLabelValues()
            ' All three labels are rewritten together; InitCtrls calls this at its end, so the
            ' "---" placeholders are replaced before the page is shown.
            _seerValue.Text = Me.GetFormatNumText(Me.MySEER)
            _scopValue.Text = Me.GetFormatNumText(Me.MySCOP)
            _mjTypeValue.Text = Me.MyMajorityTypeName
        End Sub


        ''' <summary>
        ''' TubingSystemへの記録
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub PostData()
            'Comboから現在のSEERMode情報を取得する
            Me.MyTubingSystem.SEERMode = CType(_seerModeCbx.SelectedItem, GlobalModule.SEERModes)
        End Sub


        ''' <summary>
        ''' コントロールの初期化
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InitCtrls(ByVal noData As Boolean)
            'Tabの設定
            Dim _lgrayClr As Color = Color.FromArgb(246, 246, 247)
            _tabPage.BackColor = _lgrayClr
            _tabPage.TabBackColor = _lgrayClr
            _tabPage.TabBackColorSelected = _lgrayClr
            _tabPage.Padding = New Padding(20)
            _tabPage.Text = Me._myTubingSystem.DisplayText

            ' The early exit skips the combo box, the panels, the event handler and
            ' RefreshLabelValues; the page is still added so the system keeps a visible tab.
            If noData Then
                '対象系統にデータがない場合
                _seerLabel.AutoSize = False
                _seerLabel.Dock = DockStyle.Fill
                _seerLabel.Text = CStr(Me.GetMLangString("D0037M0000")) '対象系統がありません。
                _seerLabel.TextAlign = ContentAlignment.MiddleCenter
                _seerLabel.Location = New Point(1, 1)
                _tabPage.Controls.Add(_seerLabel)
                _myDockingTab.TabPages.Add(_tabPage)
                Exit Sub
            End If

            '各ラベルの設定
            _seerLabel.AutoSize = True
            _seerLabel.Dock = DockStyle.Fill
            _seerLabel.Text = CStr(Me.GetMLangString("D0001F1002")) 'SEER
            _seerLabel.TextAlign = ContentAlignment.MiddleCenter
            _seerValue.AutoSize = True
            _seerValue.Dock = DockStyle.Fill
            _seerValue.Text = "---"
            _seerValue.TextAlign = ContentAlignment.MiddleRight

            _scopLabel.AutoSize = True
            _scopLabel.Dock = DockStyle.Fill
            _scopLabel.Text = CStr(Me.GetMLangString("D0001F1005")) ' SCOP
            _scopLabel.TextAlign = ContentAlignment.MiddleCenter
            _scopValue.AutoSize = True
            _scopValue.Dock = DockStyle.Fill
            _scopValue.Text = "---"
            _scopValue.TextAlign = ContentAlignment.MiddleRight

            '各パネルの詳細設定
            'SEER & SCOP
            With _pnlSeerScop
                .Dock = DockStyle.Fill
                .Location = New System.Drawing.Point(3, 28)
                .Size = New System.Drawing.Size(150, 50)
                .TabIndex = 28

                ' The columns are a 50 px label, a 55 px value and a remainder filler; the rows
                ' are SEER at 20 px, SCOP at 20 px, then the rest.
                .ColumnCount = 3
                .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 50.0!))
                .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 55.0!))
                .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))

                .RowCount = 3
                .RowStyles.Add(New RowStyle(SizeType.Absolute, 20.0!))
                .RowStyles.Add(New RowStyle(SizeType.Absolute, 20.0!))
                .RowStyles.Add(New RowStyle(SizeType.Percent, 100.0!))

                .Controls.Add(_seerLabel, 0, 0)
                .Controls.Add(_seerValue, 1, 0)
                .Controls.Add(_scopLabel, 0, 1)
                .Controls.Add(_scopValue, 1, 1)

            End With

            'SeerMode用ComboBox
            _seerModeCbx.Items.Clear()
            _seerModeCbx.Dock = DockStyle.Fill
            _seerModeCbx.FormattingEnabled = True
            _seerModeCbx.DropDownStyle = ComboBoxStyle.DropDownList
            ' Distinct drops repeats when enum names share one numeric value, and Non is skipped
            ' so the user cannot choose it.
            For Each _mode As GlobalModule.SEERModes In [Enum].GetValues(GetType(GlobalModule.SEERModes)).Cast(Of GlobalModule.SEERModes)().Distinct()
                If _mode = GlobalModule.SEERModes.Non Then
                    Continue For
                End If
                _seerModeCbx.Items.Add(_mode)
            Next
            ' The selection is set before AddHandler, so the initial value does not trigger
            ' PostData. A mode that is not in the list, such as Non, leaves nothing selected.
            _seerModeCbx.SelectedItem = Me.MyTubingSystem.SEERMode
            AddHandler _seerModeCbx.SelectedIndexChanged, AddressOf _seerMode_SelectedIndexChanged

            'mode名に関わるパネルの設定
            With _pnlSeerMode
                ' The mode panel is docked at the top with a 90 px height: a 35 px combo row and a
                ' 50 px SEER/SCOP row.
                .Dock = DockStyle.Top
                .Size = New System.Drawing.Size(150, 90)
                .TabIndex = 0
                .Parent = _tabPage

                .ColumnCount = 2
                .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 110.0!))
                .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))

                .RowCount = 3
                .RowStyles.Add(New RowStyle(SizeType.Absolute, 35.0!))
                .RowStyles.Add(New RowStyle(SizeType.Absolute, 50.0!))
                .RowStyles.Add(New RowStyle(SizeType.Percent, 100.0!))

                .Controls.Add(_seerModeCbx, 0, 0)
                .Controls.Add(_pnlSeerScop, 0, 1)
            End With

            '代表機種Type名
            _mjTypeLabel.AutoSize = True
            _mjTypeLabel.Dock = DockStyle.Fill
            _mjTypeLabel.Text = CStr(Me.GetMLangString("D0037F0032")) '代表機種 タイプ（区分) 
            _mjTypeLabel.TextAlign = ContentAlignment.MiddleLeft
            _mjTypeValue.AutoSize = True
            _mjTypeValue.Dock = DockStyle.Fill
            _mjTypeValue.Text = "---"
            _mjTypeValue.TextAlign = ContentAlignment.MiddleLeft

            '各パネルの詳細設定
            '代表機種
            With _pnlMjType
                ' WinForms lays out docked controls from back to front in z-order. BringToFront
                ' puts this Fill panel last, so it takes the area left below the top-docked mode
                ' panel instead of sitting under it.
                .Dock = DockStyle.Fill
                .Location = New System.Drawing.Point(3, 28)
                .TabIndex = 28
                .Parent = _tabPage
                .BringToFront()

                .ColumnCount = 3
                ' The 130 px column holds the caption and the 400 px column the type name, so long
                ' names have room.
                .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 130))
                .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 400))
                .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))

                .RowCount = 2
                .RowStyles.Add(New RowStyle(SizeType.Absolute, 25.0!))
                .RowStyles.Add(New RowStyle(SizeType.Percent, 100.0!))

                .Controls.Add(_mjTypeLabel, 0, 0)
                .Controls.Add(_mjTypeValue, 1, 0)

            End With

            ' The page is added to the docking tab only after its contents are built, and then it
            ' is filled with current values.
            Me._myDockingTab.TabPages.Add(Me._tabPage)
            RefreshLabelValues()
        End Sub

#End Region

        Private Sub OutputDebugInfo()
        End Sub

    End Class
#End Region

#Region "定数"

    ''' <summary>
    ''' Two fixed decimals, used by GetFormatNumText in every SEERSCOP.
    ''' </summary>
    Private Const _numForm As String = "0.00"

    Private Const col1 As Integer = 0
    Private Const col2 As Integer = 1

    Private Const row1 As Integer = 0
    Private Const row2 As Integer = 1
    Private Const row3 As Integer = 2

#End Region

#Region "メンバー変数"
    Private _root As IDialogArgs
    ''' <summary>
    ''' It is created in the constructor and read by DoModal to find the page that matches a system.
    ''' </summary>
    Private _seerScops As SEERSCOPS = Nothing
#End Region

#Region "プロパティ"

#End Region

#Region "Public メソッド"
    ''' <summary>
    ''' The dialog needs an argument object whose ActiveDocument provides the tubing systems to
    ''' show.
    ''' </summary>
    Public Sub New(root As IDialogArgs)
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        '初期化を忘れない。
        _root = root
        '初期化の時にSEERSCOPの生成を行う.
        _seerScops = New SEERSCOPS(_root.ActiveDocument.TubingSystems, _systemDockingTab)

        Me.initializeWindow(Me)

    End Sub

  
    ''' <summary>
    ''' Passing Nothing keeps the first-page selection made when the list was built.
    ''' </summary>
    Public Overloads Function DoModal(ByVal owner As System.Windows.Forms.IWin32Window, ByVal startTS As TubingSystem) As DialogResult


        If startTS IsNot Nothing Then
            'Select the tab that matches startTS
            For Each _seerscop As SEERSCOP In _seerScops
                If _seerscop.MyTubingSystem IsNot Nothing Then
                    ' Pages are matched by Key rather than by object identity; if no page matches,
                    ' the current selection stays.
                    If startTS.Key = _seerscop.MyTubingSystem.Key Then
                        'Select that tab page
                        _systemDockingTab.SelectedTab = _seerscop.MyTabPage
                        Exit For
                    End If
                End If
            Next
        End If

        'Scroll to the selected tab page
        If _systemDockingTab.SelectedTab IsNot Nothing Then
            ' This scrolls the header strip so the selected tab is visible, which matters when
            ' many systems give more tabs than fit.
            _systemDockingTab.ScrollToSelectedTab()
        End If

        ' The call blocks until the dialog closes; mode changes have already been written to the
        ' TubingSystems by then, whatever result is returned.
        Return MyBase.ShowDialog(owner)

    End Function
#End Region

End Class
