Option Compare Text

Imports System.Runtime.InteropServices
Imports Mellaria.SAF.SAFTypeLibNET

''' <summary>
''' Class implementing the ISAFPlugin interface
''' </summary>
<ProgId("SAFPluginImpl_NET.SAFPluginImpl")>
Public Class SAFPluginImpl
    Implements ISAFPluginNET

#Region "Plugin Implementation"

    ''' <summary>
    ''' Holds the assemblies loaded by PluginTypes, keyed by full file path with case ignored, so
    ''' CreatePlugin can reuse them without loading them again.
    ''' </summary>
    Private mPlugins As Dictionary(Of String, Reflection.Assembly)

    Private Function PluginTypes() As HashSet(Of IPluginTypeInfoNET) Implements ISAFPluginNET.PluginTypes
        Dim lSAFPlugins As ISAFPlugin = Nothing
        Dim lVB6PluginsCol As ISAFCollection = Nothing
        Dim lPluginTypeInfo As IPluginTypeInfoNET
        Dim lPluginTypes As HashSet(Of IPluginTypeInfoNET) = Nothing
        Dim lVB6PluginTypeClasses As List(Of String) = Nothing
        Dim lClassName As String
        Dim lDir As String
        Dim lPluginDetail As Object = Nothing
        Dim lPluginType As IPluginTypeInfo
        Dim lFileName As String
        Dim lFileExt As String
        Dim lSAFPluginFile As String

        'Get net plugins from filesystem
        lDir = Reflection.Assembly.GetAssembly(GetType(SAFPluginImpl)).Location
        ' Keeps the trailing directory separator, so a file name can be appended directly.
        lDir = Left$(lDir, InStrRev(lDir, IO.Path.DirectorySeparatorChar, , vbTextCompare))
        lPluginTypes = New HashSet(Of IPluginTypeInfoNET)
        lVB6PluginTypeClasses = New List(Of String)

        For Each lSAFPluginFile In System.IO.Directory.GetFiles(lDir, "*.dll", IO.SearchOption.TopDirectoryOnly)
            lFileName = lSAFPluginFile.ToUpper
            lFileName = Mid(lSAFPluginFile, InStrRev(lSAFPluginFile, IO.Path.DirectorySeparatorChar, , vbTextCompare) + 1)
            lFileExt = Right(lFileName, 4)
            ' Under Option Compare Text, the = and <> tests ignore case, but StartsWith is a
            ' String method and is not affected by it.
            If lFileExt = ".DLL" AndAlso lFileName <> "SAFPLUGIN.DLL" AndAlso Not lFileName.StartsWith("ww10_") AndAlso lFileName <> "SAFPLUGINNET.DLL" Then
                ' For example, Foo.dll gives Mellaria.SAF.Foo.DefaultPlugin. Each plugin assembly
                ' must expose its entry class under this name.
                lClassName = "Mellaria.SAF." & Left(lFileName, InStr(1, lFileName, ".DLL", CompareMethod.Text) - 1) & ".DefaultPlugin"
                Dim lPluginAssembly As Reflection.Assembly
                ' Files that are not loadable .NET assemblies, such as native DLLs, are skipped.
                Try
                    lPluginAssembly = Reflection.Assembly.LoadFrom(lSAFPluginFile)
                Catch lBadImage As BadImageFormatException
                    Continue For
                Catch lEx As Exception
                    Continue For
                End Try

                If lPluginAssembly IsNot Nothing Then
                    ' The path form matches the one CreatePlugin builds from the same folder.
                    mPlugins(lSAFPluginFile) = lPluginAssembly

                    Dim lPlugin As ISAFPluginNET
                    Try
                        ' The second argument makes the type lookup ignore case. A missing type
                        ' gives Nothing, and a type that does not implement ISAFPluginNET fails
                        ' the conversion inside this Try, so the file is skipped.
                        lPlugin = lPluginAssembly.CreateInstance(lClassName, True)
                    Catch lEX As Exception
                        Continue For 'Error retrieving plugin class, go to next DLL
                    End Try

                    If lPlugin IsNot Nothing Then

                        'Get plugin types
                        For Each lPluginTypeInfo In lPlugin.PluginTypes
                            lPluginTypeInfo.IsNETPlugin = True
                            lPluginTypes.Add(lPluginTypeInfo)
                            ' Entries are stored upper case because List.Contains compares
                            ' exactly, and the lookup below upper-cases in the same way.
                            If lPluginTypeInfo.ClassToReplace = "" Then
                                lClassName = lPluginTypeInfo.ClassName.ToUpper
                            Else
                                lClassName = lPluginTypeInfo.ClassToReplace.ToUpper
                            End If
                            If Not lVB6PluginTypeClasses.Contains(lClassName) Then
                                lVB6PluginTypeClasses.Add(lClassName)
                            End If
                        Next
                    End If
                End If

            End If
        Next

        ' A missing older plugin list leaves only the .NET types in the result.
        Try
            lSAFPlugins = CreateObject("SAFPlugin.SAFPluginImpl")
        Catch
        End Try

        'copy vb6 plugin types not superseded by a .net plugin to the list
        If lSAFPlugins IsNot Nothing Then
            ' A failure while reading the older plugin types leaves only the .NET types in the
            ' result.
            Try
                lVB6PluginsCol = lSAFPlugins.PluginTypes
            Catch
            End Try
            If lVB6PluginsCol IsNot Nothing Then
                For Each lPluginDetail In lVB6PluginsCol
                    lPluginType = CType(lPluginDetail, IPluginTypeInfo)
                    If Not lVB6PluginTypeClasses.Contains(lPluginType.ClassName.ToUpper) Then 'No .net plugin detected for this plugin type, add it to the list of available plugins
                        lPluginTypeInfo = GetPluginType(lPluginType)
                        lPluginTypes.Add(lPluginTypeInfo)
                    End If
                Next
            End If

        Else
            If lPluginDetail IsNot Nothing Then
            End If
        End If

        ' The set compares its entries by reference, so two entries with the same class name both
        ' stay in it.
        Return lPluginTypes
    End Function

    Private Function CreatePlugin(ByVal Name As String, Optional ByVal Language As SAFLanguageEnum = SAFLanguageEnum.sLangEnglish) As ISAFImportExportNET Implements ISAFPluginNET.CreatePlugin

        Dim lPlugin As ISAFPluginNET = Nothing
        Dim lPluginFile As String
        Dim lDir As String

        Dim lSAFPlugin As ISAFImportExportNET = Nothing
        Dim lPluginAssembly As Reflection.Assembly = Nothing
        Dim lTypeName As String

        'Try to get the .net plugin if it exists
        lDir = Reflection.Assembly.GetAssembly(GetType(SAFPluginImpl)).Location
        lDir = Left$(lDir, InStrRev(lDir, IO.Path.DirectorySeparatorChar, , vbTextCompare))
        ' Name is expected as Library.Class. For example, Foo.Bar gives Foo.dll in this folder,
        ' type Mellaria.SAF.Foo.DefaultPlugin, and class name Bar passed to the plugin.
        lPluginFile = Left$(Name, InStr(Name, ".")) & "dll"
        lPluginFile = lDir & lPluginFile

        lTypeName = "Mellaria.SAF." & Left$(Name, InStr(Name, ".")) & "DefaultPlugin"

        If mPlugins.ContainsKey(lPluginFile) Then
            lPluginAssembly = mPlugins(lPluginFile)
        Else
            ' An assembly loaded here is not added to mPlugins, and a load failure leaves
            ' lPluginAssembly as Nothing, so the older component plugin is tried.
            If IO.File.Exists(lPluginFile) Then
                Try
                    lPluginAssembly = Reflection.Assembly.LoadFrom(lPluginFile)
                Catch lBadImage As BadImageFormatException
                Catch lEx As Exception
                End Try
            End If
        End If

        If lPluginAssembly IsNot Nothing Then
            ' A missing type, or one that does not implement ISAFPluginNET, leaves lPlugin as
            ' Nothing, so the older component plugin is tried.
            lPlugin = TryCast(lPluginAssembly.CreateInstance(lTypeName, True), ISAFPluginNET)
            If lPlugin IsNot Nothing Then lSAFPlugin = lPlugin.CreatePlugin(Mid$(Name, InStr(Name, ".") + 1), Language)
        End If

        If lSAFPlugin Is Nothing Then 'Not a .net plugin
            ' A creation failure leaves lSAFPlugin as Nothing, so the method returns Nothing.
            Try
                lSAFPlugin = New SAFPluginImportExportImpl(Name, Language)
            Catch
            End Try

        Else 'Got a .net plugin

            ' Marks the result so callers can tell it came from a .NET assembly.
            lSAFPlugin.IsNETPlugin = True

        End If

        Return lSAFPlugin

    End Function

    ''' <summary>
    ''' Converts an older plugin type description into a PluginTypeInfoNET. IsNETPlugin stays False
    ''' and ClassToReplace stays Nothing.
    ''' </summary>
    Private Function GetPluginType(ByVal PluginType6 As IPluginTypeInfo) As IPluginTypeInfoNET
        Dim lNoOfDescriptions As Integer
        Dim lDescription As String
        Dim lVB6PluginTypeCol As ISAFCollection
        Dim lPluginTypeInfo As IPluginTypeInfoNET
        Dim lVB6Type As String

        lPluginTypeInfo = New PluginTypeInfoNET
        lPluginTypeInfo.ClassName = PluginType6.ClassName
        lPluginTypeInfo.PluginType = PluginType6.PluginType
        lPluginTypeInfo.Properties = PluginType6.Properties
        lPluginTypeInfo.SupportedSAFTypes = New HashSet(Of String)
        lPluginTypeInfo.Description = New Dictionary(Of SAFLanguageEnum, String)

        lVB6PluginTypeCol = PluginType6.SupportedSAFTypes
        For Each lVB6Type In lVB6PluginTypeCol
            lPluginTypeInfo.SupportedSAFTypes.Add(lVB6Type)
        Next

        lVB6PluginTypeCol = PluginType6.Description

        lNoOfDescriptions = lVB6PluginTypeCol.Count()
        ' Only languages from English to Italian are read. The older collection is keyed by the
        ' language's numeric value as text, for example 1 for a language valued 1.
        For lLanguage As SAFLanguageEnum = SAFLanguageEnum.sLangEnglish To SAFLanguageEnum.sLangItalian
            If lLanguage = SAFLanguageEnum.sLangDefault Then
            Else
                lDescription = ""
                Try
                    If lNoOfDescriptions > 0 Then
                        lDescription = CStr(lVB6PluginTypeCol.Item(CStr(lLanguage)))
                    End If
                Catch
                    ' A missing key throws, so that language is skipped and the others are still
                    ' read.
                    Continue For
                End Try

                ' Empty descriptions are not added, so a language with no text has no dictionary
                ' entry.
                If lDescription <> "" Then lPluginTypeInfo.Description.Add(lLanguage, lDescription)
            End If
        Next

        Return lPluginTypeInfo
    End Function

    Public Sub New()
        ' Paths that differ only in case share one entry.
        mPlugins = New Dictionary(Of String, Reflection.Assembly)(StringComparer.OrdinalIgnoreCase)
    End Sub

#End Region

End Class
