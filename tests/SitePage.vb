''' <summary>
''' The page as a browser sees it: it keeps the session cookie, reads the form the page rendered
''' and posts it back with the hidden fields, the inputs a browser sends and what the user changed.
''' </summary>
Public Class SitePage
    Public Shared ReadOnly Address As String =
        If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080/SG/SGApplication.aspx")
    Private Const Prefix As String = "ctl00$CPH_HelpDesk$"
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})

    Public Property Url As Uri
    Public Property Html As String
    Public Property Response As HttpResponseMessage

    Public Function Open(Optional ByVal query As String = "") As SitePage
        Url = New Uri(Address & query)
        Return Load(client.GetAsync(Url).Result)
    End Function

    ''' <summary>Clicks a submit button; fields are "name=value" changes to the form.</summary>
    Public Function Click(ByVal button As String, ByVal ParamArray fields() As String) As SitePage
        Dim form As Dictionary(Of String, String) = Changed(fields)
        form(Prefix & button) = button
        Return Submit(form)
    End Function

    ''' <summary>Posts back as an auto-postback control or a pager link does.</summary>
    Public Function PostBack(ByVal target As String, ByVal argument As String, ByVal ParamArray fields() As String) As SitePage
        Dim form As Dictionary(Of String, String) = Changed(fields)
        form("__EVENTTARGET") = Prefix & target
        form("__EVENTARGUMENT") = argument
        Return Submit(form)
    End Function

    Private Function Changed(ByVal fields() As String) As Dictionary(Of String, String)
        Dim form As Dictionary(Of String, String) = Inputs()
        For Each field As String In fields
            Dim parts As String() = field.Split("="c, 2)
            form(Prefix & parts(0)) = parts(1)
        Next
        Return form
    End Function

    Private Function Submit(ByVal form As Dictionary(Of String, String)) As SitePage
        Url = New Uri(Url, WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value))
        Return Load(client.PostAsync(Url, New FormUrlEncodedContent(form)).Result)
    End Function

    Private Function Load(ByVal message As HttpResponseMessage) As SitePage
        Response = message
        Html = message.Content.ReadAsStringAsync().Result
        Return Me
    End Function

    Private Shared Function Attributes(ByVal tag As String) As Dictionary(Of String, String)
        Return Regex.Matches(tag, "([\w-]+)=""([^""]*)""").ToDictionary(
            Function(m) m.Groups(1).Value, Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
    End Function

    ''' <summary>What a browser posts: enabled hidden and text inputs, checked radios, text areas
    ''' and the selected option of each list.</summary>
    Public Function Inputs() As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each tag As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim a As Dictionary(Of String, String) = Attributes(tag.Value)
            If Not a.ContainsKey("name") OrElse a.ContainsKey("disabled") Then Continue For
            Dim type As String = a("type")
            If type = "hidden" OrElse type = "text" OrElse (type = "radio" AndAlso a.ContainsKey("checked")) Then
                form(a("name")) = If(a.ContainsKey("value"), a("value"), "")
            End If
        Next
        For Each area As Match In Regex.Matches(Html, "<textarea[^>]*name=""([^""]*)""[^>]*>\r?\n?(.*?)</textarea>", RegexOptions.Singleline)
            form(WebUtility.HtmlDecode(area.Groups(1).Value)) = WebUtility.HtmlDecode(area.Groups(2).Value)
        Next
        For Each list As Match In Regex.Matches(Html, "<select[^>]*name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim options = Regex.Matches(list.Groups(2).Value, "<option[^>]*>").Select(Function(o) Attributes(o.Value)).ToList()
            Dim chosen = If(options.FirstOrDefault(Function(o) o.ContainsKey("selected")), options.FirstOrDefault())
            If chosen IsNot Nothing Then form(WebUtility.HtmlDecode(list.Groups(1).Value)) = chosen("value")
        Next
        Return form
    End Function

    ''' <summary>The value the form would post for a control, Nothing when it posts none.</summary>
    Public Function Field(ByVal name As String) As String
        Dim form As Dictionary(Of String, String) = Inputs()
        Return If(form.ContainsKey(Prefix & name), form(Prefix & name), Nothing)
    End Function

    ''' <summary>The opening tag a control rendered, Nothing when it is not rendered.</summary>
    Public Function Tag(ByVal id As String) As String
        Dim found As Match = Regex.Match(Html, "<[^>]*id=""ctl00_CPH_HelpDesk_" & id & """[^>]*>")
        Return If(found.Success, found.Value, Nothing)
    End Function

    Public Function IsEnabled(ByVal id As String) As Boolean
        Return Not Tag(id).Contains("disabled=")
    End Function

    ''' <summary>A list's options: group 1 their attributes, group 2 their text.</summary>
    Private Function Options(ByVal id As String) As List(Of Match)
        Dim list As String = Regex.Match(Html, "id=""ctl00_CPH_HelpDesk_" & id & """[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        Return Regex.Matches(list, "<option([^>]*)>([^<]*)</option>").ToList()
    End Function

    Public Function OptionTexts(ByVal id As String) As List(Of String)
        Return Options(id).Select(Function(m) WebUtility.HtmlDecode(m.Groups(2).Value)).ToList()
    End Function

    ''' <summary>The option a browser shows: the selected one, else the first.</summary>
    Public Function SelectedOptionText(ByVal id As String) As String
        Dim all As List(Of Match) = Options(id)
        Dim chosen As Match = If(all.FirstOrDefault(Function(m) m.Groups(1).Value.Contains("selected=")), all(0))
        Return WebUtility.HtmlDecode(chosen.Groups(2).Value)
    End Function

    ''' <summary>The messages the page shows as browser alerts, as the user reads them.</summary>
    Public Function Alerts() As List(Of String)
        Return Regex.Matches(Html, "alert\('((?:[^'\\]|\\.)*)'\)").Select(Function(m) Regex.Unescape(m.Groups(1).Value)).ToList()
    End Function

    Public Function Summary() As String
        Return Regex.Match(Html, "id=""ctl00_CPH_HelpDesk_uxValidationSummary""[^>]*>(.*?)</div>", RegexOptions.Singleline).Groups(1).Value
    End Function

    ''' <summary>The grid's rows on the current page, each as its cells' text.</summary>
    Public Function GridRows() As List(Of List(Of String))
        Dim grid As String = Regex.Match(Html, "id=""ctl00_CPH_HelpDesk_uxSGApplicationGrid"".*?</table>", RegexOptions.Singleline).Value
        Return Regex.Matches(grid, "<tr>(.*?)</tr>", RegexOptions.Singleline).Select(
            Function(row) Regex.Matches(row.Groups(1).Value, "<td[^>]*>(.*?)</td>", RegexOptions.Singleline).Select(
                Function(cell) WebUtility.HtmlDecode(Regex.Replace(cell.Groups(1).Value, "<[^>]*>", " ").Trim())).ToList()).
            Where(Function(cells) cells.Count = 10).ToList()
    End Function

    Public Function SelectLinks() As List(Of String)
        Return Regex.Matches(Html, "href='(SGApplication\.aspx\?openmode=select&sgid=\d+)[^']*'").Select(Function(m) m.Groups(1).Value).ToList()
    End Function
End Class
