''' <summary>
''' A dialog that, on Load, loads update records through UpdateInfoClass.LoadData and lists them
''' newest first. They appear in a scrolling panel filled with new labels whose style is copied from
''' three designer labels used as templates. If there are no records, the contents template instead
''' shows a message at the title's position. The panel and every label it holds share mouse
''' handlers. On entering, these remember the active control and ask the panel for focus. On leaving
''' the panel's area, they give focus back. updateInfoPanelControl and prevControl carry that state
''' between the display routine and the handlers.
''' </summary>
Public Class UpdateInformation
    Inherits DialogBase

    ''' <summary>
    ''' Set only when records exist, and the mouse handlers are attached only in that case, so they
    ''' always find it set.
    ''' </summary>
    Private updateInfoPanelControl As Windows.Forms.Control
    ''' <summary>
    ''' The control that was active before the cursor entered the panel. It is restored and cleared
    ''' when the cursor leaves.
    ''' </summary>
    Private prevControl As Windows.Forms.Control = Nothing

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="root"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal root As Root)

        MyBase.New(root, True)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' ロード時に呼ばれる
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UpdateInformation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Label5, Label6 and Label7 act as the title, date and contents templates.
        UpdateInfomationDisplay(Me, Label5, Label6, Label7)
    End Sub

    ''' <summary>
    ''' 更新情報の表示を行う
    ''' </summary>
    ''' <param name="parent">表示エリアとなるControl</param>
    ''' <param name="titleLabel">サンプルLabel。タイトル</param>
    ''' <param name="dateLabel">サンプルLabel。リリース日</param>
    ''' <param name="contentsLabel">サンプルLabel。更新情報内容</param>
    ''' <remarks></remarks>
    Private Sub UpdateInfomationDisplay(ByVal parent As Windows.Forms.Control, ByVal titleLabel As Windows.Forms.Label, ByVal dateLabel As Windows.Forms.Label, ByVal contentsLabel As Windows.Forms.Label)
        Dim titleX = titleLabel.Left
        Dim titleY = titleLabel.Top

        Dim spin As Integer = titleX

        Dim obj As New ST.Common.UpdateInfoClass(Root.AppDeclare)
        ' A result of Nothing and an empty list both count as no records.
        Dim list As List(Of ST.Common.UpdateInfoClass.UpdateInfo) = obj.LoadData
        Dim infoExist = False
        If (list IsNot Nothing) AndAlso (list.Count > 0) Then
            infoExist = True
        End If

        '該当の更新情報がないならばその旨を設定する
        If infoExist = False Then
            titleLabel.Visible = False
            dateLabel.Visible = False
            contentsLabel.Location = New Drawing.Point(titleX, titleY)
            ' The message text comes from resource key D0001F0315.
            contentsLabel.Text = getString("D0001F0315") '登録データがありません
            Return
        End If

        'OK、更新情報は存在している
        titleLabel.Visible = False
        dateLabel.Visible = False
        contentsLabel.Visible = False

        'アイテムを新しいものから並べ変える
        Dim orderList As IEnumerable(Of ST.Common.UpdateInfoClass.UpdateInfo)
        ' The query is deferred, so Date.Parse runs in the For Each below, after the panel is
        ' added. It uses the current culture and throws on an unparsable releasedt.
        orderList = From item In list Order By Date.Parse(item.releasedt) Descending

        '更新情報の表示エリアを用意する
        Dim infoPanel As New Windows.Forms.Panel
        infoPanel.Location = New Drawing.Point(titleX, titleY)
        updateInfoPanelControl = infoPanel

        AddHandler infoPanel.MouseEnter, AddressOf infoPanel_MouseEnter
        AddHandler infoPanel.MouseLeave, AddressOf infoPanel_MouseLeave

        infoPanel.AutoScroll = True
        parent.Controls.Add(infoPanel)
        ' Index 0 puts the panel at the front of the z-order. Front controls dock last, so Fill
        ' takes whatever space other docked controls leave.
        parent.Controls.SetChildIndex(infoPanel, 0)
        infoPanel.Dock = Windows.Forms.DockStyle.Fill
        ' Positions restart at the panel's top-left. titleY then adds up label heights to stack
        ' date, title and contents for each record.
        titleX = 0
        titleY = 0
        For Each item As ST.Common.UpdateInfoClass.UpdateInfo In orderList
            Dim releaseDate As DateTime = DateTime.Parse(item.releasedt)
            spin = 0

            'リリース日のLabel
            Dim releaseDtLlabel As New Windows.Forms.Label
            releaseDtLlabel.Location = New Drawing.Point(spin, titleY)
            releaseDtLlabel.AutoSize = dateLabel.AutoSize
            releaseDtLlabel.BackColor = dateLabel.BackColor
            releaseDtLlabel.ForeColor = dateLabel.ForeColor
            releaseDtLlabel.Font = dateLabel.Font
            releaseDtLlabel.Padding = dateLabel.Padding
            releaseDtLlabel.TabStop = dateLabel.TabStop
            ' The slash and colon become the current culture's separators. "(JST)" is literal
            ' text, and no time zone conversion is done.
            releaseDtLlabel.Text = releaseDate.ToString("dd/MM/yyyy HH:mm (JST)")
            releaseDtLlabel.Dock = dateLabel.Dock
            AddHandler releaseDtLlabel.MouseEnter, AddressOf infoPanel_MouseEnter
            AddHandler releaseDtLlabel.MouseLeave, AddressOf infoPanel_MouseLeave
            infoPanel.Controls.Add(releaseDtLlabel)
            ' Each new label goes to the front of the z-order, the same ordering rule that governs
            ' how the panel itself docks.
            infoPanel.Controls.SetChildIndex(releaseDtLlabel, 0)
            titleY += releaseDtLlabel.Height

            'タイトルのLabel
            Dim titleLabel2 As New Windows.Forms.Label
            titleLabel2.Location = New Drawing.Point(titleX, titleY)
            titleLabel2.AutoSize = titleLabel.AutoSize
            titleLabel2.BackColor = titleLabel.BackColor
            titleLabel2.ForeColor = titleLabel.ForeColor
            titleLabel2.Font = titleLabel.Font
            titleLabel2.Padding = titleLabel.Padding
            titleLabel2.TabStop = titleLabel.TabStop
            titleLabel2.Text = item.title
            titleLabel2.Dock = titleLabel.Dock
            AddHandler titleLabel2.MouseEnter, AddressOf infoPanel_MouseEnter
            AddHandler titleLabel2.MouseLeave, AddressOf infoPanel_MouseLeave
            infoPanel.Controls.Add(titleLabel2)
            infoPanel.Controls.SetChildIndex(titleLabel2, 0)
            titleY += titleLabel2.Height

            '更新内容のLabel
            Dim contentLabel As New Windows.Forms.Label
            contentLabel.Location = New Drawing.Point(titleX, titleY)
            contentLabel.AutoSize = contentsLabel.AutoSize
            contentLabel.BackColor = contentsLabel.BackColor
            contentLabel.ForeColor = contentsLabel.ForeColor
            contentLabel.Font = contentsLabel.Font
            contentLabel.Padding = contentsLabel.Padding
            contentLabel.TabStop = contentsLabel.TabStop
            contentLabel.Text = item.helpcontents
            contentLabel.Dock = contentsLabel.Dock
            AddHandler contentLabel.MouseEnter, AddressOf infoPanel_MouseEnter
            AddHandler contentLabel.MouseLeave, AddressOf infoPanel_MouseLeave
            infoPanel.Controls.Add(contentLabel)
            infoPanel.Controls.SetChildIndex(contentLabel, 0)
            ' The extra 10 pixels separate one record from the next.
            titleY += contentLabel.Height + 10
        Next
    End Sub


    ''' <summary>
    ''' 更新情報Panelのマウスイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub infoPanel_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        ' When the panel is already focused, nothing happens, so prevControl keeps the control
        ' saved on first entry.
        If updateInfoPanelControl.Focused() = False Then
            prevControl = ActiveControl
            updateInfoPanelControl.Focus()
        End If
    End Sub

    ''' <summary>
    ''' 更新情報Panelのマウスイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub infoPanel_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        ' Cursor.Position is in screen coordinates, so it is converted to panel coordinates.
        ' Moving from one label to another inside the panel changes nothing, and only leaving the
        ' panel's area restores focus.
        If updateInfoPanelControl.ClientRectangle.Contains(updateInfoPanelControl.PointToClient(Windows.Forms.Cursor.Position)) = False Then
            If prevControl IsNot Nothing Then
                prevControl.Focus()
            End If
            prevControl = Nothing
        End If
    End Sub


End Class
