''' <summary>
''' CadPage要素の適応コレクションです
''' </summary>
<Serializable()> _
Public MustInherit Class CadPageObjectSelecterBase(Of TItem As CadPageObjectBase) : Implements IDisposable


    ''' <summary>
    ''' Set once by the constructor and cleared on Dispose; derived Load and Update reach the
    ''' database through it.
    ''' </summary>
    Private _pageData As CadPageData = Nothing
    ''' <summary>
    ''' 親のCADページデータ
    ''' </summary>
    Public ReadOnly Property PageData As CadPageData
        Get
            Return Me._pageData
        End Get
    End Property

    Private _items As CadPageObjectCollectionBase(Of TItem) = Nothing
    ''' <summary>
    ''' 対象となるシェイプのコレクション
    ''' </summary>
    Public ReadOnly Property Items As CadPageObjectCollectionBase(Of TItem)
        Get
            Return _items
        End Get
    End Property

    Friend Sub New(pageData As CadPageData)
        _pageData = pageData
        ' Items is created here and never replaced, so a caller may keep the reference across Load
        ' calls, which only clear and refill it.
        _items = New CadPageObjectCollectionBase(Of TItem)
    End Sub

    Private isDisposed As Boolean = False
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not isDisposed Then
            ' Clearing drops the references without disposing the items themselves.
            _items.Clear()
            _pageData = Nothing
        End If
        isDisposed = True
    End Sub
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' CadPageからロードします
    ''' </summary>
    Public Overridable Sub Load()
        'シェイプコレクションを初期化する
        _items.Clear()
    End Sub

    ''' <summary>
    ''' CadPageデータを更新します
    ''' </summary>
    Public Overridable Sub Update()
        ' Passing Nothing tells the override that no caller transaction exists, so an override
        ' such as CadPageLayoutSelecter.Update creates and commits its own.
        Me.Update(Nothing)
    End Sub
    Public Overridable Sub Update(taCreated As CadPageTransaction)
    End Sub

End Class
