' Startup registration of page routes, script and style bundles, and a Web API route.
Imports System.Web
Imports System.Web.Optimization
Imports System.Web.Http
Imports System.Web.Routing

Public Class Global_asax
    Inherits HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application is started
        RouteConfig.RegisterRoutes(RouteTable.Routes)
        BundleConfig.RegisterBundles(BundleTable.Bundles)
        ' The id segment is optional, so api/Orders/List matches with no id.
        GlobalConfiguration.Configuration.Routes.MapHttpRoute("DefaultApi", "api/{controller}/{action}/{id}", New With {.id = RouteParameter.Optional})
    End Sub

End Class
