' Loads the indoor unit divisions from the XML data set named 02_IndoorUnit, matched
' case-insensitively, and its IndoorunitDivision table, adding each row by its Key in ascending
' Order and letting the new item read its own fields. If the data set or the table is missing, the
' collection stays empty. ReLinkRelation must run after FixedDatas.RemoteControllers is loaded.
Option Strict On

''' <summary>
''' 室内機区分のまとまりクラス。
''' Fixedデータ用
''' </summary>
''' <remarks></remarks>
Public Class FixedIndoorUnitDivisions
  Inherits DataFixedKeyCollectionBase(Of FixedIndoorUnitDivisions, Integer, FixedIndoorUnitDivision)

#Region "定数"
  ''' <summary>テーブル名</summary>
  Private Const _tableName As String = "室内機区分"

  Private Const _xmlDataSetName As String = "02_IndoorUnit"
  Private Const _xmlTableName As String = "IndoorunitDivision"
#End Region

#Region "コンストラクタ"
  ''' <summary>
  ''' コンストラクタ
  ''' </summary>
  ''' <param name="xmlDataSets"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal xmlDataSets As List(Of DataSet))
    Dim dataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
    If dataSet IsNot Nothing AndAlso dataSet.Tables.Contains(_xmlTableName) Then
      Dim dt As DataTable = dataSet.Tables(_xmlTableName)

      ' Order is converted to an integer column so rows sort numerically; sorting as text would
      ' put "10" before "2".
      dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")

      For Each dr As DataRow In dt.Select("", "IOrder ASC")
        Me.Add(CInt(dr.Item("Key"))).ReadFieldXML(dt, dr)
      Next
    End If
  End Sub
#End Region

#Region "DataStorage用"
  ''' <summary>XMLシリアライズデータ用（一覧全てのセットを行う）</summary>
  ''' <remarks></remarks>
  Public Sub ReLinkRelation()
    'リリンク再構築
    For Each divison In Me
      divison.ReLinkRelation()
    Next
  End Sub
#End Region

#Region "機能メソッド"
  Protected Overrides Function CreateItem(ByVal key As Integer) As Object
    Return New FixedIndoorUnitDivision(Me, key)
  End Function

  Public Function HasUtypeDxKit() As Boolean
    ' AgeNumber re-queries the indoor units for each division. Divisions reporting Mixed0and1 do
    ' not count, only TypeNew divisions with TypeEnum 3 or 4.
    Return DirectCast(Me, IEnumerable(Of FixedIndoorUnitDivision)).Where(Function(div) div.AgeNumber = GlobalModule.AgeNumber.TypeNew AndAlso (div.TypeEnum = 3 OrElse div.TypeEnum = 4)).Any()
  End Function
#End Region

End Class
