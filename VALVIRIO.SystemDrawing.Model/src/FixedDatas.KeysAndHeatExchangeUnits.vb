' Holds fixed lookup data for a drawing model: integer-valued enum keys for unit classes, a
' temperature category and pipe length checks, plus a table-backed collection of total heat
' exchange units. FixedTotalHeatExchangeUnits runs one query in its constructor and creates one
' FixedTotalHeatExchangeUnit per row through its CreateItem override. Each new item then fills its
' own fields from the same reader row through ReadField. IndoorUnitPowerWiringItem is a
' serializable holder of width strings.
Imports System.Data.OleDb

Partial Public Module FixedDatas

#Region "静的なデータ定数"
    ''' <summary>
    ''' Every numbered member's value equals the number in its name, for example HP12 = 12 and P224
    ''' = 224, and none = 0 marks no class.
    ''' </summary>
    Public Enum UnitClassKeys
        none = 0
        HP2 = 2
        HP3 = 3
        HP4 = 4
        HP5 = 5
        HP8 = 8
        HP10 = 10
        HP12 = 12

        P40 = 40
        P45 = 45
        P50 = 50
        P56 = 56
        P63 = 63
        P80 = 80
        P112 = 112
        P140 = 140
        P160 = 160
        P224 = 224
        P280 = 280

        ' Classes without a number in the name, used by the mid-temperature quotation layout.
        Single_Mid = 1
        ''' <summary>
        ''' The value matches the digits in the name, 290.
        ''' </summary>
        _290Small = 290
    End Enum

    Public Enum TempCategoryKeys
        Midtemp
    End Enum

    ''' <summary>
    ''' Members are in blocks that each start at an explicit value, 1, 51, 101, 151, 175 and 190,
    ''' and count up by one from there. The blocks run 1–22, 51–76, 101–130, 151–174, 175–189 and
    ''' 190–208, so the 151 and 175 blocks end right before the next explicit value. A member added
    ''' at the end of either block would take 175 or 190 and duplicate an existing key.
    ''' </summary>
    Public Enum LengthCheckValueKeys
        冷暖5_配管総延長95kW未満 = 1
        冷暖5_配管総延長95kW以上
        冷暖5_最遠配管相当長
        冷暖5_主配管の最大相当長118kW未満
        冷暖5_主配管の最大相当長118kW以上
        冷暖5_第一分岐後最遠相当長H1_3m超
        冷暖5_第一分岐後最遠相当長H1_3m以下
        冷暖5_室外ユニット間最遠相当長
        冷暖5_室外ユニット接続配管最大相当長
        冷暖5_室内ユニット接続配管最大実長
        冷暖5_分岐部分の最大実長
        冷暖5_室外室内落差H1_H2_3m超_室外上
        冷暖5_室外室内落差H1_H2_3m超_室外下
        冷暖5_室外室内落差H1_H2_3m以下_室外上
        冷暖5_室外室内落差H1_H2_3m以下_室外下
        冷暖5_室内ユニット間落差H2
        冷暖5_外気処理エアコン間
        冷暖5_室外ユニット間落差H3
        冷暖5__例外_主配管の最大相当長_5_6馬力時
        冷暖5__例外_室外室内落差H1_H2_3m以下_室外上_5_6馬力時
        冷暖5__例外_室内ユニット間落差
        冷暖5__例外_室内ユニット接続容量105per超時の室内ユニット間落差
        更新冷暖5_配管総延長100kW未満 = 51
        更新冷暖5_配管総延長100kW以上
        更新冷暖5_最遠配管相当長100kW未満
        更新冷暖5_最遠配管相当長100kW以上
        更新冷暖5_主配管の最大相当長100kW未満
        更新冷暖5_主配管の最大相当長100kW以上118kW未満
        更新冷暖5_主配管の最大相当長118kW以上
        更新冷暖5_主配管の最大実長100kW未満
        更新冷暖5_主配管の最大実長100kW以上118kW未満
        更新冷暖5_主配管の最大実長118kW以上
        更新冷暖5_第一分岐後最遠相当長Li_H1_3m超
        更新冷暖5_第一分岐後最遠相当長Li_H1_3m以下_100kW未満
        更新冷暖5_第一分岐後最遠相当長Li_H1_3m以下_100kW以上
        更新冷暖5_室外ユニット間の最遠相当長_LO
        更新冷暖5_室外ユニット接続配管の最大相当長
        更新冷暖5_室内ユニット接続配管の最大実長
        更新冷暖5_分岐部分の最大実長_100kW未満
        更新冷暖5_分岐部分の最大実長_100kW以上
        更新冷暖5_室外室内落差H1_H2_3m超_室外上
        更新冷暖5_室外室内落差H1_H2_3m超_室外下
        更新冷暖5_室外室内落差H1_H2_3m以下_室外上
        更新冷暖5_室外室内落差H1_H2_3m以下_室外下
        更新冷暖5_室内ユニット間落差H2
        更新冷暖5_外気処理エアコン間
        更新冷暖5_室外ユニット間落差H3
        更新冷暖5__例外_室内ユニット接続容量105per超時の室内ユニット間落差

        冷暖フレックス5_配管総延長_34馬力未満 = 101
        冷暖フレックス5_配管総延長_34馬力以上
        冷暖フレックス5_最遠配管相当長
        冷暖フレックス5_最遠配管実長
        冷暖フレックス5_主配管の最大相当長_42馬力未満_H2_3超
        冷暖フレックス5_主配管の最大相当長_42馬力未満_H2_3以下
        冷暖フレックス5_主配管の最大相当長_42馬力以上
        冷暖フレックス5_主配管の最大実長_42馬力未満_H2_3超
        冷暖フレックス5_主配管の最大実長_42馬力未満_H2_3以下
        冷暖フレックス5_主配管の最大実長_42馬力以上
        冷暖フレックス5_第一分岐後最遠相当長_H1_3m超
        冷暖フレックス5_第一分岐後最遠相当長_H1_3m以下
        冷暖フレックス5_室外ユニット間最遠相当長
        冷暖フレックス5_室外ユニット接続配管最大相当長
        冷暖フレックス5_末端分岐から室内ユニットまでの最大実長
        冷暖フレックス5_冷暖切替_室内最大実長
        冷暖フレックス5_分岐部分の最大実長
        冷暖フレックス5_室外室内落差H1_室外上
        冷暖フレックス5_室外室内落差H1_室外下
        冷暖フレックス5_室内ユニット間落差H2_室外上
        冷暖フレックス5_室内ユニット間落差H2_室外下
        冷暖フレックス5_室外ユニット間落差H3
        冷暖フレックス5_冷暖切替ユニットからの最遠配管相当長
        冷暖フレックス5_冷暖切替ユニットと配線する室内ユニット間の最大実長
        冷暖フレックス5_同一冷暖切替ユニット内の室内ユニット間落差H4
        冷暖フレックス5_224形_400形時の最遠配管相当長
        冷暖フレックス5_450形_775形時の最遠配管相当長
        冷暖フレックス5_850形_1120形時の最遠配管相当長
        冷暖フレックス5_1180形時の最遠配管相当長
        冷暖フレックス5_室内ユニット接続容量105per超時の室内ユニット間落差

        シングルP112ーP160形SPEGミニor暖太郎_配管許容長さ最短 = 151
        シングルP112ーP160形SPEGミニor暖太郎以外_配管許容長さ最短
        シングルP112ーP160形以外_配管許容長さ最短
        シングルP40ーP45形_配管許容長さ最大
        シングルP50ーP80形_配管許容長さ最大
        シングルP112ーP160形SPEGミニor暖太郎_配管許容長さ最大
        シングルP112ーP160形SPEGミニor暖太郎以外_配管許容長さ最大
        シングルP224ーP280形_配管許容長さ最大
        ツインP80ーP160形_配管許容長さ全長
        ツインP224ーP228形相当長_配管許容長さ全長
        ツインP224ーP228形実長_配管許容長さ全長
        トリプルP160形_配管許容長さ全長
        トリプルP224形相当長_配管許容長さ全長
        トリプルP224形実長_配管許容長さ全長
        ダブルツインP224ーP280形相当長_配管許容長さ全長
        ダブルツインP224ーP280形実長_配管許容長さ全長
        ツインP80ーP160形トリプルP160形_分岐配管
        ツインP224ーP228形トリプルP224形_分岐配管
        ダブルツインP224ーP280形室内機接続配管長_分岐配管
        ダブルツインP224ーP280形第1分岐ー室内機配管長_分岐配管
        ツインP80ーP280トリプルP160ーP224形全ての分岐配管の差長
        ダブルツインP224ーP280形全ての第1分岐ー室内機配管の差長
        室内ー室外落差Hシングル_ツイン_トリプル_ダブルツイン共通

        室内ー室内落差hツイントリプルダブルツイン共通

        冷専_シングルP112ーP160形_配管許容長さ最短 = 175
        冷専_シングルP112ーP160形以外_配管許容長さ最短
        冷専_シングルP40ーP56形_配管許容長さ最大
        冷専_シングルP63ーP80形_配管許容長さ最大
        冷専_シングルP112ーP160形_配管許容長さ最大
        冷専_シングルP224ーP280形_配管許容長さ最大
        冷専_室内_室外落差HシングルP63形室外機上
        室内ー室外落差HシングルP63形室外機上以外ツイン上下共通
        冷専_室内ー室内落差Δhツイン
        冷専_ツインP112ーP160形_配管許容長さ全長
        冷専_ツインP224ーP280形相当長_配管許容長さ全長
        冷専_ツインP224ーP280形実長_配管許容長さ全長
        冷専_ツインP112ーP160形_分岐配管
        冷専_ツインP224ーP280形_分岐配管
        冷専_ツイン室内機接続配管の差長_分岐配管の差

        高効率_8ー10HP_最大実長 = 190
        高効率_16HP_省エネと高効率_20HPー25HPと高効率_30HP_省エネ_最大実長
        高効率_16HP_省設置と高効率_100HP_最大実長
        高効率_30HP_省設置と高効率_50HPー60HP_最大実長
        高効率_40と80と120HP_最大実長
        特殊用途_最大実長
        中温小型_2と3HP_最大実長
        中温小型_4と5HP_最大実長
        高効率_8と10HP_室外機下_最大実長_例外1
        高効率_8と10HP_相当長
        高効率_16HP_省エネと20と25HP_相当長
        高効率_16HP__省設置_相当長
        高効率_30HP_省設置と高効率_50HPー60HP_相当長
        高効率_40と80と120HP_相当長
        高効率_100HP_相当長
        高効率_室外機上_落差
        特殊用途_室外機上_落差
        中温2ー5HPと特殊用途_室外機下_落差
        高効率_室外機下_落差
    End Enum
#End Region

End Module




''' <summary>
''' Derives from DataFixedKeyCollection, passing itself as the item type with an Integer key, and
''' adds no members of its own.
''' </summary>
Public Class FixedDataTemplate
    Inherits DataFixedKeyCollection(Of FixedDataTemplate, Integer)

End Class

#Region "全熱交換ユニットデータ"
''' <summary>
''' Holds one row of the 全熱交換ユニット table, identified by the integer Key column and bound to the
''' owning FixedTotalHeatExchangeUnits.
''' </summary>
<Serializable()>
Public Class FixedTotalHeatExchangeUnit
    Inherits DataFixedKeyObjectItemBase(Of FixedTotalHeatExchangeUnits, Integer, FixedTotalHeatExchangeUnit)

    ''' <summary>
    ''' Sort position taken from the Order column; the collection query returns rows in this order.
    ''' </summary>
    Public Order As Integer
    ''' <summary>
    ''' Stored in lower case by ReadField, so lookups against it should use lower-case keys.
    ''' </summary>
    Public ImageKey As String = ""
    ''' <summary>
    ''' ReadField does not assign this, FrequencyKey or HideFlg, so items loaded by the collection
    ''' keep these defaults unless other code sets them.
    ''' </summary>
    Public GenerationKey As TotalHeatExchangeUnitsUnitGenerationKeys = TotalHeatExchangeUnitsUnitGenerationKeys.First
    Public FrequencyKey As Integer = 0
    Public UnitSize As Integer
    Public HideFlg As Boolean = False
    Public DxfFileName As String = ""
    Public Voltage As Integer = 0
    Public CadExportDxfFileName As String = ""

    Public Sub New(ByVal ownerCollection As FixedTotalHeatExchangeUnits, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Reads the current row only, so the caller must have advanced the reader with Read first.
    ''' CInt and CStr throw on a DBNull in Order, SubModelName or UnitSize, while ToString turns a
    ''' DBNull in the name columns into an empty string.
    ''' </summary>
    Public Sub ReadField(ByVal dr As OleDbDataReader)
        Order = CInt(dr("Order"))
        _text = CStr(dr("SubModelName"))
        UnitSize = CInt(dr("UnitSize"))
        ImageKey = dr("ImageName").ToString.ToLower
        DxfFileName = dr("DxfFileName").ToString
        CadExportDxfFileName = dr("CadExportDxfFileName").ToString
        Me.Voltage = GlobalModule.ReadDBInteger(dr, NameOf(Voltage))
    End Sub

    Public ReadOnly Property SubModelName As String
        Get
            Return _text
        End Get
    End Property

    ''' <summary>
    ''' Returns the same value as SubModelName.
    ''' </summary>
    Public ReadOnly Property ModelName As String
        Get
            Return SubModelName
        End Get
    End Property

End Class

Public Class FixedTotalHeatExchangeUnits
    Inherits DataFixedKeyCollectionBase(Of FixedTotalHeatExchangeUnits, Integer, FixedTotalHeatExchangeUnit)
    Private Const _tableName As String = "全熱交換ユニット"

    ''' <summary>
    ''' The connection must already be open, or ExecuteReader throws. Add(key) returns the new item,
    ''' so each row is keyed and filled in one step, and rows come in ascending Order.
    ''' </summary>
    Public Sub New(ByVal cn As OleDbConnection)
        MyBase.New()

        Using cmd As New OleDbCommand("SELECT * FROM [" & _tableName & "] ORDER BY [Order]", cn)
            Using dr As OleDbDataReader = cmd.ExecuteReader()
                While dr.Read
                    Add(CInt(dr("Key"))).ReadField(dr)
                End While
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Supplies the concrete item type to the base collection and ties each item to this collection
    ''' as its owner.
    ''' </summary>
    Protected Overrides Function CreateItem(key As Integer) As Object
        Return New FixedTotalHeatExchangeUnit(Me, key)
    End Function

End Class
#End Region


''' <summary>
''' Width(5) declares six entries, indexes 0 through 5, which start as Nothing, while MinWidth
''' starts as an empty string.
''' </summary>
<Serializable>
Public Class IndoorUnitPowerWiringItem

    Public MinWidth As String = ""
    Public Width(5) As String

    ''' <summary>
    ''' Parameterless constructor; it leaves all fields at their declared initial values.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
