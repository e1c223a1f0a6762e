Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

''' <summary>
''' Holds the product flags for the outdoor unit filter that MainWindow uses when no usable unit
''' fits the region and cycle.
''' </summary>
Friend Class LocalFuncDataBase

    Public IsMultiUnit As Boolean
    Public IsRelay As Boolean

    ''' <summary>
    ''' A unit that is not hidden and whose division belongs to the multi or relay product exactly
    ''' when the matching flag is set.
    ''' </summary>
    Public Function ActiveOUs(ou As FixedOutdoorUnit) As Boolean
        If ou.HideFlag OrElse ou.Division Is Nothing Then Return False
        Return (ou.Division.SystemModelKey = ProductEnum.MULTI) = IsMultiUnit AndAlso
            (ou.Division.SystemModelKey = ProductEnum.RELAY) = IsRelay
    End Function

End Class
