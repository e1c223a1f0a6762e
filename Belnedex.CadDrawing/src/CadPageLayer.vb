' Wraps the layer records of a Teigha drawing database in editable objects and writes edits back.
' CadPageLayer reads a layer's name, off state and color when built from an ObjectId. It holds
' edits in its fields and pushes them to the record in Update, inside a given transaction.
' CadPageLayerSelecter fills its Items from the layer table in Load and runs Update over every
' item in one transaction. It also merges another selecter's items in Import, creates layer
' records, and unlocks and relocks layers. Option Compare Text makes each = and <> on strings here
' ignore letter case, which affects name lookup and the rename check.
Option Compare Text
Imports Teigha.Colors
Imports Belnedex.DrawingObjects.CadColor
Imports Teigha.DatabaseServices

<Serializable>
Public Class CadPageLayer
    Inherits CadPageObjectBase
    '------------------------------
    Private _name As String = Nothing
    Private _isOff As Boolean = False
    ''' <summary>
    ''' -1 marks that there is no palette index. Update sends the color as a palette index only when
    ''' this is 0 or more, and the Color setter keeps it in step with _color.
    ''' </summary>
    Private _colorIndex As ColorIndexes = -1
    Private _color As New Drawing.Color
    ''' <summary>
    ''' Only Update sets this flag, and it is true only when the last Update had to change the
    ''' record's off state.
    ''' </summary>
    Private _isOffChanged As Boolean = False
    '------------------------------
    Friend Sub New()
        ' Leaves every field at its default so that Import can fill it. The selecter's Import uses
        ' this for source layers that have no matching item.
        MyBase.New(Nothing)
    End Sub
    Friend Sub New(objectId As ObjectId)
        MyBase.New(objectId)
        ' A null id, or an object that is not a LayerTableRecord, leaves the defaults: Name is
        ' Nothing, IsOff is False, ColorIndex is -1 and Color is empty.
        If Not objectId.IsNull Then
            Using obj As DBObject = objectId.GetObject(OpenMode.ForRead)
                Dim layer As LayerTableRecord = TryCast(obj, LayerTableRecord)
                If layer IsNot Nothing Then
                    _name = layer.Name
                    _isOff = layer.IsOff
                    _colorIndex = GetColorIndex(layer.Color.ColorValue)
                    _color = layer.Color.ColorValue
                End If
            End Using
        End If
    End Sub
    '------------------------
    Private _isDisposed As Boolean = False
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Keeps a second call from reaching the base Dispose.
        If Not _isDisposed Then
            MyBase.Dispose(disposing)
            '------------------------------
            _isDisposed = True
        End If
    End Sub
    '------------------------
    Public Sub Import(sourceBase As CadPageObjectBase)
        ' Copies every field, including ObjectId and IsOffChanged, so this object then points at
        ' the same record as the source. A source of any other type is ignored.
        Dim sourceLayer As CadPageLayer = TryCast(sourceBase, CadPageLayer)
        If sourceLayer IsNot Nothing Then
            _objectId = sourceLayer._objectId
            _name = sourceLayer._name
            _isOff = sourceLayer._isOff
            _colorIndex = sourceLayer._colorIndex
            _color = sourceLayer._color
            _isOffChanged = sourceLayer._isOffChanged
        End If
    End Sub
    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property
    Public Property IsOff As Boolean
        Get
            Return _isOff
        End Get
        Set(value As Boolean)
            _isOff = value
        End Set
    End Property
    Public ReadOnly Property ColorIndex As ColorIndexes
        Get
            Return _colorIndex
        End Get
    End Property
    Public Property Color As Drawing.Color
        Get
            Return _color
        End Get
        Set(value As Drawing.Color)
            _color = value
            ' Recomputing the index here keeps Update's choice between a palette index and a true
            ' color consistent with the color set last.
            _colorIndex = GetColorIndex(value)
        End Set
    End Property
    Public ReadOnly Property IsOffChanged As Boolean
        Get
            Return _isOffChanged
        End Get
    End Property
    '------------------------
    Public Overrides Sub Update(ta As CadPageTransaction)
        MyBase.Update(ta)
        ' Cleared first so the flag describes only this call, including when the id is null or the
        ' object is not a layer.
        _isOffChanged = False
        If Not _objectId.IsNull Then
            Using obj As DBObject = ta.Ta.GetObject(_objectId, OpenMode.ForWrite)
                Dim layer As LayerTableRecord = TryCast(obj, LayerTableRecord)
                If layer IsNot Nothing Then
                    ' Under Option Compare Text, a change in letter case alone does not count as a
                    ' rename.
                    If layer.Name <> Name Then layer.Name = Name
                    If layer.IsOff <> IsOff Then
                        layer.IsOff = IsOff
                        _isOffChanged = True
                    End If
                    ' There are three cases. A palette index wins; an empty color falls back to
                    ' the BlackOrWhite index; otherwise the stored color is written as a true
                    ' color.
                    If ColorIndex >= 0 Then
                        layer.Color = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(ColorIndex))
                    ElseIf Color.IsEmpty Then
                        layer.Color = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, ColorIndexes.BlackOrWhite)
                    Else
                        layer.Color = Teigha.Colors.Color.FromColor(Color)
                    End If
                End If
            End Using
        End If
    End Sub
