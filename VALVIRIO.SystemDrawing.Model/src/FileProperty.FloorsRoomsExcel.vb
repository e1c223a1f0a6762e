Imports Belnedex.CadDrawing
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports System.Text
Imports MultiLanguageUtility
Imports Belnedex.ExBook.EC
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid

Partial Public Class FileProperty
    Inherits DialogBaseBase

#Region " Members "

    ''' <summary>
    ''' Floors compared by name and elevation with each room's floor during export; a floor that no
    ''' room uses gets a row of its own after the room rows.
    ''' </summary>
    Private _activefloors As Floors
    ''' <summary>
    ''' Rooms written to the workbook on export, one row per room, in the collection's order.
    ''' </summary>
    Private _activeRooms As Rooms

    ''' <summary>
    ''' Used on import to compute relative humidity from each dry-bulb and wet-bulb pair, so the
    ''' humidity columns of the sheet are never read.
    ''' </summary>
    Private _calcTemp As CalcTemperature

    ''' <summary>
    ''' Its text, when not empty, is the second part of the suggested export file name, followed by
    ''' an underscore.
    ''' </summary>
    Friend WithEvents _systemNameTextBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Its text, when not empty, starts the suggested export file name, followed by an underscore.
    ''' </summary>
    Friend WithEvents _projectTitleTextBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' One tooltip serves the whole grid; the enter and leave cell handlers replace or clear its
    ''' text.
    ''' </summary>
    Friend WithEvents _toolTip As System.Windows.Forms.ToolTip
    Private WithEvents _roomsGrid As C1.Win.C1FlexGrid.C1FlexGrid

#End Region

