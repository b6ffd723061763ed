Imports Mellaria.SAF.SAFParamsTypeLib
Imports Mellaria.SAF.SAFTypeLibNET

''' <summary>
''' Class defining the type information returned from plugin type information methods
''' </summary>
Public Class PluginTypeInfoNET
    Implements IPluginTypeInfoNET

#Region "Members"

    ''' <summary>
    ''' The collections below stay Nothing until a caller assigns them, and GetPluginType assigns
    ''' empty ones.
    ''' </summary>
    Dim mClassName As String
    Dim mPluginType As SAFPluginTypeEnum
    Dim mSupportedSAFTypes As Collections.Generic.HashSet(Of String)

    Dim mProperties As ISAFParams

    Dim mDescription As Dictionary(Of SAFLanguageEnum, String)

    Dim mIsNETPlugin As Boolean
#End Region

#Region "Properties"

    ''' <summary>
    ''' The members are Private, so callers can reach them only through IPluginTypeInfoNET. This
    ''' flag is False unless a caller sets it.
    ''' </summary>
    Private Property IsNETPlugin() As Boolean Implements IPluginTypeInfoNET.IsNETPlugin
        Get
            Return mIsNETPlugin
        End Get
        Set(ByVal Value As Boolean)
            mIsNETPlugin = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the name of the class configured to process SAF objects dispatched by this plugin type
    ''' </summary>
    Private Property ClassName() As String Implements IPluginTypeInfoNET.ClassName
        Get
            Return mClassName
        End Get
        Set(ByVal Value As String)
            mClassName = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns a collection of SAFLanguageEnum And string values which define the language of the description provided
    ''' </summary>
    Private Property Description() As Dictionary(Of SAFLanguageEnum, String) Implements IPluginTypeInfoNET.Description
        Get
            Return mDescription
        End Get
        Set(ByVal Value As Dictionary(Of SAFLanguageEnum, String))
            mDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns a constant value identifying whether this is an Import, Export Or Exchange plugin type
    ''' </summary>
    Private Property PluginType() As SAFPluginTypeEnum Implements IPluginTypeInfoNET.PluginType
        Get
            Return mPluginType
        End Get
        Set(ByVal Value As SAFPluginTypeEnum)
            mPluginType = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns a collection containing XML strings describing object and attribute mappings
    ''' </summary>
    Private Property Properties() As ISAFParams Implements IPluginTypeInfoNET.Properties
        Get
            Return mProperties
        End Get
        Set(ByVal Value As ISAFParams)
            mProperties = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns a set of SAF types supported by this plugin
    ''' </summary>
    Private Property SupportedSAFTypes() As Collections.Generic.HashSet(Of String) Implements IPluginTypeInfoNET.SupportedSAFTypes
        Get
            ' The set is returned as it is, so callers that add to it change this object.
            Return mSupportedSAFTypes
        End Get
        Set(ByVal Value As Collections.Generic.HashSet(Of String))
            mSupportedSAFTypes = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing by default, and the = "" test in PluginTypes treats Nothing as empty, so such a type
    ''' hides only its own ClassName.
    ''' </summary>
    Public Property ClassToReplace As String Implements IPluginTypeInfoNET.ClassToReplace

#End Region

End Class
