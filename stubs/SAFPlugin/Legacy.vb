' Stand-in for an older COM plugin library, ProgId Legacy.DefaultPlugin, with an import plugin
' (Reader) and an export plugin (Writer) working on text files.
Imports System.Runtime.InteropServices
Imports Mellaria.SAF.SAFParamsTypeLib
Imports Mellaria.SAF.SAFTypeLibNET
Imports SAFPlugin

Namespace Legacy

    <ProgId("Legacy.DefaultPlugin")>
    Public Class DefaultPlugin
        Implements ISAFPlugin

        Public Function PluginTypes() As ISAFCollection Implements ISAFPlugin.PluginTypes
            Dim lTypes As New SAFCollection
            Dim lReaderTypes As New SAFCollection, lReaderText As New SAFCollection
            Dim lWriterTypes As New SAFCollection, lWriterText As New SAFCollection

            lReaderTypes.Add("Document")
            lReaderText.Add("Reads the lines of a text file", CStr(SAFLanguageEnum.sLangEnglish))
            lReaderText.Add("Legge le righe di un file di testo", CStr(SAFLanguageEnum.sLangItalian))
            ' The writer has no Italian text.
            lWriterTypes.Add("Document")
            lWriterTypes.Add("Item")
            lWriterText.Add("Writes the selected items to a text file", CStr(SAFLanguageEnum.sLangEnglish))

            lTypes.Add(New PluginTypeInfo With {.ClassName = "Legacy.Reader", .PluginType = SAFPluginTypeEnum.sPluginImport, .SupportedSAFTypes = lReaderTypes, .Description = lReaderText})
            lTypes.Add(New PluginTypeInfo With {.ClassName = "Legacy.Writer", .PluginType = SAFPluginTypeEnum.sPluginExport, .SupportedSAFTypes = lWriterTypes, .Description = lWriterText})
            Return lTypes
        End Function

        Public Function CreatePlugin(ByVal Name As String, ByVal Language As SAFLanguageEnum) As Object Implements ISAFPlugin.CreatePlugin
            Select Case Name
                Case "Reader" : Return New Reader
                Case "Writer" : Return New Writer
            End Select
            Return Nothing
        End Function
    End Class

    Public Class Reader
        Implements ISAFImport

        Public Property CallBack As ISAFCallback Implements ISAFImport.CallBack
        Public Property Properties As ISAFParams Implements ISAFImport.Properties

        Public ReadOnly Property ImportFileMask As String Implements ISAFImport.ImportFileMask
            Get
                Return "Text files (*.txt)|*.txt"
            End Get
        End Property

        Public Function ImportData(ByVal SAFConnect As ISAFConnect, ByVal FileName As String) As Object Implements ISAFImport.ImportData
            Return IO.File.ReadAllLines(FileName)
        End Function
    End Class

    ''' <summary>
    ''' Writes the items of the Selection to the file, one a line.
    ''' </summary>
    Public Class Writer
        Implements ISAFExport

        Public Property CallBack As ISAFCallback Implements ISAFExport.CallBack
        Public Property Properties As ISAFParams Implements ISAFExport.Properties

        Public Function SetOptions(ByVal SAFObject As ISAFObject, ByVal Selection As Object) As Boolean Implements ISAFExport.SetOptions
            If TypeOf Selection Is IEnumerable Then
                For Each lItem In Selection
                    Return True
                Next
            End If
            Return False
        End Function

        ''' <summary>
        ''' Returns the count of items written.
        ''' </summary>
        Public Function ExportData(ByVal SAFObject As ISAFObject, ByVal Selection As Object, ByVal FileName As String) As Object Implements ISAFExport.ExportData
            Dim lLines As New List(Of String)

            For Each lItem In Selection
                lLines.Add(CStr(lItem))
            Next
            IO.File.WriteAllLines(FileName, lLines)
            Return lLines.Count
        End Function
    End Class

End Namespace