#Region "PrivateMethods"
    ''' <summary>
    ''' Show tooltip for Space name, volumn, area
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _roomGrid_MouseEnterCell(ByVal sender As System.Object, ByVal e As RowColEventArgs) _
        Handles _roomsGrid.MouseEnterCell
        ' An empty string clears the tooltip, so any branch below that leaves tipStr empty shows
        ' nothing.
        Dim tipStr As String = ""

        ' Columns 2 and 3 show their full text as a tip only when it does not fit in the visible
        ' column width.
        If e.Col = 2 OrElse e.Col = 3 Then
            ' Get Cell Range
            Dim hoverRange As CellRange = _roomsGrid.GetCellRange(e.Row, e.Col)

            ' Check Text length
            tipStr = hoverRange.DataDisplay
            ' The display text is measured in the grid's own font so it can be compared with the
            ' column's displayed width in pixels.
            Dim g As Graphics = Me.CreateGraphics()
            Dim textLength As Integer = CInt(g.MeasureString(tipStr, _roomsGrid.Font).Width)
            ' The Graphics object is created on every cell entry, so it is disposed here at once.
            g.Dispose()
            Dim columnWidth As Integer = _roomsGrid.Cols(e.Col).WidthDisplay

            ' Volume column: the row height is taken off the column width.
            ' Other column: a small margin is added to the text length.
            If e.Col = 3 Then
                ' The row height is taken off the column width; with a width of 80 and a row
                ' height of 20, text must be under 60 pixels to get no tip.
                columnWidth = columnWidth - _roomsGrid.Rows(e.Row).HeightDisplay
            ElseIf e.Col = 2 Then
                ' With a 3-pixel margin, text measuring 78 pixels in an 80-pixel column becomes 81
                ' and still gets a tip.
                textLength = textLength + 3
            End If

            ' Text that fits clears the tip again, so only truncated text shows one.
            If textLength < columnWidth Then
                tipStr = ""
            End If

        ElseIf e.Col = 12 Then
            ' The room is read from the user data of the ROT column in the hovered row; when it is
            ' Nothing, no tip is shown.
            Dim rm As Room = CType(_roomsGrid.GetUserData(e.Row, RoomCols.ROT), Room)

            ' Show tooltip if the room has floor area error
            If Not rm Is Nothing AndAlso rm.FsSvLengthError AndAlso rm.FsSvErrorArea <> 0 Then
                ' The stored error area is converted with GetUnitArea, and the suffix follows the
                ' length unit: ft² for feet, m² for any other unit.
                Dim lowerLimit As String = GetUnitArea(CDbl(rm.FsSvErrorArea)).ToString()
                If CurrentDocument.UnitSetting.GetUnitType(PhysicalUnitType.Length) = PhysicalUnit.feet Then
                    lowerLimit = lowerLimit & "ft²"
                Else
                    lowerLimit = lowerLimit & "m²"
                End If

                ' This label is a literal string, not a resource lookup, so it is not translated
                ' like the other messages.
                tipStr = "Lower Limit : " & lowerLimit
            End If

        ElseIf _roomsGrid.AllowResizing Then
            ' Get column header
            If Not _roomsGrid.Cols(e.Col) Is Nothing AndAlso Not _roomsGrid.Cols(e.Col).Item(1) Is Nothing Then
                ' In any other column, while resizing is allowed, the tip is the text of the
                ' column's row-1 header cell, if that cell is set.
                tipStr = _roomsGrid.Cols(e.Col).Item(1).ToString()
            End If

        End If

        ' The tip is set on every cell entry, so an empty tipStr also removes the text left from
        ' the previous cell.
        _toolTip.SetToolTip(_roomsGrid, tipStr)
    End Sub

    ''' <summary>
    ''' Hide tooltip
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _roomGrid_MouseLeaveCell(ByVal sender As System.Object, ByVal e As RowColEventArgs) _
        Handles _roomsGrid.MouseLeaveCell
        ' Clearing on leave keeps a tip from staying up after the pointer moves between columns.
        _toolTip.SetToolTip(_roomsGrid, "")
    End Sub

    ''' <summary>
    ''' Writes the active rooms and floors to a copy of the workbook template and can open the
    ''' result afterwards.
    ''' </summary>
    Private Sub _exportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles _exportButton.Click
        ' A relative path that is later combined with Application.StartupPath, so the template is
        ' read from the program folder rather than from the current directory.
        Dim excelTemplatePath As String = System.IO.Path.Combine("ExcelTemplates", "FloorsAndRoomsTemplate.xlsx")
        Dim processName As String = "EXCEL"
        ' Number of decimals for temperatures; lengths and capacities are rounded to 2 decimals.
        Dim DPPInt As Integer = 1

        ' Stops before any dialog appears; HasRoomError has already shown its own warning when a
        ' room name is invalid.
        If CurrentDocument Is Nothing OrElse HasRoomError() Then Return 'if there is any room error, cannot export
        ' Called before the sheet is filled from _activeRooms.
        SaveRooms2(True)
        ' The save dialog starts in the folder of the document's default save-as path.
        Dim defaultFolderName As String = System.IO.Path.GetDirectoryName(CurrentDocument.GetSaveAsDefaultFilePath())
        Using dialog As New SaveFileDialog()
            Dim extension As String = ".xlsx"
            Dim tmpFileName As String = ""
            ' With title A and system B the suggested name is A_B_FloorsAndRooms.xlsx; with both
            ' boxes empty it is FloorsAndRooms.xlsx.
            If _projectTitleTextBox.Text <> "" Then
                tmpFileName = tmpFileName & _projectTitleTextBox.Text & "_"
            End If
            If _systemNameTextBox.Text <> "" Then
                tmpFileName = tmpFileName & _systemNameTextBox.Text & "_"
            End If
            tmpFileName = tmpFileName & "FloorsAndRooms" & extension
            With dialog
                .Title = getString("D0033F0007")
                .InitialDirectory = defaultFolderName
                .FileName = System.IO.Path.GetFileName(tmpFileName)
                .DefaultExt = extension
                .Filter = "Excel Files (*" & extension & ")|*" & extension
                If (.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                    Dim outputFolderPath As String = System.IO.Path.GetDirectoryName(.FileName)
                    ' The extension is always .xlsx: a typed name of report.xls becomes
                    ' report.xlsx.
                    Dim outputFileName As String = System.IO.Path.GetFileNameWithoutExtension(.FileName) & extension
                    ' Both lists hold a single entry, but the checks below take lists.
                    Dim reportBooks As New List(Of ReportBook)
                    Dim outputFileList As New List(Of String)
                    ' The book is built from the template and the output name; nothing is read
                    ' until Open is called inside the Try below.
                    Dim roomReportBook As New ReportBook(System.IO.Path.Combine(Application.StartupPath, excelTemplatePath), outputFileName)
                    reportBooks.Add(roomReportBook)
                    outputFileList.Add(outputFileName)

                    ' Check if output file is writable
                    Dim canOutputFlag As Boolean = True

                    ' 1. output file list that exist first
                    Dim updateDocumentList As List(Of String) = Me.GetUpdateOutputDocumentList(outputFolderPath, outputFileList)

                    ' An existing file that cannot be opened for writing cancels the export after
                    ' its name is listed in an error message.
                    If reportBooks.Count > 0 AndAlso updateDocumentList.Count > 0 Then

                        ' 2. not writable output file list
                        Dim dontWriteDocumentList As List(Of String) = GetDontWriteOutputDocumentList(outputFolderPath, outputFileList)

                        If dontWriteDocumentList.Count > 0 Then
                            ' show error message
                            Dim updateMessage As String = getString("D0053M0001") & vbCrLf
                            For Each fileName As String In dontWriteDocumentList
                                updateMessage = updateMessage & vbCrLf & "'" & fileName & "'"
                            Next

                            MessageBox.Show(updateMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

                            canOutputFlag = False
                        End If
                    End If

                    ' 3. opened file
                    If canOutputFlag AndAlso reportBooks.Count <> 0 AndAlso updateDocumentList.Count <> 0 Then

                        ' 3.1 has updating file, check opening list
                        Dim usingDocumentList As List(Of String) = GetUsingOutputDocumentList(outputFolderPath, outputFileList)

                        ' A file held open elsewhere cancels the export with a warning that lists
                        ' its name.
                        If usingDocumentList.Count <> 0 Then
                            ' show warning message
                            Dim updateMessage As String = getString("D0053M0002") & vbCrLf
                            For Each fileName As String In usingDocumentList
                                updateMessage = updateMessage & vbCrLf & "'" & fileName & "'"
                            Next

                            MessageBox.Show(updateMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                            canOutputFlag = False
                        End If
                    End If
                    ' Any failed check leaves the book unopened and writes nothing.
                    If canOutputFlag Then
                        Try
                            ' Open is inside the Try, so the Finally block closes the book even
                            ' when filling or saving fails.
                            roomReportBook.Open()
                            Dim roomSheet As ExSheet = roomReportBook.ExBook.Sheets(0)  ' as only one sheet

                            ' rowIdx is incremented before each write, so the first data row is 2,
                            ' the same row import starts reading from.
                            Dim rowIdx As Integer = 1

                            ' Details Room Information
                            If Me._activeRooms.Count > 0 Then
                                For Each rm As Room In Me._activeRooms
                                    rowIdx += 1
                                    ' Column layout: 0 room name, 1 floor name, 2 elevation, 3-10
                                    ' temperatures and humidities, 11 area, 12 volume, 13-15
                                    ' loads, 16 ROT mark; import reads the same columns.
                                    roomSheet.SetValueByAddress(rowIdx, 0, rm.RoomName)

                                    ' A room without a floor leaves columns 1 and 2 empty.
                                    If rm.Floor IsNot Nothing Then
                                        roomSheet.SetValueByAddress(rowIdx, 1, rm.Floor.FloorName)
                                        ' Values are converted from base units to the document's
                                        ' display units and rounded away from zero, so an
                                        ' elevation of 2.125 is written as 2.13.
                                        roomSheet.SetValueByAddress(rowIdx, 2, Math.Round(CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Length, rm.Floor.Elevation), 2, MidpointRounding.AwayFromZero))
                                    End If

                                    ' Temperatures are rounded to DPPInt decimals, so 25.25 is
                                    ' written as 25.3.
                                    roomSheet.SetValueByAddress(rowIdx, 3, Math.Round(CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, rm.CoolDB), DPPInt, MidpointRounding.AwayFromZero))
                                    roomSheet.SetValueByAddress(rowIdx, 4, Math.Round(CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, rm.CoolWB), DPPInt, MidpointRounding.AwayFromZero))
                                    ' Humidity is written unconverted; on import it is computed
                                    ' again from dry and wet bulb, not read back.
                                    roomSheet.SetValueByAddress(rowIdx, 5, rm.CoolRH)

                                    roomSheet.SetValueByAddress(rowIdx, 6, Math.Round(CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, rm.HeatDB), DPPInt, MidpointRounding.AwayFromZero))

                                    roomSheet.SetValueByAddress(rowIdx, 7, Math.Round(CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, rm.AFACDB), DPPInt, MidpointRounding.AwayFromZero))
                                    roomSheet.SetValueByAddress(rowIdx, 8, Math.Round(CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, rm.AFACWB), DPPInt, MidpointRounding.AwayFromZero))
                                    roomSheet.SetValueByAddress(rowIdx, 9, rm.AFARH)

                                    roomSheet.SetValueByAddress(rowIdx, 10, Math.Round(CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, rm.AFAHDB), DPPInt, MidpointRounding.AwayFromZero))

                                    ' Area and volume go through GetUnitArea and GetUnitVolume
                                    ' instead of BaseUnitToUnit.
                                    roomSheet.SetValueByAddress(rowIdx, 11, GetUnitArea(CDbl(rm.Area)))
                                    roomSheet.SetValueByAddress(rowIdx, 12, GetUnitVolume(CDbl(rm.Volume)))
                                    roomSheet.SetValueByAddress(rowIdx, 13, Math.Round(CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, rm.LoadCooling), 2, MidpointRounding.AwayFromZero))
                                    roomSheet.SetValueByAddress(rowIdx, 14, Math.Round(CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, rm.LoadSensible), 2, MidpointRounding.AwayFromZero))
                                    roomSheet.SetValueByAddress(rowIdx, 15, Math.Round(CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, rm.LoadHeating), 2, MidpointRounding.AwayFromZero))

                                    ' The check mark is written only for True, so unchecked rooms
                                    ' leave column 16 empty; import compares against the same
                                    ' character.
                                    If rm.ROTCheck Then
                                        roomSheet.SetValueByAddress(rowIdx, 16, "✓")
                                    End If
                                Next
                            End If

                            ' Floor With No Room
                            If _activefloors.Count > 0 Then
                                ' A second pass appends floors that no room uses, after all room
                                ' rows.
                                For Each fl As Floor In _activefloors
                                    Dim isFloorWidthNoRoom As Boolean = False

                                    For Each rm As Room In _activeRooms
                                        ' A floor matches only on an equal name and an exactly
                                        ' equal elevation; the flag becomes True when a room is on
                                        ' this floor, and only floors left False get a row.
                                        If rm.Floor IsNot Nothing AndAlso fl.FloorName = rm.Floor.FloorName AndAlso fl.Elevation = rm.Floor.Elevation Then
                                            isFloorWidthNoRoom = True
                                            Exit For
                                        End If
                                    Next

                                    If Not isFloorWidthNoRoom Then
                                        rowIdx += 1
                                        ' Floor-only rows leave column 0 empty, which is how
                                        ' import tells them from room rows.
                                        roomSheet.SetValueByAddress(rowIdx, 1, fl.FloorName)
                                        roomSheet.SetValueByAddress(rowIdx, 2, Math.Round(CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Length, fl.Elevation), 2, MidpointRounding.AwayFromZero))
                                    End If
                                Next
                            End If

                            ' the others
                            roomSheet.SetValueByAddress(1, 18, UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Temperature)))
                            ' Column 18 holds, in rows 1 to 3, the long names of the temperature,
                            ' capacity and length units used for the values above.
                            roomSheet.SetValueByAddress(2, 18, UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Capacity)))
                            roomSheet.SetValueByAddress(3, 18, UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Length)))

                            ' Save and Close Template
                            roomReportBook.SaveAs(outputFolderPath)
                            'ask to open excel file
                            If MessageBox.Show(getString("D0053M0003"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = _
                                    Windows.Forms.DialogResult.Yes Then
                                Dim userFilePathList As New List(Of String)

                                ' The saved path is rebuilt from GetOutputFileName; if that file
                                ' does not exist the list stays empty and RunApplication does
                                ' nothing.
                                Dim documentName As String = System.IO.Path.Combine(outputFolderPath, roomReportBook.GetOutputFileName())
                                If System.IO.File.Exists(documentName) Then
                                    userFilePathList.Add(documentName)
                                End If

                                ' The process name is only a fallback lookup inside
                                ' RunApplication, used after the file itself has been opened.
                                Me.RunApplication(Me, userFilePathList, processName)
                            End If
                        Catch ex As Exception
#If DEBUG Then
                            ' Exceptions are shown only in DEBUG builds; in other builds a failed
                            ' export ends without a message.
                            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, Application.ProductName, MessageBoxButtons.OK)
#End If
                        Finally
                            ' The book is closed on every path once Open has been attempted.
                            roomReportBook.Close()
                        End Try
                    End If
                End If
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Reads floors and rooms from a chosen workbook and loads them into the grid only if every
    ''' value was accepted.
    ''' </summary>
    Private Sub _importButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles _importButton.Click
        If CurrentDocument Is Nothing Then Return

        Dim extension As String = ".xlsx"
        Dim defaultFolderName As String = System.IO.Path.GetDirectoryName(CurrentDocument.GetSaveAsDefaultFilePath())
        Dim hasError As Boolean = False
        Dim message As String = ""
        Dim errorList As New List(Of String)

        Using dialog As New OpenFileDialog()
            With dialog
                .Title = getString("D0033F0006")
                .InitialDirectory = defaultFolderName
                .DefaultExt = extension
                .Filter = "Excel Files (*" & extension & ")|*" & extension
                If (.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                    ' No output name is given because the book is only read.
                    Dim reportBooks As New ReportBook(.FileName, "")

                    reportBooks.Open()
                    Try

                        ' Only the first sheet is read, matching the single sheet that export
                        ' writes.
                        Dim roomSheet As ExSheet = reportBooks.ExBook.Sheets(0)  ' as only one sheet

                        Dim importedRooms As New List(Of Room)
                        Dim importedFloors As New List(Of Floor)
                        Dim id As String = ""

                        ' Rows 2 to PageRows - 1 are read, following the layout export writes from
                        ' row 2.
                        For row As Integer = 2 To roomSheet.PageRows - 1
                            ' A non-empty column 0 makes a room row; an empty column 0 with a
                            ' floor name in column 1 makes a floor-only row; rows with both empty
                            ' are skipped.
                            id = roomSheet.GetValueByAddress(row, 0).ToString()

                            If id = "" Then
                                id = roomSheet.GetValueByAddress(row, 1).ToString()
                                If id <> "" Then
                                    Dim fl As New Floor()
                                    fl.FloorName = id
                                    id = roomSheet.GetValueByAddress(row, 2).ToString()
                                    ' SetValueText gets the cell text, the target field and a unit
                                    ' type, plus message and errorList; a False return marks the
                                    ' import as failed, but reading goes on so later cells are
                                    ' still checked.
                                    If Not SetValueText(id, fl.Elevation, RoomCols.Floor, PhysicalUnitType.Length, row, 2, message, errorList) Then
                                        hasError = True
                                    End If
                                    importedFloors.Add(fl)
                                End If
                            Else

                                ' The room is built outside any document, with Nothing and 0 as
                                ' its constructor arguments.
                                Dim rm As New Room(Nothing, 0)

                                rm.RoomName = id
                                id = roomSheet.GetValueByAddress(row, 3).ToString()
                                If Not SetValueText(id, rm.CoolDB, RoomCols.DB, PhysicalUnitType.Temperature, row, 3, message, errorList) Then
                                    hasError = True
                                End If
                                id = roomSheet.GetValueByAddress(row, 4).ToString()
                                If Not SetValueText(id, rm.CoolWB, RoomCols.WB, PhysicalUnitType.Temperature, row, 4, message, errorList) Then
                                    hasError = True
                                End If
                                ' Relative humidity is computed from the imported cooling dry and
                                ' wet bulb, so whatever column 5 holds is ignored.
                                rm.CoolRH = _calcTemp.CalcRH(rm.CoolDB, rm.CoolWB, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)

                                id = roomSheet.GetValueByAddress(row, 6).ToString()

                                If Not SetValueText(id, rm.HeatDB, RoomCols.DBHeat, PhysicalUnitType.Temperature, row, 6, message, errorList) Then
                                    hasError = True
                                End If

                                '------------------------------------------
                                ' HOT Design Condition Check
                                '------------------------------------------
                                id = roomSheet.GetValueByAddress(row, 7).ToString()
                                If Not SetValueText(id, rm.AFACDB, RoomCols.AFADB_C, PhysicalUnitType.Temperature, row, 7, message, errorList) Then
                                    hasError = True
                                End If
                                id = roomSheet.GetValueByAddress(row, 8).ToString()
                                If Not SetValueText(id, rm.AFACWB, RoomCols.AFAWB, PhysicalUnitType.Temperature, row, 8, message, errorList) Then
                                    hasError = True
                                End If
                                ' Column 9 is ignored in the same way; its humidity is computed
                                ' from columns 7 and 8.
                                rm.AFARH = _calcTemp.CalcRH(rm.AFACDB, rm.AFACWB, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)

                                id = roomSheet.GetValueByAddress(row, 10).ToString()
                                If Not SetValueText(id, rm.AFAHDB, RoomCols.AFADB_H, PhysicalUnitType.Temperature, row, 10, message, errorList) Then
                                    hasError = True
                                End If

                                '' Set Geomerty
                                id = roomSheet.GetValueByAddress(row, 11).ToString()
                                ' Area and volume are both parsed with the Dimension unit type.
                                If Not SetValueText(id, rm.Area, RoomCols.Area, PhysicalUnitType.Dimension, row, 11, message, errorList) Then
                                    hasError = True
                                End If
                                id = roomSheet.GetValueByAddress(row, 12).ToString()
                                If Not SetValueText(id, rm.Volume, RoomCols.Volume, PhysicalUnitType.Dimension, row, 12, message, errorList) Then
                                    hasError = True
                                End If

                                '' Set Load
                                id = roomSheet.GetValueByAddress(row, 16).ToString()

                                ' Only the exact check-mark character sets ROTCheck; any other
                                ' text, including a space, clears it.
                                If id = "✓" Then
                                    rm.ROTCheck = True
                                Else
                                    rm.ROTCheck = False
                                End If

                                ' For a checked room the three loads are forced to 0 and columns
                                ' 13 to 15 are never read, so bad text there causes no error.
                                If rm.ROTCheck Then
                                    rm.LoadCooling = 0
                                Else
                                    id = roomSheet.GetValueByAddress(row, 13).ToString()
                                    If Not Me.SetValueText(id, rm.LoadCooling, RoomCols.LoadCool, PhysicalUnitType.Capacity, row, 13, message, errorList) Then
                                        hasError = True
                                    End If
                                End If

                                If rm.ROTCheck Then
                                    rm.LoadSensible = 0
                                Else
                                    id = roomSheet.GetValueByAddress(row, 14).ToString()
                                    If Not Me.SetValueText(id, rm.LoadSensible, RoomCols.LoadSens, PhysicalUnitType.Capacity, row, 14, message, errorList) Then
                                        hasError = True
                                    End If
                                End If

                                If rm.ROTCheck Then
                                    rm.LoadHeating = 0
                                Else
                                    id = roomSheet.GetValueByAddress(row, 15).ToString()
                                    If Not Me.SetValueText(id, rm.LoadHeating, RoomCols.LoadHeat, PhysicalUnitType.Capacity, row, 15, message, errorList) Then
                                        hasError = True
                                    End If
                                End If

                                '' Floor
                                id = roomSheet.GetValueByAddress(row, 1).ToString()

                                ' A room's floor is also added to importedFloors, once per room
                                ' row, so a floor shared by several rooms appears several times in
                                ' that list.
                                If id <> "" Then
                                    Dim fl As New Floor()
                                    fl.FloorName = id
                                    id = roomSheet.GetValueByAddress(row, 2).ToString()
                                    If Not SetValueText(id, fl.Elevation, RoomCols.Floor, PhysicalUnitType.Length, row, 2, message, errorList) Then
                                        hasError = True
                                    End If

                                    importedFloors.Add(fl)
                                    ' The room gets its own Floor filled through Import rather
                                    ' than sharing the object added to importedFloors.
                                    rm.Floor = New Floor()
                                    rm.Floor.Import(fl)
                                End If

                                importedRooms.Add(rm)

                            End If

                        Next
                        ' A sheet with no usable rows is treated as an error even though no single
                        ' value failed.
                        If Not hasError AndAlso importedRooms.Count = 0 AndAlso importedFloors.Count = 0 Then
                            hasError = True
                            message = getString("D0061M0003")
                        End If
                        ' Up to ten entries from errorList are appended, each on a new line after
                        ' a tab; with 12 errors, ten are listed and then " and more..." is added.
                        If hasError Then
                            If errorList.Count > 0 Then
                                Dim cnt As Integer = 0
                                For Each msg As String In errorList
                                    message += vbCr & vbTab & msg

                                    cnt += 1

                                    If cnt = 10 Then Exit For
                                Next
                                If errorList.Count > 10 Then
                                    message += " and more..."
                                End If
                            End If

                            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            ' The grid changes only when every value was accepted; floors are set
                            ' before rooms, and both calls receive the imported rooms.
                            Me.SetToGridFL(importedFloors, importedRooms)
                            Me.SetToGridRM(importedRooms)

                        End If

                    Catch ex As Exception
                        ' Any exception while reading is reported as a warning, and the grid is
                        ' left as it was.
                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Finally
                        ' The book is closed whether or not reading succeeded.
                        reportBooks.Close()
                    End Try
                End If
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Returns True when CheckRoomName reports an invalid name, after warning the user, so callers
    ''' only need to return.
    ''' </summary>
    Private Function HasRoomError() As Boolean

        Dim isINValid As Boolean = CheckRoomName()
        If isINValid Then
            MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0005M0002"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Return isINValid

    End Function

    ''' <summary>
    ''' Returns the names, not the full paths, of the files in the list that already exist in the
    ''' output folder.
    ''' </summary>
    Private Function GetUpdateOutputDocumentList(ByVal outputFolderPath As String, ByVal fileNameList As List(Of String)) As List(Of String)
        Dim updateDocumentList As New List(Of String)
        For Each fileName As String In fileNameList
            If System.IO.File.Exists(System.IO.Path.Combine(outputFolderPath, fileName)) Then
                updateDocumentList.Add(fileName)
            End If
        Next

        Return updateDocumentList

    End Function

    ''' <summary>
    ''' Returns the names of the files that IsFileWrite finds not writable in the output folder.
    ''' </summary>
    Private Function GetDontWriteOutputDocumentList(ByVal outputFolderPath As String, ByVal fileNameList As List(Of String)) As List(Of String)
        ' Get writing forbidden document list
        Dim dontWriteDocumentList As New List(Of String)

        For Each fileName As String In fileNameList
            If Not IsFileWrite(System.IO.Path.Combine(outputFolderPath, fileName)) Then
                dontWriteDocumentList.Add(fileName)
            End If
        Next

        Return dontWriteDocumentList

    End Function

    ''' <summary>
    ''' Check if the file is readonly or not
    ''' </summary>
    ''' <param name="filePath">file path</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsFileWrite(ByVal filePath As String) As Boolean
        ' An IOException or UnauthorizedAccessException marks the file as not writable. Any other
        ' exception is swallowed and leaves the result True.
        Dim isWritable As Boolean = True

        ' A file that does not exist counts as writable, since it will simply be created.
        If System.IO.File.Exists(filePath) Then
            Dim fi As System.IO.FileStream = Nothing
            Try
                ' OpenWrite does not truncate an existing file, so this probe leaves its contents
                ' unchanged.
                fi = System.IO.File.OpenWrite(filePath)
            Catch ex As IO.IOException
                isWritable = False
            Catch ex As UnauthorizedAccessException
                isWritable = False
            Catch ex As Exception
            End Try
            ' The probe stream is closed at once so the later save is not blocked by this method's
            ' own handle.
            If Not fi Is Nothing Then
                Try
                    fi.Close()
                Catch ex As Exception
                End Try
            End If
        End If

        Return isWritable
    End Function

    ''' <summary>
    ''' Returns the names of the files that IsFileAlreadyOpen reports as held by another process.
    ''' </summary>
    Private Function GetUsingOutputDocumentList(ByVal outputFolderPath As String, ByVal FileNameList As List(Of String)) As List(Of String)
        ' Get opened document list
        Dim usingDocumentList As New List(Of String)

        For Each fileName As String In FileNameList
            If Me.IsFileAlreadyOpen(System.IO.Path.Combine(outputFolderPath, fileName)) Then
                usingDocumentList.Add(fileName)
            End If
        Next

        Return usingDocumentList
    End Function

    ''' <summary>
    ''' Check if the file is already opened or not
    ''' </summary>
    ''' <param name="filePath">file path</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsFileAlreadyOpen(ByVal filePath As String) As Boolean
        ' Opening with read-write access and the default no-sharing mode fails with an IOException
        ' while another process holds the file; only that exception counts as open, and any other
        ' failure returns False.
        Dim isOpen As Boolean = False

        If System.IO.File.Exists(filePath) Then
            Dim fi As System.IO.FileStream = Nothing
            Try
                fi = System.IO.File.Open(filePath, IO.FileMode.Open, IO.FileAccess.ReadWrite)
            Catch ex As IO.IOException
                isOpen = True
            Catch ex As Exception
            End Try
            If Not fi Is Nothing Then
                Try
                    fi.Close()
                Catch ex As Exception
                End Try
            End If
        End If

        Return isOpen
    End Function

    ''' <summary>
    ''' Run the application that is used to open the files
    ''' </summary>
    ''' <param name="ownerForm">owner form</param>
    ''' <param name="filePathList">files</param>
    ''' <param name="processName">process name</param>
    ''' <remarks></remarks>
    Public Sub RunApplication(ByVal ownerForm As System.Windows.Forms.Form, ByVal filePathList As List(Of String), _
                              ByVal processName As String)
        ' Returns quietly on an empty list, so callers may pass a list that found no file.
        If filePathList.Count = 0 Then
            Return
        End If
        ' The active form shows a wait cursor while files are started, and its cursor is restored
        ' on both the success and the failure branch.
        Dim focusedForm As Form = Form.ActiveForm
        Dim currentCursor As Cursor = Nothing
        If Not focusedForm Is Nothing Then
            currentCursor = focusedForm.Cursor
            focusedForm.Cursor = Cursors.WaitCursor
        End If

        Dim firstException As Exception = Nothing
        Dim startedProcess As Process = Nothing
        For Each filePath As String In filePathList
            Try
                ' Starting a file path opens it with the application associated with its type; an
                ' exception is kept if it is the first one, and the loop goes on with the
                ' remaining files.
                startedProcess = Process.Start(filePath)
            Catch ex As Exception
                If firstException Is Nothing Then
                    firstException = ex
                End If
            End Try
        Next

        If firstException Is Nothing Then
            ' Process.Start can return Nothing without failing, so the first running process with
            ' the given name is looked up instead.
            If startedProcess Is Nothing AndAlso processName IsNot Nothing AndAlso processName.Length <> 0 Then
                Dim processArray As Process() = Process.GetProcessesByName(processName)
                If processArray.Length <> 0 Then
                    startedProcess = processArray(0)
                End If
            End If

            If Not focusedForm Is Nothing Then
                focusedForm.Cursor = currentCursor
            End If

        Else
            If Not focusedForm Is Nothing Then
                focusedForm.Cursor = currentCursor
            End If

            Dim resourceUtil As ResourceUtility = ResourceUtility.GetInstance()
            Dim message As String = String.Empty

            ' One file gives a formatted message with its name; several files give a general
            ' message; the first exception's text is appended in both cases.
            If filePathList.Count = 1 Then
                message = String.Format(resourceUtil.GetString("D0013M0014"), System.IO.Path.GetFileName(filePathList(0)))
            Else
                message = resourceUtil.GetString("D0013M0015")
            End If
            If Not firstException Is Nothing Then
                message = message & firstException.Message
            End If
            MessageBox.Show(ownerForm, message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

#End Region

End Class
