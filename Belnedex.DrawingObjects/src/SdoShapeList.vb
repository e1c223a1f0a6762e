' Holds shapes in a list, with constructors that seed it from one shape or an existing collection,
' plus queries built on it. GetRangeRect combines each shape's RectRegion into one rectangle.
' ToShapeList and ToParentList return new lists filtered by runtime type and by a missing parent,
' leaving this list unchanged.
Imports System.Xml.Serialization
''' <summary>
''' 図形のリストを表します。
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoShapeList
    Inherits List(Of SdoShape)

#Region "コンストラクタ"
    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' 指定された図形をコレクションに保持するインスタンスを初期化します。
    ''' </summary>
    ''' <param name="firstShape">コレクションに追加する図形。</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal firstShape As SdoShape)
        Me.New()
        Me.Add(firstShape)
    End Sub
    ''' <summary>
    ''' 指定された図形コレクションの要素を保持するインスタンスを初期化します。
    ''' </summary>
    ''' <param name="shapes">コレクションに追加する図形。</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal shapes As SdoShapeCollection)
        Me.New()
        Me.AddRange(shapes)
    End Sub
    ''' <summary>
    ''' 指定された図形リストをコレクションに保持するインスタンスを初期化します。
    ''' </summary>
    ''' <param name="shapeList">コレクションに追加する図形。</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal shapeList As SdoShapeList)
        Me.New()
        Me.AddRange(shapeList)
    End Sub
    ''' <summary>
    ''' 指定されたコレクションの要素を保持するインスタンスを初期化します。
    ''' </summary>
    ''' <param name="collection">コレクションに追加する図形。</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal collection As IEnumerable(Of SdoShape))
        Me.New()
        Me.AddRange(collection)
    End Sub
#End Region

#Region "その他の操作 "
    ''' <summary>
    ''' 範囲を示す矩形を取得します。
    ''' </summary>
    ''' <returns>取得された矩形。</returns>
    ''' <remarks></remarks>
    Public Function GetRangeRect() As SdoRectRegion
        Dim rect As SdoRectRegion = New SdoRectRegion()
        ' The rectangle is reset by InitMaxMin, then each shape's RectRegion is folded in through
        ' AddMaxMin; with no shapes it is returned just as InitMaxMin leaves it.
        rect.InitMaxMin()
        For Each shape As SdoShape In Me
            rect.AddMaxMin(shape.RectRegion)
        Next
        Return rect
    End Function

    ''' <summary>
    ''' 変換後のリストを返します。
    ''' </summary>
    ''' <typeparam name="T">リストへの変換タイプ。</typeparam>
    ''' <returns>出力するリスト。</returns>
    ''' <remarks></remarks>
    Public Function ToShapeList(Of T As {SdoShape})() As SdoShapeList
        Dim result As New SdoShapeList()
        For Each shape As SdoShape In Me
            ' TypeOf accepts subclasses of T and skips Nothing elements; the result is still an
            ' SdoShapeList, so callers cast the items to T themselves, and order is kept.
            If TypeOf (shape) Is T Then
                result.Add(shape)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' 親を持たない図形リストを返します。
    ''' </summary>
    ''' <returns>親を持たない図形リスト。</returns>
    ''' <remarks></remarks>
    Public Function ToParentList() As SdoShapeList
        Dim result As New SdoShapeList()
        For Each shape As SdoShape In Me
            ' Only shapes whose ParentShape is Nothing are kept, in their original order; a
            ' Nothing element throws here because ParentShape is read on it.
            If shape.ParentShape Is Nothing Then
                result.Add(shape)
            End If
        Next
        Return result
    End Function
#End Region

End Class
