' Wraps a Teigha Transaction; Commit or Abort finishes it, disposes it and clears the field, so
' any later call does nothing.
Imports Teigha.DatabaseServices

<Serializable()>
Public Class CadPageTransaction
    ''' <summary>
    ''' Not serialized, so in a deserialized copy this is Nothing and Commit and Abort do nothing.
    ''' </summary>
    <NonSerialized>
    Private _ta As Transaction = Nothing
    Friend Sub New(ta As Transaction)
        _ta = ta
    End Sub
    Friend ReadOnly Property Ta As Transaction
        Get
            Return _ta
        End Get
    End Property
    Public Sub Commit()
        If _ta IsNot Nothing Then
            _ta.Commit()
            _ta.Dispose()
            _ta = Nothing
        End If
    End Sub
    Public Sub Abort()
        If _ta IsNot Nothing Then
            _ta.Abort()
            _ta.Dispose()
            _ta = Nothing
        End If
    End Sub
End Class
