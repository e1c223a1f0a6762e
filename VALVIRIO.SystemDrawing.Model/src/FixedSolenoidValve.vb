''' <summary>
''' Represents one row of the [冷暖切替ユニット] table as an item keyed by an integer and owned by a
''' FixedSolenoidValves collection. The collection's constructor creates each item and calls
''' ReadField at once, while the reader is still on that item's row. ReadField fills only the
''' columns it reads, so ReferKey1, ReferKey2, Count and InTubeSizeup keep their initial values
''' unless other code sets them.
''' </summary>
<Serializable()> _
Public Class FixedSolenoidValve
    Inherits DataFixedKeyObjectItemBase(Of FixedSolenoidValves, Integer, FixedSolenoidValve)

    Public GroupID As Integer = 0 'DBから読み込まない
    Public Order As Integer = 0

    Public DivisionName As String = ""
    Public ModelName As String = ""

    Public ReferKey1 As Integer = 0 '切替冷媒管キー
    Public ReferKey2 As Integer = 0 '冷暖房熱媒管キー

    '総合能力
    Public TotalUnitSize As Double = 0.0#
    Public Count As Integer = 1

    'インチアップが可能かどうか
    Public InTubeSizeup As Boolean = False

#Region "■2016/03/11 依頼No.21・22追加項目"
    '接続可能な室内機の最大台数
    Public MaxIndoorUnits As Integer = 0

    '切替ユニット名称が接続ユニット（リンクシステムの親機）名
    Public IsSeriesHeader As Boolean = False

    '系列キー
    Public SeriesKey As JointSeriesKeys = JointSeriesKeys.None
#End Region

#Region " Public Constructors "
    Public Sub New(ByVal ownerCollection As FixedSolenoidValves, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub
#End Region

#Region " Public Methods "
    Public Sub ReadField(ByVal dr As OleDb.OleDbDataReader)

        ' The display text and ModelName both come from the ModelName column, so they hold the
        ' same string after loading.
        Me._text = dr("ModelName").ToString

        Me.Order = ReadDBInteger(dr, "Order")
        Me.GroupID = ReadDBInteger(dr, "GroupKey")
        Me.DivisionName = dr("DivisionName").ToString
        Me.ModelName = dr("ModelName").ToString
        Me.TotalUnitSize = ReadDBDouble(dr, "TotalUnitSize")

#Region "■2016/03/11 依頼No.21・22追加項目"
        Me.MaxIndoorUnits = ReadDBInteger(dr, "MaxIndoorUnits")

        ' The raw column value is assigned by implicit conversion, without a ReadDB helper.
        Me.IsSeriesHeader = dr("IsSeriesHeader")

        ' CType to an enum does not check the value, so an integer with no matching
        ' JointSeriesKeys member is stored as is.
        Me.SeriesKey = CType(ReadDBInteger(dr, "SeriesKey"), GlobalModule.JointSeriesKeys)
#End Region

    End Sub
#End Region

End Class
