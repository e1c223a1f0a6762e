''' <summary>
''' One DXKit_Details row. Controller and valve keys refer to other rows of the same collection,
''' and SetKey refers to an indoor unit linked later by ReLinkRelation.
''' </summary>
<Serializable> _
Public Class FixedDXKit_Detail
    Inherits DataFixedKeyObjectItemBase(Of FixedDXKit_Details, Integer, FixedDXKit_Detail)

    ''' <summary>
    ''' Each field below is filled by ReadFieldXML from the column of the same name. Every
    ''' initializer is also the default that ReadFieldXML passes for a missing value, except
    ''' _drawPattern, whose initializer is -1 but whose read default is 0.
    ''' </summary>
    Protected _modelInfoFlag As Boolean = False
    Protected _modelName As String = ""
    Protected _type As Integer = 0
    Protected _typeName As String = ""
    ''' <summary>
    ''' SetKey is an indoor unit key, not a key of this collection. ReLinkRelation resolves it and
    ''' GetItem searches by it. Zero is also the value read when the column is missing, so several
    ''' unlinked rows can all carry SetKey 0.
    ''' </summary>
    Protected _setKey As Integer = 0
    Protected _setModelName As String = ""
    ''' <summary>
    ''' Stays Nothing until ReLinkRelation finds SetKey in FixedDatas.IndoorUnits.
    ''' </summary>
    Protected _setIndoorUnit As FixedIndoorUnit = Nothing

    ''' <summary>
    ''' Eight controller slots, each holding the key of another row in this same DXKit_Details
    ''' collection, with 0 for an empty slot. ReadFieldXML fills them in order 1 to 8 and resolves
    ''' each one at once through addControllers, so the slot values and the Controllers list
    ''' describe the same data but can differ in length.
    ''' </summary>
    Protected _controller1 As Integer = 0
    Protected _controller2 As Integer = 0
    Protected _controller3 As Integer = 0
    Protected _controller4 As Integer = 0
    Protected _controller5 As Integer = 0
    Protected _controller6 As Integer = 0
    Protected _controller7 As Integer = 0
    Protected _controller8 As Integer = 0

    ''' <summary>
    ''' Valve kit slots follow the controller scheme: keys into this collection, 0 for unused,
    ''' resolved into _valves by addValves in slot order 1 to 8.
    ''' </summary>
    Protected _valveKit1 As Integer = 0
    Protected _valveKit2 As Integer = 0
    Protected _valveKit3 As Integer = 0
    Protected _valveKit4 As Integer = 0
    Protected _valveKit5 As Integer = 0
    Protected _valveKit6 As Integer = 0
    Protected _valveKit7 As Integer = 0
    Protected _valveKit8 As Integer = 0

    ''' <summary>
    ''' Three ordinary branch key and count pairs. Nothing in this class resolves the keys; only the
    ''' counts are used, summed by GetAllBranchCount when is3way is False.
    ''' </summary>
    Protected _branch1Key As Integer = 0
    Protected _branch1Count As Integer = 0
    Protected _branch2Key As Integer = 0
    Protected _branch2Count As Integer = 0
    Protected _branch3Key As Integer = 0
    Protected _branch3Count As Integer = 0

    ''' <summary>
    ''' Capacity slots are read as Decimal and stored as Double. addCapacities copies the non-zero
    ''' ones into _capacities in slot order, so Capacity1..8 keep all eight raw values while
    ''' Capacities holds only the used ones.
    ''' </summary>
    Protected _capacity1 As Double = 0
    Protected _capacity2 As Double = 0
    Protected _capacity3 As Double = 0
    Protected _capacity4 As Double = 0
    Protected _capacity5 As Double = 0
    Protected _capacity6 As Double = 0
    Protected _capacity7 As Double = 0
    Protected _capacity8 As Double = 0

    ''' <summary>
    ''' Read from the PipingKey column and only exposed; no lookup of this key happens in this
    ''' class.
    ''' </summary>
    Protected _pipingKey As Integer = 0

    ''' <summary>
    ''' Built only from non-zero slot keys that resolve, so positions here need not match the
    ''' numbered slots. With Controller1 = 0 and Controller2 = 7, Controllers(0) is row 7.
    ''' </summary>
    Protected _controllers As New List(Of FixedDXKit_Detail)
    ''' <summary>
    ''' Filled like _controllers, from ValveKit1..8 through addValves. It can hold the same row more
    ''' than once and can hold this row itself.
    ''' </summary>
    Protected _valves As New List(Of FixedDXKit_Detail)
    ''' <summary>
    ''' Zero capacities are skipped: Capacity1 = 2.5, Capacity2 = 0, Capacity3 = 4 gives
    ''' Capacities = {2.5, 4}.
    ''' </summary>
    Protected _capacities As New List(Of Double)

    ''' <summary>
    ''' Flexible branch key and count pairs, read after the piping key with 0 defaults. Their counts
    ''' feed GetAllBranchCount only when is3way is True; the keys are carried but not resolved here.
    ''' </summary>
    Protected _flexBranch1Key As Integer = 0
    Protected _flexBranch1Count As Integer = 0
    Protected _flexBranch2Key As Integer = 0
    Protected _flexBranch2Count As Integer = 0
    Protected _flexBranch3Key As Integer = 0
    Protected _flexBranch3Count As Integer = 0

    '20140805 ADD START
    Protected _fSunit1Key As Integer = 0
    ''' <summary>
    ''' Each FSunit count pairs with the key above it. Neither these keys nor these counts are
    ''' resolved or summed by any method of this class.
    ''' </summary>
    Protected _fSunit1Count As Integer = 0
    Protected _fSunit2Key As Integer = 0
    Protected _fSunit2Count As Integer = 0
    Protected _fSunit3Key As Integer = 0
    Protected _fSunit3Count As Integer = 0
    '20140805 ADD END

    ' 20150729 ビルマルチ試験 ADD START
    Protected _drawPattern As Integer = -1 ' 図面パターン区分（描画パターン) ※通常は-1
    ' 20150729 ビルマルチ試験 ADD END

    Public ReadOnly Property ModelInfoFlag() As Boolean
        Get
            Return Me._modelInfoFlag
        End Get
    End Property

    Public ReadOnly Property ModelName() As String
        Get
            Return Me._modelName
        End Get
    End Property

    Public ReadOnly Property Type() As Integer
        Get
            Return Me._type
        End Get
    End Property

    Public ReadOnly Property TypeName() As String
        Get
            Return Me._typeName
        End Get
    End Property

    Public ReadOnly Property SetKey() As Integer
        Get
            Return Me._setKey
        End Get
    End Property

    Public ReadOnly Property SetModelName() As String
        Get
            Return Me._setModelName
        End Get
    End Property

    Public ReadOnly Property SetIndoorUnit() As FixedIndoorUnit
        Get
            Return Me._setIndoorUnit
        End Get
    End Property

    Public ReadOnly Property Controller1() As Integer
        Get
            Return Me._controller1
        End Get
    End Property

    Public ReadOnly Property Controller2() As Integer
        Get
            Return Me._controller2
        End Get
    End Property

    Public ReadOnly Property Controller3() As Integer
        Get
            Return Me._controller3
        End Get
    End Property

    Public ReadOnly Property Controller4() As Integer
        Get
            Return Me._controller4
        End Get
    End Property

    Public ReadOnly Property Controller5() As Integer
        Get
            Return Me._controller5
        End Get
    End Property

    Public ReadOnly Property Controller6() As Integer
        Get
            Return Me._controller6
        End Get
    End Property

    Public ReadOnly Property Controller7() As Integer
        Get
            Return Me._controller7
        End Get
    End Property

    Public ReadOnly Property Controller8() As Integer
        Get
            Return Me._controller8
        End Get
    End Property

    ''' <summary>
    ''' Returns the list field itself, so a caller that adds to or clears it changes the resolved
    ''' controllers that every other reader of this item sees.
    ''' </summary>
    Public ReadOnly Property Controllers() As List(Of FixedDXKit_Detail)
        Get
            Return Me._controllers
        End Get
    End Property

    Public ReadOnly Property ValveKit1() As Integer
        Get
            Return Me._valveKit1
        End Get
    End Property

    Public ReadOnly Property ValveKit2() As Integer
        Get
            Return Me._valveKit2
        End Get
    End Property

    Public ReadOnly Property ValveKit3() As Integer
        Get
            Return Me._valveKit3
        End Get
    End Property

    Public ReadOnly Property ValveKit4() As Integer
        Get
            Return Me._valveKit4
        End Get
    End Property

    Public ReadOnly Property ValveKit5() As Integer
        Get
            Return Me._valveKit5
        End Get
    End Property

    Public ReadOnly Property ValveKit6() As Integer
        Get
            Return Me._valveKit6
        End Get
    End Property

    Public ReadOnly Property ValveKit7() As Integer
        Get
            Return Me._valveKit7
        End Get
    End Property

    Public ReadOnly Property ValveKit8() As Integer
        Get
            Return Me._valveKit8
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list field, with the same effect as Controllers: changes made by a caller
    ''' are visible to all readers of this item.
    ''' </summary>
    Public ReadOnly Property Valves() As List(Of FixedDXKit_Detail)
        Get
            Return Me._valves
        End Get
    End Property

    Public ReadOnly Property Branch1Key() As Integer
        Get
            Return Me._branch1Key
        End Get
    End Property

    Public ReadOnly Property Branch1Count() As Integer
        Get
            Return Me._branch1Count
        End Get
    End Property

    Public ReadOnly Property Branch2Key() As Integer
        Get
            Return Me._branch2Key
        End Get
    End Property

    Public ReadOnly Property Branch2Count() As Integer
        Get
            Return Me._branch2Count
        End Get
    End Property

    Public ReadOnly Property Branch3Key() As Integer
        Get
            Return Me._branch3Key
        End Get
    End Property

    Public ReadOnly Property Branch3Count() As Integer
        Get
            Return Me._branch3Count
        End Get
    End Property

    Public ReadOnly Property FlexBranch1Key() As Integer
        Get
            Return Me._flexBranch1Key
        End Get
    End Property

    Public ReadOnly Property FlexBranch1Count() As Integer
        Get
            Return Me._flexBranch1Count
        End Get
    End Property

    Public ReadOnly Property FlexBranch2Key() As Integer
        Get
            Return Me._flexBranch2Key
        End Get
    End Property

    Public ReadOnly Property FlexBranch2Count() As Integer
        Get
            Return Me._flexBranch2Count
        End Get
    End Property

    Public ReadOnly Property FlexBranch3Key() As Integer
        Get
            Return Me._flexBranch3Key
        End Get
    End Property

    Public ReadOnly Property FlexBranch3Count() As Integer
        Get
            Return Me._flexBranch3Count
        End Get
    End Property

    ''' <summary>
    ''' Adds only the three counts of the chosen kind; keys are ignored. Flex counts 2, 1, 0
    ''' with is3way = True give 3, and the ordinary Branch counts are not included.
    ''' </summary>
    Public Function GetAllBranchCount(ByVal is3way As Boolean) As Integer

        ' 3分岐の場合
        If is3way = True Then
            Return (Me._flexBranch1Count + Me._flexBranch2Count + Me._flexBranch3Count)

            ' 分岐の場合
        Else
            ' With is3way False and Branch counts 1, 0 and 4, the result is 5. FSunit counts are
            ' never part of either sum.
            Return (Me._branch1Count + Me._branch2Count + Me._branch3Count)
        End If

    End Function

    Public ReadOnly Property Capacity1() As Double
        Get
            Return Me._capacity1
        End Get
    End Property

    Public ReadOnly Property Capacity2() As Double
        Get
            Return Me._capacity2
        End Get
    End Property

    Public ReadOnly Property Capacity3() As Double
        Get
            Return Me._capacity3
        End Get
    End Property

    Public ReadOnly Property Capacity4() As Double
        Get
            Return Me._capacity4
        End Get
    End Property

    Public ReadOnly Property Capacity5() As Double
        Get
            Return Me._capacity5
        End Get
    End Property

    Public ReadOnly Property Capacity6() As Double
        Get
            Return Me._capacity6
        End Get
    End Property

    Public ReadOnly Property Capacity7() As Double
        Get
            Return Me._capacity7
        End Get
    End Property

    Public ReadOnly Property Capacity8() As Double
        Get
            Return Me._capacity8
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list field; its length equals the number of non-zero Capacity slots as
    ''' read, unless a caller changes it.
    ''' </summary>
    Public ReadOnly Property Capacities() As List(Of Double)
        Get
            Return Me._capacities
        End Get
    End Property

    Public ReadOnly Property PipingKey() As Integer
        Get
            Return Me._pipingKey
        End Get
    End Property

    ''' <summary> 20150805 ビルマルチ試験
    '''  DXキットでのみ使用。通常の配管は -1
    ''' </summary>
    Public ReadOnly Property DrawPattern() As DxDrawPatterns
        Get
            ' The integer is cast without checking that DxDrawPatterns defines it.
            ' ReadFieldXML stores 0 when DrawPattern gives no value, so the -1 field default
            ' only remains on items never read.
            Return CType(Me._drawPattern, DxDrawPatterns)
        End Get
    End Property
    '20140805 ADD START
    Public ReadOnly Property FSunit1Key() As Integer
        Get
            Return Me._fSunit1Key
        End Get
    End Property

    Public ReadOnly Property FSunit1Count() As Integer
        Get
            Return Me._fSunit1Count
        End Get
    End Property

    Public ReadOnly Property FSunit2Key() As Integer
        Get
            Return Me._fSunit2Key
        End Get
    End Property

    Public ReadOnly Property FSunit2Count() As Integer
        Get
            Return Me._fSunit2Count
        End Get
    End Property

    Public ReadOnly Property FSunit3Key() As Integer
        Get
            Return Me._fSunit3Key
        End Get
    End Property

    Public ReadOnly Property FSunit3Count() As Integer
        Get
            Return Me._fSunit3Count
        End Get
    End Property
    '20140805 ADD END

    Public Sub New(ByVal ownerCollection As FixedDXKit_Details, ByVal key As Integer)
        ' The owning collection and the key go to the base class. Sibling lookups in
        ' addControllers and addValves go through _ownerCollection.
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Reads the columns in a fixed order: identity fields, controllers, valves, branches,
    ''' capacities, piping, flexible branches, FSunits, then DrawPattern. The three lists are
    ''' appended to and never cleared here, so a second call on the same item would add each
    ''' resolved controller, valve and capacity again. Slot keys are resolved during this read, so
    ''' the result depends on which rows of the collection exist at that moment.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        Me._modelInfoFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "ModelInfoFlag", False)
        Me._modelName = FixedDatas.ReadFixedDataString(dt, dr, "ModelName", "")
        Me._type = FixedDatas.ReadFixedDataInteger(dt, dr, "Type", 0)
        Me._typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        ' SetKey is only stored here. It is matched against FixedDatas.IndoorUnits later, by
        ' ReLinkRelation, so SetIndoorUnit is still Nothing when this method returns.
        Me._setKey = FixedDatas.ReadFixedDataInteger(dt, dr, "SetKey", 0)
        ' Provisional: ReLinkRelation replaces this with the indoor unit's ModelName when
        ' SetKey resolves.
        Me._setModelName = FixedDatas.ReadFixedDataString(dt, dr, "SetModelName", "")

        ' コントローラ
        Me._controller1 = FixedDatas.ReadFixedDataInteger(dt, dr, "Controller1", 0)
        ' Resolving right after each read keeps Controllers in slot order: with Controller1 = 4
        ' and Controller3 = 2, both found and Controller2 = 0, Controllers is row 4 then row 2.
        Me.addControllers(Me._controller1)

        Me._controller2 = FixedDatas.ReadFixedDataInteger(dt, dr, "Controller2", 0)
        Me.addControllers(Me._controller2)

        Me._controller3 = FixedDatas.ReadFixedDataInteger(dt, dr, "Controller3", 0)
        Me.addControllers(Me._controller3)

        Me._controller4 = FixedDatas.ReadFixedDataInteger(dt, dr, "Controller4", 0)
        Me.addControllers(Me._controller4)

        Me._controller5 = FixedDatas.ReadFixedDataInteger(dt, dr, "Controller5", 0)
        Me.addControllers(Me._controller5)

        Me._controller6 = FixedDatas.ReadFixedDataInteger(dt, dr, "Controller6", 0)
        Me.addControllers(Me._controller6)

        Me._controller7 = FixedDatas.ReadFixedDataInteger(dt, dr, "Controller7", 0)
        Me.addControllers(Me._controller7)

        Me._controller8 = FixedDatas.ReadFixedDataInteger(dt, dr, "Controller8", 0)
        Me.addControllers(Me._controller8)

        ' バルブキット
        Me._valveKit1 = FixedDatas.ReadFixedDataInteger(dt, dr, "ValveKit1", 0)
        ' Valves resolve with the same timing as controllers, against only the rows added to the
        ' collection so far.
        Me.addValves(Me._valveKit1)

        Me._valveKit2 = FixedDatas.ReadFixedDataInteger(dt, dr, "ValveKit2", 0)
        Me.addValves(Me._valveKit2)

        Me._valveKit3 = FixedDatas.ReadFixedDataInteger(dt, dr, "ValveKit3", 0)
        Me.addValves(Me._valveKit3)

        Me._valveKit4 = FixedDatas.ReadFixedDataInteger(dt, dr, "ValveKit4", 0)
        Me.addValves(Me._valveKit4)

        Me._valveKit5 = FixedDatas.ReadFixedDataInteger(dt, dr, "ValveKit5", 0)
        Me.addValves(Me._valveKit5)

        Me._valveKit6 = FixedDatas.ReadFixedDataInteger(dt, dr, "ValveKit6", 0)
        Me.addValves(Me._valveKit6)

        Me._valveKit7 = FixedDatas.ReadFixedDataInteger(dt, dr, "ValveKit7", 0)
        Me.addValves(Me._valveKit7)

        Me._valveKit8 = FixedDatas.ReadFixedDataInteger(dt, dr, "ValveKit8", 0)
        Me.addValves(Me._valveKit8)

        ' 冷媒分配管キット
        Me._branch1Key = FixedDatas.ReadFixedDataInteger(dt, dr, "Branch1Key", 0)
        Me._branch1Count = FixedDatas.ReadFixedDataInteger(dt, dr, "Branch1Count", 0)

        Me._branch2Key = FixedDatas.ReadFixedDataInteger(dt, dr, "Branch2Key", 0)
        Me._branch2Count = FixedDatas.ReadFixedDataInteger(dt, dr, "Branch2Count", 0)

        Me._branch3Key = FixedDatas.ReadFixedDataInteger(dt, dr, "Branch3Key", 0)
        Me._branch3Count = FixedDatas.ReadFixedDataInteger(dt, dr, "Branch3Count", 0)

        ' セット台数
        Me._capacity1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Capacity1", 0)
        ' addCapacities takes a Decimal, so the Double just stored is converted back before the
        ' zero test. A value of 0 or a missing column adds nothing to Capacities.
        Me.addCapacities(Me._capacity1)

        Me._capacity2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Capacity2", 0)
        Me.addCapacities(Me._capacity2)

        Me._capacity3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Capacity3", 0)
        Me.addCapacities(Me._capacity3)

        Me._capacity4 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Capacity4", 0)
        Me.addCapacities(Me._capacity4)

        Me._capacity5 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Capacity5", 0)
        Me.addCapacities(Me._capacity5)

        Me._capacity6 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Capacity6", 0)
        Me.addCapacities(Me._capacity6)

        Me._capacity7 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Capacity7", 0)
        Me.addCapacities(Me._capacity7)

        Me._capacity8 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Capacity8", 0)
        Me.addCapacities(Me._capacity8)

        ' 配管キット
        Me._pipingKey = FixedDatas.ReadFixedDataInteger(dt, dr, "PipingKey", 0)

        ' 追加 フレキシブルブランチのキット読み込み　デフォルト値は0
        Me._flexBranch1Key = FixedDatas.ReadFixedDataInteger(dt, dr, "FlexBranch1Key", 0)
        Me._flexBranch1Count = FixedDatas.ReadFixedDataInteger(dt, dr, "FlexBranch1Count", 0)

        Me._flexBranch2Key = FixedDatas.ReadFixedDataInteger(dt, dr, "FlexBranch2Key", 0)
        Me._flexBranch2Count = FixedDatas.ReadFixedDataInteger(dt, dr, "FlexBranch2Count", 0)

        Me._flexBranch3Key = FixedDatas.ReadFixedDataInteger(dt, dr, "FlexBranch3Key", 0)
        Me._flexBranch3Count = FixedDatas.ReadFixedDataInteger(dt, dr, "FlexBranch3Count", 0)
        '20140805 ADD START
        Me._fSunit1Key = FixedDatas.ReadFixedDataInteger(dt, dr, "FSunit1Key", 0)
        Me._fSunit1Count = FixedDatas.ReadFixedDataInteger(dt, dr, "FSunit1Count", 0)

        Me._fSunit2Key = FixedDatas.ReadFixedDataInteger(dt, dr, "FSunit2Key", 0)
        Me._fSunit2Count = FixedDatas.ReadFixedDataInteger(dt, dr, "FSunit2Count", 0)

        Me._fSunit3Key = FixedDatas.ReadFixedDataInteger(dt, dr, "FSunit3Key", 0)
        Me._fSunit3Count = FixedDatas.ReadFixedDataInteger(dt, dr, "FSunit3Count", 0)
        '20140805 ADD END
        ' 20150729 ビルマルチ試験 ADD START
        Me._drawPattern = FixedDatas.ReadFixedDataInteger(dt, dr, "DrawPattern", 0)
        ' 20150729 ビルマルチ試験 ADD END
    End Sub

    ''' <summary>
    ''' Zero marks an empty slot. A non-zero key with no row in the collection yet is dropped
    ''' without notice, leaving Controller1..8 as read but Controllers shorter. A key repeated
    ''' in several slots is added once per slot.
    ''' </summary>
    Private Sub addControllers(ByVal key As Integer)
        ' Key 0 is skipped before any lookup, so 0 can never resolve, even if the collection has a
        ' row with key 0.
        If key <> 0 Then
            ' Checking Contains first means only keys that already have a row reach the indexer.
            If Me._ownerCollection.Contains(key) Then
                Me._controllers.Add(Me._ownerCollection(key))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rules as addControllers: zero and unresolved keys are skipped, repeated keys are
    ''' kept.
    ''' </summary>
    Private Sub addValves(ByVal key As Integer)
        If key <> 0 Then
            If Me._ownerCollection.Contains(key) Then
                Me._valves.Add(Me._ownerCollection(key))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The value only decides whether to add; zero means an unused capacity slot.
    ''' </summary>
    Private Sub addCapacities(ByVal capa As Decimal)
        ' Only exact zero is skipped; a negative capacity is not zero and is therefore added.
        If capa <> 0 Then
            ' Example: Capacity2 read as 3.5 adds 3.5 to Capacities. List order follows the calls
            ' from ReadFieldXML, slots 1 to 8.
            Me._capacities.Add(CType(capa, Double))
        End If
    End Sub

    ''' <summary>
    ''' Must run after FixedDatas.IndoorUnits is loaded. When SetKey is not found, SetIndoorUnit
    ''' stays Nothing and SetModelName keeps the value read from XML.
    ''' </summary>
    Public Sub ReLinkRelation()
        ' The lookup uses the raw SetKey. With SetKey 0 it succeeds only if IndoorUnits holds a
        ' key 0.
        If FixedDatas.IndoorUnits.Contains(Me._setKey) Then
            Me._setIndoorUnit = FixedDatas.IndoorUnits(Me._setKey)
            ' SetModelName is overwritten only on a match, so after relinking it shows the indoor
            ' unit's name rather than the SetModelName column. Calling again repeats the same
            ' assignments.
            Me._setModelName = Me._setIndoorUnit.ModelName
        End If
    End Sub

End Class

''' <summary>
''' Keyed collection of DXKit_Details rows, loaded from the table of that name in the 02_IndoorUnit
''' data set. Build it first, then call ReLinkRelation once FixedDatas.IndoorUnits is loaded; after
''' that GetItem can find a kit by the indoor unit it belongs to.
''' </summary>
Public Class FixedDXKit_Details
    Inherits DataFixedKeyCollectionBase(Of FixedDXKit_Details, Integer, FixedDXKit_Detail)

    ''' <summary>
    ''' The data set name is compared in upper case, so any letter case of this name matches. The
    ''' table name is passed as it stands to Tables.Contains.
    ''' </summary>
    Private Const _xmlDataSetName As String = "02_IndoorUnit"
    Private Const _xmlTableName As String = "DXKit_Details"

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' xmlから初期化するコンストラクター
        Dim xmlDataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper())
        Dim datatable As DataTable
        If xmlDataSet IsNot Nothing Then
            If xmlDataSet.Tables.Contains(_xmlTableName) Then
                datatable = xmlDataSet.Tables(_xmlTableName)
                ' Rows are added in table order, and that order decides which controller and valve
                ' keys resolve. The Key column goes to Add as an Object and becomes the Integer
                ' key.
                For Each dr As DataRow In datatable.Rows
                    ' Each item is added before its row is read. So inside ReadFieldXML,
                    ' earlier rows and the row itself can be found as controllers or valves,
                    ' but rows further down the table cannot.
                    Me.Add(dr.Item("Key")).ReadFieldXML(datatable, dr)
                Next
            End If
        End If

    End Sub

    Public Sub ReLinkRelation()
        ' Relinks only the indoor unit of each item. Controllers and valves were resolved at load
        ' time and are not rebuilt here, so rows that were not found then stay missing.
        For Each pp As FixedDXKit_Detail In Me
            pp.ReLinkRelation()
        Next
    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        ' Creates each item with this collection as its owner and the given key.
        Return New FixedDXKit_Detail(Me, key)
    End Function

    ''' <summary>
    ''' Matches on SetKey, the indoor unit key, not on the collection key. It scans in
    ''' enumeration order and returns the first match, or Nothing.
    ''' </summary>
    Public Function GetItem(IndoorUnitkey As Integer) As FixedDXKit_Detail
        ' Stays Nothing when no item's SetKey equals the adjusted key.
        Dim iu As FixedDXKit_Detail = Nothing
        ' Keys above 10000000 are reduced by that amount before matching, so 10000123 looks up
        ' SetKey 123. Exactly 10000000 is left as is.
        If IndoorUnitkey > 10000000 Then
            IndoorUnitkey = IndoorUnitkey - 10000000
        End If
        ' A linear scan over all items on every call. When several rows share a SetKey, only the
        ' first in enumeration order is ever returned; GetItem(0) returns the first row whose
        ' SetKey is 0, including rows that had no SetKey column.
        For Each dxd As FixedDXKit_Detail In Me
            If dxd.SetKey = IndoorUnitkey Then
                iu = dxd
                Exit For
            End If
        Next

        Return iu
    End Function

End Class
