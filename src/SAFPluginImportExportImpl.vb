Imports System.Runtime.InteropServices
Imports Mellaria.SAF.VB6Helper
Imports Mellaria.SAF.SAFTypeLibNET


''' <summary>
''' Wraps an older COM import or export plugin behind ISAFImportExportNET and forwards each call to
''' whichever interface the plugin implements.
''' </summary>
Public Class SAFPluginImportExportImpl
    Implements ISAFImportExportNET, IDisposable

#Region "SAFPluginImportExport Implementation"

    ''' <summary>
    ''' False when the created object implements neither ISAFExport nor ISAFImport. In that case
    ''' every call does nothing or returns its default.
    ''' </summary>
    Public Property isInitialized() As Boolean

    Private mPluginImport As ISAFImport
    Private mPluginExport As ISAFExport

    Private disposedValue As Boolean                  ' To detect redundant calls to Dispose

    Public WriteOnly Property Callback() As ISAFCallback Implements ISAFImportExportNET.Callback
        Set(value As ISAFCallback)
            If mPluginExport IsNot Nothing Then
                mPluginExport.CallBack = value
            End If
            If mPluginImport IsNot Nothing Then
                mPluginImport.CallBack = value
            End If
        End Set
    End Property

    Public Function ExportData(ByVal SAFObject As ISAFObject, ByVal Selection As Object, ByVal FileName As String) As Object Implements ISAFImportExportNET.ExportData
        Dim lReturn As Object = Nothing

        If mPluginExport IsNot Nothing Then
            lReturn = mPluginExport.ExportData(SAFObject, Selection, FileName)
        End If

        Return lReturn
    End Function

    Public Function ImportData(ByVal SAFConnect As ISAFConnect, ByVal FileName As String) As Object Implements ISAFImportExportNET.ImportData
        Dim lData As Object = Nothing

        If mPluginImport IsNot Nothing Then
            lData = mPluginImport.ImportData(SAFConnect, FileName)
        End If

        Return lData
    End Function

    Public ReadOnly Property ImportFileMask() As String Implements ISAFImportExportNET.ImportFileMask
        Get
            Dim lFileMask As String = ""

            If mPluginImport IsNot Nothing Then
                lFileMask = mPluginImport.ImportFileMask
            End If

            Return lFileMask
        End Get
    End Property

    Public Property Properties() As Mellaria.SAF.SAFParamsTypeLib.ISAFParams Implements ISAFImportExportNET.Properties
        Get
            If mPluginExport IsNot Nothing Then
                Return mPluginExport.Properties
            ElseIf mPluginImport IsNot Nothing Then
                ' The getter prefers the export plugin and reads from the import plugin only when
                ' there is no export plugin. With neither, the result is the default, Nothing.
                Return mPluginImport.Properties
            End If
        End Get
        Set(ByVal Value As Mellaria.SAF.SAFParamsTypeLib.ISAFParams)
            If mPluginExport IsNot Nothing Then
                mPluginExport.Properties = Value
            End If
            If mPluginImport IsNot Nothing Then
                mPluginImport.Properties = Value
            End If
        End Set
    End Property

    Public Function SetOptions(ByVal SAFObject As ISAFObject, ByVal Selection As Object) As Boolean Implements ISAFImportExportNET.SetOptions
        If mPluginExport IsNot Nothing Then
            ' When there is no export plugin, no Return is reached, so the result is the Boolean
            ' default, False.
            Return mPluginExport.SetOptions(SAFObject, Selection)
        End If
    End Function

    Public Sub New(ByVal Name As String, ByVal Lang As SAFLanguageEnum)
        Dim lPlugin As ISAFPlugin
        Dim lVB6Object As Object
        Dim lPluginObj As Object

        ' The ProgID is built like the file name in SAFPluginImpl. For example, Foo.Bar creates
        ' Foo.DefaultPlugin, and Bar is the class passed to CreatePlugin.
        Try
            lVB6Object = CreateObject(Left$(Name, InStr(Name, ".")) & "DefaultPlugin")
            ' An object without ISAFPlugin, such as a VB6 class, leaves lPlugin as Nothing and is
            ' called late bound below.
            lPlugin = TryCast(lVB6Object, ISAFPlugin)
        Catch ex As Exception
            lPlugin = Nothing
            isInitialized = False
            ' A creation failure is passed on to the caller, so no half-built wrapper is returned.
            Throw ex
        End Try

        If lPlugin IsNot Nothing Then
            lPluginObj = lPlugin.CreatePlugin(Mid$(Name, InStr(Name, ".") + 1), Lang)
            ' Export is tested first, so an object implementing both interfaces is kept only as an
            ' export plugin.
            If TypeOf lPluginObj Is ISAFExport Then
                mPluginExport = CType(lPluginObj, ISAFExport)
                isInitialized = True
            ElseIf TypeOf lPluginObj Is ISAFImport Then
                mPluginImport = CType(lPluginObj, ISAFImport)
                isInitialized = True
            End If

            ' The factory object is not needed once the plugin is created, so its COM reference is
            ' released at once.
            Marshal.FinalReleaseComObject(lPlugin)
            lPlugin = Nothing
        ElseIf lVB6Object IsNot Nothing Then
            'Not a VB6 class  - This code is a workaround for issues trying to create a com object of a VB6 class
            ' The call is made late bound by name, with the same class name and language as the
            ' early-bound path.
            lPluginObj = DispatchUtility.InvokeComMethod(lVB6Object, "CreatePlugin", Mid$(Name, InStr(Name, ".") + 1), Lang)
            If TypeOf lPluginObj Is ISAFExport Then
                mPluginExport = CType(lPluginObj, ISAFExport)
                isInitialized = True
            ElseIf TypeOf lPluginObj Is ISAFImport Then
                mPluginImport = CType(lPluginObj, ISAFImport)
                isInitialized = True
            End If
            Marshal.FinalReleaseComObject(lVB6Object)
            lPlugin = Nothing
        End If
    End Sub

#End Region

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If mPluginExport IsNot Nothing Then
                ' FinalReleaseComObject drops every reference held by this wrapper, so any other
                ' .NET reference to the same object becomes unusable afterwards.
                Marshal.FinalReleaseComObject(mPluginExport)
                mPluginExport = Nothing
            End If

            If mPluginImport IsNot Nothing Then
                Marshal.FinalReleaseComObject(mPluginImport)
                mPluginImport = Nothing
            End If
        End If
        ' Set even on a repeated call, so later Dispose calls do nothing.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Property Mode As String Implements ISAFImportExportNET.Mode

    ''' <summary>
    ''' Stays False unless a caller sets it. SAFPluginImpl sets it only for .NET plugins.
    ''' </summary>
    Public Property IsNETPlugin As Boolean Implements ISAFImportExportNET.IsNETPlugin
End Class
