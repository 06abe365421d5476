Imports System.Web
Imports DDLApplication

''' <summary>IdentityHelper in-process, on a request made here.</summary>
Public Class IdentityHelperTests
    <Fact>
    Public Sub ReadsTheQueryAndBuildsAbsoluteLinks()
        ' userId is encoded twice: the query string decodes it to u%40x, and the helper is
        ' expected to return u@x.
        Dim request = New HttpRequest("", "https://shop.example:8443/Account/Confirm", "providerName=Google&code=a%2bb&userId=u%2540x")
        Assert.Equal("Google", IdentityHelper.GetProviderNameFromRequest(request))
        Assert.Equal("a+b", IdentityHelper.GetCodeFromRequest(request))
        Assert.Equal("u@x", IdentityHelper.GetUserIdFromRequest(request))
        ' Links keep the request's scheme, host and port and re-encode + and @ in lowercase hex.
        Assert.Equal("https://shop.example:8443/Account/ResetPassword?code=a%2bb", IdentityHelper.GetResetPasswordRedirectUrl("a+b", request))
        Assert.Equal("https://shop.example:8443/Account/Confirm?code=a%2bb&userId=u%40x", IdentityHelper.GetUserConfirmationRedirectUrl("a+b", "u@x", request))
    End Sub

End Class
