Imports VALVIRIO.Windows.Forms
Public Class ProductGroup
    Private _order As Integer = 0
    ''' <summary>
    ''' Both limits are counted in Shift_JIS bytes and checked only by IsError. The setters do not
    ''' enforce them, so a longer code or name is stored as given.
    ''' </summary>
    Private Const _maxLngName = 100
    Private Const _maxLngCode = 5
    Private _name As String = ""
    Private _code As String = ""
    Private _default As Boolean = False
    ''' <summary>
    ''' The constructor and every setter set this to True, and nothing in this class sets it back to
    ''' False, so each instance reports IsChanged from the moment it is created.
    ''' </summary>
    Private _isChanged As Boolean = False

    ''' <summary>
    ''' The parameter named _order shadows the field inside the constructor, so the line that
    ''' assigns Order passes the argument through the Order property. The Code setter also
    ''' upper-cases newCode.
    ''' </summary>
    Sub New(newCode As String, newName As String, _order As Integer)
        Code = newCode
        Name = newName
        _default = Dflt
        Order = _order
        _isChanged = True
    End Sub

    Public Property Order() As Integer
        Get
            Return _order
        End Get
        Set(ByVal value As Integer)
            _order = value
            _isChanged = True
        End Set
    End Property


    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
            _isChanged = True
        End Set
    End Property

    Public Property Code() As String
        Get
            Return _code
        End Get
        Set(ByVal value As String)
            ' Code is stored upper-cased. IsExist upper-cases its argument before comparing it
            ' against this stored value.
            _code = UCase(value)
            _isChanged = True
        End Set
    End Property


    Public ReadOnly Property Dflt() As Boolean
        Get
            Return _default
        End Get
    End Property

    Public ReadOnly Property IsChanged() As Boolean
        Get
            Return _isChanged
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string when Name is blank or whitespace, even if Code is set. For Code "AB"
    ''' and Name "Pump" the result is "AB    Pump", because the code is padded to six characters. A
    ''' code longer than six characters is not cut.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim result As String = String.Empty
        If Not String.IsNullOrEmpty(Trim(Name)) Then
            result = String.Format("{0}{1}", Code.PadRight(6), Name)
        End If
        Return result
    End Function

    Dim _DuplicateFlag As Boolean

    Public Property DuplicateFlag As Boolean
        Get
            Return _DuplicateFlag
        End Get
        Set(value As Boolean)
            _DuplicateFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Clear goes through the property setters, so the change flag is already set before the
    ''' explicit assignment.
    ''' </summary>
    Public Sub Clear()
        Code = String.Empty
        Name = String.Empty
        _isChanged = True
    End Sub

    Public Function IsError() As Boolean
        ' Shift_JIS counts ASCII characters as one byte and most full-width characters as two. A
        ' three-character full-width code is therefore 6 bytes and fails the 5-byte limit, while
        ' five ASCII letters pass.
        Dim ByteCode As Integer = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(Me.Code)
        Dim ByteName As Integer = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(Me.Name)
        ' Both limits are inclusive: exactly 5 code bytes or exactly 100 name bytes is still
        ' valid.
        If _maxLngCode < ByteCode OrElse _maxLngName < ByteName Then
            Return True
        Else
            Return False
        End If
    End Function

End Class

''' <summary>
''' Order is a 1-based value kept apart from list position. clean_Order realigns it with the list.
''' MoveUpOrder and MoveDownOrder swap Order values without moving items in the list, so list order
''' and Order can differ until clean_Order runs.
''' </summary>
Public Class ProductGroups
    Inherits List(Of ProductGroup)
    Public Const _maxcount As Integer = 500

    ''' <summary>
    ''' These are the result codes of MoveRow, which tests its conditions in the order declared
    ''' here.
    ''' </summary>
    Public Enum ErrorNums As Integer
        SUCCESS = 0
        ER1_ROW_IS_NOTHING = 1
        ER2_DESTNO_IS_LAGE1 = 2
        ER3_DESTNO_IS_ZERO = 3
        ER4_DESTNO_IS_LAGE2 = 4
    End Enum

    Private ReadOnly _productGroupDatasKey As String = "ProductGroups"

    ''' <summary>
    ''' Returns False for an empty list. Because items report changed from construction, any
    ''' non-empty list returns True.
    ''' </summary>
    Public ReadOnly Property IsChanged() As Boolean
        Get
            For Each rcd In Me
                If rcd.IsChanged Then Return True
            Next
            Return False
        End Get
    End Property

    Public ReadOnly Property Max_count() As Integer
        Get
            Return _maxcount
        End Get
    End Property

    Sub New()

        Initialize()

    End Sub

    Public Sub ClearProductGroups()
        MyBase.Clear()
    End Sub


    Public Sub Initialize()
        ClearProductGroups()

    End Sub

    Public Sub dftLoad()
        ' Takes model entries with keys from 20001 to 20500 inclusive, in the dictionary's
        ' enumeration order. Existing items are kept and the new ones are appended.
        Dim restKey As Integer = 20001 ' 系ｺｰﾄﾞ

        ' Each item is constructed with the 0-based iCt, but Order is then set to iCt + 1, so
        ' entries get orders 1, 2, 3 and so on. Numbering starts at 1 even when items already
        ' exist, so appended entries can share Order values with earlier ones until clean_Order
        ' runs.
        Dim iCt As Integer = 0
        Dim ModelList = From item In FixedDatas.Region_ModelEnums.Values
                        Where item.Key >= restKey AndAlso item.Key < restKey + _maxcount
        For Each fd As FixedRegion_ModelEnum In ModelList
            Dim fChkData As New ProductGroup(fd.SystemModelShort, fd.SystemModelFull, _order:=iCt)
            fChkData.Order = 1 + iCt
            ' Code and Name are set again to the values the constructor already received, and the
            ' Code setter upper-cases the code again.
            fChkData.Code = fd.SystemModelShort
            fChkData.Name = fd.SystemModelFull
            Me.Add(fChkData)
            iCt = 1 + iCt
        Next
    End Sub


    ''' <summary>
    ''' Only validity is checked here, not room left. A list of exactly 500 valid items passes, and
    ''' appending one more makes 501, which IsError then reports.
    ''' </summary>
    Public Function CanAppend() As Boolean
        If IsError() Then Return False Else Return True
    End Function

    ''' <summary>
    ''' No duplicate check is made on the code. If two items share a code, IsExist and DeleteRecord
    ''' reach only the first.
    ''' </summary>
    Public Function AppendRecord(newCode As String, newName As String, newOrder As Integer) As ProductGroup
        Dim did = New ProductGroup(newCode, newName, newOrder)
        Me.Add(did)
        Return did
    End Function

    ''' <summary>
    ''' Returns 0 for an empty list, so max_order() + 1 gives 1 for the first record.
    ''' </summary>
    Public Function max_order() As Integer
        Dim ret As Integer = 0

        For Each did In Me
            If ret < did.Order Then ret = did.Order
        Next
        Return ret
    End Function

    ''' <summary>
    ''' The match is case-insensitive through IsExist, and only the first item with that code is
    ''' removed. Renumbering follows: with orders 1, 2, 3, deleting the second leaves 1, 3, which
    ''' clean_Order turns into 1, 2.
    ''' </summary>
    Public Function DeleteRecord(delCode As String) As Boolean
        Dim tgtrct = IsExist(delCode)
        If tgtrct Is Nothing Then
            Return False
        End If

        Me.Remove(tgtrct)
        clean_Order()


        Return True
    End Function


    ''' <summary>
    ''' Renumbers by position in the list, not by sorting on the current Order. Only differing
    ''' values are assigned, so items already in place do not go through the setter.
    ''' </summary>
    Public Sub clean_Order()
        Dim it As Integer = 0
        For Each did In Me
            it = it + 1
            If it <> did.Order Then did.Order = it
        Next
    End Sub


    ''' <summary>
    ''' Reports an error when there are more than 500 items, or when any item exceeds its Shift_JIS
    ''' byte limits. The scan stops at the first failing item.
    ''' </summary>
    Public Function IsError() As Boolean
        If _maxcount < Me.Count Then Return True

        For Each lettr In Me
            If lettr.IsError Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Because the argument is upper-cased to match the upper-cased stored codes, "ab" finds an
    ''' item whose Code is "AB". Returns Nothing when no item matches.
    ''' </summary>
    Public Function IsExist(chkCode As String) As ProductGroup
        For Each rcd In Me
            If rcd.Code = UCase(chkCode) Then Return rcd
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The copy is built through AppendRecord, so each copy is a new ProductGroup with IsChanged
    ''' set. DuplicateFlag is not carried over.
    ''' </summary>
    Public Function Clone() As Model.ProductGroups
        Dim result As New Model.ProductGroups

        For Each rcd In Me
            result.AppendRecord(rcd.Code, rcd.Name, rcd.Order)
            ' Assigning Order to itself runs the setter, which marks the source item as changed.
            rcd.Order = rcd.Order
        Next
        Return result
    End Function

    ''' <summary>
    ''' This moves a row of the grid, not an item of this list. With Count 3: destNo -25 returns
    ''' ER2; destNo 5 returns ER4 because 5 &gt; 3; destNo 2 moves the row and returns SUCCESS.
    ''' </summary>
    Public Function MoveRow(targetRow As C1.Win.C1FlexGrid.Row, destNo As Integer) As ErrorNums
        If targetRow Is Nothing Then Return ErrorNums.ER1_ROW_IS_NOTHING
        If Math.Abs(destNo) > 20 Then Return ErrorNums.ER2_DESTNO_IS_LAGE1
        If destNo = 0 Then Return ErrorNums.ER3_DESTNO_IS_ZERO
        If Math.Abs(destNo) > Me.Count Then Return ErrorNums.ER4_DESTNO_IS_LAGE2

        targetRow.Move(destNo)
        Return ErrorNums.SUCCESS
    End Function

    Public Function MoveUpOrder(targetRow As ProductGroup) As ProductGroup
        Dim preRecord As ProductGroup = Nothing

        ' Order By is stable, so items with equal Order keep their list order. After the loop,
        ' preRecord is the item just before the target in ascending Order, or Nothing when the
        ' target comes first. If the target is not in the list, the loop runs to the end and
        ' preRecord is the item with the highest Order.
        Dim OrderList As IOrderedEnumerable(Of ProductGroup) = From rcd In Me Order By rcd.Order
        For Each rcd As ProductGroup In OrderList
            If rcd.Equals(targetRow) Then Exit For
            preRecord = rcd
        Next

        ' Swaps the two Order values. With A=1, B=2, C=3 and target C, C becomes 2, B becomes 3,
        ' and B is returned. A caller receiving Nothing knows no swap happened.
        If Not preRecord Is Nothing Then
            Dim itemp As Integer = targetRow.Order
            targetRow.Order = preRecord.Order
            preRecord.Order = itemp

        End If
        Return preRecord

    End Function

    Public Function MoveDownOrder(targetRow As ProductGroup) As ProductGroup
        Dim preRecord As ProductGroup = Nothing

        ' The same walk in descending Order, so preRecord is the item with the next higher Order,
        ' or Nothing when the target already has the highest.
        Dim OrderList As IOrderedEnumerable(Of ProductGroup) = From rcd In Me Order By rcd.Order Descending
        For Each rcd As ProductGroup In OrderList
            If rcd.Equals(targetRow) Then Exit For
            preRecord = rcd
        Next

        If Not preRecord Is Nothing Then
            Dim itemp As Integer = targetRow.Order
            targetRow.Order = preRecord.Order
            preRecord.Order = itemp

        End If
        Return preRecord

    End Function


    ''' <summary>
    ''' Writes one container element under parent with one Item child per group, in list order.
    ''' Order is written as text so that LoadXml can read it back with ConvertValue.ToInt.
    ''' </summary>
    Public Sub AppendXml(parent As System.Xml.XmlElement)

        Dim groupsEle As System.Xml.XmlElement = XmlTools.AppendElement(parent, _productGroupDatasKey)

        For Each rcd In Me
            Dim ele As System.Xml.XmlElement = XmlTools.AppendElement(groupsEle, "Item")
            XmlTools.AppendValue(ele, "Order", CStr(rcd.Order))
            XmlTools.AppendValue(ele, "Code", rcd.Code)
            XmlTools.AppendValue(ele, "Name", rcd.Name)

        Next
    End Sub

    ''' <summary>
    ''' Loaded items are appended to the existing ones without clearing; call Initialize first to
    ''' replace the contents. If the container element is absent, the list is left unchanged.
    ''' </summary>
    Public Sub LoadXml(parent As System.Xml.XmlElement)
        Dim groupsEle As System.Xml.XmlElement = parent.Item(_productGroupDatasKey)

        If (groupsEle IsNot Nothing) Then

            For Each ele As System.Xml.XmlElement In groupsEle.ChildNodes
                Dim order As Integer = 0
                Dim code As String = ""
                Dim name As String = ""
                ' Each loaded item passes through the constructor, so its code is upper-cased and
                ' it reports IsChanged.
                order = ConvertValue.ToInt(XmlTools.GetValue(ele, "Order"))
                code = XmlTools.GetValue(ele, "Code")
                name = XmlTools.GetValue(ele, "Name")

                Dim rt = New ProductGroup(code, name, order)
                Me.Add(rt)

            Next
        End If
    End Sub

