' Builds the four display rows shown for a tube: its length and the diameters of its liquid, gas
' and discharge pipes. Each row pairs a caption looked up by resource key with a value formatted
' in the units of the active system's document. The unit setting and unit texts are stored in
' class fields on every call, so each call overwrites what the previous one left there.
Imports VALVIRIO.DrawingDocument
Imports VALVIRIO.DrawingObjects
Imports VALVIRIO.SystemDrawing.Collections
Imports VALVIRIO.SystemDrawing.Model.CurrentTubingSystemClass
Imports OBDALIA.RU.Common
Imports VALVIRIO.SystemDrawing.Model.UnitPropertiesCreator.ElementBuilder

Partial Public Class UnitPropertiesCreator

#Region "Data Source Creator class"
    ''' <summary>
    ''' DataSource creator class.
    ''' </summary>
    Partial Private Class DataSourceCreator
#Region "Fields"

#End Region
        ''' <summary>
        ''' Get data source 
        ''' </summary>
        ''' <param name="tb">The Tube instance</param>
        ''' <param name="activeSystem">The TubingSystem instance</param>
        ''' <returns>Return list of Unit properties.</returns>
        Public Function GetDataSource(tb As Tube, activeSystem As TubingSystem) As List(Of UnitProperties)

            Dim propertiesList As New List(Of UnitProperties)
            ' The units come from the active system's document, while the diameter texts below are
            ' read through the tube's owner collection document.
            _unitSetting = activeSystem.Document.UnitSetting
            '' set caption & unit
            _temperatureUnit = _unitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
            _lengthUnit = _unitSetting.GetUnitText(PhysicalUnitType.Length, False)
            _diameterUnit = _unitSetting.GetUnitText(PhysicalUnitType.Diameter, False)
            _capacityUnit = _unitSetting.GetUnitText(PhysicalUnitType.Capacity, False)
            _weightUnit = _unitSetting.GetUnitText(PhysicalUnitType.Weight, False)
            _AirFlowUnit = _unitSetting.GetUnitText(PhysicalUnitType.AirFlow, False)

            Dim property0101 As String = String.Empty

            ' Converts the tube length from its base unit into text in the display unit.
            Dim length As String = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, tb.Length, False, False)

            ' The same call is made for each of the three base pipes, so their diameters share one
            ' formatting.
            Dim diameterLiquidTube As String = FixedDatas.GetPipeDiameterText(tb.OwnerCollection.Document, tb.BasePipes.Liquid, True)
            Dim diameterGazTube As String = FixedDatas.GetPipeDiameterText(tb.OwnerCollection.Document, tb.BasePipes.Gaz, True)
            Dim diameterDischargeTube As String = FixedDatas.GetPipeDiameterText(tb.OwnerCollection.Document, tb.BasePipes.Discharge, True)

            property0101 = _resourceUtilInstance.GetString("D0029F0004")
            ' The value joins number and unit with a space, so a length text of 12.5 with unit
            ' text m shows as "12.5 m".
            propertiesList.Add(New UnitProperties(0, property0101, String.Format("{0} {1}", length, _lengthUnit), 0, True))

            property0101 = _resourceUtilInstance.GetString("D0001F0473")
            propertiesList.Add(New UnitProperties(0, property0101, String.Format("{0} {1}", diameterLiquidTube, _diameterUnit), 0, True))

            property0101 = _resourceUtilInstance.GetString("D0001F0474")
            propertiesList.Add(New UnitProperties(0, property0101, String.Format("{0} {1}", diameterGazTube, _diameterUnit), 0, True))

            property0101 = _resourceUtilInstance.GetString("D0001F0180")

            ' Rows appear in the order they are added, with the discharge diameter last.
            propertiesList.Add(New UnitProperties(0, property0101, String.Format("{0} {1}", diameterDischargeTube, _diameterUnit), 0, True))

            ' A new list is built and returned on every call.
            Return propertiesList
        End Function

    End Class
#End Region

End Class
