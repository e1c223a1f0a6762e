' Exercises ResourceUtility against the shipped workbook: language loading, key lookup, fallback
' to English, failure on a missing workbook, and the lang.txt and dataType.txt round trips. It
' also covers ExcelToResourceUtility writing a resx file. Every test takes the shared instance
' from TestData.Utility, so a language loaded in one test persists into the next. Tests that
' switch language therefore reload English before they end.
Imports System.IO
Imports MultiLanguageUtility
Imports MultiLanguageUtility.ResourceUtility

<Collection("ResourceUtility")>
Public Class ResourceUtilityTests

    <Fact>
    Public Sub LoadsShippedWorkbookAndLooksUpText()
        Dim u As ResourceUtility = TestData.Utility()
        u.LoadLanguageResource(LanguageResources.English)
        Assert.False(u.HasError)
        ' After a load, Resouce.resx exists in SourceDirectory next to the workbook.
        Assert.True(File.Exists(Path.Combine(u.SourceDirectory, "Resouce.resx")))
        Assert.Equal("Copy Floor", u.GetString("D0065F0000"))
        ' An unknown key and Nothing both return an empty string rather than throwing.
        Assert.Equal("", u.GetString("D9999F9999"))
        Assert.Equal("", u.GetString(Nothing))
    End Sub

    <Fact>
    Public Sub EmptyLanguageCellsFallBackToEnglishJapaneseHasItsOwnTexts()
        Dim u As ResourceUtility = TestData.Utility()
        u.LoadLanguageResource(LanguageResources.French)
        ' French has no text for this key, so the English text "OK" is returned.
        Assert.Equal("OK", u.GetString("D0019F0052"))
        u.LoadLanguageResource(LanguageResources.Japanese)
        Assert.Equal(LanguageResources.Japanese, u.GetLanguageResource())
        Assert.Equal("閉じる", u.GetString("D0001F0020"))
        Assert.Equal("室内機が接続されていません。", u.GetString("D0001M0015"))
        ' Restores English so that later tests in the collection see the default language.
        u.LoadLanguageResource(LanguageResources.English)
    End Sub

    <Fact>
    Public Sub MissingWorkbookKeepsPreviousTableAndReportsTheError()
        Dim u As ResourceUtility = TestData.Utility()
        u.LoadLanguageResource(LanguageResources.English)
        Dim source As String = u.SourceDirectory
        Try
            ' A fresh empty folder contains no workbook, so the French load fails.
            u.SourceDirectory = TestData.NewFolder()
            u.LoadLanguageResource(LanguageResources.French)
        Finally
            ' Restored in Finally so the shared instance points at the real workbook even if the
            ' load throws.
            u.SourceDirectory = source
        End Try
        Assert.True(u.HasError)
        ' The failed load sets HasError but keeps the previous language and its table.
        Assert.Equal(LanguageResources.English, u.GetLanguageResource())
        Assert.Equal("OK", u.GetString("D0019F0052"))
    End Sub

    <Fact>
    Public Sub GanerateResourceWritesResxIntoTheFolderAndNeedsTheColumn()
        Dim dir As String = TestData.NewFolder()
        File.Copy(Path.Combine(TestData.Utility().SourceDirectory, "languageT.xlsx"), Path.Combine(dir, "languageT.xlsx"))
        Dim x As New ExcelToResourceUtility("languageT.xlsx")
        ' The column argument is a header of the workbook, and the return value is the resx file
        ' name. A header that is not in the workbook throws KeyNotFoundException.
        Assert.Equal("Resouce.resx", x.GanerateResource(dir, "英語"))
        Assert.True(File.Exists(Path.Combine(dir, "Resouce.resx")))
        Assert.Throws(Of KeyNotFoundException)(Function() x.GanerateResource(dir, "タイ語"))
    End Sub

    <Fact>
    Public Sub LanguageFileRoundTrip()
        Dim u As ResourceUtility = TestData.Utility()
        Dim dir As String = TestData.NewFolder()
        ' With no lang.txt in the folder, ReadLanguageFile returns "English".
        Assert.Equal("English", u.ReadLanguageFile(dir))
        u.SetLanguageResource(LanguageResources.German)
        u.WriteLanguageFile(dir)
        Assert.True(File.Exists(Path.Combine(dir, "lang.txt")))
        Assert.Equal(LanguageResources.German, u.ConvertStringToResourceEnum(u.ReadLanguageFile(dir)))
        ' A trailing line feed makes the name unrecognised, so the conversion falls back to
        ' English.
        Assert.Equal(LanguageResources.English, u.ConvertStringToResourceEnum("German" & vbLf))
    End Sub

    <Fact>
    Public Sub DataTypeFileRoundTripAndUnknownNameReadsProduction()
        Dim u As ResourceUtility = TestData.Utility()
        Dim dir As String = TestData.NewFolder()
        u.SetDataType(DataType.Test)
        u.WriteDataTypeFile(dir)
        Assert.Equal("Test", u.ReadDataTypeFile(dir))
        File.WriteAllText(Path.Combine(dir, "dataType.txt"), "Work")
        ' An unrecognised name in dataType.txt reads back as "Production".
        Assert.Equal("Production", u.ReadDataTypeFile(dir))
    End Sub

End Class
