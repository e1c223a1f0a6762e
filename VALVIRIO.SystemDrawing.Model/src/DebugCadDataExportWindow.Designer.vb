<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DebugCadDataExportWindow
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DebugCadDataExportWindow))
        Me._toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._sysItemTabControl = New System.Windows.Forms.TabControl()
        Me._baseTabPage = New System.Windows.Forms.TabPage()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me._sysItemTabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        '_sysItemTabControl
        '
        Me._sysItemTabControl.Controls.Add(Me._baseTabPage)
        Me._sysItemTabControl.Controls.Add(Me.TabPage1)
        Me._sysItemTabControl.Controls.Add(Me.TabPage2)
        Me._sysItemTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sysItemTabControl.Location = New System.Drawing.Point(0, 0)
        Me._sysItemTabControl.Name = "_sysItemTabControl"
        Me._sysItemTabControl.SelectedIndex = 0
        Me._sysItemTabControl.Size = New System.Drawing.Size(1197, 746)
        Me._sysItemTabControl.TabIndex = 0
        '
        '_baseTabPage
        '
        Me._baseTabPage.Location = New System.Drawing.Point(4, 22)
        Me._baseTabPage.Name = "_baseTabPage"
        Me._baseTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._baseTabPage.Size = New System.Drawing.Size(1189, 720)
        Me._baseTabPage.TabIndex = 2
        Me._baseTabPage.Text = "baseTabPage"
        Me._baseTabPage.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.BackgroundImage = CType(resources.GetObject("TabPage1.BackgroundImage"), System.Drawing.Image)
        Me.TabPage1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1189, 720)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "系統1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.BackgroundImage = CType(resources.GetObject("TabPage2.BackgroundImage"), System.Drawing.Image)
        Me.TabPage2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1189, 720)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "系統2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'DebugCadDataExportWindow
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1197, 746)
        Me.Controls.Add(Me._sysItemTabControl)
        Me.Name = "DebugCadDataExportWindow"
        Me.Text = "CAD出力"
        Me._sysItemTabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _toolTip As System.Windows.Forms.ToolTip
    Friend WithEvents _sysItemTabControl As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents _baseTabPage As TabPage
End Class
