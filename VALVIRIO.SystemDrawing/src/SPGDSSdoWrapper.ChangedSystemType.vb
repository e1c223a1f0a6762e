' Reconciles a tubing system with a newly chosen system division or unit type. When the division
' key, the unit-type grouping, or the anticorrosion or high-ambient setting has changed, it picks
' a replacement outdoor unit from the fixed master data. It then walks indoor units, header
' joints, flow selectors, shutoff valves and leak detector interfaces, deleting those the new
' division cannot use, together with their label shapes, and trimming options that no longer
' combine. On every call it then drops leak detector options that fail their checks and clears the
' undo history if anything changed. Finally it refreshes the main outdoor unit image and
' recollects polygon shapes.
#Region "Imports"

Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports C1.C1Report
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports C1.Win.C1Ribbon
Imports C1.Win.C1Input

Imports Belnedex.DrawingObjects
Imports Belnedex.Win.Drawing
Imports VALVIRIO.SystemDrawing.DrawingModelGeneratorHelper
Imports VALVIRIO.SystemDrawing.Model


Imports Aspose.Cells
Imports Aspose.Cells.Drawing
Imports Belnedex.CadDrawing

Imports C1.C1Excel
Imports Microsoft.VisualBasic.FileIO
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports System.Drawing.Imaging


Imports VALVIRIO.SystemDrawing.Model.FixedDatas
Imports VALVIRIO.SystemDrawing.VisioDrawingGenerator
#End Region

Partial Public Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

#Region " Fields "

#End Region

#Region " Property "

#End Region

#Region " Operation "

