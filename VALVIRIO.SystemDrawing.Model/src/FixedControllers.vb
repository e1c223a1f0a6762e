' Reads controller and accessory catalog rows from an OLE DB table into keyed collections of
' controller items. Each item fills its own fields from the current reader row through ReadField.
' FixedControllers keeps rows whose Category is 3 or 7 and adds them by key in reader order.
' FixedAccessories keeps rows of one given category, or every row for None, and adds them sorted
' by category and then Order. RefreshSetModelRelations must run after loading so each item's
' SetKeys text can resolve to items of the same collection.
Imports System.Data.OleDb

<Serializable()> _
Public Class FixedControllerBase
    Inherits DataFixedKeyObjectItemBase(Of FixedControllersBase, Integer, FixedControllerBase)

    Public Order As Integer = 0                     '順番
    Public Name As String = ""
    Public ModelName As String = ""
    Public IsOldProducts As Boolean = False         '旧商品
    Public Category As ControllerCategoryKeys = ControllerCategoryKeys.None
    Public Type As ControllerTypeKeys = ControllerTypeKeys.None
    Public ImageKey As String = ""
    Public SetKeys As String = ""
    ''' <summary>
    ''' Created empty by the constructor and filled only by RefreshSetModelRelations, from SetKeys.
    ''' </summary>
    Public SetItems As List(Of FixedControllerBase) = Nothing
    Public UnSelectable As Boolean = False                  ' 追加 2010/02/01 選択できない場合
    Public GroupKey As Integer = 0                          ' 追加 2010/02/22
    Public IsTCCLink As Boolean = False                 ' TCC-LINKのコントローラーの場合

    Public IsController As Boolean = False                  'コントローラーではなく、シードリンクあるいはインターフェース
    Public IsOnlyCenter As Boolean = False                  'セントラルコントローラーであって、ADAPTER接続はできない
    Public MaxCount As Integer = 1

    ''' <summary>
    ''' Stays Nothing when the NoMatchControllers column is empty; NoMatchConTrollers then returns a
    ''' one-element array instead.
    ''' </summary>
    Private _nomatchCtrl() As String

    '***** 付属品 *****
    Public OutdoorUnitOptionKey As OutdoorUnitOptionKeys = OutdoorUnitOptionKeys.none
    Public IndoorUnitOptionKey As IndoorUnitOptionKeys = IndoorUnitOptionKeys.none

    Public TreeNodeKey As Integer = 0

    Public Sub New(ByVal ownerCollection As FixedControllersBase, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
        SetItems = New List(Of FixedControllerBase)
    End Sub

    Public Overridable Sub ReadField(ByVal dr As OleDbDataReader)
        ' _text is the base text that ToString uses, so it is set together with Name.
        _text = CStr(dr("Name"))
        Name = _text
        ModelName = CStr(dr("ModelName"))
        Category = CInt(dr("Category"))
        Type = CInt(dr("Type"))
        Order = CInt(dr("Order"))
        IsOldProducts = CBool(dr("IsOldProducts"))
        If dr("ImageKey") IsNot Nothing Then
            ImageKey = dr("ImageKey").ToString
        End If
        If dr("SetKeys") IsNot Nothing Then
            SetKeys = dr("SetKeys").ToString
        End If
        UnSelectable = CBool(dr("UnSelectable"))
        GroupKey = CInt(dr("GroupKey"))
        IsTCCLink = CBool(dr("IsTCCLink"))
        IsController = CBool(dr("IsController"))
        IsOnlyCenter = CBool(dr("IsOnlyCenter"))

        ' MaxCount never drops below 1: a stored 0, negative or 1 leaves 1, while 5 gives 5.
        MaxCount = 1
        Dim mx = ReadDBInteger(dr, "MaxCount")
        If mx > 1 Then
            MaxCount = mx
        End If

        Dim num As Integer
        If dr("UnitOptionKey") IsNot Nothing Then
            num = 0
            ' Only a positive integer is kept. For example, "12" on a 付属品_室外用 row sets
            ' OutdoorUnitOptionKey to 12. A non-numeric value or "0" leaves both option keys at
            ' none, and rows of other categories ignore the value.
            If Int32.TryParse(dr("UnitOptionKey").ToString, num) AndAlso num > 0 Then
                If Category = ControllerCategoryKeys.付属品_室外用 Then
                    OutdoorUnitOptionKey = CType(num, OutdoorUnitOptionKeys)
                ElseIf Category = ControllerCategoryKeys.付属品_室内用 Then
                    IndoorUnitOptionKey = CType(num, IndoorUnitOptionKeys)
                End If
            End If
        End If

        Dim s = dr("NoMatchControllers").ToString
        If s.Length > 0 Then
            ' Split on commas without trimming, so "4, 9" yields "4" and " 9".
            _nomatchCtrl = s.Split(","c)
        End If

        TreeNodeKey = ReadDBInteger(dr, "TreeNodeKey")
    End Sub

    Public ReadOnly Property NoMatchConTrollers() As String()
        Get
            If _nomatchCtrl Is Nothing Then
                _nomatchCtrl = {""}
            End If
            Return _nomatchCtrl
        End Get
    End Property

    ''' <summary>
    ''' Name "A" with ModelName "B" gives "A(B)"; an empty ModelName gives just "A".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s = _text
        If ModelName.Length > 0 Then
            s &= "(" & ModelName & ")"
        End If
        Return s
    End Function

End Class

Public MustInherit Class FixedControllersBase
    Inherits DataFixedKeyCollectionBase(Of FixedControllersBase, Integer, FixedControllerBase)

    Protected Sub New()
    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedControllerBase(Me, key)
    End Function

    ''' <summary>
    ''' Every child element must parse before Clear runs, so a failure leaves the current contents
    ''' in place. Items are added in ascending Order, and two children with the same Order make
    ''' SortedDictionary.Add throw.
    ''' </summary>
    Public Sub LoadXml(ByVal parent As Xml.XmlElement)
        Dim dct As New SortedDictionary(Of Integer, FixedControllerBase)
        Dim elmch As Xml.XmlElement
        Dim item As FixedControllerBase
        For Each elmch In parent.ChildNodes
            item = DirectCast(CreateItem(0), FixedControllerBase)
            item.LoadXml(elmch)
            dct.Add(item.Order, item)
        Next elmch
        Clear()
        For Each item In dct.Values
            Me.Add(item)
        Next item
    End Sub
