' Sets up the print dialog's per-report option check boxes, builds the sheet lists for
' multi-system and instrument diagrams, and runs the save-as flow for Excel or PDF output.
' InitialOption links a report to its option panel and hooks each option check box to
' Option_CheckedChanged. DispOptionSetting later shows only the current report's panel and copies
' the stored Checked states back onto the boxes. SetMulitSystemsSheets and InitInstDiagSheets
' rebuild their panels from _document, creating one sheet report and one tagged check box per
' item. SetInstDiagSdoPage prepares drawing pages for the instrument-diagram sheets, and
' InstDiagImageRelease disposes temporary images held by those pages.
Imports System.IO
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.Win.Drawing
Imports MultiLanguage.MultiLanguage
Imports C1.Win.C1FlexGrid

Partial Public Class PrintDialog
    Inherits DialogBase

#Region "オプションの初期化"
    ''' <summary>
    ''' Chooses the option panel for the report number and appends one OptionCheckBox per option
    ''' control to rpt.Options. The closing loop then hooks every entry that has a real check box.
    ''' </summary>
    Private Sub InitialOption(ByRef rpt As ReportObject)

        Select Case rpt.No
            ' These reports run no statements, so they keep whatever OptionPanel and Options they
            ' already had.
            Case ReportNo.SOV_FSEnginring, ReportNo.SOV_THSSCharge, ReportNo.SOV_THSSOtherCharge, ReportNo.OLD_SXD, ReportNo.SXDV2_PSEL, ReportNo.SOV_SalesOther, _
                ReportNo.SOV_SDLD, ReportNo.SOV_ES, ReportNo.SCG_ES, ReportNo.PLD, ReportNo.CHK_Outdoor, ReportNo.SMMS, ReportNo.RAC

            Case ReportNo.PEL
                rpt.OptionPanel = pelOptions
                rpt.Options.Add(New OptionCheckBox(pelOption1))
                rpt.Options.Add(New OptionCheckBox(pelOption2))
                ' In simple mode the first option is still added to Options and only its check box
                ' is hidden. DispOptionSetting still applies its stored Checked value.
                If RootConstants.IsSimpleMode Then pelOption1.Visible = False

            Case ReportNo.SEL
                rpt.OptionPanel = selOptions
                rpt.Options.Add(New OptionCheckBox(selOption1))
                If RootConstants.IsSimpleMode Then selOption1.Visible = False

            Case ReportNo.SD
                ' sdOption5 is hidden here but is still added to Options below in every branch.
                Me.sdOption5.Hide()
                rpt.OptionPanel = sdOptions
                If RootConstants.IsEseerScop() Then
                    If GlobalModule.GetBuildRegionKey() = FirstRegionKeys.Oversea Then
                        If RootConstants.IsSingaporeSmmsInfinity Then
                            Me.sdOption1.Text = Me.getString("D0053F0063")
                            Me.sdOption2.Visible = False
                            rpt.Options.Add(New OptionCheckBox(Me.sdOption1))
                        Else
                            Me.sdOption1.Text = Me.getString("D0053F0029")
                            Me.sdOption1.Visible = False
                            Me.sdOption2.Visible = False
                            Me.sdOption3.Location = Me.sdOption1.Location
                            Me.sdOption4.Location = Me.sdOption2.Location
                            ' This runs after sdOption4 has moved, so sdOption5 ends up on the
                            ' same row as sdOption4's new position.
                            Me.sdOption5.Top = Me.sdOption4.Top
                        End If
                    Else
                        rpt.Options.Add(New OptionCheckBox(Me.sdOption1))
                        rpt.Options.Add(New OptionCheckBox(Me.sdOption2))
                    End If
                Else
                    Me.sdOption1.Visible = False
                    Me.sdOption2.Visible = False
                    Me.sdOption3.Location = Me.sdOption1.Location
                    Me.sdOption4.Location = Me.sdOption2.Location
                    Me.sdOption5.Top = Me.sdOption4.Top
                End If
                ' Options 3 to 5 are added in every SD branch. Options therefore holds three, four
                ' or five entries, depending on which branch added options 1 and 2.
                rpt.Options.Add(New OptionCheckBox(Me.sdOption3))
                rpt.Options.Add(New OptionCheckBox(Me.sdOption4))
                rpt.Options.Add(New OptionCheckBox(Me.sdOption5))
                ' Simple mode only hides these controls; any of them already in Options stay
                ' there.
                If RootConstants.IsSimpleMode Then
                    Me.sdOption1.Visible = False
                    Me.sdOption2.Visible = False
                    Me.sdOption3.Visible = False
                End If

            Case ReportNo.SCSW
                rpt.OptionPanel = csOptions
                rpt.Options.Add(New OptionCheckBox(csOption1))

            Case ReportNo.SPC
                rpt.OptionPanel = spcOptions
                rpt.Options.Add(New OptionCheckBox(spcOption1, True))
                rpt.Options.Add(New OptionCheckBox(spcOption2, True))
                rpt.Options.Add(New OptionCheckBox(spcOption3, True))
                rpt.Options.Add(New OptionCheckBox(spcOption4, True))
                rpt.Options.Add(New OptionCheckBox(spcOption5, True))
                rpt.Options.Add(New OptionCheckBox(spcOption6, True))
                rpt.Options.Add(New OptionCheckBox(spcOption7, True))
                ' spcOption9 is added before spcOption8, so for these two the position in Options
                ' does not follow the control number.
                rpt.Options.Add(New OptionCheckBox(spcOption9, True))
                rpt.Options.Add(New OptionCheckBox(spcOption8, True))
                rpt.Options.Add(New OptionCheckBox(spcOption10, True))

            Case ReportNo.SO
                rpt.OptionPanel = soOptions
                rpt.Options.Add(New OptionCheckBox(soOption1))
                rpt.Options.Add(New OptionCheckBox(soOption2))

            Case ReportNo.SWD
                rpt.OptionPanel = swdOptions
                rpt.Options.Add(New OptionCheckBox(swdOption1))
                rpt.Options.Add(New OptionCheckBox(swdOption2))

            Case ReportNo.PAWD
                rpt.OptionPanel = pawdOptions
                rpt.Options.Add(New OptionCheckBox(pawdOption1))
                rpt.Options.Add(New OptionCheckBox(pawdOption2))

            Case ReportNo.PWD
                rpt.OptionPanel = pwdOptions
                rpt.Options.Add(New OptionCheckBox(pwdOption1))
                rpt.Options.Add(New OptionCheckBox(pwdOption2))
                rpt.Options.Add(New OptionCheckBox(pwdOption3))

            Case ReportNo.PWRWD
                rpt.OptionPanel = pwrwdOptions
                rpt.Options.Add(New OptionCheckBox(pwrwdOption1))
                rpt.Options.Add(New OptionCheckBox(pwrwdOption2))

            Case ReportNo.OPX_IPX
                ' Only the panel is assigned. Its check boxes are built by SetMulitSystemsSheets
                ' and use MultiSystemOption_CheckedChanged instead of entries in Options.
                rpt.OptionPanel = msOptions

            Case ReportNo.CadPiping
                rpt.OptionPanel = cadPipingOptions
                rpt.Options.Add(New OptionCheckBox(cadPipingOption2, True))

            Case ReportNo.CadWiring
                rpt.OptionPanel = cadWiringOptions
                rpt.Options.Add(New OptionCheckBox(cadWiringOption1, True))
                rpt.Options.Add(New OptionCheckBox(cadWiringOption2, True))
                rpt.Options.Add(New OptionCheckBox(cadWiringOption4))

            Case ReportNo.CadSystem
                rpt.OptionPanel = cadSystemOptions
                rpt.Options.Add(New OptionCheckBox(cadSystemOption1, True))
                rpt.Options.Add(New OptionCheckBox(cadSystemOption2, True))

            Case ReportNo.OptionMultiSheet
                ' This adds a single entry with no check box, so the closing loop skips it. No
                ' panel is set, so DispOptionSetting hides the options group.
                rpt.Options.Add(New OptionCheckBox(Nothing))

            Case ReportNo.InstrumentDiagram
                rpt.OptionPanel = idOptions
                ' Every control in idOptions must be a CheckBox, or CType throws. Boxes created by
                ' InitInstDiagSheets already carry InstDiagOption_CheckedChanged and get
                ' Option_CheckedChanged as well in the loop below.
                For Each cb In Me.idOptions.Controls
                    rpt.Options.Add(New OptionCheckBox(CType(cb, CheckBox), True))
                Next

            Case ReportNo.IndoorOutdoorProfile
                ' The upper bound is inclusive, so a count of 4 adds five entries, none with a
                ' check box.
                For i As Integer = 0 To _outdoorIndoorProfileItemCnt
                    rpt.Options.Add(New OptionCheckBox(Nothing, True))
                Next

        End Select

        For Each item As OptionCheckBox In rpt.Options
            If item.CheckBox IsNot Nothing Then
                AddHandler item.CheckBox.CheckedChanged, AddressOf Option_CheckedChanged
            End If
        Next
    End Sub
