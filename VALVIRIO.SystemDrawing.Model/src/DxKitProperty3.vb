' Sets up a dialog form for one DX kit indoor unit. The constructor first builds the controls. It
' stops early if the document, its active system, the system division or the kit detail is
' missing. Otherwise it copies from the kit and document into the fields: unit text, column limit,
' elevation, connected tube, 3-pipe flag, flow selectors, DPI-scaled fonts and an optional AHU
' picture. The designer layout puts a picture box filling the top, with a grid panel and an
' OK/Cancel panel docked at the bottom. A context menu holds two AHU image items.
Imports System.Text
Imports VALVIRIO.Utility
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports System.IO
Imports Belnedex.ExBook.EC
Imports MultiLanguageUtility

Imports VALVIRIO.GlobalModule
Imports Belnedex.DrawingObjects
Imports ST.Common.DrawingObject

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DxKitProperty3
    Inherits System.Windows.Forms.Form

    '' プロパティ ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
#Region "Property"

    ' 対象のDxKit
    Protected _dxKit As IndoorUnit = Nothing
    ''' <summary>
    ''' Found by the kit master's key in FixedDatas. When nothing matches, the constructor returns
    ''' before any other field is set.
    ''' </summary>
    Private _dxDetail As FixedDXKit_Detail = Nothing

    ' 対象ドキュメント
    Protected _document As Document = Nothing
    ''' <summary>
    ''' Taken from the document. It supplies the diameter unit text stored in _unitStr.
    ''' </summary>
    Protected _unitset As UnitSetting = Nothing

    ' リソース
    Protected _languageUty As ResourceUtility = Nothing

    ' 列の幅
    Protected _colmunWidth As Integer = 0
    ' 行の高さ
    Protected _rowHeight As Integer = 0

    ' 単位の文字列
    Protected _unitStr As String = ""
    Private _hpStr As String = " HP"

    ' ラップ
    Protected _notWrap As Boolean = False

    '最大列数
    Protected _maxCol As ColKey = ColKey.Unit6

    Private _nameList As List(Of String)

    ''' <summary>
    ''' Without tempTube this copies the kit's AboveConnectSingleFS. With tempTube it becomes True
    ''' only in the single narrow case checked in the constructor.
    ''' </summary>
    Private _is3pipe As Boolean = False
    ''' <summary>
    ''' Built from the kit and its detail together, so the detail must already be found.
    ''' </summary>
    Private _dxGetter As DxKitParamGetter = Nothing

    ''' <summary>
    ''' All four fonts are created in the constructor with sizes divided by the environment DPI
    ''' factor.
    ''' </summary>
    Protected _dxFont As System.Drawing.Font = Nothing
    Protected _dxFontDx As System.Drawing.Font = Nothing
    Protected _ahuFont As System.Drawing.Font = Nothing
    Protected _smallAhuFont As System.Drawing.Font = Nothing

    Protected _elevation As Decimal = 0
    ''' <summary>
    ''' Starts as tempTube or the kit's connected tube. In the 3-pipe case it can be moved up one
    ''' tube, and it becomes Nothing if the selector's input is not a Tube.
    ''' </summary>
    Private _inTube As Tube = Nothing
    Private _dxType As DxIFType = DxIFType.none
    ''' <summary>
    ''' The TCEU default holds only until the constructor copies DrawPattern from the detail.
    ''' </summary>
    Private _tccPattern As DxDrawPatterns = DxDrawPatterns.TCEU
    Private _tubeButtons As Dictionary(Of DxInnerMark, Button)
    ''' <summary>
    ''' Holds a copy of each inner tube's length, keyed like _tubeButtons.
    ''' </summary>
    Private _lengths As Dictionary(Of DxInnerMark, Decimal)

    Private _otherCheck As Boolean = False

    ''' <summary>
    ''' Filled only when the AHU picture file is actually found. Otherwise it stays empty.
    ''' </summary>
    Private _ahuFullPath As String = ""
    Private _ahuImageName As String = ""
    Private _ahuImage As Image = Nothing
    Private _ahuWidth As Single = 0.0
    Private _ahuHeight As Single = 0.0

    Private _fsList As List(Of FixedFlowSelector) = Nothing
    ''' <summary>
    ''' True only for a 3-pipe kit whose flow selector list has at least one entry.
    ''' </summary>
    Private _drawFSmodel As Boolean = False

    Private _fsFont As System.Drawing.Font = Nothing

