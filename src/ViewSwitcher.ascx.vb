' User control telling the markup which view is showing, mobile or desktop, and giving it a link
' that switches to the other view and then returns to the current page. Page_Load fills the three
' properties on each request, and the markup can only read them.
Imports System.Web.UI
Imports System.Web
Imports Microsoft.AspNet.FriendlyUrls
Imports System.Web.Routing
Imports System.Web.UI.WebControls

Public Class ViewSwitcher
    Inherits UserControl
    Protected Property CurrentView() As String
        Get
            Return m_CurrentView
        End Get
        Private Set(value As String)
            m_CurrentView = value
        End Set
    End Property
    Private m_CurrentView As String
    Protected Property AlternateView() As String
        Get
            Return m_AlternateView
        End Get
        Private Set(value As String)
            m_AlternateView = value
        End Set
    End Property
    Private m_AlternateView As String
    Protected Property SwitchUrl() As String
        Get
            Return m_SwitchUrl
        End Get
        Private Set(value As String)
            m_SwitchUrl = value
        End Set
    End Property
    Private m_SwitchUrl As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' The mobile decision comes from the FriendlyUrls resolver, which works on an
        ' HttpContextBase, hence the wrapper.
        Dim isMobile As Boolean = Resolvers.WebFormsFriendlyUrlResolver.IsMobileView(New HttpContextWrapper(Context))
        CurrentView = If(isMobile, "Mobile", "Desktop")
        ' Always the opposite of CurrentView.
        AlternateView = If(isMobile, "Desktop", "Mobile")
        ' Builds the URL of the named switch route, with the anonymous object supplying its View
        ' route value.
        Dim switchViewUrl As String = GetRouteUrl("AspNet.FriendlyUrls.SwitchView", New With {.View = AlternateView})
        ' The raw URL is encoded so it survives as one query value; "/About?x=1" becomes
        ' "?ReturnUrl=%2fAbout%3fx%3d1".
        switchViewUrl += "?ReturnUrl=" + HttpUtility.UrlEncode(Request.RawUrl)
        SwitchUrl = switchViewUrl
    End Sub
End Class
