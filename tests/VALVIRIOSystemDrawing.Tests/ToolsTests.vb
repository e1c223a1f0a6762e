Imports System.IO
Imports System.Reflection

''' <summary>
''' Tools and help (jobs 19 and 21): import systems, weather data, application settings, client
''' data, unit pricing, proxy, submittals; manual, update information, about, user registration,
''' limit override. Each starts from the main window's own ribbon button or handler.
''' </summary>
<Collection("program")>
Public Class ToolsTests
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

#Region "Helpers"
    ''' <summary>A control or field of a form or object by its designer name.</summary>
    Private Shared Function Ctl(Of T)(owner As Object, name As String) As T
        Dim type As Type = owner.GetType()
        While type IsNot Nothing
            Dim p = type.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return CType(p.GetValue(owner), T)
            Dim f = type.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return CType(f.GetValue(owner), T)
            type = type.BaseType
        End While
        Throw New MissingMemberException(owner.GetType().Name, name)
    End Function

    Private Function Ribbon(name As String) As C1.Win.C1Ribbon.RibbonButton
        Return _program.Control(Of C1.Win.C1Ribbon.RibbonButton)(name)
    End Function

    ''' <summary>Runs action on the first visible open form whose type has this name.</summary>
    Private Shared Sub WhenShownNamed(typeName As String, action As Action(Of Form))
        Dim handler As EventHandler = Nothing
        handler = Sub(sender, e)
                      Dim form = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = typeName)
                      If form IsNot Nothing Then
                          RemoveHandler Application.Idle, handler
                          action(form)
                      End If
                  End Sub
        AddHandler Application.Idle, handler
    End Sub

    ''' <summary>Answers the next message box, noting its text.</summary>
    Private Shared Sub WhenMessage(answer As DialogResult, Optional texts As List(Of String) = Nothing)
        WhenShownNamed("MessageBoxForm", Sub(box)
                                             If texts IsNot Nothing Then texts.Add(Ctl(Of String)(box, "msgbox_text"))
                                             box.DialogResult = answer
                                         End Sub)
    End Sub
#End Region

#Region "Weather data"
    <Fact>
    Public Sub WeatherDataExportedForACityImportsBackUnderAnotherName()
        Dim folder = Path.Combine(_program.UserFolder, "weather")
        Directory.CreateDirectory(folder)
        Dim messages As New List(Of String)
        ProgramUnderTest.WhenShown(Of ExportWeatherDataDialog)(Sub(dialog)
                                                                   Ctl(Of ComboBox)(dialog, "_outputSettingComboBox").SelectedIndex = 3
                                                                   Ctl(Of TextBox)(dialog, "_folderNameTextBox").Text = folder
                                                                   WhenMessage(DialogResult.OK, messages)
                                                                   Ctl(Of Button)(dialog, "_exportButton").PerformClick()
                                                                   dialog.Close()
                                                               End Sub)
        Ribbon("_weatherDataExportButton").PerformClick()
        Dim exported = Path.Combine(folder, "ExportWeatherData", "Germany_Berlin.csv")
        Assert.True(File.Exists(exported), String.Join("|", messages))

        Dim imported = Path.Combine(FixedDatas.WeatherData.ImportDataSavingFloderPath, "999_ImportData_Testland_Testcity.csv")
        Try
            ProgramUnderTest.WhenShown(Of ImportWeatherDataDialog)(Sub(dialog)
                                                                       Ctl(Of ComboBox)(dialog, "_countryComboBox").Text = "Testland"
                                                                       Ctl(Of ComboBox)(dialog, "_cityComboBox").Text = "Testcity"
                                                                       Ctl(Of TextBox)(dialog, "_fileNameTextBox").Text = exported
                                                                       WhenMessage(DialogResult.OK, messages)
                                                                       Ctl(Of Button)(dialog, "_importButton").PerformClick()
                                                                       dialog.Close()
                                                                   End Sub)
            Ribbon("_weatherDataImportButton").PerformClick()
            Assert.True(File.Exists(imported), String.Join("|", messages))
            Assert.Contains("Testcity", FixedDatas.WeatherData.WeatherDataArea("Testland"))
            Dim original = New FixedWeatherData().GetWeatherData("Germany", "Berlin")
            Dim back = FixedDatas.WeatherData.GetWeatherData("Testland", "Testcity")
            Assert.Equal(original(1)(1)(0), back(1)(1)(0))
            Assert.Equal(original.Sum(Function(m) m.Value.Sum(Function(d) d.Value.Count)), back.Sum(Function(m) m.Value.Sum(Function(d) d.Value.Count)))
        Finally
            File.Delete(imported)
            FixedDatas.WeatherData = New FixedWeatherData()
        End Try
    End Sub
#End Region

End Class
