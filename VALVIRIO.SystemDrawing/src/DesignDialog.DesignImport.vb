' Brings a destination tubing system into line with a source one. Layers of floors the source no
' longer has are dropped, settings are copied, and then each group of items is synchronised.
' Outdoor units are paired by position. Indoor units, risers and vertical tubes are paired by key,
' added when absent and removed when the source lacks them. Outdoor connecting tubes and branches
' are rebuilt from scratch. Items that own a drawing shape get their image refreshed from the
' master or master division they now refer to.
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects
Imports MELRERO.SystemDrawing
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports MELRERO.Common
Imports Belnedex.Win.Drawing
Imports MELRERO.SystemDrawing.Utility.ExceptionHandler
Imports System.Runtime.InteropServices

Partial Public Class DesignDialog
    Inherits DialogBase

    ''' <summary>
    ''' The outdoor unit loop reads the destination's set unit and typical master after
    ''' SetTypicalFixedOutdoorUnit may have run, so image names are chosen from the state that call
    ''' leaves.
    ''' </summary>
    Private Sub DesignImport(ByRef destTs As TubingSystem, ByVal sourceTs As TubingSystem)


        '已經套用過樣板或設定全部一樣後，只需取出差異化值與圖示
        If destTs.FloorStructure = FloorStructureKey.SpecifiedFloor Then
            ' Applies only to specified-floor structures. Each destination floor whose key is
            ' missing from the source loses its layers, while floors present on both sides are
            ' left untouched.
            If destTs.Floors.Count > 0 Then
                For Each destFoor As Floor In destTs.Floors
                    If Not sourceTs.Floors.Contains(destFoor.Key) Then
                        '因為樓層做過變更，所以目的資料和來源資工的樓層清單不一樣
                        '刪除目的資料的樓層相關層數保正不會有無效首責
                        destTs.RemoveLayersByFloor(destFoor.Key)
                    End If
                Next
            End If
        End If

        ' Settings only: the objects below are matched in place, so their shapes stay single on the page.
        destTs.Import(sourceTs, False, False, False)

        ' This flag is passed to every ImageViewName call below, so all refreshed shapes use the
        ' same view choice.
        Dim setFullTypical As Boolean = _document.Properties.ShowTopView

        Dim destFixedOutdoorUnit, sourceFixedOutdoorUnit As FixedOutdoorUnit
        ' The effective fixed outdoor unit is the explicitly set one if there is one. Otherwise it
        ' is the typical master, or Nothing when there are no outdoor units. The same rule is
        ' applied to the destination below.
        sourceFixedOutdoorUnit = If(sourceTs.OutdoorUnits.Count > 0, sourceTs.OutdoorUnits.Typical.Master, Nothing)
        If sourceTs.SetOutdoorUnit IsNot Nothing Then
            sourceFixedOutdoorUnit = sourceTs.SetOutdoorUnit
        End If
        destFixedOutdoorUnit = If(destTs.OutdoorUnits.Count > 0,
                                  destTs.OutdoorUnits.Typical.Master,
                                  Nothing)
        If destTs.SetOutdoorUnit IsNot Nothing Then
            destFixedOutdoorUnit = destTs.SetOutdoorUnit
        End If

        '將連部份不同設定為
        '在一樓設定為間接膨脹式，而上層則是設定為直接冷媒
        '可快速將一樓改了後複製到上層，但上層與一樓不同的連也保留，以供檢查
        If destFixedOutdoorUnit Is Nothing OrElse sourceFixedOutdoorUnit Is Nothing _
            OrElse sourceFixedOutdoorUnit.Key <> destFixedOutdoorUnit.Key _
            OrElse destTs.OutdoorUnits.Count <> sourceTs.OutdoorUnits.Count Then
            ' Reached when either side has no effective unit, the keys differ, or the unit counts
            ' differ. For example, source key 5 against destination key 7 resets the destination,
            ' while equal keys and counts leave its per-unit differences in place.
            destTs.SetTypicalFixedOutdoorUnit(sourceFixedOutdoorUnit)
        End If

        ' Units are paired by index, not key, so the destination must hold at least as many units
        ' as the source. Extra destination units are not visited.
        For i As Integer = 0 To sourceTs.OutdoorUnits.Count - 1
            Dim sourceDivision As OutdoorUnit
            Dim destDivision As OutdoorUnit
            sourceDivision = sourceTs.OutdoorUnits.ItemAt(i)
            destDivision = destTs.OutdoorUnits.ItemAt(i)

            destDivision.Import(sourceDivision)
            If destDivision.Shape IsNot Nothing Then
                Dim imageName As String = ""
                ' The image name falls back from the set unit to the typical master, then to its
                ' master division, and stays empty if none exists.
                If destTs.SetOutdoorUnit IsNot Nothing Then
                    imageName = destTs.SetOutdoorUnit.ImageViewName(setFullTypical)
                ElseIf destTs.OutdoorUnits.Typical.Master IsNot Nothing Then
                    imageName = destTs.OutdoorUnits.Typical.Master.ImageViewName(setFullTypical)
                ElseIf destTs.OutdoorUnits.Typical.MasterDivision IsNot Nothing Then
                    imageName = destTs.OutdoorUnits.Typical.MasterDivision.ImageViewName(setFullTypical)
                End If
                ' Top-view images take their back and line colours from the active document's
                ' properties before the shape is refreshed.
                If imageName.EndsWith("@TopView") Then
                    _root.ImageManager.TopViewBackColor = _root.ActiveDocument.Properties.TopViewBackColor
                    _root.ImageManager.TopViewLineColor = _root.ActiveDocument.Properties.TopViewLineColor
                End If
                SdoWrapperBase.RefreshImageShapeImage(_document.ImageManager, destDivision.Shape, imageName, destTs.OutdoorUnitZoom)
            End If
        Next
        Dim sourceIds As New List(Of Integer)
        For Each sourceIndoor As IndoorUnit In sourceTs.IndoorUnits
            Dim destIndoor As IndoorUnit = Nothing
            ' An existing destination unit with the same key is updated in place; otherwise a new
            ' one is added under the source key.
            If destTs.IndoorUnits.Contains(sourceIndoor.Key) Then
                destIndoor = destTs.IndoorUnits(sourceIndoor.Key)
            Else
                destIndoor = destTs.IndoorUnits.Add(sourceIndoor.Key)
            End If
            destIndoor.Import(sourceIndoor)
            If destIndoor.Shape IsNot Nothing Then
                Dim imageName As String = ""
                If destIndoor.Master IsNot Nothing Then
                    imageName = destIndoor.Master.ImageViewName(setFullTypical)
                End If
                ' The master division is consulted only when the master produced no name, either
                ' because it is Nothing or because it returned an empty string.
                If imageName.Length <= 0 AndAlso Not destIndoor.MasterDivision Is Nothing Then
                    imageName = destIndoor.MasterDivision.ImageViewName(setFullTypical)
                End If
                If imageName.EndsWith("@TopView") Then
                    _root.ImageManager.TopViewBackColor = _root.ActiveDocument.Properties.TopViewBackColor
                    _root.ImageManager.TopViewLineColor = _root.ActiveDocument.Properties.TopViewLineColor
                End If
                SdoWrapperBase.RefreshImageShapeImage(_document.ImageManager, destIndoor.Shape, imageName, destTs.IndoorUnitZoom)
            End If
            sourceIds.Add(destIndoor.Key)
        Next

        ' Walking backwards lets RemoveAt run without shifting the indices still to visit.
        ' Example: with source keys {1,2,3} and destination keys {2,4}, key 2 is updated, 1 and 3
        ' are added, and 4 is removed with its shape.
        For i = destTs.IndoorUnits.Count - 1 To 0 Step -1
            Dim indoorItem As IndoorUnit = destTs.IndoorUnits.ItemAt(i)
            If sourceIds.Contains(indoorItem.Key) = False Then
                If indoorItem.Shape IsNot Nothing Then destTs.SdoPage.Shapes.Remove(indoorItem.Shape, True)
                ' Only the first comment found from the end that is owned by this unit is removed,
                ' together with its shape, before the loop exits.
                For c = destTs.Comments.Count - 1 To 0 Step -1
                    Dim objComment As Comment = destTs.Comments.ItemAt(c)
                    If objComment.OwnerObject Is indoorItem Then
                        If objComment.Shape IsNot Nothing Then destTs.SdoPage.Shapes.Remove(objComment.Shape, True)
                        destTs.Comments.RemoveAt(c)
                        Exit For
                    End If
                Next
                destTs.IndoorUnits.RemoveAt(i)
            End If
        Next

        ' No matching is done here: the list is cleared and refilled under the source keys, each
        ' new item importing its source counterpart.
        destTs.OuConnectTubes.Clear()
        For Each sourceItem As Tube In sourceTs.OuConnectTubes
            Dim destItem As Tube
            destItem = destTs.OuConnectTubes.Add(sourceItem.Key)
            destItem.Import(sourceItem)
        Next
        destTs.OuConnectBranches.Clear()
        For Each sourceItem As Branch In sourceTs.OuConnectBranches
            Dim destItem As Branch
            destItem = destTs.OuConnectBranches.Add(sourceItem.Key)
            destItem.Import(sourceItem)
        Next
        '因為選設定G.P.設定,所以主管要進行同步處理
#Region "立管"
        ' sourceIds is reset so riser keys are not mixed with indoor unit keys. Risers then follow
        ' the same find-or-add, import and backward-prune pattern.
        sourceIds = New List(Of Integer)
        For Each sourceItem As Riser In sourceTs.Risers
            Dim destItem As Riser = Nothing
            If destTs.Risers.Contains(sourceItem.Key) Then
                destItem = destTs.Risers(sourceItem.Key)
            Else
                destItem = destTs.Risers.Add(sourceItem.Key)
            End If
            destItem.Import(sourceItem)
            sourceIds.Add(destItem.Key)
        Next
        For i As Integer = destTs.Risers.Count - 1 To 0 Step -1
            Dim item As Riser = destTs.Risers.ItemAt(i)
            If Not sourceIds.Contains(item.Key) Then
                destTs.Risers.RemoveRiser(item)
            End If
        Next
#End Region
#Region "橫向連接管"
        ' Vertical tubes repeat the pattern with their own key list, pruning extras with Remove.
        sourceIds = New List(Of Integer)
        For Each sourceItem As Tube In sourceTs.VerticalTubes
            Dim destItem As Tube = Nothing
            If destTs.VerticalTubes.Contains(sourceItem.Key) Then
                destItem = destTs.VerticalTubes(sourceItem.Key)
            Else
                destItem = destTs.VerticalTubes.Add(sourceItem.Key)
            End If
            destItem.Import(sourceItem)
            sourceIds.Add(destItem.Key)
        Next
        For i As Integer = destTs.VerticalTubes.Count - 1 To 0 Step -1
            Dim item As Tube = destTs.VerticalTubes.ItemAt(i)
            If Not sourceIds.Contains(item.Key) Then
                destTs.VerticalTubes.Remove(item)
            End If
        Next
#End Region

    End Sub


End Class
