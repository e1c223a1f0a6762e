' Builds and edits the drawing-side pieces of a tubing system: outdoor unit records and their
' placed image for a large set, lookup of the central controller's top manager, groups of units
' that share a shape, reducer or expander joint images at tube ends, and label and decoration-line
' objects. Units and text shapes are tied both ways: a unit or label holds its shape, and the
' shape's Tag holds the object back. GetShapeGroupUnitList(shape) depends on that Tag link to find
' the group. Group membership is the shared non-empty ShapeGroupKey across this system's
' OutdoorUnits and IndoorUnits. Label shapes go on a floor-specific layer key, floorKey * 1000
' plus the base layer.
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports System.Collections.Generic
Imports System.Linq
Imports System.Drawing.PointF
Imports System.Drawing.Imaging
Imports Belnedex.Win.Drawing
Imports VALVIRIO.SystemDrawing.Model.TubingSystem.SetDataBettingDefinitions
Imports System.Drawing
Imports System.Windows.Forms
Imports Belnedex.CadDrawing.SdoCadDrawing
Imports System.Drawing.Drawing2D
Imports C1.Win.C1FlexGrid
Imports ExBook.EC.Model

Imports ST.Common.Win.Component.FlexGrid

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)
    ''' <summary>
    ''' 大型PACset
    ''' </summary>
    Private Sub SetLargePACUnits(fOu As FixedOutdoorUnit, ouPin As SdoPoint, ByVal unitData As LargePACunit)
        ' Places one outdoor-unit image at ouPin, then fills unitData either with one OutdoorUnit
        ' per member of a set or with a single unit mastered by fOu itself.
        With unitData
            'MultiSet機器の生成
            .SetUnit = fOu
            ' The image shape is created before any unit so the first unit can hold it as Shape
            ' and be stored in its Tag for later lookup from the drawing.
            Dim outDoorUnitImage As SdoImageShape = SpgAddSdoImageShape(_sdoPage.Shapes, ouPin, fOu.ImageName, ObjectTypeKeys.室外機, GlobalModule.ReservedLayerKeys.Unit, False)
            Dim ou As OutdoorUnit
            ' For a set, each non-Nothing SetUnit1 to SetUnit5 adds one OutdoorUnit and one
            ' outdoor tube numbered 1 to 5, in that order.
            If fOu.SetFlag Then
                'S1(P10)　S2(P20)　S3(P30)　S4(P40)　S5(P50)　S6(P60)
                '■S1の設定
                If fOu.SetUnit1 IsNot Nothing Then
                    ou = .Units.Add()
                    ou.Master = fOu.SetUnit1
                    ou.MasterDivision = _systemDivision
                    ' Only the SetUnit1 unit is marked primary and linked to the image; units from
                    ' SetUnit2 to SetUnit5 get no Shape.
                    ou.IsPrimary = True      ''スマートコントローラマルチ対応
                    ou.Shape = outDoorUnitImage
                    outDoorUnitImage.Tag = ou
                    '↓室外機A
                    .OuTubes.Add(1)
                End If
                '■S2の設定
                If fOu.SetUnit2 IsNot Nothing Then
                    ou = .Units.Add()
                    ou.Master = fOu.SetUnit2
                    ou.MasterDivision = _systemDivision
                    '↓室外機B
                    .OuTubes.Add(2)
                End If
                '■S3の設定
                If fOu.SetUnit3 IsNot Nothing Then
                    ou = .Units.Add()
                    ou.Master = fOu.SetUnit3
                    ou.MasterDivision = _systemDivision
                    '↓室外機C
                    .OuTubes.Add(3)
                End If
                '■S4の設定
                If fOu.SetUnit4 IsNot Nothing Then
                    ou = .Units.Add()
                    ou.Master = fOu.SetUnit4
                    ou.MasterDivision = _systemDivision
                    '↓室外機D
                    .OuTubes.Add(4)
                End If
                '■S5の設定
                If fOu.SetUnit5 IsNot Nothing Then
                    ou = .Units.Add()
                    ou.Master = fOu.SetUnit5
                    ou.MasterDivision = _systemDivision
                    '↓室外機E
                    .OuTubes.Add(5)
                End If
                ' Branches depend on SetOutdoorUnits.Count, not on how many SetUnitN were
                ' non-Nothing. A count of 2 adds one outdoor-connected branch. A count of 3 adds
                ' tube 4 and two outdoor-connected branches. Any other count adds no branches.
                Select Case fOu.SetOutdoorUnits.Count
                    Case 2
                        '↓分岐
                        .OuBranches.Add().IsOuConnect = True
                    Case 3
                        '↓室外機D
                        .OuTubes.Add(4)
                        Dim ob = .OuBranches.Add()
                        Dim ob2 = .OuBranches.Add()
                        '↓分岐
                        ob.IsOuConnect = True
                        ob2.IsOuConnect = True
                End Select
            Else

                ' A unit that is not a set maps to exactly one OutdoorUnit whose master is the
                ' fixed unit itself.
                ou = .Units.Add()
                ou.Master = fOu
                ou.MasterDivision = _systemDivision
                ou.Shape = outDoorUnitImage
                outDoorUnitImage.Tag = ou
            End If
        End With
    End Sub
    ''' <summary>
    ''' Returns Nothing when no central control instance exists for this system. Otherwise it maps
    ''' this system's Key to a thumbnail group key. When that group has an address setting, the
    ''' manager comes from it. If not, the first controller image whose Key equals the group key is
    ''' used, or Nothing if none matches.
    ''' </summary>
    Public Function GetCtlCtrlTopMngr() As CentralControllerImage
        Dim topMngr As CentralControllerImage = Nothing
        Dim ctlCtrl As CentralControl = GlobalModule.GetInstanceCC(Me)
        If ctlCtrl Is Nothing Then Return topMngr
        Dim tsKey = Me.Key
        Dim grpKey = ctlCtrl.GetThumbnailGroupKey(tsKey)
        Dim mngr = ctlCtrl.GetCntrAdrsSetting(grpKey)
        If mngr Is Nothing Then
            topMngr = Enumerable.FirstOrDefault(Enumerable.Where(ctlCtrl.ControllerImages, Function(item) item.Key = grpKey))
        Else
            topMngr = ctlCtrl.GetAdrsSettinMngr(mngr)
        End If
        Return topMngr
    End Function

#Region "複数選択した機器をグループ化する機能"
    ''' <summary>
    ''' Returns Nothing, not an empty list, when the shape has no Tag; otherwise the group of the
    ''' unit stored in the Tag.
    ''' </summary>
    Public Function GetShapeGroupUnitList(ByVal shape As SdoShape) As ArrayList
        Dim unitList As ArrayList = Nothing
        If shape.Tag IsNot Nothing Then
            ' Tag is typed Object, so this call resolves to the Object overload below.
            unitList = GetShapeGroupUnitList(shape.Tag)
        End If
        Return unitList
    End Function
    ''' <summary>
    ''' The result always starts with item itself. With a non-empty ShapeGroupKey it then appends
    ''' every other outdoor unit with that key, then every indoor unit with it, each in collection
    ''' order. Contains skips item if it is already listed, so nothing is added twice.
    ''' </summary>
    Public Function GetShapeGroupUnitList(ByVal item As Object) As ArrayList
        Dim unitList As New ArrayList
        unitList.Add(item)
        Dim ou As OutdoorUnit = TryCast(item, OutdoorUnit)
        Dim iu As IndoorUnit = TryCast(item, IndoorUnit)
        ' Types other than OutdoorUnit and IndoorUnit keep the key empty, so the list holds only
        ' the item.
        Dim shapeGroupKey = ""
        If ou IsNot Nothing Then
            shapeGroupKey = ou.ShapeGroupKey
        ElseIf iu IsNot Nothing Then
            shapeGroupKey = iu.ShapeGroupKey
        End If
        If shapeGroupKey.Length > 0 Then
            For Each ou1 As OutdoorUnit In Me.OutdoorUnits
                If unitList.Contains(ou1) Then Continue For
                If ou1.ShapeGroupKey = shapeGroupKey Then
                    unitList.Add(ou1)
                End If
            Next
            For Each iu1 As IndoorUnit In Me.IndoorUnits
                If unitList.Contains(iu1) Then Continue For
                If iu1.ShapeGroupKey = shapeGroupKey Then
                    unitList.Add(iu1)
                End If
            Next
        End If
        Return unitList
    End Function
    ''' <summary>
    ''' Prefers mainItem's own shape. Otherwise it walks the group list in its order and returns the
    ''' first member that has a shape, or Nothing if none does.
    ''' </summary>
    Public Function GetShapeForShapeGroup(ByVal mainItem As Object) As SdoShape
        Dim shape As SdoShape = Nothing
        Dim ou1 As OutdoorUnit = TryCast(mainItem, OutdoorUnit)
        Dim iu1 As IndoorUnit = TryCast(mainItem, IndoorUnit)
        If ou1 IsNot Nothing AndAlso ou1.Shape IsNot Nothing Then
            shape = ou1.Shape
        ElseIf iu1 IsNot Nothing AndAlso iu1.Shape IsNot Nothing Then
            shape = iu1.Shape
        Else
            Dim unitList = GetShapeGroupUnitList(mainItem)
            For Each item In unitList
                Dim ou As OutdoorUnit = TryCast(item, OutdoorUnit)
                Dim iu As IndoorUnit = TryCast(item, IndoorUnit)
                If ou IsNot Nothing AndAlso ou.Shape IsNot Nothing Then
                    shape = ou.Shape
                ElseIf iu IsNot Nothing AndAlso iu.Shape IsNot Nothing Then
                    shape = iu.Shape
                End If
                If shape IsNot Nothing Then Exit For
            Next
        End If
        Return shape
    End Function

    ''' <summary>
    ''' Deletes the members of the group found from the shape's Tag.
    ''' </summary>
    Public Sub DeleteShapeGroupUnitList(ByVal shape As SdoShape)
        Dim unitList = GetShapeGroupUnitList(shape)
        For Each item In unitList
            Dim ou As OutdoorUnit = TryCast(item, OutdoorUnit)
            Dim iu As IndoorUnit = TryCast(item, IndoorUnit)
            If ou IsNot Nothing AndAlso Me.OutdoorUnits.Contains(ou.Key) Then
                Me.OutdoorUnits.Clear()
            ElseIf iu IsNot Nothing AndAlso Me.IndoorUnits.Contains(iu.Key) Then
                ' Before an indoor unit leaves IndoorUnits, its links from the smart-compliant
                ' managers are removed, so they do not keep a key that no longer exists.
                Call iu.RemoveTCCLinkFromSmartCompliantManagers()
                Me.IndoorUnits.Remove(iu.Key)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Pushes the main item's settings onto the rest of its group. Outdoor members take the main
    ''' item's floor name.
    ''' </summary>
    Public Sub SetShapeGroupUnit(ByVal mainItem As Object)
        Dim mainOu As OutdoorUnit = TryCast(mainItem, OutdoorUnit)
        Dim mainIu As IndoorUnit = TryCast(mainItem, IndoorUnit)
        Dim floor = ""
        If mainOu IsNot Nothing Then
            floor = mainOu.FloorName
        ElseIf mainIu IsNot Nothing Then
            floor = mainIu.FloorName
        End If
        Dim unitList = GetShapeGroupUnitList(mainItem)
        For Each item In unitList
            Dim ou As OutdoorUnit = TryCast(item, OutdoorUnit)
            If ou IsNot Nothing Then
                ou.FloorName = floor
            End If
            Dim iu As IndoorUnit = TryCast(item, IndoorUnit)
            ' Indoor members copy conditions only when the main item is itself an indoor unit. The
            ' main unit is skipped so it is not assigned to itself.
            If iu IsNot Nothing AndAlso mainIu IsNot Nothing AndAlso iu IsNot mainIu Then
                iu.Temperature.DB.Cooling = mainIu.Temperature.DB.Cooling
                iu.Temperature.WB.Cooling = mainIu.Temperature.WB.Cooling
                iu.Temperature.DB.Heating = mainIu.Temperature.DB.Heating
                iu.Temperature.RH.Cooling = mainIu.Temperature.RH.Cooling
                iu.Elevation = mainIu.Elevation
                iu.ControlWiringGroupKey = mainIu.ControlWiringGroupKey
            End If
        Next
    End Sub
#End Region
#Region "繋ぎPIC"
    ''' <summary>
    ''' State for one reducer or expander joint image drawn where a tube meets a device. Clear
    ''' resets it to defaults, and Remove also takes the shape off a page.
    ''' </summary>
    Public Class JointIMS
        ''' <summary>
        ''' Total padding added to the device's width and height when building the boundary box in
        ''' GetTubeDirectionJoint, so 10 units on each side.
        ''' </summary>
        Public Const ImageSpace As Integer = 20

        Public VisibleFlag As Boolean = False
        Public JointType As Type = Type.レデューサー
        Public Direction As GlobalModule.ReducerDirectionKeys = GlobalModule.ReducerDirectionKeys.None
        Public FunctionPoint As Object = Nothing
        Public Shape As SdoImageShape = Nothing
        Public Enum Type
            レデューサー
            エキスパンダー
        End Enum

        Public Sub Clear()
            Me.VisibleFlag = False
            Me.JointType = Type.レデューサー
            Me.Direction = GlobalModule.ReducerDirectionKeys.None
            Me.FunctionPoint = Nothing
            Me.Shape = Nothing
        End Sub
        ''' <summary>
        ''' Without a page only the fields are reset, and any shape already on a page stays there.
        ''' With a page, the shape is first deselected, then deleted, and only if present.
        ''' </summary>
        Public Sub Remove(Optional ByVal sdoPage As SdoPage = Nothing)
            If sdoPage IsNot Nothing Then
                If sdoPage.Shapes.Selection.Contains(Me.Shape.Key) Then
                    sdoPage.Shapes.Selection.Remove(Me.Shape.Key)
                End If
                If sdoPage.Shapes.Contains(Me.Shape.Key) Then
                    sdoPage.Shapes.Remove(Me.Shape.Key, True)
                End If
            End If
            Me.Clear()
        End Sub
        ''' <summary>
        ''' Looks up the image name by row CInt(type), where Reducer is row 0 and Expander is row 1,
        ''' and by column CInt(direction). Each row has five entries, so the direction's integer
        ''' value must be 0 to 4.
        ''' </summary>
        Public Function GetShapeFileName(ByVal direction As GlobalModule.ReducerDirectionKeys, ByVal type As JointIMS.Type) As String
            Dim fileNames(,) As String = New String(,) {{"Reducer_Top", "Reducer_Left", "Reducer_Top", "Reducer_Right", "Reducer_Bottom"}, {"Reducer_Top", "Reducer_Right", "Reducer_Bottom", "Reducer_Left", "Reducer_Top"}}
            Return fileNames(CInt(type), CInt(direction))
        End Function
        Public Function GetShapeFileName() As String
            Return Me.GetShapeFileName(Me.Direction, Me.JointType)
        End Function
        ''' <summary>
        ''' Finds which tube end is nearer the device pin by squared distance, then takes that end's
        ''' first segment pointing away from the device. A segment with any X movement is classed by
        ''' sign of X; otherwise Y &lt; 0 maps to Bottom and anything else to Top. Example: vertices
        ''' (0,0),(0,50),(80,50) with pin (5,5) give L1 = 50 and L2 = 7650. The direction is
        ''' therefore (0,50), which returns Top.
        ''' </summary>
        Public Function GetTubeDirection(iuShape As SdoShape, tubeShape As SdoShape) As GlobalModule.ReducerDirectionKeys
            Dim max = tubeShape.Vertexes.Count - 1
            Dim L1 = CInt(Math.Pow(tubeShape.Vertexes.Item(0).X - iuShape.Pin.X, 2) + Math.Pow(tubeShape.Vertexes.Item(0).Y - iuShape.Pin.Y, 2))
            Dim L2 = CInt(Math.Pow(tubeShape.Vertexes.Item(max).X - iuShape.Pin.X, 2) + Math.Pow(tubeShape.Vertexes.Item(max).Y - iuShape.Pin.Y, 2))
            Dim tubeDirection As SdoPoint
            ' Ties go to the first vertex. The tube needs at least two vertices, or Item(1) and
            ' Item(max - 1) fail.
            If L1 <= L2 Then
                tubeDirection = New SdoPoint(tubeShape.Vertexes.Item(1).X - tubeShape.Vertexes.Item(0).X, tubeShape.Vertexes.Item(1).Y - tubeShape.Vertexes.Item(0).Y)
            Else
                tubeDirection = New SdoPoint(tubeShape.Vertexes.Item(max - 1).X - tubeShape.Vertexes.Item(max).X, tubeShape.Vertexes.Item(max - 1).Y - tubeShape.Vertexes.Item(max).Y)
            End If
            If tubeDirection.X < 0 Then
                Return GlobalModule.ReducerDirectionKeys.Left
            ElseIf tubeDirection.X > 0 Then
                Return GlobalModule.ReducerDirectionKeys.Right
            ElseIf tubeDirection.Y < 0 Then
                Return GlobalModule.ReducerDirectionKeys.Bottom
            Else
                Return GlobalModule.ReducerDirectionKeys.Top
            End If
        End Function
        ''' <summary>
        ''' Walks the tube's segments starting from the end nearer the device and returns in outPin
        ''' where the joint image should sit. Returns a direction only when an axis-aligned segment
        ''' leaves the inner box. For diagonal segments, outPin is set but the result stays None.
        ''' </summary>
        Public Function GetTubeDirectionJoint(iuShape As SdoShape, tubeShape As SdoShape, ByRef outPin As SdoPoint) As GlobalModule.ReducerDirectionKeys

            Dim max = tubeShape.Vertexes.Count - 1
            Dim L1 = CInt(Math.Pow(tubeShape.Vertexes.Item(0).X - iuShape.Pin.X, 2) + Math.Pow(tubeShape.Vertexes.Item(0).Y - iuShape.Pin.Y, 2))
            Dim L2 = CInt(Math.Pow(tubeShape.Vertexes.Item(max).X - iuShape.Pin.X, 2) + Math.Pow(tubeShape.Vertexes.Item(max).Y - iuShape.Pin.Y, 2))
            Dim tubeDirection As SdoPoint

            Dim tubeJointDirection As GlobalModule.ReducerDirectionKeys = GlobalModule.ReducerDirectionKeys.None
            Dim Istart As Integer
            Dim Iend As Integer
            Dim Ipas As Integer
            ' Forward, i runs 0 to max - 1, giving segments (i, i+1). In reverse, i runs max down
            ' to 1 with Ipas = -1, giving segments (i, i-1). Both cover every segment once.
            If L1 <= L2 Then
                Istart = 0
                Iend = max - 1
                Ipas = 1
            Else
                Istart = max
                Iend = 1
                Ipas = -1
            End If

            Dim w As Integer
            Dim h As Integer
            Dim rectDevice As Rectangle
            Dim rectDevice2 As Rectangle

            ' Two boxes around the device pin. Example: a 40x30 device at (100,100) gives
            ' rectDevice from (70,75) to (130,125). rectDevice2, 10 units larger in width and
            ' height, runs from (65,70) to (135,130).
            w = CInt(iuShape.Width + ImageSpace)
            h = CInt(iuShape.Height + ImageSpace)
            rectDevice = New Rectangle(CInt(iuShape.Pin.X - w / 2), CInt(iuShape.Pin.Y - h / 2), w, h)
            w = CInt(iuShape.Width + ImageSpace + 10)
            h = CInt(iuShape.Height + ImageSpace + 10)
            rectDevice2 = New Rectangle(CInt(iuShape.Pin.X - w / 2), CInt(iuShape.Pin.Y - h / 2), w, h)
            For i As Integer = Istart To Iend Step Ipas
                Dim pin1 = tubeShape.Vertexes.Item(i)
                Dim pin2 = tubeShape.Vertexes.Item(i + Ipas)
                tubeDirection = New SdoPoint(pin2.X - pin1.X, pin2.Y - pin1.Y)
                ' outPin defaults to the segment's far vertex. If the loop ends without Exit For,
                ' it keeps the last segment's far vertex.
                outPin = pin2
                ' The segment is diagonal, since both coordinates change. A diagonal segment whose
                ' far end is still inside the outer box is passed over.
                If pin1.X <> pin2.X AndAlso pin1.Y <> pin2.Y Then
                    If rectDevice2.Left <= pin2.X AndAlso pin2.X <= rectDevice2.Right AndAlso
                        rectDevice2.Top <= pin2.Y AndAlso pin2.Y <= rectDevice2.Bottom Then
                        Continue For
                    Else

                        Dim p(4) As SdoPoint
                        p(0) = New SdoPoint(rectDevice2.Left, rectDevice2.Bottom)
                        p(1) = New SdoPoint(rectDevice2.Right, rectDevice2.Bottom)
                        p(2) = New SdoPoint(rectDevice2.Right, rectDevice2.Top)
                        p(3) = New SdoPoint(rectDevice2.Left, rectDevice2.Top)
                        p(4) = New SdoPoint(rectDevice2.Left, rectDevice2.Bottom)
                        Dim intersectionData = False
                        ' Intersects the segment with each edge of the outer box p(0)..p(4), a
                        ' closed loop, by solving pin1 + t1*(pin2 - pin1) = p(j) + t2*(p(j+1) -
                        ' p(j)). b1 is the cross product of the two directions. The first edge
                        ' where both t1 and t2 lie in 0..1 gives the crossing point on the tube.
                        For j = 0 To 3
                            Dim b1 = (pin2.X - pin1.X) * (p(j + 1).Y - p(j).Y) - (pin2.Y - pin1.Y) * (p(j + 1).X - p(j).X)
                            Dim b2 = p(j).X - pin1.X
                            Dim b3 = p(j).Y - pin1.Y
                            Dim t1 = ((p(j + 1).Y - p(j).Y) * b2 - (p(j + 1).X - p(j).X) * b3) / b1
                            Dim t2 = ((pin2.Y - pin1.Y) * b2 - (pin2.X - pin1.X) * b3) / b1
                            If (Not (t1 < 0) AndAlso Not (t1 > 1)) AndAlso (Not (t2 < 0) AndAlso Not (t2 > 1)) Then
                                outPin.X = pin1.X + tubeDirection.X * t1
                                outPin.Y = pin1.Y + tubeDirection.Y * t1
                                intersectionData = True
                                Exit For
                            End If
                        Next
                        If intersectionData Then
                            Exit For
                        Else
                            ' If the last segment never crosses the box, the joint goes at that
                            ' segment's midpoint.
                            If (i = Iend) Then
                                outPin.X = pin1.X + (pin2.X - pin1.X) * 0.5
                                outPin.Y = pin1.Y + (pin2.Y - pin1.Y) * 0.5
                                Exit For
                            End If
                            Continue For
                        End If
                    End If

                Else
                    ' An axis-aligned segment whose far end is outside the inner box clamps one
                    ' coordinate of outPin to the box edge it passed. Left and right set X, and
                    ' top and bottom set Y. Smaller Y maps to Bottom and larger Y to Top, the same
                    ' convention as GetTubeDirection.
                    If (pin2.X < rectDevice.Left) Then
                        outPin.X = rectDevice.Left
                        tubeJointDirection = GlobalModule.ReducerDirectionKeys.Left
                        Exit For
                    ElseIf (pin2.X > rectDevice.Right) Then
                        outPin.X = rectDevice.Right
                        tubeJointDirection = GlobalModule.ReducerDirectionKeys.Right
                        Exit For
                    ElseIf (pin2.Y < rectDevice.Top) Then
                        outPin.Y = rectDevice.Top
                        tubeJointDirection = GlobalModule.ReducerDirectionKeys.Bottom
                        Exit For
                    ElseIf (pin2.Y > rectDevice.Bottom) Then
                        outPin.Y = rectDevice.Bottom
                        tubeJointDirection = GlobalModule.ReducerDirectionKeys.Top
                        Exit For
                    End If
                End If

            Next
            Return tubeJointDirection
        End Function

    End Class
