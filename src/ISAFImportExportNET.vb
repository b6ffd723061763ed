Imports Mellaria.SAF.SAFTypeLibNET

''' <summary>
''' Type library describing basic features of a SAF Plugin
''' </summary>
Public Interface ISAFImportExportNET

#Region "Properties"
    ''' <summary>
    ''' Property to enable interaction with the framework. This should be set to an instance of a
    ''' ISAFCallback implementation. The plugin will pass warning and error messages on this interface.
    ''' </summary>
    WriteOnly Property Callback() As ISAFCallback
    Property Properties() As SAFParamsTypeLib.ISAFParams
    ''' <summary>
    ''' Is empty when the plugin cannot import.
    ''' </summary>
    ReadOnly Property ImportFileMask() As String

#End Region

#Region "Methods"
    ''' <summary>
    ''' Returns Nothing when the plugin cannot import.
    ''' </summary>
    Function ImportData(ByVal SAFConnect As ISAFConnect, ByVal FileName As String) As Object
    ''' <summary>
    ''' Returns Nothing when the plugin cannot export.
    ''' </summary>
    Function ExportData(ByVal SAFObject As ISAFObject, ByVal Selection As Object, ByVal FileName As String) As Object
    Function SetOptions(ByVal SAFObject As ISAFObject, ByVal Selection As Object) As Boolean
    ''' <summary>
    ''' Set to True by SAFPluginImpl.CreatePlugin for plugins created from a .NET assembly.
    ''' </summary>
    Property IsNETPlugin() As Boolean
    Property Mode As String

#End Region

End Interface
