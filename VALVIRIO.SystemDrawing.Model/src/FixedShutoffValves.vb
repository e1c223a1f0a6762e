''' -------------------------------------------------
''' <summary>
'''     止水弁 FIxedテーブルデータ管理クラス
''' </summary>
''' <remarks></remarks>
''' -------------------------------------------------
Public Class FixedShutoffValves
    Inherits DataFixedKeyCollectionBase(Of FixedShutoffValves, Integer, FixedShutoffValve)


    Private Const _xmlDataSetName As String = "05_Branches"
    Private Const _xmlTableName As String = "ShutoffValve"
    Private Const _xmlTableNamekW As String = "ShutoffValve_kW"

    ''' <summary>
    ''' xmlデータセットを指定してコレクション初期化
    ''' </summary>
    ''' <param name="xmlDataSets">xmlデータセットのリスト</param>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' Both names are upper-cased, so the match ignores case. If no data set matches, the
        ' collection stays empty.
        Dim fixedDataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If fixedDataSet Is Nothing Then Exit Sub
        If fixedDataSet.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = fixedDataSet.Tables(_xmlTableName)
            ' Add creates an entry from each row's Key column, and the new item then reads its own
            ' fields from the same row.
            For Each dr In dt.Rows
                Add(dr.Item("Key")).ReadFieldXML(dt, dr)
            Next
        End If
        ' The kW table is read into the same collection after the ShutoffValve table, so both
        ' tables share one key space.
        If fixedDataSet.Tables.Contains(_xmlTableNamekW) Then
            Dim dt As DataTable = fixedDataSet.Tables(_xmlTableNamekW)
            For Each dr In dt.Rows
                Add(dr.Item("Key")).ReadFieldXML(dt, dr)
            Next
        End If
    End Sub

    ''' <summary>
    ''' 関連データ再リンク
    ''' </summary>
    Public Sub ReLinkRelation()
        ' Run this after FixedDatas.IndoorUnit_Options is loaded. An option that is not present
        ' yet leaves that valve's LDs value as Nothing.
        For Each fixedValue As FixedShutoffValve In Me
            fixedValue.ReLinkRelation()
        Next
    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        ' Gives each key a FixedShutoffValve that is owned by this collection.
        Return New FixedShutoffValve(Me, key)
    End Function

End Class