End Class
'========================================
Public Class CadPageLayerSelecter
    Inherits CadPageObjectSelecterBase(Of CadPageLayer)
    '------------------------------
    Public Sub New(pageData As CadPageData)
        MyBase.New(pageData)
    End Sub
    Public Overrides Sub Load()
        MyBase.Load()
        ' Without a database, Items stays as the base Load left it.
        If PageData.Database IsNot Nothing Then
            Using obj As DBObject = PageData.Database.LayerTableId.GetObject(OpenMode.ForRead)
                Dim layerTable As LayerTable = TryCast(obj, LayerTable)
                If layerTable IsNot Nothing Then
                    For Each id As ObjectId In layerTable
                        Items.Add(New CadPageLayer(id))
                    Next
                End If
            End Using
        End If
    End Sub
    '------------------------------
    Public Event Updating(sender As Object, e As EventArgs)
    Public Event Updated(sender As Object, e As EventArgs)
    '------------------------------
    Public Overrides Sub Update(taCreated As CadPageTransaction)
        ' Updating is raised even if an item then throws. Updated is raised only after every item
        ' has been written and, when the transaction is owned here, committed.
        OnUpdating(EventArgs.Empty)
        Dim ta As CadPageTransaction = taCreated
        ' A transaction created here is owned here: it is committed after the loop, or, if an item
        ' throws, its underlying transaction is disposed without a commit and the exception is
        ' rethrown. A transaction passed in by the caller is left for the caller to finish.
        If ta Is Nothing Then ta = PageData.CreateTransaction()
        Try
            For Each statusItem As CadPageLayer In Items
                statusItem.Update(ta)
            Next
        Catch
            If taCreated Is Nothing Then ta.Ta.Dispose()
            Throw
        End Try
        If taCreated Is Nothing Then PageData.CommitTransaction(ta)
        OnUpdated(EventArgs.Empty)
    End Sub
    Public Sub Import(source As CadPageLayerSelecter)
        ' Holds the current items so that an item whose ObjectId matches a source item keeps its
        ' identity and only has its fields overwritten. The result has the source's order and
        ' count, and old items with no match are dropped.
        Dim lsource As New CadPageObjectCollectionBase(Of CadPageLayer)
        lsource.AddRange(Items)
        Items.Clear()
        '----------------------------
        For Each item As CadPageLayer In source.Items
            Dim newItem As CadPageLayer = lsource.ObjectIdOf(item.ObjectId)
            If newItem Is Nothing Then
                newItem = New CadPageLayer()
            End If
            newItem.Import(item)
            Items.Add(newItem)
        Next
    End Sub
    Public Function CreateItem(name As String) As CadPageLayer
        Return CreateItem(name, Nothing)
    End Function
    ''' <summary>
    ''' Adds a new LayerTableRecord with the given name and returns a wrapper read back from it; the
    ''' wrapper is not added to Items. Returns Nothing if the layer table cannot be read as a
    ''' LayerTable. Transaction ownership follows the same rule as Update.
    ''' </summary>
    Friend Function CreateItem(name As String, taCreated As CadPageTransaction) As CadPageLayer
        Dim rtnItem As CadPageLayer = Nothing
        Dim ta As CadPageTransaction = taCreated
        If ta Is Nothing Then ta = PageData.CreateTransaction()
        Try
            Using obj As DBObject = ta.Ta.GetObject(PageData.Database.LayerTableId, OpenMode.ForWrite, False)
                Dim layerTable As LayerTable = TryCast(obj, LayerTable)
                If layerTable IsNot Nothing Then
                    Dim pd As New LayerTableRecord
                    Dim id As ObjectId
                    Try
                        pd.Name = name

                        id = layerTable.Add(pd)
                    Finally
                        ' The record object is disposed once Add returns, and afterwards only its
                        ' id is used.
                        pd.Dispose()
                    End Try
                    rtnItem = New CadPageLayer(id)
                    rtnItem.Name = name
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
    Public Function [NameOf](name As String) As CadPageLayer
        Dim rtnItem As CadPageLayer = Nothing
        For Each layer As CadPageLayer In Items
            ' Matches ignoring letter case because of Option Compare Text. The first match in
            ' Items wins, and Nothing means no layer matched.
            If layer.Name = name Then
                rtnItem = layer
                Exit For
            End If
        Next
        Return rtnItem
    End Function
    ''' <summary>
    ''' Returns only the layers this call unlocked, so passing the list to LockLayer restores the
    ''' earlier lock state without locking layers that were unlocked before.
    ''' </summary>
    Public Function UnlockAllLayer() As List(Of CadPageLayer)
        Dim lockedLayers As New List(Of CadPageLayer)
        For Each item As CadPageLayer In Items
            Using obj As DBObject = item.ObjectId.GetObject(OpenMode.ForWrite)
                Dim layer As LayerTableRecord = TryCast(obj, LayerTableRecord)
                If layer IsNot Nothing AndAlso layer.IsLocked Then
                    layer.IsLocked = False
                    lockedLayers.Add(item)
                End If
            End Using
        Next
        Return lockedLayers
    End Function
    Public Sub LockLayer(layers As List(Of CadPageLayer))
        ' Locks every given layer, whatever its current state.
        For Each item As CadPageLayer In layers
            Using obj As DBObject = item.ObjectId.GetObject(OpenMode.ForWrite)
                Dim layer As LayerTableRecord = TryCast(obj, LayerTableRecord)
                If layer IsNot Nothing Then
                    layer.IsLocked = True
                End If
            End Using
        Next
    End Sub
    '---------------------------------------
    Protected Sub OnUpdating(e As EventArgs)
        RaiseEvent Updating(Me, e)
    End Sub
    Protected Sub OnUpdated(e As EventArgs)
        RaiseEvent Updated(Me, e)
    End Sub
End Class
