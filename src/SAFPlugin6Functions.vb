' Calls CreatePlugin late bound on any object, passing the name and language through unchanged.
Imports Mellaria.SAF.SAFTypeLibNET

Public Class SAFPlugin6Functions
    Public Shared Function CreatePlugin(ByVal o As Object, ByVal name As String, ByVal lang As SAFLanguageEnum)
        Return o.CreatePlugin(name, lang)
    End Function
End Class
