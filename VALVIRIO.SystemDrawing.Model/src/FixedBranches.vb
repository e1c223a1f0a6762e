' Loads fixed branch records from data set rows into a keyed collection. FixedBranches finds the
' "05_Branches" data set and adds one item per row of its Branches and Branches_kW tables, keyed
' by the row's Key column. Each FixedBranch then fills its read-only fields from that row.
' SetLanguageText can later replace the description with localized text.
#Region "Branch"
<Serializable> _
Public Class FixedBranch
    Inherits DataFixedKeyObjectItemBase(Of FixedBranches, Integer, FixedBranch)
    Implements IFixedBranchPipe
    'DBから設定
    Protected _ouconnect As Boolean
    Protected _is3way As Boolean
    Protected _capacityHP As Decimal
    Protected _typeName As String
    Protected _model As String
    Protected _hideFlag As Boolean
    Protected _description As String
    Protected _descriptionTextID As Integer = 0
    ''' <summary>
    ''' The constructor replaces this with an empty list, and each ReadFieldXML call refills it.
    ''' </summary>
    Private _divisionkeys As List(Of Integer) = Nothing
    Protected _coolCapacity As Decimal = 0
    Protected _order As Integer = 0

    Public ReadOnly Property ouconnect() As Boolean
        Get
            Return Me._ouconnect
        End Get
    End Property
    Public ReadOnly Property is3way() As Boolean
        Get
            Return Me._is3way
        End Get
    End Property
    Public ReadOnly Property CapacityHP() As Decimal
        Get
            Return Me._capacityHP
        End Get
    End Property
    Public ReadOnly Property TypeName() As String
        Get
            Return Me._typeName
        End Get
    End Property
    Public ReadOnly Property Model() As String
        Get
            Return Me._model
        End Get
    End Property
    Public ReadOnly Property HideFlag() As Boolean
        Get
            Return Me._hideFlag
        End Get
    End Property
    Public ReadOnly Property DescriptionTextID() As Integer
        Get
            Return Me._descriptionTextID
        End Get
    End Property
    Public ReadOnly Property Description() As String
        Get
            Return Me._description
        End Get
    End Property
    ''' <summary>
    ''' Returns the field itself, so a caller that changes this list changes the item.
    ''' </summary>
    Public ReadOnly Property DivisionKeys() As List(Of Integer)
        Get
            Return Me._divisionkeys
        End Get
    End Property

#Region "ModelName Support"
    ''' <summary>
    ''' ReadFieldXML sets the text from the Model column, so this returns the same value as Model.
    ''' </summary>
    Public ReadOnly Property ModelName() As String Implements IFixedBranchPipe.ModelName
        Get
            Return Me._text
        End Get
    End Property
    ''' <summary>
    ''' True only for keys above 10000: key 10001 gives True and key 10000 gives False.
    ''' </summary>
    Public ReadOnly Property IskW() As Boolean
        Get
            Return Me._key > 10000
        End Get
    End Property
#End Region

    Public ReadOnly Property CoolCapacity() As Decimal
        Get
            Return Me._coolCapacity
        End Get
    End Property
    Public ReadOnly Property Order() As Integer
        Get
            Return Me._order
        End Get
    End Property
    Public Sub New(ByVal ownerCollection As FixedBranches, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
        Me._divisionkeys = New List(Of Integer)
    End Sub
    ''' <summary>
    ''' Reads every column through the FixedDatas helpers, passing a default as the last argument,
    ''' and then sets the item text from Model.
    ''' </summary>
    Public Overloads Sub ReadFieldXML(ByRef dt As System.Data.DataTable, ByVal dr As System.Data.DataRow)
        Me._ouconnect = FixedDatas.ReadFixedDataBoolean(dt, dr, "ouconnect", False)
        Me._is3way = FixedDatas.ReadFixedDataBoolean(dt, dr, "is3way", False)
        Me._capacityHP = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityHP", 0)
        Me._typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        Me._model = FixedDatas.ReadFixedDataString(dt, dr, "Model", "")
        Me._hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        Me._descriptionTextID = FixedDatas.ReadFixedDataInteger(dt, dr, "DescriptionTextID", 0)
        Me._description = FixedDatas.ReadFixedDataString(dt, dr, "Description", "")
        Me._coolCapacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolCapacity", 0)
        Me._order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)


        Me._text = Me.Model
        ' Clearing first makes a repeated read replace the list instead of appending to it.
        Me._divisionkeys.Clear()
        ' The column holds comma-separated integers, and segments that fail to parse are dropped:
        ' "3,x,7" gives [3, 7], and an empty column gives an empty list.
        For Each seg As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "DivisionKeys", ""), ",")
            Dim key As Integer = 0
            If Integer.TryParse(seg, key) Then
                Me._divisionkeys.Add(CInt(seg))
            End If
        Next
    End Sub

#Region "Language Support"
    ''' <summary>
    ''' Looks the translation up by DescriptionTextID. With no dictionary or no matching entry, the
    ''' description read from the row is kept.
    ''' </summary>
    Public Sub SetLanguageText(ByVal lang As GlobalModule.LanguageKeys)
        If FixedDatas.Text_Dictionary Is Nothing Then Return
        If FixedDatas.Text_Dictionary.ContainsKey(Me._descriptionTextID) Then
            Me._description = FixedDatas.Text_Dictionary(Me._descriptionTextID).Text(lang)
        End If
    End Sub
#End Region
End Class
#End Region

Public Class FixedBranches
    Inherits DataFixedKeyCollectionBase(Of FixedBranches, Integer, FixedBranch)
    Private Const _xmlDataSetName As String = "05_Branches"
    Private Const _xmlTableName As String = "Branches"
    Private Const _xmlTableNamekW As String = "Branches_kW"
    Public Sub New(ByVal xmlDataSets As List(Of System.Data.DataSet))
        ' Data set names are compared case-insensitively, and when no set matches, the collection
        ' stays empty.
        Dim ds As System.Data.DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper)
        If ds Is Nothing Then Exit Sub

        ' Each table is optional. Rows of both tables go into the same collection, with the
        ' Branches table read first.
        If ds.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = ds.Tables(_xmlTableName)
            For Each dr In dt.Rows
                ' Add creates the item for the row's Key, and the row then fills that item's
                ' fields.
                Me.Add(dr.Item("Key")).ReadFieldXML(dt, dr)
            Next
        End If

        If ds.Tables.Contains(_xmlTableNamekW) Then
            Dim dt As DataTable = ds.Tables(_xmlTableNamekW)
            For Each dr In dt.Rows
                Me.Add(dr.Item("Key")).ReadFieldXML(dt, dr)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Builds each item for this collection when the base class needs one for a key.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedBranch(Me, key)
    End Function
End Class
