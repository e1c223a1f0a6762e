' Reports whether any indoor unit falls in a visible 温水 division, by matching its TypeName's first
' character to that division's TypeCode.
Imports Belnedex.DataModel
Imports OBDALIA.Common.TCXml
Imports VRF = Belnedex.VRF.Logic

Partial Public Class TubingSystemErrorCheck

    Public Function IsHWMTargetRegion() As Boolean
        Dim result As Boolean = False

        For Each row As FixedIndoorUnitDivision In FixedDatas.IndoorUnitDivisions.Where(Function(division) division.TypeEnum = FixedIndoorUnitDivision.Types.温水 AndAlso Not division.HideFlag)
            ' Substring(0, 1) throws on an empty TypeName; the first match ends the search.
            If FixedDatas.IndoorUnits.Where(
                Function(indoor) indoor.TypeName.Substring(0, 1) = row.TypeCode.ToString()).Count > 0 Then

                result = True
                Exit For
            End If
        Next

        Return result
    End Function

End Class
