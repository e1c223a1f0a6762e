' Builds the CAD export pages for one tubing system and sizes each page's drawing frame. There are
' three entry points: a standard system with outdoor units, a system made only of ventilators or
' ERV kits, and a large-PAC system. Each one calls Initialize and rebuilds the shared
' _cadUnitLinkTree. It then lays out blocks and shapes into sdoShapeDic and the pages in
' _sdoPageList, stacks the model list and legend below the layout, adds the comment, and finishes
' with AddDrawingFrame. The pipe, wiring and controller routines later read sdoShapeDic, so a node
' missing from it gets none of those drawings.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Linq
Imports System.Text
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports System.Math

Partial Public Class CadDataExportPage

  Private Sub Execute(sys As TubingSystem)
    ' Initialize runs first so each export starts from fresh page state before anything is laid
    ' out.
    Me.Initialize()
    Dim bkcol As New BlockCollection()
    If _cadUnitLinkTree IsNot Nothing Then
      ' The previous tree is disposed before it is replaced, so repeated exports do not keep old
      ' node graphs alive.
      _cadUnitLinkTree.Dispose()
    End If
    _cadUnitLinkTree = New CadUnitLinkTree(sys)
    _cadUnitLinkTree.Calculate()


    ' ndout stays Nothing when the typical outdoor unit is absent or has no node in the tree; then
    ' only the drawing frame is produced.
    Dim ndout As CadUnitLinkTree.CadNode = Nothing
    If sys.OutdoorUnits.Count > 0 Then
      Dim ou = sys.OutdoorUnits.Typical

      If ou IsNot Nothing Then
        If _cadUnitLinkTree.NodeDic.ContainsKey(ou) Then
          ndout = _cadUnitLinkTree.NodeDic(ou)
          bkcol.SetCurrentBlock(ndout)
          ' BranchLevel is 1 only while the outdoor units are registered, and is reset to 0 below
          ' before any indoor-side blocks are added.
          bkcol.BranchLevel = 1
          bkcol.SetAllBlockOutdoorUnits(ndout)
        End If
      End If


      bkcol.CurrentBlockPoint = New Point(1, 1)
      bkcol.BranchLevel = 0

      '室外機がn個に対してn個の室内機を凝縮
      '室外機n個に対し残りの接続されていない室内機すべてを１つのブロックにする

      If ndout IsNot Nothing Then
        Dim ndin As CadUnitLinkTree.CadNode = Nothing

        ' Each walk follows only the first downstream item of every node. It stops at a 室内機, 電磁弁
        ' or シャットオフバルブ, at a 分岐菅 or ヘッダー with exactly one input, or at a node with no outputs. The
        ' node where it stops becomes the root of the indoor block.
        If ndout.OutItems.Count > 0 Then
          ' In this branch every output of the outdoor node is walked separately, and
          ' SetOtherObject runs once per output. ndin keeps the node reached by the last output,
          ' and that node is later used for the pipe drawing.
          If IsIMS Then
            For Each nd In ndout.OutItems
              ndin = nd
              While ndin IsNot Nothing
                Select Case ndin.ObjectType
                  Case ObjectTypeKeys.室内機, ObjectTypeKeys.電磁弁, ObjectTypeKeys.シャットオフバルブ
                    Exit While
                  Case ObjectTypeKeys.分岐菅
                    If ndin.InItems.Count = 1 Then
                      Exit While
                    End If
                  Case ObjectTypeKeys.ヘッダー
                    If ndin.InItems.Count = 1 Then
                      Exit While
                    End If
                End Select
                If ndin.OutItems.Count <= 0 Then
                  Exit While
                End If
                ndin = ndin.OutItems(0)
              End While
              If ndin IsNot Nothing Then
                bkcol.SetAllBlockIndoorUnits(ndin)
              End If
              bkcol.SetOtherObject(sys, _cadUnitLinkTree)
            Next
          Else
            ' In this branch only the first output of the outdoor node is walked.
            ndin = ndout.OutItems(0)
            While ndin IsNot Nothing
              Select Case ndin.ObjectType
                Case ObjectTypeKeys.室内機, ObjectTypeKeys.電磁弁, ObjectTypeKeys.シャットオフバルブ
                  Exit While
                Case ObjectTypeKeys.分岐菅
                  If ndin.InItems.Count = 1 Then
                    Exit While
                  End If
                Case ObjectTypeKeys.ヘッダー
                  If ndin.InItems.Count = 1 Then
                    Exit While
                  End If
              End Select
              If ndin.OutItems.Count <= 0 Then
                Exit While
              End If
              ndin = ndin.OutItems(0)
            End While
            If ndin IsNot Nothing Then
              bkcol.SetAllBlockIndoorUnits(ndin)
            End If
            bkcol.SetOtherObject(sys, _cadUnitLinkTree)
          End If
        End If

        bkcol.SetLeakDetectorIF(sys, _cadUnitLinkTree)
        ' ProcessBlocks returns a new collection, and the rest of the method works on that result.
        bkcol = bkcol.ProcessBlocks(True)

        ' In page-count mode the method stops once the pages are counted, so no shapes, lists or
        ' frame are created.
        If _PageCountOnly Then
          GetTubingSystemPageCount(bkcol)
          Exit Sub
        End If

        Dim sdoShapeDic As New Dictionary(Of CadUnitLinkTree.CadNode, SdoShape)
        optLdifShapes = New Dictionary(Of SdoPage, List(Of SdoShape))
        Dim minscale As Double = 0
        Dim ousize As Double = 0
        GetMinScaleAndOuSpace(sys, minscale, ousize)
        SetTubingSystem(sdoShapeDic, bkcol, minscale, ousize)

        ' 2050 is used only when no 室外機 shape was placed. Otherwise the lists start 200 above the
        ' first outdoor shape's pin; for example, Pin.Y = 1500 gives 1300.
        Dim modelTopY As Integer = 2050
        For Each kvp As KeyValuePair(Of CadUnitLinkTree.CadNode, SdoShape) In sdoShapeDic
          If kvp.Key.ObjectType <> ObjectTypeKeys.室外機 Then Continue For
          modelTopY = CInt(kvp.Value.Pin.Y - 200)
          Exit For
        Next
        If sys.HideCADModelList = False Then
          Dim modelHeight = GetModelListHeight(sys)
          ' The model list height is added before drawing, and two legend rows of space follow it,
          ' so the legend starts below the model list. When a list is hidden, its height is not
          ' added.
          modelTopY = modelTopY + modelHeight

          CreateModelList(_sdoPageList(0), New SdoPoint(_titlePoint.X + 500, modelTopY), sys)
          modelTopY = modelTopY + _legendRowHeight * 2
        End If
        If sys.HideCADLegend = False Then
          Dim legendHeight = GetLegendListHeight()
          modelTopY = modelTopY + legendHeight
          CreateLegendList(sys, _sdoPageList(0), New SdoPoint(_titlePoint.X + 500, modelTopY))
        End If

        ' Pipes, wiring, controllers and accessories are drawn only when both end nodes were given
        ' shapes, because each routine looks its nodes up in sdoShapeDic.
        If ndin IsNot Nothing Then
          If sdoShapeDic.ContainsKey(ndout) Then
            If ViewPiping = True Then
              If sdoShapeDic.ContainsKey(ndin) Then
                If IsIMS Then
                  AddPipeLineIMS(_sdoPageList(0), sdoShapeDic, ndout, ndin)
                Else
                  AddPipeLine(_sdoPageList(0), sdoShapeDic, ndout, ndin)

                End If
                ' A balance pipe is added only when there are at least two outdoor units and a
                ' positive balance pipe size.
                If sys.OutdoorUnits.Count > 1 Then
                  If sys.BalancePipeSize > 0 Then
                    AddBalancePipe(sdoShapeDic, sys, 0)
                  End If
                End If

              End If
            End If
            If ViewWiring = True Then
              AddPowerSupplyWiring(sdoShapeDic, sys, GlobalModule.LargePACSysPos.none)
              If IsIMS Then
                AddControlWiringIMS(sdoShapeDic, sys, ndout, 0)
              Else
                AddControlWiring(sdoShapeDic, sys, 0)
              End If
              AddController(sdoShapeDic, sys, ndout, bkcol)
            End If
            AddAccessories(sdoShapeDic, ndout)
          End If
        End If


        CreateComment(_sdoPageList(0), _commentPoint)
      End If
    End If

    ' The frame is added even when no outdoor node was found, so an empty system still gets a
    ' framed page.
    Me.AddDrawingFrame()
  End Sub
  Private Sub ExecuteOtherObject(sys As TubingSystem)
    Me.Initialize()
    Dim bkcol As New BlockCollection()
    ' Nothing is laid out unless ventilators or ERV kits exist; in every case the frame is still
    ' added with the extra 400 downward shift.
    If sys.Ventilators.Count > 0 OrElse sys.ERVKits.Count > 0 Then

      If _cadUnitLinkTree IsNot Nothing Then
        _cadUnitLinkTree.Dispose()
      End If
      _cadUnitLinkTree = New CadUnitLinkTree(sys)
      _cadUnitLinkTree.Calculate()
      bkcol.CurrentBlockPoint = New Point(1, 1)
      bkcol.BranchLevel = 0
      ' No outdoor or indoor block is set here, so only the objects placed by SetOtherObject make
      ' up the layout.
      bkcol.SetOtherObject(sys, _cadUnitLinkTree)
      bkcol = bkcol.ProcessBlocks(True)

      Dim sdoShapeDic As New Dictionary(Of CadUnitLinkTree.CadNode, SdoShape)
      optLdifShapes = New Dictionary(Of SdoPage, List(Of SdoShape))
      Dim minscale As Double = 0
      Dim ousize As Double = 0
      GetMinScaleAndOuSpace(sys, minscale, ousize)
      SetTubingSystem(sdoShapeDic, bkcol, minscale, ousize)

      Dim modelTopY As Integer = 2050
      For Each kvp As KeyValuePair(Of CadUnitLinkTree.CadNode, SdoShape) In sdoShapeDic
        If kvp.Key.ObjectType <> ObjectTypeKeys.室外機 Then Continue For
        modelTopY = CInt(kvp.Value.Pin.Y - 200)
        Exit For
      Next
      If sys.HideCADModelList = False Then
        Dim modelHeight = GetModelListHeight(sys)
        modelTopY = modelTopY + modelHeight

        CreateModelList(_sdoPageList(0), New SdoPoint(_titlePoint.X + 500, modelTopY), sys)
        modelTopY = modelTopY + _legendRowHeight * 2
      End If
      If sys.HideCADLegend = False Then
        Dim legendHeight = GetLegendListHeight()
        modelTopY = modelTopY + legendHeight
        CreateLegendList(sys, _sdoPageList(0), New SdoPoint(_titlePoint.X + 500, modelTopY))
      End If

      If ViewWiring = True Then
        AddPowerSupplyWiring(sdoShapeDic, sys, GlobalModule.LargePACSysPos.none)
        AddControlWiring(sdoShapeDic, sys, 0)

        ' sys.Text selects which of the two unit lists gets controller wiring. Both branches set
        ' _u3u4Jump to 1 before their loop.
        If sys.Text = "Ventilators" Then
          _u3u4Jump = 1
          For Each vent As Ventilator In sys.Ventilators
            If _cadUnitLinkTree.NodeDic.ContainsKey(vent) Then
              Dim ndin As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(vent)
              Dim hexHead As Boolean = False
              Dim hexful As Boolean = False
              Dim isLine2 As Boolean = False
              Dim beforKey As Integer = 0
              Dim parnd As CadUnitLinkTree.CadNode = Nothing

              CheckHexState(vent, hexHead, hexful, isLine2, beforKey)
              ' A unit that is neither a group head, a group follower nor on the second line gets
              ' no controller wiring.
              If hexHead = False AndAlso hexful = False AndAlso isLine2 = False Then
                Continue For
              End If
              ' A follower with a nonzero preceding key is wired from the preceding unit, but only
              ' when that unit was drawn; otherwise parnd stays Nothing.
              If hexful = True AndAlso beforKey <> 0 Then
                Dim beforeV As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(sys.Ventilators(beforKey))
                If sdoShapeDic.ContainsKey(beforeV) Then
                  parnd = beforeV
                End If
              End If

              AddControllerWiring(sdoShapeDic, sys, ndin, False, bkcol, hexHead, isLine2, hexful, parnd)

            End If
          Next

        ElseIf sys.Text = "ERV" Then
          _u3u4Jump = 1
          For Each erv As ERVKit In sys.ERVKits
            If _cadUnitLinkTree.NodeDic.ContainsKey(erv) Then
              Dim ndin As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(erv)
              Dim hexHead As Boolean = False
              Dim hexful As Boolean = False
              Dim isLine2 As Boolean = False
              Dim beforKey As Integer = 0
              Dim parnd As CadUnitLinkTree.CadNode = Nothing

              CheckERVkitState(erv, hexHead, hexful, isLine2, beforKey)
              If hexHead = False AndAlso hexful = False AndAlso isLine2 = False Then
                Continue For
              End If
              If hexful = True AndAlso beforKey <> 0 Then
                Dim beforeV As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(sys.ERVKits(beforKey))
                If sdoShapeDic.ContainsKey(beforeV) Then
                  parnd = beforeV
                End If
              End If

              AddControllerWiring(sdoShapeDic, sys, ndin, False, bkcol, hexHead, isLine2, hexful, parnd)
            End If
          Next

        End If

      End If

      CreateComment(_sdoPageList(0), _commentPoint)
    End If
    Me.AddDrawingFrame(True)
  End Sub
  Private Sub ExecuteLargePAC(sys As TubingSystem)
    Me.Initialize()

    If _cadUnitLinkTree IsNot Nothing Then
      _cadUnitLinkTree.Dispose()
    End If
    _cadUnitLinkTree = New CadUnitLinkTree(sys)
    _cadUnitLinkTree.Calculate()

    Dim sdoShapeDic As New Dictionary(Of CadUnitLinkTree.CadNode, SdoShape)
    optLdifShapes = New Dictionary(Of SdoPage, List(Of SdoShape))
    Dim minscale As Double = 0
    Dim ousize As Double = 0
    GetMinScaleAndOuSpace(sys, minscale, ousize)
    ' Large-PAC layout comes from SetLargePACSystem instead of blocks, and the lists always start
    ' from the fixed 2250 base.
    SetLargePACSystem(sys, sdoShapeDic, minscale)

    Dim modelTopY As Integer = 2250

    If sys.HideCADModelList = False Then
      Dim modelHeight = GetModelListHeight(sys)
      modelTopY = modelTopY + modelHeight

      CreateModelList(_sdoPageList(0), New SdoPoint(_titlePoint.X + 500, modelTopY), sys)
      modelTopY = modelTopY + _legendRowHeight * 2
    End If
    If sys.HideCADLegend = False Then
      Dim legendHeight = GetLegendListHeight()
      modelTopY = modelTopY + legendHeight
      CreateLegendList(sys, _sdoPageList(0), New SdoPoint(_titlePoint.X + 500, modelTopY))
    End If

    CreateComment(_sdoPageList(0), _commentPoint)

    Me.AddDrawingFrame(True)
  End Sub
  ''' <summary>
  ''' Converts a 1-based number into a bijective base-26 letter label in parentheses. For 1 the
  ''' result is "(A)" and for 26 it is "(Z)". For 27, i becomes 26, which gives "A" with i = 1, and
  ''' the next pass gives "A" again, so the result is "(AA)". Only values of 1 or more give letters.
  ''' </summary>
  Public Function alpha(i As Integer) As String
    Dim s As String = ""
    Do
      i -= 1
      s = Chr(i Mod 26 + Asc("A")) & s
      i = i \ 26
    Loop While i > 0

    alpha = "(" & s & ")"
  End Function


  ''' <summary>
  ''' Classifies a ventilator within the first control group that the searches leave in controlist.
  ''' It is the head when its "HE" key is first and a parent was found. Otherwise it is a follower,
  ''' and beforKey gets the numeric key of the item just before it when that item has an "HE" key.
  ''' For items "HE3","HE7" and key 7, the result is a follower with beforKey = 3.
  ''' </summary>
  Private Sub CheckHexState(vent As Ventilator, ByRef grpHead As Boolean, ByRef grpFolw As Boolean,
                            ByRef isLine2 As Boolean, ByRef beforKey As Integer)
    Dim controlist As New List(Of ThumbnailImageGroup)
    Dim cent = CentralControl.SearchParentMostVentilator(vent.Key, False, controlist)
    Dim v2cent = CentralControl.SearchParentMostVentilator(vent.Key, True, controlist)
    If v2cent IsNot Nothing Then
      ' isLine2 is set only when the search with True returns a parent; otherwise the caller's
      ' value is kept.
      isLine2 = v2cent IsNot Nothing
    End If

    If controlist.Any() = False Then
      Return
    End If
    Dim cgrp = controlist.First()

    Dim key = "HE" & vent.Key.ToString()

    If cgrp.Items.Any() = False Then
      Return
    End If
    ' When the first item matches but no parent was found, neither flag is set.
    If cgrp.Items(0).SystemKey = key Then '先頭
      If cent IsNot Nothing Then
        grpHead = True
        Exit Sub
      End If
    Else
      ' grpFolw is set as soon as the first item does not match, even if no later item matches
      ' this key.
      grpFolw = True
      ' The scan runs from the last item down to index 1, so i - 1 is always a valid index, and
      ' the first match from the end decides the result.
      For i As Integer = cgrp.Items.Count - 1 To 1 Step -1
        If cgrp.Items(i).SystemKey = key Then
          Dim befor As String = cgrp.Items(i - 1).SystemKey
          If befor.Contains("HE") Then
            befor = Replace(befor, "HE", "")
            ' When the text left after removing "HE" is not an integer, TryParse leaves beforKey
            ' at 0, and the caller then treats the unit as having no predecessor.
            Integer.TryParse(befor, beforKey)
            Exit Sub
          End If
        End If
      Next
    End If

  End Sub
  ''' <summary>
  ''' Same classification as CheckHexState, using "EK" keys and ERV kit searches. The difference is
  ''' that isLine2 is set only when the search with False finds no parent.
  ''' </summary>
  Private Sub CheckERVkitState(erv As ERVKit, ByRef grpHead As Boolean, ByRef grpFolw As Boolean,
                            ByRef isLine2 As Boolean, ByRef beforKey As Integer)
    Dim controlist As New List(Of ThumbnailImageGroup)
    Dim cent = CentralControl.SearchParentMostERVKit(erv.Key, False, controlist)
    Dim v2cent = CentralControl.SearchParentMostERVKit(erv.Key, True, controlist)
    If cent Is Nothing AndAlso v2cent IsNot Nothing Then
      isLine2 = v2cent IsNot Nothing
    End If

    If controlist.Any() = False Then
      Return
    End If
    Dim cgrp = controlist.First()

    Dim key = "EK" & erv.Key.ToString()

    If cgrp.Items.Any() = False Then
      Return
    End If
    If cgrp.Items(0).SystemKey = key Then '先頭
      If cent IsNot Nothing Then
        grpHead = True
        Exit Sub
      End If
    Else
      grpFolw = True
      For i As Integer = cgrp.Items.Count - 1 To 1 Step -1
        If cgrp.Items(i).SystemKey = key Then
          Dim befor As String = cgrp.Items(i - 1).SystemKey
          If befor.Contains("EK") Then
            befor = Replace(befor, "EK", "")
            Integer.TryParse(befor, beforKey)
            Exit Sub
          End If
        End If

      Next

    End If

  End Sub
  ''' <summary>
  ''' For each page, the frame starts at 1925 by 207 and grows to fit the shapes, keeping its
  ''' width-to-height ratio. The shapes are then moved to fit inside the frame. The page index
  ''' starts at 1.
  ''' </summary>
  Private Sub AddDrawingFrame(Optional isWithOutOu As Boolean = False)
    If _HideOuterFrameFlag = True Then
      Return
    End If

    Dim index As Integer = 1
    For Each pg In _sdoPageList
      pg.Shapes.RefreshAll()
      Dim pinA As New SdoPoint(0, 0)
      Dim pinB As New SdoPoint(1925, 207)
      Dim rearngs = pg.Shapes.GetAllRangeRect()
      '幅
      If pinB.X - pinA.X < (rearngs.Width + 598) Then
        pinB = New SdoPoint(rearngs.Width + 598, (rearngs.Width + 598) / pinB.X * pinB.Y)
      End If
      '高さ
      If rearngs.Height > 207 Then
        If pinB.Y - pinA.Y < (rearngs.Height + 600) Then
          pinB = New SdoPoint((rearngs.Height + 600) / pinB.Y * pinB.X, rearngs.Height + 600)
        End If
      Else
        If pinB.Y - pinA.Y < (rearngs.Height + 400) Then
          pinB = New SdoPoint((rearngs.Height + 400) / pinB.Y * pinB.X, rearngs.Height + 400)
        End If

      End If
      'Yがマイナスの場合は移動
      If rearngs.Y1 < pinA.Y Then
        Dim offsetY As Double = -1 * rearngs.Y1
        pg.Shapes.MoveOffset(0, offsetY)
        rearngs = pg.Shapes.GetAllRangeRect()
      End If
      'まとめと個別で位置が違う
      If isWithOutOu Then

        pg.Shapes.MoveOffset(0, 400)
        rearngs = pg.Shapes.GetAllRangeRect()

      End If

      '一番Yが大きい対象がYより大きい場合は移動
      If rearngs.Y2 + 200 > pinB.Y Then
        Dim offsetY As Double = -1 * (rearngs.Y2 + 200 - pinB.Y)
        pg.Shapes.MoveOffset(0, offsetY)
      End If
      'Xがマイナスの場合は移動
      If rearngs.X1 - 200 < pinA.X Then
        Dim offsetX As Double = pinA.X - (rearngs.X1 - 200)
        pg.Shapes.MoveOffset(offsetX, 0)
      End If

      Dim system As String = ""

      system = _systemItem.Text
      Dim ldiftext As String = ""
      ' The frame caption depends on which of piping and wiring are shown, and stays empty when
      ' neither is shown.
      If Me._ViewPiping = True AndAlso Me._ViewWiring = True Then
        ldiftext = ResourceUtility.GetInstance().GetString("D0002F0044")
      ElseIf Me._ViewPiping Then
        ldiftext = ResourceUtility.GetInstance().GetString("D0002F0042")
      ElseIf Me._ViewWiring Then
        ldiftext = ResourceUtility.GetInstance().GetString("D0002F0043")
      End If

      AddDrawingFrame(pg, pg.Layers.ItemOfText(FrameLayerName).Key, pg.Layers.ItemOfText(Frame2LayerName).Key, pinA, pinB.X - pinA.X, pinB.Y - pinA.Y, _systemItem.Document, system, 0, index, ldiftext)

      index = index + 1
    Next
  End Sub


  ''' <summary>
  ''' Finds the smallest scale at which each outdoor unit's detail shape fits the _outDoorUnitSize
  ''' box. It then uses that scale to work out the spare width per unit.
  ''' </summary>
  Private Sub GetMinScaleAndOuSpace(sys As TubingSystem, ByRef minScale As Double, ByRef ouSpace As Double)
    minScale = System.Double.MaxValue
    ' When ShowTopView is on, the floor drawing name is used instead of the system name, and the
    ' division's names are the fallback when the master's name is empty.
    Dim notation As Boolean = sys.Document.Properties.ShowTopView
    For Each ou In sys.OutdoorUnits
      ' A unit without a usable shape counts as scale 1, which limits the minimum to at most 1.
      Dim scale As Double = 1

      If ou IsNot Nothing AndAlso ou.Master IsNot Nothing Then
        Dim filename As String = ou.Master.CadNameSys
        If notation Then filename = ou.Master.CadNameFloor
        If filename.Length = 0 AndAlso ou.Master.Division IsNot Nothing Then
          filename = ou.Master.Division.CadNameSys
          If notation Then filename = ou.Master.Division.CadNameFloor
        End If
        If filename.Length > 0 Then
          Dim shape = _unitDxfManager.CreateUnitShapeFromFileName(filename, "DETAIL")
          If shape IsNot Nothing Then
            ' The scale is the tighter of the width and height ratios, so the whole shape fits
            ' inside the box.
            scale = Min(_outDoorUnitSize.Width / shape.RectRegion.Width, _outDoorUnitSize.Height / shape.RectRegion.Height)
          End If
        End If
      End If

      If minScale > scale Then minScale = scale
    Next

    Dim width As Double = 0

    For Each ou In sys.OutdoorUnits
      ' Units without a shape take the full box width, so they add no spare space.
      Dim oustep As Double = _outDoorUnitSize.Width

      If ou IsNot Nothing AndAlso ou.Master IsNot Nothing Then
        Dim filename As String = ou.Master.CadNameSys
        If notation Then filename = ou.Master.CadNameFloor
        If filename.Length = 0 AndAlso ou.Master.Division IsNot Nothing Then
          filename = ou.Master.Division.CadNameSys
          If notation Then filename = ou.Master.Division.CadNameFloor
        End If
        If filename.Length > 0 Then
          Dim shape = _unitDxfManager.CreateUnitShapeFromFileName(filename, "DETAIL")
          If shape IsNot Nothing Then
            shape.ChangeScale(shape.Pin, minScale, minScale)
            oustep = shape.Width
          End If
        End If
      End If
      width = width + oustep
    Next

    ' MaxValue remains only when there are no outdoor units, so 1 becomes the default scale.
    If minScale = System.Double.MaxValue Then minScale = 1

    If sys.OutdoorUnits.Count > 3 Then '２台以下（並びの制限あり）以上は大台数対応
      ouSpace = 0
    Else
      ' The spare space is the average unused box width per unit. For example, a box 300 wide with
      ' two units of scaled widths 250 and 200 gives (600 − 450) / 2 = 75. With more than three
      ' units the spare space is 0.
      ouSpace = (_outDoorUnitSize.Width * (sys.OutdoorUnits.Count) - width) / sys.OutdoorUnits.Count
    End If
  End Sub

End Class
