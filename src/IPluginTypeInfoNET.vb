Imports Mellaria.SAF.SAFTypeLibNET

''' <summary>
''' Type library describing a typical SAF plugin type
''' </summary>
Public Interface IPluginTypeInfoNET

#Region "Properties"

    ''' <summary>
    ''' Returns the name of the class configured to process SAF objects dispatched by this plugin type
    ''' </summary>
    Property ClassName() As String

    ''' <summary>
    ''' Returns a collection of SAFLanguageEnum and string values which define the language of the description provided
    ''' </summary>
    Property Description() As Dictionary(Of SAFLanguageEnum, String)

    ''' <summary>
    ''' Returns a constant value identifying whether this is an Import, Export or Exchange plugin type
    ''' </summary>
    Property PluginType() As SAFPluginTypeEnum

    ''' <summary>
    ''' Returns a collection containing XML strings describing object and attribute mappings
    ''' </summary>
    Property Properties() As SAFParamsTypeLib.ISAFParams

    ''' <summary>
    ''' Returns a set of SAF types supported by this plugin
    ''' </summary>
    Property SupportedSAFTypes() As HashSet(Of String)

    ''' <summary>
    ''' True for types read from a .NET plugin assembly and False for types converted from an older
    ''' component plugin, so callers can tell the two apart.
    ''' </summary>
    Property IsNETPlugin() As Boolean

    ''' <summary>
    ''' When not empty, this older class name is hidden from the plugin list instead of ClassName,
    ''' letting a .NET plugin take its place.
    ''' </summary>
    Property ClassToReplace() As String

#End Region

End Interface
