''' <summary>
''' Test helper: a client of the running site that keeps the session cookie and posts a page back
''' with its own form fields, as a browser does, plus the values a test gives.
''' </summary>
Public Class PageClient
    Public Shared ReadOnly SiteUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8086")
    Private ReadOnly http As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
    Public Property Html As String
    Public Property Url As Uri

    ''' <summary>Signs in through the stand-in as ADMIN of the branch and opens the page.</summary>
    Public Shared Function SignedIn(Optional ByVal branch As String = "TST", Optional ByVal query As String = "searchid=0") As PageClient
        Dim client As New PageClient
        client.Open("/stubs/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode("/src/DonorScreening.aspx?" & query))
        client.Post("txtUserCode", "ADMIN", "txtHoCode", branch, "btnSignIn", "Sign in")
        Return client
    End Function

    Public Function Open(ByVal path As String) As PageClient
        Return Receive(http.GetAsync(SiteUrl & path).Result)
    End Function

    ''' <summary>Posts the form back; a value of Nothing leaves that field out.</summary>
    Public Function Post(ByVal ParamArray nameValues() As String) As PageClient
        Dim fields As Dictionary(Of String, String) = FormFields()
        For i As Integer = 0 To nameValues.Length - 1 Step 2
            fields(nameValues(i)) = nameValues(i + 1)
        Next
        Dim action As String = HttpUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Dim content As New FormUrlEncodedContent(fields.Where(Function(f) f.Value IsNot Nothing))
        Return Receive(http.PostAsync(New Uri(Url, action), content).Result)
    End Function

    ''' <summary>Clicks an input button, which posts back through __doPostBack.</summary>
    Public Function Click(ByVal target As String, ByVal ParamArray nameValues() As String) As PageClient
        Return Post({"__EVENTTARGET", target}.Concat(nameValues).ToArray())
    End Function

    ''' <summary>Loads the donor with the Load button.</summary>
    Public Function LoadDonor(ByVal donorId As Integer) As PageClient
        Return Post("txtDonorID", donorId.ToString(), "btnDonorLoad", "Load")
    End Function

    ''' <summary>Saves the loaded donor's screening with good values, as the browser's scripts leave them.</summary>
    Public Function Save(ByVal ParamArray nameValues() As String) As PageClient
        Return Click("btnRegistration", {"txtHemoglobin", "14", "hdnhemoglobinstatus", "Y", "txtTechnician", "Anitha Kumar",
                                          "hidTechnician", "LT01"}.Concat(nameValues).ToArray())
    End Function

    Private Function Receive(ByVal response As HttpResponseMessage) As PageClient
        Html = response.Content.ReadAsStringAsync().Result
        Url = response.RequestMessage.RequestUri
        Assert.True(response.IsSuccessStatusCode, Html)
        Return Me
    End Function

    ''' <summary>What a browser posts: enabled fields, checked boxes, each list's selected option.</summary>
    Private Function FormFields() As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim a As Dictionary(Of String, String) = Attributes(input.Value)
            Dim type As String = If(a.ContainsKey("type"), a("type"), "text")
            If Not a.ContainsKey("name") OrElse a.ContainsKey("disabled") OrElse {"submit", "button"}.Contains(type) Then Continue For
            If type = "checkbox" AndAlso Not a.ContainsKey("checked") Then Continue For
            fields(a("name")) = If(a.ContainsKey("value"), a("value"), If(type = "checkbox", "on", ""))
        Next
        For Each list As Match In Regex.Matches(Html, "<select\b([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            Dim a As Dictionary(Of String, String) = Attributes(list.Groups(1).Value)
            If a.ContainsKey("disabled") Then Continue For
            Dim options As MatchCollection = Regex.Matches(list.Groups(2).Value, "<option([^>]*)>")
            Dim chosen = options.Cast(Of Match)().FirstOrDefault(Function(o) o.Value.Contains("selected="))
            If chosen Is Nothing AndAlso options.Count > 0 Then chosen = options(0)
            If chosen IsNot Nothing Then fields(a("name")) = Attributes(chosen.Value)("value")
        Next
        Return fields
    End Function

    Private Shared Function Attributes(ByVal tag As String) As Dictionary(Of String, String)
        Return Regex.Matches(tag, "([\w$:-]+)=""([^""]*)""").Cast(Of Match)().
            ToDictionary(Function(m) m.Groups(1).Value.ToLowerInvariant(), Function(m) HttpUtility.HtmlDecode(m.Groups(2).Value))
    End Function

    ''' <summary>The value of the input with this id, Nothing when it is not on the page.</summary>
    Public Function Value(ByVal id As String) As String
        Dim input As Match = Regex.Match(Html, "<input\b[^>]*\bid=""" & Regex.Escape(id) & """[^>]*>")
        If Not input.Success Then Return Nothing
        Dim a As Dictionary(Of String, String) = Attributes(input.Value)
        Return If(a.ContainsKey("value"), a("value"), "")
    End Function

    ''' <summary>The option values of a list, the selected one marked with a leading "*".</summary>
    Public Function Options(ByVal id As String) As List(Of String)
        Dim list As Match = Regex.Match(Html, "<select\b[^>]*\bid=""" & id & """[^>]*>(.*?)</select>", RegexOptions.Singleline)
        Return Regex.Matches(list.Groups(1).Value, "<option( selected=""selected"")? value=""([^""]*)""").Cast(Of Match)().
            Select(Function(o) If(o.Groups(1).Success, "*", "") & HttpUtility.HtmlDecode(o.Groups(2).Value)).ToList()
    End Function

    Public Function IsChecked(ByVal id As String) As Boolean
        Return Regex.IsMatch(Html, "<input id=""" & Regex.Escape(id) & """[^>]*checked=""checked""")
    End Function

    ''' <summary>The grid's data rows, each as its cells' texts.</summary>
    Public Function GridRows() As List(Of String())
        Dim grid As String = Regex.Match(Html, "<table[^>]*id=""grdCampDetails"".*?</table>", RegexOptions.Singleline).Value
        Return Regex.Matches(grid, "<tr>(.*?)</tr>", RegexOptions.Singleline).Cast(Of Match)().
            Where(Function(r) r.Value.Contains("lnkEdit")).
            Select(Function(r) Regex.Matches(r.Groups(1).Value, "<td>(.*?)</td>", RegexOptions.Singleline).Cast(Of Match)().
                       Select(Function(c) HttpUtility.HtmlDecode(c.Groups(1).Value.Trim())).ToArray()).ToList()
    End Function
End Class
