' Holds the document's central controller images, keyed by integer, together with the tubing
' system they belong to and a table of RS485 joins. Two controllers count as joined when both keys
' map to the same value in that table. LoadXml rebuilds the items and the join table from XML,
' then calls Load to refresh masters, image shapes and flags. AppendXml writes the items through
' the base class, followed by the join table.
Imports System.Xml

Imports Belnedex.DrawingObjects

Imports ST.Common

<Serializable()>
Partial Public Class CentralControllerImages
    Inherits SpgDocumentCountKeyCollectionBase(Of CentralControllerImages, CentralControllerImage)

    ''' <summary>
    ''' Zoom 時每次壓所移動的margin
    ''' </summary>
    Private Const BLOCKMARGIN_DRAWCONTROLLER As Integer = 1

    ''' <summary>
    ''' Marked NonSerialized, so it is Nothing after binary deserialization; only the constructor
    ''' assigns it.
    ''' </summary>
    <NonSerialized()>
    Private _tubingSystem As TubingSystem = Nothing

    ''' <summary>
    ''' 界面說明 表示的段位有效線段
    ''' </summary>
    Private _interfaceHorizonX As Double

    ''' <summary>
    ''' key是master controller join rs485 setting 
    ''' value是slave controller key
    ''' </summary>
    Private _joinRs485Setting As New Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' top controller設定好 y座標可換行的 flag
    ''' top controller本身依然可以設定是 已經換行
    ''' </summary>
    <NonSerialized()>
    Private _isSetYposTopController As Boolean = False

    Public Sub New(ByVal document As Document, ByVal tubingSystem As TubingSystem)
        MyBase.New(document)
        If _tubingSystem Is Nothing Then
            _tubingSystem = tubingSystem
        End If
    End Sub

    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _tubingSystem
        End Get
    End Property

#Region " Grouping Property "
    Public ReadOnly Property JoinRs485Setting() As Dictionary(Of Integer, Integer)
        Get
            Return _joinRs485Setting
        End Get
    End Property

    ''' <summary> childKeyがcontrollerKeyとRS485で連結されたマネージャーか </summary>
    Public Function IsJoinRs485Manager(ByVal controllerKey As Integer, ByVal childKey As Integer) As Boolean
        ' AndAlso short-circuits, so the child item is read only when both keys are in the table
        ' with equal values. For example, with {3→1, 5→1}, IsJoinRs485Manager(3, 5) is true only
        ' if item 5 is a manager.
        Return _joinRs485Setting.ContainsKey(controllerKey) AndAlso _joinRs485Setting.ContainsKey(childKey) AndAlso
            _joinRs485Setting(controllerKey) = _joinRs485Setting(childKey) AndAlso Me(childKey).IsManager
    End Function
#End Region

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New CentralControllerImage(Me, key)
    End Function

#Region " Load/Save XML "
    Public Overrides Sub LoadXml(ByVal parent As XmlElement)
        ' Clearing first makes loading replace the existing items instead of adding to them.
        Me.Clear()
        Dim joinRs485Element As XmlElement
        For Each child As XmlElement In parent.ChildNodes
            ' AppendXml writes the join element next to the items, so it is skipped here and not
            ' read as an item.
            If child.Name = "JoinRs485" Then
                Continue For
            End If
            Dim item As CentralControllerImage = CreateItem(Convert.ToInt32(XmlTools.GetValue(child, "Key")))
            item.LoadXml(child)
            Me.Add(item)
        Next

        joinRs485Element = parent.Item("JoinRs485")
        If Not joinRs485Element Is Nothing Then
            ' The table is cleared only when the element exists; without it, earlier entries
            ' remain.
            _joinRs485Setting.Clear()
            For Each item As XmlElement In joinRs485Element.ChildNodes
                ' Dictionary.Add throws on a duplicate key, so a repeated join key fails the load.
                _joinRs485Setting.Add(XmlTools.GetValue(item, "JoinRs485Key"), XmlTools.GetValue(item, "JoinRs485Value"))
            Next
        End If

        ' Runs after both the items and the join table are loaded.
        Load()
    End Sub

    Public Overrides Sub AppendXml(ByVal parent As XmlElement)
        MyBase.AppendXml(parent)

        ' Written even when the table is empty.
        Dim joinRs485Element As XmlElement = XmlTools.AppendElement(parent, "JoinRs485")
        For Each item As KeyValuePair(Of Integer, Integer) In _joinRs485Setting
            Dim element As XmlElement = XmlTools.AppendElement(joinRs485Element, "Item")
            XmlTools.AppendValue(element, "JoinRs485Key", item.Key)
            XmlTools.AppendValue(element, "JoinRs485Value", item.Value)
        Next
    End Sub
#End Region

    Public Sub Load()
        refreshMasters()
        refreshImageShapes()
        refreshIsFlags()
    End Sub

End Class
