' Holds pipe-size records from [配管サイズテーブル] as FixedTube items in a FixedTubes collection, plus
' FixedTubeSizeTableItem rows built from a DataRow. The FixedTubes constructor reads every table
' row, creating each FixedTube and filling it through ReadField. Find chooses between 2-way and
' 3-way records depending on whether a discharge size is given. GetTubingSizeMergedText turns a
' record's sizes into one label.
#Region " FixedTube class "
<Serializable()> _
Public Class FixedTube
    Inherits DataFixedKeyObjectItemBase(Of FixedTubes, Integer, FixedTube)

    Public Const MaxAddChargeCount As Integer = 5
    Public Const MaxSizeUpIndex As Integer = 5

    Public TubeType As TubeTypes = TubeTypes.None
    Public GasPipeSize As Decimal = 0.0#
    Public LiquidPipeSize As Decimal = 0.0#
    Public DischargePipeSize As Decimal = 0.0#
    ''' <summary>
    ''' This has MaxAddChargeCount elements, indexes 0 to 4, filled from columns AddCharge1 to
    ''' AddCharge5.
    ''' </summary>
    Public AddCharge(MaxAddChargeCount - 1) As Double   'インデックスは0から始まる
    ''' <summary>
    ''' The upper bound is MaxSizeUpIndex, so there are 6 elements. ReadField fills indexes 1 to 5
    ''' from SizeUpID1 to SizeUpID5, and index 0 stays 0.
    ''' </summary>
    Public SizeUpKey(MaxSizeUpIndex) As Integer
    Public SizeUpCoef As Decimal = 0.0#

    Public Order As Integer

    Public Sub New(ByVal ownerCollection As FixedTubes, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    Public Sub ReadField(ByVal dr As OleDb.OleDbDataReader)

        ' Order, Mark and TubeType are converted directly with CType, so a DBNull in these columns
        ' raises InvalidCastException.
        Me.Order = CType(dr("Order"), Integer)

        Me._text = CType(dr("Mark"), String)
        Me.TubeType = CType(dr("TubeType"), TubeTypes)
        Me.GasPipeSize = ReadDBDecimal(dr, "GasPipeSize")
        Me.LiquidPipeSize = ReadDBDecimal(dr, "LiquidPipeSize")
        Me.DischargePipeSize = ReadDBDecimal(dr, "DischargePipeSize")
        Me.SizeUpCoef = ReadDBDecimal(dr, "SizeUpCoef")

        'AddCharge
        For i As Integer = 1 To MaxAddChargeCount
            ' Column i maps to index i-1, so AddCharge1 goes to AddCharge(0).
            AddCharge(i - 1) = ReadDBDouble(dr, "AddCharge" & i.ToString)
        Next

        'SizeUp
        For i As Integer = 1 To MaxSizeUpIndex
            ' Column i maps to index i, so SizeUpID1 goes to SizeUpKey(1).
            SizeUpKey(i) = ReadDBInteger(dr, "SizeUpID" & i.ToString)
        Next

    End Sub

    ''' <summary>
    ''' The result depends only on TubeType and the stored sizes, not on isDischarge or isLiquid.
    ''' </summary>
    Public Function GetTubingSizeMergedText(Optional ByVal delimiter As String = "x", Optional ByVal isDischarge As Boolean = False, Optional ByVal isLiquid As Boolean = False) As String
        'ガス管	や	吐出管	や	液管	を表示

        Dim str As String = ""
        ' Sizes use two decimals with the current culture's separator. For example, a 2-way record
        ' with sizes 15.88 and 9.52 gives "15.88x9.52", and a 3-way record with discharge 12.70
        ' gives "15.88x12.70x9.52".
        str &= GasPipeSize.ToString("0.00")


        If Me.TubeType = TubeTypes._3Way Then
            str &= delimiter & DischargePipeSize.ToString("0.00")
        End If

        str &= delimiter & LiquidPipeSize.ToString("0.00")

        Return str

    End Function


End Class
#End Region

#Region " FixedTubes class "
Public Class FixedTubes
    Inherits DataFixedKeyCollectionBase(Of FixedTubes, Integer, FixedTube)

    Private Const _tableName As String = "配管サイズテーブル"

    Public Sub New(ByVal cn As OleDb.OleDbConnection)
        Dim cm As New OleDb.OleDbCommand("SELECT * FROM [配管サイズテーブル]", cn)
        Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
        While dr.Read = True
            Me.Add(CInt(dr("Key"))).ReadField(dr)
        End While
        End Using
    End Sub

    ''' <summary>
    ''' The Decimal fields are widened to Double for the comparison, so sizes must match exactly.
    ''' The first matching record in enumeration order is returned.
    ''' </summary>
    Public Function Find(ByVal gasPipeSize As Double, ByVal liquidPipeSize As Double, Optional ByVal dischargePipeSize As Double = 0.0#) As FixedTube
        Dim g As FixedTube = Nothing
        ' A discharge size of 0 searches 2-way records only. Any other value searches 3-way
        ' records matching all three sizes.
        Select Case dischargePipeSize
            Case 0.0#
                For Each c As FixedTube In Me
                    If c.TubeType = TubeTypes._2Way AndAlso (c.GasPipeSize = gasPipeSize And _
                    c.LiquidPipeSize = liquidPipeSize) Then
                        Return c
                    End If
                Next
            Case Else
                For Each c As FixedTube In Me
                    If c.TubeType = TubeTypes._3Way AndAlso (c.GasPipeSize = gasPipeSize And _
                    c.LiquidPipeSize = liquidPipeSize And _
                    c.DischargePipeSize = dischargePipeSize) Then
                        Return c
                    End If
                Next
        End Select
        ' g is never assigned, so this returns Nothing when no record matched.
        Return g
    End Function

#Region " DataFixedKeyCollectionBase Members "

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedTube(Me, key)
    End Function
#End Region

End Class
#End Region

#Region "FixedTubeSizeTableItem Class"

Public Class FixedTubeSizeTableItem

    Public TableKey As Integer = 0
    Public Order As Integer = 0
    Public Capacity As Double = 0.0#
    Public GasPipeSize As Double = 0.0#
    Public LiquidPipeSize As Double = 0.0#
    Public GasPipeSize3Way As Double = 0.0#
    Public DischargePipeSize3Way As Double = 0.0#
    Public LiquidPipeSize3Way As Double = 0.0#
    Public HorsePower As Double = 0.0#
    Public UnitRank As Integer = 0

    ''' <summary>
    ''' TableKey, Order and Capacity are assigned without a DBNull check, so those columns must hold
    ''' values. The other fields stay 0 when their column is DBNull.
    ''' </summary>
    Public Sub New(dr As DataRow)
        Me.TableKey = dr("TableKey")
        Me.Order = dr("Order")
        Me.Capacity = dr("Capacity")

        If Not TypeOf dr("GasPipeSize") Is DBNull Then
            Me.GasPipeSize = dr("GasPipeSize")
        End If
        If Not TypeOf dr("LiquidPipeSize") Is DBNull Then
            Me.LiquidPipeSize = dr("LiquidPipeSize")
        End If
        If Not TypeOf dr("GasPipeSize3Way") Is DBNull Then
            Me.GasPipeSize3Way = dr("GasPipeSize3Way")
        End If
        If Not TypeOf dr("LiquidPipeSize3Way") Is DBNull Then
            Me.LiquidPipeSize3Way = dr("LiquidPipeSize3Way")
        End If
        If Not TypeOf dr("DischargePipeSize3Way") Is DBNull Then
            Me.DischargePipeSize3Way = dr("DischargePipeSize3Way")
        End If
        If Not TypeOf dr("HorsePower") Is DBNull Then
            Me.HorsePower = dr("HorsePower")
        End If
        If Not TypeOf dr("UnitRank") Is DBNull Then
            Me.UnitRank = dr("UnitRank")
        End If

    End Sub

End Class

#End Region
