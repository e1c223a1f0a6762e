' Supplies the print dialog's tree-node check helpers, the nested types that describe print
' targets and their option check boxes, several enums, and a list item for tubing systems.
' IsChangeNestNode walks up from a node through its ancestors. SetOptionColorNestNode walks down
' the tree and colors each child through SetOptionColor. How far it descends depends on
' _isCheckUseRootNode and on the text match in IsFixedCheckedChildNode. The Shown handler clears
' that flag, so the descent changes once the dialog is visible. OutputTubingSystem shortens its
' display text once, when it is constructed.
Imports VALVIRIO.SystemDrawing.View.Base._Utility._Forms
Imports VALVIRIO.SystemDrawing.View.Print
Imports System.Drawing.Printing
Imports Belnedex.Win.Drawing
Imports C1.Win.C1Report
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class PrintDialog
    Inherits DialogBase


    ''' <summary>
    ''' Returns True only when the node and every ancestor up to the root are checked. The recursion
    ''' stops at the first unchecked node on the way up, so a checked child under an unchecked
    ''' parent gives False.
    ''' </summary>
    Private Function IsChangeNestNode(ByVal node As TreeNode) As Boolean
        Dim chk As Boolean = node.Checked

        If node.Parent IsNot Nothing AndAlso node.Checked Then
            chk = IsChangeNestNode(node.Parent)
        End If
        Return chk

    End Function

    ''' <summary>
    ''' Matches the node by its displayed text against localized strings, two of which are built by
    ''' joining two strings with one space. The result therefore follows the current strings from
    ''' getString, and every node with a matching text counts, wherever it sits in the tree.
    ''' </summary>
    Private Function IsFixedCheckedChildNode(ByVal node As TreeNode) As Boolean
        Dim retVal As Boolean

        retVal = True
        Select Case node.Text
            Case getString("D0005F0089"), getString("D0005F0088"), getString("D0024F0007"), _
                 (getString("D0104F0070") & Space(1) & getString("D0033F0010")), getString("D0020F0011"), _
                 (getString("D0104F0064") & Space(1) & getString("D0104F0032")), getString("D0104F0073")
            ' Only a non-matching text reaches this branch; the empty Case above keeps the initial
            ' True.
            Case Else
                retVal = False
        End Select

        Return retVal

    End Function

    ''' <summary>
    ''' For each child, a checked child is recursed into before SetOptionColor is applied to it, so
    ''' its descendants are colored first. An unchecked child is colored but its subtree is not
    ''' visited.
    ''' </summary>
    Private Sub SetOptionColorNestNode(ByVal node As TreeNode, ByVal chk As Boolean)
        If node.Nodes.Count > 0 Then
            For Each childNode As TreeNode In node.Nodes
                If childNode.Checked = True Then
                    If _isCheckUseRootNode Then
                        SetOptionColorNestNode(childNode, chk)
                    Else
                        ' childNode.Parent is the node being iterated, so this test gives the same
                        ' answer on every pass. When it matches, Exit For fires at the first
                        ' checked child. That child and all later siblings are then left without
                        ' SetOptionColor, while earlier unchecked siblings have already been
                        ' colored.
                        If IsFixedCheckedChildNode(childNode.Parent) Then
                            Exit For
                        End If
                        SetOptionColorNestNode(childNode, chk)
                    End If

                End If
                SetOptionColor(childNode, chk)
            Next childNode
        End If
    End Sub

    Private Sub optionsGroup_Enter(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles optionsGroup.Enter
    End Sub


    ''' <summary>
    ''' 印刷ダイアログ表示後の設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrintDialog_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' After this point SetOptionColorNestNode applies the fixed-text stop. Calls made before
        ' the dialog is first shown use whatever value the field held then.
        Me._isCheckUseRootNode = False
    End Sub

    ''' <summary>
    ''' 出力オプションチェックボックス表示情報
    ''' </summary>
    Public Class OptionCheckBox

        Public CheckBox As CheckBox
        Public Checked As Boolean = False
        Public DefaultValue As Boolean = False

        ''' <summary>
        ''' Both Checked and DefaultValue start False.
        ''' </summary>
        Public Sub New(ByVal checkBox As CheckBox)
            Me.CheckBox = checkBox
            Me.Checked = False
            Me.DefaultValue = False
        End Sub
        ''' <summary>
        ''' Chains to the single-argument constructor, then sets both fields to the same value, so
        ''' the initial checked state always equals the default.
        ''' </summary>
        Public Sub New(ByVal checkBox As CheckBox, ByVal defaultValue As Boolean)
            Me.New(checkBox)
            Me.Checked = defaultValue
            Me.DefaultValue = defaultValue
        End Sub
    End Class

    ''' <summary>
    ''' レポート印刷対象
    ''' </summary>
    Public Class ReportObject
        Public No As GlobalModule.ReportNo
        Public Index As Integer
        Public Name As String
        ''' <summary>
        ''' OK -> null の順で遷移し、この値が true の場合に連続印刷する
        ''' </summary>
        Public FixedChecked As Boolean? = Nothing
        ''' <summary>
        ''' レポートのオプション
        ''' </summary>
        Public OptionPanel As Panel = Nothing
        ''' <summary>
        ''' 同一パネルに存在するレポートのオプション
        ''' </summary>
        Public Options As List(Of OptionCheckBox) = New List(Of OptionCheckBox)

        ' Excelの場合 trueを設定（シート選択のため）
        Public IsMulti As Boolean = False
        ''' <summary>
        ''' Starts as an empty list, but the Reports setter accepts any value, including Nothing.
        ''' </summary>
        Private reportsList As List(Of ReportSheet) = New List(Of ReportSheet)

        Property Reports As List(Of ReportSheet)
            Get
                Return reportsList
            End Get
            Set(value As List(Of ReportSheet))
                reportsList = value
            End Set
        End Property

        Public Sub New(ByVal no As GlobalModule.ReportNo, ByVal idx As Integer, ByVal name As String)
            Me.No = no
            Me.Index = idx
            Me.Name = name
        End Sub

        ''' <summary>
        ''' Only this constructor gives FixedChecked a value; the three-argument one leaves it
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal no As GlobalModule.ReportNo, ByVal idx As Integer, ByVal name As String, ByVal fixedChecked As Boolean)
            Me.New(no, idx, name)
            Me.FixedChecked = fixedChecked
        End Sub

        ''' <summary>
        ''' Controls that show items through ToString display the report name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.Name
        End Function
    End Class

    ''' <summary>
    ''' 出力オプションで追加されるレポート印刷対象
    ''' </summary>
    Public Class SubReportObject
        Public MainNo As GlobalModule.ReportNo
        Public Index As Integer
        Public OptionIndex As Integer
        Public Name As String

        Public Sub New(ByVal mainNo As GlobalModule.ReportNo, ByVal idx As Integer, ByVal optionIndex As Integer, ByVal name As String)
            Me.MainNo = mainNo
            Me.Index = idx
            Me.OptionIndex = optionIndex
            Me.Name = name
        End Sub

        Public Overrides Function ToString() As String
            Return Me.Name
        End Function
    End Class

    ''' <summary>
    ''' Each member is a distinct power of two, so members combine with Or. For example, System Or
    ''' SPC is 17, and testing with And 16 finds SPC in it.
    ''' </summary>
    <Flags()> _
    Private Enum ExistsTS As Integer
        System = 1
        CentralControl = 2
        HeatExchange = 4
        ERVKit = 8
        SPC = 16
        IsometricView = 32
    End Enum

    Public Enum GetPageCntMode As Integer
        AddReport = 0
        RemoveReport = 1
        ChangeOption = 2
        Total = 3
    End Enum

    Public Enum OutdoorIndoorProfileItems As Integer
        Input = 0
        Specified = 1
        Floor = 2
        IndoorTagName = 3
        OutdoorTagName = 4
        RoomName = 5
        IndoorType = 6
        ACLoad = 7
        OnCoilTemp = 8
        OnCoilTempIndoor = 9
        OnCoilTempDBC = 10
        OnCoilTempWBC = 11
        OnCoilTempOutdoor = 12
        OnCoilTempOutdoorDBC = 13
        OnCoilTempOutdoorWBC = 14
        Cooling = 15
        CoolingTC = 16
        CoolingSC = 17
        HeatingTC = 18
        InputFanSpeed = 19
        AirFlowRate = 20
        ESP = 21
        IndoorUnitQty = 22
        Output = 23
        OfferedIndoorUnit = 24
        OfferedIu_IndoorType = 25
        OfferedIu_ModelName = 26
        OfferedIu_CapacityCode = 27
        OfferedIu_CoolingCapacityRated = 28
        OfferedIu_SensibleCapacityRated = 29
        OfferedIu_CoolingCapacityCorrected = 30
        OfferedIu_SensibleCapacityCorrected = 31
        OfferedIu_FanSpeed = 32
        OfferedIu_AirVolume = 33
        OfferedIu_ESP = 34
        OfferedIu_DN5dSetting = 35
        OfferedIu_JumperSetting = 36
        OfferedIu_AdditionalStaticPressure = 37
        OfferedIu_AirVolumeWithNoAddtional = 38
        OfferedIu_SoundLavel = 39
        OfferedIu_PowerSupply = 40
        OfferedIu_PowerInput = 41
        OfferedIu_Demension = 42
        OfferedIu_Weight = 43
        OutdoorUnit = 44
        Ou_ModelName = 45
        Ou_CapacityCode = 46
        Ou_ModulesCombination = 47
        Ou_ModulesCombinationHeader = 48
        Ou_ModulesCombinationFollower = 49
        Ou_CoolingCapacity = 50
        Ou_CoolingCapacityCorrected = 51
        Ou_CoolingCapacityRatedT3 = 52
        Ou_CoolingCapacityRatedT1 = 53
        Ou_PowerInput = 54
        Ou_PowerInputCorrected = 55
        Ou_PowerInputRatedT3 = 56
        Ou_PowerInputRatedT1 = 57
        Ou_PowerSupply = 58
        Ou_PipingConnection = 59
        Ou_PipingConnectionLiquid = 60
        Ou_PipingConnectionGas = 61
        Ou_PipingConnectionBalance = 62
        Ou_Dimension = 63
        Ou_Weight = 64
        Ou_SystemCombinationRatio = 65
        Ou_VrfSystemQty = 66
        Ou_NumberOfIndoorUnits = 67
    End Enum

    Public Enum OutputFrom As Integer
        FromProfile = 0
        FromElse = 1
    End Enum

    Public Enum OutputQuality As Integer
        Low = 0
        Medium = 1
        High = 2
    End Enum

    Public Enum TabPageIndex As Integer
        Printing = 0
        SubmittalData = 1
        SalesData = 2
        PDFMergeSettings = 3
        OutputProfiles = 4
    End Enum

End Class

''' <summary>
''' Keeps the full name for lookups and a shortened copy for display.
''' </summary>
Public Class OutputTubingSystem
    Private _key As Integer
    Private _fullName As String
    Private _dispName As String = ""

    Public Property Key() As Integer
        Get
            Return _key
        End Get
        Set(ByVal value As Integer)
            _key = value
        End Set
    End Property

    Public Property FullName() As String
        Get
            Return _fullName
        End Get
        Set(ByVal value As String)
            ' Changing the full name here does not refresh _dispName, so ToString keeps showing
            ' the text derived in the constructor.
            _fullName = value
        End Set
    End Property

    Public Sub New(ByVal key As Integer, ByVal name As String)
        _key = key
        _fullName = name
        ' Computed once from the constructor argument with a limit of 18, so long names appear
        ' shortened while FullName keeps the whole text.
        _dispName = TextTools.SetEllipsis(name, 18, False)
    End Sub

    Public Overrides Function ToString() As String
        Return _dispName
    End Function
End Class
