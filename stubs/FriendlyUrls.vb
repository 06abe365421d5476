' Stand-in for Microsoft.AspNet.FriendlyUrls, which cannot be had here: extensionless URLs for the
' .aspx pages, the route that switches between the desktop and the mobile view, and the mobile
' master pages (FriendlyUrlsModule, registered in Web.config).
Imports System.Web.Hosting
Imports System.Web.Routing

Namespace Microsoft.AspNet.FriendlyUrls

    Public Module FriendlyUrlExtensions
        Friend Const ViewCookie As String = "__FriendlyUrls_View"

        ''' <summary>/Contact serves Contact.aspx; /__FriendlyUrls_SwitchView/{view} keeps the chosen view.</summary>
        <System.Runtime.CompilerServices.Extension>
        Public Sub EnableFriendlyUrls(routes As RouteCollection)
            routes.Add("AspNet.FriendlyUrls.SwitchView", New Route("__FriendlyUrls_SwitchView/{view}", New SwitchViewHandler()))
            routes.Add(New FriendlyUrlRoute())
        End Sub
    End Module

    Friend Class FriendlyUrlRoute
        Inherits RouteBase

        Public Overrides Function GetRouteData(httpContext As HttpContextBase) As RouteData
            Dim path = httpContext.Request.AppRelativeCurrentExecutionFilePath
            If IO.Path.HasExtension(path) OrElse Not HostingEnvironment.VirtualPathProvider.FileExists(path & ".aspx") Then Return Nothing
            Return New RouteData(Me, New PageRouteHandler(path & ".aspx"))
        End Function

        Public Overrides Function GetVirtualPath(requestContext As RequestContext, values As RouteValueDictionary) As VirtualPathData
            Return Nothing
        End Function
    End Class

    ''' <summary>Keeps the chosen view in a cookie and goes back to ReturnUrl.</summary>
    Friend Class SwitchViewHandler
        Implements IRouteHandler, IHttpHandler

        Public Function GetHttpHandler(requestContext As RequestContext) As IHttpHandler Implements IRouteHandler.GetHttpHandler
            Return Me
        End Function

        Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property

        Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
            context.Response.Cookies.Add(New HttpCookie(ViewCookie, context.Request.RequestContext.RouteData.Values("view")))
            context.Response.Redirect(If(context.Request.QueryString("ReturnUrl"), "~/"), False)
        End Sub
    End Class

    ''' <summary>Shows a page whose master is X.Master in X.Mobile.Master, where that file exists, in the mobile view.</summary>
    Public Class FriendlyUrlsModule
        Implements IHttpModule

        Public Sub Init(application As HttpApplication) Implements IHttpModule.Init
            AddHandler application.PreRequestHandlerExecute, Sub() UseMobileMaster(application.Context)
        End Sub

        Private Shared Sub UseMobileMaster(context As HttpContext)
            Dim page = TryCast(context.Handler, Page)
            If page Is Nothing OrElse Not Resolvers.WebFormsFriendlyUrlResolver.IsMobileView(New HttpContextWrapper(context)) Then Return
            AddHandler page.PreInit,
                Sub()
                    If String.IsNullOrEmpty(page.MasterPageFile) Then Return
                    Dim mobile = IO.Path.ChangeExtension(page.MasterPageFile, ".Mobile.Master")
                    If HostingEnvironment.VirtualPathProvider.FileExists(mobile) Then page.MasterPageFile = mobile
                End Sub
        End Sub

        Public Sub Dispose() Implements IHttpModule.Dispose
        End Sub
    End Class
End Namespace

Namespace Microsoft.AspNet.FriendlyUrls.Resolvers

    Public Class WebFormsFriendlyUrlResolver
        ''' <summary>The view chosen through the switch route, else whether the browser is a mobile device.</summary>
        Public Shared Function IsMobileView(httpContext As HttpContextBase) As Boolean
            Dim chosen = httpContext.Request.Cookies(ViewCookie)
            If chosen IsNot Nothing Then Return chosen.Value = "Mobile"
            Return httpContext.Request.Browser.IsMobileDevice
        End Function
    End Class
End Namespace
