Imports Mellaria.SAF.SAFTypeLibNET

''' <summary>
''' Type library describing an implementation of the ISAFPlugin type library
''' </summary>
Public Interface ISAFPluginNET

    ''' <summary>
    ''' Returns a collection of IPluginTypeInfoNET objects detailing the plugin type(s) configured for the current plugin
    ''' </summary>
    Function PluginTypes() As HashSet(Of IPluginTypeInfoNET)

    ''' <summary>
    ''' Creates an instance of a plugin object which implements the ISAFImport/Export type library
    ''' </summary>
    ''' <param name="Name">The name of the plugin class to create</param>
    Function CreatePlugin(ByVal Name As String, Optional ByVal Language As SAFLanguageEnum = SAFLanguageEnum.sLangEnglish) As ISAFImportExportNET

End Interface
