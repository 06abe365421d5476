Imports System.Web
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin

Partial Public Class Register
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Creates an account whose user name and e-mail are both the typed e-mail, signs it in and
    ''' leaves for ReturnUrl.
    ''' </summary>
    Protected Sub CreateUser_Click(sender As Object, e As EventArgs)
        ' Validators fail on an empty password, so no user is made.
        If Not IsValid Then Return
        Dim manager = Context.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
        Dim signInManager = Context.GetOwinContext().Get(Of ApplicationSignInManager)()
        Dim user = New ApplicationUser() With {.UserName = Email.Text, .Email = Email.Text}
        Dim result = manager.Create(user, Password.Text)
        If result.Succeeded Then
            signInManager.SignIn(user, isPersistent:=False, rememberBrowser:=False)
            IdentityHelper.RedirectToReturnUrl(Request.QueryString("ReturnUrl"), Response)
        Else
            ' Identity's messages, such as "Name x is already taken.", joined with spaces.
            ErrorMessage.Text = String.Join(" ", result.Errors)
        End If
    End Sub
End Class
