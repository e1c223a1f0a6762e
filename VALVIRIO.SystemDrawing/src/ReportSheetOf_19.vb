' Fills an address-list worksheet with one row per ReportAddressData entry. The constructor takes
' the template and output file names from the first entry and sets the sheet naming, so the sheet
' is inserted next to the sheet named by GetSheetName(19). UpdateSheet writes the building name,
' picks one detail layout by probing the sheet for the type keys, and the matching updateSheetType
' routine walks the entries. Every field writer goes through setValue or setValueDblStr, which
' share dtlStartCell, offsetRowIndex and offsetColIndex, so the order of writer calls decides
' which column each field lands in.
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.ExBook.EC
Public Class ReportSheetOf_19
    Inherits ReportSheet
#Region "Constructors"
    Public Sub New(ByVal document As Document, controllerSettings As List(Of ReportAddressData), ByVal PageNumber As Belnedex.ExBook.EC.PageNumber)
        MyBase.New(document, PageNumber)
        Me._controllerSettings = controllerSettings

        ' With an empty list, TempFileName and FileName keep their initial empty strings.
        If Me._controllerSettings.Count > 0 Then
            '1行目のデータから、テンプレートファイル名とファイル名を決定
            Me.TempFileName = controllerSettings(0).ControllerSettingFileName
            Me.FileName = controllerSettings(0).ModelNumber
        End If
        Me.IndexName = GetString("D0053F0021").Trim 'アドレスリスト
        Me.BaseSheetName = GetSheetName(19)
        Me.InsertAfterSheetName = Me.BaseSheetName      'アドレス帳の隣に出力
        Me._sheetName = Me.IndexName                    '新規追加時のシート名
    End Sub
#End Region
#Region "Private enum"
    ''' <summary>
    ''' These values are passed as keys to exSheet.GetRow and SetValue. UpdateSheet treats a nonzero
    ''' GetRow result for a type key as meaning that layout exists in the template.
    ''' </summary>
    Private Enum Ckey
        '      基本項目
        BuildingName = 1
        TypeA = 101
        TypeB = 201
        TypeC = 301
        TypeD = 401
        TypeE = 501
        TypeF = 601
    End Enum
#End Region

#Region "Private Fields"
    Private _controllerSettings As List(Of ReportAddressData)
    Private tempFileNameValue As String = ""
    Private fileNameValue As String = ""
#End Region
#Region "Public Properties"
    Public Property TempFileName() As String
        Get
            Return tempFileNameValue
        End Get
        Set(ByVal value As String)
            tempFileNameValue = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return fileNameValue
        End Get
        Set(ByVal value As String)
            fileNameValue = value
        End Set
    End Property
#End Region

#Region "Private変数"
    ''' <summary>
    ''' Key of the detail area being written. Each updateSheetType routine sets it before its loop,
    ''' and setValue and setValueDblStr read it.
    ''' </summary>
    Dim dtlStartCell As Integer = 0

    '行と列のオフセット
    Dim offsetRowIndex As Integer = 0
    ''' <summary>
    ''' offsetRowIndex advances once per entry. offsetColIndex advances once per writer call,
    ''' including calls that leave the cell blank.
    ''' </summary>
    Dim offsetColIndex As Integer = 0
#End Region


