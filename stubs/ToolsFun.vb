' Stand-in for the outside tools library: WebMsgFun.Show writes a script alert into the response.
Namespace ToolsFun
    Public Class WebMsgFun
        Public Shared Sub Show(ByVal parMessage As String)
            HttpContext.Current.Response.Write("<script>alert('" & HttpUtility.JavaScriptStringEncode(parMessage) & "');</script>")
        End Sub
    End Class
End Namespace
