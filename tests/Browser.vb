Imports System.Net.Http

''' <summary>A cookie-keeping client of the started site, whose address SITE_URL gives.</summary>
Public Class Browser
    Public Shared ReadOnly Site As New Uri(Environment.GetEnvironmentVariable("SITE_URL"))
    Public ReadOnly Cookies As New CookieContainer()
    Public Status As HttpStatusCode
    Public Url As Uri
    Public Html As String
    Private ReadOnly client As HttpClient

    Public Sub New(Optional userAgent As String = "Mozilla/5.0 (X11; Linux x86_64) Chrome/120.0")
        client = New HttpClient(New HttpClientHandler With {.CookieContainer = Cookies}) With {.BaseAddress = Site}
        client.DefaultRequestHeaders.UserAgent.ParseAdd(userAgent)
    End Sub

    Public Function Open(url As String) As String
        Return Take(client.GetAsync(url).Result)
    End Function

    ''' <summary>
    ''' Posts the last page's form back: its hidden fields, and pairs of a control's ID (the end of
    ''' its name) or a __ field's name, and a value.
    ''' </summary>
    Public Function Post(ParamArray fields() As String) As String
        Dim data As New List(Of KeyValuePair(Of String, String))
        For i = 0 To fields.Length - 1 Step 2
            Dim name = If(fields(i).StartsWith("__"), fields(i), Regex.Match(Html, "name=""([^""]*\$" & fields(i) & ")""").Groups(1).Value)
            data.Add(New KeyValuePair(Of String, String)(name, fields(i + 1)))
        Next
        For Each hidden As Match In Regex.Matches(Html, "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""")
            If Not data.Any(Function(f) f.Key = hidden.Groups(1).Value) Then data.Add(New KeyValuePair(Of String, String)(hidden.Groups(1).Value, hidden.Groups(2).Value))
        Next
        Return Take(client.PostAsync(Url, New FormUrlEncodedContent(data)).Result)
    End Function

    Private Function Take(response As HttpResponseMessage) As String
        Status = response.StatusCode
        Url = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function
End Class
