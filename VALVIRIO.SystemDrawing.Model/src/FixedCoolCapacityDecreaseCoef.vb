' Loads cooling-capacity reduction rows from an OLE DB table, where each row is a straight-line
' segment from (Length1, Parcent1) to (Length2, Parcent2) for one mark and gas pipe size.
' GetDcreaseCoef picks the first row that fits an outdoor unit's coefficient marks, its first
' tube's gas size and a pipe length. It returns the interpolated percent as a fraction and
' remembers the matched mark in CoefMark.
Imports System.Data.OleDb
<Serializable()> _
Public Class FixedCoolCapacityDecreaseCoef
    Inherits DataFixedKeyObjectItemBase(Of FixedCoolCapacityDecreaseCoefs, Integer, FixedCoolCapacityDecreaseCoef)


    Public Mark As String = ""
    Public GazSize As Decimal = 0 'ガス
    Public Length1 As Decimal = 0
    Public Length2 As Decimal = 0
    Public Parcent1 As Decimal = 0
    Public Parcent2 As Decimal = 0

    Public Sub New(ByVal ownerCollection As FixedCoolCapacityDecreaseCoefs, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub
    '-----------------------------------------------------------------------
    '　Overridesプロパティはありません。
    '-----------------------------------------------------------------------

    Public Sub ReadField(ByVal dr As OleDbDataReader)

        Mark = dr("Mark").ToString
        GazSize = ReadDBDecimal(dr, "GazSize")
        Length1 = ReadDBDecimal(dr, "Length1")
        Length2 = ReadDBDecimal(dr, "Length2")
        Parcent1 = ReadDBDecimal(dr, "Parcent1")
        Parcent2 = ReadDBDecimal(dr, "Parcent2")

    End Sub

    ''' <summary>
    ''' 冷房能力カーブ計算
    ''' </summary>
    Public Function CalcDecreaseCoef(ByVal length As Decimal) As Decimal
        ' Linear interpolation: with L1=10, L2=30, P1=100, P2=90 and length 20, dec=0.5, x=10 and
        ' the result is 95. A length below Length1 extrapolates above Parcent1. Equal lengths make
        ' the Decimal division throw DivideByZeroException.
        Dim dec As Decimal = (Me.Parcent1 - Me.Parcent2) / (Me.Length2 - Me.Length1)
        Dim x As Decimal = length - Me.Length1

        Return Me.Parcent1 - (dec * x)
    End Function

End Class

Public Class FixedCoolCapacityDecreaseCoefs
    Inherits DataFixedKeyCollectionBase(Of FixedCoolCapacityDecreaseCoefs, Integer, FixedCoolCapacityDecreaseCoef)

    Private Const _tableName As String = "冷房能力ダウン係数" 'データベースのカラム


    Public Sub New(cn As OleDbConnection)
        MyBase.New()

        Dim cm As New OleDbCommand("SELECT * FROM [冷房能力ダウン係数]", cn)
        Using dr As OleDbDataReader = cm.ExecuteReader()
        While dr.Read
            Me.Add(CInt(dr("Key"))).ReadField(dr)

        End While
        End Using
    End Sub
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedCoolCapacityDecreaseCoef(Me, key)
    End Function

    Private _mark As String = ""
    Public ReadOnly Property CoefMark As String
        Get
            Return Me._mark
        End Get
    End Property

    ''' <summary>
    ''' 配管長を考慮した冷房特性ダウン係数を計算
    ''' </summary>
    Public Function GetDcreaseCoef(ByVal ou As OutdoorUnit, ByVal length As Decimal) As Decimal
        Dim result As Decimal = 0
        If ou.Master.CoolSpecDownCoef = "" Then
            ' _mark is cleared only on this path. When no row matches, it keeps the previous
            ' call's value.
            Me._mark = ""
            Return result
        End If

        ' Marks are compared exactly, so "A, B" yields " B", which matches no row's "B".
        Dim marks() As String = Split(ou.Master.CoolSpecDownCoef, ",")
        Dim gazSize As Decimal = 0
        If ou.OutItems.Count > 0 AndAlso TypeOf ou.OutItems(0) Is Tube Then
            gazSize = DirectCast(ou.OutItems(0), Tube).GetPipeSize.Gaz
        End If
        If gazSize > 0 Then
            For Each coef As FixedCoolCapacityDecreaseCoef In Me
                If marks.Contains(coef.Mark) AndAlso length <= coef.Length2 AndAlso gazSize = coef.GazSize Then
                    result = coef.CalcDecreaseCoef(length)
                    Me._mark = coef.Mark
                    Exit For
                End If
            Next
        End If

        If result <> 0 Then
            'パーセントを除去
            result = Math.Round(result / 100, 3, MidpointRounding.AwayFromZero)
        End If
        Return result
    End Function


End Class
