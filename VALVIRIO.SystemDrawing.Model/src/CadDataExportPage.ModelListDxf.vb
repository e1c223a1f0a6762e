' Builds the model-list table for a tubing system's CAD export. It tallies model names by
' category, then draws a bordered three-column table of label, model name and count on a drawing
' page. GetOtherObject supplies the ventilator or ERV objects, ordered by thumbnail X position.
' CreateListLine and CreateListText draw the grid and the cell text. The LoadDxfFile overloads
' copy a DXF detail shape onto the unit layer and fall back to a plain rectangle when nothing is
' loaded. LoadIndoorUnitDxfFile picks an indoor unit's DXF file name, and the FlexAir helpers test
' for and draw placeholder shapes.
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility


Partial Public Class CadDataExportPage

    ''' <summary>
    ''' モデル一覧 作成
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="pt"></param>
    ''' <param name="ts"></param>
    ''' <remarks></remarks>
    Private Sub CreateModelList(ByVal page As Belnedex.DrawingObjects.SdoPage, ByVal pt As SdoPoint, ByVal ts As TubingSystem)
        ' Each dictionary maps a model name to the number of units with that name in one table
        ' category, so every key later becomes exactly one table row.
        Dim dicOut As New Dictionary(Of String, Integer)
        Dim dicIn As New Dictionary(Of String, Integer)
        Dim dicOthers As New Dictionary(Of String, Integer)
        Dim dicBranch As New Dictionary(Of String, Integer)
        Dim dicFlowSelect As New Dictionary(Of String, Integer)
        Dim dicHJ As New Dictionary(Of String, Integer)

        'list of uni
        Dim unitList = GetOtherObject(ts)

        ' Set when any ERV kit with a master is counted; it only chooses which resource label is
        ' printed on every dicOthers row.
        Dim flgIsContainER As Boolean = False

        ' A large PAC system gives a single outdoor row taken from LargePACDetail with count 1,
        ' and ts.OutdoorUnits is not read.
        If ts.isLargePAC Then
            dicOut.Add(ts.LargePACDetail.PACModelName, 1)
        Else
            ' When a set outdoor unit exists it is listed once with count 1, rather than counting
            ' each entry of OutdoorUnits.
            If (ts.SetOutdoorUnit IsNot Nothing) Then
                Dim strModelName As String = String.Empty
                strModelName = ts.SetOutdoorUnit.ModelName(ts.AntiCorrosion)
                dicOut.Add(strModelName, 1)
                For Each outdoor As OutdoorUnit In ts.OutdoorUnits
                    If (outdoor.MasterDivision.Is3way) Then
                    End If
                Next
            Else
                ' Otherwise every outdoor unit with both Master and MasterDivision is counted
                ' under its AntiCorrosion-dependent model name; for example, two units sharing a
                ' name give one row with count 2.
                For Each outdoor As OutdoorUnit In ts.OutdoorUnits
                    If outdoor.Master IsNot Nothing AndAlso outdoor.MasterDivision IsNot Nothing Then
                        Dim strModelName As String = String.Empty
                        strModelName = outdoor.Master.ModelName(ts.AntiCorrosion)
                        If dicOut.ContainsKey(strModelName) Then
                            dicOut.Item(strModelName) += 1
                        Else
                            dicOut.Add(strModelName, 1)
                        End If
                        If (outdoor.MasterDivision.Is3way) Then
                        End If
                    End If
                Next
            End If
        End If

        For Each indoor As IndoorUnit In ts.IndoorUnits
            ' Indoor units whose Master(False) is Nothing are skipped, so they appear neither in a
            ' row nor in any count.
            If indoor.Master(False) IsNot Nothing Then
                If dicIn.ContainsKey(indoor.Master(False).ModelName) Then
                    dicIn.Item(indoor.Master(False).ModelName) += 1
                Else
                    dicIn.Add(indoor.Master(False).ModelName, 1)
                End If
            End If
        Next

        ' Each item is tested as both Ventilator and ERVKit, and both feed dicOthers, so a
        ' ventilator and an ERV kit with the same model name share one row.
        For Each itm In unitList
            Dim ventilator As Ventilator = TryCast(itm, Ventilator)
            If ventilator IsNot Nothing Then
                If Not ventilator.Master Is Nothing Then
                    If dicOthers.ContainsKey(ventilator.Master.ModelName) Then
                        dicOthers.Item(ventilator.Master.ModelName) += 1
                    Else
                        dicOthers.Add(ventilator.Master.ModelName, 1)
                    End If
                End If
            End If

            Dim itmErvKit As ERVKit = TryCast(itm, ERVKit)
            If itmErvKit IsNot Nothing Then
                If Not itmErvKit.Master Is Nothing Then
                    If dicOthers.ContainsKey(itmErvKit.Master.ModelName) Then
                        dicOthers.Item(itmErvKit.Master.ModelName) += 1
                    Else
                        dicOthers.Add(itmErvKit.Master.ModelName, 1)
                    End If
                    flgIsContainER = True
                End If
            End If
        Next

        For Each ba In ts.Branches
            If ba.Master IsNot Nothing Then
                If dicBranch.ContainsKey(ba.Master.ModelName) Then
                    dicBranch.Item(ba.Master.ModelName) += 1
                Else
                    dicBranch.Add(ba.Master.ModelName, 1)
                End If
            End If
        Next


        For Each flow In ts.FlowSelectors
            If flow.Master IsNot Nothing Then
                If dicFlowSelect.ContainsKey(flow.Master.ModelName) Then
                    dicFlowSelect.Item(flow.Master.ModelName) += 1
                Else
                    dicFlowSelect.Add(flow.Master.ModelName, 1)
                End If
            End If
        Next

        For Each hj In ts.HeaderJoints
            If hj.Master IsNot Nothing Then
                If dicHJ.ContainsKey(hj.Master.ModelName) Then
                    dicHJ.Item(hj.Master.ModelName) += 1
                Else
                    dicHJ.Add(hj.Master.ModelName, 1)
                End If
            End If
        Next
        ' modelNo counts distinct rows (the sum of dictionary sizes), not units; it sizes the
        ' table and the number of separator lines.
        Dim modelNo = dicOut.Count + dicIn.Count + dicOthers.Count + dicBranch.Count + dicFlowSelect.Count + dicHJ.Count

        ' Column boundary x offsets: left edge 0, after the label column 150, after the model
        ' column 450, right edge 520, giving column widths 150, 300 and 70.
        Dim listWidth As Integer() = New Integer() {0, 150, 450, 520}
        Dim offsetX As Integer = 0
        Dim listHeight = _legendRowHeight
        ' One header row plus one row per model; for example, 5 models give a height of 6 *
        ' _legendRowHeight.
        Dim listTotalHeight = listHeight * (modelNo + 1)

        ' This tests _systemItem rather than ts. For large PAC only the model column widens by
        ' 150, so the boundaries become 0, 150, 600, 670.
        If _systemItem.isLargePAC Then
            offsetX = 150
            listWidth(2) += offsetX
            listWidth(3) += offsetX
        End If

        ' The outline is created at the origin and then moved by setting its LeftBottom pin to pt;
        ' the row lines below are placed relative to the same pt.
        Dim outline As SdoShape = page.Shapes.AddRectangle(0, 0, listWidth(3), listTotalHeight, -1)

        InitializeShape(outline, UnitLayerName)
        outline.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.LeftBottom
        outline.Pin = pt
        outline.Refresh()

        'Line
        For i As Integer = 1 To modelNo
            ' Horizontal separators sit at pt.Y - listHeight * i for i = 1..modelNo, which puts
            ' the header row between pt.Y and pt.Y - listHeight; the outline closes the last row.
            CreateListLine(page, New SdoPoint(pt.X + listWidth(0), pt.Y - listHeight * i), New SdoPoint(pt.X + listWidth(3), pt.Y - listHeight * i))
        Next
        ' Two full-height vertical dividers at listWidth(1) and listWidth(2) split the table into
        ' its three columns.
        CreateListLine(page, New SdoPoint(pt.X + listWidth(1), pt.Y + 0), New SdoPoint(pt.X + listWidth(1), pt.Y - listTotalHeight))
        CreateListLine(page, New SdoPoint(pt.X + listWidth(2), pt.Y + 0), New SdoPoint(pt.X + listWidth(2), pt.Y - listTotalHeight))

        ' offsetY shifts all text 2 units from each row's top boundary, and sepOffsetX pads text
        ' 10 units in from the column edge.
        Dim offsetY As Integer = -2
        Dim sepOffsetX As Integer = 10
        ' num is a single row counter shared by all six category loops, so the categories follow
        ' one another without gaps, starting at data row 1.
        Dim num As Integer = 1
        ' Column centres for the header: with the default widths they are 75, 300 and 485; for
        ' large PAC they are 75, 375 and 635.
        Dim textX As Integer() = {CInt((listWidth(0) + listWidth(1)) / 2), CInt((listWidth(1) + listWidth(2)) / 2), CInt((listWidth(2) + listWidth(3)) / 2)}
        Dim ventilatorErv As String = ""
        ' Every dicOthers row gets the same label, chosen once from two resource strings according
        ' to whether any ERV kit was counted.
        If flgIsContainER Then
            ventilatorErv = ResourceUtility.GetInstance.GetString("D0001F0506")
        Else
            ventilatorErv = ResourceUtility.GetInstance.GetString("D0059F0014")
        End If

        'Text
        CreateListText(page, New SdoPoint(pt.X + textX(0), pt.Y + offsetY), ResourceUtility.GetInstance.GetString("D0002F0073"), SdoShapePinTypes.CenterBottom)
        CreateListText(page, New SdoPoint(pt.X + textX(1), pt.Y + offsetY), ResourceUtility.GetInstance.GetString("D0002F0074"), SdoShapePinTypes.CenterBottom)
        CreateListText(page, New SdoPoint(pt.X + textX(2), pt.Y + offsetY), ResourceUtility.GetInstance.GetString("D0002F0075"), SdoShapePinTypes.CenterBottom)

        ' Rows are emitted in category order outdoor, indoor, others, branch, flow selector,
        ' header joint, matching the order that modelNo summed.
        For Each dicItem In dicOut
            CreateListText(page, New SdoPoint(pt.X + listWidth(0) + sepOffsetX, pt.Y - (listHeight * num) + offsetY), ResourceUtility.GetInstance.GetString("D0002F0028"))
            CreateListText(page, New SdoPoint(pt.X + listWidth(1) + sepOffsetX, pt.Y - (listHeight * num) + offsetY), dicItem.Key)
            ' The count is pinned CenterBottom at listWidth(3) - sepOffsetX, i.e. centred 10 units
            ' left of the right edge (510 by default), not at the column centre of 485.
            CreateListText(page, New SdoPoint(pt.X + listWidth(3) - sepOffsetX, pt.Y - (listHeight * num) + offsetY), dicItem.Value.ToString, SdoShapePinTypes.CenterBottom)
            num += 1
        Next
        For Each dicItem In dicIn
            CreateListText(page, New SdoPoint(pt.X + listWidth(0) + sepOffsetX, pt.Y - (listHeight * num) + offsetY), ResourceUtility.GetInstance.GetString("D0002F0071"))
            CreateListText(page, New SdoPoint(pt.X + listWidth(1) + sepOffsetX, pt.Y - (listHeight * num) + offsetY), dicItem.Key)
            CreateListText(page, New SdoPoint(pt.X + listWidth(3) - sepOffsetX, pt.Y - (listHeight * num) + offsetY), dicItem.Value.ToString, SdoShapePinTypes.CenterBottom)
            num += 1
        Next
        For Each dicItem In dicOthers
            CreateListText(page, New SdoPoint(pt.X + listWidth(0) + sepOffsetX, pt.Y - (listHeight * num) + offsetY), ventilatorErv)
            CreateListText(page, New SdoPoint(pt.X + listWidth(1) + sepOffsetX, pt.Y - (listHeight * num) + offsetY), dicItem.Key)
            CreateListText(page, New SdoPoint(pt.X + listWidth(3) - sepOffsetX, pt.Y - (listHeight * num) + offsetY), dicItem.Value.ToString, SdoShapePinTypes.CenterBottom)
            num += 1
        Next

        For Each dicItem In dicBranch
            CreateListText(page, New SdoPoint(pt.X + listWidth(0) + sepOffsetX, pt.Y - (listHeight * num) + offsetY), ResourceUtility.GetInstance.GetString("D0002F0072"))
            CreateListText(page, New SdoPoint(pt.X + listWidth(1) + sepOffsetX, pt.Y - (listHeight * num) + offsetY), dicItem.Key)
            CreateListText(page, New SdoPoint(pt.X + listWidth(3) - sepOffsetX, pt.Y - (listHeight * num) + offsetY), dicItem.Value.ToString, SdoShapePinTypes.CenterBottom)
            num += 1
        Next

        For Each dicItem In dicFlowSelect
            CreateListText(page, New SdoPoint(pt.X + listWidth(0) + sepOffsetX, pt.Y - (listHeight * num) + offsetY), ResourceUtility.GetInstance.GetString("D0001F0504"))
            CreateListText(page, New SdoPoint(pt.X + listWidth(1) + sepOffsetX, pt.Y - (listHeight * num) + offsetY), dicItem.Key)
            CreateListText(page, New SdoPoint(pt.X + listWidth(3) - sepOffsetX, pt.Y - (listHeight * num) + offsetY), dicItem.Value.ToString, SdoShapePinTypes.CenterBottom)
            num += 1
        Next

        For Each dicItem In dicHJ
            CreateListText(page, New SdoPoint(pt.X + listWidth(0) + sepOffsetX, pt.Y - (listHeight * num) + offsetY), ResourceUtility.GetInstance.GetString("D0001F0229"))
            CreateListText(page, New SdoPoint(pt.X + listWidth(1) + sepOffsetX, pt.Y - (listHeight * num) + offsetY), dicItem.Key)
            CreateListText(page, New SdoPoint(pt.X + listWidth(3) - sepOffsetX, pt.Y - (listHeight * num) + offsetY), dicItem.Value.ToString, SdoShapePinTypes.CenterBottom)
            num += 1
        Next
    End Sub

    ''' <summary>
    ''' Adds a line on the unit layer and refreshes it; the returned shape is not used by
    ''' CreateModelList.
    ''' </summary>
    Private Function CreateListLine(ByVal page As Belnedex.DrawingObjects.SdoPage, ByVal ptSt As SdoPoint, ByVal ptEd As SdoPoint) As SdoShape
        Dim shape As SdoShape = page.Shapes.AddLine(ptSt.X, ptSt.Y, ptEd.X, ptEd.Y, -1)
        InitializeShape(shape, UnitLayerName)
        shape.Refresh()
        Return shape
    End Function

    ''' <summary>
    ''' The text is created at the origin, styled, then moved by setting Pin; with the default
    ''' LeftBottom the text starts at pt, while CenterBottom centres it on pt. The font height is
    ''' fixed at 15.
    ''' </summary>
    Private Function CreateListText(ByVal page As Belnedex.DrawingObjects.SdoPage, ByVal pt As SdoPoint, ByVal text As String, Optional ByVal align As Belnedex.DrawingObjects.SdoShapePinTypes = Belnedex.DrawingObjects.SdoShapePinTypes.LeftBottom) As SdoTextShape
        Dim shape As SdoTextShape = page.Shapes.AddText(0D, 0D, text, -1)

        InitializeShape(shape, UnitLayerName)
        shape.PinType = align
        shape.TextFontName = _textFontName
        shape.TextFontHeight = 15
        shape.Pin = New SdoPoint(pt.X, pt.Y)
        shape.Refresh()
        Return shape
    End Function

    ''' <summary>
    ''' decimalPlace 1 uses "0.0" (2.346 gives "2.3"), 2 uses "0.00" (2.346 gives "2.35"), and any
    ''' other value, including 0 and 3, uses "0.#" (3.04 gives "3", 3.26 gives "3.3").
    ''' </summary>
    Private Function GetDecStr(ByVal value As Decimal, Optional ByVal decimalPlace As Integer = 0) As String
        Dim str As String
        Select Case decimalPlace
            Case 1
                str = value.ToString("0.0")
            Case 2
                str = value.ToString("0.00")
            Case Else
                str = value.ToString("0.#")
        End Select
        Return str
    End Function

    ''' <summary>
    ''' モデル一覧と配置されているオブジェクトリストを取得
    ''' </summary>
    ''' <param name="ts">システム</param>
    ''' <returns>モデル一覧と配置されているオブジェクトリスト</returns>
    ''' <remarks></remarks>
    Private Shared Function GetOtherObject(ts As TubingSystem) As List(Of ISystemObject)
        ' Only systems whose Text is "Ventilators" or "ERV" are handled; any other system returns
        ' an empty list.
        Dim myList As New List(Of ISystemObject)
        If ts.Text = "Ventilators" Then
            ' Keyed by thumbnail X so the values come out left to right; SortedList.Add throws
            ' ArgumentException if two matching thumbnails share the same X.
            Dim paramSort As New SortedList(Of Double, Ventilator)
            Dim thumGroups As ThumbnailImageGroups = CentralControl.GetThumbnailGroups
            For Each thumGroup As ThumbnailImageGroup In thumGroups
                ' Only thumbnail keys starting with "HE" are considered. Replace removes every
                ' "HE" in the key, and keys whose remainder is not an integer are skipped.
                Dim thumSysList = From thum In thumGroup.Items Where thum.SystemKey.StartsWith("HE")
                If thumSysList.Any Then
                    For Each itm In thumSysList
                        Dim ventilatorsId As String = itm.SystemKey.Replace("HE", "")
                        Dim ventilatorsIntId As Integer = 0
                        If Integer.TryParse(ventilatorsId, ventilatorsIntId) Then
                            ' Only ids present in this system's Ventilators collection are kept,
                            ' so thumbnails of other systems are ignored.
                            If ts.Ventilators.Contains(ventilatorsIntId) Then
                                paramSort.Add(itm.X, ts.Ventilators.Item(ventilatorsIntId))
                            End If
                        End If
                    Next
                End If
            Next
            ' A ventilator with a group name is replaced by the list GroupNumberManager returns
            ' for that group; the Contains check skips an item already added through an earlier
            ' group.
            For Each itm In paramSort.Values
                If Not myList.Contains(itm) Then
                    Dim list = New List(Of ISystemObject)
                    If itm.GroupName.Length > 0 Then
                        list.AddRange(ts.Document.GroupNumberManager.GetControlWiringGroupKeyUsedIndoorUnitList(itm.GroupName))
                    Else
                        list.Add(itm)
                    End If
                    myList.AddRange(list)
                End If
            Next
        ElseIf ts.Text = "ERV" Then
            ' Same procedure as the ventilator branch, but with the "EK" prefix and the ts.ERVKits
            ' collection.
            Dim paramSort As New SortedList(Of Double, ERVKit)
            Dim thumGroups As ThumbnailImageGroups = CentralControl.GetThumbnailGroups
            For Each thumGroup As ThumbnailImageGroup In thumGroups
                Dim thumSysList = From thum In thumGroup.Items Where thum.SystemKey.StartsWith("EK")
                If thumSysList.Any Then
                    For Each itm In thumSysList
                        Dim ervKitId As String = itm.SystemKey.Replace("EK", "")
                        Dim ervKitIntId As Integer = 0
                        If Integer.TryParse(ervKitId, ervKitIntId) Then
                            If ts.ERVKits.Contains(ervKitIntId) Then
                                paramSort.Add(itm.X, ts.ERVKits.Item(ervKitIntId))
                            End If
                        End If
                    Next
                End If
            Next
            For Each itm In paramSort.Values
                If Not myList.Contains(itm) Then
                    Dim list = New List(Of ISystemObject)
                    If itm.GroupName.Length > 0 Then
                        list.AddRange(ts.Document.GroupNumberManager.GetControlWiringGroupKeyUsedIndoorUnitList(itm.GroupName))
                    Else
                        list.Add(itm)
                    End If
                    myList.AddRange(list)
                End If
            Next
        End If
        Return myList
    End Function

    ''' <summary>
    ''' DXFファイルの読み込み
    ''' </summary>
    ''' <param name="page">ページオブジェクト</param>
    ''' <param name="fileName">読み込むDXFファイル名</param>
    ''' <param name="width">読み込めなかった場合の代替形状幅</param>
    ''' <param name="height">読み込めなかった場合の代替形状高さ</param>
    ''' <returns>読み込んだ図形リスト。読み込めなかった場合には代替図形を返す</returns>
    ''' <remarks></remarks>
    Private Function LoadDxfFile(ByVal page As SdoPage, ByVal fileName As String, ByVal Optional width As Double = 0D, ByVal Optional height As Double = 0D) As SdoShapeList

        '図形格納用リスト
        Dim retShapeList As New SdoShapeList
        Dim retShape As SdoShape = Nothing

        ' An empty file name skips loading entirely, and any exception from creating or copying
        ' the DXF shape is swallowed, so both cases reach the fallback below.
        If fileName.Length > 0 Then
            Try
                ' The "DETAIL" shape is copied onto the page's unit layer; the list AddShapeCopy
                ' returns replaces the initially empty retShapeList.
                Dim dxfShape As Belnedex.DrawingObjects.SdoShape = _unitDxfManager.CreateUnitShapeFromFileName(fileName, "DETAIL")
                Dim copiedLayers As List(Of SdoLayer) = Nothing
                retShapeList = page.Shapes.AddShapeCopy(dxfShape, page.Layers.ItemOfText(CadDataExportPage.UnitLayerName), copiedLayers, True)
            Catch ex As Exception

            End Try
        End If

        ' Fallback: a rectangle from (0,0) to (width,height), which is zero-sized with the default
        ' arguments; the caller always receives at least one shape.
        If retShapeList.Count = 0 Then
            retShape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(width, height), -1)
            retShapeList.Add(retShape)
        End If
        Return retShapeList
    End Function

    ''' <summary>
    ''' DXFファイルの読み込み
    ''' </summary>
    ''' <param name="refShapeList">図形格納用リスト格納用</param>
    ''' <param name="refShape">代替図形格納用</param>
    ''' <param name="page">ページオブジェクト</param>
    ''' <param name="fileName">読み込むDXFファイル名</param>
    ''' <param name="width">読み込めなかった場合の代替形状幅</param>
    ''' <param name="height">読み込めなかった場合の代替形状高さ</param>
    ''' <remarks></remarks>
    Private Sub LoadDxfFile(ByRef refShapeList As SdoShapeList, ByRef refShape As SdoShape, _
                            ByVal page As SdoPage, ByVal fileName As String, ByVal width As Double, ByVal height As Double)

        '図形格納用リスト
        refShapeList = New SdoShapeList
        ' Both ByRef outputs are reset first, so the caller never keeps shapes from a previous
        ' call.
        refShape = Nothing

        If fileName.Length > 0 Then
            Try
                ' DirectCast throws if the loaded shape is not an SdoGroupShape; the Catch below
                ' then leaves the list empty and the fallback rectangle is used.
                Dim dxfShape As Belnedex.DrawingObjects.SdoGroupShape = DirectCast(_unitDxfManager.CreateUnitShapeFromFileName(fileName, "DETAIL"), SdoGroupShape)
                Dim copiedLayers As List(Of SdoLayer) = Nothing
                refShapeList = page.Shapes.AddShapeCopy(dxfShape, page.Layers.ItemOfText(CadDataExportPage.UnitLayerName), copiedLayers, True)

                'インスタンス生成後の大きさ調整？前にやっていたらしい
                For Each shape As SdoShape In refShapeList
                    ' Only the first shape that is its own TopMost is scaled, uniformly by the
                    ' smaller ratio around its pin so it fits width x height; for example, 200x100
                    ' into 100x100 gives scale 0.5 and a 100x50 result.
                    If shape Is shape.TopMost Then
                        refShape = shape
                        Dim scale As Double = Math.Min(width / refShape.RectRegion.Width, height / refShape.RectRegion.Height)
                        refShape.ChangeScale(refShape.Pin, scale, scale)
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
        End If

        ' On fallback refShape is the rectangle itself. If loading produced shapes but none was
        ' top-most, refShape stays Nothing.
        If refShapeList.Count = 0 Then
            refShape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(width, height), -1)
            refShapeList.Add(refShape)
        End If

    End Sub

    ''' <summary>
    ''' 室内機のDXFファイルの読み込み
    ''' </summary>
    ''' <param name="page">ページオブジェクト</param>
    ''' <param name="iu">読み込む室内機</param>
    ''' <param name="width">読み込めなかった場合の代替形状幅</param>
    ''' <param name="height">読み込めなかった場合の代替形状高さ</param>
    ''' <returns>読み込んだ図形リスト。読み込めなかった場合には代替図形を返す</returns>
    ''' <remarks></remarks>
    Private Function LoadIndoorUnitDxfFile(ByVal page As SdoPage, ByVal iu As IndoorUnit, _
                      ByVal Optional width As Double = 0D, ByVal Optional height As Double = 0D) As SdoShapeList
        ' The master's CadNameSys is preferred, and MasterDivision's is used only when that is
        ' empty; if neither yields a name, LoadDxfFile returns its fallback rectangle.
        Dim fileName As String = ""
        If iu.Master(False) IsNot Nothing Then
            fileName = iu.Master(False).CadNameSys
        End If

        '他に適用DXFがないせいか、系統側の名前が入っていてもマスター側には入っていない
        If fileName.Length = 0 AndAlso iu.MasterDivision IsNot Nothing Then
            'マスター側検索
            fileName = iu.MasterDivision.CadNameSys

        End If
        Return LoadDxfFile(page, fileName, width, height)
    End Function

    ''' <summary>
    ''' 指定オブジェクトがFlexAirマルチ代表ユニットかどうか
    ''' </summary>
    ''' <param name="obj">対象オブジェクト</param>
    ''' <param name="checkSystem">システムのチェック有無</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsDrawFlexAirDetailsObject(Of t)(ByVal obj As t, _
                                                      Optional ByVal checkSystem As Boolean = True) As Boolean

        ' Returns True only for an IndoorUnit whose MasterDivision.TypeEnum equals _intervals; any
        ' other type of obj gives False through the TryCast below.
        If obj Is Nothing Then
            Return False
        End If


        ' With checkSystem, _systemItem must exist and have both FlexAirMultiDetails and isPAC
        ' True; passing False skips these system checks and tests only the object.
        If checkSystem Then
            If _systemItem Is Nothing OrElse _
                (_systemItem.FlexAirMultiDetails = Nothing OrElse _
                _systemItem.FlexAirMultiDetails = False) OrElse _
                _systemItem.isPAC = Nothing OrElse _
                _systemItem.isPAC = False Then

                Return False
            End If
        End If

        Dim liiu As IndoorUnit = TryCast(obj, IndoorUnit)
        If liiu Is Nothing OrElse liiu.MasterDivision Is Nothing OrElse _
                liiu.MasterDivision.TypeEnum <> _intervals Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' FlexAir用ユニット形状作成
    ''' </summary>
    ''' <param name="page">ページ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateFlexAirUnitShape(ByVal page As Belnedex.DrawingObjects.SdoPage) As SdoShape
        ' The rectangle runs from the origin to _flexAirDefaultUnitSize, so that point's
        ' coordinates act as the width and height.
        Return page.Shapes.AddRectangle(New SdoPoint(0D, 0D), _flexAirDefaultUnitSize, -1)
    End Function

    ''' <summary>
    ''' FlexAir用リモコン形状作成
    ''' </summary>
    ''' <param name="page">ページ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateFlexAirRemoconShape(ByVal page As Belnedex.DrawingObjects.SdoPage) As SdoShape
        ' The rectangle runs from the origin to _flexAirRemoconSize, so that point's coordinates
        ' act as the width and height.
        Return page.Shapes.AddRectangle(New SdoPoint(0D, 0D), _flexAirRemoconSize, -1)
    End Function

End Class
