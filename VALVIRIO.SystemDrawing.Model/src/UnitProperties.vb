' Holds one row of a hierarchical property list: a name and value, the row's depth, flags for its
' place in the tree, and display settings. The constructor turns a single numeric node status into
' the three tree flags isNode, isNodeEnd and isStayParent. It also starts the indent count equal
' to the level, with four spaces as the indent unit. After construction the level, name, value,
' isNode and isStayParent are fixed. Visibility, indent, indent string and the end-of-node flag
' can still be changed.
Option Strict On
Option Explicit On
Option Infer Off
''' <summary>
''' 階層構造を持つプロパティのクラス
''' </summary>
Public Class UnitProperties

#Region "プロパティ"

    ''' <summary>
    ''' 配下にノードを持っているか
    ''' </summary>
    Private _isNode As Boolean
    Public ReadOnly Property isNode() As Boolean
        Get
            Return Me._isNode
        End Get
    End Property

    ''' <summary>
    ''' 表示するか
    ''' </summary>
    Private _isVisible As Boolean

    ''' <summary>
    ''' ノードの階層数
    ''' </summary>
    Private _nodeLevel As Integer
    Public ReadOnly Property nodeLevel() As Integer
        Get
            Return Me._nodeLevel
        End Get
    End Property

    ''' <summary>
    ''' プロパティ名
    ''' </summary>
    Private _propertyName As String
    Public ReadOnly Property propertyName() As String
        Get
            Return Me._propertyName
        End Get
    End Property

    ''' <summary>
    ''' プロパティの値
    ''' </summary>
    Private _value As String
    Public ReadOnly Property value() As String
        Get
            Return Me._value
        End Get
    End Property

    ''' <summary>
    ''' 階層の最終ノードか
    ''' </summary>
    Private _isNodeEnd As Boolean
    Public ReadOnly Property isNodeEnd() As Boolean
        Get
            Return Me._isNodeEnd
        End Get
    End Property

    ''' <summary>
    ''' インデント数
    ''' </summary>
    Private _indent As Integer
    ''' <summary>
    ''' Starts equal to nodeLevel but can be set on its own, so the displayed indent may differ from
    ''' the real depth.
    ''' </summary>
    Public Property indent() As Integer
        Get
            Return Me._indent
        End Get
        Set(ByVal value As Integer)
            _indent = value
        End Set
    End Property


    ''' <summary>
    ''' インデントを構成する文字列
    ''' </summary>
    Private _indentChar As String
    ''' <summary>
    ''' Defaults to four spaces in the constructor, and callers may replace it with any string.
    ''' </summary>
    Public Property indentChar() As String
        Get
            Return Me._indentChar
        End Get
        Set(ByVal value As String)
            _indentChar = value
        End Set
    End Property

    ''' <summary>
    ''' IPropertyExへ候補を送信時に最終ノードの場合は親ノードを含むことを示す
    ''' </summary>
    Private _isStayParent As Boolean
    ''' <summary>
    ''' True only for node status 3, which the constructor sets together with isNodeEnd.
    ''' </summary>
    Public ReadOnly Property isStayParent() As Boolean
        Get
            Return Me._isStayParent
        End Get
    End Property

    Public Property isVisible() As Boolean
        Get
            Return Me._isVisible
        End Get
        Set(ByVal value As Boolean)
            _isVisible = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Status 0 is a plain leaf, 1 has child nodes, 2 is the lowest node under a parent, 3 is
    ''' status 2 with isStayParent set, and 4 has children and is also an end node.
    ''' </summary>
    Sub New(nodeLv As Integer, name As String, val As String, Optional nodeStatus As Integer = 0, Optional visible As Boolean = True)

        '状態を決定
        Select Case nodeStatus
            Case 0
                '子を持っていない
                _isNode = False
                _isNodeEnd = False
                _isStayParent = False
            Case 1
                '子にノードを持っている
                _isNode = True
                _isNodeEnd = False
                _isStayParent = False
            Case 2
                '子ノードの親は持っているが自身は最下層
                _isNode = False
                _isNodeEnd = True
                _isStayParent = False
            Case 3
                '子ノードの親は持っているが自身は最下層で、最下層ノードを維持
                _isNode = False
                _isNodeEnd = True
                _isStayParent = True
            Case 4
                '子ノードを持っていて最下層でもある
                _isNode = True
                _isNodeEnd = True
                _isStayParent = False
            ' Any value outside 0 to 4, for example 7 or -1, is treated like status 0, so an
            ' invalid status silently yields a plain leaf.
            Case Else
                '子を持っていない
                _isNode = False
                _isNodeEnd = False
                _isStayParent = False
        End Select

        _nodeLevel = nodeLv
        _propertyName = name
        _value = val
        _isVisible = visible
        ' The indent count is copied from the level, so a row at level 2 with the default indent
        ' string starts with two four-space units.
        _indent = _nodeLevel
        _indentChar = "    "
    End Sub

    ''' <summary>
    ''' Changes only isNodeEnd, so combinations the constructor never produces can result. For
    ''' example, status 3 followed by SetNodeEnd(False) leaves isStayParent True while isNodeEnd is
    ''' False.
    ''' </summary>
    Public Sub SetNodeEnd(value As Boolean)
        _isNodeEnd = value
    End Sub

End Class
