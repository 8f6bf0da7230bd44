Imports ExcelHelper
Imports ToolsFun

Namespace BIZ.Cash.DAT
    ''' <summary>What the reports share: the vouchers (M) that match the page's filters.</summary>
    Friend Module ReportFun
        ''' <summary>
        ''' Each voucher row is joined to its payment lines, so a voucher with two payees gives two
        ''' rows. Queries built on this text can name P directly, which is the case VoucherFilter's
        ''' payJoined assumes.
        ''' </summary>
        Friend Const PayFrom As String = " FROM actMain M JOIN actPay P ON P.acmYear=M.acmYear AND P.acmWordNum=M.acmWordNum"

        ''' <summary>
        ''' An empty filter matches all. Payee filters test P when payJoined, outlay-line filters V
        ''' when outlayJoined, else any of the voucher's lines. Plan and outlay may be bare or
        ''' "year:code". createUser "1" keeps the vouchers made by the users in userList.
        ''' </summary>
        Friend Function VoucherFilter(ByVal year As Integer, ByVal kind As String, ByVal bDate As String, ByVal eDate As String,
                                      ByVal rptType As String, ByVal bgtDep As String, ByVal workDep As String, ByVal plan As String,
                                      ByVal outlay As String, ByVal payName As String, ByVal subMemo As String, ByVal status As String,
                                      ByVal workUserNo As String, Optional ByVal createUser As String = "", Optional ByVal userList As String = "",
                                      Optional ByVal payJoined As Boolean = True, Optional ByVal outlayJoined As Boolean = False) As SqlFilter
            ' When P is not joined, payee conditions are wrapped in EXISTS. A voucher then matches
            ' if any one of its payment lines matches, and its rows are not multiplied.
            Dim pay As String = If(payJoined, "{0}", "EXISTS (SELECT 1 FROM actPay P WHERE P.acmYear=M.acmYear AND P.acmWordNum=M.acmWordNum AND {0})")
            ' The same holds for outlay lines. The {0} survives String.Format: "V.acvBgtDep={0}"
            ' becomes "EXISTS (… AND V.acvBgtDep={0})", and SqlFilter.Add later turns that {0}
            ' into @pN.
            Dim oul As String = If(outlayJoined, "{0}", "EXISTS (SELECT 1 FROM actOutlay V WHERE V.acmYear=M.acmYear AND V.acmWordNum=M.acmWordNum AND {0})")
            Dim f As New SqlFilter
            f.Add("M.acmYear={0}", year)
            f.Add("M.cskKind={0}", kind)
            ' RocDate gives Nothing for a missing date, and SqlFilter.Add skips Nothing, so a
            ' blank bDate or eDate drops that bound instead of failing.
            f.Add("M.acmDate>={0}", RocDate(bDate))
            f.Add("M.acmDate<={0}", RocDate(eDate))
            f.Add("M.acmRptType={0}", rptType)
            f.Add("M.acmStatus={0}", status)
            ' The handler number is a substring match, and its value still goes in as a parameter.
            f.Add("M.acmWorkUserNo LIKE CONCAT('%', {0}, '%')", workUserNo)
            ' With createUser "1" but an empty userList, AddList adds nothing, so no user
            ' restriction applies.
            If createUser = "1" Then f.AddList("M.acmCreateUser", userList)
            f.Add(String.Format(oul, "V.acvBgtDep={0}"), bgtDep)
            f.Add(String.Format(oul, "V.acvWorkDep={0}"), workDep)
            ' CodeOf drops any "year:" prefix, so a plan picked as "113:A01" matches code A01 in
            ' every year.
            f.Add(String.Format(oul, "V.acvPlanCode={0}"), CodeOf(plan))
            f.Add(String.Format(oul, "V.acvOutlayCode={0}"), CodeOf(outlay))
            f.Add(String.Format(pay, "P.PayName LIKE CONCAT('%', {0}, '%')"), payName)
            f.Add(String.Format(pay, "P.acpSubMemo LIKE CONCAT('%', {0}, '%')"), subMemo)
            Return f
        End Function

        ''' <summary>"115/12/01" as a Date; Nothing for no date.</summary>
        Friend Function RocDate(ByVal text As String) As Object
            ' StrToDate normalizes the input first, so "1151201" becomes "115/12/01" and splits
            ' into three parts. A blank or invalid date gives "", which splits into one part.
            Dim roc() As String = WebDateFun.StrToDate(text, DateStyle.BDateDyn).Split("/"c)
            If roc.Length < 3 Then Return Nothing
            ' ROC years are offset by 1911, so year 115 becomes 2026.
            Return New Date(CInt(roc(0)) + 1911, CInt(roc(1)), CInt(roc(2)))
        End Function

        ''' <summary>"113:A01" gives "A01"; a bare code stays.</summary>
        Friend Function CodeOf(ByVal value As String) As String
            ' Appending "" turns Nothing into "". With no colon, LastIndexOf gives -1 and
            ' Substring(0) keeps the whole text. For "113:A01" the index is 3, so Substring(4)
            ' gives "A01".
            Return (value & "").Substring((value & "").LastIndexOf(":"c) + 1)
        End Function

        ''' <summary>Adds the row 合計 with the sum of sumCol.</summary>
        Friend Sub AddTotal(ByVal dt As DataTable, ByVal labelCol As String, ByVal sumCol As String)
            Dim row As DataRow = dt.NewRow()
            row(labelCol) = "合計"
            ' Compute on an empty table would give DBNull, so 0 is used instead. The new row is
            ' not yet in dt, so it is not counted in its own sum.
            row(sumCol) = If(dt.Rows.Count = 0, 0, dt.Compute("SUM([" & sumCol & "])", ""))
            dt.Rows.Add(row)
        End Sub
    End Module

    Public Class ReportCashPay
        ''' <summary>The payment lines that match; rptType "0" 領用, "1" 撥還; status "", "0" or "1".</summary>
        Public Shared Function GetCash01PayDT(ByVal year As Integer, ByVal kind As String, ByVal csCode As String, ByVal bDate As String,
                                              ByVal eDate As String, ByVal rptType As String, ByVal bgtDep As String, ByVal workDep As String,
                                              ByVal plan As String, ByVal outlay As String, ByVal payName As String, ByVal workUserNo As String,
                                              ByVal subMemo As String, ByVal status As String) As DataTable
            ' No createUser is passed here, so this report does not restrict by the creating user.
            ' payJoined stays True because the SELECT below uses PayFrom.
            Dim f As SqlFilter = VoucherFilter(year, kind, bDate, eDate, rptType, bgtDep, workDep, plan, outlay, payName, subMemo, status, workUserNo)
            ' csCode is not part of VoucherFilter, so each caller adds it itself; "" is skipped.
            f.Add("M.csCode={0}", csCode)
            Return f.GetDT("SELECT CAST(M.acmDate AS varchar(10)) AS acmDate, M.acmWordNum, P.PayName, P.acpSubMemo, P.acpMoney," &
                           " M.acmWorkUserNo, M.acmStatus" & PayFrom, "ORDER BY M.acmDate, M.acmWordNum, P.PayName")
        End Function
    End Class

    Public Class CashRptClass
        ''' <summary>
        ''' The cash ledger in date order: the receipts of the periods (cashMain) and the payments,
        ''' with MoneyLeft the running balance. batchNo -1: every period.
        ''' </summary>
        Public Shared Function GetCash01DT(ByVal year As Integer, ByVal bDate As String, ByVal eDate As String, ByVal csCodeList As String,
                                           ByVal bgtDep As String, ByVal workDep As String, ByVal plan As String, ByVal outlay As String,
                                           ByVal batchNo As Integer, ByVal rptType As String, ByVal kind As String, ByVal createUser As String,
                                           ByVal userList As String, ByVal payName As String, ByVal subMemo As String, ByVal status As String,
                                           ByVal workUserNo As String) As DataTable
            ' The receipts come from cashMain and the payments come from the vouchers. Both
            ' queries give the same column names, so Merge lines them up by name.
            Dim r As New SqlFilter
            r.Add("B.csmYear={0}", year)
            r.Add("B.cskKind={0}", kind)
            r.AddList("B.csCode", csCodeList)
            ' A batchNo below zero passes use=False, so every period is included.
            r.Add("B.csmNo={0}", batchNo, batchNo >= 0)
            r.Add("B.csmSDate>={0}", RocDate(bDate))
            r.Add("B.csmSDate<={0}", RocDate(eDate))
            ' Multiplying csmMoney by 0 gives a zero of the amount's type for MoneyOut1. The
            ' payment query does the same for MoneyIn, so merged columns agree in type.
            Dim dt As DataTable = r.GetDT("SELECT CAST(B.csmSDate AS varchar(10)) AS CashDate, '零用金撥入' AS SubjectTitle, CONCAT('第', B.csmNo, '期') AS CashMemo," &
                                          " '' AS PayName, '' AS acmWorkUserNo, B.csmMoney AS MoneyIn, B.csmMoney * 0 AS MoneyOut1 FROM cashMain B")
            Dim f As SqlFilter = VoucherFilter(year, kind, bDate, eDate, rptType, bgtDep, workDep, plan, outlay, payName, subMemo, status, workUserNo, createUser, userList)
            f.AddList("M.csCode", csCodeList)
            f.Add("M.csmNo={0}", batchNo, batchNo >= 0)
            ' A voucher may have several outlay lines; MIN picks one outlay name as its subject,
            ' and NULL is given when it has none.
            dt.Merge(f.GetDT("SELECT CAST(M.acmDate AS varchar(10)) AS CashDate, (SELECT MIN(A.oulOutlayName) FROM actOutlay V JOIN bgtOutlay A" &
                             " ON A.oulOutlayCode=V.acvOutlayCode WHERE V.acmYear=M.acmYear AND V.acmWordNum=M.acmWordNum) AS SubjectTitle," &
                             " P.acpSubMemo AS CashMemo, P.PayName, M.acmWorkUserNo, P.acpMoney * 0 AS MoneyIn, P.acpMoney AS MoneyOut1" & PayFrom))
            ' Receipts have a positive MoneyIn and payments have 0. Sorting MoneyIn descending
            ' within a date therefore puts a day's receipts before its payments, and the balance
            ' counts the money in first.
            dt.DefaultView.Sort = "CashDate, MoneyIn DESC, PayName"
            ' ToTable fixes the sorted order as the row order, which the running-balance loop
            ' below walks.
            dt = dt.DefaultView.ToTable()
            dt.Columns.Add("MoneyLeft", GetType(Decimal))
            Dim left As Decimal = 0
            For Each row As DataRow In dt.Rows
                ' For example, a receipt of 10,000 followed by payments of 3,000 and 2,500 gives
                ' balances of 10,000, 7,000 and 4,500.
                left += row("MoneyIn") - row("MoneyOut1")
                row("MoneyLeft") = left
            Next
            Return dt
        End Function
    End Class

    Public Class ReportCash1
        ''' <summary>The csCode of that pile (cashMain1), "" when there is none.</summary>
        Public Shared Function GetCsCode(ByVal year As Integer, ByVal batchNo As Integer, ByVal kind As String) As String
            ' Appending "" keeps a Nothing kind from going in as a null parameter. If several rows
            ' match, the first is used.
            Dim dt As DataTable = GetDT("SELECT csCode FROM cashMain1 WHERE csmYear=@p0 AND csmNo=@p1 AND cskKind=@p2", year, batchNo, kind & "")
            Return If(dt.Rows.Count = 0, "", dt.Rows(0)(0) & "")
        End Function
    End Class

    Public Class ShowReport
        ''' <summary>The payment lines with captions a person reads, amounts formatted, and a total row.</summary>
        Public Shared Function RptCash01PayDT(ByVal dt As DataTable, ByVal bDate As String, ByVal eDate As String,
                                              ByVal kind As String, ByVal rptType As String) As DataTable
            Dim out As New DataTable
            ' Columns added by caption alone are String columns, so the amounts below are stored
            ' as formatted text.
            For Each caption As String In {"日期", "字號", "受款人", "摘要", "金額", "經手人", "狀態"}
                out.Columns.Add(caption)
            Next
            ' A status of "1" picks the second label. Any other status, including "" or NULL,
            ' picks the first. rptType "0" uses the repayment labels and any other value uses the
            ' transfer labels.
            Dim states() As String = If(rptType = "0", {"未撥還", "已撥還"}, {"未撥入", "已撥入"})
            Dim total As Decimal = 0
            For Each r As DataRow In dt.Rows
                ' The total is summed from the raw amounts before they are formatted.
                total += r("acpMoney")
                ' The format "#,0" adds thousands separators and rounds to whole units, so 12345.6
                ' shows as "12,346".
                out.Rows.Add(r("acmDate"), r("acmWordNum"), r("PayName"), r("acpSubMemo"), Format(r("acpMoney"), "#,0"),
                             r("acmWorkUserNo"), states(If(r("acmStatus") & "" = "1", 1, 0)))
            Next
            ' The total row shows the date range under 日期 and 合計 under 字號.
            out.Rows.Add(bDate & "～" & eDate, "合計", "", "", Format(total, "#,0"), "", "")
            Return out
        End Function

        ''' <summary>
        ''' Builds report rptName (any case) and sends it as an Excel download named fileName
        ''' ("": rptName.xls) under title ("": the report's name); returns its rows. cash01: the
        ''' ledger of period batchNo; Cash02 to Cash05: the piles batchNo to batchNoEnd (0: batchNo
        ''' alone). dataSort orders Cash03 by columns of D1.
        ''' </summary>
        Public Shared Function PrintExcel(ByVal rptName As String, ByVal year As Integer, ByVal batchNo As Integer,
                                          Optional ByVal batchNoEnd As Integer = 0, Optional ByVal bDate As String = "",
                                          Optional ByVal eDate As String = "", Optional ByVal bgtDep As String = "",
                                          Optional ByVal workDep As String = "", Optional ByVal plan As String = "",
                                          Optional ByVal outlay As String = "", Optional ByVal rptType As String = "",
                                          Optional ByVal fileName As String = "", Optional ByVal title As String = "",
                                          Optional ByVal dataSort As String = "", Optional ByVal kind As String = "",
                                          Optional ByVal createUser As String = "", Optional ByVal userList As String = "",
                                          Optional ByVal csCode As String = "", Optional ByVal payName As String = "",
                                          Optional ByVal subMemo As String = "", Optional ByVal status As String = "",
                                          Optional ByVal workUserNo As String = "", Optional ByVal accNo As String = "") As DataSet
            Dim dt As DataTable
            Dim caption As String
            ' Lower-casing lets "Cash01" and "cash01" select the same report.
            Dim name As String = LCase(rptName)
            If name = "cash01" Then
                caption = "收支明細帳"
                ' A single csCode is quoted into the list form that AddList expects, and AddList
                ' strips the quotes again. An empty csCode means all sorts.
                dt = CashRptClass.GetCash01DT(year, bDate, eDate, If(csCode = "", "", "'" & csCode & "'"), bgtDep, workDep, plan, outlay,
                                              batchNo, rptType, kind, createUser, userList, payName, subMemo, status, workUserNo)
                ' Columns are renamed by position. This relies on GetCash01DT's order: its seven
                ' query columns followed by MoneyLeft.
                Dim captions() As String = {"日期", "科目", "摘要", "受款人", "經手人", "收(貸)入", "支(借)出", "餘額"}
                For i As Integer = 0 To captions.Length - 1
                    dt.Columns(i).ColumnName = captions(i)
                Next
            Else
                ' Only cash03 joins the outlay lines V instead of the payment lines P. The last
                ' two arguments make its outlay conditions direct and its payee conditions EXISTS,
                ' and the other reports get the reverse.
                Dim f As SqlFilter = VoucherFilter(year, kind, bDate, eDate, rptType, bgtDep, workDep, plan, outlay, payName, subMemo,
                                                   status, workUserNo, createUser, userList, name <> "cash03", name = "cash03")
                f.Add("M.csmNo1>={0}", batchNo)
                ' A batchNoEnd of 0 narrows the range to batchNo alone; for example, batchNo 3
                ' with end 0 gives piles 3 to 3.
                f.Add("M.csmNo1<={0}", If(batchNoEnd = 0, batchNo, batchNoEnd))
                f.Add("M.csCode={0}", csCode)
                Select Case name
                    Case "cash02"
                        caption = "清單"
                        ' Grouping by voucher gives one row per voucher, with its payment lines
                        ' summed.
                        dt = f.GetDT("SELECT M.acmWordNum AS ""字號"", CAST(M.acmDate AS varchar(10)) AS ""日期"", M.acmWorkUserNo AS ""經手人""," &
                                     " SUM(P.acpMoney) AS ""金額""" & PayFrom, "GROUP BY M.acmWordNum, M.acmDate, M.acmWorkUserNo ORDER BY M.acmDate, M.acmWordNum")
                        AddTotal(dt, "字號", "金額")
                    Case "cash03"
                        caption = "總清單"
                        ' GetDT places WHERE between selectFrom and tail. The conditions therefore
                        ' land inside D1, before the ") D1" that starts the tail, so they filter
                        ' rows before grouping.
                        dt = f.GetDT("SELECT D1.csmNo AS ""堆別"", D1.acmWordNum AS ""字號"", D1.acvOutlayYear AS ""年度"", D1.acvPlanCode AS ""計畫""," &
                                     " D1.acvOutlayCode AS ""科目"", SUM(D1.acvMoney) AS ""請款金額"" FROM (SELECT B.csmYear, B.csmNo, B.csmSDate," &
                                     " M.acmWordNum, V.acvOutlayYear, V.acvPlanCode, V.acvOutlayCode, V.acvMoney FROM actMain M JOIN actOutlay V" &
                                     " ON V.acmYear=M.acmYear AND V.acmWordNum=M.acmWordNum JOIN cashMain1 B ON B.csmYear=M.acmYear" &
                                     " AND B.csmNo=M.csmNo1 AND B.cskKind=M.cskKind",
                                     ") D1 GROUP BY D1.csmYear, D1.csmNo, D1.csmSDate, D1.acmWordNum, D1.acvOutlayYear, D1.acvPlanCode," &
                                     " D1.acvOutlayCode ORDER BY " & If(dataSort = "", "D1.csmNo, D1.acmWordNum", dataSort))
                        ' The total row labels the voucher-number column and sums the requested
                        ' amounts.
                        AddTotal(dt, "字號", "請款金額")
                    Case "cash04"
                        caption = "支付清單"
                        dt = f.GetDT("SELECT P.PayName AS ""受款人"", COUNT(*) AS ""筆數"", SUM(P.acpMoney) AS ""金額""" & PayFrom,
                                     "GROUP BY P.PayName ORDER BY P.PayName")
                        AddTotal(dt, "受款人", "金額")
                    Case "cash05"
                        caption = "電子支付清單"
                        ' This condition is appended without a parameter, so it uses no Args slot
                        ' and the @p numbering stays in step.
                        f.Text &= " AND P.accNo IS NOT NULL"
                        f.Add("P.accNo={0}", accNo)
                        dt = f.GetDT("SELECT P.PayName AS ""受款人"", P.acpSubMemo AS ""摘要"", P.accNo AS ""付款帳號"", P.acpMoney AS ""金額""" & PayFrom,
                                     "ORDER BY M.acmWordNum, P.PayName")
                        AddTotal(dt, "受款人", "金額")
                    Case Else
                        ' An unknown report name throws before anything is written to the
                        ' response.
                        Throw New ArgumentException("No report named " & rptName)
                End Select
            End If
            ' These are the 1-based positions of the String columns. For example, a table with two
            ' text columns followed by an amount gives "1,2", and the spreadsheet keeps those
            ' columns as text.
            Dim textColumns As String = String.Join(",", From i In Enumerable.Range(0, dt.Columns.Count)
                                                         Where dt.Columns(i).DataType Is GetType(String) Select CStr(i + 1))
            ' Passing endResponse False flushes the response and completes the request without
            ' ending the thread, so this method still returns the DataSet.
            ShowExcelObj.ShowExcel(dt, If(fileName = "", rptName & ".xls", fileName), If(title = "", caption, title), True, Nothing, False,
                                   Nothing, 1, 0, textColumns, Nothing, Nothing, Nothing)
            Dim ds As New DataSet
            ' The DataSet holds the same table that was sent as the download.
            ds.Tables.Add(dt)
            Return ds
        End Function
    End Class
End Namespace
