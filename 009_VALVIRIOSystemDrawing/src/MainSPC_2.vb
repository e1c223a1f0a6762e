Imports VALVIRIO.SystemDrawing.Model

''' <summary>
''' 季節別消費電力
''' Shows the seasonal power consumption charts of the active system (GraphDialog_2, which runs
''' CalSPC) inside this dialog. It opens only for a system that has seasonal power consumption
''' settings in the document.
''' </summary>
Public Class MainSPC_2
    Inherits DialogBaseBase

    Private _graphDialog As GraphDialog_2 = Nothing

    Public Sub New(ByVal root As IDialogArgs)
        MyBase.New(root)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        '共通処理で各コントロールのテキスト、Tag名を設定する
        Me.initializeWindow(Me)

        Dim ts As TubingSystem = _adoc.ActiveSystem
        Dim spc As SeasonalPowerConsumption = _adoc.SeasonalPowerConsumption
        If Not spc.DataSPC.SystemKeyList.Contains(ts.Key) Then
            Return
        End If

        ' The weather of the system's city, as the calculation reads it.
        Dim temperature As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal))) = spc.WeatherData.GetWeatherData(spc.DataSPC.CountryList(ts.Key), spc.DataSPC.CityList(ts.Key))
        Dim outdoorTempMinAndMax = spc.WeatherData.GetOutdoorTempMinAndMax(temperature)
        _graphDialog = New GraphDialog_2(spc.DataSPC, spc, temperature, ts, outdoorTempMinAndMax.MinTemperature.ToString(), outdoorTempMinAndMax.MaxTemperature.ToString())
        _graphDialog.FormBorderStyle = FormBorderStyle.None
        _graphDialog.Dock = DockStyle.Fill
        _graphPanel.Controls.Add(_graphDialog)
        _graphDialog.Show()
        Me.Text = Me.Text & " - " & ts.SystemName
    End Sub

    ''' <summary>
    ''' The active system has seasonal power consumption settings.
    ''' </summary>
    Public ReadOnly Property CanOpen As Boolean
        Get
            Return _graphDialog IsNot Nothing
        End Get
    End Property

    ' Mono difference: Mono's ShowDialog disables every other open form, the GraphDialog_2 placed
    ' in the panel among them, so its chart list could not be used; Windows disables only
    ' top-level windows. The graph is enabled again once this dialog shows, as there.
    Private Sub MainSPC_2_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If _graphDialog IsNot Nothing Then _graphDialog.Enabled = True
    End Sub

    Private Sub _closeButton_Click(sender As Object, e As EventArgs) Handles _closeButton.Click
        Me.Close()
    End Sub

End Class
