Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ToolsFun
    Public Module SessionFun
        ''' <summary>
        ''' With no signed-in user (value empty), sends the browser to the sign-in and ends the
        ''' response. Mode 1 comes back to this page afterwards.
        ''' </summary>
        Public Sub CheckSession(ByVal page As Page, ByVal value As Object, ByVal mode As Integer)
            If value & "" <> "" Then Return
            page.Response.Redirect("SignIn.ashx" & If(mode = 1, "?ReturnUrl=" & HttpUtility.UrlEncode(page.Request.RawUrl), ""), True)
        End Sub
    End Module

    Public Class WebMsgFun
        ''' <summary>Writes a browser alert of msg straight into the response.</summary>
        Public Shared Sub Show(ByVal msg As String)
            HttpContext.Current.Response.Write("<script>alert(" & HttpUtility.JavaScriptStringEncode(msg, True) & ");</script>")
        End Sub
    End Class

    Public Class WebDDListFun
        ''' <summary>
        ''' Fills list from dt's Code and Name columns. firstText, when given, leads as the choice
        ''' "" (all); selValue is then selected; keepItems appends to the items already there;
        ''' codeInText shows the code before the name.
        ''' </summary>
        Public Shared Sub SetItems(ByVal list As ListControl, ByVal dt As DataTable, ByVal firstText As String,
                                   ByVal selValue As String, ByVal keepItems As Boolean, ByVal codeInText As Boolean)
            If Not keepItems Then list.Items.Clear()
            If firstText IsNot Nothing Then list.Items.Add(New ListItem(firstText, ""))
            For Each row As DataRow In dt.Rows
                list.Items.Add(New ListItem(If(codeInText, row("Code") & " ", "") & row("Name"), row("Code") & ""))
            Next
            If selValue IsNot Nothing Then list.SelectedIndex = FindIdx(list.Items, selValue, False)
        End Sub

        ''' <summary>The index of the item with that value (or text, when byText), else -1.</summary>
        Public Shared Function FindIdx(ByVal items As ListItemCollection, ByVal value As String, ByVal byText As Boolean) As Integer
            For i As Integer = 0 To items.Count - 1
                If If(byText, items(i).Text, items(i).Value) = value Then Return i
            Next
            Return -1
        End Function
    End Class

    Public Enum DateStyle
        ''' <summary>ROC date, yyy/MM/dd, the year in as many digits as it has.</summary>
        BDateDyn
    End Enum

    Public Class WebDateFun
        ''' <summary>
        ''' Reads an ROC date typed as "115/12/1", "115/12/01" or "1151201" and gives it as
        ''' "115/12/01"; empty or no date gives "".
        ''' </summary>
        Public Shared Function StrToDate(ByVal text As String, ByVal style As DateStyle) As String
            Dim parts() As String = (text & "").Trim().Split("/"c, "-"c, "."c)
            If parts.Length = 1 AndAlso parts(0).Length >= 5 Then
                Dim s As String = parts(0)
                parts = {s.Substring(0, s.Length - 4), s.Substring(s.Length - 4, 2), s.Substring(s.Length - 2)}
            End If
            Dim y, m, d As Integer
            If parts.Length <> 3 OrElse Not Integer.TryParse(parts(0), y) OrElse Not Integer.TryParse(parts(1), m) _
                OrElse Not Integer.TryParse(parts(2), d) OrElse y < 1 OrElse m < 1 OrElse m > 12 _
                OrElse d < 1 OrElse d > Date.DaysInMonth(y + 1911, m) Then Return ""
            Return y & "/" & m.ToString("00") & "/" & d.ToString("00")
        End Function
    End Class
End Namespace
