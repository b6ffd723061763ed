' Stand-in for the SAF type library Mellaria.SAF.SAFTypeLibNET: only the types and members that
' SAFPluginNET uses, in the forms it uses them.
Namespace SAFTypeLibNET

    Public Enum SAFLanguageEnum
        sLangDefault = 0
        sLangEnglish = 1
        sLangItalian = 2
    End Enum

    Public Enum SAFPluginTypeEnum
        sPluginImport = 1
        sPluginExport = 2
        sPluginExchange = 3
    End Enum

    Public Interface ISAFCallback
    End Interface

    Public Interface ISAFConnect
    End Interface

    Public Interface ISAFObject
    End Interface

    Public Interface ISAFCollection
        Inherits IEnumerable
        Function Count() As Integer
        Function Item(ByVal Key As Object) As Object
    End Interface

    Public Interface IPluginTypeInfo
        ReadOnly Property ClassName() As String
        ReadOnly Property PluginType() As SAFPluginTypeEnum
        ReadOnly Property Properties() As SAFParamsTypeLib.ISAFParams
        ReadOnly Property SupportedSAFTypes() As ISAFCollection
        ReadOnly Property Description() As ISAFCollection
    End Interface

    Public Interface ISAFPlugin
        Function PluginTypes() As ISAFCollection
        Function CreatePlugin(ByVal Name As String, ByVal Language As SAFLanguageEnum) As Object
    End Interface

    Public Interface ISAFImport
        Property CallBack() As ISAFCallback
        Property Properties() As SAFParamsTypeLib.ISAFParams
        ReadOnly Property ImportFileMask() As String
        Function ImportData(ByVal SAFConnect As ISAFConnect, ByVal FileName As String) As Object
    End Interface

    Public Interface ISAFExport
        Property CallBack() As ISAFCallback
        Property Properties() As SAFParamsTypeLib.ISAFParams
        Function SetOptions(ByVal SAFObject As ISAFObject, ByVal Selection As Object) As Boolean
        Function ExportData(ByVal SAFObject As ISAFObject, ByVal Selection As Object, ByVal FileName As String) As Object
    End Interface

End Namespace

' Stand-in for the SAF type library Mellaria.SAF.SAFParamsTypeLib: SAFPluginNET only passes it on.
Namespace SAFParamsTypeLib

    Public Interface ISAFParams
    End Interface

End Namespace

' Stand-in for the SAF helper library Mellaria.SAF.VB6Helper.
Namespace VB6Helper

    Public Class DispatchUtility
        ''' <summary>
        ''' Calls the named method of the object late bound.
        ''' </summary>
        Public Shared Function InvokeComMethod(ByVal Target As Object, ByVal Name As String, ByVal ParamArray Arguments() As Object) As Object
            Return CallByName(Target, Name, CallType.Method, Arguments)
        End Function
    End Class

End Namespace
