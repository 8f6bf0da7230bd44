Imports System.Data
Imports DB.SystemData.DAT
Imports BIZ.Cash.DAT
Imports DB.Cash.DAT
Imports ToolsFun
Imports ExcelHelper
Imports MyClassLibrary.BindCtrl
''' <summary>
''' Shows a filterable report of repayment records for one sort code chosen from a dropdown, with a
''' row count and two money totals, and exports the same result to Excel. On first load, Page_Load
''' fills the dropdown for the session user, sets the main date range to the current month and binds
''' the grid. The list button rebinds the grid, and the print button exports. Both go through
''' SelectData, which sends the clause text from CollectFilterTxt to cashRePay.SelectCashRePayDT.
''' The dropdown must be bound before any query, because every filter includes its selected value.
''' </summary>
Public Class FrmCashRePayRpt
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Reloaded from session on every request, postbacks included. Only BindDDLSort reads it.
    ''' </summary>
    Dim strDefUserName As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        strDefUserName = Session("Default_UserName")
        If Not IsPostBack Then
            ' Must come before BindGV, since CollectFilterTxt reads ddlSort.SelectedValue.
            BindDDLSort()
            Dim dateTmp As Date = DateTime.Now
            txtcrpDateS.Text = dateTmp.Year.ToString & "/" & dateTmp.Month.ToString("00") & "/01"
            ' DaysInMonth gives the last day, so a 30-day month ends the range at day "30", with
            ' the month padded to two digits.
            txtcrpDateE.Text = dateTmp.Year.ToString & "/" & dateTmp.Month.ToString("00") & "/" & DateTime.DaysInMonth(dateTmp.Year, dateTmp.Month).ToString("00")
            BindGV()
        End If
    End Sub
    Private Sub BindDDLSort()
        Dim dt As DataTable = cashSortFun.GetSortForUser("0", strDefUserName, "0")
        BindListCtrlDT(ddlSort, "csName", "csCode", dt)
    End Sub
    Private Sub BindGV()
        Dim dt As DataTable = SelectData()
        GV.DataSource = dt
        GV.DataBind()
        labRowCount.Text = "共 " & dt.Rows.Count & " 筆資料"
        Dim crpMoneyTmp As Double = 0
        Dim crpRpMoneyTmp As Double = 0
        ' The guard skips Compute on an empty table. If TryParse fails on a DBNull sum, it leaves
        ' the total at 0.
        If dt.Rows.Count > 0 Then
            Double.TryParse(dt.Compute("SUM(crpMoney)", "").ToString(), crpMoneyTmp)
            Double.TryParse(dt.Compute("SUM(crpRpMoney)", "").ToString(), crpRpMoneyTmp)

        End If
        ' The "#,#" format renders zero as an empty string, so zero is written out explicitly. It
        ' also drops decimals: 1234.6 shows as "1,235".
        labcrpMoney.Text = IIf(crpMoneyTmp = 0, "0", crpMoneyTmp.ToString("#,#"))
        labcrpRpMoney.Text = IIf(crpRpMoneyTmp = 0, "0", crpRpMoneyTmp.ToString("#,#"))

    End Sub

    Protected Sub btnList_Click(sender As Object, e As EventArgs) Handles btnList.Click
        BindGV()
    End Sub
    Private Function SelectData()
        Dim strWhere As String = CollectFilterTxt()
        Dim dt As DataTable = cashRePay.SelectCashRePayDT(strWhere)

        Return dt
    End Function

    ''' <summary>
    ''' Each filled textbox adds one AND clause, with single quotes doubled. Text fields match
    ''' substrings, and both ends of each date range are inclusive. The final clause is always
    ''' added, so the result is never empty.
    ''' </summary>
    Private Function CollectFilterTxt() As String
        Dim strSql As String = ""
        If Not String.IsNullOrEmpty(txtcrpUserNo.Text) Then
            strSql &= "  AND RP.crpUserNo LIKE '%" & txtcrpUserNo.Text.Replace("'", "''") & "%' "
        End If
        If Not String.IsNullOrEmpty(txtcrpMemo.Text) Then
            strSql &= "  AND RP.crpMemo LIKE '%" & txtcrpMemo.Text.Replace("'", "''") & "%' "
        End If
        If Not String.IsNullOrEmpty(txtcrpDateS.Text) Then
            strSql &= "  AND RP.crpDate >='" & txtcrpDateS.Text.Replace("'", "''") & "' "
        End If
        If Not String.IsNullOrEmpty(txtcrpDateE.Text) Then
            strSql &= "  AND RP.crpDate <='" & txtcrpDateE.Text.Replace("'", "''") & "' "
        End If
        If Not String.IsNullOrEmpty(txtcrpExpectReturnDateS.Text) Then
            strSql &= "  AND RP.crpExpectReturnDate>='" & txtcrpExpectReturnDateS.Text.Replace("'", "''") & "' "
        End If
        If Not String.IsNullOrEmpty(txtcrpExpectReturnDateE.Text) Then
            strSql &= "  AND RP.crpExpectReturnDate<='" & txtcrpExpectReturnDateE.Text.Replace("'", "''") & "' "
        End If
        If Not String.IsNullOrEmpty(txtcrpRpDateS.Text) Then
            strSql &= "  AND RP.crpRPDate>='" & txtcrpRpDateS.Text.Replace("'", "''") & "' "
        End If
        If Not String.IsNullOrEmpty(txtcrpRpDateE.Text) Then
            strSql &= "  AND RP.crpRPDate<='" & txtcrpRpDateE.Text.Replace("'", "''") & "' "
        End If
        ' "0" keeps rows with a balance left, treating NULL as 0: money 500 with repaid NULL gives
        ' 500 > 0. "1" keeps rows where the difference is exactly 0. Any other value adds no
        ' clause.
        Select Case ddlRpMoneyFlag.SelectedValue
            Case "0"
                strSql &= "  AND ((ISNULL(RP.crpMoney, 0) - ISNULL(RP.crpRpMoney, 0)) > 0) "
            Case "1"
                strSql &= "  AND ((ISNULL(RP.crpMoney, 0) - ISNULL(RP.crpRpMoney, 0)) = 0) "
        End Select

        strSql &= "  AND O.cnPhase='3' AND O.cskKind='0' AND O.csCode='" & ddlSort.SelectedValue.Replace("'", "''") & "'"
        Return strSql
    End Function

    Protected Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Dim dt As DataTable = SelectData()
        ' Uses the same filters as the grid. An empty result shows a message instead of an export.
        If dt.Rows.Count > 0 Then
            ShowExcelObj.ShowExcel(dt, "cashRePay.xls", Nothing, True, Nothing, True, Nothing, 1, 0, "1", Nothing, Nothing, Nothing)
        Else
            WebMsgFun.Show("無資料可列印!")
        End If
    End Sub


End Class
