' Base for wrappers of database objects. Each instance keeps only an ObjectId, and a null id marks
' an object not backed by the database. Derived classes override Update to push their cached state
' through a CadPageTransaction, and they call this base Update first.
Imports System
Imports Teigha.DatabaseServices


''' <summary>
''' CadPageデータの要素を表します
''' </summary>
Public MustInherit Class CadPageObjectBase : Implements IDisposable
    ''' <summary>
    ''' CADシステム内のオブジェクトID
    ''' </summary>
    Protected _objectId As ObjectId = Nothing
    Private _isDisposed As Boolean = False

    Public Sub New()
        ' The default ObjectId is the null id, so objects created this way report IsNull and their
        ' Update overrides skip the database.
        Me.New(New ObjectId())
    End Sub

    Friend Sub New(objectId As ObjectId)
        Me._objectId = objectId
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me._isDisposed Then
            'cadObject は Db上に含 まれている為、解放しない
            Me._objectId = New ObjectId()
            Me._isDisposed = True
        End If
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' CADシステム内のオブジェクトID
    ''' </summary>
    Friend Property ObjectId As ObjectId
        Get
            Return Me._objectId
        End Get
        Set(value As ObjectId)
            Me._objectId = value
        End Set
    End Property

    ''' <summary>
    ''' 内部状態をCADシステムと同期します
    ''' </summary>
    ''' <param name="ta"></param>
    Public Overridable Sub Update(ta As CadPageTransaction)
    End Sub

End Class
