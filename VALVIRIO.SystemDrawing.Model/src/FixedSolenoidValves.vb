''' <summary>
''' Loads every row of the [冷暖切替ユニット] table into FixedSolenoidValve items keyed by the Key column.
''' The reader must be open on the connection, and CreateItem supplies the item type built for each
''' key.
''' </summary>
Public Class FixedSolenoidValves
    Inherits DataFixedKeyCollectionBase(Of FixedSolenoidValves, Integer, FixedSolenoidValve)

    Private Const _tableName As String = "冷暖切替ユニット"

#Region " Public Constructors "
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－

    Public Sub New(ByVal cn As OleDb.OleDbConnection)
        Dim cm As New OleDb.OleDbCommand("SELECT * FROM [冷暖切替ユニット]", cn)
        Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
        While dr.Read = True
            ' Each new item is filled from the current row before Read moves to the next one.
            Me.Add(CInt(dr("Key"))).ReadField(dr)
        End While
        End Using
    End Sub
#End Region

#Region " DataFixedKeyCollectionBase Members "

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedSolenoidValve(Me, key)
    End Function
#End Region

End Class
