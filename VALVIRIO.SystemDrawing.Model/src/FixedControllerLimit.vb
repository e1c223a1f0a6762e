''' <summary>
''' One row of controller count limits. Its key is its 1-based position in the source table.
''' </summary>
<Serializable()> _
Public Class FixedControllerLimit
    Inherits DataFixedKeyObjectItemBase(Of FixedControllerLimits, Integer, FixedControllerLimit)
    '属性格納先
    Public Sub New(ByVal ownerCollection As FixedControllerLimits, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub
    '-----------------------------------------------------------------------
    '　Overridesプロパティはありません。
    '-----------------------------------------------------------------------

    '-----------------------------------------------------------------------
    '　フィールドデータの定義（機器毎に異なります）
    '-----------------------------------------------------------------------
    'XmlTable　FixedDataフィールドとの対応（別名[]があるもの）
    Protected _ageEnum As Integer = 0
    ''' <summary>
    ''' Each of these fields stays 0 until ReadFieldXML fills it from one table row, and nothing
    ''' else in the class writes to them.
    ''' </summary>
    Protected _order As Integer = 0
    Protected _oldODUCount As Integer = 0
    Protected _uhIDU_byBMSTotal As Integer = 0
    Protected _uhIDU_byBMSLine As Integer = 0
    Protected _uhVRF_byBMSLine As Integer = 0

    Protected _relayCount As Integer = 0
    Protected _cCRemoteCount As Integer = 0
    Protected _uhIDU_byLinks As Integer = 0
    Protected _oldIDUCount As Integer = 0
    Protected _oldRMCount As Integer = 0
    Protected _uvIDU_bySystem As Integer = 0
    Protected _groupByAB As Integer = 0

    Public ReadOnly Property AgeEnum() As Integer
        Get
            Return Me._ageEnum
        End Get
    End Property
    Public ReadOnly Property Order() As Integer
        Get
            Return Me._order
        End Get
    End Property
    ''' <summary>
    ''' GetItem compares the outdoor unit count against this value as an exclusive upper bound, so
    ''' the rows only make sense in ascending OldODUCount order.
    ''' </summary>
    Public ReadOnly Property OldODUCount() As Integer
        Get
            Return Me._oldODUCount
        End Get
    End Property
    Public ReadOnly Property UhIDU_byBMSTotal() As Integer
        Get
            Return Me._uhIDU_byBMSTotal
        End Get
    End Property
    Public ReadOnly Property UhIDU_byBMSLine() As Integer
        Get
            Return Me._uhIDU_byBMSLine
        End Get
    End Property
    Public ReadOnly Property UhVRF_byBMSLine() As Integer
        Get
            Return Me._uhVRF_byBMSLine
        End Get
    End Property
    Public ReadOnly Property RelayCount() As Integer
        Get
            Return Me._relayCount
        End Get
    End Property
    Public ReadOnly Property CCRemoteCount() As Integer
        Get
            Return Me._cCRemoteCount
        End Get
    End Property
    Public ReadOnly Property UhIDU_byLinks() As Integer
        Get
            Return Me._uhIDU_byLinks
        End Get
    End Property
    Public ReadOnly Property OldIDUCount() As Integer
        Get
            Return Me._oldIDUCount
        End Get
    End Property
    ''' <summary>
    ''' GetItem reads this threshold only when the outdoor unit count is zero or less, comparing it
    ''' against rmCount with the same strict less-than test.
    ''' </summary>
    Public ReadOnly Property OldRMCount() As Integer
        Get
            Return Me._oldRMCount
        End Get
    End Property
    Public ReadOnly Property UvIDU_bySystem() As Integer
        Get
            Return Me._uvIDU_bySystem
        End Get
    End Property
    Public ReadOnly Property GroupByAB() As Integer
        Get
            Return Me._groupByAB
        End Get
    End Property

    ''' <summary>
    ''' Both collection constructors call this once per row, straight after Add creates the item.
    ''' Each column is looked up by name in dt and dr and stored in the matching field.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)

        Me._ageEnum = FixedDatas.ReadFixedDataInteger(dt, dr, "AgeEnum", 0)
        ' Column names are matched exactly as written here, so Order comes from the column Oerder
        ' and CCRemoteCount from CCremoteCount. Renaming a column in the source data means
        ' changing the string here too.
        Me._order = FixedDatas.ReadFixedDataInteger(dt, dr, "Oerder", 0)
        Me._oldODUCount = FixedDatas.ReadFixedDataInteger(dt, dr, "OldODUCount", 0)
        Me._uhIDU_byBMSTotal = FixedDatas.ReadFixedDataInteger(dt, dr, "UhIDU_byBMSTotal", 0)
        Me._uhIDU_byBMSLine = FixedDatas.ReadFixedDataInteger(dt, dr, "UhIDU_byBMSLine", 0)
        Me._uhVRF_byBMSLine = FixedDatas.ReadFixedDataInteger(dt, dr, "UhVRF_byBMSLine", 0)

        Me._relayCount = FixedDatas.ReadFixedDataInteger(dt, dr, "RelayCount", 0)
        Me._cCRemoteCount = FixedDatas.ReadFixedDataInteger(dt, dr, "CCremoteCount", 0)
        Me._uhIDU_byLinks = FixedDatas.ReadFixedDataInteger(dt, dr, "UhIDU_byLinks", 0)
        Me._oldIDUCount = FixedDatas.ReadFixedDataInteger(dt, dr, "OldIDUCount", 0)
        Me._oldRMCount = FixedDatas.ReadFixedDataInteger(dt, dr, "OldRMCount", 0)
        Me._uvIDU_bySystem = FixedDatas.ReadFixedDataInteger(dt, dr, "UvIDU_bySystem", 0)
        Me._groupByAB = FixedDatas.ReadFixedDataInteger(dt, dr, "GroupByAB", 0)


    End Sub
    Public Sub ReadFieldXML_OLD(ByRef dt As DataTable, ByVal dr As DataRow)
    End Sub

    Public Sub SetLanguageText(ByVal lang As LanguageKeys)
        If FixedDatas.Text_Dictionary Is Nothing Then Exit Sub
    End Sub