End Class

Public Class FixedCentralizedController
    Inherits FixedControllerBase

    Public Sub New(ByVal ownerCollection As FixedControllersBase, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub
End Class

Public Class FixedECOSeamusController
    Inherits FixedCentralizedController

    Public Sub New(ByVal ownerCollection As FixedControllersBase, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub
End Class

Public Class FixedControllers
    Inherits FixedControllersBase
    Public Sub New(ByVal cn As OleDbConnection)
        ' ExecuteReader needs an open connection; the Using blocks close the reader and the
        ' command even when a row fails to read.
        Using cmd As New OleDbCommand("SELECT * FROM [コントローラ]", cn)
        Using dr As OleDbDataReader = cmd.ExecuteReader()

        While dr.Read
            If CInt(dr("Category")) = 3 OrElse CInt(dr("Category")) = 7 Then
                ' Add creates and registers the item under the row's Key, and ReadField then fills
                ' it in place.
                Dim item = Me.Add(CInt(dr("Key")))
                item.ReadField(dr)
            End If
        End While
        End Using
        End Using
    End Sub

    ''' <summary>
    ''' SetKeys "5,8" links items 5 and 8 when the collection holds them; absent keys are skipped
    ''' and non-numeric parts make CInt throw. The list is cleared first so repeated calls add no
    ''' duplicates.
    ''' </summary>
    Public Sub RefreshSetModelRelations()
        For Each item As FixedControllerBase In Me
            If item.SetKeys.Length > 0 Then
                Dim val() = item.SetKeys.Split(","c)
                item.SetItems.Clear()
                For Each s In val
                    Dim k = CInt(s)
                    If Me.Contains(k) Then
                        item.SetItems.Add(Me(k))
                    End If
                Next s
            End If
        Next item
    End Sub
End Class


Public Class FixedAccessories
    Inherits FixedControllersBase

    Public Sub New(ByVal cn As OleDbConnection, ByVal controllerTypeKey As ControllerCategoryKeys)
        Dim store As New SortedList(Of Integer, FixedControllerBase)

        '2009/10/19,20,21,23,26  引数によって取得データを振り分ける
        Dim item As FixedControllerBase
        Using cmd As New OleDbCommand("SELECT * FROM [コントローラ]", cn)
        Using dr As OleDbDataReader = cmd.ExecuteReader()

        While dr.Read
            ' Passing None disables the category filter and loads every row.
            If CInt(dr("Category")) = controllerTypeKey OrElse controllerTypeKey = ControllerCategoryKeys.None Then
                item = CType(Me.CreateItem(CInt(dr("Key"))), FixedControllerBase)
                item.ReadField(dr)

                ' The sort key puts category first: Category 2 with Order 15 gives 215. Two rows
                ' with the same key make SortedList.Add throw.
                store.Add(CInt(item.Category) * 100 + item.Order, item)
            End If
        End While
        End Using
        End Using
        ' Items join the collection only after the reader closes, in ascending sort key.
        For Each item In store.Values
            Me.Add(item)
        Next item
    End Sub

End Class
