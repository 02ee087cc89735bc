Imports MivoRia

''' <summary>The standards settings file and the state names.</summary>
Public Class StandardsTests

    <Fact>
    Public Sub SettingsFileIsWrittenAndReadBack()
        Directory.CreateDirectory(Common.g_StandardsPath)
        Standards.g_DefaultStandardState = "tx"
        Standards.g_DefaultStandardSubject = "Math"
        Standards.g_AutomaticallyUpdateStandards = True
        ' Clearing first leaves exactly one downloaded entry, which Assert.Single checks after the
        ' reload.
        Standards.g_DownloadedStandards.Clear()
        Standards.g_DownloadedStandards.Add(New Standards.Standard With {.StateCode = "cc", .UpdateDate = New Date(2020, 5, 1)})
        Standards.WriteStandardsXML()

        ' With the values blanked in memory, the assertions below can only pass if
        ' LoadStandardsXML restores them from the written file.
        Standards.g_DefaultStandardState = ""
        Standards.g_DefaultStandardSubject = ""
        Standards.g_AutomaticallyUpdateStandards = False
        Standards.LoadStandardsXML()

        Assert.Equal("tx", Standards.g_DefaultStandardState)
        Assert.Equal("Math", Standards.g_DefaultStandardSubject)
        Assert.True(Standards.g_AutomaticallyUpdateStandards)
        Assert.Equal("cc", Assert.Single(Standards.g_DownloadedStandards).StateCode)
        Assert.Equal(New Date(2020, 5, 1), Standards.g_DownloadedStandards(0).UpdateDate)
    End Sub

    <Fact>
    Public Sub StateNameFromAbbreviation()
        ' The lookup ignores case, since both "TX" and "cc" are found, and an unknown code gives
        ' an empty string instead of an error.
        Assert.Equal("Texas", Standards.StateNameFromAbbrev("TX"))
        Assert.Equal("Common Core", Standards.StateNameFromAbbrev("cc"))
        Assert.Equal("", Standards.StateNameFromAbbrev("zz"))
    End Sub

End Class
