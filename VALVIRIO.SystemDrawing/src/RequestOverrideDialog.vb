' Shows the active system's failed check results in a grid and sends a request to override their
' limits. The constructor fills the grid through showLimits, which also keeps a parallel list of
' LimitItem values holding each row's key, text, limits and unit. When the send button is clicked,
' SendRequest gets a save path, then builds the request from that list, attaching an encoded copy
' of the saved document. On success it stores the request id and override entries on the active
' system, saves the document and closes with OK.
Option Explicit On
Option Strict On

Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.SystemCheckList
Imports ST.Common.VisualBasic
Imports System.IO
Friend Class RequestOverrideDialog
    Inherits DialogBase
    ''' <summary>
    ''' Each member's integer value, from Description = 0 to CurrentValue = 3, is used through CInt
    ''' as the grid column index, so reordering members moves the data between columns.
    ''' </summary>
    Public Enum Cols
        Description
        LowerLimit
        UpperLimit
        CurrentValue
    End Enum
    ''' <summary>
    ''' The grid is filled last because showLimits writes into controls that InitializeComponent
    ''' creates.
    ''' </summary>
    Public Sub New(ByVal root As Root)
        MyBase.New(root, False)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitializeForm()
        initializeWindow(Me)
        showLimits()
    End Sub

    ''' <summary>
    ''' Holds one grid row as strings; blank limits are shown as "-" by the display functions rather
    ''' than stored that way.
    ''' </summary>
    Private Structure LimitItem
        Public CheckKey As Integer
        Public Description As String
        Public LowerLimit As String
        Public UpperLimit As String
        Public CurrentValue As String
        Public Unit As String
        ''' <summary>
        ''' Starts with all texts blank, so an unset limit displays as "-" and an unset unit adds no
        ''' suffix.
        ''' </summary>
        Sub New(ByVal checkKey As Integer, ByVal description As String)
            Me.CheckKey = checkKey
            Me.Description = description
            Me.LowerLimit = ""
            Me.UpperLimit = ""
            Me.CurrentValue = ""
            Me.Unit = ""
        End Sub
        ''' <summary>
        ''' Rounds each value and pads it to exactly decimals places, so 3.5 with decimals 2 becomes
        ''' "3.50".
        ''' </summary>
        Sub New(ByVal checkKey As Integer, ByVal desctiption As String, ByVal min As Decimal, ByVal max As Decimal, ByVal value As Decimal, ByVal unit As String, ByVal decimals As Integer)
            Me.CheckKey = checkKey
            Me.Description = desctiption
            Me.LowerLimit = Math.Round(min, decimals).ToString("0." & New String("0"c, decimals))
            Me.UpperLimit = Math.Round(max, decimals).ToString("0." & New String("0"c, decimals))
            Me.CurrentValue = Math.Round(value, decimals).ToString("0." & New String("0"c, decimals))
            Me.Unit = unit
        End Sub
        Function LowerLimitString() As String
            If String.IsNullOrWhiteSpace(LowerLimit) Then
                Return "-"
            Else
                Return LowerLimit & GetUnitString()
            End If
        End Function
        Function UpperLimitString() As String
            If String.IsNullOrWhiteSpace(UpperLimit) Then
                Return "-"
            Else
                Return UpperLimit & GetUnitString()
            End If
        End Function
        ''' <summary>
        ''' Unlike the limit strings, a blank value is not replaced by "-", so only the unit text
        ''' (if any) is shown.
        ''' </summary>
        Function CurrentValueString() As String
            Return CurrentValue & GetUnitString()
        End Function
        ''' <summary>
        ''' Adds a leading space only when a unit exists, so "5" with unit "mm" reads "5 mm" and
        ''' without a unit stays "5".
        ''' </summary>
        Private Function GetUnitString() As String
            If String.IsNullOrWhiteSpace(Unit) Then
                Return ""
            Else
                Return " " & Unit
            End If
        End Function
    End Structure

    ''' <summary>
    ''' One entry per non-header grid row, in the same order, so grid row n matches list index n -
    ''' 1; SendRequest builds its request from this list.
    ''' </summary>
    Private _limitItems As List(Of LimitItem)
    Private Sub showLimits()
        _limitItems = New List(Of LimitItem)
        With _overrideRequestGrid
            .BeginUpdate()
            ' Resetting to one fixed row clears earlier rows and keeps only the header.
            .Rows.Fixed = 1
            .Rows.Count = 1
            .Item(0, CInt(Cols.Description)) = getString("D0073F0002")
            .Item(0, CInt(Cols.LowerLimit)) = getString("D0073F0003")
            .Item(0, CInt(Cols.UpperLimit)) = getString("D0073F0004")
            .Item(0, CInt(Cols.CurrentValue)) = getString("D0073F0005")
            Dim system As TubingSystem = _document.ActiveSystem
            If system.ErrorCheckClass.Results IsNot Nothing Then
                ' Only failed items get a row, and item key 1001 is skipped even when failed.
                For Each checkItem As CheckItem In CType(system.ErrorCheckClass.Results, SortedList(Of Integer, CheckItem)).Values
                    If checkItem.ItemKey = 1001 Then Continue For
                    If checkItem.IsError Then
                        Dim limit As New LimitItem(checkItem.ItemKey, checkItem.ItemText)
                        ' A check failing as "greater" fills the lower-limit column; otherwise the
                        ' upper one. A zero limit stays blank and shows "-".
                        If checkItem.IsGreater Then
                            limit.LowerLimit = If(checkItem.Limit = 0, "", checkItem.Limit.ToString)
                        Else
                            limit.UpperLimit = If(checkItem.Limit = 0, "", checkItem.Limit.ToString)
                        End If
                        limit.CurrentValue = checkItem.Value.ToString("F" & checkItem.DecimalDigits.ToString)
                        limit.Unit = checkItem.Unit
                        ' When the item carries a unit type, the raw texts set above are replaced
                        ' by values converted into the document's unit setting, along with that
                        ' unit's name.
                        If checkItem.UnitType > 0 Then
                            If checkItem.IsGreater Then
                                limit.LowerLimit = Me._document.UnitSetting.BaseUnitToUnitText(checkItem.UnitType, checkItem.Limit, False, False)
                            Else
                                limit.UpperLimit = Me._document.UnitSetting.BaseUnitToUnitText(checkItem.UnitType, checkItem.Limit, False, False)
                            End If
                            limit.CurrentValue = Me._document.UnitSetting.BaseUnitToUnitText(checkItem.UnitType, checkItem.Value, False, False)
                            limit.Unit = Me._document.UnitSetting.GetUnitText(checkItem.UnitType, False)
                        End If
                        ' These keys override the generic texts: 1013 takes both limits from the
                        ' system's capacity-ratio range, and keys 10010 to 10017 take both
                        ' temporary limits formatted to the item's decimal digits.
                        Select Case checkItem.ItemKey
                            Case 1013
                                limit.LowerLimit = system.GetCapacityRatioMin(Nothing, False).ToString
                                limit.UpperLimit = system.GetCapacityRatioMax(Nothing, -99999, False).ToString
                            Case 10010 To 10017
                                ' The description is cut at its first colon (full-width first,
                                ' then ASCII) and trailing spaces trimmed, so "Flow: high" becomes
                                ' "Flow".
                                If limit.Description.IndexOf("：") >= 0 Then
                                    limit.Description = Strings.Left(limit.Description, limit.Description.IndexOf("：")).TrimEnd
                                ElseIf limit.Description.IndexOf(":") >= 0 Then
                                    limit.Description = Strings.Left(limit.Description, limit.Description.IndexOf(":")).TrimEnd
                                End If
                                limit.CurrentValue = checkItem.Value.ToString("F" & checkItem.DecimalDigits.ToString)
                                limit.LowerLimit = checkItem.TempLowerLimit.ToString("F" & checkItem.DecimalDigits.ToString)
                                limit.UpperLimit = checkItem.TempUpperLimit.ToString("F" & checkItem.DecimalDigits.ToString)
                        End Select
                        .Rows.Add()
                        Dim row As Integer = .Rows.Count - 1
                        .Item(row, CInt(Cols.Description)) = limit.Description
                        .Item(row, CInt(Cols.LowerLimit)) = limit.LowerLimitString
                        .Item(row, CInt(Cols.UpperLimit)) = limit.UpperLimitString
                        .Item(row, CInt(Cols.CurrentValue)) = limit.CurrentValueString
                        ' This is applied after the row is written, so the grid keeps the earlier
                        ' value and only the list entry sent in the request carries 99999.
                        If checkItem.ItemKey = 10001 Then
                            limit.UpperLimit = 99999.ToString
                        End If
                        Me._limitItems.Add(limit)
                    End If
                Next 'checkItem
            End If
            .EndUpdate()
        End With
    End Sub

    Private Sub _sendRequestButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _sendRequestButton.Click
        If SendRequest() Then
            DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns False without saving when no path is chosen or the override request reports an
    ''' error; otherwise returns the save result.
    ''' </summary>
    Private Function SendRequest() As Boolean
        Dim path As String = GetFilePath()
        If path.Length = 0 Then Return False
        Dim errorMessage As String = ""
        Dim productManage As New ST.Common.ProductManage
        Dim limits As New LimitOverrides
        Dim Request As ST.Common.ProductManage.OverrideRequestData = GetLimitOverrideRequestData(limits)
        Root.LicenseManager.TryOverrideRequest(errorMessage, productManage, Request)
        If errorMessage.Length > 0 Then
            MessageBox.Show(errorMessage, "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        ' The request id and override entries are set before saving so they are written into the
        ' saved document.
        _document.ActiveSystem.RequestIDforLimitOverride = Request.requestid
        _document.ActiveSystem.LimitOverrides = limits
        Dim result As Boolean = _document.SaveDocument(path, False, False)
        _document.SaveLoadedFile()
        Return result
    End Function
    ''' <summary>
    ''' Clears limits and refills it with one entry per list item, paired with the request detail by
    ''' the same id.
    ''' </summary>
    Private Function GetLimitOverrideRequestData(ByRef limits As LimitOverrides) As ST.Common.ProductManage.OverrideRequestData
        Dim region As String = _document.AppConfig.FirstRegiron.ToString
        Dim regId As String = Root.LicenseManager.UserConfig.RegId
        limits.Clear()
        ' A copy of the document is written to a separate path and read back as bytes,
        ' Base64-encoded into the request, then deleted.
        Dim savePath As String = _document.SaveUsePublic("")
        Dim data As New ST.Common.ProductManage.OverrideRequestData(region, regId)
        data.key = Root.AppDeclare.getMD5("selectiontool" & regId)
        data.comment = _commentTextBox.Text
        data.filename = Path.GetFileName(savePath)
        ' Ids start at 1 and rise by one per item; the same number becomes the entry's
        ' RequestItemID, linking each detail sent to its CheckKey.
        Dim id As Integer = 1
        For Each limit As LimitItem In _limitItems
            data.SetDetail(id, limit.Description, limit.Unit, limit.LowerLimit, limit.UpperLimit, limit.CurrentValue)
            With limits.Add
                .CheckKey = limit.CheckKey
                .RequestItemID = id.ToString
                .LowerLimit = Nothing
                .UpperLimit = Nothing
            End With
            id += 1
        Next
        Dim infile As New FileStream(savePath, FileMode.Open, FileAccess.Read)
        Dim bin As Byte() = New Byte(CInt(infile.Length - 1)) {}
        Dim l As Long = infile.Read(bin, 0, CInt(infile.Length))
        infile.Close()
        Dim text As String = Convert.ToBase64String(bin)
        data.SetFileText(Path.GetFileName(savePath), text)
        File.Delete(savePath)
        Return data
    End Function
    Private Function GetFilePath() As String
        'ファイルパス取得処理
        Dim path As String = _document.FilePath
        ' An empty path means the document has never been saved, so the user is asked for one.
        If path.Length = 0 Then
            '新規ファイルは名前を付けて保存
            path = _document.GetFilePath()
        Else
            If _document.FileReadOnly Then
                MessageBox.Show(String.Format(getString("D0001M0004"), path), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return ""
            ElseIf System.IO.Path.GetExtension(path).ToLower <> Document.DefaultFileExtension Then
                path = _document.GetFilePath()
            End If
        End If
        Return path
    End Function
End Class
