' Walks the tubing graph of the owning tubing system from a given part to total the capacity of
' the indoor units downstream, total the tube length up to the top, total the tube length up to
' the nearest branch point, or find the nearest upstream unit or accessory. Each walk reads
' GetObjectType, casts to the matching part type and recurses into OutItems or InItems. One
' visited list is threaded through all recursive calls, so a recorded part is not walked past
' again and loops in the graph end. Branches with no shape and no outdoor-unit connection are
' crossed through the riser that Me._tubingSystem.Risers.SearchRiserFromBranch finds. Riser tubes
' are scaled by _tubingSystem.EquivalentLengthRatio when equivalent lengths are asked for.
Imports Belnedex.ExBook.EC.Advanced.Utilities

Imports VALVIRIO.SystemDrawing.Utility

Partial Public Class TubingSystemConnection

#Region "Length"

#Region "Capacity"



  ''' <summary>
  ''' 指定オブジェクトから下流のすべての室内機能力の合計値を取得する
  ''' </summary>
  ''' <param name="startObj">起点となるオブジェクト</param>
  ''' <param name="GetKind">取得する能力種類</param>
  ''' <param name="clhtKey">取得する冷暖キー（冷房・暖房・冷房時暖房能力、暖房時暖房能力）</param>
  ''' <param name="checkedList">処理済みリスト</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetBottomConnectedIndoorUnitsCapacity(ByVal startObj As Object, Optional ByVal GetKind As CapacityKinds = CapacityKinds.ByHorsePower, Optional ByVal clhtKey As CoolHeatKeys = CoolHeatKeys.冷房, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As Double

    ' The function name also serves as the result variable: each += below adds to it, and the
    ' forms with arguments are recursive calls.
    GetBottomConnectedIndoorUnitsCapacity = 0

    ' The list is created once at the top call, and the same instance is passed to every recursive
    ' call, so all paths share it. It is keyed by part type and then by Key, so keys need only be
    ' unique within one type.
    If checkedList Is Nothing Then checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))

    Dim otype = GetObjectType(startObj)

    ' Types not listed here add 0, and so does an indoor unit without a Master.
    Select Case otype
      Case ObjectTypeKeys.室外機
        With CType(startObj, OutdoorUnit)
          ' An outdoor unit with no OutItems adds 0. Only the first outgoing item is followed, so
          ' the unit is treated as having a single outlet.
          If .OutItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            ' The unit is recorded before recursing, so a loop that comes back to it does not
            ' count its downstream units a second time.
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              GetBottomConnectedIndoorUnitsCapacity += GetBottomConnectedIndoorUnitsCapacity(.OutItems.Item(0), GetKind, clhtKey, checkedList)
            End If
          End If
        End With

      ' A tube likewise passes the walk on through its first outgoing item only.
      Case ObjectTypeKeys.配管
        With CType(startObj, Tube)
          If .OutItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              GetBottomConnectedIndoorUnitsCapacity += GetBottomConnectedIndoorUnitsCapacity(.OutItems.Item(0), GetKind, clhtKey, checkedList)
            End If
          End If
        End With

      Case ObjectTypeKeys.分岐菅
        With CType(startObj, Branch)
          ' Unlike the cases that check OutItems first, the branch is recorded even when it has no
          ' outlets, because it may still be crossed through its riser.
          If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
          If checkedList(otype).Contains(.Key) = False Then
            checkedList(otype).Add(.Key)

            ' With no shape and no outdoor-unit connection, the branch's own outlets are not
            ' followed, and the riser found for its Key supplies the downstream side instead.
            If .Shape Is Nothing AndAlso .IsOuConnect = False Then

              '分岐出口が未配管で分岐前が立ち上がり管に繋がる場合 立ち上がり管の下流を辿る
              GetBottomConnectedIndoorUnitsCapacity += GetBottomConnectedIndoorUnitsCapacity(Me._tubingSystem.Risers.SearchRiserFromBranch(.Key), GetKind, clhtKey, checkedList)
            Else
              ' Sums every outlet. For example, outlets that lead to units of 5.6 and 2.8 kW give
              ' 8.4 with BykW.
              For Each o In .OutItems
                GetBottomConnectedIndoorUnitsCapacity += GetBottomConnectedIndoorUnitsCapacity(o, GetKind, clhtKey, checkedList)
              Next
            End If
          End If
        End With

      Case ObjectTypeKeys.ヘッダー
        With CType(startObj, HeaderJoint)
          If .OutItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              For Each o In .OutItems
                GetBottomConnectedIndoorUnitsCapacity += GetBottomConnectedIndoorUnitsCapacity(o, GetKind, clhtKey, checkedList)
              Next
            End If
          End If
        End With

      Case ObjectTypeKeys.電磁弁
        With CType(startObj, FlowSelector)
          If .OutItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              For Each o In .OutItems
                GetBottomConnectedIndoorUnitsCapacity += GetBottomConnectedIndoorUnitsCapacity(o, GetKind, clhtKey, checkedList)
              Next
            End If
          End If
        End With

      Case ObjectTypeKeys.シャットオフバルブ
        With CType(startObj, ShutoffValve)
          If .OutItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              For Each o In .OutItems
                GetBottomConnectedIndoorUnitsCapacity += GetBottomConnectedIndoorUnitsCapacity(o, GetKind, clhtKey, checkedList)
              Next
            End If
          End If
        End With

      Case ObjectTypeKeys.PMVキット
        With CType(startObj, PmvKit)
          ' PMV kits and risers are recorded without an OutItems check; with no outlets the loop
          ' adds nothing.
          If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
          If checkedList(otype).Contains(.Key) = False Then
            checkedList(otype).Add(.Key)

            For Each o In .OutItems
              GetBottomConnectedIndoorUnitsCapacity += GetBottomConnectedIndoorUnitsCapacity(o, GetKind, clhtKey, checkedList)
            Next
          End If
        End With

      Case ObjectTypeKeys.立ち管
        With CType(startObj, Riser)
          If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
          If checkedList(otype).Contains(.Key) = False Then
            checkedList(otype).Add(.Key)

            For Each o In .OutItems
              GetBottomConnectedIndoorUnitsCapacity += GetBottomConnectedIndoorUnitsCapacity(o, GetKind, clhtKey, checkedList)
            Next
          End If
        End With

      Case ObjectTypeKeys.室内機
        With CType(startObj, IndoorUnit)
          ' Indoor units are the leaves of this walk. They are not recorded in checkedList and do
          ' not recurse, so their capacity is added each time a path reaches them.
          If .Master IsNot Nothing Then
            '能力[kW/馬力]取得
            Select Case GetKind
              Case CapacityKinds.ByHorsePower
                GetBottomConnectedIndoorUnitsCapacity += Convert.ToDouble(.Master.CapacityCode)
              Case CapacityKinds.BykW, CapacityKinds.ByMaxkW
                ' For ESCO division units, the cooling capability stored on the unit itself is
                ' used for both kW kinds instead of the Master values.
                If .MasterDivision IsNot Nothing AndAlso .MasterDivision.TypeEnum = DivisionTypes.ESCO Then

                  'ESCOは能力設定無いままkW値設定してるから。。。
                  GetBottomConnectedIndoorUnitsCapacity += Convert.ToDouble(.CapabilityCooling)
                Else
                  ' ByMaxkW falls back to CoolCapacity when CoolCapacityMax is 0 or less. For
                  ' example, CoolCapacityMax 0 with CoolCapacity 4.5 adds 4.5.
                  If GetKind = CapacityKinds.ByMaxkW AndAlso .Master.CoolCapacityMax > 0 Then
                    '最大能力（最大能力がある場合）
                    GetBottomConnectedIndoorUnitsCapacity += Convert.ToDouble(.Master.CoolCapacityMax)
                  Else
                    GetBottomConnectedIndoorUnitsCapacity += Convert.ToDouble(.Master.CoolCapacity)
                  End If
                End If
              Case CapacityKinds.BySizeRank
                ' The rank is added as it is, so with BySizeRank the result is a sum of ranks.
                GetBottomConnectedIndoorUnitsCapacity += .Master.CapacityRank
            End Select
          End If
        End With

    End Select

  End Function

#End Region

  ''' <summary>
  ''' 指定オブジェクトから上流の終端までの配管の合計長さを取得する
  ''' </summary>
  ''' <param name="startObj">起点となるオブジェクト</param>
  ''' <param name="endObj">終点となるオブジェクト</param>
  ''' <param name="equivalent">等価長さを取得する場合、True</param>
  ''' <param name="checkedList">処理済みリスト</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetTopConnectedTubeLength(ByVal startObj As Object, Optional ByVal endObj As Object = Nothing, Optional ByVal equivalent As Boolean = False, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As Decimal

    GetTopConnectedTubeLength = 0

    ' This is a reference check. Reaching endObj adds nothing, so endObj's own length is excluded
    ' and the walk stops there. With endObj left as Nothing, a real start object never matches,
    ' and the walk runs to the top.
    If startObj Is endObj Then Exit Function

    If checkedList Is Nothing Then checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))

    Dim otype = GetObjectType(startObj)

    ' Outdoor units and unlisted types add 0, which ends the upward walk.
    Select Case otype
      Case ObjectTypeKeys.配管
        With CType(startObj, Tube)
          ' The tube's length is added before the visited check, so it counts even when the tube
          ' has no InItems or was already recorded.
          Dim length As Decimal = If(equivalent, .EquivalentLength, .Length)
          GetTopConnectedTubeLength += length

          If .InItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              GetTopConnectedTubeLength += GetTopConnectedTubeLength(.InItems.Item(0), endObj, equivalent, checkedList)
            End If
          End If
        End With

      Case ObjectTypeKeys.分岐菅
        With CType(startObj, Branch)
          ' A branch fed from more than one side keeps only the longest upstream path; for
          ' example, upstream lengths of 12.5 and 8.0 add 12.5. Because checkedList is shared,
          ' parts already reached through an earlier inlet are not walked again from a later one.
          If .InItems.Count > 1 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              Dim longLength As Decimal = 0
              For i = 0 To .InItems.Count - 1
                Dim length = GetTopConnectedTubeLength(.InItems.Item(i), endObj, equivalent, checkedList)

                If length > longLength Then longLength = length
              Next


              GetTopConnectedTubeLength += longLength
            End If
          ElseIf .InItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              ' With a single inlet, a shapeless branch with no outdoor-unit connection continues
              ' through its riser rather than through InItems(0).
              If .Shape Is Nothing AndAlso .IsOuConnect = False Then

                '分岐出口が未配管で分岐前が立ち上がり管に繋がる場合 立ち上がり管の上流を辿る
                GetTopConnectedTubeLength += GetTopConnectedTubeLength(Me._tubingSystem.Risers.SearchRiserFromBranch(.Key), endObj, equivalent, checkedList)
              Else
                GetTopConnectedTubeLength += GetTopConnectedTubeLength(.InItems.Item(0), endObj, equivalent, checkedList)
              End If
            End If
          End If
        End With

      Case ObjectTypeKeys.ヘッダー
        With CType(startObj, HeaderJoint)
          If .InItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              GetTopConnectedTubeLength += GetTopConnectedTubeLength(.InItems.Item(0), endObj, equivalent, checkedList)
            End If
          End If
        End With

      Case ObjectTypeKeys.電磁弁
        With CType(startObj, FlowSelector)
          If .InItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              GetTopConnectedTubeLength += GetTopConnectedTubeLength(.InItems.Item(0), endObj, equivalent, checkedList)
            End If
          End If
        End With

      Case ObjectTypeKeys.シャットオフバルブ
        With CType(startObj, ShutoffValve)
          If .InItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              GetTopConnectedTubeLength += GetTopConnectedTubeLength(.InItems.Item(0), endObj, equivalent, checkedList)
            End If
          End If
        End With

      Case ObjectTypeKeys.PMVキット
        With CType(startObj, PmvKit)
          If .InItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              GetTopConnectedTubeLength += GetTopConnectedTubeLength(.InItems.Item(0), endObj, equivalent, checkedList)
            End If
          End If
        End With

      Case ObjectTypeKeys.立ち管
        With CType(startObj, Riser)
          If .InItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              ' The upstream length is added first and then the riser's own tube. With equivalent
              ' set, that tube is scaled; for example, ratio 1.5 and length 4 add 6.
              GetTopConnectedTubeLength += GetTopConnectedTubeLength(.InItems.Item(0), endObj, equivalent, checkedList)

              If .Tube IsNot Nothing Then
                If equivalent Then
                  GetTopConnectedTubeLength += _tubingSystem.EquivalentLengthRatio * .Tube.Length
                Else
                  GetTopConnectedTubeLength += .Tube.Length
                End If

              End If
            End If
          End If
        End With

      Case ObjectTypeKeys.室内機
        With CType(startObj, IndoorUnit)
          If .InItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              ' dxKitLength stays 0 unless the unit is a DX kit that is a TCC multi unit or of
              ' DxType TCTC. In that case the farthest in-kit tube length is added on top of the
              ' upstream length.
              Dim dxKitLength As Decimal = 0
              If .IsDxKit Then
                '冷媒制御弁使用キットならキット内配管の影響も
                If .IsDxKitTccMultiUnit() OrElse .DxType = DxIFType.TCTC Then
                  dxKitLength = CDec(.GetDxKitTubeFarthestLength(equivalent, _tubingSystem.EquivalentLengthRatio))
                End If
              End If

              GetTopConnectedTubeLength += GetTopConnectedTubeLength(.InItems.Item(0), endObj, equivalent, checkedList) + dxKitLength
            End If
          End If
        End With

    End Select

  End Function

  ''' <summary>
  ''' 指定オブジェクトから最も近い分岐前までの配管の合計長さを取得する
  ''' </summary>
  ''' <param name="startObj">起点となるオブジェクト</param>
  ''' <param name="equivalent">等価長さを取得する場合、True</param>
  ''' <param name="checkedList">処理済みリスト</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetUpUntilBranchLength(ByVal startObj As Object, Optional ByVal equivalent As Boolean = False, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As Decimal

    ' Works like GetTopConnectedTubeLength, but a branch point ends the walk and adds nothing, so
    ' the result covers only the tubes between the start and that point.
    GetUpUntilBranchLength = 0

    If checkedList Is Nothing Then checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))

    Dim otype = GetObjectType(startObj)

    ' Header joints, outdoor units and unlisted types add 0 and end the walk.
    Select Case otype
      Case ObjectTypeKeys.配管
        With CType(startObj, Tube)
          Dim length As Decimal = If(equivalent, .EquivalentLength, .Length)
          GetUpUntilBranchLength += length

          If .InItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              GetUpUntilBranchLength += GetUpUntilBranchLength(.InItems.Item(0), equivalent, checkedList)
            End If
          End If
        End With

      Case ObjectTypeKeys.分岐菅
        ' A branch normally ends the walk. Only a shapeless branch with no outdoor-unit connection
        ' goes on through the riser found for its Key, and the branch itself is not recorded here.
        With CType(startObj, Branch)
          '円盤（Shape=Nothing）と円盤接続（IsOuConnect=True）の場合は最も近いのは立ち上がり管
          If .Shape Is Nothing AndAlso .IsOuConnect = False Then

            '分岐出口が未配管で分岐前が立ち上がり管に繋がる場合 立ち上がり管の上流を辿る
            GetUpUntilBranchLength += GetUpUntilBranchLength(Me._tubingSystem.Risers.SearchRiserFromBranch(.Key), equivalent, checkedList)
          End If
        End With

      Case ObjectTypeKeys.電磁弁
        With CType(startObj, FlowSelector)
          ' A flow selector whose Master is multi counts as a branch point. It is recorded but not
          ' walked past, so it adds 0.
          If .Master IsNot Nothing AndAlso .Master.IsMulti Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)
            End If
          ElseIf .InItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)
              GetUpUntilBranchLength += GetUpUntilBranchLength(.InItems.Item(0), equivalent, checkedList)
            End If
          End If
        End With

      Case ObjectTypeKeys.シャットオフバルブ
        With CType(startObj, ShutoffValve)
          If .InItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              GetUpUntilBranchLength += GetUpUntilBranchLength(.InItems.Item(0), equivalent, checkedList)
            End If
          End If
        End With

      Case ObjectTypeKeys.PMVキット
        With CType(startObj, PmvKit)
          If .InItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)

              GetUpUntilBranchLength += GetUpUntilBranchLength(.InItems.Item(0), equivalent, checkedList)
            End If
          End If
        End With

      Case ObjectTypeKeys.立ち管
        With CType(startObj, Riser)
          '立ち上がり管が分岐である場合処理しない
          If .IsBranch = False Then
            If .InItems.Count > 0 Then
              If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
              If checkedList(otype).Contains(.Key) = False Then
                checkedList(otype).Add(.Key)

                GetUpUntilBranchLength += GetUpUntilBranchLength(.InItems.Item(0), equivalent, checkedList)

                If .Tube IsNot Nothing Then
                  If equivalent Then
                    GetUpUntilBranchLength += _tubingSystem.EquivalentLengthRatio * .Tube.Length
                  Else
                    GetUpUntilBranchLength += .Tube.Length
                  End If

                End If
              End If
            End If
          End If

        End With

      Case ObjectTypeKeys.室内機
        With CType(startObj, IndoorUnit)
          If .InItems.Count > 0 Then
            If checkedList.ContainsKey(otype) = False Then checkedList.Add(otype, New List(Of Integer))
            If checkedList(otype).Contains(.Key) = False Then
              checkedList(otype).Add(.Key)
              If .IsDxKit Then
                '冷媒制御弁使用キットならキット内配管の影響も
                '2015/03/16 追加。
                '冷媒制御弁使用&TCTC-Rならキット内配管の影響も
                '機能追加前はDxタイプ問わず影響を与えていたが、
                '追加計算は仕様通ったDxタイプのみ処理するように仕様変更できればよいが
                'そうなと試験の範囲が広がるから現仕様を踏襲とする。
                If .IsDxKitTccMultiUnit() OrElse .DxType = DxIFType.TCTC Then
                  ' For these DX kits the farthest in-kit indoor length is returned at once, and
                  ' no upstream tubes are added to it.
                  Return .GetDxKitFarthestIndoorLength()
                End If
              End If

              GetUpUntilBranchLength += GetUpUntilBranchLength(.InItems.Item(0), equivalent, checkedList)
            End If
          End If
        End With

    End Select

  End Function

