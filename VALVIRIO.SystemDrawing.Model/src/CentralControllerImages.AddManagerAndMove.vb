' Places new controller images on the drawing and shifts existing images sideways or downward to
' make room for them. drawAddManager and drawAddNetRelayInterface each work out a pin from images
' already in the collection. Each pastes through ActionMouseUpPaste and links the result with
' parentChild_ConnectAdd; drawAddManager then calls drawAddAttachedObject to chain the manager's
' OutObj2 and OutObj1 below it. The Move methods rewrite ImageShape.Pin on selected items and
' refresh each moved shape; the group and interface moves end with clearComments. Positions follow
' a 200-unit grid, the canvas spans CanvasBlockCount_X/Y times 200, and _tubingSystem and
' _interfaceHorizonX are shared state.
Option Strict Off
Option Explicit On

Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Imports VALVIRIO.Win.Drawing
Imports VALVIRIO.Win.MultiFileHandler
Imports ST.Common
Imports C1.Win.C1FlexGrid

Partial Public Class CentralControllerImages
    Inherits SpgDocumentCountKeyCollectionBase(Of CentralControllerImages, CentralControllerImage)

    ''' <summary>
    ''' Adds a controller under the topmost image of parentGroupKey, in that image's column, with
    ''' its height taken from a neighbour found among the group's images. Nothing changes and
    ''' Nothing is returned when the group has no topmost image. pastePoint and sdoShapeDrop are not
    ''' read here.
    ''' </summary>
    Private Function drawAddManager(ByVal parentGroupKey As Integer, ByVal pastePoint As SdoPoint, ByVal activeActionShapes As SdoShapeCollection, ByVal fixedCentralController As FixedCentralController, ByVal sdoShapeDrop As SdoShape) As CentralControllerImage
        Dim centralControllerImage As CentralControllerImage = Nothing

        '親基準で親と同じグループキー
        Dim parentItem As CentralControllerImage = SearchParentMost(parentGroupKey)
        ' When SearchParentMost finds no topmost image, no row is inserted and nothing is pasted,
        ' so the result stays Nothing.
        If parentItem Is Nothing Then
            '親なしの場合は追加できない

        Else
            Dim drawControllerImage As Boolean = True
            ' A PC-category controller turns off drawControllerImage, and that switches which
            ' neighbour search runs in the PC branch below.
            If fixedCentralController.Category = FixedCentralControllerCategory.PC Then
                drawControllerImage = False '新規生成した場合，PC紐付かないので，描画しない
            End If

            '描画追加分のマージンをあける
            Me.MoveObjectAddRow(_tubingSystem.CanvasBlockCount_Y * 200, 200)  '縦を全下ずらし


            '同列範囲で，縦線の上下両方を検索する
            Dim upController As CentralControllerImage = Nothing  '縦線 上
            ' The two neighbours found below are handed to parentChild_ConnectAdd as the new
            ' image's upper and lower links. When both are set, upController's Y is the one used
            ' for placement.
            Dim downController As CentralControllerImage = Nothing '縦線 下

            'データ構造の関係（下位を上位に所属させる形になっているため，下→上にすることはできない）
            '下に新規manager追加する場合は，上にan系で追加されたコントローラをupController（上は描画確定位置）に検索
            'プロジェクト自体で浮遊群がある場合は，上の浮遊群がdrawControllerImage=Falseにて敷居を超えていくためforeign系の浮遊群を
            'Noneの場合，自身位置から上にスライドする1つ下の子供(g)をdownControllerとする
            '通信配線接続のスライドで，スライドしたmanagerの子要素が通信なので，最大1つ下に居る

            Dim sc_itemList As IEnumerable(Of CentralControllerImage) = Me.Where(Function(item) item.GroupKey = parentGroupKey AndAlso (item.Master.Category = FixedCentralControllerCategory.PC))

            ' The group already holds PC-category images. For a non-PC add, the interface with the
            ' largest Y becomes the lower neighbour, or, if the group has no interface, the PC
            ' with the largest Y becomes the upper one. For a PC add, the PC with the smallest Y
            ' becomes the lower neighbour.
            If sc_itemList.Any = True Then '自身超え対象が最も上にいるフラグ（itfh I/Fグループ配下=1n-接続の場合に新規マネージャ化するケース想定 この場合は親が自身同士の最上位の位置）
                Dim interfaceList As IEnumerable(Of CentralControllerImage) = Me.Where(Function(item) item.GroupKey = parentGroupKey AndAlso item.Master.Category = FixedCentralControllerCategory.Interface)
                If drawControllerImage = True Then
                    downController = interfaceList.OrderByDescending(Function(item) item.ImageShape.Pin.Y).FirstOrDefault
                    If downController Is Nothing Then
                        upController = sc_itemList.OrderByDescending(Function(item) item.ImageShape.Pin.Y).FirstOrDefault
                    End If
                Else
                    downController = sc_itemList.OrderBy(Function(item) item.ImageShape.Pin.Y).FirstOrDefault
                End If
            Else
                ' Without PCs the code looks for managers, either by master category or by
                ' IsManager. LINQ OrderBy is a stable sort, so the later OrderBy by X is the
                ' primary key and the earlier descending Y order only breaks ties: the pick is the
                ' leftmost manager, with the largest Y among equal X.
                Dim interface_itemList As IEnumerable(Of CentralControllerImage) = Me.Where(Function(item) item.GroupKey = parentGroupKey AndAlso (item.Master.Category = FixedCentralControllerCategory.Manager OrElse item.IsManager))
                If interface_itemList.Any = True Then
                    '自身があり，かつ anがある場合 
                    upController = interface_itemList.OrderByDescending(Function(item) item.ImageShape.Pin.Y).OrderBy(Function(item) item.ImageShape.Pin.X).FirstOrDefault
                Else
                    'ある場合 itfh・it
                    Dim itfh_itList As IEnumerable(Of CentralControllerImage) = Me.Where(Function(item) item.GroupKey = parentGroupKey AndAlso (item.Master.Category = FixedCentralControllerCategory.Interface OrElse item.Master.Category = FixedCentralControllerCategory.CommandCommonSelectId OrElse item.IsCommandSelectId OrElse item.IsInterface))
                    ' With neither PCs nor managers, an interface or command-select image becomes
                    ' the lower neighbour. Because of the stable re-sort, this is the smallest X,
                    ' with ties going to the smallest Y.
                    If itfh_itList.Any = True Then
                        '自身のi/Fグループにすでに一つ配下いる場合, iftにfrcでぶら下がっている子IDのうち一番下の位置(ない場合は再帰的に上に検索)
                        downController = itfh_itList.OrderBy(Function(item) item.ImageShape.Pin.Y).OrderBy(Function(item) item.ImageShape.Pin.X).FirstOrDefault
                    End If
                End If
            End If

            ' The new image always takes the parent's column, so the scans below probe only that
            ' X.
            Dim horizon As Double = parentItem.ImageShape.Pin.X

            ' Stays 0 when no neighbour was found above, so the scans start from the top of the
            ' canvas.
            Dim vertical As Double = 0

            If upController IsNot Nothing Then
                vertical = upController.ImageShape.Pin.Y
            Else
                If downController IsNot Nothing Then
                    vertical = downController.ImageShape.Pin.Y
                End If
            End If

            'updownControllerがNothing(できれば行わない)の場合に縦線なし（水平線のみ）で描画する
            If upController Is Nothing Then
                ' Walks upward in 200 steps at the parent's column until it finds an image. For
                ' vertical 1000 it probes 800, 600, 400, 200 and 0; for vertical 0 the start is
                ' -200, which is already past the end, so the loop runs zero times.
                For i As Double = (vertical - 200) To 0 Step -200
                    upController = Me.SearchControllerSdoPoint(New SdoPoint(horizon, i))
                    If upController IsNot Nothing Then
                        Exit For
                    End If
                Next
            End If
            If downController Is Nothing Then
                ' Walks downward in 200 steps as far as the canvas bottom. With CanvasBlockCount_Y
                ' 10 and vertical 600, it probes 800 through 2000.
                For i As Double = (vertical + 200) To _tubingSystem.CanvasBlockCount_Y * 200 Step 200
                    downController = Me.SearchControllerSdoPoint(New SdoPoint(horizon, i))
                    If downController IsNot Nothing Then
                        Exit For
                    End If
                Next
            End If

            '貼り付け用ワイヤタイプの取得（通常ではshapeから判定，非通常ではworksheet_drop対象のshapeから判定(＝Ｔ字配線のコピーとなる)
            Dim pasteSdoShapeCollection As New SdoShapeCollection(_tubingSystem.SdoPage)
            pasteSdoShapeCollection.Clear()
            ' The new collection is replaced by the caller's activeActionShapes reference, so both
            ' the wire-type lookup and the paste work on the caller's shapes.
            pasteSdoShapeCollection = activeActionShapes
            ' Here the flag is False; the attached-object pastes pass True for shapes built from a
            ' master.
            Dim wireType As ControlWireTypeKeys = Me.getWireType(pasteSdoShapeCollection, False)
            ' The paste point is the parent's X combined with the chosen neighbour's Y, or with 0
            ' when no neighbour was found.
            Dim pastctondPoint As SdoPoint = New SdoPoint(horizon, vertical)

            '貼り付け
            centralControllerImage = Me.ActionMouseUpPaste(Me._tubingSystem.SdoPage, pastctondPoint, pasteSdoShapeCollection, parentGroupKey, fixedCentralController, wireType)

            ' Either neighbour may be Nothing; the new image is linked between whatever was found.
            Me.parentChild_ConnectAdd(centralControllerImage, upController, downController, True)

            'managerの場合に，控えのcwが有れば追加で描画を行う
            Me.drawAddAttachedObject(parentGroupKey, centralControllerImage, downController)


        End If

        ' Nothing when the group had no topmost image, otherwise the pasted manager image.
        Return centralControllerImage

    End Function

    ''' <summary>
    ''' パラメータのC/Wの内，Managerならば 　controller_out1 , 2 を取得し、shape,Ui（ft)を求め、配置する
    ''' </summary>
    ''' <param name="parentGroupKey"></param>
    ''' <param name="manager"></param>
    ''' <remarks></remarks>
    Private Sub drawAddAttachedObject(parentGroupKey As Integer, ByRef manager As CentralControllerImage, childItem As CentralControllerImage)
        '（drawAddManagerを通る場合は子要素が必ずmanagerと枝IDであることが保証されるため，子要素はNothing or 枝ManagerのみとなりCW配置されない
        Dim showChildFlg As Boolean = True
        ' The flag is cleared when there is no child, or when the child is a manager whose
        ' category is not PC.
        If childItem Is Nothing OrElse (childItem.IsManager AndAlso childItem.Master.Category <> FixedCentralControllerCategory.PC) Then
            showChildFlg = False
        End If

        ' The block runs when there is no child, or when the child is shown. It is skipped only
        ' when the child is a manager of non-PC category.
        If childItem Is Nothing OrElse showChildFlg = True Then
            'D7000　additemの場合にaddattachedobjectはコントローラまたは，バーコントローラの(停止中)PCのあた可能性有り，
            'PCの場合はm_drawingImageMemberに相当する物がないためEndSubとなっている
            '但し，一番下の要素に配置されている場合（向かう先がmanagerで一番下 + csv貼り付け, csv再現メニュー, unlink, ctrlc＋v)時はチェック必要
            Dim xSdoShapeCollection As New SdoShapeCollection(_tubingSystem.SdoPage)
            Dim pasteObj As FixedCentralController = Nothing
            Dim drawingBaseItem As CentralControllerImage = manager
            ' The attached outputs share one column: the manager's X, or 200 to its left when a
            ' shown child sits below.
            Dim pastePointX As Double = manager.ImageShape.Pin.X
            If showChildFlg = True Then
                pastePointX = pastePointX - 200
            End If
            Dim pasteWireType As ControlWireTypeKeys

            ' OutObj2 is pasted before OutObj1, and drawingBaseItem advances after each paste.
            ' This gives the chain manager, then OutObj2, then OutObj1; when OutObj2 is absent,
            ' OutObj1 links directly to the manager.
            If manager.Master.OutObj2 IsNot Nothing Then
                xSdoShapeCollection.Clear()
                xSdoShapeCollection = getControllerShape(manager.Master.OutObj2)
                pasteWireType = Me.getWireType(xSdoShapeCollection, True)
                pasteObj = manager.Master.OutObj2
                ' Each output's Y comes from getSdoPointY by that output's key, not from the
                ' manager's own position.
                Dim pastePointY As Double = Me.getSdoPointY(manager.Master.OutObj2.Key)

                Dim insertedItem As CentralControllerImage = Me.ActionMouseUpPaste(Me._tubingSystem.SdoPage, New SdoPoint(pastePointX, pastePointY), xSdoShapeCollection, parentGroupKey, pasteObj, pasteWireType)
                ' The inserted output is linked under the current base with no lower neighbour.
                Me.parentChild_ConnectAdd(insertedItem, drawingBaseItem, Nothing, True)
                drawingBaseItem = insertedItem

            End If

            If manager.Master.OutObj1 IsNot Nothing Then
                xSdoShapeCollection.Clear()
                xSdoShapeCollection = getControllerShape(manager.Master.OutObj1)
                pasteWireType = Me.getWireType(xSdoShapeCollection, True)
                pasteObj = manager.Master.OutObj1
                Dim pastePointY As Double = Me.getSdoPointY(manager.Master.OutObj1.Key)

                Dim insertedItem As CentralControllerImage = Me.ActionMouseUpPaste(Me._tubingSystem.SdoPage, New SdoPoint(pastePointX, pastePointY), xSdoShapeCollection, parentGroupKey, pasteObj, pasteWireType)
                Me.parentChild_ConnectAdd(insertedItem, drawingBaseItem, Nothing, True)
                drawingBaseItem = insertedItem

            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a net relay interface to the right of the leftmost image of parentGroupKey, or, if that
    ''' group is empty, in the column of a group 0 image. The add is refused when that left image is
    ''' a manager with a child of another kind. pastePoint is not read here.
    ''' </summary>
    Private Function drawAddNetRelayInterface(ByVal parentGroupKey As Integer, ByVal pastePoint As SdoPoint, ByVal activeActionShapes As SdoShapeCollection, ByVal fixedCentralController As FixedCentralController, ByVal sdoShapeDrop As SdoShape) As CentralControllerImage
        Dim centralControllerImage As CentralControllerImage = Nothing

        ' The condition is the constant True, so the body always runs.
        If True Then
            '全上に新規追加

            Dim pin As SdoPoint
            Dim xSdoShapeCollection As New SdoShapeCollection(_tubingSystem.SdoPage)
            Dim parentGroupKey2 = parentGroupKey
            Dim wireType As ControlWireTypeKeys
            Dim horizon As Double = sdoShapeDrop.Pin.X
            ' The starting height comes from the new controller's key and is overridden below when
            ' relay interfaces already exist.
            Dim vertical As Double = getSdoPointY(fixedCentralController.Key)  '自分の上方に新規manager追加のため

            ' When any net relay interface exists, the new one takes the smallest Y among them, so
            ' it lines up with the existing relay row.
            Dim tempItems As IEnumerable(Of CentralControllerImage) = Me.Where(Function(item) item.IsNetRelayInterface = True)
            If tempItems.Any Then
                '全体から一番上を見つけ，一つ上に配置するための縦幅に補正（後工程の下部COMのスライドをするかを判定するため）
                vertical = tempItems.Min(Function(item) item.ImageShape.Pin.Y)
            End If

            xSdoShapeCollection.Clear()
            xSdoShapeCollection = activeActionShapes
            wireType = Me.getWireType(xSdoShapeCollection, False)

            Dim leftItem As CentralControllerImage = Nothing
            '追加予定のN/Rの左にある横並びいいぇふぇぇすの有無を調べ，存在する場合は，その中で一番左にある横並びいいぇふぇぇすを左要素コマンドとする
            tempItems = Me.Where(Function(item As CentralControllerImage)
                                     Return item.GroupKey = parentGroupKey2
                                 End Function)
            ' leftItem is the image of the same group with the smallest X, and the new image goes
            ' one 200 step to its right; for example, a left X of 1400 gives a horizon of 1600.
            leftItem = tempItems.OrderBy(Function(item As CentralControllerImage)
                                             Return item.ImageShape.Pin.X
                                         End Function).FirstOrDefault
            If leftItem IsNot Nothing Then
                horizon = leftItem.ImageShape.Pin.X + 200
            Else
                '上記が無い場合，
                tempItems = Me.Where(Function(item As CentralControllerImage)
                                         Return item.GroupKey = 0
                                     End Function)
                ' The later OrderByDescending is the primary key, so the pick is the group 0 image
                ' with the largest Y, with the smallest X breaking ties. The new image then takes
                ' that image's X with no 200 offset.
                leftItem = tempItems.OrderBy(Function(item As CentralControllerImage)
                                                 Return item.ImageShape.Pin.X
                                             End Function).OrderByDescending(Function(item As CentralControllerImage)
                                                                                 Return item.ImageShape.Pin.Y
                                                                             End Function).FirstOrDefault
                If leftItem IsNot Nothing Then
                    horizon = leftItem.ImageShape.Pin.X
                End If
            End If


            ' With neither a same-group image nor a group 0 image there is no anchor, so nothing
            ' is pasted or moved and Nothing is returned.
            If leftItem Is Nothing Then
                Return centralControllerImage
            Else

                ' Returns True only for a manager that has at least one child that is not a PC,
                ' hub switch, schedule timer or interface. Children are checked from the last key
                ' back.
                Dim powerStartDownCw = Function(controllerItem As CentralControllerImage) As Boolean
                                           If controllerItem.IsManager = True Then

                                               Dim ccctl As CentralControllerImage
                                               For i As Integer = controllerItem.ChildKeys.Count - 1 To 0 Step -1
                                                   ccctl = Me.SearchControllerKey(controllerItem.ChildKeys.Item(i))
                                                   If ccctl.IsPC = False AndAlso ccctl.IsHubSwitch = False AndAlso ccctl.IsScheduleTimer = False AndAlso ccctl.IsInterface = False Then
                                                       Return True
                                                   End If
                                               Next
                                           End If
                                           Return False
                                       End Function

                ' Such a manager refuses the add, and the method returns Nothing before any image
                ' has moved.
                If powerStartDownCw(leftItem) = True Then
                    ' D11000-1枝数11の場合に，追加およそstも不可とする．（左要素で及んでいる箇所で最も下部に；中継マネージャを追加する場合）
                    Return centralControllerImage
                End If

                '左要素の下部に枝がある場合は左に配置しなおす
                If leftItem IsNot Nothing AndAlso leftItem.IsManager = True AndAlso leftItem.ChildKeys.Count > 0 Then
                    ' By this point every child of a manager leftItem is a PC, hub switch,
                    ' schedule timer or interface. The PC and hub switch children are shifted 200
                    ' to the left, and MoveHorizon's default moveChild of True is passed along to
                    ' moveObject.
                    For Each itemKey As Integer In leftItem.ChildKeys
                        Dim testItem As CentralControllerImage = Me.SearchControllerKey(itemKey)
                        If testItem IsNot Nothing Then
                            If testItem.IsHubSwitch OrElse testItem.IsPC Then
                                Me.MoveHorizon(testItem.Key, -200)
                            End If
                        End If
                    Next
                End If


                pin = New SdoPoint(horizon, vertical)
                ' The paste uses the caller's activeActionShapes and the wire type read from them.
                centralControllerImage = Me.ActionMouseUpPaste(Me._tubingSystem.SdoPage, pin, xSdoShapeCollection, parentGroupKey2, fixedCentralController, wireType)

                ' The left image becomes the upper link of the new interface; no lower link is
                ' set.
                Me.parentChild_ConnectAdd(centralControllerImage, leftItem, Nothing, True)
            End If
        End If

        Return centralControllerImage
    End Function

    ''' <summary>
    ''' Moves every image of groupKey by pinToX minus pinFromX. When moveOtherGroup is True, it also
    ''' moves other images whose X lies strictly between pinFromX and displacementX, by a fixed 600
    ''' per group image against the move direction. On a leftward move it then re-anchors the groups
    ''' whose line setting points at groupKey.
    ''' </summary>
    Public Sub MoveHorizonGroup(groupKey As Integer, pinFromX As Double, pinToX As Double, groupImageCount As Integer, Optional moveInterfaceHorizon As Boolean = False, Optional moveOtherGroup As Boolean = True)
        Dim moveLength As Double = pinToX - pinFromX
        Dim displacementX As Double = pinToX

        'displacementXは対象群の最終の位置からN/Rの幅を追加した位置とする，displacementXは実際にその座標にあるオブジェクトが移動対象であるかを確認するために用いる、なお
        'displacementXは結果の移動量を移動させる対象でもない，1つ右にある場合の移動をするのはdisplacementX追加分ではなく，他から見て右にあるものである
        'つまり，同じ線にいてはいけない，displacementXは+-300としているのは，グループ単位での移動を基本とし，ある程度の幅を持たせて検知しあるが，追加する群のサイズが大きく緩衝帯設定の300では足りない場合には誤検知することがあるという問題を残している
        '例）6の枝ID内に19ID群を内包した中継マネージャをいきなり捻り込ませたい場合にN/Rの位置があまり大きな値では無い場合にうまく追加できない場合がり，それぞれ8の枝が対象の移動量800に対して，5000のN/Rをいきなり移動しようとする（このケースの辻褄合わせは横倒れチェックで対応する）
        If pinFromX < pinToX Then
            ' The band for other groups reaches 300 beyond the target. For a move from 1000 to
            ' 1600, other images with X strictly between 1000 and 1900 are moved.
            displacementX = displacementX + 300
        Else
            displacementX = displacementX - 300
        End If
        ' With groupImageCount 2 this is 1200, negated to -1200 for a rightward move; a leftward
        ' move shifts the band's images by +1200.
        Dim moveGroupHorizon As Double = 600 * (groupImageCount) '追加するグループの移動量を計算して，対象のグループの移動をます行い，続けて他の要素の移動を基本群に連なる系列の移動をした場合でも列が重なり合わないようにする（他グループの移動も対象で追加時のN/Rの移動で連窓数の補正がかかっていない部分は問題となっていて，無理やり補正を行うたびにもぐら叩きの状態になっていて辻褄合わせで対応きずにいる）
        If moveLength > 0 Then
            moveGroupHorizon = moveGroupHorizon * (-1)
        End If

        For Each item As CentralControllerImage In Me
            If item.GroupKey = groupKey Then
                ' With moveInterfaceHorizon False, images that lie on the interface horizon keep
                ' their X even inside the moved group.
                If moveInterfaceHorizon = True Then
                    '対象のGroupKeyをすべて移動する, moveInterfaceHorizon＝falseならば，対象のGroupKey内の対象のhorizon項目を除いて移動する
                    item.ImageShape.Pin = New SdoPoint(item.ImageShape.Pin.X + moveLength, item.ImageShape.Pin.Y)
                    item.ImageShape.Refresh()
                Else
                    If item.IsInterfaceDrawHorizon = False Then
                        item.ImageShape.Pin = New SdoPoint(item.ImageShape.Pin.X + moveLength, item.ImageShape.Pin.Y)
                        item.ImageShape.Refresh()
                    End If
                End If
            ElseIf moveOtherGroup = True AndAlso ((pinFromX < item.ImageShape.Pin.X AndAlso item.ImageShape.Pin.X < displacementX) OrElse (displacementX < item.ImageShape.Pin.X AndAlso item.ImageShape.Pin.X < pinFromX)) Then
                '取り除きなら，移動後の位置よりも対象のgroupには入っていないIDを細かく判定し、取り除きなら，対象より右にある，ものを取り除く，追加なら，移動後の位置より右にあるならば
                '対象の覗くグループであった場合には
                If moveInterfaceHorizon = True Then
                    '対象のGroupKeyをすべて移動する, moveInterfaceHorizon＝falseならば，対象のGroupKey内の対象のhorizon項目を除いて移動する
                    item.ImageShape.Pin = New SdoPoint(item.ImageShape.Pin.X + moveGroupHorizon, item.ImageShape.Pin.Y)
                    item.ImageShape.Refresh()
                Else
                    If item.IsInterfaceDrawHorizon = False Then  'interfaceを除いて
                        item.ImageShape.Pin = New SdoPoint(item.ImageShape.Pin.X + moveGroupHorizon, item.ImageShape.Pin.Y)
                        item.ImageShape.Refresh()
                    End If
                End If
            End If
        Next

        '取り除く場合前を後ろに繋げる
        If pinFromX > pinToX Then
            ' On a leftward move, each image whose GroupKeyLineSetting equals groupKey pulls the
            ' topmost image of its own group to 100 left of pinToX, but only when that image is at
            ' or right of pinToX. For example, X 1400 and pinToX 1000 give a move of -400 - 100 =
            ' -500, landing at 900.
            For Each item As CentralControllerImage In Me
                If item.GroupKeyLineSetting.HasValue = True Then
                    If item.GroupKeyLineSetting.HasValue Then
                        If item.GroupKeyLineSetting.Value = groupKey Then
                            'この時点でpinToXは，浮上り事象は起きていないので，最上部直下へのスライドのロジックのままでよい^^
                            Dim pinToX_ParentMostGroupKey As Integer = item.GroupKey
                            Dim itemPinToXParentMost As CentralControllerImage = Me.SearchParentMost(pinToX_ParentMostGroupKey)
                            If itemPinToXParentMost.ImageShape.Pin.X >= pinToX Then
                                ' moveObject gets the vertical move 0, moveChild True and groupKey
                                ' as its last argument.
                                moveObject(itemPinToXParentMost.Key, ((itemPinToXParentMost.ImageShape.Pin.X - pinToX) * (-1)) - 100, 0, True, False, groupKey)
                                '処理終了後，表示座標の最左部直下に配置した位置座標で2行後にスライドを行うため，item対象のグループキーラインセッティングは，書き換え
                                item.GroupKeyLineSetting = pinToX_ParentMostGroupKey
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' The comment shapes are cleared after every shift, whether or not an image moved.
        Me.clearComments()
    End Sub

    ''' <summary>
    ''' Moves a dropped thumbnail's group so that its topmost image lands on getThumbnailBaseX of
    ''' the group's MinX, and shifts other images inside a band by +600. Unlike MoveHorizonGroup,
    ''' the group's offset is measured from the thumbnail base, not from pinToX minus pinFromX.
    ''' </summary>
    Public Sub MoveHorizonGroupMerged(movedGroupThunmnail As ThumbnailImage, pinFromX As Double, pinToX As Double, groupImageCount As Integer, Optional moveInterfaceHorizon As Boolean = False)
        Dim moveLength As Double = pinToX - pinFromX
        'displacementXは対象群の最終の位置からN/Rの幅を追加した位置とする，displacementXは実際にその座標にあるオブジェクトが移動対象であるかを確認するために用いる、なお
        'displacementXは結果の移動量を移動させる対象でもない，1つ右にある場合の移動をするのはdisplacementX追加分ではなく，他から見て右にあるものである
        'つまり，同じ線にいてはいけない，displacementXは+-300としているのは，グループ単位での移動を基本とし，ある程度の幅を持たせて検知しあるが，追加する群のサイズが大きく緩衝帯設定の300では足りない場合には誤検知することがあるという問題を残している
        '例）6の枝ID内に19ID群を内包した中継マネージャをいきなり捻り込ませたい場合にN/Rの位置があまり大きな値では無い場合にうまく追加できない場合がり，それぞれ8の枝が対象の移動量800に対して，5000のN/Rをいきなり移動しようとする（このケースの辻褄合わせは横倒れチェックで対応する）
        Dim displacementX As Double = CInt(Math.Ceiling(pinToX / 600)) * 600
        ' displacementX is pinToX rounded up to the next multiple of 600, for example 1300 gives
        ' 1800. On a leftward move it drops one step, to 1200, and never goes below 0.
        If pinFromX > pinToX Then
            displacementX = displacementX - 600
            If displacementX < 0 Then
                displacementX = 0
            End If
        End If

        Dim moveGroupHorizon As Double = 600 * (groupImageCount) '追加するグループの移動量を計算して，対象のグループの移動をます行い，続けて他の要素の移動を基本群に連なる系列の移動をした場合でも列が重なり合わないようにする（他グループの移動も対象で追加時のN/Rの移動で連窓数の補正がかかっていない部分は問題となっていて，無理やり補正を行うたびにもぐら叩きの状態になっていて辻褄合わせで対応きずにいる）
        If moveLength > 0 Then
            moveGroupHorizon = moveGroupHorizon * (-1)
        End If

        '移動量計算を行う
        '移動単位は，NRにより移動が直接指定されている群の移動量（NR量に満たない相対移動は損失してよい）を適用し，
        '他のグループ移動に関しては，直接指定される群の移動量の計算過程で得られる，移動が指定されている群のグループ内前位置，または後の位置の座標の相対移動量で移動を行う
        '数式では，N/R量は一般的には 追加または削除するサムネイルに含まれるサムネイル内コントローラの最大数であり，
        '（iftルートで行われる追加の場合の計算であり，itルート追加の場合には，移動発生単位が単独オブジェクトとなるところのみ相対移動量で行う）
        '更に，is_com_changeによる移動にはスライド量の傾斜を考慮していない（減衰して移動する）点で，移動の過程で以下の問題を有している
        '同一座標（自身座標を含み，縦線上の座標も同様）に他の座標から移動する座標が存在する場合（通信移動時を除く点に注意）に，その座標上にすでに描画されている座標に相対移動値である＋・－100の移動値を加えた座標に移動することを問題として有している
        '追加対象群(m_dragDropImageList)を中心として，左右にグループ移動の干渉が起こることから，群の移動量とグループ前の位置の自身座標の値で移動処理を行うことが適しているが，現在の実装では
        '計算を直すには煩雑過ぎ手遅いて，未解消である
        'また，現状においてはm_dragDropImageListを用いた指定座標群の単位は，既存の群を，すなわちすでに描画が済んでいる群に関して挿入行為を行う行為においては，
        'm_dragDropImageList列は既存の群とグループキーを同一群と変じることにより実現が出来るが，現状ではグループキーを指定する命令自体が存在しない
        ' 1.前座標の位置を基準に全体の移動位置量を設定し，2.NR，または，現在移動をした座標を基準に、
        Dim generarySlideThumbnail As CentralControllerImage = Nothing
        Dim sdoPointXMaker As Double = 0
        ' The offset is fixed at the first group item: the topmost image's X minus the thumbnail
        ' base. With a topmost X of 2400 and a base of 1800, every group item moves by -600.
        For Each item As CentralControllerImage In Me
            If item.GroupKey = movedGroupThunmnail.group.Key Then
                If generarySlideThumbnail Is Nothing Then
                    generarySlideThumbnail = Me.SearchParentMost(item.GroupKey)
                    sdoPointXMaker = Me.getThumbnailBaseX(movedGroupThunmnail.group.MinX)
                    '群の中，縦線上にある自身座標を基準位置を取得
                    sdoPointXMaker = generarySlideThumbnail.ImageShape.Pin.X - sdoPointXMaker
                End If
                'ここでは，NRは必要なく，一方向の移動量すなわち絶対的な座標である自身座標との差で逐次計算すればよい,2.では設定済み，上記１で群の左最上座標+ 移動量(サムネイル追加数 + ノードの移動) で移動を行うことが可能となる
                If moveInterfaceHorizon = True Then
                    '対象のGroupKeyをすべて移動する, moveInterfaceHorizon＝falseならば，対象のGroupKey内の対象のhorizon項目を除いて移動する
                    item.ImageShape.Pin = New SdoPoint(item.ImageShape.Pin.X - sdoPointXMaker, item.ImageShape.Pin.Y)
                    item.ImageShape.Refresh()
                Else
                    If item.IsInterfaceDrawHorizon = False Then
                        item.ImageShape.Pin = New SdoPoint(item.ImageShape.Pin.X - sdoPointXMaker, item.ImageShape.Pin.Y)
                        item.ImageShape.Refresh()
                    End If
                End If

            ElseIf (pinFromX < item.ImageShape.Pin.X AndAlso item.ImageShape.Pin.X < displacementX) OrElse (displacementX < item.ImageShape.Pin.X AndAlso item.ImageShape.Pin.X < pinFromX) Then
                '取り除きなら，移動後の位置よりも対象のgroupには入っていないIDを細かく判定し、取り除きなら，対象より右にある，ものを取り除く，追加なら，移動後の位置より右にあるならば
                '対象の覗くグループであった場合には
                If moveInterfaceHorizon = True Then
                    '対象のGroupKeyをすべて移動する, moveInterfaceHorizon＝falseならば，対象のGroupKey内の対象のhorizon項目を除いて移動する
                    item.ImageShape.Pin = New SdoPoint(item.ImageShape.Pin.X + 600, item.ImageShape.Pin.Y)
                    ' Other images inside the band always move by +600, whichever way the group
                    ' moved and whatever groupImageCount is.
                    item.ImageShape.Refresh()
                Else
                    If item.IsInterfaceDrawHorizon = False Then  'interfaceを除いて
                        item.ImageShape.Pin = New SdoPoint(item.ImageShape.Pin.X + 600, item.ImageShape.Pin.Y)
                        item.ImageShape.Refresh()
                    End If
                End If
            End If
        Next
        ' The comment shapes are cleared after the pass, as in MoveHorizonGroup.
        Me.clearComments()

    End Sub

    Public Sub MoveHorizon(ByVal key As Integer, ByVal moveLength As Double, Optional ByVal moveChild As Boolean = True)
        ' A horizontal-only wrapper over moveObject, with 0 vertical movement and False as the
        ' last flag; MoveVertical mirrors it for Y.
        Me.moveObject(key, moveLength, 0, moveChild, False)
    End Sub

    Public Sub MoveVertical(ByVal key As Integer, ByVal moveLength As Double, Optional ByVal moveChild As Boolean = True)
        Me.moveObject(key, 0, moveLength, moveChild, False)
    End Sub

    ''' <summary>
    ''' 待機座標より右にあるアイテムについて全てX軸を移動する
    ''' </summary>
    ''' <param name="baseX">待機座標</param>
    ''' <param name="moveLengthHorizon">移動距離</param>
    ''' <remarks></remarks>
    Public Sub MoveObjectAddColumn(ByVal baseX As Double, ByVal moveLengthHorizon As Double)
        ' The threshold point has Y 0, so only the X threshold selects which items
        ' moveObjectAddMargin shifts.
        Me.moveObjectAddMargin(New SdoPoint(baseX, 0), moveLengthHorizon, 0)
    End Sub

    ''' <summary>
    ''' 待機座標より下にあるアイテムについて全てY軸を移動する
    ''' </summary>
    ''' <param name="baseY">待機座標</param>
    ''' <param name="moveLengthVertical">移動距離</param>
    ''' <remarks></remarks>
    Public Sub MoveObjectAddRow(ByVal baseY As Double, ByVal moveLengthVertical As Double)
        ' The threshold point has X 0, so only the Y threshold counts; drawAddManager uses this
        ' with the canvas height to open room.
        Me.moveObjectAddMargin(New SdoPoint(0, baseY), 0, moveLengthVertical)
    End Sub

    ''' <summary>
    ''' Places the interface-horizon column at a fixed offset from baseRightPinX and widens the
    ''' canvas when the moved images run past its right edge. It does nothing when the column is
    ''' already at that X.
    ''' </summary>
    Public Sub MoveObjectInterfaceHorizonInitial(ByVal baseRightPinX As Double)

        ' The target is the base X plus 600 in all (300, 100 and 200); a base of 3000 gives 3600.
        Dim pinX As Double = baseRightPinX + 300 + 100
        pinX = pinX + 200

        If _interfaceHorizonX <> pinX Then
            ' The new X is stored even when no interface-horizon image exists; in that case
            ' nothing moves and the canvas stays unchanged.
            _interfaceHorizonX = pinX
            ' Begins at the canvas width, so the start is the smallest X among interface-horizon
            ' images when any lies left of that width.
            Dim moveLengthStartX As Integer = Me._tubingSystem.CanvasBlockCount_X * 200
            For Each item As CentralControllerImage In Me
                If item.IsInterfaceDrawHorizon = True AndAlso moveLengthStartX > item.ImageShape.Pin.X Then
                    moveLengthStartX = item.ImageShape.Pin.X
                End If
            Next
            Dim isBaseLinePositionChange As Boolean = False
            ' Every interface-horizon image moves by the same amount, so the leftmost one lands on
            ' pinX and the spacing between them is kept.
            Dim moveLength As Double = pinX - moveLengthStartX
            ' Starts at the canvas width, so it only grows when a moved image ends right of the
            ' current edge.
            Dim baseLinePosition As Double = Me._tubingSystem.CanvasBlockCount_X * 200
            For Each item As CentralControllerImage In Me
                If item.IsInterfaceDrawHorizon = True Then
                    item.ImageShape.Pin = New SdoPoint(item.ImageShape.Pin.X + moveLength, item.ImageShape.Pin.Y)
                    item.ImageShape.Refresh()
                    If baseLinePosition < item.ImageShape.Pin.X Then
                        baseLinePosition = item.ImageShape.Pin.X
                    End If
                    isBaseLinePositionChange = True
                End If
            Next
            Me.clearComments()
            If isBaseLinePositionChange = True Then
                ' Converts the rightmost X into 200-wide blocks. An X of 4150 gives 21, so a
                ' 20-block canvas grows to 21 and the page is redrawn.
                Dim cx As Integer = CInt(Math.Ceiling(baseLinePosition / 200))
                If Me._tubingSystem.CanvasBlockCount_X < cx Then
                    Me._tubingSystem.CanvasBlockCount_X = cx
                    Me._tubingSystem.RefreshDrawArea(Nothing)
                    Me._tubingSystem.SdoPage.Shapes.RefreshAll()
                End If
            End If
        End If

    End Sub


End Class
