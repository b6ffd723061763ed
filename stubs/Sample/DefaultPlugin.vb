' Stand-in for a .NET plugin assembly: SAFPluginNET finds Sample.dll beside it and creates
' Mellaria.SAF.Sample.DefaultPlugin, whose one plugin type, Sample.Reader, replaces the older
' Legacy.Reader.
Imports Mellaria.SAF.SAFPluginNET
Imports Mellaria.SAF.SAFTypeLibNET

Public Class DefaultPlugin
    Implements ISAFPluginNET

    Public Function PluginTypes() As HashSet(Of IPluginTypeInfoNET) Implements ISAFPluginNET.PluginTypes
        Dim lReader As IPluginTypeInfoNET = New PluginTypeInfoNET

        lReader.ClassName = "Sample.Reader"
        lReader.PluginType = SAFPluginTypeEnum.sPluginImport
        lReader.SupportedSAFTypes = New HashSet(Of String) From {"Document"}
        lReader.Description = New Dictionary(Of SAFLanguageEnum, String) From {
            {SAFLanguageEnum.sLangEnglish, "Reads the lines of a text file"},
            {SAFLanguageEnum.sLangItalian, "Legge le righe di un file di testo"}}
        lReader.ClassToReplace = "Legacy.Reader"

        Return New HashSet(Of IPluginTypeInfoNET) From {lReader}
    End Function

    Public Function CreatePlugin(ByVal Name As String, Optional ByVal Language As SAFLanguageEnum = SAFLanguageEnum.sLangEnglish) As ISAFImportExportNET Implements ISAFPluginNET.CreatePlugin
        If Name = "Reader" Then Return New Reader
        Return Nothing
    End Function

End Class

''' <summary>
''' Imports the lines of a text file; it cannot export.
''' </summary>
Public Class Reader
    Implements ISAFImportExportNET

    Public Property Callback As ISAFCallback Implements ISAFImportExportNET.Callback
    Public Property Properties As SAFParamsTypeLib.ISAFParams Implements ISAFImportExportNET.Properties
    Public Property IsNETPlugin As Boolean Implements ISAFImportExportNET.IsNETPlugin
    Public Property Mode As String Implements ISAFImportExportNET.Mode

    Public ReadOnly Property ImportFileMask As String Implements ISAFImportExportNET.ImportFileMask
        Get
            Return "Text files (*.txt)|*.txt"
        End Get
    End Property

    Public Function ImportData(ByVal SAFConnect As ISAFConnect, ByVal FileName As String) As Object Implements ISAFImportExportNET.ImportData
        Return IO.File.ReadAllLines(FileName)
    End Function

    Public Function ExportData(ByVal SAFObject As ISAFObject, ByVal Selection As Object, ByVal FileName As String) As Object Implements ISAFImportExportNET.ExportData
        Return Nothing
    End Function

    Public Function SetOptions(ByVal SAFObject As ISAFObject, ByVal Selection As Object) As Boolean Implements ISAFImportExportNET.SetOptions
        Return False
    End Function

End Class
