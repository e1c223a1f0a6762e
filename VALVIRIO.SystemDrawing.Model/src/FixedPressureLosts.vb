' A keyed collection of FixedPressureLost records, built from the PressureLosts table of the
' 08_SeerScopData XML data set, and the lookup that turns a tube into a pressure-loss value. The
' constructor adds one item per row and fills it at once, so every item has its key list before
' GetLostValue filters on it. GetLostValue narrows the records by the tube system's division key
' and a pipe position, then chooses one by comparing CheckHP with a capacity. It scales the
' coefficient for the tube's liquid pipe size by the tube length and rounds the result.
Imports System.Collections.Generic
''' <summary>
''' [SeerScopData].PressureLost用FixedData管理クラス。
''' </summary>
Public Class FixedPressureLosts
    Inherits DataFixedKeyCollectionBase(Of FixedPressureLosts, Integer, FixedPressureLost)

#Region "定数"
    Private Const _xmlDataSetName As String = "08_SeerScopData"
    Private Const _xmlTableName As String = "PressureLosts"
#End Region

#Region "XML操作"
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' The data set name is matched without regard to case. If the data set or the table is
        ' missing, the collection stays empty.
        Dim ds As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If (ds IsNot Nothing) AndAlso ds.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = ds.Tables(_xmlTableName)
            For Each dr In dt.Rows
                ' Add returns the item for the row's Key, and ReadFieldXML fills that item from
                ' the same row.
                Me.Add(dr.Item("Key")).ReadFieldXML(dt, dr)
            Next
        End If
    End Sub
#End Region

#Region "アイテム作成"
    ''' <summary>
    ''' Builds the item for a key, with this collection as its owner.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedPressureLost(Me, key)
    End Function
#End Region

    ''' <summary>
    ''' 指定された条件で圧力損失値を求めます。
    ''' </summary>
    ''' <returns>圧力損失値。</returns>
    Public Function GetLostValue(ByVal tb As Tube, ByVal startObject As Object, Optional ByVal pipePos As CalcPressureLostPos = CalcPressureLostPos.None) As Decimal
        'システム区分
        Dim systemOU As FixedOutdoorUnit = If(tb.TubingSystem Is Nothing, Nothing, tb.TubingSystem.GetSystemOuMaster)
        ' With no tubing system or no master outdoor unit there is no division or capacity code to
        ' match, so the loss is 0.
        If systemOU Is Nothing Then
            Return 0.0
        End If
        Dim retValue As Decimal = 0.0
        ' Only tubes with exactly one item at each end are priced. Any other tube returns 0.
        If tb.InItems.Count = 1 AndAlso tb.OutItems.Count = 1 AndAlso tb.TubingSystem IsNot Nothing Then

            'システム区分によるレコードの抽出
            Dim systemDivisionKey As Integer = tb.TubingSystem.SystemDivisionKey
            ' A position of 0 means none was given. A tube whose one downstream item is an indoor
            ' unit is treated as IndoorUnit, and anything else as BetweenBranch.
            If pipePos = 0 Then
                If GlobalModule.GetObjectType(tb.OutItems(0)) = ObjectTypeKeys.室内機 Then
                    pipePos = CalcPressureLostPos.IndoorUnit
                Else
                    pipePos = CalcPressureLostPos.BetweenBranch
                End If
            End If
            ' A record qualifies only if its key list contains the system's division key and its
            ' position equals the resolved one. If none qualifies, the result is 0.
            Dim d As IEnumerable(Of FixedPressureLost) = Me.Where(Function(i) i.SystemDivisonKeys.Contains(systemDivisionKey) AndAlso i.Position = pipePos)
            If d.Any Then
                Dim dd As FixedPressureLost = Nothing
                ' The first qualifying record in the collection's order wins. With CheckHP values
                ' 5, 10 and 16 and a capacity of 10, BetweenBranch (strictly greater) takes 16 and
                ' IndoorUnit (greater or equal) takes 10. MainTube needs CheckHP equal to the
                ' outdoor unit's capacity code. Any other position selects no record.
                Select Case pipePos
                    Case CalcPressureLostPos.MainTube
                        'メイン管の場合
                        dd = (From mp As FixedPressureLost In d Where mp.CheckHP = systemOU.CapacityCode).FirstOrDefault
                    Case CalcPressureLostPos.BetweenBranch
                        'ブランチ間の場合
                        Dim capa As Decimal = tb.TubingSystem.Connection.GetBottomConnectedIndoorUnitsCapacity(
                                                        startObject, GlobalModule.CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing)
                        dd = (From mp As FixedPressureLost In d Where mp.CheckHP > capa).FirstOrDefault
                    Case CalcPressureLostPos.IndoorUnit
                        'ユニット引込の場合
                        Dim capa As Decimal = tb.TubingSystem.Connection.GetBottomConnectedIndoorUnitsCapacity(
                                                        startObject, GlobalModule.CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing)
                        dd = (From mp As FixedPressureLost In d Where mp.CheckHP >= capa).FirstOrDefault
                End Select

                If dd IsNot Nothing Then

                    '液管サイズに対応する値を使用する
                    Dim pipeSize As Decimal = tb.GetPipeSize.Liquid
                    ' Sizes are compared exactly as Decimal literals. A liquid size that is not
                    ' one of the twelve listed leaves the result at 0.
                    If pipeSize = 6.4D Then
                        retValue = dd.Diam64 * tb.Length
                    ElseIf pipeSize = 9.5D Then
                        retValue = dd.Diam95 * tb.Length
                    ElseIf pipeSize = 12.7D Then
                        retValue = dd.Diam127 * tb.Length
                    ElseIf pipeSize = 15.9D Then
                        retValue = dd.Diam159 * tb.Length
                    ElseIf pipeSize = 19.1D Then
                        retValue = dd.Diam191 * tb.Length
                    ElseIf pipeSize = 22.2D Then
                        retValue = dd.Diam222 * tb.Length
                    ElseIf pipeSize = 25.4D Then
                        retValue = dd.Diam254 * tb.Length
                    ElseIf pipeSize = 28.6D Then
                        retValue = dd.Diam286 * tb.Length
                    ElseIf pipeSize = 31.8D Then
                        retValue = dd.Diam318 * tb.Length
                    ElseIf pipeSize = 38.1D Then
                        retValue = dd.Diam381 * tb.Length
                    ElseIf pipeSize = 44.5D Then
                        retValue = dd.Diam445 * tb.Length
                    ElseIf pipeSize = 50.8D Then
                        retValue = dd.Diam508 * tb.Length
                    End If
                End If
            End If
        End If
        ' Rounds to four decimals, with halves rounded away from zero. For example, a coefficient
        ' of 0.0123 over a length of 7.5 gives 0.09225, which is returned as 0.0923.
        Return Math.Round(retValue, 4, MidpointRounding.AwayFromZero)
    End Function

End Class