#Region "ChangedSystemType"


    ''' <summary> ChangedSystemType </summary>
    Public Sub ChangedSystemType(ByVal ts As TubingSystem, _
                                  ByVal systemDivision As FixedSystemDivision, _
                                  ByVal preUnitType As UnitTypeKeys, _
                                  Optional ByVal preCapacity As Decimal = 0D, _
                                  Optional ByVal anticorrosionChange As Boolean = False, _
                                  Optional ByVal highAmbientChange As Boolean = False)

        ' Keys of the new division and region are read once here; newSystemDivisionKey feeds every
        ' option CheckCombined call below, and newSecondRegionKey feeds the header branch match.
        Dim newSystemDivisionKey As Integer = systemDivision.Key
        Dim newSecondRegionKey As Integer = ts.Document.Properties.SecondRegion
        ' These stay 0 and Nothing when the system has no master outdoor unit, so any nonzero new
        ' key then counts as a division change, and the MBS_AllAir temperature reset below is
        ' skipped.
        Dim preMasterDivisionKey As Integer = 0
        Dim preMasterDivision As FixedSystemDivision = Nothing

        '以前のシステム区分
        Dim preOutdoorUnit As FixedOutdoorUnit = ts.GetSystemOuMaster
        If preOutdoorUnit IsNot Nothing Then
            preMasterDivisionKey = preOutdoorUnit.DivisionKey
            preMasterDivision = preOutdoorUnit.Division
        End If
        ' preUnitType is folded into two flags, with AllAir and Twin sharing one and
        ' AllAirDetailed using the other; ts.UnitType is folded the same way below, so a switch
        ' inside one group, such as AllAir to Twin, is not by itself a change.
        Dim preAllAirUnitType As Boolean = False
        Dim preTwinDetailedUnitType As Boolean = False

        ' select unit type
        Select Case preUnitType
            Case UnitTypeKeys.AllAir, UnitTypeKeys.Twin
                preAllAirUnitType = True
            Case UnitTypeKeys.AllAirDetailed
                preTwinDetailedUnitType = True
        End Select

        Dim allAirUnitType As Boolean = False
        Dim twinDetailedUnitType As Boolean = False

        ' select unit type
        Select Case ts.UnitType
            Case UnitTypeKeys.AllAir, UnitTypeKeys.Twin
                allAirUnitType = True
            Case UnitTypeKeys.AllAirDetailed
                twinDetailedUnitType = True
        End Select

        ' Product and region are read once and passed to every CheckCombined call below.
        Dim prdouct As ProductEnum = ts.Product
        Dim secondRegion As SecondRegionKeys = ts.Document.Properties.SecondRegion

        '再選択されたZoneとValueに応じて機種を選定
        Dim diffSystemDivision As Boolean = (systemDivision.Key <> preMasterDivisionKey) _
        OrElse (allAirUnitType <> preAllAirUnitType) _
        OrElse (twinDetailedUnitType <> preTwinDetailedUnitType) _
        OrElse (anticorrosionChange OrElse highAmbientChange) '★システム区分マスタの条件が追加されたため対象 

        ' True when the division key differs from the previous master's, when either unit-type
        ' group flag differs, or when the anticorrosion or high-ambient setting changed; the
        ' outdoor unit reselection and all device removals up to the matching End If run only in
        ' that case.
        If diffSystemDivision Then
            ' These flags decide which enabled units go to the first candidate pair: Individual or
            ' Twin units after an Individual or Twin type, TwinDetailed units after a TwinDetailed
            ' type.
            Dim changedUnitType As Boolean = False
            Dim changedUnitTypeDetail As Boolean = False
            Select Case preUnitType
                Case UnitTypeKeys.Individual, UnitTypeKeys.Twin
                    changedUnitType = True
                Case UnitTypeKeys.TwinDetailed
                    changedUnitTypeDetail = True
            End Select

            ' Two candidate pairs are kept, one for units in the flagged type group and one for
            ' all other enabled units. Each pair holds a first-match master plus a
            ' largest-capacity fallback, and the first pair wins when both find a unit.
            Dim masterOu As FixedOutdoorUnit = Nothing
            Dim minCapacityOu As FixedOutdoorUnit = Nothing
            Dim masterOuforInconvenient As FixedOutdoorUnit = Nothing
            Dim minCapacityOuForInconvenient As FixedOutdoorUnit = Nothing

            ' EnableOu takes these filter arguments as integer strings; unitTypeKey is read before
            ' ts.UnitType is reassigned after the loop.
            Dim sr As String = CInt(ts.Document.Properties.SecondRegion).ToString
            Dim cycle As String = CInt(ts.Document.Properties.Cycle).ToString
            Dim divKey As String = systemDivision.Key.ToString
            Dim unitTypeKey As String = CInt(ts.UnitType).ToString


            For Each o As FixedOutdoorUnit In FixedDatas.OutdoorUnits
                'Sr/Cy/DivKey/FSPriceKey カスタマイズ
                If o.EnableOu(sr, cycle, divKey, unitTypeKey) Then
                    ' High-ambient systems accept only units that support high ambient; other
                    ' systems accept any unit.
                    If (ts.IsHighAmbient AndAlso o.CanSelectHighAmbient) OrElse (Not ts.IsHighAmbient) Then
                        ' Without anticorrosion every unit passes; with it, only units whose
                        ' IsAntiCorrosion is also True pass.
                        If (Not ts.AntiCorrosion OrElse (ts.AntiCorrosion = o.IsAntiCorrosion)) Then
                            If (changedUnitType AndAlso (o.TypeEnum = UnitTypeKeys.Individual OrElse o.TypeEnum = UnitTypeKeys.Twin) OrElse _
                                changedUnitTypeDetail AndAlso o.TypeEnum = UnitTypeKeys.TwinDetailed) Then
                                '作成する機種がAllAir/AllAir<-->Detailedだった場合
                                '以前選択されていた機種の能力より大きな能力のものを検索
                                If preCapacity > 0D Then

                                    ' The first unit in master-data order whose CapacityCode
                                    ' reaches preCapacity is chosen, and later units never replace
                                    ' it. Example: preCapacity 10 with candidates 8, 12, 14 in
                                    ' that order gives 12.
                                    If masterOuforInconvenient Is Nothing AndAlso o.CapacityCode >= preCapacity Then
                                        masterOuforInconvenient = o
                                    End If

                                    ' Keeps the candidate with the largest CapacityCode seen, for
                                    ' use after the loop when none reached preCapacity; with
                                    ' candidates 6 and 8 and preCapacity 10 it ends at 8.
                                    If minCapacityOuForInconvenient Is Nothing Then
                                        minCapacityOuForInconvenient = o
                                    ElseIf o.CapacityCode > minCapacityOuForInconvenient.CapacityCode Then
                                        minCapacityOuForInconvenient = o
                                    End If

                                Else
                                    ' Without a previous capacity, the first matching unit is
                                    ' taken and Exit For leaves the whole outdoor unit loop, so
                                    ' masterOu gets no further candidates after this point.
                                    If masterOuforInconvenient Is Nothing Then
                                        masterOuforInconvenient = o
                                        Exit For
                                    End If
                                End If
                            Else

                                '作成する機種が片方だけAllAirの場合 AllAir<-->DetailedはbreakしているのでAllAir同士の場合
                                '以前選択されていた機種の能力より大きな能力のものを検索
                                If preCapacity > 0D Then

                                    ' Same first-reaching rule as above, applied to units outside
                                    ' the flagged type group.
                                    If masterOu Is Nothing AndAlso o.CapacityCode >= preCapacity Then
                                        masterOu = o
                                    End If

                                    If minCapacityOu Is Nothing Then
                                        minCapacityOu = o
                                    ElseIf o.CapacityCode > minCapacityOu.CapacityCode Then
                                        minCapacityOu = o
                                    End If

                                Else
                                    ' No Exit For here, so the loop continues and a later unit of
                                    ' the flagged group can still set masterOuforInconvenient,
                                    ' which takes priority.
                                    If masterOu Is Nothing Then
                                        masterOu = o
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If
            Next

            ' Fallback: when no candidate reached preCapacity, the largest-capacity one is used
            ' instead.
            If masterOuforInconvenient Is Nothing AndAlso minCapacityOuForInconvenient IsNot Nothing Then
                masterOuforInconvenient = minCapacityOuForInconvenient
            End If

            If masterOu Is Nothing AndAlso minCapacityOu IsNot Nothing Then
                masterOu = minCapacityOu
            End If

            ' The flagged-group choice wins over masterOu, and the system's UnitType follows the
            ' chosen unit's type. If neither was found, the outdoor unit and UnitType stay as they
            ' were.
            If masterOuforInconvenient IsNot Nothing Then
                ts.SetTypicalFixedOutdoorUnit(masterOuforInconvenient)
                ts.UnitType = masterOuforInconvenient.TypeEnum
            ElseIf masterOu IsNot Nothing Then
                ts.SetTypicalFixedOutdoorUnit(masterOu)
                ts.UnitType = masterOu.TypeEnum
            End If
            '屋内機関係処理
            For iColumnNo As Integer = ts.IndoorUnits.Count - 1 To 0 Step -1
                ' Indoor units are walked from the end so RemoveAt does not shift indexes still to
                ' be visited; every removal loop below uses the same reverse order.
                Dim iu As IndoorUnit = ts.IndoorUnits.ItemAt(iColumnNo)
                ' A unit whose master does not list the new division is deleted together with its
                ' shape. Units without a shape skip this check and are only adjusted.
                If iu.Shape IsNot Nothing Then
                    '新しいシステム区分で置き換え
                    If Not iu.Master(False).SystemDivisions.ContainsKey(systemDivision.Key) Then
                        '削除する
                        iu.Shape.OwnerCollection.Remove(iu.Shape, True)
                        ts.IndoorUnits.RemoveAt(iColumnNo)
                        Continue For
                    End If
                End If

                ' Default temperatures are reset only when the change crosses the MBS_AllAir
                ' subcategory in either direction; moves between two other subcategories keep the
                ' set temperatures.
                If preMasterDivision IsNot Nothing Then
                    If (systemDivision.SystemSubCategoryKey = SystemSubCategoryKeys.MBS_AllAir AndAlso preMasterDivision.SystemSubCategoryKey <> SystemSubCategoryKeys.MBS_AllAir) OrElse _
                        (systemDivision.SystemSubCategoryKey <> SystemSubCategoryKeys.MBS_AllAir AndAlso preMasterDivision.SystemSubCategoryKey = SystemSubCategoryKeys.MBS_AllAir) Then

                        iu.SetDefaultTemperature()

                    End If
                End If

                '組合せられないオプションの処理
                For i As Integer = iu.Accessories.Count - 1 To 0 Step -1
                    Dim opt As FixedIndoorUnit_Option = iu.Accessories(i)

                    ' An accessory tied to a refrigerant is dropped when that refrigerant differs
                    ' from the new division's; None means no refrigerant restriction.
                    If opt.CombiedGas <> RefrigerantTypeKeys.None Then
                        If opt.CombiedGas <> systemDivision.RefrigerantType Then
                            iu.Accessories.RemoveAt(i)
                            Continue For
                        End If
                    End If

                    ' Remaining accessories must also pass the combination check for the product,
                    ' the region and the new division key.
                    If Not opt.CheckCombined(prdouct, secondRegion, newSystemDivisionKey, False) Then
                        iu.Accessories.RemoveAt(i)
                        Continue For
                    End If
                Next

                ' Remote controllers are trimmed only when the division key actually changed, and
                ' only if the master lists any controllers for the new division; with an empty
                ' list the existing ones are kept.
                If iu.Master(False) IsNot Nothing AndAlso systemDivision.Key <> preMasterDivisionKey Then

                    If iu.Master(False).RemoteControllers(systemDivision).Any Then
                        For k As Integer = iu.RemoteControllers.Count - 1 To 0 Step -1
                            Dim rc As FixedRemoteController = iu.RemoteControllers(k)
                            If Not iu.Master(False).RemoteControllers(systemDivision).ContainsKey(rc.Key) Then
                                iu.RemoteControllers.Remove(rc)
                            End If
                        Next
                    End If
                End If
            Next


            '能力チェックセット
            Dim u2_dm As Dictionary(Of Integer, Boolean) = Nothing
            ' u2_dm caches the header branch lookup per branch count and is created on first need,
            ' so HeaderBranches is scanned at most once for 4 lines and once for 8.
            For hjIdx As Integer = ts.HeaderJoints.Count - 1 To 0 Step -1
                Dim hj As HeaderJoint = ts.HeaderJoints.ItemAt(hjIdx)
                ' needRemove ends True when the joint is usable with the new division; the joint
                ' is deleted below when it stays False.
                Dim needRemove As Boolean = False
                If hj.Master IsNot Nothing Then
                    needRemove = hj.Master.IsUsable(newSystemDivisionKey)
                Else
                    ' Without a master, the branch count is inferred from the shape: more than 8
                    ' function points counts as 8 lines and anything else as 4. For example, 10
                    ' points gives 8 and 6 points gives 4.
                    Dim lineCount As Integer = 0
                    If hj.Shape.FunctionPoints.Count > 8 Then
                        lineCount = 8
                    Else
                        lineCount = 4
                    End If
                    If u2_dm Is Nothing Then
                        u2_dm = New Dictionary(Of Integer, Boolean)
                    End If
                    If Not u2_dm.TryGetValue(lineCount, needRemove) Then
                        ' A branch matches when it is usable with the new division, its first
                        ' region key equals the document's (an empty region list matches any
                        ' region), and its BranchCount equals lineCount.
                        needRemove = HeaderBranches.Any(Function(p) _
                                                        p.IsUsable(systemDivision.Key) AndAlso _
                                                        newSecondRegionKey = If(p.SecondRegionKeys.Count = 0, newSecondRegionKey, p.SecondRegionKeys(0)) AndAlso _
                                                        lineCount = p.BranchCount)

                        u2_dm.Add(lineCount, needRemove)
                    End If

                End If

                ' Removal order: the name label's shape and image shape leave the page, the label
                ' leaves ts.Comments, then the joint shape and the list entry go. Flow selectors,
                ' shutoff valves and leak detector interfaces repeat this sequence.
                If Not needRemove Then
                    Dim cm As VALVIRIO.SystemDrawing.Model.Comment = hj.NameText
                    If cm IsNot Nothing Then
                        If cm.Shape IsNot Nothing Then
                            ts.SdoPage.Shapes.Remove(cm.Shape, True)
                            If cm.ImageShape IsNot Nothing Then
                                ts.SdoPage.Shapes.Remove(cm.ImageShape, True)
                            End If
                        End If
                        ts.Comments.Remove(cm)
                    End If

                    hj.Shape.OwnerCollection.Remove(hj.Shape, True)
                    ts.HeaderJoints.RemoveAt(hjIdx)
                End If
            Next

            '流通系機器関係処理
            '20150509 add for FS-series is speriod models
            Dim FSNotSaleInUSAVale As Boolean = systemDivision.UnusedFSSeries(UseFsUnits.FSNotSaleInUSA)
            ' Each flag comes from the new division's UnusedFSSeries and is paired with one series
            ' test below; a True flag causes flow selectors of that series to be deleted.
            Dim FSNotSaleInChinaValue As Boolean = systemDivision.UnusedFSSeries(UseFsUnits.FSNotSaleInChina)
            Dim FSNotSaleInCEValue As Boolean = systemDivision.UnusedFSSeries(UseFsUnits.FSNotSaleInCE)
            Dim FSNotSaleInMiddleEastValue As Boolean = systemDivision.UnusedFSSeries(UseFsUnits.FSNotSaleInMiddleEast)
            Dim FSNotSaleInOthersvalue As Boolean = systemDivision.UnusedFSSeries(UseFsUnits.FSNotSaleInOthers)
            ' End 20150509 add for FS-series is speriod models
            For i As Integer = ts.FlowSelectors.Count - 1 To 0 Step -1
                ' diffFS ends True only for selectors that stay. The master must list no division
                ' or the new one, the new division must be 3-way, and the selector must be multi
                ' or of series 3, 4, 1 or 5 with its paired flag False; every other selector is
                ' deleted with its labels and battery icon.
                Dim fs As FlowSelector = ts.FlowSelectors.ItemAt(i)

                '消す      ↓オプションがなくなった場合対策
                Dim diffFS As Boolean = False


                ''solve issue #668
                If fs.Master.DivisionKeys.Count = 0 _
                OrElse fs.Master.DivisionKeys.Contains(systemDivision.Key) _
                Then
                    '20150509 change for FS-series is speriod models
                    If systemDivision.Is3way Then
                        ' Tests run in order and the first match decides, so a multi selector is
                        ' judged only by its own flag even when its SeriesKey would match a later
                        ' branch.
                        If fs.Master.IsMulti AndAlso Not FSNotSaleInUSAVale Then
                            diffFS = True
                        ElseIf fs.Master.SeriesKey = 3 AndAlso Not FSNotSaleInChinaValue Then
                            diffFS = True
                        ElseIf fs.Master.SeriesKey = 4 AndAlso Not FSNotSaleInCEValue Then
                            diffFS = True
                        ElseIf fs.Master.SeriesKey = 1 AndAlso Not FSNotSaleInMiddleEastValue Then
                            diffFS = True
                        ElseIf fs.Master.SeriesKey = 5 AndAlso Not FSNotSaleInOthersvalue Then
                            diffFS = True
                        End If
                    End If
                    ' End 20150509 change for FS-series is speriod models
                End If


                ' Kept selectors only lose options that fail the combination check for the new
                ' division.
                If diffFS Then
                    For k As Integer = fs.Options.Count - 1 To 0 Step -1
                        If Not fs.Options(k).CheckCombined(prdouct, secondRegion, newSystemDivisionKey, False) Then
                            fs.Options.RemoveAt(k)
                        End If
                    Next
                Else
                    '名称削除
                    Dim cm As VALVIRIO.SystemDrawing.Model.Comment = fs.NameText
                    If cm IsNot Nothing Then
                        If cm.Shape IsNot Nothing Then
                            ts.SdoPage.Shapes.Remove(cm.Shape, True)
                            If cm.ImageShape IsNot Nothing Then
                                ts.SdoPage.Shapes.Remove(cm.ImageShape, True)
                            End If
                        End If
                        ts.Comments.Remove(cm)
                    End If
                    cm = fs.RoomNameText
                    If cm IsNot Nothing Then
                        If cm.Shape IsNot Nothing Then
                            ts.SdoPage.Shapes.Remove(cm.Shape, True)
                            If cm.ImageShape IsNot Nothing Then
                                ts.SdoPage.Shapes.Remove(cm.ImageShape, True)
                            End If
                        End If
                        ts.Comments.Remove(cm)
                    End If
                    'Battery区域削除
                    ts.RemoveBatteryIcon(fs)

                    fs.Shape.OwnerCollection.Remove(fs.Shape, True)
                    ts.FlowSelectors.RemoveAt(i)
                End If
            Next

            'ShutOffValveは選択された機種との組み合わせチェックを行う
            For i As Integer = ts.ShutoffValves.Count - 1 To 0 Step -1
                Dim sov As ShutoffValve = ts.ShutoffValves.ItemAt(i)

                ' A valve without a master is never deleted; it only has its options checked. A
                ' valve whose master lacks the new division is removed along with its labels,
                ' attached contact lines and battery icon.
                If sov.Master IsNot Nothing AndAlso Not sov.Master.DivisionKeys.Contains(systemDivision.Key) Then
                    Dim cm As VALVIRIO.SystemDrawing.Model.Comment = sov.NameText
                    If cm IsNot Nothing Then
                        If cm.Shape IsNot Nothing Then
                            ts.SdoPage.Shapes.Remove(cm.Shape, True)
                            If cm.ImageShape IsNot Nothing Then
                                ts.SdoPage.Shapes.Remove(cm.ImageShape, True)
                            End If
                        End If
                        ts.Comments.Remove(cm)
                    End If
                    cm = sov.RoomNameText
                    If cm IsNot Nothing Then
                        If cm.Shape IsNot Nothing Then
                            ts.SdoPage.Shapes.Remove(cm.Shape, True)
                            If cm.ImageShape IsNot Nothing Then
                                ts.SdoPage.Shapes.Remove(cm.ImageShape, True)
                            End If
                        End If
                        ts.Comments.Remove(cm)
                    End If

                    ' Contact lines hung on the valve's shape, on its floor's piping or control
                    ' wiring layer, go with it.
                    Dim layer = ts.ConvertToFloorLayerKey(ReservedLayerKeys.Piping, sov.FloorKey)

                    ' Matching shapes are copied into a list first so the page's Shapes collection
                    ' is not changed while the query still enumerates it; the control-wire layer
                    ' key is recomputed for each shape tested.
                    Dim delShapes = Me._sdoActivePage.Shapes.Where(Function(p) p.ParentShape IsNot Nothing AndAlso p.ParentShape Is sov.Shape AndAlso TypeOf p Is SdoLineShape AndAlso _
                        (p.LayerKey = layer OrElse p.LayerKey = ts.ConvertToFloorLayerKey(ReservedLayerKeys.ControlWire, sov.FloorKey))).ToList

                    If delShapes.Any Then
                        For k As Integer = delShapes.Count - 1 To 0 Step -1
                            Me._sdoActivePage.Shapes.Remove(delShapes(k), True)
                        Next
                    End If

                    'Battery区域削除
                    ts.RemoveBatteryIcon(sov)
                    ' The list entry is removed even when the valve has no shape.
                    If sov.Shape IsNot Nothing Then
                        sov.Shape.OwnerCollection.Remove(sov.Shape, True)
                    End If

                    ts.ShutoffValves.RemoveAt(i)
                Else
                    For k As Integer = sov.Options.Count - 1 To 0 Step -1
                        If Not sov.Options(k).CheckCombined(prdouct, secondRegion, newSystemDivisionKey, False) Then
                            sov.Options.RemoveAt(k)
                        End If
                    Next
                End If
            Next

            'leak detector interface
            For i As Integer = ts.LeakDetectorIFs.Count - 1 To 0 Step -1
                Dim ld As LeakDetectorIF = ts.LeakDetectorIFs.ItemAt(i)

                ' Leak detector interfaces survive only under R410A, and only when their master
                ' lists no division or the new one; every interface is removed for other
                ' refrigerants.
                If systemDivision.RefrigerantType = RefrigerantTypeKeys.R410A Then
                    If ld.Master.SystemDivisions.Count = 0 OrElse ld.Master.SystemDivisions.ContainsKey(systemDivision.Key) Then
                        Continue For
                    End If
                End If

                Dim cm As VALVIRIO.SystemDrawing.Model.Comment = ld.NameText
                If cm IsNot Nothing Then
                    If cm.Shape IsNot Nothing Then
                        ts.SdoPage.Shapes.Remove(cm.Shape, True)
                        If cm.ImageShape IsNot Nothing Then
                            ts.SdoPage.Shapes.Remove(cm.ImageShape, True)
                        End If
                    End If
                    ts.Comments.Remove(cm)
                End If

                ld.Shape.OwnerCollection.Remove(ld.Shape, True)
                ts.LeakDetectorIFs.RemoveAt(i)
            Next

        End If

        ' The checks from here run on every call, whether or not the division changed;
        ' otherLDwaring records any removal so the undo history is cleared below.
        Dim otherLDwaring As Boolean = False
        For Each iu As IndoorUnit In ts.IndoorUnits
            '警告情報チェック
            Dim checkEN378Safety As Boolean = ts.NeedCheckEN378Safety(iu.Room)
            ' Only leak detector, leak detector interface and battery kit accessories are
            ' rechecked, against the EN378 safety need of the unit's room, so the same option can
            ' pass in one room and fail in another.
            For i As Integer = iu.Accessories.Count - 1 To 0 Step -1
                Dim opt As FixedIndoorUnit_Option = iu.Accessories(i)

                If opt.IsLeakDetector OrElse opt.IsLeakDetectorInterface OrElse opt.IsBatteryKit Then
                    If Not opt.CheckLeakDetectorOption(checkEN378Safety, False) Then
                        iu.Accessories.RemoveAt(i)
                        otherLDwaring = True
                    End If
                End If
            Next

            ' RoomWithin710mofLD is cleared when the division is missing or uses a refrigerant
            ' other than R410A.
            If iu.RoomWithin710mofLD Then
                If systemDivision Is Nothing OrElse systemDivision.RefrigerantType <> RefrigerantTypeKeys.R410A Then
                    iu.RoomWithin710mofLD = False
                    otherLDwaring = True
                End If
            End If
        Next

        For Each fs As FlowSelector In ts.FlowSelectors
            '警告情報チェック
            Dim checkEN378Safety As Boolean = ts.NeedCheckEN378Safety(fs.Room)
            ' Leak detectors on flow selectors go through the option check with True as second
            ' argument, unlike indoor unit accessories, and must also pass the combination check
            ' for the new division.
            For i As Integer = fs.LeakDetectors.Count - 1 To 0 Step -1
                Dim opt As FixedIndoorUnit_Option = fs.LeakDetectors(i)

                If Not opt.CheckLeakDetectorOption(checkEN378Safety, True) OrElse Not opt.CheckCombined(prdouct, secondRegion, newSystemDivisionKey, False) Then
                    fs.LeakDetectors.RemoveAt(i)
                    otherLDwaring = True
                End If
            Next

        Next

        For Each sov As ShutoffValve In ts.ShutoffValves
            '警告情報チェック
            Dim checkEN378Safety As Boolean = ts.NeedCheckEN378Safety(sov.Room)
            ' masterSystemType comes from ts.SystemDivision, the system's own division, not from
            ' the systemDivision argument.
            Dim masterSystemType = ts.SystemDivision.SystemCategoryKey
            For i As Integer = sov.LeakDetectors.Count - 1 To 0 Step -1
                Dim opt As FixedIndoorUnit_Option = sov.LeakDetectors(i)

                If Not opt.CheckLeakDetectorOption(checkEN378Safety, True) OrElse Not opt.CheckCombined(prdouct, secondRegion, newSystemDivisionKey, False) Then
                    sov.LeakDetectors.RemoveAt(i)
                    otherLDwaring = True
                ElseIf masterSystemType = SystemTypeKeys.HeaderHRHC Then
                    sov.LeakDetectors.RemoveAt(i)
                    otherLDwaring = True
                End If
            Next

        Next

        If diffSystemDivision OrElse otherLDwaring Then
            ' The undo history is dropped whenever the division changed or leak detectors were
            ' removed, and the ribbon's undo and redo buttons are then reset from the page so they
            ' match the emptied buffers.
            Me._sdoActivePage.UndoBuffers.Clear()
            '$1300
            Me._root.MainWindow._undoRibbonButton.Enabled = Me._sdoActivePage.CanUndo
            Me._root.MainWindow._redoRibbonButton.Enabled = Me._sdoActivePage.CanRedo
        End If

        '#2423 メインの室外機画像変更
        If ts.OutdoorUnits.Count > 0 Then
            ' The typical outdoor unit's image is redrawn from the first available source:
            ' ts.SetOutdoorUnit, else the typical unit's Master, else its MasterDivision. It uses
            ' the top view when ShowTopView is set, and the system's outdoor unit zoom.
            Dim ImgShape As SdoImageShape = ts.OutdoorUnits.Typical.Shape
            If ImgShape IsNot Nothing Then
                Dim showTop As Boolean = ts.Document.Properties.ShowTopView
                If ts.SetOutdoorUnit IsNot Nothing Then
                    '20210312 Add Start For #4465
                    RefreshImageShapeImage(ImgShape, ts.SetOutdoorUnit.ImageViewName(showTop), ts.OutdoorUnitZoom)
                    '20210312 Add End For #4465

                ElseIf ts.OutdoorUnits.Typical.Master IsNot Nothing Then
                    RefreshImageShapeImage(ImgShape, ts.OutdoorUnits.Typical.Master.ImageViewName(showTop), ts.OutdoorUnitZoom)

                ElseIf ts.OutdoorUnits.Typical.MasterDivision IsNot Nothing Then
                    RefreshImageShapeImage(ImgShape, ts.OutdoorUnits.Typical.MasterDivision.ImageViewName(showTop), ts.OutdoorUnitZoom)
                End If
            End If
        End If

        ' Polygon shapes on the active page are recollected last, after all removals, with no
        ' filter object and InputModeTypes.None.
        Me._activeSystem.CollectPolygonShapes(_sdoActivePage.Shapes, ReservedLayerKeys.Polygon, Nothing, InputModeTypes.None)
    End Sub

#End Region

#End Region

End Class
