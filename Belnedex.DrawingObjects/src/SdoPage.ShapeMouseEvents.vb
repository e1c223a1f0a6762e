Imports System.Drawing.Drawing2D

Partial Public NotInheritable Class SdoPage

#Region " 事件方法 "

    ''' <summary>
    ''' 新增图形增加前后发生
    ''' </summary>
    <NonSerialized()>
    Public Event ShapeAddOperated As ShapeAddOperatedEventHandler

    ''' <summary>
    ''' 图形将被删除时发生
    ''' </summary>
    <NonSerialized()>
    Public Event ShapeDeleting As ShapeDeletingEventHandler

    ''' <summary>
    ''' 图形已被删除后发生
    ''' </summary>
    <NonSerialized()>
    Public Event ShapeDeleted As ShapeDeletedEventHandler

    ''' <summary>
    ''' 图形被移动时发生
    ''' </summary>
    <NonSerialized()>
    Public Event ShapeMoving As ShapeMovingEventHandler

    ''' <summary>
    ''' 图形被移动后发生
    ''' </summary>
    <NonSerialized()>
    Public Event ShapeMoved As ShapeMovedEventHandler

    ''' <summary>
    ''' 当撤销历史被增加一项时发生
    ''' </summary>
    <NonSerialized()>
    Public Event UndoBufferAdded As UndoBufferAddedEventHandler

    ''' <summary>
    ''' 图形的编辑点被移动时发生
    ''' </summary>
    <NonSerialized()>
    Public Event ShapeEditHandleMovingDraw As ShapeEditHandleMovingDrawEventHandler

    ''' <summary>
    ''' 图形的编辑点被移动时发生
    ''' </summary>
    <NonSerialized()>
    Public Event ShapeEditHandleMoving As ShapeEditHandleMovingEventHandler

    ''' <summary>
    ''' 图形的编辑点被移动后发生
    ''' </summary>
    <NonSerialized()>
    Public Event ShapeEditHandleMoved As ShapeEditHandleMovedEventHandler

    ''' <summary>
    ''' 当图形从XML序列化中恢复时发生
    ''' </summary>
    <NonSerialized()>
    Public Event ShapeRestoring As ShapeRestoringEventHandler

    ''' <summary>
    ''' 图形被选择或取消选择后发生
    ''' </summary>
    <NonSerialized()>
    Public Event ShapeSelected As ShapeSelectedEventHandler

    ''' <summary>
    ''' 图形寻找一个点时发生
    ''' </summary>
    <NonSerialized()>
    Public Event ShapePointSearching As ShapePointSearchingEventHandler

    ''' <summary>
    ''' 当命令继续需要进行用户操作时发生
    ''' </summary>
    <NonSerialized()>
    Public Event ShapeQueryContinueInput As ShapeQueryContinueInputEventHandler

    ''' <summary>
    ''' 多边形进行顶点编辑时发生
    ''' </summary>
    <NonSerialized()>
    Public Event ShapeVertexEditing As ShapeVertexEditingEventHandler

    ''' <summary>
    ''' 当用户选择剪裁区域时发生
    ''' </summary>
    <NonSerialized()>
    Public Event ShapeRegionCreating As ShapeRegionCreatingEventHandler

    ''' <summary>
    ''' 图形操作发生异常时触发
    ''' </summary>
    <NonSerialized()>
    Public Event ShapeActionException As ShapeActionExceptionEventHandler

    ''' <summary>
    ''' 鼠标双击时发生
    ''' </summary>
    <NonSerialized()>
    Public Event MouseDoubleClick As MouseDoubleClickEventHandler

    ''' <summary>
    ''' 鼠标按下时发生
    ''' </summary>
    <NonSerialized()>
    Public Event MouseDown As MouseDownEventHandler

    ''' <summary>
    ''' 鼠标移动时发生
    ''' </summary>
    <NonSerialized()>
    Public Event MouseMove As MouseMoveEventHandler

    ''' <summary>
    ''' 鼠标抬起时发生
    ''' </summary>
    <NonSerialized()>
    Public Event MouseUp As MouseUpEventHandler

    ''' <summary>
    ''' 鼠标进入控件使发生
    ''' </summary>
    <NonSerialized()>
    Public Event MouseEnter As MouseEnterEventHandler

    ''' <summary>
    ''' 鼠标离开控件时发生
    ''' </summary>
    <NonSerialized()>
    Public Event MouseLeave As MouseLeaveEventHandler

    ''' <summary>
    ''' 当鼠标缩放视图时发生
    ''' </summary>
    <NonSerialized()>
    Public Event MouseZoom As MouseZoomEventHandler

#End Region


End Class
