''' <summary>
''' One limit row of a system check table, holding ten slots where Condi n, Limit n and Desc n
''' belong together. The owning collection keys it as SystemCheckTableKey * 10000 + ItemNo.
''' </summary>
<Serializable()> _
Public Class FixedLimitValue
    Inherits DataFixedKeyObjectItemBase(Of FixedLimitValues, Integer, FixedLimitValue)

    ''' <summary>
    ''' Holds the same column value that the collection multiplies by 10000 to build the key. For
    ''' example, key 30012 comes from table 3, and 30012 \ 10000 gives back 3 only while ItemNo
    ''' stays below 10000.
    ''' </summary>
    Protected _systemCheckTableKey As Integer = 0
    ''' <summary>
    ''' Serves twice: as the low part of the collection key, and as the lookup key into
    ''' FixedDatas.ErrorCheckItems in ReLinkRelation, where 0 stands for no check item.
    ''' </summary>
    Protected _itemNo As Integer = 0
    ''' <summary>
    ''' Nothing until ReLinkRelation resolves ItemNo against FixedDatas.ErrorCheckItems.
    ''' </summary>
    Protected _errorCheckItem As FixedErrorCheckItem = Nothing

    ''' <summary>
    ''' Stored from the same Order column that the XML constructor sorts on within each
    ''' SystemCheckTableKey. Here it is only kept and returned, and sorting happens on the table
    ''' before items are created.
    ''' </summary>
    Protected _order As Integer = 0
    ''' <summary>
    ''' Condi and Limit slots default to 0 both before reading and when a row gives no value, so a
    ''' zero condition or limit cannot be told apart from an empty slot.
    ''' </summary>
    Protected _condi1 As Decimal = 0
    Protected _limit1 As Decimal = 0
    ''' <summary>
    ''' Before ReadFieldXML each description is "0". After it, a missing Desc column gives ""
    ''' instead, so both values can appear.
    ''' </summary>
    Protected _desc1 As String = CStr(0)
    Protected _condi2 As Decimal = 0
    Protected _limit2 As Decimal = 0
    Protected _desc2 As String = CStr(0)
    Protected _condi3 As Decimal = 0
    Protected _limit3 As Decimal = 0
    Protected _desc3 As String = CStr(0)
    Protected _condi4 As Decimal = 0
    Protected _limit4 As Decimal = 0
    Protected _desc4 As String = CStr(0)
    Protected _condi5 As Decimal = 0
    Protected _limit5 As Decimal = 0
    Protected _desc5 As String = CStr(0)
    Protected _condi6 As Decimal = 0
    Protected _limit6 As Decimal = 0
    Protected _desc6 As String = CStr(0)
    Protected _condi7 As Decimal = 0
    Protected _limit7 As Decimal = 0
    Protected _desc7 As String = CStr(0)
    Protected _condi8 As Decimal = 0
    Protected _limit8 As Decimal = 0
    Protected _desc8 As String = CStr(0)
    Protected _condi9 As Decimal = 0
    Protected _limit9 As Decimal = 0
    Protected _desc9 As String = CStr(0)
    Protected _condi10 As Decimal = 0
    Protected _limit10 As Decimal = 0
    Protected _desc10 As String = CStr(0)

    ''' <summary>
    ''' Forms the high part of the collection key together with ItemNo.
    ''' </summary>
    Public ReadOnly Property SystemCheckTableKey() As Integer
        Get
            Return _systemCheckTableKey
        End Get
    End Property
    ''' <summary>
    ''' Also the low four digits of the collection key, so it must stay below 10000.
    ''' </summary>
    Public ReadOnly Property ItemNo() As Integer
        Get
            Return _itemNo
        End Get
    End Property
    ''' <summary>
    ''' Nothing when ItemNo is 0 or not found, or when ReLinkRelation has not run since the last
    ''' ReadFieldXML. Callers must test for Nothing before using it.
    ''' </summary>
    Public ReadOnly Property ErrorCheckItem() As FixedErrorCheckItem
        Get
            Return _errorCheckItem
        End Get
    End Property
    Public ReadOnly Property [Order]() As Integer
        Get
            Return _order
        End Get
    End Property
    ''' <summary>
    ''' Slot 1 of ten. The same Condi, Limit, Desc pattern repeats up to slot 10.
    ''' </summary>
    Public ReadOnly Property Condi1() As Decimal
        Get
            Return _condi1
        End Get
    End Property
    Public ReadOnly Property Limit1() As Decimal
        Get
            Return _limit1
        End Get
    End Property
    Public ReadOnly Property Desc1() As String
        Get
            Return _desc1
        End Get
    End Property
    Public ReadOnly Property Condi2() As Decimal
        Get
            Return _condi2
        End Get
    End Property
    Public ReadOnly Property Limit2() As Decimal
        Get
            Return _limit2
        End Get
    End Property
    Public ReadOnly Property Desc2() As String
        Get
            Return _desc2
        End Get
    End Property
    Public ReadOnly Property Condi3() As Decimal
        Get
            Return _condi3
        End Get
    End Property
    Public ReadOnly Property Limit3() As Decimal
        Get
            Return _limit3
        End Get
    End Property
    Public ReadOnly Property Desc3() As String
        Get
            Return _desc3
        End Get
    End Property
    Public ReadOnly Property Condi4() As Decimal
        Get
            Return _condi4
        End Get
    End Property
    Public ReadOnly Property Limit4() As Decimal
        Get
            Return _limit4
        End Get
    End Property
    Public ReadOnly Property Desc4() As String
        Get
            Return _desc4
        End Get
    End Property
    Public ReadOnly Property Condi5() As Decimal
        Get
            Return _condi5
        End Get
    End Property
    Public ReadOnly Property Limit5() As Decimal
        Get
            Return _limit5
        End Get
    End Property
    Public ReadOnly Property Desc5() As String
        Get
            Return _desc5
        End Get
    End Property
    Public ReadOnly Property Condi6() As Decimal
        Get
            Return _condi6
        End Get
    End Property
    Public ReadOnly Property Limit6() As Decimal
        Get
            Return _limit6
        End Get
    End Property
    Public ReadOnly Property Desc6() As String
        Get
            Return _desc6
        End Get
    End Property
    Public ReadOnly Property Condi7() As Decimal
        Get
            Return _condi7
        End Get
    End Property
    Public ReadOnly Property Limit7() As Decimal
        Get
            Return _limit7
        End Get
    End Property
    Public ReadOnly Property Desc7() As String
        Get
            Return _desc7
        End Get
    End Property
    Public ReadOnly Property Condi8() As Decimal
        Get
            Return _condi8
        End Get
    End Property
    Public ReadOnly Property Limit8() As Decimal
        Get
            Return _limit8
        End Get
    End Property
    Public ReadOnly Property Desc8() As String
        Get
            Return _desc8
        End Get
    End Property
    Public ReadOnly Property Condi9() As Decimal
        Get
            Return _condi9
        End Get
    End Property
    Public ReadOnly Property Limit9() As Decimal
        Get
            Return _limit9
        End Get
    End Property
    Public ReadOnly Property Desc9() As String
        Get
            Return _desc9
        End Get
    End Property
    ''' <summary>
    ''' Slot 10 is the last one. ReadFieldXML reads no Condi, Limit or Desc column past 10, so any
    ''' further numbered columns in the data are ignored.
    ''' </summary>
    Public ReadOnly Property Condi10() As Decimal
        Get
            Return _condi10
        End Get
    End Property
    Public ReadOnly Property Limit10() As Decimal
        Get
            Return _limit10
        End Get
    End Property
    Public ReadOnly Property Desc10() As String
        Get
            Return _desc10
        End Get
    End Property

    ''' <summary>
    ''' Ctor
    ''' </summary>
    ''' <param name="ownerCollection"></param>
    ''' <param name="key"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ownerCollection As FixedLimitValues, ByVal key As Integer)
        ' The key comes from the collection as SystemCheckTableKey * 10000 + ItemNo. Every field
        ' keeps its default until ReadFieldXML runs, so SystemCheckTableKey and ItemNo read 0 and
        ' each Desc reads "0" before then.
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Overwrites every field from one row but never changes the base key. Rereading with a row
    ''' whose SystemCheckTableKey or ItemNo differ leaves the properties out of step with the key
    ''' this item is stored under.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        _systemCheckTableKey = FixedDatas.ReadFixedDataInteger(dt, dr, "SystemCheckTableKey", 0)
        _itemNo = FixedDatas.ReadFixedDataInteger(dt, dr, "ItemNo", 0)
        ' Reset so that rereading a row drops a link made for the previous ItemNo.
        ' ReLinkRelation must run again afterwards.
        _errorCheckItem = Nothing

        ' Order is read but not used inside this class. Iteration order comes from the
        ' collection's sorted insertion, not from this field.
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        ' All ten slots are read for every row. Unused slots end with 0, 0 and "".
        _condi1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Condi1", 0)
        _limit1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Limit1", 0)
        ' Description strings take "" as their fallback, unlike the "0" field initializer, so the
        ' value after reading depends on the row and not on the initializer.
        _desc1 = FixedDatas.ReadFixedDataString(dt, dr, "Desc1", "")
        _condi2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Condi2", 0)
        _limit2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Limit2", 0)
        _desc2 = FixedDatas.ReadFixedDataString(dt, dr, "Desc2", "")
        _condi3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Condi3", 0)
        _limit3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Limit3", 0)
        _desc3 = FixedDatas.ReadFixedDataString(dt, dr, "Desc3", "")
        _condi4 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Condi4", 0)
        _limit4 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Limit4", 0)
        _desc4 = FixedDatas.ReadFixedDataString(dt, dr, "Desc4", "")
        _condi5 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Condi5", 0)
        _limit5 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Limit5", 0)
        _desc5 = FixedDatas.ReadFixedDataString(dt, dr, "Desc5", "")
        _condi6 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Condi6", 0)
        _limit6 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Limit6", 0)
        _desc6 = FixedDatas.ReadFixedDataString(dt, dr, "Desc6", "")
        _condi7 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Condi7", 0)
        _limit7 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Limit7", 0)
        _desc7 = FixedDatas.ReadFixedDataString(dt, dr, "Desc7", "")
        _condi8 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Condi8", 0)
        _limit8 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Limit8", 0)
        _desc8 = FixedDatas.ReadFixedDataString(dt, dr, "Desc8", "")
        _condi9 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Condi9", 0)
        _limit9 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Limit9", 0)
        _desc9 = FixedDatas.ReadFixedDataString(dt, dr, "Desc9", "")
        _condi10 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Condi10", 0)
        _limit10 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Limit10", 0)
        ' This is the final assignment, so after the call all thirty slot fields reflect the
        ' current row and none keep values from an earlier read.
        _desc10 = FixedDatas.ReadFixedDataString(dt, dr, "Desc10", "")
    End Sub
    ''' <summary>
    ''' Has an empty body, so calling it changes no field and leaves the item exactly as it was.
    ''' </summary>
    Public Sub ReadFieldXML_OLD(ByRef dt As DataTable, ByVal dr As DataRow)
    End Sub
    ''' <summary>
    ''' Must run after FixedDatas.ErrorCheckItems is filled and again after any ReadFieldXML. It
    ''' only assigns on success and never clears, so a failed lookup keeps whatever link is already
    ''' there.
    ''' </summary>
    Public Sub ReLinkRelation()
        ' ItemNo 0 means there is no check item. An ItemNo that is not found leaves Nothing,
        ' as does calling this before FixedDatas.ErrorCheckItems is loaded.
        If _itemNo <> 0 AndAlso FixedDatas.ErrorCheckItems.Contains(_itemNo) Then
            ' The lookup uses ItemNo alone, not the full key, so rows from different check tables
            ' with the same ItemNo link the same item. For example, keys 30012 and 40012 both
            ' resolve item 12.
            _errorCheckItem = FixedDatas.ErrorCheckItems(_itemNo)
        End If
    End Sub
End Class
