' Drives the running site over HTTP as a browser does: keeps the session cookie, follows
' redirects, and posts a page back with its form fields (__VIEWSTATE, __EVENTVALIDATION,
' __EVENTTARGET and __EVENTARGUMENT for link and grid commands). The site's address is the
' setting CALENDAR_URL.
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

' The tests share one database, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Browser

    Shared ReadOnly Site As New Uri(If(Environment.GetEnvironmentVariable("CALENDAR_URL"), "http://127.0.0.1:8080/"))
    ReadOnly client As HttpClient

    Public Property Url As Uri
    Public Property Html As String = ""

    Sub New()
        client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = True})
    End Sub

    Public ReadOnly Property Path As String
        Get
            Return Url.AbsolutePath.TrimStart("/"c)
        End Get
    End Property

    Public Function GetBytes(page As String) As Byte()
        Return client.GetByteArrayAsync(New Uri(Site, page)).Result
    End Function

    Public Function [Get](page As String) As Browser
        Return Send(New HttpRequestMessage(HttpMethod.Get, New Uri(Site, page)))
    End Function

    ''' <summary>Signs in through Login.aspx.</summary>
    Public Shared Function SignedIn(Optional user As String = "admin", Optional password As String = "admin") As Browser
        Dim b As New Browser()
        b.Get("Login.aspx").Submit("btnLogin", ("txtUserName", user), ("txtPassword", password))
        Assert.Equal("Event.aspx", b.Path)
        Return b
    End Function

    ''' <summary>Clicks a submit button (by name) with some fields changed.</summary>
    Public Function Submit(button As String, ParamArray changes As (String, String)()) As Browser
        Dim fields = FormFields()
        If Regex.IsMatch(Html, "<input[^>]*type=""image""[^>]*name=""" & Regex.Escape(button) & """") Then
            fields(button & ".x") = "1" : fields(button & ".y") = "1"
        Else
            fields(button) = InputValue(button)
        End If
        Return Post(fields, changes)
    End Function

    ''' <summary>Raises a postback as __doPostBack does (link buttons, grid commands).</summary>
    Public Function PostBack(target As String, Optional argument As String = "", Optional changes As (String, String)() = Nothing) As Browser
        Dim fields = FormFields()
        fields("__EVENTTARGET") = target
        fields("__EVENTARGUMENT") = argument
        Return Post(fields, If(changes, {}))
    End Function

    ''' <summary>Clicks a submit button with a file chosen in a file input.</summary>
    Public Function SubmitFiles(button As String, files As (String, Byte())(), ParamArray changes As (String, String)()) As Browser
        Dim fields = FormFields()
        fields(button) = InputValue(button)
        Return Post(fields, changes, files)
    End Function

    Function Post(fields As Dictionary(Of String, String), changes As (String, String)(), Optional files As (String, Byte())() = Nothing) As Browser
        For Each c In changes
            fields(c.Item1) = c.Item2
        Next
        Dim action = WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Dim request As New HttpRequestMessage(HttpMethod.Post, New Uri(Url, action))
        If files Is Nothing Then
            request.Content = New FormUrlEncodedContent(fields)
        Else
            Dim multipart As New MultipartFormDataContent()
            For Each f In fields
                multipart.Add(New StringContent(If(f.Value, "")), f.Key)
            Next
            For Each f In files
                multipart.Add(New ByteArrayContent(f.Item2), f.Item1, "logo.png")
            Next
            request.Content = multipart
        End If
        Return Send(request)
    End Function

    Function Send(request As HttpRequestMessage) As Browser
        Dim response = client.Send(request)
        Url = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
        Assert.True(response.IsSuccessStatusCode, Url.ToString() & " answered " & CInt(response.StatusCode) & ": " & Html)
        Return Me
    End Function

    ''' <summary>The fields a browser would post, without any submit or image button.</summary>
    Function FormFields() As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, Tag("input"))
            Dim type = Attribute(m.Value, "type"), name = Attribute(m.Value, "name")
            If name Is Nothing OrElse type = "submit" OrElse type = "image" OrElse type = "file" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not m.Value.Contains("checked=") Then Continue For
            fields(name) = If(Attribute(m.Value, "value"), If(type = "checkbox", "on", ""))
        Next
        For Each m As Match In Regex.Matches(Html, "<select[^>]*name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim options = Regex.Matches(m.Groups(2).Value, "<option[^>]*>")
            Dim chosen = options.Cast(Of Match).FirstOrDefault(Function(o) o.Value.Contains("selected="))
            If chosen Is Nothing AndAlso options.Count > 0 Then chosen = options(0)
            If chosen IsNot Nothing Then fields(WebUtility.HtmlDecode(m.Groups(1).Value)) = Attribute(chosen.Value, "value")
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea[^>]*name=""([^""]*)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            fields(WebUtility.HtmlDecode(m.Groups(1).Value)) = WebUtility.HtmlDecode(m.Groups(2).Value.TrimStart(ControlChars.Cr, ControlChars.Lf))
        Next
        Return fields
    End Function

    Shared Function Attribute(tag As String, name As String) As String
        Dim m = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    ''' <summary>The value of the input whose name or id ends with the given name.</summary>
    Public Function InputValue(name As String) As String
        Dim m = Regex.Matches(Html, Tag("input")).Cast(Of Match).FirstOrDefault(Function(i) Regex.IsMatch(i.Value, "name=""[^""]*" & Regex.Escape(name) & """"))
        If m Is Nothing Then Return Nothing
        Return Attribute(m.Value, "value")
    End Function

    ''' <summary>An opening tag, whose quoted attribute values may hold "&gt;" as Mono writes it.</summary>
    Shared Function Tag(name As String) As String
        Return "<" & name & "(?:[^>""]|""[^""]*"")*>"
    End Function

    ''' <summary>The full name of the form field whose id ends with the given id.</summary>
    Public Function Field(id As String) As String
        Dim m = Regex.Match(Html, "<(?:input|select|textarea)[^>]*name=""([^""]*)""[^>]*id=""[^""]*" & Regex.Escape(id) & "(?:_-?\d+)?""")
        Assert.True(m.Success, "no field " & id)
        Return WebUtility.HtmlDecode(m.Groups(1).Value)
    End Function

    ''' <summary>The table row that holds this text.</summary>
    Public Function Row(text As String) As String
        Return Regex.Matches(Html, "<tr[^>]*>.*?</tr>", RegexOptions.Singleline).Cast(Of Match).Select(Function(m) m.Value).FirstOrDefault(Function(r) r.Contains(text))
    End Function

    ''' <summary>The __doPostBack target and argument of the link whose id holds linkId, in the row
    ''' that holds rowText.</summary>
    Public Function ClickLink(rowText As String, linkId As String, Optional changes As (String, String)() = Nothing) As Browser
        Dim r = Row(rowText)
        Assert.True(r IsNot Nothing, "no row with " & rowText)
        Dim m = Regex.Match(r, "<a[^>]*id=""[^""]*" & Regex.Escape(linkId) & "[^""]*""[^>]*__doPostBack\(&#39;([^&]*)&#39;,&#39;([^&]*)&#39;\)")
        Assert.True(m.Success, "no link " & linkId & " in " & r)
        Return PostBack(m.Groups(1).Value, m.Groups(2).Value, changes)
    End Function

    ''' <summary>The value of the option with this text in the select with this id.</summary>
    Public Function OptionValue(selectId As String, text As String) As String
        Dim list = Regex.Match(Html, "<select[^>]*id=""" & Regex.Escape(selectId) & """[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        Return WebUtility.HtmlDecode(Regex.Match(list, "<option[^>]*value=""([^""]*)""[^>]*>" & Regex.Escape(text) & "</option>").Groups(1).Value)
    End Function

    ''' <summary>The text of the element with this id, tags removed.</summary>
    Public Function Text(id As String) As String
        Dim m = Regex.Match(Html, "<(\w+)[^>]*id=""" & Regex.Escape(id) & """[^>]*>(.*?)</\1>", RegexOptions.Singleline)
        Return If(m.Success, WebUtility.HtmlDecode(Regex.Replace(m.Groups(2).Value, "<[^>]*>", "")).Trim(), Nothing)
    End Function

End Class
