' Stand-in for the older COM plugin list, ProgId SAFPlugin.SAFPluginImpl: it lists the plugin
' types of the older plugin library that stubs/SAFPlugin/Legacy.vb provides.
Imports System.Runtime.InteropServices
Imports Mellaria.SAF.SAFParamsTypeLib
Imports Mellaria.SAF.SAFTypeLibNET

Namespace SAFPlugin

    <ProgId("SAFPlugin.SAFPluginImpl")>
    Public Class SAFPluginImpl
        Implements ISAFPlugin

        Public Function PluginTypes() As ISAFCollection Implements ISAFPlugin.PluginTypes
            Return CreateObject("Legacy.DefaultPlugin").PluginTypes
        End Function

        ''' <summary>
        ''' Name is Library.Class, and the library's DefaultPlugin creates the class.
        ''' </summary>
        Public Function CreatePlugin(ByVal Name As String, ByVal Language As SAFLanguageEnum) As Object Implements ISAFPlugin.CreatePlugin
            Return CreateObject(Left$(Name, InStr(Name, ".")) & "DefaultPlugin").CreatePlugin(Mid$(Name, InStr(Name, ".") + 1), Language)
        End Function
    End Class

    ''' <summary>
    ''' A keyed collection, handed on to Microsoft.VisualBasic.Collection: Item throws on a missing key.
    ''' </summary>
    Public Class SAFCollection
        Implements ISAFCollection

        Private ReadOnly mItems As New Collection

        Public Sub Add(ByVal Item As Object, Optional ByVal Key As String = Nothing)
            mItems.Add(Item, Key)
        End Sub

        Public Function Count() As Integer Implements ISAFCollection.Count
            Return mItems.Count
        End Function

        Public Function Item(ByVal Key As Object) As Object Implements ISAFCollection.Item
            Return mItems(Key)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    Public Class PluginTypeInfo
        Implements IPluginTypeInfo

        Public Property ClassName As String Implements IPluginTypeInfo.ClassName
        Public Property PluginType As SAFPluginTypeEnum Implements IPluginTypeInfo.PluginType
        Public Property Properties As ISAFParams Implements IPluginTypeInfo.Properties
        Public Property SupportedSAFTypes As ISAFCollection Implements IPluginTypeInfo.SupportedSAFTypes
        ''' <summary>
        ''' Keyed by CStr of the SAFLanguageEnum value.
        ''' </summary>
        Public Property Description As ISAFCollection Implements IPluginTypeInfo.Description
    End Class

End Namespace
