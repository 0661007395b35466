' Stand-ins for the outside XSS libraries: both encoders hand on to HttpUtility.HtmlEncode.
Namespace Microsoft.Security.Application
    Public Class AntiXss
        Public Shared Function HtmlEncode(ByVal parText As String) As String
            Return HttpUtility.HtmlEncode(parText)
        End Function
    End Class
End Namespace

Namespace InformationSecurityDefenseFramework20
    Public Class Defense_XSS_Net20
        Public Shared Function XSSHtmlEncode_20(ByVal parText As String, ByVal parLevel As Integer) As String
            Return HttpUtility.HtmlEncode(parText)
        End Function
    End Class
End Namespace
