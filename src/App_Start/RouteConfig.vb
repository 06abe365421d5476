Imports System.Web.Routing
Imports Microsoft.AspNet.FriendlyUrls

Public Module RouteConfig
    Sub RegisterRoutes(ByVal routes As RouteCollection)
        ' Adds the extensionless-page route and the route that switches mobile and desktop views.
        routes.EnableFriendlyUrls()
    End Sub
End Module
