Imports Xunit

''' <summary>The repayment report page, FrmCashRePayRpt, on the rows of testdata.sql.</summary>
Public Class RepayReportTests
    ''' <summary>
    ''' Site.SignedIn passes this path as ReturnUrl, so the sign-in handler redirects straight back
    ''' to the report page.
    ''' </summary>
    Private Const Page As String = "FrmCashRePayRpt.aspx"

    <Fact>
    Public Sub Opening_ListsThisMonthsRepaymentsOfTheUsersFirstSort()
        ' SignedIn stores ROC year 115 and month 12 in the Session, but the expected dates below
        ' come from Date.Today, so this page's default range follows the clock and not those
        ' Session values.
        Dim s As Site = Site.SignedIn(Page)
        Assert.Equal({"A1"}, s.Options("ddlSort"))
        Assert.Equal(Date.Today.ToString("yyyy'/'MM'/'01"), s.Text("txtcrpDateS"))
        ' The end date is the real last day of the current month, e.g. a February 2024 run gives
        ' 2024/02/29; the quoted '/' keeps the separator fixed whatever the culture's date
        ' separator is.
        Assert.Equal(New Date(Date.Today.Year, Date.Today.Month, Date.DaysInMonth(Date.Today.Year, Date.Today.Month)).ToString("yyyy'/'MM'/'dd"), s.Text("txtcrpDateE"))
        Assert.Equal("共 2 筆資料", s.Text("labRowCount"))
        ' Skip(1) drops the header row; the first cell of each data row is the user number.
        Assert.Equal({"U001", "U002"}, s.Rows("GV").Skip(1).Select(Function(r) r(0)))
        Assert.Equal("5,000", s.Text("labcrpMoney"))
        Assert.Equal("3,000", s.Text("labcrpRpMoney"))
    End Sub

    ''' <summary>Each filter of CollectFilterTxt narrows the list; the count and sums follow.</summary>
    <Theory>
    <InlineData("txtcrpUserNo=U002", "U002", "2,000", "0")>
    <InlineData("txtcrpMemo=出差", "U001", "3,000", "3,000")>
    <InlineData("txtcrpDateS=2000/01/01", "U001,U001,U002", "5,500", "3,000")>
    <InlineData("txtcrpExpectReturnDateS=#+15", "U002", "2,000", "0")>
    <InlineData("txtcrpExpectReturnDateE=#+15", "U001", "3,000", "3,000")>
    <InlineData("txtcrpRpDateS=#+0", "U001", "3,000", "3,000")>
    <InlineData("txtcrpRpDateE=#-1", "", "0", "0")>
    <InlineData("ddlRpMoneyFlag=0", "U002", "2,000", "0")>
    <InlineData("ddlRpMoneyFlag=1", "U001", "3,000", "3,000")>
    Public Sub List_EachFilterNarrowsTheRowsAndSums(ByVal filter As String, ByVal users As String, ByVal money As String, ByVal repaid As String)
        Dim s As Site = Site.SignedIn(Page)
        ' A "#+n" or "#-n" suffix is replaced by a date relative to the first of this month, e.g.
        ' in March 2025 "txtcrpExpectReturnDateS=#+15" becomes
        ' "txtcrpExpectReturnDateS=2025/03/16", and "#-1" gives the previous month's last day.
        If filter.Contains("#") Then  ' "#+n": n days after this month's first day
            Dim first As New Date(Date.Today.Year, Date.Today.Month, 1)
            filter = filter.Split("#"c)(0) & first.AddDays(CInt(filter.Split("#"c)(1))).ToString("yyyy'/'MM'/'dd")
        End If
        ' Post resends every text, hidden and select value of the current page, overridden by
        ' these pairs; the button's name=value pair is what makes the server run that button's
        ' click.
        s.Post(filter, "btnList=查詢")
        Dim shown As String() = s.Rows("GV").Skip(1).Select(Function(r) r(0)).ToArray()
        Assert.Equal(users, String.Join(",", shown))
        ' The count label is checked against the rows actually shown, so the empty case must read
        ' with a count of 0.
        Assert.Equal("共 " & shown.Length & " 筆資料", s.Text("labRowCount"))
        Assert.Equal(money, s.Text("labcrpMoney"))
        Assert.Equal(repaid, s.Text("labcrpRpMoney"))
    End Sub

    <Fact>
    Public Sub Print_SendsTheSameRowsAsCashRePayXls()
        Dim s As Site = Site.SignedIn(Page)
        s.Post("btnPrint=列印")
        ' Download reads the Content-Disposition file name, so a file name here proves the
        ' response is an attachment and not the page.
        Assert.Equal("cashRePay.xls", s.Download())
        Assert.Equal("application/vnd.ms-excel", s.Response.Content.Headers.ContentType.MediaType)
        ' Rows() with no id parses the whole response body, so the export is an HTML table whose
        ' first row holds the field names.
        Dim rows As List(Of String()) = s.Rows()
        Assert.Equal({"crpUserNo", "crpMemo", "crpDate", "crpExpectReturnDate", "crpRPDate", "crpMoney", "crpRpMoney"}, rows(0))
        Assert.Equal({"U001", "U002"}, rows.Skip(1).Select(Function(r) r(0)))
        ' Row 2 is U002; its last two cells are the amount and the repaid amount, sent unformatted
        ' ("2000"), unlike the page's "2,000".
        Assert.Equal({"2000", "0"}, rows(2).Skip(5))
    End Sub

    <Fact>
    Public Sub Print_WithNoRows_AlertsAndSendsNoFile()
        Dim s As Site = Site.SignedIn(Page)
        s.Post("txtcrpUserNo=nobody", "btnPrint=列印")
        Assert.Equal("", s.Download())
        Assert.Contains("<script>alert(""無資料可列印!"");</script>", s.Html)
    End Sub
End Class