#End Region

    ''' <summary>
    ''' Label object paired with an SdoTextShape whose Tag points back to it. The fields keep pin,
    ''' colour, text and floor so the label can be rebuilt or copied without the shape.
    ''' </summary>
    Public Class U1U2TextData
        Public Property Pin As SdoPoint
        Public Property IsBrownColor As Boolean = False
        Public Property Text As String
        Public Property FloorKey As Integer = 0
        Public Property Shape As SdoTextShape


        Public Sub New()
        End Sub

        ''' <summary>
        ''' The text comes from AutoWiring.U1U2Str for the system. LC, RAC and IMS systems draw it
        ''' brown, and all others dark green. It is placed on base layer 2 of the system's active
        ''' floor.
        ''' </summary>
        Public Sub New(ByVal page As SdoPage, ByVal ts As TubingSystem, ByVal point As SdoPoint)
            Dim aw As New AutoWiring(ts)
            Dim u1u2Str = aw.U1U2Str

            '文字列色
            Dim txtColor = Color.DarkGreen
            Dim brownColor As Boolean = False

            Dim activeFloorKey = ts.ActiveFloorKey
            If ts.IsLC OrElse ts.IsRAC OrElse ts.IsIMS Then
                txtColor = Color.Brown
                brownColor = True
            Else
                brownColor = False
            End If

            Pin = point
            ' The text shape is placed centred on the point, because PinType is CenterMiddle.
            Dim textShape = page.Shapes.AddText(point.X, point.Y, u1u2Str, 2)
            textShape.Tag = Me
            textShape.TextColor = txtColor
            textShape.TextFontName = SpgDrawingConfig.InformationFontName
            textShape.TextFontHeight = 10
            textShape.PinType = SdoShapePinTypes.CenterMiddle   '値表示中央
            textShape.TextHAligin = SdoTextHAlignTypes.中央揃え
            textShape.TextVAligin = SdoTextVAlignTypes.中央揃え
            textShape.LayerKey = ConvertToFloorLayerKey(2, activeFloorKey)
            textShape.Refresh()

            Me.Pin = point
            Me.IsBrownColor = brownColor
            Me.Text = u1u2Str
            Me.FloorKey = activeFloorKey
            Me.Shape = textShape
        End Sub

        ''' <summary>
        ''' 円形小数字文字列のデータオブジェクトを作成して、図面にシェイプを追加します
        ''' </summary>
        ''' <param name="page">ページ</param>
        ''' <param name="x">幅文字列座標X</param>
        ''' <param name="y">幅文字列座標Y</param>
        ''' <param name="isBrownColor">文字列色=Brown</param>
        ''' <param name="text">文字列</param>
        Public Sub New(ByVal page As SdoPage, ByVal x As Integer, ByVal y As Integer, ByVal isBrownColor As Boolean, ByVal text As String, Optional ByVal floorKey As Integer = 0)
            ' Same styling as the constructor above, but colour, text and floor come from the
            ' caller instead of the system.
            Dim u1u2Str = text

            '文字列色
            Dim txtColor = Color.DarkGreen
            If isBrownColor Then
                txtColor = Color.Brown
            End If
            Dim textShape = page.Shapes.AddText(x, y, u1u2Str, 2)
            textShape.Tag = Me
            textShape.TextColor = txtColor
            textShape.TextFontName = SpgDrawingConfig.InformationFontName
            textShape.TextFontHeight = 10
            textShape.PinType = SdoShapePinTypes.CenterMiddle   '値表示中央
            textShape.TextHAligin = SdoTextHAlignTypes.中央揃え
            textShape.TextVAligin = SdoTextVAlignTypes.中央揃え
            ' With the default floorKey of 0 the layer key is just 2.
            textShape.LayerKey = ConvertToFloorLayerKey(2, floorKey)
            textShape.Refresh()

            Me.Pin = New SdoPoint(x, y)
            Me.IsBrownColor = isBrownColor
            Me.Text = u1u2Str
            Me.FloorKey = floorKey
            Me.Shape = textShape
        End Sub

        ''' <summary>
        ''' Adopts an existing text shape and moves it to layer 2 of floorKey. Only an exact
        ''' Color.Brown text colour counts as brown.
        ''' </summary>
        Public Sub New(ByVal textShape As SdoTextShape, Optional ByVal floorKey As Integer = 0)
            textShape.Tag = Me
            textShape.LayerKey = ConvertToFloorLayerKey(2, floorKey)
            Pin = textShape.Pin
            IsBrownColor = If(textShape.TextColor = Color.Brown, True, False)
            Text = textShape.Text
            Me.FloorKey = floorKey
            Me.Shape = textShape
        End Sub

        ''' <summary>
        ''' Pulls pin, colour and text back from the shape after it has been edited on the page.
        ''' FloorKey is not re-read.
        ''' </summary>
        Public Sub TakeInShapeParam()
            If Me.Shape IsNot Nothing Then
                Me.Pin = Me.Shape.Pin
                Me.IsBrownColor = If(Me.Shape.TextColor = Color.Brown, True, False)
                Me.Text = Me.Shape.Text
            End If
        End Sub

        ''' <summary>
        ''' Copies the values from item. The shape is copied only when shapeImport is set and both
        ''' page and item.Shape exist. If this object has no shape yet, an empty text shape is first
        ''' added at item's pin.
        ''' </summary>
        Public Sub Import(ByVal item As U1U2TextData, ByVal shapeImport As Boolean, Optional ByRef page As SdoPage = Nothing)
            Me.Pin = item.Pin
            Me.IsBrownColor = item.IsBrownColor
            Me.Text = item.Text
            Me.FloorKey = item.FloorKey
            If shapeImport AndAlso page IsNot Nothing AndAlso item.Shape IsNot Nothing Then
                If Me.Shape Is Nothing Then
                    Me.Shape = page.Shapes.AddText(item.Pin, "", -1)
                End If
                Me.Shape.Import(item.Shape)
                Me.Shape.Refresh()
                ' Import copies the source shape's state, so Tag is set afterwards to point at
                ' this object and not at item.
                Me.Shape.Tag = Me
            End If
        End Sub

        ''' <summary>
        ''' Layer key is floorKey * 1000 plus the base key reduced below 1000. Example: base 2 on
        ''' floor 3 gives 3002. A base of 1005 on floor 3 gives 3005, not 4005.
        ''' </summary>
        Private Function ConvertToFloorLayerKey(ByVal baseLayerKey As Integer, ByVal floorKey As Integer) As Integer   'スマートコントローラマルチ対応
            If 1000 <= baseLayerKey Then
                baseLayerKey = baseLayerKey Mod 1000
            End If
            Return (floorKey * 1000) + baseLayerKey
        End Function
    End Class

    ''' <summary>装飾用ライン図表示クラス：スマートコントローラマルチ対応</summary>
    Partial Public Class DecorationLineData
        ''' <summary>
        ''' Pin1 and Pin2 record the ends of the drawn segment so it can be rebuilt without the
        ''' shape.
        ''' </summary>
        Public Property Pin1 As SdoPoint
        Public Property Pin2 As SdoPoint
        Public Property IsBrownColor As Boolean = False
        Public Property FloorKey As Integer = 0
        Public Property Shape As SdoPolylineShape

        Public Sub New()
        End Sub

        '装飾用ライン作成
        Public Sub New(ByVal page As SdoPage, ByVal ts As TubingSystem, ByVal lines As List(Of Point))
            ' An empty list leaves every field at its default and draws nothing.
            If 0 < lines.Count Then
                Dim lineColor = Color.DarkGreen
                If ts.IsLC OrElse ts.IsRAC OrElse ts.IsIMS Then
                    lineColor = Color.Brown
                End If
                Dim lineShape As SdoPolylineShape = Nothing
                Dim p1 = lines(0)
                Dim p2 As Point
                ' Exit For ends the loop after its first pass, so one two-vertex polyline from
                ' lines(0) to lines(1) is drawn and later points are not used.
                For i As Integer = 1 To CInt(lines.LongCount - 1)
                    p2 = lines(i)
                    lineShape = page.Shapes.AddPolyline(2)
                    lineShape.Tag = Me
                    lineShape.Vertexes.Add(p1.X, p1.Y)
                    lineShape.Vertexes.Add(p2.X, p2.Y)
                    lineShape.LineColor = lineColor
                    lineShape.LineWidth = 1
                    ' Clearing LinePrintWidth and locking size and aspect keep the line as drawn,
                    ' at width 1, solid.
                    lineShape.LinePrintWidth.Items.Clear()
                    lineShape.LineStyle = DashStyle.Solid
                    lineShape.LayerKey = ConvertToFloorLayerKey(2, ts.ActiveFloorKey)
                    lineShape.SizeLocked = True
                    lineShape.AspectLocked = True
                    lineShape.Refresh()
                    Me.Shape = lineShape
                    Exit For
                Next
                Me.Pin1 = New SdoPoint(p1.X, p1.Y)
                Me.Pin2 = New SdoPoint(p2.X, p2.Y)
                ' IsBrownColor follows the same system rule as the labels: brown for LC, RAC and
                ' IMS systems. The line also goes on the active floor's layer 2.
                Me.IsBrownColor = If(lineColor = Color.Brown, True, False)
                Me.FloorKey = ts.ActiveFloorKey
            End If
        End Sub
    End Class

End Class
