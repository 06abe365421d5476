''' <summary>Register, log in and log off against the started site and its database.</summary>
Public Class AccountTests
    ''' <summary>
    ''' Password for every account the tests register and for each valid log-in; it has upper and
    ''' lower case, a digit and a symbol.
    ''' </summary>
    Private Const Password As String = "Secret1!"

    Private Shared Function Register(browser As Browser, email As String, Optional password As String = AccountTests.Password) As String
        browser.Open("/Account/Register")
        Return browser.Post("Email", email, "Password", password, "RegisterButton", "Register")
    End Function

    Private Shared Function LogIn(browser As Browser, returnUrl As String, email As String, password As String) As String
        ' The return URL is encoded so values such as //elsewhere.example reach the page intact.
        browser.Open("/Account/Login?ReturnUrl=" & WebUtility.UrlEncode(returnUrl))
        Return browser.Post("Email", email, "Password", password, "LogInButton", "Log in")
    End Function

    Private Shared Function Greeting(email As String) As String
        Return $"Hello, <span>{email}</span>!"
    End Function

    ''' <summary>
    ''' 32 hex digits of a new GUID, so each run registers users that no earlier run has made.
    ''' </summary>
    Private Shared Function NewEmail() As String
        Return $"u{Guid.NewGuid():N}@example.com"
    End Function

    <Fact>
    Public Sub RegisterSignsInAndRefusesTakenOrEmptyFields()
        Dim email = NewEmail()
        Dim browser = New Browser()
        ' Empty password: validators stop the page before any user is made, so the same browser
        ' can register afterwards.
        Assert.Contains("The password field is required.", Register(browser, email, ""))
        Assert.Contains(Greeting(email), Register(browser, email))
        Assert.Equal("/", browser.Url.AbsolutePath)
        ' A fresh, anonymous browser with the same e-mail; since the user name equals the e-mail,
        ' the error names it.
        Assert.Contains($"Name {email} is already taken.", Register(New Browser(), email))
    End Sub

    <Fact>
    Public Sub LogOffGivesAnAnonymousPage()
        Dim browser = New Browser()
        Dim html = Register(browser, NewEmail())
        ' Finds the Log off link's postback target in the encoded __doPostBack call and posts it
        ' as __EVENTTARGET.
        browser.Post("__EVENTTARGET", Regex.Match(html, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)"">Log off").Groups(1).Value)
        Assert.DoesNotContain("Hello, ", browser.Open("/Contact"))
        Assert.Contains(">Log in<", browser.Html)
    End Sub

    <Fact>
    Public Sub LogInGoesOnlyToLocalReturnUrls()
        Dim email = NewEmail()
        Register(New Browser(), email)
        Dim browser = New Browser()
        Assert.Contains("Invalid login attempt.", LogIn(browser, "/Contact", email, "Wrong1!"))
        ' Only /Contact and ~/Contact should be followed; the protocol-relative, backslash,
        ' absolute and empty values all land on the site root.
        For Each returnUrl In {"/Contact", "~/Contact", "//elsewhere.example", "/\elsewhere.example", "https://elsewhere.example/", ""}
            browser = New Browser()
            Assert.Contains(Greeting(email), LogIn(browser, returnUrl, email, Password))
            Assert.Equal(New Uri(Browser.Site, If(returnUrl.EndsWith("/Contact"), "/Contact", "/")), browser.Url)
        Next
    End Sub

    <Fact>
    Public Sub PostbackAfterSigningInElsewhereIsRefused()
        Dim email = NewEmail()
        Register(New Browser(), email)
        Dim browser = New Browser()
        Dim anonymous = browser.Open("/Contact")
        Dim url = browser.Url
        LogIn(browser, "/", email, Password)
        ' Puts back the page fetched before sign-in, so its hidden fields are posted under the
        ' signed-in cookies.
        browser.Html = anonymous
        browser.Url = url
        browser.Post()
        Assert.Equal(HttpStatusCode.InternalServerError, browser.Status)
        Assert.Contains("Validation of Anti-XSRF token failed.", browser.Html)
    End Sub
End Class
