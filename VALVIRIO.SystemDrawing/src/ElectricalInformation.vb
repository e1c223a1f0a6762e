' Dialog for viewing and editing the protection device sizes and AWG wire cable sizes of the
' outdoor and indoor units of the active document's active tubing system. The constructor loads
' the system's values into the text boxes, and OK writes the text boxes back to the same system.
' Cancel leaves the system unchanged, and without an active document neither load nor save
' happens.
Imports VALVIRIO.SystemDrawing.Model

Public Class ElectricalInformation

#Region "Initialize"
    ''' <summary>
    ''' Window initialize. Set default value to field.
    ''' </summary>
    Public Sub New(root As Root)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        _root = root

        ' Set DialogBase to right settings. Do not remove 
        initializeWindow(Me)

        Dim title = getString("D0047F0000")
        Me.Text = title
        If _root.ActiveDocument IsNot Nothing Then
            LoadData(_root.ActiveDocument.ActiveSystem)
            ' The "$1" placeholder in the label's text is replaced by the power unit text of the
            ' document's unit setting, so the label follows the chosen unit system.
            _powerInputLabel.Text = _powerInputLabel.Text.Replace("$1", _root.ActiveDocument.UnitSetting.GetUnitText(PhysicalUnitType.Power, False))
        End If
    End Sub
#End Region


#Region "Event"
    Private Sub _okButton_Click(sender As Object, e As EventArgs) Handles _okButton.Click
        If _root.ActiveDocument IsNot Nothing Then

            ' The dialog still returns OK when there is no active document or system, even though
            ' nothing is saved.
            SaveData(_root.ActiveDocument.ActiveSystem)
        End If

        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub _cancelButton_Click(sender As Object, e As EventArgs) Handles _cancelButton.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
#End Region


    Private Sub LoadData(ts As TubingSystem)
        ' The label is hidden first so it stays hidden when no system is active, and the text
        ' boxes then keep their designer values.
        _systemNameLabel.Visible = False
        If ts IsNot Nothing Then
            _systemNameLabel.Text = ts.SystemName
            _systemNameLabel.Visible = True

            _protectionDeviceOutdoorTextBox.Text = ts.OutdoorUnits_ProtectionDevicesSize
            _wireCableOutdoorTextBox.Text = ts.OutdoorUnits_Wirecablesize_AWG
            _protectionDeviceIndoorTextBox.Text = ts.IndoorUnits_ProtectionDevicesSize
            _wireCableIndoorTextBox.Text = ts.IndoorUnits_Wirecablesize_AWG
        End If
    End Sub

    ''' <summary>
    ''' The text is copied as typed, with no check, so an empty box stores an empty string.
    ''' </summary>
    Private Sub SaveData(ts As TubingSystem)
        If ts IsNot Nothing Then
            ts.OutdoorUnits_ProtectionDevicesSize = _protectionDeviceOutdoorTextBox.Text
            ts.OutdoorUnits_Wirecablesize_AWG = _wireCableOutdoorTextBox.Text
            ts.IndoorUnits_ProtectionDevicesSize = _protectionDeviceIndoorTextBox.Text
            ts.IndoorUnits_Wirecablesize_AWG = _wireCableIndoorTextBox.Text
        End If
    End Sub
End Class
