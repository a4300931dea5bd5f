' Serves an HTTP request that stores a string in session state on first visit and echoes the
' stored value back.
Imports System.Web
Imports System.Web.SessionState

Public Class HandlerWithSessionStateVB
  Implements IHttpHandler, IRequiresSessionState
  Public Sub ProcessRequest(ByVal ctx As HttpContext) _
          Implements IHttpHandler.ProcessRequest
    Dim s As String = CType(ctx.Session("SomeSessionData"), String)
    If (s Is Nothing) Then
      ctx.Session("SomeSessionData") = "This goes in session state"
    End If
    ' s still holds the value read before the assignment, so the first request prints only the
    ' prefix, because Nothing concatenates as an empty string.
    ctx.Response.Write("This was in session state: " + s)
  End Sub
  Public ReadOnly Property IsReusable() As Boolean _
          Implements IHttpHandler.IsReusable
    Get
      ' Reuse across requests works because the handler keeps no per-request fields.
      Return True
    End Get
  End Property
End Class
