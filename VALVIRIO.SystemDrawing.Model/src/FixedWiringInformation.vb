''' <summary>
''' Holds one wiring-specification record read from an OleDb data reader: its group, display order,
''' load capacity, a stranded-wire flag and a variable number of ValueN columns. GroupKey marks
''' whether the record gives fuse/breaker capacity, minimum wire size or maximum length, the last
''' two each for solid or stranded wire.
''' </summary>
<Serializable> _
Public Class FixedWiringInformation
    Inherits DataFixedKeyObjectItemBase(Of FixedWiringInformations, Integer, FixedWiringInformation)

    ''' <summary>グループ区分</summary>
    Public Group As GroupKey = FixedWiringInformation.GroupKey.none
    ''' <summary>負荷番号（表示順序）</summary>
    Public Order As Integer = 0
    ''' <summary>配線定格用負荷容量</summary>
    Public Capacity As Decimal = 0 '配線定格用負荷容量
    ''' <summary>配線項目数</summary>
    Public ValueCount As Integer = 0 '配線項目数
    ''' <summary>より線か否か</summary>
    Public IsStranded As Boolean = False 'より線か否か
    ''' <summary>配線規格項目</summary>
    Public Value() As Decimal '配線項目 + 配線項目の数だけ増やす

    Public Sub New(ByVal ownerCollection As FixedWiringInformations, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>レコードの読込</summary>
    Public Sub ReadField(ByVal dr As OleDb.OleDbDataReader)
        Me.Group = CType(ReadDBInteger(dr, "Group"), FixedWiringInformation.GroupKey)
        Me.Order = ReadDBInteger(dr, "Order")
        Me.Capacity = ReadDBDecimal(dr, "Capacity")
        Me.ValueCount = ReadDBInteger(dr, "ValueCount")
        ' Cast directly from the reader, so a DBNull in IsStranded makes CType throw
        ' InvalidCastException.
        Me.IsStranded = CType(dr("IsStranded"), Boolean)
        ' An upper bound of ValueCount gives ValueCount + 1 slots, and slot 0 is set to zero, so
        ' Value(n) lines up with column "Value" & n. For example, ValueCount 3 reads Value1 to
        ' Value3 into indices 1 to 3. ValueCount 0 leaves only Value(0), and the loop does not
        ' run.
        Me.Value = New Decimal(Me.ValueCount) {}
        Me.Value(0) = Decimal.Zero

        Dim idx As Integer
        For idx = 1 To Me.ValueCount
            Me.Value(idx) = ReadDBDecimal(dr, "Value" & idx.ToString)
        Next
    End Sub

    Public Enum GroupKey As Integer
        none = -1

        ''' <summary>ヒューズNB容量仕様</summary>
        ヒューズNB容量仕様 = 1
        ''' <summary>配線最小太さ 単線</summary>
        配線最小太さ_単線 = 2
        ''' <summary>配線最小太さ より線</summary>
        配線最小太さ_より線 = 3

        ''' <summary>最大こう長 単線</summary>
        最大こう長_単線 = 4
        ''' <summary>最大こう長 より線</summary>
        最大こう長_より線 = 5
    End Enum

End Class
