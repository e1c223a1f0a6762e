''' <summary>
''' IMS組み合せ選択
''' Chooses the IMS outdoor unit, one of its combinations (FixedDatas.IMS_Combinations) and an indoor
''' unit for each position of the combination. OK replaces the system's units with the chosen ones
''' (without shapes; SPGDSSdoWrapper.DrawCombinationIMS places them) and keeps the combination.
''' </summary>
Public Class IMS_Selection

#Region "フィールド"
    Private _ts As TubingSystem = Nothing
    Private _outdoorUnits As New List(Of FixedOutdoorUnit)
    Private _combinations As New List(Of FixedIMS_Combination)
    ''' <summary>Position 1 to 5 of the combination → its combo box and the units offered in it.</summary>
    Private _indoorCombos As New SortedList(Of Integer, ComboBox)
    Private _indoorUnits As New Dictionary(Of Integer, List(Of FixedIndoorUnit))
#End Region

    Public Sub New(ByVal ts As TubingSystem)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        initializeWindow(Me)
        _ts = ts
        _indoorCombos.Add(1, _indoorUnitComboBox1)
        _indoorCombos.Add(2, _indoorUnitComboBox2)
        _indoorCombos.Add(3, _indoorUnitComboBox3)
        _indoorCombos.Add(4, _indoorUnitComboBox4)
        _indoorCombos.Add(5, _indoorUnitComboBox5)

        ' The IMS outdoor units the project's region and cycle allow and that have a combination.
        Dim region As SecondRegionKeys = ts.Document.Properties.SecondRegion
        Dim cycle As CycleKeys = ts.Document.Properties.Cycle
        For Each fou As FixedOutdoorUnit In FixedDatas.OutdoorUnits.IMSUnits
            If Not fou.HideFlag AndAlso fou.RegionKeys.Contains(CInt(region)) AndAlso fou.Cycle.Contains(CInt(cycle)) _
                AndAlso FixedDatas.IMS_Combinations.UseableOutdoorUnit(fou.Key) Then
                _outdoorUnits.Add(fou)
                _outdoorUnitComboBox.Items.Add(fou.ModelName)
            End If
        Next

        ' The current combination is shown again.
        If ts.IMSCombination IsNot Nothing Then
            _outdoorUnitComboBox.SelectedIndex = _outdoorUnits.FindIndex(Function(fou) fou.Key = ts.IMSCombination.OutdoorKey)
            _combinationComboBox.SelectedIndex = _combinations.IndexOf(ts.IMSCombination)
        ElseIf _outdoorUnits.Any Then
            _outdoorUnitComboBox.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Offers the combinations of the chosen outdoor unit, each shown by its positions' capacity
    ''' codes.
    ''' </summary>
    Private Sub _outdoorUnitComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _outdoorUnitComboBox.SelectedIndexChanged
        _combinations.Clear()
        _combinationComboBox.Items.Clear()
        If _outdoorUnitComboBox.SelectedIndex < 0 Then Return

        Dim ouKey As Integer = _outdoorUnits(_outdoorUnitComboBox.SelectedIndex).Key
        For Each combi As FixedIMS_Combination In FixedDatas.IMS_Combinations
            If combi.OutdoorKey = ouKey Then
                _combinations.Add(combi)
                _combinationComboBox.Items.Add(String.Join(" + ", combi.IuCapas.Values.Take(combi.SplitCount)))
            End If
        Next
        If _combinations.Any Then
            _combinationComboBox.SelectedIndex = 0
        End If
        refreshIndoorUnits()
    End Sub

    Private Sub _combinationComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _combinationComboBox.SelectedIndexChanged
        refreshIndoorUnits()
    End Sub

    ''' <summary>
    ''' Each position of the combination offers the IMS indoor units of its capacity code and limits;
    ''' the positions past the split count are disabled. A unit of the system at the same position
    ''' stays chosen when it is offered.
    ''' </summary>
    Private Sub refreshIndoorUnits()
        Dim combi As FixedIMS_Combination = Nothing
        If _combinationComboBox.SelectedIndex >= 0 Then
            combi = _combinations(_combinationComboBox.SelectedIndex)
        End If
        _indoorUnits.Clear()
        For Each pos As Integer In _indoorCombos.Keys
            Dim cb As ComboBox = _indoorCombos(pos)
            cb.Items.Clear()
            cb.Enabled = combi IsNot Nothing AndAlso pos <= combi.SplitCount
            If Not cb.Enabled Then Continue For

            Dim units As New List(Of FixedIndoorUnit)
            For Each divUnits In FixedDatas.IMS_Combinations.GetUsableIndoorUnits(combi.Key, _ts.Document.Properties.SecondRegion, _ts.Document.Properties.Cycle, CInt(combi.IuCapas(pos)), CType(pos, UnitIndex))
                units.AddRange(divUnits.Value.Values)
            Next
            _indoorUnits.Add(pos, units)
            For Each fiu As FixedIndoorUnit In units
                cb.Items.Add(fiu.ModelName)
            Next
            If _ts.IndoorUnits.Count >= pos Then
                cb.SelectedIndex = units.IndexOf(_ts.IndoorUnits.ElementAt(pos - 1).Master(False))
            End If
            If cb.SelectedIndex < 0 AndAlso units.Any Then
                cb.SelectedIndex = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Needs a combination and a unit at each of its positions; otherwise the dialog stays open.
    ''' </summary>
    Private Sub _okButton_Click(sender As Object, e As EventArgs) Handles _okButton.Click
        If _combinationComboBox.SelectedIndex < 0 Then Return
        For Each cb As ComboBox In _indoorCombos.Values
            If cb.Enabled AndAlso cb.SelectedIndex < 0 Then Return
        Next

        Dim fou As FixedOutdoorUnit = _outdoorUnits(_outdoorUnitComboBox.SelectedIndex)
        _ts.ClearIMSSystem()
        _ts.IMSCombination = _combinations(_combinationComboBox.SelectedIndex)
        _ts.SetOutdoorUnit = fou
        If fou.Division IsNot Nothing Then
            _ts.SystemDivision = fou.Division
        End If

        Dim ou As OutdoorUnit = _ts.OutdoorUnits.Add()
        ou.Master = fou
        ou.MasterDivision = _ts.SystemDivision
        For Each pos As Integer In _indoorUnits.Keys
            Dim fiu As FixedIndoorUnit = _indoorUnits(pos)(_indoorCombos(pos).SelectedIndex)
            Dim iu As IndoorUnit = _ts.IndoorUnits.Add()
            iu.Master(False) = fiu
            iu.MasterDivision = fiu.Division
        Next
        ' The units get their shapes at once: a caller may refresh and wire the page (the drag and
        ' drop start does) before it runs SPGDSSdoWrapper.DrawCombinationIMS.
        PlaceUnits(_ts)

        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Places the units of the system's IMS combination that have no shape yet: the outdoor unit with
    ''' one connection point per indoor unit, and the indoor units in a row beside it, 200 apart.
    ''' </summary>
    Public Shared Sub PlaceUnits(ts As TubingSystem)
        Dim ou As OutdoorUnit = ts.OutdoorUnits.Typical
        If ou.Shape Is Nothing Then
            ou.Shape = CType(ts.SetIMSOutdoorUnitFunctionPoint(), Belnedex.DrawingObjects.SdoImageShape)
            ou.Shape.Tag = ou
        End If
        Dim pin As New Belnedex.DrawingObjects.SdoPoint(ou.Shape.Pin.X, ou.Shape.Pin.Y - 200)
        For Each iu As IndoorUnit In ts.IndoorUnits
            pin = New Belnedex.DrawingObjects.SdoPoint(pin.X + 200, pin.Y)
            If iu.Shape Is Nothing Then
                iu.Shape = ts.SpgAddSdoImageShape(ts.SdoPage.Shapes, pin, iu.Master(False).ImageViewName(ts.Document.Properties.ShowTopView), ObjectTypeKeys.室内機, ReservedLayerKeys.Unit, False)
                iu.Shape.Tag = iu
            End If
        Next
    End Sub

End Class
