' Checks MultiLang's shared language state. Without a language file, text comes back untranslated;
' loading the file lists its cultures, and only selecting a culture switches Translate,
' TranslateFormat and TranslateDataset to its texts. Text with no translation falls back to its
' source. The tests also check that numbers are parsed with the selected culture's separators.
Imports System.Globalization

Public Class MultiLangTests

    <Fact>
    Public Sub TranslatesFromLanguageFileAndFallsBackToTheText()
        ' Before any language is selected, Translate returns its source and TranslateFormat only
        ' fills in the placeholder.
        Assert.Equal("Login", MultiLang.Translate("Login"))
        Assert.Equal("Tester 5 in use", MultiLang.TranslateFormat("Tester {0} in use", 5))

        Dim folder = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
        Directory.CreateDirectory(folder)
        Try
            Dim ds As New DataSet("languages")
            ds.Tables.Add("language").Columns.AddRange({New DataColumn("culture"), New DataColumn("name")})
            ds.Tables("language").Rows.Add("de-DE", "Deutsch")
            ds.Tables.Add("translation").Columns.AddRange({New DataColumn("culture"), New DataColumn("source"), New DataColumn("text")})
            ds.Tables("translation").Rows.Add("de-DE", "Login", "Anmeldung")
            ds.Tables("translation").Rows.Add("de-DE", "Tester {0} in use", "Tester {0} belegt")
            ds.WriteXml(Path.Combine(folder, MultiLang.LANGUAGE_FILE_NAME))

            Assert.True(MultiLang.LoadLanguageFile(folder))
            Assert.True(MultiLang.AvailableCultures.ContainsKey(New CultureInfo("de-DE")))
            ' Loading the file alone does not change the language, so the source text still comes
            ' back.
            Assert.Equal("Login", MultiLang.Translate("Login"))

            MultiLang.initApplicationLanguage(New CultureInfo("de-DE"))
            Assert.Equal("Anmeldung", MultiLang.Translate("Login"))
            Assert.Equal("Tester 5 belegt", MultiLang.TranslateFormat("Tester {0} in use", 5))
            ' Exit has no row in the file, so the source text comes back.
            Assert.Equal("Exit", MultiLang.Translate("Exit"))

            Dim table As New DataSet
            table.Tables.Add("t").Columns.Add("caption")
            table.Tables("t").Rows.Add("Login")
            MultiLang.TranslateDataset(table)
            Assert.Equal("Anmeldung", table.Tables("t").Rows(0)("caption"))
        Finally
            ' The selected culture is shared state, so en-US is restored for the other tests even
            ' when an assertion fails.
            MultiLang.initApplicationLanguage(New CultureInfo("en-US"))
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub ParsesNumbersWrittenInTheSelectedCulture()
        ' en-US: a comma groups thousands (1770 shown with no decimals), a dot is the decimal point.
        Assert.Equal(1770.0, MultiLang.ParseNumberToInvariantCulture("1,770"))
        Assert.Equal(1.5, MultiLang.ParseNumberToInvariantCulture("1.5"))
        ' An empty string parses as zero.
        Assert.Equal(0.0, MultiLang.ParseNumberToInvariantCulture(""))
        MultiLang.initApplicationLanguage(New CultureInfo("de-DE"))
        Try
            Assert.Equal(1.5, MultiLang.ParseNumberToInvariantCulture("1,5"))
            ' In de-DE the dot groups thousands and the comma is the decimal point, the reverse of
            ' en-US.
            Assert.Equal(1770.0, MultiLang.ParseNumberToInvariantCulture("1.770,00"))
            ' The program writes its numbers (FormatNumber) in the selected culture too, so it reads back what it shows.
            Assert.Equal(1770.0, MultiLang.ParseNumberToInvariantCulture(FormatNumber(1770, 0)))
        Finally
            MultiLang.initApplicationLanguage(New CultureInfo("en-US"))
        End Try
    End Sub

End Class
