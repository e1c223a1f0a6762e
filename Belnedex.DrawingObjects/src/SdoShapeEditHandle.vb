' Describes one editing handle of a shape as a value type: its kind, position, lock and pin flags,
' the vertex it controls, and a function-point flag and type. Every shorter constructor forwards
' to the seven-argument one with defaults. GetHandleType converts a shape pin position into the
' matching handle kind. Because this is a Structure, a handle is copied on assignment, so changing
' a field of a handle read from a list does not change the stored one.
Imports System.Xml.Serialization
''' <summary>
''' 図形編集のハンドルを表します。
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Structure SdoShapeEditHandle

#Region "公開メンバ変数"
    ''' <summary>
    ''' ハンドルの種類を取得または設定します
    ''' </summary>
    Public HandleType As SdoShapeEditHandleTypes

    ''' <summary>
    ''' ハンドルの座標を取得または設定します。
    ''' </summary>
    Public [Point] As SdoPoint

    ''' <summary>
    ''' このハンドルが移動ロックされているかを示す値を取得または設定します。
    ''' </summary>
    Public MoveLocked As Boolean

    ''' <summary>
    ''' 結合ポイントに結合されているかどうかを示す値を取得または設定します。
    ''' </summary>
    Public PinFlag As Boolean

    ''' <summary>
    ''' このハンドルが制御している頂点の座標インデックスを取得または設定します。
    ''' </summary>
    Public VertexesPointIndex As Integer

    ''' <summary>
    ''' ファンクションポイントの有効状態を示す値を取得または設定します。
    ''' </summary>
    Public FunctionPointStatus As Boolean

    ''' <summary>
    ''' ファンクションポイントのタイプを取得または設定します。
    ''' </summary>
    Public FunctionPointType As SdoFunctionPointTypes
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' Defaults are point (0, 0), not move-locked, not pinned, vertex index -1, function point off,
    ''' and FunctionPointType passed as the raw value 0 rather than a named member.
    ''' </summary>
    Public Sub New(ByVal handleType As SdoShapeEditHandleTypes)
        Me.New(handleType, New SdoPoint(0.0, 0.0), False, False, -1, False, 0)
    End Sub
    Public Sub New(ByVal handleType As SdoShapeEditHandleTypes, ByVal point As SdoPoint)
        Me.New(handleType, point, False, False, -1, False, 0)
    End Sub
    Public Sub New(ByVal handleType As SdoShapeEditHandleTypes, ByVal point As SdoPoint, ByVal moveLocked As Boolean)
        Me.New(handleType, point, moveLocked, False, -1, False, 0)
    End Sub
    Public Sub New(ByVal handleType As SdoShapeEditHandleTypes, ByVal point As SdoPoint, ByVal moveLocked As Boolean, ByVal pinFlag As Boolean)
        Me.New(handleType, point, moveLocked, pinFlag, -1, False, 0)
    End Sub
    Public Sub New(ByVal handleType As SdoShapeEditHandleTypes, ByVal point As SdoPoint, ByVal moveLocked As Boolean, ByVal pinFlag As Boolean, ByVal vertexesPointIndex As Integer)
        Me.New(handleType, point, moveLocked, pinFlag, vertexesPointIndex, False, 0)
    End Sub
    ''' <summary>
    ''' The only constructor that assigns fields; every other overload chains here, so a new field
    ''' must be set here and given a default in each shorter overload.
    ''' </summary>
    Public Sub New(ByVal handleType As SdoShapeEditHandleTypes, ByVal point As SdoPoint, ByVal moveLocked As Boolean, ByVal pinFlag As Boolean, ByVal vertexesPointIndex As Integer, ByVal functionPointStatus As Boolean, ByVal functionPointType As SdoFunctionPointTypes)
        Me.HandleType = handleType
        Me.Point = point
        Me.MoveLocked = moveLocked
        Me.PinFlag = pinFlag
        Me.VertexesPointIndex = vertexesPointIndex
        Me.FunctionPointStatus = functionPointStatus
        Me.FunctionPointType = functionPointType
    End Sub
#End Region

#Region "公開メソッド"
    ''' <summary>
    ''' 指定された図形ピンのタイプに該当するハンドルの種類を返します。
    ''' </summary>
    ''' <param name="pinType">図形ピンのタイプ。</param>
    ''' <returns>ハンドルの種類。</returns>
    ''' <remarks></remarks>
    Public Shared Function GetHandleType(ByVal pinType As SdoShapePinTypes) As SdoShapeEditHandleTypes
        ' Starts as 移動, so CenterMiddle and any pin type not listed below (through the empty Case
        ' Else) both yield the move handle.
        Dim result As SdoShapeEditHandleTypes = SdoShapeEditHandleTypes.移動

        ' Each corner and edge midpoint maps to the handle at the same position; for example,
        ' RightBottom gives 右下 and CenterTop gives 上中.
        Select Case pinType
            Case SdoShapePinTypes.LeftTop
                result = SdoShapeEditHandleTypes.左上
            Case SdoShapePinTypes.LeftMiddle
                result = SdoShapeEditHandleTypes.左中
            Case SdoShapePinTypes.LeftBottom
                result = SdoShapeEditHandleTypes.左下
            Case SdoShapePinTypes.CenterTop
                result = SdoShapeEditHandleTypes.上中
            Case SdoShapePinTypes.CenterMiddle
                result = SdoShapeEditHandleTypes.[移動]
            Case SdoShapePinTypes.CenterBottom
                result = SdoShapeEditHandleTypes.下中
            Case SdoShapePinTypes.RightTop
                result = SdoShapeEditHandleTypes.右上
            Case SdoShapePinTypes.RightMiddle
                result = SdoShapeEditHandleTypes.右中
            Case SdoShapePinTypes.RightBottom
                result = SdoShapeEditHandleTypes.右下
            Case Else
        End Select

        Return result
    End Function
#End Region

End Structure