#End Region


#Region "印刷オプション(機器接続状況一覧表)ControlNoと号数の設定"

    ''' <summary>
    ''' Groups the address records by ControllerKey and renumbers No within each group to start at
    ''' 1. Records of one controller must be contiguous, because a key that reappears later makes
    ''' Dictionary.Add throw. Records with key 0 are never stored, since both flushes require a
    ''' non-zero key. The records are changed in place.
    ''' </summary>
    Private Function GetControlSettings() As Dictionary(Of Integer, List(Of ReportAddressData))
        Dim columnsInfo As New Dictionary(Of Integer, List(Of ReportAddressData))
        Dim reportAddressDataList As List(Of ReportAddressData) = CentralControl.GetReportAddressData(_document)
        Dim preControllerKey As Integer = 0
        Dim preAddressNo As Integer = 0
        Dim records As New List(Of ReportAddressData)
        For Each data As ReportAddressData In reportAddressDataList

            ' A key change closes the previous group, and the first record of the new group sets
            ' the base number.
            If Not preControllerKey = data.ControllerKey Then
                If Not preControllerKey = 0 AndAlso records.Count > 0 Then columnsInfo.Add(preControllerKey, records)
                preControllerKey = data.ControllerKey
                preAddressNo = CInt(data.No)
                records = New List(Of ReportAddressData)
            End If

            ' If a group starts at No 17, then 17 becomes 1 and 18 becomes 2. No must be numeric,
            ' or CInt throws.
            data.No = (CInt(data.No) - (preAddressNo - 1)).ToString() '連続表記用戻し

            ' A numeric parent number is shifted by the same base, so a parent at 18 becomes 2;
            ' non-numeric values are left unchanged.
            If IsNumeric(data.ParentIndoorUnitNo) Then
                data.ParentIndoorUnitNo = (CInt(data.ParentIndoorUnitNo) - (preAddressNo - 1)).ToString()
            End If

            records.Add(data)
        Next

        ' The last group is never followed by a key change, so it is flushed here.
        If Not preControllerKey = 0 AndAlso records.Count > 0 Then columnsInfo.Add(preControllerKey, records)

        Return columnsInfo
    End Function