End Class


''' <summary>
''' Riser is a document item that stores integer keys for its floor, the risers above and below, its
''' branch and its tube. It resolves those keys through the owner collection's TubingSystem on each
''' access. Its drawn shape lives on that system's page, and the shape's Tag points back to the
''' riser.
''' </summary>
<Serializable()>
Public Class Riser
    Inherits SpgDocumentCountKeyObjectItemBase(Of Risers, Riser)


    ''' <summary>管種</summary>
    Private _type As RISER_TYPE_ENUM = RISER_TYPE_ENUM.Middle
    ''' <summary>所属階</summary>
    Private _floorKey As Integer = 0
    ''' <summary>上階のライザー(キー)</summary>
    Private _upperFloorRiserKey As Integer = 0
    ''' <summary>下階のライザー(キー)</summary>
    Private _lowerFloorRiserKey As Integer = 0
    ''' <summary>分岐</summary>
    Private _branchKey As Integer = 0
    ''' <summary>横配管</summary>
    Private _tubeKey As Integer = 0
    ''' <summary>分岐位置か</summary>
    Private _splitFlag As Boolean = False
    ''' <summary>図形</summary>
    Private _shape As Belnedex.DrawingObjects.SdoImageShape = Nothing
    ''' <summary>The Add Floor Flag</summary>
    Private _addFloorFlag As Boolean = True

    ''' <summary>構造体に外部ファイルのXMLノード文字列を登録します。</summary>
    Private Structure XML_KEY_TEXT
        ''' <summary>管種</summary>
        Public Const TYPE As String = "TYPE"
        ''' <summary>所属階</summary>
        Public Const FLOOR_KEY As String = "FLOOR_KEY"
        ''' <summary>上階のライザー(キー)</summary>
        Public Const UPPER_FLOOR_RISER_KEY As String = "UPPER_FLOOR_RISER_KEY"
        ''' <summary>下階のライザー(キー)</summary>
        Public Const LOWER_FLOOR_RISER_KEY As String = "LOWER_FLOOR_RISER_KEY"
        ''' <summary>分岐</summary>
        Public Const BRANCH_KEY As String = "BRANCH_KEY"
        ''' <summary>横配管</summary>
        Public Const TUBE_KEY As String = "TUBE_KEY"
        ''' <summary>図形</summary>
        Public Const SHAPE As String = "SHAPE"

    End Structure

#Region " 作成 / XMLロード / XML書込 "

    ''' <summary>ドキュメントアイテムを生成</summary>
    Public Sub New(ownerCollection As Risers, key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>XMLから読込</summary>
    Public Overrides Sub LoadXml(parent As System.Xml.XmlElement)

        Dim ele As System.Xml.XmlElement = parent

        ' The base class reads its own values first, from the same element; the values below are
        ' sibling children of parent.
        MyBase.LoadXml(ele)

        ' The stored number is cast to RISER_TYPE_ENUM without a range check.
        Me._type = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, XML_KEY_TEXT.TYPE)), RISER_TYPE_ENUM)

        ' Each key is assigned only when its text is numeric; otherwise the field keeps its
        ' current value, which is 0 for a new riser. The text is assigned to an Integer field
        ' through implicit conversion.
        If TextTools.IsNumberText(XmlTools.GetValue(parent, XML_KEY_TEXT.FLOOR_KEY)) Then
            Me._floorKey = XmlTools.GetValue(parent, XML_KEY_TEXT.FLOOR_KEY)
        End If

        If TextTools.IsNumberText(XmlTools.GetValue(parent, XML_KEY_TEXT.UPPER_FLOOR_RISER_KEY)) Then
            Me._upperFloorRiserKey = XmlTools.GetValue(parent, XML_KEY_TEXT.UPPER_FLOOR_RISER_KEY)
        End If

        If TextTools.IsNumberText(XmlTools.GetValue(parent, XML_KEY_TEXT.LOWER_FLOOR_RISER_KEY)) Then
            Me._lowerFloorRiserKey = XmlTools.GetValue(parent, XML_KEY_TEXT.LOWER_FLOOR_RISER_KEY)
        End If

        If TextTools.IsNumberText(XmlTools.GetValue(parent, XML_KEY_TEXT.BRANCH_KEY)) Then
            Me._branchKey = XmlTools.GetValue(parent, XML_KEY_TEXT.BRANCH_KEY)
        End If

        If TextTools.IsNumberText(XmlTools.GetValue(parent, XML_KEY_TEXT.TUBE_KEY)) Then
            Me._tubeKey = XmlTools.GetValue(parent, XML_KEY_TEXT.TUBE_KEY)
        End If

        ' Cleared first, so a riser whose element has no SHAPE child ends up with no shape, even
        ' if it had one before.
        Me._shape = Nothing
        If parent.Item(XML_KEY_TEXT.SHAPE) IsNot Nothing Then

            ' The shape is rebuilt on the TubingSystem's page from the stored XML, and its Tag is
            ' set below so that the shape leads back to this riser.
            Me._shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item(XML_KEY_TEXT.SHAPE), Nothing), Belnedex.DrawingObjects.SdoImageShape)
            Dim sImageTag As String = String.Empty
            ' Only the non-branch images are chosen here; RefreshShapeImage picks the branch
            ' variants from the current connections.
            Select Case Me._type
                Case RISER_TYPE_ENUM.Rise
                    sImageTag = "riser_rise"
                Case RISER_TYPE_ENUM.Descent
                    sImageTag = "riser_descent"
                Case RISER_TYPE_ENUM.Middle
                    sImageTag = "riser_middle"
            End Select
            Me._shape.Image = _ownerCollection.Document.ImageManager.GetImage(sImageTag)
            Me._shape.Tag = Me

        End If

        ' Risers loaded from XML get False; newly created ones start True. The flag is not written
        ' by AppendXml.
        Me._addFloorFlag = False


    End Sub

    ''' <summary>XMLに書込</summary>
    Public Overrides Sub AppendXml(parent As System.Xml.XmlElement)

        Dim ele As System.Xml.XmlElement = parent

        MyBase.AppendXml(ele)

        ' Every key is written, including zeros. SplitFlag, AddFloorFlag, ConnectedIU and
        ' InCurrentFloor are not written, so after a load SplitFlag keeps its in-memory value.
        XmlTools.AppendValue(parent, XML_KEY_TEXT.TYPE, CInt(Me._type).ToString())
        XmlTools.AppendValue(parent, XML_KEY_TEXT.FLOOR_KEY, Me._floorKey.ToString())
        XmlTools.AppendValue(parent, XML_KEY_TEXT.UPPER_FLOOR_RISER_KEY, Me._upperFloorRiserKey.ToString())
        XmlTools.AppendValue(parent, XML_KEY_TEXT.LOWER_FLOOR_RISER_KEY, Me._lowerFloorRiserKey.ToString())
        XmlTools.AppendValue(parent, XML_KEY_TEXT.BRANCH_KEY, Me._branchKey.ToString())
        XmlTools.AppendValue(parent, XML_KEY_TEXT.TUBE_KEY, Me._tubeKey.ToString())

        ' The SHAPE element is written only when a shape exists, which matches the presence check
        ' in LoadXml.
        If Me._shape IsNot Nothing Then
            Dim shapeEle As System.Xml.XmlElement = XmlTools.AppendElement(parent, XML_KEY_TEXT.SHAPE)
            Me._shape.AppendXml(shapeEle)
        End If

    End Sub


    ''' <summary>
    ''' 指定データを複製します。
    ''' </summary>
    ''' <param name="item">複製元アイテム</param>
    ''' <remarks></remarks>
    Public Overloads Sub Import(item As Riser)
        ' Importing without a flag copies the shape as well.
        Import(item, True)
    End Sub
    ''' <summary>
    ''' 指定データを複製します。
    ''' </summary>
    ''' <param name="item">複製元アイテム</param>
    ''' <remarks></remarks>
    Public Overloads Sub Import(item As Riser, shapeImport As Boolean)
        ' Keys are copied as numbers, so they are resolved again through this riser's own owner
        ' collection. AddFloorFlag, ConnectedIU and InCurrentFloor are not copied.
        MyBase.Import(item)
        Me._type = item._type
        Me._floorKey = item._floorKey
        Me._upperFloorRiserKey = item._upperFloorRiserKey
        Me._lowerFloorRiserKey = item._lowerFloorRiserKey
        Me._branchKey = item._branchKey
        Me._tubeKey = item._tubeKey
        Me._splitFlag = item._splitFlag

        ' When shapeImport is True, item.Shape must be set, since its Pin, Image and LayerKey are
        ' read. An existing shape is reused. Otherwise a new image shape is created at the
        ' source's position, then Import copies the rest and Refresh redraws it.
        If shapeImport Then
            If Me._shape Is Nothing Then
                Me._shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)

            End If
            Me._shape.Import(item.Shape)
            Me._shape.Refresh()
            Me._shape.Tag = Me

        End If

    End Sub
#End Region

    ''' <summary>
    ''' 分岐を取得します。
    ''' </summary>
    Private Function getBrunch() As Branch
        ' A riser not attached to a tubing system with branches gets Nothing rather than an
        ' exception. A key with no matching branch, such as the default 0, also gives Nothing.
        If _ownerCollection Is Nothing _
            OrElse _ownerCollection.TubingSystem Is Nothing _
            OrElse _ownerCollection.TubingSystem.Branches Is Nothing Then
            Return Nothing
        End If

        If _ownerCollection.TubingSystem.Branches.Contains(_branchKey) Then
            Return _ownerCollection.TubingSystem.Branches.Item(_branchKey)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' 横配管を取得します。
    ''' </summary>
    Private Function getTube() As Tube
        ' The tube key is looked up in the VerticalTubes collection, with the same Nothing results
        ' as the branch lookup.
        If _ownerCollection Is Nothing _
            OrElse _ownerCollection.TubingSystem Is Nothing _
            OrElse _ownerCollection.TubingSystem.VerticalTubes Is Nothing Then
            Return Nothing
        End If

        If _ownerCollection.TubingSystem.VerticalTubes.Contains(_tubeKey) Then
            Return _ownerCollection.TubingSystem.VerticalTubes.Item(_tubeKey)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' 階を取得します。
    ''' </summary>
    Private Function getFloor(floorKey As Integer) As Floor
        If _ownerCollection Is Nothing _
            OrElse _ownerCollection.TubingSystem Is Nothing _
            OrElse _ownerCollection.TubingSystem.Floors Is Nothing Then
            Return Nothing
        End If

        If _ownerCollection.TubingSystem.Floors.Contains(floorKey) Then
            Return _ownerCollection.TubingSystem.Floors.Item(floorKey)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' ライザーを取得する
    ''' </summary>
    ''' <param name="riserKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getRiser(riserKey As Integer) As Riser
        ' Unlike the other lookups, this one does not check _ownerCollection for Nothing, so the
        ' riser must be attached to a collection. It returns Nothing when no riser in that
        ' collection has the key.
        Dim result As Riser = Nothing
        If _ownerCollection.Contains(riserKey) = True Then
            result = _ownerCollection.Item(riserKey)
        End If
        Return result
    End Function


