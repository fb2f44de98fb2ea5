Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql

''' <summary>
''' A browser against the served site: it keeps the session cookie and posts a page's form back as a
''' browser does, with the fields that a click or a change sets.
''' </summary>
Public Class Browser
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer})
    Private _url As New Uri(If(Environment.GetEnvironmentVariable("POLST_URL"), "http://127.0.0.1:8080"))

    Public Property Response As HttpResponseMessage
    Public Property Body As String
    Public Property Html As String

    ''' <summary>Opens a page, signed in as that user through the sign-in stand-in.</summary>
    Public Function Open(ByVal path As String, ByVal user As Guid) As Browser
        Return Send(path & If(path.Contains("?"), "&", "?") & "user=" & user.ToString(), Nothing)
    End Function

    Public Function Send(ByVal path As String, ByVal content As HttpContent) As Browser
        Dim url As New Uri(_url, path)
        Response = If(content Is Nothing, _client.GetAsync(url), _client.PostAsync(url, content)).Result
        Body = Response.Content.ReadAsStringAsync().Result
        If Body.Contains("<form") Then
            Html = Body
            _url = url
        End If
        Return Me
    End Function

    Public Function FollowRedirect() As Browser
        Return Send(Response.Headers.Location.ToString(), Nothing)
    End Function

    ''' <summary>Posts the form back aimed at target; fields are name, value pairs set on top.</summary>
    Public Function Post(ByVal target As String, ByVal ParamArray fields() As String) As Browser
        Dim values As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input ([^>]*)>")
            Dim a As Dictionary(Of String, String) = Attributes(input.Groups(1).Value)
            If a.ContainsKey("name") AndAlso Not a.ContainsKey("disabled") AndAlso a("type") <> "submit" AndAlso
               (a("type") <> "radio" OrElse a.ContainsKey("checked")) Then values(a("name")) = If(a.ContainsKey("value"), a("value"), "")
        Next
        For Each list As Match In Regex.Matches(Html, "<select ([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            Dim a As Dictionary(Of String, String) = Attributes(list.Groups(1).Value)
            Dim options = Regex.Matches(list.Groups(2).Value, "<option ([^>]*)>").Cast(Of Match).Select(Function(o) Attributes(o.Groups(1).Value))
            If Not a.ContainsKey("disabled") Then values(a("name")) = If(options.FirstOrDefault(Function(o) o.ContainsKey("selected")), options.First())("value")
        Next
        values("__EVENTTARGET") = target
        For i As Integer = 0 To fields.Length - 1 Step 2
            values(fields(i)) = fields(i + 1)
        Next
        Dim form As String = String.Join("&", values.Select(Function(v) WebUtility.UrlEncode(v.Key) & "=" & WebUtility.UrlEncode(v.Value)))
        Return Send(WebUtility.HtmlDecode(Regex.Match(Html, "<form [^>]*action=""([^""]*)""").Groups(1).Value),
                    New StringContent(form, Encoding.UTF8, "application/x-www-form-urlencoded"))
    End Function

    ''' <summary>The postback target of the link with that id in the grid row that holds the text.</summary>
    Public Function LinkInRow(ByVal rowText As String, ByVal id As String) As String
        Dim row As String = Regex.Matches(Html, "<tr.*?</tr>", RegexOptions.Singleline).Cast(Of Match).First(Function(r) r.Value.Contains(rowText) AndAlso r.Value.Contains("$" & id)).Value
        Return Regex.Match(row, "__doPostBack\(&#39;([^&]*\$" & id & ")&#39;").Groups(1).Value
    End Function

    Public Function Selected(ByVal name As String) As String
        Dim list As String = Regex.Match(Html, "<select [^>]*name=""" & name & """.*?</select>", RegexOptions.Singleline).Value
        Return Regex.Match(list, "<option selected=""selected"" value=""([^""]*)""").Groups(1).Value
    End Function

    ''' <summary>The text that the page shows, its tags and scripts left out.</summary>
    Public ReadOnly Property Text As String
        Get
            Dim shown As String = Regex.Replace(Body, "<script.*?</script>", "", RegexOptions.Singleline)
            Return WebUtility.HtmlDecode(Regex.Replace(Regex.Replace(shown, "<[^>]*>", " "), "\s+", " "))
        End Get
    End Property

    Private Shared Function Attributes(ByVal tag As String) As Dictionary(Of String, String)
        Return Regex.Matches(tag, "(\w+)=""([^""]*)""").Cast(Of Match).ToDictionary(Function(m) m.Groups(1).Value, Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
    End Function
End Class

''' <summary>The site's database and error mail folder, where each test writes the data it reads.</summary>
Public Module Registry
    Public Const MailFolder As String = "/tmp/polst-mail"

    ''' <summary>Runs SQL whose values are @p0, @p1, ...; returns the first value it selects.</summary>
    Public Function Sql(ByVal text As String, ByVal ParamArray values() As Object) As Object
        Using connection As New NpgsqlConnection("Host=127.0.0.1;Port=5432;Database=polst;Username=polst;Password=polst")
            connection.Open()
            Dim command As New NpgsqlCommand(text, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & i, values(i))
            Next
            Return command.ExecuteScalar()
        End Using
    End Function

    ''' <summary>A new user whose user name is their id and whose full name is "User " and that id.</summary>
    Public Function NewUser(ByVal role As String) As Guid
        Dim id As Guid = Guid.NewGuid()
        Sql("INSERT INTO users VALUES (@p0, @p1, @p2, @p3)", id, id.ToString(), "User " & id.ToString(), role)
        Return id
    End Function

    ''' <summary>A new participant with a registry id of their own; returns the participantid.</summary>
    Public Function NewParticipant(ByRef registryID As String) As Integer
        registryID = "R" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Return Sql("INSERT INTO participant (registryid, firstname, lastname) VALUES (@p0, 'Ida', 'Test') RETURNING participantid", registryID)
    End Function

    Public Function MailCount() As Integer
        Return Directory.GetFiles(MailFolder).Length
    End Function
End Module
