' Models one refrigerant pipe run in a piping drawing. It holds the run's sizes, lengths, bend
' counts and connection flags, owns the polyline shape that draws it, and reports connection
' errors. Length, the bend counts and the coefficient feed EquivalentLength, which is recomputed
' on every read and saved by AppendXml; LoadXml reads the same element names back and rebuilds the
' shape on the owning system's page. Connection checks combine the InItems and OutItems lists kept
' by the base class with geometric searches at the polyline's first and last vertices. Drawing
' goes through TubeDrawShape, which is hooked into the shape whenever one is assigned or loaded;
' it asks CreateLineInfoList to split the line into colored pieces, with small arcs where it
' crosses lower shapes and dashes while LoopConnectionError holds.
Imports Belnedex.DrawingObjects
Imports System.Drawing
Imports System.Xml

<Serializable()>
Public Class Tube
    Inherits SpgDocumentCountKeyObjectItemBase(Of Tubes, Tube)
    ''' <summary>
    ''' Binary serialization skips _shape and _sizeText, so a deserialized copy has no shape until
    ''' one comes through Shape, Import or LoadXml. While _shape is Nothing, the vertex helpers
    ''' return (0,0), and IsVertical and CheckConnection return False.
    ''' </summary>
    <NonSerialized()> Private _shape As SdoPolylineShape = Nothing
    <NonSerialized()> Private _sizeText As Comment = Nothing
    Private _sizeTextResetFlg As Boolean = False
    ''' <summary>
    ''' _type decides whether the discharge size counts: only _3Way brings Discharge into
    ''' DiameterIsStandard and into the merged size text.
    ''' </summary>
    Private _type As TubeTypes = TubeTypes._2Way
    Private _length As Decimal = New Decimal()
    Private _equivalentLength As Decimal = New Decimal()
    ''' <summary>
    ''' This is the value exposed as EquivalentCoef. Above zero it multiplies _length in
    ''' EquivalentLength; at zero that property uses the per-size bend allowances instead.
    ''' </summary>
    Private _equivalentRatio As Decimal = New Decimal()
    Private _basePipes As PipeSize
    Private _isMainTube As Boolean = False
    Private _isConnectOutdoorUnit As Boolean = False
    Private _ballValveConnected As Boolean = False
    ''' <summary>
    ''' Setting BallValvePosIndex clamps it to the last vertex index once a shape exists. LoadXml
    ''' writes this field directly, so a loaded value is not clamped.
    ''' </summary>
    Private _ballValvePosIndex As Integer = 0
    ''' <summary>
    ''' Starts at -1, while the ball valve index starts at 0. The setter stores any value unchanged
    ''' and AppendXml saves it as given.
    ''' </summary>
    Private _endCapConnectIndex As Integer = -1
    Private _endCapConnect As Boolean = False
    Private _pageBreakConnected As Boolean = False
    ''' <summary>
    ''' Only matters for a tube with no owner collection: EquivalentLength then converts the bend
    ''' allowances through this document's unit settings.
    ''' </summary>
    Private _dummyDoc As Document = Nothing
    '--->詳細計算追加 2016/10/29
    Private _StartConnectedShapeKey As Integer = -1
    ''' <summary>
    ''' Key of the shape whose function point lies on the tube's first vertex, as recorded by
    ''' SetLineTipConnectedInfo. It reads -1 when no match was found or that method has not run.
    ''' </summary>
    Public ReadOnly Property StartConnectedShapeKey As Integer
        Get
            Return _StartConnectedShapeKey
        End Get
    End Property
    Private _StartConnectedFunctionPointIndex As Integer = 0
    ''' <summary>
    ''' SetLineTipConnectedInfo stores 0 here whenever the start tip is linked, not the index of the
    ''' matched function point.
    ''' </summary>
    Public ReadOnly Property StartConnectedFunctionPointIndex As Integer
        Get
            Return _StartConnectedFunctionPointIndex
        End Get
    End Property
    Private _EndConnectedShapeKey As Integer = -1
    ''' <summary>
    ''' Key of the shape linked at the tube's last vertex by SetLineTipConnectedInfo, or -1 when
    ''' none.
    ''' </summary>
    Public ReadOnly Property EndConnectedShapeKey As Integer
        Get
            Return _EndConnectedShapeKey
        End Get
    End Property
    Private _EndConnectedFunctionPointIndex As Integer = 0
    ''' <summary>
    ''' Holds the index of the tube's own last vertex (Vertexes.Count - 1) when the end tip is
    ''' linked, not the matched function point index. It is reset to 0 before each search.
    ''' </summary>
    Public ReadOnly Property EndConnectedFunctionPointIndex As Integer
        Get
            Return _EndConnectedFunctionPointIndex
        End Get
    End Property
    '--- 詳細計算追加 2016/10/29
    Private _standardGasPipeSize As Decimal = New Decimal()
    Private _standardDischargePipeSize As Decimal = New Decimal()
    Private _standardLiquidPipeSise As Decimal = New Decimal()
    Private _isDiameterError As Boolean = False
    Private _isSelectedByKW As Boolean = False
    '--->詳細計算追加 2018/10/13
    Private _BendCountNormal As Integer
    ''' <summary>
    ''' Each normal bend adds the allowance chosen from BasePipes.Gaz, but only while EquivalentCoef
    ''' is 0. LoadXml, AppendXml and Import carry the count.
    ''' </summary>
    Public Property BendCountNormal() As Integer
        Get
            Return _BendCountNormal
        End Get
        Set(value As Integer)
            _BendCountNormal = value
        End Set
    End Property
    '---
    Private _BendCountLong As Integer
    ''' <summary>
    ''' A long bend adds the smaller of the two per-size allowances in EquivalentLength. It has no
    ''' effect while a non-zero coefficient is set.
    ''' </summary>
    Public Property BendCountLong() As Integer
        Get
            Return _BendCountLong
        End Get
        Set(value As Integer)
            _BendCountLong = value
        End Set
    End Property
    '---
    Private _IsOuConnect As Boolean
    Public Property IsOuConnect() As Boolean
        Get
            Return _IsOuConnect
        End Get
        Set(value As Boolean)
            _IsOuConnect = value
        End Set
    End Property
    '---追加 2018.09.13
    Private _IMS_Positon As UnitIndex
    ''' <summary>
    ''' IMS_AddExpander and IMS_AddReducer are stored, copied by Import and saved in XML. Nothing in
    ''' this class reads them for a calculation.
    ''' </summary>
    Private _IMS_AddExpander As Boolean
    Private _IMS_AddReducer As Boolean
    '---追加 2018.09.13
    Protected _renewal_ManualSized As Boolean = False
    ''' <summary>
    ''' The three same-main-pipe flags, one each for gas, liquid and discharge, are persisted and
    ''' copied as they are; this class does not use them itself.
    ''' </summary>
    Private _SameMainPipeG_AutoPiping As Boolean = False
    Private _SameMainPipeL_AutoPiping As Boolean = False
    Private _SameMainPipeD_AutoPiping As Boolean = False
    Protected _euCNC_sizeup As Boolean = False

    ''' <summary>
    ''' The base constructor runs first, so TubingSystem can reach the owner. With no owning system,
    ''' the coefficient comes from the global default table, and that default decides whether a new
    ''' tube starts in ratio mode or in bend mode. IMS_Positon starts at OU, which is also the value
    ''' that stays when LoadXml reads a position outside 2 to 5.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As Tubes, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
        ' _basePipes must exist before Import or LoadXml run, because both write into its fields
        ' rather than replace the instance.
        _basePipes = New PipeSize()
        If (Me.TubingSystem IsNot Nothing) Then
            _equivalentRatio = Me.TubingSystem.EquivalentLengthRatio
        Else
            _equivalentRatio = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.EquivalentLengthRatio).Value
        End If
        BendCountNormal = 0
        BendCountLong = 0
        IsOuConnect = False
        IMS_Positon = UnitIndex.OU
        IMS_AddExpander = False
        IMS_AddReducer = False
    End Sub
    Public Property BallValveConnected() As Boolean
        Get
            Return _ballValveConnected
        End Get
        Set(ByVal value As Boolean)
            _ballValveConnected = value
        End Set
    End Property
    Public Property BallValvePosIndex() As Integer
        Get
            Return _ballValvePosIndex
        End Get
        Set(ByVal value As Integer)
            ' The clamp applies only once a shape exists. With 4 vertices, a value of 7 becomes 3.
            ' Negative values are stored unchanged.
            If (_shape IsNot Nothing AndAlso value > _shape.Vertexes.Count() - 1) Then
                value = _shape.Vertexes.Count() - 1
            End If
            _ballValvePosIndex = value
        End Set
    End Property
    Public Property EndCapConnectIndex() As Integer
        Get
            Return _endCapConnectIndex
        End Get
        Set(ByVal value As Integer)
            _endCapConnectIndex = value
        End Set
    End Property
    Public Property EndCapConnect() As Boolean
        Get
            Return _endCapConnect
        End Get
        Set(ByVal value As Boolean)
            _endCapConnect = value
        End Set
    End Property
    Public Property PageBreakConnected() As Boolean
        Get
            Return _pageBreakConnected
        End Get
        Set(ByVal value As Boolean)
            _pageBreakConnected = value
        End Set
    End Property
    ''' <summary>
    ''' Copies everything, including the drawing shape.
    ''' </summary>
    Public Overloads Sub Import(ByVal item As Tube)
        Import(item, True)
    End Sub
    ''' <summary>
    ''' Copies this tube's data from another tube. Ball valve, end cap, page break and standard-size
    ''' values are not part of the copy. With shapeImport False, the geometry stays as it is and
    ''' only the model data changes.
    ''' </summary>
    Public Overloads Sub Import(ByVal item As Tube, ByVal shapeImport As Boolean)
        MyBase.Import(item)
        _type = item.Type
        ' Read through the Length property, so a source tube fed by a FlowSelector with a
        ' downstream Dx copies 0 rather than its stored length. The next line likewise copies the
        ' equivalent length as computed at this moment.
        _length = item.Length
        _equivalentLength = item.EquivalentLength
        BendCountNormal = item.BendCountNormal
        BendCountLong = item.BendCountLong
        ' Assigned after _equivalentLength, so the coefficient does not change the copied value.
        ' It only affects what the next EquivalentLength read computes.
        EquivalentCoef = item.EquivalentCoef
        ' The sizes are copied field by field into this tube's own PipeSize, so the two tubes
        ' never share one instance.
        _basePipes.Gaz = item.BasePipes.Gaz
        _basePipes.Liquid = item.BasePipes.Liquid
        _basePipes.Discharge = item.BasePipes.Discharge
        IsOuConnect = item.IsOuConnect
        ' The connection lists are replaced, not merged. Both tubes then refer to the same
        ' connected objects.
        _inItems.Clear()
        For Each sobj In item.InItems
            _inItems.Add(sobj)
        Next
        _outItems.Clear()
        For Each sobj In item.OutItems
            _outItems.Add(sobj)
        Next
        IMS_Positon = item.IMS_Positon
        IMS_AddExpander = item.IMS_AddExpander
        IMS_AddReducer = item.IMS_AddReducer
        Renewal_ManualSized = item.Renewal_ManualSized
        SameMainPipeG_AutoPiping = item.SameMainPipeG_AutoPiping
        SameMainPipeL_AutoPiping = item.SameMainPipeL_AutoPiping
        SameMainPipeD_AutoPiping = item.SameMainPipeD_AutoPiping
        If shapeImport Then
            ' A tube without a shape gets a new right-angle polyline on the owning system's page,
            ' which needs _ownerCollection and its TubingSystem to be set.
            If _shape Is Nothing Then
                _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddRightAnglePolylineShape(-1)
            End If
            _shape.Import(item.Shape)
            _shape.Refresh()
            ' Tag points back at this tube; CreateLineInfoList relies on it to find the Tube and
            ' check its loop state while drawing.
            _shape.Tag = Me
        End If
    End Sub
    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            ' A detached tube, such as one built for a property dialog, has no system. Members
            ' that go through TubingSystem then see Nothing.
            If (_ownerCollection IsNot Nothing) Then
                Return _ownerCollection.TubingSystem
            End If
            Return Nothing
        End Get
    End Property
    Public Property IsConnectOutdoorUnit() As Boolean
        Get
            Return _isConnectOutdoorUnit
        End Get
        Set(ByVal value As Boolean)
            _isConnectOutdoorUnit = value
        End Set
    End Property

    '---図形は後から設定される
    Public Property Shape() As SdoPolylineShape
        Get
            Return _shape
        End Get
        Set(ByVal value As SdoPolylineShape)
            ' Assigning a shape hooks TubeDrawShape as its draw routine, so the line is drawn with
            ' crossing arcs and loop dashes. Assigning Nothing simply detaches it.
            _shape = value
            If _shape IsNot Nothing Then
                _shape.DrawShape = AddressOf TubeDrawShape
            End If
        End Set
    End Property
    Public Property Type() As TubeTypes
        Get
            Return _type
        End Get
        Set(ByVal value As TubeTypes)
            _type = value
        End Set
    End Property
    Public Property Length() As Decimal
        Get
            ' A tube whose single upstream item is a FlowSelector with a downstream Dx reports 0
            ' to callers. _length keeps the entered value, and EquivalentLength and AppendXml
            ' still use it.
            If Me.IsBetween3FS_TCEUDx Then
                Return 0
            Else
                Return Me._length
            End If
        End Get
        Set(ByVal value As Decimal)
            _length = value
        End Set
    End Property

    ''' <summary>
    ''' Global栽培用Dummydocument
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DummyDocument() As Document
        Get
            Return Me._dummyDoc
        End Get
        Set(ByVal value As Document)
            Me._dummyDoc = value
        End Set
    End Property

    Public Property EquivalentLength() As Decimal
        Get
            '手動換算長さの処理追加　0:自動
            If _equivalentRatio > 0D Then
                ' Ratio mode: a length of 10 with coefficient 1.2 gives 12. The result is written
                ' back to _equivalentLength, so a read changes state and overwrites any value set
                ' earlier.
                _equivalentLength = Me._length * _equivalentRatio
            Else
                ' Bend mode runs only when there is at least one bend. With no bends, the stored
                ' _equivalentLength (loaded, copied or set) is kept, subject only to the floor
                ' below.
                If Me.BendCountNormal > 0 OrElse Me.BendCountLong > 0 Then
                    '曲率追加により換算長さ再計算処理修正　2018/10/18 build02
                    Dim bendEqLength As Decimal = New Decimal()
                    Dim bendLongEqLength As Decimal = New Decimal()
                    ' The allowances are matched on the exact gas size, and a Gaz not listed
                    ' leaves both at 0, so the result equals _length. Example: Gaz 22.2 with 2
                    ' normal bends and 1 long bend on a length of 10 gives 10 + 0.6*2 + 0.4*1 =
                    ' 11.6.
                    Select Case _basePipes.Gaz
                        Case 9.5D, 12.7D
                            bendEqLength = 0.4D
                            bendLongEqLength = 0.3D
                        Case 15.9D, 19.1D
                            bendEqLength = 0.5D
                            bendLongEqLength = 0.3D
                        Case 22.2D
                            bendEqLength = 0.6D
                            bendLongEqLength = 0.4D
                        Case 25.4D
                            bendEqLength = 0.7D
                            bendLongEqLength = 0.4D
                        Case 28.6D
                            bendEqLength = 0.8D
                            bendLongEqLength = 0.5D
                        Case 31.8D
                            bendEqLength = 0.9D
                            bendLongEqLength = 0.6D
                        Case 34.9D
                            bendEqLength = 1D
                            bendLongEqLength = 0.7D
                        Case 38.1D
                            bendEqLength = 1.1D
                            bendLongEqLength = 0.7D
                        Case 41.3D
                            bendEqLength = 1.2D
                            bendLongEqLength = 0.8D
                    End Select
                    ' The per-bend allowance is scaled by the count; a count of 0 zeroes that
                    ' kind's contribution.
                    bendEqLength *= Me.BendCountNormal
                    bendLongEqLength *= Me.BendCountLong

                    ' A system's tube holds _length in the base unit, as the allowances are. A
                    ' property dialog's tube (no owner, a dummy document) holds it in the
                    ' document's unit, so only there are the allowances converted to that unit.
                    If Me._ownerCollection Is Nothing AndAlso Me._dummyDoc IsNot Nothing Then
                        bendEqLength = Me._dummyDoc.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Length, bendEqLength)
                        bendLongEqLength = Me._dummyDoc.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Length, bendLongEqLength)
                    End If

                    _equivalentLength = Me._length + bendEqLength + bendLongEqLength
                End If
            End If

            ' Floor: the equivalent length never reads below the plain length. A coefficient of
            ' 0.5 on 10 first gives 5, which is raised back to 10.
            If _equivalentLength < Me._length Then
                _equivalentLength = Me._length
            End If
            Return _equivalentLength
        End Get
        Set(ByVal value As Decimal)
            ' The set value survives the next read only while the coefficient is 0, both bend
            ' counts are 0, and the value is not below _length.
            _equivalentLength = value
        End Set
    End Property

    ''' <summary>
    ''' 片側のみ接続されている場合=True
    ''' </summary>
    Public ReadOnly Property SingleConnectionError() As Boolean
        Get
            ' True only for exactly one item on one side and none on the other. One in and two
            ' out, or two in and none out, are not reported here.
            If InItems.Count = 1 AndAlso OutItems.Count = 0 Then
                Return True
            ElseIf InItems.Count = 0 AndAlso OutItems.Count = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' どこにも接続されていない場合=True
    ''' </summary>
    Public ReadOnly Property NoConnectionError() As Boolean
        Get
            If InItems.Count = 0 AndAlso OutItems.Count = 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' 両端が同じオブジェクトに接続されている場合=True
    ''' </summary>
    Public ReadOnly Property LoopConnectionError() As Boolean
        Get
            Dim isLoopError As Boolean
            ' Without an owner, document, system list or active system, no search is possible and
            ' the answer is False. The searches below use the document's active system and page,
            ' which need not be the system that owns this tube.
            If _ownerCollection Is Nothing OrElse _ownerCollection.Document Is Nothing OrElse _ownerCollection.Document.TubingSystems Is Nothing OrElse _ownerCollection.Document.TubingSystems.ActiveSystem Is Nothing Then
                isLoopError = False
            Else
                Dim sameObject As Boolean = False
                ' Cheap check first: the base-class lists name the same single object at both
                ' ends.
                If InItems.Count = 1 AndAlso OutItems.Count = 1 AndAlso InItems(0).Equals(OutItems(0)) Then
                    isLoopError = True
                Else
                    Dim startObj As SdoShape = Nothing
                    Dim endObj As SdoShape = Nothing
                    ' Both variables are still Nothing here, so this block always runs. Each end
                    ' is searched on the Unit layer and kept only if the vertex coincides with the
                    ' found shape's pin or with one of its function points.
                    If startObj Is Nothing AndAlso endObj Is Nothing Then
                        startObj = _ownerCollection.Document.ActiveSystem.SearchSdoShapeEx(_ownerCollection.Document.ActiveSystem.SdoPage, _shape.Vertexes.Item(0), ReservedLayerKeys.Unit, CType(0, SdoShapeTypes), Nothing, 1)
                        endObj = _ownerCollection.Document.ActiveSystem.SearchSdoShapeEx(_ownerCollection.Document.ActiveSystem.SdoPage, _shape.Vertexes.Item(_shape.Vertexes.Count - 1), ReservedLayerKeys.Unit, CType(0, SdoShapeTypes), Nothing, 1)
                        If startObj IsNot Nothing Then
                            Dim startPt As SdoPoint = _shape.Vertexes.Item(0)
                            Dim connected As Boolean = False
                            If startObj.Pin.Identical(startPt) Then
                                connected = True
                            End If
                            If Not connected Then
                                For Each fp As SdoFunctionPoint In startObj.FunctionPoints
                                    If fp.Location.Identical(startPt) Then
                                        connected = True
                                    End If
                                Next
                            End If
                            If Not connected Then
                                startObj = Nothing
                            End If
                        End If
                        If endObj IsNot Nothing Then
                            Dim endPt As SdoPoint = _shape.Vertexes.Item(_shape.Vertexes.Count - 1)
                            Dim connected As Boolean = False
                            If endObj.Pin.Identical(endPt) Then
                                connected = True
                            End If
                            If Not connected Then
                                For Each fp As SdoFunctionPoint In endObj.FunctionPoints
                                    If fp.Location.Identical(endPt) Then
                                        connected = True
                                    End If
                                Next
                            End If
                            If Not connected Then
                                endObj = Nothing
                            End If
                        End If
                    End If
                    ' The Accessories layer is tried only when neither end matched a unit. If one
                    ' end matched a unit and the other did not, no accessory search happens and
                    ' only the unit result is compared.
                    If startObj Is Nothing AndAlso endObj Is Nothing Then
                        startObj = _ownerCollection.Document.ActiveSystem.SearchSdoShapeEx(_ownerCollection.Document.ActiveSystem.SdoPage, _shape.Vertexes.Item(0), ReservedLayerKeys.Accessories, CType(0, SdoShapeTypes), Nothing, 1)
                        endObj = _ownerCollection.Document.ActiveSystem.SearchSdoShapeEx(_ownerCollection.Document.ActiveSystem.SdoPage, _shape.Vertexes.Item(_shape.Vertexes.Count - 1), ReservedLayerKeys.Accessories, CType(0, SdoShapeTypes), Nothing, 1)
                        If startObj IsNot Nothing Then
                            Dim startPt As SdoPoint = _shape.Vertexes.Item(0)
                            Dim connected As Boolean = False
                            If startObj.Pin.Identical(startPt) Then
                                connected = True
                            End If
                            If Not connected Then
                                For Each fp As SdoFunctionPoint In startObj.FunctionPoints
                                    If fp.Location.Identical(startPt) Then
                                        connected = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If Not connected Then
                                startObj = Nothing
                            End If
                        End If
                        If endObj IsNot Nothing Then
                            Dim endPt As SdoPoint = _shape.Vertexes.Item(_shape.Vertexes.Count - 1)
                            Dim connected As Boolean = False
                            If endObj.Pin.Identical(endPt) Then
                                connected = True
                            End If
                            If Not connected Then
                                For Each fp As SdoFunctionPoint In endObj.FunctionPoints
                                    If fp.Location.Identical(endPt) Then
                                        connected = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If Not connected Then
                                endObj = Nothing
                            End If
                        End If
                    End If
                    ' Both ends must carry a tagged model object of the same type, and then their
                    ' keys are compared. The 配管 case and any unlisted type leave sameObject False,
                    ' so those are never reported as a loop.
                    If startObj IsNot Nothing AndAlso startObj.Tag IsNot Nothing AndAlso endObj IsNot Nothing AndAlso endObj.Tag IsNot Nothing Then
                        Dim startType As ObjectTypeKeys = GetObjectType(startObj.Tag)
                        Dim endType As ObjectTypeKeys = GetObjectType(endObj.Tag)
                        If startType = endType Then
                            Select Case startType
                                Case ObjectTypeKeys.配管
                                Case ObjectTypeKeys.室内機
                                    If CType(startObj.Tag, IndoorUnit).Key = CType(endObj.Tag, IndoorUnit).Key Then
                                        sameObject = True
                                    End If
                                Case ObjectTypeKeys.ヘッダー
                                    If CType(startObj.Tag, HeaderJoint).Key = CType(endObj.Tag, HeaderJoint).Key Then
                                        sameObject = True
                                    End If
                                Case ObjectTypeKeys.電磁弁
                                    If CType(startObj.Tag, FlowSelector).Key = CType(endObj.Tag, FlowSelector).Key Then
                                        sameObject = True
                                    End If
                                Case ObjectTypeKeys.シャットオフバルブ
                                    If CType(startObj.Tag, ShutoffValve).Key = CType(endObj.Tag, ShutoffValve).Key Then
                                        sameObject = True
                                    End If
                            End Select
                        End If
                    End If
                    isLoopError = sameObject
                End If
            End If
            Return isLoopError
        End Get
    End Property

    ''' <summary>
    ''' 配管の接続エラーを判定します
    ''' </summary>
    Public Function TubeErrorCheck() As Boolean
        ' An error means no connection, a loop, or more than one item on either side.
        ' SingleConnectionError is not part of this check, so a tube with one item in and none out
        ' passes.
        Dim isError As Boolean = False
        If Not NoConnectionError AndAlso Not LoopConnectionError Then
            If InItems.Count > 1 OrElse OutItems.Count > 1 Then
                isError = True
            End If
        Else
            isError = True
        End If
        Return isError
    End Function

    ''' <summary>
    ''' 指定端点の反対側の端点を返します
    ''' </summary>
    Public Function GetReversePoint(ByVal pt As SdoPoint, ByRef returnPoint As SdoPoint) As Boolean
        Dim found As Boolean = False
        ' pt must be one of the two end vertices. If it is the first vertex the last one is
        ' returned, otherwise the first. returnPoint is left untouched and False is returned when
        ' pt is not an end.
        If Me.Shape IsNot Nothing AndAlso CheckConnection(pt) Then
            If Me.Shape.Vertexes.Item(0).Identical(pt) Then
                returnPoint = Me.Shape.Vertexes.Item(Me.Shape.Vertexes.Count - 1)
                found = True
            Else
                returnPoint = Me.Shape.Vertexes.Item(0)
                found = True
            End If
        End If
        Return found
    End Function

    '換算係数　0:自動
    Public Property EquivalentCoef() As Decimal
        Get
            Return _equivalentRatio
        End Get
        Set(ByVal value As Decimal)
            ' A new coefficient takes effect at the next EquivalentLength read. Nothing is
            ' recomputed here.
            _equivalentRatio = value
        End Set
    End Property

    '現在読み込みの際だけ利用
    Public Property SizeText() As Comment
        Get
            Return _sizeText
        End Get
        Set(ByVal value As Comment)
            _sizeText = value
        End Set
    End Property
    ''' <summary>
    ''' 配管選定時にLまたはGが変わった時にサイズ設定前にサイズ情報を削除する必要がある場合にTrue
    ''' </summary>
    Public Property SizeTextResetFlg() As Boolean
        Get
            Return _sizeTextResetFlg
        End Get
        Set(ByVal value As Boolean)
            _sizeTextResetFlg = value
        End Set
    End Property

    ' 2018.9.20 SCmode Add Start
    Public Property IsMainTube() As Boolean
        Get
            Return _isMainTube
        End Get
        Set(value As Boolean)
            _isMainTube = value
        End Set
    End Property
    Public Property BasePipes As PipeSize
        Get
            Return _basePipes
        End Get
        Set(value As PipeSize)
            ' The setter replaces the instance, so a PipeSize passed in stays shared with the
            ' caller. Import copies the fields instead.
            _basePipes = value
        End Set
    End Property

    Public Property IMS_Positon() As GlobalModule.UnitIndex
        Get
            Return _IMS_Positon
        End Get
        Set(ByVal value As GlobalModule.UnitIndex)
            _IMS_Positon = value
        End Set
    End Property

    Public Property IMS_AddExpander() As Boolean
        Get
            Return _IMS_AddExpander
        End Get
        Set(ByVal value As Boolean)
            _IMS_AddExpander = value
        End Set
    End Property


    Public Property IMS_AddReducer() As Boolean
        Get
            Return _IMS_AddReducer
        End Get
        Set(ByVal value As Boolean)
            _IMS_AddReducer = value
        End Set
    End Property

    ' 2018.9.20 SCmode Add End

    ''' <summary>
    ''' 配管選定時の上流側室外機ガス管サイズ
    ''' </summary>
    Public Property StandardGasPipeSize() As Decimal
        Get
            Return _standardGasPipeSize
        End Get
        Set(ByVal value As Decimal)
            _standardGasPipeSize = value
        End Set
    End Property

    Public Property StandardDisPipeSize() As Decimal
        Get
            Return _standardDischargePipeSize
        End Get
        Set(ByVal value As Decimal)
            _standardDischargePipeSize = value
        End Set
    End Property
    ''' <summary>
    ''' 配管選定時の上流側室外機液管サイズ
    ''' </summary>
    Public Property StandardLiquidPipeSise() As Decimal
        Get
            Return _standardLiquidPipeSise
        End Get
        Set(ByVal value As Decimal)
            _standardLiquidPipeSise = value
        End Set
    End Property

    ''' <summary>
    ''' 配管径が上流の最大能力室外機と異なる場合=True
    ''' </summary>
    Public Property IsDiameterError() As Boolean
        Get
            Return _isDiameterError
        End Get
        Set(ByVal value As Boolean)
            _isDiameterError = value
        End Set
    End Property
    ''' <summary>
    ''' 配管径が上流の最大能力室外機と全て同一ならTrue
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DiameterIsStandard() As Boolean
        Get
            ' Each single-Case Select is an equality test against the stored standard size. For
            ' any type other than _3Way the discharge result starts True, so only gas and liquid
            ' count. Example: a _2Way tube with Gaz 15.9 against a standard of 15.9, but Liquid
            ' 9.5 against 12.7, returns False.
            Dim bRet As Boolean = False
            Dim bGasResult As Boolean = False
            Dim bLiquidResult As Boolean = False
            Dim bDischargeResult As Boolean = False

            If Me.Type <> TubeTypes._3Way Then
                bDischargeResult = True
            End If

            'Gas配管の比較結果
            Select Case _basePipes.Gaz
                Case _standardGasPipeSize
                    bGasResult = True
            End Select

            'Liquid配管の比較結果
            Select Case _basePipes.Liquid
                Case _standardLiquidPipeSise
                    bLiquidResult = True
            End Select
            '3管の場合のみ
            If Me.Type = TubeTypes._3Way Then
                'Discharge配管の比較結果
                Select Case _basePipes.Discharge
                    Case _standardDischargePipeSize
                        bDischargeResult = True
                End Select
            End If

            If bGasResult = True Then
                If bLiquidResult = True Then
                    If bDischargeResult = True Then
                        bRet = True
                    End If
                End If
            End If

            Return bRet
        End Get
    End Property
    ''' <summary>
    ''' KWI表でサイズ設定された場合=True
    ''' </summary>
    Public Property IsSelectedByKW As Object
        Get
            Return _isSelectedByKW
        End Get
        Set(ByVal Value As Object)
            _isSelectedByKW = Value
        End Set
    End Property
    ''' <summary>
    ''' 手動で更新していた場合=True
    ''' </summary>
    Public Property Renewal_ManualSized() As Boolean
        Get
            Return _renewal_ManualSized
        End Get
        Set(ByVal value As Boolean)
            _renewal_ManualSized = value
        End Set
    End Property
    ''' <summary>
    ''' ガス側同一主管選定フラグ
    ''' </summary>
    Public Property SameMainPipeG_AutoPiping() As Boolean
        Get
            Return _SameMainPipeG_AutoPiping
        End Get
        Set(ByVal value As Boolean)
            _SameMainPipeG_AutoPiping = value
        End Set
    End Property

    ''' <summary>
    ''' 液側同一主管選定フラグ
    ''' </summary>
    Public Property SameMainPipeL_AutoPiping() As Boolean
        Get
            Return _SameMainPipeL_AutoPiping
        End Get
        Set(ByVal value As Boolean)
            _SameMainPipeL_AutoPiping = value
        End Set
    End Property

    ''' <summary>
    ''' 吐出側同一主管選定フラグ
    ''' </summary>
    Public Property SameMainPipeD_AutoPiping() As Boolean
        Get
            Return _SameMainPipeD_AutoPiping
        End Get
        Set(ByVal value As Boolean)
            _SameMainPipeD_AutoPiping = value
        End Set
    End Property

    Public Property EuCNC_SizeUp() As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            _euCNC_sizeup = value
        End Set
    End Property

    '复制者共用属性
    Public ReadOnly Property FloorKey() As Integer
        Get
            ' Floors are encoded in the shape's layer key in thousands. Integer division of a
            ' layer key of 3012 gives 3. A tube without a shape reports 0.
            If Me._shape Is Nothing Then
                Return (0)
            Else
                Return Me._shape.LayerKey \ 1000
            End If
        End Get
    End Property
