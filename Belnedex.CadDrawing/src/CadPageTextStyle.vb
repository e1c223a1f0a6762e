' Mirrors the drawing's text style table as CadPageTextStyle objects that each hold a style's name
' and font. CadPageTextStyleSelecter.Load reads every record of the table into Items. Callers edit
' Name, then call Update, which writes changed names back through one shared transaction.
' CreateItem adds a new record to the table and returns a wrapper read back from it by its new id.
' NameOf looks only through the loaded Items.
Option Compare Text
Imports Teigha.DatabaseServices
Imports Teigha.GraphicsInterface

''' <summary>
''' Option Compare Text makes name comparisons here case-insensitive. A rename that changes only
''' letter case is never written, and NameOf ignores case.
''' </summary>
<Serializable>
Public Class CadPageTextStyle
    Inherits CadPageObjectBase
    '------------------------------
    Friend Const ANSI_CHARSET As Integer = 0
    Friend Const DEFAULT_CHARSET As Integer = 1
    Friend Const SYMBOL_CHARSET As Integer = 2
    ''' <summary>
    ''' CreateItem is the only shown code that uses one of these charset constants, and it uses this
    ''' one for every new style's font.
    ''' </summary>
    Friend Const SHIFTJIS_CHARSET As Integer = 128
    Friend Const OEM_CHARSET As Integer = 255
    '------------------------------
    Private _name As String = Nothing
    ''' <summary>
    ''' The font is not serialized, so a deserialized copy does not carry it.
    ''' </summary>
    <NonSerialized>
    Private _cadFont As New FontDescriptor
    '-----------------------
    Public Sub New()
        ' Nothing becomes a null ObjectId, so no record is read and Name stays Nothing.
        Me.New(Nothing)
    End Sub
    ''' <summary>
    ''' A null id, or a record that is not a text style, leaves Name as Nothing and the font as a
    ''' fresh FontDescriptor. The record is opened directly, not through a CadPageTransaction.
    ''' </summary>
    Friend Sub New(objectId As ObjectId)
        MyBase.New(objectId)
        If Not objectId.IsNull Then
            Using obj As DBObject = objectId.GetObject(OpenMode.ForRead)
                Dim style As TextStyleTableRecord = TryCast(obj, TextStyleTableRecord)
                If style IsNot Nothing Then
                    _name = style.Name
                    _cadFont = style.Font
                End If
            End Using
        End If
    End Sub
    '------------------------
    Private _isDisposed As Boolean = False
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not _isDisposed Then
            MyBase.Dispose(disposing)
            '------------------------------
            _isDisposed = True
        End If
    End Sub
    '------------------------
    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property
    ''' <summary>
    ''' The font is read from the record only here in the constructor. Update never writes it back,
    ''' so setting CadFont does not change the database.
    ''' </summary>
    Friend Property CadFont As FontDescriptor
        Get
            Return _cadFont
        End Get
        Set(value As FontDescriptor)
            _cadFont = value
        End Set
    End Property
    '------------------------
    Public Overrides Sub Update(ta As CadPageTransaction)
        MyBase.Update(ta)
        If Not _objectId.IsNull Then
            Using obj As DBObject = ta.Ta.GetObject(_objectId, OpenMode.ForWrite)
                Dim mstyle As TextStyleTableRecord = TryCast(obj, TextStyleTableRecord)
                ' Only the name is written back. A record that did not open as writable is skipped
                ' silently.
                If mstyle IsNot Nothing AndAlso mstyle.IsWriteEnabled Then
                    If mstyle.Name <> Name Then mstyle.Name = Name
                End If
            End Using
        End If
    End Sub
End Class
'========================================
Public Class CadPageTextStyleSelecter
    Inherits CadPageObjectSelecterBase(Of CadPageTextStyle)
    '------------------------------
    Public Sub New(pageData As CadPageData)
        MyBase.New(pageData)
    End Sub
    Public Overrides Sub Load()
        MyBase.Load()
        If PageData.Database IsNot Nothing Then
            ' The table is opened straight from its ObjectId rather than through a
            ' CadPageTransaction, as in the constructor.
            Using obj As DBObject = PageData.Database.TextStyleTableId.GetObject(OpenMode.ForRead)
                Dim styleTable As TextStyleTable = TryCast(obj, TextStyleTable)
                If styleTable IsNot Nothing Then
                    For Each id As ObjectId In styleTable
                        Items.Add(New CadPageTextStyle(id))
                    Next
                End If
            End Using
        End If
    End Sub
    ''' <summary>
    ''' A transaction passed in is used but left for the caller to commit. Without one, a
    ''' transaction is created here and committed.
    ''' </summary>
    Public Overrides Sub Update(taCreated As CadPageTransaction)
        Dim ta As CadPageTransaction = taCreated
        If ta Is Nothing Then ta = PageData.CreateTransaction()
        Try
            For Each statusItem As CadPageTextStyle In Items
                statusItem.Update(ta)
            Next
        Catch
            ' Disposing the transaction without a commit aborts it, which undoes the renames
            ' already made by earlier items in this loop. A transaction passed in by the caller is
            ' not disposed here, and the exception still propagates.
            If taCreated Is Nothing Then ta.Ta.Dispose()
            Throw
        End Try
        If taCreated Is Nothing Then PageData.CommitTransaction(ta)
    End Sub
    ''' <summary>
    ''' font must not be Nothing. The charset is always SHIFTJIS_CHARSET, whatever the font. The
    ''' new style is returned but not added to Items.
    ''' </summary>
    Friend Function CreateItem(taCreated As CadPageTransaction, styleName As String, font As Drawing.Font) As CadPageTextStyle
        Dim rtnItem As CadPageTextStyle = Nothing
        Dim ta As CadPageTransaction = taCreated
        If ta Is Nothing Then ta = PageData.CreateTransaction()
        Try
            Using obj As DBObject = ta.Ta.GetObject(PageData.Database.TextStyleTableId, OpenMode.ForWrite, False)
                Dim styleTable As TextStyleTable = TryCast(obj, TextStyleTable)
                If styleTable IsNot Nothing Then
                    Dim pd As New TextStyleTableRecord
                    ' Only the name, bold and italic flags come from the Drawing.Font. Its size
                    ' and other settings are not used for the style.
                    Dim font2 As New FontDescriptor(font.Name, font.Bold, font.Italic, CadPageTextStyle.SHIFTJIS_CHARSET, 50)
                    Dim id As ObjectId
                    Try
                        pd.Name = styleName
                        pd.Font = font2

                        id = styleTable.Add(pd)
                    Finally
                        ' The temporary record is disposed whether or not Add succeeds. If Add
                        ' throws, the exception reaches the outer Catch, and no wrapper is
                        ' created.
                        pd.Dispose()
                    End Try
                    ' The wrapper reads the name and font back from the record that was just
                    ' added, so it reflects what the table stored.
                    rtnItem = New CadPageTextStyle(id)
                End If
            End Using
        Catch
            If taCreated Is Nothing Then ta.Ta.Dispose()
            Throw
        End Try
        If taCreated Is Nothing Then PageData.CommitTransaction(ta)
        Return rtnItem
    End Function
    '--------------------------
    Public Function [NameOf](name As String) As CadPageTextStyle
        Dim rtnItem As CadPageTextStyle = Nothing
        For Each item As CadPageTextStyle In Items
            ' The search stops at the first match and returns Nothing if there is none. A style
            ' made by CreateItem is found only after it is added to Items or after Load runs
            ' again.
            If item.Name = name Then
                rtnItem = item
                Exit For
            End If
        Next
        Return rtnItem
    End Function
End Class