End Class

Public Class FixedControllerLimits
    Inherits DataFixedKeyCollectionBase(Of FixedControllerLimits, Integer, FixedControllerLimit)

    ''' <summary>
    ''' The DataSet constructor looks up this table name. The XML constructor uses _xmlDataSetName
    ''' and _xmlTableName instead.
    ''' </summary>
    Private Const _tableName As String = "FixedControllerLimits" 'データベースのカラム
    Private Const _xmlDataSetName As String = "06_SystemCheck"
    Private Const _xmlTableName As String = "ControllerLimits"


    Public Sub New(ByRef ds As DataSet)
        MyBase.New()

        ' If the table is absent, the collection stays empty and every GetItem call returns
        ' Nothing.
        If ds.Tables.Contains(_tableName) Then
            Dim dt As DataTable = ds.Tables(_tableName)
            For Each dr As DataRow In dt.Rows
                ' Keys follow row order (1, 2, 3 and so on), so GetItem scans the rows in
                ' table order.
                Dim key As Integer = Me.Count + 1

                ' Add returns the item for the new key, and that item is filled from the current
                ' row before the next row is read.
                Me.Add(key).ReadFieldXML(dt, dr)
            Next
        End If
    End Sub

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        MyBase.New()
        ' The DataSet names are compared after ToUpper on both sides, so the match ignores case.
        ' Find gives the first match, or Nothing when no DataSet matches, and the next line checks
        ' for that.
        Dim ds As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If ds IsNot Nothing AndAlso ds.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = ds.Tables(_xmlTableName)
            For Each dr In dt.Rows
                ' This is the same 1-based position keying as the DataSet constructor.
                Dim key As Integer = Me.Count + 1
                Me.Add(key).ReadFieldXML(dt, dr)
            Next
        End If
    End Sub

    Public Sub ReLinkRelation()
    End Sub

    ''' <summary>
    ''' Makes each row object bound to this collection and the position key the constructors
    ''' compute.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedControllerLimit(Me, key)
    End Function


    ''' <summary>
    ''' Returns the first row whose threshold is strictly greater than the count, so the
    ''' thresholds act as exclusive upper bounds. The rows must be in ascending threshold order.
    ''' With OldODUCount values 17, 33 and 65, a count of 16 gives row 1, 17 gives row 2, and 65
    ''' or more gives Nothing.
    ''' </summary>
    Public Function GetItem(ByVal ouCount As Integer, Optional ByVal rmCount As Integer = 0) As FixedControllerLimit
        ' A count of zero or less checks rmCount against OldRMCount. If no row matches, it
        ' falls through to the outdoor unit scan, where any row with a positive OldODUCount
        ' matches.
        If ouCount <= 0 Then
            'セントラルコントローラ用
            For Each limit In Me
                ' With OldRMCount values 10 and 50, an rmCount of 0 gives row 1 and 30 gives row
                ' 2. A value of 60 matches no row, so control moves on to the outdoor unit scan.
                If rmCount < limit.OldRMCount Then
                    Return limit
                End If
            Next
        End If
        ' This scan runs for every positive count, and also for the central controller case when
        ' no OldRMCount threshold was larger than rmCount.
        For Each limit In Me
            If ouCount < limit.OldODUCount Then
                Return limit
            End If
        Next
        ' Nothing comes back when the collection is empty or the count is equal to or above every
        ' threshold, so callers must check for it before reading any limits.
        Return Nothing
    End Function

End Class
