' Holds calculation values and performance figures for a unit, and finds the branch fittings that
' belong to it. The lookup functions read the module's shared Branches and HeaderBranches tables
' by key, check membership before indexing, and return Nothing when the key is absent or SplitType
' rules that fitting out. FirstBranch tries its lookup unconditionally, TripleHeader applies only
' to split type 3 and SecondBranch only to split type 4, while the DTwin functions key on Branch1
' and Branch2.
Option Strict On

Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Module FixedDatas

#Region "史"

#Region "パブリック型定義"

#Region "機能"

#Region "接続図"

#Region "JP データテーブルクラス"

    ''' <summary>
    ''' 中継リスト計算用
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class LCDetailData

        Public Property CalcGamma As Decimal
        Public Property CalcBeta As Decimal

        Public Property ChargelessBeta() As Decimal '除外Ratio

        ''' <summary>
        ''' Figures are kept as text exactly as assigned; nothing here parses or converts them.
        ''' </summary>
        Public Property ConsumptionHeat() As String '消費電流 - Heat
        Public Property ConsumptionCool() As String '消費電流 - Cool
        Public Property RunningCurrentCool() As String '定格電流 - Cool
        Public Property RunningCurrentHeat() As String '定格電流 - Heat
        Public Property SoundPressureOuCool() As String '運転音 - 室外Cool
        Public Property SoundPressureOuHeat() As String '運転音 - 室外Heat
        Public Property SoundPowerOuCool() As String '騒音 - 室外Cool
        Public Property SoundPowerOuHeat() As String '騒音 - 室外Heat
        Public Property SoundPressureIuCool() As String '運転音 - 室内Cool
        Public Property SoundPowerIuCool() As String '騒音 - 室内Cool

        Public Property EER() As String
        Public Property PdesignOU() As String
        Public Property SEER() As String '省エネ'(冷房)
        Public Property AEER() As String
        Public Property ClassOU() As String

        Public Property COP() As String '省エネ - Heat
        Public Property PdesignIDU() As String
        Public Property SCOP() As String '省エネ'(暖房)
        Public Property ACOP() As String
        Public Property ClassIDU() As String

        ''' <summary>
        ''' Branch1 and Branch2 serve directly as Branches keys, so a value with no table entry
        ''' makes the matching DTwin function return Nothing.
        ''' </summary>
        Public Property Branch1() As Integer  '設置台数 - Heat
        Public Property Branch2() As Integer  '設置台数 - Cool

        '分岐データを返す
        Function FirstBranch() As FixedBranch
            ' Checking Contains first means a missing key yields Nothing instead of reaching the
            ' indexer.
            If FixedDatas.Branches.Contains(FirstBranchKey) Then
                Return FixedDatas.Branches(FirstBranchKey)
            End If
            Return Nothing
        End Function

        Function TripleHeader() As FixedHeaderBranch
            ' AndAlso skips the lookup unless SplitType is 3, so split type 4 returns Nothing even
            ' when the key exists.
            If SplitType = 3 AndAlso FixedDatas.HeaderBranches.Contains(FirstBranchKey) Then
                Return FixedDatas.HeaderBranches(FirstBranchKey)
            End If
            Return Nothing
        End Function

        Function SecondBranch() As FixedBranch
            ' Only split type 4 has a second branch; any other type returns Nothing without a
            ' lookup.
            If SplitType = 4 AndAlso FixedDatas.Branches.Contains(SecondBranchKey) Then
                Return FixedDatas.Branches(SecondBranchKey)
            End If
            Return Nothing
        End Function

        Function DTwin1stBranch() As FixedBranch
            If FixedDatas.Branches.Contains(Branch1) Then
                Return FixedDatas.Branches(Branch1)
            End If
            Return Nothing
        End Function

        Function DTwin2ndBranch() As FixedBranch
            If FixedDatas.Branches.Contains(Branch2) Then
                Return FixedDatas.Branches(Branch2)
            End If
            Return Nothing
        End Function

    End Class

#End Region

#End Region

#End Region

#End Region

#End Region

    ''' <summary>
    ''' Explicit values 0, 1 and 2 keep stored integers meaningful if members are reordered.
    ''' </summary>
    Public Enum DataType As Integer
        Production = 0
        Test = 1
        All = 2
    End Enum

End Module