#Region "配管線上の指定点の上下左右判定"
    Public Function IsVertical(ByVal pt As SdoPoint) As Boolean
        Dim func As Boolean = False

        If _shape IsNot Nothing Then
            ' The first segment the point lies on, within the line width, decides the answer; the
            ' segment is vertical when both ends share X. A point on no segment gives False.
            For i As Integer = 0 To Shape.Vertexes.Count - 2
                If PointOnLine(pt, Shape.Vertexes.Item(i), Shape.Vertexes.Item(i + 1), Shape.LineWidth) Then
                    func = (Shape.Vertexes.Item(i).X = Shape.Vertexes.Item(i + 1).X)
                    Exit For
                End If
            Next
        End If

        Return func
    End Function
#End Region
    Public Function GetPipeSize() As PipeSize
        Return _basePipes
    End Function
    ''' <summary>
    ''' 配管サイズをマージテキストに変換
    ''' </summary>
    ''' <param name="delimiter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTubingSizeMergedText(Optional ByVal delimiter As String = "-") As String
        Dim strGL As String = ""
        Dim strL As String = ""
        Dim strD As String = ""
        '配管サイズ表記修正　2018/10/18 build02
        strGL = FixedDatas.GetPipeDiameterText(Me.Document, GetPipeSize().Gaz, True)
        strL = FixedDatas.GetPipeDiameterText(Me.Document, GetPipeSize().Liquid, True)
        strD = FixedDatas.GetPipeDiameterText(Me.Document, GetPipeSize().Discharge, True)

        If _type = TubeTypes._3Way Then
            Return strL & delimiter & strD & delimiter & strGL
        Else
            Return strL & delimiter & strGL
        End If

    End Function
    Public Function GetFirstVertex() As SdoPoint
        ' (0,0) is returned when there is no shape, which cannot be told apart from a real vertex
        ' at the origin.
        Dim _returnVertex As New SdoPoint(0, 0)

        If Me.Shape IsNot Nothing Then
            _returnVertex = Me.Shape.Vertexes.Item(0)
        End If

        Return _returnVertex
    End Function
    Public Function GetLastVertex() As SdoPoint
        Dim _returnVertex As New SdoPoint(0, 0)

        If Me.Shape IsNot Nothing Then
            _returnVertex = Me.Shape.Vertexes.Item(Me.Shape.Vertexes.Count - 1)
        End If

        Return _returnVertex
    End Function
    Public Function GetNoConnectPoint() As SdoPoint
        Dim _returnPoint As New SdoPoint(0, 0)
        ' Both ends are searched on the Unit and Accessories layers using shape type 61. An end is
        ' open when no unit is found there and there is either no accessory or an end cap. The
        ' start is checked first and returned at once, so with both ends open only the first
        ' vertex comes back. When neither end is open the result is (0,0).
        If Me.Shape IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing Then
            Dim ts As TubingSystem = _ownerCollection.TubingSystem
            Dim _firstPt As SdoPoint = Me.GetFirstVertex
            Dim _firstUnitPointObj As SdoShape = ts.SearchSdoShapeEx(ts.SdoPage, _firstPt, ReservedLayerKeys.Unit, CType(61, SdoShapeTypes), Nothing, 1)
            Dim _firstAcceObj As SdoShape = ts.SearchSdoShapeEx(ts.SdoPage, _firstPt, ReservedLayerKeys.Accessories, CType(61, SdoShapeTypes), Nothing, 1)

            Dim _lastPt As SdoPoint = Me.GetLastVertex
            Dim _lastUnitPointObj As SdoShape = ts.SearchSdoShapeEx(ts.SdoPage, _lastPt, ReservedLayerKeys.Unit, CType(61, SdoShapeTypes), Nothing, 1)
            Dim _lastAcceObj As SdoShape = ts.SearchSdoShapeEx(ts.SdoPage, _lastPt, ReservedLayerKeys.Accessories, CType(61, SdoShapeTypes), Nothing, 1)

            '始点開放
            If _firstUnitPointObj Is Nothing Then
                If _firstAcceObj Is Nothing OrElse
                    GetObjectType(_firstAcceObj.Tag) = ObjectTypeKeys.エンドキャップ Then
                    _returnPoint = _firstPt
                    Return _returnPoint
                End If
            End If

            '終点開放
            If _lastUnitPointObj Is Nothing Then
                If _lastAcceObj Is Nothing OrElse
                    GetObjectType(_lastAcceObj.Tag) = ObjectTypeKeys.エンドキャップ Then
                    _returnPoint = _lastPt
                End If
            End If
        End If

        Return _returnPoint
    End Function
    Public Function GetEndCapsDirection(ByVal pt As SdoPoint) As GlobalModule.TubeDirectionKeys
        ' The default All covers a missing shape, a point that is neither end, and a point equal
        ' to its neighbouring vertex.
        Dim response As TubeDirectionKeys = TubeDirectionKeys.All ' オブジェクトが見つからなかった場合は８方向すべての要素を試験する
        If Me.Shape IsNot Nothing Then
            ' 配管両端についているエンドキャップのみ8方向すべての要素を試験
            Dim startVertex As SdoPoint = Me.GetFirstVertex
            Dim endVertex As SdoPoint = Me.GetLastVertex
            Dim BaseVertex As New SdoPoint(0, 0)
            Dim findVertex As Boolean = False
            ' The ends are matched with Equals rather than Identical. The neighbour is the second
            ' or second-to-last vertex, and the direction runs from that neighbour out to the end.
            If pt.Equals(startVertex) Then
                BaseVertex = Shape.Vertexes.Item(1)
                findVertex = True
            ElseIf pt.Equals(endVertex) Then
                BaseVertex = Shape.Vertexes.Item(Shape.Vertexes.Count - 2)
                findVertex = True
            End If
            If findVertex Then
                ' 上下右左のみ対応
                If pt.X = BaseVertex.X Then
                    If pt.Y > BaseVertex.Y Then
                        response = TubeDirectionKeys.Top
                    ElseIf pt.Y < BaseVertex.Y Then
                        response = TubeDirectionKeys.Bottom
                    End If
                ElseIf pt.Y = BaseVertex.Y Then
                    If pt.X > BaseVertex.X Then
                        response = TubeDirectionKeys.Right
                    ElseIf pt.X < BaseVertex.X Then
                        response = TubeDirectionKeys.Left
                    End If
                Else
                    ' Slanted ends use the angle from the neighbour, repaired into a full turn.
                    ' For example, 100 degrees gives Top, 200 gives Left, 300 gives Bottom, and 10
                    ' or 330 gives Right.
                    Dim angle As Double = SdoMath.RepairDegrees(SdoMath.Degrees(SdoTools.GetLineAngle(BaseVertex, pt)))
                    If angle > 45 AndAlso angle <= 135 Then
                        response = TubeDirectionKeys.Top
                    ElseIf angle > 135 AndAlso angle <= 225 Then
                        response = TubeDirectionKeys.Left
                    ElseIf angle > 225 AndAlso angle <= 315 Then
                        response = TubeDirectionKeys.Bottom
                    Else
                        response = TubeDirectionKeys.Right
                    End If
                End If
            End If
        End If
        Return response
    End Function
    Public Function CheckConnection(ByVal pt As SdoPoint) As Boolean
        Dim f As Boolean = False

        ' A shape needs at least two vertices to have separate ends. Only the first and last
        ' vertices count, never an inner bend point.
        If _shape IsNot Nothing AndAlso _shape.Vertexes.Count > 1 Then
            If _shape.Vertexes.Item(0).Identical(pt) OrElse _shape.Vertexes.Item(_shape.Vertexes.Count - 1).Identical(pt) Then
                f = True
            End If
        End If

        Return f
    End Function
    ''' <summary>
    ''' 体化配管前段がTCEUDx体化キャビネットの場合True
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsBetween3FS_TCEUDx() As Boolean
        Get
            ' True only when there is exactly one upstream item, it is a FlowSelector, and its
            ' GetDownStreamDx returns something. The Length property then reports 0.
            Dim bRet As Boolean = False
            If Me._inItems.Count = 1 Then
                Dim fs As FlowSelector = TryCast(Me._inItems(0), FlowSelector)
                If fs IsNot Nothing Then
                    If fs.GetDownStreamDx IsNot Nothing Then
                        bRet = True
                    End If
                End If
            End If
            Return bRet
        End Get
    End Property

    Public ReadOnly Property CheckTCEUDxInnerTubeLength() As Boolean
        Get
            Dim bRet As Boolean = False
            ' Only the first downstream item is examined. It must be an IndoorUnit, and any of its
            ' Dx inner tubes with a length of exactly 0 makes the result True.
            Dim idu As IndoorUnit = TryCast(Me._outItems(0), IndoorUnit)
            If idu IsNot Nothing Then
                For Each innerTube As IndoorUnit.DxInnerTube In idu.DxDetailTubes.Values
                    If innerTube.Length = 0 Then
                        bRet = True
                        Exit For
                    End If
                Next
            End If
            Return bRet
        End Get
    End Property
    ''' <summary>
    ''' 配管データをXmlElementから読み込みます
    ''' </summary>
    ''' <param name="parent">要素</param>
    ''' <remarks></remarks>
    Public Overrides Sub LoadXml(ByVal parent As XmlElement)
        ' The base class loads its part first. The fields below are then read by element name,
        ' matching what AppendXml writes.
        MyBase.LoadXml(parent)
        'Length
        _length = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "Length"))
        ' This is the stored value. It is still what EquivalentLength returns only if the
        ' coefficient read next is 0 and both bend counts are 0.
        _equivalentLength = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "EquivalentLength"))
        '換算係数追加処理　0:自動
        _equivalentRatio = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "EquivalentCoef"))
        '曲率追加
        BendCountNormal = ConvertValue.ToInt(XmlTools.GetValue(parent, "BendCountNormal"))
        BendCountLong = ConvertValue.ToInt(XmlTools.GetValue(parent, "BendCountLong"))
        _basePipes.Gaz = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "BasePipeGaz"))
        _basePipes.Liquid = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "BasePipeLiquid"))
        _basePipes.Discharge = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "BasePipeDischarge"))
        _ballValveConnected = ConvertValue.ToBool(XmlTools.GetValue(parent, "BallValveConnected"))
        _ballValvePosIndex = ConvertValue.ToInt(XmlTools.GetValue(parent, "BallValvePosIndex"))
        _endCapConnect = ConvertValue.ToBool(XmlTools.GetValue(parent, "EndCapConnect"))
        _endCapConnectIndex = ConvertValue.ToInt(XmlTools.GetValue(parent, "EndCapConnectIndex"))
        _pageBreakConnected = ConvertValue.ToBool(XmlTools.GetValue(parent, "PageBreakConnected"))
        ' Cleared first, so a document without a Shape element leaves the tube without geometry.
        ' When the element exists, _ownerCollection and its TubingSystem must be set.
        _shape = Nothing
        If parent.Item("Shape") IsNot Nothing Then
            _shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing), SdoPolylineShape)
            ' This mirrors the Shape setter: the draw hook and the back-reference in Tag are both
            ' needed for custom drawing and for finding the tube from the shape.
            _shape.DrawShape = AddressOf TubeDrawShape
            _shape.Tag = Me
        End If
        IsOuConnect = ConvertValue.ToBool(XmlTools.GetValue(parent, "IsOuConnect"))
        Dim _val As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "IMS_Positon"))
        ' Only values 2 through 5 are accepted. Anything else, including a missing element, keeps
        ' the position set by the constructor.
        If _val > 1 AndAlso _val < 6 Then
            IMS_Positon = _val
        End If

        'IMS対応
        IMS_AddExpander = ConvertValue.ToBool(XmlTools.GetValue(parent, "IMS_AddExpander"))
        IMS_AddReducer = ConvertValue.ToBool(XmlTools.GetValue(parent, "IMS_AddReducer"))

        ' 手動で更新
        Renewal_ManualSized = ConvertValue.ToBool(XmlTools.GetValue(parent, "Renewal_ManualSized"))

        ' ガス側・液側同一主管化
        SameMainPipeG_AutoPiping = ConvertValue.ToBool(XmlTools.GetValue(parent, "SameMainPipeG_AutoPiping"))
        SameMainPipeL_AutoPiping = ConvertValue.ToBool(XmlTools.GetValue(parent, "SameMainPipeL_AutoPiping"))
        ' 吐出側同一主管化
        SameMainPipeD_AutoPiping = ConvertValue.ToBool(XmlTools.GetValue(parent, "SameMainPipeD_AutoPiping"))

    End Sub
    ''' <summary>
    ''' 配管データをXmlElementに追加します
    ''' </summary>
    ''' <param name="parent">要素</param>
    ''' <remarks></remarks>
    Public Overrides Sub AppendXml(ByVal parent As XmlElement)
        ' The element names here must stay in step with LoadXml. Length is written from _length,
        ' so the 0 that the Length property can report is never saved.
        MyBase.AppendXml(parent)
        'Length
        XmlTools.AppendValue(parent, "Length", _length.ToString)
        ' Saved as computed at save time, so a file opened in ratio or bend mode stores the
        ' derived value rather than whatever was last set.
        XmlTools.AppendValue(parent, "EquivalentLength", Me.EquivalentLength.ToString)
        '換算係数追加処理　0:自動
        XmlTools.AppendValue(parent, "EquivalentCoef", Me.EquivalentCoef.ToString)
        '曲率追加　2018/10/18 build02
        XmlTools.AppendValue(parent, "BendCountNormal", Me.BendCountNormal.ToString)
        XmlTools.AppendValue(parent, "BendCountLong", Me.BendCountLong.ToString)
        XmlTools.AppendValue(parent, "BasePipeGaz", _basePipes.Gaz)
        XmlTools.AppendValue(parent, "BasePipeLiquid", _basePipes.Liquid)
        XmlTools.AppendValue(parent, "BasePipeDischarge", _basePipes.Discharge)
        XmlTools.AppendValue(parent, "BallValveConnected", _ballValveConnected.ToString)
        XmlTools.AppendValue(parent, "BallValvePosIndex", _ballValvePosIndex.ToString)
        XmlTools.AppendValue(parent, "EndCapConnect", _endCapConnect.ToString)
        XmlTools.AppendValue(parent, "EndCapConnectIndex", _endCapConnectIndex.ToString)
        XmlTools.AppendValue(parent, "PageBreakConnected", _pageBreakConnected.ToString)
        ' The shape goes into its own child element, which LoadXml looks for by the same name.
        If _shape IsNot Nothing Then
            Dim e As XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(e)
        End If
        XmlTools.AppendValue(parent, "IsOuConnect", IsOuConnect.ToString)

        ' The position is written as its integer value; LoadXml only accepts it back when it falls
        ' between 2 and 5.
        XmlTools.AppendValue(parent, "IMS_Positon", CInt(IMS_Positon).ToString)

        '---2015.09.24ここから
        'IMS対応
        XmlTools.AppendValue(parent, "IMS_AddExpander", IMS_AddExpander.ToString)
        XmlTools.AppendValue(parent, "IMS_AddReducer", IMS_AddReducer.ToString)
        '---2015.09.24まで

        ' 手動で更新
        XmlTools.AppendValue(parent, "Renewal_ManualSized", Renewal_ManualSized.ToString)

        ' ガス側・液側同一主管化
        XmlTools.AppendValue(parent, "SameMainPipeG_AutoPiping", SameMainPipeG_AutoPiping.ToString)
        XmlTools.AppendValue(parent, "SameMainPipeL_AutoPiping", SameMainPipeL_AutoPiping.ToString)
        ' 吐出側同一主管化
        XmlTools.AppendValue(parent, "SameMainPipeD_AutoPiping", SameMainPipeD_AutoPiping.ToString)
    End Sub
    ''' <summary>
    ''' オブジェクトを描画します
    ''' </summary>
    ''' <param name="shape">図形</param>
    ''' <param name="drawArgs">描画パラメータ</param>
    ''' <remarks></remarks>
    Public Sub TubeDrawShape(ByVal shape As SdoShape, ByVal drawArgs As SdoShapeDrawArgs)
        Dim device As SdoDevice = drawArgs.Device

        With shape
            ' 面

            If .Closed Then
                ' Fill and hatching apply only to closed shapes. The fill region is created once,
                ' reused for hatching and then disposed. An exception from FillRegion is caught
                ' and ignored, so the outlines still draw.
                Dim RGN As Region = Nothing
                If drawArgs.FillDraw AndAlso .FillDraw Then
                    Dim Brush As System.Drawing.Brush = .CreateFillBrush(drawArgs)
                    If Brush IsNot Nothing Then
                        RGN = .CreateFillRegion(device)
                        If RGN IsNot Nothing Then
                            Try
                                device.Graph.FillRegion(Brush, RGN)
                            Catch ex As Exception
                            End Try
                        End If
                        Brush.Dispose()
                    End If
                End If
                If .Hatching.CanHatching Then
                    If RGN Is Nothing Then RGN = .CreateFillRegion(device)
                    If RGN IsNot Nothing Then
                        .Hatching.Draw(shape, RGN, drawArgs)
                    End If
                End If
                If RGN IsNot Nothing Then
                    RGN.Dispose()
                End If
            End If
        End With

        ' Each LineInfo is one piece of the path with its own color: a single piece normally, or
        ' alternating dashes when there is a loop error.
        Dim lineInfos As List(Of LineInfo) = CreateLineInfoList(shape)

        For Each lineInfo In lineInfos
            With shape
                If .LineDraw Then
                    Dim pen As SdoDrawPen = Nothing
                    Dim bgPen As SdoDrawPen = Nothing
                    If .Closed Then
                        ' Two pens per piece: bgPen is turned white and 3 wider and drawn first,
                        ' leaving a white margin where this line passes over others; pen then
                        ' draws the colored line on top.
                        pen = .CreateDrawPen(drawArgs)
                        bgPen = .CreateDrawPen(drawArgs)
                    Else
                        pen = .CreateDrawPen(drawArgs, .LineStartTipPointStyleInfo, .LineEndTipPointStyleInfo)
                        bgPen = .CreateDrawPen(drawArgs, .LineStartTipPointStyleInfo, .LineEndTipPointStyleInfo)
                    End If
                    pen.Pen.Color = lineInfo.Color
                    bgPen.Pen.Color = Color.White
                    bgPen.Pen.Width += 3.0F
                    '太い軌跡を描く場合、前景色の端線を描かない
                    Dim bgPen_WidthEdgeDraw As Boolean = False
                    ' For thick lines with edge drawing enabled, the colored pen's width is set to
                    ' 0 and both passes trace the outline region from GetRegionOfLines instead of
                    ' the centre line. Example: a 4-wide pen drops to 0, while the white pen, at
                    ' 7, traces the same region.
                    If pen.Pen.Width >= 3.0F AndAlso drawArgs.LineWidthEdgeDraw Then
                        pen.Pen.Width = 0.0F
                        bgPen_WidthEdgeDraw = True
                    End If
                    ' Open lines also get their start and end tip styles. These read the first two
                    ' and last two points, so a piece needs at least two points.
                    If Not .Closed Then
                        '太い軌跡を描く場合、端点形状は描かれないため無効に
                        If bgPen_WidthEdgeDraw Then
                            Dim region As SdoRegion = SdoTools.GetRegionOfLines(lineInfo.WorkDatas, False, .LineWidth, .CircleDivMinCount, .CircleDivMaxLineLength)
                            device.DrawLines(bgPen.Pen, region.Points)
                        Else
                            device.DrawLines(bgPen.Pen, lineInfo.WorkDatas)
                        End If

                        If .LineStartTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
                            .LineStartTipPointStyleInfo.Draw(drawArgs, bgPen.Pen, .LineWidth, lineInfo.WorkDatas.Item(0), lineInfo.WorkDatas.Item(1))
                        End If
                        If .LineEndTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
                            .LineEndTipPointStyleInfo.Draw(drawArgs, bgPen.Pen, .LineWidth, lineInfo.WorkDatas.Item(lineInfo.WorkDatas.Count - 1), lineInfo.WorkDatas.Item(lineInfo.WorkDatas.Count - 2))
                        End If
                    Else
                        '太い軌跡を描く場合、端点形状は描かれないため無効に
                        If bgPen_WidthEdgeDraw Then
                            Dim region As SdoRegion = SdoTools.GetRegionOfLines(lineInfo.WorkDatas, True, .LineWidth, .CircleDivMinCount, .CircleDivMaxLineLength)
                            device.DrawPolygon(bgPen.Pen, region)
                        Else
                            ' A closed path whose last point differs from its first gets the first
                            ' point appended so the outline closes.
                            If lineInfo.WorkDatas.Item(0).Identical(lineInfo.WorkDatas.Item(lineInfo.WorkDatas.Count - 1)) Then
                                device.DrawLines(bgPen.Pen, lineInfo.WorkDatas)
                            Else
                                Dim pts As New SdoPointCollection(lineInfo.WorkDatas)
                                pts.Add(lineInfo.WorkDatas.Item(0))
                                device.DrawLines(bgPen.Pen, pts)
                            End If
                        End If
                    End If
                    '追加コード：2005.07.04
                    For j As Integer = 0 To .WorkDataChildCount - 1
                        If .WorkDataChilds(j).Count > 0 Then
                            '太い軌跡を描く場合、端点形状は描かれないため無効に
                            If bgPen_WidthEdgeDraw Then
                                Dim region As SdoRegion = SdoTools.GetRegionOfLines(.WorkDataChilds(j), True, .LineWidth, .CircleDivMinCount, .CircleDivMaxLineLength)
                                device.DrawPolygon(bgPen.Pen, region)
                            Else
                                Dim pts As New SdoPointCollection(.WorkDataChilds(j))
                                pts.Add(.WorkDataChilds(j).Item(0))
                                device.DrawLines(bgPen.Pen, pts)
                            End If
                        End If
                    Next
                    ' The white pass ends here. The colored pass below repeats the same steps with
                    ' pen so it lands exactly over the margin.
                    bgPen.Dispose()

                    If Not .Closed Then
                        '太い軌跡を描く場合、端点形状は描かれないため無効に
                        If bgPen_WidthEdgeDraw Then
                            Dim region As SdoRegion = SdoTools.GetRegionOfLines(lineInfo.WorkDatas, False, .LineWidth, .CircleDivMinCount, .CircleDivMaxLineLength)
                            device.DrawLines(pen.Pen, region.Points)
                        Else
                            device.DrawLines(pen.Pen, lineInfo.WorkDatas)
                        End If

                        If .LineStartTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
                            .LineStartTipPointStyleInfo.Draw(drawArgs, pen.Pen, .LineWidth, lineInfo.WorkDatas.Item(0), lineInfo.WorkDatas.Item(1))
                        End If
                        If .LineEndTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
                            .LineEndTipPointStyleInfo.Draw(drawArgs, pen.Pen, .LineWidth, lineInfo.WorkDatas.Item(lineInfo.WorkDatas.Count - 1), lineInfo.WorkDatas.Item(lineInfo.WorkDatas.Count - 2))
                        End If
                    Else
                        '太い軌跡を描く場合、端点形状は描かれないため無効に
                        If bgPen_WidthEdgeDraw Then
                            Dim region As SdoRegion = SdoTools.GetRegionOfLines(lineInfo.WorkDatas, True, .LineWidth, .CircleDivMinCount, .CircleDivMaxLineLength)
                            device.DrawPolygon(pen.Pen, region)
                        Else
                            If lineInfo.WorkDatas.Item(0).Identical(lineInfo.WorkDatas.Item(lineInfo.WorkDatas.Count - 1)) Then
                                device.DrawLines(pen.Pen, lineInfo.WorkDatas)
                            Else
                                Dim pts As New SdoPointCollection(lineInfo.WorkDatas)
                                pts.Add(lineInfo.WorkDatas.Item(0))
                                device.DrawLines(pen.Pen, pts)
                            End If
                        End If
                    End If

                    '追加コード：2005.07.04
                    For j As Integer = 0 To .WorkDataChildCount - 1
                        If .WorkDataChilds(j).Count > 0 Then
                            '太い軌跡を描く場合、端点形状は描かれないため無効に
                            If bgPen_WidthEdgeDraw Then
                                Dim region As SdoRegion = SdoTools.GetRegionOfLines(.WorkDataChilds(j), True, .LineWidth, .CircleDivMinCount, .CircleDivMaxLineLength)
                                device.DrawPolygon(pen.Pen, region)
                            Else
                                Dim pts As New SdoPointCollection(.WorkDataChilds(j))
                                pts.Add(.WorkDataChilds(j).Item(0))
                                device.DrawLines(pen.Pen, pts)
                            End If
                        End If
                    Next
                    pen.Dispose()
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' 選択時に描画した上に白抜き図形を描かないために、
    ''' 標準の線を分割します
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateLineInfoList(ByVal shape As SdoShape) As List(Of LineInfo)
        ' Builds the pieces TubeDrawShape draws in three stages. It finds where this shape crosses
        ' shapes drawn below it on the same layer, replaces the path around each crossing with an
        ' arc of radius 4.9, then returns either the whole path in the line color or colored
        ' dashes when the tube has a loop error.
        Dim root As SdoRoot = shape.OwnerCollection.Root

        Dim lineInfos As New List(Of LineInfo)

        Dim workLines As List(Of SdoLine) = shape.Vertexes.ToLineList(shape.Vertexes.IsClosed)
        Dim breakPoints As New List(Of SdoPoint)

        '線上の点を中心に図形を検索する
        ' 再帰呼び出しだとDictionaryが更新され配列中に更新後のshapeが現れるので
        ' すべて更新済みのものがチェックされてしまいデータロスする問題、Forで回す
        For Each scan As SdoShape In shape.OwnerCollection.GetLayerShapeList(shape.LayerKey)
            ' Only shapes whose bounding rectangles touch are compared segment by segment, and
            ' identical segments are skipped.
            If SdoTools.RectContactRect(shape.RectRegion, scan.RectRegion) Then
                For Each l As SdoLine In workLines
                    For Each sl As SdoLine In scan.Vertexes.ToLineList(scan.Vertexes.IsClosed)
                        If Not l.Equals(sl) Then
                            Dim crossPoint As New SdoPoint()
                            If SdoTools.GetLineIntersectPoint(l.P1, l.P2, sl.P1, sl.P2, crossPoint) Then
                                ' 点が端点でないことを確認
                                If Not crossPoint.Identical(l.P1) AndAlso Not crossPoint.Identical(l.P2) _
                                AndAlso Not crossPoint.Identical(sl.P1) AndAlso Not crossPoint.Identical(sl.P2) Then

                                    ' Crossings at any endpoint are ignored. The rule fixes which
                                    ' of two crossing lines hops so that only one does: against
                                    ' another shape, this one breaks when the other has a lower
                                    ' Z-order position; against itself, a segment breaks when the
                                    ' crossing segment comes earlier in its own list.
                                    Dim breakTarget As Boolean = False
                                    If shape Is scan Then
                                        If workLines.IndexOf(sl) < workLines.IndexOf(l) Then
                                            breakTarget = True
                                        End If
                                    Else
                                        If shape.OwnerCollection.GetZOrderPosition(scan) < shape.OwnerCollection.GetZOrderPosition(shape) Then
                                            breakTarget = True
                                        End If
                                    End If

                                    ' Duplicate crossings, such as one point found through two
                                    ' shapes, produce a single hop.
                                    If breakTarget AndAlso Not breakPoints.Contains(crossPoint) Then
                                        breakPoints.Add(crossPoint)
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        Next


        Dim paths As New SdoPointCollection

        If breakPoints.Count > 0 Then
            ' 4.9 is the hop radius. It also sets the circle used to find where the path enters
            ' and leaves each crossing.
            Dim arcSearchDistance As Double = 4.9

            '点上の点を中心に図形を検索する
            Dim arcInfos As New SortedDictionary(Of Integer, SortedDictionary(Of Double, ArcInfo))
            For Each bp As SdoPoint In breakPoints
                ' A polygon approximating the circle is intersected with the work-data segments in
                ' order. The first hit becomes StartPt and the next distinct hit EndPt, and the
                ' scan stops once both are found.
                Dim basePoints As SdoPointCollection = SdoTools.CreateCirclePoints(bp, arcSearchDistance, root.CircleDivMinCount, root.CircleDivMaxLineLength)

                Dim ainfo As New ArcInfo(-1, -1, bp)
                '----1本ずつチェックすることにより処理高速化  2011/09/28
                For j As Integer = 0 To shape.WorkDatas.Count - 2
                    Dim p1 As SdoPoint = shape.WorkDatas.Item(j)
                    Dim p2 As SdoPoint = shape.WorkDatas.Item(j + 1)
                    For Each basePoint In basePoints.ToLineList(True)
                        Dim intersectPoint As New SdoPoint
                        If SdoTools.GetLineIntersectPoint(p1, p2, basePoint.P1, basePoint.P2, intersectPoint) Then
                            If ainfo.StartIndex < 0 Then
                                ainfo.StartIndex = j
                                ainfo.StartPt = intersectPoint
                            Else
                                If Not ainfo.StartPt.Identical(intersectPoint) Then
                                    ainfo.EndIndex = j
                                    ainfo.EndPt = intersectPoint
                                End If
                            End If
                        End If
                    Next
                    If ainfo.StartIndex >= 0 AndAlso ainfo.EndIndex >= 0 Then
                        Exit For
                    End If
                Next

                ' When both hits fall on the same segment, they are sorted relative to that
                ' segment's first vertex, so StartPt comes before EndPt in drawing order.
                If ainfo.StartIndex >= 0 AndAlso ainfo.EndIndex >= 0 AndAlso ainfo.StartIndex = ainfo.EndIndex Then
                    Dim p1 As SdoPoint = shape.WorkDatas.Item(ainfo.StartIndex)
                    Dim pts As New SdoPointCollection
                    pts.Add(ainfo.StartPt)
                    pts.Add(ainfo.EndPt)
                    pts.Sort(p1)
                    ainfo.StartPt = pts.Item(0)
                    ainfo.EndPt = pts.Item(1)
                End If


                If ainfo.StartIndex >= 0 AndAlso ainfo.EndIndex >= 0 Then
                    ' The distance from the crossing to its segment's start vertex is the key that
                    ' orders several arcs on one segment along it.
                    Dim dist As Double = SdoTools.GetPointDistance(bp, shape.WorkDatas.Item(ainfo.StartIndex))
                    '--->円弧処理不具合 2017/01/05
                    Dim angle As Double = SdoTools.RoundAngle(SdoMath.RepairRadians(SdoTools.GetLineAngle(ainfo.StartPt, ainfo.EndPt)))
                    ' Steep chords are always generated from the lower-Y hit and shallow ones from
                    ' the higher-X hit, so every hop bulges to the same side for a given
                    ' direction. A reversed generation is flipped back so ArcPoints runs from
                    ' StartPt to EndPt.
                    If (angle >= (0.25D * Math.PI) AndAlso angle <= (0.75D * Math.PI)) OrElse (angle >= (1.25D * Math.PI) AndAlso angle < (1.75D * Math.PI)) Then
                        If ainfo.StartPt.Y < ainfo.EndPt.Y Then
                            ainfo.ArcPoints = SdoTools.CreateArcPoints(bp, arcSearchDistance, ainfo.StartPt, ainfo.EndPt, root.CircleDivMinCount, root.CircleDivMaxLineLength)
                        Else
                            Dim pts As SdoPointCollection = SdoTools.CreateArcPoints(bp, arcSearchDistance, ainfo.EndPt, ainfo.StartPt, root.CircleDivMinCount, root.CircleDivMaxLineLength)
                            ainfo.ArcPoints = New SdoPointCollection
                            For i As Integer = pts.Count - 1 To 0 Step -1
                                ainfo.ArcPoints.Add(pts.Item(i))
                            Next
                        End If
                    Else
                        If ainfo.StartPt.X < ainfo.EndPt.X Then
                            Dim pts As SdoPointCollection = SdoTools.CreateArcPoints(bp, arcSearchDistance, ainfo.EndPt, ainfo.StartPt, root.CircleDivMinCount, root.CircleDivMaxLineLength)
                            ainfo.ArcPoints = New SdoPointCollection
                            For i As Integer = pts.Count - 1 To 0 Step -1
                                ainfo.ArcPoints.Add(pts.Item(i))
                            Next
                        Else
                            ainfo.ArcPoints = SdoTools.CreateArcPoints(bp, arcSearchDistance, ainfo.StartPt, ainfo.EndPt, root.CircleDivMinCount, root.CircleDivMaxLineLength)
                        End If
                    End If
                    ' Arcs are grouped by start segment and ordered by distance within it. A
                    ' second arc at exactly the same distance on the same segment is dropped.
                    If Not arcInfos.ContainsKey(ainfo.StartIndex) Then
                        arcInfos.Add(ainfo.StartIndex, New SortedDictionary(Of Double, ArcInfo))
                    End If
                    If Not arcInfos.Item(ainfo.StartIndex).ContainsKey(dist) Then
                        arcInfos.Item(ainfo.StartIndex).Add(dist, ainfo)
                    End If
                End If
            Next

            '線に集約
            Dim i2 As New SdoPointCollection

            Dim startIndex As Integer = -1
            ' The loop walks the vertices. At a segment with arcs it emits the start vertex,
            ' unless the previous arc already ended in this segment, then all arc points, and
            ' jumps i to the last arc's EndIndex so the vertices bypassed by the hop are skipped.
            ' Setting i to nextStartIndex - 1 when another arc starts there lets the loop
            ' increment land on it.
            For i As Integer = 0 To shape.WorkDatas.Count - 1
                If arcInfos.ContainsKey(i) Then
                    Dim arcPoints As New SdoPointCollection
                    If i <> startIndex Then
                        arcPoints.Add(shape.WorkDatas.Item(i))
                    End If
                    Dim nextStartIndex As Integer = 0
                    For Each lineLen As Double In arcInfos.Item(i).Keys
                        Dim arcInfo As ArcInfo = arcInfos.Item(i).Item(lineLen)
                        For d As Integer = 0 To arcInfo.ArcPoints.Count - 1
                            arcPoints.Add(arcInfo.ArcPoints.Item(d))
                        Next
                        nextStartIndex = arcInfo.EndIndex
                    Next

                    For d As Integer = 0 To arcPoints.Count - 1
                        i2.Add(arcPoints.Item(d))
                    Next
                    startIndex = nextStartIndex
                    If arcInfos.ContainsKey(nextStartIndex) AndAlso i < nextStartIndex Then
                        i = nextStartIndex - 1
                    Else
                        i = nextStartIndex
                    End If

                Else
                    i2.Add(shape.WorkDatas.Item(i))
                End If
            Next
            ' Any point left within 4.8 of a crossing (the radius less 0.1) is removed. This
            ' clears original vertices inside a hop while keeping the arc points, which lie on the
            ' 4.9 circle.
            For Each key As Integer In arcInfos.Keys
                For Each dist As Double In arcInfos.Item(key).Keys
                    Dim arcInfo As ArcInfo = arcInfos.Item(key).Item(dist)
                    For i As Integer = i2.Count - 1 To 0 Step -1
                        Dim pt As SdoPoint = i2.Item(i)
                        If SdoTools.PointInCircle(arcInfo.CenterPt, arcSearchDistance - 0.1, pt.X, pt.Y) Then
                            i2.Remove(i)
                        End If
                    Next
                Next
            Next
            paths = i2
        Else
            ' With no crossings, the work data is copied unchanged.
            paths = New SdoPointCollection(shape.WorkDatas)
        End If

        Dim isLoop As Boolean = False
        Dim faildTube As Tube
        ' The loop state comes from the Tube held in Tag, so shapes not tagged with a Tube always
        ' draw as one plain piece.
        If shape.Tag IsNot Nothing Then
            faildTube = TryCast(shape.Tag, Tube)
            If faildTube IsNot Nothing Then
                If faildTube.LoopConnectionError Then
                    isLoop = True
                End If
            End If
        End If


        If isLoop Then
            ' The path is cut into pieces about 20 units long, alternating between the two
            ' loop-error colors and starting with TubeError_LoopConnect2. A break point ends one
            ' piece and starts the next, and length left over on a segment carries into the count
            ' for the following segment.
            Dim dotLen As Double = 20
            Dim curLen As Double = 0
            Dim nextWorkDatas As New SdoPointCollection
            Dim flg As Boolean = False
            nextWorkDatas.Add(paths.Item(0))
            For Each line As SdoLine In paths.ToLineList(paths.IsClosed)
                Dim len As Double = line.Length
                If curLen + len >= dotLen Then
                    Dim startPt As SdoPoint = line.P1
                    Do
                        Dim breakPt As SdoPoint = SdoTools.GetLineExtend(startPt, line.P2, dotLen - curLen - len)
                        nextWorkDatas.Add(breakPt)
                        Dim linfo As New LineInfo()
                        linfo.WorkDatas = nextWorkDatas
                        If flg Then
                            linfo.Color = SpgDrawingConfig.TubeError_LoopConnect1
                        Else
                            linfo.Color = SpgDrawingConfig.TubeError_LoopConnect2
                        End If
                        flg = Not flg
                        lineInfos.Add(linfo)
                        nextWorkDatas = New SdoPointCollection
                        nextWorkDatas.Add(breakPt)
                        len = SdoTools.GetPointDistance(breakPt, line.P2)
                        curLen = 0
                    Loop While curLen + len >= dotLen
                    If Not nextWorkDatas.Contains(line.P2, True) Then
                        nextWorkDatas.Add(line.P2)
                    End If
                    curLen = len
                Else
                    nextWorkDatas.Add(line.P2)
                    curLen += len
                End If

            Next
            ' A trailing piece shorter than 20 is still emitted, in the next alternating color.
            If curLen > 0 Then
                Dim linfo As New LineInfo()
                linfo.WorkDatas = nextWorkDatas
                If flg Then
                    linfo.Color = SpgDrawingConfig.TubeError_LoopConnect1
                Else
                    linfo.Color = SpgDrawingConfig.TubeError_LoopConnect2
                End If
                lineInfos.Add(linfo)
            End If
        Else
            ' Normal case: one piece covering the whole path, in the shape's own line color.
            Dim linfo As New LineInfo()
            linfo.WorkDatas = paths
            linfo.Color = shape.LineColor
            lineInfos.Add(linfo)
        End If
        Return lineInfos
    End Function
    Private Structure ArcInfo
        ''' <summary>
        ''' StartIndex and EndIndex of -1 mean the path was not found to cross the circle. CenterPt
        ''' is the crossing the arc goes around, also used when removing leftover points.
        ''' </summary>
        Public StartIndex As Integer
        Public EndIndex As Integer
        Public StartPt As SdoPoint
        Public EndPt As SdoPoint
        Public CenterPt As SdoPoint
        Public ArcPoints As SdoPointCollection
        Public Sub New(ByVal startValue As Integer, ByVal endValue As Integer, ByVal centerPoint As SdoPoint)
            Me.StartIndex = startValue
            Me.EndIndex = endValue
            Me.CenterPt = centerPoint
        End Sub
    End Structure
    ''' <summary>
    ''' 線分情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure LineInfo
        ''' <summary>
        ''' WorkDatas is the point path of one piece and Color its stroke color. TubeDrawShape draws
        ''' each piece separately with its own pens.
        ''' </summary>
        Dim WorkDatas As SdoPointCollection
        Dim Color As Color
    End Structure

    '指定点が2点の線分上に存在するかを返す。
    Public Shared Function PointOnLine(ByVal pbPoint As SdoPoint, ByVal lp1 As SdoPoint, ByVal lp2 As SdoPoint, ByVal lineWidth As Double) As Boolean
        ' First a quick rejection: the segment's bounding box is widened by half the line width.
        ' For (0,0)-(10,0) with width 2 the box is (-1,-1)-(11,1).
        Dim w As Double = lineWidth / 2.0
        Dim lr As New SdoRectRegion(lp1, lp2)
        lr.Optimize()
        lr.X1 -= w
        lr.Y1 -= w
        lr.X2 += w
        lr.Y2 += w

        If SdoTools.PointInRect(lr, pbPoint) Then
            ' Then a 2-by-2 box around the point, 1 unit on each side, must touch the line drawn
            ' at the given width.
            Dim width As Integer = 1
            Dim br As New SdoRectRegion(pbPoint.X - width, pbPoint.Y - width, pbPoint.X + width, pbPoint.Y + width)
            Return SdoTools.LineInRect(br, lp1, lp2, lineWidth)
        Else
            PointOnLine = False
        End If

    End Function

    '2線分が一定の距離で重なっているかを返す。
    Public Shared Function LineOverlap(ByVal l1p1 As SdoPoint, ByVal l1p2 As SdoPoint, ByVal l2p1 As SdoPoint, ByVal l2p2 As SdoPoint) As Boolean
        ' Each segment's bounding box is widened by 1.5 on every side, and only boxes that touch
        ' go on to the exact or angular tests.
        Dim distance As Double = 3.0F / 2
        Dim vl1 As New SdoRectRegion(l1p1, l1p2)
        vl1.Optimize()
        vl1.X1 -= distance
        vl1.Y1 -= distance
        vl1.X2 += distance
        vl1.Y2 += distance


        Dim vl2 As New SdoRectRegion(l2p1, l2p2)
        vl2.Optimize()
        vl2.X1 -= distance
        vl2.Y1 -= distance
        vl2.X2 += distance
        vl2.Y2 += distance

        LineOverlap = False
        If SdoTools.RectContactRect(vl1, vl2) Then
            If SdoTools.LineOverlap(l1p1, l1p2, l2p1, l2p2) Then
                LineOverlap = True
            Else
                ' 直線は正確に重なっていないので代理アルゴリズム
                ' 線分の交点が誤差の範囲で一致するか否かを確認する

                ' 点はＯＫでも角度がおかしい場合の対応
                ' 10度以内の場合に重なるとみなす
                Dim CountOfCheck As Double = SdoMath.Radians(10) ' 許容角度
                ' Without an exact overlap, the segments' intersection point is used. Rays from it
                ' to an endpoint of each line are compared, and a folded angle difference under
                ' the tolerance counts as overlap. Endpoints equal to the intersection are skipped
                ' because they give no direction.
                Dim pt As SdoPoint
                If SdoTools.GetLineIntersectPoint(l1p1, l1p2, l2p1, l2p2, pt) Then
                    If Not pt.Identical(l2p1) Then
                        If Not pt.Identical(l1p1) AndAlso _
                            GetLineAngle(SdoTools.GetLineAngle(pt, l1p1) - SdoTools.GetLineAngle(pt, l2p1)) < CountOfCheck Then
                            ' 線が見事に接する場合は、GetLineAngleの計算が成功する
                            LineOverlap = True
                        End If
                        If (Not LineOverlap) AndAlso Not pt.Identical(l1p2) AndAlso _
                            GetLineAngle(SdoTools.GetLineAngle(pt, l1p2) - SdoTools.GetLineAngle(pt, l2p1)) < CountOfCheck Then
                            LineOverlap = True
                        End If
                    End If
                    If (Not LineOverlap) AndAlso Not pt.Identical(l2p2) Then
                        If Not pt.Identical(l1p1) AndAlso _
                            GetLineAngle(SdoTools.GetLineAngle(pt, l1p1) - SdoTools.GetLineAngle(pt, l2p2)) < CountOfCheck Then
                            LineOverlap = True
                        End If
                        If (Not LineOverlap) AndAlso Not pt.Identical(l1p2) AndAlso _
                            GetLineAngle(SdoTools.GetLineAngle(pt, l1p2) - SdoTools.GetLineAngle(pt, l2p2)) < CountOfCheck Then
                            LineOverlap = True
                        End If
                    End If
                End If
            End If
        End If
        Return LineOverlap
    End Function
    ' 角度を Radians(180)以内に丸める処理
    Private Shared Function GetLineAngle(ByVal angle As Double) As Double
        ' Folds a difference of two line angles into 0 to π so that direction sense does not
        ' matter. For example, -30 degrees becomes 330 and then 30, and 200 becomes 160. The
        ' unqualified GetLineAngle calls in LineOverlap resolve to this function.
        If angle < 0 Then
            angle = angle + SdoMath.Radians(360)
        End If
        If angle > SdoMath.Radians(180) Then
            angle = SdoMath.Radians(360) - angle
        End If
        Return angle
    End Function
    ''' <summary>
    ''' 指定図形が配管として成立する図形か否か
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsTubeShape(ByVal shape As SdoShape) As Boolean
        ' Circles count as tube shapes as well as polylines, right-angle ones included.
        If shape.ShapeType = SdoShapeTypes.ポリライン OrElse shape.ShapeType = SdoShapeTypes.直角ポリライン OrElse shape.ShapeType = SdoShapeTypes.円 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' 指定図形が配管として成立し、その始点または終点が指定点にある図形か否か
    ''' </summary>
    Public Shared Function IsTubeShape(ByVal shape As SdoShape, ByVal point As SdoPoint) As Boolean
        ' Non-tube shapes are rejected before any vertex is read. The point must coincide with the
        ' first or the last vertex.
        If Not IsTubeShape(shape) Then Return False
        Return point.Identical(shape.Vertexes.Item(0)) OrElse point.Identical(shape.Vertexes.Item(shape.Vertexes.Count - 1))
    End Function
    ''' <summary>
    ''' 接続関係を図形にセットします
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetLineTipConnectedInfo()
        ' Clears both tip links and the recorded keys first. After a call on any other kind of
        ' system, the shape has no tip links and the keys read -1. Only the first item of each
        ' connection list is considered.
        Dim _sdoshape As SdoShape = Me.Shape
        If _sdoshape Is Nothing Then Return
        _sdoshape.ClearLineTipConnectedInfo(SdoLineTipConnectionInfo.TipTypes.始点)
        _sdoshape.ClearLineTipConnectedInfo(SdoLineTipConnectionInfo.TipTypes.終点)
        _StartConnectedShapeKey = -1
        _StartConnectedFunctionPointIndex = 0
        _EndConnectedShapeKey = -1
        _EndConnectedFunctionPointIndex = 0
        If _ownerCollection.TubingSystem.IsLC OrElse _ownerCollection.TubingSystem.IsRAC OrElse _ownerCollection.TubingSystem.IsIMS OrElse _ownerCollection.TubingSystem.isLargePAC Then
            If InItems.Count > 0 Then
                Dim connectShape As SdoShape
                connectShape = GetConnectedShape(InItems(0))
                If connectShape Is Nothing Then
                    If _ownerCollection.TubingSystem.isLargePAC Then
                        ' When the upstream item has no shape of its own, a large PAC main tube
                        ' falls back to the shape of the first unit in its matching system.
                        If (True) = (Me Is _ownerCollection.TubingSystem.PacMainTube_1) Then
                            connectShape = _ownerCollection.TubingSystem.LargePACUnits(LargePACSysPos.System1).Units.First.Shape
                        ElseIf (True) = (Me Is _ownerCollection.TubingSystem.PacMainTube_2) Then
                            connectShape = _ownerCollection.TubingSystem.LargePACUnits(LargePACSysPos.System2).Units.First.Shape
                        ElseIf (True) = (Me Is _ownerCollection.TubingSystem.PacMainTube_3) Then
                            connectShape = _ownerCollection.TubingSystem.LargePACUnits(LargePACSysPos.System3).Units.First.Shape
                        End If
                    End If
                End If
                If connectShape IsNot Nothing Then
                    ' The first function point lying on either end vertex wins and links that tip,
                    ' then the loop stops, so each connected item links at most one tip.
                    For i As Integer = 0 To connectShape.FunctionPoints.Count - 1
                        If _sdoshape.Vertexes.Item(0).Identical(connectShape.FunctionPoints(i).Location) Then

                            _sdoshape.SetLineTipConnectedInfo(SdoLineTipConnectionInfo.TipTypes.始点, connectShape, i)
                            _StartConnectedShapeKey = connectShape.Key
                            _StartConnectedFunctionPointIndex = 0
                            Exit For

                        ElseIf _sdoshape.Vertexes.Item(_sdoshape.Vertexes.Count - 1).Identical(connectShape.FunctionPoints(i).Location) Then
                            _sdoshape.SetLineTipConnectedInfo(SdoLineTipConnectionInfo.TipTypes.終点, connectShape, i)
                            _EndConnectedShapeKey = connectShape.Key
                            _EndConnectedFunctionPointIndex = _sdoshape.Vertexes.Count - 1
                            Exit For
                        End If
                    Next
                End If
            End If


            ' The downstream item is handled second. If it matches the same end as the upstream
            ' one, its link and recorded key replace the earlier ones.
            If OutItems.Count > 0 Then
                Dim connectShape As SdoShape
                connectShape = GetConnectedShape(OutItems(0))
                If connectShape IsNot Nothing Then
                    For i As Integer = 0 To connectShape.FunctionPoints.Count - 1
                        If _sdoshape.Vertexes.Item(0).Identical(connectShape.FunctionPoints(i).Location) Then
                            _sdoshape.SetLineTipConnectedInfo(SdoLineTipConnectionInfo.TipTypes.始点, connectShape, i)
                            _StartConnectedShapeKey = connectShape.Key
                            _StartConnectedFunctionPointIndex = 0
                            Exit For
                        ElseIf _sdoshape.Vertexes.Item(_sdoshape.Vertexes.Count - 1).Identical(connectShape.FunctionPoints(i).Location) Then
                            _sdoshape.SetLineTipConnectedInfo(SdoLineTipConnectionInfo.TipTypes.終点, connectShape, i)
                            _EndConnectedShapeKey = connectShape.Key
                            _EndConnectedFunctionPointIndex = _sdoshape.Vertexes.Count - 1
                            Exit For
                        End If
                    Next
                End If
            End If

        End If

        ' Refreshed in every case, so cleared links also take effect on the shape.
        _sdoshape.Refresh()
    End Sub
    ''' <summary>
    ''' アイテムに関連する図形を返します
    ''' </summary>
    ''' <param name="item">アイテム</param>
    ''' <returns>図形</returns>
    ''' <remarks></remarks>
    Public Shared Function GetConnectedShape(ByVal item As ISystemObject) As SdoShape
        Dim s As SdoShape = Nothing
        ' A 電磁弁 item yields its shape only when Master.IsMulti holds. The 全熱交換ユニット, 氷蓄熱ユニット, 分岐菅
        ' and トリプル cases, and any type not listed, return Nothing.
        Select Case GetObjectType(item)
            Case ObjectTypeKeys.室外機
                s = CType(item, OutdoorUnit).Shape
            Case ObjectTypeKeys.室内機
                s = CType(item, IndoorUnit).Shape
            Case ObjectTypeKeys.ヘッダー
                s = CType(item, HeaderJoint).Shape
            Case ObjectTypeKeys.配管
                s = CType(item, Tube).Shape
            Case ObjectTypeKeys.電磁弁
                If CType(item, FlowSelector).Master.IsMulti Then
                    s = CType(item, FlowSelector).Shape
                End If
            Case ObjectTypeKeys.立ち管
                s = CType(item, Riser).Shape

            Case ObjectTypeKeys.全熱交換ユニット
            Case ObjectTypeKeys.氷蓄熱ユニット
            Case ObjectTypeKeys.分岐菅
            Case ObjectTypeKeys.トリプル
        End Select
        GetConnectedShape = s
    End Function

    <Serializable()> _
    Public Class PipeSize
        ''' <summary>
        ''' All three sizes start at 0. Discharge only takes part in DiameterIsStandard and in the
        ''' merged text for _3Way tubes, and Gaz also selects the bend allowances.
        ''' </summary>
        Public Gaz As Decimal = New Decimal()
        Public Liquid As Decimal = New Decimal()
        Public Discharge As Decimal = New Decimal()

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

End Class
