Imports Mellaria.SAF.SAFTypeLibNET
Imports Xunit

Public Class NETPluginTests

    Private ReadOnly mPlugins As ISAFPluginNET = New SAFPluginImpl

    <Fact>
    Public Sub PluginTypesListsTheNETPluginTypesBesideTheLibrary()
        ' Single requires Sample.Reader to be listed exactly once.
        Dim lType = mPlugins.PluginTypes.Single(Function(t) t.ClassName = "Sample.Reader")

        Assert.True(lType.IsNETPlugin)
        ' Both descriptions come from the dictionary that Sample's DefaultPlugin fills, keyed by
        ' the language enum.
        Assert.Equal("Reads the lines of a text file", lType.Description(SAFLanguageEnum.sLangEnglish))
        Assert.Equal("Legge le righe di un file di testo", lType.Description(SAFLanguageEnum.sLangItalian))
    End Sub

    <Fact>
    Public Sub CreatePluginLoadsTheNETPluginThatImports()
        Dim lFile = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(lFile, {"first", "second"})

        ' Sample's DefaultPlugin answers the Reader part with a new Reader, which reads the file's
        ' lines.
        Dim lReader = mPlugins.CreatePlugin("Sample.Reader")

        Assert.True(lReader.IsNETPlugin)
        Assert.Equal({"first", "second"}, lReader.ImportData(Nothing, lFile))
    End Sub

    <Fact>
    Public Sub CreatePluginOfANameThatNothingAnswersGivesNothing()
        ' A name with no matching library must give Nothing rather than throw.
        Assert.Null(mPlugins.CreatePlugin("Missing.Reader"))
        ' SAFTypeLib.dll is a .NET assembly beside the library without a DefaultPlugin.
        Assert.Null(mPlugins.CreatePlugin("SAFTypeLib.Reader"))
    End Sub

End Class
