''' <summary>Each job of the site, through the started site.</summary>
Public Class SiteTests
    ''' <summary>
    ''' An iPhone user agent, which the browser capabilities mark as a mobile device when no view
    ''' cookie is set.
    ''' </summary>
    Private Const Phone As String = "Mozilla/5.0 (iPhone; CPU iPhone OS 17_0 like Mac OS X) AppleWebKit/605.1.15 Mobile/15E148 Safari/604.1"

    <Fact>
    Public Sub HomeShowsDefaultInSiteMaster()
        Dim html = New Browser().Open("/")
        Assert.Contains("<h2>Home</h2>", html)
        Assert.Contains("class=""brand""", html)
        For Each link In {">Home<", ">Contact<", ">Plumbers<", ">Register<", ">Log in<"}
            Assert.Contains(link, html)
        Next
    End Sub

    <Fact>
    Public Sub FriendlyAndFileUrlsShowContact()
        ' /Contact goes through the friendly URL route to Contact.aspx; /Contact.aspx has an
        ' extension, so that route passes and the file is served directly.
        For Each url In {"/Contact", "/Contact.aspx"}
            Dim html = New Browser().Open(url)
            Assert.Contains("<h2>Contact</h2>", html)
            Assert.Contains("class=""brand""", html)
        Next
    End Sub

    <Fact>
    Public Sub PlumberPickerKeepsTheChoice()
        Dim browser = New Browser()
        Dim html = browser.Open("/DropdownListFeatures")
        For n = 1 To 3
            Assert.Contains($"<option value=""PLUMBER{n}"">", html)
            Assert.Contains($"PLUMBER{n} - PLUMBER NO. {n}", html)
        Next
        ' Two pairs with the same ID post both options of the multiple select, which come back
        ' selected.
        browser.Post("ddlMulPlumber", "PLUMBER1", "ddlMulPlumber", "PLUMBER3", "button10", "Submit")
        Assert.Equal({"PLUMBER1", "PLUMBER3"}, Selected(browser.Html))
        ' With no option chosen the form sends no list field, so the page comes back with nothing
        ' selected.
        browser.Post("button10", "Submit")
        Assert.Equal(HttpStatusCode.OK, browser.Status)
        Assert.Empty(Selected(browser.Html))
    End Sub

    ''' <summary>
    ''' Relies on the list rendering value before selected on each option.
    ''' </summary>
    Private Shared Function Selected(html As String) As String()
        Return Regex.Matches(html, "value=""(\w+)"" selected").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub AntiXsrfTokenGuardsPostbacks()
        Dim browser = New Browser()
        browser.Open("/Contact")
        Dim token = browser.Cookies.GetCookies(browser.Url)("__AntiXsrfToken")
        Assert.True(token.HttpOnly)
        Assert.True(Guid.TryParse(token.Value, Nothing))
        browser.Post()
        Assert.Equal(HttpStatusCode.OK, browser.Status)
        ' A token that is not a GUID is expected to be replaced by a new GUID on the next page.
        browser.Cookies.Add(browser.Url, New Cookie("__AntiXsrfToken", "not-a-guid", "/"))
        browser.Open("/Contact")
        Assert.True(Guid.TryParse(browser.Cookies.GetCookies(browser.Url)("__AntiXsrfToken").Value, Nothing))
        ' A well-formed token that differs from the one the page was made with must fail the
        ' postback.
        browser.Cookies.Add(browser.Url, New Cookie("__AntiXsrfToken", Guid.NewGuid().ToString("N"), "/"))
        browser.Post()
        Assert.Equal(HttpStatusCode.InternalServerError, browser.Status)
        Assert.Contains("Validation of Anti-XSRF token failed.", browser.Html)
    End Sub

    <Fact>
    Public Sub MobileViewAndSwitcher()
        Dim browser = New Browser(Phone)
        Dim html = browser.Open("/")
        Assert.Contains("mobile master page", html)
        ' Groups: the current view, the switch link, and the view it switches to.
        Dim switch = Regex.Match(html, "(\w+) view \| <a href=""([^""]+)"">Switch to (\w+)<")
        Assert.Equal("Mobile", switch.Groups(1).Value)
        Assert.Equal("Desktop", switch.Groups(3).Value)
        ' The href is HTML-encoded in the page; following it sets the view cookie and redirects to
        ' ReturnUrl or the root.
        html = browser.Open(WebUtility.HtmlDecode(switch.Groups(2).Value))
        Assert.Equal("/", browser.Url.AbsolutePath)
        Assert.DoesNotContain("mobile master page", html)
        Assert.Contains(">Plumbers<", html)
    End Sub

    <Fact>
    Public Sub StylesheetBundleServesCss()
        Dim browser = New Browser()
        ' Fetches both the stylesheet link the page renders and the bare bundle path; each must
        ' hold Site.css's .brand rule.
        Dim href = Regex.Match(browser.Open("/"), "<link href=""([^""]+)"" rel=""stylesheet""").Groups(1).Value
        Assert.Contains(".brand", browser.Open(href))
        Assert.Contains(".brand", browser.Open("/Content/css"))
    End Sub

    <Fact>
    Public Sub WebApiAnswersApiRoute()
        Dim browser = New Browser()
        browser.Open("/api/Values/Get/5")
        ' The Web API message, not a plain 404 page, shows the api route reached Web API even
        ' without a Values controller.
        Assert.Equal(HttpStatusCode.NotFound, browser.Status)
        Assert.Contains("No type was found that matches the controller named 'Values'", browser.Html)
    End Sub
End Class
