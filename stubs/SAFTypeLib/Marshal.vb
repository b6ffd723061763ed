' Stand-in for COM's reference release. There is no COM here, and Mono's
' System.Runtime.InteropServices.Marshal.FinalReleaseComObject throws for managed objects. This
' class stands in namespace Mellaria.SAF, which contains SAFPluginNET's own namespace, so Visual
' Basic finds it before the imported Marshal. Built against the real type libraries, the code
' calls the real Marshal.
Public Class Marshal
    ''' <summary>
    ''' Returns 0, the reference count that COM gives after a final release, and throws
    ''' ArgumentNullException for Nothing, as COM's release does.
    ''' </summary>
    Public Shared Function FinalReleaseComObject(ByVal o As Object) As Integer
        If o Is Nothing Then Throw New ArgumentNullException(NameOf(o))
        Return 0
    End Function
End Class
