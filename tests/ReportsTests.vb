Imports Xunit
Imports BIZ.Cash.DAT
Imports ToolsFun

''' <summary>The reports page's query and its five Excel reports, on the vouchers of testdata.sql.</summary>
Public Class ReportsTests
    ''' <summary>
    ''' Skips the header row and joins column i of every other row, including a total row if there
    ''' is one, e.g. "0001,0002,合計".
    ''' </summary>
    Private Shared Function Column(ByVal rows As List(Of String()), ByVal i As Integer) As String
        Return String.Join(",", rows.Skip(1).Select(Function(r) r(i)))
    End Function

    <Fact>
    Public Sub Show_ListsThePaymentLinesWithATotal()
        Dim s As Site = Site.SignedIn("FrmPrint.aspx?MenuID=CASH01")
        s.Post("btn_Show=查詢")
        Dim rows As List(Of String()) = s.Rows("GridView1")
        Assert.Equal({"日期", "字號", "受款人", "摘要", "金額", "經手人", "狀態"}, rows(0))
        ' Line dates are shown in Gregorian form (2026 is ROC 115), while the range on the total
        ' row keeps the ROC form typed in the filters.
        Assert.Equal({"2026-12-03", "0001", "李大華", "影印", "300", "W01", "未撥還"}, rows(1))
        ' The total row's first cell is the date range from TBBDate to TBEDate, and its amount is
        ' formatted with a thousands separator.
        Assert.Equal({"115/12/01～115/12/31", "合計", "", "", "1,500", "", ""}, rows.Last())
    End Sub

    ''' <summary>Each filter of the page narrows the query; plan and outlay arrive as "year:code".</summary>
    <Theory>
    <InlineData("DDLRptName=1", "0002")>
    <InlineData("ddl_Status=1", "")>
    <InlineData("txt_PayName=王", "0001")>
    <InlineData("txt_acpSubMemo=影印", "0001")>
    <InlineData("txt_acmWorkUserNo=W02", "")>
    <InlineData("DDLWorkDep=D02", "0001,0001")>
    <InlineData("DDLBgtDep=D02", "")>
    <InlineData("DDLPlan=115:B01", "")>
    <InlineData("DDLOul=1:420030", "0001,0001")>
    <InlineData("ddl_Sort=A2", "0003")>
    <InlineData("TBBDate=1151204", "")>
    Public Sub Show_EachFilterNarrowsTheLines(ByVal filter As String, ByVal vouchers As String)
        Dim s As Site = Site.SignedIn("FrmPrint.aspx?MenuID=CASH01")
        s.Post(filter, "btn_Show=查詢")
        Dim rows As List(Of String()) = s.Rows("GridView1")
        ' Take(rows.Count - 2) after Skip(1) drops both the header and the total row; column 1 is
        ' the voucher number, repeated once per line, and "" means no lines matched.
        Assert.Equal(vouchers, String.Join(",", rows.Skip(1).Take(rows.Count - 2).Select(Function(r) r(1))))
    End Sub

    <Fact>
    Public Sub PrintLedger_SendsTheBatchsLedgerWithItsBalance()
        Dim s As Site = Site.SignedIn("FrmPrint.aspx?MenuID=CASH01")
        s.Post("BtnPrint=收支明細帳")
        Assert.Equal("cash01.xls", s.Download())
        Dim rows As List(Of String()) = s.Rows()
        Assert.Equal({"日期", "科目", "摘要", "受款人", "經手人", "收(貸)入", "支(借)出", "餘額"}, rows(0))
        ' Column 7 is the running balance: 10000, then 10000 − 300 = 9700, then 9700 − 1200 =
        ' 8500.
        Assert.Equal("10000,9700,8500", Column(rows, 7))
        ' A fresh signed-in Site starts from the page's opening values, not from the first post's.
        s = Site.SignedIn("FrmPrint.aspx?MenuID=CASH01")
        s.Post("DDLRptName=1", "DDLPlan=115:A01", "BtnPrint=收支明細帳")
        Assert.Equal("10000", Column(s.Rows(), 7))
    End Sub

    <Fact>
    Public Sub PrintList_SendsThePilesDocuments()
        Dim s As Site = Site.SignedIn("FrmPrint.aspx?MenuID=CASH02")
        s.Post("BtnPrintList=零用金清單")
        Assert.Equal("Cash02.xls", s.Download())
        Assert.Equal("0001,0002,合計", Column(s.Rows(), 0))
        ' The last value is the total row: 1500 + 500 = 2000, sent without a thousands separator.
        Assert.Equal("1500,500,2000", Column(s.Rows(), 3))
        s = Site.SignedIn("FrmPrint.aspx?MenuID=CASH02")
        s.Post("DDLOul=1:420040", "BtnPrintList=零用金清單")
        Assert.Equal("0002,合計", Column(s.Rows(), 0))
    End Sub

    <Fact>
    Public Sub PrintTotal_SendsTheRequestsPerOutlayItemInOrder()
        Dim s As Site = Site.SignedIn("FrmPrint.aspx?MenuID=CASH02")
        s.Post("BtnPrintTotal=總清單")
        Assert.Equal("Cash03.xls", s.Download())
        ' Column 4 holds the outlay codes in order, and the total row's cell is empty; the amounts
        ' add up to 1200 + 300 + 500 = 2000.
        Assert.Equal("420020,420030,420040,", Column(s.Rows(), 4))
        Assert.Equal("1200,300,500,2000", Column(s.Rows(), 5))
    End Sub

    <Fact>
    Public Sub PrintPayList_SendsThePaymentsPerPayee()
        Dim s As Site = Site.SignedIn("FrmPrint.aspx?MenuID=CASH04")
        s.Post("btnPrintPayList=支付清單")
        Assert.Equal("Cash04.xls", s.Download())
        Assert.Equal("李大華,王小明,合計", Column(s.Rows(), 0))
        ' Payee sums 300 + 1700 give the 2000 total.
        Assert.Equal("300,1700,2000", Column(s.Rows(), 2))
    End Sub

    <Fact>
    Public Sub PrintEtcList_SendsTheAccountsElectronicPayments()
        Dim s As Site = Site.SignedIn("FrmPrint.aspx?MenuID=CASH05")
        s.Post("ddlAccNo=0002", "btnEtcList=電子支付清單")
        Assert.Equal("Cash05.xls", s.Download())
        Assert.Equal("李四,合計", Column(s.Rows(), 0))
        Assert.Equal("3000,3000", Column(s.Rows(), 3))
    End Sub

    <Fact>
    Public Sub Print_ReportNamedByTheMenuInAnyCase()
        ' This menu row's BtnPrint sends the payee list, keeping the case of "CASH04" in the file
        ' name, where the CASH04 pay-list button sends "Cash04.xls".
        Dim s As Site = Site.SignedIn("FrmPrint.aspx?MenuID=T_RPT")
        s.Post("BtnPrint=收支明細帳")
        Assert.Equal("CASH04.xls", s.Download())
        Assert.Equal("李大華,王小明,合計", Column(s.Rows(), 0))
    End Sub

    ''' <summary>With no batch chosen every print button alerts and sends no file.</summary>
    <Theory>
    <InlineData("CASH02", "BtnPrintList=零用金清單")>
    <InlineData("CASH02", "BtnPrintTotal=總清單")>
    <InlineData("CASH04", "btnPrintPayList=支付清單")>
    <InlineData("CASH05", "btnEtcList=電子支付清單")>
    Public Sub Print_WithNoBatch_Alerts(ByVal menu As String, ByVal button As String)
        ' With Session year 114 the batch list is empty, so each button alerts; StartsWith is used
        ' because the page follows the script.
        Dim s As Site = Site.SignedIn("FrmPrint.aspx?MenuID=" & menu, 114)
        s.Post(button)
        Assert.Equal("", s.Download())
        Assert.StartsWith("<script>alert(""無批次資料可列印。"");</script>", s.Html)
    End Sub

    <Theory>
    <InlineData("115/12/1", "115/12/01")>
    <InlineData("1151201", "115/12/01")>
    <InlineData("99-1-2", "99/01/02")>
    <InlineData("113/02/29", "113/02/29")>
    <InlineData("114/02/29", "")>
    <InlineData("", "")>
    Public Sub StrToDate_ReadsWhatAPersonTypes(ByVal typed As String, ByVal roc As String)
        ' The day is padded, seven digits are split as yyyMMdd, and "-" is accepted; 113/02/29
        ' exists (2024), but 114/02/29 does not (2025), so it and "" give "".
        Assert.Equal(roc, WebDateFun.StrToDate(typed, DateStyle.BDateDyn))
    End Sub

    ''' <summary>The ledger's running balance, with the plan given bare or as "year:code".</summary>
    <Fact>
    Public Sub Ledger_RunsTheBalanceInDateOrder()
        ' "'A1'" is a quoted sort list in the form that GetCsCodeListData returns.
        Dim all As DataTable = CashRptClass.GetCash01DT(115, "", "", "'A1'", "", "", "", "", -1, "", "0", "", "", "", "", "", "")
        Assert.Equal({"2026-12-01", "2026-12-03", "2026-12-03", "2026-12-10"}, all.Rows.Cast(Of DataRow).Select(Function(r) r("CashDate")))
        ' The balance runs in date order: 10000 − 300 = 9700, − 1200 = 8500, − 500 = 8000.
        Assert.Equal({10000D, 9700D, 8500D, 8000D}, all.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("MoneyLeft"))))
        For Each plan As String In {"B01", "115:B01"}
            ' A bare plan code and the "year:code" form must give the same rows: 10000, then 9500.
            Dim one As DataTable = CashRptClass.GetCash01DT(115, "", "", "'A1'", "", "", plan, "", -1, "", "0", "", "", "", "", "", "")
            Assert.Equal({10000D, 9500D}, one.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("MoneyLeft"))))
        Next
    End Sub
End Class
