Imports Mellaria.SAF.SAFTypeLibNET
Imports Xunit

Public Class ComponentPluginTests

    Private ReadOnly mPlugins As ISAFPluginNET = New SAFPluginImpl

    ''' <summary>
    ''' xUnit builds a new instance of this class for each Fact, so each test gets its own plugin
    ''' list in this field.
    ''' </summary>
    <Fact>
    Public Sub PluginTypesListsTheOlderTypesThatNoNETTypeReplaces()
        Dim lTypes = mPlugins.PluginTypes
        ' Single throws unless exactly one listed type has this class name, so the older writer
        ' must appear once.
        Dim lWriter = lTypes.Single(Function(t) t.ClassName = "Legacy.Writer")

        Assert.False(lWriter.IsNETPlugin)
        Assert.Equal(SAFPluginTypeEnum.sPluginExport, lWriter.PluginType)
        ' The order Document then Item is the order in which Legacy's DefaultPlugin adds them to
        ' the writer's types, and the comparison is element by element.
        Assert.Equal({"Document", "Item"}, lWriter.SupportedSAFTypes)
        ' Only the English entry is expected because the writer's type adds no Italian text, so
        ' any extra language would fail the equality.
        Assert.Equal(New Dictionary(Of SAFLanguageEnum, String) From {{SAFLanguageEnum.sLangEnglish, "Writes the selected items to a text file"}}, lWriter.Description)
        ' Legacy.Reader is left out because Sample's plugin type names it in ClassToReplace.
        Assert.DoesNotContain(lTypes, Function(t) t.ClassName = "Legacy.Reader")
    End Sub

    <Fact>
    Public Sub CreatePluginWrapsTheOlderImportPlugin()
        Dim lFile = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(lFile, {"first", "second"})

        Dim lReader = mPlugins.CreatePlugin("Legacy.Reader")

        Assert.False(lReader.IsNETPlugin)
        Assert.NotEmpty(lReader.ImportFileMask)
        Assert.Equal({"first", "second"}, lReader.ImportData(Nothing, lFile))
        ' The wrapped Reader implements only ISAFImport, so the test expects Nothing from an
        ' export call.
        Assert.Null(lReader.ExportData(Nothing, {"item"}, lFile))
        ' Legacy's DefaultPlugin gives Nothing for an unknown class, yet Properties is read
        ' directly off the result, so this passes only if CreatePlugin returns an object whose
        ' Properties is Nothing.
        Assert.Null(mPlugins.CreatePlugin("Legacy.Unknown").Properties)
    End Sub

    <Fact>
    Public Sub CreatePluginWrapsTheOlderExportPluginUntilItIsDisposed()
        Dim lFile = IO.Path.GetTempFileName()
        Dim lItems = {"one", "two"}

        Dim lWriter = mPlugins.CreatePlugin("Legacy.Writer")

        Assert.Equal("", lWriter.ImportFileMask)
        ' Writer's SetOptions is True for any enumerable with at least one item, so {"one", "two"}
        ' passes.
        Assert.True(lWriter.SetOptions(Nothing, lItems))
        lWriter.ExportData(Nothing, lItems, lFile)
        Assert.Equal(lItems, IO.File.ReadAllLines(lFile))
        CType(lWriter, IDisposable).Dispose()
        ' Before Dispose the same call returned the written count of 2, so Nothing here shows the
        ' older plugin is no longer used.
        Assert.Null(lWriter.ExportData(Nothing, lItems, lFile))
    End Sub

    <Fact>
    Public Sub LateBoundCreatePluginCallsTheObjectsCreatePlugin()
        Dim lFile = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(lFile, {"first"})
        Dim lReader = SAFPlugin6Functions.CreatePlugin(CreateObject("Legacy.DefaultPlugin"), "Reader", SAFLanguageEnum.sLangEnglish)

        ' The result is the raw Legacy Reader, as Legacy's DefaultPlugin creates it for "Reader".
        Assert.IsAssignableFrom(Of ISAFImport)(lReader)
        ' A plain Object has no CreatePlugin member, so the by-name call must throw
        ' MissingMemberException.
        Assert.Throws(Of MissingMemberException)(Function() SAFPlugin6Functions.CreatePlugin(New Object, "Reader", SAFLanguageEnum.sLangEnglish))
        ' The Late part of the name matches the ProgId of LateDefaultPlugin below, whose
        ' CreatePlugin can only be reached by name.
        Assert.Equal({"first"}, mPlugins.CreatePlugin("Late.Reader").ImportData(Nothing, lFile))
    End Sub

End Class

''' <summary>
''' A plugin library like a VB6 class: its CreatePlugin is reached only by name.
''' </summary>
<Runtime.InteropServices.ProgId("Late.DefaultPlugin")>
Public Class LateDefaultPlugin
    ''' <summary>
    ''' Forwards the name and language to Legacy's DefaultPlugin, so "Reader" gives the Legacy
    ''' Reader and an unknown name gives Nothing.
    ''' </summary>
    Public Function CreatePlugin(ByVal Name As String, ByVal Language As SAFLanguageEnum) As Object
        Return CreateObject("Legacy.DefaultPlugin").CreatePlugin(Name, Language)
    End Function
End Class
