' Wraps one drawing layout by copying its name, model flag and current viewport center, width and
' height out of the database when constructed. Update writes the view values back through a
' CadPageTransaction. SetView replaces the cached view and marks it for writing, so the usual
' order is construct, optionally SetView, then Update. Only the layout's ObjectId is kept, through
' the base class; the database object itself is opened on demand and released after each use.
Imports System

Imports Teigha.DatabaseServices

Imports Belnedex.DrawingObjects

''' <summary>
''' CadPageのレイアウトを表します
''' </summary>
<Serializable()> _
Public Class CadPageLayout : Inherits CadPageObjectBase
    ''' <summary>
    ''' Copied once at construction from Layout.ModelType; nothing in this class changes it
    ''' afterwards.
    ''' </summary>
    Private _modelType As Boolean = False
    ''' <summary>
    ''' Gates the write in Update: it becomes true when a viewport was read at construction or when
    ''' SetView has run. A layout with no current viewport and no SetView call leaves the database
    ''' view untouched.
    ''' </summary>
    Private _isViewData As Boolean = False
    Private _viewCenter As SdoPoint = New SdoPoint()
    Private _viewWidth As Double = 0
    Private _viewHeight As Double = 0

    ''' <summary>
    ''' 内部作成用コンストラクタ
    ''' </summary>
    ''' <param name="objectId">内部管理用ID</param>
    ''' <remarks></remarks>
    Friend Sub New(objectId As ObjectId)
        MyBase.New(objectId)
        ' A null id skips all reading, leaving Name as Nothing and the view fields at their zero
        ' defaults.
        If Not objectId.IsNull Then
            Dim obj As DBObject = objectId.GetObject(OpenMode.ForRead)
            Dim layout As Layout = TryCast(obj, Layout)
            If layout IsNot Nothing Then
                Me.Name = layout.LayoutName
                Me._modelType = layout.ModelType

                'ビューポートを取得する
                If Not layout.CurrentViewportId.IsNull Then
                    Dim viewObj As DBObject = layout.CurrentViewportId.GetObject(OpenMode.ForRead)
                    Dim view As ViewportTableRecord = TryCast(viewObj, ViewportTableRecord)
                    If view IsNot Nothing Then
                        Me._isViewData = True
                        Me._viewCenter = CadPageData.ToSdoPoint(view.CenterPoint)
                        Me._viewWidth = view.Width
                        Me._viewHeight = view.Height
                    End If
                    ' The viewport and layout objects are opened by id outside any transaction and
                    ' disposed right after their values are copied.
                    If viewObj IsNot Nothing Then viewObj.Dispose()
                End If
            End If
            If obj IsNot Nothing Then obj.Dispose()
        End If
    End Sub

    Private _isDisposed As Boolean = False
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Calls after the first skip the base Dispose.
        If Not _isDisposed Then
            MyBase.Dispose(disposing)
            _isDisposed = True
        End If
    End Sub

    ''' <summary>
    ''' レイアウト名
    ''' </summary>
    Public Property Name As String

    ''' <summary>
    ''' レイアウトがモデルか否か
    ''' </summary>
    Public ReadOnly Property ModelType As Boolean
        Get
            Return Me._modelType
        End Get
    End Property


    ''' <summary>
    ''' ビューを設定します
    ''' </summary>
    Public Sub SetView(center As SdoPoint, width As Double, height As Double)
        Me._viewCenter = center
        Me._viewWidth = width
        Me._viewHeight = height
        Me._isViewData = True
    End Sub

    ''' <summary>
    ''' データを更新します
    ''' </summary>
    ''' <param name="ta"></param>
    Public Overrides Sub Update(ta As CadPageTransaction)
        MyBase.Update(ta)
        ' An object built with a null id has nothing in the database to update, so only the base
        ' step runs.
        If Me._objectId.IsNull = False Then
            Dim dbObj As DBObject = ta.Ta.GetObject(Me._objectId, OpenMode.ForWrite)
            Dim layout As Layout = TryCast(dbObj, Layout)
            If layout IsNot Nothing Then

                If Me._isViewData Then
                    ' The layout is opened for write through the given transaction, but its
                    ' viewport record is opened directly by id and disposed after the three view
                    ' values are set. When _isViewData came from construction, this writes back
                    ' the values that were read unless SetView changed them.
                    Dim vId As ObjectId = layout.CurrentViewportId
                    If layout.CurrentViewportId.IsNull = False Then
                        'レイヤビュー情報を更新します
                        Dim viewObj As DBObject = vId.GetObject(OpenMode.ForWrite)
                        Dim view As ViewportTableRecord = TryCast(viewObj, ViewportTableRecord)
                        If view IsNot Nothing Then
                            view.CenterPoint = CadPageData.ToPoint2d(Me._viewCenter)
                            view.Width = Me._viewWidth
                            view.Height = Me._viewHeight

                        End If
                        If viewObj IsNot Nothing Then viewObj.Dispose()

                    End If

                End If

            End If
            If dbObj IsNot Nothing Then dbObj.Dispose()
        End If
    End Sub

End Class
