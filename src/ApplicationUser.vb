Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.EntityFramework
Imports System.Threading.Tasks

' You can add profile data for the user by adding more properties to your ApplicationUser class, please visit http://go.microsoft.com/fwlink/?LinkID=317594 to learn more.
Public Class ApplicationUser
    Inherits IdentityUser
    ''' <summary>
    ''' The identity is stamped with the application cookie type. The cookie validator calls the
    ''' async form below every 30 minutes to rebuild it.
    ''' </summary>
    Public Function GenerateUserIdentity(manager As ApplicationUserManager) As System.Security.Claims.ClaimsIdentity
        ' Note the authenticationType must match the one defined in CookieAuthenticationOptions.AuthenticationType
        Return manager.CreateIdentity(Me, DefaultAuthenticationTypes.ApplicationCookie)
    End Function


    ''' <summary>
    ''' Runs synchronously and returns an already completed task, so awaiting it never yields.
    ''' </summary>
    Public Function GenerateUserIdentityAsync(manager As ApplicationUserManager) As Threading.Tasks.Task(Of Security.Claims.ClaimsIdentity)
        Return Task.FromResult(GenerateUserIdentity(manager))
    End Function
End Class

Public Class ApplicationDbContext
    Inherits IdentityDbContext(Of ApplicationUser)
    Shared Sub New()
        ' MariaDB names its utf8 columns' charset utf8mb3, which MySql.Data 6.9.5 does not know and
        ' then refuses on every read. Its private charset table gets utf8mb3 as another name of utf8,
        ' once, before the first database access.
        Dim charSets = GetType(MySql.Data.MySqlClient.MySqlConnection).Assembly.GetType("MySql.Data.MySqlClient.CharSetMap")
        Dim mapping = DirectCast(charSets.GetField("mapping", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Collections.IDictionary)
        mapping("utf8mb3") = mapping("utf8")
    End Sub

    Public Sub New()
        ' Uses the connection string named DefaultConnection. False skips the check that throws on
        ' an older Identity schema.
        MyBase.New("DefaultConnection", False)
    End Sub

    Public Shared Function Create() As ApplicationDbContext
        Return New ApplicationDbContext()
    End Function
End Class
