Imports Mellaria.SAF.SAFPluginNET
Imports Mellaria.SAF.SAFTypeLibNET

''' <summary>
''' Does the SAF host's part: creates the plugin manager by its ProgId, then lists the plugin types
''' (no arguments), or creates the plugin Library.Class and imports the file or exports the items
''' into it (Library.Class file [items...]).
''' </summary>
Module Program

    Function Main(ByVal Arguments() As String) As Integer
        Dim lPlugins As ISAFPluginNET = CreateObject("SAFPluginImpl_NET.SAFPluginImpl")

        If Arguments.Length = 0 Then
            For Each lType In lPlugins.PluginTypes
                Dim lDescription As String = Nothing
                lType.Description.TryGetValue(SAFLanguageEnum.sLangEnglish, lDescription)
                Console.WriteLine("{0}  {1}  .NET: {2}  {3}", lType.ClassName, lType.PluginType, lType.IsNETPlugin, lDescription)
            Next
            Return 0
        End If

        Dim lPlugin = lPlugins.CreatePlugin(Arguments(0), SAFLanguageEnum.sLangEnglish)
        If lPlugin Is Nothing Then
            Console.Error.WriteLine("No plugin answers the name {0}.", Arguments(0))
            Return 1
        End If

        If lPlugin.ImportFileMask <> "" Then
            For Each lItem In lPlugin.ImportData(Nothing, Arguments(1))
                Console.WriteLine(lItem)
            Next
        Else
            Dim lItems = Arguments.Skip(2).ToArray()
            If lPlugin.SetOptions(Nothing, lItems) Then
                Console.WriteLine(lPlugin.ExportData(Nothing, lItems, Arguments(1)))
            End If
        End If

        If TypeOf lPlugin Is IDisposable Then CType(lPlugin, IDisposable).Dispose()
        Return 0
    End Function

End Module
