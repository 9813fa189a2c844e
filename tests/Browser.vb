Imports System.Net

' Talks to the running site as a browser does: one session cookie, a GET, then postbacks that carry
' every field of the page's form (hidden fields, text boxes, checked boxes, selected options) with
' the ones a test sets.
Public Class Browser
    Public Const Site As String = "http://127.0.0.1:8080/"
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
    Private url As String
    Public Html As String

    Public Function Open(page As String) As String
        url = Site & page
        Html = client.GetStringAsync(url).Result
        Return Html
    End Function

    ' Posts the page back. fields are name/value pairs; a name given replaces the form's values for
    ' that name, and a name given twice posts both values (a multi-select list).
    Public Function Post(ParamArray fields() As String) As String
        Return PostBack("", fields)
    End Function

    ' A postback raised by a control with AutoPostBack (its name goes in __EVENTTARGET).
    Public Function PostBack(target As String, ParamArray fields() As String) As String
        Dim form = FormFields()
        Dim given As New List(Of KeyValuePair(Of String, String))
        For i = 0 To fields.Length - 1 Step 2
            Dim name = fields(i)
            form.RemoveAll(Function(f) f.Key = name)
            given.Add(New KeyValuePair(Of String, String)(name, fields(i + 1)))
        Next
        form.RemoveAll(Function(f) f.Key = "__EVENTTARGET")
        form.Add(New KeyValuePair(Of String, String)("__EVENTTARGET", target))
        form.AddRange(given)
        Dim action = Regex.Match(Html, "<form[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase).Groups(1).Value
        If action <> "" Then url = New Uri(New Uri(url), WebUtility.HtmlDecode(action)).ToString()
        Dim response = client.PostAsync(url, New FormUrlEncodedContent(form)).Result
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    ' Follows a postback link (a grid's pager or sort link) by the text it shows, e.g. "&gt;" for the next page,
    ' with the form's fields changed as in Post.
    Public Function Click(linkText As String, ParamArray fields() As String) As String
        Dim link = Regex.Match(Html, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)""[^>]*>" & Regex.Escape(linkText) & "<")
        Assert.True(link.Success, "no link " & linkText)
        Return PostBack(link.Groups(1).Value, fields)
    End Function

    Private Function FormFields() As List(Of KeyValuePair(Of String, String))
        Dim form As New List(Of KeyValuePair(Of String, String))
        For Each tag As Match In Regex.Matches(Html, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim name = Attribute(tag.Value, "name"), type = If(Attribute(tag.Value, "type"), "text").ToLower()
            If name Is Nothing OrElse type = "submit" OrElse type = "image" OrElse type = "button" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Attribute(tag.Value, "checked") Is Nothing Then Continue For
            form.Add(New KeyValuePair(Of String, String)(name, If(Attribute(tag.Value, "value"), If(type = "checkbox", "on", ""))))
        Next
        For Each sel As Match In Regex.Matches(Html, "<select\b([^>]*)>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name = Attribute(sel.Groups(1).Value, "name")
            Dim options = Regex.Matches(sel.Groups(2).Value, "<option\b([^>]*)>([^<]*)", RegexOptions.IgnoreCase)
            Dim chosen = options.Cast(Of Match).Where(Function(o) Attribute(o.Groups(1).Value, "selected") IsNot Nothing).ToList()
            If chosen.Count = 0 AndAlso options.Count > 0 AndAlso Attribute(sel.Groups(1).Value, "multiple") Is Nothing AndAlso
               Attribute(sel.Groups(1).Value, "size") Is Nothing Then chosen.Add(options(0))
            For Each o In chosen
                form.Add(New KeyValuePair(Of String, String)(name, If(Attribute(o.Groups(1).Value, "value"), WebUtility.HtmlDecode(o.Groups(2).Value))))
            Next
        Next
        For Each area As Match In Regex.Matches(Html, "<textarea\b([^>]*)>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ' A browser drops the line break that opens a textarea's text.
            Dim text = Regex.Replace(area.Groups(2).Value, "^\r?\n", "")
            form.Add(New KeyValuePair(Of String, String)(Attribute(area.Groups(1).Value, "name"), WebUtility.HtmlDecode(text)))
        Next
        Return form
    End Function

    Private Shared Function Attribute(tag As String, name As String) As String
        Dim m = Regex.Match(tag, "\s" & name & "(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+)))?", RegexOptions.IgnoreCase)
        If Not m.Success Then Return Nothing
        Return WebUtility.HtmlDecode(m.Groups(1).Value & m.Groups(2).Value & m.Groups(3).Value)
    End Function

    ' The page's text with the tags taken out and white space folded, for reading what it shows.
    Public ReadOnly Property Text As String
        Get
            Return Regex.Replace(WebUtility.HtmlDecode(Regex.Replace(Html, "<[^>]+>", " ")), "\s+", " ")
        End Get
    End Property
End Class