#End Region


#Region "オプション表示設定"

    ''' <summary>
    ''' Hides every panel in optionsGroup, then shows only the current report's panel and pushes
    ''' each stored Checked value onto its box. If the report has no panel, the options group is
    ''' hidden and the item list grows into its space.
    ''' </summary>
    Private Sub DispOptionSetting(ByVal currentRpt As ReportObject)
        Dim visible As Boolean = False
        If currentRpt IsNot Nothing Then
            For Each ctrl In optionsGroup.Controls
                Dim pnl As Panel = TryCast(ctrl, Panel)
                ' Only Panel children are hidden; other controls in the group keep their
                ' visibility.
                If pnl IsNot Nothing Then pnl.Visible = False
            Next

            If currentRpt.OptionPanel IsNot Nothing Then
                currentRpt.OptionPanel.BackColor = Color.Transparent

                ' item.CheckBox is read without a null check, so a report that has an OptionPanel
                ' needs a check box on every entry.
                For Each item As OptionCheckBox In currentRpt.Options
                    item.CheckBox.Checked = item.Checked
                Next

                currentRpt.OptionPanel.Visible = True
                visible = True
            End If
        End If

        ' With optionsGroup.Top 300 and printItemList.Top 40, the list is 260 high. If the group
        ' is hidden and 100 high, the list grows to 360.
        If visible Then
            printItemList.Height = optionsGroup.Top - printItemList.Top
        Else
            printItemList.Height = optionsGroup.Top + optionsGroup.Height - printItemList.Top
        End If
        optionsGroup.Visible = visible
    End Sub

#End Region

#Region "複数系統図用のシート作成"

    ''' <summary>
    ''' Removes the multi-system entry, rebuilds its sheets, and re-adds the entry with its previous
    ''' checked state, but only when at least one sheet exists.
    ''' </summary>
    Private Sub ResetMultiSystemPrintItem()
        Dim chked As Boolean = False
        With printItemSelectList
            .BeginUpdate()
            If .Items.Contains(_multiSystemReport) Then
                Dim idx As Integer = .Items.IndexOf(_multiSystemReport)
                chked = .GetItemChecked(idx)
                ' The entry is unchecked before removal, so the list raises ItemCheck while the
                ' item is still present.
                If chked Then .SetItemChecked(idx, False)
                .Items.Remove(_multiSystemReport)

            End If

            SetMulitSystemsSheets(_multiSystemReport)

            If _multiSystemReport.Reports.Count > 0 Then
                ' The fixed check state is cleared each time the entry is re-added.
                _multiSystemReport.FixedChecked = Nothing
                ' If there are no sheets, the entry stays out of the list and its checked state is
                ' lost.
                .Items.Add(_multiSystemReport, chked)
            End If

            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the multi-system sheets and their check boxes from the document's diagram print
    ''' items. The check state is carried over by matching check-box text, so items with the same
    ''' text share it. The page total is refreshed at the end.
    ''' </summary>
    Private Sub SetMulitSystemsSheets(ByRef rpt As ReportObject)
        Dim emptyPageNumber As New PageNumber("", Nothing)

        rpt.Reports.Clear()
        With msOptions
            .SuspendLayout()
            Dim chkedList As New List(Of String)

            For Each ctrl In .Controls
                Dim cbox As CheckBox = TryCast(ctrl, CheckBox)
                If cbox IsNot Nothing AndAlso cbox.Checked Then
                    chkedList.Add(cbox.Text)
                End If
            Next

            ' The controls are copied out before Clear so they can be disposed afterwards. With no
            ' controls the upper bound is -1, which gives an empty array.
            Dim oldControls(.Controls.Count - 1) As Control
            .Controls.CopyTo(oldControls, 0)
            .Controls.Clear()
            For Each oldCtrl As Control In oldControls
                oldCtrl.Dispose()
            Next

            For Each item As SystemDiaglamPrintItem In _document.SystemDiagramPrintItems

                Dim isExist As Boolean = False

                ' An item gets a sheet if any one of its details has content.
                For Each printItemDetail As PrintItemDetail In item.Details '系統故に出力する系統の存在チェック

                    Dim tubeSys As TubingSystem = printItemDetail.TubingSystem

                    ' For "Ventilators" and "ERV" systems only their own collection counts;
                    ' Continue For skips the unit check for them.
                    If "Ventilators".Equals(tubeSys.Text) Then
                        If tubeSys.Ventilators.Any Then
                            isExist = True
                            Exit For
                        Else
                            Continue For
                        End If
                    End If

                    If "ERV".Equals(tubeSys.Text) Then
                        If tubeSys.ERVKits.Any Then
                            isExist = True
                            Exit For
                        Else
                            Continue For
                        End If
                    End If

                    If tubeSys.OutdoorUnits.Any() OrElse tubeSys.IndoorUnits.Any() Then
                        isExist = True
                        Exit For
                    End If

                Next

                ' Items with no content get neither a sheet nor a check box.
                If Not isExist Then Continue For 'なにもないページは出力しない

                ' All sheets share the one emptyPageNumber created above.
                Dim report As New ReportSheetOf_25(_root, item, _document, emptyPageNumber)
                rpt.Reports.Add(report)

                Dim cbox As New CheckBox
                cbox.Text = item.Text
                cbox.AutoEllipsis = True
                cbox.Tag = report
                If chkedList.Contains(item.Text) Then
                    ' IsOutput is set only for restored boxes; other sheets keep the value the
                    ' report gives them.
                    report.IsOutput = True
                    cbox.Checked = True
                End If
                cbox.Size = New System.Drawing.Size(180, 19)
                ' Boxes are placed in three columns, 187 px apart, with rows 21 px apart. IndexOf
                ' 4 gives (187, 21). Position comes from item.IndexOf, so skipped items leave
                ' gaps.
                cbox.Location = New System.Drawing.Point((item.IndexOf Mod 3) * 187, (item.IndexOf \ 3) * 21)
                AddHandler cbox.CheckedChanged, AddressOf MultiSystemOption_CheckedChanged
                Me.msOptions.Controls.Add(cbox)
            Next
            .ResumeLayout()
        End With

        ' The page total is recounted because the set of sheets may have changed.
        Me.getTotalPageCnt()

    End Sub

