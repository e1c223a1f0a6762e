' Loads every layout in the page database's layout dictionary as a CadPageLayout and remembers the
' model layout among them. Update then pushes all of them back through one transaction, either the
' caller's or one created for the call.
Imports System

Imports Teigha.DatabaseServices

''' <summary>
''' CADページのレイアウトの要素のコレクションを表します
''' </summary>
Public Class CadPageLayoutSelecter : Inherits CadPageObjectSelecterBase(Of CadPageLayout)

    Private _modelLayout As CadPageLayout = Nothing
    ''' <summary>
    ''' モデルレイアウト
    ''' </summary>
    Public ReadOnly Property ModelLayout As CadPageLayout
        Get
            Return Me._modelLayout
        End Get
    End Property

    Public Sub New(pageData As CadPageData)
        MyBase.New(pageData)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        Me._modelLayout = Nothing
        MyBase.Dispose(disposing)
    End Sub

    Public Overrides Sub Load()
        MyBase.Load()

        '要素を作成します
        If Me.PageData.Database Is Nothing Then Return

        ' With no Database, the early return leaves Items empty, because the base Load has just
        ' cleared it. Otherwise each dictionary entry's Value is the layout's ObjectId that the
        ' wrapper reads from.
        Dim dicObj As DBObject = Me.PageData.Database.LayoutDictionaryId.GetObject(OpenMode.ForRead)
        Dim dic As DBDictionary = TryCast(dicObj, DBDictionary)
        If dic IsNot Nothing Then
            For Each dicItem As DBDictionaryEntry In dic
                Dim item As New CadPageLayout(dicItem.Value)
                Me.Items.Add(item)

                ' If more than one entry reports ModelType, the last one enumerated is kept.
                If item.ModelType Then Me._modelLayout = item
            Next
        End If
        If dicObj IsNot Nothing Then dicObj.Dispose()

    End Sub

    Public Overrides Sub Update(taCreated As CadPageTransaction)
        Dim ta As CadPageTransaction = taCreated
        ' A Nothing argument, as sent by the parameterless Update of the base class, makes this
        ' call create its own transaction.
        If ta Is Nothing Then ta = Me.PageData.CreateTransaction()
        Try
            For Each item As CadPageLayout In Me.Items
                item.Update(ta)
            Next
        Catch
            ' Only a transaction created here is disposed before rethrowing; a caller's
            ' transaction is left for the caller to handle.
            If taCreated Is Nothing Then ta.Ta.Dispose()
            Throw
        End Try
        ' Only a transaction created here is committed; a passed-in one is left for the caller
        ' to commit. An exception from any item ends the self-created one uncommitted.
        If taCreated Is Nothing Then Me.PageData.CommitTransaction(ta)
    End Sub

End Class
