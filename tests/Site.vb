Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>One browser session with the site served on 127.0.0.1:8080: pages, postbacks, what they show.</summary>
Public Class Site
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {
        .BaseAddress = New Uri("http://127.0.0.1:8080/")}
    Public Html As String
    Public Response As HttpResponseMessage

    ''' <summary>A session signed in as tester with that ROC year and month, on url.</summary>
    Public Shared Function SignedIn(ByVal url As String, Optional ByVal year As Integer = 115, Optional ByVal month As Integer = 12) As Site
        Dim s As New Site
        s.Open("SignIn.ashx?UserName=tester&Year=" & year & "&Month=" & month & "&ReturnUrl=" & Uri.EscapeDataString(url))
        Return s
    End Function

    Public Function Open(ByVal url As String) As String
        Return Receive(client.GetAsync(url).Result)
    End Function

    ''' <summary>Posts the page back with its fields, changed by "name=value" pairs.</summary>
    Public Function Post(ByVal ParamArray changes() As String) As String
        Dim fields As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input type=""(?:hidden|text)""([^>]*)>")
            Dim name As String = Regex.Match(m.Value, "name=""([^""]+)""").Groups(1).Value
            fields(name) = WebUtility.HtmlDecode(Regex.Match(m.Value, "value=""([^""]*)""").Groups(1).Value)
        Next
        For Each m As Match In Regex.Matches(Html, "<select name=""([^""]+)""")
            If Options(m.Groups(1).Value).Any() Then fields(m.Groups(1).Value) = Selected(m.Groups(1).Value)
        Next
        For Each change As String In changes
            fields(change.Split("="c)(0)) = change.Substring(change.IndexOf("="c) + 1)
        Next
        Dim action As String = WebUtility.HtmlDecode(Regex.Match(Html, "<form method=""post"" action=""([^""]*)""").Groups(1).Value)
        Return Receive(client.PostAsync(New Uri(Response.RequestMessage.RequestUri, action), New FormUrlEncodedContent(fields)).Result)
    End Function

    Private Function Receive(ByVal r As HttpResponseMessage) As String
        Response = r
        Html = r.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    ''' <summary>The option values (or texts) of a list.</summary>
    Public Function Options(ByVal name As String, Optional ByVal texts As Boolean = False) As String()
        Dim list As String = Regex.Match(Html, "<select name=""" & name & """.*?</select>", RegexOptions.Singleline).Value
        Return (From o As Match In Regex.Matches(list, "value=""([^""]*)"">([^<]*)<")
                Select WebUtility.HtmlDecode(o.Groups(If(texts, 2, 1)).Value)).ToArray()
    End Function

    Public Function Selected(ByVal name As String) As String
        Dim list As String = Regex.Match(Html, "<select name=""" & name & """.*?</select>", RegexOptions.Singleline).Value
        Dim chosen As Match = Regex.Match(list, "selected=""selected"" value=""([^""]*)""")
        Return If(chosen.Success, chosen.Groups(1).Value, Options(name).FirstOrDefault())
    End Function

    ''' <summary>The text of a span or the value of a text box.</summary>
    Public Function Text(ByVal id As String) As String
        Dim m As Match = Regex.Match(Html, "<span id=""" & id & """>([^<]*)<")
        If Not m.Success Then m = Regex.Match(Html, "value=""([^""]*)"" name=""" & id & """")
        Return WebUtility.HtmlDecode(m.Groups(1).Value)
    End Function

    ''' <summary>The buttons that the page shows, by name.</summary>
    Public Function Buttons() As String()
        Return (From m As Match In Regex.Matches(Html, "<input type=""submit"" name=""([^""]+)""") Select m.Groups(1).Value).ToArray()
    End Function

    ''' <summary>The cells of each row of the table with that id, or of the whole page (a download).</summary>
    Public Function Rows(Optional ByVal tableId As String = "") As List(Of String())
        Dim table As String = If(tableId = "", Html, Regex.Match(Html, "id=""" & tableId & """.*?</table>", RegexOptions.Singleline).Value)
        Return (From tr As Match In Regex.Matches(table, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline)
                Select (From td As Match In Regex.Matches(tr.Groups(1).Value, "<t[dh][^>]*>(.*?)</t[dh]>", RegexOptions.Singleline)
                        Select WebUtility.HtmlDecode(td.Groups(1).Value).Trim().Replace(ChrW(160), "")).ToArray()).ToList()
    End Function

    ''' <summary>The file name of a download, "" for a page.</summary>
    Public Function Download() As String
        Return If(Response.Content.Headers.ContentDisposition?.FileName, "")
    End Function
End Class
