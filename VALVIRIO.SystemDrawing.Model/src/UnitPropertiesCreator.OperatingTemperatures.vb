''' <summary>
''' Creates Unit Properties ( DataSources )
''' </summary>
Partial Public Class UnitPropertiesCreator

#Region "Common"

    ''' <summary>
    ''' Visible only inside UnitPropertiesCreator and nested classes such as DataSourceCreator.
    ''' </summary>
    Private Enum OperatingTemperatures As Integer
        ''' <summary>
        ''' Explicit values keep integer conversions stable if members are reordered.
        ''' </summary>
        Cooling = 0
        Heating = 1
    End Enum

#End Region

#Region "DataSourceCreator"

    Partial Private Class DataSourceCreator

    End Class

#End Region ' DataSourceCreator

End Class