#End Region

  ''' <summary>
  ''' Returns the nearest object upstream of startObj that is a unit or accessory, stepping through
  ''' tubes and risers by InItems(0). It returns Nothing when the chain ends, loops or reaches an
  ''' unlisted type such as a PMV kit.
  ''' </summary>
  Public Function GetUpperObjectUnitOrAccessory(ByVal startObj As Object, Optional ByVal checkedList As List(Of Object) = Nothing) As Object

    If checkedList Is Nothing Then checkedList = New List(Of Object)

    ' Visited objects are compared with List.Contains, and startObj is recorded before its type is
    ' checked, so a revisit returns Nothing and a loop ends the search.
    If checkedList.Contains(startObj) = False Then
      checkedList.Add(startObj)
    Else
      Return Nothing
    End If

    Dim otype = GetObjectType(startObj)

    Select Case otype
      ' These types are results in themselves, so a start object of one of them is returned
      ' unchanged.
      Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, _
        ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー, _
        ObjectTypeKeys.電磁弁, ObjectTypeKeys.シャットオフバルブ
        Return startObj

      Case ObjectTypeKeys.配管
        With CType(startObj, Tube)
          ' A main tube jumps straight to the first outdoor unit of the system, when there is one,
          ' without walking its InItems.
          If .IsMainTube AndAlso Me._tubingSystem.OutdoorUnits.Any Then
            Return Me._tubingSystem.OutdoorUnits.First
          ElseIf .InItems.Count > 0 Then
            Return GetUpperObjectUnitOrAccessory(.InItems.Item(0), checkedList)
          Else
            Return Nothing
          End If
        End With

      Case ObjectTypeKeys.立ち管
        With CType(startObj, Riser)
          ' A riser tied to a branch counts as a result and is returned itself; otherwise the
          ' search goes on upstream.
          If .Branch IsNot Nothing Then
            Return startObj
          ElseIf .InItems.Count > 0 Then
            Return GetUpperObjectUnitOrAccessory(.InItems.Item(0), checkedList)
          Else
            Return Nothing
          End If
        End With

      Case Else
        Return Nothing

    End Select

  End Function

End Class