#Region " プロパティ "

    ''' <summary>管種</summary>
    Public Property Type() As RISER_TYPE_ENUM
        Get
            Return Me._type
        End Get
        Set(value As RISER_TYPE_ENUM)
            Me._type = value
        End Set
    End Property

    ''' <summary>所属階(キー)</summary>
    Public Property FloorKey() As Integer
        Get
            Return Me._floorKey
        End Get
        Set(value As Integer)
            Me._floorKey = value
        End Set
    End Property

    ''' <summary>上階のライザー(キー)</summary>
    Public Property UpperFloorRiserKey() As Integer
        Get
            Return Me._upperFloorRiserKey
        End Get
        Set(value As Integer)
            Me._upperFloorRiserKey = value
        End Set
    End Property

    ''' <summary>下階のライザー(キー)</summary>
    Public Property LowerFloorRiserKey() As Integer
        Get
            Return Me._lowerFloorRiserKey
        End Get
        Set(value As Integer)
            Me._lowerFloorRiserKey = value
        End Set
    End Property

    ''' <summary>分岐(キー)</summary>
    Public Property BranchKey() As Integer
        Get
            Return Me._branchKey
        End Get
        Set(value As Integer)
            Me._branchKey = value
        End Set
    End Property

    ''' <summary>横配管(キー)</summary>
    Public Property TubeKey() As Integer
        Get
            Return Me._tubeKey
        End Get
        Set(value As Integer)
            Me._tubeKey = value
        End Set
    End Property

    ''' <summary>スプリットフラグ</summary>
    Public Property SplitFlag() As Boolean
        Get
            Return Me._splitFlag
        End Get
        Set(value As Boolean)
            Me._splitFlag = value
        End Set
    End Property

    ''' <summary>図形</summary>
    Public Property Shape() As Belnedex.DrawingObjects.SdoImageShape
        Get
            Return Me._shape
        End Get
        Set
            Me._shape = Value
        End Set
    End Property

    ''' <summary>The Add Floor Flag</summary>
    Public Property AddFloorFlag() As Boolean
        Get
            Return Me._addFloorFlag
        End Get
        Set(value As Boolean)
            Me._addFloorFlag = value
        End Set
    End Property

    ''' <summary>分岐状態か</summary>
    Public ReadOnly Property IsBranch() As Boolean
        Get
            ' Needs at least one incoming and at least two outgoing items. For example, 1 in and 2
            ' out gives True, while 1 in and 1 out gives False. If either list is Nothing, the
            ' result is False.
            If Me.InItems IsNot Nothing AndAlso Me.InItems.Count >= 1 AndAlso Me.OutItems IsNot Nothing AndAlso Me.OutItems.Count >= 2 Then
                Return True
            End If
            Return False
        End Get
    End Property
    ''' <summary>パイプであるかを取得します。</summary>
    Public ReadOnly Property IsTube() As Boolean
        Get
            ' Only the first incoming item is examined, and unlike IsBranch this assumes InItems
            ' is not Nothing.
            If Me.InItems.Count > 0 AndAlso TypeOf Me.InItems.Item(0) Is Riser Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>ライザーの所属階</summary>
    Public ReadOnly Property Floor() As Floor
        Get
            Return Me.getFloor(_floorKey)
        End Get
    End Property

    ''' <summary>分岐のインスタンス</summary>
    Public ReadOnly Property Branch() As Branch
        Get
            Return Me.getBrunch()
        End Get
    End Property

    ''' <summary>横配管のインスタンス</summary>
    Public ReadOnly Property Tube() As Tube
        Get
            Return Me.getTube()
        End Get
    End Property

    ''' <summary>ライザーの上下管が片方のみならばtrue(片方入り、もしくは片方出)</summary>
    Public ReadOnly Property SingleConnectionError() As Boolean
        Get


            ' True only when there is exactly one connection in total. For example, 1 in and 0 out
            ' is True, but 1 in and 1 out is False, and 0 and 0 is left to NoConnectionError.
            If Me.InItems.Count = 1 AndAlso Me.OutItems.Count = 0 Then
                Return True

            ElseIf Me.InItems.Count = 0 AndAlso Me.OutItems.Count = 1 Then
                Return True

            Else
                Return False
            End If

        End Get
    End Property

    ''' <summary>ライザーの上下が管が無ければtrue</summary>
    Public ReadOnly Property NoConnectionError() As Boolean
        Get
            If Me.InItems.Count = 0 AndAlso Me.OutItems.Count = 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>接続室内機</summary>
    Public Property ConnectedIU As IndoorUnit ' not set by this program's data

    ''' <summary>現在の階に表示されているか</summary>
    Public Property InCurrentFloor As Boolean ' not set by this program's data


