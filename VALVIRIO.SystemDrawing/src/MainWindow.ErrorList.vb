' Fills the error-list grid from the active tubing system's error items and sets each system tab's
' icon from its errors. Double-clicking a grid row finds the drawing shape behind the item and
' selects it. Before that it switches system tab, wiring view mode or stacked floor as the item
' needs. The other handlers keep the error-list, system-information and toolbox dock panels sized
' when they float, auto-hide or resize. The error grid's column widths are recomputed
' proportionally whenever its panel changes. ReloadErrorList and the AutoHidingChanged handler
' share two flags, so that auto-hiding set by code is not mistaken for a user choice to keep the
' tab open.
Imports C1.Win.C1FlexGrid
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

#Region "Fields"

#End Region

#Region "Property"
#End Region

#Region "Error List Method"
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Error List (Error List Form) を再構築する
    ''' </summary>    
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Private Sub ReloadErrorList()

        ' BeginUpdate here and EndUpdate in Finally bracket the whole rebuild, so the grid
        ' repaints once and is never left in update mode, even when an exception is caught.
        Try
            ' 更新を開始する
            _errorListC1FlexGrid.BeginUpdate()

            ' スタイルの初期化
            _errorListC1FlexGrid.Cols.Fixed = 0
            ' One fixed row serves as the header. Data rows therefore start at index 1, which is
            ' where the row counter below begins.
            _errorListC1FlexGrid.Rows.Fixed = 1
            ' Cell highlighting is turned off, so selecting a row gives no visual highlight in the
            ' list.
            _errorListC1FlexGrid.HighLight = HighLightEnum.Never

            ' Setting the count to 1 drops every data row and keeps only the header. If no
            ' document is open, the grid stays this way and no tab icons are changed.
            _errorListC1FlexGrid.Rows.Count = 1

            ' With no document open, no system is looped and the grid keeps only the header row
            ' set above.
            If _activeSystem.Document Is Nothing = False Then
                ' 現在開いているドキュメントの中の系統分繰り替えし
                Dim index As Integer = _errorListC1FlexGrid.Rows.Fixed
                ' Every system in the document is visited, because each one's tab icon is
                ' refreshed at the end of the loop. Rows are added only for the active system.
                For Each tubingSystem As TubingSystem In _activeSystem.Document.TubingSystems
                    ' 系統に、エラーリストが存在した場合にエラーリストを更新する
                    If tubingSystem Is _activeSystem Then
                        ' Auto-hiding of the error tab is only adjusted here for the active system
                        ' whose text is "Central Controls" and only while keepFlag is set.
                        If tubingSystem.Text = "Central Controls" AndAlso keepFlag = True Then
                            ' The flag is raised around the AutoHiding assignments, so
                            ' _errorListC1DockingTab_AutoHidingChanged, which reads it, does not
                            ' count this change as the user choosing to keep the tab shown.
                            changeErrorListTabAutoHidingWithCode = True
                            ' The tab stays open when there are errors, or when the user earlier
                            ' opened it by hand (keepShowingErrorListTab). Otherwise it goes back
                            ' to auto-hiding.
                            If (tubingSystem.ErrorLists.Count > 0) OrElse keepShowingErrorListTab Then
                                _errorListC1DockingTab.AutoHiding = False
                            Else
                                _errorListC1DockingTab.AutoHiding = True
                            End If
                            changeErrorListTabAutoHidingWithCode = False
                        End If
                        ' 系統に、エラーリストが存在した場合にエラーリストを更新する
                        If tubingSystem.ErrorLists.Count > 0 Then
                            ' Each item appends one row. Row index equals Rows.Count - 1 after
                            ' Add, so index and the row styled below point to the same row.
                            For Each errorListItem As ErrorListItem In tubingSystem.ErrorLists

                                ' 1行追加
                                _errorListC1FlexGrid.Rows.Add()

                                ' データを行に追加
                                _errorListC1FlexGrid(index, 0) = errorListItem.TubingSystem.Text

                                ' Column 1 shows a localized level label fetched by resource key
                                ' through the base window's getString.
                                Select Case errorListItem.ErrorLevel

                                    Case ErrorLevelKeys.Information

                                        _errorListC1FlexGrid(index, 1) = MyBase.getString("D0001F0510")

                                    Case ErrorLevelKeys.Alert

                                        _errorListC1FlexGrid(index, 1) = MyBase.getString("D0001F0511")

                                    Case ErrorLevelKeys.Critical

                                        _errorListC1FlexGrid(index, 1) = MyBase.getString("D0001F0512")

                                    Case ErrorLevelKeys.Check

                                        _errorListC1FlexGrid(index, 1) = MyBase.getString("D0001F0513")

                                    Case ErrorLevelKeys.Warning

                                        _errorListC1FlexGrid(index, 1) = MyBase.getString("D0001F0545")

                                    Case ErrorLevelKeys.Note

                                        _errorListC1FlexGrid(index, 1) = MyBase.getString("D0001F1133")

                                    Case Else

                                        ' A level with no mapped label falls back to the enum
                                        ' member's name, so a row is never left without a level.
                                        _errorListC1FlexGrid(index, 1) = errorListItem.ErrorLevel.ToString

                                End Select

                                _errorListC1FlexGrid(index, 2) = errorListItem.ErrorMessage
                                _errorListC1FlexGrid(index, 3) = errorListItem.SubMessage
                                ' The item itself is stored as user data on column 0.
                                ' errorList_MouseDoubleClick reads it back to find the related
                                ' drawing object.
                                _errorListC1FlexGrid.SetUserData(index, 0, errorListItem)

                                ' The row's back colour comes from the item's type key. Types with
                                ' no case here keep the grid's default row style.
                                Select Case errorListItem.ErrorTypeKey
                                    Case ErrorListTypeKeys.ErrorType_ETC
                                        ' その他
                                        _errorListC1FlexGrid.Rows(_errorListC1FlexGrid.Rows.Count - 1).StyleNew.BackColor = Color.LightSlateGray
                                    Case ErrorListTypeKeys.ErrorType_OU
                                        ' 室外機
                                        _errorListC1FlexGrid.Rows(_errorListC1FlexGrid.Rows.Count - 1).StyleNew.BackColor = Color.Peru
                                    Case ErrorListTypeKeys.ErrorType_IU
                                        ' 室内機
                                        _errorListC1FlexGrid.Rows(_errorListC1FlexGrid.Rows.Count - 1).StyleNew.BackColor = Color.Orange
                                    Case ErrorListTypeKeys.ErrorType_PJCon
                                        ' PJコン
                                        _errorListC1FlexGrid.Rows(_errorListC1FlexGrid.Rows.Count - 1).StyleNew.BackColor = Color.Magenta
                                    Case ErrorListTypeKeys.ErrorType_ERV
                                        ' ERV
                                        _errorListC1FlexGrid.Rows(_errorListC1FlexGrid.Rows.Count - 1).StyleNew.BackColor = Color.DarkViolet
                                    Case ErrorListTypeKeys.Header, _
                                         ErrorListTypeKeys.ErrorType_Leak
                                        ' ヘッダー、リークデレクター
                                        _errorListC1FlexGrid.Rows(_errorListC1FlexGrid.Rows.Count - 1).StyleNew.BackColor = Color.MediumOrchid
                                    Case ErrorListTypeKeys.ErrorType_Ventilator, _
                                         ErrorListTypeKeys.ErrorType_Region
                                        ' 総合発停、集合発停
                                        _errorListC1FlexGrid.Rows(_errorListC1FlexGrid.Rows.Count - 1).StyleNew.BackColor = Color.BurlyWood
                                    Case ErrorListTypeKeys.Control, _
                                         ErrorListTypeKeys.ErrorType_Offline
                                        ' CC, Offline　
                                        _errorListC1FlexGrid.Rows(_errorListC1FlexGrid.Rows.Count - 1).StyleNew.BackColor = Color.LightCoral
                                    Case ErrorListTypeKeys.SystemError
                                        ' システム全体
                                        _errorListC1FlexGrid.Rows(_errorListC1FlexGrid.Rows.Count - 1).StyleNew.BackColor = Color.LightGray
                                End Select

                                ' シリアル番号をインクリメント
                                index += 1
                            Next errorListItem
                        End If
                    End If

                    ' エラーリストタブを更新
                    If tubingSystem.ErrorCheckClass.isTotalError Then
                        ' A total error on the system's error check takes precedence and shows the
                        ' critical icon, whatever its list contains.
                        tubingSystem.TabPage.Image = Belsara.Properties.Resources.icon_critical
                    ElseIf tubingSystem.ErrorLists.Count > 0 Then
                        Dim ckItems = tubingSystem.ErrorLists
                        ' Counts the items whose level is Note, despite the variable's name.
                        Dim ckCriticalCount = ckItems.Where(Function(item) item.ErrorLevel = ErrorLevelKeys.Note).Count
                        ' When every item is a Note, the tab gets no icon. One item of any other
                        ' level gives the exclamation icon. For example, 3 items with 2 Notes give
                        ' the exclamation icon.
                        If tubingSystem.ErrorLists.Count = ckCriticalCount Then
                            tubingSystem.TabPage.Image = Nothing
                        Else
                            tubingSystem.TabPage.Image = Belsara.Properties.Resources.icon_exclamation
                        End If

                    Else
                        tubingSystem.TabPage.Image = Nothing
                    End If

                Next tubingSystem
            End If

            ' Rows are resized to their content, so multi-line messages and sub-messages are fully
            ' visible.
            _errorListC1FlexGrid.AutoSizeRows()


            ' In simple mode the error tab is pinned open whenever there is at least one data row.
            ' Count 2 means the header plus one error.
            If RootConstants.IsSimpleMode = True Then
                ' With no data rows, auto-hide is only permitted again. AutoHiding itself is left
                ' as it was.
                If _errorListC1FlexGrid.Rows.Count >= 2 Then
                    _errorListC1DockingTab.AutoHiding = False
                    _errorListC1DockingTab.CanAutoHide = False
                Else
                    _errorListC1DockingTab.CanAutoHide = True
                End If
            End If


        Catch ex As Exception

            ' Any exception during the rebuild is reported in a warning box instead of
            ' propagating. The Finally block still ends the update.
            MessageBox.Show(ex.Message, "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        Finally
            ' 更新を終了する
            _errorListC1FlexGrid.EndUpdate()

        End Try


    End Sub

    ''' <summary>
    ''' Runs on the grid's BeforeDoubleClick. It hit-tests the mouse position to find the row, so
    ''' nothing happens for double-clicks outside cells.
    ''' </summary>
    Private Sub errorList_MouseDoubleClick(ByVal sender As Object, ByVal e As BeforeMouseDownEventArgs) _
    Handles _errorListC1FlexGrid.BeforeDoubleClick
        Dim errorListC1FlexGrid As C1FlexGrid = TryCast(sender, C1FlexGrid)
        Dim ht As HitTestInfo

        ' TryCast yields Nothing when the sender is not a C1FlexGrid, and the handler then does
        ' nothing.
        If errorListC1FlexGrid IsNot Nothing Then
            ' 選択したヒットテスト情報を取得
            ht = errorListC1FlexGrid.HitTest(e.X, e.Y)

            ' セルをクリックしていた場合
            If ht.Type = HitTestTypeEnum.Cell Then
                ' 選択した行のErrorListItemオブジェクトを取得
                Dim userData As Object = errorListC1FlexGrid.GetUserData(ht.Row, 0)

                ' Rows without an ErrorListItem, such as the header, carry no user data and are
                ' skipped by this check.
                If userData IsNot Nothing AndAlso TypeOf (userData) Is ErrorListItem Then
                    ' ErrorListItemオブジェクトに変換に変換
                    Dim errorListItem As ErrorListItem = CType(userData, ErrorListItem)

                    ' ダブルクリックしたシートと現在のシートが異なっている場合
                    If errorListItem.TubingSystem IsNot _activeSystem Then
                        ' When the item belongs to a system other than the active one, that
                        ' system's tab is selected first, so its drawing is the one shown.
                        _systemC1DockingTab.SelectedTab = errorListItem.TubingSystem.TabPage
                    End If

                    ' 「選択」を実現するSdoShapeオブジェクト
                    Dim sdoShape As SdoShape = Nothing

                    ' 選択をクリア
                    _sdoActivePage.Selection.Clear()

                    ' Each case casts RelatedObject to its concrete model type and takes its
                    ' shape. The central controller image uses ImageShape instead. An unmatched
                    ' type leaves sdoShape Nothing, so the selection stays cleared and nothing is
                    ' redrawn.
                    Select Case GetObjectType(errorListItem.RelatedObject)

                        Case ObjectTypeKeys.室外機

                            ' 室外機

                            ' 選択対象のオブジェクトはSdoShapeオブジェクト
                            sdoShape = DirectCast(errorListItem.RelatedObject, OutdoorUnit).Shape

                        Case ObjectTypeKeys.室内機

                            ' 室内機

                            ' 選択対象のオブジェクトはSdoShapeオブジェクト
                            sdoShape = DirectCast(errorListItem.RelatedObject, IndoorUnit).Shape

                        Case ObjectTypeKeys.全熱交換ユニット

                            ' 換気扇

                            ' 選択対象のオブジェクトはSdoShapeオブジェクト
                            sdoShape = DirectCast(errorListItem.RelatedObject, Ventilator).Shape

                        Case ObjectTypeKeys.ERVKit

                            ' ERV

                            ' 選択対象のオブジェクトはSdoShapeオブジェクト
                            sdoShape = DirectCast(errorListItem.RelatedObject, ERVKit).Shape

                        Case ObjectTypeKeys.配管

                            ' 配管

                            ' 選択対象のオブジェクトはSdoShapeオブジェクト
                            sdoShape = DirectCast(errorListItem.RelatedObject, Tube).Shape

                        Case ObjectTypeKeys.PMVキット

                            ' PJコン

                            ' 選択対象のオブジェクトはSdoShapeオブジェクト
                            sdoShape = DirectCast(errorListItem.RelatedObject, PmvKit).Shape

                        Case ObjectTypeKeys.電磁弁

                            ' FS

                            ' 選択対象のオブジェクトはSdoShapeオブジェクト
                            sdoShape = DirectCast(errorListItem.RelatedObject, FlowSelector).Shape

                        Case ObjectTypeKeys.シャットオフバルブ

                            ' 止め弁

                            ' 選択対象のオブジェクトはSdoShapeオブジェクト
                            sdoShape = DirectCast(errorListItem.RelatedObject, ShutoffValve).Shape

                        Case ObjectTypeKeys.ヘッダー

                            ' ヘッダー分岐
                            ' 選択対象のオブジェクトはSdoShapeオブジェクト
                            sdoShape = DirectCast(errorListItem.RelatedObject, HeaderJoint).Shape


                        Case ObjectTypeKeys.LeakDetectorIF

                            ' リークデデクター

                            ' 選択対象のオブジェクトはSdoShapeオブジェクト
                            sdoShape = DirectCast(errorListItem.RelatedObject, LeakDetectorIF).Shape

                        Case ObjectTypeKeys.マルチコントローラ

                            ' 集中コンイメージ

                            ' 選択対象のオブジェクトはSdoShapeオブジェクト
                            sdoShape = DirectCast(errorListItem.RelatedObject, CentralControllerImage).ImageShape

                        Case ObjectTypeKeys.立ち管

                            ' 立ち上がり

                            ' 選択対象のオブジェクトはSdoShapeオブジェクト
                            sdoShape = DirectCast(errorListItem.RelatedObject, Riser).Shape

                        ' A control wire is only visible in control-wire view. The view is
                        ' switched by pressing the ribbon toggle and calling its click handler
                        ' directly with a Nothing event argument.
                        Case ObjectTypeKeys.操作配線

                            ' 通信線

                            ' 通信線表示モードでなければ
                            If _activeSystem.InputMode <> GlobalModule.InputModeTypes.ControlWire Then
                                ' CommModeToggleButtonをPressed状態にし、
                                ' wireViewRibbonButton_Click()を実行して通信線表示モードに切り替える
                                Me._wireViewRibbonToggleButton.Pressed = True
                                Me._wireViewRibbonButton_Click(Me._wireViewRibbonToggleButton, Nothing)
                            End If

                            ' 選択対象のオブジェクトはSdoShapeオブジェクト
                            sdoShape = DirectCast(errorListItem.RelatedObject, ControlWire).Shape
                        Case ObjectTypeKeys.電源配線

                            ' 電源線

                            ' 電源線表示モードでなければ
                            If _activeSystem.InputMode <> GlobalModule.InputModeTypes.PowerWire Then
                                ' powerWiringViewRibbonToggleButtonをPressed状態にし、
                                ' powerWiringViewRibbonButton_Click()を実行して電源線表示モードに切り替える
                                Me._powerWiringViewRibbonToggleButton.Pressed = True
                                ' A power wire needs power-wiring view, which is switched the same
                                ' way before its shape is taken.
                                Me._powerWiringViewRibbonButton_Click(Me._powerWiringViewRibbonToggleButton, Nothing)
                            End If

                            ' 選択対象のオブジェクトはSdoShapeオブジェクト
                            sdoShape = DirectCast(errorListItem.RelatedObject, PowerWire).Shape
                    End Select

                    ' 「選択」を実現するSdoShapeオブジェクトがnon-Nothingならば
                    If sdoShape Is Nothing = False Then
                        ' With stacked floors, the floor that holds the shape is activated first.
                        ' FloorGrid_GotFocus is then called to refresh the floor view.
                        If _activeSystem.Floors.Any AndAlso _activeSystem.FloorStructure = FloorStructureKey.Stack Then
                            ' Integer division of the layer key by 1000 gives the floor index. For
                            ' example, a LayerKey of 2005 selects Floors.Item(2).
                            _activeSystem.ActiveFloor = _activeSystem.Floors.Item(sdoShape.LayerKey \ 1000)
                            Me.FloorGrid_GotFocus(Nothing, Nothing)
                        End If

                        ' シェイプを選択する
                        If _sdoActivePage.Selection.Contains(sdoShape) = False Then
                            ' The shape is added to the selection and the view scrolled to centre
                            ' its bounds only when it is not already selected. The page is redrawn
                            ' either way.
                            _sdoActivePage.Selection.Add(sdoShape)
                            _sdoActivePage.CenterVisible(sdoShape.RectRegion)
                        End If

                        ' シートを再描画
                        _sdoActivePage.Draw()
                    End If
                End If
            End If
        End If
    End Sub

#End Region



#Region "Window events"


    ''' ------------------------------------------------------------------------------
    ''' <summary>
    ''' 「システム情報」Formを描画する
    ''' </summary>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------
    Private Sub columnWidthChanged2(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid, Optional ByVal floatingChaged As Boolean = False)

        ' カラムの合計幅
        Dim totalColWidth As Integer = fg.ClientSize.Width

        ' A zero or negative client width, as when the panel is collapsed, leaves the columns as
        ' they are.
        If totalColWidth > 0 Then
            ' Only when called after a floating change is the width adjusted: 3 is added when the
            ' panel is floating and 6 subtracted when it is docked.
            If floatingChaged Then
                If _systemInformationC1DockingTab.Floating = True Then
                    totalColWidth = totalColWidth + 3
                Else
                    totalColWidth = totalColWidth - 6
                End If

            End If

            ' Columns 1 and 2 take 15% and 20% of the width, and column 0 the rest, each at least
            ' 31. For example, a width of 400 gives 60, 80 and 260.
            fg.Cols(1).Width = Math.Max(totalColWidth * 0.15, 31)
            fg.Cols(2).Width = Math.Max(totalColWidth * 0.2, 31)
            fg.Cols(0).Width = Math.Max((totalColWidth - fg.Cols(1).Width - fg.Cols(2).Width), 31)
            ' The minimums can push the sum past the width. At width 50, each column is 31, for a
            ' sum of 93, so the horizontal bar is turned on as well.
            If totalColWidth < fg.Cols(0).Width + fg.Cols(1).Width + fg.Cols(2).Width Then
                fg.ScrollBars = ScrollBars.Both
            Else
                fg.ScrollBars = ScrollBars.Vertical
            End If
        End If

    End Sub
    ''' ------------------------------------------------------------------------------
    ''' <summary>
    ''' 「エラーリスト」Formを描画する
    ''' </summary>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------
    Private Sub columnWidthChanged1(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)

        ' カラムの合計幅
        Dim totalColWidth As Integer = fg.ClientSize.Width

        If totalColWidth > 0 Then

            ' Columns take 10%, 7.5% and 35% of the width and column 3 the rest, each at least 31.
            ' For example, a width of 1000 gives 100, 75, 350 and 475.
            fg.Cols(0).Width = Math.Max(totalColWidth * 0.1, 31)
            fg.Cols(1).Width = Math.Max(totalColWidth * 0.075, 31)
            fg.Cols(2).Width = Math.Max(totalColWidth * 0.35, 31)
            fg.Cols(3).Width = Math.Max((totalColWidth - fg.Cols(0).Width - fg.Cols(1).Width - fg.Cols(2).Width), 31)
            ' At width 100 the columns become 31, 31, 35 and 31, for a sum of 128. That exceeds
            ' the width, so both scroll bars are shown. Otherwise only the vertical one is.
            If totalColWidth < fg.Cols(0).Width + fg.Cols(1).Width + fg.Cols(2).Width + fg.Cols(3).Width Then
                fg.ScrollBars = ScrollBars.Both
            Else
                fg.ScrollBars = ScrollBars.Vertical
            End If
        End If
    End Sub


    ''' <summary>
    ''' A floating toolbox no longer occupies its dock, so the dock collapses to zero width. Docking
    ''' again restores the fixed width of 145.
    ''' </summary>
    Private Sub _toolBoxC1DockingTab_FloatingChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _toolBoxC1DockingTab.FloatingChanged
        If Me._toolBoxC1DockingTab.Floating = True Then
            _toolBoxC1CommandDock.MinimumSize = New Size(0, 0)
            _toolBoxC1CommandDock.Width = 0
        Else
            _toolBoxC1CommandDock.MinimumSize = New Size(145, 0)
            _toolBoxC1CommandDock.Width = 145
        End If
    End Sub
    Private Sub _systemInformationC1DockingTab_FloatingChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _systemInformationC1DockingTab.FloatingChanged
        If Me._systemInformationC1DockingTab.Floating = True Then
            _systemInformationC1CommandDock.MinimumSize = New Size(0, 0)
            _systemInformationC1CommandDock.Width = 0
        Else
            _systemInformationC1CommandDock.MinimumSize = New Size(98, 0)
            _systemInformationC1CommandDock.Width = 98
        End If
        ' Passing True applies the floating/docked width adjustment in columnWidthChanged2.
        columnWidthChanged2(_systemInformationC1FlexGrid, True)
    End Sub
    Private Sub _errorListC1DockingTab_FloatingChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _errorListC1DockingTab.FloatingChanged
        ' Same pattern as the toolbox, but the error-list dock is horizontal, so its height
        ' collapses or is restored to 48.
        If Me._errorListC1DockingTab.Floating = True Then
            _errorListC1CommandDock.MinimumSize = New Size(0, 0)
            _errorListC1CommandDock.Height = 0
        Else
            _errorListC1CommandDock.MinimumSize = New Size(0, 48)
            _errorListC1CommandDock.Height = 48
        End If
        ' Column widths are recomputed for the new client size after the floating change.
        columnWidthChanged1(_errorListC1FlexGrid)
    End Sub
    Private Sub _systemInformationC1DockingTab_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _systemInformationC1DockingTab.SizeChanged
        columnWidthChanged2(_systemInformationC1FlexGrid)
    End Sub
    Private Sub _errorListC1DockingTab_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _errorListC1DockingTab.SizeChanged
        columnWidthChanged1(_errorListC1FlexGrid)
    End Sub

    Private Sub _toolBoxC1DockingTab_AutoHidingChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _toolBoxC1DockingTab.AutoHidingChanged
        If _toolBoxC1DockingTab.AutoHiding = True Then
            _toolBoxC1CommandDock.MinimumSize = New Size(23, 0)
            _toolBoxC1CommandDock.Width = 23
        Else
            _toolBoxC1CommandDock.MinimumSize = New Size(145, 0)
            ' On leaving auto-hide, the minimum is restored, but a dock already wider than 145
            ' keeps its width.
            _toolBoxC1CommandDock.Width = Math.Max(_toolBoxC1CommandDock.Width, 145)
        End If
    End Sub

    ''' <summary>
    ''' On every paint of the system tab, the four mode buttons are brought to the front so they
    ''' stay above the tab's content.
    ''' </summary>
    Private Sub toolBoxMove(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _systemC1DockingTab.Paint
        _ouAutoBtn.BringToFront()
        _iuAutoBtn.BringToFront()
        _pmodeBtn.BringToFront()
        _smodeBtn.BringToFront()
    End Sub
    Private Sub _systemInformationC1DockingTab_AutoHidingChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _systemInformationC1DockingTab.AutoHidingChanged
        If _systemInformationC1DockingTab.AutoHiding = True Then
            _systemInformationC1CommandDock.MinimumSize = New Size(23, 0)
            _systemInformationC1CommandDock.Width = 23
        Else

            _systemInformationC1CommandDock.MinimumSize = New Size(98, 0)
            _systemInformationC1CommandDock.Width = Math.Max(_systemInformationC1CommandDock.Width, 98)
        End If
    End Sub

    Private Sub _errorListC1DockingTab_AutoHidingChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _errorListC1DockingTab.AutoHidingChanged
        ' An auto-hidden error list shrinks its dock to a 23-pixel strip. Showing it again
        ' restores at least 48 without shrinking a taller dock.
        If _errorListC1DockingTab.AutoHiding = True Then
            _errorListC1CommandDock.MinimumSize = New Size(0, 23)
            _errorListC1CommandDock.Height = 23
        Else
            _errorListC1CommandDock.MinimumSize = New Size(0, 48)
            _errorListC1CommandDock.Height = Math.Max(_errorListC1CommandDock.Height, 48)
        End If
        ' keepShowingErrorListTab becomes true only when auto-hide was turned off outside
        ' ReloadErrorList's flagged block. ReloadErrorList then keeps the tab shown even with an
        ' empty list.
        keepShowingErrorListTab = Not (changeErrorListTabAutoHidingWithCode) And Not (_errorListC1DockingTab.AutoHiding)
    End Sub

#Region "_systemInformationC1FlexGrid"

    ''' <summary>
    ''' The three column widths are recorded just before the user resizes a column of the
    ''' system-information grid, so they are available once the resize has happened.
    ''' </summary>
    Private Sub _systemInformationC1FlexGrid_BeforeResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _systemInformationC1FlexGrid.BeforeResizeColumn
        _beforeColSize0 = _systemInformationC1FlexGrid.Cols(0).Width
        _beforeColSize1 = _systemInformationC1FlexGrid.Cols(1).Width
        _beforeColSize2 = _systemInformationC1FlexGrid.Cols(2).Width
        Return
    End Sub

#End Region


#End Region


End Class
