' Loads the "最大配管長とチャージレス" table once, at construction, into a list sorted by each row's Key. It
' then answers two lookups for an outdoor unit: the maximum pipe length and the chargeless value.
' Both lookups take the pipe sizes from the unit's first Tube item and the size and division key
' from its master. They then scan the rows in ascending Key order and return the value from the
' first row whose unit-size range, liquid size, gas-size range, division keys and target system
' all fit. They return 0 when no row fits.
Imports System.Data.OleDb

''' <summary>
''' 固定値 最大配管長とチャージレスの管理クラス
''' </summary>
''' <remarks></remarks>
Public Class FixedMaxAndChargelessLength
    Private Const _tableName As String = "最大配管長とチャージレス"
    ''' <summary>
    ''' Rows keyed by the table's Key column. Because the list is sorted, the lookups always try
    ''' lower keys first, so row order decides which row wins when several fit.
    ''' </summary>
    Private _dataDic As Generic.SortedList(Of Integer, LineData)

    ''' <summary>
    ''' 配管情報構造体
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure LineData
        ''' <summary>対象ユニット容量(ミニ)</summary>
        Public UnitMin As Integer
        ''' <summary>対象ユニット容量(マキシ)</summary>
        Public UnitMax As Integer
        ''' <summary>対象液管サイズ</summary>
        Public LiquidPipeSize As Decimal
        ''' <summary>対象ガス管サイズ(ミニ)</summary>
        Public GazPipeMin As Decimal
        ''' <summary>対象ガス管サイズ(マキシ)</summary>
        Public GazPipeMax As Decimal
        ''' <summary>最大長さ</summary>
        Public MaxLength As Decimal
        ''' <summary>最大高低差内容量追加(チャージレス)</summary>
        Public Chargeless As Decimal
        ''' <summary>対象室外機機種区分</summary>
        Public OutDivkeys() As String
        ''' <summary>対象システム</summary>
        Public TargetSys As TargetSys
    End Structure

    ''' <summary>
    ''' 対象システムEnm
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum TargetSys
        ''' <summary>全て</summary>
        全て = 0
        ''' <summary>シングルヘッダーのみ</summary>
        シングル = 1
        ''' <summary>シングル除く</summary>
        シングル以外 = 2
    End Enum

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="cn">OLEDBコネクション</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal cn As OleDbConnection)
        ' The list must exist before ReadData fills it, so construction is the only point where
        ' the table is read.
        _dataDic = New Generic.SortedList(Of Integer, LineData)
        ReadData(cn)
    End Sub

    ''' <summary>
    ''' 配管データ読み込み
    ''' </summary>
    ''' <param name="cn">ＯＬＥＤＢコネクション</param>
    ''' <remarks></remarks>
    Private Sub ReadData(ByVal cn As OleDbConnection)
        Using command As OleDbCommand = _
        New OleDbCommand("SELECT * FROM " & _tableName, cn)
        Using reader As OleDbDataReader = command.ExecuteReader
        While reader.Read
            ' Rows with a null Key are skipped entirely and can never be matched.
            If Not IsDBNull(reader.Item("Key")) Then
                Dim wkey As Integer = CType(reader.Item("Key"), Integer)
                Dim data As LineData = Nothing
                data.UnitMin = ReadDBInteger(reader, "UnitMin")
                data.UnitMax = ReadDBInteger(reader, "UnitMax")
                data.LiquidPipeSize = ReadDBDecimal(reader, "LiquidPipeSize")
                data.GazPipeMin = ReadDBDecimal(reader, "GazPipeMin")
                data.GazPipeMax = ReadDBDecimal(reader, "GazPipeMax")
                data.MaxLength = ReadDBDecimal(reader, "MaxLength")
                data.Chargeless = ReadDBDecimal(reader, "Chargeless")
                ' A comma-separated list becomes the array the lookups search, so "1,3" gives
                ' {"1","3"}. Entries are kept exactly as split, including any spaces.
                data.OutDivkeys = Split(reader("TargetOutdoorUnitDivisionkey"), ",")
                data.TargetSys = CType(ReadDBInteger(reader, "TargetSys"), TargetSys)

                ' Add throws when two rows share the same Key, which aborts the constructor.
                _dataDic.Add(wkey, data)
            End If
        End While
        End Using
        End Using
    End Sub

    ''' <summary>
    ''' 最大配管長を取得する
    ''' </summary>
    ''' <param name="ou">室外機</param>
    ''' <param name="isSingle">シングル判定</param>
    ''' <returns>検索された最大長さ</returns>
    ''' <remarks></remarks>
    Public Function GetMaxLength(ByVal ou As OutdoorUnit, _
                                 ByVal isSingle As Boolean) As Decimal
        ' Stays 0 when the first item is not a Tube, when there are no items, or when no row fits,
        ' so callers cannot tell "no match" from a real zero.
        Dim ret As Decimal = 0
        ' Only the first entry of OutItems is checked for pipe sizes. Later items are ignored.
        If ou.OutItems.Count > 0 AndAlso TypeOf (ou.OutItems(0)) Is Tube Then
            Dim tubeItem As Tube = CType(ou.OutItems(0), Tube)
            Dim liquidPipe As Decimal = tubeItem.GetPipeSize.Liquid
            Dim gazPipe As Decimal = tubeItem.GetPipeSize.Gaz
            Dim divkey As Integer = ou.Master.DivisionKey

            For Each data As LineData In _dataDic.Values
                ' Unit size and gas size are inclusive ranges, but the liquid size must be exactly
                ' equal. The integer division key is compared against the text entries split from
                ' the table.
                If data.OutDivkeys.Contains(divkey) AndAlso _
                   ou.Master.UnitSize >= data.UnitMin AndAlso ou.Master.UnitSize <= data.UnitMax AndAlso _
                   liquidPipe = data.LiquidPipeSize AndAlso _
                   gazPipe >= data.GazPipeMin AndAlso gazPipe <= data.GazPipeMax Then


                    '対象システムが合致するか判定する
                    Select Case data.TargetSys
                        ' A row for all systems ends the search whatever isSingle is.
                        Case TargetSys.全て
                            '判定対象外
                            ret = data.MaxLength
                            Exit For

                        ' A single-only row that does not fit isSingle is passed over, and the
                        ' scan continues with higher keys. For example, with key 1 (シングル, 30) and
                        ' key 2 (全て, 50), isSingle False skips key 1 and returns 50.
                        Case TargetSys.シングル
                            If isSingle Then
                                ret = data.MaxLength
                                Exit For
                            End If

                        ' Rows whose TargetSys is none of the three values match no case and are
                        ' also passed over.
                        Case TargetSys.シングル以外
                            If isSingle = False Then
                                ret = data.MaxLength
                                Exit For
                            End If

                    End Select
                End If

            Next
        End If
        Return ret
    End Function

    ''' <summary>
    ''' チャージレスを取得する
    ''' </summary>
    ''' <param name="ou">室外機</param>
    ''' <param name="isSingle">シングル判定</param>
    ''' <returns>検索されたチャージレス</returns>
    ''' <remarks></remarks>
    Public Function GetChargeless(ByVal ou As OutdoorUnit, _
                                 ByVal isSingle As Boolean) As Decimal
        ' Uses the same matching rules and scan order as GetMaxLength, but returns Chargeless from
        ' the first fitting row, or 0 when none fits.
        Dim ret As Decimal = 0
        If ou.OutItems.Count > 0 AndAlso TypeOf (ou.OutItems(0)) Is Tube Then
            Dim tubeItem As Tube = CType(ou.OutItems(0), Tube)
            Dim liquidPipe As Decimal = tubeItem.GetPipeSize.Liquid
            Dim gazPipe As Decimal = tubeItem.GetPipeSize.Gaz
            Dim divkey As Integer = ou.Master.DivisionKey

            For Each data As LineData In _dataDic.Values
                If data.OutDivkeys.Contains(divkey) AndAlso _
                   ou.Master.UnitSize >= data.UnitMin AndAlso ou.Master.UnitSize <= data.UnitMax AndAlso _
                   liquidPipe = data.LiquidPipeSize AndAlso _
                   gazPipe >= data.GazPipeMin AndAlso gazPipe <= data.GazPipeMax Then

                    '対象システムが合致するか判定する
                    Select Case data.TargetSys
                        ' As in GetMaxLength, a row for all systems wins at once, regardless of
                        ' isSingle.
                        Case TargetSys.全て
                            '判定対象外
                            ret = data.Chargeless
                            Exit For

                        Case TargetSys.シングル
                            If isSingle Then
                                ret = data.Chargeless
                                Exit For
                            End If

                        Case TargetSys.シングル以外
                            If isSingle = False Then
                                ret = data.Chargeless
                                Exit For
                            End If

                    End Select
                End If

            Next
        End If
        Return ret
    End Function
End Class
