Imports System.IO
Imports MultiLanguageUtility

''' <summary>
''' Points LocalApplicationData at a temporary folder (Mono reads XDG_DATA_HOME on every call,
''' HOME only at start) and copies the shipped workbook into the folder ResourceUtility reads,
''' before the first GetInstance call.
''' </summary>
Friend Module TestData
    Private _home As String

    Friend Function Utility() As ResourceUtility
        If _home Is Nothing Then
            _home = NewFolder()
            Environment.SetEnvironmentVariable("HOME", _home)
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(_home, ".local", "share"))
            Dim dir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Contoso Climate", "SelectionTool", "UserDatas", "Europe")
            Directory.CreateDirectory(dir)
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "languageT.xlsx"), Path.Combine(dir, "languageT.xlsx"))
        End If
        Return ResourceUtility.GetInstance()
    End Function

    Friend Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "mlu-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function
End Module
