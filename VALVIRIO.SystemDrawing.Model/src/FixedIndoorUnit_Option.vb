''' <summary>
''' Holds one indoor-unit option record, which ReadFieldXML fills from one DataTable row.
''' ReadFieldXML turns plain columns into fields and splits comma-separated key columns into lists
''' and dictionaries. The UseWithKeys and SystemDivisionKeys entries are stored as keys with Nothing
''' values, and ReLinkRelation later swaps in the matching objects. ReadFieldXML must therefore run
''' before ReLinkRelation, because _systemDivisions stays Nothing until it does. SpecificUse takes
''' priority over the separate IsTCCLink and IsLeakDetector columns, and SetLanguageText can later
''' replace the three display names with localized text.
''' </summary>
<Serializable()> Public Class FixedIndoorUnit_Option
    Inherits DataFixedKeyObjectItemBase(Of FixedIndoorUnit_Options, Integer, FixedIndoorUnit_Option)

    ''' <summary>CategoryKey (CategoriesEnum: 1 Panel)</summary>
    Public Enum IduOptionCategoryKeys
        ''' <summary>
        ''' VB numbers the unassigned members upward from here, so FilterBox is 2 and KuchikomiBox
        ''' is 3.
        ''' </summary>
        CeilingPanel = 1
        FilterBox
        KuchikomiBox
    End Enum

    Public Enum Categories
        ''' <summary>
        ''' As the first member with no explicit value, this is 0.
        ''' </summary>
        R410_AdditionalCharge
    End Enum

    Protected _categoryKey As Integer = 0
    Protected _order As Integer = 0
    Protected _textID As Integer = 0
    Protected _name As String = ""
    Protected _typeName As String = ""
    Protected _modelNumber As String = ""
    Protected _hideFlag As Boolean

    Protected _descriptionID As Integer = 0
    Protected _descriptionName As String = ""
    Protected _notesID As Integer = 0
    Protected _notesName As String = ""
    ''' <summary>
    ''' Keys come from the UseWithKeys column with Nothing as the value; ReLinkRelation fills in the
    ''' objects, and a key that is 0 or not in the collection keeps Nothing.
    ''' </summary>
    Protected _useWithOptions As New Dictionary(Of Integer, FixedIndoorUnit_Option)

    Protected _exclusionGroup As Integer = 0
    Protected _exclusionCount As Integer = 0
    '20181220
    Protected _combinedProducts As New List(Of ProductEnum)
    Protected _combinedRegions As New List(Of SecondRegionKeys)

    Protected _isTCCLink As Boolean = False
    Protected _ageNumber As AgeNumber = AgeNumber.TypeOld_1
    Protected _isLeakDetector As Boolean = False
    ''' <summary>
    ''' Stays -1 unless the CombinedGas column holds a nonzero integer.
    ''' </summary>
    Protected _combinedGas As Integer = -1
    ''' <summary>
    ''' When this is anything other than none, it decides IsTCCLink and IsLeakDetector and the
    ''' boolean columns are ignored.
    ''' </summary>
    Protected _specificUse As IuOp_Specifics = IuOp_Specifics.none

    'まだLeakDetectorのみの判定（BLG用）
    Protected _limitedRemocons As New List(Of Integer)       ' リモコンで使用制限がある場合はKeyを追加（名称の末尾に"(*)"を付与する事）
    ''' <summary>
    ''' Has no initial instance; ReadFieldXML creates a new dictionary on every call, and
    ''' ReLinkRelation then fills its values.
    ''' </summary>
    Protected _systemDivisions As Dictionary(Of Integer, Object)


    Public ReadOnly Property CategoryKey() As Integer
        Get
            Return _categoryKey
        End Get
    End Property
    Public ReadOnly Property [Order]() As Integer
        Get
            Return _order
        End Get
    End Property
    Public ReadOnly Property TextID() As Integer
        Get
            Return _textID
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property
    Public ReadOnly Property TypeName() As String
        Get
            Return _typeName
        End Get
    End Property
    Public ReadOnly Property ModelNumber() As String
        Get
            Return _modelNumber
        End Get
    End Property
    Public ReadOnly Property HideFlag() As Boolean
        Get
            Return _hideFlag
        End Get
    End Property

    ''' <summary>
    ''' 単価テーブルドロップダウン用ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DescriptionID() As Integer
        Get
            Return _descriptionID
        End Get
    End Property

    ''' <summary>
    ''' 単価テーブルドロップダウン用ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DescriptionName() As String
        Get
            Return _descriptionName
        End Get
    End Property

    ''' <summary>
    ''' 単価テーブルドロップダウン用ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NotesID() As Integer
        Get
            Return _notesID
        End Get
    End Property

    ''' <summary>
    ''' 単価テーブルドロップダウン用ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NotesName() As String
        Get
            Return _notesName
        End Get
    End Property
    ''' <summary>
    ''' Returns the live dictionary, so changes a caller makes to it alter this record.
    ''' </summary>
    Public ReadOnly Property UseWithOptions() As Dictionary(Of Integer, FixedIndoorUnit_Option)
        Get
            Return _useWithOptions
        End Get
    End Property
    Public ReadOnly Property ExclusionGroup() As Integer
        Get
            Return _exclusionGroup
        End Get
    End Property
    Public ReadOnly Property ExclusionCount() As Integer
        Get
            Return _exclusionCount
        End Get
    End Property
    ''' <summary>
    ''' IsTCCLink設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsTCCLink() As Boolean
        Get
            ' Example: with SpecificUse TCC_LinkIF the result is True whatever the IsTCCLink
            ' column said; with SpecificUse LeakDetector it is False even if the column was True.
            If _specificUse = IuOp_Specifics.none Then
                Return _isTCCLink
            Else
                Return _specificUse = IuOp_Specifics.TCC_LinkIF
            End If
        End Get
    End Property
    Public ReadOnly Property AgeNumber() As AgeNumber
        Get
            Return _ageNumber
        End Get
    End Property
    ''' <summary>
    ''' リーク検知 設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsLeakDetector() As Boolean
        Get
            ' Only LeakDetector and LeakDetectorViaIF count here; LeakDetectorInterface gives
            ' False and is reported by IsLeakDetectorInterface instead.
            If _specificUse = IuOp_Specifics.none Then Return _isLeakDetector
            Return _specificUse = IuOp_Specifics.LeakDetector OrElse _specificUse = IuOp_Specifics.LeakDetectorViaIF
        End Get
    End Property


    Public ReadOnly Property CombiedGas() As RefrigerantTypeKeys
        Get
            ' Casts the raw value, so a record with no gas given yields -1 as a
            ' RefrigerantTypeKeys.
            Return CType(_combinedGas, RefrigerantTypeKeys)
        End Get
    End Property

    Public ReadOnly Property SpecificUse() As IuOp_Specifics
        Get
            Return _specificUse
        End Get
    End Property
    ''' <summary>
    ''' バッテリーキット設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsBatteryKit() As Boolean
        Get
            Return Me._specificUse = IuOp_Specifics.BatteryKit
        End Get
    End Property

    ''' <summary>
    ''' リーク検知器インターフェース設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsLeakDetectorInterface() As Boolean
        Get
            Return Me._specificUse = IuOp_Specifics.LeakDetectorInterface
        End Get
    End Property

    ''' <summary>
    ''' Holds only keys that were found in FixedDatas.RemoteControllers when ReadFieldXML ran.
    ''' </summary>
    Public ReadOnly Property LimitedRemocons() As List(Of Integer)
        Get
            Return _limitedRemocons
        End Get
    End Property
    Public ReadOnly Property SystemDivisions() As Dictionary(Of Integer, Object)
        Get
            Return _systemDivisions
        End Get
    End Property

    Public Sub New(ByVal ownerCollection As FixedIndoorUnit_Options, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' The lists are cleared and _systemDivisions is recreated before they are refilled, so reading
    ''' again does not pile up entries.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        Me._categoryKey = FixedDatas.ReadFixedDataInteger(dt, dr, "CategoryKey", 0)
        Me._order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        Me._textID = FixedDatas.ReadFixedDataInteger(dt, dr, "TextID", 0)          ' TextID_OutdoorUnit
        Me._name = FixedDatas.ReadFixedDataString(dt, dr, "Name", "")
        Me._typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        Me._modelNumber = FixedDatas.ReadFixedDataString(dt, dr, "ModelNumber", "")
        Me._hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        ' If the column is absent, _ageNumber keeps its previous value, which starts as TypeOld_1.
        If dt.Columns.Contains("AgeNumber") Then
            Me._ageNumber = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "AgeNumber", 0), AgeNumber)
        End If

        Me._descriptionID = FixedDatas.ReadFixedDataInteger(dt, dr, "DescriptionID", 0)
        Me._descriptionName = FixedDatas.ReadFixedDataString(dt, dr, "DescriptionName", "")
        Me._notesID = FixedDatas.ReadFixedDataInteger(dt, dr, "NotesID", 0)
        Me._notesName = FixedDatas.ReadFixedDataString(dt, dr, "NotesName", "")

        Dim key As Integer = _key

        Me._isTCCLink = FixedDatas.ReadFixedDataBoolean(dt, dr, "IsTCCLink", False)
        Me._useWithOptions.Clear()
        Dim useWithOptionKeys As String = FixedDatas.ReadFixedDataString(dt, dr, "UseWithKeys", "")
        If useWithOptionKeys <> "" Then
            Dim options() As String = useWithOptionKeys.Split(","c)
            For Each opKey As String In options
                ' "3,5" gives keys 3 and 5. Empty pieces, as in "3,,5", fail IsNumeric and are
                ' skipped. A repeated key such as "3,3" makes Dictionary.Add throw
                ' ArgumentException.
                If IsNumeric(opKey) Then _useWithOptions.Add(Integer.Parse(opKey), Nothing)
            Next
        End If
        Me._exclusionGroup = FixedDatas.ReadFixedDataInteger(dt, dr, "ExclusionGroup", 0)
        Me._exclusionCount = FixedDatas.ReadFixedDataInteger(dt, dr, "ExclusionCount", 0)

        Me._combinedProducts.Clear()
        Dim cbpStr As String = FixedDatas.ReadFixedDataString(dt, dr, "CombinedProducts", "")
        If cbpStr <> "" Then
            Dim strs As String() = cbpStr.Split(","c)
            For Each str As String In strs
                Dim iVal As Integer = 0
                ' Pieces that do not parse are dropped. Parsed values are cast to ProductEnum
                ' without checking that they are defined members, and duplicates are kept.
                If Integer.TryParse(str, iVal) Then
                    Me._combinedProducts.Add(CType(iVal, ProductEnum))
                End If
            Next
        End If
        Me._combinedRegions.Clear()
        Dim cbrStr As String = FixedDatas.ReadFixedDataString(dt, dr, "CombinedRegions", "")
        If cbrStr <> "" Then
            Dim strs As String() = cbrStr.Split(","c)
            For Each str As String In strs
                Dim iVal As Integer = 0
                If Integer.TryParse(str, iVal) Then
                    Me._combinedRegions.Add(CType(iVal, SecondRegionKeys))
                End If
            Next
        End If


        Me._isLeakDetector = FixedDatas.ReadFixedDataBoolean(dt, dr, "IsLeakDetector", False)
        Dim cbgStr As String = FixedDatas.ReadFixedDataString(dt, dr, "CombinedGas", "")
        If cbgStr <> "" Then
            Dim iVal As Integer = 0
            If Integer.TryParse(cbgStr, iVal) Then
                ' "0" and unparsable text leave _combinedGas unchanged (-1 on the first read), so
                ' 0 can never be stored; "2" stores 2.
                If iVal <> 0 Then
                    Me._combinedGas = iVal
                End If
            End If
        End If
        ' A missing value gives 0 cast to IuOp_Specifics.
        Me._specificUse = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "SpecificUse", 0), IuOp_Specifics)


        Me._limitedRemocons.Clear()
        Dim lrmStr As String = FixedDatas.ReadFixedDataString(dt, dr, "LimitedRemocons", "")
        If lrmStr <> "" Then
            Dim strs As String() = lrmStr.Split(","c)
            For Each str As String In strs
                Dim iVal As Integer = 0
                If Integer.TryParse(str, iVal) Then
                    ' A key not present in FixedDatas.RemoteControllers at this moment is dropped
                    ' silently.
                    If FixedDatas.RemoteControllers.Contains(iVal) Then Me._limitedRemocons.Add(iVal)
                End If
            Next
        End If

        Me._systemDivisions = New Dictionary(Of Integer, Object)
        Dim _systemDivisionColumnName As String = "SystemDivisionKeys"
        ' A missing column or a DBNull cell leaves the dictionary empty, not Nothing, so
        ' ReLinkRelation can still loop over it.
        If dt.Columns.Contains(_systemDivisionColumnName) AndAlso Not IsDBNull(dr(_systemDivisionColumnName)) Then
            Dim sdStr As String = FixedDatas.ReadFixedDataString(dt, dr, _systemDivisionColumnName, "")
            If sdStr <> "" Then
                Dim strs As String() = sdStr.Split(","c)
                For Each str As String In strs
                    Dim iVal As Integer = 0
                    If Integer.TryParse(str, iVal) Then
                        ' Values stay Nothing until ReLinkRelation; a repeated key makes Add throw
                        ' ArgumentException.
                        Me._systemDivisions.Add(iVal, Nothing)
                    End If
                Next
            End If
        End If
    End Sub
    Public Sub ReadFieldXML_OLD(ByRef dt As DataTable, ByVal dr As DataRow)
    End Sub
    ''' <summary>
    ''' The keys are copied with ToList before any value is replaced, so neither loop enumerates the
    ''' dictionary it is changing.
    ''' </summary>
    Public Sub ReLinkRelation(ByVal aIndoorUnit_Options As FixedIndoorUnit_Options)
        For Each key As Integer In _useWithOptions.Keys.ToList()
            ' Key 0 is skipped, and keys missing from the given collection keep a Nothing value
            ' that callers must allow for.
            If key <> 0 AndAlso aIndoorUnit_Options.Contains(key) Then
                _useWithOptions(key) = aIndoorUnit_Options.Item(key)
            End If
        Next
        ' Throws NullReferenceException if ReadFieldXML has not run yet, because _systemDivisions
        ' is only created there.
        For Each key As Integer In _systemDivisions.Keys.ToList()
            If FixedDatas.SystemDivisions.Contains(key) Then
                _systemDivisions(key) = FixedDatas.SystemDivisions(key)
            End If
        Next
    End Sub

    '20181220

    Public ReadOnly Property CombinedProducts() As List(Of ProductEnum)
        Get
            Return _combinedProducts
        End Get
    End Property
    Public ReadOnly Property CombinedRegions() As List(Of SecondRegionKeys)
        Get
            Return _combinedRegions
        End Get
    End Property

    ''' <summary>
    ''' パラメータの条件に適合するならTrue→隠蔽したい場合は逆転して使われる
    ''' </summary>
    ''' <param name="product"></param>
    ''' <param name="region"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckCombined(ByVal product As ProductEnum, ByVal region As SecondRegionKeys, ByVal systemDevisionKey As Integer, Optional ByVal withOutHide As Boolean = False) As Boolean
        ' Passes this record and every argument to FixedDatas.CheckCombined, which does the actual
        ' matching.
        Return FixedDatas.CheckCombined(Me, product, region, systemDevisionKey, withOutHide)
    End Function

    ''' <summary>
    ''' LeakDetector passes only when both flags are False. BatteryKit needs isEN378.
    ''' LeakDetectorInterface needs either flag. LeakDetectorViaIF always passes, and any other
    ''' SpecificUse fails. For example, with isEN378 True and isFSSV False, BatteryKit,
    ''' LeakDetectorInterface and LeakDetectorViaIF pass and LeakDetector fails.
    ''' </summary>
    Public Function CheckLeakDetectorOption(ByVal isEN378 As Boolean, Optional ByVal isFSSV As Boolean = False) As Boolean
        Select Case Me.SpecificUse
            Case IuOp_Specifics.LeakDetector
                If Not isFSSV AndAlso Not isEN378 Then
                    Return True
                End If
            Case IuOp_Specifics.BatteryKit
                If isEN378 Then
                    Return True
                End If
            Case IuOp_Specifics.LeakDetectorInterface
                If isFSSV Then
                    Return True
                ElseIf isEN378 Then
                    Return True
                End If
            Case IuOp_Specifics.LeakDetectorViaIF
                Return True
        End Select
        Return False
    End Function


#Region "ログ出力用文字列"
    ''' <summary>
    ''' Returns early when the dictionary is Nothing. Each name is replaced only if its ID is a
    ''' dictionary key; otherwise it keeps the text read from the row.
    ''' </summary>
    Public Sub SetLanguageText(ByVal lang As LanguageKeys)
        If FixedDatas.Text_Dictionary Is Nothing Then Return
        If FixedDatas.Text_Dictionary.ContainsKey(_textID) Then _name = FixedDatas.Text_Dictionary(_textID).Text(lang)
        If FixedDatas.Text_Dictionary.ContainsKey(_descriptionID) Then _descriptionName = FixedDatas.Text_Dictionary(_descriptionID).Text(lang)
        If FixedDatas.Text_Dictionary.ContainsKey(_notesID) Then _notesName = FixedDatas.Text_Dictionary(_notesID).Text(lang)
    End Sub
#End Region
    'リモコン処理（Excel連番制御の廃止の為のダミー宣言）
    Public Function IsJpCustomAccPanel(ts As TubingSystem) As Boolean
        ' Returns False for every tubing system.
        Return False
    End Function

End Class
