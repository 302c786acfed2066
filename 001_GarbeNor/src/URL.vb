' Thin wrappers over HttpUtility URL escaping; encoding writes spaces as plus signs.
Imports System.Web

Public Class URL
    Public Shared Function Decode(ByVal url As String) As String
        Return HttpUtility.UrlDecode(url)
    End Function

    Public Shared Function Encode(ByVal url As String) As String
        Return HttpUtility.UrlEncode(url)
    End Function
End Class
