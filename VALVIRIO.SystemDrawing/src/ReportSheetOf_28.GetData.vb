' Gathers what a report sheet prints for one indoor unit into the shared _values object and the
' _fsList, _drawFSmodel and _is3Pipe fields. getValues works in a set order. It copies the header
' fields, sizes and places the AHU image, and builds diameter texts from the connecting tube. It
' then adds one DxkitValue per DX valve, keyed from 1 to the valve count. Per-kit pipe texts come
' from getTCEUPipesInfo and getTCEUPipeInfo, which look up inner tubes by DxInnerMark, while
' isTCTCDxCheck decides whether a TCTC unit takes the DX-style or the TC-style pipe path.
Imports System.IO

Imports C1.Win.C1FlexGrid
Imports C1.C1Report

Imports Belnedex.Win.Drawing
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

#Region " *** ReportSheetOf_28 *** "
Partial Public Class ReportSheetOf_28
    Inherits ReportSheet
#Region " ** ClassLevel Variable ** "

#End Region 'ClassLevel Variable /

#Region " ** getData ** "
    'Output
    Private Sub getValues(ByVal dxIF As IndoorUnit)
        '
        _values = New OutputValues()
        '
        _values.ModelName = dxIF.Master.ModelName
        _values.AHUName = "AHU"

        _values.ImageName = dxIF.Master.ImageName
        _values.DrawingNumber = dxIF.DrawingNumber '230607
        _values.DxType = dxIF.DxType

        _values.Is3pipe = dxIF.AboveConnectSingleFS

        ' _fsList and _drawFSmodel are set here for the kit loop below, which names a flow
        ' selector model per kit only for three-pipe units that have inner flow selector units.
        _fsList = dxIF.GetDxInnerFsUnits()
        _drawFSmodel = (_values.Is3pipe AndAlso _fsList.Count > 0)

        ''AhuImage
        _values.AhuImg = Nothing
        ' The image is optional: with no image name, no temp folder or no file on disk, AhuImg
        ' stays Nothing and its size and point are not set.
        If dxIF.AhuImageName <> "" AndAlso Not _document.AHUImages.TempFolder Is Nothing Then
            Dim imgPath As String = System.IO.Path.Combine(_document.AHUImages.TempFolder.FullPath, dxIF.AhuImageName)
            If System.IO.File.Exists(imgPath) Then
                _values.AhuImg = Image.FromFile(imgPath)
                ' The template box width is scaled by the unit's AHU width relative to 240, and
                ' the height keeps the image's aspect ratio. For example, AhuWidth 480 gives mg 2,
                ' a 100-wide box gives width 200, and a 400x300 image gives height 300 * 200 / 400
                ' = 150.
                Dim mg As Single = dxIF.AhuWidth / 240.0F
                Dim width As Single = _ds.TCC.AhuImgSize.Width * mg
                Dim height As Single = _values.AhuImg.Height * (width / _values.AhuImg.Width)
                _values.AhuImgSize = New Size(CInt(width), CInt(height))
                '
                Dim s As Point = New Point(_ds.TCC.AhuImgP.X + CInt(_ds.TCC.AhuImgSize.Width / 2), _ds.TCC.AhuImgP.Y + CInt(_ds.TCC.AhuImgSize.Height / 2))
                ' Centres the scaled image on the centre of the template box, so it can extend
                ' past the box. With the box at (10,20) and size 100x80, the centre is (60,60),
                ' and a 200x150 image starts at (-40,-15).
                _values.AhuImgPt = New Point(s.X - CInt(_values.AhuImgSize.Width / 2), s.Y - CInt(_values.AhuImgSize.Height / 2))
            End If
        End If

        '
        Dim connTube As Tube = dxIF.GetConnectTube()
        'Pipe
        If connTube IsNot Nothing Then
            Dim diaUnit As String = ""
            ' The unit suffix is added only for TC and TCTC units, so DX diameter texts have no
            ' unit.
            If _values.DxType = DxIFType.TC OrElse _values.DxType = DxIFType.TCTC Then diaUnit = _diaUnitStr
            _values.GasDiameter = String.Concat(FixedDatas.GetPipeDiameterText(_document, connTube.GetPipeSize().Gaz, True), diaUnit)
            _values.LiqDiameter = String.Concat(FixedDatas.GetPipeDiameterText(_document, connTube.GetPipeSize().Liquid, True), diaUnit)

            If _values.Is3pipe Then
                'In Qty=1,2,3
                Dim fs As FlowSelector = DirectCast(connTube.InItems(0), FlowSelector)
                _values.TubeDiameter = String.Concat(fs.GetInTube().GetTubingSizeMergedText(" / "), diaUnit)
            Else
                _values.TubeDiameter = String.Concat(connTube.GetTubingSizeMergedText(" / "), diaUnit)
            End If
            '[Feature]2022.02.18(Fri)
            If dxIF.DxType = DxIFType.DX AndAlso connTube.InItems.Count = 1 Then
                Dim fs2 = TryCast(connTube.InItems(0), FlowSelector)
                If fs2 IsNot Nothing AndAlso fs2.Master IsNot Nothing Then
                    Me._is3Pipe = (fs2.Master.SeriesKey = 3 OrElse fs2.Master.SeriesKey = 1 OrElse fs2.Master.SeriesKey = 5)
                End If
            End If
        ElseIf _values.DxType = DxIFType.DX Then
            ' Without a connecting tube, the fallback text goes to the tube diameter for DX units
            ' and to the liquid diameter for every other type.
            _values.TubeDiameter = GetString("DO001O0023")
        Else
            _values.LiqDiameter = GetString("DO001O0023")
        End If
        'Dx Kit
        _values.DxkitList = New Dictionary(Of Integer, DxkitValue)()
        Dim dxCnt As Integer = dxIF.GetDxValveCount() '2023.05.02
        Dim fdxki As FixedDXKit_Detail = FixedDatas.DXKit_Details.GetItem(dxIF.Master.Key)
        ' DrawPattern must be stored before the loop because isTCTCDxCheck reads it from _values.
        _values.DrawPattern = fdxki.DrawPattern
        Dim branchs = getBranches(fdxki)
        ' Each kit gets an entry keyed by its 1-based number, with empty strings as defaults. A
        ' valve count of zero or less leaves the dictionary empty.
        For i As Integer = 1 To dxCnt
            Dim ds As DxkitValue = New DxkitValue()

            ds.Title = "DX" & i.ToString()
            ds.Size = ""
            ds.DxControl = ""
            ds.DxValve = ""
            ds.Elevation = ""
            ds.Name = ""
            ds.BranchName = ""
            If branchs.ContainsKey(i) Then ds.BranchName = branchs(i)
            '
            ds.FsName = ""
            ' i is 1-based and _fsList is 0-based, so kit i takes the model at index i - 1. Kits
            ' beyond the list length keep an empty name.
            If _drawFSmodel AndAlso _fsList.Count >= i Then
                ds.FsName = _fsList(i - 1).ModelName
            End If
            '
            Select Case i
                ' Each case reads the matching numbered slot of the kit details and of the unit.
                ' Only slots 1 to 6 exist, so a higher kit number keeps the empty defaults.
                Case 1
                    ds.Size = fdxki.Capacity1.ToString() & _capUnitStr
                    ds.DxControl = getDxModelName(fdxki.Controller1)
                    ds.DxValve = getDxModelName(fdxki.ValveKit1)
                    ds.Elevation = getLengthStr(dxIF.DxControlElevation_1)
                    ds.Name = dxIF.DxControlName_1
                Case 2
                    ds.Size = fdxki.Capacity2.ToString() & _capUnitStr
                    ds.DxControl = getDxModelName(fdxki.Controller2)
                    ds.DxValve = getDxModelName(fdxki.ValveKit2)
                    ds.Elevation = getLengthStr(dxIF.DxControlElevation_2)
                    ds.Name = dxIF.DxControlName_2
                Case 3
                    ds.Size = fdxki.Capacity3.ToString() & _capUnitStr
                    ds.DxControl = getDxModelName(fdxki.Controller3)
                    ds.DxValve = getDxModelName(fdxki.ValveKit3)
                    ds.Elevation = getLengthStr(dxIF.DxControlElevation_3)
                    ds.Name = dxIF.DxControlName_3
                Case 4
                    ds.Size = fdxki.Capacity4.ToString() & _capUnitStr
                    ds.DxControl = getDxModelName(fdxki.Controller4)
                    ds.DxValve = getDxModelName(fdxki.ValveKit4)
                    ds.Elevation = getLengthStr(dxIF.DxControlElevation_4)
                    ds.Name = dxIF.DxControlName_4
                Case 5
                    ds.Size = fdxki.Capacity5.ToString() & _capUnitStr
                    ds.DxControl = getDxModelName(fdxki.Controller5)
                    ds.DxValve = getDxModelName(fdxki.ValveKit5)
                    ds.Elevation = getLengthStr(dxIF.DxControlElevation_5)
                    ds.Name = dxIF.DxControlName_5
                Case 6
                    ds.Size = fdxki.Capacity6.ToString() & _capUnitStr
                    ds.DxControl = getDxModelName(fdxki.Controller6)
                    ds.DxValve = getDxModelName(fdxki.ValveKit6)
                    ds.Elevation = getLengthStr(dxIF.DxControlElevation_6)
                    ds.Name = dxIF.DxControlName_6
            End Select
            'TCEU Pipe
            If _values.DxType = DxIFType.DX OrElse isTCTCDxCheck() = DxIFType.DX Then
                ' Per-kit pipes are filled for DX units and for TCTC units whose pattern resolves
                ' to DX, before ds is added to the dictionary.
                getTCEUPipesInfo(ds, dxIF, i, dxCnt)
            End If
            '
            _values.DxkitList.Add(i, ds)
        Next

        'TC CH&DH Pipe
        If _values.DxType = DxIFType.TC OrElse isTCTCDxCheck() = DxIFType.TC Then
            ' The TC pipe path runs once for the whole unit after the loop. A TCTC unit resolves
            ' to a single type, so it takes at most one of the two pipe paths.
            getTCCPipesInfo(dxIF)
        End If
    End Sub

    'isTCTC
    Private Function isTCTCDxCheck() As VALVIRIO.SystemDrawing.Model.GlobalModule.DxIFType
        ' Non-TCTC units and unlisted patterns return -1. Callers act only when the result equals
        ' DX or TC.
        Dim rtnDxType As GlobalModule.DxIFType = CType(-1, GlobalModule.DxIFType)
        If _values.DxType = DxIFType.TCTC Then
            Select Case _values.DrawPattern
                ' Patterns with a main and first sub unit resolve to TC, and No_Main resolves to
                ' DX.
                Case DxDrawPatterns.DX1_Main_Sub1, DxDrawPatterns.DX2_Main_Sub1, DxDrawPatterns.DX3_Main_Sub1, DxDrawPatterns.DX4_Main_Sub1, DxDrawPatterns.DX5_Main_Sub1, DxDrawPatterns.DX6_Main_Sub1, DxDrawPatterns.DX_Main_Sub1_3Row
                    rtnDxType = DxIFType.TC
                Case DxDrawPatterns.No_Main
                    rtnDxType = DxIFType.DX
            End Select
        End If
        Return rtnDxType
    End Function
    '
    Private Function getDxModelName(ByVal key As Integer) As String
        ' A key missing from DXKit_Details gives an empty string instead of an indexer lookup.
        If FixedDatas.DXKit_Details.Contains(key) Then
            Return FixedDatas.DXKit_Details(key).ModelName
        Else
            Return ""
        End If
    End Function
    'TCEU Pipe
    Private Sub getTCEUPipesInfo(ByRef dxValue As DxkitValue, ByVal dxIF As IndoorUnit, ByVal dxNo As Integer, dxCount As Integer)
        ' Pipe texts are added only for three-pipe units or units with more than one DX kit. A
        ' single kit on a non-three-pipe unit leaves TCEUPipes untouched.
        If Me._values.Is3pipe OrElse dxCount > 1 Then
            Dim Mark As DxInnerMark = 0
            Mark = DxInnerMark.None
            Select Case dxNo
                Case 1
                    Mark = DxInnerMark.DX1_TC_EU
                Case 2
                    Mark = DxInnerMark.DX2_TC_EU
                Case 3
                    Mark = DxInnerMark.DX3_TC_EU
                Case 4
                    Mark = DxInnerMark.DX4_TC_EU
                Case 5
                    Mark = DxInnerMark.DX5_TC_EU
                Case 6
                    Mark = DxInnerMark.DX6_TC_EU
            End Select
            ' ToKit is always set in this branch. A kit number outside 1 to 6 leaves the mark at
            ' None, which yields empty texts.
            dxValue.TCEUPipes.ToKit = getTCEUPipeInfo(dxIF, Mark)
            If dxCount > 1 Then
                If Me._values.Is3pipe Then
                    Mark = DxInnerMark.None
                    Select Case dxNo
                        Case 1
                            Mark = DxInnerMark.DX1_TCTC_EU
                        Case 2
                            Mark = DxInnerMark.DX2_TCTC_EU
                        Case 3
                            Mark = DxInnerMark.DX3_TCTC_EU
                        Case 4
                            Mark = DxInnerMark.DX4_TCTC_EU
                        Case 5
                            Mark = DxInnerMark.DX5_TCTC_EU
                        Case 6
                            Mark = DxInnerMark.DX6_TCTC_EU
                    End Select
                    dxValue.TCEUPipes.ToFSunit = getTCEUPipeInfo(dxIF, Mark)
                End If
                ' ToBranch is set only when at least two kits follow this one. With 3 kits only
                ' kit 1 qualifies (3 >= 3), and with 6 kits kits 1 to 4 qualify, which matches the
                ' four marks listed.
                If dxCount >= dxNo + 2 Then
                    Mark = DxInnerMark.None
                    Select Case dxNo
                        Case 1 '←2810pat（N+1）
                            Mark = DxInnerMark.TC_EU_DX1_TC_EU_4Pipe
                        Case 2
                            Mark = DxInnerMark.TC_EU_DX2_TC_EU_4Pipe
                        Case 3
                            Mark = DxInnerMark.TC_EU_DX3_TC_EU_4Pipe
                        Case 4
                            Mark = DxInnerMark.TC_EU_DX4_TC_EU_4Pipe
                    End Select
                    dxValue.TCEUPipes.ToBranch = getTCEUPipeInfo(dxIF, Mark)
                End If
            End If
        End If
    End Sub
    '
    Private Function getTCEUPipeInfo(ByVal dxIF As IndoorUnit, ByVal mark As DxInnerMark) As PipeInfo
        Dim rtn As PipeInfo = New PipeInfo
        ' The None mark skips the tube lookup and returns an empty diameter and length.
        If mark = DxInnerMark.None Then
            rtn.Diameter = ""
            rtn.Length = ""
        Else
            ' The diameter text joins the tube sizes with " / ". The length comes from the tube
            ' found for the same mark, formatted by getLengthStr.
            rtn.Diameter = dxIF.GetDxInnerTubeText(mark, _document, " / ", False)
            rtn.Length = getLengthStr(dxIF.GetDxInnerTube(mark).Length)
        End If
        Return rtn
    End Function
#End Region 'getData /

End Class
#End Region 'ReportSheetOf_28 /
