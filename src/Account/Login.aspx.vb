Imports System.Web
Imports Microsoft.AspNet.Identity.Owin

Partial Public Class Login
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' On success leaves for ReturnUrl; any other outcome stays on the page with one message.
    ''' </summary>
    Protected Sub LogIn(sender As Object, e As EventArgs)
        Dim signInManager = Context.GetOwinContext().Get(Of ApplicationSignInManager)()
        ' Session cookie only, and failed attempts never count toward lockout.
        Dim result = signInManager.PasswordSignIn(Email.Text, Password.Text, isPersistent:=False, shouldLockout:=False)
        If result = SignInStatus.Success Then
            IdentityHelper.RedirectToReturnUrl(Request.QueryString("ReturnUrl"), Response)
        Else
            FailureText.Text = "Invalid login attempt."
        End If
    End Sub
End Class
