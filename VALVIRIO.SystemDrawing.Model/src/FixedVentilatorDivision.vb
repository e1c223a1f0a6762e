''' <summary>
''' Holds the ventilator-division fixed data, which is loaded from an XML DataSet. The collection's
''' XML constructor finds the DataSet named 02_IndoorUnit, sorts the VentilatorDivision rows
''' numerically by Order, adds one item per row under its Key value, and fills that item through
''' ReadFieldXML. CreateItem supplies a FixedVentilatorDivision bound to this collection for a key.
''' After loading, SetLanguageText can swap in a localized type name by TextID. The indexed text
''' properties choose the 50 Hz or 60 Hz electrical wiring text, and ImageViewName chooses between
''' the floor CAD name and the image name.
''' </summary>
<Serializable> _
Public Class FixedVentilatorDivision
    Inherits DataFixedKeyObjectItemBase(Of FixedVentilatorDivisions, _
                                           Integer, FixedVentilatorDivision)

    Protected _order As Integer = 0 ' 順序
    Protected _textID As Integer = 0 ' テキストID　一般性能名称取得のため
    Protected _typeName As String = "" ' 種類名称
    Protected _hideFlag As Boolean = False ' 非表示フラグ
    Protected _imageName As String = "" ' イメージ名
    Protected _cadNameSys As String = "" ' サブレイヤー名
    Protected _cadNameFloor As String = "" ' フロアレイヤー・マクロ名
    Protected _erectricalText50Hz As String = "" '電気配線表テキスト 50Hz
    Protected _erectricalText60Hz As String = "" '電気配線表テキスト 60Hz
    Protected _erectricalText50HzReport As String = "" '電気配線表テキスト50Hzレポート
    Protected _erectricalText60HzReport As String = "" '電気配線表テキスト60Hzレポート
    ''' <summary>
    ''' Stays TypeOld_1 when the source table has no AgeNumber column, because ReadFieldXML only
    ''' overwrites it when the column exists.
    ''' </summary>
    Protected _ageNumber As AgeNumber = AgeNumber.TypeOld_1  ' 年月
    Public ReadOnly Property Order() As Integer
        Get
            Return Me._order
        End Get
    End Property

    Public ReadOnly Property TextID() As Integer
        Get
            Return Me._textID
        End Get
    End Property

    Public ReadOnly Property TypeName() As String
        Get
            Return Me._typeName
        End Get
    End Property

    Public ReadOnly Property HideFlag() As Boolean
        Get
            Return Me._hideFlag
        End Get
    End Property

    Public ReadOnly Property ImageName() As String
        Get
            Return Me._imageName
        End Get
    End Property

    Public ReadOnly Property CadNameSys() As String
        Get
            Return Me._cadNameSys
        End Get
    End Property

    Public ReadOnly Property CadNameFloor() As String
        Get
            Return Me._cadNameFloor
        End Get
    End Property

    Public ReadOnly Property AgeNumber() As AgeNumber
        Get
            Return Me._ageNumber
        End Get
    End Property

    Public Sub New(ByVal ownerCollection As FixedVentilatorDivisions, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Reads each field from the row by column name, passing a fallback (0, "" or False) that
    ''' matches the field's initial value. Must run before SetLanguageText, which depends on
    ''' _textID.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        Me._order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        Me._textID = FixedDatas.ReadFixedDataInteger(dt, dr, "TextID", 0)
        Me._typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        Me._hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        If dt.Columns.Contains("AgeNumber") Then
            ' CType to an enum accepts any integer, so a number with no matching AgeNumber member
            ' is stored as it is.
            _ageNumber = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "AgeNumber", 0), AgeNumber)
        End If

        Me._imageName = FixedDatas.ReadFixedDataString(dt, dr, "ImageName", "")
        Me._cadNameSys = FixedDatas.ReadFixedDataString(dt, dr, "CadNameSys", "")
        Me._cadNameFloor = FixedDatas.ReadFixedDataString(dt, dr, "CadNameFloor", "")
        Me._erectricalText50Hz = FixedDatas.ReadFixedDataString(dt, dr, "ErectricalText50Hz", "")
        Me._erectricalText60Hz = FixedDatas.ReadFixedDataString(dt, dr, "ErectricalText60Hz", "")
        Me._erectricalText50HzReport = FixedDatas.ReadFixedDataString(dt, dr, "ErectricalText50HzReport", "")
        Me._erectricalText60HzReport = FixedDatas.ReadFixedDataString(dt, dr, "ErectricalText60HzReport", "")
    End Sub
    Public Sub ReadFieldXML_OLD(ByRef dt As DataTable, ByVal dr As DataRow)
    End Sub

    ''' <summary>
    ''' Default property, so item(CycleKeys.Hz60) returns the 60 Hz text. Any cycle other than Hz50
    ''' or Hz60 returns "".
    ''' </summary>
    Default Public ReadOnly Property ErectricalText(ByVal cycle As CycleKeys) As String
        Get
            If cycle = CycleKeys.Hz50 Then
                Return Me._erectricalText50Hz
            ElseIf cycle = CycleKeys.Hz60 Then
                Return Me._erectricalText60Hz
            Else
                Return ""
            End If

        End Get
    End Property

    ''' <summary>
    ''' Same selection as the default property, but over the report variants; unmatched cycles also
    ''' give "".
    ''' </summary>
    Public ReadOnly Property ErectricalTextReport(ByVal cycle As CycleKeys) As String
        Get
            If cycle = CycleKeys.Hz50 Then
                Return Me._erectricalText50HzReport
            ElseIf cycle = CycleKeys.Hz60 Then
                Return Me._erectricalText60HzReport
            Else
                Return ""
            End If

        End Get
    End Property

    ''' <summary>
    ''' Depends only on the tubing system, not on this division: SystemDivisionKey 3 gives True, and
    ''' 0 or a negative value gives False. A Nothing ts throws NullReferenceException.
    ''' </summary>
    Public Function Usable(ts As TubingSystem) As Boolean
        Dim isUsable = False

        If ts.SystemDivisionKey > 0 Then
            isUsable = True
        End If

        Return isUsable
    End Function
    Public Sub SetLanguageText(ByVal lang As LanguageKeys)

        ' If the dictionary is missing or has no entry for _textID, the TypeName read from XML is
        ' kept unchanged.
        If FixedDatas.Text_Dictionary IsNot Nothing AndAlso
                FixedDatas.Text_Dictionary.ContainsKey(Me._textID) = True Then

            Me._typeName = FixedDatas.Text_Dictionary.Item(Me._textID).Text(lang)

        End If

    End Sub

    ''' <summary>
    ''' For a top view with CadNameFloor "X1", this returns "X1@TopView". An empty floor name
    ''' returns "" rather than falling back to ImageName.
    ''' </summary>
    Public Function ImageViewName(ByVal isTopView As Boolean) As String
        If isTopView Then
            If Me.CadNameFloor.Length > 0 Then
                Return (Me.CadNameFloor & "@TopView")
            End If
            Return ("")
        End If
        Return Me.ImageName
    End Function
End Class

Public Class FixedVentilatorDivisions
    Inherits DataFixedKeyCollectionBase(Of FixedVentilatorDivisions, Integer, FixedVentilatorDivision)

    Private Const _tableName As String = "室内機区分"
    Private Const _xmlDataSetName As String = "02_IndoorUnit"
    Private Const _xmlTableName As String = "VentilatorDivision"
    Public Sub New(ByVal cn As OleDb.OleDbConnection)

    End Sub

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' The DataSet name is compared in upper case, so "02_indoorunit" also matches. With no
        ' match, or no VentilatorDivision table, the collection stays empty.
        Dim xmlDataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper())
        Dim datatable As DataTable
        If xmlDataSet IsNot Nothing Then
            If xmlDataSet.Tables.Contains(_xmlTableName) Then
                datatable = xmlDataSet.Tables(_xmlTableName)
                ' Order can hold text in an XML-read table, and text sorting would put "10" before
                ' "2". This computed Int32 column makes the sort numeric: 2, then 10. The column
                ' is added to the caller's table itself, so that table must not already contain
                ' IOrder.
                datatable.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")
                ' The empty filter selects every row, so items are added in ascending numeric
                ' Order.
                Dim drows As DataRow() = datatable.Select("", "IOrder ASC")
                For Each dr As DataRow In drows
                    Me.Add(dr.Item("Key")).ReadFieldXML(datatable, dr)
                Next
            End If
        End If

    End Sub

    Public Sub ReLinkRelation()

    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedVentilatorDivision(Me, key)
    End Function

End Class
