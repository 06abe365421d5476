' Query-string keys, readers and URL builders for the account pages, plus a redirect that only
' follows local return URLs.
Imports Microsoft.AspNet.Identity
Imports System.Web

Public Class IdentityHelper
    ' Used for XSRF when linking external logins
    Public Const XsrfKey As String = "xsrfKey"
    Public Const ProviderNameKey As String = "providerName"
    Public Const CodeKey As String = "code"
    Public Const UserIdKey As String = "userId"

    Public Shared Function GetProviderNameFromRequest(request As HttpRequest) As String
        Return request.QueryString(ProviderNameKey)
    End Function

    Public Shared Function GetCodeFromRequest(request As HttpRequest) As String
        Return request.QueryString(CodeKey)
    End Function

    Public Shared Function GetUserIdFromRequest(request As HttpRequest) As String
        ' A missing key gives Nothing from QueryString before decoding.
        Return HttpUtility.UrlDecode(request.QueryString(UserIdKey))
    End Function

    Public Shared Function GetResetPasswordRedirectUrl(code As String, request As HttpRequest) As String
        Dim relativeUri As String = "/Account/ResetPassword?" + CodeKey + "=" + HttpUtility.UrlEncode(code)
        Return (New System.Uri(request.Url, relativeUri)).AbsoluteUri
    End Function

    Public Shared Function GetUserConfirmationRedirectUrl(code As String, userId As String, request As HttpRequest) As String
        Dim relativeUri As String = "/Account/Confirm?" + CodeKey + "=" + HttpUtility.UrlEncode(code) + "&" + UserIdKey + "=" + HttpUtility.UrlEncode(userId)
        Return (New System.Uri(request.Url, relativeUri)).AbsoluteUri
    End Function

    Private Shared Function IsLocalUrl(url As String) As Boolean
        Return Not String.IsNullOrEmpty(url) AndAlso ((url(0) = "/"c AndAlso (url.Length = 1 OrElse (url(1) <> "/"c AndAlso url(1) <> "\"c))) OrElse (url.Length > 1 AndAlso url(0) = "~"c AndAlso url(1) = "/"c))
    End Function

    Public Shared Sub RedirectToReturnUrl(returnUrl As String, response As HttpResponse)
        If Not String.IsNullOrEmpty(returnUrl) AndAlso IsLocalUrl(returnUrl) Then
            response.Redirect(returnUrl)
        Else
            ' Falls back to the application root when returnUrl is empty or not local.
            response.Redirect("~/")
        End If
    End Sub
End Class
