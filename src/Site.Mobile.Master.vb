' Code-behind for the mobile master page; its load handler does nothing.
Imports System.Web.UI

Public Class Site_Mobile
    Inherits MasterPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

    End Sub
End Class