#End Region

    ''' <summary>
    ''' Any early return below leaves the form built but with its fields at their defaults.
    ''' </summary>
    Public Sub New(ByRef dxKit As IndoorUnit, ByVal document As Document, _
                   Optional ByVal elevation As Decimal = Decimal.MaxValue, _
                   Optional ByVal tempTube As Tube = Nothing)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        If document Is Nothing OrElse document.ActiveSystem Is Nothing Then
            ' Nothing is assigned from the arguments before this return, so _dxKit and _document
            ' stay Nothing.
            Return
        End If
        If document.ActiveSystem.SystemDivision Is Nothing Then
            Return
        End If

        ' Set only once the checks above pass, so a form that returned early keeps the
        ' designer's CenterParent.
        Me.StartPosition = FormStartPosition.CenterScreen

        Me._dxKit = dxKit
        ' Master(False) is read before the null check on _dxDetail.
        Me._dxDetail = FixedDatas.DXKit_Details.GetItem(Me._dxKit.Master(False).Key)
        If Me._dxDetail Is Nothing Then
            Return
        End If

        Me._document = document
        Me._unitset = document.UnitSetting

        Me._languageUty = ResourceUtility.GetInstance()

        'Headerの単位を設定
        Me._unitStr = Me._unitset.GetUnitText(GlobalModule.PhysicalUnitType.Diameter, False)

        ' CType does not check the range, so the valve count must match a defined ColKey
        ' member.
        Me._maxCol = CType(Me._dxKit.GetDxValveCount(), DxKitProperty3.ColKey)

        Me._dxType = Me._dxKit.DxType

        ' Both dictionaries exist before MakeButtonList and the length loop run below.
        Me._tubeButtons = New Dictionary(Of DxInnerMark, Button)
        Me._lengths = New Dictionary(Of DxInnerMark, Decimal)
        '3本管型を含めた値や配管表を取得していますので、ここで生成
        Me._dxGetter = New DxKitParamGetter(Me._dxKit, _dxDetail)
        Me._fsList = dxKit.GetDxInnerFsUnits()

        ' Decimal.MaxValue means no elevation was passed, so the unit's own Elevation is used
        ' instead.
        If elevation <> Decimal.MaxValue Then
            Me._elevation = elevation
        Else
            Me._elevation = Me._dxKit.Elevation
        End If

        ' Without tempTube the kit's current tube and 3-pipe flag are used as they are. Only
        ' with tempTube is the 3-pipe flag worked out here and the inner tubes rebuilt from
        ' it.
        If tempTube Is Nothing Then
            Me._inTube = dxKit.GetConnectTube
            Me._is3pipe = dxKit.AboveConnectSingleFS
        Else
            Me._inTube = tempTube
            '3pipeの判定をすると下のDXも3本管の場合には判定が読み出し側が安定しない
            '１つしかつながっていないDX
            If tempTube.InItems.Count = 1 Then
                ' The flag becomes True only when four checks pass. The single input must be a
                ' FlowSelector, its master must not be multi, its SeriesKey must be 3, 1 or 5, and
                ' the kit type must be jyoutankaki. For example, SeriesKey 2 leaves _is3pipe
                ' False.
                Dim fs As FlowSelector = TryCast(tempTube.InItems(0), FlowSelector)
                If fs IsNot Nothing AndAlso fs.Master IsNot Nothing Then
                    If fs.Master.IsMulti = False Then
                        If fs.Master.SeriesKey = 3 OrElse fs.Master.SeriesKey = 1 OrElse fs.Master.SeriesKey = 5 Then
                            If _dxKit.DxType = DxIFType.jyoutankaki Then

                                Me._is3pipe = True
                            End If
                        End If
                    End If
                End If
            End If
            ' This runs after the flag is decided so the inner tubes follow the same 3-pipe
            ' setting.
            dxKit.SetDxInnerTubes(Me._is3pipe, document.ActiveSystem.SystemDivision.PipingTableKey)
        End If

        '３本管型の場合配管表からのFSがあれば、それを使って描画する
        If _is3pipe Then
            ' Any() on an empty list gives False, so an empty selector list turns FS drawing off.
            _drawFSmodel = _fsList.Any
            ' If the tube's single input is a FlowSelector with exactly one input, drawing
            ' starts from the tube above that selector. Otherwise the connected tube is kept.
            If _inTube IsNot Nothing Then
                If _inTube.InItems.Count = 1 Then
                    Dim ehss As FlowSelector = TryCast(_inTube.InItems(0), FlowSelector)
                    If ehss IsNot Nothing AndAlso ehss.InItems.Count = 1 Then
                        ' TryCast gives Nothing here when the selector's input is not a Tube.
                        _inTube = TryCast(ehss.InItems(0), Tube)
                    End If
                End If
            End If
        End If

        Dim defaultDpi As Double = 96.0
        ' The 96.0 set above is always replaced, and every font size is divided by this
        ' factor.
        defaultDpi = HighDpiInitialize.EnvDpiPar96Dpi


        ' For example, a factor of 1.5 makes _dxFont 6 points and _dxFontDx 8 points.
        Me._dxFont = New System.Drawing.Font("Arial", CSng(9.0R / defaultDpi))
        Me._dxFontDx = New System.Drawing.Font("Arial", CSng(12.0R / defaultDpi))
        ' CInt rounds the AHU sizes to whole points, with halves going to even. For example, 9
        ' / 2 = 4.5 gives 4, while 9 / 1.25 for _dxFont stays 7.2.
        Me._ahuFont = New System.Drawing.Font("Arial", CSng(CInt(18.0R / defaultDpi)), FontStyle.Bold)
        ' With a factor of 1.5, this gives CInt(6) = 6, and the font above gets CInt(12) = 12.
        Me._smallAhuFont = New System.Drawing.Font("Arial", CSng(CInt(9.0R / defaultDpi)), FontStyle.Bold)

        ' This size is not rounded, so a factor of 1.5 gives about 5.33 points.
        _fsFont = New System.Drawing.Font("Arial", CSng(8.0R / defaultDpi))

        ' Overwrites the TCEU default with the pattern from the master detail.
        _tccPattern = _dxDetail.DrawPattern

        Me._ahuImageName = Me._dxKit.AhuImageName
        Me._ahuWidth = Me._dxKit.AhuWidth
        Me._ahuHeight = Me._dxKit.AhuHeight
        ' The picture is loaded only when the name is non-empty, the temp folder exists and
        ' the file is there. Otherwise _ahuImage stays Nothing.
        If _ahuImageName.Length > 0 AndAlso _document.AHUImages.TempFolder IsNot Nothing Then
            ' The path is stored even when the file turns out not to exist.
            Me._ahuFullPath = Path.Combine(_document.AHUImages.TempFolder.FullPath, _ahuImageName)
            If File.Exists(Me._ahuFullPath) Then
                ' Image.FromFile keeps the file open until the image is disposed.
                Me._ahuImage = Image.FromFile(Me._ahuFullPath)
            End If
        End If

        ' This runs while _lengths is still empty, because the loop below fills it afterwards.
        MakeButtonList()

        '　ボタンの文字用に外形寸法一段目をコピー
        For Each obj As KeyValuePair(Of DxInnerMark, IndoorUnit.DxInnerTube) In Me._dxKit.DxDetailTubes
            ' _lengths is new and empty here, so Add fails only if DxDetailTubes gives the
            ' same key twice.
            _lengths.Add(obj.Key, obj.Value.Length)
        Next

    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base Dispose still runs if disposing the components container
        ' throws.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DxKitProperty3))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me._okBtn = New System.Windows.Forms.Button
        Me._cancelBtn = New System.Windows.Forms.Button
        Me._bottomPanel = New System.Windows.Forms.Panel
        Me._gridPanel = New System.Windows.Forms.Panel
        Me._dataGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me._pictBox = New System.Windows.Forms.PictureBox
        Me._pictPanel = New System.Windows.Forms.Panel
        Me._contextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me._ahuImageSelectMenu = New System.Windows.Forms.ToolStripMenuItem
        Me._ahuImageResetMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.TableLayoutPanel1.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me._gridPanel.SuspendLayout()
        CType(Me._dataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._pictBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._pictPanel.SuspendLayout()
        Me._contextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me._okBtn, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me._cancelBtn, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(678, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(200, 34)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        '_okBtn
        '
        Me._okBtn.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._okBtn.Location = New System.Drawing.Point(4, 6)
        Me._okBtn.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._okBtn.Name = "_okBtn"
        Me._okBtn.Size = New System.Drawing.Size(92, 22)
        Me._okBtn.TabIndex = 0
        Me._okBtn.Tag = "D0010F0007"
        Me._okBtn.Text = "おけ"
        '
        '_cancelBtn
        '
        Me._cancelBtn.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._cancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelBtn.Location = New System.Drawing.Point(104, 6)
        Me._cancelBtn.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._cancelBtn.Name = "_cancelBtn"
        Me._cancelBtn.Size = New System.Drawing.Size(92, 22)
        Me._cancelBtn.TabIndex = 1
        Me._cancelBtn.Tag = "D0011F0000"
        Me._cancelBtn.Text = "きゃんせる"
        '
        '_bottomPanel
        '
        Me._bottomPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._bottomPanel.Controls.Add(Me.TableLayoutPanel1)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 562)
        Me._bottomPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(884, 39)
        Me._bottomPanel.TabIndex = 2
        '
        '_gridPanel
        '
        Me._gridPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._gridPanel.Controls.Add(Me._dataGrid)
        Me._gridPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._gridPanel.Location = New System.Drawing.Point(0, 442)
        Me._gridPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._gridPanel.Name = "_gridPanel"
        Me._gridPanel.Padding = New System.Windows.Forms.Padding(27, 3, 27, 3)
        Me._gridPanel.Size = New System.Drawing.Size(884, 120)
        Me._gridPanel.TabIndex = 1
        '
        '_dataGrid
        '
        Me._dataGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me._dataGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me._dataGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._dataGrid.AutoGenerateColumns = False
        Me._dataGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me._dataGrid.ColumnInfo = resources.GetString("_dataGrid.ColumnInfo")
        Me._dataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._dataGrid.EditOptions = C1.Win.C1FlexGrid.EditFlags.UseNumericEditor
        Me._dataGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me._dataGrid.Location = New System.Drawing.Point(27, 3)
        Me._dataGrid.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._dataGrid.Name = "_dataGrid"
        Me._dataGrid.Rows.Count = 5
        Me._dataGrid.Rows.DefaultSize = 18
        Me._dataGrid.Rows.Fixed = 4
        Me._dataGrid.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me._dataGrid.Size = New System.Drawing.Size(828, 112)
        Me._dataGrid.TabIndex = 0
        Me._dataGrid.UseCompatibleTextRendering = True
        '
        '_pictBox
        '
        Me._pictBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._pictBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pictBox.Location = New System.Drawing.Point(0, 0)
        Me._pictBox.Name = "_pictBox"
        Me._pictBox.Size = New System.Drawing.Size(884, 442)
        Me._pictBox.TabIndex = 3
        Me._pictBox.TabStop = False
        '
        '_pictPanel
        '
        Me._pictPanel.Controls.Add(Me._pictBox)
        Me._pictPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pictPanel.Location = New System.Drawing.Point(0, 0)
        Me._pictPanel.Name = "_pictPanel"
        Me._pictPanel.Size = New System.Drawing.Size(884, 442)
        Me._pictPanel.TabIndex = 0
        '
        '_contextMenu
        '
        Me._contextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._ahuImageSelectMenu, Me._ahuImageResetMenu})
        Me._contextMenu.Name = "_contextMenu"
        Me._contextMenu.ShowImageMargin = False
        Me._contextMenu.Size = New System.Drawing.Size(153, 70)
        '
        '_ahuImageSelectMenu
        '
        Me._ahuImageSelectMenu.Name = "_ahuImageSelectMenu"
        Me._ahuImageSelectMenu.Size = New System.Drawing.Size(152, 22)
        Me._ahuImageSelectMenu.Tag = "D0087F0003"
        Me._ahuImageSelectMenu.Text = "Select AHU image..."
        '
        '_ahuImageResetMenu
        '
        Me._ahuImageResetMenu.Name = "_ahuImageResetMenu"
        Me._ahuImageResetMenu.Size = New System.Drawing.Size(152, 22)
        Me._ahuImageResetMenu.Tag = "D0087F0004"
        Me._ahuImageResetMenu.Text = "Reset AHU image"
        '
        'DxKitProperty3
        '
        Me.AcceptButton = Me._okBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelBtn
        Me.ClientSize = New System.Drawing.Size(884, 601)
        Me.Controls.Add(Me._pictPanel)
        Me.Controls.Add(Me._gridPanel)
        Me.Controls.Add(Me._bottomPanel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DxKitProperty3"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "D0053F0050"
        Me.Text = "DxKitProperty3"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me._bottomPanel.ResumeLayout(False)
        Me._gridPanel.ResumeLayout(False)
        CType(Me._dataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._pictBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me._pictPanel.ResumeLayout(False)
        Me._contextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents lets Handles clauses attach event handlers to these designer-created controls.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _okBtn As System.Windows.Forms.Button
    Friend WithEvents _cancelBtn As System.Windows.Forms.Button
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _gridPanel As System.Windows.Forms.Panel
    Friend WithEvents _dataGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _pictBox As System.Windows.Forms.PictureBox
    Friend WithEvents _pictPanel As System.Windows.Forms.Panel
    Friend WithEvents _contextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _ahuImageSelectMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _ahuImageResetMenu As System.Windows.Forms.ToolStripMenuItem

End Class