#End Region

    ''' <summary>
    ''' 上階のライザーのインスタンスを取得します。(存在しない場合or取得に失敗した場合Nothingを返す)
    ''' </summary>
    Public Function GetUpperRiser() As Riser
        ' Returns Nothing when the key is 0 or when no riser with that key exists in the same
        ' owner collection.
        Return Me.getRiser(Me._upperFloorRiserKey)
    End Function

    ''' <summary>
    ''' 下階のライザーのインスタンスを取得します。(存在しない場合or取得に失敗した場合Nothingを返す)
    ''' </summary>
    Public Function GetLowerRiser() As Riser
        Return Me.getRiser((Me._lowerFloorRiserKey))
    End Function

    ''' <summary>
    ''' 指定階に属し、別の階に表示されているユニットか
    ''' </summary>
    Public Function IsRisersUnitInFloor(floorKey As Integer) As Boolean
        ' All three conditions must hold: the riser's floor matches, an indoor unit is connected,
        ' and the riser is not shown on the current floor.
        Return Me.FloorKey = floorKey AndAlso Me.ConnectedIU IsNot Nothing AndAlso Not Me.InCurrentFloor
    End Function

    ''' <summary>
    ''' シェイプイメージを適正なものに変更する
    ''' </summary>
    Public Sub RefreshShapeImage()
        ' Does nothing without a shape. The image is chosen from Type and IsBranch, giving six
        ' combinations. A Type outside the three cases leaves the image as it was but still
        ' refreshes the shape.
        If Me.Shape Is Nothing = False Then

            Select Case Me.Type
                Case RISER_TYPE_ENUM.Middle
                    If Me.IsBranch = True Then
                        Me.Shape.Image = Me.Document.ImageManager.GetImage("riser_middle_branch")
                    Else
                        Me.Shape.Image = Me.Document.ImageManager.GetImage("riser_middle")
                    End If
                Case RISER_TYPE_ENUM.Descent
                    If Me.IsBranch = True Then
                        Me.Shape.Image = Me.Document.ImageManager.GetImage("riser_descent_branch")
                    Else
                        Me.Shape.Image = Me.Document.ImageManager.GetImage("riser_descent")
                    End If
                Case RISER_TYPE_ENUM.Rise
                    If Me.IsBranch = True Then
                        Me.Shape.Image = Me.Document.ImageManager.GetImage("riser_rise_branch")
                    Else
                        Me.Shape.Image = Me.Document.ImageManager.GetImage("riser_rise")
                    End If
            End Select

            Me.Shape.Refresh()

        End If
    End Sub

    ''' <summary>
    ''' 塊中心に存在するかどうか
    ''' </summary>
    Public Function CheckPositionBlockCenter() As Boolean
        ' Requires Shape to be set. The pin must equal the computed block center exactly in both X
        ' and Y; any offset gives False.
        Dim BlockCenter As Belnedex.DrawingObjects.SdoPoint = Me._ownerCollection.GetSdoPointBlockCenter(Me.Shape.Pin)
        Return Me.Shape.Pin.X = BlockCenter.X AndAlso Me.Shape.Pin.Y = BlockCenter.Y
    End Function


    ''' <summary>
    ''' 子管が単数である場合にその管を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetInTube() As Tube
        Dim result As Tube = Nothing
        ' Returns Nothing when there are zero or several incoming items, or when the single one is
        ' not a Tube.
        If Me.InItems.Count = 1 AndAlso TypeOf (Me.InItems(0)) Is Tube Then
            result = CType(Me.InItems(0), Tube)
        End If
        Return result
    End Function
End Class
