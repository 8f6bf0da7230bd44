Imports Xunit

''' <summary>The reports page, FrmPrint: access, menu modes and its lists.</summary>
Public Class ReportsPageTests
    <Fact>
    Public Sub Access_NeedsSignInAndAMenuRow()
        ' A fresh Site carries no session cookie, and HttpClient follows redirects, so RequestUri
        ' shows where the request finally landed.
        Dim s As New Site
        s.Open("FrmPrint.aspx?MenuID=CASH01")
        Assert.Equal("/SignIn.ashx", s.Response.RequestMessage.RequestUri.AbsolutePath)
        ' The sign-in form's Year and Month inputs have no type attribute, so Post does not
        ' collect them and the handler falls back to today's ROC year and month; only the hidden
        ' ReturnUrl and the added UserName are sent.
        s.Post("UserName=tester")
        Assert.Equal("/FrmPrint.aspx?MenuID=CASH01", s.Response.RequestMessage.RequestUri.PathAndQuery)
        Assert.Contains("btn_Show", s.Buttons())
        ' With no MenuID, or one that matches no menu row, the whole response body is exactly the
        ' alert script, checked with Equal and not Contains.
        For Each url As String In {"FrmPrint.aspx", "FrmPrint.aspx?MenuID=NONE"}
            s.Open(url)
            Assert.Equal("<script>alert(""您沒有權限進入此單元。"");</script>", s.Html)
        Next
    End Sub

    ''' <summary>Per mode: the buttons, the ledger list, the batches and the bank accounts.</summary>
    <Theory>
    <InlineData("CASH01", "btn_Show,BtnPrint,BtnPrintTotal", "領用控制簿,撥還控制簿", "1", "")>
    <InlineData("CASH01P", "btn_Show,BtnPrint,BtnPrintTotal", "撥還控制簿", "1", "")>
    <InlineData("CASH01T", "btn_Show,BtnPrint,BtnPrintTotal", "撥還控制簿", "1", "")>
    <InlineData("CASH02", "BtnPrintList,BtnPrintTotal", "", "1", "")>
    <InlineData("CASH02T", "BtnPrintList,BtnPrintTotal", "", "1,2", "")>
    <InlineData("CASH04", "BtnPrintTotal,btnPrintPayList", "", "1", "")>
    <InlineData("CASH05", "btnEtcList,BtnPrintTotal", "", "1", "0001,0002")>
    Public Sub Opening_ShowsWhatTheMenuModeSays(ByVal menu As String, ByVal buttons As String, ByVal ledgers As String,
                                                ByVal batches As String, ByVal accounts As String)
        ' Buttons are compared in page order; DDLRptName is read by option text (the True
        ' argument), and the batch and account lists by value.
        Dim s As Site = Site.SignedIn("FrmPrint.aspx?MenuID=" & menu)
        Assert.Equal(buttons, String.Join(",", s.Buttons()))
        Assert.Equal(ledgers, String.Join(",", s.Options("DDLRptName", True)))
        Assert.Equal(batches, String.Join(",", s.Options("DDLBatNo")))
        Assert.Equal(accounts, String.Join(",", s.Options("ddlAccNo")))
        ' Only the CASH02 modes show BtnPrintList; its caption depends on the T suffix, and the
        ' match relies on value being written before id.
        If menu.StartsWith("CASH02") Then Assert.Contains("value=""" & If(menu = "CASH02T", "差旅整批清單", "零用金清單") & """ id=""BtnPrintList""", s.Html)
        ' These ROC dates come from the Session year 115 and month 12 that SignedIn sets: the
        ' first and the last day of that month.
        Assert.Equal({"115/12/01", "115/12/31"}, {s.Text("TBBDate"), s.Text("TBEDate")})
        Assert.Equal({"115"}, s.Options("DDLAcmYear"))
        Assert.Equal({"", "D01", "D02"}, s.Options("DDLWorkDep"))
        ' Plan values are "year:code" and outlay values are "n:code"; the leading empty option
        ' means no filter.
        Assert.Equal({"", "115:B01", "115:A01"}, s.Options("DDLPlan"))
        Assert.Equal({"", "1:420020", "1:420030", "1:420040"}, s.Options("DDLOul"))
        Assert.Equal({"A1", "A2"}, s.Options("ddl_Sort"))
        ' Only the CASH01 modes show the sort and target-plan rows; the match is literal, so the
        ' style text must keep exactly this casing.
        Dim shown As String = If(menu.StartsWith("CASH01"), "Display:Black", "Display:None")
        Assert.Contains("<tr style=""" & shown & """><td>排序", s.Html)
        Assert.Contains("<tr style=""" & shown & """><td>對象計畫", s.Html)
    End Sub

    <Fact>
    Public Sub ChangingAList_ReloadsTheListsThatDependOnIt()
        Dim s As Site = Site.SignedIn("FrmPrint.aspx?MenuID=CASH01")
        ' Naming the list in __EVENTTARGET makes the server treat the post as that list's change
        ' event, and Post keeps every other field as the previous page showed it.
        s.Post("__EVENTTARGET=DDLBgtDep", "DDLBgtDep=D02")
        Assert.Equal({"", "115:B01"}, s.Options("DDLPlan"))
        s.Post("__EVENTTARGET=DDLPlan", "DDLPlan=115:B01")
        Assert.Equal({"", "1:420040"}, s.Options("DDLOul"))
        s.Post("__EVENTTARGET=DDLRptName", "DDLRptName=1")
        ' The status texts depend on the ledger chosen: value 1 gives one pair of captions, value
        ' 0 the other.
        Assert.Equal({"....", "未撥入", "已撥入"}, s.Options("ddl_Status", True))
        s.Post("__EVENTTARGET=DDLRptName", "DDLRptName=0")
        Assert.Equal({"....", "未撥還", "已撥還"}, s.Options("ddl_Status", True))
        Assert.DoesNotMatch("name=""BtnPrint""[^>]*disabled", s.Html)
        ' Choosing status 0 leaves no batch, and BtnPrint is then rendered with the disabled
        ' attribute inside its own tag.
        s.Post("__EVENTTARGET=DDLCashInStatus", "DDLCashInStatus=0")
        Assert.Empty(s.Options("DDLBatNo"))
        Assert.Matches("name=""BtnPrint""[^>]*disabled", s.Html)
    End Sub

    <Fact>
    Public Sub ListBuilders_QuoteTheUsersRows()
        ' Made without running its constructor: under Mono a Page's constructor moves the process onto
        ' the web configuration, which holds no connection string here.
        Dim page = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(UI.CashRpt.Web.FrmPrint)), UI.CashRpt.Web.FrmPrint)
        ' With no page lifecycle, the private fields that the list builders read are set through
        ' reflection.
        Dim field = Function(name As String) GetType(UI.CashRpt.Web.FrmPrint).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        field("strLoginUserName").SetValue(page, "tester")
        ' The departments come back as a quoted, comma-separated list, e.g. "'D01','D02'".
        Assert.Equal("'D01','D02'", page.GetSelDepData())
        ' objCashKindDT is filled from CtrlSet before GetCreateUserData is called.
        field("objCashKindDT").SetValue(page, DB.Cash.DAT.CtrlSet.GetCashKindUserDT("0", "tester"))
        Assert.Equal("'tester'", page.GetCreateUserData())
        Assert.Equal("'A1','T1'", page.GetCsCodeListData(DB.Cash.DAT.CtrlSet.GetCashSortUserDT(, , "tester")))
        field("strLoginUserName").SetValue(page, "nobody")
        ' An unknown user, or an empty table, yields two single quotes and not an empty string.
        Assert.Equal("''", page.GetSelDepData())
        Assert.Equal("''", page.GetCsCodeListData(New DataTable))
    End Sub

    ''' <summary>mnuMode keys in any case but "point"; a later key wins; a piece of another key needs no "=".</summary>
    <Theory>
    <InlineData("T_CASE")>
    <InlineData("T_REPEAT")>
    Public Sub MenuMode_ParsingRules(ByVal menu As String)
        Dim s As Site = Site.SignedIn("FrmPrint.aspx?MenuID=" & menu)
        ' Both menu rows must end in the same mode as CASH01: the same three buttons and both
        ' ledgers.
        Assert.Equal({"btn_Show", "BtnPrint", "BtnPrintTotal"}, s.Buttons())
        Assert.Equal({"領用控制簿", "撥還控制簿"}, s.Options("DDLRptName", True))
    End Sub

    ''' <summary>mod=2: every batch; else the user's sorts, only when the kind has any (mod=5 and mod=1 with sorts: CASH02 and CASH04 in the opening test).</summary>
    <Theory>
    <InlineData("T_MOD2", "1,2")>
    <InlineData("T_NOCODE", "1,2")>
    Public Sub ModFlag_LimitsTheBatches(ByVal menu As String, ByVal batches As String)
        ' Both menu rows list every batch, 1 and 2, as CASH02T does in the opening test.
        Assert.Equal(batches, String.Join(",", Site.SignedIn("FrmPrint.aspx?MenuID=" & menu).Options("DDLBatNo")))
    End Sub

    <Fact>
    Public Sub DefaultMonth_EndsOnALeapFebruarysLastDay()
        ' ROC 113 is 2024, a leap year, so the default range ends on 113/02/29.
        Dim s As Site = Site.SignedIn("FrmPrint.aspx?MenuID=CASH01", 113, 2)
        Assert.Equal({"113/02/01", "113/02/29"}, {s.Text("TBBDate"), s.Text("TBEDate")})
    End Sub
End Class
