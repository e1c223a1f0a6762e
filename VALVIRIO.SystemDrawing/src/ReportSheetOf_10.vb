' Draws a report sheet for one tubing system: a landscape sheet with localized titles, a rendered
' diagram of the outdoor units and their connecting pipes, and cells for model name, electrical
' caption and option boards. UpdateSheet drives the work. It picks a dpi, builds a DrawSettings
' layout for that scale, then loops once per system position (one pass for an ordinary system, up
' to three for a large PAC system). In each pass it renders a bitmap through
' DrawOutdoorUnitNotInput and pastes it into the sheet. The drawing methods share state through
' fields rather than parameters: _drawSetting, _labelFont, _scaleDpi and _largePacPos. UpdateSheet
' must set all four before any drawing call.
Imports Belnedex.ExBook.EC
Imports System.Drawing
Imports VALVIRIO.SystemDrawing.Model
Imports MultiLanguageUtility.acetLanguageString

''' <summary>
''' Sheet for one tubing system. Its instance fields carry per-run drawing state, so UpdateSheet is
''' the only entry point that prepares them before DrawOutdoorUnit, DrawOutdoorUnitNotInput and
''' GetTube read them.
''' </summary>
Public Class ReportSheetOf_10
    Inherits ReportSheet

    ''' <summary>
    ''' Rows in one printed page, passed to InitializeSheet. It is also the first destination row
    ''' when extra system blocks are copied for a large PAC system.
    ''' </summary>
    Private Const _PageRowCnt As Integer = 42
    ''' <summary>
    ''' Header rows at the top of the sheet. The row block copied for each extra system starts here,
    ''' and setOutOfSpec adds this to OffsetRow to place its image below the header.
    ''' </summary>
    Private Const _HeadRowCnt As Integer = 5

    '-------------------------------------------------------
    'Sheet Item Column
    '-------------------------------------------------------
    Private Enum Ckey
        ''' <summary>
        ''' Cell keys in the sheet template that SetValue and SetImage resolve to positions. Only
        ''' System is written without a row offset. The others are written at Me.OffsetRow so each
        ''' system block gets its own copy.
        ''' </summary>
        System = 1001
        OutdoorUnit = 1002
        ''' <summary>
        ''' ImageStart and ImageEnd bound the area that SetImage fills with the rendered bitmap.
        ''' </summary>
        ImageStart = 1003
        ImageEnd = 1004
        ''' <summary>
        ''' Option board names go under this key. The row is OffsetRow plus the board dictionary
        ''' key, and the column index steps by two per outdoor unit.
        ''' </summary>
        Accessories = 1101

        ElectricalSummary = 1601
        ElectricalVoltage = 1602
        ElectricalFrequency = 1603
        ElectricalPhase = 1604

    End Enum

    ''' <summary>
    ''' Chooses which diameter GetPipeInfoText reads from a tube's pipe sizes. Balance instead reads
    ''' the system balance pipe size and shows no length.
    ''' </summary>
    Private Enum PipeTypes
        Gas
        Liquid
        Refrigerant
        Balance
    End Enum


    ''' <summary>
    ''' Location codes GetTube resolves. Codes 1 to 5 mean the tube whose single inlet is the
    ''' outdoor unit with IndexOf 0 to 4. Codes 10 to 12 mean the tube joining branch IndexOf 0→1,
    ''' 1→2 and 2→3. MainTube selects the system or per-position main tube directly.
    ''' </summary>
    Private Enum TubeLocationKeys
        None = 0
        FirstOutdoorunit = 1

        SecondOutdoorunit = 2
        ThirdOutdoorunit = 3
        ForthOutdoorunit = 4
        FifthOutdoorunit = 5

        BranchToBranch = 10
        SecondBranchToBranch = 11
        ThirdBranchToBranch = 12
        MainTube = 20

    End Enum

    ''' <summary>
    ''' Pixel layout of the diagram. The field initializers give the values at scale 1, and the
    ''' constructor rebuilds every field for a given integer scale. Derived fields are recomputed
    ''' from the already-scaled base fields in the same order as the initializers, so a new base
    ''' value must be scaled before anything that reads it.
    ''' </summary>
    Private Class DrawSettings
        'Outdoorunu ve Tube çizimi için değişkenler
        Public StartX As Integer = 70
        ''' <summary>
        ''' At scale 1 the first outdoor image's top-left corner is at (70, 30) and each image is
        ''' 80×154.
        ''' </summary>
        Public StartY As Integer = 30
        Public ImageWidth As Integer = 80
        Public ImageHeight As Integer = 154
        ''' <summary>
        ''' Horizontal pitch from one outdoor unit slot to the next: 80 + 25 = 105 at scale 1. Slot
        ''' n starts at StartX + ImageSpan * n.
        ''' </summary>
        Public ImageSpan As Integer = ImageWidth + 25
        Public ImageOffsetX As Integer = 5
        ''' <summary>
        ''' Vertical inset for labels inside an image, always twice the horizontal inset.
        ''' </summary>
        Public ImageOffsetY As Integer = ImageOffsetX * 2
        Public ImageElevationOffset As Integer = 60

        Public TubeWidth As Integer = 2
        ''' <summary>
        ''' Distance from an image's left edge to that unit's gas riser. It feeds each
        ''' *OutdoorunitTubeX value.
        ''' </summary>
        Public TubeOffset As Integer = 61

        Public TubeBetweenOffsetX As Integer = 18
        ''' <summary>
        ''' Liquid lines run TubeBetweenOffsetX left of and TubeBetweenOffsetY above the gas lines.
        ''' Refrigerant lines use twice both offsets.
        ''' </summary>
        Public TubeBetweenOffsetY As Integer = 30

        Public TubeLeft As Integer = 50
        ''' <summary>
        ''' Y of the main horizontal gas run and of the first branch's centre: 30 + 154 + 40 = 224
        ''' at scale 1.
        ''' </summary>
        Public TubeTop As Integer = StartY + ImageHeight + 40

        Public BalancePipeOffsetX As Integer = 10
        ''' <summary>
        ''' The balance pipe U shapes hang from StartY + BalancePipeOffsetY, which is also where
        ''' every vertical riser ends: 120 at scale 1.
        ''' </summary>
        Public BalancePipeOffsetY As Integer = 90

        'Branch Çizimi iççin değişkenler
        Public BranchWidth As Integer = 24
        ''' <summary>
        ''' Integer division, so an odd BranchWidth loses half a pixel here.
        ''' </summary>
        Public BranchHalfWidth As Integer = BranchWidth \ 2
        Public BranchHeight As Integer = 32
        Public BranchHalfHeight As Integer = BranchHeight \ 2
        'Branch ile tube arasında bir seviye farkı vardır. Boru o kadar tepeden verilir.
        Public BranchTubeOffset As Integer = 5

        Public TBranchWidth As Integer = 20
        ''' <summary>
        ''' Size of the T-junction image drawn centred on pipe joints.
        ''' </summary>
        Public TBranchHeight As Integer = 20

        ''' <summary>
        ''' Each branch's top equals the previous branch's bottom outlet minus half a branch height.
        ''' This staircases the chain down by BranchTubeOffset per branch. At scale 1 the tops are
        ''' 208, 213, 218 and 223.
        ''' </summary>
        Public FirstBranchLeft As Integer = StartX - 10
        Public FirstBranchRight As Integer = FirstBranchLeft + BranchWidth
        Public FirstBranchTop As Integer = TubeTop - BranchHalfHeight
        ''' <summary>
        ''' Top and bottom outlets sit BranchTubeOffset above and below the branch centre: 219 and
        ''' 229 for the first branch at scale 1. The top outlet feeds the unit riser, and the bottom
        ''' outlet feeds the next branch.
        ''' </summary>
        Public FirstBranchTopTubeY As Integer = FirstBranchTop + BranchHalfHeight - BranchTubeOffset
        Public FirstBranchBottomTubeY As Integer = FirstBranchTop + BranchHalfHeight + BranchTubeOffset
        ''' <summary>
        ''' Gas riser x for unit n is StartX + ImageSpan * (n - 1) + TubeOffset. At scale 1 that
        ''' gives 131, 236, 341, 446 and 551.
        ''' </summary>
        Public FirstOutdoorunitTubeX As Integer = StartX + TubeOffset

        Public SecondBranchLeft As Integer = FirstBranchLeft + ImageSpan
        Public SecondBranchRight As Integer = SecondBranchLeft + BranchWidth
        Public SecondBranchTop As Integer = FirstBranchBottomTubeY - BranchHalfHeight
        Public SecondBranchTopTubeY As Integer = SecondBranchTop + BranchHalfHeight - BranchTubeOffset
        Public SecondBranchBottomTubeY As Integer = SecondBranchTop + BranchHalfHeight + BranchTubeOffset
        Public SecondOutdoorunitTubeX As Integer = StartX + ImageSpan + TubeOffset

        Public ThirdBranchLeft As Integer = SecondBranchLeft + ImageSpan
        Public ThirdBranchRight As Integer = ThirdBranchLeft + BranchWidth
        Public ThirdBranchTop As Integer = SecondBranchBottomTubeY - BranchHalfHeight
        Public ThirdBranchTopTubeY As Integer = ThirdBranchTop + BranchHalfHeight - BranchTubeOffset
        Public ThirdBranchBottomTubeY As Integer = ThirdBranchTop + BranchHalfHeight + BranchTubeOffset
        Public ThirdOutdoorunitTubeX As Integer = StartX + ImageSpan * 2 + TubeOffset

        Public ForthBranchLeft As Integer = ThirdBranchLeft + ImageSpan
        Public ForthBranchRight As Integer = ForthBranchLeft + BranchWidth
        Public ForthBranchTop As Integer = ThirdBranchBottomTubeY - BranchHalfHeight
        Public ForthBranchTopTubeY As Integer = ForthBranchTop + BranchHalfHeight - BranchTubeOffset
        Public ForthBranchBottomTubeY As Integer = ForthBranchTop + BranchHalfHeight + BranchTubeOffset
        Public ForthOutdoorunitTubeX As Integer = StartX + ImageSpan * 3 + TubeOffset

        Public FifthOutdoorunitTubeX As Integer = StartX + ImageSpan * 4 + TubeOffset

        ''' <summary>
        ''' Scales the layout by an integer factor. At scale 2: StartX 140, StartY 60, ImageWidth
        ''' 160, ImageHeight 308, ImageSpan 210, TubeTop 448, FirstBranchLeft 120, FirstBranchTop
        ''' 416, outlets 438/458, and risers at 262, 472, 682, 892 and 1102.
        ''' </summary>
        Public Sub New(scaleDpi As Integer)
            Me.StartX *= scaleDpi
            Me.StartY *= scaleDpi
            Me.ImageWidth *= scaleDpi
            Me.ImageHeight *= scaleDpi
            ' Rebuilt from the scaled width rather than multiplied, so the 25-pixel gap scales
            ' too: 160 + 50 = 210 at scale 2.
            Me.ImageSpan = Me.ImageWidth + 25 * scaleDpi
            Me.ImageOffsetX *= scaleDpi
            ' Kept at twice ImageOffsetX after scaling, as in the initializer.
            Me.ImageOffsetY = Me.ImageOffsetX * 2
            Me.ImageElevationOffset *= scaleDpi

            ' Pipe thickness stays 2 pixels at every scale. Only positions grow.
            Me.TubeWidth = 2
            Me.TubeOffset *= scaleDpi

            Me.TubeBetweenOffsetX *= scaleDpi
            Me.TubeBetweenOffsetY *= scaleDpi

            Me.TubeLeft *= scaleDpi
            ' Re-derived from the scaled StartY and ImageHeight: 60 + 308 + 80 = 448 at scale 2.
            Me.TubeTop = Me.StartY + Me.ImageHeight + 40 * scaleDpi

            Me.BalancePipeOffsetX *= scaleDpi
            Me.BalancePipeOffsetY *= scaleDpi

            'Branch Çizimi iççin değişkenler
            Me.BranchWidth *= scaleDpi
            ' Half sizes come from the scaled full sizes: 48 \ 2 = 24 and 64 \ 2 = 32 at scale 2.
            Me.BranchHalfWidth = Me.BranchWidth \ 2
            Me.BranchHeight *= scaleDpi
            Me.BranchHalfHeight = Me.BranchHeight \ 2
            'Branch ile tube arasında bir seviye farkı vardır. Boru o kadar tepeden verilir.
            Me.BranchTubeOffset *= scaleDpi

            Me.TBranchWidth *= scaleDpi
            Me.TBranchHeight *= scaleDpi

            ' At scale 2: 140 - 20 = 120, with the right edge at 168.
            Me.FirstBranchLeft = Me.StartX - 10 * scaleDpi
            Me.FirstBranchRight = Me.FirstBranchLeft + Me.BranchWidth
            ' Centres the first branch on TubeTop: 448 - 32 = 416 at scale 2.
            Me.FirstBranchTop = Me.TubeTop - Me.BranchHalfHeight
            Me.FirstBranchTopTubeY = Me.FirstBranchTop + Me.BranchHalfHeight - Me.BranchTubeOffset
            Me.FirstBranchBottomTubeY = Me.FirstBranchTop + Me.BranchHalfHeight + Me.BranchTubeOffset
            Me.FirstOutdoorunitTubeX = Me.StartX + Me.TubeOffset

            Me.SecondBranchLeft = Me.FirstBranchLeft + Me.ImageSpan
            Me.SecondBranchRight = Me.SecondBranchLeft + Me.BranchWidth
            ' Hangs the second branch off the first branch's bottom outlet: 458 - 32 = 426 at
            ' scale 2, so its outlets are at 448 and 468.
            Me.SecondBranchTop = Me.FirstBranchBottomTubeY - Me.BranchHalfHeight
            Me.SecondBranchTopTubeY = Me.SecondBranchTop + Me.BranchHalfHeight - Me.BranchTubeOffset
            Me.SecondBranchBottomTubeY = Me.SecondBranchTop + Me.BranchHalfHeight + Me.BranchTubeOffset
            Me.SecondOutdoorunitTubeX = Me.StartX + Me.ImageSpan + Me.TubeOffset

            Me.ThirdBranchLeft = Me.SecondBranchLeft + Me.ImageSpan
            Me.ThirdBranchRight = Me.ThirdBranchLeft + Me.BranchWidth
            ' At scale 2 this gives a top of 436 and outlets at 458 and 478.
            Me.ThirdBranchTop = Me.SecondBranchBottomTubeY - Me.BranchHalfHeight
            Me.ThirdBranchTopTubeY = Me.ThirdBranchTop + Me.BranchHalfHeight - Me.BranchTubeOffset
            Me.ThirdBranchBottomTubeY = Me.ThirdBranchTop + Me.BranchHalfHeight + Me.BranchTubeOffset
            Me.ThirdOutdoorunitTubeX = Me.StartX + Me.ImageSpan * 2 + Me.TubeOffset

            Me.ForthBranchLeft = Me.ThirdBranchLeft + Me.ImageSpan
            Me.ForthBranchRight = Me.ForthBranchLeft + Me.BranchWidth
            ' At scale 2 this gives a top of 446 and outlets at 468 and 488.
            Me.ForthBranchTop = Me.ThirdBranchBottomTubeY - Me.BranchHalfHeight
            Me.ForthBranchTopTubeY = Me.ForthBranchTop + Me.BranchHalfHeight - Me.BranchTubeOffset
            Me.ForthBranchBottomTubeY = Me.ForthBranchTop + Me.BranchHalfHeight + Me.BranchTubeOffset
            Me.ForthOutdoorunitTubeX = Me.StartX + Me.ImageSpan * 3 + Me.TubeOffset

            ' A fifth unit has a riser but no branch, because the last unit in a chain is fed from
            ' the previous branch's bottom outlet.
            Me.FifthOutdoorunitTubeX = Me.StartX + Me.ImageSpan * 4 + Me.TubeOffset
        End Sub

    End Class

    ''' <summary>
    ''' Template keys for the static heading cells that setSheetTitle fills with localized strings.
    ''' </summary>
    Private Enum TitleCkey
        Title001 = 1
        Title011 = 11
        Title021 = 21
        Title022 = 22
        Title023 = 23
        Title024 = 24
        Title025 = 25
        Title031 = 31
        Title032 = 32
        Title033 = 33
        Title034 = 34
        Title035 = 35
        Title041 = 41
        Title051 = 51
        Title10001 = 10001
    End Enum


    ''' <summary>
    ''' Output resolution. UpdateSheet overwrites it from the quality setting before any drawing.
    ''' </summary>
    Private _dpi As Integer = 144
    Private _originDpi As Integer = 96
    ''' <summary>
    ''' Assigning the Double quotient to an Integer rounds it. 144/96 = 1.5 becomes 2, 200/96 ≈ 2.08
    ''' becomes 2, and 300/96 = 3.125 becomes 3.
    ''' </summary>
    Private _scaleDpi As Integer = _dpi / _originDpi
    ''' <summary>
    ''' Stays Nothing until UpdateSheet builds it. Every drawing method reads it, so none may run
    ''' before that.
    ''' </summary>
    Private _drawSetting As DrawSettings = Nothing

    ''' <summary>
    ''' Label font for the drawing methods. UpdateSheet creates it per system pass and disposes it
    ''' right after the image is pasted.
    ''' </summary>
    Private _labelFont As Font = Nothing
    ''' <summary>
    ''' System position being rendered. GetTube and both drawing methods use it to index
    ''' LargePACUnits and pick the per-position main tube. It holds -1 for an ordinary system, where
    ''' those lookups are not reached.
    ''' </summary>
    Private _largePacPos As GlobalModule.LargePACSysPos

    ''' <summary>
    ''' Builds a sheet for a single tubing system. It sets orientation, where the sheet is inserted,
    ''' the index labels and the new sheet's name, but it does no drawing.
    ''' </summary>
    Public Sub New(document As Document, ts As TubingSystem, pageNumber As PageNumber)

        ' The base constructor runs first so the inherited members set below exist.
        MyBase.New(document, pageNumber)

        ' Registers the system this sheet reports on. The lines below read Me.TubingSystem.
        Me._tsList.Add(ts)

        '-------------------------------------------------
        'シートの向きを設定
        '-------------------------------------------------
        Me.Orientation = OrientationMode.Landscape

        '-------------------------------------------------
        '挿入元のシート名を設定
        '-------------------------------------------------
        Me.BaseSheetName = Me.GetSheetName(10)
        ' The sheet is built from template sheet 10 and inserted after sheet 14.
        Me.InsertAfterSheetName = Me.GetSheetName(14)

        '-------------------------------------------------
        'myGroupBoxに表記する文字列を設定
        '-------------------------------------------------
        Me.IndexName = Me.TubingSystem.SystemName.Trim()
        ' The group-box sub label is the trimmed system name, a space, then the localized sheet
        ' caption. The sheet name below uses the same parts joined by an underscore.
        Me.SubIndexName = Me.TubingSystem.SystemName.Trim() + " " + Me.GetString("D0053F0012").Trim()

        '-------------------------------------------------
        'Make the name of the new sheet.
        '-------------------------------------------------
        Me._sheetName = Me.TubingSystem.SystemName.Trim() & "_" & Me.GetString("D0053F0012").Trim()

    End Sub

    ''' <summary>
    ''' Fills the sheet for this system and returns False when checkTS rejects it. In order it
    ''' writes titles, chooses a scale, lays out rows, then for each system position renders the
    ''' diagram, pastes it and writes that block's cells before moving OffsetRow to the next block.
    ''' </summary>
    Public Overrides Function UpdateSheet(exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean
        Me.Mode = ReportSheet.Modes.Output

        ' Titles are written before the validity check, so they are present even when the method
        ' returns False.
        Me.setSheetTitle(exSheet)

        ' An invalid system stops here, before any layout or drawing state is built.
        If Me.checkTS(Me.TubingSystem) = False Then
            Return False
        End If

        '--------------------------------------------------------------------
        ' set sheet scale dpi by quarity
        '--------------------------------------------------------------------
        Select Case Quarity
            ' Medium gives scale 2 and High gives scale 3 after rounding. Any other quality also
            ' gives scale 2 because 144/96 rounds up.
            Case ReportSheet.QuarityMode.Medium
                _dpi = 200
            Case ReportSheet.QuarityMode.High
                _dpi = 300
            Case Else
                _dpi = 144
        End Select
        ' Any quality other than Medium or High uses 144 dpi.
        _scaleDpi = _dpi / _originDpi
        ' The layout must be rebuilt after the dpi is chosen. A DrawSettings from an earlier call
        ' would carry the old scale.
        _drawSetting = New DrawSettings(_scaleDpi)

        ' Prepares the sheet with a 42-row page and a 5-row header before any cell is written.
        InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)
        exSheet.SetValue(Ckey.System, Me.TubingSystem.SystemName)

        ' An ordinary system counts as one block. A large PAC system takes its block count from
        ' SystemCount.
        Dim syscnt = 1
        If Me.TubingSystem.isLargePAC Then
            syscnt = Me.TubingSystem.LargePACDetail.SystemCount
        End If

        ' Each extra system needs its own copy of the rows that follow the header, so the copies
        ' must exist before the loop writes into them.
        If syscnt > 1 Then

            ' Copies a 37-row block starting after the header, once per extra system. With syscnt
            ' = 3 the copies land at rows 42 and 79.
            Dim srows = 37
            Dim toptarget = _PageRowCnt
            For i As Integer = 1 To syscnt - 1
                Me.CopyRow(exSheet, _HeadRowCnt, srows, toptarget)
                toptarget += srows
            Next

        End If

        '========================================
        'セットアップするsyscntで設定する
        '========================================
        Dim topiu As GlobalModule.LargePACSysPos
        ' The -1 sentinel makes top and bottom equal for an ordinary system, so the loop below
        ' runs exactly once.
        topiu = -1
        Dim bottomiu As GlobalModule.LargePACSysPos = -1
        If Me.TubingSystem.isLargePAC Then
            topiu = GlobalModule.LargePACSysPos.iuSys1
            ' Chooses the last position: iuSys3 for three systems, iuSys2 for two, and iuSys1 for
            ' any other count.
            If syscnt = 3 Then
                bottomiu = GlobalModule.LargePACSysPos.iuSys3
            Else
                If syscnt = 2 Then
                    bottomiu = GlobalModule.LargePACSysPos.iuSys2
                Else
                    bottomiu = GlobalModule.LargePACSysPos.iuSys1
                End If
            End If
        End If

        ' The loop steps the position by one, so it visits each LargePACSysPos value from top to
        ' bottom in turn.
        Me._largePacPos = topiu
        While Me._largePacPos <= bottomiu
            'バッファ画像準備
            Dim bmpBuffer As Bitmap = New Bitmap(610 * _scaleDpi, 267 * _scaleDpi)
            bmpBuffer.SetResolution(_dpi, _dpi)
            Dim gBuffer As Graphics = Graphics.FromImage(bmpBuffer)

            ' Two fonts with the same spec. The local one is passed as a parameter and sizes the
            ' balance pipe label, while the field is read by the other labels and by the
            ' model-name copy.
            Dim labelFont As Font = New Font("Arial", 4)
            _labelFont = New Font("Arial", 4)

            'Outdoor描画
            DrawOutdoorUnitNotInput(gBuffer, Me.TubingSystem, labelFont, 500 * _scaleDpi, Me._document.ImageManager)

            'Outdoor用のバッファー描画を貼り付ける。
            Me.SetImage(exSheet, Ckey.ImageStart, Ckey.ImageEnd, Me.OffsetRow, bmpBuffer, True)

            ' Graphics and fonts are released only after SetImage has used the bitmap. Any drawing
            ' added after this line in the pass would find _labelFont disposed.
            gBuffer.Dispose()
            bmpBuffer.Dispose()
            _labelFont.Dispose()
            labelFont.Dispose()

            With exSheet
                'ラベル値の設定

                Dim units As OutdoorUnits = Nothing
                ' The unit whose model and electrical caption are reported. It prefers the
                ' explicit set unit and otherwise takes the Master of the first unit in the list.
                ' With no units it stays Nothing and those cells are left empty.
                Dim fou As FixedOutdoorUnit = Nothing
                If Me.TubingSystem.isLargePAC Then
                    ' For large PAC the units, and below the set unit, come from the entry for the
                    ' current position.
                    units = Me.TubingSystem.LargePACUnits(Me._largePacPos).Units
                    If Me.TubingSystem.LargePACUnits(Me._largePacPos).SetUnit IsNot Nothing Then
                        fou = Me.TubingSystem.LargePACUnits(Me._largePacPos).SetUnit
                    ElseIf (units IsNot Nothing) Then
                        If (units.Count > 0) Then fou = units.ItemAt(0).Master
                    End If
                Else
                    units = Me.TubingSystem.OutdoorUnits
                    If Me.TubingSystem.SetOutdoorUnit IsNot Nothing Then
                        fou = Me.TubingSystem.SetOutdoorUnit
                    ElseIf (units IsNot Nothing) Then
                        If (units.Count > 0) Then fou = units.ItemAt(0).Master
                    End If
                End If

                'ラベル値の設定
                If units IsNot Nothing Then
                    ' Column index for the option boards. Units 0, 1 and 2 write to columns 0, 2
                    ' and 4.
                    Dim index = 0
                    For Each unit In units
                        ' Each option board dictionary key is used as a row offset within this
                        ' system's block.
                        For Each dict In unit.OptionBords
                            exSheet.SetValue(Ckey.Accessories, Me.OffsetRow + dict.Key, index, dict.Value.Name)
                        Next
                        index += 2
                    Next
                End If

                ' Model and electrical cells are written only when a representative unit was
                ' found.
                If fou IsNot Nothing Then
                    Dim strModel = String.Empty
                    ' The model name depends on the system's AntiCorrosion setting.
                    strModel = fou.ModelName(Me.TubingSystem.AntiCorrosion)
                    .SetValue(Ckey.OutdoorUnit, Me.OffsetRow, 0, strModel)

                    '-------------------------------------------------
                    '電気の情報を追記
                    '-------------------------------------------------
                    .SetValue(Ckey.ElectricalSummary, Me.OffsetRow, 0, fou.ErectricalCaptionOU)

                End If

            End With
            '異常があればデータを設定
            Me.setOutOfSpec(exSheet)

            ' Every block except the last gets a following page. OffsetRow advances by what
            ' AddNewPage returns plus 37, the same block height used when rows were copied, so the
            ' next pass writes into the next block.
            If Me._largePacPos <> bottomiu Then
                Me.OffsetRow += Me.AddNewPage(exSheet, exSheet.PageRows + Me.OffsetRow)
                Me.OffsetRow += 37
            End If

            ' After the last position the value moves past bottomiu, which ends the loop.
            Me._largePacPos += 1
        End While

        ' Returns True once all blocks are written, even if some had no reportable unit.
        Return True
    End Function

    ''' <summary>
    ''' Reports how many pages this sheet will produce and caches the count in PrePageCnt. The cache
    ''' is -1 and the return value is 0 when the system fails checkTS.
    ''' </summary>
    Public Overrides Function GetPageCnt(exSheet As ExSheet, Optional isReacquire As Boolean = False) As Integer

        If Me.checkTS(Me.TubingSystem) = False Then
            ' -1 marks the cache as a failed check, distinct from a real count.
            Me.PrePageCnt = -1
            Return 0
        End If

        Me.PrePageCnt = 1

        If Me.TubingSystem.isLargePAC Then
            ' One page per system block, matching the loop bounds in UpdateSheet.
            Me.PrePageCnt = Me.TubingSystem.LargePACDetail.SystemCount
        End If

        Return Me.PrePageCnt

    End Function

    ''' <summary>
    ''' Places the out-of-spec mark on the current block only in output mode, and only when the
    ''' system's error check flags a report error.
    ''' </summary>
    Private Sub setOutOfSpec(exSheet As ExSheet)
        If Me.Mode = ReportSheet.Modes.Output Then
            If Me.TubingSystem.ErrorCheckClass.IsReportError Then
                ' The row is the header height plus OffsetRow, so each system block gets its own
                ' mark.
                Me.SetOutOfSpecImage(exSheet, _HeadRowCnt + Me.OffsetRow, 4, 610)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the localized heading strings into the fixed title cells.
    ''' </summary>
    Private Sub setSheetTitle(exSheet As ExSheet)

        ' Each resource key resolves to localized text through GetString. The first caption is the
        ' same one used in the sheet and index names.
        exSheet.SetValue(TitleCkey.Title001, Me.GetString("D0053F0012"))
        exSheet.SetValue(TitleCkey.Title011, Me.GetString("D0020F0044"))

        exSheet.SetValue(TitleCkey.Title021, Me.GetString("D0097F0003"))
        exSheet.SetValue(TitleCkey.Title022, Me.GetString("D0097F0004"))
        exSheet.SetValue(TitleCkey.Title023, Me.GetString("D0097F0005"))
        exSheet.SetValue(TitleCkey.Title024, Me.GetString("D0097F0006"))
        exSheet.SetValue(TitleCkey.Title025, Me.GetString("D0097F0036"))

        exSheet.SetValue(TitleCkey.Title031, Me.GetString("D0019F0065"))
        exSheet.SetValue(TitleCkey.Title032, Me.GetString("D0019F0066"))
        exSheet.SetValue(TitleCkey.Title033, Me.GetString("D0019F0067"))
        exSheet.SetValue(TitleCkey.Title034, Me.GetString("D0019F0068"))
        exSheet.SetValue(TitleCkey.Title035, Me.GetString("D0019F0069"))

        exSheet.SetValue(TitleCkey.Title041, Me.GetString("D0019F0047"))

        exSheet.SetValue(TitleCkey.Title051, Me.GetString("D0100F0000"))

        ' The extra heading appears only when simple mode is on and the output target is Excel.
        If RootConstants.IsSimpleMode AndAlso Me.ProcessingMode = ReportSheet.OutputMode.Excel Then
            exSheet.SetValue(TitleCkey.Title10001, Me.GetString("D0059F0022"))
        End If
    End Sub

    ''' <summary>
    ''' Draw OutdoorUnit and Tubes
    ''' </summary>
    Private Sub DrawOutdoorUnit(g As Graphics, ts As TubingSystem, labelFont As Font, height As Integer, imageManeger As ImageManager)
        ' Renders the unit images, branch fittings and pipe lines for the current system position
        ' onto g. It works in three passes over the units: images and model labels, then pipe
        ' paths, then fittings. Pipe text labels are added afterwards by DrawOutdoorUnitNotInput.
        Dim currentPos As Point, fou As FixedOutdoorUnit = Nothing, ouCount As Integer = 0
        Dim balancePipeSize As Decimal = 0

        currentPos = New Point(0, 0)
        ' A large PAC system takes the set unit, unit count and balance size for the current
        ' position.
        If ts.isLargePAC Then
            fou = ts.LargePACUnits(Me._largePacPos).SetUnit
            ouCount = fou.SetOutdoorUnits.Count
            balancePipeSize = ts.LargePACUnits(Me._largePacPos).BalancePipeSize
        Else
            If ts.SetOutdoorUnit IsNot Nothing Then
                fou = ts.SetOutdoorUnit
                ouCount = fou.SetOutdoorUnits.Count
            ElseIf ts.OutdoorUnits.Typical IsNot Nothing Then
                fou = ts.OutdoorUnits.Typical.Master
            End If
            balancePipeSize = ts.BalancePipeSize
        End If

        ' With no unit the method returns before clearing, so the buffer keeps its initial
        ' contents.
        If fou Is Nothing Then Exit Sub

        ' At least one slot is always drawn and piped.
        If ouCount = 0 Then ouCount = 1


        Dim img As Image = Nothing
        Dim points As List(Of Point) = New List(Of Point)

        ' White background, and anti-aliasing off so the 2-pixel pipes stay crisp.
        g.Clear(Drawing.Color.White)
        g.SmoothingMode = Drawing2D.SmoothingMode.None

        ' Five fixed slots. A sixth unit or more gets no image in this pass, although the pipe
        ' loops below still run to ouCount.
        For i As Integer = 0 To 4
            currentPos.Y = _drawSetting.StartY
            ' Slot x at scale 2 is 140, 350, 560, 770 and 980.
            currentPos.X = _drawSetting.StartX + _drawSetting.ImageSpan * i


            '画像の描画
            If i <= ouCount - 1 Then
                ' Every slot shows the picture chosen for the set unit, not one per member unit.
                img = Me.getOuImage(imageManeger, fou, ts)
                g.DrawImage(img, currentPos.X, currentPos.Y, _drawSetting.ImageWidth, _drawSetting.ImageHeight)

                ' Per-slot model labels appear only for multi-unit sets. A single unit is named by
                ' DrawOutdoorUnitNotInput instead.
                If ouCount > 1 Then
                    Dim modelName = String.Empty
                    ' SetOutdoorUnits is indexed from 1, so slot i reads member i + 1.
                    modelName = CType(fou.SetOutdoorUnits(i + 1), FixedOutdoorUnit).ModelName(ts.AntiCorrosion)
                    ' A fixed four-character prefix is dropped to keep the label short inside the
                    ' image.
                    If modelName.Substring(0, 4) = "MMY-" Then
                        modelName = modelName.Substring(4)
                    End If
                    modelName = "Model:" & modelName
                    ' A fresh copy of the field font is used inside Using, so disposing it does
                    ' not affect _labelFont.
                    Using labelFont2 As Font = New Font(Me._labelFont.Name, Me._labelFont.Size)
                        Dim size = g.MeasureString(modelName, labelFont2) '文字列の大きさをおおまかに測っておく
                        ' Centres the text in the image's inner width. At scale 2 with 60-pixel
                        ' text in slot 0: 140 + 10 + (160 - 20 - 60) / 2 + 3 = 193, at y = 60 + 20
                        ' + 22 = 102.
                        Dim currentP = New Point(currentPos.X + _drawSetting.ImageOffsetX + CInt((_drawSetting.ImageWidth - _drawSetting.ImageOffsetX * 2 - size.Width) / 2) + 3, _drawSetting.StartY + _drawSetting.ImageOffsetY + 11 * _scaleDpi)
                        g.DrawString(modelName, labelFont2, System.Drawing.Brushes.Black, currentP)

                    End Using

                End If
            End If

        Next

        '-----------------------------------
        'Branch用Top座標を計算する
        '-----------------------------------
        Dim branchTop As Integer

        ' First branch top plus half its height equals TubeTop, the y of the main horizontal gas
        ' run.
        branchTop = _drawSetting.FirstBranchTop + _drawSetting.BranchHalfHeight

        Dim x As Integer
        Dim y As Integer

        '-----------------------------------
        'Draw OU Common Pipe
        '-----------------------------------
        x = _drawSetting.TubeLeft
        y = branchTop

        Dim rc As Rectangle

        ' The common gas trunk is a filled bar centred on TubeLeft that runs from the main run
        ' down to the height argument. At scale 2 with height 1000 it is (99, 447, 2, 552), and
        ' the bitmap clips whatever lies past its edge.
        rc = New Rectangle(x - _drawSetting.TubeWidth \ 2, y - _drawSetting.TubeWidth \ 2, _drawSetting.TubeWidth, height - y)

        g.FillRectangle(Brushes.Black, rc)

        Dim tubePen As Pen, pen3 As Pen, penA As Pen

        ' tubePen draws gas, liquid and refrigerant lines. pen3 draws balance pipes in dark gray.
        tubePen = New Pen(Color.Black, _drawSetting.TubeWidth)
        pen3 = New Pen(Color.DarkGray, 2)
        penA = New Pen(Color.Black, 2)

        'Brach画像読み込み
        Dim branchImageTRight As Image
        Dim branchImageT As Image

        ' Fitting images are fetched by name from the image manager.
        branchImageTRight = imageManeger.GetImage("tc_branch_Right")
        branchImageT = imageManeger.GetImage("BranchT_Top")

        'Draw OU1 - OU2...
        points = New List(Of Point)
        Dim x2 As Integer = 0


        ' Balance pipes are drawn only when a balance size is set. Each one is a U shape linking
        ' two neighbouring units.
        If balancePipeSize > 0 Then

            For loop2 = 1 To ouCount

                ' At this point x2 equals (loop2 - 1) * ImageSpan, so each U runs from the
                ' previous unit's slot to this unit's slot.
                If loop2 > 1 Then

                    'x, yは OUn-> OUn+1 連絡配管
                    points.Clear()

                    ' At scale 2 with loop2 = 2 the U runs (160,240), (160,300), (370,300),
                    ' (370,240): down 30*scale, across one span, then back up.
                    points.Add(New Point(_drawSetting.StartX + (x2 - _drawSetting.ImageSpan) + _drawSetting.BalancePipeOffsetX, _drawSetting.StartY + _drawSetting.BalancePipeOffsetY))
                    points.Add(New Point(_drawSetting.StartX + (x2 - _drawSetting.ImageSpan) + _drawSetting.BalancePipeOffsetX, _drawSetting.StartY + _drawSetting.BalancePipeOffsetY + 30 * _scaleDpi))
                    points.Add(New Point(_drawSetting.StartX + x2 + _drawSetting.BalancePipeOffsetX, _drawSetting.StartY + _drawSetting.BalancePipeOffsetY + 30 * _scaleDpi))
                    points.Add(New Point(_drawSetting.StartX + x2 + _drawSetting.BalancePipeOffsetX, _drawSetting.StartY + _drawSetting.BalancePipeOffsetY))
                    g.DrawLines(pen3, points.ToArray())

                    ' The size label is drawn once, beside the first U, because every balance pipe
                    ' has the same size.
                    If loop2 = 2 Then

                        Dim realInfoText = FixedDatas.GetPipeDiameterText(ts.Document, balancePipeSize, False)

                        Using labelFontSize6 As Font = New Font(labelFont.Name, labelFont.Size)
                            Dim realInfoSize = g.MeasureString(realInfoText, labelFontSize6)

                            ' Right-aligned against the first U's left drop, with its bottom on
                            ' the U's lower edge. At scale 2 that is x = 160 - width and y = 300 -
                            ' height.
                            g.DrawString(realInfoText, labelFontSize6, Brushes.Black, New PointF(_drawSetting.StartX + _drawSetting.BalancePipeOffsetX - realInfoSize.Width, _drawSetting.StartY - realInfoSize.Height + _drawSetting.BalancePipeOffsetY + 30 * _scaleDpi))
                        End Using
                    End If

                End If
                x2 += _drawSetting.ImageSpan
            Next
        End If

        ' x2 is reset so the next loop again counts slot offsets from zero.
        x2 = 0
        '-----------------------------------
        'Outdoorとの配管を描画(主にstartのy座標 -> outdoor)
        '-----------------------------------
        For loop2 = 1 To ouCount
            Dim xOffset As Integer = 0
            ' The y for unit n steps down by BranchTubeOffset per unit, matching the staircase of
            ' branch tops in DrawSettings.
            Dim yOffset As Integer = (loop2 - 1) * _drawSetting.BranchTubeOffset

            points.Clear()

            '-----------------------------------
            'Branch(Fo*) -> Branch(F*)
            'Fx or Main Tube -> Branch(F*)
            '-----------------------------------
            Select Case loop2
                ' Unit 1 is fed from the trunk: up from the height argument to the main run, then
                ' right to the first branch's left edge.
                Case 1
                    '0番のブランチ
                    points.Add(New Point(x + x2, height))
                    points.Add(New Point(x + x2, y))
                    points.Add(New Point(_drawSetting.FirstBranchLeft, y))
                ' Later units are fed from the previous branch's right edge to this branch's left
                ' edge. At scale 2 with loop2 = 2 that is from x 168 to 330 at y 458, the first
                ' branch's bottom outlet.
                Case Is > 1
                    'Branch(Fo*)からその他Branch(F*)への配管

                    points.Add(New Point(_drawSetting.FirstBranchLeft - _drawSetting.ImageSpan + x2 + _drawSetting.BranchWidth, y + yOffset))
                    points.Add(New Point(_drawSetting.FirstBranchLeft + x2, y + yOffset))

            End Select
            g.DrawLines(tubePen, points.ToArray())


            '-----------------------------------
            'Branch(F*) -> Branch(Fi*) or Branch(Fo*)
            'Branch(Fo*) -> Branch(Fi*) or Branch(Fo*)
            '-----------------------------------
            points.Clear()

            ' The last unit has no branch of its own, so its line continues straight from the
            ' incoming level to its riser. Other units leave from their branch's top outlet.
            If loop2 = ouCount Then
                points.Add(New Point(_drawSetting.FirstBranchLeft + x2, y + yOffset))
                points.Add(New Point(_drawSetting.FirstOutdoorunitTubeX + x2, y + yOffset))
            Else
                ' At scale 2 unit 1 leaves at (168, 438) and runs to its riser at x 262.
                points.Add(New Point(_drawSetting.FirstBranchLeft + x2 + _drawSetting.BranchWidth, y + yOffset - _drawSetting.BranchTubeOffset))
                points.Add(New Point(_drawSetting.FirstOutdoorunitTubeX + x2, y + yOffset - _drawSetting.BranchTubeOffset))
            End If

            ' Every riser ends at StartY + BalancePipeOffsetY, which is 240 at scale 2.
            points.Add(New Point(_drawSetting.FirstOutdoorunitTubeX + x2, _drawSetting.StartY + _drawSetting.BalancePipeOffsetY))

            g.DrawLines(tubePen, points.ToArray())

            '-----------------------------------
            '1番めOU -> OU1 Gas連結
            '-----------------------------------
            xOffset = _drawSetting.TubeBetweenOffsetX
            ' Liquid path: offset left and up from the gas path by the between-offsets.
            ' DrawOutdoorUnitNotInput labels it with the liquid size.
            yOffset = _drawSetting.TubeBetweenOffsetY

            points.Clear()

            ' Only unit 1 adds the vertical trunk segment. Later units reuse that trunk.
            If loop2 = 1 Then
                points.Add(New Point(x - xOffset + x2, height))
            End If

            ' Each unit redraws the horizontal from the trunk x to its own riser, so the runs
            ' overlap into one line. At scale 2 this is y 388, ending at x 226 for unit 1.
            points.Add(New Point(x - xOffset, y - yOffset))
            points.Add(New Point(_drawSetting.FirstOutdoorunitTubeX - xOffset + x2, y - yOffset))
            points.Add(New Point(_drawSetting.FirstOutdoorunitTubeX - xOffset + x2, _drawSetting.StartY + _drawSetting.BalancePipeOffsetY))
            g.DrawLines(tubePen, points.ToArray())

            ' The refrigerant path exists only for 3-way systems and uses double offsets.
            If ts.SystemDivision.Is3way Then
                '-----------------------------------
                '1番めOU -> OU1 Refrigerant連結
                '-----------------------------------
                xOffset = _drawSetting.TubeBetweenOffsetX * 2
                yOffset = _drawSetting.TubeBetweenOffsetY * 2

                points.Clear()

                If loop2 = 1 Then
                    points.Add(New Point(x - xOffset + x2, height))
                End If

                ' With one unit the refrigerant horizontal is at the main run minus twice the
                ' offset. With more units it sits relative to the second branch's bottom outlet.
                ' At scale 2 that is y 328 or 348.
                If ouCount = 1 Then
                    points.Add(New Point(x - xOffset, y - yOffset))
                    points.Add(New Point(_drawSetting.FirstOutdoorunitTubeX - xOffset + x2, y - yOffset))
                Else
                    points.Add(New Point(x - xOffset, _drawSetting.SecondBranchBottomTubeY - yOffset))
                    points.Add(New Point(_drawSetting.FirstOutdoorunitTubeX - xOffset + x2, _drawSetting.SecondBranchBottomTubeY - yOffset))
                End If

                points.Add(New Point(_drawSetting.FirstOutdoorunitTubeX - xOffset + x2, _drawSetting.StartY + _drawSetting.BalancePipeOffsetY))
                g.DrawLines(tubePen, points.ToArray())

            End If

            ' Moves to the next slot for the next unit.
            x2 += _drawSetting.ImageSpan
        Next

        ' Third pass: fittings drawn over the pipe lines.
        x2 = 0
        '------------------------------------------------------------------------
        '2nd~OUとの配管を描画(branch-> DischargeTop or Outdoor -> Main tube)
        '------------------------------------------------------------------------
        For loop2 = 1 To ouCount
            Dim xOffset As Integer = 0
            Dim yOffset As Integer = 0

            ' Every unit except the last has a branch image at its staircase position. Slots
            ' beyond the fourth have no case.
            If loop2 < ouCount Then
                Select Case loop2
                    Case 1
                        ' At scale 2 the first branch image is drawn at (120, 416) with size
                        ' 48×64.
                        g.DrawImage(branchImageTRight, _drawSetting.FirstBranchLeft, _drawSetting.FirstBranchTop, _drawSetting.BranchWidth, _drawSetting.BranchHeight)
                    Case 2
                        g.DrawImage(branchImageTRight, _drawSetting.SecondBranchLeft, _drawSetting.SecondBranchTop, _drawSetting.BranchWidth, _drawSetting.BranchHeight)
                    Case 3
                        g.DrawImage(branchImageTRight, _drawSetting.ThirdBranchLeft, _drawSetting.ThirdBranchTop, _drawSetting.BranchWidth, _drawSetting.BranchHeight)
                    Case 4
                        g.DrawImage(branchImageTRight, _drawSetting.ForthBranchLeft, _drawSetting.ForthBranchTop, _drawSetting.BranchWidth, _drawSetting.BranchHeight)
                End Select
            End If

            xOffset = _drawSetting.TubeBetweenOffsetX
            yOffset = _drawSetting.TubeBetweenOffsetY

            'Outdoor -> Main Tube Gas
            If loop2 < ouCount Then
                ' T fitting at the point where a non-last unit's liquid riser meets the liquid
                ' horizontal. At scale 2 unit 1's fitting is at (206, 368) with size 40×40,
                ' centred on (226, 388).
                g.DrawImage(branchImageT, _drawSetting.FirstOutdoorunitTubeX - xOffset + x2 - _drawSetting.TBranchWidth \ 2, y - yOffset - _drawSetting.TBranchHeight \ 2, _drawSetting.TBranchWidth, _drawSetting.TBranchHeight)
            End If

            ' Same junction fitting on the refrigerant path for 3-way systems.
            If ts.SystemDivision.Is3way Then
                'Outdoor -> Main Tube Refrigerant
                xOffset = _drawSetting.TubeBetweenOffsetX * 2
                yOffset = _drawSetting.TubeBetweenOffsetY * 2

                If loop2 < ouCount Then
                    If ouCount = 1 Then
                        g.DrawImage(branchImageT, _drawSetting.FirstOutdoorunitTubeX - xOffset + x2 - _drawSetting.TBranchWidth \ 2, y - yOffset - _drawSetting.TBranchHeight \ 2, _drawSetting.TBranchWidth, _drawSetting.TBranchHeight)
                    Else
                        g.DrawImage(branchImageT, _drawSetting.FirstOutdoorunitTubeX - xOffset + x2 - _drawSetting.TBranchWidth \ 2, _drawSetting.SecondBranchBottomTubeY - yOffset - _drawSetting.TBranchHeight \ 2, _drawSetting.TBranchWidth, _drawSetting.TBranchHeight)
                    End If
                End If
            End If

            If balancePipeSize > 0 Then
                '1番め以外（3個以上OUがある場合）Gas連絡配管のT字架橋表示
                If loop2 > 2 Then
                    ' Marks the point where two balance U shapes share a drop, which first happens
                    ' at the third unit. At scale 2 with loop2 = 3 it is centred on (370, 300).
                    g.DrawImage(branchImageT, _drawSetting.StartX + (x2 - _drawSetting.ImageSpan) + _drawSetting.BalancePipeOffsetX - _drawSetting.TBranchWidth \ 2, _drawSetting.StartY + _drawSetting.BalancePipeOffsetY + 30 * _scaleDpi - _drawSetting.TBranchHeight \ 2, _drawSetting.TBranchWidth, _drawSetting.TBranchHeight)
                End If
            End If

            x2 += _drawSetting.ImageSpan
        Next

        ' The pens are released here. The fitting images come from the image manager and are not
        ' disposed.
        tubePen.Dispose()
        pen3.Dispose()
        penA.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the pipe diagram, then overlays the pipe size and length labels, unit names,
    ''' elevations and branch model names for the current system position.
    ''' </summary>
    Private Sub DrawOutdoorUnitNotInput(g As Graphics, ts As TubingSystem, labelFont As Font, height As Integer, imageManeger As ImageManager)

        ' Must run first, because DrawOutdoorUnit clears the canvas to white and would erase any
        ' label drawn earlier.
        Call DrawOutdoorUnit(g, ts, labelFont, height, imageManeger)

        Dim fou As FixedOutdoorUnit = Nothing, ouCount As Integer = 0, ous As OutdoorUnits = Nothing
        Dim branches As Branches = Nothing, tubes As Tubes = Nothing

        ' Units, branches and connecting tubes come from the large PAC entry for the current
        ' position, or from the system itself otherwise.
        If ts.isLargePAC Then
            fou = ts.LargePACUnits(Me._largePacPos).SetUnit
            ouCount = fou.SetOutdoorUnits.Count
            ous = ts.LargePACUnits(Me._largePacPos).Units
            branches = ts.LargePACUnits(Me._largePacPos).OuBranches
            tubes = ts.LargePACUnits(Me._largePacPos).OuTubes
        Else
            If ts.SetOutdoorUnit IsNot Nothing Then
                fou = ts.SetOutdoorUnit
                ouCount = fou.SetOutdoorUnits.Count
            ElseIf ts.OutdoorUnits.Typical IsNot Nothing Then
                fou = ts.OutdoorUnits.Typical.Master
            End If
            ous = ts.OutdoorUnits
            branches = ts.OuConnectBranches
            tubes = ts.OuConnectTubes
        End If

        If fou Is Nothing Then Exit Sub

        ' Matches DrawOutdoorUnit so the labels line up with what was drawn.
        If ouCount = 0 Then ouCount = 1

        Dim text As String = ""
        Dim size As SizeF
        Dim labelPoint As PointF
        Dim tb As Tube

        ' Slot counter for the name and elevation labels. Each unit's text is centred over slot
        ' loop2.
        Dim loop2 As Integer = 0
        'Label Outdoor
        If ouCount = 1 Then
            '-----------------------------------------------------
            ' Outdoor *-----* IndoorUnit *--Short---Gas---Short--* Branch                               Other side
            '                                                      |---Short---Gas---a---Liquid---a---* Branch      to Header(2)
            '                                                      * Branch      to Header(1)                      to Refrigerant  *-----------*
            ' (F*= Fa + Fb)
            '-----------------------------------------------------

            tb = Me.GetTube(ts, tubes, TubeLocationKeys.MainTube)
            ' Single unit: only the main tube's sizes are shown, each placed so its bottom sits on
            ' its own horizontal line near the trunk.
            If Not tb Is Nothing Then
                text = Me.GetPipeInfoText(tb, PipeTypes.Gas)
                size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                ' At scale 2 the gas label's bottom is at 448, the main run.
                labelPoint = New PointF(_drawSetting.TubeLeft, _drawSetting.FirstBranchTop + _drawSetting.BranchHalfHeight - size.Height) 'OUがどのくらいの大きさか測れないので仮で描画
                g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

                text = Me.GetPipeInfoText(tb, PipeTypes.Liquid)
                size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                ' The liquid label sits on the liquid line, 36 left and 60 up at scale 2.
                labelPoint = New PointF(_drawSetting.TubeLeft - _drawSetting.TubeBetweenOffsetX, _drawSetting.FirstBranchTop + _drawSetting.BranchHalfHeight - _drawSetting.TubeBetweenOffsetY - size.Height) 'OUがどのくらいの大きさか測れないので仮で描画
                g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

                If ts.SystemDivision.Is3way Then
                    text = Me.GetPipeInfoText(tb, PipeTypes.Refrigerant)
                    size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                    labelPoint = New PointF(_drawSetting.TubeLeft - _drawSetting.TubeBetweenOffsetX * 2, _drawSetting.FirstBranchTop + _drawSetting.BranchHalfHeight - _drawSetting.TubeBetweenOffsetY * 2 - size.Height) 'OUがどのくらいの大きさか測れないので仮で描画
                    g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)
                End If
            End If

            '-----------------------------------------------------
            ' Outdoor ----Gas(Main Tube 1Branch)----* Indoor
            '-----------------------------------------------------
            Dim fixedou = ous.ItemAt(0)

            ' Label Model
            text = "Name:" & fixedou.DetailName
            size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
            ' Centred like the model label but without the +3 nudge, at StartY + ImageOffsetY +
            ' 5*scale, which is 90 at scale 2.
            labelPoint = New Point(Me._drawSetting.StartX + _drawSetting.ImageSpan * loop2 + _drawSetting.ImageOffsetX + CInt((_drawSetting.ImageWidth - _drawSetting.ImageOffsetX * 2 - size.Width) / 2), _drawSetting.StartY + _drawSetting.ImageOffsetY + 5 * _scaleDpi)
            g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

            ' A single unit has no branch and no unit-tube labels, so nothing more is drawn.
            Exit Sub
        End If

        '-----------------------------------------------------
        ' Main Tube ----Gas / Liquid / Refrigerant
        '-----------------------------------------------------
        tb = Me.GetTube(ts, tubes, TubeLocationKeys.MainTube)
        ' Multi-unit main tube labels go near the trunk. GetTube can return Nothing, and then the
        ' labels are skipped.
        If Not tb Is Nothing Then
            text = Me.GetPipeInfoText(tb, PipeTypes.Gas)
            size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
            ' Fixed y of 250*scale, which is 500 at scale 2, on the vertical trunk below the main
            ' run.
            labelPoint = New PointF(_drawSetting.TubeLeft, 250 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
            g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

            text = Me.GetPipeInfoText(tb, PipeTypes.Liquid)
            size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
            labelPoint = New PointF(_drawSetting.TubeLeft - _drawSetting.TubeBetweenOffsetX, _drawSetting.TubeTop - _drawSetting.TubeBetweenOffsetY - size.Height) 'OUがどのくらいの大きさか測れないので仮で描画
            g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

            If ts.SystemDivision.Is3way Then
                text = Me.GetPipeInfoText(tb, PipeTypes.Refrigerant)
                size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                ' Placed against the multi-unit refrigerant line, which sits relative to the
                ' second branch's bottom outlet, minus a further TubeWidth.
                labelPoint = New PointF(_drawSetting.TubeLeft - _drawSetting.TubeBetweenOffsetX * 2, _drawSetting.SecondBranchBottomTubeY - _drawSetting.TubeBetweenOffsetY * 2 - size.Height - _drawSetting.TubeWidth) 'OUがどのくらいの大きさか測れないので仮で描画
                g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)
            End If
        End If

        '-----------------------------------------------------
        '1st Outdoor ----Gas(Main Tube or Branch)----* 1st Indoor
        '-----------------------------------------------------
        tb = Me.GetTube(ts, tubes, TubeLocationKeys.FirstOutdoorunit)
        ' GetPipeInfoText returns an empty string for a missing tube, so the label simply does not
        ' show.
        text = Me.GetPipeInfoText(tb, PipeTypes.Gas)
        size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
        ' Just right of the riser, with its bottom on the top outlet. At scale 2 that is (263, 438
        ' - height).
        labelPoint = New PointF(_drawSetting.FirstOutdoorunitTubeX + _drawSetting.TubeWidth \ 2, _drawSetting.FirstBranchTopTubeY - size.Height) 'OUがどのくらいの大きさか測れないので仮で描画
        ' A white band is painted first so the text stays readable where it crosses pipe lines.
        DrawStringBackColor(g, size, labelPoint)
        g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

        '-----------------------------------------------------
        '1st Outdoor ----Liquid(Sub Tube)----* 1st Indoor
        '-----------------------------------------------------
        text = Me.GetPipeInfoText(tb, PipeTypes.Liquid)
        size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
        ' Below the balance pipes at StartY + BalancePipeOffsetY + 40*scale. At scale 2 that is
        ' (228, 320).
        labelPoint = New PointF(_drawSetting.FirstOutdoorunitTubeX - _drawSetting.TubeBetweenOffsetX + _drawSetting.TubeWidth, _drawSetting.StartY + _drawSetting.BalancePipeOffsetY + 40 * _scaleDpi)
        DrawStringBackColor(g, size, labelPoint)
        g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

        '-----------------------------------------------------
        '1st Outdoor ----  Refrigerant(Main Tube or Branch) ----* 1st Indoor
        '-----------------------------------------------------
        If ts.SystemDivision.Is3way Then
            text = Me.GetPipeInfoText(tb, PipeTypes.Refrigerant)
            size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
            ' Right-aligned to the left of the refrigerant riser. At scale 2 that is (188 - width,
            ' 306).
            labelPoint = New PointF(_drawSetting.FirstOutdoorunitTubeX - _drawSetting.TubeBetweenOffsetX * 2 - size.Width - _drawSetting.TubeWidth, _drawSetting.FirstBranchTopTubeY - _drawSetting.TubeBetweenOffsetY * 2 - 6 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
            DrawStringBackColor(g, size, labelPoint)
            g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)
        End If

        Dim fixedou1 = ous.ItemAt(0)

        text = "Name:" & fixedou1.DetailName
        size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
        ' loop2 is still 0 here, so this centres over slot 0.
        labelPoint = New Point(Me._drawSetting.StartX + _drawSetting.ImageSpan * loop2 + _drawSetting.ImageOffsetX + CInt((_drawSetting.ImageWidth - _drawSetting.ImageOffsetX * 2 - size.Width) / 2), _drawSetting.StartY + _drawSetting.ImageOffsetY + 5 * _scaleDpi)
        g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

        '-----------------------------------------------------
        ' Outdoor ---- Branch(Fo) ----* Indoor
        '-----------------------------------------------------
        Dim br = branches.ItemAt(0)
        ' The first branch's model name is drawn only when it has a Master and the document's
        ' ShowBranchName option is on.
        If Not br.Master Is Nothing Then
            '対象分岐「FO側」タイプ表示
            text = br.Master.ModelName
            If ts.Document.Properties.ShowBranchName Then
                size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                labelPoint = New PointF(_drawSetting.FirstBranchLeft - 10 * _scaleDpi, _drawSetting.FirstBranchBottomTubeY - (_drawSetting.BranchHeight \ 2) - size.Height) 'OUがどのくらいの大きさか測れないので仮で描画
                g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)
            End If
        End If
        ' Later labels refer to slot 1.
        loop2 += 1

        '-----------------------------------------------------
        '2nd Outdoor ----Gas(Main Tube or Branch)----* 2nd Indoor
        '-----------------------------------------------------
        tb = Me.GetTube(ts, tubes, TubeLocationKeys.SecondOutdoorunit)
        text = Me.GetPipeInfoText(tb, PipeTypes.Gas)
        size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
        ' Each unit's gas label y is fixed and staggered: 210, 220, 230 and 240 times the scale
        ' for units 2 to 5.
        labelPoint = New PointF(_drawSetting.SecondOutdoorunitTubeX + _drawSetting.TubeWidth \ 2, 210 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
        DrawStringBackColor(g, size, labelPoint)
        g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

        '----------------------------------------------------- 160208追加
        '2nd Outdoor ----Liquid(Sub Tube)----* 2nd Indoor
        '-----------------------------------------------------
        text = Me.GetPipeInfoText(tb, PipeTypes.Liquid)
        size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
        ' Below the balance pipes, just left of the second unit's riser, like unit 1.
        labelPoint = New PointF(_drawSetting.SecondOutdoorunitTubeX + (_drawSetting.TubeWidth \ 2) - _drawSetting.TubeBetweenOffsetX, _drawSetting.StartY + _drawSetting.BalancePipeOffsetY + 40 * _scaleDpi)
        DrawStringBackColor(g, size, labelPoint)
        g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

        '-----------------------------------------------------
        '2nd Outdoor * 3 Y ----  Refrigerant(Main Tube or Branch) ----* 2nd Indoor
        '-----------------------------------------------------
        If ts.SystemDivision.Is3way Then
            text = Me.GetPipeInfoText(tb, PipeTypes.Refrigerant)
            size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
            labelPoint = New PointF(_drawSetting.SecondOutdoorunitTubeX - _drawSetting.TubeWidth - _drawSetting.TubeBetweenOffsetX * 2 - size.Width, _drawSetting.FirstBranchTopTubeY - _drawSetting.TubeBetweenOffsetY * 2 - 6 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
            DrawStringBackColor(g, size, labelPoint)
            g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)
        End If

        '-----------------------------------------------------
        '2nd Outdoor ---- Indoor
        '-----------------------------------------------------

        Dim fixedou2 = ous.ItemAt(1)

        ' Centred over slot 1, at 350 + 10 + (140 - width) / 2 at scale 2.
        text = "Name:" & fixedou2.DetailName
        size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
        labelPoint = New Point(Me._drawSetting.StartX + _drawSetting.ImageSpan * loop2 + _drawSetting.ImageOffsetX + CInt((_drawSetting.ImageWidth - _drawSetting.ImageOffsetX * 2 - size.Width) / 2), _drawSetting.StartY + _drawSetting.ImageOffsetY + 5 * _scaleDpi)
        g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

        ' Elevation is converted from base units to the document's length unit, with the unit text
        ' attached. The first unit gets no elevation label.
        text = "Elevation:" & ts.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, fixedou2.Elevation, False)
        size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
        ' Drawn 12*scale below the name line, at 17*scale instead of 5*scale.
        labelPoint = New Point(Me._drawSetting.StartX + _drawSetting.ImageSpan * loop2 + _drawSetting.ImageOffsetX + CInt((_drawSetting.ImageWidth - _drawSetting.ImageOffsetX * 2 - size.Width) / 2), _drawSetting.StartY + _drawSetting.ImageOffsetY + 17 * _scaleDpi)
        g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

        loop2 += 1

        ' The third and later units exist only when ouCount exceeds 2, and each deeper level is
        ' nested in the one before.
        If ouCount > 2 Then
            '-----------------------------------------------------
            '3rd Outdoor
            '-----------------------------------------------------
            '-----------------------------------------------------
            '3rd Outdoor ----Gas(Main Tube or Branch)----* 3rd Indoor
            '-----------------------------------------------------
            tb = Me.GetTube(ts, tubes, TubeLocationKeys.ThirdOutdoorunit)
            text = Me.GetPipeInfoText(tb, PipeTypes.Gas)
            size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
            labelPoint = New PointF(_drawSetting.ThirdOutdoorunitTubeX + _drawSetting.TubeWidth \ 2, 220 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
            DrawStringBackColor(g, size, labelPoint)
            g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

            '-----------------------------------------------------
            '3rd Outdoor ----Liquid(Sub Tube or Branch)----* 3rd Indoor
            '-----------------------------------------------------
            text = Me.GetPipeInfoText(tb, PipeTypes.Liquid)
            size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
            ' The default applies when this is the last unit: right-aligned left of the liquid
            ' riser above the liquid horizontal. At scale 2 that is (645 - width, 386 - height).
            labelPoint = New PointF(_drawSetting.ThirdOutdoorunitTubeX + (_drawSetting.TubeWidth \ 2) - _drawSetting.TubeBetweenOffsetX - size.Width - _drawSetting.TubeWidth, _drawSetting.TubeTop - _drawSetting.TubeBetweenOffsetY - size.Height - _drawSetting.TubeWidth)
            ' When a further unit follows, the label moves below the balance pipes, as for units 1
            ' and 2.
            If ouCount > 3 Then
                labelPoint = New PointF(_drawSetting.ThirdOutdoorunitTubeX + (_drawSetting.TubeWidth \ 2) - _drawSetting.TubeBetweenOffsetX, _drawSetting.StartY + _drawSetting.BalancePipeOffsetY + 40 * _scaleDpi)
            End If
            DrawStringBackColor(g, size, labelPoint)
            g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

            '-----------------------------------------------------
            '3rd Outdoor * 3
            '-----------------------------------------------------
            '-----------------------------------------------------
            '3rd Outdoor ----  Refrigerant(Main Tube or Branch)----* 3rd Indoor
            '-----------------------------------------------------
            If ts.SystemDivision.Is3way Then
                text = Me.GetPipeInfoText(tb, PipeTypes.Refrigerant)
                size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                labelPoint = New PointF(_drawSetting.ThirdOutdoorunitTubeX + (_drawSetting.TubeWidth \ 2) - _drawSetting.TubeBetweenOffsetX * 2 - size.Width - _drawSetting.TubeWidth, _drawSetting.SecondBranchBottomTubeY - _drawSetting.TubeBetweenOffsetY * 2 - size.Height - _drawSetting.TubeWidth - 12 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
                DrawStringBackColor(g, size, labelPoint)
                g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)
            End If

            '-----------------------------------------------------
            ' Branch(Fi2) ----Gas(Sub Tube(Branch to Branch))----* Branch(Fo3)
            '-----------------------------------------------------
            tb = Me.GetTube(ts, tubes, TubeLocationKeys.BranchToBranch)
            ' The tube joining branches 0 and 1 exists only from three units up, because two units
            ' have a single branch.
            text = Me.GetPipeInfoText(tb, PipeTypes.Gas)
            size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
            ' Centred in the gap between the first and second branch images, just under the bottom
            ' outlet. At scale 2 that is x = (168 + 330) / 2 - width/2 = 249 - width/2 and y =
            ' 461.
            labelPoint = New Point((_drawSetting.FirstBranchRight + _drawSetting.SecondBranchLeft) / 2 - (size.Width / 2), _drawSetting.FirstBranchBottomTubeY + (_drawSetting.TubeWidth \ 2) + 1 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
            g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

            '-----------------------------------------------------
            ' Branch(Fi2) ----Liquid(Main or Sub Tube(Branch to Branch))----* Branch(Fo3)
            '-----------------------------------------------------
            text = Me.GetPipeInfoText(tb, PipeTypes.Liquid)
            size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
            ' Centred between units 1 and 2's liquid risers (226 and 436 at scale 2, midpoint
            ' 331), half a text height above the liquid level.
            labelPoint = New Point((_drawSetting.FirstOutdoorunitTubeX - _drawSetting.TubeBetweenOffsetX + (_drawSetting.SecondOutdoorunitTubeX - _drawSetting.TubeBetweenOffsetX)) / 2 - (size.Width / 2), _drawSetting.FirstBranchBottomTubeY - _drawSetting.TubeBetweenOffsetY - (size.Height / 2)) 'OUがどのくらいの大きさか測れないので仮で描画
            g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

            '-----------------------------------------------------
            ' Branch(Fi2) ----* Refrigerant(Main or Sub Tube(Branch to Branch))----* Branch(Fo3)
            '-----------------------------------------------------
            If ts.SystemDivision.Is3way Then
                text = Me.GetPipeInfoText(tb, PipeTypes.Refrigerant)
                size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                ' Centred between the refrigerant risers and shifted right by 15*scale.
                labelPoint = New Point((_drawSetting.FirstOutdoorunitTubeX - _drawSetting.TubeBetweenOffsetX * 2 + (_drawSetting.SecondOutdoorunitTubeX - _drawSetting.TubeBetweenOffsetX * 2)) / 2 - (size.Width / 2) + 15 * _scaleDpi, _drawSetting.FirstBranchBottomTubeY + (_drawSetting.TubeWidth \ 2) - _drawSetting.TubeBetweenOffsetY * 2 + (size.Height / 2)) 'OUがどのくらいの大きさか測れないので仮で描画
                g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)
            End If

            '-----------------------------------------------------
            ' Outdoor (Fo3) ---- Indoor
            '-----------------------------------------------------
            Dim fixedou3 = ous.ItemAt(2)

            text = "Name:" & fixedou3.DetailName
            size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
            labelPoint = New Point(Me._drawSetting.StartX + _drawSetting.ImageSpan * loop2 + _drawSetting.ImageOffsetX + CInt((_drawSetting.ImageWidth - _drawSetting.ImageOffsetX * 2 - size.Width) / 2), _drawSetting.StartY + _drawSetting.ImageOffsetY + 5 * _scaleDpi)
            g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

            text = "Elevation:" & ts.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, fixedou3.Elevation, False)
            size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
            labelPoint = New Point(Me._drawSetting.StartX + _drawSetting.ImageSpan * loop2 + _drawSetting.ImageOffsetX + CInt((_drawSetting.ImageWidth - _drawSetting.ImageOffsetX * 2 - size.Width) / 2), _drawSetting.StartY + _drawSetting.ImageOffsetY + 17 * _scaleDpi)
            g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

            '2nd branch
            Dim br2 = branches.ItemAt(1)

            ' The second branch's model name is placed 30*scale below that branch's top.
            If Not br2.Master Is Nothing Then
                '対象分岐「FO側」タイプ表示
                text = br2.Master.ModelName
                If ts.Document.Properties.ShowBranchName Then
                    size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                    labelPoint = New PointF(_drawSetting.SecondBranchLeft, _drawSetting.SecondBranchTop + 30 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
                    g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)
                End If
            End If

            loop2 += 1

            ' The fourth unit repeats the third unit's pattern one slot to the right, using the
            ' second branch-to-branch tube.
            If ouCount > 3 Then
                '-----------------------------------------------------
                '4th Outdoor
                '-----------------------------------------------------

                '-----------------------------------------------------
                '4th Outdoor ----Gas(Main Tube or Branch)----* 4th Indoor
                '-----------------------------------------------------
                tb = Me.GetTube(ts, tubes, TubeLocationKeys.ForthOutdoorunit)
                text = Me.GetPipeInfoText(tb, PipeTypes.Gas)
                size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                ' The fixed y continues the stagger at 230*scale.
                labelPoint = New PointF(_drawSetting.ForthOutdoorunitTubeX + _drawSetting.TubeWidth \ 2, 230 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
                DrawStringBackColor(g, size, labelPoint)
                g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

                '-----------------------------------------------------
                '4th Outdoor ----Liquid(Sub Tube or Branch)----* 4th Indoor
                '-----------------------------------------------------
                text = Me.GetPipeInfoText(tb, PipeTypes.Liquid)
                size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                labelPoint = New PointF(_drawSetting.ForthOutdoorunitTubeX + (_drawSetting.TubeWidth \ 2) - _drawSetting.TubeBetweenOffsetX - size.Width - _drawSetting.TubeWidth, _drawSetting.TubeTop - _drawSetting.TubeBetweenOffsetY - size.Height - _drawSetting.TubeWidth)
                ' As with unit 3, the liquid label moves below the balance pipes only when a fifth
                ' unit follows.
                If ouCount > 4 Then
                    labelPoint = New PointF(_drawSetting.ForthOutdoorunitTubeX + (_drawSetting.TubeWidth \ 2) - _drawSetting.TubeBetweenOffsetX, _drawSetting.StartY + _drawSetting.BalancePipeOffsetY + 40 * _scaleDpi)
                End If
                DrawStringBackColor(g, size, labelPoint)
                g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

                '-----------------------------------------------------
                '4th Outdoor * 3
                '-----------------------------------------------------
                '-----------------------------------------------------
                '4th Outdoor ----  Refrigerant(Main Tube or Branch)----* 4th Indoor
                '-----------------------------------------------------
                If ts.SystemDivision.Is3way Then
                    text = Me.GetPipeInfoText(tb, PipeTypes.Refrigerant)
                    size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                    labelPoint = New PointF(_drawSetting.ForthOutdoorunitTubeX + (_drawSetting.TubeWidth \ 2) - _drawSetting.TubeBetweenOffsetX * 2 - size.Width - _drawSetting.TubeWidth, _drawSetting.SecondBranchBottomTubeY - _drawSetting.TubeBetweenOffsetY * 2 - size.Height - _drawSetting.TubeWidth - 12 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
                    DrawStringBackColor(g, size, labelPoint)
                    g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)
                End If

                '-----------------------------------------------------
                ' Branch(Fi3) ----Gas(Sub Tube(Branch to Branch))----* Branch(Fo4)
                '-----------------------------------------------------
                tb = Me.GetTube(ts, tubes, TubeLocationKeys.SecondBranchToBranch)
                text = Me.GetPipeInfoText(tb, PipeTypes.Gas)
                size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                ' Centred between the second and third branch images, under the second branch's
                ' bottom outlet.
                labelPoint = New Point((_drawSetting.SecondBranchRight + _drawSetting.ThirdBranchLeft) / 2 - (size.Width / 2), _drawSetting.SecondBranchBottomTubeY + (_drawSetting.TubeWidth \ 2) + 1 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
                g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

                '-----------------------------------------------------
                ' Branch(Fi3) ----Liquid(Main or Sub Tube(Branch to Branch))----* Branch(Fo4)
                '-----------------------------------------------------
                text = Me.GetPipeInfoText(tb, PipeTypes.Liquid)
                size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                ' Centred between units 2 and 3's liquid risers. The y is still derived from the
                ' first branch's bottom outlet, like the first gap.
                labelPoint = New Point((_drawSetting.SecondOutdoorunitTubeX - _drawSetting.TubeBetweenOffsetX + (_drawSetting.ThirdOutdoorunitTubeX - _drawSetting.TubeBetweenOffsetX)) / 2 - (size.Width / 2), _drawSetting.FirstBranchBottomTubeY - _drawSetting.TubeBetweenOffsetY - (size.Height / 2)) 'OUがどのくらいの大きさか測れないので仮で描画
                g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

                If ts.SystemDivision.Is3way Then
                    '-----------------------------------------------------
                    ' Branch(Fi3) ----* Refrigerant(Main or Sub Tube(Branch to Branch))----* Branch(Fo4)
                    '-----------------------------------------------------
                    text = Me.GetPipeInfoText(tb, PipeTypes.Refrigerant)
                    size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                    labelPoint = New Point((_drawSetting.SecondOutdoorunitTubeX - _drawSetting.TubeBetweenOffsetX * 2 + (_drawSetting.ThirdOutdoorunitTubeX - _drawSetting.TubeBetweenOffsetX * 2)) / 2 - (size.Width / 2) + 15 * _scaleDpi, _drawSetting.FirstBranchBottomTubeY + (_drawSetting.TubeWidth \ 2) - _drawSetting.TubeBetweenOffsetY * 2 + (size.Height / 2)) 'OUがどのくらいの大きさか測れないので仮で描画
                    g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)
                End If


                '-----------------------------------------------------
                ' Outdoor (Fo4) ---- Indoor
                '-----------------------------------------------------

                Dim fixedou4 = ous.ItemAt(3)

                text = "Name:" & fixedou4.DetailName
                size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                labelPoint = New Point(Me._drawSetting.StartX + _drawSetting.ImageSpan * loop2 + _drawSetting.ImageOffsetX + CInt((_drawSetting.ImageWidth - _drawSetting.ImageOffsetX * 2 - size.Width) / 2), _drawSetting.StartY + _drawSetting.ImageOffsetY + 5 * _scaleDpi)
                g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

                text = "Elevation:" & ts.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, fixedou4.Elevation, False)
                size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                labelPoint = New Point(Me._drawSetting.StartX + _drawSetting.ImageSpan * loop2 + _drawSetting.ImageOffsetX + CInt((_drawSetting.ImageWidth - _drawSetting.ImageOffsetX * 2 - size.Width) / 2), _drawSetting.StartY + _drawSetting.ImageOffsetY + 17 * _scaleDpi)
                g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

                '3rd branch
                Dim br3 = branches.ItemAt(2)

                If Not br3.Master Is Nothing Then
                    '対象分岐「FO側」タイプ表示
                    text = br3.Master.ModelName
                    If ts.Document.Properties.ShowBranchName Then
                        size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                        labelPoint = New PointF(_drawSetting.ThirdBranchLeft, _drawSetting.ThirdBranchTop + 30 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
                        g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)
                    End If
                End If

                loop2 += 1

                ' The fifth unit is the deepest level labelled, using the third branch-to-branch
                ' tube and the fourth branch.
                If ouCount > 4 Then
                    '-----------------------------------------------------
                    '5th Outdoor
                    '-----------------------------------------------------

                    '-----------------------------------------------------
                    '5th Outdoor ----Gas(Main Tube or Branch)----* 5th Indoor
                    '-----------------------------------------------------
                    tb = Me.GetTube(ts, tubes, TubeLocationKeys.FifthOutdoorunit)
                    text = Me.GetPipeInfoText(tb, PipeTypes.Gas)
                    size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                    labelPoint = New PointF(_drawSetting.FifthOutdoorunitTubeX + _drawSetting.TubeWidth \ 2, 240 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
                    DrawStringBackColor(g, size, labelPoint)
                    g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

                    '-----------------------------------------------------
                    '5th Outdoor ----Liquid(Sub Tube or Branch)----* 5th Indoor
                    '-----------------------------------------------------
                    text = Me.GetPipeInfoText(tb, PipeTypes.Liquid)
                    size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                    ' Unit 5 is always last here, so its liquid label is always right-aligned left
                    ' of the riser, above the liquid horizontal.
                    labelPoint = New PointF(_drawSetting.FifthOutdoorunitTubeX + (_drawSetting.TubeWidth \ 2) - _drawSetting.TubeBetweenOffsetX - size.Width - _drawSetting.TubeWidth, _drawSetting.TubeTop - _drawSetting.TubeBetweenOffsetY - size.Height - _drawSetting.TubeWidth)
                    DrawStringBackColor(g, size, labelPoint)
                    g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

                    '-----------------------------------------------------
                    '5th Outdoor ----  Refrigerant(Main Tube or Branch)----* 5th Indoor
                    '-----------------------------------------------------
                    If ts.SystemDivision.Is3way Then
                        text = Me.GetPipeInfoText(tb, PipeTypes.Refrigerant)
                        size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                        labelPoint = New PointF(_drawSetting.FifthOutdoorunitTubeX + (_drawSetting.TubeWidth \ 2) - _drawSetting.TubeBetweenOffsetX * 2 - size.Width - _drawSetting.TubeWidth, _drawSetting.SecondBranchBottomTubeY - _drawSetting.TubeBetweenOffsetY * 2 - size.Height - _drawSetting.TubeWidth - 12 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
                        DrawStringBackColor(g, size, labelPoint)
                        g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)
                    End If

                    '-----------------------------------------------------
                    ' Branch(Fi4) ----Gas(Sub Tube(Branch to Branch))----* Branch(Fo5)
                    '-----------------------------------------------------
                    tb = Me.GetTube(ts, tubes, TubeLocationKeys.ThirdBranchToBranch)
                    text = Me.GetPipeInfoText(tb, PipeTypes.Gas)
                    size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                    ' Centred between the third and fourth branch images, under the third branch's
                    ' bottom outlet.
                    labelPoint = New Point((_drawSetting.ThirdBranchRight + _drawSetting.ForthBranchLeft) / 2 - (size.Width / 2), _drawSetting.ThirdBranchBottomTubeY + (_drawSetting.TubeWidth \ 2) + 1 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
                    g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

                    '-----------------------------------------------------
                    ' Branch(Fi4) ----Liquid(Main or Sub Tube(Branch to Branch))----* Branch(Fo5)
                    '-----------------------------------------------------
                    text = Me.GetPipeInfoText(tb, PipeTypes.Liquid)
                    size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                    labelPoint = New Point((_drawSetting.ThirdOutdoorunitTubeX - _drawSetting.TubeBetweenOffsetX + (_drawSetting.ForthOutdoorunitTubeX - _drawSetting.TubeBetweenOffsetX)) / 2 - (size.Width / 2), _drawSetting.FirstBranchBottomTubeY - _drawSetting.TubeBetweenOffsetY - (size.Height / 2)) 'OUがどのくらいの大きさか測れないので仮で描画
                    g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

                    If ts.SystemDivision.Is3way Then
                        '-----------------------------------------------------
                        ' Branch(Fi4) ----* Refrigerant(Main or Sub Tube(Branch to Branch))----* Branch(Fo5)
                        '-----------------------------------------------------
                        text = Me.GetPipeInfoText(tb, PipeTypes.Refrigerant)
                        size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                        labelPoint = New Point((_drawSetting.ThirdOutdoorunitTubeX - _drawSetting.TubeBetweenOffsetX * 2 + (_drawSetting.ForthOutdoorunitTubeX - _drawSetting.TubeBetweenOffsetX * 2)) / 2 - (size.Width / 2) + 15 * _scaleDpi, _drawSetting.FirstBranchBottomTubeY + (_drawSetting.TubeWidth \ 2) - _drawSetting.TubeBetweenOffsetY * 2 + (size.Height / 2)) 'OUがどのくらいの大きさか測れないので仮で描画
                        g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)
                    End If

                    '-----------------------------------------------------
                    ' Outdoor (Fo5) ---- Indoor
                    '-----------------------------------------------------

                    Dim fixedou5 = ous.ItemAt(4)

                    text = "Name:" & fixedou5.DetailName
                    size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                    labelPoint = New Point(Me._drawSetting.StartX + _drawSetting.ImageSpan * loop2 + _drawSetting.ImageOffsetX + CInt((_drawSetting.ImageWidth - _drawSetting.ImageOffsetX * 2 - size.Width) / 2), _drawSetting.StartY + _drawSetting.ImageOffsetY + 5 * _scaleDpi)
                    g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

                    text = "Elevation:" & ts.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, fixedou5.Elevation, False)
                    size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                    labelPoint = New Point(Me._drawSetting.StartX + _drawSetting.ImageSpan * loop2 + _drawSetting.ImageOffsetX + CInt((_drawSetting.ImageWidth - _drawSetting.ImageOffsetX * 2 - size.Width) / 2), _drawSetting.StartY + _drawSetting.ImageOffsetY + 17 * _scaleDpi)
                    g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)

                    '4th branch
                    Dim br4 = branches.ItemAt(3)

                    ' The fourth branch's model name is placed 30*scale below that branch's top.
                    If Not br4.Master Is Nothing Then
                        '対象分岐「FO側」タイプ表示
                        text = br4.Master.ModelName
                        If ts.Document.Properties.ShowBranchName Then
                            size = g.MeasureString(text, Me._labelFont)            '文字列の大きさをおおまかに測っておく
                            labelPoint = New PointF(_drawSetting.ForthBranchLeft, _drawSetting.ForthBranchTop + 30 * _scaleDpi) 'OUがどのくらいの大きさか測れないので仮で描画
                            g.DrawString(text, Me._labelFont, System.Drawing.Brushes.Black, labelPoint)
                        End If
                    End If

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Pipe textの取得
    ''' </summary>
    Private Function GetPipeInfoText(tb As Tube, pipeType As PipeTypes) As String
        ' Builds "diameter length" text for one pipe type of a tube. It returns an empty string
        ' for a missing tube or when any step throws, so callers can always draw the result.
        Dim pipeText As String = String.Empty
        Dim l As String = "{0} {1}"

        ' A missing tube gives no text.
        If tb Is Nothing Then Return pipeText

        ' Any failure while reading sizes or units also gives empty text instead of stopping the
        ' drawing.
        Try
            Dim doc As Document = tb.Document
            Dim firstRefText As String = String.Empty
            Dim secondRefText As String = String.Empty

            Dim sizes As Tube.PipeSize = tb.GetPipeSize

            Dim pipeDiameter As Decimal = 0
            Dim pipeLength As Decimal = 0

            Select Case pipeType
                Case PipeTypes.Gas
                    ' The gas diameter is read from the Gaz member of the pipe sizes.
                    pipeDiameter = sizes.Gaz
                    pipeLength = tb.Length
                Case PipeTypes.Liquid
                    pipeDiameter = sizes.Liquid
                    pipeLength = tb.Length
                Case PipeTypes.Refrigerant
                    pipeDiameter = sizes.Discharge
                    pipeLength = tb.Length
                Case PipeTypes.Balance
                    ' A tube without a system has no balance size, so it gets no text.
                    If tb.TubingSystem Is Nothing Then Return pipeText

                    Dim ts = tb.TubingSystem

                    pipeDiameter = tb.TubingSystem.BalancePipeSize
                    ' The Balance case shows no length, so pipeLength stays 0.
                    pipeLength = 0 '連絡管ではLを表示しない（連絡管以外ではLを表示する場合もある）
            End Select

            ' The diameter is formatted through the tube's own document settings.
            firstRefText = FixedDatas.GetPipeDiameterText(doc, pipeDiameter, False)

            ' Converts the base-unit length to the document's length unit and appends the unit's
            ' text.
            secondRefText = doc.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Length, pipeLength) & UnitSetting.PhysicalUnitText(doc.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Length))

            ' The length display switch is read from the sheet's document, not the tube's.
            If Me._document.Properties.ShowPipeLength = False Then
                secondRefText = ""
            End If

            ' Trim removes the trailing space when the length is hidden. For example, "X" plus an
            ' empty string formats as "X " and is returned as "X".
            pipeText = Trim(String.Format(l, firstRefText, secondRefText))
        Catch ex As Exception
            ' Failures collapse to an empty label.
            pipeText = String.Empty
        End Try

        Return pipeText

    End Function

    ''' <summary>
    ''' 文字背景を白く指定するために白線を描画する
    ''' </summary>
    ''' <param name="size">描画文字の大きさ</param>
    Private Sub DrawStringBackColor(g As Graphics, size As SizeF, textPoint As PointF)
        ' Paints a white rectangle exactly the text's measured size at textPoint. It does this as
        ' one horizontal line whose pen width equals the text height. Call it before DrawString,
        ' or it would cover the text.
        Dim backPen As Pen, points As List(Of PointF)

        ' The pen width equals the text height, so the line covers the whole band.
        backPen = New Pen(Color.White, size.Height)

        points = New List(Of PointF)
        ' Running along the vertical middle of the text box, the line covers from Y to Y + height.
        ' For 40×12 text at (100, 200) it is a line from (100, 206) to (140, 206) that is 12
        ' thick, filling 200 to 212.
        points.Add(New PointF(textPoint.X, textPoint.Y + size.Height / 2))
        points.Add(New PointF(textPoint.X + size.Width, textPoint.Y + size.Height / 2))

        g.DrawLines(backPen, points.ToArray())
        backPen.Dispose()

    End Sub

    ''' <summary>
    ''' Tubeの取得
    ''' </summary>
    Private Function GetTube(ts As TubingSystem, tubes As Tubes, locationKey As TubeLocationKeys) As Tube

        ' Finds a tube by location code. MainTube is taken straight from the system, choosing one
        ' of three per-position tubes for large PAC. Every other code is found by searching the
        ' given tubes for the one connected to the right item.
        If locationKey = TubeLocationKeys.MainTube Then
            If ts.isLargePAC Then
                ' A position other than the three listed matches no case and falls through to
                ' return Nothing.
                Select Case Me._largePacPos
                    Case GlobalModule.LargePACSysPos.iuSys1
                        Return ts.PacMainTube_1
                    Case GlobalModule.LargePACSysPos.iuSys2
                        Return ts.PacMainTube_2
                    Case GlobalModule.LargePACSysPos.iuSys3
                        Return ts.PacMainTube_3
                End Select
            Else
                Return ts.MainTube
            End If
            ' Reached only when no main tube was returned, so the result is Nothing.
            Exit Function
        End If


        ' Returns the first tube in list order that matches, or Nothing when none does.
        For Each tb As Tube In tubes
            Select Case locationKey
                Case TubeLocationKeys.BranchToBranch, TubeLocationKeys.SecondBranchToBranch, TubeLocationKeys.ThirdBranchToBranch

                    ' A branch-to-branch tube has exactly one outlet item and one inlet item, and
                    ' both are branches.
                    If tb.OutItems.Count = 1 AndAlso TypeOf tb.OutItems(0) Is Branch AndAlso tb.InItems.Count = 1 AndAlso TypeOf tb.InItems(0) Is Branch Then
                        Dim br1 As Branch, br2 As Branch, index As Integer = 0

                        br1 = tb.OutItems(0)
                        br2 = tb.InItems(0)

                        Select Case locationKey
                            Case TubeLocationKeys.BranchToBranch
                                index = 0
                            Case TubeLocationKeys.SecondBranchToBranch
                                index = 1
                            Case TubeLocationKeys.ThirdBranchToBranch
                                index = 2
                        End Select

                        ' Matches when the outlet-side branch has the requested index and the
                        ' inlet-side branch the next one. For SecondBranchToBranch those are
                        ' indexes 1 and 2.
                        If br1.IndexOf = index AndAlso br2.IndexOf = index + 1 Then
                            Return tb
                        End If
                    End If

                Case TubeLocationKeys.FirstOutdoorunit, TubeLocationKeys.SecondOutdoorunit, TubeLocationKeys.ThirdOutdoorunit, TubeLocationKeys.ForthOutdoorunit, TubeLocationKeys.FifthOutdoorunit
                    ' A unit tube is one whose only inlet item is an outdoor unit. The code maps
                    ' to that unit's index 0 to 4.
                    If tb.InItems.Count = 1 AndAlso TypeOf tb.InItems(0) Is OutdoorUnit Then
                        Dim ou As OutdoorUnit, index As Integer = 0

                        ou = tb.InItems(0)

                        Select Case locationKey
                            Case TubeLocationKeys.FirstOutdoorunit
                                index = 0
                            Case TubeLocationKeys.SecondOutdoorunit
                                index = 1
                            Case TubeLocationKeys.ThirdOutdoorunit
                                index = 2
                            Case TubeLocationKeys.ForthOutdoorunit
                                index = 3
                            Case TubeLocationKeys.FifthOutdoorunit
                                index = 4
                        End Select

                        ' Only the unit's position matters. The tube's outlet side is not checked.
                        If ou.IndexOf = index Then
                            Return tb
                        End If
                    End If

            End Select

        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' OU画像の取得
    ''' </summary>
    Private Function getOuImage(imageManeger As ImageManager, fou As FixedOutdoorUnit, ts As TubingSystem) As Image
        ' Chooses the unit picture. It tries the unit's own property image with an "_output"
        ' suffix, then falls back to a generic picture chosen by system type.
        Dim img As Image = Nothing

        ' A blank or whitespace image name skips straight to the fallback.
        If String.IsNullOrWhiteSpace(fou.PropertyImageName) = False Then
            Try
                ' Any exception from the lookup is swallowed, leaving img Nothing so the fallback
                ' applies.
                img = imageManeger.GetImage(fou.PropertyImageName & "_output")
            Catch ex As Exception
            End Try
        End If

        If img Is Nothing Then
            ' LC, RAC and IMS systems use one generic picture, and every other system uses the
            ' other.
            If ts.IsLC OrElse ts.IsRAC OrElse ts.IsIMS Then
                img = imageManeger.GetImage("Outdoorunit_LC_for_output")
            Else
                img = imageManeger.GetImage("Outdoorunit_for_output")
            End If
        End If

        Return img

    End Function

End Class