#Region "出力処理"
    ''' <summary>
    ''' The building name is written before the layout is chosen, so it is filled even when the
    ''' sheet has none of the type keys.
    ''' </summary>
    Public Overrides Function UpdateSheet(ByVal exSheet As ExSheet) As Boolean
        Mode = ReportSheet.Modes.Output
        setBuildingName(exSheet)
        offsetRowIndex = 0
        offsetColIndex = 0


        ' Only the first key found, checked from A to F, is filled. If no key is found, the detail
        ' area stays untouched.
        If exSheet.GetRow(Ckey.TypeA) <> 0 Then 'A型
            updateSheetTypeA(exSheet)
        ElseIf exSheet.GetRow(Ckey.TypeB) <> 0 Then 'B型
            updateSheetTypeB(exSheet)
        ElseIf exSheet.GetRow(Ckey.TypeC) <> 0 Then 'C型
            updateSheetTypeC(exSheet)
        ElseIf exSheet.GetRow(Ckey.TypeD) <> 0 Then  'D型
            updateSheetTypeD(exSheet)
        ElseIf exSheet.GetRow(Ckey.TypeE) <> 0 Then  'E型
            updateSheetTypeE(exSheet)
        ElseIf exSheet.GetRow(Ckey.TypeF) <> 0 Then  'F型
            updateSheetTypeF(exSheet)
        End If

        ' Makes formulas that depend on the written cells recalculate when the workbook is opened.
        exSheet.XlBook.FullCalcOnLoad = True

        ' The result is True on every path.
        Return True
    End Function
    ''' <summary>
    ''' Writes thirteen columns per entry, with the block name in column 10 (zero-based). Example:
    ''' the third entry gets row offset 2, and its tenant name goes to column 11.
    ''' </summary>
    Private Sub updateSheetTypeA(ByVal exSheet As ExSheet)

        '行のオフセット位置を初期化
        dtlStartCell = 101
        offsetRowIndex = 0
        ' The row offset equals the entry's index in _controllerSettings, so the list order is the
        ' row order.
        For Each cs As ReportAddressData In _controllerSettings
            '列のオフセット位置を初期化
            offsetColIndex = 0
            setOutdoorName(exSheet, cs) '室外機名称
            setOutdoorUnitCombinationModelName(exSheet, cs) '室外型式名称
            setIndoorUnitModelName(exSheet, cs)
            setInterfaceNo(exSheet, cs)
            setCentralAddress(exSheet, cs)
            setLineAddress(exSheet, cs)
            setIndoorUnitAddress(exSheet, cs)
            setGroupAddress(exSheet, cs)
            setParentIndoorUnitNo(exSheet, cs)
            setRCgroupIndoorName(exSheet, cs)
            setBlockName(exSheet, cs)
            setTenantName(exSheet, cs)
            setAreaName(exSheet, cs)
            offsetRowIndex += 1

        Next

    End Sub
    ''' <summary>
    ''' Same thirteen columns as type A, except column 10 holds the floor name instead of the block
    ''' name.
    ''' </summary>
    Private Sub updateSheetTypeB(ByVal exSheet As ExSheet)

        '行のオフセット位置を初期化
        dtlStartCell = 201
        offsetRowIndex = 0
        For Each cs As ReportAddressData In _controllerSettings
            '列のオフセット位置を初期化
            offsetColIndex = 0
            setOutdoorName(exSheet, cs) '室外機名称
            setOutdoorUnitCombinationModelName(exSheet, cs) '室外型式名称
            setIndoorUnitModelName(exSheet, cs)
            setInterfaceNo(exSheet, cs)
            setCentralAddress(exSheet, cs)
            setLineAddress(exSheet, cs)
            setIndoorUnitAddress(exSheet, cs)
            setGroupAddress(exSheet, cs)
            setParentIndoorUnitNo(exSheet, cs)
            setRCgroupIndoorName(exSheet, cs)
            setFloorName(exSheet, cs)
            setTenantName(exSheet, cs)
            setAreaName(exSheet, cs)
            offsetRowIndex += 1

        Next

    End Sub
    ''' <summary>
    ''' Same as type B, except column 3 holds the line number instead of the interface number.
    ''' </summary>
    Private Sub updateSheetTypeC(ByVal exSheet As ExSheet)

        '行のオフセット位置を初期化
        dtlStartCell = 301
        offsetRowIndex = 0
        For Each cs As ReportAddressData In _controllerSettings
            '列のオフセット位置を初期化
            offsetColIndex = 0
            setOutdoorName(exSheet, cs) '室外機名称
            setOutdoorUnitCombinationModelName(exSheet, cs) '室外型式名称
            setIndoorUnitModelName(exSheet, cs)
            setLineNo(exSheet, cs)
            setCentralAddress(exSheet, cs)
            setLineAddress(exSheet, cs)
            setIndoorUnitAddress(exSheet, cs)
            setGroupAddress(exSheet, cs)
            setParentIndoorUnitNo(exSheet, cs)
            setRCgroupIndoorName(exSheet, cs)
            setFloorName(exSheet, cs)
            setTenantName(exSheet, cs)
            setAreaName(exSheet, cs)
            offsetRowIndex += 1

        Next

    End Sub
    ''' <summary>
    ''' Writes ten columns, ending with the RC group indoor name in column 9, with no floor, tenant
    ''' or area columns.
    ''' </summary>
    Private Sub updateSheetTypeD(ByVal exSheet As ExSheet)

        '行のオフセット位置を初期化
        dtlStartCell = 401
        offsetRowIndex = 0
        For Each cs As ReportAddressData In _controllerSettings
            '列のオフセット位置を初期化
            offsetColIndex = 0
            setOutdoorName(exSheet, cs) '室外機名称
            setOutdoorUnitCombinationModelName(exSheet, cs) '室外型式名称
            setIndoorUnitModelName(exSheet, cs)
            setInterfaceNo(exSheet, cs)
            setCentralAddress(exSheet, cs)
            setLineAddress(exSheet, cs)
            setIndoorUnitAddress(exSheet, cs)
            setGroupAddress(exSheet, cs)
            setParentIndoorUnitNo(exSheet, cs)
            setRCgroupIndoorName(exSheet, cs)
            offsetRowIndex += 1

        Next

    End Sub
    ''' <summary>
    ''' Writes twelve columns and has no central address. The line address therefore sits in column
    ''' 4, and the area name ends in column 11.
    ''' </summary>
    Private Sub updateSheetTypeE(ByVal exSheet As ExSheet)

        '行のオフセット位置を初期化
        dtlStartCell = 501
        offsetRowIndex = 0
        For Each cs As ReportAddressData In _controllerSettings
            '列のオフセット位置を初期化
            offsetColIndex = 0
            setOutdoorName(exSheet, cs) '室外機名称
            setOutdoorUnitCombinationModelName(exSheet, cs) '室外型式名称
            setIndoorUnitModelName(exSheet, cs)
            setLineNo(exSheet, cs)
            setLineAddress(exSheet, cs)
            setIndoorUnitAddress(exSheet, cs)
            setGroupAddress(exSheet, cs)
            setParentIndoorUnitNo(exSheet, cs)
            setRCgroupIndoorName(exSheet, cs)
            setFloorName(exSheet, cs)
            setTenantName(exSheet, cs)
            setAreaName(exSheet, cs)
            offsetRowIndex += 1

        Next

    End Sub
    ''' <summary>
    ''' Writes nine columns: outdoor name, outdoor model, indoor model, line address, indoor
    ''' address, group address, parent indoor unit number, RC group indoor name and floor name in
    ''' columns 0 to 8.
    ''' </summary>
    Private Sub updateSheetTypeF(ByVal exSheet As ExSheet)

        '行のオフセット位置を初期化
        dtlStartCell = 601
        offsetRowIndex = 0
        For Each cs As ReportAddressData In _controllerSettings
            '列のオフセット位置を初期化
            offsetColIndex = 0
            setOutdoorName(exSheet, cs) '室外機名称
            setOutdoorUnitCombinationModelName(exSheet, cs) '室外型式名称
            setIndoorUnitModelName(exSheet, cs)
            setLineAddress(exSheet, cs)
            setIndoorUnitAddress(exSheet, cs)
            setGroupAddress(exSheet, cs)
            setParentIndoorUnitNo(exSheet, cs)
            setRCgroupIndoorName(exSheet, cs)
            setFloorName(exSheet, cs)
            offsetRowIndex += 1

        Next

    End Sub
    Private Sub setBuildingName(exSheet As ExSheet)
        ' Uses row and column offset 0 under the BuildingName key, independent of the detail
        ' offsets.
        exSheet.SetValue(Ckey.BuildingName, 0, 0, Me._document.Properties.SubjectName)
    End Sub
    Private Sub setOutdoorName(exSheet As ExSheet, cs As ReportAddressData)
        setValue(exSheet, cs.OutdoorName)
    End Sub
    Private Sub setOutdoorUnitCombinationModelName(exSheet As ExSheet, cs As ReportAddressData)
        setValue(exSheet, cs.OutdoorUnitCombinationModelName)
    End Sub
    Private Sub setIndoorUnitModelName(exSheet As ExSheet, cs As ReportAddressData)
        ' The split type info is appended to the model name with no separator.
        setValue(exSheet, cs.IndoorUnitModelName & cs.SplitTypeInfo)
    End Sub
    Private Sub setInterfaceNo(exSheet As ExSheet, cs As ReportAddressData)
        setValueDblStr(exSheet, cs.InterfaceNo)
    End Sub
    Private Sub setLineNo(exSheet As ExSheet, cs As ReportAddressData)
        setValueDblStr(exSheet, cs.LineNo)
    End Sub
    Private Sub setCentralAddress(exSheet As ExSheet, cs As ReportAddressData)
        setValueDblStr(exSheet, cs.CentralAddress)
    End Sub
    Private Sub setLineAddress(exSheet As ExSheet, cs As ReportAddressData)
        ' SystemAddress is the value written into the line address column.
        setValueDblStr(exSheet, cs.SystemAddress)
    End Sub
    Private Sub setIndoorUnitAddress(exSheet As ExSheet, cs As ReportAddressData)
        setValueDblStr(exSheet, cs.IndoorUnitAddress)
    End Sub
    Private Sub setGroupAddress(exSheet As ExSheet, cs As ReportAddressData)
        ' A blank or whitespace group address becomes "0", so the cell gets a numeric zero instead
        ' of being skipped by setValueDblStr.
        Dim outstr As String = "0"
        If Not String.IsNullOrWhiteSpace(cs.GroupAddress) Then outstr = cs.GroupAddress
        setValueDblStr(exSheet, outstr)

    End Sub
    Private Sub setParentIndoorUnitNo(exSheet As ExSheet, cs As ReportAddressData)
        ' Same defaulting as the group address: a blank parent number is written as a numeric "0".
        Dim outstr As String = "0"
        If Not String.IsNullOrWhiteSpace(cs.ParentIndoorUnitNo) Then outstr = cs.ParentIndoorUnitNo
        setValueDblStr(exSheet, outstr)

    End Sub
    Private Sub setRCgroupIndoorName(exSheet As ExSheet, cs As ReportAddressData)
        setValue(exSheet, cs.RCgroupIndoorName)
    End Sub
    Private Sub setBlockName(exSheet As ExSheet, cs As ReportAddressData)
        setValue(exSheet, cs.BlockName)
    End Sub
    Private Sub setTenantName(exSheet As ExSheet, cs As ReportAddressData)
        setValue(exSheet, cs.TenantName)
    End Sub
    Private Sub setAreaName(exSheet As ExSheet, cs As ReportAddressData)
        setValue(exSheet, cs.AreaName)
    End Sub
    Private Sub setFloorName(exSheet As ExSheet, cs As ReportAddressData)
        setValue(exSheet, cs.FloorName)
    End Sub
    ''' <summary>
    ''' Writes text at the current detail cell, then moves one column right.
    ''' </summary>
    Private Sub setValue(exSheet As ExSheet, value As String)
        exSheet.SetValue(dtlStartCell, offsetRowIndex, offsetColIndex, value)
        offsetColIndex += 1
    End Sub
    Private Sub setValueDblStr(exSheet As ExSheet, value As String)
        ' Blank values leave the cell unwritten, but the column still advances below, so later
        ' fields keep their template columns.
        If Not String.IsNullOrWhiteSpace(value) Then
            ' A value such as "12" goes through SetValueDblStr. A value that IsNumeric rejects,
            ' such as "A1", is written as plain text.
            If IsNumeric(value) Then
                exSheet.SetValueDblStr(dtlStartCell, offsetRowIndex, offsetColIndex, value)
            Else
                exSheet.SetValue(dtlStartCell, offsetRowIndex, offsetColIndex, value)
            End If

        End If
        offsetColIndex += 1
    End Sub
    ''' <summary>
    ''' Always stores and returns 0 in PrePageCnt. Neither exSheet nor isReacquire is used.
    ''' </summary>
    Public Overrides Function GetPageCnt(exSheet As ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer
        Me.PrePageCnt = 0
        Return Me.PrePageCnt
    End Function
#End Region

End Class
