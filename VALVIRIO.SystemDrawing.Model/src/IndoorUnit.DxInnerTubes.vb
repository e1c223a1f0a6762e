' Builds and sizes the inner tube table of an indoor unit that is a DX kit, keyed by DxInnerMark.
' SetDxInnerTubes is the entry point. It classifies the kit through DxType and DxPattern, which
' come from the master's row in FixedDatas.DXKit_Details or from its SpecialActionKey. It then
' hands off to one of four builders, each of which picks the marks for its layout. Each builder
' keeps the existing _dxDetailTubes entries when the key set already matches and rebuilds the
' dictionary otherwise, then fills pipe sizes from fixed piping tables. SetDxInnerTubes stores
' _systemDivisonPipingKey before any builder runs, because three-way sizing reads it.
Imports ST.Library.UI.NodeEditor
Imports C1.Win.C1FlexGrid
Imports ST.ACCSNodeEditor
Imports System.Math
Imports System.Drawing

Partial Public Class IndoorUnit
    Inherits SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)

    '一旦ここに置く

#Region "DX　標高　6個"
    Public Property DxControlElevation_6 As Decimal
        Get
            ' Reads as zero whenever the unit is not a DX kit, whatever the backing field holds.
            If IsDxKit Then
                Return _dxControlElevation_6
            Else
                Return 0
            End If
        End Get
        Set(value As Decimal)
            ' The value is kept only when the kit has six or more valves. For a five-valve kit,
            ' assigning 1.5 stores 0.
            If IsDxKit AndAlso Me.GetDxValveCount() > 5 Then
                _dxControlElevation_6 = value
            Else
                _dxControlElevation_6 = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Writes all six backing fields directly, so the setter's valve-count rule is not applied. A
    ''' four-valve kit still gets the value in field 6, although the getter hides it unless the unit
    ''' is a DX kit.
    ''' </summary>
    Public Sub RefrectDxElevations(value As Decimal)
        _dxControlElevation_1 = value
        _dxControlElevation_2 = value
        _dxControlElevation_3 = value
        _dxControlElevation_4 = value
        _dxControlElevation_5 = value
        _dxControlElevation_6 = value
    End Sub

#End Region

    ''' <summary>
    ''' ひとつ上にFSは1つだけ継いでいるか?
    ''' </summary>
    Public Function AboveConnectSingleFS() As Boolean
        ' True only when every link holds: a tube is connected above, it has exactly one incoming
        ' item, and that item is a FlowSelector with a Master. In addition, this unit's DxType
        ' must be TCEU and the master's SeriesKey must be 1, 3 or 5. Any missing link leaves the
        ' default False.
        Dim result As Boolean = False
        Dim tb = GetConnectTube()
        If tb IsNot Nothing Then
            ' None, or two or more incoming items, keep the result False.
            If tb.InItems.Count = 1 Then
                Dim fs = TryCast(tb.InItems(0), FlowSelector)
                If fs IsNot Nothing Then
                    If (fs.Master IsNot Nothing AndAlso Me.DxType = DxIFType.TCEU) Then
                        result = fs.Master.SeriesKey = 3 _
                            OrElse fs.Master.SeriesKey = 1 _
                            OrElse fs.Master.SeriesKey = 5
                    End If
                End If
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Classifies the unit only when IsDxKit holds and a master exists, and gives none otherwise.
    ''' SpecialActionKey 16 forces TCTC before the detail table is read, so such a kit can be TCTC
    ''' even when its DrawPattern is a Pt or U_Normal_Pt pattern. A missing detail row or an
    ''' unlisted pattern also gives none.
    ''' </summary>
    Public ReadOnly Property DxType As DxIFType
        Get
            Dim result As DxIFType = DxIFType.none
            If IsDxKit AndAlso _master IsNot Nothing Then

                If _master.SpecialActionKey = 16 Then
                    result = DxIFType.TCTC
                Else

                    Dim detailItem = FixedDatas.DXKit_Details.GetItem(_master.Key)
                    If detailItem IsNot Nothing Then
                        Select Case detailItem.DrawPattern
                            Case DxDrawPatterns.U_Normal_Pt
                                result = DxIFType.TCEU
                            Case DxDrawPatterns.Pt1_Normal08to20
                                result = DxIFType.TCC
                            Case DxDrawPatterns.Pt2_Normal32to40
                                result = DxIFType.TCC
                            Case DxDrawPatterns.Pt3_Split16to40
                                result = DxIFType.TCC
                            Case DxDrawPatterns.Pt4_Split48to60
                                result = DxIFType.TCC
                            Case DxDrawPatterns.Utype_4Valve
                                result = DxIFType.TCTC
                            Case DxDrawPatterns.Utype_5Valve 'New Json DxType分け
                                result = DxIFType.TCTC
                            Case DxDrawPatterns.Utype_6Valve
                                result = DxIFType.TCTC
                            Case Else
                        End Select
                    End If
                End If
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Exposes the same dictionary the builders clear and refill. They call Count and Clear on it
    ''' without a null check, so it must not be set to Nothing before SetDxInnerTubes runs.
    ''' </summary>
    Public Property DxDetailTubes As Dictionary(Of DxInnerMark, DxInnerTube)
        Get
            Return _dxDetailTubes
        End Get
        Set(value As Dictionary(Of DxInnerMark, DxInnerTube))
            _dxDetailTubes = value
        End Set
    End Property

    ''' <summary>
    ''' Raw DrawPattern of the master's detail row, without the IsDxKit check that DxType makes.
    ''' Gives none when there is no master or no row.
    ''' </summary>
    Public ReadOnly Property DxPattern As DxDrawPatterns
        Get
            Dim result As DxDrawPatterns = DxDrawPatterns.none
            If _master IsNot Nothing Then
                Dim detailItem = FixedDatas.DXKit_Details.GetItem(_master.Key)
                If detailItem IsNot Nothing Then
                    result = detailItem.DrawPattern
                End If
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Uses the same pattern-to-type mapping as DxType, but without the IsDxKit requirement and
    ''' without the SpecialActionKey override. A kit forced to TCTC by that key therefore still
    ''' reports its drawn type here; for example, Pt2_Normal32to40 gives TCC.
    ''' </summary>
    Public ReadOnly Property DxPatternType As DxIFType
        Get
            Dim result As DxIFType = DxIFType.none
            If _master IsNot Nothing Then
                Dim detailItem = FixedDatas.DXKit_Details.GetItem(_master.Key)
                If detailItem IsNot Nothing Then
                    Select Case detailItem.DrawPattern
                        Case DxDrawPatterns.U_Normal_Pt
                            result = DxIFType.TCEU
                        Case DxDrawPatterns.Pt1_Normal08to20
                            result = DxIFType.TCC
                        Case DxDrawPatterns.Pt2_Normal32to40
                            result = DxIFType.TCC
                        Case DxDrawPatterns.Pt3_Split16to40
                            result = DxIFType.TCC
                        Case DxDrawPatterns.Pt4_Split48to60
                            result = DxIFType.TCC
                        Case DxDrawPatterns.Utype_4Valve, DxDrawPatterns.Utype_5Valve, DxDrawPatterns.Utype_6Valve
                            result = DxIFType.TCTC
                    End Select
                End If
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' DX内部配管を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetDxInnerTubes(Optional iuProperty3pipe As Boolean = False, Optional systemDivisonPipingKey As Integer = 0)
        ' A unit that is not a DX kit keeps no inner tubes, so the table is emptied and nothing
        ' else is computed.
        If Not (IsDxKit) Then
            'DXキットでない場合、破棄
            _dxDetailTubes.Clear()
            Return
        End If

        Dim valve = GetDxValveCount()
        ' Stored before dispatch because SetDxInnerTubeSize reads it when sizing three-way branch
        ' tubes. Zero there means falling back to the owner's system division key.
        _systemDivisonPipingKey = systemDivisonPipingKey
        ' The explicit flag wins when True; otherwise the connection above decides.
        ' AboveConnectSingleFS returns True only for TCEU units, so in the TCTC branch below pfs
        ' can only come from iuProperty3pipe.
        Dim pfs As Boolean = If(iuProperty3pipe, iuProperty3pipe, AboveConnectSingleFS())

        ' TCEU kits choose between the three-way and two-way layouts, sized by the valve count.
        If Me.DxType = DxIFType.TCEU Then

            If (pfs) Then
                SetDxTube3way(valve)
            Else
                SetDxTube2way(valve)
            End If
            Return
        End If
        If Me.DxType = DxIFType.TCC Then
            SetDxTube2wayTCC()
            Return
        End If
        ' TCTC can come from SpecialActionKey with any drawn pattern, so the pattern is checked
        ' again. Pt patterns reuse the TCC layout, U-type valve patterns get the TCTC layout, and
        ' U_Normal_Pt falls back to the TCEU layouts. A TCTC kit whose pattern is none matches no
        ' branch and keeps its table untouched. The same holds for a kit whose DxType is none.
        If Me.DxType = DxIFType.TCTC Then
            Dim pattern As DxDrawPatterns = Me.DxPattern
            If (pattern = DxDrawPatterns.Pt1_Normal08to20 OrElse
                pattern = DxDrawPatterns.Pt2_Normal32to40 OrElse
                pattern = DxDrawPatterns.Pt3_Split16to40 OrElse
                pattern = DxDrawPatterns.Pt4_Split48to60) Then
                SetDxTube2wayTCC()
            Else
                If pattern = DxDrawPatterns.Utype_4Valve OrElse
                    pattern = DxDrawPatterns.Utype_5Valve OrElse
                    pattern = DxDrawPatterns.Utype_6Valve Then
                    SetDxTubeTCTC()

                Else
                    'テスト TCEU相当
                    If pattern = DxDrawPatterns.U_Normal_Pt Then
                        If (pfs) Then
                            SetDxTube3way(valve)
                        Else
                            SetDxTube2way(valve)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Kit数管理において2wayのテーブルを生成
    ''' </summary>
    ''' <remarks>
    ''' 1Kitの時は不要
    ''' </remarks>
    Private Sub SetDxTube2way(valvecount As Integer)
        ' For n valves this lists n Connect_Kit marks plus n-2 BranchToBranch marks; for example,
        ' 4 valves give 4 + 2 = 6 entries. One valve needs no inner tubes, so the table is emptied
        ' and the method stops. A count outside 1 to 6 leaves the list empty, which ends in an
        ' empty table.
        Dim arr As New List(Of DxInnerMark)
        '生成する開始IDの
        Dim isExists As Boolean = True
        Select Case valvecount
            Case 1
                _dxDetailTubes.Clear()
                Return
            Case 2
                arr.Add(DxInnerMark.Connect_Kit1)
                arr.Add(DxInnerMark.Connect_Kit2)
            Case 3
                arr.Add(DxInnerMark.Connect_Kit1)
                arr.Add(DxInnerMark.Connect_Kit2)
                arr.Add(DxInnerMark.Connect_Kit3)
                arr.Add(DxInnerMark.BranchToBranch1)
            Case 4
                arr.Add(DxInnerMark.Connect_Kit1)
                arr.Add(DxInnerMark.Connect_Kit2)
                arr.Add(DxInnerMark.Connect_Kit3)
                arr.Add(DxInnerMark.Connect_Kit4)
                arr.Add(DxInnerMark.BranchToBranch1)
                arr.Add(DxInnerMark.BranchToBranch2)
            Case 5
                arr.Add(DxInnerMark.Connect_Kit1)
                arr.Add(DxInnerMark.Connect_Kit2)
                arr.Add(DxInnerMark.Connect_Kit3)
                arr.Add(DxInnerMark.Connect_Kit4)
                arr.Add(DxInnerMark.Connect_Kit5)
                arr.Add(DxInnerMark.BranchToBranch1)
                arr.Add(DxInnerMark.BranchToBranch2)
                arr.Add(DxInnerMark.BranchToBranch3)
            Case 6
                arr.Add(DxInnerMark.Connect_Kit1)
                arr.Add(DxInnerMark.Connect_Kit2)
                arr.Add(DxInnerMark.Connect_Kit3)
                arr.Add(DxInnerMark.Connect_Kit4)
                arr.Add(DxInnerMark.Connect_Kit5)
                arr.Add(DxInnerMark.Connect_Kit6)
                arr.Add(DxInnerMark.BranchToBranch1)
                arr.Add(DxInnerMark.BranchToBranch2)
                arr.Add(DxInnerMark.BranchToBranch3)
                arr.Add(DxInnerMark.BranchToBranch4)
        End Select

        ' The list never holds duplicates, so equal counts plus every listed key being present
        ' means the dictionary holds exactly these keys and its entries can be kept.
        If _dxDetailTubes.Count = arr.Count Then
            '個数一致してもKeyが違う場合は作り直し
            For Each pos In arr
                If Not (_dxDetailTubes.ContainsKey(pos)) Then
                    isExists = False
                    Exit For
                End If
            Next
        Else
            '個数不一致であれば作り直し
            isExists = False
        End If

        If Not (isExists) Then
            _dxDetailTubes.Clear()
        End If

        'Key追加
        For Each pos In arr
            Dim tubeItem As New DxInnerTube
            If isExists Then
                ' On a match the stored entry is taken and updated, not replaced, so data it
                ' already carries survives the resize.
                tubeItem = DirectCast(_dxDetailTubes(pos), DxInnerTube)
            End If
            tubeItem.WayType = TubeTypes._2Way
            ' Connect_Kit marks are sized from the valve-connect table, and BranchToBranch marks
            ' from the DX branch table.
            Me.SetDxInnerTubeSize(tubeItem, pos)
            ' Kept keys are overwritten through the indexer, while the freshly cleared table takes
            ' Add, which would throw on a key already present.
            If (isExists) Then
                _dxDetailTubes(pos) = tubeItem
            Else
                _dxDetailTubes.Add(pos, tubeItem)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Kit数管理において3wayのテーブルを生成
    ''' </summary>
    ''' <remarks>
    ''' 1Kitの時は不要
    ''' </remarks>
    Private Sub SetDxTube3way(valvecount As Integer)
        ' Same shape as the two-way list plus one BranchToFS mark per valve, so n valves give n +
        ' n + (n-2) marks; for example, 4 valves give 10. Unlike the two-way case, a single valve
        ' still yields one Connect_Kit1 entry.
        Dim arr As New List(Of DxInnerMark)
        '生成する開始IDの
        Dim isExists As Boolean = True
        Select Case valvecount
            Case 1
                arr.Add(DxInnerMark.Connect_Kit1)
            Case 2
                arr.Add(DxInnerMark.BranchToFS1)
                arr.Add(DxInnerMark.BranchToFS2)
                arr.Add(DxInnerMark.Connect_Kit1)
                arr.Add(DxInnerMark.Connect_Kit2)
            Case 3
                arr.Add(DxInnerMark.BranchToFS1)
                arr.Add(DxInnerMark.BranchToFS2)
                arr.Add(DxInnerMark.BranchToFS3)
                arr.Add(DxInnerMark.Connect_Kit1)
                arr.Add(DxInnerMark.Connect_Kit2)
                arr.Add(DxInnerMark.Connect_Kit3)
                arr.Add(DxInnerMark.BranchToBranch1)
            Case 4
                arr.Add(DxInnerMark.BranchToFS1)
                arr.Add(DxInnerMark.BranchToFS2)
                arr.Add(DxInnerMark.BranchToFS3)
                arr.Add(DxInnerMark.BranchToFS4)
                arr.Add(DxInnerMark.Connect_Kit1)
                arr.Add(DxInnerMark.Connect_Kit2)
                arr.Add(DxInnerMark.Connect_Kit3)
                arr.Add(DxInnerMark.Connect_Kit4)
                arr.Add(DxInnerMark.BranchToBranch1)
                arr.Add(DxInnerMark.BranchToBranch2)
            Case 5
                arr.Add(DxInnerMark.BranchToFS1)
                arr.Add(DxInnerMark.BranchToFS2)
                arr.Add(DxInnerMark.BranchToFS3)
                arr.Add(DxInnerMark.BranchToFS4)
                arr.Add(DxInnerMark.BranchToFS5)
                arr.Add(DxInnerMark.Connect_Kit1)
                arr.Add(DxInnerMark.Connect_Kit2)
                arr.Add(DxInnerMark.Connect_Kit3)
                arr.Add(DxInnerMark.Connect_Kit4)
                arr.Add(DxInnerMark.Connect_Kit5)
                arr.Add(DxInnerMark.BranchToBranch1)
                arr.Add(DxInnerMark.BranchToBranch2)
                arr.Add(DxInnerMark.BranchToBranch3)
            Case 6
                arr.Add(DxInnerMark.BranchToFS1)
                arr.Add(DxInnerMark.BranchToFS2)
                arr.Add(DxInnerMark.BranchToFS3)
                arr.Add(DxInnerMark.BranchToFS4)
                arr.Add(DxInnerMark.BranchToFS5)
                arr.Add(DxInnerMark.BranchToFS6)
                arr.Add(DxInnerMark.Connect_Kit1)
                arr.Add(DxInnerMark.Connect_Kit2)
                arr.Add(DxInnerMark.Connect_Kit3)
                arr.Add(DxInnerMark.Connect_Kit4)
                arr.Add(DxInnerMark.Connect_Kit5)
                arr.Add(DxInnerMark.Connect_Kit6)
                arr.Add(DxInnerMark.BranchToBranch1)
                arr.Add(DxInnerMark.BranchToBranch2)
                arr.Add(DxInnerMark.BranchToBranch3)
                arr.Add(DxInnerMark.BranchToBranch4)
        End Select

        ' Switching layouts at the same valve count, such as from two-way (6 marks) to three-way
        ' (10 marks) at 4 valves, changes the count and forces a rebuild.
        If _dxDetailTubes.Count = arr.Count Then
            '個数一致してもKeyが違う場合は作り直し
            For Each pos In arr
                If Not (_dxDetailTubes.ContainsKey(pos)) Then
                    isExists = False
                    Exit For
                End If
            Next
        Else
            '個数不一致であれば作り直し
            isExists = False
        End If

        If Not (isExists) Then
            _dxDetailTubes.Clear()
        End If

        'Key追加
        For Each pos In arr
            Dim tubeItem As New DxInnerTube
            If isExists Then
                tubeItem = DirectCast(_dxDetailTubes(pos), DxInnerTube)
            End If

            ' BranchToBranch marks stay two-way here, which sends them to the DX branch table in
            ' SetDxInnerTubeSize. BranchToFS and Connect_Kit marks become three-way, but
            ' Connect_Kit marks still take the valve-connect table because only branch marks are
            ' flagged there.
            Select Case pos
                Case DxInnerMark.BranchToBranch1,
                    DxInnerMark.BranchToBranch2,
                    DxInnerMark.BranchToBranch3,
                    DxInnerMark.BranchToBranch4
                    tubeItem.WayType = TubeTypes._2Way
                Case Else
                    tubeItem.WayType = TubeTypes._3Way
            End Select

            Me.SetDxInnerTubeSize(tubeItem, pos)
            If (isExists) Then
                _dxDetailTubes(pos) = tubeItem
            Else
                _dxDetailTubes.Add(pos, tubeItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' TCC 2wayのテーブルを生成する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDxTube2wayTCC()
        ' The mark list depends only on DxPattern, not on the valve count: Pt1 gives 1 mark, Pt2
        ' gives 5, Pt3 gives 6 and Pt4 gives 11. Any other pattern leaves the list empty, so the
        ' table ends up empty.
        Dim arr As New List(Of DxInnerMark)
        Dim isExists As Boolean = True

        Dim pattern As DxDrawPatterns = Me.DxPattern

        Select Case pattern
            Case DxDrawPatterns.Pt1_Normal08to20
                arr.Add(DxInnerMark.TCC1_AhuToKit)

            Case DxDrawPatterns.Pt2_Normal32to40
                arr.Add(DxInnerMark.TCC2_AhuToBranch)
                arr.Add(DxInnerMark.TCC2_LiqConnect_Kit1)
                arr.Add(DxInnerMark.TCC2_LiqConnect_Kit2)
                arr.Add(DxInnerMark.TCC2_GasConnect_Kit1)
                arr.Add(DxInnerMark.TCC2_GasConnect_Kit2)

            Case DxDrawPatterns.Pt3_Split16to40
                arr.Add(DxInnerMark.TCC3_BranchToAhu1)
                arr.Add(DxInnerMark.TCC3_BranchToAhu2)
                arr.Add(DxInnerMark.TCC3_LiqConnect_Kit1)
                arr.Add(DxInnerMark.TCC3_LiqConnect_Kit2)
                arr.Add(DxInnerMark.TCC3_GasConnect_Kit1)
                arr.Add(DxInnerMark.TCC3_GasConnect_Kit2)

            Case DxDrawPatterns.Pt4_Split48to60
                arr.Add(DxInnerMark.TCC4_GasBranchUpToAhu1)
                arr.Add(DxInnerMark.TCC4_GasBranchUpToBranchDown)
                arr.Add(DxInnerMark.TCC4_GasBranchDownToAhu2)
                arr.Add(DxInnerMark.TCC4_GasBranchDownToAhu3)
                arr.Add(DxInnerMark.TCC4_LiqBranchUpToLiqBranchDown)
                arr.Add(DxInnerMark.TCC4_LiqConnect_Kit1)
                arr.Add(DxInnerMark.TCC4_LiqConnect_Kit2)
                arr.Add(DxInnerMark.TCC4_LiqConnect_Kit3)
                arr.Add(DxInnerMark.TCC4_GasConnect_Kit1)
                arr.Add(DxInnerMark.TCC4_GasConnect_Kit2)
                arr.Add(DxInnerMark.TCC4_GasConnect_Kit3)
        End Select

        ' Going from Pt2 to Pt3 changes the count from 5 to 6 and rebuilds the table.
        If _dxDetailTubes.Count = arr.Count Then
            '個数一致してもKeyが違う場合は作り直し
            For Each pos In arr
                If Not (_dxDetailTubes.ContainsKey(pos)) Then
                    isExists = False
                    Exit For
                End If
            Next
        Else
            '個数不一致であれば作り直し
            isExists = False
        End If

        If Not (isExists) Then
            _dxDetailTubes.Clear()
        End If

        'Key追加
        For Each pos In arr
            Dim tubeItem As New DxInnerTube
            If isExists Then
                tubeItem = DirectCast(_dxDetailTubes(pos), DxInnerTube)
            End If

            tubeItem.WayType = TubeTypes._2Way
            ' Every TCC mark is two-way and is sized by SetDxInnerTubeSizeTCC rather than
            ' SetDxInnerTubeSize.
            Me.SetDxInnerTubeSizeTCC(tubeItem, pos)
            If (isExists) Then
                _dxDetailTubes(pos) = tubeItem
            Else
                _dxDetailTubes.Add(pos, tubeItem)
            End If
        Next

    End Sub

    ''' <summary>
    ''' 単純なパターンの場合のTCTCの配管情報を生成します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDxTubeTCTC()

        Dim arr As New List(Of DxInnerMark)
        Dim isExists As Boolean = True

        ' True when the build region key equals FirstRegionKeys.Global. It selects between the
        ' range-built mark lists and the explicit ones.
        Dim isNewJapan As Boolean = (GetBuildRegionKey() = FirstRegionKeys.Global)

        '単純な場合で新しいやつ
        Dim pattern As DxDrawPatterns = Me.DxPattern
        Select Case pattern
            Case DxDrawPatterns.Utype_4Valve
                If (isNewJapan = True) Then
                    ' The For loop steps through every underlying value between the two bounds
                    ' inclusive. The marks included therefore follow the enum's values between
                    ' V4TCTC_Br1_to_AHU1 and V4TCTC_Dx4_to_AHU4_Liq, and a member declared inside
                    ' that range is added here too.
                    For i As DxInnerMark = DxInnerMark.V4TCTC_Br1_to_AHU1 To DxInnerMark.V4TCTC_Dx4_to_AHU4_Liq
                        arr.Add(i)
                    Next
                Else
                    ' Explicit list of 14 marks. It starts with the Br1-to-Br2 link and the
                    ' liquid, gas and DX-to-AHU liquid marks for AHU1 and AHU2 off branch 2. It
                    ' then adds the Br1-to-Br3 link and the same three marks for AHU3 and AHU4 off
                    ' branch 3.
                    arr.Add(DxInnerMark.TCTC4_Br1_to_Br2)
                    arr.Add(DxInnerMark.TCTC4_Br2_to_Dx1_Liq)
                    arr.Add(DxInnerMark.TCTC4_Br2_to_AHU1_Gas)
                    arr.Add(DxInnerMark.TCTC4_Dx1_to_AHU1_Liq)

                    arr.Add(DxInnerMark.TCTC4_Br2_to_Dx2_Liq)
                    arr.Add(DxInnerMark.TCTC4_Br2_to_AHU2_Gas)
                    arr.Add(DxInnerMark.TCTC4_Dx2_to_AHU2_Liq)

                    arr.Add(DxInnerMark.TCTC4_Br1_to_Br3)
                    arr.Add(DxInnerMark.TCTC4_Br3_to_Dx3_Liq)
                    arr.Add(DxInnerMark.TCTC4_Br3_to_AHU3_Gas)
                    arr.Add(DxInnerMark.TCTC4_Dx3_to_AHU3_Liq)

                    arr.Add(DxInnerMark.TCTC4_Br3_to_Dx4_Liq)
                    arr.Add(DxInnerMark.TCTC4_Br3_to_AHU4_Gas)
                    arr.Add(DxInnerMark.TCTC4_Dx4_to_AHU4_Liq)
                End If

            Case DxDrawPatterns.Utype_5Valve
                If (isNewJapan = True) Then
                    For i As DxInnerMark = DxInnerMark.TCTC5_Br1_to_Br2_Gas To DxInnerMark.TCTC5_Dx5_to_AHU5_Liq
                        arr.Add(i)
                    Next
                Else
                    ' Outside that region, five- and six-valve kits use the plain two-way layout
                    ' sized by SetDxInnerTubeSize. The method returns at once, so the TCTC sizing
                    ' below never sees those marks.
                    Me.SetDxTube2way(5)
                    Return
                End If

            '6Valveのテーブル追加
            Case DxDrawPatterns.Utype_6Valve
                If (isNewJapan = True) Then
                    For i As DxInnerMark = DxInnerMark.TCTC6_Br1_to_Br2_Gas To DxInnerMark.TCTC6_Dx6_to_AHU6_Liq
                        arr.Add(i)
                    Next
                Else
                    Me.SetDxTube2way(6)
                    Return
                End If
        End Select

        ' A move between region lists or valve patterns changes the key set, so the old entries
        ' are dropped.
        If _dxDetailTubes.Count = arr.Count Then
            '個数一致してもKeyが違う場合は作り直し
            For Each pos In arr
                If Not (_dxDetailTubes.ContainsKey(pos)) Then
                    isExists = False
                    Exit For
                End If
            Next
        Else
            '個数不一致であれば作り直し
            isExists = False
        End If

        If Not (isExists) Then
            _dxDetailTubes.Clear()
        End If

        'Key追加
        For Each pos In arr
            Dim tubeItem As New DxInnerTube
            If isExists Then
                tubeItem = DirectCast(_dxDetailTubes(pos), DxInnerTube)
            End If

            tubeItem.WayType = TubeTypes._2Way

            ' Every mark here is two-way and is sized by SetDxInnerTubeSizeTCTC4_6_New. A pattern
            ' other than the three U-type ones reaches this point with an empty list, which leaves
            ' the table empty.
            Me.SetDxInnerTubeSizeTCTC4_6_New(tubeItem, pos)
            If (isExists) Then
                _dxDetailTubes(pos) = tubeItem
            Else
                _dxDetailTubes.Add(pos, tubeItem)
            End If
        Next

        Console.WriteLine("")

    End Sub

    ''' <summary>
    ''' 配管サイズを設定します
    ''' </summary>
    ''' <param name="tb"></param>
    ''' <param name="pos"></param>
    ''' <remarks></remarks>
    Private Sub SetDxInnerTubeSize(ByRef tb As DxInnerTube, pos As DxInnerMark)
        ' Fills the sizes of tb in place from fixed tables. With no master or no detail row it
        ' returns early, and tb keeps whatever sizes it had.
        If _master Is Nothing Then
            Return
        End If

        'キット情報
        Dim detailItem = FixedDatas.DXKit_Details.GetItem(_master.Key)
        If detailItem Is Nothing Then
            Return
        End If

        Dim capacity As Decimal = 0
        Dim isFound As Boolean = False

        ' A Connect_Kit or BranchToFS mark takes its own kit's capacity, while BranchToBranch k
        ' sums capacities k+1 through 6. With capacities 2, 2, 1, 0, 0 for kits 2 to 6,
        ' BranchToBranch1 gets 5 and BranchToBranch2 gets 3.
        Select Case pos
            Case DxInnerMark.Connect_Kit1
                capacity = detailItem.Capacity1
            Case DxInnerMark.Connect_Kit2
                capacity = detailItem.Capacity2
            Case DxInnerMark.Connect_Kit3
                capacity = detailItem.Capacity3
            Case DxInnerMark.Connect_Kit4
                capacity = detailItem.Capacity4
            Case DxInnerMark.Connect_Kit5
                capacity = detailItem.Capacity5
            Case DxInnerMark.Connect_Kit6
                capacity = detailItem.Capacity6

            Case DxInnerMark.BranchToBranch1
                capacity = detailItem.Capacity2
                capacity += detailItem.Capacity3
                capacity += detailItem.Capacity4
                capacity += detailItem.Capacity5
                capacity += detailItem.Capacity6
                isFound = True
            Case DxInnerMark.BranchToBranch2
                capacity = detailItem.Capacity3
                capacity += detailItem.Capacity4
                capacity += detailItem.Capacity5
                capacity += detailItem.Capacity6
                isFound = True
            Case DxInnerMark.BranchToBranch3
                capacity = detailItem.Capacity4
                capacity += detailItem.Capacity5
                capacity += detailItem.Capacity6
                isFound = True
            Case DxInnerMark.BranchToBranch4
                capacity = detailItem.Capacity5
                capacity += detailItem.Capacity6
                isFound = True

            Case DxInnerMark.BranchToFS1
                capacity = detailItem.Capacity1
                isFound = True
            Case DxInnerMark.BranchToFS2
                capacity = detailItem.Capacity2
                isFound = True
            Case DxInnerMark.BranchToFS3
                capacity = detailItem.Capacity3
                isFound = True
            Case DxInnerMark.BranchToFS4
                capacity = detailItem.Capacity4
                isFound = True
            Case DxInnerMark.BranchToFS5
                capacity = detailItem.Capacity5
                isFound = True
            Case DxInnerMark.BranchToFS6
                capacity = detailItem.Capacity6
                isFound = True
        End Select

        ' isFound marks branch tubes. Connect_Kit marks, and any mark not listed above (with
        ' capacity 0), leave it False and are sized from the valve-connect table whatever their
        ' WayType.
        If isFound Then
            If (tb.WayType = TubeTypes._3Way) Then
                ' The key stored by SetDxInnerTubes wins. Only when it is zero is the owner's
                ' system division key used, and if that chain is incomplete, rows with key 0 are
                ' searched.
                Dim spk As Integer = _systemDivisonPipingKey
                If spk = 0 AndAlso _ownerCollection IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing _
                    AndAlso _ownerCollection.TubingSystem.SystemDivision IsNot Nothing Then
                    spk = _ownerCollection.TubingSystem.SystemDivision.PipingTableKey
                End If
                ' Takes the first row, in the table's enumeration order, whose key matches and
                ' whose CapacityHP is strictly above the capacity. A capacity equal to a row's
                ' CapacityHP moves on to the next row. Only this three-way path sets
                ' DischargeSize.
                For Each piping In FixedDatas.Piping_BranchToBranch.Values
                    If (piping.PipingTableKey = spk) Then
                        If (capacity < piping.CapacityHP) Then
                            tb.SuctionSize = piping.GasPipesize
                            tb.DischargeSize = piping.DischargeSize
                            tb.LiquidSize = piping.Liquidsize
                            Return
                        End If
                    End If
                Next
            Else
                ' Two-way branch tubes look up the kit's own PipingKey instead of the system
                ' division key, and set only suction and liquid sizes.
                For Each piping In FixedDatas.Piping_DxBranchToBranch.Values
                    If (piping.PipingTableKey = detailItem.PipingKey) Then
                        If (capacity < piping.CapacityHP) Then
                            tb.SuctionSize = piping.GasPipesize
                            tb.LiquidSize = piping.Liquidsize
                            Return
                        End If
                    End If
                Next
            End If
        Else
            ' Connect tubes use the same first-match rule against the valve-connect table. When no
            ' row qualifies, the loop ends without a match and tb keeps its previous sizes.
            For Each piping In FixedDatas.Piping_DxValveConnect.Values
                If (piping.PipingTableKey = detailItem.PipingKey) Then
                    If (capacity < piping.CapacityHP) Then
                        tb.SuctionSize = piping.GasPipesize
                        tb.LiquidSize = piping.Liquidsize
                        Return
                    End If
                End If
            Next
        End If

    End Sub

End Class