#End Region

#Region "計装図用のシート作成"
    ''' <summary>
    ''' Runs only when _isOutputInstDiag is True. It then replaces all sheets and check boxes with
    ''' one sheet per instrument diagram. New boxes start unchecked and no earlier state is
    ''' restored.
    ''' </summary>
    Private Sub InitInstDiagSheets(ByRef rpt As ReportObject)

        If _isOutputInstDiag = True Then
            Dim emptyPageNumber As New PageNumber("", Nothing)
            rpt.Reports.Clear()
            With idOptions
                .SuspendLayout()
                Dim oldControls(.Controls.Count - 1) As Control
                .Controls.CopyTo(oldControls, 0)
                .Controls.Clear()
                For Each oldCtrl As Control In oldControls
                    oldCtrl.Dispose()
                Next

                For Each instDiag As InstrumentDiagram In _document.InstDiaglams '第一世代印刷用
                    Dim idx As Integer = _document.InstDiaglams.IndexOf(instDiag)
                    Dim report As New ReportSheetOf_38(_document, instDiag, Nothing, emptyPageNumber)
                    rpt.Reports.Add(report)

                    Dim cbox As New CheckBox
                    cbox.Text = instDiag.TabName
                    cbox.AutoEllipsis = True
                    cbox.Tag = report
                    cbox.Size = New System.Drawing.Size(180, 19)
                    ' This uses the same three-column grid as the multi-system boxes, based on the
                    ' diagram's list index.
                    cbox.Location = New System.Drawing.Point((idx Mod 3) * 187, (idx \ 3) * 21)
                    AddHandler cbox.CheckedChanged, AddressOf InstDiagOption_CheckedChanged
                    Me.idOptions.Controls.Add(cbox)
                Next

                .ResumeLayout()
            End With


        End If
    End Sub

    ''' <summary>
    ''' Works only while the first sheet has no page yet, so pages are attached once per sheet list.
    ''' Tab i of the new InstDiaglam fills sheet i. The tab order must therefore match the sheet
    ''' order, and there must be at least as many sheets as tabs.
    ''' </summary>
    Private Sub SetInstDiagSdoPage(ByRef rpt As ReportObject)
        If rpt IsNot Nothing AndAlso rpt.Reports IsNot Nothing AndAlso rpt.Reports.Count > 0 _
        AndAlso DirectCast(rpt.Reports(0), ReportSheetOf_38).OutputSdoPage Is Nothing Then
            Me.Cursor = Cursors.WaitCursor

            Dim idg As New InstDiaglam(_root)

            For Each tab As TabPage In idg._sdoTab.TabPages
                Dim tabIndex As Integer = idg._sdoTab.TabPages.IndexOf(tab)
                Dim page As SdoPage = CType(tab.Tag, InstrumentDiagram).SdoPage

                ' The grid layer is hidden so it does not appear on the output page.
                page.Layers(InstDiagramConst.LayerKeys.Grid).Visible = False
                Dim removeList As New List(Of Integer)

                For Each shape As SdoShape In page.Shapes

                    ' Shapes with negative keys and locked text shapes are removed. Their keys are
                    ' collected first so the shape collection is not changed while it is being
                    ' enumerated.
                    If shape.Key < 0 OrElse (shape.MoveLocked AndAlso shape.ShapeType = SdoShapeTypes.テキスト) Then
                        removeList.Add(shape.Key)

                    ElseIf Not _outputMode = GlobalModule.OutputMode.Excel AndAlso shape.ShapeType = SdoShapeTypes.テキスト Then
                        Dim textShape As SdoTextShape = CType(shape, SdoTextShape)
                        If textShape.Tag IsNot Nothing AndAlso TypeOf textShape.Tag Is Comment Then
                            textShape.FillColor = SpgDrawingConfig.PaperColor
                            textShape.FillDraw = True
                            textShape.Refresh()
                        End If
                    End If

                Next

                For Each key As Integer In removeList
                    page.Shapes.Remove(key, True)
                Next

                ' The prepared page is attached to the sheet at the same index as its tab.
                CType(rpt.Reports(tabIndex), ReportSheetOf_38).OutputSdoPage = page

            Next
            Me.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Disposes images on instrument-diagram pages whose Tag path contains the document's temporary
    ''' image folder. The shapes keep their references to the disposed images, so those pages must
    ''' not be drawn afterwards.
    ''' </summary>
    Private Sub InstDiagImageRelease()
        If _instrumentDiagramReport IsNot Nothing AndAlso _instrumentDiagramReport.No = ReportNo.InstrumentDiagram Then
            For Each rpt As ReportSheetOf_38 In _instrumentDiagramReport.Reports
                Dim page As SdoPage = rpt.OutputSdoPage
                If page IsNot Nothing Then
                    For Each sho As SdoShape In page.Shapes
                        If sho.ShapeType = SdoShapeTypes.イメージ Then
                            Dim img As Image = CType(sho, SdoImageShape).Image
                            If img IsNot Nothing AndAlso sho.Tag.ToString().Contains(_document.InstDiaglams.ImageTemporary.FullPath) Then
                                img.Dispose()
                                img = Nothing
                            End If
                        End If
                    Next
                End If
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Sets the status of color printing radio buttons
    ''' </summary>
    Private Sub InitColorRadioButtons()
        ' A new PrintDocument is pointed at the printer named in the combo box to read whether
        ' that printer supports color.
        Dim doc As Printing.PrintDocument = New Printing.PrintDocument()

        doc.PrinterSettings.PrinterName = printerComboBox.Text
        If doc.PrinterSettings.SupportsColor Then
            colorRadioButton.Enabled = True
        Else
            colorRadioButton.Enabled = False
            ' When color gets disabled while selected, monochrome is selected so the disabled
            ' button is not left as the choice.
            If colorRadioButton.Checked Then
                monochromeRadioButton.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' 名前を付けて保存ダイアログの表示
    ''' </summary>
    Protected Function ShowSaveFileDialog(ByVal outputMode As GlobalModule.OutputMode, ByVal title As String) As Boolean
        'ダイアログの用意
        Dim dialog As New SaveFileDialog

        ' Without a remembered folder, the document's Excel output folder is used for both Excel
        ' and PDF.
        If String.IsNullOrWhiteSpace(OutputDirPath) Then
            OutputDirPath = _document.Properties.ExcelOutputFolderPath
        End If

        If String.IsNullOrWhiteSpace(OutputFileTitle) Then
            Dim maxFileTitleLen As Integer
            If outputMode = GlobalModule.OutputMode.Excel Then
                ' The limits are 218 for Excel and 259 for PDF, minus the folder length, 2, the
                ' suffix length and the extension length. With a 40-character folder, a
                ' 6-character suffix and a 5-character extension, the Excel title is capped at 165
                ' characters.
                maxFileTitleLen = 218 - (OutputDirPath.Length + _
                             2 + getString("D0013F0024").Length + _
                                                   _excelExtension.Length)
            Else
                maxFileTitleLen = 259 - (OutputDirPath.Length + _
                             2 + getString("D0013F0024").Length + _
                                                   _pdfExtension.Length)
            End If

            ' Only the base name is truncated; the space and suffix are then appended in full.
            Dim fileName As String = GetSaveAsDefaultFileName()
            If fileName.Length > maxFileTitleLen Then
                OutputFileTitle = fileName.Substring(0, maxFileTitleLen) & " " & getString("D0013F0024")
            Else
                OutputFileTitle = fileName & " " & getString("D0013F0024")
            End If
        End If

        'プロパティの設定
        dialog.InitialDirectory = OutputDirPath
        dialog.FileName = OutputFileTitle

        If outputMode = GlobalModule.OutputMode.Excel Then
            dialog.DefaultExt = _excelExtension
            dialog.Filter = "Excel Files (*.xlsx)|*.xlsx"
        Else
            dialog.DefaultExt = _pdfExtension
            dialog.Filter = "PDF Files (*.pdf)|*.pdf"
        End If
        dialog.Title = title
        dialog.RestoreDirectory = True
        ' There is no overwrite prompt, so choosing an existing file is accepted as is.
        dialog.OverwritePrompt = False '上書き時の再確認なし

        dialog.CheckPathExists = True

        Dim fileNameOK As Boolean = False
        ' The dialog is shown again until checkFileName accepts the name or the user cancels.
        ' After a rejection it reopens with the extension-less name.
        While fileNameOK = False
            Dim resultCode As DialogResult = dialog.ShowDialog()

            If resultCode <> System.Windows.Forms.DialogResult.OK Then
                Exit While
            End If


            Dim filnameWithOutExt As String = System.IO.Path.GetFileNameWithoutExtension(dialog.FileName)
            fileNameOK = checkFileName(filnameWithOutExt)
            If fileNameOK Then
                ' On success the folder and title are remembered, so the next call skips building
                ' the default name.
                OutputDirPath = Path.GetDirectoryName(dialog.FileName)
                OutputFileTitle = filnameWithOutExt
            Else
                dialog.FileName = filnameWithOutExt
            End If

        End While

        'ダイアログの破棄
        dialog.Dispose()

        ' Returns False when the dialog is cancelled.
        Return fileNameOK

    End Function

    ''' <summary>
    ''' Uses the trimmed subject name and falls back to the trimmed document text when the subject
    ''' name is blank.
    ''' </summary>
    Private Function GetSaveAsDefaultFileName() As String
        Dim defaultName As String = _document.Properties.SubjectName.Trim
        If defaultName.Length = 0 Then defaultName = _document.Text.Trim()
        Return defaultName
    End Function

    ''' <summary>
    ''' Returns, in input order, the names that already exist as files in the folder.
    ''' </summary>
    Protected Function GetUpdateOutputDocumentList(ByVal outputFolderPath As String, ByVal fileNameList As List(Of String)) As List(Of String)
        Dim result As New List(Of String)
        For Each fileName As String In fileNameList
            If File.Exists(Path.Combine(outputFolderPath, fileName)) Then
                result.Add(fileName)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Returns the names for which ReportManeger.IsFileWrite reports the file cannot be written.
    ''' </summary>
    Protected Function GetDontWriteOutputDocumentList(ByVal outputFolderPath As String, ByVal fileNameList As List(Of String)) As List(Of String)
        Dim result As New List(Of String)
        For Each fileName As String In fileNameList
            If Not ReportManeger.IsFileWrite(Path.Combine(outputFolderPath, fileName)) Then
                result.Add(fileName)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Returns the names for which ReportManeger.IsFileAlreadyOpen reports the file is already
    ''' open.
    ''' </summary>
    Protected Function GetUsingOutputDocumentList(ByVal outputFolderPath As String, ByVal fileNameList As List(Of String)) As List(Of String)
        Dim result As New List(Of String)
        For Each fileName As String In fileNameList
            If ReportManeger.IsFileAlreadyOpen(Path.Combine(outputFolderPath, fileName)) Then
                result.Add(fileName)
            End If
        Next
        Return result
    End Function


    ''' <summary>
    ''' Returns True as soon as any list entry is a ReportObject with IsMulti set; other entries are
    ''' ignored.
    ''' </summary>
    Private Function reportIsBySystem() As Boolean
        For Each item In printItemList.Items
            Dim rpt As ReportObject = TryCast(item, ReportObject)
            If rpt IsNot Nothing AndAlso rpt.IsMulti Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
