Imports System.Text
Imports System.Web

Namespace ExcelHelper
    Public Class ShowExcelObj
        ''' <summary>
        ''' Sends dt to the browser as an Excel download named fileName: an HTML table in charset
        ''' (Nothing: UTF-8). title goes above it and footer below; showHeader writes the column
        ''' names; columns picks and orders them (Nothing: all); border and cellPadding are the
        ''' table's; textColumns lists 1-based columns that a spreadsheet keeps as text ("1,3");
        ''' headerStyle and rowStyle style their rows. endResponse ends the response; otherwise
        ''' the rest of the request runs but writes nothing more.
        ''' </summary>
        Public Shared Sub ShowExcel(ByVal dt As DataTable, ByVal fileName As String, ByVal title As String,
                                    ByVal showHeader As Boolean, ByVal columns() As String, ByVal endResponse As Boolean,
                                    ByVal footer As String, ByVal border As Integer, ByVal cellPadding As Integer,
                                    ByVal textColumns As String, ByVal headerStyle As String, ByVal rowStyle As String,
                                    ByVal charset As String)
            Dim r As HttpResponse = HttpContext.Current.Response
            If columns Is Nothing Then columns = (From c As DataColumn In dt.Columns Select c.ColumnName).ToArray()
            Dim asText() As String = (textColumns & "").Split(","c)
            Dim sb As New StringBuilder("<html><head><meta charset=""" & If(charset, "utf-8") & """></head><body>")
            If title IsNot Nothing Then sb.Append("<h3>" & HttpUtility.HtmlEncode(title) & "</h3>")
            sb.Append("<table border=""" & border & """ cellpadding=""" & cellPadding & """>")
            If showHeader Then
                sb.Append("<tr style=""" & headerStyle & """>")
                For Each c As String In columns
                    sb.Append("<th>" & HttpUtility.HtmlEncode(c) & "</th>")
                Next
                sb.Append("</tr>")
            End If
            For Each row As DataRow In dt.Rows
                sb.Append("<tr style=""" & rowStyle & """>")
                For i As Integer = 0 To columns.Length - 1
                    sb.Append(If(asText.Contains(CStr(i + 1)), "<td style=""mso-number-format:'\@'"" sdnum=""1033;0;@"">", "<td>") &
                              HttpUtility.HtmlEncode(row(columns(i)) & "") & "</td>")
                Next
                sb.Append("</tr>")
            Next
            sb.Append("</table>" & If(footer Is Nothing, "", "<p>" & HttpUtility.HtmlEncode(footer) & "</p>") & "</body></html>")
            r.Clear()
            r.ContentType = "application/vnd.ms-excel"
            r.ContentEncoding = Encoding.GetEncoding(If(charset, "utf-8"))
            r.AddHeader("Content-Disposition", "attachment; filename=" & HttpUtility.UrlPathEncode(fileName))
            r.Write(sb.ToString())
            If endResponse Then
                r.End()
            Else
                r.Flush()
                r.SuppressContent = True
                HttpContext.Current.ApplicationInstance.CompleteRequest()
            End If
        End Sub
    End Class
End Namespace
