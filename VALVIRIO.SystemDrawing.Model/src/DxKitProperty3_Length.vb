''' <summary>
''' DX キット詳細図の管の長さを入力するダイアログ。長さは文書の長さ単位で表示し、
''' OK のとき基底単位に戻して setLength に入れる。
''' </summary>
Public Class DxKitProperty3_Length
    Inherits DialogBaseBase

    Private _document As Document = Nothing

    ''' <summary>入力された長さ (基底単位)。OK で確定する</summary>
    Public setLength As Decimal

    Public Sub New(ByVal document As Document, ByVal length As Decimal)
        MyBase.New()
        InitializeComponent()

        _document = document
        ' setLength starts as the passed length, so a caller that reads it after cancelling gets
        ' the original value back unchanged.
        setLength = length

        Dim unitSetting As UnitSetting = _document.UnitSetting
        _lengthNumericUpDown.DecimalPlaces = unitSetting.GetUnitDigit(GlobalModule.PhysicalUnitType.Length)
        ' The rounding uses the DecimalPlaces set just above, so that line must come first.
        _lengthNumericUpDown.Value = Math.Round(unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Length, length), _lengthNumericUpDown.DecimalPlaces)
        _unitLabel.Text = unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Length, False)
    End Sub

    Private Sub _okButton_Click(sender As Object, e As EventArgs) Handles _okButton.Click
        ' The shown value is converted back to the base unit. After the rounding on load, an
        ' untouched value may not equal the original length.
        setLength = _document.UnitSetting.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Length, TextTools.GetNumValue(_lengthNumericUpDown, False))
    End Sub

End Class
