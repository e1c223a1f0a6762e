''' <summary>
''' 室外機Option固定値格納クラス
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class FixedOutdoorUnit_Option
    Inherits DataFixedKeyObjectItemBase(Of FixedOutdoorUnit_Options, Integer, FixedOutdoorUnit_Option)

    ''' <summary>
    ''' Each field starts at a default, and ReadFieldXML also falls back to these same defaults when
    ''' a column is absent or empty.
    ''' </summary>
    Protected _category As OuOptionCategory = OuOptionCategory.None
    ''' <summary>カテゴリ</summary>
    Public ReadOnly Property Category() As OuOptionCategory
        Get
            Return _category
        End Get
    End Property

    Protected _order As Integer = 0
    ''' <summary>Order</summary>
    Public ReadOnly Property Order() As Integer
        Get
            Return _order
        End Get
    End Property

    Protected _textID As Integer = 0
    ''' <summary>キャビネット部名称テキスト識別ID</summary>
    Public ReadOnly Property TextID() As Integer
        Get
            Return _textID
        End Get
    End Property

    Protected _name As String = ""
    ''' <summary>名称</summary>
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Protected _typeName As String = ""
    ''' <summary>機種名</summary>
    Public ReadOnly Property TypeName() As String
        Get
            Return _typeName
        End Get
    End Property

    Protected _modelNumber As String = ""
    ''' <summary>型式</summary>
    Public ReadOnly Property ModelNumber() As String
        Get
            Return _modelNumber
        End Get
    End Property

    Public ReadOnly Property ModelNumberAndName() As String
        Get
            ' Joins model number and name as "model (name)", e.g. "ABC" and "Unit" give "ABC
            ' (Unit)". It picks up any name later replaced by SetLanguageText.
            Return _modelNumber + " (" + _name + ")"
        End Get
    End Property

    Protected _hideFlag As Boolean = False
    ''' <summary>非表示フラグ</summary>
    Public ReadOnly Property HideFlag() As Boolean
        Get
            Return _hideFlag
        End Get
    End Property

    Protected _headerOnly As Boolean = False
    ''' <summary>単独選択可能フラグ</summary>
    Public ReadOnly Property HeaderOnly() As Boolean
        Get
            Return _headerOnly
        End Get
    End Property

    Protected _maxcount As Integer = 0
    ''' <summary>最大選択可能数</summary>
    Public ReadOnly Property Maxcount() As Integer
        Get
            Return _maxcount
        End Get
    End Property

    ''' <summary>
    ''' Both lists are created with the item and reused. ReadFieldXML clears and refills them rather
    ''' than replacing them.
    ''' </summary>
    Protected _combinedProducts As New List(Of ProductEnum)
    Protected _combinedRegions As New List(Of SecondRegionKeys)

    ''' <summary>
    ''' The owning collection and key are handed to the base class. The collection's CreateItem uses
    ''' this constructor.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As FixedOutdoorUnit_Options,
                   ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Copies one row's columns into the fields, each read with its own default. It also parses the
    ''' two comma-separated key lists.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, dr As DataRow)
        _category = CType(ReadFixedDataInteger(dt, dr, "Category", 0), OuOptionCategory)
        _order = ReadFixedDataInteger(dt, dr, "Order", 0)
        _textID = ReadFixedDataInteger(dt, dr, "TextID", 0)
        _name = ReadFixedDataString(dt, dr, "Name", "")
        _typeName = ReadFixedDataString(dt, dr, "TypeName", "")
        _modelNumber = ReadFixedDataString(dt, dr, "ModelNumber", "")
        _hideFlag = ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        _headerOnly = ReadFixedDataBoolean(dt, dr, "HeaderOnly", False)
        _maxcount = ReadFixedDataInteger(dt, dr, "Maxcount", 0)

        ' Clearing first means reading a row again replaces the previous product keys instead of
        ' appending to them.
        _combinedProducts.Clear()
        Dim productstr = ReadFixedDataString(dt, dr, "CombinedProducts", "")
        If productstr <> "" Then
            Dim productkeys = productstr.Split(","c)
            For Each kstr In productkeys
                Dim k As Integer = 0
                ' Entries that are not integers are dropped silently, so "1,x,3" yields products 1
                ' and 3. Integers are cast to the enum without checking that they are defined.
                If Integer.TryParse(kstr, k) = True Then
                    _combinedProducts.Add(CType(k, ProductEnum))
                End If
            Next
        End If

        ' Regions follow the same rules as products: the list is cleared, then filled only with
        ' entries that parse as integers.
        _combinedRegions.Clear()
        Dim regionstr = ReadFixedDataString(dt, dr, "CombinedRegions", "")
        If regionstr <> "" Then
            Dim regionkeys = regionstr.Split(","c)
            For Each kstr In regionkeys
                Dim k As Integer = 0
                If Integer.TryParse(kstr, k) = True Then
                    _combinedRegions.Add(CType(k, SecondRegionKeys))
                End If
            Next
        End If

    End Sub

    Public Sub ReadFieldXML_OLD(ByRef dt As DataTable, dr As DataRow)
    End Sub

    ''' <summary>
    ''' Returns the item's own list, not a copy, so changes made by a caller alter this item.
    ''' </summary>
    Public ReadOnly Property CombinedProducts As List(Of ProductEnum)
        Get
            Return _combinedProducts
        End Get
    End Property

    Public ReadOnly Property CombinedRegions As List(Of SecondRegionKeys)
        Get
            Return _combinedRegions
        End Get
    End Property

    Public Function CheckCombined(ByVal product As ProductEnum, ByVal region As SecondRegionKeys, Optional ByVal withOutHide As Boolean = False) As Boolean
        ' Passes this item, together with the product, region and hide option, to
        ' FixedDatas.CheckCombined, which decides the result.
        Return FixedDatas.CheckCombined(Me, product, region, withOutHide)
    End Function

    Public Sub SetLanguageText(ByVal lang As LanguageKeys)
        ' When there is no dictionary, or no entry for TextID, the current name is kept unchanged.
        If Text_Dictionary IsNot Nothing AndAlso Text_Dictionary.ContainsKey(_textID) Then
            _name = Text_Dictionary(_textID).Text(lang)
        End If
    End Sub
End Class
